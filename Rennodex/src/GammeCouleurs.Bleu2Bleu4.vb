' Fills shared red, green and blue lookup tables with one of two fixed colour ramps, and each sub
' writes only the row for the current number of classes. Both subs first pick that class count.
' They take it from the fifth numeric selector on Fform1 when TypeCarteEnCours is "Lissages" or
' "Huff", and from Nclas otherwise, so the map type and count must be set before either sub is
' called. Slot 0 of the chosen row is set to white, and slots 1 to nc receive hand-set colours
' that run from light to dark. The tables are declared outside this module, and calling one sub
' after the other overwrites the same row, so the last call decides its colours.
Partial Module GAMMES_COULEURS


    ''' <summary>
    ''' Builds the first ramp, which runs from a pale green-white at slot 1 to a deep blue at slot
    ''' nc; for nc = 10 it goes from (247,252,241) down to (16,41,80). Each class count has its own
    ''' hand-set list rather than a subset of the ten-class one. For example, (123,205,196) is slot
    ''' 5 for 10 and 9 classes but slot 4 for 6 classes.
    ''' </summary>
    Public Sub CouleurBleu4()

        ' The class count, which is both the row to write and the number of colour slots after the
        ' white slot 0.
        Dim nc As Integer
        ' Only these two map types take the count from the on-screen selector; any other value of
        ' TypeCarteEnCours falls through to Nclas.
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                ' NumericUpDown.Value is a Decimal, so the implicit conversion to Integer rounds
                ' to the nearest whole number, with halves going to the even neighbour (2.5 gives
                ' 2).
                nc = Fform1.NumericUpDown5.Value
            Case Else
                ' Nclas is read as it stands at call time, so it must already hold the count for
                ' the map being coloured.
                nc = Nclas
        End Select
        ' Slot 0 is written before any check on nc, so a count outside the tables' first dimension
        ' throws IndexOutOfRangeException here. A count of 0 or above 10 that does fit the tables
        ' leaves only this white slot written.
        CouleurLissage_R(nc, 0) = 255
        CouleurLissage_G(nc, 0) = 255
        CouleurLissage_B(nc, 0) = 255
        ' Exactly one branch runs, and it writes only row nc using literal indices, so rows for
        ' other counts keep whatever an earlier call left in them. Example: with map type "Huff"
        ' and the selector at 3, row 3 becomes white, (224,243,220), (168,221,180), (67,162,201),
        ' and no other row changes.
        Select Case nc
            ' Ten classes use ten slots after white, and slot 10 is the darkest colour of this
            ' ramp.
            Case Is = 10
                CouleurLissage_R(10, 1) = 247
                CouleurLissage_G(10, 1) = 252
                CouleurLissage_B(10, 1) = 241
                CouleurLissage_R(10, 2) = 224
                CouleurLissage_G(10, 2) = 243
                CouleurLissage_B(10, 2) = 218
                CouleurLissage_R(10, 3) = 204
                CouleurLissage_G(10, 3) = 234
                CouleurLissage_B(10, 3) = 197
                CouleurLissage_R(10, 4) = 168
                CouleurLissage_G(10, 4) = 220
                CouleurLissage_B(10, 4) = 181
                CouleurLissage_R(10, 5) = 123
                CouleurLissage_G(10, 5) = 205
                CouleurLissage_B(10, 5) = 196
                CouleurLissage_R(10, 6) = 78
                CouleurLissage_G(10, 6) = 178
                CouleurLissage_B(10, 6) = 211
                CouleurLissage_R(10, 7) = 43
                CouleurLissage_G(10, 7) = 141
                CouleurLissage_B(10, 7) = 190
                CouleurLissage_R(10, 8) = 8
                CouleurLissage_G(10, 8) = 104
                CouleurLissage_B(10, 8) = 171
                CouleurLissage_R(10, 9) = 8
                CouleurLissage_G(10, 9) = 65
                CouleurLissage_B(10, 9) = 129
                CouleurLissage_R(10, 10) = 16
                CouleurLissage_G(10, 10) = 41
                CouleurLissage_B(10, 10) = 80
            ' Nine classes stay close to the ten-class values but stop at (8,64,130) without the
            ' darkest step.
            Case Is = 9
                CouleurLissage_R(9, 1) = 247
                CouleurLissage_G(9, 1) = 252
                CouleurLissage_B(9, 1) = 239
                CouleurLissage_R(9, 2) = 224
                CouleurLissage_G(9, 2) = 242
                CouleurLissage_B(9, 2) = 219
                CouleurLissage_R(9, 3) = 204
                CouleurLissage_G(9, 3) = 235
                CouleurLissage_B(9, 3) = 198
                CouleurLissage_R(9, 4) = 168
                CouleurLissage_G(9, 4) = 221
                CouleurLissage_B(9, 4) = 182
                CouleurLissage_R(9, 5) = 123
                CouleurLissage_G(9, 5) = 205
                CouleurLissage_B(9, 5) = 196
                CouleurLissage_R(9, 6) = 78
                CouleurLissage_G(9, 6) = 178
                CouleurLissage_B(9, 6) = 211
                CouleurLissage_R(9, 7) = 43
                CouleurLissage_G(9, 7) = 141
                CouleurLissage_B(9, 7) = 190
                CouleurLissage_R(9, 8) = 8
                CouleurLissage_G(9, 8) = 104
                CouleurLissage_B(9, 8) = 173
                CouleurLissage_R(9, 9) = 8
                CouleurLissage_G(9, 9) = 64
                CouleurLissage_B(9, 9) = 130
            ' From eight classes down, the last slot is lighter than the ten-class end, here
            ' (8,88,157).
            Case Is = 8
                CouleurLissage_R(8, 1) = 247
                CouleurLissage_G(8, 1) = 252
                CouleurLissage_B(8, 1) = 241
                CouleurLissage_R(8, 2) = 224
                CouleurLissage_G(8, 2) = 243
                CouleurLissage_B(8, 2) = 220
                CouleurLissage_R(8, 3) = 204
                CouleurLissage_G(8, 3) = 235
                CouleurLissage_B(8, 3) = 198
                CouleurLissage_R(8, 4) = 168
                CouleurLissage_G(8, 4) = 221
                CouleurLissage_B(8, 4) = 180
                CouleurLissage_R(8, 5) = 123
                CouleurLissage_G(8, 5) = 204
                CouleurLissage_B(8, 5) = 197
                CouleurLissage_R(8, 6) = 78
                CouleurLissage_G(8, 6) = 180
                CouleurLissage_B(8, 6) = 211
                CouleurLissage_R(8, 7) = 43
                CouleurLissage_G(8, 7) = 139
                CouleurLissage_B(8, 7) = 190
                CouleurLissage_R(8, 8) = 8
                CouleurLissage_G(8, 8) = 88
                CouleurLissage_B(8, 8) = 157
            Case Is = 7
                CouleurLissage_R(7, 1) = 240
                CouleurLissage_G(7, 1) = 249
                CouleurLissage_B(7, 1) = 231
                CouleurLissage_R(7, 2) = 204
                CouleurLissage_G(7, 2) = 235
                CouleurLissage_B(7, 2) = 197
                CouleurLissage_R(7, 3) = 168
                CouleurLissage_G(7, 3) = 220
                CouleurLissage_B(7, 3) = 181
                CouleurLissage_R(7, 4) = 123
                CouleurLissage_G(7, 4) = 203
                CouleurLissage_B(7, 4) = 196
                CouleurLissage_R(7, 5) = 78
                CouleurLissage_G(7, 5) = 180
                CouleurLissage_B(7, 5) = 211
                CouleurLissage_R(7, 6) = 43
                CouleurLissage_G(7, 6) = 140
                CouleurLissage_B(7, 6) = 190
                CouleurLissage_R(7, 7) = 8
                CouleurLissage_G(7, 7) = 89
                CouleurLissage_B(7, 7) = 158
            Case Is = 6
                CouleurLissage_R(6, 1) = 240
                CouleurLissage_G(6, 1) = 249
                CouleurLissage_B(6, 1) = 231
                CouleurLissage_R(6, 2) = 204
                CouleurLissage_G(6, 2) = 235
                CouleurLissage_B(6, 2) = 196
                CouleurLissage_R(6, 3) = 168
                CouleurLissage_G(6, 3) = 220
                CouleurLissage_B(6, 3) = 181
                CouleurLissage_R(6, 4) = 123
                CouleurLissage_G(6, 4) = 205
                CouleurLissage_B(6, 4) = 196
                CouleurLissage_R(6, 5) = 67
                CouleurLissage_G(6, 5) = 161
                CouleurLissage_B(6, 5) = 202
                CouleurLissage_R(6, 6) = 8
                CouleurLissage_G(6, 6) = 104
                CouleurLissage_B(6, 6) = 171
            ' Five classes jump from (240,249,231) straight to (186,228,189), which leaves wider
            ' gaps between neighbouring classes than in the longer lists.
            Case Is = 5
                CouleurLissage_R(5, 1) = 240
                CouleurLissage_G(5, 1) = 249
                CouleurLissage_B(5, 1) = 231
                CouleurLissage_R(5, 2) = 186
                CouleurLissage_G(5, 2) = 228
                CouleurLissage_B(5, 2) = 189
                CouleurLissage_R(5, 3) = 123
                CouleurLissage_G(5, 3) = 204
                CouleurLissage_B(5, 3) = 197
                CouleurLissage_R(5, 4) = 67
                CouleurLissage_G(5, 4) = 162
                CouleurLissage_B(5, 4) = 201
                CouleurLissage_R(5, 5) = 8
                CouleurLissage_G(5, 5) = 104
                CouleurLissage_B(5, 5) = 171
            Case Is = 4
                CouleurLissage_R(4, 1) = 240
                CouleurLissage_G(4, 1) = 249
                CouleurLissage_B(4, 1) = 231
                CouleurLissage_R(4, 2) = 186
                CouleurLissage_G(4, 2) = 227
                CouleurLissage_B(4, 2) = 188
                CouleurLissage_R(4, 3) = 123
                CouleurLissage_G(4, 3) = 204
                CouleurLissage_B(4, 3) = 196
                CouleurLissage_R(4, 4) = 43
                CouleurLissage_G(4, 4) = 141
                CouleurLissage_B(4, 4) = 190
            ' Three classes start at (224,243,220) instead of the near-white first slot used by
            ' the longer lists.
            Case Is = 3
                CouleurLissage_R(3, 1) = 224
                CouleurLissage_G(3, 1) = 243
                CouleurLissage_B(3, 1) = 220
                CouleurLissage_R(3, 2) = 168
                CouleurLissage_G(3, 2) = 221
                CouleurLissage_B(3, 2) = 180
                CouleurLissage_R(3, 3) = 67
                CouleurLissage_G(3, 3) = 162
                CouleurLissage_B(3, 3) = 201
            Case Is = 2
                CouleurLissage_R(2, 1) = 168
                CouleurLissage_G(2, 1) = 221
                CouleurLissage_B(2, 1) = 180
                CouleurLissage_R(2, 2) = 78
                CouleurLissage_G(2, 2) = 179
                CouleurLissage_B(2, 2) = 210
            ' A single class gets the mid blue (78,179,210), the same colour as the last slot for
            ' two classes, while slot 0 stays white.
            Case Is = 1
                CouleurLissage_R(1, 1) = 78
                CouleurLissage_G(1, 1) = 179
                CouleurLissage_B(1, 1) = 210
        End Select
    End Sub



    ''' <summary>
    ''' Builds the second ramp with the same count selection and row rules as CouleurBleu4. It runs
    ''' from a pale pink-white through blue to a dark green; for nc = 10 it goes from (255,246,251)
    ''' to (8,50,39). Both subs write the same three tables, so whichever runs last decides the
    ''' colours of row nc.
    ''' </summary>
    Public Sub CouleurBleu2()

        ' Chosen exactly as in CouleurBleu4, so a change to the selection rule must be made in
        ' both subs to keep them in step.
        Dim nc As Integer
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                nc = Fform1.NumericUpDown5.Value
            Case Else
                nc = Nclas
        End Select
        ' White slot 0 is written first here too, with the same out-of-range exception for counts
        ' that do not fit the tables.
        CouleurLissage_R(nc, 0) = 255
        CouleurLissage_G(nc, 0) = 255
        CouleurLissage_B(nc, 0) = 255
        ' As above, only row nc is touched, and counts of 0 or above 10 write nothing beyond slot
        ' 0.
        Select Case nc
            ' Slots 1 to 6 move from near white to blue. From slot 7 red drops to single digits,
            ' and from slot 8 blue falls below green, which gives the dark green end.
            Case Is = 10
                CouleurLissage_R(10, 1) = 255
                CouleurLissage_G(10, 1) = 246
                CouleurLissage_B(10, 1) = 251
                CouleurLissage_R(10, 2) = 236
                CouleurLissage_G(10, 2) = 226
                CouleurLissage_B(10, 2) = 241
                CouleurLissage_R(10, 3) = 207
                CouleurLissage_G(10, 3) = 209
                CouleurLissage_B(10, 3) = 230
                CouleurLissage_R(10, 4) = 165
                CouleurLissage_G(10, 4) = 189
                CouleurLissage_B(10, 4) = 219
                CouleurLissage_R(10, 5) = 103
                CouleurLissage_G(10, 5) = 170
                CouleurLissage_B(10, 5) = 207
                CouleurLissage_R(10, 6) = 54
                CouleurLissage_G(10, 6) = 144
                CouleurLissage_B(10, 6) = 191
                CouleurLissage_R(10, 7) = 2
                CouleurLissage_G(10, 7) = 129
                CouleurLissage_B(10, 7) = 137
                CouleurLissage_R(10, 8) = 1
                CouleurLissage_G(10, 8) = 100
                CouleurLissage_B(10, 8) = 88
                CouleurLissage_R(10, 9) = 1
                CouleurLissage_G(10, 9) = 70
                CouleurLissage_B(10, 9) = 54
                CouleurLissage_R(10, 10) = 8
                CouleurLissage_G(10, 10) = 50
                CouleurLissage_B(10, 10) = 39
            Case Is = 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 247
                CouleurLissage_B(9, 1) = 250
                CouleurLissage_R(9, 2) = 235
                CouleurLissage_G(9, 2) = 226
                CouleurLissage_B(9, 2) = 240
                CouleurLissage_R(9, 3) = 209
                CouleurLissage_G(9, 3) = 209
                CouleurLissage_B(9, 3) = 230
                CouleurLissage_R(9, 4) = 165
                CouleurLissage_G(9, 4) = 189
                CouleurLissage_B(9, 4) = 219
                CouleurLissage_R(9, 5) = 102
                CouleurLissage_G(9, 5) = 169
                CouleurLissage_B(9, 5) = 207
                CouleurLissage_R(9, 6) = 53
                CouleurLissage_G(9, 6) = 144
                CouleurLissage_B(9, 6) = 192
                CouleurLissage_R(9, 7) = 2
                CouleurLissage_G(9, 7) = 128
                CouleurLissage_B(9, 7) = 138
                CouleurLissage_R(9, 8) = 1
                CouleurLissage_G(9, 8) = 101
                CouleurLissage_B(9, 8) = 89
                CouleurLissage_R(9, 9) = 1
                CouleurLissage_G(9, 9) = 71
                CouleurLissage_B(9, 9) = 54
            Case Is = 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 247
                CouleurLissage_B(8, 1) = 250
                CouleurLissage_R(8, 2) = 236
                CouleurLissage_G(8, 2) = 226
                CouleurLissage_B(8, 2) = 239
                CouleurLissage_R(8, 3) = 208
                CouleurLissage_G(8, 3) = 209
                CouleurLissage_B(8, 3) = 231
                CouleurLissage_R(8, 4) = 166
                CouleurLissage_G(8, 4) = 189
                CouleurLissage_B(8, 4) = 218
                CouleurLissage_R(8, 5) = 103
                CouleurLissage_G(8, 5) = 169
                CouleurLissage_B(8, 5) = 206
                CouleurLissage_R(8, 6) = 54
                CouleurLissage_G(8, 6) = 145
                CouleurLissage_B(8, 6) = 192
                CouleurLissage_R(8, 7) = 2
                CouleurLissage_G(8, 7) = 128
                CouleurLissage_B(8, 7) = 138
                CouleurLissage_R(8, 8) = 1
                CouleurLissage_G(8, 8) = 99
                CouleurLissage_B(8, 8) = 80
            Case Is = 7
                CouleurLissage_R(7, 1) = 246
                CouleurLissage_G(7, 1) = 239
                CouleurLissage_B(7, 1) = 246
                CouleurLissage_R(7, 2) = 208
                CouleurLissage_G(7, 2) = 209
                CouleurLissage_B(7, 2) = 231
                CouleurLissage_R(7, 3) = 166
                CouleurLissage_G(7, 3) = 189
                CouleurLissage_B(7, 3) = 218
                CouleurLissage_R(7, 4) = 103
                CouleurLissage_G(7, 4) = 168
                CouleurLissage_B(7, 4) = 207
                CouleurLissage_R(7, 5) = 54
                CouleurLissage_G(7, 5) = 144
                CouleurLissage_B(7, 5) = 191
                CouleurLissage_R(7, 6) = 2
                CouleurLissage_G(7, 6) = 129
                CouleurLissage_B(7, 6) = 137
                CouleurLissage_R(7, 7) = 1
                CouleurLissage_G(7, 7) = 99
                CouleurLissage_B(7, 7) = 80
            ' Six classes reach the green end sooner, with slot 5 at (28,145,153) and slot 6 at
            ' (1,108,90).
            Case Is = 6
                CouleurLissage_R(6, 1) = 246
                CouleurLissage_G(6, 1) = 239
                CouleurLissage_B(6, 1) = 246
                CouleurLissage_R(6, 2) = 207
                CouleurLissage_G(6, 2) = 209
                CouleurLissage_B(6, 2) = 230
                CouleurLissage_R(6, 3) = 166
                CouleurLissage_G(6, 3) = 188
                CouleurLissage_B(6, 3) = 219
                CouleurLissage_R(6, 4) = 103
                CouleurLissage_G(6, 4) = 169
                CouleurLissage_B(6, 4) = 206
                CouleurLissage_R(6, 5) = 28
                CouleurLissage_G(6, 5) = 145
                CouleurLissage_B(6, 5) = 153
                CouleurLissage_R(6, 6) = 1
                CouleurLissage_G(6, 6) = 108
                CouleurLissage_B(6, 6) = 90
            Case Is = 5
                CouleurLissage_R(5, 1) = 246
                CouleurLissage_G(5, 1) = 239
                CouleurLissage_B(5, 1) = 246
                CouleurLissage_R(5, 2) = 189
                CouleurLissage_G(5, 2) = 202
                CouleurLissage_B(5, 2) = 225
                CouleurLissage_R(5, 3) = 103
                CouleurLissage_G(5, 3) = 169
                CouleurLissage_B(5, 3) = 206
                CouleurLissage_R(5, 4) = 28
                CouleurLissage_G(5, 4) = 144
                CouleurLissage_B(5, 4) = 154
                CouleurLissage_R(5, 5) = 1
                CouleurLissage_G(5, 5) = 108
                CouleurLissage_B(5, 5) = 90
            ' Four classes end on (2,128,138), which is lighter than the last slot of the five- to
            ' ten-class lists.
            Case Is = 4
                CouleurLissage_R(4, 1) = 246
                CouleurLissage_G(4, 1) = 239
                CouleurLissage_B(4, 1) = 246
                CouleurLissage_R(4, 2) = 189
                CouleurLissage_G(4, 2) = 200
                CouleurLissage_B(4, 2) = 225
                CouleurLissage_R(4, 3) = 103
                CouleurLissage_G(4, 3) = 168
                CouleurLissage_B(4, 3) = 207
                CouleurLissage_R(4, 4) = 2
                CouleurLissage_G(4, 4) = 128
                CouleurLissage_B(4, 4) = 138
            Case Is = 3
                CouleurLissage_R(3, 1) = 236
                CouleurLissage_G(3, 1) = 226
                CouleurLissage_B(3, 1) = 239
                CouleurLissage_R(3, 2) = 166
                CouleurLissage_G(3, 2) = 189
                CouleurLissage_B(3, 2) = 218
                CouleurLissage_R(3, 3) = 28
                CouleurLissage_G(3, 3) = 145
                CouleurLissage_B(3, 3) = 153
            Case Is = 2
                CouleurLissage_R(2, 1) = 167
                CouleurLissage_G(2, 1) = 189
                CouleurLissage_B(2, 1) = 219
                CouleurLissage_R(2, 2) = 28
                CouleurLissage_G(2, 2) = 144
                CouleurLissage_B(2, 2) = 152
            ' One class gets the blue (103,169,206), the same colour as slot 3 of the five-class
            ' list, while slot 0 stays white.
            Case Is = 1
                CouleurLissage_R(1, 1) = 103
                CouleurLissage_G(1, 1) = 169
                CouleurLissage_B(1, 1) = 206
        End Select
    End Sub
End Module
