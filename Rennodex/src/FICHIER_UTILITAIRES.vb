Option Explicit On
Imports System.IO

Module FICHIER_UTILITAIRES
    ''' <summary>
    ''' The one Form1 instance that every procedure in this module updates.
    ''' </summary>
    Public Fform1 As New Form1
    ''' <summary>
    ''' Opens a base map, then a statistics table, and builds the joined data. OrdreFichier =
    ''' "Statistiques" skips the map dialog and keeps the current FichierFond. Cancelling a dialog
    ''' or failing to load ends the application through End.
    ''' </summary>
    Public Sub ChoixFichiers(OrdreFichier As String)
        Dim TexteMacro, NomFichier As String, PositionUnderscore As Long

        'si [File]....Open MACRO [nom.pmc] a été choisi et higlighté en rouge dans la table des matière de l'aide - ouverture directe de l'aide sur la macro en question:

        If NomFichierMacro <> "" Then
            ' A macro chosen from the help runs directly. If it cannot be read or lacks the
            ' marker, the normal map dialog follows.
            FichierMacro = NomFichierMacro
            Try
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)  'lecture des commandes de la Macro
                TexteMacro = LireLigneMacro(FileStreamMacro)                                              'lecture de la première ligne de la MACRO 
                TexteMacro = NettoyerCMDMacro(TexteMacro)
                If InStr(1, TexteMacro, "MacroRennodex") > 0 Then
                    YaMacroEnCours = True                                                               'signale que l'on utilise une MACRO 
                    YaEuMacro = True
                    FileStreamMacro.Close()
                    InclureMacro()                                                                      'ouvre le fichier .ai correspondant s'il est cité en tête du fichier macro
                    ExecuterMacro()
                    Exit Sub
                Else
                    MsgBox(RechercheResource("T0174"))                                                 'message: Le type de fichier ouvert n'est pas celui attendu. Ouverture annulée.
                End If
            Catch ex As Exception
                MsgBox(RechercheResource("T0174") & ControlChars.CrLf & ControlChars.CrLf & ex.Message)
            End Try
        End If
        FichierGPKG = ""
        OKFichierGPKG = "NON"
        FichierSHP = ""
        Fform1.PictureBox3.Hide()
        'Vérifie et au besoin créée le répertoire des documents Rennodex:
        RepertoireMesDocumentsRennodex()

        Dim Titre, Filtre As String, Titre2, Filtre2, TexteEchec As String
        Titre = RechercheResource("T0028") ' "Ouvrir le fichier cartographique"
        Filtre2 = RechercheResource("T0029")
        Titre2 = RechercheResource("T0030")

        Dim TexteEchec3, TexteEchec4 As String
        TexteEchec3 = RechercheResource("T0031") & ControlChars.CrLf & RechercheResource("T0033")
        TexteEchec4 = RechercheResource("T0032") & ControlChars.CrLf & RechercheResource("T0033")
        Filtre2 = Filtre2 & "|*.txt;*.xls;*.xlsx;*.xlsm"

        ' On "WINDOWS 10" the map filter leaves out .gpkg and .geojson.
        If VersionDeWindows = "WINDOWS 10" Then
            Filtre = RechercheResource("T1116")
            Filtre = Filtre & "|*.txt;*.ai;*.shp;*.pmc"
        Else
            Filtre = RechercheResource("T0027")
            Filtre = Filtre & "|*.txt;*.ai;*.shp;*.pmc;*.gpkg;*.geojson"
        End If
        '**************************************************************************************************
        Dim i3, ext As String
        ext = ""
1:      Dim MaBoite As New OpenFileDialog()
        If OrdreFichier = "Statistiques" Then GoTo 4
        MaBoite.InitialDirectory = CheminMesDocumentsRennodex
        ' Links are not dereferenced here, so a chosen shortcut returns its own .lnk path. Its
        ' target is then read through the Windows Script Host, and the alias step is skipped.
        MaBoite.DereferenceLinks = False
        MaBoite.FileName = ""
        MaBoite.Filter = Filtre
        MaBoite.Title = Titre
        If MaBoite.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FichierFond = MaBoite.FileName
        Else
            MsgBox(TexteEchec3, MsgBoxStyle.Critical, "Rennodex")
            End
        End If

        i3 = System.IO.Path.GetFileName(FichierFond)
        i3 = System.IO.Path.GetFileNameWithoutExtension(i3) '"Calques montagne et montagne 1en3"
        ext = System.IO.Path.GetExtension(FichierFond) '".lnk"
        If ext = ".lnk" OrElse ext = ".LNK" Then
            RaccourcisFichier = WindowsShell.CreateShortcut(FichierFond)
            FichierFond = RaccourcisFichier.TargetPath
            GoTo 2
        ElseIf ext = ".txt" OrElse ext = ".TXT" OrElse ext = ".pmc" OrElse ext = ".PMC" Then
            ' A .txt or .pmc picked in the map dialog is read as a macro. Its first line must
            ' contain "MacroRennodex", or the program ends.
            GoTo 7
        Else
            GoTo 6  'On vérifie que c'est un fichier graphique pris en compte.
        End If
7:      'OK: c'est un fichier macro
        FichierMacro = MaBoite.FileName
        FileStreamMacro = New System.IO.StreamReader(FichierMacro)
        TexteMacro = LireLigneMacro(FileStreamMacro)        'lecture du fichier macro ……....
        TexteMacro = NettoyerCMDMacro(TexteMacro)
        If InStr(1, TexteMacro, "MacroRennodex") > 0 Then
            YaMacroEnCours = True    'signale que l'on utilise une MACRO 
            YaEuMacro = True
            FileStreamMacro.Close()
            InclureMacro()      '... qui ouvre le fichier .ai correspondant s'il est cité en tête du fichier macro
            ExecuterMacro()
            Exit Sub
        Else
            YaMacroEnCours = False
            TexteEchec = RechercheResource("T0729") & ControlChars.CrLf & RechercheResource("T0730") & ControlChars.CrLf & "MacroRennodex" & ControlChars.CrLf & ControlChars.CrLf &
                RechercheResource("T0570")
            MsgBox(TexteEchec, MsgBoxStyle.Exclamation, "Rennodex")
            End

        End If

        GoTo 2

        'C'est autre fichier graphique qu'un .pmc
6:      Dim msg As String
        msg = RechercheResource("T0586")    '"alias"
        TexteEchec = " [" & msg & "]"
        Try
            ' Leaves a "<name> [alias].lnk" shortcut to the map in the documents folder. If it
            ' cannot be written, Label66 and Panel35 are disabled and loading goes on.
            RaccourcisFichier = WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & i3 & TexteEchec & ".lnk")   '"fond de carte"
            With RaccourcisFichier
                .TargetPath = FichierFond
                .WindowStyle = 1
                .Description = "Fond de carte"
                .Save()
            End With
        Catch ex As Exception
            Fform1.Label66.Enabled = False
            Fform1.Panel35.Enabled = False
            MsgBox(ex.Message.ToString & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0835") & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0836"), MsgBoxStyle.Exclamation, "Rennodex")
        End Try

