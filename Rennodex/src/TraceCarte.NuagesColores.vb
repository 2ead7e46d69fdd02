' Draws a dot-density map in which each polygon's dots take the colour of its statistical class,
' and sets the colours, the legend and the interface that go with it. C6a_NuagesLancer runs the
' build in order: optional definition and calibration, then one or two drawing passes through
' C6b_NuagesTracer. The C7d routines fill the shared PinceauxChoro and PinceauxChoroPost arrays
' from a colour range or from Panel1 swatches, then copy one colour into each CarteChoro polygon.
' C7e_NuagesColoresTracer uses those colours to scatter random dots inside each polygon, or
' redraws dots saved by an earlier pass, and then draws the legends. C7f_Negatif_Positif sets the
' polarity code that C7e and C7g_NuagesLegende use to choose background fills and legend boxes.
Partial Module TraceCarte

    '--------------------------------------------------------------------------
    ' C7e_NuagesColoresTracer
    '
    '
    ' #Date de création : 20/05/2008
    ' #Date de révision : 15/09/2009
    ' #Paramètres d'entrées : TypeAffichage
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Public Sub C7e_NuagesColoresTracer(ByVal TypeAffichage As String)

        ' Sets how many times in a row a random point may land on a pixel that already has the dot
        ' colour before a dot is placed there anyway.
        Const TailleVrac As Long = 5

        Dim VariableTampon As String

        Dim Affichage As Boolean
        ' Never changes, so the Affichage = Interieur test below passes whenever Affichage is
        ' True.
        Dim Interieur As Boolean = True
        Dim TailleVracMax As Long, NumRaye As Long, NumColone As Long

        ' Hold the width and height of a polygon's screen bounding box, which scale the random
        ' fractions from Rnd into pixel offsets.
        Dim XPasPixelUnite, YPasPixelUnite As Double

        Dim X, Y As Double
        Dim RotX, RotY As Double

        Dim RandomX, RandomY As Double
        Dim ColorPoint As System.Drawing.Color

        Dim PinceauNuages As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
        Dim PinceauChoroRemplissage As New System.Drawing.SolidBrush(System.Drawing.Color.White)
        Dim PinceauBlanc200 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(247, 252, 253))
        Dim PinceauBlanc300 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 247, 251))

        ' These PostScript colour strings go with the GDI brushes used for the same fill:
        ' CodeCouj3 goes with PinceauBlanc200 and CodeCouj2 with PinceauBlanc300. Each is saved on
        ' the polygon so that vector output repeats the screen colours.
        Dim CodeCouj3 As String = "0.03 0 0 0 k"
        Dim CodeCouj2 As String = "0 0.03 0 0 k"
        Dim CodeCouj1 As String = CouleurGdiToPostscriptSurface(PinceauChoroRemplissage.Color)
        Dim StyloContours As New System.Drawing.Pen(System.Drawing.Color.SlateGray)
        Dim CodeContoursCouj1 As String = CouleurGdiToPostscriptContours(StyloContours.Color)
        Dim PinceauFondPasChoroplethe As New System.Drawing.SolidBrush(System.Drawing.Color.WhiteSmoke)
        ' Default PostScript background code, used when no control in Panel15 is checked;
        ' otherwise the loop below replaces it.
        Dim CodeCouj1Nuages As String = "0 0 0 0.05 k"

        StyloContours.Width = 1


        ' Must be set before the polygon loop, because both the fill choice and C7g_NuagesLegende
        ' read it: 1 means only negative-marked polygons, 2 only positive, 3 both, 0 neither.
        Negatif_PositifNuages = C7f_Negatif_Positif()
        '------------------------------------------------------------------------------------------------
        'Lire la catégorie de couleur
        For Each ctl As Object In Fform1.Panel15.Controls
            ' Late-bound access to Checked and BackColor; the first checked control wins and sets
            ' both the GDI background brush and its PostScript code.
            If ctl.checked = True Then
                PinceauFondPasChoroplethe.Color = ctl.backcolor
                CodeCouj1Nuages = CouleurGdiToPostscriptSurface(PinceauFondPasChoroplethe.Color)
                Exit For
            End If
        Next
        '------------------------------------------------------------------------------------------------

        VariableTampon = ""
        ' A "MetaFile" call picks the output file in this order: the multiple-display file, then
        ' FichierCarteMacro if it is not empty, then a new metafile. Any other value leaves the
        ' target empty and draws on screen.
        Select Case TypeAffichage

            Case "MetaFile"
                If YaAffichageMultiple = True Then
                    VariableTampon = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then
                        VariableTampon = FichierCarteMacro
                    Else
                        VariableTampon = FichierMetaFile()
                    End If
                End If
            Case "Ecran"
                VariableTampon = ""
        End Select

        'Fixer/définir la résolution de la page graphique
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, VariableTampon)
        ' The graphics space must be set up before the frame and the polygons are drawn on
        ' AffichageCarte and CarteBitmap.
        C0_CadreTracer()

        ' Seeds the generator from the system timer, so each pass that creates new points gives a
        ' different layout.
        Randomize()

        Dim PointStandard As New System.Drawing.PointF
        Dim RectangleStandard As New System.Drawing.Rectangle

        Dim PointCourantRVB As System.Drawing.Color

        PointCourantRVB = CarteBitmap.GetPixel(1, 1)


        Dim TailleStandard As Double
        ' Side, in pixels, of the square drawn for each dot; the legend sample in
        ' C7g_NuagesLegende uses the same control.
        TailleStandard = Fform1.NumericUpDown4.Value

        Dim Choroplete As Long
        Dim RegionChoro As System.Drawing.Drawing2D.GraphicsPath
        Dim PointsNuagesVisibles As System.Drawing.Region

        Dim m As Long
        Dim NumPointNuage As Long


        '------------
        'Pour chaque polygone
        For Choroplete = 1 To UBound(CarteChoro)

            With CarteChoro(Choroplete)

                'Si la modalité du polygone choro et obligatoire
                ' Si certaine de ses valeurs statististiques ont été intégrées dans l'analyse des données

                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then

                    'S'il faut exlure la valeur statistique
                    If IsFiltrer(.ValeurModalChoro) = False Then GoTo PasTraiter
                End If

                ' m is the number of dots asked for in this polygon; after a generation pass, it
                ' is replaced by the number actually placed.
                m = .NumPointsNuages


                ' Polygons with fewer than three screen vertices get no fill, outline or dots.
                If .NumCoordAI >= 3 Then

                    ' With no dots, the polygon only gets its background. In polarity 1 it is
                    ' filled with the Panel15 colour; otherwise only the white code is saved and
                    ' nothing is painted.
                    If m <= 0 Then

                        NumPointNuage = 0
                        'Remplir la surface du polygone selon le type d'effectif
                        Select Case Negatif_PositifNuages
                            Case 1
                                .CouleurChoroSurfacePost = CodeCouj1Nuages
                                AffichageCarte.FillPolygon(PinceauFondPasChoroplethe, .CoordChoroEcran)
                            Case Else
                                .CouleurChoroSurfacePost = CodeCouj1
                        End Select

                        'Dessiner les contours du polygone s'ils sont cochés
                        If Fform1.CheckBox3.Checked = True Then
                            AffichageCarte.DrawPolygon(StyloContours, .CoordChoroEcran)
                            .CouleurChoroContourPost = CodeContoursCouj1
                        End If

                        ' Saving zero both as the count and in slot 0 keeps the polygon from being
                        ' read later as needing point generation (-1).
                        .NumPointsNuages = NumPointNuage
                        .CoordNuagesEcran(0).X = NumPointNuage

                    ' Reached whenever m > 0, since the outer test already requires three or more
                    ' vertices.
                    ElseIf .NumCoordAI >= 3 Then

                        ' Polarity 0 falls through with no fill. In polarities 2 and 3, the fill
                        ' shade follows the polygon's own ValeurStatNuagesPositive.
                        Select Case Negatif_PositifNuages

                            Case 1
                                AffichageCarte.FillPolygon(PinceauFondPasChoroplethe, .CoordChoroEcran)
                                .CouleurChoroSurfacePost = CodeCouj1Nuages
                            Case 2, 3
                                Select Case .ValeurStatNuagesPositive
                                    Case 0 'Noir
                                        AffichageCarte.FillPolygon(PinceauChoroRemplissage, .CoordChoroEcran)
                                        .CouleurChoroSurfacePost = CodeCouj1
                                    Case 1 'Noir 20
                                        AffichageCarte.FillPolygon(PinceauBlanc200, .CoordChoroEcran)
                                        .CouleurChoroSurfacePost = CodeCouj3
                                    Case 2 'Noir 30
                                        AffichageCarte.FillPolygon(PinceauBlanc300, .CoordChoroEcran)
                                        .CouleurChoroSurfacePost = CodeCouj2
                                End Select
                        End Select

                        'Dessiner les contours du polygone s'ils sont cochés
                        If Fform1.CheckBox3.Checked = True Then
                            AffichageCarte.DrawPolygon(StyloContours, .CoordChoroEcran)
                            .CouleurChoroContourPost = CodeContoursCouj1
                        End If

                        ' The dot brush takes the class colour set by one of the C7d routines;
                        ' ColorPoint keeps a copy for the pixel test below.
                        PinceauNuages.Color = .CouleurPointNuages
                        ColorPoint = PinceauNuages.Color

                        '1) Analyser la polarité des nuages
                        If .CoordNuagesEcran(0).X = -1 Then

                            Affichage = True
                        Else
                            Affichage = False
                        End If

                        '2) Tracer ou non les points de nuages
                        If Affichage = True Then
                            If Affichage = Interieur Then

                                ' The polygon is turned into a Region so each random point can be
                                ' tested for being inside it rather than only inside its bounding
                                ' box.
                                RegionChoro = New System.Drawing.Drawing2D.GraphicsPath()
                                RegionChoro.AddPolygon(.CoordChoroEcran)
                                PointsNuagesVisibles = New System.Drawing.Region(RegionChoro)

                                XPasPixelUnite = .XmaxPolyEcran - .XminPolyEcran
                                YPasPixelUnite = .YmaxPolyEcran - .YminPolyEcran

                                ' NumRaye counts hits in a row on pixels that already have the dot
                                ' colour, NumColone counts misses in a row outside the polygon,
                                ' and NumPointNuage counts dots placed.
                                NumRaye = 0 : NumColone = 0 : NumPointNuage = 0

                                'Générer les points
                                For TailleVracMax = 1 To m

                                    'Créer le point initial
                                    RandomX = Rnd(TailleVracMax)
                                    ' With a positive argument, Rnd returns the next value in the
                                    ' sequence, in [0, 1), so the value of TailleVracMax does not
                                    ' matter.
                                    RandomY = Rnd(TailleVracMax)

                                    ' The random point is uniform within the bounding box. For
                                    ' example, with the box from x 40 to 140 and RandomX 0.25,
                                    ' RotX = 25 + 40 = 65.
                                    RotX = RandomX * XPasPixelUnite
                                    RotY = RandomY * YPasPixelUnite

                                    RotX += .XminPolyEcran
                                    RotY += .YminPolyEcran

                                    PointStandard.X = RotX
                                    PointStandard.Y = RotY

                                    ' Converts the screen point back to map units by undoing the
                                    ' display offsets. For example, single display with RotX 35,
                                    ' Facteur 2 and XminTousCalques 100 gives X = (35 - 15) / 2 +
                                    ' 100 = 110.
                                    If YaAffichageMultiple = True Then
                                        X = RotX * 2 - 15
                                        Y = RotY * 2 - CentrageY
                                    Else
                                        X = RotX - 15
                                        Y = RotY - CentrageY
                                    End If
                                    X /= Facteur
                                    X += XminTousCalques

                                    ' Y is flipped because screen Y grows downward. For example,
                                    ' RotY 60, CentrageY 10, YmaxTousCalques 500 and Facteur 2
                                    ' give (50 - 1000) * -1 / 2 = 475.
                                    Y -= (YmaxTousCalques * Facteur)
                                    Y *= -1
                                    Y /= Facteur

                                    'Testé si le point appartient à la région voronoi 
                                    If PointsNuagesVisibles.IsVisible(PointStandard) = True Then

                                        ' The dot square has its top-left corner at the rounded
                                        ' point, with sides of TailleStandard pixels.
                                        RectangleStandard.X = CInt(RotX)
                                        RectangleStandard.Y = CInt(RotY)
                                        RectangleStandard.Width = CInt(TailleStandard)
                                        RectangleStandard.Height = CInt(TailleStandard)

                                        'Lire la couleur du point
                                        PointCourantRVB = CarteBitmap.GetPixel(PointStandard.X, PointStandard.Y)

                                        ' Reads the bitmap under the point. A pixel that already
                                        ' has the dot colour is treated as taken by an earlier dot
                                        ' or by a same-coloured fill.
                                        If PointCourantRVB = ColorPoint Then

                                            'ton identique ==> on fabrique un point.

                                            NumRaye += 1
                                            ' On the sixth hit in a row, a dot is placed on the
                                            ' taken pixel and Exit For ends this polygon's
                                            ' generation, so fewer than m dots may be placed.
                                            ' Earlier hits undo the loop step so the draw is tried
                                            ' again.
                                            If NumRaye > TailleVrac Then
                                                AffichageCarte.FillRectangle(PinceauNuages, RectangleStandard)
                                                NumPointNuage += 1
                                                ' Both screen and map coordinates are saved at index
                                                ' NumPointNuage, from 1 up; index 0 is kept for the
                                                ' count.
                                                .CoordNuagesEcran(NumPointNuage) = PointStandard

                                                .CoordNuagesAI(NumPointNuage).X = X
                                                .CoordNuagesAI(NumPointNuage).Y = Y

                                                NumRaye = 0
                                                NumColone = 0
                                                Exit For
                                            Else
                                                'ton identique ==> on fabrique plusieurs fois le point ... 
                                                TailleVracMax -= 1
                                            End If

                                        Else
                                            ' A free pixel gets a dot at once, and both retry
                                            ' counters are reset.
                                            AffichageCarte.FillRectangle(PinceauNuages, RectangleStandard)
                                            NumPointNuage += 1
                                            .CoordNuagesEcran(NumPointNuage) = PointStandard
                                            .CoordNuagesAI(NumPointNuage).X = X
                                            .CoordNuagesAI(NumPointNuage).Y = Y
                                            NumRaye = 0
                                            NumColone = 0
                                        End If

                                    Else 'IsVisible
                                        ' A point outside the polygon is drawn again without using
                                        ' up a step, up to 100 times in a row; on the 101st miss
                                        ' the step is used up and no dot is placed.
                                        NumColone += 1
                                        If NumColone > 100 Then
                                            NumColone = 0
                                        Else
                                            TailleVracMax -= 1
                                        End If

                                    End If 'Interieur

                                Next 'Compteur
                                ' Path and region are made again for each generating polygon, so
                                ' they are disposed here before the next one.
                                RegionChoro.Dispose()
                                PointsNuagesVisibles.Dispose()
                            End If 'Affichage
                            ' Storing the placed count in slot 0 clears the -1 flag, so a later
                            ' call redraws these same points instead of drawing new ones.
                            .NumPointsNuages = NumPointNuage
                            .CoordNuagesEcran(0).X = NumPointNuage

                        Else 'ColorPointTracer
                            ' Redraws saved dots 1..m at their stored screen positions, so the
                            ' layout stays the same between redraws.
                            For TailleVracMax = 1 To m
                                RectangleStandard.X = CInt(.CoordNuagesEcran(TailleVracMax).X)
                                RectangleStandard.Y = CInt(.CoordNuagesEcran(TailleVracMax).Y)
                                RectangleStandard.Width = CInt(TailleStandard)
                                RectangleStandard.Height = CInt(TailleStandard)
                                AffichageCarte.FillRectangle(PinceauNuages, RectangleStandard)
                            Next
                        End If 'ColorPointTracer

                    End If 'NumPointsShapeFile = 0

                End If 'NumCoordShapefile < 3

            End With 'CarteChoro
