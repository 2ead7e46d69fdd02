''' <summary>
''' Neighbourhoods and local/global ratios (AUTOCORRELATION, LOCAL_GLOBAL_ATM): numerator in
''' ListBox1, denominator in ListBox2, progress bar in PictureBox1.
''' </summary>
Public Class Form5

    ' The ratios of the two variables chosen, listed with the main window's variables.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        LOCAL_GLOBAL_ATM.ExtraireDonnéesGlobalLocalATM()
        LOCAL_GLOBAL_ATM.CalculerRapportsLocalGlobalATM()
        StatListerVariables()
        Hide()
    End Sub

    ' InitialiserLocalGlobalATM checks RadioButton4 again so that the two lists show.
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        Panel1.Visible = RadioButton4.Checked
    End Sub

    Private Sub Listes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged, ListBox2.SelectedIndexChanged
        Button1.Visible = ListBox1.SelectedIndex >= 0 AndAlso ListBox2.SelectedIndex >= 0
    End Sub

End Class
