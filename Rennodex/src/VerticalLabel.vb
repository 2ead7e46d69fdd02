' Paints the label's text in black 8.25-point Arial, turned 90 degrees counter-clockwise so it
' reads from bottom to top.
Imports System.Drawing
Imports System.Windows.Forms

Public Class VerticalLabel
    Inherits Label


    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Dim MyHeight As Integer
        Dim out As String = Me.Text
        Using MyFont As New Font("Arial", 8.25)

        Dim tab As Size = TextRenderer.MeasureText(out, MyFont)
        ' The rotated x axis runs upward from the bottom, so starting at Height minus text width
        ' minus 5 ends the text 5 pixels from the top.
        MyHeight = Me.Height - tab.Width - 5
        Dim g As Graphics = e.Graphics
        g.TranslateTransform(0, Me.Height)
        g.RotateTransform(-90)
        g.DrawString(out, MyFont, Brushes.Black, New Point(MyHeight, 0))
        End Using

    End Sub

End Class
