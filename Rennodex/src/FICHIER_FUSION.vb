''' <summary>
''' Merges a second statistics file, either text or Excel, into the statistics table that is already
''' loaded, matching rows by their identifier. FusionnerStatistiques controls the whole process. It
''' gets a path from FusionChoixFichier and fills the module-wide Fusion* arrays with the text or
''' Excel reader. FusionStatTyperVariable then types every merged variable and gives its name a _Q_,
''' _R_ or _N_ ending. Next, FusionnerTabloStat appends the new columns to TabloStat, and Jointure
''' runs last. The order is fixed: typing reads the rows the reader stored and fills
''' FusionNomVarStatSansType, and the merge copies those names.
''' </summary>
Module FICHIER_FUSION

    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '##########
    '########## Fusionner_tabloStat
    '##########
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    Public Sub FusionnerStatistiques()

        Dim ext_ As String

        Fform1.PictureBox3.Visible = False

        Dim FusionFichierStat As String = ""

        '#################################################################
        'Récupérer le nom de fichier des données statistiques
        '#################################################################
        FusionChoixFichier(FusionFichierStat)
        ' An empty name means the dialog was cancelled; FusionChoixFichier empties it then, also
        ' after a refused file.
        If Not (FusionFichierStat = "") Then
            ' UCase makes the test ignore case, so a file named Data.Xlsx gives ".XLSX" and goes
            ' to the Excel reader. FusionChoixFichier only returns an empty name or one of these
            ' four extensions, so one of the two branches always runs.
            ext_ = UCase(IO.Path.GetExtension(FusionFichierStat))
            If ext_ = ".TXT" Then
                Fform1.GroupBox2.Text = RechercheResource("T0485")
                FusionStatLireFichierTexte(FusionFichierStat)
                Application.DoEvents()
            ElseIf ext_ = ".XLS" Or ext_ = ".XLSX" Or ext_ = ".XLSM" Then
                FusionStatLireFichierExcel(FusionFichierStat)
                Application.DoEvents()
            End If
            ' Typing has to come after reading, because it scans the values in FusionTabloStat. It
            ' has to come before the merge, because it builds FusionNomVarStatSansType, which
            ' FusionnerTabloStat copies into NomVarStatSansType.
            FusionStatTyperVariable()
            '###############################################################
            'Ajouter les enregistrements du fichier statistique dans tabloStat
            '###############################################################
            FusionnerTabloStat()
            '#################################################################
            'Rectifier le tabloFond, correspondant au fond de carte et liant
            'les données statistiques
            '#################################################################
            Fform1.GroupBox2.Text = RechercheResource("T0486")
            ' Jointure works on the merged TabloStat, so it must come after FusionnerTabloStat.
            ' The flag is set only when a file was actually merged.
            Jointure()
            YaFondEtStatsOuverts = True
        End If

    End Sub
    ''' <summary>
    ''' Ajoute au tableau chargé (TabloStat, NumVarStat variables) les FusionNumVarStat variables du
    ''' tableau fusionné : chaque ligne reçoit les valeurs de la ligne de même identifiant
    ''' (StringManquant sans elle) ; une ligne du seul tableau fusionné s'ajoute avec les anciennes
    ''' variables manquantes. Noms et types suivent ; NouvelleVariable est déjà prolongé par
    ''' FusionStatTyperVariable.
    ''' </summary>
    Private Sub FusionnerTabloStat()
        ' The merged variables are placed after the loaded ones. With 3 loaded variables and 2
        ' merged ones, NumVarTotal is 5, and merged variables 1 and 2 go to indexes 4 and 5.
        Dim NumVarTotal As Integer = NumVarStat + FusionNumVarStat
        ' Preserve keeps the existing names and types at 1..NumVarStat. Index 0 is left unused,
        ' because every loop here starts at 1.
        ReDim Preserve NomVarStat(NumVarTotal), NomVarStatSansType(NumVarTotal), TypeStat(NumVarTotal)
        For v As Integer = 1 To FusionNumVarStat
            NomVarStat(NumVarStat + v) = FusionNomVarStat(v)
            NomVarStatSansType(NumVarStat + v) = FusionNomVarStatSansType(v)
            TypeStat(NumVarStat + v) = FusionTypeStat(v)
        Next v

        ' The dictionary maps an identifier to its row. If the loaded table has duplicate
        ' identifiers, the ContainsKey check keeps the first row, and Add does not throw on the
        ' repeated key. Keys are compared as exact strings, so "a1" and "A1" are different rows.
        Dim Lignes As New Dictionary(Of String, Long)
        For n As Long = 1 To NumLignesFichierStat
            If Not Lignes.ContainsKey(TabloStat(n).Iden) Then Lignes.Add(TabloStat(n).Iden, n)
            ' Every existing row gets the new slots, filled with StringManquant first. A loaded
            ' row with no partner in the merged file therefore shows the new variables as missing.
            ReDim Preserve TabloStat(n).ValeurStat(NumVarTotal)
            For v As Integer = NumVarStat + 1 To NumVarTotal
                TabloStat(n).ValeurStat(v) = StringManquant
            Next v
        Next n

        For f As Long = 1 To FusionNumLignesFichierStat
            Dim Ligne As Long
            ' For an identifier that is not found, a row is appended. For example, with 100 loaded
            ' rows the new row is 101, its old variables are all StringManquant, and only the
            ' merged columns are filled below.
            If Not Lignes.TryGetValue(FusionTabloStat(f).Iden, Ligne) Then
                NumLignesFichierStat += 1
                Ligne = NumLignesFichierStat
                ReDim Preserve TabloStat(Ligne)
                TabloStat(Ligne).Iden = FusionTabloStat(f).Iden
                TabloStat(Ligne).Nom = FusionTabloStat(f).Nom
                ReDim TabloStat(Ligne).ValeurStat(NumVarTotal)
                For v As Integer = 1 To NumVarTotal
                    TabloStat(Ligne).ValeurStat(v) = StringManquant
                Next v
                ' The new identifier is registered, so a later merged row with the same identifier
                ' writes into this row instead of appending another one. Later values win.
                Lignes.Add(TabloStat(Ligne).Iden, Ligne)
            End If
            ' Merged variable v always goes to column NumVarStat + v. This works because
            ' NumVarStat still holds the old count at this point.
            For v As Integer = 1 To FusionNumVarStat
                TabloStat(Ligne).ValeurStat(NumVarStat + v) = FusionTabloStat(f).ValeurStat(v)
            Next v
        Next f
        ' This update comes last. Changing NumVarStat earlier would shift every offset used in the
        ' loops above.
        NumVarStat = NumVarTotal
    End Sub
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    Private Sub FusionChoixFichier(ByRef FusionFichierStat As String)
        Dim tit, ext, ext2, NomFichierStatSansExt, txt As String
        '###########################################################
        'Fixer l'environnement
        '###########################################################
        RepertoireMesDocumentsRennodex()
        '#########################################################
        'Définir les éléments propres à la boite de dialogue OpenFile
        '#########################################################
        tit = RechercheResource("T0029")
        txt = RechercheResource("T0030")
        ext2 = RechercheResource("T0032") & vbCrLf & RechercheResource("T0538")
        ' The filter is one "description|patterns" pair with the four patterns separated by
        ' semicolons, so all accepted types are listed together under one entry.
        ext = tit & "|" & "*.txt" & ";" & "*.xls" & ";" & "*.xlsx" & ";" & "*.xlsm"
