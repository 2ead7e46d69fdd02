' What the program does through the stand-ins of stubs/ (Excel through OleDb, SQL through ADOX/ADODB/OleDb, GeoJSON through ogr2ogr), run through the program's own routines.
Imports NPOI.SS.UserModel

''' <summary>
''' Each Fact runs on the state set up by EssaiProgramme, whose Dossier, Messages and dialog
''' handling through Repondre the three tests rely on.
''' </summary>
Public Class StandInsTests
    Inherits EssaiProgramme

    ' Answers the DBF field dialog (Form7) as the user does: the identifier field is chosen and
    ' validated.
    Protected Overrides Function Repondre(Fenetre As System.Windows.Forms.Form) As Boolean
        ' Returning False tells the caller that this override did not answer the window.
        If TypeOf Fenetre IsNot Form7 Then Return False
        Dim Dialogue = CType(Fenetre, Form7)
        Dialogue.ListBox2.Items.Add("CODE")
        ' PerformClick does nothing on a button that cannot be selected, so Button1 is shown first
        ' to make the click take effect.
        Dialogue.Button1.Show()
        Dialogue.Button1.PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Row n gets one cell per value at column c: a Double becomes a numeric cell, any other value
    ''' becomes text through CStr, and Nothing leaves the cell absent.
    ''' </summary>
    Private Shared Sub EcrireLigne(ByVal Feuille As ISheet, ByVal n As Integer, ParamArray Valeurs As Object())
        Dim Ligne = Feuille.CreateRow(n)
        For c As Integer = 0 To Valeurs.Length - 1
            If TypeOf Valeurs(c) Is Double Then
                Ligne.CreateCell(c).SetCellValue(CDbl(Valeurs(c)))
            ElseIf Valeurs(c) IsNot Nothing Then
                Ligne.CreateCell(c).SetCellValue(CStr(Valeurs(c)))
            End If
        Next
    End Sub

    <Fact>
    Public Sub StatLireFichierExcel_RemplitTabloStatDepuisLeClasseur()
        ' HSSFWorkbook writes the binary .xls format, which matches the file name used below.
        Dim Classeur As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim Feuille = Classeur.CreateSheet("Communes")
        EcrireLigne(Feuille, 0, "CODE", "POP_Q_", "TAUX_R_")
        EcrireLigne(Feuille, 1, "01001", 1200.0, 2.5)
        ' The Nothing in the last column leaves that cell absent, which is the blank case checked
        ' further down.
        EcrireLigne(Feuille, 2, "01002", 300.0, Nothing)
        EcrireLigne(Feuille, 3, "01003", 5000.0, 0.75)
        Dim Chemin As String = Path.Combine(Dossier, "stat.xls")
        ' The Using block closes the file before StatLireFichierExcel opens it.
        Using Flux As New FileStream(Chemin, FileMode.Create)
            Classeur.Write(Flux)
        End Using

        FICHIER_LIRE_EXCEL.StatLireFichierExcel(Chemin)

        Assert.Empty(Messages)
        Assert.Equal("Communes", NomFeuilleExcelSelectionnee)
        ' Three rows are counted: the header row is not one of them.
        Assert.Equal(3L, NumLignesFichierStat)
        ' The identifier column is not counted, so the three header cells give two variables,
        ' stored from index 1.
        Assert.Equal(2, NumVarStat)
        Assert.Equal({"POP_Q_", "TAUX_R_"}, {NomVarStat(1), NomVarStat(2)})
        Assert.Equal({"01001", "01002", "01003"}, {TabloStat(1).Iden, TabloStat(2).Iden, TabloStat(3).Iden})
        Assert.Equal({"1200", "2.5"}, {TabloStat(1).ValeurStat(1), TabloStat(1).ValeurStat(2)})
        ' An empty cell is a missing value.
        Assert.Equal(CStr(-1.0E+99), TabloStat(2).ValeurStat(2))
        Assert.Equal("0.75", TabloStat(3).ValeurStat(2))
    End Sub

    <Fact>
    Public Sub RequeteSql_ColorieLesUnitesQueLaRequeteRetient()
        ' Identifier, two variables, then the colour variable that the queries set.
        NomColFichierStat = {"", "CODE", "POP_Q_", "TAUX_R_", "COUL_N_"}
        NumColFichierStat = 4
        NumVarStat = 3
        NomVarStatSansType = {"", "POP", "TAUX", "COUL"}
        TypeStat = {"", "TypeQuantité", "TypeRapport", "TypeNominal"}
        NumVarSelectCouleur = 3
        NumLignesFichierStat = 3
        Dim Lignes = {New String() {"01001", "1200", "2.5"}, New String() {"01002", "300", "0.5"}, New String() {"01003", "5000", "1.25"}}
        ReDim TabloStat(3)
        For i As Integer = 1 To 3
            TabloStat(i).Matched = 1
            TabloStat(i).Iden = Lignes(i - 1)(0)
            ' The colour variable starts at "000" for every unit, so any other value must have
            ' come from the query.
            TabloStat(i).ValeurStat = {"", Lignes(i - 1)(1), Lignes(i - 1)(2), "000"}
        Next
        TrierIdentifiantsDonnees() ' as starting an exploration does (ExploInitialiser)
        TypeCarteEnCours = ""
        CalqueCarteSurface = 0 : CalqueCarteCercle = 0 : CalqueCarteLigne = 0

        ' CodeErreur starts at -1, so the assertion below fails unless ConstruireBDD writes 0.
        Dim CodeErreur As Long = -1, TexteErreur As String = ""
        SQL.ConstruireBDD(CodeErreur, TexteErreur)
        Assert.Equal(0L, CodeErreur)

        Fform1.CheckBox32.Checked = False
        Fform1.RichTextBox2.Text = "SELECT CODE FROM BDD WHERE POP > 1000 AND TAUX < 2 COUL2;"
        SQL.ExecuterRequeteSql()

        Assert.Empty(Messages)
        ' Only 01003 passes both conditions: 01001 has TAUX 2.5, which is not below 2, and 01002
        ' has POP 300, which is not above 1000. So only the third unit receives colour "002".
        Assert.Equal({"000", "000", "002"}, {TabloStat(1).ValeurStat(3), TabloStat(2).ValeurStat(3), TabloStat(3).ValeurStat(3)})
    End Sub

    <Fact>
    Public Sub ConvertirGEOJSON2SHP_ImporteLesZonesDuFichier()
        Dim DossierCarte As String = Path.Combine(Dossier, "carte")
        Directory.CreateDirectory(DossierCarte)
        FichierGPKG = Path.Combine(DossierCarte, "zones.geojson")
        File.WriteAllText(FichierGPKG,
            "{""type"":""FeatureCollection"",""features"":[" &
            "{""type"":""Feature"",""properties"":{""CODE"":""A1""},""geometry"":{""type"":""Polygon"",""coordinates"":[[[2,48],[3,48],[3,49],[2,49],[2,48]]]}}," &
            "{""type"":""Feature"",""properties"":{""CODE"":""B2""},""geometry"":{""type"":""Polygon"",""coordinates"":[[[3,48],[4,48],[4,49],[3,49],[3,48]]]}}]}")
        OKFichierGPKG = "GPKG"

        ' The program runs ogr2ogr from its own folder, which is the test runner's here.
        Dim Outil As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "ogr2ogr", "ogr2ogr.exe")
        ' OutilPose is True only when this test copies the tool, so the Finally block removes only
        ' what the test placed.
        Dim OutilPose As Boolean = Not File.Exists(Outil)
        If OutilPose Then
            Directory.CreateDirectory(Path.GetDirectoryName(Outil))
            ' CodeBase is a URI, and LocalPath turns it into the folder path of the test assembly.
            Dim DossierTests As String = Path.GetDirectoryName(New Uri(GetType(StandInsTests).Assembly.CodeBase).LocalPath)
            File.Copy(Path.Combine(DossierTests, "ogr2ogr", "ogr2ogr.exe"), Outil)
        End If
        Try
            ConvertirGEOJSON2SHP()
        Finally
            If OutilPose Then
                File.Delete(Outil)
                ' The folder is deleted only when it is empty, so a folder that also holds other
                ' entries stays.
                If Not Directory.EnumerateFileSystemEntries(Path.GetDirectoryName(Outil)).Any() Then Directory.Delete(Path.GetDirectoryName(Outil))
            End If
        End Try

        Assert.Empty(Messages)
        Assert.Equal(1, NumCalquesAI)
        ' The imported data is read from a DataImport folder beside the input, in a file named
        ' after the input's base name.
        Dim Donnees As String = File.ReadAllText(Path.GetDirectoryName(FichierGPKG) & "\DataImport\zones[Data].txt")
        Assert.Contains("A1", Donnees)
        Assert.Contains("B2", Donnees)
    End Sub

End Class
