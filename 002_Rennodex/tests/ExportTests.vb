' Map exports: AI and SVG saved by a macro's ENREGISTRERCARTE line, KML/KMZ for Google Earth.
Imports System.Drawing
Imports System.Globalization
Imports System.IO.Compression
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
End Class
