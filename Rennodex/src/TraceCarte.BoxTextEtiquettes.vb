' Computes the rectangle where a label's text goes beside an anchor point (XX, YY), with one
' routine per side: right, left, below and above. Each routine picks offsets by SizeNom, writes
' the four edges into the ByRef BoxText, and returns the box size through Hauteur and Largeur. For
' every handled size these come out as Height - 4 and Width - 2. A SizeNom other than 6, 8, 10 or
' 12 matches no Case, so the caller's BoxText, Hauteur and Largeur keep whatever values they
' already held.
Imports Rennodex.modMain
Imports System.Math

Partial Module TraceCarte


    ''' <summary>
    ''' Places the box starting at XX and extending right, centered vertically on YY and shifted
    ''' down slightly. Example for size 6 with XX=200, YY=100, HalfHeight=10, Height=20 and
    ''' Width=50: Top=95, Bottom=111, Hauteur=16, Left=200, Right=248, Largeur=48.
    ''' </summary>
    Private Sub BoxTextDroite(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6 '       >      plat
                '         -------------
                BoxText.Top = YY - HalfHeight + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                ' Hauteur and Largeur are read back from the edges just set, so they stay
                ' consistent with BoxText if an offset is changed.
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            ' Sizes 8, 10 and 12 give exactly the same box as size 6 on this side, because +4+1
            ' and -2-2 add up to the same +5 and -4.
            Case 8 '       >      non plat
                '              -------------
                BoxText.Top = YY - HalfHeight + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            Case 10 '      >      non plat relief
                '              -------------
                BoxText.Top = YY - HalfHeight + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            Case 12
                BoxText.Top = YY - HalfHeight + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
        End Select

    End Sub


    ''' <summary>
    ''' Mirror of BoxTextDroite: the box ends just left of XX. Width is subtracted to find the left
    ''' edge, and the right edge is then Width - 2 further on, so the box is Width - 2 wide for
    ''' every size.
    ''' </summary>
    Private Sub BoxTextGauche(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                '            ------------
                '         <        plat
                BoxText.Top = YY - HalfHeight + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                ' Size 6 sits one unit further right and one unit lower than the other sizes. With
                ' XX=200 and Width=50 it spans 151 to 199, while sizes 8 to 12 span 150 to 198.
                BoxText.Left = XX - Width + 1
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            ' Sizes 8, 10 and 12 share identical offsets on this side; only size 6 differs.
            Case 8
                '       -------------
                '              <     non plat
                BoxText.Top = YY - HalfHeight + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Width
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            Case 10
                '       -------------
                '              <      relief
                BoxText.Top = YY - HalfHeight + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Width
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            Case 12
                BoxText.Top = YY - HalfHeight + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Width
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

        End Select

    End Sub

    ''' <summary>
    ''' Places the box below the anchor and centers it horizontally by subtracting Halfwidth from
    ''' XX. HalfHeight plays no part here because the top edge is measured from YY itself.
    ''' </summary>
    Private Sub BoxTextDessous(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                ' Size 6 starts 5 below YY, and the other sizes start 4 below. Example with
                ' XX=200, Halfwidth=25 and Width=50: Left=175, Right=223.
                BoxText.Top = YY + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 8
                BoxText.Top = YY + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 10
                BoxText.Top = YY + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 12
                BoxText.Top = YY + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
        End Select

    End Sub

    ''' <summary>
    ''' Places the box above the anchor, centered on XX as in BoxTextDessous, with identical offsets
    ''' for all four sizes. Top = YY - Height + 6 and Bottom = Top + Height - 4, so the bottom edge
    ''' always lands at YY + 2 whatever Height is. For example, YY=100 and Height=20 give Top=86 and
    ''' Bottom=102.
    ''' </summary>
    Private Sub BoxTextDessus(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                BoxText.Top = YY - Height + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 8
                BoxText.Top = YY - Height + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 10
                BoxText.Top = YY - Height + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 12
                BoxText.Top = YY - Height + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top
                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
        End Select

    End Sub

End Module
