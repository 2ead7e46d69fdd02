' Draws a dot-density map over a choropleth. Each polygon is tinted from its
' ValeurStatNuagesPositive code or given a chosen background colour. Square dots in the entity's
' class colour are then scattered at random inside it, followed by optional borders, map dressing,
' the class legend and a dot legend. The C7d routines set each entity's CouleurPointNuages and
' CouleurPointNuagesPost, which the tracer reads; the class brushes come from a palette for ratio
' variables or from Panel1's colour controls for nominal ones. Dot positions are generated once
' and cached in CoordNuagesEcran and CoordNuagesAI, with element 0's X acting as a marker, so
' later redraws and metafile exports replay the same dots. C7f_Negatif_Positif's result, kept in
' Negatif_PositifNuages, chooses both the polygon fills and which legend squares C7g_NuagesLegende
' draws.
Imports Terrain

Partial Module TRACER_CARTES_ECRAN

#Region "CONSTRUCTION DE LA LEGENDE D'UNE CARTE CHOROPLETHE AVEC SYMBOLES PROPORTIONNELS COLORES SUR FOND DE NUAGES"

    Public Sub C7e_NuagesColoresTracer(TypeAffichage As String)

        Dim NuagesBrushCentral As SolidBrush = New SolidBrush(Color.Red)
        Dim Surface3Brush As SolidBrush = New SolidBrush(Color.White)
        Dim Surface1Brush As SolidBrush = New SolidBrush(Color.FromArgb(247, 252, 253))
        Dim Surface2Brush As SolidBrush = New SolidBrush(Color.FromArgb(255, 247, 251))
        Dim CouleurSurface1Post As String = CouleurSurfacesGdiToAI(Color.MintCream)
        Dim CouleurSurface2Post As String = CouleurSurfacesGdiToAI(Color.Snow)
        Dim CouleurSurface3Post As String = CouleurSurfacesGdiToAI(Surface3Brush.Color)
        Dim BorduresNuagesPen As Pen = New Pen(System.Drawing.Color.SlateGray)
        Dim FONDNuagesBrush As SolidBrush = New SolidBrush(Color.WhiteSmoke)
        Dim CouleurBorduresPost As String = CouleurContoursGdiToAI(BorduresNuagesPen.Color)
        Dim CouleurFondPost As String = CouleurContoursGdiToAI(Color.GhostWhite)
        BorduresNuagesPen.Width = 1

        ' Stored at module level because C7g_NuagesLegende reads it again to decide which of its
        ' two legend squares to draw.
        Negatif_PositifNuages = C7f_Negatif_Positif()
        ' Controls are late bound through Object, so every control in Panel15 must expose checked
        ' and backcolor. The first checked one supplies the background fill. If none is checked,
        ' the defaults set above stay in place.
        Dim controles As Object = Fform1.Panel15.Controls
        For Each MyControl In controles
            If MyControl.checked = True Then
                FONDNuagesBrush.Color = MyControl.backcolor
                CouleurFondPost = CouleurSurfacesGdiToAI(FONDNuagesBrush.Color)
                Exit For
            End If
        Next

        Dim NomFichierGraphique As String = ""
        ' The MetaFile branch prefers the multiple-display file, then a non-empty
        ' FichierCarteMacro, then FichierMetaFile(). Ecran, and any other value, leaves the name
        ' empty.
        Select Case TypeAffichage
            Case Is = "MetaFile"
                If YaAffichageMultiple = True Then
                    NomFichierGraphique = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then
                        NomFichierGraphique = FichierCarteMacro
                    Else
                        NomFichierGraphique = FichierMetaFile()
                    End If
                End If
            Case Is = "Ecran"
                NomFichierGraphique = ""
        End Select
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierGraphique)
        C0_CadreTracer()

        Randomize()
        Dim PointsAleatoires As New PointF
        Dim RectanglePoint As Rectangle
        Dim CouleurFondCarte As System.Drawing.Color = CarteBitmap.GetPixel(1, 1)
        ' The same spinner value sizes both the map dots and the black sample square in the dot
        ' legend.
        Dim TailleSymbolesTypesNuages As Double = Fform1.NumericUpDown4.Value

        'affichage des entités et pré-remplissage du tableau qui va contenir les coordonnées d'emplacement des points
        For NumT As Long = 1 To UBound(CarteChoro)
            With CarteChoro(NumT)
                ' Mode 1 (only code 2 present) paints every polygon with the background colour.
                ' Modes 2 and 3 paint each polygon by its own code 0, 1 or 2. Mode 0 paints
                ' nothing. The export colour is recorded beside each fill.
                Select Case Negatif_PositifNuages
                    Case Is = 1
                        AffichageCarte.FillPolygon(FONDNuagesBrush, .CoordChoroEcran)
                        .CouleurChoroSurfacePost = CouleurFondPost
                    Case Is = 2, 3
                        Select Case .ValeurStatNuagesPositive

                            Case Is = 0
                                AffichageCarte.FillPolygon(Surface3Brush, .CoordChoroEcran)
                                .CouleurChoroSurfacePost = CouleurSurface3Post

                            Case Is = 1
                                AffichageCarte.FillPolygon(Surface1Brush, .CoordChoroEcran)
                                .CouleurChoroSurfacePost = CouleurSurface1Post

                            Case Is = 2
                                AffichageCarte.FillPolygon(Surface2Brush, .CoordChoroEcran)
                                .CouleurChoroSurfacePost = CouleurSurface2Post

                        End Select
                End Select
            End With
        Next

        'tracés des pts 
        For T As Long = 1 To UBound(CarteChoro)

            With CarteChoro(T)

                ' For nominal variables, entities whose modality is filtered out get no dots, and
                ' their cached dot positions are left untouched.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    If IsFiltrer(.ValeurModalChoro) = False Then Continue For
                End If

                Dim NbPoints As Long = .NumPointsNuages
                ' An entity with fewer than three AI coordinates cannot form a polygon, so it is
                ' given zero dots and element 0 is marked as having none.
                If .NumCoordAI < 3 Then
                    .NumPointsNuages = 0
                    .CoordNuagesEcran(0).X = 0   'quand X du premier point des nuages = 0, pas de nuage 
                    Continue For
                End If
                NuagesBrushCentral.Color = .CouleurPointNuages
                Dim CouleurPoint As System.Drawing.Color = NuagesBrushCentral.Color
                Dim NouveauPoint As Boolean = True

                ' A value of -1 in element 0's X marks an entity whose dots have not been
                ' generated yet. Any other value means the stored positions are replayed.
                If .CoordNuagesEcran(0).X = -1 Then NouveauPoint = True Else NouveauPoint = False
                Select Case NouveauPoint

                    Case True
                        'création des nuages
                        Dim MyGraphicsPath As New Drawing2D.GraphicsPath
                        MyGraphicsPath.AddPolygon(.CoordChoroEcran)
                        Dim RegionCalque As New Region(MyGraphicsPath)

                        ' Candidate points are drawn uniformly inside the polygon's bounding box,
                        ' and each one is kept only if the polygon region contains it.
                        Dim LargE = .XmaxPolyEcran - .XminPolyEcran
                        Dim HauteE = .YmaxPolyEcran - .YminPolyEcran
                        Dim NumPtsControles As Long = 0
                        Dim NbNuagesHorszone As Long = 0
                        Dim CompteurPtsNuages As Long = 0
                        For NumPts As Long = 1 To NbPoints

                            ' A positive argument to Rnd simply returns the next value of the
                            ' sequence seeded by Randomize, in the range 0 up to but not including
                            ' 1.
                            Dim XProb As Double = Rnd(NumPts)
                            Dim YProb As Double = Rnd(NumPts)
                            Dim Xecran As Double = XProb * LargE
                            Dim Yecran As Double = YProb * HauteE
                            Xecran = Xecran + .XminPolyEcran
                            Yecran = Yecran + .YminPolyEcran
                            PointsAleatoires.X = Xecran
                            PointsAleatoires.Y = Yecran

                            ' Screen to export coordinates, with Y flipped because screen Y grows
                            ' downward. Example: Xecran=230, XminEcranTousCalques=30, Facteur=2,
                            ' XminTousCalques=1000 gives 200/2+1000=1100. Yecran=100, CentrageY=20,
                            ' YmaxTousCalques=100 gives (80-200)*-1/2=60.
                            Dim XAI As Double = (Xecran - XminEcranTousCalques) / Facteur + XminTousCalques
                            Dim YAI As Double = ((Yecran - CentrageY) - YmaxTousCalques * Facteur) * -1 / Facteur
                            ' Scattering works in screen coordinates. The XAI and YAI values are
                            ' kept alongside so the export can place the same dots.
                            Dim PointDansZone As Boolean = RegionCalque.IsVisible(PointsAleatoires)
                            Select Case PointDansZone
                                Case True
                                    ' RectanglePoint is an integer Rectangle, so the Double
                                    ' coordinates and the dot size are rounded when assigned.
                                    RectanglePoint.X = Xecran
                                    RectanglePoint.Y = Yecran
                                    RectanglePoint.Width = TailleSymbolesTypesNuages
                                    RectanglePoint.Height = TailleSymbolesTypesNuages
                                    ' If the pixel at the candidate already has the dot colour,
                                    ' the spot is treated as taken by an earlier dot and the point
                                    ' is retried.
                                    If CarteBitmap.GetPixel(CInt(PointsAleatoires.X), CInt(PointsAleatoires.Y)) = CouleurPoint Then
                                        NumPtsControles = NumPtsControles + 1
                                        ' After more than 100 consecutive collisions the point is
                                        ' drawn anyway. Exit For then ends generation for this
                                        ' entity, so the placed count can fall short of NbPoints.
                                        If NumPtsControles > 100 Then
                                            AffichageCarte.FillRectangle(NuagesBrushCentral, RectanglePoint)
                                            CompteurPtsNuages = CompteurPtsNuages + 1
                                            .CoordNuagesEcran(CompteurPtsNuages) = PointsAleatoires
                                            .CoordNuagesAI(CompteurPtsNuages).X = XAI
                                            .CoordNuagesAI(CompteurPtsNuages).Y = YAI
                                            ' Both retry counters are reset after every accepted
                                            ' point, so the 100 and 1000 limits count consecutive
                                            ' failures for one point, not failures over the whole
                                            ' entity.
                                            NumPtsControles = 0 : NbNuagesHorszone = 0
                                            Exit For
                                        Else
                                            ' Decrementing the loop variable makes the For loop
                                            ' repeat this same point number with a fresh random
                                            ' draw.
                                            NumPts = NumPts - 1
                                        End If
                                    Else
                                        AffichageCarte.FillRectangle(NuagesBrushCentral, RectanglePoint)
                                        CompteurPtsNuages = CompteurPtsNuages + 1
                                        .CoordNuagesEcran(CompteurPtsNuages) = PointsAleatoires
                                        .CoordNuagesAI(CompteurPtsNuages).X = XAI
                                        .CoordNuagesAI(CompteurPtsNuages).Y = YAI
                                        NumPtsControles = 0 : NbNuagesHorszone = 0
                                    End If

                                Case Else
                                    NbNuagesHorszone = NbNuagesHorszone + 1
                                    ' After 1000 consecutive misses, for example in a thin sliver
                                    ' polygon whose bounding box is mostly empty, the point is
                                    ' abandoned and the loop moves on without storing it.
                                    If NbNuagesHorszone > 1000 Then
                                        NbNuagesHorszone = 0
                                    Else
                                        NumPts = NumPts - 1
                                    End If
                            End Select
                        Next
                        MyGraphicsPath.Dispose() : RegionCalque.Dispose()
                        ' Storing the real count means the replay branch draws exactly the placed
                        ' dots. Example: with 50 requested and 2 abandoned, both NumPointsNuages
                        ' and element 0's X become 48. Since that value is never -1, later calls
                        ' replay instead of regenerating.
                        .NumPointsNuages = CompteurPtsNuages
                        .CoordNuagesEcran(0).X = CompteurPtsNuages

                    Case False

                        ' Replaying the cached positions keeps screen redraws and metafile output
                        ' showing identical dots.
                        For NumPts As Long = 1 To NbPoints
                            RectanglePoint.X = .CoordNuagesEcran(NumPts).X
                            RectanglePoint.Y = .CoordNuagesEcran(NumPts).Y
                            RectanglePoint.Width = TailleSymbolesTypesNuages
                            RectanglePoint.Height = TailleSymbolesTypesNuages
                            AffichageCarte.FillRectangle(NuagesBrushCentral, RectanglePoint)
                        Next

                End Select

            End With
        Next


        ' Borders are drawn after the dots so the outlines stay on top of them. The contour export
        ' colour is set only when borders are shown.
        For NumT As Long = 1 To UBound(CarteChoro)
            With CarteChoro(NumT)
                If Fform1.CheckBox3.Checked = True Then
                    AffichageCarte.DrawPolygon(BorduresNuagesPen, .CoordChoroEcran)
                    .CouleurChoroContourPost = CouleurBorduresPost
                End If
            End With
        Next

        C0_HabillageTracer(TypeAffichage)

        ' The legend position is reset to 0 before the class legend is drawn. C7g_NuagesLegende
        ' later reads LegendeLastXEcran and LegendeLastYEcran to position its own block for
        ' NuagesColores maps.
        Select Case TypeStat(NumVarSelectCouleur)

            Case Is = "TypeRapport"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0
                C1e_ChoroRapportLegende(TypeAffichage)
                C1d_ChoroRapportHistogramme()

            Case Is = "TypeNominal"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0
                C2c_ChoroNominaleLegende(TypeAffichage)
                C2d_ChoroNominaleDiagramBatons()
        End Select
        C7g_NuagesLegende(TypeAffichage)

        ' The finished bitmap is pushed to the display and the metafile handle is released before
        ' the brushes and pens are disposed.
        TransfererGraphicsVersPictureBox(CarteBitmap)
        LibererFichierMetafile(MetaFichier)
        System.Windows.Forms.Application.DoEvents()

        NuagesBrushCentral.Dispose()
        Surface1Brush.Dispose()
        Surface2Brush.Dispose()
        Surface3Brush.Dispose()
        BorduresNuagesPen.Dispose()
        FONDNuagesBrush.Dispose()

    End Sub

