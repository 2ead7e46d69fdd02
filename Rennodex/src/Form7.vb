' Lets the user build a list of chosen items by moving entries from ListBox1 into ListBox2, and
' optionally pick a text encoding by code page. The outcome goes back through shared variables
' rather than a return value. Button71 collapses the encoding panel, and the validate and cancel
' buttons and clicks on ListBox1 press it first. Cancelling sets ControleBtnAnnuler to 1 and
' closes the form. Choosing an encoding sets EncodageDBF and ChangeEncodageDBF, sets
' ControleBtnAnnuler to 0 and only hides the form; both paths empty the lists and the grid.
Imports System.Text

Public Class Form7

    ''' <summary>
    ''' Saved on FormClosed and reapplied on Load; a Left of 0 counts as nothing saved, so Top is
    ''' then not restored either.
    ''' </summary>
    Dim positionLeft As Integer
    Dim positionTop As Integer

    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = RechercheResource("T0156") '= "Fusion de table de données".
        Button1.Text = RechercheResource("T1022")
        Button2.Text = RechercheResource("T1109")
        Button3.Text = RechercheResource("T1020")
        Button54.Text = RechercheResource("T1115")
        Button70.Text = RechercheResource("T1022")
        Button71.Text = RechercheResource("T0095")

        GroupBox1.Text = ""
        GroupBox30.Text = RechercheResource("T1114")
        Label1.Text = RechercheResource("T1021")
        Label2.Text = RechercheResource("T0903")

        If positionLeft <> 0 Then
            Me.Left = positionLeft : Me.Top = positionTop
        End If
        ' Button1 stays hidden until ListBox2 holds at least one item; each add or remove handler
        ' below shows or hides it from that count.
        Button1.Hide()
        Application.DoEvents()

    End Sub

    Private Sub Form7_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        positionLeft = Me.Left : positionTop = Me.Top
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button71.PerformClick() : Application.DoEvents()
        ' Validation needs at least one chosen item; otherwise it beeps and the form stays open.
        If ListBox2.Items.Count <= 0 Then Beep() : Exit Sub
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Button71.PerformClick() : Application.DoEvents()
        ' The value 1 marks a cancel for the caller; the encoding choice in Button70 sets 0
        ' instead.
        ControleBtnAnnuler = 1
        GroupBox1.Hide() : Me.Hide()
        ListBox1.Items.Clear() : ListBox2.Items.Clear()
        DataGridView1.Rows.Clear() : DataGridView1.Columns.Clear()
        Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ModifierPrefixSequence()
    End Sub

    Private Sub ListBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseDoubleClick
        ' With no selection ch is Nothing, which VB compares equal to an empty string, so nothing
        ' is added; the same item can be added more than once.
        Dim ch As String = ListBox1.SelectedItem
        If ch <> "" Then ListBox2.Items.Add(ch)
        If ListBox2.Items.Count <= 0 Then Button1.Hide() Else Button1.Show()
        Application.DoEvents()
    End Sub

    Private Sub ListBox2_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBox2.MouseDoubleClick
        ' SelectedIndex is -1 when nothing is selected, which skips the removal.
        Dim nbr As Integer = ListBox2.SelectedIndex
        If nbr > -1 Then ListBox2.Items.RemoveAt(nbr)
        If ListBox2.Items.Count <= 0 Then Button1.Hide() Else Button1.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same add logic as the double-click on ListBox1.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ch As String = ListBox1.SelectedItem
        If ch <> "" Then ListBox2.Items.Add(ch)
        If ListBox2.Items.Count <= 0 Then Button1.Hide() Else Button1.Show()
        Application.DoEvents()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' Same removal logic as the double-click on ListBox2.
        Dim nbr As Integer = ListBox2.SelectedIndex
        If nbr > -1 Then ListBox2.Items.RemoveAt(nbr)
        If ListBox2.Items.Count <= 0 Then Button1.Hide() Else Button1.Show()
        Application.DoEvents()
    End Sub

    Private Sub TextBox1_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        sender.SelectAll()
    End Sub

    Private Sub DataGridView1_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridView1.Scroll
        ' Forcing layout and a repaint on each scroll event makes the grid redraw as it moves.
        DataGridView1.PerformLayout()
        DataGridView1.Refresh()
    End Sub

    Private Sub Button54_Click(sender As Object, e As EventArgs) Handles Button54.Click

        ' Construction de l'encodage : intitulé et valeur sous forme de chaine concatenées
        ListBox10.Items.Clear()
        ' Each entry is the code page, a space and the display name; ListBox10_DrawItem and
        ' Button70 both split on that first space.
        Dim enc As String, encname As String, encval As String
        '     -- pour mettre les encodages les plus fréquents en haut de la liste --
        Dim listCompleteUtilisée As New List(Of String) : Dim listComplete As New List(Of String)
        ' Mise en place d'un encodage ignoré : en tête de liste
        enc = "00000 " & RechercheResource("T1124") : listCompleteUtilisée.Add(enc)
        ' Code pages 12000, 1252 and 65001 go into the block shown first; every other encoding
        ' follows in its own sorted block.
        For i As Integer = 0 To Encoding.GetEncodings.Length - 1
            encname = Encoding.GetEncodings(i).DisplayName.ToString
            encval = Encoding.GetEncodings(i).CodePage.ToString
            If encval = "12000" Or encval = "1252" Or encval = "65001" Then
                listCompleteUtilisée.Add(encval + " " + encname)
            Else
                listComplete.Add(encval + " " + encname)
            End If
        Next
        ' Sorting compares strings, not numbers: the first block becomes 00000, 12000, 1252,
        ' 65001, because in the third character '0' sorts before '5', and the 00000 entry stays at
        ' the top.
        listCompleteUtilisée.Sort() : listComplete.Sort()
        For Each l In listCompleteUtilisée
            If l = "" Then l = "X"
            ListBox10.Items.Add(l)
        Next
        For Each l In listComplete
            If l = "" Then l = "X"
            ListBox10.Items.Add(l)
        Next
        ' The list is rebuilt each time the panel opens; Button71 reverses this.
        GroupBox30.Show() : Button54.Hide()
        Application.DoEvents()
    End Sub

    Private Sub Button71_Click(sender As Object, e As EventArgs) Handles Button71.Click
        GroupBox30.Hide() : Button54.Show()
        Application.DoEvents()
    End Sub

    Private Sub ListBox10_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ListBox10.DrawItem
        e.DrawBackground()
        ' The text before the first space is the code page; the 00000 entry and the three frequent
        ' code pages are drawn in green, the rest in black.
        Dim txt As String = ListBox10.Items(e.Index)
        Dim nbr As Long = InStr(1, txt, " ")
        txt = Mid(txt, 1, nbr - 1)
        If txt = "00000" Or txt = "1252" Or txt = "12000" Or txt = "65001" Then
            e.Graphics.DrawString(ListBox10.Items(e.Index).ToString, e.Font, Brushes.ForestGreen, New Point(e.Bounds.X, e.Bounds.Y))
        Else
            e.Graphics.DrawString(ListBox10.Items(e.Index).ToString, e.Font, Brushes.Black, New Point(e.Bounds.X, e.Bounds.Y))
        End If
        ' A selected row is filled pale green and its text redrawn in dark green over the first
        ' drawing.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            e.Graphics.FillRectangle(Brushes.PaleGreen, e.Bounds)
            e.Graphics.DrawString(ListBox10.Items(e.Index).ToString, e.Font, Brushes.DarkOliveGreen, New Point(e.Bounds.X, e.Bounds.Y))
        End If
        e.DrawFocusRectangle()
    End Sub

    Private Sub Button70_Click(sender As Object, e As EventArgs) Handles Button70.Click
        EncodageDBF = ListBox10.SelectedItem
        If EncodageDBF = "" Then Beep() : Exit Sub
        ' For an entry beginning "65001 ", InStr finds the space at position 6, so Mid keeps the
        ' first 5 characters, "65001"; the top entry yields "00000".
        Dim nbr As Object = InStr(1, EncodageDBF, " ") : EncodageDBF = Mid(EncodageDBF, 1, nbr - 1)
        ChangeEncodageDBF = True
        ' The form is only hidden, not closed, so FormClosed does not record its position on this
        ' path.
        GroupBox1.Hide() : Me.Hide()
        ListBox1.Items.Clear() : ListBox2.Items.Clear()
        DataGridView1.Rows.Clear() : DataGridView1.Columns.Clear()
        Application.DoEvents()
        ControleBtnAnnuler = 0
    End Sub

    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click
        ' Clicking the source list closes the encoding panel.
        Button71.PerformClick() : Application.DoEvents()
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        Button71.PerformClick() : Application.DoEvents()
    End Sub

    Private Sub ListBox10_Click(sender As Object, e As EventArgs) Handles ListBox10.Click
        ' A click in the encoding list applies the choice at once through Button70.
        Button70.PerformClick() : Application.DoEvents()
    End Sub

End Class
