' Writes PostScript map files with AI5 layer markers for three kinds of maps: colored point
' clouds, plain point clouds and smoothed grids. Each public or top-level tracer opens the shared
' module writer FileStreamAI and writes the prologue. It then writes one map layer from the module
' arrays CarteChoro, CarteEnCercles or the Maillage* cell arrays. Framing, legends, the trailer
' and Close follow, in that order. C7e_NuagesColoresPostLegende and
' C8k_LissageAfficherPointsMesurePost open no file themselves and write into whatever FileStreamAI
' holds, so they must run after the prologue and before the trailer and Close.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing.Drawing2D
Imports System.IO
Partial Module Postscript

#Region "Palettes"

    ''' <summary>
    ''' Builds a PostScript RGB color line ending in XA from a GDI color. Hex(ToArgb) gives eight
    ''' hex digits AARRGGBB when alpha is at least &amp;H10, so Mid at 3, 5 and 7 picks red, green
    ''' and blue. Each is scaled to 0..1. Str puts a leading space before non-negative numbers,
    ''' which is what separates the three values. Example: Color.Red gives "FFFF0000", then 255, 0,
    ''' 0, then " 1 0 0 XA".
    ''' </summary>
    Public Function CouleurGdiToPostscriptContours(ByVal couleur As Color) As String
        Dim Couleur1 As String
        Dim Rouge, Vert, Bleu As Double
        Dim RougePC, VertPC, BleuPC As Double

        ' An opaque color has alpha FF, so ToArgb is a negative Integer and Hex of it is always
        ' the full eight digits.
        Couleur1 = Hex(couleur.ToArgb)
        Rouge = CDbl(Val("&h" & Mid(Couleur1, 3, 2)))
        Vert = CDbl(Val("&h" & Mid(Couleur1, 5, 2)))
        Bleu = CDbl(Val("&h" & Mid(Couleur1, 7, 2)))
        ' Dividing by 255 maps 0..255 onto the 0..1 range that PostScript color operators take;
        ' for example &H80 becomes about 0.502.
        RougePC = Rouge / 255
        VertPC = Vert / 255
        BleuPC = Bleu / 255

        CouleurGdiToPostscriptContours = Str(RougePC) & Str(VertPC) & Str(BleuPC) & _
            " XA"

    End Function

#End Region

#Region "Ecrire les macro-commandes"

#Region "Nuages Colores"

    ''' <summary>
    ''' Writes the colored-cloud map: each area polygon filled with its choropleth color, then one
    ''' small filled square per cloud point, each followed by a note carrying the area's values. The
    ''' choropleth legend and chart follow, then the cloud legend. FichierCarteEnregistree is ByRef
    ''' so the caller learns the chosen path, or "" when the user cancels.
    ''' </summary>
    Public Sub C7a_NuagesColoresPostTracer(ByRef FichierCarteEnregistree As String)

        Dim NbCoord As Long
        Dim NbCoordPartie As Long
        Dim Etape As String
        Dim NomDocParle As String
        Dim ValeurNuage As Double
        Dim Partie As Long
        Dim ChaineCouleur As String
        Dim TaillePoint As Double
        Dim Rayon As Double
        Dim CoordX1, CoordY1 As Double
        Dim CoordX2, CoordY2 As Double
        Dim TexteAI, NomVarCode As String
        Dim NomVarStat As String
        Dim TexteManquant As String
        Dim ChaineAttributes As String
        Dim NuagePoint As Long
        Dim NbPointsNuages1 As Long
        Dim X0, Y0 As Double
        Dim X3, Y3 As Double
        Dim ModaliteChoro As String

        ' Outside a macro the user picks the file, and the choice is stored in FichierCarteMacro
        ' for later macro steps; an empty name cancels before any file is created or FileStreamAI
        ' is touched.
        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' A new StreamWriter overwrites any existing file at that path; the legend routines called
        ' at the end write through this same module-level writer.
        FileStreamAI = New System.IO.StreamWriter(FichierCarteEnregistree)

        Call TexteAIEcrirePrologue()

        ' The layer name joins the cloud variable (NumVarSelectCercle) and the color variable
        ' (NumVarSelectCouleur).
        NomVarCode = NomVarStatSansType(NumVarSelectCercle)
        NomVarStat = NomVarStatSansType(NumVarSelectCouleur)

        ' Opens the map layer with %AI5_BeginLayer, Lb and Ln; it is closed by the LB and
        ' %AI5_EndLayer-- lines written after the loop.
        TexteAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf
        TexteAI = TexteAI & "(" & NomVarCode & " & " & NomVarStat & ") Ln"
        TexteAI = TexteAIRecoder(TexteAI)
        FileStreamAI.WriteLine(TexteAI)

        'La taille des points
        TaillePoint = CDbl(Fform1.NumericUpDown4.Value)
        ' Converts the on-screen point size into file units with Facteur_AI_EcranX, and the radius
        ' is half of it. Example: size 4 with a factor 0.75 gives TaillePoint 3 and Rayon 1.5.
        TaillePoint = TaillePoint * Facteur_AI_EcranX
        ' After the 1.1 factor below, Rayon is 1.65 in the example, while the square side stays
        ' TaillePoint. A point at x = 100 then spans 98.35 to 101.35.
        Rayon = TaillePoint / 2


        'Pour que la quantite detection corresponde a limage a lécran
        Rayon = Rayon * 1.1

        'Les cercles commencent par le bas
        NbCoord = UBound(CarteChoro)
        TexteManquant = ""

        ' Resource text shown in the notes wherever a value is missing.
        TexteManquant = RechercheResource("R215")


        For Partie = 1 To NbCoord

            With CarteChoro(Partie)

                ' For nominal color variables, an area whose modality is filtered out jumps to
                ' PasderectanglePost, so neither its polygon, its points nor its notes are
                ' written.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    ModaliteChoro = .ValeurModalChoro
                    If IsFiltrer(ModaliteChoro) = False Then GoTo PasderectanglePost
                End If

                ' NumCoordAI is the vertex count: vertex 0 is written with m (moveto) and vertices
                ' 1 to NumCoordAI-1 with l (lineto); with a count of 0 or 1 only the moveto is
                ' written.
                NbCoordPartie = .NumCoordAI

                ' The fill and contour color lines are stored per area as finished PostScript
                ' strings, so they are written as they are.
                FileStreamAI.WriteLine(.CouleurChoroSurfacePost)

                FileStreamAI.WriteLine(.CouleurChoroContourPost)

                TexteAI = "0.2 w"
                FileStreamAI.WriteLine(TexteAI)

                FileStreamAI.WriteLine(Str(System.Math.Round(.CoordChoroAI(0).X, 4)) & " " & Str(System.Math.Round(.CoordChoroAI(0).Y, 4)) & " m")

                For NuagePoint = 1 To NbCoordPartie - 1
                    FileStreamAI.WriteLine(Str(System.Math.Round(.CoordChoroAI(NuagePoint).X, 4)) & " " & Str(System.Math.Round(.CoordChoroAI(NuagePoint).Y, 4)) & " l")
                Next

                'Trait de finissement
                If Fform1.CheckBox3.Checked = True Then
                    FileStreamAI.WriteLine("b")
                Else
                    FileStreamAI.WriteLine("f")
                End If

                ' Reset per area: in old-PostScript mode it stays empty, and the conditional write
                ' after the point group then writes nothing.
                ChaineAttributes = ""

                If VieuxPostscript = False Then
                    ValeurNuage = .ValeurStatNuagesSignee

                    ' -1.0E+99 marks a missing cloud value; the note then shows the missing text
                    ' and omits the point count.
                    If ValeurNuage = -1.0E+99 Then
                        TexteAI = .IdenChoro & " " & .NomChoro & " [" & NomVarCode & "= " & TexteManquant & "]"
                    Else
                        TexteAI = .IdenChoro & " " & .NomChoro & " [" & NomVarCode & "= " & Str(System.Math.Round(ValeurNuage, 4)) & "]"
                        TexteAI = TexteAI & " [" & RechercheResource("R241") & " :" & Str(.NumPointsNuages) + "]"
                    End If

                    ' Ratio variables show the numeric choropleth value converted with CStr; any
                    ' other type shows the stored modality string.
                    Select Case TypeStat(NumVarSelectCouleur)
                        Case "TypeRapport"

                            ModaliteChoro = CStr(.ValeurStatChoro)

                        Case Else


                            ModaliteChoro = .ValeurModalChoro

                    End Select

                    If ModaliteChoro = StringManquant Then
                        TexteAI = TexteAI & "  [" & NomVarStat & "= " & TexteManquant & "]"
                    Else
                        TexteAI = TexteAI & " [" & NomVarStat & "= " & ModaliteChoro & "]"
                    End If

                    ChaineAttributes = "/AdobeNoteAttribute (" & TexteAI & ") XT"
                    ' Recoding is applied to the whole note, so characters in area names and
                    ' values get the same treatment as the layer name.
                    ChaineAttributes = TexteAIRecoder(ChaineAttributes)

                    FileStreamAI.WriteLine(ChaineAttributes)

                End If

                'Tracer les points a partir du centre
                'Ici ceci marche pour les cercles qui sont approximes par un polygone, dans les autres cas, il nya quun point en peutetre et quil faut effacer
                NbPointsNuages1 = CLng(.NumPointsNuages)

                If NbPointsNuages1 > 0 Then


                    FileStreamAI.WriteLine(.CouleurPointNuagesPost)

                    TexteAI = "0.0 w"
                    FileStreamAI.WriteLine(TexteAI)

                    ' u and U bracket all squares of one area as a single group with one color and
                    ' a zero line width.
                    TexteAI = "u"
                    FileStreamAI.WriteLine(TexteAI)

                    ' CoordNuagesAI is read from index 1 to the count, unlike CoordChoroAI, which
                    ' starts at 0.
                    For NuagePoint = 1 To NbPointsNuages1

                        X0 = CarteChoro(Partie).CoordNuagesAI(NuagePoint).X - Rayon
                        Y0 = CarteChoro(Partie).CoordNuagesAI(NuagePoint).Y - Rayon

                        ' Each point becomes a closed square: moveto at the lower-left corner,
                        ' then right, up, left and back to the start, then f fills it.
                        FileStreamAI.WriteLine(Str(System.Math.Round(X0, 4)) & " " & Str(System.Math.Round(Y0, 4)) & " m")

                        X3 = X0 + TaillePoint
                        Y3 = Y0
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0 + TaillePoint
                        Y3 = Y0 + TaillePoint
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0
                        Y3 = Y0 + TaillePoint
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0
                        Y3 = Y0
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        FileStreamAI.WriteLine("f")

                    Next 'NuagePoint

                    ' The same note is written again after the group, so both the polygon and its
                    ' point group carry the area's values.
                    TexteAI = "U"
                    FileStreamAI.WriteLine(TexteAI)

                    'Ecrire les attributs pour rappeler les valeurs

                    If VieuxPostscript = False Then FileStreamAI.WriteLine(ChaineAttributes)

                End If
PasderectanglePost:
            End With 'CarteChoro(Partie)
        Next 'Partie

        ' LB is written before %AI5_EndLayer-- to close the layer opened at the start.
        TexteAI = "%AI5_EndLayer--"
        TexteAI = "LB" & vbCrLf & TexteAI
        FileStreamAI.WriteLine(TexteAI)

        ' Framing and legends go after the map layer and before the trailer. Close must stay last
        ' because every called routine writes through FileStreamAI.
        Call CarteHabillagePost()

        ' Ratio color variables get the ratio legend and histogram; every other type gets the
        ' nominal legend and bar chart.
        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
            Call C1b_ChoroRapportPostLegende()
            Call C1d_ChoroRapportPostHistogramme()
        Else
            Call C2b_ChoroNominalePostLegende()
            Call C2d_ChoroNominalePostDiagramBatons()
        End If

        Call C7e_NuagesColoresPostLegende()
        Call TexteAIEcrireTrailer()
        FileStreamAI.Close()

    End Sub

    'Pour que la légende soit à la même échèle que 
    'la carte quon vient de tracer et quon met cote à cote
    'il faut rentrer la taille des éléments en unités
    'géographiques (coordonnées géographiques du Canvas) pas les
    'coordonnées du fichier Postcript ouvert qui ysont différentes
    'et inutilisables ici
    Private Sub C7e_NuagesColoresPostLegende()

        Dim NomDocParle As String
        Dim TexteAI As String
        Dim TitreVariable As String
        Dim CoordYParle As Double
        Dim CoordXParle As Double
        Dim NbCar As Long
        Dim TaillePoint As Double
        Dim Rayon As Double
        Dim X3, Y3 As Double
        Dim CoordX1, CoordY1 As Double
        Dim CoordX2, CoordY2 As Double

        ' The legend title is the item currently selected in ListBox4; if nothing is selected,
        ' CStr gives an empty string.
        TitreVariable = CStr(Fform1.ListBox4.SelectedItem)

        'Le titre de la variable et son histogramme
        Dim NomDoc As String

        NomDoc = ""

        ' The new layer is named from resource R240 plus the variable title, so it stays separate
        ' from the map layer written before.
        NomDoc = RechercheResource("R240") & " " & TitreVariable

        'Masquer le calque de la carte, on aura un nouveau calque
        TexteAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf
        TexteAI = TexteAI & "(" & NomDoc & ") Ln"
        TexteAI = TexteAIRecoder(TexteAI)
        FileStreamAI.WriteLine(TexteAI)

        'Le titre de la légende
        Dim BoiteLegende As RectangleF
        Dim CoordXParle0, CoordYParle0 As Double

        ' For colored clouds the legend continues below the choropleth legend, at
        ' LegendeLastYPost. For any other map type it starts at the top of all layers, and the
        ' identity text is written first.
        Select Case TypeCarteEnCours

            Case "NuagesColores"
                CoordYParle0 = LegendeLastYPost
            Case Else

                CoordYParle0 = YmaxTousCalques
                CoordYParle0 = System.Math.Round(CoordYParle0, 4)

                Call IdentiteEcrireTextePost(FileStreamAI)
        End Select


        ' The legend column sits 20 units to the right of the rightmost extent of all layers.
        CoordXParle0 = XmaxTousCalques + 20
        CoordXParle0 = System.Math.Round(CoordXParle0, 4)

        Call TexteAIEcrire(CoordXParle0, CoordYParle0, TexteAIRecoder(TitreVariable), FileStreamAI, 10)

        ' Moves down 10 units below the title for the sample point.
        CoordYParle0 = CoordYParle0 - 10

        'Ecrire le titre
        FileStreamAI.WriteLine("0 0 0 Xa")

        'Tracer le point double (au lieux de cercles simples pour quil ressemble enCSS)
        Dim NbCoordDouble As Long
        Dim Couleur1 As String
        Dim Partie As Long
        Dim NuagePoint As Long
        Dim NbCoord As Long
        Dim NbPoints As Long
        Dim ChaineCouleur As String
        Dim NomVarCode As String
        Dim NomVarAffiche As String
        Dim ChainePoint As String
        Dim TexteNegatifPositif As String
        Dim Index As Long
        Dim Node1, Node2 As PointF
        Dim TexteAI1 As String
        Dim NodeCentral As PointF
        Dim CaissonChoro As Rectangle
        Dim CoordXRect, CoordY1Rect As Single
        Dim Signe As Long

        TexteAI = "0.0 w"
        FileStreamAI.WriteLine(TexteAI)

        'La taille des points
        TaillePoint = CDbl(Fform1.NumericUpDown4.Value)
        ' Same size formula as the map, but without the 1.1 factor. The sample square is therefore
        ' centered on (CoordXParle0, CoordYParle0): with TaillePoint 3 it spans from 1.5 below to
        ' 1.5 above that position.
        TaillePoint = TaillePoint * Facteur_AI_EcranX
        Rayon = TaillePoint / 2

        'Les cercles commencent par le bas
        CoordXParle = CoordXParle0 - Rayon
        CoordYParle = CoordYParle0 - Rayon

        'Tracer le point plein
        FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle, 4)) & " " & Str(System.Math.Round(CoordYParle, 4)) & " m")

        ' The same four-corner square path as the map points, closed with f.
        X3 = CoordXParle + TaillePoint
        Y3 = CoordYParle
        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

        X3 = CoordXParle + TaillePoint
        Y3 = CoordYParle + TaillePoint
        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

        X3 = CoordXParle
        Y3 = CoordYParle + TaillePoint
        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

        X3 = CoordXParle
        Y3 = CoordYParle
        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

        FileStreamAI.WriteLine("f")

        ' The label reads the R549 text followed by ValeurPoint, which is not a local of this
        ' method; Str gives it a leading space when it is non-negative.
        NomVarAffiche = RechercheResource("R549") & " = "
        NomVarAffiche = NomVarAffiche & Str(ValeurPoint)
        ' The label is placed 5 units to the right of and 2 units below the legend position, in
        ' size 8.
        Call TexteAIEcrire(CoordXParle0 + 5, CoordYParle0 - 2, TexteAIRecoder(NomVarAffiche), FileStreamAI, 8)


        'Ecrire en toutes lettres
        'Le carré noir et blanc a été inclus dans
        'l'image du nuage avec son nombre de points
        If Negatif_PositifNuages <> 1 Then 'Il ya des deux signes la (cest le cas de nuages basés sur un tableau de connectivité)
            ' The X position is reset for the sign boxes; the Y position keeps going down from the
            ' sample point.
            CoordXParle0 = XmaxTousCalques + 20
            CoordXParle0 = System.Math.Round(CoordXParle0, 4)

            ' Two passes: Signe 1 draws a red box and Signe 2 a blue one. A value of 2 skips Signe
            ' 1, so only the blue box is written. A value of 3, or any value matched by no Case,
            ' writes both boxes, the second 13 units below the first.
            For Signe = 1 To 2

                Select Case Negatif_PositifNuages
                    Case 1
                        Exit For
                    Case 2
                        If Signe = 1 Then GoTo PasNegatifNuages
                    Case 3
                End Select
                If Signe = 1 Then
                    ChaineCouleur = "1 0 0 Xa"
                Else
                    ChaineCouleur = "0 0 1 Xa"
                End If

                FileStreamAI.WriteLine(ChaineCouleur)

                ' The black contour color line is written twice before the box.
                ChaineCouleur = "0 0 0 XA"
                FileStreamAI.WriteLine(ChaineCouleur)

                FileStreamAI.WriteLine(ChaineCouleur)

                ' The 0.4 line width and the sign note are written only when VieuxPostscript is
                ' False; in old mode the box gets an empty label and note.
                ChaineCouleur = "0.4 w" ' c'est le poudS dans thématique
                ChainePoint = ""
                TexteNegatifPositif = ""
                If VieuxPostscript = False Then
                    If Signe = 1 Then
                        ChainePoint = "/AdobeNoteAttribute (" & RechercheResource("R222") & ") XT"
                        TexteNegatifPositif = RechercheResource("R222")

                    Else
                        ChainePoint = "/AdobeNoteAttribute (" & RechercheResource("R223") & ") XT"
                        TexteNegatifPositif = RechercheResource("R223")
                    End If
                    FileStreamAI.WriteLine(ChaineCouleur)
                    ChainePoint = TexteAIRecoder(ChainePoint)
                End If

                ' The box is drawn 20 units left of the legend column, at the current Y position,
                ' with the sign label and the recoded note.
                Call C2c_ChoroNominalePostLegendeCaisson(CoordXParle0 - 20, CoordYParle0, TexteNegatifPositif, ChainePoint)

                ' Each drawn box moves the next one 13 units down; a skipped sign jumps past this
                ' step and leaves Y unchanged.
                CoordYParle0 = CoordYParle0 - 13
PasNegatifNuages:
            Next 'Signe

        End If


        ' Closes the legend layer opened at the start of this method.
        ChainePoint = "%AI5_EndLayer--"
        ChainePoint = "LB" & vbCrLf & ChainePoint
        FileStreamAI.WriteLine(ChainePoint)

    End Sub

#End Region

#Region "Nuages"


    ''' <summary>
    ''' Writes the plain cloud map. The flow matches C7a_NuagesColoresPostTracer, without a second
    ''' variable, without the nominal filter and without choropleth legends; only the cloud legend
    ''' follows.
    ''' </summary>
    Public Sub C6a_NuagesPostTracer(ByRef FichierCarteEnregistree As String)

        Dim Partie, NumCoordAI As Long
        Dim NbCoord As Long
        Dim Etape As String
        Dim NomDocParle As String
        Dim ValeurNuage As Double
        Dim ChaineCouleur As String
        Dim TaillePoint As Double
        Dim Rayon As Double
        Dim CoordX1, CoordY1 As Double
        Dim CoordX2, CoordY2 As Double
        Dim TexteAI, NomVarCode As String
        Dim ChaineAttributes As String
        Dim NuagePoint As Long
        Dim NbPointsNuages1 As Long
        Dim X0, Y0 As Double
        Dim X3, Y3 As Double

        ' Same macro or user file choice as the colored-cloud tracer; an empty name returns before
        ' any file is opened.
        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        FileStreamAI = New System.IO.StreamWriter(FichierCarteEnregistree)

        Call TexteAIEcrirePrologue()

        NomVarCode = NomVarStatSansType(NumVarSelectCercle)

        ' The layer is named after the cloud variable only.
        TexteAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf
        TexteAI = TexteAI & "(" & NomVarCode & ") Ln"
        TexteAI = TexteAIRecoder(TexteAI)
        FileStreamAI.WriteLine(TexteAI)

        'La taille des points
        TaillePoint = CDbl(Fform1.NumericUpDown4.Value)
        TaillePoint = TaillePoint * Facteur_AI_EcranX
        Rayon = TaillePoint / 2


        'Pour que la quantite detection corresponde a limage a lécran
        Rayon = Rayon * 1.1

        'Les cercles commencent par le bas
        For Partie = 1 To UBound(CarteChoro)

            With CarteChoro(Partie)

                ' NbCoord is reloaded per area as its vertex count; vertex 0 gets the moveto and
                ' the rest get linetos.
                NbCoord = .NumCoordAI

                FileStreamAI.WriteLine(.CouleurChoroSurfacePost)

                FileStreamAI.WriteLine(.CouleurChoroContourPost)

                TexteAI = "0.2 w"
                FileStreamAI.WriteLine(TexteAI)

                FileStreamAI.WriteLine(Str(System.Math.Round(.CoordChoroAI(0).X, 4)) & " " & Str(System.Math.Round(.CoordChoroAI(0).Y, 4)) & " m")

                For NumCoordAI = 1 To NbCoord - 1
                    FileStreamAI.WriteLine(Str(System.Math.Round(.CoordChoroAI(NumCoordAI).X, 4)) & " " & Str(System.Math.Round(.CoordChoroAI(NumCoordAI).Y, 4)) & " l")
                Next

                'Trait de finissement
                If Fform1.CheckBox3.Checked = True Then
                    FileStreamAI.WriteLine("b")
                Else
                    FileStreamAI.WriteLine("f")
                End If


                ChaineAttributes = ""

                If VieuxPostscript = False Then

                    ValeurNuage = .ValeurStatNuagesSignee

                    NomDocParle = ""

                    ' A missing value (-1.0E+99) gives a note with the R239 text only; otherwise
                    ' the note holds the rounded value and the point count. Both branches close
                    ' the note with ") XT".
                    If ValeurNuage = -1.0E+99 Then
                        ChaineAttributes = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " & RechercheResource("R239") & ") XT"
                    Else
                        ChaineAttributes = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " [" & NomVarCode & "= " & Str(System.Math.Round(ValeurNuage, 4)) & "]"

                        ChaineAttributes = ChaineAttributes & " [ " & RechercheResource("R241") & "=" & Str(.NumPointsNuages) + "]) XT"

                    End If

                    ' The finished note is written after the polygon and, when the area has
                    ' points, again after its point group.
                    ChaineAttributes = TexteAIRecoder(ChaineAttributes)
                    FileStreamAI.WriteLine(ChaineAttributes)

                End If 'VieuxPostscript

                'Tracer les points a partir du centre
                'Ici ceci marche pour les cercles qui sont approximes par un polygone, dans les autres cas, il nya quun point en peutetre et quil faut effacer
                NbPointsNuages1 = CLng(.NumPointsNuages)

                ' Areas with no points get only their polygon and note.
                If NbPointsNuages1 > 0 Then

                    FileStreamAI.WriteLine(.CouleurPointNuagesPost)

                    TexteAI = "0.0 w"
                    FileStreamAI.WriteLine(TexteAI)

                    TexteAI = "u"
                    FileStreamAI.WriteLine(TexteAI)

                    For NuagePoint = 1 To NbPointsNuages1

                        ' Each square starts Rayon (including the 1.1 factor) below and left of
                        ' the point and has side TaillePoint, as in the colored-cloud map.
                        X0 = CarteChoro(Partie).CoordNuagesAI(NuagePoint).X - Rayon
                        Y0 = CarteChoro(Partie).CoordNuagesAI(NuagePoint).Y - Rayon
                        FileStreamAI.WriteLine(Str(System.Math.Round(X0, 4)) & " " & Str(System.Math.Round(Y0, 4)) & " m")

                        X3 = X0 + TaillePoint
                        Y3 = Y0
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0 + TaillePoint
                        Y3 = Y0 + TaillePoint
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0
                        Y3 = Y0 + TaillePoint
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        X3 = X0
                        Y3 = Y0
                        FileStreamAI.WriteLine(Str(System.Math.Round(X3, 4)) & " " & Str(System.Math.Round(Y3, 4)) & " l")

                        FileStreamAI.WriteLine("f")

                    Next 'NuagePoint

                    TexteAI = "U"
                    FileStreamAI.WriteLine(TexteAI)

                    'Ecrire les attributs pour rappeler les valeurs

                    If VieuxPostscript = False Then FileStreamAI.WriteLine(ChaineAttributes)

                End If

            End With 'CarteChoro(Partie)
        Next 'Partie


        TexteAI = "%AI5_EndLayer--"
        TexteAI = "LB" & vbCrLf & TexteAI
        FileStreamAI.WriteLine(TexteAI)

        ' Only the cloud legend follows the framing here; the trailer and Close come last.
        Call CarteHabillagePost()
        Call C7e_NuagesColoresPostLegende()
        Call TexteAIEcrireTrailer()
        FileStreamAI.Close()

    End Sub

