''' <summary>
''' Offers a checklist of items and runs CalculerDegreAdjacence from Button2, which is visible only
''' while two or more items are checked. Button3 empties the shared co-adjacency selection and
''' unticks CheckBox25 on Fform1. On Shown, the form localizes its captions, copies Fform1's bounds
''' and positions GroupBox1 through CentrerControle.
''' </summary>
Public Class Form6

    ' Form6 is shown modally (InitialiserCoadjacences): it is closed, not hidden, or under Mono the
    ' main window stays disabled.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
        RichTextBox1.Clear()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        CalculerDegreAdjacence()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        CoadjacencesChoro = New String(0) {}
        ' Leaves a single empty slot and a zero count, so no co-adjacency maps remain selected.
        nCartesCoadjacencesChoro = 0
        Me.Close()
        RichTextBox1.Clear()
        Fform1.CheckBox25.Checked = False
        ' Lets Fform1 process the checkbox change before control returns.
        Application.DoEvents()
    End Sub

    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        If CheckedListBox1.CheckedItems.Count > 1 Then
            Button2.Show()
        Else
            Button2.Hide()
        End If
    End Sub

    Private Sub Form6_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        GroupBox1.Text = RechercheResource("T0007")
        Button3.Text = RechercheResource("T0412")
        Button2.Text = RechercheResource("T0413")
        Label1.Text = RechercheResource("T0414")
        Button1.Text = RechercheResource("T0089")
        Me.SetDesktopLocation(Fform1.Left, Fform1.Top)
        Me.SetBounds(Fform1.Left, Fform1.Top, Fform1.Width, Fform1.Height)
        GroupBox1.Height = Fform1.Height - 100
        ' RichTextBox1 fills GroupBox1 to 5 pixels above its bottom edge.
        RichTextBox1.Height = GroupBox1.Height - RichTextBox1.Top - 5
        Dim XCentre As Integer, YCentre As Integer
        CentrerControle(XCentre, YCentre, GroupBox1.Width, GroupBox1.Height)
        GroupBox1.Left = XCentre
        GroupBox1.Top = YCentre
    End Sub

    Private Sub CentrerControle(ByRef DecalageLargeur As Integer, ByRef DecalageHauteur As Integer, ByVal LargeurControle As Integer, ByVal HauteurControle As Integer)
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        DecalageLargeur = CInt((w - LargeurControle) / 2)
        ' Vertical offset uses a third of the free height, placing the control above centre; for
        ' example, a form height of 700 and a control height of 600 give 100/3, rounded to 33.
        DecalageHauteur = CInt((h - HauteurControle) / 3)
    End Sub
End Class
