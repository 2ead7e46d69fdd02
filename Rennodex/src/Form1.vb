''' <summary>
''' The main window. Every module reaches it through Fform1; each handler hands on to the routine of
''' the module that does the work.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The program's folder, where Sprache.spr, Curseurs\ and Sons\ are looked for.
        DossierDemarrageRennodex = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        LireTraduction()
        InitialiserDonnées()
        ' The documents folder the program writes into (MacroGo.txt, aliases, temporary maps), as
        ' ChoixFichiers makes it.
        RepertoireMesDocumentsRennodex()
        ToolStripMenuItem10.Text = RechercheResource("MenuItem10")
        ToolStripMenuItem8.Text = RechercheResource("MenuItem8")
        ToolStripMenuItem12.Text = RechercheResource("T0007")
        NumericUpDown1.Value = Nclas
    End Sub

#Region "Menus"

    ' NomFichierMacro is the macro a help link names; ExecuterMacro leaves the last run's copy
    ' (MacroGo.txt) there, which the menu's dialogs are not to run again.
    Private Sub MenuOuvrir_Click(sender As Object, e As EventArgs) Handles MenuOuvrir.Click
        NomFichierMacro = ""
        ChoixFichiers("")
    End Sub

    ' As for a macro chosen in the map dialog (ChoixFichiers): include the files it names, then run it.
    Private Sub MenuExecuterMacro_Click(sender As Object, e As EventArgs) Handles MenuExecuterMacro.Click
        FichierMacro = ""
        OuvrirFichierMacro()
        If FichierMacro <> "" Then
            YaMacroEnCours = True
            YaEuMacro = True
            ExecuterMacro()
        End If
    End Sub

    Private Sub MenuEnregistrerMacro_Click(sender As Object, e As EventArgs) Handles MenuEnregistrerMacro.Click
        MACRO_ENREGISTRER.EnregistrerCMD("")
    End Sub

    Private Sub MenuEnregistrerDonnees_Click(sender As Object, e As EventArgs) Handles MenuEnregistrerDonnees.Click
        AJOUTER_ENREGISTRER_VARIABLES.EnregistrerTabloStat()
    End Sub

    Private Sub MenuFusionner_Click(sender As Object, e As EventArgs) Handles MenuFusionner.Click
        FICHIER_FUSION.FusionnerStatistiques()
    End Sub

    ' The tracers ask for the .emf file name themselves (FichierMetaFile) when drawn as "MetaFile".
    ' In multiple display, the EMF, AI and SVG items save the four frames into a chosen folder.
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        If YaAffichageMultiple Then
            ENREGISTRER_CARTES_AI.EnregistrerCarteMultiple("EMF")
        Else
            ' The name kept from an earlier save (FichierCarteMacro, a macro's file) would be used
            ' without a dialog and overwritten, so the EMF save asks for its own.
            FichierCarteMacro = ""
            DistribuerCartes("MetaFile", 3)
        End If
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        If YaAffichageMultiple Then
            ENREGISTRER_CARTES_AI.EnregistrerCarteMultiple("AI")
        Else
            ENREGISTRER_CARTES_AI.EnregistrerCarteAI()
        End If
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        If YaAffichageMultiple Then
            ENREGISTRER_CARTES_AI.EnregistrerCarteMultiple("ENREGISTRER_CARTES_SVG")
        Else
            ENREGISTRER_CARTES_SVG.EnregistrerCarteSVG()
        End If
    End Sub

    Private Sub ToolStripMenuItem23_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem23.Click
        ENREGISTRER_CARTES_KML.EnregistrerCarteKML()
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem31.Click
        ENREGISTRER_CARTES_KML.AfficherCarteDansGoogleEarthPro()
    End Sub

    ' The calculator (resource "MenuItem8", the title Form2.CalculerIndices.vb gives its box);
    ' ReAfficherFenetreCarte hides it again and lists the new variables.
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        CALCULATEUR.InitialiserCalculateur()
        Fform2.Show()
    End Sub

    ' Co-adjacency of the choropleth maps whose contiguity graph was drawn (the item is shown with
    ' CheckBox25); Form6 takes its title from T0007.
    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        COMPARAISON_CARTES_CHORO.InitialiserCoadjacences()
    End Sub

    ' Exploration windows: the map types offered follow YaExplo (AfficherTypesCartes).
    Private Sub MenuGraphiqueBivarie_Click(sender As Object, e As EventArgs) Handles MenuGraphiqueBivarie.Click
        YaExplo = True
        EXPLO.GraphBivarExploListerVariables()
        EXPLO.ExploInitialiser()
        Form3.Show()
        AfficherTypesCartes()
    End Sub

    Private Sub MenuDiagrammeTriangulaire_Click(sender As Object, e As EventArgs) Handles MenuDiagrammeTriangulaire.Click
        YaExplo = True
        EXPLO.DiagTriExploListerVariable()
        EXPLO.ExploInitialiser()
        Form4.Show()
        AfficherTypesCartes()
    End Sub

#End Region

#Region "Analyse multivariée"

    ' The Tag of the item names the analysis (TypeAnalyseDesDonnees); its variables are ticked in
    ' GroupBox23 and BoutonLancerAnalyse runs it. "MGO" opens the matrix on the ticked variables.
    Private Sub AnalyseDesDonnees_Click(sender As Object, e As EventArgs) Handles MenuACP.Click, MenuAFC.Click,
            MenuCAHMesures.Click, MenuCAHCorrespondances.Click, ToolStripMenuItem13.Click
        TypeAnalyseDesDonnees = CStr(CType(sender, ToolStripMenuItem).Tag)
        ' GroupBox23 takes the place of GroupBox9 (AfficherCadreAnalyseMultivariee): read with the
        ' panel unscrolled, or the scroll left by the last analysis moves GroupBox23 out of view.
        FluxDroite.AutoScrollPosition = New Point(0, 0)
        Multiv.AfficherCadreAnalyseMultivariee()
        Multiv.InitialiserMultiv()
        FluxDroite.ScrollControlIntoView(GroupBox23)
    End Sub

    Private Sub BoutonLancerAnalyse_Click(sender As Object, e As EventArgs) Handles BoutonLancerAnalyse.Click
        Multiv.AnalyseMultivariee()
    End Sub

    ' The factor plot of the results: factors across (ListBox6) and up (ListBox7), and what is
    ' plotted (RadioButton39/40/41). RepertoireSortie draws each pair itself.
    Private Sub Facteurs_Changed(sender As Object, e As EventArgs) Handles ListBox6.SelectedIndexChanged,
            ListBox7.SelectedIndexChanged, RadioButton39.CheckedChanged, RadioButton40.CheckedChanged, RadioButton41.CheckedChanged
        If Not YaEnregistrerMultiv AndAlso ListBox6.SelectedIndex >= 0 AndAlso ListBox7.SelectedIndex >= 0 Then
            Multiv.GraphiqueFacteurs("Ecran", "")
        End If
    End Sub

    ' The results cover the window (AfficherSortieAcpAfc hides the map); Button67 closes them.
    Private Sub Button67_Click(sender As Object, e As EventArgs) Handles Button67.Click
        GroupBox24.Hide()
        PictureBox3.Show()
    End Sub

    ' Export of the results into a folder (RepertoireSortie): Button13 as on screen, Button66 for
    ' print (EnregistrementGraphique), on the background of RadioButton49 / RadioButton50.
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click, Button66.Click
        EnregistrementGraphique = (sender Is Button66)
        Multiv.RepertoireSortie()
    End Sub

#End Region

#Region "Variables et types de cartes"

    ' The check list of the nominal values (CheckedListBox3) is filled only while empty: a new
    ' colour variable lists its own.
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        CheckedListBox3.Items.Clear()
        NumVarSelectCouleur = NumVarSelectListe(1)
        AfficherTypesCartes()
    End Sub

    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        NumVarSelectCercle = NumVarSelectListe(4)
        AfficherTypesCartes()
    End Sub

    ' Grille: the circles stand on a grid of points over the surface units (C3g_GrillePointsDefinir).
    ' The panel of a band map (Panel60) would cover the map.
    Private Sub TracerTypeCarte(TypeCarte As String, Optional Grille As Boolean = False)
        Panel60.Hide()
        YaGrillePoints = Grille
        TypeCarteEnCours = TypeCarte
        DistribuerCartes("Ecran", 1)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
            TracerTypeCarte("Choro_VariableNominale")
        Else
            TracerTypeCarte("Choro_VariableRapport")
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        TracerTypeCarte("Cercles")
    End Sub

    Private Sub Button38_Click(sender As Object, e As EventArgs) Handles Button38.Click
        TracerTypeCarte("Choro+Cercles")
    End Sub

    Private Sub Button44_Click(sender As Object, e As EventArgs) Handles Button44.Click
        TracerTypeCarte("CerclesColores")
    End Sub

    Private Sub Button27_Click(sender As Object, e As EventArgs) Handles Button27.Click
        TracerTypeCarte("Nuages")
    End Sub

    Private Sub Button104_Click(sender As Object, e As EventArgs) Handles Button104.Click
        TracerTypeCarte("Cercles", True)
    End Sub

    Private Sub Button41_Click(sender As Object, e As EventArgs) Handles Button41.Click
        TracerTypeCarte("NuagesColores")
    End Sub

    Private Sub Button105_Click(sender As Object, e As EventArgs) Handles Button105.Click
        TracerTypeCarte("CerclesColores", True)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TracerTypeCarte("Lignes")
    End Sub

    Private Sub Button39_Click(sender As Object, e As EventArgs) Handles Button39.Click
        TracerTypeCarte("LignesColorees")
    End Sub

    Private Sub Button45_Click(sender As Object, e As EventArgs) Handles Button45.Click
        TracerTypeCarte("CerclesMultiples")
    End Sub

    Private Sub Button40_Click(sender As Object, e As EventArgs) Handles Button40.Click
        TracerTypeCarte("Lissages")
    End Sub

    ' The Huff panel first lists "no hierarchy level" (T0433), then the variables whose values can
    ' restrict the centres (C9g); a kept estimate (CheckBox33) is listed with the variables.
    Private Sub Button50_Click(sender As Object, e As EventArgs) Handles Button50.Click
        If ComboBox3.Items.Count <> NumVarStat + 1 Then
            ComboBox3.Items.Clear()
            ComboBox3.Items.Add(RechercheResource("T0433"))
            TRACER_LISSAGES_NIVEAUX_HUFF.C9g_HuffListerVariablesNiveauxHierarchiques()
            ComboBox3.SelectedIndex = 0
        End If
        Dim Estimer As Boolean = CheckBox33.Checked
        TracerTypeCarte("Huff")
        If Estimer Then ListerVariablesEnGardantLesChoix()
    End Sub

    ' Band maps: the interface lists the ratio variables; Button98 appears once some are ticked.
    Private Sub Button96_Click(sender As Object, e As EventArgs) Handles Button96.Click
        Panel56.Show()
        CARTES_BANDES.BandesAfficherInterface()
    End Sub

    Private Sub Button98_Click(sender As Object, e As EventArgs) Handles Button98.Click
        CARTES_BANDES.BandesTracerCarte()
    End Sub

    ' Value of a point / number of points (TextBox2 / TextBox1, macro VALEURPOINT / NOMBREPOINTS):
    ' level 2 calibrates the dots again.
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

    ' Value of the empty circle (CheckBox21, TextBox12) and of the largest circle (CheckBox22,
    ' TextBox13), macro VALEURCERCLEVIDE / VALEURCERCLEMAX; InitialiserDialogueCercles hides each
    ' box and its button with the check box unticked.
    Private Sub CheckBox21_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox21.CheckedChanged
        TextBox12.Visible = CheckBox21.Checked
        Button43.Visible = CheckBox21.Checked
    End Sub

    Private Sub CheckBox22_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox22.CheckedChanged
        TextBox13.Visible = CheckBox22.Checked
        Button46.Visible = CheckBox22.Checked
    End Sub

    Private Sub Button43_Click(sender As Object, e As EventArgs) Handles Button43.Click, Button46.Click
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

    Private Sub PictureBox3_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseMove
        DeplacerSourisSurCarte(New PointF(e.X, e.Y))
    End Sub

    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        If e.Button = MouseButtons.Right Then RightClicSurCarteInitialiser(New PointF(e.X, e.Y))
    End Sub

#End Region

#Region "Discrétisation et couleurs"

    Private Sub Discretiser(Type As Integer, Nom As String)
        TypeDiscret = Type
        NomDiscret = Nom
        GererFondBoutonDiscret(TypeDiscret)
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Discretiser(1, "[Q6]")
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Discretiser(2, "[EF]")
    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Discretiser(3, "[ST]")
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Discretiser(4, "[Jenks]")
    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        Discretiser(5, "[AM]")
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        Discretiser(6, "[1, 2, 3]")
    End Sub

    Private Sub Button31_Click(sender As Object, e As EventArgs) Handles Button31.Click
        Discretiser(7, "[HISTO]")
    End Sub

    ' Button1 and Button12 discretise again with the number of classes set in NumericUpDown1.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button12.Click
        If NumericUpDown1.Value >= 2 Then Nclas = CInt(NumericUpDown1.Value)
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

    ' The bound typed in TextBox6 is applied when CheckBox2 is ticked: the map is discretised again,
    ' as with Button1, and the discretisation applies it. Without a map or a colour variable there
    ' is nothing to apply.
    Private Sub Button77_Click(sender As Object, e As EventArgs) Handles Button77.Click
        If ListBox1.SelectedItem Is Nothing OrElse TypeCarteEnCours = "" Then Exit Sub
        DistribuerCartes("Ecran", 2)
    End Sub

    ' Bounds of the histogram (TypeDiscret 7; macro BORNES): the histogram takes the place of the
    ' discretisation box.
    Private Sub Button32_Click(sender As Object, e As EventArgs) Handles Button32.Click
        HISTOGRAMMES.HistogrammeNouvelleStatistiques()
    End Sub

    ' A bound typed in TextBox11 (shown when a bound is picked on the histogram); Enter confirms.
    Private Sub Button33_Click(sender As Object, e As EventArgs) Handles Button33.Click
        HISTOGRAMMES.HistogrammeBorneSaisie()
    End Sub

    Private Sub TextBox11_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox11.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            HISTOGRAMMES.HistogrammeBorneSaisie()
        End If
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        HISTOGRAMMES.HistogrammeSelectionnerBorneClic(e.X, e.Y)
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then HISTOGRAMMES.HistogrammeMoveBorne(e.X, e.Y)
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        HISTOGRAMMES.HistogrammeSetNewBorne(e.X, e.Y)
    End Sub

    ' The twenty colour ranges sit on the three pages of TabControl1; DesactiverBoutonsCouleurs
    ' unchecks the ones on the other pages (NouveauBoutonCouleur is the number of the button kept).
    Private Sub BoutonCouleur_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton27.CheckedChanged,
            RadioButton28.CheckedChanged, RadioButton29.CheckedChanged, RadioButton30.CheckedChanged, RadioButton31.CheckedChanged,
            RadioButton32.CheckedChanged, RadioButton33.CheckedChanged, RadioButton34.CheckedChanged, RadioButton35.CheckedChanged,
            RadioButton36.CheckedChanged, RadioButton55.CheckedChanged, RadioButton56.CheckedChanged, RadioButton57.CheckedChanged,
            RadioButton58.CheckedChanged, RadioButton59.CheckedChanged, RadioButton60.CheckedChanged, RadioButton61.CheckedChanged,
            RadioButton62.CheckedChanged, RadioButton63.CheckedChanged, RadioButton64.CheckedChanged
        Dim Bouton As RadioButton = CType(sender, RadioButton)
        If Not Bouton.Checked Then Exit Sub
        NouveauBoutonCouleur = CInt(Mid(Bouton.Name, Len("RadioButton") + 1))
        DesactiverBoutonsCouleurs()
    End Sub

    ' The map is redrawn when the user clicks a range; a macro checks the range before its map.
    Private Sub BoutonCouleur_Click(sender As Object, e As EventArgs) Handles RadioButton27.Click,
            RadioButton28.Click, RadioButton29.Click, RadioButton30.Click, RadioButton31.Click,
            RadioButton32.Click, RadioButton33.Click, RadioButton34.Click, RadioButton35.Click,
            RadioButton36.Click, RadioButton55.Click, RadioButton56.Click, RadioButton57.Click,
            RadioButton58.Click, RadioButton59.Click, RadioButton60.Click, RadioButton61.Click,
            RadioButton62.Click, RadioButton63.Click, RadioButton64.Click
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 3)
    End Sub

    ' Patterns for the AI output: Button36 shows their box in place of the discretisation box,
    ' Button37 puts the discretisation box back.
    Private Sub Button36_Click(sender As Object, e As EventArgs) Handles Button36.Click
        TramesPost.AfficherTrames()
    End Sub

    Private Sub Button37_Click(sender As Object, e As EventArgs) Handles Button37.Click
        GroupBox10.Hide()
        GroupBox5.Show()
    End Sub

#End Region

#Region "Boîtes d'attente (ControleBoutonPresser)"

    ' Types of the variables (TypesVariablesAfficher waits for this button).
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TypesVariablesValider()
        ControleBoutonPresser = 1
    End Sub

    ' Choice of the Excel sheet (GroupBox12).
    Private Sub ListBox3_DoubleClick(sender As Object, e As EventArgs) Handles ListBox3.DoubleClick
        If ListBox3.SelectedIndex >= 0 Then ControleBoutonPresser = 1
    End Sub

    ' Variables to save (GroupBox18).
    Private Sub BoutonValiderVariables_Click(sender As Object, e As EventArgs) Handles BoutonValiderVariables.Click
        ControleBoutonPresser = 1
    End Sub

    Private Sub BoutonCocherAnciennes_Click(sender As Object, e As EventArgs) Handles BoutonCocherAnciennes.Click
        AJOUTER_ENREGISTRER_VARIABLES.CocherGreenVariableAEnregistrer()
    End Sub

    Private Sub BoutonCocherNouvelles_Click(sender As Object, e As EventArgs) Handles BoutonCocherNouvelles.Click
        AJOUTER_ENREGISTRER_VARIABLES.CocherPinkVariableAEnregistrer()
    End Sub

    ' Value of a legend circle (GroupBox27): Enter confirms.
    Private Sub TextBox14_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox14.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            ControleBoutonPresser = 1
        End If
    End Sub

#End Region

#Region "Fichier et fenêtre"

    ' The table alone: ChoixFichiers skips the map dialog and joins the new table to the map open.
    Private Sub MenuChangerStatistiques_Click(sender As Object, e As EventArgs) Handles MenuChangerStatistiques.Click
        NomFichierMacro = ""
        ChoixFichiers("Statistiques")
    End Sub

    ' The "[alias]" shortcuts ChoixFichiers leaves in the documents folder.
    Private Sub MenuSupprimerAlias_Click(sender As Object, e As EventArgs) Handles MenuSupprimerAlias.Click
        SupprimerTousAlias()
    End Sub

#End Region

#Region "Couleurs des valeurs nominales"

    ' Colours of the nominal values from a workbook (macro FICHIERCOULEURSMOD): RadioButton67 reads
    ' it (a macro has read it already), RadioButton68 goes back to the colours of the legend; the
    ' map is drawn again with them (Tabulation applies them).
    Private Sub RadioButton67_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton67.CheckedChanged
        If Not RadioButton67.Checked Then Exit Sub
        OuvrirFichierCouleursDiscretes()
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

    Private Sub RadioButton68_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton68.CheckedChanged
        If Not RadioButton68.Checked Then Exit Sub
        YaNouvelleGammeCouleursDiscretes = False
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 2)
    End Sub

#End Region

#Region "Panneau SQL"

    ' SQL panel (Panel48, opened with the exploration windows by ExploInitialiser): each list puts
    ' its word in the query (ConstruireRequete); the colour COULn comes first, then the rest of
    ' the panel shows. Enter in the query runs it on the base (ExecuterRequeteSql).
    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        If ComboBox7.SelectedIndex <= 0 Then Exit Sub
        SQL.ConstruireRequete("COUL" & ComboBox7.SelectedIndex, "couleur")
        For Each Controle As Control In {Label72, ComboBox4, Label73, ComboBox5, Label74, ComboBox6, Label76, ComboBox8, CheckBox32}
            Controle.Show()
        Next
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox6.SelectedIndexChanged
        SQL.ConstruireRequete(CStr(ComboBox6.SelectedItem), "instruction")
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        SQL.ConstruireRequete(CStr(ComboBox4.SelectedItem), "variable")
        SQL.CalculerParamVarRequete()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox5.SelectedIndexChanged
        SQL.ConstruireRequete(CStr(ComboBox5.SelectedItem), "operateur")
    End Sub

    ' The values read "p25 : 12.5": the number is put in the query.
    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        If ComboBox8.SelectedIndex < 0 Then Exit Sub
        SQL.ConstruireRequete(CStr(ComboBox8.SelectedItem).Split(" "c).Last(), "valeur")
    End Sub

    Private Sub RichTextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox2.KeyDown
        If e.KeyCode = Keys.Return Then
            e.SuppressKeyPress = True
            SQL.ExecuterRequeteSql()
        End If
    End Sub

#End Region

#Region "Huff, 3D, localisation, cadres et analyses"

    ' As AjouterVariable does for a new variable: the lists are made again and their choices kept.
    Private Sub ListerVariablesEnGardantLesChoix()
        Dim Couleur As Integer = ListBox1.SelectedIndex, Cercle As Integer = ListBox4.SelectedIndex
        StatListerVariables()
        If Couleur <> -1 Then ListBox1.SetSelected(Couleur, True)
        If Cercle <> -1 Then ListBox4.SetSelected(Cercle, True)
    End Sub

    ' A hierarchy variable lists its values in Panel30, to tick the centres kept.
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        TRACER_LISSAGES_NIVEAUX_HUFF.C9g_HuffListerNiveauxHierarchiques()
    End Sub

    ' The perspective of the smoothed (or Huff) grid; DistribuerCartes draws it again as "3D".
    Private Sub Button59_Click(sender As Object, e As EventArgs) Handles Button59.Click
        TypeCarteEnCours = "3D"
        PERSPECTIVE.Initialiser3D()
    End Sub

    ' Locating units: the list of the table's units and the marker colours are made when the
    ' user comes to the group; Enter in the search box ticks and marks the units that match, and a
    ' unit ticked by hand is marked.
    Private Sub Groupe_OU_SUR_CARTE_Enter(sender As Object, e As EventArgs) Handles Groupe_OU_SUR_CARTE.Enter
        OU_SUR_CARTE.RemplirCheckedListBox()
        If Panel54.Controls.Count = 0 Then OU_SUR_CARTE.TriangleLocalisationCouleurFond()
    End Sub

    Private Sub TextBox10_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox10.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            OU_SUR_CARTE.RechercherDansCheckedListBox()
        End If
    End Sub

    Private Sub CheckedListBox2_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox2.ItemCheck
        If e.NewValue = CheckState.Checked Then
            OU_SUR_CARTE.LocaliserSurCarteCheckedListbox(CheckedListBox2.Items(e.Index).ToString)
        End If
    End Sub

    ' Frames 1 to 4 of the multiple display (PictureBox19 to 22): the next map is drawn in the
    ' frame chosen, as a macro's CADRE line chooses it.
    Private Sub Cadre_Click(sender As Object, e As EventArgs) Handles RadioButton44.Click,
            RadioButton45.Click, RadioButton46.Click, RadioButton47.Click
        Panel60.Hide()
        If Not YaAffichageMultiple Then
            YaAffichageMultiple = True
            AI_CalculCoordEcran()
        End If
    End Sub

    ' The frame left keeps the macro of its map (Macro19 to Macro22 in the documents folder),
    ' which the multiple save replays into its files. TexteMacro holds the map drawn last, the one
    ' of the frame that TransfererGraphicsVersPictureBox marks Fixed3D: another frame left (or one
    ' the save unmarks to replay the next) keeps the file it has.
    Private Sub Cadre_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton44.CheckedChanged,
            RadioButton45.CheckedChanged, RadioButton46.CheckedChanged, RadioButton47.CheckedChanged
        Dim Rang As Integer = Array.IndexOf({RadioButton44, RadioButton45, RadioButton46, RadioButton47}, sender)
        If Not CType(sender, RadioButton).Checked AndAlso YaAffichageMultiple AndAlso
                {PictureBox19, PictureBox20, PictureBox21, PictureBox22}(Rang).BorderStyle = BorderStyle.Fixed3D Then
            AffichageMultipleEnregistrerCMD("Macro" & (19 + Rang))
        End If
    End Sub

    ' Analyses: the local/global ratios of two quantities (Form5), and the Koroskop of the
    ' choropleth on screen (Form11, one box a class, the map in frame 3).
    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
        LOCAL_GLOBAL_ATM.InitialiserLocalGlobalATM()
        Form5.Show()
    End Sub

    Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
        KOROSCKOP.Koroskop_Initialiser()
    End Sub

#End Region

#Region "Enregistrer"

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        TRACER_CARTES_ECRAN.CopierCarteDansPressePapiers()
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem30.Click
        ENREGISTRER_CARTES_SVG.AfficherCarteDansInkscape()
    End Sub

#End Region

End Class
