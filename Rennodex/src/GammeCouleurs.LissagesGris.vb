' Fills one row of the grey palette held in the shared arrays CouleurLissage_R, CouleurLissage_G
' and CouleurLissage_B, indexed by shade count first and slot second. The single Sub picks the
' count from TypeCarteEnCours: the types "Lissages" and "Huff" read one of two spinners on Fform1,
' and every other type reads Nclas. It writes white into slot 0 of that row, then a fixed table of
' greys into slots 1 to count for counts 1 to 20. Nothing is returned, so code that draws with
' these colours sees the new values only after this call, and only in the row with the same count.
Partial Module GAMMES_COULEURS

#Region "Couleurs"

    ''' <summary>
    ''' Fills one row of the grey palette: for count i, slots (i, 0) to (i, i) of CouleurLissage_R,
    ''' CouleurLissage_G and CouleurLissage_B, which is i + 1 shades in all. The three channels
    ''' always get the same value, so every shade is a neutral grey. Within a row the value strictly
    ''' falls from 255 at slot 0 to the darkest tone at slot i, so a higher slot is always darker.
    ''' All values lie in 0 to 255, the range of one RGB channel.
    ''' </summary>
    Sub CouleurLissagesGris()

        ' i is both the number of shades and the first index into the palette arrays.
        Dim i As Integer

        ' Only the two map types in the first Case take the count from the form. Every other type
        ' uses the class count Nclas, so changing Nclas alone does not alter the palette for those
        ' two types.
        Select Case TypeCarteEnCours
            ' The match is on these exact strings under the project's Option Compare setting. With
            ' the default binary comparison, a value that differs only in letter case, such as
            ' "huff", falls to Case Else and takes its count from Nclas instead of a spinner.
            Case "Lissages", "Huff"
                ' The enabled state of the group box, not whether it is visible, decides which
                ' spinner supplies the count for smoothed and gravity-model maps.
                If Fform1.GroupBox38.Enabled Then
                    ' Value is a Decimal and is narrowed to Integer on this assignment, so a
                    ' fractional setting would be rounded, with halves going to the even
                    ' neighbour. A full palette comes out only when the spinner holds a whole
                    ' number from 1 to 20.
                    i = Fform1.NumericUpDown22.Value
                Else
                    ' When the group box is disabled the count comes from this spinner instead,
                    ' with the same Decimal to Integer narrowing.
                    i = Fform1.NumericUpDown5.Value
                End If
            ' Case Else covers every other value of TypeCarteEnCours, including one that names no
            ' known map type. A misspelt type name therefore switches the count source to Nclas
            ' without raising any error.
            Case Else
                ' Nclas is assigned to the Integer i. If Nclas has a wider numeric type, a value
                ' beyond the Integer range throws OverflowException here, before any palette slot
                ' is written. Example: for any other map type with Nclas = 5, row 5 becomes 255,
                ' 235, 215, 190, 150 and 100.
                i = Nclas
        End Select
        ' The white slot at index 0 is written before the count is checked against 1 to 20, so i
        ' must already be a valid first index of all three arrays. Every count, including 1, gets
        ' its white here rather than in its own Case, which is why each Case block starts at slot
        ' 1. Example: for i = 3 the finished row reads 255, 210, 170, 120.
        CouleurLissage_R(i, 0) = 255
        ' If i lies outside the first dimension of the arrays, or is negative, the red write above
        ' throws IndexOutOfRangeException first. No channel of any slot is changed, and this green
        ' write never runs.
        CouleurLissage_G(i, 0) = 255
        ' The green and blue arrays must also accept index (i, 0). If one of them were smaller
        ' than the red array, this write would throw after the red slot, or the red and green
        ' slots, had already been set to white.
        CouleurLissage_B(i, 0) = 255

        ' A count outside 1 to 20, such as 0 or 25, matches no Case, so only slot (i, 0) changes
        ' and the rest of that row keeps whatever it held before. Only row i is ever written. Rows
        ' for other counts, and slots above i in this row, keep the values from any earlier call.
        Select Case i
            ' Twenty shades: steps of 5 from 250 down to 225, then 215 and 210, then steps of 10
            ' from 200 to 120, then 100 and 80, ending on black.
            Case 20

                ' Slot 1 is the lightest non-white shade. Here it is only 5 below the white of
                ' slot 0.
                CouleurLissage_R(20, 1) = 250
                ' Green and blue repeat red in every triplet below. Editing one channel of a slot
                ' without the other two would turn that shade into a tinted colour instead of a
                ' grey.
                CouleurLissage_G(20, 1) = 250
                CouleurLissage_B(20, 1) = 250

                ' Slots 2 to 6 keep the 5-level step: 245, 240, 235, 230 and 225. The six lightest
                ' non-white shades therefore span only 25 levels, from 250 to 225.
                CouleurLissage_R(20, 2) = 245
                CouleurLissage_G(20, 2) = 245
                CouleurLissage_B(20, 2) = 245

                CouleurLissage_R(20, 3) = 240
                CouleurLissage_G(20, 3) = 240
                CouleurLissage_B(20, 3) = 240

                CouleurLissage_R(20, 4) = 235
                CouleurLissage_G(20, 4) = 235
                CouleurLissage_B(20, 4) = 235

                CouleurLissage_R(20, 5) = 230
                CouleurLissage_G(20, 5) = 230
                CouleurLissage_B(20, 5) = 230

                CouleurLissage_R(20, 6) = 225
                CouleurLissage_G(20, 6) = 225
                CouleurLissage_B(20, 6) = 225

                ' Slot 7 breaks the 5-level step with a drop of 10, from 225 to 215. Slot 8 then
                ' returns to a 5-level step at 210, the last one in this row.
                CouleurLissage_R(20, 7) = 215
                CouleurLissage_G(20, 7) = 215
                CouleurLissage_B(20, 7) = 215

                CouleurLissage_R(20, 8) = 210
                CouleurLissage_G(20, 8) = 210
                CouleurLissage_B(20, 8) = 210

                ' Every step from slot 9 at 200 to slot 17 at 120 is 10 wide, which spreads nine
                ' slots over the 80 levels between them.
                CouleurLissage_R(20, 9) = 200
                CouleurLissage_G(20, 9) = 200
                CouleurLissage_B(20, 9) = 200

                ' Slot 10, halfway along the twenty slots, is 190. Fourteen of the 20 non-white
                ' slots are 150 or lighter, so most shades of this row fall in the light half of
                ' the channel range.
                CouleurLissage_R(20, 10) = 190
                CouleurLissage_G(20, 10) = 190
                CouleurLissage_B(20, 10) = 190

                CouleurLissage_R(20, 11) = 180
                CouleurLissage_G(20, 11) = 180
                CouleurLissage_B(20, 11) = 180

                CouleurLissage_R(20, 12) = 170
                CouleurLissage_G(20, 12) = 170
                CouleurLissage_B(20, 12) = 170

                CouleurLissage_R(20, 13) = 160
                CouleurLissage_G(20, 13) = 160
                CouleurLissage_B(20, 13) = 160

                CouleurLissage_R(20, 14) = 150
                CouleurLissage_G(20, 14) = 150
                CouleurLissage_B(20, 14) = 150

                CouleurLissage_R(20, 15) = 140
                CouleurLissage_G(20, 15) = 140
                CouleurLissage_B(20, 15) = 140

                CouleurLissage_R(20, 16) = 130
                CouleurLissage_G(20, 16) = 130
                CouleurLissage_B(20, 16) = 130

                CouleurLissage_R(20, 17) = 120
                CouleurLissage_G(20, 17) = 120
                CouleurLissage_B(20, 17) = 120

                ' Below 120 the steps double to 20: from 120 to 100 at slot 18, then from 100 to
                ' 80 at slot 19.
                CouleurLissage_R(20, 18) = 100
                CouleurLissage_G(20, 18) = 100
                CouleurLissage_B(20, 18) = 100

                CouleurLissage_R(20, 19) = 80
                CouleurLissage_G(20, 19) = 80
                CouleurLissage_B(20, 19) = 80

                ' Counts from 15 to 20 end on 0, pure black. Counts 7 to 14 end on 80, counts 4 to
                ' 6 on 100, and counts 2 and 3 on 120. A single shade is 180.
                CouleurLissage_R(20, 20) = 0
                ' The final drop, from 80 to 0, is the widest gap of this row. It is sixteen times
                ' the 5-level steps at the light end.
                CouleurLissage_G(20, 20) = 0
                CouleurLissage_B(20, 20) = 0
            ' Nineteen shades: the twenty-shade row without its 80 step, so 100 is followed
            ' directly by black.
            Case 19
                ' Slots 1 to 18 of this row equal the same slots of the twenty-shade row. When the
                ' count moves between 19 and 20, each class up to slot 18 keeps its grey, and only
                ' slot 19 differs: 0 here against 80 there.
                CouleurLissage_R(19, 1) = 250
                CouleurLissage_G(19, 1) = 250
                CouleurLissage_B(19, 1) = 250

                CouleurLissage_R(19, 2) = 245
                CouleurLissage_G(19, 2) = 245
                CouleurLissage_B(19, 2) = 245

                CouleurLissage_R(19, 3) = 240
                CouleurLissage_G(19, 3) = 240
                CouleurLissage_B(19, 3) = 240

                CouleurLissage_R(19, 4) = 235
                CouleurLissage_G(19, 4) = 235
                CouleurLissage_B(19, 4) = 235

                CouleurLissage_R(19, 5) = 230
                CouleurLissage_G(19, 5) = 230
                CouleurLissage_B(19, 5) = 230

                CouleurLissage_R(19, 6) = 225
                CouleurLissage_G(19, 6) = 225
                CouleurLissage_B(19, 6) = 225

                CouleurLissage_R(19, 7) = 215
                CouleurLissage_G(19, 7) = 215
                CouleurLissage_B(19, 7) = 215

                CouleurLissage_R(19, 8) = 210
                CouleurLissage_G(19, 8) = 210
                CouleurLissage_B(19, 8) = 210

                ' As in the twenty-shade row, the 10-level steps run from slot 9 at 200 down to
                ' slot 17 at 120.
                CouleurLissage_R(19, 9) = 200
                CouleurLissage_G(19, 9) = 200
                CouleurLissage_B(19, 9) = 200

                CouleurLissage_R(19, 10) = 190
                CouleurLissage_G(19, 10) = 190
                CouleurLissage_B(19, 10) = 190

                CouleurLissage_R(19, 11) = 180
                CouleurLissage_G(19, 11) = 180
                CouleurLissage_B(19, 11) = 180

                CouleurLissage_R(19, 12) = 170
                CouleurLissage_G(19, 12) = 170
                CouleurLissage_B(19, 12) = 170

                CouleurLissage_R(19, 13) = 160
                CouleurLissage_G(19, 13) = 160
                CouleurLissage_B(19, 13) = 160

                CouleurLissage_R(19, 14) = 150
                CouleurLissage_G(19, 14) = 150
                CouleurLissage_B(19, 14) = 150

                CouleurLissage_R(19, 15) = 140
                CouleurLissage_G(19, 15) = 140
                CouleurLissage_B(19, 15) = 140

                CouleurLissage_R(19, 16) = 130
                CouleurLissage_G(19, 16) = 130
                CouleurLissage_B(19, 16) = 130

                CouleurLissage_R(19, 17) = 120
                CouleurLissage_G(19, 17) = 120
                CouleurLissage_B(19, 17) = 120

                CouleurLissage_R(19, 18) = 100
                CouleurLissage_G(19, 18) = 100
                CouleurLissage_B(19, 18) = 100

                ' The gap from slot 18 to slot 19 is 100, from 100 straight to black. No
                ' neighbouring pair in any row of the table is further apart; the next widest is
                ' the 90 of the two-shade row.
                CouleurLissage_R(19, 19) = 0
                CouleurLissage_G(19, 19) = 0
                CouleurLissage_B(19, 19) = 0
            ' Eighteen shades: as nineteen without the 150 step, so 160 is followed by 140.
            Case 18
                ' Slots 1 to 13 match the nineteen-shade row and end on 160. From slot 14 on, each
                ' value is the one that row holds one slot later, so the class at slot 14 gets 140
                ' here but 150 with nineteen shades.
                CouleurLissage_R(18, 1) = 250
                CouleurLissage_G(18, 1) = 250
                CouleurLissage_B(18, 1) = 250

                CouleurLissage_R(18, 2) = 245
                CouleurLissage_G(18, 2) = 245
                CouleurLissage_B(18, 2) = 245

                CouleurLissage_R(18, 3) = 240
                CouleurLissage_G(18, 3) = 240
                CouleurLissage_B(18, 3) = 240

                CouleurLissage_R(18, 4) = 235
                CouleurLissage_G(18, 4) = 235
                CouleurLissage_B(18, 4) = 235

                CouleurLissage_R(18, 5) = 230
                CouleurLissage_G(18, 5) = 230
                CouleurLissage_B(18, 5) = 230

                CouleurLissage_R(18, 6) = 225
                CouleurLissage_G(18, 6) = 225
                CouleurLissage_B(18, 6) = 225

                CouleurLissage_R(18, 7) = 215
                CouleurLissage_G(18, 7) = 215
                CouleurLissage_B(18, 7) = 215

                CouleurLissage_R(18, 8) = 210
                CouleurLissage_G(18, 8) = 210
                CouleurLissage_B(18, 8) = 210

                CouleurLissage_R(18, 9) = 200
                CouleurLissage_G(18, 9) = 200
                CouleurLissage_B(18, 9) = 200

                CouleurLissage_R(18, 10) = 190
                CouleurLissage_G(18, 10) = 190
                CouleurLissage_B(18, 10) = 190

                CouleurLissage_R(18, 11) = 180
                CouleurLissage_G(18, 11) = 180
                CouleurLissage_B(18, 11) = 180

                CouleurLissage_R(18, 12) = 170
                CouleurLissage_G(18, 12) = 170
                CouleurLissage_B(18, 12) = 170

                ' Slot 13 at 160 is followed by 140 at slot 14. This is the only 20-level step
                ' above 120 in this row.
                CouleurLissage_R(18, 13) = 160
                CouleurLissage_G(18, 13) = 160
                CouleurLissage_B(18, 13) = 160

                CouleurLissage_R(18, 14) = 140
                CouleurLissage_G(18, 14) = 140
                CouleurLissage_B(18, 14) = 140

                CouleurLissage_R(18, 15) = 130
                CouleurLissage_G(18, 15) = 130
                CouleurLissage_B(18, 15) = 130

                CouleurLissage_R(18, 16) = 120
                CouleurLissage_G(18, 16) = 120
                CouleurLissage_B(18, 16) = 120

                CouleurLissage_R(18, 17) = 100
                CouleurLissage_G(18, 17) = 100
                CouleurLissage_B(18, 17) = 100

                ' Slot 18 is black, so the two darkest shades here, 100 and 0, are the same as in
                ' each row from 15 to 19.
                CouleurLissage_R(18, 18) = 0
                CouleurLissage_G(18, 18) = 0
                CouleurLissage_B(18, 18) = 0
            ' Seventeen shades: the lightest grey becomes 245 instead of 250. The remaining values
            ' match eighteen, shifted down one slot.
            Case 17
                ' With 245 in slot 1, the step from white widens to 10. Example of the one-slot
                ' shift: slot 10 is 180 here and 190 in the eighteen-shade row.
                CouleurLissage_R(17, 1) = 245
                CouleurLissage_G(17, 1) = 245
                CouleurLissage_B(17, 1) = 245

                CouleurLissage_R(17, 2) = 240
                CouleurLissage_G(17, 2) = 240
                CouleurLissage_B(17, 2) = 240

                CouleurLissage_R(17, 3) = 235
                CouleurLissage_G(17, 3) = 235
                CouleurLissage_B(17, 3) = 235

                CouleurLissage_R(17, 4) = 230
                CouleurLissage_G(17, 4) = 230
                CouleurLissage_B(17, 4) = 230

                CouleurLissage_R(17, 5) = 225
                CouleurLissage_G(17, 5) = 225
                CouleurLissage_B(17, 5) = 225

                ' Slot 6 drops 10, from 225 to 215. Slot 7 at 210 is the last 5-level step before
                ' the 10-level run down to 160.
                CouleurLissage_R(17, 6) = 215
                CouleurLissage_G(17, 6) = 215
                CouleurLissage_B(17, 6) = 215

                CouleurLissage_R(17, 7) = 210
                CouleurLissage_G(17, 7) = 210
                CouleurLissage_B(17, 7) = 210

                CouleurLissage_R(17, 8) = 200
                CouleurLissage_G(17, 8) = 200
                CouleurLissage_B(17, 8) = 200

                CouleurLissage_R(17, 9) = 190
                CouleurLissage_G(17, 9) = 190
                CouleurLissage_B(17, 9) = 190

                CouleurLissage_R(17, 10) = 180
                CouleurLissage_G(17, 10) = 180
                CouleurLissage_B(17, 10) = 180

                CouleurLissage_R(17, 11) = 170
                CouleurLissage_G(17, 11) = 170
                CouleurLissage_B(17, 11) = 170

                CouleurLissage_R(17, 12) = 160
                CouleurLissage_G(17, 12) = 160
                CouleurLissage_B(17, 12) = 160

                CouleurLissage_R(17, 13) = 140
                CouleurLissage_G(17, 13) = 140
                CouleurLissage_B(17, 13) = 140

                CouleurLissage_R(17, 14) = 130
                CouleurLissage_G(17, 14) = 130
                CouleurLissage_B(17, 14) = 130

                CouleurLissage_R(17, 15) = 120
                CouleurLissage_G(17, 15) = 120
                CouleurLissage_B(17, 15) = 120

                CouleurLissage_R(17, 16) = 100
                CouleurLissage_G(17, 16) = 100
                CouleurLissage_B(17, 16) = 100

                ' Slot 17 at 0 leaves a drop of 100 from slot 16, the same final gap as in rows 15
                ' to 19.
                CouleurLissage_R(17, 17) = 0
                CouleurLissage_G(17, 17) = 0
                CouleurLissage_B(17, 17) = 0
            ' Sixteen shades: as seventeen without 235, so 240 is followed by 230.
            Case 16
                ' Slots 1 and 2 match the seventeen-shade row. From slot 3 on, each value equals
                ' slot k + 1 of that row, so slot 3 is 230 here against 235 there.
                CouleurLissage_R(16, 1) = 245
                CouleurLissage_G(16, 1) = 245
                CouleurLissage_B(16, 1) = 245

                CouleurLissage_R(16, 2) = 240
                CouleurLissage_G(16, 2) = 240
                CouleurLissage_B(16, 2) = 240

                ' Below 245 this row alternates 5-level and 10-level steps: 240, 230, 225, 215,
                ' 210 and 200. The even 10-level steps then take over down to 160.
                CouleurLissage_R(16, 3) = 230
                CouleurLissage_G(16, 3) = 230
                CouleurLissage_B(16, 3) = 230

                CouleurLissage_R(16, 4) = 225
                CouleurLissage_G(16, 4) = 225
                CouleurLissage_B(16, 4) = 225

                CouleurLissage_R(16, 5) = 215
                CouleurLissage_G(16, 5) = 215
                CouleurLissage_B(16, 5) = 215

                CouleurLissage_R(16, 6) = 210
                CouleurLissage_G(16, 6) = 210
                CouleurLissage_B(16, 6) = 210

                CouleurLissage_R(16, 7) = 200
                CouleurLissage_G(16, 7) = 200
                CouleurLissage_B(16, 7) = 200

                CouleurLissage_R(16, 8) = 190
                CouleurLissage_G(16, 8) = 190
                CouleurLissage_B(16, 8) = 190

                CouleurLissage_R(16, 9) = 180
                CouleurLissage_G(16, 9) = 180
                CouleurLissage_B(16, 9) = 180

                CouleurLissage_R(16, 10) = 170
                CouleurLissage_G(16, 10) = 170
                CouleurLissage_B(16, 10) = 170

                CouleurLissage_R(16, 11) = 160
                CouleurLissage_G(16, 11) = 160
                CouleurLissage_B(16, 11) = 160

                CouleurLissage_R(16, 12) = 140
                CouleurLissage_G(16, 12) = 140
                CouleurLissage_B(16, 12) = 140

                CouleurLissage_R(16, 13) = 130
                CouleurLissage_G(16, 13) = 130
                CouleurLissage_B(16, 13) = 130

                CouleurLissage_R(16, 14) = 120
                CouleurLissage_G(16, 14) = 120
                CouleurLissage_B(16, 14) = 120

                CouleurLissage_R(16, 15) = 100
                CouleurLissage_G(16, 15) = 100
                CouleurLissage_B(16, 15) = 100

                ' Black at slot 16 keeps the final 100-level drop from 100 to 0.
                CouleurLissage_R(16, 16) = 0
                CouleurLissage_G(16, 16) = 0
                CouleurLissage_B(16, 16) = 0
            ' Fifteen shades: as sixteen without 170, leaving a gap of 20 from 180 to 160.
            Case 15
                ' Slots 1 to 9 match the sixteen-shade row and end on 180. From slot 10 each value
                ' is slot k + 1 of that row, so slot 10 is 160 here and 170 there.
                CouleurLissage_R(15, 1) = 245
                CouleurLissage_G(15, 1) = 245
                CouleurLissage_B(15, 1) = 245

                CouleurLissage_R(15, 2) = 240
                CouleurLissage_G(15, 2) = 240
                CouleurLissage_B(15, 2) = 240

                CouleurLissage_R(15, 3) = 230
                CouleurLissage_G(15, 3) = 230
                CouleurLissage_B(15, 3) = 230

                CouleurLissage_R(15, 4) = 225
                CouleurLissage_G(15, 4) = 225
                CouleurLissage_B(15, 4) = 225

                CouleurLissage_R(15, 5) = 215
                CouleurLissage_G(15, 5) = 215
                CouleurLissage_B(15, 5) = 215

                CouleurLissage_R(15, 6) = 210
                CouleurLissage_G(15, 6) = 210
                CouleurLissage_B(15, 6) = 210

                CouleurLissage_R(15, 7) = 200
                CouleurLissage_G(15, 7) = 200
                CouleurLissage_B(15, 7) = 200

                CouleurLissage_R(15, 8) = 190
                CouleurLissage_G(15, 8) = 190
                CouleurLissage_B(15, 8) = 190

                CouleurLissage_R(15, 9) = 180
                CouleurLissage_G(15, 9) = 180
                CouleurLissage_B(15, 9) = 180

                ' Slot 10 at 160 is 20 below slot 9. Below it the steps are 20, 10, 10, 20 and
                ' 100, through 140, 130, 120 and 100 down to 0.
                CouleurLissage_R(15, 10) = 160
                CouleurLissage_G(15, 10) = 160
                CouleurLissage_B(15, 10) = 160

                CouleurLissage_R(15, 11) = 140
                CouleurLissage_G(15, 11) = 140
                CouleurLissage_B(15, 11) = 140

                CouleurLissage_R(15, 12) = 130
                CouleurLissage_G(15, 12) = 130
                CouleurLissage_B(15, 12) = 130

                CouleurLissage_R(15, 13) = 120
                CouleurLissage_G(15, 13) = 120
                CouleurLissage_B(15, 13) = 120

                CouleurLissage_R(15, 14) = 100
                CouleurLissage_G(15, 14) = 100
                CouleurLissage_B(15, 14) = 100

                ' Slot 15 is 0 here but 100 in the sixteen-shade row. That 100-level difference is
                ' the largest change at any single slot between the two rows.
                CouleurLissage_R(15, 15) = 0
                CouleurLissage_G(15, 15) = 0
                CouleurLissage_B(15, 15) = 0
            ' Fourteen shades: the first thirteen slots match fifteen, but the row stops at 80
            ' instead of running on to 100 and black.
            Case 14
                ' Because this row stops at 80, its darkest class is 80 levels lighter than the
                ' black that ends rows 15 to 20. The class at slot 14 gets 80 here but 100 with
                ' fifteen shades.
                CouleurLissage_R(14, 1) = 245
                CouleurLissage_G(14, 1) = 245
                CouleurLissage_B(14, 1) = 245

                CouleurLissage_R(14, 2) = 240
                CouleurLissage_G(14, 2) = 240
                CouleurLissage_B(14, 2) = 240

                CouleurLissage_R(14, 3) = 230
                CouleurLissage_G(14, 3) = 230
                CouleurLissage_B(14, 3) = 230

                CouleurLissage_R(14, 4) = 225
                CouleurLissage_G(14, 4) = 225
                CouleurLissage_B(14, 4) = 225

                CouleurLissage_R(14, 5) = 215
                CouleurLissage_G(14, 5) = 215
                CouleurLissage_B(14, 5) = 215

                CouleurLissage_R(14, 6) = 210
                CouleurLissage_G(14, 6) = 210
                CouleurLissage_B(14, 6) = 210

                CouleurLissage_R(14, 7) = 200
                CouleurLissage_G(14, 7) = 200
                CouleurLissage_B(14, 7) = 200

                CouleurLissage_R(14, 8) = 190
                CouleurLissage_G(14, 8) = 190
                CouleurLissage_B(14, 8) = 190

                CouleurLissage_R(14, 9) = 180
                CouleurLissage_G(14, 9) = 180
                CouleurLissage_B(14, 9) = 180

                CouleurLissage_R(14, 10) = 160
                CouleurLissage_G(14, 10) = 160
                CouleurLissage_B(14, 10) = 160

                CouleurLissage_R(14, 11) = 140
                CouleurLissage_G(14, 11) = 140
                CouleurLissage_B(14, 11) = 140

                CouleurLissage_R(14, 12) = 130
                CouleurLissage_G(14, 12) = 130
                CouleurLissage_B(14, 12) = 130

                CouleurLissage_R(14, 13) = 120
                CouleurLissage_G(14, 13) = 120
                CouleurLissage_B(14, 13) = 120

                ' The final step, from 120 to 80, is 40 levels. That is far narrower than the
                ' 100-level drop to black in row 15.
                CouleurLissage_R(14, 14) = 80
                CouleurLissage_G(14, 14) = 80
                CouleurLissage_B(14, 14) = 80
            ' Thirteen shades: as fourteen without 130, so 140 is followed by 120.
            Case 13
                ' Slots 1 to 11 match the fourteen-shade row. Slot 12 takes the 120 that row 14
                ' has at slot 13, and slot 13 ends on the same 80.
                CouleurLissage_R(13, 1) = 245
                CouleurLissage_G(13, 1) = 245
                CouleurLissage_B(13, 1) = 245

                CouleurLissage_R(13, 2) = 240
                CouleurLissage_G(13, 2) = 240
                CouleurLissage_B(13, 2) = 240

                CouleurLissage_R(13, 3) = 230
                CouleurLissage_G(13, 3) = 230
                CouleurLissage_B(13, 3) = 230

                CouleurLissage_R(13, 4) = 225
                CouleurLissage_G(13, 4) = 225
                CouleurLissage_B(13, 4) = 225

                CouleurLissage_R(13, 5) = 215
                CouleurLissage_G(13, 5) = 215
                CouleurLissage_B(13, 5) = 215

                CouleurLissage_R(13, 6) = 210
                CouleurLissage_G(13, 6) = 210
                CouleurLissage_B(13, 6) = 210

                CouleurLissage_R(13, 7) = 200
                CouleurLissage_G(13, 7) = 200
                CouleurLissage_B(13, 7) = 200

                CouleurLissage_R(13, 8) = 190
                CouleurLissage_G(13, 8) = 190
                CouleurLissage_B(13, 8) = 190

                CouleurLissage_R(13, 9) = 180
                CouleurLissage_G(13, 9) = 180
                CouleurLissage_B(13, 9) = 180

                CouleurLissage_R(13, 10) = 160
                CouleurLissage_G(13, 10) = 160
                CouleurLissage_B(13, 10) = 160

                CouleurLissage_R(13, 11) = 140
                CouleurLissage_G(13, 11) = 140
                CouleurLissage_B(13, 11) = 140

                ' Without 130, the step from 140 to 120 at slot 12 is 20 wide. The dark part of
                ' the row now runs 180, 160, 140, 120 and 80: steps of 20, then a final 40.
                CouleurLissage_R(13, 12) = 120
                CouleurLissage_G(13, 12) = 120
                CouleurLissage_B(13, 12) = 120

                CouleurLissage_R(13, 13) = 80
                CouleurLissage_G(13, 13) = 80
                CouleurLissage_B(13, 13) = 80
            ' Twelve shades: as thirteen without 225, so 230 is followed by 215.
            Case 12
                ' Slots 1 to 3 match the thirteen-shade row. From slot 4 each value is slot k + 1
                ' of that row, so slot 4 is 215 here against 225 there.
                CouleurLissage_R(12, 1) = 245
                CouleurLissage_G(12, 1) = 245
                CouleurLissage_B(12, 1) = 245

                CouleurLissage_R(12, 2) = 240
                CouleurLissage_G(12, 2) = 240
                CouleurLissage_B(12, 2) = 240

                CouleurLissage_R(12, 3) = 230
                CouleurLissage_G(12, 3) = 230
                CouleurLissage_B(12, 3) = 230

                ' Slot 4 at 215 is 15 below slot 3. No row with more shades has a 15-level step,
                ' and rows 11 and 10 keep this one at the same slot.
                CouleurLissage_R(12, 4) = 215
                CouleurLissage_G(12, 4) = 215
                CouleurLissage_B(12, 4) = 215

                CouleurLissage_R(12, 5) = 210
                CouleurLissage_G(12, 5) = 210
                CouleurLissage_B(12, 5) = 210

                CouleurLissage_R(12, 6) = 200
                CouleurLissage_G(12, 6) = 200
                CouleurLissage_B(12, 6) = 200

                CouleurLissage_R(12, 7) = 190
                CouleurLissage_G(12, 7) = 190
                CouleurLissage_B(12, 7) = 190

                CouleurLissage_R(12, 8) = 180
                CouleurLissage_G(12, 8) = 180
                CouleurLissage_B(12, 8) = 180

                CouleurLissage_R(12, 9) = 160
                CouleurLissage_G(12, 9) = 160
                CouleurLissage_B(12, 9) = 160

                CouleurLissage_R(12, 10) = 140
                CouleurLissage_G(12, 10) = 140
                CouleurLissage_B(12, 10) = 140

                CouleurLissage_R(12, 11) = 120
                CouleurLissage_G(12, 11) = 120
                CouleurLissage_B(12, 11) = 120

                ' The last gap, from 120 to 80, stays at 40, as in rows 13 and 14.
                CouleurLissage_R(12, 12) = 80
                CouleurLissage_G(12, 12) = 80
                CouleurLissage_B(12, 12) = 80
            ' Eleven shades: as twelve without 190, so 200 is followed by 180.
            Case 11
                ' Slots 1 to 6 match the twelve-shade row. From slot 7 each value is slot k + 1 of
                ' that row, so slot 7 is 180 here and 190 there.
                CouleurLissage_R(11, 1) = 245
                CouleurLissage_G(11, 1) = 245
                CouleurLissage_B(11, 1) = 245

                CouleurLissage_R(11, 2) = 240
                CouleurLissage_G(11, 2) = 240
                CouleurLissage_B(11, 2) = 240

                CouleurLissage_R(11, 3) = 230
                CouleurLissage_G(11, 3) = 230
                CouleurLissage_B(11, 3) = 230

                CouleurLissage_R(11, 4) = 215
                CouleurLissage_G(11, 4) = 215
                CouleurLissage_B(11, 4) = 215

                CouleurLissage_R(11, 5) = 210
                CouleurLissage_G(11, 5) = 210
                CouleurLissage_B(11, 5) = 210

                CouleurLissage_R(11, 6) = 200
                CouleurLissage_G(11, 6) = 200
                CouleurLissage_B(11, 6) = 200

                ' Slot 7 at 180 is 20 below 200. From here the steps stay at 20 until the final
                ' 40: 180, 160, 140, 120 and 80.
                CouleurLissage_R(11, 7) = 180
                CouleurLissage_G(11, 7) = 180
                CouleurLissage_B(11, 7) = 180

                CouleurLissage_R(11, 8) = 160
                CouleurLissage_G(11, 8) = 160
                CouleurLissage_B(11, 8) = 160

                CouleurLissage_R(11, 9) = 140
                CouleurLissage_G(11, 9) = 140
                CouleurLissage_B(11, 9) = 140

                CouleurLissage_R(11, 10) = 120
                CouleurLissage_G(11, 10) = 120
                CouleurLissage_B(11, 10) = 120

                CouleurLissage_R(11, 11) = 80
                CouleurLissage_G(11, 11) = 80
                CouleurLissage_B(11, 11) = 80
            ' Ten shades: as eleven without 210, so 215 is followed by 200.
            Case 10
                ' Slots 1 to 4 match the eleven-shade row. From slot 5 each value is slot k + 1 of
                ' that row, so slot 5 is 200 here and 210 there.
                CouleurLissage_R(10, 1) = 245
                CouleurLissage_G(10, 1) = 245
                CouleurLissage_B(10, 1) = 245

                CouleurLissage_R(10, 2) = 240
                CouleurLissage_G(10, 2) = 240
                CouleurLissage_B(10, 2) = 240

                CouleurLissage_R(10, 3) = 230
                CouleurLissage_G(10, 3) = 230
                CouleurLissage_B(10, 3) = 230

                CouleurLissage_R(10, 4) = 215
                CouleurLissage_G(10, 4) = 215
                CouleurLissage_B(10, 4) = 215

                ' From slot 4 at 215 the steps are 15 and then 20 all the way down to 120: 200,
                ' 180, 160, 140 and 120.
                CouleurLissage_R(10, 5) = 200
                CouleurLissage_G(10, 5) = 200
                CouleurLissage_B(10, 5) = 200

                CouleurLissage_R(10, 6) = 180
                CouleurLissage_G(10, 6) = 180
                CouleurLissage_B(10, 6) = 180

                CouleurLissage_R(10, 7) = 160
                CouleurLissage_G(10, 7) = 160
                CouleurLissage_B(10, 7) = 160

                CouleurLissage_R(10, 8) = 140
                CouleurLissage_G(10, 8) = 140
                CouleurLissage_B(10, 8) = 140

                CouleurLissage_R(10, 9) = 120
                CouleurLissage_G(10, 9) = 120
                CouleurLissage_B(10, 9) = 120

                ' Slot 10 at 80 ends the row 40 below slot 9, the same final gap as in rows 11 to
                ' 14.
                CouleurLissage_R(10, 10) = 80
                CouleurLissage_G(10, 10) = 80
                CouleurLissage_B(10, 10) = 80
            ' From nine shades down, the spacing widens rather than single values being dropped:
            ' 245, 235 and 225, then 210, then steps of 20 down to 130, before the final 80.
            Case 9
                ' Only slot 1 at 245 and slot 9 at 80 match the ten-shade row. Slots 2 to 8 use
                ' values that row 10 never uses, so each of those classes changes grey when the
                ' count moves between 9 and 10.
                CouleurLissage_R(9, 1) = 245
                CouleurLissage_G(9, 1) = 245
                CouleurLissage_B(9, 1) = 245

                CouleurLissage_R(9, 2) = 235
                CouleurLissage_G(9, 2) = 235
                CouleurLissage_B(9, 2) = 235

                CouleurLissage_R(9, 3) = 225
                CouleurLissage_G(9, 3) = 225
                CouleurLissage_B(9, 3) = 225

                ' Slot 4 at 210 is 15 below 225, after two 10-level steps. The 20-level steps
                ' start from here.
                CouleurLissage_R(9, 4) = 210
                CouleurLissage_G(9, 4) = 210
                CouleurLissage_B(9, 4) = 210

                CouleurLissage_R(9, 5) = 190
                CouleurLissage_G(9, 5) = 190
                CouleurLissage_B(9, 5) = 190

                CouleurLissage_R(9, 6) = 170
                CouleurLissage_G(9, 6) = 170
                CouleurLissage_B(9, 6) = 170

                CouleurLissage_R(9, 7) = 150
                CouleurLissage_G(9, 7) = 150
                CouleurLissage_B(9, 7) = 150

                CouleurLissage_R(9, 8) = 130
                CouleurLissage_G(9, 8) = 130
                CouleurLissage_B(9, 8) = 130

                ' The final drop, from 130 to 80, is 50 levels. That is wider than the 40 that
                ' ends rows 10 to 14.
                CouleurLissage_R(9, 9) = 80
                CouleurLissage_G(9, 9) = 80
                CouleurLissage_B(9, 9) = 80
            ' Eight shades: 240, 230, 215, 200, 180, 150, 130 and 80. The lightest grey is now
            ' 240, and the last gap is 50.
            Case 8
                ' Slot 1 at 240 leaves a 15-level gap from white. The gap is 10 in rows 9 to 17
                ' and 5 in rows 18 to 20.
                CouleurLissage_R(8, 1) = 240
                CouleurLissage_G(8, 1) = 240
                CouleurLissage_B(8, 1) = 240

                CouleurLissage_R(8, 2) = 230
                CouleurLissage_G(8, 2) = 230
                CouleurLissage_B(8, 2) = 230

                CouleurLissage_R(8, 3) = 215
                CouleurLissage_G(8, 3) = 215
                CouleurLissage_B(8, 3) = 215

                CouleurLissage_R(8, 4) = 200
                CouleurLissage_G(8, 4) = 200
                CouleurLissage_B(8, 4) = 200

                CouleurLissage_R(8, 5) = 180
                CouleurLissage_G(8, 5) = 180
                CouleurLissage_B(8, 5) = 180

                ' Slot 6 at 150 is 30 below 180, while the next step, from 150 to 130, is only 20.
                ' The gaps in this row are 15 from white, then 10, 15, 15, 20, 30, 20 and 50.
                CouleurLissage_R(8, 6) = 150
                CouleurLissage_G(8, 6) = 150
                CouleurLissage_B(8, 6) = 150

                CouleurLissage_R(8, 7) = 130
                CouleurLissage_G(8, 7) = 130
                CouleurLissage_B(8, 7) = 130

                CouleurLissage_R(8, 8) = 80
                CouleurLissage_G(8, 8) = 80
                CouleurLissage_B(8, 8) = 80
            ' Seven shades: 240, 230, 210, 190, 170, 140 and 80. The last gap widens to 60.
            Case 7
                ' The gaps here are 15 from white, then 10, 20, 20, 20, 30 and 60. From slot 2 on,
                ' each step is at least as wide as the one before it.
                CouleurLissage_R(7, 1) = 240
                CouleurLissage_G(7, 1) = 240
                CouleurLissage_B(7, 1) = 240

                CouleurLissage_R(7, 2) = 230
                CouleurLissage_G(7, 2) = 230
                CouleurLissage_B(7, 2) = 230

                CouleurLissage_R(7, 3) = 210
                CouleurLissage_G(7, 3) = 210
                CouleurLissage_B(7, 3) = 210

                CouleurLissage_R(7, 4) = 190
                CouleurLissage_G(7, 4) = 190
                CouleurLissage_B(7, 4) = 190

                CouleurLissage_R(7, 5) = 170
                CouleurLissage_G(7, 5) = 170
                CouleurLissage_B(7, 5) = 170

                ' Slot 6 at 140 is the last grey before the 80 at slot 7, leaving a gap of 60.
                ' That is the widest final step among rows 3 to 14.
                CouleurLissage_R(7, 6) = 140
                CouleurLissage_G(7, 6) = 140
                CouleurLissage_B(7, 6) = 140

                CouleurLissage_R(7, 7) = 80
                CouleurLissage_G(7, 7) = 80
                CouleurLissage_B(7, 7) = 80
            ' Six shades: 235, 225, 200, 180, 150 and 100. From six down to four the darkest tone
            ' is 100 rather than 80.
            Case 6
                ' Slot 1 at 235 starts 20 below white, the first row counting down from 20 where
                ' that gap reaches 20. The gaps after it are 10, 25, 20, 30 and 50.
                CouleurLissage_R(6, 1) = 235
                CouleurLissage_G(6, 1) = 235
                CouleurLissage_B(6, 1) = 235

                CouleurLissage_R(6, 2) = 225
                CouleurLissage_G(6, 2) = 225
                CouleurLissage_B(6, 2) = 225

                CouleurLissage_R(6, 3) = 200
                CouleurLissage_G(6, 3) = 200
                CouleurLissage_B(6, 3) = 200

                CouleurLissage_R(6, 4) = 180
                CouleurLissage_G(6, 4) = 180
                CouleurLissage_B(6, 4) = 180

                CouleurLissage_R(6, 5) = 150
                CouleurLissage_G(6, 5) = 150
                CouleurLissage_B(6, 5) = 150

                ' Slot 6 at 100 is one of three rows, 4 to 6, whose darkest shade is 100; rows 4
                ' and 5 are the others.
                CouleurLissage_R(6, 6) = 100
                CouleurLissage_G(6, 6) = 100
                CouleurLissage_B(6, 6) = 100
            ' Five shades: 235, 215, 190, 150 and 100, with gaps of 20, 25, 40 and 50.
            Case 5
                ' Slot 1 at 235 is the same as in row 6, so the first class keeps its grey between
                ' five and six shades. Every other slot differs between the two rows.
                CouleurLissage_R(5, 1) = 235
                CouleurLissage_G(5, 1) = 235
                CouleurLissage_B(5, 1) = 235

                CouleurLissage_R(5, 2) = 215
                CouleurLissage_G(5, 2) = 215
                CouleurLissage_B(5, 2) = 215

                CouleurLissage_R(5, 3) = 190
                CouleurLissage_G(5, 3) = 190
                CouleurLissage_B(5, 3) = 190

                CouleurLissage_R(5, 4) = 150
                CouleurLissage_G(5, 4) = 150
                CouleurLissage_B(5, 4) = 150

                ' Row 5 ends on the same 100 as row 6, but one slot earlier. The class at slot 5
                ' therefore gets 100 here and 150 in the six-shade row.
                CouleurLissage_R(5, 5) = 100
                CouleurLissage_G(5, 5) = 100
                CouleurLissage_B(5, 5) = 100
            ' Four shades: 225, 200, 150 and 100, with gaps of 25, 50 and 50.
            Case 4
                ' Slot 1 at 225 is 30 below white, the widest first gap of any row from 4 to 20.
                CouleurLissage_R(4, 1) = 225
                CouleurLissage_G(4, 1) = 225
                CouleurLissage_B(4, 1) = 225

                CouleurLissage_R(4, 2) = 200
                CouleurLissage_G(4, 2) = 200
                CouleurLissage_B(4, 2) = 200

                ' The two darkest shades are 150 and 100 in each of rows 4, 5 and 6, though they
                ' sit at different slots in each row.
                CouleurLissage_R(4, 3) = 150
                CouleurLissage_G(4, 3) = 150
                CouleurLissage_B(4, 3) = 150

                CouleurLissage_R(4, 4) = 100
                CouleurLissage_G(4, 4) = 100
                CouleurLissage_B(4, 4) = 100
            ' Three shades: 210, 170 and 120, with gaps of 40 and 50.
            Case 3
                ' Slot 1 at 210 sits 45 below white. Rows 2 and 3 share this first gap, and only
                ' the single-shade row, at 75, has a wider one.
                CouleurLissage_R(3, 1) = 210
                CouleurLissage_G(3, 1) = 210
                CouleurLissage_B(3, 1) = 210

                CouleurLissage_R(3, 2) = 170
                CouleurLissage_G(3, 2) = 170
                CouleurLissage_B(3, 2) = 170

                ' The darkest tone, 120, is lighter than the 100 that ends rows 4 to 6. Going from
                ' 4 to 3 shades therefore lightens the darkest class by 20 levels.
                CouleurLissage_R(3, 3) = 120
                CouleurLissage_G(3, 3) = 120
                CouleurLissage_B(3, 3) = 120

            ' Two shades: 210 and 120, a gap of 90. These match the first and last of the
            ' three-shade row.
            Case 2
                ' Slot 1 at 210 equals slot 1 of row 3, so the first class keeps its grey between
                ' two and three shades. Slot 2 takes row 3's last value, 120, rather than its
                ' middle value, 170.
                CouleurLissage_R(2, 1) = 210
                CouleurLissage_G(2, 1) = 210
                CouleurLissage_B(2, 1) = 210

                ' The 90-level gap from 210 to 120 is the widest step between two non-white slots
                ' in any row from 2 to 14.
                CouleurLissage_R(2, 2) = 120
                CouleurLissage_G(2, 2) = 120
                CouleurLissage_B(2, 2) = 120

            ' One shade: a single mid grey of 180, next to the white of slot 0.
            Case 1
                ' A count of 1 gives a two-entry row: white at slot 0 and 180 here, 75 levels
                ' apart. The 180 is lighter than the final tone of every row from 2 to 20, since
                ' those end at 120 or darker.
                CouleurLissage_R(1, 1) = 180
                CouleurLissage_G(1, 1) = 180
                ' The Sub ends after at most one Case body and returns nothing. A caller cannot
                ' tell whether a full row was written, because a count outside 1 to 20 and a valid
                ' one look the same to it.
                CouleurLissage_B(1, 1) = 180

        End Select

    End Sub

#End Region


End Module