' The dialog returns here when the chosen extension is refused, and a fresh dialog is created on
' each pass.
Ici:
        Dim DialoguechoixFichierStat As New OpenFileDialog

        With DialoguechoixFichierStat
            .InitialDirectory = CheminMesDocumentsRennodex
            ' With DereferenceLinks on, choosing a .lnk shortcut, such as the ones this method
            ' creates, returns the path of its target.
            .DereferenceLinks = True
            .FileName = ""
            .Filter = ext
            .Title = txt

            'Afficher la boîte de dialogue et récupérer le fichier
            If .ShowDialog = DialogResult.OK Then
                FusionFichierStat = .FileName
            Else
                ' Cancelling gives an empty name, which the caller treats as "do nothing". Style
                ' 48 shows the warning icon.
                FusionFichierStat = ""
                MsgBox(ext2, 48, "Rennodex")
                Exit Sub
            End If
        End With
        ' Keeps only the bare name: "C:\data\France.xlsx" becomes "France", which names the
        ' shortcut.
        NomFichierStatSansExt = IO.Path.GetFileName(FusionFichierStat)
        NomFichierStatSansExt = IO.Path.GetFileNameWithoutExtension(NomFichierStatSansExt)
        ' The shortcut path is built by plain concatenation, so the folder string is expected to
        ' end with a separator. Any failure to create or save the shortcut is ignored by the empty
        ' Catch and does not stop the merge.
        Try
            'Creer le raccourci dans le répertoire des documents.
            RaccourcisFichier = WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & NomFichierStatSansExt & ".lnk")
            With RaccourcisFichier
                .TargetPath = FusionFichierStat
                ' In a shell shortcut, WindowStyle 1 opens the target in a normal window.
                .WindowStyle = 1
                .Description = "Données statistiques"
                .Save()
            End With
        Catch
        End Try


        ' The filter only limits what the dialog lists, and a typed name can carry any extension.
        ' The extension is therefore checked again here, and the dialog reopens until one of the
        ' four is chosen or the user cancels.
        If UCase(IO.Path.GetExtension(FusionFichierStat)) <> ".TXT" And
            UCase(IO.Path.GetExtension(FusionFichierStat)) <> ".XLSX" And
            UCase(IO.Path.GetExtension(FusionFichierStat)) <> ".XLSM" And
            UCase(IO.Path.GetExtension(FusionFichierStat)) <> ".XLS" Then
            MsgBox(RechercheResource("T0518") & " : .txt ou .xls ou .xlsx ou .xlsm" & vbCrLf & vbCrLf & RechercheResource("T0519"), 48, "Rennodex")
            GoTo Ici
        End If

    End Sub



    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    'Déterminer le type de chaque variable
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    Private Sub FusionStatTyperVariable()
        Dim v As Long, l As Long
        Dim VarName, VarNameMAJ As String
        Dim a, b, c As Long
        Dim Caractere As String
        Dim las12 As Object
        Dim NouvelleVariable2 As Long
        '############################################################################################
        'Le type de la variable va être déterminé d'abord en fonction de variables facilement identifiables
        'Èb___Q signifie type quantitatif (ex.: Export_Q_)
        'Èb___R signifie type rapport (ex.: Export_R_)
        'Èb___N signifie type nominal (ex.: Export_N_)
        'S'il y aucune de ces indications, ce sera forcément l'un des 2 autres trois types (relatif, quantitatif, nominal)
        '#############################################################################################
        TypesVariablesDansNomsVariables = True
        ' A name that ends exactly in a marker gets its type from that marker. Any other name has
        ' its type inferred from its values, and the matching marker is then appended to the name.
        For v = 1 To FusionNumVarStat
            VarName = FusionNomVarStat(v)
            VarNameMAJ = UCase(VarName)
            a = InStr(1, VarNameMAJ, "_Q_")
            b = InStr(1, VarNameMAJ, "_R_")
            c = InStr(1, VarNameMAJ, "_N_")
            ' A test of a = Len - 2 means the marker fills the last three characters. "Export_Q_"
            ' has length 9 and InStr finds "_Q_" at 7 = 9 - 2. InStr finds only the first
            ' occurrence, so "A_Q_B" (2 ≠ 3) and "X_Q_Y_Q_" (2 ≠ 6) both go to value inference.
            If a = Len(VarName) - 2 And a > 0 Then
                FusionTypeStat(v) = "TypeQuantité"
            ElseIf b = Len(VarName) - 2 And b > 0 Then
                FusionTypeStat(v) = "TypeRapport"
            ElseIf c = Len(VarName) - 2 And c > 0 Then
                FusionTypeStat(v) = "TypeNominal"
            Else
                ' A single variable without a marker is enough to clear the flag for the whole
                ' file.
                TypesVariablesDansNomsVariables = False
                ' Every row is checked in turn. For each value, every character must be a digit or
                ' one of E + - . , for the variable to stay numeric. A lowercase "e", as in "1e5",
                ' makes it nominal. An empty value passes this test.
                For l = 1 To FusionNumLignesFichierStat
                    VarName = FusionTabloStat(l).ValeurStat(v)
                    For c = 1 To Len(VarName)
                        Caractere = Mid(VarName, c, 1)
                        Select Case Caractere
                            ' Continue For inside Select Case goes on to the next character of the
                            ' For c loop, not to the next row.
                            Case "0" : Continue For
                            Case "1" : Continue For
                            Case "2" : Continue For
                            Case "3" : Continue For
                            Case "4" : Continue For
                            Case "5" : Continue For
                            Case "6" : Continue For
                            Case "7" : Continue For
                            Case "8" : Continue For
                            Case "9" : Continue For
                            Case "E" : Continue For
                            Case "+" : Continue For
                            Case "-" : Continue For
                            Case "." : Continue For
                            Case "," : Continue For
                            Case Else
                                ' The first non-numeric character anywhere decides the variable is
                                ' nominal. The name gets "_N_" and the remaining rows are skipped.
                                FusionTypeStat(v) = "TypeNominal"
                                VarName = FusionNomVarStat(v)
                                VarName = VarName & "_N_"
                                FusionNomVarStat(v) = VarName
                                GoTo ProchaineVariable
                        End Select
                    Next c
                    ' Val reads only a period as the decimal mark. Val("2.5") is 2.5, which
                    ' differs from Int(2.5) = 2, so the variable is a ratio. Val("2,5") stops at
                    ' the comma and gives 2, which counts as a whole number.
                    If Val(VarName) <> Int(Val(VarName)) Then
                        FusionTypeStat(v) = "TypeRapport"
                        VarName = FusionNomVarStat(v)
                        VarName = VarName & "_R_"
                        FusionNomVarStat(v) = VarName
                        GoTo ProchaineVariable
                    End If
                Next l
                ' This is reached only when every row passed both tests, so every value was a
                ' whole number.
                FusionTypeStat(v) = "TypeQuantité"
                VarName = FusionNomVarStat(v)
                VarName = VarName & "_Q_"
                FusionNomVarStat(v) = VarName
            End If
