' Runs a map macro file in two passes over the same text. A first read checks the header keyword
' and hands the map and data file names to OuvrirFichiersPourCarte. A second read replays every
' command against the controls of Fform1 and saves maps. That second read sits inside an outer
' loop that rereads the whole file once per map while YaSerieMacro stays True, so a variable
' series yields one saved map per pass, counted by nombre_cartes_macro. Module state such as
' YaTraceMacro, YaPauseMacro, YaQuadrant, NumCarteQuadrant and BornesMacro is set while commands
' run and cleared at the end. Fatal problems show a resource message and End the application,
' while unknown commands only warn.
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Partial Module CommandesCartes


    ''' <summary>
    ''' Reads FichierMacro line by line through LireLigneMacro and matches each command against
    ''' alias lists spelled in several languages, each list leading to the same action. A map type
    ''' line must come before VARCOULEURS or VARSYMBOLES, because those pass the current type_carte
    ''' to SelectIconTypeCarte.
    ''' </summary>
    Public Sub ExecuterMacro()
        Dim motligne As String, macrocommande As String, macroparam As String
        Dim nombre_cartes_macro As Long
        Dim type_carte As String
        Dim YaSerieMacro As Boolean

        ' Only a single display maximizes the main form; with YaAffichageMultiple the window state
        ' is left as it is.
        If YaAffichageMultiple = False Then Fform1.WindowState = FormWindowState.Maximized     ' on maximise la grande fenetre

        FichierCarteMacro = ""
        Fform1.PictureBox3.Hide()

        Dim variable_sur_carto As String
        Dim interm_commande As String
        Dim FichierCarte1 As String
        Dim FichierCarte2 As String
        Dim numero_telechargement As Long
        Dim ligne_lue As String
        Dim posdiese As Long
        Dim pospoint As Long
        Dim YaVariableDefinie As Object
        Dim index As Long
        Dim YaSymboleDefini As Object
        Dim macrovaleur As Double
        Dim premiere_carte_couleur_variable As Long
        Dim serie_variables_couleurs As String
        Dim premiere_carte_cercle_variable As Long
        Dim serie_variables_cercles As String
        Dim YaSerieCouleurs As Boolean = False
        Dim YaSerieCercles As Boolean = False

        ' Quadrant state starts clean: CADRE lines later set YaQuadrant and count frames in
        ' NumCarteQuadrant, and the end of the routine uses YaQuadrant to write the per-quadrant
        ' macro texts.
        YaQuadrant = False
        NumCarteQuadrant = 0
        variable_sur_carto = ""
        premiere_carte_couleur_variable = 0
        serie_variables_couleurs = ""
        interm_commande = ""
        premiere_carte_cercle_variable = 0
        serie_variables_cercles = ""
        macroparam = ""
        FichierCarte1 = ""
        FichierCarte2 = ""
        ' Default pause argument: MacroPause gets 1 until a PAUSE line supplies another value.
        numero_telechargement = 1

        NomFichierMacro = FichierMacro

        Try
            ' The reader is kept in the module-level FileStreamMacro and closed after each pass.
            ' Encoding.Default is the platform default encoding, so accented keywords such as
            ' SPHÈRE only match if the file uses that encoding.
            FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
            ligne_lue = LireLigneMacro(FileStreamMacro)
            ' The raw header line starts TexteEnteMacro; the first pass appends each map and data
            ' file line to it, so it ends up holding the header plus the file commands.
            TexteEnteMacro = ligne_lue + vbCrLf

            ' Trim and UCase make the header check ignore case and surrounding spaces: " Rennodex
            ' " becomes "RENNODEX" and is accepted.
            ligne_lue = NettoyerCMD(ligne_lue)
            ligne_lue = Trim(UCase(ligne_lue))

            ' Any other first line sends control to ERREUR, which closes the reader; YaSerieMacro
            ' is still False there, so the outer loop ends and no command runs.
            If ligne_lue <> "MACRORENNODEX" AndAlso ligne_lue <> "RENNODEX" AndAlso ligne_lue <> "MACRO" AndAlso ligne_lue <> "RENNODEXMACRO" Then
                GoTo ERREUR
            End If

            ' A single display resets macro settings through MacroReset; in multiple-display mode
            ' the reset is skipped and control jumps to label 1 inside the first pass, straight to
            ' command extraction.
            If YaAffichageMultiple = False Then
                MacroReset()
            Else
                GoTo 1
            End If

            Do While FileStreamMacro.EndOfStream = False

                motligne = LireLigneMacro(FileStreamMacro)

                ' Lines that CommentaireMacro flags are skipped without tracing or pausing.
                If CommentaireMacro(motligne) = True Then GoTo suivant

                ' Trace and pause combine in three cases: trace alone shows the line and pauses
                ' with 1; trace with pause shows it and pauses with numero_telechargement; pause
                ' alone only pauses. With neither flag the line runs at once.
                If YaTraceMacro = True And YaPauseMacro = False Then
                    AfficherTraceMacro(motligne)
                    MacroPause(1)
                End If

                If YaTraceMacro = True And YaPauseMacro = True Then
                    AfficherTraceMacro(motligne)
                    MacroPause(numero_telechargement)
                End If

                If YaTraceMacro = False And YaPauseMacro = True Then
                    MacroPause(numero_telechargement)
                End If
