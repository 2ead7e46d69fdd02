' Fills the per-class colour tables CouleurLissage_R, _G and _B. It picks a class count, then
' writes white into slot 0 and a fixed pale-yellow to dark-red RGB ramp into slots 1 to that
' count, all in the row indexed by the count. When the current map type is Lissages or Huff, the
' count comes from one of two spinners on Fform1; otherwise it comes from _initialisations.Nclas.
' The map type and those inputs must therefore be set before the call for the intended row to be
' refreshed. The sub returns nothing, so its whole effect is on the three tables held in
' _initialisations.
Option Strict Off
Option Explicit On
Partial Module GAMMES_COULEURS

    '==> Composition des gammes de couleurs (couleur par classe)
    Sub CouleurLissagesRouge()
        ' Fills one row of the CouleurLissage_R, _G and _B tables. The first index is the class
        ' count and the second the class number, so row n uses slots 0 to n. Only the row for the
        ' current count is written, and rows for other counts keep their earlier values. The
        ' results stay in _initialisations until the next call changes the same row.
        Dim nclasses As Integer
        ' Only the exact strings "Lissages" and "Huff" take the count from the form controls. Any
        ' other map type, including an unset one, falls through to Nclas.
        Select Case _initialisations.TypeCarteEnCours
            ' For these two map types Nclas is never read, so the row refreshed is the one indexed
            ' by a spinner value, which need not equal Nclas. With Nclas at 7 and the active
            ' spinner at 9, row 9 is rewritten and row 7 keeps its earlier colours.
            Case "Lissages", "Huff"
                ' The Enabled state of GroupBox38, not its visibility, decides which spinner
                ' supplies the count. While the group box is disabled, NumericUpDown5 is read even
                ' if NumericUpDown22 holds another value.
                If Fform1.GroupBox38.Enabled = True Then
                    ' Value is a Decimal. With Option Strict Off it is converted to Integer
                    ' implicitly, rounding to the nearest whole number with ties to even: 12.5
                    ' becomes 12 and 13.5 becomes 14. A value outside the Integer range raises an
                    ' OverflowException here.
                    nclasses = Fform1.NumericUpDown22.Value
                Else
                    ' The same Decimal-to-Integer conversion and rounding apply here as for
                    ' NumericUpDown22.
                    nclasses = Fform1.NumericUpDown5.Value
                End If
            ' This branch reads no form control, so for any other map type neither spinner nor the
            ' Enabled state of GroupBox38 affects which row is written.
            Case Else
                ' Nclas is used as it stands, with no range check here. A value outside 1 to 20
                ' therefore gets only the white base slot.
                nclasses = _initialisations.Nclas
        End Select

        ' Slot 0 is the base class and is set to white for every count, even one outside 1 to 20.
        ' It is written before the Select, so nclasses must already be a valid first index of all
        ' three arrays. If it is not, the exception is raised here, before any class colour is
        ' written. For a count of 0, this is the only write made, to slot (0, 0).
        _initialisations.CouleurLissage_R(nclasses, 0) = 255
        ' The three base writes are separate statements. If the red table accepts nclasses but the
        ' green or blue one does not, red slot 0 already holds 255 when the exception stops the
        ' call, and the row is left partly written.
        _initialisations.CouleurLissage_G(nclasses, 0) = 255
        ' White is paler than every class shade. The highest class blue in any row is 217, at row
        ' 20 slot 1, and row 1's only class is 255,26,0, so slot 0 never matches slot 1 in any
        ' row.
        _initialisations.CouleurLissage_B(nclasses, 0) = 255

        ' There is no Case Else, so a count outside 1 to 20 (for example 0 or 21) writes no class
        ' colours: only the white base slot above is set, and slots 1 upwards keep whatever they
        ' held before. In every branch below, no channel ever rises as the class index grows. Blue
        ' falls to 0 first, then green, then red, so class 1 is always the palest and the last
        ' class the darkest. Rows 7 to 20 are nested: each one is the next larger row with a
        ' single shade taken out. For example, row 19 is row 20 without 255,255,217, so row 19
        ' slot k equals row 20 slot k+1. A shade edited in one row has to be edited in every row
        ' that carries it, or ramps of neighbouring sizes will stop matching.
        Select Case nclasses
            ' For twenty classes, blue fades over slots 1 to 5 (217, 179, 153, 102, 0), green
            ' fades over slots 6 to 14 (230 down to 0), and red then falls over slots 14 to 20
            ' (240 down to 70).
            Case 20
                ' 255,255,217 occurs in no other row. It is the one shade that turns row 19 into
                ' row 20, and its blue of 217 is the only class blue above 179 anywhere in the
                ' table.
                _initialisations.CouleurLissage_R(20, 1) = 255
                _initialisations.CouleurLissage_G(20, 1) = 255
                _initialisations.CouleurLissage_B(20, 1) = 217
                ' 255,255,179 is the palest class of every row from 5 to 19, so a change to it
                ' here has to be copied to slot 1 of all those rows.
                _initialisations.CouleurLissage_R(20, 2) = 255
                _initialisations.CouleurLissage_G(20, 2) = 255
                _initialisations.CouleurLissage_B(20, 2) = 179
                ' 255,255,153 occurs only in rows 14 to 20. It sits at slot 3 in this row and at
                ' slot 2 in rows 14 to 19.
                _initialisations.CouleurLissage_R(20, 3) = 255
                _initialisations.CouleurLissage_G(20, 3) = 255
                _initialisations.CouleurLissage_B(20, 3) = 153
                ' 255,255,102 occurs in every row from 7 to 20. Rows 3 to 6 use a blue of 110
                ' where this shade would sit, so those small rows do not share their pale yellows
                ' with the larger ones.
                _initialisations.CouleurLissage_R(20, 4) = 255
                _initialisations.CouleurLissage_G(20, 4) = 255
                _initialisations.CouleurLissage_B(20, 4) = 102
                ' Full yellow 255,255,0 occurs in rows 17 to 20 and, outside the nested run, as
                ' class 1 of row 2. Rows 7 to 16 go from blue 102 straight to 255,230,0.
                _initialisations.CouleurLissage_R(20, 5) = 255
                _initialisations.CouleurLissage_G(20, 5) = 255
                ' Slot 5 is the last pure yellow. From slot 6 onward blue stays 0 and only green,
                ' then red, change.
                _initialisations.CouleurLissage_B(20, 5) = 0
                ' 255,230,0 is in every row from 7 to 20 and in none below. Rows 3 to 6 go from
                ' their blue of 110 straight to 255,204,0.
                _initialisations.CouleurLissage_R(20, 6) = 255
                _initialisations.CouleurLissage_G(20, 6) = 230
                _initialisations.CouleurLissage_B(20, 6) = 0
                ' 255,204,0 sits in rows 11 to 20 and again in rows 3 to 6, but not in rows 7 to
                ' 10. In those four rows green goes from 230 to 179 with nothing between.
                _initialisations.CouleurLissage_R(20, 7) = 255
                _initialisations.CouleurLissage_G(20, 7) = 204
                _initialisations.CouleurLissage_B(20, 7) = 0
                ' 255,179,0 occurs in every row from 7 to 20. It comes two slots after 255,230,0
                ' in rows 11 to 20 and one slot after it in rows 7 to 10.
                _initialisations.CouleurLissage_R(20, 8) = 255
                _initialisations.CouleurLissage_G(20, 8) = 179
                _initialisations.CouleurLissage_B(20, 8) = 0
                ' 255,153,0 occurs only in rows 15 to 20. It sits at slot 9 here, at slot 8 in
                ' rows 17 to 19 and at slot 7 in rows 15 and 16.
                _initialisations.CouleurLissage_R(20, 9) = 255
                _initialisations.CouleurLissage_G(20, 9) = 153
                _initialisations.CouleurLissage_B(20, 9) = 0
                ' 255,127,0 is the only shade present in every row from 4 to 20. Its slot runs
                ' from 10 in this row down to 3 in row 4.
                _initialisations.CouleurLissage_R(20, 10) = 255
                _initialisations.CouleurLissage_G(20, 10) = 127
                _initialisations.CouleurLissage_B(20, 10) = 0
                ' 255,102,0 occurs in rows 12 to 20 only. It sits at slot 11 here, slot 10 in rows
                ' 17 to 19, slot 9 in rows 15 and 16, slot 8 in row 14 and slot 7 in rows 12 and
                ' 13.
                _initialisations.CouleurLissage_R(20, 11) = 255
                _initialisations.CouleurLissage_G(20, 11) = 102
                _initialisations.CouleurLissage_B(20, 11) = 0
                ' 255,85,0 occurs in rows 10 to 20. In rows 10 to 18 it is the last class before
                ' green reaches 0; only rows 19 and 20 insert 255,26,0 after it.
                _initialisations.CouleurLissage_R(20, 12) = 255
                _initialisations.CouleurLissage_G(20, 12) = 85
                _initialisations.CouleurLissage_B(20, 12) = 0
                ' The step from green 85 to 26 is 59, more than twice any other green step in this
                ' row, where the rest range from 17 to 26.
                _initialisations.CouleurLissage_R(20, 13) = 255
                _initialisations.CouleurLissage_G(20, 13) = 26
                _initialisations.CouleurLissage_B(20, 13) = 0
                ' Slot 14 is the first class with green at 0. From here the ramp only darkens the
                ' red.
                _initialisations.CouleurLissage_R(20, 14) = 240
                ' 240,0,0 opens the red-only part of every row from 7 to 20 and is the darkest
                ' class of rows 3, 4 and 5. Row 6 has no 240,0,0 and uses 255,0,0 for its first
                ' pure red.
                _initialisations.CouleurLissage_G(20, 14) = 0
                _initialisations.CouleurLissage_B(20, 14) = 0
                ' 217,0,0 occurs only in rows 13 to 20. From slot 14 to slot 20 the red steps in
                ' this row are 23, 26, 51, 25, 26 and 19.
                _initialisations.CouleurLissage_R(20, 15) = 217
                _initialisations.CouleurLissage_G(20, 15) = 0
                _initialisations.CouleurLissage_B(20, 15) = 0
                ' 191,0,0 occurs in every row from 6 to 20 and is the darkest class of rows 6 and
                ' 7.
                _initialisations.CouleurLissage_R(20, 16) = 191
                _initialisations.CouleurLissage_G(20, 16) = 0
                _initialisations.CouleurLissage_B(20, 16) = 0
                ' 140,0,0 occurs only in rows 16 to 20. Its step down from 191 is 51, the largest
                ' red step in this row.
                _initialisations.CouleurLissage_R(20, 17) = 140
                _initialisations.CouleurLissage_G(20, 17) = 0
                _initialisations.CouleurLissage_B(20, 17) = 0
                ' 115,0,0 occurs in rows 8 to 20 and is the darkest class of row 8.
                _initialisations.CouleurLissage_R(20, 18) = 115
                _initialisations.CouleurLissage_G(20, 18) = 0
                _initialisations.CouleurLissage_B(20, 18) = 0
                ' 89,0,0 occurs only in rows 18 to 20.
                _initialisations.CouleurLissage_R(20, 19) = 89
                _initialisations.CouleurLissage_G(20, 19) = 0
                _initialisations.CouleurLissage_B(20, 19) = 0
                ' 70,0,0 closes every row from 9 to 20, always at slot n of row n, so the darkest
                ' class of those rows has the same colour whatever their size.
                _initialisations.CouleurLissage_R(20, 20) = 70
                _initialisations.CouleurLissage_G(20, 20) = 0
                _initialisations.CouleurLissage_B(20, 20) = 0

            ' Row 19 is row 20 without its palest shade 255,255,217, so it starts at 255,255,179.
            Case 19
                ' Classes 1 to 4 of this row keep green at 255 while blue falls through 179, 153,
                ' 102 and 0. Classes 5 to 12 keep red at 255 while green falls, and classes 13 to
                ' 19 have green at 0.
                _initialisations.CouleurLissage_R(19, 1) = 255
                _initialisations.CouleurLissage_G(19, 1) = 255
                _initialisations.CouleurLissage_B(19, 1) = 179
                _initialisations.CouleurLissage_R(19, 2) = 255
                _initialisations.CouleurLissage_G(19, 2) = 255
                _initialisations.CouleurLissage_B(19, 2) = 153
                _initialisations.CouleurLissage_R(19, 3) = 255
                _initialisations.CouleurLissage_G(19, 3) = 255
                _initialisations.CouleurLissage_B(19, 3) = 102
                _initialisations.CouleurLissage_R(19, 4) = 255
                _initialisations.CouleurLissage_G(19, 4) = 255
                _initialisations.CouleurLissage_B(19, 4) = 0
                _initialisations.CouleurLissage_R(19, 5) = 255
                _initialisations.CouleurLissage_G(19, 5) = 230
                _initialisations.CouleurLissage_B(19, 5) = 0
                _initialisations.CouleurLissage_R(19, 6) = 255
                _initialisations.CouleurLissage_G(19, 6) = 204
                _initialisations.CouleurLissage_B(19, 6) = 0
                _initialisations.CouleurLissage_R(19, 7) = 255
                _initialisations.CouleurLissage_G(19, 7) = 179
                _initialisations.CouleurLissage_B(19, 7) = 0
                _initialisations.CouleurLissage_R(19, 8) = 255
                _initialisations.CouleurLissage_G(19, 8) = 153
                _initialisations.CouleurLissage_B(19, 8) = 0
                _initialisations.CouleurLissage_R(19, 9) = 255
                _initialisations.CouleurLissage_G(19, 9) = 127
                _initialisations.CouleurLissage_B(19, 9) = 0
                _initialisations.CouleurLissage_R(19, 10) = 255
                _initialisations.CouleurLissage_G(19, 10) = 102
                _initialisations.CouleurLissage_B(19, 10) = 0
                _initialisations.CouleurLissage_R(19, 11) = 255
                _initialisations.CouleurLissage_G(19, 11) = 85
                _initialisations.CouleurLissage_B(19, 11) = 0
                ' 255,26,0 at slot 12 is the shade row 18 leaves out, so every class after it sits
                ' one slot earlier in row 18. For example, 240,0,0 is slot 13 here and slot 12
                ' there.
                _initialisations.CouleurLissage_R(19, 12) = 255
                _initialisations.CouleurLissage_G(19, 12) = 26
                _initialisations.CouleurLissage_B(19, 12) = 0
                _initialisations.CouleurLissage_R(19, 13) = 240
                _initialisations.CouleurLissage_G(19, 13) = 0
                _initialisations.CouleurLissage_B(19, 13) = 0
                _initialisations.CouleurLissage_R(19, 14) = 217
                _initialisations.CouleurLissage_G(19, 14) = 0
                _initialisations.CouleurLissage_B(19, 14) = 0
                _initialisations.CouleurLissage_R(19, 15) = 191
                _initialisations.CouleurLissage_G(19, 15) = 0
                _initialisations.CouleurLissage_B(19, 15) = 0
                _initialisations.CouleurLissage_R(19, 16) = 140
                _initialisations.CouleurLissage_G(19, 16) = 0
                _initialisations.CouleurLissage_B(19, 16) = 0
                _initialisations.CouleurLissage_R(19, 17) = 115
                _initialisations.CouleurLissage_G(19, 17) = 0
                _initialisations.CouleurLissage_B(19, 17) = 0
                _initialisations.CouleurLissage_R(19, 18) = 89
                _initialisations.CouleurLissage_G(19, 18) = 0
                _initialisations.CouleurLissage_B(19, 18) = 0
                ' The darkest class is written at slot 19, equal to the count. Any later call for
                ' row 19 rewrites all 19 slots with these same values.
                _initialisations.CouleurLissage_R(19, 19) = 70
                _initialisations.CouleurLissage_G(19, 19) = 0
                _initialisations.CouleurLissage_B(19, 19) = 0

            ' Row 18 is row 19 without 255,26,0, so green drops straight from 85 at slot 11 to 0
            ' at slot 12.
            Case 18
                ' Classes 1 to 4 keep green at 255, classes 5 to 11 keep red at 255 while green
                ' falls from 230 to 85, and classes 12 to 18 are pure reds.
                _initialisations.CouleurLissage_R(18, 1) = 255
                _initialisations.CouleurLissage_G(18, 1) = 255
                _initialisations.CouleurLissage_B(18, 1) = 179
                _initialisations.CouleurLissage_R(18, 2) = 255
                _initialisations.CouleurLissage_G(18, 2) = 255
                _initialisations.CouleurLissage_B(18, 2) = 153
                _initialisations.CouleurLissage_R(18, 3) = 255
                _initialisations.CouleurLissage_G(18, 3) = 255
                _initialisations.CouleurLissage_B(18, 3) = 102
                _initialisations.CouleurLissage_R(18, 4) = 255
                _initialisations.CouleurLissage_G(18, 4) = 255
                _initialisations.CouleurLissage_B(18, 4) = 0
                _initialisations.CouleurLissage_R(18, 5) = 255
                _initialisations.CouleurLissage_G(18, 5) = 230
                _initialisations.CouleurLissage_B(18, 5) = 0
                _initialisations.CouleurLissage_R(18, 6) = 255
                _initialisations.CouleurLissage_G(18, 6) = 204
                _initialisations.CouleurLissage_B(18, 6) = 0
                _initialisations.CouleurLissage_R(18, 7) = 255
                _initialisations.CouleurLissage_G(18, 7) = 179
                _initialisations.CouleurLissage_B(18, 7) = 0
                _initialisations.CouleurLissage_R(18, 8) = 255
                _initialisations.CouleurLissage_G(18, 8) = 153
                _initialisations.CouleurLissage_B(18, 8) = 0
                _initialisations.CouleurLissage_R(18, 9) = 255
                _initialisations.CouleurLissage_G(18, 9) = 127
                _initialisations.CouleurLissage_B(18, 9) = 0
                _initialisations.CouleurLissage_R(18, 10) = 255
                _initialisations.CouleurLissage_G(18, 10) = 102
                _initialisations.CouleurLissage_B(18, 10) = 0
                _initialisations.CouleurLissage_R(18, 11) = 255
                _initialisations.CouleurLissage_G(18, 11) = 85
                _initialisations.CouleurLissage_B(18, 11) = 0
                _initialisations.CouleurLissage_R(18, 12) = 240
                _initialisations.CouleurLissage_G(18, 12) = 0
                _initialisations.CouleurLissage_B(18, 12) = 0
                _initialisations.CouleurLissage_R(18, 13) = 217
                _initialisations.CouleurLissage_G(18, 13) = 0
                _initialisations.CouleurLissage_B(18, 13) = 0
                _initialisations.CouleurLissage_R(18, 14) = 191
                _initialisations.CouleurLissage_G(18, 14) = 0
                _initialisations.CouleurLissage_B(18, 14) = 0
                _initialisations.CouleurLissage_R(18, 15) = 140
                _initialisations.CouleurLissage_G(18, 15) = 0
                _initialisations.CouleurLissage_B(18, 15) = 0
                _initialisations.CouleurLissage_R(18, 16) = 115
                _initialisations.CouleurLissage_G(18, 16) = 0
                _initialisations.CouleurLissage_B(18, 16) = 0
                ' 89,0,0 at slot 17 is the only shade this row has that row 17 lacks. Slots 1 to
                ' 16 are identical in both rows.
                _initialisations.CouleurLissage_R(18, 17) = 89
                _initialisations.CouleurLissage_G(18, 17) = 0
                _initialisations.CouleurLissage_B(18, 17) = 0
                _initialisations.CouleurLissage_R(18, 18) = 70
                _initialisations.CouleurLissage_G(18, 18) = 0
                _initialisations.CouleurLissage_B(18, 18) = 0

            ' Row 17 is row 18 without 89,0,0, so red goes from 115 at slot 16 straight to 70 at
            ' slot 17.
            Case 17
                ' Classes 1 to 4 keep green at 255 and classes 5 to 11 keep red at 255. Classes 12
                ' to 17 are pure reds, one fewer than in row 18.
                _initialisations.CouleurLissage_R(17, 1) = 255
                _initialisations.CouleurLissage_G(17, 1) = 255
                _initialisations.CouleurLissage_B(17, 1) = 179
                _initialisations.CouleurLissage_R(17, 2) = 255
                _initialisations.CouleurLissage_G(17, 2) = 255
                _initialisations.CouleurLissage_B(17, 2) = 153
                _initialisations.CouleurLissage_R(17, 3) = 255
                _initialisations.CouleurLissage_G(17, 3) = 255
                _initialisations.CouleurLissage_B(17, 3) = 102
                ' 255,255,0 at slot 4 is the shade row 16 leaves out. Slots 1 to 3 match row 16,
                ' and each later slot k here equals slot k-1 there.
                _initialisations.CouleurLissage_R(17, 4) = 255
                _initialisations.CouleurLissage_G(17, 4) = 255
                _initialisations.CouleurLissage_B(17, 4) = 0
                _initialisations.CouleurLissage_R(17, 5) = 255
                _initialisations.CouleurLissage_G(17, 5) = 230
                _initialisations.CouleurLissage_B(17, 5) = 0
                _initialisations.CouleurLissage_R(17, 6) = 255
                _initialisations.CouleurLissage_G(17, 6) = 204
                _initialisations.CouleurLissage_B(17, 6) = 0
                _initialisations.CouleurLissage_R(17, 7) = 255
                _initialisations.CouleurLissage_G(17, 7) = 179
                _initialisations.CouleurLissage_B(17, 7) = 0
                _initialisations.CouleurLissage_R(17, 8) = 255
                _initialisations.CouleurLissage_G(17, 8) = 153
                _initialisations.CouleurLissage_B(17, 8) = 0
                _initialisations.CouleurLissage_R(17, 9) = 255
                _initialisations.CouleurLissage_G(17, 9) = 127
                _initialisations.CouleurLissage_B(17, 9) = 0
                _initialisations.CouleurLissage_R(17, 10) = 255
                _initialisations.CouleurLissage_G(17, 10) = 102
                _initialisations.CouleurLissage_B(17, 10) = 0
                _initialisations.CouleurLissage_R(17, 11) = 255
                _initialisations.CouleurLissage_G(17, 11) = 85
                _initialisations.CouleurLissage_B(17, 11) = 0
                _initialisations.CouleurLissage_R(17, 12) = 240
                _initialisations.CouleurLissage_G(17, 12) = 0
                _initialisations.CouleurLissage_B(17, 12) = 0
                _initialisations.CouleurLissage_R(17, 13) = 217
                _initialisations.CouleurLissage_G(17, 13) = 0
                _initialisations.CouleurLissage_B(17, 13) = 0
                _initialisations.CouleurLissage_R(17, 14) = 191
                _initialisations.CouleurLissage_G(17, 14) = 0
                _initialisations.CouleurLissage_B(17, 14) = 0
                _initialisations.CouleurLissage_R(17, 15) = 140
                _initialisations.CouleurLissage_G(17, 15) = 0
                _initialisations.CouleurLissage_B(17, 15) = 0
                _initialisations.CouleurLissage_R(17, 16) = 115
                _initialisations.CouleurLissage_G(17, 16) = 0
                _initialisations.CouleurLissage_B(17, 16) = 0
                ' The last red step here is 45, from 115 to 70, where row 18 covers the same range
                ' in two steps of 26 and 19.
                _initialisations.CouleurLissage_R(17, 17) = 70
                _initialisations.CouleurLissage_G(17, 17) = 0
                _initialisations.CouleurLissage_B(17, 17) = 0

            ' Row 16 is row 17 without 255,255,0, so blue goes from 102 at slot 3 to 0 at slot 4,
            ' at the same step where green starts to fall to 230.
            Case 16
                ' Classes 1 to 3 keep green at 255, classes 4 to 10 keep red at 255, and classes
                ' 11 to 16 are pure reds. No row from this one down to row 3 has a full 255,255,0
                ' class.
                _initialisations.CouleurLissage_R(16, 1) = 255
                _initialisations.CouleurLissage_G(16, 1) = 255
                _initialisations.CouleurLissage_B(16, 1) = 179
                _initialisations.CouleurLissage_R(16, 2) = 255
                _initialisations.CouleurLissage_G(16, 2) = 255
                _initialisations.CouleurLissage_B(16, 2) = 153
                _initialisations.CouleurLissage_R(16, 3) = 255
                _initialisations.CouleurLissage_G(16, 3) = 255
                _initialisations.CouleurLissage_B(16, 3) = 102
                _initialisations.CouleurLissage_R(16, 4) = 255
                _initialisations.CouleurLissage_G(16, 4) = 230
                _initialisations.CouleurLissage_B(16, 4) = 0
                _initialisations.CouleurLissage_R(16, 5) = 255
                _initialisations.CouleurLissage_G(16, 5) = 204
                _initialisations.CouleurLissage_B(16, 5) = 0
                _initialisations.CouleurLissage_R(16, 6) = 255
                _initialisations.CouleurLissage_G(16, 6) = 179
                _initialisations.CouleurLissage_B(16, 6) = 0
                _initialisations.CouleurLissage_R(16, 7) = 255
                _initialisations.CouleurLissage_G(16, 7) = 153
                _initialisations.CouleurLissage_B(16, 7) = 0
                _initialisations.CouleurLissage_R(16, 8) = 255
                _initialisations.CouleurLissage_G(16, 8) = 127
                _initialisations.CouleurLissage_B(16, 8) = 0
                _initialisations.CouleurLissage_R(16, 9) = 255
                _initialisations.CouleurLissage_G(16, 9) = 102
                _initialisations.CouleurLissage_B(16, 9) = 0
                _initialisations.CouleurLissage_R(16, 10) = 255
                _initialisations.CouleurLissage_G(16, 10) = 85
                _initialisations.CouleurLissage_B(16, 10) = 0
                _initialisations.CouleurLissage_R(16, 11) = 240
                _initialisations.CouleurLissage_G(16, 11) = 0
                _initialisations.CouleurLissage_B(16, 11) = 0
                _initialisations.CouleurLissage_R(16, 12) = 217
                _initialisations.CouleurLissage_G(16, 12) = 0
                _initialisations.CouleurLissage_B(16, 12) = 0
                _initialisations.CouleurLissage_R(16, 13) = 191
                _initialisations.CouleurLissage_G(16, 13) = 0
                _initialisations.CouleurLissage_B(16, 13) = 0
                ' 140,0,0 at slot 14 is the shade row 15 leaves out, and slots 1 to 13 are shared
                ' with row 15.
                _initialisations.CouleurLissage_R(16, 14) = 140
                _initialisations.CouleurLissage_G(16, 14) = 0
                _initialisations.CouleurLissage_B(16, 14) = 0
                _initialisations.CouleurLissage_R(16, 15) = 115
                _initialisations.CouleurLissage_G(16, 15) = 0
                _initialisations.CouleurLissage_B(16, 15) = 0
                _initialisations.CouleurLissage_R(16, 16) = 70
                _initialisations.CouleurLissage_G(16, 16) = 0
                _initialisations.CouleurLissage_B(16, 16) = 0

            ' Row 15 is row 16 without 140,0,0, so red steps from 191 at slot 13 to 115 at slot
            ' 14.
            Case 15
                ' Classes 1 to 3 keep green at 255 and classes 4 to 10 keep red at 255. The five
                ' classes 11 to 15 are pure reds.
                _initialisations.CouleurLissage_R(15, 1) = 255
                _initialisations.CouleurLissage_G(15, 1) = 255
                _initialisations.CouleurLissage_B(15, 1) = 179
                _initialisations.CouleurLissage_R(15, 2) = 255
                _initialisations.CouleurLissage_G(15, 2) = 255
                _initialisations.CouleurLissage_B(15, 2) = 153
                _initialisations.CouleurLissage_R(15, 3) = 255
                _initialisations.CouleurLissage_G(15, 3) = 255
                _initialisations.CouleurLissage_B(15, 3) = 102
                _initialisations.CouleurLissage_R(15, 4) = 255
                _initialisations.CouleurLissage_G(15, 4) = 230
                _initialisations.CouleurLissage_B(15, 4) = 0
                _initialisations.CouleurLissage_R(15, 5) = 255
                _initialisations.CouleurLissage_G(15, 5) = 204
                _initialisations.CouleurLissage_B(15, 5) = 0
                _initialisations.CouleurLissage_R(15, 6) = 255
                _initialisations.CouleurLissage_G(15, 6) = 179
                _initialisations.CouleurLissage_B(15, 6) = 0
                ' 255,153,0 at slot 7 is the shade row 14 leaves out. Slots 1 to 6 are the same in
                ' both rows, and every later slot k here equals slot k-1 in row 14.
                _initialisations.CouleurLissage_R(15, 7) = 255
                _initialisations.CouleurLissage_G(15, 7) = 153
                _initialisations.CouleurLissage_B(15, 7) = 0
                _initialisations.CouleurLissage_R(15, 8) = 255
                _initialisations.CouleurLissage_G(15, 8) = 127
                _initialisations.CouleurLissage_B(15, 8) = 0
                _initialisations.CouleurLissage_R(15, 9) = 255
                _initialisations.CouleurLissage_G(15, 9) = 102
                _initialisations.CouleurLissage_B(15, 9) = 0
                _initialisations.CouleurLissage_R(15, 10) = 255
                _initialisations.CouleurLissage_G(15, 10) = 85
                _initialisations.CouleurLissage_B(15, 10) = 0
                _initialisations.CouleurLissage_R(15, 11) = 240
                _initialisations.CouleurLissage_G(15, 11) = 0
                _initialisations.CouleurLissage_B(15, 11) = 0
                _initialisations.CouleurLissage_R(15, 12) = 217
                _initialisations.CouleurLissage_G(15, 12) = 0
                _initialisations.CouleurLissage_B(15, 12) = 0
                _initialisations.CouleurLissage_R(15, 13) = 191
                _initialisations.CouleurLissage_G(15, 13) = 0
                _initialisations.CouleurLissage_B(15, 13) = 0
                _initialisations.CouleurLissage_R(15, 14) = 115
                _initialisations.CouleurLissage_G(15, 14) = 0
                _initialisations.CouleurLissage_B(15, 14) = 0
                _initialisations.CouleurLissage_R(15, 15) = 70
                _initialisations.CouleurLissage_G(15, 15) = 0
                _initialisations.CouleurLissage_B(15, 15) = 0

            ' Row 14 is row 15 without 255,153,0, so green steps from 179 at slot 6 to 127 at slot
            ' 7.
            Case 14
                ' Classes 1 to 3 keep green at 255, and classes 4 to 9 keep red at 255 with greens
                ' of 230, 204, 179, 127, 102 and 85. Classes 10 to 14 are pure reds.
                _initialisations.CouleurLissage_R(14, 1) = 255
                _initialisations.CouleurLissage_G(14, 1) = 255
                _initialisations.CouleurLissage_B(14, 1) = 179
                ' 255,255,153 at slot 2 is the shade row 13 leaves out, so from slot 3 onward each
                ' slot k here matches slot k-1 of row 13.
                _initialisations.CouleurLissage_R(14, 2) = 255
                _initialisations.CouleurLissage_G(14, 2) = 255
                _initialisations.CouleurLissage_B(14, 2) = 153
                _initialisations.CouleurLissage_R(14, 3) = 255
                _initialisations.CouleurLissage_G(14, 3) = 255
                _initialisations.CouleurLissage_B(14, 3) = 102
                _initialisations.CouleurLissage_R(14, 4) = 255
                _initialisations.CouleurLissage_G(14, 4) = 230
                _initialisations.CouleurLissage_B(14, 4) = 0
                _initialisations.CouleurLissage_R(14, 5) = 255
                _initialisations.CouleurLissage_G(14, 5) = 204
                _initialisations.CouleurLissage_B(14, 5) = 0
                _initialisations.CouleurLissage_R(14, 6) = 255
                _initialisations.CouleurLissage_G(14, 6) = 179
                _initialisations.CouleurLissage_B(14, 6) = 0
                _initialisations.CouleurLissage_R(14, 7) = 255
                _initialisations.CouleurLissage_G(14, 7) = 127
                _initialisations.CouleurLissage_B(14, 7) = 0
                _initialisations.CouleurLissage_R(14, 8) = 255
                _initialisations.CouleurLissage_G(14, 8) = 102
                _initialisations.CouleurLissage_B(14, 8) = 0
                _initialisations.CouleurLissage_R(14, 9) = 255
                _initialisations.CouleurLissage_G(14, 9) = 85
                _initialisations.CouleurLissage_B(14, 9) = 0
                _initialisations.CouleurLissage_R(14, 10) = 240
                _initialisations.CouleurLissage_G(14, 10) = 0
                _initialisations.CouleurLissage_B(14, 10) = 0
                _initialisations.CouleurLissage_R(14, 11) = 217
                _initialisations.CouleurLissage_G(14, 11) = 0
                _initialisations.CouleurLissage_B(14, 11) = 0
                _initialisations.CouleurLissage_R(14, 12) = 191
                _initialisations.CouleurLissage_G(14, 12) = 0
                _initialisations.CouleurLissage_B(14, 12) = 0
                _initialisations.CouleurLissage_R(14, 13) = 115
                _initialisations.CouleurLissage_G(14, 13) = 0
                _initialisations.CouleurLissage_B(14, 13) = 0
                _initialisations.CouleurLissage_R(14, 14) = 70
                _initialisations.CouleurLissage_G(14, 14) = 0
                _initialisations.CouleurLissage_B(14, 14) = 0

            ' Row 13 is row 14 without 255,255,153, so blue steps from 179 at slot 1 to 102 at
            ' slot 2.
            Case 13
                ' Only classes 1 and 2 keep green at 255 here. Classes 3 to 8 keep red at 255, and
                ' classes 9 to 13 are pure reds.
                _initialisations.CouleurLissage_R(13, 1) = 255
                _initialisations.CouleurLissage_G(13, 1) = 255
                _initialisations.CouleurLissage_B(13, 1) = 179
                _initialisations.CouleurLissage_R(13, 2) = 255
                _initialisations.CouleurLissage_G(13, 2) = 255
                _initialisations.CouleurLissage_B(13, 2) = 102
                _initialisations.CouleurLissage_R(13, 3) = 255
                _initialisations.CouleurLissage_G(13, 3) = 230
                _initialisations.CouleurLissage_B(13, 3) = 0
                _initialisations.CouleurLissage_R(13, 4) = 255
                _initialisations.CouleurLissage_G(13, 4) = 204
                _initialisations.CouleurLissage_B(13, 4) = 0
                _initialisations.CouleurLissage_R(13, 5) = 255
                _initialisations.CouleurLissage_G(13, 5) = 179
                _initialisations.CouleurLissage_B(13, 5) = 0
                _initialisations.CouleurLissage_R(13, 6) = 255
                _initialisations.CouleurLissage_G(13, 6) = 127
                _initialisations.CouleurLissage_B(13, 6) = 0
                _initialisations.CouleurLissage_R(13, 7) = 255
                _initialisations.CouleurLissage_G(13, 7) = 102
                _initialisations.CouleurLissage_B(13, 7) = 0
                _initialisations.CouleurLissage_R(13, 8) = 255
                _initialisations.CouleurLissage_G(13, 8) = 85
                _initialisations.CouleurLissage_B(13, 8) = 0
                _initialisations.CouleurLissage_R(13, 9) = 240
                _initialisations.CouleurLissage_G(13, 9) = 0
                _initialisations.CouleurLissage_B(13, 9) = 0
                ' 217,0,0 at slot 10 is the shade row 12 leaves out, and slots 1 to 9 are shared
                ' with row 12.
                _initialisations.CouleurLissage_R(13, 10) = 217
                _initialisations.CouleurLissage_G(13, 10) = 0
                _initialisations.CouleurLissage_B(13, 10) = 0
                _initialisations.CouleurLissage_R(13, 11) = 191
                _initialisations.CouleurLissage_G(13, 11) = 0
                _initialisations.CouleurLissage_B(13, 11) = 0
                _initialisations.CouleurLissage_R(13, 12) = 115
                _initialisations.CouleurLissage_G(13, 12) = 0
                _initialisations.CouleurLissage_B(13, 12) = 0
                _initialisations.CouleurLissage_R(13, 13) = 70
                _initialisations.CouleurLissage_G(13, 13) = 0
                _initialisations.CouleurLissage_B(13, 13) = 0

            ' Row 12 is row 13 without 217,0,0, so red steps from 240 at slot 9 to 191 at slot 10.
            Case 12
                ' Classes 1 and 2 keep green at 255 and classes 3 to 8 keep red at 255 across six
                ' greens. Only four pure reds follow, at slots 9 to 12.
                _initialisations.CouleurLissage_R(12, 1) = 255
                _initialisations.CouleurLissage_G(12, 1) = 255
                _initialisations.CouleurLissage_B(12, 1) = 179
                _initialisations.CouleurLissage_R(12, 2) = 255
                _initialisations.CouleurLissage_G(12, 2) = 255
                _initialisations.CouleurLissage_B(12, 2) = 102
                _initialisations.CouleurLissage_R(12, 3) = 255
                _initialisations.CouleurLissage_G(12, 3) = 230
                _initialisations.CouleurLissage_B(12, 3) = 0
                _initialisations.CouleurLissage_R(12, 4) = 255
                _initialisations.CouleurLissage_G(12, 4) = 204
                _initialisations.CouleurLissage_B(12, 4) = 0
                _initialisations.CouleurLissage_R(12, 5) = 255
                _initialisations.CouleurLissage_G(12, 5) = 179
                _initialisations.CouleurLissage_B(12, 5) = 0
                _initialisations.CouleurLissage_R(12, 6) = 255
                _initialisations.CouleurLissage_G(12, 6) = 127
                _initialisations.CouleurLissage_B(12, 6) = 0
                ' 255,102,0 at slot 7 is the shade row 11 leaves out, and slots 1 to 6 are shared
                ' with row 11.
                _initialisations.CouleurLissage_R(12, 7) = 255
                _initialisations.CouleurLissage_G(12, 7) = 102
                _initialisations.CouleurLissage_B(12, 7) = 0
                _initialisations.CouleurLissage_R(12, 8) = 255
                _initialisations.CouleurLissage_G(12, 8) = 85
                _initialisations.CouleurLissage_B(12, 8) = 0
                _initialisations.CouleurLissage_R(12, 9) = 240
                _initialisations.CouleurLissage_G(12, 9) = 0
                _initialisations.CouleurLissage_B(12, 9) = 0
                _initialisations.CouleurLissage_R(12, 10) = 191
                _initialisations.CouleurLissage_G(12, 10) = 0
                _initialisations.CouleurLissage_B(12, 10) = 0
                _initialisations.CouleurLissage_R(12, 11) = 115
                _initialisations.CouleurLissage_G(12, 11) = 0
                _initialisations.CouleurLissage_B(12, 11) = 0
                _initialisations.CouleurLissage_R(12, 12) = 70
                _initialisations.CouleurLissage_G(12, 12) = 0
                _initialisations.CouleurLissage_B(12, 12) = 0

            ' Row 11 is row 12 without 255,102,0, so green steps from 127 at slot 6 to 85 at slot
            ' 7.
            Case 11
                ' Classes 1 and 2 keep green at 255 and classes 3 to 7 hold five greens. Classes 8
                ' to 11 are the reds 240, 191, 115 and 70.
                _initialisations.CouleurLissage_R(11, 1) = 255
                _initialisations.CouleurLissage_G(11, 1) = 255
                _initialisations.CouleurLissage_B(11, 1) = 179
                _initialisations.CouleurLissage_R(11, 2) = 255
                _initialisations.CouleurLissage_G(11, 2) = 255
                _initialisations.CouleurLissage_B(11, 2) = 102
                _initialisations.CouleurLissage_R(11, 3) = 255
                _initialisations.CouleurLissage_G(11, 3) = 230
                _initialisations.CouleurLissage_B(11, 3) = 0
                ' 255,204,0 at slot 4 is the shade row 10 leaves out, and slots 1 to 3 are shared
                ' with row 10. This is the smallest row from 7 upward that contains it.
                _initialisations.CouleurLissage_R(11, 4) = 255
                _initialisations.CouleurLissage_G(11, 4) = 204
                _initialisations.CouleurLissage_B(11, 4) = 0
                _initialisations.CouleurLissage_R(11, 5) = 255
                _initialisations.CouleurLissage_G(11, 5) = 179
                _initialisations.CouleurLissage_B(11, 5) = 0
                _initialisations.CouleurLissage_R(11, 6) = 255
                _initialisations.CouleurLissage_G(11, 6) = 127
                _initialisations.CouleurLissage_B(11, 6) = 0
                _initialisations.CouleurLissage_R(11, 7) = 255
                _initialisations.CouleurLissage_G(11, 7) = 85
                _initialisations.CouleurLissage_B(11, 7) = 0
                _initialisations.CouleurLissage_R(11, 8) = 240
                _initialisations.CouleurLissage_G(11, 8) = 0
                _initialisations.CouleurLissage_B(11, 8) = 0
                _initialisations.CouleurLissage_R(11, 9) = 191
                _initialisations.CouleurLissage_G(11, 9) = 0
                _initialisations.CouleurLissage_B(11, 9) = 0
                _initialisations.CouleurLissage_R(11, 10) = 115
                _initialisations.CouleurLissage_G(11, 10) = 0
                _initialisations.CouleurLissage_B(11, 10) = 0
                _initialisations.CouleurLissage_R(11, 11) = 70
                _initialisations.CouleurLissage_G(11, 11) = 0
                _initialisations.CouleurLissage_B(11, 11) = 0

            ' Row 10 is row 11 without 255,204,0, so green steps from 230 at slot 3 to 179 at slot
            ' 4.
            Case 10
                ' Classes 1 and 2 keep green at 255 and classes 3 to 6 hold greens of 230, 179,
                ' 127 and 85. Classes 7 to 10 are the four reds 240, 191, 115 and 70, which every
                ' row from 9 to 20 also contains.
                _initialisations.CouleurLissage_R(10, 1) = 255
                _initialisations.CouleurLissage_G(10, 1) = 255
                _initialisations.CouleurLissage_B(10, 1) = 179
                _initialisations.CouleurLissage_R(10, 2) = 255
                _initialisations.CouleurLissage_G(10, 2) = 255
                _initialisations.CouleurLissage_B(10, 2) = 102
                _initialisations.CouleurLissage_R(10, 3) = 255
                _initialisations.CouleurLissage_G(10, 3) = 230
                _initialisations.CouleurLissage_B(10, 3) = 0
                _initialisations.CouleurLissage_R(10, 4) = 255
                _initialisations.CouleurLissage_G(10, 4) = 179
                _initialisations.CouleurLissage_B(10, 4) = 0
                _initialisations.CouleurLissage_R(10, 5) = 255
                _initialisations.CouleurLissage_G(10, 5) = 127
                _initialisations.CouleurLissage_B(10, 5) = 0
                ' 255,85,0 at slot 6 is the shade row 9 leaves out, and slots 1 to 5 are shared
                ' with row 9.
                _initialisations.CouleurLissage_R(10, 6) = 255
                _initialisations.CouleurLissage_G(10, 6) = 85
                _initialisations.CouleurLissage_B(10, 6) = 0
                _initialisations.CouleurLissage_R(10, 7) = 240
                _initialisations.CouleurLissage_G(10, 7) = 0
                _initialisations.CouleurLissage_B(10, 7) = 0
                _initialisations.CouleurLissage_R(10, 8) = 191
                _initialisations.CouleurLissage_G(10, 8) = 0
                _initialisations.CouleurLissage_B(10, 8) = 0
                _initialisations.CouleurLissage_R(10, 9) = 115
                _initialisations.CouleurLissage_G(10, 9) = 0
                _initialisations.CouleurLissage_B(10, 9) = 0
                _initialisations.CouleurLissage_R(10, 10) = 70
                _initialisations.CouleurLissage_G(10, 10) = 0
                _initialisations.CouleurLissage_B(10, 10) = 0

            ' Row 9 is row 10 without 255,85,0, so the orange 255,127,0 at slot 5 is followed
            ' directly by 240,0,0.
            Case 9
                ' Classes 1 and 2 keep green at 255, classes 3 to 5 hold greens of 230, 179 and
                ' 127, and classes 6 to 9 are reds. Rows 7, 8 and 9 share slots 1 to 7 exactly and
                ' differ only in how many reds follow.
                _initialisations.CouleurLissage_R(9, 1) = 255
                _initialisations.CouleurLissage_G(9, 1) = 255
                _initialisations.CouleurLissage_B(9, 1) = 179
                _initialisations.CouleurLissage_R(9, 2) = 255
                _initialisations.CouleurLissage_G(9, 2) = 255
                _initialisations.CouleurLissage_B(9, 2) = 102
                _initialisations.CouleurLissage_R(9, 3) = 255
                _initialisations.CouleurLissage_G(9, 3) = 230
                _initialisations.CouleurLissage_B(9, 3) = 0
                _initialisations.CouleurLissage_R(9, 4) = 255
                _initialisations.CouleurLissage_G(9, 4) = 179
                _initialisations.CouleurLissage_B(9, 4) = 0
                _initialisations.CouleurLissage_R(9, 5) = 255
                _initialisations.CouleurLissage_G(9, 5) = 127
                _initialisations.CouleurLissage_B(9, 5) = 0
                _initialisations.CouleurLissage_R(9, 6) = 240
                _initialisations.CouleurLissage_G(9, 6) = 0
                _initialisations.CouleurLissage_B(9, 6) = 0
                _initialisations.CouleurLissage_R(9, 7) = 191
                _initialisations.CouleurLissage_G(9, 7) = 0
                _initialisations.CouleurLissage_B(9, 7) = 0
                _initialisations.CouleurLissage_R(9, 8) = 115
                _initialisations.CouleurLissage_G(9, 8) = 0
                _initialisations.CouleurLissage_B(9, 8) = 0
                ' 70,0,0 at slot 9 is the shade row 8 leaves out, and this is the smallest row
                ' that ends on it.
                _initialisations.CouleurLissage_R(9, 9) = 70
                _initialisations.CouleurLissage_G(9, 9) = 0
                _initialisations.CouleurLissage_B(9, 9) = 0

            ' Row 8 is row 9 without its last shade 70,0,0, so its darkest class is 115,0,0.
            Case 8
                ' Classes 1 and 2 keep green at 255 and classes 3 to 5 hold greens of 230, 179 and
                ' 127. Classes 6 to 8 step red down by 49 and then by 76, from 240 to 191 to 115.
                _initialisations.CouleurLissage_R(8, 1) = 255
                _initialisations.CouleurLissage_G(8, 1) = 255
                _initialisations.CouleurLissage_B(8, 1) = 179
                _initialisations.CouleurLissage_R(8, 2) = 255
                _initialisations.CouleurLissage_G(8, 2) = 255
                _initialisations.CouleurLissage_B(8, 2) = 102
                _initialisations.CouleurLissage_R(8, 3) = 255
                _initialisations.CouleurLissage_G(8, 3) = 230
                _initialisations.CouleurLissage_B(8, 3) = 0
                _initialisations.CouleurLissage_R(8, 4) = 255
                _initialisations.CouleurLissage_G(8, 4) = 179
                _initialisations.CouleurLissage_B(8, 4) = 0
                _initialisations.CouleurLissage_R(8, 5) = 255
                _initialisations.CouleurLissage_G(8, 5) = 127
                _initialisations.CouleurLissage_B(8, 5) = 0
                _initialisations.CouleurLissage_R(8, 6) = 240
                _initialisations.CouleurLissage_G(8, 6) = 0
                _initialisations.CouleurLissage_B(8, 6) = 0
                _initialisations.CouleurLissage_R(8, 7) = 191
                _initialisations.CouleurLissage_G(8, 7) = 0
                _initialisations.CouleurLissage_B(8, 7) = 0
                ' 115,0,0 at slot 8 is the shade row 7 leaves out, and this is the smallest row
                ' that contains it.
                _initialisations.CouleurLissage_R(8, 8) = 115
                _initialisations.CouleurLissage_G(8, 8) = 0
                _initialisations.CouleurLissage_B(8, 8) = 0

            ' Row 7 is row 8 without 115,0,0, so its darkest class is 191,0,0.
            Case 7
                ' This is the smallest row in the nested run from 7 to 20. Every one of its seven
                ' shades appears in all the larger rows.
                _initialisations.CouleurLissage_R(7, 1) = 255
                _initialisations.CouleurLissage_G(7, 1) = 255
                _initialisations.CouleurLissage_B(7, 1) = 179
                _initialisations.CouleurLissage_R(7, 2) = 255
                _initialisations.CouleurLissage_G(7, 2) = 255
                _initialisations.CouleurLissage_B(7, 2) = 102
                _initialisations.CouleurLissage_R(7, 3) = 255
                _initialisations.CouleurLissage_G(7, 3) = 230
                _initialisations.CouleurLissage_B(7, 3) = 0
                _initialisations.CouleurLissage_R(7, 4) = 255
                _initialisations.CouleurLissage_G(7, 4) = 179
                _initialisations.CouleurLissage_B(7, 4) = 0
                _initialisations.CouleurLissage_R(7, 5) = 255
                _initialisations.CouleurLissage_G(7, 5) = 127
                _initialisations.CouleurLissage_B(7, 5) = 0
                _initialisations.CouleurLissage_R(7, 6) = 240
                _initialisations.CouleurLissage_G(7, 6) = 0
                _initialisations.CouleurLissage_B(7, 6) = 0
                ' 191,0,0 ends row 7 as it ends row 6, so the darkest class has the same colour
                ' for counts 6 and 7.
                _initialisations.CouleurLissage_R(7, 7) = 191
                _initialisations.CouleurLissage_G(7, 7) = 0
                _initialisations.CouleurLissage_B(7, 7) = 0

            ' Row 6 is not taken from row 7. It uses blue 110 at slot 2, green 204 and 127 for the
            ' oranges, and a full red 255,0,0 at slot 5 that no larger row contains.
            Case 6
                ' 255,255,110 and 255,204,0 occur together in every row from 3 to 6. Rows 7 to 10
                ' have neither, and a blue of 110 never occurs above row 6.
                _initialisations.CouleurLissage_R(6, 1) = 255
                _initialisations.CouleurLissage_G(6, 1) = 255
                _initialisations.CouleurLissage_B(6, 1) = 179
                _initialisations.CouleurLissage_R(6, 2) = 255
                _initialisations.CouleurLissage_G(6, 2) = 255
                _initialisations.CouleurLissage_B(6, 2) = 110
                _initialisations.CouleurLissage_R(6, 3) = 255
                _initialisations.CouleurLissage_G(6, 3) = 204
                _initialisations.CouleurLissage_B(6, 3) = 0
                _initialisations.CouleurLissage_R(6, 4) = 255
                _initialisations.CouleurLissage_G(6, 4) = 127
                _initialisations.CouleurLissage_B(6, 4) = 0
                ' 255,0,0 is the only class in any row with red at 255 and both green and blue at
                ' 0. In this row red starts to fall only at slot 6, after green is already 0.
                _initialisations.CouleurLissage_R(6, 5) = 255
                _initialisations.CouleurLissage_G(6, 5) = 0
                _initialisations.CouleurLissage_B(6, 5) = 0
                _initialisations.CouleurLissage_R(6, 6) = 191
                _initialisations.CouleurLissage_G(6, 6) = 0
                _initialisations.CouleurLissage_B(6, 6) = 0

            ' Row 5 shares slots 1 to 4 with row 6 and ends on 240,0,0 in place of 255,0,0 and
            ' 191,0,0.
            Case 5
                ' Classes 1 and 2 keep green at 255 and classes 3 and 4 keep red at 255. Class 5
                ' is the only pure red.
                _initialisations.CouleurLissage_R(5, 1) = 255
                _initialisations.CouleurLissage_G(5, 1) = 255
                _initialisations.CouleurLissage_B(5, 1) = 179
                _initialisations.CouleurLissage_R(5, 2) = 255
                _initialisations.CouleurLissage_G(5, 2) = 255
                _initialisations.CouleurLissage_B(5, 2) = 110
                _initialisations.CouleurLissage_R(5, 3) = 255
                _initialisations.CouleurLissage_G(5, 3) = 204
                _initialisations.CouleurLissage_B(5, 3) = 0
                _initialisations.CouleurLissage_R(5, 4) = 255
                _initialisations.CouleurLissage_G(5, 4) = 127
                _initialisations.CouleurLissage_B(5, 4) = 0
                ' Row 4 is this row minus slot 1, so slot k of row 4 equals slot k+1 here. 240,0,0
                ' moves from slot 5 here to slot 4 there.
                _initialisations.CouleurLissage_R(5, 5) = 240
                _initialisations.CouleurLissage_G(5, 5) = 0
                _initialisations.CouleurLissage_B(5, 5) = 0

            ' Row 4 is row 5 without 255,255,179, so its palest class already has blue at 110.
            Case 4
                ' Class 1 here starts at a blue of 110, so it is a stronger yellow than class 1 of
                ' rows 5 to 20, whose blue is 179 or 217.
                _initialisations.CouleurLissage_R(4, 1) = 255
                _initialisations.CouleurLissage_G(4, 1) = 255
                _initialisations.CouleurLissage_B(4, 1) = 110
                _initialisations.CouleurLissage_R(4, 2) = 255
                _initialisations.CouleurLissage_G(4, 2) = 204
                _initialisations.CouleurLissage_B(4, 2) = 0
                ' 255,127,0 at slot 3 is the shade row 3 leaves out. Slots 1 and 2 match row 3,
                ' and 240,0,0 moves from slot 4 here to slot 3 there.
                _initialisations.CouleurLissage_R(4, 3) = 255
                _initialisations.CouleurLissage_G(4, 3) = 127
                _initialisations.CouleurLissage_B(4, 3) = 0
                _initialisations.CouleurLissage_R(4, 4) = 240
                _initialisations.CouleurLissage_G(4, 4) = 0
                _initialisations.CouleurLissage_B(4, 4) = 0

            ' Row 3 is row 4 without 255,127,0, so it goes from 255,204,0 straight to 240,0,0.
            Case 3
                ' Three classes give one yellow, one orange and one red. Green falls through 255,
                ' 204 and 0 across slots 1 to 3, while blue is already 0 from slot 2.
                _initialisations.CouleurLissage_R(3, 1) = 255
                _initialisations.CouleurLissage_G(3, 1) = 255
                _initialisations.CouleurLissage_B(3, 1) = 110
                _initialisations.CouleurLissage_R(3, 2) = 255
                _initialisations.CouleurLissage_G(3, 2) = 204
                _initialisations.CouleurLissage_B(3, 2) = 0
                ' Row 3 is the smallest row that ends on 240,0,0, since rows 2 and 1 do not
                ' contain that shade.
                _initialisations.CouleurLissage_R(3, 3) = 240
                _initialisations.CouleurLissage_G(3, 3) = 0
                _initialisations.CouleurLissage_B(3, 3) = 0

            ' Both shades here also appear in row 20 (slots 5 and 13). Red stays 255 in both, and
            ' only green changes, from 255 to 26.
            Case 2
                ' Class 1 here is full yellow with blue at 0, unlike class 1 of rows 3 to 20,
                ' whose blue is at least 110.
                _initialisations.CouleurLissage_R(2, 1) = 255
                _initialisations.CouleurLissage_G(2, 1) = 255
                _initialisations.CouleurLissage_B(2, 1) = 0
                ' Green drops by 229 from class 1 to class 2, the largest green step between
                ' neighbouring classes in any row.
                _initialisations.CouleurLissage_R(2, 2) = 255
                _initialisations.CouleurLissage_G(2, 2) = 26
                _initialisations.CouleurLissage_B(2, 2) = 0

            ' A single class gets 255,26,0, the same as the darker class of row 2. Together with
            ' the white base slot, the map then shows two colours.
            Case 1
                ' Row 1 keeps the darker of row 2's two classes, so its slot 1 equals slot 2 of
                ' row 2 rather than slot 1.
                _initialisations.CouleurLissage_R(1, 1) = 255
                _initialisations.CouleurLissage_G(1, 1) = 26
                _initialisations.CouleurLissage_B(1, 1) = 0
        End Select

    End Sub

End Module