2:      FichierFondCMD = FichierFond
        Form8.Label2.Text = FichierFond
        TexteEchec = ""
        ' This check comes after any shortcut was resolved, so the target itself must be .ai,
        ' .shp, .gpkg or .geojson. Any other file returns to the map dialog at label 1.
        If UCase(System.IO.Path.GetExtension(FichierFond)) <> ".AI" And UCase(System.IO.Path.GetExtension(FichierFond)) <> ".SHP" And UCase(System.IO.Path.GetExtension(FichierFond)) <> ".GPKG" And UCase(System.IO.Path.GetExtension(FichierFond)) <> ".GEOJSON" Then
            TexteEchec = RechercheResource("T0518") & " : .ai | .shp | .gpkg | .geojson" & ControlChars.CrLf & ControlChars.CrLf &
                RechercheResource("T0519")
            MsgBox(TexteEchec, MsgBoxStyle.Exclamation, "Rennodex")
            GoTo 1
        End If

        If UCase(System.IO.Path.GetExtension(FichierFond)) = ".SHP" Then
            Try
                FichierSHP = FichierFond
                ImporterFichierSHP()
                ' An import that yields no layer ends the program.
                If NumCalquesAI <= 0 Then
                    TexteEchec = RechercheResource("T0157") & ControlChars.CrLf & ControlChars.CrLf
                    TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                    MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                    End
                End If
            Catch ex As Exception
                TexteEchec = RechercheResource("T0158") & ControlChars.CrLf
                TexteEchec = TexteEchec & ex.Message & ControlChars.CrLf & ControlChars.CrLf
                TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                End
            End Try
        End If

        If UCase(System.IO.Path.GetExtension(FichierFond)) = ".GPKG" Then
            FichierGPKG = FichierFond

            OKFichierGPKG = "GPKG"
            Try
                ConvertirGPKG2SHP()
                If NumCalquesAI <= 0 Then
                    TexteEchec = RechercheResource("T0157") & ControlChars.CrLf & ControlChars.CrLf
                    TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                    MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                    End
                End If
            Catch ex As Exception
                TexteEchec = RechercheResource("T0158") & ControlChars.CrLf
                TexteEchec = TexteEchec & ex.Message & ControlChars.CrLf & ControlChars.CrLf
                TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                End
            End Try
        End If
        If UCase(System.IO.Path.GetExtension(FichierFond)) = ".GEOJSON" Then
            ' A GeoJSON path is also kept in FichierGPKG; ConvertirGEOJSON2SHP takes its folder
            ' from there.
            FichierGPKG = FichierFond
            OKFichierGPKG = "GPKG"

            Try
                ConvertirGEOJSON2SHP()
                If NumCalquesAI <= 0 Then
                    TexteEchec = RechercheResource("T0157") & ControlChars.CrLf & ControlChars.CrLf
                    TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                    MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                    End
                End If
            Catch ex As Exception
                TexteEchec = RechercheResource("T0158") & ControlChars.CrLf
                TexteEchec = TexteEchec & ex.Message & ControlChars.CrLf & ControlChars.CrLf
                TexteEchec = TexteEchec & RechercheResource("T0148")     ' Rennodex va se fermer.
                MsgBox(TexteEchec, MsgBoxStyle.Critical, "Rennodex")
                End
            End Try

        End If
3:
        ' ext still holds the extension of the file picked in the map dialog, so a map opened
        ' through a shortcut sends the table dialog to the documents folder.
        If ext = ".lnk" OrElse ext = ".LNK" Then
            MaBoite.InitialDirectory = CheminMesDocumentsRennodex
        Else
            MaBoite.InitialDirectory = System.IO.Path.GetDirectoryName(FichierFond)
        End If

        ' From here the dialog resolves shortcuts itself, so FichierStat is the target path.
        MaBoite.DereferenceLinks = True
4:
        MaBoite.FileName = ""
        MaBoite.Filter = Filtre2
        MaBoite.Title = Titre2
        If MaBoite.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FichierStat = MaBoite.FileName
        Else
            MsgBox(TexteEchec4, MsgBoxStyle.Critical, "Rennodex")
            End
        End If

        i3 = System.IO.Path.GetFileName(FichierStat)
        i3 = System.IO.Path.GetFileNameWithoutExtension(i3) '"Calques montagne et montagne 1en3"
        msg = RechercheResource("T0587")    '"alias"
        TexteEchec = " [" & msg & "]"
        Try
            ' A failure to write the table shortcut is ignored.
            RaccourcisFichier = WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & i3 & TexteEchec & ".lnk")   '"données statistiques"
            With RaccourcisFichier
                .TargetPath = FichierStat
                .WindowStyle = 1
                .Description = "Données statistiques"
                .Save()
            End With
        Catch ex As Exception
        End Try

5:
        FichierStatistiqueCMD = FichierStat
        Form8.Label4.Text = FichierStat
        TexteEchec = ""

        If UCase(System.IO.Path.GetExtension(FichierStat)) <> ".TXT" And UCase(System.IO.Path.GetExtension(FichierStat)) <> ".XLSX" And UCase(System.IO.Path.GetExtension(FichierStat)) <> ".XLSM" And UCase(System.IO.Path.GetExtension(FichierStat)) <> ".XLS" Then
            TexteEchec = RechercheResource("T0518") & " : .txt ou .xls ou .xlsx ou .xlsm" & ControlChars.CrLf & ControlChars.CrLf &
                RechercheResource("T0519")
            MsgBox(TexteEchec, MsgBoxStyle.Exclamation, "Rennodex")
            ' A wrong table extension reopens only the table dialog; the map stays as chosen.
            GoTo 3
        End If
        Fform1.GroupBox2.Text = RechercheResource("T0485")     'Lecture du fichier statistique
        Select Case UCase(System.IO.Path.GetExtension(FichierStat))
            Case ".TXT"
                StatLireFichierTexte(FichierStat)
            Case ".XLS"
                StatLireFichierExcel(FichierStat)
            Case ".XLSX"
                StatLireFichierExcel(FichierStat)
            Case ".XLSM"
                StatLireFichierExcel(FichierStat)
        End Select
        ' The order matters. Types and NomVarStatSansType must exist before Jointure lists the
        ' variables, and FondAI must be read from the map before the join.
        StatTyperVariable()
        AI_LireFichier(FichierFond)
        If YaLienNouveau = True Then AI_Liens()
        Jointure()
        Application.DoEvents()
