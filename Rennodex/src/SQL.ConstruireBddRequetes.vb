' Exports the loaded statistics rows into an Excel workbook that the ACE OLE DB provider treats as
' a database, then runs the user's SQL program against it to colour map identifiers. ConstruireBDD
' recreates the workbook, builds a sheet named BDD with one column per variable and inserts each
' matched row; ExecuterRequeteSql reads that same file, so it depends on the export having been
' done. For each statement, a COULn tag is taken out to choose a colour code, and the first column
' of every result row is passed as an identifier to MettreAJourVariableExploSQL. The editor
' helpers share TabloMotsSql: ConstruireRequete appends each inserted word with its colour, and
' ColorierProgramme repaints the text from that list. Percentile statistics for a chosen variable
' are offered in ComboBox8 as help for writing conditions.
Imports System.IO 'Pour les fichiers

Module SQL

    ''' <summary>
    ''' Does not throw: failures come back as ErreurCode = 1 with the exception text in TexteErreur,
    ''' and a full run sets ErreurCode = 0 after the last insert.
    ''' </summary>
    Sub ConstruireBDD(ByRef ErreurCode As Int64, ByRef TexteErreur As String)
        Dim i As Int64
        Dim CheminVersBase As String

        Dim Objtable As New ADOX.Table
        Dim Objcat As New ADOX.Catalog
        Dim TypeNumERIC As Object
        Dim TypeDOUBLE As ADOX.DataTypeEnum
        Dim TypeTEXT As Object

        Dim StructureInsert As String
        Dim RequetesInsert As String

        Dim TexeNomVar As String
        Dim TexeValVar As String
        Dim Txt As String
        Dim j, NumCol As Int64
        Dim CnBase As Object

        Try
            ' The old workbook is deleted so the table is always rebuilt from scratch; if the
            ' delete fails (for example a locked file), the error is swallowed and the later ADOX
            ' steps decide the outcome.
            CheminVersBase = CheminMesDocumentsRennodex & "Rennodex_SQL.xls"
            Dim Fich1 As FileInfo = New FileInfo(CheminVersBase)
            If Fich1.Exists Then
                Fich1.Delete()
            End If
        Catch ex As Exception

        End Try

        Dim CheminSQL As Object
        CheminSQL = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls" & ";"
        ' Assigning a connection string to ActiveConnection makes the ADOX catalog open its own
        ' connection to the workbook; with Excel 8.0 properties each worksheet is seen as a table.
        Objcat.ActiveConnection = CheminSQL

        Try
            ' Dropping an existing BDD table is attempted in case the file survived the delete;
            ' the error raised when the table is absent is ignored.
            Objcat.Tables.Delete("BDD")
        Catch ex As Exception

        End Try

        Objtable.Name = "BDD"

        ' All three hold ADOX.DataTypeEnum values: quantities become adInteger, ratios adDouble,
        ' and text columns adLongVarWChar with a defined size of 50.
        TypeNumERIC = ADOX.DataTypeEnum.adInteger
        TypeDOUBLE = ADOX.DataTypeEnum.adDouble
        TypeTEXT = ADOX.DataTypeEnum.adLongVarWChar

        StructureInsert = "INSERT INTO BDD("
        ' The first column is always the identifier column, its name taken from the first header
        ' of the statistics file and cleaned for use as a field name.
        TexeNomVar = NettoyerNomVar(NomColFichierStat(1))
        Objtable.Columns.Append(TexeNomVar, TypeTEXT, 50)
        StructureInsert = StructureInsert & TexeNomVar
        ' When the file has exactly one more column than the variable count (e.g. 6 columns, 5
        ' variables), a name column labelled by resource R590 follows the identifier; the same
        ' test before the VALUES list keeps column list and values aligned.
        If NumColFichierStat - NumVarStat = 1 Then
            Objtable.Columns.Append(RechercheResource("R590"), TypeTEXT, 50)
            StructureInsert = StructureInsert & "," & RechercheResource("R590")
        End If

        ' The blank first item puts variable i at combo index i, which CalculerParamVarRequete
        ' relies on when it uses SelectedIndex to index TypeStat and ValeurStat.
        Fform1.ComboBox4.Items.Add("")
        For i = 1 To NumVarStat - 1
            TexeNomVar = NomVarStatSansType(i)
            TexeNomVar = NettoyerNomVar(TexeNomVar)
            Select Case TypeStat(i)
                Case "TypeQuantité" : Objtable.Columns.Append(TexeNomVar, TypeNumERIC)
                Case "TypeRapport" : Objtable.Columns.Append(TexeNomVar, TypeDOUBLE)
                Case "TypeNominal" : Objtable.Columns.Append(TexeNomVar, TypeTEXT, 50)
            End Select
            StructureInsert = StructureInsert & "," & TexeNomVar
            Fform1.ComboBox4.Items.Add(TexeNomVar)
        Next i
        ' The prefix now reads like INSERT INTO BDD(Iden,Var1,Var2) and is reused for every row.
        StructureInsert = StructureInsert & ") "

        Try
            ' Appending the table writes its definition into the workbook; on failure the
            ' connection is closed and the error returned with code 1 before any row is inserted.
            Objcat.Tables.Append(Objtable)
        Catch ex As Exception
            Objcat.ActiveConnection.Close()
            ErreurCode = 1
            TexteErreur = ex.Message
            Exit Sub
        End Try

        ' The ADOX catalog is released before a separate ADODB connection is opened for the
        ' inserts.
        Objcat.ActiveConnection.Close()
        Objtable = Nothing
        Objcat = Nothing
        CheminSQL = Nothing

        Try
            ' CnBase is late-bound, so Open, Execute and State are resolved at run time.
            CnBase = New ADODB.Connection

            CnBase.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls" & ";"

            CnBase.Open()
            RequetesInsert = ""
            Txt = ""
            ' NumCol walks data rows, not columns; rows with Matched = 0 get no INSERT. Its value
            ' is added to the error message so the user knows which row failed.
            For NumCol = 1 To NumLignesFichierStat
                If TabloStat(NumCol).Matched = 0 Then
                    GoTo SuivantRequete
                End If

                Txt = "VALUES ("
                ' Every value, numbers included, is written as a double-quoted literal with inner
                ' quotes doubled, so A"B becomes "A""B".
                Txt = Txt & Chr(34) & Replace(TabloStat(NumCol).Iden, Chr(34), Chr(34) & Chr(34)) & Chr(34)

                If NumColFichierStat - NumVarStat = 1 Then
                    TexeNomVar = TabloStat(NumCol).Nom
                    TexeNomVar = RTrim(TexeNomVar)
                    Txt = Txt & "," & Chr(34) & Replace(TabloStat(NumCol).Nom, Chr(34), Chr(34) & Chr(34)) & Chr(34)
                End If

                For j = 1 To NumVarStat - 1
                    TexeValVar = TabloStat(NumCol).ValeurStat(j)
                    ' Decimal points become commas and the value is trimmed, so " 3.5 " is
                    ' inserted as "3,5".
                    TexeValVar = Replace(TexeValVar, ".", ",")
                    TexeValVar = RTrim(TexeValVar)
                    TexeValVar = LTrim(TexeValVar)

                    ' Blank values and a lone separator become the sentinel -1e+99, the same
                    ' missing-value marker that CalculerParamVarRequete skips.
                    If TexeValVar = "," Then TexeValVar = "-1e+99"
                    If TexeValVar = "" Then TexeValVar = "-1e+99"
                    If TexeValVar = " " Then TexeValVar = "-1e+99"

                    ' Only nominal values get the extra cleaning; their double quotes become
                    ' underscores, so the quote doubling below finds none to double.
                    Select Case TypeStat(j)
                        Case "TypeNominal"
                            TexeValVar = NettoyerValeursNominales(TexeValVar)
                            TexeValVar = TexeValVar

                    End Select

                    Txt = Txt & "," & Chr(34) & Replace(TexeValVar, Chr(34), Chr(34) & Chr(34)) & Chr(34)
                Next j
                Txt = Txt & ");"

                ' One Execute per row, e.g. INSERT INTO BDD(Iden,X) VALUES ("12","3,5"); an error
                ' stops the loop and rows already inserted stay in the workbook.
                RequetesInsert = StructureInsert & Txt
                CnBase.Execute(RequetesInsert)
