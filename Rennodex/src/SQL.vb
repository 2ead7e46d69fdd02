''' <summary>
''' Builds a spreadsheet database from the loaded statistics rows and runs the user's SQL queries
''' against it. Each identifier a query returns becomes an exploration colour code on the map.
''' ConstruireBDD writes table BDD to Rennodex_SQL.xls through ADOX and ADODB and lists the variable
''' names in ComboBox4. ExecuterRequeteSql opens that same file, so it depends on ConstruireBDD
''' having run. It greys every unit through CarteGrise, splits the RichTextBox2 text into queries,
''' takes an optional COULn token from each one, and passes every returned identifier to
''' MettreAJourVariableExploSQL. That method writes the code into TabloStat and into the active
''' surface, circle and line layers. ConstruireRequete and ColorierProgramme run the query editor by
''' recording inserted words in TabloMotsSql, and CalculerParamVarRequete lists distribution figures
''' in ComboBox8.
''' </summary>
Module SQL

#Region "Construire la BDD"
    ''' <summary>
    ''' Rebuilds Rennodex_SQL.xls in the user's documents folder with one table, BDD. It holds the
    ''' label columns and then one column per variable, with one row per matched statistics row.
    ''' ErreurCode 0 means the table was filled; 1 means the table could not be created or an insert
    ''' failed, and TexteErreur holds the message.
    ''' </summary>
    Public Sub ConstruireBDD(ByRef ErreurCode As Long,
                             ByRef TexteErreur As String)
        ' Construire une base de données
        ' -------------------------------
        Dim iLigne As Long
        Dim iVar As Long
        Dim adoTable As ADOX.Table
        Dim TeCO As ADOX.Catalog
        Dim Chem As Object
        Dim TypNumeric As Object
        Dim TypDbNumeric As Object
        Dim TypLabel As Object
        Dim RequeteConstruction As String
        Dim RequeteInsertion As String
        Dim RequeteFinale As String
        Dim Msg As String
        Dim ValInter As String
        Dim MsgErr As String
        Dim fichier_BDD As String
        Dim Reponse As MsgBoxResult
        Dim ErreurTableBDD As Boolean
        Dim Textestat As String
        Dim TexteErreurInterne As String

        ' Créer la BDD --------------------------------
        adoTable = New ADOX.Table
        TeCO = New ADOX.Catalog
        ErreurTableBDD = False
        ' Effacer si elle existe déjà la BDD
        fichier_BDD = CheminMesDocumentsRennodex & "Rennodex_SQL.xls"
        Try
            Dim ff As System.IO.FileInfo
            ff = New System.IO.FileInfo(fichier_BDD)
            If ff.Exists Then
                ff.Delete()
            End If
            ff = Nothing
        Catch ex As Exception
            ' fichier_BDD is reused here to hold the warning text. The path is not read from it
            ' again, because both connection strings rebuild the path from
            ' CheminMesDocumentsRennodex.
            fichier_BDD = "La base de données :" & ControlChars.CrLf &
                fichier_BDD & ControlChars.CrLf &
                "n'a pas pu être supprimée..." & ControlChars.CrLf & ControlChars.CrLf
            Msg = fichier_BDD & "En cas de difficulté ultérieure, effacez-là vous-même directement et recommencez..."
            MsgBox(Msg, vbExclamation)
        End Try
        ' With the ACE provider and the Excel 8.0 extended property, the workbook is handled as a
        ' database and each sheet as a table. The ADODB connection in the fill step uses the same
        ' string.
        Chem = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;" & "Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls;"
        TeCO.ActiveConnection = Chem
        ' Deleting BDD throws when no such table exists, and the empty Catch accepts that case.
        Try
            TeCO.Tables.Delete("BDD")
        Catch ex As Exception
        End Try
        adoTable.Name = "BDD"

        TypNumeric = ADOX.DataTypeEnum.adInteger
        TypDbNumeric = ADOX.DataTypeEnum.adDouble
        TypLabel = ADOX.DataTypeEnum.adLongVarWChar
        ' The column list is built once here. Each row's VALUES part is appended to it in the fill
        ' loop, so the column order set here must match the order in which that loop writes
        ' values.
        RequeteInsertion = "INSERT INTO BDD("

        ' The first label column takes the cleaned name of the first statistics column as a text
        ' column of width 50. Names cleaned by NettoyerNomVar contain no spaces or punctuation, so
        ' they can go into the INSERT column list without brackets.
        ValInter = NettoyerNomVar(NomColFichierStat(1))
        adoTable.Columns.Append(ValInter, TypLabel, 50)
        RequeteInsertion &= ValInter
        ' S'il y a deux colonnes label : ID et nom
        If NumColFichierStat - NumVarStat = 1 Then
            adoTable.Columns.Append(RechercheResource("T0602"), TypLabel, 50)
            RequeteInsertion &= "," & RechercheResource("T0602")
        End If
        ' The blank entry at index 0 makes ComboBox4 index k correspond to variable k.
        ' CalculerParamVarRequete relies on this when it uses SelectedIndex directly as the
        ' TypeStat and ValeurStat index.
        Fform1.ComboBox4.Items.Add("")
        ' Variables are numbered from 1 to NumVarStat - 1. The same range is used when values are
        ' inserted, which keeps the columns and the values aligned.
        For iVar = 1 To NumVarStat - 1
            ValInter = NomVarStatSansType(iVar)
            ValInter = NettoyerNomVar(ValInter)
            Textestat = TypeStat(iVar)
            ' The column type follows the variable's TypeStat: TypeQuantité gives an integer
            ' column, TypeRapport a double column and TypeNominal a text column of width 50.
            Select Case Textestat
                Case "TypeQuantité"
                    adoTable.Columns.Append(ValInter, TypNumeric)
                Case "TypeRapport"
                    adoTable.Columns.Append(ValInter, TypDbNumeric)
                Case "TypeNominal"
                    adoTable.Columns.Append(ValInter, TypLabel, 50)
            End Select
            RequeteInsertion &= "," & ValInter
            Fform1.ComboBox4.Items.Add(ValInter)
        Next
        RequeteInsertion &= ") "
        ' Add the new table to the Tables collection
        Try
            ' Appending the table is the step that creates the BDD sheet. If it fails,
            ' ErreurTableBDD stops the fill step, and the caller gets ErreurCode 1 with the
            ' provider's message.
            TeCO.Tables.Append(adoTable)
        Catch ex As Exception
            ErreurTableBDD = True
            ErreurCode = 1
            TexteErreur = ex.Message
        End Try

        ' Release objects.
        adoTable = Nothing
        ' The catalog's connection is dropped before the ADODB connection opens the same workbook
        ' for the inserts.
        TeCO.ActiveConnection = Nothing
        Chem = Nothing
        TeCO = Nothing

        ' Remplir la BDD -------------------------
        If Not ErreurTableBDD Then
            RequeteFinale = ""
            RequeteConstruction = ""
            Dim DbCon As ADODB.Connection = Nothing
            Try
                Dim Ligne As ADODB.Recordset
                DbCon = New ADODB.Connection
                DbCon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;" & "Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls;"
                DbCon.Open()
                ' Rows are read from 1 to NumLignesFichierStat. Only rows whose Matched flag is
                ' set get an INSERT, so unmatched rows are absent from BDD and queries can never
                ' return them.
                For iLigne = 1 To NumLignesFichierStat
                    ' La requête insert
                    If TabloStat(iLigne).Matched Then
                        RequeteConstruction = "VALUES ("
                        ' Values are written as double-quoted literals. An embedded quote is
                        ' doubled, so the identifier A"B is written as "A""B".
                        RequeteConstruction &= """" & Replace(TabloStat(iLigne).Iden, """", """""") & """"
                        ' S'il y a deux colonnes label : ID et nom
                        If NumColFichierStat - NumVarStat = 1 Then
                            ValInter = TabloStat(iLigne).Nom
                            ' In the name column, quotes are removed rather than doubled, and
                            ' trailing spaces are cut off before the value is quoted.
                            ValInter = NettoyerValeursNoms(ValInter)
                            ValInter = RTrim(ValInter)
                            RequeteConstruction &= ",""" & ValInter & """"
                        End If
                        For iVar = 1 To NumVarStat - 1
                            ValInter = TabloStat(iLigne).ValeurStat(iVar)
                            ' CDec parses "0,2" with the current culture. The test is true when
                            ' that culture reads the comma as the decimal separator, giving 0.2.
                            ' In that case 12.5 is rewritten as 12,5 before it is quoted.
                            If CDec("0,2") <= 1 Then
                                ValInter = Replace(ValInter, ".", ",")
                            End If
                            ValInter = RTrim(ValInter)
                            ValInter = LTrim(ValInter)
                            ' An empty value, a lone comma or a single space is written as the
                            ' text "- 999999". Every column therefore gets a value, even when the
                            ' statistics cell is empty.
                            If ValInter = "," OrElse ValInter = "" OrElse ValInter = " " Then
                                ValInter = "- 999999"
                            End If
                            Textestat = TypeStat(iVar)
                            ' For nominal values, quotes become underscores, so the quote doubling
                            ' on the next line finds nothing to change in them.
                            If Textestat = "TypeNominal" Then
                                ValInter = NettoyerValeursNominales(ValInter)
                            End If
                            ValInter = Replace(ValInter, """", """""")
                            RequeteConstruction = RequeteConstruction & ",""" & ValInter & """"
                        Next
                        RequeteConstruction &= ");"
                        ' For example, the column list "INSERT INTO BDD(Code,Pop) " joined with
                        ' "VALUES ("75","12,5");" gives the complete statement, which is run on
                        ' the open connection.
                        RequeteFinale = RequeteInsertion & RequeteConstruction
                        DbCon.Execute(RequeteFinale)
                    End If
                Next iLigne
                DbCon.Close()
                DbCon = Nothing
                ErreurCode = 0
            Catch ex As Exception
                ' Erreur
                TexteErreurInterne = RechercheResource("T0548") & Str(iLigne)
                ErreurCode = 1
                TexteErreur = ex.Message
                TexteErreur &= ControlChars.CrLf & ControlChars.CrLf & TexteErreurInterne
                ' The connection is closed only when its state includes adStateOpen, because the
                ' failure may have happened before Open succeeded.
                If DbCon IsNot Nothing AndAlso (DbCon.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                    DbCon.Close()
                End If
                ' Fichiers
                MsgBox(TexteErreur, vbOKOnly + vbApplicationModal, "Rennodex")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Turns a variable name into a column name that can be used in SQL. The percent sign becomes
    ''' Pct, and each other listed character, including the no-break space ChrW(160), becomes an
    ''' underscore. For example, "Part % (x)" becomes "Part_Pct__x_". These cleaned names are the
    ''' ones shown in ComboBox4 and the ones written in queries.
    ''' </summary>
    Public Function NettoyerNomVar(ByVal Texte As String) As String
        ' Supprimer % / # - * " ' ! $ & ( ) , . : ; < = > ? @ [ \ ] ^ ` { | } ~ de l'esquisse SIG.
        Texte = Replace(Texte, "%", "Pct")
        Texte = Replace(Texte, " ", "_")
        Texte = Replace(Texte, "/", "_")
        Texte = Replace(Texte, "#", "_")
        Texte = Replace(Texte, "-", "_")
        Texte = Replace(Texte, "+", "_")
        Texte = Replace(Texte, "*", "_")
        Texte = Replace(Texte, "'", "_")
        Texte = Replace(Texte, """", "_")
        Texte = Replace(Texte, "!", "_")
        Texte = Replace(Texte, "$", "_")
        Texte = Replace(Texte, "&", "_")
        Texte = Replace(Texte, "(", "_")
        Texte = Replace(Texte, ")", "_")
        Texte = Replace(Texte, ",", "_")
        Texte = Replace(Texte, ".", "_")
        Texte = Replace(Texte, ":", "_")
        Texte = Replace(Texte, ";", "_")
        Texte = Replace(Texte, "<", "_")
        Texte = Replace(Texte, "=", "_")
        Texte = Replace(Texte, ">", "_")
        Texte = Replace(Texte, "?", "_")
        Texte = Replace(Texte, "@", "_")
        Texte = Replace(Texte, "[", "_")
        Texte = Replace(Texte, "]", "_")
        Texte = Replace(Texte, "\", "_")
        Texte = Replace(Texte, "|", "_")
        Texte = Replace(Texte, "^", "_")
        Texte = Replace(Texte, "`", "_")
        Texte = Replace(Texte, "{", "_")
        Texte = Replace(Texte, "}", "_")
        Texte = Replace(Texte, "~", "_")
        Texte = Replace(Texte, ChrW(160), "_")
        NettoyerNomVar = Texte
    End Function

#End Region
#Region "Executer la requete"

    ''' <summary>
    ''' Runs every query in the editor against BDD and colours the units whose identifiers each
    ''' query returns. Before the first query runs, every unit is reset to grey. After the last
    ''' query, the editor text is rewritten from the queries as they were run, the text is
    ''' recoloured, and the map's point joins are prepared again.
    ''' </summary>
    Public Sub ExecuterRequeteSql()
        Dim TexteInfo As String
        Dim dataset_requeteexplo As DataSet
        Dim requeteexplo As String()
        Dim NumRequeteexplo As Long
        ' Colorisation de la bdd
        Dim Colorisationexplo As String
        Dim rsexplo As Object
        Dim dbConnection As System.Data.OleDb.OleDbConnection = Nothing
        Dim Requete_ajustee As String
        Dim RechercheCouleurExplo As String
        Dim TexteCouleurExplo As String
        Dim CoulCol As String
        Dim Temp As String
        Dim TitreMsg As String
        Dim MsgErr As String
        Dim MsgCorr As String

        ' Remettre tout en gris
        CarteGrise()
        DistribuerCartes("Ecran", 1)
        ' Afficher la couleur
        SelecteursAfficherCouleurExplo()

        ' Faire une série de requêtes sql
        requeteexplo = New String() {""}
        dataset_requeteexplo = New System.Data.DataSet

        ' Ouvrir la bdd
        Try
            ' The connection reads the same workbook that ConstruireBDD wrote.
            dbConnection = New OleDb.OleDbConnection("Provider = Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;" & "Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls;")
            ' A failure to open is reported by ErreurOuvertureFichierFinRennodex. The outer Catch
            ' covers a failure to create the connection.
            Try
                dbConnection.Open()
            Catch ex As Exception
                ErreurOuvertureFichierFinRennodex(ex.Message, CheminMesDocumentsRennodex & "Rennodex_SQL.xls")
            End Try
        Catch ex As Exception
            ' If the connection cannot be created, the message under resource T0522 is shown for
            ' three seconds and the editor is cleared. DoEvents repaints the label before Sleep
            ' blocks the interface thread.
            TexteInfo = RechercheResource("T0522")
            With Fform1
                .Label71.BackColor = Color.PaleGoldenrod
                .Label71.ForeColor = Color.Red
                .Label71.Text = TexteInfo
                .Label71.Show()
                .Panel48.Show()
                .RichTextBox2.Clear()
                Beep()
                Application.DoEvents()
                System.Threading.Thread.Sleep(3000)
                .Label71.Hide()
                .Panel48.Hide()
                Application.DoEvents()
            End With
            Exit Sub
        End Try
        ' On récupère les requêtes dans requeteexplo().
        ' S'il y a des sélections par des couleurs dans la requete, ces variables sont renseignées
        ' RechercheCouleurExplo et TexteCouleurExplo
        Temp = Fform1.RichTextBox2.Text
        NumRequeteexplo = 0
        ' ProgramRequetes fills requeteexplo from index 1 and sets NumRequeteexplo to the number
        ' of queries it found. Zero means the editor held no text, and then nothing is run.
        ProgramRequetes(Temp, requeteexplo, NumRequeteexplo)
        If NumRequeteexplo <> 0 Then
            Colorisationexplo = ""
            For Larequeteexplo = 1 To NumRequeteexplo
                ' Préparer la requête
                Requete_ajustee = requeteexplo(Larequeteexplo)
                RechercheCouleurExplo = ""
                TexteCouleurExplo = ""
                ' This call changes Requete_ajustee through ByRef: a COULn token is replaced by a
                ' space, and its three-digit colour code is returned.
                RechercherCouleurDansRequete(Requete_ajustee, RechercheCouleurExplo, TexteCouleurExplo)
                ' A query with no colour token gets its code from
                ' RenvoyerRangCouleursExploSelectionLasso instead.
                If RechercheCouleurExplo = "" Then
                    ' Requête normale sans couleur
                    RechercheCouleurExplo = RenvoyerRangCouleursExploSelectionLasso()
                End If
                Try
                    ' The DataSet is cleared so that Tables(0) holds only the current query's
                    ' rows.
                    dataset_requeteexplo.Clear()
                    Dim LeTrucli As New System.Data.OleDb.OleDbDataAdapter(Requete_ajustee, dbConnection)
                    LeTrucli.Fill(dataset_requeteexplo)
                    ' Fill opens a closed connection by itself and returns it to the closed state
                    ' afterwards, so closing it here still lets the next query's Fill work.
                    dbConnection.Close()
                Catch ex As Exception
                    ' Erreur sur une requête !
                    TitreMsg = RechercheResource("T0523")
                    MsgErr = RechercheResource("T0164")
                    MsgCorr = RechercheResource("T0524")
                    TexteInfo = TitreMsg & Str(Larequeteexplo) & " !" & ControlChars.NewLine &
                        ex.Message & ControlChars.NewLine &
                        MsgErr & ControlChars.NewLine &
                        MsgCorr
                    With Fform1
                        .Label71.BackColor = Color.PaleGoldenrod
                        .Label71.ForeColor = Color.Red
                        .Label71.Text = TexteInfo
                        .Label71.Show()
                        .Panel48.Show()
                        Beep()
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(5000)
                        .Label71.Hide()
                        Application.DoEvents()
                    End With
                    dbConnection.Dispose()
                    Exit Sub
                End Try
                Requete_ajustee = LTrim(Requete_ajustee)
                Requete_ajustee = RTrim(Requete_ajustee)
                ' Each query is trimmed and rebuilt with a space before it and " ;" after it. For
                ' example, "SELECT Code FROM BDD" becomes " SELECT Code FROM BDD ;", and the
                ' pieces are joined to form the new editor text.
                Requete_ajustee = Space(1) & Requete_ajustee & Space(1) & ";"
                Colorisationexplo &= Requete_ajustee
                ' Only the first column of each returned row is used. It is taken as the unit
                ' identifier, so a query has to select the identifier column first.
                rsexplo = dataset_requeteexplo.Tables(0)
                For Each ligne In rsexplo.Rows
                    ' A row that cannot be written is skipped without a message, and the remaining
                    ' rows are still processed.
                    Try
                        ' Tenter l'update
                        MettreAJourVariableExploSQL(ligne(0), RechercheCouleurExplo)
                    Catch
                    End Try
                Next

                ' Afficher la couleur
                DistribuerCartes("Ecran", 1)
                ' The map is redrawn after each query, so it shows the colours built up by all the
                ' queries run so far.
                SelecteursAfficherCouleurExplo()
            Next
            ' Leading and trailing spaces are removed from the joined text, and runs of spaces are
            ' collapsed before it goes back into the editor.
            Colorisationexplo = RTrim(Colorisationexplo)
            Colorisationexplo = LTrim(Colorisationexplo)
            Colorisationexplo = SupprimerDoublesEspaces(Colorisationexplo)
            Colorisationexplo = SupprimerVBCRLF(Colorisationexplo)
            ' Colorier le programme
            Fform1.RichTextBox2.Clear()
            ' The user's text is replaced by the queries as they were run. Any colour token has
            ' already been replaced by a space, so the rewritten program no longer contains it.
            Fform1.RichTextBox2.Text = Colorisationexplo
            ColorierProgramme()

            ' The success message built from resources T0525 to T0527 stays on screen for three
            ' seconds.
            TitreMsg = RechercheResource("T0525")
            MsgErr = RechercheResource("T0526")
            MsgCorr = RechercheResource("T0527")
            TexteInfo = TitreMsg & " !" & ControlChars.NewLine &
                MsgErr & ControlChars.NewLine &
                MsgCorr
            With Fform1
                .Label71.BackColor = Color.SlateGray
                .Label71.ForeColor = Color.Yellow
                .Label71.Text = TexteInfo
                .Label71.Show()
                Application.DoEvents()
                System.Threading.Thread.Sleep(3000)
                .Label71.Hide()
            End With

            ' The point joins are prepared again only when the current map type is circles or
            ' lines.
            Select Case TypeCarteEnCours
                Case "CerclesColores"
                    ' Color jointure des points
                    JointurePreparerCarteEnCercles()
                Case "LignesColorees"
                    ' Color jointure des points
                    JointurePreparerCarteEnLignes()
            End Select
        End If
        dbConnection.Dispose()
    End Sub

    ''' <summary>
    ''' Collapses every run of spaces into a single space. The first character is kept as it is, and
    ''' any space that follows a space is skipped. For example, "a   b" becomes "a b", and an empty
    ''' string comes back empty.
    ''' </summary>
    Private Function SupprimerDoublesEspaces(ByVal RequetesExecutees As String) As String
        ' Supprimer les doubles espaces dans la requete
        '----------------------------------------------
        Dim NumCol As Long
        Dim ValeurStat As String
        Dim ValeurStatPrec As String
        Dim LaChaine As String
        Dim LeCarInter As String
        LaChaine = ""
        ValeurStatPrec = Mid$(RequetesExecutees, 1, 1)
        LaChaine = ValeurStatPrec

        NumCol = Len(RequetesExecutees)
        For iCol = 2 To NumCol
            ValeurStat = Mid$(RequetesExecutees, iCol, 1)
            ' ValeurStatPrec is updated only when a character is kept. This lets a whole run of
            ' spaces, of any length, shrink to one space.
            If ValeurStatPrec = " " And ValeurStat = " " Then
                GoTo page1
            Else
                LaChaine = LaChaine & ValeurStat
                ValeurStatPrec = ValeurStat
            End If
page1:
        Next iCol
        SupprimerDoublesEspaces = LaChaine
    End Function
    ''' <summary>
    ''' Walks through the text one character at a time and keeps each character that is not equal to
    ''' ControlChars.CrLf.
    ''' </summary>
    Private Function SupprimerVBCRLF(ByVal RequetesExecutees As String) As String
        Dim NumCol As Long
        Dim LaChaine As String
        Dim LeCarInter As String
        LaChaine = ""

        NumCol = Len(RequetesExecutees)
        For iCol = 1 To NumCol
            LeCarInter = Mid$(RequetesExecutees, iCol, 1)
            If LeCarInter <> ControlChars.CrLf Then
                LaChaine = LaChaine & LeCarInter
            End If
        Next iCol
        SupprimerVBCRLF = LaChaine
    End Function

    ''' <summary>
    ''' Finds a COULn token in the query and returns its three-digit colour code through Couleur and
    ''' the token itself through TexteCouleur. Every occurrence of the token in the query is
    ''' replaced by a space.
    ''' </summary>
    Private Sub RechercherCouleurDansRequete(ByRef Requete As String, ByRef Couleur As String, ByRef TexteCouleur As String)
        ' Rechercher les variables couleur dans la requete et remplacer le séparateur par un espace.
        '---------------------------------------------------------------------------------------------------------------------
        Dim LaCouleurcomb As String
        Dim CouleurNo As Long
        Dim ColExplo(30) As String
        ColExplo(1) = "COUL1"
        ColExplo(2) = "COUL2"
        ColExplo(3) = "COUL3"
        ColExplo(4) = "COUL4"
        ColExplo(5) = "COUL5"
        ColExplo(6) = "COUL6"
        ColExplo(7) = "COUL7"
        ColExplo(8) = "COUL8"
        ColExplo(9) = "COUL9"
        ColExplo(10) = "COUL10"
        ColExplo(11) = "COUL11"
        ColExplo(12) = "COUL12"
        ColExplo(13) = "COUL13"
        ColExplo(14) = "COUL14"
        ColExplo(15) = "COUL15"
        ColExplo(16) = "COUL16"
        ColExplo(17) = "COUL17"
        ColExplo(18) = "COUL18"
        ColExplo(19) = "COUL19"
        ColExplo(20) = "COUL20"
        ColExplo(21) = "COUL21"
        ColExplo(22) = "COUL22"
        ColExplo(23) = "COUL23"
        ColExplo(24) = "COUL24"
        ColExplo(25) = "COUL25"
        ColExplo(26) = "COUL26"
        ColExplo(27) = "COUL27"
        ColExplo(28) = "COUL28"
        ColExplo(29) = "COUL29"
        ColExplo(30) = "COUL30"

        Dim ColonneExplo(30) As String
        ColonneExplo(1) = "001"
        ColonneExplo(2) = "002"
        ColonneExplo(3) = "003"
        ColonneExplo(4) = "004"
        ColonneExplo(5) = "005"
        ColonneExplo(6) = "006"
        ColonneExplo(7) = "007"
        ColonneExplo(8) = "008"
        ColonneExplo(9) = "009"
        ColonneExplo(10) = "010"
        ColonneExplo(11) = "011"
        ColonneExplo(12) = "012"
        ColonneExplo(13) = "013"
        ColonneExplo(14) = "014"
        ColonneExplo(15) = "015"
        ColonneExplo(16) = "016"
        ColonneExplo(17) = "017"
        ColonneExplo(18) = "018"
        ColonneExplo(19) = "019"
        ColonneExplo(20) = "020"
        ColonneExplo(21) = "021"
        ColonneExplo(22) = "022"
        ColonneExplo(23) = "023"
        ColonneExplo(24) = "024"
        ColonneExplo(25) = "025"
        ColonneExplo(26) = "026"
        ColonneExplo(27) = "027"
        ColonneExplo(28) = "028"
        ColonneExplo(29) = "029"
        ColonneExplo(30) = "030"
        ' Vérifier si une couleur d'exploration est utilisée
        For CouleurNo = 30 To 1 Step -1
            LaCouleurcomb = ColExplo(CouleurNo)
            If InStr(1, Requete, LaCouleurcomb) > 0 Then
                TexteCouleur = LaCouleurcomb
                ' For example, a query containing COUL12 returns Couleur "012". When several
                ' tokens appear, each match overwrites the outputs, so the token with the lowest
                ' number decides the result.
                Couleur = ColonneExplo(CouleurNo)
                Requete = Replace(Requete, LaCouleurcomb, " ")
            End If
        Next CouleurNo
    End Sub

    ''' <summary>
    ''' Splits the program into queries at each semicolon. Requetes runs from index 1, and index 0
    ''' is not used. For example, "A; B;C" gives three queries: "A", "B" and "C".
    ''' </summary>
    Private Sub ProgramRequetes(ByVal Programme As String, ByRef Requetes() As String, ByRef NumRequete As Long)
        ' Place les différentes requêtes programmées dans un tableau de requêtes
        ' Chaque requête est normalement suivie d'un ";"
        '-----------------------------------------------------------------------
        Dim Req As String
        Dim CarLu As String
        Dim iCar As Long
        Dim iRequ As Long
        Req = ""
        NumRequete = 0
        Programme = LTrim(Programme)
        Programme = RTrim(Programme)
        For iCar = 1 To Len(Programme)
            CarLu = Mid$(Programme, iCar, 1)
            Req &= CarLu
            If CarLu = ";" Then
                NumRequete = NumRequete + 1
                ' ReDim Preserve grows the array by one entry for each query found and keeps the
                ' entries already stored.
                ReDim Preserve Requetes(NumRequete)
                Requetes(NumRequete) = Req
                Req = ""
            End If
        Next
        ' Text left after the last semicolon is kept as a final query, so the last query does not
        ' need to end with a semicolon.
        If Len(Req) > 0 Then
            If Mid(Req, Len(Req), 1) <> ";" Then
                NumRequete = NumRequete + 1
                ReDim Preserve Requetes(NumRequete)
                Requetes(NumRequete) = Req
            End If
        End If
        ' Each query is cleaned: runs of spaces are collapsed, and tabs and semicolons are removed
        ' before trimming. For example, " SELECT  x;" becomes "SELECT x".
        For iRequ = 1 To NumRequete
            Req = Requetes(iRequ)
            Req = SupprimerDoublesEspaces(Req)
            Req = SupprimerVBCRLF(Req)
            Req = Replace(Req, vbTab, "")
            Req = Replace(Req, ";", "")
            Req = RTrim(Req)
            Req = LTrim(Req)
            Requetes(iRequ) = Req
        Next
    End Sub

    ''' <summary>
    ''' Resets the colour variable of every TabloStat row before a new run of queries. Each
    ''' identifier is passed to MettreAJourVariableExplo with "000", except rows already holding
    ''' StringManquant, which keep that value.
    ''' </summary>
    Public Sub CarteGrise()
        ' Rétablir la couleur grise à toutes les unités spatiales
        '  dans le cas où elles seraient déjà colorées dans le selecteur d'exploration
        ' Le meilleur moyen est de leur attribuer un zéro dans la variable couleur
        '-------------------------------------------------------------------------
        Dim CarteinterGrise As String
        Dim Iden As String

        ' Réinitialiser à 0 les variables Couleur
        CarteinterGrise = "000"
        For LigneInDex = 1 To UBound(TabloStat)
            Iden = TabloStat(LigneInDex).Iden
            ' 13/08/2020 Test pour remettre la couleur dans la variable COUL1
            If TabloStat(LigneInDex).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                CarteinterGrise = StringManquant
            Else
                CarteinterGrise = "000"
            End If
            MettreAJourVariableExplo(Iden, CarteinterGrise)
        Next
    End Sub

#End Region
#Region "Insertion de mots clés"

    ''' <summary>
    ''' Inserts a word picked from a combo box at the editor's caret. Any selected text is replaced,
    ''' and the word is padded with spaces. The word and its syntax colour are recorded in
    ''' TabloMotsSql, and the whole program is then recoloured.
    ''' </summary>
    Public Sub ConstruireRequete(ByVal TexteComboBox As String, ByVal TypeChaine As String)
        Dim CouleurSyntaxe As System.Drawing.Color
        Dim ProgRequete As String
        Dim ProgRequeteADD As String
        Dim PosCurseur As Long
        Dim LongueurSelection As Long
        Dim TexteGauche As String
        Dim Texte As String
        Dim TexteDroite As String
        Dim i As Long
        Dim TexteResult As String

        ' Couleurs de syntaxe
        Select Case TypeChaine
            Case "variable"
                CouleurSyntaxe = Color.Green
            Case "operateur"
                CouleurSyntaxe = Color.Red
            Case "instruction"
                CouleurSyntaxe = Color.Blue
            Case "couleur"
                CouleurSyntaxe = Fform1.ComboBox7.SelectedItem
            Case "valeur"
                CouleurSyntaxe = Color.Magenta
        End Select
        ' Ajouter l'objet dans le programme
        If CouleurSyntaxe = Color.White Then Exit Sub
        If TexteComboBox = "" Then Exit Sub
        ProgRequete = Fform1.RichTextBox2.Text
        ProgRequeteADD = ""
        PosCurseur = Fform1.RichTextBox2.SelectionStart
        LongueurSelection = Fform1.RichTextBox2.SelectionLength
        ' The selection is cut out before the insertion. For example, in "ABCDEFG" with the caret
        ' at 2 and a selection of 3, the right part has length 7 - (2 + 3) = 2, and the text
        ' becomes "ABFG".
        If LongueurSelection > 0 Then
            ' Supprimer le texte
            TexteGauche = Microsoft.VisualBasic.Left$(ProgRequete, PosCurseur)
            LongueurSelection = Len(ProgRequete) - (PosCurseur + LongueurSelection)
            TexteDroite = Microsoft.VisualBasic.Right$(ProgRequete, LongueurSelection)
            ProgRequete = TexteGauche & TexteDroite
            Fform1.RichTextBox2.Clear()
            Fform1.RichTextBox2.Text = ProgRequete
        End If
        ' Only an insertion into an empty editor gets no leading space. For example, "x" gives "x
        ' " in an empty editor, and "SELECT" with the caret at its end becomes "SELECT x ".
        If PosCurseur = Len(ProgRequete) Then
            If PosCurseur = 0 Then
                Texte = TexteComboBox & " "
            Else
                Texte = Space(1) & TexteComboBox & Space(1)
            End If
        Else
            If PosCurseur = 0 Then
                Texte = Space(1) & TexteComboBox & Space(1)
            Else
                Texte = Space(1) & TexteComboBox & Space(1)
            End If
        End If
        ' Ajouter au tableau contenant les couleurs des mots
        With Fform1
            Try
                ' TabloMotsSql grows by one entry on each call and may hold the same word more
                ' than once. ColorierProgramme reads it from index 1 upwards.
                i = UBound(TabloMotsSql) + 1
                ReDim Preserve TabloMotsSql(i)
                ' The word is stored without its padding so that ColorierProgramme finds it
                ' wherever it appears in the text.
                TexteResult = RTrim(Texte)
                TexteResult = LTrim(TexteResult)
                TabloMotsSql(i).MotSQL = TexteResult
                TabloMotsSql(i).CouleurMotSQL = CouleurSyntaxe
                ' PosCurseur is still valid after the deletion above, because only text to its
                ' right was removed.
                .RichTextBox2.Text = .RichTextBox2.Text.Insert(PosCurseur, Texte)
                ColorierProgramme()
            Catch ex As Exception
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Recolours the whole editor. All text is first set to black on AliceBlue, then every
    ''' occurrence of each word recorded in TabloMotsSql is coloured. When matches overlap, the word
    ''' recorded later wins.
    ''' </summary>
    Public Sub ColorierProgramme()
        Dim ProgRequete As String
        Dim jj As Integer
        Dim PosDeb As Integer
        Dim Continuer As Boolean
        Dim TexteComposant As String
        Dim TexteAnalyse As String
        Dim ChaineResult As String
        Dim carIn As String
        Dim Posi As Long

        ProgRequete = Fform1.RichTextBox2.Text

        ' Commencer par tout noircir
        With Fform1
            .RichTextBox2.SelectionStart = 0
            .RichTextBox2.Select(0, Len(ProgRequete))
            .RichTextBox2.SelectionBackColor = Color.AliceBlue
            .RichTextBox2.SelectionColor = Color.Black
            Dim NRi As Long
            NRi = UBound(TabloMotsSql)
            ' No word has been recorded yet, so the text stays black.
            If NRi <= 0 Then
                .RichTextBox2.Focus()
                Exit Sub
            Else
                For i = 1 To NRi
                    TexteComposant = TabloMotsSql(i).MotSQL
                    Continuer = True
                    PosDeb = 1
                    While Continuer
                        ' InStr counts positions from 1, while the RichTextBox counts from 0, so
                        ' the selection starts at PosDeb - 1.
                        PosDeb = InStr(PosDeb, ProgRequete, TexteComposant)
                        If PosDeb > 0 Then
                            .RichTextBox2.SelectionStart = PosDeb - 1
                            .RichTextBox2.Select(PosDeb - 1, Len(TexteComposant))
                            ' Faut-il colorier en gris les couleurs ?
                            Posi = Len(TexteComposant)
                            ChaineResult = ""
                            ' Only the letters C, O, U, L and the digits are kept, so a recorded
                            ' word is recognised as a colour token. For example, "COUL12" stays
                            ' "COUL12", while "COUNT" reduces to "COU" and is not treated as one.
                            For Posit = 1 To Posi
                                carIn = Mid$(TexteComposant, Posit, 1)
                                Select Case carIn
                                    Case "C", "O", "U", "L", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        ChaineResult &= carIn
                                    Case Else
                                End Select
                            Next
                            Select Case ChaineResult
                                Case "COUL1", "COUL2", "COUL3", "COUL4", "COUL5", "COUL6", "COUL7", "COUL8", "COUL9", "COUL10", "COUL11", "COUL12", "COUL13", "COUL14", "COUL15", "COUL16", "COUL17", "COUL18", "COUL19", "COUL20", "COUL21", "COUL22", "COUL23", "COUL24", "COUL25", "COUL26", "COUL27", "COUL28", "COUL29", "COUL30"
                                    ' A colour token is shown as a swatch: its colour goes in the
                                    ' background and the text is slate grey. Other words take
                                    ' their colour as text colour.
                                    .RichTextBox2.SelectionBackColor = TabloMotsSql(i).CouleurMotSQL
                                    .RichTextBox2.SelectionColor = Color.SlateGray
                                Case Else
                                    .RichTextBox2.SelectionBackColor = Color.AliceBlue
                                    .RichTextBox2.SelectionColor = TabloMotsSql(i).CouleurMotSQL
                            End Select
                            ' The search continues after the end of the current match, so every
                            ' occurrence of the word is coloured.
                            PosDeb = PosDeb + Len(TexteComposant)
                        Else
                            Continuer = False
                        End If
                    End While
                Next i
            End If
            ' The caret is moved to the end of the text with black typing colour, so text typed
            ' next does not inherit the last word's colour.
            .RichTextBox2.SelectionStart = Len(ProgRequete)
            .RichTextBox2.SelectionColor = Color.Black
            .RichTextBox2.SelectionBackColor = Color.AliceBlue
            .RichTextBox2.Focus()
        End With
    End Sub

    ''' <summary>
    ''' Fills ComboBox7 with white at index 0, followed by 30 colours. Item k, for k from 1 to 30,
    ''' is built from NomCouleurModalitesDansListe(k).
    ''' </summary>
    Public Sub InitialiserComboCouleurs()
        Dim nomcoul As String
        Dim i As Long
        Dim Ind As Long
        For Ind = 1 To 31
            If Ind = 1 Then
                Fform1.ComboBox7.Items.Add(Color.FromName("white"))
            Else
                nomcoul = NomCouleurModalitesDansListe(Ind - 1)
                ' Only the part before the first underscore is used as the colour name. A name
                ' with no underscore gives InStr 0, so Mid$ receives a length of -1 and throws.
                i = InStr(1, nomcoul, "_")
                nomcoul = Mid$(nomcoul, 1, i - 1)
                Fform1.ComboBox7.Items.Add(Color.FromName(nomcoul))
            End If
        Next
    End Sub

#End Region
#Region "Exploration sql dans la bdd"

    ''' <summary>
    ''' Writes the colour code CouleurExplo into the NumVarSelectCouleur value of the unit
    ''' identified by IdenSelect. This is done in TabloStat and, when they are present, in the
    ''' surface, circle and line layers.
    ''' </summary>
    Public Sub MettreAJourVariableExploSQL(ByVal IdenSelect As String, ByVal CouleurExplo As String)
        Dim NumLig As Long
        Dim Temp As String
        Dim LeRang As Long
        Dim i As Long
        Dim j As Long

        ' Mettre à jour la table TabloStat
        NumLig = UBound(TabloStat)
        ' Array.BinarySearch needs TabIdentifiantsDonneesEnCours sorted with the default comparer,
        ' and it returns a negative number for a missing identifier. TabRangsIdentifiantsDonneesEnCours
        ' maps the rank found to its TabloStat row. A rank of 0 or less, or past the last row,
        ' changes nothing.
        LeRang = Array.BinarySearch(TabIdentifiantsDonneesEnCours, IdenSelect)
        ' In TabloStat only the single row found by the search is changed. Rows that share the
        ' identifier are not searched for here, unlike in the layers below.
        If LeRang <= 0 Or LeRang > NumLig Then
        Else
            Temp = TabloStat(TabRangsIdentifiantsDonneesEnCours(LeRang)).ValeurStat(NumVarSelectCouleur)
            ' When CheckBox32 is checked, a value is written only where the code is still "000",
            ' so the first query that matches a unit keeps it. When unchecked, each later query
            ' overwrites the code.
            If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                If Temp = "000" Then
                    TabloStat(TabRangsIdentifiantsDonneesEnCours(LeRang)).ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If
            Else
                TabloStat(TabRangsIdentifiantsDonneesEnCours(LeRang)).ValeurStat(NumVarSelectCouleur) = CouleurExplo
            End If
        End If

        ' Mettre aussi à jour TabloStat pour la surface
        If CalqueCarteSurface > 0 Then
            ' NumLig now bounds the surface layer's identifier array, which is searched in the
            ' same way.
            NumLig = UBound(TabIdentifiantsCalqueSurfaceEnCours)
            LeRang = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenSelect)

            ' BinarySearch returns a negative number for a missing identifier, so this test skips
            ' identifiers that are absent as well as index 0.
            If LeRang > 0 Then
                Temp = FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur)
                If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                    If Temp = "000" Then
                        FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Else
                    FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If
                ' A layer may hold several entries with the same identifier, and BinarySearch can
                ' land on any one of them. The two loops extend the range to the whole run. For
                ' example, with identifiers A, B, B, B, C at 1 to 5 and a hit at 3, the range
                ' becomes 2 to 4.
                i = 1
                For iLoop = LeRang - 1 To 1 Step -1
                    If TabIdentifiantsCalqueSurfaceEnCours(iLoop) <> IdenSelect Then
                        ' Il y a un faux frère
                        i = iLoop + 1
                        Exit For
                    End If
                Next
                j = NumLig
                For iLoop = LeRang + 1 To NumLig
                    If TabIdentifiantsCalqueSurfaceEnCours(iLoop) <> IdenSelect Then
                        ' Il y a un faux frère
                        j = iLoop - 1
                        Exit For
                    End If
                Next
                ' The range is clamped to lie between 1 and NumLig before its entries are
                ' recoloured.
                If i <= 0 Then i = 1
                If j > NumLig Then j = NumLig
                For iLoop = i To j
                    Temp = FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur)
                    If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                        If Temp = "000" Then
                            FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                        End If
                    Else
                        FondAI(CalqueCarteSurface).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Next iLoop
            End If
        End If
        ' Mettre aussi à jour TabloStat pour le cercle
        If CalqueCarteCercle > 0 Then
            ' The circle layer and the line layer both use the point identifier arrays, but each
            ' one writes into its own FondAI layer.
            NumLig = UBound(TabIdentifiantsCalquePointEnCours)
            LeRang = Array.BinarySearch(TabIdentifiantsCalquePointEnCours, IdenSelect)

            If LeRang > 0 Then
                Temp = FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur)
                If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                    If Temp = "000" Then
                        FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Else
                    FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If
                i = 1
                For iLoop = LeRang - 1 To 1 Step -1
                    If TabIdentifiantsCalquePointEnCours(iLoop) <> IdenSelect Then
                        i = iLoop + 1
                        Exit For
                    End If
                Next
                j = NumLig
                For iLoop = LeRang + 1 To NumLig
                    If TabIdentifiantsCalquePointEnCours(iLoop) <> IdenSelect Then
                        j = iLoop - 1
                        Exit For
                    End If
                Next
                If i <= 0 Then i = 1
                If j > NumLig Then j = NumLig
                For iLoop = i To j
                    Temp = FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur)
                    If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                        If Temp = "000" Then
                            FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                        End If
                    Else
                        FondAI(CalqueCarteCercle).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Next iLoop
            End If
        End If

        ' Mettre aussi à jour TabloStat pour les points lignes
        If CalqueCarteLigne > 0 Then
            ' This repeats the circle case for the line layer, with the same point identifier and
            ' rank arrays.
            NumLig = UBound(TabIdentifiantsCalquePointEnCours)
            LeRang = Array.BinarySearch(TabIdentifiantsCalquePointEnCours, IdenSelect)

            If LeRang > 0 Then
                Temp = FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur)
                If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                    If Temp = "000" Then
                        FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Else
                    FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(LeRang)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If
                i = 1
                For iLoop = LeRang - 1 To 1 Step -1
                    If TabIdentifiantsCalquePointEnCours(iLoop) <> IdenSelect Then
                        i = iLoop + 1
                        Exit For
                    End If
                Next
                j = NumLig
                For iLoop = LeRang + 1 To NumLig
                    If TabIdentifiantsCalquePointEnCours(iLoop) <> IdenSelect Then
                        j = iLoop - 1
                        Exit For
                    End If
                Next
                If i <= 0 Then i = 1
                If j > NumLig Then j = NumLig
                For iLoop = i To j
                    Temp = FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur)
                    If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                        If Temp = "000" Then
                            FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                        End If
                    Else
                        FondAI(CalqueCarteLigne).DataCalque(TabRangsIdentifiantsCalquePointEnCours(iLoop)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Next iLoop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills ComboBox8 with distribution figures for the variable selected in ComboBox4. Figures
    ''' are computed only for quantity and ratio variables. ComboBox4's blank entry at index 0 makes
    ''' SelectedIndex equal to the variable index.
    ''' </summary>
    Public Sub CalculerParamVarRequete()
        ' Calculer les paramètres de distribution des variables sélectionnées dans la requete sql
        ' ---------------------------------------------------------------------------------------
        ' p. ex. min, max, p25, p50, moyenne, ...
        Dim NoColonneStat As Long
        Dim TypeRep As String
        Dim iLin As Long
        Dim ValInter As Double
        Dim NumLigEchant As Long
        Dim SOMME_SQL As Double
        Dim EchantVal() As Double
        Dim EchantString As String
        Dim NumVarchoix As Long


        ' Vider la combo box
        Fform1.ComboBox8.Items.Clear()

        ' Choper la variable
        NoColonneStat = Fform1.ComboBox4.SelectedIndex
        ' Le type de la variable
        TypeRep = TypeStat(NoColonneStat)
        ' Nominal variables, and any other type, leave ComboBox8 empty.
        Select Case TypeRep
            Case "TypeQuantité", "TypeRapport"
                ' Trier les valeurs-variables en ordre croissant
                ReDim EchantVal(NumLignesFichierStat)
                NumLigEchant = 0
                SOMME_SQL = 0.0#
                For iLin = 1 To NumLignesFichierStat
                    ' Val reads only a period as the decimal separator and stops at the first
                    ' other character. For example, "12.5" gives 12.5, while "12,5" gives 12.
                    ValInter = Val(TabloStat(iLin).ValeurStat(NoColonneStat))
                    ' Values equal to -1.0E+99 are left out of both the sample and the sum.
                    If ValInter <> -1.0E+99 Then
                        NumLigEchant = NumLigEchant + 1
                        EchantVal(NumLigEchant) = ValInter
                        SOMME_SQL = SOMME_SQL + ValInter
                    End If
                Next iLin
                ReDim Preserve EchantVal(NumLigEchant)
                ' The array is sorted from index 1 over NumLigEchant entries, so index 0 takes no
                ' part in the sort.
                Array.Sort(EchantVal, 1, CInt(NumLigEchant))
                ' With 100 or more values, the full list of percentiles is shown. With 10 to 99
                ' values, only the quartiles are shown. With fewer than 10, ComboBox8 stays empty.
                If NumLigEchant >= 100 Then
                    Dim LigMin As Long
                    Dim LigP1 As Long
                    Dim LigP5 As Long
                    Dim LigD1 As Long
                    Dim LigQ1 As Long
                    Dim LigQ2 As Long
                    Dim LigQ3 As Long
                    Dim LigA1 As Long
                    Dim LigA2 As Long
                    Dim LigMax As Long
                    Dim LigMoy As Long
                    Dim ValInterVar As Double
                    Dim contenuVar As String
                    ' SOMME_SQL now holds the mean, which is rounded to three decimals when it is
                    ' displayed.
                    SOMME_SQL = SOMME_SQL / NumLigEchant
                    ' Afficher la distribution dans la combo
                    ValInterVar = EchantVal(1)
                    contenuVar = "min : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p05
                    NumVarchoix = NumLigEchant * 0.05
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p05 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p10
                    NumVarchoix = NumLigEchant * 0.1
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p10 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p20
                    NumVarchoix = NumLigEchant * 0.2
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p20 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p25
                    NumVarchoix = NumLigEchant * 0.25
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p25 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p30
                    NumVarchoix = NumLigEchant * 0.3
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p30 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p40
                    NumVarchoix = NumLigEchant * 0.4
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p40 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p50
                    NumVarchoix = NumLigEchant * 0.5
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p50 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p60
                    NumVarchoix = NumLigEchant * 0.6
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p60 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p70
                    NumVarchoix = NumLigEchant * 0.7
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p70 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p75
                    NumVarchoix = NumLigEchant * 0.75
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p75 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p80
                    NumVarchoix = NumLigEchant * 0.8
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p80 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p90
                    NumVarchoix = NumLigEchant * 0.9
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p90 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p95
                    NumVarchoix = NumLigEchant * 0.95
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p95 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' maximum
                    ValInterVar = EchantVal(NumLigEchant)
                    contenuVar = "max : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' moyenne
                    contenuVar = RechercheResource("T0528") & Str(Math.Round(SOMME_SQL, 3))
                    Fform1.ComboBox8.Items.Add(contenuVar)
                ElseIf NumLigEchant >= 10 Then
                    Dim LigMin As Long
                    Dim LigQ1 As Long
                    Dim LigQ2 As Long
                    Dim LigQ3 As Long
                    Dim LigMax As Long
                    Dim LigMoy As Long
                    Dim ValInterVar As Double
                    Dim contenuVar As String

                    SOMME_SQL = SOMME_SQL / NumLigEchant
                    ' Afficher la distribution dans la combo
                    ValInterVar = EchantVal(1)
                    contenuVar = "min : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p25
                    NumVarchoix = NumLigEchant * 0.25
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p25 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p50
                    NumVarchoix = NumLigEchant * 0.5
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p50 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' p75
                    NumVarchoix = NumLigEchant * 0.75
                    ValInterVar = EchantVal(NumVarchoix)
                    contenuVar = "p75 : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' maximum
                    ValInterVar = EchantVal(NumLigEchant)
                    contenuVar = "max : " & Str(ValInterVar)
                    Fform1.ComboBox8.Items.Add(contenuVar)
                    ' moyenne
                    contenuVar = RechercheResource("T0528") & Str(Math.Round(SOMME_SQL, 3))
                    Fform1.ComboBox8.Items.Add(contenuVar)
                End If
        End Select
    End Sub

#End Region
#Region "Sql Afficher"

    ''' <summary>
    ''' Shows only the colour choice, Label75 and ComboBox7, and hides the other query controls.
    ''' </summary>
    Public Sub SqlAfficher_1()
        With Fform1
            .Label75.Show()
            .ComboBox7.Show()
            .Label74.Hide()
            .ComboBox6.Hide()
            .Label72.Hide()
            .ComboBox4.Hide()
            .Label73.Hide()
            .ComboBox5.Hide()
            .Label76.Hide()
            .ComboBox8.Hide()
            .CheckBox32.Hide()
        End With
    End Sub
    ''' <summary>
    ''' Hides every control used by the query builder.
    ''' </summary>
    Public Sub SqlEffacerTout()
        With Fform1
            .Label75.Hide()
            .ComboBox7.Hide()
            .Label74.Hide()
            .ComboBox6.Hide()
            .Label72.Hide()
            .ComboBox4.Hide()
            .Label73.Hide()
            .ComboBox5.Hide()
            .Label76.Hide()
            .ComboBox8.Hide()
            .CheckBox32.Hide()
        End With
    End Sub

#End Region
#Region "Fonctions texte"

    ''' <summary>
    ''' Replaces each double quote with an underscore. For example, A"B becomes A_B, so the value
    ''' can be quoted in an INSERT without any quote doubling.
    ''' </summary>
    Public Function NettoyerValeursNominales(ByVal Texte As String) As String
        ' Supprimer les " dans le texte d'une valeur nominale
        Texte = Replace(Texte, """", "_")
        NettoyerValeursNominales = Texte
    End Function
    ''' <summary>
    ''' Removes every double quote from a name before it is written to the BDD name column. For
    ''' example, A"B becomes AB.
    ''' </summary>
    Public Function NettoyerValeursNoms(ByVal Texte As String) As String
        ' Supprimer les " dans le texte d'une valeur nom de la BDD.
        ' Les \" du fichier sont transformés en "
        If InStr(1, Texte, """") > 0 Then
            Texte = Replace(Texte, """", "")
        End If
        NettoyerValeursNoms = Texte
    End Function

#End Region

End Module