#End Region

#Region "Lissages"

    ''' <summary>
    ''' Writes the smoothed map: grid cells are grouped by class, and each class is filled with its
    ''' own brush. Optional influence limits or measure points follow, then framing, legend and
    ''' trailer. Unlike the cloud tracers, it always asks for a file name, even during a macro.
    ''' </summary>
    Private Sub C8a_LissagesPostTracer(ByRef FichierCarteEnregistree As String)

        FichierCarteEnregistree = NommerFichierIllustration()
        If FichierCarteEnregistree = "" Then Exit Sub

        FileStreamAI = New System.IO.StreamWriter(FichierCarteEnregistree)

        Call TexteAIEcrirePrologue()

        Dim NbCar, NumCarre As Long
        Dim Couleur As Long
        Dim TexteAI As String
        Dim NomDoc As String = ""
        Dim NomVarStat As String
        Dim NomDocAI As String
        Dim NumVarCode As String
        Dim NomSurEcran As String
        Dim Niveau As Long
        Dim nMg As Integer
        Dim NiveauHuis As String
        Dim Doc, DocPartie1, Etape As String
        Dim NomDocParle As String

        Dim xCarre, yCarre, id As Long 'CoordonnesGrillage, el lissage
        Dim xCarreGeo, yCarreGeo As Double 'Coordonnees geographiques du coip haut-gauche de la cellule discrétise
        Dim BoiteParle As RectangleF 'Coordonnees Carto de la cellule discretise
        Dim xCarreFin, yCarreFin As Double 'La hauteur le largeur
        ' The layer name comes from the color variable for Lissages and from the circle variable
        ' for Huff; for any other map type NomDoc stays "".
        Select Case TypeCarteEnCours
            Case "Lissages"
                NomDoc = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                NomDoc = NomVarStatSansType(NumVarSelectCercle)
        End Select
        NomVarStat = NomVarStatSansType(NumVarSelectCouleur)


        'Masquer le calque de la carte, on aura un nouveau calque
        TexteAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf
        TexteAI = TexteAI & "(" & NomDoc & ") Ln"
        TexteAI = TexteAIRecoder(TexteAI)
        FileStreamAI.WriteLine(TexteAI)

        'Calculer le nombre de niveau
        Niveau = CLng(Fform1.NumericUpDown6.Value - 1)
        ' The class count comes from NumericUpDown22 when GroupBox38 is enabled, and from
        ' NumericUpDown5 otherwise.
        If Fform1.GroupBox38.Enabled = True Then
            nMg = CInt(Fform1.NumericUpDown22.Value)
        Else
            nMg = CInt(Fform1.NumericUpDown5.Value)
        End If


        ' One pass over all cells per class, so the work grows with nMg times nCellules; cells
        ' whose class lies outside 1 to nMg are never drawn.
        For Niveau = 1 To nMg
            ' The class brush line comes first, then u opens a group holding every cell of that
            ' class.
            FileStreamAI.WriteLine(PinceauxChoroPost(Niveau))

            FileStreamAI.WriteLine("u")

            xCarre = 0
            yCarre = 0
            id = 0
            'Tracer les elements de grillage pour cr ér les isolignes du niveau
            While id < nCellules

                ' id is incremented before use, so cells 1 to nCellules are visited and index 0 is
                ' skipped.
                id = id + 1
                If (MaillageElementClasse(id) = Niveau) Then

                    ' MaillageElementPost supplies the cell box already in file coordinates.
                    BoiteParle = MaillageElementPost(id)
                    xCarreGeo = BoiteParle.X
                    yCarreGeo = BoiteParle.Y
                    xCarreFin = BoiteParle.Width
                    yCarreFin = BoiteParle.Height

                    ' Cells of the right class are still skipped unless MaillageElementDoitTracer
                    ' is set for them.
                    If MaillageElementDoitTracer(id) Then

                        'Tracer le carré 
                        FileStreamAI.WriteLine(Str(System.Math.Round(xCarreGeo, 4)) & " " & Str(System.Math.Round(yCarreGeo, 4)) & " m")
                        FileStreamAI.WriteLine(Str(System.Math.Round(xCarreFin, 4)) & " " & Str(System.Math.Round(yCarreGeo, 4)) & " l")
                        FileStreamAI.WriteLine(Str(System.Math.Round(xCarreFin, 4)) & " " & Str(System.Math.Round(yCarreFin, 4)) & " l")
                        FileStreamAI.WriteLine(Str(System.Math.Round(xCarreGeo, 4)) & " " & Str(System.Math.Round(yCarreFin, 4)) & " l")
                        FileStreamAI.WriteLine(Str(System.Math.Round(xCarreGeo, 4)) & " " & Str(System.Math.Round(yCarreGeo, 4)) & " l")
                        FileStreamAI.WriteLine("f")
                    End If
                End If
            End While
            ' Closes the class group even when no cell of that class was drawn, which leaves an
            ' empty u/U pair.
            FileStreamAI.WriteLine("U")
        Next

        TexteAI = "%AI5_EndLayer--"
        TexteAI = "LB" & vbCrLf & TexteAI
        FileStreamAI.WriteLine(TexteAI)
        ' Overlays are written after the grid layer is closed, each in its own layer, and before
        ' the framing.
        Select Case TypeCarteEnCours

            Case "Huff"

                'VERTOPO 2011 5 Les limites doivent se faire pour les lisages Huff aussi

                If Fform1.CheckBox7.Checked = True Then
                    ' When the limit calculation has failed, a critical message box is shown and
                    ' no limits are written; the file is still completed.
                    If ErreurCalculLimite = False Then
                        Call C9e_HuffTracerLimitesInfluencePost()
                    Else
                        MsgBox(RechercheResource("R253") & vbCrLf & RechercheResource("R254"), MsgBoxStyle.Critical)
                    End If
                End If

                ' Huff maps draw measure points when CheckBox10 is checked, and Lissages maps when
                ' CheckBox6 is checked.
                If Fform1.CheckBox10.CheckState = CheckState.Checked Then Call C8k_LissageAfficherPointsMesurePost()

            Case "Lissages"

                If Fform1.CheckBox6.CheckState = CheckState.Checked Then Call C8k_LissageAfficherPointsMesurePost()

        End Select

        ' Framing, legend and trailer are written in that order; Close must stay last.
        Call CarteHabillagePost()
        Call C8b_LissagePostLegende()
        Call TexteAIEcrireTrailer()
        FileStreamAI.Close()

    End Sub

    ''' <summary>
    ''' Writes a separate layer of measure points: a filled square per circle-map entry, each
    ''' followed by a note with its identifier, name and value. It needs FileStreamAI to be open and
    ''' outside any other layer.
    ''' </summary>
    Private Sub C8k_LissageAfficherPointsMesurePost()

        Dim NbCar As Long
        Dim NomDoc, TexteAI, NomDocAI, NomSurEcran As String
        Dim NumVarCode As String
        Dim Couleur, Niveau As Double
        Dim NiveauHuis As String
        Dim NbPoints As Long
        Dim ValeurPoint As Double
        Dim CoordX, CoordY As Double
        Dim Doc, NomDocParle, DocPartie1, Etape As String
        Dim Nb, Partie As Long
        Dim CoordXParle, CoordYParle As Double
        Dim CoordXParle1, CoordYParle1 As Double
        Dim NomDocPostscript As String

        TexteAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf
        TexteAI = TexteAI & "(Points de mesure)" & " Ln"
        TexteAI = TexteAIRecoder(TexteAI)
        FileStreamAI.WriteLine(TexteAI)

        'Pour n'avoir qu'une seule déclaration de couleurs
        FileStreamAI.WriteLine(PointMesurePinceauPost)

        TexteAI = "0.0 w"
        FileStreamAI.WriteLine(TexteAI)

        Dim RayonCercle As Double
        ' RayonCercle is used as the full side of the square: a point at (10,20) gives a square
        ' from (9.25,19.25) to (10.75,20.75).
        RayonCercle = 1.5
        Dim NomVarParle As String

        NomVarParle = ""

        ' Entries 1 to UBound of CarteEnCercles are drawn; index 0 is skipped.
        For Partie = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(Partie)

                CoordXParle = CarteEnCercles(Partie).CoordCercleAI.X - RayonCercle / 2
                CoordYParle = CarteEnCercles(Partie).CoordCercleAI.Y - RayonCercle / 2

                FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle, 4)) & " " & Str(System.Math.Round(CoordYParle, 4)) & " m")

                CoordXParle1 = CoordXParle + RayonCercle
                CoordYParle1 = CoordYParle
                FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle1, 4)) & " " & Str(System.Math.Round(CoordYParle1, 4)) & " l")

                CoordXParle1 = CoordXParle + RayonCercle
                CoordYParle1 = CoordYParle + RayonCercle
                FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle1, 4)) & " " & Str(System.Math.Round(CoordYParle1, 4)) & " l")

                CoordXParle1 = CoordXParle
                CoordYParle1 = CoordYParle + RayonCercle
                FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle1, 4)) & " " & Str(System.Math.Round(CoordYParle1, 4)) & " l")

                CoordXParle1 = CoordXParle
                CoordYParle1 = CoordYParle
                FileStreamAI.WriteLine(Str(System.Math.Round(CoordXParle1, 4)) & " " & Str(System.Math.Round(CoordYParle1, 4)) & " l")

                'Remplir le carré
                FileStreamAI.WriteLine("f")


                ' Notes are written only when VieuxPostscript is False, with one note after each
                ' square.
                If VieuxPostscript = False Then

                    NomVarParle = .IdenCercle
                    ' The name is added only when it is not empty, so there is no trailing space
                    ' after a bare identifier.
                    If .NomCercle <> "" Then NomVarParle = NomVarParle & " " & .NomCercle

                    ' The "[variable=" prefix depends on the map type; for any other type only the
                    ' value and the closing bracket are added.
                    Select Case TypeCarteEnCours
                        Case "Lissages"
                            Etape = NomVarStatSansType(NumVarSelectCouleur)
                            NomVarParle = NomVarParle & " [" & Etape & "="
                        Case "Huff"
                            DocPartie1 = NomVarStatSansType(NumVarSelectCercle)
                            NomVarParle = NomVarParle & " [" & DocPartie1 & "="
                    End Select

                    ' Rounding to 2 decimals leaves -1.0E+99 unchanged, so the missing-value test
                    ' that follows still matches.
                    ValeurPoint = System.Math.Round(Val(.ValeurStatCercleSignee), 2)
                    If ValeurPoint = -1.0E+99 Then
                        NomVarParle = NomVarParle & RechercheResource("R215") & "]"
                    Else
                        NomVarParle = NomVarParle & Str(ValeurPoint) & "]"
                    End If

                    TexteAI = "/AdobeNoteAttribute (" & NomVarParle & ") XT"
                    TexteAI = TexteAIRecoder(TexteAI)

                    FileStreamAI.WriteLine(TexteAI)

                End If

            End With
        Next

        ' Closes the measure-point layer; the caller then goes on with the framing and legend.
        TexteAI = "%AI5_EndLayer--"
        TexteAI = "LB" & vbCrLf & TexteAI
        FileStreamAI.WriteLine(TexteAI)
    End Sub

#End Region

#End Region

End Module
