' Drives the multivariate analyses of the loaded statistics table. InitialiserMultiv lists the
' variables that suit TypeAnalyseDesDonnees. AnalyseMultivariee gathers the checked ones through
' RassemblerDonneesMultiv, can turn them into ranks, and hands 1-based row-by-column arrays to the
' ACP, AFC, CAH or MGO code. After an ACP or AFC run, AfficherSortieAcpAfc lays out the result
' area and fills the factor lists. GraphiqueFacteurs draws two factors into PictureBox17 and
' records each point's pixel position in AbsFacteur and OrdFacteur, which ClicSurGraphiqueFacteur
' reads back to describe a clicked point. RepertoireSortie exports the text and every graph
' through the same routines.
Partial Module Multiv
    ''' <summary>
    ''' Runs the analysis named in TypeAnalyseDesDonnees on the checked variables. Any failure shows
    ''' the R253/R443 message, re-enables the menu through MenuForm1Enabled and disables MenuItem10.
    ''' "MGO" opens the matrix on the gathered data; any other type ends with nothing shown.
    ''' </summary>
    Public Sub AnalyseMultivariee()
        Dim IdenFIJ(), NomsVariablesSelectionnees(), MessMulti, NomFI() As String
        Dim FIJprim(,) As Double
        Dim FI(), FJ() As Double
        Dim NumLigneEnCours, kVariableSelectionnee As Long
        Dim ErreurTraitement As Boolean
        Dim UniteSupSelection() As Integer
        ' Each array starts with one element so the callees get allocated arrays even when no
        ' variable is checked and RassemblerDonneesMultiv returns without resizing them. The
        ' routines in this module fill them from index 1.
        ReDim NomsVariablesSelectionnees(0)
        ReDim IdenFIJ(0)
        ReDim NomFI(0)
        ReDim FIJprim(0, 0)
        ReDim FI(0)
        ReDim FJ(0)
        ReDim UniteSupSelection(0)
        ErreurTraitement = False
        ' Fills the arrays in place and sets NumLigneEnCours and kVariableSelectionnee to the rows
        ' and columns that survived its filtering, so every later call works on the reduced,
        ' compacted table. With nothing checked, both counts stay 0 and the flag stays False, so
        ' the chosen analysis is still called, on empty arrays.
        RassemblerDonneesMultiv(NomsVariablesSelectionnees, IdenFIJ, FIJprim, FI, FJ, NumLigneEnCours, kVariableSelectionnee, NomFI, UniteSupSelection, ErreurTraitement)
        ' InitialiserMultiv shows CheckBox20 only for ACP and CAHmesures. When it is ticked, every
        ' kept column is replaced by average ranks before the analysis, using the reduced counts
        ' returned just above.
        If Fform1.CheckBox20.Checked = True Then TransformerRangsMultiv(FIJprim, NumLigneEnCours, kVariableSelectionnee, ErreurTraitement, NomsVariablesSelectionnees)
        ' One test covers both steps. RassemblerDonneesMultiv raises the flag when every row or
        ' every column was excluded, and TransformerRangsMultiv raises it when a value cannot be
        ' matched to a rank.
        If ErreurTraitement = True Then
            MessMulti = "" : MessMulti = RechercheResource("R253") & vbCrLf & vbCrLf & RechercheResource("R443")
            MsgBox(MessMulti, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            MenuForm1Enabled()
            Fform1.ToolStripMenuItem10.Enabled = False
            Exit Sub
        End If
        ' The analysis routines take the same arrays by position and report failure through
        ' ErreurTraitement. ACP and AFC show their output and leave on success, and a failed ACP
        ' or AFC falls through to the error block below. Both CAH types jump to L0. MGO leaves
        ' without looking at the flag.
        Select Case TypeAnalyseDesDonnees
            Case "ACP"
                ACP.ANCOMP(NomsVariablesSelectionnees, IdenFIJ, FIJprim, FI, FJ, NumLigneEnCours, kVariableSelectionnee, NomFI, UniteSupSelection, ErreurTraitement)
                If ErreurTraitement = False Then AfficherSortieAcpAfc() : Exit Sub
            Case "AFC"
                AFC.ANCORR(NomsVariablesSelectionnees, IdenFIJ, FIJprim, FI, FJ, NumLigneEnCours, kVariableSelectionnee, NomFI, UniteSupSelection, ErreurTraitement)
                If ErreurTraitement = False Then AfficherSortieAcpAfc() : Exit Sub
            Case "CAHmesures", "CAHcorrespondances"
                CAH.ANCAH(NomsVariablesSelectionnees, IdenFIJ, FIJprim, FI, FJ, NumLigneEnCours, kVariableSelectionnee, NomFI, UniteSupSelection, ErreurTraitement)
                ' Skips the block below, so a CAH failure is handled only at L0, where
                ' ErreurMemoireCAH can hold back the message.
                GoTo L0
            Case "MGO"
                ' MGO receives neither FI, FJ nor UniteSupSelection, and ErreurTraitement is not
                ' passed to it, so the routine ends here whatever the flag holds.
                MULTIV_MGO.InitialiserMGO(NomsVariablesSelectionnees, IdenFIJ, FIJprim, NumLigneEnCours, kVariableSelectionnee, NomFI)
                Exit Sub
        End Select
        'Affichage des erreurs éventuelles de traitement
        If ErreurTraitement = True Then
            MessMulti = "" : MessMulti = RechercheResource("R253") & vbCrLf & vbCrLf & RechercheResource("R443")
            MsgBox(MessMulti, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            MenuForm1Enabled()
            Fform1.ToolStripMenuItem10.Enabled = False
            Exit Sub
        End If

L0:
        If ErreurTraitement = True Then
            MessMulti = "" : MessMulti = RechercheResource("R253") & vbCrLf & vbCrLf & RechercheResource("R443")
            'This is done to avoid the repeted display of the message when the memory is full
            '(if the message had not been displayed, also avoids the display of wrong message
            'by following instruction)
            If ErreurMemoireCAH = False Then
                MsgBox(MessMulti, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            End If
            ' Cleared after every CAH failure, so the next failure shows the message again unless
            ' ErreurMemoireCAH is set anew.
            ErreurMemoireCAH = False
            MenuForm1Enabled()
            Fform1.ToolStripMenuItem10.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Puts GroupBox23 exactly over GroupBox9 and shows it in place of GroupBox5, enabling Button1
    ''' and Button12 and disabling Button8. The rank checkbox and the class-count controls are
    ''' hidden here. InitialiserMultiv shows them again for the analyses that use them.
    ''' </summary>
    Public Sub AfficherCadreAnalyseMultivariee()
        Fform1.GroupBox23.Left = Fform1.GroupBox9.Left
        Fform1.GroupBox23.Top = Fform1.GroupBox9.Top
        Fform1.Button1.Enabled = True
        Fform1.Button8.Enabled = False
        Fform1.Button12.Enabled = True
        Fform1.GroupBox5.Hide()
        Fform1.GroupBox23.Show()
        Fform1.CheckBox20.Hide()
        Fform1.Label77.Hide()
        Fform1.NumericUpDown13.Hide()
        Fform1.NumericUpDown13.Visible = False
    End Sub
    ''' <summary>
    ''' Prepares the variable choice for the analysis named in TypeAnalyseDesDonnees.
    ''' CheckedListBox1 receives the matching variables. RangVariablesDansAnalyseDesDonnees keeps,
    ''' at the same 0-based position as each list item, that variable's 1-based column in TabloStat,
    ''' and RassemblerDonneesMultiv relies on this match when it reads CheckedIndices. ListBox5
    ''' offers the binary columns, mapped the same way through
    ''' RangVariablesObservationsSupplementaires from index 1.
    ''' </summary>
    Public Sub InitialiserMultiv()
        Dim ib, NumVarQuant, nIdenVar As Long
        Dim TexteEntier As String
        Dim TexteStat As String

        Fform1.Panel36.Hide()
        Fform1.Panel34.Hide()
        Fform1.CheckBox20.Hide()
        Fform1.Label77.Hide()
        Fform1.NumericUpDown13.Hide()
        Fform1.GroupBox24.Hide()
        'Chargement des variables
        Fform1.CheckedListBox1.Items.Clear()
        ' Starts at -1 so the first matching variable lands at index 0, the index CheckedListBox1
        ' gives its first item. Example: if columns 2 and 5 are the only TypeRapport ones for ACP,
        ' items 0 and 1 map to columns 2 and 5.
        nIdenVar = -1
        For ib = 1 To NumVarStat
            Select Case TypeAnalyseDesDonnees
                ' ACP, MGO and CAHmesures take TypeRapport variables, while AFC and CAHcorrespondances
                ' take TypeQuantité ones.
                Case "ACP", "MGO"
                    TexteStat = "" : TexteStat = TypeStat(ib)
                    If TexteStat = "TypeRapport" Then
                        Fform1.CheckedListBox1.Items.Add(NomVarStatSansType(ib))
                        nIdenVar = nIdenVar + 1
                        ReDim Preserve RangVariablesDansAnalyseDesDonnees(nIdenVar)
                        RangVariablesDansAnalyseDesDonnees(nIdenVar) = ib
                    End If
                Case "AFC"
                    TexteStat = "" : TexteStat = TypeStat(ib)
                    If TexteStat = "TypeQuantité" Then
                        Fform1.CheckedListBox1.Items.Add(NomVarStatSansType(ib))
                        nIdenVar = nIdenVar + 1
                        ReDim Preserve RangVariablesDansAnalyseDesDonnees(nIdenVar)
                        RangVariablesDansAnalyseDesDonnees(nIdenVar) = ib
                    End If
                Case "CAHmesures"
                    TexteStat = "" : TexteStat = TypeStat(ib)
                    If TexteStat = "TypeRapport" Then
                        Fform1.CheckedListBox1.Items.Add(NomVarStatSansType(ib))
                        nIdenVar = nIdenVar + 1
                        ReDim Preserve RangVariablesDansAnalyseDesDonnees(nIdenVar)
                        RangVariablesDansAnalyseDesDonnees(nIdenVar) = ib
                    End If
                Case "CAHcorrespondances"
                    TexteStat = "" : TexteStat = TypeStat(ib)
                    If TexteStat = "TypeQuantité" Then
                        Fform1.CheckedListBox1.Items.Add(NomVarStatSansType(ib))
                        nIdenVar = nIdenVar + 1
                        ReDim Preserve RangVariablesDansAnalyseDesDonnees(nIdenVar)
                        RangVariablesDansAnalyseDesDonnees(nIdenVar) = ib
                    End If
            End Select
        Next
        Fform1.Panel34.Show()
        ' The rank checkbox is offered only for ACP and CAHmesures. Every other type keeps it
        ' hidden.
        Select Case TypeAnalyseDesDonnees
            Case "ACP", "CAHmesures"
                Fform1.CheckBox20.Hide()
                Fform1.CheckBox20.Show()
            Case Else
                Fform1.CheckBox20.Hide()
        End Select
        ' Label77 and NumericUpDown13, the class-count controls, appear only for the two CAH
        ' types.
        Select Case TypeAnalyseDesDonnees
            Case "CAHmesures", "CAHcorrespondances"
                Fform1.Label77.Show()
                Fform1.NumericUpDown13.Show()
            Case Else
                Fform1.Label77.Hide()
                Fform1.NumericUpDown13.Hide()
        End Select
        'Chargement eventuel des variables binaires pour la variable "Type d'unités supplementaires"
        'dans le cas du CAH
        Fform1.ListBox5.Items.Clear()
        ' Index 0 of ListBox5 is the R334 entry, which RassemblerDonneesMultiv treats as no
        ' splitting column. Binary columns follow from index 1, so
        ' RangVariablesObservationsSupplementaires is filled from 1 and its indexes match the
        ' ListBox5 indexes.
        TexteEntier = "" : TexteEntier = RechercheResource("R334")
        Fform1.ListBox5.Items.Add(TexteEntier)
        NumVarQuant = 0
        For ib = 1 To NumVarStat
            If EstBinaire(ib) = True Then
                Fform1.ListBox5.Items.Add(NomVarStatSansType(ib))
                NumVarQuant = NumVarQuant + 1
                ReDim Preserve RangVariablesObservationsSupplementaires(NumVarQuant)
                RangVariablesObservationsSupplementaires(NumVarQuant) = ib
            End If
        Next ib

        ' With no binary column the list holds only the R334 entry, so it is hidden together with
        ' its picture and label.
        If NumVarQuant = 0 Then
            Fform1.ListBox5.Hide()
            Fform1.PictureBox16.Hide()
            Fform1.Label56.Hide()
        Else
            Fform1.ListBox5.Show()
            Fform1.PictureBox16.Show()
            Fform1.Label56.Show()
        End If
        Fform1.ListBox5.Refresh()
        ' Panel36 is shown only for ACP and AFC.
        Select Case TypeAnalyseDesDonnees
            Case "ACP", "AFC"
                Fform1.Panel36.Show()
            Case Else
                Fform1.Panel36.Hide()
        End Select
    End Sub
    ''' <summary>
    ''' Tells whether column NumVarBinaireEnCours of TabloStat holds only 0 and 1 over all rows. A
    ''' value fails as soon as it has a character other than a digit, E, +, -, period or comma, or
    ''' when Val reads it as anything but 0 or 1. Examples: "1" passes, "2" fails at the Val test
    ''' and "abc" fails at the character test. An empty value has no characters and Val gives 0, so
    ''' it passes. With no rows the loop does not run and the result is True.
    ''' </summary>
    Private Function EstBinaire(ByVal NumVarBinaireEnCours As Long) As Boolean
        Dim ValeurVar, ValeurChaine, K As Long
        Dim ValeurString As String
        Dim NumeriqueDouble As Double
        For ValeurVar = 1 To NumLignesFichierStat
            ValeurString = TabloStat(ValeurVar).ValeurStat(NumVarBinaireEnCours)
            ValeurChaine = 0
            For K = 1 To Len(ValeurString)
                Select Case Mid(ValeurString, K, 1)
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                    Case Else
                        ValeurChaine = ValeurChaine + 1
                End Select
            Next K
            If ValeurChaine > 0 Then EstBinaire = False : Exit Function
            NumeriqueDouble = Val(ValeurString)
            If NumeriqueDouble <> 0 And NumeriqueDouble <> 1 Then EstBinaire = False : Exit Function
        Next ValeurVar
        EstBinaire = True
    End Function
    ''' <summary>
    ''' Builds the analysis table from the checked variables and the matched rows of TabloStat,
    ''' removes the rows and columns that cannot be analysed, and compacts the result. All outputs
    ''' are ByRef and 1-based: on return, NumLigneEnCours rows and kVariableSelectionnee columns are
    ''' valid in FIJ, IdenFIJ, NomFI, UniteSupSelect, FI, FJ and NomsVariablesSelectionnees.
    ''' ErreurTraitement is set only when every row or every column is excluded.
    ''' </summary>
    Private Sub RassemblerDonneesMultiv(ByRef NomsVariablesSelectionnees() As String, ByRef IdenFIJ() As String, ByRef FIJ(,) As Double, ByRef FI() As Double, ByRef FJ() As Double, ByRef NumLigneEnCours As Long, ByRef kVariableSelectionnee As Long, ByRef NomFI() As String, ByRef UniteSupSelect() As Integer, ByRef ErreurTraitement As Boolean)
        Dim VariableSelectionnee(0) As Long
        Dim ind As Object
        Dim i0, NumLigneStat, j0, ValeurVar, ValeurDeterminante, NumVarObsSupp As Long
        Dim ValeurACPDouble, TotalVariableDouble, TotalObservationDouble As Double
        Dim Mess As String
        Dim NombreLignesSansVarDeterminanteSelection, NombreVariablesSelectionneesSansVarDeterminante As Long
        Dim ObsSansVarDetermin(), VarSansVarDetermin() As Boolean
        Dim NombreObservationsSansVarDeterminante As Long
        Dim nCodeEnCours As Long
        Dim NumPremiereVariableAvecDifferenceNonNulle, NombreObservSansVarDeterm, Jdsansdeterm, ModNomnbrVar As Long
        Dim IDFJsvards() As String
        Dim FJsvards() As Double
        Dim NFIsvards() As String
        Dim FIsvards() As Double
        Dim UnSuptsvards() As Integer
        Dim FIJsvards(,) As Double
        Dim NomsVarsvards() As String
        kVariableSelectionnee = 0
        ' CheckedIndices are positions in CheckedListBox1, which InitialiserMultiv keeps equal to
        ' positions in RangVariablesDansAnalyseDesDonnees. So VariableSelectionnee(k) becomes the
        ' TabloStat column of the k-th checked variable. Example: checking items 0 and 2, mapped
        ' to columns 3 and 7, gives VariableSelectionnee(1) = 3 and VariableSelectionnee(2) = 7.
        For Each ind In Fform1.CheckedListBox1.CheckedIndices
            kVariableSelectionnee = kVariableSelectionnee + 1
            ReDim Preserve NomsVariablesSelectionnees(kVariableSelectionnee)
            ReDim Preserve VariableSelectionnee(kVariableSelectionnee)
            NomsVariablesSelectionnees(kVariableSelectionnee) = Fform1.CheckedListBox1.Items.Item(ind)
            VariableSelectionnee(kVariableSelectionnee) = RangVariablesDansAnalyseDesDonnees(ind)
        Next ind
        ' With nothing checked, the rest is skipped and the caller's arrays and counts are left as
        ' they were.
        If kVariableSelectionnee <> 0 Then
            ' Sized for every file row, because the real row count is known only after the loop
            ' below. The arrays are rebuilt at the kept size at the end.
            ReDim FJ(kVariableSelectionnee)
            ReDim FI(NumLignesFichierStat)
            ReDim FIJ(NumLignesFichierStat, kVariableSelectionnee)
            ReDim IdenFIJ(NumLignesFichierStat)
            ReDim NomFI(NumLignesFichierStat)
            ReDim UniteSupSelect(NumLignesFichierStat)
            ' A ListBox5 index above 0 selects a binary column, whose 0 or 1 for each row is
            ' copied into UniteSupSelect. Otherwise every row gets 0.
            ValeurDeterminante = 0
            ' Recherche de l'indice de la valeur déterminante
            If Fform1.ListBox5.SelectedIndex > 0 Then
                ValeurDeterminante = Fform1.ListBox5.SelectedIndex
                If ValeurDeterminante > 0 Then ValeurDeterminante = RangVariablesObservationsSupplementaires(ValeurDeterminante)
            End If
            'Dans les lignes suivantes, on sélectionne toutes les lignes du tableau TabloStat satisfaisant les critères (selected, non cancel) et situées dans la page en cours, puis on transfère  la table de valeurs correspondant aux variables et observations sélectionnées à FIJ.
            i0 = 0 : j0 = 0 : NumLigneEnCours = 0
            ' Rows whose Matched is not 1 are counted in j0 and left out. A kept row goes into the
            ' next slot. If any of its selected values reads -1.0E+99, the row is counted in i0
            ' and the slot counter steps back, so the next kept row overwrites that slot,
            ' identifier and name included. Example: rows 1 and 3 valid and row 2 holding -1.0E+99
            ' fill slots 1 and 2 from rows 1 and 3, with i0 = 1.
            For NumLigneStat = 1 To NumLignesFichierStat
                With TabloStat(NumLigneStat)
                    If .Matched <> 1 Then
                        j0 = j0 + 1
                    Else
                        NumLigneEnCours = NumLigneEnCours + 1
                        'IdenFIJ() enregistre les identifiants des points
                        IdenFIJ(NumLigneEnCours) = .Iden
                        'NomFI enregistre les libellés des unités spatiales
                        NomFI(NumLigneEnCours) = .Nom
                        'boucle A
                        For ValeurVar = 1 To kVariableSelectionnee
                            ValeurACPDouble = Val(.ValeurStat(VariableSelectionnee(ValeurVar)))
                            If ValeurACPDouble = -1.0E+99 Then
                                i0 = i0 + 1
                                NumLigneEnCours = NumLigneEnCours - 1
                                GoTo Etik3
                            End If
                            FIJ(NumLigneEnCours, ValeurVar) = ValeurACPDouble
                        Next ValeurVar ' Fin de la boucle A
                        If ValeurDeterminante > 0 Then
                            ' Val of the chosen binary column, so each row's UniteSupSelect is 0
                            ' or 1.
                            UniteSupSelect(NumLigneEnCours) = Val(.ValeurStat(ValeurDeterminante))
                        Else
                            UniteSupSelect(NumLigneEnCours) = 0 ' Type neutre = pas de type spécial
                        End If
                    End If
