''' <summary>
''' Fills the shared colour tables CouleurLissage_R, CouleurLissage_G and CouleurLissage_B with one
''' of two fixed palettes, a blue ramp and a green ramp, for the number of classes in use. Both
''' routines find that count the same way: from Fform1.NumericUpDown5 when TypeCarteEnCours is
''' "Lissages" or "Huff", otherwise from Nclas. The count n is the first index of the tables. Entry
''' 0 of that row is set to white, and entries 1 to n receive the palette colours, ordered from
''' light to dark. Only row n is written, so the routine that ran last for a given count decides the
''' colours found in that row, and the count source must be set before either routine is called.
''' </summary>
Module GAMMES_COULEURS

    ''' <summary>
    ''' Writes the blue palette into row n of the three channel tables; the other rows keep whatever
    ''' an earlier call left in them.
    ''' </summary>
    Sub CouleurBleu3()
        Dim n As Integer
        ' Any other value of TypeCarteEnCours falls through to Nclas, so the spin box is ignored
        ' for those map types.
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                ' NumericUpDown.Value is a Decimal, so storing it in an Integer rounds a
                ' fractional value to the nearest whole number, with halves going to the even
                ' neighbour.
                n = Fform1.NumericUpDown5.Value
            Case Else
                n = Nclas
        End Select

        ' Entry 0 is written for every n, even one that matches no case below, so for n outside 1
        ' to 10 this white entry is the only write made. If n lies outside the bounds of the
        ' tables' first dimension, this first write throws before any colour is stored.
        CouleurLissage_R(n, 0) = 255
        CouleurLissage_G(n, 0) = 255
        CouleurLissage_B(n, 0) = 255

        ' Each case fills exactly entries 1 to n, with colours chosen for that count rather than
        ' taken as the first n of a longer ramp. For n = 3 the entries are (236,231,243),
        ' (166,189,220) and (43,140,191), while the ten-class row starts at (255,246,251).
        Select Case n
            ' With ten classes every channel falls step by step, from near white (255,246,251) at
            ' entry 1 to the darkest blue (11,35,55) at entry 10, so a higher class index always
            ' reads as a darker colour.
            Case 10
                CouleurLissage_R(10, 1) = 255
                CouleurLissage_G(10, 1) = 246
                CouleurLissage_B(10, 1) = 251
                CouleurLissage_R(10, 2) = 236
                CouleurLissage_G(10, 2) = 230
                CouleurLissage_B(10, 2) = 242
                CouleurLissage_R(10, 3) = 208
                CouleurLissage_G(10, 3) = 210
                CouleurLissage_B(10, 3) = 230
                CouleurLissage_R(10, 4) = 166
                CouleurLissage_G(10, 4) = 190
                CouleurLissage_B(10, 4) = 219
                CouleurLissage_R(10, 5) = 116
                CouleurLissage_G(10, 5) = 170
                CouleurLissage_B(10, 5) = 207
                CouleurLissage_R(10, 6) = 54
                CouleurLissage_G(10, 6) = 144
                CouleurLissage_B(10, 6) = 191
                CouleurLissage_R(10, 7) = 5
                CouleurLissage_G(10, 7) = 112
                CouleurLissage_B(10, 7) = 177
                CouleurLissage_R(10, 8) = 4
                CouleurLissage_G(10, 8) = 90
                CouleurLissage_B(10, 8) = 140
                CouleurLissage_R(10, 9) = 2
                CouleurLissage_G(10, 9) = 55
                CouleurLissage_B(10, 9) = 88
                CouleurLissage_R(10, 10) = 11
                CouleurLissage_G(10, 10) = 35
                CouleurLissage_B(10, 10) = 55

            ' The nine-class ramp repeats most of the ten-class colours with small channel
            ' changes, such as blue 193 instead of 191 at entry 6. It ends at entry 9 without the
            ' darkest tone.
            Case 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 246
                CouleurLissage_B(9, 1) = 251
                CouleurLissage_R(9, 2) = 235
                CouleurLissage_G(9, 2) = 231
                CouleurLissage_B(9, 2) = 242
                CouleurLissage_R(9, 3) = 208
                CouleurLissage_G(9, 3) = 208
                CouleurLissage_B(9, 3) = 230
                CouleurLissage_R(9, 4) = 166
                CouleurLissage_G(9, 4) = 190
                CouleurLissage_B(9, 4) = 219
                CouleurLissage_R(9, 5) = 116
                CouleurLissage_G(9, 5) = 170
                CouleurLissage_B(9, 5) = 207
                CouleurLissage_R(9, 6) = 54
                CouleurLissage_G(9, 6) = 144
                CouleurLissage_B(9, 6) = 193
                CouleurLissage_R(9, 7) = 5
                CouleurLissage_G(9, 7) = 112
                CouleurLissage_B(9, 7) = 177
                CouleurLissage_R(9, 8) = 4
                CouleurLissage_G(9, 8) = 90
                CouleurLissage_B(9, 8) = 142
                CouleurLissage_R(9, 9) = 2
                CouleurLissage_G(9, 9) = 56
                CouleurLissage_B(9, 9) = 87

            ' The last entry here is not a copy of the end of a longer ramp: entry 8 is
            ' (3,78,122), between the ten-class entries 8 (4,90,140) and 9 (2,55,88).
            Case 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 246
                CouleurLissage_B(8, 1) = 250
                CouleurLissage_R(8, 2) = 236
                CouleurLissage_G(8, 2) = 231
                CouleurLissage_B(8, 2) = 241
                CouleurLissage_R(8, 3) = 208
                CouleurLissage_G(8, 3) = 209
                CouleurLissage_B(8, 3) = 231
                CouleurLissage_R(8, 4) = 166
                CouleurLissage_G(8, 4) = 189
                CouleurLissage_B(8, 4) = 220
                CouleurLissage_R(8, 5) = 116
                CouleurLissage_G(8, 5) = 169
                CouleurLissage_B(8, 5) = 208
                CouleurLissage_R(8, 6) = 54
                CouleurLissage_G(8, 6) = 144
                CouleurLissage_B(8, 6) = 193
                CouleurLissage_R(8, 7) = 5
                CouleurLissage_G(8, 7) = 112
                CouleurLissage_B(8, 7) = 177
                CouleurLissage_R(8, 8) = 3
                CouleurLissage_G(8, 8) = 78
                CouleurLissage_B(8, 8) = 122

            ' With seven classes the ramp no longer starts at (255,246,...). Entry 1 is already
            ' (241,239,246), so the palest step is dropped.
            Case 7
                CouleurLissage_R(7, 1) = 241
                CouleurLissage_G(7, 1) = 239
                CouleurLissage_B(7, 1) = 246
                CouleurLissage_R(7, 2) = 208
                CouleurLissage_G(7, 2) = 210
                CouleurLissage_B(7, 2) = 230
                CouleurLissage_R(7, 3) = 166
                CouleurLissage_G(7, 3) = 190
                CouleurLissage_B(7, 3) = 219
                CouleurLissage_R(7, 4) = 116
                CouleurLissage_G(7, 4) = 170
                CouleurLissage_B(7, 4) = 207
                CouleurLissage_R(7, 5) = 54
                CouleurLissage_G(7, 5) = 145
                CouleurLissage_B(7, 5) = 192
                CouleurLissage_R(7, 6) = 5
                CouleurLissage_G(7, 6) = 112
                CouleurLissage_B(7, 6) = 175
                CouleurLissage_R(7, 7) = 3
                CouleurLissage_G(7, 7) = 78
                CouleurLissage_B(7, 7) = 122

            Case 6
                CouleurLissage_R(6, 1) = 241
                CouleurLissage_G(6, 1) = 238
                CouleurLissage_B(6, 1) = 245
                CouleurLissage_R(6, 2) = 208
                CouleurLissage_G(6, 2) = 209
                CouleurLissage_B(6, 2) = 229
                CouleurLissage_R(6, 3) = 166
                CouleurLissage_G(6, 3) = 189
                CouleurLissage_B(6, 3) = 220
                CouleurLissage_R(6, 4) = 116
                CouleurLissage_G(6, 4) = 169
                CouleurLissage_B(6, 4) = 206
                CouleurLissage_R(6, 5) = 43
                CouleurLissage_G(6, 5) = 140
                CouleurLissage_B(6, 5) = 189
                CouleurLissage_R(6, 6) = 4
                CouleurLissage_G(6, 6) = 90
                CouleurLissage_B(6, 6) = 140

            ' With five classes the colours skip through the ramp, so consecutive entries differ
            ' more widely, for example (189,201,224) at entry 2 to (116,169,208) at entry 3.
            Case 5
                CouleurLissage_R(5, 1) = 241
                CouleurLissage_G(5, 1) = 238
                CouleurLissage_B(5, 1) = 245
                CouleurLissage_R(5, 2) = 189
                CouleurLissage_G(5, 2) = 201
                CouleurLissage_B(5, 2) = 224
                CouleurLissage_R(5, 3) = 116
                CouleurLissage_G(5, 3) = 169
                CouleurLissage_B(5, 3) = 208
                CouleurLissage_R(5, 4) = 43
                CouleurLissage_G(5, 4) = 140
                CouleurLissage_B(5, 4) = 191
                CouleurLissage_R(5, 5) = 4
                CouleurLissage_G(5, 5) = 90
                CouleurLissage_B(5, 5) = 142

            ' The darkest four-class entry, (5,112,177), is the same colour as entry 7 of the
            ' ten-class ramp, so the short ramp ends at a mid-dark blue.
            Case 4
                CouleurLissage_R(4, 1) = 241
                CouleurLissage_G(4, 1) = 238
                CouleurLissage_B(4, 1) = 245
                CouleurLissage_R(4, 2) = 189
                CouleurLissage_G(4, 2) = 201
                CouleurLissage_B(4, 2) = 226
                CouleurLissage_R(4, 3) = 116
                CouleurLissage_G(4, 3) = 169
                CouleurLissage_B(4, 3) = 208
                CouleurLissage_R(4, 4) = 5
                CouleurLissage_G(4, 4) = 112
                CouleurLissage_B(4, 4) = 177

            Case 3
                CouleurLissage_R(3, 1) = 236
                CouleurLissage_G(3, 1) = 231
                CouleurLissage_B(3, 1) = 243
                CouleurLissage_R(3, 2) = 166
                CouleurLissage_G(3, 2) = 189
                CouleurLissage_B(3, 2) = 220
                CouleurLissage_R(3, 3) = 43
                CouleurLissage_G(3, 3) = 140
                CouleurLissage_B(3, 3) = 191

            ' The two-class ramp has no light end: both entries are mid-tone blues.
            Case 2
                CouleurLissage_R(2, 1) = 166
                CouleurLissage_G(2, 1) = 190
                CouleurLissage_B(2, 1) = 219
                CouleurLissage_R(2, 2) = 54
                CouleurLissage_G(2, 2) = 144
                CouleurLissage_B(2, 2) = 193

            ' A single class gets one mid blue, so the row holds only the white entry 0 and this
            ' entry 1.
            Case 1
                CouleurLissage_R(1, 1) = 116
                CouleurLissage_G(1, 1) = 169
                CouleurLissage_B(1, 1) = 208
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same count selection, white entry 0 and per-count cases as CouleurBleu3, but with a
    ''' ramp from pale yellow to dark green. Calling it for the same n overwrites the blue row.
    ''' </summary>
    Sub CouleurVert2()
        Dim n As Integer
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                n = Fform1.NumericUpDown5.Value
            Case Else
                n = Nclas
        End Select

        ' As in the blue routine, this write comes before n is matched against the cases, so an
        ' unmatched n still leaves a white entry 0 and nothing else.
        CouleurLissage_R(n, 0) = 255
        CouleurLissage_G(n, 0) = 255
        CouleurLissage_B(n, 0) = 255

        Select Case n
            ' In the ten-class green ramp, green falls from 254 to 45 and blue from 229 to 27. Red
            ' reaches 0 at entry 8 and rises again to 9 at entry 10, so the last step darkens
            ' through the green and blue channels, not red.
            Case 10
                CouleurLissage_R(10, 1) = 255
                CouleurLissage_G(10, 1) = 254
                CouleurLissage_B(10, 1) = 229
                CouleurLissage_R(10, 2) = 247
                CouleurLissage_G(10, 2) = 251
                CouleurLissage_B(10, 2) = 185
                CouleurLissage_R(10, 3) = 217
                CouleurLissage_G(10, 3) = 239
                CouleurLissage_B(10, 3) = 163
                CouleurLissage_R(10, 4) = 173
                CouleurLissage_G(10, 4) = 220
                CouleurLissage_B(10, 4) = 142
                CouleurLissage_R(10, 5) = 120
                CouleurLissage_G(10, 5) = 197
                CouleurLissage_B(10, 5) = 121
                CouleurLissage_R(10, 6) = 65
                CouleurLissage_G(10, 6) = 170
                CouleurLissage_B(10, 6) = 93
                CouleurLissage_R(10, 7) = 35
                CouleurLissage_G(10, 7) = 133
                CouleurLissage_B(10, 7) = 67
                CouleurLissage_R(10, 8) = 0
                CouleurLissage_G(10, 8) = 105
                CouleurLissage_B(10, 8) = 55
                CouleurLissage_R(10, 9) = 0
                CouleurLissage_G(10, 9) = 68
                CouleurLissage_B(10, 9) = 41
                CouleurLissage_R(10, 10) = 9
                CouleurLissage_G(10, 10) = 45
                CouleurLissage_B(10, 10) = 27

            Case 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 254
                CouleurLissage_B(9, 1) = 229
                CouleurLissage_R(9, 2) = 247
                CouleurLissage_G(9, 2) = 251
                CouleurLissage_B(9, 2) = 185
                CouleurLissage_R(9, 3) = 217
                CouleurLissage_G(9, 3) = 239
                CouleurLissage_B(9, 3) = 163
                CouleurLissage_R(9, 4) = 173
                CouleurLissage_G(9, 4) = 220
                CouleurLissage_B(9, 4) = 142
                CouleurLissage_R(9, 5) = 120
                CouleurLissage_G(9, 5) = 197
                CouleurLissage_B(9, 5) = 121
                CouleurLissage_R(9, 6) = 65
                CouleurLissage_G(9, 6) = 170
                CouleurLissage_B(9, 6) = 93
                CouleurLissage_R(9, 7) = 35
                CouleurLissage_G(9, 7) = 131
                CouleurLissage_B(9, 7) = 67
                CouleurLissage_R(9, 8) = 0
                CouleurLissage_G(9, 8) = 105
                CouleurLissage_B(9, 8) = 55
                CouleurLissage_R(9, 9) = 0
                CouleurLissage_G(9, 9) = 70
                CouleurLissage_B(9, 9) = 41

            ' Eight classes keep the ten-class colours for entries 1 to 4 and 6 and shift entries
            ' 5 and 7 by two units of green. The ramp ends at (0,90,49), between the ten-class
            ' entries 8 (0,105,55) and 9 (0,68,41).
            Case 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 254
                CouleurLissage_B(8, 1) = 229
                CouleurLissage_R(8, 2) = 247
                CouleurLissage_G(8, 2) = 251
                CouleurLissage_B(8, 2) = 185
                CouleurLissage_R(8, 3) = 217
                CouleurLissage_G(8, 3) = 239
                CouleurLissage_B(8, 3) = 163
                CouleurLissage_R(8, 4) = 173
                CouleurLissage_G(8, 4) = 220
                CouleurLissage_B(8, 4) = 142
                CouleurLissage_R(8, 5) = 120
                CouleurLissage_G(8, 5) = 199
                CouleurLissage_B(8, 5) = 121
                CouleurLissage_R(8, 6) = 65
                CouleurLissage_G(8, 6) = 170
                CouleurLissage_B(8, 6) = 93
                CouleurLissage_R(8, 7) = 35
                CouleurLissage_G(8, 7) = 131
                CouleurLissage_B(8, 7) = 67
                CouleurLissage_R(8, 8) = 0
                CouleurLissage_G(8, 8) = 90
                CouleurLissage_B(8, 8) = 49

            ' From seven classes down, the lightest entry is (255,254,204), a stronger yellow than
            ' the (255,254,229) used by the longer ramps.
            Case 7
                CouleurLissage_R(7, 1) = 255
                CouleurLissage_G(7, 1) = 254
                CouleurLissage_B(7, 1) = 204
                CouleurLissage_R(7, 2) = 217
                CouleurLissage_G(7, 2) = 239
                CouleurLissage_B(7, 2) = 163
                CouleurLissage_R(7, 3) = 173
                CouleurLissage_G(7, 3) = 220
                CouleurLissage_B(7, 3) = 142
                CouleurLissage_R(7, 4) = 120
                CouleurLissage_G(7, 4) = 197
                CouleurLissage_B(7, 4) = 121
                CouleurLissage_R(7, 5) = 65
                CouleurLissage_G(7, 5) = 170
                CouleurLissage_B(7, 5) = 93
                CouleurLissage_R(7, 6) = 35
                CouleurLissage_G(7, 6) = 131
                CouleurLissage_B(7, 6) = 67
                CouleurLissage_R(7, 7) = 0
                CouleurLissage_G(7, 7) = 90
                CouleurLissage_B(7, 7) = 49

            Case 6
                CouleurLissage_R(6, 1) = 255
                CouleurLissage_G(6, 1) = 254
                CouleurLissage_B(6, 1) = 204
                CouleurLissage_R(6, 2) = 217
                CouleurLissage_G(6, 2) = 239
                CouleurLissage_B(6, 2) = 163
                CouleurLissage_R(6, 3) = 173
                CouleurLissage_G(6, 3) = 220
                CouleurLissage_B(6, 3) = 141
                CouleurLissage_R(6, 4) = 120
                CouleurLissage_G(6, 4) = 198
                CouleurLissage_B(6, 4) = 120
                CouleurLissage_R(6, 5) = 49
                CouleurLissage_G(6, 5) = 164
                CouleurLissage_B(6, 5) = 84
                CouleurLissage_R(6, 6) = 0
                CouleurLissage_G(6, 6) = 103
                CouleurLissage_B(6, 6) = 55

            Case 5
                CouleurLissage_R(5, 1) = 255
                CouleurLissage_G(5, 1) = 254
                CouleurLissage_B(5, 1) = 204
                CouleurLissage_R(5, 2) = 194
                CouleurLissage_G(5, 2) = 231
                CouleurLissage_B(5, 2) = 153
                CouleurLissage_R(5, 3) = 120
                CouleurLissage_G(5, 3) = 197
                CouleurLissage_B(5, 3) = 121
                CouleurLissage_R(5, 4) = 49
                CouleurLissage_G(5, 4) = 164
                CouleurLissage_B(5, 4) = 84
                CouleurLissage_R(5, 5) = 0
                CouleurLissage_G(5, 5) = 103
                CouleurLissage_B(5, 5) = 55

            ' The four-class ramp ends at (35,131,67), a mid-dark green rather than one of the
            ' darkest tones of the longer ramps.
            Case 4
                CouleurLissage_R(4, 1) = 255
                CouleurLissage_G(4, 1) = 254
                CouleurLissage_B(4, 1) = 204
                CouleurLissage_R(4, 2) = 194
                CouleurLissage_G(4, 2) = 229
                CouleurLissage_B(4, 2) = 153
                CouleurLissage_R(4, 3) = 120
                CouleurLissage_G(4, 3) = 199
                CouleurLissage_B(4, 3) = 121
                CouleurLissage_R(4, 4) = 35
                CouleurLissage_G(4, 4) = 131
                CouleurLissage_B(4, 4) = 67

            ' The darkest three-class entry is (49,162,84), two units of green below the
            ' (49,164,84) used at five and six classes.
            Case 3
                CouleurLissage_R(3, 1) = 247
                CouleurLissage_G(3, 1) = 251
                CouleurLissage_B(3, 1) = 185
                CouleurLissage_R(3, 2) = 173
                CouleurLissage_G(3, 2) = 220
                CouleurLissage_B(3, 2) = 142
                CouleurLissage_R(3, 3) = 49
                CouleurLissage_G(3, 3) = 162
                CouleurLissage_B(3, 3) = 84

            Case 2
                CouleurLissage_R(2, 1) = 173
                CouleurLissage_G(2, 1) = 220
                CouleurLissage_B(2, 1) = 142
                CouleurLissage_R(2, 2) = 65
                CouleurLissage_G(2, 2) = 170
                CouleurLissage_B(2, 2) = 93

            ' One class gets the single mid green (120,197,121). Any n other than 1 to 10 leaves
            ' this Select without writing entries 1 onwards.
            Case 1
                CouleurLissage_R(1, 1) = 120
                CouleurLissage_G(1, 1) = 197
                CouleurLissage_B(1, 1) = 121
        End Select
    End Sub

End Module
