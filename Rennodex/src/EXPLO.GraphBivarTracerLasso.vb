Partial Module EXPLO

    ''' <summary>
    '''   Graphe statistique bivarié
    ''' </summary>
    Public Sub GraphBivarExploTracer(TypeAffichage As String, RepertoireSortie As String)

        Dim i, NbEnr As Long
        Dim XMin, XMax, YMin, YMax, DX, DY As Double
        Dim XGraphModid, XGraphModi As Double
        Dim YGraphModi As Double
        Dim ZoneAffich As Rectangle
        Dim DXGraph As Long
        Dim Resolt As Double
        Dim ChaineAffich As String
        Dim HauMax, IncY As Double
        Dim NbGraduat As Long
        Dim GraduatAff() As Double
        Dim LargAff, EGraduatX, EGraduatY As Double
        Dim Fonte1, Fonte2 As Font
        Dim OffSet As SizeF
        Dim BrushAffich As Object
        Dim BrushN As SolidBrush
        Dim LargTotalColonnText As Long
        Dim StringF As Object
        Dim PenGris As Pen
        Dim DepartX, DepartY, ArriveeX, ArriveeY As Long
        Dim ColorAx As Color
        Dim CapFin, CapDebut As Drawing2D.CustomLineCap
        Dim FlecheAx As New Drawing2D.GraphicsPath
        Dim PinceauF As Pen
        Dim PenAff As Pen
        Dim NumVarX As Long
        Dim NumVarY As Long
        Dim Marge As Double
        Dim XMinGlob As Double
        Dim XMaxGlob As Double
        Dim YMinGlob As Double
        Dim YMaxGlob As Double
        Dim RepSortie As String

        'récupération du numéro des variables analysées
        NumVarX = RangVariablesGraphiqueBivarie(Form3.ListBox3.SelectedIndex + 1)
        NumVarY = RangVariablesGraphiqueBivarie(Form3.ListBox4.SelectedIndex + 1)

        'Le NumVar sert à récupérer les observations correspondantes de chaque unité statistique
        If NumVarX = 0 Or NumVarY = 0 Then Exit Sub

        'Récupération du nbre d'unités de la table attributaire
        NbEnr = UBound(TabloStat)
        ' All arrays are indexed from 1 to NbEnr, like TabloStat, and slot 0 is unused.
        ReDim AbscissesExplo(NbEnr)
        ReDim OrdonneesExplo(NbEnr)
        ReDim ModalGraphBivar(NbEnr)
        ReDim IdenExplo(NbEnr)
        ReDim NomExplo(NbEnr)

        'CHARGEMENT VARIABLE
        'Définition tableaux pour les variables
        'On charge les 2 tableaux avec les valeurs des 2 variables
        For i = 1 To NbEnr
            ' Val returns 0 for text with no leading number, so such an entry is plotted at 0
            ' rather than treated as missing.
            AbscissesExplo(i) = Val(TabloStat(i).ValeurStat(NumVarX))
            OrdonneesExplo(i) = Val(TabloStat(i).ValeurStat(NumVarY))

            'Transformations asymétriques des variables de part et d'autre de la moyenne géométrique
            'ou de la médiane si elles ont été sélectionnées
            GraphBivarExploTransformations(AbscissesExplo(i), "X")
            GraphBivarExploTransformations(OrdonneesExplo(i), "Y")

            IdenExplo(i) = TabloStat(i).Iden
            NomExplo(i) = TabloStat(i).Nom
        Next

        'Définition des limites max et min du diagramme des variables
        XMin = 1.0E+99 : XMax = -1.0E+99
        ' The seeds of ±1.0E+99 make the first value replace both limits.
        GraphBivarExploMinMax(AbscissesExplo, NbEnr, XMin, XMax)

        YMin = 1.0E+99 : YMax = -1.0E+99
        GraphBivarExploMinMax(OrdonneesExplo, NbEnr, YMin, YMax)

        DX = XMax - XMin : DY = YMax - YMin
        ' A constant or fully missing variable leaves no range to scale or graduate.
        If DX <= 0 Or DY <= 0 Then EnregistrementGraphique = False : Exit Sub

        BitmapGraphBivarExplo = Nothing
        AffichageGraphBivarExplo = Nothing
        MetaFichierGraphiqueBivarExplo = Nothing

        RepSortie = ""
        ' Only metafile output passes an output directory. Screen output gets an empty string.
        Select Case TypeAffichage
            Case "MetaFile"
                RepSortie = RepertoireSortie
            Case "Ecran"
                RepSortie = ""
        End Select

        'Calcul de la taille de la zone d'affichage du graphe
        'et mise en place de l'espace d'affichage graphique graphique
        GraphBivarExploDefinirEspaceGraphique(RepSortie)

        Form3.PictureBox1.Show()

        'Trame de fond
        ZoneAffich.X = 0
        ZoneAffich.Y = -3
        ZoneAffich.Width = Form3.PictureBox1.Width
        ZoneAffich.Height = Form3.PictureBox1.Height
        AffichageGraphBivarExplo.DrawRectangle(Pens.Black, ZoneAffich)

        If Form3.RadioButton3.Checked = True Then AffichageGraphBivarExplo.FillRectangle(Brushes.Black, ZoneAffich)

        'Fleche droite des axes
        FlecheAx.AddLine(0, 0, -7, -7)
        FlecheAx.AddLine(0, 0, 7, -7)

        CapFin = New Drawing2D.CustomLineCap(Nothing, FlecheAx)
        CapDebut = New Drawing2D.CustomLineCap(Nothing, FlecheAx)

        ' On-screen drawing always uses white axes and text. When saving, they are white only on a
        ' black background, and black otherwise.
        If EnregistrementGraphique = False Then
            ColorAx = Color.White
            PinceauF = Pens.White
        Else
            If Form3.RadioButton3.Checked = True Then
                ColorAx = Color.White
                PinceauF = Pens.White
            Else
                ColorAx = Color.Black
                PinceauF = Pens.Black
            End If
        End If

        PenAff = New Pen(ColorAx)
        PenAff.Width = 1
        PenAff.CustomEndCap = CapFin

        'Defintion des dimensions de l'axe X
        DepartX = 40
        ArriveeX = Form3.PictureBox1.Width - 10
        LargAff = ArriveeX - DepartX

        DepartY = Form3.PictureBox1.Height - 25
        ArriveeY = DepartY

        'Tracé axe X en bas du diagramme
        AffichageGraphBivarExplo.DrawLine(PinceauF, DepartX, DepartY, ArriveeX, ArriveeY)
        ' This one-pixel segment carries only the arrow end cap, so the arrowhead sits at the
        ' right end of the axis drawn just above.
        AffichageGraphBivarExplo.DrawLine(PenAff, ArriveeX - 1, DepartY, ArriveeX, ArriveeY)

        'Sélection de la fonte de caractère à utiliser
        Fonte1 = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)

        ReDim GraduatAff(0)
        NbGraduat = 0
        EGraduatX = 0
        EGraduatY = 0
        'Calcul du coefficient de passage coordonnée-> distance en mm sur le papier
        Resolt = LargAff / DX

        BrushAffich = New SolidBrush(ColorAx)

        'TRACE GRADUATIONS DE X

        'Définition du tableau de graduation du tracé
        GraphBivarExploGraduations(GraduatAff, NbGraduat, DX, EGraduatX, EGraduatY, XMin, XMax)

        XGraphModid = 0
        'Création du tracé des graduations
        For i = 1 To NbGraduat
            'Calcul de la première abscisse à positionner sur l'axe à partir du min
            XGraphModi = GraduatAff(i) - XMin
            'Passage *Resolt depuis coordonnées XMin axe des X et conversion en mm d'affichage
            XGraphModi = XGraphModi * Resolt
            'Translattion de la graduation par rapport à l'origine (à partir XMin en X
            XGraphModi = XGraphModi + DepartX
            'Tracé de la première graduation
            '+- avec unité
            If GraduatAff(i) / EGraduatX = Int(GraduatAff(i) / EGraduatX) Then
                AffichageGraphBivarExplo.DrawLine(PinceauF, CInt(XGraphModi), ArriveeY, CInt(XGraphModi), CInt(ArriveeY + 6))
                ChaineAffich = Str(Math.Round(GraduatAff(i), 2))
                ChaineAffich = RTrim(ChaineAffich)
                ChaineAffich = LTrim(ChaineAffich)
                'Légende des axes
                OffSet = AffichageGraphBivarExplo.MeasureString(ChaineAffich, Fonte1, CInt(DXGraph))
                ' A label is drawn only if it ends inside the picture width.
                If XGraphModi + OffSet.Width < Form3.PictureBox1.Width And XGraphModi > XGraphModid Then
                    AffichageGraphBivarExplo.DrawString(ChaineAffich, Fonte1, BrushAffich, CInt(XGraphModi), ArriveeY + 10)
                    Marge = XGraphModi + OffSet.Width
                End If
                XGraphModid = Marge
            Else
                '+- sans unité ajoutée en téte
                AffichageGraphBivarExplo.DrawLine(PinceauF, CInt(XGraphModi), ArriveeY, CInt(XGraphModi), CInt(ArriveeY + 3))
            End If

        Next i


        'Définition des dimensions de l'axe Y
        Fonte2 = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
        OffSet = AffichageGraphBivarExplo.MeasureString(Form3.ListBox3.SelectedItem, Fonte2, CInt(DXGraph))
        LargTotalColonnText = OffSet.Width

        StringF = New StringFormat(StringFormatFlags.DirectionVertical)
        ' The X variable name is written vertically, just left of the arrow, ending 8 pixels above
        ' the axis.
        AffichageGraphBivarExplo.DrawString(Form3.ListBox3.SelectedItem, Fonte2, BrushAffich, ArriveeX - 11, ArriveeY - LargTotalColonnText - 8, StringF)

        PenGris = New Pen(ColorAx)
        PenGris.Width = 1
        PenGris.CustomStartCap = CapDebut

        DepartX = 40
        ArriveeX = DepartX
        DepartY = Form3.PictureBox1.Height - 25
        ArriveeY = 10
        HauMax = DepartY - ArriveeY

        'Tracé de l'axe vertical
        AffichageGraphBivarExplo.DrawLine(PinceauF, DepartX, DepartY, ArriveeX, ArriveeY)
        'Tracé du rayon des petites flèches en arrière d'un demi mm
        AffichageGraphBivarExplo.DrawLine(PenGris, DepartX, ArriveeY, ArriveeX, ArriveeY + 1)

        'Création du tableau de graduations de l'axe
        ReDim GraduatAff(0)
        NbGraduat = 0
        EGraduatX = 0
        EGraduatY = 0

        GraphBivarExploGraduations(GraduatAff, NbGraduat, DY, EGraduatX, EGraduatY, YMin, YMax)

        'Création du tracé des graduations
        IncY = HauMax / DY
        For i = 1 To NbGraduat
            'Définition de la première graduation à partir du min
            YGraphModi = GraduatAff(i) - YMin
            'Passage *IncY de l'origine et conversion en mm d'affichage
            YGraphModi = YGraphModi * IncY
            'Translation de la graduation par rapport à l'origine (à partir YMin en Y
            YGraphModi = DepartY - YGraphModi
            'Tracé de la première graduation
            If GraduatAff(i) / EGraduatY = Int(GraduatAff(i) / EGraduatY) Then
                AffichageGraphBivarExplo.DrawLine(PinceauF, DepartX, CInt(YGraphModi), DepartX - 6, CInt(YGraphModi))
                ChaineAffich = Str(Math.Round(GraduatAff(i), 2))
                ChaineAffich = RTrim(ChaineAffich)
                ChaineAffich = LTrim(ChaineAffich)
                'Légende des axes
                OffSet = AffichageGraphBivarExplo.MeasureString(ChaineAffich, Fonte1, CInt(DXGraph))
                'décalage de la légende d'1 mm vers la gauche des graduations des lignes
                XGraphModi = DepartX - 7 - OffSet.Width
                ' The label is clamped so it never starts left of the picture edge.
                If XGraphModi < 0 Then XGraphModi = 0
                'Affichage des graduations sans test si chevauchement
                AffichageGraphBivarExplo.DrawString(ChaineAffich, Fonte1, BrushAffich, CInt(XGraphModi), CInt(YGraphModi - 5))
            Else
                AffichageGraphBivarExplo.DrawLine(PinceauF, DepartX, CInt(YGraphModi), DepartX - 3, CInt(YGraphModi))
            End If
        Next i

        'Affichage de la legende de la variable de la matrice ajoutée sur l'axe vertical
        AffichageGraphBivarExplo.DrawString(Form3.ListBox4.SelectedItem, Fonte2, BrushAffich, 1, ArriveeY - 11)

        'AFFICHAGE DES POINTS DU GRAPHIQUE
        'Définitions des objets et formats d'affichage des points et des cercles
        ZoneAffich = New Rectangle
        BrushN = New SolidBrush(Color.Black)
        ' The join below may swap BrushN for a shared class brush, so only this one is disposed.
        Dim BrushNCree As SolidBrush = BrushN
        ' PointExploClic holds the pixel centre of each drawn point, indexed like TabloStat.
        ReDim PointExploClic(NbEnr)

        ZoneAffich.Width = Convert.ToInt32(Form3.NumericUpDown2.Value)
        ZoneAffich.Height = ZoneAffich.Width

        ' Circle and line maps need their join prepared before the colours can be matched below.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                JointurePreparerCarteEnCercles()
            Case "LignesColorees"
                JointurePreparerCarteEnLignes()
        End Select

        Dim ValeurX, ValeurY As Double
        For i = 1 To NbEnr
            'Définition de la valeur de X et Y
            ValeurX = AbscissesExplo(i)
            ValeurY = OrdonneesExplo(i)


            ' A value of -1.0E+99 marks a missing observation. Such a unit gets StringManquant as
            ' its colour variable, no point is drawn, and its PointExploClic entry stays at the
            ' default (0,0).
            If ValeurX = -1.0E+99 Or ValeurY = -1.0E+99 Then
                TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant
                GoTo Suiv
            End If

            'Passage à l'échelle du papier
            ValeurX = ValeurX - XMin
            ValeurX = ValeurX * Resolt
            ' The offsets 40 and Height - 25 must equal DepartX and DepartY of the axes, or the
            ' points drift off their graduations.
            ValeurX = ValeurX + 40

            ValeurY = ValeurY - YMin
            ValeurY = ValeurY * IncY
            ValeurY = Form3.PictureBox1.Height - 25 - ValeurY

            'Sauvegarde des tablo de coordonnées X et Y du point dans le tablo des points des observations
            PointExploClic(i).X = CInt(ValeurX)
            PointExploClic(i).Y = CInt(ValeurY)

            ' The marker square is centred on the point. Its side comes from NumericUpDown2.
            ZoneAffich.X = CInt(ValeurX - ZoneAffich.Width / 2)
            ZoneAffich.Y = CInt(ValeurY - ZoneAffich.Height / 2)

            'Jointure de la couleur de remplissage de la couleur du point du graphique avec la couleur de remplissage
            'de l'unité dans la carte
            JointureCouleursGraphiqueAvecCouleursCarteChoro(IdenExplo(i), BrushN)

            'Remplissage avec une couleur si elle est différente de blanc
            If BrushN.Color <> Color.White Then
                AffichageGraphBivarExplo.FillRectangle(BrushN, ZoneAffich)
            End If
Suiv:
        Next

        'Calcul des coordonnees de la droite de regression projeté sur la boite du graphique
        If Form3.CheckBox1.Checked = True Then
            XMinGlob = XMin
            ' The line runs from XMin to XMax using CoeffA and CoeffB as they stand when this
            ' runs. Its ends can fall outside the Y range of the box.
            YMinGlob = XMinGlob * CoeffA + CoeffB
            XMinGlob = XMinGlob - XMin
            XMinGlob = XMinGlob * Resolt
            XMinGlob = XMinGlob + 40
            YMinGlob = YMinGlob - YMin
            YMinGlob = YMinGlob * IncY
            YMinGlob = Form3.PictureBox1.Height - 25 - YMinGlob

            XMaxGlob = XMax
            YMaxGlob = XMaxGlob * CoeffA + CoeffB
            XMaxGlob = XMaxGlob - XMin
            XMaxGlob = XMaxGlob * Resolt
            XMaxGlob = XMaxGlob + 40
            YMaxGlob = YMaxGlob - YMin
            YMaxGlob = YMaxGlob * IncY
            YMaxGlob = Form3.PictureBox1.Height - 25 - YMaxGlob

            AffichageGraphBivarExplo.DrawLine(PinceauF, CInt(XMinGlob), CInt(YMinGlob), CInt(XMaxGlob), CInt(YMaxGlob))
            ChaineAffich = GraphBivarExploRegressionEcrireCorrelation()
            ChaineAffich = ChaineAffich + "  " + GraphBivarExploRegressionEcrireEquation()
            OffSet = AffichageGraphBivarExplo.MeasureString(ChaineAffich, Fonte1, CInt(DXGraph))
            ' The regression text ends 40 pixels before the right edge. The lowess R2 is placed
            ' 130 pixels from the edge on the same top row.
            XGraphModi = Form3.PictureBox1.Width - OffSet.Width - 40
            YGraphModi = OffSet.Height - 12
            AffichageGraphBivarExplo.DrawString(ChaineAffich, Fonte1, BrushAffich, CInt(XGraphModi), CInt(YGraphModi))
        End If

        If Form3.CheckBox2.Checked = True And YaLowess = True Then
            XMinGlob = XLowess(1) - XMin
            XMinGlob = XMinGlob * Resolt
            XMinGlob = XMinGlob + 40
            YMinGlob = YLowessEstim(1) - YMin
            YMinGlob = YMinGlob * IncY
            YMinGlob = Form3.PictureBox1.Height - 25 - YMinGlob
            For i = 2 To NLowess
                XMaxGlob = XLowess(i) - XMin
                XMaxGlob = XMaxGlob * Resolt
                XMaxGlob = XMaxGlob + 40
                YMaxGlob = YLowessEstim(i) - YMin
                YMaxGlob = YMaxGlob * IncY
                YMaxGlob = Form3.PictureBox1.Height - 25 - YMaxGlob
                AffichageGraphBivarExplo.DrawLine(PinceauF, CInt(XMinGlob), CInt(YMinGlob), CInt(XMaxGlob), CInt(YMaxGlob))

                ' The end of this segment becomes the start of the next one.
                XMinGlob = XMaxGlob
                YMinGlob = YMaxGlob
            Next i

            ' Index 0 of XLowess is read as the R2 of the smoothing. The curve itself uses indices
            ' 1 to NLowess, joined point to point.
            ChaineAffich = "R2=" + Str(Math.Round(XLowess(0), 2))
            OffSet = AffichageGraphBivarExplo.MeasureString(ChaineAffich, Fonte1, CInt(DXGraph))
            XGraphModi = Form3.PictureBox1.Width - OffSet.Width - 130
            YGraphModi = OffSet.Height - 12
            AffichageGraphBivarExplo.DrawString(ChaineAffich, Fonte1, BrushAffich, CInt(XGraphModi), CInt(YGraphModi))
        End If

        'Affichage de l'image
        Form3.PictureBox1.Image = BitmapGraphBivarExplo

        Select Case TypeAffichage
            Case "MetaFile"
                ' Disposing its Graphics writes the metafile, and disposing the metafile closes it.
                If RepSortie <> "" Then
                    AffichageGraphBivarExplo.Dispose()
                    MetaFichierGraphiqueBivarExplo.Dispose()
                End If
        End Select

        Fonte1.Dispose() : Fonte2.Dispose() : BrushAffich.Dispose() : BrushNCree.Dispose() : StringF.Dispose()
        PenAff.Dispose() : PenGris.Dispose() : CapFin.Dispose() : CapDebut.Dispose() : FlecheAx.Dispose()

        YaGraphBivarExplo = True
        ' This is reset so the next drawing uses screen colours unless a save asks otherwise.
        EnregistrementGraphique = False

        ' DoEvents lets the picture box repaint before control returns.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    '''    Selection interactive de points par lasso et création d'une sélection
    '''    Sub de reconnaissance des unités du graphique des variables statistiques (GraphBivarExplo)
    ''' </summary>
    Public Sub GraphBivarExploRechercherPointsDansRegionSelection(RegionSelection As Region)


        Dim Controls, Control0 As Object
        Dim i, NbEnr As Long
        Dim XMaxGlob, XMinGlob, YMaxGlob, YMinGlob, DX, DY As Double
        Dim ResoltX As Double
        Dim ResoltY As Double

        Controls = Fform1.Panel44.Controls

        'Récupération du nbre d'unités de la table attributaire
        NbEnr = UBound(TabloStat)

        ' The scale is rebuilt here from the same arrays and the same margins as the drawing: 40
        ' on the left, Width - 10 on the right, Height - 25 at the bottom and 10 at the top. Any
        ' layout change in GraphBivarExploTracer must be repeated here, or the lasso will test
        ' positions that differ from the drawn points.
        XMinGlob = 1.0E+99 : XMaxGlob = -1.0E+99
        GraphBivarExploMinMax(AbscissesExplo, NbEnr, XMinGlob, XMaxGlob)

        YMinGlob = 1.0E+99 : YMaxGlob = -1.0E+99
        GraphBivarExploMinMax(OrdonneesExplo, NbEnr, YMinGlob, YMaxGlob)

        DX = XMaxGlob - XMinGlob
        DY = YMaxGlob - YMinGlob

        Dim LargAff As Long
        Dim DepartX As Long
        Dim ArriveeX As Long
        Dim DepartY As Long
        Dim ArriveeY As Long

        'Calcul des coefficients de passage entre les coordonnées du boitier de la carte
        'et les cordonnées du diagramme, sur les 2 axes
        'Calcul du coefficient de passage coordonnée->distance en mm sur le papier
        DepartX = 40
        ArriveeX = Form3.PictureBox1.Width - 10
        LargAff = ArriveeX - DepartX
        ' ResoltX and ResoltY correspond to Resolt and IncY in the drawing routine.
        ResoltX = LargAff / DX

        ArriveeY = Form3.PictureBox1.Height - 25
        DepartY = 10
        LargAff = ArriveeY - DepartY
        ResoltY = LargAff / DY

        Dim ValeurX As Double
        Dim ValeurY As Double
        Dim UnitePoint As PointF
        Dim IdenUnite As String
        Dim CouleurLasso As String
        Dim Trouv As Boolean
        Dim UniteCopie As String

        For i = 1 To NbEnr
            ValeurX = AbscissesExplo(i)
            ValeurY = OrdonneesExplo(i)

            'Si transfo asymétriques, les valeurs de part et d'autre de la valeur intervalle de la moyenne
            'géométrique ou de la médiane ne sont pas retransformées pour ne pas à avoir à recharger les données brutes

            If ValeurX = -1.0E+99 Or ValeurY = -1.0E+99 Then
                GoTo Suiv4
            End If

            ValeurX = ValeurX - XMinGlob
            ValeurX = ValeurX * ResoltX
            ValeurX = ValeurX + 40

            ValeurY = ValeurY - YMinGlob
            ValeurY = ValeurY * ResoltY
            ValeurY = Form3.PictureBox1.Height - 25 - ValeurY

            UnitePoint.X = CSng(ValeurX)
            UnitePoint.Y = CSng(ValeurY)
            Trouv = False

            ' The lasso region is in picture-box pixels, so each point is tested in the same
            ' scaled coordinates it was drawn at.
            If RegionSelection.IsVisible(UnitePoint) = True Then

                Trouv = True
                IdenUnite = IdenExplo(i)
                CouleurLasso = RenvoyerRangCouleursExploSelectionLasso()
                UniteCopie = CopieTabloStat(i)

                ' A unit inside the lasso is dropped only if a Panel44 control named like its
                ' CopieTabloStat entry is unchecked. Units with no matching control stay selected.
                For Each Control0 In Controls

                    'Lecture de la variable dans la boite
                    If Control0.Name = UniteCopie Then
                        If Control0.checked = False Then
                            Trouv = False
                        End If
                    End If
                Next

                If Trouv = True Then
                    'Modification de la variable
                    MettreAJourVariableExplo(IdenUnite, CouleurLasso)
                End If
            End If
Suiv4:
        Next i

        System.Windows.Forms.Application.DoEvents()
    End Sub


End Module