SuivantRequete:
            Next NumCol
            CnBase.Close()
            ErreurCode = 0
        Catch ex As Exception
            ' The connection is closed only when it is still open, since the failure may have come
            ' from Open itself.
            If CnBase IsNot Nothing AndAlso CnBase.State = ADODB.ObjectStateEnum.adStateOpen Then CnBase.Close()

            Dim Msg As String = RechercheResource("R532") & Str(NumCol)
            ErreurCode = 1
            TexteErreur = ex.Message & vbCrLf & vbCrLf & Msg
        End Try
    End Sub

    ''' <summary>
    ''' Turns a header into a field name: % becomes Pct first, then every listed punctuation mark,
    ''' space and non-breaking space (ChrW 160) becomes an underscore. "Taux %/an" gives
    ''' "Taux_Pct_an"; different headers such as "a-b" and "a+b" both give "a_b".
    ''' </summary>
    Function NettoyerNomVar(ByVal Texte As String) As String
        Texte = Replace(Texte, "%", "Pct")
        Texte = Replace(Texte, " ", "_")
        Texte = Replace(Texte, "/", "_")
        Texte = Replace(Texte, "#", "_")
        Texte = Replace(Texte, "-", "_")
        Texte = Replace(Texte, "+", "_")
        Texte = Replace(Texte, "*", "_")
        Texte = Replace(Texte, "'", "_")
        Texte = Replace(Texte, Chr(34), "_")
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

    ''' <summary>
    ''' Runs the program in the editor: resets every colour code, splits the text into statements,
    ''' runs each in turn, colours the identifiers it returns, then writes a normalised copy of the
    ''' program back into the editor.
    ''' </summary>
    Sub ExecuterRequeteSql()
        Dim Msg As String
        Dim NumRequete, numreq As Int64
        Dim Req, Requetes(), AncProgRequetes As String
        Dim MsgBox As String
        Dim Titre1, Titre2 As String

        Dim DS As DataSet = New DataSet
        Dim CheminSQL As String
        Dim CnBase As OleDb.OleDbConnection
        Dim DA As OleDb.OleDbDataAdapter
        Dim DBTable As Object
        Dim dr As Object
        Dim Couleur, TexteCouleur As String

        ' Slot 0 is never used; ProgramRequetes fills Requetes from index 1.
        ReDim Requetes(0)

        ' Colour codes are reset before any query so only rows selected by this program end up
        ' coloured.
        CarteGrise()

        DistribuerCartes("Ecran", 1)

        AfficherSelecteursCouleurExplo()

        Try
            ' Building the connection is guarded by the outer Try; an Open failure is instead
            ' handed to ErreurOuvertureFichierFinRennodex by the inner Catch, and execution then
            ' continues.
            CheminSQL = "Provider = Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & CheminMesDocumentsRennodex & "Rennodex_SQL.xls" & ";"

            CnBase = New OleDb.OleDbConnection(CheminSQL)
            Try
                CnBase.Open()
            Catch ex As Exception
                ErreurOuvertureFichierFinRennodex(ex.Message, CheminMesDocumentsRennodex & "Rennodex_SQL.xls")
            End Try

        Catch ex As Exception

            Msg = RechercheResource("R502")
            Fform1.Label71.BackColor = Color.PaleGoldenrod
            Fform1.Label71.ForeColor = Color.Red
            Fform1.Label71.Text = Msg
            Fform1.Label71.Refresh()
            Beep()
            Fform1.Label71.Show()
            Fform1.Panel48.Show()
            ' DoEvents lets the label paint before Sleep blocks the UI thread for two seconds.
            Application.DoEvents()
            Threading.Thread.Sleep(2000)
            Fform1.Label71.Hide()
            Fform1.Panel48.Hide()
            Application.DoEvents()
            Exit Sub
        End Try

        ' Requetes(1..NumRequete) receives trimmed statements without their ';'; with no statement
        ' the method jumps straight to disposing the connection.
        ProgramRequetes(Fform1.RichTextBox2.Text, Requetes, NumRequete)

        If NumRequete = 0 Then
            GoTo SuiteSujetProgramPwrQgis
        End If

        AncProgRequetes = ""
        For numreq = 1 To NumRequete
            Req = Requetes(numreq)
            Couleur = ""
            TexteCouleur = ""
            ' Req is modified in place: its COULn tag is removed, Couleur gets the three-digit
            ' code and TexteCouleur the tag; untagged statements take the colour from the lasso
            ' selector.
            RechercherCouleurDansRequete(Req, Couleur, TexteCouleur)

            If Couleur = "" Then
                Couleur = RenvoyerRangCouleursExploSelectionLasso()
            End If

            Try
                ' Reset drops the previous result so Tables(0) is this query's result. Fill opens
                ' the connection when it is closed and closes it again, so the Close after the
                ' first query does not stop later ones.
                DS.Reset()
                DA = New OleDb.OleDbDataAdapter(Req, CnBase)
                DA.Fill(DS)
                CnBase.Close()

            Catch ex As Exception
                Titre1 = RechercheResource("R503")
                Titre2 = RechercheResource("R504")

                ' The message names the failing statement number; the method then exits, keeping
                ' the colours from earlier statements and leaving the editor text unchanged.
                MsgBox = Titre1 & Str(numreq) & " !" & vbCrLf & ex.Message & vbCrLf & Titre2
                Fform1.Label71.BackColor = Color.PaleGoldenrod
                Fform1.Label71.ForeColor = Color.Red
                Fform1.Label71.Text = MsgBox
                Fform1.Label71.Show()
                Application.DoEvents()
                Beep()
                Threading.Thread.Sleep(3000)
                Fform1.Label71.Hide()
                CnBase.Dispose()
                Exit Sub
            End Try

            TexteCouleur = LTrim(TexteCouleur)
            TexteCouleur = RTrim(TexteCouleur)

            ' The statement is rebuilt with its tag in front and ';' after: "SELECT Iden FROM BDD
            ' WHERE X>3 COUL2" becomes "COUL2 SELECT Iden FROM BDD WHERE X>3  ;", whose double
            ' spaces are collapsed later.
            Req = TexteCouleur & " " & Req & ";"
            AncProgRequetes = AncProgRequetes & Req

            ' Only column 0 of each result row is used, as the identifier to colour; an error on
            ' one row is ignored so the remaining rows are still processed.
            DBTable = DS.Tables(0)
            For Each dr In DBTable.Rows
                Try
                    MettreAJourVariableExploSQL(dr(0), Couleur)
                Catch
                End Try

            Next
            ' The map is redrawn after each statement; when CheckBox32 is checked, later
            ' statements only colour rows still at "000", so earlier statements win.
            DistribuerCartes("Ecran", 1)
            AfficherSelecteursCouleurExplo()
        Next
        ' The program is trimmed, runs of spaces collapsed and line breaks turned into spaces
        ' before it replaces the editor text and is recoloured.
        AncProgRequetes = RTrim(AncProgRequetes)
        AncProgRequetes = LTrim(AncProgRequetes)
        AncProgRequetes = SupprimerDoublesEspaces(AncProgRequetes)
        AncProgRequetes = SupprimerVBCRLF(AncProgRequetes)
        Fform1.RichTextBox2.Clear()
        Fform1.RichTextBox2.Text = AncProgRequetes
        ColorierProgramme()

        Titre1 = RechercheResource("R505")
        Titre2 = RechercheResource("R506")
        Dim Titre3 As String = RechercheResource("R507")
        MsgBox = Titre1 & " !" & vbCrLf & Titre2 & vbCrLf & Titre3
        ' Success message shown for three seconds in different colours from the error messages.
        Fform1.Label71.BackColor = Color.SlateGray
        Fform1.Label71.ForeColor = Color.Chartreuse
        Fform1.Label71.Text = MsgBox
        Fform1.Label71.Show()
        Fform1.Panel48.Show()
        Application.DoEvents()
        Threading.Thread.Sleep(3000)
        Fform1.Label71.Hide()