#End Region

#Region "AFFECTATION DES COULEURS AUX SYMBOLES PROPORTIONNELS"

    Public Sub C7d_NuagesColoresAffecterCouleursRapport()

        ' Each palette row is read as index, then red, green and blue in columns 1 to 3. CByte
        ' throws if a component is above 255.
        Dim PaletteCouleur As Integer(,) = New Integer(0, 0) {}
        SelectionnerGammeCouleur(PaletteCouleur)

        ' Both arrays run from 0 to Nclas. Slot 0 comes from palette row 0, so entities with
        ' ClasseStatCouleur 0 still get a colour.
        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)
        PinceauxChoro(0) = New SolidBrush(System.Drawing.Color.FromArgb(CByte(PaletteCouleur(0, 1)), CByte(PaletteCouleur(0, 2)), CByte(PaletteCouleur(0, 3))))
        PinceauxChoroPost(0) = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)
        ' Only a name that starts with one of these prefixes counts. For example, "CP1 [x]" gives
        ' pos 1 and sets VariableACP, while "Var CP1 [x]" gives pos 5 and leaves it False.
        Dim pos As Long = InStr(1, NomVar, "CP1 [")
        If pos = 0 Then pos = InStr(1, NomVar, "CP2 [")
        If pos = 0 Then pos = InStr(1, NomVar, "CP3 [")
        If pos = 0 Then pos = InStr(1, NomVar, "CP4 [")
        If pos = 0 Then pos = InStr(1, NomVar, "FAC1 [")
        If pos = 0 Then pos = InStr(1, NomVar, "FAC2 [")
        If pos = 0 Then pos = InStr(1, NomVar, "FAC3 [")
        If pos = 0 Then pos = InStr(1, NomVar, "FAC4 [")
        Dim VariableACP As Boolean = False
        If pos = 1 Then VariableACP = True


        ' This is the middle class: Nclas 5 gives 3, and Nclas 4 also gives 3. For such variables
        ' with TypeDiscret 3, that class is painted WhiteSmoke instead of its palette colour.
        Dim ClasseImportante As Integer = Nclas \ 2 + 1
        Dim NumCouleur As Integer
        For NumClass As Long = 1 To Nclas
            ' NumCouleur is passed here and then used as the palette row for this class.
            CouleurChoroReperer(NumClass, NumCouleur)

            If NumClass = ClasseImportante And VariableACP = True And TypeDiscret = 3 Then
                PinceauxChoro(NumClass) = New SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(NumClass) = New SolidBrush(System.Drawing.Color.FromArgb(CByte(PaletteCouleur(NumCouleur, 1)), CByte(PaletteCouleur(NumCouleur, 2)), CByte(PaletteCouleur(NumCouleur, 3))))
            End If
            PinceauxChoroPost(NumClass) = CouleurSurfacesGdiToAI(PinceauxChoro(NumClass).Color)
        Next

        'affecte les couleurs aux symboles
        For numT As Long = 1 To UBound(CarteChoro)
            With CarteChoro(numT)
                .CouleurPointNuages = PinceauxChoro(.ClasseStatCouleur).Color
                .CouleurPointNuagesPost = PinceauxChoroPost(.ClasseStatCouleur)
            End With
        Next

    End Sub

    Public Sub C7d_NuagesColoresAffecterCouleursNominale()

        Dim Controles As Object = Fform1.Panel1.Controls
        Dim c As Double = 0
        Dim NumPinceau As Long = 0
        ' There are 139 slots (0 to 138), so at most 138 colours can be read from the panel.
        ReDim PinceauxChoro(138)
        ReDim PinceauxChoroPost(138)
        For Each MyControl In Controles
            c = c + 1
            ' True for the 1st, 3rd, 5th and later controls, so every odd-numbered control
            ' supplies the next colour. With 6 controls, brushes 1, 2 and 3 come from controls 1,
            ' 3 and 5.
            If c / 2 <> Int(c / 2) Then
                NumPinceau = NumPinceau + 1
                PinceauxChoro(NumPinceau) = New SolidBrush(MyControl.backcolor)
                PinceauxChoroPost(NumPinceau) = CouleurSurfacesGdiToAI(PinceauxChoro(NumPinceau).Color)
            End If
        Next
        ' Slot 0 is white, used for entities whose class is 0.
        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        'affecte les couleurs aux symboles
        For numT As Long = 1 To UBound(CarteChoro)
            With CarteChoro(numT)
                .CouleurPointNuages = PinceauxChoro(.ClasseStatCouleur).Color
                .CouleurPointNuagesPost = PinceauxChoroPost(.ClasseStatCouleur)
                'pour débug
                If .ClasseStatCouleur = 0 Then EffectifModalite(0) = 1
            End With
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Returns 0 when no entity has code 1 or 2, 1 when only code 2 occurs, 2 when only code 1
    ''' occurs, and 3 when both occur. Code 0 never changes the result.
    ''' </summary>
    Private Function C7f_Negatif_Positif() As Long

        Dim NegatifPositif As Long = 0
        Dim NbEntites As Long = UBound(CarteChoro)
        ' The flags start as Nothing. In the late-bound comparisons below, an unset flag compares
        ' equal to False, which is how "absent" is tested.
        Dim YaValeur2 As Object = Nothing
        Dim YaValeur1 As Object = Nothing
        For NumT As Long = 1 To NbEntites
            Select Case CarteChoro(NumT).ValeurStatNuagesPositive
                Case Is = 0
                Case Is = 1
                    YaValeur1 = True
                Case Is = 2
                    YaValeur2 = True
            End Select
        Next

        If YaValeur2 = True And YaValeur1 = False Then NegatifPositif = 1
        If YaValeur2 = False And YaValeur1 = True Then NegatifPositif = 2
        If YaValeur2 = True And YaValeur1 = True Then NegatifPositif = 3
        Return NegatifPositif

    End Function


