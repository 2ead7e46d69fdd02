' Adds a computed per-circle variable to the statistics data and exports that data to a
' tab-separated text file or an Excel sheet, and separately writes an identifier sheet from the
' circle map. AjouterVariable grows the shared parallel arrays (NomVarStat, NomVarStatSansType,
' TypeStat, NouvelleVariable) by one slot and fills that slot in the layer rows of FondAI and in
' TabloStat by matching identifiers. EnregistrerTabloStat first lets the user tick columns in
' ListView2 through ListerVariableAEnregistrer, then asks for a path and sends the data to the
' text writer or to EnregistrerTabloStatExcel. ListView2 item i-1 stands for variable i, so the
' ticks read at export time rely on the list having been filled in array order. Both Excel writers
' declare a sheet through an ADOX catalog, then insert rows with ADODB statements whose values
' first pass through SQLNettoyerValeur.
Imports ADODB
Imports ADOX
Imports System.IO
Imports System.Text

Module AJOUTER_ENREGISTRER_VARIABLES

    ''' <summary>
    ''' Appends one variable at index NumVarStat+1 to every per-variable array and to each row's
    ''' ValeurStat, so positions stay aligned across all of them. StructureCarte picks where
    ''' identifiers are read from ("Cercle" or "Choro"), and StructureDonnees picks the source
    ''' value, of which only "ASTResidus" is filled in.
    ''' </summary>
    Public Sub AjouterVariable(StructureCarte As String, StructureDonnees As String, NomNouvelleVariableTypee As String, NomNouvelleVariableSansType As String, TypeNouvelleVariable As String)

        NumVarStat += 1
        Dim NumCalque As Long
        Dim Cpt As Long
        NumColFichierStat += 1
        ReDim Preserve NomColFichierStat(NumColFichierStat)
        ReDim Preserve NomVarStat(NumVarStat)
        ReDim Preserve NomVarStatSansType(NumVarStat)
        ReDim Preserve TypeStat(NumVarStat)
        ReDim Preserve NouvelleVariable(NumVarStat)
        NomVarStat(NumVarStat) = NomNouvelleVariableTypee
        NomVarStatSansType(NumVarStat) = NomNouvelleVariableSansType
        TypeStat(NumVarStat) = TypeNouvelleVariable
        ' The True flag is what later colours this variable pink in the export list built by
        ' ListerVariableAEnregistrer.
        NouvelleVariable(NumVarStat) = True
        Dim Temp_NumVarStat As Long = NumVarStat

        ' Runs once for the surface layer and once for the circle layer; a layer number of 0 means
        ' that layer is absent, and it is skipped.
        For CpteMode = 1 To 2

            Select Case CpteMode
                Case 1
                    NumCalque = CalqueCarteSurface
                Case 2
                    NumCalque = CalqueCarteCercle
            End Select

            If NumCalque > 0 Then
                'Le calque existe et comporte des données sur cercles qu'il faut transférer à TabloStat

                '============================================
                'Ajout des nouvelles données aux données AI
                '============================================

                Dim NumLigne As Long
                Dim i As Long
                Dim NumCercle As Long
                Dim Iden As String
                Dim IdenCer As String

                With FondAI(NumCalque)
                    NumLigne = .NumUnitesCalqueAI
                    NumCercle = UBound(CarteEnCercles)
                    Iden = ""
                    IdenCer = ""

                    For k = 1 To NumLigne

                        If Cpt = 0 Then
                            ' ReDim Preserve keeps the row's earlier variable values and adds the
                            ' new last slot, which must exist before the assignments below.
                            ReDim Preserve .DataCalque(k).Stat.ValeurStat(Temp_NumVarStat) 'Redimension un seule fois, la première fois 
                        End If
                        IdenCer = .DataCalque(k).Iden
                        ' The mismatch branch writes StringManquant for each circle tried, and a
                        ' match overwrites it and leaves the loop. For example, if the row's
                        ' identifier equals that of circle 3, circles 1 and 2 write
                        ' StringManquant, then circle 3 writes its ASTResidus and the search
                        ' stops; a row with no matching circle keeps StringManquant.
                        For i = 1 To NumCercle
                            Select Case StructureCarte
                                Case "Cercle" : Iden = CarteEnCercles(i).IdenCercle
                                Case "Choro" : Iden = CarteChoro(i).IdenChoro
                            End Select
                            If IdenCer = Iden Then
                                Select Case StructureDonnees
                                    Case "ASTResidus"
                                        ' Str puts a leading space before non-negative numbers, so
                                        ' a residual of 1.5 is stored as " 1.5"; the Excel export
                                        ' trims it off.
                                        .DataCalque(k).Stat.ValeurStat(Temp_NumVarStat) = Str(CarteEnCercles(i).ASTResidus)
                                End Select
                                Exit For
                            Else
                                .DataCalque(k).Stat.ValeurStat(Temp_NumVarStat) = StringManquant
                            End If
                        Next i
                    Next k
                End With

                '============================================
                'Ajout des nouvelles données dans TabloStat
                '============================================

                Dim NumLigneStat As Long = UBound(TabloStat)
                NumCercle = UBound(CarteEnCercles)
                Iden = ""
                IdenCer = ""

                ' Same matching as for the layer rows, applied to the statistics table that both
                ' exports read; when both layers exist, this pass runs twice and gives the same
                ' result.
                For num = 1 To NumLigneStat
                    If Cpt = 0 Then
                        ReDim Preserve TabloStat(num).ValeurStat(Temp_NumVarStat) 'Redimension un seule fois, la première fois 
                    End If
                    IdenCer = TabloStat(num).Iden
                    For i = 1 To NumCercle
                        Select Case StructureCarte
                            Case "Cercle" : Iden = CarteEnCercles(i).IdenCercle
                            Case "Choro" : Iden = CarteChoro(i).IdenChoro
                        End Select
                        If IdenCer = Iden Then
                            Select Case StructureDonnees
                                Case "ASTResidus"
                                    TabloStat(num).ValeurStat(Temp_NumVarStat) = Str(CarteEnCercles(i).ASTResidus)
                            End Select
                            Exit For
                        Else
                            TabloStat(num).ValeurStat(Temp_NumVarStat) = StringManquant
                        End If
                    Next i
                Next num
            End If
        Next CpteMode

        '======================================
        'Remettre la sélection de la ListBox1
        '======================================
        Dim Selection As Long = Fform1.ListBox1.SelectedIndex
        ' Selected indices are taken before StatListerVariables and reapplied after it by
        ' position, which assumes the listings keep their order; -1 means nothing was selected.
        Dim selection2 As Long = Fform1.ListBox4.SelectedIndex
        StatListerVariables()
        If Selection <> -1 Then Fform1.ListBox1.SetSelected(Selection, True)
        If selection2 <> -1 Then Fform1.ListBox4.SetSelected(selection2, True)

        Fform1.GroupBox4.Hide()
        NouvellesVariablesAjoutees = True

    End Sub

    'Exportation de la Statistique
    Sub EnregistrerTabloStat() 'Tableau des données de tableau stat

        ' Statut is the checked state a column must have to be exported; because it is True, only
        ' ticked ListView2 items are written by either format.
        Dim Statut As Boolean
        Statut = True
        Dim chemin As String = ""
        Dim extension As String = ""
        Dim UseFenetre3, UseFenetre4 As Boolean
        UseFenetre3 = False
        UseFenetre4 = False


        ' PictureBox3 and any visible Form3 or Form4 are hidden during the export. The two flags
        ' record which windows to show again at FenetresReafficher, which every path reaches,
        ' cancellation included.
        Fform1.PictureBox3.Hide()

        Try
            If Form3.Visible = True Then
                Form3.Hide()
                UseFenetre3 = True
            End If

            If Form4.Visible = True Then
                Form4.Hide()
                UseFenetre4 = True
            End If
        Catch : End Try

        ' Blocks until the column-choice panel is dismissed, so the ticks in ListView2 are final
        ' before a file is chosen.
        ListerVariableAEnregistrer()

        'Choix du nom de fichier repère
        Dim DialogueEnregistrer As New SaveFileDialog()
        Dim Arbo As String = RechercheResource("T0424") 'Nom du fichier
        ' Filter entry 1 is the .xls type and entry 2 the .txt type; the extension of the chosen
        ' name, not the filter index, decides the format below.
        Arbo = "Excel" & ChrW(&HAE) & " (.xls)|*.xls|" & Arbo & " (.txt)|*.txt"
        Dim Titre As String = RechercheResource("T0425") 'Titre de la fenetre de dialogue
        Dim texte1 As String = RechercheResource("T0032") & vbCrLf & RechercheResource("T0426") 'Annulation d'enregistrement
        Dim Indication As String = RechercheResource("T0427")
        DialogueEnregistrer.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        DialogueEnregistrer.FileName = Indication
        DialogueEnregistrer.Filter = Arbo
        DialogueEnregistrer.Title = Titre

        If DialogueEnregistrer.ShowDialog = DialogResult.OK Then
            chemin = DialogueEnregistrer.FileName
        Else
            ' Cancelling skips the export, before any file is written, to the restore at the end.
            MsgBox(texte1, MsgBoxStyle.Critical, "Rennodex")
            GoTo FenetresReafficher
        End If

        extension = Path.GetExtension(chemin)

        Dim TexteErreur As String = ""

        ' Every extension other than exactly ".xls" or ".XLS" takes the text branch, so "data.Xls"
        ' or a name with no extension is written as tab-separated text.
        If extension = ".txt" OrElse extension = ".TXT" OrElse Not (extension = ".xls" OrElse extension = ".XLS") Then
            'Récupération du tableau dans fichier texte
            Dim fichierSortieDonnees As Object = New StreamWriter(chemin, False, Encoding.Default)

            Dim NumColonnes As Long = UBound(NomVarStatSansType)
            Dim NumLignes As Long = UBound(TabloStat)
            Dim EnTeteStat As String
            Dim LigneSortieStat As String
            EnTeteStat = NomColFichierStat(1)
            okVariableNom = False
            ' The name column is written only when RechercheVariableNom accepts the upper-cased
            ' second column name; the same test is repeated for each row, so the header and the
            ' rows keep the same column count.
            okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
            If okVariableNom = True Then EnTeteStat = EnTeteStat & vbTab & NomColFichierStat(2)

            For i = 1 To NumColonnes
                ' Item i-1 is variable i because ListerVariableAEnregistrer added the items in
                ' array order starting from index 1.
                Dim Cochee As Boolean = Fform1.ListView2.Items.Item(CInt(i - 1)).Checked
                If Cochee = Statut Then
                    extension = ""
                    Select Case TypeStat(i)
                        ' The type suffix is appended to the bare name, so a quantity variable Pop
                        ' gets the header Pop_Q_; any other type gets no suffix.
                        Case "TypeQuantité" : extension = "_Q_"
                        Case "TypeRapport" : extension = "_R_"
                        Case "TypeNominal" : extension = "_N_"
                    End Select
                    EnTeteStat = EnTeteStat & vbTab & NomVarStatSansType(i) & extension
                End If
            Next i
            '---------------------------------
            'Ajout des valeurs sous l'en-tête
            '---------------------------------
            fichierSortieDonnees.writeLine(EnTeteStat)

            For j = 1 To NumLignes
                With TabloStat(j)
                    LigneSortieStat = .Iden
                    okVariableNom = False
                    okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
                    If okVariableNom = True Then LigneSortieStat = LigneSortieStat & vbTab & .Nom
                    Dim ValeurStatStr As String
                    For i = 1 To NumColonnes
                        Dim Cochee As Boolean = Fform1.ListView2.Items.Item(CInt(i - 1)).Checked
                        If Cochee = Statut Then
                            ValeurStatStr = .ValeurStat(i)
                            ' Missing values are written as X, so each row keeps one cell per
                            ' header column.
                            If ValeurStatStr = StringManquant Then ValeurStatStr = "X"
                            LigneSortieStat = LigneSortieStat & vbTab & ValeurStatStr
                        End If
                    Next i
                End With
                fichierSortieDonnees.writeLine(LigneSortieStat)
            Next j
            fichierSortieDonnees.close()
        Else
            EnregistrerTabloStatExcel(TexteErreur, chemin)
        End If

