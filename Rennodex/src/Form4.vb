' Drives a triangle-diagram exploration window. Three list boxes give distinct variables to the X,
' Y and Z corners, and once all three are set the bounds go back to 0–100 and the diagram is
' drawn. The picture box has two mouse modes that share module-level state. One is a freehand
' lasso, built across MouseDown, MouseMove and MouseUp into PathSelection and turned into a region
' that selects points. The other is a two-click zoom, armed by Button4 and tracked through
' YaZoomEnCours and the two zoom points. DiagTriExploReinitialiserZoom clears that state before
' most redraws, and YaDiagTriExplo gates redraws and is cleared when the window closes.
Imports System.Drawing.Drawing2D
Imports System.Resources
Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex.GESTION_DIALOGUES
Imports Rennodex.EXPLO
Imports Rennodex.TRACER_CARTES_ECRAN

Public Class Form4
    ''' <summary>
    ''' Assigns the X variable; passing "X" to the zoom reset also leaves zoom mode and restores the
    ''' zoom-in button.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        DiagTriExploReinitialiserZoom("X")
        DiagTriExploInitialiserVariables()
        Dim item1 As Long
        Dim item2 As Long
        Dim item3 As Long
        item1 = ListBox1.SelectedIndex
        item2 = ListBox2.SelectedIndex
        item3 = ListBox3.SelectedIndex
        ' An index already used by Y or Z is refused with a beep and the X selection is cleared,
        ' e.g. Y = 2 and the user picks 2 for X. ClearSelected raises this handler again with
        ' index -1, which fails both tests and the drawing test, so it ends without drawing.
        If item2 >= 0 AndAlso item1 = item2 Then
            Beep()
            Call ListBox1.ClearSelected()
            Return
        End If
        If item3 >= 0 AndAlso item1 = item3 Then
            Beep()
            Call ListBox1.ClearSelected()
            Return
        End If
        ' Draws only once all three axes are chosen, starting from the full triangle (0 to 100 on
        ' each axis) so no earlier zoom carries over.
        If item1 >= 0 And item2 >= 0 And item3 >= 0 Then
            XtriangleMin = 0.0
            XtriangleMax = 100.0
            YtriangleMin = 0.0
            YtriangleMax = 100.0
            ZtriangleMin = 0.0
            ZtriangleMax = 100.0
            Call SelecteursAfficherCouleurExplo()
            Call DiagTriExploTracer("Ecran", "")
            Call DiagTriExploManquantSelections()
            Label4.Hide()
            YaZoomEnCours = False
            GroupBox1.Show()
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Same rules as the X handler, applied to the Y list: a duplicate of X or Z is refused and
    ''' cleared, and drawing waits for all three selections.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        DiagTriExploReinitialiserZoom("Y")
        DiagTriExploInitialiserVariables()
        Dim item1 As Long
        Dim item2 As Long
        Dim item3 As Long
        item1 = ListBox1.SelectedIndex
        item2 = ListBox2.SelectedIndex
        item3 = ListBox3.SelectedIndex
        If item1 >= 0 AndAlso item2 = item1 Then
            Beep()
            Call ListBox2.ClearSelected()
            Return
        End If
        If item3 >= 0 AndAlso item2 = item3 Then
            Beep()
            Call ListBox2.ClearSelected()
            Return
        End If
        If item1 >= 0 And item2 >= 0 And item3 >= 0 Then
            XtriangleMin = 0.0
            XtriangleMax = 100.0
            YtriangleMin = 0.0
            YtriangleMax = 100.0
            ZtriangleMin = 0.0
            ZtriangleMax = 100.0
            Call SelecteursAfficherCouleurExplo()
            Call DiagTriExploTracer("Ecran", "")
            Call DiagTriExploManquantSelections()
            Label4.Hide()
            YaZoomEnCours = False
            GroupBox1.Show()
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Same rules for the Z list: a duplicate of X or Y is refused and cleared, and drawing waits
    ''' for all three selections.
    ''' </summary>
    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged
        DiagTriExploReinitialiserZoom("Z")
        DiagTriExploInitialiserVariables()
        Dim item1 As Long
        Dim item2 As Long
        Dim item3 As Long
        item1 = ListBox1.SelectedIndex
        item2 = ListBox2.SelectedIndex
        item3 = ListBox3.SelectedIndex
        If item1 >= 0 AndAlso item3 = item1 Then
            Beep()
            Call ListBox3.ClearSelected()
            Return
        End If
        If item2 >= 0 AndAlso item3 = item2 Then
            Beep()
            Call ListBox3.ClearSelected()
            Return
        End If
        If item1 >= 0 And item2 >= 0 And item3 >= 0 Then
            XtriangleMin = 0.0
            XtriangleMax = 100.0
            YtriangleMin = 0.0
            YtriangleMax = 100.0
            ZtriangleMin = 0.0
            ZtriangleMax = 100.0
            Call SelecteursAfficherCouleurExplo()
            Call DiagTriExploTracer("Ecran", "")
            Call DiagTriExploManquantSelections()
            Label4.Hide()
            YaZoomEnCours = False
            GroupBox1.Show()
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Checking takes Button5's image (only when Button6 has one), unchecking takes Button6's; the
    ''' redraw runs only while YaDiagTriExplo is set, which FormClosed clears.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            If Button6.BackgroundImage IsNot Nothing Then
                CheckBox1.BackgroundImage = Button5.BackgroundImage
            End If
        Else
            CheckBox1.BackgroundImage = Button6.BackgroundImage
        End If
        DiagTriExploReinitialiserZoom("")
        If YaDiagTriExplo Then
            DiagTriExploInitialiserVariables()
            DiagTriExploTracer("Ecran", "")
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The box is read-only and steps through 2, 4, 6, 8 and 10 pixels. Each change redraws the
    ''' diagram with the new point size; so does a change of background (RadioButton1 / RadioButton2).
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged, RadioButton1.CheckedChanged
        ' The reset with an empty type keeps zoom mode but drops any clicked zoom points and
        ' partial lasso before redrawing.
        DiagTriExploReinitialiserZoom("")
        If YaDiagTriExplo Then
            DiagTriExploInitialiserVariables()
            DiagTriExploTracer("Ecran", "")
        End If
        Application.DoEvents()
    End Sub
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Dim txt As String
        Dim i As Long
        txt = ListBox4.SelectedItem
        ' No lasso starts when the ListBox4 item begins with MGO_ or OGM_, or with the partition
        ' label in any of the listed languages; InStr returning 1 means the text starts with it,
        ' and a Nothing selection gives 0 and lets the lasso start.
        i = InStr(1, txt, "MGO_")
        If i <= 0 Then
            i = InStr(1, txt, "OGM_")
        End If
        If i = 1 Then
            Return
        End If
        txt = ListBox4.SelectedItem
        i = InStr(1, txt, "Partition n°")
        If i <= 0 Then
            i = InStr(1, txt, "División n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partição n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Aufteilung n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partizione n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partitia nr.") ' NLD
        End If
        If i = 1 Then
            Return
        End If
        ' No lasso while zoom mode is armed, since clicks then pick zoom corners.
        If YaZoomEnCours Then
            Return
        End If
        ' PointDepartLasso is the moving end of the stroke, while PointInitial stays at the press
        ' point so MouseUp can close the loop.
        PictureBox1.Cursor = CurseurLassoCharger()
        PointDepartLasso.X = e.X
        PointDepartLasso.Y = e.Y
        PointInitial.X = e.X
        PointInitial.Y = e.Y
        Call CouleursSelectionRetablir()
        Application.DoEvents()
    End Sub
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        ' First zoom click: PremierPointZoomDiagTri still equals Nothing, which for a Point means
        ' (0,0).
        If YaZoomEnCours = True And Button4.Text = "zout" And PremierPointZoomDiagTri = Nothing Then
            Dim g As System.Drawing.Graphics
            Dim NouveauU As Boolean
            Dim Xfond As Long
            Dim Yfond As Long
            Dim ValeurX As Double
            Dim Xval As Double
            Dim Yval As Double
            Dim Zval As Double
            Dim CoordX As Long
            Dim CoordY As Long
            Dim Rectangle As System.Drawing.Rectangle
            Dim EffacerRectangle As System.Drawing.SolidBrush
            YaZoomEnCours = True
            ' Clearing PointDepartLasso keeps MouseMove from drawing lasso segments while corners
            ' are picked.
            PointDepartLasso = Nothing
            PremierPointZoomDiagTri.X = e.X
            PremierPointZoomDiagTri.Y = e.Y
            NouveauU = True
            g = PictureBox1.CreateGraphics
            ValeurX = PremierPointZoomDiagTri.X
            Yval = PremierPointZoomDiagTri.Y
            ' Converts the pixel to triangle values and back to screen coordinates to mark the
            ' corner. Example: a click at (154, 242) gives Xval = 139 / 2.78 = 50 and Yval =
            ' Int(100 - 100 + 6) = 6, then Xfond = CInt(50 - 3) = 47, Yfond = 6 and Zval = 100 -
            ' 53 = 47.
            Xval = (ValeurX - 15) / 2.78
            Yval = Int(100 - Yval / 2.42 + 6)
            Xfond = CInt(Xval - Yval / 2)
            Yfond = CInt(Yval)
            Xval = Xfond
            Yval = Yfond
            Zval = 100 - (Xval + Yval)
            CoordX = DiagTriExploCoordXTriangle(Xval, Zval)
            CoordY = DiagTriExploCoordYTriangle(Yval)
            Rectangle = New System.Drawing.Rectangle()
            EffacerRectangle = New SolidBrush(System.Drawing.Color.Red)
            Rectangle.Width = 4
            Rectangle.Height = Rectangle.Width
            ' A 4-pixel red square is centred on the point by shifting it back half its width; it
            ' is drawn straight on the control surface, so the next repaint of the picture box can
            ' erase it.
            Rectangle.X = CoordX - Rectangle.Width / 2
            Rectangle.Y = CoordY - Rectangle.Height / 2
            g.FillRectangle(EffacerRectangle, Rectangle)
            EffacerRectangle.Dispose()
            g.Dispose()
            JouerSon("PointNouveau")
            ' Sound, a one-unit pause via Temporiser, a bell, then a red prompt built from three
            ' resource strings.
            Call Temporiser(1.0)
            JouerSon("Cloche")
            Label4.ForeColor = System.Drawing.Color.Red
            Label4.Text = RechercheResource("T0394") + vbCrLf + RechercheResource("T0397") + vbCrLf + RechercheResource("T0396")
            Return
        End If
        ' Second zoom click: with the first corner set, the second one is stored and
        ' DiagTriExploZoomTriangle works from both points.
        If YaZoomEnCours = True And Button4.Text = "zout" And PremierPointZoomDiagTri <> Nothing Then
            Dim NouveauU As Boolean
            PointDepartLasso = Nothing
            SecondPointZoomDiagTri.X = e.X
            SecondPointZoomDiagTri.Y = e.Y
            JouerSon("PointNouveau")
            NouveauU = True
            Label4.Hide()
            Call DiagTriExploZoomTriangle(NouveauU)
            ' When NouveauU comes back False, zoom mode ends, the zoom-in button returns and the
            ' full 0–100 triangle is redrawn. Otherwise the current view is redrawn, both points
            ' are cleared and zoom mode ends while Button4 keeps "zout", so its next click returns
            ' to the full view.
            If NouveauU = False Then
                Label4.Hide()
                PremierPointZoomDiagTri = Nothing
                SecondPointZoomDiagTri = Nothing
                PathSelection.Reset()
                Button4.Text = "zin"
                Button4.BackgroundImage = Button7.BackgroundImage
                YaZoomEnCours = False
                XtriangleMin = 0.0
                XtriangleMax = 100.0
                YtriangleMin = 0.0
                YtriangleMax = 100.0
                ZtriangleMin = 0.0
                ZtriangleMax = 100.0
                Call DiagTriExploTracer("Ecran", "")
                Return
            Else
                Call DiagTriExploTracer("Ecran", "")
                PictureBox1.Cursor = CurseurLassoCharger()
                PremierPointZoomDiagTri = Nothing
                SecondPointZoomDiagTri = Nothing
                Label4.Hide()
                YaZoomEnCours = False
            End If
        End If
        Application.DoEvents()
    End Sub
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            Dim g As System.Drawing.Graphics
            Dim p As Pen
            Dim Point As System.Drawing.Point
            g = PictureBox1.CreateGraphics()
            p = New Pen(RenvoyerCouleursExplo)
            Point.X = e.X
            Point.Y = e.Y
            ' During a lasso each move draws a segment from the previous position, appends it to
            ' PathSelection and advances the start, so the path follows the stroke in order.
            If PointDepartLasso <> Nothing Then
                g.DrawLine(p, PointDepartLasso, Point)
                PathSelection.AddLine(PointDepartLasso, Point)
                PointDepartLasso = Point
                p.Dispose()
                g.Dispose()
                Return
            Else
                p.Dispose()
                g.Dispose()
                ' Without a lasso the pixel under the cursor is read from BitmapDiagTriExplo.
                ' Opaque or fully transparent black counts as background: the arrow cursor returns
                ' and Label7 is hidden. Any other colour goes to DiagTriExploClic, and any
                ' exception, such as reading outside the bitmap, ends in the empty Catch.
                Dim Couleur As System.Drawing.Color = BitmapDiagTriExplo.GetPixel(Point.X, Point.Y)
                If Couleur = System.Drawing.Color.FromArgb(255, 0, 0, 0) OrElse Couleur = System.Drawing.Color.FromArgb(0, 0, 0, 0) Then
                    PictureBox1.Cursor = Cursors.Arrow
                    Label7.Hide()
                    Return
                Else
                    Call DiagTriExploClic(Point)
                End If
            End If
        Catch
        End Try
        Application.DoEvents()
    End Sub
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim txt As String
        Dim i As Long
        ' Same ListBox4 prefix test as MouseDown, so a stroke that could not start is not closed
        ' either.
        txt = ListBox4.SelectedItem
        i = InStr(1, txt, "MGO_")
        If i <= 0 Then
            i = InStr(1, txt, "OGM_")
        End If
        If i = 1 Then
            Return
        End If
        txt = ListBox4.SelectedItem
        i = InStr(1, txt, "Partition n°")
        If i <= 0 Then
            i = InStr(1, txt, "División n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partição n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Aufteilung n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partizione n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partitia nr.") ' NLD
        End If
        If i = 1 Then
            Return
        End If
        Dim g As System.Drawing.Graphics
        g = PictureBox1.CreateGraphics
        ' A path exists only if the mouse moved with the button down, and none is closed during
        ' zoom mode; the closing segment back to the press point makes the region a closed shape.
        If PathSelection.PointCount > 0 AndAlso YaZoomEnCours = False Then
            Dim p As Pen = New Pen(RenvoyerCouleursExplo())
            PointEnCours.X = e.X
            PointEnCours.Y = e.Y
            g.DrawLine(p, PointEnCours, PointInitial)
            p.Dispose()
            PathSelection.AddLine(PointDepartLasso, PointInitial)
            ' The region is built before PathSelection is reset and then marks the points inside;
            ' DistribuerCartes redraws the maps on screen and the selection colours are saved
            ' before the diagram and selectors are redrawn.
            Dim SelectionRegion As System.Drawing.Region = New System.Drawing.Region(PathSelection)
            PointDepartLasso = Nothing
            PathSelection.Reset()
            DiagTriExploRechercherPointsDansRegionSelection(SelectionRegion)
            SelectionRegion.Dispose()
            DistribuerCartes("Ecran", 1)
            CouleursSelectionEnregistrer()
            Call DiagTriExploTracer("Ecran", "")
            Call SelecteursAfficherCouleurExplo()
            Application.DoEvents()
        End If
        g.Dispose()
        ' Cleared in every case so a later move without a press draws nothing.
        PointDepartLasso = Nothing
    End Sub
    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        ' The partition buttons are shown first and hidden again below when the item is an
        ' MGO_/OGM_ or partition entry.
        Button2.Show()
        Button3.Show()
        ' An empty selection, e.g. after Button1 clears the list, stops here with both buttons
        ' visible.
        If ListBox4.SelectedItems.Count = 0 Then
            Return
        End If
        DiagTriExploReinitialiserZoom("")
        ' Recolouring by the nominal variable comes before the prefix test, so it applies to every
        ' selected item.
        DiagTriExploColorierAvecVariableNominale()
        SelecteursAfficherCouleurExplo()
        Dim txt As String
        Dim i As Long
        txt = ListBox4.SelectedItem
        i = InStr(1, txt, "MGO_")
        If i <= 0 Then
            i = InStr(1, txt, "OGM_")
        End If
        If i = 1 Then
            Button2.Hide()
            Button3.Hide()
            Return
        End If
        txt = ListBox4.SelectedItem
        i = InStr(1, txt, "Partition n°")
        If i <= 0 Then
            i = InStr(1, txt, "División n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partição n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Aufteilung n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partizione n°")
        End If
        If i <= 0 Then
            i = InStr(1, txt, "Partitia nr.") ' NLD
        End If
        If i = 1 Then
            Button2.Hide()
            Button3.Hide()
            Return
        End If
        Application.DoEvents()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Resets selection colours, zoom and selections; clearing ListBox4 when an item was
        ' selected runs its handler, which finds no selection and only shows Button2 and Button3.
        CouleursSelectionInitialiser()
        DiagTriExploReinitialiserZoom("")
        DiagTriExploAnnulerSelections()
        ListBox4.ClearSelected()
        Application.DoEvents()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Selections are cancelled and zoom reset before partitioning into 4 classes; Button3 does
        ' the same with 16.
        DiagTriExploAnnulerSelections()
        DiagTriExploReinitialiserZoom("")
        DiagTriExploPartition4Classes()
        Application.DoEvents()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        DiagTriExploAnnulerSelections()
        DiagTriExploReinitialiserZoom("")
        DiagTriExploPartition16Classes()
        Application.DoEvents()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button4's text holds the zoom state: "zin" arms zoom mode with a magenta prompt and
        ' cross cursor and becomes "zout"; "zout" returns to the full 0–100 triangle, redraws and
        ' restores the lasso cursor.
        If Button4.Text = "zin" Then
            YaZoomEnCours = True
            JouerSon("Cloche")
            Label4.Text = RechercheResource("T0394") + vbCrLf + RechercheResource("T0398") + vbCrLf + RechercheResource("T0396")
            Label4.ForeColor = System.Drawing.Color.Magenta
            Label4.Show()
            PictureBox1.Cursor = Cursors.Cross
            PremierPointZoomDiagTri = Nothing
            SecondPointZoomDiagTri = Nothing
            Button4.Text = "zout"
            Button4.BackgroundImage = Button8.BackgroundImage
        Else
            DiagTriExploInitialiserVariables()
            YaZoomEnCours = False
            XtriangleMin = 0.0
            XtriangleMax = 100.0
            YtriangleMin = 0.0
            YtriangleMax = 100.0
            ZtriangleMin = 0.0
            ZtriangleMax = 100.0
            DiagTriExploTracer("Ecran", "")
            Button4.Text = "zin"
            Button4.BackgroundImage = Button7.BackgroundImage
            PictureBox1.Cursor = CurseurLassoCharger()
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Always hides the prompt, forgets both zoom points and any partial lasso, and restores the
    ''' lasso cursor. Only the axis types "X", "Y" and "Z" also leave zoom mode, so callers passing
    ''' an empty type keep zoom armed but restart it at the first click.
    ''' </summary>
    Private Sub DiagTriExploReinitialiserZoom(Type As String)
        Label4.Hide()
        PremierPointZoomDiagTri = Nothing
        SecondPointZoomDiagTri = Nothing
        PathSelection.Reset()
        Select Case Type
            Case "X", "Y", "Z"
                Button4.Text = "zin"
                Button4.BackgroundImage = Button7.BackgroundImage
                YaZoomEnCours = False
        End Select
        PictureBox1.Cursor = CurseurLassoCharger()
    End Sub
    Private CurseurLasso As Cursor
    ''' <summary>
    ''' Loads the cursor file from the Rennodex start folder once and reuses the cached instance
    ''' afterwards; a missing or unreadable file makes the Cursor constructor throw on first use.
    ''' </summary>
    Private Function CurseurLassoCharger() As Cursor
        If CurseurLasso Is Nothing Then
            CurseurLasso = New Cursor(DossierDemarrageRennodex & "\Curseurs\Lasso.cur")
        End If
        Return CurseurLasso
    End Function
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Sets the shared save flag before calling ExploRepertoireSortie with "DiagTri".
        EnregistrementGraphique = True
        ExploRepertoireSortie("DiagTri")
    End Sub
    Private Sub Form4_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Localises captions and tooltips from resource keys each time the form is shown, then
        ' fixes the height at 655.
        Button1.Text = RechercheResource("T0370")
        Button9.Text = RechercheResource("T0393")
        Button10.Text = RechercheResource("T0089")
        Label1.Text = RechercheResource("T0395") + " X"
        Label2.Text = RechercheResource("T0395") + " Y"
        Label3.Text = RechercheResource("T0395") + " Z"
        Label4.Text = RechercheResource("T0394")
        Label5.Text = RechercheResource("T0218")
        Label6.Text = RechercheResource("T0255")
        Label8.Text = RechercheResource("T0371")
        ToolTip1.SetToolTip(Button2, RechercheResource("T1066"))
        ToolTip1.SetToolTip(Button3, RechercheResource("T1067"))
        ToolTip1.SetToolTip(Button4, RechercheResource("T1068"))
        ToolTip1.SetToolTip(Button5, RechercheResource("T1069"))
        RadioButton1.Text = RechercheResource("T0273")
        RadioButton2.Text = RechercheResource("T0275")
        GroupBox1.Text = RechercheResource("T0392")
        Me.Text = RechercheResource("T0383")
        Height = 655
    End Sub
    Private Sub Form4_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing YaDiagTriExplo stops the checkbox and point-size handlers from redrawing.
        YaDiagTriExplo = False
    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' The flag is cleared before closing, and after Close the Button1 of Fform1 is clicked
        ' from code.
        YaDiagTriExplo = False
        Me.Close()
        Fform1.Button1.PerformClick()
    End Sub
End Class
