' Builds new statistical variables from the variables the user checks in the calculator window:
' percentages, deviations from average percentages, a mean annual rate of change, and
' one-value-per-row indices (Gini with class centres, specialisation, Isard, Euclidean, normalised
' chi-square, entropy). ListerVariablesDansCalculateur fills both checked lists and the shared map
' RangVariablesDansCalculateur from list position to statistic column. ExecuterCalculateur then
' has RassemblerDonnees build a compacted row-by-column matrix plus one denominator per row. It
' runs the routine picked by the radio buttons and passes the result to
' AjouterNouvellesVariablesDuCalculateur. The value -1.0E+99 serves throughout as the
' missing-value marker: input rows holding it are dropped, and any result that cannot be computed
' is set to it.
Option Strict Off
Option Explicit On
Partial Module Calculateur

    ''' <summary>
    ''' Puts the calculator window back in its neutral state before a new use: it empties both
    ''' variable lists, unchecks all eleven method radio buttons, clears the year-count box read by
    ''' the rate-of-change calculation, and hides the compute button, the variable list with its
    ''' label, and buttons 3 and 4.
    ''' </summary>
    Public Sub InitialiserCalculateur()

        Fform2.Button1.Top = 180
        Fform2.Button2.Top = 180

        Fform2.CheckedListBox1.Items.Clear()
        Fform2.CheckedListBox2.Items.Clear()
        Fform2.RadioButton1.Checked = False
        Fform2.RadioButton2.Checked = False
        Fform2.RadioButton3.Checked = False
        Fform2.RadioButton4.Checked = False
        Fform2.RadioButton5.Checked = False
        Fform2.RadioButton6.Checked = False
        Fform2.RadioButton7.Checked = False
        Fform2.RadioButton8.Checked = False
        Fform2.RadioButton9.Checked = False
        Fform2.RadioButton10.Checked = False
        Fform2.RadioButton11.Checked = False
        Fform2.Button1.Hide()
        Fform2.TextBox1.Text = ""
        Fform2.Label1.Hide()
        Fform2.CheckedListBox1.Hide()
        Fform2.Button3.Hide()
        Fform2.Button4.Hide()

    End Sub

    ''' <summary>
    ''' Lists every statistic whose TypeStat equals Type in both checked lists, in the same order,
    ''' so a single map serves both lists.
    ''' </summary>
    Public Sub ListerVariablesDansCalculateur(ByVal Type As String)

        Dim nVariablesEntiers As Long, i As Long

        ' The counter starts at -1 so the map is zero-based like the list item indices: if
        ' statistics 3 and 7 match, RangVariablesDansCalculateur(0) = 3 and
        ' RangVariablesDansCalculateur(1) = 7, matching items 0 and 1.
        nVariablesEntiers = -1

        Fform2.CheckedListBox1.Items.Clear()
        Fform2.CheckedListBox2.Items.Clear()
        ' Resets the map each time; when nothing matches, it keeps a single unused slot and both
        ' lists stay empty.
        ReDim RangVariablesDansCalculateur(0)

        For i = 1 To NumVarStat
            If TypeStat(i) = Type Then
                Fform2.CheckedListBox1.Items.Add(NomVarStatSansType(i))
                Fform2.CheckedListBox2.Items.Add(NomVarStatSansType(i))
                nVariablesEntiers += 1
                ReDim Preserve RangVariablesDansCalculateur(nVariablesEntiers)
                RangVariablesDansCalculateur(nVariablesEntiers) = i
            End If
        Next i

        ' The selection controls are shown only after the lists are filled, reversing what
        ' InitialiserCalculateur hides.
        Fform2.Label1.Show()
        Fform2.CheckedListBox1.Show()
        Fform2.Button3.Show()
        Fform2.Button4.Show()

    End Sub

    ''' <summary>
    ''' Closes the calculator and refreshes the main window. When nNouvellesVariablesCalculateur is
    ''' positive, one of the new variables is selected and scrolled into view; otherwise the
    ''' selection is cleared.
    ''' </summary>
    Public Sub ReAfficherFenetreCarte(ByVal nNouvellesVariablesCalculateur As Long)

        Dim NumDernierCalcul As Long

        ' Cette sub a notamment pour but de réafficher la fenêtre principale et de la *mettre à jour*,
        ' i.e. faire apparaître les nouvelles variables calculées

        Fform2.Hide()
        ' The dialogs and the current map type are reset before StatListerVariables rebuilds the
        ' variable list, so the list reflects the variables just added.
        DialoguesEffacerTout()
        TypeCarteEnCours = ""
        StatListerVariables()
        Fform1.GroupBox9.Show()

        ' Rendre visible la dernière variable calculée, si besoin
        ' ListBox1.Items.Count est actualisé pendant l'exécution de StatListerVariables
        ' puisque de nouvelles lignes y ont été ajoutées
        If nNouvellesVariablesCalculateur > 0 Then
            ' With the new variables at the end of the list, Count minus their number is the
            ' zero-based index of the first new one: 20 items with 3 new gives index 17.
            NumDernierCalcul = Fform1.ListBox1.Items.Count - nNouvellesVariablesCalculateur
            Fform1.ListBox1.SetSelected(NumDernierCalcul, True)
            Fform1.ListBox1.TopIndex = NumDernierCalcul
        Else
            Fform1.ListBox1.ClearSelected()
        End If

        ' The main action button stays disabled and the panel empty until the user picks a
        ' variable again.
        Fform1.Button1.Enabled = False
        Fform1.Panel1.Controls.Clear()

    End Sub

    ''' <summary>
    ''' Runs the method chosen by the radio buttons. Every branch first uses the matrix from
    ''' RassemblerDonnees and ends by registering the computed columns. The index routines set
    ''' kVariableSelectionnee to 1 through ByRef, so only one new column is added for them.
    ''' </summary>
    Public Sub ExecuterCalculateur()

        Dim nLignesAConserver As Long, NomVariableBasePourcentage As String
        Dim NomsVariablesSelectionnees(0) As String, CopieIdenFIJ(0) As String
        Dim CopieFIJ(0, 0) As Double, CopieFI(0) As Double, kVariableSelectionnee As Long

        kVariableSelectionnee = 0
        NomVariableBasePourcentage = ""

        ' The data is gathered once up front; the RadioButton9 branch gathers it again before each
        ' of its indices.
        Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)

        If Fform2.RadioButton1.Checked Then
            ' Percentage mode keeps one output column per selected variable, since
            ' CalculerPourcentages takes the column count by value.
            CalculerPourcentages(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton10.Checked Then
            ' The names are passed so the average percentage of each variable can be listed in a
            ' summary message before the deviations are written.
            CalculerDistancesPourcentagesMoyens(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee, NomsVariablesSelectionnees)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton2.Checked Then
            ' Only column 1 and the row denominators are used: column 1 is the starting value and
            ' CopieFI the ending value, which is the base variable when one is checked in the
            ' second list and otherwise the row total.
            CalculerTauxDeVariationMoyenAnnuel(CopieFIJ, CopieFI, nLignesAConserver)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton3.Checked Then
            ' Il est possible de spécifier de nombreuses classes.
            ' Dans cette procédure sont donc inventoriées toutes les classes spécifiées de Xmin à Xmax
            Fform2.GroupBox3.Top = Fform2.CheckedListBox1.Top
            ' The Gini path first shows an editable class-centre box for each checked variable and
            ' hides the compute buttons, so the user must confirm or cancel before anything is
            ' computed.
            Fform2.GroupBox3.Show()
            Fform2.Button1.Hide()
            Fform2.Button2.Hide()
            Fform2.Panel4.Hide()

            ' kVariableSelectionnee here is the number of checked variables, which sets how many
            ' centre boxes are created, one per matrix column.
            Call GiniCentreClassesLister(kVariableSelectionnee)

            ' Must be reset to 0 before the wait loop below, or a value left by an earlier run
            ' would end the wait at once.
            ControleBoutonPresser = 0

            ' Attention : cette boucle n'a absolument rien d'inutile !!!
            ' Elle doit rester ici, ne supprimez jamais cette boucle sous le faux prétexte qu'il ne se passe "rien" entre le While et le End While :)
            While ControleBoutonPresser = 0
                ' DoEvents lets the window handle clicks and edits while this method waits.
                ' Nothing in the loop changes ControleBoutonPresser, so only an event handler run
                ' during DoEvents can end it.
                Application.DoEvents()
            End While

            ' A value of 2 skips the computation and leaves Button2 and Panel4 hidden; any other
            ' non-zero value computes the index with the centres typed by the user.
            If ControleBoutonPresser <> 2 Then
                ' Bon allez, les formalités étant accomplies, hop on calcule
                Call CalculerIndiceGini(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
                ' By this point CalculerIndiceGini has reduced the matrix to a single column of
                ' coefficients.
                Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
                Fform2.Button2.Show()
                Fform2.Panel4.Show()
            End If
        ElseIf Fform2.RadioButton4.Checked Then
            ' Each single-index option below replaces column 1 of CopieFIJ with the index and sets
            ' kVariableSelectionnee to 1 before the result is added.
            CalculerIndiceSpécialisation(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton5.Checked Then
            CalculerIndiceIsard(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton6.Checked Then
            CalculerIndiceEuclidien(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton7.Checked Then
            CalculerIndiceKhi2(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton8.Checked Then
            CalculerIndiceEntropie(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
        ElseIf Fform2.RadioButton9.Checked Then

            ' ------------- Indice de spécialisation -------------
            Fform2.RadioButton4.Checked = True

            ' Gathering again is required because the previous index overwrote column 1 of
            ' CopieFIJ and cut the column count to 1. The matching radio button is checked first
            ' so code run afterwards sees that index as the current choice. The excluded-rows
            ' alert can therefore appear once per gathering pass.
            Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            CalculerIndiceSpécialisation(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)

            ' ------------- Indice d'Isard -------------
            Fform2.RadioButton5.Checked = True

            ' Same rebuild before the Isard index, for the same reason: the specialisation pass
            ' has just overwritten the matrix.
            Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            CalculerIndiceIsard(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
            ' ------------- Indice euclidien -------------
            Fform2.RadioButton6.Checked = True

            ' Rebuilt again before the Euclidean index.
            Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            CalculerIndiceEuclidien(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
            ' ------------- Indice khi2normé -------------
            Fform2.RadioButton7.Checked = True

            ' Rebuilt again before the chi-square index.
            Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            CalculerIndiceKhi2(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)
            ' ------------- Indice d'entropie des classes -------------
            Fform2.RadioButton8.Checked = True

            ' Rebuilt a last time before the entropy index.
            Call RassemblerDonnees(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            CalculerIndiceEntropie(CopieFIJ, CopieFI, nLignesAConserver, kVariableSelectionnee)
            Call AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage, NomsVariablesSelectionnees, CopieIdenFIJ, CopieFIJ, nLignesAConserver, kVariableSelectionnee)

            ' Re-checks the all-indices option so the window shows the choice the user made.
            Fform2.RadioButton9.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Fills its ByRef outputs: names of the checked variables, the compacted matrix CopieFIJ(row,
    ''' column), one denominator per row in CopieFI, the row identifiers, the number of kept rows
    ''' and the number of selected columns. All arrays are 1-based; index 0 is unused except for the
    ''' exclusion flag in the working matrix.
    ''' </summary>
    Private Sub RassemblerDonnees(ByRef NomVariableBasePourcentage As String, ByRef NomsVariablesSelectionnees() As String, ByRef CopieIdenFIJ() As String, ByRef CopieFIJ(,) As Double, ByRef CopieFI() As Double, ByRef nLignesAConserver As Long, ByRef kVariableSelectionnee As Long)

        Dim VariablesSelectionnees() As Long, nVariablesSelectionneesDansCalculateur As Long, iLigneStat As Object
        Dim l As Long, VariableBasePourcentage As Long, nLignesConservees As Long
        Dim CopieTabloStat() As LigneStat, TotalLigne As Double, j1 As Long, m As Long, m1 As Long
        Dim nValeursManquantes As Long, TotalLignes As Double, ValeurVariable As Double
        Dim f() As Double, FIJ(,) As Double, IdenFIJ() As String, nLignesIgnorees As Long, AlerteLignesIgnorees As String
        Dim nLignesIgnoreesFIeq0 As Long, nLignesIgnoreesFIneg As Long, nLignesIgnoreesNoMatch As Long
        Dim nLignesIgnoreesValNeg As Long, nLignesIgnoreesTotalLigne0 As Long, nLignesIgnoreesValManquantes As Long

        ' Cette procédure est appelée par ExecuterCalculateur sur demande du même Form, c'est à dire sur clic du Button Calculer
        ' Elle assure notamment le codage des superflues, et l'affichage des messages d'alertes relatifs aux lignes non-valides
        ReDim NomsVariablesSelectionnees(0)
        ' Outputs are reset first, so with no checked variable the caller gets empty arrays and
        ' kVariableSelectionnee = 0.
        ReDim CopieFI(0)
        ReDim CopieFIJ(0, 0)
        ReDim CopieIdenFIJ(0)
        kVariableSelectionnee = 0
        NomVariableBasePourcentage = ""

        ' -------------------------------------------------------------------------------------------------------------------------------
        ' Constituer un tableau simple à partir des variables sélectionnées dans le calculateur
        ' -------------------------------------------------------------------------------------------------------------------------------
        nVariablesSelectionneesDansCalculateur = Fform2.CheckedListBox1.Items.Count
        ' Sized for every listed item; the names array is cut down to the number actually checked
        ' near the end.
        ReDim VariablesSelectionnees(nVariablesSelectionneesDansCalculateur)
        ReDim NomsVariablesSelectionnees(nVariablesSelectionneesDansCalculateur)
        kVariableSelectionnee = 0
        ' CheckedIndices returns list positions in ascending order, turned into statistic columns
        ' through the map built by ListerVariablesDansCalculateur. The loop variable is an Object,
        ' which Option Strict Off allows as an array index.
        For Each iLigneStat In Fform2.CheckedListBox1.CheckedIndices
            kVariableSelectionnee += 1
            VariablesSelectionnees(kVariableSelectionnee) = RangVariablesDansCalculateur(iLigneStat)
            NomsVariablesSelectionnees(kVariableSelectionnee) = Fform2.CheckedListBox1.Items(iLigneStat)
        Next
        ' With nothing checked, the rest is skipped and the outputs stay empty.
        If kVariableSelectionnee <> 0 Then
            ReDim Preserve VariablesSelectionnees(kVariableSelectionnee)

            ' Variable de base pour la transformation en pourcentage
            VariableBasePourcentage = -1
            ' Only the first item checked in the second list is used as the percentage base. -1
            ' means none is checked, and then each row's total becomes its denominator.
            For Each iLigneStat In Fform2.CheckedListBox2.CheckedIndices
                If VariableBasePourcentage <> -1 Then Exit For
                VariableBasePourcentage = RangVariablesDansCalculateur(iLigneStat)
                NomVariableBasePourcentage = Fform2.CheckedListBox2.Items(iLigneStat)
            Next

            ' Column 0 of FIJ is the exclusion flag for each row: it stays 0 for kept rows and is
            ' set to -1 by any of the checks below.
            ReDim f(NumLignesFichierStat)
            ReDim FIJ(NumLignesFichierStat, kVariableSelectionnee)
            ReDim IdenFIJ(NumLignesFichierStat)

            ' Repérer les valeurs négatives, manquantes, dénominateurs nuls ou négatifs, non-match, et autres lignes superflues exclues du calcul 
            nLignesIgnoreesValManquantes = 0
            ' Each counter tallies one reason for exclusion. A row failing several checks adds to
            ' several counters.
            nLignesIgnoreesTotalLigne0 = 0
            nLignesIgnoreesNoMatch = 0
            nLignesIgnoreesValNeg = 0
            nLignesIgnoreesFIeq0 = 0
            nLignesIgnoreesFIneg = 0
            nLignesConservees = 0
            For l = 1 To NumLignesFichierStat
                nValeursManquantes = 0
                ' nLignesConservees equals l on every pass, so the write at nLignesConservees and
                ' the read at l below touch the same cell.
                nLignesConservees += 1
                With TabloStat(l)
                    IdenFIJ(l) = .Iden
                    If VariableBasePourcentage > -1 Then
                        ' Val reads the stored text as a number; the base value is read even when
                        ' the base is not among the selected variables.
                        f(l) = Val(.ValeurStat(VariableBasePourcentage))
                    End If
                    For j1 = 1 To kVariableSelectionnee
                        m = VariablesSelectionnees(j1)
                        ValeurVariable = Val(.ValeurStat(m))
                        ' -1.0E+99 is the missing-value marker. Being negative, it also triggers
                        ' the negative-value check just below, so a missing cell counts under both
                        ' reasons.
                        If ValeurVariable = -1.0E+99 Then
                            nValeursManquantes += 1
                        End If
                        FIJ(nLignesConservees, j1) = ValeurVariable
                        ' The negative-value counter is raised once per negative cell, so a row
                        ' with two negative values adds 2.
                        If FIJ(l, j1) < 0 Then
                            FIJ(l, 0) = -1
                            nLignesIgnoreesValNeg += 1
                        End If
                    Next j1

                    ' The row total includes every selected value, negative and missing ones too;
                    ' it matters only when no base variable is checked.
                    TotalLignes = 0
                    For j1 = 1 To kVariableSelectionnee
                        TotalLignes += FIJ(l, j1)
                    Next j1

                    ' Without a base variable, the denominator is the row total: values 2 and 3
                    ' give f = 5. A zero total would make every share a division by zero, so the
                    ' row is excluded.
                    If VariableBasePourcentage = -1 Then
                        If TotalLignes = 0 Then
                            FIJ(l, 0) = -1
                            nLignesIgnoreesTotalLigne0 += 1
                        Else
                            f(l) = TotalLignes
                        End If
                    Else
                        ' With a base variable, a negative or zero base value excludes the row.
                        If f(l) < 0 Then
                            nLignesIgnoreesFIneg += 1
                            FIJ(l, 0) = -1
                        End If
                        If f(l) = 0 Then
                            nLignesIgnoreesFIeq0 += 1
                            FIJ(l, 0) = -1
                        End If
                    End If

                    ' Any missing value among the selected variables excludes the whole row.
                    If nValeursManquantes > 0 Then
                        FIJ(l, 0) = -1
                        nLignesIgnoreesValManquantes += 1
                    End If
                    ' Only rows whose Matched field equals 1 are kept.
                    If .Matched <> 1 Then
                        FIJ(l, 0) = -1
                        nLignesIgnoreesNoMatch += 1
                    End If
                End With
            Next l

            ' Alerter l'utilisateur s'il y a des lignes exclues du calcul
            nLignesAConserver = 0
            ' First pass: count the rows whose flag is still 0, so the output arrays can be sized
            ' before copying.
            For l = 1 To NumLignesFichierStat
                If FIJ(l, 0) <> -1 Then
                    nLignesAConserver += 1
                End If
            Next l
            ' Counts each excluded row once, whereas the reason counters can overlap, so their sum
            ' can exceed nLignesIgnorees.
            nLignesIgnorees = (NumLignesFichierStat - nLignesAConserver)
            AlerteLignesIgnorees = ""
            If nLignesIgnorees <> 0 Then
                ' The warning text is built from resource strings, adding a line only for each
                ' reason that occurred. The base-value reasons are listed only when percentage
                ' mode is selected.
                AlerteLignesIgnorees = RechercheResource("R286") & Str(nLignesIgnorees) & " " & RechercheResource("R449") & Str(NumLignesFichierStat) & " " & RechercheResource("R287") & ControlChars.CrLf & ControlChars.CrLf
                AlerteLignesIgnorees = AlerteLignesIgnorees & RechercheResource("R288") & ControlChars.CrLf
                If nLignesIgnoreesNoMatch > 0 Then
                    AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesNoMatch) & " " & RechercheResource("R289") & ControlChars.CrLf
                End If
                If nLignesIgnoreesValNeg > 0 Then
                    AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesValNeg) & " " & RechercheResource("R290") & ControlChars.CrLf
                End If
                If nLignesIgnoreesValManquantes > 0 Then
                    AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesValManquantes) & " " & RechercheResource("R291") & ControlChars.CrLf
                End If
                If nLignesIgnoreesTotalLigne0 > 0 Then
                    AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesTotalLigne0) & " " & RechercheResource("R292") & ControlChars.CrLf
                End If
                If Fform2.RadioButton1.Checked Then
                    If nLignesIgnoreesFIeq0 > 0 Then
                        AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesFIeq0) & " " & RechercheResource("R293") & ControlChars.CrLf
                    End If
                    If nLignesIgnoreesFIneg > 0 Then
                        AlerteLignesIgnorees = AlerteLignesIgnorees & "- " & Str(nLignesIgnoreesFIneg) & " " & RechercheResource("R294") & ControlChars.CrLf
                    End If
                End If
                AlerteLignesIgnorees = AlerteLignesIgnorees & ControlChars.CrLf & RechercheResource("R295")
                MsgBox(AlerteLignesIgnorees, MsgBoxStyle.Exclamation)
            End If

            ' The outputs are sized to the kept rows only.
            ReDim CopieFI(nLignesAConserver)
            ReDim CopieFIJ(nLignesAConserver, kVariableSelectionnee)
            ReDim CopieIdenFIJ(nLignesAConserver)

            ' Constituer le tableau sans les lignes à exclure
            nLignesAConserver = 0
            ' Second pass copies the kept rows in order, closing the gaps: with 5 rows where rows
            ' 2 and 4 are flagged, rows 1, 3 and 5 land at positions 1, 2 and 3.
            For l = 1 To NumLignesFichierStat
                If FIJ(l, 0) <> -1 Then
                    nLignesAConserver = nLignesAConserver + 1
                    CopieIdenFIJ(nLignesAConserver) = IdenFIJ(l)
                    For m1 = 1 To kVariableSelectionnee
                        CopieFIJ(nLignesAConserver, m1) = FIJ(l, m1)
                    Next m1
                    CopieFI(nLignesAConserver) = f(l)
                End If
            Next l

            ' Redim les tableaux dans leur forme définitive,
            ' excluant les lignes avec des valeurs manquantes
            ReDim Preserve NomsVariablesSelectionnees(kVariableSelectionnee)
            ' The names array is first cut from the total item count down to the checked count;
            ' the other resizes keep the bounds already set.
            ReDim Preserve CopieFI(nLignesAConserver)
            ReDim Preserve CopieFIJ(nLignesAConserver, kVariableSelectionnee)
            ReDim Preserve CopieIdenFIJ(nLignesAConserver)

        End If

    End Sub

    ''' <summary>
    ''' Replaces each cell with its share of the row denominator as a percentage, rounded to 4
    ''' decimals: value 3 with denominator 12 gives 25. A zero denominator puts the missing marker
    ''' in every cell of the row, though RassemblerDonnees already drops rows with a zero
    ''' denominator. The column count is unchanged.
    ''' </summary>
    Private Sub CalculerPourcentages(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByVal nColonnesFIJ As Long)

        Dim Ligne As Long, j As Long, somme As Double, j1 As Long, m As Long, nNegatifsFI As Long
        Dim nValeurNegative As Long

        For Ligne = 1 To nLignesFIJ
            somme = 0
            For j = 1 To nColonnesFIJ
                somme += FIJ(Ligne, j)
            Next j
            nNegatifsFI = 0
            For j1 = 1 To nColonnesFIJ
                If FI(Ligne) = 0 Then
                    FIJ(Ligne, j1) = (-1.0E+99)
                    nNegatifsFI += 1
                Else
                    FIJ(Ligne, j1) = Math.Round(FIJ(Ligne, j1) / FI(Ligne) * 100, 4)
                End If
            Next j1
        Next Ligne

        If nNegatifsFI = 1 Then
            ' Note : la stat à 0 doit être calculée mais affichée vide par le programme
            MsgBox(RechercheResource("R296") & Str(nNegatifsFI) & " " & RechercheResource("R449") & Str(nLignesFIJ) & " " & RechercheResource("R297") & ControlChars.CrLf & RechercheResource("R298") & ControlChars.CrLf & ControlChars.CrLf & RechercheResource("R295"), MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Computes the compound annual rate ((end / start)^(1 / years) - 1) * 100 through Exp and Log.
    ''' The start is column 1, the end is the row denominator, and the year count comes from
    ''' TextBox1. Example: start 100, end 121, 2 years gives 121/100 = 1.21, Exp(Log(1.21)/2) = 1.1,
    ''' so 10. A zero or missing start, or a missing end, gives the missing marker.
    ''' </summary>
    Private Sub CalculerTauxDeVariationMoyenAnnuel(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long)

        Dim l As Long, fLague As Double, TMAAligne As Double, nAnnees As Double
        nAnnees = Val(Fform2.TextBox1.Text)
        For l = 1 To nLignesFIJ
            fLague = FIJ(l, 1)
            TMAAligne = FI(l)
            If (fLague <> 0) And Not (fLague = -1.0E+99) And Not (TMAAligne = -1.0E+99) Then
                FIJ(l, 1) = Math.Round((Math.Exp(Math.Log(TMAAligne / fLague) / nAnnees) - 1) * 100, 4)
            Else
                FIJ(l, 1) = (-1.0E+99)
            End If
        Next l

    End Sub

    ''' <summary>
    ''' Checks only that each character, after trimming spaces, is a digit, "E", a sign, a dot or a
    ''' comma. It does not check their order: "1-2" and "1,5" pass, lowercase "1e3" fails, and an
    ''' empty string passes because the loop never runs.
    ''' </summary>
    Public Function VerifierValeurNumeriqueSaisie(ByVal Texte As String) As Boolean

        Dim Ok As Boolean, l As Long, Caractere As String

        Ok = True

        Texte = LTrim(Texte)
        Texte = RTrim(Texte)

        For l = 1 To Len(Texte)
            Caractere = Mid(Texte, l, 1)
            Select Case Caractere
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                Case Else
                    Ok = False
                    Exit For
            End Select
        Next l

        VerifierValeurNumeriqueSaisie = Ok

    End Function

    ''' <summary>
    ''' Computes, for each row, a Gini coefficient over classes whose centres the user typed. With
    ''' counts x_m, centres c_m, N = sum of x_m and weighted mean M = sum(c_m x_m) / N, the result
    ''' is sum over all pairs of |c_m - c_m1| x_m x_m1 divided by 2 N (N - 1) M, times 100. Example:
    ''' centres 0 and 10 with one unit each gives N = 2, M = 5, pair sum 20 and denominator 20, so
    ''' 100. The result replaces column 1.
    ''' </summary>
    Private Sub CalculerIndiceGini(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, m As Long, m1 As Long, j As Long, j1 As Long, X As Double, classeX As Object, CâbleX As String
        Dim Position As Long, VariationAbsolueCentresClasses As Double, SommeProduitsPonderesPositifs As Double
        Dim SommeProduitsPonderesNegatifs As Double, nFoisClassePosi As Double, nFoisClasseNega As Double
        Dim i As Long, ProduitDesPonderations As Double, ProduitFI_FIm1 As Double, DénominateurGiniCentresClasses As Double, CoefGini As Double

        Dim CentreClasses() As Double, cX As Object

        ReDim CentreClasses(Fform2.Panel3.Controls.Count + 1)

        ' Assigner le centre de chaque classe dans un tableau
        i = 0
        ' Centres are read in the order the boxes were added to Panel3, which is the column order
        ' used by GiniCentreClassesLister. The late-bound .text call relies on Option Strict Off.
        For Each cX In Fform2.Panel3.Controls
            i = i + 1
            CâbleX = cX.text
            ' Commas become dots because Val reads only a dot as the decimal separator, so "12,5"
            ' gives 12.5 rather than 12.
            CâbleX = Replace(CâbleX, ",", ".")
            CentreClasses(i) = Val(CâbleX)
        Next cX

        For Ligne = 1 To nLignesFIJ

            SommeProduitsPonderesPositifs = 0
            SommeProduitsPonderesNegatifs = 0
            For m = 1 To nColonnesFIJ
                X = FIJ(Ligne, m)
                ' Despite the names, the first sum collects centre times count and the second the
                ' plain count total; their ratio below is the weighted mean centre.
                SommeProduitsPonderesPositifs += CentreClasses(m) * X
                SommeProduitsPonderesNegatifs += X
            Next m

            ' A zero count total leaves no mean, so the marker is stored and caught by the
            ' zero-mean test below, which leaves the row at the marker.
            If SommeProduitsPonderesNegatifs = 0 Then
                SommeProduitsPonderesPositifs = (-1.0E+99)
            Else
                SommeProduitsPonderesPositifs /= SommeProduitsPonderesNegatifs
            End If

            nFoisClassePosi = 0
            For m = 1 To nColonnesFIJ
                For m1 = 1 To nColonnesFIJ

                    X = FIJ(Ligne, m)
                    ProduitFI_FIm1 = FIJ(Ligne, m1)

                    ' A missing value in any pair jumps past the division; the check after the
                    ' label then stores the missing marker for the row.
                    If (X = -1.0E+99) Or (ProduitFI_FIm1 = -1.0E+99) Then
                        GoTo TraitementSuivant
                    Else
                        VariationAbsolueCentresClasses = Math.Abs(CentreClasses(m) - CentreClasses(m1))
                        VariationAbsolueCentresClasses *= X * ProduitFI_FIm1
                        nFoisClassePosi += VariationAbsolueCentresClasses
                    End If

                Next m1
            Next m

            If SommeProduitsPonderesPositifs = 0 Then
                FI(Ligne) = (-1.0E+99)
            Else
                ' If all counts sit in one class the pair sum is 0 and the coefficient is 0. A
                ' total of exactly 1 makes the denominator 0, which gives the marker.
                DénominateurGiniCentresClasses = 2 * SommeProduitsPonderesNegatifs * (SommeProduitsPonderesNegatifs - 1) * SommeProduitsPonderesPositifs
                If DénominateurGiniCentresClasses = 0 Then
                    FI(Ligne) = (-1.0E+99)
                Else
                    FI(Ligne) = nFoisClassePosi / DénominateurGiniCentresClasses * 100
                End If
            End If

TraitementSuivant:
            If (X = -1.0E+99) Or (ProduitFI_FIm1 = -1.0E+99) Then
                FI(Ligne) = (-1.0E+99)
            End If

        Next Ligne

        ' Column 1 gets the rounded coefficient, and the column count drops to 1, so only that
        ' column is added as a new variable.
        For Ligne = 1 To nLignesFIJ
            CoefGini = Math.Round(FI(Ligne), 4)
            FIJ(Ligne, 1) = CoefGini
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Creates one right-aligned text box in Panel3 for each checked variable, stacked 22 pixels
    ''' apart. Each box is prefilled with the upper-cased variable name, or only the part after "C="
    ''' when the name contains it: "pop_c=12,5" gives "12,5". The user can then edit the centre
    ''' before the Gini computation reads it back.
    ''' </summary>
    Private Sub GiniCentreClassesLister(ByVal nColonnesFIJ As Long)

        Dim m As Long, m1 As Long, XmT As String, TBX As Windows.Forms.TextBox

        Fform2.Panel3.Controls.Clear()

        m = 0
        For m = 1 To nColonnesFIJ

            TBX = New Windows.Forms.TextBox

            Fform2.Panel3.Controls.Add(TBX)

            ' nColonnesFIJ is the checked count, so positions 0 to n-1 of CheckedItems are in
            ' range and follow the same order as the matrix columns.
            XmT = Fform2.CheckedListBox1.CheckedItems(m - 1)
            XmT = UCase(XmT)

            m1 = InStr(1, XmT, "C=")
            If m1 > 0 Then
                XmT = Mid(XmT, m1 + 2)
            End If

            TBX.Text = XmT

            TBX.Height = 16
            TBX.Width = 125
            TBX.Top = (m - 1) * 22
            TBX.TextAlign = HorizontalAlignment.Right

        Next m

    End Sub

    ''' <summary>
    ''' Specialisation index: the sum of squared shares of each selected variable in the row total,
    ''' times 100. Shares 0.5 and 0.5 give 50, one share of 1 gives 100. FI is passed ByVal, but an
    ''' array's elements are shared, so recomputing it as row totals also changes the caller's
    ''' CopieFI.
    ''' </summary>
    Private Sub CalculerIndiceSpécialisation(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, m As Long, x As Double, somme As Double, fLague As Double, fLagueIdela As Double
        Dim fLagueDeLaVarié As Double, IdeSpé() As Double, IdeSpéNormé As Double

        ReDim IdeSpé(nLignesFIJ)

        ' The denominator is always the row total of the selected columns here, whatever base
        ' variable was chosen.
        For Ligne = 1 To nLignesFIJ
            FI(Ligne) = 0
            For m = 1 To nColonnesFIJ
                FI(Ligne) += FIJ(Ligne, m)
            Next m
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            somme = 0
            For m = 1 To nColonnesFIJ
                fLague = FIJ(Ligne, m)
                fLagueDeLaVarié = FI(Ligne)
                ' A zero row total makes every share undefined, so the whole row gets the missing
                ' marker.
                If fLagueDeLaVarié = 0 Then
                    somme = -1.0E+99
                    Exit For
                Else
                    If Not (fLague = (-1.0E+99)) Then
                        somme += (fLague / fLagueDeLaVarié) * (fLague / fLagueDeLaVarié)
                    End If
                End If
            Next m
            If Not somme = (-1.0E+99) Then
                IdeSpéNormé = somme * 100
            Else
                IdeSpéNormé = (-1.0E+99)
            End If
            IdeSpé(Ligne) = IdeSpéNormé
        Next Ligne

        ' Only column 1 is overwritten and the count is set to 1; the other columns are left as
        ' they were but no longer counted.
        For Ligne = 1 To nLignesFIJ
            FIJ(Ligne, 1) = Math.Round(IdeSpé(Ligne), 4)
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Isard index: half the sum of absolute differences between a row's shares and the overall
    ''' shares of each column, times 100. Example with rows (10, 0) and (0, 10): column shares are
    ''' 0.5 and 0.5, and row 1 gives (|1 - 0.5| + |0 - 0.5|) / 2 * 100 = 50.
    ''' </summary>
    Private Sub CalculerIndiceIsard(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, GrandtotalI As Double, colonne As Long, m As Long, Pi As Double, sommefLague As Double
        Dim fLague As Double, sommeIsard As Double, fLagueDeLaVarié As Double, ParLaVariT As Double
        Dim fLagueDeLaVarié2 As Double, ParLaVariT2 As Double, IsardNormé As Double, Isard() As Double, parLaVari() As Double

        ReDim Isard(nLignesFIJ)
        ReDim parLaVari(nColonnesFIJ)

        ' Row totals and the grand total are built first, then column totals, because every term
        ' compares a row share with a column share.
        GrandtotalI = 0
        For Ligne = 1 To nLignesFIJ
            FI(Ligne) = 0
            For colonne = 1 To nColonnesFIJ
                FI(Ligne) += FIJ(Ligne, colonne)
            Next colonne
            GrandtotalI += FI(Ligne)
        Next Ligne

        For colonne = 1 To nColonnesFIJ
            parLaVari(colonne) = 0
            For Ligne = 1 To nLignesFIJ
                parLaVari(colonne) += FIJ(Ligne, colonne)
            Next Ligne
        Next colonne

        For Ligne = 1 To nLignesFIJ
            sommeIsard = 0
            For colonne = 1 To nColonnesFIJ
                fLague = FIJ(Ligne, colonne)
                fLagueDeLaVarié = FI(Ligne)
                ParLaVariT = parLaVari(colonne)
                ' A zero row total or a zero grand total makes the row's result the missing
                ' marker.
                If (fLagueDeLaVarié = 0) Or (GrandtotalI = 0) Then
                    sommeIsard = (-1.0E+99)
                    Exit For
                Else
                    If Not (fLague = (-1.0E+99)) Then
                        sommeIsard += Math.Abs((fLague / fLagueDeLaVarié) - (ParLaVariT / GrandtotalI))
                    End If
                End If
            Next colonne
            If Not sommeIsard = (-1.0E+99) Then
                IsardNormé = sommeIsard / 2 * 100
            Else
                IsardNormé = (-1.0E+99)
            End If
            Isard(Ligne) = IsardNormé
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            FIJ(Ligne, 1) = Math.Round(Isard(Ligne), 4)
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Euclidean index: the square root of the summed squared differences between row shares and
    ''' column shares, times 100. With the rows (10, 0) and (0, 10), row 1 gives sqrt(0.25 + 0.25) *
    ''' 100 = 70.7107 after rounding.
    ''' </summary>
    Private Sub CalculerIndiceEuclidien(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, GrandtotalI As Double, colonne As Long, m As Long, Pi As Double, sommefLague As Double
        Dim fLague As Double, sommeEuclidien As Double, fLagueDeLaVarié As Double, ParLaVariT As Double, ParLaVariT2 As Double
        Dim fLagueDeLaVarié2 As Double, EuclidienNormé As Double, Euclidien() As Double, parLaVari() As Double, EuclidienTerme As Double

        ReDim Euclidien(nLignesFIJ)
        ReDim parLaVari(nColonnesFIJ)

        GrandtotalI = 0
        For Ligne = 1 To nLignesFIJ
            FI(Ligne) = 0
            For colonne = 1 To nColonnesFIJ
                FI(Ligne) += FIJ(Ligne, colonne)
            Next colonne
            GrandtotalI += FI(Ligne)
        Next Ligne

        For colonne = 1 To nColonnesFIJ
            parLaVari(colonne) = 0
            For Ligne = 1 To nLignesFIJ
                parLaVari(colonne) += FIJ(Ligne, colonne)
            Next Ligne
        Next colonne

        For Ligne = 1 To nLignesFIJ
            sommeEuclidien = 0
            For colonne = 1 To nColonnesFIJ
                fLague = FIJ(Ligne, colonne)
                fLagueDeLaVarié = FI(Ligne)
                ParLaVariT = parLaVari(colonne)
                If (fLagueDeLaVarié = 0) Or (GrandtotalI = 0) Then
                    sommeEuclidien = (-1.0E+99)
                    Exit For
                Else
                    If Not (fLague = (-1.0E+99)) Then
                        EuclidienTerme = ((fLague / fLagueDeLaVarié) - (ParLaVariT / GrandtotalI))
                        sommeEuclidien += EuclidienTerme * EuclidienTerme
                    End If
                End If
            Next colonne
            If Not sommeEuclidien = (-1.0E+99) Then
                ' A sum of squares cannot be negative, so this test only separates computed rows
                ' from those already marked missing.
                If sommeEuclidien >= 0 Then
                    EuclidienNormé = Math.Sqrt(sommeEuclidien) * 100
                Else
                    EuclidienNormé = (-1.0E+99)
                End If
            Else
                EuclidienNormé = (-1.0E+99)
            End If
            Euclidien(Ligne) = EuclidienNormé
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            FIJ(Ligne, 1) = Math.Round(Euclidien(Ligne), 4)
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Normalised entropy index: minus the sum of p ln p over the row's non-zero shares, divided by
    ''' ln of how many shares are non-zero, times 100. Shares 0.5 and 0.5 give ln 2 / ln 2, so 100.
    ''' </summary>
    Private Sub CalculerIndiceEntropie(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, GrandtotalI As Double, colonne As Long, m As Long, Pi As Double, sommefLague As Double
        Dim fLague As Double, sommeEntropie As Double, fLagueDeLaVarié As Double, ParLaVariT As Double, ParLaVariT2 As Double
        Dim fLagueDeLaVarié2 As Double, EntropieNormé As Double, Entropie() As Double, parLaVari() As Double, EntropieTerme As Double
        Dim nClasses As Long

        ReDim Entropie(nLignesFIJ)

        For Ligne = 1 To nLignesFIJ
            FI(Ligne) = 0
            For colonne = 1 To nColonnesFIJ
                FI(Ligne) += FIJ(Ligne, colonne)
            Next colonne
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            sommeEntropie = 0
            nClasses = 0
            For colonne = 1 To nColonnesFIJ
                fLague = FIJ(Ligne, colonne)
                fLagueDeLaVarié = FI(Ligne)
                If (fLagueDeLaVarié = 0) Then
                    sommeEntropie = (-1.0E+99)
                    Exit For
                Else
                    If Not (fLague = (-1.0E+99)) Then
                        EntropieTerme = fLague / fLagueDeLaVarié
                        ' Zero shares are skipped because Log(0) is minus infinity. They also do
                        ' not count toward nClasses.
                        If Not EntropieTerme = 0 Then
                            nClasses += 1
                            sommeEntropie += EntropieTerme * (Math.Log(EntropieTerme))
                        End If
                    End If
                End If
            Next colonne
            If Not sommeEntropie = (-1.0E+99) Then
                sommeEntropie *= -1
                ' With a single non-zero share, the sum is 0 and Log(1) is 0. The result 0/0 is
                ' NaN, which fails the non-negative test below, so such a row gets the missing
                ' marker.
                sommeEntropie /= Math.Log(nClasses)
            End If
            If Not sommeEntropie = (-1.0E+99) Then
                If sommeEntropie >= 0 Then
                    EntropieNormé = sommeEntropie * 100
                Else
                    EntropieNormé = (-1.0E+99)
                End If
            Else
                EntropieNormé = (-1.0E+99)
            End If
            Entropie(Ligne) = EntropieNormé
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            FIJ(Ligne, 1) = Math.Round(Entropie(Ligne), 4)
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Normalised chi-square index: the sum over columns of (row share - column share)^2 times
    ''' grand total / column total, times 100. With the rows (10, 0) and (0, 10), each term is 0.25
    ''' * 2, so row 1 gives 100.
    ''' </summary>
    Private Sub CalculerIndiceKhi2(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByRef nColonnesFIJ As Long)

        Dim Ligne As Long, GrandtotalI As Double, colonne As Long, m As Long, Pi As Double, sommefLague As Double
        Dim fLague As Double, sommeKhi2 As Double, fLagueDeLaVarié As Double, ParLaVariT As Double, ParLaVariT2 As Double
        Dim fLagueDeLaVarié2 As Double, Khi2Normé As Double, Khi2() As Double, parLaVari() As Double, Khi2Terme As Double
        Dim preSomme As Double

        ReDim Khi2(nLignesFIJ)
        ReDim parLaVari(nColonnesFIJ)

        GrandtotalI = 0
        For Ligne = 1 To nLignesFIJ
            FI(Ligne) = 0
            For colonne = 1 To nColonnesFIJ
                FI(Ligne) += FIJ(Ligne, colonne)
            Next colonne
            GrandtotalI += FI(Ligne)
        Next Ligne

        For colonne = 1 To nColonnesFIJ
            parLaVari(colonne) = 0
            For Ligne = 1 To nLignesFIJ
                parLaVari(colonne) += FIJ(Ligne, colonne)
            Next Ligne
        Next colonne

        For Ligne = 1 To nLignesFIJ
            sommeKhi2 = 0
            For colonne = 1 To nColonnesFIJ
                fLague = FIJ(Ligne, colonne)
                fLagueDeLaVarié = FI(Ligne)
                ParLaVariT = parLaVari(colonne)
                ' A zero column total would divide by zero in the weighting, so any such column
                ' gives every row the missing marker.
                If (fLagueDeLaVarié = 0) Or (GrandtotalI = 0) Or (ParLaVariT = 0) Then
                    sommeKhi2 = (-1.0E+99)
                    Exit For
                Else
                    If Not (fLague = (-1.0E+99)) Then
                        preSomme = GrandtotalI / ParLaVariT
                        Khi2Terme = (fLague / fLagueDeLaVarié) - (ParLaVariT / GrandtotalI)
                        Khi2Terme *= Khi2Terme
                        sommeKhi2 += Khi2Terme * preSomme
                    End If
                End If
            Next colonne
            If Not sommeKhi2 = (-1.0E+99) Then
                If sommeKhi2 >= 0 Then
                    Khi2Normé = sommeKhi2 * 100
                Else
                    Khi2Normé = (-1.0E+99)
                End If
            Else
                Khi2Normé = (-1.0E+99)
            End If
            Khi2(Ligne) = Khi2Normé
        Next Ligne

        For Ligne = 1 To nLignesFIJ
            FIJ(Ligne, 1) = Math.Round(Khi2(Ligne), 4)
        Next Ligne

        nColonnesFIJ = 1

    End Sub

    ''' <summary>
    ''' Shows the weighted average percentage of each selected variable, then replaces each cell
    ''' with the row's percentage minus that average, rounded to 4 decimals. Example: raw values 3
    ''' and 1 with denominators 10 and 10 give an average of 4/20 = 20%, so the two rows become +10
    ''' and -10. The column count is unchanged.
    ''' </summary>
    Private Sub CalculerDistancesPourcentagesMoyens(ByRef FIJ(,) As Double, ByVal FI() As Double, ByVal nLignesFIJ As Long, ByVal nColonnesFIJ As Long, ByVal NomsVariablesSelectionnees() As String)

        Dim GrandtotalI As Double, Ligne As Long, colonne As Long, m As Long, fLague As Double, PourCent() As Double
        Dim TexteRésumé As String, LongueurLibelliséVar As Long, m1 As Long, LibelléVar As String, nNegatifsFI As Long
        Dim PourCentMoyen() As Double, somme As Double, j As Long

        ReDim PourCentMoyen(nColonnesFIJ)

        GrandtotalI = 0
        For Ligne = 1 To nLignesFIJ
            ' Rows with a zero denominator are left out of both the column sums and the grand
            ' total, so they do not weigh on the averages.
            If Not (FI(Ligne) = 0) Then
                For colonne = 1 To nColonnesFIJ
                    PourCentMoyen(colonne) += FIJ(Ligne, colonne)
                Next colonne
                GrandtotalI += FI(Ligne)
            End If
        Next Ligne

        LongueurLibelliséVar = 0
        ' The longest variable name sets the padding width, so the values line up in a column in
        ' the summary message.
        For j = 1 To nColonnesFIJ
            m1 = Len(NomsVariablesSelectionnees(j))
            LongueurLibelliséVar = Math.Max(LongueurLibelliséVar, m1)
        Next j

        TexteRésumé = ""

        TexteRésumé = RechercheResource("R299") & " :" & ControlChars.CrLf & ControlChars.CrLf
        For j = 1 To nColonnesFIJ
            PourCentMoyen(j) = PourCentMoyen(j) / GrandtotalI * 100
            LibelléVar = NomsVariablesSelectionnees(j)
            LibelléVar = LibelléVar & Space(LongueurLibelliséVar - Len(LibelléVar))
            TexteRésumé = TexteRésumé & LibelléVar & " " & Str(Math.Round(PourCentMoyen(j), 4)) & ControlChars.CrLf
        Next j
        TexteRésumé = TexteRésumé & ControlChars.CrLf & RechercheResource("R300") & ControlChars.CrLf
        TexteRésumé = TexteRésumé & RechercheResource("R301") & ControlChars.CrLf
        TexteRésumé = TexteRésumé & RechercheResource("R302")

        ' The group box is hidden before the summary shows, and MsgBox blocks until the user
        ' closes it, so the cells are rewritten only afterwards.
        Fform2.GroupBox1.Hide()
        MsgBox(TexteRésumé, MsgBoxStyle.Information)

        For Ligne = 1 To nLignesFIJ

            somme = 0
            For colonne = 1 To nColonnesFIJ
                somme += FIJ(Ligne, colonne)
            Next colonne

            nNegatifsFI = 0
            For colonne = 1 To nColonnesFIJ
                If FI(Ligne) = 0 Then
                    FIJ(Ligne, colonne) = (-1.0E+99)
                    nNegatifsFI += 1
                Else
                    ' The cell first becomes the row percentage, then that percentage minus the
                    ' column's average.
                    FIJ(Ligne, colonne) = FIJ(Ligne, colonne) / FI(Ligne) * 100
                    FIJ(Ligne, colonne) = Math.Round((FIJ(Ligne, colonne) - PourCentMoyen(colonne)), 4)
                End If

            Next colonne

        Next Ligne

        If nNegatifsFI = 1 Then
            ' Note : la stat à 0 doit être calculée mais affichée vide par le programme
            TexteRésumé = ""
            TexteRésumé = RechercheResource("R296") & Str(nNegatifsFI) & " " & RechercheResource("R449") & Str(nLignesFIJ) & " " & RechercheResource("R297") & ControlChars.CrLf
            TexteRésumé = TexteRésumé & RechercheResource("R298") & ControlChars.CrLf & ControlChars.CrLf
            TexteRésumé = TexteRésumé & RechercheResource("R295")

            MsgBox(TexteRésumé, MsgBoxStyle.Exclamation)
        End If

    End Sub

End Module
