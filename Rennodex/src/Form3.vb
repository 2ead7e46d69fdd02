''' <summary>
''' The bivariate graph of the exploration (EXPLO): X in ListBox3, Y in ListBox4, the nominal
''' colouring variable in ListBox5, the transformations of X and Y in ListBox1 and ListBox2, the
''' graph in PictureBox1, where a lasso colours the points it surrounds.
''' </summary>
Public Class Form3

    ' The transformations the regression equation names (GraphBivarExploRegressionEcrireEquation).
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ListBox1.Items.AddRange({RechercheResource("T0391"), "log10(x)", "rac2(x)", "(x)**2", "1/(x)"})
        ListBox2.Items.AddRange({RechercheResource("T0391"), "log10(y)", "rac2(y)", "(y)**2", "1/(y)"})
        ' Setting index 0 raises the shared handler below, which redraws only once both X and Y
        ' are chosen.
        ListBox1.SelectedIndex = 0
        ListBox2.SelectedIndex = 0
    End Sub

    Private Sub TracerGraphique()
        ' With no X or Y chosen nothing is computed or drawn.
        If ListBox3.SelectedIndex < 0 OrElse ListBox4.SelectedIndex < 0 Then Exit Sub
        GraphBivarExploRegression()
        ' The regression always runs before the drawing. The lowess step runs only when CheckBox2
        ' is ticked. The drawing comes last, after both.
        If CheckBox2.Checked Then GraphBivarExploLowess("Ecran", "")
        GraphBivarExploTracer("Ecran", "")
    End Sub

    ''' <summary>
    ''' One handler serves the variable lists and the transformation lists, so any change of
    ''' variable or transformation redraws the graph.
    ''' </summary>
    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged, ListBox4.SelectedIndexChanged,
            ListBox1.SelectedIndexChanged, ListBox2.SelectedIndexChanged
        TracerGraphique()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged,
            RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        TracerGraphique()
    End Sub

    Private Sub ListBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox5.SelectedIndexChanged
        If ListBox5.SelectedIndex < 0 Then Exit Sub
        GraphBivarExploColorierAvecVariableNominale()
        SelecteursAfficherCouleurExplo()
    End Sub

    ' Ticked, the lasso marks the points it surrounds as missing; unticked, every point comes back.
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        GraphBivarSelectionExclusion()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        GraphBivarExploAnnulerCouleurs()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        EnregistrementGraphique = True
        ExploRepertoireSortie("GraphBivar")
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        GrafBivarExploClic(e.Location)
    End Sub

    ' The lasso, as in the triangular diagram (Form4).
    Private CurseurLasso As Cursor
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' The cursor file is read from the startup folder on the first press only, then kept for
        ' later presses.
        If CurseurLasso Is Nothing Then CurseurLasso = New Cursor(DossierDemarrageRennodex & "\Curseurs\Lasso.cur")
        PictureBox1.Cursor = CurseurLasso
        PointDepartLasso = e.Location
        ' PointDepartLasso moves with each segment, while PointInitial keeps the press point so
        ' mouse-up can close the outline.
        PointInitial = e.Location
        CouleursSelectionRetablir()
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' A Point set to Nothing is the empty point, which mouse-up restores, so moves without a
        ' held button draw nothing.
        If PointDepartLasso = Nothing Then Exit Sub
        ' CreateGraphics draws straight onto the control's surface, so the stroke lasts only until
        ' the next repaint.
        Using g As Graphics = PictureBox1.CreateGraphics(), p As New Pen(RenvoyerCouleursExplo())
            g.DrawLine(p, PointDepartLasso, e.Location)
        End Using
        PathSelection.AddLine(PointDepartLasso, e.Location)
        PointDepartLasso = e.Location
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        ' A click with no movement adds no segment, so no selection is made.
        If PathSelection.PointCount > 0 Then
            ' The closing segment joins the last position back to the press point.
            PathSelection.AddLine(PointDepartLasso, PointInitial)
            Dim SelectionRegion As New Region(PathSelection)
            PathSelection.Reset()
            GraphBivarExploRechercherPointsDansRegionSelection(SelectionRegion)
            SelectionRegion.Dispose()
            DistribuerCartes("Ecran", 1)
            CouleursSelectionEnregistrer()
            SelecteursAfficherCouleurExplo()
            ' With exclusion ticked, TracerGraphique runs the regression and lowess steps again.
            ' Otherwise only the points are redrawn.
            If CheckBox3.Checked Then TracerGraphique() Else GraphBivarExploTracer("Ecran", "")
        End If
        PointDepartLasso = Nothing
    End Sub

End Class
