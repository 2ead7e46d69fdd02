' Resolves a class count and writes the matching green colour scale into the shared
' CouleurLissage_R, CouleurLissage_G and CouleurLissage_B tables. Control runs in one pass.
' TypeCarteEnCours picks where the count comes from, either one of two form spinners or Nclas. The
' white entry at index 0 is then set, and a Select on the count copies one fixed palette into row
' L. Nothing is returned; the only output is the three arrays, indexed (count, class) in step. The
' map type and the chosen count source must be set before the call, and colours must be read back
' with that same count.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Math
Imports VB2PHP

Partial Module GAMMES_COULEURS

    ''' <summary>
    ''' Fills row L of CouleurLissage_R, CouleurLissage_G and CouleurLissage_B with one colour per
    ''' class, where L is the number of classes. Index 0 is white, index 1 is the lightest green and
    ''' index L is the darkest. The arrays are not local, so their values persist between calls.
    ''' Each call rewrites only row L and leaves the rows for other class counts as they were. The
    ''' palettes are hand-set tables, not computed, so editing one class count changes no other.
    ''' </summary>
    Public Sub CouleurLissagesVert()
        ' L serves twice, as the first index into all three arrays and as the palette selector, so
        ' within one call the row written and the palette chosen always agree. It is local and is
        ' worked out afresh on every call.
        Dim L As Integer
        ' Only the map type decides which source is read. The source's value is taken at call
        ' time, so changing a spinner after the call has no effect until the Sub runs again.
        Select Case TypeCarteEnCours
            ' Both map types share one branch and the same spinners, so a smoothed map and a Huff
            ' map built from the same form state get the same palette row.
            Case "Lissages", "Huff"
                ' The enabled state of GroupBox38 decides which of the two spinners supplies the
                ' class count for smoothed and Huff maps. NumericUpDown.Value is a Decimal. With
                ' Option Strict Off it is converted to Integer implicitly, and that conversion
                ' rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
                If (Fform1.GroupBox38.Enabled = True) Then
                    ' Control.Enabled also reads False when a parent container is disabled.
                    ' Disabling whatever encloses GroupBox38 therefore moves the count source to
                    ' NumericUpDown5, even if the group box itself is still set enabled.
                    L = Fform1.NumericUpDown22.Value
                Else
                    ' The count here is bounded only by this spinner's Minimum and Maximum. For
                    ' example, a value of 25 gives L = 25. That passes the white write if the
                    ' arrays reach that far, but matches no palette below.
                    L = Fform1.NumericUpDown5.Value
                End If
            ' Any map type other than the two strings above, including an empty one, falls through
            ' here, and the form is then not read at all.
            Case Else
                ' Every other map type takes the class count from Nclas.
                L = Nclas
        End Select

        ' Index 0 is written before the Select and for every L, even one with no palette. The
        ' first index is the class count itself, so row L must exist in the arrays. An L of zero
        ' writes only this white entry. A negative L, or one past the arrays' first bound, raises
        ' IndexOutOfRangeException here, before any palette colour is set.
        CouleurLissage_R(L, 0) = 255
        ' Because index 0 is rewritten for each L, row L's white entry is always current, even
        ' when the Select below leaves classes 1 to L untouched.
        CouleurLissage_G(L, 0) = 255
        CouleurLissage_B(L, 0) = 255

        ' Only class counts 1 to 20 have a palette. For any other L this Select does nothing, so
        ' classes 1 to L keep whatever the arrays held before the call. Only the white entry at
        ' index 0 is written for such an L.
        Select Case L
            ' From 20 down to 11 classes, each palette is the one above it with one colour removed
            ' and the rest moved up. For example, 19 classes drops (0,80,30), which is class 18 of
            ' 20, so class 18 of 19 becomes (0,70,30). Changing a colour here does not carry over
            ' to the smaller palettes; each copy must be edited.
            Case 20
                ' For 20 down to 10 classes, class 1 is (255,255,170), the palest colour used on
                ' this scale.
                CouleurLissage_R(20, 1) = 255 : CouleurLissage_G(20, 1) = 255 : CouleurLissage_B(20, 1) = 170
                ' (240,255,150) is also the first colour of the 9-class palette. Among the
                ' palettes of 10 classes or more, only 20 to 18 keep it.
                CouleurLissage_R(20, 2) = 240 : CouleurLissage_G(20, 2) = 255 : CouleurLissage_B(20, 2) = 150
                ' Blue falls to 120 here and rises back to 130 at class 4, so sorting these
                ' colours by blue alone would not give the class order either.
                CouleurLissage_R(20, 3) = 230 : CouleurLissage_G(20, 3) = 250 : CouleurLissage_B(20, 3) = 120
                ' (220,240,130) is kept only by the 20- and 19-class palettes. It reappears as
                ' class 2 of 9 classes and as class 1 of 5 classes.
                CouleurLissage_R(20, 4) = 220 : CouleurLissage_G(20, 4) = 240 : CouleurLissage_B(20, 4) = 130
                CouleurLissage_R(20, 5) = 210 : CouleurLissage_G(20, 5) = 240 : CouleurLissage_B(20, 5) = 110
                ' Classes 5 and 6 differ only by 10 in red, just as classes 18 and 19 differ only
                ' by 10 in green. These are the smallest steps on this scale.
                CouleurLissage_R(20, 6) = 200 : CouleurLissage_G(20, 6) = 240 : CouleurLissage_B(20, 6) = 110
                ' (180,220,110) is missing from the 12- and 11-class palettes but comes back as
                ' class 3 of 8 classes and class 1 of 2 classes.
                CouleurLissage_R(20, 7) = 180 : CouleurLissage_G(20, 7) = 220 : CouleurLissage_B(20, 7) = 110
                CouleurLissage_R(20, 8) = 170 : CouleurLissage_G(20, 8) = 210 : CouleurLissage_B(20, 8) = 100
                ' Lightness here follows red more than green. Green rises from 210 to 220 while
                ' red falls from 170 to 130, so the colours are not ordered on every channel at
                ' once.
                CouleurLissage_R(20, 9) = 130 : CouleurLissage_G(20, 9) = 220 : CouleurLissage_B(20, 9) = 100
                ' From class 9 to class 20, no channel ever rises from one class to the next. The
                ' dark part of the scale is therefore ordered on all three channels at once,
                ' unlike classes 1 to 9.
                CouleurLissage_R(20, 10) = 130 : CouleurLissage_G(20, 10) = 200 : CouleurLissage_B(20, 10) = 100
                CouleurLissage_R(20, 11) = 110 : CouleurLissage_G(20, 11) = 200 : CouleurLissage_B(20, 11) = 100
                CouleurLissage_R(20, 12) = 100 : CouleurLissage_G(20, 12) = 190 : CouleurLissage_B(20, 12) = 100
                CouleurLissage_R(20, 13) = 70 : CouleurLissage_G(20, 13) = 170 : CouleurLissage_B(20, 13) = 70
                ' (30,150,50) is absent from every palette of 15 down to 10 classes. It returns as
                ' class 7 of 9, class 4 of 5, and the last colour of 3 and of 2 classes.
                CouleurLissage_R(20, 14) = 30 : CouleurLissage_G(20, 14) = 150 : CouleurLissage_B(20, 14) = 50
                CouleurLissage_R(20, 15) = 30 : CouleurLissage_G(20, 15) = 130 : CouleurLissage_B(20, 15) = 30
                CouleurLissage_R(20, 16) = 20 : CouleurLissage_G(20, 16) = 110 : CouleurLissage_B(20, 16) = 30
                ' (10,90,30) is in every palette from 20 down to 5 classes except 9, and it is the
                ' last colour for 8 to 5 classes.
                CouleurLissage_R(20, 17) = 10 : CouleurLissage_G(20, 17) = 90 : CouleurLissage_B(20, 17) = 30
                ' (0,80,30) appears only here and as the last colour of the 9-class palette.
                CouleurLissage_R(20, 18) = 0 : CouleurLissage_G(20, 18) = 80 : CouleurLissage_B(20, 18) = 30
                CouleurLissage_R(20, 19) = 0 : CouleurLissage_G(20, 19) = 70 : CouleurLissage_B(20, 19) = 30
                ' Palettes of 15 classes or more end at (0,40,10). Palettes of 14 down to 10
                ' classes end at (0,70,30), 9 classes ends at (0,80,30), and 8 or fewer end
                ' lighter still.
                CouleurLissage_R(20, 20) = 0 : CouleurLissage_G(20, 20) = 40 : CouleurLissage_B(20, 20) = 10
            ' Classes 1 to 17 are written exactly as for 20 classes. Only the last two positions
            ' differ, and they take the 20-class palette's classes 19 and 20.
            Case 19
                CouleurLissage_R(19, 1) = 255 : CouleurLissage_G(19, 1) = 255 : CouleurLissage_B(19, 1) = 170
                CouleurLissage_R(19, 2) = 240 : CouleurLissage_G(19, 2) = 255 : CouleurLissage_B(19, 2) = 150
                CouleurLissage_R(19, 3) = 230 : CouleurLissage_G(19, 3) = 250 : CouleurLissage_B(19, 3) = 120
                CouleurLissage_R(19, 4) = 220 : CouleurLissage_G(19, 4) = 240 : CouleurLissage_B(19, 4) = 130
                CouleurLissage_R(19, 5) = 210 : CouleurLissage_G(19, 5) = 240 : CouleurLissage_B(19, 5) = 110
                CouleurLissage_R(19, 6) = 200 : CouleurLissage_G(19, 6) = 240 : CouleurLissage_B(19, 6) = 110
                CouleurLissage_R(19, 7) = 180 : CouleurLissage_G(19, 7) = 220 : CouleurLissage_B(19, 7) = 110
                CouleurLissage_R(19, 8) = 170 : CouleurLissage_G(19, 8) = 210 : CouleurLissage_B(19, 8) = 100
                CouleurLissage_R(19, 9) = 130 : CouleurLissage_G(19, 9) = 220 : CouleurLissage_B(19, 9) = 100
                CouleurLissage_R(19, 10) = 130 : CouleurLissage_G(19, 10) = 200 : CouleurLissage_B(19, 10) = 100
                CouleurLissage_R(19, 11) = 110 : CouleurLissage_G(19, 11) = 200 : CouleurLissage_B(19, 11) = 100
                CouleurLissage_R(19, 12) = 100 : CouleurLissage_G(19, 12) = 190 : CouleurLissage_B(19, 12) = 100
                CouleurLissage_R(19, 13) = 70 : CouleurLissage_G(19, 13) = 170 : CouleurLissage_B(19, 13) = 70
                CouleurLissage_R(19, 14) = 30 : CouleurLissage_G(19, 14) = 150 : CouleurLissage_B(19, 14) = 50
                CouleurLissage_R(19, 15) = 30 : CouleurLissage_G(19, 15) = 130 : CouleurLissage_B(19, 15) = 30
                CouleurLissage_R(19, 16) = 20 : CouleurLissage_G(19, 16) = 110 : CouleurLissage_B(19, 16) = 30
                CouleurLissage_R(19, 17) = 10 : CouleurLissage_G(19, 17) = 90 : CouleurLissage_B(19, 17) = 30
                CouleurLissage_R(19, 18) = 0 : CouleurLissage_G(19, 18) = 70 : CouleurLissage_B(19, 18) = 30
                CouleurLissage_R(19, 19) = 0 : CouleurLissage_G(19, 19) = 40 : CouleurLissage_B(19, 19) = 10
            ' 18 classes drops (220,240,130), which is class 4 of 19, so class 4 of 18 becomes
            ' (210,240,110).
            Case 18
                ' Classes 1 to 3 match the 19-class palette, and each class i from 4 to 18 takes
                ' class i+1 of 19. For example, class 18 here is class 19 of 19, (0,40,10).
                CouleurLissage_R(18, 1) = 255 : CouleurLissage_G(18, 1) = 255 : CouleurLissage_B(18, 1) = 170
                CouleurLissage_R(18, 2) = 240 : CouleurLissage_G(18, 2) = 255 : CouleurLissage_B(18, 2) = 150
                CouleurLissage_R(18, 3) = 230 : CouleurLissage_G(18, 3) = 250 : CouleurLissage_B(18, 3) = 120
                CouleurLissage_R(18, 4) = 210 : CouleurLissage_G(18, 4) = 240 : CouleurLissage_B(18, 4) = 110
                CouleurLissage_R(18, 5) = 200 : CouleurLissage_G(18, 5) = 240 : CouleurLissage_B(18, 5) = 110
                CouleurLissage_R(18, 6) = 180 : CouleurLissage_G(18, 6) = 220 : CouleurLissage_B(18, 6) = 110
                CouleurLissage_R(18, 7) = 170 : CouleurLissage_G(18, 7) = 210 : CouleurLissage_B(18, 7) = 100
                CouleurLissage_R(18, 8) = 130 : CouleurLissage_G(18, 8) = 220 : CouleurLissage_B(18, 8) = 100
                CouleurLissage_R(18, 9) = 130 : CouleurLissage_G(18, 9) = 200 : CouleurLissage_B(18, 9) = 100
                CouleurLissage_R(18, 10) = 110 : CouleurLissage_G(18, 10) = 200 : CouleurLissage_B(18, 10) = 100
                CouleurLissage_R(18, 11) = 100 : CouleurLissage_G(18, 11) = 190 : CouleurLissage_B(18, 11) = 100
                CouleurLissage_R(18, 12) = 70 : CouleurLissage_G(18, 12) = 170 : CouleurLissage_B(18, 12) = 70
                CouleurLissage_R(18, 13) = 30 : CouleurLissage_G(18, 13) = 150 : CouleurLissage_B(18, 13) = 50
                CouleurLissage_R(18, 14) = 30 : CouleurLissage_G(18, 14) = 130 : CouleurLissage_B(18, 14) = 30
                CouleurLissage_R(18, 15) = 20 : CouleurLissage_G(18, 15) = 110 : CouleurLissage_B(18, 15) = 30
                CouleurLissage_R(18, 16) = 10 : CouleurLissage_G(18, 16) = 90 : CouleurLissage_B(18, 16) = 30
                CouleurLissage_R(18, 17) = 0 : CouleurLissage_G(18, 17) = 70 : CouleurLissage_B(18, 17) = 30
                CouleurLissage_R(18, 18) = 0 : CouleurLissage_G(18, 18) = 40 : CouleurLissage_B(18, 18) = 10
            ' 17 classes drops (240,255,150), which is class 2 of 18, so the scale jumps from
            ' (255,255,170) straight to (230,250,120).
            Case 17
                ' Class 1 matches 18 classes, and each class i from 2 to 17 takes class i+1 of 18,
                ' so every colour below the first moves up one position.
                CouleurLissage_R(17, 1) = 255 : CouleurLissage_G(17, 1) = 255 : CouleurLissage_B(17, 1) = 170
                CouleurLissage_R(17, 2) = 230 : CouleurLissage_G(17, 2) = 250 : CouleurLissage_B(17, 2) = 120
                CouleurLissage_R(17, 3) = 210 : CouleurLissage_G(17, 3) = 240 : CouleurLissage_B(17, 3) = 110
                CouleurLissage_R(17, 4) = 200 : CouleurLissage_G(17, 4) = 240 : CouleurLissage_B(17, 4) = 110
                CouleurLissage_R(17, 5) = 180 : CouleurLissage_G(17, 5) = 220 : CouleurLissage_B(17, 5) = 110
                CouleurLissage_R(17, 6) = 170 : CouleurLissage_G(17, 6) = 210 : CouleurLissage_B(17, 6) = 100
                CouleurLissage_R(17, 7) = 130 : CouleurLissage_G(17, 7) = 220 : CouleurLissage_B(17, 7) = 100
                CouleurLissage_R(17, 8) = 130 : CouleurLissage_G(17, 8) = 200 : CouleurLissage_B(17, 8) = 100
                CouleurLissage_R(17, 9) = 110 : CouleurLissage_G(17, 9) = 200 : CouleurLissage_B(17, 9) = 100
                CouleurLissage_R(17, 10) = 100 : CouleurLissage_G(17, 10) = 190 : CouleurLissage_B(17, 10) = 100
                CouleurLissage_R(17, 11) = 70 : CouleurLissage_G(17, 11) = 170 : CouleurLissage_B(17, 11) = 70
                CouleurLissage_R(17, 12) = 30 : CouleurLissage_G(17, 12) = 150 : CouleurLissage_B(17, 12) = 50
                CouleurLissage_R(17, 13) = 30 : CouleurLissage_G(17, 13) = 130 : CouleurLissage_B(17, 13) = 30
                CouleurLissage_R(17, 14) = 20 : CouleurLissage_G(17, 14) = 110 : CouleurLissage_B(17, 14) = 30
                CouleurLissage_R(17, 15) = 10 : CouleurLissage_G(17, 15) = 90 : CouleurLissage_B(17, 15) = 30
                CouleurLissage_R(17, 16) = 0 : CouleurLissage_G(17, 16) = 70 : CouleurLissage_B(17, 16) = 30
                CouleurLissage_R(17, 17) = 0 : CouleurLissage_G(17, 17) = 40 : CouleurLissage_B(17, 17) = 10
            ' 16 classes drops (20,110,30), which is class 14 of 17.
            Case 16
                ' Classes 1 to 13 match the 17-class palette, and classes 14 to 16 take its
                ' classes 15 to 17.
                CouleurLissage_R(16, 1) = 255 : CouleurLissage_G(16, 1) = 255 : CouleurLissage_B(16, 1) = 170
                CouleurLissage_R(16, 2) = 230 : CouleurLissage_G(16, 2) = 250 : CouleurLissage_B(16, 2) = 120
                CouleurLissage_R(16, 3) = 210 : CouleurLissage_G(16, 3) = 240 : CouleurLissage_B(16, 3) = 110
                CouleurLissage_R(16, 4) = 200 : CouleurLissage_G(16, 4) = 240 : CouleurLissage_B(16, 4) = 110
                CouleurLissage_R(16, 5) = 180 : CouleurLissage_G(16, 5) = 220 : CouleurLissage_B(16, 5) = 110
                CouleurLissage_R(16, 6) = 170 : CouleurLissage_G(16, 6) = 210 : CouleurLissage_B(16, 6) = 100
                CouleurLissage_R(16, 7) = 130 : CouleurLissage_G(16, 7) = 220 : CouleurLissage_B(16, 7) = 100
                CouleurLissage_R(16, 8) = 130 : CouleurLissage_G(16, 8) = 200 : CouleurLissage_B(16, 8) = 100
                CouleurLissage_R(16, 9) = 110 : CouleurLissage_G(16, 9) = 200 : CouleurLissage_B(16, 9) = 100
                CouleurLissage_R(16, 10) = 100 : CouleurLissage_G(16, 10) = 190 : CouleurLissage_B(16, 10) = 100
                CouleurLissage_R(16, 11) = 70 : CouleurLissage_G(16, 11) = 170 : CouleurLissage_B(16, 11) = 70
                CouleurLissage_R(16, 12) = 30 : CouleurLissage_G(16, 12) = 150 : CouleurLissage_B(16, 12) = 50
                CouleurLissage_R(16, 13) = 30 : CouleurLissage_G(16, 13) = 130 : CouleurLissage_B(16, 13) = 30
                CouleurLissage_R(16, 14) = 10 : CouleurLissage_G(16, 14) = 90 : CouleurLissage_B(16, 14) = 30
                CouleurLissage_R(16, 15) = 0 : CouleurLissage_G(16, 15) = 70 : CouleurLissage_B(16, 15) = 30
                CouleurLissage_R(16, 16) = 0 : CouleurLissage_G(16, 16) = 40 : CouleurLissage_B(16, 16) = 10
            ' 15 classes drops (30,150,50), which is class 12 of 16.
            Case 15
                ' Classes 1 to 11 match 16 classes, and classes 12 to 15 take its classes 13 to
                ' 16, so (30,130,30) moves from class 13 to class 12.
                CouleurLissage_R(15, 1) = 255 : CouleurLissage_G(15, 1) = 255 : CouleurLissage_B(15, 1) = 170
                CouleurLissage_R(15, 2) = 230 : CouleurLissage_G(15, 2) = 250 : CouleurLissage_B(15, 2) = 120
                CouleurLissage_R(15, 3) = 210 : CouleurLissage_G(15, 3) = 240 : CouleurLissage_B(15, 3) = 110
                CouleurLissage_R(15, 4) = 200 : CouleurLissage_G(15, 4) = 240 : CouleurLissage_B(15, 4) = 110
                CouleurLissage_R(15, 5) = 180 : CouleurLissage_G(15, 5) = 220 : CouleurLissage_B(15, 5) = 110
                CouleurLissage_R(15, 6) = 170 : CouleurLissage_G(15, 6) = 210 : CouleurLissage_B(15, 6) = 100
                CouleurLissage_R(15, 7) = 130 : CouleurLissage_G(15, 7) = 220 : CouleurLissage_B(15, 7) = 100
                CouleurLissage_R(15, 8) = 130 : CouleurLissage_G(15, 8) = 200 : CouleurLissage_B(15, 8) = 100
                CouleurLissage_R(15, 9) = 110 : CouleurLissage_G(15, 9) = 200 : CouleurLissage_B(15, 9) = 100
                CouleurLissage_R(15, 10) = 100 : CouleurLissage_G(15, 10) = 190 : CouleurLissage_B(15, 10) = 100
                CouleurLissage_R(15, 11) = 70 : CouleurLissage_G(15, 11) = 170 : CouleurLissage_B(15, 11) = 70
                CouleurLissage_R(15, 12) = 30 : CouleurLissage_G(15, 12) = 130 : CouleurLissage_B(15, 12) = 30
                CouleurLissage_R(15, 13) = 10 : CouleurLissage_G(15, 13) = 90 : CouleurLissage_B(15, 13) = 30
                CouleurLissage_R(15, 14) = 0 : CouleurLissage_G(15, 14) = 70 : CouleurLissage_B(15, 14) = 30
                CouleurLissage_R(15, 15) = 0 : CouleurLissage_G(15, 15) = 40 : CouleurLissage_B(15, 15) = 10
            ' 14 classes is the 15-class palette without its last colour, so the darkest class is
            ' (0,70,30) instead of (0,40,10).
            Case 14
                CouleurLissage_R(14, 1) = 255 : CouleurLissage_G(14, 1) = 255 : CouleurLissage_B(14, 1) = 170
                CouleurLissage_R(14, 2) = 230 : CouleurLissage_G(14, 2) = 250 : CouleurLissage_B(14, 2) = 120
                CouleurLissage_R(14, 3) = 210 : CouleurLissage_G(14, 3) = 240 : CouleurLissage_B(14, 3) = 110
                CouleurLissage_R(14, 4) = 200 : CouleurLissage_G(14, 4) = 240 : CouleurLissage_B(14, 4) = 110
                CouleurLissage_R(14, 5) = 180 : CouleurLissage_G(14, 5) = 220 : CouleurLissage_B(14, 5) = 110
                CouleurLissage_R(14, 6) = 170 : CouleurLissage_G(14, 6) = 210 : CouleurLissage_B(14, 6) = 100
                CouleurLissage_R(14, 7) = 130 : CouleurLissage_G(14, 7) = 220 : CouleurLissage_B(14, 7) = 100
                CouleurLissage_R(14, 8) = 130 : CouleurLissage_G(14, 8) = 200 : CouleurLissage_B(14, 8) = 100
                CouleurLissage_R(14, 9) = 110 : CouleurLissage_G(14, 9) = 200 : CouleurLissage_B(14, 9) = 100
                CouleurLissage_R(14, 10) = 100 : CouleurLissage_G(14, 10) = 190 : CouleurLissage_B(14, 10) = 100
                CouleurLissage_R(14, 11) = 70 : CouleurLissage_G(14, 11) = 170 : CouleurLissage_B(14, 11) = 70
                CouleurLissage_R(14, 12) = 30 : CouleurLissage_G(14, 12) = 130 : CouleurLissage_B(14, 12) = 30
                CouleurLissage_R(14, 13) = 10 : CouleurLissage_G(14, 13) = 90 : CouleurLissage_B(14, 13) = 30
                CouleurLissage_R(14, 14) = 0 : CouleurLissage_G(14, 14) = 70 : CouleurLissage_B(14, 14) = 30

            ' 13 classes drops (100,190,100), which is class 10 of 14.
            Case 13
                ' Classes 1 to 9 match 14 classes, and classes 10 to 13 take its classes 11 to 14,
                ' ending at (0,70,30).
                CouleurLissage_R(13, 1) = 255 : CouleurLissage_G(13, 1) = 255 : CouleurLissage_B(13, 1) = 170
                CouleurLissage_R(13, 2) = 230 : CouleurLissage_G(13, 2) = 250 : CouleurLissage_B(13, 2) = 120
                CouleurLissage_R(13, 3) = 210 : CouleurLissage_G(13, 3) = 240 : CouleurLissage_B(13, 3) = 110
                CouleurLissage_R(13, 4) = 200 : CouleurLissage_G(13, 4) = 240 : CouleurLissage_B(13, 4) = 110
                CouleurLissage_R(13, 5) = 180 : CouleurLissage_G(13, 5) = 220 : CouleurLissage_B(13, 5) = 110
                CouleurLissage_R(13, 6) = 170 : CouleurLissage_G(13, 6) = 210 : CouleurLissage_B(13, 6) = 100
                CouleurLissage_R(13, 7) = 130 : CouleurLissage_G(13, 7) = 220 : CouleurLissage_B(13, 7) = 100
                CouleurLissage_R(13, 8) = 130 : CouleurLissage_G(13, 8) = 200 : CouleurLissage_B(13, 8) = 100
                CouleurLissage_R(13, 9) = 110 : CouleurLissage_G(13, 9) = 200 : CouleurLissage_B(13, 9) = 100
                CouleurLissage_R(13, 10) = 70 : CouleurLissage_G(13, 10) = 170 : CouleurLissage_B(13, 10) = 70
                CouleurLissage_R(13, 11) = 30 : CouleurLissage_G(13, 11) = 130 : CouleurLissage_B(13, 11) = 30
                CouleurLissage_R(13, 12) = 10 : CouleurLissage_G(13, 12) = 90 : CouleurLissage_B(13, 12) = 30
                CouleurLissage_R(13, 13) = 0 : CouleurLissage_G(13, 13) = 70 : CouleurLissage_B(13, 13) = 30
            ' 12 classes drops (180,220,110), which is class 5 of 13.
            Case 12
                ' Classes 1 to 4 match 13 classes, and classes 5 to 12 take its classes 6 to 13.
                CouleurLissage_R(12, 1) = 255 : CouleurLissage_G(12, 1) = 255 : CouleurLissage_B(12, 1) = 170
                CouleurLissage_R(12, 2) = 230 : CouleurLissage_G(12, 2) = 250 : CouleurLissage_B(12, 2) = 120
                CouleurLissage_R(12, 3) = 210 : CouleurLissage_G(12, 3) = 240 : CouleurLissage_B(12, 3) = 110
                CouleurLissage_R(12, 4) = 200 : CouleurLissage_G(12, 4) = 240 : CouleurLissage_B(12, 4) = 110
                CouleurLissage_R(12, 5) = 170 : CouleurLissage_G(12, 5) = 210 : CouleurLissage_B(12, 5) = 100
                CouleurLissage_R(12, 6) = 130 : CouleurLissage_G(12, 6) = 220 : CouleurLissage_B(12, 6) = 100
                CouleurLissage_R(12, 7) = 130 : CouleurLissage_G(12, 7) = 200 : CouleurLissage_B(12, 7) = 100
                CouleurLissage_R(12, 8) = 110 : CouleurLissage_G(12, 8) = 200 : CouleurLissage_B(12, 8) = 100
                CouleurLissage_R(12, 9) = 70 : CouleurLissage_G(12, 9) = 170 : CouleurLissage_B(12, 9) = 70
                CouleurLissage_R(12, 10) = 30 : CouleurLissage_G(12, 10) = 130 : CouleurLissage_B(12, 10) = 30
                CouleurLissage_R(12, 11) = 10 : CouleurLissage_G(12, 11) = 90 : CouleurLissage_B(12, 11) = 30
                CouleurLissage_R(12, 12) = 0 : CouleurLissage_G(12, 12) = 70 : CouleurLissage_B(12, 12) = 30
            ' 11 classes drops (130,200,100), which is class 7 of 12.
            Case 11
                ' Classes 1 to 6 match 12 classes, and classes 7 to 11 take its classes 8 to 12.
                ' This is the smallest palette built only by removing one colour from the next
                ' larger one.
                CouleurLissage_R(11, 1) = 255 : CouleurLissage_G(11, 1) = 255 : CouleurLissage_B(11, 1) = 170
                CouleurLissage_R(11, 2) = 230 : CouleurLissage_G(11, 2) = 250 : CouleurLissage_B(11, 2) = 120
                CouleurLissage_R(11, 3) = 210 : CouleurLissage_G(11, 3) = 240 : CouleurLissage_B(11, 3) = 110
                CouleurLissage_R(11, 4) = 200 : CouleurLissage_G(11, 4) = 240 : CouleurLissage_B(11, 4) = 110
                CouleurLissage_R(11, 5) = 170 : CouleurLissage_G(11, 5) = 210 : CouleurLissage_B(11, 5) = 100
                CouleurLissage_R(11, 6) = 130 : CouleurLissage_G(11, 6) = 220 : CouleurLissage_B(11, 6) = 100
                CouleurLissage_R(11, 7) = 110 : CouleurLissage_G(11, 7) = 200 : CouleurLissage_B(11, 7) = 100
                CouleurLissage_R(11, 8) = 70 : CouleurLissage_G(11, 8) = 170 : CouleurLissage_B(11, 8) = 70
                CouleurLissage_R(11, 9) = 30 : CouleurLissage_G(11, 9) = 130 : CouleurLissage_B(11, 9) = 30
                CouleurLissage_R(11, 10) = 10 : CouleurLissage_G(11, 10) = 90 : CouleurLissage_B(11, 10) = 30
                CouleurLissage_R(11, 11) = 0 : CouleurLissage_G(11, 11) = 70 : CouleurLissage_B(11, 11) = 30
            ' From 10 classes down, a palette is no longer the next larger one minus a colour.
            ' Class 4 of 10 is (180,220,110), a colour the 11-class palette leaves out. Each small
            ' palette has to be checked on its own.
            Case 10
                ' Checked against 11 classes, classes 1 to 3 are the same. Classes 4 and 5 of 11,
                ' (200,240,110) and (170,210,100), are both left out, class 4 here is
                ' (180,220,110), and classes 5 to 10 are classes 6 to 11 of 11. The count drops by
                ' one while two colours go and one comes in.
                CouleurLissage_R(10, 1) = 255 : CouleurLissage_G(10, 1) = 255 : CouleurLissage_B(10, 1) = 170
                CouleurLissage_R(10, 2) = 230 : CouleurLissage_G(10, 2) = 250 : CouleurLissage_B(10, 2) = 120
                CouleurLissage_R(10, 3) = 210 : CouleurLissage_G(10, 3) = 240 : CouleurLissage_B(10, 3) = 110
                CouleurLissage_R(10, 4) = 180 : CouleurLissage_G(10, 4) = 220 : CouleurLissage_B(10, 4) = 110
                CouleurLissage_R(10, 5) = 130 : CouleurLissage_G(10, 5) = 220 : CouleurLissage_B(10, 5) = 100
                CouleurLissage_R(10, 6) = 110 : CouleurLissage_G(10, 6) = 200 : CouleurLissage_B(10, 6) = 100
                CouleurLissage_R(10, 7) = 70 : CouleurLissage_G(10, 7) = 170 : CouleurLissage_B(10, 7) = 70
                CouleurLissage_R(10, 8) = 30 : CouleurLissage_G(10, 8) = 130 : CouleurLissage_B(10, 8) = 30
                CouleurLissage_R(10, 9) = 10 : CouleurLissage_G(10, 9) = 90 : CouleurLissage_B(10, 9) = 30
                CouleurLissage_R(10, 10) = 0 : CouleurLissage_G(10, 10) = 70 : CouleurLissage_B(10, 10) = 30
            ' From 9 classes down, class 1 is no longer the palest colour. 9 classes starts at
            ' (240,255,150) and 8 to 6 classes start at (230,250,120), so a small palette begins
            ' partway along the scale.
            Case 9
                ' The pale end reuses (240,255,150) and (220,240,130), which only the largest
                ' palettes keep. The dark end uses (30,150,50), (20,110,30) and (0,80,30), none of
                ' which the 10-class palette has.
                CouleurLissage_R(9, 1) = 240 : CouleurLissage_G(9, 1) = 255 : CouleurLissage_B(9, 1) = 150
                CouleurLissage_R(9, 2) = 220 : CouleurLissage_G(9, 2) = 240 : CouleurLissage_B(9, 2) = 130
                CouleurLissage_R(9, 3) = 200 : CouleurLissage_G(9, 3) = 240 : CouleurLissage_B(9, 3) = 110
                CouleurLissage_R(9, 4) = 170 : CouleurLissage_G(9, 4) = 210 : CouleurLissage_B(9, 4) = 100
                CouleurLissage_R(9, 5) = 130 : CouleurLissage_G(9, 5) = 200 : CouleurLissage_B(9, 5) = 100
                CouleurLissage_R(9, 6) = 100 : CouleurLissage_G(9, 6) = 190 : CouleurLissage_B(9, 6) = 100
                CouleurLissage_R(9, 7) = 30 : CouleurLissage_G(9, 7) = 150 : CouleurLissage_B(9, 7) = 50
                CouleurLissage_R(9, 8) = 20 : CouleurLissage_G(9, 8) = 110 : CouleurLissage_B(9, 8) = 30
                CouleurLissage_R(9, 9) = 0 : CouleurLissage_G(9, 9) = 80 : CouleurLissage_B(9, 9) = 30
            Case 8
                ' These eight colours are exactly classes 2 to 9 of the 10-class palette. So 8
                ' classes is 10 classes with its first colour (255,255,170) and its last colour
                ' (0,70,30) cut off.
                CouleurLissage_R(8, 1) = 230 : CouleurLissage_G(8, 1) = 250 : CouleurLissage_B(8, 1) = 120
                CouleurLissage_R(8, 2) = 210 : CouleurLissage_G(8, 2) = 240 : CouleurLissage_B(8, 2) = 110
                CouleurLissage_R(8, 3) = 180 : CouleurLissage_G(8, 3) = 220 : CouleurLissage_B(8, 3) = 110
                CouleurLissage_R(8, 4) = 130 : CouleurLissage_G(8, 4) = 220 : CouleurLissage_B(8, 4) = 100
                CouleurLissage_R(8, 5) = 110 : CouleurLissage_G(8, 5) = 200 : CouleurLissage_B(8, 5) = 100
                CouleurLissage_R(8, 6) = 70 : CouleurLissage_G(8, 6) = 170 : CouleurLissage_B(8, 6) = 70
                CouleurLissage_R(8, 7) = 30 : CouleurLissage_G(8, 7) = 130 : CouleurLissage_B(8, 7) = 30
                CouleurLissage_R(8, 8) = 10 : CouleurLissage_G(8, 8) = 90 : CouleurLissage_B(8, 8) = 30
            Case 7
                ' Classes 1, 2 and 5 to 7 match 8 classes. The middle trades (180,220,110),
                ' (130,220,100) and (110,200,100) from 8 classes for (170,210,100) and
                ' (130,200,100).
                CouleurLissage_R(7, 1) = 230 : CouleurLissage_G(7, 1) = 250 : CouleurLissage_B(7, 1) = 120
                CouleurLissage_R(7, 2) = 210 : CouleurLissage_G(7, 2) = 240 : CouleurLissage_B(7, 2) = 110
                CouleurLissage_R(7, 3) = 170 : CouleurLissage_G(7, 3) = 210 : CouleurLissage_B(7, 3) = 100
                CouleurLissage_R(7, 4) = 130 : CouleurLissage_G(7, 4) = 200 : CouleurLissage_B(7, 4) = 100
                CouleurLissage_R(7, 5) = 70 : CouleurLissage_G(7, 5) = 170 : CouleurLissage_B(7, 5) = 70
                CouleurLissage_R(7, 6) = 30 : CouleurLissage_G(7, 6) = 130 : CouleurLissage_B(7, 6) = 30
                CouleurLissage_R(7, 7) = 10 : CouleurLissage_G(7, 7) = 90 : CouleurLissage_B(7, 7) = 30
            Case 6
                ' Class 1 and the last two classes match 7 classes, while the middle three are
                ' (200,240,110), (130,220,100) and (100,190,100).
                CouleurLissage_R(6, 1) = 230 : CouleurLissage_G(6, 1) = 250 : CouleurLissage_B(6, 1) = 120
                CouleurLissage_R(6, 2) = 200 : CouleurLissage_G(6, 2) = 240 : CouleurLissage_B(6, 2) = 110
                CouleurLissage_R(6, 3) = 130 : CouleurLissage_G(6, 3) = 220 : CouleurLissage_B(6, 3) = 100
                CouleurLissage_R(6, 4) = 100 : CouleurLissage_G(6, 4) = 190 : CouleurLissage_B(6, 4) = 100
                CouleurLissage_R(6, 5) = 30 : CouleurLissage_G(6, 5) = 130 : CouleurLissage_B(6, 5) = 30
                CouleurLissage_R(6, 6) = 10 : CouleurLissage_G(6, 6) = 90 : CouleurLissage_B(6, 6) = 30

            ' With 5 to 2 classes the first colour is darker again: (220,240,130) for 5 classes,
            ' (200,240,110) for 4 and 3, and (180,220,110) for 2.
            Case 5
                ' Unlike 8 to 6 classes, the colour before the last is (30,150,50) rather than
                ' (30,130,30), while the last is still (10,90,30).
                CouleurLissage_R(5, 1) = 220 : CouleurLissage_G(5, 1) = 240 : CouleurLissage_B(5, 1) = 130
                CouleurLissage_R(5, 2) = 170 : CouleurLissage_G(5, 2) = 210 : CouleurLissage_B(5, 2) = 100
                CouleurLissage_R(5, 3) = 110 : CouleurLissage_G(5, 3) = 200 : CouleurLissage_B(5, 3) = 100
                CouleurLissage_R(5, 4) = 30 : CouleurLissage_G(5, 4) = 150 : CouleurLissage_B(5, 4) = 50
                CouleurLissage_R(5, 5) = 10 : CouleurLissage_G(5, 5) = 90 : CouleurLissage_B(5, 5) = 30

            Case 4
                ' The 4-class palette ends at (30,130,30) instead of the (10,90,30) that ends 8 to
                ' 5 classes. Its class 3, (100,190,100), is the same colour used for a single
                ' class.
                CouleurLissage_R(4, 1) = 200 : CouleurLissage_G(4, 1) = 240 : CouleurLissage_B(4, 1) = 110
                CouleurLissage_R(4, 2) = 130 : CouleurLissage_G(4, 2) = 220 : CouleurLissage_B(4, 2) = 100
                CouleurLissage_R(4, 3) = 100 : CouleurLissage_G(4, 3) = 190 : CouleurLissage_B(4, 3) = 100
                CouleurLissage_R(4, 4) = 30 : CouleurLissage_G(4, 4) = 130 : CouleurLissage_B(4, 4) = 30

            Case 3
                ' Class 2 here is (130,200,100), not the (130,220,100) used as class 2 of 4
                ' classes; the two differ only in green.
                CouleurLissage_R(3, 1) = 200 : CouleurLissage_G(3, 1) = 240 : CouleurLissage_B(3, 1) = 110
                CouleurLissage_R(3, 2) = 130 : CouleurLissage_G(3, 2) = 200 : CouleurLissage_B(3, 2) = 100
                CouleurLissage_R(3, 3) = 30 : CouleurLissage_G(3, 3) = 150 : CouleurLissage_B(3, 3) = 50

            Case 2
                ' (30,150,50) is also the last colour of 3 classes, so maps with 2 and 3 classes
                ' end on the same green.
                CouleurLissage_R(2, 1) = 180 : CouleurLissage_G(2, 1) = 220 : CouleurLissage_B(2, 1) = 110
                CouleurLissage_R(2, 2) = 30 : CouleurLissage_G(2, 2) = 150 : CouleurLissage_B(2, 2) = 50

            ' With a single class, its one colour is a middle green, (100,190,100), not either end
            ' of the scale.
            Case 1
                ' The same (100,190,100) is also class 12 of 20, class 6 of 9 and class 3 of 4
                ' classes.
                CouleurLissage_R(1, 1) = 100 : CouleurLissage_G(1, 1) = 190 : CouleurLissage_B(1, 1) = 100
        End Select


    End Sub

End Module