#Disable Warning BC42016
        YaFondEtStatsOuverts = True
#Enable Warning BC42016
        ListerCouleursModalites()
        InitialiserLegendeCercleAffichageValeurs()
        CerclesAfficherCouleursDisques()
        CerclesAfficherCouleursCirconferences()
        NuagesAfficherCouleursPoints()
        NuagesAfficherCouleursFond()
        HabillageAfficherCouleursFond()
        HabillageAfficherCouleursContours()
        MenuForm1Enabled()
        IdentiteLire()


        For i = 1 To NumCalquesAI
            If FondAI(i).MatchData = 1 Then
                NomFichier = FondAI(i).NomCalqueAI
                PositionUnderscore = Len(NomFichier)
                ' InStr equal to Len - 1 means the name ends with those two characters: "Villes.P"
                ' (8 characters) finds ".P" at 7. Matched point layers set NumericUpDown3 to 30
                ' and line layers to 10, unless several maps are displayed.
                If InStr(1, UCase(NomFichier), ".P", CompareMethod.Binary) = PositionUnderscore - 1 AndAlso YaAffichageMultiple = False Then Fform1.NumericUpDown3.Value = 30
                NomFichier = FondAI(i).NomCalqueAI
                PositionUnderscore = Len(NomFichier)
                If InStr(1, UCase(NomFichier), ".L", CompareMethod.Binary) = PositionUnderscore - 1 AndAlso YaAffichageMultiple = False Then Fform1.NumericUpDown3.Value = 10
            End If
        Next
        Fform1.Cursor = Cursors.Arrow
        Application.DoEvents()

        CalculerCentresGeo()
    End Sub

    ''' <summary>
    ''' Centres des unités du fond en coordonnées géographiques (FondCoordGeo, rempli par
    ''' l'importation SHP quand YaFondCoordGeo) : CentresGeo(k)(i) est le centre de gravité du
    ''' polygone i du calque k, ramené dans le polygone (IMPORTER_SHP.CalculCentre) ; pour un point,
    ''' le point lui-même. Sans fond géographique, CentresGeo reste vide.
    ''' </summary>
    Public CentresGeo()() As PointF
    Public Sub CalculerCentresGeo()
        If Not YaFondCoordGeo OrElse FondCoordGeo Is Nothing Then
            CentresGeo = Nothing
            Exit Sub
        End If
        ReDim CentresGeo(UBound(FondCoordGeo))
        For k As Long = 1 To UBound(FondCoordGeo)
            With FondCoordGeo(k)
                ReDim CentresGeo(k)(.nPolygones)
                For i As Long = 1 To .nPolygones
                    With .FondPolygone(i)
                        If .nPointsPoly >= 3 Then
                            CentresGeo(k)(i) = CalculCentre(.Coord, .nPointsPoly)
                        ElseIf .nPointsPoly > 0 Then
                            CentresGeo(k)(i) = .Coord(1)
                        End If
                    End With
                Next i
            End With
        Next k
    End Sub

    ''' <summary>
    ''' Identifiants des unités du calque de surfaces (CalqueCarteSurface) et du calque de points
    ''' (CalqueCarteCercle) triés avec leurs rangs, comme TrierIdentifiantsDonnees pour TabloStat :
    ''' Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, Iden) donne une position dont
    ''' TabRangsIdentifiantsCalqueSurfaceEnCours est le rang de l'unité dans DataCalque.
    ''' </summary>
    Public Sub TrierIdentifiantsCalqueEnCours()
        Dim NB As Long = 0
        If CalqueCarteSurface > 0 Then NB = FondAI(CalqueCarteSurface).NumUnitesCalqueAI
        ReDim TabIdentifiantsCalqueSurfaceEnCours(NB)
        ReDim TabRangsIdentifiantsCalqueSurfaceEnCours(NB)
        For M As Long = 1 To NB
            TabIdentifiantsCalqueSurfaceEnCours(M) = FondAI(CalqueCarteSurface).DataCalque(M).Iden
            TabRangsIdentifiantsCalqueSurfaceEnCours(M) = M
        Next M
        Array.Sort(TabIdentifiantsCalqueSurfaceEnCours, TabRangsIdentifiantsCalqueSurfaceEnCours)

        NB = 0
        If CalqueCarteCercle > 0 Then NB = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim TabIdentifiantsCalquePointEnCours(NB)
        ReDim TabRangsIdentifiantsCalquePointEnCours(NB)
        For M As Long = 1 To NB
            TabIdentifiantsCalquePointEnCours(M) = FondAI(CalqueCarteCercle).DataCalque(M).Iden
            TabRangsIdentifiantsCalquePointEnCours(M) = M
        Next M
        Array.Sort(TabIdentifiantsCalquePointEnCours, TabRangsIdentifiantsCalquePointEnCours)
    End Sub

    ''' <summary>
    ''' Joins each map unit to its table row by identifier, fills the unit values and flags matched
    ''' layers and rows. The progress bar and the variable lists are shown here too.
    ''' </summary>
    Public Sub Jointure()
        Dim i As Long, i2, i4, i5, n As Long
        Dim MaLigneStat(NumLignesFichierStat) As String
        'transfere les NumLignesFichierStat lignes identifiants (Iden) de TabloStat dans MaLigneStat:
        For i = 1 To NumLignesFichierStat
            MaLigneStat(i) = TabloStat(i).Iden
        Next
        ' Array.Sort moves TabloStat in step with the identifiers, so MaLigneStat(k) and
        ' TabloStat(k) stay paired for the BinarySearch below. Slot 0 of MaLigneStat is left
        ' Nothing, which sorts before every string, so real rows keep indices from 1. TabloStat
        ' needs at least as many slots as MaLigneStat, or Sort throws.
        Array.Sort(MaLigneStat, TabloStat)  'trie MaLigneStat par ordre alphabétique ET, en même temps, tri le tableau de structure TabloStat de la même façon.
        'Permet d'utiliser ensuite Array.BinarySearch(MaLigneStat, MaZone)

        'Le seul travail que permet d'accomplir cette procedure est de lire un fichier cartographique avec 
        'ses données cartographiques ET un fichier de données statistiques et de les assembler pour créer 
        'TabloAI(i).StateData c'est-à-dire un seul tableau de donnees CarteStat contenant les valeurs graphiques
        'pour AI ainsi que les données statistiques.
        Dim n2 As Long = 0
        ' The total number of units across all layers is the progress maximum. Layers of 120 and
        ' 30 units give 150 steps, and n reaches 150 on the last unit.
        For i = 1 To NumCalquesAI
            n2 = n2 + FondAI(i).NumUnitesCalqueAI
        Next
        Fform1.GroupBox2.Text = RechercheResource("T0486")     'Jointure des données statistiques et du fonds cartographique
        BarreInitialiser_Form1(n2) 'ouvre la barre de progression ds fenêtre Message

        Dim NumItemTableau As Long
        Dim MaZone As String, MonTableauNumManquantes() As String, NumManquantes As Long
        Dim NumTerritoire As Long, NumManquantesTotal As Long, YaPbId As Integer
        n = 0
        For i2 = 1 To NumCalquesAI 'examine chaque calque
            i4 = FondAI(i2).NumUnitesCalqueAI
            If i4 > 0 Then
                FondAI(i2).MatchData = 0 'Au début de l'examen du calque, on indique par la valeur 0 que le calque ne match pas avec le fichier statistique
                ' The list of unmatched identifiers restarts for each layer.
                ' FondAI(i2).NumManquantes therefore counts distinct missing identifiers in that
                ' layer only, and a unit identifier repeated in the layer counts once.
                ReDim MonTableauNumManquantes(0) 'efface l'ancien contenu du tableau 
                For i5 = 1 To i4
                    ' Sized 0 to NumVarStat; slot 0 is never filled and variables are read from
                    ' index 1.
                    ReDim Preserve FondAI(i2).DataCalque(i5).Stat.ValeurStat(NumVarStat)
                    n = n + 1
                    BarreMAJ_Form1(n)
                    'Par defaut, la valeur de tout identifiant non renseigné dans le fichier statistique sera StringManquant (le code -999999)
                    For NumItemTableau = 1 To NumVarStat
                        ' Every value starts as StringManquant, so a unit with no row in the table
                        ' keeps the missing code for all variables.
                        FondAI(i2).DataCalque(i5).Stat.ValeurStat(NumItemTableau) = StringManquant
                    Next

                    With FondAI(i2).DataCalque(i5)
                        MaZone = .Iden
                        NumTerritoire = Array.BinarySearch(MaLigneStat, MaZone)   'trouve à quelle position de l'ARRAY alphab MaLigneStat se trouve l'identifiant AI
                        ' BinarySearch returns a negative number when the identifier is absent,
                        ' and index 0 holds only the empty slot, so a value above zero is a real
                        ' table row. If the table holds the same identifier twice, any one of the
                        ' equal rows may be returned.
                        If NumTerritoire > 0 Then        'si le territoire AI est un id. connu
                            FondAI(i2).MatchData = 1         'indique que le calque AI qui vient d'être traité est un calque cartographique 
                            'correspondant au fichier statistique
                            TabloStat(NumTerritoire).Matched = 1
                            .Stat.Nom = TabloStat(NumTerritoire).Nom
                            For NumItemTableau = 1 To NumVarStat  ' NumVarStat =  nombre de variables dans le fichier statistique
                                With .Stat
                                    .ValeurStat(NumItemTableau) = TabloStat(NumTerritoire).ValeurStat(NumItemTableau)
                                    .Matched = 1
                                End With
                            Next


                        Else                             'si ce territoire n'a pas de ligne ds fichier statistique.
                            'dans ce cas, le territoire sera traité comme ayant StringManquant (le code -999999) 
                            YaPbId = 0
                            NumManquantesTotal = UBound(MonTableauNumManquantes)
                            For NumManquantes = 1 To NumManquantesTotal
                                If MonTableauNumManquantes(NumManquantes) = MaZone Then
                                    YaPbId = 1 'Pb de match id=0, Pb sur matrice=1, pas de pb de match=-1
                                End If
                            Next NumManquantes
                            If YaPbId = 0 Then
                                NumManquantesTotal = NumManquantesTotal + 1
                                ReDim Preserve MonTableauNumManquantes(NumManquantesTotal)
                                MonTableauNumManquantes(NumManquantesTotal) = MaZone
                                FondAI(i2).NumManquantes = NumManquantesTotal

                            End If
                        End If
                    End With
                Next
            End If

        Next
        BarreFermer_Form1()
        ' The order matters. JointureVerifier1 ends the program when no layer matched.
        ' JointureVerifier2 may unmatch layers. JointureVerifier3 shrinks TabloStat to matched
        ' rows, so it must come after every unit has been looked up.
        JointureVerifier1()
        JointureVerifier2()
        JointureVerifier3()

        Fform1.Button2.Show()
        If TypesVariablesDansNomsVariables = True Then
            StatListerVariables()
        Else
            TypesVariablesAfficher()         'facultatif: permet de visualiser les types de variables 
            StatListerVariables()
        End If
        Fform1.GroupBox3.Show()
        Application.DoEvents()
    End Sub

    Public Sub StatListerVariables()
        Dim i As Long, AA As String, NumVarCouleur As Long, NumVarPoids As Long
        Fform1.ListBox1.Items.Clear()
        Fform1.ListBox4.Items.Clear()
        ' Several symbol variables can be chosen again once no line layer is joined (a joined line
        ' layer leaves ListBox4 to one choice, JointureVerifier2).
        Dim CalqueLignesJoint As Boolean = False
        For i = 1 To NumCalquesAI
            If FondAI(i).MatchData = 1 AndAlso FondAI(i).TypeCalque = ".L" Then CalqueLignesJoint = True
        Next
        If Not CalqueLignesJoint Then Fform1.ListBox4.SelectionMode = SelectionMode.MultiExtended
        ' The counters start at -1, so the first variable of each kind lands at index 0, the same
        ' index as in its list box. Quantity variables go to ListBox4 and also serve as circle
        ' variables; every other type goes to ListBox1.
        NumVarCouleur = -1
        NumVarPoids = -1
        For i = 1 To NumVarStat
            AA = TypeStat(i)
            Select Case AA
                Case "TypeQuantité"
                    Fform1.ListBox4.Items.Add(NomVarStatSansType(i))
                    NumVarPoids = NumVarPoids + 1
                    ReDim Preserve PositionsVarPoids(NumVarPoids), PositionsVarCercle(NumVarPoids)
                    PositionsVarPoids(NumVarPoids) = i
                    PositionsVarCercle(NumVarPoids) = i
                Case Else
                    Fform1.ListBox1.Items.Add(NomVarStatSansType(i))
                    NumVarCouleur = NumVarCouleur + 1
                    ReDim Preserve PositionsVarCouleur(NumVarCouleur)
                    PositionsVarCouleur(NumVarCouleur) = i
            End Select
        Next
        InitialiserVariablesCartes()
        ' The circle dialog is prepared only when there is at least one quantity variable.
        If Fform1.ListBox4.Items.Count > 0 Then InitialiserDialogueCercles()
    End Sub


    ''' <summary>
    ''' Normalises one value read from the table: blanks, missing markers and spreadsheet error
    ''' texts become StringManquant, and numbers always leave with a point.
    ''' </summary>
    Public Function StatVerifierValeurLue(Texte As String) As String

        Dim char2 As String
        ' IsNumeric follows the current culture, so this tells whether the decimal separator is a
        ' point or a comma.
        If IsNumeric("1.1") Then char2 = "." Else char2 = ","
        char2 = RTrim(char2)
        ' This is a single pass. Two spaces become one, so "  " ends as " " and is treated as
        ' missing, but four spaces only become two.
        Texte = Replace(Texte, "  ", " ")

        Select Case Texte
            Case "", "•", "-999999", "x", "X", " ", "¥"              'pas de valeur, on recode ici notre code -999999   
                Texte = StringManquant
            Case "#####", "#DIV/0!", "#N/A", "#NOM?", "#NOMBRE!", "#NULL!", "#REF!", "#VALEUR!"
                Texte = StringManquant        'Erreur ds la matrice, on recode ici notre code -999999
            Case Else

                'les valeurs du fichier statistique doivent être écrites exclusivement avec le point comme séparateur décimal:
                Select Case char2
                    ' Both separators are turned into the culture's own so IsNumeric accepts
                    ' either form. In a point culture "1,000" becomes "1.000", which reads as one,
                    ' not a thousand.
                    Case "."
                        Texte = Replace(Texte, ",", ".")
                        'Si Texte = "1,000", IsNumeric = True mais VARIABLE NON CONVERTIE. De même pour "3 000" (avec espace)
                    Case ","
                        Texte = Replace(Texte, ".", ",")
                        'Si Texte = "1.000", IsNumeric = True mais VARIABLE NON CONVERTIE
                End Select
        End Select
        ' Numbers leave with a point whatever the culture. In a comma culture "3.5" becomes "3,5"
        ' for this test, then "3.5" again.
        If IsNumeric(Texte) Then 'Ajouté le 17/04/2023
            Texte = Replace(Texte, ",", ".")
        Else
            ' Apostrophes are removed only from text that is not numeric.
            Texte = Replace(Texte, "'", "")
        End If
        StatVerifierValeurLue = Texte
    End Function

    ''' <summary>
    ''' Gives each variable a type. A name ending with "_Q_", "_R_" or "_N_" keeps that type;
    ''' otherwise the type is inferred from the values and the tag is appended to the name.
    ''' </summary>
    Public Sub StatTyperVariable()
        Dim i As Long, MaVar As String, v As String, Type1 As Long, Type2 As Long, Type3 As Long, n As Long, k As Long
        Dim j As String
        TypesVariablesDansNomsVariables = True

        For i = 1 To NumVarStat
            MaVar = NomVarStat(i)
            v = UCase(MaVar)
            Type1 = InStr(1, v, "_Q_")
            Type2 = InStr(1, v, "_R_")
            Type3 = InStr(1, v, "_N_")

            ' InStr equal to Len - 2 means the tag is the last three characters: "POP_Q_" has
            ' length 6 and "_Q_" is found at 4. Only the first occurrence of each tag is tested.
            If Type1 = Len(MaVar) - 2 And Type1 > 0 Then
                TypeStat(i) = "TypeQuantité"
            ElseIf Type2 = Len(MaVar) - 2 And Type2 > 0 Then
                TypeStat(i) = "TypeRapport"
            ElseIf Type3 = Len(MaVar) - 2 And Type3 > 0 Then
                TypeStat(i) = "TypeNominal"

            Else 'le type n'est pas encore défini dans la variable, on le définit:
                ' One untyped variable is enough to clear the flag, so Jointure then shows the
                ' type dialog instead of listing the variables directly.
                TypesVariablesDansNomsVariables = False

                'On considéère que le type sera TypeQuantité si toutes les valeurs sont des entiers, 
                'TypeRapport dès qu'apparait UNE seule valeur contenant des décimales

                'Par contre, les TypeNominal sont plus difficiles à identifier. Voici une règle non
                'parfaite, mais availlable: parmi toutes les valeurs des variables, il y en a au moins
                'une qui n'est pas numerique: " toto", " 12a" ....
                'Note: une variable pourrait être identifiée Nominale à cause de la valeur "Min" (une valeur inférieure à toutes les autres).

                For n = 1 To NumLignesFichierStat
                    MaVar = TabloStat(n).ValeurStat(i)
                    For k = 1 To Len(MaVar)
                        j = Mid(MaVar, k, 1)
                        ' Any character outside digits, "E", signs, point and comma makes the
                        ' variable nominal at once, so a lower-case "e" or a space counts as text.
                        ' Empty values pass this test.
                        Select Case j
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                                'OK , on continue
                            Case Else
                                '*********************************************************
                                TypeStat(i) = "TypeNominal"
                                MaVar = NomVarStat(i)
                                MaVar = MaVar & "_N_"
                                NomVarStat(i) = MaVar
                                ' GoTo 6 moves on to the next variable, so rows are read in order
                                ' and the first decisive row wins: a decimal in row 2 gives
                                ' TypeRapport even if row 5 holds text.
                                GoTo 6

                                '*********************************************************
                        End Select
                    Next
                    ' Val reads only the point as a decimal separator and stops at a comma: "2.5"
                    ' gives TypeRapport, while "2,5" reads as 2 and counts as an integer. An empty
                    ' value reads as 0.
                    If Val(MaVar) <> Int(Val(MaVar)) Then
                        TypeStat(i) = "TypeRapport"
                        MaVar = NomVarStat(i)
                        MaVar = MaVar & "_R_"
                        NomVarStat(i) = MaVar
                        GoTo 6
                    End If
                Next
                ' Reached only when every row passed both tests, that is when all values are
                ' integers or empty.
                TypeStat(i) = "TypeQuantité"
                MaVar = NomVarStat(i)
                MaVar = MaVar & "_Q_"
                NomVarStat(i) = MaVar
                'NomVarStat, qui comprend le Type, n'est utilisé que dan FichierStat.Open pour les macro-commandes. Permet de ne pas redéfinir
                'SplitDonneesBase chaque fois (détermination du type de var à l'ouverture)

            End If
