Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex.GESTION_DIALOGUES
Imports Rennodex.TRACER_CARTES_ECRAN
Imports Rennodex.MACRO_EXECUTER
Imports Rennodex.DISCRETISATIONS

''' <summary>
''' The main window. Every module reaches it through Fform1; each handler hands on to the routine of
''' the module that does the job.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The program's folder, where Sprache.spr, Curseurs\ and Sons\ are looked for.
        DossierDemarrageRennodex = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        LireTraduction()
        InitialiserDonnées()
        ToolStripMenuItem10.Text = RechercheResource("MenuItem10")
        ToolStripMenuItem8.Text = RechercheResource("MenuItem8")
        ToolStripMenuItem12.Text = RechercheResource("T0007")
        NumericUpDown1.Value = Nclas
    End Sub

#Region "Menus"

    Private Sub MenuOuvrir_Click(sender As Object, e As EventArgs) Handles MenuOuvrir.Click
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

    Private Sub MenuQuitter_Click(sender As Object, e As EventArgs) Handles MenuQuitter.Click
        Me.Close()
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

    ' The calculator (resource "MenuItem8", the title Form2.2 gives its box); ReAfficherFenetreCarte
    ' hides it again and lists the new variables.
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
        Form3.Show()
        AfficherTypesCartes()
    End Sub

    Private Sub MenuDiagrammeTriangulaire_Click(sender As Object, e As EventArgs) Handles MenuDiagrammeTriangulaire.Click
        YaExplo = True
        EXPLO.DiagTriExploListerVariable()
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
        Multiv.InitialiserMultiv()
        Multiv.AfficherCadreAnalyseMultivariee()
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

#End Region

#Region "Variables et types de cartes"

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        NumVarSelectCouleur = NumVarSelectListe(1)
        AfficherTypesCartes()
    End Sub

    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        NumVarSelectCercle = NumVarSelectListe(4)
        AfficherTypesCartes()
    End Sub

    Private Sub TracerTypeCarte(TypeCarte As String)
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
        YaGrillePoints = False
        TracerTypeCarte("Nuages")
    End Sub

    Private Sub Button104_Click(sender As Object, e As EventArgs) Handles Button104.Click
        YaGrillePoints = True
        TracerTypeCarte("Nuages")
    End Sub

    Private Sub Button41_Click(sender As Object, e As EventArgs) Handles Button41.Click
        YaGrillePoints = False
        TracerTypeCarte("NuagesColores")
    End Sub

    Private Sub Button105_Click(sender As Object, e As EventArgs) Handles Button105.Click
        YaGrillePoints = True
        TracerTypeCarte("NuagesColores")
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

    Private Sub Button50_Click(sender As Object, e As EventArgs) Handles Button50.Click
        TracerTypeCarte("Huff")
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

    ' The bound typed in TextBox6 is applied when CheckBox2 is ticked.
    Private Sub Button77_Click(sender As Object, e As EventArgs) Handles Button77.Click
        BorneZeroArbitraire()
        If TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 3)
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
    ' The map is redrawn when the user picks a range; a macro sets the range before its map.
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
        If Bouton.Focused AndAlso TypeCarteEnCours <> "" Then DistribuerCartes("Ecran", 3)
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

#Region "Enregistrer"

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        TRACER_CARTES_ECRAN.CopierCarteDansPressePapiers()
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem30.Click
        ENREGISTRER_CARTES_SVG.AfficherCarteDansInkscape()
    End Sub

#End Region

End Class
