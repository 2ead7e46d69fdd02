' Fills the shared colour tables CouleurLissage_R, CouleurLissage_G and CouleurLissage_B, indexed
' by (number of classes, class), with one palette for the current number of classes. CouleurVert3
' writes a single green ramp, pale at class 1 and dark at the last class. It takes its class count
' from NumericUpDown5 on Fform1 for "Lissages" and "Huff" maps and from Nclas otherwise.
' CouleurLissagesOpposeesMarronVert writes a two-sided scale, greens below and browns above a
' split at NclassesFroides, so that value must be set before it is called. Each method writes only
' the row for its class count, sets entry 0 of that row to white and leaves other rows as they
' were.
Option Strict Off
Option Explicit On
Partial Module GAMMES_COULEURS


	''' <summary>
	''' Writes row Classes of the shared tables from a fixed green table picked by the class count,
	''' so each class count from 1 to 10 has its own hand-set ramp and not a sample of one long
	''' ramp.
	''' </summary>
	Public Sub CouleurVert3()
		Dim Classes As Integer
		' The class count comes from the spinner only for the "Lissages" and "Huff" map types; any
		' other value of TypeCarteEnCours uses Nclas. With Option Strict Off, the spinner's
		' Decimal Value is narrowed to Integer without an explicit conversion.
		Select Case TypeCarteEnCours
			Case "Lissages", "Huff"
				Classes = Fform1.NumericUpDown5.Value
			Case Else
				Classes = Nclas
		End Select
		' Entry 0 of the row is set to white before the ramp, for every class count, including
		' counts that match no Case below.
		CouleurLissage_R(Classes, 0) = 255
		CouleurLissage_G(Classes, 0) = 255
		CouleurLissage_B(Classes, 0) = 255
		' Only entries 1 to Classes of row Classes are written. A class count outside 1 to 10
		' matches no Case, so that row keeps whatever colours it already held, apart from entry 0.
		Select Case Classes
			Case 10
				' For 10 classes, class 1 is almost white (247,251,245) and class 10 is the
				' darkest green (9,43,27); the green channel falls at every step from 251 down to
				' 43.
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

			' With a single class there is no ramp, so class 1 takes one mid green (64,170,92)
			' instead of a pale end colour.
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
		' Unlike CouleurVert3, the class count is always read from the spinner, whatever
		' TypeCarteEnCours holds.
		Dim Classes As Integer = Fform1.NumericUpDown5.Value
		' For example, 10 classes with NclassesFroides 4 leave 6 warm classes. NclassesFroides is
		' expected to lie between 0 and Classes; above Classes this count goes negative.
		Dim NclassesChaudes As Integer = Classes - NclassesFroides
		Dim Nclassesmax As Integer
		' Both halves are read from the palette row sized for the longer side, so the shorter side
		' takes only the light end of that longer scale. For example, with Classes 7 and
		' NclassesFroides 2, NclassesChaudes is 5 and Nclassesmax is 5, so the greens come from green
		' row 5, entries 2 and 1.
		If NclassesFroides > NclassesChaudes Then Nclassesmax = NclassesFroides Else Nclassesmax = NclassesChaudes
		' J walks the palette entries in both loops; j2 counts the output classes during the green
		' pass.
		Dim J As Long, j2 As Long
		Dim MarronR(,), MarronG(,), MarronB(,) As Integer
		' The local palettes are rebuilt on each call and span indices 0 to 10 in both dimensions,
		' so Classes and Nclassesmax have to stay within 10.
		ReDim MarronR(10, 10), MarronG(10, 10), MarronB(10, 10)
		MarronR(Classes, 0) = 255 : MarronG(Classes, 0) = 255 : MarronB(Classes, 0) = 255
		' Only row Nclassesmax of the brown palette is filled, and all other rows stay at zero.
		' Both copy loops read that row alone. Row n runs from pale yellow at entry 1 to dark
		' brown at entry n.
		Select Case Nclassesmax
			Case 10
				' When the longer side has 10 classes, warm entry 1 is (255,255,228) and entry 10
				' is (59,29,9).
				MarronR(10, 1) = 255 : MarronG(10, 1) = 255 : MarronB(10, 1) = 228
				MarronR(10, 2) = 255 : MarronG(10, 2) = 246 : MarronB(10, 2) = 189
				MarronR(10, 3) = 254 : MarronG(10, 3) = 226 : MarronB(10, 3) = 146
				MarronR(10, 4) = 253 : MarronG(10, 4) = 197 : MarronB(10, 4) = 80
				MarronR(10, 5) = 254 : MarronG(10, 5) = 151 : MarronB(10, 5) = 42
				MarronR(10, 6) = 235 : MarronG(10, 6) = 111 : MarronB(10, 6) = 19
				MarronR(10, 7) = 203 : MarronG(10, 7) = 75 : MarronB(10, 7) = 3
				MarronR(10, 8) = 154 : MarronG(10, 8) = 51 : MarronB(10, 8) = 3
				MarronR(10, 9) = 103 : MarronG(10, 9) = 36 : MarronB(10, 9) = 5
				MarronR(10, 10) = 59 : MarronG(10, 10) = 29 : MarronB(10, 10) = 9
			Case 9
				MarronR(9, 1) = 255 : MarronG(9, 1) = 255 : MarronB(9, 1) = 229
				MarronR(9, 2) = 255 : MarronG(9, 2) = 247 : MarronB(9, 2) = 188
				MarronR(9, 3) = 254 : MarronG(9, 3) = 227 : MarronB(9, 3) = 145
				MarronR(9, 4) = 254 : MarronG(9, 4) = 196 : MarronB(9, 4) = 79
				MarronR(9, 5) = 254 : MarronG(9, 5) = 153 : MarronB(9, 5) = 41
				MarronR(9, 6) = 236 : MarronG(9, 6) = 112 : MarronB(9, 6) = 20
				MarronR(9, 7) = 204 : MarronG(9, 7) = 76 : MarronB(9, 7) = 2
				MarronR(9, 8) = 153 : MarronG(9, 8) = 52 : MarronB(9, 8) = 4
				MarronR(9, 9) = 102 : MarronG(9, 9) = 37 : MarronB(9, 9) = 6
			Case 8
				MarronR(8, 1) = 255 : MarronG(8, 1) = 255 : MarronB(8, 1) = 229
				MarronR(8, 2) = 255 : MarronG(8, 2) = 247 : MarronB(8, 2) = 188
				MarronR(8, 3) = 254 : MarronG(8, 3) = 227 : MarronB(8, 3) = 145
				MarronR(8, 4) = 254 : MarronG(8, 4) = 196 : MarronB(8, 4) = 79
				MarronR(8, 5) = 254 : MarronG(8, 5) = 153 : MarronB(8, 5) = 41
				MarronR(8, 6) = 236 : MarronG(8, 6) = 112 : MarronB(8, 6) = 20
				MarronR(8, 7) = 204 : MarronG(8, 7) = 76 : MarronB(8, 7) = 2
				MarronR(8, 8) = 140 : MarronG(8, 8) = 45 : MarronB(8, 8) = 4
			Case 7
				MarronR(7, 1) = 255 : MarronG(7, 1) = 255 : MarronB(7, 1) = 212
				MarronR(7, 2) = 254 : MarronG(7, 2) = 227 : MarronB(7, 2) = 145
				MarronR(7, 3) = 254 : MarronG(7, 3) = 196 : MarronB(7, 3) = 79
				MarronR(7, 4) = 254 : MarronG(7, 4) = 153 : MarronB(7, 4) = 41
				MarronR(7, 5) = 236 : MarronG(7, 5) = 112 : MarronB(7, 5) = 20
				MarronR(7, 6) = 204 : MarronG(7, 6) = 76 : MarronB(7, 6) = 2
				MarronR(7, 7) = 140 : MarronG(7, 7) = 45 : MarronB(7, 7) = 4
			Case 6
				MarronR(6, 1) = 255 : MarronG(6, 1) = 255 : MarronB(6, 1) = 212
				MarronR(6, 2) = 254 : MarronG(6, 2) = 227 : MarronB(6, 2) = 145
				MarronR(6, 3) = 254 : MarronG(6, 3) = 196 : MarronB(6, 3) = 79
				MarronR(6, 4) = 254 : MarronG(6, 4) = 153 : MarronB(6, 4) = 41
				MarronR(6, 5) = 217 : MarronG(6, 5) = 95 : MarronB(6, 5) = 14
				MarronR(6, 6) = 153 : MarronG(6, 6) = 52 : MarronB(6, 6) = 4
			Case 5
				MarronR(5, 1) = 255 : MarronG(5, 1) = 255 : MarronB(5, 1) = 212
				MarronR(5, 2) = 254 : MarronG(5, 2) = 217 : MarronB(5, 2) = 142
				MarronR(5, 3) = 254 : MarronG(5, 3) = 153 : MarronB(5, 3) = 41
				MarronR(5, 4) = 217 : MarronG(5, 4) = 95 : MarronB(5, 4) = 14
				MarronR(5, 5) = 153 : MarronG(5, 5) = 52 : MarronB(5, 5) = 4
			Case 4
				MarronR(4, 1) = 255 : MarronG(4, 1) = 255 : MarronB(4, 1) = 212
				MarronR(4, 2) = 254 : MarronG(4, 2) = 217 : MarronB(4, 2) = 142
				MarronR(4, 3) = 254 : MarronG(4, 3) = 153 : MarronB(4, 3) = 41
				MarronR(4, 4) = 204 : MarronG(4, 4) = 76 : MarronB(4, 4) = 2
			Case 3
				MarronR(3, 1) = 255 : MarronG(3, 1) = 247 : MarronB(3, 1) = 188
				MarronR(3, 2) = 254 : MarronG(3, 2) = 196 : MarronB(3, 2) = 79
				MarronR(3, 3) = 217 : MarronG(3, 3) = 95 : MarronB(3, 3) = 14
			Case 2
				MarronR(2, 1) = 254 : MarronG(2, 1) = 246 : MarronB(2, 1) = 188
				MarronR(2, 2) = 254 : MarronG(2, 2) = 195 : MarronB(2, 2) = 78
			Case 1
				' With one class per side, the single warm class gets this orange, which is also
				' the dark end of row 2.
				MarronR(1, 1) = 254 : MarronG(1, 1) = 195 : MarronB(1, 1) = 78
		End Select
		' Only row Nclassesmax of the green tables is filled, so greens and browns are both taken
		' from rows sized for the longer side.
		Dim VertR(,), VertG(,), VertB(,) As Integer
		ReDim VertR(10, 10), VertG(10, 10), VertB(10, 10)
		VertR(Classes, 0) = 255 : VertG(Classes, 0) = 255 : VertB(Classes, 0) = 255
		' Green palette. Row n runs from pale at entry 1 to dark at entry n. Rows 2 to 10 repeat
		' the values used by CouleurVert3.
		Select Case Nclassesmax
			Case 9
				VertR(9, 1) = 247 : VertG(9, 1) = 251 : VertB(9, 1) = 245
				VertR(9, 2) = 229 : VertG(9, 2) = 244 : VertB(9, 2) = 224
				VertR(9, 3) = 199 : VertG(9, 3) = 231 : VertB(9, 3) = 192
				VertR(9, 4) = 161 : VertG(9, 4) = 215 : VertB(9, 4) = 155
				VertR(9, 5) = 116 : VertG(9, 5) = 197 : VertB(9, 5) = 118
				VertR(9, 6) = 65 : VertG(9, 6) = 170 : VertB(9, 6) = 93
				VertR(9, 7) = 35 : VertG(9, 7) = 140 : VertB(9, 7) = 69
				VertR(9, 8) = 0 : VertG(9, 8) = 110 : VertB(9, 8) = 44
				VertR(9, 9) = 0 : VertG(9, 9) = 69 : VertB(9, 9) = 27
			Case 8
				VertR(8, 1) = 247 : VertG(8, 1) = 251 : VertB(8, 1) = 245
				VertR(8, 2) = 229 : VertG(8, 2) = 243 : VertB(8, 2) = 224
				VertR(8, 3) = 200 : VertG(8, 3) = 233 : VertB(8, 3) = 192
				VertR(8, 4) = 161 : VertG(8, 4) = 218 : VertB(8, 4) = 155
				VertR(8, 5) = 116 : VertG(8, 5) = 197 : VertB(8, 5) = 118
				VertR(8, 6) = 65 : VertG(8, 6) = 170 : VertB(8, 6) = 93
				VertR(8, 7) = 35 : VertG(8, 7) = 137 : VertB(8, 7) = 69
				VertR(8, 8) = 0 : VertG(8, 8) = 92 : VertB(8, 8) = 50
			Case 7
				VertR(7, 1) = 237 : VertG(7, 1) = 247 : VertB(7, 1) = 233
				VertR(7, 2) = 200 : VertG(7, 2) = 233 : VertB(7, 2) = 192
				VertR(7, 3) = 161 : VertG(7, 3) = 215 : VertB(7, 3) = 155
				VertR(7, 4) = 116 : VertG(7, 4) = 195 : VertB(7, 4) = 118
				VertR(7, 5) = 65 : VertG(7, 5) = 170 : VertB(7, 5) = 93
				VertR(7, 6) = 35 : VertG(7, 6) = 140 : VertB(7, 6) = 69
				VertR(7, 7) = 0 : VertG(7, 7) = 88 : VertB(7, 7) = 50
			Case 6
				VertR(6, 1) = 237 : VertG(6, 1) = 249 : VertB(6, 1) = 233
				VertR(6, 2) = 199 : VertG(6, 2) = 231 : VertB(6, 2) = 192
				VertR(6, 3) = 161 : VertG(6, 3) = 218 : VertB(6, 3) = 155
				VertR(6, 4) = 116 : VertG(6, 4) = 197 : VertB(6, 4) = 118
				VertR(6, 5) = 49 : VertG(6, 5) = 164 : VertB(6, 5) = 84
				VertR(6, 6) = 0 : VertG(6, 6) = 110 : VertB(6, 6) = 44
			Case 5
				VertR(5, 1) = 237 : VertG(5, 1) = 250 : VertB(5, 1) = 233
				VertR(5, 2) = 186 : VertG(5, 2) = 226 : VertB(5, 2) = 179
				VertR(5, 3) = 116 : VertG(5, 3) = 194 : VertB(5, 3) = 118
				VertR(5, 4) = 49 : VertG(5, 4) = 164 : VertB(5, 4) = 84
				VertR(5, 5) = 0 : VertG(5, 5) = 110 : VertB(5, 5) = 44
			Case 4
				VertR(4, 1) = 237 : VertG(4, 1) = 247 : VertB(4, 1) = 233
				VertR(4, 2) = 186 : VertG(4, 2) = 229 : VertB(4, 2) = 179
				VertR(4, 3) = 116 : VertG(4, 3) = 198 : VertB(4, 3) = 118
				VertR(4, 4) = 35 : VertG(4, 4) = 141 : VertB(4, 4) = 69
			Case 3
				VertR(3, 1) = 229 : VertG(3, 1) = 244 : VertB(3, 1) = 224
				VertR(3, 2) = 161 : VertG(3, 2) = 219 : VertB(3, 2) = 155
				VertR(3, 3) = 49 : VertG(3, 3) = 164 : VertB(3, 3) = 84
			Case 2
				VertR(2, 1) = 229 : VertG(2, 1) = 244 : VertB(2, 1) = 223
				VertR(2, 2) = 115 : VertG(2, 2) = 195 : VertB(2, 2) = 119
			Case 1
				' Nclassesmax is 1 only when each side has at most one class. For example, with
				' Classes 2 and NclassesFroides 1, class 1 gets this green and class 2 gets
				' (254,195,78).
				VertR(1, 1) = 115 : VertG(1, 1) = 195 : VertB(1, 1) = 119
			' Case 10 comes last here, but Select Case matches by value and the values are
			' distinct, so the order of the Cases has no effect.
			Case 10
				VertR(10, 1) = 247 : VertG(10, 1) = 251 : VertB(10, 1) = 245
				VertR(10, 2) = 228 : VertG(10, 2) = 245 : VertB(10, 2) = 224
				VertR(10, 3) = 198 : VertG(10, 3) = 233 : VertB(10, 3) = 192
				VertR(10, 4) = 161 : VertG(10, 4) = 216 : VertB(10, 4) = 155
				VertR(10, 5) = 116 : VertG(10, 5) = 195 : VertB(10, 5) = 118
				VertR(10, 6) = 65 : VertG(10, 6) = 172 : VertB(10, 6) = 93
				VertR(10, 7) = 35 : VertG(10, 7) = 140 : VertB(10, 7) = 69
				VertR(10, 8) = 0 : VertG(10, 8) = 108 : VertB(10, 8) = 44
				VertR(10, 9) = 0 : VertG(10, 9) = 67 : VertB(10, 9) = 27
				VertR(10, 10) = 9 : VertG(10, 10) = 43 : VertB(10, 10) = 27
		End Select
		' Entry 0 of the output row is set to white, as in CouleurVert3.
		CouleurLissage_R(Classes, 0) = 255
		CouleurLissage_G(Classes, 0) = 255
		CouleurLissage_B(Classes, 0) = 255
		' The warm classes start right after the last cold class. With NclassesFroides 2 and
		' NclassesChaudes 5, warm entries 1 to 5 land in classes 3 to 7, so class 3 gets (255,255,212)
		' and class 7 gets (153,52,4).
		' If NclassesChaudes is zero or negative, this loop does not run and no warm colours are
		' written.
		For J = 1 To NclassesChaudes
			' With Classes 10 and NclassesFroides 4, Nclassesmax is 6. Brown row 6 then fills
			' classes 5 to 10, from (255,255,212) at class 5 to (153,52,4) at class 10.
			CouleurLissage_R(Classes, J + NclassesFroides) = MarronR(Nclassesmax, J)
			CouleurLissage_G(Classes, J + NclassesFroides) = MarronG(Nclassesmax, J)
			CouleurLissage_B(Classes, J + NclassesFroides) = MarronB(Nclassesmax, J)

		Next
		' j2 restarts at 0 so that the green pass writes from class 1 upward.
		j2 = 0
		' This loop walks the green row backwards, so the darkest green lands in class 1 and the
		' palest sits at class NclassesFroides, beside the first warm class. With NclassesFroides 2
		' and Nclassesmax 5, class 1 gets (186,226,179) and class 2 gets (237,250,233). The two loops
		' write separate class ranges, so their order does not matter.
		For J = NclassesFroides To 1 Step -1
			' Incrementing before the writes puts the first green at class 1. In the 10 and 4
			' example, green row 6 entries 4 to 1 go to classes 1 to 4, so class 1 gets
			' (116,197,118) and class 4 gets (237,249,233). With NclassesFroides 0 this loop does
			' not run, and every class from 1 to Classes is brown.
			j2 = j2 + 1
			CouleurLissage_R(Classes, j2) = VertR(Nclassesmax, J)
			CouleurLissage_G(Classes, j2) = VertG(Nclassesmax, J)
			CouleurLissage_B(Classes, j2) = VertB(Nclassesmax, J)

		Next
	End Sub
End Module
