Imports System.IO
Partial Module ENREGISTRER_CARTES_AI
#Region "FICHIER AI"

	'Lissages---------------------------------------------------------------------------------
	Private Sub C8a_LissagesTracerAI(ByRef FichierCarteEnregistree As String)
		'Choisir le fichier
		FichierCarteEnregistree = NommerFichierAI()
		' An empty name means the dialog was cancelled. The exit comes before the stream is
		' opened, so no file is created, and the caller gets back the empty name.
		If FichierCarteEnregistree = "" Then
			'Annuler
			Exit Sub
		End If

		'Créer-afficher le fichier AI
		FileStreamAI = New StreamWriter(FichierCarteEnregistree)

		'Ecrire l'entête fixe du fichier AI
		EcrirePrologueAI()

		'Définir la variable active
		Dim NomVarActive, NomVarCouleur, TexteLegende As String
		Dim i, IndexVarSelect, NumClasse As Int32
		Dim iCellule, iClasse As Int64
		Dim xxPost, yy As Double
		Dim hh, ww, wwPost, hhPost As Double
		Dim IdCercle, TexteNote, ValeurCercle As String
		Dim ValeurCercleNum As Double

		'Déterminer la var active
		NomVarActive = ""
		' For other map types NomVarActive stays empty, and the class layer gets an empty name.
		Select Case TypeCarteEnCours
			Case "Lissages" : IndexVarSelect = NumVarSelectCouleur : NomVarActive = NomVarStatSansType(IndexVarSelect)
			Case "Huff" : IndexVarSelect = NumVarSelectCercle : NomVarActive = NomVarStatSansType(IndexVarSelect)
		End Select

		' The class layer is skipped only for a Lissages map with CheckBox39 unchecked; Huff maps
		' and any other map type always get it.
		If Not (TypeCarteEnCours = "Lissages" And Fform1.CheckBox39.Checked = False And TypeCarteEnCours <> "Huff") Then
			'Lissages--------------------------------------------
			'Ecrire toutes les classes
			IndexVarSelect = NumVarSelectCouleur
			NomVarCouleur = NomVarStatSansType(IndexVarSelect)
			'Créer un calque niveau
			TexteLegende = RecoderTexteAI("%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf & "(" & NomVarActive & ")" & " Ln")
			FileStreamAI.WriteLine(TexteLegende)

			'Sens du dessin des classes : croissant ou décroissant
			' This is the same class-count rule as in C8b_LissageLegendeAI, so the map and its
			' legend show the same number of classes.
			If Fform1.GroupBox38.Enabled = True Then
				NumClasse = Fform1.NumericUpDown22.Value
			Else
				NumClasse = Fform1.NumericUpDown5.Value
			End If

			'Couleurs remontantes
			For iClasse = 1 To NumClasse

				'définir le pinceau de la classe en cours
				FileStreamAI.WriteLine(PinceauxChoroPost(CInt(iClasse)))

				'Ecrire le chemin d'une classe de lissage
				FileStreamAI.WriteLine("u")

				'Pour l'encours---------------------------
				iCellule = 0
				' All cells are scanned once per class, so the cost is NumClasse times nCellules.
				' A cell is written only in the pass for its own class, and only if
				' MaillageElementDoitTracer is set.
				Do While iCellule < nCellules
					iCellule = iCellule + 1

					If MaillageElementDoitTracer(CInt(iCellule)) = True AndAlso MaillageElementClasse(CInt(iCellule)) = iClasse Then
						'Calculer les coordonnées de la maille (Post)	
						Select Case TypeCarteEnCours
							Case "Huff"
								'tracer une maille colorée du lissage
								xxPost = MaillageElementPost(CInt(iCellule)).X
								wwPost = MaillageElementPost(CInt(iCellule)).Width
								yy = MaillageElementPost(CInt(iCellule)).Y
								hh = MaillageElementPost(CInt(iCellule)).Height
							Case Else
								'tracer une maille colorée d'une grille carroyée
								xxPost = MaillageElementPost(CInt(iCellule)).X
								wwPost = MaillageElementPost(CInt(iCellule)).Width

								'SuperposerBaseDeCarte à la fenêtre de lissage
								If Fform1.RadioButton8.Checked = False Then
									' Without RadioButton8 the whole cell moves down by half a
									' cell and keeps its height: with HauteurMaille 10, Y 100 and
									' Height 110 become 95 and 105.
									yy = MaillageElementPost(CInt(iCellule)).Y - 0.5 * HauteurMaille
									hh = MaillageElementPost(CInt(iCellule)).Height - 0.5 * HauteurMaille
								Else
									yy = MaillageElementPost(CInt(iCellule)).Y
									hh = MaillageElementPost(CInt(iCellule)).Height
								End If
						End Select

						'tracer une maille colorée
						FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "m")
						' Width and Height are used as the right and top coordinates, not as
						' sizes, so the path runs (X,Y) to (Width,Y) to (Width,Height) to
						' (X,Height) and back to (X,Y).
						FileStreamAI.WriteLine(Str(Math.Round(wwPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")
						FileStreamAI.WriteLine(Str(Math.Round(wwPost, 4)) & " " & Str(Math.Round(hh, 4)) & " " & "l")
						FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(hh, 4)) & " " & "l")
						FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")
						FileStreamAI.WriteLine("f")
					End If
				Loop
				' Every class gets its own u/U group, even when no cell belongs to it.
				FileStreamAI.WriteLine("U")
			Next

			'Fermer la couche 
			TexteLegende = "%AI5_EndLayer--"
			' LB must precede %AI5_EndLayer--, and each BeginLayer written in this module is
			' closed by this pair.
			TexteLegende = "LB" & vbCrLf & TexteLegende
			FileStreamAI.WriteLine(TexteLegende)
		End If

		'Huff: Cadrer rectangle + limites Huff-----------------------------------
		Select Case TypeCarteEnCours
			Case "Huff"
				If Fform1.CheckBox7.Checked = True Then
					' When the limit calculation failed, a message is shown and the export carries
					' on without the limits layer.
					Select Case ErreurCalculLimite
						Case False : C9a_HuffTracerLimitesInfluenceAI()
						Case True : MsgBox(RechercheResource("T0313") & vbCrLf & RechercheResource("T0314"), MsgBoxStyle.Critical, "Rennodex")
					End Select
				End If
				If Fform1.CheckBox10.CheckState = CheckState.Checked Then
					C8c_LissageAfficherPointsMesureAI()
				End If
			Case "Lissages"
				If Fform1.RadioButton6.Checked = True Then
					'------------------------------------------------------------------------
					'Tracer les limites de classe >>> NON CAR ON A DEJA TRACE LES CLASSES
					'------------------------------------------------------------------------
					If Fform1.CheckBox39.Checked = False Then
						'Case N°1 : lissage pas superposé au fond de bse
						CarteHabillageLissagesAI()
						'Tracer les courbes de niveaux
						If Fform1.CheckBox38.Checked = True Then
							C8_CourbesDeNiveauxTracerAI()
						End If
						'Points de mesures
						If Fform1.CheckBox6.Checked = True Then
							C8c_LissageAfficherPointsMesureAI()
						End If
						'Légende triangle
						C8_CourbesDeNiveauxLegendeAI()

					Else
						'Tracer les courbes de niveaux en l'absence di calque niveau
						If Fform1.CheckBox38.Checked = True Then
							C8_CourbesDeNiveauxTracerAI()
						End If
						If Fform1.CheckBox6.Checked = True Then
							C8c_LissageAfficherPointsMesureAI()
						End If
					End If
				End If
		End Select

		'Superposer BaseDeCarte >>>> Np2D
		If Fform1.CheckBox39.Checked = True Then
			'Superposer BaseDeCarte
			CarteHabillageLissagesAI()

			'légende des classes choroplèthes
			C8b_LissageLegendeAI()

			'Afficher les points de mesure en mode lissage2D
			If Fform1.CheckBox6.Checked = True And Fform1.RadioButton8.Checked = True Then
				C8c_LissageAfficherPointsMesureAI()
			End If
		End If

		'Fermer le fichier AI
		EcrireTrailerAI()
		FileStreamAI.Close()
	End Sub
	Private Sub C8c_LissageAfficherPointsMesureAI()
		'Afficher les points de mesure
		Dim TexteLegende As String
		Dim TailleCercle As Double
		Dim NumVar As Int32
		Dim iCercle As Int64
		Dim NomDuCercle As String
		Dim NomVarActive As String
		Dim xxPost, yy As Double
		Dim xxECran, yyEcran As Double
		Dim ValeurVarActiveNum As Double
		Dim ValeurVarActive, IdCercle, TexteNote As String

		'Créer un calque cercles
		TexteLegende = RecoderTexteAI("%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 -1 0 153 153 Lb" & vbCrLf & "(" & "Points de mesure" & ") Ln")
		FileStreamAI.WriteLine(TexteLegende)

		TexteLegende = PointMesurePinceauPost
		FileStreamAI.WriteLine(TexteLegende)
		TexteLegende = "0.0 w"
		FileStreamAI.WriteLine(TexteLegende)

		'Calculer la taille des points de mesure (carte XY)
		TailleCercle = 1
		NomDuCercle = ""
		' Points start at index 1, so element 0 of CarteEnCercles is never drawn.
		For iCercle = 1 To UBound(CarteEnCercles)
			With CarteEnCercles(CInt(iCercle))

				xxECran = CarteEnCercles(CInt(iCercle)).CoordCercleEcran.X
				yyEcran = CarteEnCercles(CInt(iCercle)).CoordCercleEcran.Y

				'DessinerUnPolygoneEcran
				xxPost = xxECran - TailleCercle
				yy = yyEcran - TailleCercle
				xxPost = C8m_LissagesCalculMaillePost_X(xxPost)
				yy = C8n_LissagesCalculMaillePost_Y(yy)
				'Coordonnées Post dans le fichier Métafile 
				FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "m")

				xxPost = xxECran + TailleCercle
				yy = yyEcran - TailleCercle
				xxPost = C8m_LissagesCalculMaillePost_X(xxPost)
				yy = C8n_LissagesCalculMaillePost_Y(yy)
				'Coordonnées Post dans le fichier Métafile 
				FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")

				xxPost = xxECran + TailleCercle
				yy = yyEcran + TailleCercle
				xxPost = C8m_LissagesCalculMaillePost_X(xxPost)
				yy = C8n_LissagesCalculMaillePost_Y(yy)
				'Coordonnées Post dans le fichier Métafile 
				FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")

				xxPost = xxECran - TailleCercle
				yy = yyEcran + TailleCercle
				xxPost = C8m_LissagesCalculMaillePost_X(xxPost)
				yy = C8n_LissagesCalculMaillePost_Y(yy)
				'Coordonnées Post dans le fichier Métafile 
				FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")

				xxPost = xxECran - TailleCercle
				yy = yyEcran - TailleCercle
				xxPost = C8m_LissagesCalculMaillePost_X(xxPost)
				yy = C8n_LissagesCalculMaillePost_Y(yy)
				'Coordonnées Post dans le fichier Métafile 
				FileStreamAI.WriteLine(Str(Math.Round(xxPost, 4)) & " " & Str(Math.Round(yy, 4)) & " " & "l")

				'Finir le rectangle
				FileStreamAI.WriteLine("f")

				'notes
				If VieuxPostscript = False Then
					IdCercle = CarteEnCercles(CInt(iCercle)).IdenCercle
					If .NomCercle <> "" Then
						IdCercle = IdCercle & " " & .NomCercle
					End If

					Select Case TypeCarteEnCours
						Case "Lissages" : NomVarActive = NomVarStatSansType(CInt(NumVarSelectCouleur)) : IdCercle = IdCercle & " [" & NomVarActive & "="
						Case "Huff" : NomVarActive = NomVarStatSansType(CInt(NumVarSelectCercle)) : IdCercle = IdCercle & " [" & NomVarActive & "="
					End Select
					ValeurVarActiveNum = Val(CarteEnCercles(CInt(iCercle)).ValeurStatCercleSignee)
					ValeurVarActiveNum = Math.Round(ValeurVarActiveNum, 2)
					' -1.0E+99 is the missing-value marker. Math.Round leaves values this large
					' unchanged, so the test still matches, and resource T0283 replaces the
					' number.
					If ValeurVarActiveNum = -1.0E+99 Then
						IdCercle = IdCercle & RechercheResource("T0283") & "]"
					Else
						' Str puts a leading space before non-negative values, so the note reads
						' "= 12.5".
						IdCercle = IdCercle & Str(ValeurVarActiveNum) & "]"
					End If
					TexteNote = "/AdobeNoteAttribute " & "(" & IdCercle & ") " & "XT"
					TexteNote = RecoderTexteAI(TexteNote)
					FileStreamAI.WriteLine(TexteNote)
				End If
			End With
		Next iCercle

		'Fermer la couche
		TexteLegende = "%AI5_EndLayer--"
		TexteLegende = "LB" & vbCrLf & TexteLegende
		FileStreamAI.WriteLine(TexteLegende)
	End Sub
	Private Sub C8b_LissageLegendeAI()
		'La légende
		Dim TexteLegende As String
		Dim NumVar As String
		Dim j, nPalier As Int32
		Dim i, NumClasse As Int64

		Dim NomVarColoriee, TitreLegende As String
		Dim xxPost, yy As Double
		Dim IndexBorne As Int32
		Dim NumLegende As Int64
		Dim MarqueBorne, LibelleValeur As String
		Dim VarSansUnitee, VarSansUniteeMin As Int64
		Dim xLegendePost1, yLegendePost1, xLegendePost2, yLegendePost2 As Double
		Dim xTexte, yTexte As Double
		Dim Caracter, TexteExportLegende As String

		'Pour la marque avant
		FileStreamAI.WriteLine("0 0 0 XA")
		FileStreamAI.WriteLine("0.2 w")

		'Déterminer la variable
		NomVarColoriee = ""
		Select Case TypeCarteEnCours
			Case "Lissages" : NomVarColoriee = NomVarStatSansType(CInt(NumVarSelectCouleur))
			Case "Huff" : NomVarColoriee = NomVarStatSansType(CInt(NumVarSelectCercle))
			' A 3D map takes its legend variable from the map type it was built from.
			Case "3D"
				Select Case TypeCarteEnCoursOld
					Case "Lissages" : NomVarColoriee = NomVarStatSansType(CInt(NumVarSelectCouleur))
					Case "Huff" : NomVarColoriee = NomVarStatSansType(CInt(NumVarSelectCercle))
				End Select
		End Select

		TitreLegende = RechercheResource("T0303") & NomVarColoriee

		'Créer le calque légende
		TexteLegende = RecoderTexteAI("%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 5 255 79 255 Lb" & vbCrLf & "(" & TitreLegende & ") Ln")
		FileStreamAI.WriteLine(TexteLegende)

		'Ecrire l'identité
		IdentiteEcrireTexteAI(FileStreamAI)

		'Titre de la légende
		xxPost = Math.Round(XmaxTousCalques + 60, 4)
		yy = Math.Round(YmaxTousCalques, 4)
		TexteLegende = RecoderTexteAI(NomVarColoriee)
		EcrireTexteAI(xxPost, yy, TexteLegende, FileStreamAI, 10)

		'Tracer un caisson pour chaque borneClasse
		xLegendePost2 = Math.Round(XmaxTousCalques, 4) + 50
		yLegendePost2 = Math.Round(YmaxTousCalques, 4)

		'Créer les caissons coloriés
		If Fform1.GroupBox38.Enabled = True Then
			nPalier = Fform1.NumericUpDown22.Value
		Else
			nPalier = Fform1.NumericUpDown5.Value
		End If
		' Boxes go from the highest class down, 20 apart. With 5 classes and YmaxTousCalques 500
		' they sit at 500 to 420, and the minimum label then lands at 377.
		For NumClasse = nPalier To 1 Step -1
			'Recherche de la borneClasse
			MarqueBorne = Math.Round(Born(CInt(NumClasse)), 2).ToString

			'Particularismes méthodes de lissages-----------------------------------------
			'Grille CARROYEE DENSITE
			VarSansUnitee = InStr(1, UCase(NomVarStat(CInt(NumVarSelectCouleur))), "DENSI")
			If VarSansUnitee = 0 Then VarSansUnitee = InStr(1, UCase(NomVarStat(CInt(NumVarSelectCouleur))), "DICHT")
			If VarSansUnitee > 0 Then
				Try
					MarqueBorne = Math.Round(System.Math.Exp(Born(CInt(NumClasse))), 2).ToString
				Catch oErreur As Exception
				End Try
			End If
			'Afficher un caisson de la légende
			FileStreamAI.WriteLine(PinceauxChoroPost(CInt(NumClasse)))

			'Créer les caissons de la légende choroplèthe
			C1c_ChoroRapportLegendeCaissonAI(xLegendePost2, yLegendePost2, MarqueBorne, "")
			yLegendePost2 = yLegendePost2 - 20
		Next NumClasse
		'Inscrire la valeur la plus haute et la plus basse-----------------------------
		'Valeur minimale
		MarqueBorne = Math.Round(Born(0), 2).ToString

		'Particularismes méthodes de lissages---------------------------------
		'Grille CARROYEE DENSITE
		VarSansUnitee = InStr(1, UCase(NomVarStat(CInt(NumVarSelectCouleur))), "DENSI")
		If VarSansUnitee = 0 Then VarSansUnitee = InStr(1, UCase(NomVarStat(CInt(NumVarSelectCouleur))), "DICHT")
		If VarSansUnitee > 0 Then
			Try
				MarqueBorne = Math.Round(System.Math.Exp(Born(0)), 2).ToString
			Catch oErreur As Exception
			End Try
		End If

		'Tracer la valeur minimale
		EcrireTexteAI(xLegendePost2 + 55, yLegendePost2 - 25 + 2, MarqueBorne, FileStreamAI, 8)

		'Ecrire le  TexteMethode
		xLegendePost1 = xLegendePost2
		yLegendePost1 = yLegendePost2 - 60

		'Extraire les caractères de la chaine
		NumLegende = Len(TexteMethode)
		TexteExportLegende = ""

		' TexteMethode is split on LF, and CR is dropped. Each line is written 12 below the
		' previous one, and the last piece is written after the loop.
		For i = 1 To NumLegende
			Caracter = Mid(TexteMethode, CInt(i), 1)
			If Caracter <> vbCr Then
				If Caracter <> vbLf Then
					TexteExportLegende = TexteExportLegende & Caracter
				Else
					EcrireTexteAI(xLegendePost1 + 20, yLegendePost1, TexteExportLegende, FileStreamAI, 5)
					yLegendePost1 = yLegendePost1 - 12
					TexteExportLegende = ""
				End If
			End If
		Next

		'Iserer le texte
		EcrireTexteAI(xLegendePost1 + 20, yLegendePost1, TexteExportLegende, FileStreamAI, 5)

		'Fermer la couche
		TexteLegende = "%AI5_EndLayer--"
		TexteLegende = "LB" & vbCrLf & TexteLegende
		FileStreamAI.WriteLine(TexteLegende)
	End Sub
	Private Sub C9a_HuffTracerLimitesInfluenceAI()
		'11.143 Tableaux de points
		Dim TexteLegende As String
		Dim NomVarHuff As String
		Dim i As Int64
		Dim px, py, pxx, pyy, Ptx, Pty As Double
		Dim ixPtx, iPty, ipxx, ipyy As Int32

		'----Créer un calque cercles
		NomVarHuff = NomVarStatSansType(CInt(NumVarSelectCercle))
		TexteLegende = RechercheResource("T0315") & " " & NomVarHuff

		'Créer un calque cercles
		TexteLegende = RecoderTexteAI("%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 6 79 255 255 Lb" & vbCrLf & "(" & TexteLegende & ") Ln")
		FileStreamAI.WriteLine(TexteLegende)
		FileStreamAI.WriteLine("0 0 0 XA")

		'Tracer les traits de calages
		FileStreamAI.WriteLine("0.9 w")
		FileStreamAI.WriteLine("0.9 w")

		FileStreamAI.WriteLine(HuffPlumeLimitesPost)

		'Traits de valeurs particulières
		For i = 1 To UBound(LimitesPost)
			' LimitesPost is read as coded records: 9 is followed by three values that are read
			' and skipped, 3 starts a line at the next two values, 2 draws a segment from the
			' current point to the next two values and makes that point current, and 0 moves the
			' current point without drawing. Each branch advances i past its values, and Next adds
			' one more.
			If LimitesPost(CInt(i)) = 9 Then
				'type 2 : valeurs entières
				px = LimitesPost(CInt(i + 1))
				py = LimitesPost(CInt(i + 2))
				pxx = LimitesPost(CInt(i + 3))
				i = i + 3
			ElseIf LimitesPost(CInt(i)) = 3 Then
				'type 1 : première point valeurs entières
				px = LimitesPost(CInt(i + 1))
				py = LimitesPost(CInt(i + 2))
				i = i + 2
				Ptx = px : Pty = py
			ElseIf LimitesPost(CInt(i)) = 2 Then
				'type 0 deuxième point
				pxx = LimitesPost(CInt(i + 1))
				pyy = LimitesPost(CInt(i + 2))
				i = i + 2
				' CInt rounds to the nearest whole number with ties to even, so segments land on
				' whole units: 12.5 gives 12 and 13.5 gives 14.
				ixPtx = CInt(Ptx)
				iPty = CInt(Pty)
				ipxx = CInt(pxx)
				ipyy = CInt(pyy)

				'deuxième point
				FileStreamAI.WriteLine(Str(Math.Round(ixPtx, 4)) & " " & Str(Math.Round(iPty, 4)) & " " & "m")
				FileStreamAI.WriteLine(Str(Math.Round(ipxx, 4)) & " " & Str(Math.Round(ipyy, 4)) & " " & "l")
				FileStreamAI.WriteLine("S")
				Ptx = pxx : Pty = pyy
			ElseIf LimitesPost(CInt(i)) = 0 Then
				'DernièrePoint
				pxx = LimitesPost(CInt(i + 1))
				pyy = LimitesPost(CInt(i + 2))
				i = i + 2
				Ptx = pxx : Pty = pyy
			End If
		Next i

		'Fermer la couche
		TexteLegende = "%AI5_EndLayer--"
		TexteLegende = "LB" & vbCrLf & TexteLegende
		FileStreamAI.WriteLine(TexteLegende)
	End Sub
	''' <summary>
	''' The writer is passed in rather than taken from FileStreamAI, so any open AI stream can
	''' receive the footer.
	''' </summary>
	Public Sub IdentiteEcrireTexteAI(ByVal FileStreamAI As StreamWriter)
		'Ecrire l'identité sous la carte
		Dim xxPost, yy As Double
		Dim TexteIdentite As String

		xxPost = Math.Round(XminTousCalques, 2)
		yy = Math.Round(YminTousCalques * 0.98, 2)

		TexteIdentite = Fform1.TextBox7.Text
		If Len(TexteIdentite) > 0 Then
			yy = yy - 10
			EcrireTexteAI(xxPost, yy, TexteIdentite, FileStreamAI, 8)
		End If

		TexteIdentite = Fform1.TextBox8.Text
		If Len(TexteIdentite) > 0 Then
			yy = yy - 10
			EcrireTexteAI(xxPost, yy, TexteIdentite, FileStreamAI, 8)
		End If

		TexteIdentite = Fform1.TextBox9.Text
		If Len(TexteIdentite) > 0 Then
			yy = yy - 10
			EcrireTexteAI(xxPost, yy, TexteIdentite, FileStreamAI, 8)
		End If

		'Date et source
		TexteIdentite = RechercheResource("T0316") & " * " & CStr(Now) & " * https://www.cartographie.example"
		' The date and source line is always written, even when all three text boxes are empty.
		yy = yy - 10
		EcrireTexteAI(xxPost, yy, TexteIdentite, FileStreamAI, 8)
	End Sub