ProchaineVariable:
        Next v
        ReDim FusionNomVarStatSansType(FusionNumVarStat)
        ReDim las12(FusionNumVarStat)
        ' NouvelleVariable2 is the current upper bound of NomVarStatSansType. FusionnerTabloStat
        ' has not run yet, so that bound still reflects the loaded table. With a bound of 5 and 3
        ' merged variables, NouvelleVariable grows to 8 and slots 6 to 8 are set True.
        NouvelleVariable2 = UBound(NomVarStatSansType)
        'Pour le cas où on fait plusieurs fois une fusion de fichiers statistiques
        ReDim Preserve NouvelleVariable(FusionNumVarStat + NouvelleVariable2)
        '##############################################################################
        'ATTENTION, ce qui suit concerne le fichier statistique original et non pas la fusion
        'Pour toutes les variables statistiques, le type est en fonction de la dernière variable
        '##############################################################################
        For v = 1 To FusionNumVarStat
            VarName = FusionNomVarStat(v)
            ' Every name now ends in a three-character marker, either found at the end or appended
            ' above. Dropping the last three characters is therefore exact: "Export_Q_" becomes
            ' "Export".
            FusionNomVarStatSansType(v) = Mid(VarName, 1, Len(VarName) - 3)
            las12(v) = False
            NouvelleVariable(NouvelleVariable2 + v) = True
        Next v
    End Sub
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    Private Sub FusionStatLireFichierTexte(ByVal FusionFichierStat As String)
        Dim FusionFileNum As Object
        Dim ligneBis As String
        Dim LongLigneBis As Long
        Dim DebutAccoladeCodePageAscii, FinAccoladeCodePageAscii As Long
        Dim codepageAscii As String = ""
        Dim selectEncodageAccolade As Boolean = False

        Dim varname, VarNameMAJ As String
        Dim TailleFichier As Long

        Dim chaine15 As String
        Dim OffsetDebutStat As Integer
        Dim scan As Long
        Dim v As Long
        Dim a As Long

        '#########################################################################################################################################################
        'Rechercher si le nom du fichier contient un codepage Ascii : "nom de fichier{codepage}.txt" (ex.: France{936}.txt, Japon{932}.txt, Winguyen.txt{Big5}.txt etc.)
        '#########################################################################################################################################################
        DebutAccoladeCodePageAscii = InStr(1, FusionFichierStat, "{")
        FinAccoladeCodePageAscii = InStr(1, FusionFichierStat, "}")
        Try
            If DebutAccoladeCodePageAscii > 0 And FinAccoladeCodePageAscii > 0 Then
                codepageAscii = Mid(FusionFichierStat, DebutAccoladeCodePageAscii + 1, FinAccoladeCodePageAscii - DebutAccoladeCodePageAscii - 1)
                codepageAscii = Trim(codepageAscii)
                If Len(codepageAscii) > 0 Then
                    selectEncodageAccolade = True
                End If
            End If
        Catch
        End Try
        '############################################
        'Ouvrir le fichier Texte
        '############################################
        TailleFichier = FileLen(FusionFichierStat)
        Fform1.GroupBox2.Text = RechercheResource("T0486")
        BarreInitialiser_Form1(TailleFichier)

        If selectEncodageAccolade = False Then
            FusionFileNum = New IO.StreamReader(FusionFichierStat, System.Text.Encoding.Default)
        Else
            Try
                ' If GetEncoding does not know the name, it throws. The file is then read with the
                ' default encoding, and ErreurEncodage reports the name that was given.
                FusionFileNum = New IO.StreamReader(FusionFichierStat, System.Text.Encoding.GetEncoding(codepageAscii))
            Catch
                FusionFileNum = New IO.StreamReader(FusionFichierStat, System.Text.Encoding.Default)
                ErreurEncodage(codepageAscii)
            End Try
        End If

        Try
            '############################################
            'Récupérer la ligne des noms des colonnes
            '############################################
            ligneBis = FusionFileNum.ReadLine()
            ligneBis = Trim(ligneBis)
            'Enlever le caractère ChrW(0)
            'ce caractère est non imprimable mais il perturbe le traitement
            ligneBis = Replace(ligneBis, ChrW(0), "")
            ' Progress starts from the header length and adds the length of each data line.
            LongLigneBis = Len(ligneBis)
            'Stocker dans tabloCol les noms des colonnes
            FusionStatLireNomVariablesFichierTexte(ligneBis)
            '#########################################################################
            'Vérifier si la première variable est nom
            '#########################################################################
            okVariableNom = False
            ' RechercheVariableNom checks the second header name to decide whether column 2 holds
            ' names. With names, the offset is 2 (identifier plus name); without, it is 1. For
            ' example, 6 columns with a name column give 4 variables. A header with a single field
            ' leaves no index 2, and the Catch below reports that.
            okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
            If okVariableNom Then
                OffsetDebutStat = 2
            Else
                OffsetDebutStat = 1
            End If

            '############################################
            'Redéfinir les coordonnées de l'objet
            FusionNumVarStat = FusionNumColFichierStat - OffsetDebutStat
            ' Variable v is taken from column v + offset, so with offset 2 the first variable is
            ' column 3.
            ReDim Preserve FusionTypeStat(FusionNumVarStat)
            ReDim FusionNomVarStat(FusionNumVarStat)
            For scan = 1 To FusionNumVarStat
                FusionNomVarStat(scan) = FusionNomColFichierStat(scan + OffsetDebutStat)
            Next scan
            '#######################################################################
            'Rechercher si des variables ont le même nom mais de type Q, R et N
            'ajouter _Q_, _R_, et _N_ lorsque c'est le cas avant tout traitement
            '#######################################################################
            For v = 1 To FusionNumVarStat
                varname = FusionNomVarStat(v)
                varname = Trim(varname)
                a = InStr(1, varname, "_R_")
                If a = 0 Then
                    a = InStr(1, varname, "_Q_")
                End If
                If a = 0 Then
                    a = InStr(1, varname, "_N_")
                End If
                If a > 0 Then
                    VarNameMAJ = Mid(varname, 1, a - 1)
                    VarNameMAJ = Trim(VarNameMAJ)
                    VarNameMAJ = VarNameMAJ & Mid(varname, a)
                    FusionNomVarStat(v) = VarNameMAJ
                End If
            Next v

            '##########################################################
            'Lire les infos sur les stats et les mettre dans TabStat
            '##########################################################
            ReDim FusionTabloStat(0)
            ReDim FusionTabloStat(0).ValeurStat(0)
            FusionNumLignesFichierStat = 0
            Do
                ligneBis = FusionFileNum.ReadLine()
                LongLigneBis = LongLigneBis + Len(ligneBis)

                BarreMAJ_Form1(LongLigneBis)

                ' ReadLine returns Nothing at the end of the file. In VB an empty string also
                ' compares equal to Nothing, so a blank line ends the loop too and rows after it
                ' are not read.
                If ligneBis = Nothing Then
                    Exit Do
                End If
                FusionNumLignesFichierStat = FusionNumLignesFichierStat + 1
                'Lire une ligne du fichier Texte contenant les données statistques
                FusionStatLireLigne(ligneBis, FusionNumLignesFichierStat, OffsetDebutStat)
                If ligneBis = Nothing Then Exit Do
            Loop

            ' Cuts the array down to the rows actually counted, dropping the unused slots left
            ' from the 10000-row blocks.
            ReDim Preserve FusionTabloStat(FusionNumLignesFichierStat)
            FusionFileNum.Close()
            '############################################
            'Erreur à l'ouverture du Fichier
            '############################################
        Catch ex As Exception
            ' Any read error, including one in the header, is shown in a message. After that, the
            ' progress bar is closed on both paths.
            chaine15 = RechercheResource("T0158") & vbCrLf
            chaine15 = chaine15 & vbCrLf & FichierStat & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0148")
            MsgBox(chaine15, MsgBoxStyle.Critical, "Rennodex")
        End Try
        '############################################
        'Supprimer la barre de progression
        '############################################
        BarreFermer_Form1()

    End Sub


    '#######################################################################################""""
    '#######################################################################################""""
    '#######################################################################################""
    '##########
    '########## StatLirelesnomsdestades du fichier fichier
    '##########
    '#######################################################################################""""
    '#######################################################################################""""
    '#######################################################################################""
    Private Sub FusionStatLireNomVariablesFichierTexte(ByVal txt As String)
        Dim scan As Long
        Dim varname As String
        Dim tabloResult() As String
        Dim NumChamps As Integer
        ' The loop below reads the split fields from index 1 to NumChamps, matching the 1-based
        ' column numbering used everywhere else.
        StatRechercherChamps(txt, tabloResult, NumChamps)
        FusionNumColFichierStat = NumChamps
        ReDim FusionNomColFichierStat(FusionNumColFichierStat)
        For scan = 1 To FusionNumColFichierStat
            varname = tabloResult(scan)
            ' Header names are cleaned as follows: "&" is dropped, "#" and "'" become "_", and
            ' each run of parentheses becomes a single bracket, longest runs first, with leftover
            ' runs of brackets collapsed. For example, "Pop((2010))" becomes "Pop[2010]".
            varname = Replace(varname, "&", "")
            varname = Replace(varname, "#", "_")
            varname = Replace(varname, "(((((", "[")
            varname = Replace(varname, "((((", "[")
            varname = Replace(varname, "(((", "[")
            varname = Replace(varname, "((", "[")
            varname = Replace(varname, "(", "[")
            varname = Replace(varname, ")))))", "]")
            varname = Replace(varname, "))))", "]")
            varname = Replace(varname, ")))", "]")
            varname = Replace(varname, "))", "]")
            varname = Replace(varname, ")", "]")
            varname = Replace(varname, "[[[[[", "[")
            varname = Replace(varname, "[[[[", "[")
            varname = Replace(varname, "[[[", "[")
            varname = Replace(varname, "[[", "[")
            varname = Replace(varname, "]]]]]", "]")
            varname = Replace(varname, "]]]]", "]")
            varname = Replace(varname, "]]]", "]")
            varname = Replace(varname, "]]", "]")
            varname = Replace(varname, "'", "_")

            varname = Trim(varname)
            FusionNomColFichierStat(scan) = varname
        Next scan
    End Sub

    '#######################################################################################""
    '#######################################################################################""
    '#######################################################################################""
    '########## lire une ligne du fichier Singlets
    '#######################################################################################""
    '#######################################################################################""
    '#######################################################################################""
    Private Sub FusionStatLireLigne(ByVal txt As String, ByVal FusionNumLignesFichierStat As Long, ByVal OffsetDebutStat As Integer)
        Dim scan As Long
        Dim value As String
        Dim varname2 As String
        Dim tabloResult() As String
        Dim NumChamps As Integer
        Dim a As Long
        Dim x As Double
        '#######################################################################################""
        'La première colonne peut être un nom ou une donnée
        '#######################################################################################""

        StatRechercherChamps(txt, tabloResult, NumChamps)
        ' Writing to a row past the array bound throws. The Catch adds one block of rows and
        ' repeats the write, so the first data row (bound 0) triggers the first block.
        Try
            FusionTabloStat(FusionNumLignesFichierStat).Matched = 0
        Catch ex2 As Exception
            FusionStatAllouerMemoire()
            FusionTabloStat(FusionNumLignesFichierStat).Matched = 0
        End Try
        ReDim Preserve NomVarStat(UBound(NomVarStat) + NumChamps)
        For scan = 1 To NumChamps
            value = tabloResult(scan)
            value = LTrim(value)
            value = RTrim(value)
            '###################################################################
            'La première variable ne peut actuellement pas être numérique
            '###################################################################
            Select Case scan
                Case 1
                    value = Replace(value, "&", "")
                    value = Replace(value, "#", "_")
                    value = Replace(value, "(", "[")
                    value = Replace(value, ")", "]")
                    FusionTabloStat(FusionNumLignesFichierStat).Iden = value
                    Continue For
                Case 2
                    '#######################################################################################""
                    'La deuxième colonne peut être un nom ou une donnée
                    '#######################################################################################""
                    okVariableNom = False
                    ' Column 2 goes into Nom only when its header is recognised as a name column.
                    ' In that case parentheses are removed, not turned into brackets. Otherwise
                    ' the cell is the value of variable 2 - offset, which is variable 1.
                    okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
                    If okVariableNom Then
                        value = Replace(value, "&", "")
                        value = Replace(value, "(", "")
                        value = Replace(value, ")", "")
                        FusionTabloStat(FusionNumLignesFichierStat).Nom = value
                        Continue For
                    End If
                    value = StatVerifierValeurLue(value)
                    If Not value = StringManquant Then
                        'Si c'est DENSI ou DICHT
                        varname2 = FusionNomVarStat(scan - OffsetDebutStat)
                        ' Variables whose name contains DENSI or DICHT are stored as natural
                        ' logarithms, so 100 becomes about 4.605. ToString follows the current
                        ' culture, so any decimal comma is turned into a period.
                        a = InStr(1, UCase(varname2), "DENSI")
                        If a = 0 Then a = InStr(1, UCase(varname2), "DICHT")
                        If a > 0 Then
                            x = Val(value)
                            If x > 0 Then
                                x = Math.Log(x)
                                value = x.ToString
                                value = Replace(value, ",", ".")
                                FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = StatVerifierValeurLue(value)
                                Continue For
                            Else
                                ' A zero, negative or non-numeric density has no logarithm and is
                                ' stored as -10 ^ 99. Exponentiation binds tighter than negation,
                                ' so this is -1E+99.
                                FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = -10 ^ 99
                                Continue For
                            End If
                        Else
                            FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = StatVerifierValeurLue(value)
                            Continue For
                        End If
                    Else
                        ' A value that StatVerifierValeurLue turned into StringManquant is stored
                        ' as it is, without the density conversion.
                        FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = value
                    End If
                ' This branch handles column 2 without names and every column from 3 on, in the
                ' same way as the value path of Case 2.
                Case Else
                    '######################################################################################################
                    'Vérifier si la valeur est vide ou non ("manquant","tirets" ,"EMPTY" ou " ")
                    'Si c'est le cas, renvoie ces mots dans value2 et affecter value à tabloStat
                    '######################################################################################################
                    value = StatVerifierValeurLue(value)
                    If Not value = StringManquant Then
                        'Si c'est DENSI ou DICHT
                        varname2 = FusionNomVarStat(scan - OffsetDebutStat)
                        a = InStr(1, UCase(varname2), "DENSI")
                        If a = 0 Then a = InStr(1, UCase(varname2), "DICHT")
                        If a > 0 Then
                            x = Val(value)
                            If x > 0 Then
                                x = Math.Log(x)
                                '####################################################################
                                'Conversion de la chaine de caractère pour les décimales n'utilise pas une virgule mais  un point
                                '####################################################################
                                value = x.ToString
                                value = Replace(value, ",", ".")
                                FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = StatVerifierValeurLue(value)
                                Continue For
                            Else
                                FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = -10 ^ 99
                                Continue For
                            End If
                        Else
                            FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = StatVerifierValeurLue(value)
                            Continue For
                        End If
                    Else
                        FusionTabloStat(FusionNumLignesFichierStat).ValeurStat(scan - OffsetDebutStat) = value
                    End If
            End Select
        Next scan
    End Sub

    '##################################################################################################################
    '##################################################################################################################
    '##########
    '########## Allouer de Place ds FusionTabloStat() (cas de fichier non trié)
    '##########
    '##################################################################################################################
    '##################################################################################################################
    Private Sub FusionStatAllouerMemoire()
        Dim scan As Long
        Dim a As Long

        ' The merged rows grow by one block of 10000 past their own bound: 0 gives 10000, then 20000.
        a = UBound(FusionTabloStat) + 10000

        ReDim Preserve FusionTabloStat(a)
        ' Each slot from the current row count up to the new bound gets a ValeurStat sized to
        ' FusionNumVarStat. Preserve keeps the values of any row already filled. For example, the
        ' first call at row 1 grows the array to 10000 and sizes rows 1 to 10000.
        For scan = FusionNumLignesFichierStat To a
            ReDim Preserve FusionTabloStat(scan).ValeurStat(FusionNumVarStat)
        Next scan
    End Sub


    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '
    '                     Lire le fichier Excel
    '
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    '############################################################################################
    Private Sub FusionStatLireFichierExcel(ByVal FusionFichierStat As String)
        Dim oSheet As Object
        Dim OleConnex As String
        Dim Dtset As New DataSet
        Dim AdptC As OleDb.OleDbDataAdapter
        Dim strFeuilleNom, workSheet, strSUBString, NomFeuilleExcelSelect As String
        Dim OleConnex1 As OleDb.OleDbConnection
        Dim schemaTable As Object
        Dim NumFeuilleExcel As Integer
        Dim a, b As Long
        Dim posDensi As Long
        Dim tabloFeuillesExcel(0) As String
        Dim ligne As Object
        Dim FusionTypeVariableProvisoire As String
        Dim FusionBoiteAnnuaire, FusionBoiteNoms As String
        Dim ColNames(), FusionNomVarStatProvisoire As String
        Dim scan As Long
        Dim scan2 As Long
        Dim FusionStatExcelOffset As Integer

        '###################################################################################################################################
        'Lire le fichier. La première ligne doit être la ligne des noms de colonne. Le fichier doit être lu sous forme de chaine de caractères
        '###################################################################################################################################
        Try
            ' The ACE provider opens the workbook. HDR=Yes takes the first row as column names,
            ' and IMEX=1 reads mixed columns as text. If opening fails,
            ' ErreurOuvertureFichierFinRennodex is given the message.
            OleConnex1 = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FusionFichierStat & ";Extended Properties=""" & FICHIER_LIRE_EXCEL.VersionExcel(FusionFichierStat) & ";HDR=Yes;IMEX=1""")
            OleConnex1.Open()
        Catch ex As Exception
            ErreurOuvertureFichierFinRennodex(ex.Message, FusionFichierStat)
        End Try
        ' Field 2 of each schema row is the table name. Worksheets end in "$", or in "$'" when the
        ' name is quoted, as in "'My Sheet$'". Only those names are kept, and other tables are
        ' skipped.
        schemaTable = OleConnex1.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
        NumFeuilleExcel = 0
        For Each ligne In schemaTable.rows
            workSheet = ligne.ItemArray(2)
            a = Len(workSheet)
            strSUBString = Mid(workSheet, a, 1)
            If Not strSUBString = "$" Then
                a = Len(workSheet)
                strSUBString = Mid(workSheet, a - 1, 2)
                If strSUBString = "$'" Then
                    strSUBString = "$"
                End If
            End If
            If strSUBString = "$" Then
                NumFeuilleExcel = NumFeuilleExcel + 1
                ReDim Preserve tabloFeuillesExcel(NumFeuilleExcel)
                tabloFeuillesExcel(NumFeuilleExcel) = workSheet
            End If
        Next
        '################################################################################################
        'Afficher la lexcel si plusieurs feuilles excel
        '################################################################################################
        For scan = 1 To NumFeuilleExcel
            strFeuilleNom = tabloFeuillesExcel(scan)
            strFeuilleNom = Replace(strFeuilleNom, "'", "")
            a = Len(strFeuilleNom)
            strFeuilleNom = Mid(strFeuilleNom, 1, a - 1)
            tabloFeuillesExcel(scan) = strFeuilleNom
        Next scan
        If NumFeuilleExcel > 1 Then
            'Afficher la boîte de sélection des feuilles Excel
            FusionBoiteAnnuaire = ""
            FusionBoiteNoms = ""
            'Afficher Label8 et ListBox3
            FusionBoiteAnnuaire = RechercheResource("T0481")
            FusionBoiteNoms = RechercheResource("T0482")
            Fform1.GroupBox12.Text = FusionBoiteAnnuaire
            Fform1.Label8.Text = FusionBoiteNoms
            Fform1.ListBox3.Items.Clear()
            For scan = 1 To NumFeuilleExcel
                Fform1.ListBox3.Items.Add(tabloFeuillesExcel(scan))
            Next scan
            ' The loop waits, with DoEvents keeping the form responsive, until something sets
            ' ControleBoutonPresser. With no selection, SelectedItem gives Nothing, which equals
            ' "" in VB, so the list is shown again.
            Do
                Fform1.GroupBox12.Show()
                ControleBoutonPresser = 0
                Do While ControleBoutonPresser = 0
                    Application.DoEvents()
                Loop
                NomFeuilleExcelSelect = Fform1.ListBox3.SelectedItem
            Loop Until Not NomFeuilleExcelSelect = ""
        Else
            NomFeuilleExcelSelect = tabloFeuillesExcel(1)
        End If
        Fform1.GroupBox12.Hide()
        '#########################################################################################
        'Lire le fichier Excel sous forme de chaines de caractères
        '#########################################################################################
        OleConnex = "select * from [" & Replace(NomFeuilleExcelSelect, "]", "]]") & "$]"
        AdptC = New OleDb.OleDbDataAdapter(OleConnex, OleConnex1)
        ' Fill loads every row into the DataSet, so the connection can be closed right after and
        ' all later reading is in memory.
        AdptC.Fill(Dtset)
        OleConnex1.Close()
        '######################################################################
        'Distribuer le nom des colonnes dans un Tableau
        '######################################################################
        oSheet = Dtset.Tables(0)
        FusionNumColFichierStat = 0
        ' Column names get the same cleaning as text headers, so both readers give comparable
        ' variable names.
        For Each objDataColumn As DataColumn In oSheet.Columns
            FusionNumColFichierStat = FusionNumColFichierStat + 1
            ReDim Preserve FusionNomColFichierStat(FusionNumColFichierStat)
            FusionTypeVariableProvisoire = objDataColumn.ColumnName
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "&", "")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "#", "_")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "(((((", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "((((", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "(((", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "((", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "(", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ")))))", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "))))", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ")))", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "))", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ")", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "[[[[[", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "[[[[", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "[[[", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "[[", "[")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "]]]]]", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "]]]]", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "]]]", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "]]", "]")
            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "'", "_")
            FusionTypeVariableProvisoire = (Trim(FusionTypeVariableProvisoire))
            FusionNomColFichierStat(FusionNumColFichierStat) = FusionTypeVariableProvisoire
        Next objDataColumn
        '######################################################################
        'Vérifier si la première variable est nom
        '######################################################################
        okVariableNom = False
        okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
        If okVariableNom Then
            FusionStatExcelOffset = 2
        Else
            FusionStatExcelOffset = 1
        End If
        ' The offset decision matches the text reader: 2 when column 2 holds names, otherwise 1.
        FusionNumVarStat = FusionNumColFichierStat - FusionStatExcelOffset
        ReDim FusionTypeStat(FusionNumVarStat)
        ReDim FusionNomVarStat(FusionNumVarStat)
        '################################################################
        'Stocker les noms de variables dans FusionNomVarStat()
        '################################################################
        For scan = 1 To FusionNumVarStat
            FusionNomVarStat(scan) = FusionNomColFichierStat(scan + FusionStatExcelOffset)
        Next scan
        '#############################################################################################
        'Créer un tabloN correspondant au nom des variables
        '#############################################################################################
        ReDim ColNames(FusionNumColFichierStat)
        '######################################################################
        'Récupérer toutes les données et les mettre dans FusionTabloStat
        '######################################################################
        ReDim FusionTabloStat(1000)
        a = 0
        ' The row count starts at the full table size and is reduced below if an empty identifier
        ' ends the reading early.
        FusionNumLignesFichierStat = oSheet.Rows.Count
        Fform1.GroupBox2.Text = RechercheResource("T0483") & " : " & NomFeuilleExcelSelectionnee
        BarreInitialiser_Form1(FusionNumLignesFichierStat)
        For Each objDataRow As DataRow In oSheet.Rows
            b = 0
            a = a + 1
            BarreMAJ_Form1(a)

            For Each objDataColumn As DataColumn In oSheet.Columns
                b = b + 1
                Try
                    ' An empty cell comes back as DBNull, and converting it to String throws. The
                    ' Catch stores "" instead.
                    ColNames(b) = objDataRow(objDataColumn)
                Catch
                    ColNames(b) = ""
                End Try
            Next objDataColumn

            Try
                ' A row index past the bound throws here. The Catch adds 1000 slots and sizes the
                ' row again, so the table grows from the initial 1001 slots in steps of 1000.
                ReDim Preserve FusionTabloStat(a).ValeurStat(FusionNumVarStat)
            Catch ex As Exception
                scan2 = UBound(FusionTabloStat) + 1000
                ReDim Preserve FusionTabloStat(scan2)
                ReDim Preserve FusionTabloStat(a).ValeurStat(FusionNumVarStat)
            End Try
            For scan = 1 To FusionNumColFichierStat
                Select Case scan
                    Case 1
                        FusionTypeVariableProvisoire = ColNames(scan)
                        '#####################################################################################################
                        'Test de fin de fichiers : vérifier si le premier caractère est " " et dans ce cas redéfinir numlignes  
                        '#####################################################################################################
                        If FusionTypeVariableProvisoire = "" Then
                            FusionNumLignesFichierStat = a - 1
                            GoTo FinLecture
                        Else
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "&", "")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "#", "_")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "(", "[")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ")", "]")
                            FusionTabloStat(a).iden = FusionTypeVariableProvisoire
                            Continue For
                        End If
                    Case 2
                        ' 2 : colonne facultative
                        FusionTypeVariableProvisoire = ColNames(scan)
                        okVariableNom = False
                        okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))

                        If okVariableNom Then
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "&", "")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "#", "_")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, "(", "[")
                            FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ")", "]")
                            ' Unlike the text reader, parentheses in the name column become
                            ' brackets here instead of being removed.
                            FusionTabloStat(a).nom = FusionTypeVariableProvisoire
                            Continue For
                        End If
                        '######################################################################################""
                        'Colonne des valeurs
                        '######################################################################################""
                        If Not ColNames(scan) = "" Then
                            Dim montant As Double
                            montant = Val(StatVerifierValeurLue(ColNames(scan)))
                            FusionNomVarStatProvisoire = FusionNomVarStat(scan - FusionStatExcelOffset)
                            posDensi = InStr(1, UCase(FusionNomVarStatProvisoire), "DENSI")
                            If posDensi = 0 Then posDensi = InStr(1, UCase(FusionNomVarStatProvisoire), "DICHT")
                            If posDensi > 0 Then
                                Dim densi, y As Double
                                If montant > 0 Then
                                    densi = Math.Log(montant)
                                    y = densi
                                    FusionTypeVariableProvisoire = y.ToString
                                    FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ",", ".")
                                    FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = StatVerifierValeurLue(FusionTypeVariableProvisoire)
                                Else
                                    FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = -10 ^ 99
                                End If
                            Else
                                FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = StatVerifierValeurLue(ColNames(scan))
                            End If
                        Else
                            FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = -10 ^ 99
                        End If
                    ' Columns from 3 on, and column 2 when it is not a name column, use the same
                    ' value path.
                    Case Else
                        '######################################################################################""
                        'Colonne des valeurs
                        '######################################################################################""
                        If Not ColNames(scan) = "" Then
                            Dim montant As Double
                            montant = Val(StatVerifierValeurLue(ColNames(scan)))
                            FusionNomVarStatProvisoire = FusionNomVarStat(scan - FusionStatExcelOffset)
                            posDensi = InStr(1, UCase(FusionNomVarStatProvisoire), "DENSI")
                            If posDensi = 0 Then posDensi = InStr(1, UCase(FusionNomVarStatProvisoire), "DICHT")
                            If posDensi > 0 Then
                                Dim densi, y As Double
                                If montant > 0 Then
                                    densi = Math.Log(montant)
                                    y = densi
                                    FusionTypeVariableProvisoire = y.ToString
                                    FusionTypeVariableProvisoire = Replace(FusionTypeVariableProvisoire, ",", ".")
                                    FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = StatVerifierValeurLue(FusionTypeVariableProvisoire)
                                Else
                                    FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = -10 ^ 99
                                End If
                            Else
                                FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = StatVerifierValeurLue(ColNames(scan))
                            End If
                        Else
                            FusionTabloStat(a).ValeurStat(scan - FusionStatExcelOffset) = -10 ^ 99
                        End If
                End Select
            Next scan
        Next objDataRow
FinLecture:
        Dtset.Dispose()
        ' The label is reached after the last row or at the first empty identifier. Preserve trims
        ' the array to the rows kept and leaves their values as they are.
        ReDim Preserve FusionTabloStat(FusionNumLignesFichierStat)
        BarreFermer_Form1()
    End Sub

End Module
