' Map exports: AI and SVG saved by a macro's ENREGISTRERCARTE line, KML/KMZ for Google Earth.
Imports System.Drawing
Imports System.Globalization
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq

Public Class ExportTests
    Inherits EssaiProgramme

    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly DossierAlias As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Rennodex alias")

    Public Sub New()
        YaInkscape = False
        YaGoogleEarthPro = False
        YaFondCoordGeo = False
        ' The macro presses the main window's buttons, which act only when it is shown.
        If Not Fform1.Visible Then Fform1.Show()
    End Sub

    Public Overrides Sub Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        MyBase.Dispose()
    End Sub

    ' A base map in the program's own AI form: three squares A1-A3 (layer communes.S) and their
    ' centres (layer communes.P), each unit followed by its identifier note.
    Private Function EcrireFond() As String
        Dim Lignes As New List(Of String)
        Dim Carres = {Tuple.Create("A1", 1000, 1000), Tuple.Create("A2", 1500, 1000), Tuple.Create("A3", 1000, 1500)}
        Lignes.Add("%!PS-Adobe-3.0")
        Lignes.Add("%%Creator: Adobe Illustrator(R) 10")
        Lignes.Add("%AI5_BeginLayer")
        Lignes.Add("1 1 1 1 0 0 2 79 255 79 Lb")
        Lignes.Add("(communes.S) Ln")
        For Each c In Carres
            Lignes.Add($"{c.Item2} {c.Item3} m")
            Lignes.Add($"{c.Item2} {c.Item3 + 500} l")
            Lignes.Add($"{c.Item2 + 500} {c.Item3 + 500} l")
            Lignes.Add($"{c.Item2 + 500} {c.Item3} l")
            Lignes.Add("b")
            Lignes.Add($"/AdobeNoteAttribute ({c.Item1}) XT")
        Next
        Lignes.Add("LB")
        Lignes.Add("%AI5_EndLayer--")
        Lignes.Add("%AI5_BeginLayer")
        Lignes.Add("1 1 1 1 0 0 2 79 255 79 Lb")
        Lignes.Add("(communes.P) Ln")
        For Each c In Carres
            Lignes.Add($"{c.Item2 + 250} {c.Item3 + 250} m")
            Lignes.Add($"{c.Item2 + 250} {c.Item3 + 250} l")
            Lignes.Add("S")
            Lignes.Add($"/AdobeNoteAttribute ({c.Item1}) XT")
        Next
        Lignes.Add("LB")
        Lignes.Add("%AI5_EndLayer--")
        Lignes.Add("%%EOF")
        Return EcrireTexte("communes.ai", Lignes.ToArray())
    End Function

    ' Runs a macro that opens the base map and the table, draws the map and saves it as Sortie.
    Private Sub ExecuterCarte(TypeCarte As String, Sortie As String)
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_" & vbTab & "TAUX_R_",
                               "A1" & vbTab & "1200" & vbTab & "2.5", "A2" & vbTab & "300" & vbTab & "7.5",
                               "A3" & vbTab & "5000" & vbTab & "12.5")
        Dim Variable = If(TypeCarte = "CHORO", "VARCOULEURS=TAUX", "VARSYMBOLES=POP")
        ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat, TypeCarte, Variable, "ENREGISTRERCARTE=" & If(Sortie, "0"))
    End Sub

    ' The one file the export wrote with that extension (a pass number may prefix its name).
    Private Function FichierEcrit(Extension As String) As String
        Dim Fichiers = Directory.GetFiles(Dossier, "*" & Extension, SearchOption.AllDirectories).
            Where(Function(f) Not f.EndsWith("communes.ai")).ToArray()
        Assert.Single(Fichiers)
        Return Fichiers(0)
    End Function

    <Fact>
    Public Sub ExecuterMacro_EnregistreLaCarteChoroEnAI_QueLeProgrammeRelitCommeFond()
        ExecuterCarte("CHORO", Path.Combine(Dossier, "choro.ai"))

        Dim Carte = FichierEcrit("choro.ai")
        Assert.EndsWith("%%EOF", File.ReadAllText(Carte).TrimEnd())
        ' Each layer begins and ends once, and every path (the legend's histogram too) lies in one.
        Dim Profondeur = 0
        For Each Ligne In File.ReadLines(Carte).Select(Function(l) l.Trim())
            If Ligne = "%AI5_BeginLayer" Then Profondeur += 1
            If Ligne = "%AI5_EndLayer--" Then Profondeur -= 1
            Assert.InRange(Profondeur, 0, 1)
            If Ligne.EndsWith(" m") Then Assert.Equal(1, Profondeur)
        Next
        Assert.Equal(0, Profondeur)
        ' The saved map is itself a base map: its first layer holds the three units by identifier.
        AI_LireFichier(Carte)
        Assert.Equal("TAUX", FondAI(1).NomCalqueAI)
        Assert.Equal({"A1", "A2", "A3"}, FondAI(1).DataCalque.Skip(1).Select(Function(u) u.Iden))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_EnregistreLaCarteChoroEnSVG()
        ExecuterCarte("CHORO", Path.Combine(Dossier, "choro.svg"))

        Dim Svg = XDocument.Load(FichierEcrit("choro.svg"))
        Dim Zones = Svg.Descendants(XName.Get("path", "http://www.w3.org/2000/svg")).
            Select(Function(p) CStr(p.Attribute("id"))).Where(Function(id) id IsNot Nothing AndAlso id.Contains("[TAUX=")).ToList()
        Assert.Equal(3, Zones.Count)
        Assert.Contains(Zones, Function(id) id.Contains("A3") AndAlso id.Contains("12.5"))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_EnregistreEnSVGLesNomsAvecGuillemets()
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "NOM" & vbTab & "TAUX_R_", "A1" & vbTab & "Port ""Nord""" & vbTab & "2.5",
                               "A2" & vbTab & "Bourg" & vbTab & "7.5", "A3" & vbTab & "Val" & vbTab & "12.5")
        ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat, "CHORO", "VARCOULEURS=TAUX", "ENREGISTRERCARTE=" & Path.Combine(Dossier, "choro.svg"))

        ' The name is kept whole in the zone's id, and the file stays well-formed XML.
        Dim Ids = XDocument.Load(FichierEcrit("choro.svg")).Descendants(XName.Get("path", "http://www.w3.org/2000/svg")).
            Select(Function(p) CStr(p.Attribute("id")))
        Assert.Contains(Ids, Function(id) id IsNot Nothing AndAlso id.Contains("A1 Port ""Nord"" [TAUX="))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_EnregistreLaCarteDesCerclesEnSVG()
        ExecuterCarte("CERCLES", Path.Combine(Dossier, "cercles.svg"))

        Dim Texte = File.ReadAllText(FichierEcrit("cercles.svg"))
        ' Map circles have ids "n°<rank> <iden> ..."; their radius follows the square root of POP.
        Dim Rayons = XDocument.Parse(Texte).Descendants(XName.Get("circle", "http://www.w3.org/2000/svg")).
            Where(Function(c) CStr(c.Attribute("id")).StartsWith("n°")).
            ToDictionary(Function(c) CStr(c.Attribute("id")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1),
                         Function(c) Double.Parse(CStr(c.Attribute("r")), CultureInfo.InvariantCulture))
        Assert.Equal({"A1", "A2", "A3"}, Rayons.Keys.OrderBy(Function(k) k))
        Assert.True(Rayons("A2") > 0)
        Assert.Equal(Math.Sqrt(5000 / 1200), Rayons("A3") / Rayons("A1"), 3)
        ' The identity lines under the legend are SVG text, not Illustrator text operators.
        Assert.DoesNotContain(" Tx 1 0 Tk", Texte)
    End Sub

    <Fact>
    Public Sub ExecuterMacro_CarteNominaleAvecUnManquant_LaCaseDesManquantsEstEnHexadecimal()
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "CAT_N_", "A1" & vbTab & "rural", "A2" & vbTab & "urbain", "A3" & vbTab & "")
        ' In the exploration window every category passes the filter, the missing one too.
        YaExplo = True
        Try
            ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat, "CHORO", "VARCOULEURS=CAT", "ENREGISTRERCARTE=" & Path.Combine(Dossier, "cat.svg"))
        Finally
            YaExplo = False
        End Try

        Dim Texte = File.ReadAllText(FichierEcrit("cat.svg"))
        Assert.Equal(1L, EffectifModalite(0))
        Assert.Contains(RechercheResource("T0289"), Texte)
        Assert.All(Regex.Matches(Texte, "fill:#([^;""]*)").Cast(Of Match), Sub(m) Assert.Matches("^[0-9A-Fa-f]{6}$", m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_CarteNominaleEnSVG_UneModaliteAvecEsperluetteResteDuXmlBienForme()
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "CAT_N_", "A1" & vbTab & "prés & bois", "A2" & vbTab & "prés & bois", "A3" & vbTab & "rural")
        ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat, "CHORO", "VARCOULEURS=CAT", "ENREGISTRERCARTE=" & Path.Combine(Dossier, "cat.svg"))

        ' The category is a legend box's text and the bar chart's most frequent one.
        Dim Textes = XDocument.Load(FichierEcrit("cat.svg")).Descendants(XName.Get("tspan", "http://www.w3.org/2000/svg")).Select(Function(t) t.Value).ToList()
        Assert.Contains(Textes, Function(t) t.StartsWith("prés & bois N="))
        Assert.Contains(Textes, Function(t) t.EndsWith("'prés & bois'"))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_CarteDesLignesEnSVG_ChaqueLigneAUneEpaisseurSelonSaValeur()
        Dim Fond = EcrireTexte("routes.ai", "%!PS-Adobe-3.0", "%AI5_BeginLayer", "(routes.L) Ln",
                               "1000 1000 m", "1500 1000 l", "S", "/AdobeNoteAttribute (L1) XT",
                               "1000 1000 m", "1000 1500 l", "S", "/AdobeNoteAttribute (L2) XT", "%AI5_EndLayer--", "%%EOF")
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_", "L1" & vbTab & "40", "L2" & vbTab & "10")
        ExecuterLignesMacro("FOND=" & Fond, "STATIS=" & Stat, "LIGNES", "VARSYMBOLES=POP", "ENREGISTRERCARTE=" & Path.Combine(Dossier, "lignes.svg"))

        ' Line ids are "n°<rank> <iden> ..."; the stroke width is in their style.
        Dim Epaisseurs = XDocument.Load(FichierEcrit("lignes.svg")).Descendants(XName.Get("path", "http://www.w3.org/2000/svg")).
            Where(Function(p) CStr(p.Attribute("id"))?.StartsWith("n°")).
            ToDictionary(Function(p) CStr(p.Attribute("id")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1),
                         Function(p) Double.Parse(Regex.Match(CStr(p.Attribute("style")), "stroke-width:([^;]*)px").Groups(1).Value, CultureInfo.InvariantCulture))
        Assert.True(Epaisseurs("L2") > 0)
        Assert.True(Epaisseurs("L1") > Epaisseurs("L2"))
    End Sub

    <Fact>
    Public Sub Lissages_EnSVGEnCultureAVirgule_LesEpaisseursDesIsolignesGardentLePoint()
        ExecuterCarte("CHORO", Nothing)
        Fform1.RadioButton6.Checked = True    ' by triangulation
        Fform1.CheckBox39.Checked = False     ' the isolines and their legend, without the cells
        Fform1.ListBox1.SelectedItem = "TAUX"
        Dim Temp = Path.Combine(DossierAlias, "Temp.svg")
        Directory.CreateDirectory(DossierAlias)
        YaInkscape = True
        Try
            Fform1.Button40.PerformClick()
            Assert.NotEmpty(ListArrayX)
            ' One isoline of three points (index 0 holds the point count and the level).
            ListArrayX.Clear() : ListArrayY.Clear()
            ListArrayX.Add(New Double() {3, 1100, 1300, 1300})
            ListArrayY.Add(New Double() {Born(1), 1100, 1100, 1300})
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
            Fform1.ToolStripMenuItem15.PerformClick()
        Finally
            YaInkscape = False
            Fform1.CheckBox39.Checked = True
        End Try

        Dim Texte = File.ReadAllText(Temp)
        File.Delete(Temp)
        ' 0.4 times the line setting (1 by default), on the map and in the legend alike.
        Assert.True(Regex.Matches(Texte, "stroke-width:0\.4px").Count >= 2)
        Assert.DoesNotContain("stroke-width:0,", Texte)
        Assert.Matches("d=""M [^""]+L [^""]+L ", Texte)   ' the isoline's last segment too
    End Sub

    ' KML reads the units in longitude/latitude (FondCoordGeo, as a shapefile import in degrees
    ' leaves it): A1-A3 here are the squares of the base map, half a degree each, and their centres.
    Private Sub FondEnDegres()
        ReDim FondCoordGeo(2)
        Dim Coins = {Tuple.Create("A1", 2.0F, 48.0F), Tuple.Create("A2", 2.5F, 48.0F), Tuple.Create("A3", 2.0F, 48.5F)}
        For c = 1 To 2
            FondCoordGeo(c).NomCalque = If(c = 1, "communes.S", "communes.P")
            FondCoordGeo(c).nPolygones = 3
            ReDim FondCoordGeo(c).FondPolygone(3)
            For p = 1 To 3
                With Coins(p - 1)
                    FondCoordGeo(c).FondPolygone(p).Iden = .Item1
                    FondCoordGeo(c).FondPolygone(p).nPointsPoly = If(c = 1, 4, 1)
                    FondCoordGeo(c).FondPolygone(p).Coord = If(c = 1,
                        {PointF.Empty, New PointF(.Item2, .Item3), New PointF(.Item2, .Item3 + 0.5F), New PointF(.Item2 + 0.5F, .Item3 + 0.5F), New PointF(.Item2 + 0.5F, .Item3)},
                        {PointF.Empty, New PointF(.Item2 + 0.25F, .Item3 + 0.25F)})
                End With
            Next
        Next
        YaFondCoordGeo = True
    End Sub

    Private Function EnregistrerKML() As XDocument
        Directory.CreateDirectory(DossierAlias)
        YaGoogleEarthPro = True
        Try
            ENREGISTRER_CARTES_KML.EnregistrerCarteKML()
            Return XDocument.Load(Path.Combine(DossierAlias, "Temp.kml"))
        Finally
            YaGoogleEarthPro = False
            File.Delete(Path.Combine(DossierAlias, "Temp.kml"))
        End Try
    End Function

    Private ReadOnly Kml As XNamespace = "http://earth.google.com/kml/2.2"

    <Fact>
    Public Sub EnregistrerCarteKML_EcritLesZonesAvecLeurValeurEtUnContourFerme()
        ExecuterCarte("CHORO", Nothing)
        FondEnDegres()
        ' A decimal comma in the culture must not reach the coordinates.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")

        Dim Zones = EnregistrerKML().Descendants(Kml + "Placemark").ToList()

        Assert.Equal({"A1", "A2", "A3"}, Zones.Select(Function(z) z.Descendants(Kml + "Data").ElementAt(1).Value))
        Dim A3 = Zones(2)
        Assert.Equal("12,5", A3.Descendants(Kml + "Data").ElementAt(3).Value)
        Dim Points = A3.Descendants(Kml + "coordinates").Single().Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(5, Points.Length)
        Assert.Equal("2,48.5,0", Points(0))
        Assert.Equal(Points(0), Points(4))
        ' Colours are aabbggrr: the fill is the area's class colour, opaque.
        Assert.Matches("^FF[0-9A-F]{6}$", A3.Descendants(Kml + "PolyStyle").Single().Element(Kml + "color").Value)
        ' The contour is the window's slate grey in the same order: its red (hex 70) comes last.
        Assert.Matches("^FF[0-9A-F]{2}8070$", A3.Descendants(Kml + "LineStyle").Single().Element(Kml + "color").Value)
    End Sub

    <Fact>
    Public Sub EnregistrerCarteKML_TraceLesCerclesAutourDesPointsEnDegres()
        ExecuterCarte("CERCLES", Nothing)
        FondEnDegres()

        Dim Cercles = EnregistrerKML().Descendants(Kml + "Placemark").ToDictionary(
            Function(z) z.Descendants(Kml + "Data").ElementAt(1).Value,
            Function(z) z.Descendants(Kml + "coordinates").Single().Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(t) t.Split(","c)).Select(Function(t) New PointF(CSng(Val(t(0))), CSng(Val(t(1))))).ToArray())

        Assert.Equal({"A1", "A2", "A3"}, Cercles.Keys.OrderBy(Function(k) k))
        ' Each ring is centred on its point, and its north-south radius follows the square root of POP.
        Dim A1 = Cercles("A1")
        Assert.Equal(2.25, A1.Take(A1.Length - 1).Average(Function(p) p.X), 3)
        Assert.Equal(48.25, A1.Take(A1.Length - 1).Average(Function(p) p.Y), 3)
        Dim Rayon = Function(Anneau As PointF()) Anneau.Max(Function(p) p.Y) - Anneau.Min(Function(p) p.Y)
        Assert.True(Rayon(A1) > 0)
        Assert.Equal(Math.Sqrt(5000 / 1200), Rayon(Cercles("A3")) / Rayon(A1), 2)
        ' East-west the ring is widened for the latitude (CalculerCorrectionLatitude at 48 degrees).
        Assert.True(A1.Max(Function(p) p.X) - A1.Min(Function(p) p.X) > Rayon(A1) * 1.4)
    End Sub

    <Fact>
    Public Sub ExecuterMacro_EnregistreLaCarteDesCerclesEnAI()
        ExecuterCarte("CERCLES", Path.Combine(Dossier, "cercles.ai"))

        ' The circle layer notes each unit with its value; the legend reads the rows of Panel7.
        Dim Texte = File.ReadAllText(FichierEcrit("cercles.ai"))
        For Each Note In {"(A1  [POP=  1200]) XT", "(A2  [POP=  300]) XT", "(A3  [POP=  5000]) XT"}
            Assert.Contains(Note, Texte)
        Next
        Assert.EndsWith("%%EOF", Texte.TrimEnd())
    End Sub

    ' A smoothing map (Button40, by triangulation) of TAUX over four squares, their towns, a road
    ' layer and a frame, their layers listed in Panel4; after AvantTrace the map, after Avant,
    ' Fichier > Enregistrer en AI through its dialog.
    Private Function EnregistrerLissagesAI(Fichier As String, Optional Avant As Action = Nothing, Optional AvantTrace As Action = Nothing) As String
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        Dim Stat As New List(Of String) From {"Iden" & vbTab & "TAUX_R_"}
        For Each c In {Tuple.Create("A1", 1000, 1000, 1), Tuple.Create("A2", 1500, 1000, 3), Tuple.Create("A3", 1000, 1500, 6), Tuple.Create("A4", 1500, 1500, 10)}
            Ai.AddRange({$"{c.Item2} {c.Item3} m", $"{c.Item2} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3} L", "f", $"/AdobeNoteAttribute ({c.Item1}) XT"})
            Stat.Add(c.Item1 & vbTab & c.Item4)
        Next
        Ai.AddRange({"%AI5_EndLayer--", "%AI5_BeginLayer", "(villes.P) Ln"})
        For Each v In {"A1 1250 1250", "A2 1750 1250", "A3 1250 1750", "A4 1750 1750"}.Select(Function(t) t.Split(" "c))
            Ai.AddRange({$"{v(1)} {v(2)} m", $"/AdobeNoteAttribute ({v(0)}) XT"})
        Next
        Ai.AddRange({"%AI5_EndLayer--", "%AI5_BeginLayer", "(routes.L) Ln", "1100 1100 m", "1900 1900 L", "S", "/AdobeNoteAttribute (R1) XT", "%AI5_EndLayer--"})
        Ai.AddRange({"%AI5_BeginLayer", "(cadre.S) Ln", "900 900 m", "900 2100 L", "2100 2100 L", "2100 900 L", "f", "/AdobeNoteAttribute (C1) XT", "%AI5_EndLayer--"})
        ExecuterLignesMacro("FOND=" & EcrireTexte("fond.ai", Ai.ToArray()), "STATIS=" & EcrireTexte("stat.txt", Stat.ToArray()))
        YaMacroEnCours = False
        AfficherTypesCartes()
        HabillageListerCalques()
        Fform1.RadioButton6.Checked = True
        Fform1.ListBox1.SelectedItem = "TAUX"
        AvantTrace?.Invoke()
        Fform1.Button40.PerformClick()
        Avant?.Invoke()
        FichierChoisi = Path.Combine(Dossier, Fichier)
        Fform1.ToolStripMenuItem5.PerformClick()
        Return File.ReadAllText(FichierChoisi)
    End Function

    ' The lines of the layer named Nom, from its name to its end.
    Private Shared Function Calque(Texte As String, Nom As String) As String()
        Dim Lignes = Texte.Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Return Lignes.SkipWhile(Function(l) Not (l.EndsWith(" Ln") AndAlso l.Contains(Nom))).TakeWhile(Function(l) l <> "%AI5_EndLayer--").ToArray()
    End Function

    <Fact>
    Public Sub LissagesEnAI_LesIsolignesPrennentLesClassesDuSchemaEtTousLeursSegments()
        ' Bounds typed for a schema of three classes (GroupBox38, Panel64), the map drawn again,
        ' then one isoline of three points in the top class.
        Fform1.CheckBox39.Checked = False
        Dim Texte As String
        Try
            Texte = EnregistrerLissagesAI("lissages.ai", Sub()
                                                             ListArrayX.Clear() : ListArrayY.Clear()
                                                             ListArrayX.Add(New Double() {3, 1100, 1300, 1300})
                                                             ListArrayY.Add(New Double() {9, 1100, 1100, 1300})
                                                         End Sub, Sub()
                                                                      Fform1.GroupBox38.Enabled = True
                                                                      Fform1.NumericUpDown22.Value = 3
                                                                      For Each b In {"1", "4", "7", "10"} : Fform1.Panel64.Controls.Add(New TextBox With {.Text = b}) : Next
                                                                  End Sub)
        Finally
            Fform1.Panel4.Controls.Clear()
            Fform1.Panel64.Controls.Clear()
            Fform1.GroupBox38.Enabled = False
            Fform1.NumericUpDown22.Value = 5
            Fform1.CheckBox39.Checked = True
        End Try

        Dim Isoligne = Calque(Texte, RecoderTexteAI(RechercheResource("T0976")))
        Assert.Equal(2, Isoligne.Count(Function(l) l.EndsWith(" l")))
        Dim Attendue = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(Color.FromArgb(CouleurLissage_R(3, 3), CouleurLissage_G(3, 3), CouleurLissage_B(3, 3)))
        Assert.All(Isoligne.Where(Function(l) l.EndsWith(" XA")), Sub(l) Assert.Equal(Attendue, l))
    End Sub

    <Fact>
    Public Sub LissagesEnAI_UnCalqueDeSurfacesApresUnCalqueDeLignesFermeSesContours()
        ' Panel4 lists routes.L before cadre.S, all ticked: the frame still closes its outline with "s".
        Dim Texte As String
        Try
            Texte = EnregistrerLissagesAI("habillage.ai", Sub()
                                                              For Each Coche As CheckBox In Fform1.Panel4.Controls
                                                                  Coche.Checked = True
                                                              Next
                                                          End Sub)
        Finally
            ' Ticking a layer locks Panel4 until its colour is chosen.
            Fform1.Panel4.Controls.Clear()
            Fform1.Panel4.Enabled = True
        End Try

        Assert.Contains("S", Calque(Texte, "routes.L"))
        Dim Cadre = Calque(Texte, "cadre.S")
        Assert.Contains("s", Cadre)
        Assert.DoesNotContain("S", Cadre)
    End Sub

    ' The base map and a table of two counts, POP and EMP, both selected for circles (ListBox4).
    Private Sub OuvrirDeuxVariablesDeCercles()
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_" & vbTab & "EMP_Q_", "A1" & vbTab & "1200" & vbTab & "600",
                               "A2" & vbTab & "300" & vbTab & "100", "A3" & vbTab & "5000" & vbTab & "2500")
        ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat)
        YaMacroEnCours = False
        Fform1.ListBox4.SelectionMode = SelectionMode.MultiExtended
        Fform1.ListBox4.ClearSelected()
        Fform1.ListBox4.SelectedItems.Add("POP")
        Fform1.ListBox4.SelectedItems.Add("EMP")
        NumVarSelectCercle = Variable("POP")
    End Sub

    <Fact>
    Public Sub CerclesMultiplesEnAncienPostscript_LaLegendeNommeLesDeuxVariables()
        OuvrirDeuxVariablesDeCercles()
        ' Two variables in bi-proportional half circles (CheckBox31), saved under a name ending
        ' in 6 (the .a6 filter): an .ai file in the old PostScript form.
        Fform1.CheckBox31.Checked = True
        FichierChoisi = Path.Combine(Dossier, "cercles.a6")
        Try
            Fform1.Button45.PerformClick()
            Fform1.ToolStripMenuItem5.PerformClick()
        Finally
            Fform1.CheckBox31.Checked = False
            VieuxPostscript = False
        End Try

        Dim Legende = Calque(File.ReadAllText(Path.Combine(Dossier, "cercles.ai")), RecoderTexteAI(RechercheResource("T0303")))
        Assert.Contains(Legende, Function(l) l.StartsWith("(POP) Tx"))
        Assert.Contains(Legende, Function(l) l.StartsWith("(EMP) Tx"))
    End Sub

    <Fact>
    Public Sub ConvertKmlToKmz_RangeLeKmlSousDocKml()
        Dim Kml = EcrireTexte("carte.kml", "<kml/>")
        Dim Kmz = Path.Combine(Dossier, "carte.kmz")
        File.WriteAllText(Kmz, "ancien")

        ConvertKmlToKmz(Kml, Kmz)

        Dim Extrait = Path.Combine(Dossier, "kmz")
        ZipFile.ExtractToDirectory(Kmz, Extrait)
        Assert.Equal({"doc.kml"}, Directory.GetFiles(Extrait).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal("<kml/>", File.ReadAllText(Path.Combine(Extrait, "doc.kml")).Trim())
    End Sub

    <Fact>
    Public Sub AfficherCarteDansGoogleEarthPro_SansGoogleEarth_ProposeLeTelechargementEtEteintLeMenu()
        Fform1.ToolStripMenuItem31.Enabled = True

        AfficherCarteDansGoogleEarthPro()

        Assert.Single(Messages)
        Assert.False(Fform1.ToolStripMenuItem31.Enabled)
        Assert.False(YaGoogleEarthPro)
    End Sub

    <Fact>
    Public Sub AfficherDansInkscape_SansInkscape_LeDitEtEteintLeMenu()
        Fform1.ToolStripMenuItem30.Enabled = True

        Fform1.ToolStripMenuItem30.PerformClick()

        Assert.Single(Messages)
        Assert.False(Fform1.ToolStripMenuItem30.Enabled)
        Assert.False(YaInkscape)
    End Sub

    ' Saves the drawn map from the window's menu item; in macro mode the tracers take the file
    ' name from FichierCarteMacro instead of their save dialog.
    Private Sub EnregistrerPar(Menu As ToolStripMenuItem, Fichier As String)
        YaMacroEnCours = True
        FichierCarteMacro = Path.Combine(Dossier, Fichier)
        Try
            Menu.PerformClick()
        Finally
            YaMacroEnCours = False
        End Try
    End Sub

    <Fact>
    Public Sub EnregistrerEnSVG_UnFichierSvgzEstCompresseEnGzip()
        ExecuterCarte("CHORO", Nothing)

        EnregistrerPar(Fform1.ToolStripMenuItem15, "choro.svgz")

        Dim Octets = File.ReadAllBytes(Path.Combine(Dossier, "choro.svgz"))
        Assert.Equal({&H1F, &H8B}, Octets.Take(2).Select(Function(b) CInt(b)))
        Using Flux As New GZipStream(New MemoryStream(Octets), CompressionMode.Decompress)
            Assert.Contains("[TAUX=", New StreamReader(Flux).ReadToEnd())
        End Using
        ' The plain copy made for the compression is gone.
        Assert.False(File.Exists(Path.Combine(Dossier, "choro.svg")))
    End Sub

    <Fact>
    Public Sub CerclesMultiples_EnregistrerEnSVGZ_EstCompresseEnGzip()
        OuvrirDeuxVariablesDeCercles()
        TypeCarteEnCours = "CerclesMultiples"
        ' Half circles (two variables), the one multiple-circles map the SVG menu saves.
        Fform1.CheckBox31.Checked = True
        Try
            DistribuerCartes("Ecran", 1)
            FichierChoisi = Path.Combine(Dossier, "multiples.svgz")
            Fform1.ToolStripMenuItem15.PerformClick()
        Finally
            Fform1.CheckBox31.Checked = False
        End Try

        Using Flux As New GZipStream(File.OpenRead(FichierChoisi), CompressionMode.Decompress)
            Assert.Contains("</svg>", New StreamReader(Flux).ReadToEnd())
        End Using
        Assert.False(File.Exists(Path.Combine(Dossier, "multiples.svg")))
    End Sub

    <Fact>
    Public Sub CarteDesNuages_ChaquePointExporteTombeDansSonUnite()
        ExecuterCarte("NUAGES", Nothing)

        ' CoordNuagesAI are the dots the AI and SVG exports write; the units start at x = 1000.
        Dim Unites = CarteChoro.Skip(1).Where(Function(u) u.NumPointsNuages > 0).ToList()
        Assert.NotEmpty(Unites)
        For Each u In Unites
            Dim Contour = u.CoordChoroAI.Take(CInt(u.NumCoordAI)).ToList()
            For Each p In u.CoordNuagesAI.Skip(1).Take(CInt(u.NumPointsNuages))
                Assert.InRange(p.X, Contour.Min(Function(c) c.X), Contour.Max(Function(c) c.X))
                Assert.InRange(p.Y, Contour.Min(Function(c) c.Y), Contour.Max(Function(c) c.Y))
            Next
        Next
    End Sub

    <Fact>
    Public Sub CerclesAvecTableDesIdentifiants_SEnregistrentEnSVGEtEnAIAvecIdenXls()
        ExecuterCarte("CERCLES", Nothing)
        ' The identifiers table is asked for after the plain circles map was drawn.
        Fform1.CheckBox34.Checked = True
        Try
            EnregistrerPar(Fform1.ToolStripMenuItem15, "cercles.svg")
            EnregistrerPar(Fform1.ToolStripMenuItem5, "cercles.ai")
        Finally
            Fform1.CheckBox34.Checked = False
        End Try

        ' Each circle is numbered beside its marker, in SVG text and in Illustrator text.
        Dim Textes = XDocument.Load(Path.Combine(Dossier, "cercles.svg")).Descendants(XName.Get("tspan", "http://www.w3.org/2000/svg")).Select(Function(t) t.Value)
        Assert.Equal({"1", "2", "3"}, Textes.OrderBy(Function(t) t))
        Dim Ai = File.ReadAllText(Path.Combine(Dossier, "cercles.ai"))
        For Each n In {"1", "2", "3"}
            Assert.Contains("(" & n & ") Tx", Ai)
        Next
        Assert.True(File.Exists(Path.Combine(Dossier, "Iden.xls")))
    End Sub

    <Fact>
    Public Sub CopierDansLePressePapiers_TraceLaCarteDansClipboardEmfSansDialogue()
        ExecuterCarte("CHORO", Nothing)
        ' A name kept from an earlier save must not receive the drawing.
        Dim Ancien = EcrireTexte("ancien.ai", "ancien")
        FichierCarteMacro = Ancien
        Dim Documents = CheminMesDocuments
        CheminMesDocuments = Directory.CreateDirectory(Path.Combine(Dossier, "docs")).FullName
        Dim Avant = Messages.Count
        Try
            Fform1.ToolStripMenuItem18.PerformClick()
        Finally
            CheminMesDocuments = Documents
            ' The map's Graphics on the metafile is let go here, not by Mono's finalizer at exit.
            AffichageCarte.Dispose()
        End Try

        Assert.Equal("ancien", File.ReadAllText(Ancien).Trim())
        Assert.False(YaCarteClipboard)
        ' (Mono's GDI+ takes the name with its backslash as it is.)
        Assert.NotEmpty(Directory.GetFiles(Dossier, "*clipboard.emf", SearchOption.AllDirectories))
        ' Mono's GDI+ writes an empty EMF (README): then a message says why nothing was copied.
        Assert.True(Clipboard.ContainsData(DataFormats.EnhancedMetafile) OrElse Messages.Count = Avant + 1)
    End Sub

    Private DossierChoisi As String
    Private FichierChoisi As String

    ' Mono's folder dialog is a CommonDialog form: the folder is chosen, then OK. Its save dialog
    ' takes FichierChoisi in the name box.
    Protected Overrides Function Repondre(Fenetre As Form) As Boolean
        Dim Champ = Fenetre.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim Sauver = TryCast(Champ?.GetValue(Fenetre), SaveFileDialog)
        If FichierChoisi IsNot Nothing AndAlso Sauver IsNot Nothing Then
            CType(GetType(FileDialog).GetField("fileNameComboBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Sauver), ComboBox).Text = FichierChoisi
            Fenetre.AcceptButton.PerformClick()
            Return True
        End If
        Dim Dialogue = TryCast(Champ?.GetValue(Fenetre), FolderBrowserDialog)
        If Dialogue Is Nothing Then Return False
        Dialogue.SelectedPath = DossierChoisi
        Fenetre.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub AffichageMultiple_EnregistrerEnEMF_CopieLesQuatreCadresDansLeDossierChoisi()
        ' The metafiles of the four frames, as the multiple display leaves them.
        Directory.CreateDirectory(DossierAlias)
        Dim Cadres = Enumerable.Range(1, 4).Select(Function(i) Path.Combine(DossierAlias, "CarteMetafile" & i & ".emf")).ToList()
        For i = 0 To 3
            File.WriteAllText(Cadres(i), "cadre " & (i + 1))
        Next
        DossierChoisi = Path.Combine(Dossier, "multiple")
        YaAffichageMultiple = True
        Fform1.ToolStripMenuItem4.Enabled = True
        Try
            Fform1.ToolStripMenuItem4.PerformClick()
        Finally
            YaAffichageMultiple = False
            Cadres.ForEach(Sub(f) File.Delete(f))
        End Try

        For i = 1 To 4
            Assert.Equal("cadre " & i, File.ReadAllText(Path.Combine(DossierChoisi, RechercheResource("T0101") & " n°" & i & ".emf")))
        Next
    End Sub

    <Fact>
    Public Sub AffichageMultiple_EnregistrerEnSVG_RejoueChaqueCadreAvecSaCarte()
        ExecuterCarte("CHORO", Nothing)
        DossierChoisi = Path.Combine(Dossier, "multiple")
        ' Frames 3 and 4 stay empty (other tests draw in them).
        Fform1.PictureBox21.Image = Nothing
        Fform1.PictureBox22.Image = Nothing
        Try
            Fform1.RadioButton44.PerformClick()
            Fform1.ListBox1.SelectedItem = "TAUX"
            Fform1.Button5.PerformClick()
            Fform1.RadioButton45.PerformClick()
            Fform1.ListBox4.SelectedItem = "POP"
            Fform1.Button6.PerformClick()
            Fform1.ToolStripMenuItem15.PerformClick()
        Finally
            YaAffichageMultiple = False
        End Try

        ' One file a frame, each with its own map, and the merged file holding both.
        Dim Cadre1 = File.ReadAllText(Path.Combine(DossierChoisi, RechercheResource("T0101") & " n°1.svg"))
        Dim Cadre2 = File.ReadAllText(Path.Combine(DossierChoisi, RechercheResource("T0101") & " n°2.svg"))
        Assert.Contains("[TAUX=  12.5]", Cadre1)
        Assert.Contains("[POP=  5000]", Cadre2)
        Assert.DoesNotContain("[TAUX=", Cadre2)
        Dim Profils = File.ReadAllText(Path.Combine(DossierChoisi, RechercheResource("T0285") & ".svg"))
        Assert.Contains("[TAUX=  12.5]", Profils)
        Assert.Contains("[POP=  5000]", Profils)
        ' The circles layer carries Inkscape's label, numbered and placed like the other layers.
        Dim Lignes = Profils.Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Dim i = Array.IndexOf(Lignes, "inkscape:label=""[4]POP""")
        Assert.True(i > 0)
        Assert.StartsWith("transform=", Lignes(i - 1))
    End Sub

    <Fact>
    Public Sub CarteEnBandes_EnregistrerEnSVG_PasseParLaConversionDuMetafichier()
        ExecuterCarte("CHORO", Nothing)
        ' The band options are set by hand, then the band map is drawn (Button98).
        Fform1.Button96.PerformClick()
        Fform1.NumericUpDown18.Value = 4
        Fform1.NumericUpDown20.Value = 2
        Fform1.NumericUpDown19.Value = 1
        Fform1.RadioButton74.Checked = True
        Fform1.Panel57.Controls.OfType(Of CheckBox)().ToList().ForEach(Sub(c) c.Checked = True)
        Fform1.Button98.PerformClick()
        Assert.Equal("Bandes", TypeCarteEnCours)
        Dim Temp = Path.Combine(DossierAlias, "Temp.svg")
        Directory.CreateDirectory(DossierAlias)
        File.Delete(Temp)

        ' As the Inkscape item asks it: Temp.svg without a dialog.
        YaInkscape = True
        Try
            ' Mono's GDI+ leaves the temporary EMF empty (README), so the conversion stops at its
            ' first record here; the file it converts into is opened first.
            Record.Exception(Sub() Fform1.ToolStripMenuItem15.PerformClick())
        Finally
            YaInkscape = False
            AffichageCarte.Dispose()
        End Try

        Assert.True(File.Exists(Temp))
        File.Delete(Temp)
    End Sub
    <Fact>
    Public Sub LignesEnSVG_LeCalqueDeSurfacesApresUnCalqueDeLignesFermeSesContours()
        ' Panel4 lists routes.L, then zones.S, the ticked layer with the most units; the outlines
        ' (CheckBox3) are on, as the window starts.
        Dim Fond = EcrireTexte("routes.ai", "%!PS-Adobe-3.0", "%AI5_BeginLayer", "(routes.L) Ln",
                               "1000 1000 m", "1500 1000 l", "S", "/AdobeNoteAttribute (L1) XT",
                               "1000 1000 m", "1000 1500 l", "S", "/AdobeNoteAttribute (L2) XT", "%AI5_EndLayer--",
                               "%AI5_BeginLayer", "(zones.S) Ln",
                               "900 900 m", "900 1200 l", "1200 1200 l", "s", "/AdobeNoteAttribute (Z1) XT",
                               "1200 900 m", "1200 1200 l", "1600 1200 l", "s", "/AdobeNoteAttribute (Z2) XT",
                               "900 1200 m", "900 1600 l", "1200 1600 l", "s", "/AdobeNoteAttribute (Z3) XT", "%AI5_EndLayer--", "%%EOF")
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_", "L1" & vbTab & "40", "L2" & vbTab & "10")
        Try
            ExecuterLignesMacro("FOND=" & Fond, "STATIS=" & Stat, "LIGNES", "VARSYMBOLES=POP")
            YaMacroEnCours = False
            HabillageListerCalques()
            For Each Coche As CheckBox In Fform1.Panel4.Controls
                Coche.Checked = True
            Next
            DistribuerCartes("Ecran", 1)
            EnregistrerPar(Fform1.ToolStripMenuItem15, "lignes.svg")
        Finally
            ' Ticking a layer locks Panel4 until its colour is chosen.
            Fform1.Panel4.Controls.Clear()
            Fform1.Panel4.Enabled = True
        End Try

        ' The roads stay open lines; the zones after them close their outlines (z).
        Dim Svg As XNamespace = "http://www.w3.org/2000/svg"
        Dim Calques = XDocument.Load(Path.Combine(Dossier, "lignes.svg")).Descendants(Svg + "g").
            Where(Function(g) g.Attribute("id") IsNot Nothing).ToDictionary(Function(g) CStr(g.Attribute("id")))
        Assert.All(Calques("routes.L").Elements(Svg + "path"), Sub(r) Assert.DoesNotContain("z", CStr(r.Attribute("d"))))
        Dim Zones = Calques("zones.S").Elements(Svg + "path").ToList()
        Assert.Equal(3, Zones.Count)
        Assert.All(Zones, Sub(z) Assert.EndsWith("z", CStr(z.Attribute("d")).TrimEnd()))
    End Sub
    <Fact>
    Public Sub EnregistrerCarteKML_UnNomOuUneModaliteAvecChevronOuEsperluetteResteDuXmlBienForme()
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "NOM" & vbTab & "CAT<Z>_N_", "A1" & vbTab & "Bourg <Nord>" & vbTab & "prés & bois",
                               "A2" & vbTab & "Val" & vbTab & "rural", "A3" & vbTab & "Port" & vbTab & "rural")
        ExecuterLignesMacro("FOND=" & EcrireFond(), "STATIS=" & Stat, "CHORO", "VARCOULEURS=CAT<Z>")
        FondEnDegres()

        ' The variable is the first balloon datum, the name the placemark's and the third, the category
        ' the sixth.
        Dim A1 = EnregistrerKML().Descendants(Kml + "Placemark").First()
        Assert.Equal("CAT<Z>", A1.Descendants(Kml + "Data").First().Value)
        Assert.Equal("Bourg <Nord>", A1.Element(Kml + "name").Value)
        Assert.Equal("Bourg <Nord>", A1.Descendants(Kml + "Data").ElementAt(2).Value)
        Assert.Equal("prés & bois", A1.Descendants(Kml + "Data").ElementAt(5).Value)
    End Sub
End Class