FenetresReafficher:
        Fform1.PictureBox3.Show()
        Try
            If UseFenetre3 = True Then Form3.Show()
            If UseFenetre4 = True Then Form4.Show()
        Catch : End Try

    End Sub

    ''' <summary>
    ''' Writes the ticked columns of TabloStat as sheet ExportRennodex of an Excel 8.0 workbook
    ''' through the ACE OLEDB provider. The file is deleted, the sheet is declared through ADOX, and
    ''' then each matched row is inserted by its own INSERT statement. TexteErreur receives the
    ''' message of a failed insert.
    ''' </summary>
    Private Sub EnregistrerTabloStatExcel(ByRef TexteErreur As String, FichierStatSortie As String) 'Tableau des données de tableau stat

        Dim NumLigne As Long
        Dim Statut As Boolean = True
        Dim extension As String
        Dim NumVar, NumLigneStat As Long
        Dim TexteErreur2 As String
        Dim cat As ADOX.Catalog = New ADOX.Catalog
        Dim tbl As ADOX.Table = New ADOX.Table

        '----------------------------------------------------------
        'Création de la table avec Catalog et ADO pour Connection
        '----------------------------------------------------------

        Dim NomColStr As String = ""
        Dim UtiliserExcelNonOledb As Boolean = False
        Try
            NomColStr = FichierStatSortie
            ' An existing file is deleted first; if that fails, the message is shown and the
            ' export goes on against the existing file.
            Dim fichdoublon = New System.IO.FileInfo(NomColStr)
            If fichdoublon.Exists Then
                fichdoublon.Delete()
            End If
        Catch ex As Exception
            NomColStr = RechercheResource("T1028") & vbCrLf & NomColStr & vbCrLf & RechercheResource("T0165") & vbCrLf & vbCrLf
            NomColStr += RechercheResource("T0166")
            MsgBox(NomColStr, MsgBoxStyle.Exclamation)
        End Try

        Dim cn As Object = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & FichierStatSortie & ";"
        cat.ActiveConnection = cn
        Try
            ' Deleting a sheet that does not exist throws, and the error is ignored, so this step
            ' serves new and reused workbooks alike.
            cat.Tables.Delete("ExportRennodex")
        Catch ex As Exception : End Try

        tbl.Name = "ExportRennodex"
        Dim Integer_p As Object = ADOX.DataTypeEnum.adInteger
        Dim Double_p As Object = ADOX.DataTypeEnum.adDouble
        Dim AdoString_p As Object = ADOX.DataTypeEnum.adLongVarWChar
        'Ajout de la colonne Iden
        tbl.Columns.Append(NomColFichierStat(1), AdoString_p, 50)
        okVariableNom = False
        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
        If okVariableNom = True Then tbl.Columns.Append(RechercheResource("T0602"), AdoString_p, 50)
        Dim NumNouvelleVariable As Long = NumVarStat
        ' This loop must pick the same columns in the same order as the insert loop below, because
        ' the INSERT has no column list and matches values to columns by position.
        For NumVar = 1 To NumNouvelleVariable
            extension = ""
            Select Case TypeStat(NumVar)
                Case "TypeQuantité" : extension = "_Q_"
                Case "TypeRapport" : extension = "_R_"
                Case "TypeNominal" : extension = "_N_"
            End Select
            Dim Cochee As Boolean = Fform1.ListView2.Items.Item(CInt(NumVar - 1)).Checked
            If Cochee = Statut Then
                NomColStr = NomVarStatSansType(NumVar) & extension
                ' Brackets are stripped after SQL.NettoyerNomVar, so the column name carries none.
                NomColStr = SQL.NettoyerNomVar(NomColStr)
                NomColStr = Replace(NomColStr, "[", "")
                NomColStr = Replace(NomColStr, "]", "")
                Select Case TypeStat(NumVar)
                    ' Quantity maps to adInteger, ratio to adDouble and nominal to text of 50
                    ' characters; a type matching none of these gets no column, even when ticked.
                    Case "TypeQuantité" : tbl.Columns.Append(NomColStr, Integer_p, 0)
                    Case "TypeRapport" : tbl.Columns.Append(NomColStr, Double_p, 0)
                    Case "TypeNominal" : tbl.Columns.Append(NomColStr, AdoString_p, 50)
                End Select
            End If
        Next NumVar
        '-------------------------------------
        'Maintenant que la table est créée et complétée, stockage dans la base
        '-------------------------------------
        Try
            cat.Tables.Append(tbl)
        Catch ex As Exception
            ' When the sheet cannot be created, no row is inserted and the error is shown.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Rennodex")
            UtiliserExcelNonOledb = True
        End Try



        ' The catalog and its connection are released before a new ADODB connection opens the same
        ' workbook for the inserts.
        tbl = Nothing
        cat.ActiveConnection = Nothing
        cn = Nothing
        cat = Nothing


        If UtiliserExcelNonOledb = False Then
            Dim RequeteSQL As String = ""
            Dim LigneDeb As String = ""
            Dim OKIdenZeroPres As Boolean = False
            Fform1.GroupBox2.Text = RechercheResource("T0162") & " : " & Path.GetFileName(FichierStatSortie)
            ' The progress bar spans NumLignesFichierStat, the same count as the TabloStat rows
            ' read below.
            BarreInitialiser_Form1(NumLignesFichierStat)
            Dim cnexportstat As ADODB.Connection = Nothing
            Try
                cnexportstat = New ADODB.Connection
                cnexportstat.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & FichierStatSortie & ";"

                cnexportstat.Open()
                '-------------------------------------
                'Ajout des données (lignes) après ajout des colonnes (champs)
                '-------------------------------------
                NumLigneStat = NumLignesFichierStat

                ' Rows whose Matched field is 0 are skipped, but the progress bar still advances
                ' for them.
                For NumLigne = 1 To NumLigneStat
                    BarreMAJ_Form1(NumLigne)
                    'Création des constantes (valeurs) de la Requête SQL
                    If TabloStat(NumLigne).Matched <> 0 Then
                        LigneDeb = "VALUES ("

                        'Identifiant
                        NomColStr = TabloStat(NumLigne).Iden
                        NomColStr = SQLNettoyerValeur(NomColStr)
                        ' Values are wrapped in double quotes; SQLNettoyerValeur has replaced any
                        ' double quote inside a value with an underscore, so a value cannot end
                        ' the literal early.
                        LigneDeb = LigneDeb & """" & NomColStr + """"
                        '------------------------------------------
                        'Variable Nom si elle existe (issue Access)
                        '------------------------------------------
                        okVariableNom = False
                        okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))
                        If okVariableNom = True Then
                            'Nom de l'observation
                            NomColStr = TabloStat(NumLigne).Nom
                            NomColStr = RTrim(NomColStr)
                            NomColStr = SQLNettoyerValeur(NomColStr)
                            LigneDeb = LigneDeb & ",""" & NomColStr & """"
                        End If
                        For NumVar = 1 To NumVarStat
                            Dim Cochee As Boolean = Fform1.ListView2.Items.Item(CInt(NumVar - 1)).Checked
                            If Cochee = Statut Then
                                NomColStr = TabloStat(NumLigne).ValeurStat(NumVar)
                                ' A cell holding only X is written as -999999.
                                If Trim(NomColStr) = "X" Then NomColStr = "-999999"
                                ' A value of -1E+99 is also turned into -999999.
                                NomColStr = Replace(NomColStr, "-1E+99", "-999999")
                                If NomColStr = "-999999" Then OKIdenZeroPres = True
                                ' CDec reads "0,2" with the current culture. Where the comma is
                                ' the decimal separator, it yields 0.2, the test holds, and
                                ' decimal points become commas (" 12.5" becomes " 12,5"). Where
                                ' the comma groups digits, it yields 2 and the dots stay.
                                If CDec("0,2") <= 1D Then NomColStr = Replace(NomColStr, ".", ",")
                                ' Trimming removes the leading space that Str left on non-negative
                                ' values.
                                NomColStr = RTrim(NomColStr)
                                NomColStr = LTrim(NomColStr)
                                ' Blank or lone-comma cells also become -999999 and raise the
                                ' T0781 message.
                                If NomColStr = "," OrElse NomColStr = "" OrElse NomColStr = " " Then NomColStr = "-999999" : OKIdenZeroPres = True
                                NomColStr = SQLNettoyerValeur(NomColStr)
                                LigneDeb = LigneDeb & ",""" & NomColStr & """"
                            End If
                        Next NumVar
                        '------------------------------------
                        'Déclaration de la requête complète
                        '------------------------------------
                        LigneDeb = LigneDeb & ");"

                        '-------------------------------
                        'Déclaration de la requête SQL
                        '-------------------------------
                        RequeteSQL = "INSERT INTO ExportRennodex " & LigneDeb
                        ' One statement is run per row; a failure jumps to the Catch, which
                        ' reports the row and column reached and the statement that failed.
                        cnexportstat.Execute(RequeteSQL)
                    End If 'If TabloStat(NumLigne).Matched <> 0 Then

                Next NumLigne
                BarreFermer_Form1()
                Fform1.PictureBox3.Show()

                ' Shown once after all rows when at least one cell was replaced by -999999.
                If OKIdenZeroPres = True Then MsgBox(RechercheResource("T0781"), MsgBoxStyle.Information, "Rennodex")

                'Fermer Connection
                cnexportstat.Close()
                cnexportstat = Nothing
            Catch ex As Exception
                ' The connection is closed only when its State has the open bit set, so a failure
                ' inside Open does not lead to a second Close.
                If cnexportstat IsNot Nothing AndAlso (cnexportstat.State And CInt(ADODB.ObjectStateEnum.adStateOpen)) <> 0 Then cnexportstat.Close()
                TexteErreur2 = RechercheResource("T0548") & Str(NumLigne)
                TexteErreur = ex.Message & vbCrLf & vbCrLf & TexteErreur2
                TexteErreur = TexteErreur & "  Colonne n°" & Str(NumVar)
                MsgBox(TexteErreur, MsgBoxStyle.ApplicationModal, "Rennodex")
                MsgBox(RequeteSQL, MsgBoxStyle.ApplicationModal, "Rennodex")
            End Try
        End If 'If UtiliserExcelNonOledb = False Then

    End Sub

    ''' <summary>
    ''' Fills ListView2 with one item per variable in array order, pink for added variables and lawn
    ''' green for the others, all ticked, then shows GroupBox18 and waits. The wait pumps the
    ''' message loop with DoEvents until ControleBoutonPresser becomes nonzero, so the caller is
    ''' held here while the form stays responsive.
    ''' </summary>
    Private Sub ListerVariableAEnregistrer()

        'Correspondent à l'ajout d'une variable

        Dim Statut As Boolean = True
        Fform1.ListView2.Items.Clear()
        Dim TexteColonne As String
        For i = 1 To UBound(NomVarStatSansType)
            TexteColonne = NomVarStatSansType(i)
            Fform1.ListView2.Items.Add(TexteColonne)
            Select Case NouvelleVariable(i)
                Case True
                    If NouvelleVariable(i) = Statut Then
                        Fform1.ListView2.Items.Item(i - 1).BackColor = Color.LightPink
                    End If
                Case Else
                    Fform1.ListView2.Items.Item(i - 1).BackColor = Color.LawnGreen
            End Select
            Fform1.ListView2.Items.Item(i - 1).Checked = True
        Next

        Fform1.GroupBox18.Show()

        ControleBoutonPresser = 0
        While ControleBoutonPresser = 0
            Application.DoEvents()
        End While

        Fform1.GroupBox18.Hide()

    End Sub

    ''' <summary>
    ''' Unticks every item; both public Cocher methods call this first, so only the chosen colour
    ''' stays ticked.
    ''' </summary>
    Private Sub DecocherVariableAEnregistrer()

        For i = 1 To UBound(NomVarStatSansType)
            Fform1.ListView2.Items.Item(i - 1).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Ticks exactly the lawn-green items, which are the variables not flagged as added; the colour
    ''' set by ListerVariableAEnregistrer is the only marker consulted.
    ''' </summary>
    Public Sub CocherGreenVariableAEnregistrer()
        DecocherVariableAEnregistrer()
        For i = 1 To UBound(NomVarStatSansType)
            If Fform1.ListView2.Items.Item(i - 1).BackColor = Color.LawnGreen Then
                Fform1.ListView2.Items.Item(i - 1).Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ticks exactly the pink items, which are the variables flagged as added by AjouterVariable.
    ''' </summary>
    Public Sub CocherPinkVariableAEnregistrer()
        DecocherVariableAEnregistrer()
        For i = 1 To UBound(NomVarStatSansType)
            If Fform1.ListView2.Items.Item(i - 1).BackColor = Color.LightPink Then
                Fform1.ListView2.Items.Item(i - 1).Checked = True
            End If
        Next
    End Sub

    'Enregistrement de la table des identifiants dans le fichier Iden.xls
    Public Sub EnregistrerTabloNOMS(CheminFichierIden As String)

        ' Writes Iden.xls with four columns: a display number, the circle identifier, the circle's
        ' name and a rounded signed value named after the ListBox4 selection. The existing file
        ' and sheet are removed first, as in EnregistrerTabloStatExcel.
        Dim CheminIden As String
        Dim UtiliserExcelNonOledb As Boolean = False
        Dim CheminTempo As String = ""
        ' Only the folder of the given path is used; the file name is always Iden.xls.
        CheminIden = Path.GetDirectoryName(CheminFichierIden) & "\Iden.xls"


        Dim cat As ADOX.Catalog = New ADOX.Catalog
        Dim tbl As ADOX.Table = New ADOX.Table

        '----------------------------------------------------------
        'Création de la table avec Catalog et ADO pour Connection
        '----------------------------------------------------------

        Dim NumCol, NumLigne As Long
        Dim TexteErreur As String
        Dim EnteteTexte, LigneSortieTexte As String
        Dim Valeur2 As Double

        Try
            CheminTempo = CheminIden
            Dim fichdoublon = New System.IO.FileInfo(CheminTempo)
            If fichdoublon.Exists Then
                fichdoublon.Delete()
            End If
        Catch ex As Exception
            CheminTempo = RechercheResource("T1028") & vbCrLf & CheminTempo & vbCrLf & RechercheResource("T0165") & vbCrLf & vbCrLf
            CheminTempo += RechercheResource("T0166")
            MsgBox(CheminTempo, MsgBoxStyle.Exclamation)
        End Try

        Dim cn As Object = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & CheminIden & ";"
        cat.ActiveConnection = cn
        Try
            cat.Tables.Delete("Iden")
        Catch ex As Exception : End Try
        tbl.Name = "Iden"
        Dim Integer_p As Object = ADOX.DataTypeEnum.adInteger
        Dim Double_p As Object = ADOX.DataTypeEnum.adDouble
        Dim AdoString_p As Object = ADOX.DataTypeEnum.adLongVarWChar
        EnteteTexte = "INSERT INTO Iden("
        tbl.Columns.Append(RechercheResource("T0585"), AdoString_p, 50)
        EnteteTexte = EnteteTexte & RechercheResource("T0585") & ","
        tbl.Columns.Append("Identifiant", AdoString_p, 50)
        EnteteTexte = EnteteTexte & "Identifiant" & ","
        tbl.Columns.Append(RechercheResource("T0602"), AdoString_p, 50)
        EnteteTexte = EnteteTexte & RechercheResource("T0602") & ","
        CheminTempo = Fform1.ListBox4.SelectedItem
        ' The value column takes the selected ListBox4 entry as its name, cleaned by
        ' SQL.NettoyerNomVar, and is typed as integer.
        CheminTempo = SQL.NettoyerNomVar(CheminTempo)
        tbl.Columns.Append(CheminTempo, Integer_p, 0)
        LigneSortieTexte = EnteteTexte & CheminTempo & ") "

        Try
            cat.Tables.Append(tbl)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Rennodex")
            UtiliserExcelNonOledb = True
        End Try

        tbl = Nothing
        cat.ActiveConnection = Nothing
        cn = Nothing
        cat = Nothing
        If UtiliserExcelNonOledb = False Then

            Dim NumLigneAffichage As Long
            Dim LigneDeb As String = ""
            Dim RequeteSQL As String = ""
            Dim NumLigneStat As Long = UBound(CarteEnCercles)
            Dim cnexportiden As ADODB.Connection = Nothing
            Try
                cnexportiden = New ADODB.Connection
                cnexportiden.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties=Excel 8.0;Data Source=" & CheminIden & ";"
                cnexportiden.Open()
                LigneDeb = ""
                RequeteSQL = ""
                NumLigneStat = UBound(CarteEnCercles)
                NumLigneAffichage = 0
                ' Circles are read from last to first and numbered upward from 1 in that order.
                ' The counter rises before the filter, so a skipped circle still uses up a number;
                ' with five circles, circle 5 gets 1 and circle 1 gets 5.
                For NumLigne = NumLigneStat To 1 Step -1
                    NumLigneAffichage = NumLigneAffichage + 1
                    LigneDeb = "VALUES ("
                    With CarteEnCercles(NumLigne)
                        ' Only circles whose absolute value reaches exp(TrackBar1.Value / 1000)
                        ' are written; a bar value of 0 gives a threshold of 1, and 2000 gives
                        ' about 7.39.
                        If .ValeurStatCercleAbs >= Math.Exp(Fform1.TrackBar1.Value / 1000) Then
                            LigneDeb = LigneDeb & """" + NumLigneAffichage.ToString + """"
                            LigneDeb = LigneDeb & ","
                            CheminTempo = RTrim(.IdenCercle.ToString)
                            CheminTempo = SQLNettoyerValeur(CheminTempo)
                            LigneDeb = LigneDeb & """" & RTrim(CheminTempo) & """"
                            ' A circle without a name is written as X.
                            If .NomCercle <> Nothing Then
                                CheminTempo = RTrim(.NomCercle.ToString)
                                CheminTempo = SQLNettoyerValeur(CheminTempo)
                                LigneDeb = LigneDeb & ",""" & RTrim(CheminTempo) & """"
                            Else
                                LigneDeb = LigneDeb & ",""X"""
                            End If
                            ' The signed value is rounded to two places, and ToString formats it
                            ' with the current culture's decimal separator.
                            Valeur2 = Math.Round(.ValeurStatCercleSignee, 2)
                            LigneDeb = LigneDeb & ",""" & RTrim(Valeur2.ToString) & """"
                            LigneDeb = LigneDeb & ");"

                            RequeteSQL = "INSERT INTO Iden " & LigneDeb
                            cnexportiden.Execute(RequeteSQL)
                        End If
                    End With
                Next NumLigne

                'Fermer Connection
                cnexportiden.Close()
                cnexportiden = Nothing

            Catch ex As Exception
                If cnexportiden IsNot Nothing AndAlso (cnexportiden.State And CInt(ADODB.ObjectStateEnum.adStateOpen)) <> 0 Then cnexportiden.Close()
                TexteErreur = RechercheResource("T0548") & Str(NumLigne)
                MsgBox(ex.Message & vbCrLf & vbCrLf & TexteErreur & "  Colonne n°" & Str(NumCol), MsgBoxStyle.ApplicationModal, "Rennodex")
                MsgBox(RequeteSQL, MsgBoxStyle.ApplicationModal, "Rennodex")
            End Try
        End If 'If UtiliserExcelNonOledb = False Then
    End Sub

    ''' <summary>
    ''' Replaces each of the nine characters \ / : " * ? &lt; &gt; | with an underscore and leaves
    ''' all other text as it is, so "a/b:c" becomes "a_b_c". Removing the double quote is what lets
    ''' callers wrap the result in double quotes inside INSERT statements.
    ''' </summary>
    Public Function SQLNettoyerValeur(Texte As String) As String
        'Suppression des caractères spéciaux pour que la routine SQL puisse les lire
        Texte = Replace(Texte, "\", "_")
        Texte = Replace(Texte, "/", "_")
        Texte = Replace(Texte, ":", "_")
        Texte = Replace(Texte, """", "_")
        Texte = Replace(Texte, "*", "_")
        Texte = Replace(Texte, "?", "_")
        Texte = Replace(Texte, "<", "_")
        Texte = Replace(Texte, ">", "_")
        Texte = Replace(Texte, "|", "_")
        SQLNettoyerValeur = Texte

    End Function

End Module
