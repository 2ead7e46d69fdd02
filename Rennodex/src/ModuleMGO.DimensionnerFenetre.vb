' Sizes the MGO form around BitmapMGO: the picture boxes take the bitmap's size, and the window
' width is clamped between LargeurFenetreMGO and the screen width, centred at the top. Panel1 then
' gets either the bitmap's size or the space left beside Panel2, with scrollbar margins. Finally
' the window height is rebuilt from the stacked controls. Scrollbar visibility drives several
' choices, so DoEvents calls let pending layout run first.
Partial Module ModuleMGO

    Sub DimensionnerFenetreMGO_Grande()
        '===================================

        'Dimensionnement taille "grande" fenêtre légende raster , Classification, global
        'La partie bitmap est cadrée à sa largeur ; la partie à droite a une largeur calculée mini (ou plus si nécessaire)
        FormMGO.Panel1.AutoScroll = True

        'Adapte dimensions du PictureBox1 au bitmap
        FormMGO.PictureBox1.Width = BitmapMGO.Width
        FormMGO.PictureBox1.Height = BitmapMGO.Height
        FormMGO.PictureBox2.Width = BitmapMGO.Width
        Application.DoEvents()

        Dim L As Integer

        'Largeur
        L = FormMGO.Panel2.Width + BitmapMGO.Width + 100
        ' Example: Panel2 300 plus bitmap 2000 plus 100 gives 2400, cut to a 1920 screen.
        If L > My.Computer.Screen.Bounds.Width Then L = My.Computer.Screen.Bounds.Width
        If L < LargeurFenetreMGO Then L = LargeurFenetreMGO
        FormMGO.Width = L

        ' Hauteur
        FormMGO.Height = My.Computer.Screen.Bounds.Height * 0.9
        FormMGO.Top = 0
        ' Example: a 1920 screen and a 1600 form give Left 160; a negative result is clamped to 0.
        Dim H As Integer = (My.Computer.Screen.Bounds.Width - FormMGO.Width) / 2
        If H < 0 Then H = 0
        FormMGO.Left = H

        'Décalage à 0
        FormMGO.PictureBox2.Left = 0


        If BitmapMGO.Width > FormMGO.Width - FormMGO.Panel2.Width Then
            FormMGO.Panel1.Width = FormMGO.Width - FormMGO.Panel2.Width
        Else
            ' The extra 37 leaves room for a scrollbar beside a bitmap that fits.
            FormMGO.Panel1.Width = FormMGO.PictureBox1.Width + 37

            'Si pas de scrollbar présente ne met pas de marge après le bitmap
            If FormMGO.Panel1.VerticalScroll.Visible = False And FormMGO.Panel1.HorizontalScroll.Visible = False Then
                FormMGO.Panel1.Width = FormMGO.PictureBox1.Width
                FormMGO.FormBorderStyle = FormBorderStyle.FixedSingle
            End If
        End If
        ' Narrows Panel1 by 20 when a vertical scrollbar shows and Panel1 is not cut to the
        ' bitmap.
        If FormMGO.Panel1.VerticalScroll.Visible = True And FormMGO.Panel1.Width <> FormMGO.PictureBox1.Width Then FormMGO.Panel1.Width -= 20
        FormMGO.Panel4.Width = FormMGO.Panel1.Width

        'Hauteur
        If BitmapMGO.Height > FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height - 48 Then
            ' Here the height test uses the provisional 90% screen height set above.
            FormMGO.Panel1.Height = FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height
            FormMGO.Panel1.Height -= 57 + 25
            If FormMGO.Panel1.HorizontalScroll.Visible = True Then FormMGO.Panel1.Height -= 20
        Else
            ' A bitmap that fits yields a net height of bitmap height minus 34.
            FormMGO.Panel1.Height = FormMGO.PictureBox1.Height
            FormMGO.Panel1.Height -= 57 + 25
            FormMGO.Panel1.Height += 48
        End If

        FormMGO.GroupBox2.Width = FormMGO.Width - FormMGO.Panel2.Width - FormMGO.GroupBox1.Width
        FormMGO.Label6.Width = FormMGO.GroupBox1.Width + FormMGO.GroupBox2.Width

        Dim HH As Integer = FormMGO.GroupBox1.Height + FormMGO.Label6.Height + FormMGO.Panel1.Height + 100
        ' Example: GroupBox1 200, Label6 20 and Panel1 300 give 620, raised to 640.
        If HH < 640 Then HH = 640   'Minimum hauteur fenêtre
        FormMGO.Height = HH

        If FormMGO.Panel1.VerticalScroll.Visible = True And FormMGO.Panel1.Width <> FormMGO.PictureBox1.Width Then
            FormMGO.Width = FormMGO.Panel2.Width + FormMGO.Panel1.Width + 18
            If FormMGO.Width < LargeurFenetreMGO Then FormMGO.Width = LargeurFenetreMGO
        End If

        Application.DoEvents()

    End Sub

End Module