1:
                ' ExtraireCommandeParam fills macrocommande and macroparam; this first pass acts
                ' only on map and data file commands and ignores every other command.
                ExtraireCommandeParam(motligne, macrocommande, macroparam)

                Select Case macrocommande
                    ' The map file line is always kept in TexteEnteMacro, but files are opened
                    ' only while YaFondEtStatsOuverts is False.
                    Case "MAPFILE", "FISIERHARTA", "ARCHIVOMAPA", "MAPPAFILE", "KARTENDATEI", "FOND", "ARQUIVOMAPA"
                        TexteEnteMacro = TexteEnteMacro + motligne + vbCrLf
                        If YaFondEtStatsOuverts = False Then
                            FichierCarte1 = macroparam
                            ' OuvrirFichiersPourCarte gets both names on each call; when MAPFILE
                            ' comes before DATAFILE, FichierCarte2 is still empty on this call and
                            ' the pair is complete only on the later one.
                            OuvrirFichiersPourCarte(FichierCarte1, FichierCarte2)
                            Form8.Label2.Text = macroparam
                        End If
                    Case "DATAFILE", "FISIERDATE", "ARCHIVODATOS", "DATENDATEI", "STATISTICIFILE", "STATIS", "ARQUIVODADOS"
                        TexteEnteMacro = TexteEnteMacro + motligne + vbCrLf
                        If YaFondEtStatsOuverts = False Then
                            FichierCarte2 = macroparam
                            OuvrirFichiersPourCarte(FichierCarte1, FichierCarte2)
                            ' The label shows the data file name without its sheet part:
                            ' "stats.xls#Feuil1" has "#" at 10, so Mid(…, 1, 9) gives "stats.xls".
                            ' Without "#", the whole parameter is shown.
                            posdiese = InStr(1, macroparam, "#")
                            If posdiese > 0 Then
                                motligne = Mid(macroparam, 1, posdiese - 1)
                            Else
                                motligne = macroparam
                            End If
                            Form8.Label4.Text = motligne
                        End If
                    Case Else
                        ' rien à faire
                End Select
