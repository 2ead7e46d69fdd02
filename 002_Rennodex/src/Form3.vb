Imports Rennodex.EXPLO

''' <summary>
''' The bivariate graph of the exploration (EXPLO): X in ListBox3, Y in ListBox4, the nominal
''' colouring variable in ListBox5, the graph in PictureBox1.
''' </summary>
Public Class Form3

    Private Sub TracerGraphique()
        If ListBox3.SelectedIndex < 0 OrElse ListBox4.SelectedIndex < 0 Then Exit Sub
        GraphBivarExploRegression()
        If CheckBox2.Checked Then GraphBivarExploLowess("Ecran", "")
        GraphBivarExploTracer("Ecran", "")
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged, ListBox4.SelectedIndexChanged
        TracerGraphique()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged
        TracerGraphique()
    End Sub

    Private Sub ListBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox5.SelectedIndexChanged
        If ListBox5.SelectedIndex >= 0 Then GraphBivarExploColorierAvecVariableNominale()
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        GrafBivarExploClic(e.Location)
    End Sub

End Class
