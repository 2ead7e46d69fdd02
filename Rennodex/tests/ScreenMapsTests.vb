' Screen maps: each map type the main window offers, drawn by DistribuerCartes (bands by BandesTracerCarte)
' from a small AI base map and a text table that the program opens and joins itself.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ScreenMapsTests
    Inherits EssaiProgramme

    Public Sub New()
        YaExplo = False
        OKFichierGPKG = "NON"
        FichierCarteMacro = ""
    End Sub

    ' --- base map and table ---

    Private Shared Function Carre(x As Integer, y As Integer, cote As Integer) As String()
        Return {$"{x} {y} m", $"{x} {y + cote} L", $"{x + cote} {y + cote} L", $"{x + cote} {y} L", $"{x} {y} L", "f"}
    End Function

    ' Four communes in a 2 x 2 grid of 500 (A2 also has an island) and a town at the centre of each;
    ' or, for line maps, the communes and two roads named after the table rows L1 and L2 (a joined
    ' line layer leaves the other layers unjoined).
    Private Sub OuvrirFondEtStatistiques(Optional Routes As Boolean = False, Optional PopA4 As String = "-800", Optional TauxA4 As String = "4")
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For Each c In {Tuple.Create("A1", 1000, 1000), Tuple.Create("A3", 1000, 1500), Tuple.Create("A4", 1500, 1500)}
            Ai.AddRange(Carre(c.Item2, c.Item3, 500))
            Ai.Add($"/AdobeNoteAttribute ({c.Item1}) XT")
        Next
        Ai.Add("*u")
        Ai.AddRange(Carre(1500, 1000, 500))
        Ai.AddRange(Carre(2100, 1100, 100))
        Ai.Add("*U")
        Ai.Add("/AdobeNoteAttribute (A2) XT")
        Ai.Add("%AI5_EndLayer--")
        If Routes Then
            Ai.AddRange({"%AI5_BeginLayer", "(routes.L) Ln",
                         "1250 1250 m", "1750 1250 L", "S", "/AdobeNoteAttribute (L1) XT",
                         "1250 1250 m", "1250 1750 L", "1750 1750 L", "S", "/AdobeNoteAttribute (L2) XT", "%AI5_EndLayer--"})
        Else
            Ai.AddRange({"%AI5_BeginLayer", "(villes.P) Ln"})
            For Each v In {Tuple.Create("A1", 1250, 1250), Tuple.Create("A2", 1750, 1250), Tuple.Create("A3", 1250, 1750), Tuple.Create("A4", 1750, 1750)}
                Ai.Add($"{v.Item2} {v.Item3} m")
                Ai.Add($"/AdobeNoteAttribute ({v.Item1}) XT")
            Next
            Ai.Add("%AI5_EndLayer--")
        End If
        OuvrirFondEtTableau(Ai, {"Iden" & vbTab & "POP_Q_" & vbTab & "TAUX_R_" & vbTab & "TYPE_N_" & vbTab & "DENS_R_" & vbTab & "EMP_Q_",
                                  "A1" & vbTab & "1200" & vbTab & "2.5" & vbTab & "rural" & vbTab & "10" & vbTab & "600",
                                  "A2" & vbTab & "300" & vbTab & "0.5" & vbTab & "mixte" & vbTab & "40" & vbTab & "100",
                                  "A3" & vbTab & "5000" & vbTab & "1.25" & vbTab & "urbain" & vbTab & "20" & vbTab & "2500",
                                  "A4" & vbTab & PopA4 & vbTab & TauxA4 & vbTab & "rural" & vbTab & "30" & vbTab & "200",
                                  "L1" & vbTab & "40" & vbTab & "1.5" & vbTab & "mixte" & vbTab & "5" & vbTab & "4",
                                  "L2" & vbTab & "10" & vbTab & "3" & vbTab & "rural" & vbTab & "6" & vbTab & "1"})
    End Sub

    ' Base map and table opened as a macro's FOND and STATIS lines open them (what the open dialogs do,
    ' without dialogs), into fond.ai and stat.txt.
    Private Sub OuvrirFondEtTableau(Ai As List(Of String), Stat As IEnumerable(Of String))
        ExecuterLignesMacro("FOND=" & EcrireTexte("fond.ai", Ai.ToArray()), "STATIS=" & EcrireTexte("stat.txt", Stat.ToArray()))
        YaMacroEnCours = False
        AfficherTypesCartes()
    End Sub

    ' Pixel of the drawn map at the first screen point of unit u of layer k.
    Private Shared Function Pixel(k As Long, u As Long) As Color
        Dim p = FondAI(k).DataCalque(u).CoordEcran(1)
        Return CarteBitmap.GetPixel(CInt(p.X), CInt(p.Y))
    End Function

    Private Shared Function Rang(k As Long, Iden As String) As Long
        For u As Long = 1 To FondAI(k).NumUnitesCalqueAI
            If FondAI(k).DataCalque(u).Iden = Iden Then Return u
        Next
        Return 0
    End Function

    ' As the main window does: the variables are picked in ListBox1 (colour) and ListBox4
    ' (symbol), then the map-type button hands the type to DistribuerCartes.
    Private Sub Tracer(TypeCarte As String, Couleur As String, Cercle As String)
        If Couleur <> "" Then Fform1.ListBox1.SelectedItem = Couleur
        If Cercle <> "" Then Fform1.ListBox4.SelectedItem = Cercle
        NumVarSelectCouleur = If(Couleur = "", 0, Variable(Couleur))
        NumVarSelectCercle = If(Cercle = "", 0, Variable(Cercle))
        TypeCarteEnCours = TypeCarte
        DistribuerCartes("Ecran", 1)
    End Sub

    ' --- maps on screen: each map started from its control with the window's defaults ---

    <Fact>
    Public Sub Lissages_Button40_TracentMaillesEnClassesIsolignesEtLegende()
        OuvrirFondEtStatistiques()
        Fform1.RadioButton6.Checked = True    ' by triangulation
        Fform1.ListBox1.SelectedItem = "TAUX"

        Fform1.Button40.PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Classes = Enumerable.Range(1, CInt(nCellules)).Where(Function(k) MaillageElementDoitTracer(k)).Select(Function(k) MaillageElementClasse(k)).Distinct().ToList()
        Assert.True(Classes.Count > 1)
        Assert.All(Classes, Sub(c) Assert.InRange(c, 1L, CLng(Fform1.NumericUpDown5.Value)))
        Assert.NotEmpty(ListArrayX)           ' isolines
        Assert.True(Born(0) < Born(UBound(Born)))   ' the legend's bounds
    End Sub

    <Fact>
    Public Sub LissagesAST_TracentAussiLesIsolignesDeLaSurface()
        ' Nine towns (the four of the other maps are too few for the surfaces of order 2 to 4).
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(villes.P) Ln"}
        Dim Lignes As New List(Of String) From {"Iden" & vbTab & "TAUX_R_"}
        For k = 0 To 8
            Ai.AddRange({$"{1000 + 500 * (k Mod 3) + 37 * k Mod 90} {1000 + 500 * (k \ 3) + 53 * k Mod 90} m", $"/AdobeNoteAttribute (V{k}) XT"})
            Lignes.Add($"V{k}" & vbTab & (1 + k))
        Next
        Ai.Add("%AI5_EndLayer--")
        OuvrirFondEtTableau(Ai, Lignes)
        ListArrayX.Clear()
        Fform1.RadioButton8.Checked = True    ' trend surface
        Fform1.ListBox1.SelectedItem = "TAUX"

        Fform1.Button40.PerformClick()
        Fform1.RadioButton6.Checked = True

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(Enumerable.Range(1, CInt(nCellules)).Select(Function(k) MaillageElementClasse(k)).Distinct().Count() > 1)
        Assert.NotEmpty(ListArrayX)
    End Sub

    <Fact>
    Public Sub Huff_Button50_ListeLesNiveauxEtLaVariableEstimee()
        OuvrirFondEtStatistiques(PopA4:="800")
        Fform1.ListBox4.SelectedItem = "POP"
        Fform1.CheckBox33.Checked = True      ' keep the estimate as a variable

        Fform1.Button50.PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(RechercheResource("T0433"), Fform1.ComboBox3.Items(0))
        Assert.Contains("Huff Exp.2 POP", Fform1.ListBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub Huff_UnNiveauSansAucuneValeur_NAfficheAucuneCase()
        OuvrirFondEtStatistiques()
        YaFondEtStatsOuverts = False : FichierFond = "" : FichierStat = ""
        OuvrirFondEtTableau(File.ReadAllLines(Path.Combine(Dossier, "fond.ai")).ToList(),
                            {"Iden" & vbTab & "POP_Q_" & vbTab & "RANG_N_"}.Concat({"A1", "A2", "A3", "A4"}.Select(Function(a) a & vbTab & "100" & vbTab & "X")))
        Fform1.ListBox4.SelectedItem = "POP"
        Fform1.Button50.PerformClick()

        Fform1.ComboBox3.SelectedItem = "RANG"
        Dim Cases = Fform1.Panel30.Controls.Count
        Fform1.ComboBox3.SelectedIndex = 0

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(0, Cases)
    End Sub

    <Fact>
    Public Sub Perspective_Button59_DessineLaGrilleLisseeEnClasses()
        OuvrirFondEtStatistiques()
        Fform1.RadioButton6.Checked = True
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button40.PerformClick()

        Fform1.Button59.PerformClick()

        Assert.Equal("3D", TypeCarteEnCours)
        Dim Couleurs = Enumerable.Range(1, UBound(PinceauxChoro)).Select(Function(k) PinceauxChoro(k).Color.ToArgb()).ToList()
        Dim Facettes = 0
        For x = 0 To CarteBitmap.Width - 1 Step 4
            For y = 0 To CarteBitmap.Height - 1 Step 4
                If Couleurs.Contains(CarteBitmap.GetPixel(x, y).ToArgb()) Then Facettes += 1
            Next
        Next
        Assert.True(Facettes > 100)
    End Sub

    <Fact>
    Public Sub Bandes_Button96Et98_TracentDansLaFenetreEtLeurVersionEnRangs()
        OuvrirFondEtStatistiques()
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button96.PerformClick()
        Fform1.Panel57.Controls.OfType(Of CheckBox)().Last().Checked = True   ' DENS as well

        Fform1.Button98.PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Same(Fform1, Fform1.Panel60.Parent)
        Assert.True(Fform1.PictureBox32.Visible)
        ' A4 has the highest TAUX (class 2 of 2 by the median): its TAUX stripes (whole ones, off
        ' the outline) are all coloured.
        Using g = Graphics.FromImage(New Bitmap(1, 1))
            For Each p In PileUSBandes.Skip(1).Take(CInt(nUSBandes)).Where(Function(b) b.PileUSBandesIden = "A4" AndAlso b.PileUSBandesNumVar = 1)
                Dim r = p.PileUSBandesIntersect.GetBounds(g)
                If r.Width < 4 Then Continue For
                Assert.Equal(BrushesCouleur(1).Color.ToArgb(), CarteBitmap.GetPixel(CInt(r.X + r.Width / 2), CInt(r.Y + r.Height / 2)).ToArgb())
            Next
        End Using

        Fform1.RadioButton86.Checked = True   ' ranks
        Fform1.Button98.PerformClick()
        Fform1.RadioButton74.Checked = True

        ' A1: DENS (10) before TAUX (2.5).
        Assert.Equal({"2***", "1***"}, BandesNombreBandes.Single(Function(l) l.Iden = "A1").ValeurStat.Skip(1).Take(2))
    End Sub

    <Fact>
    Public Sub Bandes_EnRangs_LaDixiemeVariablePrendSaCouleur()
        ' Ten ratios; in A1 the tenth (V10) is the highest, so rank 1 is variable 10.
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For Each c In {Tuple.Create("A1", 1000, 1000), Tuple.Create("A2", 1500, 1000), Tuple.Create("A3", 1000, 1500), Tuple.Create("A4", 1500, 1500)}
            Ai.AddRange(Carre(c.Item2, c.Item3, 500))
            Ai.Add($"/AdobeNoteAttribute ({c.Item1}) XT")
        Next
        Ai.Add("%AI5_EndLayer--")
        Dim Noms = Enumerable.Range(1, 10).Select(Function(k) $"V{k:00}")
        OuvrirFondEtTableau(Ai, {"Iden" & vbTab & String.Join(vbTab, Noms.Select(Function(n) n & "_R_")),
                                 "A1" & vbTab & "1" & vbTab & "2" & vbTab & "3" & vbTab & "4" & vbTab & "5" & vbTab & "6" & vbTab & "7" & vbTab & "8" & vbTab & "9" & vbTab & "100",
                                 "A2" & vbTab & String.Join(vbTab, Enumerable.Range(1, 10)),
                                 "A3" & vbTab & String.Join(vbTab, Enumerable.Range(1, 10)),
                                 "A4" & vbTab & String.Join(vbTab, Enumerable.Range(1, 10))})
        Fform1.ListBox1.SelectedItem = "V01"
        Fform1.Button96.PerformClick()
        For Each c In Fform1.Panel57.Controls.OfType(Of CheckBox)()
            c.Checked = True
        Next
        Fform1.RadioButton86.Checked = True   ' ranks
        Fform1.NumericUpDown21.Value = 1      ' rank 1 only: every stripe shows the first variable
        Try
            Fform1.Button98.PerformClick()
        Finally
            Fform1.RadioButton74.Checked = True
        End Try

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("10***", BandesNombreBandes.Single(Function(l) l.Iden = "A1").ValeurStat(1))
        Dim Vues = 0
        Using g = Graphics.FromImage(New Bitmap(1, 1))
            For Each p In PileUSBandes.Skip(1).Take(CInt(nUSBandes)).Where(Function(b) b.PileUSBandesIden = "A1")
                Dim r = p.PileUSBandesIntersect.GetBounds(g)
                If r.Width < 4 Then Continue For
                Assert.Equal(BrushesCouleur(10).Color.ToArgb(), CarteBitmap.GetPixel(CInt(r.X + r.Width / 2), CInt(r.Y + r.Height / 2)).ToArgb())
                Vues += 1
            Next
        End Using
        Assert.True(Vues > 0)
    End Sub

    <Fact>
    Public Sub Localiser_LaRechercheCocheEtMarqueLUnite()
        OuvrirFondEtStatistiques()
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button5.PerformClick()
        Fform1.TextBox10.Focus()              ' the group fills its list and its colours
        Fform1.TextBox10.Text = "A3"

        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Fform1.TextBox10, {New KeyPressEventArgs(ChrW(13))})

        Assert.Equal({" | A3"}, Fform1.CheckedListBox2.CheckedItems.Cast(Of String)())
        Dim Ville = FondAI(CalqueCarteCercle).DataCalque(Rang(CalqueCarteCercle, "A3")).CoordEcran(1)
        Assert.Equal(Color.Blue.ToArgb(), CarteBitmap.GetPixel(CInt(Ville.X), CInt(Ville.Y) - 2).ToArgb())
    End Sub

    <Fact>
    Public Sub AffichageMultiple_UneMacroAvecCadresRemplitUnCadreParCarte()
        OuvrirFondEtStatistiques()

        ExecuterLignesMacro("FOND=" & Path.Combine(Dossier, "fond.ai"), "STATIS=" & Path.Combine(Dossier, "stat.txt"), "DISCRET=5",
                            "CADRE=1", "CHORO", "VARCOULEURS=TAUX", "ENREGISTRERCARTE=0",
                            "CADRE=2", "CHORO", "VARCOULEURS=DENS", "ENREGISTRERCARTE=0")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(YaAffichageMultiple)
        Assert.True(Fform1.Panel45.Visible)
        Assert.NotNull(Fform1.PictureBox19.Image)
        Assert.NotNull(Fform1.PictureBox20.Image)
        Assert.NotSame(Fform1.PictureBox19.Image, Fform1.PictureBox20.Image)
        ' The map is scaled to its frame: every commune lies inside it.
        Assert.All(CarteChoro.Skip(1), Sub(c) Assert.InRange(c.XmaxPolyEcran, 0, Fform1.PictureBox20.Width))
    End Sub

    <Fact>
    Public Sub Koroskop_LesClassesCocheesFontLaCarteDuCadre3()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5                       ' equal amplitude: A4 (4) alone in class 3
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button5.PerformClick()

        Fform1.ToolStripMenuItem20.PerformClick()
        Dim Koroskop = Rennodex.My.MyProject.Forms.Form11
        Dim Cases = Koroskop.Panel2.Controls.OfType(Of CheckBox)().ToList()
        Cases(2).Checked = True
        Koroskop.Hide()

        Assert.Equal(3, Cases.Count)
        Dim NumVar = Variable("KOROSKOP")
        Assert.Equal(CStr(Cases(2).Tag), TabloStat.Single(Function(l) l.Iden = "A4").ValeurStat(NumVar))
        Assert.Equal(StringManquant, TabloStat.Single(Function(l) l.Iden = "A2").ValeurStat(NumVar))
        Assert.NotNull(Fform1.PictureBox21.Image)
    End Sub

    <Fact>
    Public Sub LocalGlobal_CalculeLeRapportDeChaqueUniteAuRapportGlobal()
        OuvrirFondEtStatistiques(PopA4:="800")
        Fform1.ToolStripMenuItem17.PerformClick()
        Dim Fenetre = Rennodex.My.MyProject.Forms.Form5
        Fenetre.ListBox1.SelectedItem = "POP"   ' numerator
        Fenetre.ListBox2.SelectedItem = "EMP"   ' denominator

        Fenetre.Button1.PerformClick()

        ' A1: 1200 / 600 = 2 against 7300 / 3400 for the whole map.
        Dim NumVar = Variable("POP/EMP local/global")
        Assert.Contains("POP/EMP local/global", Fform1.ListBox1.Items.Cast(Of String)())
        Assert.Equal(100 * 2 / (7300 / 3400), Val(TabloStat.Single(Function(l) l.Iden = "A1").ValeurStat(NumVar)), 3)
    End Sub

    <Fact>
    Public Sub ListBox4_UnTableauSansLignesRendLeChoixDePlusieursVariables()
        Fform1.ListBox4.SelectionMode = SelectionMode.One   ' as a links table leaves it

        OuvrirFondEtStatistiques()

        Assert.Equal(SelectionMode.MultiExtended, Fform1.ListBox4.SelectionMode)
    End Sub

    ' --- one test a map type ---

    <Fact>
    Public Sub ChoroplethRapport_ColorieChaqueCommuneSelonSaClasse()
        OuvrirFondEtStatistiques()
        ' Three classes of equal amplitude (with 5 values or fewer, quantiles fall back to it with
        ' a warning).
        Nclas = 3
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True      ' show the choropleth
        Fform1.RadioButton33.Checked = True   ' blue colour range

        Tracer("Choro_VariableRapport", "TAUX", "")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal({"A1", "A3", "A4", "A2", "A2"}.OrderBy(Function(s) s), CarteChoro.Skip(1).Select(Function(c) c.IdenChoro).OrderBy(Function(s) s))
        For Each c In CarteChoro.Skip(1)
            Assert.InRange(c.ClasseStatCouleur, 1, Nclas)
            ' The commune is filled with the brush of its class.
            Dim Centre As New PointF((c.XminPolyEcran + c.XmaxPolyEcran) / 2, (c.YminPolyEcran + c.YmaxPolyEcran) / 2)
            Assert.Equal(PinceauxChoro(CInt(c.ClasseStatCouleur)).Color.ToArgb(), CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb())
        Next
        ' The lowest ratio (A2, 0.5) and the highest (A4, 4) fall in the first and last class.
        Assert.Equal(1.0, CarteChoro.Skip(1).First(Function(c) c.IdenChoro = "A2").ClasseStatCouleur)
        Assert.Equal(CDbl(Nclas), CarteChoro.Skip(1).First(Function(c) c.IdenChoro = "A4").ClasseStatCouleur)
    End Sub

    <Fact>
    Public Sub ChoroplethNominale_DonneAChaqueModaliteSaCouleur()
        OuvrirFondEtStatistiques()

        Tracer("Choro_VariableNominale", "TYPE", "")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(5, UBound(CarteChoro))
        For Each c In CarteChoro.Skip(1)
            ' The class is the rank of the commune's modality, and the commune is filled with it.
            Assert.Equal(c.ValeurModalChoro, Modalites(CInt(c.ClasseStatCouleur)))
            Dim Centre As New PointF((c.XminPolyEcran + c.XmaxPolyEcran) / 2, (c.YminPolyEcran + c.YmaxPolyEcran) / 2)
            Assert.Equal(PinceauxChoro(CInt(c.ClasseStatCouleur)).Color.ToArgb(), CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb())
        Next
        Assert.Equal(CarteChoro(1).ClasseStatCouleur, CarteChoro.Skip(1).First(Function(c) c.IdenChoro = "A4").ClasseStatCouleur)
    End Sub

    <Fact>
    Public Sub ChoroplethNominale_UneModaliteDePlusQueLaCartePrecedenteGardeSaCouleur()
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For Each c In {Tuple.Create("A1", 1000, 1000), Tuple.Create("A2", 1500, 1000), Tuple.Create("A3", 1000, 1500), Tuple.Create("A4", 1500, 1500)}
            Ai.AddRange(Carre(c.Item2, c.Item3, 500))
            Ai.Add($"/AdobeNoteAttribute ({c.Item1}) XT")
        Next
        Ai.Add("%AI5_EndLayer--")
        OuvrirFondEtTableau(Ai, {"Iden" & vbTab & "DEUX_N_" & vbTab & "TROIS_N_",
                                 "A1" & vbTab & "a" & vbTab & "p", "A2" & vbTab & "b" & vbTab & "q",
                                 "A3" & vbTab & "a" & vbTab & "r", "A4" & vbTab & "b" & vbTab & "p"})
        Tracer("Choro_VariableNominale", "DEUX", "")   ' two rows of modality colours

        Tracer("Choro_VariableNominale", "TROIS", "")  ' the third row is new

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Lignes = Fform1.Panel1.Controls.OfType(Of Label)().ToList()
        Assert.Equal(3, Lignes.Count)
        ' The new row takes a colour of its own, not the panel's (an empty colour), which the map
        ' would then use for r.
        Assert.NotEqual(Fform1.Panel1.BackColor.ToArgb(), Lignes(2).BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub ChoroplethNominale_LaMemeCouleurChoisiePourDeuxModalites()
        OuvrirFondEtStatistiques()
        Tracer("Choro_VariableNominale", "TYPE", "")
        Dim Bouton = Function(k As Integer) Fform1.Panel1.Controls.OfType(Of Button)()(k)   ' the redraw rebuilds them
        Dim Rouge = Fform1.Panel2.Controls.OfType(Of RadioButton)().First(Function(r) r.BackColor.ToArgb() = Color.Red.ToArgb())

        Try
            Bouton(0).PerformClick()
            Rouge.PerformClick()
            Bouton(1).PerformClick()
            Rouge.PerformClick()              ' the colour already checked

            Assert.Equal(Color.Red.ToArgb(), Bouton(1).BackColor.ToArgb())
        Finally
            Fform1.Panel1.Controls.Clear()    ' the next nominal map starts from the list's colours
        End Try
    End Sub

    <Fact>
    Public Sub Cercles_TracentUnCercleParVilleDeRayonCroissantAvecLaValeur()
        OuvrirFondEtStatistiques()

        Tracer("Cercles", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Cercles = CarteEnCercles.Skip(1).ToDictionary(Function(c) c.IdenCercle)
        Assert.Equal({"A1", "A2", "A3", "A4"}, Cercles.Keys.OrderBy(Function(k) k))
        ' Areas are proportional to the absolute values: 5000 (A3) > 1200 (A1) > 800 (A4) > 300 (A2).
        Assert.True(Cercles("A3").RayonCercleEcran > Cercles("A1").RayonCercleEcran)
        Assert.True(Cercles("A1").RayonCercleEcran > Cercles("A4").RayonCercleEcran)
        Assert.True(Cercles("A4").RayonCercleEcran > Cercles("A2").RayonCercleEcran)
        Assert.Equal(Math.Sqrt(5000 / 1200.0), Cercles("A3").RayonCercleEcran / Cercles("A1").RayonCercleEcran, 1)
        ' A4 is negative: the legend is told that both signs are present.
        Assert.False(Cercles("A4").ValeurStatPositive)
        Assert.Equal(3L, Negatif_Positif_Cercles)
        Assert.NotEqual(Color.White.ToArgb(), Pixel(CalqueCarteCercle, Rang(CalqueCarteCercle, "A3")).ToArgb())
    End Sub

    <Fact>
    Public Sub Cercles_EnDegrade_OntLeCentreBlanc()
        OuvrirFondEtStatistiques()
        Fform1.RadioButton52.Checked = True   ' shaded circles

        Tracer("Cercles", "", "POP")
        Fform1.RadioButton52.Checked = False

        Dim A3 = CarteEnCercles.Skip(1).Single(Function(c) c.IdenCercle = "A3")
        Dim Centre = CarteBitmap.GetPixel(CInt(A3.CoordCercleEcran.X), CInt(A3.CoordCercleEcran.Y))
        Assert.True(Centre.R > 240 And Centre.G > 240 And Centre.B > 240, Centre.ToString())
    End Sub

    <Fact>
    Public Sub ChoroplethPlusCercles_TraceLesDeuxCouches()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True
        Fform1.RadioButton33.Checked = True

        Tracer("Choro+Cercles", "TAUX", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(5, UBound(CarteChoro))
        Assert.All(CarteChoro.Skip(1), Sub(c) Assert.InRange(c.ClasseStatCouleur, 1, 3))
        Assert.Equal(4, UBound(CarteEnCercles))
        Assert.All(CarteEnCercles.Skip(1), Sub(c) Assert.True(c.RayonCercleEcran > 0))
    End Sub

    <Fact>
    Public Sub CerclesColores_ColorieChaqueCercleSelonLaClasseDeSaVille()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Fform1.RadioButton33.Checked = True

        Tracer("CerclesColores", "TAUX", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Cercles = CarteEnCercles.Skip(1).ToDictionary(Function(c) c.IdenCercle)
        Assert.Equal(1.0, Cercles("A2").ClasseStatCouleur)
        Assert.Equal(3.0, Cercles("A4").ClasseStatCouleur)
        For Each c In Cercles.Values
            Assert.Equal(PinceauxChoro(CInt(c.ClasseStatCouleur)).Color, c.CouleurDisque)
        Next
    End Sub

    <Fact>
    Public Sub Nuages_SemeDesPointsProportionnelsALaValeurDansChaqueCommune()
        OuvrirFondEtStatistiques()
        Fform1.TextBox1.Text = "73"   ' points in all
        Fform1.TextBox2.Text = "0"    ' no value per point: the sum over the points

        Tracer("Nuages", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' |1200| + |300| + |5000| + |-800| = 7300, so one point stands for 100.
        Assert.Equal(7300.0, Val(Fform1.Label19.Text))
        Assert.Equal(100.0, ValeurPoint)
        Dim Points = CarteChoro.Skip(1).GroupBy(Function(c) c.IdenChoro).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
        Assert.Equal(50L, Points("A3").Single().NumPointsNuages)
        Assert.Equal(12L, Points("A1").Single().NumPointsNuages)
        ' A2's 3 points are shared between its two polygons (2 each, rounded up from 1.5).
        Assert.All(Points("A2"), Sub(c) Assert.Equal(2.0, c.NumSegment))
        Assert.All(Points("A2"), Sub(c) Assert.Equal(2L, c.NumPointsNuages))
        Assert.Equal(2L, Points("A4").Single().ValeurStatNuagesPositive)
        Assert.Equal(1L, Points("A3").Single().ValeurStatNuagesPositive)
    End Sub

    <Fact>
    Public Sub NuagesColores_ColorieLesPointsSelonLaClasseDeLaCommune()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Fform1.RadioButton33.Checked = True
        Fform1.TextBox1.Text = "73"
        Fform1.TextBox2.Text = "0"

        Tracer("NuagesColores", "TAUX", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim A3 = CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = "A3")
        Assert.Equal(50L, A3.NumPointsNuages)
        Assert.Equal(PinceauxChoro(CInt(A3.ClasseStatCouleur)).Color.ToArgb(), A3.CouleurPointNuages.ToArgb())
    End Sub

    <Fact>
    Public Sub Lignes_DonnentAChaqueRouteUneEpaisseurSelonSaValeur()
        OuvrirFondEtStatistiques(Routes:=True)

        Tracer("Lignes", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Lignes = CarteEnLignes.Skip(1).Take(2).ToDictionary(Function(l) l.IdenLigne)
        Assert.Equal(40.0, Lignes("L1").ValeurStatLigneSignee)
        Assert.True(Lignes("L1").EpaisseurLigneEcran > Lignes("L2").EpaisseurLigneEcran)
        Assert.Equal(3L, Lignes("L2").NumCoordAI)
    End Sub

    <Fact>
    Public Sub Lignes_UneSeuleRouteRenseignee_EstTraceeAvecSaLegende()
        OuvrirFondEtStatistiques(Routes:=True)
        YaFondEtStatsOuverts = False : FichierFond = "" : FichierStat = ""
        OuvrirFondEtTableau(File.ReadAllLines(Path.Combine(Dossier, "fond.ai")).ToList(), {"Iden" & vbTab & "POP_Q_", "L1" & vbTab & "40", "L2" & vbTab & "X"})

        Tracer("Lignes", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("L1", CarteEnLignes(1).IdenLigne)
        Assert.True(CarteEnLignes(1).EpaisseurLigneEcran > 0)
    End Sub

    <Fact>
    Public Sub LignesColorees_ColorientChaqueRouteSelonSaClasse()
        OuvrirFondEtStatistiques(Routes:=True)
        Nclas = 2
        TypeDiscret = 5
        Fform1.RadioButton33.Checked = True

        Tracer("LignesColorees", "TAUX", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Lignes = CarteEnLignes.Skip(1).Take(2).ToDictionary(Function(l) l.IdenLigne)
        Assert.Equal(1.0, Lignes("L1").ClasseStatCouleur)
        Assert.Equal(2.0, Lignes("L2").ClasseStatCouleur)
    End Sub

    <Fact>
    Public Sub Lissages_TracentLaSurfaceInterpoleeEnClasses()
        OuvrirFondEtStatistiques()
        Fform1.GroupBox38.Enabled = False     ' classes by number, not by typed bounds
        Fform1.NumericUpDown5.Value = 4       ' four classes
        Fform1.RadioButton22.Checked = True   ' blue smoothing range
        Fform1.RadioButton6.Checked = True    ' by triangulation
        Fform1.CheckBox39.Checked = True      ' draw the cells
        Fform1.NumericUpDown6.Value = 20      ' grid cells
        Fform1.NumericUpDown7.Value = 1       ' one triangulation pass

        Tracer("Lissages", "TAUX", "")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(nCellules > 0)
        ' Every drawn cell carries a class and is filled with its colour from the blue range.
        Dim Dessinees = Enumerable.Range(1, CInt(nCellules)).Where(Function(k) MaillageElementDoitTracer(k)).ToList()
        Assert.NotEmpty(Dessinees)
        Assert.All(Dessinees, Sub(k) Assert.InRange(MaillageElementClasse(k), 1L, 4L))
        Dim Cellule = MaillageElement(Dessinees(Dessinees.Count \ 2))
        Dim Classe = MaillageElementClasse(Dessinees(Dessinees.Count \ 2))
        Assert.Equal(PinceauxChoro(CInt(Classe)).Color.ToArgb(), CarteBitmap.GetPixel(Cellule.X + Cellule.Width \ 2, Cellule.Y + Cellule.Height \ 2).ToArgb())
        Assert.Equal(Color.FromArgb(CouleurLissage_R(4, 1), CouleurLissage_G(4, 1), CouleurLissage_B(4, 1)).ToArgb(), PinceauxChoro(1).Color.ToArgb())
    End Sub

    <Fact>
    Public Sub Isolignes_TracentAussiLeDernierSegmentDeChaqueCourbe()
        OuvrirFondEtStatistiques()
        Fform1.NumericUpDown5.Value = 4
        Tracer("Lissages", "TAUX", "")
        ' One curve of three points (index 0 holds the point count and the level), on a blank map.
        ListArrayX.Clear() : ListArrayY.Clear()
        ListArrayX.Add(New Double() {3, 20, 200, 200})
        ListArrayY.Add(New Double() {Born(1), 20, 20, 200})
        AffichageCarte.Clear(Color.White)
        Fform1.CheckBox8.Checked = False

        GetType(TRACER_LISSAGES_NIVEAUX_HUFF).GetMethod("C8_CourbesNiveaux", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)

        Assert.NotEqual(Color.White.ToArgb(), CarteBitmap.GetPixel(110, 20).ToArgb())
        Assert.NotEqual(Color.White.ToArgb(), CarteBitmap.GetPixel(200, 110).ToArgb())
    End Sub

    <Fact>
    Public Sub Isolignes_UneCourbeVersLesXEtLesYDecroissantsGardeSesPointsIntermediaires()
        ' One level curve going back on both axes: a diagonal (300,300)-(200,200), then a
        ' horizontal segment to (20,200) and a vertical one to (20,20), with a point every 10.
        Dim Xs = {300.0, 200.0, 20.0, 20.0}, Ys = {300.0, 200.0, 200.0, 20.0}
        Dim Courbe As New Terrain14.PointList With {.Elevation = 1}
        For k = 0 To 3
            Courbe.AddVertex(Xs(k), Ys(k), 0.0)
        Next
        Dim Niveaux As New Collection
        Niveaux.Add(Courbe)
        ListArrayX.Clear() : ListArrayY.Clear()

        GetType(TRACER_LISSAGES_NIVEAUX_HUFF).GetMethod("NiveauxPointsIntermediaires", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {1, Niveaux, ListArrayX, ListArrayY, 10.0})

        Dim X As Double() = ListArrayX(0), Y As Double() = ListArrayY(0)
        Dim Points = Enumerable.Range(1, CInt(X(0))).Select(Function(k) New PointF(X(k), Y(k))).ToList()
        Assert.Contains(New PointF(250, 250), Points)
        Assert.Contains(New PointF(110, 200), Points)
        Assert.Contains(New PointF(20, 110), Points)

        ' A step under 0.05 too: (20,21)-(20,20) every 1/32 keeps its points down to 20.125.
        Dim Court As New Terrain14.PointList With {.Elevation = 1}
        Court.AddVertex(20.0, 21.0, 0.0) : Court.AddVertex(20.0, 20.0, 0.0)
        Niveaux.Add(Court)
        GetType(TRACER_LISSAGES_NIVEAUX_HUFF).GetMethod("NiveauxPointsIntermediaires", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {2, Niveaux, ListArrayX, ListArrayY, 1 / 32})
        Assert.Contains(20.125, DirectCast(ListArrayY(1), Double()))
    End Sub

    <Fact>
    Public Sub Huff_UnNiveauEnChiffresGardeSonTexte_EtSesCentres()
        ' Levels written "01" and "02", both ticked: the boxes read as the table does, and every
        ' town stays a centre of the map.
        OuvrirFondEtStatistiques()
        YaFondEtStatsOuverts = False : FichierFond = "" : FichierStat = ""
        OuvrirFondEtTableau(File.ReadAllLines(Path.Combine(Dossier, "fond.ai")).ToList(),
                            {"Iden" & vbTab & "POP_Q_" & vbTab & "RANG_N_", "A1" & vbTab & "100" & vbTab & "01", "A2" & vbTab & "300" & vbTab & "02", "A3" & vbTab & "200" & vbTab & "01", "A4" & vbTab & "400" & vbTab & "02"})
        Fform1.ListBox4.SelectedItem = "POP"
        Fform1.Button50.PerformClick()

        Fform1.ComboBox3.SelectedItem = "RANG"
        Tracer("Huff", "", "POP")
        Dim Cases = Fform1.Panel30.Controls.Cast(Of Control)().Select(Function(c) c.Text).ToList()
        Fform1.ComboBox3.SelectedIndex = 0

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal({"01", "02"}, Cases)
        Assert.Equal(4, UBound(CarteEnCercles))
    End Sub

    <Fact>
    Public Sub Huff_AjouteLaVariableEstimeeDesZonesDInfluence_QuUnNouveauTraceReprend()
        OuvrirFondEtStatistiques()
        ' The Huff panel: no hierarchy level (first entry), then the variables; exponent 2.
        Fform1.ComboBox3.Items.Clear()
        Fform1.ComboBox3.Items.Add(RechercheResource("T0433"))
        C9g_HuffListerVariablesNiveauxHierarchiques()
        Fform1.ComboBox3.SelectedIndex = 0
        Fform1.ComboBox2.Text = "2"
        Fform1.NumericUpDown10.Value = 20   ' Huff grid

        Fform1.CheckBox33.Checked = True    ' keep the estimate as a variable

        Tracer("Huff", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim NumHuff = Array.FindIndex(NomVarStatSansType, Function(n) n IsNot Nothing AndAlso n.StartsWith("Huff Exp."))
        Assert.True(NumHuff > 0)
        Assert.All(TabloStat.Skip(1).Take(CInt(NumLignesFichierStat)), Sub(l) Assert.NotEqual(StringManquant, l.ValeurStat(NumHuff)))

        ' Drawn again, the map fills the same variable rather than adding one.
        Dim Variables = NumVarStat
        Fform1.CheckBox33.Checked = True
        Tracer("Huff", "", "POP")

        Assert.Equal(Variables, NumVarStat)
        ' A probability: the share of the strongest centre at each town.
        Assert.All(FondAI(CalqueCarteCercle).DataCalque.Skip(1), Sub(u) Assert.InRange(Val(u.Stat.ValeurStat(NumVarStat)), 0.0, 1.0))
    End Sub

    <Fact>
    Public Sub Huff_EstimeChaqueVilleDUneCarte4x3_ADeuxTaillesDeFenetre()
        ' Twelve touching squares, 4 x 3, and a town at every corner, side middle and centre of them.
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(carres.S) Ln"}
        For k = 0 To 11
            Ai.AddRange(Carre(1000 + 500 * (k Mod 4), 1000 + 500 * (k \ 4), 500))
            Ai.Add($"/AdobeNoteAttribute (C{k}) XT")
        Next
        Ai.AddRange({"%AI5_EndLayer--", "%AI5_BeginLayer", "(villes.P) Ln"})
        Dim Lignes As New List(Of String) From {"Iden" & vbTab & "POP_Q_"}
        For k = 0 To 62
            Ai.AddRange({$"{1000 + 250 * (k Mod 9)} {1000 + 250 * (k \ 9)} m", $"/AdobeNoteAttribute (V{k}) XT"})
            Lignes.Add($"V{k}" & vbTab & (100 + k))
        Next
        Ai.Add("%AI5_EndLayer--")
        OuvrirFondEtTableau(Ai, Lignes)
        Fform1.ComboBox3.Items.Clear()
        Fform1.ComboBox3.Items.Add(RechercheResource("T0433"))
        Fform1.ComboBox3.SelectedIndex = 0
        Fform1.ComboBox2.Text = "2"
        Fform1.NumericUpDown10.Value = 30
        Dim Etat = Fform1.WindowState, Taille = Fform1.Size
        Try
            ' Maps drawn at 802 x 602 and 602 x 571.
            For Each T In {New Size(1604, 731), New Size(1204, 700)}
                Fform1.WindowState = FormWindowState.Normal
                Fform1.Size = T
                AI_CalculCoordEcran()
                Fform1.CheckBox33.Checked = True
                Tracer("Huff", "", "POP")

                Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
                Assert.All(FondAI(CalqueCarteCercle).DataCalque.Skip(1), Sub(u) Assert.True(Val(u.Stat.ValeurStat(NumVarStat)) > 0, u.Iden & " at " & T.ToString()))
            Next
        Finally
            Fform1.Size = Taille
            Fform1.WindowState = Etat
        End Try
    End Sub

    <Fact>
    Public Sub Bandes_CoupentLesCommunesEnBandesColoreesParVariable()
        OuvrirFondEtStatistiques()
        BandesAfficherInterface()
        Fform1.NumericUpDown18.Value = 4      ' stripe width
        Fform1.NumericUpDown20.Value = 2      ' stripes per variable
        Fform1.NumericUpDown19.Value = 1      ' zoom
        Fform1.RadioButton74.Checked = True   ' median bounds
        For Each Case_ In Fform1.Panel57.Controls.OfType(Of CheckBox)()   ' every listed ratio
            Case_.Checked = True
        Next
        ' The bands panel acts only while it is on screen: it is shown in a window of its own.
        Dim Parent = Fform1.Panel56.Parent
        Using Hote As New Form
            Hote.Controls.Add(Fform1.Panel56)
            Hote.Show()
            Fform1.Panel56.Show()
            Try
                BandesTracerCarte()
            Finally
                Parent.Controls.Add(Fform1.Panel56)
            End Try
        End Using

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("Bandes", TypeCarteEnCours)
        ' Every piece lies in one commune.
        Assert.True(nUSBandes > 0)
        Dim Pieces = PileUSBandes.Skip(1).Take(CInt(nUSBandes)).ToList()
        Assert.All(Pieces, Sub(p) Assert.Contains(p.PileUSBandesIden, {"A1", "A2", "A3", "A4"}))
        Assert.Equal(2L, BandesNvarGrille)   ' TAUX and DENS
        ' Stripes follow one another in modules of 2 variables x 2 stripes: the stripe under a
        ' piece gives its variable and its number in the variable's block.
        Using g = Graphics.FromImage(New Bitmap(1, 1))
            Dim Gauche = Pieces.Min(Function(p) p.PileUSBandesIntersect.GetBounds(g).Left)   ' left edge of the map
            For Each p In Pieces
                Dim Bande = CLng(Math.Floor((p.PileUSBandesIntersect.GetBounds(g).Left + 0.5 - Gauche) / 4))
                Assert.Equal((Bande Mod 4) \ 2 + 1, p.PileUSBandesNumVar)
                Assert.Equal(Bande Mod 2 + 1, p.PileUSBandesNumBande)
            Next
        End Using
        ' A1 is cut into as many 4-pixel stripes as its screen width holds (plus the partial ones).
        Dim Xs = FondAI(CalqueCarteSurface).DataCalque(Rang(CalqueCarteSurface, "A1")).CoordEcran.Skip(1).Select(Function(p) p.X)
        Dim Largeur = Xs.Max() - Xs.Min()
        Assert.InRange(Pieces.Where(Function(p) p.PileUSBandesIden = "A1").Count(), CInt(Math.Floor(Largeur / 4)), CInt(Math.Ceiling(Largeur / 4)) + 1)
    End Sub
    <Fact>
    Public Sub CerclesMultiples_PartagentChaqueCercleEntreLesVariables()
        OuvrirFondEtStatistiques(PopA4:="800")
        ' A line map leaves ListBox4 single-choice; a fresh window allows several.
        Fform1.ListBox4.SelectionMode = SelectionMode.MultiExtended
        Fform1.ListBox4.ClearSelected()
        Fform1.ListBox4.SelectedItems.Add("POP")
        Fform1.ListBox4.SelectedItems.Add("EMP")

        Tracer("CerclesMultiples", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(2L, nVarEnCerclesMultiples)
        Dim A3 = CarteEnCerclesMultiples.Skip(1).Single(Function(c) c.IdenCercle = "A3")
        Assert.Equal(7500.0, A3.EffectifTotal)
        Assert.Equal({5000.0, 2500.0}, A3.ValeurStatCercle.Skip(1).Take(2))
    End Sub

    <Fact>
    Public Sub CerclesMultiples_UneValeurNulleNEmpechePasDeLireLesSuivantes()
        OuvrirFondEtStatistiques(PopA4:="0")
        Fform1.ListBox4.SelectionMode = SelectionMode.MultiExtended
        Fform1.ListBox4.ClearSelected()
        Fform1.ListBox4.SelectedItems.Add("POP")
        Fform1.ListBox4.SelectedItems.Add("EMP")

        Tracer("CerclesMultiples", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' A4 has no POP but 200 EMP.
        Dim A4 = CarteEnCerclesMultiples.Skip(1).Single(Function(c) c.IdenCercle = "A4")
        Assert.Equal({0.0, 200.0}, A4.ValeurStatCercle.Skip(1).Take(2))
        Assert.Equal(200.0, A4.EffectifTotal)
    End Sub

    ' The macro the drawing recorded (Fichier > Enregistrer la macro), run on a fresh start as
    ' Fichier > Exécuter une macro runs it, draws the same map again.
    <Fact>
    Public Sub EnregistrerCMD_LaMacroDUneCarteChoroPlusCerclesLaRetraceAuDemarrage()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Tracer("Choro+Cercles", "TAUX", "POP")
        Dim Macro = Path.Combine(Dossier, "macro enregistrée.txt")
        MACRO_ENREGISTRER.EnregistrerCMD(Macro)

        YaFondEtStatsOuverts = False
        FichierFond = ""
        FichierStat = ""
        TypeCarteEnCours = ""
        Nclas = 6
        TypeDiscret = 1
        FichierMacro = Macro
        InclureMacro()
        ExecuterMacro()

        ' The one box is the quantile warning of the first drawing: the map is drawn from its
        ' VARCOULEURS line, before DISCRET, with the [Q6] the run starts from (4 units).
        Assert.True(Messages.Count = 1, String.Join(vbLf, Messages))
        Assert.Equal("Choro+Cercles", TypeCarteEnCours)
        Assert.Equal({"TAUX", "POP"}, {Fform1.ListBox1.SelectedItem, Fform1.ListBox4.SelectedItem})
        Assert.Equal({3L, 5L}, {Nclas, TypeDiscret})
        Assert.Equal(5, UBound(CarteChoro))
        Assert.Equal(4, UBound(CarteEnCercles))
    End Sub

    ' --- rules and branches the maps rest on ---

    <Fact>
    Public Sub ChoroplethRapport_UneValeurManquanteVaEnClasse0()
        OuvrirFondEtStatistiques(TauxA4:="")
        Nclas = 3
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True
        Fform1.RadioButton33.Checked = True

        Tracer("Choro_VariableRapport", "TAUX", "")

        Dim A4 = CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = "A4")
        Assert.Equal(Val(StringManquant), A4.ValeurStatChoro)
        Assert.Equal(0.0, A4.ClasseStatCouleur)
        Dim Centre As New PointF((A4.XminPolyEcran + A4.XmaxPolyEcran) / 2, (A4.YminPolyEcran + A4.YmaxPolyEcran) / 2)
        Assert.Equal(PinceauxChoro(0).Color.ToArgb(), CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb())
        Assert.All(CarteChoro.Skip(1).Where(Function(c) c.IdenChoro <> "A4"), Sub(c) Assert.InRange(c.ClasseStatCouleur, 1, 3))
    End Sub

    <Fact>
    Public Sub Cercles_SansValeurNegative_LaLegendeNeMontreQueLesPositives()
        OuvrirFondEtStatistiques(PopA4:="800")

        Tracer("Cercles", "", "POP")

        ' 1: positive values only (3 when both signs are present, as in the test above).
        Assert.Equal(1L, Negatif_Positif_Cercles)
    End Sub

    <Fact>
    Public Sub Cercles_UneValeurManquanteNeDonnePasDeCercle()
        OuvrirFondEtStatistiques(PopA4:="")

        Tracer("Cercles", "", "POP")

        Assert.Equal({"A1", "A2", "A3"}, CarteEnCercles.Skip(1).Select(Function(c) c.IdenCercle).OrderBy(Function(k) k))
    End Sub

    <Fact>
    Public Sub Cercles_DesValeursToutesNullesNeDonnentPasDeCercle()
        ' A1 to A3 are 0 and A4 is missing: no circle has a size.
        OuvrirFondEtTableau(New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(villes.P) Ln",
                                                      "1250 1250 m", "/AdobeNoteAttribute (A1) XT", "1750 1250 m", "/AdobeNoteAttribute (A2) XT",
                                                      "1250 1750 m", "/AdobeNoteAttribute (A3) XT", "1750 1750 m", "/AdobeNoteAttribute (A4) XT", "%AI5_EndLayer--"},
                            {"Iden" & vbTab & "POP_Q_", "A1" & vbTab & "0", "A2" & vbTab & "0", "A3" & vbTab & "0", "A4" & vbTab & ""})

        Tracer("Cercles", "", "POP")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.All(CarteEnCercles.Skip(1), Sub(c) Assert.Equal(0.0, c.RayonCercleEcran))
    End Sub

    <Fact>
    Public Sub GammeOlive_VaDuClairAuFonceEtSInverse()
        OuvrirFondEtStatistiques()
        Fform1.ListBox1.SelectedItem = "TAUX"
        TypeCarteEnCours = "Choro_VariableRapport"
        Nclas = 4
        Fform1.RadioButton28.Checked = True   ' olive range
        Fform1.CheckBox1.Checked = False
        Dim Gamme(0, 0) As Integer

        SelectionnerGammeCouleur(Gamme)

        ' The four classes run from the lightest to the darkest of the 20 olive colours.
        Dim Clarte = Function(k As Integer) Gamme(k, 1) + Gamme(k, 2) + Gamme(k, 3)
        Assert.True(Clarte(1) > Clarte(2) AndAlso Clarte(2) > Clarte(3) AndAlso Clarte(3) > Clarte(4))
        Assert.Equal({CouleurLissage_R(20, 1), CouleurLissage_G(20, 1), CouleurLissage_B(20, 1)}, {Gamme(1, 1), Gamme(1, 2), Gamme(1, 3)})
        Assert.Equal({CouleurLissage_R(20, 20), CouleurLissage_G(20, 20), CouleurLissage_B(20, 20)}, {Gamme(4, 1), Gamme(4, 2), Gamme(4, 3)})
        Dim Fonce = {Gamme(4, 1), Gamme(4, 2), Gamme(4, 3)}

        Fform1.CheckBox1.Checked = True       ' invert the colours
        SelectionnerGammeCouleur(Gamme)
        Fform1.CheckBox1.Checked = False
        Fform1.RadioButton28.Checked = False

        Assert.Equal(Fonce, {Gamme(1, 1), Gamme(1, 2), Gamme(1, 3)})
    End Sub

    <Fact>
    Public Sub GammeVertRouge_VingtClassesToutesChaudesVontDuJauneAuRougeFonce()
        ' The smoothing count of 20 classes, none below the bound: 20 warm classes.
        Dim Avant = (Fform1.GroupBox38.Enabled, Fform1.NumericUpDown5.Value, NclassesFroides)
        Fform1.GroupBox38.Enabled = False
        Fform1.NumericUpDown5.Value = 20
        NclassesFroides = 0
        Try
            CouleurLissagesOpposeesVertRouge()

            Assert.Equal({255, 255, 217}, {CouleurLissage_R(20, 1), CouleurLissage_G(20, 1), CouleurLissage_B(20, 1)})
            Assert.Equal({70, 0, 0}, {CouleurLissage_R(20, 20), CouleurLissage_G(20, 20), CouleurLissage_B(20, 20)})
        Finally
            Fform1.GroupBox38.Enabled = Avant.Item1
            Fform1.NumericUpDown5.Value = Avant.Item2
            NclassesFroides = Avant.Item3
        End Try
    End Sub

    <Fact>
    Public Sub GammeMarronVert_DixClassesToutesFroidesVontDuVertFonceAuVertPale()
        Dim Avant = (Fform1.NumericUpDown5.Value, NclassesFroides)
        Fform1.NumericUpDown5.Value = 10
        NclassesFroides = 10
        Try
            CouleurLissagesOpposeesMarronVert()

            Assert.Equal({9, 43, 27}, {CouleurLissage_R(10, 1), CouleurLissage_G(10, 1), CouleurLissage_B(10, 1)})
            Assert.Equal({247, 251, 245}, {CouleurLissage_R(10, 10), CouleurLissage_G(10, 10), CouleurLissage_B(10, 10)})
        Finally
            Fform1.NumericUpDown5.Value = Avant.Item1
            NclassesFroides = Avant.Item2
        End Try
    End Sub

    <Fact>
    Public Sub GammeMarronVert_BorneAuDessusDeToutesLesBornes_DixClassesFroides()
        OuvrirFondEtStatistiques()
        Fform1.ListBox1.SelectedItem = "TAUX"
        TypeCarteEnCours = "Choro_VariableRapport"
        Nclas = 10
        ReDim Born(10)
        For k = 0 To 10 : Born(k) = k : Next
        Fform1.CheckBox2.Checked = True
        Fform1.TextBox6.Text = "100"           ' every bound below it
        Fform1.RadioButton64.Checked = True   ' range 20
        Dim Gamme(0, 0) As Integer
        Try
            SelectionnerGammeCouleur(Gamme)
        Finally
            Fform1.TextBox6.Text = ""
            Fform1.RadioButton35.Checked = True
            Fform1.NumericUpDown5.Value = 5       ' set to Nclas by the count
        End Try

        ' All ten classes are cold: greens, from the palest to the darkest once inverted.
        Assert.Equal({247, 251, 245}, {Gamme(1, 1), Gamme(1, 2), Gamme(1, 3)})
        Assert.Equal({9, 43, 27}, {Gamme(10, 1), Gamme(10, 2), Gamme(10, 3)})
    End Sub

    ' Borne de divergence: CheckBox2 with its bound in TextBox6, applied by Button77 (Appliquer).
    <Fact>
    Public Sub BorneDivergence_AppliquerSansVariableDeCouleurNeFaitRien()
        OuvrirFondEtStatistiques()
        Fform1.Button77.PerformClick()        ' a new table, no variable chosen yet
        Tracer("Cercles", "", "POP")
        Fform1.Button77.PerformClick()        ' a circles map has no colour variable
        Assert.Equal(4, UBound(CarteEnCercles))
    End Sub

    <Fact>
    Public Sub BorneDivergence_AppliquerDiscretiseDeNouveauLaCarte()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True
        Fform1.CheckBox2.Checked = False
        Tracer("Choro_VariableRapport", "TAUX", "")
        Dim ClasseA3 = Function() CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = "A3").ClasseStatCouleur
        Assert.Equal(1.0, ClasseA3())         ' 1.25 in 0.5 to 1.67

        Fform1.CheckBox2.Checked = True
        Fform1.TextBox6.Text = "1"
        Fform1.Button77.PerformClick()

        Assert.Equal(1.0, Born(1))
        Assert.Equal(2.0, ClasseA3())         ' now above the bound of 1
        Fform1.TextBox6.Text = ""
        Fform1.RadioButton35.Checked = True   ' Gamme 1 again for the next tests
    End Sub

    <Fact>
    Public Sub BorneDivergence_DansLaClasseDuHautGardeLeMaximum()
        OuvrirFondEtStatistiques()
        Nclas = 2
        TypeDiscret = 5                       ' 0.5, 2.25, 4
        Fform1.CheckBox42.Checked = True
        Fform1.CheckBox2.Checked = True
        Fform1.TextBox6.Text = "3"            ' inside the top class
        Tracer("Choro_VariableRapport", "TAUX", "")

        Assert.Equal({0.5, 3.0, 4.0}, Born.Take(3))
        Assert.Equal(2.0, CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = "A4").ClasseStatCouleur)   ' 4 stays in a class
        Fform1.TextBox6.Text = ""
        Fform1.RadioButton35.Checked = True
    End Sub

    <Fact>
    Public Sub BorneDivergence_DecocherRendLaGammePrecedenteAChaqueFois()
        OuvrirFondEtStatistiques()
        Nclas = 3
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True
        Fform1.CheckBox2.Checked = False
        Fform1.TextBox6.Text = "1"
        Tracer("Choro_VariableRapport", "TAUX", "")
        Fform1.RadioButton33.Checked = True   ' Gamme 9, once a map is drawn (as the user clicks it)
        For Cycle = 1 To 2
            Fform1.CheckBox2.Checked = True
            Fform1.Button77.PerformClick()
            Assert.True(Fform1.RadioButton30.Checked, "Gamme 17, cycle " & Cycle)
            Fform1.CheckBox2.Checked = False
            Fform1.Button77.PerformClick()
            Assert.True(Fform1.RadioButton33.Checked, "Gamme 9, cycle " & Cycle)
        Next
        Fform1.CheckBox2.Checked = True
        Fform1.TextBox6.Text = ""
    End Sub

    ' --- discretisation, overlays, dot density on a grid, nominal colours ---

    ' Nine squares of 100 in a 3 x 3 grid, U1 to U9 row by row from the bottom left, a town at the
    ' centre of each; TAUX runs 2, 4, 5, 7, 10, 12, 15, 18, 30, POP 100 to 900.
    Private Sub OuvrirGrille3x3()
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(grille.S) Ln"}
        Dim Villes As New List(Of String) From {"%AI5_BeginLayer", "(centres.P) Ln"}
        Dim Stat As New List(Of String) From {"Iden" & vbTab & "POP_Q_" & vbTab & "TAUX_R_" & vbTab & "TYPE_N_"}
        Dim Taux = {2, 4, 5, 7, 10, 12, 15, 18, 30}
        For k = 0 To 8
            Dim x = 1000 + (k Mod 3) * 100, y = 1000 + (k \ 3) * 100
            Ai.AddRange(Carre(x, y, 100))
            Ai.Add($"/AdobeNoteAttribute (U{k + 1}) XT")
            Villes.AddRange({$"{x + 50} {y + 50} m", $"/AdobeNoteAttribute (U{k + 1}) XT"})
            Stat.Add($"U{k + 1}" & vbTab & (100 * (k + 1)) & vbTab & Taux(k) & vbTab & If(k < 3, "rural", "urbain"))
        Next
        Ai.Add("%AI5_EndLayer--")
        Ai.AddRange(Villes)
        Ai.Add("%AI5_EndLayer--")
        OuvrirFondEtTableau(Ai, Stat)
        Fform1.CheckBox42.Checked = True
    End Sub

    <Fact>
    Public Sub Quantiles_Q6_NeufValeurs_BornesCalculeesALaMain()
        OuvrirGrille3x3()
        Tracer("Choro_VariableRapport", "TAUX", "")

        Fform1.Button14.PerformClick()   ' [Q6], six classes

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' By hand, n = 9: a quarter of 9 is 2 at each end, less 5 % (at least 1) for the end
        ' classes, so from the top 1, 1, 2, 3, 1, 1 values: 30 | 18 | 15 12 | 10 7 5 | 4 | 2. Each
        ' class starts at its lowest value; the classes of 18 and of 30 hold one value and 18 closes
        ' its class (the class of 2 is under the class of 4, which also holds one value).
        Assert.Equal({2.0, 4, 5, 12, 18, 18, 30}, Born.Take(7))
        Assert.Equal({1L, 1, 3, 2, 1, 1}, Effectifs.Skip(1).Take(6))
    End Sub

    <Fact>
    Public Sub EffectifsEgaux_EF_NeufValeurs_AucuneClasseVide()
        OuvrirGrille3x3()
        Tracer("Choro_VariableRapport", "TAUX", "")

        Fform1.Button15.PerformClick()   ' [EF], six classes: 2 at each end, then 1, 1, and 2 in the centre

        ' 2 4 | 5 | 7 10 | 12 | 15 | 18 30: the single classes of 5, 12 and 15 keep their value.
        Assert.Equal({2L, 1, 2, 1, 1, 2}, Effectifs.Skip(1).Take(6))
    End Sub

    <Fact>
    Public Sub GrapheDeContiguite_RelieLesVoisinsQuiSeTouchentDansUneMemeClasse()
        OuvrirGrille3x3()
        Fform1.CheckBox25.Checked = True      ' graph: links within a class

        Tracer("Choro_VariableRapport", "TAUX", "")
        Fform1.CheckBox25.Checked = False

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' Q6 classes: U3, U4, U5 share a class, as U6 and U7 do; U3-U5 touch at a corner, U4-U5 on
        ' a side, U6 and U7 do not touch.
        Dim Liens = CoadjacencesChoro(nCartesCoadjacencesChoro)
        Assert.Contains("#U3§U5§ 0#", Liens)
        Assert.Contains("#U4§U5§ 0#", Liens)
        Assert.DoesNotContain("U6§U7", Liens)
    End Sub

    <Fact>
    Public Sub GrapheDeContiguite_UnLienContenuDansUnAutreEstAussiCompte()
        ' A row of three squares 21 | 3 | 1 of one type: the link 1-3 ends as the link 21-3 does.
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(bande.S) Ln"}
        Dim Stat As New List(Of String) From {"Iden" & vbTab & "POP_Q_" & vbTab & "TYPE_N_"}
        Dim Villes As New List(Of String) From {"%AI5_BeginLayer", "(centres.P) Ln"}
        Dim Idens = {"21", "3", "1"}
        For k = 0 To 2
            Ai.AddRange(Carre(1000 + 100 * k, 1000, 100))
            Ai.Add($"/AdobeNoteAttribute ({Idens(k)}) XT")
            Villes.AddRange({$"{1050 + 100 * k} 1050 m", $"/AdobeNoteAttribute ({Idens(k)}) XT"})
            Stat.Add(Idens(k) & vbTab & "100" & vbTab & "rural")
        Next
        Ai.Add("%AI5_EndLayer--")
        Ai.AddRange(Villes)
        Ai.Add("%AI5_EndLayer--")
        OuvrirFondEtTableau(Ai, Stat)
        Fform1.CheckBox26.Checked = True      ' graph: links between units of the same type

        Tracer("Choro_VariableNominale", "TYPE", "")
        Fform1.CheckBox26.Checked = False

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Liens = CoadjacencesChoro(nCartesCoadjacencesChoro)
        Assert.EndsWith("& 2#21§3§ 0#1§3§ 0#", Liens)
    End Sub

    <Fact>
    Public Sub Autocorrelation_TableauDesOrdresDeVoisinageDansLaLegende()
        OuvrirGrille3x3()
        Fform1.CheckBox19.Checked = True      ' autocorrelation table in the legend

        Tracer("Choro_VariableRapport", "TAUX", "")
        Fform1.CheckBox19.Checked = False

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' Orders 1 to the calculator's order (Form2's NumericUpDown1), each with its Moran and Geary values.
        Assert.Equal(CLng(Fform2.NumericUpDown1.Value), OrdreVoisinageEnCours)
        ' Order 1 by hand, units touching by a side or a corner: Moran 0.2201, Geary 0.4857.
        Assert.Equal(0.2201, AutoCorrMoran(1), 4)
        Assert.Equal(0.4857, AutoCorrGeary(1), 4)
    End Sub

    <Fact>
    Public Sub Discontinuites_TracentLesFrontieresSelonLEcartDeValeur()
        OuvrirGrille3x3()
        Fform1.CheckBox42.Checked = False     ' the borders alone
        Fform1.CheckBox41.Checked = True      ' discontinuities, at most 6 pixels wide

        Tracer("Choro_VariableRapport", "TAUX", "")
        Fform1.CheckBox41.Checked = False
        Fform1.CheckBox42.Checked = True

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Frontieres = FondDisc(0).DataCalque.Skip(1).Take(CInt(FondDisc(0).NumUnitesCalqueAI)).ToList()
        ' The largest gap between units sharing a side (U6 12 - U9 30 = 18) is drawn 6 wide.
        Dim U6U9 = Frontieres.First(Function(f) f.IdenDiscA = "U6" And f.IdenDiscB = "U9")
        Assert.Equal("18", U6U9.Stat.ValeurStat(1))
        Assert.Equal("6", U6U9.Stat.ValeurStat(2))
        Dim Milieu = U6U9.CoordEcran(0)
        Assert.NotEqual(Color.White.ToArgb(), CarteBitmap.GetPixel(CInt(Milieu.X), CInt(Milieu.Y)).ToArgb())
    End Sub

    <Fact>
    Public Sub Discontinuites_UnTexteNAPasDEcart_UneDecimaleEnAUnEnCultureAVirgule()
        OuvrirGrille3x3()
        ' The same grid with a text value in U5 and a decimal in U6, read in a comma culture.
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Dim Taux = {"2", "4", "5", "7", "nd", "12.5", "15", "18", "30"}
            YaFondEtStatsOuverts = False : FichierFond = "" : FichierStat = ""
            OuvrirFondEtTableau(File.ReadAllLines(Path.Combine(Dossier, "fond.ai")).ToList(),
                                {"Iden" & vbTab & "TAUX_R_"}.Concat(Enumerable.Range(0, 9).Select(Function(k) $"U{k + 1}" & vbTab & Taux(k))))
            Fform1.CheckBox41.Checked = True

            Tracer("Choro_VariableRapport", "TAUX", "")
        Finally
            Fform1.CheckBox41.Checked = False
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Frontieres = FondDisc(0).DataCalque.Skip(1).Take(CInt(FondDisc(0).NumUnitesCalqueAI)).ToList()
        Dim U5U6 = Frontieres.First(Function(f) {f.IdenDiscA, f.IdenDiscB}.OrderBy(Function(i) i).SequenceEqual({"U5", "U6"}))
        Assert.Equal("X", U5U6.Stat.ValeurStat(1))
        Dim U6U9 = Frontieres.First(Function(f) f.IdenDiscA = "U6" And f.IdenDiscB = "U9")
        Assert.Equal(17.5, Val(Replace(U6U9.Stat.ValeurStat(1), ",", ".")))
    End Sub

    <Fact>
    Public Sub DensiteSurGrille_PartageLaValeurDeChaqueUniteEntreLesPointsDeLaGrille()
        OuvrirGrille3x3()
        Fform1.ListBox4.SelectedItem = "POP"
        Fform1.NumericUpDown23.Value = 20     ' a point every 20 pixels

        Fform1.Button104.PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("Cercles", TypeCarteEnCours)
        Dim Cercles = CarteEnCercles.Skip(1).ToList()
        ' The circles stand on the grid, several in each unit, not on the towns.
        Assert.All(Cercles, Sub(c) Assert.Equal(0, CInt(c.CoordCercleEcran.X) Mod 20))
        Assert.All(Cercles, Sub(c) Assert.Equal(0, CInt(c.CoordCercleEcran.Y) Mod 20))
        For k = 1 To 9
            Dim Unite = Cercles.Where(Function(c) c.IdenCercle = "U" & k).ToList()
            Assert.True(Unite.Count > 4, "U" & k & ": " & Unite.Count)
            ' Each point carries its share of the unit's POP (100 k).
            Assert.All(Unite, Sub(c) Assert.Equal(100.0 * k / Unite.Count, c.ValeurStatCercleSignee, 6))
        Next
        Dim Plus = Cercles.Last()
        Assert.NotEqual(Color.White.ToArgb(), CarteBitmap.GetPixel(CInt(Plus.CoordCercleEcran.X), CInt(Plus.CoordCercleEcran.Y)).ToArgb())
    End Sub

    ' Writes the workbook and gives it to the open dialog that RadioButton67 shows.
    Private Sub ChoisirClasseurDeCouleurs(Classeur As NPOI.HSSF.UserModel.HSSFWorkbook)
        Dim Chemin = Path.Combine(Dossier, "couleurs.xls")
        Using Flux As New FileStream(Chemin, FileMode.Create)
            Classeur.Write(Flux)
        End Using
        Dim Reponse As New Timer With {.Interval = 100}
        AddHandler Reponse.Tick, Sub()
                                     For Each Dialogue In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.AcceptButton IsNot Nothing).ToList()
                                         Reponse.Stop()
                                         Dim Champs = New Stack(Of Control)(Dialogue.Controls.Cast(Of Control))
                                         Do While Champs.Count > 0
                                             Dim c = Champs.Pop()
                                             If c.GetType() Is GetType(ComboBox) AndAlso c.Text = "" Then c.Text = Chemin
                                             For Each e As Control In c.Controls : Champs.Push(e) : Next
                                         Loop
                                         Dialogue.AcceptButton.PerformClick()
                                     Next
                                 End Sub
        Reponse.Start()

        Fform1.RadioButton67.PerformClick()
        Reponse.Stop()
    End Sub

    <Fact>
    Public Sub CouleursDesModalites_LuesDansLeClasseurChoisi()
        OuvrirGrille3x3()
        Dim Classeur As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim Feuille = Classeur.CreateSheet("Couleurs")
        For Each Ligne In {({"TYPE", "ROUGE", "VERT", "BLEU"}), ({"rural", "0", "128", "0"}), ({"urbain", "128", "0", "128"})}
            Dim Rangee = Feuille.CreateRow(Feuille.PhysicalNumberOfRows)
            For c = 0 To 3
                If c > 0 And Ligne(0) <> "TYPE" Then Rangee.CreateCell(c).SetCellValue(CDbl(Ligne(c))) Else Rangee.CreateCell(c).SetCellValue(Ligne(c))
            Next
        Next
        Tracer("Choro_VariableNominale", "TYPE", "")
        ChoisirClasseurDeCouleurs(Classeur)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        For Each Couleur In {Tuple.Create("U1", Color.FromArgb(0, 128, 0)), Tuple.Create("U9", Color.FromArgb(128, 0, 128))}
            Dim u = CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = Couleur.Item1)
            Assert.Equal(Couleur.Item2.ToArgb(), PinceauxChoro(CInt(u.ClasseStatCouleur)).Color.ToArgb())
            Dim Centre As New PointF((u.XminPolyEcran + u.XmaxPolyEcran) / 2, (u.YminPolyEcran + u.YmaxPolyEcran) / 2)
            Assert.Equal(Couleur.Item2.ToArgb(), CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb())
        Next
        Fform1.RadioButton68.PerformClick()   ' back to the legend's colours
    End Sub

    <Fact>
    Public Sub CouleursDesModalites_UneCaseVideNArretePasLaLecture()
        OuvrirGrille3x3()
        Dim Classeur As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim Feuille = Classeur.CreateSheet("Couleurs")
        Dim Titres = Feuille.CreateRow(0)
        For c = 0 To 3 : Titres.CreateCell(c).SetCellValue({"TYPE", "ROUGE", "VERT", "BLEU"}(c)) : Next
        Dim Rural = Feuille.CreateRow(1), Urbain = Feuille.CreateRow(2)
        Rural.CreateCell(0).SetCellValue("rural")
        Rural.CreateCell(1).SetCellValue(0.0)   ' no green, no blue
        Urbain.CreateCell(0).SetCellValue("urbain")
        For c = 1 To 3 : Urbain.CreateCell(c).SetCellValue({0, 128.0, 0, 128}(c)) : Next
        Tracer("Choro_VariableNominale", "TYPE", "")
        ChoisirClasseurDeCouleurs(Classeur)
        Fform1.RadioButton68.PerformClick()

        ' The row with empty cells gets no colour; the next row is still read, into the first slot.
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Color.FromArgb(128, 0, 128).ToArgb(), TabloCouleursDiscretes(1).RGBCouleurDiscrete.ToArgb())
    End Sub

    <Fact>
    Public Sub GammeDeCouleurs_CliqueeSurUnAutreOnglet_RedessineLaCarte()
        OuvrirGrille3x3()
        Fform1.RadioButton35.Checked = True   ' range 1
        Tracer("Choro_VariableRapport", "TAUX", "")
        Dim U9 = CarteChoro.Skip(1).Single(Function(c) c.IdenChoro = "U9")
        Dim Centre As New PointF((U9.XminPolyEcran + U9.XmaxPolyEcran) / 2, (U9.YminPolyEcran + U9.YmaxPolyEcran) / 2)
        Dim Avant = CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb()

        Fform1.TabControl1.SelectedTab = Fform1.TabPage3
        Fform1.RadioButton64.PerformClick()   ' range 20, clicked before it has the focus
        Dim Apres = CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb()
        Fform1.RadioButton35.Checked = True
        Fform1.TabControl1.SelectedTab = Fform1.TabPage1

        Assert.NotEqual(Avant, Apres)
        Assert.Equal(PinceauxChoro(CInt(U9.ClasseStatCouleur)).Color.ToArgb(), Apres)
    End Sub

    ' The multiple display of frames Cadres(0) and Cadres(1), drawn by a macro, then saved in its
    ' macro (Rennodex.pmc) as the multiple save does, the frame drawn last being marked; the
    ' macro's path.
    Private Function EnregistrerMacroDeDeuxCadres(ParamArray Cadres As String()) As String
        OuvrirFondEtStatistiques()
        For Each Cadre In {Fform1.PictureBox19, Fform1.PictureBox20, Fform1.PictureBox21, Fform1.PictureBox22}
            Cadre.Image = Nothing
        Next
        Try
            ExecuterLignesMacro("FOND=" & Path.Combine(Dossier, "fond.ai"), "STATIS=" & Path.Combine(Dossier, "stat.txt"), "DISCRET=5",
                                "CADRE=" & Cadres(0), "CHORO", "VARCOULEURS=TAUX", "ENREGISTRERCARTE=0",
                                "CADRE=" & Cadres(1), "CHORO", "VARCOULEURS=DENS", "ENREGISTRERCARTE=0")
            DerniereFenetreMultiple = 18 + CInt(Cadres(1))
            EnregistrerMacroMultiple(Dossier)
        Finally
            YaAffichageMultiple = False
        End Try
        Return Path.Combine(Dossier, RechercheResource("T0135") & ".pmc")
    End Function

    <Fact>
    Public Sub AffichageMultiple_LaMacroEnregistreeNommeChaqueCadreUneFoisAvantSonBloc()
        Dim Macro = EnregistrerMacroDeDeuxCadres("1", "2")

        Dim Lignes = File.ReadAllLines(Macro).Where(Function(l) l.StartsWith("CADRE") OrElse l.StartsWith("*****D") OrElse l.StartsWith("*****F"))
        Assert.Equal({"CADRE=1", "*****DebutCadre1", "*****FinCadre1", "CADRE=2", "*****DebutCadre2", "*****FinCadre2"}, Lignes)
    End Sub

    ' Run on a fresh start, the saved macro draws each map in its frame, the first one written
    ' included when frame 1 is empty.
    <Fact>
    Public Sub AffichageMultiple_LaMacroEnregistreeSansCadre1RemplitSesCadresAuDemarrage()
        Dim Macro = EnregistrerMacroDeDeuxCadres("2", "3")
        Fform1.PictureBox20.Image = Nothing
        Fform1.PictureBox21.Image = Nothing
        YaFondEtStatsOuverts = False : FichierFond = "" : FichierStat = ""
        TypeCarteEnCours = ""

        FichierMacro = Macro
        Try
            InclureMacro()
            ExecuterMacro()
        Finally
            YaAffichageMultiple = False
        End Try

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Null(Fform1.PictureBox19.Image)
        Assert.NotNull(Fform1.PictureBox20.Image)
        Assert.NotNull(Fform1.PictureBox21.Image)
    End Sub

    ' A legend row unchecked on the colour circles map draws nothing: the row above keeps its ring.
    <Fact>
    Public Sub CerclesColores_UneLigneDecocheeDeLaLegendeNeRetraceRien()
        OuvrirFondEtStatistiques()
        Fform1.RadioButton33.Checked = True
        Tracer("CerclesColores", "TAUX", "POP")
        Fform1.TextBox12.Text = "1000"   ' A3 (first row) and A1 become rings, A2 and A4 stay discs
        For Ligne = 1 To 5
            CType(Fform1.Panel7.Controls(3 * Ligne), CheckBox).Checked = False
        Next

        Dim R = CarteEnCercles(UBound(CarteEnCercles)).RayonCercleEcran
        Dim Centre = CarteBitmap.GetPixel(CInt(LegendeLastXEcran + R), CInt(LegendeLastYEcran + 16 + R / 3 + R))
        For Ligne = 1 To 5
            CType(Fform1.Panel7.Controls(3 * Ligne), CheckBox).Checked = True
        Next
        Assert.NotEqual(Color.Black.ToArgb(), Centre.ToArgb())   ' no black disc painted inside the ring
    End Sub

End Class
