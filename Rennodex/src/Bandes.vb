''' <summary>
''' Builds band maps. Each map unit is cut into bands, and each variable colours as many bands as
''' its class reaches. Checkbox and colour-button pairs in Panel57 choose the ratio variables and
''' their colours. BandesTracerCarte then generates the grid and intersects the units. Next it
''' computes class bounds (quantiles, mean plus standard deviations, or Jenks) or per-unit ranks,
''' and draws the screen bitmap or a metafile for export. Classes pass between these steps as
''' strings "k***value" in BandesNombreBandes, which the display routines decode to fill the regions
''' held in PileUSBandes. All state is shared through module fields, so a bound routine must run
''' before either display routine.
''' </summary>
Module Bandes

    ''' <summary>
    ''' Maps the position of a checkbox/button pair in Panel57 (1 for the first pair) to that
    ''' variable's column in TabloStat. Only TypeRapport variables get an entry, and index 0 is not
    ''' used for a variable.
    ''' </summary>
    Public RangVariablesDansBandes() As Long
    ''' <summary>
    ''' One drawable piece of the map: the region to fill, the unit identifier looked up in the
    ''' sorted class table, the variable number (1 to BandesNvarGrille) and the band number.
    ''' BandesAfficherCarte fills the region when the unit's class for that variable reaches the
    ''' band number. BandesAfficherCarteRangs uses the band number to find the rank the piece shows.
    ''' </summary>
    Public Structure PileUSBande
        Public PileUSBandesIntersect As Region
        Public PileUSBandesIden As String
        Public PileUSBandesNumVar As Long
        Public PileUSBandesNumBande As Long
    End Structure
    ''' <summary>
    ''' TabIndex of the last clicked colour button. The colour handlers treat it as the button's
    ''' 0-based position in Panel57.Controls, which is also the 1-based position of its own
    ''' checkbox, and recolour the pair from it.
    ''' </summary>
    Public BandesBoutonCouleurClic As Long
    ''' <summary>
    ''' Number of checked variables, set by NumVarChecked. It sizes BandesBornes, BandesNomVars,
    ''' BrushesCouleur and each row's ValeurStat array, so it must match the checkboxes before any
    ''' bound routine copies columns.
    ''' </summary>
    Public BandesNvarGrille As Long
    ''' <summary>
    ''' Resized to the number of bands per variable by BandesTracerCarte before any drawing.
    ''' </summary>
    Public BandeTabRect() As Point
    ''' <summary>
    ''' Width unit of the legend bars: band n is drawn LargeurBande * n pixels wide, so the bars
    ''' lengthen with the class.
    ''' </summary>
    Public LargeurBande As Long

    ''' <summary>
    ''' Width of each map unit, with its identifier in LargeurUSIden at the same index, read from 1
    ''' to nPolygones. BandesVerifierModule lists the units narrower than the module size.
    ''' </summary>
    Public LargeursUS() As Double
    Public LargeurUSIden() As String
    Public PilePathBandes() As Drawing2D.GraphicsPath
    ''' <summary>
    ''' Text kept for one PileUSBandes entry at the same index: unit identifier and name, variable
    ''' name, and the value read from the class code ('X' when missing or unmatched).
    ''' </summary>
    Public Structure BandeInfo
        Public BandeInfoIden As String
        Public BandeInfoNom As String
        Public BandeInfoNomVar As String
        Public BandeInfoValeur As String
    End Structure

    ''' <summary>
    ''' Outline paths of the units, drawn as contours over the fills from index 1 to the array's
    ''' upper bound.
    ''' </summary>
    Public PilePathPolyUS() As Drawing2D.GraphicsPath
    Public PileRegionBandes() As Region
    ''' <summary>
    ''' Regions to paint, one per unit, variable and band; nUSBandes gives how many are used from
    ''' index 1.
    ''' </summary>
    Public PileUSBandes() As PileUSBande

    Public NumBandes As Long
    ''' <summary>
    ''' Number of map units. The bound routines reset it from
    ''' FondAI(CalqueCarteSurface).NumUnitesCalqueAI, the display routines from the upper bound of
    ''' PilePathPolyUS, and BandesVerifierModule sizes and scans its list with it.
    ''' </summary>
    Public nPolygones As Long

    Public nUSBandes As Long
    ''' <summary>
    ''' Class bounds per variable. The second index runs from 1 to bands + 1, and the top slot holds
    ''' the variable's maximum. The type is Object, so reads and comparisons convert late-bound.
    ''' </summary>
    Public BandesBornes(,) As Object
    Public BandesNomVars() As String
    Public BandesColors() As Color
    ''' <summary>
    ''' Copy of the TabloStat rows restricted to the checked variables: column k is the k-th checked
    ''' variable. BandesCalculerRangs later overwrites these values with variable numbers ordered by
    ''' rank.
    ''' </summary>
    Public BandesTabloStat() As LigneStat
    ''' <summary>
    ''' Same rows as BandesTabloStat, but each value is replaced by its class code "k***value", or
    ''' "n***" in rank mode. The display routines sort this array by identifier, so afterwards its
    ''' row order can differ from BandesTabloStat.
    ''' </summary>
    Public BandesNombreBandes() As LigneStat
    Public BandesNombreBandesParVariable As Long
    ''' <summary>
    ''' Colours of the checked checkboxes in list order, rebuilt with ReDim Preserve on each draw;
    ''' index k matches BandesNomVars(k).
    ''' </summary>
    Public TabCouleurs() As Color
    ''' <summary>
    ''' One brush per checked variable (1 to BandesNvarGrille), rebuilt on each draw. The map fills
    ''' and both legends take their colours from it.
    ''' </summary>
    Public BrushesCouleur() As SolidBrush
    ''' <summary>
    ''' Set once the bands panel starts a map. Both legend routines draw nothing while it is False.
    ''' </summary>
    Public YaBandes As Boolean
    Public BandesMaxSurX As Double
    Public BandesMinSurY As Double
    ''' <summary>
    ''' True when the last map bitmap covers at most 1322500 pixels. For example, 1200 x 1100 =
    ''' 1320000 passes and 1200 x 1200 = 1440000 does not. It enables MenuItem5 and MenuItem15.
    ''' </summary>
    Public BandesAIouSVG As Boolean
    Public BandesInfos() As BandeInfo
    ''' <summary>
    ''' Screen extent of all layers, set by BandesEcran_MinMaxTousCalques. A value of 0 in
    ''' BandesXmaxEcranTousCalques tells BandesDefinirEspaceGraphique the extent is not known yet.
    ''' The frame, legends and text lines are placed from these four values.
    ''' </summary>
    Public BandesXminEcranTousCalques As Long
    Public BandesYminEcranTousCalques As Long
    Public BandesXmaxEcranTousCalques As Long
    Public BandesYmaxEcranTousCalques As Long
    ''' <summary>
    ''' Number of bands in the rank module: 1 + 2 + ... + N, where N is NumericUpDown21; N = 3 gives
    ''' 6. BandesVerifierModule recomputes it, and the totals and percentages use it.
    ''' </summary>
    Public TailleModuleRangs As Long
    Public PathBande As New Drawing2D.GraphicsPath
    Public PathPolyUS As New Drawing2D.GraphicsPath

    ''' <summary>
    ''' Shows the bands options panel: places Panel56 over GroupBox9, rebuilds the variable and
    ''' colour lists, and writes the expected total into Label85.
    ''' </summary>
    Public Sub BandesAfficherInterface()
        'Affichage et remplissage de la Listbox des variables quanti dans l'interface de choix des bandes

        LireDonnees.Fform1.PictureBox3.Top = 2000

        LireDonnees.Fform1.Panel56.Height = LireDonnees.Fform1.GroupBox3.Height - 290
        LireDonnees.Fform1.Panel56.Top = LireDonnees.Fform1.GroupBox9.Top + 3
        LireDonnees.Fform1.Panel56.Left = LireDonnees.Fform1.GroupBox9.Left

        ' Rebuilding the list can pre-check the active variable. That check raises its
        ' CheckedChanged handler, which recounts variables and updates BandesNvarGrille before the
        ' total below is computed.
        Call BandesListerVariables_R_()   'Lister les variables quantitatives dans une matrice de checkboxes

        'Label85 affiche l'effectif total de cartes
        Dim effectifBandes As Long = If(LireDonnees.Fform1.RadioButton86.Checked, TailleModuleRangs * LireDonnees.Fform1.NumericUpDown18.Value, LireDonnees.Fform1.NumericUpDown18.Value * (BandesNvarGrille * LireDonnees.Fform1.NumericUpDown20.Value))
        ' Rank mode shows TailleModuleRangs times NumericUpDown18. Otherwise the total is
        ' NumericUpDown18 x checked variables x bands (NumericUpDown20), e.g. 2 x 3 x 4 = 24.
        ' TailleModuleRangs is whatever BandesVerifierModule last stored.
        LireDonnees.Fform1.Label85.Text = RechercheResource("R806") & effectifBandes.ToString

        LireDonnees.Fform1.Panel56.Show()

    End Sub
    ''' <summary>
    ''' Creates one checkbox and one colour button for each TypeRapport column of the statistics
    ''' table, one 15-pixel row per variable. It records in RangVariablesDansBandes which column
    ''' each row stands for, then rebuilds the colour palette.
    ''' </summary>
    Private Sub BandesListerVariables_R_()
        'Créations des checkboxes et des boutons couleurs. Affichage dans Panel57

        Fform1.Panel57.Controls.Clear()
        ' The row counter starts at -1, so the first row sits at top 1, the second at 16 and the
        ' third at 31.
        Dim R As Long = -1
        Dim RAfficher As Long = 0
        Dim nVarTableStat As Long
        ' Sized for every statistics column first, then shrunk to the number of rows actually
        ' listed.
        ReDim RangVariablesDansBandes(NumVarStat)

        For nVarTableStat = 1 To NumVarStat
            Dim Type As String = TypeStat(nVarTableStat)


            ' Only TypeRapport variables are listed; the other columns get no row and no entry in
            ' RangVariablesDansBandes.
            If Type = "TypeRapport" Then
                'Définir la case à cocher
                Dim CheckBoxVariable As New CheckBox
                Dim BoutonCouleur As New Button
                ' The checkbox is added before its button, so Panel57.Controls alternates
                ' checkbox, button. Every loop over Panel57 treats odd 1-based positions as
                ' checkboxes and the next control as their button.
                LireDonnees.Fform1.Panel57.Controls.Add(CheckBoxVariable)
                LireDonnees.Fform1.Panel57.Controls.Add(BoutonCouleur)
                'Traitement si clic sur case à cocher (sélection variable)
                AddHandler CheckBoxVariable.CheckedChanged, AddressOf BandesCheckBoxListeVariable_CheckedChanged
                ' All rows share these two handlers, which find their row through the sender's
                ' TabIndex.
                AddHandler BoutonCouleur.Click, AddressOf BandesBoutonCouleurListeVariable_Click

                R = R + 1
                CheckBoxVariable.Height = 15
                CheckBoxVariable.Width = 192
                CheckBoxVariable.Top = R * 15 + 1
                CheckBoxVariable.Left = 2
                CheckBoxVariable.Text = NomVarStatSansType(nVarTableStat)

                CheckBoxVariable.BackColor = Color.PaleTurquoise

                BoutonCouleur.Height = 15
                BoutonCouleur.Width = 20
                BoutonCouleur.Top = R * 15 + 1
                ' The button starts at 195, just right of the 192-pixel checkbox placed at 2.
                BoutonCouleur.Left = 195
                BoutonCouleur.BackColor = Color.PaleTurquoise

                'Cocher la case à cocher si c'est la variable active (affichée sur la carte)
                If NomVarStatSansType(nVarTableStat) = Fform1.ListBox1.SelectedItem Then
                    If TypeCarteEnCours <> "Bandes" Then
                        If CheckBoxVariable.Checked = False Then CheckBoxVariable.Checked = True
                    End If
                End If

                RAfficher = RAfficher + 1
                ' Entry k receives the column of the k-th listed row. For example, if columns 2
                ' and 5 are the only TypeRapport ones, entry 1 is 2 and entry 2 is 5. The bound
                ' routines copy values through this map.
                RangVariablesDansBandes(RAfficher) = nVarTableStat
            End If
        Next
        ' ReDim Preserve keeps the entries written so far and drops the unused slots; with no
        ' TypeRapport variable only index 0 remains.
        ReDim Preserve RangVariablesDansBandes(RAfficher)

        'Appeler les couleurs
        Call BandesListerCouleurs()

    End Sub
    ''' <summary>
    ''' Checking a row gives the checkbox and its button the first palette colour not yet used by
    ''' any Panel57 control. Unchecking returns both to PaleTurquoise, which frees the colour. The
    ''' handler then hides the map, recounts the checked variables, shows or hides the map controls
    ''' and bounds NumericUpDown21.
    ''' </summary>
    Public Sub BandesCheckBoxListeVariable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CouleurNom As String

        LireDonnees.Fform1.PictureBox32.Hide() 'Effacer la carte : Elle sera renouvelée dans Bandes_didactique

        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        If sender.checked = True Then
            'Checkbox cochée : donner une couleur au bouton de commande connexe
            Dim nCouleur As Long
            ' Scans the 138 palette entries in order and stops at the first free colour, so rows
            ' get colours in palette order as they are checked.
            For nCouleur = 1 To 138
                CouleurNom = GammeCouleurs.NomCouleurModalitesDansListe(nCouleur)
                ' Keeps the part before "_" as the name passed to Color.FromName; each palette
                ' entry is expected to contain "_".
                CouleurNom = Mid(CouleurNom, 1, InStr(1, CouleurNom, "_") - 1) 'Nom anglais de la couleur
                If sender.backcolor <> Color.FromName(CouleurNom) Then
                    Dim nCouleurUtilisee As Long = 0
                    Dim Bouton As Object
                    For Each Bouton In CollectionBoutons
                        ' Counts the controls that do not carry this colour. When the count equals
                        ' the number of controls, no checkbox or button uses the colour yet.
                        If Bouton.backcolor <> Color.FromName(CouleurNom) Then nCouleurUtilisee = nCouleurUtilisee + 1
                    Next
                    If nCouleurUtilisee = CollectionBoutons.count Then
                        ' Controls are indexed from 0. The code relies on each checkbox's TabIndex
                        ' equalling its own position, so TabIndex + 1 is the paired button.
                        CollectionBoutons(sender.tabindex + 1).backcolor = Color.FromName(CouleurNom)
                        sender.backcolor = Color.FromName(CouleurNom)
                        Exit For
                    End If
                End If
            Next
        Else
            'Checkbox décochée
            CollectionBoutons(sender.tabindex).backcolor = Color.PaleTurquoise
            ' Index TabIndex is the checkbox itself and TabIndex + 1 is its button; both lose
            ' their colour.
            CollectionBoutons(sender.tabindex + 1).backcolor = Color.PaleTurquoise
        End If


        'Afficher ou non le bouton Carto, les cadres des variables et des couleurs
        Dim nVarChecked As Long = 0
        ' NumVarChecked stores the count in BandesNvarGrille and also regenerates the grid and
        ' rechecks module sizes with it.
        Call NumVarChecked(nVarChecked)

        ' The map button and the option group boxes are shown only while at least one variable is
        ' checked.
        If nVarChecked > 0 Then
            LireDonnees.Fform1.Button98.Show()
            LireDonnees.Fform1.GroupBox31.Show()
            LireDonnees.Fform1.GroupBox32.Show()
            LireDonnees.Fform1.GroupBox33.Show()
            LireDonnees.Fform1.GroupBox34.Show()
            LireDonnees.Fform1.GroupBox35.Show()
        Else
            LireDonnees.Fform1.Button98.Hide()
            LireDonnees.Fform1.GroupBox31.Hide()
            LireDonnees.Fform1.GroupBox32.Hide()
            LireDonnees.Fform1.GroupBox33.Hide()
            LireDonnees.Fform1.GroupBox34.Hide()
            LireDonnees.Fform1.GroupBox35.Hide()
        End If
        'Affecter nVarChecked à la numericUpDown21 (nbre de rangs)
        Dim NVariablesCheckees As Long = CompterVarChecked()
        ' The rank count cannot exceed the checked variables. It is reset to that count whenever a
        ' box changes, and the minimum drops to 0 only when nothing is checked.
        LireDonnees.Fform1.NumericUpDown21.Maximum = NVariablesCheckees
        If NVariablesCheckees = 0 Then
            LireDonnees.Fform1.NumericUpDown21.Minimum = 0
        Else
            LireDonnees.Fform1.NumericUpDown21.Minimum = 1
        End If
        LireDonnees.Fform1.NumericUpDown21.Value = NVariablesCheckees

        ' Runs again after NumericUpDown21 has its new value, because in rank mode the module size
        ' is computed from that control.
        Call BandesVerifierModule()
        ' DoEvents lets the form repaint the controls just shown or hidden before the handler
        ' returns.
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Opens the colour palette for the clicked button unless its own checkbox is unchecked, and
    ''' stores the button's TabIndex for the palette handler.
    ''' </summary>
    Public Sub BandesBoutonCouleurListeVariable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Clic sur un bouton couleur : affiche un combo box avec la palette des couleurs
        'Verifier qu'une checkbox est cochee
        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim Bouton As Object
        Dim nTabindex As Long = 0
        For Each Bouton In CollectionBoutons
            nTabindex = nTabindex + 1
            ' At odd 1-based positions (checkboxes), a button's TabIndex equals its checkbox's
            ' 1-based position. For example, the second pair has its checkbox at position 3 and
            ' its button's TabIndex is 3, so this tests the clicked button's own checkbox.
            If nTabindex / 2 <> Int(nTabindex / 2) Then
                If Bouton.checked = False And sender.tabindex = nTabindex Then Exit Sub
            End If
        Next
        ' The palette group box is laid exactly over GroupBox29.
        LireDonnees.Fform1.GroupBox30.Top = LireDonnees.Fform1.GroupBox29.Top
        LireDonnees.Fform1.GroupBox30.Left = LireDonnees.Fform1.GroupBox29.Left
        LireDonnees.Fform1.GroupBox30.Show()

        BandesBoutonCouleurClic = sender.tabindex

    End Sub
    ''' <summary>
    ''' Fills Panel58 with 138 flat radio buttons, one per palette entry, each painted in its
    ''' colour, labelled in French or English and stacked 18 pixels apart.
    ''' </summary>
    Public Sub BandesListerCouleurs()
        'Créations commandes radio pour permettre le choix couleur : dans panel 58
        Dim CouleurNom As String
        Dim CouleurNomEngFrAn As String
        Dim CouleurNomFr As String
        Dim CouleurNomEng As String

        LireDonnees.Fform1.Panel58.Controls.Clear()
        Dim nCouleur As Long
        For nCouleur = 1 To 138

            Dim RadioCouleur As New RadioButton
            LireDonnees.Fform1.Panel58.Controls.Add(RadioCouleur)
            'Traitement si clic sur couleur
            AddHandler RadioCouleur.CheckedChanged, AddressOf BandesRadioBoutonCouleur_CheckedChanged

            CouleurNom = GammeCouleurs.NomCouleurModalitesDansListe(nCouleur) 'Couleur au format Fra_Eng ou FraEng
            ' The part before "_" is the name given to Color.FromName and shown as the English
            ' label; the part after it is the French label.
            CouleurNomEng = Mid(CouleurNom, 1, InStr(1, CouleurNom, "_") - 1) 'Couleur au format FraEng
            CouleurNomEngFrAn = CouleurNomEng

            CouleurNomFr = Mid(CouleurNom, InStr(1, CouleurNom, "_") + 1)

            ' Only the exact value "Français" selects the French label; any other language shows
            ' the colour name.
            If Langue = "Français" Then
                RadioCouleur.Text = CouleurNomFr
            Else
                RadioCouleur.Text = CouleurNomEng
            End If

            RadioCouleur.BackColor = Color.FromName(CouleurNomEng)
            RadioCouleur.ForeColor = Color.Black
            RadioCouleur.Top = (nCouleur - 1) * 18
            RadioCouleur.Width = 218
            RadioCouleur.Height = 18
            RadioCouleur.FlatStyle = FlatStyle.Flat
        Next

    End Sub
    ''' <summary>
    ''' Gives the chosen palette colour to the checkbox and button of the pair last clicked, unless
    ''' some Panel57 control already carries it. If a bands map is on screen, it is redrawn with the
    ''' new colour. Module sizes are rechecked afterwards.
    ''' </summary>
    Private Sub BandesRadioBoutonCouleur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Clic sur couleur: affectation de la couleur choisie au bouton demandé
        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        LireDonnees.Fform1.GroupBox30.Top = LireDonnees.Fform1.GroupBox29.Top
        LireDonnees.Fform1.GroupBox30.Show()


        'Verifier que la couleur n'est pas déjà affectée à un bouton
        Dim Bouton As Object
        ' A colour already on any checkbox or button closes the palette and leaves every pair
        ' unchanged, so two variables cannot end up sharing a colour through this handler.
        For Each Bouton In CollectionBoutons
            If Bouton.backcolor = sender.backcolor Then
                'Sortir de cette fonction si on tente de mettre une couleur déjà attribuée
                LireDonnees.Fform1.GroupBox30.Hide()
                Exit Sub
            End If
        Next
        'Attribuer la couleur choisie
        Dim nBouton As Long = 0
        For Each Bouton In CollectionBoutons
            nBouton = nBouton + 1
            If nBouton = BandesBoutonCouleurClic Then Bouton.backcolor = sender.backcolor
            If nBouton = BandesBoutonCouleurClic + 1 Then
                Bouton.backcolor = sender.backcolor
                LireDonnees.Fform1.GroupBox30.Hide()
                ' Redraws only when the current map is a bands map still visible in PictureBox32,
                ' using the rank display or the bands display according to RadioButton86.
                If TypeCarteEnCours = "Bandes" Then
                    If LireDonnees.Fform1.PictureBox32.Visible = True Then
                        If LireDonnees.Fform1.RadioButton86.Checked = False Then
                            Call BandesAfficherCarte("Ecran") 'Redessiner la carte avec la nouvelle couleur
                        Else
                            Call BandesAfficherCarteRangs("Ecran")
                        End If
                    End If
                End If
                Exit For
            End If
        Next

        Call BandesVerifierModule()

    End Sub
    ''' <summary>
    ''' Builds a bands map from the current choices. It shows a waiting message, generates the grid,
    ''' intersects the units, computes bounds or ranks by the selected method, draws on screen and
    ''' restores the cursors. Nothing happens unless Panel56 is visible.
    ''' </summary>
    Public Sub BandesTracerCarte()
        'Vider la fenetre carto: toute la surface de la picturebox32 (Et non seulement le rectangle de la carte); necessaire pour effacer le cadre gris si clic sur Carto en cours d'affichage de la carte.

        BandesNombreBandesParVariable = LireDonnees.Fform1.NumericUpDown20.Value
        ' BandesNombreBandesParVariable is read from NumericUpDown20 here, before any bound
        ' routine uses it to size BandesBornes.
        ReDim BandeTabRect(BandesNombreBandesParVariable)

        'Améliorer l'affichage
        If LireDonnees.Fform1.Panel56.Visible = True Then
            ' YaBandes must be True before drawing, because both legend routines skip their work
            ' otherwise.
            YaBandes = True
            Call AfficherPatientez()

            Fform1.Cursor = Cursors.WaitCursor
            LireDonnees.Fform1.PictureBox32.Cursor = Cursors.WaitCursor
            'Générer la grille de foird images
            Call BandesGenererGrille()


            'Intersecter les US
            Call BandesIntersectUS()

            'Calculer les bornes
            If LireDonnees.Fform1.RadioButton74.Checked Then
                ' One method runs: RadioButton74 gives quantiles, 73 mean and standard deviation,
                ' 75 Jenks and 86 ranks. If none is checked, the previous BandesBornes and
                ' BandesNombreBandes stay in use.
                Call BandesCalculerBornesMediane()
            ElseIf LireDonnees.Fform1.RadioButton73.Checked Then
                Call BandesCalculerBornesMoyenne()
            ElseIf LireDonnees.Fform1.RadioButton75.Checked Then
                Call BandesCalculerBornesJenks()
            ElseIf LireDonnees.Fform1.RadioButton86.Checked Then
                Call BandesCalculerRangs()
            End If

            'Affecter des couleurs et tracer la carte
            If LireDonnees.Fform1.RadioButton86.Checked Then
                ' Rank mode needs the rank display, which reads the "n***" codes as variable
                ' numbers. The other methods use BandesAfficherCarte, which reads class numbers.
                Call BandesAfficherCarteRangs("Ecran")
            Else
                Call BandesAfficherCarte("Ecran")
            End If

            Fform1.Cursor = Cursors.Arrow
            LireDonnees.Fform1.PictureBox32.Cursor = Cursors.Arrow


            ' The display routines enable MenuItem18. This line runs after them, so a full rebuild
            ' ends with it disabled, while a redraw started from the palette leaves it enabled.
            LireDonnees.Fform1.MenuItem18.Enabled = False

            'Libérer le graphic
            AffichageCarte.Dispose()

        End If

    End Sub
    ''' <summary>
    ''' Quantile method. Copies the checked columns from TabloStat and, per variable, sorts the
    ''' matched non-missing values. It sets bounds at fixed percentages of their count, with the
    ''' maximum on top, then writes each unit's class code.
    ''' </summary>
    Private Sub BandesCalculerBornesMediane()
        'Calcul des bornes dans un tableau 2D
        Dim TabloBornes() As Double
        Dim nVarParcourue, nUS As Long
        Dim ValVariabeLue As Double
        Dim CompteurUS As Long
        ' The second index runs to bands + 1 because the top bound is each variable's maximum
        ' value.
        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)

        ' Fresh arrays: each row's ValeurStat starts as Nothing, and ReDim Preserve below creates
        ' it with BandesNvarGrille + 1 slots.
        ReDim BandesTabloStat(NumLignesFichierStat) : ReDim BandesNombreBandes(NumLignesFichierStat)
        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim nRangVarDansInterfaceProp As Long = 0
        Dim nVarObjetCocheesParComit As Long = 0
        Dim NVarTableStatOK As Long = 0
        Dim nVariable As Long = 0

        Dim Bouton As Object
        ' Walks the Panel57 pairs. The k-th checked box fills column k, and the pair number finds
        ' the source column through RangVariablesDansBandes.
        For Each Bouton In CollectionBoutons
            nRangVarDansInterfaceProp = nRangVarDansInterfaceProp + 1
            If nRangVarDansInterfaceProp / 2 <> Int(nRangVarDansInterfaceProp / 2) Then
                nVariable = nVariable + 1
                If nVariable > CollectionBoutons.count Then GoTo suite4
                If Bouton.checked = True Then
                    Dim Nom As String = Bouton.text
                    NVarTableStatOK = NVarTableStatOK + 1
                    BandesNomVars(NVarTableStatOK) = Nom
                    BandesColors(NVarTableStatOK) = Bouton.backcolor
                    nVarParcourue = RangVariablesDansBandes(nVariable)
                    CompteurUS = CompteurUS + 1
                    ' Every row is recopied for each checked variable. Identifier, name and
                    ' Matched are the same each time; only column CompteurUS is new. CompteurUS
                    ' must stay within BandesNvarGrille, so BandesNvarGrille must equal the
                    ' checked count beforehand.
                    For nUS = 1 To NumLignesFichierStat
                        ReDim Preserve BandesTabloStat(nUS).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(nUS).ValeurStat(BandesNvarGrille)
                        Dim VarStatUS As LigneStat = TabloStat(nUS)
                        BandesTabloStat(nUS).Matched = TabloStat(nUS).Matched
                        BandesTabloStat(nUS).Iden = TabloStat(nUS).Iden
                        BandesTabloStat(nUS).Nom = TabloStat(nUS).Nom
                        BandesTabloStat(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                        BandesNombreBandes(nUS).Matched = TabloStat(nUS).Matched
                        BandesNombreBandes(nUS).Iden = TabloStat(nUS).Iden
                        BandesNombreBandes(nUS).Nom = TabloStat(nUS).Nom
                        BandesNombreBandes(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                    Next
                End If

            End If
        Next
suite4:
        Dim CumulEffectifAbsolu As Long


        'Calculer les quantilles
        Dim NombreObservationsAscendant As Long
        ' For each variable, keeps only matched units whose value is not the missing marker
        ' -1E+99. Val reads the text with a dot as decimal separator.
        For nVar As Long = 1 To BandesNvarGrille
            ReDim TabloBornes(NumLignesFichierStat)
            NombreObservationsAscendant = 0
            For nUS = 1 To NumLignesFichierStat
                If BandesTabloStat(nUS).Matched = 1 Then
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) <> -1.0E+99 Then
                        NombreObservationsAscendant = NombreObservationsAscendant + 1
                        TabloBornes(NombreObservationsAscendant) = Val(BandesTabloStat(nUS).ValeurStat(nVar))
                    End If
                End If
            Next nUS
            ' Values sit at indices 1 to n; index 0 stays 0 and is left out of the sort. With no
            ' observation, only index 0 remains and every bound below becomes 0.
            ReDim Preserve TabloBornes(NombreObservationsAscendant)
            Array.Sort(TabloBornes, 1, CInt(NombreObservationsAscendant))

            Dim limite1 As Long
            ' Each position is the count times a fraction, stored in a Long, which rounds to the
            ' nearest integer with ties to even. For n = 10 and 3 bands, the positions are 5, 8
            ' (7.5 rounded), 9 and 10. Only 2 to 5 bands are handled.
            Select Case BandesNombreBandesParVariable
                Case 2 : limite1 = NombreObservationsAscendant * 0.5
                    BandesBornes(nVar, 1) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.75
                    BandesBornes(nVar, 2) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant
                    BandesBornes(nVar, 3) = TabloBornes(limite1)

                Case 3 : limite1 = NombreObservationsAscendant * 0.5
                    BandesBornes(nVar, 1) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.75
                    BandesBornes(nVar, 2) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.9
                    BandesBornes(nVar, 3) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant
                    BandesBornes(nVar, 4) = TabloBornes(limite1)

                Case 4 : limite1 = NombreObservationsAscendant * 0.5
                    BandesBornes(nVar, 1) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.65
                    BandesBornes(nVar, 2) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.8
                    BandesBornes(nVar, 3) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.9
                    BandesBornes(nVar, 4) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant
                    BandesBornes(nVar, 5) = TabloBornes(limite1)

                Case 5 : limite1 = NombreObservationsAscendant * 0.5
                    BandesBornes(nVar, 1) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.6
                    BandesBornes(nVar, 2) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.7
                    BandesBornes(nVar, 3) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.8
                    BandesBornes(nVar, 4) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant * 0.9
                    BandesBornes(nVar, 5) = TabloBornes(limite1)
                    limite1 = NombreObservationsAscendant
                    BandesBornes(nVar, 6) = TabloBornes(limite1)
            End Select

        Next nVar

        'Classer les bornes

        For nUS = 1 To NumLignesFichierStat
            ' Gives each unit and variable the highest band whose lower bound it reaches, as
            ' "k***" plus the raw value. Unmatched units and missing values get "0***X".
            For nVar As Long = 1 To BandesNvarGrille
                If BandesTabloStat(nUS).Matched = 0 Then
                    BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                Else
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) = -1.0E+99 Then
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            ' Tests from the top bound downward, and Continue For moves to the
                            ' next variable once a code is written. For example, with 3 bands and
                            ' bounds 10, 14 and 20, a value of 15 gets "2***15".
                            Case 2 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 3 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 4 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 5 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 5) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "5***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                        End Select
                        ' Reached only when the value is below bound 1 (band 0). The cell's
                        ' previous text is parked in slot 0, where each later such case overwrites
                        ' it. The cell then becomes "0***" plus the value.
                        BandesNombreBandes(nUS).ValeurStat(0) = BandesNombreBandes(nUS).ValeurStat(nVar)
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                    End If
                End If
            Next
        Next


        CollectionBoutons = Nothing


    End Sub

    ''' <summary>
    ''' Draws the bands map into the bitmap, or into a metafile for "MetaFile", "AI" and "SVG"
    ''' output. It builds the brushes, fills each PileUSBandes region according to the unit's class,
    ''' and adds contours, frame, dressing and legend. It then shows the bitmap, and for AI or SVG
    ''' converts and deletes the temporary EMF.
    ''' </summary>
    Public Sub BandesAfficherCarte(ByVal TypeAffichage As String)
        'Affichage de la carte [définition de l'espace graphique + cadres de la carte (trace les composantes et calibre le cadre aux composantes)]

        'Variables globales
        ReDim BandesInfos(nUSBandes)

        Dim FichierCarteEnregistree As String
        Dim pinceauBlanc As Object
        ' Radios in GroupBox33 choose the fill for unreached bands and missing values; radios in
        ' GroupBox34 choose the contour colour. Each radio's BackColor is the colour used.
        Dim BoutonsCouleur As Object = LireDonnees.Fform1.GroupBox33.Controls 'Collection de boutons de choix couleur définie ici pour ne chercher qu'une fois
        Dim boutonsContours As Object = LireDonnees.Fform1.GroupBox34.Controls 'Collection de boutons de choix couleur définie ici pour ne chercher qu'une fois
        Dim nVar As Long
        Dim Bouton As Object
        Dim nBouton, nBouton2 As Long
        Dim nBoutonScrute As Long
        Dim nUnite As Long
        Dim nUS As Long
        Dim nVariable As Long


        'Ecrire des textes intermédiaires
        Dim TexteIntermedP1, TexteIntermedP2 As String
        Dim ILaLigne As Long

        Dim PointRepere As Long
        Dim Caracteresaecrire As Integer

        Dim PinceauCourant As Object

        Dim nVariableGrille As Long

        Dim i As Long


        ' "Ecran" gives an empty path, which BandesDefinirEspaceGraphique takes as bitmap-only
        ' drawing. AI and SVG both go through the same temporary EMF file.
        Select Case TypeAffichage
            Case "MetaFile"
                FichierCarteEnregistree = FichierMetaFile()
            Case "AI"
                FichierCarteEnregistree = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "SVG"
                FichierCarteEnregistree = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "Ecran"
                FichierCarteEnregistree = ""
        End Select

        ' Near-white default for bands a unit does not reach; the checked GroupBox33 radio, if
        ' any, replaces it.
        pinceauBlanc = New SolidBrush(Color.FromArgb(255, 250, 250, 250))

        ' CarteBitmap, AffichageCarte and MetaFichier are replaced through ByRef. In file modes,
        ' AffichageCarte then draws into the metafile.
        Call BandesDefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierCarteEnregistree)

        ReDim BrushesCouleur(BandesNvarGrille)
        Dim Colle As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim NumBouton As Long = 0
        Dim nVarChecked As Long = 0
        ' Colours come from the checked checkboxes in list order, the same order the bound
        ' routines used for BandesNomVars, so brush k matches variable k.
        For Each Bouton In Colle
            NumBouton = NumBouton + 1
            If NumBouton / 2 <> Int(NumBouton / 2) Then
                If Bouton.checked = True Then
                    nVarChecked = nVarChecked + 1
                    ReDim Preserve TabCouleurs(nVarChecked)
                    TabCouleurs(nVarChecked) = Bouton.backcolor
                End If
            End If
        Next
        For nVariableGrille = 1 To BandesNvarGrille
            ' Color.FromName on the colour's Name rebuilds the palette colour from its name.
            Dim PinceauCourant2 As New SolidBrush(Color.FromName(TabCouleurs(nVariableGrille).Name))
            BrushesCouleur(nVariableGrille) = PinceauCourant2
        Next

        For Each Bouton In BoutonsCouleur
            If Bouton.checked = True Then
                pinceauBlanc.color = Bouton.backcolor
            End If
        Next

        ' Sorts the identifiers and BandesNombreBandes together so units can be found by binary
        ' search. Slot 0 holds no identifier, and Nothing sorts before any string, so it stays at
        ' index 0. Only BandesNombreBandes is reordered; BandesTabloStat keeps its original order.
        Dim TabloTriPathBandes(NumLignesFichierStat) As String

        For nUS = 1 To NumLignesFichierStat
            TabloTriPathBandes(nUS) = BandesNombreBandes(nUS).Iden
        Next
        Array.Sort(TabloTriPathBandes, BandesNombreBandes)

        'Remplir les polygones couverts par une US (graphic.FillPath)
        For nUS = 1 To nUSBandes
            ' Each entry fills its own BandesInfos slot at the same index, sized to nUSBandes just
            ' above.
            Dim IdenUS As String = PileUSBandes(nUS).PileUSBandesIden
            Dim NumBande As Long = PileUSBandes(nUS).PileUSBandesNumBande
            Dim NumVar As Long = PileUSBandes(nUS).PileUSBandesNumVar
            ' BinarySearch returns a negative number when the identifier is absent. The test "> 0"
            ' also skips slot 0.
            Dim RangUS As Long = Array.BinarySearch(TabloTriPathBandes, IdenUS)

            If RangUS > 0 Then
                For nVariable = 1 To BandesNvarGrille
                    ' Each entry belongs to a single variable, and only that variable's class code
                    ' is read.
                    If nVariable = NumVar Then
                        BandesInfos(nUS).BandeInfoIden = IdenUS
                        BandesInfos(nUS).BandeInfoNomVar = BandesNomVars(nVariable)
                        BandesInfos(nUS).BandeInfoNom = BandesNombreBandes(RangUS).Nom
                        Dim BandeNumValeurUS As String = BandesNombreBandes(RangUS).ValeurStat(nVariable)
                        If Len(BandeNumValeurUS) >= 0 Then
                            ' Drops the four characters "k***" to keep the value; "X" marks a
                            ' missing or unmatched value.
                            BandeNumValeurUS = Mid(BandeNumValeurUS, 5)
                            If BandeNumValeurUS = "" Or BandeNumValeurUS = " " Or BandeNumValeurUS = "X" Then
                                BandesInfos(nUS).BandeInfoValeur = "X"
                            Else
                                If IsNumeric(Val(BandeNumValeurUS)) Then
                                    ' The info value is the raw value rounded to two decimals;
                                    ' "12.3456" gives 12.35.
                                    BandesInfos(nUS).BandeInfoValeur = Math.Round(Val(BandeNumValeurUS), 2).ToString
                                Else
                                    BandesInfos(nUS).BandeInfoValeur = "X"
                                End If

                            End If
                            If BandesInfos(nUS).BandeInfoValeur = "" Then BandesInfos(nUS).BandeInfoValeur = "X"
                        End If


                        'Effacer l'ancienne couleur avant d'appliquer la nouvelle couleur de remplissage
                        '[pour régler pb des zones grises en cas de changement de séparateur de décimal]
                        If Val(Mid(BandesNombreBandes(RangUS).ValeurStat(nVariable), 1, 1)) >= NumBande Then
                            ' Any exception while filling is ignored, and the region stays
                            ' unpainted.
                            Try
                                AffichageCarte.FillRegion(BrushesCouleur(nVariable), PileUSBandes(nUS).PileUSBandesIntersect)
                            Catch
                            End Try
                        Else
                            Try
                                AffichageCarte.FillRegion(pinceauBlanc, PileUSBandes(nUS).PileUSBandesIntersect)
                            Catch
                            End Try
                        End If

                    End If
                Next
            End If
        Next nUS


        'Tracer les contours des US
        Dim PinceauContours As Object = New Pen(Color.FromArgb(255, 250, 250, 250)) 'Blanc ou gris-clair

        'Choisir couleur contours
        For Each Bouton In boutonsContours
            If Bouton.checked = True Then
                PinceauContours.color = Bouton.backcolor
            End If
        Next

        ' Contours are drawn over the fills from index 1 to the array's upper bound, which also
        ' becomes nPolygones.
        nPolygones = UBound(PilePathPolyUS)
        For nUnite = 1 To nPolygones
            AffichageCarte.DrawPath(PinceauContours, PilePathPolyUS(nUnite))
        Next

        'Définir le cadre de la carte
        Call BandesCadreTracer()
        'Tracer texte intermédiaire et cartouche
        'Habillage soit de la composition, soit de la carte seule
        Call TraceCarte.C0_HabillageTracer(TypeAffichage)

        'Figer la fenêtre telle qu'elle est affichée
        Call BandesLegende(pinceauBlanc)

        ' Marks the current map as bands. The palette handler redraws only in that state, and the
        ' variable list stops pre-checking the selected variable.
        TypeCarteEnCours = "Bandes"

        ' In file modes, drawing after the switch went to the metafile, so the bitmap shown here
        ' does not carry that drawing.
        Call BandesTransfererGraphicsVersPictureBox(CarteBitmap)

        LireDonnees.Fform1.MenuItem4.Enabled = True
        LireDonnees.Fform1.MenuItem18.Enabled = True


        'Débloquer certaines commandes
        Fform1.Button1.Enabled = True

        'Libérer le metafichier
        If FichierCarteEnregistree <> "" Then
            ' Disposing the metafile Graphics and the metafile closes the EMF before
            ' Metafile2AIorSVG reads it. On screen the Graphics stays open; a call from
            ' BandesTracerCarte disposes it there.
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
        End If

        'Définir si possibilité ou non d'exportation AI ou SVG
        Dim XposTexte As Long = 0
        Dim XxposTexte As Long

        Dim YposTexte As Long = 0
        Dim YpposTexte As Long

        XposTexte = CarteBitmap.Width
        YposTexte = CarteBitmap.Height

        LireDonnees.Fform1.Label89.Text = XposTexte.ToString & " * " & YposTexte.ToString & " " & RechercheResource("R185")
        LireDonnees.Fform1.Label89.Show()

        ' Exports are offered only up to 1322500 pixels of bitmap area, measured on the bitmap
        ' even in file modes.
        If XposTexte * YposTexte > 1322500 Then
            LireDonnees.Fform1.Label90.Show()
            BandesAIouSVG = False
        Else
            LireDonnees.Fform1.Label90.Hide()
            BandesAIouSVG = True
        End If

        If BandesAIouSVG = True Then
            LireDonnees.Fform1.MenuItem5.Enabled = True
            LireDonnees.Fform1.MenuItem15.Enabled = True
        Else
            LireDonnees.Fform1.MenuItem5.Enabled = False
            LireDonnees.Fform1.MenuItem15.Enabled = False
        End If

        Select Case TypeAffichage
            Case "AI"
                Call BandesEnregistreAI_SVG.Metafile2AIorSVG("AI", FichierCarteEnregistree)
            Case "SVG"
                Call BandesEnregistreAI_SVG.Metafile2AIorSVG("SVG", FichierCarteEnregistree)
        End Select

        'Supprimer le fichier temporaire utilisé par le module AI
        Select Case TypeAffichage
            ' The temporary EMF is deleted after conversion; a failure to delete is ignored.
            Case "AI", "SVG"
                Try
                    Dim FichierAsupprimer As New System.IO.FileInfo(FichierCarteEnregistree)
                    If FichierAsupprimer.Exists Then FichierAsupprimer.Delete()
                Catch
                    'Fichier déjà détruit
                End Try
        End Select


    End Sub

    ''' <summary>
    ''' Counts the checked checkboxes (odd positions in Panel57) and returns the count through the
    ''' ByRef argument. It stores the count in BandesNvarGrille, then regenerates the grid and
    ''' rechecks module sizes with it.
    ''' </summary>
    Private Sub NumVarChecked(ByRef nVarChecked As Long)
        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()

        Dim nVariable As Long = 0
        nVarChecked = 0

        For Each Bouton As Object In CollectionBoutons
            nVariable = nVariable + 1
            If nVariable / 2 <> Int(nVariable / 2) Then
                If Bouton.checked = True Then
                    nVarChecked = nVarChecked + 1
                End If
            End If
        Next

        BandesNvarGrille = nVarChecked

        'Réinitialiser la grille pour qu'elle tienne compte de BandesNvarGrille
        Call BandesGenererGrille()

        Call BandesVerifierModule()


    End Sub
    ''' <summary>
    ''' Draws the bands legend right of the map. First the title, then for each variable a row of
    ''' bars whose widths grow with the band number, with bound labels written vertically and the
    ''' variable name. Last come a missing-value box and the name and parameters of the method.
    ''' </summary>
    Private Sub BandesLegende(ByVal PinceauGrisClair As SolidBrush)
        'Affiche la légende d'une carte de gradués


        'variables globales
        Dim PoliceTitre As Font
        Dim PoliceModalites As Font
        Dim PoliceLegendeUnite As Font
        Dim pinceauNoir2 As Object
        Dim crayon8 As Pen
        Dim LimtehautIndic, LimiteGaucheIndic As Integer
        Dim LongueurLegende, HauteurLegende As Double
        Dim LongueurIndic As Double

        Dim StrTitreLegende As String
        Dim xPosition, yPosition As Integer
        Dim nVariableGrille As Long
        Dim nbande As Long
        Dim TexteIntermedP1 As String

        Dim RectanglesZonesLegende As Rectangle

        Dim PoliceTexteTitre As Long
        Dim PoliceTexteLegendeUnite As Long
        Dim PoliceTexteModalites As Long

        If YaBandes Then
            'Taille de police
            PoliceTexteTitre = 12
            PoliceTexteLegendeUnite = 11
            PoliceTexteModalites = 9

            'Orientations possibles texte (Degrés) : 0 / 90 / -90
            PoliceTitre = New Font("Arial", PoliceTexteTitre, FontStyle.Bold, GraphicsUnit.Pixel)
            PoliceLegendeUnite = New Font("Arial Narrow", PoliceTexteLegendeUnite, FontStyle.Bold, GraphicsUnit.Pixel)
            PoliceModalites = New Font("Arial", PoliceTexteModalites, FontStyle.Regular, GraphicsUnit.Pixel)

            pinceauNoir2 = New SolidBrush(Color.Black)
            crayon8 = New Pen(Color.Black)

            LimtehautIndic = BandesXmaxEcranTousCalques 'Limite à droite de l'indicateur
            LimiteGaucheIndic = BandesYmaxEcranTousCalques  'Variable type Rectangle hors procédure pour accélérer le traitement

            ' The legend starts 35 pixels right of the map's right edge, and its title lands level
            ' with the top of the map extent.
            LongueurLegende = BandesXmaxEcranTousCalques + 35 'Absisse de la fin du carré différentiel
            Dim yDepart As Double = BandesYminEcranTousCalques + 70

            'Longueur de la légende = 4% de la largeur de la fenêtre de trace
            LongueurIndic = LimtehautIndic / 100 * 4

            'Hauteur verticale de la légende
            If nModalites > 25 Then
                HauteurLegende = LongueurIndic / 7
            Else
                HauteurLegende = LongueurIndic / 5
            End If

            Dim TexteLegende As String
            TexteLegende = RechercheResource("R240")

            'TITRE
            'Ecrire le titre
            xPosition = LongueurLegende - 11
            yPosition = yDepart - 45 - 25
            AffichageCarte.DrawString(TexteLegende, PoliceTitre, Brushes.Black, xPosition, yPosition)

            'Modalités
            xPosition = LongueurLegende
            yPosition = yDepart
            Dim VertStringFormat As New StringFormat()
            VertStringFormat.FormatFlags = StringFormatFlags.DirectionVertical
            For nVariableGrille = 1 To BandesNvarGrille
                xPosition = LongueurLegende
                pinceauNoir2.color = BrushesCouleur(nVariableGrille).Color
                AffichageCarte.DrawLine(Pens.Black, xPosition - 3, yPosition + 1, xPosition - 3, yPosition - 3)

                ' The first label is bound 1. Variables whose names contain "DENSI" or "DICHT" in
                ' any case show their bounds through Math.Exp; a bound of 2 shows as 7,4.
                Dim ValeurTemporaire As Double = BandesBornes(nVariableGrille, 1)
                Dim IndiceLnMax As Long = InStr(1, UCase(BandesNomVars(nVariableGrille)), "DENSI")
                If IndiceLnMax = 0 Then
                    'Cas des cartes en allemand
                    IndiceLnMax = InStr(1, UCase(BandesNomVars(nVariableGrille)), "DICHT")
                End If
                If IndiceLnMax > 0 Then
                    'Repasser en valeur non Lasée
                    Try
                        ValeurTemporaire = Math.Exp(ValeurTemporaire)
                    Catch ex As Exception

                    End Try
                End If


                ' Rounded to one decimal, with the dot replaced by a comma and ",0" added to whole
                ' numbers: 12 gives "12,0" and 3.14159 gives "3,1".
                ValeurTemporaire = Math.Round(ValeurTemporaire, 1) 'Conserver un chiffre après la virgule
                TexteLegende = ValeurTemporaire.ToString
                TexteLegende = Replace(TexteLegende, ".", ",")
                If InStr(1, TexteLegende, ",") = 0 Then TexteLegende = TexteLegende & ",0" 'Ajouter une décimale si nécessaire

                Dim NbreCaracteresMax As Integer = Len(TexteLegende)
                ' Vertical labels end near the tick: each extra character starts the label 5
                ' pixels higher, from 10 pixels for one character to 35 for six or more.
                Select Case NbreCaracteresMax
                    Case 1 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 10, VertStringFormat)
                    Case 2 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 15, VertStringFormat)
                    Case 3 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 20, VertStringFormat)
                    Case 4 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 25, VertStringFormat)
                    Case 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 30, VertStringFormat)
                    Case Is > 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 11, yPosition - 35, VertStringFormat)
                End Select

                'Dessiner BandesNombreBandesParVariable rectangles, suivis de leurs bornes inférieures
                'Parcourir les Bandes (tours BandesNombreBandesParVariable fois)
                For nbande = 1 To BandesNombreBandesParVariable
                    'Dessiner la bande
                    RectanglesZonesLegende.X = xPosition
                    RectanglesZonesLegende.Y = yPosition
                    ' Band n is LargeurBande * n wide and 30 high. After each bar, x moves past it
                    ' plus 3 pixels for the tick, then 3 more after the label. With LargeurBande
                    ' 4, the bars are 4, 8 and 12 pixels wide.
                    RectanglesZonesLegende.Width = LargeurBande * nbande
                    RectanglesZonesLegende.Height = 30
                    AffichageCarte.FillRectangle(pinceauNoir2, RectanglesZonesLegende)

                    'Ecrire sa borne inférieure
                    xPosition = xPosition + RectanglesZonesLegende.Width + 3

                    AffichageCarte.DrawLine(Pens.Black, xPosition, yPosition + 1, xPosition, yPosition - 3)
                    ' The label after band n is bound n + 1, so the last label is the variable's
                    ' maximum.
                    ValeurTemporaire = BandesBornes(nVariableGrille, nbande + 1)

                    IndiceLnMax = InStr(1, UCase(BandesNomVars(nVariableGrille)), "DENSI")
                    If IndiceLnMax = 0 Then
                        IndiceLnMax = InStr(1, UCase(BandesNomVars(nVariableGrille)), "DICHT")
                    End If
                    If IndiceLnMax > 0 Then
                        'Repasser en valeur non Lasée
                        Try
                            ValeurTemporaire = Math.Exp(ValeurTemporaire)
                        Catch ex As Exception

                        End Try
                    End If

                    ValeurTemporaire = Math.Round(ValeurTemporaire, 1) 'Conserver un chiffre après la virgule
                    TexteLegende = ValeurTemporaire.ToString
                    TexteLegende = Replace(TexteLegende, ".", ",")
                    If InStr(1, TexteLegende, ",") = 0 Then TexteLegende = TexteLegende & ",0" 'Ajouter une décimale si nécessaire

                    NbreCaracteresMax = Len(TexteLegende)
                    ' The last label sits 3 pixels left of its tick instead of 6.
                    If nbande <> BandesNombreBandesParVariable Then
                        Select Case NbreCaracteresMax
                            Case 1 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 10, VertStringFormat)
                            Case 2 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 15, VertStringFormat)
                            Case 3 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 20, VertStringFormat)
                            Case 4 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 25, VertStringFormat)
                            Case 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 30, VertStringFormat)
                            Case Is > 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 6, yPosition - 35, VertStringFormat)
                        End Select
                    Else
                        Select Case NbreCaracteresMax
                            Case 1 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 10, VertStringFormat)
                            Case 2 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 15, VertStringFormat)
                            Case 3 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 20, VertStringFormat)
                            Case 4 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 25, VertStringFormat)
                            Case 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 30, VertStringFormat)
                            Case Is > 5 : AffichageCarte.DrawString(TexteLegende, PoliceModalites, Brushes.Black, xPosition - 3, yPosition - 35, VertStringFormat)
                        End Select
                    End If
                    xPosition = xPosition + 3
                Next nbande
                'Passer à la variable suivante
                yPosition = yPosition + 32
                ' The variable name goes 32 pixels below its bars, and the next variable starts 60
                ' pixels lower.
                AffichageCarte.DrawString(BandesNomVars(nVariableGrille), PoliceLegendeUnite, Brushes.Black, LongueurLegende, yPosition)
                yPosition = yPosition + 60

            Next nVariableGrille

            'Valeur Manquantes
            xPosition = LongueurLegende
            ' The missing-value box is placed 35 pixels back up from the position reached after
            ' the last variable.
            yPosition = yPosition - 35

            AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)

            ' A black 16-pixel square under a 14-pixel square in the background brush gives a
            ' 1-pixel black border around the unreached-band colour.
            RectanglesZonesLegende.X = xPosition
            RectanglesZonesLegende.Y = yPosition
            RectanglesZonesLegende.Width = 16
            RectanglesZonesLegende.Height = 16
            AffichageCarte.FillRectangle(Brushes.Black, RectanglesZonesLegende)

            RectanglesZonesLegende.X = xPosition + 1
            RectanglesZonesLegende.Y = yPosition + 1
            RectanglesZonesLegende.Width = 14
            RectanglesZonesLegende.Height = 14
            AffichageCarte.FillRectangle(PinceauGrisClair, RectanglesZonesLegende)


            xPosition = xPosition + RectanglesZonesLegende.Width + 3
            AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)
            AffichageCarte.DrawString(RechercheResource("R832"), PoliceLegendeUnite, Brushes.Black, LongueurLegende + 20, yPosition + 4)

            'Définir le vocabulaire pour afficher la méthode utilisée
            Dim Titre1 As String = ""
            Dim Titre2 As String = ""
            ' The method text mirrors the bound routines: percentage positions for RadioButton74,
            ' mean plus multiples of sigma for RadioButton73, and for Jenks the band count with
            ' twice that count, the number of classes passed to C3_DiscretJenksCercles.
            If LireDonnees.Fform1.RadioButton74.Checked = True Then
                Select Case BandesNombreBandesParVariable
                    Case 2 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R800") 'quantiles
                        Titre2 = "2 " & RechercheResource("R815") 'Nbre de quantiles
                        TexteIntermedP1 = "[50%ile, 75%, Max]"
                    Case 3 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R800") 'quantiles
                        Titre2 = "3 " & RechercheResource("R815") 'Nbre de quantiles
                        TexteIntermedP1 = "[50%ile, 75%, 90%, Max]"
                    Case 4 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R800") 'quantiles
                        Titre2 = "4 " & RechercheResource("R815") 'Nbre de quantiles
                        TexteIntermedP1 = "[50%ile, 65%, 80%, 90%, Max]"
                    Case 5 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R800") 'quantiles
                        Titre2 = "5 " & RechercheResource("R815") 'Nbre de quantiles
                        TexteIntermedP1 = "[50%ile, 60%, 70%, 80%, 90%, Max]"
                End Select
            End If

            If LireDonnees.Fform1.RadioButton73.Checked = True Then
                'Méthode des écart types
                Select Case BandesNombreBandesParVariable
                    Case 2 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R799")
                        Titre2 = "2 " & RechercheResource("R815")
                        TexteIntermedP1 = "[M, M+0,75σ, Max]"
                    Case 3 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R799")
                        Titre2 = "3 " & RechercheResource("R815")
                        TexteIntermedP1 = "[M, M+0,5σ, M+1,25σ, Max]"
                    Case 4 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R799")
                        Titre2 = "4 " & RechercheResource("R815")
                        TexteIntermedP1 = "[M, M+0,5σ, M+1,0σ, M+1,5σ, Max]"
                    Case 5 : Titre1 = RechercheResource("R814") & ">" & RechercheResource("R799")
                        Titre2 = "5 " & RechercheResource("R815")
                        TexteIntermedP1 = "[M, M+0,5σ, M+0,75σ, M+1,0σ, M+1,5σ, Max]"
                End Select
            End If

            If LireDonnees.Fform1.RadioButton75.Checked = True Then
                'Jenks
                Select Case BandesNombreBandesParVariable
                    Case 2 : Titre1 = RechercheResource("R814") & "Jenks"
                        Titre2 = "2 " & RechercheResource("R815") 'Nbre de classes
                        TexteIntermedP1 = "2 " & RechercheResource("R816") & "4 " & RechercheResource("R817")
                    Case 3 : Titre1 = RechercheResource("R814") & "Jenks"
                        Titre2 = "3 " & RechercheResource("R815") 'Nbre de classes
                        TexteIntermedP1 = "3 " & RechercheResource("R816") & "6 " & RechercheResource("R817")
                    Case 4 : Titre1 = RechercheResource("R814") & "Jenks"
                        Titre2 = "4 " & RechercheResource("R815") 'Nbre de classes
                        TexteIntermedP1 = "4 " & RechercheResource("R816") & "8 " & RechercheResource("R817")
                    Case 5 : Titre1 = RechercheResource("R814") & "Jenks"
                        Titre2 = "5 " & RechercheResource("R815") 'Nbre de classes
                        TexteIntermedP1 = "5 " & RechercheResource("R816") & "10 " & RechercheResource("R817")
                End Select
            End If

            xPosition = LongueurLegende
            yPosition = yPosition + 55
            AffichageCarte.DrawString(Titre1, PoliceLegendeUnite, Brushes.Black, xPosition - 11, yPosition - 35)
            AffichageCarte.DrawString(Titre2, PoliceLegendeUnite, Brushes.Black, xPosition - 11, yPosition - 25)
            'Méthode
            AffichageCarte.DrawString(TexteIntermedP1, PoliceLegendeUnite, Brushes.Black, xPosition - 11, yPosition - 15)

        End If

    End Sub

    ''' <summary>
    ''' Computes the module size in map units. It lists in ListBox10 the identifiers of units
    ''' narrower than the module, and puts their count in Label86. Bands mode uses NumericUpDown18 x
    ''' variables x bands; rank mode uses TailleModuleRangs x NumericUpDown18.
    ''' </summary>
    Public Sub BandesVerifierModule()
        Dim TailleModule As Long
        Dim N As Long
        Dim LigneUS As Long

        ' Sized by nPolygones, which must be current, since LargeursUS and LargeurUSIden are read
        ' from 1 to nPolygones.
        Dim TableauIdenUsTropLarges(nPolygones) As String

        If LireDonnees.Fform1.RadioButton86.Checked = False Then
            'Méthode des bandes
            TailleModule = LireDonnees.Fform1.NumericUpDown18.Value * (BandesNvarGrille * LireDonnees.Fform1.NumericUpDown20.Value)
        Else
            'Méthode des rangs
            If LireDonnees.Fform1.RadioButton86.Checked Then
                'Nb de variables utilisées pour dépasser tous les US les plus larges
                Dim nVariableUtilisees As Long = LireDonnees.Fform1.NumericUpDown21.Value
                ' Triangular sum 1 + ... + N of the ranks chosen in NumericUpDown21: N = 3 gives
                ' 6, and with NumericUpDown18 = 2 the module is 12. It equals the segment lengths
                ' N, N-1, ..., 1 used by BandesAfficherCarteRangs.
                TailleModuleRangs = 0
                For N = 1 To nVariableUtilisees
                    TailleModuleRangs = TailleModuleRangs + N
                Next
            End If
            TailleModule = TailleModuleRangs * LireDonnees.Fform1.NumericUpDown18.Value

        End If

        ' Label85 gets the same total that BandesAfficherInterface computes, now with the fresh
        ' TailleModuleRangs.
        LireDonnees.Fform1.Label85.Text = RechercheResource("R806") & TailleModule.ToString
        LireDonnees.Fform1.ListBox10.Items.Clear()
        Dim CompteurUsTropLarges As Long = 0
        For LigneUS = 1 To nPolygones
            ' The module must be strictly larger; a unit exactly as wide as the module is not
            ' listed.
            If TailleModule > LargeursUS(LigneUS) Then
                CompteurUsTropLarges = CompteurUsTropLarges + 1
                TableauIdenUsTropLarges(CompteurUsTropLarges) = LargeurUSIden(LigneUS)
                LireDonnees.Fform1.ListBox10.Items.Add(TableauIdenUsTropLarges(CompteurUsTropLarges))
            End If
        Next
        If CompteurUsTropLarges > 0 Then
            LireDonnees.Fform1.Label86.Text = RechercheResource("R812") & CompteurUsTropLarges.ToString & RechercheResource("R813")
            LireDonnees.Fform1.ListBox10.Show()
        Else
            LireDonnees.Fform1.Label86.Text = ""
            LireDonnees.Fform1.ListBox10.Hide()
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Mean and standard deviation method. It uses the same copy and classification as the quantile
    ''' routine. The bounds sit at the mean and at the mean plus multiples of the population
    ''' standard deviation, topped by the maximum.
    ''' </summary>
    Private Sub BandesCalculerBornesMoyenne()
        'Calcul des bornes dans un tableau 2D
        Dim TabloBornes() As Double
        Dim nVarParcourue, nUS As Long
        Dim ValVariabeLue As Double
        Dim CompteurUS As Long
        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)

        ReDim BandesTabloStat(NumLignesFichierStat) : ReDim BandesNombreBandes(NumLignesFichierStat)
        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim nRangVarDansInterfaceProp As Long = 0
        Dim nVarObjetCocheesParComit As Long = 0
        Dim NVarTableStatOK As Long = 0
        Dim nVariable As Long = 0

        Dim Bouton As Object
        ' Same pair walk and column copy as the quantile routine, without its early exit on the
        ' pair count.
        For Each Bouton In CollectionBoutons
            nRangVarDansInterfaceProp = nRangVarDansInterfaceProp + 1
            If nRangVarDansInterfaceProp / 2 <> Int(nRangVarDansInterfaceProp / 2) Then
                nVariable = nVariable + 1
                If Bouton.checked = True Then
                    Dim Nom As String = Bouton.text
                    NVarTableStatOK = NVarTableStatOK + 1
                    BandesNomVars(NVarTableStatOK) = Nom
                    BandesColors(NVarTableStatOK) = Bouton.backcolor
                    nVarParcourue = RangVariablesDansBandes(nVariable)
                    CompteurUS = CompteurUS + 1
                    For nUS = 1 To NumLignesFichierStat
                        ReDim Preserve BandesTabloStat(nUS).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(nUS).ValeurStat(BandesNvarGrille)
                        Dim VarStatUS As LigneStat = TabloStat(nUS)
                        BandesTabloStat(nUS).Matched = TabloStat(nUS).Matched
                        BandesTabloStat(nUS).Iden = TabloStat(nUS).Iden
                        BandesTabloStat(nUS).Nom = TabloStat(nUS).Nom
                        BandesTabloStat(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                        BandesNombreBandes(nUS).Matched = TabloStat(nUS).Matched
                        BandesNombreBandes(nUS).Iden = TabloStat(nUS).Iden
                        BandesNombreBandes(nUS).Nom = TabloStat(nUS).Nom
                        BandesNombreBandes(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                    Next
                End If
            End If
        Next
        Dim CumulEffectifAbsolu As Long

        Dim NombreObservationsAscendant As Long
        ' Same gathering and sorting of matched, non-missing values as the quantile routine.
        For nVar As Long = 1 To BandesNvarGrille
            ReDim TabloBornes(NumLignesFichierStat)
            NombreObservationsAscendant = 0
            For nUS = 1 To NumLignesFichierStat
                If BandesTabloStat(nUS).Matched = 1 Then
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) <> -1.0E+99 Then
                        NombreObservationsAscendant = NombreObservationsAscendant + 1
                        TabloBornes(NombreObservationsAscendant) = Val(BandesTabloStat(nUS).ValeurStat(nVar))
                    End If
                End If
            Next nUS
            ReDim Preserve TabloBornes(NombreObservationsAscendant)
            Array.Sort(TabloBornes, 1, CInt(NombreObservationsAscendant))

            Dim ValeurCote As Double
            Dim ValeurMoyenne, ValeurTemporaire, EcartType As Double
            ValeurMoyenne = 0 : ValeurTemporaire = 0

            ' Population standard deviation from sums: square root of (mean of squares minus
            ' squared mean). For 2, 4 and 6, the mean is 4 and sigma is sqrt(56/3 - 16), about
            ' 1.63. With no observations, the floating-point divisions give NaN rather than an
            ' exception.
            Try
                For n As Long = 1 To NombreObservationsAscendant
                    ValeurCote = TabloBornes(n)
                    ValeurMoyenne = ValeurMoyenne + ValeurCote
                    ValeurTemporaire = ValeurTemporaire + (ValeurCote * ValeurCote)
                Next
                ValeurMoyenne = ValeurMoyenne / NombreObservationsAscendant
                EcartType = Math.Sqrt(ValeurTemporaire / NombreObservationsAscendant - ValeurMoyenne * ValeurMoyenne)
            Catch
                ValeurMoyenne = 1
                EcartType = 0
            End Try


            ' With 3 bands, mean 10 and sigma 4, the bounds are 10, 12, 15 and the maximum. For
            ' every band count, the top slot is the largest sorted value.
            Select Case BandesNombreBandesParVariable
                Case 2
                    BandesBornes(nVar, 1) = ValeurMoyenne
                    BandesBornes(nVar, 2) = ValeurMoyenne + EcartType * 0.75
                    BandesBornes(nVar, 3) = TabloBornes(NombreObservationsAscendant)
                Case 3
                    BandesBornes(nVar, 1) = ValeurMoyenne
                    BandesBornes(nVar, 2) = ValeurMoyenne + EcartType * 0.5
                    BandesBornes(nVar, 3) = ValeurMoyenne + EcartType * 1.25
                    BandesBornes(nVar, 4) = TabloBornes(NombreObservationsAscendant)
                Case 4
                    BandesBornes(nVar, 1) = ValeurMoyenne
                    BandesBornes(nVar, 2) = ValeurMoyenne + EcartType * 0.5
                    BandesBornes(nVar, 3) = ValeurMoyenne + EcartType
                    BandesBornes(nVar, 4) = ValeurMoyenne + EcartType * 1.5
                    BandesBornes(nVar, 5) = TabloBornes(NombreObservationsAscendant)
                Case 5
                    BandesBornes(nVar, 1) = ValeurMoyenne
                    BandesBornes(nVar, 2) = ValeurMoyenne + EcartType * 0.5
                    BandesBornes(nVar, 3) = ValeurMoyenne + EcartType * 0.75
                    BandesBornes(nVar, 4) = ValeurMoyenne + EcartType
                    BandesBornes(nVar, 5) = ValeurMoyenne + EcartType * 1.5
                    BandesBornes(nVar, 6) = TabloBornes(NombreObservationsAscendant)
            End Select
        Next nVar

        'Classer les bornes

        For nUS = 1 To NumLignesFichierStat
            ' Same classification as the quantile routine: the highest bound reached gives the
            ' code, and missing or unmatched units get "0***X".
            For nVar As Long = 1 To BandesNvarGrille
                If BandesTabloStat(nUS).Matched = 0 Then
                    BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                Else
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) = -1.0E+99 Then
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            Case 2 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 3 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 4 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 5 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 5) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "5***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                        End Select
                        BandesNombreBandes(nUS).ValeurStat(0) = BandesNombreBandes(nUS).ValeurStat(nVar)
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Jenks method, with the same copy and classification as the other bound routines. Its bounds
    ''' come from C3_DiscretJenksCercles run with twice as many classes as bands, and only entries 2
    ''' to bands + 1 of its result are used.
    ''' </summary>
    Private Sub BandesCalculerBornesJenks()
        'Calcul des bornes dans un tableau 2D
        Dim TabloBornes() As Double
        Dim nVarParcourue, nUS As Long
        Dim ValVariabeLue As Double
        Dim CompteurUS As Long
        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)

        ReDim BandesTabloStat(NumLignesFichierStat) : ReDim BandesNombreBandes(NumLignesFichierStat)
        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim nRangVarDansInterfaceProp As Long = 0
        Dim nVarObjetCocheesParComit As Long = 0
        Dim NVarTableStatOK As Long = 0
        Dim nVariable As Long = 0

        Dim Bouton As Object
        ' Same pair walk and column copy as the other bound routines.
        For Each Bouton In CollectionBoutons
            nRangVarDansInterfaceProp = nRangVarDansInterfaceProp + 1
            If nRangVarDansInterfaceProp / 2 <> Int(nRangVarDansInterfaceProp / 2) Then
                nVariable = nVariable + 1
                If Bouton.checked = True Then
                    Dim Nom As String = Bouton.text
                    NVarTableStatOK = NVarTableStatOK + 1
                    BandesNomVars(NVarTableStatOK) = Nom
                    BandesColors(NVarTableStatOK) = Bouton.backcolor
                    nVarParcourue = RangVariablesDansBandes(nVariable)
                    CompteurUS = CompteurUS + 1
                    For nUS = 1 To NumLignesFichierStat
                        ReDim Preserve BandesTabloStat(nUS).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(nUS).ValeurStat(BandesNvarGrille)
                        Dim VarStatUS As LigneStat = TabloStat(nUS)
                        BandesTabloStat(nUS).Matched = TabloStat(nUS).Matched
                        BandesTabloStat(nUS).Iden = TabloStat(nUS).Iden
                        BandesTabloStat(nUS).Nom = TabloStat(nUS).Nom
                        BandesTabloStat(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                        BandesNombreBandes(nUS).Matched = TabloStat(nUS).Matched
                        BandesNombreBandes(nUS).Iden = TabloStat(nUS).Iden
                        BandesNombreBandes(nUS).Nom = TabloStat(nUS).Nom
                        BandesNombreBandes(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                    Next
                End If
            End If
        Next
        ' Receives the break positions from C3_DiscretJenksCercles; it is declared once and reused
        ' for every variable.
        Dim TabloIntervallesClasses(BandesNombreBandesParVariable * 2 + 1) As Double 'Class limites
        Dim NombreObservationsAscendant As Long
        ' Same gathering and sorting of matched, non-missing values as the quantile routine.
        For nVar As Long = 1 To BandesNvarGrille
            ReDim TabloBornes(NumLignesFichierStat)
            NombreObservationsAscendant = 0
            For nUS = 1 To NumLignesFichierStat
                If BandesTabloStat(nUS).Matched = 1 Then
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) <> -1.0E+99 Then
                        NombreObservationsAscendant = NombreObservationsAscendant + 1
                        TabloBornes(NombreObservationsAscendant) = Val(BandesTabloStat(nUS).ValeurStat(nVar))
                    End If
                End If
            Next nUS
            ReDim Preserve TabloBornes(NombreObservationsAscendant)
            Array.Sort(TabloBornes, 1, CInt(NombreObservationsAscendant))

            Select Case BandesNombreBandesParVariable
                Case 2
                    ' Entries of TabloIntervallesClasses are used as indices into the sorted
                    ' values. Bound 1 takes entry bands + 1, and each next bound takes the entry
                    ' below, down to entry 2. For 3 bands, entries 4, 3 and 2 give bounds 1, 2 and
                    ' 3, and the top slot is the maximum.
                    Call C3_DiscretJenksCercles(TabloBornes, NombreObservationsAscendant, 4, TabloIntervallesClasses)
                    BandesBornes(nVar, 1) = TabloBornes(TabloIntervallesClasses(3))
                    BandesBornes(nVar, 2) = TabloBornes(TabloIntervallesClasses(2))
                    BandesBornes(nVar, 3) = TabloBornes(NombreObservationsAscendant)

                Case 3
                    Call C3_DiscretJenksCercles(TabloBornes, NombreObservationsAscendant, 6, TabloIntervallesClasses)
                    BandesBornes(nVar, 1) = TabloBornes(TabloIntervallesClasses(4))
                    BandesBornes(nVar, 2) = TabloBornes(TabloIntervallesClasses(3))
                    BandesBornes(nVar, 3) = TabloBornes(TabloIntervallesClasses(2))
                    BandesBornes(nVar, 4) = TabloBornes(NombreObservationsAscendant)

                Case 4
                    Call C3_DiscretJenksCercles(TabloBornes, NombreObservationsAscendant, 8, TabloIntervallesClasses)
                    BandesBornes(nVar, 1) = TabloBornes(TabloIntervallesClasses(5))
                    BandesBornes(nVar, 2) = TabloBornes(TabloIntervallesClasses(4))
                    BandesBornes(nVar, 3) = TabloBornes(TabloIntervallesClasses(3))
                    BandesBornes(nVar, 4) = TabloBornes(TabloIntervallesClasses(2))
                    BandesBornes(nVar, 5) = TabloBornes(NombreObservationsAscendant)

                Case 5
                    Call C3_DiscretJenksCercles(TabloBornes, NombreObservationsAscendant, 10, TabloIntervallesClasses)
                    BandesBornes(nVar, 1) = TabloBornes(TabloIntervallesClasses(6))
                    BandesBornes(nVar, 2) = TabloBornes(TabloIntervallesClasses(5))
                    BandesBornes(nVar, 3) = TabloBornes(TabloIntervallesClasses(4))
                    BandesBornes(nVar, 4) = TabloBornes(TabloIntervallesClasses(3))
                    BandesBornes(nVar, 5) = TabloBornes(TabloIntervallesClasses(2))
                    BandesBornes(nVar, 6) = TabloBornes(NombreObservationsAscendant)
            End Select


        Next nVar

        'Classer les bornes

        For nUS = 1 To NumLignesFichierStat
            ' Same classification into "k***value" codes as the quantile routine.
            For nVar As Long = 1 To BandesNvarGrille
                If BandesTabloStat(nUS).Matched = 0 Then
                    BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                Else
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) = -1.0E+99 Then
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            Case 2 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 3 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 4 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                            Case 5 : If Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 5) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "5***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 4) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "4***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 3) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "3***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 2) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "2***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= BandesBornes(nVar, 1) Then
                                    BandesNombreBandes(nUS).ValeurStat(nVar) = "1***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                                    Continue For
                                End If

                        End Select
                        BandesNombreBandes(nUS).ValeurStat(0) = BandesNombreBandes(nUS).ValeurStat(nVar)
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Draws a waiting message on a fresh screen bitmap, shows it in PictureBox32 and disposes the
    ''' Graphics. The bitmap stays on display until a map replaces it.
    ''' </summary>
    Public Sub AfficherPatientez()
        Call BandesDefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, "")
        Dim TailleFonte As Long = 25
        Dim PoliceTexteTitre As New Font("Arial", TailleFonte, FontStyle.Bold, GraphicsUnit.Pixel)

        Dim TitreCarteArrivee As String = RechercheResource("R818")
        ' The message is split after "...": the first part keeps the dots and the next character,
        ' and the rest goes two lines lower. "Wait... now" becomes "Wait... " and "now". Without
        ' "...", the split falls after the third character.
        Dim IndexParenthese As Long = InStr(1, TitreCarteArrivee, "...")
        Dim PremierePartie As String = Mid(TitreCarteArrivee, 1, IndexParenthese + 3)
        Dim SecondePartie = Mid(TitreCarteArrivee, IndexParenthese + 4)

        TitreCarteArrivee = PremierePartie & vbCrLf & vbCrLf & SecondePartie

        Dim TailleTexteTitre = AffichageCarte.MeasureString(TitreCarteArrivee, PoliceTexteTitre)
        Dim XPosition As Integer = 10
        ' Centred vertically on the form height, then raised 100 pixels; x stays at 10.
        Dim YPosition As Integer = LireDonnees.Fform1.Height - TailleTexteTitre.height
        YPosition = YPosition / 2
        YPosition = YPosition - 100
        AffichageCarte.DrawString(TitreCarteArrivee, PoliceTexteTitre, Brushes.DarkCyan, XPosition, YPosition)
        Call BandesTransfererGraphicsVersPictureBox(CarteBitmap)

        AffichageCarte.Dispose()
    End Sub

    ''' <summary>
    ''' Creates the drawing surface. The bitmap is sized from the form and zoom while the map extent
    ''' is unknown, otherwise from the extent plus margins. A Graphics is opened on it, and when a
    ''' file path is given an EMF+ dual metafile becomes the drawing target.
    ''' </summary>
    Public Sub BandesDefinirEspaceGraphique(ByRef CarteBitmap As Bitmap, ByRef AffichageCarte As System.Drawing.Graphics, ByRef MetaFichier As System.Drawing.Imaging.Metafile, ByVal FichierCarteEnregistree As String)
        'Redimensionner la carte en fonction de l'étendue du projet

        Dim hdc As IntPtr
        Dim xm As Integer
        Dim ym As Integer
        ' A zero extent means not known yet. Width is the form minus 1.03 times GroupBox3, height
        ' is the form minus 10, and both are multiplied by the zoom in NumericUpDown19.
        If BandesXmaxEcranTousCalques = 0 Then

            'Ajuster la feuille a l'écran pour ne pas dépasser
            'Pas de division par deux de Fform1.Picturebox3.Width car elle ne prend pas en compte le composant Menustrip 
            '(il ne faut donc pas déplacer picturebox3 lors de la maximisation de Fform1)

            xm = (LireDonnees.Fform1.Width - (LireDonnees.Fform1.GroupBox3.Width * 1.03)) 'Réduire la largeur pour éviter que la zone d'affichage ne recouvre le groupbox_commandes
            ym = LireDonnees.Fform1.Height - 10 'Feuille + petite que l'écran pour qu'elle soit dans le PictureBox3
            xm = xm * LireDonnees.Fform1.NumericUpDown19.Value
            ym = ym * LireDonnees.Fform1.NumericUpDown19.Value
        Else
            Call BandesMinMaxTousCalques()

            ' With a known extent, 200 pixels are added on the right for the legend and 100 below,
            ' so an 800 x 600 extent gives a 1000 x 700 bitmap.
            xm = BandesXmaxEcranTousCalques + 200
            ym = BandesYmaxEcranTousCalques + 100
        End If


        'Maximiser la carte pour la trace (stockée ds un bitmap)
        CarteBitmap = New Bitmap(xm, ym) ' Le bitmap couvre toute l'image; il est ensuite étiré pour tenir dans la fenêtre d'affichage Fform1.PictureBox32 (et non Fform1.PictureBox3)

        AffichageCarte = Graphics.FromImage(CarteBitmap)

        Call AI_CalculCoordEcran()

        'Pour SVG ou AI, créer un métafichier
        'Créer une métafile
        'Sauvegarder la carte

        hdc = AffichageCarte.GetHdc

        ' An empty path makes the FileInfo constructor throw, so in screen mode the Catch skips
        ' the metafile. With a path, any old file is deleted first, and the new EMF takes its
        ' reference device context from the bitmap Graphics.
        Try
            Dim FichierAsupprimer As New System.IO.FileInfo(FichierCarteEnregistree)
            If FichierAsupprimer.Exists Then FichierAsupprimer.Delete()
            MetaFichier = New System.Drawing.Imaging.Metafile(FichierCarteEnregistree, hdc, System.Drawing.Imaging.EmfType.EmfPlusDual)

        Catch
        End Try

        ' The device context must be released before this Graphics can draw again.
        AffichageCarte.ReleaseHdc(hdc)

        'Créer un objet de dessin dans le métafichier (si fichier métafichier en destination)
        If FichierCarteEnregistree <> "" Then
            ' In file modes the bitmap Graphics is disposed, and every later drawing call goes to
            ' the metafile.
            AffichageCarte.Dispose()
            AffichageCarte = Graphics.FromImage(MetaFichier)
        Else
            MetaFichier = Nothing
        End If
        AffichageCarte.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

    End Sub
    ''' <summary>
    ''' Shows CarteBitmap in PictureBox32 at 0,0 and at its own size inside Panel60. Scrolling is
    ''' enabled and reset to the origin when the zoom in NumericUpDown19 is not 1.
    ''' </summary>
    Public Sub BandesTransfererGraphicsVersPictureBox(ByRef CarteBitmap As Bitmap)
        Dim PointOrigine As Point

        LireDonnees.Fform1.PictureBox3.Hide()


        PointOrigine.X = 0
        PointOrigine.Y = 0

        'Position 0 pour avoir exactement le bitmap

        LireDonnees.Fform1.PictureBox32.Top = 0
        LireDonnees.Fform1.PictureBox32.Left = 0
        LireDonnees.Fform1.PictureBox32.Width = CarteBitmap.Width
        LireDonnees.Fform1.PictureBox32.Height = CarteBitmap.Height
        Dim AncienneImage As Image = LireDonnees.Fform1.PictureBox32.Image
        LireDonnees.Fform1.PictureBox32.Image = CarteBitmap
        ' The old image is disposed only after PictureBox32 holds the new one, and never when it
        ' is the same bitmap, which is still displayed.
        If AncienneImage IsNot Nothing AndAlso AncienneImage IsNot CarteBitmap Then AncienneImage.Dispose()

        LireDonnees.Fform1.Panel60.Top = 0
        LireDonnees.Fform1.Panel60.Left = 0
        ' The viewport is the form width minus 1.03 times GroupBox3 and the form height minus 60,
        ' the same width rule as the unzoomed bitmap.
        LireDonnees.Fform1.Panel60.Width = (LireDonnees.Fform1.Width - (LireDonnees.Fform1.GroupBox3.Width * 1.03))
        LireDonnees.Fform1.Panel60.Height = LireDonnees.Fform1.Height - 60
        If LireDonnees.Fform1.NumericUpDown19.Value = 1 Then
            LireDonnees.Fform1.Panel60.AutoScroll = False
        Else
            LireDonnees.Fform1.Panel60.AutoScroll = True
            LireDonnees.Fform1.Panel60.AutoScrollPosition = PointOrigine

        End If

        LireDonnees.Fform1.Panel60.Show()
        LireDonnees.Fform1.PictureBox32.Show()

    End Sub
    ''' <summary>
    ''' For a clicked unit, lists in ListBox9 the identifier, the name and every statistics variable
    ''' with formatted values. It appends a tab-separated row to the clipboard, adding a header
    ''' first if the clipboard has no text, and shows Panel49 at the click point. Any exception ends
    ''' in a beep.
    ''' </summary>
    Private Sub BandesAfficherDataClic(ByVal PointClic As PointF, ByVal IdenClic As String, ByVal NomClic As String, ByVal NomVarCouleur As String)
        'Afficher les données de l'US cliquée dans un liste box
        'Alimenter aussi le presse papier (pour coller le tabeau dans un fichier -> comparaison de cartes)

        Dim nUs, nVarLue As Long
        Dim ValeurStat As String
        Dim NumLigneTable As Long
        Dim ValVariabeLue As Double
        Dim PosDecimal As Long
        Dim IndiceLnMax As Long
        Dim NomVarLue As String
        Dim NomVariableRang(NumVarStat) As String
        Dim NumeroVariableRang(NumVarStat) As String

        Dim MaxCrt As Long
        Dim AjoutCrt As Long
        Dim StrTexte As String
        Dim StrValeur As String
        Dim Titre As String
        Dim ValeurColonne As String
        Dim PoliceCrt As Long
        Dim PosnColonneCrt As Long
        Dim CrtALigner As String

        Try

            LireDonnees.Fform1.ListBox9.Items.Clear()
            LireDonnees.Fform1.ListBox9.Items.Add(IdenClic)
            If NomClic <> "" Then LireDonnees.Fform1.ListBox9.Items.Add(NomClic)


            ' Linear search for the first row with this identifier; with no match, Panel49 is
            ' hidden and nothing is listed.
            For NumLigneTable = 1 To NumLignesFichierStat
                If TabloStat(NumLigneTable).Iden = IdenClic Then
                    nUs = NumLigneTable
                    Exit For
                End If
            Next
            If nUs <= 0 Then
                LireDonnees.Fform1.Panel49.Hide()
                Exit Sub
            End If

            'Trouver le rang de nVar dans la table statistique
            Dim NumVarStatLue As Long
            Dim TypeIdenNomLue As String = ""

            Dim OkVariableRaw As Boolean
            For NumVarStatLue = 1 To NumVarStat
                NomVarLue = NomVarStatSansType(NumVarStatLue)
                NomVariableRang(NumVarStatLue) = NomVarLue
                ValeurStat = TabloStat(nUs).ValeurStat(NumVarStatLue)
                okVariableNom = False
                ' Variables for which RechercheVariableNom returns True keep their text
                ' unformatted.
                okVariableNom = RechercheVariableNom(UCase(NomVarLue))

                If okVariableNom = False Then
                    ' Text containing "-1E+99" is the missing marker and shows as "X".
                    If InStr(1, ValeurStat, "-1E+99") > 0 Then
                        ValeurStat = "X"
                    Else
                        'Vérifier si caractère numérique ou autre : changement à faire : si var date -> ValeurStat = date
                        ValVariabeLue = Val(ValeurStat)
                        IndiceLnMax = InStr(1, UCase(NomVarStat(NumVarStatLue)), "DENSI")
                        If IndiceLnMax = 0 Then
                            IndiceLnMax = InStr(1, UCase(NomVarStat(NumVarStatLue)), "DICHT")
                        End If
                        If IndiceLnMax > 0 Then
                            Try
                                ValVariabeLue = Val(ValeurStat)
                                ValVariabeLue = Math.Exp(ValVariabeLue)
                                ValeurStat = ValVariabeLue.ToString
                            Catch
                            End Try
                        End If

                        ' Commas become dots so Val can read the text. The rounded value goes back
                        ' through Str, which writes a dot and a leading space before non-negative
                        ' numbers, so 3.456 becomes " 3.46".
                        ValeurStat = Replace(ValeurStat, ",", ".")
                        ValVariabeLue = Val(ValeurStat)     'v4.4.2 suivants
                        ValVariabeLue = Math.Round(ValVariabeLue, 2) 'v4.4.2
                        ValeurStat = Str(ValVariabeLue)     'v4.4.2

                        ' Pads to two decimals: a TypeRapport whole number gains ".00" and a
                        ' single decimal gains a "0". So " 12" becomes " 12.00" and " 3.5" becomes
                        ' " 3.50".
                        PosDecimal = InStr(1, ValeurStat, ".")
                        If PosDecimal = 0 Then
                            If TypeStat(NumVarStatLue) <> "TypeRapport" Then
                                ValeurStat = ValeurStat
                            Else
                                ValeurStat = ValeurStat & ".00"
                            End If
                        End If
                        If Len(ValeurStat) = PosDecimal + 1 Then ValeurStat = ValeurStat & "0"
                        If Len(ValeurStat) = PosDecimal + 2 Then ValeurStat = ValeurStat
                    End If
                End If

                NumeroVariableRang(NumVarStatLue) = ValeurStat


            Next
            Dim TexteListBox As String
            Dim TexteClipBoard As String
            Dim TexteALigner As String

            TexteClipBoard = "Iden"
            If NomClic <> "" Then TexteClipBoard = TexteClipBoard & vbTab & RechercheResource("R590")
            For NumVarStatLue = 1 To NumVarStat
                TexteClipBoard = TexteClipBoard & vbTab & NomVariableRang(NumVarStatLue)
            Next
            ' The header is written only when the clipboard holds no text. The first click
            ' therefore starts a table, and later clicks add rows below whatever text is already
            ' there.
            If System.Windows.Forms.Clipboard.ContainsText = False Then
                System.Windows.Forms.Clipboard.SetText(TexteClipBoard)
                TexteClipBoard = ""
            End If


            TexteClipBoard = IdenClic
            If NomClic <> "" Then TexteClipBoard = TexteClipBoard & vbTab & NomClic

            For NumVarStatLue = 1 To NumVarStat
                ' Only the first dot of each value becomes a comma in the clipboard row.
                TexteALigner = Replace(NumeroVariableRang(NumVarStatLue), ".", ",", 1, 1)
                TexteClipBoard = TexteClipBoard & vbTab & TexteALigner
            Next
            TexteClipBoard = System.Windows.Forms.Clipboard.GetText & vbCrLf & TexteClipBoard
            System.Windows.Forms.Clipboard.SetText(TexteClipBoard)

            'Chercher longuer maxi
            MaxCrt = 0
            For NumVarStatLue = 1 To NumVarStat
                If Len(NumeroVariableRang(NumVarStatLue)) > MaxCrt Then MaxCrt = Len(NumeroVariableRang(NumVarStatLue))
            Next
            ' The value column is one wider than the longest value, and the name column gets 33
            ' minus that. A longest value of 7 characters gives widths 8 and 25.
            MaxCrt = MaxCrt + 1
            PoliceCrt = 33 - MaxCrt
            'Ajout blancs noms
            For NumVarStatLue = 1 To NumVarStat
                ' Names are right-aligned by padding on the left to the name width, or cut to that
                ' width.
                CrtALigner = NomVariableRang(NumVarStatLue)
                Select Case Len(CrtALigner)
                    Case PoliceCrt
                    Case Is > PoliceCrt : CrtALigner = Mid(CrtALigner, 1, PoliceCrt)
                    Case Is < PoliceCrt
                        AjoutCrt = PoliceCrt - Len(CrtALigner)
                        For PosnColonneCrt = 1 To AjoutCrt
                            CrtALigner = " " & CrtALigner
                        Next
                End Select
                NomVariableRang(NumVarStatLue) = CrtALigner
            Next


            For NumVarStatLue = 1 To NumVarStat
                CrtALigner = NumeroVariableRang(NumVarStatLue)
                ' The branch compares the value width with the name width, not with the value.
                ' While the value width is smaller, each value is left-padded to the longest
                ' value's length; otherwise values stay as they are, since none exceeds the value
                ' width.
                Select Case MaxCrt
                    Case PoliceCrt
                    Case Is > PoliceCrt : CrtALigner = Mid(CrtALigner, 1, MaxCrt)
                    Case Is < PoliceCrt
                        AjoutCrt = MaxCrt - Len(CrtALigner) - 1
                        For PosnColonneCrt = 1 To AjoutCrt
                            CrtALigner = " " & CrtALigner
                        Next
                End Select
                NumeroVariableRang(NumVarStatLue) = CrtALigner
            Next
            Dim m As Long = NumVarStat
            For NumVarStatLue = 1 To m
                LireDonnees.Fform1.ListBox9.Items.Add(NomVariableRang(NumVarStatLue) & ":" & NumeroVariableRang(NumVarStatLue))
            Next
            LireDonnees.Fform1.ListBox9.Show()

            LireDonnees.Fform1.Button86.Show()
            ' Panel49 opens at the click coordinates, in the units of the PointF passed in.
            LireDonnees.Fform1.Panel49.Top = PointClic.Y
            LireDonnees.Fform1.Panel49.Left = PointClic.X
            LireDonnees.Fform1.Panel49.Show()
            LireDonnees.Fform1.Panel49.BringToFront()
        Catch ex As Exception
            Beep()
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the map extent and draws a silver frame from the origin to 210 pixels right of and
    ''' 50 pixels below the extent. It then writes the text lines in the corner.
    ''' </summary>
    Public Sub BandesCadreTracer()
        'Trace cadre + cartouche final
        Dim pen1, pen2 As Object 'Pen
        ' Five points, the last equal to the first, so the outline is closed.
        Dim tabloPoi(4) As PointF


        Dim Distance, Distance_X As Integer, DistanceY As Integer

        pen1 = New Pen(Color.Silver)

        Call BandesMinMaxTousCalques()

        Distance_X = BandesXmaxEcranTousCalques + 210
        DistanceY = BandesYmaxEcranTousCalques + 50


        tabloPoi(0).X = 0
        tabloPoi(0).Y = 0

        tabloPoi(1).X = Distance_X
        tabloPoi(1).Y = 0

        tabloPoi(2).X = Distance_X
        tabloPoi(2).Y = DistanceY

        tabloPoi(3).X = 0
        tabloPoi(3).Y = DistanceY

        tabloPoi(4).X = 0
        tabloPoi(4).Y = 0

        AffichageCarte.DrawPolygon(pen1, tabloPoi)


        'Ecrire l'identité
        Call BandesIdentiteEcrireTexte()

    End Sub

    ''' <summary>
    ''' Writes right-aligned lines ending 2 pixels left of the map's right edge. First a fixed line
    ''' with the current date and time, 15 pixels above the frame's bottom. Then title, subtitle and
    ''' source from TextBox9, TextBox8 and TextBox7, each higher than the previous line and skipped
    ''' when empty.
    ''' </summary>
    Public Sub BandesIdentiteEcrireTexte()
        LireDonnees.Fform1.GroupBox26.BringToFront()

        'Récupérer les coordonnées de la carte
        Dim DistanceX, DistanceY As Integer
        DistanceX = BandesXmaxEcranTousCalques
        DistanceY = BandesYmaxEcranTousCalques + 50

        'Ecrire des textes intermédiaires
        Dim PositionXPolice As Integer = 0
        Dim PositionYPolice As Integer = 0
        Dim ILaLigne As Long

        Dim PointRepere As Long
        Dim Caracteresaecrire As Integer

        'Déclarer les objets pour imprimer sur l'image via Graphics
        Dim Fnt As Font
        Dim PointStr As PointF
        Dim PinceauNoir As Object

        Dim TextString As String
        Dim TextStringPhil As String
        Dim TextStringUrl As String

        'Hauteur de la police en pixels
        Dim TailleFonte As Long = 10

        'Police de caractère modifiable
        Fnt = New System.Drawing.Font("Arial", TailleFonte, FontStyle.Regular, GraphicsUnit.Pixel)


        PinceauNoir = New SolidBrush(Color.Black)

        Dim IndiceLigne As Long

        'Texte 1 : signature
        TextString = ""
        TextStringPhil = RechercheResource("R256") & " * " & Date.Now & " * " & "http://www.maps.example"
        TextString = TextStringPhil
        Dim Taille As SizeF

        ' A width of 0 means no wrapping, so the measured width is the whole line, and it is used
        ' to align the line's right end.
        Taille = AffichageCarte.MeasureString(TextString, Fnt, 0)

        PositionXPolice = DistanceX - (Taille.Width) - 2
        PositionYPolice = DistanceY - 15   'Valeur de l'espace entre première ligne et le texte

        AffichageCarte.DrawString(TextString, Fnt, PinceauNoir, PositionXPolice, PositionYPolice)

        'Titre saisi
        TextString = Fform1.TextBox9.Text
        If Len(TextString) > 0 Then
            Taille = AffichageCarte.MeasureString(TextString, Fnt, 0)
            PositionXPolice = DistanceX - Taille.Width - 2
            ' Lines stack upward by the font height of 10 pixels. With the extent's bottom at 600,
            ' the first line sits at 635 and the title at 625.
            PositionYPolice = PositionYPolice - TailleFonte
            AffichageCarte.DrawString(TextString, Fnt, PinceauNoir, PositionXPolice, PositionYPolice)
        End If
        'Sous titre saisi
        TextString = Fform1.TextBox8.Text
        If Len(TextString) > 0 Then
            Taille = AffichageCarte.MeasureString(TextString, Fnt, 0)
            PositionXPolice = DistanceX - Taille.Width - 2
            PositionYPolice = PositionYPolice - TailleFonte
            AffichageCarte.DrawString(TextString, Fnt, PinceauNoir, PositionXPolice, PositionYPolice)
        End If
        'Source saisie
        TextString = Fform1.TextBox7.Text
        If Len(TextString) > 0 Then
            Taille = AffichageCarte.MeasureString(TextString, Fnt, 0)
            PositionXPolice = DistanceX - Taille.Width - 2
            PositionYPolice = PositionYPolice - TailleFonte
            AffichageCarte.DrawString(TextString, Fnt, PinceauNoir, PositionXPolice, PositionYPolice)
        End If

    End Sub
    ''' <summary>
    ''' Combines the shared ...TousCalques bounds with one extra point. Each call starts from those
    ''' shared values, not from the previous Bandes values, so only the last point passed is
    ''' included.
    ''' </summary>
    Public Sub BandesEcran_MinMaxTousCalques(ByVal ValCoordX As Double, ByVal ValCoordY As Double)

        BandesXminEcranTousCalques = Math.Min(XminEcranTousCalques, ValCoordX)
        BandesYminEcranTousCalques = Math.Min(YminEcranTousCalques, ValCoordY)
        BandesXmaxEcranTousCalques = Math.Max(XmaxEcranTousCalques, ValCoordX)
        BandesYmaxEcranTousCalques = Math.Max(YmaxEcranTousCalques, ValCoordY)
    End Sub
    ''' <summary>
    ''' Counts the checked checkboxes at odd positions of Panel57 and changes no state, unlike
    ''' NumVarChecked.
    ''' </summary>
    Public Function CompterVarChecked() As Long
        'Compter le nombre de variables checkées dans une interface Bandes de Gradués, Bandes de Pouvoir, Rangs de Pouvoir, Zone d'isolement
        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()

        Dim nVariable As Long = 0
        Dim nVarChecked As Long = 0

        Dim Bouton As Object
        For Each Bouton In CollectionBoutons
            nVariable = nVariable + 1
            If nVariable / 2 <> Int(nVariable / 2) Then
                If Bouton.checked = True Then
                    nVarChecked = nVarChecked + 1
                End If
            End If
        Next

        Return nVarChecked

    End Function
    ''' <summary>
    ''' Rank method. Copies the checked columns, then for each matched unit replaces its values with
    ''' the numbers of the variables ordered from largest to smallest value. Each rank is coded
    ''' "n***", where n is the variable number, or "0***X" when missing.
    ''' </summary>
    Private Sub BandesCalculerRangs()
        'Calcul des bornes dans un tableau 2D
        Dim TabloBornes() As Double
        Dim nVarParcourue, nUS As Long
        Dim ValVariabeLue As Double
        Dim CompteurUS As Long
        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)

        ReDim BandesTabloStat(NumLignesFichierStat) : ReDim BandesNombreBandes(NumLignesFichierStat)
        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim CollectionBoutons As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim nRangVarDansInterfaceProp As Long = 0
        Dim nVarObjetCocheesParComit As Long = 0
        Dim NVarTableStatOK As Long = 0
        Dim nVariable As Long = 0

        Dim Bouton As Object
        ' Same pair walk and column copy as the quantile routine.
        For Each Bouton In CollectionBoutons
            nRangVarDansInterfaceProp = nRangVarDansInterfaceProp + 1
            If nRangVarDansInterfaceProp / 2 <> Int(nRangVarDansInterfaceProp / 2) Then
                nVariable = nVariable + 1
                If nVariable > CollectionBoutons.count Then GoTo suite2
                If Bouton.checked = True Then
                    Dim Nom As String = Bouton.text
                    NVarTableStatOK = NVarTableStatOK + 1
                    BandesNomVars(NVarTableStatOK) = Nom
                    BandesColors(NVarTableStatOK) = Bouton.backcolor
                    nVarParcourue = RangVariablesDansBandes(nVariable)
                    CompteurUS = CompteurUS + 1
                    For nUS = 1 To NumLignesFichierStat
                        ReDim Preserve BandesTabloStat(nUS).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(nUS).ValeurStat(BandesNvarGrille)
                        Dim VarStatUS As LigneStat = TabloStat(nUS)
                        BandesTabloStat(nUS).Matched = TabloStat(nUS).Matched
                        BandesTabloStat(nUS).Iden = TabloStat(nUS).Iden
                        BandesTabloStat(nUS).Nom = TabloStat(nUS).Nom
                        BandesTabloStat(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                        BandesNombreBandes(nUS).Matched = TabloStat(nUS).Matched
                        BandesNombreBandes(nUS).Iden = TabloStat(nUS).Iden
                        BandesNombreBandes(nUS).Nom = TabloStat(nUS).Nom
                        BandesNombreBandes(nUS).ValeurStat(CompteurUS) = TabloStat(nUS).ValeurStat(nVarParcourue)
                    Next
                End If
            End If
        Next
suite2:
        Dim TableauRangsNonTries() As Double
        Dim TableauRangsTries() As Double
        Dim TableauRangs() As Double
        Dim n1 As Long
        Dim ValeurMax As Double
        Dim nVar As Long

        'Dans un premier tableau, lister toutes les valeurs non nulles dans l'ordre des variables
        ReDim TableauRangsNonTries(BandesNvarGrille)
        ' Sized BandesNvarGrille + 1 and reused for every unit; index 0 is not one of the unit's
        ' values.
        ReDim TableauRangsTries(BandesNvarGrille)
        ReDim TableauRangs(BandesNvarGrille)
        Dim NumVarIni As Long
        Dim nVark As Long

        ' Unmatched units keep their copied values and are only coded "0***X" below.
        For nUS = 1 To NumLignesFichierStat
            If BandesTabloStat(nUS).Matched = 1 Then
                'Identifier les variables non NULLES
                For nVar = 1 To BandesNvarGrille
                    TableauRangsNonTries(nVar) = Val(BandesTabloStat(nUS).ValeurStat(nVar))
                    TableauRangsTries(nVar) = TableauRangsNonTries(nVar)
                Next
                'Trier le tableau
                Array.Sort(TableauRangsTries, 1, CInt(BandesNvarGrille))
                ' Indices 1 to N are sorted, then the whole array is reversed. The descending
                ' values land at indices 0 to N-1, and the stale index 0 moves to N, which is
                ' never read. Values 5, 9, 2 sort to x, 2, 5, 9 and reverse to 9, 5, 2, x.
                Array.Reverse(TableauRangsTries)

                'Parcourir le tableau pour identifier l'ordre des variables
                For nVarCrtIsolement As Long = 0 To BandesNvarGrille - 1 ' N° des variables dans l'ordre décroissant des valeurs
                    ' For each value in descending order, the first variable holding it gets that
                    ' rank. Values 5, 9, 2 give the rank list 2, 1, 3 as variable numbers. Ties
                    ' give the same first variable to both ranks, and a missing value gives -1E+99
                    ' for its rank.
                    ValeurMax = TableauRangsTries(nVarCrtIsolement)
                    For NumVarIni = 1 To BandesNvarGrille
                        If ValeurMax = TableauRangsNonTries(NumVarIni) Then
                            TableauRangs(nVarCrtIsolement + 1) = NumVarIni
                            'En cas d'ex aequo, le premier de la liste gagne
                            If ValeurMax <> -1.0E+99 Then
                                Exit For
                            Else
                                TableauRangs(nVarCrtIsolement + 1) = -1.0E+99
                                Exit For
                            End If

                        End If
                    Next NumVarIni
                Next nVarCrtIsolement

                'Copier la matrice des rangs sur la ligne variable en cours du tableau stat
                For nVar = 1 To BandesNvarGrille
                    ' From here on, column r of the unit holds the number of the variable at rank
                    ' r, not a value.
                    BandesTabloStat(nUS).ValeurStat(nVar) = TableauRangs(nVar)
                Next

            End If
        Next

        For nUS = 1 To NumLignesFichierStat
            For nVar = 1 To BandesNvarGrille
                ' Unmatched units and missing ranks are coded "0***X", which the rank display
                ' paints in the background.
                If BandesTabloStat(nUS).Matched = 0 Then
                    BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                Else
                    If Val(BandesTabloStat(nUS).ValeurStat(nVar)) = -1.0E+99 Then
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & "X"
                    ElseIf Val(BandesTabloStat(nUS).ValeurStat(nVar)) >= 0 Then
                        ' The code is the variable number followed by "***", with no value after
                        ' it. Readers take the number before "***".
                        BandesNombreBandes(nUS).ValeurStat(nVar) = Val(BandesTabloStat(nUS).ValeurStat(nVar)).ToString & "***"
                    Else
                        BandesNombreBandes(nUS).ValeurStat(0) = BandesNombreBandes(nUS).ValeurStat(nVar)
                        BandesNombreBandes(nUS).ValeurStat(nVar) = "0***" & BandesTabloStat(nUS).ValeurStat(nVar).ToString
                    End If
                End If
            Next
        Next

        CollectionBoutons = Nothing

    End Sub

    ''' <summary>
    ''' Draws the rank map. The module's bands are split into one segment per rank, and each
    ''' PileUSBandes entry is matched to the rank whose segment contains its band. The entry is
    ''' filled in the colour of the variable holding that rank in the unit, or in the background
    ''' when that rank is missing. Then come contours, frame, dressing, legend and export, as in
    ''' BandesAfficherCarte.
    ''' </summary>
    Public Sub BandesAfficherCarteRangs(ByVal TypeAffichage As String)
        'Affichage de la carte [définition de l'espace graphique + cadres de la carte (trace les composantes et calibre le cadre aux composantes)]

        'Variables globales
        ReDim BandesInfos(nUSBandes)

        Dim FichierCarteEnregistree As String
        Dim pinceauBlanc As Object
        Dim BoutonsCouleur As Object = LireDonnees.Fform1.GroupBox33.Controls 'Collection de boutons de choix couleur définie ici pour ne chercher qu'une fois
        Dim boutonsContours As Object = LireDonnees.Fform1.GroupBox34.Controls 'Collection de boutons de choix couleur définie ici pour ne chercher qu'une fois
        Dim nVar As Long
        Dim Bouton As Object
        Dim nBouton, nBouton2 As Long
        Dim nBoutonScrute As Long
        Dim nUnite As Long
        Dim nUS As Long
        Dim nVariable As Long


        'Ecrire des textes intermédiaires
        Dim TexteIntermedP1, TexteIntermedP2 As String
        Dim ILaLigne As Long

        Dim PointRepere As Long
        Dim Caracteresaecrire As Integer

        Dim PinceauCourant As Object

        Dim nVariableGrille As Long

        Dim i As Long

        Dim BandesYaValeurManquante As Boolean


        Select Case TypeAffichage
            Case "MetaFile"
                FichierCarteEnregistree = FichierMetaFile()
            Case "AI"
                FichierCarteEnregistree = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "SVG"
                FichierCarteEnregistree = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "Ecran"
                FichierCarteEnregistree = ""
        End Select

        ' Same near-white default as the bands display, replaced below by the checked GroupBox33
        ' radio colour.
        pinceauBlanc = New SolidBrush(Color.FromArgb(255, 250, 250, 250))

        Call BandesDefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierCarteEnregistree)

        ReDim BrushesCouleur(BandesNvarGrille)
        Dim Colle As Object = LireDonnees.Fform1.Panel57.Controls()
        Dim NumBouton As Long = 0
        Dim nVarChecked As Long = 0
        For Each Bouton In Colle
            NumBouton = NumBouton + 1
            If NumBouton / 2 <> Int(NumBouton / 2) Then
                If Bouton.checked = True Then
                    nVarChecked = nVarChecked + 1
                    ReDim Preserve TabCouleurs(nVarChecked)
                    TabCouleurs(nVarChecked) = Bouton.backcolor
                End If
            End If
        Next
        ' Brush k belongs to the k-th checked variable, and the variable numbers stored by
        ' BandesCalculerRangs index these brushes.
        For nVariableGrille = 1 To BandesNvarGrille
            Dim PinceauCourant2 As New SolidBrush(Color.FromName(TabCouleurs(nVariableGrille).Name))
            BrushesCouleur(nVariableGrille) = PinceauCourant2
        Next

        For Each Bouton In BoutonsCouleur
            If Bouton.checked = True Then
                pinceauBlanc.color = Bouton.backcolor
            End If
        Next

        'Trier la matrice des bandes (BandesNombreBandes)
        Dim TabloTriPathBandes(NumLignesFichierStat) As String

        For nUS = 1 To NumLignesFichierStat
            TabloTriPathBandes(nUS) = BandesNombreBandes(nUS).Iden
        Next
        ' Sorted together with the identifiers, as in BandesAfficherCarte, so BinarySearch can
        ' find each unit.
        Array.Sort(TabloTriPathBandes, BandesNombreBandes)

        Dim NombreRangsParVariable As Long = LireDonnees.Fform1.NumericUpDown21.Value
        ' Segment start and end per rank, indices 1 to NumericUpDown21.
        Dim TableauStart(NombreRangsParVariable) As Long
        Dim TableauEnd(NombreRangsParVariable) As Long

        TableauStart(1) = 1
        TableauEnd(1) = NombreRangsParVariable

        ' Rank k covers N - k + 1 bands right after rank k - 1. N = 3 gives bands 1-3, 4-5 and 6:
        ' six in all, equal to TailleModuleRangs.
        For nRangs As Long = 2 To NombreRangsParVariable
            TableauStart(nRangs) = TableauStart(nRangs - 1) + NombreRangsParVariable - (nRangs - 2)
            TableauEnd(nRangs) = TableauEnd(nRangs - 1) + NombreRangsParVariable - (nRangs - 1)
        Next

        'Remplir les polygones couverts par une US (graphic.FillPath)

        BandesYaValeurManquante = False

        ' PileUSBandesNumBande must lie between 1 and the last segment end, so that some rank
        ' matches before the loop passes NumericUpDown21.
        For nUS = 1 To nUSBandes
            Dim IdenUS As String = PileUSBandes(nUS).PileUSBandesIden
            Dim NumRangs As Long = PileUSBandes(nUS).PileUSBandesNumBande
            Dim NumVar As Long = PileUSBandes(nUS).PileUSBandesNumVar
            Dim RangUS As Long = Array.BinarySearch(TabloTriPathBandes, IdenUS)

            If RangUS > 0 Then
                For nVariable = 1 To BandesNvarGrille
                    ' The info fields are rewritten for each rank tried, so they end with the rank
                    ' whose segment matched. Its value is the rounded number before "***", i.e.
                    ' the variable number, or 0 when missing.
                    BandesInfos(nUS).BandeInfoIden = IdenUS
                    BandesInfos(nUS).BandeInfoNomVar = BandesNomVars(nVariable)
                    BandesInfos(nUS).BandeInfoNom = BandesNombreBandes(RangUS).Nom
                    Dim BandeNumValeurUS As String = BandesNombreBandes(RangUS).ValeurStat(nVariable)
                    If Len(BandeNumValeurUS) >= 0 Then
                        If BandeNumValeurUS = "" Or BandeNumValeurUS = " " Or BandeNumValeurUS = "X" Then
                            BandesInfos(nUS).BandeInfoValeur = "X"
                        Else
                            If IsNumeric(Val(BandeNumValeurUS)) Then
                                BandesInfos(nUS).BandeInfoValeur = Math.Round(Val(BandeNumValeurUS), 2).ToString
                            Else
                                BandesInfos(nUS).BandeInfoValeur = "X"
                            End If

                        End If
                        If BandesInfos(nUS).BandeInfoValeur = "" Then BandesInfos(nUS).BandeInfoValeur = "X"
                    End If

                    ' After BandesCalculerRangs, the leading number is the number of the variable
                    ' holding rank nVariable in this unit, or 0 when that rank is missing. The
                    ' whole number before "***" is read, so it may have several digits.
                    Dim ValeurVar As String = Val(BandesNombreBandes(RangUS).ValeurStat(nVariable)).ToString
                    'Tester si le rang de la bande appartient à l'intervalle de la variable
                    Dim IndiceStart As Long = TableauStart(nVariable)
                    Dim IndiceEnd As Long = TableauEnd(nVariable)

                    ' Only the matching rank paints, and Exit For stops at the first match. The
                    ' variable number chooses the brush; 0 paints the background and records that
                    ' the legend needs a missing-value row.
                    If NumRangs >= IndiceStart And NumRangs <= IndiceEnd Then
                        Try
                            If ValeurVar <> 0 Then
                                AffichageCarte.FillRegion(BrushesCouleur(CInt(Val(ValeurVar))), PileUSBandes(nUS).PileUSBandesIntersect)
                            Else
                                AffichageCarte.FillRegion(pinceauBlanc, PileUSBandes(nUS).PileUSBandesIntersect)
                                BandesYaValeurManquante = True

                            End If


                        Catch
                        End Try
                        Exit For


                    End If

                Next


            End If
        Next nUS

        'Tracer les contours des US
        Dim PinceauContours As Object = New Pen(Color.FromArgb(255, 250, 250, 250)) 'Blanc ou gris-clair

        'Choisir couleur contours
        For Each Bouton In boutonsContours
            If Bouton.checked = True Then
                PinceauContours.color = Bouton.backcolor
            End If
        Next

        ' Contours are drawn over the fills exactly as in the bands display.
        nPolygones = UBound(PilePathPolyUS)
        For nUnite = 1 To nPolygones
            AffichageCarte.DrawPath(PinceauContours, PilePathPolyUS(nUnite))

        Next

        'Définir le cadre de la carte
        Call BandesCadreTracer()

        'Tracer texte intermédiaire et cartouche
        'Habillage soit de la composition, soit de la carte seule
        Call TraceCarte.C0_HabillageTracer(TypeAffichage)

        'Figer la fenêtre telle qu'elle est affichée
        Call BandesLegendeRangs(BandesYaValeurManquante, pinceauBlanc)

        TypeCarteEnCours = "Bandes"

        Call BandesTransfererGraphicsVersPictureBox(CarteBitmap)


        'Débloquer certaines commandes

        LireDonnees.Fform1.MenuItem4.Enabled = True 'X_Editions
        LireDonnees.Fform1.MenuItem18.Enabled = True 'MenuBandes
        Fform1.Button1.Enabled = True

        'Libérer le metafichier
        If FichierCarteEnregistree <> "" Then
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
        End If

        'Définir si possibilité ou non d'exportation AI ou SVG
        Dim XposTexte As Long = 0
        Dim XxposTexte As Long

        Dim YposTexte As Long = 0
        Dim YpposTexte As Long

        XposTexte = CarteBitmap.Width
        YposTexte = CarteBitmap.Height

        LireDonnees.Fform1.Label89.Text = XposTexte.ToString & " * " & YposTexte.ToString & " " & RechercheResource("R185") '"pixels"
        LireDonnees.Fform1.Label89.Show()

        ' Same export size limit as in the bands display.
        If XposTexte * YposTexte > 1322500 Then
            LireDonnees.Fform1.Label90.Show()
            BandesAIouSVG = False
        Else
            LireDonnees.Fform1.Label90.Hide()
            BandesAIouSVG = True
        End If


        If BandesAIouSVG = True Then
            LireDonnees.Fform1.MenuItem5.Enabled = True
            LireDonnees.Fform1.MenuItem15.Enabled = True
        Else
            LireDonnees.Fform1.MenuItem5.Enabled = False
            LireDonnees.Fform1.MenuItem15.Enabled = False
        End If

        Select Case TypeAffichage
            Case "AI"
                Call BandesEnregistreAI_SVG.Metafile2AIorSVG("AI", FichierCarteEnregistree)
            Case "SVG"
                Call BandesEnregistreAI_SVG.Metafile2AIorSVG("SVG", FichierCarteEnregistree)
        End Select

        'Supprimer le fichier temporaire utilisé par le module AI
        Select Case TypeAffichage
            Case "AI", "SVG"
                Try
                    Dim FichierAsupprimer As New System.IO.FileInfo(FichierCarteEnregistree)
                    If FichierAsupprimer.Exists Then FichierAsupprimer.Delete()
                Catch
                    'Fichier déjà détruit
                End Try
        End Select



    End Sub

    ''' <summary>
    ''' Draws the rank legend. It shows a coloured square and name per variable, and a missing-value
    ''' square only when some band was painted as missing. Then the method title, and for each rank
    ''' its label, its number of units and that number's share of the whole module.
    ''' </summary>
    Private Sub BandesLegendeRangs(ByVal BandesYaValeurManquante As Boolean, ByVal PinceauGrisClair As SolidBrush)
        'Affiche la légende d'une carte de rangs


        'variables globales
        Dim PoliceTitre As Font
        Dim PoliceModalites As Font
        Dim PoliceDiverses As Font
        Dim PoliceLegendeUnite As Font
        Dim PoliceForts As Font
        Dim pinceauNoir2 As Object
        Dim crayon8 As Pen

        Dim StrTitreLegende As String
        Dim xPosition, yPosition As Integer
        Dim nVariableGrille As Long

        Dim RectanglesZonesLegende As Rectangle

        Dim PoliceTexteTitre As Long
        Dim PoliceTexteLegendeUnite As Long
        Dim PoliceTexteDiverses As Long
        Dim PoliceTexteModalites As Long


        If YaBandes Then
            'Taille de police
            PoliceTexteTitre = 12
            PoliceTexteLegendeUnite = 11
            PoliceTexteModalites = 9
            PoliceTexteDiverses = 8


            'Orientations possibles texte (Degrés) : 0 / 90 / -90
            PoliceTitre = New Font("Arial", PoliceTexteTitre, FontStyle.Bold, GraphicsUnit.Pixel)
            PoliceLegendeUnite = New Font("Arial Narrow", PoliceTexteLegendeUnite, FontStyle.Bold, GraphicsUnit.Pixel)
            PoliceDiverses = New Font("Arial Narrow", PoliceTexteDiverses, FontStyle.Regular, GraphicsUnit.Pixel)

            PoliceForts = New Font("Arial Narrow", PoliceTexteModalites, FontStyle.Bold, GraphicsUnit.Pixel)
            PoliceModalites = New Font("Arial", PoliceTexteModalites, FontStyle.Regular, GraphicsUnit.Pixel)
            pinceauNoir2 = New SolidBrush(Color.Black)
            crayon8 = New Pen(Color.Black)

            Dim LimtehautIndic, LimiteGaucheIndic As Integer

            LimtehautIndic = BandesXmaxEcranTousCalques 'Limite à droite de l'indicateur
            LimiteGaucheIndic = BandesYmaxEcranTousCalques

            'Variable type Rectangle hors procédure pour accélérer le traitement
            Dim LongueurLegende, HauteurLegende As Double
            Dim LongueurIndic As Double
            LongueurLegende = BandesXmaxEcranTousCalques + 35 'Absisse de la fin du carré différentiel
            ' The title lands level with the top of the map extent, 45 pixels above this starting
            ' height.
            Dim yDepart As Double = BandesYminEcranTousCalques + 45

            'Longueur de la légende = 4% de la largeur de la fenêtre de trace
            LongueurIndic = LimtehautIndic / 100 * 4

            'Hauteur verticale de la légende
            If nModalites > 25 Then
                HauteurLegende = LongueurIndic / 7
            Else
                HauteurLegende = LongueurIndic / 5
            End If

            Dim TexteLegende As String
            TexteLegende = RechercheResource("R240")

            'TITRE
            'Ecrire le titre
            xPosition = LongueurLegende
            yPosition = yDepart - 45

            AffichageCarte.DrawString(TexteLegende, PoliceTitre, Brushes.Black, xPosition, yPosition)
            'Modalités
            xPosition = LongueurLegende
            yPosition = yDepart - 30
            Dim VertStringFormat As New StringFormat()
            VertStringFormat.FormatFlags = StringFormatFlags.DirectionVertical

            ' Each variable takes a 20-pixel row: a 16-pixel square in its brush colour, with the
            ' name 20 pixels right of the legend's left edge.
            For nVariableGrille = 1 To BandesNvarGrille

                xPosition = LongueurLegende
                pinceauNoir2.color = BrushesCouleur(nVariableGrille).Color
                AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)

                RectanglesZonesLegende.X = xPosition
                RectanglesZonesLegende.Y = yPosition
                RectanglesZonesLegende.Width = 16
                RectanglesZonesLegende.Height = 16
                AffichageCarte.FillRectangle(pinceauNoir2, RectanglesZonesLegende)

                xPosition = xPosition + RectanglesZonesLegende.Width + 3
                AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)

                'Ecrire le nom de la variable
                xPosition = xPosition + 20
                AffichageCarte.DrawString(BandesNomVars(nVariableGrille), PoliceLegendeUnite, Brushes.Black, LongueurLegende + 20, yPosition + 4)


                yPosition = yPosition + 20

            Next nVariableGrille
            ' The missing-value row appears only when BandesAfficherCarteRangs painted at least
            ' one band in the background.
            If BandesYaValeurManquante Then
                xPosition = LongueurLegende
                AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)

                RectanglesZonesLegende.X = xPosition
                RectanglesZonesLegende.Y = yPosition
                RectanglesZonesLegende.Width = 16
                RectanglesZonesLegende.Height = 16
                AffichageCarte.FillRectangle(Brushes.Black, RectanglesZonesLegende)

                RectanglesZonesLegende.X = xPosition + 1
                RectanglesZonesLegende.Y = yPosition + 1
                RectanglesZonesLegende.Width = 14
                RectanglesZonesLegende.Height = 14
                AffichageCarte.FillRectangle(PinceauGrisClair, RectanglesZonesLegende)

                xPosition = xPosition + RectanglesZonesLegende.Width + 3
                AffichageCarte.DrawLine(Pens.White, xPosition, yPosition + 1, xPosition, yPosition)


                'Ecrire le libellé des valeurs manquantes
                xPosition = xPosition + 20
                AffichageCarte.DrawString(RechercheResource("R831"), PoliceLegendeUnite, Brushes.Black, LongueurLegende + 20, yPosition + 4)
                yPosition = yPosition + 20
            End If

            Dim Titre1 As String
            'Méthode Rangs de Pouvoir

            Titre1 = RechercheResource("R814") & RechercheResource("R833")

            xPosition = LongueurLegende

            yPosition = yPosition + 15

            AffichageCarte.DrawString(Titre1, PoliceForts, Brushes.Black, xPosition, yPosition)

            yPosition = yPosition + 18

            'Indiquer le nbre de variables choisies parmi N (Rangs 1, Rangs 2, etc.)

            For n As Long = 1 To LireDonnees.Fform1.NumericUpDown21.Value
                ' Labels every rank; the first and last ranks get extra bracketed text that
                ' includes the number of checked variables.
                Dim Titre2 As String = RechercheResource("R835") & n.ToString
                If n = 1 Then Titre2 = Titre2 & " " & "[" & RechercheResource("R836") & BandesNvarGrille.ToString & RechercheResource("R837") & "]" & ":"
                If n = LireDonnees.Fform1.NumericUpDown21.Value Then
                    Titre2 = Titre2 & " " & "[" & RechercheResource("R838") & BandesNvarGrille.ToString & RechercheResource("R837") & "]" & ":"
                End If

                AffichageCarte.DrawString(Titre2, PoliceDiverses, Brushes.Black, xPosition, yPosition)
                yPosition = yPosition + 10

                'Indiquer le nbre de cartes
                Dim NBreCartesRang As Long = LireDonnees.Fform1.NumericUpDown21.Value - n + 1
                ' Rank n gets N - n + 1 bands times NumericUpDown18 units, and its share is that
                ' count over TailleModuleRangs times NumericUpDown18. N = 3 with NumericUpDown18 =
                ' 2 gives 6, 4 and 2 units, or 50, 33.3 and 16.7 percent. TailleModuleRangs must
                ' match NumericUpDown21, as BandesVerifierModule keeps it.
                NBreCartesRang = NBreCartesRang * LireDonnees.Fform1.NumericUpDown18.Value

                'Indiquer le pourcentage du nombre de cartes possibles
                Dim PourcentageDeRangs As Double = NBreCartesRang / (TailleModuleRangs * LireDonnees.Fform1.NumericUpDown18.Value) * 100
                Dim TexteRangs As String = RechercheResource("R839") & NBreCartesRang.ToString & RechercheResource("R840")
                TexteRangs = TexteRangs & " " & "[" & Format(PourcentageDeRangs, "##.0") & RechercheResource("R841") & "]"
                AffichageCarte.DrawString(TexteRangs, PoliceDiverses, Brushes.Black, xPosition, yPosition)
                yPosition = yPosition + 13
            Next
        End If

    End Sub

End Module
