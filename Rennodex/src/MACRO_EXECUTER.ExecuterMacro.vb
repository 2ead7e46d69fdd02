' Runs a text macro that drives the main form's controls to build, show and save thematic maps. A
' first pass reads the header, then only the map-file and data-file commands, and stops once both
' files are open. The replay loop then rereads the file from the top and dispatches each command,
' which has synonyms in several languages, to form controls or helper routines. While a variable
' selector leaves VariablesDirectes True, the file is replayed once per pass and NumCarteMacro
' counts the passes until it exceeds the variable count for the current map type. Module-level
' flags are shared with other routines and reset at the end; fatal errors call End, except in
' multiple display.
Imports System.IO

Partial Module MACRO_EXECUTER

    ''' <summary>
    ''' Needs FichierMacro set to the macro path and Fform1 loaded. It returns normally on
    ''' completion, on a header mismatch, or after an error in multiple display; every other fatal
    ''' branch calls End and stops the whole process.
    ''' </summary>
    Public Sub ExecuterMacro()

        ' Frame slot set by the latest CADRE command, 1 to 4, or 0 when there is none; the Catch
        ' reads it to decide which frame picture to clear.
        Dim NumTypeQuadrant As Long = 0

        'Flags : variable trouvee dans fichier couleurs / symboles
        Dim VariableTrouveeDansFichierCouleurs As Boolean = False
        ' Result of looking up the VARSYMBOLES name in ListBox4; a False result shows an error and
        ' ends the line loop.
        Dim VariableTrouveeDansFichierSymboles As Boolean = False
        ' Set only when the colour variables came through the '&' series selector; the combined
        ' map types refuse to repeat unless this flag and the symbol flag are both True.
        Dim FlagVariablesCouleursDirecte As Boolean = False
        ' Symbol counterpart of the flag above, also set only by the '&' series selector.
        Dim FlagVariablesCerclesDirecte As Boolean = False

        ' These module-level values outlive a run, so they are reset before each one, with the
        ' lists whose selection sets the variables (in multiple display ResetMacro, which clears
        ' them, is skipped, and a variable still selected would not be chosen again).
        YaQuadrant = False
        NumVarSelectCouleur = 0
        NumVarSelectCercle = 0
        NumCarteQuadrant = 0
        Fform1.ListBox1.ClearSelected()
        Fform1.ListBox4.ClearSelected()

        ' Pause length for every line read after a PAUSE command; it starts at 1, and a PAUSE with
        ' no value sets it back to 1.
        Dim DureePauseMacro As Long = 1

        ' For each variable kind the selector routines receive the count, the list and the current
        ' name; the count limits the number of replays and the name is handed to the save command.
        Dim NomVariableIterationCouleurs As String = ""
        Dim NbVariablesCouleurs As Long = 0
        Dim ListeVarCouleurs As String = ""
        Dim NomVariableIterationCercles As String = ""
        Dim NbVariablesCercles As Long = 0
        Dim ListeVarCercles As String = ""

        FichierCarteMacro = ""

        Dim ParametreMacro As String = ""
        Dim TexteLigneMacro As String = ""
        Dim CommandeMacro As String = ""
        ' Canonical map type set by the last map-type command, always the first keyword of that
        ' command's group; the repeat check at lireLigneM and the save dispatch compare against
        ' these canonical values, and the value carries over from one pass to the next.
        Dim TypeCarteMacro As String = ""

        Dim NomFichierFondMacro As String = ""
        Dim NomFichierStatsMacro As String = ""

        ' Holds the header line for the check below; in the replay the header is read into it
        ' again only to be skipped.
        Dim CoupureLigneM As String
        Dim PosDiese As Long
        ' Result of the separator counts that choose between the interval selector and the series
        ' selector.
        Dim NumVarSelectMacro As Long
        ' dm holds a clamped discontinuity thickness, and dv a value parsed for circle radius,
        ' line thickness or point size.
        Dim dm As Double
        Dim dv As Double
        ' Pass number of the replay, starting at 1 and handed to every map save.
        Dim NumCarteMacro As Long
        ' True while the selected variables call for another pass; it is tested after each pass to
        ' jump back to lireLigneM.
        Dim VariablesDirectes As Boolean

        Dim TexteEnteErreurMacro As String
        Dim TexteEnteCommandeMacro As String
        Dim TexteAnnulerMacro As String
        Dim MessageErreurMacro As String

        ' Copies the macro path into the module-level name before the file is opened.
        NomFichierMacro = FichierMacro

        'Masquage de la PictureBox3, qui empeche parfois la visu de la barre d'etat
        'quand on utilise les macros
        Fform1.PictureBox3.Hide()

        ' Single display maximizes the main form; in multiple display the window state is left
        ' unchanged.
        If YaAffichageMultiple = False Then
            Fform1.WindowState = FormWindowState.Maximized
        End If

        'Lecture du fichier macro
        Try

            ' Opened with Encoding.Default, the platform's default encoding; the same reader field
            ' is reopened for every replay pass and closed at Lecture_fichier_macro_termine.
            FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)

            'Lecture de la premiere ligne du fichier ; normalement = MACRORENNODEX
            CoupureLigneM = LireLigneMacro(FileStreamMacro)

            'Pour eviter une erreur lors de l'affichage du fichier dans le textbox
            'et pour signaler la fin du fichier macro
            TexteEnteMacro = CoupureLigneM & vbCrLf

            'On deterge la ligne macro
            CoupureLigneM = NettoyerCMDMacro(CoupureLigneM)
            'puis on place en majuscule
            CoupureLigneM = Trim(UCase(CoupureLigneM))

            'On verifie la présence de l'en-tete macro
            If CoupureLigneM <> "MACRORENNODEX" And CoupureLigneM <> "RENNODEX" _
            And CoupureLigneM <> "MACRO" And CoupureLigneM <> "RENNODEXMACRO" Then
                ' Any other first line skips the whole macro: the stream is closed at the end
                ' label, VariablesDirectes is still False so nothing repeats, and only the final
                ' flag reset runs.
                GoTo Lecture_fichier_macro_termine
            End If

            ' In multiple display ResetMacro is skipped, and control enters the loop at the parse
            ' step before any line has been read there, so the first parse sees the line text
            ' still at its initial empty value.
            If YaAffichageMultiple = True Then GoTo lirevar

            'on supprime l'affichage precedent de stats et de fond
            ResetMacro()

            ' First pass: every command other than map and data file is ignored here, because this
            ' Select has no other cases; those commands run in the replay below.
            Do While Not FileStreamMacro.EndOfStream

                ' The header has already been consumed, so this reads the lines after it one per
                ' call.
                TexteLigneMacro = LireLigneMacro(FileStreamMacro)

                'Tue toutes les lignes de commentaires
                If CommentaireMacro(TexteLigneMacro) Then Continue Do

                ' In this first pass these flags hold whatever the module holds, because LISTE and
                ' PAUSE are acted on only in the replay; trace shows the line before the pause,
                ' and without trace only the pause applies.
                If YaTraceMacro And YaPauseMacro Then
                    AfficherTraceMacro(TexteLigneMacro)
                    PauseMacro(DureePauseMacro)
                End If

                If Not YaTraceMacro And YaPauseMacro Then
                    PauseMacro(DureePauseMacro)
                End If

lirevar:

                ' Fills CommandeMacro and ParametreMacro from the line; both are then compared
                ' against fixed upper-case keyword lists.
                ExtraireCommandeParametreLigneMacro(TexteLigneMacro, CommandeMacro, ParametreMacro)

                Select Case CommandeMacro

                    Case Is = "FOND", "MAPFILE", "ARCHIVOMAPA", "ARQUIVOMAPA", "KARTENDATEI", "MAPPAFILE", "FISIERHARTA"

                        ' Each map or data line is appended to TexteEnteMacro, even when the files
                        ' are already open.
                        TexteEnteMacro &= TexteLigneMacro & vbCrLf

                        ' Once both files are open, a further map line changes nothing beyond the
                        ' text above.
                        If YaFondEtStatsOuverts = True Then
                            Exit Select
                        End If

                        NomFichierFondMacro = ParametreMacro

                        ' The map name goes in with whatever data name is known so far, which is
                        ' still empty when the data line comes later in the file.
                        NomsFichiersFondEtStatsMacro(NomFichierFondMacro, NomFichierStatsMacro)

                        Form8.Label2.Text = ParametreMacro

                    Case Is = "STATIS", "DATAFILE", "ARCHIVODATOS", "ARQUIVODADOS", "DATENDATEI", "STATISTICIFILE", "FISIERDATE"

                        TexteEnteMacro &= TexteLigneMacro & vbCrLf

                        If YaFondEtStatsOuverts = False Then

                            'Traitement de la ligne precedente pour sortir le nom de fichier
                            NomFichierStatsMacro = ParametreMacro
                            ' Both names are passed again, so the pair is complete whichever of
                            ' the two lines comes first.
                            NomsFichiersFondEtStatsMacro(NomFichierFondMacro, NomFichierStatsMacro)

                            'Normalisation de la propriete FileName en debarassant le nom de toute info de couleur eventuelle
                            PosDiese = InStr(1, ParametreMacro, "#")
                            ' The label shows only the part before the first '#':
                            ' 'data.xls#Sheet1' displays 'data.xls', and a parameter with no '#'
                            ' is shown whole.
                            If PosDiese > 0 Then
                                TexteLigneMacro = Mid(ParametreMacro, 1, PosDiese - 1)
                            Else
                                'Au cas ou rien n'est repere, ce qui ne devrait pas arriver...
                                TexteLigneMacro = ParametreMacro
                            End If
                            Form8.Label4.Text = TexteLigneMacro

                        End If

                End Select

                ' Stops the first pass right after the line that completed the pair, so the rest
                ' of the file is left to the replay.
                If YaFondEtStatsOuverts = True Then
                    Exit Do
                End If

            Loop

            'Fermeture du fichier macro
            FileStreamMacro.Close()

            'On verifie que le fond et les stats sont bien charges
            If YaFondEtStatsOuverts = False Then
                ' Reaching the end of the file without both files open shows this message and ends
                ' the process, because no map can be built.
                TexteLigneMacro = RechercheResource("T0575")   'Soit stats soit fond
                TexteLigneMacro &= vbNewLine & vbNewLine
                TexteLigneMacro &= RechercheResource("T0487")
                MsgBox(TexteLigneMacro, MsgBoxStyle.Critical, "Rennodex")
                End
            End If

            'On decoche toutes les variables
            For Each CList As Object In Fform1.Panel4.Controls
                ' Late-bound assignment of CheckState.Unchecked (0) to each control's checked
                ' property, so every control in Panel4 must have that property or the exception
                ' reaches the Catch.
                CList.checked = CheckState.Unchecked
            Next

            ' Counters for the repeat check; the selector routines fill the two variable counts
            ' during the first replay.
            NbVariablesCouleurs = 0
            NbVariablesCercles = 0
            NumCarteMacro = 0
            VariablesDirectes = False

' Each pass adds 1 to NumCarteMacro, so the first replay runs with 1. TypeCarteMacro still holds
' the map type from the previous pass, and that type decides which counter ends the repeat. On the
' first pass it is still empty, so nothing here matches.
lireLigneM:

            NumCarteMacro += 1

            Select Case TypeCarteMacro

                ' A choropleth map repeats once per colour variable.
                Case Is = "CHORO"

                    Select Case NumCarteMacro

                        ' For example, with NbVariablesCouleurs = 3, passes 1 to 3 replay the file
                        ' and pass 4 jumps to the end.
                        Case Is > NbVariablesCouleurs

                            ' Clearing VariablesDirectes before the jump makes the test after the
                            ' loop fall through, which ends the repeats.
                            VariablesDirectes = False
                            GoTo Lecture_fichier_macro_termine

                        Case Is <= NbVariablesCouleurs

                    End Select

                ' Symbol-based types repeat once per symbol variable: with NbVariablesCercles = 2,
                ' pass 3 ends the run.
                Case Is = "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI",
                    "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI",
                    "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE",
                    "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII",
                    "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE",
                    "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"

                    Select Case NumCarteMacro

                        Case Is > NbVariablesCercles

                            VariablesDirectes = False
                            GoTo Lecture_fichier_macro_termine

                        Case Is <= NbVariablesCercles

                    End Select

                ' Combined types need both lists given as '&' series, the only selector that sets
                ' the two Directe flags, and with equal counts.
                Case Is = "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI",
                    "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE",
                    "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI",
                    "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE",
                    "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE",
                    "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"

                    If FlagVariablesCouleursDirecte And FlagVariablesCerclesDirecte Then

                        ' For example, 3 colour variables and 2 symbol variables cannot be paired,
                        ' so the error below is shown and the process ends.
                        If NbVariablesCercles = NbVariablesCouleurs Then

                            Select Case NumCarteMacro

                                Case Is > NbVariablesCercles

                                    VariablesDirectes = False
                                    GoTo Lecture_fichier_macro_termine

                                Case Is <= NbVariablesCercles

                                    'rien

                            End Select

                        Else

                            TexteLigneMacro = RechercheResource("T0577")      'Erreur de macro
                            TexteLigneMacro &= vbNewLine & vbNewLine
                            TexteLigneMacro &= RechercheResource("T0487")     'Voulez-vous quitter Rennodex ?
                            MsgBox(TexteLigneMacro, MsgBoxStyle.Critical, "Rennodex")
                            End

                        End If

                    Else

                        ' Reached when either list was chosen another way, for example with an ALL
                        ' keyword; the process ends.
                        TexteLigneMacro = RechercheResource("T0578")    'Erreur macro : combinaison de deux variables inexistante
                        TexteLigneMacro &= vbNewLine & vbNewLine
                        TexteLigneMacro &= RechercheResource("T0487")   'Voulez-vous quitter Rennodex ?
                        MsgBox(TexteLigneMacro, MsgBoxStyle.Critical, "Rennodex")
                        End

                    End If

            End Select

            'Ouverture du fichier macro
            FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)

            'Lecture de la premiere ligne du fichier ; normalement = MACRORENNODEX
            CoupureLigneM = LireLigneMacro(FileStreamMacro)

            'Boucle de lecture des lignes du fichier macro
            Do While Not FileStreamMacro.EndOfStream

                ' Each pass rereads the whole file after the header, so the commands run again in
                ' file order with the current pass number.
                TexteLigneMacro = LireLigneMacro(FileStreamMacro)

                ' Empty and comment lines jump past DoEvents straight to the next read.
                If TexteLigneMacro = "" Then GoTo nettoyage_LigneM_suivante

                'Tue toutes les lignes de commentaires
                If CommentaireMacro(TexteLigneMacro) Then GoTo nettoyage_LigneM_suivante

                ' From here on the flags reflect any LISTE or PAUSE commands read earlier in the
                ' file.
                If YaTraceMacro And YaPauseMacro Then
                    AfficherTraceMacro(TexteLigneMacro)
                    PauseMacro(DureePauseMacro)
                End If

                If Not YaTraceMacro And YaPauseMacro Then
                    PauseMacro(DureePauseMacro)
                End If

                ExtraireCommandeParametreLigneMacro(TexteLigneMacro, CommandeMacro, ParametreMacro)

                Select Case CommandeMacro

                    ' Header, map and data lines were handled in the first pass; listing them here
                    ' keeps them from reaching the unknown-command message.
                    Case Is = "MACRORENNODEX", "RENNODEX", "MACRO", "RENNODEXMACRO",
                        "FOND", "MAPFILE", "ARCHIVOMAPA", "ARQUIVOMAPA", "KARTENDATEI", "MAPPAFILE", "FISIERHARTA",
                        "STATIS", "DATAFILE", "ARCHIVODATOS", "ARQUIVODADOS", "DATENDATEI", "STATISTICIFILE", "FISIERDATE"

                        'Deja traite a la premiere lecture

                    Case Is = "DIMGRILLE", "GRIDSIZE", "TAMCUADRI", "TAMGRADE", "GITTERSGROSSE", "DIMGRIGLIA", "DIMGRILA"

                        ' The text is converted implicitly to Decimal; non-numeric text, or a
                        ' value outside the control's Minimum to Maximum range, throws and ends in
                        ' the Catch.
                        Fform1.NumericUpDown23.Value = ParametreMacro

                    Case Is = "LISTE", "LIST", "LISTA"

                        ' Only '1' turns tracing on; any other value, including empty, turns it
                        ' off.
                        If UCase(ParametreMacro) = "1" Then
                            YaTraceMacro = True
                        Else
                            YaTraceMacro = False
                        End If

                    Case Is = "PAUSE", "PAUSA", "PAUZA"

                        YaPauseMacro = True

                        If ParametreMacro = "" Then
                            ParametreMacro = "1"
                        End If

                        ' Non-numeric text makes CLng throw, which ends in the Catch.
                        DureePauseMacro = CLng(ParametreMacro)

                    Case Is = "RESETMACRO"

                        ' Runs the same reset as the first pass, at the point the macro chooses,
                        ' and again on every replay pass.
                        ResetMacro()

                    Case Is = "CHORO"

                        ' Map-type commands only record the type; it takes effect when a later
                        ' variable command calls ClicIconeTypeCarteMacro, so the type line must
                        ' come before its variable line.
                        TypeCarteMacro = "CHORO"

                    Case Is = "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI"

                        TypeCarteMacro = "CHORO_CERCLES"

                    Case Is = "VARCOULEURS", "COLORSVAR", "VARCOLORES", "VARFARBEN", "VARCOLORI", "VARCULORI"

                        ' Three selector forms are handled: an ALL keyword, one '#' for an
                        ' interval, or '&' for a series; any other text falls through as a single
                        ' variable name.
                        Select Case UCase(ParametreMacro)

                            Case Is = "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"

                                ' The parameter is tested again after the call, and if it is empty
                                ' the line loop ends for this pass.
                                SelectToutesVariablesCouleursMacro(ParametreMacro, NbVariablesCouleurs, ListeVarCouleurs, NomVariableIterationCouleurs, VariablesDirectes)

                                If ParametreMacro = "" Then
                                    Exit Do
                                End If

                            Case Else

                                'Selecteur d'intervalle de variables
                                NumVarSelectMacro = CompterDieseMacro(ParametreMacro)
                                ' Example: 'V3#V7' has its '#' at position 3, which is handed to
                                ' the interval selector.
                                If NumVarSelectMacro = 1 Then
                                    PosDiese = InStr(1, ParametreMacro, "#")
                                    If PosDiese > 0 Then
                                        SelectIntervalleVariableCouleursMacro(PosDiese, ParametreMacro, NbVariablesCouleurs, ListeVarCouleurs, NomVariableIterationCouleurs, VariablesDirectes)
                                        If ParametreMacro = "" Then
                                            Exit Do
                                        End If
                                        ' Exit Select leaves only the inner Select, skipping the
                                        ' series check; the parameter then goes through the name
                                        ' lookup below like the other forms.
                                        Exit Select
                                    End If
                                End If

                                'Selecteur de serie de variables
                                NumVarSelectMacro = CompterEtCommercialMacro(ParametreMacro)
                                ' A parameter containing '&' goes to the series selector, which
                                ' also marks the colour list as given directly for the
                                ' combined-map check.
                                If NumVarSelectMacro >= 1 Then
                                    SelectSerieVariablesCouleursMacro(NumVarSelectMacro, ParametreMacro, NbVariablesCouleurs, ListeVarCouleurs, NomVariableIterationCouleurs, VariablesDirectes)
                                    FlagVariablesCouleursDirecte = True
                                    If ParametreMacro = "" Then
                                        Exit Do
                                    End If
                                End If

                        End Select

                        ' Whatever the selector left in ParametreMacro is the variable for this
                        ' pass; it is kept for the save command and must match a ListBox1 item.
                        NomVariableIterationCouleurs = ParametreMacro

                        'Boucle de recherche du nom de la variable choisie dans la liste de variables
                        Dim nbl As Long = Fform1.ListBox1.Items.Count
                        VariableTrouveeDansFichierCouleurs = False

                        For k As Long = 0 To nbl - 1 Step 1

                            ' Case-insensitive exact match without trimming; scanning continues
                            ' after a hit, so duplicate items do not change the result.
                            If UCase(ParametreMacro) = UCase(Fform1.ListBox1.Items.Item(k).ToString) Then
                                VariableTrouveeDansFichierCouleurs = True
                            End If

                        Next

                        ' An unknown name shows the message, selects RadioButton48 and leaves the
                        ' line loop; the jump after the loop still follows VariablesDirectes.
                        If VariableTrouveeDansFichierCouleurs = False Then
                            MsgBox(RechercheResource("T0719") & ParametreMacro & RechercheResource("T0720") &
                                vbCrLf & vbCrLf & RechercheResource("T0721") & vbCrLf & RechercheResource("T0722") & vbCrLf & vbCrLf _
                                & RechercheResource("T0570"), MsgBoxStyle.Critical, "Rennodex")
                            Fform1.RadioButton48.PerformClick()  'Clic sur le bouton radio SansRef
                            Exit Do
                        End If

                        SelectVariableCouleurMacro(ParametreMacro)

                        ' Uses the map type recorded so far, so a type line placed after this one
                        ' does not affect the icon chosen here.
                        ClicIconeTypeCarteMacro(TypeCarteMacro)

                    Case Is = "DISCRET", "CLASSIF", "EINSTUFUNG"

                        ClicIconDiscretisationMacro(ParametreMacro)

                    Case Is = "NOMBRECLASSES", "CLASSESNUMBER", "NUMEROCLASES", "NUMEROCLASSES", "KLASSENNUMMER", "NUMEROCLASSI", "NUMARCLASE"

                        ' The control is set first, then ActiverNombreClassesMacro gets the same
                        ' text; non-numeric or out-of-range text throws to the Catch.
                        Fform1.NumericUpDown1.Value = ParametreMacro
                        ActiverNombreClassesMacro(ParametreMacro)

                    Case Is = "ZEROMANQUANT", "ZEROMISSING", "CEROFALTA", "ZEROFALTA", "NULLFEHLT", "ZEROMANCANTE", "ZEROLIPSESTE"

                        ' The text is compared as a number: 0 and 1 set the box, other numbers
                        ' leave it unchanged, and non-numeric text fails the conversion and goes
                        ' to the Catch.
                        Select Case ParametreMacro

                            Case Is = 0

                                Fform1.CheckBox35.Checked = False

                            Case Is = 1

                                Fform1.CheckBox35.Checked = True

                        End Select

                    Case Is = "BORNES", "CLASSESBOUNDS", "LIMITESCLASES", "LIMITESCLASSES", "KLASSENGRENZEN", "LIMITICLASSI", "LIMITECLASE"

                        ' Kept in module state for the routines called below, and cleared when the
                        ' run ends.
                        BornesMacro = ParametreMacro

                        AffecterBornesMacro(ParametreMacro)

                        ' The map is redrawn on screen with the new bounds before the
                        ' discretisation button states are refreshed.
                        DistribuerCartes("Ecran", 1)

                        ' For TypeDiscret 7, Button32 is focused and clicked before the background
                        ' refresh; for 6 only the refresh runs.
                        If TypeDiscret = 7 Then
                            Fform1.Button32.Focus()
                            Fform1.Button32.PerformClick()
                        End If

                        If TypeDiscret = 6 Then
                            GererFondBoutonDiscret(6)
                        End If

                        If TypeDiscret = 7 Then
                            GererFondBoutonDiscret(7)
                        End If

                    Case Is = "COULEURS", "COLORS", "COLORES", "FARBEN", "COLORI", "CULORI"

                        ClicBoutonCouleurMacro(ParametreMacro)

                    Case Is = "INVERSIONCOULEURS", "COLORSINVERSION", "INVERSIONCOLORES", "INVERSAOCOLORES", "FARBENINVERSION", "INVERSIONECOLORI", "INVERSIUNECULORI"

                        ' Only '1' checks the box; anything else unchecks it, including empty
                        ' text.
                        If ParametreMacro = "1" Then
                            Fform1.CheckBox1.Checked = True
                        Else
                            Fform1.CheckBox1.Checked = False
                        End If

                    Case Is = "TRAMES", "PATTERNS", "TRAMAS", "FLACHENMUSTER", "TRATTEGGI", "HASURI"

                        ClicChoixTrameMacro(ParametreMacro)

                    Case Is = "BORNEDIVERGENCE", "DIVERGENCEBOUND", "LIMITEDIVERGENCIA", "DIVERGENZGRENZE",
                        "LIMITEDIVERGENZA", "LIMITADIVERGENTA"

                        ClicBorneDivergenceMacro(ParametreMacro)

                    Case Is = "GRAPHE", "GRAPH", "GRAFO", "GRAFIK", "GRAF"

                        ' Both graph boxes follow the same parameter.
                        If ParametreMacro = "1" Then
                            Fform1.CheckBox25.Checked = True
                        Else
                            Fform1.CheckBox25.Checked = False
                        End If

                        If ParametreMacro = "1" Then
                            Fform1.CheckBox26.Checked = True
                        Else
                            Fform1.CheckBox26.Checked = False
                        End If

                    Case Is = "AUTOCOR", "AUTOKOR"

                        If ParametreMacro = "1" Then
                            Fform1.CheckBox19.Checked = True
                        Else
                            Fform1.CheckBox19.Checked = False
                        End If

                    Case Is = "MODALCOULEUR", "MODALCOLOR", "MODALFARBE", "MODALCOLORE", "MODALCULOARE"

                        AffecterCouleursModalesMacro(ParametreMacro)

                    Case Is = "NFILTRES", "NFILTERS", "NFILTROS", "NFILTER", "NFILTRI", "NFILTRE"

                        ' Only whether Val gives a positive number matters, so Button94 is clicked
                        ' once whatever the count; text such as 'abc' gives 0 and nothing happens.
                        If Val(ParametreMacro) > 0 Then
                            Fform1.Button94.PerformClick()
                        End If

                        ' Lets the window process the messages queued by the click before the next
                        ' line runs.
                        Application.DoEvents()

                    Case Is = "FILTRE", "FILTER", "FILTRO", "FILTRU"

                        ClicFiltreModalitesDiscretesMacro(ParametreMacro)

                    Case Is = "ORDREMODAL", "MODALORDER", "ORDENMODAL", "ORDEMMODAL", "MODALEREIHENFOLGE", "ORDINEMODAL"

                        ' 0 selects RadioButton65 and any other number selects RadioButton66;
                        ' non-numeric text makes CDbl throw into the Catch.
                        If CDbl(ParametreMacro) = 0 Then
                            Fform1.RadioButton65.PerformClick()
                        Else
                            Fform1.RadioButton66.PerformClick()
                        End If

                    Case Is = "FICHIERCOULEURSMOD", "MODCOLORFILE", "ARCHIVOCOLORMOD", "ARQUIVOCORMOD", "MODFARBDATEI", "FILECOLORIMOD", "FISIERCULORIMOD"

                        ' '0#0' clears the modal colour file and both of its flags; any other
                        ' value is split at the first '#'.
                        If ParametreMacro = "0#0" Then

                            Fform1.RadioButton68.PerformClick()

                            FichierCouleursDiscretes = ""
                            SelectionFeuilleCouleursDiscretes = False
                            YaNouvelleGammeCouleursDiscretes = False
                        Else

                            PosDiese = InStr(1, ParametreMacro, "#")
                            If PosDiese > 0 Then
                                ' Example: 'colours.xls#Sheet2' gives file 'colours.xls' and sheet
                                ' 'Sheet2'; a parameter without '#' changes nothing at all.
                                FichierCouleursDiscretes = Mid(ParametreMacro, 1, PosDiese - 1)
                                NomFeuilleCouleursModal = Mid(ParametreMacro, PosDiese + 1)

                                SelectionFeuilleCouleursDiscretes = True
                                YaNouvelleGammeCouleursDiscretes = True

                                OuvrirFichierCouleursDiscretesMacro()

                                'Puis vérifier s'il y a de nouvelles gammes et les appliquer s'il y a lieu
                                If YaNouvelleGammeCouleursDiscretes = True Then

                                    ' RadioButton67 is clicked only if the flag is still True
                                    ' after the file has been opened.
                                    Fform1.RadioButton67.PerformClick()

                                End If

                            End If
                        End If

                    ' Accepted and ignored, so weight lines do not raise the unknown-command
                    ' message.
                    Case Is = "VARPOIDS", "WEIGHTVAR", "VARPESO", "VARGEWICHT", "VARPONDERE"

                        'rien

                    Case Is = "DISCONTINUITES", "DISCONTINUITIES", "DISCONTINUIDADES", "DESCONTINUIDADES", "DISKONTINUITATEN", "DISCONTINUITA", "DISCONTINUITATI"

                        ' '1' checks the box; '0' and any other number uncheck it.
                        Select Case ParametreMacro

                            Case Is = 0

                                Fform1.CheckBox41.Checked = False

                            Case Is = 1

                                Fform1.CheckBox41.Checked = True

                            Case Else

                                Fform1.CheckBox41.Checked = False

                        End Select

                    Case Is = "COULEURDISCONTINUITES", "DISCONTINUITIESCOLOUR", "COLORDISCONTINUIDADES", "CORDESCONTINUIDADES", "DISKONTINUITATENFARBE", "COLOREDISCONTINUITA", "CULOAREDISCONTINUITATI"

                        ClicBoutonRadioCouleursDiscontinuitesMacro(ParametreMacro)

                    Case Is = "VOIRCHOROPLETHE", "SEECHOROPLETH", "VERCHOROPLETICO", "SEHENCHOROPLETHEN", "VEDERCOROPLETA", "VADCOROPLETA"

                        ' Here the default is the opposite: only 0 unchecks, and every other
                        ' number checks.
                        Select Case ParametreMacro

                            Case Is = 0

                                Fform1.CheckBox42.Checked = False

                            Case Is = 1

                                Fform1.CheckBox42.Checked = True

                            Case Else

                                Fform1.CheckBox42.Checked = True

                        End Select

                    Case Is = "EPAISSEURDISCONTINUITESMAX", "MAXTHICKNESSDISCONTINUITIES", "GROSORDISCONTINUIDADESMAX",
                        "ESPESSURADISCONTINUIDADESMAX", "MAXDICKEDISKONTINUITÄTEN", "SPESSOREDISCONTINUITAMAX", "GROSIMEDISCONTINUITATIMAX"

                        ' Val reads the leading number and the result is clamped to 0..15: '20'
                        ' gives 15, while '-2' and empty text give 0.
                        dm = Val(ParametreMacro)

                        If dm <= 0 Then
                            dm = 0
                        End If

                        If dm > 15 Then
                            dm = 15
                        End If

                        Fform1.NumericUpDown25.Value = dm

                    Case Is = "EPAISSEURDISCONTINUITESMIN", "MINTHICKNESSDISCONTINUITIES", "GROSORDISCONTINUIDADESMIN",
                        "ESPESSURADISCONTINUIDADESMIN", "MINDICKEDISKONTINUITÄTEN", "SPESSOREDISCONTINUITAMIN", "GROSIMEDISCONTINUITATIMIN"

                        ' The minimum is at least 1 and never above the maximum already in
                        ' NumericUpDown25, so the maximum line should come first: with a maximum
                        ' of 4, a minimum of '6' gives 4. The Double is rounded when assigned to
                        ' the integer TrackBar value.
                        dm = Val(ParametreMacro)

                        If dm < 1 Then
                            dm = 1
                        End If

                        If Fform1.NumericUpDown25.Value < dm Then
                            dm = Fform1.NumericUpDown25.Value
                        End If

                        Fform1.TrackBar2.Value = dm

                    Case Is = "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI"

                        ' Records the type only, as for the other map-type commands.
                        TypeCarteMacro = "CERCLES"

                    Case Is = "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"

                        TypeCarteMacro = "DENSITEPOINTSGRILLE"

                    Case Is = "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATE"

                        TypeCarteMacro = "CERCLES_COLORES"

                    Case Is = "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII"

                        TypeCarteMacro = "LIGNES"

                    Case Is = "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE"

                        TypeCarteMacro = "LIGNES_COLOREES"

                    Case Is = "VARSYMBOLES", "SYMBOLSVAR", "VARSIMBOLOS", "VARSYMBOLE", "VARSIMBOLI", "VARSIMBOLURI"

                        Select Case UCase(ParametreMacro)

                            Case Is = "TOUTES", "ALL", "TODAS", "ALLE", "TUTTI", "TOATE"

                                ' Same contract as the colour selector: an empty parameter
                                ' afterwards ends this pass's line loop.
                                SelectToutesVariablesSymbolesMacro(ParametreMacro, NbVariablesCercles, ListeVarCercles, NomVariableIterationCercles, VariablesDirectes)

                                If ParametreMacro = "" Then
                                    Exit Do
                                End If

                            Case Else

                                'Selecteur d'intervalle de variables
                                NumVarSelectMacro = CompterDieseMacro(ParametreMacro)

                                If NumVarSelectMacro = 1 Then

                                    PosDiese = InStr(1, ParametreMacro, "#")

                                    SelectIntervalleVariableSymbolesMacro(PosDiese, ParametreMacro, NbVariablesCercles, ListeVarCercles, NomVariableIterationCercles, VariablesDirectes)

                                    If ParametreMacro = "" Then
                                        Exit Do
                                    End If

                                    Exit Select

                                End If

                                'Selecteur de serie de variables
                                NumVarSelectMacro = CompterEtCommercialMacro(ParametreMacro)
                                If NumVarSelectMacro >= 1 Then
                                    SelectSerieVariablesSymbolesMacro(NumVarSelectMacro, ParametreMacro, NbVariablesCercles, ListeVarCercles, NomVariableIterationCercles, VariablesDirectes)
                                    ' Marks the symbol list as given directly, the second
                                    ' condition the combined map types need.
                                    FlagVariablesCerclesDirecte = True
                                    If ParametreMacro = "" Then
                                        Exit Do
                                    End If
                                End If

                        End Select

                        ' The symbol name is stored upper-cased, while the colour name keeps its
                        ' case; both are handed to the save command.
                        NomVariableIterationCercles = UCase(ParametreMacro)

                        'Boucle de recherche du nom de la variable choisie dans la liste de variables
                        Dim nbs As Long = Fform1.ListBox4.Items.Count
                        VariableTrouveeDansFichierSymboles = False

                        For k As Long = 0 To nbs - 1 Step 1
                            ' Both sides are trimmed and upper-cased, so ' pop ' matches 'POP',
                            ' unlike the colour lookup, which does not trim.
                            If Trim(UCase(ParametreMacro)) = Trim(UCase(Fform1.ListBox4.Items.Item(k).ToString)) Then
                                VariableTrouveeDansFichierSymboles = True
                            End If
                        Next

                        If VariableTrouveeDansFichierSymboles = False Then
                            MsgBox(RechercheResource("T0719") & ParametreMacro & RechercheResource("T0723") &
                                vbCrLf & vbCrLf & RechercheResource("T0721") & vbCrLf & RechercheResource("T0724") _
                                & vbCrLf & vbCrLf & RechercheResource("T0570"), MsgBoxStyle.Critical, "Rennodex")
                            Fform1.RadioButton48.PerformClick()  'Clic sur le bouton radio SansRef
                            Exit Do
                        End If

                        SelectVariableSymboleMacro(ParametreMacro)

                        ' As for colours, the icon follows the map type recorded before this line.
                        ClicIconeTypeCarteMacro(TypeCarteMacro)

                    Case Is = "CARTEIDENT", "IDENTMAP", "MAPAIDENT", "IDENTKARTE", "MAPPAIDENT", "HARTAIDENT"

                        ClicCarteIdentifiantsMacro(ParametreMacro)

                    Case Is = "CERCLE", "CIRCLE", "CIRCULO", "KREIS", "CERCHIO", "CERC"

                        ' The parameter is ignored, and RadioButton51 is always selected.
                        Fform1.RadioButton51.Checked = True

                    Case Is = "SPHERE", "SPHÈRE", "ESFERA", "KUGEL", "SFERA"

                        ' Numeric comparison: 1 selects RadioButton52, other numbers select
                        ' RadioButton51, and non-numeric text throws to the Catch.
                        If ParametreMacro = 1 Then
                            Fform1.RadioButton52.Checked = True
                        Else
                            Fform1.RadioButton51.Checked = True
                        End If

                    Case Is = "RAYONCERCLEMAX", "MAXCIRCLERADIUS", "RAYOCIRCULOMAX", "RAIOCIRCULOMAX", "MAXKREISRADIUS", "RAGGIOCERCHIOMAX", "RAZACERCMAX"

                        ' Val accepts only '.' as the decimal point and stops at a comma, so '2,5'
                        ' is rewritten to give 2.5 instead of 2.
                        ParametreMacro = Replace(ParametreMacro, ",", ".")

                        dv = Val(ParametreMacro)
                        Fform1.NumericUpDown3.Value = dv

                    Case Is = "EPAISSEURLIGNEMAX", "MAXLINETHICKNESS", "ESPESORLINEAMAX", "ESPESSURALINHAMAX", "MAXLINIEDICKE", "SPESSORELINEAMAX", "GROSIMELINIEMAX"

                        ParametreMacro = Replace(ParametreMacro, ",", ".")

                        dv = Val(ParametreMacro)
                        ' Line thickness uses the same NumericUpDown3 as the circle radius, so
                        ' whichever of the two commands comes last wins.
                        Fform1.NumericUpDown3.Value = dv

                    Case Is = "VALEURCERCLEVIDE", "EMPTYCIRCLEVALUE", "VALORCIRCULOVACIO", "VALORCIRCULOVAZIO", "LEERERKREISWERT", "VALORECERCHIOVUOTO", "VALOARECERCGOL"

                        ClicValeurCercleVideMacro(ParametreMacro)

                    Case Is = "VALEURCERCLEMAX", "MAXCIRCLEVALUE", "VALORCIRCULOMAX", "MAXKREISWERT", "VALORECERCHIOMAX", "VALOARECERCMAX"

                        ClicValeurCercleMaxMacro(ParametreMacro)

                    Case Is = "VALEURLIGNEMAX", "MAXLINEVALUE", "VALORLINEAMAX", "VALORLINHAMAX", "MAXLINIEWERT", "VALORELINEAMAX", "VALOARELINIEMAX"

                        ' The maximum line value reuses the circle maximum handler.
                        ClicValeurCercleMaxMacro(ParametreMacro)

                    Case Is = "COULEURDISC", "DISKCOLOR", "COLORDISCO", "SCHEIBENFARBE", "COLOREDISCO", "CULOAREDISC"

                        ClicCouleurDisquesMacro(ParametreMacro)

                    Case Is = "COULEURCIRC", "CIRCUMCOLOR", "COLORCIRCUM", "KREISUMFANGSFARBE", "COLORECIRCON", "CULOARECIRCUMF"

                        ClicCouleurCirconferencesEtLignesMacro(ParametreMacro)

                    Case Is = "COULEURLIGNE", "LINECOLOR", "COLORLINEA", "COLORLINHA", "LINIENFARBE", "COLORELINEA", "CULOARELINIE"

                        ' Line colour shares the circumference handler.
                        ClicCouleurCirconferencesEtLignesMacro(ParametreMacro)

                    Case Is = "VALEURSLEGENDE", "LEGENDVALUES", "VALORESLEGENDA", "LEGENDENWERTE", "VALORILEGENDA"

                        ClicValeursCerclesLegendeMacro(ParametreMacro)

                    Case Is = "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY",
                            "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE"

                        ' The point-density keywords map to the same "NUAGES" type as clouds.
                        TypeCarteMacro = "NUAGES"

                    Case Is = "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATE", "NORI_COLORATI",
                            "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE"

                        TypeCarteMacro = "NUAGES_COLORES"

                    Case Is = "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"

                        TypeCarteMacro = "DENSITEPOINTSCOLORGRILLE"

                    Case Is = "VALEURPOINT", "POINTVALUE", "VALORPUNTO", "VALORPONTO", "PUNKTWERT", "VALOREPUNTO", "VALOAREPUNCT"

                        Fform1.TextBox2.Text = ParametreMacro
                        ' Each of the two point commands writes its own textbox and then clicks
                        ' Button4, so the button runs once per such line.
                        Fform1.Button4.PerformClick()

                    Case Is = "NOMBREPOINTS", "POINTSNUMBER", "NUMEROPUNTOS", "NUMEROPONTOS", "PUNKTANZAHL", "NUMEROPUNTI", "NUMARPUNCTE"

                        Fform1.TextBox1.Text = ParametreMacro
                        Fform1.Button4.PerformClick()

                    Case Is = "TAILLEPOINT", "POINTSIZE", "TAMANOPUNTO", "TAMANHOPONTO", "PUNKTGROSSE", "DIMENSIONEPUNTO", "DIMENSIUNEPUNCT"

                        ' Same comma-to-point rewrite as for the radius, so '1,5' sets 1.5.
                        ParametreMacro = Replace(ParametreMacro, ",", ".")

                        dv = Val(ParametreMacro)
                        Fform1.NumericUpDown4.Value = dv

                    Case Is = "COULEURPOINT", "POINTCOLOR", "COLORPUNTO", "COLORPONTO", "PUNKTFARBE", "COLOREPUNTO", "CULOAREPUNCT"

                        ClicCouleurPointsMacro(ParametreMacro)

                    Case Is = "COULEURFOND", "MAPFILLCOLOR", "COLORFONDO", "COLORFUNDO", "HINTERGRUNDFARBE", "COLORESFONDO", "CULOAREFOND"

                        ClicCouleurFondMacro(ParametreMacro)

                    Case Is = "HABILLAGE", "DRESSING", "REVESTIMIENTO", "REVESTIMENTO", "VORDERGRUND", "CONTORNIAGGIUNTIVI", "CONTURURISUPLIMENTARE"

                        ClicCalqueHabillageMacro(ParametreMacro)

                    Case Is = "COULEURSURFACEHABILLAGE", "DRESSINGFILLCOLOR", "COLORREVESTIMIENTO", "COLORREVESTIMENTO", "VORDERGRUNDFARBE", "COLORESFONDOCONTORNIAGGIUNTIVI", "CULOAREFONDCONTURURISUPLIMENTARE"

                        CouleurSurfaceHabillageMacro(ParametreMacro)

                    Case Is = "CONTOURS", "CONTORNOS", "KONTUREN", "CONTORNI", "CONTURURI"

                        If ParametreMacro = "1" Then
                            Fform1.CheckBox3.Checked = True
                        Else
                            Fform1.CheckBox3.Checked = False
                        End If

                    Case Is = "ENREGISTRERCARTE", "SAVEMAP", "GRABARMAPA", "GRAVARMAPA", "KARTESPEICHERN", "SALVAMAPPA", "SALVAREHARTA"

                        ' Zeroes the frame counter only while the screen is redrawn, then restores
                        ' it so later CADRE commands keep counting; the test holds for any
                        ' non-negative count.
                        If NumCarteQuadrant >= 0 Then
                            Dim num As Object = NumCarteQuadrant
                            NumCarteQuadrant = 0
                            DistribuerCartes("Ecran", 1)
                            NumCarteQuadrant = num
                        End If

                        ' Grid types are saved under their non-grid type, types without a colour
                        ' variable pass an empty colour name, and the current pass number goes
                        ' along; with no type set, nothing is saved.
                        Select Case TypeCarteMacro

                            Case Is = "CHORO"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, "", NumCarteMacro)

                            Case Is = "CERCLES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, "", NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "DENSITEPOINTSGRILLE"

                                EnregistrerCarteMacro("CERCLES", ParametreMacro, VariablesDirectes, "", NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "CERCLES_COLORES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "DENSITEPOINTSCOLORGRILLE"

                                EnregistrerCarteMacro("CERCLES_COLORES", ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "CHORO_CERCLES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "NUAGES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, "", NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "NUAGES_COLORES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "LIGNES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, "", NomVariableIterationCercles, NumCarteMacro)

                            Case Is = "LIGNES_COLOREES"

                                EnregistrerCarteMacro(TypeCarteMacro, ParametreMacro, VariablesDirectes, NomVariableIterationCouleurs, NomVariableIterationCercles, NumCarteMacro)

                        End Select

                    Case Is = "CADRE", "FRAME", "CUADRO", "QUADRO", "RAHMEN", "CADRUL"

                        ' Any value other than '1' to '4' leaves NumTypeQuadrant at 0 and clicks
                        ' nothing, but YaQuadrant and the frame count still change.
                        NumTypeQuadrant = 0

                        Select Case ParametreMacro

                            Case Is = "1"
                                Fform1.RadioButton44.PerformClick()
                                NumTypeQuadrant = 1
                            Case Is = "2"
                                Fform1.RadioButton45.PerformClick()
                                NumTypeQuadrant = 2
                            Case Is = "3"
                                Fform1.RadioButton46.PerformClick()
                                NumTypeQuadrant = 3
                            Case Is = "4"
                                Fform1.RadioButton47.PerformClick()
                                NumTypeQuadrant = 4

                        End Select

                        ' YaQuadrant makes the end of the run write the four per-frame macro files
                        ' after End Try.
                        YaQuadrant = True
                        NumCarteQuadrant += 1

                    Case Else

                        'Commande inconnue
                        TexteLigneMacro = RechercheResource("T0573")
                        ' An unknown command is reported with its name and skipped, and the loop
                        ' goes on with the next line.
                        TexteLigneMacro = TexteLigneMacro & vbCrLf & vbCrLf & CommandeMacro & vbCrLf & vbCrLf
                        TexteLigneMacro &= RechercheResource("T0574")
                        MsgBox(TexteLigneMacro, MsgBoxStyle.Exclamation, "Rennodex")

                End Select

                ' Lets the form repaint and handle queued messages after each executed command.
                Application.DoEvents()

nettoyage_LigneM_suivante:

            Loop

' Reached at end of file, by Exit Do, by a repeat check that ends the run, or by a bad header.
Lecture_fichier_macro_termine:

            'Fermeture du fichier macro
            FileStreamMacro.Close()

            ' While VariablesDirectes is True the file is replayed, and the next pass number is
            ' checked at lireLigneM against the variable count of the current map type.
            If VariablesDirectes = True Then GoTo lireLigneM

            YaMacroEnCours = False

            'On vide la variable d'entrée de bornes de classification
            BornesMacro = ""

            'On fait disparaitre le message de pause par macro
            Fform1.Label79.Hide()

        Catch ex As Exception

            TexteEnteErreurMacro = RechercheResource("T0579") & vbCrLf & vbCrLf
            ' The message names the command that was being processed when the exception occurred.
            TexteEnteCommandeMacro = RechercheResource("T0580") & " " & CommandeMacro & vbCrLf & vbCrLf
            TexteAnnulerMacro = RechercheResource("T1027")     'Annuler
            MessageErreurMacro = ex.Message & vbCrLf

            ' In multiple display the error is shown, the current frame's picture is cleared, and
            ' Exit Sub skips the cleanup after End Try, so YaMacroEnCours and the trace, pause and
            ' frame flags keep their values. Otherwise End terminates the process.
            Select Case YaAffichageMultiple

                Case True

                    MsgBox(TexteEnteErreurMacro & TexteEnteCommandeMacro & MessageErreurMacro, MsgBoxStyle.Critical, "Rennodex")

                    ' Example: after 'CADRE 3', 3 - 1 = 2 clears PictureBox21; with no frame
                    ' command the value is -1 and no picture is cleared.
                    Select Case NumTypeQuadrant - 1

                        Case 0
                            Fform1.PictureBox19.Image = Nothing
                        Case 1
                            Fform1.PictureBox20.Image = Nothing
                        Case 2
                            Fform1.PictureBox21.Image = Nothing
                        Case 3
                            Fform1.PictureBox22.Image = Nothing

                    End Select

                    Exit Sub

                Case False

                    ' Single display: the message adds the cancel text and the process ends.
                    MsgBox(TexteEnteErreurMacro & TexteEnteCommandeMacro & MessageErreurMacro & vbCrLf & TexteAnnulerMacro, MsgBoxStyle.Critical, "Rennodex")
                    End

            End Select

        End Try

        ' Writes one file per frame slot, 1 to 4, whose names carry the same numbers as
        ' PictureBox19 to PictureBox22 cleared on error.
        If YaQuadrant Then
            CreerTexteMacroMultiple("1", FichierMacro, "Macro19.txt")
            CreerTexteMacroMultiple("2", FichierMacro, "Macro20.txt")
            CreerTexteMacroMultiple("3", FichierMacro, "Macro21.txt")
            CreerTexteMacroMultiple("4", FichierMacro, "Macro22.txt")
        End If

        ' Module state is reset so the next run starts without trace, pause, frames or bounds;
        ' NumTypeQuadrant is local and needs no reset.
        YaMacroEnCours = False
        YaTraceMacro = False
        YaPauseMacro = False
        YaQuadrant = False
        BornesMacro = ""
        NumCarteQuadrant = 0

    End Sub

End Module
