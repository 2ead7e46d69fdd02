Option Strict Off
Option Explicit On
Partial Module GAMMES_COULEURS


	''' <summary>
	''' Fills row Classes of CouleurLissage_R/G/B with a light-to-dark green scale. Entry 1 is the
	''' lightest class and entry Classes is the darkest.
	''' </summary>
	Public Sub CouleurVert3()
		Dim Classes As Integer
		' Smoothed and Huff maps take their class count from the smoothing form. All other maps
		' use Nclas.
		Select Case TypeCarteEnCours
			Case "Lissages", "Huff"
				Classes = Fform1.NumericUpDown5.Value
			Case Else
				Classes = Nclas
		End Select
		' Entry 0 is set to white before the Select, so it is written even when Classes matches no
		' case below.
		CouleurLissage_R(Classes, 0) = 255
		CouleurLissage_G(Classes, 0) = 255
		CouleurLissage_B(Classes, 0) = 255
		' Only counts 1 to 10 have palettes. Any other count leaves entries 1 and up of that row
		' as they were.
		Select Case Classes
			' The row index equals the class count, so each count keeps its own palette, and other
			' rows are not touched.
			Case 10
				CouleurLissage_R(10, 1) = 247 : CouleurLissage_G(10, 1) = 251 : CouleurLissage_B(10, 1) = 245
				CouleurLissage_R(10, 2) = 228 : CouleurLissage_G(10, 2) = 245 : CouleurLissage_B(10, 2) = 224
				CouleurLissage_R(10, 3) = 198 : CouleurLissage_G(10, 3) = 233 : CouleurLissage_B(10, 3) = 192
				CouleurLissage_R(10, 4) = 161 : CouleurLissage_G(10, 4) = 216 : CouleurLissage_B(10, 4) = 155
				CouleurLissage_R(10, 5) = 116 : CouleurLissage_G(10, 5) = 195 : CouleurLissage_B(10, 5) = 118
				CouleurLissage_R(10, 6) = 65 : CouleurLissage_G(10, 6) = 172 : CouleurLissage_B(10, 6) = 93
				CouleurLissage_R(10, 7) = 35 : CouleurLissage_G(10, 7) = 140 : CouleurLissage_B(10, 7) = 69
				CouleurLissage_R(10, 8) = 0 : CouleurLissage_G(10, 8) = 108 : CouleurLissage_B(10, 8) = 44
				CouleurLissage_R(10, 9) = 0 : CouleurLissage_G(10, 9) = 67 : CouleurLissage_B(10, 9) = 27
				CouleurLissage_R(10, 10) = 9 : CouleurLissage_G(10, 10) = 43 : CouleurLissage_B(10, 10) = 27

			Case 9
				CouleurLissage_R(9, 1) = 247 : CouleurLissage_G(9, 1) = 251 : CouleurLissage_B(9, 1) = 245
				CouleurLissage_R(9, 2) = 229 : CouleurLissage_G(9, 2) = 244 : CouleurLissage_B(9, 2) = 224
				CouleurLissage_R(9, 3) = 199 : CouleurLissage_G(9, 3) = 231 : CouleurLissage_B(9, 3) = 192
				CouleurLissage_R(9, 4) = 161 : CouleurLissage_G(9, 4) = 215 : CouleurLissage_B(9, 4) = 155
				CouleurLissage_R(9, 5) = 116 : CouleurLissage_G(9, 5) = 197 : CouleurLissage_B(9, 5) = 118
				CouleurLissage_R(9, 6) = 65 : CouleurLissage_G(9, 6) = 170 : CouleurLissage_B(9, 6) = 93
				CouleurLissage_R(9, 7) = 35 : CouleurLissage_G(9, 7) = 140 : CouleurLissage_B(9, 7) = 69
				CouleurLissage_R(9, 8) = 0 : CouleurLissage_G(9, 8) = 110 : CouleurLissage_B(9, 8) = 44
				CouleurLissage_R(9, 9) = 0 : CouleurLissage_G(9, 9) = 69 : CouleurLissage_B(9, 9) = 27

			Case 8
				CouleurLissage_R(8, 1) = 247 : CouleurLissage_G(8, 1) = 251 : CouleurLissage_B(8, 1) = 245
				CouleurLissage_R(8, 2) = 229 : CouleurLissage_G(8, 2) = 243 : CouleurLissage_B(8, 2) = 224
				CouleurLissage_R(8, 3) = 200 : CouleurLissage_G(8, 3) = 233 : CouleurLissage_B(8, 3) = 192
				CouleurLissage_R(8, 4) = 161 : CouleurLissage_G(8, 4) = 218 : CouleurLissage_B(8, 4) = 155
				CouleurLissage_R(8, 5) = 116 : CouleurLissage_G(8, 5) = 197 : CouleurLissage_B(8, 5) = 118
				CouleurLissage_R(8, 6) = 65 : CouleurLissage_G(8, 6) = 170 : CouleurLissage_B(8, 6) = 93
				CouleurLissage_R(8, 7) = 35 : CouleurLissage_G(8, 7) = 137 : CouleurLissage_B(8, 7) = 69
				CouleurLissage_R(8, 8) = 0 : CouleurLissage_G(8, 8) = 92 : CouleurLissage_B(8, 8) = 50

			Case 7
				CouleurLissage_R(7, 1) = 237 : CouleurLissage_G(7, 1) = 247 : CouleurLissage_B(7, 1) = 233
				CouleurLissage_R(7, 2) = 200 : CouleurLissage_G(7, 2) = 233 : CouleurLissage_B(7, 2) = 192
				CouleurLissage_R(7, 3) = 161 : CouleurLissage_G(7, 3) = 215 : CouleurLissage_B(7, 3) = 155
				CouleurLissage_R(7, 4) = 116 : CouleurLissage_G(7, 4) = 195 : CouleurLissage_B(7, 4) = 118
				CouleurLissage_R(7, 5) = 65 : CouleurLissage_G(7, 5) = 170 : CouleurLissage_B(7, 5) = 93
				CouleurLissage_R(7, 6) = 35 : CouleurLissage_G(7, 6) = 140 : CouleurLissage_B(7, 6) = 69
				CouleurLissage_R(7, 7) = 0 : CouleurLissage_G(7, 7) = 88 : CouleurLissage_B(7, 7) = 50

			Case 6
				CouleurLissage_R(6, 1) = 237 : CouleurLissage_G(6, 1) = 249 : CouleurLissage_B(6, 1) = 233
				CouleurLissage_R(6, 2) = 199 : CouleurLissage_G(6, 2) = 231 : CouleurLissage_B(6, 2) = 192
				CouleurLissage_R(6, 3) = 161 : CouleurLissage_G(6, 3) = 218 : CouleurLissage_B(6, 3) = 155
				CouleurLissage_R(6, 4) = 116 : CouleurLissage_G(6, 4) = 197 : CouleurLissage_B(6, 4) = 118
				CouleurLissage_R(6, 5) = 49 : CouleurLissage_G(6, 5) = 164 : CouleurLissage_B(6, 5) = 84
				CouleurLissage_R(6, 6) = 0 : CouleurLissage_G(6, 6) = 110 : CouleurLissage_B(6, 6) = 44

			Case 5
				CouleurLissage_R(5, 1) = 237 : CouleurLissage_G(5, 1) = 250 : CouleurLissage_B(5, 1) = 233
				CouleurLissage_R(5, 2) = 186 : CouleurLissage_G(5, 2) = 226 : CouleurLissage_B(5, 2) = 179
				CouleurLissage_R(5, 3) = 116 : CouleurLissage_G(5, 3) = 194 : CouleurLissage_B(5, 3) = 118
				CouleurLissage_R(5, 4) = 49 : CouleurLissage_G(5, 4) = 164 : CouleurLissage_B(5, 4) = 84
				CouleurLissage_R(5, 5) = 0 : CouleurLissage_G(5, 5) = 110 : CouleurLissage_B(5, 5) = 44

			Case 4
				CouleurLissage_R(4, 1) = 237 : CouleurLissage_G(4, 1) = 247 : CouleurLissage_B(4, 1) = 233
				CouleurLissage_R(4, 2) = 186 : CouleurLissage_G(4, 2) = 229 : CouleurLissage_B(4, 2) = 179
				CouleurLissage_R(4, 3) = 116 : CouleurLissage_G(4, 3) = 198 : CouleurLissage_B(4, 3) = 118
				CouleurLissage_R(4, 4) = 35 : CouleurLissage_G(4, 4) = 141 : CouleurLissage_B(4, 4) = 69

			Case 3
				CouleurLissage_R(3, 1) = 229 : CouleurLissage_G(3, 1) = 244 : CouleurLissage_B(3, 1) = 224
				CouleurLissage_R(3, 2) = 161 : CouleurLissage_G(3, 2) = 219 : CouleurLissage_B(3, 2) = 155
				CouleurLissage_R(3, 3) = 49 : CouleurLissage_G(3, 3) = 164 : CouleurLissage_B(3, 3) = 84

			Case 2
				CouleurLissage_R(2, 1) = 229 : CouleurLissage_G(2, 1) = 244 : CouleurLissage_B(2, 1) = 223
				CouleurLissage_R(2, 2) = 115 : CouleurLissage_G(2, 2) = 195 : CouleurLissage_B(2, 2) = 119

			Case 1
				CouleurLissage_R(1, 1) = 64 : CouleurLissage_G(1, 1) = 170 : CouleurLissage_B(1, 1) = 92

		End Select
	End Sub
	''' <summary>
	''' Builds one diverging scale in row Classes of the shared CouleurLissage tables. Classes 1 to
	''' NclassesFroides get greens, darkest at class 1 and lightest next to the split. Classes
	''' NclassesFroides+1 to Classes get yellows to browns, lightest next to the split and darkest
	''' at class Classes.
	''' </summary>
	Public Sub CouleurLissagesOpposeesMarronVert()
		' With Option Strict Off, the Decimal value of the NumericUpDown is converted to Integer
		' implicitly.
		Dim Classes As Integer = Fform1.NumericUpDown5.Value
		Dim NclassesChaudes As Integer = Classes - NclassesFroides
		Dim Nclassesmax As Integer
		' Both halves are read from the palette row sized for the longer side, so the shorter side
		' takes only the light end of that longer scale. For example, with Classes 7 and
		' NclassesFroides 2, NclassesChaudes is 5 and Nclassesmax is 5, so the greens come from green
		' row 5, entries 2 and 1.
		If NclassesFroides > NclassesChaudes Then Nclassesmax = NclassesFroides Else Nclassesmax = NclassesChaudes
		Dim J As Long, j2 As Long
		Dim coulR(,), coulG(,), coulB(,) As Integer
		' These local palettes stop at index 10, so Classes and Nclassesmax must stay within 0 to
		' 10. A larger value raises IndexOutOfRangeException when the rows are indexed.
		ReDim coulR(10, 10), coulG(10, 10), coulB(10, 10)
		coulR(Classes, 0) = 255 : coulG(Classes, 0) = 255 : coulB(Classes, 0) = 255
		' Brown palette. Row n holds n colours, from entry 1 (pale yellow) to entry n (dark
		' brown).
		Select Case Nclassesmax
			Case 10
				coulR(10, 1) = 255 : coulG(10, 1) = 255 : coulB(10, 1) = 228
				coulR(10, 2) = 255 : coulG(10, 2) = 246 : coulB(10, 2) = 189
				coulR(10, 3) = 254 : coulG(10, 3) = 226 : coulB(10, 3) = 146
				coulR(10, 4) = 253 : coulG(10, 4) = 197 : coulB(10, 4) = 80
				coulR(10, 5) = 254 : coulG(10, 5) = 151 : coulB(10, 5) = 42
				coulR(10, 6) = 235 : coulG(10, 6) = 111 : coulB(10, 6) = 19
				coulR(10, 7) = 203 : coulG(10, 7) = 75 : coulB(10, 7) = 3
				coulR(10, 8) = 154 : coulG(10, 8) = 51 : coulB(10, 8) = 3
				coulR(10, 9) = 103 : coulG(10, 9) = 36 : coulB(10, 9) = 5
				coulR(10, 10) = 59 : coulG(10, 10) = 29 : coulB(10, 10) = 9
			Case 9
				coulR(9, 1) = 255 : coulG(9, 1) = 255 : coulB(9, 1) = 229
				coulR(9, 2) = 255 : coulG(9, 2) = 247 : coulB(9, 2) = 188
				coulR(9, 3) = 254 : coulG(9, 3) = 227 : coulB(9, 3) = 145
				coulR(9, 4) = 254 : coulG(9, 4) = 196 : coulB(9, 4) = 79
				coulR(9, 5) = 254 : coulG(9, 5) = 153 : coulB(9, 5) = 41
				coulR(9, 6) = 236 : coulG(9, 6) = 112 : coulB(9, 6) = 20
				coulR(9, 7) = 204 : coulG(9, 7) = 76 : coulB(9, 7) = 2
				coulR(9, 8) = 153 : coulG(9, 8) = 52 : coulB(9, 8) = 4
				coulR(9, 9) = 102 : coulG(9, 9) = 37 : coulB(9, 9) = 6
			Case 8
				coulR(8, 1) = 255 : coulG(8, 1) = 255 : coulB(8, 1) = 229
				coulR(8, 2) = 255 : coulG(8, 2) = 247 : coulB(8, 2) = 188
				coulR(8, 3) = 254 : coulG(8, 3) = 227 : coulB(8, 3) = 145
				coulR(8, 4) = 254 : coulG(8, 4) = 196 : coulB(8, 4) = 79
				coulR(8, 5) = 254 : coulG(8, 5) = 153 : coulB(8, 5) = 41
				coulR(8, 6) = 236 : coulG(8, 6) = 112 : coulB(8, 6) = 20
				coulR(8, 7) = 204 : coulG(8, 7) = 76 : coulB(8, 7) = 2
				coulR(8, 8) = 140 : coulG(8, 8) = 45 : coulB(8, 8) = 4
			Case 7
				coulR(7, 1) = 255 : coulG(7, 1) = 255 : coulB(7, 1) = 212
				coulR(7, 2) = 254 : coulG(7, 2) = 227 : coulB(7, 2) = 145
				coulR(7, 3) = 254 : coulG(7, 3) = 196 : coulB(7, 3) = 79
				coulR(7, 4) = 254 : coulG(7, 4) = 153 : coulB(7, 4) = 41
				coulR(7, 5) = 236 : coulG(7, 5) = 112 : coulB(7, 5) = 20
				coulR(7, 6) = 204 : coulG(7, 6) = 76 : coulB(7, 6) = 2
				coulR(7, 7) = 140 : coulG(7, 7) = 45 : coulB(7, 7) = 4
			Case 6
				coulR(6, 1) = 255 : coulG(6, 1) = 255 : coulB(6, 1) = 212
				coulR(6, 2) = 254 : coulG(6, 2) = 227 : coulB(6, 2) = 145
				coulR(6, 3) = 254 : coulG(6, 3) = 196 : coulB(6, 3) = 79
				coulR(6, 4) = 254 : coulG(6, 4) = 153 : coulB(6, 4) = 41
				coulR(6, 5) = 217 : coulG(6, 5) = 95 : coulB(6, 5) = 14
				coulR(6, 6) = 153 : coulG(6, 6) = 52 : coulB(6, 6) = 4
			Case 5
				coulR(5, 1) = 255 : coulG(5, 1) = 255 : coulB(5, 1) = 212
				coulR(5, 2) = 254 : coulG(5, 2) = 217 : coulB(5, 2) = 142
				coulR(5, 3) = 254 : coulG(5, 3) = 153 : coulB(5, 3) = 41
				coulR(5, 4) = 217 : coulG(5, 4) = 95 : coulB(5, 4) = 14
				coulR(5, 5) = 153 : coulG(5, 5) = 52 : coulB(5, 5) = 4
			Case 4
				coulR(4, 1) = 255 : coulG(4, 1) = 255 : coulB(4, 1) = 212
				coulR(4, 2) = 254 : coulG(4, 2) = 217 : coulB(4, 2) = 142
				coulR(4, 3) = 254 : coulG(4, 3) = 153 : coulB(4, 3) = 41
				coulR(4, 4) = 204 : coulG(4, 4) = 76 : coulB(4, 4) = 2
			Case 3
				coulR(3, 1) = 255 : coulG(3, 1) = 247 : coulB(3, 1) = 188
				coulR(3, 2) = 254 : coulG(3, 2) = 196 : coulB(3, 2) = 79
				coulR(3, 3) = 217 : coulG(3, 3) = 95 : coulB(3, 3) = 14
			Case 2
				coulR(2, 1) = 254 : coulG(2, 1) = 246 : coulB(2, 1) = 188
				coulR(2, 2) = 254 : coulG(2, 2) = 195 : coulB(2, 2) = 78
			Case 1
				coulR(1, 1) = 254 : coulG(1, 1) = 195 : coulB(1, 1) = 78
		End Select
		Dim coulR2(,), coulG2(,), coulB2(,) As Integer
		ReDim coulR2(10, 10), coulG2(10, 10), coulB2(10, 10)
		coulR2(Classes, 0) = 255 : coulG2(Classes, 0) = 255 : coulB2(Classes, 0) = 255
		' Green palette. Row n runs from pale at entry 1 to dark at entry n. Rows 2 to 9 repeat
		' the values used by CouleurVert3.
		Select Case Nclassesmax
			Case 9
				coulR2(9, 1) = 247 : coulG2(9, 1) = 251 : coulB2(9, 1) = 245
				coulR2(9, 2) = 229 : coulG2(9, 2) = 244 : coulB2(9, 2) = 224
				coulR2(9, 3) = 199 : coulG2(9, 3) = 231 : coulB2(9, 3) = 192
				coulR2(9, 4) = 161 : coulG2(9, 4) = 215 : coulB2(9, 4) = 155
				coulR2(9, 5) = 116 : coulG2(9, 5) = 197 : coulB2(9, 5) = 118
				coulR2(9, 6) = 65 : coulG2(9, 6) = 170 : coulB2(9, 6) = 93
				coulR2(9, 7) = 35 : coulG2(9, 7) = 140 : coulB2(9, 7) = 69
				coulR2(9, 8) = 0 : coulG2(9, 8) = 110 : coulB2(9, 8) = 44
				coulR2(9, 9) = 0 : coulG2(9, 9) = 69 : coulB2(9, 9) = 27
			Case 8
				coulR2(8, 1) = 247 : coulG2(8, 1) = 251 : coulB2(8, 1) = 245
				coulR2(8, 2) = 229 : coulG2(8, 2) = 243 : coulB2(8, 2) = 224
				coulR2(8, 3) = 200 : coulG2(8, 3) = 233 : coulB2(8, 3) = 192
				coulR2(8, 4) = 161 : coulG2(8, 4) = 218 : coulB2(8, 4) = 155
				coulR2(8, 5) = 116 : coulG2(8, 5) = 197 : coulB2(8, 5) = 118
				coulR2(8, 6) = 65 : coulG2(8, 6) = 170 : coulB2(8, 6) = 93
				coulR2(8, 7) = 35 : coulG2(8, 7) = 137 : coulB2(8, 7) = 69
				coulR2(8, 8) = 0 : coulG2(8, 8) = 92 : coulB2(8, 8) = 50
			Case 7
				coulR2(7, 1) = 237 : coulG2(7, 1) = 247 : coulB2(7, 1) = 233
				coulR2(7, 2) = 200 : coulG2(7, 2) = 233 : coulB2(7, 2) = 192
				coulR2(7, 3) = 161 : coulG2(7, 3) = 215 : coulB2(7, 3) = 155
				coulR2(7, 4) = 116 : coulG2(7, 4) = 195 : coulB2(7, 4) = 118
				coulR2(7, 5) = 65 : coulG2(7, 5) = 170 : coulB2(7, 5) = 93
				coulR2(7, 6) = 35 : coulG2(7, 6) = 140 : coulB2(7, 6) = 69
				coulR2(7, 7) = 0 : coulG2(7, 7) = 88 : coulB2(7, 7) = 50
			Case 6
				coulR2(6, 1) = 237 : coulG2(6, 1) = 249 : coulB2(6, 1) = 233
				coulR2(6, 2) = 199 : coulG2(6, 2) = 231 : coulB2(6, 2) = 192
				coulR2(6, 3) = 161 : coulG2(6, 3) = 218 : coulB2(6, 3) = 155
				coulR2(6, 4) = 116 : coulG2(6, 4) = 197 : coulB2(6, 4) = 118
				coulR2(6, 5) = 49 : coulG2(6, 5) = 164 : coulB2(6, 5) = 84
				coulR2(6, 6) = 0 : coulG2(6, 6) = 110 : coulB2(6, 6) = 44
			Case 5
				coulR2(5, 1) = 237 : coulG2(5, 1) = 250 : coulB2(5, 1) = 233
				coulR2(5, 2) = 186 : coulG2(5, 2) = 226 : coulB2(5, 2) = 179
				coulR2(5, 3) = 116 : coulG2(5, 3) = 194 : coulB2(5, 3) = 118
				coulR2(5, 4) = 49 : coulG2(5, 4) = 164 : coulB2(5, 4) = 84
				coulR2(5, 5) = 0 : coulG2(5, 5) = 110 : coulB2(5, 5) = 44
			Case 4
				coulR2(4, 1) = 237 : coulG2(4, 1) = 247 : coulB2(4, 1) = 233
				coulR2(4, 2) = 186 : coulG2(4, 2) = 229 : coulB2(4, 2) = 179
				coulR2(4, 3) = 116 : coulG2(4, 3) = 198 : coulB2(4, 3) = 118
				coulR2(4, 4) = 35 : coulG2(4, 4) = 141 : coulB2(4, 4) = 69
			Case 3
				coulR2(3, 1) = 229 : coulG2(3, 1) = 244 : coulB2(3, 1) = 224
				coulR2(3, 2) = 161 : coulG2(3, 2) = 219 : coulB2(3, 2) = 155
				coulR2(3, 3) = 49 : coulG2(3, 3) = 164 : coulB2(3, 3) = 84
			Case 2
				coulR2(2, 1) = 229 : coulG2(2, 1) = 244 : coulB2(2, 1) = 223
				coulR2(2, 2) = 115 : coulG2(2, 2) = 195 : coulB2(2, 2) = 119
			Case 1
				coulR2(1, 1) = 115 : coulG2(1, 1) = 195 : coulB2(1, 1) = 119
			Case 10

		End Select
		' Entry 0 of the result row is always white, whatever the split.
		CouleurLissage_R(Classes, 0) = 255
		CouleurLissage_G(Classes, 0) = 255
		CouleurLissage_B(Classes, 0) = 255
		' The warm classes start right after the last cold class. With NclassesFroides 2 and
		' NclassesChaudes 5, warm entries 1 to 5 land in classes 3 to 7, so class 3 gets (255,255,212)
		' and class 7 gets (153,52,4).
		' If NclassesChaudes is zero or negative, this loop does not run and no warm colours are
		' written.
		For J = 1 To NclassesChaudes
			CouleurLissage_R(Classes, J + NclassesFroides) = coulR(Nclassesmax, J)
			CouleurLissage_G(Classes, J + NclassesFroides) = coulG(Nclassesmax, J)
			CouleurLissage_B(Classes, J + NclassesFroides) = coulB(Nclassesmax, J)

		Next
		j2 = 0
		' This loop walks the green row backwards, so the darkest green lands in class 1 and the
		' palest sits at class NclassesFroides, beside the first warm class. With NclassesFroides 2
		' and Nclassesmax 5, class 1 gets (186,226,179) and class 2 gets (237,250,233). The two loops
		' write separate class ranges, so their order does not matter.
		For J = NclassesFroides To 1 Step -1
			j2 = j2 + 1
			CouleurLissage_R(Classes, j2) = coulR2(Nclassesmax, J)
			CouleurLissage_G(Classes, j2) = coulG2(Nclassesmax, J)
			CouleurLissage_B(Classes, j2) = coulB2(Nclassesmax, J)

		Next
	End Sub
End Module
