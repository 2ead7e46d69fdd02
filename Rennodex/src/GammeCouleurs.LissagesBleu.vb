' Builds a white-to-dark-blue smoothing palette in the shared tables CouleurLissage_R,
' CouleurLissage_G and CouleurLissage_B. CouleurLissagesBleu first picks a class count nd. For the
' Lissages and Huff map types it reads one of two spinners on Fform1, and for other types it reads
' Nclas. It then fills row nd with white in column 0 and a hand-set run of blues in columns 1 to
' nd. Each of the twenty rows is its own literal table: a short row is not computed from a long
' one, but reuses a subset of the same shades with some steps left out. InverserCouleursLissage
' can later reverse columns 1 onward of a row in place.
Option Strict Off
Option Explicit On


Partial Module GAMMES_COULEURS

    '############   GAMME DE COULEUR LISSAGE = BLEUS   ####################

    Public Sub CouleurLissagesBleu()

        ' Writes only row nd of CouleurLissage_R, CouleurLissage_G and CouleurLissage_B. Column 0
        ' gets the white base and columns 1 to nd get the classes, lightest first. Rows for other
        ' class counts keep what they already held, so colours must be read back from the row for
        ' the same nd this sub picked.
        Dim nd As Integer

        ' For the "Lissages" and "Huff" map types the class count comes from a spinner on Fform1.
        ' Every other value of TypeCarteEnCours takes Nclas.
        Select Case TypeCarteEnCours
            ' Only these two exact strings take the spinner path; any other map type string,
            ' spelled even slightly differently, falls to Case Else and uses Nclas. Huff maps are
            ' filled here too, but InverserCouleursLissage returns without change for Huff, so a
            ' Huff row keeps the lightest-first order this sub writes.
            Case "Lissages", "Huff"
                ' Only the Enabled state of GroupBox38 decides which spinner is read. The value in
                ' the other spinner plays no part.
                If Fform1.GroupBox38.Enabled = True Then
                    ' With Option Strict Off, the Decimal held in Value is converted to Integer
                    ' implicitly. A fractional value is rounded rather than rejected.
                    nd = Fform1.NumericUpDown22.Value
                Else
                    ' When GroupBox38 is disabled, the row filled here is the same row that
                    ' InverserCouleursLissage reverses for non-Huff maps, because that sub also
                    ' reads NumericUpDown5.
                    nd = Fform1.NumericUpDown5.Value
                End If
            ' Nclas is read at call time, so the row filled is the one for whatever count Nclas
            ' holds when this sub runs.
            Case Else
                ' The spinners are never consulted on this path, even when GroupBox38 is enabled.
                nd = Nclas
        End Select

        ' The white base is written before the Select Case, so it is set for every nd, even one
        ' that no Case matches. nd must be an index these tables accept, since nothing here checks
        ' its range first.
        CouleurLissage_R(nd, 0) = 255
        ' Column 0 is written for every nd and no Case below writes it again, so index 0 of the
        ' filled row reads back as white.
        CouleurLissage_G(nd, 0) = 255
        ' InverserCouleursLissage reverses only columns 1 to its class count, so after it runs,
        ' white stays in column 0 while the darkest class moves to column 1. For nd = 3 the row
        ' then reads (255, 255, 255), (35, 50, 220), (70, 200, 255), (140, 255, 255).
        CouleurLissage_B(nd, 0) = 255


        ' There is no Case Else. An nd of 0, a negative value or one above 20 leaves columns 1
        ' onward untouched. Column 0 of that row is still set to white, and the row keeps any
        ' class colours written by an earlier run.
        Select Case nd

            ' ---------------------------------------------------------------

            Case 20
                ' In every row, each channel only falls or stays level from column 0 to column nd.
                ' Red drops first while green and blue stay at 255, then green drops, and blue
                ' drops only in the last few classes. Keep that order when editing a step, or a
                ' higher class can come out lighter than the one before it.
                CouleurLissage_R(20, 1) = 240
                ' GammeHuffCouleursOpposeesVertRouge writes this same row 20, column 0 included,
                ' with a grey base and a green-to-red run. Whichever of the two subs runs last
                ' decides what row 20 holds, so for blue colours with 20 classes this sub has to
                ' run after that one.
                CouleurLissage_G(20, 1) = 255
                CouleurLissage_B(20, 1) = 255

                ' Classes 1 to 6 lower red by 20 per class (240, 220, 200, 180, 160, 140) with
                ' green and blue at 255. Class 7 then drops red by 50 to 90.
                CouleurLissage_R(20, 2) = 220
                CouleurLissage_G(20, 2) = 255
                CouleurLissage_B(20, 2) = 255

                CouleurLissage_R(20, 3) = 200
                CouleurLissage_G(20, 3) = 255
                CouleurLissage_B(20, 3) = 255

                CouleurLissage_R(20, 4) = 180
                CouleurLissage_G(20, 4) = 255
                CouleurLissage_B(20, 4) = 255

                CouleurLissage_R(20, 5) = 160
                CouleurLissage_G(20, 5) = 255
                CouleurLissage_B(20, 5) = 255

                CouleurLissage_R(20, 6) = 140
                CouleurLissage_G(20, 6) = 255
                CouleurLissage_B(20, 6) = 255

                CouleurLissage_R(20, 7) = 90
                CouleurLissage_G(20, 7) = 255
                CouleurLissage_B(20, 7) = 255

                CouleurLissage_R(20, 8) = 80
                ' Class 8 is where green first leaves 255. From class 8 to class 15 green falls
                ' through 240, 220, 200, 190, 170, 140, 110 and 80 while blue holds at 255.
                CouleurLissage_G(20, 8) = 240
                CouleurLissage_B(20, 8) = 255

                CouleurLissage_R(20, 9) = 80
                CouleurLissage_G(20, 9) = 220
                CouleurLissage_B(20, 9) = 255

                ' Red moves in pairs over classes 8 to 15: 80, 80, then 70, 70, then 60, 60, then
                ' 50, 50. Green changes at every class, so green carries most of the darkening in
                ' this stretch.
                CouleurLissage_R(20, 10) = 70
                CouleurLissage_G(20, 10) = 200
                CouleurLissage_B(20, 10) = 255

                CouleurLissage_R(20, 11) = 70
                CouleurLissage_G(20, 11) = 190
                CouleurLissage_B(20, 11) = 255

                CouleurLissage_R(20, 12) = 60
                CouleurLissage_G(20, 12) = 170
                CouleurLissage_B(20, 12) = 255

                CouleurLissage_R(20, 13) = 60
                CouleurLissage_G(20, 13) = 140
                CouleurLissage_B(20, 13) = 255

                CouleurLissage_R(20, 14) = 50
                CouleurLissage_G(20, 14) = 110
                CouleurLissage_B(20, 14) = 255

                CouleurLissage_R(20, 15) = 50
                CouleurLissage_G(20, 15) = 80
                CouleurLissage_B(20, 15) = 255

                ' From class 16 of 20 the last five classes share red 35 and green 50. They differ
                ' only by blue, falling from 220 to 110.
                CouleurLissage_R(20, 16) = 35
                CouleurLissage_G(20, 16) = 50
                ' Blue leaves 255 for the first time at class 16, in the same class where green
                ' falls from 80 to 50 and red from 50 to 35.
                CouleurLissage_B(20, 16) = 220

                CouleurLissage_R(20, 17) = 35
                CouleurLissage_G(20, 17) = 50
                CouleurLissage_B(20, 17) = 190

                ' Class 18, with blue 170, is the step that rows 19 and 18 leave out. Apart from
                ' row 20, only row 7 uses blue 170, and there it is the last class.
                CouleurLissage_R(20, 18) = 35
                CouleurLissage_G(20, 18) = 50
                CouleurLissage_B(20, 18) = 170

                CouleurLissage_R(20, 19) = 35
                CouleurLissage_G(20, 19) = 50
                CouleurLissage_B(20, 19) = 140

                CouleurLissage_R(20, 20) = 35
                CouleurLissage_G(20, 20) = 50
                CouleurLissage_B(20, 20) = 110
                ' ---------------------------------------------------------------
            Case 19

                ' Row 19 matches row 20 up to class 16, then drops the blue 170 step. It ends at
                ' the same (35, 50, 110).
                CouleurLissage_R(19, 1) = 240
                CouleurLissage_G(19, 1) = 255
                CouleurLissage_B(19, 1) = 255

                CouleurLissage_R(19, 2) = 220
                CouleurLissage_G(19, 2) = 255
                CouleurLissage_B(19, 2) = 255

                CouleurLissage_R(19, 3) = 200
                CouleurLissage_G(19, 3) = 255
                CouleurLissage_B(19, 3) = 255

                CouleurLissage_R(19, 4) = 180
                CouleurLissage_G(19, 4) = 255
                CouleurLissage_B(19, 4) = 255

                CouleurLissage_R(19, 5) = 160
                CouleurLissage_G(19, 5) = 255
                CouleurLissage_B(19, 5) = 255

                CouleurLissage_R(19, 6) = 140
                CouleurLissage_G(19, 6) = 255
                CouleurLissage_B(19, 6) = 255

                CouleurLissage_R(19, 7) = 90
                CouleurLissage_G(19, 7) = 255
                CouleurLissage_B(19, 7) = 255

                CouleurLissage_R(19, 8) = 80
                CouleurLissage_G(19, 8) = 240
                CouleurLissage_B(19, 8) = 255

                CouleurLissage_R(19, 9) = 80
                CouleurLissage_G(19, 9) = 220
                CouleurLissage_B(19, 9) = 255

                CouleurLissage_R(19, 10) = 70
                CouleurLissage_G(19, 10) = 200
                CouleurLissage_B(19, 10) = 255

                CouleurLissage_R(19, 11) = 70
                CouleurLissage_G(19, 11) = 190
                CouleurLissage_B(19, 11) = 255

                CouleurLissage_R(19, 12) = 60
                CouleurLissage_G(19, 12) = 170
                CouleurLissage_B(19, 12) = 255

                CouleurLissage_R(19, 13) = 60
                CouleurLissage_G(19, 13) = 140
                CouleurLissage_B(19, 13) = 255

                CouleurLissage_R(19, 14) = 50
                CouleurLissage_G(19, 14) = 110
                CouleurLissage_B(19, 14) = 255

                CouleurLissage_R(19, 15) = 50
                CouleurLissage_G(19, 15) = 80
                CouleurLissage_B(19, 15) = 255

                CouleurLissage_R(19, 16) = 35
                CouleurLissage_G(19, 16) = 50
                CouleurLissage_B(19, 16) = 220

                CouleurLissage_R(19, 17) = 35
                CouleurLissage_G(19, 17) = 50
                CouleurLissage_B(19, 17) = 190

                ' Class 17 is still (35, 50, 190) as in row 20, and class 18 takes (35, 50, 140).
                ' So blue falls by 50 in one class here, where row 20 takes two classes to fall 20
                ' and then 30.
                CouleurLissage_R(19, 18) = 35
                CouleurLissage_G(19, 18) = 50
                CouleurLissage_B(19, 18) = 140

                CouleurLissage_R(19, 19) = 35
                CouleurLissage_G(19, 19) = 50
                CouleurLissage_B(19, 19) = 110
                ' ---------------------------------------------------------------
            Case 18
                ' Row 18 also drops the (50, 110, 255) step of row 20. Classes 14 to 18 run (50,
                ' 80, 255), then blue 220, 190, 140 and 110.
                CouleurLissage_R(18, 1) = 240
                CouleurLissage_G(18, 1) = 255
                CouleurLissage_B(18, 1) = 255

                CouleurLissage_R(18, 2) = 220
                CouleurLissage_G(18, 2) = 255
                CouleurLissage_B(18, 2) = 255

                CouleurLissage_R(18, 3) = 200
                CouleurLissage_G(18, 3) = 255
                CouleurLissage_B(18, 3) = 255

                CouleurLissage_R(18, 4) = 180
                CouleurLissage_G(18, 4) = 255
                CouleurLissage_B(18, 4) = 255

                CouleurLissage_R(18, 5) = 160
                CouleurLissage_G(18, 5) = 255
                CouleurLissage_B(18, 5) = 255

                CouleurLissage_R(18, 6) = 140
                CouleurLissage_G(18, 6) = 255
                CouleurLissage_B(18, 6) = 255

                CouleurLissage_R(18, 7) = 90
                CouleurLissage_G(18, 7) = 255
                CouleurLissage_B(18, 7) = 255

                ' Classes 1 to 13 of row 18 are the same as those of row 20. The two rows first
                ' differ at class 14.
                CouleurLissage_R(18, 8) = 80
                CouleurLissage_G(18, 8) = 240
                CouleurLissage_B(18, 8) = 255

                CouleurLissage_R(18, 9) = 80
                CouleurLissage_G(18, 9) = 220
                CouleurLissage_B(18, 9) = 255

                CouleurLissage_R(18, 10) = 70
                CouleurLissage_G(18, 10) = 200
                CouleurLissage_B(18, 10) = 255

                CouleurLissage_R(18, 11) = 70
                CouleurLissage_G(18, 11) = 190
                CouleurLissage_B(18, 11) = 255

                CouleurLissage_R(18, 12) = 60
                CouleurLissage_G(18, 12) = 170
                CouleurLissage_B(18, 12) = 255

                CouleurLissage_R(18, 13) = 60
                CouleurLissage_G(18, 13) = 140
                CouleurLissage_B(18, 13) = 255

                CouleurLissage_R(18, 14) = 50
                CouleurLissage_G(18, 14) = 80
                CouleurLissage_B(18, 14) = 255

                CouleurLissage_R(18, 15) = 35
                CouleurLissage_G(18, 15) = 50
                CouleurLissage_B(18, 15) = 220

                CouleurLissage_R(18, 16) = 35
                CouleurLissage_G(18, 16) = 50
                CouleurLissage_B(18, 16) = 190

                ' Besides the (50, 110, 255) step, row 18 also leaves out blue 170, going from 190
                ' at class 16 straight to 140 at class 17.
                CouleurLissage_R(18, 17) = 35
                CouleurLissage_G(18, 17) = 50
                CouleurLissage_B(18, 17) = 140

                CouleurLissage_R(18, 18) = 35
                CouleurLissage_G(18, 18) = 50
                CouleurLissage_B(18, 18) = 110
                ' ---------------------------------------------------------------
            Case 17
                ' Row 17 drops the (80, 240, 255) step, so its class 8 already has green 220.
                CouleurLissage_R(17, 1) = 240
                CouleurLissage_G(17, 1) = 255
                CouleurLissage_B(17, 1) = 255

                CouleurLissage_R(17, 2) = 220
                CouleurLissage_G(17, 2) = 255
                CouleurLissage_B(17, 2) = 255

                CouleurLissage_R(17, 3) = 200
                CouleurLissage_G(17, 3) = 255
                CouleurLissage_B(17, 3) = 255

                CouleurLissage_R(17, 4) = 180
                CouleurLissage_G(17, 4) = 255
                CouleurLissage_B(17, 4) = 255

                CouleurLissage_R(17, 5) = 160
                CouleurLissage_G(17, 5) = 255
                CouleurLissage_B(17, 5) = 255

                CouleurLissage_R(17, 6) = 140
                CouleurLissage_G(17, 6) = 255
                CouleurLissage_B(17, 6) = 255

                CouleurLissage_R(17, 7) = 90
                CouleurLissage_G(17, 7) = 255
                CouleurLissage_B(17, 7) = 255

                ' From class 8 to class 17, each class of row 17 holds the shade that row 18 puts
                ' one class later. For example, class 8 here is (80, 220, 255), which is class 9
                ' in row 18.
                CouleurLissage_R(17, 8) = 80
                CouleurLissage_G(17, 8) = 220
                CouleurLissage_B(17, 8) = 255

                CouleurLissage_R(17, 9) = 70
                CouleurLissage_G(17, 9) = 200
                CouleurLissage_B(17, 9) = 255

                CouleurLissage_R(17, 10) = 70
                CouleurLissage_G(17, 10) = 190
                CouleurLissage_B(17, 10) = 255

                CouleurLissage_R(17, 11) = 60
                CouleurLissage_G(17, 11) = 170
                CouleurLissage_B(17, 11) = 255

                CouleurLissage_R(17, 12) = 60
                CouleurLissage_G(17, 12) = 140
                CouleurLissage_B(17, 12) = 255

                CouleurLissage_R(17, 13) = 50
                CouleurLissage_G(17, 13) = 80
                CouleurLissage_B(17, 13) = 255

                CouleurLissage_R(17, 14) = 35
                CouleurLissage_G(17, 14) = 50
                CouleurLissage_B(17, 14) = 220

                CouleurLissage_R(17, 15) = 35
                CouleurLissage_G(17, 15) = 50
                CouleurLissage_B(17, 15) = 190

                CouleurLissage_R(17, 16) = 35
                CouleurLissage_G(17, 16) = 50
                CouleurLissage_B(17, 16) = 140

                CouleurLissage_R(17, 17) = 35
                CouleurLissage_G(17, 17) = 50
                CouleurLissage_B(17, 17) = 110
                ' ---------------------------------------------------------------

            Case 16
                ' Row 16 goes from red 240 straight to 200, so every later shade sits one class
                ' earlier than in row 17.
                CouleurLissage_R(16, 1) = 240
                CouleurLissage_G(16, 1) = 255
                CouleurLissage_B(16, 1) = 255

                CouleurLissage_R(16, 2) = 200
                CouleurLissage_G(16, 2) = 255
                CouleurLissage_B(16, 2) = 255

                CouleurLissage_R(16, 3) = 180
                CouleurLissage_G(16, 3) = 255
                CouleurLissage_B(16, 3) = 255

                CouleurLissage_R(16, 4) = 160
                CouleurLissage_G(16, 4) = 255
                CouleurLissage_B(16, 4) = 255

                CouleurLissage_R(16, 5) = 140
                CouleurLissage_G(16, 5) = 255
                CouleurLissage_B(16, 5) = 255

                CouleurLissage_R(16, 6) = 90
                CouleurLissage_G(16, 6) = 255
                CouleurLissage_B(16, 6) = 255

                CouleurLissage_R(16, 7) = 80
                CouleurLissage_G(16, 7) = 220
                CouleurLissage_B(16, 7) = 255

                CouleurLissage_R(16, 8) = 70
                CouleurLissage_G(16, 8) = 200
                CouleurLissage_B(16, 8) = 255

                CouleurLissage_R(16, 9) = 70
                CouleurLissage_G(16, 9) = 190
                CouleurLissage_B(16, 9) = 255

                CouleurLissage_R(16, 10) = 60
                CouleurLissage_G(16, 10) = 170
                CouleurLissage_B(16, 10) = 255

                CouleurLissage_R(16, 11) = 60
                CouleurLissage_G(16, 11) = 140
                CouleurLissage_B(16, 11) = 255

                CouleurLissage_R(16, 12) = 50
                CouleurLissage_G(16, 12) = 80
                CouleurLissage_B(16, 12) = 255

                ' Classes 13 to 16 carry the four shades with red 35 and green 50 (blue 220, 190,
                ' 140, 110). The row's only missing step is a pale one near the top, so none of
                ' row 17's dark tail is lost.
                CouleurLissage_R(16, 13) = 35
                CouleurLissage_G(16, 13) = 50
                CouleurLissage_B(16, 13) = 220

                CouleurLissage_R(16, 14) = 35
                CouleurLissage_G(16, 14) = 50
                CouleurLissage_B(16, 14) = 190

                CouleurLissage_R(16, 15) = 35
                CouleurLissage_G(16, 15) = 50
                CouleurLissage_B(16, 15) = 140

                CouleurLissage_R(16, 16) = 35
                CouleurLissage_G(16, 16) = 50
                CouleurLissage_B(16, 16) = 110
                ' ---------------------------------------------------------------

            Case 15
                ' Row 15 also skips red 180, going from 200 to 160 at class 3.
                CouleurLissage_R(15, 1) = 240
                CouleurLissage_G(15, 1) = 255
                CouleurLissage_B(15, 1) = 255

                CouleurLissage_R(15, 2) = 200
                CouleurLissage_G(15, 2) = 255
                CouleurLissage_B(15, 2) = 255

                CouleurLissage_R(15, 3) = 160
                CouleurLissage_G(15, 3) = 255
                CouleurLissage_B(15, 3) = 255

                CouleurLissage_R(15, 4) = 140
                CouleurLissage_G(15, 4) = 255
                CouleurLissage_B(15, 4) = 255

                ' Class 5 still has green and blue at 255. Across the first five classes of row 15
                ' only red changes: 240, 200, 160, 140, 90.
                CouleurLissage_R(15, 5) = 90
                CouleurLissage_G(15, 5) = 255
                CouleurLissage_B(15, 5) = 255

                CouleurLissage_R(15, 6) = 80
                ' Row 15 never uses the (80, 240, 255) shade, so at class 6 green goes straight
                ' from 255 to 220.
                CouleurLissage_G(15, 6) = 220
                CouleurLissage_B(15, 6) = 255

                CouleurLissage_R(15, 7) = 70
                CouleurLissage_G(15, 7) = 200
                CouleurLissage_B(15, 7) = 255

                CouleurLissage_R(15, 8) = 70
                CouleurLissage_G(15, 8) = 190
                CouleurLissage_B(15, 8) = 255

                CouleurLissage_R(15, 9) = 60
                CouleurLissage_G(15, 9) = 170
                CouleurLissage_B(15, 9) = 255

                CouleurLissage_R(15, 10) = 60
                CouleurLissage_G(15, 10) = 140
                CouleurLissage_B(15, 10) = 255

                CouleurLissage_R(15, 11) = 50
                CouleurLissage_G(15, 11) = 80
                CouleurLissage_B(15, 11) = 255

                CouleurLissage_R(15, 12) = 35
                CouleurLissage_G(15, 12) = 50
                CouleurLissage_B(15, 12) = 220

                CouleurLissage_R(15, 13) = 35
                CouleurLissage_G(15, 13) = 50
                CouleurLissage_B(15, 13) = 190

                CouleurLissage_R(15, 14) = 35
                CouleurLissage_G(15, 14) = 50
                CouleurLissage_B(15, 14) = 140

                CouleurLissage_R(15, 15) = 35
                CouleurLissage_G(15, 15) = 50
                CouleurLissage_B(15, 15) = 110

                ' ---------------------------------------------------------------
            Case 14
                ' Row 14 keeps the first 13 classes of row 15 and ends at blue 140. The (35, 50,
                ' 110) shade is not used for 14 classes or fewer.
                CouleurLissage_R(14, 1) = 240
                CouleurLissage_G(14, 1) = 255
                CouleurLissage_B(14, 1) = 255

                CouleurLissage_R(14, 2) = 200
                CouleurLissage_G(14, 2) = 255
                CouleurLissage_B(14, 2) = 255

                CouleurLissage_R(14, 3) = 160
                CouleurLissage_G(14, 3) = 255
                CouleurLissage_B(14, 3) = 255

                CouleurLissage_R(14, 4) = 140
                CouleurLissage_G(14, 4) = 255
                CouleurLissage_B(14, 4) = 255

                CouleurLissage_R(14, 5) = 90
                CouleurLissage_G(14, 5) = 255
                CouleurLissage_B(14, 5) = 255

                CouleurLissage_R(14, 6) = 80
                CouleurLissage_G(14, 6) = 220
                CouleurLissage_B(14, 6) = 255

                CouleurLissage_R(14, 7) = 70
                CouleurLissage_G(14, 7) = 200
                CouleurLissage_B(14, 7) = 255

                CouleurLissage_R(14, 8) = 70
                CouleurLissage_G(14, 8) = 190
                CouleurLissage_B(14, 8) = 255

                CouleurLissage_R(14, 9) = 60
                CouleurLissage_G(14, 9) = 170
                CouleurLissage_B(14, 9) = 255

                CouleurLissage_R(14, 10) = 60
                CouleurLissage_G(14, 10) = 140
                CouleurLissage_B(14, 10) = 255

                CouleurLissage_R(14, 11) = 50
                CouleurLissage_G(14, 11) = 80
                CouleurLissage_B(14, 11) = 255

                ' Rows 14 and 15 agree class by class from 1 to 14. Shades shared between rows are
                ' repeated as literals in each Case, so changing one shade across the palette
                ' means editing every row that repeats it, or the palettes for neighbouring counts
                ' will no longer match.
                CouleurLissage_R(14, 12) = 35
                CouleurLissage_G(14, 12) = 50
                CouleurLissage_B(14, 12) = 220

                CouleurLissage_R(14, 13) = 35
                CouleurLissage_G(14, 13) = 50
                CouleurLissage_B(14, 13) = 190

                CouleurLissage_R(14, 14) = 35
                CouleurLissage_G(14, 14) = 50
                CouleurLissage_B(14, 14) = 140


                ' ---------------------------------------------------------------
            Case 13
                ' Row 13 drops the blue 220 step, so its last two classes have blue 190 and 140.
                CouleurLissage_R(13, 1) = 240
                CouleurLissage_G(13, 1) = 255
                CouleurLissage_B(13, 1) = 255

                CouleurLissage_R(13, 2) = 200
                CouleurLissage_G(13, 2) = 255
                CouleurLissage_B(13, 2) = 255

                CouleurLissage_R(13, 3) = 160
                CouleurLissage_G(13, 3) = 255
                CouleurLissage_B(13, 3) = 255

                CouleurLissage_R(13, 4) = 140
                CouleurLissage_G(13, 4) = 255
                CouleurLissage_B(13, 4) = 255

                ' Classes 1 to 11 of row 13 are the same as classes 1 to 11 of rows 14 and 15.
                CouleurLissage_R(13, 5) = 90
                CouleurLissage_G(13, 5) = 255
                CouleurLissage_B(13, 5) = 255

                CouleurLissage_R(13, 6) = 80
                CouleurLissage_G(13, 6) = 220
                CouleurLissage_B(13, 6) = 255

                CouleurLissage_R(13, 7) = 70
                CouleurLissage_G(13, 7) = 200
                CouleurLissage_B(13, 7) = 255

                CouleurLissage_R(13, 8) = 70
                CouleurLissage_G(13, 8) = 190
                CouleurLissage_B(13, 8) = 255

                CouleurLissage_R(13, 9) = 60
                CouleurLissage_G(13, 9) = 170
                CouleurLissage_B(13, 9) = 255

                CouleurLissage_R(13, 10) = 60
                CouleurLissage_G(13, 10) = 140
                CouleurLissage_B(13, 10) = 255

                CouleurLissage_R(13, 11) = 50
                CouleurLissage_G(13, 11) = 80
                CouleurLissage_B(13, 11) = 255

                CouleurLissage_R(13, 12) = 35
                CouleurLissage_G(13, 12) = 50
                CouleurLissage_B(13, 12) = 190

                ' Rows 10 to 13 all end on the same two dark classes, (35, 50, 190) then (35, 50,
                ' 140).
                CouleurLissage_R(13, 13) = 35
                CouleurLissage_G(13, 13) = 50
                CouleurLissage_B(13, 13) = 140

                ' ---------------------------------------------------------------
            Case 12
                ' Row 12 drops the (60, 170, 255) step of row 13.
                CouleurLissage_R(12, 1) = 240
                CouleurLissage_G(12, 1) = 255
                CouleurLissage_B(12, 1) = 255

                CouleurLissage_R(12, 2) = 200
                CouleurLissage_G(12, 2) = 255
                CouleurLissage_B(12, 2) = 255

                CouleurLissage_R(12, 3) = 160
                CouleurLissage_G(12, 3) = 255
                CouleurLissage_B(12, 3) = 255

                CouleurLissage_R(12, 4) = 140
                CouleurLissage_G(12, 4) = 255
                CouleurLissage_B(12, 4) = 255

                CouleurLissage_R(12, 5) = 90
                CouleurLissage_G(12, 5) = 255
                CouleurLissage_B(12, 5) = 255

                CouleurLissage_R(12, 6) = 80
                CouleurLissage_G(12, 6) = 220
                CouleurLissage_B(12, 6) = 255

                CouleurLissage_R(12, 7) = 70
                CouleurLissage_G(12, 7) = 200
                CouleurLissage_B(12, 7) = 255

                CouleurLissage_R(12, 8) = 70
                CouleurLissage_G(12, 8) = 190
                CouleurLissage_B(12, 8) = 255

                ' Without the (60, 170, 255) step, green falls from 190 at class 8 to 140 at class
                ' 9, a drop of 50 in one class.
                CouleurLissage_R(12, 9) = 60
                CouleurLissage_G(12, 9) = 140
                CouleurLissage_B(12, 9) = 255

                CouleurLissage_R(12, 10) = 50
                CouleurLissage_G(12, 10) = 80
                CouleurLissage_B(12, 10) = 255

                CouleurLissage_R(12, 11) = 35
                CouleurLissage_G(12, 11) = 50
                CouleurLissage_B(12, 11) = 190

                CouleurLissage_R(12, 12) = 35
                CouleurLissage_G(12, 12) = 50
                CouleurLissage_B(12, 12) = 140
                ' ---------------------------------------------------------------
            Case 11
                ' Row 11 drops the (70, 200, 255) step of row 12.
                CouleurLissage_R(11, 1) = 240
                CouleurLissage_G(11, 1) = 255
                CouleurLissage_B(11, 1) = 255

                CouleurLissage_R(11, 2) = 200
                CouleurLissage_G(11, 2) = 255
                CouleurLissage_B(11, 2) = 255

                CouleurLissage_R(11, 3) = 160
                CouleurLissage_G(11, 3) = 255
                CouleurLissage_B(11, 3) = 255

                CouleurLissage_R(11, 4) = 140
                CouleurLissage_G(11, 4) = 255
                CouleurLissage_B(11, 4) = 255

                CouleurLissage_R(11, 5) = 90
                CouleurLissage_G(11, 5) = 255
                CouleurLissage_B(11, 5) = 255

                CouleurLissage_R(11, 6) = 80
                CouleurLissage_G(11, 6) = 220
                CouleurLissage_B(11, 6) = 255

                ' Class 7 is (70, 190, 255), the shade row 12 puts at class 8. From here to class
                ' 11, each class of row 11 equals the next class of row 12.
                CouleurLissage_R(11, 7) = 70
                CouleurLissage_G(11, 7) = 190
                CouleurLissage_B(11, 7) = 255

                CouleurLissage_R(11, 8) = 60
                CouleurLissage_G(11, 8) = 140
                CouleurLissage_B(11, 8) = 255

                CouleurLissage_R(11, 9) = 50
                CouleurLissage_G(11, 9) = 80
                CouleurLissage_B(11, 9) = 255

                CouleurLissage_R(11, 10) = 35
                CouleurLissage_G(11, 10) = 50
                CouleurLissage_B(11, 10) = 190

                CouleurLissage_R(11, 11) = 35
                CouleurLissage_G(11, 11) = 50
                CouleurLissage_B(11, 11) = 140
                ' ---------------------------------------------------------------
            Case 10
                ' Row 10 drops red 140, going from 160 to 90 at class 4.
                CouleurLissage_R(10, 1) = 240
                CouleurLissage_G(10, 1) = 255
                CouleurLissage_B(10, 1) = 255

                CouleurLissage_R(10, 2) = 200
                CouleurLissage_G(10, 2) = 255
                CouleurLissage_B(10, 2) = 255

                CouleurLissage_R(10, 3) = 160
                CouleurLissage_G(10, 3) = 255
                CouleurLissage_B(10, 3) = 255

                CouleurLissage_R(10, 4) = 90
                CouleurLissage_G(10, 4) = 255
                CouleurLissage_B(10, 4) = 255

                ' Classes 4 to 10 of row 10 equal classes 5 to 11 of row 11. The darkest class is
                ' therefore still (35, 50, 140).
                CouleurLissage_R(10, 5) = 80
                CouleurLissage_G(10, 5) = 220
                CouleurLissage_B(10, 5) = 255

                CouleurLissage_R(10, 6) = 70
                CouleurLissage_G(10, 6) = 190
                CouleurLissage_B(10, 6) = 255

                CouleurLissage_R(10, 7) = 60
                CouleurLissage_G(10, 7) = 140
                CouleurLissage_B(10, 7) = 255

                CouleurLissage_R(10, 8) = 50
                CouleurLissage_G(10, 8) = 80
                CouleurLissage_B(10, 8) = 255

                CouleurLissage_R(10, 9) = 35
                CouleurLissage_G(10, 9) = 50
                CouleurLissage_B(10, 9) = 190

                CouleurLissage_R(10, 10) = 35
                CouleurLissage_G(10, 10) = 50
                CouleurLissage_B(10, 10) = 140
                ' ---------------------------------------------------------------
            Case 9
                ' Row 9 is not row 10 with one step removed. After class 6 it uses (50, 110, 255)
                ' and then a tail of blue 220 and 140, and row 10 has neither of those shades.
                CouleurLissage_R(9, 1) = 240
                CouleurLissage_G(9, 1) = 255
                CouleurLissage_B(9, 1) = 255

                CouleurLissage_R(9, 2) = 200
                CouleurLissage_G(9, 2) = 255
                CouleurLissage_B(9, 2) = 255

                CouleurLissage_R(9, 3) = 160
                CouleurLissage_G(9, 3) = 255
                CouleurLissage_B(9, 3) = 255

                ' Classes 1 to 4 of row 9 are the same as in row 10: red 240, 200, 160 and 90,
                ' with green and blue at 255.
                CouleurLissage_R(9, 4) = 90
                CouleurLissage_G(9, 4) = 255
                CouleurLissage_B(9, 4) = 255

                CouleurLissage_R(9, 5) = 80
                CouleurLissage_G(9, 5) = 220
                CouleurLissage_B(9, 5) = 255

                CouleurLissage_R(9, 6) = 70
                CouleurLissage_G(9, 6) = 200
                CouleurLissage_B(9, 6) = 255

                ' Class 7 goes from (70, 200, 255) to (50, 110, 255). That is a fall of 90 in
                ' green, the largest single green step in this row.
                CouleurLissage_R(9, 7) = 50
                CouleurLissage_G(9, 7) = 110
                CouleurLissage_B(9, 7) = 255

                ' The dark tail has only two classes, blue 220 then 140, so blue falls by 80
                ' between the last two classes.
                CouleurLissage_R(9, 8) = 35
                CouleurLissage_G(9, 8) = 50
                CouleurLissage_B(9, 8) = 220

                CouleurLissage_R(9, 9) = 35
                CouleurLissage_G(9, 9) = 50
                CouleurLissage_B(9, 9) = 140
                ' ---------------------------------------------------------------
            Case 8
                ' From 8 classes down, class 1 starts at red 220 instead of 240, so the lightest
                ' class is a stronger tint than in longer rows.
                CouleurLissage_R(8, 1) = 220
                CouleurLissage_G(8, 1) = 255
                CouleurLissage_B(8, 1) = 255

                CouleurLissage_R(8, 2) = 180
                CouleurLissage_G(8, 2) = 255
                CouleurLissage_B(8, 2) = 255

                ' Red falls from 220 to 180 to 90 over the first three classes, so class 3 already
                ' has the red that row 20 reaches only at class 7.
                CouleurLissage_R(8, 3) = 90
                CouleurLissage_G(8, 3) = 255
                CouleurLissage_B(8, 3) = 255

                ' Classes 3 to 8 of row 8 equal classes 4 to 9 of row 9. Only the pale start
                ' differs: two classes (red 220 and 180) here against three (240, 200, 160) there.
                CouleurLissage_R(8, 4) = 80
                CouleurLissage_G(8, 4) = 220
                CouleurLissage_B(8, 4) = 255

                CouleurLissage_R(8, 5) = 70
                CouleurLissage_G(8, 5) = 200
                CouleurLissage_B(8, 5) = 255

                CouleurLissage_R(8, 6) = 50
                CouleurLissage_G(8, 6) = 110
                CouleurLissage_B(8, 6) = 255

                CouleurLissage_R(8, 7) = 35
                CouleurLissage_G(8, 7) = 50
                CouleurLissage_B(8, 7) = 220

                CouleurLissage_R(8, 8) = 35
                CouleurLissage_G(8, 8) = 50
                CouleurLissage_B(8, 8) = 140
                ' ---------------------------------------------------------------
            Case 7
                ' Row 7 is the only row whose last class has blue 170.
                CouleurLissage_R(7, 1) = 220
                CouleurLissage_G(7, 1) = 255
                CouleurLissage_B(7, 1) = 255

                CouleurLissage_R(7, 2) = 180
                CouleurLissage_G(7, 2) = 255
                CouleurLissage_B(7, 2) = 255

                ' Class 3 is (80, 240, 255), a shade that rows 8 to 17 leave out. Rows 6 and 7 use
                ' it where longer rows have the (90, 255, 255) step.
                CouleurLissage_R(7, 3) = 80
                CouleurLissage_G(7, 3) = 240
                CouleurLissage_B(7, 3) = 255

                CouleurLissage_R(7, 4) = 70
                CouleurLissage_G(7, 4) = 200
                CouleurLissage_B(7, 4) = 255

                ' Rows 6 and 7 share classes 1 to 4. Row 7 then has (60, 140, 255) and (50, 80,
                ' 255) where row 6 has only (50, 110, 255).
                CouleurLissage_R(7, 5) = 60
                CouleurLissage_G(7, 5) = 140
                CouleurLissage_B(7, 5) = 255

                CouleurLissage_R(7, 6) = 50
                CouleurLissage_G(7, 6) = 80
                CouleurLissage_B(7, 6) = 255

                CouleurLissage_R(7, 7) = 35
                CouleurLissage_G(7, 7) = 50
                CouleurLissage_B(7, 7) = 170

                ' ---------------------------------------------------------------
            Case 6
                ' Every last class has red 35 and green 50, but its blue depends on the row. It is
                ' 110 for 15 to 20 classes, 140 for 8 to 14, 170 for 7, 190 for 5 and 6, and 220
                ' for 1 to 4. So the fewer the classes, the less dark the darkest one.
                CouleurLissage_R(6, 1) = 220
                CouleurLissage_G(6, 1) = 255
                CouleurLissage_B(6, 1) = 255

                CouleurLissage_R(6, 2) = 180
                CouleurLissage_G(6, 2) = 255
                CouleurLissage_B(6, 2) = 255

                ' Class 3 follows red 180 directly, so red falls by 100 in one class while green
                ' falls only 15.
                CouleurLissage_R(6, 3) = 80
                CouleurLissage_G(6, 3) = 240
                CouleurLissage_B(6, 3) = 255

                CouleurLissage_R(6, 4) = 70
                CouleurLissage_G(6, 4) = 200
                CouleurLissage_B(6, 4) = 255

                CouleurLissage_R(6, 5) = 50
                CouleurLissage_G(6, 5) = 110
                CouleurLissage_B(6, 5) = 255

                ' The last class follows (50, 110, 255), so this final step lowers all three
                ' channels at once, by 15, 60 and 65.
                CouleurLissage_R(6, 6) = 35
                CouleurLissage_G(6, 6) = 50
                CouleurLissage_B(6, 6) = 190
                ' ---------------------------------------------------------------
            Case 5
                ' Row 5 goes from red 200 to 90 in one step. It leaves out the pale tints that
                ' longer rows spread over several classes.
                CouleurLissage_R(5, 1) = 200
                CouleurLissage_G(5, 1) = 255
                CouleurLissage_B(5, 1) = 255

                CouleurLissage_R(5, 2) = 90
                CouleurLissage_G(5, 2) = 255
                CouleurLissage_B(5, 2) = 255

                ' Classes 3 to 5 of row 5 equal classes 4 to 6 of row 6, ending on (35, 50, 190).
                CouleurLissage_R(5, 3) = 70
                CouleurLissage_G(5, 3) = 200
                CouleurLissage_B(5, 3) = 255

                CouleurLissage_R(5, 4) = 50
                CouleurLissage_G(5, 4) = 110
                CouleurLissage_B(5, 4) = 255

                CouleurLissage_R(5, 5) = 35
                CouleurLissage_G(5, 5) = 50
                CouleurLissage_B(5, 5) = 190


            ' ---------------------------------------------------------------
            Case 4
                'Lissage bleu avec aplats
                CouleurLissage_R(4, 1) = 200
                CouleurLissage_G(4, 1) = 255
                CouleurLissage_B(4, 1) = 255

                ' Classes 1 to 3 of row 4 are the same as in row 5. Only the last class differs:
                ' (35, 50, 220) here against (35, 50, 190) there, because row 4 has no (50, 110,
                ' 255) step.
                CouleurLissage_R(4, 2) = 90
                CouleurLissage_G(4, 2) = 255
                CouleurLissage_B(4, 2) = 255

                CouleurLissage_R(4, 3) = 70
                CouleurLissage_G(4, 3) = 200
                CouleurLissage_B(4, 3) = 255

                ' The move into the last class takes green from 200 down to 50, a fall of 150 in
                ' one class, while blue drops from 255 to 220.
                CouleurLissage_R(4, 4) = 35
                CouleurLissage_G(4, 4) = 50
                CouleurLissage_B(4, 4) = 220
                ' ---------------------------------------------------------------
            Case 3

                ' Worked example for nd = 3: column 0 is (255, 255, 255), class 1 is (140, 255,
                ' 255), class 2 is (70, 200, 255) and class 3 is (35, 50, 220).
                CouleurLissage_R(3, 1) = 140
                CouleurLissage_G(3, 1) = 255
                CouleurLissage_B(3, 1) = 255

                ' Class 2 is the same (70, 200, 255) that rows 4 and 5 put at class 3.
                CouleurLissage_R(3, 2) = 70
                CouleurLissage_G(3, 2) = 200
                CouleurLissage_B(3, 2) = 255

                CouleurLissage_R(3, 3) = 35
                CouleurLissage_G(3, 3) = 50
                CouleurLissage_B(3, 3) = 220
                ' ---------------------------------------------------------------
            Case 2
                ' Row 2 keeps only the first and last classes of row 3.
                CouleurLissage_R(2, 1) = 140
                CouleurLissage_G(2, 1) = 255
                CouleurLissage_B(2, 1) = 255

                ' The only step between classes is from (140, 255, 255) to (35, 50, 220), which
                ' lowers red by 105 and green by 205 at once.
                CouleurLissage_R(2, 2) = 35
                CouleurLissage_G(2, 2) = 50
                CouleurLissage_B(2, 2) = 220
                ' ---------------------------------------------------------------
            Case 1
                ' With one class, that class is the dark blue rather than a pale tint. The row
                ' then holds only white in column 0 and (35, 50, 220) in column 1.
                CouleurLissage_R(1, 1) = 35
                ' A one-class row comes out of InverserCouleursLissage unchanged, because
                ' reversing columns 1 to 1 copies column 1 back onto itself.
                CouleurLissage_G(1, 1) = 50
                CouleurLissage_B(1, 1) = 220
                ' --------------------------------------------------------------
        End Select

    End Sub

End Module
