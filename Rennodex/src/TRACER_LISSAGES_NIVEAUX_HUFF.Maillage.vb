' Builds the on-screen mesh of a smoothed or Huff surface and paints it.
' C8d_LissagesDefinirMaillage reads each quad of Maillage and keeps only those inside the screen
' extent. For each kept cell it stores a screen rectangle, a rectangle in the export coordinate
' system from the two conversion functions, and a mean value, then shrinks nCellules to the kept
' count. C8f_LissagesTracer relies on that packed mesh and on a class index per cell in
' MaillageElementClasse: it builds one brush per class from the chosen palette, fills the cells,
' then layers dressing, contour lines, influence limits, measure points and legend before copying
' the bitmap to the picture box. c8g_LissagesAjouterPointsContours and
' C8h_LissagesRechercheZVoisin extend a point list with border points whose values come from the
' nearest existing point.
Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

    ''' <summary>
    ''' Cell size is read once from quad 10 and reused for every screen rectangle, so all cells are
    ''' drawn the same size and only their position comes from each quad.
    ''' </summary>
    Private Sub C8d_LissagesDefinirMaillage()

        ' The arrays get upper bound nCellules and are filled from index 1; ReDim without Preserve
        ' also resets every MaillageElementDoitTracer flag to False.
        ReDim MaillageElement(nCellules)
        ReDim MaillageElementDoitTracer(nCellules)
        ReDim MaillageElementPost(nCellules)
        ReDim MaillageValeur(nCellules)

        With Maillage
            Dim X1 As Double, Y1 As Double, Z1 As Double, X2 As Double,
                              Y2 As Double, Z2 As Double
            Dim X3 As Double, Y3 As Double, Z3 As Double, X4 As Double,
                              Y4 As Double, Z4 As Double


            .GetQuad(10, X1, Y1, Z1, X2, Y2, Z2, X3, Y3, Z3, X4, Y4, Z4)
            HauteurMaille = Y4 - Y2
            Dim LargeurMaille As Double = X3 - X1

            ' With triangulation a zero or negative side is replaced by the other one, so a cell
            ' collapsed in one direction is drawn square; e.g., height 0 and width 12 give a 12 by
            ' 12 cell.
            Select Case TypeLissage
                Case "triangulation"
                    If HauteurMaille <= 0 Then
                        HauteurMaille = LargeurMaille
                    End If
                    If LargeurMaille <= 0 Then
                        LargeurMaille = HauteurMaille
                    End If
            End Select

            ' n counts the kept cells and is also their new index, so kept cells are packed at
            ' 1..n in quad order.
            Dim n As Long = 0

            For j As Long = 1 To nCellules
                .GetQuad(j, X1, Y1, Z1, X2, Y2, Z2, X3, Y3, Z3, X4, Y4, Z4)
                Select Case TypeLissage
                    Case "triangulation"
                        ' For triangulation, Y3 replaces Y4 as the corner used in the screen test,
                        ' the screen rectangle and the export Y bounds.
                        Y4 = Y3
                End Select
                ' A cell is kept only if it lies wholly within the screen extent of all layers; a
                ' cell crossing an edge is dropped, not clipped.
                If X1 >= XminEcranTousCalques And
                    X3 <= XmaxEcranTousCalques And
                    Y4 >= YminEcranTousCalques And
                    Y1 <= YmaxEcranTousCalques Then
                    n += 1

                    ' The screen rectangle starts at the rounded X1 and Y4 and uses the shared
                    ' cell size.
                    MaillageElement(n) = New Rectangle(
                        Math.Round(X1), Math.Round(Y4), Math.Round(LargeurMaille), Math.Round(HauteurMaille))
                    ' Coordinates are rounded to four decimals before conversion, and the lower Y
                    ' bound is rebuilt as Y4 minus the shared height rather than read from the
                    ' quad.
                    Dim X1Post As Double = C8m_LissagesCalculMaillePost_X(Math.Round(X1, 4))
                    Dim X3Post As Double = C8m_LissagesCalculMaillePost_X(Math.Round(X3, 4))
                    Dim Y2Post As Double = C8n_LissagesCalculMaillePost_Y(Math.Round(Y4 - HauteurMaille, 4))
                    Dim Y4Post As Double = C8n_LissagesCalculMaillePost_Y(Math.Round(Y4, 4))

                    MaillageElementPost(n) = New System.Drawing.RectangleF(
                        X1Post, Y2Post, X3Post, Y4Post)
                    ' The cell value is the mean of the four values returned as Z1, Z2, Z3 and
                    ' Z4. For example, 2, 4, 6 and 8 give 5.
                    MaillageValeur(n) = (Z1 + Z2 + Z3 + Z4) / 4
                End If
            Next

            ' From here nCellules is the kept count, so C8f_LissagesTracer loops only over the
            ' packed cells; slots above n keep their cleared values.
            nCellules = n

        End With

    End Sub

    ''' <summary>
    ''' Shifts by 15, divides by Facteur and adds 50; e.g., XX 115 with Facteur 2 gives 100 / 2 + 50
    ''' = 100.
    ''' </summary>
    Public Function C8m_LissagesCalculMaillePost_X(XX As Double) As Double

        Return (XX - 15) / Facteur + 50

    End Function

    ''' <summary>
    ''' Removes CentrageY and the scaled top of all layers, then negates and divides by Facteur, so
    ''' Y runs the other way; e.g., YY 300, CentrageY 100, YmaxTousCalques 50 and Facteur 2 give
    ''' (300 - 100 - 100) * -1 / 2 = -50.
    ''' </summary>
    Public Function C8n_LissagesCalculMaillePost_Y(YY As Double) As Double

        Return (YY - CentrageY - YmaxTousCalques * Facteur) * (-1) / Facteur

    End Function

    Private Sub C8f_LissagesTracer(TypeAffichage As String, RegionHabillage As Region, YaRegionHabillage As Boolean)

        Dim NombreClasses As Integer

        ' Screen display passes an empty file name to DefinirEspaceGraphique; only a non-empty
        ' metafile name later leads to disposing the drawing surface and the metafile.
        Dim FichierMF As String = ""

        Select Case TypeAffichage
            Case "MetaFile"
                If YaAffichageMultiple = True Then
                    FichierMF = FichierMetaFileAffichageMultiple()
                Else
                    FichierMF = FichierMetaFile()
                End If
            Case "Ecran"
                FichierMF = ""
        End Select

        Call DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierMF)

        ' Huff maps use 20 classes; for smoothing, the count comes from one of two spin boxes
        ' depending on whether GroupBox38 is enabled. If TypeCarteEnCours is neither value,
        ' NombreClasses stays 0 and only the white class 0 exists.
        Select Case TypeCarteEnCours

            Case "Huff"

                NombreClasses = 20

                If Fform1.RadioButton9.Checked = True Then
                    GammeHuffRouge()
                End If
                If Fform1.RadioButton10.Checked = True Then
                    GammeHuffBleu()
                End If
                If Fform1.RadioButton11.Checked = True Then
                    GammeHuffViolet()
                End If
                If Fform1.RadioButton12.Checked = True Then
                    GammeHuffVert()
                End If
                If Fform1.RadioButton13.Checked = True Then
                    GammeHuffGris()
                End If
                If Fform1.RadioButton14.Checked = True Then
                    GammeHuffCouleursOpposeesBleuRouge()
                End If
                If Fform1.RadioButton15.Checked = True Then
                    GammeHuffMauve()
                End If
                If Fform1.RadioButton16.Checked = True Then
                    GammeHuffOlive()
                End If
                If Fform1.RadioButton26.Checked = True Then
                    GammeHuffCouleursOpposeesVertRouge()
                End If
                If Fform1.RadioButton42.Checked = True Then
                    GammeHuffMarron()
                End If


            Case "Lissages"

                If Fform1.GroupBox38.Enabled = True Then
                    NombreClasses = Fform1.NumericUpDown22.Value
                Else
                    NombreClasses = Fform1.NumericUpDown5.Value
                End If

                If Fform1.RadioButton17.Checked = True Then
                    CouleurLissagesOlive()
                End If
                If Fform1.RadioButton18.Checked = True Then
                    CouleurLissagesMauve()
                End If
                If Fform1.RadioButton19.Checked = True Then
                    CouleurLissagesOpposeesBleuRouge()
                End If
                If Fform1.RadioButton20.Checked = True Then
                    CouleurLissagesViolet()
                End If
                If Fform1.RadioButton21.Checked = True Then
                    CouleurLissagesGris()
                End If
                If Fform1.RadioButton22.Checked = True Then
                    CouleurLissagesBleu()
                End If
                If Fform1.RadioButton23.Checked = True Then
                    CouleurLissagesVert()
                End If
                If Fform1.RadioButton24.Checked = True Then
                    CouleurLissagesRouge()
                End If
                If Fform1.RadioButton25.Checked = True Then
                    CouleurLissagesOpposeesVertRouge()
                End If
                If Fform1.RadioButton43.Checked = True Then
                    CouleurLissagesMarron()
                End If


                Dim NombreBornesNegatives, ToutesNegatives As Integer

                LissageCompterClassesNegatives(NombreBornesNegatives, ToutesNegatives)
                ' The palette is reversed when every class bound is negative or when CheckBox17
                ' asks for it.
                If ToutesNegatives > 0 Or Fform1.CheckBox17.Checked = True Then
                    InverserCouleursLissage()
                End If

        End Select

        ' Earlier brushes are released before the arrays are resized, because PinceauxChoro
        ' outlives this call while the local pens are disposed at its end.
        TRACER_CARTES_ECRAN.LibererPinceauxChoro()
        ReDim PinceauxChoro(NombreClasses)
        ReDim PinceauxChoroPost(NombreClasses)

        Dim Pinceaux As Object
        ReDim Pinceaux(NombreClasses)

        ReDim PlumeChoroPost(NombreClasses)

        ' Class 0 is white; classes 1..NombreClasses take colours from CouleurLissage_R/G/B for
        ' that class count, each with matching export colours for surfaces and outlines.
        PinceauxChoro(0) = New System.Drawing.SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)
        Pinceaux(0) = New System.Drawing.Pen(PinceauxChoro(0).Color)


        For j As Long = 1 To NombreClasses
            PinceauxChoro(j) = New System.Drawing.SolidBrush(
                Color.FromArgb(
                CouleurLissage_R(NombreClasses, j), CouleurLissage_G(NombreClasses, j), CouleurLissage_B(NombreClasses, j)))

            PinceauxChoroPost(j) = CouleurSurfacesGdiToAI(PinceauxChoro(j).Color)

            Pinceaux(j) = New System.Drawing.Pen(PinceauxChoro(j).Color)
            Pinceaux(j).width = 1

            PlumeChoroPost(j) = CouleurContoursGdiToAI(PinceauxChoro(j).Color)

        Next

        Call C0_CadreTracer()

        Dim TracerContourCompris As Boolean

        ' Cells are limited to the dressing region only when a region exists and the map type's
        ' own checkbox is checked: CheckBox8 for smoothing, CheckBox11 for Huff.
        TracerContourCompris = False
        Select Case TypeCarteEnCours
            Case "Lissages"
                If YaRegionHabillage = True And Fform1.CheckBox8.CheckState = CheckState.Checked Then
                    TracerContourCompris = True
                Else
                    TracerContourCompris = False
                End If
            Case "Huff"
                If YaRegionHabillage = True And Fform1.CheckBox11.CheckState = CheckState.Checked Then
                    TracerContourCompris = True
                Else
                    TracerContourCompris = False
                End If
        End Select

        ' Cells are painted for every Huff map, and for smoothing maps only when CheckBox39 is
        ' checked.
        If Not (Fform1.CheckBox39.Checked = False And TypeCarteEnCours <> "Huff") Then
            Dim k As Long = 0
            Do Until k >= nCellules
                k += 1
                ' The class index selects the brush and pen, so it must lie in 0..NombreClasses.
                Dim iClasse As Long = MaillageElementClasse(k)
                Dim Rectangle As Rectangle = MaillageElement(k)

                ' A cell whose top is lower than 130 pixels above the form's height is skipped,
                ' and its MaillageElementDoitTracer flag is left as it was.
                If Rectangle.Y <= Fform1.Height - 130 Then

                    If TracerContourCompris = True Then
                        ' Region.IsVisible with a rectangle is true when any part of the cell
                        ' overlaps the region, so edge cells are drawn whole; the flag records
                        ' which cells were drawn.
                        If RegionHabillage.IsVisible(MaillageElement(k)) Then
                            AffichageCarte.FillRectangle(PinceauxChoro(iClasse), Rectangle)
                            AffichageCarte.DrawRectangle(Pinceaux(iClasse), Rectangle)
                            MaillageElementDoitTracer(k) = True
                        Else
                            MaillageElementDoitTracer(k) = False
                        End If
                    Else
                        AffichageCarte.FillRectangle(PinceauxChoro(iClasse), Rectangle)
                        AffichageCarte.DrawRectangle(Pinceaux(iClasse), Rectangle)
                        MaillageElementDoitTracer(k) = True
                    End If
                End If
            Loop
        End If

        ' When cells are hidden, the dressing is drawn before the contour lines so the lines sit
        ' on top; when cells are shown, it is drawn afterwards instead, over cells and lines.
        If Fform1.CheckBox39.Checked = False And Fform1.CheckBox38.Checked = True And TypeCarteEnCours <> "Huff" Then
            Call C0_HabillageTracer(TypeAffichage)
        End If

        If Fform1.CheckBox38.Checked = True And TypeCarteEnCours <> "Huff" Then
            Call C8_CourbesNiveaux()
        End If

        If Fform1.CheckBox39.Checked = True Then
            Call C0_HabillageTracer(TypeAffichage)
        End If

        Select Case TypeCarteEnCours

            Case "Huff"
                If Fform1.CheckBox7.Checked = True Then
                    ' A failed limit computation shows an error message instead of drawing the
                    ' influence limits.
                    If ErreurCalculLimite = True Then
                        MsgBox(
                            RechercheResource("T0431") & Chr(13) & Chr(10) &
                            RechercheResource("T0511"),
                        MsgBoxStyle.Critical, "Rennodex")
                    Else
                        Call C9e_HuffTracerLimitesInfluence(RegionHabillage, YaRegionHabillage)
                    End If
                End If
                If Fform1.CheckBox10.CheckState = CheckState.Checked Then
                    Call C8k_LissagesAfficherPointsMesure(TypeAffichage)
                End If

            Case "Lissages"
                If Fform1.CheckBox6.CheckState = CheckState.Checked Then
                    Call C8k_LissagesAfficherPointsMesure(TypeAffichage)
                End If

        End Select

        LegendeLastXEcran = 0
        LegendeLastYEcran = 0

        ' The contour-line legend replaces the class legend only for smoothing maps with cells
        ' hidden and RadioButton6 selected.
        If Fform1.RadioButton6.Checked And Fform1.CheckBox39.Checked = False And TypeCarteEnCours <> "Huff" Then
            Call C8_CourbesNiveauxLegende(TypeAffichage)
        Else
            Call C8j_LissagesLegende(TypeAffichage)
        End If

        Call TransfererGraphicsVersPictureBox(CarteBitmap)

        ' Only the local pens are disposed here; the brushes stay in PinceauxChoro until
        ' LibererPinceauxChoro runs on the next call.
        For j As Long = 0 To NombreClasses
            Pinceaux(j).Dispose()
        Next

        ' The surface and metafile are disposed only when a metafile name was set; the title shows
        ' a short notice, held for half a second except during multiple display.
        If TypeAffichage = "MetaFile" AndAlso FichierMF <> "" Then
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
            Fform1.Text = "Carte métafile enregistrée..."
            If YaAffichageMultiple = False Then
                Call Temporiser(0.5)
            End If
            Fform1.Text = "Rennodex"
        End If

        ' The selected list item is searched case-insensitively for DENSI, then DICHT; a match
        ' hides Label22 and TextBox3, otherwise they are shown and Label54 turns blue.
        Dim ds As Long = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
        If ds = 0 Then
            ds = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        End If
        If ds > 0 Then
            Fform1.Label22.Hide()
            Fform1.TextBox3.Hide()
        Else
            Fform1.Label54.ForeColor = Color.Blue
            Fform1.Label22.Show()
            Fform1.TextBox3.Show()
        End If

        ' Lets pending window messages run so the updated form repaints before the method returns.
        Application.DoEvents()

    End Sub

    Private Sub c8g_LissagesAjouterPointsContours(ptlist As Terrain14.PointList, ByRef nPoints As Long)

        Dim ZoneMethode1 As Boolean = False

        Dim ctl As Object

        ' Border points are added only when some control in Panel4 has text whose first ".S" ends
        ' the string, e.g. "ZONE.S"; InStr returns the first occurrence, so "A.SB.S" does not
        ' match.
        For Each ctl In Fform1.Panel4.Controls
            Dim ca1 As String

            ca1 = UCase(ctl.text)

            Dim P As Long = InStr(1, ca1, ".S")
            If P > 0 Then
                If P = Len(ca1) - 1 Then
                    ZoneMethode1 = True
                End If
            End If
        Next

        If ZoneMethode1 = True Then

            Dim Xmini, Xmaxi, Ymini, Ymaxi As Double
            Dim XW, YW, Zw As Double
            Dim ny As Double
            Dim iPoint As Long

            ' The four corners of the screen extent are added first, each valued from its nearest
            ' original point.
            Xmini = XminEcranTousCalques
            Xmaxi = XmaxEcranTousCalques
            Ymini = YminEcranTousCalques
            Ymaxi = YmaxEcranTousCalques

            ' nPoints is not raised while points are added, so an added point never serves as the
            ' neighbour of a later one.
            Zw = C8h_LissagesRechercheZVoisin(Xmini, Ymini, ptlist, nPoints)
            ptlist.AddVertex(Xmini, Ymini, Zw)

            Zw = C8h_LissagesRechercheZVoisin(Xmaxi, Ymini, ptlist, nPoints)
            ptlist.AddVertex(Xmaxi, Ymini, Zw)

            Zw = C8h_LissagesRechercheZVoisin(Xmaxi, Ymaxi, ptlist, nPoints)
            ptlist.AddVertex(Xmaxi, Ymaxi, Zw)

            Zw = C8h_LissagesRechercheZVoisin(Xmini, Ymaxi, ptlist, nPoints)
            ptlist.AddVertex(Xmini, Ymaxi, Zw)

            ' Each side then gets 9 inner points at tenths of its length, 40 points in all with
            ' the corners; e.g., Ymin 0 and Ymax 100 give ny 10 and Y values 10 to 90. The
            ' horizontal sides reuse ny as their X step.
            ny = Math.Abs(Ymaxi - Ymini) / 10
            XW = Xmini
            For iPoint = 1 To 9
                YW = Ymini + (iPoint * ny)
                Zw = C8h_LissagesRechercheZVoisin(XW, YW, ptlist, nPoints)
                ptlist.AddVertex(XW, YW, Zw)
            Next

            XW = Xmaxi
            For iPoint = 1 To 9
                YW = Ymini + (iPoint * ny)
                Zw = C8h_LissagesRechercheZVoisin(XW, YW, ptlist, nPoints)
                ptlist.AddVertex(XW, YW, Zw)
            Next

            ny = Math.Abs(Xmaxi - Xmini) / 10
            YW = Ymaxi
            For iPoint = 1 To 9
                XW = Xmini + (iPoint * ny)
                Zw = C8h_LissagesRechercheZVoisin(XW, YW, ptlist, nPoints)
                ptlist.AddVertex(XW, YW, Zw)
            Next

            YW = Ymini
            For iPoint = 1 To 9
                XW = Xmini + (iPoint * ny)
                Zw = C8h_LissagesRechercheZVoisin(XW, YW, ptlist, nPoints)
                ptlist.AddVertex(XW, YW, Zw)
            Next

        End If

        ' nPoints is set to the list count even when nothing was added, so the caller's count
        ' matches the list.
        nPoints = ptlist.Count

    End Sub

    ''' <summary>
    ''' Scans points 1..nPoints comparing squared distances, which rank like true distances without
    ''' a square root. The strict comparison keeps the first of equally near points; with nPoints
    ''' below 1 the loop does not run and 0 is returned.
    ''' </summary>
    Private Function C8h_LissagesRechercheZVoisin(XW As Double, YW As Double,
                ptlist As Terrain14.PointList, nPoints As Long) As Double

        Dim ZVoisin As Double
        Dim DistanceMini As Double
        Dim ZW As Double
        Dim XW1 As Double
        Dim YW1 As Double
        Dim ip As Long
        Dim Distance As Double

        ' 10^99 exceeds any ordinary squared distance, so the first point scanned becomes the
        ' initial nearest.
        DistanceMini = 10 ^ 99

        For ip = 1 To nPoints
            ptlist.GetPoint(ip, XW1, YW1, ZW)
            Distance = (XW - XW1) * (XW - XW1) + (YW - YW1) * (YW - YW1)
            If DistanceMini > Distance Then
                DistanceMini = Distance
                ZVoisin = ZW
            End If
        Next

        Return ZVoisin

    End Function


End Module
