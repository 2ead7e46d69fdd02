Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Imports System.Data.OleDb

Partial Module TraceCarte

    Private Sub C20d_CerclesMultiplesTracer(ByVal TypeAffichage As String)

        ' Brushes use indices 1 to nVarEnCerclesMultiples; slot 0 stays empty so that brush i
        ' matches variable i.
        ReDim _initialisations.PinceauxChoro(CInt(_initialisations.nVarEnCerclesMultiples))
        'Dim de couleur en couleurs Postscript
        ReDim _initialisations.PinceauxChoroPost(CInt(_initialisations.nVarEnCerclesMultiples))

        '-------------------------------------------------------------------------------------------
        'Pinceaux utilisés pour tracer la carte
        Dim ctrlCtlColorCerclesMulit As Object
        Dim eCtlColorCerclesMulit As Long = 0
        ' Only every second control of Panel63 supplies a colour: the 2nd gives brush 1, the 4th
        ' brush 2, and so on. Panel63 must therefore hold at most 2 × nVarEnCerclesMultiples + 1
        ' controls, or the index passes the array bound.
        For Each ctrlCtlColorCerclesMulit In LireDonnees.Fform1.Panel63.Controls
            eCtlColorCerclesMulit += 1
            If CInt(eCtlColorCerclesMulit / 2) = eCtlColorCerclesMulit / 2 Then
                _initialisations.PinceauxChoro((eCtlColorCerclesMulit / 2)) = New SolidBrush(ctrlCtlColorCerclesMulit.backcolor)
                'couleurs Postscript
                _initialisations.PinceauxChoroPost((eCtlColorCerclesMulit / 2)) = Rennodex.Postscript.CouleurGdiToPostscriptSurface(_initialisations.PinceauxChoro((eCtlColorCerclesMulit / 2)).Color)
            End If
        Next

        'rem YTRACERCARTE
        Dim NomFichier As String = ""

        ' Any display type other than "MetaFile" leaves NomFichier empty, the same as "Ecran".
        Select Case TypeAffichage
            Case "MetaFile"
                If _initialisations.YaAffichageMultiple = True Then
                    NomFichier = FichierMetaFileAffichageMultiple()
                Else
                    'On trace un fichier unique
                    NomFichier = FichierMetaFile()
                End If
            Case "Ecran"
                NomFichier = ""
        End Select

        ' The drawing surface must exist before the frame and layout are drawn. Those are drawn
        ' before the circles so that the circles sit above them.
        DefinirEspaceGraphique(_initialisations.CarteBitmap, _initialisations.AffichageCarte,
        _initialisations.MetaFichier, NomFichier)


        '-------------------------------------------------------------------------------------------
        'On inscrit le cadre (toujours en premier)
        C0_CadreTracer()
        '-------------------------------------------------------------------------------------------
        'ON inscrit les elements disponibles (titre,sources,etc...)
        C0_HabillageTracer(TypeAffichage)
        '-------------------------------------------------------------------------------------------
        Dim IndiceCercle As Long
        '__________________________________________________________________________________________
        'Parcours des Cercles
        Dim iDimTraceCercles As Long = UBound(_initialisations.CarteEnCerclesMultiples)

        'Permet d'affecter l'ordre de tracé aux objets (en vue de les classer ensuite)
        'et rajoute une barre latérale (cercles réguliers) 
        'Pas d'ordre de tri pour les cercles affrontés
        CerclesGestionOptions()

        ' Drawing runs from the last index down to 1, so element 1 is painted last and lies on top
        ' wherever circles overlap.
        For IndiceCercle = iDimTraceCercles To 1 Step -1

            With _initialisations.CarteEnCerclesMultiples(IndiceCercle)

                '-------------------------------------------------------------------------------------------
                'On choisit de cree un codage particulier dans le cas des cercles affrontés
                If LireDonnees.Fform1.CheckBox31.Checked = True And _initialisations.nVarEnCerclesMultiples = 2 Then

                    '---------------------------------------------------------------------------------------
                    'Trace du demi-cercle droit

                    Dim DiamCercle As Integer = .RayonCercleEcran(1) * 2
                    Dim x, DiamDemCercle, YDem, XDem, DiamCercleRel, YCercleRel, xCercleRel As Integer

                    ' A half-diameter assigned to an Integer is rounded, so a difference means the
                    ' diameter is odd. It is made even so both halves share the same centre, e.g.
                    ' 7 gives 3.5 against 4, so the diameter becomes 8 and the half 4.
                    x = DiamCercle / 2
                    If DiamCercle / 2 <> x Then
                        DiamCercle = DiamCercle + 1
                    End If
                    DiamDemCercle = DiamCercle / 2
                    YDem = Int(.CoordCercleEcran.Y) - DiamDemCercle
                    XDem = Int(.CoordCercleEcran.X) - DiamDemCercle
                    '________________________________________________________________________________________________
                    '___________________________________________________________________________________________
                    'Trace du demi-cercle gauche

                    DiamCercleRel = .RayonCercleEcran(2) * 2

                    x = DiamCercleRel / 2
                    If DiamCercleRel / 2 <> x Then
                        DiamCercleRel = DiamCercleRel + 1
                    End If

                    YCercleRel = DiamCercleRel / 2
                    YCercleRel = Int(.CoordCercleEcran.Y) - YCercleRel

                    xCercleRel = DiamCercleRel / 2
                    xCercleRel = Int(.CoordCercleEcran.X) - xCercleRel
                    '___________________________________________________________________________________________
                    'Trace des demi-cercles
                    Try
                        ' GDI+ angles run clockwise from the positive x-axis with y pointing down,
                        ' so a 0 to 180 sweep fills the lower half of the disc and 180 to 180
                        ' fills the upper half.
                        If DiamCercle > 0 Then 'Correction d'un bug de tracé quand bizarrement, DiamCercle <=0
                            'Trace du demi-cercle droit
                            '_________________________
                            ' Sélectionne le pinceau et trace le demi-cercle droit.
                            _initialisations.AffichageCarte.FillPie(_initialisations.PinceauxChoro(1), XDem, YDem, DiamCercle, DiamCercle, 0, 180)
                            ' Quadrillage autour du demi-cercle droit
                            _initialisations.AffichageCarte.DrawArc(Pens.White, XDem, YDem, DiamCercle, DiamCercle, 0, 180)
                        End If

                        If DiamCercleRel > 0 Then 'Correction d'un bug de tracé quand bizarrement, DiamCercle <=0
                            'Trace du demi-cercle gauche
                            '___________________________
                            ' Sélectionne le pinceau et trace le demi-cercle gauche.
                            _initialisations.AffichageCarte.FillPie(_initialisations.PinceauxChoro(2), xCercleRel, YCercleRel, DiamCercleRel, DiamCercleRel, 180, 180)
                            ' Quadrillage autour du demi-cercle gauche
                            _initialisations.AffichageCarte.DrawArc(Pens.White, xCercleRel, YCercleRel, DiamCercleRel, DiamCercleRel, 180, 180)
                        End If
                    Catch
                        DiamCercleRel = DiamCercleRel
                    End Try

                Else

                    '---------------------------------------------------------------------------------------
                    'COORDONNEES DES CERCLES PAR RAPPORTS AUX ANGLES 
                    Dim angle1 As Integer

                    'Tracage du cercle symbolique
                    '_____________________________
                    Dim DiamCercle As Integer 'Diamètre du cercle

                    Dim YCercle, XCercle As Integer 'Coordonnéess y du cercles dans la boite englobante

                    ' The bounding box's top-left corner is the centre minus the radius on both
                    ' axes.
                    YCercle = CInt(.CoordCercleEcran.Y - .RayonCercleEcran(1))
                    XCercle = CInt(.CoordCercleEcran.X - .RayonCercleEcran(1))
                    DiamCercle = CInt(.RayonCercleEcran(1) * 2)
                    'ANGLE INITIAL
                    angle1 = 0
                    'NBRE de degrés (360)
                    Dim anglediff As Integer = 0
                    ' AnglesCercles(i) holds the cumulative end angle of sector i, with entry 0 as
                    ' the start. The last entry is forced to 360 below whatever the rounded sweeps
                    ' add up to.
                    .AnglesCercles(0) = 0
                    Dim inum As Long
                    '-----------------------------------------------------------------------------------
                    'Trace des cercles positifs 
                    For inum = 1 To _initialisations.nVarEnCerclesMultiples
                        ' A circle with a zero or negative total gets no sectors.
                        If .EffectifTotal <= 0 Then
                            anglediff = 0
                        Else
                            ' The sector is the variable's share of the total, rounded to whole
                            ' degrees. With a total of 200 and a value of 50 it is 90. Rounding
                            ' can make the sectors miss 360: values 1, 3 and 3 of a total of 7
                            ' give 51 + 154 + 154 = 359.
                            anglediff = CInt(360 / .EffectifTotal * .ValeurStatCercle(CInt(inum)))
                            If anglediff <> 0 Then
                                .AnglesCercles(CInt(inum)) = .AnglesCercles(CInt(inum - 1)) + anglediff
                                Try    'Tracé de secteurs en couleur
                                    If DiamCercle > 0 Then 'Correction d'un bug de tracé quand bizarrement, DiamCercle <=0
                                        _initialisations.AffichageCarte.FillPie(_initialisations.PinceauxChoro(CInt(inum)), XCercle, YCercle, DiamCercle, DiamCercle, angle1, anglediff)
                                    End If
                                Catch
                                End Try
                                angle1 = angle1 + anglediff
                            End If

                        End If
                    Next
                    .AnglesCercles(CInt(_initialisations.nVarEnCerclesMultiples)) = 360
                    '-----------------------------------------------------------------------------------
                    'Trace des contours des cercles 360
                    angle1 = 0
                    anglediff = 0
                    For inum = 1 To _initialisations.nVarEnCerclesMultiples
                        If .EffectifTotal <= 0 Then
                            anglediff = 0
                        Else
                            anglediff = CInt(360 / .EffectifTotal * .ValeurStatCercle(CInt(inum)))
                            ' A single sector of 0 or 360 degrees gets no outline, since DrawPie
                            ' would add a stray radius line across a full disc.
                            If anglediff = 0 Or anglediff = 360 Then
                            Else
                                Try    'Tracé de contours d'arcs
                                    If DiamCercle > 0 Then 'Correction d'un bug de tracé quand bizarrement, DiamCercle <=0
                                        _initialisations.AffichageCarte.DrawPie(Pens.LightGray, XCercle, YCercle, DiamCercle, DiamCercle, angle1, anglediff)
                                    End If
                                Catch
                                End Try
                                angle1 = angle1 + anglediff
                            End If
                        End If
                    Next

                End If

            End With

        Next
        '__________________________________________________________________________________________
        'Trace de la légende relative à la taille des cercles proportionnels
        Dim LastX As Integer
        Dim LastY As Integer

        ' Facing half-circles apply only when exactly two variables are selected and CheckBox31 is
        ' ticked. The same test chooses the legend.
        If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
            C20e_CerclesAffrontesLegende(LastX, LastY, TypeAffichage)
        Else

            C20e_CerclesMultiplesLegende(LastX, LastY, TypeAffichage)
        End If

        '__________________________________________________________________________________________
        TransfererGraphicsVersPictureBox(_initialisations.CarteBitmap)
        ' 13) dispose of the Graphics object.
        LibererFichierMetafile(_initialisations.MetaFichier)

    End Sub

    Private Sub C20e_CerclesMultiplesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)

        'POSITIONNEMENT
        'LEGENDE CERCLES
        '____________________________
        Dim PoliceTitreLegende As Long
        Dim PoliceLegende As Long

        ' Font sizes are in pixels and are smaller when several maps share the view.
        If _initialisations.YaAffichageMultiple = False Then
            PoliceTitreLegende = 11
            PoliceLegende = 9
        Else
            PoliceTitreLegende = 9
            PoliceLegende = 7
        End If

        Dim Fnt As New Font("Arial",
                            PoliceTitreLegende, FontStyle.Bold, GraphicsUnit.Pixel)
        ' Sélectionne l'objet Font.
        Dim FntLegende As New Font("Arial", PoliceLegende, FontStyle.Regular, _
         GraphicsUnit.Pixel)
        Dim PenTraitLegendeCarte As New Pen(Color.Black)

        'Taille du trait /carte
        PenTraitLegendeCarte.Color = Color.White

        Select Case TypeAffichage
            Case "MetaFile"
                ' The outline width depends on the output: a thinner stroke is used for metafiles
                ' than on screen.
                PenTraitLegendeCarte.Width = 0.3
            Case "Ecran"
                PenTraitLegendeCarte.Width = 1
        End Select

        Dim Xb, Yb As Integer 'x et y graphique
        Dim dimLeg As Double 'dimension du graphique
        Dim dimLegpix As Double 'dimension du graphique en pixels

        ' The legend scale follows the form size. A width of 1000 gives Xb = 500, dimLegpix = 20
        ' and dimLeg of about 13.3.
        Xb = CInt(LireDonnees.Fform1.Width * 0.5)
        Yb = LireDonnees.Fform1.Height - 130
        dimLegpix = (Xb / 100) * 4
        dimLeg = dimLegpix / 3 * 2

        Dim XlegMin As Double '(x min legende couleurs)
        Dim YLegMin As Double '(y min legende couleurs)
        ' The legend's left edge is 55% of the form width, e.g. 550 for a width of 1000. It is
        ' halved again below when several maps are shown.
        XlegMin = LireDonnees.Fform1.Width * 0.55
        YLegMin = 15

        ' With several maps shown, every legend dimension is halved to fit a quarter-size view.
        If _initialisations.YaAffichageMultiple = True Then
            Xb = CInt(Xb / 2)
            Yb = CInt(Yb / 2)
            dimLegpix = dimLegpix / 2
            dimLeg = dimLeg / 2
            XlegMin = XlegMin / 2
            YLegMin = 2
        End If


        Dim X As Integer

        Dim Y As Integer

        X = CInt(XlegMin)
        Y = CInt(YLegMin)


        'Si plus d'une variable, c'est le cas classique de cercles multiples
        '___________________________
        If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
            'Ecriture du maximum
            _initialisations.AffichageCarte.DrawString(CStr(LireDonnees.Fform1.ListBox4.SelectedItems(_initialisations.VariableMaximorum - 1)), Fnt, Brushes.Black, X, Y)
        Else
            Dim tititre As String = ""
            tititre = _initialisations.RechercheResource("R470")
            _initialisations.AffichageCarte.DrawString(tititre, Fnt, Brushes.Black, X, Y)
        End If

        If _initialisations.YaAffichageMultiple = False Then
            Y = Y + 20
        Else
            Y = Y + 10
        End If


        'Si plus d'une variable, c'est le cas classique de cercles multiples
        '___________________________
        Dim Lx As Long, rayonApercuLegende As Double
        Dim APercu As Double

        Dim StringLegende As Object
        If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
            Lx = UBound(_initialisations.CarteEnCerclesMultiples)
            ' In facing mode VariableMaximorum picks which of the two variables sizes the legend.
            ' It is 1-based here and 1-based less one for ListBox4.SelectedItems.
            rayonApercuLegende = _initialisations.CarteEnCerclesMultiples(Lx).RayonCercleEcran(_initialisations.VariableMaximorum)
            APercu = Math.Round(_initialisations.CarteEnCerclesMultiples(Lx).ValeurStatCercle(_initialisations.VariableMaximorum), 0)
            StringLegende = _initialisations.AffichageCarte.MeasureString(RTrim(Str(APercu)), FntLegende)
        Else
            Lx = UBound(_initialisations.CarteEnCerclesMultiples)
            rayonApercuLegende = _initialisations.CarteEnCerclesMultiples(Lx).RayonCercleEcran(1)
            APercu = Math.Round(_initialisations.CarteEnCerclesMultiples(Lx).EffectifTotal, 0)
            StringLegende = _initialisations.AffichageCarte.MeasureString(RTrim(Str(APercu)), FntLegende)
        End If

        Y = CInt(Y + rayonApercuLegende)

        Dim XPercu As Integer
        ' The text column sits past the diameter of the reference circle, which is always the
        ' element at UBound, plus the width of that element's value. A wider value lower down can
        ' therefore reach into the circle area.
        XPercu = CInt(X + rayonApercuLegende * 2 + 2)
        'Correction du décalage en x lié à la visualisation du NomCercle
        XPercu = XPercu + StringLegende.width

        'Initialisations selon le test plusieurs cercles affrontés ou un seul
        '___________________________
        Dim IndiceTest As Integer = 0

        Dim ItemControleCerclesMuiltiples As String = ""
        Dim DecalageTexteY As Double
        'Parcours les 6 cercles potentiels
        '______________________________________
        Dim llAf As Long
        ' Panel7 is read as six rows of three controls, with IndiceTest = 3 × row (row 4 gives
        ' 12). The first control holds the value text and check state, the second the element
        ' index, and the third the label.
        For llAf = 0 To 5
            '____________________________________
            'Definition du pas de variable en fonction du tableau de test
            Select Case llAf
                Case 0
                    IndiceTest = 0
                Case 1
                    IndiceTest = 3
                Case 2
                    IndiceTest = 6
                Case 3
                    IndiceTest = 9
                Case 4
                    IndiceTest = 12
                Case 5
                    IndiceTest = 15
            End Select
            '____________________________________
            'On met à jour Code et Iden de chaque CerclesMultiples dans l'ordre de traitement 
            'Et CoordX
            Dim llAb As Long = CLng(Val(CObj(LireDonnees.Fform1.Panel7.Controls(IndiceTest + 1)).value))
            With _initialisations.CarteEnCerclesMultiples(llAb)
                'R482=Montant par commune
                If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
                    APercu = Math.Round(.ValeurStatCercle(_initialisations.VariableMaximorum), 0)
                Else
                    APercu = Math.Round(.EffectifTotal, 0)
                End If
                ' The check box text is overwritten with the rounded value on every call.
                LireDonnees.Fform1.Panel7.Controls(IndiceTest).text = APercu
                ItemControleCerclesMuiltiples = .IdenCercle
                If .NomCercle <> "" Then
                    ItemControleCerclesMuiltiples = ItemControleCerclesMuiltiples & ":" & .NomCercle
                End If
                LireDonnees.Fform1.Panel7.Controls(IndiceTest + 2).text = ItemControleCerclesMuiltiples
                'Rayon de Percu de la légende
                If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
                    ' All six LegendeCarteCercle rows are filled, including rows whose check box
                    ' is cleared and that are therefore not drawn.
                    _initialisations.LegendeCarteCercle(CLng(llAf)).RayonCercleAI = .RayonCercleAI(_initialisations.VariableMaximorum)
                Else
                    _initialisations.LegendeCarteCercle(CLng(llAf)).RayonCercleAI = .RayonCercleAI(1)
                End If
                _initialisations.LegendeCarteCercle(CLng(llAf)).ValeurStatCercleSignee = APercu
                _initialisations.LegendeCarteCercle(CLng(llAf)).PositionCercle = llAb
                _initialisations.LegendeCarteCercle(CLng(llAf)).NomCercle = ItemControleCerclesMuiltiples
            End With
            'Trace de la legende à partie de 0
            'On la  place en fonction du rayon et non des abscisses
            Dim RayonParcoursEcran As Double
            If _initialisations.nVarEnCerclesMultiples = 2 And LireDonnees.Fform1.CheckBox31.Checked = True Then
                RayonParcoursEcran = _initialisations.CarteEnCerclesMultiples(llAb).RayonCercleEcran(_initialisations.VariableMaximorum)
            Else
                RayonParcoursEcran = _initialisations.CarteEnCerclesMultiples(llAb).RayonCercleEcran(1)
            End If
            If CObj(LireDonnees.Fform1.Panel7.Controls(IndiceTest)).checkstate = CheckState.Checked Then
                Dim YCercle, XCercle, DiamCercle As Integer 'Coordonnéess y du cercles dans la boite englobante
                ' Circles are stacked down a shared vertical axis at X + rayonApercuLegende. Each
                ' one starts a radius above the running Y, and Y then ends one radius lower than
                ' before. With a reference radius of 30 starting at Y = 50, a circle of radius 30
                ' spans 50 to 110, and a following circle of radius 20 spans 90 to 130.
                Y = CInt(Y - RayonParcoursEcran)
                YCercle = Y
                XCercle = CInt(X + rayonApercuLegende - RayonParcoursEcran)
                DiamCercle = CInt(RayonParcoursEcran * 2)
                _initialisations.AffichageCarte.FillEllipse(Brushes.Black, XCercle, YCercle, DiamCercle, _
                 DiamCercle)
                _initialisations.AffichageCarte.DrawEllipse(PenTraitLegendeCarte, XCercle, YCercle, DiamCercle, _
                 DiamCercle)

                'Indiquer les chiffres
                ' Détermine la largeur de la chaîne texte.
                StringLegende = _initialisations.AffichageCarte.MeasureString(RTrim(Str(APercu)), FntLegende)
                '(x min legende couleurs)


                'CORRIGE Largeur pour éviter le décalage en x
                Dim LargeurString As Integer
                ' Values are right-aligned so that they end at XPercu, and names start 2 pixels to
                ' its right.
                LargeurString = CInt(XPercu - StringLegende.width)

                Dim ValAfficher As String

                ValAfficher = Str(APercu)

                ' DecalageTexteY is never assigned in this method, so the value is written level
                ' with the top of its circle.
                _initialisations.AffichageCarte.DrawString(ValAfficher, FntLegende, Brushes.Black, LargeurString, Y + DecalageTexteY / 2)

                'Ecrire le Nom des cercles
                '_________________________
                ItemControleCerclesMuiltiples = Replace(ItemControleCerclesMuiltiples, ":", " ")
                ' The panel label "Iden:Nom" is shown on the map as "[Iden Nom]".
                ValAfficher = " [" & ItemControleCerclesMuiltiples & "]"
                _initialisations.AffichageCarte.DrawString(ValAfficher, FntLegende, Brushes.Black, CInt(XPercu + 2), Y + DecalageTexteY / 2)

                Y = CInt(Y + DiamCercle)
            End If
        Next

        'Trace de la légende relative à la taille des cercles proportionnels
        'rem LEGENDE CERCLES REDUITS/ CARREAUX 4 carreaux=10cm3= S etal au cercle de *
        'TEXTES
        '_________________________
        'TRACE DES RECTANGLES COULEUR-TEXTE

        LireDonnees.Fform1.Panel7.Show()

        ' The swatch size is recomputed from Xb, which may already be halved. A width of 20 gives
        ' a height of 8.
        dimLegpix = (Xb / 100) * 4
        dimLeg = dimLegpix / 5 * 2
        Dim hauteur1P, hauteur2P As Double
        hauteur1P = dimLeg * 0.5
        hauteur2P = dimLeg * 0.7

        Dim YpositionTextes As Integer
        ' Despite its name, YpositionTextes is an x coordinate, 1.2 swatch widths right of X (24
        ' pixels for a width of 20).
        YpositionTextes = CInt(X + dimLegpix * 1.2)

        Dim nVariable As Long

        Dim ItemControleLegendeVariables As String
        ' Each variable row advances Y by 0.7 + 0.5 + 0.7 swatch heights, about 15 pixels for a
        ' height of 8. Swatch i uses brush i and the i-th selected ListBox4 item, matching the
        ' sectors on the map.
        For nVariable = 1 To _initialisations.nVarEnCerclesMultiples
            '1) écriture de la légende
            Y = CInt(Y + hauteur2P)
            ' ListBox4 must have at least nVarEnCerclesMultiples selected items.
            ItemControleLegendeVariables = LireDonnees.Fform1.ListBox4.SelectedItems(nVariable - 1)
            _initialisations.AffichageCarte.DrawString(ItemControleLegendeVariables, FntLegende, Brushes.Black, YpositionTextes, Y + (dimLeg - 5) + 1)
            '2)Tracé du pavé légende 
            Y = CInt(Y + hauteur1P)
            _initialisations.AffichageCarte.FillRectangle(_initialisations.PinceauxChoro(CInt(nVariable)), New Rectangle(X, Y,
            CInt(dimLegpix), CInt(dimLeg)))
            _initialisations.AffichageCarte.DrawRectangle(Pens.Black, New Rectangle(X, Y, CInt(dimLegpix),
            CInt(dimLeg))) 'contour en noir
            Y = CInt(Y + hauteur2P)
        Next
        Fnt.Dispose()
        FntLegende.Dispose()
        PenTraitLegendeCarte.Dispose()


    End Sub

End Module
