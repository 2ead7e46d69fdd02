' Writes the map on screen as an SVG document, picking the writer from TypeCarteEnCours.
' EnregistrerCarteSVG passes a file name ByRef to the chosen writer. Each writer shown here picks
' the target (Temp.svg in the Rennodex alias documents folder when YaInkscape is set, otherwise a
' dialog name or the macro file), opens the module-level FileStreamAI and writes a layer of paths,
' then the dressing, legend and chart. For "Choro+Cercles" the choropleth writer leaves the stream
' open and skips </svg> before C3a_CerclesTracerSVG is called with the same name. Afterwards the
' dispatcher flashes a confirmation in the title bar and rebuilds .svgz output.
' AfficherCarteDansInkscape raises YaInkscape around the dispatcher, then opens Temp.svg in
' Inkscape.
Imports System.Diagnostics.Process
Imports System.IO
Imports System.Threading
Imports System.IO.Compression
Imports Terrain14


Partial Module ENREGISTRER_CARTES_SVG

    ''' <summary>
    ''' ATTENTION
    ''' La rotation des labels dans le SVG a lieu autour du point de base du label (d'où Str(X), Str(Y)) et non du centre du label
    ''' Alors que là, dans Rennodex, on fait la rotation des labels autour du centre du label
    ''' </summary>
    Public Sub EnregistrerCarteSVG()

        ' Filled ByRef by the writer; it stays "" when the user cancels the name dialog, and each
        ' case then leaves before any command or macro step.
        Dim FichierCarteEnregistree As String = ""

        ' Each case runs a writer, stops on an empty name, then usually writes a command file;
        ' EnregistrerMacroAuto is reached only when YaInkscape is off, so an Inkscape preview into
        ' Temp.svg never goes to it.
        Select Case TypeCarteEnCours

            Case "Choro_VariableRapport"
                C1a_ChoroRapportTracerSVG(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then
                    Exit Sub
                Else
                    EcrireCMD_CHORO_Rapport()
                    If YaInkscape Then
                    Else
                        EnregistrerMacroAuto(FichierCarteEnregistree)
                    End If
                End If

            Case "Choro_VariableNominale"
                C2a_ChoroNominaleTracerSVG(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then
                    Exit Sub
                Else
                    EcrireCMD_CHORO_Nominale()
                    If YaInkscape Then
                    Else
                        EnregistrerMacroAuto(FichierCarteEnregistree)
                    End If
                End If

            Case "Cercles"
                ' As for AI: the names asked for since the last drawing are placed on screen first.
                C3a_CerclesLancer("Ecran", 3)
                C3a_CerclesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then
                    Exit Sub
                Else
                    EcrireCMD_CERCLES()
                    If YaInkscape Then
                    Else
                        EnregistrerMacroAuto(FichierCarteEnregistree)
                    End If
                    If Fform1.CheckBox34.Checked Or Fform1.CheckBox27.Checked Then AJOUTER_ENREGISTRER_VARIABLES.EnregistrerTabloNOMS(FichierCarteEnregistree)
                End If

            Case "Choro+Cercles"
                ' The colour layer comes from the ratio writer for a "TypeRapport" variable and
                ' from the nominal writer otherwise; both skip the closing </svg> for this map
                ' type.
                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    C1a_ChoroRapportTracerSVG(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                Else
                    C2a_ChoroNominaleTracerSVG(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                End If
                ' Called after the choropleth writer has left FileStreamAI open and the document
                ' unterminated.
                C3a_CerclesTracerSVG(FichierCarteEnregistree) ' directement en SVG de Rennodex
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_CERCLES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            Case "CerclesColores"
                C5a_CerclesColoresTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CERCLES_COLORES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            Case "Nuages"
                C6a_NuagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            Case "NuagesColores"
                C7a_NuagesColoresTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES_COLORES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            ' "Lignes" and "LignesColorees" share the same SVG writer and differ only in the
            ' command file written afterwards.
            Case "Lignes"
                C15a_LignesColoreesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            Case "LignesColorees"
                C15a_LignesColoreesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES_COLOREES()
                If YaInkscape Then
                Else
                    EnregistrerMacroAuto(FichierCarteEnregistree)
                End If

            ' Smoothing, Huff, 3D and multiple-circle maps only check for a cancelled name: no
            ' command file or macro step follows.
            Case "Lissages"
                C8a_LissagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "Huff"
                C8a_LissagesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "3D"
                C10a_Lissages3DTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            Case "CerclesMultiples"
                C20a_CerclesMultiplesTracerSVG(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

            ' As for AI: the band map goes through a temporary EMF (Metafile2AIorSVG), which
            ' writes Temp.svg with YaInkscape or asks for the file name.
            Case "Bandes"
                DistribuerCartes("ENREGISTRER_CARTES_SVG", 3)

            ' Any other map type writes nothing, so the name stays "" and neither the title flash
            ' nor the .svgz step below runs.
            Case Else

        End Select

        ' Lets the form repaint once the save dialog and writing are done, before the title bar is
        ' changed.
        System.Windows.Forms.Application.DoEvents()

        If FichierCarteEnregistree <> "" Then ' N'a pas été enregistrée si ENSUITE on a cliqué sur le bouton Annuler lors de l'enregistrement
            Fform1.Text = RechercheResource("T0131")
            System.Windows.Forms.Application.DoEvents()
            ' Blocks the UI thread for one second so the resource T0131 text stays readable in the
            ' title before "Rennodex" is restored.
            System.Threading.Thread.Sleep(1000)
            Fform1.Text = "Rennodex"
            System.Windows.Forms.Application.DoEvents()
        End If
        ' The writers use a plain StreamWriter, so a ".svgz" name holds uncompressed SVG at this
        ' point; the comparison is case-sensitive, so only a lowercase extension triggers the
        ' conversion.
        If System.IO.Path.GetExtension(FichierCarteEnregistree) = ".svgz" Then
            ' Only the extension changes: "C:\Cartes\a.svgz" gives the plain copy "C:\Cartes\a.svg".
            Dim FichierSVG = Path.ChangeExtension(FichierCarteEnregistree, ".svg")
            ' Copy, compression into the .svgz name, and deletion of the plain copy each sit in
            ' their own Try, so a failing step does not stop the next one.
            Try
                IO.File.Copy(FichierCarteEnregistree, FichierSVG, True)
            Catch

            End Try
            Try
                ConvertSVGToSVGZ(FichierSVG, FichierCarteEnregistree)
            Catch ex As Exception

            End Try
            Try
                File.Delete(FichierSVG)
            Catch ex As Exception

            End Try
        End If

    End Sub


#Region "Rapports"


    ''' <summary>
    ''' Writes a ratio choropleth: one filled path per surface of CarteChoro, named with its value,
    ''' then dressing, legend, histogram and the optional contiguity and discontinuity layers.
    ''' </summary>
    Public Sub C1a_ChoroRapportTracerSVG(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)


        ' The Inkscape preview always overwrites the same fixed file without asking.
        If YaInkscape Then

            Dim MyDocumentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = MyDocumentsFolder + "\Rennodex alias\Temp.svg"

        Else

            ' Outside a macro the user names the file and the name is kept in FichierCarteMacro; a
            ' running macro reuses that stored name so it needs no dialog.
            If YaMacroEnCours = False Then
                FichierCarteEnregistree = NommerFichierSVG()
                If FichierCarteEnregistree = "" Then Exit Sub
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If

        End If

        ' The StreamWriter replaces any existing file; it is closed at the end of this sub except
        ' for "Choro+Cercles".
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        EcrirePrologueSVG()


        ' Les couches d'affichage
        Dim NomVarSelect As String = NomVarStatSansType(NumVarSelectCouleur)

        ' The group carries Inkscape layer attributes, so the surfaces appear as one layer
        ' labelled with the variable name.
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" & NomVarSelect & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & NomVarSelect & """>")

        Dim NumCoord1 As Long = 0
        Dim CouleurSurface, CouleurContour As String
        Dim pat, pat1 As String

        ' Surfaces are read from index 1 up to UBound, so entry 0 of CarteChoro is never drawn.
        For i As Long = 1 To UBound(CarteChoro)

            With CarteChoro(i)

                NumCoord1 = .NumCoordAI

                FileStreamAI.WriteLine("<path")

                CouleurSurface = .CouleurChoroSurfacePost
                CouleurSurface = CouleurHexaSVG(CouleurSurface)

                CouleurContour = .CouleurChoroContourPost
                CouleurContour = CouleurHexaSVG(CouleurContour)

                ' With CheckBox3 off the stroke uses the fill colour, so the 0.2px outline is
                ' invisible against its own surface and borders between units do not show.
                If Fform1.CheckBox3.Checked = True Then

                    pat1 = "style=""fill:#" & CouleurSurface & ";"
                    pat1 = pat1 & "fill-rule:evenodd;"
                    pat1 = pat1 & "stroke:#" & CouleurContour & ";"
                    pat1 = pat1 & "stroke-width:0.2px;"
                    pat1 = pat1 & "stroke-linecap:butt;"
                    pat1 = pat1 & "stroke-linejoin:miter;"
                    pat1 = pat1 & "stroke-opacity:1"""

                Else

                    pat1 = "style=""fill:#" & CouleurSurface & ";"
                    pat1 = pat1 & "fill-rule:evenodd;"
                    pat1 = pat1 & "stroke:#" & CouleurSurface & ";"
                    pat1 = pat1 & "stroke-width:0.2px;"
                    pat1 = pat1 & "stroke-linecap:butt;"
                    pat1 = pat1 & "stroke-linejoin:miter;"
                    pat1 = pat1 & "stroke-opacity:1"""

                End If
                FileStreamAI.WriteLine(pat1)

                pat = "d="""
                ' Str always writes a period as decimal mark whatever the locale and puts a space
                ' before non-negative numbers: X = 12.34567 rounds to 12.3457 and gives "M
                ' 12.3457,". The Y value goes through RetournerCoordYSVG.
                pat = pat & "M " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "

                ' Points 1 to NumCoord1 - 1 become "L" segments; with NumCoord1 = 1 the loop is
                ' skipped and the path is just M p0, L p0, z.
                For j As Long = 1 To NumCoord1 - 1

                    pat = pat & "L " & Str(Math.Round(.CoordChoroAI(j).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).Y, 4))) & " "

                Next

                ' The first point is repeated before "z", so the outline is closed explicitly as
                ' well as by the close command.
                pat = pat & "L " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                pat = pat & "z """
                FileStreamAI.WriteLine(pat)


                Dim V As Double = .ValeurStatChoro
                Dim nom As String = ""
                ' A value of exactly -1.0E+99 gets the resource T0302 text instead of a number in
                ' the element id.
                If V = -1.0E+99 Then
                    nom = .IdenChoro & " " & .NomChoro & " " & RechercheResource("T0302")
                Else
                    nom = .IdenChoro & " " & .NomChoro & " [" & NomVarSelect & "= " & Str(Math.Round(V, 4)) & "]"
                End If
                ' Escape turns &, <, >, quotes and apostrophes into entities so names cannot break
                ' the attribute; the four leading spaces are kept in the id.
                nom = "    " & System.Security.SecurityElement.Escape(nom)
                ' The id starts with the surface index i and ends the path element with "/>".
                FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & nom & """ />")

            End With

        Next

        ' Closes the surfaces layer before the dressing, legend and histogram are written.
        FileStreamAI.WriteLine("</g>")

        ' 'debut' dans Illustrator
        CarteHabillageSVG()

        ' 'rapport_legende' ou 'rapport_legende_titre' dans Illustrator
        C1b_ChoroRapportLegendeSVG()

        ' 'rapport_fond' dans Illustrator
        C1d_ChoroRapportHistogrammeSVG()


        ' PARTIE #2
        ' DIVERSES COUCHES SUPPLEMENTAIRES 
        Select Case TypeCarteEnCours
            ' The contiguity graph is only for a plain ratio map, and only with CheckBox25 ticked.
            Case "Choro_VariableRapport"
                ' 'contiguites' dans Illustrator
                If Fform1.CheckBox25.Checked = True Then C13a_ChoroGrapheContiguitesTracerSVG()
        End Select

        ' 'point_discontinuite' et "point_discontinuite_legende" dans Illustrator
        Select Case TypeCarteEnCours
            ' Discontinuities are drawn for both the plain ratio map and the combined map when
            ' CheckBox41 is ticked.
            Case "Choro_VariableRapport", "Choro+Cercles"
                If Fform1.CheckBox41.Checked = True Then
                    C1h_ChoroDiscontinuitesTracerSVG()
                End If
        End Select

        ' For "Choro+Cercles" nothing is closed here; the circle layer is written next into the
        ' same stream.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else
                FileStreamAI.WriteLine("</svg>")
                FileStreamAI.Close()
        End Select

    End Sub


    ''' <summary>
    ''' Writes a nominal choropleth: surfaces whose category passes IsFiltrer become paths named
    ''' with their category, followed by dressing, legend and bar chart.
    ''' </summary>
    Public Sub C2a_ChoroNominaleTracerSVG(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)

        ' 20-01-2023
        ' Autre méthode pour déterminer si on doit remplir ou pas
        ' La couleur du fond du controle est blanc s'il n'a pas besoin d'être rempli
        ' même si le titre d'un conteneur est dans une classe, si le conteneur ne doit pas être filtré
        ' on ne le colorie pas 

        Dim brush As New System.Drawing.SolidBrush(Color.White)
        Dim CouleurFonctionExclusion(138) As String

        Fform1.Panel1.Refresh()
        Dim ctrlColl = Fform1.Panel1.Controls
        Dim i As Double = 0, NumSurface As Long = 0

        For Each Ctrl As Object In ctrlColl

            i += 1

            If (i / 2) <> Int(i / 2) Then ' Chaque deuxième controle en partant du premier est une surface de la carte 

                NumSurface += 1
                brush.Color = Ctrl.backcolor
                CouleurFonctionExclusion(NumSurface) = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(brush.Color)

            End If

        Next

        brush.Color = Color.White

        CouleurFonctionExclusion(0) = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(brush.Color)

        If YaInkscape Then

            Dim MyDocumentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = MyDocumentsFolder + "\Rennodex alias\Temp.svg"

        Else

            If YaMacroEnCours = False Then
                FichierCarteEnregistree = NommerFichierSVG()
                If FichierCarteEnregistree = "" Then Exit Sub
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If

        End If

        FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        EcrirePrologueSVG()

        ' Les couches d'affichage
        Dim NomVarSelect As String = NomVarStatSansType(NumVarSelectCouleur)

        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" & NomVarSelect & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & NomVarSelect & """>")


        Dim NumCoord1 As Long
        Dim CouleurSurface As String, CouleurContour As String
        Dim pat As String, pat1 As String
        Dim Mod1 As String

        ' i is the Double declared above, reused as loop counter, so i.ToString gives plain whole
        ' numbers such as "3".
        For i = 1 To UBound(CarteChoro)

            With CarteChoro(i)

                ' A surface whose category is filtered out gets no path at all, so ids in the
                ' layer can skip indexes.
                If IsFiltrer(.ValeurModalChoro) = False Then Continue For

                NumCoord1 = .NumCoordAI

                FileStreamAI.WriteLine("<path")

                CouleurSurface = .CouleurChoroSurfacePost
                CouleurSurface = CouleurHexaSVG(CouleurSurface)

                CouleurContour = .CouleurChoroContourPost
                CouleurContour = CouleurHexaSVG(CouleurContour)

                If Fform1.CheckBox3.Checked = True Then

                    pat1 = "style=""fill:#" & CouleurSurface & ";"
                    pat1 = pat1 & "fill-rule:evenodd;"
                    pat1 = pat1 & "stroke:#" & CouleurContour & ";"
                    pat1 = pat1 & "stroke-width:0.2px;"
                    pat1 = pat1 & "stroke-linecap:butt;"
                    pat1 = pat1 & "stroke-linejoin:miter;"
                    pat1 = pat1 & "stroke-opacity:1"""

                Else

                    pat1 = "style=""fill:#" & CouleurSurface & ";"
                    pat1 = pat1 & "fill-rule:evenodd;"
                    pat1 = pat1 & "stroke:#" & CouleurSurface & ";"
                    pat1 = pat1 & "stroke-width:0.2px;"
                    pat1 = pat1 & "stroke-linecap:butt;"
                    pat1 = pat1 & "stroke-linejoin:miter;"
                    pat1 = pat1 & "stroke-opacity:1"""

                End If
                FileStreamAI.WriteLine(pat1)

                pat = "d="""
                pat = pat & "M " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "

                For j As Long = 1 To NumCoord1 - 1

                    pat = pat & "L " & Str(Math.Round(.CoordChoroAI(j).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).Y, 4))) & " "

                Next

                pat = pat & "L " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                pat = pat & "z """
                FileStreamAI.WriteLine(pat)

                ' ClasseStatCouleur indexes Modalites; class 0 is labelled with resource T0302
                ' below instead of a category.
                Mod1 = Modalites(.ClasseStatCouleur)

                Dim nom As String = ""
                If .ClasseStatCouleur = 0 Then
                    nom = .IdenChoro & " " & .NomChoro & " " & RechercheResource("T0302")
                Else
                    nom = .IdenChoro & " " & .NomChoro & " [" & NomVarSelect & "= " & Mod1 & "]"
                End If
                nom = "    " & System.Security.SecurityElement.Escape(nom)
                FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & nom & """ />")

            End With

        Next

        FileStreamAI.WriteLine("</g>")

        ' 'debut' dans Illustrator
        CarteHabillageSVG()

        ' 'rapport_legende' ou 'rapport_legende_titre' dans Illustrator
        C2b_ChoroNominaleLegendeSVG()

        ' 'rapport_fond' dans Illustrator
        C2d_ChoroNominaleDiagramBatonsSVG()

        ' PARTIE #2
        ' DIVERSES COUCHES SUPPLEMENTAIRES 
        Select Case TypeCarteEnCours
            ' The contiguity graph is added only for the plain nominal map when CheckBox26 is
            ' ticked.
            Case "Choro_VariableNominale"
                ' 'contiguites' dans Illustrator
                If Fform1.CheckBox26.Checked = True Then C13a_ChoroGrapheContiguitesTracerSVG()

        End Select


        ' As in the ratio writer, "Choro+Cercles" keeps the document open for the circle layer.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else
                FileStreamAI.WriteLine("</svg>")
                FileStreamAI.Close()
        End Select

    End Sub

#End Region


    ''' <summary>
    ''' Writes one line of black Arial text with its baseline start at (XX, YY); Texte goes into the
    ''' markup unescaped, so it must already be valid XML text.
    ''' </summary>
    Public Sub EcrireTexteSVG(XX As Double, YY As Double, Texte As String, FileStreamAI As StreamWriter, Taille As Integer)

        FileStreamAI.WriteLine("<text")
        FileStreamAI.WriteLine("xml:space=""preserve""")
        ' Mid(Str(Taille), 2) drops the space Str puts before a positive number: Taille = 9 gives
        ' " 9", then "9px".
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        ' The same coordinates are written on both the text and its tspan, so editors that read
        ' either one place the line at the same point.
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """")
        FileStreamAI.WriteLine("id=""texte""")
        FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""")
        FileStreamAI.WriteLine("id=""tspan2162""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """>" & Texte & "</tspan></text>")

    End Sub

    ''' <summary>
    ''' Same text element as EcrireTexteSVG but turned by -30 degrees; in SVG's downward y axis a
    ''' negative angle is counter-clockwise, so the text rises to the right from (XX, YY).
    ''' </summary>
    Public Sub EcrireTexte30DegresSVG(XX As Double, YY As Double, Texte As String, FileStreamAI As StreamWriter, Taille As Integer)

        ' Chr(13) & Chr(10) puts the transform attribute on its own line after "<text".
        FileStreamAI.WriteLine("<text" & Chr(13) & Chr(10) & "transform = ""rotate(-30, " & Str(XX) & ", " & Str(YY) & ")""")

        FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """")
        FileStreamAI.WriteLine("id=""texte""")
        FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""")
        FileStreamAI.WriteLine("id=""tspan2162""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """>" & Texte & "</tspan></text>")

    End Sub

    ''' <summary>
    ''' text-anchor:end makes XX the right end of the text, so labels line up on their right edge.
    ''' </summary>
    Public Sub EcrireTexteJustificationDroiteSVG(XX As Double, YY As Double, Texte As String, FileStreamAI As StreamWriter, Taille As Integer)

        FileStreamAI.WriteLine("<text")
        FileStreamAI.WriteLine("xml:space=""preserve""")
        FileStreamAI.WriteLine("style=""font-size:" & Mid(Str(Taille), 2) & "px;text-align:end;text-anchor:end;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        ' The baseline is set 2 units below YY on both text and tspan: YY = 100 gives y=" 102".
        FileStreamAI.WriteLine("y=""" & Str(YY + 2) & """")
        FileStreamAI.WriteLine("id=""texte""")
        FileStreamAI.WriteLine("sodipodi:linespacing=""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""")
        FileStreamAI.WriteLine("id=""tspan2162""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY + 2) & """>" & Texte & "</tspan></text>")

    End Sub

    ''' <summary>
    ''' Shows the map in Inkscape, as AfficherCarteDansGoogleEarthPro does in Google Earth: with
    ''' YaInkscape every SVG writer puts the map in Temp.svg of the Rennodex alias folder without a
    ''' dialog, and Inkscape opens it. Where Inkscape is not installed the user is told so and the
    ''' menu item is turned off.
    ''' </summary>
    Public Sub AfficherCarteDansInkscape()

        Dim pathInkscape As String
        ' GetValue returns Nothing when the key is missing, which compares equal to "".
        pathInkscape = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\inkscape.exe", "", Nothing)

        ' A missing registry key or empty default value means Inkscape cannot be launched.
        If pathInkscape = "" Then
            MsgBox("Inkscape n'est pas installé sur cet ordinateur." +
                            vbCrLf + vbCrLf + "Téléchargement :" + vbCrLf +
                            "https://inkscape.org/release/", MsgBoxStyle.Exclamation, "Rennodex")
            ' Turning off the menu item and the flag keeps later saves on the normal dialog path.
            Fform1.ToolStripMenuItem30.Enabled = False
            YaInkscape = False
            Application.DoEvents()
            Exit Sub
        End If

        ' The flag is raised before saving so the map writers target Temp.svg and skip the name
        ' dialog.
        Try
            YaInkscape = True
            EnregistrerCarteSVG()
            ' Built the same way as in the writers, so Inkscape opens the file just written.
            Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Rennodex alias\Temp.svg"
            ' The path is quoted because the "Rennodex alias" folder name contains a space.
            System.Diagnostics.Process.Start(pathInkscape, """" + path + """")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Rennodex")
        End Try
        ' Reset after the Try, so it is cleared even when saving or launching throws and ordinary
        ' saves ask for a name again.
        YaInkscape = False

        Application.DoEvents()

    End Sub

End Module
