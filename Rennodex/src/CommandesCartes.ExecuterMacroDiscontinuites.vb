' Replays a macro text file on the main map form by setting its controls, clicking its buttons and
' calling helper routines that draw and save maps. A first read stops once the map and data files
' are open. An outer loop then rereads the whole file once per pass, with compteur numbering the
' pass. Variable commands written as ALL, min#max or an & series hand the map counters and
' YaBouclerMacro to helper routines; the loop repeats while YaBouclerMacro is true and stops when
' compteur passes the relevant counter. Inconsistent macros and any exception show a message and
' end the application, while unknown commands only warn.
Imports System.IO

Partial Module CommandesCartes

    ''' <summary>
    ''' Module-level flags such as YaTraceMacro, YaPauseMacro, YaQuadrant and NumCarteQuadrant are
    ''' read and changed here and are cleared again at the end of the run.
    ''' </summary>
    Public Sub ExecuterMacro()

        ' The window is maximized only for a single display; in multiple-display mode its size is
        ' left unchanged.
        If Not YaAffichageMultiple Then LireDonnees.Fform1.WindowState = FormWindowState.Maximized

        ' Clears the colour and symbol variable selections and the macro map file name, so values
        ' from an earlier run do not leak into this one.
        NumVarSelectCouleur = 0
        NumVarSelectCercle = 0
        FichierCarteMacro = ""
        LireDonnees.Fform1.PictureBox3.Hide()

        Dim Carte As String
        Dim Cercle As String
        Dim fond As String
        Dim nomStatis As String
        Dim TempsPause As Long
        Dim ligne As String
        Dim x As Long
        Dim nb As Long
        Dim j As Long
        Dim nv_valeur As String
        Dim statis As String
        Dim choix As String
        Dim TypeMacro As String
        Dim NumCarteMacro As Long
        Dim VarMacro As String
        Dim NumCarteMacroCercle As Long
        Dim VarMacroCercle As String
        Dim compteur As Long
        Dim YaBouclerMacro As Boolean

        ' The next four flags start False on each call and are not reset between passes. They are
        ' only set by the & series branches and the list lookups below.
        Dim YaVarCouleurMulti As Boolean = False
        Dim YaVarCercleMulti As Boolean = False
        Dim YaMacroMulti As Boolean = False
        Dim YaCercleMulti As Boolean = False

        ' Reset the frame state; each CADRE command sets YaQuadrant and increments
        ' NumCarteQuadrant, and the quadrant files at the end depend on both.
        YaQuadrant = False
        NumCarteQuadrant = 0

        Carte = ""
        NumCarteMacro = 0
        VarMacro = ""
        Cercle = ""
        NumCarteMacroCercle = 0
        VarMacroCercle = ""
        nv_valeur = ""
        statis = ""
        choix = ""
        TypeMacro = ""
        fond = ""
        nomStatis = ""
        ' Default pause length, used whenever PAUSE is active and until a PAUSE command gives a
        ' value of its own.
        TempsPause = 1

        NomFichierMacro = FichierMacro
        Try
            ' The reader is reassigned for each pass and closed at sortiemacro, so only one reader
            ' is open at a time.
            FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
            'lecture à vide de l'en-tête de la macro
            ligne = LireLigneMacro(FileStreamMacro)
            ' The raw header line is kept in TexteEnteMacro, and the map and data file lines are
            ' appended to it later. Only the cleaned, upper-cased copy is used for the check
            ' below.
            TexteEnteMacro = ligne & vbCrLf
            ligne = NettoyerCMD(ligne)
            ligne = Trim(UCase(ligne))
            ' Only these four header keywords are accepted. Any other first line jumps to
            ' sortiemacro with YaBouclerMacro still False, so the macro ends quietly without a
            ' message.
            If ligne <> "MACRORENNODEX" AndAlso ligne <> "RENNODEX" AndAlso ligne <> "MACRO" AndAlso ligne <> "RENNODEXMACRO" Then
                GoTo sortiemacro
            End If

            'lecture du fichier jusqu'à l'ouverture du fond et des statistiques
            If YaAffichageMultiple Then GoTo lectureCommande
            ' Called only for a single display, before any command is applied.
            MacroReset()

            ' This first read handles only the map file and data file commands. Every other
            ' command is ignored here and runs later, in the pass loop.
            Do While Not FileStreamMacro.EndOfStream
                statis = LireLigneMacro(FileStreamMacro)
                ' Comment lines are skipped before the trace and pause handling, so they are never
                ' shown and never cause a delay.
                If CommentaireMacro(statis) Then
                    Continue Do
                End If
                ' With trace and pause both on, each line is shown and then paused on. With pause
                ' alone, the line is only paused on. With trace alone, nothing happens here.
                If YaTraceMacro And YaPauseMacro Then
                    AfficherTraceMacro(statis)
                    MacroPause(TempsPause)
                End If
                If Not YaTraceMacro And YaPauseMacro Then
                    MacroPause(TempsPause)
                End If
