' Analyses and tools: the reorderable matrix (MGO), PCA / correspondence analysis / classification,
' the triangular diagram, neighbourhoods and autocorrelation, the calculator and the discretisations,
' run through the program's own routines on tables made here.
Imports System.Drawing
Imports System.Windows.Forms

Public Class AnalysesTests
    Inherits EssaiProgramme

    Public Sub New()
        TypeCarteEnCours = ""
        CalqueCarteSurface = 0 : CalqueCarteCercle = 0 : CalqueCarteLigne = 0
        NumCalquesAI = 0
    End Sub

    ' A statistics table: identifiers "U1".."Un", one column per variable, all units matched.
    Private Shared Sub Table(ByVal Noms As String(), ByVal Types As String(), ByVal Colonnes As Double()())
        Dim n As Integer = Colonnes(0).Length
        NumVarStat = Noms.Length
        NumColFichierStat = Noms.Length + 1
        NomColFichierStat = {"", "CODE"}.Concat(Noms).ToArray()
        NomVarStatSansType = {""}.Concat(Noms).ToArray()
        TypeStat = {""}.Concat(Types).ToArray()
        NomVarStat = {""}.Concat(Noms.Select(Function(v, k) v & If(Types(k) = "TypeQuantité", "_Q_", If(Types(k) = "TypeNominal", "_N_", "_R_")))).ToArray()
        NouvelleVariable = New Boolean(Noms.Length) {}
        NumLignesFichierStat = n
        ReDim TabloStat(n)
        For i As Integer = 1 To n
            TabloStat(i).Matched = 1
            TabloStat(i).Iden = "U" & i
            TabloStat(i).Nom = "Unité " & i
            TabloStat(i).ValeurStat = New String(Noms.Length) {}
            For v As Integer = 1 To Noms.Length
                TabloStat(i).ValeurStat(v) = Str(Colonnes(v - 1)(i - 1))
            Next
        Next
        TrierIdentifiantsDonnees() ' as starting an exploration does (ExploInitialiser)
        Fform1.ListView2.Items.Clear()
        Fform1.GroupBox3.Show() ' as reading a table does (FICHIER_UTILITAIRES)
    End Sub

    ' The program's default instance of the triangular diagram window.
    Private Shared ReadOnly Property Formulaire4 As Form4
        Get
            Return Rennodex.My.MyProject.Forms.Form4
        End Get
    End Property

    ' --- MGO matrix ---------------------------------------------------------------------------

    <Fact>
    Public Sub MatriceMGO_LigneDeplaceeEtClasseurEnregistre()
        Table({"A", "B"}, {"TypeRapport", "TypeRapport"}, {New Double() {10, 20, 30, 40}, New Double() {40, 30, 20, 10}})
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Assert.True(Rennodex.My.MyProject.Forms.FormMGO.Visible)
        Rennodex.My.MyProject.Forms.FormMGO.CheckBox1.Checked = False

        ' Row 1 moved in front of row 4, as a click on row 1 then on row 4 does.
        IndexLigneDebutSelect = 1 : IndexLigneFinSelect = 1 : IndexLigneTransfertSelect = 4
        IndexColonneDebutSelect = 0 : IndexColonneFinSelect = 0 : IndexColonneTransfertSelect = 0
        PermutationsLignes()
        Assert.Equal({"U2", "U3", "U1", "U4"}, IdenMGO.Skip(1).ToArray())
        Assert.Equal({20.0, 30.0, 10.0, 40.0}, Enumerable.Range(1, 4).Select(Function(i) MatInitialeMGO(i, 1)).ToArray())
        Assert.Contains("PermLig" & vbCrLf & "1,1,4", TexteJournal)

        DossierElementsMGO = Dossier
        EnregistrerExcelMGO()
        Dim Chemin As String = Directory.GetFiles(Dossier, "*.xls").Single()
        Using Flux As New FileStream(Chemin, FileMode.Open, FileAccess.Read)
            Dim Feuille = New NPOI.HSSF.UserModel.HSSFWorkbook(Flux).GetSheetAt(0)
            Assert.Equal("A", Feuille.GetRow(0).GetCell(2).StringCellValue)
            Assert.Equal("U2", Feuille.GetRow(1).GetCell(0).StringCellValue)
            Assert.Equal(10.0, Feuille.GetRow(3).GetCell(2).NumericCellValue)
        End Using

        ' The class colours, kept by identifier, become a nominal variable of the table.
        IdenCouleurClasse(1, 2) = "Red"
        AjouterVariableMGO()
        Dim v As Integer = Variable("MGO_COULEURS")
        Assert.True(v > 0)
        Assert.Equal("TypeNominal", TypeStat(v))
        Assert.Equal({"Red", "Black", "Black", "Black"}, Enumerable.Range(1, 4).Select(Function(i) TabloStat(i).ValeurStat(v)).ToArray())
        Rennodex.My.MyProject.Forms.FormMGO.Close()
    End Sub

    <Fact>
    Public Sub MatriceMGO_BoutonsPreordonnerEtActionPrecedente()
        Table({"A", "B", "T"}, {"TypeRapport", "TypeRapport", "TypeNominal"},
              {New Double() {1, 9, 2, 8}, New Double() {2, 8, 1, 9}, New Double() {1, 2, 1, 2}})
        ' A window left open by another test is closed, so that this one loads afresh.
        If Rennodex.My.MyProject.Forms.FormMGO.Created Then Rennodex.My.MyProject.Forms.FormMGO.Close()
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Dim F As FormMGO = Rennodex.My.MyProject.Forms.FormMGO
        F.CheckBox1.Checked = False
        ' The window's Load lists the nominal variables; the cells are drawn 20 pixels wide.
        Assert.Equal("T", CStr(F.ListBox1.Items(1)))
        Assert.Equal(20, PileCarresMGO(1, 2).X - PileCarresMGO(1, 1).X)

        F.Button8.PerformClick()
        ' Nearest neighbours follow each other: 1 next to 2 (values 1 and 2), 8 next to 9.
        Dim Rang = Function(Iden As String) Array.IndexOf(IdenMGO, Iden)
        Assert.Equal(1, Math.Abs(Rang("U1") - Rang("U3")))
        Assert.Equal(1, Math.Abs(Rang("U2") - Rang("U4")))
        Assert.Contains("PreOrdonner", TexteJournal)
        F.Button4.PerformClick()
        Assert.Equal({"U1", "U2", "U3", "U4"}, IdenMGO.Skip(1).ToArray())
        F.Close()
    End Sub

    <Fact>
    Public Sub MatriceMGO_PreordonnerAjouteLesLignesProchesDeLaDernierePlacee()
        Table({"A", "B"}, {"TypeRapport", "TypeRapport"},
              {New Double() {9, 14, 21, 12, 1, 21, 10}, New Double() {13, 13, 1, 11, 21, 1, 11}})
        If Rennodex.My.MyProject.Forms.FormMGO.Created Then Rennodex.My.MyProject.Forms.FormMGO.Close()
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Dim F As FormMGO = Rennodex.My.MyProject.Forms.FormMGO
        F.CheckBox1.Checked = False
        F.Button8.PerformClick()
        ' After U4 come its nearest, U7, then U2, also within 500 of U4 on the PCA (432; U1 is at 551).
        Assert.Equal({"U6", "U3", "U4", "U7", "U2", "U1", "U5"}, IdenMGO.Skip(1).ToArray())
        F.Close()
    End Sub

    <Fact>
    Public Sub MatriceMGO_ModalitesAVirguleDecimaleTrieesSansSeConfondre()
        Table({"A", "B", "T"}, {"TypeRapport", "TypeRapport", "TypeNominal"},
              {New Double() {1, 9, 2, 8}, New Double() {2, 8, 1, 9}, New Double() {0, 0, 0, 0}})
        ' Decimal values written with a comma, as a French table holds them.
        Dim Valeurs = {"1,5", "1,25", "1,5", "2"}
        For i = 1 To 4
            TabloStat(i).ValeurStat(3) = Valeurs(i - 1)
        Next
        If Rennodex.My.MyProject.Forms.FormMGO.Created Then Rennodex.My.MyProject.Forms.FormMGO.Close()
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Dim F As FormMGO = Rennodex.My.MyProject.Forms.FormMGO
        F.CheckBox1.Checked = False

        F.ListBox1.SetSelected(1, True)         ' colour the rows by T

        Assert.Equal({1.25, 1.5, 2.0}, ModalitesTrieesMGO.Skip(1).Select(Function(m) Double.Parse(m)).ToArray())
        F.Close()
    End Sub

    ' --- PCA, correspondence analysis, classification -------------------------------------------

    ' As from the window: the analysis menu item, the variables ticked, then the run button.
    Private Shared Sub Analyser(ByVal Menu As ToolStripMenuItem, ByVal Colonnes As String())
        Menu.PerformClick()
        For Each Nom In Colonnes
            Fform1.CheckedListBox1.SetItemChecked(Fform1.CheckedListBox1.Items.IndexOf(Nom), True)
        Next
        Fform1.CheckBox20.Checked = False
        Fform1.BoutonLancerAnalyse.PerformClick()
    End Sub

    <Fact>
    Public Sub ACP_ValeursPropresEtCorrelationsDesVariables()
        ' X2 = 2 X1, and X3 is uncorrelated with both: eigenvalues 2, 1 and 0.
        Table({"X1", "X2", "X3"}, {"TypeRapport", "TypeRapport", "TypeRapport"},
              {New Double() {1, 2, 3, 4, 5, 6}, New Double() {2, 4, 6, 8, 10, 12}, New Double() {1.5, 0.5, 0.5, 0.5, 0.5, 1.5}})
        Analyser(Fform1.MenuACP, {"X1", "X2", "X3"})

        With TabloFacteursVariables(0)
            Assert.Equal(3.0, .CoordFacVar(1))
            Assert.Equal(2.0, .CoordFacVar(2))
            Assert.Equal(200.0 / 3, .CoordFacQLT(1), 6)
            Assert.Equal(100.0 / 3, .CoordFacQLT(2), 6)
        End With
        Assert.Equal(1000.0, Math.Abs(TabloFacteursVariables(1).CoordFacVar(1)))
        Assert.Equal(TabloFacteursVariables(1).CoordFacVar(1), TabloFacteursVariables(2).CoordFacVar(1))
        Assert.Equal(1000.0, Math.Abs(TabloFacteursVariables(3).CoordFacVar(2)))
        ' The first factor orders the units like X1.
        Dim F1 = Enumerable.Range(1, 6).Select(Function(i) TabloFacteursObservations(i).CoordFacVar(1) * Math.Sign(TabloFacteursVariables(1).CoordFacVar(1))).ToArray()
        Assert.Equal(F1.OrderBy(Function(x) x).ToArray(), F1)
        Assert.Equal({"CP1 [66.67%]", "CP2 [33.33%]"}, Fform1.ListBox6.Items.Cast(Of String).ToArray())
        ' The factor plot of CP1 x CP2 is drawn in the results.
        Assert.NotNull(Fform1.PictureBox17.Image)
    End Sub

    <Fact>
    Public Sub ACP_SurLesRangs_ExAequoSuivisDuDernierOuEnFin()
        ' With mean ranks for the ties (7,7 then 9,9 at the end; -9,-9 then -7,-7 before the last),
        ' the ranks of Y are 6 minus those of X and Z's are uncorrelated with both: eigenvalues 2, 1, 0.
        Table({"X", "Y", "Z"}, {"TypeRapport", "TypeRapport", "TypeRapport"},
              {New Double() {5, 7, 7, 9, 9}, New Double() {-5, -7, -7, -9, -9}, New Double() {3, 1, 5, 2, 4}})
        Fform1.MenuACP.PerformClick()
        For k = 0 To 2
            Fform1.CheckedListBox1.SetItemChecked(k, True)
        Next
        Fform1.CheckBox20.Checked = True
        Fform1.BoutonLancerAnalyse.PerformClick()
        Fform1.CheckBox20.Checked = False
        Assert.Equal(2.0, TabloFacteursVariables(0).CoordFacVar(2)) ' two factors
        Assert.Equal(200.0 / 3, TabloFacteursVariables(0).CoordFacQLT(1), 6)
    End Sub

    <Fact>
    Public Sub AFC_InertieTotaleEgaleAuKhiDeuxSurEffectif()
        ' Two profiles and their mirror: chi-square / N = 0.36 on a single axis.
        Table({"A", "B"}, {"TypeQuantité", "TypeQuantité"}, {New Double() {8, 2, 8, 2}, New Double() {2, 8, 2, 8}})
        Analyser(Fform1.MenuAFC, {"A", "B"})

        With TabloFacteursVariables(0)
            Assert.Equal(1.0, .CoordFacVar(2))
            Assert.Equal(0.36, .CoordFacVar(3), 9)
            Assert.Equal(100.0, .CoordFacQLT(1), 6)
        End With
        ' Row coordinates: (profile - mean profile) / sqrt(column mass) on the axis, i.e. +/- 0.6.
        Assert.Equal(600.0, Math.Abs(TabloFacteursObservations(1).CoordFacVar(1)))
        Assert.Equal(-TabloFacteursObservations(1).CoordFacVar(1), TabloFacteursObservations(2).CoordFacVar(1))
        Assert.Equal(100.0, TabloFacteursObservations(1).CoordFacQLT(1), 6)
    End Sub

    <Fact>
    Public Sub CAH_DeuxGroupesDevientUneVariableNominale()
        Table({"X", "Y"}, {"TypeRapport", "TypeRapport"},
              {New Double() {0, 1, 0, 10, 11, 10}, New Double() {1, 0, 2, 12, 10, 11}})
        Fform1.NumericUpDown16.Value = 2
        Analyser(Fform1.MenuCAHMesures, {"X", "Y"})

        Dim v As Integer = Variable("CAH_2")
        Assert.True(v > 0)
        Assert.Equal("TypeNominal", TypeStat(v))
        Assert.Equal({"01", "01", "01", "02", "02", "02"}, Enumerable.Range(1, 6).Select(Function(i) TabloStat(i).ValeurStat(v)).ToArray())
        Assert.NotNull(Fform1.PictureBox17.Image)
        ' The classes can be mapped at once: the variable is in the colour list.
        Assert.Contains("CAH_2", Fform1.ListBox1.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub CAH_UniteSupplementaireRangeeDansLaClasseLaPlusProche()
        ' The last unit, flagged 1 by the binary variable SUP, does not shape the tree.
        Table({"X", "Y", "SUP"}, {"TypeRapport", "TypeRapport", "TypeQuantité"},
              {New Double() {0, 1, 10, 11, 9}, New Double() {1, 2, 12, 10, 8}, New Double() {0, 0, 0, 0, 1}})
        Fform1.NumericUpDown16.Value = 2
        TypeAnalyseDesDonnees = "CAHmesures"
        InitialiserMultiv()
        Fform1.ListBox5.SelectedIndex = Fform1.ListBox5.Items.IndexOf("SUP")
        Fform1.CheckedListBox1.SetItemChecked(0, True)
        Fform1.CheckedListBox1.SetItemChecked(1, True)
        AnalyseMultivariee()

        Dim v As Integer = Variable("CAH_2")
        Assert.Equal({"01", "01", "02", "02", "02"}, Enumerable.Range(1, 5).Select(Function(i) TabloStat(i).ValeurStat(v)).ToArray())
    End Sub

    ' --- Triangular diagram -------------------------------------------------------------------

    <Fact>
    Public Sub DiagrammeTriangulaire_PartsEtEtiquetteDuPointPointe()
        Table({"A", "B", "C", "N"}, {"TypeRapport", "TypeRapport", "TypeRapport", "TypeNominal"},
              {New Double() {20, 50, 10}, New Double() {30, 25, 10}, New Double() {50, 25, 80}, New Double() {1, 2, 1}})
        NumVarSelectCouleur = Variable("N")
        DiagTriExploListerVariable()
        Assert.Equal({"A", "B", "C"}, Formulaire4.ListBox1.Items.Cast(Of String).ToArray())
        Assert.Equal("N", CStr(Formulaire4.ListBox4.Items(1)))
        Formulaire4.ListBox1.SelectedIndex = 0 : Formulaire4.ListBox2.SelectedIndex = 1 : Formulaire4.ListBox3.SelectedIndex = 2
        XtriangleMin = 0 : XtriangleMax = 100 : YtriangleMin = 0 : YtriangleMax = 100 : ZtriangleMin = 0 : ZtriangleMax = 100
        DiagTriExploTracer("Ecran", "")

        Assert.Equal({20.0, 50.0, 10.0, 80.0}, {X_DiagTri(1), X_DiagTri(2), Y_DiagTri(3), Z_DiagTri(3)})
        Assert.NotNull(Formulaire4.PictureBox1.Image)
        DiagTriExploClic(PointExploClic(2))
        Assert.StartsWith("U2 ", Formulaire4.Label7.Text)
        Assert.Contains("[A = 50%]", Formulaire4.Label7.Text)
    End Sub

    <Fact>
    Public Sub DiagrammeTriangulaire_ColoriageParVariableNominale()
        Table({"A", "B", "C", "N"}, {"TypeRapport", "TypeRapport", "TypeRapport", "TypeNominal"},
              {New Double() {20, 50, 10}, New Double() {30, 25, 10}, New Double() {50, 25, 80}, New Double() {2, 10, 2}})
        NumVarSelectCouleur = Variable("N")
        DiagTriExploListerVariable()
        Formulaire4.ListBox1.SelectedIndex = 0 : Formulaire4.ListBox2.SelectedIndex = 1 : Formulaire4.ListBox3.SelectedIndex = 2
        Formulaire4.ListBox4.SelectedIndex = 1

        ' Categories sorted as numbers (2 before 10), then coded in that order.
        Assert.Equal({"001", "002", "001"}, Enumerable.Range(1, 3).Select(Function(i) TabloStat(i).ValeurStat(NumVarSelectCouleur)).ToArray())
    End Sub

    <Fact>
    Public Sub DiagrammeTriangulaire_ColoriageEcritChaqueCodeSurSaPropreUnite()
        ' Ten units: sorted, "U10" comes before "U2", so sorted position and row differ.
        Dim n = Enumerable.Range(1, 10)
        Table({"A", "B", "C", "N"}, {"TypeRapport", "TypeRapport", "TypeRapport", "TypeNominal"},
              {n.Select(Function(i) CDbl(i)).ToArray(), n.Select(Function(i) 10.0).ToArray(), n.Select(Function(i) 20.0).ToArray(), n.Select(Function(i) If(i = 10, 2.0, 1.0)).ToArray()})
        NumVarSelectCouleur = Variable("N")
        DiagTriExploListerVariable()
        Formulaire4.ListBox1.SelectedIndex = 0 : Formulaire4.ListBox2.SelectedIndex = 1 : Formulaire4.ListBox3.SelectedIndex = 2
        Formulaire4.ListBox4.SelectedIndex = 1

        Assert.Equal(n.Select(Function(i) If(i = 10, "002", "001")).ToArray(), n.Select(Function(i) TabloStat(i).ValeurStat(NumVarSelectCouleur)).ToArray())
    End Sub

    <Fact>
    Public Sub GraphiqueBivarie_PointsEtEtiquetteDuPointPointe()
        Table({"X", "Y"}, {"TypeRapport", "TypeRapport"}, {New Double() {1, 2, 3, 4}, New Double() {2, 4, 6, 8}})
        NumVarSelectCouleur = 1
        GraphBivarExploListerVariables()
        Dim F3 As Form3 = Rennodex.My.MyProject.Forms.Form3
        F3.ListBox3.SelectedIndex = 0 : F3.ListBox4.SelectedIndex = 1
        GraphBivarExploTracer("Ecran", "")

        Assert.Equal({1.0, 2.0, 3.0, 4.0}, AbscissesExplo.Skip(1).Take(4).ToArray())
        Assert.Equal({2.0, 4.0, 6.0, 8.0}, OrdonneesExplo.Skip(1).Take(4).ToArray())
        GrafBivarExploClic(PointExploClic(3))
        Assert.StartsWith("U3 ", F3.Label14.Text)
    End Sub

    <Fact>
    Public Sub GraphiqueBivarie_VariableConstanteNeFaitPasEchouerLeTrace()
        Table({"X", "Y"}, {"TypeRapport", "TypeRapport"}, {New Double() {5, 5, 5}, New Double() {1, 2, 3}})
        NumVarSelectCouleur = 1
        GraphBivarExploListerVariables()
        Dim F3 As Form3 = Rennodex.My.MyProject.Forms.Form3
        F3.ListBox3.SelectedIndex = 0 : F3.ListBox4.SelectedIndex = 1
        GraphBivarExploTracer("Ecran", "")

        Assert.Equal({5.0, 5.0, 5.0}, AbscissesExplo.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub GraphiqueBivarie_LowessRobusteEcarteLaValeurAberrante()
        ' Y close to X on ten units but for U5, far off at 100.
        Table({"X", "Y", "K"}, {"TypeRapport", "TypeRapport", "TypeRapport"},
              {New Double() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10}, New Double() {1.2, 1.8, 3.1, 4.2, 100, 5.9, 7.1, 7.8, 9.2, 9.9}, New Double(9) {}})
        NumVarSelectCouleur = 3
        GraphBivarExploListerVariables()
        Dim F3 As Form3 = Rennodex.My.MyProject.Forms.Form3
        Try
            F3.NumericUpDown1.Value = 80
            F3.ListBox3.SelectedIndex = 0 : F3.ListBox4.SelectedIndex = 1
            F3.CheckBox2.Checked = True
            ' The robustness passes give U5 no weight, so its neighbours stay on the line.
            Assert.InRange(YLowessEstim(4), 3.5, 4.5)
            Assert.InRange(YLowessEstim(6), 5.5, 6.5)
        Finally
            F3.CheckBox2.Checked = False
            F3.NumericUpDown1.Value = 30
        End Try
    End Sub

    ' --- Neighbourhoods and autocorrelation ---------------------------------------------------

    ' Four unit squares in a row, U1 to U4, on the matched surface layer "ZONES.S"; as the AI
    ' reader leaves them, the outlines start at index 1 and index 0 stays at (0,0).
    Private Shared Sub CalqueEnLigne()
        NumCalquesAI = 1
        ReDim FondAI(1)
        FondAI(1).NomCalqueAI = "ZONES.S"
        FondAI(1).MatchData = 1
        FondAI(1).NumUnitesCalqueAI = 4
        ReDim FondAI(1).DataCalque(4)
        For k As Integer = 1 To 4
            FondAI(1).DataCalque(k).Iden = "U" & k
            FondAI(1).DataCalque(k).CoordAI = {New PointF(0, 0), New PointF(k - 1, 0), New PointF(k, 0), New PointF(k, 1), New PointF(k - 1, 1), New PointF(k - 1, 0)}
            FondAI(1).DataCalque(k).Stat = TabloStat(k)
        Next
    End Sub

    <Fact>
    Public Sub Voisinages_OrdresMoyenneDesVoisinsEtIndicesDeMoranGeary()
        Table({"V"}, {"TypeRapport"}, {New Double() {1, 2, 3, 4}})
        CalqueEnLigne()
        ListerVariablesDansCalculateur("TypeRapport")
        Fform2.CheckedListBox1.SetItemChecked(0, True)
        Fform2.NumericUpDown1.Value = 2
        nNouvellesVariablesCalculateur = 0
        CalculerVoisinages()

        Dim L1 = ListeVoisins.First(Function(l) l.VoisinageCentreIden = "U1")
        Assert.Equal(1L, L1.VoisinageVoisinPosition(1, 0))
        Assert.Equal("U2", L1.VoisinageVoisinIden(1, 1))
        Assert.Equal("U3", L1.VoisinageVoisinIden(2, 1))
        Assert.Equal(2L, OrdreVoisinageEnCours)
        Dim v As Integer = Variable("V_VOIS")
        Assert.Equal(1L, nNouvellesVariablesCalculateur)
        Assert.Equal({2.0, 2.0, 3.0, 3.0}, Enumerable.Range(1, 4).Select(Function(i) Val(TabloStat(i).ValeurStat(v))).ToArray())

        NumVarSelectCouleur = Variable("V")
        AutocorrelationCalculCoefficients()
        Assert.Equal(1.0 / 3, AutoCorrMoran(1), 9)
        Assert.Equal(0.3, AutoCorrGeary(1), 9)
        ' Order 2 pairs U1-U3 and U2-U4: products (-1.5)(0.5) and (-0.5)(1.5), so I = -3 / 5.
        Assert.Equal(-0.6, AutoCorrMoran(2), 9)
        Assert.Equal(-1.0E+99, AutoCorrMoran(3))
    End Sub

    <Fact>
    Public Sub Autocorrelation_UniteSansValeurLaisseeDeCote()
        Table({"V"}, {"TypeRapport"}, {New Double() {1, 2, 3, 4}})
        CalqueEnLigne()
        ListerVariablesDansCalculateur("TypeRapport")
        Fform2.NumericUpDown1.Value = 1
        CalculerVoisinages()
        TabloStat(4).ValeurStat(1) = StringManquant
        NumVarSelectCouleur = 1
        AutocorrelationCalculCoefficients()
        ' U1 to U3 keep 1, 2, 3 (deviations -1, 0, 1): every neighbour product involves the 0, so
        ' I = 0, and Geary's c = (2 / 8) x 4 / 2 = 0.5.
        Assert.Equal(0.0, AutoCorrMoran(1), 9)
        Assert.Equal(0.5, AutoCorrGeary(1), 9)
    End Sub

    ' --- Exploration windows and SQL, opened from the menu on a map ----------------------------

    ' Four squares in a row, U1 to U4, and a table of three quantities, a ratio and a nominal
    ' variable, opened as a macro's FOND and STATIS lines open them.
    Private Sub OuvrirCarreaux(Optional PolygonesU4 As Integer = 1)
        YaExplo = False
        OKFichierGPKG = "NON"
        FichierCarteMacro = ""
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(zones.S) Ln"}
        For k As Integer = 1 To 3 + PolygonesU4
            Dim x As Integer = 500 * k
            Ai.AddRange({$"{x} 0 m", $"{x} 500 L", $"{x + 500} 500 L", $"{x + 500} 0 L", $"{x} 0 L", "f", $"/AdobeNoteAttribute (U{Math.Min(k, 4)}) XT"})
        Next
        Ai.Add("%AI5_EndLayer--")
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "A_Q_" & vbTab & "B_Q_" & vbTab & "C_Q_" & vbTab & "V_R_" & vbTab & "TYPE_N_",
                               "U1" & vbTab & "80" & vbTab & "10" & vbTab & "10" & vbTab & "1" & vbTab & "rural",
                               "U2" & vbTab & "10" & vbTab & "80" & vbTab & "10" & vbTab & "2" & vbTab & "urbain",
                               "U3" & vbTab & "10" & vbTab & "10" & vbTab & "80" & vbTab & "3" & vbTab & "rural",
                               "U4" & vbTab & "34" & vbTab & "33" & vbTab & "33" & vbTab & "4" & vbTab & "urbain")
        ExecuterLignesMacro("FOND=" & EcrireTexte("fond.ai", Ai.ToArray()), "STATIS=" & Stat)
        YaMacroEnCours = False
    End Sub

    ' Exploration colours of U1 to U4, in the variable the exploration made.
    Private Shared Function CouleursExplo() As String()
        Return {"U1", "U2", "U3", "U4"}.Select(Function(u) TabloStat(Array.IndexOf(TabIdentifiantsDonneesEnCours, u)).ValeurStat(NumVarSelectCouleur)).ToArray()
    End Function

    <Fact>
    Public Sub DiagrammeTriangulaire_DepuisLeMenuPartitionneLesUnitesDeLaCarte()
        OuvrirCarreaux()
        Fform1.MenuDiagrammeTriangulaire.PerformClick()
        Try
            ' The exploration colours go in a new nominal variable, mapped with every unit at "000".
            Assert.Equal(RechercheResource("T0374") & " n°1", NomVarStatSansType(NumVarSelectCouleur))
            Assert.Equal("TypeNominal", TypeStat(NumVarSelectCouleur))
            Assert.Equal("Choro_VariableNominale", TypeCarteEnCours)
            Assert.Equal({"000", "000", "000", "000"}, CouleursExplo())

            Formulaire4.ListBox1.SelectedIndex = 0 : Formulaire4.ListBox2.SelectedIndex = 1 : Formulaire4.ListBox3.SelectedIndex = 2
            Formulaire4.Button2.PerformClick()
            ' Four triangles: each corner unit in its own, U4 (a third of each) in the middle one.
            Dim c = CouleursExplo()
            Assert.DoesNotContain("000", c)
            Assert.Equal(4, c.Distinct().Count())
        Finally
            Formulaire4.Close()
            YaExplo = False
        End Try
    End Sub

    <Fact>
    Public Sub GraphiqueBivarie_DepuisLeMenuColorieTransformeEtExclut()
        OuvrirCarreaux()
        Fform1.MenuGraphiqueBivarie.PerformClick()
        Dim F3 As Form3 = Rennodex.My.MyProject.Forms.Form3
        Try
            F3.ListBox3.SelectedItem = "A" : F3.ListBox4.SelectedItem = "V"
            F3.CheckBox1.Checked = True
            F3.ListBox1.SelectedItem = "log10(x)"
            Assert.StartsWith("y=", GraphBivarExploRegressionEcrireEquation())
            Assert.Contains("log10(x)", GraphBivarExploRegressionEcrireEquation())
            F3.CheckBox1.Checked = False

            ' The nominal variables are offered; TYPE colours the units by its categories.
            Assert.Equal({RechercheResource("R334"), "TYPE"}, F3.ListBox5.Items.Cast(Of String).ToArray())
            F3.ListBox5.SelectedIndex = 1
            Assert.Equal({"001", "002", "001", "002"}, CouleursExplo())

            ' Ticked then unticked, the exclusion gives every point back, uncoloured.
            F3.CheckBox3.Checked = True
            F3.CheckBox3.Checked = False
            Assert.Equal({"000", "000", "000", "000"}, CouleursExplo())
        Finally
            F3.Close()
            YaExplo = False
        End Try
    End Sub

    <Fact>
    Public Sub GraphiqueBivarie_LassoExcluantRecalculeLaRegression()
        OuvrirCarreaux()
        Fform1.MenuGraphiqueBivarie.PerformClick()
        Dim F3 As Form3 = Rennodex.My.MyProject.Forms.Form3
        Try
            F3.ListBox3.SelectedItem = "A" : F3.ListBox4.SelectedItem = "V"
            F3.CheckBox1.Checked = True
            F3.CheckBox3.Checked = True
            ' A lasso drawn round U1 (80, 1), as the mouse draws it.
            Dim p As Point = PointExploClic(Array.IndexOf(IdenExplo, "U1"))
            For Each Etape In {Tuple.Create("OnMouseDown", -8, -8), Tuple.Create("OnMouseMove", 8, -8), Tuple.Create("OnMouseMove", 8, 8), Tuple.Create("OnMouseMove", -8, 8), Tuple.Create("OnMouseUp", -8, 8)}
                GetType(Control).GetMethod(Etape.Item1, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(F3.PictureBox1, {New MouseEventArgs(MouseButtons.Left, 1, p.X + Etape.Item2, p.Y + Etape.Item3, 0)})
            Next
            ' The line of the points left, (10, 2), (10, 3) and (34, 4): y = 0.0625 x + 1.875.
            Assert.Equal(0.0625, CoeffA, 9)
            Assert.Equal(1.875, CoeffB, 9)
        Finally
            F3.CheckBox3.Checked = False
            F3.Close()
            YaExplo = False
        End Try
    End Sub

    <Fact>
    Public Sub Bandes_RangsChoisisApresLaVariable_LegendeDiviseParLeModule()
        OuvrirCarreaux()
        AfficherTypesCartes()
        Fform1.ListBox1.SelectedItem = "V"
        Fform1.Button96.PerformClick()   ' V ticked in the list of ratios
        Fform1.RadioButton86.Checked = True   ' ranks, chosen after the variable
        Try
            Fform1.Button98.PerformClick()
            ' One rank: the module holds one stripe, all of it rank 1 (100 % in the legend).
            Assert.Equal(1L, TailleModuleRangs)
        Finally
            Fform1.RadioButton74.Checked = True
        End Try
    End Sub

    <Fact>
    Public Sub SQL_RequeteColorieLesUnitesQuElleSelectionne()
        OuvrirCarreaux()
        Fform1.MenuGraphiqueBivarie.PerformClick()
        Try
            ' The SQL panel opens with the exploration; its lists build the query.
            Assert.True(Fform1.Panel48.Visible)
            Fform1.RichTextBox2.Clear()
            Fform1.ComboBox7.SelectedIndex = 3
            Fform1.ComboBox6.SelectedItem = "SELECT * FROM BDD WHERE"
            Fform1.ComboBox4.SelectedItem = "V"
            Fform1.ComboBox5.SelectedItem = ">"
            Fform1.RichTextBox2.AppendText(" 2")
            Assert.Equal("COUL3 SELECT * FROM BDD WHERE V > 2", String.Join(" ", Fform1.RichTextBox2.Text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))

            ExecuterRequeteSql()
            Assert.Equal({"000", "000", "003", "003"}, CouleursExplo())
        Finally
            Rennodex.My.MyProject.Forms.Form3.Close()
            YaExplo = False
        End Try
    End Sub

    <Fact>
    Public Sub SQL_UneUniteDeQuatrePolygonesEnFinDeCalque_LesColorieTous()
        ' U4, last in the sorted layer, is drawn as four polygons.
        OuvrirCarreaux(4)
        Fform1.MenuGraphiqueBivarie.PerformClick()
        Try
            Fform1.RichTextBox2.Text = "COUL3 SELECT * FROM BDD WHERE V > 3"
            ExecuterRequeteSql()
            Assert.Equal({"003", "003", "003", "003"}, FondAI(CalqueCarteSurface).DataCalque.Skip(1).Where(Function(u) u.Iden = "U4").Select(Function(u) u.Stat.ValeurStat(NumVarSelectCouleur)))
        Finally
            Rennodex.My.MyProject.Forms.Form3.Close()
            YaExplo = False
        End Try
    End Sub

    ' --- Multivariate panel and co-adjacency -----------------------------------------------------

    <Fact>
    Public Sub AnalyseMultivariee_LePanneauResteVisibleQuandLaListeADefile()
        Table({"X", "Y"}, {"TypeRapport", "TypeRapport"}, {New Double() {1, 2, 3}, New Double() {3, 1, 2}})
        Fform1.MenuACP.PerformClick()
        Fform1.FluxDroite.AutoScrollPosition = New Point(0, 900)
        Fform1.MenuACP.PerformClick()
        Assert.True(Fform1.GroupBox23.Visible)
        Assert.InRange(Fform1.GroupBox23.Top, 0, Fform1.GroupBox23.Parent.Height)
    End Sub

    Protected Overrides Function Repondre(Fenetre As Form) As Boolean
        If TypeOf Fenetre Is Form6 Then
            CType(Fenetre, Form6).Button3.PerformClick()
            Return True
        End If
        Return False
    End Function

    <Fact>
    Public Sub Coadjacence_EffacerFermeLaFenetreModale()
        CoadjacencesChoro = {"", "TAUX [Q6]&", "DENS [Q6]&"}
        nCartesCoadjacencesChoro = 2
        Fform1.ToolStripMenuItem12.Visible = True
        Fform1.ToolStripMenuItem12.PerformClick()
        ' Erased and closed: the main window takes the hand again.
        Assert.Equal(0L, nCartesCoadjacencesChoro)
        Assert.False(Rennodex.My.MyProject.Forms.Form6.Visible)
        Assert.True(Fform1.Enabled)
    End Sub

    ' --- Calculator ---------------------------------------------------------------------------

    Private Shared Sub Calculer(ByVal Option_ As RadioButton, ByVal Cochees As Integer())
        InitialiserCalculateur()
        ' The option lists the variables; they are checked afterwards, as in the window.
        Option_.Checked = True
        For Each k In Cochees
            Fform2.CheckedListBox1.SetItemChecked(k, True)
        Next
        nNouvellesVariablesCalculateur = 0
        ExecuterCalculateur()
    End Sub

    <Fact>
    Public Sub Calculateur_PourcentagesAjoutesAuTableau()
        Table({"A", "B"}, {"TypeQuantité", "TypeQuantité"}, {New Double() {1, 3, 0}, New Double() {3, 1, 0}})
        Calculer(Fform2.RadioButton1, {0, 1})

        Assert.Equal(2L, nNouvellesVariablesCalculateur)
        Dim a As Integer = Variable("A_PCT")
        Assert.Equal("TypeRapport", TypeStat(a))
        Assert.Equal("A_PCT_R_", NomVarStat(a))
        Assert.True(NouvelleVariable(a))
        Assert.Equal(25.0, Val(TabloStat(1).ValeurStat(a)))
        Assert.Equal(75.0, Val(TabloStat(1).ValeurStat(Variable("B_PCT"))))
        ' The row whose total is 0 is left out of the calculation and gets the missing value.
        Assert.Equal(StringManquant, TabloStat(3).ValeurStat(a))
    End Sub

    <Fact>
    Public Sub Calculateur_TousLesIndicesDeSpecialisation()
        Table({"A", "B"}, {"TypeQuantité", "TypeQuantité"}, {New Double() {1, 2}, New Double() {1, 6}})
        Calculer(Fform2.RadioButton9, {0, 1})

        Assert.Equal(5L, nNouvellesVariablesCalculateur)
        ' Specialisation = 100 x sum of squared shares: (0.5² + 0.5²) and (0.25² + 0.75²).
        Dim s As Integer = Variable("A_SPE")
        Assert.Equal({50.0, 62.5}, {Val(TabloStat(1).ValeurStat(s)), Val(TabloStat(2).ValeurStat(s))})
        For Each Suffixe In {"_ISARD", "_EUCL", "_KHI2", "_ENTROPIE"}
            Assert.True(Variable("A" & Suffixe) > 0, Suffixe)
        Next
        Assert.True(Fform2.RadioButton9.Checked)
    End Sub

    ' --- Discretisations ----------------------------------------------------------------------

    ' Quantiles [Q6] in six classes, equal counts [EF], standard [ST] (odd counts only), Jenks,
    ' equal amplitude [AM].
    <Theory>
    <InlineData(1, "Q6", 6)>
    <InlineData(2, "EF", 4)>
    <InlineData(3, "ST", 5)>
    <InlineData(4, "JENKS", 4)>
    <InlineData(5, "AM", 4)>
    Public Sub Discretisation_ChaqueMethodeDonneDesBornesCroissantesQuiCouvrentLesValeurs(ByVal Methode As Integer, ByVal Nom As String, ByVal Classes As Integer)
        Dim Valeurs As Double() = {1, 2, 3, 4, 5, 6, 7, 8, 30, 31, 32, 33}
        Table({"V"}, {"TypeRapport"}, {Valeurs})
        NumCalquesAI = 1 : ReDim FondAI(1) : CalqueCarteSurface = 1
        TypeCarteEnCours = "Choro_VariableRapport"
        Nclas = Classes
        StatListerVariables()
        Fform1.ListBox1.SelectedIndex = 0
        TypeDiscret = Methode
        Effectifs = New Long(Nclas) {} : EffectifsHistogramme = New Long(Nclas) {}
        Moyennes = New Double(Nclas) {} : EcartTypes = New Double(Nclas) {}
        Minimas = New Double(Nclas) {} : Maximas = New Double(Nclas) {}
        Dim Erreur As Boolean = False
        Discret_Initialiser(1, Erreur)

        Assert.False(Erreur, Nom)
        For j As Integer = 1 To Nclas
            Assert.True(Born(j) >= Born(j - 1), Nom & " " & j)
        Next
        Assert.Equal(CLng(Valeurs.Length), Enumerable.Range(1, Nclas).Sum(Function(j) Effectifs(j)))
        If Methode = 5 Then Assert.Equal({1.0, 9.0, 17.0, 25.0, 33.0}, Born.Take(5).ToArray())
        ' Jenks puts the two groups of values in different classes.
        If Methode = 4 Then
            Dim Classe8, Classe30 As Integer
            AffecterClasse_2(Classe8, 8)
            AffecterClasse_2(Classe30, 30)
            Assert.True(Classe8 < Classe30, String.Join(" ", Born))
        End If
    End Sub

    <Fact>
    Public Sub IsolignesEnPostscript_TracentAussiLeDernierSegmentDeChaqueCourbe()
        Table({"TAUX"}, {"TypeRapport"}, {New Double() {1, 9}})
        NumVarSelectCouleur = 1
        Dim BornAvant = Born
        Born = {0.0, 5.0, 10.0}
        ' One curve of three points (index 0 holds the point count and the level).
        ListArrayX.Clear() : ListArrayY.Clear()
        ListArrayX.Add(New Double() {3, 20, 200, 200})
        ListArrayY.Add(New Double() {7, 20, 20, 200})
        Dim Fichier = IO.Path.Combine(Dossier, "isolignes.ai")
        Dim FluxAvant = FileStreamAI
        FileStreamAI = New IO.StreamWriter(Fichier)
        Try
            GetType(Postscript).GetMethod("C8_CourbesNiveauxPost", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        Finally
            FileStreamAI.Close()
            FileStreamAI = FluxAvant
            Born = BornAvant
            ListArrayX.Clear() : ListArrayY.Clear()
        End Try

        ' A path opened at the first point, then one segment to each of the two others.
        Dim Lignes = IO.File.ReadAllLines(Fichier)
        Assert.Single(Lignes, Function(l) l.EndsWith(" m"))
        Assert.Equal(2, Lignes.Count(Function(l) l.EndsWith(" l")))
    End Sub

    <Fact>
    Public Sub MatriceMGO_PreordonnerUneSeuleColonneGardeLaColonne()
        Table({"A", "B"}, {"TypeRapport", "TypeRapport"}, {New Double() {9, 1, 6, 2}, New Double() {5, 5, 5, 5}})
        If Rennodex.My.MyProject.Forms.FormMGO.Created Then Rennodex.My.MyProject.Forms.FormMGO.Close()
        ' B is constant, so the analysis leaves it out and the matrix has the one column A.
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Dim F As FormMGO = Rennodex.My.MyProject.Forms.FormMGO
        F.CheckBox1.Checked = False
        Assert.Equal(1L, NumVarMGO)
        F.Button8.PerformClick()
        Assert.Equal("A", IdenVariablesMGO(1))
        Assert.Equal({1.0, 2.0, 6.0, 9.0}, Enumerable.Range(1, 4).Select(Function(i) MatInitialeMGO(i, 1)).OrderBy(Function(v) v).ToArray())
        F.Close()
    End Sub

    <Fact>
    Public Sub MatriceMGO_EnregistrerDansUnDossierImpossible_LeDitEtRedemandeLeDossier()
        Table({"A", "B"}, {"TypeRapport", "TypeRapport"}, {New Double() {10, 20, 30, 40}, New Double() {40, 30, 20, 10}})
        If Rennodex.My.MyProject.Forms.FormMGO.Created Then Rennodex.My.MyProject.Forms.FormMGO.Close()
        Analyser(Fform1.ToolStripMenuItem13, {"A", "B"})
        Dim F As FormMGO = Rennodex.My.MyProject.Forms.FormMGO
        F.CheckBox1.Checked = False
        ' The folder chosen is a file, so no save folder can be made in it.
        DossierEnregistrerMGO = EcrireTexte("fichier", "x")
        F.Button13.PerformClick()
        Application.DoEvents()
        ' The failure is told once, and the next save asks for a folder again.
        Assert.Single(Messages)
        Assert.Equal("", DossierEnregistrerMGO)
        F.Close()
    End Sub

    <Fact>
    Public Sub ProfilsSelections_ValeurManquanteHorsDesEffectifs()
        Table({"A", "C"}, {"TypeQuantité", "TypeNominal"}, {New Double() {10, 0, 20, 30}, New Double() {1, 1, 2, 2}})
        TabloStat(2).ValeurStat(1) = StringManquant
        StatListerVariables()
        Fform1.ListBox1.SelectedItem = "C"
        Dim Arguments As Object() = {""}
        GetType(EXPLO).GetMethod("ExploProfilsSelections", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Arguments)
        ' A in class 1 is 10 alone, against 20 over the three values given (deviation 10 / sqrt(2/3)).
        Assert.Equal(-Math.Sqrt(1.5), ProfilsClasses(0, 1, 1), 9)
    End Sub

End Class
