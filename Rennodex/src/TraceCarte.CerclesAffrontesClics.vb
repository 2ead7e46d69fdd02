' Draws the legend for the facing multiple-circle map and handles clicks on the circle, link and
' choropleth maps. The legend routine reads the slot controls in Panel7 and writes values back
' into them. It also fills LegendeCarteCercle and draws half circles and colour swatches on
' AffichageCarte. Left-click handlers find the circle or link near the click and write its
' identifier into fform1's title. Right-click handlers pass every unit under the click to
' AfficherDataClic, which shows the unit's statistics in the Panel49 popup and appends a
' tab-separated row to the clipboard. ClicSurBoutonCarto resets the form to the map-selection
' state, and FermerRightClic closes the popup.
Partial Module TraceCarte

	''' <summary>
	''' Lays out the legend from the form size. The title sits at 55% of the form width. Below it
	''' come six optional half-circle slots, then two colour swatches for the first two selected
	''' variables. TypeAffichage only sets the width of myPen: 0.3 for "MetaFile" and 1 for "Ecran",
	''' with any other value leaving the default.
	''' </summary>
	Private Sub C20e_CerclesAffrontesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)
		Dim d As Long
		Dim myFont, myFontStat As System.Drawing.Font
		Dim myPen As System.Drawing.Pen
		Dim aw As Long
		Dim PosY As Integer

		' Bold and regular fonts are 11 and 9 pixels in the single view, and 9 and 7 pixels when
		' YaAffichageMultiple is set.
		If Not YaAffichageMultiple Then
			d = 11
			aw = 9
		Else
			d = 9
			aw = 7
		End If

		myFont = New System.Drawing.Font("Arial", d, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)

		myFontStat = New System.Drawing.Font("Arial", aw, System.Drawing.FontStyle.Regular, GraphicsUnit.Pixel)
		myPen = New Pen(Color.White)
		Select Case TypeAffichage
			Case "MetaFile"
				myPen.Width = 0.3
			Case "Ecran"
				myPen.Width = 1
		End Select

		Dim Multiplicateur As Integer
		'dep par rapport au bord de la fenetre
		Dim DepX As Integer
		Dim DepY As Integer
		Dim DimX As Double
		Dim DimY As Double
		Dim DepXLeg, DepYLeg As Double

		' For a form 1000 pixels wide, Multiplicateur is 500, DimX is 20, DimY is about 13.3 and
		' DepXLeg is 550. In multiple display these are halved to 250, 10, about 6.7 and 275, and
		' DepYLeg drops to 2.
		Multiplicateur = fform1.Width * 0.5

		DepY = fform1.Height - 130
		DimX = Multiplicateur / 100 * 4
		DimY = DimX / 3 * 2

		DepXLeg = fform1.Width * 0.55
		DepYLeg = 15

		If YaAffichageMultiple Then
			Multiplicateur = Multiplicateur / 2
			DepY = DepY / 2
			DimX = DimX / 2
			DimY = DimY / 2
			DepXLeg = DepXLeg / 2
			DepYLeg = 2
		End If

		DepX = DepXLeg
		PosY = DepYLeg


		' Uses index VariableMaximorum - 1, so VariableMaximorum must be at least 1 and no larger
		' than the number of items selected in ListBox4.
		AffichageCarte.DrawString(fform1.ListBox4.SelectedItems(VariableMaximorum - 1), myFont, System.Drawing.Brushes.Black, DepX, PosY)

		If Not YaAffichageMultiple Then
			PosY = PosY + 20
		Else
			PosY = PosY + 10
		End If

		Dim NumCerclesVoulusSurCarte As Long
		Dim Q1, Diam1, mini As Double
		Dim TextSize1 As Object

		' Q1, the screen radius of the last circle in the array, fixes the shared vertical axis at
		' DepX + Q1. The value text is right-aligned on DepXVal. For example, with DepX 550, Q1 15
		' and a text width of 20, DepXVal is 550 + 30 + 2 + 20 = 602.
		NumCerclesVoulusSurCarte = UBound(CarteEnCerclesMultiples)

		Q1 = CarteEnCerclesMultiples(NumCerclesVoulusSurCarte).RayonCercleEcran(VariableMaximorum)

		Diam1 = CarteEnCerclesMultiples(NumCerclesVoulusSurCarte).ValeurStatCercle(VariableMaximorum)
		Diam1 = Math.Round(Diam1, 0)
		TextSize1 = AffichageCarte.MeasureString(RTrim(Str(Diam1)), myFontStat)

		' Variable 1 draws lower half circles and only needs a 10-pixel gap. Variable 2 draws
		' upper halves, so it first moves down by Q1 to make room above the first slot.
		Select Case VariableMaximorum
			Case 1
				PosY = PosY + 10
			Case 2
				PosY = PosY + Q1
			Case 3
		End Select

		Dim DepXVal As Integer
		DepXVal = DepX + Q1 * 2 + 2
		DepXVal = DepXVal + TextSize1.width

		'carre
		Dim idx, poscercle As Integer
		Dim idxcible As Long
		Dim nomvar, NomCercle As String
		Dim NumVarRecherchee, nomstat, listevaleurs, TypeAffichageCercleMultiple As String
		Dim ControleCercle As Object
		Dim RayonCercle As Double
		Dim NumCarteCerclesMultiples As Long
		Dim DemiDiamCerc, ori, demiori, demicercle As Integer
		Dim DiamCercle, orix, oriy As Integer

		idx = 0
		NomCercle = ""
		' Each of the six slots uses three consecutive Panel7 controls starting at idx = 3 *
		' idxcible. Control idx + 1 holds the circle number. Control idx receives the rounded
		' value, and its check state decides whether the slot is drawn. Control idx + 2 receives
		' the label.
		For idxcible = 0 To 5 Step 1
			Select Case idxcible
				Case 0
					idx = 0
				Case 1
					idx = 3
				Case 2
					idx = 6
				Case 3
					idx = 9
				Case 4
					idx = 12
				Case 5
					idx = 15
			End Select
			ControleCercle = fform1.Panel7.Controls(idx + 1)
			' Val returns 0 for a non-numeric value, which selects element 0 of
			' CarteEnCerclesMultiples.
			NumCarteCerclesMultiples = Val(ControleCercle.value)
			With CarteEnCerclesMultiples(NumCarteCerclesMultiples)
				ControleCercle = fform1.Panel7.Controls(idx)
				Diam1 = Math.Round(.ValeurStatCercle(VariableMaximorum), 0)
				ControleCercle.text = Diam1 'valeur abs
				ControleCercle = fform1.Panel7.Controls(idx + 2)
				NomCercle = .IdenCercle
				' The label becomes "Iden:Nom" when the circle has a name; the colon is turned
				' into a space before drawing.
				If .NomCercle <> "" Then NomCercle = NomCercle & ":" & .NomCercle
				ControleCercle.text = NomCercle
				' LegendeCarteCercle is filled for all six slots whether or not the slot is
				' checked.
				LegendeCarteCercle(idxcible).RayonCercleAI = .RayonCercleAI(VariableMaximorum)
				LegendeCarteCercle(idxcible).ValeurStatCercleSignee = Diam1 'valeur abs
				LegendeCarteCercle(idxcible).PositionCercle = NumCarteCerclesMultiples
				LegendeCarteCercle(idxcible).NomCercle = NomCercle
				RayonCercle = .RayonCercleEcran(VariableMaximorum)
				ControleCercle = fform1.Panel7.Controls(idx)
				'petits cercles
				If ControleCercle.checkstate = CheckState.Checked Then
					Select Case VariableMaximorum
						Case 1
							Dim dcercle As Double
							' The diameter is forced to be even so the half circle splits on a
							' whole pixel. For radius 7.3, DiamCercle rounds to 15, and 7.5
							' differs from its Integer rounding of 8, so the diameter becomes 16
							' and DemiDiamCerc becomes 8.
							DiamCercle = RayonCercle * 2
							dcercle = DiamCercle / 2
							demicercle = DiamCercle / 2
							If dcercle <> demicercle Then DiamCercle = DiamCercle + 1
							DemiDiamCerc = DiamCercle / 2
							PosY = PosY - DemiDiamCerc

							oriy = PosY
							' Subtracting the half diameter from DepX + Q1 centres every slot's
							' circle on the same vertical line, whatever its size.
							orix = DepX - DemiDiamCerc + Q1
							' Any exception from drawing the pie is ignored, and the slot's value
							' and label are still written.
							Try
								AffichageCarte.FillPie(Brushes.Black, orix, oriy, DiamCercle, DiamCercle, 0, 180)
								AffichageCarte.DrawArc(Pens.White, orix, oriy, DiamCercle, DiamCercle, 0, 180)
							Catch ex As Exception
							End Try
						Case 2
							Dim dcercle As Double
							DiamCercle = RayonCercle * 2
							dcercle = DiamCercle / 2
							demicercle = DiamCercle / 2
							If dcercle <> demicercle Then DiamCercle = DiamCercle + 1
							DemiDiamCerc = DiamCercle / 2
							PosY = PosY - DemiDiamCerc

							oriy = PosY
							orix = DepX - DemiDiamCerc + Q1
							Try
								AffichageCarte.FillPie(Brushes.Black, orix, oriy, DiamCercle, DiamCercle, 180, 180)
								AffichageCarte.DrawArc(Pens.White, orix, oriy, DiamCercle, DiamCercle, 180, 180)
							Catch ex As Exception
							End Try
					End Select
					If ControleCercle.checkstate = CheckState.Checked Then
						TextSize1 = AffichageCarte.MeasureString(RTrim(Str(Diam1)), myFontStat)
						Dim RX As Integer
						' RX right-aligns the value so that it ends at DepXVal; the bracketed
						' label starts just after it.
						RX = DepXVal - TextSize1.width
						Select Case VariableMaximorum
							Case 1
								listevaleurs = Str(Diam1)
								' For variable 1 the text sits at 1.2 half-diameters below the box
								' top, beside the lower half. It then advances by the full
								' diameter plus 2.
								AffichageCarte.DrawString(listevaleurs, myFontStat, System.Drawing.Brushes.Black, RX, PosY + DemiDiamCerc * 1.2)
								NomCercle = Replace(NomCercle, ":", " ")
								listevaleurs = " [" & NomCercle & "]"
								AffichageCarte.DrawString(listevaleurs, myFontStat, System.Drawing.Brushes.Black, DepXVal + 2, PosY + DemiDiamCerc * 1.2)
								PosY = PosY + DiamCercle + 2
							Case 2
								listevaleurs = Str(Diam1)
								' For variable 2 the text sits at 0.3 half-diameters, beside the
								' upper half, and the next slot starts 0.9 diameters plus 2 lower.
								AffichageCarte.DrawString(listevaleurs, myFontStat, System.Drawing.Brushes.Black, RX, PosY + DemiDiamCerc * 0.3)
								NomCercle = Replace(NomCercle, ":", " ")
								listevaleurs = " [" & NomCercle & "]"
								AffichageCarte.DrawString(listevaleurs, myFontStat, System.Drawing.Brushes.Black, DepXVal + 2, PosY + DemiDiamCerc * 0.3)
								PosY = PosY + DiamCercle * 0.9 + 2
						End Select
					End If
				End If
			End With
		Next

		fform1.Panel7.Show()

		'carres
		DimX = Multiplicateur / 100 * 4
		DimY = DimX / 5 * 2
		Dim h1, h2, h3, tailletexte As Double
		Dim DepXT As Integer
		Dim nom As Long

		h1 = DimY * 0.5
		h2 = DimY * 0.7

		DepXT = DepX + DimX * 1.2

		' Draws one swatch each for the first two items selected in ListBox4, filled with
		' PinceauxChoro(1) and (2), so at least two items must be selected. The label is drawn
		' before PosY advances by h1, which places it next to the rectangle below.
		For nom = 1 To 2 Step 1
			PosY = PosY + h2
			nomstat = fform1.ListBox4.SelectedItems(nom - 1)
			AffichageCarte.DrawString(nomstat, myFontStat, System.Drawing.Brushes.Black, DepXT, PosY + (DimY - 5) + 1)

			PosY = PosY + h1

			Select Case nom
				Case 1
					AffichageCarte.FillRectangle(PinceauxChoro(1), New System.Drawing.Rectangle(DepX, PosY, DimX, DimY))
				Case 2

					AffichageCarte.FillRectangle(PinceauxChoro(2), New System.Drawing.Rectangle(DepX, PosY, DimX, DimY))
			End Select
			AffichageCarte.DrawRectangle(Pens.Black, New System.Drawing.Rectangle(DepX, PosY, DimX, DimY))

			PosY = PosY + h2
		Next

		' Only the objects created here are disposed; the stock Brushes and Pens are left alone.
		myFont.Dispose()
		myFontStat.Dispose()
		myPen.Dispose()

	End Sub
	''' <summary>
	''' Hit-tests a square of ±3 pixels around each circle centre, from index 1 to UBound. The first
	''' match sets the form title and exits. If nothing matches, the title resets to "Rennodex", and
	''' a Nothing array leaves it unchanged.
	''' </summary>
	Private Sub ClicSurCarteCercleMultiple(ByVal PointClic As PointF)
		Dim i, NumCerclesVoulusSurCarte, NumVar As Long
		Dim mes As String
		Dim ValeurCercleNorm As Double
		Dim TolereMarge As Long

		If CarteEnCerclesMultiples IsNot Nothing Then
			NumCerclesVoulusSurCarte = UBound(CarteEnCerclesMultiples)

			TolereMarge = 3
			For i = 1 To NumCerclesVoulusSurCarte Step 1
				With CarteEnCerclesMultiples(i)
					If PointClic.X - TolereMarge <= .CoordCercleEcran.X And PointClic.X + TolereMarge >= .CoordCercleEcran.X And PointClic.Y - TolereMarge <= .CoordCercleEcran.Y And PointClic.Y + TolereMarge >= .CoordCercleEcran.Y Then
						mes = .IdenCercle
						If .NomCercle <> "" Then mes = mes & " " & .NomCercle

						' In multiple display the title shows only the identifier and name.
						If YaAffichageMultiple Then
						Else
							mes = mes & " [" & RechercheResource("R470") & " = "
							' NumVar is still 0 at this point, so this check reads element 0. If
							' that value is not the -1E+99 value, the figure shown is
							' EffectifTotal rounded to one decimal.
							ValeurCercleNorm = Math.Round(.ValeurStatCercle(NumVar), 2) '-1E+99
							If ValeurCercleNorm = -1E+99 Then
								mes = mes & RechercheResource("R215") & "]"
							Else
								ValeurCercleNorm = Math.Round(.EffectifTotal, 1)
								mes = mes & Str(ValeurCercleNorm) & "] "
							End If
							Dim mesvariable As String
							Dim mespourcent As Double
							' Each selected variable shows its value and its share of
							' EffectifTotal. For example, 25 out of 200 gives 12.5, and Mid drops
							' the leading space that Str adds to non-negative numbers, giving
							' "{12.5%}".
							For NumVar = 1 To nVarEnCerclesMultiples Step 1
								mesvariable = fform1.ListBox4.SelectedItems(NumVar - 1)
								mes = mes & " [" & mesvariable & "="
								ValeurCercleNorm = Math.Round(.ValeurStatCercle(NumVar), 2)
								If ValeurCercleNorm = -1E+99 Then
									mes = mes & RechercheResource("R215") & "]"
								Else
									mespourcent = Math.Round((ValeurCercleNorm / .EffectifTotal) * 100, 1)
									mes = mes & Str(ValeurCercleNorm) & " {" & Mid(Str(mespourcent), 2) & "%}] "
								End If
							Next
						End If
						fform1.Text = mes
						Exit Sub
					End If
				End With
			Next
			fform1.Text = "Rennodex"
		End If

	End Sub
	''' <summary>
	''' Leaves any exploration, graph or triangle-diagram mode and clears the dialogs and the
	''' current map type. If ACP was active, it redraws the map types when ListBox1 has a selection.
	''' Otherwise it clears both selections. It then re-shows the map-selection controls, closes the
	''' popup and relists the variables.
	''' </summary>
	Public Sub ClicSurBoutonCarto()
		ExploFermerFenetres()
		YaExplo = False
		YaExplo = False
		YaGraphBivarExplo = False
		Form3.Hide()
		YaDiagTriExplo = False
		Form4.Hide()
		DialoguesEffacerTout()
		TypeCarteEnCours = ""
		fform1.GroupBox24.Hide()
		ControleBoutonPresser = 1
		If YaACP Then
			YaACP = False
			If fform1.ListBox1.SelectedItem <> Nothing Then AfficherTypesCartes()
		Else
			fform1.ListBox1.ClearSelected()
			fform1.ListBox4.ClearSelected()
		End If
		fform1.GroupBox9.Show()
		fform1.ListBox1.Show()
		fform1.Label1.Show()
		fform1.Panel1.Controls.Clear()
		fform1.CheckBox18.Checked = False
		fform1.Button1.Enabled = False
		fform1.Button8.Enabled = True
		fform1.Button12.Enabled = True
		YaExplo = False
		FermerRightClic()
		StatListerVariables()
	End Sub

	''' <summary>
	''' Uses the same ±3 pixel test against the first screen coordinate of each unit in layer
	''' CalqueCarteCercle. The first match shows Iden and Stat.Nom in the title; otherwise the title
	''' resets.
	''' </summary>
	Private Sub ClicSurCarteLiens(ByVal PointClic As PointF)
		Dim NumLiens As Long
		Dim idx As Long
		Dim mes As String
		Dim TolereMarge As Long

		NumLiens = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
		TolereMarge = 3
		For idx = 1 To NumLiens Step 1
			With FondAI(CalqueCarteCercle).DataCalque(idx)
				If PointClic.X - TolereMarge <= .CoordEcran(1).X And PointClic.X + TolereMarge >= .CoordEcran(1).X And PointClic.Y - TolereMarge <= .CoordEcran(1).Y And PointClic.Y + TolereMarge >= .CoordEcran(1).Y Then
					mes = .Iden
					If .Stat.Nom <> "" Then mes = mes & " " & .Stat.Nom
					fform1.Text = mes
					Exit Sub
				End If
			End With
		Next
		fform1.Text = "Rennodex"
	End Sub

	''' <summary>
	''' Builds a GraphicsPath and Region for each polygon with at least three points and tests
	''' whether they contain the click. Every containing polygon triggers AfficherDataClic, not only
	''' the first. A later match with an empty name reuses the previous name.
	''' </summary>
	Private Sub RightClicSurCarteChoro(ByVal PointClic As PointF)

		Dim IdenVar As String
		Dim taille, numvarstat, idx As Long
		Dim IdenChoro, NomChoro As String
		Dim trouve As Boolean

		taille = UBound(CarteChoro)
		numvarstat = NumVarSelectCouleur
		IdenVar = NomVarStatSansType(numvarstat)
		IdenChoro = ""
		NomChoro = ""
		For idx = 1 To taille Step 1
			With CarteChoro(idx)
				If .NumCoordAI >= 3 Then
					Dim GraphicsPath1 As New Drawing2D.GraphicsPath
					GraphicsPath1.AddPolygon(.CoordChoroEcran)
					Dim Region1 As New Region(GraphicsPath1)
					If Region1.IsVisible(PointClic) Then
						IdenChoro = .IdenChoro
						If .NomChoro <> "" Then NomChoro = .NomChoro
						AfficherDataClic(PointClic, IdenChoro, NomChoro, "")
					End If
					GraphicsPath1.Dispose()
					Region1.Dispose()
				End If
			End With
		Next

	End Sub

	''' <summary>
	''' Looks up the first TabloStat row whose Iden matches and formats each variable's value. It
	''' adds a tab-separated row to the clipboard, then fills ListBox9 with aligned "name :value"
	''' lines and opens Panel49 at the click. Any exception makes it beep instead.
	''' </summary>
	Private Sub AfficherDataClic(ByVal PointClic As PointF, ByVal IdenClic As String, ByVal NomClic As String, ByVal NomVarCouleur As String)
		Dim okVar As Boolean
		Dim idx, idxligne, numstat As Long
		Dim mes, NomVar, valcopy, mesresultat As String
		Dim valstat, valstat2 As String
		Dim posunit, longueur, posPoint As Long
		Dim idxdia, affichable, LonMaxi, diff, idespace, nbespace As Long
		Dim formatvariable, nomvariable, formatvariablepresso As String
		Dim ValSortie(NumVarStat) As String
		Dim IdenVar(NumVarStat) As String
		Dim chainevaleurs, chainevaleurspresso As String


		Try

			fform1.ListBox9.Items.Clear()

			fform1.ListBox9.Items.Add(IdenClic)
			If NomClic <> "" Then fform1.ListBox9.Items.Add(NomClic)
			' idespace starts at 0 and stays there when no row matches, which hides the popup and
			' returns.
			For idxligne = 1 To NumLignesFichierStat
				If TabloStat(idxligne).Iden = IdenClic Then
					idespace = idxligne
					Exit For
				End If
			Next
			If idespace <= 0 Then
				fform1.Panel49.Hide()
				Return
			End If

			Dim PointSeparateur As Long
			Dim pok

			mes = ""

			pok = False
			Dim TypeStatVar As String

			For numstat = 1 To NumVarStat Step 1
				TypeStatVar = TypeStat(numstat)

				NomVar = NomVarStatSansType(numstat)
				IdenVar(numstat) = NomVar
				valstat = TabloStat(idespace).ValeurStat(numstat)
				valstat2 = TabloStat(idespace).ValeurStat(numstat)
				Dim ValeurNorm As Double

				'controle de valeures aberrantes et formatage 
				okVariableNom = False
				' Variables for which RechercheVariableNom returns True keep their raw stored
				' text.
				okVariableNom = RechercheVariableNom(UCase(NomVar))
				If okVariableNom = False Then
					' A value containing "-1E+99" is shown as "X".
					If InStr(1, valstat, "-1E+99") > 0 Then
						valstat = "X"
					Else

						If TypeStat(numstat) = "TypeRapport" Then
							ValeurNorm = Val(valstat)
							Dim posunittaille As Long
							' Ratio variables whose upper-cased name contains "DENSI" or "DICHT"
							' have their value passed through Math.Exp before formatting.
							posunittaille = InStr(1, UCase(NomVarStat(numstat)), "DENSI")
							If posunittaille = 0 Then posunittaille = InStr(1, UCase(NomVarStat(numstat)), "DICHT")
							If posunittaille > 0 Then
								Try
									ValeurNorm = Val(valstat)
									ValeurNorm = Math.Exp(ValeurNorm)
									valstat = ValeurNorm.ToString
								Catch ex As Exception
								End Try
							End If
						End If

						' Commas become points so Val can parse the value, which is then rounded
						' to two decimals. Str adds a leading space for non-negative numbers. A
						' ratio without a point gets ".00", and a single decimal digit gets a
						' trailing "0", so 3.5 becomes " 3.50".
						valstat = Replace(valstat, ",", ".")
						ValeurNorm = Val(valstat)
						ValeurNorm = Math.Round(ValeurNorm, 2)
						valstat = Str(ValeurNorm)
						PointSeparateur = InStr(1, valstat, ".")
						If PointSeparateur = 0 Then
							If TypeStat(numstat) = "TypeRapport" Then
								valstat = valstat & ".00"
							Else
								valstat = valstat
							End If
						End If
						If Len(valstat) = PointSeparateur + 1 Then valstat = valstat & "0"
						If Len(valstat) = PointSeparateur + 2 Then valstat = valstat
					End If
				End If

				' Nominal variables display the untouched stored text unless the value became "X".
				If TypeStatVar = "TypeNominal" And valstat <> "X" Then
					ValSortie(numstat) = valstat2
				Else
					ValSortie(numstat) = valstat
				End If

			Next


			' The header row is copied only when the clipboard holds no text, so repeated
			' right-clicks build one table with a single header.
			Dim Chaine As String
			Chaine = "Iden"
			If NomClic <> "" Then
				Chaine = Chaine & vbTab & RechercheResource("R590")
			End If
			For numstat = 1 To NumVarStat Step 1
				Chaine = Chaine & vbTab & IdenVar(numstat)
			Next
			If Not Clipboard.ContainsText Then
				Clipboard.SetText((Chaine))
				Chaine = ""
			End If

			Chaine = IdenClic
			Dim ChaineNum As String
			If NomClic <> "" Then Chaine = Chaine & vbTab & NomClic
			For numstat = 1 To NumVarStat Step 1
				' Only the first point in each value is turned into a comma in the clipboard row;
				' the popup keeps points.
				ChaineNum = Replace(ValSortie(numstat), ".", ",", 1, 1)
				Chaine = Chaine & vbTab & ChaineNum
			Next
			Chaine = Clipboard.GetText + vbCrLf + Chaine
			Clipboard.SetText((Chaine))

			Dim LongueurMax, longueurmaxaffichee, longuedif, longueurvaleur As Long

			LongueurMax = 0

			' Width is set by the longest non-nominal value plus one. Because 33 - LongueurMax
			' equals LongueurMax only at 16.5, the first Case branch below never matches.
			For numstat = 1 To NumVarStat Step 1
				If Len(ValSortie(numstat)) > LongueurMax And TypeStat(numstat) <> "TypeNominal" Then
					LongueurMax = Len(ValSortie(numstat))
				End If
			Next

			LongueurMax = LongueurMax + 1
			longueurmaxaffichee = 33 - LongueurMax

			Dim longuefiche, longueur1 As Integer

			' Names are cut or padded to 18 characters so the ":" column lines up.
			For numstat = 1 To NumVarStat Step 1
				IdenVar(numstat) = Mid(IdenVar(numstat), 1, 18)
				longuefiche = Len(IdenVar(numstat))
				longuefiche = 18 - longuefiche
				If longuefiche > 0 Then
					IdenVar(numstat) = IdenVar(numstat) & StrDup(longuefiche, " ")
				End If
			Next

			For numstat = 1 To NumVarStat Step 1
				valcopy = ValSortie(numstat)
				longueur = Len(valcopy)
				' If the longest value is 7, LongueurMax is 8 and the limit is 25, so a
				' 4-character value gets 3 leading spaces and is right-aligned. When LongueurMax
				' is 17 or more, values are instead cut to LongueurMax characters. Longer nominal
				' values get no padding because the loop count goes negative.
				Select Case LongueurMax
					Case Is = longueurmaxaffichee
					Case Is > longueurmaxaffichee
						valcopy = Mid(valcopy, 1, LongueurMax)
					Case Is < longueurmaxaffichee
						For x = 1 To (LongueurMax - longueur - 1) Step 1
							valcopy = " " & valcopy
						Next
				End Select
				ValSortie(numstat) = valcopy
			Next


			Dim ChainePartieAEcrire As String
			For numstat = 1 To NumVarStat Step 1

				fform1.ListBox9.Items.Add(IdenVar(numstat) & " :" & ValSortie(numstat))

			Next


			fform1.ListBox9.Show()
			fform1.Button86.Show()
			' The popup's top-left corner is placed at the click point in form coordinates.
			fform1.Panel49.Top = PointClic.Y
			fform1.Panel49.Left = PointClic.X
			fform1.Panel49.Show()
			fform1.Panel49.BringToFront()
		Catch ex As Exception
			Beep()
		End Try

	End Sub

	Public Sub FermerRightClic()

		fform1.ListBox9.Hide()
		fform1.Button86.Hide()
		fform1.Panel49.Hide()

	End Sub

	''' <summary>
	''' Exits when UBound is 0. Otherwise every circle within ±3 pixels opens the popup. NomCercle
	''' may still be Nothing or hold an earlier circle's name, and VB's string comparison treats
	''' Nothing as an empty name in AfficherDataClic.
	''' </summary>
	Private Sub RightClicSurCarteCercle(ByVal PointClic As PointF)
		Dim NumCerclesVoulusSurCarte As Long
		NumCerclesVoulusSurCarte = 0
		Dim Trouve As Boolean
		NumCerclesVoulusSurCarte = UBound(CarteEnCercles)
		If NumCerclesVoulusSurCarte = 0 Then
			Exit Sub
		End If
		Dim idx, TolereMarge As Long
		Dim IdenCercle, NomCercle As String
		TolereMarge = 3
		For idx = 1 To NumCerclesVoulusSurCarte Step 1
			With CarteEnCercles(idx)
				If PointClic.X - TolereMarge <= .CoordCercleEcran.X And PointClic.X + TolereMarge >= .CoordCercleEcran.X And PointClic.Y - TolereMarge <= .CoordCercleEcran.Y And PointClic.Y + TolereMarge >= .CoordCercleEcran.Y Then
					IdenCercle = .IdenCercle
					If .NomCercle <> "" Then NomCercle = .NomCercle
					AfficherDataClic(PointClic, IdenCercle, NomCercle, "")
				End If
			End With
		Next
	End Sub

	''' <summary>
	''' Same as RightClicSurCarteCercle, but applied to CarteEnCerclesMultiples.
	''' </summary>
	Private Sub RightClicSurCarteCercleMultiple(ByVal PointClic As PointF)
		Dim NumCerclesVoulusSurCarte As Long
		NumCerclesVoulusSurCarte = 0
		Dim Trouve As Boolean
		NumCerclesVoulusSurCarte = UBound(CarteEnCerclesMultiples)
		If NumCerclesVoulusSurCarte = 0 Then
			Exit Sub
		End If
		Dim idx, TolereMarge As Long
		Dim IdenCercle, NomCercle As String
		TolereMarge = 3
		For idx = 1 To NumCerclesVoulusSurCarte Step 1
			With CarteEnCerclesMultiples(idx)
				If PointClic.X - TolereMarge <= .CoordCercleEcran.X And PointClic.X + TolereMarge >= .CoordCercleEcran.X And PointClic.Y - TolereMarge <= .CoordCercleEcran.Y And PointClic.Y + TolereMarge >= .CoordCercleEcran.Y Then
					IdenCercle = .IdenCercle
					If .NomCercle <> "" Then NomCercle = .NomCercle
					AfficherDataClic(PointClic, IdenCercle, NomCercle, "")
				End If
			End With
		Next
	End Sub

End Module