suivant:
            Loop
            FileStreamMacro.Close()

            ' After the first pass the map and data files must be open; otherwise the resource
            ' message is shown and End stops the whole application, not just the macro.
            If YaFondEtStatsOuverts = False Then
                motligne = RechercheResource("R563")
                motligne += vbCrLf & vbCrLf
                motligne += RechercheResource("R443")
                MsgBox(motligne, MsgBoxStyle.Critical)
                End
            End If

            ' Décocher les variables et carto
            For Each controle As Object In Fform1.Panel4.Controls
                ' Each control in Panel4 is unchecked through late binding, which relies on Option
                ' Strict Off; a control with no Checked member would throw into the Catch below.
                controle.checked = False
            Next

            ' Series state for the outer loop: both first-map counters are handed to the series
            ' helpers, and YaSerieMacro decides whether the file is read again for another map.
            premiere_carte_couleur_variable = 0
            premiere_carte_cercle_variable = 0
            nombre_cartes_macro = 0
            YaSerieMacro = False

            ' Outer loop: one full replay of the file per map, repeated while YaSerieMacro is True
            ' after a pass.
            Do
                ' nombre_cartes_macro is the number of the map this pass builds, 1 on the first
                ' pass and 2 on the second, and it is passed to EnregistrerCarteMacro.
                nombre_cartes_macro += 1

                ' type_carte still holds the type set during the previous pass, and nothing on the
                ' first pass, so no case matches then; this decides whether the series is finished
                ' before the file is read again.
                Select Case type_carte
                    Case "CHORO"
                        ' A colour series ends once the pass count exceeds
                        ' premiere_carte_couleur_variable: with that value at 3, pass 4 leaves
                        ' through ERREUR with YaSerieMacro False, ending the outer loop.
                        If nombre_cartes_macro > premiere_carte_couleur_variable Then
                            YaSerieMacro = False
                            GoTo ERREUR
                        End If
                    ' Only the normalized names CERCLES, NUAGES, LIGNES and DENSITEPOINTSGRILLE
                    ' can be in type_carte here; the symbol series ends the same way against
                    ' premiere_carte_cercle_variable.
                    Case "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI", "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE", "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII", "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"
                        If nombre_cartes_macro > premiere_carte_cercle_variable Then
                            YaSerieMacro = False
                            GoTo ERREUR
                        End If
                    ' Two-variable maps need both a colour series and a symbol series starting on
                    ' the same map, and the pass count is then checked against that shared value.
                    Case "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI", "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE", "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI", "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE", "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE", "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"
                        If YaSerieCercles And YaSerieCouleurs Then
                            If premiere_carte_cercle_variable = premiere_carte_couleur_variable Then
                                If nombre_cartes_macro > premiere_carte_cercle_variable Then
                                    YaSerieMacro = False
                                    GoTo ERREUR
                                End If
                            Else
                                ' Series that start on different maps cannot be paired: a message
                                ' is shown and End stops the application.
                                motligne = RechercheResource("R565")
                                motligne += vbCrLf & vbCrLf
                                motligne += RechercheResource("R443")
                                MsgBox(motligne, MsgBoxStyle.Critical)
                                End
                            End If
                        Else
                            ' A combined map type on a later pass without both series flags is
                            ' fatal too; YaSerieCouleurs and YaSerieCercles are set only by the
                            ' list branches of VARCOULEURS and VARSYMBOLES.
                            motligne = RechercheResource("R566")
                            motligne += vbCrLf & vbCrLf
                            motligne += RechercheResource("R443")
                            MsgBox(motligne, MsgBoxStyle.Critical)
                            End
                        End If
                End Select

                ' The macro is reopened for each map, so every pass replays all commands from the
                ' top.
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                ligne_lue = LireLigneMacro(FileStreamMacro) 'lecture à vide de l'en-tête de la macro

                Do While FileStreamMacro.EndOfStream = False

                    motligne = LireLigneMacro(FileStreamMacro)

                    If CommentaireMacro(motligne) = True Then GoTo commande_suivant

                    If YaTraceMacro = True And YaPauseMacro = False Then
                        AfficherTraceMacro(motligne)
                        MacroPause(1)
                    End If

                    If YaTraceMacro = True And YaPauseMacro = True Then
                        AfficherTraceMacro(motligne)
                        MacroPause(numero_telechargement)
                    End If

                    If YaTraceMacro = False And YaPauseMacro = True Then
                        MacroPause(numero_telechargement)
                    End If

                    ' On récupère la commande soulignée
                    ExtraireCommandeParam(motligne, macrocommande, macroparam)

                    ' Second-pass dispatch: each command acts on Fform1 controls, on module state
                    ' or on the local series state. Header and file commands are matched so they
                    ' do not reach the unknown-command warning.
                    Select Case macrocommande

                        Case "MACRORENNODEX", "RENNODEX", "MACRO", "RENNODEXMACRO"
                            ' rien à faire
                        Case "DIMGRILLE", "GRIDSIZE", "TAMCUADRI", "TAMGRADE", "GITTERSGROSSE", "DIMGRIGLIA", "DIMGRILA"
                            ' The text converts implicitly to the control's Decimal value; a
                            ' non-numeric parameter, or one outside the control's range, throws
                            ' into the Catch, which ends the application.
                            Fform1.NumericUpDown23.Value = macroparam
                        Case "LISTE", "LIST", "LISTA", "LISTE"
                            ' Only the exact parameter "1" turns tracing on; any other value,
                            ' including empty, turns it off, starting with the next line read.
                            If UCase(macroparam) = "1" Then
                                YaTraceMacro = True
                            Else
                                YaTraceMacro = False
                            End If
                        Case "PAUSE", "PAUSA", "PAUSE", "PAUSA", "PAUZA"
                            YaPauseMacro = True
                            ' An empty PAUSE means 1, and CLng of non-numeric text throws into the
                            ' Catch. No command clears YaPauseMacro during the run, so pausing
                            ' lasts until the end.
                            If macroparam = "" Then macroparam = "1"
                            numero_telechargement = CLng(macroparam)

                        Case "MAPFILE", "FISIERHARTA", "ARCHIVOMAPA", "MAPPAFILE", "KARTENDATEI", "FOND", "ARQUIVOMAPA", "DATAFILE", "FISIERDATE", "ARCHIVODATOS", "DATENDATEI", "STATISTICIFILE", "STATIS", "ARQUIVODADOS"
                            ' déjà traité à la première lecture

                        Case "CHORO"
                            ' Map type lines only record a normalized name in type_carte, which
                            ' SelectIconTypeCarte, the series check at the top of the outer loop
                            ' and ENREGISTRERCARTE read later.
                            type_carte = "CHORO"
                        Case "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI"
                            type_carte = "CHORO_CERCLES"
                        Case "VARCOULEURS", "COLORSVAR", "VARCOLORES", "VARFARBEN", "VARCOLORI", "VARCULORI"
                            ' The colour variable parameter takes one of three forms: an "all"
                            ' keyword, an interval with one "#", or a list counted by
                            ' CompterETmacro. Any other value is used as a single variable name.
                            Select Case UCase(macroparam)
                                Case "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"
                                    ToutesVarCouleurs(macroparam, premiere_carte_couleur_variable, serie_variables_couleurs, variable_sur_carto, YaSerieMacro)
                                    ' After a series helper, an empty macroparam means no variable
                                    ' for this pass: Exit Do leaves the command loop for ERREUR,
                                    ' and the outer loop repeats only if YaSerieMacro is still
                                    ' True.
                                    If macroparam = "" Then Exit Do

                                Case Else
                                    pospoint = CompterDieseMacro(macroparam)
                                    If pospoint = 1 Then
                                        ' The interval branch runs only when CompterDieseMacro
                                        ' returns exactly 1 and InStr finds the "#", whose
                                        ' position is handed to IntervalVarCouleurs.
                                        posdiese = InStr(1, macroparam, "#")
                                        If posdiese > 0 Then
                                            IntervalVarCouleurs(posdiese, macroparam, premiere_carte_couleur_variable, serie_variables_couleurs, variable_sur_carto, YaSerieMacro)
                                            If macroparam = "" Then Exit Do
                                            ' Exit Select leaves only the parameter-form Select
                                            ' and skips the list check; the variable lookup below
                                            ' still runs on the name left in macroparam.
                                            Exit Select
                                        End If
                                    End If
                                    pospoint = CompterETmacro(macroparam)
                                    If pospoint >= 1 Then
                                        SerieVarCouleurs(pospoint, macroparam, premiere_carte_couleur_variable, serie_variables_couleurs, variable_sur_carto, YaSerieMacro)
                                        ' The combined-map check at the top of the outer loop
                                        ' depends on this flag.
                                        YaSerieCouleurs = True
                                        If macroparam = "" Then Exit Do
                                    End If
                            End Select

                            ' D'abord on sélectionne la variable dans Listbox1
                            variable_sur_carto = macroparam
                            ' The name must match a ListBox1 entry ignoring case but not spaces;
                            ' the loop scans all entries even after a match.
                            Dim NombreItem As Long = Fform1.ListBox1.Items.Count
                            YaVariableDefinie = False
                            For index = 0 To NombreItem - 1
                                If UCase(macroparam) = UCase(Fform1.ListBox1.Items.Item(index).ToString) Then
                                    YaVariableDefinie = True
                                End If
                            Next
                            ' An unknown variable shows an error and ends this pass through Exit
                            ' Do, so later commands, saving included, do not run.
                            If YaVariableDefinie = False Then
                                MsgBox(RechercheResource("R732") + macroparam + RechercheResource("R733") + vbCrLf + vbCrLf + RechercheResource("R734") + vbCrLf + RechercheResource("R735") + vbCrLf + vbCrLf + RechercheResource("R558"), MsgBoxStyle.Critical)
                                Exit Do
                            End If
                            ' The variable is checked first, then the map-type icon is chosen from
                            ' whatever type_carte an earlier line set.
                            CocherVariableCouleur(macroparam)
                            SelectIconTypeCarte(type_carte)

                        Case "DISCRET", "CLASSIF", "EINSTUFUNG"
                            SelectIconDiscret(macroparam)

                        Case "NOMBRECLASSES", "CLASSESNUMBER", "NUMEROCLASES", "NUMEROCLASSES", "KLASSENNUMMER", "NUMEROCLASSI", "NUMARCLASE"
                            ' The class count reaches NumericUpDown1 by implicit conversion before
                            ' ActiverNombreClassesMacro gets the same text.
                            Fform1.NumericUpDown1.Value = macroparam
                            ActiverNombreClassesMacro(macroparam)

                        Case "ZEROMANQUANT", "ZEROMISSING", "CEROFALTA", "ZEROFALTA", "NULLFEHLT", "ZEROMANCANTE", "ZEROLIPSESTE"
                            ' The text is compared with 0 and 1 by numeric conversion: "1" checks
                            ' CheckBox35, "0" unchecks it, other numbers leave it as it is, and
                            ' non-numeric text throws into the Catch.
                            Select Case macroparam
                                Case 0
                                    Fform1.CheckBox35.Checked = False
                                Case 1
                                    Fform1.CheckBox35.Checked = True
                            End Select

                        Case "BORNES", "CLASSESBOUNDS", "LIMITESCLASES", "LIMITESCLASSES", "KLASSENGRENZEN", "LIMITICLASSI", "LIMITECLASE"
                            ' Bounds are kept in BornesMacro, which is cleared at the end of the
                            ' run, applied, and the map is redrawn on screen before the
                            ' discretisation-specific buttons are handled.
                            BornesMacro = macroparam
                            AffecterBornesMacro(macroparam)
                            DistribuerCartes("Ecran", 1)
                            ' TypeDiscret 7 also gets Button32 focused and clicked; types 6 and 7
                            ' both refresh their button background through GererFondBoutonDiscret.
                            If TypeDiscret = 7 Then
                                Fform1.Button32.Focus()
                                Fform1.Button32.PerformClick()
                            End If
                            If TypeDiscret = 6 Then GererFondBoutonDiscret(6)
                            If TypeDiscret = 7 Then GererFondBoutonDiscret(7)


                        Case "COULEURS", "COLORS", "COLORES", "FARBEN", "COLORI", "CULORI"
                            SelectBtnCouleur(macroparam)

                        Case "INVERSIONCOULEURS", "COLORSINVERSION", "INVERSIONCOLORES", "INVERSAOCOLORES", "FARBENINVERSION", "INVERSIONECOLORI", "INVERSIUNECULORI"
                            If macroparam = "1" Then
                                Fform1.CheckBox1.Checked = True
                            Else
                                Fform1.CheckBox1.Checked = False
                            End If

                        Case "TRAMES", "PATTERNS", "TRAMAS", "FLACHENMUSTER", "TRATTEGGI", "HASURI"
                            ChoixTrame(macroparam)


                        Case "BORNEDIVERGENCE", "DIVERGENCEBOUND", "LIMITEDIVERGENCIA", "DIVERGENZGRENZE", "LIMITEDIVERGENZA", "LIMITADIVERGENTA"
                            BorneDivergence(macroparam)

                        Case "GRAPHE", "GRAPH", "GRAFO", "GRAFIK", "GRAF"
                            ' GRAPHE drives CheckBox25 and CheckBox26 together: "1" checks both,
                            ' anything else unchecks both.
                            If macroparam = "1" Then
                                Fform1.CheckBox25.Checked = True
                            Else
                                Fform1.CheckBox25.Checked = False
                            End If
                            If macroparam = "1" Then
                                Fform1.CheckBox26.Checked = True
                            Else
                                Fform1.CheckBox26.Checked = False
                            End If
                        Case "AUTOCOR", "AUTOKOR"
                            If macroparam = "1" Then
                                Fform1.CheckBox19.Checked = True
                            Else
                                Fform1.CheckBox19.Checked = False
                            End If
                        Case "MODALCOULEUR", "MODALCOLOR", "MODALFARBE", "MODALCOLORE", "MODALCULOARE"
                            AffecterCouleursModales(macroparam)

                        Case "NFILTRES", "NFILTERS", "NFILTROS", "NFILTER", "NFILTRI", "NFILTRE"
                            ' Val reads only the leading number, so empty or non-numeric text
                            ' gives 0 and skips the click; DoEvents then lets the form handle the
                            ' click before the next command runs.
                            If Val(macroparam) > 0 Then
                                Fform1.Button94.PerformClick()
                            End If
                            Application.DoEvents()


                        Case "FILTRE", "FILTER", "FILTRO", "FILTRU"
                            CocherFiltre(macroparam)

                        Case "ORDREMODAL", "MODALORDER", "ORDENMODAL", "ORDEMMODAL", "MODALEREIHENFOLGE", "ORDINEMODAL"
                            ' Numeric comparison: "0" clicks RadioButton65, any other number
                            ' clicks RadioButton66, and non-numeric text throws into the Catch.
                            If macroparam = 0 Then
                                Fform1.RadioButton65.PerformClick()
                            Else
                                Fform1.RadioButton66.PerformClick()
                            End If

                        Case "FICHIERCOULEURSMOD", "MODCOLORFILE", "ARCHIVOCOLORMOD", "ARQUIVOCORMOD", "MODFARBDATEI", "FILECOLORIMOD", "FISIERCULORIMOD"
                            ' "0#0" goes back to RadioButton68 and clears the discrete colour file
                            ' and both of its flags.
                            If macroparam = "0#0" Then
                                Fform1.RadioButton68.PerformClick()
                                FichierCouleursDiscretes = ""
                                SelectionFeuilleCouleursDiscretes = False
                                YaNouvelleGammeCouleursDiscretes = False
                            Else
                                ' Otherwise the parameter is "file#sheet": "couleurs.xls#Feuil1"
                                ' gives file "couleurs.xls" and sheet "Feuil1". A parameter
                                ' without "#" changes nothing.
                                posdiese = InStr(1, macroparam, "#")
                                If posdiese > 0 Then
                                    ' il y a une feuille
                                    FichierCouleursDiscretes = Mid(macroparam, 1, posdiese - 1)
                                    NomFeuilleCouleursModal = Mid(macroparam, posdiese + 1)
                                    SelectionFeuilleCouleursDiscretes = True
                                    YaNouvelleGammeCouleursDiscretes = True
                                    OuvrirFichierCouleursDiscretesMacro()
                                    ' The flag is set True before
                                    ' OuvrirFichierCouleursDiscretesMacro and tested after it, so
                                    ' RadioButton67 is clicked only if the call left it True.
                                    If YaNouvelleGammeCouleursDiscretes Then
                                        Fform1.RadioButton67.PerformClick()
                                    End If
                                End If

                            End If

                        ' Accepted with no action, so weight-variable lines do not trigger the
                        ' unknown-command warning.
                        Case "VARPOIDS", "WEIGHTVAR", "VARPESO", "VARGEWICHT", "VARPONDERE"

                        Case "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI"
                            type_carte = "CERCLES"
                        ' The grid variant keeps its own type name for SelectIconTypeCarte, but
                        ' ENREGISTRERCARTE saves it as CERCLES.
                        Case "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"
                            type_carte = "DENSITEPOINTSGRILLE"
                        Case "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE"
                            type_carte = "CERCLES_COLORES"
                        Case "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII"
                            type_carte = "LIGNES"
                        Case "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE"
                            type_carte = "LIGNES_COLOREES"
                        Case "VARSYMBOLES", "SYMBOLSVAR", "VARSIMBOLOS", "VARSYMBOLE", "VARSIMBOLI", "VARSIMBOLURI"
                            ' The same three parameter forms as VARCOULEURS, feeding the symbol
                            ' series state and interm_commande instead of the colour variable.
                            Select Case UCase(macroparam)
                                Case "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"
                                    ToutesVarCercles(macroparam, premiere_carte_cercle_variable, serie_variables_cercles, interm_commande, YaSerieMacro)
                                    If macroparam = "" Then Exit Do

                                Case Else
                                    pospoint = CompterDieseMacro(macroparam)
                                    If pospoint = 1 Then
                                        posdiese = InStr(1, macroparam, "#")
                                        ' When CompterDieseMacro counts one "#", its position goes
                                        ' to IntervalVarCercles and Exit Select skips the list
                                        ' check.
                                        IntervalVarCercles(posdiese, macroparam, premiere_carte_cercle_variable, serie_variables_cercles, interm_commande, YaSerieMacro)
                                        If macroparam = "" Then Exit Do
                                        Exit Select
                                    End If
                                    pospoint = CompterETmacro(macroparam)
                                    If pospoint >= 1 Then
                                        SerieVarCercles(pospoint, macroparam, premiere_carte_cercle_variable, serie_variables_cercles, interm_commande, YaSerieMacro)
                                        ' Like YaSerieCouleurs, this flag is set only by the list
                                        ' form.
                                        YaSerieCercles = True
                                        If macroparam = "" Then Exit Do
                                    End If
                            End Select

                            ' interm_commande keeps the uppercased symbol variable name, which
                            ' ENREGISTRERCARTE passes for every map type that draws symbols.
                            interm_commande = UCase(macroparam)
                            Dim NombreItem As Long = Fform1.ListBox4.Items.Count
                            YaSymboleDefini = False
                            For index = 0 To NombreItem - 1
                                ' The ListBox4 lookup trims and uppercases both sides, so " Pop "
                                ' matches "POP"; an unknown name shows an error and ends the pass
                                ' through Exit Do.
                                If Trim(UCase(macroparam)) = Trim(UCase(Fform1.ListBox4.Items.Item(index).ToString)) Then
                                    YaSymboleDefini = True
                                End If
                            Next
                            If YaSymboleDefini = False Then
                                MsgBox(RechercheResource("R732") + macroparam + RechercheResource("R736") + vbCrLf + vbCrLf + RechercheResource("R734") + vbCrLf + RechercheResource("R737") + vbCrLf + vbCrLf + RechercheResource("R558"), MsgBoxStyle.Critical)
                                Exit Do
                            End If
                            CocherVariableCercles(macroparam)
                            SelectIconTypeCarte(type_carte)

                        Case "CARTEIDENT", "IDENTMAP", "MAPAIDENT", "IDENTKARTE", "MAPPAIDENT", "HARTAIDENT"
                            CocherCarteIdent(macroparam)
                        Case "CERCLE", "CIRCLE", "CIRCULO", "KREIS", "CERCHIO", "CERC"
                            Fform1.RadioButton51.Checked = True

                        Case "SPHERE", "SPHÈRE", "ESFERA", "KUGEL", "SFERA"
                            ' Numeric comparison: 1 selects RadioButton52, any other number
                            ' selects RadioButton51, the button CERCLE also selects, and
                            ' non-numeric text throws into the Catch.
                            If macroparam = 1 Then
                                Fform1.RadioButton52.Checked = True
                            Else
                                Fform1.RadioButton51.Checked = True
                            End If

                        Case "RAYONCERCLEMAX", "MAXCIRCLERADIUS", "RAYOCIRCULOMAX", "RAIOCIRCULOMAX", "MAXKREISRADIUS", "RAGGIOCERCHIOMAX", "RAZACERCMAX"
                            ' Commas become dots because Val only reads "." as a decimal point:
                            ' "12,5" becomes "12.5" and gives 12.5, while Val("12,5") would stop
                            ' at the comma and give 12.
                            macroparam = Replace(macroparam, ",", ".")
                            macrovaleur = Val(macroparam)
                            Fform1.NumericUpDown3.Value = macrovaleur

                        ' Line thickness shares NumericUpDown3 with the maximum circle radius, so
                        ' whichever line comes last sets the value.
                        Case "EPAISSEURLIGNEMAX", "MAXLINETHICKNESS", "ESPESORLINEAMAX", "ESPESSURALINHAMAX", "MAXLINIEDICKE", "SPESSORELINEAMAX", "GROSIMELINIEMAX"
                            macroparam = Replace(macroparam, ",", ".")
                            macrovaleur = Val(macroparam)
                            Fform1.NumericUpDown3.Value = macrovaleur


                        Case "VALEURCERCLEVIDE", "EMPTYCIRCLEVALUE", "VALORCIRCULOVACIO", "VALORCIRCULOVAZIO", "LEERERKREISWERT", "VALORECERCHIOVUOTO", "VALOARECERCGOL"
                            ValeurCercleVide(macroparam)

                        Case "VALEURCERCLEMAX", "MAXCIRCLEVALUE", "VALORCIRCULOMAX", "MAXKREISWERT", "VALORECERCHIOMAX", "VALOARECERCMAX"
                            ValeurCercleMax(macroparam)

                        Case "VALEURLIGNEMAX", "MAXLINEVALUE", "VALORLINEAMAX", "VALORLINHAMAX", "MAXLINIEWERT", "VALORELINEAMAX", "VALOARELINIEMAX"
                            ' Line values reuse ValeurCercleMax, and line colour below reuses
                            ' CouleurCirc.
                            ValeurCercleMax(macroparam)

                        Case "COULEURDISC", "DISKCOLOR", "COLORDISCO", "SCHEIBENFARBE", "COLOREDISCO", "CULOAREDISC"
                            CouleurDisc(macroparam)
                        Case "COULEURCIRC", "CIRCUMCOLOR", "COLORCIRCUM", "KREISUMFANGSFARBE", "COLORECIRCON", "CULOARECIRCUMF"
                            CouleurCirc(macroparam)
                        Case "COULEURLIGNE", "LINECOLOR", "COLORLINEA", "COLORLINHA", "LINIENFARBE", "COLORELINEA", "CULOARELINIE"
                            CouleurCirc(macroparam)

                        Case "VALEURSLEGENDE", "LEGENDVALUES", "VALORESLEGENDA", "LEGENDENWERTE", "VALORILEGENDA"
                            ValeursCerclesLegende(macroparam)

                        Case "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE"
                            type_carte = "NUAGES"
                        Case "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI", "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE"
                            type_carte = "NUAGES_COLORES"
                        Case "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"
                            type_carte = "DENSITEPOINTSCOLORGRILLE"

                        Case "VALEURPOINT", "POINTVALUE", "VALORPUNTO", "VALORPONTO", "PUNKTWERT", "VALOREPUNTO", "VALOAREPUNCT"
                            ' Point value and point count each fill their own text box, then click
                            ' the same Button4.
                            Fform1.TextBox2.Text = macroparam
                            Fform1.Button4.PerformClick()
                        Case "NOMBREPOINTS", "POINTSNUMBER", "NUMEROPUNTOS", "NUMEROPONTOS", "PUNKTANZAHL", "NUMEROPUNTI", "NUMARPUNCTE"
                            Fform1.TextBox1.Text = macroparam
                            Fform1.Button4.PerformClick()
                        Case "TAILLEPOINT", "POINTSIZE", "TAMANOPUNTO", "TAMANHOPONTO", "PUNKTGROSSE", "DIMENSIONEPUNTO", "DIMENSIUNEPUNCT"
                            ' Point size uses the same comma-to-dot conversion as the circle
                            ' radius.
                            macroparam = Replace(macroparam, ",", ".")
                            macrovaleur = Val(macroparam)
                            Fform1.NumericUpDown4.Value = macrovaleur
                        Case "COULEURPOINT", "POINTCOLOR", "COLORPUNTO", "COLORPONTO", "PUNKTFARBE", "COLOREPUNTO", "CULOAREPUNCT"
                            CouleurPoints(macroparam)
                        Case "COULEURFOND", "MAPFILLCOLOR", "COLORFONDO", "COLORFUNDO", "HINTERGRUNDFARBE", "COLORESFONDO", "CULOAREFOND"
                            CouleurFond(macroparam)
                        Case "HABILLAGE", "DRESSING", "REVESTIMIENTO", "REVESTIMENTO", "VORDERGRUND", "CONTORNIAGGIUNTIVI", "CONTURURISUPLIMENTARE"
                            CalqueHabillage(macroparam)
                        Case "COULEURSURFACEHABILLAGE", "DRESSINGFILLCOLOR", "COLORREVESTIMIENTO", "COLORREVESTIMENTO", "VORDERGRUNDFARBE", "COLORESFONDOCONTORNIAGGIUNTIVI", "CULOAREFONDCONTURURISUPLIMENTARE"
                            CoulSurfHabillage(macroparam)
                        Case "CONTOURS", "CONTORNOS", "KONTUREN", "CONTORNI", "CONTURURI"
                            If macroparam = "1" Then
                                Fform1.CheckBox3.Checked = True
                            Else
                                Fform1.CheckBox3.Checked = False
                            End If
                        Case "ENREGISTRERCARTE", "SAVEMAP", "GRABARMAPA", "GRAVARMAPA", "KARTESPEICHERN", "SALVAMAPPA", "SALVAREHARTA"

                            If NumCarteQuadrant >= 0 Then ' on affiche temporairement la carte pour ne pas avoir la carte sélectionnée

                                Dim numencours As Object
                                ' NumCarteQuadrant is set to 0 only for this redraw and restored
                                ' right after, so the CADRE count survives the save.
                                numencours = NumCarteQuadrant
                                NumCarteQuadrant = 0
                                DistribuerCartes("Ecran", 1)
                                NumCarteQuadrant = numencours

                            End If

                            ' Colour-only maps pass variable_sur_carto, symbol-only maps pass
                            ' interm_commande, and combined maps pass both. YaSerieMacro and
                            ' nombre_cartes_macro also go to EnregistrerCarteMacro, so a series
                            ' can save one map per pass. With no type set, nothing is saved.
                            Select Case type_carte
                                Case "CHORO"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, variable_sur_carto, "", nombre_cartes_macro)
                                Case "CERCLES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, "", interm_commande, nombre_cartes_macro)
                                Case "DENSITEPOINTSGRILLE"
                                    ' Grid variants are saved under the base type:
                                    ' DENSITEPOINTSGRILLE as CERCLES, and DENSITEPOINTSCOLORGRILLE
                                    ' as CERCLES_COLORES.
                                    EnregistrerCarteMacro("CERCLES", macroparam, YaSerieMacro, "", interm_commande, nombre_cartes_macro)
                                Case "CERCLES_COLORES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, variable_sur_carto, interm_commande, nombre_cartes_macro)
                                Case "DENSITEPOINTSCOLORGRILLE"
                                    EnregistrerCarteMacro("CERCLES_COLORES", macroparam, YaSerieMacro, variable_sur_carto, interm_commande, nombre_cartes_macro)
                                Case "CHORO_CERCLES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, variable_sur_carto, interm_commande, nombre_cartes_macro)
                                Case "NUAGES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, "", interm_commande, nombre_cartes_macro)
                                Case "NUAGES_COLORES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, variable_sur_carto, interm_commande, nombre_cartes_macro)
                                Case "LIGNES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, "", interm_commande, nombre_cartes_macro)
                                Case "LIGNES_COLOREES"
                                    EnregistrerCarteMacro(type_carte, macroparam, YaSerieMacro, variable_sur_carto, interm_commande, nombre_cartes_macro)
                            End Select

                        Case "CADRE", "FRAME", "CUADRO", "QUADRO", "RAHMEN", "RAMA"
                            ' Frames 1 to 4 click RadioButton44 to RadioButton47; every CADRE
                            ' line, even with another value, sets YaQuadrant and adds one to
                            ' NumCarteQuadrant.
                            Select Case macroparam
                                Case "1"
                                    Fform1.RadioButton44.PerformClick()
                                Case "2"
                                    Fform1.RadioButton45.PerformClick()
                                Case "3"
                                    Fform1.RadioButton46.PerformClick()
                                Case "4"
                                    Fform1.RadioButton47.PerformClick()
                            End Select
                            YaQuadrant = True
                            NumCarteQuadrant += 1

                        Case Else
                            ' Unknown commands are reported by name but are not fatal; the run
                            ' goes on with the next line.
                            motligne = RechercheResource("R561")
                            motligne = motligne + vbCrLf & vbCrLf & macrocommande & vbCrLf & vbCrLf
                            motligne += RechercheResource("R562")
                            MsgBox(motligne, MsgBoxStyle.Exclamation)
                    End Select
                    ' DoEvents after each command lets the form repaint and process clicks raised
                    ' by PerformClick before the next line is read.
                    Application.DoEvents()

