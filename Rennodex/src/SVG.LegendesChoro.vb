' Writes the choropleth legend of a single map into the SVG stream FileStreamAI as one Inkscape
' layer group. The two top routines share the same header and the same title placement to the
' right of all layers. Each then walks a y cursor down the legend and hands every box to its
' matching box routine, which draws a filled rectangle and its label. The ratio variant also
' writes the class bounds, a box for class 0 and an optional spatial autocorrelation table. Both
' routines end by storing the legend's final position in LegendeLastXPost and LegendeLastYPost,
' and y values go through RetournerCoordYSVG only when written.
Imports System.IO

Partial Module SVG


#Region "Elaboration des fichiers vectoriels SVG"

	''' <summary>
	''' Legend for a classed variable. Classes are drawn from Nclas down to 1, each 20 units below
	''' the previous one. They are followed by the lowest bound, an optional class 0 box and an
	''' optional autocorrelation table.
	''' </summary>
	Private Sub C1b_ChoroRapportSVGLegende()

		'NE FONCTIONNE QU'EN CARTO SIMPLE



		Dim Titre As String = NomVarStatSansType(NumVarSelectCouleur)
		Dim ChoroEnCours As String = RechercheResource("R240") & " " & Titre
		'RechercheResource("R240") :"SUR LA VARIABLE"

		FileStreamAI.WriteLine("<g")
		' The group opened here stays open until the closing </g> at the end of the routine, so
		' every box and text written in between belongs to this layer.
		FileStreamAI.WriteLine("inkscape:Label=""" & ChoroEnCours & """")
		FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
		FileStreamAI.WriteLine("id=""" & ChoroEnCours & """>")

		'Titre
		Dim XX As Double
		Dim YY As Double
		Dim Texte As String
		' The title sits 20 units right of the rightmost layer. The boxes start from
		' XmaxTousCalques itself because the box routine adds its own 20 offset.
		XX = Math.Round(XmaxTousCalques + 20, 4)
		YY = Math.Round(YmaxTousCalques, 4)
		YY = RetournerCoordYSVG(YY)
		Texte = NomDiscret & " " & Titre
		TexteSVGEcrire(XX, YY, Texte, FileStreamAI, 10)

		Dim k As Long
		Dim Borne As String
		Dim BorneValeur As Double
		Dim CouleurCaisson As String
		Dim Note As String
		Dim XXdebut As Double
		Dim YYdebut As Double
		'Création des couleurs des cases de la légende et legne de légende
		XXdebut = Math.Round(XmaxTousCalques, 4)	'les XX sont situés à droite
		YYdebut = Math.Round(YmaxTousCalques, 4)	'y a un decalage de 10 pixels entre chaque légende

		Dim i As Integer
		Dim PosDensite As Long
		' Descending order puts the highest class at the top. Each box is labelled with its upper
		' bound Born(k), while class k spans Born(k-1) to Born(k), so Born needs Nclas+1 bounds
		' indexed from 0.
		For k = Nclas To 1 Step -1
			CouleurCaisson = PinceauxChoroPost(k)

			' The class statistics go into the rectangle's id attribute through the box routine,
			' not into visible text. Str puts a leading space before non-negative numbers, e.g.
			' class 3 gives "n° 3".
			Note = "[" & RechercheResource("R245") & " n°" & Str(k) & "] "
			Note = Note & "[min :" & Str(Math.Round(Born(k - 1), 4)) & "]"
			Note = Note & "[max :" & Str(Math.Round(Born(k), 4)) & "] "
			Note = Note & "[" & RechercheResource("R246") & " :" & Str(Effectifs(k)) & "] "
			Note = Note & "[" & RechercheResource("R247") & " :" & Str(Math.Round(Moyennes(k), 2)) & "] "
			Note = Note & "[" & RechercheResource("R248") & " :" & Str(Math.Round(EcartTypes(k), 2)) & "]"

			' When the selected list entry, upper-cased, contains DENSI or DICHT, bounds are
			' treated as logarithms and shown on the original scale, e.g. a stored 2.302585 is
			' labelled 10.
			PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
			If PosDensite = 0 Then
				PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
			End If
			If PosDensite > 0 Then
				Try
					BorneValeur = Math.Exp(Born(k))
				Catch ex As Exception

				End Try
			Else
				'et pas If ChkLogDensiteString = "1" Then car sinon la bare de défilement laisse un ecart dans l'affichage
				BorneValeur = Born(k)
			End If
			' The visible label is rounded to 2 decimals, whereas the bounds in the id keep 4.
			Borne = Str(Math.Round(BorneValeur, 2))

			C1c_ChoroRapportSVGLegendeCaisson(XXdebut, YYdebut, Borne, Note, CouleurCaisson)

			' A step of 20 with boxes 15 high leaves 5 units between boxes.
			YYdebut = YYdebut - 20	'Ecart entre XX points avec 5 de plus
		Next

		'dessiner le point blanc néga
		PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
		If PosDensite = 0 Then
			PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
		End If
		If PosDensite > 0 Then
			Try
				BorneValeur = Math.Exp(Born(0))
			Catch ex As Exception

			End Try

		Else	'et pas If ChkLogDensiteString = "1" Then car la bare de défilement laisse un ecart dans l'affichage
			BorneValeur = Born(0)
		End If
		Borne = Str(Math.Round(BorneValeur, 2))

		' After the loop YYdebut already points at the next slot. Born(0) therefore lands at x+55,
		' y-23 of that slot, which is 3 units below the bottom edge of the last box.
		XX = XXdebut + 55
		YY = YYdebut - 25 + 2
		YY = RetournerCoordYSVG(YY)
		TexteSVGEcrire(XX, YY, Borne, FileStreamAI, 8)

		' A non-empty class 0 gets a box of colour 0 in the slot below the last class. Its visible
		' text equals R221, so the box routine moves that text 12 down instead of 2 up; the
		' bracketed form becomes the id.
		If Effectifs(0) > 0 Then
			CouleurCaisson = PinceauxChoroPost(0)
			Note = RechercheResource("R221")
			Borne = "[" & Note & "]"
			C1c_ChoroRapportSVGLegendeCaisson(XXdebut, YYdebut, Note, Borne, CouleurCaisson)
		End If

		'Autocorrélation spatiale si Choro+Cercles
		Dim AutoCorrRect As Rectangle
		'valable uniquement si typeCarte = StatChoroCercle et si Densité pour K.......
		If (TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport" _
			Or TypeCarteEnCours = "Choro_VariableRapport") _
			AndAlso (OrdreVoisinageEnCours > 0 And Fform1.CheckBox19.Checked) Then
			' And binds tighter than Or, so the table is drawn for a TypeRapport variable on a
			' Choro+Cercles map or for any Choro_VariableRapport map. In both cases an order must
			' be set and CheckBox19 checked. It starts 23 below the current slot, and 20 further
			' down when the class 0 box took that slot.
			YY = YYdebut - 25 + 2
			If Effectifs(0) > 0 Then YY = YY - 20
			AutoCorrRect.Y = Math.Round(YY - 10)
			AutoCorrRect.X = Math.Round(XXdebut + 20)
			' The frame is 105 by 135. Its path runs from Y down to Y - Height, and each corner is
			' flipped like the legend boxes.
			AutoCorrRect.Width = 105
			AutoCorrRect.Height = 135
			'
			Note = "<path" & vbCrLf
			Note = Note & "style=""fill:#FFFFFF;"
			Note = Note & "fill-rule:evenodd;"
			Note = Note & "stroke:#000000;"
			Note = Note & "stroke-width:0.25px;"
			Note = Note & "stroke-linecap:butt;"
			Note = Note & "stroke-linejoin:miter;"
			Note = Note & "stroke-opacity:1"""
			FileStreamAI.WriteLine(Note)
			Note = "d="""
			Note = Note & "M " & Str(Math.Round(AutoCorrRect.X, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(AutoCorrRect.Y, 1))) & " "
			Note = Note & Str(Math.Round(AutoCorrRect.X + AutoCorrRect.Width, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(AutoCorrRect.Y, 1))) & " "
			Note = Note & Str(Math.Round(AutoCorrRect.X + AutoCorrRect.Width, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(AutoCorrRect.Y - AutoCorrRect.Height, 1))) & " "
			Note = Note & Str(Math.Round(AutoCorrRect.X, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(AutoCorrRect.Y - AutoCorrRect.Height, 1))) & " "
			Note = Note & "L " & Str(Math.Round(AutoCorrRect.X, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(AutoCorrRect.Y, 1))) & " "
			Note = Note & "z """
			Note = Note & " />"
			FileStreamAI.WriteLine(Note)
			' The heading and the two column titles are stacked 20, 9 and 10 units down, each 3
			' units right of the frame's left edge.
			YY = YY - 20
			Note = RechercheResource("R218")
			'RechercheResource("R218") :"AUTOCORRELATION SPATIALE"
			TexteSVGEcrire(XXdebut + 23, RetournerCoordYSVG(YY), Note, FileStreamAI, 8)
			YY = YY - 9
			Note = RechercheResource("R220")
			'RechercheResource("R220") :"avec Moran"
			TexteSVGEcrire(XXdebut + 23, RetournerCoordYSVG(YY), Note, FileStreamAI, 8)
			YY = YY - 10
			Note = RechercheResource("R219")
			'RechercheResource("R219") :"avec Geary"
			TexteSVGEcrire(XXdebut + 23, RetournerCoordYSVG(YY), Note, FileStreamAI, 8)
			' One row per order, 10 units apart, holding the order, the Moran value and the Geary
			' value. For example, order 3 with 0.45 and 0.82 gives "   3", 7 spaces, "0.45", 10
			' spaces, "0.82 ".
			For i = 1 To OrdreVoisinageEnCours
				YY = YY - 10
				Dim TexteOrdre As String = Format(CDbl(i), "##")
				If i < 10 Then TexteOrdre = "   " & TexteOrdre Else TexteOrdre = " " & TexteOrdre
				Dim AutoMoran As Double = AutoCorrMoran(i)
				Dim TexteMoran, EspacesMoran As String
				' -1.0E+99 and NaN both print as xxxx. Format follows the current culture, hence
				' the test for both 0.00 and 0,00; an exact zero gets one extra leading space.
				If (AutoMoran <> -1.0E+99) And Not Double.IsNaN(AutoMoran) Then
					TexteMoran = Format(AutoMoran, "##0.00")
					If TexteMoran = "0.00" Or TexteMoran = "0,00" Then TexteMoran = " " & TexteMoran
				Else
					TexteMoran = "xxxx  "
				End If
				' Negative values get one space fewer so their minus sign fills it. NaN fails both
				' tests and so gets the shorter gap.
				If (AutoMoran >= 0.0 Or AutoMoran = -1.0E+99) Then
					EspacesMoran = "       "
				Else
					EspacesMoran = "      "
				End If
				Dim AutoGeary As Double = AutoCorrGeary(i)
				Dim TexteGeary, EspacesGeary As String
				If (AutoGeary <> -1.0E+99) And Not Double.IsNaN(AutoGeary) Then
					TexteGeary = Format(AutoGeary, "##0.00")
					TexteGeary = TexteGeary & " "
				Else
					TexteGeary = "xxxx"
				End If
				' The same rule applies to the Geary column, with 10 or 9 spaces.
				If (AutoGeary >= 0.0 Or AutoGeary = -1.0E+99) Then
					EspacesGeary = "          "
				Else
					EspacesGeary = "         "
				End If
				Note = TexteOrdre & EspacesMoran & TexteMoran & EspacesGeary & TexteGeary
				TexteSVGEcrire(XXdebut + 23, RetournerCoordYSVG(YY), Note, FileStreamAI, 8)
			Next
		End If
		'fin autocorrélation

		FileStreamAI.WriteLine("</g>")

		LegendeLastXPost = XXdebut
		If (TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport") _
			Or (TypeCarteEnCours = "Choro_VariableRapport") Then
			' When the table was drawn, the stored y is the last row's y plus 40. Otherwise it is
			' the next free slot plus 5. This test repeats the table's condition with explicit
			' parentheses.
			If OrdreVoisinageEnCours > 0 And Fform1.CheckBox19.Checked Then LegendeLastYPost = YY + 40 Else LegendeLastYPost = YYdebut + 5
		Else
			LegendeLastYPost = YYdebut + 5
		End If


	End Sub
	''' <summary>
	''' Legend for a nominal variable: one box per modality accepted by IsFiltrer, 13 units apart,
	''' plus an optional box for class 0.
	''' </summary>
	Private Sub C2b_ChoroNominaleSVGLegende()

		'NE FONCTIONNE QU'EN CARTO SIMPLE

		Dim Titre As String = NomVarStatSansType(NumVarSelectCouleur)
		Dim ChoroEnCours As String = ""
		ChoroEnCours = RechercheResource("R240") & " " & Titre
		'RechercheResource("R240") :"SUR LA VARIABLE"

		FileStreamAI.WriteLine("<g")
		FileStreamAI.WriteLine("inkscape:Label=""" & ChoroEnCours & """")
		FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
		FileStreamAI.WriteLine("id=""" & ChoroEnCours & """>")

		'Titre
		Dim XX As Double
		Dim YY As Double
		Dim Texte As String
		XX = Math.Round(XmaxTousCalques + 20, 4)
		YY = Math.Round(YmaxTousCalques, 4)
		YY = RetournerCoordYSVG(YY)
		Texte = NomDiscret & " " & Titre
		TexteSVGEcrire(XX, YY, Texte, FileStreamAI, 10)

		Dim k As Long
		Dim Borne As String
		Dim CouleurCaisson As String
		Dim XXdebut As Double
		Dim YYdebut As Double
		'Création des couleurs des cases de la légende et legne de légende
		XXdebut = Math.Round(XmaxTousCalques, 4)	'les XX sont situés à droite
		YYdebut = Math.Round(YmaxTousCalques, 4)	'y a un decalage de 10 pixels entre chaque légende
		Dim BorneLegende As String
		For k = 1 To nModalites
			If IsFiltrer(Modalites(k)) = True Then
				CouleurCaisson = PinceauxChoroPost(k)

				Borne = ""
				' Only in French is a modality replaced by the name NomCouleurEnFrancaisMGO
				' returns. An empty result falls back to the raw modality text.
				If Langue = "Français" Then Borne = NomCouleurEnFrancaisMGO(Modalites(k))
				If Borne = "" Then BorneLegende = Modalites(k) Else BorneLegende = Borne
				' Str adds a leading space, e.g. 12 units give "N= 12".
				BorneLegende = BorneLegende & " N=" & Str(Effectifs(k)) 'pour le facteur prodentaire

				C2c_ChoroNominaleSVGLegendeCaisson(XXdebut, YYdebut, BorneLegende, CouleurCaisson)
				' Filtered-out modalities do not move the cursor, so they leave no gap. With boxes
				' 10 high, the step leaves 3 units between them.
				YYdebut = YYdebut - 13
			End If
		Next

		'dessiner le point blanc néga
		If EffectifModalite(0) = 1 Then
			' This box is drawn only when EffectifModalite(0) is exactly 1, in the next free slot.
			CouleurCaisson = PinceauxChoroPost(0)
			Borne = RechercheResource("R221")
			C2c_ChoroNominaleSVGLegendeCaisson(XXdebut, YYdebut, Borne, CouleurCaisson)
		End If
		FileStreamAI.WriteLine("</g>")

		LegendeLastXPost = XXdebut
		LegendeLastYPost = YYdebut + 5
	End Sub


	''' <summary>
	''' Draws a 30 by 15 box whose corner is 20 right of and 25 below the slot. For example, XXdebut
	''' 500 and YYdebut 300 give x 520 to 550 and y 275 to 260 before flipping. Note becomes the id
	''' and Borne the visible text.
	''' </summary>
	Private Sub C1c_ChoroRapportSVGLegendeCaisson(XXdebut As Double, YYdebut As Double, Borne As String, Note As String, CouleurCaisson As String)	'CALCUL DES COULEURS

		FileStreamAI.WriteLine("<path")

		' The colour is converted to hex digits and written after # in the fill style.
		CouleurCaisson = CouleurHexaSVG(CouleurCaisson)

		Dim Texte As String
		Texte = "style=""fill:#" & CouleurCaisson & ";"
		Texte = Texte & "fill-rule:evenodd;"
		Texte = Texte & "stroke:#000000;"
		Texte = Texte & "stroke-width:0.2px;"
		Texte = Texte & "stroke-linecap:butt;"
		Texte = Texte & "stroke-linejoin:miter;"
		Texte = Texte & "stroke-opacity:1"""
		FileStreamAI.WriteLine(Texte)

		Dim EDX1 As Double = XXdebut + 20
		Dim EDY1 As Double = YYdebut - 25
		Dim EDX2 As Double = EDX1 + 30
		Dim EDY2 As Double = EDY1

		Dim EDX3 As Double = EDX2
		Dim EDY3 As Double = EDY2 - 15

		Dim EDX4 As Double = EDX1
		Dim EDY4 As Double = EDY3

		Texte = "d="""
		' Str always writes a period as the decimal separator, so the path data do not depend on
		' the culture. M, three implicit line-tos, an explicit L back and z close the rectangle.
		Texte = Texte & "M " & Str(Math.Round(EDX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY1, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY2, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX3, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY3, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX4, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY4, 1))) & " "
		Texte = Texte & "L " & Str(Math.Round(EDX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY1, 1))) & " "
		Texte = Texte & "z """

		FileStreamAI.WriteLine(Texte)
		FileStreamAI.WriteLine("id=""" & Note & """ />")

		' The label is placed 5 past the right edge. It goes 2 above the top edge (277 in the
		' example), or 12 below it for the R221 box, which is inside the box's height.
		If Borne = RechercheResource("R221") Then
			EDY2 = EDY2 - 12
		Else
			EDY2 = EDY2 + 2
		End If
		EDX2 = EDX2 + 5
		EDY2 = RetournerCoordYSVG(EDY2)
		TexteSVGEcrire(EDX2, EDY2, Borne, FileStreamAI, 8)


	End Sub
	''' <summary>
	''' Same drawing for the nominal legend: a 30 by 10 box from 15 to 25 below the slot, with no
	''' id, and its label 8 below the top edge and 5 past the right edge.
	''' </summary>
	Private Sub C2c_ChoroNominaleSVGLegendeCaisson(XXdebut As Double, YYdebut As Double, Borne As String, CouleurCaisson As String)	'CALCUL DES COULEURS

		FileStreamAI.WriteLine("<path")

		CouleurCaisson = CouleurHexaSVG(CouleurCaisson)

		Dim Texte As String
		Texte = "style=""fill:#" & CouleurCaisson & ";"
		Texte = Texte & "fill-rule:evenodd;"
		Texte = Texte & "stroke:#000000;"
		Texte = Texte & "stroke-width:0.2px;"
		Texte = Texte & "stroke-linecap:butt;"
		Texte = Texte & "stroke-linejoin:miter;"
		Texte = Texte & "stroke-opacity:1"""
		FileStreamAI.WriteLine(Texte)

		Dim EDX1 As Double = XXdebut + 20
		Dim EDY1 As Double = YYdebut - 15
		Dim EDX2 As Double = EDX1 + 30
		Dim EDY2 As Double = EDY1

		Dim EDX3 As Double = EDX2
		Dim EDY3 As Double = EDY2 - 10

		Dim EDX4 As Double = EDX1
		Dim EDY4 As Double = EDY3

		Texte = "d="""
		Texte = Texte & "M " & Str(Math.Round(EDX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY1, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY2, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX3, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY3, 1))) & " "
		Texte = Texte & Str(Math.Round(EDX4, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY4, 1))) & " "
		Texte = Texte & "L " & Str(Math.Round(EDX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(EDY1, 1))) & " "
		Texte = Texte & "z """

		FileStreamAI.WriteLine(Texte)
		FileStreamAI.WriteLine(" />")

		EDX2 = EDX2 + 5
		EDY2 = EDY2 - 8
		EDY2 = RetournerCoordYSVG(EDY2)
		TexteSVGEcrire(EDX2, EDY2, Borne, FileStreamAI, 8)

	End Sub

#End Region	'Cartographie Vectorielle

End Module