PasTraiter:
        Next 'Choroplete

        '-----------------------------------------------------------------------------------------
        'D) GESTION DES LEGENDES
        '-----------------------------------------------------------------------------------------

        C0_HabillageTracer(TypeAffichage)

        ' Resetting LegendeLastXEcran and LegendeLastYEcran before the class legend matters,
        ' because C7g_NuagesLegende then places its title at the position those values hold.
        Select Case TypeStat(NumVarSelectCouleur)

            Case "TypeRapport"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0

                C1e_ChoroRapportLegende(TypeAffichage)
                C1d_ChoroRapportHistogramme()

            Case "TypeNominal"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0

                C2c_ChoroNominaleLegende(TypeAffichage)
                C2d_ChoroNominaleDiagramBatons()

        End Select

        '-------------------------------------------------------------------------
        '=========================================================================

        C7g_NuagesLegende(TypeAffichage)

        '=========================================================================

        TransfererGraphicsVersPictureBox(CarteBitmap)

        ' The bitmap is copied to the picture box before the metafile is released and the local
        ' brushes and pen are disposed.
        LibererFichierMetafile(MetaFichier)

        PinceauNuages.Dispose()
        PinceauChoroRemplissage.Dispose()
        PinceauBlanc200.Dispose()
        PinceauBlanc300.Dispose()
        StyloContours.Dispose()
        PinceauFondPasChoroplethe.Dispose()

    End Sub

    '--------------------------------------------------------------------------
    ' C7d_NuagesColoresAffecterCouleursRapport
    '
    '
    ' #Date de création : 18/09/2006
    ' #Date de révision : 28/05/2008
    ' #Paramètres d'entrées : 
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Public Sub C7d_NuagesColoresAffecterCouleursRapport()

        Dim MilieuSeparateur As Integer
        Dim MilieuNumClasse As Long
        Dim CurrentIndice As Integer, Extension As String, ReperePixel As Long
        Dim AnalyseFactorielle As Boolean

        '-----------------------------
        Dim CouleursChoro(0, 0) As Integer

        ' CouleursChoro is filled with the chosen colour range; columns 1 to 3 of each row are
        ' used as red, green and blue, and each must fit in a byte or CByte throws.
        SelectionnerGammeCouleur(CouleursChoro)

        '=============================
        ' 2) Générer les pinceaux Non classés
        ReDim PinceauxChoro(Nclas)
        ' Index 0 is for unclassified polygons, and 1..Nclas for the classes; the GDI and
        ' PostScript arrays use the same indices.
        ReDim PinceauxChoroPost(Nclas)

        PinceauxChoro(0) = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CByte(CouleursChoro(0, 1)), CByte(CouleursChoro(0, 2)), CByte(CouleursChoro(0, 3))))
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)


        '=============================
        ' 3) Générer les pinceaux Classés

        Extension = NomVarStatSansType(NumVarSelectCouleur)
        'Détecter un toupetit FAC
        ReperePixel = InStr(1, Extension, "CP1 [")
        ' The searches run in order and stop at the first prefix found, so only where that first
        ' match starts is checked below.
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "CP2 [")
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "CP3 [")
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "CP4 [")

        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "FAC1 [")
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "FAC2 [")
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "FAC3 [")
        If ReperePixel = 0 Then ReperePixel = InStr(1, Extension, "FAC4 [")

        ' Factorial mode needs the prefix at position 1, at the very start of the variable name; a
        ' match further in leaves it off.
        If ReperePixel = 1 Then AnalyseFactorielle = True Else AnalyseFactorielle = False

        ' Integer division gives the middle class: Nclas 5 gives 3, and Nclas 4 also gives 3.
        MilieuSeparateur = Nclas \ 2 + 1

        For MilieuNumClasse = 1 To Nclas
            ' CurrentIndice, as left by CouleurChoroReperer for this class, picks the colour row
            ' used just below.
            CouleurChoroReperer(MilieuNumClasse, CurrentIndice)

            Select Case AnalyseFactorielle
                Case True
                    ' In factorial mode with TypeDiscret 3, the middle class is painted WhiteSmoke
                    ' instead of a range colour.
                    If MilieuNumClasse = MilieuSeparateur And TypeDiscret = 3 Then
                        PinceauxChoro(MilieuNumClasse) = New System.Drawing.SolidBrush(System.Drawing.Color.WhiteSmoke)
                    Else
                        PinceauxChoro(MilieuNumClasse) = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CByte(CouleursChoro(CurrentIndice, 1)), CByte(CouleursChoro(CurrentIndice, 2)), CByte(CouleursChoro(CurrentIndice, 3))))
                    End If
                Case Else
                    PinceauxChoro(MilieuNumClasse) = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CByte(CouleursChoro(CurrentIndice, 1)), CByte(CouleursChoro(CurrentIndice, 2)), CByte(CouleursChoro(CurrentIndice, 3))))

            End Select

            ' Each class also gets a PostScript code made from its GDI colour, so both outputs
            ' match.
            PinceauxChoroPost(MilieuNumClasse) = CouleurGdiToPostscriptSurface(PinceauxChoro(MilieuNumClasse).Color)
        Next
        Erase CouleursChoro

        '=============================
        'Affecter une couleur à la classe de la carte Choro
        With CarteChoro
            'Pour chaque polygone
            For MilieuNumClasse = 1 To UBound(CarteChoro)
                ' Every polygon copies the colour of its ClasseStatCouleur, which must be between
                ' 0 and Nclas to index the arrays.
                CarteChoro(MilieuNumClasse).CouleurPointNuages = PinceauxChoro(CarteChoro(MilieuNumClasse).ClasseStatCouleur).Color
                CarteChoro(MilieuNumClasse).CouleurPointNuagesPost = PinceauxChoroPost(CarteChoro(MilieuNumClasse).ClasseStatCouleur)
            Next
        End With

    End Sub


    '--------------------------------------------------------------------------
    ' C7d_NuagesColoresAffecterCouleursNominale
    '
    '
    ' #Date de création : 18/09/2006
    ' #Date de révision : 15/09/2009
    ' #Paramètres d'entrées : 
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Public Sub C7d_NuagesColoresAffecterCouleursNominale()
        Dim CurrentIndice As Long
        Dim Compteur As Double

        '=============================
        ' 2) Générer les pinceaux Non classés

        ReDim PinceauxChoro(138)
        ' Indices 0..138 are available, so Panel1 can give at most 138 colours, which is up to 276
        ' controls with the odd-only rule below.
        ReDim PinceauxChoroPost(138)

        For Each ctl As Object In Fform1.Panel1.Controls
            Compteur += 1
            ' The test is true only for odd positions, so the 1st, 3rd, 5th... controls give
            ' colours 1, 2, 3...; six controls give brushes 1 to 3.
            If Compteur / 2 <> Int(Compteur / 2) Then
                CurrentIndice += 1
                PinceauxChoro(CurrentIndice) = New System.Drawing.SolidBrush(ctl.backcolor)
                PinceauxChoroPost(CurrentIndice) = CouleurGdiToPostscriptSurface(PinceauxChoro(CurrentIndice).Color)
            End If
        Next

        ' Index 0 is set to white after the loop for polygons whose modality has no colour of its
        ' own.
        PinceauxChoro(0) = New System.Drawing.SolidBrush(System.Drawing.Color.White)
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

        '=============================
        'Affecter une couleur
        With CarteChoro
            'Pour chaque polygone
            For CurrentIndice = 1 To UBound(CarteChoro)
                ' ClasseStatCouleur indexes these arrays directly, so a modality above the number
                ' of colours set hits an empty entry.
                CarteChoro(CurrentIndice).CouleurPointNuages = PinceauxChoro(CarteChoro(CurrentIndice).ClasseStatCouleur).Color
                CarteChoro(CurrentIndice).CouleurPointNuagesPost = PinceauxChoroPost(CarteChoro(CurrentIndice).ClasseStatCouleur)
                ' Marks modality 0 as present whenever any polygon falls in it.
                If CarteChoro(CurrentIndice).ClasseStatCouleur = 0 Then EffectifModalite(0) = 1
            Next
        End With

    End Sub

    '--------------------------------------------------------------------------
    ' C7f_Negatif_Positif
    '
    '
    ' #Date de création : 27/09/2009
    ' #Date de révision : 
    ' #Paramètres d'entrées : 
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Private Function C7f_Negatif_Positif() As Long
        Dim NegativePositive As Long
        Dim LotPoste As Long
        Dim NumLot As Long
        ' Untyped, so both start as Object set to Nothing; a flag never set is compared as False
        ' in the tests below.
        Dim Negative, Positive

        Negative = Nothing
        Positive = Nothing
        NegativePositive = 0
        LotPoste = UBound(CarteChoro)

        For NumLot = 1 To LotPoste
            ' Marker 0 is neutral, 1 sets the positive flag and 2 the negative flag; other values
            ' are ignored.
            Select Case CarteChoro(NumLot).ValeurStatNuagesPositive
                Case 0
                Case 1
                    Positive = True
                Case 2
                    Negative = True
            End Select
        Next NumLot

        ' Results: 1 means only negative polygons, 2 only positive, 3 both, and 0 when neither
        ' flag is set.
        If Negative = True And Positive = False Then NegativePositive = 1
        If Negative = False And Positive = True Then NegativePositive = 2
        If Negative = True And Positive = True Then NegativePositive = 3

        C7f_Negatif_Positif = NegativePositive

    End Function


    '--------------------------------------------------------------------------
    ' C7g_NuagesLegende
    '
    '
    ' #Date de création : 12/06/2007
    ' #Date de révision : 30/07/2009
    ' #Paramètres d'entrées :=> 
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Private Sub C7g_NuagesLegende(ByVal TypeAffichage As String)
        Dim PoliceTitre As System.Drawing.Font
        Dim PoliceCarto As System.Drawing.Font
        Dim TailleCaractere1 As Long

        Dim TailleCaractere2 As Long
        Dim PinceauTitre As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim PinceauPositif As New System.Drawing.SolidBrush(System.Drawing.Color.Honeydew)
        Dim PinceauNegatif As New System.Drawing.SolidBrush(System.Drawing.Color.FloralWhite)

        Dim StyloCadre As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim YLegendeReperePixel As Integer
        Dim XLegendeReperePixel As Double
        Dim EspacementY As Double
        Dim EspacementPointCmX, EspacementPointCmY As Double
        Dim XReperePixel As Integer
        Dim TailleRectangle As Double
        Dim XTexte, YTexte As Integer
        Dim XRectangle, YRectangle As Integer
        Dim EspacementParagr2 As Double, EspacementXRect As Double
        Dim XEcran2 As Integer
        Dim CarreEcran2 As Integer
        Dim LeTexte As String
        Dim Compteur As Long
        Dim Gradient As String
        Dim TypeCarto As String

        '-------------------------------------------------
        ' Définir la taille des caractères Selon la résolution utilisée à l'écran
        ' 1) Définir TaillePoliceYaLarge

        If YaAffichageMultiple = False Then 'on divise par 2 la taille de la page 850
            ' Pixel-based font sizes: 11 and 9 on a single map, 9 and 7 when the page is shared in
            ' multiple display.
            TailleCaractere1 = 11
            TailleCaractere2 = 9
        Else
            TailleCaractere1 = 9
            TailleCaractere2 = 7
        End If
        '--------------------------------
        PoliceTitre = New System.Drawing.Font("Arial", TailleCaractere1, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        PoliceCarto = New System.Drawing.Font("Arial", TailleCaractere2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)

        '--------------------------------
        Select Case TypeCarteEnCours
            ' The "Nuages" map uses blue and red legend boxes; "NuagesColores" keeps the pale
            ' Honeydew and FloralWhite defaults.
            Case "Nuages"
                PinceauPositif.Color = System.Drawing.Color.Blue
                PinceauNegatif.Color = System.Drawing.Color.Red
            Case "NuagesColores"
        End Select

        '-------------------------------------------------
        ' 3) Position X et Y Légende (Aucune marge si orientation Paysage Grand ==> la marge a été inclue dans le cadre)
        'Bidouillage pour articuler l'interface

        XReperePixel = CInt(Fform1.Width * 0.5)
        ' Positions come from the form size. For example, a 1000-pixel-wide form gives
        ' XReperePixel 500 and a title X of 550; multiple display halves these values.
        YLegendeReperePixel = Fform1.Height - 130

        EspacementPointCmY = XReperePixel / 100 * 4
        EspacementPointCmX = (EspacementPointCmY / 3) * 2
        EspacementY = 15
        XLegendeReperePixel = Fform1.Width * 0.55

        If YaAffichageMultiple = True Then
            XReperePixel = CInt(XReperePixel / 2)
            YLegendeReperePixel = CInt(YLegendeReperePixel / 2)
            EspacementPointCmY = EspacementPointCmY / 2
            EspacementPointCmX /= 2

            XLegendeReperePixel /= 2
            EspacementY = 15

        End If

        '-------------------------------------------------
        ' Titre de la légende
        TypeCarto = TypeCarteEnCours
        ' For the coloured map, the title follows on from where the class legend stopped, through
        ' LegendeLastXEcran and LegendeLastYEcran.
        If TypeCarto = "NuagesColores" Then
            XTexte = LegendeLastXEcran
            YTexte = LegendeLastYEcran
        Else
            XTexte = CInt(XLegendeReperePixel)
            YTexte = CInt(EspacementY)
        End If

        ' The legend title is the item selected in ListBox4.
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, PoliceTitre, PinceauTitre, XTexte, YTexte)

        YTexte += 20
        '-------------------------------------------------
        ' Taille points

        XRectangle = XTexte
        YRectangle = YTexte

        ' The sample square has the same side as the map dots, from NumericUpDown4.
        EspacementXRect = Fform1.NumericUpDown4.Value

        AffichageCarte.FillRectangle(PinceauTitre, XRectangle, _
                               YRectangle, EspacementXRect, EspacementXRect)

        '-------------------------------------------------
        ' Paragraph 1 : Valeur des points
        XEcran2 = CInt(XRectangle + EspacementXRect + 2)

        LeTexte = " " & RechercheResource("R549") & " = "

        ' Str puts a leading space before a positive ValeurPoint.
        LeTexte = LeTexte & Str(ValeurPoint)

        ' Moves the label up 3 pixels so its text lines up with the sample square beside it.
        YTexte -= 3
        AffichageCarte.DrawString(LeTexte, PoliceCarto, PinceauTitre, XEcran2, YTexte)

        YTexte += 15

        ' Recomputed from a possibly halved XReperePixel. For example, 500 gives a box 20 wide and
        ' 8 high, with a 5.6 step and the label 24 pixels to the right of the box.
        EspacementPointCmY = XReperePixel / 100 * 4
        EspacementPointCmX = (EspacementPointCmY / 5) * 2
        TailleRectangle = EspacementPointCmX * 0.5

        EspacementParagr2 = EspacementPointCmX * 0.7

        ' Puts the gradient labels 1.2 box widths to the right of the boxes.
        CarreEcran2 = CInt(XRectangle + EspacementPointCmY * 1.2)

        ' Pass 1 draws the negative entry and pass 2 the positive entry.
        For Compteur = 1 To 2
            ' Polarity 1 draws neither entry, polarity 2 skips the negative one, and polarities 0
            ' and 3 draw both.
            Select Case Negatif_PositifNuages
                Case 1
                    Exit For
                Case 2
                    If Compteur = 1 Then GoTo Suivant
            End Select
            '------------------
            YTexte += EspacementParagr2
            Gradient = ""

            If Compteur = 1 Then Gradient = RechercheResource("R222")
            If Compteur = 2 Then Gradient = RechercheResource("R223")

            ' YTexte is an Integer, so each fractional spacing added to it is rounded.
            AffichageCarte.DrawString(Gradient, PoliceCarto, PinceauTitre, CarreEcran2, YTexte + 5)
            YTexte += TailleRectangle


            If Compteur = 1 Then
                AffichageCarte.FillRectangle(PinceauNegatif, XRectangle, _
                                       YTexte, EspacementPointCmY, EspacementPointCmX)

            ElseIf Compteur = 2 Then
                AffichageCarte.FillRectangle(PinceauPositif, XRectangle, _
                                       YTexte, EspacementPointCmY, EspacementPointCmX)

            End If
            AffichageCarte.DrawRectangle(StyloCadre, XRectangle, _
                                   YTexte, EspacementPointCmY, EspacementPointCmX)
            ' Leaves space below each box before the next entry.
            YTexte += EspacementParagr2
