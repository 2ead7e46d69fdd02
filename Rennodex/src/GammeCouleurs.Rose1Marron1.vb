' Two procedures build sequential colour ramps in the shared CouleurLissage_R, _G and _B tables.
' In these tables the first index is a class count n, and the second is a class position, with 0
' for the empty class. Each procedure uses TypeCarteEnCours to take n either from
' Fform1.NumericUpDown5 or from Nclas, sets column 0 of row n to white, and then writes hard-coded
' colours into columns 1 to n of that row. CouleurRose1 writes a pink-to-red ramp and
' CouleurMarron1 a pale-yellow-to-brown one; both write the same row for the same n, so whichever
' runs last decides the colours. The map type and the class count have to be set before either
' call, because n is read once, at the start.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module GAMMES_COULEURS
	
    ''' <summary>
    ''' Fills row n of the CouleurLissage_R/G/B tables with a pink-to-red ramp for n classes. Only
    ''' row n is written, so rows for other class counts keep their earlier values and a change of
    ''' class count needs another call before the new row is read.
    ''' </summary>
    Public Sub CouleurRose1()
		
		' n serves as both the row index and the number of colours written, so one value selects
		' the row and decides how many columns in it are filled.
		Dim n As Integer
        ' The class count comes from NumericUpDown5 for the "Lissages" and "Huff" map types and
        ' from Nclas for every other type. CouleurMarron1 repeats this choice, so both must change
        ' together.
        Select Case TypeCarteEnCours
            ' The two strings are compared with Select Case, so only an exact match of
            ' TypeCarteEnCours sends the class count to the NumericUpDown; every other map type
            ' falls through to Nclas.
            Case "Lissages", "Huff"
                ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds it to the nearest
                ' integer with ties to even, so 2.5 would give 2 and 3.5 would give 4.
                n = Convert.ToInt32(Fform1.NumericUpDown5.Value)
            ' A TypeCarteEnCours of Nothing compares equal to an empty string in Visual Basic, so
            ' it lands here and does not raise an error.
            Case Else
                ' Nclas is read at the moment of the call, so the row written reflects whatever
                ' class count an earlier step stored there.
                n = Nclas
        End Select

        ' Column 0 is the empty class. It is set to white before the Select, so it is written even
        ' when n matches no case below; for n outside 1 to 10 it is the only entry written and no
        ' class gets a colour.
        CouleurLissage_R(n, 0) = 255
        CouleurLissage_G(n, 0) = 255
        CouleurLissage_B(n, 0) = 255

        ' Each case holds its own palette rather than a slice of the ten-colour one, so colour k
        ' depends on n: class 1 is 247,244,248 with ten classes but 211,185,218 with two. In every
        ' case column 1 is the lightest and column n the darkest.
        Select Case n
            ' Green falls steadily across this row, from 244 down to 0 by column 8, while red dips
            ' to 201 at column 4, climbs back to 230 at column 6 and then drops to 70. The ramp
            ' goes dark through green and blue, not through red.
            Case 10
                ' rose-> rouge
                CouleurLissage_R(10, 1) = 247
                CouleurLissage_G(10, 1) = 244
                CouleurLissage_B(10, 1) = 248

                CouleurLissage_R(10, 2) = 230
                CouleurLissage_G(10, 2) = 225
                CouleurLissage_B(10, 2) = 239

                CouleurLissage_R(10, 3) = 211
                CouleurLissage_G(10, 3) = 185
                CouleurLissage_B(10, 3) = 218

                CouleurLissage_R(10, 4) = 201
                CouleurLissage_G(10, 4) = 149
                CouleurLissage_B(10, 4) = 199

                CouleurLissage_R(10, 5) = 223
                CouleurLissage_G(10, 5) = 100
                CouleurLissage_B(10, 5) = 176

                CouleurLissage_R(10, 6) = 230
                CouleurLissage_G(10, 6) = 41
                CouleurLissage_B(10, 6) = 138

                CouleurLissage_R(10, 7) = 205
                CouleurLissage_G(10, 7) = 18
                CouleurLissage_B(10, 7) = 86

                CouleurLissage_R(10, 8) = 153
                CouleurLissage_G(10, 8) = 0
                CouleurLissage_B(10, 8) = 67

                CouleurLissage_R(10, 9) = 102
                CouleurLissage_G(10, 9) = 0
                CouleurLissage_B(10, 9) = 31

                CouleurLissage_R(10, 10) = 70
                CouleurLissage_G(10, 10) = 0
                CouleurLissage_B(10, 10) = 10

            ' These values are within a few units of the ten-class row but not identical; for
            ' example column 2 red is 231 here and 230 there. Each row is therefore its own table,
            ' and editing one count does not update the others.
            Case 9
                ' rose-> rouge
                CouleurLissage_R(9, 1) = 247
                CouleurLissage_G(9, 1) = 244
                CouleurLissage_B(9, 1) = 248

                CouleurLissage_R(9, 2) = 231
                CouleurLissage_G(9, 2) = 225
                CouleurLissage_B(9, 2) = 238

                CouleurLissage_R(9, 3) = 212
                CouleurLissage_G(9, 3) = 185
                CouleurLissage_B(9, 3) = 217

                CouleurLissage_R(9, 4) = 201
                CouleurLissage_G(9, 4) = 148
                CouleurLissage_B(9, 4) = 200

                CouleurLissage_R(9, 5) = 223
                CouleurLissage_G(9, 5) = 100
                CouleurLissage_B(9, 5) = 176

                CouleurLissage_R(9, 6) = 231
                CouleurLissage_G(9, 6) = 41
                CouleurLissage_B(9, 6) = 139

                CouleurLissage_R(9, 7) = 205
                CouleurLissage_G(9, 7) = 18
                CouleurLissage_B(9, 7) = 86

                CouleurLissage_R(9, 8) = 153
                CouleurLissage_G(9, 8) = 0
                CouleurLissage_B(9, 8) = 67

                CouleurLissage_R(9, 9) = 104
                CouleurLissage_G(9, 9) = 0
                CouleurLissage_B(9, 9) = 31

            ' The first entry, 246,244,249, is within one unit of the 247,244,248 that starts the
            ' nine- and ten-class rows, so the colours follow the same pink-to-red ramp as the
            ' neighbouring cases.
            Case 8
                ' violet-> rouge
                CouleurLissage_R(8, 1) = 246
                CouleurLissage_G(8, 1) = 244
                CouleurLissage_B(8, 1) = 249

                CouleurLissage_R(8, 2) = 231
                CouleurLissage_G(8, 2) = 225
                CouleurLissage_B(8, 2) = 238

                CouleurLissage_R(8, 3) = 212
                CouleurLissage_G(8, 3) = 185
                CouleurLissage_B(8, 3) = 217

                CouleurLissage_R(8, 4) = 202
                CouleurLissage_G(8, 4) = 148
                CouleurLissage_B(8, 4) = 199

                CouleurLissage_R(8, 5) = 222
                CouleurLissage_G(8, 5) = 101
                CouleurLissage_B(8, 5) = 176

                CouleurLissage_R(8, 6) = 230
                CouleurLissage_G(8, 6) = 41
                CouleurLissage_B(8, 6) = 138

                CouleurLissage_R(8, 7) = 207
                CouleurLissage_G(8, 7) = 18
                CouleurLissage_B(8, 7) = 86

                CouleurLissage_R(8, 8) = 144
                CouleurLissage_G(8, 8) = 0
                CouleurLissage_B(8, 8) = 63

            ' From seven classes down, the ramp starts at 240,238,246 and drops the 230,225,239
            ' step, so column 2 here is close to column 3 of the larger rows.
            Case 7
                ' rose-> rouge
                CouleurLissage_R(7, 1) = 240
                CouleurLissage_G(7, 1) = 238
                CouleurLissage_B(7, 1) = 246

                CouleurLissage_R(7, 2) = 212
                CouleurLissage_G(7, 2) = 185
                CouleurLissage_B(7, 2) = 219

                CouleurLissage_R(7, 3) = 201
                CouleurLissage_G(7, 3) = 148
                CouleurLissage_B(7, 3) = 200

                CouleurLissage_R(7, 4) = 223
                CouleurLissage_G(7, 4) = 100
                CouleurLissage_B(7, 4) = 176

                CouleurLissage_R(7, 5) = 230
                CouleurLissage_G(7, 5) = 41
                CouleurLissage_B(7, 5) = 138

                CouleurLissage_R(7, 6) = 207
                CouleurLissage_G(7, 6) = 18
                CouleurLissage_B(7, 6) = 86

                CouleurLissage_R(7, 7) = 146
                CouleurLissage_G(7, 7) = 0
                CouleurLissage_B(7, 7) = 63

            ' The 220,28,119 tone in column 5 appears only in the five- and six-class rows and, as
            ' 222,28,119, in the three-class row.
            Case 6
                ' rose-> rouge
                CouleurLissage_R(6, 1) = 241
                CouleurLissage_G(6, 1) = 237
                CouleurLissage_B(6, 1) = 246

                CouleurLissage_R(6, 2) = 211
                CouleurLissage_G(6, 2) = 185
                CouleurLissage_B(6, 2) = 218

                CouleurLissage_R(6, 3) = 201
                CouleurLissage_G(6, 3) = 148
                CouleurLissage_B(6, 3) = 200

                CouleurLissage_R(6, 4) = 222
                CouleurLissage_G(6, 4) = 101
                CouleurLissage_B(6, 4) = 176

                CouleurLissage_R(6, 5) = 220
                CouleurLissage_G(6, 5) = 28
                CouleurLissage_B(6, 5) = 119

                CouleurLissage_R(6, 6) = 153
                CouleurLissage_G(6, 6) = 0
                CouleurLissage_B(6, 6) = 67

            ' Five classes keep both ends of the six-class ramp, 240,238,246 and 153,0,67, and fit
            ' three middle tones between them.
            Case 5
                ' rose / rouge
                CouleurLissage_R(5, 1) = 240
                CouleurLissage_G(5, 1) = 238
                CouleurLissage_B(5, 1) = 246

                CouleurLissage_R(5, 2) = 216
                CouleurLissage_G(5, 2) = 181
                CouleurLissage_B(5, 2) = 216

                CouleurLissage_R(5, 3) = 222
                CouleurLissage_G(5, 3) = 100
                CouleurLissage_B(5, 3) = 176

                CouleurLissage_R(5, 4) = 220
                CouleurLissage_G(5, 4) = 28
                CouleurLissage_B(5, 4) = 119

                CouleurLissage_R(5, 5) = 153
                CouleurLissage_G(5, 5) = 0
                CouleurLissage_B(5, 5) = 67

            ' The darkest class here is 205,18,86, the colour of column 7 in the ten-class row. A
            ' four-class map therefore stops short of the deep 153,0,67 reached with five, six,
            ' nine or ten classes.
            Case 4
                ' rose / rouge
                CouleurLissage_R(4, 1) = 240
                CouleurLissage_G(4, 1) = 238
                CouleurLissage_B(4, 1) = 246

                CouleurLissage_R(4, 2) = 215
                CouleurLissage_G(4, 2) = 181
                CouleurLissage_B(4, 2) = 215

                CouleurLissage_R(4, 3) = 222
                CouleurLissage_G(4, 3) = 101
                CouleurLissage_B(4, 3) = 176

                CouleurLissage_R(4, 4) = 205
                CouleurLissage_G(4, 4) = 18
                CouleurLissage_B(4, 4) = 86

            ' Three classes end at 222,28,119, so the darkest class in this row is a magenta
            ' rather than a deep red.
            Case 3
                ' rose / rouge
                CouleurLissage_R(3, 1) = 231
                CouleurLissage_G(3, 1) = 226
                CouleurLissage_B(3, 1) = 239

                CouleurLissage_R(3, 2) = 202
                CouleurLissage_G(3, 2) = 148
                CouleurLissage_B(3, 2) = 199

                CouleurLissage_R(3, 3) = 222
                CouleurLissage_G(3, 3) = 28
                CouleurLissage_B(3, 3) = 119

            ' Both colours are middle tones: 211,185,218 is the third step of the larger ramps, so
            ' a two-class map has no near-white class and no dark red.
            Case 2
                ' rose / rouge
                CouleurLissage_R(2, 1) = 211
                CouleurLissage_G(2, 1) = 185
                CouleurLissage_B(2, 1) = 218

                ' &HDE is 222, so this is the same 222,101,176 mid tone used in the four-, six-
                ' and eight-class rows.
                CouleurLissage_R(2, 2) = &HDE
                CouleurLissage_G(2, 2) = 101
                CouleurLissage_B(2, 2) = 176

            ' With n of 1 this case writes (1,1), and (1,0) has already been set to white above.
            ' With n of 0 no case matches, and (0,0) is the only entry written.
            Case 1

                ' A single class gets that mid tone, 222,101,176, not either end of the ramp.
                CouleurLissage_R(1, 1) = &HDE
                CouleurLissage_G(1, 1) = 101
                CouleurLissage_B(1, 1) = 176
        End Select

    End Sub
	
    ''' <summary>
    ''' Same layout as CouleurRose1 but with a pale-yellow-to-brown ramp; only row n, including its
    ''' white column 0, is written.
    ''' </summary>
    Public Sub CouleurMarron1()
		
		' n plays the same double role here as in CouleurRose1, as row index and as colour count.
		Dim n As Integer
        ' This selection repeats the one in CouleurRose1 line for line, so a new map type that
        ' takes its count from the form has to be added in both procedures.
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                ' This uses the same Convert.ToInt32 rounding as CouleurRose1, so both procedures
                ' pick the same row for the same control value.
                n = Convert.ToInt32(Fform1.NumericUpDown5.Value)
            Case Else
                ' The value is taken as it stands; an n outside 1 to 10 gets only its white column
                ' 0.
                n = Nclas
        End Select

        ' As in CouleurRose1, the white empty class is set for any n, including values that no
        ' case below handles.
        CouleurLissage_R(n, 0) = 255
        CouleurLissage_G(n, 0) = 255
        CouleurLissage_B(n, 0) = 255

        ' CouleurLissagesOpposeesMarronVert holds its own copy of rows 2 to 10 of this palette in
        ' MarronR, MarronG and MarronB, so a colour changed here has to be changed there too. Row
        ' 1 differs: that copy uses 254,195,78, while this procedure uses 217,95,14.
        Select Case n
            Case 10
                ' Here red stays between 253 and 255 for the first five columns while blue falls
                ' from 228 to 42. The turn to brown comes afterwards, with red dropping to 59 by
                ' column 10.
                CouleurLissage_R(10, 1) = 255
                CouleurLissage_G(10, 1) = 255
                CouleurLissage_B(10, 1) = 228

                CouleurLissage_R(10, 2) = 255
                CouleurLissage_G(10, 2) = 246
                CouleurLissage_B(10, 2) = 189

                CouleurLissage_R(10, 3) = 254
                CouleurLissage_G(10, 3) = 226
                CouleurLissage_B(10, 3) = 146

                CouleurLissage_R(10, 4) = 253
                CouleurLissage_G(10, 4) = 197
                CouleurLissage_B(10, 4) = 80

                CouleurLissage_R(10, 5) = 254
                CouleurLissage_G(10, 5) = 151
                CouleurLissage_B(10, 5) = 42

                CouleurLissage_R(10, 6) = 235
                CouleurLissage_G(10, 6) = 111
                CouleurLissage_B(10, 6) = 19

                CouleurLissage_R(10, 7) = 203
                CouleurLissage_G(10, 7) = 75
                CouleurLissage_B(10, 7) = 3

                CouleurLissage_R(10, 8) = 154
                CouleurLissage_G(10, 8) = 51
                CouleurLissage_B(10, 8) = 3

                CouleurLissage_R(10, 9) = 103
                CouleurLissage_G(10, 9) = 36
                CouleurLissage_B(10, 9) = 5

                CouleurLissage_R(10, 10) = 59
                CouleurLissage_G(10, 10) = 29
                CouleurLissage_B(10, 10) = 9

            ' This row differs from the ten-class row by a unit or two per channel. For example,
            ' column 1 blue is 229 here against 228, and the darkest class is 102,37,6 rather than
            ' 59,29,9.
            Case 9
                CouleurLissage_R(9, 1) = 255
                CouleurLissage_G(9, 1) = 255
                CouleurLissage_B(9, 1) = 229

                CouleurLissage_R(9, 2) = 255
                CouleurLissage_G(9, 2) = 247
                CouleurLissage_B(9, 2) = 188

                CouleurLissage_R(9, 3) = 254
                CouleurLissage_G(9, 3) = 227
                CouleurLissage_B(9, 3) = 145

                CouleurLissage_R(9, 4) = 254
                CouleurLissage_G(9, 4) = 196
                CouleurLissage_B(9, 4) = 79

                CouleurLissage_R(9, 5) = 254
                CouleurLissage_G(9, 5) = 153
                CouleurLissage_B(9, 5) = 41

                CouleurLissage_R(9, 6) = 236
                CouleurLissage_G(9, 6) = 112
                CouleurLissage_B(9, 6) = 20

                CouleurLissage_R(9, 7) = 204
                CouleurLissage_G(9, 7) = 76
                CouleurLissage_B(9, 7) = 2

                CouleurLissage_R(9, 8) = 153
                CouleurLissage_G(9, 8) = 52
                CouleurLissage_B(9, 8) = 4

                CouleurLissage_R(9, 9) = 102
                CouleurLissage_G(9, 9) = 37
                CouleurLissage_B(9, 9) = 6

            ' Columns 1 to 7 are identical to columns 1 to 7 of the nine-class row. Only column 8
            ' differs, 140,45,4 against 153,52,4, so an edit to a shared colour must be copied
            ' into both rows.
            Case 8
                CouleurLissage_R(8, 1) = 255
                CouleurLissage_G(8, 1) = 255
                CouleurLissage_B(8, 1) = 229

                CouleurLissage_R(8, 2) = 255
                CouleurLissage_G(8, 2) = 247
                CouleurLissage_B(8, 2) = 188

                CouleurLissage_R(8, 3) = 254
                CouleurLissage_G(8, 3) = 227
                CouleurLissage_B(8, 3) = 145

                CouleurLissage_R(8, 4) = 254
                CouleurLissage_G(8, 4) = 196
                CouleurLissage_B(8, 4) = 79

                CouleurLissage_R(8, 5) = 254
                CouleurLissage_G(8, 5) = 153
                CouleurLissage_B(8, 5) = 41

                CouleurLissage_R(8, 6) = 236
                CouleurLissage_G(8, 6) = 112
                CouleurLissage_B(8, 6) = 20

                CouleurLissage_R(8, 7) = 204
                CouleurLissage_G(8, 7) = 76
                CouleurLissage_B(8, 7) = 2

                CouleurLissage_R(8, 8) = 140
                CouleurLissage_G(8, 8) = 45
                CouleurLissage_B(8, 8) = 4

            ' Columns 2 to 7 here equal columns 3 to 8 of the eight-class row: the seven-class
            ' ramp drops the 255,247,188 step and starts at 255,255,212 instead.
            Case 7
                CouleurLissage_R(7, 1) = 255
                CouleurLissage_G(7, 1) = 255
                CouleurLissage_B(7, 1) = 212

                CouleurLissage_R(7, 2) = 254
                CouleurLissage_G(7, 2) = 227
                CouleurLissage_B(7, 2) = 145

                CouleurLissage_R(7, 3) = 254
                CouleurLissage_G(7, 3) = 196
                CouleurLissage_B(7, 3) = 79

                CouleurLissage_R(7, 4) = 254
                CouleurLissage_G(7, 4) = 153
                CouleurLissage_B(7, 4) = 41

                CouleurLissage_R(7, 5) = 236
                CouleurLissage_G(7, 5) = 112
                CouleurLissage_B(7, 5) = 20

                CouleurLissage_R(7, 6) = 204
                CouleurLissage_G(7, 6) = 76
                CouleurLissage_B(7, 6) = 2

                CouleurLissage_R(7, 7) = 140
                CouleurLissage_G(7, 7) = 45
                CouleurLissage_B(7, 7) = 4

            ' Columns 1 to 4 match the seven-class row. The last two columns become 217,95,14 and
            ' 153,52,4, so the ramp reaches a darker brown in fewer steps.
            Case 6
                CouleurLissage_R(6, 1) = 255
                CouleurLissage_G(6, 1) = 255
                CouleurLissage_B(6, 1) = 212

                CouleurLissage_R(6, 2) = 254
                CouleurLissage_G(6, 2) = 227
                CouleurLissage_B(6, 2) = 145

                CouleurLissage_R(6, 3) = 254
                CouleurLissage_G(6, 3) = 196
                CouleurLissage_B(6, 3) = 79

                CouleurLissage_R(6, 4) = 254
                CouleurLissage_G(6, 4) = 153
                CouleurLissage_B(6, 4) = 41

                CouleurLissage_R(6, 5) = 217
                CouleurLissage_G(6, 5) = 95
                CouleurLissage_B(6, 5) = 14

                CouleurLissage_R(6, 6) = 153
                CouleurLissage_G(6, 6) = 52
                CouleurLissage_B(6, 6) = 4

            ' Column 2 uses 254,217,142, a tone that also appears in the four-class row but in
            ' none of the larger ones.
            Case 5
                CouleurLissage_R(5, 1) = 255
                CouleurLissage_G(5, 1) = 255
                CouleurLissage_B(5, 1) = 212

                CouleurLissage_R(5, 2) = 254
                CouleurLissage_G(5, 2) = 217
                CouleurLissage_B(5, 2) = 142

                CouleurLissage_R(5, 3) = 254
                CouleurLissage_G(5, 3) = 153
                CouleurLissage_B(5, 3) = 41

                CouleurLissage_R(5, 4) = 217
                CouleurLissage_G(5, 4) = 95
                CouleurLissage_B(5, 4) = 14

                CouleurLissage_R(5, 5) = 153
                CouleurLissage_G(5, 5) = 52
                CouleurLissage_B(5, 5) = 4

            ' The darkest class is 204,76,2, column 6 of the six-class ramp in the seven-class
            ' row, rather than the 153,52,4 that ends the five- and six-class rows.
            Case 4
                CouleurLissage_R(4, 1) = 255
                CouleurLissage_G(4, 1) = 255
                CouleurLissage_B(4, 1) = 212

                CouleurLissage_R(4, 2) = 254
                CouleurLissage_G(4, 2) = 217
                CouleurLissage_B(4, 2) = 142

                CouleurLissage_R(4, 3) = 254
                CouleurLissage_G(4, 3) = 153
                CouleurLissage_B(4, 3) = 41

                CouleurLissage_R(4, 4) = 204
                CouleurLissage_G(4, 4) = 76
                CouleurLissage_B(4, 4) = 2

            ' Three classes start at 255,247,188 instead of 255,255,212, so the lightest class
            ' here is slightly more saturated than in four to seven classes.
            Case 3
                CouleurLissage_R(3, 1) = 255
                CouleurLissage_G(3, 1) = 247
                CouleurLissage_B(3, 1) = 188

                CouleurLissage_R(3, 2) = 254
                CouleurLissage_G(3, 2) = 196
                CouleurLissage_B(3, 2) = 79

                CouleurLissage_R(3, 3) = 217
                CouleurLissage_G(3, 3) = 95
                CouleurLissage_B(3, 3) = 14

            ' Both colours stay on the light side of the ramp. The darker one, 254,195,78, is
            ' within one unit of the 254,196,79 middle tone used in the larger rows, so a
            ' two-class map shows no brown.
            Case 2
                CouleurLissage_R(2, 1) = 254
                CouleurLissage_G(2, 1) = 246
                CouleurLissage_B(2, 1) = 188

                CouleurLissage_R(2, 2) = 254
                CouleurLissage_G(2, 2) = 195
                CouleurLissage_B(2, 2) = 78

            Case 1

                ' &HD9 and &HE are 217 and 14, so the single class gets 217,95,14, the same colour
                ' that appears in the six-, five- and three-class rows.
                CouleurLissage_R(1, 1) = &HD9
                CouleurLissage_G(1, 1) = 95
                CouleurLissage_B(1, 1) = &HE
        End Select

    End Sub
	
End Module