lectureCommande:
                ExtraireCommandeParam(statis, choix, nv_valeur)
                Select Case choix
                    ' Each command has one alias per interface language. The line goes into the
                    ' header text even when the files are already open, and only the opening
                    ' itself is skipped.
                    Case "FOND", "MAPFILE", "ARCHIVOMAPA", "ARQUIVOMAPA", "KARTENDATEI", "MAPPAFILE", "FISIERHARTA"
                        TexteEnteMacro &= statis & vbCrLf
                        If YaFondEtStatsOuverts Then Exit Select
                        fond = nv_valeur
                        ' Called with the current pair of names, so nomStatis is still empty when
                        ' the map file comes before the data file. The same holds for fond in the
                        ' reverse order.
                        OuvrirFichiersPourCarte(fond, nomStatis)
                        Form8.Label2.Text = nv_valeur
                    Case "STATIS", "DATAFILE", "ARCHIVODATOS", "ARQUIVODADOS", "DATENDATEI", "STATISTICIFILE", "FISIERDATE"
                        TexteEnteMacro &= statis & vbCrLf
                        If YaFondEtStatsOuverts Then Exit Select

                        nomStatis = nv_valeur

                        OuvrirFichiersPourCarte(fond, nomStatis)

                        ' The data-file value may hold a sheet after "#", and only the file part
                        ' is shown. For example, "pop.xls#Feuil1" gives x = 8 and Mid(…,1,7) =
                        ' "pop.xls".
                        x = InStr(1, nv_valeur, "#")

                        If x > 0 Then
                            statis = Mid(nv_valeur, 1, CInt(x - 1))
                        Else
                            statis = nv_valeur
                        End If
                        Form8.Label4.Text = statis
                End Select
                ' Stops the first read as soon as both files count as open, leaving the rest of
                ' the file for the pass loop.
                If YaFondEtStatsOuverts Then Exit Do
            Loop
            'Fin du fichier. Incohérence, ni fond ni stats
            FileStreamMacro.Close()
            ' If the file ended before the map and data files were open, a critical message is
            ' shown and End terminates the whole application, not just the macro.
            If Not YaFondEtStatsOuverts Then
                statis = RechercheResource("R563")

                statis &= vbCrLf & vbCrLf & RechercheResource("R443")
                MsgBox(statis, MsgBoxStyle.Critical)
                End
            End If

            'On efface tous les boutons et on attend qu'ils soient activés si nécessaire
            Dim ctrl As Object = LireDonnees.Fform1.Panel4.Controls
            ' Uses late binding on the Checked property, so every control in Panel4 must expose
            ' it. CheckState.Unchecked has the value 0 and converts to False.
            For Each ctk As Object In ctrl
                ctk.checked = CheckState.Unchecked
            Next

            NumCarteMacro = 0
            NumCarteMacroCercle = 0
            compteur = 0
            YaBouclerMacro = False
            ' Each pass rereads the whole macro from the top. The Loop While at the bottom repeats
            ' the pass only while YaBouclerMacro is True.
            Do
                compteur += 1
                ' On the first pass TypeMacro is still empty, so no case applies. On later passes
                ' it holds the last map type set in the previous pass, and that type decides which
                ' counter limits the run.
                Select Case TypeMacro
                    Case "CHORO"
                        ' Choropleth only: with NumCarteMacro = 3, passes 1 to 3 run, and at
                        ' compteur = 4 the macro ends through sortiemacro with looping turned off.
                        If compteur > NumCarteMacro Then
                            YaBouclerMacro = False
                            GoTo sortiemacro
                        End If

                    ' The list includes all language aliases, but TypeMacro only ever receives the
                    ' normalized names CERCLES, NUAGES, LIGNES and DENSITEPOINTSGRILLE. The limit
                    ' here is the symbol counter NumCarteMacroCercle.
                    Case "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI", "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE", "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII", "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"
                        If compteur > NumCarteMacroCercle Then
                            YaBouclerMacro = False
                            GoTo sortiemacro
                        End If

                    ' Combined colour-and-symbol types can only loop when both variables were
                    ' given as & series, which sets YaCercleMulti and YaMacroMulti, and when both
                    ' series have the same length. Otherwise a fatal message is shown and the
                    ' application ends.
                    Case "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI", "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE", "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI", "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE", "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE", "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"
                        ' YaMacroMulti and YaCercleMulti are set only by the & series branches. A
                        ' combined type whose variables use ALL or min#max therefore goes to the
                        ' R566 message.
                        If YaCercleMulti And YaMacroMulti Then
                            If NumCarteMacroCercle = NumCarteMacro Then
                                If compteur > NumCarteMacroCercle Then
                                    YaBouclerMacro = False
                                    GoTo sortiemacro
                                End If
                            Else
                                statis = RechercheResource("R565")
                                statis &= vbCrLf & vbCrLf & RechercheResource("R443")
                                MsgBox(statis, MsgBoxStyle.Critical)
                                End
                            End If
                        Else
                            statis = RechercheResource("R566")
                            statis &= vbCrLf & vbCrLf & RechercheResource("R443")
                            MsgBox(statis, MsgBoxStyle.Critical)
                            End
                        End If
                End Select

                ' Reopens the macro for this pass. The header is read and thrown away, because the
                ' header keywords are also ignored as commands.
                FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                ligne = LireLigneMacro(FileStreamMacro) 'lecture à vide de l'en-tête de la macro
                Do While Not FileStreamMacro.EndOfStream
                    statis = LireLigneMacro(FileStreamMacro)
                    If CommentaireMacro(statis) Then
                        Continue Do
                    End If

                    ' YaPauseMacro and YaTraceMacro keep their values from earlier passes. From
                    ' the second pass on, the pause therefore applies from the first command line.
                    If YaTraceMacro And YaPauseMacro Then
                        AfficherTraceMacro(statis)
                        MacroPause(TempsPause)
                    End If
                    If Not YaTraceMacro And YaPauseMacro Then
                        MacroPause(TempsPause)
                    End If

                    ExtraireCommandeParam(statis, choix, nv_valeur)
                    Select Case choix
                        ' Header keywords that appear again are accepted without action, so they
                        ' do not trigger the unknown-command warning.
                        Case "MACRORENNODEX", "RENNODEX", "MACRO", "RENNODEXMACRO"

                        Case "DIMGRILLE", "GRIDSIZE", "TAMCUADRI", "TAMGRADE", "GITTERSGROSSE", "DIMGRIGLIA", "DIMGRILA"
                            ' CDec throws on a non-numeric value, and the NumericUpDown rejects
                            ' values outside its Minimum and Maximum. Either case ends in the
                            ' Catch block.
                            LireDonnees.Fform1.NumericUpDown23.Value = CDec(nv_valeur)

                        Case "LISTE", "LIST", "LISTA"
                            ' Only the exact value "1" turns tracing on; any other value,
                            ' including an empty one, turns it off.
                            If UCase(nv_valeur) = "1" Then
                                YaTraceMacro = True
                            Else
                                YaTraceMacro = False
                            End If

                        Case "PAUSE", "PAUSA", "PAUZA"
                            YaPauseMacro = True
                            ' An empty PAUSE value means 1. A non-numeric value makes CType throw,
                            ' which ends in the Catch block.
                            If nv_valeur = "" Then nv_valeur = "1"
                            TempsPause = CType(nv_valeur, Int64)

                        ' The map file and data file were already handled in the first read, so
                        ' these lines do nothing during the passes.
                        Case "FOND", "MAPFILE", "ARCHIVOMAPA", "ARQUIVOMAPA", "KARTENDATEI", "MAPPAFILE", "FISIERHARTA"
                            'déplacé au début

                        Case "STATIS", "DATAFILE", "ARCHIVODATOS", "ARQUIVODADOS", "DATENDATEI", "STATISTICIFILE", "FISIERDATE"
                            'déplacé au début

                        Case "CHORO"
                            TypeMacro = "CHORO"

                        ' All choropleth-plus-circle aliases are stored as the single name
                        ' CHORO_CERCLES, the name that the pass limit check and the save step
                        ' match on.
                        Case "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI"
                            TypeMacro = "CHORO_CERCLES"

                        Case "VARCOULEURS", "COLORSVAR", "VARCOLORES", "VARFARBEN", "VARCOLORI", "VARCULORI"
                            'On ne rajoute rien, on prend le jeu de variables reçu
                            Select Case UCase(nv_valeur)
                                Case "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"
                                    Call ToutesVarCouleurs(nv_valeur, NumCarteMacro, VarMacro, Carte, YaBouclerMacro)
                                    If nv_valeur = "" Then
                                        Exit Do
                                    End If
                                Case Else
                                    'on recherche si c'est une variable de type bornes min max
                                    nb = CompterDieseMacro(nv_valeur)

                                    ' A value with exactly one "#" is treated as an interval. Exit
                                    ' Select then skips the series check and goes straight to the
                                    ' variable lookup below.
                                    If nb = 1 Then
                                        x = InStr(1, nv_valeur, "#")
                                        If x > 0 Then
                                            Call IntervalVarCouleurs(x, nv_valeur, NumCarteMacro, VarMacro, Carte, YaBouclerMacro)
                                            If nv_valeur = "" Then
                                                Exit Do
                                            End If
                                            Exit Select
                                        End If
                                    End If

                                    nb = CompterETmacro(nv_valeur)
                                    If nb >= 1 Then
                                        ' Only the series form sets YaMacroMulti, which the
                                        ' combined map types need at the start of the next pass.
                                        Call SerieVarCouleurs(nb, nv_valeur, NumCarteMacro, VarMacro, Carte, YaBouclerMacro)
                                        YaMacroMulti = True
                                        If nv_valeur = "" Then
                                            Exit Do
                                        End If
                                    End If
                            End Select
                            ' By now nv_valeur should be a single variable name. It is matched
                            ' against ListBox1 ignoring case but not surrounding spaces, and every
                            ' entry is scanned without stopping at the first match.
                            Carte = nv_valeur
                            Dim NbVarCouleurs As Long = LireDonnees.Fform1.ListBox1.Items.Count
                            YaVarCouleurMulti = False
                            For j = 0 To NbVarCouleurs - 1
                                If UCase(nv_valeur) = UCase(LireDonnees.Fform1.ListBox1.Items(j).ToString) Then
                                    YaVarCouleurMulti = True
                                End If
                            Next j
                            ' An unknown variable shows a message and leaves the inner loop,
                            ' ending this pass. The outer loop still repeats if YaBouclerMacro is
                            ' True.
                            If Not YaVarCouleurMulti Then
                                MsgBox(RechercheResource("R732") & nv_valeur & RechercheResource("R733") & vbCrLf & vbCrLf _
                                       & RechercheResource("R734") & vbCrLf _
                                       & RechercheResource("R735") & vbCrLf & vbCrLf _
                                       & RechercheResource("R558"), MsgBoxStyle.Critical)
                                Exit Do
                            Else
                                Call CocherVariableCouleur(nv_valeur)
                                Call SelectIconTypeCarte(TypeMacro)
                            End If

                        Case "DISCRET", "CLASSIF", "EINSTUFUNG"
                            Call SelectIconDiscret(nv_valeur)

                        Case "NOMBRECLASSES", "CLASSESNUMBER", "NUMEROCLASES", "NUMEROCLASSES", "KLASSENNUMMER", "NUMEROCLASSI", "NUMARCLASE"
                            ' The class count is written to the control first and then passed as
                            ' text to ActiverNombreClassesMacro.
                            LireDonnees.Fform1.NumericUpDown1.Value = CDec(nv_valeur)
                            Call ActiverNombreClassesMacro(nv_valeur)

                        Case "ZEROMANQUANT", "ZEROMISSING", "CEROFALTA", "ZEROFALTA", "NULLFEHLT", "ZEROMANCANTE", "ZEROLIPSESTE"
                            ' The string is compared with numbers, so "0" and "1" match. Other
                            ' numbers leave CheckBox35 as it was, and non-numeric text throws into
                            ' the Catch block.
                            Select Case nv_valeur
                                Case 0
                                    LireDonnees.Fform1.CheckBox35.Checked = False
                                Case 1
                                    LireDonnees.Fform1.CheckBox35.Checked = True
                            End Select

                        Case "BORNES", "CLASSESBOUNDS", "LIMITESCLASES", "LIMITESCLASSES", "KLASSENGRENZEN", "LIMITICLASSI", "LIMITECLASE"
                            ' The bounds text is kept in BornesMacro and cleared at the end of the
                            ' run. The map is redrawn on screen before the TypeDiscret-specific
                            ' button actions.
                            BornesMacro = nv_valeur
                            Call AffecterBornesMacro(nv_valeur)
                            DistribuerCartes("Ecran", 1)
                            ' For TypeDiscret 7, Button32 gets focus and is clicked. The
                            ' background of the discretization buttons is then updated for value 6
                            ' or 7 only.
                            If TypeDiscret = 7 Then
                                LireDonnees.Fform1.Button32.Focus()
                                LireDonnees.Fform1.Button32.PerformClick()
                            End If
                            If TypeDiscret = 6 Then
                                Call GererFondBoutonDiscret(6)
                            End If
                            If TypeDiscret = 7 Then
                                Call GererFondBoutonDiscret(7)
                            End If

                        Case "COULEURS", "COLORS", "COLORES", "FARBEN", "COLORI", "CULORI"
                            Call SelectBtnCouleur(nv_valeur)

                        Case "INVERSIONCOULEURS", "COLORSINVERSION", "INVERSIONCOLORES", "INVERSAOCOLORES", "FARBENINVERSION", "INVERSIONECOLORI", "INVERSIUNECULORI"
                            If nv_valeur = "1" Then
                                LireDonnees.Fform1.CheckBox1.Checked = True
                            Else
                                LireDonnees.Fform1.CheckBox1.Checked = False
                            End If

                        Case "TRAMES", "PATTERNS", "TRAMAS", "FLACHENMUSTER", "TRATTEGGI", "HASURI"
                            Call ChoixTrame(nv_valeur)

                        Case "BORNEDIVERGENCE", "DIVERGENCEBOUND", "LIMITEDIVERGENCIA", "DIVERGENZGRENZE", "LIMITEDIVERGENZA", "LIMITADIVERGENTA"
                            Call BorneDivergence(nv_valeur)

                        ' Both CheckBox25 and CheckBox26 follow the same value, checked only for
                        ' "1".
                        Case "GRAPHE", "GRAPH", "GRAFO", "GRAFIK", "GRAF"
                            If nv_valeur = "1" Then
                                LireDonnees.Fform1.CheckBox25.Checked = True
                            Else
                                LireDonnees.Fform1.CheckBox25.Checked = False
                            End If
                            If nv_valeur = "1" Then
                                LireDonnees.Fform1.CheckBox26.Checked = True
                            Else
                                LireDonnees.Fform1.CheckBox26.Checked = False
                            End If

                        Case "AUTOCOR", "AUTOKOR"
                            If nv_valeur = "1" Then
                                LireDonnees.Fform1.CheckBox19.Checked = True
                            Else
                                LireDonnees.Fform1.CheckBox19.Checked = False
                            End If

                        Case "MODALCOULEUR", "MODALCOLOR", "MODALFARBE", "MODALCOLORE", "MODALCULOARE"
                            Call AffecterCouleursModales(nv_valeur)

                        Case "NFILTRES", "NFILTERS", "NFILTROS", "NFILTER", "NFILTRI", "NFILTRE"
                            ' Button94 is clicked only for a positive numeric value, because Val
                            ' turns non-numeric text into 0. DoEvents lets the form handle the
                            ' click before later FILTRE lines are read.
                            If Val(nv_valeur) > 0 Then LireDonnees.Fform1.Button94.PerformClick()
                            Application.DoEvents()

                        Case "FILTRE", "FILTER", "FILTRO", "FILTRU"
                            Call CocherFiltre(nv_valeur)

                        Case "ORDREMODAL", "MODALORDER", "ORDENMODAL", "ORDEMMODAL", "MODALEREIHENFOLGE", "ORDINEMODAL"
                            ' The string is compared with 0 as a number. Any non-zero number
                            ' selects RadioButton66, and non-numeric text throws into the Catch
                            ' block.
                            If nv_valeur = 0 Then
                                LireDonnees.Fform1.RadioButton65.PerformClick()
                            Else
                                LireDonnees.Fform1.RadioButton66.PerformClick()
                            End If

                        Case "FICHIERCOULEURSMOD", "MODCOLORFILE", "ARCHIVOCOLORMOD", "ARQUIVOCORMOD", "MODFARBDATEI", "FILECOLORIMOD", "FISIERCULORIMOD"
                            ' "0#0" returns to RadioButton68 and clears the discrete colour file
                            ' settings. Otherwise "file#sheet" is split, for example
                            ' "couleurs.xls#Gamme1" gives x = 13, file "couleurs.xls" and sheet
                            ' "Gamme1". A value without "#" changes nothing.
                            If nv_valeur = "0#0" Then
                                LireDonnees.Fform1.RadioButton68.PerformClick()
                                FichierCouleursDiscretes = ""
                                SelectionFeuilleCouleursDiscretes = False
                                YaNouvelleGammeCouleursDiscretes = False
                            Else
                                x = InStr(1, nv_valeur, "#")
                                If x > 0 Then
                                    FichierCouleursDiscretes = Mid(nv_valeur, 1, CInt(x - 1))
                                    NomFeuilleCouleursModal = Mid(nv_valeur, CInt(x + 1))
                                    SelectionFeuilleCouleursDiscretes = True
                                    YaNouvelleGammeCouleursDiscretes = True
                                    OuvrirFichierCouleursDiscretesMacro()
                                    ' RadioButton67 is clicked only if
                                    ' YaNouvelleGammeCouleursDiscretes is still True after the
                                    ' file was opened.
                                    If YaNouvelleGammeCouleursDiscretes Then
                                        LireDonnees.Fform1.RadioButton67.PerformClick()
                                    End If
                                End If
                            End If

                        ' Accepted without action, so this command raises no unknown-command
                        ' warning.
                        Case "VARPOIDS", "WEIGHTVAR", "VARPESO", "VARGEWICHT", "VARPONDERE"

                        Case "DISCONTINUITES", "DISCONTINUITIES", "DISCONTINUIDADES", "DESCONTINUIDADES", "DISKONTINUITATEN", "DISCONTINUITA", "DISCONTINUITATI"
                            ' Only the value 1 checks CheckBox41; 0 and every other number clear
                            ' it. Non-numeric text throws into the Catch block.
                            Select Case nv_valeur
                                Case 0
                                    LireDonnees.Fform1.CheckBox41.Checked = False
                                Case 1
                                    LireDonnees.Fform1.CheckBox41.Checked = True
                                Case Else
                                    LireDonnees.Fform1.CheckBox41.Checked = False
                            End Select

                        Case "COULEURDISCONTINUITES", "DISCONTINUITIESCOLOUR", "COLORDISCONTINUIDADES", "CORDESCONTINUIDADES", "DISKONTINUITATENFARBE", "COLOREDISCONTINUITA", "CULOAREDISCONTINUITATI"
                            Call SelectRadioBtnCouleurDiscontinuites(nv_valeur)

                        Case "VOIRCHOROPLETHE", "SEECHOROPLETH", "VERCHOROPLETICO", "SEHENCHOROPLETHEN", "VEDERCOROPLETA", "VADCOROPLETA"
                            ' Unlike the discontinuities switch, any number other than 0 leaves
                            ' CheckBox42 checked.
                            Select Case nv_valeur
                                Case 0
                                    LireDonnees.Fform1.CheckBox42.Checked = False
                                Case 1
                                    LireDonnees.Fform1.CheckBox42.Checked = True
                                Case Else
                                    LireDonnees.Fform1.CheckBox42.Checked = True
                            End Select

                        Case "EPAISSEURDISCONTINUITESMAX", "MAXTHICKNESSDISCONTINUITIES", "GROSORDISCONTINUIDADESMAX", "ESPESSURADISCONTINUIDADESMAX", "MAXDICKEDISKONTINUITÄTEN", "SPESSOREDISCONTINUITAMAX", "GROSIMEDISCONTINUITATIMAX"
                            Dim val_discont_epaisseur As Double
                            ' Val gives 0 for text without a leading number, and the result is
                            ' clamped to the range 0 to 15. For example, "20" becomes 15 and "-3"
                            ' becomes 0.
                            val_discont_epaisseur = Val(nv_valeur)
                            If val_discont_epaisseur <= 0 Then val_discont_epaisseur = 0
                            If val_discont_epaisseur > 15 Then val_discont_epaisseur = 15
                            LireDonnees.Fform1.NumericUpDown25.Value = CDec(val_discont_epaisseur)

                        Case "EPAISSEURDISCONTINUITESMIN", "MINTHICKNESSDISCONTINUITIES", "GROSORDISCONTINUIDADESMIN", "ESPESSURADISCONTINUIDADESMIN", "MINDICKEDISKONTINUITÄTEN", "SPESSOREDISCONTINUITAMIN", "GROSIMEDISCONTINUITATIMIN"
                            Dim val_discont_epaisseur_min As Double
                            val_discont_epaisseur_min = Val(nv_valeur)
                            ' The minimum is at least 1 and never above the current maximum in
                            ' NumericUpDown25, so the maximum line must come first. For example,
                            ' with a maximum of 5, "8" becomes 5. CInt rounds halves to even, so
                            ' 2.5 becomes 2.
                            If val_discont_epaisseur_min < 1 Then val_discont_epaisseur_min = 1
                            If val_discont_epaisseur_min > LireDonnees.Fform1.NumericUpDown25.Value Then val_discont_epaisseur_min = LireDonnees.Fform1.NumericUpDown25.Value
                            LireDonnees.Fform1.TrackBar2.Value = CInt(val_discont_epaisseur_min)

                        Case "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI"
                            TypeMacro = "CERCLES"

                        Case "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"
                            TypeMacro = "DENSITEPOINTSGRILLE"

                        Case "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE"
                            TypeMacro = "CERCLES_COLORES"

                        Case "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII"
                            TypeMacro = "LIGNES"

                        Case "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE"
                            TypeMacro = "LIGNES_COLOREES"

                        ' Same three forms as the colour variables, using the symbol counter
                        ' NumCarteMacroCercle. Here the interval helper is called without checking
                        ' that x is positive.
                        Case "VARSYMBOLES", "SYMBOLSVAR", "VARSIMBOLOS", "VARSYMBOLE", "VARSIMBOLI", "VARSIMBOLURI"
                            Select Case UCase(nv_valeur)
                                Case "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"
                                    Call ToutesVarCercles(nv_valeur, NumCarteMacroCercle, VarMacroCercle, Cercle, YaBouclerMacro)
                                    If nv_valeur = "" Then
                                        Exit Do
                                    End If
                                Case Else
                                    'on recherche si c'est une variable de type bornes min max
                                    nb = CompterDieseMacro(nv_valeur)

                                    'Dans le cas d'un min max
                                    If nb = 1 Then
                                        x = InStr(1, nv_valeur, "#")
                                        IntervalVarCercles(x, nv_valeur, NumCarteMacroCercle, VarMacroCercle, Cercle, YaBouclerMacro)
                                        If nv_valeur = "" Then
                                            Exit Do
                                        End If
                                        Exit Select
                                    End If

                                    nb = CompterETmacro(nv_valeur)
                                    If nb >= 1 Then
                                        ' Only the series form sets YaCercleMulti, which the
                                        ' combined map types check at the start of the next pass.
                                        Call SerieVarCercles(nb, nv_valeur, NumCarteMacroCercle, VarMacroCercle, Cercle, YaBouclerMacro)
                                        YaCercleMulti = True ' on n'applique la translucidité que si YaCercleMulti = true
                                        If nv_valeur = "" Then
                                            Exit Do
                                        End If
                                    End If
                            End Select
                            ' The symbol name is stored upper-cased. The list lookup trims spaces
                            ' on both sides, unlike the colour variable lookup.
                            Cercle = UCase(nv_valeur)
                            Dim NbVarCercles As Long = LireDonnees.Fform1.ListBox4.Items.Count
                            YaVarCercleMulti = False
                            For j = 0 To NbVarCercles - 1
                                If Trim(UCase(nv_valeur)) = Trim(UCase(LireDonnees.Fform1.ListBox4.Items(j).ToString)) Then
                                    YaVarCercleMulti = True
                                End If
                            Next j
                            ' A symbol variable that is not in ListBox4 shows a message and ends
                            ' this pass, just as an unknown colour variable does.
                            If Not YaVarCercleMulti Then
                                MsgBox(RechercheResource("R732") & nv_valeur & RechercheResource("R736") & vbCrLf & vbCrLf _
                                       & RechercheResource("R734") & vbCrLf _
                                       & RechercheResource("R737") & vbCrLf & vbCrLf _
                                       & RechercheResource("R558"), MsgBoxStyle.Critical)
                                Exit Do
                            Else
                                'on a donc le nom de la variable on peut cocher la variable
                                Call CocherVariableCercles(nv_valeur)
                                Call SelectIconTypeCarte(TypeMacro)
                            End If

                        Case "CARTEIDENT", "IDENTMAP", "MAPAIDENT", "IDENTKARTE", "MAPPAIDENT", "HARTAIDENT"
                            'affecter le nom de la carte
                            Call CocherCarteIdent(nv_valeur)

                        Case "CERCLE", "CIRCLE", "CIRCULO", "KREIS", "CERCHIO", "CERC"
                            ' Always selects RadioButton51, whatever the value.
                            LireDonnees.Fform1.RadioButton51.Checked = True

                        Case "SPHERE", "SPHÈRE", "ESFERA", "KUGEL", "SFERA"
                            ' The value 1 selects RadioButton52, and any other number selects
                            ' RadioButton51.
                            If nv_valeur = 1 Then
                                LireDonnees.Fform1.RadioButton52.Checked = True
                            Else
                                LireDonnees.Fform1.RadioButton51.Checked = True
                            End If

                        Case "RAYONCERCLEMAX", "MAXCIRCLERADIUS", "RAYOCIRCULOMAX", "RAIOCIRCULOMAX", "MAXKREISRADIUS", "RAGGIOCERCHIOMAX", "RAZACERCMAX"
                            Dim TailleMax As Double
                            ' Val only reads "." as the decimal separator, so commas are replaced
                            ' first. For example, "2,5" gives 2.5, while Val("2,5") would give 2.
                            nv_valeur = Replace(nv_valeur, ",", ".")
                            TailleMax = Val(nv_valeur)
                            LireDonnees.Fform1.NumericUpDown3.Value = CDec(TailleMax)

                        ' Line thickness uses the same NumericUpDown3 as the circle radius, so
                        ' these two commands overwrite each other.
                        Case "EPAISSEURLIGNEMAX", "MAXLINETHICKNESS", "ESPESORLINEAMAX", "ESPESSURALINHAMAX", "MAXLINIEDICKE", "SPESSORELINEAMAX", "GROSIMELINIEMAX"
                            Dim TailleMax As Double
                            nv_valeur = Replace(nv_valeur, ",", ".")
                            TailleMax = Val(nv_valeur)
                            LireDonnees.Fform1.NumericUpDown3.Value = CDec(TailleMax)

                        Case "VALEURCERCLEVIDE", "EMPTYCIRCLEVALUE", "VALORCIRCULOVACIO", "VALORCIRCULOVAZIO", "LEERERKREISWERT", "VALORECERCHIOVUOTO", "VALOARECERCGOL"
                            Call ValeurCercleVide(nv_valeur)

                        Case "VALEURCERCLEMAX", "MAXCIRCLEVALUE", "VALORCIRCULOMAX", "MAXKREISWERT", "VALORECERCHIOMAX", "VALOARECERCMAX"
                            Call ValeurCercleMax(nv_valeur)

                        ' The maximum line value goes through ValeurCercleMax, the same routine as
                        ' the maximum circle value.
                        Case "VALEURLIGNEMAX", "MAXLINEVALUE", "VALORLINEAMAX", "VALORLINHAMAX", "MAXLINIEWERT", "VALORELINEAMAX", "VALOARELINIEMAX"
                            Call ValeurCercleMax(nv_valeur)

                        Case "COULEURDISC", "DISKCOLOR", "COLORDISCO", "SCHEIBENFARBE", "COLOREDISCO", "CULOAREDISC"
                            Call CouleurDisc(nv_valeur)

                        Case "COULEURCIRC", "CIRCUMCOLOR", "COLORCIRCUM", "KREISUMFANGSFARBE", "COLORECIRCON", "CULOARECIRCUMF"
                            Call CouleurCirc(nv_valeur)

                        ' Line colour goes through CouleurCirc, the same routine as the circle
                        ' outline colour.
                        Case "COULEURLIGNE", "LINECOLOR", "COLORLINEA", "COLORLINHA", "LINIENFARBE", "COLORELINEA", "CULOARELINIE"
                            Call CouleurCirc(nv_valeur)

                        Case "VALEURSLEGENDE", "LEGENDVALUES", "VALORESLEGENDA", "LEGENDENWERTE", "VALORILEGENDA"
                            Call ValeursCerclesLegende(nv_valeur)

                        Case "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE"
                            TypeMacro = "NUAGES"

                        Case "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI", "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE"
                            TypeMacro = "NUAGES_COLORES"

                        Case "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"
                            TypeMacro = "DENSITEPOINTSCOLORGRILLE"

                        Case "VALEURPOINT", "POINTVALUE", "VALORPUNTO", "VALORPONTO", "PUNKTWERT", "VALOREPUNTO", "VALOAREPUNCT"
                            ' The text is set first and Button4 is then clicked to apply it. The
                            ' point count below follows the same pattern.
                            LireDonnees.Fform1.TextBox2.Text = nv_valeur
                            LireDonnees.Fform1.Button4.PerformClick()

                        Case "NOMBREPOINTS", "POINTSNUMBER", "NUMEROPUNTOS", "NUMEROPONTOS", "PUNKTANZAHL", "NUMEROPUNTI", "NUMARPUNCTE"
                            LireDonnees.Fform1.TextBox1.Text = nv_valeur
                            LireDonnees.Fform1.Button4.PerformClick()

                        Case "TAILLEPOINT", "POINTSIZE", "TAMANOPUNTO", "TAMANHOPONTO", "PUNKTGROSSE", "DIMENSIONEPUNTO", "DIMENSIUNEPUNCT"
                            ' Commas are replaced so that Val reads "1,5" as 1.5.
                            nv_valeur = Replace(nv_valeur, ",", ".")
                            Dim tailpoint As Double
                            tailpoint = Val(nv_valeur)
                            LireDonnees.Fform1.NumericUpDown4.Value = CDec(tailpoint)

                        Case "COULEURPOINT", "POINTCOLOR", "COLORPUNTO", "COLORPONTO", "PUNKTFARBE", "COLOREPUNTO", "CULOAREPUNCT"
                            Call CouleurPoints(nv_valeur)

                        Case "COULEURFOND", "MAPFILLCOLOR", "COLORFONDO", "COLORFUNDO", "HINTERGRUNDFARBE", "COLORESFONDO", "CULOAREFOND"
                            Call CouleurFond(nv_valeur)

                        Case "HABILLAGE", "DRESSING", "REVESTIMIENTO", "REVESTIMENTO", "VORDERGRUND", "CONTORNIAGGIUNTIVI", "CONTURURISUPLIMENTARE"
                            Call CalqueHabillage(nv_valeur)

                        Case "COULEURSURFACEHABILLAGE", "DRESSINGFILLCOLOR", "COLORREVESTIMIENTO", "COLORREVESTIMENTO", "VORDERGRUNDFARBE", "COLORESFONDOCONTORNIAGGIUNTIVI", "CULOAREFONDCONTURURISUPLIMENTARE"
                            Call CoulSurfHabillage(nv_valeur)

                        Case "CONTOURS", "CONTORNOS", "KONTUREN", "CONTORNI", "CONTURURI"
                            If nv_valeur = "1" Then
                                LireDonnees.Fform1.CheckBox3.Checked = True
                            Else
                                LireDonnees.Fform1.CheckBox3.Checked = False
                            End If

                        Case "ENREGISTRERCARTE", "SAVEMAP", "GRABARMAPA", "GRAVARMAPA", "KARTESPEICHERN", "SALVAMAPPA", "SALVAREHARTA"

                            ' The map is redrawn on screen with NumCarteQuadrant set to 0 for the
                            ' duration, and the frame count is then restored from the boxed copy.
                            If NumCarteQuadrant >= 0 Then
                                Dim dummy As Object = NumCarteQuadrant
                                NumCarteQuadrant = 0
                                DistribuerCartes("Ecran", 1)
                                NumCarteQuadrant = CInt(dummy)
                            End If

                            ' Both grid types are saved under CERCLES or CERCLES_COLORES. The
                            ' colour variable is passed only for types that have one, and the
                            ' symbol variable only for types with symbols. Any other TypeMacro,
                            ' including an empty one, saves nothing.
                            Select Case TypeMacro
                                Case "CHORO_CERCLES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, Carte, Cercle, compteur)
                                Case "CERCLES"
                                    ' pour le symbole vide, on n'enregistre pas avec
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, "", Cercle, compteur)
                                Case "DENSITEPOINTSGRILLE"
                                    EnregistrerCarteMacro("CERCLES", nv_valeur, YaBouclerMacro, "", Cercle, compteur)
                                Case "CERCLES_COLORES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, Carte, Cercle, compteur)
                                Case "DENSITEPOINTSCOLORGRILLE"
                                    EnregistrerCarteMacro("CERCLES_COLORES", nv_valeur, YaBouclerMacro, Carte, Cercle, compteur)
                                Case "CHORO"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, Carte, "", compteur)
                                Case "NUAGES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, "", Cercle, compteur)
                                Case "NUAGES_COLORES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, Carte, Cercle, compteur)
                                Case "LIGNES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, "", Cercle, compteur)
                                Case "LIGNES_COLOREES"
                                    EnregistrerCarteMacro(TypeMacro, nv_valeur, YaBouclerMacro, Carte, Cercle, compteur)

                            End Select

                        Case "CADRE", "FRAME", "CUADRO", "QUADRO", "RAHMEN", "CADRUL"
                            ' il n'y a pas d'option "retirer le cadre", l'absence de cette ligne de la macro suppose que le cadre a été supprimé avant
                            Select Case nv_valeur
                                Case "1"
                                    LireDonnees.Fform1.RadioButton44.PerformClick()
                                Case "2"
                                    LireDonnees.Fform1.RadioButton45.PerformClick()
                                Case "3"
                                    LireDonnees.Fform1.RadioButton46.PerformClick()
                                Case "4"
                                    LireDonnees.Fform1.RadioButton47.PerformClick()
                            End Select
                            YaQuadrant = True
                            NumCarteQuadrant += 1
                        ' An unknown command only shows a warning naming it, and reading goes on
                        ' with the next line.
                        Case Else
                            statis = RechercheResource("R561")
                            statis &= vbCrLf & vbCrLf & choix & vbCrLf & vbCrLf
                            statis &= RechercheResource("R562")
                            MsgBox(statis, MsgBoxStyle.Exclamation)

                    End Select
                    ' Lets the form process pending messages after each command, so clicks and
                    ' redraws finish before the next line is read.
                    Application.DoEvents()
                Loop 'lecture tant que le fichier macro n'est pas fini