#End Region
	''' <summary>
	''' Writes the 3D view of a smoothing as an AI file: each drawn cell of the grid (points,
	''' projected by PERSPECTIVE into trans(1), trans(2)) is filled with the pen of its class
	''' (Klasses), outlined when ContourCarreau is 1, in the order the screen draws them (from back
	''' to front); then the smoothing legend.
	''' </summary>
	Private Sub C10a_Lissages3DTracerAI(ByRef FichierCarteEnregistree As String)

		FichierCarteEnregistree = NommerFichierAI()
		If FichierCarteEnregistree = "" Then Exit Sub
		FileStreamAI = New StreamWriter(FichierCarteEnregistree)
		EcrirePrologueAI()

		Dim NomVarActive As String = ""
		Select Case TypeCarteEnCoursOld
			Case "Lissages" : NomVarActive = NomVarStatSansType(NumVarSelectCouleur)
			Case "Huff" : NomVarActive = NomVarStatSansType(NumVarSelectCercle)
		End Select
		FileStreamAI.WriteLine(RecoderTexteAI("%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf & "(" & NomVarActive & ")" & " Ln"))

		For Each Carreau As Point In Carreaux3DOrdonnes()
			Dim i As Integer = Carreau.X, j As Integer = Carreau.Y
			FileStreamAI.WriteLine(PinceauxChoroPost(Math.Min(Klasses(i, j), UBound(PinceauxChoroPost))))
			FileStreamAI.WriteLine(CouleurContoursGdiToAI(Color.Black))
			FileStreamAI.WriteLine("0.2 w")
			Dim Coins() As Point = {New Point(i, j), New Point(i + 1, j), New Point(i + 1, j + 1), New Point(i, j + 1)}
			For k As Integer = 0 To 3
				With points(Coins(k).X, Coins(k).Y)
					FileStreamAI.WriteLine(Str(Math.Round(XminTousCalques + .trans(1), 4)) & " " & Str(Math.Round(YmaxTousCalques - .trans(2), 4)) & IIf(k = 0, " m", " l"))
				End With
			Next
			' "b" fills and strokes the cell, "f" only fills it.
			FileStreamAI.WriteLine(IIf(ContourCarreau = 1, "b", "f"))
		Next
		FileStreamAI.WriteLine("LB" & vbCrLf & "%AI5_EndLayer--")

		C8b_LissageLegendeAI()
		EcrireTrailerAI()
		FileStreamAI.Close()
	End Sub

	''' <summary>
	''' Cells of the 3D grid to draw (DoitTracer), each named by its first corner in points, from
	''' back to front: in the order of the summed depth trans(3) of their corners, as on screen.
	''' </summary>
	Public Function Carreaux3DOrdonnes() As List(Of Point)
		Dim Carreaux As New List(Of Point)
		Dim Cles As New List(Of Double)
		For i As Integer = 1 To UBound(points, 1) - 1
			For j As Integer = 1 To UBound(points, 2) - 1
				If DoitTracer(i, j) Then
					Carreaux.Add(New Point(i, j))
					Cles.Add(points(i, j).trans(3) + points(i + 1, j).trans(3) + points(i + 1, j + 1).trans(3) + points(i, j + 1).trans(3))
				End If
			Next
		Next
		Dim Ordre() As Point = Carreaux.ToArray
		Array.Sort(Cles.ToArray, Ordre)
		Return New List(Of Point)(Ordre)
	End Function

End Module