Etik3:
                End With
            Next NumLigneStat
            'boucle pour lignes identiques quelle que soit l'analyse
            NombreObservationsSansVarDeterminante = 0
            ' A row is flagged when the absolute value of every selected column equals that of
            ' column 1. So (4, -4, 4) is flagged and (4, 5) is not. With a single checked variable
            ' every row is flagged, which makes the count equal NumLigneEnCours and stops the
            ' routine below.
            ReDim ObsSansVarDetermin(NumLigneEnCours)
            For NumLigneStat = 1 To NumLigneEnCours ' DebutLigneStat
                ObsSansVarDetermin(NumLigneStat) = True
                For ValeurVar = 1 To kVariableSelectionnee
                    If Math.Abs(FIJ(NumLigneStat, ValeurVar)) <> Math.Abs(FIJ(NumLigneStat, 1)) Then
                        ObsSansVarDetermin(NumLigneStat) = False
                    End If
                Next ValeurVar
                If ObsSansVarDetermin(NumLigneStat) = True Then
                    NombreObservationsSansVarDeterminante = NombreObservationsSansVarDeterminante + 1
                End If
            Next NumLigneStat
            ' For AFC and CAHcorrespondances, the flags from the pass above stay set. A row is
            ' also flagged when it holds a negative value or its total is 0 or less, and the count
            ' is redone over all flags. Example: (3, -1) is flagged for its negative entry even
            ' though its total is 2.
            If TypeAnalyseDesDonnees = "AFC" Or TypeAnalyseDesDonnees = "CAHcorrespondances" Then
                NombreObservationsSansVarDeterminante = 0
                For NumLigneStat = 1 To NumLigneEnCours ' DebutLigneStat
                    TotalObservationDouble = 0
                    For ValeurVar = 1 To kVariableSelectionnee
                        TotalObservationDouble = TotalObservationDouble + FIJ(NumLigneStat, ValeurVar)
                        If FIJ(NumLigneStat, ValeurVar) < 0 Then ObsSansVarDetermin(NumLigneStat) = True
                    Next ValeurVar
                    If TotalObservationDouble <= 0 Then ObsSansVarDetermin(NumLigneStat) = True
                    If ObsSansVarDetermin(NumLigneStat) = True Then
                        NombreObservationsSansVarDeterminante = NombreObservationsSansVarDeterminante + 1
                    End If
                Next NumLigneStat
            End If
            ' Also true when no row was kept at all, since both counts are then 0. The caller sees
            ' ErreurTraitement after this box.
            If NombreObservationsSansVarDeterminante = NumLigneEnCours Then
                Mess = ""
                Mess = RechercheResource("R444") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R445") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R446") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R447") & vbCrLf
                MsgBox(Mess, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                ErreurTraitement = True
                Exit Sub
            End If
            'Bloc d'élimination des variables vides
            NumPremiereVariableAvecDifferenceNonNulle = 0
            ' The same tests are run by column. A column is flagged when every row's absolute
            ' value equals that of row 1, which includes all-zero columns, and flagged rows still
            ' take part. For AFC and CAHcorrespondances, a negative entry or a total of 0 or less
            ' also flags a column. NumPremiereVariableAvecDifferenceNonNulle counts the flagged
            ' columns.
            ReDim VarSansVarDetermin(kVariableSelectionnee)
            For ValeurVar = 1 To kVariableSelectionnee
                VarSansVarDetermin(ValeurVar) = True
                For NumLigneStat = 1 To NumLigneEnCours
                    If Math.Abs(FIJ(NumLigneStat, ValeurVar)) <> Math.Abs(FIJ(1, ValeurVar)) Then
                        VarSansVarDetermin(ValeurVar) = False
                    End If
                Next NumLigneStat
                If VarSansVarDetermin(ValeurVar) = True Then
                    NumPremiereVariableAvecDifferenceNonNulle = NumPremiereVariableAvecDifferenceNonNulle + 1
                End If
            Next ValeurVar
            If TypeAnalyseDesDonnees = "AFC" Or TypeAnalyseDesDonnees = "CAHcorrespondances" Then
                NumPremiereVariableAvecDifferenceNonNulle = 0
                For ValeurVar = 1 To kVariableSelectionnee
                    TotalVariableDouble = 0
                    For NumLigneStat = 1 To NumLigneEnCours
                        TotalVariableDouble = TotalVariableDouble + FIJ(NumLigneStat, ValeurVar)
                        If FIJ(NumLigneStat, ValeurVar) < 0 Then VarSansVarDetermin(ValeurVar) = True
                    Next NumLigneStat
                    If TotalVariableDouble <= 0 Then VarSansVarDetermin(ValeurVar) = True
                    If VarSansVarDetermin(ValeurVar) = True Then
                        NumPremiereVariableAvecDifferenceNonNulle = NumPremiereVariableAvecDifferenceNonNulle + 1
                    End If
                Next ValeurVar
            End If
            ' Stops when every checked column is flagged, with the same message as for rows.
            If NumPremiereVariableAvecDifferenceNonNulle = kVariableSelectionnee Then
                Mess = ""
                Mess = RechercheResource("R444") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R445") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R446") & vbCrLf
                Mess = Mess & "     - " & RechercheResource("R447") & vbCrLf
                MsgBox(Mess, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                ErreurTraitement = True
                Exit Sub
            End If
            'Fin du bloc d'élimination des variables stationnaires
            NumVarObsSupp = kVariableSelectionnee - NumPremiereVariableAvecDifferenceNonNulle
            NombreLignesSansVarDeterminanteSelection = NumLigneEnCours - NombreObservationsSansVarDeterminante
            ReDim IDFJsvards(NombreLignesSansVarDeterminanteSelection)
            ReDim NFIsvards(NombreLignesSansVarDeterminanteSelection)
            ReDim FIsvards(NombreLignesSansVarDeterminanteSelection)
            ReDim UnSuptsvards(NombreLignesSansVarDeterminanteSelection)
            ReDim FIJsvards(NombreLignesSansVarDeterminanteSelection, NumVarObsSupp)
            ReDim FJsvards(NumVarObsSupp)
            ReDim NomsVarsvards(NumVarObsSupp)
            NombreObservSansVarDeterm = 0
            For NumLigneStat = 1 To NumLigneEnCours
                If ObsSansVarDetermin(NumLigneStat) = False Then
                    NombreObservSansVarDeterm = NombreObservSansVarDeterm + 1
                    IDFJsvards(NombreObservSansVarDeterm) = IdenFIJ(NumLigneStat)
                    NFIsvards(NombreObservSansVarDeterm) = NomFI(NumLigneStat)
                    FIsvards(NombreObservSansVarDeterm) = FI(NumLigneStat)
                    UnSuptsvards(NombreObservSansVarDeterm) = UniteSupSelect(NumLigneStat)
                    Jdsansdeterm = 0
                    For ValeurVar = 1 To kVariableSelectionnee
                        If VarSansVarDetermin(ValeurVar) = False Then
                            Jdsansdeterm = Jdsansdeterm + 1
                            FIJsvards(NombreObservSansVarDeterm, Jdsansdeterm) = FIJ(NumLigneStat, ValeurVar)
                            FJsvards(Jdsansdeterm) = FJ(ValeurVar)
                        End If
                    Next ValeurVar
                End If
            Next NumLigneStat
            Jdsansdeterm = 0
            For ValeurVar = 1 To kVariableSelectionnee
                If VarSansVarDetermin(ValeurVar) = False Then
                    Jdsansdeterm = Jdsansdeterm + 1
                    NomsVarsvards(Jdsansdeterm) = NomsVariablesSelectionnees(ValeurVar)
                End If
            Next ValeurVar
            Mess = ""
            ' ModNomnbrVar counts every excluded file row: the unmatched rows in j0, the rows
            ' dropped for -1.0E+99 in i0, and the flagged rows. Example: 100 file rows, with 10
            ' unmatched, 2 dropped and 3 flagged, keep 85 rows and report 15 out of 100.
            ModNomnbrVar = NumLignesFichierStat - NombreLignesSansVarDeterminanteSelection
            If NumLignesFichierStat <> NombreLignesSansVarDeterminanteSelection Then
                Mess = RechercheResource("R448") & Str(ModNomnbrVar) & " " & RechercheResource("R449") & Str(NumLignesFichierStat) & " " & RechercheResource("R450") & vbCrLf & vbCrLf
                Mess = Mess & RechercheResource("R451") & vbCrLf
                ' A singular or plural resource string is chosen from the count. The flagged-row
                ' line uses a separate pair for AFC and CAHcorrespondances, whose tests differ.
                If j0 > 0 Then
                    If j0 > 1 Then
                        Mess = Mess & "- " & Str(j0) & " " & RechercheResource("R452") & vbCrLf
                    Else
                        Mess = Mess & "- " & Str(j0) & " " & RechercheResource("R453") & vbCrLf
                    End If
                End If
                If i0 > 0 Then
                    If i0 > 1 Then
                        Mess = Mess & "- " & Str(i0) & " " & RechercheResource("R454") & vbCrLf
                    Else
                        Mess = Mess & "- " & Str(i0) & " " & RechercheResource("R455") & vbCrLf
                    End If
                End If
                If NombreObservationsSansVarDeterminante > 0 Then
                    If TypeAnalyseDesDonnees = "AFC" Or TypeAnalyseDesDonnees = "CAHcorrespondances" Then
                        If NombreObservationsSansVarDeterminante > 1 Then
                            Mess = Mess & "- " & Str(NombreObservationsSansVarDeterminante) & " " & RechercheResource("R456") & vbCrLf
                        Else
                            Mess = Mess & "- " & Str(NombreObservationsSansVarDeterminante) & " " & RechercheResource("R457") & vbCrLf
                        End If
                    Else
                        If NombreObservationsSansVarDeterminante > 1 Then
                            Mess = Mess & "- " & Str(NombreObservationsSansVarDeterminante) & " " & RechercheResource("R458") & vbCrLf
                        Else
                            Mess = Mess & "- " & Str(NombreObservationsSansVarDeterminante) & " " & RechercheResource("R459") & vbCrLf
                        End If
                    End If
                End If
                Mess = Mess & vbCrLf & RechercheResource("R460") & vbCrLf
            End If
            ' Equals the number of flagged columns, since NumVarObsSupp is the number kept. A
            ' separator line divides this part from the row part when both are present. The box is
            ' a warning only, and the routine carries on.
            NombreVariablesSelectionneesSansVarDeterminante = kVariableSelectionnee - NumVarObsSupp
            If NombreVariablesSelectionneesSansVarDeterminante > 0 Then
                If Mess <> "" Then Mess = Mess & "__________________________________________________________________________________" & vbCrLf & vbCrLf
                Mess = Mess & RechercheResource("R448") & Str(NombreVariablesSelectionneesSansVarDeterminante) & " " & RechercheResource("R449") & Str(kVariableSelectionnee) & " " & RechercheResource("R461") & vbCrLf & vbCrLf
                Mess = Mess & RechercheResource("R451") & vbCrLf
                If NumPremiereVariableAvecDifferenceNonNulle > 0 Then
                    If TypeAnalyseDesDonnees = "AFC" Or TypeAnalyseDesDonnees = "CAHcorrespondances" Then
                        If NumPremiereVariableAvecDifferenceNonNulle > 1 Then
                            Mess = Mess & "- " & Str(NumPremiereVariableAvecDifferenceNonNulle) & " " & RechercheResource("R462") & vbCrLf
                        Else
                            Mess = Mess & "- " & Str(NumPremiereVariableAvecDifferenceNonNulle) & " " & RechercheResource("R463") & vbCrLf
                        End If
                    Else
                        If NumPremiereVariableAvecDifferenceNonNulle > 1 Then
                            Mess = Mess & "- " & Str(NumPremiereVariableAvecDifferenceNonNulle) & " " & RechercheResource("R464") & vbCrLf
                        Else
                            Mess = Mess & "- " & Str(NumPremiereVariableAvecDifferenceNonNulle) & " " & RechercheResource("R465") & vbCrLf
                        End If
                    End If
                    Mess = Mess & vbCrLf & RechercheResource("R466") & vbCrLf & vbCrLf
                End If
                MsgBox(Mess, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If
            ' The ByRef outputs are replaced by arrays of the reduced size and refilled from the
            ' svards copies. From here the caller and TransformerRangsMultiv see only kept rows
            ' and columns, indexed from 1.
            NumLigneEnCours = NombreLignesSansVarDeterminanteSelection
            kVariableSelectionnee = NumVarObsSupp
            ReDim IdenFIJ(0)
            ReDim NomFI(0)
            ReDim FI(0)
            ReDim FIJ(0, 0)
            ReDim FJ(0)
            ReDim NomsVariablesSelectionnees(0)
            ReDim UniteSupSelect(0)
            ReDim IdenFIJ(NumLigneEnCours)
            ReDim NomFI(NumLigneEnCours)
            ReDim FI(NumLigneEnCours)
            ReDim UniteSupSelect(NumLigneEnCours)
            ReDim FIJ(NumLigneEnCours, kVariableSelectionnee)
            ReDim FJ(kVariableSelectionnee)
            ReDim NomsVariablesSelectionnees(kVariableSelectionnee)
            For nCodeEnCours = 1 To NumLigneEnCours
                IdenFIJ(nCodeEnCours) = IDFJsvards(nCodeEnCours)
                NomFI(nCodeEnCours) = NFIsvards(nCodeEnCours)
                FI(nCodeEnCours) = FIsvards(nCodeEnCours)
                UniteSupSelect(nCodeEnCours) = UnSuptsvards(nCodeEnCours)
                For ValeurVar = 1 To kVariableSelectionnee
                    FIJ(nCodeEnCours, ValeurVar) = FIJsvards(nCodeEnCours, ValeurVar)
                    FJ(ValeurVar) = FJsvards(ValeurVar)
                Next ValeurVar
            Next nCodeEnCours
            For ValeurVar = 1 To kVariableSelectionnee
                NomsVariablesSelectionnees(ValeurVar) = NomsVarsvards(ValeurVar)
            Next ValeurVar
        End If
    End Sub

    ''' <summary>
    ''' Draws the plane of two factors, chosen in ListBox6 for the horizontal axis and ListBox7 for
    ''' the vertical one. RadioButton39, RadioButton40 or RadioButton41 chooses which points are
    ''' shown. It draws to a bitmap for PictureBox17, or, with TypeAffichage "MetaFile", into the
    ''' metafile named by RepertoireSortie. Both axes share one scale, and each point's pixel
    ''' position is kept in column 3 of AbsFacteur and OrdFacteur for ClicSurGraphiqueFacteur.
    ''' </summary>
    Public Sub GraphiqueFacteurs(ByVal TypeAffichage As String, ByVal RepertoireSortie As String)
        'Fform1.RadioButton39.Checked 	valeurs des variables
        'Fform1.RadioButton40.Checked	valeurs des observations
        ' Fform1.RadioButton41.Checked	valeurs des unites et variables
        Dim LargeurTexte As Long
        Dim VariableEncours, ObsEncours, ListeFacteursVariables, VarSup, ListeFactObserv, ObservSup, Compteur As Long
        Dim ZoneInitiale, ZoneMoins10, ValeurNor, BasGauche, Gauche, Haut, Droite, hauteurCourante As Double
        Dim Absc, Ord, EchabscC, EchabscD As Double
        Dim i0, larg, EchOrdH, EchOrdB, EchOrdA As Double
        Dim AbscHExtreme, AbscBExtreme, OrdHExtreme, OrdBExtreme As Double
        Dim Identifiant As String
        Dim NumeroVariableH, NumeroVariableV As Long

        If Fform1.RadioButton39.Checked = False And Fform1.RadioButton40.Checked = False And _
            Fform1.RadioButton41.Checked = False Then
            Exit Sub
        End If
        ' Entry 0 of TabloFacteursVariables and of TabloFacteursObservations acts as a header: its
        ' CoordFacVar(1) gives the number of entries that follow. In the point arrays, column 1
        ' holds the coordinate, column 2 the value read from CoordFacQLT, and column 3 the pixel
        ' position.
        ListeFactObserv = 0
        ListeFacteursVariables = 0
        VariableEncours = 0
        VarSup = 0
        ObsEncours = 0
        ObservSup = 0
        If Fform1.RadioButton39.Checked = True Then ' valeurs des variables
            ListeFacteursVariables = CLng(TabloFacteursVariables(0).CoordFacVar(1))
            VariableEncours = 1
            VarSup = ListeFacteursVariables
            ReDim AbsFacteur(ListeFacteursVariables, 3)
            ReDim OrdFacteur(ListeFacteursVariables, 3)
            ReDim IdenFacteur(ListeFacteursVariables)
            ReDim NomFacteurs(ListeFacteursVariables)
        End If
        If Fform1.RadioButton40.Checked = True Then ' valeurs des observations
            ListeFactObserv = CLng(TabloFacteursObservations(0).CoordFacVar(1))
            ObsEncours = 1
            ObservSup = ListeFactObserv
            ReDim AbsFacteur(ListeFactObserv, 3)
            ReDim OrdFacteur(ListeFactObserv, 3)
            ReDim IdenFacteur(ListeFactObserv)
            ReDim NomFacteurs(ListeFactObserv)
        End If
        ' With both kinds shown, variables take slots 1 to VarSup and observations the slots after
        ' them, so the observation loop below writes at VarSup + Compteur. Example: 4 variables
        ' and 30 observations fill slots 1–4 and 5–34.
        If Fform1.RadioButton41.Checked = True Then ' valeurs des unites et variables
            ListeFacteursVariables = CLng(TabloFacteursVariables(0).CoordFacVar(1))
            VariableEncours = 1
            VarSup = ListeFacteursVariables
            ListeFactObserv = CLng(TabloFacteursObservations(0).CoordFacVar(1))
            ObsEncours = VarSup + 1
            ObservSup = VarSup + ListeFactObserv
            ReDim AbsFacteur(ListeFacteursVariables + ListeFactObserv, 3)
            ReDim OrdFacteur(ListeFacteursVariables + ListeFactObserv, 3)
            ReDim IdenFacteur(ListeFacteursVariables + ListeFactObserv)
            ReDim NomFacteurs(ListeFacteursVariables + ListeFactObserv)
        End If
        ' Factor numbers are list positions plus one. Without a selection in either list, nothing
        ' is drawn.
        NumeroVariableH = Fform1.ListBox6.SelectedIndex + 1
        NumeroVariableV = Fform1.ListBox7.SelectedIndex + 1
        If NumeroVariableH <= 0 Or NumeroVariableV <= 0 Then
            Exit Sub
        End If ' Fin de la sous procedure en cas d'erreur
        'Construction des coordonnees à partir des valeurs des facteurs
        If Fform1.RadioButton39.Checked Or Fform1.RadioButton41.Checked Then
            For Compteur = 1 To ListeFacteursVariables
                With TabloFacteursVariables(Compteur)
                    AbsFacteur(Compteur, 1) = .CoordFacVar(NumeroVariableH)
                    AbsFacteur(Compteur, 2) = .CoordFacQLT(NumeroVariableH)
                    ' Ordinates are stored negated because pixel y grows downward.
                    ' ClicSurGraphiqueFacteur negates them back for display.
                    OrdFacteur(Compteur, 1) = .CoordFacVar(NumeroVariableV) * -1
                    OrdFacteur(Compteur, 2) = .CoordFacQLT(NumeroVariableV)
                    IdenFacteur(Compteur) = .Nom
                End With
            Next Compteur
        End If
        If Fform1.RadioButton40.Checked Or Fform1.RadioButton41.Checked Then
            For Compteur = 1 To ListeFactObserv
                With TabloFacteursObservations(Compteur)
                    AbsFacteur(VarSup + Compteur, 1) = .CoordFacVar(NumeroVariableH)
                    AbsFacteur(VarSup + Compteur, 2) = .CoordFacQLT(NumeroVariableH)
                    OrdFacteur(VarSup + Compteur, 1) = .CoordFacVar(NumeroVariableV) * -1
                    OrdFacteur(VarSup + Compteur, 2) = .CoordFacQLT(NumeroVariableV)
                    IdenFacteur(VarSup + Compteur) = .Iden
                    NomFacteurs(VarSup + Compteur) = .Nom
                End With
            Next Compteur
        End If
        ' CheckBox24 clamps points to a band around 0 on each axis. The half-width is 3 times the
        ' square root of (the factor's header percentage / 100 × header CoordFacVar(3)), times
        ' 1000. Example: a percentage of 25 and a CoordFacVar(3) of 4 give 0.25 × 4 = 1, so
        ' coordinates are held between -3000 and 3000. The clamped values replace the stored
        ' coordinates and also appear in the click label.
        If Fform1.CheckBox24.Checked = True Then
            ZoneInitiale = TabloFacteursVariables(0).CoordFacQLT(NumeroVariableH) / 100
            ZoneInitiale = ZoneInitiale * TabloFacteursVariables(0).CoordFacVar(3)
            BasGauche = 3 * Math.Sqrt(ZoneInitiale) * 1000
            Gauche = BasGauche * -1
            ZoneInitiale = TabloFacteursVariables(0).CoordFacQLT(NumeroVariableV) / 100
            ZoneInitiale = ZoneInitiale * TabloFacteursVariables(0).CoordFacVar(3)
            Haut = 3 * Math.Sqrt(ZoneInitiale) * 1000
            Droite = Haut * -1
            For Compteur = 1 To ListeFacteursVariables + ListeFactObserv
                ValeurNor = AbsFacteur(Compteur, 1)
                If ValeurNor < Gauche Then ValeurNor = Gauche
                If ValeurNor > BasGauche Then ValeurNor = BasGauche
                AbsFacteur(Compteur, 1) = ValeurNor
                ValeurNor = OrdFacteur(Compteur, 1)
                If ValeurNor < Droite Then ValeurNor = Droite
                If ValeurNor > Haut Then ValeurNor = Haut
                OrdFacteur(Compteur, 1) = ValeurNor
            Next Compteur
        End If
        'Recherche des valeurs max de la projection pour se caler sur ces limites
        AbscHExtreme = 1.0E+99 : AbscBExtreme = -1.0E+99
        ' AbscHExtreme and OrdHExtreme receive the minimum of column 1, and AbscBExtreme and
        ' OrdBExtreme its maximum. The seeds lie far outside any data, so the first point replaces
        ' them.
        Call MinMaxCoordonneesFacteurs(AbsFacteur, ListeFacteursVariables + ListeFactObserv, AbscHExtreme, AbscBExtreme)
        OrdHExtreme = 1.0E+99 : OrdBExtreme = -1.0E+99
        Call MinMaxCoordonneesFacteurs(OrdFacteur, ListeFacteursVariables + ListeFactObserv, OrdHExtreme, OrdBExtreme)
        'Fin de recherche des valeurs extremes de la projection des facteurs
        If Fform1.RadioButton39.Checked = True Then ' valeurs des variables
            ' For ACP the frame is widened to at least -1000 to 1000 on both axes. A
            ' variables-only ACP plot uses exactly that frame, so points beyond it fall outside
            ' the picture.
            If TypeAnalyseDesDonnees = "ACP" Then
                AbscHExtreme = -1000
                OrdHExtreme = -1000
                AbscBExtreme = 1000
                OrdBExtreme = 1000
            End If
        End If

        If TypeAnalyseDesDonnees = "ACP" Then
            AbscHExtreme = Math.Min(-1000, AbscHExtreme)
            OrdHExtreme = Math.Min(-1000, OrdHExtreme)
            AbscBExtreme = Math.Max(1000, AbscBExtreme)
            OrdBExtreme = Math.Max(1000, OrdBExtreme)
        End If
        ' Each bound is multiplied by 1.05, which widens the frame outward when the minimum is
        ' negative and the maximum positive. Example: -2000 and 1500 become -2100 and 1575.
        AbscHExtreme = AbscHExtreme * 1.05
        OrdHExtreme = OrdHExtreme * 1.05
        AbscBExtreme = AbscBExtreme * 1.05
        OrdBExtreme = OrdBExtreme * 1.05
        ' EchOrdH is pixels per unit, taken from the height, and the width is set from the same
        ' scale so both axes share it. Example: a 500-pixel height and a vertical range of 2100
        ' give 0.238; a horizontal range of 4200 then asks for a width of 1000 pixels.
        larg = AbscBExtreme - AbscHExtreme
        hauteurCourante = OrdBExtreme - OrdHExtreme 'hauteur de la zone
        EchOrdH = (Fform1.PictureBox17.Height) / hauteurCourante
        Fform1.PictureBox17.Width = larg * EchOrdH
        'EchOrdH car la largeur ne peut excéder la hauteur
        i0 = CDbl(Fform1.PictureBox17.Width) / CDbl(Fform1.GroupBox24.Width)
        ' Continuing that example in a GroupBox24 800 pixels wide: i0 = 1.25, so the scale becomes
        ' 0.238 / 1.25 − 0.00714 ≈ 0.183 and the width about 770 pixels. PictureBox17 keeps its
        ' height, and the drawing uses less of it.
        If i0 > 0.95 Then 'Si la largeur du PictureBox17 occupe 95% de la zone,
            'on la réduit à 95% et sa hauteur est diminuée dans le même rapport.
            EchOrdH = EchOrdH / i0 - EchOrdH * 0.03
            Fform1.PictureBox17.Width = larg * EchOrdH
        End If
        ' Centres PictureBox17 horizontally in GroupBox24.
        Fform1.PictureBox17.Left = (Fform1.GroupBox24.Width - Fform1.PictureBox17.Width) / 2
        Dim BmpFacteur As System.Drawing.Bitmap
        Dim GBmpFacteur As System.Drawing.Graphics
        Dim MFFacteur As System.Drawing.Imaging.Metafile
        Dim ClCourant As System.Drawing.Color
        Dim StCourant As String
        Dim StyloFacteur As Pen
        Dim FsolidFacteur As Brush
        Dim X1, Y1, X2, Y2, CentreX, CentreY As Long

        Dim NomStats() As String
        Dim ValStats() As Double
        Dim nvalstatstrto, nCouleurClass, NumCaractere As Long
        Dim CodeChiffre As Long
        Dim VALSTRback, CoulValStat, NomVariableColoriage, LetterCode As String
        Dim IndiceModalite As Long
        Dim FontIdentifiant As Font
        Dim FontIden As Font
        Dim BrushIdentifiant As Object 'Au cas ou il y ait des identifiants a afficher
        Dim TailleTexte As SizeF
        Dim CadreFourmi As Rectangle
        Dim LargeurTexteBis As Long
        Dim UnFormat As StringFormat
        Dim AbscisseImage, OrdonneeImage As Double
        'Definition de l'ecran d'affichage de la carte filaire
        BmpFacteur = Nothing
        GBmpFacteur = Nothing
        MFFacteur = Nothing
        ' On screen the drawing colour is white. When EnregistrementGraphique is set,
        ' RadioButton50 chooses white and otherwise black. RadioButton50 also fills the frame
        ' black further down.
        If EnregistrementGraphique = False Then 'affichage du graphique à l'écran
            ClCourant = Color.White
            StyloFacteur = Pens.White
            FsolidFacteur = Brushes.White
        Else
            If Fform1.RadioButton50.Checked = True Then
                ClCourant = Color.White
                StyloFacteur = Pens.White
                FsolidFacteur = Brushes.White
            Else
                ClCourant = Color.Black
                StyloFacteur = Pens.Black
                FsolidFacteur = Brushes.Black
            End If
        End If
        StCourant = ""
        ' Only "MetaFile" passes a file name to DefinirEspaceGraphiqueMultiv. "Ecran" and any
        ' other value draw to the bitmap and ignore RepertoireSortie.
        Select Case TypeAffichage
            Case "MetaFile", "Ecran"
                If TypeAffichage = "MetaFile" Then
                    StCourant = RepertoireSortie
                Else
                    StCourant = ""
                End If
        End Select
        Call DefinirEspaceGraphiqueMultiv(BmpFacteur, GBmpFacteur, MFFacteur, StCourant)
        Fform1.PictureBox17.Show()
        GBmpFacteur.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Dim r1 As New Rectangle 'rem -obligatoire pour définit une zone de tracé
        r1.X = 0 : r1.Y = 0 : r1.Width = Fform1.PictureBox17.Width : r1.Height = Fform1.PictureBox17.Height
        GBmpFacteur.DrawRectangle(System.Drawing.Pens.Black, r1)
        If Fform1.RadioButton50.Checked = True Then GBmpFacteur.FillRectangle(Brushes.Black, r1)
        'Lignes pour flèches terminales sur axes
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        myPath.AddLine(0, 0, -7, -7)
        myPath.AddLine(0, 0, 7, -7)
        Dim myCap As New System.Drawing.Drawing2D.CustomLineCap(Nothing, myPath)
        Dim CapGauche As New System.Drawing.Drawing2D.CustomLineCap(Nothing, myPath)
        Dim Fp1 As Pen = New Pen(ClCourant)
        Fp1.Width = 1.0
        Fp1.CustomEndCap = myCap
        Dim Fp2 As Pen = New Pen(ClCourant)
        Fp2.Width = 1.0
        Fp2.CustomStartCap = CapGauche

        'Tracé axe abscisse
        Absc = -AbscHExtreme
        ' The origin lies at minus the minimum times the scale on each axis, since pixel = (value
        ' − minimum) × EchOrdH. Example: a minimum of -2100 at 0.2 pixels per unit puts the
        ' horizontal axis at y = 420.
        Ord = -OrdHExtreme
        X1 = 0 : X2 = Fform1.PictureBox17.Width
        Y1 = CInt(Ord * EchOrdH) : Y2 = Y1
        GBmpFacteur.DrawLine(StyloFacteur, X1, Y1, X2, Y2)
        GBmpFacteur.DrawLine(Fp1, X2 - 1, Y1, X2, Y2)
        ' Ticks are tried every 100 units from -10000 to 10000 and drawn only inside the frame.
        ' Each quotient is compared with its Int: a multiple of 1000 gets a 6-pixel tick, a
        ' multiple of 500 that is not a multiple of 1000 gets 3 pixels, and any other hundred gets
        ' 1 pixel. Example: 2000 gives 6, 1500 gives 3, 300 gives 1.
        Compteur = -10000
        Do Until Compteur > 10000
            If Compteur >= AbscHExtreme And Compteur <= AbscBExtreme Then
                ZoneInitiale = Compteur : ZoneMoins10 = 0
                ZoneInitiale = ZoneInitiale - AbscHExtreme
                ZoneMoins10 = ZoneMoins10 - OrdHExtreme
                ZoneInitiale = ZoneInitiale * EchOrdH : ZoneMoins10 = ZoneMoins10 * EchOrdH
                EchabscC = Compteur / 500 'graduation intermediaire
                EchabscD = Compteur
                EchabscD = Int(EchabscD / 500) 'graduation moyenne
                EchOrdB = Compteur
                EchOrdB = EchOrdB / 1000 'grande graduation
                EchOrdA = Compteur
                EchOrdA = Int(EchOrdA / 1000) 'intervalle d'evaluation de la grande graduation
                If EchabscC = EchabscD Then
                    If EchOrdB = EchOrdA Then
                        GBmpFacteur.DrawLine(StyloFacteur, CSng(ZoneInitiale), CSng(ZoneMoins10), CSng(ZoneInitiale), CSng(ZoneMoins10 - 6))
                    Else
                        GBmpFacteur.DrawLine(StyloFacteur, CSng(ZoneInitiale), CSng(ZoneMoins10), CSng(ZoneInitiale), CSng(ZoneMoins10 - 3))
                    End If
                Else
                    GBmpFacteur.DrawLine(StyloFacteur, CSng(ZoneInitiale), CSng(ZoneMoins10), CSng(ZoneInitiale), CSng(ZoneMoins10 - 1))
                End If
            End If
            Compteur = Compteur + 100
        Loop
        FontIdentifiant = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
        BrushIdentifiant = New SolidBrush(ClCourant)
        TailleTexte = New SizeF
        TailleTexte = GBmpFacteur.MeasureString(Fform1.ListBox6.SelectedItem, FontIdentifiant, LargeurTexte)
        LargeurTexteBis = CLng(TailleTexte.Width)
        ' The horizontal factor's name is drawn as vertical text just left of the arrowhead. Its
        ' measured length raises its start so the text ends 8 pixels above the axis.
        UnFormat = New StringFormat(StringFormatFlags.DirectionVertical)
        GBmpFacteur.DrawString(Fform1.ListBox6.SelectedItem, FontIdentifiant, BrushIdentifiant, X2 - 15, Y2 - LargeurTexteBis - 8, UnFormat)
        'Tracé axe ordonnée
        X1 = CInt(Absc * EchOrdH)
        X2 = X1
        Y1 = 0 : Y2 = Fform1.PictureBox17.Height
        GBmpFacteur.DrawLine(StyloFacteur, X1, Y1, X2, Y2)
        GBmpFacteur.DrawLine(Fp2, X1, Y1, X2, Y1 + 1)
        GBmpFacteur.DrawString(Fform1.ListBox7.SelectedItem, FontIdentifiant, BrushIdentifiant, X2 + 8, Y1 + 1)
        ' The same tick rule runs along the ordinate from -100000 to 100000, with ticks pointing
        ' right from the axis. Because ordinates are stored negated, the tick at c stands for the
        ' value -c, and the symmetric pattern looks the same.
        Compteur = -100000
        Do Until Compteur > 100000
            If Compteur >= OrdHExtreme And Compteur <= OrdBExtreme Then
                Gauche = 0 : ZoneInitiale = Compteur
                Gauche = Gauche - AbscHExtreme
                ZoneInitiale = ZoneInitiale - OrdHExtreme
                Gauche = Gauche * EchOrdH
                ZoneInitiale = ZoneInitiale * EchOrdH
                EchabscC = Compteur / 500 'graduation intermediaire
                EchabscD = Compteur
                EchabscD = Int(EchabscD / 500) 'graduation moyenne
                EchOrdB = Compteur
                EchOrdB = EchOrdB / 1000 'grande graduation
                EchOrdA = Compteur
                EchOrdA = Int(EchOrdA / 1000) 'intervalle d'evaluation de la grande graduation
                If EchabscC = EchabscD Then
                    If EchOrdB = EchOrdA Then
                        GBmpFacteur.DrawLine(StyloFacteur, CSng(Gauche), CSng(ZoneInitiale), CSng(Gauche + 6), CSng(ZoneInitiale))
                    Else
                        GBmpFacteur.DrawLine(StyloFacteur, CSng(Gauche), CSng(ZoneInitiale), CSng(Gauche + 3), CSng(ZoneInitiale))
                    End If
                Else
                    GBmpFacteur.DrawLine(StyloFacteur, CSng(Gauche), CSng(ZoneInitiale), CSng(Gauche + 1), CSng(ZoneInitiale))
                End If
            End If
            Compteur = Compteur + 100
        Loop
        CadreFourmi = New Rectangle
        ' For ACP a circle of radius 1000 units is drawn around the origin, matching the ±1000
        ' that the frame always includes for ACP. Example: at 0.2 pixels per unit it is 400 pixels
        ' across.
        If TypeAnalyseDesDonnees = "ACP" Then
            CentreX = CInt(Absc * EchOrdH)
            CentreY = CInt(Ord * EchOrdH)
            CadreFourmi.Width = CInt(2000 * EchOrdH)
            CadreFourmi.Height = CInt(2000 * EchOrdH)
            CadreFourmi.X = CInt(CentreX - CadreFourmi.Width / 2)
            CadreFourmi.Y = CInt(CentreY - CadreFourmi.Height / 2)
            GBmpFacteur.DrawEllipse(StyloFacteur, CadreFourmi)
        End If
        FontIden = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
        ' Index 0 of ListBox8 is the R334 entry. When another entry is chosen, the distinct values
        ' of that column over all TabloStat rows, skipping StringManquant, are gathered into the
        ' shared Modalites array from index 1, in order of first appearance.
        If Fform1.ListBox8.SelectedIndex > 0 Then
            nModalites = 0
            ReDim Modalites(0)
            ReDim NomStats(0)
            nPolygones = UBound(TabloStat)
            nvalstatstrto = 0
            ReDim Preserve NomStats(nPolygones)
            For Compteur = 1 To nPolygones
                VALSTRback = TabloStat(Compteur).ValeurStat(RangVariablesColoriageGraphiqueFacteurs(Fform1.ListBox8.SelectedIndex))
                If VALSTRback <> StringManquant Then
                    nvalstatstrto = nvalstatstrto + 1
                    NomStats(nvalstatstrto) = VALSTRback
                End If
            Next Compteur
            'recuperer le nombre de modalités
            nModalites = 0
            For Compteur = 1 To nvalstatstrto
                NomVariableColoriage = NomStats(Compteur)
                'recherche si doublon
                For nCouleurClass = 1 To nModalites
                    If Modalites(nCouleurClass) = NomVariableColoriage Then GoTo 5678
                Next nCouleurClass
                nModalites = nModalites + 1
                ReDim Preserve Modalites(nModalites)
                Modalites(nModalites) = NomVariableColoriage
5678:       Next Compteur
            ' More than 138 distinct values stops the drawing after a warning and resets ListBox8
            ' to its first entry. Nothing is assigned to PictureBox17 in that case.
            If nModalites > 138 Then
                Identifiant = ""
                Identifiant = RechercheResource("R416") & vbCrLf & " « " + Fform1.ListBox8.SelectedItem + " » " + RechercheResource("R321") + Str(nModalites) + " " + RechercheResource("R322") + vbCrLf + RechercheResource("R323") + vbCrLf & vbCrLf + RechercheResource("R324")
                MsgBox(Identifiant, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Fform1.ListBox8.SetSelected(0, True)
                Exit Sub
            End If
            'classement des modalités par ordre alpha ou numerique
            CodeChiffre = 0
            ' Values sort numerically only if every character of every value is a digit, E, +, -,
            ' period or comma; one other character anywhere switches to string order. Array.Sort,
            ' with Modalites as items and the range starting at 1, reorders Modalites along with
            ' its keys and leaves index 0 alone. Example: 10, 9, 2 sort as 2, 9, 10, but adding A
            ' gives 10, 2, 9, A.
            For Compteur = 1 To nModalites
                VALSTRback = Modalites(Compteur)
                For NumCaractere = 1 To Len(VALSTRback)
                    LetterCode = Mid(VALSTRback, NumCaractere, 1)
                    Select Case LetterCode
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                        Case Else
                            CodeChiffre = CodeChiffre + 1
                    End Select
                Next NumCaractere
            Next Compteur
            ReDim ValStats(nModalites) : ReDim NomStats(nModalites)
            For Compteur = 1 To nModalites
                VALSTRback = Modalites(Compteur)
                Select Case CodeChiffre
                    Case 0
                        ValStats(Compteur) = Val(VALSTRback)
                    Case Is > 0
                        NomStats(Compteur) = VALSTRback
                End Select
            Next Compteur
            Select Case CodeChiffre
                Case 0
                    Array.Sort(ValStats, Modalites, 1, CInt(nModalites))
                Case Is > 0
                    Array.Sort(NomStats, Modalites, 1, CInt(nModalites))
            End Select
        End If
        'Tracé des points pour chaque observation
        BrushIdentifiant = New SolidBrush(ClCourant)
        ' Observations are drawn as filled squares, NumericUpDown14 pixels wide, centred on pixel
        ' = (value − minimum) × EchOrdH. The sum of the two column-2 values is compared with
        ' NumericUpDown15. At or above it, the square is cyan (or the modality colour) and may be
        ' labelled. Below it, the square takes the drawing colour and gets no label.
        If ObservSup > 0 Then
            For Compteur = ObsEncours To ObservSup
                AbscisseImage = AbsFacteur(Compteur, 1)
                OrdonneeImage = OrdFacteur(Compteur, 1)
                AbscisseImage = AbscisseImage - AbscHExtreme
                OrdonneeImage = OrdonneeImage - OrdHExtreme
                AbscisseImage = AbscisseImage * EchOrdH
                OrdonneeImage = OrdonneeImage * EchOrdH
                CadreFourmi.Width = Convert.ToInt32(Fform1.NumericUpDown14.Value)
                CadreFourmi.Height = Convert.ToInt32(Fform1.NumericUpDown14.Value)
                CadreFourmi.X = CInt(AbscisseImage - CadreFourmi.Width / 2)
                CadreFourmi.Y = CInt(OrdonneeImage - CadreFourmi.Height / 2)
                If Fform1.ListBox8.SelectedIndex <= 0 Then
                    'transparence conditionnelle au choix de l'utilisateur
                    If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                        GBmpFacteur.FillRectangle(Brushes.Cyan, CadreFourmi)
                    Else
                        GBmpFacteur.FillRectangle(FsolidFacteur, CadreFourmi)
                    End If
                    ' A label starts 3 pixels right of the point and moves to the point's left
                    ' when it would cross the right edge of PictureBox17.
                    If Fform1.CheckBox23.Checked = True Then
                        Identifiant = RTrim(IdenFacteur(Compteur))
                        TailleTexte = GBmpFacteur.MeasureString(Identifiant, FontIden, LargeurTexte)
                        LargeurTexteBis = CLng(TailleTexte.Width)
                        AbscisseImage = AbscisseImage + 3
                        If AbscisseImage + LargeurTexteBis > Fform1.PictureBox17.Width Then
                            AbscisseImage = AbscisseImage - 3 - LargeurTexteBis
                        End If
                        If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                            GBmpFacteur.DrawString(Identifiant, FontIden, Brushes.Cyan, AbscisseImage, OrdonneeImage - 5)
                        End If
                    End If
                Else 'cas ou il y a une variable de coloriage
                    ' The observation's identifier is compared with every TabloStat row. Values
                    ' 000 to 030 are used directly as a palette index through Val, so 007 gives 7.
                    ' Any other value uses its position in the sorted Modalites, and a value not
                    ' found there leaves the point undrawn.
                    NomVariableColoriage = IdenFacteur(Compteur)
                    For nCouleurClass = 1 To nPolygones
                        CoulValStat = "000"
                        With TabloStat(nCouleurClass)
                            If .Iden = NomVariableColoriage Then
                                VALSTRback = .ValeurStat(RangVariablesColoriageGraphiqueFacteurs(Fform1.ListBox8.SelectedIndex))
                                Select Case VALSTRback
                                    Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009"
                                        CoulValStat = GAMMES_COULEURS.NomCouleurModalitesDansListe(Val(VALSTRback))
                                    Case "010", "011", "012", "013", "014", "015", "016", "017", "018", "019"
                                        CoulValStat = GAMMES_COULEURS.NomCouleurModalitesDansListe(Val(VALSTRback))
                                    Case "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"
                                        CoulValStat = GAMMES_COULEURS.NomCouleurModalitesDansListe(Val(VALSTRback))
                                    Case Else
                                        IndiceModalite = -1
                                        For NumCaractere = 0 To nModalites
                                            If Modalites(NumCaractere) = VALSTRback Then
                                                IndiceModalite = NumCaractere : Exit For
                                            End If
                                        Next NumCaractere
                                        If IndiceModalite = -1 Then
                                            CoulValStat = StringManquant
                                        Else
                                            CoulValStat = GAMMES_COULEURS.NomCouleurModalitesDansListe(IndiceModalite)
                                        End If
                                End Select
                                If CoulValStat <> StringManquant Then
                                    ' Only the part of the palette entry before its first
                                    ' underscore is passed to Color.FromName, and the shared brush
                                    ' is recoloured for this point.
                                    CoulValStat = Mid(CoulValStat, 1, InStr(1, CoulValStat, "_") - 1)
                                    BrushIdentifiant.color = Color.FromName(CoulValStat)
                                    If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                                        GBmpFacteur.FillRectangle(BrushIdentifiant, CadreFourmi)
                                    Else
                                        GBmpFacteur.FillRectangle(FsolidFacteur, CadreFourmi)
                                    End If
                                    If Fform1.CheckBox23.Checked = True Then
                                        Identifiant = RTrim(IdenFacteur(Compteur))
                                        TailleTexte = GBmpFacteur.MeasureString(Identifiant, FontIden, LargeurTexte)
                                        LargeurTexteBis = CLng(TailleTexte.Width)
                                        AbscisseImage = AbscisseImage + 3
                                        If AbscisseImage + LargeurTexteBis > Fform1.PictureBox17.Width Then
                                            AbscisseImage = AbscisseImage - 3 - LargeurTexteBis
                                        End If
                                        If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                                            GBmpFacteur.DrawString(Identifiant, FontIden, BrushIdentifiant, AbscisseImage, OrdonneeImage - 5)
                                        End If

                                    End If

                                End If
                            End If
                        End With
                    Next nCouleurClass
                End If
                ' Stores the final AbscisseImage, which includes any label offset applied above,
                ' for the hit test in ClicSurGraphiqueFacteur.
                AbsFacteur(Compteur, 3) = AbscisseImage
                OrdFacteur(Compteur, 3) = OrdonneeImage
            Next Compteur
        End If
        ' Variables are outlined in OrangeRed with squares two pixels wider than observations,
        ' whatever their column-2 sum; the sum only decides whether a label is drawn. Their pixel
        ' position is stored before any label offset.
        If VarSup > 0 Then
            For Compteur = VariableEncours To VarSup
                AbscisseImage = AbsFacteur(Compteur, 1)
                OrdonneeImage = OrdFacteur(Compteur, 1)
                AbscisseImage = AbscisseImage - AbscHExtreme
                OrdonneeImage = OrdonneeImage - OrdHExtreme
                AbscisseImage = AbscisseImage * EchOrdH
                OrdonneeImage = OrdonneeImage * EchOrdH
                CadreFourmi.Width = Convert.ToInt32(Fform1.NumericUpDown14.Value + 2)
                CadreFourmi.Height = Convert.ToInt32(Fform1.NumericUpDown14.Value + 2)
                CadreFourmi.X = CInt(AbscisseImage - CadreFourmi.Width / 2)
                CadreFourmi.Y = CInt(OrdonneeImage - CadreFourmi.Height / 2)

                If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                    GBmpFacteur.DrawRectangle(Pens.OrangeRed, CadreFourmi)
                Else
                    GBmpFacteur.DrawRectangle(Pens.OrangeRed, CadreFourmi)
                End If


                AbsFacteur(Compteur, 3) = AbscisseImage
                OrdFacteur(Compteur, 3) = OrdonneeImage
                If Fform1.CheckBox23.Checked = True Then
                    Identifiant = RTrim(IdenFacteur(Compteur))
                    TailleTexte = GBmpFacteur.MeasureString(Identifiant, FontIden, LargeurTexte)
                    LargeurTexteBis = CLng(TailleTexte.Width)
                    AbscisseImage = AbscisseImage + 3
                    If AbscisseImage + LargeurTexteBis > Fform1.PictureBox17.Width Then
                        AbscisseImage = AbscisseImage - 3 - LargeurTexteBis
                    End If

                    If AbsFacteur(Compteur, 2) + OrdFacteur(Compteur, 2) >= Convert.ToDouble(Fform1.NumericUpDown15.Value) Then
                        GBmpFacteur.DrawString(Identifiant, FontIden, Brushes.OrangeRed, AbscisseImage, OrdonneeImage - 5)
                    End If

                End If
            Next Compteur
        End If

        Dim FongCom As Font
        Dim LegendeX, LegendeY As Long

        ' The legend names the colouring variable and is right-aligned 10 pixels from the right
        ' edge, 12 pixels above the bottom.
        If Fform1.ListBox8.SelectedIndex > 0 Then
            FongCom = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Pixel)
            Identifiant = "Les couleurs des points correspondent aux modalités de la variable " + Fform1.ListBox8.SelectedItem
            TailleTexte = GBmpFacteur.MeasureString(Identifiant, FongCom, LargeurTexte)
            LegendeX = CLng(Fform1.PictureBox17.Width - TailleTexte.Width - 10) : LegendeY = Fform1.PictureBox17.Height - 12
            GBmpFacteur.DrawString(Identifiant, FongCom, FsolidFacteur, LegendeX, LegendeY)

        End If


        ' In metafile mode the drawing went into MFFacteur, so the bitmap assigned here is the
        ' blank one made by DefinirEspaceGraphiqueMultiv. RepertoireSortie redraws the screen view
        ' after its exports.
        Fform1.PictureBox17.Image = BmpFacteur
        If TypeAffichage = "MetaFile" Then
            If StCourant <> "" Then
                ' Disposing its Graphics writes the metafile, then disposing it releases StCourant.
                GBmpFacteur.Dispose()
                MFFacteur.Dispose()
            End If
        End If
        Fform1.CheckBox23.Show()
        Fform1.Panel40.Show()
    End Sub

    ''' <summary>
    ''' Widens the ByRef Minimum and Maximum with column 1 of rows 1 to nValeurs. With nValeurs = 0
    ''' they keep the values they came in with.
    ''' </summary>
    Private Sub MinMaxCoordonneesFacteurs(ByVal Tableau(,) As Double, ByVal nValeurs As Long, ByRef Minimum As Double, ByRef Maximum As Double)
        Dim i As Long

        For i = 1 To nValeurs
            Minimum = Math.Min(Tableau(i, 1), Minimum)
            Maximum = Math.Max(Tableau(i, 1), Maximum)
        Next i
    End Sub
    ''' <summary>
    ''' Lays out the ACP or AFC result screen over the whole form. It fills ListBox6 and ListBox7
    ''' with one entry per factor and ListBox8 with the nominal variables usable as colours. It then
    ''' preselects factor 1 against factor 2 in the observations view.
    ''' </summary>
    Public Sub AfficherSortieAcpAfc()
        Dim IndexFac As Long
        Dim posy As String
        Dim l As Double
        Dim k As Long
        Fform1.GroupBox24.Hide()
        Fform1.Panel38.Hide()
        Fform1.Panel40.Hide()
        Fform1.GroupBox24.Width = Fform1.Width
        Fform1.GroupBox24.Height = Fform1.Height - 60
        Fform1.GroupBox24.Top = 0 : Fform1.GroupBox24.Left = 0
        Fform1.RichTextBox1.Width = Fform1.GroupBox24.Width - 18
        Fform1.RichTextBox1.Height = Fform1.GroupBox24.Height * 0.4
        Fform1.RichTextBox1.Left = 2
        Fform1.Button13.Top = Fform1.GroupBox24.Height - 50
        Fform1.Button13.Left = Fform1.RichTextBox1.Left
        Fform1.Button66.Top = Fform1.Button13.Top
        Fform1.Button66.Left = Fform1.Button13.Right + 2
        Fform1.Button67.Top = Fform1.Button13.Top
        Fform1.Button67.Left = Fform1.Button66.Right + 2
        ' k centres the three buttons, taking 294 as the width of the row. Button13 and Button67
        ' are then pushed 60 pixels further out on each side. Example: a group 1000 pixels wide
        ' gives k = 353.
        k = (Fform1.GroupBox24.Width - 294) / 2
        Fform1.Button13.Left = Fform1.Button13.Left + k - 60
        Fform1.Button66.Left = Fform1.Button66.Left + k
        Fform1.Button67.Left = Fform1.Button67.Left + k + 60
        ' RadioButton49 and RadioButton50 sit in GroupeRadiosMultiv3, placed under Button66.
        Fform1.GroupeRadiosMultiv3.SetBounds(Fform1.Button66.Left - 40, Fform1.Button13.Top + Fform1.RadioButton13.Height + 2, Fform1.Button66.Width + 80, Fform1.RadioButton49.Height)
        Fform1.RadioButton50.Top = 0
        Fform1.RadioButton50.Left = 0
        Fform1.RadioButton49.Top = 0
        Fform1.RadioButton49.Left = Fform1.GroupeRadiosMultiv3.Width - Fform1.RadioButton49.Width
        ' Panel37 sits 5 pixels above the button row and is centred on the form, or placed at the
        ' left edge when it is wider than the form.
        Fform1.Panel37.Top = Fform1.Button13.Top - 5 - Fform1.Panel37.Height
        k = (Fform1.Width - Fform1.Panel37.Width) / 2
        If k > 0 Then
            Fform1.Panel37.Left = k
        Else
            Fform1.Panel37.Left = 0
        End If

        Fform1.ListBox6.Items.Clear()
        Fform1.ListBox7.Items.Clear()
        ' The factor count is header CoordFacVar(2), and each label shows the header CoordFacQLT
        ' percentage rounded to 2 decimals. Mid(..., 2) drops the leading space that Str gives
        ' non-negative numbers. Example: factor 2 at 13.456 reads CP2 [13.46%] for ACP and FAC2
        ' [13.46%] for AFC; other types get empty entries.
        For IndexFac = 1 To CInt(TabloFacteursVariables(0).CoordFacVar(2))
            posy = ""
            l = TabloFacteursVariables(0).CoordFacQLT(IndexFac)
            Select Case TypeAnalyseDesDonnees
                Case "ACP" : posy = "CP" & Mid(Str(IndexFac), 2) & " ["
                    posy = posy & Mid(Str(Math.Round(l, 2)), 2) & "%]"
                Case "AFC" : posy = "FAC" & Mid(Str(IndexFac), 2) & " ["
                    posy = posy & Mid(Str(Math.Round(l, 2)), 2) & "%]"
            End Select
            Fform1.ListBox6.Items.Add(posy)
            Fform1.ListBox7.Items.Add(posy)
        Next IndexFac

        'Chargement des variables de type nominal supplementaires dans le cadre
        'facteurs
        Dim ValeurNomi As Long
        Dim TexteEntier, TexteStat As String
        ' Index 0 of ListBox8 is the R334 entry, meaning no colouring. TypeNominal columns follow
        ' from index 1, each mapped to its TabloStat column through
        ' RangVariablesColoriageGraphiqueFacteurs at the same index. GraphiqueFacteurs and
        ' ClicSurGraphiqueFacteur both read this mapping.
        ValeurNomi = 0
        Fform1.ListBox8.Items.Clear()
        TexteEntier = "" : TexteEntier = RechercheResource("R334")
        Fform1.ListBox8.Items.Add(TexteEntier)
        For IndexFac = 1 To NumVarStat
            TexteStat = "" : TexteStat = TypeStat(IndexFac)
            If TexteStat = "TypeNominal" Then
                Fform1.ListBox8.Items.Add(NomVarStatSansType(IndexFac))
                ValeurNomi = ValeurNomi + 1
                ReDim Preserve RangVariablesColoriageGraphiqueFacteurs(ValeurNomi)
                RangVariablesColoriageGraphiqueFacteurs(ValeurNomi) = IndexFac
            End If
        Next IndexFac
        If Fform1.ListBox8.Items.Count <= 1 Then
            Fform1.ListBox8.Hide()
            Fform1.Label63.Hide()
        Else
            Fform1.ListBox8.Show()
            Fform1.Label63.Show()
        End If
        ' PictureBox17 fills the space between RichTextBox1 and Panel37. GraphiqueFacteurs later
        ' changes its width to fit the factor ranges.
        If Fform1.PictureBox17.Image IsNot Nothing Then Fform1.PictureBox17.Image = Nothing
        Fform1.PictureBox17.Top = Fform1.RichTextBox1.Bottom + 5
        Fform1.PictureBox17.Height = Fform1.Panel37.Top - 5 - (Fform1.RichTextBox1.Bottom + 5)
        Fform1.PictureBox17.Width = Fform1.RichTextBox1.Width
        Fform1.PictureBox17.Left = 2
        Fform1.CheckBox24.Checked = False
        Fform1.RichTextBox1.Show()
        Fform1.Panel37.Show()
        Fform1.Panel41.Hide()
        Fform1.PictureBox17.Show()
        Fform1.GroupBox24.Show()
        Fform1.PictureBox3.Hide()
        Fform1.Panel36.Hide()
        Fform1.Panel34.Hide()
        Fform1.Button11.Hide() 'boutton "PAS PERSONNALISES"
        Fform1.CheckBox20.Hide()
        Fform1.Button1.Enabled = False
        ' Factor 1 goes to the horizontal list and factor 2 to the vertical one. With a single
        ' factor, ListBox7 stays unselected and GraphiqueFacteurs draws nothing.
        If Fform1.ListBox6.Items.Count > 0 Then Fform1.ListBox6.SetSelected(0, True)
        If Fform1.ListBox7.Items.Count > 1 Then Fform1.ListBox7.SetSelected(1, True)
        Fform1.RadioButton40.Checked = True
    End Sub
    ''' <summary>
    ''' Finds the first point, in slot order, whose stored pixel position is within 3 pixels of the
    ''' click on both axes, and shows its description in Label62 beside it. In the combined view,
    ''' variables occupy the first slots and so win over an observation at the same spot. A click
    ''' away from every point hides the label and resets the form's title text.
    ''' </summary>
    Public Sub ClicSurGraphiqueFacteur(ByVal PointClic As PointF)
        Dim ValeurBool, ValeurVar As Long
        Dim ValeurString, ValeurTexte, NomVariableColoriage, ValeurChaine, ValeurCouleur As String
        Dim ValeurDouble As Double
        ' The slot count resized by the last GraphiqueFacteurs call.
        ValeurBool = UBound(IdenFacteur)
        Dim i, TailleMarge As Long
        nPolygones = UBound(TabloStat)
        TailleMarge = 3
        For i = 1 To ValeurBool
            If PointClic.X - TailleMarge <= AbsFacteur(i, 3) And _
                PointClic.X + TailleMarge >= AbsFacteur(i, 3) And _
                PointClic.Y - TailleMarge <= OrdFacteur(i, 3) And _
                PointClic.Y + TailleMarge >= OrdFacteur(i, 3) Then
                'ici on ajoute les facteurs
                ValeurString = RTrim(IdenFacteur(i))
                ' The text holds the identifier, the name if there is one, the rounded sum of the
                ' two column-2 values, and both coordinates, with the ordinate negated back to its
                ' factor value. Example: stored values 250.4 and -120.6 read [CP1 = 250] [CP2 =
                ' 121] for ACP.
                ValeurTexte = ValeurString
                If NomFacteurs(i) <> "" Then ValeurTexte = ValeurTexte & " " & RTrim(NomFacteurs(i))
                ValeurDouble = AbsFacteur(i, 2) + OrdFacteur(i, 2)
                ValeurTexte = ValeurTexte & " [QLT =" & Str(Math.Round(ValeurDouble, 0)) & "]" & vbCrLf
                ValeurChaine = "" : NomVariableColoriage = ""
                If TypeAnalyseDesDonnees = "ACP" Then
                    ValeurChaine = "CP" & Mid(Str(Fform1.ListBox6.SelectedIndex + 1), 2)
                    NomVariableColoriage = "CP" & Mid(Str(Fform1.ListBox7.SelectedIndex + 1), 2)
                End If
                If TypeAnalyseDesDonnees = "AFC" Then
                    ValeurChaine = "FAC" & Mid(Str(Fform1.ListBox6.SelectedIndex + 1), 2)
                    NomVariableColoriage = "FAC" & Mid(Str(Fform1.ListBox7.SelectedIndex + 1), 2)
                End If
                ValeurChaine = RTrim(ValeurChaine)
                NomVariableColoriage = RTrim(NomVariableColoriage)
                ' Str puts a space only before non-negative numbers, so both branches read "= 5" or "=
                ' -5".
                If Math.Round(AbsFacteur(i, 1)) >= 0 Then
                    ValeurTexte = ValeurTexte & "[" & ValeurChaine & " =" & Str(Math.Round(AbsFacteur(i, 1), 0)) & "]"
                Else
                    ValeurTexte = ValeurTexte & "[" & ValeurChaine & " = " & Str(Math.Round(AbsFacteur(i, 1), 0)) & "]"
                End If
                ValeurDouble = OrdFacteur(i, 1) * -1
                If Math.Round(ValeurDouble) >= 0 Then
                    ValeurTexte = ValeurTexte & " " & "[" & NomVariableColoriage & " =" & Str(Math.Round(ValeurDouble, 0)) & "]"
                Else
                    ValeurTexte = ValeurTexte & " " & "[" & NomVariableColoriage & " = " & Str(Math.Round(ValeurDouble, 0)) & "]"
                End If
                ' With a colouring variable chosen, the first TabloStat row with the same
                ' identifier whose value is neither empty nor StringManquant adds that value on a
                ' third line.
                If Fform1.ListBox8.SelectedIndex > 0 Then
                    For ValeurVar = 1 To nPolygones
                        With TabloStat(ValeurVar)
                            If .Iden = ValeurString Then
                                ValeurCouleur = .ValeurStat(RangVariablesColoriageGraphiqueFacteurs(Fform1.ListBox8.SelectedIndex))
                                Select Case ValeurCouleur
                                    Case StringManquant, ""
                                    Case Else
                                        ValeurTexte = ValeurTexte & vbCrLf & "[Couleur = " & (ValeurCouleur & "]")
                                        Exit For
                                End Select
                            End If
                        End With
                    Next ValeurVar
                End If
                Fform1.Label62.Text = ValeurTexte
                ' Label62 is placed to the left of the point with its top 7 pixels above it,
                ' converted from PictureBox17 coordinates to form coordinates.
                Fform1.Label62.Top = OrdFacteur(i, 3) + Fform1.PictureBox17.Top - 7
                Fform1.Label62.Left = AbsFacteur(i, 3) + Fform1.PictureBox17.Left - Fform1.Label62.Width - 5
                Fform1.Label62.Show()
                Exit Sub
            End If
        Next i
        Fform1.Text = "Rennodex"
        Fform1.Label62.Hide()
    End Sub

    ''' <summary>
    ''' Asks for a folder, saves RichTextBox1 there as plain text, writes every graph of the current
    ''' analysis as a metafile, and redraws the screen view. It returns the folder used, or an empty
    ''' string when the dialog is cancelled. YaEnregistrerMultiv is set at the start and cleared at
    ''' the normal end.
    ''' </summary>
    Function RepertoireSortie() As String
        Dim Tarm As String
        YaEnregistrerMultiv = True
        Dim NomSortieGraph As String = ""
        Dim Enjo As String = RechercheResource("R542")
        Dim Carnesana As String = ""
        Dim NomSortieMult As String = ""
        ' Carnesana names the subfolder and NomSortieMult the text output for each analysis. Both
        ' CAH types share the same pair.
        If TypeAnalyseDesDonnees = "ACP" Then Carnesana = RechercheResource("R543") : NomSortieMult = RechercheResource("R546")
        If TypeAnalyseDesDonnees = "AFC" Then Carnesana = RechercheResource("R544") : NomSortieMult = RechercheResource("R547")
        If TypeAnalyseDesDonnees = "CAHmesures" Then Carnesana = RechercheResource("R545") : NomSortieMult = RechercheResource("R548")
        If TypeAnalyseDesDonnees = "CAHcorrespondances" Then Carnesana = RechercheResource("R545") : NomSortieMult = RechercheResource("R548")
        Dim monFolder As New FolderBrowserDialog
        monFolder.ShowNewFolderButton = True
        monFolder.RootFolder = Environment.SpecialFolder.Desktop
        monFolder.Description = Enjo
        Dim NomRepertoire As String
        If monFolder.ShowDialog() = DialogResult.OK Then
            NomRepertoire = monFolder.SelectedPath
        Else
            NomRepertoire = ""
            MsgBox(RechercheResource("R330"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            GoTo Etiket2
        End If
        ' The subfolder is appended and created unless the chosen path already contains it, so
        ' picking that subfolder again does not nest it a second time.
        If InStr(1, NomRepertoire, "\" & Carnesana) = 0 Then
            NomRepertoire = NomRepertoire & "\" & Carnesana
            If Not System.IO.Directory.Exists(NomRepertoire) Then
                System.IO.Directory.CreateDirectory(NomRepertoire)
            End If
        End If
        Fform1.Refresh()
        ' NomSortieMult is appended to the folder path without adding a separator.
        Tarm = NomRepertoire & NomSortieMult
        Fform1.RichTextBox1.SaveFile(Tarm, RichTextBoxStreamType.PlainText)
        Select Case TypeAnalyseDesDonnees
            Case "CAHmesures", "CAHcorrespondances"
                Dim ValeurReceveur, CompteurCAH As Long
                ' For CAH, the tree and the profiles are exported for every class count from 2 to
                ' 12, 22 files in all, by setting NumericUpDown16 and NClasCah before each pair.
                ' The user's count is kept in ValeurReceveur and restored afterwards. Counts below
                ' 10 get a leading 0 while Str gives larger ones a leading space, so names read "
                ' Arbre 02 classes.emf" and " Arbre 10 classes.emf".
                ValeurReceveur = Fform1.NumericUpDown16.Value
                CompteurCAH = 2
Etiket1:        Fform1.NumericUpDown16.Value = CompteurCAH
                NClasCah = CompteurCAH
                If CompteurCAH < 10 Then
                    Call CAH.TracerArbreCAH("MetaFile", NomRepertoire & "\" & " Arbre 0" & Mid(Str(CompteurCAH), 2) & " classes.emf", False)
                    Call CAH.TracerProfilsCAH("MetaFile", NomRepertoire & "\" & " Profils 0" & Mid(Str(CompteurCAH), 2) & " classes.emf")
                Else
                    Call CAH.TracerArbreCAH("MetaFile", NomRepertoire & "\" & " Arbre" & (Str(CompteurCAH)) & " classes.emf", False)
                    Call CAH.TracerProfilsCAH("MetaFile", NomRepertoire & "\" & " Profils" & (Str(CompteurCAH)) & " classes.emf")
                End If
                CompteurCAH = CompteurCAH + 1
                If CompteurCAH <= 12 Then GoTo Etiket1
                EnregistrementGraphique = False
                Fform1.NumericUpDown16.Value = ValeurReceveur
                NClasCah = ValeurReceveur
                ' The screen view chosen by RadioButton38 or RadioButton37 is then redrawn with
                ' the restored count.
                If Fform1.RadioButton38.Checked = True Then
                    Call CAH.TracerArbreCAH("Ecran", "", False)
                End If
                If Fform1.RadioButton37.Checked = True Then
                    Call CAH.TracerProfilsCAH("Ecran", "")
                End If
            Case "ACP", "AFC"
                Dim nTous_les_pas, NumCol, NumLig As Long
                Dim TypeSortieDesGraphiques As Long
                Dim NomMetaFile, TexteMetaFile As String
                Dim PasEnCours, IndexH, IndexV As Long
                ' For ACP and AFC, the current factor pair and view are saved first. Then every
                ' view (variables, observations, both) is exported for every pair of factors H <
                ' V, giving 3 × n(n−1)/2 files; 4 factors give 18. Checking the radio button and
                ' selecting the list items before each call is how the view and factors reach
                ' GraphiqueFacteurs.
                nTous_les_pas = Fform1.ListBox6.Items.Count
                NumLig = Fform1.ListBox6.SelectedIndex
                NumCol = Fform1.ListBox7.SelectedIndex
                If Fform1.RadioButton39.Checked = True Then TypeSortieDesGraphiques = 1
                If Fform1.RadioButton40.Checked = True Then TypeSortieDesGraphiques = 2
                If Fform1.RadioButton41.Checked = True Then TypeSortieDesGraphiques = 3
                NomMetaFile = "" : TexteMetaFile = ""
                For PasEnCours = 1 To 3
                    Select Case PasEnCours
                        Case 1 : Fform1.RadioButton39.Checked = True : TexteMetaFile = "variables"
                        Case 2 : Fform1.RadioButton40.Checked = True : TexteMetaFile = "observations"
                        Case 3 : Fform1.RadioButton41.Checked = True : TexteMetaFile = "observations et variables"
                    End Select
                    NomMetaFile = NomSortieGraph
                    For IndexH = 0L To nTous_les_pas - 1L
                        Fform1.ListBox6.SetSelected(IndexH, True)
                        For IndexV = IndexH + 1L To nTous_les_pas - 1L
                            Fform1.ListBox7.SetSelected(IndexV, True)
                            ' NomSortieGraph is empty, so names read like "1#3 observations.emf".
                            NomMetaFile = NomSortieGraph & Mid(Str(IndexH + 1), 2) & "#" & NomSortieGraph & Mid(Str(IndexV + 1), 2) & " " & TexteMetaFile & ".emf"
                            NomMetaFile = NomRepertoire & "\" & NomMetaFile
                            Call GraphiqueFacteurs("MetaFile", NomMetaFile)
                        Next IndexV
                    Next IndexH
                Next PasEnCours
                ' Restores the user's pair and view and redraws on screen. The file name passed
                ' with "Ecran" is not used.
                Fform1.ListBox6.SelectedIndex = NumLig
                Fform1.ListBox7.SelectedIndex = NumCol
                Select Case TypeSortieDesGraphiques
                    Case 1 : Fform1.RadioButton39.Checked = True
                    Case 2 : Fform1.RadioButton40.Checked = True
                    Case 3 : Fform1.RadioButton41.Checked = True
                End Select
                EnregistrementGraphique = False
                Call GraphiqueFacteurs("Ecran", NomMetaFile)
        End Select

        YaEnregistrerMultiv = False
Etiket2:
        Return (NomRepertoire)
    End Function
    ''' <summary>
    ''' Replaces each of the CARDJ columns of FIJ, over rows 1 to CARDI, with the ascending ranks of
    ''' its values. Tied values all take the average of the positions they occupy. ErreurTraitement
    ''' is set when a value cannot be found among the sorted ones.
    ''' </summary>
    Private Sub TransformerRangsMultiv(ByRef FIJ(,) As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByRef ErreurTraitement As Boolean, ByVal NomsVariablesSelectionnees() As String)
        '-----------------------------------------------------------------------------------------------------------------------
        'Cette procédure remplace les valeurs initiales par des rangs
        '-----------------------------------------------------------------------------------------------------------------------
        Dim j, i, z, s, t, u, k As Long
        Dim l, c, f, r As Double
        Dim filtre(,) As Double
        Dim nature() As Double
        'Pour chaque variable J de passer la table FIJ dans la table NATURE()
        For j = 1 To CARDJ
            'Passer la variable quantitative J de la table FIJ dans la table NATURE() en vue de son tri
            ReDim nature(CARDI)
            For i = 1 To CARDI
                nature(i) = FIJ(i, j)
            Next i
            'Trier les valeurs de la variable J
            Array.Sort(nature, 1, CInt(CARDI))
            'Passer les valeurs r1 (difference entre i et n)
            'la jeme colonne est reservee au rangs et la j+1eme releguee à l'index
            'relatif aux valeurs non triees de la variable j sous la forme de
            'values(i,j)1 au depart identité de la table values(i,j)0
            ReDim filtre(CARDI, 2)
            ' Column 1 of filtre holds the sorted value and column 2 its 1-based position, which
            ' is the starting rank.
            For i = 1 To CARDI
                l = nature(i)
                filtre(i, 1) = l
                filtre(i, 2) = i
            Next i
            'recherche des doublons
            For i = 2 To CARDI
                c = nature(i)
                f = nature(i - 1)
                ' A run of equal sorted values starting at z adds its positions into l and counts
                ' them in s, then writes l / s to every member and moves i past the run. Example:
                ' sorted 5, 7, 7, 7, 9 puts the 7s at positions 2, 3 and 4, summing to 9 over 3,
                ' so the ranks are 1, 3, 3, 3, 5. A run that reaches the last row, as in 1, 2, 2,
                ' is closed by the t = CARDI test and gives 1, 2.5, 2.5.
                If c = f Then
                    'en cas de doublon trouver le rang programme du groupe d'ex aequo
                    z = i - 1 : l = filtre(i - 1, 2) : s = 1
                    For t = z + 1 To CARDI
                        c = nature(t) : f = nature(t - 1)
                        If c <> f Or t = CARDI Then
                            'Substituer aux doublons le rang moyen programme
                            If c = f Then
                                u = t : l = l + t : s = s + 1
                            Else
                                u = t - 1
                            End If
                            r = l / s
                            For k = z To u
                                filtre(k, 2) = r : i = k
                            Next
                            Exit For
                        Else
                            l = l + t : s = s + 1
                        End If
                    Next t
                End If
            Next i
            'remplacement de la variable J de la table FIJ par ses rangs moyen (en evitant la recherche dans la table sortie d'
            'acp qui elimine les variables contenant des 0)"
            For i = 1 To CARDI
                ' Each original value takes the rank of the first equal sorted value. Equal values
                ' share one averaged rank, so the first match is enough. Example: the column 7, 5,
                ' 9, 7, 7 becomes 3, 1, 5, 3, 3.
                r = FIJ(i, j) : c = 0
                For t = 1 To CARDI
                    c = filtre(t, 1)
                    If r = c Then
                        'substitution de la valeur par le rang moyen
                        FIJ(i, j) = filtre(t, 2)
                        GoTo Etiket
                    End If
                Next t
                Dim MessaErreurTransfoRangs As String = "Une erreur est survenue dans le calcul des rangs" & vbCrLf & "sur la variable : " & NomsVariablesSelectionnees(j)
                ErreurTraitement = True
                Exit Sub
Etiket:     Next i
        Next j
    End Sub

    ''' <summary>
    ''' Prepares the surface of the multivariate graphics: a bitmap the size of Fform1.PictureBox17,
    ''' recorded into the metafile Fichier instead when a file name is given.
    ''' </summary>
    Public Sub DefinirEspaceGraphiqueMultiv(ByRef Bmp As Bitmap, ByRef G As Graphics, ByRef MF As System.Drawing.Imaging.Metafile, ByVal Fichier As String)
        ' Math.Max keeps both sizes at 1 pixel or more, since a Bitmap cannot have a zero size.
        Bmp = New Bitmap(Math.Max(1, Fform1.PictureBox17.Width), Math.Max(1, Fform1.PictureBox17.Height))
        G = Graphics.FromImage(Bmp)
        MF = Nothing
        If Fichier <> "" Then
            ' The bitmap's device context serves as the reference device for the new metafile and
            ' is released before that Graphics is disposed. Any existing file with the same name
            ' is deleted first. From then on G draws into the metafile, and Bmp stays blank.
            Dim Hdc As IntPtr = G.GetHdc
            If System.IO.File.Exists(Fichier) Then System.IO.File.Delete(Fichier)
            MF = New System.Drawing.Imaging.Metafile(Fichier, Hdc, System.Drawing.Imaging.EmfType.EmfPlusDual)
            G.ReleaseHdc(Hdc)
            G.Dispose()
            G = Graphics.FromImage(MF)
        End If
    End Sub

End Module
