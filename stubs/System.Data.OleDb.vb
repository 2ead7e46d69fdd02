' Stand-in for System.Data.OleDb with the ACE provider on Excel workbooks (Mono's OleDb is not implemented): workbooks read with ExcelDataReader, written with NPOI, SQL beyond "select * from [Feuille$]" run by SQLite.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    ''' <summary>A connection to one workbook, named by "Data Source" in the connection string.</summary>
    Public Class OleDbConnection

        ''' <summary>
        ''' The connection string is stored without any parsing, unlike the real OleDbConnection,
        ''' which parses it on assignment and throws ArgumentException when it is malformed.
        ''' </summary>
        Public Property ConnectionString As String
        Friend Property EstOuverte As Boolean

        ''' <summary>
        ''' Only this constructor is offered, where the real OleDbConnection also has a
        ''' parameterless one.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Friend ReadOnly Property Chemin As String
            Get
                Return ClasseurExcel.LireCle(ConnectionString, "Data Source")
            End Get
        End Property

        ''' <summary>HDR=No in the extended properties: the first row is data, the columns are F1, F2...</summary>
        Friend ReadOnly Property AvecEntetes As Boolean
            Get
                Dim Proprietes As String = ClasseurExcel.LireCle(ConnectionString, "Extended Properties")
                Return Not Regex.IsMatch(Proprietes, "HDR\s*=\s*No", RegexOptions.IgnoreCase)
            End Get
        End Property

        ''' <summary>
        ''' Calling Open on a connection that is already open just sets the flag again, unlike the
        ''' real class, which throws InvalidOperationException. A missing workbook gives
        ''' FileNotFoundException here, where the real provider raises OleDbException.
        ''' </summary>
        Public Sub Open()
            ClasseurExcel.VerifierFichier(Chemin)
            EstOuverte = True
        End Sub

        Public Sub Close()
            EstOuverte = False
        End Sub

        ''' <summary>
        ''' Dispose only closes the connection, and the class does not implement IDisposable as the
        ''' real OleDbConnection does, so it cannot stand in a Using block.
        ''' </summary>
        Public Sub Dispose()
            Close()
        End Sub

        ''' <summary>One row per worksheet, its table name in column 2 ("Feuil1$", or "'Ma feuille$'" when quoted).</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            If Not EstOuverte Then Throw New InvalidOperationException("La connexion n'est pas ouverte.")
            ' Only OleDbSchemaGuid.Tables is served, where the real connection accepts many schema
            ' GUIDs. The restrictions argument is ignored, so a filter such as a TABLE_TYPE of
            ' "TABLE" has no effect here.
            If schema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException("Schéma OleDb non pris en charge : " & schema.ToString())
            Dim Table As New DataTable("Tables")
            ' This table has four columns only; the real Tables schema rowset also has TABLE_GUID,
            ' DESCRIPTION, TABLE_PROPID, DATE_CREATED and DATE_MODIFIED.
            For Each Nom As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                Table.Columns.Add(Nom, GetType(String))
            Next
            Dim Noms As New List(Of String)
            For Each Feuille As String In ClasseurExcel.NomsFeuilles(Chemin)
                Dim NomTable As String = Feuille & "$"
                If Not Regex.IsMatch(Feuille, "^[\p{L}_][\p{L}\p{N}_]*$") Then NomTable = "'" & NomTable & "'"
                Noms.Add(NomTable)
            Next
            Noms.Sort(StringComparer.OrdinalIgnoreCase)
            For Each NomTable As String In Noms
                Table.Rows.Add(Nothing, Nothing, NomTable, "TABLE")
            Next
            Return Table
        End Function
    End Class

    Public Class OleDbDataAdapter

        Private ReadOnly Requete As String
        Private ReadOnly Connexion As OleDbConnection

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Requete = selectCommandText
            Connexion = selectConnection
        End Sub

        ''' <summary>Runs the query and adds its rows to the table "Table" of the data set; a closed connection is opened and closed again.</summary>
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Dim EtaitFermee As Boolean = Not Connexion.EstOuverte
            If EtaitFermee Then Connexion.Open()
            Try
                Dim Resultat As DataTable = ClasseurExcel.Interroger(Connexion.Chemin, Requete, Connexion.AvecEntetes)
                Resultat.TableName = "Table"
                If dataSet.Tables.Contains("Table") Then
                    dataSet.Tables("Table").Merge(Resultat, False, MissingSchemaAction.Add)
                Else
                    dataSet.Tables.Add(Resultat)
                End If
                Return Resultat.Rows.Count
            Finally
                If EtaitFermee Then Connexion.Close()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' The workbook side shared by the OleDb, ADODB and ADOX stand-ins. A sheet reads as the ACE
    ''' provider gives it with IMEX=1: headers from the first row ("." becomes "#", brackets become
    ''' parentheses, an empty header Fn), a column of numbers only as Double, any mixed column as text.
    ''' </summary>
    Friend NotInheritable Class ClasseurExcel

        ''' <summary>Column types declared through ADOX, by workbook path and table name.</summary>
        Private Shared ReadOnly TypesDeclares As New Dictionary(Of String, Dictionary(Of String, Integer))(StringComparer.OrdinalIgnoreCase)

        Friend Shared Function LireCle(ByVal ChaineConnexion As String, ByVal Cle As String) As String
            Dim Trouve = Regex.Match(If(ChaineConnexion, ""), "(?:^|;)\s*" & Regex.Escape(Cle) & "\s*=\s*(""[^""]*""|'[^']*'|[^;]*)", RegexOptions.IgnoreCase)
            If Not Trouve.Success Then Return ""
            Return Trouve.Groups(1).Value.Trim().Trim(""""c, "'"c)
        End Function

        Friend Shared Sub VerifierFichier(ByVal Chemin As String)
            If Chemin = "" OrElse Not File.Exists(Chemin) Then
                Throw New FileNotFoundException("Le classeur '" & Chemin & "' est introuvable.", Chemin)
            End If
        End Sub

        Friend Shared Function NomsFeuilles(ByVal Chemin As String) As List(Of String)
            VerifierFichier(Chemin)
            Dim Noms As New List(Of String)
            Using Flux As New FileStream(Chemin, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using Lecteur = Global.ExcelDataReader.ExcelReaderFactory.CreateReader(Flux)
                    Do
                        Noms.Add(Lecteur.Name)
                    Loop While Lecteur.NextResult()
                End Using
            End Using
            Return Noms
        End Function

        ''' <summary>Every worksheet of the workbook as a table named after the sheet.</summary>
        Friend Shared Function LireFeuilles(ByVal Chemin As String, ByVal AvecEntetes As Boolean) As List(Of DataTable)
            VerifierFichier(Chemin)
            Dim Feuilles As New List(Of DataTable)
            Using Flux As New FileStream(Chemin, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using Lecteur = Global.ExcelDataReader.ExcelReaderFactory.CreateReader(Flux)
                    Do
                        Dim Lignes As New List(Of Object())
                        While Lecteur.Read()
                            Dim Valeurs(Lecteur.FieldCount - 1) As Object
                            For i As Integer = 0 To Lecteur.FieldCount - 1
                                Valeurs(i) = Lecteur.GetValue(i)
                                If TypeOf Valeurs(i) Is String AndAlso CStr(Valeurs(i)) = "" Then Valeurs(i) = Nothing
                            Next
                            Lignes.Add(Valeurs)
                        End While
                        Feuilles.Add(ConstruireTable(Lecteur.Name, Lignes, AvecEntetes))
                    Loop While Lecteur.NextResult()
                End Using
            End Using
            Return Feuilles
        End Function

        Private Shared Function EstVide(ByVal Ligne As Object()) As Boolean
            Return Ligne.All(Function(v) v Is Nothing)
        End Function

        Private Shared Function ConstruireTable(ByVal Nom As String, ByVal Lignes As List(Of Object()), ByVal AvecEntetes As Boolean) As DataTable
            ' The used range: leading and trailing empty rows, and empty columns on the right, are left out.
            While Lignes.Count > 0 AndAlso EstVide(Lignes(0))
                Lignes.RemoveAt(0)
            End While
            While Lignes.Count > 0 AndAlso EstVide(Lignes(Lignes.Count - 1))
                Lignes.RemoveAt(Lignes.Count - 1)
            End While
            Dim NbColonnes As Integer = 0
            For Each Ligne In Lignes
                For i As Integer = Ligne.Length - 1 To 0 Step -1
                    If Ligne(i) IsNot Nothing Then NbColonnes = Math.Max(NbColonnes, i + 1) : Exit For
                Next
            Next
            Dim Table As New DataTable(Nom)
            Dim Entetes As Object() = If(AvecEntetes AndAlso Lignes.Count > 0, Lignes(0), New Object() {})
            Dim Donnees As List(Of Object()) = If(AvecEntetes AndAlso Lignes.Count > 0, Lignes.Skip(1).ToList(), Lignes)
            For c As Integer = 0 To NbColonnes - 1
                Dim Entete As String = If(c < Entetes.Length AndAlso Entetes(c) IsNot Nothing, Convert.ToString(Entetes(c), CultureInfo.CurrentCulture), "")
                Entete = Entete.Replace(".", "#").Replace("[", "(").Replace("]", ")").Trim()
                If Entete = "" Then Entete = "F" & (c + 1).ToString()
                Dim Unique As String = Entete, n As Integer = 1
                While Table.Columns.Contains(Unique)
                    n += 1 : Unique = Entete & n.ToString()
                End While
                Table.Columns.Add(Unique, TypeColonne(Donnees, c))
            Next
            For Each Ligne In Donnees
                Dim Valeurs(NbColonnes - 1) As Object
                For c As Integer = 0 To NbColonnes - 1
                    Dim v As Object = If(c < Ligne.Length, Ligne(c), Nothing)
                    If v Is Nothing Then
                        Valeurs(c) = DBNull.Value
                    ElseIf Table.Columns(c).DataType Is GetType(String) Then
                        Valeurs(c) = Convert.ToString(v, CultureInfo.CurrentCulture)
                    Else
                        Valeurs(c) = v
                    End If
                Next
                Table.Rows.Add(Valeurs)
            Next
            Return Table
        End Function

        ''' <summary>Double, DateTime or Boolean when every filled cell of the column holds one; text otherwise.</summary>
        Private Shared Function TypeColonne(ByVal Donnees As List(Of Object()), ByVal c As Integer) As Type
            ' Every data row is checked here, whereas the ACE provider samples only the first rows
            ' (TypeGuessRows, 8 by default). So a number column whose first text cell comes after
            ' the sampled rows becomes String here, but stays numeric under ACE.
            Dim Trouve As Type = Nothing
            For Each Ligne In Donnees
                If c < Ligne.Length AndAlso Ligne(c) IsNot Nothing Then
                    Dim t As Type = Ligne(c).GetType()
                    If t Is GetType(Integer) OrElse t Is GetType(Long) Then t = GetType(Double)
                    If Trouve Is Nothing Then
                        Trouve = t
                    ElseIf Trouve IsNot t Then
                        Return GetType(String)
                    End If
                End If
            Next
            If Trouve Is GetType(Double) OrElse Trouve Is GetType(DateTime) OrElse Trouve Is GetType(Boolean) Then Return Trouve
            Return GetType(String)
        End Function

        ''' <summary>Runs a query on the workbook: "select * from [Feuille$]" straight from the sheet, any other SQL through SQLite.</summary>
        Friend Shared Function Interroger(ByVal Chemin As String, ByVal Requete As String, ByVal AvecEntetes As Boolean) As DataTable
            Dim Feuilles As List(Of DataTable) = LireFeuilles(Chemin, AvecEntetes)
            Dim Simple = Regex.Match(Requete, "^\s*select\s+\*\s+from\s+(?:\[((?:[^\]]|\]\])*)\]|([\p{L}\p{N}_$]+))\s*;?\s*$", RegexOptions.IgnoreCase)
            If Simple.Success Then
                Dim Nom As String = If(Simple.Groups(1).Success, Simple.Groups(1).Value.Replace("]]", "]"), Simple.Groups(2).Value)
                Dim Feuille As DataTable = TrouverFeuille(Feuilles, Nom)
                If Feuille Is Nothing Then Throw New InvalidOperationException("La table '" & Nom & "' est introuvable dans '" & Chemin & "'.")
                Return Feuille
            End If
            ' Any query other than the plain select is run by SQLite rather than by the ACE
            ' provider's SQL engine. Its functions, operators and literals are therefore read with
            ' SQLite's grammar, so Access date literals such as #...# are not understood.
            Return InterrogerSQLite(Feuilles, Requete)
        End Function

        Friend Shared Function TrouverFeuille(ByVal Feuilles As List(Of DataTable), ByVal Nom As String) As DataTable
            Nom = Nom.Trim("'"c)
            If Nom.EndsWith("$") Then Nom = Nom.Substring(0, Nom.Length - 1)
            Return Feuilles.FirstOrDefault(Function(f) String.Equals(f.TableName, Nom, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Shared Function Guillemets(ByVal Nom As String) As String
            Return """" & Nom.Replace("""", """""") & """"
        End Function

        Private Shared Function InterrogerSQLite(ByVal Feuilles As List(Of DataTable), ByVal Requete As String) As DataTable
            Using Base As New Global.Microsoft.Data.Sqlite.SqliteConnection("Data Source=:memory:")
                Base.Open()
                ' Each sheet is the table "Feuille$", with the view "Feuille" beside it.
                For Each Feuille As DataTable In Feuilles
                    Dim Colonnes As New List(Of String)
                    For Each Colonne As DataColumn In Feuille.Columns
                        Dim TypeSql As String = "TEXT"
                        If Colonne.DataType Is GetType(Double) Then TypeSql = "REAL"
                        If Colonne.DataType Is GetType(DateTime) Then TypeSql = "DATETIME"
                        If Colonne.DataType Is GetType(Boolean) Then TypeSql = "BOOLEAN"
                        Colonnes.Add(Guillemets(Colonne.ColumnName) & " " & TypeSql)
                    Next
                    If Colonnes.Count = 0 Then Continue For
                    Using Transaction = Base.BeginTransaction()
                        Dim Creation = Base.CreateCommand()
                        Creation.CommandText = "CREATE TABLE " & Guillemets(Feuille.TableName & "$") & " (" & String.Join(", ", Colonnes) & ")"
                        Creation.ExecuteNonQuery()
                        Creation.CommandText = "CREATE VIEW IF NOT EXISTS " & Guillemets(Feuille.TableName) & " AS SELECT * FROM " & Guillemets(Feuille.TableName & "$")
                        Creation.ExecuteNonQuery()
                        Dim Insertion = Base.CreateCommand()
                        Dim Marques As New List(Of String)
                        For c As Integer = 0 To Feuille.Columns.Count - 1
                            Marques.Add("$p" & c.ToString())
                            Insertion.Parameters.Add(New Global.Microsoft.Data.Sqlite.SqliteParameter("$p" & c.ToString(), Nothing))
                        Next
                        Insertion.CommandText = "INSERT INTO " & Guillemets(Feuille.TableName & "$") & " VALUES (" & String.Join(", ", Marques) & ")"
                        For Each Ligne As DataRow In Feuille.Rows
                            For c As Integer = 0 To Feuille.Columns.Count - 1
                                Insertion.Parameters(c).Value = Ligne(c)
                            Next
                            Insertion.ExecuteNonQuery()
                        Next
                        Transaction.Commit()
                    End Using
                Next
                Dim Commande = Base.CreateCommand()
                Commande.CommandText = Requete
                Using Lecteur = Commande.ExecuteReader()
                    Dim Lignes As New List(Of Object())
                    While Lecteur.Read()
                        Dim Valeurs(Lecteur.FieldCount - 1) As Object
                        Lecteur.GetValues(Valeurs)
                        Lignes.Add(Valeurs)
                    End While
                    Dim Resultat As New DataTable("Table")
                    For c As Integer = 0 To Lecteur.FieldCount - 1
                        Dim TypeDeclare As String = UCase(If(Lecteur.GetDataTypeName(c), ""))
                        Dim t As Type = Nothing
                        For Each Ligne In Lignes
                            If Ligne(c) Is Nothing OrElse Ligne(c) Is DBNull.Value Then Continue For
                            Dim tv As Type = If(TypeOf Ligne(c) Is Long AndAlso TypeDeclare = "REAL", GetType(Double), Ligne(c).GetType())
                            If t Is Nothing Then
                                t = tv
                            ElseIf t IsNot tv Then
                                t = If((t Is GetType(Long) OrElse t Is GetType(Double)) AndAlso (tv Is GetType(Long) OrElse tv Is GetType(Double)), GetType(Double), GetType(String))
                            End If
                        Next
                        If TypeDeclare = "DATETIME" Then t = GetType(DateTime)
                        If TypeDeclare = "BOOLEAN" Then t = GetType(Boolean)
                        If t Is Nothing OrElse t Is GetType(Byte()) Then t = GetType(String)
                        Dim Nom As String = Lecteur.GetName(c), Unique As String = Nom, n As Integer = 1
                        While Resultat.Columns.Contains(Unique)
                            n += 1 : Unique = Nom & n.ToString()
                        End While
                        Resultat.Columns.Add(Unique, t)
                    Next
                    For Each Ligne In Lignes
                        For c As Integer = 0 To Ligne.Length - 1
                            If Ligne(c) Is Nothing OrElse Ligne(c) Is DBNull.Value Then
                                Ligne(c) = DBNull.Value
                            ElseIf Resultat.Columns(c).DataType Is GetType(String) Then
                                Ligne(c) = Convert.ToString(Ligne(c), CultureInfo.CurrentCulture)
                            Else
                                Ligne(c) = Convert.ChangeType(Ligne(c), Resultat.Columns(c).DataType, CultureInfo.InvariantCulture)
                            End If
                        Next
                        Resultat.Rows.Add(Ligne)
                    Next
                    Return Resultat
                End Using
            End Using
        End Function

        '--- Writing (ADOX, ADODB) ---------------------------------------------------------------

        Friend Shared Function OuvrirClasseur(ByVal Chemin As String, ByVal Creer As Boolean) As Global.NPOI.SS.UserModel.IWorkbook
            If File.Exists(Chemin) Then
                Using Flux As New FileStream(Chemin, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Return Global.NPOI.SS.UserModel.WorkbookFactory.Create(Flux)
                End Using
            End If
            If Not Creer Then VerifierFichier(Chemin)
            If UCase(Path.GetExtension(Chemin)) = ".XLS" Then Return New Global.NPOI.HSSF.UserModel.HSSFWorkbook()
            Return New Global.NPOI.XSSF.UserModel.XSSFWorkbook()
        End Function

        Friend Shared Sub EnregistrerClasseur(ByVal Classeur As Global.NPOI.SS.UserModel.IWorkbook, ByVal Chemin As String)
            Using Flux As New FileStream(Chemin, FileMode.Create, FileAccess.Write)
                Classeur.Write(Flux)
            End Using
        End Sub

        Private Shared Function IndexFeuille(ByVal Classeur As Global.NPOI.SS.UserModel.IWorkbook, ByVal Nom As String) As Integer
            Nom = Nom.Trim("["c, "]"c).Trim("'"c)
            If Nom.EndsWith("$") Then Nom = Nom.Substring(0, Nom.Length - 1)
            For i As Integer = 0 To Classeur.NumberOfSheets - 1
                If String.Equals(Classeur.GetSheetName(i), Nom, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>ADOX Tables.Append: a sheet whose first row holds the column names.</summary>
        Friend Shared Sub CreerTable(ByVal Chemin As String, ByVal Nom As String, ByVal Colonnes As List(Of KeyValuePair(Of String, Integer)))
            Dim Classeur = OuvrirClasseur(Chemin, True)
            If IndexFeuille(Classeur, Nom) >= 0 Then Throw New InvalidOperationException("La table '" & Nom & "' existe déjà.")
            Dim Feuille = Classeur.CreateSheet(Nom)
            Dim Entete = Feuille.CreateRow(0)
            Dim Types As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For c As Integer = 0 To Colonnes.Count - 1
                Entete.CreateCell(c).SetCellValue(Colonnes(c).Key)
                Types(Colonnes(c).Key) = Colonnes(c).Value
            Next
            EnregistrerClasseur(Classeur, Chemin)
            TypesDeclares(Path.GetFullPath(Chemin) & "|" & Nom) = Types
        End Sub

        ''' <summary>ADOX Tables.Delete: the sheet is removed, an error when there is none.</summary>
        Friend Shared Sub SupprimerTable(ByVal Chemin As String, ByVal Nom As String)
            Dim Classeur = OuvrirClasseur(Chemin, False)
            Dim i As Integer = IndexFeuille(Classeur, Nom)
            If i < 0 Then Throw New InvalidOperationException("La table '" & Nom & "' est introuvable.")
            Classeur.RemoveSheetAt(i)
            EnregistrerClasseur(Classeur, Chemin)
            TypesDeclares.Remove(Path.GetFullPath(Chemin) & "|" & Nom)
        End Sub

        ''' <summary>
        ''' ADODB Execute of "INSERT INTO Table [(colonnes)] VALUES (...)" on a workbook held open:
        ''' the row goes below the last one. A value goes in as a number where the column was declared
        ''' numeric (adInteger rounded) and the text reads as one in the current culture, else as text;
        ''' in a column of unknown type, a value that reads as a number goes in as one.
        ''' </summary>
        Friend Shared Sub Inserer(ByVal Classeur As Global.NPOI.SS.UserModel.IWorkbook, ByVal Chemin As String, ByVal Requete As String)
            Dim Analyse = Regex.Match(Requete, "^\s*INSERT\s+INTO\s+(\[[^\]]+\]|[^\s(]+)\s*(?:\(([^)]*)\))?\s*VALUES\s*\((.*)\)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not Analyse.Success Then Throw New NotSupportedException("Seules les requêtes INSERT INTO ... VALUES (...) sont prises en charge : " & Requete)
            Dim NomTable As String = Analyse.Groups(1).Value.Trim("["c, "]"c)
            Dim i As Integer = IndexFeuille(Classeur, NomTable)
            If i < 0 Then Throw New InvalidOperationException("La table '" & NomTable & "' est introuvable.")
            Dim Feuille = Classeur.GetSheetAt(i)
            Dim Entete = Feuille.GetRow(Feuille.FirstRowNum)
            Dim NomsColonnes As New List(Of String)
            If Entete IsNot Nothing Then
                For c As Integer = 0 To Entete.LastCellNum - 1
                    Dim Cellule = Entete.GetCell(c)
                    NomsColonnes.Add(If(Cellule Is Nothing, "", Cellule.ToString()))
                Next
            End If
            Dim Valeurs As List(Of Object) = LireValeurs(Analyse.Groups(3).Value)
            Dim Cibles As New List(Of Integer)
            If Analyse.Groups(2).Success Then
                For Each Nom As String In Analyse.Groups(2).Value.Split(","c)
                    Dim c As Integer = NomsColonnes.FindIndex(Function(n) String.Equals(n, Nom.Trim().Trim("["c, "]"c), StringComparison.OrdinalIgnoreCase))
                    If c < 0 Then Throw New InvalidOperationException("La colonne '" & Nom.Trim() & "' est introuvable dans '" & NomTable & "'.")
                    Cibles.Add(c)
                Next
            Else
                Cibles.AddRange(Enumerable.Range(0, NomsColonnes.Count))
            End If
            If Valeurs.Count <> Cibles.Count Then Throw New InvalidOperationException("Le nombre de valeurs (" & Valeurs.Count & ") ne correspond pas au nombre de colonnes (" & Cibles.Count & ").")
            Dim Types As Dictionary(Of String, Integer) = Nothing
            TypesDeclares.TryGetValue(Path.GetFullPath(Chemin) & "|" & Classeur.GetSheetName(i), Types)
            Dim Ligne = Feuille.CreateRow(Feuille.LastRowNum + 1)
            For k As Integer = 0 To Cibles.Count - 1
                Dim v As Object = Valeurs(k)
                If v Is Nothing Then Continue For
                Dim TypeAdo As Integer = -1
                If Types IsNot Nothing Then Types.TryGetValue(NomsColonnes(Cibles(k)), TypeAdo)
                Dim Nombre As Double
                Dim EstNombre As Boolean = TypeOf v Is Double
                If EstNombre Then
                    Nombre = CDbl(v)
                ElseIf TypeAdo <> Global.ADOX.DataTypeEnum.adLongVarWChar AndAlso TypeAdo <> Global.ADOX.DataTypeEnum.adVarWChar Then
                    EstNombre = Double.TryParse(Regex.Replace(CStr(v), "^([+-])\s+", "$1"), NumberStyles.Float, CultureInfo.CurrentCulture, Nombre)
                End If
                Dim Cellule = Ligne.CreateCell(Cibles(k))
                If EstNombre AndAlso TypeAdo <> Global.ADOX.DataTypeEnum.adLongVarWChar AndAlso TypeAdo <> Global.ADOX.DataTypeEnum.adVarWChar Then
                    If TypeAdo = Global.ADOX.DataTypeEnum.adInteger Then Nombre = Math.Round(Nombre)
                    Cellule.SetCellValue(Nombre)
                Else
                    Cellule.SetCellValue(Convert.ToString(v, CultureInfo.CurrentCulture))
                End If
            Next
        End Sub

        ''' <summary>The literals of a VALUES list: "text" or 'text' (doubled quote inside), numbers, NULL.</summary>
        Private Shared Function LireValeurs(ByVal Texte As String) As List(Of Object)
            Dim Valeurs As New List(Of Object)
            For Each Jeton As Match In Regex.Matches(Texte, "\s*(?:""((?:[^""]|"""")*)""|'((?:[^']|'')*)'|([^,]*?))\s*(?:,|$)")
                If Jeton.Length = 0 Then Continue For
                If Jeton.Groups(1).Success Then
                    Valeurs.Add(Jeton.Groups(1).Value.Replace("""""", """"))
                ElseIf Jeton.Groups(2).Success Then
                    Valeurs.Add(Jeton.Groups(2).Value.Replace("''", "'"))
                ElseIf UCase(Jeton.Groups(3).Value) = "NULL" Then
                    Valeurs.Add(Nothing)
                Else
                    Dim Nombre As Double
                    If Not Double.TryParse(Jeton.Groups(3).Value, NumberStyles.Float, CultureInfo.InvariantCulture, Nombre) Then
                        Throw New InvalidOperationException("Valeur illisible dans la requête : " & Jeton.Groups(3).Value)
                    End If
                    Valeurs.Add(Nombre)
                End If
            Next
            Return Valeurs
        End Function

    End Class

End Namespace