Suivant:
        Next

        ' Fonts, brushes and the pen are made on each call, so they are disposed before returning.
        PoliceTitre.Dispose()
        PoliceCarto.Dispose()
        PinceauTitre.Dispose()
        PinceauPositif.Dispose()
        PinceauNegatif.Dispose()
        StyloCadre.Dispose()

    End Sub

    '--------------------------------------------------------------------------
    ' C6a_NuagesLancer
    '
    '
    ' #Date de création : 28/02/2006
    ' #Date de révision : 29/05/2009
    ' #Paramètres d'entrées : TypeAffichage , kNiveau
    ' #Paramètres de sortie(s) : 
    '--------------------------------------------------------------------------
    Public Sub C6a_NuagesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)

        'Lecture du fichier dans la base
        Select Case kNiveau
            ' Levels 2 and 3 skip reading the map definition and reuse what is already loaded.
            Case 2, 3
            Case Else
                C7b_NuagesDefinir(TypeAffichage)
        End Select

        ' Définition des classes Choro
        Select Case kNiveau
            ' Level 3 also skips calibration, so only the drawing step runs again.
            Case 3
            Case Else
                C7c_NuagesCalibrer()
        End Select

        ' In multiple display, a metafile pass runs before the pass for the requested target.
        If YaAffichageMultiple = True Then C6b_NuagesTracer("MetaFile")
        C6b_NuagesTracer(TypeAffichage)

        'constitution du menu Bordure en fonction du contenu
        Fform1.Panel12.Hide()

        ' Once drawn, the interface shows the contour checkbox and places GroupBox16 where
        ' GroupBox9 is, then enables the map menus and controls.
        Fform1.CheckBox3.Show()
        Fform1.GroupBox16.Top = Fform1.GroupBox9.Top

        Fform1.GroupBox16.Left = Fform1.GroupBox9.Left

        Fform1.GroupBox16.Show()
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.MenuItem23.Enabled = False

        Fform1.Button1.Enabled = True

        Fform1.Label21.Show()
        Fform1.Panel16.Show()

    End Sub

End Module