SuiteSujetProgramPwrQgis:
        ' Reached both after the last statement and when the program holds no statement.
        CnBase.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the first character, then skips any space that follows a kept space, so "a   b"
    ''' becomes "a b"; an empty string yields an empty string.
    ''' </summary>
    Private Function SupprimerDoublesEspaces(ByVal RequetesExecutees As String) As String
        Dim i, j As Int64
        Dim CarMin As String
        Dim CarAct As String
        Dim AncCar As String
        Dim RequetesSansDoubles As String

        j = Len(RequetesExecutees)

        CarMin = Mid(RequetesExecutees, 1, 1)
        AncCar = CarMin
        RequetesSansDoubles = AncCar

        For i = 2 To j
            CarAct = Mid(RequetesExecutees, i, 1)
            If AncCar = " " And CarAct = " " Then GoTo SuivDoub
            RequetesSansDoubles = RequetesSansDoubles & CarAct
            AncCar = CarAct
SuivDoub:
        Next i
        SupprimerDoublesEspaces = RequetesSansDoubles
    End Function

    ''' <summary>
    ''' Each CR and each LF becomes one space, so "A" &amp; vbCrLf &amp; "B" becomes "A  B"; callers
    ''' collapse spaces separately.
    ''' </summary>
    Private Function SupprimerVBCRLF(ByVal RequetesExecutees As String) As String
        Dim i, j As Int64
        Dim CarAct As String
        Dim RequetesSansVBCRLF As String

        j = Len(RequetesExecutees)
        RequetesSansVBCRLF = ""

        For i = 1 To j
            CarAct = Mid(RequetesExecutees, i, 1)
            If CarAct = Chr(13) Or CarAct = Chr(10) Then CarAct = " "
            RequetesSansVBCRLF = RequetesSansVBCRLF & CarAct
