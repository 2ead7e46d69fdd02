' Opening and importing data, and macros: shapefile import, AI base map read-back, text table join, merge of a second table, macro FOND/STATIS run.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Each test drives the program's global procedures and checks the globals they fill. Files meant
''' for the program's own open dialogs wait in the Fichiers queue, and Repondre hands them out as
''' the base class's timer meets each visible window.
''' </summary>
Public Class DataInTests
    Inherits EssaiProgramme

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test, after the base
    ''' constructor has reset the shared state.
    ''' </summary>
    Public Sub New()
        OKFichierGPKG = "NON"
    End Sub

    ' Files for the open dialogs, in the order they ask for them.
    Private ReadOnly Fichiers As New Queue(Of String)

    ' The DBF field choice (Form7) takes the identifier field and closes as "Valider" does; an open
    ' dialog takes the next file.
    Protected Overrides Function Repondre(Fenetre As Form) As Boolean
        ' A window with an accept button, met while files are still queued, is handled as an open
        ' dialog. It gets at most one file and is then accepted. If it has no empty combo box, no
        ' file is taken but the button is still clicked.
        If Fichiers.Count > 0 AndAlso Fenetre.AcceptButton IsNot Nothing Then
            ' The stack walks the control tree depth first: the last control pushed is searched
            ' first, and nested controls are pushed as their parent is popped.
            Dim Champs = New Stack(Of Control)(Fenetre.Controls.Cast(Of Control))
            Do While Champs.Count > 0
                Dim c = Champs.Pop()
                ' The exact type test leaves out classes derived from ComboBox. Only an empty box
                ' takes a file, so a box already holding a path is left as it is.
                If c.GetType() Is GetType(ComboBox) AndAlso c.Text = "" Then c.Text = Fichiers.Dequeue() : Exit Do
                For Each e As Control In c.Controls : Champs.Push(e) : Next
            Loop
            ' The file is placed before the click, so the dialog closes with that path as its
            ' answer.
            Fenetre.AcceptButton.PerformClick()
            Return True
        End If
        ' This is reached once the queue is empty, or when the window has no accept button. Any
        ' window other than Form7 goes back to the base timer's message box check.
        If Fenetre.GetType().Name <> "Form7" Then Return False
        CType(Fenetre.Controls.Find("ListBox2", True)(0), ListBox).Items.Add("CODE")
        ' Closing the window directly, and returning True, keeps the base timer from handling
        ' Form7 again on the same tick.
        Fenetre.Close()
        Return True
    End Function

    ' --- a small shapefile (.shp/.shx/.dbf), written here byte by byte ---

    Private Structure Forme
        ''' <summary>
        ''' This goes to the DBF's first field, padded to 10 characters. A longer code would change
        ''' the record length.
        ''' </summary>
        Dim Code As String
        Dim Pop As Integer
        ''' <summary>
        ''' Each inner array is one ring, and all its points are written in order. A one-point part
        ''' is used for the Point shape type.
        ''' </summary>
        Dim Parties As PointF()()
    End Structure

    ''' <summary>
    ''' Example: Carre(1000, 1000, 500) gives (1000,1000), (1000,1500), (1500,1500), (1500,1000),
    ''' then (1000,1000) again to close the ring.
    ''' </summary>
    Private Shared Function Carre(x As Single, y As Single, cote As Single) As PointF()
        ' Closed ring, clockwise as the format wants for outer rings.
        Return {New PointF(x, y), New PointF(x, y + cote), New PointF(x + cote, y + cote), New PointF(x + cote, y), New PointF(x, y)}
    End Function

    ''' <summary>
    ''' Reversing BitConverter's bytes gives big-endian order on a little-endian machine. The
    ''' shapefile format stores the file code, the lengths and the record numbers big-endian;
    ''' BinaryWriter writes everything else little-endian.
    ''' </summary>
    Private Shared Sub EcrireEntierBE(w As BinaryWriter, v As Integer)
        Dim b = BitConverter.GetBytes(v)
        Array.Reverse(b)
        w.Write(b)
    End Sub

    ''' <summary>
    ''' Each record's content is built in memory first, because its byte length is needed for the
    ''' .shp header, the record headers and the .shx offsets. The .shp, .shx and .dbf files are then
    ''' written with every length counted in 16-bit words.
    ''' </summary>
    Private Shared Sub EcrireShapefile(Chemin As String, Formes As Forme(), Optional TypeFormes As Integer = 5, Optional ChampPop As String = "POP")
        Dim Contenus As New List(Of Byte())
        For Each f In Formes
            Using ms As New MemoryStream(), w As New BinaryWriter(ms)
                ' The parts are flattened into one point array. The parts index array below points
                ' into it.
                Dim Points = f.Parties.SelectMany(Function(p) p).ToArray()
                w.Write(TypeFormes)
                ' Type 1 (Point) content is the type plus one X,Y pair, 20 bytes in all, taken
                ' from the first point. Any other type is written in the polygon layout.
                If TypeFormes = 1 Then
                    w.Write(CDbl(Points(0).X)) : w.Write(CDbl(Points(0).Y))
                    w.Flush()
                    Contenus.Add(ms.ToArray())
                    Continue For
                End If
                ' The record's bounding box, Xmin, Ymin, Xmax, Ymax, as doubles over every point
                ' of every part.
                w.Write(CDbl(Points.Min(Function(p) p.X))) : w.Write(CDbl(Points.Min(Function(p) p.Y)))
                w.Write(CDbl(Points.Max(Function(p) p.X))) : w.Write(CDbl(Points.Max(Function(p) p.Y)))
                w.Write(f.Parties.Length) : w.Write(Points.Length)
                ' Each part's entry is the index of its first point in the flattened array. For
                ' A2, whose two rings have five points each, the entries are 0 and 5.
                Dim Debut = 0
                For Each p In f.Parties
                    w.Write(Debut)
                    Debut += p.Length
                Next
                For Each p In Points
                    w.Write(CDbl(p.X)) : w.Write(CDbl(p.Y))
                Next
                ' The writer is flushed so the stream holds every byte before ToArray copies it.
                w.Flush()
                Contenus.Add(ms.ToArray())
            End Using
        Next
        ' The header is 100 bytes: file code 9994 and five unused ints, the file length (both
        ' big-endian), then version 1000 and the shape type. The last 64 zero bytes fill the eight
        ' bounding-box doubles.
        Dim EnTete = Sub(w As BinaryWriter, LongueurMots As Integer)
                         EcrireEntierBE(w, 9994)
                         w.Write(New Byte(19) {})
                         EcrireEntierBE(w, LongueurMots)
                         w.Write(1000) : w.Write(TypeFormes)
                         w.Write(New Byte(63) {})
                     End Sub
        ' The length is in bytes: the header plus an 8-byte header and the content for each
        ' record. For TroisCommunes the contents are 128, 212 and 128 bytes, giving 100 + 24 + 468
        ' = 592 bytes, or 296 words.
        Dim LongueurShp = 100 + Contenus.Sum(Function(c) 8 + c.Length)
        Using w As New BinaryWriter(File.Create(Chemin & ".shp"))
            EnTete(w, LongueurShp \ 2)
            For i = 0 To Contenus.Count - 1
                ' Record numbers start at 1. The content length excludes the 8-byte record header
                ' and is in words; polygon and point contents always have an even byte count.
                EcrireEntierBE(w, i + 1) : EcrireEntierBE(w, Contenus(i).Length \ 2)
                w.Write(Contenus(i))
            Next
        End Using
        Using w As New BinaryWriter(File.Create(Chemin & ".shx"))
            EnTete(w, (100 + 8 * Contenus.Count) \ 2)
            ' The first record starts right after the 100-byte header, at word 50. With 128-byte
            ' contents, the next record starts at byte 236, which is word 118.
            Dim Position = 100
            For Each c In Contenus
                EcrireEntierBE(w, Position \ 2) : EcrireEntierBE(w, c.Length \ 2)
                Position += 8 + c.Length
            Next
        End Using
        ' dBASE III table: CODE (C, 10) and POP (N, 8).
        Using w As New BinaryWriter(File.Create(Chemin & ".dbf"))
            ' Version byte 3 (dBASE III), followed by the three last-update date bytes.
            w.Write(CByte(3)) : w.Write(New Byte() {124, 1, 1})
            ' Record count, then the header length: 32 bytes, two 32-byte field descriptors and
            ' the 0x0D terminator, 97 in all. Then the record length: the deletion flag, 10 and 8,
            ' 19 in all.
            w.Write(Formes.Length) : w.Write(CShort(32 + 2 * 32 + 1)) : w.Write(CShort(1 + 10 + 8))
            ' Twenty reserved bytes complete the 32-byte file header (1 + 3 + 4 + 2 + 2 + 20).
            w.Write(New Byte(19) {})
            For Each Champ In {Tuple.Create("CODE", "C"c, 10), Tuple.Create(ChampPop, "N"c, 8)}
                ' Nom(10) holds 11 bytes, the name's fixed width, zero-padded. PÔP takes 4 UTF-8
                ' bytes. A name over 11 bytes would make CopyTo throw.
                Dim Nom(10) As Byte
                Encoding.UTF8.GetBytes(Champ.Item1).CopyTo(Nom, 0)
                ' Each descriptor is 32 bytes: the name (11), the type character (1), a 4-byte
                ' field address, the length (1), the decimal count of 0 (1) and 14 reserved bytes.
                w.Write(Nom) : w.Write(CByte(AscW(Champ.Item2))) : w.Write(New Byte(3) {})
                w.Write(CByte(Champ.Item3)) : w.Write(CByte(0)) : w.Write(New Byte(13) {})
            Next
            w.Write(CByte(13))
            For Each f In Formes
                ' The leading space marks the record as not deleted. Example: " A1        " and "
                ' 1200" make the 19 bytes of A1.
                w.Write(Encoding.ASCII.GetBytes(" " & f.Code.PadRight(10) & f.Pop.ToString().PadLeft(8)))
            Next
            ' 0x1A ends the dBASE file.
            w.Write(CByte(26))
        End Using
    End Sub

    ''' <summary>
    ''' The squares touch: A1 spans 1000–1500 in both x and y; A2 spans 1500–2000 with an island at
    ''' 2100–2200 by 1100–1200; A3 spans x 1000–2000 and y 1500–2500. The whole extent is 1000,1000
    ''' to 2200,2500.
    ''' </summary>
    Private Function TroisCommunes() As Forme()
        ' A2 has two parts (an island), so two polygons share its identifier.
        Return {New Forme With {.Code = "A1", .Pop = 1200, .Parties = {Carre(1000, 1000, 500)}},
                New Forme With {.Code = "A2", .Pop = 300, .Parties = {Carre(1500, 1000, 500), Carre(2100, 1100, 100)}},
                New Forme With {.Code = "A3", .Pop = 5000, .Parties = {Carre(1000, 1500, 1000)}}}
    End Function

    ''' <summary>
    ''' The shapefile goes in Dossier\Region and ImporterFichierSHP reads it through FichierSHP. The
    ''' folder is returned because the tests look there for the written base map and the DataImport
    ''' tables.
    ''' </summary>
    Private Function Importer(Formes As Forme(), Optional Couche As String = "communes", Optional TypeFormes As Integer = 5) As String
        Dim Rep = Path.Combine(Dossier, "Region")
        Directory.CreateDirectory(Rep)
        EcrireShapefile(Path.Combine(Rep, Couche), Formes, TypeFormes)
        FichierSHP = Path.Combine(Rep, Couche & ".shp")
        ImporterFichierSHP()
        Return Rep
    End Function

    Private Shared Function Unite(Calque As Integer, Iden As String) As DataAI
        ' DataCalque starts at index 1, so Skip(1) drops the empty slot. First returns the first
        ' polygon with the identifier, which for a two-part unit such as A2 is its first part, and
        ' it throws when none matches.
        Return FondAI(Calque).DataCalque.Skip(1).First(Function(u) u.Iden = Iden)
    End Function

    ' --- each way data comes in ---

    <Fact>
    Public Sub ImporterFichierSHP_EcritLeFondAIEtLeTableauDesDonnees()
        Dim Rep = Importer(TroisCommunes())

        ' Messages holds each message box the base timer met, so an empty list means the program
        ' raised none.
        Assert.Empty(Messages)
        Assert.Equal(1, NumCalquesAI)
        Assert.False(YaFondCoordGeo)
        ' The program builds the path with a backslash; the replace lets the comparison hold on
        ' either separator.
        Assert.Equal(Path.Combine(Rep, "Region_Rennodex.AI"), FichierFond.Replace("\", Path.DirectorySeparatorChar))
        Assert.True(File.Exists(FichierFond))
        Dim Donnees = File.ReadAllLines(Path.Combine(Rep, "DataImport", "communes[Data].txt"))
        Assert.Equal("Iden" & vbTab & "CODE" & vbTab & "POP" & vbTab & "SEQUENCE" & vbTab & "PREFIXE/SEQUENCE", Donnees(0))
        ' Row 0 is the header, so row 2 is A2, the second shape written.
        Assert.Equal("A2" & vbTab & "A2" & vbTab & "300" & vbTab & "2" & vbTab & "COMMUNES2", Donnees(2))
        ' A2 counts 2 polygons because its record has two parts.
        Assert.Equal({"Iden" & vbTab & "NbPolygones", "A1" & vbTab & "1", "A2" & vbTab & "2", "A3" & vbTab & "1"},
                     File.ReadAllLines(Path.Combine(Rep, "DataImport", "communes[NbPolygones].txt")))
    End Sub

    <Fact>
    Public Sub ImporterFichierSHP_NomDeChampAccentue_LitLesValeursDesChamps()
        ' The DBF names its second field PÔP in UTF-8, two bytes for Ô.
        Dim Rep = Path.Combine(Dossier, "Region")
        Directory.CreateDirectory(Rep)
        ' The named argument changes only the second field's name. The values and records stay
        ' those of TroisCommunes.
        EcrireShapefile(Path.Combine(Rep, "communes"), TroisCommunes(), ChampPop:="PÔP")
        FichierSHP = Path.Combine(Rep, "communes.shp")
        ImporterFichierSHP()

        Dim Donnees = File.ReadAllLines(Path.Combine(Rep, "DataImport", "communes[Data].txt"))
        ' The same row as with an ASCII field name is expected, so the two-byte Ô must not shift
        ' the name or the values.
        Assert.Equal("A2" & vbTab & "A2" & vbTab & "300" & vbTab & "2" & vbTab & "COMMUNES2", Donnees(2))
    End Sub

    <Fact>
    Public Sub ChaineEncoding_RelitEnUTF8UnChampLuOctetParOctet()
        ' As LireDBF2 reads a field: one character a byte (code page 28591).
        Dim Lu = System.Text.Encoding.GetEncoding(28591).GetString(System.Text.Encoding.UTF8.GetBytes("ÉTAMPES"))
        ' É is two UTF-8 bytes, so Lu is 8 characters long for the 7 letters, one character for
        ' each byte.
        Assert.Equal("ÉTAMPES", ChaineEncoding(Lu, "UTF-8"))
    End Sub

    <Fact>
    Public Sub AI_LireFichier_RelitLeFondEcritParLImportation()
        Importer(TroisCommunes())

        AI_LireFichier(FichierFond)

        Assert.Equal(1, NumCalquesAI)
        ' The layer is named after the shapefile, followed by ".S".
        Assert.Equal("communes.S", FondAI(1).NomCalqueAI)
        Assert.Equal(".S", FondAI(1).TypeCalque)
        ' The count is of polygons, not identifiers: A2's two parts make four units for three
        ' codes.
        Assert.Equal(4L, FondAI(1).NumUnitesCalqueAI)
        Assert.Equal({"A1", "A2", "A2", "A3"}, FondAI(1).DataCalque.Skip(1).Select(Function(u) u.Iden))
        Dim A1 = Unite(1, "A1")
        ' The shapefile ring has five points, but only four corners come back: the repeated
        ' closing point is not kept.
        Assert.Equal({New PointF(1000, 1000), New PointF(1000, 1500), New PointF(1500, 1500), New PointF(1500, 1000)}, A1.CoordAI.Skip(1))
        Assert.Equal(2L, Unite(1, "A2").Segment)
        ' These are the bounds worked out for TroisCommunes, with A2's island setting Xmax at 2200
        ' and A3 setting Ymax at 2500.
        Assert.Equal({1000.0, 1000.0, 2200.0, 2500.0}, {XminTousCalques, YminTousCalques, XmaxTousCalques, YmaxTousCalques})
        ' Screen y grows downward: A3 (map y 1500) is drawn above A1 (map y 1000).
        Assert.True(FondAI(1).DataCalque(4).CoordEcran(1).Y < A1.CoordEcran(1).Y)
    End Sub

    <Fact>
    Public Sub Jointure_RelieLeTableauTexteAuxUnitesDuFond()
        Importer(TroisCommunes())
        ' The _Q_ and _R_ suffixes carry the type of each column. Z9 has no unit on the map, and
        ' A2 has no row in the table.
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_" & vbTab & "TAUX_R_", "A1" & vbTab & "1200" & vbTab & "2.5",
                               "A3" & vbTab & "5000" & vbTab & "0.75", "Z9" & vbTab & "7" & vbTab & "1.5")

        ' The order matters: the table is read and typed and the base map read before Jointure
        ' links the two.
        StatLireFichierTexte(Stat)
        StatTyperVariable()
        AI_LireFichier(FichierFond)
        Jointure()

        Assert.Empty(Messages)
        Assert.Equal(1, FondAI(1).MatchData)
        ' Two of the three data rows are counted: those of A1 and A3, while Z9 has no unit on the
        ' map.
        Assert.Equal(2L, NumLignesFichierStat)
        Assert.Equal({"1200", "2.5"}, Unite(1, "A1").Stat.ValeurStat.Skip(1))
        ' A2 is in the map but not in the table, so it is unmatched and its value is the missing
        ' marker. It counts once in NumManquantes even though it has two polygons.
        Assert.Equal(0, Unite(1, "A2").Stat.Matched)
        Assert.Equal(StringManquant, Unite(1, "A2").Stat.ValeurStat(1))
        Assert.Equal(1L, FondAI(1).NumManquantes)
        ' Variable names lose their type suffix. The quantity lands in ListBox4 and the ratio in
        ' ListBox1.
        Assert.Equal({"POP"}, Fform1.ListBox4.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal({"TAUX"}, Fform1.ListBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub FusionnerTabloStat_AjouteLesVariablesDuSecondTableau()
        Importer(TroisCommunes())
        StatLireFichierTexte(EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_", "A1" & vbTab & "1200", "A2" & vbTab & "300"))
        StatTyperVariable()
        AI_LireFichier(FichierFond)
        Jointure()
        ' A DENSI column of the merged table is stored as its logarithm.
        Dim Fusion = EcrireTexte("fusion.txt", "Iden" & vbTab & "EMPLOIS_Q_" & vbTab & "DENSITE_R_", "A2" & vbTab & "40" & vbTab & "100", "A3" & vbTab & "900" & vbTab & "2.5")

        ' FusionnerStatistiques without its file dialog: read, type, merge, join again.
        Dim Etape = Sub(Nom As String, Args As Object())
                        ' FICHIER_FUSION's procedures are shared and non-public, so they are found
                        ' by reflection and invoked with no instance.
                        GetType(FICHIER_FUSION).GetMethod(Nom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Args)
                    End Sub
        Etape("FusionStatLireFichierTexte", {Fusion})
        Etape("FusionStatTyperVariable", {})
        Etape("FusionnerTabloStat", {})
        ' Jointure runs again after the merge so each unit picks up the added columns.
        Jointure()

        Assert.Empty(Messages)
        Assert.Equal(3, NumVarStat)
        ' The merged variables come after the first table's one, in the order of the merged file's
        ' columns.
        Assert.Equal({"POP", "EMPLOIS", "DENSITE"}, NomVarStatSansType.Skip(1))
        Assert.Equal({"TypeQuantité", "TypeRapport"}, TypeStat.Skip(2))
        ' A1 is only in the first table, so both merged variables are missing for it.
        Assert.Equal({"1200", StringManquant, StringManquant}, Unite(1, "A1").Stat.ValeurStat.Skip(1))
        Assert.Equal({"300", "40"}, Unite(1, "A2").Stat.ValeurStat.Skip(1).Take(2))
        ' Val parses the stored text. Equality is checked to 6 decimals, and ln(100) is about
        ' 4.605170.
        Assert.Equal(Math.Log(100), Val(Unite(1, "A2").Stat.ValeurStat(3)), 6)
        ' A3 was only in the second table: it joins with the first variable missing.
        Assert.Equal({StringManquant, "900"}, Unite(1, "A3").Stat.ValeurStat.Skip(1).Take(2))
        ' The row count is the union of A1, A2 and A3 across both tables.
        Assert.Equal(3L, NumLignesFichierStat)
        ' Only the two merged variables are flagged as new.
        Assert.Equal({False, True, True}, NouvelleVariable.Skip(1))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_OuvreLeFondEtLesStatistiquesDesLignesFONDetSTATIS()
        Importer(TroisCommunes())
        ' FichierFond is saved and then cleared, so only the macro's FOND= line can open the base
        ' map again.
        Dim Fond = FichierFond
        FichierFond = ""
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_", "A1" & vbTab & "1200", "A2" & vbTab & "300", "A3" & vbTab & "5000")
        ' A macro file starts with the MacroRennodex line. Each following line is one command.
        FichierMacro = EcrireTexte("carte.txt", "MacroRennodex", "FOND=" & Fond, "STATIS=" & Stat)

        ' InclureMacro runs before ExecuterMacro, the same order ExecuterLignesMacro uses.
        InclureMacro()
        ExecuterMacro()

        Assert.Empty(Messages)
        Assert.True(YaFondEtStatsOuverts)
        Assert.Equal(Fond, FichierFondCMD)
        Assert.Equal(Stat, FichierStat)
        Assert.Equal(1, FondAI(1).MatchData)
        ' ValeurStat(1) is the table's only variable, POP.
        Assert.Equal("5000", Unite(1, "A3").Stat.ValeurStat(1))
    End Sub

    <Fact>
    Public Sub InclureMacro_LigneApresUnFichierInclusSansFinDeLigne_ResteUneCommande()
        ' The included file's last line, FOND=, ends without a line break.
        Dim Inclus = Path.Combine(Dossier, "fond.txt")
        ' WriteAllText adds no line break, unlike WriteAllLines used by EcrireTexte.
        File.WriteAllText(Inclus, "FOND=fond.ai")
        FichierMacro = EcrireTexte("carte.txt", "MacroRennodex", "INCLURE=" & Inclus, "STATIS=stat.txt")

        InclureMacro()
        ' This is set back to False, as the base constructor does, because this test stops before
        ' the macro runs.
        YaMacroEnCours = False

        ' The macro run reads the merged file, one command a line.
        Dim Lignes = File.ReadAllLines(FichierMacro)
        ' Both commands must stand as whole lines, not joined into one line after the included
        ' text.
        Assert.Contains("FOND=fond.ai", Lignes)
        Assert.Contains("STATIS=stat.txt", Lignes)
    End Sub

    <Fact>
    Public Sub Jointure_TableauSansTypes_ListeLesVariablesApresLeDialogueDesTypes()
        Dim Rep = Importer(TroisCommunes())
        Dim Fond = FichierFond
        FichierFond = ""

        ' The [Data].txt of the import carries no _Q_/_R_/_N_ in its column names, so the types
        ' dialog opens (a macro presses its Button2).
        ExecuterLignesMacro("FOND=" & Fond, "STATIS=" & Path.Combine(Rep, "DataImport", "communes[Data].txt"))

        Assert.Empty(Messages)
        ' The numeric columns POP and SEQUENCE go to ListBox4, while CODE and PREFIXE/SEQUENCE go
        ' to ListBox1.
        Assert.Equal({"POP", "SEQUENCE"}, Fform1.ListBox4.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal({"CODE", "PREFIXE/SEQUENCE"}, Fform1.ListBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub ExecuterMacro_AuPremierDemarrage_EcritDansLeDossierDesDocumentsCreeAuDemarrage()
        Importer(TroisCommunes())
        Dim Fond = FichierFond
        FichierFond = ""
        Dim Stat = EcrireTexte("stat.txt", "Iden" & vbTab & "POP_Q_", "A1" & vbTab & "1200", "A2" & vbTab & "300", "A3" & vbTab & "5000")
        ' A first start: the documents folder does not exist until the main window loads.
        CheminMesDocumentsRennodex = Path.Combine(Dossier, "Documents", "Rennodex alias") & Path.DirectorySeparatorChar
        ReDim ResourceTraduction(12000)
        ' Showing the window runs its Load, which creates the documents folder. It is hidden at
        ' once and disposed when the Using ends.
        Using Fenetre As New Form1()
            Fenetre.Show()
            Fenetre.Hide()
        End Using

        ExecuterLignesMacro("FOND=" & Fond, "STATIS=" & Stat)

        Assert.Empty(Messages)
        Assert.True(YaFondEtStatsOuverts)
        Assert.True(File.Exists(CheminMesDocumentsRennodex & "MacroGo.txt"))
    End Sub

    ' --- rules and branches they rest on ---

    <Fact>
    Public Sub ImporterFichierSHP_ProjetteEnMercatorUnFondEnLongitudesLatitudes()
        ' A one-degree square with corners at longitude 2–3 and latitude 48–49.
        Importer({New Forme With {.Code = "B1", .Pop = 10, .Parties = {Carre(2, 48, 1)}}})
        AI_LireFichier(FichierFond)
        CalculerCentresGeo()

        Assert.True(YaFondCoordGeo)
        ' FondCoordGeo keeps the shapefile's degrees, while CoordAI holds the projected values.
        Assert.Equal(New PointF(2, 48), FondCoordGeo(1).FondPolygone(1).Coord(1))
        Dim Coin = Unite(1, "B1").CoordAI(1)
        ' Mercator x is the equatorial radius times the longitude in radians: 6378137 × 2π/180 ≈
        ' 222639.
        Assert.Equal(6378137.0 * 2 * Math.PI / 180, Coin.X, 0)
        Assert.InRange(Coin.Y, 6070000.0F, 6080000.0F)
        ' The centres are in degrees: the middle of the square, at 2.5 and 48.5.
        Assert.Equal(2.5, CentresGeo(1)(1).X, 3)
        Assert.Equal(48.5, CentresGeo(1)(1).Y, 3)
    End Sub

    <Fact>
    Public Sub ImporterFichierSHP_CentreDUnTriangleALOuestDuMeridienOrigine()
        ' Clockwise like every outer ring: its centre of gravity is the mean of its corners, (-50, 30).
        Importer({New Forme With {.Code = "B1", .Pop = 10, .Parties = {New PointF() {New PointF(-70, 10), New PointF(-70, 70), New PointF(-10, 10), New PointF(-70, 10)}}}})
        AI_LireFichier(FichierFond)
        CalculerCentresGeo()

        ' CentresGeo(1)(1) is the centre of layer 1's first unit, in degrees like the base map.
        Assert.Equal(-50.0, CentresGeo(1)(1).X, 3)
        Assert.Equal(30.0, CentresGeo(1)(1).Y, 3)
    End Sub

    <Fact>
    Public Sub AI_LireFichier_LitLesCalquesTracesEtNotesDUnFichierExporte()
        ' As ENREGISTRER_CARTES_AI writes it (Str$ spacing, octal accents, notes "Iden Nom [...]"),
        ' with Unix line ends, a compound path carrying one note, a curve and a text-only layer.
        Dim Fichier = Path.Combine(Dossier, "carte.ai")
        ' The lines are joined with LF only, and code page 28591 writes each character as one
        ' byte.
        File.WriteAllText(Fichier, String.Join(vbLf, "%!PS-Adobe-3.0", "%%Creator: Rennodex V5 Windows", "%%EndSetup",
            "%AI5_BeginLayer", "1 1 1 1 0 0 1 255 79 79 Lb", "(D\351partements.S) Ln", "0 G", "0.2 w",
            "*u", " 10.5  20 m", " 30  20 l", " 30  40 L", " 10.5  40  10.5  30  10.5  20 c", "s", " 12  22 m", " 14  22 l", " 14  24 l", "s", "*U",
            "/AdobeNoteAttribute (D01 Ain [POP= 12]) XT",
            " 50  50 m", " 60  50 l", " 60  60 l", "s", "/AdobeNoteAttribute (D02) XT", "LB", "%AI5_EndLayer--",
            "%AI5_BeginLayer", "1 1 1 1 0 0 4 255 255 79 Lb", "(Legende) Ln", "0 To", "1 0 0 1 418.2 372.4 0 Tp", "(texte) Tx", "TO", "LB", "%AI5_EndLayer--",
            "%%EOF") & vbLf, Encoding.GetEncoding(28591))

        AI_LireFichier(Fichier)

        Assert.Equal(1, NumCalquesAI)
        Assert.Equal("Départements.S", FondAI(1).NomCalqueAI)
        ' The note after *U names both subpaths of the compound path, so D01 appears twice. The
        ' plain path before the second note becomes D02.
        Assert.Equal({"D01", "D01", "D02"}, FondAI(1).DataCalque.Skip(1).Select(Function(u) u.Iden))
        ' Each polygon of the compound path records 2, and the single path records 1.
        Assert.Equal({2L, 2L, 1L}, FondAI(1).DataCalque.Skip(1).Select(Function(u) u.Segment))
        ' The curve's two control points are dropped; only its end point, which closes the ring on
        ' (10.5, 20), is kept.
        Assert.Equal({New PointF(10.5, 20), New PointF(30, 20), New PointF(30, 40), New PointF(10.5, 20)}, FondAI(1).DataCalque(1).CoordAI.Skip(1))
        ' The bounds come from the traced layer alone. The text of the Legende layer, at 418.2 and
        ' 372.4, does not widen them, and that layer is not counted.
        Assert.Equal({10.5, 20.0, 60.0, 60.0}, {XminTousCalques, YminTousCalques, XmaxTousCalques, YmaxTousCalques})
    End Sub

    <Fact>
    Public Sub AI_Liens_TraceUnCalqueDeLignesEntreLesPointsDuTableauPointAPointB()
        ' Shape type 1 makes a point layer, named "villes".
        Importer({New Forme With {.Code = "P1", .Pop = 1, .Parties = {New PointF() {New PointF(1000, 1000)}}},
                  New Forme With {.Code = "P2", .Pop = 2, .Parties = {New PointF() {New PointF(2000, 1500)}}},
                  New Forme With {.Code = "P3", .Pop = 3, .Parties = {New PointF() {New PointF(3000, 3000)}}}}, "villes", 1)
        ' A PointA/PointB table gives the two ends of each link. P9 has no point on the map.
        FichierStat = EcrireTexte("flux.txt", "PointA" & vbTab & "PointB" & vbTab & "FLUX_Q_",
                                  "P1" & vbTab & "P2" & vbTab & "10", "P2" & vbTab & "P3" & vbTab & "5", "P1" & vbTab & "P9" & vbTab & "3")

        StatLireFichierTexte(FichierStat)
        StatTyperVariable()
        AI_LireFichier(FichierFond)
        ' AI_Liens runs after the base map is read, because it takes each link's ends from the
        ' point layer; Jointure then reaches both layers.
        AI_Liens()
        Jointure()

        Assert.Empty(Messages)
        Assert.True(YaLienNouveau)
        Assert.Equal({"villes.P", "flux.L"}, FondAI.Skip(1).Select(Function(c) c.NomCalqueAI))
        Assert.Equal(New PointF(2000, 1500), Unite(1, "P2").CoordAI(1))
        ' A link's identifier joins its two ends with a colon.
        Dim Lien = Unite(2, "P1:P2")
        Assert.Equal({New PointF(1000, 1000), New PointF(2000, 1500)}, Lien.CoordAI.Skip(1))
        ' The link's second screen point is the same as P2's, so the link ends exactly on its
        ' point.
        Assert.Equal(Unite(1, "P2").CoordEcran(1), Lien.CoordEcran(2))
        ' P1:P9 gives no link, because P9 is not on the map.
        Assert.Equal(2L, FondAI(2).NumUnitesCalqueAI)
        Assert.Equal(1, FondAI(2).MatchData)
        Assert.Equal("10", Lien.Stat.ValeurStat(1))
    End Sub

    <Fact>
    Public Sub StatTyperVariable_TypeLesColonnesDuTableauTireDuDBF()
        Dim Rep = Importer(TroisCommunes())

        StatLireFichierTexte(Path.Combine(Rep, "DataImport", "communes[Data].txt"))
        StatTyperVariable()

        Assert.Equal({"CODE_N_", "POP_Q_", "SEQUENCE_Q_", "PREFIXE/SEQUENCE_N_"}, NomVarStat.Skip(1))
        Assert.Equal({"TypeNominal", "TypeQuantité", "TypeQuantité", "TypeNominal"}, TypeStat.Skip(1))
        Assert.False(TypesVariablesDansNomsVariables)
        Assert.Equal({"A3", "A3", "5000"}, {TabloStat(3).Iden, TabloStat(3).ValeurStat(1), TabloStat(3).ValeurStat(2)})
    End Sub

    ' --- a new base map or table after a map, from the Fichier menu ---

    ' Columns x Lignes touching squares of 100, named Prefixe1... row by row from the bottom left,
    ' and their centres (where the graph draws its arcs).
    Private Function GrilleAI(Colonnes As Integer, Lignes As Integer, Prefixe As String) As String
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(grille.S) Ln"}
        Dim Centres As New List(Of String) From {"%AI5_EndLayer--", "%AI5_BeginLayer", "(centres.P) Ln"}
        For k = 0 To Colonnes * Lignes - 1
            Dim x = 1000 + (k Mod Colonnes) * 100, y = 1000 + (k \ Colonnes) * 100
            ' The square runs from (x, y) up, right, down and back again, and is filled before its
            ' note. Example: in a 3 × 3 grid, k = 4 is U5, from 1100,1100 to 1200,1200, with its
            ' centre at 1150,1150.
            Ai.AddRange({$"{x} {y} m", $"{x} {y + 100} L", $"{x + 100} {y + 100} L", $"{x + 100} {y} L", $"{x} {y} L", "f", $"/AdobeNoteAttribute ({Prefixe}{k + 1}) XT"})
            Centres.AddRange({$"{x + 50} {y + 50} m", $"/AdobeNoteAttribute ({Prefixe}{k + 1}) XT"})
        Next
        Centres.Add("%AI5_EndLayer--")
        ' The centres list starts by closing the squares' layer, so joining the two lists gives
        ' two layers, the second a point layer.
        Return EcrireTexte(Prefixe & ".ai", Ai.Concat(Centres).ToArray())
    End Function

    ' A table of these rows for the units Prefixe1, Prefixe2...
    Private Function Tableau(Nom As String, Variables As String, Prefixe As String, ParamArray Lignes As String()) As String
        ' Row k is given Prefixe(k+1). For example, the rows "9" and "1" under U become "U1 9" and
        ' "U2 1".
        Return EcrireTexte(Nom, {"Iden" & vbTab & Variables}.Concat(Lignes.Select(Function(v, k) $"{Prefixe}{k + 1}" & vbTab & v)).ToArray())
    End Function

    ' A menu item of Fichier, its open dialogs given these files; then a choropleth of Variable.
    Private Sub OuvrirEtTracer(Menu As ToolStripMenuItem, Variable As String, ParamArray Chemins As String())
        ' The files are queued before the click, because the menu's dialogs open modally during
        ' it. The base timer then answers each one with the next file, through Repondre.
        Array.ForEach(Chemins, AddressOf Fichiers.Enqueue)
        Menu.PerformClick()
        Fform1.ListBox1.SelectedItem = Variable
        Fform1.Button5.PerformClick()
    End Sub

    <Fact>
    Public Sub ChangerLeTableau_ApresUneChoroplethe_LaFenetreResteEtTraceLesCartesDuNouveau()
        ' POP is k and TAUX is k² for U1 to U9.
        OuvrirEtTracer(Fform1.MenuOuvrir, "TAUX", GrilleAI(3, 3, "U"), Tableau("t.txt", "POP_Q_" & vbTab & "TAUX_R_", "U", Enumerable.Range(1, 9).Select(Function(k) k & vbTab & k * k).ToArray()))
        Fichiers.Enqueue(Tableau("part.txt", "PART_R_", "U", "9", "1", "8", "2", "7", "3", "6", "4", "5"))
        Fform1.MenuChangerStatistiques.PerformClick()

        ' Before a variable of the new table is chosen: [Q6], the mouse over the map,
        ' Choroplèthe and Histogramme (hidden until a variable is chosen).
        Fform1.Button14.PerformClick()
        ' DataCalque(5) is U5. Its first screen point is the square's map corner 1100,1100.
        Dim U5 = FondAI(1).DataCalque(5).CoordEcran(1)
        ' OnMouseMove is protected, so it is reached by reflection. Going 5 pixels right and 5 up
        ' from the bottom-left corner (screen y grows downward) lands inside U5.
        Dim Survoler = Sub() GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Fform1.PictureBox3, {New MouseEventArgs(MouseButtons.None, 0, CInt(U5.X) + 5, CInt(U5.Y) - 5, 0)})
        Survoler()
        Fform1.Button5.PerformClick()
        Fform1.Button32.PerformClick()
        Fform1.ListBox1.SelectedItem = "PART"
        Fform1.Button5.PerformClick()
        Survoler()

        ' The recorded messages become the failure text.
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' Sorting by identifier puts U1 to U9 in order, so the values must be PART in the order of
        ' the file.
        Assert.Equal({9.0, 1, 8, 2, 7, 3, 6, 4, 5}, CarteChoro.Skip(1).OrderBy(Function(c) c.IdenChoro).Select(Function(c) c.ValeurStatChoro))
        ' U5 is the fifth row of part.txt, whose value is 7.
        Assert.Equal("U5 [PART= 7]", Fform1.Text)
    End Sub

    <Fact>
    Public Sub OuvrirUnAutreFond_GrapheAutocorrelationEtDiscontinuitesSuiventSesUnites()
        Fform1.CheckBox19.Checked = True      ' autocorrelation table
        Fform1.CheckBox25.Checked = True      ' contiguity graph
        Fform1.CheckBox41.Checked = True      ' discontinuities
        OuvrirEtTracer(Fform1.MenuOuvrir, "TAUX", GrilleAI(3, 3, "U"), Tableau("t33.txt", "TAUX_R_", "U", "2", "4", "5", "7", "10", "12", "15", "18", "30"))

        OuvrirEtTracer(Fform1.MenuOuvrir, "TAUX", GrilleAI(4, 3, "V"), Tableau("t43.txt", "TAUX_R_", "V", "1", "1", "2", "8", "1", "2", "3", "9", "4", "5", "9", "9"))
        ' Fform1 stays open for the whole run, so the boxes are cleared for the tests that follow.
        Fform1.CheckBox19.Checked = False
        Fform1.CheckBox25.Checked = False
        Fform1.CheckBox41.Checked = False

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' By hand on the 4 x 3 grid, 29 pairs of units touch by a side or a corner: Moran 0.3699,
        ' Geary 0.5113 at order 1.
        Assert.Equal(0.3699, AutoCorrMoran(1), 4)
        Assert.Equal(0.5113, AutoCorrGeary(1), 4)
        ' The graph links touching units of a class (V1, V2, V5 at 1; V8, V11, V12 at 9), only them.
        Dim Touchent = Function(Paire As String())
                           ' "V5" gives index 4, with its column at 4 Mod 4 and its row at 4 \ 4.
                           ' Two units touch when both their columns and their rows differ by at
                           ' most 1. For example, V8 (column 3, row 1) and V11 (column 2, row 2)
                           ' touch.
                           Dim a = CInt(Paire(0).Substring(1)) - 1, b = CInt(Paire(1).Substring(1)) - 1
                           Return Paire(0)(0) = "V"c AndAlso Paire(1)(0) = "V"c AndAlso Math.Abs(a Mod 4 - b Mod 4) <= 1 AndAlso Math.Abs(a \ 4 - b \ 4) <= 1
                       End Function
        ' Arcs are separated by '#', and the two units of an arc by '§'. The text before the first
        ' '#' and any empty piece are dropped.
        Dim Arcs = CoadjacencesChoro(nCartesCoadjacencesChoro).Split("#"c).Skip(1).Where(Function(a) a <> "").Select(Function(a) a.Split("§"c)).ToList()
        ' Each of the six pairs must be among the arcs, in the order shown. The arcs may hold
        ' more, and the next check makes each of them join touching V units.
        Assert.Subset(Arcs.Select(Function(a) a(0) & "§" & a(1)).ToHashSet(), {"V1§V2", "V1§V5", "V2§V5", "V11§V8", "V12§V8", "V11§V12"}.ToHashSet())
        Assert.All(Arcs, Sub(a) Assert.True(Touchent(a), String.Join("§", a)))
        ' The discontinuities lie on its 17 sides shared by two squares (3 x 3 across, 4 x 2 up),
        ' each kept once from either side.
        Dim Frontieres = FondDisc(0).DataCalque.Skip(1).Take(CInt(FondDisc(0).NumUnitesCalqueAI)).Select(Function(f) {f.IdenDiscA, f.IdenDiscB}).ToList()
        ' The grid has 9 sides between columns and 8 between rows, 17 in all, each seen from both
        ' of its squares, which gives 34.
        Assert.Equal(34, Frontieres.Count)
        Assert.All(Frontieres, Sub(f) Assert.True(Touchent(f), String.Join("§", f)))
    End Sub

    <Fact>
    Public Sub FusionStatAllouerMemoire_GranditLesLignesFusionneesAuDelaDuPremierBloc()
        ' A one-row table is loaded; the merged table being read has filled its first block of rows.
        ReDim TabloStat(1)
        ' The rows run from 0 to 10001, and the count of 10002 points one past the last slot.
        ReDim FusionTabloStat(10001)
        FusionNumLignesFichierStat = 10002
        GetType(FICHIER_FUSION).GetMethod("FusionStatAllouerMemoire", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)

        ' The merged rows must grow past the first block, and the new row must have its values
        ' array allocated.
        Assert.True(UBound(FusionTabloStat) >= 10002)
        Assert.NotNull(FusionTabloStat(10002).ValeurStat)
    End Sub

    <Fact>
    Public Sub FusionnerStatistiques_ExtensionRefuseePuisAnnuler_NeFusionneRienDePlus()
        OuvrirEtTracer(Fform1.MenuOuvrir, "TAUX", GrilleAI(3, 3, "U"), Tableau("t.txt", "TAUX_R_", "U", "1", "2", "3", "4", "5", "6", "7", "8", "9"))
        ' The first merge takes part.txt. The second takes part.xyz, an empty file whose extension
        ' is refused.
        Array.ForEach({Tableau("part.txt", "PART_R_", "U", "9", "1", "8", "2", "7", "3", "6", "4", "5"), EcrireTexte("part.xyz", "")}, AddressOf Fichiers.Enqueue)
        ' The open dialog that comes back after the .xyz is refused is cancelled.
        Dim Annuler As New Timer With {.Interval = 100}
        ' This only acts once the queue is empty, closing the visible DialogForm that opens again
        ' after the refusal.
        AddHandler Annuler.Tick, Sub() If Fichiers.Count = 0 Then Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")?.Close()
        Annuler.Start()
        Fform1.MenuFusionner.PerformClick()
        Fform1.MenuFusionner.PerformClick()
        Annuler.Stop()

        ' Only the first merge added a variable, and the refused file added nothing.
        Assert.Equal({"TAUX", "PART"}, NomVarStatSansType.Skip(1))
    End Sub
End Class
