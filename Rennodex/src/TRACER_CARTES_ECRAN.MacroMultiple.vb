' Lets the user pick a colour for one of the variable-colour buttons from a generated list of
' named colours, assembles one .pmc macro from the per-frame macro files of four map frames, and
' extracts the boundaries shared by choropleth polygons into a line layer. The colour steps must
' run in order: the click handler stores the clicked button's TabIndex in CMBoutonCouleurClic and
' fills Panel62 with radio buttons, and each radio button's handler later reads that stored value
' to choose which control in Panel63 to recolour before the maps are redrawn. Saving first
' refreshes the macro of the last active frame, then joins the files of the frames that hold an
' image. The boundary search fills FondDisc(0) only while its unit count is zero or less, so it
' runs once until that count is reset.
Option Strict Off
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Partial Module TRACER_CARTES_ECRAN

    ''' <summary>
    ''' The list is rebuilt before it is shown, and the sender's TabIndex is read late-bound (Option
    ''' Strict Off) into CMBoutonCouleurClic, which CMRadioBoutonCouleur_CheckedChanged later uses
    ''' to find the control to recolour.
    ''' </summary>
    Public Sub CMBoutonCouleurVariable_Click(sender As Object, e As EventArgs)

        CMListerCouleurs()
        ' GroupBox37 is placed over GroupBox29 so the colour list appears where that box is.
        Fform1.GroupBox37.Top = Fform1.GroupBox29.Top
        Fform1.GroupBox37.Left = Fform1.GroupBox29.Left
        Fform1.GroupBox37.Show()
        CMBoutonCouleurClic = sender.tabindex
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Creates 138 radio buttons, reading entries 1 to 138 of NomCouleurModalitesDansListe because
    ''' IndexCouleur advances in step with i, so that list must hold at least 138 entries; every
    ''' button gets the same CheckedChanged handler.
    ''' </summary>
    Public Sub CMListerCouleurs()

        Dim Chaine As String, Chaine1 As String, Chaine2 As String, i As Long, IndexCouleur As Long

        Fform1.Panel62.Controls.Clear()
        IndexCouleur = 1
        For i = 1 To 138
            Dim RB As New System.Windows.Forms.RadioButton
            Fform1.Panel62.Controls.Add(RB)
            AddHandler RB.CheckedChanged, AddressOf CMRadioBoutonCouleur_CheckedChanged
            Chaine = NomCouleurModalitesDansListe(IndexCouleur)
            ' Each entry is split at its first underscore: for an entry such as "Red_Rouge",
            ' Chaine2 is "Red" and Chaine1 is "Rouge". Only the part before the underscore is
            ' passed to Color.FromName, whatever the display language.
            Chaine1 = Mid$(Chaine, InStr(1, Chaine, "_") + 1)
            Chaine2 = Mid$(Chaine, 1, InStr(1, Chaine, "_") - 1)
            If Langue = "Français" Then
                RB.Text = Chaine1
            Else
                RB.Text = Chaine2
            End If
            RB.BackColor = Color.FromName(Chaine2)
            RB.ForeColor = Color.Black
            ' Buttons are stacked 18 pixels apart with no gap, so entry 1 sits at Top 0 and entry
            ' 138 at Top 2466.
            RB.Top = (IndexCouleur - 1) * 18
            RB.Width = 218
            RB.Height = 18
            RB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            RB.Checked = False
            IndexCouleur = IndexCouleur + 1
        Next
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Runs when a list button's checked state changes. It refuses a colour already used by another
    ''' colour button, otherwise recolours the button chosen earlier and redraws the maps.
    ''' </summary>
    Private Sub CMRadioBoutonCouleur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Pour une couleur de la liste
        Dim Controle As Object, CouleurTemp As Color, Chaine As String
        Dim PositionControle As Long, PositionCible As Long

        Fform1.GroupBox37.Top = Fform1.GroupBox36.Top
        Fform1.GroupBox37.Show()

        'Nom de la couleur
        Chaine = Mid$(sender.backcolor.ToString(), 8)
        ' The name is cut out of Color.ToString(): a named colour prints as "Color [Red]", so
        ' starting at character 8 gives "Red]" and dropping the last character leaves "Red". This
        ' depends on the button's BackColor having been made from a name, as CMListerCouleurs
        ' does.
        Chaine = Mid$(Chaine, 1, Len(Chaine) - 1)

        'Renvoyer une couleur valide
        CouleurTemp = Color.FromName(Chaine)

        'Rechercher si cette couleur est déjà utilisée pour un autre bouton
        PositionControle = 0
        ' Controls in Panel63 are counted from 1, and only those at even positions are compared
        ' with the new colour.
        For Each Controle In Fform1.Panel63.Controls
            PositionControle = PositionControle + 1
            ' Evenness test: for position 4, 4 / 2 = 2.0 equals 4 \ 2 = 2, while for position 5,
            ' 2.5 differs from 2.
            If PositionControle / 2 = PositionControle \ 2 Then
                ' The position equal to CMBoutonCouleurClic is passed over, so the duplicate check
                ' ignores it.
                If CMBoutonCouleurClic = PositionControle Then
                Else
                    ' The four ARGB components are compared one by one rather than comparing the
                    ' Color values, because Color equality also takes the name into account and
                    ' would miss an equal colour set without a name.
                    If CouleurTemp.A = Controle.backcolor.A And CouleurTemp.R = Controle.backcolor.R And CouleurTemp.G = Controle.backcolor.G And CouleurTemp.B = Controle.backcolor.B Then
                        ' On a duplicate the message is shown and the method returns, so no button
                        ' is recoloured and the maps are not redrawn.
                        MsgBox(RechercheResource("T1098") & vbNewLine & vbNewLine & RechercheResource("T1099"), MsgBoxStyle.Information, "Rennodex")
                        Exit Sub
                    End If
                End If
            End If
        Next

        'Attribuer cette couleur au bouton dans le sous-menu
        PositionCible = 0
        For Each Controle In Fform1.Panel63.Controls
            PositionCible = PositionCible + 1
            ' The target is the control whose 1-based position is CMBoutonCouleurClic + 1, that
            ' is, the control whose zero-based index equals the stored TabIndex.
            If PositionCible = CMBoutonCouleurClic + 1 Then
                Controle.backcolor = CouleurTemp
                Fform1.GroupBox30.Hide()
                Exit For
            End If
        Next

        ' The maps are redrawn even when no control matched the target position.
        DistribuerCartes("Ecran", 3)
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Builds the combined macro file in DossierMultiple from the per-frame files Macro19.txt to
    ''' Macro22.txt, which are read from the "Rennodex alias" folder under My Documents. Only frames
    ''' whose PictureBox holds an image contribute, each as a numbered block.
    ''' </summary>
    Public Sub EnregistrerMacroMultiple(ByVal DossierMultiple As String)

        Dim CheminMacro As String, DOSSMacro As String
        Dim Lire As String, Ecrire As Object, TexteMacro As String
        Dim EcritureEnCours As Boolean

        ' The file name comes from resource T0135 with the .pmc extension, so it follows the
        ' interface language.
        CheminMacro = DossierMultiple & "\" & RechercheResource("T0135") & ".pmc"

        'Lire le tableau général
        EcrireMacroMultiple()

        TexteMacro = ""

        DOSSMacro = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        'REDUCTEURS GAUCHE=1 ET DROITE=2====================================================================================
        'Lire Macro19.txt
        EcritureEnCours = False
        ' TexteEnteMacro, FichierMacro and FileStreamMacro are not local to this method, so their
        ' values remain after it returns.
        TexteEnteMacro = ""
        If Fform1.PictureBox19.Image Is Nothing = False Then
            Try
                FichierMacro = DOSSMacro & "\Rennodex alias\Macro19.txt"
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                ' Each per-frame file starts with 5 header lines. They go into the output only
                ' while EcritureEnCours is False, so the header of the first frame read
                ' successfully appears once.
                For i As Long = 1 To 5
                    Lire = FileStreamMacro.ReadLine 'REDUCTEUR="0"
                    If EcritureEnCours = False Then
                        TexteMacro = TexteMacro & Lire & vbNewLine
                        ' TexteEnteMacro is overwritten on each pass, so after the loop it holds
                        ' only the fifth header line.
                        TexteEnteMacro = Lire & vbNewLine
                    End If
                Next
                'TITRE
                Lire = RechercheResource("T0841") & "=1" & vbNewLine
                ' Lire already ends with vbNewLine, so appending another leaves a blank line after
                ' the title.
                TexteMacro = TexteMacro & Lire & vbNewLine
                'GRAPHISMES
                TexteMacro = TexteMacro & RechercheResource("T0842") & "1" & vbNewLine
                ' Every line after the header is copied unchanged between the T0842 and T0843
                ' markers, which carry the frame number (1 here).
                While (Not FileStreamMacro.EndOfStream)
                    Lire = FileStreamMacro.ReadLine 'Graphisme
                    TexteMacro = TexteMacro & Lire & vbNewLine
                End While
                TexteMacro = TexteMacro & RechercheResource("T0843") & "1" & vbNewLine
                ' The flag is set only once a file has been fully read, so if the first frame's
                ' file fails, the next frame's header is used instead.
                EcritureEnCours = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        'Macro20.txt
        If Fform1.PictureBox20.Image Is Nothing = False Then
            ' Any error is swallowed by the empty Catch, and text already appended for this frame
            ' stays in TexteMacro.
            Try
                FichierMacro = DOSSMacro & "\Rennodex alias\Macro20.txt"
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                ' For frames after the first, the 5 header lines are still read so the stream is
                ' positioned past them, but they are not written.
                For i As Long = 1 To 5
                    Lire = FileStreamMacro.ReadLine 'REDUCTEUR="0"
                    If EcritureEnCours = False Then
                        TexteMacro = TexteMacro & Lire & vbNewLine
                        TexteEnteMacro = Lire & vbNewLine
                    End If
                Next
                'TITRE
                Lire = RechercheResource("T0841") & "=2" & vbNewLine
                ' The title goes before the block, so the frame is chosen before its map is drawn.
                TexteMacro = TexteMacro & Lire & vbNewLine
                'GRAPHISMES
                TexteMacro = TexteMacro & RechercheResource("T0842") & "2" & vbNewLine
                While (Not FileStreamMacro.EndOfStream)
                    Lire = FileStreamMacro.ReadLine 'Graphisme
                    TexteMacro = TexteMacro & Lire & vbNewLine
                End While
                TexteMacro = TexteMacro & RechercheResource("T0843") & "2" & vbNewLine
                EcritureEnCours = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        'REDUCTEURS DU HAUT=3 ET DU BAS=4====================================================================================
        'Lire Macro21.txt
        If Fform1.PictureBox21.Image Is Nothing = False Then
            Try
                FichierMacro = DOSSMacro & "\Rennodex alias\Macro21.txt"
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                For i As Long = 1 To 5
                    Lire = FileStreamMacro.ReadLine 'REDUCTEUR="0"
                    If EcritureEnCours = False Then
                        TexteMacro = TexteMacro & Lire & vbNewLine
                        TexteEnteMacro = Lire & vbNewLine
                    End If
                Next
                'TITRE
                Lire = RechercheResource("T0841") & "=3" & vbNewLine
                TexteMacro = TexteMacro & Lire & vbNewLine
                'GRAPHISMES
                TexteMacro = TexteMacro & RechercheResource("T0842") & "3" & vbNewLine
                While (Not FileStreamMacro.EndOfStream)
                    Lire = FileStreamMacro.ReadLine 'Graphisme
                    TexteMacro = TexteMacro & Lire & vbNewLine
                End While
                TexteMacro = TexteMacro & RechercheResource("T0843") & "3" & vbNewLine
                EcritureEnCours = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        'Lire Macro22.txt
        If Fform1.PictureBox22.Image Is Nothing = False Then
            Try
                FichierMacro = DOSSMacro & "\Rennodex alias\Macro22.txt"
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                For i As Long = 1 To 5
                    Lire = FileStreamMacro.ReadLine 'REDUCTEUR="0"
                    If EcritureEnCours = False Then
                        TexteMacro = TexteMacro & Lire & vbNewLine
                        TexteEnteMacro = Lire & vbNewLine
                    End If
                Next
                'TITRE
                Lire = RechercheResource("T0841") & "=4" & vbNewLine
                TexteMacro = TexteMacro & Lire & vbNewLine
                'GRAPHISMES
                TexteMacro = TexteMacro & RechercheResource("T0842") & "4" & vbNewLine
                While (Not FileStreamMacro.EndOfStream)
                    Lire = FileStreamMacro.ReadLine 'Graphisme
                    TexteMacro = TexteMacro & Lire & vbNewLine
                End While
                TexteMacro = TexteMacro & RechercheResource("T0843") & "4" & vbNewLine
                EcritureEnCours = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If

        'Ouvrir le fichier
        If Len(TexteMacro) <> 0 Then
            ' The file is overwritten (append False) in UTF-16 (Encoding.Unicode), although the
            ' sources are read with Encoding.Default. Nothing is written when no frame
            ' contributed.
            Ecrire = New IO.StreamWriter(CheminMacro, False, System.Text.Encoding.Unicode)
            Ecrire.Write(TexteMacro)
            Ecrire.Close()
        End If

    End Sub
    ''' <summary>
    ''' Maps DerniereFenetreMultiple (19 to 22) to a macro name and saves that frame through
    ''' AffichageMultipleEnregistrerCMD. Any other value leaves NomFichier empty and nothing is
    ''' saved.
    ''' </summary>
    Private Sub EcrireMacroMultiple()

        Dim NomFichier As String = ""

        Select Case DerniereFenetreMultiple
            Case 19
                NomFichier = "Macro19.txt"
            Case 20
                NomFichier = "Macro20.txt"
            Case 21
                NomFichier = "Macro21.txt"
            Case 22
                NomFichier = "Macro22.txt"
        End Select

        ' Because NomFichier matches at most one name, at most one frame is saved, and only if its
        ' PictureBox is visible.
        If Fform1.PictureBox19.Visible = True And NomFichier = "Macro19.txt" Then
            AffichageMultipleEnregistrerCMD("Macro19")
        End If
        If Fform1.PictureBox20.Visible = True And NomFichier = "Macro20.txt" Then
            AffichageMultipleEnregistrerCMD("Macro20")
        End If
        If Fform1.PictureBox21.Visible = True And NomFichier = "Macro21.txt" Then
            AffichageMultipleEnregistrerCMD("Macro21")
        End If
        If Fform1.PictureBox22.Visible = True And NomFichier = "Macro22.txt" Then
            AffichageMultipleEnregistrerCMD("Macro22")
        End If

    End Sub
	''' <summary>
	''' Finds, for each pair of choropleth polygons, the runs of consecutive vertices of one that
	''' lie on the outline of the other. Each run of two or more points becomes a line unit in
	''' FondDisc(0), stored with both screen and AI coordinates and tagged with both identifiers.
	''' </summary>
	Public Sub C1f_ChoroDiscontinuitesRecherche()

		Dim NumCoord As Long, NumPoly As Long, PolyPrec As Long, PointPrec As Long, NbTotalPolys As Long
		Dim StyloFrontiere As Pen, IdentPoly As String, IdentPolySuiv As String, CadrePoly As Object, CadrePolySuiv As Object

		'Extraire les discontinuités pour classe 1 en vectoriel

		StyloFrontiere = New Pen(Color.SlateGray)
		StyloFrontiere.Width = 2

		' The search runs only when the layer has no units yet, so a filled FondDisc(0) acts as a
		' cache.
		If FondDisc(0).NumUnitesCalqueAI <= 0 Then
			' ReDim leaves FondDisc with only element 0, dropping any other layers it held.
			ReDim FondDisc(0)
			With FondDisc(0)
				.NomCalqueAI = "Frontieres.L"
				.NumUnitesCalqueAI = 0
				.NumManquantes = 0
				.TypeCalque = ".L"
				ReDim .DataCalque(1)
				Dim P2 As System.Drawing.PointF, P2AI As System.Drawing.PointF
				Dim PointSuivEcran(1) As PointF, PointSuivAI(1) As PointF
				Dim DernierPoint As Long
				Dim Region_temp As Region
				Dim PosSuiteBreche As Long, YaFrontiere As Boolean

				Fform1.PictureBox3.Hide()

				Fform1.GroupBox2.Text = RechercheResource("T1003")

				' CarteChoro is used from index 1 to UBound, so element 0 is never examined.
				NbTotalPolys = UBound(CarteChoro)

				BarreInitialiser_Form1(NbTotalPolys)
				Fform1.Panel45.Hide()

				Application.DoEvents()
				For NumPoly = 1 To NbTotalPolys
					With CarteChoro(NumPoly)
						BarreMAJ_Form1(NumPoly)
						NumCoord = .NumCoordAI
						' Polygons with fewer than 3 coordinates cannot form an outline and are
						' skipped as the reference.
						If NumCoord < 3 Then GoTo Suivant
						IdentPoly = .IdenChoro

						Dim monpath As GraphicsPath = New GraphicsPath()
						monpath.AddPolygon(.CoordChoroEcran)
						CadrePoly = monpath.GetBounds

						' Every ordered pair is examined, so a border shared by A and B is
						' normally found twice: once as unit "A_B" from B's vertices and once as
						' "B_A" from A's.
						For PolyPrec = 1 To NbTotalPolys
							YaFrontiere = False 'en GRAPHIQUES : c'est par début de polygône que l'on cherche à faire un chemin s'il est connexe
							PosSuiteBreche = 0
							' The run buffers are sized from the reference polygon, but they are
							' filled with the other polygon's vertices, which is why they can
							' overflow and are grown below.
							ReDim PointSuivEcran(NumCoord), PointSuivAI(NumCoord)

							With CarteChoro(PolyPrec)
								DernierPoint = .NumCoordAI - 1
								' DernierPoint is NumCoordAI - 1, so the other polygon needs at
								' least 4 coordinates.
								If DernierPoint < 3 Then GoTo PolySuivant
								IdentPolySuiv = .IdenChoro
								' Matching is by identifier, so separate entries that share an
								' IdenChoro are never paired either.
								If IdentPoly = IdentPolySuiv Then GoTo PolySuivant 'on ne compare pas un objet avec lui même
									Dim monpathsuiv As GraphicsPath = New GraphicsPath()
									monpathsuiv.AddPolygon(.CoordChoroEcran)
									CadrePolySuiv = monpathsuiv.GetBounds
									CadrePolySuiv.Inflate(10, 10)
									' Pairs whose bounding boxes do not intersect are skipped
									' before any per-vertex test; the second box gets a 10-unit
									' margin.
									If RectangleF.Intersect(CadrePoly, CadrePolySuiv).IsEmpty = True Then GoTo PolySuivant
									For NumPoint As Long = 0 To DernierPoint
										P2 = .CoordChoroEcran(NumPoint)
										P2AI = .CoordChoroAI(NumPoint)
										' IsOutlineVisible with the 2-wide pen accepts a vertex
										' lying within about one unit of the reference polygon's
										' edge, which tolerates small mismatches between
										' neighbouring outlines.
										If monpath.IsOutlineVisible(P2, StyloFrontiere) = True Then
											If PosSuiteBreche = 0 Then
												PosSuiteBreche = PosSuiteBreche + 1
												PointSuivEcran(PosSuiteBreche) = P2
												PointSuivAI(PosSuiteBreche) = P2AI
												PointPrec = NumPoint
											ElseIf NumPoint = PointPrec + 1 Then
												' A hit at the index right after the previous hit
												' extends the current run.
												Do
													Try
														PosSuiteBreche = PosSuiteBreche + 1
														PointSuivEcran(PosSuiteBreche) = P2
														PointSuivAI(PosSuiteBreche) = P2AI
														PointPrec = NumPoint
													Catch
														' When the buffer is full, the write throws. The
														' buffer then grows by 1000 and the counter steps
														' back, so Continue Do retries the same point at the
														' same slot.
														ReDim Preserve PointSuivEcran(PosSuiteBreche + 1000), PointSuivAI(PosSuiteBreche + 1000)
														PosSuiteBreche = PosSuiteBreche - 1
														Continue Do
													End Try
														Exit Do
												Loop
											Else 'discontinuité avec point hors de la zone
												' A hit that is not next to the previous one closes
												' the run. For example, hits at 3, 4, 5 and then 9
												' emit a 3-point line at 9 and start a new run
												' there. Runs of a single point are dropped.
												If PosSuiteBreche > 1 Then
													With FondDisc(0)
														.NumUnitesCalqueAI = .NumUnitesCalqueAI + 1
														ReDim Preserve .DataCalque(.NumUnitesCalqueAI)
														With .DataCalque(.NumUnitesCalqueAI)
															.Iden = IdentPoly & "_" & IdentPolySuiv
															.IdenDiscA = IdentPoly
															.IdenDiscB = IdentPolySuiv
															.NumCoordAI = PosSuiteBreche
															' The buffers are filled from index 1, so slot
															' IndexPoint + 1 is copied to zero-based slot
															' IndexPoint.
															ReDim .CoordEcran(PosSuiteBreche - 1), .CoordAI(PosSuiteBreche - 1)
															For IndexPoint As Long = 0 To PosSuiteBreche - 1
																.CoordEcran(IndexPoint) = PointSuivEcran(IndexPoint + 1)
																.CoordAI(IndexPoint) = PointSuivAI(IndexPoint + 1)
															Next
														End With
													End With
													YaFrontiere = True
												End If
												ReDim PointSuivEcran(NumCoord), PointSuivAI(NumCoord)
												PosSuiteBreche = 1
												PointSuivEcran(PosSuiteBreche) = P2
												PointSuivAI(PosSuiteBreche) = P2AI
												PointPrec = NumPoint
											End If
										End If
									Next
									' The last open run is emitted after the walk. A run that
									' wraps from the last vertex to vertex 0 therefore comes out
									' as two separate lines.
									If PosSuiteBreche > 1 Then
										With FondDisc(0)
											.NumUnitesCalqueAI = .NumUnitesCalqueAI + 1
											ReDim Preserve .DataCalque(.NumUnitesCalqueAI)
											With .DataCalque(.NumUnitesCalqueAI)
												.Iden = IdentPoly & "_" & IdentPolySuiv
												.IdenDiscA = IdentPoly
												.IdenDiscB = IdentPolySuiv
												.NumCoordAI = PosSuiteBreche
												ReDim .CoordEcran(PosSuiteBreche - 1), .CoordAI(PosSuiteBreche - 1)
												For IndexPoint As Long = 0 To PosSuiteBreche - 1
													.CoordEcran(IndexPoint) = PointSuivEcran(IndexPoint + 1)
													.CoordAI(IndexPoint) = PointSuivAI(IndexPoint + 1)
												Next
											End With
										End With
										YaFrontiere = True
									End If
									' When no shared edge was found but the two areas overlap, the
									' code checks whether the other polygon lies entirely inside
									' the reference one.
									If YaFrontiere = False Then
										Region_temp = New Region(monpath)
										Dim Region_deux As Region = New Region(monpathsuiv)
										Region_temp.Intersect(Region_deux)
										If Region_temp.IsEmpty(AffichageCarte) = False Then
											Region_deux = Nothing 'faire un essai au plus simple, si totalement à l'écran
											Dim Region_graph As Region = New Region(monpath) 'créer la région amont
											Dim NbPoints As Long = monpathsuiv.PathPoints.Length, EcranPoints As Long = 0
											' Vertices of the other path are counted inside the
											' reference region. Only when all of them are inside
											' is that polygon stored as a boundary.
											For IndexPoint As Long = 0 To NbPoints - 1
												If Region_graph.IsVisible(monpathsuiv.PathPoints(IndexPoint)) Then EcranPoints = EcranPoints + 1
											Next
											Region_graph = Nothing
											If EcranPoints = NbPoints Then 'créer les chemins dans le cas où le polygone amont est complètement à l'écran
												PosSuiteBreche = NbPoints
												If PosSuiteBreche > 1 Then
													With FondDisc(0)
														.NumUnitesCalqueAI = .NumUnitesCalqueAI + 1
														ReDim Preserve FondDisc(0).DataCalque(FondDisc(0).NumUnitesCalqueAI)
														With .DataCalque(.NumUnitesCalqueAI)
															.Iden = IdentPoly & "_" & IdentPolySuiv
															.IdenDiscA = IdentPoly
															.IdenDiscB = IdentPolySuiv
															.NumCoordAI = CarteChoro(PolyPrec).NumCoordAI
															' The arrays get NumCoordAI + 1 slots so that the
															' first vertex can be repeated at the end to close
															' the ring.
															ReDim .CoordEcran(.NumCoordAI), .CoordAI(.NumCoordAI)
															For IndexPoint As Long = 0 To .NumCoordAI - 1
																.CoordEcran(IndexPoint) = CarteChoro(PolyPrec).CoordChoroEcran(IndexPoint)
																.CoordAI(IndexPoint) = CarteChoro(PolyPrec).CoordChoroAI(IndexPoint)
															Next
															.CoordEcran(.NumCoordAI) = CarteChoro(PolyPrec).CoordChoroEcran(0)
															.CoordAI(.NumCoordAI) = CarteChoro(PolyPrec).CoordChoroAI(0)
														End With 'faire les coords qui manquent
													End With
												End If
											End If
										End If
									End If
								' The buffers and counters are cleared here, and again at the
								' start of the next pair, since the GoTo PolySuivant jumps skip
								' this reset.
								ReDim PointSuivEcran(NumCoord), PointSuivAI(NumCoord)
								PosSuiteBreche = 0
								PointPrec = 0
								CadrePolySuiv = Nothing
								monpathsuiv = Nothing
PolySuivant:
							End With
						Next
Suivant:
						CadrePoly = Nothing
						monpath = Nothing
					End With
				Next

				' The progress bar is closed and PictureBox3, hidden during the search, is shown
				' again.
				BarreFermer_Form1()

				Fform1.PictureBox3.Show()

				Application.DoEvents()
			End With
		End If

	End Sub
End Module
