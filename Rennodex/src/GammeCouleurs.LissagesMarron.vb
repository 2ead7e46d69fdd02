' Fills one row of three colour tables on _initialisations with a brown scale that runs from light
' to dark. The single method first finds the class count, either from form controls or from Nclas
' depending on the map type. It uses that count as the row index, writes white at class 0, and
' then writes a hard-coded RGB triple for each class from 1 to the count. Every count from 1 to 20
' has its own literal list, and each list is drawn in order from the twenty triples of the
' 20-class list. A row holds this scale only after the method has run while that count was in
' effect.
Partial Module GAMMES_COULEURS

    ''' <summary>
    ''' Writes the brown scale for the current class count Ncol into row Ncol of CouleurLissage_R,
    ''' CouleurLissage_G and CouleurLissage_B, with the second index being the class. Class 0 is
    ''' white (255, 255, 255), and classes 1 to Ncol run from light to dark. Nothing is returned,
    ''' and a call for one class count does not refresh the rows of any other count.
    ''' </summary>
    Public Sub CouleurLissagesMarron()
        ' Ncol is both the row index and the number of classes filled. Both arms of the Select
        ' below assign it before first use, so its default of 0 never drives the writes by
        ' accident.
        Dim Ncol As Integer
        ' TypeCarteEnCours is matched as a string against the two labels in the next Case. A map
        ' type that should take its count from the form must be added to that label list, or it
        ' falls through to Nclas.
        Select Case _initialisations.TypeCarteEnCours
            Case "Lissages", "Huff"
                ' For "Lissages" and "Huff" maps the class count comes from the form, not from
                ' Nclas. It is read from NumericUpDown22 while GroupBox38 is enabled and from
                ' NumericUpDown5 otherwise. NumericUpDown.Value is a Decimal, and assigning it to
                ' an Integer converts it implicitly. Any fraction is rounded to the nearest
                ' integer with ties to even, so 2.5 becomes 2.
                If Fform1.GroupBox38.Enabled Then Ncol = Fform1.NumericUpDown22.Value Else Ncol = Fform1.NumericUpDown5.Value
            ' Every map type other than the two above takes its class count from Nclas, whatever
            ' the form controls hold.
            Case Else
                ' Nclas goes into Ncol with no range check. For example, Nclas = 0 gives Ncol = 0,
                ' so the call writes only the white entry at (0, 0) and no Case below fills
                ' anything.
                Ncol = _initialisations.Nclas
        End Select

        ' Class 0 is written before the class count is checked, so it is set even when Ncol
        ' matches no case below. For Ncol outside 1 to 20 it is the only entry this call writes,
        ' and the rest of that row keeps whatever it held before. Only row Ncol of each table is
        ' touched, so the rows for other class counts stay as earlier calls left them.
        _initialisations.CouleurLissage_R(Ncol, 0) = 255
        ' Red, green and blue of class 0 are all 255. Changing only one of the three would tint
        ' class 0, and that would apply to every count, because each call rewrites this entry in
        ' its own row.
        _initialisations.CouleurLissage_G(Ncol, 0) = 255
        _initialisations.CouleurLissage_B(Ncol, 0) = 255

        ' Every colour written below is one of the twenty triples of the Case 20 row, kept in the
        ' same order, so a smaller class count is a selection from that row rather than a separate
        ' scale. Across the Case 20 row none of R, G or B ever rises from one class to the next,
        ' and so the same holds in every row: a higher class is never lighter in any channel. An
        ' edit that breaks that order in one case leaves that class count as the only one whose
        ' scale is not monotone. The comments below call the entries of the Case 20 row steps 1 to
        ' 20.
        Select Case Ncol
            ' This is the reference row: steps 1 to 20 in order, from (255, 255, 210) down to (50,
            ' 40, 35). Every other case writes its own copies of these triples, so changing a
            ' value here leaves the same triple unchanged in the other cases.
            Case 20
                ' Step 1 is the palest brown. Copies sit at class 1 of rows 10 to 19, and rows 1
                ' to 9 never use this triple.
                _initialisations.CouleurLissage_R(20, 1) = 255 : _initialisations.CouleurLissage_G(20, 1) = 255 : _initialisations.CouleurLissage_B(20, 1) = 210
                ' Step 2 differs from step 1 only in blue (210 against 180). It is copied at class
                ' 2 of rows 11 to 19 and nowhere below 11, because row 10 goes from step 1
                ' straight to step 3.
                _initialisations.CouleurLissage_R(20, 2) = 255 : _initialisations.CouleurLissage_G(20, 2) = 255 : _initialisations.CouleurLissage_B(20, 2) = 180
                ' Step 3 is the most reused light step: class 3 of rows 12 to 19, class 2 of row
                ' 10, and class 1 of every row from 3 to 9. Row 11 is the only count from 3 to 20
                ' without it. An edit meant to change the light end of the small scales has to be
                ' repeated in those rows.
                _initialisations.CouleurLissage_R(20, 3) = 255 : _initialisations.CouleurLissage_G(20, 3) = 240 : _initialisations.CouleurLissage_B(20, 3) = 150
                ' Step 4 appears at class 4 of rows 12 to 19 and at class 3 of row 11, where it
                ' takes the place of step 3. From step 3, green falls 10 and blue falls 20.
                _initialisations.CouleurLissage_R(20, 4) = 255 : _initialisations.CouleurLissage_G(20, 4) = 230 : _initialisations.CouleurLissage_B(20, 4) = 130
                ' Step 5 appears at class 5 of rows 12 to 19, class 4 of row 11, class 3 of row 10
                ' and class 2 of rows 5 to 9. Rows 3 and 4 go from step 3 straight to a darker
                ' step and skip it.
                _initialisations.CouleurLissage_R(20, 5) = 255 : _initialisations.CouleurLissage_G(20, 5) = 220 : _initialisations.CouleurLissage_B(20, 5) = 120
                ' Step 6 is the first step where red leaves 255, dropping to 250. It is copied at
                ' class 6 of rows 12 to 19 and class 5 of row 11, and no row below 11 uses it.
                _initialisations.CouleurLissage_R(20, 6) = 250 : _initialisations.CouleurLissage_G(20, 6) = 200 : _initialisations.CouleurLissage_B(20, 6) = 110
                ' Step 7 appears at class 7 of rows 16 to 19, class 4 of row 10, class 3 of row 9
                ' and class 1 of row 2. Rows 11 to 15 and 3 to 8 skip it. In rows 14 and 15, the
                ' class after step 6 is step 8.
                _initialisations.CouleurLissage_R(20, 7) = 240 : _initialisations.CouleurLissage_G(20, 7) = 190 : _initialisations.CouleurLissage_B(20, 7) = 90
                ' Step 8 appears at class 8 of rows 16 to 19 and class 7 of rows 14 and 15, and no
                ' row below 14 uses it. Red stays at 240 from step 7, while green drops 20 and
                ' blue drops 15.
                _initialisations.CouleurLissage_R(20, 8) = 240 : _initialisations.CouleurLissage_G(20, 8) = 170 : _initialisations.CouleurLissage_B(20, 8) = 75
                ' Step 9 appears in every row from 4 to 20. It sits at class 9 of rows 16 to 19,
                ' class 8 of rows 14 and 15, class 7 of rows 12 and 13, class 6 of row 11, class 5
                ' of row 10, class 4 of row 9, class 3 of rows 5 to 8 and class 2 of row 4. Only
                ' rows 1 to 3 lack it.
                _initialisations.CouleurLissage_R(20, 9) = 230 : _initialisations.CouleurLissage_G(20, 9) = 160 : _initialisations.CouleurLissage_B(20, 9) = 65
                ' Step 10 is the least used step: only class 10 of rows 17 to 19 repeats it. It
                ' differs from step 11 only in green (140 against 130), so the rows that drop it
                ' keep a neighbour just 10 green units away.
                _initialisations.CouleurLissage_R(20, 10) = 220 : _initialisations.CouleurLissage_G(20, 10) = 140 : _initialisations.CouleurLissage_B(20, 10) = 60
                ' Step 11 appears at class 11 of rows 17 to 19, class 10 of row 16, class 9 of
                ' rows 14 and 15, class 8 of rows 12 and 13, class 7 of row 11, class 6 of row 10,
                ' class 5 of row 9 and class 4 of row 8. In row 3 it is class 2, the middle
                ' colour. Rows 1, 2 and 4 to 7 skip it.
                _initialisations.CouleurLissage_R(20, 11) = 220 : _initialisations.CouleurLissage_G(20, 11) = 130 : _initialisations.CouleurLissage_B(20, 11) = 60
                ' Step 12 is used again only at class 12 of rows 18 and 19. Every row from 17 down
                ' passes from step 11 to step 13 or further. Blue stays at 60 from step 10 through
                ' step 13, so only red and green tell these steps apart.
                _initialisations.CouleurLissage_R(20, 12) = 200 : _initialisations.CouleurLissage_G(20, 12) = 110 : _initialisations.CouleurLissage_B(20, 12) = 60
                ' Step 13 appears at class 13 of rows 18 and 19, class 12 of row 17, class 11 of
                ' row 16, class 10 of rows 14 and 15, class 9 of row 13, class 7 of row 10, class
                ' 6 of row 9, class 5 of row 8, class 4 of rows 5 to 7 and class 3 of row 4. Rows
                ' 1 to 3, 11 and 12 lack it.
                _initialisations.CouleurLissage_R(20, 13) = 190 : _initialisations.CouleurLissage_G(20, 13) = 100 : _initialisations.CouleurLissage_B(20, 13) = 60
                ' Step 14 appears at class 14 of rows 18 and 19, class 13 of row 17, class 12 of
                ' row 16, class 11 of rows 14 and 15, class 10 of row 13, class 9 of row 12 and
                ' class 8 of row 11. Rows 1 to 10 use only odd steps, so none of them holds this
                ' triple.
                _initialisations.CouleurLissage_R(20, 14) = 170 : _initialisations.CouleurLissage_G(20, 14) = 85 : _initialisations.CouleurLissage_B(20, 14) = 50
                ' Step 15 appears at class 15 of rows 18 and 19, class 14 of row 17, class 13 of
                ' row 16 and class 12 of row 15. It also sits at class 8 of row 10, class 7 of row
                ' 9, class 6 of row 8, class 5 of row 7, class 2 of row 2 and class 1 of row 1.
                ' Rows 3 to 6 and 11 to 14 skip it.
                _initialisations.CouleurLissage_R(20, 15) = 150 : _initialisations.CouleurLissage_G(20, 15) = 75 : _initialisations.CouleurLissage_B(20, 15) = 40
                ' Step 16 sits at class 16 of rows 18 and 19, then one class lower in each smaller
                ' row: 15 in row 17, 14 in 16, 13 in 15, 12 in 14, 11 in 13, 10 in 12 and 9 in 11.
                ' It is an even step, so rows 1 to 10 never use it.
                _initialisations.CouleurLissage_R(20, 16) = 120 : _initialisations.CouleurLissage_G(20, 16) = 55 : _initialisations.CouleurLissage_B(20, 16) = 40
                ' Step 17 appears at class 17 of row 19, and again at class 9 of row 10, 8 of row
                ' 9, 7 of row 8, 6 of row 7, 5 of rows 5 and 6, 4 of row 4 and 3 of row 3. Rows 11
                ' to 18 all skip it and go from step 16 to step 18. It is the darkest class of
                ' rows 3 to 5.
                _initialisations.CouleurLissage_R(20, 17) = 100 : _initialisations.CouleurLissage_G(20, 17) = 45 : _initialisations.CouleurLissage_B(20, 17) = 35
                ' Step 18 differs from step 17 only in red (90 against 100). It sits at class 18
                ' of row 19, class 17 of row 18, and one class lower in each smaller row down to
                ' class 10 of row 11. It is an even step, so no row from 1 to 10 uses it.
                _initialisations.CouleurLissage_R(20, 18) = 90 : _initialisations.CouleurLissage_G(20, 18) = 45 : _initialisations.CouleurLissage_B(20, 18) = 35
                ' Step 19 differs from step 18 only in red (65 against 90). It is the darkest
                ' class of rows 6 to 10, at class N of row N, and it appears nowhere in rows 11 to
                ' 19.
                _initialisations.CouleurLissage_R(20, 19) = 65 : _initialisations.CouleurLissage_G(20, 19) = 45 : _initialisations.CouleurLissage_B(20, 19) = 35
                ' Step 20 is the last class of every row from 11 to 19, at class N of row N. No
                ' row from 1 to 10 reaches it.
                _initialisations.CouleurLissage_R(20, 20) = 50 : _initialisations.CouleurLissage_G(20, 20) = 40 : _initialisations.CouleurLissage_B(20, 20) = 35
            ' Uses steps 1 to 18 and 20, leaving out only step 19 (65, 45, 35). Class 19 is
            ' therefore the same darkest brown as class 20 of the 20-class scale.
            Case 19
                _initialisations.CouleurLissage_R(19, 1) = 255 : _initialisations.CouleurLissage_G(19, 1) = 255 : _initialisations.CouleurLissage_B(19, 1) = 210
                _initialisations.CouleurLissage_R(19, 2) = 255 : _initialisations.CouleurLissage_G(19, 2) = 255 : _initialisations.CouleurLissage_B(19, 2) = 180
                _initialisations.CouleurLissage_R(19, 3) = 255 : _initialisations.CouleurLissage_G(19, 3) = 240 : _initialisations.CouleurLissage_B(19, 3) = 150
                _initialisations.CouleurLissage_R(19, 4) = 255 : _initialisations.CouleurLissage_G(19, 4) = 230 : _initialisations.CouleurLissage_B(19, 4) = 130
                _initialisations.CouleurLissage_R(19, 5) = 255 : _initialisations.CouleurLissage_G(19, 5) = 220 : _initialisations.CouleurLissage_B(19, 5) = 120
                _initialisations.CouleurLissage_R(19, 6) = 250 : _initialisations.CouleurLissage_G(19, 6) = 200 : _initialisations.CouleurLissage_B(19, 6) = 110
                _initialisations.CouleurLissage_R(19, 7) = 240 : _initialisations.CouleurLissage_G(19, 7) = 190 : _initialisations.CouleurLissage_B(19, 7) = 90
                _initialisations.CouleurLissage_R(19, 8) = 240 : _initialisations.CouleurLissage_G(19, 8) = 170 : _initialisations.CouleurLissage_B(19, 8) = 75
                _initialisations.CouleurLissage_R(19, 9) = 230 : _initialisations.CouleurLissage_G(19, 9) = 160 : _initialisations.CouleurLissage_B(19, 9) = 65
                _initialisations.CouleurLissage_R(19, 10) = 220 : _initialisations.CouleurLissage_G(19, 10) = 140 : _initialisations.CouleurLissage_B(19, 10) = 60
                _initialisations.CouleurLissage_R(19, 11) = 220 : _initialisations.CouleurLissage_G(19, 11) = 130 : _initialisations.CouleurLissage_B(19, 11) = 60
                _initialisations.CouleurLissage_R(19, 12) = 200 : _initialisations.CouleurLissage_G(19, 12) = 110 : _initialisations.CouleurLissage_B(19, 12) = 60
                _initialisations.CouleurLissage_R(19, 13) = 190 : _initialisations.CouleurLissage_G(19, 13) = 100 : _initialisations.CouleurLissage_B(19, 13) = 60
                _initialisations.CouleurLissage_R(19, 14) = 170 : _initialisations.CouleurLissage_G(19, 14) = 85 : _initialisations.CouleurLissage_B(19, 14) = 50
                _initialisations.CouleurLissage_R(19, 15) = 150 : _initialisations.CouleurLissage_G(19, 15) = 75 : _initialisations.CouleurLissage_B(19, 15) = 40
                _initialisations.CouleurLissage_R(19, 16) = 120 : _initialisations.CouleurLissage_G(19, 16) = 55 : _initialisations.CouleurLissage_B(19, 16) = 40
                _initialisations.CouleurLissage_R(19, 17) = 100 : _initialisations.CouleurLissage_G(19, 17) = 45 : _initialisations.CouleurLissage_B(19, 17) = 35
                ' Class 18 is step 18 (90, 45, 35), and the next class jumps straight to step 20.
                ' That is a fall of 40 in red and 5 in green, with blue held at 35.
                _initialisations.CouleurLissage_R(19, 18) = 90 : _initialisations.CouleurLissage_G(19, 18) = 45 : _initialisations.CouleurLissage_B(19, 18) = 35
                ' Row 20 has (65, 45, 35) at class 19, but this row has (50, 40, 35) there. An
                ' area in class 19 therefore changes colour when the count switches between 19 and
                ' 20.
                _initialisations.CouleurLissage_R(19, 19) = 50 : _initialisations.CouleurLissage_G(19, 19) = 40 : _initialisations.CouleurLissage_B(19, 19) = 35
            ' Uses steps 1 to 16, 18 and 20, leaving out steps 17 and 19.
            Case 18
                ' Rows 18, 19 and 20 hold equal triples for classes 1 to 16. An edit to one of
                ' those classes in one row leaves the other two rows with the old value.
                _initialisations.CouleurLissage_R(18, 1) = 255 : _initialisations.CouleurLissage_G(18, 1) = 255 : _initialisations.CouleurLissage_B(18, 1) = 210
                _initialisations.CouleurLissage_R(18, 2) = 255 : _initialisations.CouleurLissage_G(18, 2) = 255 : _initialisations.CouleurLissage_B(18, 2) = 180
                _initialisations.CouleurLissage_R(18, 3) = 255 : _initialisations.CouleurLissage_G(18, 3) = 240 : _initialisations.CouleurLissage_B(18, 3) = 150
                _initialisations.CouleurLissage_R(18, 4) = 255 : _initialisations.CouleurLissage_G(18, 4) = 230 : _initialisations.CouleurLissage_B(18, 4) = 130
                _initialisations.CouleurLissage_R(18, 5) = 255 : _initialisations.CouleurLissage_G(18, 5) = 220 : _initialisations.CouleurLissage_B(18, 5) = 120
                _initialisations.CouleurLissage_R(18, 6) = 250 : _initialisations.CouleurLissage_G(18, 6) = 200 : _initialisations.CouleurLissage_B(18, 6) = 110
                _initialisations.CouleurLissage_R(18, 7) = 240 : _initialisations.CouleurLissage_G(18, 7) = 190 : _initialisations.CouleurLissage_B(18, 7) = 90
                _initialisations.CouleurLissage_R(18, 8) = 240 : _initialisations.CouleurLissage_G(18, 8) = 170 : _initialisations.CouleurLissage_B(18, 8) = 75
                _initialisations.CouleurLissage_R(18, 9) = 230 : _initialisations.CouleurLissage_G(18, 9) = 160 : _initialisations.CouleurLissage_B(18, 9) = 65
                _initialisations.CouleurLissage_R(18, 10) = 220 : _initialisations.CouleurLissage_G(18, 10) = 140 : _initialisations.CouleurLissage_B(18, 10) = 60
                _initialisations.CouleurLissage_R(18, 11) = 220 : _initialisations.CouleurLissage_G(18, 11) = 130 : _initialisations.CouleurLissage_B(18, 11) = 60
                _initialisations.CouleurLissage_R(18, 12) = 200 : _initialisations.CouleurLissage_G(18, 12) = 110 : _initialisations.CouleurLissage_B(18, 12) = 60
                _initialisations.CouleurLissage_R(18, 13) = 190 : _initialisations.CouleurLissage_G(18, 13) = 100 : _initialisations.CouleurLissage_B(18, 13) = 60
                _initialisations.CouleurLissage_R(18, 14) = 170 : _initialisations.CouleurLissage_G(18, 14) = 85 : _initialisations.CouleurLissage_B(18, 14) = 50
                _initialisations.CouleurLissage_R(18, 15) = 150 : _initialisations.CouleurLissage_G(18, 15) = 75 : _initialisations.CouleurLissage_B(18, 15) = 40
                _initialisations.CouleurLissage_R(18, 16) = 120 : _initialisations.CouleurLissage_G(18, 16) = 55 : _initialisations.CouleurLissage_B(18, 16) = 40
                ' Row 20 has (100, 45, 35) at class 17, while this row has (90, 45, 35) there, a
                ' difference of 10 in red only.
                _initialisations.CouleurLissage_R(18, 17) = 90 : _initialisations.CouleurLissage_G(18, 17) = 45 : _initialisations.CouleurLissage_B(18, 17) = 35
                _initialisations.CouleurLissage_R(18, 18) = 50 : _initialisations.CouleurLissage_G(18, 18) = 40 : _initialisations.CouleurLissage_B(18, 18) = 35
            ' Uses steps 1 to 11, 13 to 16, 18 and 20. From class 12 on, each class sits further
            ' along the scale than its own number; for example, class 12 is step 13 (190, 100,
            ' 60).
            Case 17
                ' Rows 17 to 20 hold equal triples for classes 1 to 11. This is the only run of
                ' shared classes that includes step 10.
                _initialisations.CouleurLissage_R(17, 1) = 255 : _initialisations.CouleurLissage_G(17, 1) = 255 : _initialisations.CouleurLissage_B(17, 1) = 210
                _initialisations.CouleurLissage_R(17, 2) = 255 : _initialisations.CouleurLissage_G(17, 2) = 255 : _initialisations.CouleurLissage_B(17, 2) = 180
                _initialisations.CouleurLissage_R(17, 3) = 255 : _initialisations.CouleurLissage_G(17, 3) = 240 : _initialisations.CouleurLissage_B(17, 3) = 150
                _initialisations.CouleurLissage_R(17, 4) = 255 : _initialisations.CouleurLissage_G(17, 4) = 230 : _initialisations.CouleurLissage_B(17, 4) = 130
                _initialisations.CouleurLissage_R(17, 5) = 255 : _initialisations.CouleurLissage_G(17, 5) = 220 : _initialisations.CouleurLissage_B(17, 5) = 120
                _initialisations.CouleurLissage_R(17, 6) = 250 : _initialisations.CouleurLissage_G(17, 6) = 200 : _initialisations.CouleurLissage_B(17, 6) = 110
                _initialisations.CouleurLissage_R(17, 7) = 240 : _initialisations.CouleurLissage_G(17, 7) = 190 : _initialisations.CouleurLissage_B(17, 7) = 90
                _initialisations.CouleurLissage_R(17, 8) = 240 : _initialisations.CouleurLissage_G(17, 8) = 170 : _initialisations.CouleurLissage_B(17, 8) = 75
                _initialisations.CouleurLissage_R(17, 9) = 230 : _initialisations.CouleurLissage_G(17, 9) = 160 : _initialisations.CouleurLissage_B(17, 9) = 65
                _initialisations.CouleurLissage_R(17, 10) = 220 : _initialisations.CouleurLissage_G(17, 10) = 140 : _initialisations.CouleurLissage_B(17, 10) = 60
                _initialisations.CouleurLissage_R(17, 11) = 220 : _initialisations.CouleurLissage_G(17, 11) = 130 : _initialisations.CouleurLissage_B(17, 11) = 60
                ' Class 12 is (190, 100, 60). From class 11 (220, 130, 60), red and green both
                ' fall 30 while blue stays at 60, because step 12 is skipped.
                _initialisations.CouleurLissage_R(17, 12) = 190 : _initialisations.CouleurLissage_G(17, 12) = 100 : _initialisations.CouleurLissage_B(17, 12) = 60
                _initialisations.CouleurLissage_R(17, 13) = 170 : _initialisations.CouleurLissage_G(17, 13) = 85 : _initialisations.CouleurLissage_B(17, 13) = 50
                _initialisations.CouleurLissage_R(17, 14) = 150 : _initialisations.CouleurLissage_G(17, 14) = 75 : _initialisations.CouleurLissage_B(17, 14) = 40
                _initialisations.CouleurLissage_R(17, 15) = 120 : _initialisations.CouleurLissage_G(17, 15) = 55 : _initialisations.CouleurLissage_B(17, 15) = 40
                ' Class 16 is step 18 (90, 45, 35). It is reached from step 16 (120, 55, 40) by
                ' skipping step 17, so red falls 30 in one class.
                _initialisations.CouleurLissage_R(17, 16) = 90 : _initialisations.CouleurLissage_G(17, 16) = 45 : _initialisations.CouleurLissage_B(17, 16) = 35
                _initialisations.CouleurLissage_R(17, 17) = 50 : _initialisations.CouleurLissage_G(17, 17) = 40 : _initialisations.CouleurLissage_B(17, 17) = 35

            ' Uses steps 1 to 9, 11, 13 to 16, 18 and 20. Class 10 is step 11 (220, 130, 60), not
            ' step 10 (220, 140, 60).
            Case 16
                ' Rows 16 to 20 hold equal triples for classes 1 to 9, and they first differ at
                ' class 10.
                _initialisations.CouleurLissage_R(16, 1) = 255 : _initialisations.CouleurLissage_G(16, 1) = 255 : _initialisations.CouleurLissage_B(16, 1) = 210
                _initialisations.CouleurLissage_R(16, 2) = 255 : _initialisations.CouleurLissage_G(16, 2) = 255 : _initialisations.CouleurLissage_B(16, 2) = 180
                _initialisations.CouleurLissage_R(16, 3) = 255 : _initialisations.CouleurLissage_G(16, 3) = 240 : _initialisations.CouleurLissage_B(16, 3) = 150
                _initialisations.CouleurLissage_R(16, 4) = 255 : _initialisations.CouleurLissage_G(16, 4) = 230 : _initialisations.CouleurLissage_B(16, 4) = 130
                _initialisations.CouleurLissage_R(16, 5) = 255 : _initialisations.CouleurLissage_G(16, 5) = 220 : _initialisations.CouleurLissage_B(16, 5) = 120
                _initialisations.CouleurLissage_R(16, 6) = 250 : _initialisations.CouleurLissage_G(16, 6) = 200 : _initialisations.CouleurLissage_B(16, 6) = 110
                _initialisations.CouleurLissage_R(16, 7) = 240 : _initialisations.CouleurLissage_G(16, 7) = 190 : _initialisations.CouleurLissage_B(16, 7) = 90
                _initialisations.CouleurLissage_R(16, 8) = 240 : _initialisations.CouleurLissage_G(16, 8) = 170 : _initialisations.CouleurLissage_B(16, 8) = 75
                _initialisations.CouleurLissage_R(16, 9) = 230 : _initialisations.CouleurLissage_G(16, 9) = 160 : _initialisations.CouleurLissage_B(16, 9) = 65
                _initialisations.CouleurLissage_R(16, 10) = 220 : _initialisations.CouleurLissage_G(16, 10) = 130 : _initialisations.CouleurLissage_B(16, 10) = 60
                ' Class 11 is step 13. From class 10 (220, 130, 60), the scale falls 30 in red and
                ' green at once, the same jump as at class 12 of row 17.
                _initialisations.CouleurLissage_R(16, 11) = 190 : _initialisations.CouleurLissage_G(16, 11) = 100 : _initialisations.CouleurLissage_B(16, 11) = 60
                _initialisations.CouleurLissage_R(16, 12) = 170 : _initialisations.CouleurLissage_G(16, 12) = 85 : _initialisations.CouleurLissage_B(16, 12) = 50
                _initialisations.CouleurLissage_R(16, 13) = 150 : _initialisations.CouleurLissage_G(16, 13) = 75 : _initialisations.CouleurLissage_B(16, 13) = 40
                _initialisations.CouleurLissage_R(16, 14) = 120 : _initialisations.CouleurLissage_G(16, 14) = 55 : _initialisations.CouleurLissage_B(16, 14) = 40
                ' Class 15 is step 18 (90, 45, 35) and class 16 is step 20. From class 14 (120,
                ' 55, 40), red falls 30 and then 40.
                _initialisations.CouleurLissage_R(16, 15) = 90 : _initialisations.CouleurLissage_G(16, 15) = 45 : _initialisations.CouleurLissage_B(16, 15) = 35
                _initialisations.CouleurLissage_R(16, 16) = 50 : _initialisations.CouleurLissage_G(16, 16) = 40 : _initialisations.CouleurLissage_B(16, 16) = 35

            ' Uses steps 1 to 6, 8, 9, 11, 13 to 16, 18 and 20. Step 7 (240, 190, 90) is the first
            ' light step dropped as the count goes down.
            Case 15
                ' Rows 12 to 20 all hold steps 1 to 6 as classes 1 to 6. No row below 12 keeps all
                ' six.
                _initialisations.CouleurLissage_R(15, 1) = 255 : _initialisations.CouleurLissage_G(15, 1) = 255 : _initialisations.CouleurLissage_B(15, 1) = 210
                _initialisations.CouleurLissage_R(15, 2) = 255 : _initialisations.CouleurLissage_G(15, 2) = 255 : _initialisations.CouleurLissage_B(15, 2) = 180
                _initialisations.CouleurLissage_R(15, 3) = 255 : _initialisations.CouleurLissage_G(15, 3) = 240 : _initialisations.CouleurLissage_B(15, 3) = 150
                _initialisations.CouleurLissage_R(15, 4) = 255 : _initialisations.CouleurLissage_G(15, 4) = 230 : _initialisations.CouleurLissage_B(15, 4) = 130
                _initialisations.CouleurLissage_R(15, 5) = 255 : _initialisations.CouleurLissage_G(15, 5) = 220 : _initialisations.CouleurLissage_B(15, 5) = 120
                _initialisations.CouleurLissage_R(15, 6) = 250 : _initialisations.CouleurLissage_G(15, 6) = 200 : _initialisations.CouleurLissage_B(15, 6) = 110
                ' Class 7 is step 8 (240, 170, 75). From class 6 (250, 200, 110), red falls 10,
                ' green 30 and blue 35.
                _initialisations.CouleurLissage_R(15, 7) = 240 : _initialisations.CouleurLissage_G(15, 7) = 170 : _initialisations.CouleurLissage_B(15, 7) = 75
                _initialisations.CouleurLissage_R(15, 8) = 230 : _initialisations.CouleurLissage_G(15, 8) = 160 : _initialisations.CouleurLissage_B(15, 8) = 65
                ' Class 9 is step 11 (220, 130, 60), which skips step 10. No row below 17 uses
                ' step 10.
                _initialisations.CouleurLissage_R(15, 9) = 220 : _initialisations.CouleurLissage_G(15, 9) = 130 : _initialisations.CouleurLissage_B(15, 9) = 60
                _initialisations.CouleurLissage_R(15, 10) = 190 : _initialisations.CouleurLissage_G(15, 10) = 100 : _initialisations.CouleurLissage_B(15, 10) = 60
                _initialisations.CouleurLissage_R(15, 11) = 170 : _initialisations.CouleurLissage_G(15, 11) = 85 : _initialisations.CouleurLissage_B(15, 11) = 50
                ' Class 12 is step 15 (150, 75, 40). Classes 13 to 15 after it hold the same
                ' triples as classes 12 to 14 of row 14, so this one class is the whole difference
                ' between the two rows.
                _initialisations.CouleurLissage_R(15, 12) = 150 : _initialisations.CouleurLissage_G(15, 12) = 75 : _initialisations.CouleurLissage_B(15, 12) = 40
                _initialisations.CouleurLissage_R(15, 13) = 120 : _initialisations.CouleurLissage_G(15, 13) = 55 : _initialisations.CouleurLissage_B(15, 13) = 40
                _initialisations.CouleurLissage_R(15, 14) = 90 : _initialisations.CouleurLissage_G(15, 14) = 45 : _initialisations.CouleurLissage_B(15, 14) = 35
                _initialisations.CouleurLissage_R(15, 15) = 50 : _initialisations.CouleurLissage_G(15, 15) = 40 : _initialisations.CouleurLissage_B(15, 15) = 35
            ' Uses steps 1 to 6, 8, 9, 11, 13, 14, 16, 18 and 20. Compared with Case 15, step 15
            ' (150, 75, 40) is left out.
            Case 14
                ' Classes 1 to 11 of this row hold the same triples as classes 1 to 11 of row 15:
                ' steps 1 to 6, 8, 9, 11, 13 and 14.
                _initialisations.CouleurLissage_R(14, 1) = 255 : _initialisations.CouleurLissage_G(14, 1) = 255 : _initialisations.CouleurLissage_B(14, 1) = 210
                _initialisations.CouleurLissage_R(14, 2) = 255 : _initialisations.CouleurLissage_G(14, 2) = 255 : _initialisations.CouleurLissage_B(14, 2) = 180
                _initialisations.CouleurLissage_R(14, 3) = 255 : _initialisations.CouleurLissage_G(14, 3) = 240 : _initialisations.CouleurLissage_B(14, 3) = 150
                _initialisations.CouleurLissage_R(14, 4) = 255 : _initialisations.CouleurLissage_G(14, 4) = 230 : _initialisations.CouleurLissage_B(14, 4) = 130
                _initialisations.CouleurLissage_R(14, 5) = 255 : _initialisations.CouleurLissage_G(14, 5) = 220 : _initialisations.CouleurLissage_B(14, 5) = 120
                _initialisations.CouleurLissage_R(14, 6) = 250 : _initialisations.CouleurLissage_G(14, 6) = 200 : _initialisations.CouleurLissage_B(14, 6) = 110
                _initialisations.CouleurLissage_R(14, 7) = 240 : _initialisations.CouleurLissage_G(14, 7) = 170 : _initialisations.CouleurLissage_B(14, 7) = 75
                _initialisations.CouleurLissage_R(14, 8) = 230 : _initialisations.CouleurLissage_G(14, 8) = 160 : _initialisations.CouleurLissage_B(14, 8) = 65
                _initialisations.CouleurLissage_R(14, 9) = 220 : _initialisations.CouleurLissage_G(14, 9) = 130 : _initialisations.CouleurLissage_B(14, 9) = 60
                _initialisations.CouleurLissage_R(14, 10) = 190 : _initialisations.CouleurLissage_G(14, 10) = 100 : _initialisations.CouleurLissage_B(14, 10) = 60
                _initialisations.CouleurLissage_R(14, 11) = 170 : _initialisations.CouleurLissage_G(14, 11) = 85 : _initialisations.CouleurLissage_B(14, 11) = 50
                ' Class 12 is step 16 (120, 55, 40). From class 11 (170, 85, 50), red falls 50,
                ' green 30 and blue 10, and that red fall of 50 is the largest anywhere in this
                ' row.
                _initialisations.CouleurLissage_R(14, 12) = 120 : _initialisations.CouleurLissage_G(14, 12) = 55 : _initialisations.CouleurLissage_B(14, 12) = 40
                _initialisations.CouleurLissage_R(14, 13) = 90 : _initialisations.CouleurLissage_G(14, 13) = 45 : _initialisations.CouleurLissage_B(14, 13) = 35
                _initialisations.CouleurLissage_R(14, 14) = 50 : _initialisations.CouleurLissage_G(14, 14) = 40 : _initialisations.CouleurLissage_B(14, 14) = 35
            ' Uses steps 1 to 6, 9, 11, 13, 14, 16, 18 and 20. Class 7 jumps from step 6 straight
            ' to step 9 (230, 160, 65).
            Case 13
                ' This row keeps classes 1 to 6 of row 14 but drops step 8. As a result, its
                ' classes 7 to 13 hold the same triples as row 14's classes 8 to 14.
                _initialisations.CouleurLissage_R(13, 1) = 255 : _initialisations.CouleurLissage_G(13, 1) = 255 : _initialisations.CouleurLissage_B(13, 1) = 210
                _initialisations.CouleurLissage_R(13, 2) = 255 : _initialisations.CouleurLissage_G(13, 2) = 255 : _initialisations.CouleurLissage_B(13, 2) = 180
                _initialisations.CouleurLissage_R(13, 3) = 255 : _initialisations.CouleurLissage_G(13, 3) = 240 : _initialisations.CouleurLissage_B(13, 3) = 150
                _initialisations.CouleurLissage_R(13, 4) = 255 : _initialisations.CouleurLissage_G(13, 4) = 230 : _initialisations.CouleurLissage_B(13, 4) = 130
                _initialisations.CouleurLissage_R(13, 5) = 255 : _initialisations.CouleurLissage_G(13, 5) = 220 : _initialisations.CouleurLissage_B(13, 5) = 120
                _initialisations.CouleurLissage_R(13, 6) = 250 : _initialisations.CouleurLissage_G(13, 6) = 200 : _initialisations.CouleurLissage_B(13, 6) = 110
                ' Class 7 is step 9 (230, 160, 65). From class 6 (250, 200, 110), red falls 20,
                ' green 40 and blue 45, which is the largest blue fall in this row.
                _initialisations.CouleurLissage_R(13, 7) = 230 : _initialisations.CouleurLissage_G(13, 7) = 160 : _initialisations.CouleurLissage_B(13, 7) = 65
                _initialisations.CouleurLissage_R(13, 8) = 220 : _initialisations.CouleurLissage_G(13, 8) = 130 : _initialisations.CouleurLissage_B(13, 8) = 60
                _initialisations.CouleurLissage_R(13, 9) = 190 : _initialisations.CouleurLissage_G(13, 9) = 100 : _initialisations.CouleurLissage_B(13, 9) = 60
                _initialisations.CouleurLissage_R(13, 10) = 170 : _initialisations.CouleurLissage_G(13, 10) = 85 : _initialisations.CouleurLissage_B(13, 10) = 50
                _initialisations.CouleurLissage_R(13, 11) = 120 : _initialisations.CouleurLissage_G(13, 11) = 55 : _initialisations.CouleurLissage_B(13, 11) = 40
                _initialisations.CouleurLissage_R(13, 12) = 90 : _initialisations.CouleurLissage_G(13, 12) = 45 : _initialisations.CouleurLissage_B(13, 12) = 35
                _initialisations.CouleurLissage_R(13, 13) = 50 : _initialisations.CouleurLissage_G(13, 13) = 40 : _initialisations.CouleurLissage_B(13, 13) = 35
            ' Uses steps 1 to 6, 9, 11, 14, 16, 18 and 20. Compared with Case 13, step 13 (190,
            ' 100, 60) is left out.
            Case 12
                ' This row is row 13 with class 9 removed, so its classes 9 to 12 hold the same
                ' triples as row 13's classes 10 to 13.
                _initialisations.CouleurLissage_R(12, 1) = 255 : _initialisations.CouleurLissage_G(12, 1) = 255 : _initialisations.CouleurLissage_B(12, 1) = 210
                _initialisations.CouleurLissage_R(12, 2) = 255 : _initialisations.CouleurLissage_G(12, 2) = 255 : _initialisations.CouleurLissage_B(12, 2) = 180
                _initialisations.CouleurLissage_R(12, 3) = 255 : _initialisations.CouleurLissage_G(12, 3) = 240 : _initialisations.CouleurLissage_B(12, 3) = 150
                _initialisations.CouleurLissage_R(12, 4) = 255 : _initialisations.CouleurLissage_G(12, 4) = 230 : _initialisations.CouleurLissage_B(12, 4) = 130
                _initialisations.CouleurLissage_R(12, 5) = 255 : _initialisations.CouleurLissage_G(12, 5) = 220 : _initialisations.CouleurLissage_B(12, 5) = 120
                _initialisations.CouleurLissage_R(12, 6) = 250 : _initialisations.CouleurLissage_G(12, 6) = 200 : _initialisations.CouleurLissage_B(12, 6) = 110
                _initialisations.CouleurLissage_R(12, 7) = 230 : _initialisations.CouleurLissage_G(12, 7) = 160 : _initialisations.CouleurLissage_B(12, 7) = 65
                _initialisations.CouleurLissage_R(12, 8) = 220 : _initialisations.CouleurLissage_G(12, 8) = 130 : _initialisations.CouleurLissage_B(12, 8) = 60
                ' Class 9 is step 14 (170, 85, 50). From class 8 (220, 130, 60), red falls 50 and
                ' green 45 in a single class.
                _initialisations.CouleurLissage_R(12, 9) = 170 : _initialisations.CouleurLissage_G(12, 9) = 85 : _initialisations.CouleurLissage_B(12, 9) = 50
                _initialisations.CouleurLissage_R(12, 10) = 120 : _initialisations.CouleurLissage_G(12, 10) = 55 : _initialisations.CouleurLissage_B(12, 10) = 40
                _initialisations.CouleurLissage_R(12, 11) = 90 : _initialisations.CouleurLissage_G(12, 11) = 45 : _initialisations.CouleurLissage_B(12, 11) = 35
                _initialisations.CouleurLissage_R(12, 12) = 50 : _initialisations.CouleurLissage_G(12, 12) = 40 : _initialisations.CouleurLissage_B(12, 12) = 35
            ' Uses steps 1, 2, 4, 5, 6, 9, 11, 14, 16, 18 and 20. This is the smallest count that
            ' still ends on step 20 (50, 40, 35), and the only one of 11 to 20 that leaves out
            ' step 3.
            Case 11
                ' Classes 1 and 2 match row 12, and classes 6 to 11 hold the same triples as row
                ' 12's classes 7 to 12. The difference lies in classes 3 to 5, which are shifted
                ' one step darker.
                _initialisations.CouleurLissage_R(11, 1) = 255 : _initialisations.CouleurLissage_G(11, 1) = 255 : _initialisations.CouleurLissage_B(11, 1) = 210
                _initialisations.CouleurLissage_R(11, 2) = 255 : _initialisations.CouleurLissage_G(11, 2) = 255 : _initialisations.CouleurLissage_B(11, 2) = 180
                ' Class 3 is step 4 (255, 230, 130). From class 2 (255, 255, 180), green falls 25
                ' and blue 50 while red stays at 255.
                _initialisations.CouleurLissage_R(11, 3) = 255 : _initialisations.CouleurLissage_G(11, 3) = 230 : _initialisations.CouleurLissage_B(11, 3) = 130
                _initialisations.CouleurLissage_R(11, 4) = 255 : _initialisations.CouleurLissage_G(11, 4) = 220 : _initialisations.CouleurLissage_B(11, 4) = 120
                _initialisations.CouleurLissage_R(11, 5) = 250 : _initialisations.CouleurLissage_G(11, 5) = 200 : _initialisations.CouleurLissage_B(11, 5) = 110
                ' Class 6 is step 9 (230, 160, 65). It is reached from step 6 (250, 200, 110) by
                ' skipping steps 7 and 8.
                _initialisations.CouleurLissage_R(11, 6) = 230 : _initialisations.CouleurLissage_G(11, 6) = 160 : _initialisations.CouleurLissage_B(11, 6) = 65
                _initialisations.CouleurLissage_R(11, 7) = 220 : _initialisations.CouleurLissage_G(11, 7) = 130 : _initialisations.CouleurLissage_B(11, 7) = 60
                _initialisations.CouleurLissage_R(11, 8) = 170 : _initialisations.CouleurLissage_G(11, 8) = 85 : _initialisations.CouleurLissage_B(11, 8) = 50
                _initialisations.CouleurLissage_R(11, 9) = 120 : _initialisations.CouleurLissage_G(11, 9) = 55 : _initialisations.CouleurLissage_B(11, 9) = 40
                _initialisations.CouleurLissage_R(11, 10) = 90 : _initialisations.CouleurLissage_G(11, 10) = 45 : _initialisations.CouleurLissage_B(11, 10) = 35
                _initialisations.CouleurLissage_R(11, 11) = 50 : _initialisations.CouleurLissage_G(11, 11) = 40 : _initialisations.CouleurLissage_B(11, 11) = 35

            ' This case uses every odd step: 1, 3, 5 and so on up to 19. From here down, the
            ' darkest class is step 19 (65, 45, 35) rather than step 20. This is also the smallest
            ' count that still starts at step 1 (255, 255, 210).
            Case 10
                ' This row and every row below it use only odd steps. None of steps 2, 4, 6, 8,
                ' 10, 12, 14, 16, 18 or 20 appears in rows 1 to 10.
                _initialisations.CouleurLissage_R(10, 1) = 255 : _initialisations.CouleurLissage_G(10, 1) = 255 : _initialisations.CouleurLissage_B(10, 1) = 210
                ' Class 2 is step 3 (255, 240, 150), which skips step 2. From class 1, green falls
                ' 15 and blue 60.
                _initialisations.CouleurLissage_R(10, 2) = 255 : _initialisations.CouleurLissage_G(10, 2) = 240 : _initialisations.CouleurLissage_B(10, 2) = 150
                _initialisations.CouleurLissage_R(10, 3) = 255 : _initialisations.CouleurLissage_G(10, 3) = 220 : _initialisations.CouleurLissage_B(10, 3) = 120
                _initialisations.CouleurLissage_R(10, 4) = 240 : _initialisations.CouleurLissage_G(10, 4) = 190 : _initialisations.CouleurLissage_B(10, 4) = 90
                _initialisations.CouleurLissage_R(10, 5) = 230 : _initialisations.CouleurLissage_G(10, 5) = 160 : _initialisations.CouleurLissage_B(10, 5) = 65
                _initialisations.CouleurLissage_R(10, 6) = 220 : _initialisations.CouleurLissage_G(10, 6) = 130 : _initialisations.CouleurLissage_B(10, 6) = 60
                _initialisations.CouleurLissage_R(10, 7) = 190 : _initialisations.CouleurLissage_G(10, 7) = 100 : _initialisations.CouleurLissage_B(10, 7) = 60
                _initialisations.CouleurLissage_R(10, 8) = 150 : _initialisations.CouleurLissage_G(10, 8) = 75 : _initialisations.CouleurLissage_B(10, 8) = 40
                _initialisations.CouleurLissage_R(10, 9) = 100 : _initialisations.CouleurLissage_G(10, 9) = 45 : _initialisations.CouleurLissage_B(10, 9) = 35
                ' Class 10 (65, 45, 35) differs from row 20's darkest class (50, 40, 35) by 15 in
                ' red and 5 in green.
                _initialisations.CouleurLissage_R(10, 10) = 65 : _initialisations.CouleurLissage_G(10, 10) = 45 : _initialisations.CouleurLissage_B(10, 10) = 35
            ' This is Case 10 without its first class: steps 3, 5, 7 and so on up to 19. The scale
            ' starts at step 3 (255, 240, 150), which is the first colour of every count from 3 to
            ' 9.
            Case 9
                ' Rows 5 to 9 all open with the same two classes: step 3, then step 5 (255, 220,
                ' 120).
                _initialisations.CouleurLissage_R(9, 1) = 255 : _initialisations.CouleurLissage_G(9, 1) = 240 : _initialisations.CouleurLissage_B(9, 1) = 150
                _initialisations.CouleurLissage_R(9, 2) = 255 : _initialisations.CouleurLissage_G(9, 2) = 220 : _initialisations.CouleurLissage_B(9, 2) = 120
                _initialisations.CouleurLissage_R(9, 3) = 240 : _initialisations.CouleurLissage_G(9, 3) = 190 : _initialisations.CouleurLissage_B(9, 3) = 90
                _initialisations.CouleurLissage_R(9, 4) = 230 : _initialisations.CouleurLissage_G(9, 4) = 160 : _initialisations.CouleurLissage_B(9, 4) = 65
                _initialisations.CouleurLissage_R(9, 5) = 220 : _initialisations.CouleurLissage_G(9, 5) = 130 : _initialisations.CouleurLissage_B(9, 5) = 60
                _initialisations.CouleurLissage_R(9, 6) = 190 : _initialisations.CouleurLissage_G(9, 6) = 100 : _initialisations.CouleurLissage_B(9, 6) = 60
                _initialisations.CouleurLissage_R(9, 7) = 150 : _initialisations.CouleurLissage_G(9, 7) = 75 : _initialisations.CouleurLissage_B(9, 7) = 40
                _initialisations.CouleurLissage_R(9, 8) = 100 : _initialisations.CouleurLissage_G(9, 8) = 45 : _initialisations.CouleurLissage_B(9, 8) = 35
                ' Rows 6 to 9 each end on this triple (65, 45, 35) at their own last class.
                _initialisations.CouleurLissage_R(9, 9) = 65 : _initialisations.CouleurLissage_G(9, 9) = 45 : _initialisations.CouleurLissage_B(9, 9) = 35
            ' Uses steps 3, 5, 9, 11, 13, 15, 17 and 19. This is Case 9 less step 7.
            Case 8
                _initialisations.CouleurLissage_R(8, 1) = 255 : _initialisations.CouleurLissage_G(8, 1) = 240 : _initialisations.CouleurLissage_B(8, 1) = 150
                _initialisations.CouleurLissage_R(8, 2) = 255 : _initialisations.CouleurLissage_G(8, 2) = 220 : _initialisations.CouleurLissage_B(8, 2) = 120
                ' Class 3 is step 9 (230, 160, 65), where row 9 has step 7. From class 2 (255,
                ' 220, 120), red falls 25, green 60 and blue 55.
                _initialisations.CouleurLissage_R(8, 3) = 230 : _initialisations.CouleurLissage_G(8, 3) = 160 : _initialisations.CouleurLissage_B(8, 3) = 65
                _initialisations.CouleurLissage_R(8, 4) = 220 : _initialisations.CouleurLissage_G(8, 4) = 130 : _initialisations.CouleurLissage_B(8, 4) = 60
                _initialisations.CouleurLissage_R(8, 5) = 190 : _initialisations.CouleurLissage_G(8, 5) = 100 : _initialisations.CouleurLissage_B(8, 5) = 60
                _initialisations.CouleurLissage_R(8, 6) = 150 : _initialisations.CouleurLissage_G(8, 6) = 75 : _initialisations.CouleurLissage_B(8, 6) = 40
                _initialisations.CouleurLissage_R(8, 7) = 100 : _initialisations.CouleurLissage_G(8, 7) = 45 : _initialisations.CouleurLissage_B(8, 7) = 35
                _initialisations.CouleurLissage_R(8, 8) = 65 : _initialisations.CouleurLissage_G(8, 8) = 45 : _initialisations.CouleurLissage_B(8, 8) = 35
            ' Uses steps 3, 5, 9, 13, 15, 17 and 19.
            Case 7
                ' This row is row 8 without its class 4 (step 11), so its classes 4 to 7 hold the
                ' same triples as row 8's classes 5 to 8.
                _initialisations.CouleurLissage_R(7, 1) = 255 : _initialisations.CouleurLissage_G(7, 1) = 240 : _initialisations.CouleurLissage_B(7, 1) = 150
                _initialisations.CouleurLissage_R(7, 2) = 255 : _initialisations.CouleurLissage_G(7, 2) = 220 : _initialisations.CouleurLissage_B(7, 2) = 120
                _initialisations.CouleurLissage_R(7, 3) = 230 : _initialisations.CouleurLissage_G(7, 3) = 160 : _initialisations.CouleurLissage_B(7, 3) = 65
                ' Class 4 is step 13 (190, 100, 60). From class 3 (230, 160, 65), red falls 40 and
                ' green 60.
                _initialisations.CouleurLissage_R(7, 4) = 190 : _initialisations.CouleurLissage_G(7, 4) = 100 : _initialisations.CouleurLissage_B(7, 4) = 60
                _initialisations.CouleurLissage_R(7, 5) = 150 : _initialisations.CouleurLissage_G(7, 5) = 75 : _initialisations.CouleurLissage_B(7, 5) = 40
                _initialisations.CouleurLissage_R(7, 6) = 100 : _initialisations.CouleurLissage_G(7, 6) = 45 : _initialisations.CouleurLissage_B(7, 6) = 35
                _initialisations.CouleurLissage_R(7, 7) = 65 : _initialisations.CouleurLissage_G(7, 7) = 45 : _initialisations.CouleurLissage_B(7, 7) = 35
            ' Uses steps 3, 5, 9, 13, 17 and 19.
            Case 6
                ' This row is row 7 without its class 5 (step 15), and it keeps both step 17 and
                ' step 19 at its dark end.
                _initialisations.CouleurLissage_R(6, 1) = 255 : _initialisations.CouleurLissage_G(6, 1) = 240 : _initialisations.CouleurLissage_B(6, 1) = 150
                _initialisations.CouleurLissage_R(6, 2) = 255 : _initialisations.CouleurLissage_G(6, 2) = 220 : _initialisations.CouleurLissage_B(6, 2) = 120
                _initialisations.CouleurLissage_R(6, 3) = 230 : _initialisations.CouleurLissage_G(6, 3) = 160 : _initialisations.CouleurLissage_B(6, 3) = 65
                _initialisations.CouleurLissage_R(6, 4) = 190 : _initialisations.CouleurLissage_G(6, 4) = 100 : _initialisations.CouleurLissage_B(6, 4) = 60
                ' Class 5 is step 17 (100, 45, 35). From class 4 (190, 100, 60), red falls 90,
                ' green 55 and blue 25, a larger red fall than any single step in rows 7 to 20.
                _initialisations.CouleurLissage_R(6, 5) = 100 : _initialisations.CouleurLissage_G(6, 5) = 45 : _initialisations.CouleurLissage_B(6, 5) = 35
                _initialisations.CouleurLissage_R(6, 6) = 65 : _initialisations.CouleurLissage_G(6, 6) = 45 : _initialisations.CouleurLissage_B(6, 6) = 35
            ' Uses steps 3, 5, 9, 13 and 17. From 5 classes down, the darkest class is step 17
            ' (100, 45, 35), so small counts never reach the two darkest browns.
            Case 5
                _initialisations.CouleurLissage_R(5, 1) = 255 : _initialisations.CouleurLissage_G(5, 1) = 240 : _initialisations.CouleurLissage_B(5, 1) = 150
                _initialisations.CouleurLissage_R(5, 2) = 255 : _initialisations.CouleurLissage_G(5, 2) = 220 : _initialisations.CouleurLissage_B(5, 2) = 120
                _initialisations.CouleurLissage_R(5, 3) = 230 : _initialisations.CouleurLissage_G(5, 3) = 160 : _initialisations.CouleurLissage_B(5, 3) = 65
                _initialisations.CouleurLissage_R(5, 4) = 190 : _initialisations.CouleurLissage_G(5, 4) = 100 : _initialisations.CouleurLissage_B(5, 4) = 60
                ' Class 5 holds the same triple as class 5 of row 6. In row 6 one more, darker
                ' class follows it, while here it is the last class.
                _initialisations.CouleurLissage_R(5, 5) = 100 : _initialisations.CouleurLissage_G(5, 5) = 45 : _initialisations.CouleurLissage_B(5, 5) = 35
            ' Uses steps 3, 9, 13 and 17.
            Case 4
                _initialisations.CouleurLissage_R(4, 1) = 255 : _initialisations.CouleurLissage_G(4, 1) = 240 : _initialisations.CouleurLissage_B(4, 1) = 150
                ' Class 2 is step 9, which skips step 5. From class 1 (255, 240, 150), red falls
                ' 25, green 80 and blue 85.
                _initialisations.CouleurLissage_R(4, 2) = 230 : _initialisations.CouleurLissage_G(4, 2) = 160 : _initialisations.CouleurLissage_B(4, 2) = 65
                _initialisations.CouleurLissage_R(4, 3) = 190 : _initialisations.CouleurLissage_G(4, 3) = 100 : _initialisations.CouleurLissage_B(4, 3) = 60
                ' Class 4 is step 17, the same triple that ends rows 3 and 5.
                _initialisations.CouleurLissage_R(4, 4) = 100 : _initialisations.CouleurLissage_G(4, 4) = 45 : _initialisations.CouleurLissage_B(4, 4) = 35
            ' Uses steps 3, 11 and 17: one light, one middle and one dark class.
            Case 3
                ' Class 1 (255, 240, 150) is the same opening colour as rows 4 to 9.
                _initialisations.CouleurLissage_R(3, 1) = 255 : _initialisations.CouleurLissage_G(3, 1) = 240 : _initialisations.CouleurLissage_B(3, 1) = 150
                ' Class 2 is step 11 (220, 130, 60). Rows 4 to 7 do not contain this triple at
                ' all.
                _initialisations.CouleurLissage_R(3, 2) = 220 : _initialisations.CouleurLissage_G(3, 2) = 130 : _initialisations.CouleurLissage_B(3, 2) = 60
                ' Class 3 is (100, 45, 35). From class 2, red falls 120, green 85 and blue 25, and
                ' that red fall is the largest between neighbouring classes in any row.
                _initialisations.CouleurLissage_R(3, 3) = 100 : _initialisations.CouleurLissage_G(3, 3) = 45 : _initialisations.CouleurLissage_B(3, 3) = 35
            ' Only steps 7 and 15 are used: none of the pale steps 1 to 6 and no step past 15.
            ' Both classes therefore sit well inside the scale.
            Case 2
                ' Class 1 (240, 190, 90) is step 7. It is darker than the first class of every row
                ' from 3 to 20, which opens at step 1 or step 3.
                _initialisations.CouleurLissage_R(2, 1) = 240 : _initialisations.CouleurLissage_G(2, 1) = 190 : _initialisations.CouleurLissage_B(2, 1) = 90
                ' Class 2 is step 15 (150, 75, 40). It is lighter than the last class of every row
                ' from 3 to 20, which ends at step 17, 19 or 20.
                _initialisations.CouleurLissage_R(2, 2) = 150 : _initialisations.CouleurLissage_G(2, 2) = 75 : _initialisations.CouleurLissage_B(2, 2) = 40
            ' A single class gets step 15 (150, 75, 40), the same colour as the darker class of
            ' Case 2, not the darkest brown. With class 0 white, the map shows this one mid brown
            ' against white.
            Case 1
                ' This triple matches class 2 of row 2, class 8 of row 10 and class 15 of row 20,
                ' and each of those is written as its own literal.
                _initialisations.CouleurLissage_R(1, 1) = 150 : _initialisations.CouleurLissage_G(1, 1) = 75 : _initialisations.CouleurLissage_B(1, 1) = 40
        End Select
    End Sub

End Module
