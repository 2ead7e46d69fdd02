''' <summary>
''' Neighbourhoods and local/global ratios (AUTOCORRELATION, LOCAL_GLOBAL_ATM): numerator in
''' ListBox1, denominator in ListBox2, progress bar in PictureBox1.
''' </summary>
Public Class Form5

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        LOCAL_GLOBAL_ATM.ExtraireDonnéesGlobalLocalATM()
    End Sub

End Class