' Target of the header check and the pass limit checks. Every pass's reader is closed here before
' YaBouclerMacro decides whether to run another pass.
sortiemacro:
                FileStreamMacro.Close()
            Loop While YaBouclerMacro

            YaMacroEnCours = False

            BornesMacro = ""
            LireDonnees.Fform1.Label79.Hide()
        Catch ex As Exception
            Dim msg As String = RechercheResource("R567") & vbCrLf & vbCrLf
            msg &= RechercheResource("R568") & " " & choix & vbCrLf & vbCrLf
            Dim msg2 As String = RechercheResource("Rdigit158")
            Dim idiomeex As String = ex.Message & vbCrLf
            MsgBox(msg & idiomeex & vbCrLf & msg2, MsgBoxStyle.Critical)
            End
        End Try
        ' If any CADRE command was seen, CreerTexteMacroMultiple is called for quadrants "1" to
        ' "4", each with its own fixed file name.
        If YaQuadrant Then
            CreerTexteMacroMultiple("1", FichierMacro, "Macro19.txt")
            CreerTexteMacroMultiple("2", FichierMacro, "Macro20.txt")
            CreerTexteMacroMultiple("3", FichierMacro, "Macro21.txt")
            CreerTexteMacroMultiple("4", FichierMacro, "Macro22.txt")
        End If
        ' Clears the run flags, including trace and pause set by LISTE and PAUSE, so the next
        ' macro starts from the defaults.
        YaMacroEnCours = False
        BornesMacro = ""
        YaTraceMacro = False
        YaPauseMacro = False
        YaQuadrant = False
        NumCarteQuadrant = 0
    End Sub
End Module
