' Builds a violet colour ramp for discrete smoothing maps by writing red, green and blue values
' from 0 to 255 into three two-dimensional tables, CouleurLissage_R, _G and _B. The one routine
' first settles a class count from the current map type, reading it from one of two form spinners
' for smoothing maps or from the variable Nclas otherwise. It then writes white into column 0 and
' a fixed ramp into columns 1 to that count. The count doubles as the row index, so the tables can
' hold ramps for several counts side by side. Which row holds the current colours therefore
' follows from TypeCarteEnCours, the form controls and Nclas as they stand at the moment of the
' call.
Partial Module GAMMES_COULEURS

#Region "couleurs avec lissage discret"

    ''' <summary>
    ''' Fills one row of the CouleurLissage_R, _G and _B tables. The row index is the class count Nn
    ''' and the column is the class number, from 0 to Nn. Only row Nn is written, so rows for other
    ''' counts keep whatever they held. This routine must run again after the count changes, before
    ''' the new row is read.
    ''' </summary>
    Public Sub CouleurLissagesViolet()

        ' Stays 0 unless a branch below assigns it. With 0, only the white entry (0, 0) is
        ' written.
        Dim Nn As Integer

        ' The count is read from the form only for the two smoothing map types. Every other map
        ' type takes the current classification count Nclas.
        Select Case TypeCarteEnCours

            ' Both names share one branch, so a Huff map and a Lissages map take their count from
            ' the same pair of spinners. Any other spelling of the map type goes to Case Else
            ' instead.
            Case "Lissages", "Huff"
                ' Whether GroupBox38 is enabled decides which spinner supplies the count. The
                ' other spinner's value is ignored even if it differs.
                If Fform1.GroupBox38.Enabled = True Then
                    ' NumericUpDown.Value is a Decimal, so the implicit conversion to Integer
                    ' rounds to the nearest whole number, with halves going to the even neighbour
                    ' (2.5 gives 2).
                    Nn = Fform1.NumericUpDown22.Value
                Else
                    ' This spinner's Value goes through the same Decimal-to-Integer rounding. A
                    ' Value beyond the Integer range would raise OverflowException here, before
                    ' any table entry is written.
                    Nn = Fform1.NumericUpDown5.Value
                End If
            ' Nclas is read at call time and used unchanged, so it must already hold the count the
            ' map will use. Changing Nclas afterwards does not update any row until this routine
            ' runs again.
            Case Else
                ' Any other value of TypeCarteEnCours, including one not matching either string
                ' above, ends up here.
                Nn = Nclas
        End Select

        ' Class 0 is set before the Select so that it is white for every count, including counts
        ' that no Case handles.
        CouleurLissage_R(Nn, 0) = 255
        ' Take a count of 5: these writes leave row 5, column 0 as (255, 255, 255). No ramp colour
        ' in any row equals it, since every ramp colour has red of at most 240.
        CouleurLissage_G(Nn, 0) = 255
        CouleurLissage_B(Nn, 0) = 255

        ' Only counts 1 to 20 have a ramp. For 0, a negative count or a count above 20, no Case
        ' matches and the row gets only its white class 0. Columns 1 and up are left as they were.
        Select Case Nn

            ' The 20-class row is the master list. Every shorter row below is an in-order
            ' selection of these same 20 colours. No channel ever increases from one class to the
            ' next, so a higher class is never lighter in any channel. All 20 colours are
            ' distinct, so no two classes in any row share a colour.
            Case 20

                ' Keep the classes in this order and fill every column from 1 to the row number. A
                ' skipped column would keep a colour left from an earlier call or the array's
                ' initial value.
                CouleurLissage_R(20, 1) = 240
                ' Class 1 differs from the white class 0 only in red, 240 against 255, because
                ' green and blue stay at 255.
                CouleurLissage_G(20, 1) = 255
                CouleurLissage_B(20, 1) = 255
                ' From class 1 to class 2, red falls by 10 while green and blue fall by 5 each.
                ' The next step, to class 3, changes only red, from 230 to 220.
                CouleurLissage_R(20, 2) = 230
                CouleurLissage_G(20, 2) = 250
                CouleurLissage_B(20, 2) = 250
                CouleurLissage_R(20, 3) = 220
                CouleurLissage_G(20, 3) = 250
                CouleurLissage_B(20, 3) = 250
                ' Classes 3 and 4 share red 220, so green and blue alone carry this step, both
                ' going from 250 to 240. Up to class 4, green and blue are equal in every class.
                CouleurLissage_R(20, 4) = 220
                CouleurLissage_G(20, 4) = 240
                CouleurLissage_B(20, 4) = 240
                CouleurLissage_R(20, 5) = 210
                CouleurLissage_G(20, 5) = 230
                ' Class 5 is where blue first rises above green, 240 against 230. Blue then stays
                ' above green in every later class. The gap widens to its peak of 100 at class 14
                ' (190 against 90) and then narrows to 40 at class 20.
                CouleurLissage_B(20, 5) = 240
                CouleurLissage_R(20, 6) = 200
                CouleurLissage_G(20, 6) = 220
                CouleurLissage_B(20, 6) = 230
                ' Classes 6 and 7 keep both red 200 and blue 230, so only green moves, from 220 to
                ' 210.
                CouleurLissage_R(20, 7) = 200
                CouleurLissage_G(20, 7) = 210
                CouleurLissage_B(20, 7) = 230
                CouleurLissage_R(20, 8) = 190
                CouleurLissage_G(20, 8) = 200
                CouleurLissage_B(20, 8) = 220
                ' Class 9 is the first class with red equal to green, 180 each, and class 10 keeps
                ' them equal at 170. From class 11 to class 20, red stays above green in every
                ' class.
                CouleurLissage_R(20, 9) = 180
                CouleurLissage_G(20, 9) = 180
                CouleurLissage_B(20, 9) = 220
                CouleurLissage_R(20, 10) = 170
                CouleurLissage_G(20, 10) = 170
                CouleurLissage_B(20, 10) = 200
                ' Classes 11, 12 and 13 hold red 160 and blue 190 together, and only green steps
                ' down, through 150, 140 and 120. The green steps grow from 10 to 20 along the
                ' way.
                CouleurLissage_R(20, 11) = 160
                CouleurLissage_G(20, 11) = 150
                CouleurLissage_B(20, 11) = 190
                CouleurLissage_R(20, 12) = 160
                CouleurLissage_G(20, 12) = 140
                CouleurLissage_B(20, 12) = 190
                CouleurLissage_R(20, 13) = 160
                CouleurLissage_G(20, 13) = 120
                CouleurLissage_B(20, 13) = 190
                CouleurLissage_R(20, 14) = 150
                ' Green drops 30 between classes 13 and 14, from 120 to 90, the largest single
                ' green step in this row. Class 15 then holds red and green and lowers only blue,
                ' from 190 to 170.
                CouleurLissage_G(20, 14) = 90
                CouleurLissage_B(20, 14) = 190
                CouleurLissage_R(20, 15) = 150
                CouleurLissage_G(20, 15) = 90
                CouleurLissage_B(20, 15) = 170
                CouleurLissage_R(20, 16) = 130
                ' From class 15 through class 19, every step lowers all three channels. For
                ' example, class 15 to class 16 goes from (150, 90, 170) to (130, 70, 150), 20 off
                ' each channel.
                CouleurLissage_G(20, 16) = 70
                CouleurLissage_B(20, 16) = 150
                CouleurLissage_R(20, 17) = 120
                CouleurLissage_G(20, 17) = 60
                CouleurLissage_B(20, 17) = 130
                CouleurLissage_R(20, 18) = 100
                CouleurLissage_G(20, 18) = 50
                CouleurLissage_B(20, 18) = 120
                CouleurLissage_R(20, 19) = 80
                CouleurLissage_G(20, 19) = 40
                ' From class 18 to class 19, red falls 20 while green and blue fall 10 each.
                CouleurLissage_B(20, 19) = 110
                ' The darkest class here and in the 15 to 19 rows is (70, 40, 80). The 8 to 14
                ' rows end on the lighter (80, 40, 110), so the darkest colour on the map depends
                ' on the count.
                CouleurLissage_R(20, 20) = 70
                ' Green holds at 40 from class 19 to class 20 while blue falls 30, from 110 to 80,
                ' the largest blue step in the row. Across the whole row, red spans 240 to 70,
                ' green 255 to 40 and blue 255 to 80, so green covers the widest range.
                CouleurLissage_G(20, 20) = 40
                CouleurLissage_B(20, 20) = 80

            ' Same as the 20-class row with colour 19, (80, 40, 110), left out.
            Case 19

                ' Each row is written separately, so the colours that rows 20 and 19 share are
                ' repeated literals. Editing a master colour means editing every row that uses it,
                ' or the in-order selection the shorter rows rely on no longer holds.
                CouleurLissage_R(19, 1) = 240
                CouleurLissage_G(19, 1) = 255
                CouleurLissage_B(19, 1) = 255
                CouleurLissage_R(19, 2) = 230
                CouleurLissage_G(19, 2) = 250
                CouleurLissage_B(19, 2) = 250
                CouleurLissage_R(19, 3) = 220
                CouleurLissage_G(19, 3) = 250
                CouleurLissage_B(19, 3) = 250
                CouleurLissage_R(19, 4) = 220
                CouleurLissage_G(19, 4) = 240
                CouleurLissage_B(19, 4) = 240
                CouleurLissage_R(19, 5) = 210
                CouleurLissage_G(19, 5) = 230
                CouleurLissage_B(19, 5) = 240
                CouleurLissage_R(19, 6) = 200
                CouleurLissage_G(19, 6) = 220
                CouleurLissage_B(19, 6) = 230
                CouleurLissage_R(19, 7) = 200
                CouleurLissage_G(19, 7) = 210
                CouleurLissage_B(19, 7) = 230
                CouleurLissage_R(19, 8) = 190
                CouleurLissage_G(19, 8) = 200
                CouleurLissage_B(19, 8) = 220
                CouleurLissage_R(19, 9) = 180
                CouleurLissage_G(19, 9) = 180
                CouleurLissage_B(19, 9) = 220
                CouleurLissage_R(19, 10) = 170
                CouleurLissage_G(19, 10) = 170
                CouleurLissage_B(19, 10) = 200
                CouleurLissage_R(19, 11) = 160
                CouleurLissage_G(19, 11) = 150
                CouleurLissage_B(19, 11) = 190
                CouleurLissage_R(19, 12) = 160
                CouleurLissage_G(19, 12) = 140
                CouleurLissage_B(19, 12) = 190
                CouleurLissage_R(19, 13) = 160
                CouleurLissage_G(19, 13) = 120
                CouleurLissage_B(19, 13) = 190
                CouleurLissage_R(19, 14) = 150
                CouleurLissage_G(19, 14) = 90
                CouleurLissage_B(19, 14) = 190
                CouleurLissage_R(19, 15) = 150
                CouleurLissage_G(19, 15) = 90
                CouleurLissage_B(19, 15) = 170
                CouleurLissage_R(19, 16) = 130
                CouleurLissage_G(19, 16) = 70
                CouleurLissage_B(19, 16) = 150
                CouleurLissage_R(19, 17) = 120
                CouleurLissage_G(19, 17) = 60
                CouleurLissage_B(19, 17) = 130
                CouleurLissage_R(19, 18) = 100
                CouleurLissage_G(19, 18) = 50
                CouleurLissage_B(19, 18) = 120
                ' With colour 19 gone, the last step runs from (100, 50, 120) straight to (70, 40,
                ' 80), dropping red 30, green 10 and blue 40.
                CouleurLissage_R(19, 19) = 70
                CouleurLissage_G(19, 19) = 40
                CouleurLissage_B(19, 19) = 80

            ' Same as the 19-class row without (150, 90, 190), which was its class 14.
            Case 18

                CouleurLissage_R(18, 1) = 240
                CouleurLissage_G(18, 1) = 255
                CouleurLissage_B(18, 1) = 255
                CouleurLissage_R(18, 2) = 230
                CouleurLissage_G(18, 2) = 250
                CouleurLissage_B(18, 2) = 250
                CouleurLissage_R(18, 3) = 220
                CouleurLissage_G(18, 3) = 250
                CouleurLissage_B(18, 3) = 250
                CouleurLissage_R(18, 4) = 220
                CouleurLissage_G(18, 4) = 240
                CouleurLissage_B(18, 4) = 240
                CouleurLissage_R(18, 5) = 210
                CouleurLissage_G(18, 5) = 230
                CouleurLissage_B(18, 5) = 240
                CouleurLissage_R(18, 6) = 200
                CouleurLissage_G(18, 6) = 220
                CouleurLissage_B(18, 6) = 230
                CouleurLissage_R(18, 7) = 200
                CouleurLissage_G(18, 7) = 210
                CouleurLissage_B(18, 7) = 230
                CouleurLissage_R(18, 8) = 190
                CouleurLissage_G(18, 8) = 200
                CouleurLissage_B(18, 8) = 220
                CouleurLissage_R(18, 9) = 180
                CouleurLissage_G(18, 9) = 180
                CouleurLissage_B(18, 9) = 220
                CouleurLissage_R(18, 10) = 170
                CouleurLissage_G(18, 10) = 170
                CouleurLissage_B(18, 10) = 200
                CouleurLissage_R(18, 11) = 160
                CouleurLissage_G(18, 11) = 150
                CouleurLissage_B(18, 11) = 190
                CouleurLissage_R(18, 12) = 160
                CouleurLissage_G(18, 12) = 140
                CouleurLissage_B(18, 12) = 190
                CouleurLissage_R(18, 13) = 160
                CouleurLissage_G(18, 13) = 120
                CouleurLissage_B(18, 13) = 190
                ' With (150, 90, 190) gone, class 13 (160, 120, 190) steps straight to (150, 90,
                ' 170), lowering red 10, green 30 and blue 20 at once.
                CouleurLissage_R(18, 14) = 150
                CouleurLissage_G(18, 14) = 90
                CouleurLissage_B(18, 14) = 170
                CouleurLissage_R(18, 15) = 130
                CouleurLissage_G(18, 15) = 70
                CouleurLissage_B(18, 15) = 150
                CouleurLissage_R(18, 16) = 120
                CouleurLissage_G(18, 16) = 60
                CouleurLissage_B(18, 16) = 130
                CouleurLissage_R(18, 17) = 100
                CouleurLissage_G(18, 17) = 50
                CouleurLissage_B(18, 17) = 120
                CouleurLissage_R(18, 18) = 70
                CouleurLissage_G(18, 18) = 40
                CouleurLissage_B(18, 18) = 80

            ' Same as the 18-class row without (230, 250, 250), which was its class 2.
            Case 17

                CouleurLissage_R(17, 1) = 240
                CouleurLissage_G(17, 1) = 255
                CouleurLissage_B(17, 1) = 255
                ' Class 2 here is (220, 250, 250), so the step from class 1 drops red by 20 while
                ' green and blue fall by 5.
                CouleurLissage_R(17, 2) = 220
                CouleurLissage_G(17, 2) = 250
                CouleurLissage_B(17, 2) = 250
                CouleurLissage_R(17, 3) = 220
                CouleurLissage_G(17, 3) = 240
                CouleurLissage_B(17, 3) = 240
                CouleurLissage_R(17, 4) = 210
                CouleurLissage_G(17, 4) = 230
                CouleurLissage_B(17, 4) = 240
                CouleurLissage_R(17, 5) = 200
                CouleurLissage_G(17, 5) = 220
                CouleurLissage_B(17, 5) = 230
                CouleurLissage_R(17, 6) = 200
                CouleurLissage_G(17, 6) = 210
                CouleurLissage_B(17, 6) = 230
                CouleurLissage_R(17, 7) = 190
                CouleurLissage_G(17, 7) = 200
                CouleurLissage_B(17, 7) = 220
                CouleurLissage_R(17, 8) = 180
                CouleurLissage_G(17, 8) = 180
                CouleurLissage_B(17, 8) = 220
                CouleurLissage_R(17, 9) = 170
                CouleurLissage_G(17, 9) = 170
                CouleurLissage_B(17, 9) = 200
                CouleurLissage_R(17, 10) = 160
                CouleurLissage_G(17, 10) = 150
                CouleurLissage_B(17, 10) = 190
                CouleurLissage_R(17, 11) = 160
                CouleurLissage_G(17, 11) = 140
                CouleurLissage_B(17, 11) = 190
                CouleurLissage_R(17, 12) = 160
                CouleurLissage_G(17, 12) = 120
                CouleurLissage_B(17, 12) = 190
                CouleurLissage_R(17, 13) = 150
                CouleurLissage_G(17, 13) = 90
                CouleurLissage_B(17, 13) = 170
                CouleurLissage_R(17, 14) = 130
                CouleurLissage_G(17, 14) = 70
                CouleurLissage_B(17, 14) = 150
                CouleurLissage_R(17, 15) = 120
                CouleurLissage_G(17, 15) = 60
                CouleurLissage_B(17, 15) = 130
                CouleurLissage_R(17, 16) = 100
                CouleurLissage_G(17, 16) = 50
                CouleurLissage_B(17, 16) = 120
                CouleurLissage_R(17, 17) = 70
                CouleurLissage_G(17, 17) = 40
                CouleurLissage_B(17, 17) = 80

            ' Same as the 17-class row without (220, 240, 240), which was its class 3.
            Case 16

                CouleurLissage_R(16, 1) = 240
                CouleurLissage_G(16, 1) = 255
                CouleurLissage_B(16, 1) = 255
                CouleurLissage_R(16, 2) = 220
                CouleurLissage_G(16, 2) = 250
                CouleurLissage_B(16, 2) = 250
                ' Class 3 now follows (220, 250, 250) with (210, 230, 240), a step of 10, 20 and
                ' 10, so classes 2 and 3 no longer share any channel value.
                CouleurLissage_R(16, 3) = 210
                CouleurLissage_G(16, 3) = 230
                CouleurLissage_B(16, 3) = 240
                CouleurLissage_R(16, 4) = 200
                CouleurLissage_G(16, 4) = 220
                CouleurLissage_B(16, 4) = 230
                CouleurLissage_R(16, 5) = 200
                CouleurLissage_G(16, 5) = 210
                CouleurLissage_B(16, 5) = 230
                CouleurLissage_R(16, 6) = 190
                CouleurLissage_G(16, 6) = 200
                CouleurLissage_B(16, 6) = 220
                CouleurLissage_R(16, 7) = 180
                CouleurLissage_G(16, 7) = 180
                CouleurLissage_B(16, 7) = 220
                CouleurLissage_R(16, 8) = 170
                CouleurLissage_G(16, 8) = 170
                CouleurLissage_B(16, 8) = 200
                CouleurLissage_R(16, 9) = 160
                CouleurLissage_G(16, 9) = 150
                CouleurLissage_B(16, 9) = 190
                CouleurLissage_R(16, 10) = 160
                CouleurLissage_G(16, 10) = 140
                CouleurLissage_B(16, 10) = 190
                CouleurLissage_R(16, 11) = 160
                CouleurLissage_G(16, 11) = 120
                CouleurLissage_B(16, 11) = 190
                CouleurLissage_R(16, 12) = 150
                CouleurLissage_G(16, 12) = 90
                CouleurLissage_B(16, 12) = 170
                CouleurLissage_R(16, 13) = 130
                CouleurLissage_G(16, 13) = 70
                CouleurLissage_B(16, 13) = 150
                CouleurLissage_R(16, 14) = 120
                CouleurLissage_G(16, 14) = 60
                CouleurLissage_B(16, 14) = 130
                CouleurLissage_R(16, 15) = 100
                CouleurLissage_G(16, 15) = 50
                CouleurLissage_B(16, 15) = 120
                CouleurLissage_R(16, 16) = 70
                CouleurLissage_G(16, 16) = 40
                CouleurLissage_B(16, 16) = 80

            ' Same as the 16-class row without (160, 140, 190), which was its class 10.
            Case 15

                CouleurLissage_R(15, 1) = 240
                CouleurLissage_G(15, 1) = 255
                CouleurLissage_B(15, 1) = 255
                CouleurLissage_R(15, 2) = 220
                CouleurLissage_G(15, 2) = 250
                CouleurLissage_B(15, 2) = 250
                CouleurLissage_R(15, 3) = 210
                CouleurLissage_G(15, 3) = 230
                CouleurLissage_B(15, 3) = 240
                CouleurLissage_R(15, 4) = 200
                CouleurLissage_G(15, 4) = 220
                CouleurLissage_B(15, 4) = 230
                CouleurLissage_R(15, 5) = 200
                CouleurLissage_G(15, 5) = 210
                CouleurLissage_B(15, 5) = 230
                CouleurLissage_R(15, 6) = 190
                CouleurLissage_G(15, 6) = 200
                CouleurLissage_B(15, 6) = 220
                CouleurLissage_R(15, 7) = 180
                CouleurLissage_G(15, 7) = 180
                CouleurLissage_B(15, 7) = 220
                CouleurLissage_R(15, 8) = 170
                CouleurLissage_G(15, 8) = 170
                CouleurLissage_B(15, 8) = 200
                CouleurLissage_R(15, 9) = 160
                CouleurLissage_G(15, 9) = 150
                CouleurLissage_B(15, 9) = 190
                ' Class 10 here is (160, 120, 190). From class 9, (160, 150, 190), only green
                ' moves, by 30, because the colour with green 140 that sat between them is absent.
                CouleurLissage_R(15, 10) = 160
                CouleurLissage_G(15, 10) = 120
                CouleurLissage_B(15, 10) = 190
                CouleurLissage_R(15, 11) = 150
                CouleurLissage_G(15, 11) = 90
                CouleurLissage_B(15, 11) = 170
                CouleurLissage_R(15, 12) = 130
                CouleurLissage_G(15, 12) = 70
                CouleurLissage_B(15, 12) = 150
                CouleurLissage_R(15, 13) = 120
                CouleurLissage_G(15, 13) = 60
                CouleurLissage_B(15, 13) = 130
                CouleurLissage_R(15, 14) = 100
                CouleurLissage_G(15, 14) = 50
                CouleurLissage_B(15, 14) = 120
                CouleurLissage_R(15, 15) = 70
                CouleurLissage_G(15, 15) = 40
                CouleurLissage_B(15, 15) = 80

            ' Unlike the single-colour steps above, this row drops (100, 50, 120) and (70, 40, 80)
            ' from the 15-class row and ends on (80, 40, 110), colour 19 of the master list.
            Case 14

                CouleurLissage_R(14, 1) = 240
                CouleurLissage_G(14, 1) = 255
                CouleurLissage_B(14, 1) = 255
                CouleurLissage_R(14, 2) = 220
                CouleurLissage_G(14, 2) = 250
                CouleurLissage_B(14, 2) = 250
                CouleurLissage_R(14, 3) = 210
                CouleurLissage_G(14, 3) = 230
                CouleurLissage_B(14, 3) = 240
                CouleurLissage_R(14, 4) = 200
                CouleurLissage_G(14, 4) = 220
                CouleurLissage_B(14, 4) = 230
                CouleurLissage_R(14, 5) = 200
                CouleurLissage_G(14, 5) = 210
                CouleurLissage_B(14, 5) = 230
                CouleurLissage_R(14, 6) = 190
                CouleurLissage_G(14, 6) = 200
                CouleurLissage_B(14, 6) = 220
                CouleurLissage_R(14, 7) = 180
                CouleurLissage_G(14, 7) = 180
                CouleurLissage_B(14, 7) = 220
                CouleurLissage_R(14, 8) = 170
                CouleurLissage_G(14, 8) = 170
                CouleurLissage_B(14, 8) = 200
                CouleurLissage_R(14, 9) = 160
                CouleurLissage_G(14, 9) = 150
                CouleurLissage_B(14, 9) = 190
                CouleurLissage_R(14, 10) = 160
                CouleurLissage_G(14, 10) = 120
                CouleurLissage_B(14, 10) = 190
                CouleurLissage_R(14, 11) = 150
                CouleurLissage_G(14, 11) = 90
                CouleurLissage_B(14, 11) = 170
                CouleurLissage_R(14, 12) = 130
                CouleurLissage_G(14, 12) = 70
                CouleurLissage_B(14, 12) = 150
                CouleurLissage_R(14, 13) = 120
                CouleurLissage_G(14, 13) = 60
                CouleurLissage_B(14, 13) = 130
                ' The closing step, from class 13 (120, 60, 130) to (80, 40, 110), lowers red 40
                ' and green and blue 20 each.
                CouleurLissage_R(14, 14) = 80
                CouleurLissage_G(14, 14) = 40
                CouleurLissage_B(14, 14) = 110

            ' Same as the 14-class row without (130, 70, 150), which was its class 12.
            Case 13

                CouleurLissage_R(13, 1) = 240
                CouleurLissage_G(13, 1) = 255
                CouleurLissage_B(13, 1) = 255
                CouleurLissage_R(13, 2) = 220
                CouleurLissage_G(13, 2) = 250
                CouleurLissage_B(13, 2) = 250
                CouleurLissage_R(13, 3) = 210
                CouleurLissage_G(13, 3) = 230
                CouleurLissage_B(13, 3) = 240
                CouleurLissage_R(13, 4) = 200
                CouleurLissage_G(13, 4) = 220
                CouleurLissage_B(13, 4) = 230
                CouleurLissage_R(13, 5) = 200
                CouleurLissage_G(13, 5) = 210
                CouleurLissage_B(13, 5) = 230
                CouleurLissage_R(13, 6) = 190
                CouleurLissage_G(13, 6) = 200
                CouleurLissage_B(13, 6) = 220
                CouleurLissage_R(13, 7) = 180
                CouleurLissage_G(13, 7) = 180
                CouleurLissage_B(13, 7) = 220
                CouleurLissage_R(13, 8) = 170
                CouleurLissage_G(13, 8) = 170
                CouleurLissage_B(13, 8) = 200
                CouleurLissage_R(13, 9) = 160
                CouleurLissage_G(13, 9) = 150
                CouleurLissage_B(13, 9) = 190
                CouleurLissage_R(13, 10) = 160
                CouleurLissage_G(13, 10) = 120
                CouleurLissage_B(13, 10) = 190
                CouleurLissage_R(13, 11) = 150
                CouleurLissage_G(13, 11) = 90
                CouleurLissage_B(13, 11) = 170
                ' Class 12 is now (120, 60, 130). It is reached from (150, 90, 170) by lowering
                ' red and green 30 each and blue 40.
                CouleurLissage_R(13, 12) = 120
                CouleurLissage_G(13, 12) = 60
                CouleurLissage_B(13, 12) = 130
                CouleurLissage_R(13, 13) = 80
                CouleurLissage_G(13, 13) = 40
                CouleurLissage_B(13, 13) = 110

            ' Same as the 13-class row without (200, 220, 230), which was its class 4.
            Case 12

                CouleurLissage_R(12, 1) = 240
                CouleurLissage_G(12, 1) = 255
                CouleurLissage_B(12, 1) = 255
                CouleurLissage_R(12, 2) = 220
                CouleurLissage_G(12, 2) = 250
                CouleurLissage_B(12, 2) = 250
                CouleurLissage_R(12, 3) = 210
                CouleurLissage_G(12, 3) = 230
                CouleurLissage_B(12, 3) = 240
                ' Class 4 becomes (200, 210, 230), so from class 3 (210, 230, 240) green falls 20
                ' while red and blue fall 10.
                CouleurLissage_R(12, 4) = 200
                CouleurLissage_G(12, 4) = 210
                CouleurLissage_B(12, 4) = 230
                CouleurLissage_R(12, 5) = 190
                CouleurLissage_G(12, 5) = 200
                CouleurLissage_B(12, 5) = 220
                CouleurLissage_R(12, 6) = 180
                CouleurLissage_G(12, 6) = 180
                CouleurLissage_B(12, 6) = 220
                CouleurLissage_R(12, 7) = 170
                CouleurLissage_G(12, 7) = 170
                CouleurLissage_B(12, 7) = 200
                CouleurLissage_R(12, 8) = 160
                CouleurLissage_G(12, 8) = 150
                CouleurLissage_B(12, 8) = 190
                CouleurLissage_R(12, 9) = 160
                CouleurLissage_G(12, 9) = 120
                CouleurLissage_B(12, 9) = 190
                CouleurLissage_R(12, 10) = 150
                CouleurLissage_G(12, 10) = 90
                CouleurLissage_B(12, 10) = 170
                CouleurLissage_R(12, 11) = 120
                CouleurLissage_G(12, 11) = 60
                CouleurLissage_B(12, 11) = 130
                CouleurLissage_R(12, 12) = 80
                CouleurLissage_G(12, 12) = 40
                CouleurLissage_B(12, 12) = 110

            ' Same as the 12-class row without (170, 170, 200), which was its class 7.
            Case 11

                CouleurLissage_R(11, 1) = 240
                CouleurLissage_G(11, 1) = 255
                CouleurLissage_B(11, 1) = 255
                CouleurLissage_R(11, 2) = 220
                CouleurLissage_G(11, 2) = 250
                CouleurLissage_B(11, 2) = 250
                CouleurLissage_R(11, 3) = 210
                CouleurLissage_G(11, 3) = 230
                CouleurLissage_B(11, 3) = 240
                CouleurLissage_R(11, 4) = 200
                CouleurLissage_G(11, 4) = 210
                CouleurLissage_B(11, 4) = 230
                CouleurLissage_R(11, 5) = 190
                CouleurLissage_G(11, 5) = 200
                CouleurLissage_B(11, 5) = 220
                CouleurLissage_R(11, 6) = 180
                CouleurLissage_G(11, 6) = 180
                CouleurLissage_B(11, 6) = 220
                ' Class 7 is now (160, 150, 190). From class 6 (180, 180, 220), red falls 20 and
                ' green and blue fall 30 each.
                CouleurLissage_R(11, 7) = 160
                CouleurLissage_G(11, 7) = 150
                CouleurLissage_B(11, 7) = 190
                CouleurLissage_R(11, 8) = 160
                CouleurLissage_G(11, 8) = 120
                CouleurLissage_B(11, 8) = 190
                CouleurLissage_R(11, 9) = 150
                CouleurLissage_G(11, 9) = 90
                CouleurLissage_B(11, 9) = 170
                CouleurLissage_R(11, 10) = 120
                CouleurLissage_G(11, 10) = 60
                CouleurLissage_B(11, 10) = 130
                CouleurLissage_R(11, 11) = 80
                CouleurLissage_G(11, 11) = 40
                CouleurLissage_B(11, 11) = 110

            ' Colours 2, 3, 5, 7, 9, 11, 13, 15, 17 and 19 of the 20-class list. Class 1 starts at
            ' (230, 250, 250) here rather than the (240, 255, 255) used for 11 classes and more.
            ' From this count down, the lightest class never gets lighter as the count shrinks.
            Case 10

                CouleurLissage_R(10, 1) = 230
                CouleurLissage_G(10, 1) = 250
                CouleurLissage_B(10, 1) = 250
                ' Classes 1 and 2 differ only in red, 230 against 220, which is the smallest gap
                ' in this row. The step from class 4 (200, 210, 230) to class 5 (180, 180, 220) is
                ' where red and green become equal.
                CouleurLissage_R(10, 2) = 220
                CouleurLissage_G(10, 2) = 250
                CouleurLissage_B(10, 2) = 250
                CouleurLissage_R(10, 3) = 210
                CouleurLissage_G(10, 3) = 230
                CouleurLissage_B(10, 3) = 240
                CouleurLissage_R(10, 4) = 200
                CouleurLissage_G(10, 4) = 210
                CouleurLissage_B(10, 4) = 230
                CouleurLissage_R(10, 5) = 180
                CouleurLissage_G(10, 5) = 180
                CouleurLissage_B(10, 5) = 220
                CouleurLissage_R(10, 6) = 160
                CouleurLissage_G(10, 6) = 150
                CouleurLissage_B(10, 6) = 190
                CouleurLissage_R(10, 7) = 160
                CouleurLissage_G(10, 7) = 120
                CouleurLissage_B(10, 7) = 190
                CouleurLissage_R(10, 8) = 150
                CouleurLissage_G(10, 8) = 90
                CouleurLissage_B(10, 8) = 170
                CouleurLissage_R(10, 9) = 120
                CouleurLissage_G(10, 9) = 60
                ' Class 9 here, (120, 60, 130), is the same colour that ends the 5-class and
                ' 6-class rows.
                CouleurLissage_B(10, 9) = 130
                CouleurLissage_R(10, 10) = 80
                CouleurLissage_G(10, 10) = 40
                CouleurLissage_B(10, 10) = 110

            ' Takes the even colours 2 to 16 of the 20-class list, then colour 19, as classes 1 to
            ' 9.
            Case 9

                CouleurLissage_R(9, 1) = 230
                CouleurLissage_G(9, 1) = 250
                CouleurLissage_B(9, 1) = 250
                CouleurLissage_R(9, 2) = 220
                CouleurLissage_G(9, 2) = 240
                CouleurLissage_B(9, 2) = 240
                CouleurLissage_R(9, 3) = 200
                CouleurLissage_G(9, 3) = 220
                CouleurLissage_B(9, 3) = 230
                CouleurLissage_R(9, 4) = 190
                CouleurLissage_G(9, 4) = 200
                CouleurLissage_B(9, 4) = 220
                CouleurLissage_R(9, 5) = 170
                CouleurLissage_G(9, 5) = 170
                CouleurLissage_B(9, 5) = 200
                CouleurLissage_R(9, 6) = 160
                CouleurLissage_G(9, 6) = 140
                CouleurLissage_B(9, 6) = 190
                ' Class 7 (150, 90, 190) keeps the blue 190 of class 6 while green falls 50 from
                ' 140, the largest green step in this row.
                CouleurLissage_R(9, 7) = 150
                CouleurLissage_G(9, 7) = 90
                CouleurLissage_B(9, 7) = 190
                CouleurLissage_R(9, 8) = 130
                CouleurLissage_G(9, 8) = 70
                CouleurLissage_B(9, 8) = 150
                ' The last step, from (130, 70, 150) to (80, 40, 110), lowers red 50, green 30 and
                ' blue 40. No other step in this row is as large in total.
                CouleurLissage_R(9, 9) = 80
                CouleurLissage_G(9, 9) = 40
                CouleurLissage_B(9, 9) = 110

            ' Colours 2, 4, 7, 9, 11, 14, 16 and 19 of the 20-class list.
            Case 8

                ' Classes 1 and 2 match those of the 9-class row, (230, 250, 250) and (220, 240,
                ' 240). The two rows first differ at class 3, where green is 210 here against 220
                ' there.
                CouleurLissage_R(8, 1) = 230
                CouleurLissage_G(8, 1) = 250
                CouleurLissage_B(8, 1) = 250
                CouleurLissage_R(8, 2) = 220
                CouleurLissage_G(8, 2) = 240
                CouleurLissage_B(8, 2) = 240
                CouleurLissage_R(8, 3) = 200
                CouleurLissage_G(8, 3) = 210
                CouleurLissage_B(8, 3) = 230
                CouleurLissage_R(8, 4) = 180
                CouleurLissage_G(8, 4) = 180
                CouleurLissage_B(8, 4) = 220
                CouleurLissage_R(8, 5) = 160
                CouleurLissage_G(8, 5) = 150
                CouleurLissage_B(8, 5) = 190
                ' Class 6 (150, 90, 190) follows (160, 150, 190). Blue holds and green falls 60,
                ' so this step is nearly all green.
                CouleurLissage_R(8, 6) = 150
                CouleurLissage_G(8, 6) = 90
                CouleurLissage_B(8, 6) = 190
                CouleurLissage_R(8, 7) = 130
                CouleurLissage_G(8, 7) = 70
                CouleurLissage_B(8, 7) = 150
                CouleurLissage_R(8, 8) = 80
                CouleurLissage_G(8, 8) = 40
                CouleurLissage_B(8, 8) = 110

            ' Colours 2, 5, 8, 10, 13, 15 and 18 of the 20-class list. From 7 classes down, the
            ' darkest class is lighter than the (80, 40, 110) of the 8 to 14 rows. It is (100, 50,
            ' 120) here, then (120, 60, 130) for 5 and 6 classes and (130, 70, 150) for 2 to 4.
            Case 7

                ' Class 1 is the same (230, 250, 250) that starts the 8, 9 and 10 class rows.
                CouleurLissage_R(7, 1) = 230
                CouleurLissage_G(7, 1) = 250
                CouleurLissage_B(7, 1) = 250
                CouleurLissage_R(7, 2) = 210
                CouleurLissage_G(7, 2) = 230
                CouleurLissage_B(7, 2) = 240
                CouleurLissage_R(7, 3) = 190
                CouleurLissage_G(7, 3) = 200
                CouleurLissage_B(7, 3) = 220
                CouleurLissage_R(7, 4) = 170
                CouleurLissage_G(7, 4) = 170
                CouleurLissage_B(7, 4) = 200
                CouleurLissage_R(7, 5) = 160
                CouleurLissage_G(7, 5) = 120
                CouleurLissage_B(7, 5) = 190
                CouleurLissage_R(7, 6) = 150
                CouleurLissage_G(7, 6) = 90
                CouleurLissage_B(7, 6) = 170
                ' The last step lowers red 50, green 40 and blue 50, going from (150, 90, 170) to
                ' (100, 50, 120).
                CouleurLissage_R(7, 7) = 100
                CouleurLissage_G(7, 7) = 50
                CouleurLissage_B(7, 7) = 120

            ' Colours 3, 6, 9, 11, 14 and 17 of the 20-class list.
            Case 6

                ' With 6 classes the ramp starts at (220, 250, 250), so no class in this row uses
                ' the red 230 or 240 of the longer rows.
                CouleurLissage_R(6, 1) = 220
                CouleurLissage_G(6, 1) = 250
                CouleurLissage_B(6, 1) = 250
                CouleurLissage_R(6, 2) = 200
                CouleurLissage_G(6, 2) = 220
                CouleurLissage_B(6, 2) = 230
                CouleurLissage_R(6, 3) = 180
                CouleurLissage_G(6, 3) = 180
                CouleurLissage_B(6, 3) = 220
                CouleurLissage_R(6, 4) = 160
                CouleurLissage_G(6, 4) = 150
                CouleurLissage_B(6, 4) = 190
                CouleurLissage_R(6, 5) = 150
                CouleurLissage_G(6, 5) = 90
                CouleurLissage_B(6, 5) = 190
                ' Blue falls 60 from class 5 to class 6, from 190 to 130, while red and green fall
                ' 30 each.
                CouleurLissage_R(6, 6) = 120
                CouleurLissage_G(6, 6) = 60
                CouleurLissage_B(6, 6) = 130

            ' Colours 3, 7, 10, 14 and 17 of the 20-class list.
            Case 5

                ' As a traced lookup, an item in class 3 of a 5-class map reads
                ' CouleurLissage_R(5, 3), _G(5, 3) and _B(5, 3). This branch sets them to (170,
                ' 170, 200).
                CouleurLissage_R(5, 1) = 220
                CouleurLissage_G(5, 1) = 250
                CouleurLissage_B(5, 1) = 250
                CouleurLissage_R(5, 2) = 200
                CouleurLissage_G(5, 2) = 210
                CouleurLissage_B(5, 2) = 230
                CouleurLissage_R(5, 3) = 170
                CouleurLissage_G(5, 3) = 170
                CouleurLissage_B(5, 3) = 200
                ' Class 4 (150, 90, 190) comes after (170, 170, 200), with green down 80 and blue
                ' down only 10.
                CouleurLissage_R(5, 4) = 150
                CouleurLissage_G(5, 4) = 90
                CouleurLissage_B(5, 4) = 190
                CouleurLissage_R(5, 5) = 120
                CouleurLissage_G(5, 5) = 60
                CouleurLissage_B(5, 5) = 130

            ' Colours 5, 8, 12 and 16 of the 20-class list.
            Case 4

                ' With 4 classes, even class 1 has red 210, so the first ramp colour sits further
                ' from the white class 0 than in any longer row, all of which start at red 220 or
                ' more.
                CouleurLissage_R(4, 1) = 210
                CouleurLissage_G(4, 1) = 230
                CouleurLissage_B(4, 1) = 240
                CouleurLissage_R(4, 2) = 190
                CouleurLissage_G(4, 2) = 200
                CouleurLissage_B(4, 2) = 220
                CouleurLissage_R(4, 3) = 160
                CouleurLissage_G(4, 3) = 140
                CouleurLissage_B(4, 3) = 190
                CouleurLissage_R(4, 4) = 130
                CouleurLissage_G(4, 4) = 70
                CouleurLissage_B(4, 4) = 150

            ' Colours 6, 11 and 16 of the 20-class list.
            Case 3

                ' Class 1 here is (200, 220, 230). The 3-class ramp therefore runs from this
                ' colour to (130, 70, 150), a drop of 70 in red, 150 in green and 80 in blue.
                CouleurLissage_R(3, 1) = 200
                CouleurLissage_G(3, 1) = 220
                CouleurLissage_B(3, 1) = 230
                CouleurLissage_R(3, 2) = 160
                CouleurLissage_G(3, 2) = 150
                CouleurLissage_B(3, 2) = 190
                CouleurLissage_R(3, 3) = 130
                CouleurLissage_G(3, 3) = 70
                CouleurLissage_B(3, 3) = 150

            ' Colours 7 and 16 of the 20-class list, so the two classes sit well apart on the
            ' ramp.
            Case 2

                ' The two classes differ by 70 in red, 140 in green and 80 in blue.
                CouleurLissage_R(2, 1) = 200
                CouleurLissage_G(2, 1) = 210
                CouleurLissage_B(2, 1) = 230
                CouleurLissage_R(2, 2) = 130
                CouleurLissage_G(2, 2) = 70
                CouleurLissage_B(2, 2) = 150

            ' A single class gets colour 13 of the 20-class list, a mid-ramp violet rather than
            ' either end of the ramp.
            Case 1

                ' Row 1 ends up with two entries, the white class 0 and this one, so a reader of
                ' columns 0 and 1 sees white and then (160, 120, 190).
                CouleurLissage_R(1, 1) = 160
                CouleurLissage_G(1, 1) = 120
                CouleurLissage_B(1, 1) = 190

        End Select
    End Sub

#End Region


End Module
