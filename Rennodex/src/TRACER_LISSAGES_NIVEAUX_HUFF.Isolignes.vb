' Densifies stored contour lines and draws them on the map, coloured by class, along with their
' legend. NiveauxPointsIntermediaires reads one level's vertices from Levels and inserts points at
' a fixed step between each consecutive pair. It builds the result in the module-level
' XLigneEstimNiveaux and YLigneEstimNiveaux buffers, which RedimEstimNiveaux grows, and appends
' the finished pair of arrays to the given lists. Each appended array holds the point count (X
' array) or elevation (Y array) at index 0 and the points from index 1. C8_CourbesNiveaux walks
' the module-level ListArrayX and ListArrayY with that same layout, picks each line's class from
' Born and draws its segments on AffichageCarte, and C8_CourbesNiveauxLegende draws one legend row
' per class from Born and PinceauxChoro.
Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

    ''' <summary>
    ''' Builds one densified polyline for level NumNiveau: every original vertex is kept, and
    ''' between two vertices a point is inserted every PasIntermedPositif units along X, or along Y
    ''' for vertical runs. The result is appended as one X array and one Y array.
    ''' </summary>
    Private Sub NiveauxPointsIntermediaires(ByVal NumNiveau As Integer, ByVal Levels As Collection, ByVal ListArrayX As ArrayList, ByVal ListArrayY As ArrayList, ByVal PasIntermedPositif As Double)
        Dim PasIntermedNegatif As Double
        Dim NbrPointsTotal As Long
        Dim Elevation As Double
        Dim XDepart As Double
        Dim YDepart As Double
        Dim XArrivee As Double
        Dim YArrivee As Double
        Dim XIntermed As Double
        Dim YIntermed As Double
        Dim NumPoint As Long
        Dim Declivite As Double
        Dim DistInterXD As Double
        Dim CoeffDirecteur As Double

        ' The descending loops step with this negated value so that For counts down from the start
        ' coordinate to the arrival coordinate.
        PasIntermedNegatif = PasIntermedPositif * -1

        ' Levels is a 1-based Collection, and its item is used late-bound for Count, elevation and
        ' GetPoint.
        NbrPointsTotal = Levels(NumNiveau).Count
        Elevation = Levels(NumNiveau).elevation

        'MATRICE DES X ET DES Y DES POINTS FORMANT PLUSIEURS LIGNES EN RASTEREMENT D'UN NIVEAU DONNE
        Dim TabXPointsLevel(NbrPointsTotal) As Double
        Dim TabYPointsLevel(NbrPointsTotal) As Double
        Dim NumVbPoint As Integer
        ' Only the start point of each stored segment is copied, into indices 1..NbrPointsTotal
        ' with index 0 left unused; consecutive starts are then treated as the polyline's
        ' vertices.
        For NumVbPoint = 1 To NbrPointsTotal
            Levels(NumNiveau).GetPoint(NumVbPoint, XDepart, YDepart, XArrivee, YArrivee)
            TabXPointsLevel(NumVbPoint) = XDepart
            TabYPointsLevel(NumVbPoint) = YDepart
        Next

        'REPICAGE DES POINTS SUR UNE DISTANCE PLUS OU MOINS ENTIERE
        ReDim XLigneEstimNiveaux(1000)
        ' ReDim allocates new arrays, so the arrays that earlier calls added to the lists keep
        ' their contents. 1000 is only the starting capacity.
        ReDim YLigneEstimNiveaux(1000)

        NumPoint = 0

        Dim NumLigne As Long

        ' With fewer than two stored points this loop does not run, and the output is just the
        ' index 0 header with a count of 0.
        For NumLigne = 1 To NbrPointsTotal - 1

            XDepart = TabXPointsLevel(NumLigne)
            XArrivee = TabXPointsLevel(NumLigne + 1)
            YDepart = TabYPointsLevel(NumLigne)
            YArrivee = TabYPointsLevel(NumLigne + 1)

            NumPoint = NumPoint + 1
            ' RedimEstimNiveaux is called before every write so that index NumPoint exists in both
            ' buffers.
            RedimEstimNiveaux(NumPoint)
            XLigneEstimNiveaux(NumPoint) = XDepart
            YLigneEstimNiveaux(NumPoint) = YDepart

            XIntermed = XDepart
            YIntermed = YDepart

            ' Exactly one branch handles a horizontal, vertical or sloped pair. When both
            ' coordinates are equal no branch matches, and only the start and arrival are written.
            If YDepart = YArrivee And XDepart <> XArrivee Then

                If XDepart < XArrivee Then
                    Dim indexX As Double
                    ' The loop runs one step past the last useful point, and the strict bounds
                    ' below drop that point. Example: (0,5) to (3,5) with step 1 gives XIntermed
                    ' 1,2,3,4, of which 1 and 2 are kept, so the line becomes
                    ' (0,5),(1,5),(2,5),(3,5).
                    For indexX = XDepart To XArrivee Step PasIntermedPositif
                        XIntermed = XIntermed + PasIntermedPositif
                        ' Strict bounds keep out points that land on or beyond either endpoint;
                        ' the endpoints are written separately.
                        If XIntermed > XDepart And XIntermed < XArrivee Then
                            NumPoint = NumPoint + 1
                            RedimEstimNiveaux(NumPoint)
                            XLigneEstimNiveaux(NumPoint) = XIntermed
                            YLigneEstimNiveaux(NumPoint) = YDepart
                        End If
                    Next indexX
                End If

                If XDepart > XArrivee Then
                    Dim indexX As Double
                    ' Same as the ascending case, mirrored: XIntermed decreases and must stay
                    ' strictly between XArrivee and XDepart.
                    For indexX = XDepart To XArrivee Step PasIntermedNegatif
                        XIntermed = XIntermed + PasIntermedNegatif
                        If XIntermed < XDepart And XIntermed > XArrivee Then
                            NumPoint = NumPoint + 1
                            RedimEstimNiveaux(NumPoint)
                            XLigneEstimNiveaux(NumPoint) = XIntermed
                            YLigneEstimNiveaux(NumPoint) = YDepart

                        End If
                    Next indexX
                End If

            ElseIf XDepart = XArrivee And YDepart <> YArrivee Then

                If YDepart < YArrivee Then
                    Dim indexY As Double
                    ' Vertical runs step along Y while X stays at XDepart.
                    For indexY = YDepart To YArrivee Step PasIntermedPositif
                        YIntermed = YIntermed + PasIntermedPositif
                        If YIntermed > YDepart And YIntermed < YArrivee Then
                            NumPoint = NumPoint + 1
                            RedimEstimNiveaux(NumPoint)
                            XLigneEstimNiveaux(NumPoint) = XDepart
                            YLigneEstimNiveaux(NumPoint) = YIntermed
                        End If
                    Next indexY
                End If

                If YDepart > YArrivee Then
                    Dim indexY As Double
                    For indexY = YDepart To YArrivee Step PasIntermedNegatif
                        YIntermed = YIntermed + PasIntermedNegatif
                        If YIntermed < YDepart And YIntermed > YArrivee Then
                            NumPoint = NumPoint + 1
                            RedimEstimNiveaux(NumPoint)
                            XLigneEstimNiveaux(NumPoint) = XDepart
                            YLigneEstimNiveaux(NumPoint) = YIntermed
                        End If
                    Next indexY
                End If

            ElseIf YDepart <> YArrivee And XDepart <> XArrivee Then

                ' The slope is taken as an absolute value, so each step changes Y by step times
                ' slope, and the YDepart/YArrivee tests choose whether Y rises or falls.
                ' DistInterXD cannot be 0 here because this branch requires XDepart <> XArrivee.
                DistInterXD = Math.Abs(XDepart - XArrivee)
                CoeffDirecteur = Math.Abs(YDepart - YArrivee) / DistInterXD

                If XDepart < XArrivee Then

                    Dim indexX As Double
                    ' Example: (0,0) to (4,2) with step 1 gives CoeffDirecteur 0.5. XIntermed runs
                    ' 1..5 and YIntermed 0.5..2.5; (1,0.5),(2,1),(3,1.5) fall strictly inside and
                    ' are kept, then (4,2) is appended after the loop.
                    For indexX = XDepart To XArrivee Step PasIntermedPositif

                        XIntermed = XIntermed + PasIntermedPositif

                        If YDepart < YArrivee Then

                            YIntermed = YIntermed + PasIntermedPositif * CoeffDirecteur

                            ' Both X and Y must lie strictly inside the pair's box, so rounding
                            ' drift in YIntermed cannot place a point beyond the arrival.
                            If XIntermed > XDepart And XIntermed < XArrivee Then
                                If YIntermed > YDepart And YIntermed < YArrivee Then
                                    NumPoint = NumPoint + 1
                                    RedimEstimNiveaux(NumPoint)
                                    XLigneEstimNiveaux(NumPoint) = XIntermed
                                    YLigneEstimNiveaux(NumPoint) = YIntermed
                                End If
                            End If
                        End If

                        If YDepart > YArrivee Then

                            YIntermed = YIntermed - PasIntermedPositif * CoeffDirecteur

                            If XIntermed > XDepart And XIntermed < XArrivee Then
                                If YIntermed < YDepart And YIntermed > YArrivee Then
                                    NumPoint = NumPoint + 1
                                    RedimEstimNiveaux(NumPoint)
                                    XLigneEstimNiveaux(NumPoint) = XIntermed
                                    YLigneEstimNiveaux(NumPoint) = YIntermed
                                End If
                            End If


                        End If
                    Next indexX
                End If

                If XDepart > XArrivee Then
                    Dim indexX As Double
                    For indexX = XDepart To XArrivee Step PasIntermedNegatif

                        XIntermed = XIntermed + PasIntermedNegatif

                        ' The magnitude of the Y step is still PasIntermedPositif times the slope,
                        ' because only the X step is negated when X decreases.
                        If YDepart < YArrivee Then

                            YIntermed = YIntermed + PasIntermedPositif * CoeffDirecteur

                            If XIntermed < XDepart And XIntermed > XArrivee Then
                                If YIntermed > YDepart And YIntermed < YArrivee Then
                                    NumPoint = NumPoint + 1
                                    RedimEstimNiveaux(NumPoint)
                                    XLigneEstimNiveaux(NumPoint) = XIntermed
                                    YLigneEstimNiveaux(NumPoint) = YIntermed
                                End If
                            End If
                        End If

                        If YDepart > YArrivee Then

                            YIntermed = YIntermed - PasIntermedPositif * CoeffDirecteur

                            If XIntermed < XDepart And XIntermed > XArrivee Then
                                If YIntermed < YDepart And YIntermed > YArrivee Then
                                    NumPoint = NumPoint + 1
                                    RedimEstimNiveaux(NumPoint)
                                    XLigneEstimNiveaux(NumPoint) = XIntermed
                                    YLigneEstimNiveaux(NumPoint) = YIntermed
                                End If
                            End If
                        End If
                    Next indexX
                End If

            End If

            ' The arrival is written after the intermediates. The next pair starts at this same
            ' vertex, so each interior vertex appears twice in a row in the output.
            NumPoint = NumPoint + 1
            RedimEstimNiveaux(NumPoint)
            XLigneEstimNiveaux(NumPoint) = XArrivee
            YLigneEstimNiveaux(NumPoint) = YArrivee

        Next NumLigne

        ' Trims the buffers to the points actually written, so UBound equals NumPoint.
        ReDim Preserve XLigneEstimNiveaux(NumPoint)
        ReDim Preserve YLigneEstimNiveaux(NumPoint)

        ' The index 0 header lets readers find the point count and the level's elevation without a
        ' separate structure.
        XLigneEstimNiveaux(0) = NumPoint
        YLigneEstimNiveaux(0) = Elevation

        ' The lists receive references to the trimmed arrays. The next call's ReDim creates new
        ' buffers, so these arrays are not reused.
        ListArrayX.Add(XLigneEstimNiveaux)
        ListArrayY.Add(YLigneEstimNiveaux)

    End Sub

    ''' <summary>
    ''' Grows both estimate buffers by 10000 slots once the index about to be written reaches the
    ''' current upper bound. Both buffers are sized from X's bound, so they must stay the same
    ''' length.
    ''' </summary>
    Private Sub RedimEstimNiveaux(ByVal NPointsEstim As Long)

        Dim TailleCourante As Long

        TailleCourante = UBound(XLigneEstimNiveaux)

        ' Example: the bound is 1000 and NPointsEstim is 1000, so both buffers grow to 11000.
        ' Because the index rises by one per call, a single growth step is enough.
        If TailleCourante <= NPointsEstim Then
            TailleCourante += 10000
            ReDim Preserve XLigneEstimNiveaux(TailleCourante)
            ReDim Preserve YLigneEstimNiveaux(TailleCourante)
        End If

    End Sub

    ''' <summary>
    ''' Draws every polyline stored in ListArrayX and ListArrayY as line segments. Each line uses
    ''' either the colour of its elevation class or one user-chosen colour.
    ''' </summary>
    Private Sub C8_CourbesNiveaux()

        Dim PinceauLegende As New Pen(Color.Goldenrod)
        Dim PinceauContourLegende As New Pen(Color.Black)
        Dim FirstCodeColor As Boolean = True
        Dim NumCoul As Integer
        Dim NombreClasses As Integer
        Dim PointDepart As PointF
        Dim PointArrivee As PointF
        Dim NbPointsCourbe As Long
        Dim Elevation As Double
        Dim IndiceNivInitial As Long
        Dim ListXPtsFlot() As Single
        Dim ListYPtsFlot() As Single

        PinceauLegende.Width = Fform1.NumericUpDown24.Value
        PinceauContourLegende.Width = Fform1.NumericUpDown24.Value

        ' The first checked control in Panel68 sets the single-colour pen and IsolignePlumePost.
        ' If none is checked, the pen stays Goldenrod.
        For Each objects In Fform1.Panel68.Controls
            If objects.checked = True Then
                PinceauLegende.Color = objects.backcolor
                IsolignePlumePost = CouleurSurfacesGdiToAI(PinceauLegende.Color)
                Exit For
            End If
        Next

        ' The same class count as the bounds in Born and the legend: NumericUpDown22 while
        ' GroupBox38 is enabled, NumericUpDown5 otherwise.
        If Fform1.GroupBox38.Enabled = True Then NombreClasses = Convert.ToInt32(Fform1.NumericUpDown22.Value) Else NombreClasses = Convert.ToInt32(Fform1.NumericUpDown5.Value)

        For icourb As Long = 0 To ListArrayX.Count() - 1

            ' These read the header written by NiveauxPointsIntermediaires: the point count sits
            ' at X index 0 and the elevation at Y index 0.
            NbPointsCourbe = ListArrayX.Item(icourb).Get(0)
            Elevation = ListArrayY.Item(icourb).Get(0)

            ' The class is the first bound the elevation does not exceed. Example: Born =
            ' {10,20,30} and elevation 15 give class 1. If no bound matches, IndiceNivInitial
            ' stays at the top class.
            IndiceNivInitial = UBound(Born)
            For indexID As Long = 1 To UBound(Born)
                If Elevation <= Born(indexID - 1) Then
                    IndiceNivInitial = indexID - 1
                    Exit For
                End If
            Next

            ' The colour tables are indexed by the number of classes (NombreClasses) and then by
            ' the class index.
            PinceauContourLegende.Dispose()
            PinceauContourLegende = New Pen(Color.FromArgb(CouleurLissage_R(NombreClasses, IndiceNivInitial), CouleurLissage_G(NombreClasses, IndiceNivInitial), CouleurLissage_B(NombreClasses, IndiceNivInitial)))
            ' The class pen is rebuilt for every line, and each previous one is disposed first, so
            ' its width must be set again here.
            PinceauContourLegende.Width = Fform1.NumericUpDown24.Value

            ' Sized to NbPointsCourbe + 1 so that the header slot and every point fit at the same
            ' indices as the source arrays.
            ReDim ListXPtsFlot(NbPointsCourbe)
            ReDim ListYPtsFlot(NbPointsCourbe)

            Dim Ind As Long
            Ind = -1

            For Each indexPtX As Double In ListArrayX.Item(icourb)
                Ind += 1
                ' Stops the copy at the header's count, so the Single arrays are never indexed
                ' past their size.
                If Ind > NbPointsCourbe Then
                    Exit For
                End If
                ListXPtsFlot(Ind) = Convert.ToSingle(indexPtX)
            Next

            Ind = -1

            For Each indexPtY As Double In ListArrayY.Item(icourb)
                Ind += 1
                If Ind > NbPointsCourbe Then
                    Exit For
                End If
                ListYPtsFlot(Ind) = Convert.ToSingle(indexPtY)
            Next

            ' Ind now equals the last copied index. Starting at 2 skips the header slot, so for a
            ' count of 4 the segments drawn are 1-2, 2-3 and 3-4.
            For NumPt = 2 To Ind

                PointDepart.X = ListXPtsFlot(NumPt - 1)
                PointDepart.Y = ListYPtsFlot(NumPt - 1)
                PointArrivee.X = ListXPtsFlot(NumPt)
                PointArrivee.Y = ListYPtsFlot(NumPt)

                ' When a clipping region exists and CheckBox8 is checked, a segment is drawn only
                ' if both of its ends are inside RegionHabillage. Otherwise every segment is
                ' drawn.
                If YaRegionHabillage = True Then
                    If Fform1.CheckBox8.Checked = True Then
                        If RegionHabillage.IsVisible(PointDepart) = True And RegionHabillage.IsVisible(PointArrivee) = True Then
                            ' With CheckBox39 unchecked each line takes its class colour; with it
                            ' checked all lines use the colour picked from Panel68.
                            If Fform1.CheckBox39.Checked = False Then
                                AffichageCarte.DrawLine(PinceauContourLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                            Else
                                AffichageCarte.DrawLine(PinceauLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                            End If
                        End If
                    Else
                        If Fform1.CheckBox39.Checked = False Then
                            AffichageCarte.DrawLine(PinceauContourLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                        Else
                            AffichageCarte.DrawLine(PinceauLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                        End If

                    End If
                Else
                    If Fform1.CheckBox39.Checked = False Then
                        AffichageCarte.DrawLine(PinceauContourLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                    Else
                        AffichageCarte.DrawLine(PinceauLegende, ListXPtsFlot(NumPt - 1), ListYPtsFlot(NumPt - 1), ListXPtsFlot(NumPt), ListYPtsFlot(NumPt))
                    End If
                End If

            Next

       Next
        ' Only the last class pen is disposed here, because earlier ones were disposed inside the
        ' loop. With no lines, this disposes the initial black pen.
        PinceauContourLegende.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the legend for the contour lines: the variable name, then one line sample and bound
    ''' label per class from the top class down to class 1.
    ''' </summary>
    Sub C8_CourbesNiveauxLegende(TypeAffichage As String)

        Dim FontBox As New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim FontValeursBox As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim PinceauTexteLegende As Object = New SolidBrush(Color.Black)
        Dim PinceauContourLegende As New Pen(Color.Black)

        Dim widthbox As Integer
        Dim heightbox As Integer
        Dim widthRect As Double
        Dim heightRect As Double
        Dim XLegende As Double
        Dim YLegende As Double
        Dim XLegendeEcran As Integer
        Dim YLegendeEcran As Integer

        ' Layout follows the form size. Example: a width of 1000 gives widthbox 500, widthRect 20,
        ' heightRect about 13.33 and XLegende 550.
        widthbox = Fform1.Width * 0.5
        heightbox = Fform1.Height - 130

        widthRect = widthbox / 100 * 4
        heightRect = (widthRect / 3) * 2

        XLegende = Fform1.Width * 0.55
        YLegende = 15

        ' The box, row sizes and left edge are halved, while the top margin stays at 15.
        If YaAffichageMultiple = True Then
            ' si affichage multiples prend le quart au lieu de la moitie de la fenetre de largeur et hauteur
            widthbox = widthbox / 2
            heightbox = heightbox / 2
            widthRect = widthRect / 2
            heightRect = heightRect / 2
            XLegende = XLegende / 2
            YLegende = 15
        End If

        Dim TitreLegendeX As Integer = XLegende
        Dim TitreLegendeY As Integer = YLegende
        Dim BaseTitreLegendeY As Integer

        Dim NomVariable As String = NomVarStatSansType(NumVarSelectCouleur) ' gere le cas ou l'utilisateur change de variable en cours de visualisation et que le timer verifiant l'inactivite dclenche de nouveau un affichage
        AffichageCarte.DrawString(NomVariable, FontBox, PinceauTexteLegende, TitreLegendeX, TitreLegendeY)

        Dim NombreClasses As Integer

        If Fform1.GroupBox38.Enabled = True Then
            NombreClasses = Fform1.NumericUpDown22.Value
        Else
            NombreClasses = Fform1.NumericUpDown5.Value
        End If

        If YaAffichageMultiple = True Then
            XLegende = XLegende + 25 ' ecart gauche pour decaler vers la droite
        Else
            XLegende = XLegende + 50 ' ecart gauche pour decaler vers la droite
        End If
        ' With the example sizes and one display, the title is at Y 15, this line moves it to 31,
        ' and the first row lands at 43.
        TitreLegendeY += heightRect * 1.2 ' marge superieure legende
        TitreLegendeX = XLegende + widthRect * 1.2
        BaseTitreLegendeY = TitreLegendeY

        ' Rows run from class NombreClasses - 1 down to 1, so class 0 gets no row. Each row sits
        ' heightRect * 0.9 below the previous one.
        For NumCateg As Long = NombreClasses - 1 To 1 Step -1
            TitreLegendeX = XLegende
            TitreLegendeY = BaseTitreLegendeY + heightRect * 0.9

            ' The sample's height is the contour line width from NumericUpDown24, so it looks like
            ' a drawn line rather than a filled box.
            AffichageCarte.FillRectangle(PinceauxChoro(NumCateg), New Rectangle(TitreLegendeX, TitreLegendeY, widthRect, Convert.ToInt32(Fform1.NumericUpDown24.Value)))

            BaseTitreLegendeY = TitreLegendeY

            TitreLegendeX = XLegende + widthRect * 1.2

            PinceauTexteLegende = New SolidBrush(Color.Black)

            Dim ValeurBorne As Double = Born(NumCateg)

            Dim TestDensi As Long
            ' The match is case-insensitive through UCase. When the variable name contains either
            ' substring, the bound is shown through Math.Exp.
            TestDensi = InStr(1, UCase(NomVariable), "DENSI")

            If TestDensi = 0 Then
                TestDensi = InStr(1, UCase(NomVariable), "DICHT")
            End If

            If TestDensi > 0 Then
                Try
                    ValeurBorne = Math.Exp(ValeurBorne)
                Catch
                End Try
            End If

            ' Rounds to two decimals before ValeurFormat turns the value into text.
            ValeurBorne = Math.Round(ValeurBorne, 2)

            ' The label sits to the right of the sample and a quarter of a row height above it.
            AffichageCarte.DrawString(ValeurFormat(ValeurBorne), FontValeursBox, PinceauTexteLegende, TitreLegendeX, CInt(TitreLegendeY - heightRect / 4))

        Next NumCateg

        Dim FontTexteMethode As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)
        PinceauTexteLegende = New SolidBrush(Color.Black)
        ' LegendeLastXEcran and LegendeLastYEcran record the last row's position. The +20 applies
        ' only to where the method text is drawn, and is removed again afterwards.
        LegendeLastXEcran = XLegende
        LegendeLastYEcran = TitreLegendeY
        LegendeLastYEcran += 20
        AffichageCarte.DrawString(TexteMethode, FontTexteMethode, PinceauTexteLegende, LegendeLastXEcran, LegendeLastYEcran)
        LegendeLastYEcran -= 20

    End Sub

End Module