#Region "TRACE LA LEGENDE"

    Private Sub C7g_NuagesLegende(TypeAffichage As String)

        Dim TailleFonte As Long
        Dim TailleFonte2 As Long
        ' Font sizes are in pixels: 11 and 9 on a single map, 7 and 9 in multiple display.
        If YaAffichageMultiple = False Then
            TailleFonte = 11 : TailleFonte2 = 9
        Else
            TailleFonte = 9 : TailleFonte2 = 7
        End If

        Dim police As Font = New Font("Arial", TailleFonte, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim police2 As Font = New Font("Arial", TailleFonte2, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim NoirBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim Rectangle1Brush As SolidBrush = New SolidBrush(Color.Honeydew)
        Dim Rectangle2Brush As SolidBrush = New SolidBrush(Color.FloralWhite)
        Dim BorduresPen As Pen = New Pen(Color.Black)
        Select Case TypeCarteEnCours
            Case Is = "Nuages"
                Rectangle1Brush.Color = Color.Blue
                Rectangle2Brush.Color = Color.Red

            Case Is = "NuagesColores"
        End Select

        ' Sizes scale with the form width. Example: a width of 1000 gives Longueur 500 and square
        ' width 20. Multiple display halves Longueur, which halves the squares.
        Dim Longueur As Integer = Fform1.Width * 0.5
        Dim Colonne As Integer = Fform1.Height - 130
        Dim Largeur As Double = (Longueur / 100) * 4
        Dim Hauteur As Double = Largeur / 3 * 2

        Dim TexteX As Double = Fform1.Width * 0.55
        Dim TexteY As Double = 15   'décalage par rapport au bas du cadre = 15 ; 7 pour la feuille

        If YaAffichageMultiple = True Then
            Longueur = Longueur / 2
            Colonne = Colonne / 2
            Largeur = Largeur / 2 : Hauteur = Hauteur / 2 : TexteX = TexteX / 2 : TexteY = 15
        End If

        Dim LegendeX As Integer
        Dim LegendeY As Integer
        ' NuagesColores legends continue from the class-legend position. Other map types start at
        ' 55% of the form width and 15 pixels down.
        Select Case TypeCarteEnCours
            Case Is = "NuagesColores"
                LegendeX = LegendeLastXEcran
                LegendeY = LegendeLastYEcran
            Case Else
                LegendeX = TexteX
                LegendeY = TexteY
        End Select

        'legende du point central (ex : 1 point = 1 millions de tonnes) 
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, police, NoirBrush, LegendeX, LegendeY)
        LegendeY = LegendeY + 20

        'Affichage d'un carré noir
        Dim largeurpoint As Double = Fform1.NumericUpDown4.Value
        AffichageCarte.FillRectangle(NoirBrush, New Rectangle(LegendeX, LegendeY, largeurpoint, largeurpoint))

        'affichage de la valeur du point central 
        Dim XTexteValeurPoint As Integer = LegendeX + largeurpoint + 2
        ' Str puts a leading space before positive numbers. The text is raised 3 pixels to line up
        ' with the sample square.
        Dim Textevaleurcentral = " " & RechercheResource("T0564") & " = "
        Textevaleurcentral = Textevaleurcentral & Str(ValeurPoint)
        LegendeY = LegendeY - 3
        AffichageCarte.DrawString(Textevaleurcentral, police2, NoirBrush, XTexteValeurPoint, LegendeY)
        LegendeY = LegendeY + 15

        'affichage des 2 carrés de légende ansi que des libellésde la légende
        Largeur = (Longueur / 100) * 4
        ' With Largeur 20, the squares are 8 high, DecalageY is 4 and DecalageY1 is 5.6. Labels
        ' sit in a column 1.2 square-widths to the right.
        Hauteur = Largeur / 5 * 2
        Dim DecalageY As Double = Hauteur / 2
        Dim DecalageY1 As Double = Hauteur * 0.7
        Dim DeplacementLegende As Integer = LegendeX + (Largeur * 1.2)
        For i As Long = 1 To 2
            ' Mode 1 draws no squares, mode 2 draws only the second, and modes 3 and 0 draw both.
            Select Case Negatif_PositifNuages
                Case Is = 1
                    Exit For
                Case Is = 2
                    If i = 1 Then Continue For
                Case Is = 3
            End Select

            LegendeY = LegendeY + DecalageY1
            Dim LibelleCarre As String = ""
            Select Case i
                Case Is = 1 : LibelleCarre = RechercheResource("T0290")
                Case Is = 2 : LibelleCarre = RechercheResource("T0291")
            End Select

            AffichageCarte.DrawString(LibelleCarre, police2, NoirBrush, DeplacementLegende, LegendeY + 5)
            LegendeY = LegendeY + DecalageY

            Select Case i

                Case Is = 1
                    ' The first square uses Rectangle2Brush and the second uses Rectangle1Brush.
                    ' For Nuages maps these are red and blue; for NuagesColores they keep the pale
                    ' Honeydew and FloralWhite defaults.
                    AffichageCarte.FillRectangle(Rectangle2Brush, New Rectangle(LegendeX, LegendeY, Largeur, Hauteur))

                Case Is = 2
                    AffichageCarte.FillRectangle(Rectangle1Brush, New Rectangle(LegendeX, LegendeY, Largeur, Hauteur))

            End Select

            'affichage du rectangle (toujours en dernier pour l'adosser)
            AffichageCarte.DrawRectangle(BorduresPen, New Rectangle(LegendeX, LegendeY, Largeur, Hauteur))
            ' Each square advances the cursor by about 2×DecalageY1 plus DecalageY, so the two
            ' entries stack without overlapping.
            LegendeY = LegendeY + DecalageY1

        Next

        police.Dispose()
        police2.Dispose()
        NoirBrush.Dispose()
        Rectangle1Brush.Dispose()
        Rectangle2Brush.Dispose()
        BorduresPen.Dispose()
    End Sub

#End Region


End Module