commande_suivant:
                Loop

ERREUR:
                ' Reached at end of file, by Exit Do or by GoTo; the reader is closed before the
                ' outer loop decides whether to read the file again for the next map.
                FileStreamMacro.Close()

            Loop Until YaSerieMacro = False


            ' Run state is cleared here on normal completion and again after the Try block.
            YaMacroEnCours = False
            BornesMacro = ""

            Fform1.Label79.Hide()

        Catch ex As Exception

            ' Any exception in either pass, such as a failed conversion, an unreadable file or a
            ' control rejecting a value, is reported with the last command read and the exception
            ' text, then End stops the application.
            Dim message As String
            Dim mess1, mess2, mess3 As String
            mess1 = RechercheResource("R567") + vbCrLf & vbCrLf
            mess2 = RechercheResource("R568") + " " + macrocommande + vbCrLf & vbCrLf
            mess3 = RechercheResource("Rdigit158")
            message = ex.Message + vbCrLf
            MsgBox(mess1 & mess2 & message & vbCrLf & mess3, vbCritical)
            End

        End Try

        ' When a CADRE line was seen, CreerTexteMacroMultiple writes one macro text per quadrant,
        ' quadrants 1 to 4 going to Macro19.txt through Macro22.txt.
        If YaQuadrant = True Then
            CreerTexteMacroMultiple("1", FichierMacro, "Macro19.txt")
            CreerTexteMacroMultiple("2", FichierMacro, "Macro20.txt")
            CreerTexteMacroMultiple("3", FichierMacro, "Macro21.txt")
            CreerTexteMacroMultiple("4", FichierMacro, "Macro22.txt")
        End If

        ' Shared flags are reset so the next macro starts without trace, pause, bounds or quadrant
        ' state.
        YaMacroEnCours = False
        BornesMacro = ""
        YaTraceMacro = False
        YaPauseMacro = False

        YaQuadrant = False
        NumCarteQuadrant = 0
    End Sub

End Module
