' Builds a sorted checked list of statistics entries and draws a coloured arrow on the map above
' each matched unit whose identifier belongs to a checked entry. Each label is built from the
' identifier and, optionally, the name, in an order set by RadioButton72. The identifier is later
' cut back out of the label using that same order and the " | " separator, so the two formats must
' change together. The arrow colour comes from ten generated swatch buttons in Panel54, and
' clicking a swatch redraws every checked entry.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Module LocaliserSurCarte

    Public Sub RemplirCheckedListBox()

        Dim I As Long
        Dim Texte As String
        Dim ListeActives As New List(Of String)

        Fform1.CheckedListBox2.Items.Clear()

        Texte = ""
        ' Starts at 1, so element 0 of TabloStat is never listed. With names off and RadioButton72
        ' unchecked, the label is " | ID", with a leading separator.
        For I = 1 To UBound(TabloStat)
            Texte = ""
            If Fform1.RadioButton72.Checked Then
                Texte = Texte & TabloStat(I).Iden
                If NomsDansStats Then Texte = Texte & " | " & TabloStat(I).Nom
            Else
                If NomsDansStats Then Texte = Texte & TabloStat(I).Nom
                Texte = Texte & " | " & TabloStat(I).Iden
            End If
            ListeActives.Add(Texte)
        Next
        ' The list is sorted by label text, so its order does not follow TabloStat.
        ListeActives.Sort()
        Fform1.CheckedListBox2.Items.AddRange(ListeActives.ToArray)

        Fform1.RadioButton69.Checked = True

    End Sub

    Public Sub RechercherDansCheckedListBox()

        Dim I As Long
        Dim Texte1 As String, Texte2 As String

        ' The match is a case-insensitive substring test. An empty search box matches every item,
        ' because InStr returns 1 for an empty search string.
        Texte1 = UCase(Fform1.TextBox10.Text)

        For I = 0 To Fform1.CheckedListBox2.Items.Count - 1
            Texte2 = UCase(Fform1.CheckedListBox2.Items(I).ToString)
            If InStr(1, Texte2, Texte1) > 0 Then
                ' Items are only ever checked here, never unchecked, and TopIndex ends on the last
                ' match.
                Fform1.CheckedListBox2.SetItemChecked(I, True)
                Fform1.CheckedListBox2.TopIndex = I
            End If
        Next

        ' Redraws every checked item, including items checked before this search.
        ListerCheckedItems()

    End Sub

    Public Sub DeselectionnerCheckedListbox()

        Dim I As Long
        For I = 0 To Fform1.CheckedListBox2.Items.Count - 1
            Fform1.CheckedListBox2.SetItemChecked(I, False)
        Next

        ' Only the checks are cleared; arrows already drawn stay on the map.
        Fform1.CheckedListBox2.TopIndex = 0

    End Sub

    Public Sub ListerCheckedItems()
        Dim I As Long
    
        For I = 0 To Fform1.CheckedListBox2.CheckedItems.Count - 1
            LocaliserSurCarteCheckedListbox(Fform1.CheckedListBox2.CheckedItems(I).ToString)
        Next

    End Sub


    Public Sub LocaliserSurCarteCheckedListbox(ByVal Texte As String)

        Dim Ident As String
        Dim I2 As Long
        Dim TailleRectangle As Long
        Dim PosStart As Long
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim Pen1 As New Pen(Color.Black)
        Dim PointsFleche(2) As Point

        ' The first checked swatch sets both brush and pen colour; if no swatch is checked, both
        ' stay black.
        For Each RadioB In Fform1.Panel54.Controls
            If RadioB.checked = True Then
                Brush1.Color = RadioB.backcolor
                Pen1.Color = RadioB.backcolor
                Exit For
            End If
        Next

        If Fform1.RadioButton72.Checked Then
            ' For "AB12 | Name", PosStart is 6 and Mid returns "AB12". For " | AB12", PosStart is
            ' 1 and Mid(Texte, 4) returns "AB12".
            PosStart = InStr(1, Texte, " | ")
            If PosStart > 0 Then
                Ident = Mid(Texte, 1, PosStart - 1)
            Else
                Ident = Texte
            End If
        Else
            PosStart = InStr(1, Texte, " | ")
            If PosStart > 0 Then
                Ident = Mid(Texte, PosStart + 3)
            Else
                Ident = Texte
            End If
        End If


        With FondAI(CalqueCarteCercle)
            For I2 = 1 To .NumUnitesCalqueAI
                With .DataCalque(I2)
                    ' Only matched units with exactly this identifier get an arrow, and each such
                    ' unit gets its own.
                    If .Stat.Matched = 1 Then
                        If Ident = .Iden Then

                            'Points de la flèche
                            If Fform1.RadioButton69.Checked Then
                                ' The small arrow's tip is 1 pixel above the unit's screen point,
                                ' with a 6-pixel-wide base 8 pixels higher. The large arrow is 10
                                ' wide and 13 high.
                                PointsFleche(0) = New Point(.CoordEcran(1).X, .CoordEcran(1).Y - 1)
                                PointsFleche(1) = New Point(.CoordEcran(1).X - 3, .CoordEcran(1).Y - 9)
                                PointsFleche(2) = New Point(.CoordEcran(1).X + 3, .CoordEcran(1).Y - 9)
                            Else
                                PointsFleche(0) = New Point(.CoordEcran(1).X, .CoordEcran(1).Y - 1)
                                PointsFleche(1) = New Point(.CoordEcran(1).X - 5, .CoordEcran(1).Y - 14)
                                PointsFleche(2) = New Point(.CoordEcran(1).X + 5, .CoordEcran(1).Y - 14)
                            End If
                            AffichageCarte.FillPolygon(Brush1, PointsFleche)
                            ' CheckBox36 outlines the arrow in black; otherwise the outline
                            ' matches the fill.
                            If Fform1.CheckBox36.Checked Then
                                AffichageCarte.DrawPolygon(Pens.Black, PointsFleche)
                            Else
                                AffichageCarte.DrawPolygon(Pen1, PointsFleche)
                            End If
                        End If
                    End If
                End With
            Next
        End With

        ' The bitmap is pushed to the picture box once for each entry drawn.
        TransfererGraphicsVersPictureBox(CarteBitmap)

        Brush1.Dispose()
        Pen1.Dispose()

    End Sub

    Public Sub DrapeauxAfficherCouleursFond()

        Dim I As Long

        Fform1.Panel54.Controls.Clear()

        ' Makes ten 20-pixel swatches spaced 22 pixels apart. Blue starts checked, so blue is the
        ' default colour.
        For I = 1 To 10
            Dim R = New RadioButton
            Fform1.Panel54.Controls.Add(R)
            R.Height = 25
            R.Width = 20
            R.Top = 0
            R.Left = (I - 1) * 22
            R.Checked = False
            R.FlatStyle = FlatStyle.Flat
            Select Case I
                Case 1 : R.BackColor = Color.White
                Case 2 : R.BackColor = Color.Yellow
                Case 3 : R.BackColor = Color.GreenYellow
                Case 4 : R.BackColor = Color.Green
                Case 5 : R.BackColor = Color.Aqua
                Case 6 : R.BackColor = Color.Blue : R.Checked = True
                Case 7 : R.BackColor = Color.Red
                Case 8 : R.BackColor = Color.LightSalmon
                Case 9 : R.BackColor = Color.Purple
                Case 10 : R.BackColor = Color.Black
            End Select
            AddHandler R.Click, AddressOf RadioBoutonDrapeauxCouleurFond_Click
        Next

    End Sub

    Public Sub RadioBoutonDrapeauxCouleurFond_Click()
        ' Repaints all checked entries in the newly chosen colour on top of the arrows already
        ' drawn.
        ListerCheckedItems()
    End Sub

End Module
