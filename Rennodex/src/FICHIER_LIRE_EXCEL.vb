' Reads one worksheet of an Excel workbook through the ACE OLE DB provider and loads it into the
' shared arrays TabloStat, NomColFichierStat and NomVarStat. StatLireFichierExcel first lists the
' sheets from the provider schema and, outside a macro, asks the user to pick one when there are
' several. It then fills a DataSet, cleans the column headers and decides whether column 2 holds
' names and whether two link columns are present. Finally it copies every row into TabloStat,
' using VersionExcel to build the Extended Properties of the connection string and writing counts
' to Form8 labels.
Imports System.Data.OleDb

Module FICHIER_LIRE_EXCEL

    ' "Excel 8.0" reads the old binary .xls format, "Excel 12.0 Xml" the .xlsx and .xlsm formats.
    Friend Function VersionExcel(ByVal Fichier As String) As String
        ' The test uses UCase, so ".xls", ".XLS" and ".Xls" all give "Excel 8.0"; any other
        ' extension, or none at all, gives "Excel 12.0 Xml".
        Return If(UCase(IO.Path.GetExtension(Fichier)) = ".XLS", "Excel 8.0", "Excel 12.0 Xml")
    End Function

    '****************************************************************************************************************
    Public Sub StatLireFichierExcel(ByVal FichierStat As String)
        '****************************************************************************************************************
        'Lecture d'un fichier Excel (.xlsx)
        'Remplissage : TabloStat --> LigneStat --> String() ValeurStat
        '****************************************************************************************************************

        Dim StrSQL As String = ""
        ' TailleFichier holds lengths of sheet names in this procedure, not a file size.
        Dim TailleFichier As Long
        Dim Caract As String
        Dim MyConnect As System.Data.OleDb.OleDbConnection
        Dim MyDataSet As New System.Data.DataSet
        Dim MyDataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim j As Integer
        Dim Long1 As Long

        '===OUVERTURE FICHIER =============================================================================================

        MyConnect = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FichierStat & ";Extended Properties=""" & VersionExcel(FichierStat) & ";HDR=Yes;IMEX=1""")

        ' The connection string above uses HDR=Yes, so the first sheet row becomes the DataColumn
        ' names read later. IMEX=1 makes the provider read mixed-type columns as text.
        Try
            '===ATTENTION ERREUR CI-DESSOUS SI LE TABLEUR EST OUVERT DANS EXCEL =============================================
            MyConnect.Open()
            '===============================================================================================================
        Catch ex As Exception
            ErreurOuvertureFichierFinRennodex(ex.Message, FichierStat)
        End Try

        'Obtenir le nom des onglets
        Dim restrictions(0) As Object
        Dim schemaTable As Object
        ' A one-element restrictions array holding Nothing filters nothing. ItemArray(2) of each
        ' returned row is TABLE_NAME, which covers worksheets and named ranges alike.
        schemaTable = MyConnect.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, restrictions)

        ' j counts the accepted sheets, and NomTable is filled from index 1 so slot 0 stays
        ' unused.
        j = 0
        Dim Nom As String
        Dim NomTable(0) As String
        For Each row In schemaTable.rows
            Nom = row.ItemArray(2)

            ' Worksheet names end in "$", or in "$'" when the provider quotes them, while named
            ' ranges do not. For example, "Data$" and "'My data$'" are kept and "Zone1" is
            ' dropped.
            TailleFichier = Len(Nom)
            Caract = Mid(Nom, CInt(TailleFichier), 1)
            If Caract <> "$" Then
                TailleFichier = Len(Nom)
                Caract = Mid(Nom, CInt(TailleFichier - 1), 2)
                If Caract = "$'" Then
                    Caract = "$"
                End If
            End If

            If Caract = "$" Then
                j = j + 1
                ReDim Preserve NomTable(j)
                NomTable(j) = Nom

            End If
        Next

        'Pas de boite de sélection si Macro
        If YaMacroEnCours = False Then

            'Retrait de "'" et "$"
            For Long1 = 1 To j
                ' Strips quotes and the trailing "$": "'My data$'" becomes "My data$" and then "My
                ' data". Under a macro this block is skipped, so NomTable keeps the raw names and
                ' NomFeuilleExcelSelectionnee must already be set.
                Nom = NomTable(Long1)
                Nom = Replace(Nom, "'", "")
                TailleFichier = Len(Nom)
                Nom = Mid(Nom, 1, TailleFichier - 1)
                NomTable(Long1) = Nom
            Next

            ' With exactly one sheet it is taken directly; with several the user chooses in
            ' ListBox3.
            If j > 1 Then
                Fform1.GroupBox12.Text = RechercheResource("T0481")
                Fform1.Label8.Text = RechercheResource("T0482")
                Fform1.ListBox3.Items.Clear()
                For Long1 = 1 To j
                    Fform1.ListBox3.Items.Add(NomTable(Long1))
                Next

                ' Waits in a DoEvents loop until a handler sets ControleBoutonPresser to nonzero.
                ' If nothing is selected, SelectedItem gives Nothing, which VB compares equal to
                ' "", so the box is shown again.
                Do
                    Fform1.GroupBox12.Show()
                    ControleBoutonPresser = 0
                    Do While ControleBoutonPresser = 0
                        Application.DoEvents()
                    Loop
                    NomFeuilleExcelSelectionnee = Fform1.ListBox3.SelectedItem

                Loop Until NomFeuilleExcelSelectionnee <> ""

            Else
                NomFeuilleExcelSelectionnee = NomTable(1)
            End If

            Fform1.GroupBox12.Hide()
        End If


        NomFeuilleExcelSelectionnee = RTrim(NomFeuilleExcelSelectionnee)
        NomFeuilleExcelSelectionnee = LTrim(NomFeuilleExcelSelectionnee)

        'Vérification du nom de la Table
        Dim LaTableDefinitive As Object = False
        Dim PosCarac As Long
        For Long1 = 1 To j
            ' InStr does a substring test, so "Data" is accepted if any sheet is named "Data2".
            PosCarac = InStr(1, NomTable(Long1), NomFeuilleExcelSelectionnee)
            If PosCarac > 0 Then
                LaTableDefinitive = True
            End If
        Next

        ' InStr with an empty search string returns the start position 1, so an empty choice would
        ' pass the loop above; it is rejected here instead.
        If NomFeuilleExcelSelectionnee = "" Then
            LaTableDefinitive = False
        End If

        If LaTableDefinitive = False Then
            Nom = RechercheResource("T1030") & Chr(13) & Chr(10) & Chr(13) & Chr(10) & NomFeuilleExcelSelectionnee & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                RechercheResource("T1029") & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                RechercheResource("T0487")
            ' Style 16 shows the critical icon, and the End that follows stops the whole
            ' application.
            MsgBox(Nom, 16, "Rennodex")
            End
        End If

        Form8.Label5.Text = RechercheResource("T0596") & NomFeuilleExcelSelectionnee

        '===LECTURE FICHIER =============================================================================================
        Dim GPboxDialogue As String = Fform1.GroupBox2.Text
        AfficherDialogueService(RechercheResource("T0902"))
        Application.DoEvents()
        ' Any "]" is removed so it cannot close the bracket early, and "$" is appended. For
        ' example, "My data" gives "select * from [My data$]".
        StrSQL = "select * from [" & Replace(NomFeuilleExcelSelectionnee, "]", "") & "$]"
        MyDataAdapter = New System.Data.OleDb.OleDbDataAdapter(StrSQL, MyConnect)
        MyDataAdapter.Fill(MyDataSet)
        ' Everything after this works on the in-memory DataSet, of which only Tables(0) is used.
        MyConnect.Close()
        MasquerDialogueService(GPboxDialogue)
        Application.DoEvents()


        Dim Table As Object = MyDataSet.Tables(0)

        Dim CptColonneIdentifiant As Integer = 0
        ' NomColFichierStat is 1-based and is grown one slot per column.
        NumColFichierStat = 0  'Compteur global Variables du fichier
        For Each col As System.Data.DataColumn In Table.Columns

            NumColFichierStat = NumColFichierStat + 1
            ReDim Preserve NomColFichierStat(NumColFichierStat)
            Nom = col.ColumnName

            ' Header clean-up: "&" is dropped, "#" and "'" become "_", and runs of round or square
            ' brackets collapse to one square bracket. For example, "Rate ((x))" becomes "Rate
            ' [x]".
            Nom = Replace(Nom, "&", "")
            Nom = Replace(Nom, "#", "_")

            Nom = Replace(Nom, "(((((", "[")
            Nom = Replace(Nom, "((((", "[")
            Nom = Replace(Nom, "(((", "[")
            Nom = Replace(Nom, "((", "[")
            Nom = Replace(Nom, "(", "[")

            Nom = Replace(Nom, ")))))", "]")
            Nom = Replace(Nom, "))))", "]")
            Nom = Replace(Nom, ")))", "]")
            Nom = Replace(Nom, "))", "]")
            Nom = Replace(Nom, ")", "]")

            Nom = Replace(Nom, "[[[[[", "[")
            Nom = Replace(Nom, "[[[[", "[")
            Nom = Replace(Nom, "[[[", "[")
            Nom = Replace(Nom, "[[", "[")

            Nom = Replace(Nom, "]]]]]", "]")
            Nom = Replace(Nom, "]]]]", "]")
            Nom = Replace(Nom, "]]]", "]")
            Nom = Replace(Nom, "]]", "]")

            Nom = Replace(Nom, "'", "_")

            Nom = Trim(Nom)
            NomColFichierStat(NumColFichierStat) = Nom
            Nom = UCase(Nom)
            If Nom = "POINTA" Or Nom = "PONTOA" Or Nom = "PUNTOA" Or Nom = "PUNCTA" Or Nom = "PUNKTA" Then
                CptColonneIdentifiant = CptColonneIdentifiant + 1
            End If

        Next

        Form8.Label7.Text = RechercheResource("T0598") & NumColFichierStat.ToString

        'Le fichier a t'il des noms de commune ?
        Dim PosColonneNom As Integer  'PosColonne le N° de la colonne Noms
        NomsDansStats = False
        okVariableNom = False
        ' Only column 2 is tested as a names column. When it is one, the variables start at column
        ' 3 (PosColonneNom = 2); otherwise they start at column 2.
        Nom = UCase(NomColFichierStat(2)) ' ! premiers lien = 2
        okVariableNom = RechercheVariableNom(Nom)

        If okVariableNom = True Then
            PosColonneNom = 2
            NomsDansStats = True
            NomVariableNom = NomColFichierStat(2)
        Else
            PosColonneNom = 1
            NomsDansStats = False
            NomVariableNom = ""
        End If

        Select Case NomsDansStats
            Case False
                Form8.Label8.Text = RechercheResource("T0600")
            Case True
                Form8.Label8.Text = RechercheResource("T0599") & " " & "('" & NomVariableNom & "')"
        End Select

        'Enlever à droite tous les"_x"
        For Long1 = 1 To NumColFichierStat

            Nom = NomColFichierStat(Long1)
            Nom = Trim(Nom)

            ' Only the first marker found is used, checked in the order "_R_", "_Q_", "_N_".
            ' Spaces just before it are removed, so "Income  _R_" becomes "Income_R_".
            PosCarac = InStr(1, Nom, "_R_")
            If PosCarac = 0 Then
                PosCarac = InStr(1, Nom, "_Q_")
            End If
            If PosCarac = 0 Then
                PosCarac = InStr(1, Nom, "_N_")
            End If

            If PosCarac > 0 Then
                Dim Nom1 As String = Mid(Nom, 1, PosCarac - 1)
                Nom1 = Trim(Nom1)
                Nom1 = Nom1 + Mid(Nom, PosCarac)
                NomColFichierStat(Long1) = Nom1
            End If
        Next

        ' For example, 10 columns with a names column give 8 variables, with NomVarStat(k) =
        ' NomColFichierStat(k + PosColonneNom).
        NumVarStat = NumColFichierStat - PosColonneNom
        ReDim TypeStat(NumVarStat)
        ReDim NomVarStat(NumVarStat)

        For Long1 = 1 To NumVarStat
            NomVarStat(Long1) = NomColFichierStat(Long1 + PosColonneNom)
        Next

        'Type du premier lien car lien ou nouveau lien possible ! *10
        Nom = UCase(NomVarStat(1))
        ' NomVarStat(1) is the first column after the link and name columns. YaLienNouveau is only
        ' ever set to True in this procedure, so otherwise it keeps any earlier value.
        If Nom = "POINTB" Or Nom = "PONTOB" Or Nom = "PUNTOB" Or Nom = "PUNCTB" Or Nom = "PUNKTB" Then
            CptColonneIdentifiant = CptColonneIdentifiant + 1
        End If

        If CptColonneIdentifiant = 2 Then
            YaLienNouveau = True
        End If

        Dim TabVariables(NumColFichierStat) As String
        ReDim TabloStat(1000)
        Long1 = 0
        NumLignesFichierStat = Table.Rows.Count

        Fform1.GroupBox2.Text = RechercheResource("T1089") & " : " & NomFeuilleExcelSelectionnee
        BarreInitialiser_Form1(NumLignesFichierStat)

        Dim NoSwap As Boolean

        For Each row As System.Data.DataRow In Table.Rows
            Dim Long2 As Long
            Long2 = 0
            Long1 = Long1 + 1
            BarreMAJ_Form1(Long1)

            '------------------------------
            'Récupération des valeurs
            '------------------------------
            For Each col As System.Data.DataColumn In Table.Columns

                Long2 = Long2 + 1

                Try
                    ' CStr of a DBNull cell throws, so empty cells become "".
                    TabVariables(Long2) = CStr(row.Item(col))
                Catch
                    TabVariables(Long2) = ""
                End Try

            Next

            Try
                ' When Long1 passes the upper bound of TabloStat, the ReDim throws; the handler
                ' then adds 1000 slots and retries. For example, row 1001 with bound 1000 raises
                ' it to 2000.
                ReDim Preserve TabloStat(Long1).ValeurStat(NumVarStat)
            Catch ex As Exception
                Dim Long4 As Long = UBound(TabloStat) + 1000
                ReDim Preserve TabloStat(Long4)
                ReDim Preserve TabloStat(Long1).ValeurStat(NumVarStat)
            End Try

            For Long2 = 1 To NumColFichierStat

                Nom = TabVariables(Long2)

                Select Case Long2
                    Case 1
                        '------------------------------------------------------------
                        'Le lien ou le premier lien
                        '------------------------------------------------------------
                        If Nom = "" Then
                            ' An empty first cell ends the table. For example, if row 51 is empty,
                            ' 50 rows are kept and the rest are ignored.
                            NumLignesFichierStat = Long1 - 1
                            GoTo FinLecture
                        Else
                            Nom = Replace(Nom, "&", "")
                            Nom = Replace(Nom, "#", "_")
                            Nom = Replace(Nom, "(", "[")
                            Nom = Replace(Nom, ")", "]")
                            TabloStat(Long1).Iden = Nom
                        End If

                    Case 2
                        '------------------------------------------------------------
                        'Le nom ou le deuxième lien
                        '------------------------------------------------------------

                        okVariableNom = False
                        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2))) 'Donc tjrs col 2

                        If okVariableNom = True Then
                            Nom = Replace(Nom, "&", "")
                            Nom = Replace(Nom, "#", "_")
                            Nom = Replace(Nom, "(", "[")
                            Nom = Replace(Nom, ")", "]")
                            TabloStat(Long1).Nom = Nom
                        Else
                            ' In two-link mode, a nonempty column 2 is appended to Iden as "A:B".
                            ' Its value slot ValeurStat(1) is left unfilled here and is removed by
                            ' the shift after FinLecture. NoSwap stops column 3 from being
                            ' appended too.
                            If YaLienNouveau = True And Nom <> "" And Long2 = 2 Then
                                Nom = Replace(Nom, "&", "")
                                Nom = Replace(Nom, "#", "_")
                                Nom = Replace(Nom, "(", "[")
                                Nom = Replace(Nom, ")", "]")
                                TabloStat(Long1).Iden = TabloStat(Long1).Iden & ":" & Nom
                                NoSwap = True
                            Else
                                If Nom <> "" Then

                                    Dim NomVarStat1 As String = NomVarStat(Long2 - PosColonneNom)

                                    ' Columns whose name contains "DENSI" or "DICHT" in any case
                                    ' store the natural log of the value; for example, 100 gives
                                    ' about 4.605. Commas are replaced by dots because ToString
                                    ' follows the current culture. Values of zero or below, like
                                    ' empty cells, get -1E+99.
                                    PosCarac = InStr(1, UCase(NomVarStat1), "DENSI")
                                    If PosCarac = 0 Then
                                        PosCarac = InStr(1, UCase(NomVarStat1), "DICHT")
                                    End If
                                    If PosCarac > 0 Then
                                        Dim Zvaleur As Double
                                        Zvaleur = Val(StatVerifierValeurLue(Nom))
                                        If Zvaleur > 0 Then
                                            Zvaleur = Math.Log(Zvaleur)
                                            Nom = Zvaleur.ToString
                                            Nom = Replace(Nom, ",", ".")
                                            TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = StatVerifierValeurLue(Nom)
                                        Else
                                            TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = CStr(-1.0E+99)
                                        End If
                                    Else
                                        TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = StatVerifierValeurLue(Nom)
                                    End If
                                Else
                                    TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = CStr(-1.0E+99)
                                End If
                            End If
                        End If

                    Case Else
                        '------------------------------------------------------------
                        'Les valeurs
                        '------------------------------------------------------------

                        If YaLienNouveau = True And Nom <> "" And Long2 = 3 And NoSwap = False Then
                            Nom = Replace(Nom, "&", "")
                            Nom = Replace(Nom, "#", "_")
                            Nom = Replace(Nom, "(", "[")
                            Nom = Replace(Nom, ")", "]")
                            TabloStat(Long1).Iden = TabloStat(Long1).Iden & ":" & Nom
                            NoSwap = True
                        Else
                            If Nom <> "" Then

                                Dim NomVarStat1 As String = NomVarStat(Long2 - PosColonneNom)

                                PosCarac = InStr(1, UCase(NomVarStat1), "DENSI")
                                If PosCarac = 0 Then
                                    PosCarac = InStr(1, UCase(NomVarStat1), "DICHT")
                                End If
                                If PosCarac > 0 Then
                                    Dim Zvaleur As Double
                                    Zvaleur = Val(StatVerifierValeurLue(Nom))
                                    If Zvaleur > 0 Then
                                        Zvaleur = Math.Log(Zvaleur)
                                        Nom = Zvaleur.ToString
                                        Nom = Replace(Nom, ",", ".")
                                        TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = StatVerifierValeurLue(Nom)
                                    Else
                                        TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = CStr(-1.0E+99)
                                    End If
                                Else
                                    TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = StatVerifierValeurLue(Nom)
                                End If
                            Else
                                TabloStat(Long1).ValeurStat(Long2 - PosColonneNom) = CStr(-1.0E+99)
                            End If
                        End If
                End Select

            Next

            ' NoSwap is reset here because it applies to one row only.
            NoSwap = False

        Next

FinLecture:
        ' In two-link mode, slot 1 holds the second link column. Each row's values and the
        ' variable names are therefore shifted left by one, for example slots 2..5 moving to 1..4
        ' and NumVarStat going from 5 to 4.
        If YaLienNouveau = True Then

            For Long3 As Long = 1 To NumLignesFichierStat
                For Long2 As Long = 1 To NumVarStat - 1
                    TabloStat(Long3).ValeurStat(Long2) = TabloStat(Long3).ValeurStat(Long2 + 1)
                Next
            Next
            For Long2 As Long = 1 To NumVarStat - 1
                NomVarStat(Long2) = NomVarStat(Long2 + 1)
            Next
            NumVarStat = NumVarStat - 1

        End If

        MyDataSet.Dispose()


        ' TabloStat is cut to the rows actually read, still with slot 0 unused.
        ReDim Preserve TabloStat(NumLignesFichierStat)

        BarreFermer_Form1()

        ' This reports NumLignesFichierStat, so rows after an early stop are not counted.
        Form8.Label6.Text = RechercheResource("T0597") & NumLignesFichierStat.ToString

    End Sub

End Module
