' Builds a list of the matched circles of the circle layer, then draws on the choropleth map a
' contiguity graph that links neighbouring circles of the same or adjacent class (ratio maps) or
' of equal value (nominal maps). Each drawn link is turned into a sorted pair key, and each
' distinct key is counted once and saved with the map's name in CoadjacencesChoro, unless a record
' already starts with that name. C12b_ChoroGrapheContiguitesDefinir must run before
' C12c_ChoroGrapheContiguitesTracer, which reads CarteEnCercles and ListeVoisins. The rest writes
' the credit and user text lines at the bottom of the map, releases the metafile and title-bar
' message after export, and runs the define, calibrate and draw stages of the line layer from a
' chosen starting stage.
Partial Module TRACER_CARTES_ECRAN

    Private Sub C12b_ChoroGrapheContiguitesDefinir()

        Dim NumUnites, NumCercle As Long

        ' On compte le nombre de cercles pour dimensionner CarteEnCercles
        NumUnites = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ' The array is sized for every unit, so it can never overflow. Slot 0 stays unused, and
        ' slots 1..NumCercle are filled in layer order.
        ReDim CarteEnCercles(NumUnites)

        NumCercle = 0
        With FondAI(CalqueCarteCercle)

            'Pour tous les cercles
            For n = 1 To NumUnites

                'Seulement ceux qui sont appariés
                If .DataCalque(n).Stat.Matched = 1 Then
                    ' Only circles with Stat.Matched = 1 get a slot, so NumCercle ends as the
                    ' count of matched circles, not of units.
                    NumCercle += 1
                    CarteEnCercles(NumCercle).IdenCercle = .DataCalque(n).Iden
                    CarteEnCercles(NumCercle).NomCercle = .DataCalque(n).Stat.Nom
                    ' Only the first point of each unit's AI and screen coordinates is copied; it
                    ' serves as the circle centre when lines are drawn.
                    CarteEnCercles(NumCercle).CoordCercleAI.X = .DataCalque(n).CoordAI(1).X
                    CarteEnCercles(NumCercle).CoordCercleAI.Y = .DataCalque(n).CoordAI(1).Y
                    CarteEnCercles(NumCercle).CoordCercleEcran.X = .DataCalque(n).CoordEcran(1).X
                    CarteEnCercles(NumCercle).CoordCercleEcran.Y = .DataCalque(n).CoordEcran(1).Y
                    ' With no colour variable selected, every circle gets "", so in nominal mode
                    ' every pair of neighbours compares equal.
                    If NumVarSelectCouleur > 0 Then
                        CarteEnCercles(NumCercle).ValeurStatCouleur = .DataCalque(n).Stat.ValeurStat(NumVarSelectCouleur)
                    Else
                        CarteEnCercles(NumCercle).ValeurStatCouleur = ""
                    End If

                End If

            Next n

        End With
        ' Shrinks the array to the matched count. With no matches only slot 0 remains, and the
        ' tracer's loops from 1 do nothing.
        ReDim Preserve CarteEnCercles(NumCercle)

    End Sub

    Public Sub C12c_ChoroGrapheContiguitesTracer()

        '=====================================================================
        'Graphe sur ChoroCarto
        '=====================================================================

        Dim PenLigne As New Pen(Color.Black)
        PenLigne.Width = 1
        Dim NumCercleMax, NumContiguiteMax As Long
        Dim Listecercle() As String
        Dim Listeclasse() As Long
        Dim Listecontiguite() As String
        Dim CoordCercleDepart, CoordCercleArrivee As PointF
        Dim CoadjacenceTrouvee As Boolean
        Dim NumContiguite, NumVisuCoadjacence As Long

        ' Both source arrays are used from index 1, so their upper bounds are also the counts of
        ' circles and neighbour rows.
        NumCercleMax = UBound(CarteEnCercles)
        NumContiguiteMax = UBound(ListeVoisins)
        ReDim Listecercle(NumCercleMax)
        ReDim Listeclasse(NumCercleMax)
        ReDim Listecontiguite(NumContiguiteMax)

        'Remplir les listes de cercles et de contiguités
        For i = 1 To NumCercleMax
            ' Copies identifiers into a flat String array so that Array.IndexOf can find a
            ' neighbour's slot by identifier.
            Listecercle(i) = CarteEnCercles(i).IdenCercle
            Listeclasse(i) = CarteEnCercles(i).ClasseStatCouleur
        Next i
        For i = 1 To NumContiguiteMax
            Listecontiguite(i) = ListeVoisins(i).VoisinageCentreIden
        Next i

        Dim CercleDepart, CercleArrivee, CoadjacenceTemp As String
        Dim NumClasse, PositionCoadjacence, ValeurCouleur, LigneTexte As String
        Dim ClasseStat, NumLigneCentre, NumLigneVoisin, NumColonneVoisine, VisuCoadjacence As Long

        LigneTexte = ""

        ' Counts distinct links only. LigneTexte accumulates them as "key#key#..." for the
        ' de-duplication test below.
        NumVisuCoadjacence = 0
        'Pour tout cercle visualisé
        For NumVisuCercleDepart = 1 To NumCercleMax

            'Décoder sa ligne dans le tableau VoisinageVoisinIden
            'Prendre son identifiant (DataCalque(n).Iden)
            CercleDepart = Listecercle(NumVisuCercleDepart)
            ClasseStat = CarteEnCercles(NumVisuCercleDepart).ClasseStatCouleur
            ValeurCouleur = CarteEnCercles(NumVisuCercleDepart).ValeurStatCouleur
            CoordCercleDepart = CarteEnCercles(NumVisuCercleDepart).CoordCercleEcran
            NumLigneVoisin = 0
            ' Linear search for this circle's row in the neighbour table. The first row whose
            ' centre identifier matches wins, and 0 means the circle has no neighbours.
            For i = 1 To NumContiguiteMax
                If Listecontiguite(i) = CercleDepart Then
                    NumLigneVoisin = i
                    Exit For
                End If
            Next i

            'S'il a des voisins
            If NumLigneVoisin <> 0 Then

                'Pour tous les voisins
                For NumColonneVoisine = 1 To ListeVoisins(NumLigneVoisin).VoisinageVoisinPosition(1, 0)

                    'Identifiant du cercle
                    NumLigneCentre = 0
                    ' VoisinageVoisinPosition(1, 0) of the row holds the number of neighbours,
                    ' which bounds this loop. Column NumColonneVoisine of VoisinageVoisinIden
                    ' gives each neighbour's identifier.
                    CercleArrivee = ListeVoisins(NumLigneVoisin).VoisinageVoisinIden(1, NumColonneVoisine)

                    'Rechercher le cercle dans la liste des cercles
                    NumLigneCentre = Array.IndexOf(Listecercle, CercleArrivee)

                    'Rechercher la coadjacence
                    VisuCoadjacence = 0

                    ' Array.IndexOf returns -1 for a neighbour that is not a matched circle, and
                    ' slot 0 holds no identifier, so both branches test NumLigneCentre > 0 before
                    ' use.
                    Select Case TypeCarteEnCours
                        Case "Choro_VariableRapport"

                            'S'il y a bien un cercle voisin 
                            If NumLigneCentre > 0 Then

                                'Cercle voisin trouvé
                                VisuCoadjacence = Math.Abs(Listeclasse(NumLigneCentre) - ClasseStat)

                                ' Same class gives a 2-pixel line and classes one apart give a
                                ' 1-pixel line. Larger gaps keep the previous width but are never
                                ' drawn, because the level below is at most 2.
                                Select Case VisuCoadjacence

                                    Case 0
                                        PenLigne.Width = 2
                                    Case 1
                                        PenLigne.Width = 1

                                End Select

                                'Affichage ?
                                'en AFFICHAGE MULITPLE le contrôle VisuCoadjacence peut ne pas être actif on considère alors qu'il est au minimum
                                'Remarque on tient compte de la position en classes et pas du rapport

                                'Niveau d'affichage
                                Dim NiveauVisuCoadjacence As Integer = 0
                                ' The check box's three states give the threshold. Unchecked gives
                                ' 0 and draws nothing; Checked gives 1 and draws only gap 0;
                                ' Indeterminate gives 2 and draws gaps 0 and 1. For example,
                                ' classes 3 and 4 have gap 1 and are drawn only when
                                ' Indeterminate.
                                If Fform1.CheckBox25.Checked Then NiveauVisuCoadjacence = 1
                                If Fform1.CheckBox25.CheckState = System.Windows.Forms.CheckState.Indeterminate Then NiveauVisuCoadjacence = 2

                                'Affichage ?
                                If VisuCoadjacence < NiveauVisuCoadjacence Then

                                    CoordCercleArrivee = CarteEnCercles(NumLigneCentre).CoordCercleEcran
                                    'Tracer la ligne
                                    AffichageCarte.DrawLine(PenLigne, CoordCercleDepart, CoordCercleArrivee)

                                    ' The smaller identifier goes first, so the link A–B seen from
                                    ' A and from B yields the same key. Str adds a leading space,
                                    ' giving for example "A§B§ 1".
                                    If CercleDepart < CercleArrivee Then
                                        CoadjacenceTemp = CercleDepart & "§" & CercleArrivee & "§" & Str(VisuCoadjacence)
                                    Else
                                        CoadjacenceTemp = CercleArrivee & "§" & CercleDepart & "§" & Str(VisuCoadjacence)
                                    End If

                                    ' Prefixing "#" to LigneTexte puts every stored key between
                                    ' two "#", so a key can match only a whole entry. For example,
                                    ' "#A§B§ 0#" is found in "#A§B§ 0#", and the second sighting
                                    ' of a pair is not counted.
                                    If InStr(1, "#" & LigneTexte, "#" & CoadjacenceTemp & "#") = 0 Then
                                        NumVisuCoadjacence += 1
                                        LigneTexte = LigneTexte & CoadjacenceTemp & "#"
                                    End If

                                End If

                            End If

                        ' Nominal maps compare the raw stored values instead of classes, and
                        ' always use the pen's initial 1-pixel width. Str is not used here, so "
                        ' 0" is written literally to keep the key format of ratio maps.
                        Case "Choro_VariableNominale"

                            'D'abord, est-ce qu'il y a un cercle voisin au centre ?
                            If NumLigneCentre > 0 Then

                                'Oui, maintenant, la classe est-elle la même ?
                                If CarteEnCercles(NumLigneCentre).ValeurStatCouleur = ValeurCouleur Then

                                    CoordCercleArrivee = CarteEnCercles(NumLigneCentre).CoordCercleEcran

                                    'Tracer la ligne
                                    AffichageCarte.DrawLine(PenLigne, CoordCercleDepart, CoordCercleArrivee)

                                    If CercleDepart < CercleArrivee Then
                                        CoadjacenceTemp = CercleDepart & "§" & CercleArrivee & "§" & " 0"
                                    Else
                                        CoadjacenceTemp = CercleArrivee & "§" & CercleDepart & "§" & " 0"
                                    End If

                                    'Est-elle déjà répertoriée ?
                                    'On cherche si la chaine CoadjacenceTemp existe déjà dans LigneTexte
                                    If InStr(1, "#" & LigneTexte, "#" & CoadjacenceTemp & "#") = 0 Then

                                        NumVisuCoadjacence += 1
                                        LigneTexte = LigneTexte & CoadjacenceTemp & "#"

                                    End If

                                End If

                            End If
                        Case Else

                    End Select

                Next NumColonneVoisine

            End If

        Next NumVisuCercleDepart

        'Est-ce une carte déjà tracée ?
        'Chercher dans les cartes de Coadjacence
        Dim Nom1, Nom2, Nom3 As String
        ' The record name is the selected list item plus a suffix that describes the map. The
        ' trailing "&" separates the name from the count when the record is built.
        Nom1 = Fform1.ListBox1.SelectedItem
        Nom2 = RechercheResource("T0220")
        Nom3 = RechercheResource("T0300")

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"

                ' TypeDiscret selects the suffix for the classing method; some suffixes include a
                ' spin-box value. In the Indeterminate state, " ± 1 " and a resource word are
                ' added. An unchecked box or an unlisted TypeDiscret adds no suffix and no "&".
                Select Case TypeDiscret

                    Case 1

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked

                                Nom1 = Nom1 & " [Q6]" & "&"

                            Case System.Windows.Forms.CheckState.Indeterminate

                                Nom1 = Nom1 & " [Q6 ± 1 " & RechercheResource("T0308") & "]" & "&"

                            Case Else

                        End Select

                    Case 2

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked
                                Nom1 = Nom1 & " [=EF" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & "]" & "&"
                            Case System.Windows.Forms.CheckState.Indeterminate
                                Nom1 = Nom1 & " [=EF" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & " ± 1 " & RechercheResource("T0308") & "]" & "&"
                            Case Else

                        End Select

                    Case 3

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked
                                Nom1 = Nom1 & " [St]" & "&"
                            Case System.Windows.Forms.CheckState.Indeterminate
                                Nom1 = Nom1 & " [St ± 1 " & RechercheResource("T0308") & "]" & "&"
                            Case Else


                        End Select

                    Case 4

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked
                                Nom1 = Nom1 & " [Jenks" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & "]" & "&"
                            Case System.Windows.Forms.CheckState.Indeterminate
                                Nom1 = Nom1 & " [Jenks" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & " ± 1 " & RechercheResource("T0308") & "]" & "&"
                            Case Else


                        End Select

                    Case 5

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked
                                Nom1 = Nom1 & " [=AM" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & "]" & "&"
                            Case System.Windows.Forms.CheckState.Indeterminate
                                Nom1 = Nom1 & " [=AM" & Str(Fform1.NumericUpDown1.Value) & " " & Nom2 & " ± 1 " & RechercheResource("T0308") & "]" & "&"
                            Case Else

                        End Select

                    Case 6

                        Select Case Fform1.CheckBox25.CheckState

                            Case System.Windows.Forms.CheckState.Checked
                                Nom1 = Nom1 & " [1, 2, 3..." & Str(Fform1.NumericUpDown2.Value) & " " & Nom2 & "]" & "&"
                            Case System.Windows.Forms.CheckState.Indeterminate
                                Nom1 = Nom1 & " [1, 2, 3..." & Str(Fform1.NumericUpDown2.Value) & " " & Nom2 & " ± 1 " & RechercheResource("T0308") & "]" & "&"
                            Case Else


                        End Select

                    Case Else

                End Select

            Case "Choro_VariableNominale"

                Nom1 = Nom1 & " [" & Nom3 & "]" & "&"

            Case Else

        End Select

        'Rechercher si une carte possède déjà ce nom
        CoadjacenceTrouvee = False
        For i = 1 To nCartesCoadjacencesChoro
            ' Any stored record that begins with Nom1 counts as a match, so an existing record is
            ' never overwritten.
            If (InStr(1, CoadjacencesChoro(i), Nom1)) = 1 Then
                CoadjacenceTrouvee = True
            End If
        Next i

        'Sauver si nouvelle coadjacence
        If CoadjacenceTrouvee = False Then
            ' A record reads name, count, "#", then the keys, for example "Name [St]& 2#A§B§
            ' 0#A§C§ 1#". Str gives the count its leading space.
            nCartesCoadjacencesChoro = nCartesCoadjacencesChoro + 1
            ReDim Preserve CoadjacencesChoro(nCartesCoadjacencesChoro)
            'ajoute le nom de la carte, le nombre de ligne puis la liste des contiguités
            CoadjacencesChoro(nCartesCoadjacencesChoro) = Nom1 & Str(NumVisuCoadjacence) & "#" & LigneTexte
        End If

        ' The pen is created at the start of each call, so it is disposed here once all lines are
        ' drawn.
        PenLigne.Dispose()

    End Sub

    Sub IdentiteEcrireTexte()

        Dim Pointure As Long
        Dim DistanceX, DistanceY As Integer
        Dim ValeurTexte As String
        ' Default layout for a single map: the text block is placed from the form height. In
        ' multiple display the font drops from 10 to 8 points, and DimY is scaled to the smaller
        ' map area.
        Dim DimX As Integer = Fform1.Width * 0.73
        Dim DimY As Integer = Fform1.Height - 140
        If YaAffichageMultiple Then
            Pointure = 8
            DimX = (Fform1.Width - Fform1.GroupBox3.Width) * 0.48
            DimY = (Fform1.Height - 10) * 0.45
        Else
            Pointure = 10
        End If
        Dim FontExemple As New Font("Arial", Pointure, FontStyle.Regular, GraphicsUnit.Point)
        Dim BrushTexte As Object = New SolidBrush(Color.Black)
        ' The credit line joins a resource text, the current date and time, and a fixed web
        ' address, separated by " * ".
        ValeurTexte = RechercheResource("T0316") & " * " & System.DateTime.Now & " * https://cartographie.example"

        DistanceX = 10
        ' The credit line sits 40 units below DimY. For example, with a form 800 high in single
        ' display, DimY is 660 and the line is drawn at y = 700.
        DistanceY = DimY + 40
        AffichageCarte.DrawString(ValeurTexte, FontExemple, BrushTexte, DistanceX, DistanceY)

        With Fform1

            ValeurTexte = .TextBox9.Text

            If Len(ValeurTexte) > 0 Then
                DistanceX = 10
                ' Each non-empty box is drawn Pointure units above the previous line, in the order
                ' TextBox9, TextBox8, TextBox7. In the example above they land at 690, 680 and
                ' 670; empty boxes leave no gap.
                DistanceY = DistanceY - Pointure
                AffichageCarte.DrawString(ValeurTexte, FontExemple, BrushTexte, DistanceX, DistanceY)
            End If

            ValeurTexte = .TextBox8.Text

            If Len(ValeurTexte) > 0 Then
                DistanceX = 10
                DistanceY = DistanceY - Pointure
                AffichageCarte.DrawString(ValeurTexte, FontExemple, BrushTexte, DistanceX, DistanceY)
            End If

            ValeurTexte = .TextBox7.Text

            If Len(ValeurTexte) > 0 Then
                DistanceX = 10
                DistanceY = DistanceY - Pointure
                AffichageCarte.DrawString(ValeurTexte, FontExemple, BrushTexte, DistanceX, DistanceY)
            End If

        End With

        ' Font and brush are created on each call, so they are released here.
        FontExemple.Dispose()
        BrushTexte.Dispose()

    End Sub

    ''' <summary>
    ''' Releases the metafile and shows a message in the title bar, then restores "Rennodex".
    ''' </summary>
    Public Sub LibererFichierMetafile(MetaFichier As Imaging.Metafile)

        'Retour à Fform1
        If IsNothing(MetaFichier) Then
        Else
            ' The map's Graphics draws into the metafile: it is released first (Mono's GDI+
            ' otherwise closes the file twice when it collects it).
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
            MetaFichier = Nothing

            ' The message is shown in the title, DoEvents lets the form repaint, and the fixed
            ' title is then restored.
            Fform1.Text = RechercheResource("T0301")
            Application.DoEvents()
            ' The pause runs only for a single map, so a batch of maps in multiple display is not
            ' slowed by one pause per map.
            If YaAffichageMultiple = False Then Temporiser(0.5)
            Fform1.Text = "Rennodex"

        End If

        ' Runs even when no metafile was passed, so pending UI events are always processed before
        ' returning.
        Application.DoEvents()

    End Sub

    Private Sub C15a_LignesLancer(TypeAffichage As String, kNiveau As Long)

        'Libellés de Fform1 sur les contrôles généraux
        With Fform1
            ' Labels and hidden controls are set before any stage runs, so the panel shows
            ' line-layer settings whatever kNiveau is.
            .GroupBox14.Text = RechercheResource("T0278")
            .Label6.Text = RechercheResource("T0279")
            .Label10.Text = RechercheResource("T0280")
            .Label12.Text = RechercheResource("T0281")
            .CheckBox21.Hide()
            .TextBox12.Hide()
            .Button43.Hide()
            .Panel46.Hide()
            .Label11.Hide()
            .Panel8.Hide()
        End With

        ' kNiveau is the stage to start from. 1 defines, calibrates and draws; 2 reuses the
        ' existing definition; 3 only redraws. Any other value runs all three stages, like 1.
        Select Case kNiveau

            Case 1

                C15b_LignesDefinir(TypeAffichage)
                C15c_LignesCalibrer()
                C15d_LignesTracer(TypeAffichage)

            ' Requires that C15b_LignesDefinir has already run for this layer, because its results
            ' are reused without being rebuilt.
            Case 2

                C15c_LignesCalibrer()
                C15d_LignesTracer(TypeAffichage)

            Case 3

                C15d_LignesTracer(TypeAffichage)
            ' Unknown levels fall back to the full sequence, so a layer never starts drawing
            ' without being defined first.
            Case Else

                C15b_LignesDefinir(TypeAffichage)
                C15c_LignesCalibrer()
                C15d_LignesTracer(TypeAffichage)

        End Select

        ' Panel12 is shown only when HabillageCalqueSurfaceRecherche returns True.
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True '   CarteLibre
        Fform1.ToolStripMenuItem18.Enabled = True '   Carte Choro
        ' Item 23 is disabled while the other map menus are enabled after drawing lines.
        Fform1.ToolStripMenuItem23.Enabled = False 'pas de second potentiel de lignes

        Fform1.Button1.Enabled = True

        Fform1.Panel10.Show()
        Application.DoEvents()

    End Sub

End Module