6:
        Next
        ReDim NomVarStatSansType(NumVarStat)
        ReDim NouvelleVariable(NumVarStat)
        For i = 1 To NumVarStat
            MaVar = NomVarStat(i)
            ' Every name now ends with a three-character tag, so cutting the last three characters
            ' gives the bare name: "POP_Q_" gives "POP".
            NomVarStatSansType(i) = Mid(MaVar, 1, Len(MaVar) - 3)
            NouvelleVariable(i) = False
        Next
    End Sub
    Public Sub RepertoireMesDocumentsRennodex()
        ' An existing folder is purged of shortcuts whose target is gone; a missing folder is
        ' created.
        Select Case Directory.Exists(CheminMesDocumentsRennodex)
            Case True
                EffacerRaccourcisOrphelins()    'efface les raccourcis qui ne sont pas accompagnés d'un fichier (utiliitore)
            Case False
                Directory.CreateDirectory(CheminMesDocumentsRennodex)
        End Select
    End Sub

    Private Sub EffacerRaccourcisOrphelins()
        Dim Files As String()
        Dim ext As String
        Files = System.IO.Directory.GetFiles(CheminMesDocumentsRennodex)   'tous les fichiers du sous-répertoire "MES Docs Rennodex
        For Each UnFichier As String In Files
            ext = System.IO.Path.GetExtension(UnFichier)
            If ext = ".lnk" Then
                RaccourcisFichier = WindowsShell.CreateShortcut(UnFichier)

                ' A shortcut whose target file no longer exists is deleted. Only the lower-case
                ' ".lnk" extension is checked.
                Select Case File.Exists(RaccourcisFichier.TargetPath)

                    Case True
                        'Ok, on ne fait rien,

                    Case False
                        File.Delete(UnFichier)
                End Select
            End If
        Next UnFichier

    End Sub

    Private Sub JointureVerifier1()
        'Verifie que la jointure effectue au moins un match
        Dim Nb As Long = 0
        For i = 1 To NumCalquesAI
            Select Case FondAI(i).MatchData
                Case 1
                    Nb = Nb + 1
            End Select
        Next
        ' With no matched layer at all, the message is shown and the program ends.
        If Nb <= 0 Then
            MsgBox(RechercheResource("T0466") & ControlChars.CrLf &     ' "Au moins un calque cartographique devrait avoir son nom identique à celui d'un fichier statistique. "
                    RechercheResource("T0467") & ControlChars.CrLf & ControlChars.CrLf &     '"Sinon, l'identifiant de ces calques doit être identique à celui figurant ds un fichier statistique. "
                    RechercheResource("T0468") & ControlChars.CrLf &     ' "A défaut de correspondance, .... "
                    RechercheResource("T0469") & ControlChars.CrLf & ControlChars.CrLf &     ' "Pour caractériser un calque Rennodex adopte comme convention "
                    RechercheResource("T0033"), vbCritical, "Rennodex")

            End
        End If
    End Sub
    ''' <summary>
    ''' Several matched layers of the same type (".S", ".L" or ".P") produce a message listing them,
    ''' then CalquePourCarteLister for that type.
    ''' </summary>
    Private Sub JointureVerifier2()
        'vérifie qu'il n'y a pas plus d'un fichier ".S" et/ou d'un fichier ".L" ....
        Dim Nb As Long = 0, NomsS As String = "", Nb2 As Long = 0, NomsL As String = "", Nb3 As Long = 0, NomsP As String = ""
        For i = 1 To NumCalquesAI
            Select Case FondAI(i).MatchData
                Case 1
                    Select Case FondAI(i).TypeCalque
                        Case ".S"
                            Nb = Nb + 1
                            NomsS = NomsS & " " & FondAI(i).NomCalqueAI
                        Case ".L"
                            Nb2 = Nb2 + 1
                            NomsL = NomsL & " " & FondAI(i).NomCalqueAI
                        Case ".P"
                            Nb3 = Nb3 + 1
                            NomsP = NomsP & " " & FondAI(i).NomCalqueAI
                    End Select
            End Select
        Next
        Dim s As String

        If Nb > 1 Then
            s = ""
            s = RechercheResource("T0470") & Str(Nb) & " " & RechercheResource("T0471") & " '.S' " & RechercheResource("T0472") & " :" & ControlChars.CrLf    ' "Votre dossier de travail doit comprendre au plus "
            s = s & NomsS & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0473") & " " & ControlChars.CrLf   ' Vous ne devez conserver que l'un de ces fichiers. 
            s = s & RechercheResource("T0474") & " " & RechercheResource("T0475") & " " & RechercheResource("T0476") & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0477") & ControlChars.CrLf
            s = s & RechercheResource("T0478") & ControlChars.CrLf & ControlChars.CrLf
            MsgBox(s, vbInformation, "Rennodex")
            CalquePourCarteLister(".S")
        End If

        If Nb2 > 1 Then
            s = ""
            s = RechercheResource("T0470") & Str(Nb2) & " " & RechercheResource("T0471") & " '.L' " & RechercheResource("T0472") & " :" & ControlChars.CrLf   ' "Votre dossier de travail doit comprendre au plus "
            s = s & NomsL & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0473") & " " & ControlChars.CrLf    ' Vous ne devez conserver que l'un de ces fichiers. 
            s = s & RechercheResource("T0474") & " " & RechercheResource("T0479") & " " & RechercheResource("T0476") & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0477") & ControlChars.CrLf
            s = s & RechercheResource("T0478") & ControlChars.CrLf & ControlChars.CrLf

            MsgBox(s, vbInformation, "Rennodex")
            CalquePourCarteLister(".L")
        End If

        If Nb3 > 1 Then
            s = ""
            s = RechercheResource("T0470") & Str(Nb3) & " " & RechercheResource("T0471") & " '.P' " & RechercheResource("T0472") & " :" & ControlChars.CrLf    '"Votre dossier de travail doit comprendre au plus "
            s = s & NomsP & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0473") & " " & ControlChars.CrLf    'Vous ne devez conserver que l'un de ces fichiers. 
            s = s & RechercheResource("T0474") & " " & RechercheResource("T0480") & " " & RechercheResource("T0476") & ControlChars.CrLf & ControlChars.CrLf
            s = s & RechercheResource("T0477") & ControlChars.CrLf
            s = s & RechercheResource("T0478") & ControlChars.CrLf & ControlChars.CrLf
            MsgBox(s, vbInformation, "Rennodex")
            CalquePourCarteLister(".P")
        End If


        ' When at least one line layer matched, matched point and surface layers are set back to
        ' unmatched, so only ".L" layers stay joined.
        If Nb2 > 0 Then                  'S'il y a au moins un fichier ".L"
            Fform1.ListBox4.SelectionMode = SelectionMode.One     'un seul ds listbox4, pour pouvoir lister avec toutes les variables.
            If Nb > 0 Or Nb3 > 0 Then    'S'il y a un fichier ".L" et aussi des fichiers ".S" ou ".P"
                For i = 1 To NumCalquesAI
                    Select Case FondAI(i).MatchData
                        Case 1
                            Select Case FondAI(i).TypeCalque
                                Case ".S", ".P"                              'On neutralise le(s) fichier(s) ".S" et ".P" pour ne conserver que le(s) 
                                    FondAI(i).MatchData = 0                  'fichier(s) ".L" qui pourront ainsi apparaitre dans listbox4 (pro-si et propor)
                            End Select
                    End Select
                Next
            End If                                                    'car on peut une version proportionnelle sur le(s) fichier(s) ".L"
        End If

    End Sub
    Private Sub JointureVerifier3()
        Dim Nb As Long = 0, n As Long
        For n = 1 To NumLignesFichierStat
            If TabloStat(n).Matched = 1 Then
                Nb = Nb + 1
                ' Rows are compacted in place. Nb never exceeds n, so a row is only copied onto a
                ' slot already read, and the sorted order from Jointure is kept. With rows 1 to 5
                ' and only rows 2 and 4 matched, TabloStat keeps 2 rows and NumLignesFichierStat
                ' becomes 2.
                TabloStat(Nb) = TabloStat(n)
            End If
        Next
        ReDim Preserve TabloStat(Nb)
        NumLignesFichierStat = Nb

    End Sub
    Public Function RechercheVariableNom(TexteRechercher As String) As Boolean
        '=================
        Dim Texte, Texte2 As String, RP As Long
        RechercheVariableNom = False
        ' Without loaded resources the result is False.
        If nRessource = 0 Then Exit Function
        Texte = ""
        For i = 1 To nRessource
            Texte2 = UCase(ResourceTraduction(i))
            Texte = Texte2
            RP = InStr(1, Texte2, "_")
            Texte2 = Mid(Texte2, 1, RP - 1)
            If Texte2 = "T0602" Then
                RP = InStr(1, Texte, vbTab)
                Texte = Mid(Texte, RP + 1)
                ' Resource texts are upper-cased before the comparison, so only upper-case search
                ' text can match. Only T0602 entries are compared, on the text after their first
                ' tab.
                If TexteRechercher = Texte Then
                    RechercheVariableNom = True
                    Exit For
                End If
            End If
        Next
    End Function
    Public Sub BarreInitialiser_Form1(MaxBarre As Long)
        Fform1.PictureBox5.Tag = MaxBarre
        Fform1.PictureBox5.BackColor = Color.SteelBlue
        Fform1.PictureBox5.Show()
        ' Centres the group box, shifted 5 pixels left: an 800-pixel form and a 400-pixel box give
        ' Left = 195.
        Fform1.GroupBox2.Left = (Fform1.Width - Fform1.GroupBox2.Width) / 2 - 5
        Fform1.GroupBox2.Show()
        Fform1.Cursor = Cursors.WaitCursor
        Application.DoEvents()
    End Sub
    Public Sub BarreMAJ_Form1(Maj As Long)                               'MAJ de la BarreProgression
        Dim NewBMP As Bitmap, BMPWidth As Double, Larg As Double, Couleur As Object, BMPRect As Rectangle
        ' The width scales to 420 pixels at the Tag maximum: with Tag 150 and Maj 75 it is 210
        ' pixels.
        BMPWidth = 420 / CDbl(Fform1.PictureBox5.Tag) * Maj
        Larg = BMPWidth
        Select Case Larg
            Case >= 420
                Larg = 420
                Couleur = New SolidBrush(Color.SpringGreen)
            Case >= 1
                Couleur = New SolidBrush(Color.Turquoise)
            ' Widths below one pixel return without drawing, since a Bitmap needs a width of at
            ' least 1.
            Case <= 1
                Exit Sub
        End Select
        NewBMP = New Bitmap(CInt(Larg), 20)
        With Graphics.FromImage(NewBMP)
            BMPRect.Width = Larg
            BMPRect.Height = 20
            .FillRectangle(Couleur, BMPRect)
            .Dispose()
        End With
        CType(Couleur, IDisposable).Dispose()
        Fform1.PictureBox5.Image = NewBMP
        Fform1.Cursor = Cursors.Arrow
        Application.DoEvents()
    End Sub
    Public Sub BarreFermer_Form1()
        ' Draws the bar at full width, in green, before it is hidden.
        BarreMAJ_Form1(CLng(CDbl(Fform1.PictureBox5.Tag)))
        ' A short pause keeps the full bar visible before it disappears.
        Threading.Thread.Sleep(300)
        Application.DoEvents()
        Fform1.GroupBox2.Hide()
        Fform1.PictureBox5.Image = Nothing
        Fform1.Cursor = Cursors.Arrow
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Deletes every ".lnk" in the documents folder, alias shortcuts included; a file that cannot
    ''' be deleted is skipped.
    ''' </summary>
    Public Sub SupprimerTousAlias()
        Dim Files() As String, UnFichier, ext As String
        Files = Directory.GetFiles(CheminMesDocumentsRennodex)   'tous les fichiers du sous-répertoire "MES Docs"
        Try
            For Each UnFichier In Files
                ext = System.IO.Path.GetExtension(UnFichier)
                If ext = ".lnk" Then
                    Try
                        File.Delete(UnFichier)
                    Catch
                    End Try
                End If
            Next UnFichier

        Catch : End Try

    End Sub
    ''' <summary>
    ''' Shows the error text with the file name, then ends the program.
    ''' </summary>
    Public Sub ErreurOuvertureFichierFinRennodex(Texte As String, NomFichier As String)
        Dim TexteLong As Long, TexteFinal As String, TexteMessage As String, TexteMessage2, TexteMessage3, TexteMessage4, TexteMessage5 As String
        TexteLong = InStr(1, Texte, "«")

        If TexteLong > 1 Then
            TexteFinal = Mid(Texte, 1, TexteLong - 1) & " :"
        End If

        TexteLong = InStr(1, Texte, "»" & ".")
        If TexteLong > 1 Then
            TexteFinal = Mid(Texte, TexteLong + 3)
        End If
        Select Case System.IO.Path.GetExtension(NomFichier)
            Case ".xls", ".xlsx"
                TexteMessage = RechercheResource("T0873")
            Case ".ai"
                TexteMessage = RechercheResource("T0874")
            Case ".txt"
                TexteMessage = RechercheResource("T0875")
        End Select
        TexteFinal = RechercheResource("T0807")  'Rennodex a rencontré une erreur lors de l'ouverture du fichier ci-dessous, ce qui l'empêche de poursuivre son exécution.
        'Ceci peut s'expliquer parce que pendant qu'un utilisateur modifie par exemple un fichier ".ai" , il s'interdit à lui-même l'ouverture de ce 
        'fichier à partir de Rennodex. Fermer le fichier en cours de travail et relancer Rennodex.
        TexteMessage2 = RechercheResource("T0876")
        TexteMessage3 = RechercheResource("T0877")
        TexteMessage4 = RechercheResource("T0878")
        TexteMessage5 = TexteFinal & ControlChars.CrLf & Texte & ControlChars.CrLf & ControlChars.CrLf & TexteMessage2 & " : " & NomFichier & ControlChars.CrLf &
            ControlChars.CrLf & TexteMessage3 & ControlChars.CrLf & ControlChars.CrLf &
            TexteMessage4
        MsgBox(TexteMessage5, MsgBoxStyle.Critical, "Rennodex")
        End
    End Sub
    ''' <summary>
    ''' Converts FichierGPKG with ogr2ogr into a fresh GPKG2SHP subfolder, imports the first
    ''' shapefile found there, then deletes the folder. CheminMesDocumentsRennodex must end with a
    ''' path separator, since the folder name is appended directly.
    ''' </summary>
    Public Sub ConvertirGPKG2SHP()
        Dim CheminFichier As String, CheminFichier2
        CheminFichier = CheminMesDocumentsRennodex
        If System.IO.Directory.Exists(CheminFichier) = True Then
            CheminFichier2 = CheminFichier & "GPKG2SHP"
            If System.IO.Directory.Exists(CheminFichier2) = True Then
                Try
                    Dim YY As New DirectoryInfo(CheminFichier2)
                    ' Old output is removed first, so a shapefile from an earlier run cannot be
                    ' picked up.
                    YY.Delete(True)
                Catch
                End Try
            End If
        End If

        '-----------------      GPKG ==> SHP       ---------------------------------------------------------------------------
        Dim Param2 As String, MonDosShp As Object
        Dim MyProcess As New Process
        Try

            With MyProcess
                ' The arguments are the output driver "ESRI Shapefile", the destination folder,
                ' then the source file. Every path is quoted so spaces are allowed.
                Param2 = " -f " + """" + "ESRI Shapefile" + """ """ + CheminFichier2 + """" + " """ + FichierGPKG + """"

                .StartInfo.FileName = Application.StartupPath + "\ogr2ogr\ogr2ogr.exe"
                .StartInfo.UseShellExecute = False
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = Param2

                .Start()
                .WaitForExit()
                .Close()
                ' The absence of the output folder is the failure signal; the exit code of ogr2ogr
                ' is not read.
                If System.IO.Directory.Exists(CheminFichier2) = False Then
                    MsgBox(RechercheResource("T0123") & ControlChars.CrLf & ControlChars.CrLf & FichierGPKG & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0871"), MsgBoxStyle.Critical, "Lanlero")
                    End
                End If


            End With
        Catch ex As Exception
            MsgBox(RechercheResource("T0123") & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0871") & ControlChars.CrLf & ex.Message & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0871"), MsgBoxStyle.Critical, "Lanlero")
            End
        End Try

        '-------------------------------------------------------------------------------------------------------------


        MonDosShp = New DirectoryInfo(CheminFichier2)

        For Each monFichier In MonDosShp.GetFiles

            If UCase(System.IO.Path.GetExtension(monFichier.name)) = ".SHP" Then
                FichierSHP = monFichier.fullname
                Exit For
            End If
        Next
        ' The import runs before the folder is deleted, so ImporterFichierSHP must have read the
        ' files before the delete below.
        ImporterFichierSHP()
        Try
            Directory.Delete(CheminFichier2, True)  'on efface tout le contenu du sous-répertoire (et le sous-répertoire)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Converts every .geojson file in the folder of the chosen file, each to "&lt;name&gt;.shp"
    ''' inside GEOJSON2SHP. It then imports the first .shp that GetFiles returns and deletes the
    ''' folder.
    ''' </summary>
    Public Sub ConvertirGEOJSON2SHP()
        Dim CheminFichier As String, CheminFichier2
        CheminFichier = CheminMesDocumentsRennodex
        If System.IO.Directory.Exists(CheminFichier) = True Then
            CheminFichier2 = CheminFichier & "GEOJSON2SHP"
            If System.IO.Directory.Exists(CheminFichier2) = True Then
                Try
                    Dim YY As New DirectoryInfo(CheminFichier2)
                    YY.Delete(True)
                Catch
                End Try
            End If
        End If

        Try
            ' The folder is created beforehand because each output is named as a .shp file inside
            ' it.
            Directory.CreateDirectory(CheminFichier2)
        Catch
        End Try
        '-----------------      GEOJSON ==> SHP       ---------------------------------------------------------------------------
        Dim MonDosShp As Object, ext As String, FichierOrigine As String, NumFichierCree As Long, FichiersCrees As String

        'Récupérer ici le répertoire du fichier Sortie
        Dim MyDirectoryPath1 As String, MyFiles As String(), s2 As String
        MyDirectoryPath1 = Path.GetDirectoryName(FichierGPKG)

        Try
            MyFiles = Directory.GetFiles(MyDirectoryPath1)
            For Each FichierOrigine In MyFiles
                s2 = FichierOrigine.ToString
                ext = System.IO.Path.GetExtension(s2)
                Dim s5, s6 As String
                s5 = System.IO.Path.GetFileNameWithoutExtension(s2)
                s6 = CheminFichier2 + "\" + s5 + ".shp"
                Dim MyProcess2 As New Process
                Try
                    Select Case UCase(ext)
                        Case ".GEOJSON"
                            With MyProcess2
                                Dim Param22 As String
                                Param22 = " -f " + """" + "ESRI Shapefile" + """ """ + s6 + """" + " """ + s2 + """"
                                .StartInfo.FileName = Application.StartupPath + "\ogr2ogr\ogr2ogr.exe"
                                .StartInfo.UseShellExecute = False
                                .StartInfo.CreateNoWindow = True
                                .StartInfo.Arguments = Param22

                                .Start()
                                .WaitForExit()
                                .Close()
                                If System.IO.File.Exists(s6) Then
                                    NumFichierCree = NumFichierCree + 1       'le nombre de fichiers créés est incrémenté
                                    FichiersCrees += s6 + ControlChars.CrLf

                                End If
                            End With
                    End Select
                Catch ex As Exception
                    ' A failed conversion is reported, and the loop goes on with the next file.
                    MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0467"), MsgBoxStyle.Critical, "Eclats")
                End Try

            Next
        Catch ex As Exception
            MsgBox(RechercheResource("T0123") & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0871") & ControlChars.CrLf & ex.Message & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("T0871"), MsgBoxStyle.Critical, "Lanlero")
            End
        End Try

        'Récupère le premier fichier créé en .shp:
        '-------------------------------------------------------------------------------------------------------------


        MonDosShp = New DirectoryInfo(CheminFichier2)

        For Each monFichier In MonDosShp.GetFiles
            Select Case UCase(System.IO.Path.GetExtension(monFichier.name))
                Case ".SHP"

                    FichierSHP = monFichier.fullname
                    Exit For

            End Select

        Next
        ImporterFichierSHP()

        Try
            Directory.Delete(CheminFichier2, True)  'on efface tout le contenu du sous-répertoire (et le sous-répertoire)
        Catch
        End Try
    End Sub
End Module
