' Computes a rectangle for a text box placed to the right of, to the left of, below or above an
' anchor point (XX, YY). The box size comes from the text extents the caller passes in. Each of
' the four routines is self-contained and shares no state. Each writes the box edges, its inner
' height (Hauteur) and its inner width (Largeur) back through ByRef parameters. In every placement
' and size case the results reduce to Hauteur = Height - 4 and Largeur = Width - 2, so only the
' anchoring offsets differ between routines.
Partial Module TRACER_CARTES_ECRAN
    ''' <summary>
    ''' Puts the box to the right of the anchor, with its left edge on XX and its middle near YY.
    ''' For example, XX=100, YY=50, HalfHeight=7, Height=14 and Width=40 give Top=48, Bottom=58,
    ''' Hauteur=10, Left=100, Right=138 and Largeur=38.
    ''' </summary>
    Private Sub BoxTextDroite(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)
        ' Only size codes 6, 8, 10 and 12 are handled. Any other value leaves BoxText, Hauteur and
        ' Largeur exactly as the caller passed them, so the caller must supply sensible defaults.
        Select Case SizeNom
            Case 6
                BoxText.Top = (YY - HalfHeight) + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 8
                ' This sum equals the size-6 case (+5), so the vertical result is the same for all
                ' four sizes here.
                BoxText.Top = (YY - HalfHeight) + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top

                ' The box starts exactly at XX. Because Right is Left + Width - 2, the box stops
                ' two pixels short of the full text width.
                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 10
                BoxText.Top = (YY - HalfHeight) + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 12
                BoxText.Top = (YY - HalfHeight) + 4 + 1
                BoxText.Bottom = BoxText.Top + Height - 2 - 2
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
        End Select
    End Sub
    ''' <summary>
    ''' Mirrors BoxTextDroite so that the box ends just left of XX. Only the size-6 case differs, by
    ''' one pixel on both axes.
    ''' </summary>
    Private Sub BoxTextGauche(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                ' Size 6 sits one pixel lower than sizes 8 to 12, which use +4.
                BoxText.Top = (YY - HalfHeight) + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                ' Right works out to XX - 1. For example, XX=100 and Width=40 give Left=61 and
                ' Right=99.
                BoxText.Left = (XX - Width) + 1
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left

            Case 8
                BoxText.Top = YY - HalfHeight + 4
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                ' For sizes 8 to 12, Right works out to XX - 2. For example, XX=100 and Width=40
                ' give Left=60 and Right=98, so Largeur is still 38.
                BoxText.Left = XX - Width
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 10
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
    ''' Hangs the box below the anchor, starting a few pixels under YY. HalfHeight is not used here;
    ''' the box is centred horizontally on XX instead.
    ''' </summary>
    Private Sub BoxTextDessous(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                ' Size 6 starts at YY + 5 and the other sizes at YY + 4. For example, YY=50 with
                ' Height=14 gives Top=55 and Bottom=65 for size 6.
                BoxText.Top = YY + 5
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                ' Left = XX - Halfwidth centres the box only if the caller passes Halfwidth as
                ' half of Width. With Width=40 and Halfwidth=20 at XX=100, the box spans 80 to
                ' 118.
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
    ''' Places the box above the anchor, with the same horizontal centring as BoxTextDessous. All
    ''' four size codes produce identical results.
    ''' </summary>
    Private Sub BoxTextDessus(ByVal SizeNom As Long, ByVal XX As Integer, ByVal YY As Integer, ByVal HalfHeight As Integer, ByVal Height As Integer, ByVal Halfwidth As Integer, ByVal Width As Integer, ByRef Hauteur As Integer, ByRef Largeur As Integer, ByRef BoxText As Rect)

        Select Case SizeNom
            Case 6
                ' With Top = YY - Height + 6, Bottom always equals YY + 2. For example, YY=50 and
                ' Height=14 give Top=42 and Bottom=52, so the box slightly overlaps the anchor
                ' row.
                BoxText.Top = (YY - Height) + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 8
                BoxText.Top = (YY - Height) + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 10
                BoxText.Top = (YY - Height) + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
            Case 12
                BoxText.Top = (YY - Height) + 6
                BoxText.Bottom = BoxText.Top + Height - 4
                Hauteur = BoxText.Bottom - BoxText.Top

                BoxText.Left = XX - Halfwidth
                BoxText.Right = BoxText.Left + Width - 2
                Largeur = BoxText.Right - BoxText.Left
        End Select
    End Sub
End Module
