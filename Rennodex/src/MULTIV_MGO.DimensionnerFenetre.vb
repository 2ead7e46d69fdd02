Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms.Control
Imports System.Reflection
Imports System.Runtime.CompilerServices

Partial Module MULTIV_MGO

    Public Sub DimensionnerFenetrePetiteMGO()
        Dim yy As Integer

        ' Si la carte n'existe pas encore, la tracer pour l'écran
        If IsNothing(BitmapMGO) Then
            ' The map is drawn only when no bitmap exists yet. Every step below reads its size.
            TracerMGO(HauteurCarreMGO, "Ecran")
        End If

        ' Largeur de la zone carte = Largeur de la carte + fenêtre Carte (barre verticale)
        FormMGO.Panel1.AutoScroll = True
        FormMGO.PictureBox1.Width = BitmapMGO.Width
        FormMGO.PictureBox1.Height = BitmapMGO.Height
        FormMGO.PictureBox2.Width = BitmapMGO.Width
        ' This lets pending layout messages run, so the scroll bar visibility tested below matches
        ' the new picture sizes.
        Application.DoEvents()

        ' Ajuster la fenêtre
        ' Largeur de la fenêtre
        If BitmapMGO.Width > FormMGO.Width - FormMGO.Panel2.Width Then
            ' Largeur de la zone Carte = Largeur zone ecran - Largeur zone Contrôles
            FormMGO.Panel1.Width = FormMGO.Width - FormMGO.Panel2.Width
        Else

            ' largeur de la zone carte = largeur du bitmap + 37 (fenêtre verticale)
            FormMGO.Panel1.Width = FormMGO.PictureBox1.Width + 37
            ' S'il y avait une fenêtre verticale, cette largeur de la zone carte ne prend pas encore en compte son masquage
            ' Dans ce cas, faire largeur zone carte = largeur picturebox2
            If Not FormMGO.Panel1.VerticalScroll.Visible And Not FormMGO.Panel1.HorizontalScroll.Visible Then
                FormMGO.Panel1.Width = FormMGO.PictureBox2.Width
                ' et empêcher tout redimensionnement ultérieur
                FormMGO.FormBorderStyle = FormBorderStyle.FixedSingle
            End If

        End If
        ' Correction (si barre de défilement verticale)
        If FormMGO.Panel1.VerticalScroll.Visible And Not FormMGO.Panel1.Width = FormMGO.PictureBox1.Width Then
            ' alors panel1 (largeur zone verticale) (qui inclut pictureBox1 & fenêtre verticale) 
            ' est trop grande (il contient fenêtre verticale)
            FormMGO.Panel1.Width = FormMGO.Panel1.Width - 20 '( fenêtre verticale = 20 pixels)
        End If

        ' Hauteur de la fenêtre
        ' Si la hauteur du bitmap est plus grande que la hauteur de la zone Carte=
        ' Hauteur zone écran - hauteur zone informations - hauteur zone boutons - 48
        ' alors hauteur de la zone carte = hauteur zone formulaire - hauteur zone Informations - hauteur zone Boutons - marge  
        If BitmapMGO.Height > FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height - 48 Then
            ' The net result is the form height minus the information and button heights minus 82,
            ' and 20 less again when a horizontal bar shows.
            FormMGO.Panel1.Height = FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25  ' marge haut - zone carte +  marge fermeture(25) 
            ' en cas de fenêtre horizontale, retirer la largeur de cette fenêtre
            If FormMGO.Panel1.HorizontalScroll.Visible Then FormMGO.Panel1.Height = FormMGO.Panel1.Height - 20
        Else ' sinon, hauteur de la zone carte = hauteur du bitmap - marges 57 - marge fermeture(25) + 48
            ' The net result is the bitmap height minus 34 (minus 57 and 25, plus 48). Example:
            ' 500 gives 466.
            FormMGO.Panel1.Height = FormMGO.PictureBox1.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25  ' marge haut - zone carte + 25 marge fermeture
            FormMGO.Panel1.Height = FormMGO.Panel1.Height + 48
        End If

        ' Hauteur de la fenêtre = hauteur informations + hauteur zone boutons + hauteur zone carte + marge (100), au moins 660
        yy = FormMGO.GroupBox1.Height + FormMGO.Label6.Height + FormMGO.Panel1.Height + 100
        ' Example: 120 + 30 + 300 + 100 = 550, which is raised to the 660 minimum.
        If yy < 660 Then yy = 660
        FormMGO.Height = yy

        ' Dimensionnement enregistré
        If LargeurFenetreMGO > 0 Then
            ' A saved width above zero means a saved window geometry exists. It is applied last
            ' and overrides every size computed above, including the map panel's size. All six
            ' saved values are applied together.
            FormMGO.Width = LargeurFenetreMGO
            FormMGO.Height = HauteurFenetreMGO
            FormMGO.Top = TopFenetreMGO
            FormMGO.Left = LeftFenetreMGO
            FormMGO.Panel1.Width = LargeurPanel1
            FormMGO.Panel1.Height = HauteurPanel1
        End If

        Application.DoEvents()
    End Sub

    ' Dimensionnement de la fenêtre au max, carte centrée, Information au dessus, Zone d'outils à droite
    Public Sub DimensionnerFenetreGrandeMGO()
        ' Dimensionnement/positionnement initial de la fenetre

        ' Largeur de la zone carte = Largeur de la carte + fenêtre Carte (barre verticale)
        FormMGO.Panel1.AutoScroll = True
        ' This expects the bitmap to be drawn already. Unlike the small layout, it never draws it.
        FormMGO.PictureBox1.Width = BitmapMGO.Width
        FormMGO.PictureBox1.Height = BitmapMGO.Height
        FormMGO.PictureBox2.Width = BitmapMGO.Width
        ' This lets pending layout messages run, so the scroll bar visibility tested below matches
        ' the new picture sizes.
        Application.DoEvents()

        ' Ajuster la largeur de la fenêtre 
        ' Prendre en largeur la largeur de la carte + largeur de la zone tabcontrol + 100
        ' sans dépasser la largeur de l'écran
        Dim xx As Integer = FormMGO.Panel2.Width + BitmapMGO.Width + 100
        ' The width is capped at the screen width first and then raised to the saved width. This
        ' order lets a saved width wider than the screen win. Example: Panel2 300 + bitmap 1800 +
        ' 100 = 2200 on a 1920 screen gives 1920.
        If xx > My.Computer.Screen.Bounds.Width Then xx = My.Computer.Screen.Bounds.Width
        If xx < LargeurFenetreMGO Then xx = LargeurFenetreMGO
        FormMGO.Width = xx

        ' Hauteur de la fenêtre = 90 % de la hauteur de l'écran
        FormMGO.Height = My.Computer.Screen.Bounds.Height * 0.9

        ' Positionnement haut et horizontal de la fenêtre
        FormMGO.Top = 0
        ' "/" divides as Double and the result is rounded on assignment. It goes negative only
        ' when the form is wider than the screen, for example because of the saved width.
        Dim hz As Integer = (My.Computer.Screen.Bounds.Width - FormMGO.Width) / 2
        If hz < 0 Then hz = 0
        FormMGO.Left = hz
        ' et de la carte, à gauche
        FormMGO.PictureBox2.Left = 0

        ' Ajuster la fenêtre
        ' Largeur de la fenêtre
        If BitmapMGO.Width > FormMGO.Width - FormMGO.Panel2.Width Then
            ' Largeur de la zone Carte = Largeur zone ecran - Largeur zone Contrôles
            FormMGO.Panel1.Width = FormMGO.Width - FormMGO.Panel2.Width
        Else
            ' largeur de la zone carte = largeur du bitmap + 37 (fenêtre verticale)
            FormMGO.Panel1.Width = FormMGO.PictureBox1.Width + 37
            ' S'il y avait une fenêtre verticale, cette largeur de la zone carte ne prend pas encore en compte son masquage
            ' Dans ce cas, faire largeur zone carte = largeur picturebox1
            If Not FormMGO.Panel1.VerticalScroll.Visible And Not FormMGO.Panel1.HorizontalScroll.Visible Then
                FormMGO.Panel1.Width = FormMGO.PictureBox1.Width
                ' et empêcher tout redimensionnement ultérieur
                FormMGO.FormBorderStyle = FormBorderStyle.FixedSingle
            End If
        End If
        ' Correction (si barre de défilement verticale)
        If FormMGO.Panel1.VerticalScroll.Visible And Not FormMGO.Panel1.Width = FormMGO.PictureBox1.Width Then
            ' alors panel1 (largeur zone verticale) (qui inclut pictureBox1 & fenêtre verticale) 
            ' est trop grande (il contient fenêtre verticale)
            FormMGO.Panel1.Width = FormMGO.Panel1.Width - 20 '( fenêtre verticale = 20 pixels)
        End If

        ' Ajuster la largeur de la zone des contrôles horizontaux
        FormMGO.Panel4.Width = FormMGO.Panel1.Width

        ' Hauteur de la fenêtre
        ' Si la hauteur du bitmap est plus grande que la hauteur de la zone écran - hauteur zone informations - hauteur zone boutons
        If BitmapMGO.Height > FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height - 48 Then
            FormMGO.Panel1.Height = FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25  ' marge haut - zone carte
            ' en cas de fenêtre horizontale, retirer la largeur de cette fenêtre
            If FormMGO.Panel1.HorizontalScroll.Visible Then FormMGO.Panel1.Height = FormMGO.Panel1.Height - 20
        Else ' Si la hauteur du bitmap est plus petite
            ' The net result is the bitmap height minus 34. Example: 500 gives 466.
            FormMGO.Panel1.Height = FormMGO.PictureBox1.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25  ' marge haut - zone carte
            FormMGO.Panel1.Height = FormMGO.Panel1.Height + 48
        End If

        ' Largeur zone informations = Largeur fenetre formulaire - largeur zone outils - largeur zone Quitter
        FormMGO.GroupBox2.Width = FormMGO.Width - FormMGO.Panel2.Width - FormMGO.GroupBox1.Width

        ' Ajuster la zone des commandes horizontales (Quitter)
        FormMGO.Label6.Width = FormMGO.GroupBox1.Width + FormMGO.GroupBox2.Width

        Dim yy As Integer = FormMGO.GroupBox1.Height + FormMGO.Label6.Height + FormMGO.Panel1.Height + 100
        ' Here the minimum height is 640.
        If yy < 640 Then yy = 640
        FormMGO.Height = yy

        ' Ajuster la largeur de la fenêtre si barre de défilement verticale
        If FormMGO.Panel1.VerticalScroll.Visible And Not FormMGO.Panel1.Width = FormMGO.PictureBox1.Width Then
            ' Largeur de la fenêtre = largeur zone contrôle + largeur zone carte + largeur fenetre verticale
            FormMGO.Width = FormMGO.Panel2.Width + FormMGO.Panel1.Width + 18
            ' sans descendre sous la largeur enregistrée
            If FormMGO.Width < LargeurFenetreMGO Then FormMGO.Width = LargeurFenetreMGO
        End If

        Application.DoEvents()
    End Sub


End Module
