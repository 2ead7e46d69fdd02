' Loads a base map (.ai or .shp, possibly reached through a shortcut or replaced by a macro) and a
' statistics table (tab-separated text or spreadsheet) into module-level arrays, then joins them
' and refreshes the display. ChoixFichiers runs the sequence: dialogs, shortcuts saved in
' CheminMesDocumentsRennodex, a table reader, StatTyperVariable, AI_LireFichier, Jointure, then
' display setup. The readers fill TabloStat, NomVarStat and TypeStat through the tab-splitting
' helpers and StatVerifierValeurLue; the Fusion routines repeat this into Fusion arrays for a
' merged second table. BarreInitialiser, BarreMAJ and BarreFermer share ValeurBarreFait and
' CranEnCours. Several failure paths show a message and end the program.
Imports System.IO
Imports System.Text
Partial Module LireDonnees

    ''' <summary>
    ''' Single Form1 instance that every routine in this module reads and updates, so all progress,
    ''' list and dialog changes made here land on this one form object.
    ''' </summary>
    Public Fform1 As Form1 = New Form1
    ''' <summary>
    ''' Entry point for opening a session. When OrdreFichier is "Statistiques" the base-map dialog
    ''' is skipped and only the table is chosen, with FichierFond left as it was. Otherwise the base
    ''' map is chosen first, then the table, then both are read and joined. A cancelled dialog ends
    ''' the program rather than returning.
    ''' </summary>
    Public Sub ChoixFichiers(ByVal OrdreFichier As String)
        'LIRE LA PREMIERE LIGNE SI C'EST UNE MACRO...
        Dim Buffer As String
        ' When a macro name is already set and its first line holds "MacroRennodex", the macro
        ' runs and no dialog is shown.
        If NomFichierMacro <> "" Then
            FichierMacro = NomFichierMacro
            FileStreamMacro = New StreamReader(FichierMacro)
            Buffer = LireLigneMacro(FileStreamMacro)
            ' Only the first line of the macro file is examined, and it is cleaned by NettoyerCMD
            ' before the marker search.
            Buffer = NettoyerCMD(Buffer)
            If (InStr(1, Buffer, "MacroRennodex")) > 0 Then
                YaMacroEnCours = True
                YaEuMacro = True
                ' The reader is closed before InclureMacro and ExecuterMacro run, since neither
                ' receives the stream; the macro file is not held open while it executes.
                FileStreamMacro.Close()
                InclureMacro()
                ExecuterMacro()
                Exit Sub
            End If
            ' No marker on the first line: the file is released and the normal dialog-driven path
            ' below takes over.
            FileStreamMacro.Close()
        End If

        Fform1.PictureBox3.Hide()
        ' Ensures the shortcut folder exists, or prunes shortcuts whose targets are gone, before
        ' the dialog opens on that folder.
        RepertoireMesDocumentsRennodex()
        Dim ExtensionFond As String = ""
        Dim TitreFond As String = ""
        Dim TitreStat As String = ""
        Dim InitialDirectory As String = ""
        Dim Filter As String = ""
        Dim ErreurStat As String = ""
        Dim ErreurFond As String = ""
        TitreFond = RechercheResource("R001")
        InitialDirectory = RechercheResource("R002")
        Filter = RechercheResource("R003")
        TitreStat = RechercheResource("R004")
        ' Both error texts add the R007 resource on a new line; they are shown just before the
        ' program ends on a cancelled dialog.
        ErreurFond = RechercheResource("R005") & vbCrLf & RechercheResource("R007")
        ErreurStat = RechercheResource("R006") & vbCrLf & RechercheResource("R007")
        ' TitreFond is passed to the dialog's Filter and InitialDirectory to its Title below, so
        ' this appended pattern sets which base-map extensions the dialog lists.
        TitreFond &= "|*.txt;*.ai;*.shp;*.pmc"
        Filter &= "|*.txt;*.xls;*.xlsx;*.xlsm"
        Dim openFileDialog1 As OpenFileDialog
        Dim ErreurFileFond As String
        ' Repeats the base-map dialog until the chosen file, after any shortcut is resolved, ends
        ' in .ai or .shp. Only Exit Do leaves the loop normally; cancelling or picking a macro
        ' leaves by End or Exit Sub.
        Do
            ' A new dialog object per pass, so no filter or file name carries over from a rejected
            ' attempt.
            openFileDialog1 = New OpenFileDialog
            ' Jumps straight to the table dialog with this fresh dialog; the map checks, the SHP
            ' import and the InitialDirectory setup at saute are all bypassed.
            If OrdreFichier = "Statistiques" Then GoTo ChoixStatistiques
            openFileDialog1.InitialDirectory = CheminMesDocumentsRennodex
            ' With dereferencing off, picking a .lnk returns the shortcut file itself, so the
            ' shortcuts saved in this folder by earlier runs can be chosen and then resolved
            ' below.
            openFileDialog1.DereferenceLinks = False
            openFileDialog1.FileName = ""
            openFileDialog1.Filter = TitreFond
            openFileDialog1.Title = InitialDirectory
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                FichierFond = openFileDialog1.FileName
            Else
                MsgBox(ErreurFond, MsgBoxStyle.Critical)
                End
            End If
            Dim NomFileFond As String = Path.GetFileName(FichierFond)
            NomFileFond = Path.GetFileNameWithoutExtension(NomFileFond)
            ExtensionFond = Path.GetExtension(FichierFond)
            ' Only all-lower or all-upper extensions match here; a mixed-case ".Lnk" falls through
            ' to the last branch and is treated as a map file.
            If ExtensionFond = ".lnk" Or ExtensionFond = ".LNK" Then
                RaccourcisFichier = CType(WindowsShell.CreateShortcut(FichierFond), IWshRuntimeLibrary.IWshShortcut)
                ' The resolved target replaces FichierFond; no new shortcut is written for a file
                ' reached through one.
                FichierFond = RaccourcisFichier.TargetPath
            ElseIf ExtensionFond = ".txt" Or ExtensionFond = ".TXT" Or ExtensionFond = ".pmc" Or ExtensionFond = ".PMC" Then
                FichierMacro = openFileDialog1.FileName
                FileStreamMacro = New StreamReader(FichierMacro)
                Buffer = LireLigneMacro(FileStreamMacro)
                Buffer = NettoyerCMD(Buffer)
                If (InStr(1, Buffer, "MacroRennodex")) > 0 Then
                    YaMacroEnCours = True
                    YaEuMacro = True
                    FileStreamMacro.Close()
                    InclureMacro()
                    ExecuterMacro()
                    Exit Sub
                Else
                    YaMacroEnCours = False
                    ' The message spells out the marker text so the user can see what the first
                    ' line must contain.
                    Dim ErreurFileMacro As String = RechercheResource("R742") & vbCrLf & RechercheResource("R743") & vbCrLf & "MacroRennodex" & vbCrLf & vbCrLf & RechercheResource("R558")
                    MsgBox(ErreurFileMacro, MsgBoxStyle.Exclamation)
                    End
                End If
            Else
                ErreurFileFond = RechercheResource("R574")
                ' The resource text is wrapped in brackets and placed before ".lnk"; choosing
                ' France.ai creates a shortcut named "France [text].lnk" in the document folder,
                ' where text is the R574 resource.
                ErreurFileFond = " [" & ErreurFileFond & "]"
                Try
                    RaccourcisFichier = CType(WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & NomFileFond & ErreurFileFond & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
                    With RaccourcisFichier
                        .TargetPath = FichierFond
                        .WindowStyle = 1
                        .Description = "Fond de carte"
                        .Save()
                    End With
                Catch ex As Exception
                    Fform1.Label66.Enabled = False
                    Fform1.Panel35.Enabled = False
                    Dim message As String = ex.Message.ToString & vbCrLf & vbCrLf & RechercheResource("R854") & vbCrLf & vbCrLf & RechercheResource("R855")
                    MsgBox(message, MsgBoxStyle.Exclamation)
                End Try
            End If

            ' Both the command-side copy and the label receive the final path, after any shortcut
            ' has been resolved.
            FichierFondCMD = FichierFond
            Form8.Label2.Text = FichierFond
            ErreurFileFond = ""
            ' UCase makes this check case-insensitive, so ".Ai" passes; any other extension,
            ' including the target of a shortcut to a non-map file, shows a warning and the loop
            ' reopens the dialog.
            If UCase(Path.GetExtension(FichierFond)) <> ".AI" And UCase(Path.GetExtension(FichierFond)) <> ".SHP" Then
                ErreurFileFond = RechercheResource("R480") & " : .ai / .shp" & vbCrLf & vbCrLf & RechercheResource("R481")
                MsgBox(ErreurFileFond, MsgBoxStyle.Exclamation)
            Else
                Exit Do
            End If
        Loop
        'Import SHP
        If UCase(Path.GetExtension(FichierFond)) = ".SHP" Then
            Try
                FichierSHP = FichierFond
                ImporterFichierSHP()
            Catch ex As Exception
                ErreurOuvertureFichierFinRennodex(ex.Message, FichierSHP)
            End Try
        End If

' Retry target for a rejected table file: control comes back here from the extension check further
' down and reuses the same dialog object.
saute:
        ' ExtensionFond holds the extension as picked, before resolution, so a lower-case .lnk
        ' choice starts the table dialog in the shortcut folder and any other choice starts it in
        ' the base map's folder.
        If ExtensionFond = ".lnk" Then
            openFileDialog1.InitialDirectory = CheminMesDocumentsRennodex
        Else
            openFileDialog1.InitialDirectory = Path.GetDirectoryName(FichierFond)
        End If
        ' For the table, dereferencing is on, so a shortcut picked here yields its target path
        ' directly and needs no shell call; the "Statistiques" jump skips this line and keeps the
        ' dialog's default setting.
        openFileDialog1.DereferenceLinks = True
' Landing point of the "Statistiques" jump; from here on the path is shared by both orders.
ChoixStatistiques:
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = Filter
        openFileDialog1.Title = TitreStat
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            FichierStat = openFileDialog1.FileName
        Else
            ' Cancelling the table dialog ends the program; there is no path back to the base-map
            ' choice.
            MsgBox(ErreurStat, MsgBoxStyle.Critical)
            End
        End If
        Dim NomFileStat As String = Path.GetFileName(FichierStat)
        NomFileStat = Path.GetFileNameWithoutExtension(NomFileStat)

        Dim ErreurFileStat As String = RechercheResource("R575")
        ' The table shortcut uses the R575 resource as its bracketed suffix, so map and table
        ' shortcuts with the same base name do not overwrite each other.
        ErreurFileStat = " [" & ErreurFileStat & "]"
        Try
            RaccourcisFichier = CType(WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & NomFileStat & ErreurFileStat & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
            With RaccourcisFichier
                .TargetPath = FichierStat
                .WindowStyle = 1
                .Description = "Données statistiques"
                .Save()
            End With
        Catch ex As Exception
        End Try

        FichierStatistiqueCMD = FichierStat
        Form8.Label4.Text = FichierStat
        ErreurFileFond = ""
        ' UCase makes the check case-insensitive; any extension other than the four accepted ones
        ' shows a warning and returns to saute, which reopens the table dialog.
        If UCase(Path.GetExtension(FichierStat)) <> ".TXT" And UCase(Path.GetExtension(FichierStat)) <> ".XLSX" And UCase(Path.GetExtension(FichierStat)) <> ".XLSM" And UCase(Path.GetExtension(FichierStat)) <> ".XLS" Then
            ErreurFileFond = RechercheResource("R480") & " : .txt ou .xls ou .xlsx ou .xlsm" & vbCrLf & vbCrLf & RechercheResource("R481")
            MsgBox(ErreurFileFond, MsgBoxStyle.Exclamation)
            GoTo saute
        End If

        ' GroupBox2 also hosts the progress bar shown by BarreInitialiser, so its caption names
        ' the phase currently running.
        Fform1.GroupBox2.Text = RechercheResource("R441")
        ' The cases mirror the extension check above, so exactly one reader runs for every file
        ' that reaches this point.
        Select Case UCase(Path.GetExtension(FichierStat))
            Case ".TXT"
                StatLireFichierTexte(FichierStat)
            Case ".XLS"
                StatLireFichierExcel(FichierStat)
            Case ".XLSX"
                StatLireFichierExcel(FichierStat)
            Case ".XLSM"
                StatLireFichierExcel(FichierStat)
        End Select
        ' Typing needs TabloStat already filled, since untyped columns are inferred from their
        ' values; it also appends the _Q_, _R_ or _N_ suffix that later code strips.
        StatTyperVariable()

        Fform1.GroupBox2.Text = RechercheResource("R440")
        ' The map is read after the table; AI_Liens runs only when a header reader found a
        ' point-A/point-B column pair and set YaLienNouveau.
        AI_LireFichier(FichierFond)
        Application.DoEvents()
        If YaLienNouveau = True Then AI_Liens()
        Fform1.GroupBox2.Text = RechercheResource("R442")

        ' Joining needs both inputs loaded; YaFondEtStatsOuverts is raised before the colour and
        ' legend routines are called.
        Jointure()
        Application.DoEvents()
        YaFondEtStatsOuverts = True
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

        'Si .P en dernier (no coloration surtout !)
        For i As Long = 1 To NumCalquesAI
            If FondAI(CInt(i)).MatchData = 1 Then
                Dim Nomcalque As String = FondAI(CInt(i)).NomCalqueAI
                Dim long_NomCalque As Long = Len(Nomcalque)
                ' InStr gives the first occurrence, so the test holds only when that first ".P" is
                ' the last two characters: "villes.p" has length 8 and ".P" at 7 = 8 - 1, a match;
                ' "a.p.p" has ".P" first at 2, not 4, no match.
                If InStr(1, UCase(Nomcalque), ".P") = long_NomCalque - 1 Then
                    If YaAffichageMultiple = False Then Fform1.NumericUpDown3.Value = 30
                End If
                Nomcalque = FondAI(CInt(i)).NomCalqueAI
                long_NomCalque = Len(Nomcalque)
                If InStr(1, UCase(Nomcalque), ".L") = long_NomCalque - 1 Then
                    If YaAffichageMultiple = False Then Fform1.NumericUpDown3.Value = 10
                End If
            End If
        Next i
        Fform1.Cursor = Cursors.Arrow
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Seeds every minimum with 1.0E+99 and every maximum with -1.0E+99 so the first point passed
    ''' to AI_MinMaxTousCalques or Ecran_MinMaxTousCalques replaces all four; it must run before a
    ''' new scan of coordinates.
    ''' </summary>
    Private Sub AI_InitialiserMinMaxTousCalques()
        XminTousCalques = 1.0E+99
        YminTousCalques = 1.0E+99
        XmaxTousCalques = -1.0E+99
        YmaxTousCalques = -1.0E+99
        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99
    End Sub
    ''' <summary>
    ''' Converts every coordinate of every unit of every layer into screen pixels with a single
    ''' scale factor, so shapes keep their proportions. It relies on XminTousCalques through
    ''' YmaxTousCalques already holding the bounds gathered by AI_MinMaxTousCalques, and recomputes
    ''' the screen bounds as it goes.
    ''' </summary>
    Sub AI_CalculCoordEcran()
        'l'ecran fait 1/2 ecran de large
        Dim LongEcranX As Integer = CInt(Fform1.Width * 0.5)
        'et toute la hauteur... Mais 
        Dim LongEcranY As Integer = CInt(Fform1.Height - 129)
        ' With YaBandes set, both drawing extents are multiplied by NumericUpDown19, enlarging or
        ' shrinking the whole map uniformly.
        If YaBandes Then
            LongEcranX = CInt(LongEcranX * Fform1.NumericUpDown19.Value)
            LongEcranY = CInt(LongEcranY * Fform1.NumericUpDown19.Value)
        End If
        Dim EtendueX_AI As Double = XmaxTousCalques - XminTousCalques
        Dim EtendueY_AI As Double = YmaxTousCalques - YminTousCalques
        ' Pixels per map unit in each direction; Facteur_AI_EcranX keeps the inverse (map units
        ' per pixel) in a shared field, while its Y counterpart stays local.
        Dim FacteurX As Double = LongEcranX / EtendueX_AI
        Facteur_AI_EcranX = EtendueX_AI / LongEcranX
        Dim FacteurY As Double = LongEcranY / EtendueY_AI
        Dim Facteur_AI_EcranY As Double = EtendueY_AI / LongEcranY
        ' The smaller ratio is taken so the map fits both ways without distortion: a 500 x 700
        ' pixel area and a 1000 x 1000 extent give FacteurX 0.5 and FacteurY 0.7, so Facteur is
        ' 0.5. If all points share one X, EtendueX_AI is 0, FacteurX is positive infinity and
        ' FacteurY is chosen.
        If FacteurX > FacteurY Then
            Facteur = FacteurY
        Else
            Facteur = FacteurX
        End If
        ' Leftover vertical space is split evenly: 700 - 1000 x 0.5 = 200, so CentrageY is 100
        ' pixels; horizontally there is no centring, only the fixed 15-pixel margin below.
        CentrageY = ((LongEcranY - (EtendueY_AI * Facteur)) / 2)

        ' Screen bounds are reset here so Ecran_MinMaxTousCalques rebuilds them from the
        ' coordinates computed in this pass only.
        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99
        For i As Long = 1 To NumCalquesAI
            For j As Long = 1 To FondAI(CInt(i)).NumUnitesCalqueAI
                With FondAI(CInt(i))
                    For k As Long = 1 To .DataCalque(CInt(j)).NumCoordAI
                        ' X is shifted so the leftmost map point sits 15 pixels from the left
                        ' edge, then scaled.
                        .DataCalque(CInt(j)).CoordEcran(CInt(k)).X = CSng(((.DataCalque(CInt(j)).CoordAI(CInt(k)).X - XminTousCalques) * Facteur) + 15)
                        ' Y is flipped because screen Y grows downward: the result is
                        ' (YmaxTousCalques - y) x Facteur + CentrageY, so in the example above the
                        ' top point lands at 100 and the bottom one at 100 + 1000 x 0.5 = 600.
                        .DataCalque(CInt(j)).CoordEcran(CInt(k)).Y = CSng((.DataCalque(CInt(j)).CoordAI(CInt(k)).Y * Facteur * -1) + (YmaxTousCalques * Facteur) + CentrageY)
                        Ecran_MinMaxTousCalques(.DataCalque(CInt(j)).CoordEcran(CInt(k)).X, .DataCalque(CInt(j)).CoordEcran(CInt(k)).Y)
                    Next k
                End With
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Collects the 1-based positions of every space in txt into PosEspaces(1..kPos), growing the
    ''' array by one slot per space and leaving index 0 unused. For "a b c", kPos is 2 and the
    ''' positions are 2 and 4; with no spaces kPos is 0 and the array is left as passed.
    ''' </summary>
    Private Sub AI_RechercheEspaces(ByVal txt As String, ByRef kPos As Long, ByRef PosEspaces() As Integer)
        'Rechercher toutes les espaces dans la chaine de caracteres donnee
        Dim long_ligne As Long = Len(txt)
        Dim car As String
        kPos = 0
        For j As Long = 1 To long_ligne
            car = Mid(txt, CInt(j), 1)
            If car = " " Then
                kPos = kPos + 1
                ReDim Preserve PosEspaces(CInt(kPos))
                PosEspaces(CInt(kPos)) = CInt(j)
            End If
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the executable's path up to and including the backslash before "\bin": for
    ''' C:\app\bin\Debug\x.exe, "\bin" is found at 7 and the result is "C:\app\". Without "\bin" in
    ''' the path InStr returns 0 and the result is an empty string.
    ''' </summary>
    Public Function AppPath() As String
        'Donne le chemin d'accès au programme
        Dim exeName As String = Reflection.Assembly.GetExecutingAssembly().Location
        Dim iPos1 As Long = InStr(1, exeName, "\bin")
        Return Mid(exeName, 1, CInt(iPos1))
    End Function

    ''' <summary>
    ''' Reads a tab-separated table: the header gives column names, then each line becomes one
    ''' TabloStat row until the first empty line or the end of the file. The file is read twice:
    ''' once whole, only to measure its length for the progress bar, then line by line.
    ''' </summary>
    Public Sub StatLireFichierTexte(ByVal FichierStat As String)
        'MODULE LIRE STAT TEXTE
        Form8.Label5.Text = RechercheResource("R589")
        Dim ChaineFichier As String
        Dim long_ligneStatBase As Long
        Dim OffsetDebutStat As Integer
        Dim i, j, ok As Long
        Dim TexteImport As String
        Dim long_ChaineFichier As Long
        Dim IsItBarre As Boolean = False
        Dim FileStreamStat As Stream = File.OpenRead(FichierStat)
        ' Encoding.Default decodes with the system's default code page rather than assuming UTF-8.
        Dim myStreamReaderS As StreamReader = New StreamReader(FileStreamStat, Encoding.Default)
        ChaineFichier = myStreamReaderS.ReadToEnd()
        myStreamReaderS.Dispose()
        long_ChaineFichier = Len(ChaineFichier)
        ' Beyond 200000 characters a progress bar is shown; its step thresholds are computed from
        ' this character count.
        If long_ChaineFichier > 200000 Then
            BarreInitialiser(long_ChaineFichier)
            IsItBarre = True
        End If
        FileStreamStat.Close()
        'NOUVELLE LECTURE
        FileStreamStat = File.OpenRead(FichierStat)
        myStreamReaderS = New StreamReader(FileStreamStat, Encoding.Default)

        TexteImport = myStreamReaderS.ReadLine()
        ' The counter starts with the header's length and grows by each line's length, tracking
        ' characters read against the total; line breaks are not counted, so the bar stays short
        ' of its end until BarreFermer fills it.
        long_ligneStatBase = Len(TexteImport)


        ' Fills NomColFichierStat and NumColFichierStat from the header and sets YaLienNouveau
        ' when it finds a point-A/point-B column pair.
        StatLireNomVariablesFichierTexte(TexteImport)

        'Savoir si la premiere variable est le nom
        NomsDansStats = False
        okVariableNom = False
        ' The second column is a name column when its upper-cased header matches a translated R590
        ' or R591 resource; values then start in the third column (offset 2) instead of the
        ' second. This index expects the header to have at least two columns.
        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
        If okVariableNom = True Then
            OffsetDebutStat = 2
            NomsDansStats = True
            NomVariableNom = NomColFichierStat(2)
        Else
            OffsetDebutStat = 1
            NomsDansStats = False
            NomVariableNom = ""
        End If

        Select Case NomsDansStats
            Case False
                Form8.Label8.Text = RechercheResource("R588")
            Case True
                Form8.Label8.Text = RechercheResource("R587") & " (" & NomVariableNom & ")"
        End Select

        Form8.Label7.Text = RechercheResource("R586") & NumColFichierStat.ToString

        ' Removes spaces before a type suffix: for "Pop _Q_", ok is 5, the part before is "Pop "
        ' trimmed to "Pop", and "_Q_" is appended, giving "Pop_Q_". _R_ is searched first, then
        ' _Q_, then _N_.
        For i = 1 To NumColFichierStat
            TexteImport = NomColFichierStat(CInt(i))
            TexteImport = Trim(TexteImport)
            ok = InStr(1, TexteImport, "_R_")
            If ok = 0 Then ok = InStr(1, TexteImport, "_Q_")
            If ok = 0 Then ok = InStr(1, TexteImport, "_N_")
            If ok > 0 Then
                Dim TexteChang As String = Mid(TexteImport, 1, CInt(ok - 1))
                TexteChang = Trim(TexteChang)
                TexteChang &= Mid(TexteImport, CInt(ok))
                NomColFichierStat(CInt(i)) = TexteChang
            End If
        Next i

        ' Variables exclude the identifier column and any name column: five columns with a name
        ' column give three variables, NomVarStat(1) being column 3.
        NumVarStat = NumColFichierStat - OffsetDebutStat
        ReDim Preserve TypeStat(NumVarStat)
        ReDim NomVarStat(NumVarStat)
        For i = 1 To NumVarStat
            NomVarStat(CInt(i)) = NomColFichierStat(CInt(i + OffsetDebutStat))
        Next i
        ' TabloStat starts with one element; StatLireLigne grows it in blocks through
        ' StatAllouerMemoire when a row index falls outside it.
        ReDim TabloStat(0)
        ReDim TabloStat(0).ValeurStat(0)
        nModalTab = 0 '= 1 après Jointure
        ReDim ModalitesLiens(0)   '= 1 après Jointure
        NumLignesFichierStat = 0
        ' ReadLine returns Nothing at end of file, and both Nothing and an empty line compare
        ' equal to vbNullString, so the first blank line ends the import and later lines are
        ' ignored.
        Do
            TexteImport = myStreamReaderS.ReadLine()
            long_ligneStatBase += Len(TexteImport)
            If long_ChaineFichier > 200000 Then BarreMAJ(long_ligneStatBase)
            If TexteImport = vbNullString Then Exit Do
            NumLignesFichierStat += 1
            StatLireLigne(TexteImport, NumLignesFichierStat, OffsetDebutStat)
        Loop Until TexteImport = vbNullString
        myStreamReaderS.Dispose()
        ' In a point-pair table the point-B column was merged into Iden and left no value in its
        ' slot; every variable shifts one place left and the count drops. Columns PointA, PointB,
        ' Flux_Q_ give NomVarStat "PointB", "Flux_Q_", then just "Flux_Q_" with NumVarStat 1.
        If YaLienNouveau Then
            For i = 1 To NumLignesFichierStat
                For j = 1 To (NumVarStat - 1)
                    TabloStat(CInt(i)).ValeurStat(CInt(j)) = TabloStat(CInt(i)).ValeurStat(CInt(j + 1))
                Next j
            Next i
            For j = 1 To (NumVarStat - 1)
                NomVarStat(CInt(j)) = NomVarStat(CInt(j + 1))
            Next j
            NumVarStat -= 1
        End If
        ' Trims the spare block slots so the upper bound of TabloStat equals the number of rows
        ' read.
        ReDim Preserve TabloStat(CInt(NumLignesFichierStat))

        If IsItBarre = True Then BarreFermer()
        Form8.Label6.Text = RechercheResource("R585") & NumLignesFichierStat.ToString

    End Sub
    ''' <summary>
    ''' Grows TabloStat by 10000 slots and gives each slot from the current row upward a ValeurStat
    ''' array sized NumVarStat. It reads the module field NumLignesFichierStat, which matches the
    ''' row StatLireLigne is writing because that row number is what the reader passes in.
    ''' </summary>
    Private Sub StatAllouerMemoire()
        Dim valeur As Long = UBound(TabloStat) + 10000
        ReDim Preserve TabloStat(CInt(valeur))
        For i As Long = NumLignesFichierStat To valeur
            ReDim Preserve TabloStat(CInt(i)).ValeurStat(CInt(NumVarStat))
        Next
    End Sub
    ''' <summary>
    ''' Splits the header line on tabs, normalises each column name and detects a point-pair table.
    ''' Names lose "&amp;", "#" becomes "_", runs of up to five parentheses become one square
    ''' bracket and bracket runs collapse: "Taux ((%))" becomes "Taux [%]".
    ''' </summary>
    Private Sub StatLireNomVariablesFichierTexte(ByVal txt As String)
        Dim kPos As Long                 'Nombre de tabulations
        Dim NumChamp As Integer
        Dim PosTabul(0) As Integer      'Positions des tabulations
        Dim Champ(0) As String
        Dim j, jPos As Integer
        Dim Texte As String
        YaLienNouveau = False
        StatRechercheTabulations(txt, kPos, PosTabul)
        StatRechercheChamps(txt, kPos, PosTabul, Champ, NumChamp)
        NumColFichierStat = CInt(NumChamp)
        j = 0
        PosPointA = 0
        PosPointB = 0
        ReDim NomColFichierStat(NumChamp)
        For jPos = 1 To NumColFichierStat
            Texte = Champ(jPos)
            Texte = Replace(Texte, "&", "")
            Texte = Replace(Texte, "#", "_")
            Texte = Replace(Texte, "(((((", "[")
            Texte = Replace(Texte, "((((", "[")
            Texte = Replace(Texte, "(((", "[")
            Texte = Replace(Texte, "((", "[")
            Texte = Replace(Texte, "(", "[")
            Texte = Replace(Texte, ")))))", "]")
            Texte = Replace(Texte, "))))", "]")
            Texte = Replace(Texte, ")))", "]")
            Texte = Replace(Texte, "))", "]")
            Texte = Replace(Texte, ")", "]")
            Texte = Replace(Texte, "[[[[[", "[")
            Texte = Replace(Texte, "[[[[", "[")
            Texte = Replace(Texte, "[[[", "[")
            Texte = Replace(Texte, "[[", "[")
            Texte = Replace(Texte, "]]]]]", "]")
            Texte = Replace(Texte, "]]]]", "]")
            Texte = Replace(Texte, "]]]", "]")
            Texte = Replace(Texte, "]]", "]")

            Texte = Trim(Texte)
            NomColFichierStat(jPos) = Texte
            Texte = UCase(Texte)

            ' A point-pair table needs a point-A name in column 1 and a point-B name in column 2
            ' or 3; j counts the matches and PosPointB remembers which column. If both columns 2
            ' and 3 carry a point-B name, j reaches 3 and no pair is recorded.
            Select Case jPos
                Case 1
                    If Texte = "POINTA" Or Texte = "PONTOA" Or Texte = "PUNTOA" Or _
                    Texte = "PUNCTA" Or Texte = "PUNKTA" Then
                        j += 1
                        PosPointA = 1
                    End If
                Case 2, 3
                    If Texte = "POINTB" Or Texte = "PONTOB" Or Texte = "PUNTOB" Or _
                    Texte = "PUNCTB" Or Texte = "PUNKTB" Then
                        j += 1
                        PosPointB = jPos
                    End If
            End Select
        Next
        If j = 2 Then YaLienNouveau = True
    End Sub
    ''' <summary>
    ''' Fills one TabloStat row from one line. The parameter NumLignesFichierStat shadows the module
    ''' field of that name. Column 1 becomes Iden; column 2 becomes Nom when it is a name column;
    ''' other columns become ValeurStat(j - OffsetDebutStat), except that in a point-pair table the
    ''' point-B column is appended to Iden instead.
    ''' </summary>
    Private Sub StatLireLigne(ByVal txt As String, ByVal NumLignesFichierStat As Long, ByVal OffsetDebutStat As Integer)
        Dim kPos As Long                 'Nombre de tabulations
        Dim NumChamp As Integer
        Dim PosTabul(0) As Integer       'Positions des tabulations
        Dim Champ(0) As String
        StatRechercheTabulations(txt, kPos, PosTabul)
        StatRechercheChamps(txt, kPos, PosTabul, Champ, NumChamp)

        Dim Texte As String, NomTexte As String
        Dim j As Long
        Dim nAlias As Integer
        Dim flt As Double

        Try
            ' An index beyond the current TabloStat raises an exception; the handler grows the
            ' array by a block and writes the row again.
            TabloStat(NumLignesFichierStat).Matched = 0
        Catch erreur As Exception
            StatAllouerMemoire()
            TabloStat(NumLignesFichierStat).Matched = 0
        End Try

        ' NumChamp comes from this line, not from the header, so a short line fills only its first
        ' columns.
        For j = 1 To NumChamp
            Texte = Champ(CInt(j))
            Texte = LTrim(Texte)
            Texte = RTrim(Texte)
            Select Case j
                Case 1
                    'Identité de la géométrie
                    Texte = Replace(Texte, "&", "")
                    Texte = Replace(Texte, "#", "_")
                    Texte = Replace(Texte, "(", "[")
                    Texte = Replace(Texte, ")", "]")
                    TabloStat(NumLignesFichierStat).Iden = Texte

                Case 2
                    'Nom de la géométrie
                    okVariableNom = False
                    okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
                    If okVariableNom = True Then
                        Texte = Replace(Texte, "&", "")
                        Texte = Replace(Texte, "(", "")
                        Texte = Replace(Texte, ")", "")
                        TabloStat(NumLignesFichierStat).Nom = Texte
                    Else
                        ' In a point-pair table column 2 is used only when it is the point-B
                        ' column; otherwise its value is dropped.
                        If YaLienNouveau = False Then
                            Texte = StatVerifierValeurLue(Texte)
                            If Texte <> StringManquant Then
                                NomTexte = NomVarStat(CInt(j - OffsetDebutStat))
                                'Logarithme des densités
                                nAlias = InStr(1, UCase(NomTexte), "DENSI")
                                If nAlias = 0 Then nAlias = InStr(1, UCase(NomTexte), "DICHT")
                                If nAlias > 0 Then
                                    ' Columns whose name contains DENSI or DICHT store the natural
                                    ' log: "100" becomes 4.605..., with any comma from ToString
                                    ' turned into a point. Zero or negative values store the
                                    ' string form of -1.0E+99 instead.
                                    flt = Val(Texte)
                                    If flt > 0 Then
                                        flt = Math.Log(flt)
                                        Texte = flt.ToString
                                        Texte = Replace(Texte, ",", ".")
                                        TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                                    Else
                                        TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = CStr(-1.0E+99)
                                    End If
                                Else
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                                End If
                            Else
                                ' A missing value keeps StringManquant as returned by
                                ' StatVerifierValeurLue.
                                TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = Texte
                            End If
                        Else  'YaLienNouveau = True
                            If PosPointB = j Then
                                TabloStat(NumLignesFichierStat).Iden += ":" & Texte
                            End If
                        End If
                    End If

                Case Else
                    ' For columns 3 and above the point-B column appends ":" and its text to Iden,
                    ' giving "A:B" for the pair.
                    If YaLienNouveau = True And PosPointB = j Then
                        TabloStat(NumLignesFichierStat).Iden += ":" & Texte
                    Else
                        Texte = StatVerifierValeurLue(Texte)
                        If Texte <> StringManquant Then
                            NomTexte = NomVarStat(CInt(j - OffsetDebutStat))
                            'Logarithme des densités
                            nAlias = InStr(1, UCase(NomTexte), "DENSI")
                            If nAlias = 0 Then nAlias = InStr(1, UCase(NomTexte), "DICHT")
                            If nAlias > 0 Then
                                flt = Val(Texte)
                                If flt > 0 Then
                                    flt = Math.Log(flt)
                                    Texte = flt.ToString
                                    Texte = Replace(Texte, ",", ".")
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                                Else
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = CStr(-1.0E+99)
                                End If
                            Else
                                TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                            End If
                        Else
                            TabloStat(NumLignesFichierStat).ValeurStat(CInt(j - OffsetDebutStat)) = Texte
                        End If
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Builds the field boundaries of a line: PosTabul(0) is 0, then each tab position, then a
    ''' closing sentinel at length + 1, and kPos ends as the number of fields. For
    ''' "a&lt;tab&gt;bc&lt;tab&gt;d" (length 6) the result is 0, 2, 5, 7 with kPos 3; an empty line
    ''' gives 0, 1 and one empty field.
    ''' </summary>
    Private Sub StatRechercheTabulations(ByVal txt As String, ByRef kPos As Long, ByRef PosTabul() As Integer)
        Dim long_ligne As Long = Len(txt)
        Dim tab As String
        kPos = 0
        For j As Long = 1 To long_ligne
            tab = Mid(txt, CInt(j), 1)
            If tab = vbTab Then
                kPos += 1
                ReDim Preserve PosTabul(CInt(kPos))
                PosTabul(CInt(kPos)) = CInt(j)
            End If
        Next
        PosTabul(0) = 0
        kPos += 1
        ReDim Preserve PosTabul(CInt(kPos))
        PosTabul(CInt(kPos)) = CInt(long_ligne + 1)
    End Sub

    ''' <summary>
    ''' Cuts the text between consecutive boundaries; kPos arrives as the field count left by
    ''' StatRechercheTabulations.
    ''' </summary>
    Private Sub StatRechercheChamps(ByVal txt As String, ByVal kPos As Long, ByVal PosTabul() As Integer, ByRef Champ() As String, ByRef NumChamp As Integer)

        Dim deb, nb As Long
        NumChamp = 0
        For j As Long = 1 To kPos    '<=kPos=nombre de tabulations =num de colonnes
            NumChamp += 1
            ReDim Preserve Champ(NumChamp)
            '===== arithmetique des pointeurs
            deb = PosTabul(CInt(j - 1)) + 1      'Premier caractère du champ
            ' For the second field of "a<tab>bc<tab>d", deb = 2 + 1 = 3 and nb = 5 - 2 - 1 = 2,
            ' giving "bc"; two adjacent tabs give nb 0 and an empty field.
            nb = PosTabul(CInt(j)) - PosTabul(CInt(j - 1)) - 1 ' Longueur du champ
            Champ(NumChamp) = Mid(txt, CInt(deb), CInt(nb))
        Next


    End Sub

    ''' <summary>
    ''' Returns the next CRLF-terminated line of ChaineFichier starting at DebutLigne and moves
    ''' DebutLigne past it. Any inspected line containing "FlateDecode" ends the program through
    ''' AI_AlerteZeroCalque. When the following line contains "endstream", stream lines are skipped
    ''' and the line after them is appended to the current one. Each call expects a CRLF after every
    ''' line it reads.
    ''' </summary>
    Private Function AI_LireLigne(ByRef DebutLigne As Integer, ByRef FinLigne As Integer, ByRef ChaineFichier As String) As String
        Dim TexteTrouve As String
        Dim TexteImportSuivant As String
        Dim TexteConcatene As String
        Dim DebutLigneSuivante As Integer

        FinLigne = CInt(InStr(DebutLigne, ChaineFichier, vbCrLf))
        TexteTrouve = Mid(ChaineFichier, DebutLigne, (FinLigne - DebutLigne))
        If InStr(1, TexteTrouve, "FlateDecode") > 0 Then
            AI_AlerteZeroCalque()
        End If
        ' Skips the two characters of the CR LF pair so DebutLigne lands on the next line.
        DebutLigne = FinLigne + 2
        ' Test "%%EOF" à la fin du fichier
        If UCase(TexteTrouve) = "%%EOF" Then
            AI_LireLigne = "%%EOF"
        Else
            ' Peeks at the next line without moving DebutLigne, so in the ordinary case it is
            ' returned by the next call.
            FinLigne = CInt(InStr(DebutLigne, ChaineFichier, vbCrLf))
            TexteImportSuivant = Mid(ChaineFichier, DebutLigne, (FinLigne - DebutLigne))
            DebutLigneSuivante = FinLigne + 2
            ' Lines "A", "endstream", "x stream", "obj", "B": the loop reads "x stream", then
            ' "obj" (no "stream", so it stops), then "B" is read and "AB" is returned with
            ' DebutLigne after "B". The first line without "stream" is skipped too.
            If InStr(1, TexteImportSuivant, "endstream") > 0 Then
                Do
                    FinLigne = CInt(InStr(DebutLigneSuivante, ChaineFichier, vbCrLf))
                    TexteImportSuivant = Mid(ChaineFichier, DebutLigneSuivante, (FinLigne - DebutLigneSuivante))
                    If InStr(1, TexteImportSuivant, "FlateDecode") > 0 Then
                        AI_AlerteZeroCalque()
                    End If
                    DebutLigneSuivante = FinLigne + 2
                Loop Until InStr(1, TexteImportSuivant, "stream") = 0
                FinLigne = CInt(InStr(DebutLigneSuivante, ChaineFichier, vbCrLf))
                TexteImportSuivant = Mid(ChaineFichier, DebutLigneSuivante, (FinLigne - DebutLigneSuivante))
                If InStr(1, TexteImportSuivant, "FlateDecode") > 0 Then
                    AI_AlerteZeroCalque()
                End If
                DebutLigne = FinLigne + 2
                TexteConcatene = TexteTrouve & TexteImportSuivant
            Else
                TexteConcatene = TexteTrouve
            End If
            ' The result is trimmed and stripped of any lone CR or LF left inside it.
            TexteConcatene = RTrim(TexteConcatene)
            TexteConcatene = LTrim(TexteConcatene)
            TexteConcatene = Replace(TexteConcatene, vbCr, "")
            AI_LireLigne = Replace(TexteConcatene, vbLf, "")
        End If
    End Function
    ''' <summary>
    ''' Val reads the text with a point as decimal separator whatever the culture, stops at the
    ''' first character it cannot use and gives 0 for none; the numbers are returned through the
    ''' ByRef arguments and widen the shared all-layer bounds.
    ''' </summary>
    Private Sub AI_MinMaxTousCalques(ByVal CoordX As String, ByVal CoordY As String, ByRef ValCoordX As Double, ByRef ValCoordY As Double)
        ValCoordX = Val(CoordX)
        ValCoordY = Val(CoordY)
        XminTousCalques = Math.Min(XminTousCalques, ValCoordX)
        YminTousCalques = Math.Min(YminTousCalques, ValCoordY)
        XmaxTousCalques = Math.Max(XmaxTousCalques, ValCoordX)
        YmaxTousCalques = Math.Max(YmaxTousCalques, ValCoordY)
    End Sub
    ''' <summary>
    ''' Widens the shared screen bounds with one point; AI_CalculCoordEcran resets them before its
    ''' pass.
    ''' </summary>
    Public Sub Ecran_MinMaxTousCalques(ByVal ValCoordX As Double, ByVal ValCoordY As Double)
        XminEcranTousCalques = Math.Min(XminEcranTousCalques, ValCoordX)
        YminEcranTousCalques = Math.Min(YminEcranTousCalques, ValCoordY)
        XmaxEcranTousCalques = Math.Max(XmaxEcranTousCalques, ValCoordX)
        YmaxEcranTousCalques = Math.Max(YmaxEcranTousCalques, ValCoordY)
    End Sub
    ''' <summary>
    ''' Splits variables into two lists: TypeQuantité ones into ListBox4, whose indices are recorded
    ''' in PositionsVarPoids and PositionsVarCercle, all others into ListBox1 via
    ''' PositionsVarCouleur. The counters start at -1 so each position array is indexed like its
    ''' list: types Q, R, Q give ListBox4 items 0 and 1 for variables 1 and 3, and ListBox1 item 0
    ''' for variable 2.
    ''' </summary>
    Public Sub StatListerVariables()
        Fform1.ListBox1.Items.Clear()
        Fform1.ListBox4.Items.Clear()
        Dim n_1 As Long = -1
        Dim n_4 As Long = -1
        For j As Long = 1 To NumVarStat
            Select Case TypeStat(CInt(j))
                Case "TypeQuantité"
                    Fform1.ListBox4.Items.Add(NomVarStatSansType(CInt(j)))
                    n_4 += 1
                    ReDim Preserve PositionsVarPoids(CInt(n_4))
                    ReDim Preserve PositionsVarCercle(CInt(n_4))
                    PositionsVarPoids(CInt(n_4)) = j
                    PositionsVarCercle(CInt(n_4)) = j
                Case Else
                    Fform1.ListBox1.Items.Add(NomVarStatSansType(CInt(j)))
                    n_1 += 1
                    ReDim Preserve PositionsVarCouleur(CInt(n_1))
                    PositionsVarCouleur(CInt(n_1)) = j
            End Select
        Next j
        InitialiserVariablesCartes()
        ' With YaLien set, two buttons and two menu items are hidden.
        If YaLien Then
            Fform1.Button8.Hide()
            Fform1.Button12.Hide()
            Fform1.MenuItem7.Visible = False
            Fform1.MenuItem6.Visible = False
        End If
        ' The circle dialog is set up only when at least one quantity variable exists.
        If Fform1.ListBox4.Items.Count > 0 Then
            InitialiserDialogueCercles()
        End If
        'Nécessaire de faire cela uniquement ici
        'Car ListBox4 alimenté par ListerVariables
        '   donc si pas de ListBox4 ...
        Fform1.MenuItem8.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows a critical message with two resource lines and ends the program; AI_LireLigne calls it
    ''' when it meets "FlateDecode", so it never returns to its caller.
    ''' </summary>
    Private Sub AI_AlerteZeroCalque()

        MsgBox(RechercheResource("R420") & vbCrLf & "(" & RechercheResource("R421") & ")", MsgBoxStyle.Critical)
        End

    End Sub

    ''' <summary>
    ''' Normalises one cell. IsNumeric("1.1") tells whether the current culture uses a point or a
    ''' comma as decimal separator; known missing markers and spreadsheet error codes become
    ''' StringManquant; other text has its separators turned to the local one, and numeric results
    ''' are stored with a point. Under a point culture "12,7" becomes "12.7"; under a comma culture
    ''' "3.5" becomes "3,5", passes IsNumeric and is stored as "3.5".
    ''' </summary>
    Private Function StatVerifierValeurLue(ByVal Texte As String) As String
        Dim ValeurSansComma As String
        If IsNumeric("1.1") Then
            ValeurSansComma = "."
        Else : ValeurSansComma = ","
        End If
        ValeurSansComma = RTrim(ValeurSansComma)
        ' A single pass collapses pairs of spaces: two spaces become one and then match the
        ' missing list, but three become two and do not.
        Texte = Replace(Texte, "  ", " ")
        Select Case Texte

            Case "", "•", "-999999", "x", "X", " ", "¥"
                Texte = StringManquant
            Case "#####", "#DIV/0!", "#N/A", "#NOM?", "#NOMBRE!", "#NULL!", "#REF!", "#VALEUR!"
                Texte = StringManquant
            Case Else
                Select Case ValeurSansComma
                    Case "."
                        Texte = Replace(Texte, ",", ".")
                    Case ","
                        Texte = Replace(Texte, ".", ",")
                End Select
        End Select
        ' Non-numeric text keeps its separators and only loses apostrophes.
        If IsNumeric(Texte) Then
            Texte = Replace(Texte, ",", ".")
        Else
            Texte = Replace(Texte, "'", "")
        End If
        StatVerifierValeurLue = CStr(Texte)
    End Function

    ''' <summary>
    ''' Types each variable. A name ending in "_Q_", "_R_" or "_N_" (any case) gives the type
    ''' directly; "Pop_Q_" has length 6 and "_Q_" at 4 = 6 - 2. Otherwise the values decide: any
    ''' character outside digits, E, +, -, point or comma makes it nominal; else a value with a
    ''' fractional part makes it a ratio; else a quantity. The suffix is appended and
    ''' TypesVariablesDansNomsVariables is cleared.
    ''' </summary>
    Public Sub StatTyperVariable()
        TypesVariablesDansNomsVariables = True
        For i As Long = 1 To NumVarStat
            Dim Texte As String = NomVarStat(CInt(i))
            Dim TexteNomMajuscule As String = UCase(Texte)
            Dim test_Q As Long = InStr(1, TexteNomMajuscule, "_Q_")
            Dim test_R As Long = InStr(1, TexteNomMajuscule, "_R_")
            Dim test_N As Long = InStr(1, TexteNomMajuscule, "_N_")
            If test_Q = Len(Texte) - 2 And test_Q > 0 Then
                TypeStat(CInt(i)) = "TypeQuantité"
            ElseIf test_R = Len(Texte) - 2 And test_R > 0 Then
                TypeStat(CInt(i)) = "TypeRapport"
            ElseIf test_N = Len(Texte) - 2 And test_N > 0 Then
                TypeStat(CInt(i)) = "TypeNominal"
            Else
                TypesVariablesDansNomsVariables = False
                ' Rows are scanned in order and the first decisive row settles the type: values
                ' "1.5" then "abc" give a ratio, since "abc" is never reached.
                For k As Long = 1 To NumLignesFichierStat
                    Texte = TabloStat(CInt(k)).ValeurStat(CInt(i))
                    For kk As Long = 1 To Len(Texte)
                        Dim car As String = Mid(Texte, CInt(kk), 1)
                        Select Case car
                            Case "0"
                            Case "1"
                            Case "2"
                            Case "3"
                            Case "4"
                            Case "5"
                            Case "6"
                            Case "7"
                            Case "8"
                            Case "9"
                            Case "E"
                            Case "+"
                            Case "-"
                            Case "."
                            Case ","
                            Case Else
                                'Nominal
                                TypeStat(CInt(i)) = "TypeNominal"
                                Texte = NomVarStat(CInt(i))
                                Texte += "_N_"
                                NomVarStat(CInt(i)) = Texte
                                GoTo VariableSuivante
                        End Select
                    Next kk
                    'Verifie si un seul point / une seule virgule ...
                    If Val(Texte) <> Int(Val(Texte)) Then
                        'Rapport
                        TypeStat(CInt(i)) = "TypeRapport"
                        Texte = NomVarStat(CInt(i))
                        Texte += "_R_"
                        NomVarStat(CInt(i)) = Texte
                        GoTo VariableSuivante
                    End If
                Next k
                'Quantite
                TypeStat(CInt(i)) = "TypeQuantité"
                Texte = NomVarStat(CInt(i))
                Texte += "_Q_"
                NomVarStat(CInt(i)) = Texte

            End If
VariableSuivante:
        Next
        ' Every name now ends in a three-character suffix, so cutting the last three characters
        ' yields the bare name; NouvelleVariable is reset to False for all variables.
        ReDim NomVarStatSansType(NumVarStat)
        ReDim NouvelleVariable(NumVarStat)
        For i As Long = 1 To NumVarStat
            Dim Texte As String = NomVarStat(CInt(i))
            NomVarStatSansType(CInt(i)) = Mid(Texte, 1, Len(Texte) - 3)
            NouvelleVariable(CInt(i)) = False
        Next i
    End Sub

    ''' <summary>
    ''' Creates the shortcut folder when missing; when it exists, removes shortcuts whose targets
    ''' are gone.
    ''' </summary>
    Private Sub RepertoireMesDocumentsRennodex()
        Dim AvantResultat As Boolean = Directory.Exists(CheminMesDocumentsRennodex)
        Select Case AvantResultat
            Case False
                Directory.CreateDirectory(CheminMesDocumentsRennodex)
            Case True
                EffacerRaccourcisOrphelins()
        End Select
    End Sub

    ''' <summary>
    ''' Opens each ".lnk" file (lower case only) and deletes it when its target path no longer
    ''' exists; a shortcut with an empty target also fails File.Exists and is deleted. The shared
    ''' RaccourcisFichier is overwritten by each shortcut opened.
    ''' </summary>
    Private Sub EffacerRaccourcisOrphelins()
        Dim NomComplet As String
        Dim ext As String
        For Each NomComplet In Directory.GetFiles(CheminMesDocumentsRennodex)
            ext = Path.GetExtension(NomComplet)
            If ext = ".lnk" Then
                RaccourcisFichier = CType(WindowsShell.CreateShortcut(NomComplet), IWshRuntimeLibrary.IWshShortcut)
                Dim Resultat As Boolean = File.Exists(RaccourcisFichier.TargetPath)
                Select Case Resultat
                    Case False
                        File.Delete(NomComplet)
                    Case True
                End Select
            End If
        Next NomComplet
    End Sub
    ''' <summary>
    ''' Counts the layers with MatchData = 1; when none is joined to data it shows a message built
    ''' from five resources and ends the program.
    ''' </summary>
    Private Sub JointureVerifier1()
        'Verifie s'il y a au moins 1 datasource
        Dim i As Long
        Dim nDatasource As Long = 0
        For i = 1 To NumCalquesAI
            Dim yat As Integer = FondAI(CInt(i)).MatchData
            If yat = 1 Then
                nDatasource += 1
            End If
        Next i
        If nDatasource <= 0 Then
            MsgBox(RechercheResource("R422") & vbCrLf & _
            RechercheResource("R423") & vbCrLf & vbCrLf & _
            RechercheResource("R424") & vbCrLf & _
            RechercheResource("R425") & vbCrLf & vbCrLf & _
            RechercheResource("R007"), MsgBoxStyle.Critical)
            End
        End If
    End Sub
    ''' <summary>
    ''' Groups the joined layers by type (.S, .L, .P). When a type has more than one joined layer,
    ''' an information message lists their names in « » and CalquePourCarteLister is called for that
    ''' type. Str puts a leading space before a positive count, so 2 appears as " 2".
    ''' </summary>
    Private Sub JointureVerifier2()
        'Verifie s'il y a lien et si plusieurs calques ont été nommés pareil...
        Dim i As Long
        Dim nS As Long = 0 : Dim Sc As String = ""
        Dim nL As Long = 0 : Dim Lc As String = ""
        Dim nP As Long = 0 : Dim Pc As String = ""
        For i = 1 To NumCalquesAI
            Dim yat As Integer = FondAI(CInt(i)).MatchData
            If yat = 1 Then
                Select Case FondAI(CInt(i)).TypeCalque
                    Case ".S"
                        nS += 1
                        Sc &= "«" & FondAI(CInt(i)).NomCalqueAI & "»" & " "
                    Case ".L"
                        nL += 1
                        Lc &= "«" & FondAI(CInt(i)).NomCalqueAI & "»" & " "
                    Case ".P"
                        nP += 1
                        Pc &= "«" & FondAI(CInt(i)).NomCalqueAI & "»" & " "
                End Select
            End If
        Next i
        If nS > 1 Then
            Dim PbSurface As String = ""
            PbSurface = RechercheResource("R426") & Str(nS) & " " & RechercheResource("R427") & " '.S' " & RechercheResource("R428") & " :" & vbCrLf
            PbSurface &= Sc & vbCrLf & vbCrLf
            PbSurface &= RechercheResource("R429") & " " & vbCrLf
            PbSurface &= RechercheResource("R430") & " " & RechercheResource("R431") & " " & RechercheResource("R432") & vbCrLf & vbCrLf
            PbSurface &= RechercheResource("R433") & vbCrLf
            PbSurface &= RechercheResource("R434") & vbCrLf & vbCrLf
            MsgBox(PbSurface, MsgBoxStyle.Information)
            CalquePourCarteLister(".S")

        End If

        If nL > 1 Then
            Dim PbLigne As String = ""
            PbLigne = RechercheResource("R426") & Str(nL) & " " & RechercheResource("R427") & " '.L' " & RechercheResource("R428") & " :" & vbCrLf
            PbLigne &= Lc & vbCrLf & vbCrLf
            PbLigne &= RechercheResource("R429") & " " & vbCrLf
            PbLigne &= RechercheResource("R430") & " " & RechercheResource("R435") & " " & RechercheResource("R432") & vbCrLf & vbCrLf
            PbLigne &= RechercheResource("R433") & vbCrLf
            PbLigne &= RechercheResource("R434") & vbCrLf & vbCrLf
            MsgBox(PbLigne, MsgBoxStyle.Information)
            CalquePourCarteLister(".L")
        End If

        If nP > 1 Then
            Dim PbPoint As String = ""
            PbPoint = RechercheResource("R426") & Str(nP) & " " & RechercheResource("R427") & " '.P' " & RechercheResource("R428") & " :" & vbCrLf
            PbPoint &= Pc & vbCrLf & vbCrLf
            PbPoint &= RechercheResource("R429") & " " & vbCrLf
            PbPoint &= RechercheResource("R430") & " " & RechercheResource("R436") & " " & RechercheResource("R432") & vbCrLf & vbCrLf
            PbPoint &= RechercheResource("R433") & vbCrLf
            PbPoint &= RechercheResource("R434") & vbCrLf & vbCrLf
            MsgBox(PbPoint, MsgBoxStyle.Information)
            CalquePourCarteLister(".P")
        End If

        ' When any line layer is joined, ListBox4 allows a single selection, and if surface or
        ' point layers are also joined their MatchData is cleared so only the line layers stay
        ' joined.
        If nL > 0 Then
            Fform1.ListBox4.SelectionMode = SelectionMode.One
            If nS > 0 Or nP > 0 Then
                For i = 1 To NumCalquesAI
                    Dim yat As Integer = FondAI(CInt(i)).MatchData
                    If yat = 1 Then
                        Select Case FondAI(CInt(i)).TypeCalque
                            Case ".S", ".P"
                                FondAI(CInt(i)).MatchData = 0
                        End Select
                    End If
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads one sheet of a spreadsheet through OLE DB. HDR=Yes takes the first row as column names
    ''' and IMEX=1 reads mixed columns as text. The sheet is chosen by the user when there are
    ''' several, or taken from NomFeuilleExcelSelectionnee while a macro runs; its rows then fill
    ''' TabloStat like the text reader.
    ''' </summary>
    Public Sub StatLireFichierExcel(ByVal FichierStat As String)
        Dim OffsetDebutStat As Long
        Dim i, ok As Long
        Dim dee As DataColumn
        Dim dtTable As Object
        Dim arrtablenames(0) As String
        Dim IsItBarre As Boolean = False
        Dim CountColone As Integer = 0
        Dim nS As String
        Dim FLD As Double
        Dim VarStat As String
        Dim Texte As String
        Dim l As Long, vv As Long

        nModalTab = 0
        ReDim ModalitesLiens(0)

        Dim conn As System.Data.OleDb.OleDbConnection
        Dim ds As New System.Data.DataSet
        Dim da As System.Data.OleDb.OleDbDataAdapter

        conn = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" _
            & FichierStat & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
        ' Any open failure goes to ErreurOuvertureFichierFinRennodex with the provider's message.
        Try
            conn.Open()
        Catch ex As Exception
            ' ErreurOuvertureFichierFinRennodex ends the program, so the Exit Sub after it is
            ' never reached.
            ErreurOuvertureFichierFinRennodex(ex.Message, FichierStat)
            Exit Sub
        End Try

        ' Ici on récupère chaque feuille dans arrtablenames pour faire un tableau
        Dim oParams As Object() = New [Object](0) {}
        ' Column 2 of each schema row holds the table name; only names ending in "$", or "$'" when
        ' quoted, are kept as sheets, so "'Feuille 1$'" is kept and a name without the dollar is
        ' not.
        Dim xSchema As Object = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, oParams)
        Dim iTableCount As Integer = 0
        For Each acro As Object In xSchema.rows
            Texte = CType(acro.ItemArray(2), String)
            vv = Len(Texte)
            Dim ImportFin As String = Mid(Texte, CInt(vv), 1)
            If ImportFin <> "$" Then
                vv = Len(Texte)
                ImportFin = Mid(Texte, CInt(vv - 1), 2)
                If ImportFin = "$'" Then ImportFin = "$"
            End If
            If ImportFin = "$" Then
                iTableCount += 1
                ReDim Preserve arrtablenames(iTableCount)
                arrtablenames(iTableCount) = Texte
            End If
        Next
        ' Outside a macro, quotes and the trailing dollar are removed for display: "'Feuille 1$'"
        ' becomes "Feuille 1". While a macro runs the names keep them.
        If YaMacroEnCours = False Then
            For i = 1 To iTableCount
                Texte = arrtablenames(CInt(i))
                Texte = Replace(Texte, "'", "")
                vv = Len(Texte)
                Texte = Mid(Texte, 1, CInt(vv - 1))
                arrtablenames(CInt(i)) = Texte
            Next i

            ' Ici on demande à l'utilisateur quelle feuille il veut
            ' (avec un dialogue installé dans Rennodex)
            If iTableCount > 1 Then
                Dim z As String = ""
                Dim Aide As String = ""
                z = RechercheResource("R437")
                Aide = RechercheResource("R438")
                Fform1.GroupBox12.Text = z    'dialogue
                Fform1.Label8.Text = Aide     'dialogue
                Fform1.ListBox3.Items.Clear() 'dialogue
                For i = 1 To iTableCount
                    Fform1.ListBox3.Items.Add(arrtablenames(CInt(i)))
                Next i
                ' Polls with DoEvents until ControleBoutonPresser becomes non-zero, then repeats
                ' while no sheet is selected in ListBox3.
                Do   ' fait une boucle pour être sûr de sélectionner une feuille avant la correction
                    Fform1.GroupBox12.Show()
                    ControleBoutonPresser = 0
                    Do While ControleBoutonPresser = 0
                        Application.DoEvents()
                    Loop
                    NomFeuilleExcelSelectionnee = CStr(Fform1.ListBox3.SelectedItem)
                Loop Until NomFeuilleExcelSelectionnee <> ""
            Else
                ' A workbook with a single sheet is used without asking.
                NomFeuilleExcelSelectionnee = arrtablenames(1)
            End If
            Fform1.GroupBox12.Hide()
        End If

        ' Correction du nom de la feuille sélectionnée
        NomFeuilleExcelSelectionnee = RTrim(NomFeuilleExcelSelectionnee)
        NomFeuilleExcelSelectionnee = LTrim(NomFeuilleExcelSelectionnee)
        'Verifier l'existence du nom selectionne
        'Defaut si pas de verification : ferme sans prevenir
        'Accepte nom feuille sans .$ en fin
        'Accepte nom feuille avec ni '...' debut/fin
        Dim ok2 As Object = False
        For i = 1 To iTableCount
            ok = InStr(1, arrtablenames(CInt(i)), NomFeuilleExcelSelectionnee)
            If ok > 0 Then ok2 = True
        Next i
        If NomFeuilleExcelSelectionnee = "" Then ok2 = False
        If ok2 = False Then
            Dim ErreurFeuilleBidon As String = ""
            ErreurFeuilleBidon &= RechercheResource("Rdigit992") & vbCrLf & vbCrLf
            ErreurFeuilleBidon &= NomFeuilleExcelSelectionnee & vbCrLf & vbCrLf
            ErreurFeuilleBidon &= RechercheResource("Rdigit991") & vbCrLf & vbCrLf
            ErreurFeuilleBidon &= RechercheResource("R443")
            MsgBox(ErreurFeuilleBidon, MsgBoxStyle.Critical)
            End
        End If
        Form8.Label5.Text = RechercheResource("R584") & NomFeuilleExcelSelectionnee

        ' Ici on lit la feuille sélectionnée et on la met dans le jeu de données
        da = New System.Data.OleDb.OleDbDataAdapter("select * from [" & NomFeuilleExcelSelectionnee & "$]", conn)
        da.Fill(ds)
        ' Et ensuite, quasi-classique lecture d'un jeu de données
        conn.Close()

        dtTable = ds.Tables.Item(0)

        NumColFichierStat = 0
        ' Column names get the same normalisation as the text header; a point-A name in any column
        ' is counted in CountColone.
        For Each dee In dtTable.Columns
            NumColFichierStat += 1
            ReDim Preserve NomColFichierStat(NumColFichierStat)
            Texte = dee.ColumnName
            Texte = Replace(Texte, "&", "")
            Texte = Replace(Texte, "#", "_")
            Texte = Replace(Texte, "(((((", "[")
            Texte = Replace(Texte, "((((", "[")
            Texte = Replace(Texte, "(((", "[")
            Texte = Replace(Texte, "((", "[")
            Texte = Replace(Texte, "(", "[")
            Texte = Replace(Texte, ")))))", "]")
            Texte = Replace(Texte, "))))", "]")
            Texte = Replace(Texte, ")))", "]")
            Texte = Replace(Texte, "))", "]")
            Texte = Replace(Texte, ")", "]")
            Texte = Replace(Texte, "[[[[[", "[")
            Texte = Replace(Texte, "[[[[", "[")
            Texte = Replace(Texte, "[[[", "[")
            Texte = Replace(Texte, "[[", "[")
            Texte = Replace(Texte, "]]]]]", "]")
            Texte = Replace(Texte, "]]]]", "]")
            Texte = Replace(Texte, "]]]", "]")
            Texte = Replace(Texte, "]]", "]")
            Texte = Trim(Texte)
            NomColFichierStat(NumColFichierStat) = Texte
            Texte = UCase(Texte)
            If Texte = "POINTA" Or Texte = "PONTOA" Or Texte = "PUNTOA" Or _
               Texte = "PUNCTA" Or Texte = "PUNKTA" Then
                CountColone += 1
            End If
        Next

        Form8.Label7.Text = RechercheResource("R586") & NumColFichierStat.ToString

        'Savoir si la premiere variable est le nom
        NomsDansStats = False
        okVariableNom = False
        ' Same name-column rule as the text reader: the second column is a name column when it
        ' matches the R590 or R591 translation.
        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
        If okVariableNom = True Then
            OffsetDebutStat = 2
            NomsDansStats = True
            NomVariableNom = NomColFichierStat(2)
        Else
            OffsetDebutStat = 1
            NomsDansStats = False
            NomVariableNom = ""
        End If

        Select Case NomsDansStats
            Case False
                Form8.Label8.Text = RechercheResource("R588")
            Case True
                Form8.Label8.Text = RechercheResource("R587") & " ('" & NomVariableNom & "')"
        End Select

        For i = 1 To NumColFichierStat
            Texte = NomColFichierStat(CInt(i))
            Texte = Trim(Texte)
            ok = InStr(1, Texte, "_R_")
            If ok = 0 Then ok = InStr(1, Texte, "_Q_")
            If ok = 0 Then ok = InStr(1, Texte, "_N_")
            If ok > 0 Then
                Dim TexteChang As String = Mid(Texte, 1, CInt(ok - 1))
                TexteChang = Trim(TexteChang)
                TexteChang &= Mid(Texte, CInt(ok))
                NomColFichierStat(CInt(i)) = TexteChang
            End If
        Next i

        NumVarStat = NumColFichierStat - OffsetDebutStat
        ReDim TypeStat(NumVarStat)
        ReDim NomVarStat(NumVarStat)
        For i = 1 To NumVarStat
            NomVarStat(CInt(i)) = NomColFichierStat(CInt(i + OffsetDebutStat))
        Next i

        ' A point-B name is looked for only in the first variable column; together with a point-A
        ' name it marks the table as a point pair.
        Texte = UCase(NomVarStat(1))
        If Texte = "POINTB" Or Texte = "PONTOB" Or Texte = "PUNTOB" Or Texte = "PUNCTB" Or Texte = "PUNKTB" Then
            CountColone += 1
        End If

        If CountColone = 2 Then
            YaLienNouveau = True
        End If

        Dim VariableLue As String = ""
        VariableLue = RechercheResource("R439") & " « " & NomFeuilleExcelSelectionnee & " »"

        ' One slot per column, filled 1-based so the index matches the column counter.
        Dim TexteImportFin(NumColFichierStat) As String 'Ok pour marcher avec txt.
        ' Rows are pre-allocated in blocks of 1000; each row's ValeurStat array is created when
        ' the row is reached.
        ReDim TabloStat(1000)
        Dim compte1, compte2 As Long
        compte1 = 0

        Dim ddr As DataRow
        Dim dddc As DataColumn
        NumLignesFichierStat = ds.Tables(0).Rows.Count
        ' Above 500 rows a progress bar is shown and advanced by row count rather than characters.
        If NumLignesFichierStat > 500 Then
            BarreInitialiser(NumLignesFichierStat)
            IsItBarre = True
        End If
        Dim ValeurLue As Double


        For Each ddr In ds.Tables(0).Rows
            compte1 += 1
            If NumLignesFichierStat > 500 Then BarreMAJ(compte1)
            compte2 = 0
            For Each dddc In ds.Tables(0).Columns
                compte2 += 1
                Try
                    ' A cell that cannot be converted to a string, such as an empty database
                    ' value, becomes an empty string.
                    TexteImportFin(compte2) = CStr(ddr(dddc))
                Catch ex As Exception
                    TexteImportFin(compte2) = ""
                End Try
            Next dddc
            ' Resizing a row beyond the array raises an exception; the handler adds 1000 slots and
            ' retries.
            Try
                ReDim Preserve TabloStat(compte1).ValeurStat(NumVarStat)
            Catch ex As Exception
                Dim valeur As Long = UBound(TabloStat) + 1000
                ReDim Preserve TabloStat(CInt(valeur))
                ReDim Preserve TabloStat(compte1).ValeurStat(NumVarStat)
            End Try

            Dim bo As Boolean = False
            For l = 1 To NumColFichierStat

                nS = TexteImportFin(CInt(l))
                Select Case l
                    Case 1
                        ' An empty identifier cell ends the import there, as a blank line does for
                        ' text files; NumLignesFichierStat becomes the number of rows before it.
                        If nS = "" Then
                            'on simule ainsi le comportement de ReadLine avec les fichiers Texte
                            NumLignesFichierStat = compte1 - 1
                            GoTo FinLignes
                        End If
                        nS = Replace(nS, "&", "")
                        nS = Replace(nS, "#", "_")
                        nS = Replace(nS, "(", "[")
                        nS = Replace(nS, ")", "]")
                        TabloStat(compte1).Iden = nS
                    Case 2
                        okVariableNom = False
                        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
                        If okVariableNom = True Then
                            nS = Replace(nS, "&", "")
                            nS = Replace(nS, "#", "_")
                            nS = Replace(nS, "(", "[")
                            nS = Replace(nS, ")", "]")
                            TabloStat(compte1).Nom = nS
                        Else

                            ' In a point-pair table a non-empty column 2 is appended to Iden with
                            ' ":" ("Rennes" and "Paris" give "Rennes:Paris"), and bo records this
                            ' so column 3 is not appended as well.
                            If YaLienNouveau = True And nS <> "" And l = 2 Then
                                nS = Replace(nS, "&", "")
                                nS = Replace(nS, "#", "_")
                                nS = Replace(nS, "(", "[")
                                nS = Replace(nS, ")", "]")
                                TabloStat(compte1).Iden &= ":" & nS
                                bo = True
                            Else

                                VarStat = NomVarStat(CInt(l - OffsetDebutStat))

                                'Logarithme des densités
                                FLD = InStr(1, UCase(VarStat), "DENSI")
                                If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                                ' Density columns store the natural log of the normalised value;
                                ' in column 2 a cell judged missing stores StringManquant rather
                                ' than the -1.0E+99 marker.
                                If FLD > 0 Then
                                    ValeurLue = Val(StatVerifierValeurLue(nS))
                                    If ValeurLue > 0 Then
                                        ValeurLue = Math.Log(ValeurLue)
                                        nS = (ValeurLue).ToString
                                        nS = Replace(nS, ",", ".")
                                        TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(nS)
                                    ElseIf StatVerifierValeurLue(nS) = StringManquant Then
                                        TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StringManquant
                                    Else
                                        TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = CStr(-1.0E+99)
                                    End If
                                Else
                                    TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(nS)
                                End If
                            End If
                        End If
                    Case Else

                        ' Column 3 supplies point B only when column 2 did not, as recorded by bo.
                        If YaLienNouveau = True And nS <> "" And l = 3 And bo = False Then
                            nS = Replace(nS, "&", "")
                            nS = Replace(nS, "#", "_")
                            nS = Replace(nS, "(", "[")
                            nS = Replace(nS, ")", "]")
                            TabloStat(compte1).Iden &= ":" & nS
                            bo = True
                        Else
                            VarStat = NomVarStat(CInt(l - OffsetDebutStat))
                            'Logarithme des densités
                            FLD = InStr(1, UCase(VarStat), "DENSI")
                            If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                            If FLD > 0 Then
                                ValeurLue = Val(StatVerifierValeurLue(nS))
                                If ValeurLue > 0 Then
                                    ValeurLue = Math.Log(ValeurLue)
                                    nS = ValeurLue.ToString
                                    nS = Replace(nS, ",", ".")
                                    TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(nS)
                                Else
                                    TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = CStr(-1.0E+99)
                                End If
                            Else
                                TabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(nS)
                            End If
                        End If
                End Select
            Next l
            ' bo is reset so each row decides its own point-B column.
            bo = False
        Next 'Boucle Rows
FinLignes:

        ' Same left shift as the text reader, removing the slot left by the point-B column.
        If YaLienNouveau = True Then
            For l = 1 To NumLignesFichierStat
                For vv = 1 To (NumVarStat - 1)
                    TabloStat(CInt(l)).ValeurStat(CInt(vv)) = TabloStat(CInt(l)).ValeurStat(CInt(vv + 1))
                Next vv
            Next l
            For vv = 1 To (NumVarStat - 1)
                NomVarStat(CInt(vv)) = NomVarStat(CInt(vv + 1))
            Next vv
            NumVarStat -= 1
        End If
        ds.Dispose()
        ' Trims the block slots so the upper bound equals the row count.
        ReDim Preserve TabloStat(NumLignesFichierStat)
        ' With YaLien set, only the first variable is kept in use.
        If YaLien = True Then
            NumVarStat = 1
        End If
        If IsItBarre = True Then BarreFermer()
        Form8.Label6.Text = RechercheResource("R585") & NumLignesFichierStat.ToString
    End Sub
    ''' <summary>
    ''' Scans the translation table for entries whose first four characters are R590 or R591 and
    ''' whose text from the eighth character equals Texte exactly. Callers pass an upper-cased name,
    ''' so only translations stored in upper case can match. Returns False when nRessource is 0.
    ''' </summary>
    Public Function RechercheVariableNom(ByVal Texte As String) As Boolean
        Dim ok3 As Boolean = False
        If nRessource <> 0 Then
            Dim i As Long

            For i = 1 To nRessource
                If ((Mid(ResourceTraduction(CInt(i)), 1, 4) = "R590" Or Mid(ResourceTraduction(CInt(i)), 1, 4) = "R591") _
                     And Mid(ResourceTraduction(CInt(i)), 8) = Texte) Then
                    ok3 = True
                    Exit For
                End If
            Next i
        End If
        RechercheVariableNom = ok3
    End Function
    ''' <summary>
    ''' Compacts TabloStat in place, keeping only rows with Matched = 1 in their original order; the
    ''' write index never passes the read index, so no unread row is overwritten. Matched flags 1,
    ''' 0, 1 leave rows 1 and 3 as rows 1 and 2 with a count of 2.
    ''' </summary>
    Private Sub JointureVerifier3()
        'Enlève toutes les données non jointes
        Dim i As Long
        Dim nDatasource As Long = 0
        For i = 1 To NumLignesFichierStat
            If TabloStat(CInt(i)).Matched = 1 Then
                nDatasource += 1
                TabloStat(CInt(nDatasource)) = TabloStat(CInt(i))
            End If
        Next
        ReDim Preserve TabloStat(CInt(nDatasource))
        NumLignesFichierStat = nDatasource
    End Sub
    ''' <summary>
    ''' Advances the bar by one step when Maj passes the threshold of the current step; only one
    ''' step per call even if several thresholds were passed. Errors, such as stepping beyond the
    ''' last threshold, are ignored, and DoEvents keeps the window responsive on every call.
    ''' </summary>
    Public Sub BarreMAJ(ByVal Maj As Long)
        Try
            If Maj > ValeurBarreFait(CInt(CranEnCours)) Then
                CranEnCours += 1
                Fform1.ProgressBar1.Value = CInt(CranEnCours)
            End If
        Catch ex As Exception
        End Try
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Fills the bar, hides GroupBox2 and resets the bar to 0 out of 200 so the next
    ''' BarreInitialiser starts clean.
    ''' </summary>
    Public Sub BarreFermer()
        Try
            Fform1.ProgressBar1.Value = Fform1.ProgressBar1.Maximum
            Fform1.GroupBox2.Hide()
            Application.DoEvents()
            Fform1.ProgressBar1.Minimum = 0
            Fform1.ProgressBar1.Maximum = 200
            Fform1.ProgressBar1.Value = 0
            Fform1.Cursor = Cursors.Arrow
        Catch
            MsgBox("erreur")
        End Try
    End Sub
    ''' <summary>
    ''' Sets 200 step thresholds at 0.5% of MaxBarre each: step 1 stays 0, step i is MaxBarre x i x
    ''' 0.005 and step 200 is exactly MaxBarre. With MaxBarre 300000, step 2 is 3000 and step 100 is
    ''' 150000. The bar's range is set to 200 to match.
    ''' </summary>
    Public Sub BarreInitialiser(ByVal MaxBarre As Long)
        Application.DoEvents()
        For i As Long = 1 To 200
            ValeurBarreFait(CInt(i)) = 0
        Next i
        For i As Long = 2 To 199
            ValeurBarreFait(CInt(i)) = CLng(MaxBarre * (i * 0.005))
        Next i
        ValeurBarreFait(200) = MaxBarre
        CranEnCours = 0
        Fform1.ProgressBar1.Minimum = 0
        Fform1.ProgressBar1.Maximum = 200
        Fform1.ProgressBar1.Value = 0
        Fform1.GroupBox2.Show()
        Fform1.Cursor = Cursors.WaitCursor
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads a second table into the Fusion arrays, types its variables, merges it with
    ''' FusionnerTabloStat and joins again. An empty path, from a cancelled dialog or a rejected
    ''' extension, leaves everything unchanged.
    ''' </summary>
    Sub FusionnerStatistiques()
        Fform1.PictureBox3.Visible = False
        Dim FusionFichierStat As String = ""
        FusionChoixFichier(FusionFichierStat)
        If FusionFichierStat <> "" Then
            Select Case UCase(Path.GetExtension(FusionFichierStat))
                Case ".TXT"
                    Fform1.GroupBox2.Text = RechercheResource("R441")
                    FusionStatLireFichierTexte(FusionFichierStat)
                    Application.DoEvents()
                Case ".XLS"
                    FusionStatLireFichierExcel(FusionFichierStat)
                Case ".XLSX"
                    FusionStatLireFichierExcel(FusionFichierStat)
                Case ".XLSM"
                    FusionStatLireFichierExcel(FusionFichierStat)
            End Select
            FusionStatTyperVariable()
            FusionnerTabloStat()
            Jointure()
            YaFondEtStatsOuverts = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike ChoixFichiers, a cancelled dialog returns an empty path instead of ending the
    ''' program. The shortcut is named after the file without a suffix, and an error while saving it
    ''' is not caught here. The extension is checked after the shortcut is saved.
    ''' </summary>
    Private Sub FusionChoixFichier(ByRef FusionFichierStat As String)
        RepertoireMesDocumentsRennodex()
        Dim Filter As String = ""
        Dim TitreStat As String = ""
        Dim ErreurStat As String = ""
        Filter = RechercheResource("R003")
        TitreStat = RechercheResource("R004")
        ErreurStat = RechercheResource("R006") & vbCrLf & RechercheResource("R518")
        Filter &= "|*.txt;*.xls;*.xlsx;*.xlsm"

        Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog
        openFileDialog1.InitialDirectory = CheminMesDocumentsRennodex
        openFileDialog1.DereferenceLinks = True
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = Filter
        openFileDialog1.Title = TitreStat
        If openFileDialog1.ShowDialog = DialogResult.OK Then
            FusionFichierStat = openFileDialog1.FileName
        Else
            MsgBox(ErreurStat, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim NomFileStat As String = Path.GetFileName(FusionFichierStat)
        NomFileStat = Path.GetFileNameWithoutExtension(NomFileStat)
        RaccourcisFichier = CType(WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & NomFileStat & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
        With RaccourcisFichier
            .TargetPath = FusionFichierStat
            .WindowStyle = 1
            .Description = "Données statistiques"
            .Save()
        End With
        If UCase(Path.GetExtension(FusionFichierStat)) <> ".TXT" And UCase(Path.GetExtension(FusionFichierStat)) <> ".XLSX" And UCase(Path.GetExtension(FusionFichierStat)) <> ".XLSM" And UCase(Path.GetExtension(FusionFichierStat)) <> ".XLS" Then
            MsgBox(RechercheResource("R480") & " : .txt ou .xls ou .xlsx ou .xlsm" & vbCrLf & vbCrLf & RechercheResource("R481"), MsgBoxStyle.Exclamation)
            FusionFichierStat = ""
        End If
    End Sub

    ''' <summary>
    ''' Reads one sheet of a second workbook into FusionTabloStat, FusionNomVarStat and
    ''' FusionNumVarStat. The sheet dialog runs whenever there are several sheets, with no macro
    ''' path. There is no point-pair handling and no check that the chosen sheet exists.
    ''' </summary>
    Private Sub FusionStatLireFichierExcel(ByVal FusionFichierStat As String)
        Dim NomFeuille As String
        Dim OffsetDebutStat As Integer
        Dim i As Long
        Dim dee As DataColumn
        Dim dtTable As Object
        Dim arrtablenames(0) As String
        Dim FLD As Double
        Dim IsItBarre As Boolean = False
        Dim l As Long

        Dim LigneStat As String, VarStat As String

        Dim conn As System.Data.OleDb.OleDbConnection
        Dim ds As New System.Data.DataSet
        Dim da As System.Data.OleDb.OleDbDataAdapter
        conn = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" _
            & FusionFichierStat & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
        Try
            conn.Open()
        Catch ex As Exception
            ErreurOuvertureFichierFinRennodex(ex.Message, FusionFichierStat)
            Exit Sub
        End Try


        ' Ici on récupère chaque feuille dans arrtablenames pour faire un tableau
        Dim oParams As Object() = New [Object](0) {}
        Dim xSchema As Object = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, oParams)
        Dim iTableCount As Integer = 0
        For Each acro As Object In xSchema.rows
            Dim Texte As String = CType(acro.ItemArray(2), String)
            Dim Gouty As Integer = Len(Texte)
            Dim ImportFin As String = Mid(Texte, Gouty, 1)
            If ImportFin <> "$" Then
                Gouty = Len(Texte)
                ImportFin = Mid(Texte, CInt(Gouty - 1), 2)
                If ImportFin = "$'" Then ImportFin = "$"
            End If
            If ImportFin = "$" Then
                iTableCount += 1
                ReDim Preserve arrtablenames(iTableCount)
                arrtablenames(iTableCount) = Texte
            End If
        Next
        For i = 1 To iTableCount
            Dim Texte As String = arrtablenames(CInt(i))
            Texte = Replace(Texte, "'", "")
            Dim Gouty As Integer = Len(Texte)
            Texte = Mid(Texte, 1, CInt(Gouty - 1))
            arrtablenames(CInt(i)) = Texte
        Next i


        ' Ici on demande à l'utilisateur quelle feuille il veut
        ' (avec un dialogue installé dans Rennodex)
        If iTableCount > 1 Then
            Dim z As String = ""
            Dim Aide As String = ""
            z = RechercheResource("R437")
            Aide = RechercheResource("R438")
            Fform1.GroupBox12.Text = z    'dialogue
            Fform1.Label8.Text = Aide     'dialogue
            Fform1.ListBox3.Items.Clear() 'dialogue
            For i = 1 To iTableCount
                Fform1.ListBox3.Items.Add(arrtablenames(CInt(i)))
            Next i
            Do   ' fait une boucle pour être sûr de sélectionner une feuille avant la correction
                Fform1.GroupBox12.Show()
                ControleBoutonPresser = 0
                Do While ControleBoutonPresser = 0
                    Application.DoEvents()
                Loop
                NomFeuille = CStr(Fform1.ListBox3.SelectedItem)
            Loop Until NomFeuille <> ""
        Else
            NomFeuille = arrtablenames(1)
        End If
        Fform1.GroupBox12.Hide()

        ' Ici on lit la feuille sélectionnée et on la met dans le jeux de données
        da = New System.Data.OleDb.OleDbDataAdapter("select * from [" & NomFeuille & "$]", conn)
        da.Fill(ds)
        ' Et ensuite, quasi-classique lecture d'un jeu de données
        conn.Close()

        dtTable = ds.Tables.Item(0)

        FusionNumColFichierStat = 0
        For Each dee In dtTable.Columns
            FusionNumColFichierStat += 1
            ReDim Preserve FusionNomColFichierStat(FusionNumColFichierStat)
            Dim Texte As String = dee.ColumnName
            Texte = Replace(Texte, "&", "")
            Texte = Replace(Texte, "#", "_")
            ' Only single parentheses are converted, so "((x))" becomes "[[x]]".
            Texte = Replace(Texte, "(", "[")
            Texte = Replace(Texte, ")", "]")
            Texte = Trim(Texte)
            FusionNomColFichierStat(FusionNumColFichierStat) = Texte
        Next


        'Savoir si la premiere variable est le nom
        okVariableNom = False
        okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
        If okVariableNom = True Then
            OffsetDebutStat = 2
        Else
            OffsetDebutStat = 1
        End If


        FusionNumVarStat = FusionNumColFichierStat - OffsetDebutStat
        ReDim FusionTypeStat(FusionNumVarStat)
        ReDim FusionNomVarStat(FusionNumVarStat)
        For i = 1 To FusionNumVarStat
            FusionNomVarStat(CInt(i)) = FusionNomColFichierStat(CInt(i + OffsetDebutStat))
        Next i
        Dim VariableLue As String = ""
        VariableLue = RechercheResource("R439") & " « " & NomFeuilleExcelSelectionnee & " »"

        Dim TexteImportFin(FusionNumColFichierStat) As String
        ReDim FusionTabloStat(1000)
        Dim compte1, compte2 As Long
        compte1 = 0

        Dim ddr As DataRow
        Dim dddc As DataColumn
        FusionNumLignesFichierStat = ds.Tables(0).Rows.Count
        If FusionNumLignesFichierStat > 500 Then
            BarreInitialiser(FusionNumLignesFichierStat)
            IsItBarre = True
        End If

        For Each ddr In ds.Tables(0).Rows
            compte1 += 1
            If FusionNumLignesFichierStat > 500 Then BarreMAJ(compte1)
            compte2 = 0

            For Each dddc In ds.Tables(0).Columns
                compte2 += 1
                Try
                    TexteImportFin(compte2) = CStr(ddr(dddc))
                Catch ex As Exception
                    TexteImportFin(compte2) = ""
                End Try
            Next dddc

            Try
                ReDim Preserve FusionTabloStat(compte1).ValeurStat(FusionNumVarStat)
            Catch ex As Exception
                Dim valeur As Long = UBound(FusionTabloStat) + 1000
                ReDim Preserve FusionTabloStat(CInt(valeur))
                ReDim Preserve FusionTabloStat(compte1).ValeurStat(FusionNumVarStat)
            End Try

            For l = 1 To FusionNumColFichierStat
                LigneStat = TexteImportFin(CInt(l))

                Select Case l
                    Case 1
                        If LigneStat = "" Then
                            'on simule ainsi le comportement de ReadLine avec les fichiers Texte
                            FusionNumLignesFichierStat = compte1 - 1
                            GoTo FinLignes
                        End If
                        LigneStat = Replace(LigneStat, "&", "")
                        LigneStat = Replace(LigneStat, "#", "_")
                        LigneStat = Replace(LigneStat, "(", "[")
                        LigneStat = Replace(LigneStat, ")", "]")
                        FusionTabloStat(compte1).Iden = LigneStat

                    Case 2
                        okVariableNom = False
                        okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
                        If okVariableNom = True Then
                            LigneStat = Replace(LigneStat, "&", "")
                            LigneStat = Replace(LigneStat, "#", "_")
                            LigneStat = Replace(LigneStat, "(", "[")
                            LigneStat = Replace(LigneStat, ")", "]")
                            FusionTabloStat(compte1).Nom = LigneStat
                        Else
                            ' Val is applied to the normalised value up front; in a density column
                            ' a value that Val reads as zero or less stores the -1.0E+99 marker.
                            Dim ValeurLue As Double = Val(StatVerifierValeurLue(LigneStat))
                            VarStat = FusionNomVarStat(CInt(l - OffsetDebutStat))
                            'Logarithme des densités
                            FLD = InStr(1, UCase(VarStat), "DENSI")
                            If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                            If FLD > 0 Then
                                If ValeurLue > 0 Then
                                    ValeurLue = Math.Log(ValeurLue)
                                    LigneStat = ValeurLue.ToString
                                    LigneStat = Replace(LigneStat, ",", ".")
                                    FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(LigneStat)
                                Else
                                    FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = CStr(-1.0E+99)
                                End If
                            Else
                                FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(LigneStat)
                            End If
                        End If
                    Case Else
                        Dim ValeurLue As Double = Val(StatVerifierValeurLue(LigneStat))
                        VarStat = FusionNomVarStat(CInt(l - OffsetDebutStat))
                        'Logarithme des densités
                        FLD = InStr(1, UCase(VarStat), "DENSI")
                        If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                        If FLD > 0 Then
                            If ValeurLue > 0 Then
                                ValeurLue = Math.Log(ValeurLue)
                                LigneStat = ValeurLue.ToString
                                LigneStat = Replace(LigneStat, ",", ".")
                                FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(LigneStat)
                            Else
                                FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = CStr(-1.0E+99)
                            End If
                        Else
                            FusionTabloStat(compte1).ValeurStat(CInt(l - OffsetDebutStat)) = StatVerifierValeurLue(LigneStat)
                        End If

                End Select

            Next l

        Next
' Reached from the empty-identifier jump or after the last row; the array is trimmed to the row
' count.
FinLignes:
        ds.Dispose()
        ReDim Preserve FusionTabloStat(FusionNumLignesFichierStat)
        If IsItBarre = True Then BarreFermer()
    End Sub

    ''' <summary>
    ''' Applies the same suffix and value rules as StatTyperVariable to the Fusion arrays, and also
    ''' resets the shared TypesVariablesDansNomsVariables. NouvelleVariable is then extended past
    ''' the current upper bound of NomVarStatSansType and the new slots are set True: with a bound
    ''' of 4 and 3 new variables, slots 5 to 7 become True.
    ''' </summary>
    Public Sub FusionStatTyperVariable()
        TypesVariablesDansNomsVariables = True
        For i As Long = 1 To FusionNumVarStat
            Dim Texte As String = FusionNomVarStat(CInt(i))
            Dim TexteNomMajuscule As String = UCase(Texte)
            Dim test_Q As Long = InStr(1, TexteNomMajuscule, "_Q_")
            Dim test_R As Long = InStr(1, TexteNomMajuscule, "_R_")
            Dim test_N As Long = InStr(1, TexteNomMajuscule, "_N_")
            If test_Q = Len(Texte) - 2 And test_Q > 0 Then
                FusionTypeStat(CInt(i)) = "TypeQuantité"
            ElseIf test_R = Len(Texte) - 2 And test_R > 0 Then
                FusionTypeStat(CInt(i)) = "TypeRapport"
            ElseIf test_N = Len(Texte) - 2 And test_N > 0 Then
                FusionTypeStat(CInt(i)) = "TypeNominal"
            Else
                TypesVariablesDansNomsVariables = False
                For k As Long = 1 To FusionNumLignesFichierStat
                    Texte = FusionTabloStat(CInt(k)).ValeurStat(CInt(i))
                    For kk As Long = 1 To Len(Texte)
                        Dim car As String = Mid(Texte, CInt(kk), 1)
                        Select Case car
                            Case "0"
                            Case "1"
                            Case "2"
                            Case "3"
                            Case "4"
                            Case "5"
                            Case "6"
                            Case "7"
                            Case "8"
                            Case "9"
                            Case "E"
                            Case "+"
                            Case "-"
                            Case "."
                            Case ","
                            Case Else
                                'Nominal
                                FusionTypeStat(CInt(i)) = "TypeNominal"
                                Texte = FusionNomVarStat(CInt(i))
                                Texte += "_N_"
                                FusionNomVarStat(CInt(i)) = Texte
                                GoTo VariableSuivante
                        End Select
                    Next kk
                    'Verifie si un seul point / une seule virgule ...
                    If Val(Texte) <> Int(Val(Texte)) Then
                        'Rapport
                        FusionTypeStat(CInt(i)) = "TypeRapport"
                        Texte = FusionNomVarStat(CInt(i))
                        Texte += "_R_"
                        FusionNomVarStat(CInt(i)) = Texte
                        GoTo VariableSuivante
                    End If
                Next k
                'Quantite
                FusionTypeStat(CInt(i)) = "TypeQuantité"
                Texte = FusionNomVarStat(CInt(i))
                Texte += "_Q_"
                FusionNomVarStat(CInt(i)) = Texte

            End If
VariableSuivante:
        Next

        ReDim FusionNomVarStatSansType(FusionNumVarStat)
        Dim Nouvelle As Object
        Dim test11 As Double = UBound(NomVarStatSansType)
        ReDim Nouvelle(FusionNumVarStat)
        ReDim Preserve NouvelleVariable(CInt(FusionNumVarStat + test11))
        For i As Long = 1 To FusionNumVarStat
            Dim Texte As String = FusionNomVarStat(CInt(i))
            FusionNomVarStatSansType(CInt(i)) = Mid(Texte, 1, Len(Texte) - 3)
            Nouvelle(i) = False
            NouvelleVariable(CInt(test11 + i)) = True
        Next i
    End Sub

    ''' <summary>
    ''' Same two-pass text read as StatLireFichierTexte, filling FusionTabloStat; there is no
    ''' point-pair handling and no update of the loading labels.
    ''' </summary>
    Private Sub FusionStatLireFichierTexte(ByVal FusionFichierStat As String)
        Dim ChaineFichier As String
        Dim long_ligneStat As Long
        Dim OffsetDebutStat As Integer
        Dim i As Long
        Dim long_ChaineFichier As Long
        Dim IsItBarre As Boolean = False
        Dim FileStreamStat As Stream = File.OpenRead(FusionFichierStat)
        Dim myStreamReaderS As StreamReader = New StreamReader(FileStreamStat, Encoding.Default)
        ChaineFichier = myStreamReaderS.ReadToEnd()
        myStreamReaderS.Dispose()
        long_ChaineFichier = Len(ChaineFichier)
        If long_ChaineFichier > 200000 Then
            BarreInitialiser(long_ChaineFichier)
            IsItBarre = True
        End If
        FileStreamStat.Close()

        'NOUVELLE LECTURE
        FileStreamStat = File.OpenRead(FusionFichierStat)
        myStreamReaderS = New StreamReader(FileStreamStat, Encoding.Default)

        Dim LigneStat As String
        LigneStat = myStreamReaderS.ReadLine()
        long_ligneStat = Len(LigneStat)

        FusionStatLireNomVariablesFichierTexte(LigneStat)

        'Savoir si la premiere variable est le nom
        okVariableNom = False
        okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
        If okVariableNom = True Then
            OffsetDebutStat = 2
        Else
            OffsetDebutStat = 1
        End If

        FusionNumVarStat = FusionNumColFichierStat - OffsetDebutStat
        ReDim Preserve FusionTypeStat(FusionNumVarStat)
        ReDim FusionNomVarStat(FusionNumVarStat)
        For i = 1 To FusionNumVarStat
            FusionNomVarStat(CInt(i)) = FusionNomColFichierStat(CInt(i + OffsetDebutStat))
        Next i

        ReDim FusionTabloStat(0)
        ReDim FusionTabloStat(0).ValeurStat(0)
        FusionNumLignesFichierStat = 0


        Do
            LigneStat = myStreamReaderS.ReadLine()
            long_ligneStat += Len(LigneStat)
            If long_ChaineFichier > 200000 Then BarreMAJ(long_ligneStat)
            If LigneStat = vbNullString Then Exit Do
            FusionNumLignesFichierStat += 1
            FusionStatLireLigne(LigneStat, FusionNumLignesFichierStat, OffsetDebutStat)
        Loop Until LigneStat = vbNullString
        myStreamReaderS.Dispose()
        ReDim Preserve FusionTabloStat(CInt(FusionNumLignesFichierStat))
        If IsItBarre = True Then BarreFermer()
    End Sub
    ''' <summary>
    ''' Splits the header on tabs; names lose "&amp;", "#" becomes "_" and single parentheses become
    ''' brackets, without trimming.
    ''' </summary>
    Private Sub FusionStatLireNomVariablesFichierTexte(ByVal txt As String)
        Dim kPos As Long                 'Nombre de tabulations
        Dim NumChamp As Integer
        Dim PosTabul(0) As Integer      'Positions des tabulations
        Dim Champ(0) As String
        Dim jPos As Integer
        Dim Texte As String
        StatRechercheTabulations(txt, kPos, PosTabul)
        StatRechercheChamps(txt, kPos, PosTabul, Champ, NumChamp)
        FusionNumColFichierStat = NumChamp
        ReDim FusionNomColFichierStat(NumChamp)
        For jPos = 1 To FusionNumColFichierStat
            Texte = Champ(jPos)
            Texte = Replace(Texte, "&", "")
            Texte = Replace(Texte, "#", "_")
            Texte = Replace(Texte, "(", "[")
            Texte = Replace(Texte, ")", "]")
            FusionNomColFichierStat(jPos) = Texte
        Next
    End Sub
    ''' <summary>
    ''' Fills one FusionTabloStat row like StatLireLigne: column 1 is Iden, column 2 is Nom when it
    ''' is a name column, and other columns are normalised values, with the natural log for density
    ''' columns.
    ''' </summary>
    Private Sub FusionStatLireLigne(ByVal txt As String, ByVal FusionNumLignesFichierStat As Long, ByVal OffsetDebutStat As Integer)
        Dim kPos As Long                 'Nombre de tabulations
        Dim NumChamp As Integer
        Dim PosTabul(0) As Integer       'Positions des tabulations
        Dim Champ(0) As String
        StatRechercheTabulations(txt, kPos, PosTabul)
        StatRechercheChamps(txt, kPos, PosTabul, Champ, NumChamp)

        Dim Texte As String, VarStat As String
        Dim j As Long
        Dim flt As Double
        Dim FLD As Double

        ' An index beyond FusionTabloStat raises an exception; the handler grows the array and
        ' writes the row again.
        Try
            FusionTabloStat(CInt(FusionNumLignesFichierStat)).Matched = 0
        Catch erreur As Exception
            FusionStatAllouerMemoire()
            FusionTabloStat(CInt(FusionNumLignesFichierStat)).Matched = 0
        End Try

        For j = 1 To NumChamp
            Texte = Champ(CInt(j))
            Texte = LTrim(Texte)
            Texte = RTrim(Texte)
            Select Case j
                Case 1
                    'Identité de la géométrie
                    Texte = Replace(Texte, "&", "")
                    Texte = Replace(Texte, "#", "_")
                    Texte = Replace(Texte, "(", "[")
                    Texte = Replace(Texte, ")", "]")
                    FusionTabloStat(CInt(FusionNumLignesFichierStat)).Iden = Texte

                Case 2
                    'Nom de la géométrie
                    okVariableNom = False
                    okVariableNom = RechercheVariableNom(UCase(FusionNomColFichierStat(2)))
                    If okVariableNom = True Then
                        Texte = Replace(Texte, "&", "")
                        Texte = Replace(Texte, "(", "")
                        Texte = Replace(Texte, ")", "")
                        FusionTabloStat(CInt(FusionNumLignesFichierStat)).Nom = Texte
                    Else
                        Texte = StatVerifierValeurLue(Texte)
                        If Texte <> StringManquant Then
                            VarStat = FusionNomVarStat(CInt(j - OffsetDebutStat))
                            'Logarithme des densités
                            FLD = InStr(1, UCase(VarStat), "DENSI")
                            If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                            If FLD > 0 Then
                                flt = Val(Texte)
                                If flt > 0 Then
                                    flt = Math.Log(flt)
                                    Texte = flt.ToString
                                    Texte = Replace(Texte, ",", ".")
                                    FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                                Else
                                    FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = CStr(-1.0E+99)
                                End If
                            Else
                                FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                            End If
                        Else
                            FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = Texte
                        End If
                    End If

                Case Else
                    Texte = StatVerifierValeurLue(Texte)
                    If Texte <> StringManquant Then
                        VarStat = FusionNomVarStat(CInt(j - OffsetDebutStat))
                        'Logarithme des densités
                        FLD = InStr(1, UCase(VarStat), "DENSI")
                        If FLD = 0 Then FLD = InStr(1, UCase(VarStat), "DICHT")
                        If FLD > 0 Then
                            flt = Val(Texte)
                            If flt > 0 Then
                                flt = Math.Log(flt)
                                Texte = flt.ToString
                                Texte = Replace(Texte, ",", ".")
                                FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                            Else
                                FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = CStr(-1.0E+99)
                            End If
                        Else
                            FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = StatVerifierValeurLue(Texte)
                        End If
                    Else
                        FusionTabloStat(CInt(FusionNumLignesFichierStat)).ValeurStat(CInt(j - OffsetDebutStat)) = Texte
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Adds 10000 slots to FusionTabloStat and sizes each slot's ValeurStat, from the current row
    ''' up, to FusionNumVarStat.
    ''' </summary>
    Private Sub FusionStatAllouerMemoire()
        Dim valeur As Long = UBound(FusionTabloStat) + 10000
        ReDim Preserve FusionTabloStat(CInt(valeur))
        For i As Long = FusionNumLignesFichierStat To valeur
            ReDim Preserve FusionTabloStat(CInt(i)).ValeurStat(CInt(FusionNumVarStat))
        Next i
    End Sub
    ''' <summary>
    ''' Deletes every ".lnk", ".xls" and ".xlsx" file in the shortcut folder; extensions must be
    ''' lower case to match. The first error stops the loop silently, leaving later files in place.
    ''' </summary>
    Public Sub SupprimerTousAlias()
        Dim NomComplet As String
        Dim ext As String
        Dim Fichiers As String() = Directory.GetFiles(CheminMesDocumentsRennodex)
        Try
            For Each NomComplet In Fichiers
                ext = Path.GetExtension(NomComplet)
                If ext <> ".lnk" Then
                    If ext = ".xls" Or ext = ".xlsx" Then
                        File.Delete(NomComplet)
                    End If
                Else
                    File.Delete(NomComplet)
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows a file-open failure and ends the program, so it never returns. The text before the
    ''' first « becomes a heading with " :" appended, and the text three characters after "»."
    ''' becomes the detail: "Erreur «f.xls». Détail" gives "Erreur  :" and "Détail". The file type
    ''' wording is chosen from the lower-case extension, and any other extension adds none.
    ''' </summary>
    Public Sub ErreurOuvertureFichierFinRennodex(ByVal Texte As String, ByVal NomFichier As String)
        Dim Debut As String = Nothing
        Dim Fin As String = Nothing
        Dim a As Long = InStr(1, Texte, "«")
        If a > 1 Then Debut = Mid(Texte, 1, CInt(a - 1)) & " :"
        Dim a1 As Long = InStr(1, Texte, "».")
        If a1 > 1 Then Fin = Mid(Texte, CInt(a1 + 3))
        Dim Extension As String = Path.GetExtension(NomFichier)
        Dim Typo As String
        Select Case Extension
            Case ".xls", ".xlsx"
                Typo = RechercheResource("R892")
            Case ".ai"
                Typo = RechercheResource("R893")
            Case ".txt"
                Typo = RechercheResource("R894")
            Case Else
                Typo = ""
        End Select
        Dim msg1 As String = RechercheResource("R895")
        Dim msg2 As String = RechercheResource("R896")
        Dim msg3 As String = RechercheResource("Rdigit158")
        Dim msg4 As String = RechercheResource("R897")
        Dim msgErreur As String = Debut & vbCrLf & NomFichier & vbCrLf & vbCrLf & Fin & vbCrLf & vbCrLf & msg1 & Typo & msg4 & " " & msg2 & vbCrLf & vbCrLf & msg3
        MsgBox(msgErreur, MsgBoxStyle.Critical)
        End
    End Sub
End Module
