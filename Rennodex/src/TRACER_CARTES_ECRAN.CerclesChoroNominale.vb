' Draws three kinds of map onto the shared GDI+ surface AffichageCarte: proportional circles (or
' labelled points when label options are ticked), nominal choropleth polygons, and the legends
' that go with them. Each tracer first lets DefinirEspaceGraphique choose between a metafile and
' the screen bitmap. It then draws C0_CadreTracer and C0_HabillageTracer, its features and its
' legend, and finally copies CarteBitmap to the picture box and releases MetaFichier. The legend
' routines share LegendeLastXEcran and LegendeLastYEcran as a running cursor:
' C2c_ChoroNominaleLegende sets it, and the bar chart and histogram routines draw below it and
' then move it down. The brushes in PinceauxChoro, built by C2b_ChoroNominaleTracer, must exist
' before any legend routine indexes them.
Imports System.Math

Partial Module TRACER_CARTES_ECRAN


#Region "Tracés des cartes"



    ''' <summary>
    ''' Draws one circle per entry of CarteEnCercles. When any of CheckBox27, 28, 29 or 34 is
    ''' ticked, it instead draws each centre as a red dot with a label beside it. TypeAffichage is
    ''' "MetaFile" or "Ecran" and selects the drawing target, except for the "Choro+Cercles" map
    ''' type, where the surface already prepared by C2b_ChoroNominaleTracer is drawn on again. The
    ''' method ends by copying CarteBitmap to the picture box, releasing the metafile and calling
    ''' DialogueCercle.
    ''' </summary>
    Public Sub C3d_CerclesTracer(ByVal TypeAffichage As String)

        'tracé des cercles
        Dim controle As Object

        'couleurs de la carte
        Dim brBlue As New SolidBrush(Color.Blue)
        ' Red fills positive circles and blue negative ones when both signs occur. The red
        ' brushFond and black penlimites are only defaults, replaced below by the colours ticked
        ' in Panel8 and Panel9.
        Dim brRed As New SolidBrush(Color.Red)
        Dim pBlue As New Pen(Color.Blue)
        Dim pRed As New Pen(Color.Red)
        Dim brushFond As New SolidBrush(Color.Red)
        Dim penlimites As New Pen(Color.Black)
        Dim penFond As New Pen(Color.Black)
        Dim pVert As New Pen(Color.Green)
        Dim penRouge As New Pen(Color.Red)
        ' The gradient brush is rebuilt for each circle from pGraphicsPath; colors holds a single
        ' entry, which PathGradientBrush applies to the whole rim.
        Dim pthGrBrush1 As System.Drawing.Drawing2D.PathGradientBrush
        Dim pGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim colors(0) As Color
        Dim CenterPoint As PointF

        ' These strings hold the same colours converted by CouleurSurfacesGdiToAI and
        ' CouleurContoursGdiToAI; each is stored in a circle's *Post field when the matching GDI+
        ' call draws that circle.
        Dim sCercleCirconference As String
        Dim sBleu As String
        Dim sRouge As String
        Dim sBleuContour As String
        Dim sRougeContour As String
        Dim sFond As String
        Dim sFondContour As String
        Dim NomFichierMetaFile As String

        'valeurs du fichier
        Dim I As Long      'sert de compteur
        Dim dblValeurStat As Double

        'sert au calcul de l'étendue

        Dim lCerclesNb As Long
        ' Despite its name it holds the full upper bound of CarteEnCercles, zero values included,
        ' and sizes the sort key array.
        Dim lCerclesNbReelNonNuls As Long
        Dim lCercleHaut As Integer
        Dim lCercleGauche As Integer
        Dim ldiam As Integer
        Dim dblValeur As Double

        Dim lCerclesMinX As Integer
        Dim TaillePoliceNoms As Long

        Dim lCerclesMinY As Integer
        ' Counts how many labels fell through to the rotating fallback side after four moves.
        Dim lCerclesSignesNb As Long
        ' Label number shown before each name; it counts down, so circle 1 gets the highest
        ' number.
        Dim NumeroEtiquette As Long

        Dim txt As String

        Dim newleft As Integer
        Dim newtop As Integer

        'graphismes
        Dim RectNom As Rect

        ' hWidth, hheight and RectNom are read back after every BoxText call to build the label
        ' rectangle.
        Dim l1 As Integer, r1 As Integer
        Dim hWidth As Integer, hheight As Integer


        'PARAMETRES COULEUR
        For Each controle In Fform1.Panel8.Controls
            If controle.checked = True Then
                brushFond.Color = controle.backcolor
                penFond.Color = controle.backcolor
                Exit For
            End If
        Next controle
        ' Same scan for the circle outline colour, taken from the first ticked control in Panel9.
        For Each controle In Fform1.Panel9.Controls
            If controle.checked = True Then
                penlimites.Color = controle.backcolor
                Exit For
            End If
        Next controle


        'ajouté pour empêcher que le cercle soit noir
        If penlimites.Color = brushFond.Color And TypeCarteEnCours <> "CerclesColores" Then
            penlimites.Color = Color.White
        End If

        'transformation en postscript
        sCercleCirconference = CouleurContoursGdiToAI(penlimites.Color)

        ' C3f_Negatif_Positif is True only when positive and non-positive circles both exist.
        ' Negatif_Positif_Cercles becomes 3 for mixed signs, otherwise 1 or 2 from the sign of the
        ' first circle, so CarteEnCercles needs an element at index 1.
        Dim Negatif_Positif As Boolean = C3f_Negatif_Positif()
        Negatif_Positif_Cercles = If(Negatif_Positif, 3, If(CarteEnCercles(1).ValeurStatPositive, 1, 2))

        ' With a black outline and a black fill, single-sign maps switch the outline to white;
        ' mixed-sign maps keep black because their disks are red or blue, not the fill colour.
        If penlimites.Color = Color.Black And brushFond.Color = Color.Black Then
            Select Case Negatif_Positif
                Case True
                Case False
                    penlimites.Color = Color.White
            End Select

        End If

        'bleu
        sBleu = CouleurSurfacesGdiToAI(brBlue.Color)

        'rouge
        sRouge = CouleurSurfacesGdiToAI(brRed.Color)

        ' Contour strings for hollow circles, which are outlined in red or blue instead of filled.
        sBleuContour = CouleurContoursGdiToAI(pBlue.Color)
        sRougeContour = CouleurContoursGdiToAI(pRed.Color)

        'fond
        sFond = CouleurSurfacesGdiToAI(brushFond.Color)
        sCercleCirconference = CouleurContoursGdiToAI(penlimites.Color)

        sFondContour = CouleurContoursGdiToAI(penFond.Color)

        ' penFond starts at width 2 but is reset to 4 or 2 for each hollow circle below.
        penlimites.Width = 1
        penFond.Width = 2

        NomFichierMetaFile = ""

        ' For "Choro+Cercles" no new drawing space is defined: the circles go onto the surface the
        ' choropleth already drew, which C2b_ChoroNominaleTracer does not transfer or release for
        ' that map type.
        Select Case TypeCarteEnCours

            'autres que cartes cercles+choro en superposition
            Case Is <> "Choro+Cercles"

                Select Case TypeAffichage

                    Case "MetaFile"
                        ' The metafile name comes, in this order of priority, from multiple
                        ' display, from a macro file name when one is set, or from
                        ' FichierMetaFile.
                        If YaAffichageMultiple = True Then
                            NomFichierMetaFile = FichierMetaFileAffichageMultiple()
                        ElseIf Len(FichierCarteMacro) > 0 Then
                            NomFichierMetaFile = FichierCarteMacro
                        Else
                            NomFichierMetaFile = FichierMetaFile()
                        End If

                    Case "Ecran"
                        NomFichierMetaFile = ""

                End Select
                ' An empty file name is passed for screen drawing.
                DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierMetaFile)
        End Select

        'les deux tracés suivants ne sont pas postscriptés
        C0_CadreTracer()
        ' Frame and dressing are both drawn before the circles, so the circles cover them.
        C0_HabillageTracer(TypeAffichage)

        'valeurs dans le tableau des cercles
        lCerclesNb = UBound(CarteEnCercles)

        CerclesGestionOptions()

        'proportionnalité
        If Not (Fform1.CheckBox27.Checked = True Or Fform1.CheckBox28.Checked = True Or Fform1.CheckBox29.Checked = True Or Fform1.CheckBox34.Checked = True) Then
            'on a coché pour ne pas afficher, et pas de taille pour cercle de valeur nulle

            lCerclesNbReelNonNuls = UBound(CarteEnCercles)
            'trier le tableau par proportions
            Dim PlaceCercles(lCerclesNbReelNonNuls) As Double
            ' Index 0 of CarteEnCercles is not used; keys are stored from index 1 so they line up
            ' with the circles, using absolute values.
            For I = 1 To lCerclesNbReelNonNuls
                PlaceCercles(I) = CarteEnCercles(I).ValeurStatCercleAbs
            Next
            ' Sorts elements 1 to the upper bound of both arrays by key, reordering CarteEnCercles
            ' along with it while element 0 is left out. With absolute values 5, 20 and 1, the
            ' order becomes 1, 5, 20.
            Array.Sort(PlaceCercles, CarteEnCercles, 1, CInt(lCerclesNbReelNonNuls))

            'va de la fin vers le début pour que le cercle du dessus soit petit
            For I = lCerclesNb To 1 Step -1

                ' Walking backwards draws the largest circle first: in the example above 20 is
                ' drawn, then 5, then 1 on top, so small circles stay visible.
                With CarteEnCercles(I)

                    ' Circles with a zero value are skipped entirely and keep whatever Disque and
                    ' *Post values they already had.
                    If .ValeurStatCercleAbs <> 0 Then

                        ' lCercleHaut holds the top edge (Y) and lCercleGauche the left edge (X)
                        ' of the bounding square. For centre (100, 50) and radius 7.6, left is 92,
                        ' top is 42 and the diameter is 15.
                        lCercleHaut = CInt(.CoordCercleEcran.Y - .RayonCercleEcran)
                        lCercleGauche = CInt(.CoordCercleEcran.X - .RayonCercleEcran)
                        ' CInt rounds half to even, so a radius of 0.25 gives 0.5 and a diameter
                        ' of 0.
                        ldiam = CInt(.RayonCercleEcran * 2)

                        ' On a point grid a diameter of 1 is raised to 2; a diameter of 0 stays 0.
                        ' For a radius of 0.6 the diameter 1.2 rounds to 1 and becomes 2.
                        If YaGrillePoints = True Then
                            If ldiam < 2 And ldiam <> 0 Then
                                ldiam = 2
                            End If
                        End If

                        ' The threshold comes from TextBox12 through Val. A circle is filled when
                        ' its absolute value lies below the threshold, or when the threshold is
                        ' negative; otherwise only its outline is drawn. With threshold 10, value
                        ' 4 gives a disk while 10 and 25 give hollow circles.
                        dblValeur = Val(Fform1.TextBox12.Text)
                        If dblValeur > .ValeurStatCercleAbs Or dblValeur < 0 Then

                            'cercles hors seuil mini
                            '---------------------------------------------------
                            .Disque = True

                            ' With mixed signs the disk colour follows the sign; otherwise every
                            ' disk takes the Panel8 fill colour.
                            If Negatif_Positif = True Then

                                'le cercle positif ou négatif
                                If .ValeurStatPositive Then

                                    'TRANSPARENCE
                                    If Fform1.RadioButton52.Checked = True Then

                                        ' RadioButton52 selects a radial gradient: pGraphicsPath
                                        ' is reset and reused for each circle, and each brush made
                                        ' from it is disposed right after filling.
                                        pGraphicsPath.Reset()
                                        pGraphicsPath.AddEllipse(lCercleGauche, lCercleHaut, ldiam, ldiam)

                                        pthGrBrush1 = New _
                                         System.Drawing.Drawing2D.PathGradientBrush( _
                                         pGraphicsPath)

                                        ' ldiam / 2 is a floating division, so the centre can fall
                                        ' on a half pixel: left 92 with diameter 15 gives 99.5.
                                        CenterPoint.X = lCercleGauche + ldiam / 2
                                        CenterPoint.Y = lCercleHaut + ldiam / 2

                                        'centre blanc, pourtour de la couleur du cercle
                                        pthGrBrush1.CenterPoint = CenterPoint
                                        pthGrBrush1.CenterColor = Color.White

                                        colors(0) = brRed.Color
                                        pthGrBrush1.SurroundColors = colors
                                        AffichageCarte.FillEllipse(pthGrBrush1, lCercleGauche, lCercleHaut, ldiam, ldiam)

                                        pthGrBrush1.Dispose()

                                    Else
                                        AffichageCarte.FillEllipse(brRed, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                        .CouleurDisquePost = sRouge
                                    End If
                                Else
                                    If Fform1.RadioButton52.Checked = True Then

                                        pGraphicsPath.Reset()
                                        pGraphicsPath.AddEllipse(lCercleGauche, lCercleHaut, ldiam, ldiam)

                                        pthGrBrush1 = New _
                                         System.Drawing.Drawing2D.PathGradientBrush( _
                                         pGraphicsPath)

                                        CenterPoint.X = lCercleGauche + ldiam / 2
                                        CenterPoint.Y = lCercleHaut + ldiam / 2

                                        'centre blanc, pourtour de la couleur du cercle
                                        pthGrBrush1.CenterPoint = CenterPoint
                                        pthGrBrush1.CenterColor = Color.White

                                        colors(0) = brBlue.Color
                                        pthGrBrush1.SurroundColors = colors
                                        AffichageCarte.FillEllipse(pthGrBrush1, lCercleGauche, lCercleHaut, ldiam, ldiam)

                                        pthGrBrush1.Dispose()

                                    Else
                                        AffichageCarte.FillEllipse(brBlue, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                        .CouleurDisquePost = sBleu
                                    End If
                                End If

                            Else

                                ' Single-sign maps use the Panel8 fill colour, either as a
                                ' gradient or as a plain fill.
                                If Fform1.RadioButton52.Checked = True Then

                                    pGraphicsPath.Reset()
                                    pGraphicsPath.AddEllipse(lCercleGauche, lCercleHaut, ldiam, ldiam)

                                    pthGrBrush1 = New _
                                       System.Drawing.Drawing2D.PathGradientBrush( _
                                       pGraphicsPath)

                                    CenterPoint.X = lCercleGauche + ldiam / 2
                                    CenterPoint.Y = lCercleHaut + ldiam / 2

                                    'centre blanc, pourtour de la couleur du cercle
                                    pthGrBrush1.CenterPoint = CenterPoint
                                    pthGrBrush1.CenterColor = Color.White

                                    colors(0) = brushFond.Color
                                    pthGrBrush1.SurroundColors = colors
                                    AffichageCarte.FillEllipse(pthGrBrush1, lCercleGauche, lCercleHaut, ldiam, ldiam)

                                    pthGrBrush1.Dispose()

                                Else
                                    'les cercles ont la couleur de fond choisie
                                    AffichageCarte.FillEllipse(brushFond, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                    .CouleurDisquePost = sFond

                                End If

                            End If
                            'pour tous, les cercles ont la même couleur de contour
                            AffichageCarte.DrawEllipse(penlimites, lCercleGauche, lCercleHaut, ldiam, ldiam)
                            ' Every disk, whatever its fill, gets the penlimites outline of width
                            ' 1, and its contour string is recorded here.
                            .CouleurCirconferencePost = sCercleCirconference

                        Else

                            'c'est un cercle evide, on ne fait qu'un trait
                            '---------------------------------------------------------
                            .Disque = False

                            ' Hollow circles use a thicker stroke: 4 pixels on a single map and 2
                            ' in multiple display. The widths are reassigned for each hollow
                            ' circle.
                            If YaAffichageMultiple = False Then
                                pRed.Width = 4
                                pBlue.Width = 4
                                penFond.Width = 4
                            Else
                                pRed.Width = 2
                                pBlue.Width = 2
                                penFond.Width = 2
                            End If

                            ' Hollow outlines are red or blue by sign on mixed maps, and in the
                            ' Panel8 fill colour otherwise.
                            If Negatif_Positif = True Then

                                If .ValeurStatPositive Then
                                    AffichageCarte.DrawEllipse(pRed, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                    .CouleurCirconferencePost = sRougeContour
                                Else
                                    AffichageCarte.DrawEllipse(pBlue, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                    .CouleurCirconferencePost = sBleuContour
                                End If

                            Else

                                AffichageCarte.DrawEllipse(penFond, lCercleGauche, lCercleHaut, ldiam, ldiam)
                                .CouleurCirconferencePost = sFondContour

                            End If

                        End If

                    End If

                End With

            Next I

            '----------LA CARTE EST TRACEE---------------

            'on remet dans l'ordre le tableau des cercles
            lCerclesNbReelNonNuls = UBound(CarteEnCercles)
            'trier le tableau par proportions
            ReDim PlaceCercles(lCerclesNbReelNonNuls)
            For I = 1 To lCerclesNbReelNonNuls
                PlaceCercles(I) = CarteEnCercles(I).ValeurStatCercleSignee

            Next
            ' The array is sorted again, this time by signed value, so C3e_CerclesLegende and any
            ' later reader of CarteEnCercles see ascending signed order: values -8, 3 and -1 end
            ' up as -8, -1, 3.
            Array.Sort(PlaceCercles, CarteEnCercles, 1, CInt(lCerclesNbReelNonNuls))

            '--------------------

            'maintenant il faut juste tracer la légende
            If EMFsansLegende = True Then Exit Sub
            ' This legend call is skipped when EMFsansLegende is True, and so are the picture box
            ' transfer, the metafile release and DialogueCercle at the end of the method.
            Call C3e_CerclesLegende(lCerclesMinX, lCerclesMinY, TypeAffichage)

        Else

            'on affiche les noms
            ' The size of the names is the one chosen in NumericUpDown17 (6, 8, 10 or 12, as the
            ' macro sets it); the AI and SVG exports read it again from SizeNom.
            SizeNom = Fform1.NumericUpDown17.Value
            ' The font is sized in pixels; size 6 is drawn at 7, and any other size is used as
            ' chosen.
            TaillePoliceNoms = (SizeNom)
            If TaillePoliceNoms = 6 Then
                TaillePoliceNoms = 7
            End If

            Dim policenom As New Font("Arial Narrow", TaillePoliceNoms, FontStyle.Regular, _
                    GraphicsUnit.Pixel)

            Dim rectnoms As Rectangle()
            Dim rectnomcourant As Rectangle

            ' rectnoms(I) holds the label box of circle I; index 0 is not used.
            ReDim rectnoms(lCerclesNb)

            'préparation d'un tableau pour les identifiants
            ReDim LocIdentifiant(lCerclesNb)
            ' ReDim without Preserve clears the previous contents. These arrays are not declared
            ' in this method, so the identifier, chosen side and text of each label outlive this
            ' call.
            ReDim TousLesNoms(lCerclesNb)

            '------------------------
            'procédure spéciale pour affichage des noms

            Dim indicenomsvus As Long
            indicenomsvus = 0

            Dim lrectangleActuel As Integer
            Dim bIntersect As Object
            Dim lrJ As Long

            Dim lPositionEssai As Integer
            Dim rectnomfixe As Rectangle
            Dim rectnomvoisin As Rectangle
            Dim rectnomessai As Rectangle
            Dim rectnomretenu As Rectangle


            ' Rotating side for labels that still overlap after four moves: 1 right, 2 left, 3
            ' below, 4 above, then back to 1. It starts at 1 and carries over from one circle to
            ' the next.
            Dim lnompositionreel As Long    'si chevauchement
            Dim irectacomparer As Rectangle

            'faute de mieux, prend la première position
            lnompositionreel = 1

            NumeroEtiquette = 0

            'COULEUR DES CERCLES
            sFond = CouleurSurfacesGdiToAI(Color.Red)      'rouge
            sFondContour = CouleurContoursGdiToAI(Color.Red)

            'Déterminer les positions possibles d'affichage

            lPositionEssai = 1
            ' It is decremented before use, so with 3 circles the labels are numbered 3, 2, 1 for
            ' I = 1, 2, 3.
            NumeroEtiquette = lCerclesNb + 1  'pour position des noms dans l'index'
            For I = 1 To lCerclesNb

                NumeroEtiquette -= 1

                With CarteEnCercles(I)

                    l1 = CInt(.CoordCercleEcran.Y - 1)
                    r1 = CInt(.CoordCercleEcran.X - 1)

                    '***************      NOTER L'IDENTIFIANT DE DESTINATION
                    LocIdentifiant(I).IdenLoc = .IdenCercle
                    ' Default side, overwritten by whichever position is finally kept.
                    LocIdentifiant(I).IdenPos = "droite"

                    ' The parts are number, identifier, name and value, each added only when its
                    ' checkbox is ticked and joined by single spaces, with no space before the
                    ' first. With a point as decimal separator, number 3, identifier 75, name
                    ' Paris and value 12.346 give "3 75 Paris 12.35".
                    txt = ""

                    'on accumule d'abord le numéro puis l'ID puis le nom puis la stat
                    If txt = "" Then
                        If Fform1.CheckBox34.Checked = True Then
                            txt = txt & Trim(NumeroEtiquette.ToString)
                        End If
                    Else
                        If Fform1.CheckBox34.Checked = True Then
                            txt = txt & Trim(NumeroEtiquette.ToString)
                        End If
                    End If

                    If txt = "" Then
                        If Fform1.CheckBox27.Checked = True Then
                            txt = txt & .IdenCercle
                        End If
                    Else
                        If Fform1.CheckBox27.Checked = True Then
                            txt = txt & " " & .IdenCercle
                        End If
                    End If

                    If txt = "" Then
                        If Fform1.CheckBox28.Checked = True Then
                            txt = txt & .NomCercle
                        End If
                    Else
                        If Fform1.CheckBox28.Checked = True Then
                            txt = txt & " " & .NomCercle
                        End If
                    End If

                    ' Rounded to two decimals; ToString then uses the current culture's decimal
                    ' separator.
                    dblValeurStat = Math.Round(.ValeurStatCercleSignee, 2)

                    If txt = "" Then
                        If Fform1.CheckBox29.Checked = True Then
                            txt = txt & Trim(dblValeurStat.ToString)
                        End If
                    Else
                        If Fform1.CheckBox29.Checked = True Then
                            txt = txt & " " & Trim(dblValeurStat.ToString)
                        End If
                    End If

                    ' The text is kept per circle so the second pass can measure it again and the
                    ' drawing pass can print it.
                    TousLesNoms(I) = RTrim(txt)


                    ' Anchor point passed to the BoxText routines: 1 pixel right of the centre and
                    ' 3 pixels above it.
                    newleft = CInt(.CoordCercleEcran.X + 1)

                    newtop = CInt(.CoordCercleEcran.Y - 3)


                    'taille de l'étiquette
                    Dim wordsize As Object = AffichageCarte.MeasureString(txt, policenom)

                    ' MeasureString returns a SizeF, held here as Object, so Width and Height are
                    ' read by late binding.
                    Dim hTexte As Integer = CInt(Round(wordsize.Height, 0))

                    ' Half sizes use Math.Round, which rounds half to even: a height of 13 gives
                    ' 6.5, which rounds to 6.
                    Dim hMore As Integer = CInt(Round(hTexte / 2, 0))

                    Dim wdTexte As Integer = CInt(Round(wordsize.Width))

                    Dim wdMore As Integer = CInt(Round(wdTexte / 2, 0))

                    ' on en essaie 4 possibilités +++++++++++++++++

                    'droite adaptée
                    If lPositionEssai = 1 Then

                        ' The first side tried rotates with the circle index: circle 1 right, 2
                        ' left, 3 below, 4 above, 5 right again, and so on.
                        BoxTextDroite(SizeNom, newleft, newtop, hMore, _
                            hTexte, wdMore, wdTexte, _
                            hheight, hWidth, RectNom)

                        LocIdentifiant(I).IdenPos = "droite"

                        'gauche adaptée
                    ElseIf lPositionEssai = 2 Then

                        BoxTextGauche(SizeNom, newleft, newtop, hMore, _
                                 hTexte, wdMore, wdTexte, _
                                 hheight, hWidth, RectNom)

                        LocIdentifiant(I).IdenPos = "gauche"

                        'dessous
                    ElseIf lPositionEssai = 3 Then

                        BoxTextDessous(SizeNom, newleft, newtop, hMore, _
                                 hTexte, wdMore, wdTexte, _
                                 hheight, hWidth, RectNom)

                        LocIdentifiant(I).IdenPos = "dessous"

                        'dessus
                    ElseIf lPositionEssai = 4 Then

                        BoxTextDessus(SizeNom, newleft, newtop, hMore, _
                                 hTexte, wdMore, wdTexte, _
                                 hheight, hWidth, RectNom)

                        LocIdentifiant(I).IdenPos = "dessus"

                    End If

                    'on teste si le rect actuel touche un des rectangles précédents

                    indicenomsvus += 1

                    rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                    rectnoms(indicenomsvus) = rectnomcourant

                    ' Counts the overlaps found for this label. Each overlap moves the label to
                    ' the next of right, left, below and above and restarts the scan from the
                    ' first earlier label. The fifth overlap picks a side from lnompositionreel
                    ' and accepts it without testing, so each label moves at most five times.
                    lrectangleActuel = 0

lautredessus:
                    ' Only labels of earlier circles, slots 1 to I - 1, are compared.
                    For lrJ = 1 To indicenomsvus - 1

                        irectacomparer = rectnoms(lrJ)

                        bIntersect = False

                        If irectacomparer.IntersectsWith(rectnomcourant) Then
                            bIntersect = True
                            lrectangleActuel += 1

                            ' The first retry is on the right, even when the initial side was
                            ' already right.
                            If lrectangleActuel = 1 Then


                                BoxTextDroite(SizeNom, newleft, newtop, hMore, _
                                    hTexte, wdMore, wdTexte, _
                                     hheight, hWidth, RectNom)

                                'on reteste bintersect
                                rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                                rectnoms(indicenomsvus) = rectnomcourant

                                LocIdentifiant(I).IdenPos = "droite"
                                GoTo lautredessus

                            ElseIf lrectangleActuel = 2 Then

                                BoxTextGauche(SizeNom, newleft, newtop, hMore, _
                                     hTexte, wdMore, wdTexte, _
                                     hheight, hWidth, RectNom)

                                'on reteste bintersect
                                rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                                rectnoms(indicenomsvus) = rectnomcourant
                                LocIdentifiant(I).IdenPos = "gauche"
                                GoTo lautredessus

                            ElseIf lrectangleActuel = 3 Then

                                BoxTextDessous(SizeNom, newleft, newtop, hMore, _
                                     hTexte, wdMore, wdTexte, _
                                     hheight, hWidth, RectNom)
                                'on reteste bintersect
                                rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                                rectnoms(indicenomsvus) = rectnomcourant
                                LocIdentifiant(I).IdenPos = "dessous"
                                GoTo lautredessus

                            ElseIf lrectangleActuel = 4 Then

                                BoxTextDessus(SizeNom, newleft, newtop, hMore, _
                                     hTexte, wdMore, wdTexte, _
                                     hheight, hWidth, RectNom)
                                'on reteste bintersect
                                rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                                rectnoms(indicenomsvus) = rectnomcourant
                                LocIdentifiant(I).IdenPos = "dessus"
                                GoTo lautredessus

                            ElseIf lrectangleActuel = 5 Then

                                ' 1 nouvelle position à tour de rôle
                                lCerclesSignesNb += 1

                                ' lnompositionreel - 1 selects right, left, below or above, then
                                ' steps on, wrapping from above back to right.
                                Select Case lnompositionreel - 1
                                    Case 0

                                        BoxTextDroite(SizeNom, newleft, newtop, hMore, _
                                         hTexte, wdMore, wdTexte, _
                                         hheight, hWidth, RectNom)

                                        LocIdentifiant(I).IdenPos = "droite"
                                        lnompositionreel += 1
                                    Case 1

                                        BoxTextGauche(SizeNom, newleft, newtop, hMore, _
                                     hTexte, wdMore, wdTexte, _
                                     hheight, hWidth, RectNom)
                                        LocIdentifiant(I).IdenPos = "gauche"

                                        lnompositionreel += 1

                                    Case 2
                                        BoxTextDessous(SizeNom, newleft, newtop, hMore, _
                                         hTexte, wdMore, wdTexte, _
                                         hheight, hWidth, RectNom)
                                        LocIdentifiant(I).IdenPos = "dessous"
                                        lnompositionreel += 1

                                    Case 3

                                        BoxTextDessus(SizeNom, newleft, newtop, hMore, _
                                         hTexte, wdMore, wdTexte, _
                                         hheight, hWidth, RectNom)
                                        LocIdentifiant(I).IdenPos = "dessus"
                                        lnompositionreel = 1

                                End Select
                            End If

                            ' The fallback box is stored and the scan ends with Exit For, so this
                            ' box may still overlap an earlier one.
                            rectnomcourant = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                            rectnoms(indicenomsvus) = rectnomcourant

                            bIntersect = False

                            Exit For

                        End If

                    Next lrJ
                End With

                ' In label mode every circle records red as both its surface and contour colour.
                CarteEnCercles(I).CouleurDisquePost = sFond
                CarteEnCercles(I).CouleurCirconferencePost = sFondContour

                ' Advances the initial side for the next circle, wrapping from 4 back to 1.
                lPositionEssai += 1
                If lPositionEssai > 4 Then
                    lPositionEssai = 1
                End If

            Next I

            'on essaie les 4 positions autour de chaque nom qui chevauche un nom précédent
            For I = 1 To lCerclesNb

                rectnomfixe = rectnoms(I)

lachevauchementresolu:
                For lrJ = I + 1 To lCerclesNb

                    rectnomvoisin = rectnoms(lrJ)

                    If rectnomfixe.IntersectsWith(rectnomvoisin) Then

                        With CarteEnCercles(lrJ)

                            newleft = CInt(.CoordCercleEcran.X)

                            newtop = CInt(.CoordCercleEcran.Y)

                        End With

                        'taille de l'étiquette
                        Dim wordsize As Object = AffichageCarte.MeasureString(TousLesNoms(lrJ), policenom)

                        Dim hTexte As Integer = CInt(Round(wordsize.Height, 0))

                        Dim hMore As Integer = CInt(Round(hTexte / 2, 0))

                        Dim wdTexte As Integer = CInt(Round(wordsize.Width))

                        Dim wdMore As Integer = CInt(Round(wdTexte / 2, 0))

                        'a droite
                        BoxTextDroite(SizeNom, newleft, newtop, hMore, _
                                hTexte, wdMore, wdTexte, _
                                hheight, hWidth, RectNom)

                        'teste si la présente comparée l'intersecte, étendue d'un pixel
                        rectnomessai = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                        ' Rectangle is a structure, so rectnomretenu keeps the unexpanded box
                        ' while rectnomessai is inflated for the one-pixel margin test.
                        rectnomretenu = rectnomessai
                        rectnomessai.Inflate(1, 1)

                        If Not rectnomfixe.IntersectsWith(rectnomessai) Then
                            rectnoms(lrJ) = rectnomretenu
                            LocIdentifiant(lrJ).IdenPos = "droite"
                            GoTo lachevauchementresolu
                        End If

                        'on retente à gauche
                        BoxTextGauche(SizeNom, newleft, newtop, hMore, _
                           hTexte, wdMore, wdTexte, _
                           hheight, hWidth, RectNom)

                        rectnomessai = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                        rectnomretenu = rectnomessai
                        rectnomessai.Inflate(1, 1)

                        If Not rectnomfixe.IntersectsWith(rectnomessai) Then
                            rectnoms(lrJ) = rectnomretenu
                            LocIdentifiant(lrJ).IdenPos = "gauche"
                            GoTo lachevauchementresolu
                        End If

                        'en bas
                        BoxTextDessous(SizeNom, newleft, newtop, hMore, _
                           hTexte, wdMore, wdTexte, _
                           hheight, hWidth, RectNom)

                        rectnomessai = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                        rectnomretenu = rectnomessai
                        rectnomessai.Inflate(1, 1)

                        If Not rectnomfixe.IntersectsWith(rectnomessai) Then
                            rectnoms(lrJ) = rectnomretenu
                            LocIdentifiant(lrJ).IdenPos = "dessous"
                            GoTo lachevauchementresolu
                        End If

                        'en haut
                        BoxTextDessus(SizeNom, newleft, newtop, hMore, _
                            hTexte, wdMore, wdTexte, _
                            hheight, hWidth, RectNom)

                        rectnomessai = New Rectangle(RectNom.Left, RectNom.Top, hWidth, hheight)
                        rectnomretenu = rectnomessai
                        rectnomessai.Inflate(1, 1)

                        ' Last side: when it does not clear label I, the loop moves on to the next
                        ' J with J unchanged.
                        If Not rectnomfixe.IntersectsWith(rectnomessai) Then
                            rectnoms(lrJ) = rectnomretenu
                            LocIdentifiant(lrJ).IdenPos = "dessus"
                        End If

                    End If

                Next lrJ

            Next I

            'écriture des noms
            AffichageCarte.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

            NumeroEtiquette = lCerclesNb + 1  'pour position des noms dans l'index'
            For I = 1 To lCerclesNb

                With CarteEnCercles(I)

                    txt = TousLesNoms(I)

                    RectNom.Top = rectnoms(I).Top
                    RectNom.Bottom = rectnoms(I).Bottom
                    RectNom.Left = rectnoms(I).Left
                    RectNom.Right = rectnoms(I).Right

                    ' Each box is filled pale green, and its text is printed anti-aliased in black
                    ' one pixel up and left of the box corner.
                    AffichageCarte.FillRectangle(Brushes.PaleGreen, rectnoms(I))
                    AffichageCarte.DrawString(txt, policenom, Brushes.Black, _
                            CInt(RectNom.Left - 1), _
                            CInt(RectNom.Top - 1))

                End With

            Next I

            'dessin des points au-dessus
            For I = 1 To lCerclesNb

                ' Dots come after the labels, so each centre stays visible above any box; r1 and
                ' l1 put the corner of the 2 by 2 pixel dot one pixel up and left of the centre.
                With CarteEnCercles(I)

                    l1 = CInt(.CoordCercleEcran.Y - 1)
                    r1 = CInt(.CoordCercleEcran.X - 1)

                    AffichageCarte.DrawEllipse(penRouge, r1, l1, 2, 2)
                    AffichageCarte.FillEllipse(Brushes.Red, r1, l1, 2, 2)

                End With

            Next I

        End If

        ' The bitmap is copied to the picture box only after all drawing; then the metafile is
        ' released and DialogueCercle is called.
        TransfererGraphicsVersPictureBox(CarteBitmap)

        Call LibererFichierMetafile(MetaFichier)

        Call DialogueCercle()

    End Sub



    ''' <summary>
    ''' Draws the nominal choropleth: one brush per colour in Panel1, and each polygon of CarteChoro
    ''' filled with the brush of its class. It then draws the dressing, the legend, the bar chart of
    ''' counts and, if asked, the contiguity graph. For "Choro+Cercles" the transfer and metafile
    ''' release are left undone here; C3d_CerclesTracer, which skips defining a new surface for that
    ''' type, performs them.
    ''' </summary>
    Public Sub C2b_ChoroNominaleTracer(ByVal TypeAffichage As String)
        Dim PinceauPaysContour As New Pen(Color.SlateGray)
        Dim CouleurPsPinceauPaysContour As String = CouleurContoursGdiToAI(PinceauPaysContour.Color)

        PinceauPaysContour.Width = 1
        PinceauPaysContour.LineJoin = Drawing2D.LineJoin.Bevel

        Dim FichierMeta As String = ""
        Select Case TypeAffichage
            Case "MetaFile"
                '...Définir le fichier Metafile
                If YaAffichageMultiple Then
                    FichierMeta = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then
                        FichierMeta = FichierCarteMacro
                    Else
                        FichierMeta = FichierMetaFile()
                    End If
                End If
            Case "Ecran"
                FichierMeta = ""
        End Select
        '...Définir l'espace graphique
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierMeta)

        '...Dimensionner la série des couleurs
        ReDim _
            PinceauxChoro(138), _
            PinceauxChoroPost(138)
        ' Brushes and their strings share indexes 0 to 138. Only every other control of Panel1
        ' gives a colour: the odd test on j keeps the 1st, 3rd, 5th and so on, so controls c1 to
        ' c6 give brushes 1, 2 and 3 from c1, c3 and c5. A 277th control would push i to 139, past
        ' the end of the arrays.
        Dim Z As Object
        Dim j As Double = 0
        Dim i As Long = 0
        For Each Z In Fform1.Panel1.Controls
            j = j + 1
            If j / 2 <> Int(j / 2) Then
                i = i + 1
                PinceauxChoro(i) = New SolidBrush(Z.backcolor)
                PinceauxChoroPost(i) = CouleurSurfacesGdiToAI(PinceauxChoro(i).Color)
            End If
        Next

        '...Introduire le blanc pour les valeurs à zéro

        PinceauxChoro(0) = New SolidBrush(Color.White)
        ' Index 0 is white for zero values, set after the loop so no panel colour can replace it.
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        '...Effectuer le tracé
        Dim N As Long

        ' Only the frame comes before the polygons; C0_HabillageTracer runs after them, so the
        ' dressing stays on top.
        C0_CadreTracer()

        '...Tracer
        For N = 1 To UBound(CarteChoro)
            With CarteChoro(N)
                ' Only entries for which IsFiltrer returns True are drawn, and the fill is skipped
                ' when NumCoordAI is below 3.
                If IsFiltrer(.ValeurModalChoro) Then
                    If .NumCoordAI < 3 Then
                        '...On ne remplit pas.
                    Else
                        ' The class number indexes both brush arrays directly, so it must lie
                        ' between 0 and 138.
                        AffichageCarte.FillPolygon(PinceauxChoro(.ClasseStatCouleur), .CoordChoroEcran)
                        .CouleurChoroSurfacePost = PinceauxChoroPost(.ClasseStatCouleur)
                        ' A class-0 polygon sets EffectifModalite(0) to 1, which makes
                        ' C2c_ChoroNominaleLegende add an extra row for it.
                        If .ClasseStatCouleur = 0 Then
                            EffectifModalite(0) = 1
                        End If

                        ' CheckBox3 adds slate grey borders of width 1.
                        If Fform1.CheckBox3.Checked Then
                            AffichageCarte.DrawPolygon(PinceauPaysContour, .CoordChoroEcran)
                            .CouleurChoroContourPost = CouleurPsPinceauPaysContour
                        End If
                    End If
                End If
            End With
        Next N
        C0_HabillageTracer(TypeAffichage)

        '...Légender
        If EMFsansLegende = False Then
            ' The cursor is reset before the legend, which then sets it to its own end point; the
            ' bar chart is drawn below that point.
            LegendeLastXEcran = 0
            LegendeLastYEcran = 0
            C2c_ChoroNominaleLegende(TypeAffichage)

            '...Préparer le tracé des symboles proportionnels
            C2d_ChoroNominaleDiagramBatons()

            ' The contiguity graph is drawn only for the "Choro_VariableNominale" type with
            ' CheckBox26 ticked.
            Select Case TypeCarteEnCours
                Case "Choro_VariableNominale"
                    If Fform1.CheckBox26.Checked = True Then
                        C12a_ChoroGrapheContiguitesLancer()
                    End If
            End Select


            ' Both the transfer and the release sit inside the legend branch, so they are skipped
            ' when EMFsansLegende is True as well as for "Choro+Cercles".
            If TypeCarteEnCours <> "Choro+Cercles" Then
                TransfererGraphicsVersPictureBox(CarteBitmap)
                LibererFichierMetafile(MetaFichier)
            End If
        End If
    End Sub

#Region "C2c ChoroplethNominaleSurface"

    ''' <summary>
    ''' Draws the title from ListBox1, then one row per modality that passes IsFiltrer: a square
    ''' filled with the brush of the same index and the text "name N=count". An outlined square
    ''' labelled from resource R221 follows when class 0 occurred. Positions scale with the form
    ''' size, and the end point is left in LegendeLastXEcran and LegendeLastYEcran.
    ''' </summary>
    Private Sub C2c_ChoroNominaleLegende(ByVal TypeAffichage As String)
        '---------------------------------------------------------
        'Tracer la legende ds la carte
        '---------------------------------------------------------
        Dim texte As String
        ' The sizes are held as Long and used as pixel font sizes: 11 and 9 on a single map, 9 and
        ' 6 in multiple display.
        Dim tailleTitre, tailleVar As Long
        If YaAffichageMultiple = False Then
            tailleTitre = 11.0#
            tailleVar = 9.0#
        Else
            tailleTitre = 9.0#
            tailleVar = 6.0#
        End If
        Dim fTitre As New Font("Arial", tailleTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim fTexte As New Font("Arial", tailleVar, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        Dim unCrayon As Object = New Pen(Color.Black)

        ' With a form 1000 pixels wide, XDepartLegende is 500.
        Dim XDepartLegende As Integer = CInt(Fform1.Width * 0.5)    'x de départ du carre de la première modalite
        Dim YDepartLegende As Integer = CInt(Fform1.Height - 130)   'y de départ du carre de la première modalite
        Dim XLegende, YLegende As Integer 'x et y du carre de legende en cours
        Dim LargeurCarre, HauteurCarre As Double
        ' The square width is 4 % of XDepartLegende, 20 pixels for that form. Its height is 2/5 of
        ' the width, 8 pixels, or 2/7, about 5.7 pixels, beyond 25 modalities.
        LargeurCarre = XDepartLegende / 100 * 4
        If nModalites > 25 Then
            HauteurCarre = LargeurCarre / 7 * 2
        Else
            HauteurCarre = LargeurCarre / 5 * 2
        End If
        ' Horizontal start of the title and of the squares: 550 pixels for a form 1000 wide.
        Dim DecalageTopTexteCarte As Double = Fform1.Width * 0.55 'moitié texte à gauche, carre à droite 
        Dim DecalageLeftTexteLegende As Double = 15

        ' Multiple display halves the sizes: square 10 by 4, start 275 moved to 265, and a
        ' vertical offset of 2.
        If YaAffichageMultiple = True Then
            XDepartLegende = CInt(XDepartLegende / 2)
            YDepartLegende = CInt(YDepartLegende / 2)
            LargeurCarre /= 2
            HauteurCarre /= 2
            DecalageTopTexteCarte /= 2
            DecalageTopTexteCarte -= 10
            DecalageLeftTexteLegende = 2
        End If

        '-----------------------
        'Titre 
        XLegende = CInt(DecalageTopTexteCarte)
        YLegende = CInt(DecalageLeftTexteLegende)
        ' DrawString takes x then y: DecalageTopTexteCarte carries a horizontal position and
        ' DecalageLeftTexteLegende a vertical one.
        AffichageCarte.DrawString(Fform1.ListBox1.SelectedItem, fTitre, unBrush, XLegende, YLegende) 'Titre 
        '------------------------
        'Modalites 

        Dim YLegendeCarre As Integer = CInt(YLegende + HauteurCarre * 1.2 + 2)
        ' The first row base is 15 + 8 × 1.2 + 2 = 26.6, which CInt rounds to 27, and the text
        ' starts 1.2 square widths right of the squares, at 574.
        Dim XLegendeCarre As Integer = CInt(DecalageTopTexteCarte + LargeurCarre * 1.2)
        Dim DecalageCarreY As Double = HauteurCarre * 0.5
        Dim DecalageLigneY As Double
        ' Row step as a share of the square height: 6.4 pixels for the 8-pixel square, or 5.6
        ' beyond 50 modalities.
        If nModalites <= 50 Then
            DecalageLigneY = HauteurCarre * 0.8
        Else
            DecalageLigneY = HauteurCarre * 0.7
        End If
        unBrush = New SolidBrush(Color.Black) ' Couleur de la valeur du paramétre

        ' Each row puts its text at the base plus the step, minus 2, and its square at the base
        ' plus half a square height, then moves the base to the square top plus the step. With
        ' base 27, step 6.4 and half height 4: text at 31, square at 31, next base 37, so rows are
        ' about 10 pixels apart. Filtered modalities are skipped without leaving a gap.
        For i As Long = 1 To nModalites
            If IsFiltrer(Modalites(i)) = False Then Continue For
            XLegende = XLegendeCarre
            YLegende = CInt(YLegendeCarre + DecalageLigneY)
            texte = Modalites(i) + " N=" + Str(Effectifs(i))
            AffichageCarte.DrawString(texte, fTexte, unBrush, XLegende, YLegende - 2)
            'Couleurs 
            XLegende = CInt(DecalageTopTexteCarte)
            YLegende = CInt(YLegendeCarre + DecalageCarreY)
            AffichageCarte.FillRectangle(PinceauxChoro(i), XLegende, YLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            'bordure 
            Dim MyRectangle As New Rectangle(XLegende, YLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            AffichageCarte.DrawRectangle(unCrayon, MyRectangle)
            '
            YLegendeCarre = CInt(YLegende + DecalageLigneY)
        Next i

        '5. Vide 
        If EffectifModalite(0) = 1 Then
            XLegende = XLegendeCarre
            YLegende = CInt(YLegendeCarre + DecalageLigneY)
            unBrush = New SolidBrush(Color.Black) ' Couleur de la valeur du paramétre 
            texte = ""
            texte = RechercheResource("R221") 'Vide*
            AffichageCarte.DrawString(texte, fTexte, unBrush, XLegende, YLegende - 2)
            'Couleurs 
            XLegende = CInt(DecalageTopTexteCarte)
            YLegende = CInt(YLegendeCarre + DecalageCarreY)
            'bordure 
            Dim MyRectangle As New Rectangle(XLegende, YLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            ' Only the border is drawn for this row; no brush fills it.
            AffichageCarte.DrawRectangle(unCrayon, MyRectangle)
            '
            YLegendeCarre = CInt(YLegende + DecalageLigneY)
        End If ' If EffectifModalite(0) = 1
        '-----------------------
        'memoriser x et y fin de legende pour ajout discrétisation et lien
        '----------------------- 
        LegendeLastXEcran = CInt(DecalageTopTexteCarte)
        ' The end point is the left edge of the squares and 10 pixels above the top of the last
        ' square drawn; the bar chart and histogram routines add their own offset before writing
        ' below it.
        LegendeLastYEcran = YLegende - 10
    End Sub


#End Region

#Region "C1d Choropleth CarteRapport"
    ''' <summary>
    ''' Draws, below the legend cursor, a text naming the largest class, then a density histogram
    ''' about 130 pixels wide and up to 60 high, then the cumulative curve from
    ''' HistogrammeCourbeCumulative, and finally moves the cursor down 175 pixels. It reads Born,
    ''' EffectifsHistogramme and PinceauxChoro, which must already be filled.
    ''' </summary>
    Private Sub C1d_ChoroRapportHistogramme()
        '----------------------------------------------------
        'Tracer un histogramme dans la legende de Surface 
        '-----------------------------------------------------
        Dim unCrayon As New Pen(Color.Black)

        'Recherche l'histogramme qui a l'effectif le plus élevé au quel on va comparer
        Dim effectifMax As Long = 0
        Dim iClasseMax As Integer
        ' The strict comparison keeps the first class on ties; if every count is 0, effectifMax
        ' and iClasseMax both stay 0.
        For i As Long = 1 To Nclas
            If effectifMax < EffectifsHistogramme(i) Then
                effectifMax = EffectifsHistogramme(i)
                iClasseMax = CInt(i)
            End If
        Next i

        Dim nomStat As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim texte As String = RechercheResource("R224") & vbCrLf _
                            & RechercheResource("R225") & vbCrLf _
                            & RechercheResource("R226") & vbCrLf _
                            & "'" & nomStat & "'"
        texte = texte & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R229") & Str(iClasseMax)
        Dim tailleTexte As Long

        If YaAffichageMultiple = False Then
            tailleTexte = 8
        Else
            tailleTexte = 6
        End If

        Dim fTexte As New Font("Arial", tailleTexte, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        ' The text starts 35 pixels below the cursor, or 20 in multiple display; the bars are then
        ' placed 5 pixels lower, or 15 higher in multiple display.
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 35
        Else
            LegendeLastYEcran = LegendeLastYEcran + 20
        End If
        AffichageCarte.DrawString(texte, fTexte, unBrush, LegendeLastXEcran, LegendeLastYEcran) 'Titre 
        If YaAffichageMultiple = False Then
            LegendeLastYEcran += 5
        Else
            LegendeLastYEcran = LegendeLastYEcran - 15
        End If
        ' Density is count divided by class width: bounds 0, 10, 30 with counts 5 and 10 give 0.5
        ' and 0.5. Zero-width classes get density 0.
        Dim maxDensite As Double = -1.0E+99
        Dim longueurBase As Double
        Dim topBarre, leftBarre, LargeurBarre, HauteurBarre As Integer
        Dim densites(Nclas) As Double
        For i As Long = 1 To Nclas
            longueurBase = Abs(Born(i) - Born(i - 1))
            If longueurBase > 0 Then
                densites(i) = EffectifsHistogramme(i) / longueurBase
                maxDensite = Max(maxDensite, densites(i))
            Else
                densites(i) = 0
            End If
        Next i
        Dim EtendueTotale As Double = Abs(Born(Nclas) - Born(0))
        ' With a zero range or no positive density nothing more is drawn: the title text stays,
        ' but the bars, the curve and the 175-pixel advance are skipped.
        If EtendueTotale = 0 Or maxDensite = 0 Then Exit Sub
        Dim hauteur As Double = 60
        For i As Long = 1 To Nclas
            ' 130 pixels span the whole range. For bounds 0, 10, 30, class 1 runs from 0 to 43,
            ' shifted to left 2 with width 43; class 2 runs from 43 to 130, left 45 and width 87,
            ' so the bars touch. topBarre holds the right edge here before being reused as the
            ' top.
            leftBarre = CInt(130.0# / EtendueTotale * (Born(i - 1) - Born(0)))
            topBarre = CInt(130 / EtendueTotale * (Born(i) - Born(0)))
            leftBarre = leftBarre + 2
            LargeurBarre = topBarre - leftBarre + 2
            leftBarre = leftBarre + LegendeLastXEcran
            ' The highest density maps to 60 pixels, and any non-empty bar is at least 1 pixel
            ' high.
            If Effectifs(i) > 0 Then
                HauteurBarre = CInt(hauteur / maxDensite * densites(i))
                If HauteurBarre <= 0 Then HauteurBarre = 1
            Else
                HauteurBarre = 0 'Pas d'effectif, mais si histogramme plat il faut quand même avoir un trait horizonatl
            End If

            ' The bar base lies 120 pixels below the cursor, and bars grow upwards from there.
            topBarre = 120 - HauteurBarre
            topBarre = topBarre + LegendeLastYEcran
            ' Zero-width classes are not drawn; empty classes get a flat line at the base.
            If Not Born(i) = Born(i - 1) Then
                If Effectifs(i) > 0 Then
                    AffichageCarte.FillRectangle(PinceauxChoro(i), leftBarre, topBarre, LargeurBarre, HauteurBarre)
                    AffichageCarte.DrawRectangle(unCrayon, leftBarre, topBarre, LargeurBarre, HauteurBarre)
                Else
                    AffichageCarte.DrawLine(unCrayon, leftBarre, topBarre, leftBarre + LargeurBarre, topBarre)
                End If
            End If
        Next i
        '--------------------------------------------
        'Tracer la courbe cumulative 
        '--------------------------------------------
        HistogrammeCourbeCumulative(AffichageCarte, LegendeLastXEcran, LegendeLastYEcran)
        ' The curve is drawn with the cursor as it stands; only afterwards does the cursor move
        ' down 175 pixels.
        LegendeLastYEcran += 175
    End Sub
#End Region
#Region "C2d Choropleth NominaleBatons"
    ''' <summary>
    ''' Draws, below the legend cursor, a text naming the most frequent modality and one bar per
    ''' modality from EffectifModalite, then moves the cursor down 150 pixels. Bar i uses
    ''' PinceauxChoro(i), the same brush as legend square i.
    ''' </summary>
    Public Sub C2d_ChoroNominaleDiagramBatons()
        '-------------------------------------
        'Trace un graph en batons des effectifs par modalite
        '-------------------------------------
        Dim unCrayon As New Pen(Color.Black)
        ' Ties keep the first modality. At least one positive count is needed, since bar heights
        ' divide by effectifMax.
        Dim effectifMax As Long = 0
        Dim iModaliteMax As Integer
        For i As Long = 1 To nModalites
            If effectifMax < EffectifModalite(i) Then
                effectifMax = EffectifModalite(i)
                iModaliteMax = CInt(i)
            End If
        Next i

        Dim nomStat As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim texte As String
        ' YaLienNouveau selects the wording of lines two and three; both texts end with the
        ' largest count and its modality.
        If YaLienNouveau Then
            texte = RechercheResource("R230") & vbCrLf _
                & RechercheResource("R231") & vbCrLf _
                & RechercheResource("R232") & vbCrLf _
                 & "'" & nomStat & "'" & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R233") & " '" & Modalites(iModaliteMax) & "'"
        Else
            texte = RechercheResource("R230") & vbCrLf _
                    & RechercheResource("R234") & vbCrLf _
                    & RechercheResource("R235") & vbCrLf _
                    & " '" & nomStat & "'"
            texte = texte & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R233") & " '" & Modalites(iModaliteMax) & "'"
        End If

        Dim tailleTexte As Long
        If YaAffichageMultiple = False Then
            tailleTexte = 8
        Else
            tailleTexte = 6
        End If

        Dim fTexte As New Font("Arial", tailleTexte, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 35
        Else
            LegendeLastYEcran = LegendeLastYEcran + 20
        End If
        AffichageCarte.DrawString(texte, fTexte, unBrush, LegendeLastXEcran, LegendeLastYEcran) 'Titre 
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 5
        Else
            LegendeLastYEcran = LegendeLastYEcran - 15
        End If

        Dim largeur As Double

        ' Bar width shrinks as modalities grow: 10 pixels up to 15, 8 up to 20, 5 up to 35, 3 up
        ' to 50, 2 up to 75, and 1 beyond. Forty modalities give 3-pixel bars, 120 pixels in all.
        Select Case nModalites
            Case Is <= 15
                largeur = 10 * 1
            Case Is <= 20
                largeur = 10 * 0.8
            Case Is <= 35
                largeur = 10 * 0.5
            Case Is <= 50
                largeur = 10 * 0.3
            Case Is <= 75
                largeur = 10 * 0.2
            Case Else
                largeur = 10 * 0.2 / 2
        End Select
        Dim left As Integer
        Dim leftDep As Integer = LegendeLastXEcran
        Dim largeurRect As Integer
        Dim hauteurrect As Integer

        For i As Long = 1 To nModalites
            ' Bars sit side by side with no gap: with 8-pixel bars, bar 3 starts 16 pixels right
            ' of the cursor.
            left = CInt(leftDep + largeur * (i - 1))
            largeurRect = CInt(largeur)
            ' The largest count maps to 60 pixels: a count of 12 against a maximum of 30 gives 24.
            ' Empty modalities still get a 1-pixel bar, and the base is 120 pixels below the
            ' cursor.
            hauteurrect = CInt(60 / effectifMax * EffectifModalite(i))
            If hauteurrect <= 0 Then hauteurrect = 1
            Dim top As Integer = 120 - hauteurrect
            top += LegendeLastYEcran
            AffichageCarte.FillRectangle(PinceauxChoro(i), left, top, largeurRect, hauteurrect)
            ' Borders are drawn only up to 75 modalities; larger sets keep plain fills.
            If nModalites <= 75 Then
                AffichageCarte.DrawRectangle(unCrayon, left, top, largeurRect, hauteurrect)
            End If
        Next i
        ' The cursor ends 150 pixels lower, below the bars.
        LegendeLastYEcran += 150
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only when the circles hold both a positive and a non-positive entry, judged by
    ''' ValeurStatPositive. When the absolute values add up to zero it leaves early and returns
    ''' False. Flags True, False, True with a total of 12 give True; all True gives False.
    ''' </summary>
    Private Function C3f_Negatif_Positif() As Boolean
        'teste si il y a des pos et des neg
        Dim YaNegatif, YaPositif As Boolean
        YaNegatif = False
        YaPositif = False
        Dim nnc As Long = UBound(CarteEnCercles)
        Dim totalValeurStat As Double = 0.0#
        For i As Long = 1 To nnc
            totalValeurStat += CarteEnCercles(i).ValeurStatCercleAbs
        Next
        If totalValeurStat = 0 Then Exit Function
        For i As Long = 1 To nnc
            If CarteEnCercles(i).ValeurStatPositive = True Then YaPositif = True
            If CarteEnCercles(i).ValeurStatPositive = False Then YaNegatif = True
        Next i
        If YaNegatif = True And YaPositif = True Then
            C3f_Negatif_Positif = True
        Else
            C3f_Negatif_Positif = False
        End If
    End Function

#End Region

End Module