SuivDoub:
        Next i
        SupprimerVBCRLF = RequetesSansVBCRLF
    End Function

    ''' <summary>
    ''' Finds a COULn tag in the statement, removes it in place and returns its tag name and
    ''' zero-padded code, e.g. COUL7 gives "007".
    ''' </summary>
    Private Sub RechercherCouleurDansRequete(ByRef Requete As String, ByRef Couleur As String, ByRef TexteCouleur As String)
        Dim i As Int64
        Dim NomCouleur As String
        Dim TabCouleur(30) As String
        Dim TabCodeCouleur(30) As String

        TabCouleur(1) = "COUL1"
        TabCouleur(2) = "COUL2"
        TabCouleur(3) = "COUL3"
        TabCouleur(4) = "COUL4"
        TabCouleur(5) = "COUL5"
        TabCouleur(6) = "COUL6"
        TabCouleur(7) = "COUL7"
        TabCouleur(8) = "COUL8"
        TabCouleur(9) = "COUL9"
        TabCouleur(10) = "COUL10"
        TabCouleur(11) = "COUL11"
        TabCouleur(12) = "COUL12"
        TabCouleur(13) = "COUL13"
        TabCouleur(14) = "COUL14"
        TabCouleur(15) = "COUL15"
        TabCouleur(16) = "COUL16"
        TabCouleur(17) = "COUL17"
        TabCouleur(18) = "COUL18"
        TabCouleur(19) = "COUL19"
        TabCouleur(20) = "COUL20"
        TabCouleur(21) = "COUL21"
        TabCouleur(22) = "COUL22"
        TabCouleur(23) = "COUL23"
        TabCouleur(24) = "COUL24"
        TabCouleur(25) = "COUL25"
        TabCouleur(26) = "COUL26"
        TabCouleur(27) = "COUL27"
        TabCouleur(28) = "COUL28"
        TabCouleur(29) = "COUL29"
        TabCouleur(30) = "COUL30"

        TabCodeCouleur(1) = "001"
        TabCodeCouleur(2) = "002"
        TabCodeCouleur(3) = "003"
        TabCodeCouleur(4) = "004"
        TabCodeCouleur(5) = "005"
        TabCodeCouleur(6) = "006"
        TabCodeCouleur(7) = "007"
        TabCodeCouleur(8) = "008"
        TabCodeCouleur(9) = "009"
        TabCodeCouleur(10) = "010"
        TabCodeCouleur(11) = "011"
        TabCodeCouleur(12) = "012"
        TabCodeCouleur(13) = "013"
        TabCodeCouleur(14) = "014"
        TabCodeCouleur(15) = "015"
        TabCodeCouleur(16) = "016"
        TabCodeCouleur(17) = "017"
        TabCodeCouleur(18) = "018"
        TabCodeCouleur(19) = "019"
        TabCodeCouleur(20) = "020"
        TabCodeCouleur(21) = "021"
        TabCodeCouleur(22) = "022"
        TabCodeCouleur(23) = "023"
        TabCodeCouleur(24) = "024"
        TabCodeCouleur(25) = "025"
        TabCodeCouleur(26) = "026"
        TabCodeCouleur(27) = "027"
        TabCodeCouleur(28) = "028"
        TabCodeCouleur(29) = "029"
        TabCodeCouleur(30) = "030"

        ' Scanning from 30 down finds COUL12 and removes it before COUL1 is tested, so COUL1
        ' cannot match inside COUL12. Every tag present is removed, and the lowest-numbered one
        ' found last sets the outputs: COUL3 and COUL5 together give "003".
        For i = 30 To 1 Step -1
            NomCouleur = TabCouleur(i)
            If InStr(1, Requete, NomCouleur) > 0 Then
                TexteCouleur = NomCouleur
                Couleur = TabCodeCouleur(i)
                Requete = Replace(Requete, NomCouleur, " ")
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Cuts the program at every ';' and returns the statements in Requetes(1..NumRequete);
    ''' NumRequete is reset to 0 first.
    ''' </summary>
    Private Sub ProgramRequetes(ByVal Programme As String, ByRef Requetes() As String, ByRef NumRequete As Int64)
        Dim i As Int64
        Dim Car, Requete As String

        NumRequete = 0
        Programme = LTrim(Programme)
        Programme = RTrim(Programme)
        Requete = ""

        For i = 1 To Len(Programme)
            Car = Mid(Programme, i, 1)
            Requete = Requete & Car
            If Car = ";" Then
                NumRequete = NumRequete + 1
                ReDim Preserve Requetes(NumRequete)
                Requetes(NumRequete) = Requete
                Requete = ""
            End If
        Next i

        'S'il n'y a pas de ';' terminal ou bien s'il manque le dernier ';', on le rajoute.
        If Requete.Trim().Length > 0 Then
            If Mid(Requete, Len(Requete), 1) <> ";" Then
                NumRequete = NumRequete + 1
                ReDim Preserve Requetes(NumRequete)
                Requetes(NumRequete) = Requete
            End If
        End If

        'Nettoyage
        For i = 1 To NumRequete
            ' Each statement has spaces collapsed, line breaks turned into spaces, tabs deleted
            ' rather than replaced (so "a" & vbTab & "b" gives "ab"), its ';' removed and ends
            ' trimmed.
            Requete = Requetes(i)
            Requete = SupprimerDoublesEspaces(Requete)
            Requete = SupprimerVBCRLF(Requete)
            Requete = Replace(Requete, vbTab, "")
            Requete = Replace(Requete, ";", "")
            Requete = RTrim(Requete)
            Requete = LTrim(Requete)
            Requetes(i) = Requete
        Next
    End Sub

    ''' <summary>
    ''' Every row of TabloStat is given colour "000", except rows whose colour variable holds
    ''' StringManquant, which keep that marker; each value is applied by identifier through
    ''' MettreAJourVariableExplo.
    ''' </summary>
    Sub CarteGrise()
        Dim NumIden As String
        Dim CouleurAttribuee As String
        Dim i As Int64

        CouleurAttribuee = "000"
        For i = 1 To UBound(TabloStat)
            NumIden = TabloStat(i).Iden
            If TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                CouleurAttribuee = StringManquant
            Else
                CouleurAttribuee = "000"
            End If
            MettreAJourVariableExplo(NumIden, CouleurAttribuee)
        Next i
    End Sub

    ''' <summary>
    ''' Inserts the chosen combo text at the editor caret, replacing any selection, and records the
    ''' trimmed word with a colour by kind in TabloMotsSql; picking white in the colour combo or
    ''' empty text inserts nothing.
    ''' </summary>
    Sub ConstruireRequete(ByVal TexteComboBox As String, ByVal TypeChaine As String)
        Dim CouleurECrire As Color
        Dim textGen, TexteAInserer As String
        Dim PositionCurseur As Int64
        Dim LongSelect As Int64
        Dim FinTextegen As String
        Dim LongFin As Int64
        Dim i As Int64
        Dim MotsCles As String

        Select Case TypeChaine
            Case "variable" : CouleurECrire = Color.Green
            Case "operateur" : CouleurECrire = Color.Red
            Case "instruction" : CouleurECrire = Color.Blue
            Case "couleur" : CouleurECrire = Fform1.ComboBox7.SelectedItem
            Case "valeur" : CouleurECrire = Color.Magenta
        End Select
        If CouleurECrire = Color.White Then Exit Sub
        If TexteComboBox = "" Then Exit Sub

        textGen = Fform1.RichTextBox2.Text
        TexteAInserer = ""

        PositionCurseur = Fform1.RichTextBox2.SelectionStart
        LongSelect = Fform1.RichTextBox2.SelectionLength

        ' A selection is cut out by joining the text before and after it: "ABCDEF" with start 2
        ' and length 2 becomes "AB" & "EF" = "ABEF".
        If LongSelect > 0 Then
            FinTextegen = Left(textGen, PositionCurseur)
            LongFin = Len(textGen) - (PositionCurseur + LongSelect)
            FinTextegen = Right(textGen, LongFin)
            textGen = Left(textGen, PositionCurseur) & FinTextegen
            Fform1.RichTextBox2.Clear()
            Fform1.RichTextBox2.Text = textGen
        End If

        ' The word gets a single trailing space when the editor is empty at the caret, otherwise
        ' one space on each side.
        If PositionCurseur = Len(textGen) Then
            If PositionCurseur = 0 Then
                TexteAInserer = TexteComboBox & " "
            Else
                TexteAInserer = " " & TexteComboBox & " "
            End If
        ElseIf PositionCurseur = 0 Then
            TexteAInserer = " " & TexteComboBox & " "
        Else
            TexteAInserer = " " & TexteComboBox & " "
        End If

        Try
            ' TabloMotsSql grows by one entry each insertion, so inserting a word twice leaves two
            ' entries, and the later one's colour is painted last.
            i = UBound(TabloMotsSql) + 1
            ReDim Preserve TabloMotsSql(i)
            MotsCles = RTrim(TexteAInserer)
            MotsCles = LTrim(MotsCles)
            TabloMotsSql(i).MotSQL = MotsCles
            TabloMotsSql(i).CouleurMotSQL = CouleurECrire
            ' Setting Text drops all formatting, which is why the whole program is recoloured
            ' right after.
            Fform1.RichTextBox2.Text = Fform1.RichTextBox2.Text.Insert(PositionCurseur, TexteAInserer)
            ColorierProgramme()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints the editor from TabloMotsSql: everything is first set to black on AliceBlue, then
    ''' each recorded word, from index 1 in order, is coloured at every place it occurs, later
    ''' entries overriding earlier ones.
    ''' </summary>
    Sub ColorierProgramme()
        Dim textGen As String
        Dim i, postxte As Int64
        Dim PositionDepart As Integer
        Dim TexteReq, Car, TexteMot As String
        Dim TexteValide As Boolean

        textGen = Fform1.RichTextBox2.Text
        Fform1.RichTextBox2.SelectionStart = 0
        Fform1.RichTextBox2.Select(0, Len(textGen))
        Fform1.RichTextBox2.SelectionBackColor = Color.AliceBlue
        Fform1.RichTextBox2.SelectionColor = Color.Black

        i = UBound(TabloMotsSql)
        If i <= 0 Then
            Fform1.RichTextBox2.Focus()
            Exit Sub
        End If

        For postxte = 1 To i
            TexteReq = TabloMotsSql(postxte).MotSQL

            ' On sélectionne le mot à colorier s'il existe.
            TexteValide = True
            PositionDepart = 1
            While TexteValide
                ' InStr positions start at 1 while RichTextBox selections start at 0, hence the
                ' minus one; matches are plain substrings, so a recorded X is also coloured inside
                ' MAX.
                PositionDepart = InStr(PositionDepart, textGen, TexteReq)

                If PositionDepart > 0 Then
                    Fform1.RichTextBox2.SelectionStart = PositionDepart - 1
                    Fform1.RichTextBox2.Select(PositionDepart - 1, Len(TexteReq))

                    'Ne garder que les caractères qui peuvent former un nom de couleur.
                    TexteMot = ""
                    For i = 1 To Len(TexteReq)
                        Car = Mid(TexteReq, i, 1)
                        Select Case Car
                            Case "C", "O", "U", "L", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                TexteMot = TexteMot & Car
                        End Select
                    Next i

                    'Si c'est un nom de couleur (commence par 'COUL' et finit par un nombre), on le surligne dans sa couleur, sinon on l'écrit dans sa couleur.
                    Select Case TexteMot
                        Case "COUL1", "COUL2", "COUL3", "COUL4", "COUL5", "COUL6", "COUL7", "COUL8", "COUL9", "COUL10", _
                             "COUL11", "COUL12", "COUL13", "COUL14", "COUL15", "COUL16", "COUL17", "COUL18", "COUL19", "COUL20", _
                             "COUL21", "COUL22", "COUL23", "COUL24", "COUL25", "COUL26", "COUL27", "COUL28", "COUL29", "COUL30"
                            Fform1.RichTextBox2.SelectionBackColor = TabloMotsSql(postxte).CouleurMotSQL
                            Fform1.RichTextBox2.SelectionColor = Color.SlateGray
                        Case Else
                            Fform1.RichTextBox2.SelectionBackColor = Color.AliceBlue
                            Fform1.RichTextBox2.SelectionColor = TabloMotsSql(postxte).CouleurMotSQL
                    End Select
                    ' The search resumes after the match, so each occurrence is painted once and
                    ' the loop ends when InStr returns 0.
                    PositionDepart = PositionDepart + Len(TexteReq)
                Else
                    TexteValide = False
                End If
            End While
        Next postxte

        ' The caret is left at the end with default colours, so newly typed text is black on
        ' AliceBlue.
        Fform1.RichTextBox2.SelectionStart = Len(textGen)
        Fform1.RichTextBox2.SelectionColor = Color.Black
        Fform1.RichTextBox2.SelectionBackColor = Color.AliceBlue
        Fform1.RichTextBox2.Focus()
    End Sub

    ''' <summary>
    ''' Combo item 0 is white and item n (1 to 30) is the colour named by the part of
    ''' NomCouleurModalitesDansListe(n) before its first "_", e.g. "Red_x" gives Red; each entry
    ''' must contain "_".
    ''' </summary>
    Sub InitialiserComboCouleurs()
        Dim i As Int64
        Dim postxte As Int64
        Dim NumCouleur As String
        Dim NomCouleur As String

        For i = 1 To 31
            If i = 1 Then
                Fform1.ComboBox7.Items.Add(Color.FromName("white"))
            Else
                NumCouleur = NomCouleurModalitesDansListe(i - 1)
                postxte = InStr(1, NumCouleur, "_")
                NomCouleur = Mid(NumCouleur, 1, postxte - 1)
                Fform1.ComboBox7.Items.Add(Color.FromName(NomCouleur))
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Writes CouleurExplo into the colour variable of the statistics row and of matching layer
    ''' entries for one identifier. With CheckBox32 checked only entries still at "000" are
    ''' overwritten; otherwise any colour is replaced.
    ''' </summary>
    Sub MettreAJourVariableExploSQL(ByVal IdenSelect As String, ByVal CouleurExplo As String)
        Dim CouleurLue As String
        Dim NumTotIden As Int64
        Dim NumIden As Int64

        NumTotIden = UBound(TabloStat)
        ' BinarySearch needs TabIdentifiantsDonneesEnCours sorted, and the found index is used
        ' directly as the TabloStat row, so both must share the same order; a negative result
        ' means not found.
        NumIden = Array.BinarySearch(TabIdentifiantsDonneesEnCours, IdenSelect)

        ' Index 0 is rejected as well, matching the 1-based use of TabloStat.
        If NumIden > 0 And NumIden <= NumTotIden Then
            CouleurLue = TabloStat(NumIden).ValeurStat(NumVarSelectCouleur)
            If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                If CouleurLue = "000" Then
                    TabloStat(NumIden).ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If
            Else
                TabloStat(NumIden).ValeurStat(NumVarSelectCouleur) = CouleurExplo
            End If
        End If

        ' Surface layer, skipped when CalqueCarteSurface is 0. One identifier can fill a run of
        ' equal entries in the sorted array, and BinarySearch may land anywhere in it, so the run
        ' bounds are found next.
        Dim j As Int64
        j = CalqueCarteSurface
        If j > 0 Then
            Dim NumLigne1 As Int64
            Dim DebutRaz As Int64
            Dim FinRaz As Int64
            Dim NumLignei As Int64

            Dim NumIdenCalq As String

            NumLigne1 = UBound(TabIdentifiantsCalqueSurfaceEnCours)
            NumIden = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenSelect)

            If NumIden > 0 Then
                CouleurLue = FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur)
                If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                    If CouleurLue = "000" Then
                        FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Else
                    FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If

                ' Chercher le numéro d'idendiditiant
                DebutRaz = 1
                ' With entries 1=A, 2=B, 3=B, 4=B, 5=C and a hit at 3, the backward scan stops at
                ' A, giving DebutRaz 2, and the forward scan stops at C, giving FinRaz 4.
                For NumLignei = NumIden - 1 To 1 Step -1
                    NumIdenCalq = TabIdentifiantsCalqueSurfaceEnCours(NumLignei)
                    If NumIdenCalq <> IdenSelect Then
                        DebutRaz = NumLignei + 1
                        Exit For
                    End If
                Next NumLignei

                FinRaz = NumLigne1
                For NumLignei = NumIden + 1 To NumLigne1
                    NumIdenCalq = TabIdentifiantsCalqueSurfaceEnCours(NumLignei)
                    If NumIdenCalq <> IdenSelect Then
                        FinRaz = NumLignei - 1
                        Exit For
                    End If
                Next NumLignei

                If DebutRaz <= 0 Then DebutRaz = 1
                If FinRaz > NumLigne1 Then FinRaz = NumLigne1

                ' Each entry of the run is coloured through
                ' TabRangsIdentifiantsCalqueSurfaceEnCours, which maps a sorted position to the
                ' layer data row.
                For NumLignei = DebutRaz To FinRaz

                    CouleurLue = FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur)
                    If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                        If CouleurLue = "000" Then
                            FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                        End If
                    Else
                        FondAI(j).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If

                Next NumLignei
            End If
        End If

        ' Point layer, handled with the same run search over the point arrays and skipped when
        ' CalqueCarteCercle is 0.
        j = CalqueCarteCercle
        If j > 0 Then
            Dim NumLigne1 As Int64
            Dim DebutRaz As Int64
            Dim FinRaz As Int64
            Dim NumLignei As Int64
            Dim NumIdenCalq As String

            NumLigne1 = UBound(TabIdentifiantsCalquePointEnCours)
            NumIden = Array.BinarySearch(TabIdentifiantsCalquePointEnCours, IdenSelect)

            If NumIden > 0 Then

                CouleurLue = FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur)
                If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                    If CouleurLue = "000" Then
                        FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If
                Else
                    FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumIden)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                End If

                ' Chercher le numéro d'idendiditiant
                DebutRaz = 1
                For NumLignei = NumIden - 1 To 1 Step -1
                    NumIdenCalq = TabIdentifiantsCalquePointEnCours(NumLignei)
                    If NumIdenCalq <> IdenSelect Then
                        DebutRaz = NumLignei + 1
                        Exit For
                    End If
                Next NumLignei

                FinRaz = NumLigne1
                For NumLignei = NumIden + 1 To NumLigne1
                    NumIdenCalq = TabIdentifiantsCalquePointEnCours(NumLignei)
                    If NumIdenCalq <> IdenSelect Then
                        FinRaz = NumLignei - 1
                        Exit For
                    End If
                Next NumLignei

                If DebutRaz <= 0 Then DebutRaz = 1
                If FinRaz > NumLigne1 Then FinRaz = NumLigne1

                For NumLignei = DebutRaz To FinRaz
                    CouleurLue = FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur)
                    If Fform1.CheckBox32.CheckState = CheckState.Checked Then
                        If CouleurLue = "000" Then
                            FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                        End If
                    Else
                        FondAI(j).DataCalque(TabRangsIdentifiantsCalquePointEnCours(NumLignei)).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                    End If

                Next NumLignei
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox8 with min, percentiles, max and mean for the variable chosen in ComboBox4,
    ''' and only for quantity or ratio variables; other types leave the combo empty.
    ''' </summary>
    Sub CalculerParamVarRequete()
        Dim NumVAr As Int64
        Dim NumLigne As Int64
        Dim NumLigneSomme As Int64
        Dim ValLue As Double
        Dim SommeVal As Double
        Dim NumStat() As Double
        Dim TexteStat As String
        Dim CodeStat As String

        Fform1.ComboBox8.Items.Clear()

        NumVAr = Fform1.ComboBox4.SelectedIndex
        Select Case TypeStat(NumVAr)
            Case "TypeQuantité", "TypeRapport"
            Case Else
                Exit Sub
        End Select

        ReDim NumStat(NumLignesFichierStat)
        NumLigneSomme = 0
        SommeVal = 0

        ' Values are read with Val, and entries equal to the -1e+99 missing-value sentinel are
        ' left out of both the sorted list and the sum.
        For NumLigne = 1 To NumLignesFichierStat
            ValLue = Val(TabloStat(NumLigne).ValeurStat(NumVAr))
            If ValLue <> -1.0E+99 Then
                NumLigneSomme = NumLigneSomme + 1
                NumStat(NumLigneSomme) = ValLue
                SommeVal = SommeVal + ValLue
            End If
        Next NumLigne

        ' The array is cut down to the values kept; slot 0 stays unused, and the Sort call orders
        ' only positions 1 to NumLigneSomme.
        ReDim Preserve NumStat(NumLigneSomme)

        Array.Sort(NumStat, 1, CInt(NumLigneSomme))

        If NumLigneSomme >= 100 Then
            SommeVal = SommeVal / NumLigneSomme

            TexteStat = "min : " & Str(NumStat(1))
            Fform1.ComboBox8.Items.Add(TexteStat)

            ' A percentile is the sorted value at CInt(n*p), and CInt rounds halves to even: with
            ' n = 250, p05 is element 12 (from 12.5), p10 element 25 and p50 element 125.
            CodeStat = "p05 : " & Str(NumStat(CInt(NumLigneSomme * 0.05)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p10 : " & Str(NumStat(CInt(NumLigneSomme * 0.1)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "p20 : " & Str(NumStat(CInt(NumLigneSomme * 0.2)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p25 : " & Str(NumStat(CInt(NumLigneSomme * 0.25)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p30 : " & Str(NumStat(CInt(NumLigneSomme * 0.3)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "p40 : " & Str(NumStat(CInt(NumLigneSomme * 0.4)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p50 : " & Str(NumStat(CInt(NumLigneSomme * 0.5)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p60 : " & Str(NumStat(CInt(NumLigneSomme * 0.6)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "p70 : " & Str(NumStat(CInt(NumLigneSomme * 0.7)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p75 : " & Str(NumStat(CInt(NumLigneSomme * 0.75)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p80 : " & Str(NumStat(CInt(NumLigneSomme * 0.8)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "p90 : " & Str(NumStat(CInt(NumLigneSomme * 0.9)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p95 : " & Str(NumStat(CInt(NumLigneSomme * 0.95)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "max : " & Str(NumStat(NumLigneSomme))
            Fform1.ComboBox8.Items.Add(CodeStat)

            ' The mean is shown rounded to three decimals after the label from resource R508.
            TexteStat = RechercheResource("R508") & Str(Math.Round(SommeVal, 3))
            Fform1.ComboBox8.Items.Add(TexteStat)

        ElseIf NumLigneSomme >= 10 Then

            ' Between 10 and 99 values only quartiles are shown: with n = 10, p25 is element 2
            ' (from 2.5) and p75 element 8 (from 7.5); under 10 values the combo stays empty.
            SommeVal = SommeVal / NumLigneSomme
            TexteStat = "min : " & Str(NumStat(1))
            Fform1.ComboBox8.Items.Add(TexteStat)

            CodeStat = "p25 : " & Str(NumStat(CInt(NumLigneSomme * 0.25)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p50 : " & Str(NumStat(CInt(NumLigneSomme * 0.5)))
            Fform1.ComboBox8.Items.Add(CodeStat)
            CodeStat = "p75 : " & Str(NumStat(CInt(NumLigneSomme * 0.75)))
            Fform1.ComboBox8.Items.Add(CodeStat)

            CodeStat = "max : " & Str(NumStat(NumLigneSomme))
            Fform1.ComboBox8.Items.Add(CodeStat)

            TexteStat = RechercheResource("R508") & Str(Math.Round(SommeVal, 3))
            Fform1.ComboBox8.Items.Add(TexteStat)

        End If
    End Sub

    ''' <summary>
    ''' Shows only the colour label and ComboBox7, hiding the variable, operator, value and
    ''' statistics controls along with CheckBox32.
    ''' </summary>
    Sub SqlAfficher_1()
        Fform1.Label75.Show()
        Fform1.ComboBox7.Show()

        Fform1.Label74.Hide()
        Fform1.ComboBox6.Hide()

        Fform1.Label72.Hide()
        Fform1.ComboBox4.Hide()

        Fform1.Label73.Hide()
        Fform1.ComboBox5.Hide()

        Fform1.Label76.Hide()
        Fform1.ComboBox8.Hide()
        Fform1.CheckBox32.Hide()
        Fform1.CheckBox32.Visible = False
    End Sub

    ''' <summary>
    ''' Hides every SQL helper control, including the colour picker that SqlAfficher_1 leaves
    ''' visible.
    ''' </summary>
    Sub SqlEffacerTout()
        Fform1.Label75.Hide()
        Fform1.ComboBox7.Hide()
        Fform1.Label74.Hide()
        Fform1.ComboBox6.Hide()
        Fform1.Label72.Hide()
        Fform1.ComboBox4.Hide()
        Fform1.Label73.Hide()
        Fform1.ComboBox5.Hide()
        Fform1.Label76.Hide()
        Fform1.ComboBox8.Hide()

        Fform1.CheckBox32.Hide()
    End Sub

    ''' <summary>
    ''' Double quotes become underscores, so a nominal value like a"b is stored as a_b inside its
    ''' quoted SQL literal.
    ''' </summary>
    Function NettoyerValeursNominales(ByVal Texte As String) As String
        Texte = Replace(Texte, Chr(34), "_")
        NettoyerValeursNominales = Texte
    End Function

End Module
