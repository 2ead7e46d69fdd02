Imports System.IO
Imports System.Text

Partial Module IMPORTER_SHP
    Public EncodageDBF As String
    Public ChangeEncodageDBF As Boolean
    Public FichierSHP As String
    Public FichierDBF As String
    Public TabDbf(,) As String
    Public TabNomFichiersSegments() As String ' Stockage du nom de fichier segment et cdeTerrain Rennodex dans la carte en cours
    Public NombreDeVariablesDbf As Long
    Public NombreEnregistrementsDBF As Long
    Public IdenDBF() As String
    Public Prefixe As String
    Public ControleBtnAnnuler As Long              ' si 1, annuler la lecture du fichier en cours
    Public FondCoordGeo() As Calque
    Public YaFondCoordGeo As Boolean

    ' IDÉE PRINCIPALE :
    ' SHP contient les vecteurs et toutes leurs données géométriques : coordonnées, typen etc.
    ' Le fichier .shx liste les enregistrements SHP. Il contient la table d'index qui permet de s'orienter dans la base de données SHP
    ' DBF contient les attributs des vecteurs : les noms d'objet.
    ' On obtient une table attributaire avec tous les attributs pour chaque vecteur géographique (shp)
    Private Function NettoyerVarNomShp(texte As String) As String
        NettoyerVarNomShp = ""
        Dim sMot As String = ""
        For i As Long = 1 To Len(texte)
            sMot = UCase(Mid(texte, i, 1))
            Dim n As Integer
            If FrameworkEnCours <> ".NET" Then
                n = Asc(sMot)
            Else
                n = AscW(sMot)
            End If
            ' Only NUL characters are dropped. The other characters are kept in uppercase.
            If n <> 0 Then
                NettoyerVarNomShp += sMot
            End If
        Next
        NettoyerVarNomShp = NettoyerVarNomShp
    End Function


    ' Compléter le fichier txt avec le nouveau fichier SHP à ajouter à la carte en cours
    ' .cpg est un fichier qui indique l'encodage de la table DBF
    ' EncodageDBF est vraiment discriminant, car il faut lire les enregistrements DBF avec un encodage spécifié par un fichier .cpg
    ' Si ce fichier n'existe pas, utiliser l'encodage par défaut, pour  lire la DBF

    Public Sub ImporterFichierSHP()

        Dim CalqueTemp() As Calque
        ' Every .shp in the folder of the chosen file is imported, not only the chosen one.
        Dim RepDateImport As String = Path.GetDirectoryName(FichierSHP)
        Dim DossierShp As Object = New DirectoryInfo(RepDateImport)
        Dim LesFichiers As Object = DossierShp.GetFiles()
        Dim CheminSHP As String
        Dim ExtensionSHP As String
        ' Compteur de fichiers SHP correctement importés
        Dim j As Integer

        ' Créer un sous-répertoire DataImport dans le répertoire Shapefile
        ' il recevra le fichier texte .txt dérivé de la data du fichier DBF associé au fichier Shapefile
        Try
            ' CreateSubdirectory does nothing if DataImport already exists. Any other failure
            ' stops the application with End.
            If OKFichierGPKG = "GPKG" Then
                Dim DossierGPKG As New DirectoryInfo(Path.GetDirectoryName(FichierGPKG))
                DossierGPKG.CreateSubdirectory("DataImport")
            Else
                Dim DossierImport As New DirectoryInfo(RepDateImport)
                DossierImport.CreateSubdirectory("DataImport")
            End If
        Catch EX As Exception
            MsgBox(RechercheResource("T0137") + vbCrLf & vbCrLf & RechercheResource("T0138") + vbCrLf & EX.Message + vbCrLf & vbCrLf & RechercheResource("T0139"), vbCritical, "Rennodex")
            End
        End Try

        'Toutes variables initialisées

        InitialiserMinMaxTousCalques()

        ' Puis, processus d'import :
        ' Calculer SHP et DBF
        ' Calculer EncodageDBF
        ' Calculer FichierSHX

        ' Afficher le nom du fichier SHP et lire le nom des variables dans DBF
        j = 0
        ' Layer numbering restarts for each import. NumCalquesAI is passed to LireSHP and indexes
        ' the layers that follow.
        NumCalquesAI = 0
        ' Lire les fichiers SHP du répertoire concerné
        For Each Fichier As Object In LesFichiers
            ' The extension is compared in uppercase, so .shp, .SHP and .Shp all match.
            ExtensionSHP = UCase(Path.GetExtension(Fichier.name))
            If ExtensionSHP = ".SHP" Then
                ' Réinitialiser le contrôle du bouton Annuler
                ControleBtnAnnuler = 0

                ' Définir les noms des fichiers DBF et SHX issus du projet en cours
                Dim NomCouche As String = Fichier.Name
                ' For example, "Roads.shp" gives InStr 6 on "ROADS.SHP", minus 1 is 5, which keeps
                ' "Roads".
                Dim NumSeparateurSHP As Long = InStr(1, UCase(NomCouche), ExtensionSHP, 0) - 1
                Dim NomSansExtension As String = Mid(NomCouche, 1, NumSeparateurSHP)
                CheminSHP = RepDateImport & "\" & NomSansExtension & ".shp"
                Dim CheminDBF As String = RepDateImport & "\" & NomSansExtension & ".dbf"
                Dim CheminShx As String = RepDateImport & "\" & NomSansExtension & ".shx"
                Dim CheminCPG As String = RepDateImport & "\" & NomSansExtension & ".cpg"
                Dim T2 As String = RechercheResource("T0140")
                Dim T3 As String = RechercheResource("T0141")
                Dim T4 As String = RechercheResource("T0143")
                Dim T5 As String = RechercheResource("T0144")
                ' A layer without a .dbf is skipped, and the counter j is not incremented.
                If New System.IO.FileInfo(CheminDBF).Exists = False Then
                    MsgBox(T2 + vbCrLf & CheminDBF & vbCrLf & T3 + vbCrLf & CheminSHP _
                                    + vbCrLf & T4 + vbCrLf & RepDateImport + " ." + vbCrLf + vbCrLf & T5, MsgBoxStyle.Exclamation, "Rennodex")
                    GoTo PROCHAIN_FICHIER
                End If

                Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(Fichier.name))

                ' Incrémenter le compteur de couches
                j = j + 1

                ' Lire l'encodage .cpg
                LireCPG(CheminCPG, EncodageDBF)

                ' Lire le DBF du fichier SHP
                Do
                    LireDBF(CheminDBF, EncodageDBF)
                    ' An empty table is skipped before LireSHP runs, so it gets no layer and no
                    ' TabNomFichiersSegments entry.
                    If NombreEnregistrementsDBF = 0 Then
                        FICHIER_UTILITAIRES.Fform1.GroupBox17.Hide()
                        Application.DoEvents()
                        MsgBox(RechercheResource("T0145") + vbCrLf & CheminDBF + vbCrLf & vbCrLf & RechercheResource("T0146"), MsgBoxStyle.Exclamation, "Rennodex")
                        GoTo PROCHAIN_FICHIER
                    Else
                        AfficherVariableDBF(CheminSHP)
                        ' If the user cancels in the preview, the whole layer is skipped,
                        ' including its SHP read and its text files.
                        If ControleBtnAnnuler = 1 Then GoTo PROCHAIN_FICHIER
                        If ChangeEncodageDBF = True Then
                            ChangeEncodageDBF = False
                        Else
                            Exit Do
                        End If
                    End If
                Loop

                ' Identifier un identifiant commun du DBF si l'utilisateur en a choisi un
                FormerIdentifiantDBF()

                ' Lire le fichier .shp dans sa totalité et calculer tabsegment non affectés
                LireSHP(CheminSHP, CheminShx, CalqueTemp, FondCoordGeo, NumCalquesAI)
                ' Calculer le fichier TXT dérivé proprement dit
                If OKFichierGPKG = "GPKG" Then
                    Dim Dossier As New DirectoryInfo(Path.GetDirectoryName(FichierGPKG))
                    Dim RootTabTXT As String = Fichier.name
                    ExtensionSHP = Path.GetExtension(Fichier.name)
                    Dim PosExtension As Long = InStr(1, RootTabTXT, ExtensionSHP, 0)
                    RootTabTXT = Mid(RootTabTXT, 1, PosExtension - 1)
                    EnregistrerDbfTexte(Path.GetDirectoryName(FichierGPKG) & "\DataImport\" & RootTabTXT & "[Data].txt")
                    ' The array grows to the index NumCalquesAI as LireSHP left it, keeping
                    ' earlier entries.
                    ReDim Preserve TabNomFichiersSegments(NumCalquesAI)
                    TabNomFichiersSegments(NumCalquesAI) = Path.GetDirectoryName(FichierGPKG) & "\DataImport\" & RootTabTXT & "[NbPolygones].txt"
                Else
                    Dim NomDBF As String = Fichier.Name
                    Dim ExtensionDBF As String = Path.GetExtension(Fichier.name)
                    Dim PosExtension As Long = InStr(1, NomDBF, ExtensionDBF, 0)
                    NomDBF = Mid(NomDBF, 1, PosExtension - 1)
                    EnregistrerDbfTexte(RepDateImport + "\DataImport\" & NomDBF & "[Data].txt")
                    ReDim Preserve TabNomFichiersSegments(NumCalquesAI)
                    TabNomFichiersSegments(NumCalquesAI) = RepDateImport + "\DataImport\" & NomDBF & "[NbPolygones].txt"
                End If

            End If
PROCHAIN_FICHIER:
        Next

        ' calculer la projection géographique des fichiers SHP chargés pour l'instant dans CalqueTemp
        Projeter(NumCalquesAI, CalqueTemp, FondCoordGeo)
        ControleBtnAnnuler = 0

        ' Réinitialiser l'affichage des erreurs d'incohérence d'encodage SHP
        AfficherErreurEncodageSHP = False

        ' Affecter les segments aux différentes valeurs de CalquesTemp
        FICHIER_UTILITAIRES.Fform1.Label23.Text = RechercheResource("T0135") + vbCrLf & RechercheResource("T0136")
        FICHIER_UTILITAIRES.Fform1.GroupBox17.Show()
        Application.DoEvents()
        AffecterSegment(NumCalquesAI, CalqueTemp)

        ' Enregistrer l'état d'affectation des segments logé dans CalqueTemp
        EnregistrerSegmentsTexte(NumCalquesAI, CalqueTemp)

        ' Créer un fichier couche avec la valeur DBF affectée
        ' et avec indexation temporaire des vecteurs avec les variables DBF
        If OKFichierGPKG = "GPKG" Then RepDateImport = Path.GetDirectoryName(FichierGPKG)
        CreerFichierAIApresImportation(NumCalquesAI, CalqueTemp, RepDateImport)

        Application.DoEvents()
        Exit Sub

    End Sub

    Public Sub LireCPG(ByVal NomFichierCpg As String, ByRef EncodageDBF As String)
        ' Déterminer l'encodage du fichier DBF
        ' Lire l'encodage dans le fichier .cpg s'il existe
        EncodageDBF = ""
        If IO.File.Exists(NomFichierCpg) Then
            Try          ' Essai de lecture du fichier .cpg en Encoding.Default
                Dim objReader As Object = New System.IO.StreamReader(NomFichierCpg, System.Text.Encoding.Default)
                Dim EncodageLu As String = objReader.ReadToEnd()
                ' Only CRLF is removed. The name is uppercased before it is passed to GetEncoding.
                EncodageLu = Replace(EncodageLu, vbCrLf, "")
                EncodageDBF = EncodageLu
                EncodageDBF = UCase(EncodageDBF)
                objReader.Close()
                objReader.Dispose()
            Catch
            End Try
        End If

        If EncodageDBF = "" Then
            EncodageDBF = System.Text.Encoding.Default.BodyName
        End If

        ' Vérifier la validité de EncodageDBF
        Try          ' Essai de lecture du fichier .cpg en EncodageDBF
            Dim objReader As Object = New System.IO.StreamReader(NomFichierCpg, System.Text.Encoding.GetEncoding(EncodageDBF))
            objReader.Close()
            objReader.Dispose()
        Catch ex As Exception
            EncodageDBF = System.Text.Encoding.Default.BodyName
        End Try
    End Sub

    Private Sub AfficherVariableDBF(ByVal NomFichierShp As String)
        ' Afficher les variables extraites de la DBF dans la Form7
        Form7.Label3.Text = RechercheResource("T1110") + Path.GetFileNameWithoutExtension(NomFichierShp)
        Form7.TextBox1.Text = Prefixe
        Form7.DataGridView1.AllowUserToAddRows = False

        Dim NMax As Long
        ' The preview shows at most the first 50 records.
        If NombreEnregistrementsDBF <= 50 Then
            NMax = NombreEnregistrementsDBF
        Else
            NMax = 50
        End If
        Form7.DataGridView1.RowCount = NMax
        Form7.DataGridView1.Rows.Clear()
        Form7.DataGridView1.Columns.Clear()
        Form7.ListBox1.BeginUpdate()
        ' The first column is added on its own and the loop starts at variable 2. Both take their
        ' headers from row 0 of TabDbf, so SEQUENCE and PREFIXE/SEQUENCE are listed too.
        Form7.DataGridView1.Columns.Add("1", TabDbf(1, 0))
        Form7.ListBox1.Items.Add(TabDbf(1, 0))
        Form7.DataGridView1.RowCount = NMax
        For i As Integer = 1 To NMax
            Form7.DataGridView1.CurrentCell = Form7.DataGridView1.Item(0, i - 1)
            Form7.DataGridView1.CurrentCell.Value = TabDbf(1, i)
            Form7.DataGridView1.CurrentCell.ReadOnly = True
        Next
        For i As Integer = 2 To NombreDeVariablesDbf
            Form7.ListBox1.Items.Add(TabDbf(i, 0))
            Form7.DataGridView1.Columns.Add(Str(i), TabDbf(i, 0))
            For k As Integer = 1 To NMax
                Form7.DataGridView1.CurrentCell = Form7.DataGridView1.Item(i - 1, k - 1)
                Form7.DataGridView1.CurrentCell.Value = TabDbf(i, k)
                Form7.DataGridView1.CurrentCell.ReadOnly = True
            Next
        Next
        Form7.ListBox1.EndUpdate()
        Form7.DataGridView1.CurrentCell = Form7.DataGridView1.Item(0, 0)
        Form7.GroupBox1.Show()
        Application.DoEvents()
        ' The dialog is modal. The caller reads ControleBtnAnnuler and ChangeEncodageDBF only
        ' after it closes.
        Form7.ShowDialog()
        Application.DoEvents()
    End Sub


    Public Sub LireDBF(ByVal FichierDbf As String, ByVal EncodageDBF As String)
        Dim TailleDbf As Long
        Dim DbfTemp As String
        Dim Texte As String
        Dim RecordEnd As String
        Dim TabNomVar() As String = Nothing
        Dim ListNumOctetsDansTableauNumericsDBF() As Long = New Long() {Nothing, Nothing}
        Dim DecalageSEQUENCE2 As Long
        Dim PrefixeSequence As String
        Dim FichierSequence As String
        Dim NumeroPointFichierSequence As Long
        Dim InfoDBF As FileInfo = New FileInfo(FichierDbf)
        TailleDbf = InfoDBF.Length

        ReDim TabNomVar(1)
        ReDim ListNumOctetsDansTableauNumericsDBF(1)
        Dim IdentifiantDuCodageDBF(1) As String
        ' Lire

        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        Dim FileStreamBinairesDbf As New FileStream(FichierDbf, FileMode.Open, FileAccess.Read)
        Dim BinaryReaderDbf As New BinaryReader(FileStreamBinairesDbf, System.Text.Encoding.GetEncoding(28591))
        Try
        ' The DBF header keeps the record count as an Int32 at byte 4 and the header length as an
        ' Int16 at byte 8. The record count is checked against the file size further down.
        BinaryReaderDbf.BaseStream.Seek(4, 0)
        NombreEnregistrementsDBF = BinaryReaderDbf.ReadInt32()
        BinaryReaderDbf.BaseStream.Seek(8, 0)
        Dim Adresse As Long = BinaryReaderDbf.ReadInt16

        ' Lire les octets de l'en-tête
        BinaryReaderDbf.BaseStream.Seek(0, 0)
        Dim TabOctetEnTete(Adresse) As Object
        BinaryReaderDbf.ReadBytes(Adresse)

        ' Lire les noms des variables et déterminer les adresses des textes des variables
        ' Lire les noms des variables
        BinaryReaderDbf.BaseStream.Seek(32, 0)
        NombreDeVariablesDbf = 0

        Do
            ' Lire une ligne de nom du fichier .DBF 
            Dim NomTemp As String = New String(BinaryReaderDbf.ReadChars(16))
            NombreDeVariablesDbf = NombreDeVariablesDbf + 1
            ReDim Preserve TabNomVar(NombreDeVariablesDbf)
            ReDim Preserve IdentifiantDuCodageDBF(NombreDeVariablesDbf)
            ReDim Preserve ListNumOctetsDansTableauNumericsDBF(NombreDeVariablesDbf)
            TabNomVar(NombreDeVariablesDbf) = Mid(NomTemp, 1, 11)
            ' Coder tous les caractères non UNICODE
            TabNomVar(NombreDeVariablesDbf) = NettoyerNomVarDBF(TabNomVar(NombreDeVariablesDbf))
            IdentifiantDuCodageDBF(NombreDeVariablesDbf) = Mid(NomTemp, 12, 1)
            Dim NumOctets() As Byte
            NumOctets = BinaryReaderDbf.ReadBytes(1)
            ListNumOctetsDansTableauNumericsDBF(NombreDeVariablesDbf) = NumOctets(0)

            NomTemp = New String(BinaryReaderDbf.ReadChars(15))

            ' The descriptor list ends at the 13 (0x0D) terminator byte. PeekChar gives an
            ' integer, so it is compared here as the text "13".
            RecordEnd = BinaryReaderDbf.PeekChar()
        Loop While RecordEnd <> "13"

        ' Lire le dernier octet 13 de fin d'en-tête
        BinaryReaderDbf.ReadChars(2)

        ' Borner le nombre d'enregistrements à ce que contient réellement le fichier
        Dim TailleEnregistrement As Long = 1
        For V As Long = 1 To NombreDeVariablesDbf
            TailleEnregistrement += ListNumOctetsDansTableauNumericsDBF(V)
        Next
        ' The +1 gives back the deletion flag already consumed. For example, 160 bytes left at
        ' Position gives (160 + 1) \ 16 = 10 records at most.
        Dim NombreMaxEnregistrements As Long = Math.Max(0L, TailleDbf - BinaryReaderDbf.BaseStream.Position + 1) \ TailleEnregistrement
        ' A negative or overstated header count is clamped, so the read loop never runs past the
        ' data.
        If NombreEnregistrementsDBF < 0 Then NombreEnregistrementsDBF = 0
        If NombreEnregistrementsDBF > NombreMaxEnregistrements Then NombreEnregistrementsDBF = NombreMaxEnregistrements

        ' Modifier la dimension du tableau de data car ajout du numéro de fichier SHP dans première colonne de TabDbf
        ReDim TabDbf(NombreDeVariablesDbf + 2, NombreEnregistrementsDBF)

        ' Lire les noms des variables
        For V As Long = 1 To NombreDeVariablesDbf
            TabDbf(V, 0) = TabNomVar(V)
        Next

        ' Lire la valeur des variables
        For E As Long = 1 To NombreEnregistrementsDBF                     ' E = numéro de l'enregistrement
            For V As Long = 1 To NombreDeVariablesDbf ' V = numéro de la variable

                ' Lire le contenu de la variable
                Dim tabOctetsContenuDansDbf() As Byte = BinaryReaderDbf.ReadBytes(ListNumOctetsDansTableauNumericsDBF(V))
                DbfTemp = ""
                ' Analyser les différents cas de codage

                EncodageDBF = UCase(EncodageDBF)
                DbfTemp = EncoderDBF(EncodageDBF, tabOctetsContenuDansDbf)
                DbfTemp = LTrim(DbfTemp)
                DbfTemp = RTrim(DbfTemp)
                ' NUL padding is removed after trimming, so a value that is only NULs ends up
                ' empty.
                DbfTemp = Replace(DbfTemp, Chr(0), "")
                TabDbf(V, E) = DbfTemp
            Next
            ' Lire l'octet à la fin d'un enregistrement
            BinaryReaderDbf.ReadChars(1)
        Next

        ' Homogénéiser les types = Text, sans espace de fin de chaine et en majuscules
        For V As Long = 1 To NombreDeVariablesDbf
            For E As Long = 1 To NombreEnregistrementsDBF     ' E = numéro de l'enregistrement
                Texte = TabDbf(V, E)
                Texte = RTrim(Texte)
                Texte = LTrim(Texte)
                TabDbf(V, E) = UCase(Texte)
            Next
        Next

        ' Créer la variable "Séquence de comptage"
        NombreDeVariablesDbf = NombreDeVariablesDbf + 1
        TabDbf(NombreDeVariablesDbf, 0) = "SEQUENCE"
        ' Str puts a leading space before non-negative numbers, so this is the digit count of the
        ' total. For example, 250 records give " 250", which is 3 digits.
        NumeroPointFichierSequence = Len(Str(NombreEnregistrementsDBF)) - 1

        ' Ajouter à chaque enregistrement de la nouvelle variable la séquence de numérotation
        For E As Long = 1 To NombreEnregistrementsDBF
            FichierSequence = Str(E)
            FichierSequence = Mid(FichierSequence, 2)
            DecalageSEQUENCE2 = Len(FichierSequence)

            Dim DecalageSequence3 As Long = NumeroPointFichierSequence - DecalageSEQUENCE2
            PrefixeSequence = ""
            ' Each number is zero-padded to that width, so the values sort as text. For example,
            ' record 7 of 250 becomes "007".
            For k As Long = 1 To DecalageSequence3
                PrefixeSequence = PrefixeSequence + "0"
            Next
            TabDbf(NombreDeVariablesDbf, E) = PrefixeSequence + FichierSequence
        Next

        'Créer une Variable "PREFIXE/SEQUENCE"
        Prefixe = Path.GetFileName(FichierDbf)

        ' Récupérer le préfixe FIC = Nom du fichier Shape sans extension et en UPPERCASE
        ' Former une identification qui combine *_FIC et sequence .....
        Dim ExtensionSHP As String = Path.GetExtension(FichierDbf)
        Dim NumSeparateurSHP As Long = InStr(1, Prefixe, ExtensionSHP, 0)
        ' InStr compares in binary mode on the name as given. The layer name is the uppercased
        ' part before the extension.
        Prefixe = UCase(Mid(Prefixe, 1, NumSeparateurSHP - 1)) 'restaurer le nom de couche sans extension
        NombreDeVariablesDbf = NombreDeVariablesDbf + 1
        TabDbf(NombreDeVariablesDbf, 0) = "PREFIXE/SEQUENCE"
        For k As Long = 1 To NombreEnregistrementsDBF
            ' For example, a file COMMUNES.dbf gives record 7 of 250 the value "COMMUNES007".
            TabDbf(NombreDeVariablesDbf, k) = Prefixe + TabDbf(NombreDeVariablesDbf - 1, k)
        Next

        Finally
            BinaryReaderDbf.Close()
        End Try
        Return
    End Sub


End Module
