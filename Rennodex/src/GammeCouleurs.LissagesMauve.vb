' Writes a fixed mauve colour ramp for the current class count into row ns of the shared arrays
' CouleurLissage_R, CouleurLissage_G and CouleurLissage_B, one red, green and blue value per
' class. When _initialisations.TypeCarteEnCours is Lissages or Huff, the count comes from one of
' two numeric controls on Fform1, and for every other map type it comes from
' _initialisations.Nclas. Class 0 is set to white for any count. A Select then picks one of twenty
' hard-coded rows, so each count from 1 to 20 gets its own literal table rather than one computed
' by a formula. Nothing is returned, so the form or settings must hold the intended count before
' the call, and callers see the result only through the shared arrays.
Partial Module GAMMES_COULEURS
	
	''' <summary>
	''' Fills row ns of CouleurLissage_R, CouleurLissage_G and CouleurLissage_B with a mauve ramp
	''' from palest at class 1 to darkest at class ns. The first index is the class count itself, so
	''' the arrays must accept first index ns and second index 0 to ns. Every value written lies in
	''' 0 to 255.
	''' </summary>
	Public Sub CouleurLissagesMauve()
		' ns is both the row that is written and the key of the second Select, so the same value
		' decides where the colours go and which ramp is chosen. Every branch of the first Select
		' assigns it before it is used.
		Dim ns As Integer
		' Only the map types "Lissages" and "Huff" take the count from the form. Every other map
		' type falls to Case Else and uses _initialisations.Nclas.
		Select Case _initialisations.TypeCarteEnCours
			' The map type is matched by plain string comparison against these two literals, so
			' any other spelling goes to Case Else.
			Case "Lissages", "Huff"
				' Only the Enabled state of GroupBox38 decides which control supplies the count.
				' NumericUpDown22 is read when the group is enabled and NumericUpDown5 otherwise,
				' whichever one the user last changed.
				If Fform1.GroupBox38.Enabled = True Then
					' NumericUpDown.Value is a Decimal, and assigning it to an Integer rounds any
					' fraction away. For example, a control showing 7.6 would give a count of 8.
					ns = Fform1.NumericUpDown22.Value
				Else
					' GroupBox38.Enabled also reads False when a container holding it is disabled,
					' so disabling that container alone sends the read here. Converting a Decimal
					' to Integer rounds a half to the even neighbour, so 2.5 gives 2 and 3.5 gives
					' 4, and a value outside the Integer range raises OverflowException instead of
					' wrapping.
					ns = Fform1.NumericUpDown5.Value
				End If
			' Case Else also catches an empty or Nothing TypeCarteEnCours, because Visual Basic
			' compares Nothing like an empty string and neither is equal to the two literals
			' above.
			Case Else
				' Nclas is used as it stands, with no range check here, so the rule at the Select
				' below applies to it too.
				ns = _initialisations.Nclas
		End Select
		' Class 0 is set to white before the Select for every ns, so even a count outside 1 to 20
		' gets its white entry. Only row ns is written, so rows for other counts keep whatever
		' earlier calls left in them.
		CouleurLissage_R(ns, 0) = 255
		' The red write just above runs first. The first of the three writes whose index falls
		' outside its array's bounds throws IndexOutOfRangeException and ends the sub, and the
		' writes after it do not run.
		CouleurLissage_G(ns, 0) = 255
		' Class 0 is the only white class in any row, because no entry written by the Cases below
		' has 255 in all three channels.
		CouleurLissage_B(ns, 0) = 255
		' A count with no matching Case, such as 0 or 21, sets nothing beyond class 0. Classes 1
		' and up of that row keep their old values. Each Case writes columns 1 to ns of row ns and
		' nothing else.
		Select Case ns
			' Green never rises along any row, and it sets the light to dark order. Red stays at
			' 255 over the first ten classes, while blue moves only between 250 and 255 over the
			' first eight. Rows 20 and 19 share their first 18 entries, and both end on 70,40,80.
			Case 20
				' Class 1 of every row from 10 to 20 is 255,240,250. Its green of 240 is the
				' highest green written anywhere in this sub.
				CouleurLissage_R(20, 1) = 255
				CouleurLissage_G(20, 1) = 240
				CouleurLissage_B(20, 1) = 250
				CouleurLissage_R(20, 2) = 255
				CouleurLissage_G(20, 2) = 230
				CouleurLissage_B(20, 2) = 255
				CouleurLissage_R(20, 3) = 255
				CouleurLissage_G(20, 3) = 215
				CouleurLissage_B(20, 3) = 255
				CouleurLissage_R(20, 4) = 255
				CouleurLissage_G(20, 4) = 200
				CouleurLissage_B(20, 4) = 255
				CouleurLissage_R(20, 5) = 255
				CouleurLissage_G(20, 5) = 190
				CouleurLissage_B(20, 5) = 250
				CouleurLissage_R(20, 6) = 255
				CouleurLissage_G(20, 6) = 175
				CouleurLissage_B(20, 6) = 255
				CouleurLissage_R(20, 7) = 255
				CouleurLissage_G(20, 7) = 160
				CouleurLissage_B(20, 7) = 250
				CouleurLissage_R(20, 8) = 255
				CouleurLissage_G(20, 8) = 145
				CouleurLissage_B(20, 8) = 250
				CouleurLissage_R(20, 9) = 255
				CouleurLissage_G(20, 9) = 140
				' At class 9, blue first leaves the 250 to 255 band and falls 30 in one step,
				' while green falls only 5.
				CouleurLissage_B(20, 9) = 220
				CouleurLissage_R(20, 10) = 255
				CouleurLissage_G(20, 10) = 130
				CouleurLissage_B(20, 10) = 210
				' From class 11 on, red falls by 20 per class down to 80 at class 19, green by 10
				' per class, and blue by 10 per class after an opening drop of 20, so the dark
				' half of row 20 is close to a straight linear ramp.
				CouleurLissage_R(20, 11) = 240
				CouleurLissage_G(20, 11) = 120
				CouleurLissage_B(20, 11) = 200
				CouleurLissage_R(20, 12) = 220
				CouleurLissage_G(20, 12) = 110
				CouleurLissage_B(20, 12) = 180
				CouleurLissage_R(20, 13) = 200
				CouleurLissage_G(20, 13) = 100
				CouleurLissage_B(20, 13) = 170
				CouleurLissage_R(20, 14) = 180
				CouleurLissage_G(20, 14) = 90
				CouleurLissage_B(20, 14) = 160
				CouleurLissage_R(20, 15) = 160
				CouleurLissage_G(20, 15) = 80
				CouleurLissage_B(20, 15) = 150
				CouleurLissage_R(20, 16) = 140
				CouleurLissage_G(20, 16) = 70
				CouleurLissage_B(20, 16) = 140
				CouleurLissage_R(20, 17) = 120
				CouleurLissage_G(20, 17) = 60
				CouleurLissage_B(20, 17) = 130
				CouleurLissage_R(20, 18) = 100
				CouleurLissage_G(20, 18) = 50
				CouleurLissage_B(20, 18) = 120
				CouleurLissage_R(20, 19) = 80
				CouleurLissage_G(20, 19) = 40
				CouleurLissage_B(20, 19) = 110
				CouleurLissage_R(20, 20) = 70
				' Class 20 keeps the green of class 19. This is the only place in the sub where
				' two neighbouring classes share a green value, and the class darkens by lowering
				' red by 10 and blue by 30 instead.
				CouleurLissage_G(20, 20) = 40
				CouleurLissage_B(20, 20) = 80

			' Row 19 is row 20 without its class 19 step of 80,40,110. Its last two classes
			' therefore go straight from 100,50,120 to 70,40,80.
			Case 19
				CouleurLissage_R(19, 1) = 255
				CouleurLissage_G(19, 1) = 240
				CouleurLissage_B(19, 1) = 250
				CouleurLissage_R(19, 2) = 255
				CouleurLissage_G(19, 2) = 230
				CouleurLissage_B(19, 2) = 255
				CouleurLissage_R(19, 3) = 255
				CouleurLissage_G(19, 3) = 215
				CouleurLissage_B(19, 3) = 255
				CouleurLissage_R(19, 4) = 255
				CouleurLissage_G(19, 4) = 200
				CouleurLissage_B(19, 4) = 255
				CouleurLissage_R(19, 5) = 255
				CouleurLissage_G(19, 5) = 190
				CouleurLissage_B(19, 5) = 250
				CouleurLissage_R(19, 6) = 255
				CouleurLissage_G(19, 6) = 175
				CouleurLissage_B(19, 6) = 255
				CouleurLissage_R(19, 7) = 255
				CouleurLissage_G(19, 7) = 160
				CouleurLissage_B(19, 7) = 250
				CouleurLissage_R(19, 8) = 255
				CouleurLissage_G(19, 8) = 145
				CouleurLissage_B(19, 8) = 250
				CouleurLissage_R(19, 9) = 255
				CouleurLissage_G(19, 9) = 140
				CouleurLissage_B(19, 9) = 220
				CouleurLissage_R(19, 10) = 255
				CouleurLissage_G(19, 10) = 130
				CouleurLissage_B(19, 10) = 210
				CouleurLissage_R(19, 11) = 240
				CouleurLissage_G(19, 11) = 120
				CouleurLissage_B(19, 11) = 200
				CouleurLissage_R(19, 12) = 220
				CouleurLissage_G(19, 12) = 110
				CouleurLissage_B(19, 12) = 180
				CouleurLissage_R(19, 13) = 200
				CouleurLissage_G(19, 13) = 100
				CouleurLissage_B(19, 13) = 170
				CouleurLissage_R(19, 14) = 180
				CouleurLissage_G(19, 14) = 90
				CouleurLissage_B(19, 14) = 160
				CouleurLissage_R(19, 15) = 160
				CouleurLissage_G(19, 15) = 80
				CouleurLissage_B(19, 15) = 150
				CouleurLissage_R(19, 16) = 140
				CouleurLissage_G(19, 16) = 70
				CouleurLissage_B(19, 16) = 140
				CouleurLissage_R(19, 17) = 120
				CouleurLissage_G(19, 17) = 60
				CouleurLissage_B(19, 17) = 130
				CouleurLissage_R(19, 18) = 100
				CouleurLissage_G(19, 18) = 50
				CouleurLissage_B(19, 18) = 120
				CouleurLissage_R(19, 19) = 70
				CouleurLissage_G(19, 19) = 40
				CouleurLissage_B(19, 19) = 80

			' Shorter rows are made by dropping steps from the longer ramp, not by interpolation.
			' Row 18 omits the 255,200,255 step and the 80,40,110 step of row 20. No row is
			' derived from another, so changing one shade means editing every row that repeats it.
			Case 18
				CouleurLissage_R(18, 1) = 255
				CouleurLissage_G(18, 1) = 240
				CouleurLissage_B(18, 1) = 250
				CouleurLissage_R(18, 2) = 255
				CouleurLissage_G(18, 2) = 230
				CouleurLissage_B(18, 2) = 255
				CouleurLissage_R(18, 3) = 255
				CouleurLissage_G(18, 3) = 215
				CouleurLissage_B(18, 3) = 255
				CouleurLissage_R(18, 4) = 255
				CouleurLissage_G(18, 4) = 190
				CouleurLissage_B(18, 4) = 250
				CouleurLissage_R(18, 5) = 255
				CouleurLissage_G(18, 5) = 175
				CouleurLissage_B(18, 5) = 255
				CouleurLissage_R(18, 6) = 255
				CouleurLissage_G(18, 6) = 160
				CouleurLissage_B(18, 6) = 250
				CouleurLissage_R(18, 7) = 255
				CouleurLissage_G(18, 7) = 145
				CouleurLissage_B(18, 7) = 250
				CouleurLissage_R(18, 8) = 255
				CouleurLissage_G(18, 8) = 140
				CouleurLissage_B(18, 8) = 220
				CouleurLissage_R(18, 9) = 255
				CouleurLissage_G(18, 9) = 130
				CouleurLissage_B(18, 9) = 210
				' Because row 18 lacks the 255,200,255 step, red starts to fall at class 10 here
				' rather than at class 11 as in rows 19 and 20.
				CouleurLissage_R(18, 10) = 240
				CouleurLissage_G(18, 10) = 120
				CouleurLissage_B(18, 10) = 200
				CouleurLissage_R(18, 11) = 220
				CouleurLissage_G(18, 11) = 110
				CouleurLissage_B(18, 11) = 180
				CouleurLissage_R(18, 12) = 200
				CouleurLissage_G(18, 12) = 100
				CouleurLissage_B(18, 12) = 170
				CouleurLissage_R(18, 13) = 180
				CouleurLissage_G(18, 13) = 90
				CouleurLissage_B(18, 13) = 160
				CouleurLissage_R(18, 14) = 160
				CouleurLissage_G(18, 14) = 80
				CouleurLissage_B(18, 14) = 150
				CouleurLissage_R(18, 15) = 140
				CouleurLissage_G(18, 15) = 70
				CouleurLissage_B(18, 15) = 140
				CouleurLissage_R(18, 16) = 120
				CouleurLissage_G(18, 16) = 60
				CouleurLissage_B(18, 16) = 130
				CouleurLissage_R(18, 17) = 100
				CouleurLissage_G(18, 17) = 50
				CouleurLissage_B(18, 17) = 120
				CouleurLissage_R(18, 18) = 70
				CouleurLissage_G(18, 18) = 40
				CouleurLissage_B(18, 18) = 80
				
			' Row 17 is row 18 without its class 2 shade 255,230,255, so green steps from 240
			' straight to 215 and red starts to fall one class earlier, at class 9.
			Case 17
				CouleurLissage_R(17, 1) = 255
				CouleurLissage_G(17, 1) = 240
				CouleurLissage_B(17, 1) = 250
				CouleurLissage_R(17, 2) = 255
				CouleurLissage_G(17, 2) = 215
				CouleurLissage_B(17, 2) = 255
				CouleurLissage_R(17, 3) = 255
				CouleurLissage_G(17, 3) = 190
				CouleurLissage_B(17, 3) = 250
				CouleurLissage_R(17, 4) = 255
				CouleurLissage_G(17, 4) = 175
				CouleurLissage_B(17, 4) = 255
				CouleurLissage_R(17, 5) = 255
				CouleurLissage_G(17, 5) = 160
				CouleurLissage_B(17, 5) = 250
				CouleurLissage_R(17, 6) = 255
				CouleurLissage_G(17, 6) = 145
				CouleurLissage_B(17, 6) = 250
				CouleurLissage_R(17, 7) = 255
				CouleurLissage_G(17, 7) = 140
				CouleurLissage_B(17, 7) = 220
				CouleurLissage_R(17, 8) = 255
				CouleurLissage_G(17, 8) = 130
				CouleurLissage_B(17, 8) = 210
				CouleurLissage_R(17, 9) = 240
				CouleurLissage_G(17, 9) = 120
				CouleurLissage_B(17, 9) = 200
				CouleurLissage_R(17, 10) = 220
				CouleurLissage_G(17, 10) = 110
				CouleurLissage_B(17, 10) = 180
				CouleurLissage_R(17, 11) = 200
				CouleurLissage_G(17, 11) = 100
				CouleurLissage_B(17, 11) = 170
				CouleurLissage_R(17, 12) = 180
				CouleurLissage_G(17, 12) = 90
				CouleurLissage_B(17, 12) = 160
				CouleurLissage_R(17, 13) = 160
				CouleurLissage_G(17, 13) = 80
				CouleurLissage_B(17, 13) = 150
				CouleurLissage_R(17, 14) = 140
				CouleurLissage_G(17, 14) = 70
				CouleurLissage_B(17, 14) = 140
				CouleurLissage_R(17, 15) = 120
				CouleurLissage_G(17, 15) = 60
				CouleurLissage_B(17, 15) = 130
				CouleurLissage_R(17, 16) = 100
				CouleurLissage_G(17, 16) = 50
				CouleurLissage_B(17, 16) = 120
				CouleurLissage_R(17, 17) = 70
				CouleurLissage_G(17, 17) = 40
				CouleurLissage_B(17, 17) = 80
				
			' Row 16 is row 17 without the 140,70,140 step, so class 13 at 160,80,150 is followed
			' directly by 120,60,130.
			Case 16
				CouleurLissage_R(16, 1) = 255
				CouleurLissage_G(16, 1) = 240
				CouleurLissage_B(16, 1) = 250
				CouleurLissage_R(16, 2) = 255
				CouleurLissage_G(16, 2) = 215
				CouleurLissage_B(16, 2) = 255
				CouleurLissage_R(16, 3) = 255
				CouleurLissage_G(16, 3) = 190
				CouleurLissage_B(16, 3) = 250
				CouleurLissage_R(16, 4) = 255
				CouleurLissage_G(16, 4) = 175
				CouleurLissage_B(16, 4) = 255
				CouleurLissage_R(16, 5) = 255
				CouleurLissage_G(16, 5) = 160
				CouleurLissage_B(16, 5) = 250
				CouleurLissage_R(16, 6) = 255
				CouleurLissage_G(16, 6) = 145
				CouleurLissage_B(16, 6) = 250
				CouleurLissage_R(16, 7) = 255
				CouleurLissage_G(16, 7) = 140
				CouleurLissage_B(16, 7) = 220
				CouleurLissage_R(16, 8) = 255
				CouleurLissage_G(16, 8) = 130
				CouleurLissage_B(16, 8) = 210
				CouleurLissage_R(16, 9) = 240
				CouleurLissage_G(16, 9) = 120
				CouleurLissage_B(16, 9) = 200
				CouleurLissage_R(16, 10) = 220
				CouleurLissage_G(16, 10) = 110
				CouleurLissage_B(16, 10) = 180
				CouleurLissage_R(16, 11) = 200
				CouleurLissage_G(16, 11) = 100
				CouleurLissage_B(16, 11) = 170
				CouleurLissage_R(16, 12) = 180
				CouleurLissage_G(16, 12) = 90
				CouleurLissage_B(16, 12) = 160
				CouleurLissage_R(16, 13) = 160
				CouleurLissage_G(16, 13) = 80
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
				
			' Counts 15 to 20 all end on 70,40,80. Row 15 reaches it by dropping the 180,90,160
			' and 140,70,140 steps that row 16 keeps.
			Case 15
				CouleurLissage_R(15, 1) = 255
				CouleurLissage_G(15, 1) = 240
				CouleurLissage_B(15, 1) = 250
				CouleurLissage_R(15, 2) = 255
				CouleurLissage_G(15, 2) = 215
				CouleurLissage_B(15, 2) = 255
				CouleurLissage_R(15, 3) = 255
				CouleurLissage_G(15, 3) = 190
				CouleurLissage_B(15, 3) = 250
				CouleurLissage_R(15, 4) = 255
				CouleurLissage_G(15, 4) = 175
				CouleurLissage_B(15, 4) = 255
				CouleurLissage_R(15, 5) = 255
				CouleurLissage_G(15, 5) = 160
				CouleurLissage_B(15, 5) = 250
				CouleurLissage_R(15, 6) = 255
				CouleurLissage_G(15, 6) = 145
				CouleurLissage_B(15, 6) = 250
				CouleurLissage_R(15, 7) = 255
				CouleurLissage_G(15, 7) = 140
				CouleurLissage_B(15, 7) = 220
				CouleurLissage_R(15, 8) = 255
				CouleurLissage_G(15, 8) = 130
				CouleurLissage_B(15, 8) = 210
				CouleurLissage_R(15, 9) = 240
				CouleurLissage_G(15, 9) = 120
				CouleurLissage_B(15, 9) = 200
				CouleurLissage_R(15, 10) = 220
				CouleurLissage_G(15, 10) = 110
				CouleurLissage_B(15, 10) = 180
				CouleurLissage_R(15, 11) = 200
				CouleurLissage_G(15, 11) = 100
				CouleurLissage_B(15, 11) = 170
				' Red drops by 40 here, from 200 at class 11 to 160, while neighbouring classes of
				' this row drop by 40 or 20.
				CouleurLissage_R(15, 12) = 160
				CouleurLissage_G(15, 12) = 80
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
				
			' Counts 10 to 14 end on 80,40,110 rather than 70,40,80, so their darkest class is a
			' bluer shade.
			Case 14
				CouleurLissage_R(14, 1) = 255
				CouleurLissage_G(14, 1) = 240
				CouleurLissage_B(14, 1) = 250
				CouleurLissage_R(14, 2) = 255
				CouleurLissage_G(14, 2) = 215
				CouleurLissage_B(14, 2) = 255
				CouleurLissage_R(14, 3) = 255
				CouleurLissage_G(14, 3) = 190
				CouleurLissage_B(14, 3) = 250
				CouleurLissage_R(14, 4) = 255
				CouleurLissage_G(14, 4) = 175
				CouleurLissage_B(14, 4) = 255
				CouleurLissage_R(14, 5) = 255
				CouleurLissage_G(14, 5) = 160
				CouleurLissage_B(14, 5) = 250
				CouleurLissage_R(14, 6) = 255
				CouleurLissage_G(14, 6) = 145
				CouleurLissage_B(14, 6) = 250
				CouleurLissage_R(14, 7) = 255
				CouleurLissage_G(14, 7) = 140
				CouleurLissage_B(14, 7) = 220
				CouleurLissage_R(14, 8) = 255
				CouleurLissage_G(14, 8) = 130
				CouleurLissage_B(14, 8) = 210
				CouleurLissage_R(14, 9) = 240
				CouleurLissage_G(14, 9) = 120
				CouleurLissage_B(14, 9) = 200
				CouleurLissage_R(14, 10) = 220
				CouleurLissage_G(14, 10) = 110
				CouleurLissage_B(14, 10) = 180
				CouleurLissage_R(14, 11) = 200
				CouleurLissage_G(14, 11) = 100
				CouleurLissage_B(14, 11) = 170
				CouleurLissage_R(14, 12) = 160
				CouleurLissage_G(14, 12) = 80
				CouleurLissage_B(14, 12) = 150
				CouleurLissage_R(14, 13) = 120
				CouleurLissage_G(14, 13) = 60
				CouleurLissage_B(14, 13) = 130
				' Classes 1 to 13 match row 15 entry for entry. This single last class 80,40,110
				' takes the place of the final pair 100,50,120 and 70,40,80 that row 15 has.
				CouleurLissage_R(14, 14) = 80
				CouleurLissage_G(14, 14) = 40
				CouleurLissage_B(14, 14) = 110
				
			' Row 13 is row 14 without the 220,110,180 step, so red goes straight from 240 at
			' class 9 to 200 at class 10.
			Case 13
				CouleurLissage_R(13, 1) = 255
				CouleurLissage_G(13, 1) = 240
				CouleurLissage_B(13, 1) = 250
				CouleurLissage_R(13, 2) = 255
				CouleurLissage_G(13, 2) = 215
				CouleurLissage_B(13, 2) = 255
				CouleurLissage_R(13, 3) = 255
				CouleurLissage_G(13, 3) = 190
				CouleurLissage_B(13, 3) = 250
				CouleurLissage_R(13, 4) = 255
				CouleurLissage_G(13, 4) = 175
				CouleurLissage_B(13, 4) = 255
				CouleurLissage_R(13, 5) = 255
				CouleurLissage_G(13, 5) = 160
				CouleurLissage_B(13, 5) = 250
				CouleurLissage_R(13, 6) = 255
				CouleurLissage_G(13, 6) = 145
				CouleurLissage_B(13, 6) = 250
				CouleurLissage_R(13, 7) = 255
				CouleurLissage_G(13, 7) = 140
				CouleurLissage_B(13, 7) = 220
				CouleurLissage_R(13, 8) = 255
				CouleurLissage_G(13, 8) = 130
				CouleurLissage_B(13, 8) = 210
				CouleurLissage_R(13, 9) = 240
				CouleurLissage_G(13, 9) = 120
				CouleurLissage_B(13, 9) = 200
				CouleurLissage_R(13, 10) = 200
				CouleurLissage_G(13, 10) = 100
				CouleurLissage_B(13, 10) = 170
				CouleurLissage_R(13, 11) = 160
				CouleurLissage_G(13, 11) = 80
				CouleurLissage_B(13, 11) = 150
				CouleurLissage_R(13, 12) = 120
				CouleurLissage_G(13, 12) = 60
				CouleurLissage_B(13, 12) = 130
				CouleurLissage_R(13, 13) = 80
				CouleurLissage_G(13, 13) = 40
				CouleurLissage_B(13, 13) = 110
				
			' Row 12 is row 13 without the 255,145,250 step, so 255,160,250 at class 5 is followed
			' directly by 255,140,220.
			Case 12
				CouleurLissage_R(12, 1) = 255
				CouleurLissage_G(12, 1) = 240
				CouleurLissage_B(12, 1) = 250
				CouleurLissage_R(12, 2) = 255
				CouleurLissage_G(12, 2) = 215
				CouleurLissage_B(12, 2) = 255
				CouleurLissage_R(12, 3) = 255
				CouleurLissage_G(12, 3) = 190
				CouleurLissage_B(12, 3) = 250
				CouleurLissage_R(12, 4) = 255
				CouleurLissage_G(12, 4) = 175
				CouleurLissage_B(12, 4) = 255
				CouleurLissage_R(12, 5) = 255
				CouleurLissage_G(12, 5) = 160
				CouleurLissage_B(12, 5) = 250
				CouleurLissage_R(12, 6) = 255
				CouleurLissage_G(12, 6) = 140
				CouleurLissage_B(12, 6) = 220
				CouleurLissage_R(12, 7) = 255
				CouleurLissage_G(12, 7) = 130
				CouleurLissage_B(12, 7) = 210
				CouleurLissage_R(12, 8) = 240
				CouleurLissage_G(12, 8) = 120
				CouleurLissage_B(12, 8) = 200
				CouleurLissage_R(12, 9) = 200
				CouleurLissage_G(12, 9) = 100
				CouleurLissage_B(12, 9) = 170
				CouleurLissage_R(12, 10) = 160
				CouleurLissage_G(12, 10) = 80
				CouleurLissage_B(12, 10) = 150
				CouleurLissage_R(12, 11) = 120
				CouleurLissage_G(12, 11) = 60
				CouleurLissage_B(12, 11) = 130
				CouleurLissage_R(12, 12) = 80
				CouleurLissage_G(12, 12) = 40
				CouleurLissage_B(12, 12) = 110
				
			' Row 11 is not a subset of row 12. Class 5 uses 255,145,250, which row 12 lacks, and
			' both the 255,160,250 and the 255,130,210 steps of row 12 are gone.
			Case 11
				CouleurLissage_R(11, 1) = 255
				CouleurLissage_G(11, 1) = 240
				CouleurLissage_B(11, 1) = 250
				CouleurLissage_R(11, 2) = 255
				CouleurLissage_G(11, 2) = 215
				CouleurLissage_B(11, 2) = 255
				CouleurLissage_R(11, 3) = 255
				CouleurLissage_G(11, 3) = 190
				CouleurLissage_B(11, 3) = 250
				CouleurLissage_R(11, 4) = 255
				CouleurLissage_G(11, 4) = 175
				CouleurLissage_B(11, 4) = 255
				CouleurLissage_R(11, 5) = 255
				CouleurLissage_G(11, 5) = 145
				CouleurLissage_B(11, 5) = 250
				CouleurLissage_R(11, 6) = 255
				CouleurLissage_G(11, 6) = 140
				CouleurLissage_B(11, 6) = 220
				CouleurLissage_R(11, 7) = 240
				CouleurLissage_G(11, 7) = 120
				CouleurLissage_B(11, 7) = 200
				CouleurLissage_R(11, 8) = 200
				CouleurLissage_G(11, 8) = 100
				CouleurLissage_B(11, 8) = 170
				CouleurLissage_R(11, 9) = 160
				CouleurLissage_G(11, 9) = 80
				CouleurLissage_B(11, 9) = 150
				CouleurLissage_R(11, 10) = 120
				CouleurLissage_G(11, 10) = 60
				CouleurLissage_B(11, 10) = 130
				CouleurLissage_R(11, 11) = 80
				CouleurLissage_G(11, 11) = 40
				CouleurLissage_B(11, 11) = 110
				
			' Row 10 is row 11 with its classes 4 and 5, 255,175,255 and 255,145,250, replaced by
			' the single step 255,160,250. From there on the two rows match.
			Case 10
				CouleurLissage_R(10, 1) = 255
				CouleurLissage_G(10, 1) = 240
				CouleurLissage_B(10, 1) = 250
				CouleurLissage_R(10, 2) = 255
				CouleurLissage_G(10, 2) = 215
				CouleurLissage_B(10, 2) = 255
				CouleurLissage_R(10, 3) = 255
				CouleurLissage_G(10, 3) = 190
				CouleurLissage_B(10, 3) = 250
				CouleurLissage_R(10, 4) = 255
				CouleurLissage_G(10, 4) = 160
				CouleurLissage_B(10, 4) = 250
				CouleurLissage_R(10, 5) = 255
				CouleurLissage_G(10, 5) = 140
				CouleurLissage_B(10, 5) = 220
				CouleurLissage_R(10, 6) = 240
				CouleurLissage_G(10, 6) = 120
				CouleurLissage_B(10, 6) = 200
				CouleurLissage_R(10, 7) = 200
				CouleurLissage_G(10, 7) = 100
				CouleurLissage_B(10, 7) = 170
				CouleurLissage_R(10, 8) = 160
				CouleurLissage_G(10, 8) = 80
				CouleurLissage_B(10, 8) = 150
				CouleurLissage_R(10, 9) = 120
				CouleurLissage_G(10, 9) = 60
				CouleurLissage_B(10, 9) = 130
				CouleurLissage_R(10, 10) = 80
				CouleurLissage_G(10, 10) = 40
				CouleurLissage_B(10, 10) = 110

			' Below 10, the ramps start darker and end lighter. Row 9 begins at 255,230,255
			' instead of 255,240,250 and ends at 100,50,120. Row 8 begins at 255,215,255 and ends
			' at 120,60,130.
			Case 9
				CouleurLissage_R(9, 1) = 255
				CouleurLissage_G(9, 1) = 230
				CouleurLissage_B(9, 1) = 255
				CouleurLissage_R(9, 2) = 255
				CouleurLissage_G(9, 2) = 200
				CouleurLissage_B(9, 2) = 255
				CouleurLissage_R(9, 3) = 255
				CouleurLissage_G(9, 3) = 175
				CouleurLissage_B(9, 3) = 255
				CouleurLissage_R(9, 4) = 255
				CouleurLissage_G(9, 4) = 145
				CouleurLissage_B(9, 4) = 250
				CouleurLissage_R(9, 5) = 255
				CouleurLissage_G(9, 5) = 130
				CouleurLissage_B(9, 5) = 210
				' Red first falls below 255 at class 6, going straight to 220 and skipping the
				' 240,120,200 shade that every row from 10 to 20 passes through.
				CouleurLissage_R(9, 6) = 220
				CouleurLissage_G(9, 6) = 110
				CouleurLissage_B(9, 6) = 180
				CouleurLissage_R(9, 7) = 180
				CouleurLissage_G(9, 7) = 90
				CouleurLissage_B(9, 7) = 160
				CouleurLissage_R(9, 8) = 140
				CouleurLissage_G(9, 8) = 70
				CouleurLissage_B(9, 8) = 140
				CouleurLissage_R(9, 9) = 100
				CouleurLissage_G(9, 9) = 50
				CouleurLissage_B(9, 9) = 120

			' Row 8 is row 10 with its first and last classes removed, so class k here equals
			' class k + 1 of row 10. For example, class 1 here is row 10's class 2, 255,215,255.
			Case 8
				CouleurLissage_R(8, 1) = 255
				CouleurLissage_G(8, 1) = 215
				CouleurLissage_B(8, 1) = 255
				CouleurLissage_R(8, 2) = 255
				CouleurLissage_G(8, 2) = 190
				CouleurLissage_B(8, 2) = 250
				CouleurLissage_R(8, 3) = 255
				CouleurLissage_G(8, 3) = 160
				CouleurLissage_B(8, 3) = 250
				CouleurLissage_R(8, 4) = 255
				CouleurLissage_G(8, 4) = 140
				CouleurLissage_B(8, 4) = 220
				CouleurLissage_R(8, 5) = 240
				CouleurLissage_G(8, 5) = 120
				CouleurLissage_B(8, 5) = 200
				CouleurLissage_R(8, 6) = 200
				CouleurLissage_G(8, 6) = 100
				CouleurLissage_B(8, 6) = 170
				CouleurLissage_R(8, 7) = 160
				CouleurLissage_G(8, 7) = 80
				CouleurLissage_B(8, 7) = 150
				CouleurLissage_R(8, 8) = 120
				CouleurLissage_G(8, 8) = 60
				CouleurLissage_B(8, 8) = 130

			' Row 7 ends on the same 120,60,130 as row 8 but skips the 160 and 140 green steps
			' near the pale end.
			Case 7
				CouleurLissage_R(7, 1) = 255
				CouleurLissage_G(7, 1) = 215
				CouleurLissage_B(7, 1) = 255
				CouleurLissage_R(7, 2) = 255
				CouleurLissage_G(7, 2) = 190
				CouleurLissage_B(7, 2) = 250
				CouleurLissage_R(7, 3) = 255
				CouleurLissage_G(7, 3) = 145
				CouleurLissage_B(7, 3) = 250
				CouleurLissage_R(7, 4) = 255
				CouleurLissage_G(7, 4) = 130
				CouleurLissage_B(7, 4) = 210
				' Red drops by 55 in one step here, from 255 to 200, whereas row 8 passes through
				' 240 first.
				CouleurLissage_R(7, 5) = 200
				CouleurLissage_G(7, 5) = 100
				CouleurLissage_B(7, 5) = 170
				CouleurLissage_R(7, 6) = 160
				CouleurLissage_G(7, 6) = 80
				CouleurLissage_B(7, 6) = 150
				CouleurLissage_R(7, 7) = 120
				CouleurLissage_G(7, 7) = 60
				CouleurLissage_B(7, 7) = 130

			' Rows 6, 5 and 4 all end on 140,70,140, so with few classes the darkest class is
			' lighter than with many.
			Case 6
				CouleurLissage_R(6, 1) = 255
				CouleurLissage_G(6, 1) = 215
				CouleurLissage_B(6, 1) = 255
				CouleurLissage_R(6, 2) = 255
				CouleurLissage_G(6, 2) = 190
				CouleurLissage_B(6, 2) = 250
				CouleurLissage_R(6, 3) = 255
				CouleurLissage_G(6, 3) = 145
				CouleurLissage_B(6, 3) = 250
				' The first three classes repeat row 7. The row then reaches 140,70,140 in three
				' steps, through 240,120,200 and 180,90,160.
				CouleurLissage_R(6, 4) = 240
				CouleurLissage_G(6, 4) = 120
				CouleurLissage_B(6, 4) = 200
				CouleurLissage_R(6, 5) = 180
				CouleurLissage_G(6, 5) = 90
				CouleurLissage_B(6, 5) = 160
				CouleurLissage_R(6, 6) = 140
				CouleurLissage_G(6, 6) = 70
				CouleurLissage_B(6, 6) = 140

			' Row 5 starts at 255,200,255. Elsewhere this shade appears only at class 4 of rows 20
			' and 19 and at class 2 of row 9.
			Case 5
				CouleurLissage_R(5, 1) = 255
				CouleurLissage_G(5, 1) = 200
				CouleurLissage_B(5, 1) = 255
				CouleurLissage_R(5, 2) = 255
				CouleurLissage_G(5, 2) = 160
				CouleurLissage_B(5, 2) = 250
				CouleurLissage_R(5, 3) = 255
				CouleurLissage_G(5, 3) = 130
				CouleurLissage_B(5, 3) = 210
				CouleurLissage_R(5, 4) = 180
				CouleurLissage_G(5, 4) = 90
				CouleurLissage_B(5, 4) = 160
				CouleurLissage_R(5, 5) = 140
				CouleurLissage_G(5, 5) = 70
				CouleurLissage_B(5, 5) = 140

			' Row 4 starts at 255,190,250 and then falls steeply: red drops by 55 and then by 60
			' over its last two classes.
			Case 4
				CouleurLissage_R(4, 1) = 255
				CouleurLissage_G(4, 1) = 190
				CouleurLissage_B(4, 1) = 250
				CouleurLissage_R(4, 2) = 255
				CouleurLissage_G(4, 2) = 145
				CouleurLissage_B(4, 2) = 250
				' 200,100,170 is the same shade as class 13 of row 20.
				CouleurLissage_R(4, 3) = 200
				CouleurLissage_G(4, 3) = 100
				CouleurLissage_B(4, 3) = 170
				CouleurLissage_R(4, 4) = 140
				CouleurLissage_G(4, 4) = 70
				CouleurLissage_B(4, 4) = 140

			' Rows 3 and 2 both end on 160,80,150. The pale end moves from 255,175,255 in row 3 to
			' 255,145,250 in row 2.
			Case 3
				CouleurLissage_R(3, 1) = 255
				CouleurLissage_G(3, 1) = 175
				CouleurLissage_B(3, 1) = 255
				' The middle class 220,110,180 is the class 12 shade of row 20, so three classes
				' span 255,175,255 to 160,80,150.
				CouleurLissage_R(3, 2) = 220
				CouleurLissage_G(3, 2) = 110
				CouleurLissage_B(3, 2) = 180
				CouleurLissage_R(3, 3) = 160
				CouleurLissage_G(3, 3) = 80
				CouleurLissage_B(3, 3) = 150

			' The green of class 1 drops as the count shrinks below 10: it is 240 for every count
			' from 10 to 20, then 230 at 9, 215 at 6 to 8, 200 at 5, 190 at 4, 175 at 3 and 145
			' here.
			Case 2
				CouleurLissage_R(2, 1) = 255
				CouleurLissage_G(2, 1) = 145
				CouleurLissage_B(2, 1) = 250
				CouleurLissage_R(2, 2) = 160
				CouleurLissage_G(2, 2) = 80
				CouleurLissage_B(2, 2) = 150

			' With a single class, the only colour is the mid-ramp 240,120,200. This is the same
			' value as class 11 of row 20, and neither the palest nor the darkest shade of the
			' ramp.
			Case 1
				CouleurLissage_R(1, 1) = 240
				CouleurLissage_G(1, 1) = 120
				CouleurLissage_B(1, 1) = 200 'mauve

		End Select
	End Sub
	
End Module
