' Fills the shared colour tables CouleurLissage_R, CouleurLissage_G and CouleurLissage_B with
' fixed colour ramps, where the first index is a class count and the second is a class position
' within that count. Each sub writes only the row for one count and leaves every other row as it
' was, so the chosen sub has to run after the count is settled and before that row is read.
' CouleurRose2 and CouleurRouge2 take the count from a form control when the current map type is
' "Lissages" or "Huff" and from Nclas otherwise, set position 0 to white, then write positions 1
' up to the count. GammeHuffMarron instead always writes the twenty positions of row 20 and never
' touches position 0.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Module GAMMES_COULEURS
 
    ''' <summary>
    ''' Writes a twenty-step ramp into row 20 only, from a pale cream at position 1 (255, 255, 210)
    ''' down to a dark brown at position 20 (50, 40, 35). It reads neither TypeCarteEnCours nor the
    ''' form, so it fills row 20 whatever the current count is, and rows for every other count keep
    ''' their earlier values.
    ''' </summary>
    Public Sub GammeHuffMarron()
        ' Each position takes three consecutive assignments, red then green then blue; all three
        ' are needed, since a channel left out would keep whatever value the table already held.
        CouleurLissage_R(20, 1) = 255
        CouleurLissage_G(20, 1) = 255
        CouleurLissage_B(20, 1) = 210
        CouleurLissage_R(20, 2) = 255
        CouleurLissage_G(20, 2) = 255
        CouleurLissage_B(20, 2) = 180
        CouleurLissage_R(20, 3) = 255
        CouleurLissage_G(20, 3) = 240
        CouleurLissage_B(20, 3) = 150
        CouleurLissage_R(20, 4) = 255
        CouleurLissage_G(20, 4) = 230
        CouleurLissage_B(20, 4) = 130
        CouleurLissage_R(20, 5) = 255
        CouleurLissage_G(20, 5) = 220
        CouleurLissage_B(20, 5) = 120
        CouleurLissage_R(20, 6) = 250
        CouleurLissage_G(20, 6) = 200
        CouleurLissage_B(20, 6) = 110
        CouleurLissage_R(20, 7) = 240
        CouleurLissage_G(20, 7) = 190
        CouleurLissage_B(20, 7) = 90
        CouleurLissage_R(20, 8) = 240
        CouleurLissage_G(20, 8) = 170
        CouleurLissage_B(20, 8) = 75
        CouleurLissage_R(20, 9) = 230
        CouleurLissage_G(20, 9) = 160
        CouleurLissage_B(20, 9) = 65
        ' Green falls much faster than red along the first half: from position 1 to 10 red drops
        ' 35 (255 to 220) while green drops 115 (255 to 140), which moves the colour from cream
        ' toward brown.
        CouleurLissage_R(20, 10) = 220
        CouleurLissage_G(20, 10) = 140
        CouleurLissage_B(20, 10) = 60
        CouleurLissage_R(20, 11) = 220
        CouleurLissage_G(20, 11) = 130
        CouleurLissage_B(20, 11) = 60
        CouleurLissage_R(20, 12) = 200
        CouleurLissage_G(20, 12) = 110
        CouleurLissage_B(20, 12) = 60
        CouleurLissage_R(20, 13) = 190
        CouleurLissage_G(20, 13) = 100
        CouleurLissage_B(20, 13) = 60
        CouleurLissage_R(20, 14) = 170
        CouleurLissage_G(20, 14) = 85
        CouleurLissage_B(20, 14) = 50
        CouleurLissage_R(20, 15) = 150
        CouleurLissage_G(20, 15) = 75
        CouleurLissage_B(20, 15) = 40
        CouleurLissage_R(20, 16) = 120
        CouleurLissage_G(20, 16) = 55
        CouleurLissage_B(20, 16) = 40
        CouleurLissage_R(20, 17) = 100
        CouleurLissage_G(20, 17) = 45
        CouleurLissage_B(20, 17) = 35
        CouleurLissage_R(20, 18) = 90
        CouleurLissage_G(20, 18) = 45
        CouleurLissage_B(20, 18) = 35
        CouleurLissage_R(20, 19) = 65
        CouleurLissage_G(20, 19) = 45
        CouleurLissage_B(20, 19) = 35
        ' Over the last steps mostly red keeps falling: green and blue stay at 45 and 35 from
        ' position 17 to 19, then the final position lowers red and green to give (50, 40, 35),
        ' the darkest entry.
        CouleurLissage_R(20, 20) = 50
        CouleurLissage_G(20, 20) = 40
        CouleurLissage_B(20, 20) = 35
    End Sub
  
    ''' <summary>
    ''' Builds a pale-to-dark pink and purple ramp for the current class count, with a separate
    ''' hand-set list for each count from 1 to 10, so the same position can get different colours
    ''' under different counts, e.g. position 5 is (250, 158, 181) with ten classes but (247, 104,
    ''' 160) with nine.
    ''' </summary>
    Public Sub CouleurRose2()
        Dim nc As Integer
        ' The count comes from the NumericUpDown5 control for the "Lissages" and "Huff" map types
        ' and from Nclas for any other value of TypeCarteEnCours.
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                ' The control's Decimal Value is converted to Integer on assignment; a fractional
                ' value would be rounded, with halves going to the even integer.
                nc = Fform1.NumericUpDown5.Value
            Case Else
                nc = Nclas
        End Select

        ' Position 0 of the chosen row is set to white before the switch, for every count,
        ' including counts the switch does not handle.
        CouleurLissage_R(nc, 0) = 255
        CouleurLissage_G(nc, 0) = 255
        CouleurLissage_B(nc, 0) = 255

        ' Counts of 0, negative counts and counts above 10 match no case, so for them the white
        ' entry at position 0 is the only value this sub writes.
        Select Case nc
            Case 10
                ' Ten steps: position 1 is the lightest (245, 244, 225) and position 10 the
                ' darkest (73, 0, 105); green reaches 1 by position 8, so the last steps darken
                ' only through red and blue.
                CouleurLissage_R(10, 1) = 245
                CouleurLissage_G(10, 1) = 244
                CouleurLissage_B(10, 1) = 225
                CouleurLissage_R(10, 2) = 245
                CouleurLissage_G(10, 2) = 229
                CouleurLissage_B(10, 2) = 225
                CouleurLissage_R(10, 3) = 253
                CouleurLissage_G(10, 3) = 225
                CouleurLissage_B(10, 3) = 221
                CouleurLissage_R(10, 4) = 252
                CouleurLissage_G(10, 4) = 198
                CouleurLissage_B(10, 4) = 192
                CouleurLissage_R(10, 5) = 250
                CouleurLissage_G(10, 5) = 158
                CouleurLissage_B(10, 5) = 181
                CouleurLissage_R(10, 6) = 247
                CouleurLissage_G(10, 6) = 104
                CouleurLissage_B(10, 6) = 160
                CouleurLissage_R(10, 7) = 220
                CouleurLissage_G(10, 7) = 52
                CouleurLissage_B(10, 7) = 151
                CouleurLissage_R(10, 8) = 173
                CouleurLissage_G(10, 8) = 1
                CouleurLissage_B(10, 8) = 126
                CouleurLissage_R(10, 9) = 120
                CouleurLissage_G(10, 9) = 1
                CouleurLissage_B(10, 9) = 119
                CouleurLissage_R(10, 10) = 73
                CouleurLissage_G(10, 10) = 0
                CouleurLissage_B(10, 10) = 105
            ' Nine steps end at (73, 0, 106), within one unit of the ten-step end, so the darkest
            ' class looks alike whether the count is 9 or 10.
            Case 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 246
                CouleurLissage_B(9, 1) = 243
                CouleurLissage_R(9, 2) = 252
                CouleurLissage_G(9, 2) = 224
                CouleurLissage_B(9, 2) = 221
                CouleurLissage_R(9, 3) = 251
                CouleurLissage_G(9, 3) = 197
                CouleurLissage_B(9, 3) = 192
                CouleurLissage_R(9, 4) = 250
                CouleurLissage_G(9, 4) = 159
                CouleurLissage_B(9, 4) = 180
                CouleurLissage_R(9, 5) = 247
                CouleurLissage_G(9, 5) = 104
                CouleurLissage_B(9, 5) = 160
                CouleurLissage_R(9, 6) = 220
                CouleurLissage_G(9, 6) = 51
                CouleurLissage_B(9, 6) = 151
                CouleurLissage_R(9, 7) = 175
                CouleurLissage_G(9, 7) = 1
                CouleurLissage_B(9, 7) = 126
                CouleurLissage_R(9, 8) = 123
                CouleurLissage_G(9, 8) = 1
                CouleurLissage_B(9, 8) = 119
                CouleurLissage_R(9, 9) = 73
                CouleurLissage_G(9, 9) = 0
                CouleurLissage_B(9, 9) = 106

            ' Eight steps; positions 1 to 4 are within one unit of the nine-step ramp, e.g.
            ' position 4 is (251, 159, 181) here against (250, 159, 180) for nine, and the ramp
            ' ends at (122, 1, 120).
            Case 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 246
                CouleurLissage_B(8, 1) = 243
                CouleurLissage_R(8, 2) = 253
                CouleurLissage_G(8, 2) = 224
                CouleurLissage_B(8, 2) = 221
                CouleurLissage_R(8, 3) = 252
                CouleurLissage_G(8, 3) = 197
                CouleurLissage_B(8, 3) = 192
                CouleurLissage_R(8, 4) = 251
                CouleurLissage_G(8, 4) = 159
                CouleurLissage_B(8, 4) = 181
                CouleurLissage_R(8, 5) = 247
                CouleurLissage_G(8, 5) = 104
                CouleurLissage_B(8, 5) = 160
                CouleurLissage_R(8, 6) = 222
                CouleurLissage_G(8, 6) = 52
                CouleurLissage_B(8, 6) = 151
                CouleurLissage_R(8, 7) = 175
                CouleurLissage_G(8, 7) = 1
                CouleurLissage_B(8, 7) = 126
                CouleurLissage_R(8, 8) = 122
                CouleurLissage_G(8, 8) = 1
                CouleurLissage_B(8, 8) = 120
            ' From seven steps down the ramp opens at (255, 235, 226), skipping the near-white
            ' (255, 246, 243) that starts the eight- and nine-step ramps, and it ends at (123, 1,
            ' 119).
            Case 7
                CouleurLissage_R(7, 1) = 255
                CouleurLissage_G(7, 1) = 235
                CouleurLissage_B(7, 1) = 226
                CouleurLissage_R(7, 2) = 252
                CouleurLissage_G(7, 2) = 198
                CouleurLissage_B(7, 2) = 192
                CouleurLissage_R(7, 3) = 250
                CouleurLissage_G(7, 3) = 159
                CouleurLissage_B(7, 3) = 180
                CouleurLissage_R(7, 4) = 247
                CouleurLissage_G(7, 4) = 104
                CouleurLissage_B(7, 4) = 160
                CouleurLissage_R(7, 5) = 222
                CouleurLissage_G(7, 5) = 52
                CouleurLissage_B(7, 5) = 151
                CouleurLissage_R(7, 6) = 175
                CouleurLissage_G(7, 6) = 1
                CouleurLissage_B(7, 6) = 126
                CouleurLissage_R(7, 7) = 123
                CouleurLissage_G(7, 7) = 1
                CouleurLissage_B(7, 7) = 119
            Case 6
                CouleurLissage_R(6, 1) = 255
                CouleurLissage_G(6, 1) = 235
                CouleurLissage_B(6, 1) = 226
                CouleurLissage_R(6, 2) = 253
                CouleurLissage_G(6, 2) = 197
                CouleurLissage_B(6, 2) = 192
                CouleurLissage_R(6, 3) = 251
                CouleurLissage_G(6, 3) = 159
                CouleurLissage_B(6, 3) = 181
                CouleurLissage_R(6, 4) = 248
                CouleurLissage_G(6, 4) = 104
                CouleurLissage_B(6, 4) = 161
                CouleurLissage_R(6, 5) = 198
                CouleurLissage_G(6, 5) = 27
                CouleurLissage_B(6, 5) = 138
                CouleurLissage_R(6, 6) = 123
                CouleurLissage_G(6, 6) = 1
                CouleurLissage_B(6, 6) = 119
            ' Five steps run from (255, 235, 226) to (123, 1, 119); positions 3 and 4 reuse
            ' exactly the colours at positions 4 and 5 of the six-step ramp.
            Case 5
                CouleurLissage_R(5, 1) = 255
                CouleurLissage_G(5, 1) = 235
                CouleurLissage_B(5, 1) = 226
                CouleurLissage_R(5, 2) = 252
                CouleurLissage_G(5, 2) = 180
                CouleurLissage_B(5, 2) = 185
                CouleurLissage_R(5, 3) = 248
                CouleurLissage_G(5, 3) = 104
                CouleurLissage_B(5, 3) = 161
                CouleurLissage_R(5, 4) = 198
                CouleurLissage_G(5, 4) = 27
                CouleurLissage_B(5, 4) = 138
                CouleurLissage_R(5, 5) = 123
                CouleurLissage_G(5, 5) = 1
                CouleurLissage_B(5, 5) = 119
            
            ' Four steps end at (175, 1, 126) rather than the darker (123, 1, 119) that closes
            ' counts 5 to 7, so each count's darkest colour is set on its own.
            Case 4
                CouleurLissage_R(4, 1) = 254
                CouleurLissage_G(4, 1) = 236
                CouleurLissage_B(4, 1) = 226
                CouleurLissage_R(4, 2) = 251
                CouleurLissage_G(4, 2) = 180
                CouleurLissage_B(4, 2) = 184
                CouleurLissage_R(4, 3) = 248
                CouleurLissage_G(4, 3) = 104
                CouleurLissage_B(4, 3) = 161
                CouleurLissage_R(4, 4) = 175
                CouleurLissage_G(4, 4) = 1
                CouleurLissage_B(4, 4) = 126
            Case 3
                CouleurLissage_R(3, 1) = 253
                CouleurLissage_G(3, 1) = 224
                CouleurLissage_B(3, 1) = 221
                CouleurLissage_R(3, 2) = 251
                CouleurLissage_G(3, 2) = 159
                CouleurLissage_B(3, 2) = 181
                CouleurLissage_R(3, 3) = 196
                CouleurLissage_G(3, 3) = 27
                CouleurLissage_B(3, 3) = 138
            Case 2
                ' Two steps: a pale pink (253, 225, 221) and a mid pink (247, 105, 161), with
                ' white at position 0 from the earlier assignment.
                CouleurLissage_R(2, 1) = 253
                CouleurLissage_G(2, 1) = 225
                CouleurLissage_B(2, 1) = 221
                CouleurLissage_R(2, 2) = 247
                CouleurLissage_G(2, 2) = 105
                CouleurLissage_B(2, 2) = 161
            ' A single class gets the mid pink (251, 159, 181), which is also position 3 of the
            ' six-step ramp; together with position 0 the row then holds just two colours.
            Case 1
                CouleurLissage_R(1, 1) = 251
                CouleurLissage_G(1, 1) = 159
                CouleurLissage_B(1, 1) = 181
        End Select
    End Sub

    ''' <summary>
    ''' Same structure as CouleurRose2, with the same choice of count and the same white at position
    ''' 0, but its ramps run from pale yellow through orange to dark red.
    ''' </summary>
    Public Sub CouleurRouge2()
        Dim nc As Integer
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                nc = Fform1.NumericUpDown5.Value
            Case Else
                nc = Nclas
        End Select

        ' As in CouleurRose2, the white entry is written for any count, before the switch decides
        ' whether positions 1 onward are filled at all.
        CouleurLissage_R(nc, 0) = 255
        CouleurLissage_G(nc, 0) = 255
        CouleurLissage_B(nc, 0) = 255

        Select Case nc

            Case 10
                ' Ten steps from (255, 254, 204) to (89, 0, 38): red stays between 253 and 255
                ' through position 6 while green and blue fall, then red drops over the last four
                ' steps, turning the ramp from yellow through orange to deep red.
                CouleurLissage_R(10, 1) = 255
                CouleurLissage_G(10, 1) = 254
                CouleurLissage_B(10, 1) = 204
                CouleurLissage_R(10, 2) = 255
                CouleurLissage_G(10, 2) = 236
                CouleurLissage_B(10, 2) = 160
                CouleurLissage_R(10, 3) = 254
                CouleurLissage_G(10, 3) = 216
                CouleurLissage_B(10, 3) = 118
                CouleurLissage_R(10, 4) = 255
                CouleurLissage_G(10, 4) = 178
                CouleurLissage_B(10, 4) = 76
                CouleurLissage_R(10, 5) = 254
                CouleurLissage_G(10, 5) = 141
                CouleurLissage_B(10, 5) = 60
                CouleurLissage_R(10, 6) = 253
                CouleurLissage_G(10, 6) = 78
                CouleurLissage_B(10, 6) = 42
                CouleurLissage_R(10, 7) = 228
                CouleurLissage_G(10, 7) = 26
                CouleurLissage_B(10, 7) = 28
                CouleurLissage_R(10, 8) = 190
                CouleurLissage_G(10, 8) = 0
                CouleurLissage_B(10, 8) = 38
                CouleurLissage_R(10, 9) = 127
                CouleurLissage_G(10, 9) = 0
                CouleurLissage_B(10, 9) = 38
                CouleurLissage_R(10, 10) = 89
                CouleurLissage_G(10, 10) = 0
                CouleurLissage_B(10, 10) = 38
            ' Nine steps keep the first eight colours of the ten-step ramp to within two units,
            ' e.g. position 3 is (254, 218, 118) here against (254, 216, 118), and end at (129, 0,
            ' 38).
            Case 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 254
                CouleurLissage_B(9, 1) = 204
                CouleurLissage_R(9, 2) = 254
                CouleurLissage_G(9, 2) = 237
                CouleurLissage_B(9, 2) = 160
                CouleurLissage_R(9, 3) = 254
                CouleurLissage_G(9, 3) = 218
                CouleurLissage_B(9, 3) = 118
                CouleurLissage_R(9, 4) = 255
                CouleurLissage_G(9, 4) = 178
                CouleurLissage_B(9, 4) = 76
                CouleurLissage_R(9, 5) = 253
                CouleurLissage_G(9, 5) = 140
                CouleurLissage_B(9, 5) = 60
                CouleurLissage_R(9, 6) = 251
                CouleurLissage_G(9, 6) = 78
                CouleurLissage_B(9, 6) = 42
                CouleurLissage_R(9, 7) = 228
                CouleurLissage_G(9, 7) = 26
                CouleurLissage_B(9, 7) = 28
                CouleurLissage_R(9, 8) = 190
                CouleurLissage_G(9, 8) = 0
                CouleurLissage_B(9, 8) = 38
                CouleurLissage_R(9, 9) = 129
                CouleurLissage_G(9, 9) = 0
                CouleurLissage_B(9, 9) = 38
            ' Eight steps end at (178, 0, 38), the same final colour that closes the seven-step
            ' ramp, while six and five end at (160, 0, 38) and (188, 0, 38).
            Case 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 254
                CouleurLissage_B(8, 1) = 204
                CouleurLissage_R(8, 2) = 255
                CouleurLissage_G(8, 2) = 238
                CouleurLissage_B(8, 2) = 160
                CouleurLissage_R(8, 3) = 254
                CouleurLissage_G(8, 3) = 218
                CouleurLissage_B(8, 3) = 118
                CouleurLissage_R(8, 4) = 255
                CouleurLissage_G(8, 4) = 178
                CouleurLissage_B(8, 4) = 76
                CouleurLissage_R(8, 5) = 254
                CouleurLissage_G(8, 5) = 141
                CouleurLissage_B(8, 5) = 60
                CouleurLissage_R(8, 6) = 253
                CouleurLissage_G(8, 6) = 78
                CouleurLissage_B(8, 6) = 42
                CouleurLissage_R(8, 7) = 228
                CouleurLissage_G(8, 7) = 26
                CouleurLissage_B(8, 7) = 28
                CouleurLissage_R(8, 8) = 178
                CouleurLissage_G(8, 8) = 0
                CouleurLissage_B(8, 8) = 38
            ' Seven steps begin at (255, 254, 178), a deeper yellow than the (255, 254, 204) that
            ' opens counts 8 to 10; that same start is kept for counts 6, 5 and 4.
            Case 7
                CouleurLissage_R(7, 1) = 255
                CouleurLissage_G(7, 1) = 254
                CouleurLissage_B(7, 1) = 178
                CouleurLissage_R(7, 2) = 255
                CouleurLissage_G(7, 2) = 217
                CouleurLissage_B(7, 2) = 118
                CouleurLissage_R(7, 3) = 255
                CouleurLissage_G(7, 3) = 178
                CouleurLissage_B(7, 3) = 76
                CouleurLissage_R(7, 4) = 252
                CouleurLissage_G(7, 4) = 141
                CouleurLissage_B(7, 4) = 60
                CouleurLissage_R(7, 5) = 251
                CouleurLissage_G(7, 5) = 78
                CouleurLissage_B(7, 5) = 42
                CouleurLissage_R(7, 6) = 228
                CouleurLissage_G(7, 6) = 26
                CouleurLissage_B(7, 6) = 28
                CouleurLissage_R(7, 7) = 178
                CouleurLissage_G(7, 7) = 0
                CouleurLissage_B(7, 7) = 38
            Case 6
                CouleurLissage_R(6, 1) = 255
                CouleurLissage_G(6, 1) = 254
                CouleurLissage_B(6, 1) = 178
                CouleurLissage_R(6, 2) = 253
                CouleurLissage_G(6, 2) = 217
                CouleurLissage_B(6, 2) = 118
                CouleurLissage_R(6, 3) = 255
                CouleurLissage_G(6, 3) = 178
                CouleurLissage_B(6, 3) = 76
                CouleurLissage_R(6, 4) = 254
                CouleurLissage_G(6, 4) = 141
                CouleurLissage_B(6, 4) = 60
                CouleurLissage_R(6, 5) = 241
                CouleurLissage_G(6, 5) = 59
                CouleurLissage_B(6, 5) = 32
                CouleurLissage_R(6, 6) = 160
                CouleurLissage_G(6, 6) = 0
                CouleurLissage_B(6, 6) = 38
            ' Five steps; position 4 here is (241, 59, 32), the colour also used at position 5 of
            ' the six-step ramp and as the last of the three-step ramp.
            Case 5
                CouleurLissage_R(5, 1) = 255
                CouleurLissage_G(5, 1) = 254
                CouleurLissage_B(5, 1) = 178
                CouleurLissage_R(5, 2) = 253
                CouleurLissage_G(5, 2) = 204
                CouleurLissage_B(5, 2) = 92
                CouleurLissage_R(5, 3) = 254
                CouleurLissage_G(5, 3) = 141
                CouleurLissage_B(5, 3) = 60
                CouleurLissage_R(5, 4) = 241
                CouleurLissage_G(5, 4) = 59
                CouleurLissage_B(5, 4) = 32
                CouleurLissage_R(5, 5) = 188
                CouleurLissage_G(5, 5) = 0
                CouleurLissage_B(5, 5) = 38
            
            ' Four steps end at (226, 26, 28), within two units of the (228, 26, 28) used mid-ramp
            ' by counts 6 to 10, so this row stops at a bright red rather than a dark one.
            Case 4
                CouleurLissage_R(4, 1) = 255
                CouleurLissage_G(4, 1) = 254
                CouleurLissage_B(4, 1) = 178
                CouleurLissage_R(4, 2) = 255
                CouleurLissage_G(4, 2) = 204
                CouleurLissage_B(4, 2) = 92
                CouleurLissage_R(4, 3) = 254
                CouleurLissage_G(4, 3) = 141
                CouleurLissage_B(4, 3) = 60
                CouleurLissage_R(4, 4) = 226
                CouleurLissage_G(4, 4) = 26
                CouleurLissage_B(4, 4) = 28
            Case 3
                CouleurLissage_R(3, 1) = 254
                CouleurLissage_G(3, 1) = 237
                CouleurLissage_B(3, 1) = 160
                CouleurLissage_R(3, 2) = 255
                CouleurLissage_G(3, 2) = 178
                CouleurLissage_B(3, 2) = 76
                CouleurLissage_R(3, 3) = 241
                CouleurLissage_G(3, 3) = 59
                CouleurLissage_B(3, 3) = 32
            ' Two steps: a yellow-orange (255, 217, 118) and an orange-red (251, 78, 42), the
            ' latter matching position 5 of the seven-step ramp and position 6 of the nine-step
            ' ramp.
            Case 2
                CouleurLissage_R(2, 1) = 255
                CouleurLissage_G(2, 1) = 217
                CouleurLissage_B(2, 1) = 118
                CouleurLissage_R(2, 2) = 251
                CouleurLissage_G(2, 2) = 78
                CouleurLissage_B(2, 2) = 42
            ' With one class the row holds white at 0 and the orange (254, 141, 60) at 1, the same
            ' orange that sits mid-ramp in the four-, five-, six-, eight- and ten-step rows.
            Case 1
                CouleurLissage_R(1, 1) = 254
                CouleurLissage_G(1, 1) = 141
                CouleurLissage_B(1, 1) = 60
        End Select
    End Sub
 
End Module
