' Writes the current map as an SVG file. EnregistrerCarteSVG chooses a tracer from
' TypeCarteEnCours. Each tracer picks the output path: Temp.svg in Inkscape mode, a user-chosen
' name, or the name stored for macro replay. It then opens the module-wide FileStreamAI writer and
' writes the prologue, a layer of region paths, the map dressing, the legend and a chart. The path
' returns through a ByRef string, and an empty string makes every caller stop. The text helpers
' write Inkscape-style text elements at given coordinates.
Partial Module SVG
    ''' <summary>
    ''' Each branch runs a tracer and exits if no file name came back. Most branches then write the
    ''' matching EcrireCMD record and, outside Inkscape mode, record a macro entry with the saved
    ''' path. Lissages, Huff, 3D and CerclesMultiples write neither.
    ''' </summary>
    Public Sub EnregistrerCarteSVG()
        ' Starts empty and is filled only through the tracers' ByRef argument. If it is still
        ' empty after the Select, for example on an unknown map type, the confirmation title below
        ' is skipped.
        Dim FichierCarteEnregistree As String = ""
        Select Case TypeCarteEnCours

            Case "Choro_VariableRapport"
                C1a_ChoroRapportSVGTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_Rapport() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Choro_VariableNominale"
                C2a_ChoroNominaleSVGTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_Nominale() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Cercles"
                C3a_CerclesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CERCLES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)
                ' When either checkbox is ticked, a table of names is saved next to the map, using
                ' the same file name.
                If Fform1.CheckBox34.Checked Or Fform1.CheckBox27.Checked Then EnregistrerTabloNOMS(FichierCarteEnregistree)

            Case "Choro+Cercles"
                ' Only a statistic typed "TypeRapport" takes the ratio tracer. Any other type is
                ' drawn as a nominal choropleth.
                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    C1a_ChoroRapportSVGTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                Else
                    C2a_ChoroNominaleSVGTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                End If
                ' Runs with the file name already set by the choropleth tracer. For
                ' "Choro+Cercles" that tracer leaves FileStreamAI open and omits the closing svg
                ' tag.
                C3a_CerclesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_CERCLES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "CerclesColores"
                C5a_CerclesColoresTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CERCLES_COLORES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Nuages"
                C6a_NuagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "NuagesColores"
                C7a_NuagesColoresTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES_COLORES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Lignes"
                C15a_LignesColoreesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            ' Uses the same tracer as "Lignes". The two cases differ only in the command record
            ' written afterwards.
            Case "LignesColorees"
                C15a_LignesColoreesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES_COLOREES() : If Not YaInkscape Then ENREGISTRER_CARTES_AI.EnregistrerMacroAuto(FichierCarteEnregistree)

            ' The window is restored and set to 1000 by 800 before tracing. "Huff" below does the
            ' same and shares this tracer.
            Case "Lissages" : Fform1.WindowState = FormWindowState.Normal : Fform1.Width = 1000 : Fform1.Height = 800
                C8a_LissagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "Huff" : Fform1.WindowState = FormWindowState.Normal : Fform1.Width = 1000 : Fform1.Height = 800
                C8a_LissagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "3D" : C10a_Lissages3DTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "CerclesMultiples" : C20a_CerclesMultiplesTracerSVG()
                If FichierCarteEnregistree = "" Then Exit Sub

        End Select
        ' DoEvents lets the title repaint before Sleep blocks the UI thread for 2 seconds. After
        ' that the title goes back to "Rennodex".
        System.Windows.Forms.Application.DoEvents()
        If FichierCarteEnregistree <> "" Then
            Fform1.Text = RechercheResource("R1049")
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(2000)
            Fform1.Text = "Rennodex"
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Draws a ratio-variable choropleth. Each CarteChoro entry becomes one closed path filled with
    ''' its precomputed colour. The dressing, legend and histogram follow, plus an optional
    ''' contiguity graph and discontinuity layer depending on map type and checkboxes.
    ''' </summary>
    Public Sub C1a_ChoroRapportSVGTracer(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)
        Dim SubDossier As String
        ' Inkscape mode always overwrites Temp.svg in the "Rennodex alias" folder under Documents.
        ' During macro replay the name stored by the first save is reused, so replay writes over
        ' the same file.
        If YaInkscape = True Then
            SubDossier = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            FichierCarteEnregistree = SubDossier & "\Rennodex alias\Temp.svg"
        Else
            If Not YaMacroEnCours Then
                ' An empty name from NommerFichierSVG returns before any file is opened. The
                ' caller sees the empty ByRef value and stops.
                FichierCarteEnregistree = NommerFichierSVG() : If FichierCarteEnregistree = "" Then Exit Sub
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If
        End If
        ' The StreamWriter constructor replaces any existing file at this path. The prologue,
        ' dressing and legend routines write through the same FileStreamAI.
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)
        EcrirePrologueSVG()
        Dim VarTitre As String = NomVarStatSansType(NumVarSelectCouleur)
        ' Opens an Inkscape layer whose label and id are both the colour variable's name. Each
        ' attribute goes on its own line.
        FileStreamAI.WriteLine("<g") : FileStreamAI.WriteLine("inkscape:Label=""" & VarTitre & """") : FileStreamAI.WriteLine("inkscape:groupmode=""layer""") : FileStreamAI.WriteLine("id=""" & VarTitre & """>")
        ' Starts at index 1, so element 0 of CarteChoro is never drawn.
        For i As Long = 1 To UBound(CarteChoro)
            With CarteChoro(i)
                Dim NbrePoint As Long = .NumCoordAI
                FileStreamAI.WriteLine("<path")
                Dim CouleurPostscriptSurfacehexa As String = .CouleurChoroSurfacePost : CouleurPostscriptSurfacehexa = CouleurHexaSVG(CouleurPostscriptSurfacehexa)
                Dim CouleurPostscriptContourhexa As String = .CouleurChoroContourPost : CouleurPostscriptContourhexa = CouleurHexaSVG(CouleurPostscriptContourhexa)
                Dim AA As String
                ' With CheckBox3 ticked, borders use the region's contour colour. Otherwise the
                ' stroke repeats the fill colour, so no separate border shows.
                If Fform1.CheckBox3.Checked = True Then
                    AA = "style=""fill:#" & CouleurPostscriptSurfacehexa & ";" : AA = AA & "fill-rule:evenodd;" : AA = AA & "stroke:#" & CouleurPostscriptContourhexa & ";"
                    AA = AA & "stroke-width:0.2px;" : AA = AA & "stroke-linecap:butt;" : AA = AA & "stroke-linejoin:miter;" : AA = AA & "stroke-opacity:1"""
                Else
                    AA = "style=""fill:#" & CouleurPostscriptSurfacehexa & ";" : AA = AA & "fill-rule:evenodd;" : AA = AA & "stroke:#" & CouleurPostscriptSurfacehexa & ";"
                    AA = AA & "stroke-width:0.2px;" : AA = AA & "stroke-linecap:butt;" : AA = AA & "stroke-linejoin:miter;" : AA = AA & "stroke-opacity:1"""
                End If
                FileStreamAI.WriteLine(AA)
                AA = "d="""
                ' Builds the path data as follows. It moves to point 0, draws lines to points 1
                ' through NbrePoint-1, returns to point 0 and closes with z. Values are rounded to
                ' 4 decimals and y goes through RetournerCoordYSVG. Str always uses a dot and puts
                ' a space before non-negative numbers, so 12.345678 becomes " 12.3457". With
                ' NbrePoint 1 the loop is skipped and the path runs from point 0 back to itself.
                AA = AA & "M " & Str(Math.Round(.CoordChoroAI(0).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).y, 4))) & " "
                For j As Long = 1 To NbrePoint - 1
                    AA = AA & "L " & Str(Math.Round(.CoordChoroAI(j).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).y, 4))) & " "
                Next j
                AA = AA & "L " & Str(Math.Round(.CoordChoroAI(0).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).y, 4))) & " " : AA = AA & "z """
                FileStreamAI.WriteLine(AA)
                Dim ValStatActuelle = .ValeurStatChoro
                ' -1.0E+99 marks a region with no value. Its comment gets resource R239 text
                ' instead of "[variable= value]".
                Dim commentaire As String = "" : If ValStatActuelle = -1.0E+99 Then commentaire = .IdenChoro & " " & .NomChoro & " " & RechercheResource("R239") Else commentaire = .IdenChoro & " " & .NomChoro & " [" & VarTitre & "= " & Str(Math.Round(ValStatActuelle, 4)) & "]"
                ' Escaping stops quotes, ampersands or angle brackets in region names from
                ' breaking the id attribute they are written into.
                commentaire = "    " & System.Security.SecurityElement.Escape(commentaire)
                ' The id carries the CarteChoro index and the region's description, so a region
                ' can be identified from the SVG editor's object list.
                FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & commentaire & """ />")
            End With
        Next i
        FileStreamAI.WriteLine("</g>")
        ' Writes the dressing, legend and histogram after the layer group is closed, so they sit
        ' outside the region layer.
        CarteHabillageSVG() : C1b_ChoroRapportSVGLegende() : C1d_ChoroRapportHistogrammeSVG()
        Select Case TypeCarteEnCours
            ' The contiguity graph is drawn only on a pure ratio map. Discontinuities, below, are
            ' also drawn for "Choro+Cercles".
            Case "Choro_VariableRapport" : If Fform1.CheckBox25.Checked = True Then C13a_ChoroGrapheContiguitesTracerSVG()
        End Select
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro+Cercles" : If Fform1.CheckBox41.Checked = True Then C1h_ChoroDiscontinuitesSVGTracer()
        End Select
        Select Case TypeCarteEnCours
            ' For "Choro+Cercles" the empty case leaves the file unterminated and open. In every
            ' other case the tag is closed and the stream released.
            Case "Choro+Cercles" : Case Else : FileStreamAI.WriteLine("</svg>") : FileStreamAI.Close()
        End Select
        Exit Sub
    End Sub
    ''' <summary>
    ''' Draws a nominal choropleth in the same layout as the ratio version. Only regions passing
    ''' IsFiltrer are drawn, and each region's comment names its category colour.
    ''' </summary>
    Public Sub C2a_ChoroNominaleSVGTracer(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)
        Dim BrushFillColor As New SolidBrush(Color.White), Resultsurface(138) As String
        ' Refreshes Panel1 and then walks its controls. Every odd-positioned control (1st, 3rd,
        ' 5th…) gives its background colour to the next Resultsurface slot. With six controls,
        ' slots 1 to 3 come from controls 1, 3 and 5. All three statements after Then belong to
        ' the If.
        Fform1.Panel1.Refresh() : Dim ContPan As Object = Fform1.Panel1.Controls : Dim Index As Double = 0, CtrPanFond As Long = 0
        For Each c As Object In ContPan
            Index = Index + 1
            If Index / 2 <> Int(Index / 2) Then CtrPanFond = CtrPanFond + 1 : BrushFillColor.Color = c.backcolor : Resultsurface(CtrPanFond) = CouleurSurfacesGdiToAI(BrushFillColor.Color)
        Next
        ' Slot 0 is always white, converted the same way.
        BrushFillColor.Color = Color.White : Resultsurface(0) = CouleurSurfacesGdiToAI(BrushFillColor.Color)
        Dim SubDossier As String
        If YaInkscape = True Then
            SubDossier = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            FichierCarteEnregistree = SubDossier & "\Rennodex alias\Temp.svg"
        Else
            If Not YaMacroEnCours Then
                FichierCarteEnregistree = NommerFichierSVG() : If FichierCarteEnregistree = "" Then Exit Sub
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If
        End If
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)
        EcrirePrologueSVG()
        Dim VarTitre As String = NomVarStatSansType(NumVarSelectCouleur)
        FileStreamAI.WriteLine("<g") : FileStreamAI.WriteLine("inkscape:Label=""" & VarTitre & """") : FileStreamAI.WriteLine("inkscape:groupmode=""layer""") : FileStreamAI.WriteLine("id=""" & VarTitre & """>")
        For i As Long = 1 To UBound(CarteChoro)
            With CarteChoro(i) : Dim Modalite As String = .ValeurModalChoro
                ' Regions whose modality fails IsFiltrer are left out of the file entirely.
                ' Because i still advances, the ids of the remaining paths keep their CarteChoro
                ' index, with gaps.
                If IsFiltrer(Modalite) = True Then
                    Dim NbrePoint As Long = .NumCoordAI
                    FileStreamAI.WriteLine("<path")
                    Dim CouleurPostscriptSurfacehexa As String = .CouleurChoroSurfacePost : CouleurPostscriptSurfacehexa = CouleurHexaSVG(CouleurPostscriptSurfacehexa)
                    Dim CouleurPostscriptContourhexa As String = .CouleurChoroContourPost : CouleurPostscriptContourhexa = CouleurHexaSVG(CouleurPostscriptContourhexa)
                    Dim AA As String
                    If Fform1.CheckBox3.Checked = True Then
                        AA = "style=""fill:#" & CouleurPostscriptSurfacehexa & ";" : AA = AA & "fill-rule:evenodd;" : AA = AA & "stroke:#" & CouleurPostscriptContourhexa & ";"
                        AA = AA & "stroke-width:0.2px;" : AA = AA & "stroke-linecap:butt;" : AA = AA & "stroke-linejoin:miter;" : AA = AA & "stroke-opacity:1"""
                    Else
                        AA = "style=""fill:#" & CouleurPostscriptSurfacehexa & ";" : AA = AA & "fill-rule:evenodd;" : AA = AA & "stroke:#" & CouleurPostscriptSurfacehexa & ";"
                        AA = AA & "stroke-width:0.2px;" : AA = AA & "stroke-linecap:butt;" : AA = AA & "stroke-linejoin:miter;" : AA = AA & "stroke-opacity:1"""
                    End If
                    FileStreamAI.WriteLine(AA)
                    AA = "d="""
                    AA = AA & "M " & Str(Math.Round(.CoordChoroAI(0).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).y, 4))) & " "
                    For j As Long = 1 To NbrePoint - 1
                        AA = AA & "L " & Str(Math.Round(.CoordChoroAI(j).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).y, 4))) & " "
                    Next j
                    AA = AA & "L " & Str(Math.Round(.CoordChoroAI(0).x, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).y, 4))) & " " : AA = AA & "z """
                    FileStreamAI.WriteLine(AA)
                    ' The category code comes from Modalites by class index. In French it is
                    ' turned into a colour name, and the raw code is used when the lookup returns
                    ' empty.
                    Dim CodeCouleurActuel As String = Modalites(.ClasseStatCouleur)
                    Dim NomCouleur As String = ""
                    If Langue = "Français" Then NomCouleur = NomCouleurEnFrancaisMGO(CodeCouleurActuel)
                    If NomCouleur = "" Then NomCouleur = CodeCouleurActuel
                    ' Class 0 means no category. It gets the R239 resource text instead of
                    ' "[variable= colour]".
                    Dim commentaire As String = "" : If .ClasseStatCouleur = 0 Then commentaire = .IdenChoro & " " & .NomChoro & " " & RechercheResource("R239") Else commentaire = .IdenChoro & " " & .NomChoro & " [" & VarTitre & "= " & NomCouleur & "]"
                    commentaire = "    " & commentaire
                    FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & commentaire & """ />")
                End If
            End With
        Next i
        FileStreamAI.WriteLine("</g>")
        ' A bar chart replaces the ratio map's histogram. No discontinuity layer is written for
        ' nominal maps.
        CarteHabillageSVG() : C2b_ChoroNominaleSVGLegende() : C2d_ChoroNominaleDiagramBatonsSVG()
        Select Case TypeCarteEnCours
            Case "Choro_VariableNominale" : If Fform1.CheckBox26.Checked = True Then C13a_ChoroGrapheContiguitesTracerSVG()
        End Select
        Select Case TypeCarteEnCours
            Case "Choro+Cercles" : Case Else : FileStreamAI.WriteLine("</svg>") : FileStreamAI.Close()
        End Select
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes a single-line text element with its tspan. Mid(Str(Taille), 2) drops the space Str
    ''' puts before positive numbers, so a size of 10 becomes "10px". Coordinates keep Str's leading
    ''' space inside the quotes.
    ''' </summary>
    Public Sub TexteSVGEcrire(XX As Double, YY As Double, Texte As String, FileStreamAI As IO.StreamWriter, Taille As Integer)
        FileStreamAI.WriteLine("<text") : FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """") : FileStreamAI.WriteLine("id=""texte""") : FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""") : FileStreamAI.WriteLine("id=""tspan2162""") : FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """>" & Texte & "</tspan></text>")
    End Sub
    Public Sub TexteSVGEcrire30Degres(XX As Double, YY As Double, Texte As String, FileStreamAI As IO.StreamWriter, Taille As Integer)
        ' Rotates by -30 degrees around the text's own anchor (XX, YY). Because SVG's y axis
        ' points down, the text rises to the right while its start point stays fixed.
        FileStreamAI.WriteLine("<text" & vbCrLf & "transform = ""rotate(-30, " & Str(XX) & ", " & Str(YY) & ")""")
        FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """") : FileStreamAI.WriteLine("id=""texte""") : FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""") : FileStreamAI.WriteLine("id=""tspan2162""") : FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """>" & Texte & "</tspan></text>")
    End Sub
    ''' <summary>
    ''' text-anchor end makes the text finish at XX. Both y values are 2 units greater than YY,
    ''' which in SVG moves the text down.
    ''' </summary>
    Public Sub TexteSVGEcrireJustifDroite(XX As Double, YY As Double, Texte As String, FileStreamAI As IO.StreamWriter, Taille As Integer)
        FileStreamAI.WriteLine("<text") : FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;text-align:end;text-anchor:end;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY + 2) & """") : FileStreamAI.WriteLine("id=""texte""") : FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""") : FileStreamAI.WriteLine("id=""tspan2162""") : FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY + 2) & """>" & Texte & "</tspan></text>")
    End Sub
    ''' <summary>
    ''' Writes text in condensed Arial, with line-height and anchor set in the style, for identifier
    ''' labels.
    ''' </summary>
    Private Sub TexteSVGEcrireIden(XX As Double, YY As Double, Texte As String, FileStreamAI As IO.StreamWriter, Taille As Integer)
        FileStreamAI.WriteLine("<text") : FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-style:normal;font-weight:normal;font-size:" & Mid(Str(Taille), 2) & "px;line-height:125%;font-family:Arial;letter-spacing:0px;word-spacing:0px;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;-inkscape-font-specification:'Arial, Condensed';font-stretch:condensed;font-variant:normal;text-anchor:start;text-align:start;writing-mode:lr""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """") : FileStreamAI.WriteLine("id=""texte""") : FileStreamAI.WriteLine("sodipodi:linespacing =""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""")
        ' Tightens letter spacing on the tspan by 0.05 times the size for sizes 2, 4, 6 and 8;
        ' size 6 gives -0.3px. Any other size writes no letter-spacing line.
        Select Case Taille
            Case 2 : FileStreamAI.WriteLine("style=""letter-spacing:-0.1px""")
            Case 4 : FileStreamAI.WriteLine("style=""letter-spacing:-0.2px""")
            Case 6 : FileStreamAI.WriteLine("style=""letter-spacing:-0.3px""")
            Case 8 : FileStreamAI.WriteLine("style=""letter-spacing:-0.4px""")
        End Select
        FileStreamAI.WriteLine("id=""tspan2162""") : FileStreamAI.WriteLine("x=""" & Str(XX) & """") : FileStreamAI.WriteLine("y=""" & Str(YY) & """>" & Texte & "</tspan></text>")
    End Sub

End Module
