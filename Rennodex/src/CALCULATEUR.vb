' Runs the calculator on the second form: it resets and fills that form, gathers the checked
' columns of the statistics table, transforms them row by row, and writes each resulting column
' back as a variable. ListerVariablesDansCalculateur must run first, because RassemblerDonnees
' maps checked list indices to statistics ranks through RangVariablesDansCalculateur.
' ExecuterCalculateur then passes the compact copies built by RassemblerDonnees to one Calculer
' routine, which rewrites them in place. AjouterNouvellesVariablesDuCalculateur then stores each
' column through AjouterVariableCalculee. The index routines collapse the matrix to its first
' column and set the column count to 1, so the writer produces a single variable, and the shared
' counter nNouvellesVariablesCalculateur lets ReAfficherFenetreCarte select the newest variables
' on the main form.
Partial Module Calculateur
    ''' <summary>
    ''' Puts the calculator form back to its starting state: both variable lists are emptied, every
    ''' option is unchecked and the controls that ListerVariablesDansCalculateur shows again are
    ''' hidden.
    ''' </summary>
    Public Sub InitialiserCalculateur()
        Fform2.Button1.Top = 180
        Fform2.Button2.Top = 180
        Fform2.CheckedListBox1.Items.Clear()
        Fform2.CheckedListBox2.Items.Clear()

        ' With no option checked, ExecuterCalculateur still gathers the data but falls through
        ' every branch, so nothing is written until the user checks one.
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

        ' TextBox1 is the field that CalculerTauxDeVariationMoyenAnnuel reads as the number of
        ' years, so it starts empty.
        Fform2.TextBox1.Text = ""
        Fform2.Button1.Hide()
        Fform2.Label1.Hide()
        Fform2.CheckedListBox1.Hide()
        Fform2.Button3.Hide()
        Fform2.Button4.Hide()
    End Sub

    Public Sub ListerVariablesDansCalculateur(Type As String)
        '//Selectionne les variables de base du tableau de base statistique pour les placer dans la fenetre choix variables du calculateur
        '//Seules les variables de type Type (entier ou numérique) sont sélectionnées
        Dim i, nVar As Long
        ' Both lists receive the same items in the same order, so an index in either list maps
        ' through RangVariablesDansCalculateur to the same statistics rank.
        Fform2.CheckedListBox1.Items.Clear()
        Fform2.CheckedListBox2.Items.Clear()
        ' nVar starts at -1, so the first match goes into slot 0 and the array is zero-based like
        ' the list indices: the third listed variable's rank sits at index 2. With no match the
        ' array keeps one slot holding 0 and the lists stay empty.
        ReDim RangVariablesDansCalculateur(0)
        nVar = -1
        For i = 1 To NumVarStat
            ' The comparison is an exact string match against TypeStat, for example "TypeRapport",
            ' the type the calculator gives its own results.
            If TypeStat(i) = Type Then
                Fform2.CheckedListBox1.Items.Add((NomVarStatSansType(i)))
                Fform2.CheckedListBox2.Items.Add((NomVarStatSansType(i)))
                nVar = nVar + 1
                ReDim Preserve RangVariablesDansCalculateur(nVar)
                RangVariablesDansCalculateur(nVar) = i
            End If
        Next i

        ' CheckedListBox2, the base-variable list, is filled but not shown here.
        Fform2.Label1.Show()
        Fform2.CheckedListBox1.Show()
        Fform2.Button3.Show()
        Fform2.Button4.Show()
    End Sub


    ''' <summary>
    ''' Hides the calculator and relists the main form's variables, then selects and scrolls to the
    ''' newest ones, counted back from the end of ListBox1.
    ''' </summary>
    Public Sub ReAfficherFenetreCarte(nNouvellesVariablesCalculateur As Long)
        '//Masque le calculateur, réaffiche la fenetre principale et rapelle la procédure ListerVariables
        '//Position le Top de la ListBox1 sur la première variable ajoutée par le calculateur depuis sa précedente utilisation
        Fform2.Hide()
        DialoguesEffacerTout()
        TypeCarteEnCours = ""
        StatListerVariables()
        Fform1.GroupBox9.Show()
        If nNouvellesVariablesCalculateur > 0 Then
            Dim i As Long
            ' With 20 items and 3 new variables, index 17 is selected and scrolled to the top,
            ' which is the first of the last three items.
            i = Fform1.ListBox1.Items.Count - nNouvellesVariablesCalculateur
            Fform1.ListBox1.SetSelected(i, True)
            Fform1.ListBox1.TopIndex = i
        Else
            ' With no new variable, nothing stays selected.
            Fform1.ListBox1.ClearSelected()
        End If
        Fform1.Button1.Enabled = False
        Fform1.Panel1.Controls.Clear()

    End Sub

    ''' <summary>
    ''' Gathers the checked data once and runs the calculation of the first checked option, in the
    ''' order of the If chain. The result is then written back as variables.
    ''' </summary>
    Public Sub ExecuterCalculateur()
        '//Sélectionne dans le TableauStat les données pour le calcul et les range dans un second tableau
        '//Classe les différentes options de calcul
        Dim i As String
        Dim j, n As Long
        ' These one-slot arrays are placeholders. RassemblerDonnees receives them ByRef and
        ' resizes them to the kept rows and checked variables.
        Dim VariablesCalculees(0) As String
        Dim CopieFI(0) As Double
        Dim CopieFIJ(0, 0) As Double
        Dim CopieIdenFIJ(0) As String


        '//Sélection des données au sein du tableaustat
        n = 0
        i = ""
        ' On return, i holds the base variable's name or is empty, j the number of kept rows and n
        ' the number of checked variables. When nothing is checked, n is 0 and j stays 0.
        RassemblerDonnees(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, CopieFI, j, n)

        '//1 - Calcul des pourcentages en ligne
        '//-------------------------------------
        If Fform2.RadioButton1.Checked Then
            ' Every selected column becomes a percentage of the row base, and one variable is
            ' written per column.
            CalculerPourcentages(CopieFIJ, CopieFI, j, n)
            AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

            '//2 - Calcul des distances au pourcentage moyen ?
            '//---------------------------------------------
        ElseIf Fform2.RadioButton10.Checked Then
            CalculerDistancesPourcentagesMoyens(CopieFIJ, CopieFI, j, n, VariablesCalculees)
            AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

            '//3 - Calcul des taux de variation moyens annuels
            '//----------------------------------------------
        ElseIf Fform2.RadioButton2.Checked Then
            ' Only column 1 and the base are used. The writer then forces a single column.
            CalculerTauxDeVariationMoyenAnnuel(CopieFIJ, CopieFI, j)
            AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

            '//4- Calcul de l'indicateur de Gini du nombre moyen de places
            '//----------------------------------------------------------
        ElseIf Fform2.RadioButton3.Checked Then
            ' GroupBox3 is centred horizontally inside GroupBox1 and the run buttons are hidden.
            ' One text box per checked variable is then listed for the class centres before the
            ' loop waits for the user.
            Fform2.GroupBox3.Top = 50
            Fform2.GroupBox3.Left = ((Fform2.GroupBox1.Width) - (Fform2.GroupBox3.Width)) / 2
            Fform2.GroupBox3.Show()
            Fform2.Button1.Hide()
            Fform2.Button2.Hide()
            Fform2.Panel4.Hide()
            GiniCentreClassesLister(n)
            ' The loop pumps window messages with DoEvents so the form keeps responding, and it
            ' spins until the shared ControleBoutonPresser becomes non-zero. A value of 2 abandons
            ' the calculation, and any other non-zero value runs it.
            ControleBoutonPresser = 0
            Do While ControleBoutonPresser = 0
                Application.DoEvents()
            Loop
            If ControleBoutonPresser = 2 Then
                ' On this path GroupBox3 stays shown and Button1, Button2 and Panel4 stay hidden,
                ' because only the other branch shows Button2 and Panel4 again.
                Exit Sub
            Else
                ' CalculerIndiceGini sets n to 1 through its ByRef parameter, so exactly one
                ' variable is written.
                CalculerIndiceGini(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)
                Fform2.Button2.Show()
                Fform2.Panel4.Show()
            End If

        Else

            '//5- Calcul de l'indice de spécialisation
            '//-------------------------------------
            If Fform2.RadioButton4.Checked Then
                CalculerIndiceSpécialisation(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

                '//6 - Calcul de l'indice d'Isard
                '//----------------------------
            ElseIf Fform2.RadioButton5.Checked Then
                CalculerIndiceIsard(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

                '//7 - Calcul de la distance euclidienne centrée réduite
                '//--------------------------------------------------
            ElseIf Fform2.RadioButton6.Checked Then
                CalculerIndiceEuclidien(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

                '//8 - Calcul de l'indice du Khi2
                '//-----------------------------
            ElseIf Fform2.RadioButton7.Checked Then
                CalculerIndiceKhi2(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

                '//9 - Calcul de l'indice d'entropie
                '//--------------------------------
            ElseIf Fform2.RadioButton8.Checked Then
                CalculerIndiceEntropie(CopieFIJ, CopieFI, j, n)
                AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n)

                '//10 - Formules personnelles ??
                '//---------------------------
            ElseIf Fform2.RadioButton9.Checked Then
                ' Every specialisation index in turn. Each index overwrites the copies and leaves a
                ' single column, so the data are gathered again before each one. The option buttons
                ' are left alone: checking one lists the variables again and clears the selection.
                For Each Indice As String In {"_SPE", "_ISARD", "_EUCL", "_KHI2", "_ENTROPIE"}
                    ' Each pass runs the whole gathering again. When rows are excluded, its
                    ' warning box appears again on every pass.
                    RassemblerDonnees(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, CopieFI, j, n)
                    Select Case Indice
                        Case "_SPE" : CalculerIndiceSpécialisation(CopieFIJ, CopieFI, j, n)
                        Case "_ISARD" : CalculerIndiceIsard(CopieFIJ, CopieFI, j, n)
                        Case "_EUCL" : CalculerIndiceEuclidien(CopieFIJ, CopieFI, j, n)
                        Case "_KHI2" : CalculerIndiceKhi2(CopieFIJ, CopieFI, j, n)
                        Case "_ENTROPIE" : CalculerIndiceEntropie(CopieFIJ, CopieFI, j, n)
                    End Select
                    ' None of the suffix tests in the writer match for this option, so the suffix
                    ' passed here is what names each of the five variables.
                    AjouterNouvellesVariablesDuCalculateur(i, VariablesCalculees, CopieIdenFIJ, CopieFIJ, j, n, Indice)
                Next Indice

            ElseIf Fform2.RadioButton11.Checked Then
                ' This option stops after gathering, so nothing is computed or written.
                Exit Sub

            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds compact copies of the checked variables and the base variable over the rows that pass
    ''' every test, and reports the excluded rows. During the scan, column 0 of FiJj is never a data
    ''' column, so setting it to -1 flags the row as excluded.
    ''' </summary>
    Private Sub RassemblerDonnees(ByRef NomVariableBasePourcentage As String, ByRef NomsVariablesSelectionnees() As String, ByRef CopieIdenFIJ() As String, ByRef CopieFIJ(,) As Double, ByRef CopieFI() As Double, ByRef nLignesAConserver As Long, ByRef kVariableSelectionnee As Long)
        '//Assemble dans 2 tableaux les variables de calcul et la variable base du pourcentage à calculer se trouvant dans le tableau statistique principal
        '//Tri les données selon 3 cas : 
        '//- Cas 1 : exclusion des lignes à variables de calcul ne possédant aucune valeur 
        '//- Cas 2 : exclusion des lignes possédant une variable de calcul ne possédant pas de valeur
        '//- Cas 3 : exclusion des lignes possédant une variable de calcul dont la valeur est inférieure à 0

        '//Imensionne les variables de retour de la procédure
        kVariableSelectionnee = 0
        NomVariableBasePourcentage = ""
        ReDim NomsVariablesSelectionnees(0)
        ReDim CopieFI(0)
        ReDim CopieFIJ(0, 0)
        ReDim CopieIdenFIJ(0)

        '//Prépare le tableau contenant les rangs des variables sélectionnées pour le calculateur
        Dim kRang, kVariableBasePourcentage, kVar() As Long
        Dim kLigne, kVariableCalcul As Long
        ' kRang first holds the list count, which sizes kVar and the names for any number of
        ' checked items. It is then reused as the index variable of the loops below.
        kRang = Fform2.CheckedListBox1.Items.Count
        ReDim kVar(kRang)
        ReDim NomsVariablesSelectionnees(kRang)


        '//Rassemblements des rangs des variables sélectionnées obligatoirement au nombre minimal d'une, la variable de base du calcul des pourcentages devant figurer dans le fichier des données sélectionnées
        For Each kRang In Fform2.CheckedListBox1.CheckedIndices
            kVariableSelectionnee += 1
            kVar(kVariableSelectionnee) = RangVariablesDansCalculateur(kRang)
            NomsVariablesSelectionnees(kVariableSelectionnee) = Fform2.CheckedListBox1.Items(kRang)
        Next
        ' When no variable is checked, the outputs keep the one-slot sizes set above, the count
        ' stays 0 and nLignesAConserver is left unchanged.
        If kVariableSelectionnee = 0 Then Exit Sub

        ReDim Preserve kVar(kVariableSelectionnee)
        kVariableBasePourcentage = -1
        ' Only the first checked base variable is kept. When none is checked, the value -1
        ' remains, which makes the row sum serve as the base below.
        For Each kRang In Fform2.CheckedListBox2.CheckedIndices
            If kVariableBasePourcentage <> -1 Then Exit For
            kVariableBasePourcentage = RangVariablesDansCalculateur(kRang)
            NomVariableBasePourcentage = Fform2.CheckedListBox2.Items(kRang)
        Next

        '//Rassemblement dans la matrice des données du TableauStat de données à conserver pour le calcul
        Dim Fi() As Double
        Dim FiJj(,) As Double
        Dim IDi() As String
        Dim PasDeValeur, nLignesNonProcessé, nLignesExcluesPasDeValeur As Long
        Dim nLignesExcluesDouteuse, nLignesExcluesLigneNonMatchée As Long
        Dim nLignesExcluesBaseNegative, nLignesExcluesValeurNegative, nLignesExcluesValeurNulle As Long
        Dim Valeur, SomLigne As Double
        Dim nEx As Long
        Dim Messag As String

        ' These arrays span every statistics row, and index 0 is left unused for rows.
        ReDim Fi(NumLignesFichierStat)
        ReDim FiJj(NumLignesFichierStat, kVariableSelectionnee)
        ReDim IDi(NumLignesFichierStat)

        nLignesExcluesDouteuse = 0
        nLignesExcluesBaseNegative = 0
        nLignesExcluesValeurNegative = 0
        nLignesExcluesValeurNulle = 0
        nLignesExcluesPasDeValeur = 0
        nLignesExcluesLigneNonMatchée = 0
        nLignesNonProcessé = 0

        For kLigne = 1 To NumLignesFichierStat
            PasDeValeur = 0
            ' nLignesNonProcessé grows by one per row from 0 while kLigne starts at 1, so both
            ' hold the same value and the write below lands in the same cell the tests read.
            nLignesNonProcessé += 1
            With TabloStat(kLigne)
                IDi(kLigne) = .Iden
                ' Val reads the leading numeric part of the text. The base is read only when a
                ' base variable was checked.
                If kVariableBasePourcentage > -1 Then Fi(kLigne) = Val(.ValeurStat(kVariableBasePourcentage))
                For kVariableCalcul = 1 To kVariableSelectionnee
                    kRang = kVar(kVariableCalcul)
                    Valeur = Val(.ValeurStat(kRang))
                    ' -1E+99 is the missing-value marker: the writer turns it into StringManquant.
                    If Valeur = -1E+99 Then PasDeValeur += 1
                    FiJj(nLignesNonProcessé, kVariableCalcul) = Valeur
                    ' The counter grows once per negative cell, so a row with two negative values
                    ' counts twice.
                    If FiJj(kLigne, kVariableCalcul) < 0 And FiJj(kLigne, kVariableCalcul) <> -1E+99 Then
                        FiJj(kLigne, 0) = -1
                        nLignesExcluesValeurNegative += 1
                    End If
                Next kVariableCalcul

                '//Cas 1 et cas 2 : valeur de Fi ou de Fij manquante
                SomLigne = 0
                For kVariableCalcul = 1 To kVariableSelectionnee
                    SomLigne += FiJj(kLigne, kVariableCalcul)
                Next kVariableCalcul
                ' Without a base variable, the row sum becomes the base. For example, values 3, 5
                ' and 0 give a base of 8, and a zero sum excludes the row.
                If kVariableBasePourcentage = -1 Then
                    If SomLigne = 0 Then
                        FiJj(kLigne, 0) = -1
                        nLignesExcluesPasDeValeur += 1
                    Else
                        Fi(kLigne) = SomLigne
                    End If


                    '//Cas 3 : valeur de Fi  ou de Fij négative
                Else
                    ' With a base variable, a negative base and a zero base each exclude the row,
                    ' and each reason keeps its own count.
                    If Fi(kLigne) < 0 Then
                        FiJj(kLigne, 0) = -1
                        nLignesExcluesBaseNegative += 1
                    End If
                    If Fi(kLigne) = 0 Then
                        FiJj(kLigne, 0) = -1
                        nLignesExcluesValeurNulle += 1
                    End If
                End If

                ' One missing value among the checked variables is enough to exclude the whole
                ' row.
                If PasDeValeur > 0 Then
                    FiJj(kLigne, 0) = -1
                    nLignesExcluesDouteuse += 1
                End If

                'Ligne non matchée
                If .Matched <> 1 Then
                    FiJj(kLigne, 0) = -1
                    nLignesExcluesLigneNonMatchée += 1
                End If

            End With
        Next kLigne

        '//Calcul du nombre total de lignes à conserver pour le calcul, et le dimensionnement du fichier de données
        nLignesAConserver = 0
        For kLigne = 1 To NumLignesFichierStat
            If FiJj(kLigne, 0) <> -1 Then nLignesAConserver += 1
        Next kLigne
        ' A row can be counted under several reasons, so the per-reason counts may add up to more
        ' than nEx. For example, with 100 rows and 92 kept, nEx is 8.
        nEx = NumLignesFichierStat - nLignesAConserver

        '//S'il y a des lignes douteuses ou avec des valeurs négatives, des calculs impossibles ou sans valeur pour au moins une variable de calcul, le programme en informe l'operateur
        Messag = ""
        If nEx <> 0 Then
            ' The warning is built from resource texts. The zero-base and negative-base counts are
            ' listed only when the percentage option is checked.
            Messag = RechercheResource("T0345") + Str(nEx) + " " + RechercheResource("T0493") + Str(NumLignesFichierStat) + " " + RechercheResource("T0346") + vbCrLf + vbCrLf
            Messag = Messag + RechercheResource("T0347") + vbCrLf
            If nLignesExcluesLigneNonMatchée > 0 Then Messag = Messag + "- " + Str(nLignesExcluesLigneNonMatchée) + " " + RechercheResource("T0348") + vbCrLf
            If nLignesExcluesValeurNegative > 0 Then Messag = Messag + "- " + Str(nLignesExcluesValeurNegative) + " " + RechercheResource("T0349") + vbCrLf
            If nLignesExcluesDouteuse > 0 Then Messag = Messag + "- " + Str(nLignesExcluesDouteuse) + " " + RechercheResource("T0350") + vbCrLf
            If nLignesExcluesPasDeValeur > 0 Then Messag = Messag + "- " + Str(nLignesExcluesPasDeValeur) + " " + RechercheResource("T0351") + vbCrLf
            If Fform2.RadioButton1.Checked Then
                If nLignesExcluesValeurNulle > 0 Then Messag = Messag + "- " + Str(nLignesExcluesValeurNulle) + " " + RechercheResource("T0352") + vbCrLf
                If nLignesExcluesBaseNegative > 0 Then Messag = Messag + "- " + Str(nLignesExcluesBaseNegative) + " " + RechercheResource("T0353") + vbCrLf
            End If
            Messag = Messag + vbCrLf + RechercheResource("T0354")
            MsgBox(Messag, vbExclamation, "Rennodex")
        End If

        '//Dimensionne la matrice des valeurs pour le calcul en fonction du nombre de lignes à conserver
        '//Le second tableau des variables de base, des variables de calcul, puis des IDens de ces mêmes lignes se remplit
        ReDim CopieFI(nLignesAConserver)
        ReDim CopieFIJ(nLignesAConserver, kVariableSelectionnee)
        ReDim CopieIdenFIJ(nLignesAConserver)
        nLignesAConserver = 0

        For kLigne = 1 To NumLignesFichierStat
            If FiJj(kLigne, 0) <> -1 Then
                nLignesAConserver += 1
                CopieIdenFIJ(nLignesAConserver) = IDi(kLigne)
                For kVariableCalcul = 1 To kVariableSelectionnee
                    CopieFIJ(nLignesAConserver, kVariableCalcul) = FiJj(kLigne, kVariableCalcul)
                Next
                CopieFI(nLignesAConserver) = Fi(kLigne)
            End If
        Next kLigne

        '//Nettoyage des tableaux des dimensions correspondant au nombres de variables (-1) et de Ids retenus
        ReDim Preserve NomsVariablesSelectionnees(kVariableSelectionnee)

        ReDim Preserve CopieFI(nLignesAConserver)
        ReDim Preserve CopieFIJ(nLignesAConserver, kVariableSelectionnee)
        ReDim Preserve CopieIdenFIJ(nLignesAConserver)
    End Sub


    ''' <summary>
    ''' Turns each cell into its share of the row base, multiplied by 100 and rounded to four
    ''' decimals. For example, 3 of a base of 8 gives 37.5.
    ''' </summary>
    Private Sub CalculerPourcentages(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, nColonnesFIJ As Long)
        '//Calcul des pourcentages lignes du tableau et signale une éventuelle valeur nulle
        Dim kLigne, kColonne, nValeursNulles As Long
        For kLigne = 1 To nLignesFIJ
            nValeursNulles = 0
            For kColonne = 1 To nColonnesFIJ
                ' Rows that come from RassemblerDonnees never have a zero base, because zero bases
                ' and zero sums are excluded there. A zero base would mark every cell of its row
                ' as missing.
                If FI(kLigne) = 0 Then
                    FIJ(kLigne, kColonne) = -1.0E+99
                    nValeursNulles += 1
                Else
                    FIJ(kLigne, kColonne) = Math.Round(FIJ(kLigne, kColonne) / FI(kLigne) * 100, 4)
                End If
            Next kColonne
        Next kLigne

        ' nValeursNulles is reset for each row, so after the loops it holds the last row's count.
        ' The box appears only when that row has a zero base and there is a single column.
        If nValeursNulles = 1 Then MsgBox(RechercheResource("T0355") + Str(nValeursNulles) + " " + RechercheResource("T0493") + Str(nLignesFIJ) + " " + RechercheResource("T0356") + vbCrLf + RechercheResource("T0357") + vbCrLf + vbCrLf + RechercheResource("T0354"), vbExclamation, "Rennodex")
    End Sub

    ''' <summary>
    ''' Writes an average rate per year into column 1. The base variable is the numerator of the
    ''' ratio and column 1 the denominator.
    ''' </summary>
    Private Sub CalculerTauxDeVariationMoyenAnnuel(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long)
        '//Calcul des taux de variation moyen annuel
        '//------------------------------------------
        Dim Nval, PrecVal, TVAM, nAnnées As Double
        Dim kLigne As Long

        ' Val returns 0 for text that does not start with a number.
        nAnnées = Val(Fform2.TextBox1.Text)
        For kLigne = 1 To nLignesFIJ
            Nval = FIJ(kLigne, 1)
            PrecVal = FI(kLigne)
            If Nval <> 0 And Nval <> -1.0E+99 And PrecVal <> -1.0E+99 Then
                ' The formula is ((PrecVal/Nval)^(1/nAnnées) - 1) * 100. For example, a base of
                ' 121, a column value of 100 and 2 years give sqrt(1.21) = 1.1, so 10.
                TVAM = (Math.Exp(Math.Log(PrecVal / Nval) / nAnnées) - 1) * 100
                FIJ(kLigne, 1) = Math.Round(TVAM, 4)
            Else
                FIJ(kLigne, 1) = -1.0E+99
            End If
        Next kLigne
    End Sub

    ''' <summary>
    ''' Returns False as soon as a character falls outside the digits, E, +, -, dot and comma. Their
    ''' order is not checked, so "1-E" passes.
    ''' </summary>
    Public Function VerifierValeurNumeriqueSaisie(Texte As String) As Boolean
        Dim i As Long
        Dim LetreTest As String
        VerifierValeurNumeriqueSaisie = True
        ' The parameter is ByVal, so the trimming stays local.
        Texte = LTrim(Texte)
        Texte = RTrim(Texte)
        ' Empty or all-space text skips the loop and returns True, and a lowercase e is rejected.
        For i = 1 To Len(Texte)
            LetreTest = Mid(Texte, i, 1)
            Select Case LetreTest
                Case "0" : Continue For
                Case "1" : Continue For
                Case "2" : Continue For
                Case "3" : Continue For
                Case "4" : Continue For
                Case "5" : Continue For
                Case "6" : Continue For
                Case "7" : Continue For
                Case "8" : Continue For
                Case "9" : Continue For
                Case "E" : Continue For
                Case "+" : Continue For
                Case "-" : Continue For
                Case "."
                    Continue For
                Case ","
                    Continue For
                Case Else
                    VerifierValeurNumeriqueSaisie = False
                    Exit For
            End Select
        Next i
    End Function

    ''' <summary>
    ''' Computes a Gini index for each row from the class centres typed into Panel3. The result is
    ''' written to column 1 and the column count is reduced to 1.
    ''' </summary>
    Private Sub CalculerIndiceGini(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        '//Calcul de l'indice de Gini
        Dim kLigne, kColonne1, kColonne2, nListBox As Long
        Dim Valeur1, Valeur2 As Double
        Dim Controles As Object
        Dim TexteValeur As String
        Dim Valeur, Numerateur, Denominateur, Indicateur As Double
        ' Index 0 is unused, and one slot per text box is filled in the order
        ' GiniCentreClassesLister added them, which matches the column order.
        Dim NumColonnes(CLng(Fform2.Panel3.Controls.Count + 1)) As Double

        '//Récupération des valeurs NC dans la listbox
        Controles = Fform2.Panel3.Controls
        nListBox = 0
        For Each Controle As Object In Controles
            nListBox = nListBox + 1
            TexteValeur = Controle.text
            ' Val reads only a dot as the decimal separator, so "2,5" becomes "2.5" and then 2.5.
            TexteValeur = Replace(TexteValeur, ",", ".")
            NumColonnes(nListBox) = Val(TexteValeur)
        Next

        '//Modifie la matrice ligne TableauStat par calcul des indices de Gini
        For kLigne = 1 To nLignesFIJ
            Numerateur = 0
            Denominateur = 0

            '//Calcul du numérateur et du dénominateur
            For kColonne1 = 1 To nColonnesFIJ
                Valeur1 = FIJ(kLigne, kColonne1)
                Numerateur += NumColonnes(kColonne1) * Valeur1
                Denominateur += Valeur1
            Next kColonne1

            If Denominateur = 0 Then
                Numerateur = -1.0E+99
            Else
                Numerateur /= Denominateur
            End If

            '//Calcul de la somme des différences et de l'indicateur de Gini
            Indicateur = 0
            ' The sum covers every ordered pair, |centre difference| × both values. In the
            ' example, the pairs (1,2) and (2,1) each add 1×3×1, so the indicator is 6.
            For kColonne1 = 1 To nColonnesFIJ
                For kColonne2 = 1 To nColonnesFIJ
                    Valeur1 = FIJ(kLigne, kColonne1)
                    Valeur2 = FIJ(kLigne, kColonne2)
                    If Valeur1 = -1.0E+99 Or Valeur2 = -1.0E+99 Then
                        ' A missing value jumps past the remaining pairs and the division. Only
                        ' after this jump do Valeur1 or Valeur2 hold a marker, which makes the
                        ' test at the label fire.
                        GoTo VoirSuite
                    End If
                    Valeur = Math.Abs(NumColonnes(kColonne1) - NumColonnes(kColonne2))
                    Valeur *= Valeur1 * Valeur2
                    Indicateur += Valeur
                Next kColonne2
            Next kColonne1
            If Numerateur = 0 Then
                FI(kLigne) = -1.0E+99
            Else
                ' In the example, 2 × 4 × 3 × 1.25 = 30, so the index is 6/30 × 100 = 20.
                Denominateur = 2 * Denominateur * (Denominateur - 1) * Numerateur
                If Denominateur = 0 Then
                    FI(kLigne) = -1.0E+99
                Else
                    FI(kLigne) = Indicateur / Denominateur * 100
                End If
            End If
VoirSuite:
            If Valeur1 = -1.0E+99 Or Valeur2 = -1.0E+99 Then FI(kLigne) = -1.0E+99
        Next kLigne

        ' FI is overwritten with the indices. Array elements are shared with the caller, so the
        ' caller's base copy changes too.
        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(FI(kLigne), 4)
        Next kLigne
        nColonnesFIJ = 1
    End Sub


    ''' <summary>
    ''' Adds one right-aligned text box per checked variable, stacked 22 pixels apart. Each is
    ''' prefilled with the checked item's name in upper case, keeping only what follows its first
    ''' "C=" if there is one.
    ''' </summary>
    Private Sub GiniCentreClassesLister(nColonnesFIJ As Long)
        Dim i As Long
        Dim kColonne As Long
        Dim Tclasse As String
        Fform2.Panel3.Controls.Clear()
        i = 0
        For kColonne = 1 To nColonnesFIJ
            i = i + 1
            Dim bouton As New TextBox
            Fform2.Panel3.Controls.Add(bouton)
            ' CheckedItems follows list order, as CheckedIndices did in RassemblerDonnees.
            ' nColonnesFIJ must not exceed the number of checked items.
            Tclasse = Fform2.CheckedListBox1.CheckedItems.Item(kColonne - 1)
            Tclasse = UCase(Tclasse)
            Dim p As Long
            ' For example, "pop c=5" becomes "POP C=5", and the box shows "5".
            p = InStr(1, Tclasse, "C=")
            If p > 0 Then Tclasse = Mid(Tclasse, p + 2)
            bouton.Text = Tclasse
            bouton.Height = 16
            bouton.Width = Fform2.Panel3.Width - 20
            bouton.Top = (i - 1) * 22
            bouton.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Next
    End Sub
    
    ''' <summary>
    ''' Replaces each row with the sum of its squared shares, multiplied by 100. Shares of 0.75 and
    ''' 0.25 give 62.5, equal shares over 4 columns give 25, and a single non-zero column gives 100.
    ''' </summary>
    Private Sub CalculerIndiceSpécialisation(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        '//Calcul de l'indice de spécialisation pour chaque ligne
        Dim Valeur, Sum, Cps As Double
        Dim kLigne, kColonne As Long
        Dim TVIJ(nLignesFIJ) As Double
        ' FI is recomputed as the row sum of the selected columns, so any base variable is ignored
        ' by this index.
        For kLigne = 1 To nLignesFIJ
            FI(kLigne) = 0
            For kColonne = 1 To nColonnesFIJ
                FI(kLigne) = FI(kLigne) + FIJ(kLigne, kColonne)
            Next kColonne
        Next kLigne

        For kLigne = 1 To nLignesFIJ
            Cps = 0
            For kColonne = 1 To nColonnesFIJ
                Valeur = FIJ(kLigne, kColonne)
                Sum = FI(kLigne)
                If Sum = 0 Then
                    Cps = -1.0E+99
                    Exit For
                Else
                    ' Missing cells add nothing, and a zero row sum marks the row missing.
                    If Valeur <> -1.0E+99 Then Cps += (((Valeur / Sum) * (Valeur / Sum)))
                End If
            Next kColonne
            If Cps <> -1.0E+99 Then
                TVIJ(kLigne) = Cps * 100
            Else
                TVIJ(kLigne) = -1.0E+99
            End If
        Next kLigne

        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(TVIJ(kLigne), 4)
        Next kLigne
        nColonnesFIJ = 1
    End Sub

    ''' <summary>
    ''' Computes half the sum of |row share − column share of the grand total| × 100. For example,
    ''' rows (3,1) and (1,3) have column totals 4 and 4 and a grand total of 8, so row 1 gives
    ''' |0.75−0.5| + |0.25−0.5| = 0.5, halved to 25.
    ''' </summary>
    Private Sub CalculerIndiceIsard(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        Dim Valeur, Vi, Vj, Cps As Double
        Dim kLigne, kColonne As Long
        Dim TVIJ(nLignesFIJ), TVIKSommeLignes(nColonnesFIJ) As Double
        Dim SommeColonnes As Double
        SommeColonnes = 0
        For kLigne = 1 To nLignesFIJ
            FI(kLigne) = 0
            For kColonne = 1 To nColonnesFIJ
                FI(kLigne) = FI(kLigne) + FIJ(kLigne, kColonne)
            Next kColonne
            SommeColonnes += FI(kLigne)
        Next kLigne
        ' Column totals over all kept rows, compared below with each row's own profile.
        For kColonne = 1 To nColonnesFIJ
            TVIKSommeLignes(kColonne) = 0
            For kLigne = 1 To nLignesFIJ
                TVIKSommeLignes(kColonne) = TVIKSommeLignes(kColonne) + FIJ(kLigne, kColonne)
            Next kLigne
        Next kColonne

        For kLigne = 1 To nLignesFIJ
            Cps = 0
            For kColonne = 1 To nColonnesFIJ
                Valeur = FIJ(kLigne, kColonne)
                Vi = FI(kLigne)
                Vj = TVIKSommeLignes(kColonne)
                If Vi = 0 Or SommeColonnes = 0 Then
                    Cps = -1.0E+99
                    Exit For
                Else
                    ' A zero row sum or a zero grand total marks the row missing, and missing
                    ' cells are skipped.
                    If Valeur <> -1.0E+99 Then Cps += Math.Abs(Valeur / Vi - Vj / SommeColonnes)
                End If
            Next kColonne
            If Cps <> -1.0E+99 Then
                TVIJ(kLigne) = (Cps / 2) * 100
            Else
                TVIJ(kLigne) = -1.0E+99
            End If
        Next kLigne
        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(TVIJ(kLigne), 4)
        Next
        nColonnesFIJ = 1
    End Sub

    ''' <summary>
    ''' Computes the square root of the summed squared gaps between row shares and column shares,
    ''' multiplied by 100. With rows (3,1) and (1,3), row 1 gives sqrt(0.0625+0.0625) × 100 ≈
    ''' 35.3553.
    ''' </summary>
    Private Sub CalculerIndiceEuclidien(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        Dim Valeur, Vi, Vj, V, Cps As Double
        Dim kLigne, kColonne As Long
        Dim TVIJ(nLignesFIJ), TVIKSommeLignes(nColonnesFIJ) As Double
        Dim SommeColonnes As Double
        SommeColonnes = 0
        For kLigne = 1 To nLignesFIJ
            FI(kLigne) = 0
            For kColonne = 1 To nColonnesFIJ
                FI(kLigne) = FI(kLigne) + FIJ(kLigne, kColonne)
            Next kColonne
            SommeColonnes += FI(kLigne)
        Next kLigne
        For kColonne = 1 To nColonnesFIJ
            TVIKSommeLignes(kColonne) = 0
            For kLigne = 1 To nLignesFIJ
                TVIKSommeLignes(kColonne) = TVIKSommeLignes(kColonne) + FIJ(kLigne, kColonne)
            Next kLigne
        Next kColonne

        For kLigne = 1 To nLignesFIJ
            Cps = 0
            For kColonne = 1 To nColonnesFIJ
                Valeur = FIJ(kLigne, kColonne)
                Vi = FI(kLigne)
                Vj = TVIKSommeLignes(kColonne)
                If Vi = 0 Or SommeColonnes = 0 Then
                    Cps = -1.0E+99
                    Exit For
                Else
                    If Valeur <> -1.0E+99 Then
                        ' The gap uses the same row and column shares as the Isard index, but the
                        ' gaps are squared instead of taken as absolute values.
                        V = Valeur / Vi - Vj / SommeColonnes
                        Cps += V * V
                    End If
                End If
            Next kColonne
            If Cps <> -1.0E+99 Then
                If Cps >= 0 Then
                    TVIJ(kLigne) = Math.Sqrt(Cps) * 100
                Else
                    TVIJ(kLigne) = -1.0E+99
                End If
            Else
                TVIJ(kLigne) = -1.0E+99
            End If
        Next kLigne
        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(TVIJ(kLigne), 4)
        Next kLigne
        nColonnesFIJ = 1
    End Sub

    ''' <summary>
    ''' Computes the entropy of the row's shares, divided by the log of the number of non-zero
    ''' shares and multiplied by 100. Shares of 0.5 and 0.5 give ln2/ln2 = 1, so 100.
    ''' </summary>
    Private Sub CalculerIndiceEntropie(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        Dim Valeur, Vi, Sum, Cps As Double
        Dim kLigne, kColonne, kEffectif As Long
        Dim TVIJ(nLignesFIJ) As Double
        For kLigne = 1 To nLignesFIJ
            FI(kLigne) = 0
            For kColonne = 1 To nColonnesFIJ
                FI(kLigne) = FI(kLigne) + FIJ(kLigne, kColonne)
            Next kColonne
        Next kLigne

        '//Mesure l'Entropie en fonction du nombre de variables parlantes
        For kLigne = 1 To nLignesFIJ
            Cps = 0
            kEffectif = 0
            For kColonne = 1 To nColonnesFIJ
                Valeur = FIJ(kLigne, kColonne)
                Sum = FI(kLigne)
                If Sum = 0 Then
                    Cps = -1.0E+99
                    GoTo VoirSuite
                Else
                    If Valeur <> -1.0E+99 Then
                        Vi = Valeur / Sum
                        ' Zero shares are skipped, because their terms would need Log(0), and they
                        ' do not count in kEffectif.
                        If Vi <> 0 Then
                            kEffectif += 1
                            Cps += Vi * Math.Log(Vi)
                        End If
                    End If
                End If
            Next kColonne
            ' With a single non-zero share, kEffectif is 1 and Log(1) is 0, so Cps becomes 0/0
            ' (NaN). It fails the >= 0 test below and ends up missing.
            Cps = -Cps / (Math.Log(kEffectif))
VoirSuite:
            If Cps <> -1.0E+99 Then
                If Cps >= 0 Then
                    TVIJ(kLigne) = Cps * 100
                Else
                    TVIJ(kLigne) = -1.0E+99
                End If
            Else
                TVIJ(kLigne) = -1.0E+99
            End If

        Next kLigne
        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(TVIJ(kLigne), 4)
        Next kLigne
        nColonnesFIJ = 1
    End Sub

    ''' <summary>
    ''' Computes the squared gap between each row share and column share, weighted by the grand
    ''' total over the column total, summed and multiplied by 100. With rows (3,1) and (1,3), each
    ''' term is 0.0625 × 2, so row 1 gives 25.
    ''' </summary>
    Private Sub CalculerIndiceKhi2(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, ByRef nColonnesFIJ As Long)
        Dim Valeur, Vi, Vj, V, Sum, Cps As Double
        Dim kLigne, kColonne As Long
        Dim TVIJ(nLignesFIJ), TVIKSommeLignes(nColonnesFIJ) As Double
        Dim SommeColonnes As Double
        SommeColonnes = 0
        For kLigne = 1 To nLignesFIJ
            FI(kLigne) = 0
            For kColonne = 1 To nColonnesFIJ
                FI(kLigne) = FI(kLigne) + FIJ(kLigne, kColonne)
            Next kColonne
            SommeColonnes += FI(kLigne)
        Next kLigne
        For kColonne = 1 To nColonnesFIJ
            TVIKSommeLignes(kColonne) = 0
            For kLigne = 1 To nLignesFIJ
                TVIKSommeLignes(kColonne) = TVIKSommeLignes(kColonne) + FIJ(kLigne, kColonne)
            Next kLigne
        Next kColonne

        For kLigne = 1 To nLignesFIJ
            Cps = 0
            For kColonne = 1 To nColonnesFIJ
                Valeur = FIJ(kLigne, kColonne)
                Vi = FI(kLigne)
                Vj = TVIKSommeLignes(kColonne)
                If Vi = 0 Or SommeColonnes = 0 Or Vj = 0 Then
                    Cps = -1.0E+99
                    Exit For
                Else
                    If Valeur <> -1.0E+99 Then
                        ' A zero column total is tested first, so this division never divides by
                        ' zero, and the row is marked missing instead.
                        Sum = SommeColonnes / Vj
                        V = Valeur / Vi - Vj / SommeColonnes
                        V *= V
                        Cps += V * Sum
                    End If
                End If
            Next kColonne
            If Cps <> -1.0E+99 Then
                If Cps >= 0 Then
                    TVIJ(kLigne) = Cps * 100
                Else
                    TVIJ(kLigne) = -1.0E+99
                End If
            Else
                TVIJ(kLigne) = -1.0E+99
            End If
        Next kLigne
        For kLigne = 1 To nLignesFIJ
            FIJ(kLigne, 1) = Math.Round(TVIJ(kLigne), 4)
        Next kLigne
        nColonnesFIJ = 1
    End Sub

    ''' <summary>
    ''' Shows the pooled percentage of each column, then replaces each cell with its row percentage
    ''' minus that pooled value.
    ''' </summary>
    Private Sub CalculerDistancesPourcentagesMoyens(ByRef FIJ(,) As Double, FI() As Double, nLignesFIJ As Long, nColonnesFIJ As Long, NomsVariablesSelectionnees() As String)
        '//Calcul des distances de la moyenne
        '//----------------------------------
        Dim kLigne, kColonne, LongChaine As Long
        Dim Msg, Colonne As String
        Dim kColonneMax, nValeursNulles As Long
        Dim PM(nColonnesFIJ) As Double
        Dim SumFI As Double

        '//Calcule le poids des colonnes du tableau de synthèse base pourcentage (PM)
        SumFI = 0
        ' Only rows with a non-zero base contribute. The column totals are divided by the sum of
        ' the bases, not by the sum of the columns.
        For kLigne = 1 To nLignesFIJ
            If FI(kLigne) <> 0 Then
                For kColonne = 1 To (nColonnesFIJ)
                    PM(kColonne) += FIJ(kLigne, kColonne)
                Next kColonne
                SumFI += FI(kLigne)
            End If
        Next kLigne
        kColonneMax = 0
        For kColonne = 1 To nColonnesFIJ
            LongChaine = Len(NomsVariablesSelectionnees(kColonne))
            kColonneMax = Math.Max(kColonneMax, LongChaine)
        Next kColonne
        Msg = ""
        Msg = RechercheResource("T0358") + " :" + vbCrLf + vbCrLf
        For kColonne = 1 To nColonnesFIJ
            ' With rows (3,1) and (1,3), both with a base of 4, each pooled value is 4/8 × 100 =
            ' 50. Names are padded to the longest one, so the values line up in the box.
            PM(kColonne) = (PM(kColonne) / SumFI) * 100
            Colonne = NomsVariablesSelectionnees(kColonne)
            Colonne += Space(kColonneMax - Len(Colonne))
            Msg += Colonne + " " + Str(Math.Round(PM(kColonne), 4)) + vbCrLf
        Next kColonne
        Msg += vbCrLf + RechercheResource("T0359") + vbCrLf
        Msg += RechercheResource("T0360") + vbCrLf
        Msg += RechercheResource("T0361")
        Fform2.GroupBox1.Hide()
        MsgBox(Msg, vbInformation, "Rennodex")

        '//Calcule les distances de la moyenne
        For kLigne = 1 To nLignesFIJ
            nValeursNulles = 0
            For kColonne = 1 To nColonnesFIJ
                If FI(kLigne) = 0 Then
                    FIJ(kLigne, kColonne) = -1.0E+99
                    nValeursNulles += 1
                Else
                    ' In the example, row 1, column 1 becomes 75 − 50 = 25.
                    FIJ(kLigne, kColonne) = (FIJ(kLigne, kColonne) / FI(kLigne)) * 100
                    FIJ(kLigne, kColonne) = Math.Round((FIJ(kLigne, kColonne) - PM(kColonne)), 4)
                End If
            Next kColonne
        Next kLigne
        ' As in CalculerPourcentages, the count here is the last row's count only.
        If nValeursNulles = 1 Then
            Msg = ""
            Msg = RechercheResource("T0355") + Str(nValeursNulles) + " " + RechercheResource("T0493") + Str(nLignesFIJ) + " " + RechercheResource("T0356") + vbCrLf
            Msg = Msg + RechercheResource("T0357") + vbCrLf + vbCrLf
            Msg += RechercheResource("T0354")
            MsgBox(Msg, MsgBoxStyle.Exclamation, "Rennodex")
        End If
    End Sub

    ''' <summary>
    ''' Adds the columns computed by the calculator to the statistics table, one variable per column
    ''' of FIJ, named after the selected variable (or the base variable for one-column indices)
    ''' and the option checked in Form2, or SuffixeIndice when given. Rows left out of the
    ''' calculation get the missing value.
    ''' </summary>
    Public Sub AjouterNouvellesVariablesDuCalculateur(NomVariableBasePourcentage As String, NomsVariablesSelectionnees() As String, IdenFIJ() As String, FIJ(,) As Double, nLignesFIJ As Long, nColonnesFIJ As Long, Optional SuffixeIndice As String = "")
        Dim Suffixe As String = ""
        Dim kColonne, kLigne As Long
        Dim Valeurs() As String
        Dim NomVariable As String

        ' The suffix comes from the checked option. A non-empty SuffixeIndice replaces it.
        If Fform2.RadioButton1.Checked Then Suffixe = "_PCT"
        If Fform2.RadioButton10.Checked Then Suffixe = "_DPM"
        ' The rate sits in column 1 only, so the other columns are never written.
        If Fform2.RadioButton2.Checked Then Suffixe = "_TVAM" : nColonnesFIJ = 1
        If Fform2.RadioButton3.Checked Then Suffixe = "_GINI"
        If Fform2.RadioButton4.Checked Then Suffixe = "_SPE"
        If Fform2.RadioButton5.Checked Then Suffixe = "_ISARD"
        If Fform2.RadioButton6.Checked Then Suffixe = "_EUCL"
        If Fform2.RadioButton7.Checked Then Suffixe = "_KHI2"
        If Fform2.RadioButton8.Checked Then Suffixe = "_ENTROPIE"
        If SuffixeIndice <> "" Then Suffixe = SuffixeIndice

        For kColonne = 1 To nColonnesFIJ
            ' The indices leave a single column that describes the whole selection, so it takes the
            ' base variable's name when there is one.
            If nColonnesFIJ = 1 And NomVariableBasePourcentage <> "" And Not Fform2.RadioButton1.Checked And Not Fform2.RadioButton2.Checked Then
                NomVariable = NomVariableBasePourcentage & Suffixe
            Else
                NomVariable = NomsVariablesSelectionnees(kColonne) & Suffixe
            End If
            ' Valeurs is 1-based and sized to the kept rows, matching IdenFIJ.
            ReDim Valeurs(nLignesFIJ)
            For kLigne = 1 To nLignesFIJ
                If FIJ(kLigne, kColonne) = -1.0E+99 Then
                    Valeurs(kLigne) = StringManquant
                Else
                    ' Str formats with a dot as the decimal separator and a leading space for
                    ' non-negative numbers.
                    Valeurs(kLigne) = Str(FIJ(kLigne, kColonne))
                End If
            Next kLigne
            ' Every result is stored as "TypeRapport", so a new variable gets the "_R_" extension.
            AjouterVariableCalculee(NomVariable, "TypeRapport", IdenFIJ, Valeurs, nLignesFIJ)
            ' The counter grows for every column written, including overwritten variables, and
            ' ReAfficherFenetreCarte uses it to select the newest items.
            nNouvellesVariablesCalculateur += 1
        Next kColonne
    End Sub

    ''' <summary>
    ''' Writes one variable into TabloStat and into the statistics carried by the map layers, by
    ''' identifier. A variable of the same name and type is overwritten; otherwise it is added at
    ''' the end of the list. Identifiers absent from Iden() get StringManquant. Returns its rank.
    ''' </summary>
    Public Function AjouterVariableCalculee(NomVariable As String, TypeVariable As String, Iden() As String, Valeurs() As String, nValeurs As Long) As Long
        Dim NumVar, i, k, NumCalque As Long
        Dim Extension As String = "_R_"
        Dim Table As New Dictionary(Of String, String)

        ' Any type other than the two listed keeps the "_R_" extension.
        Select Case TypeVariable
            Case "TypeQuantité" : Extension = "_Q_"
            Case "TypeNominal" : Extension = "_N_"
        End Select
        ' The first value wins when an identifier repeats, because later duplicates are not added.
        For i = 1 To nValeurs
            If Not Table.ContainsKey(Iden(i)) Then Table.Add(Iden(i), Valeurs(i))
        Next i

        NumVar = 0
        ' The match uses the name without extension together with the type, so a rerun of the same
        ' calculation overwrites the earlier variable.
        For i = 1 To NumVarStat
            If NomVarStatSansType(i) = NomVariable And TypeStat(i) = TypeVariable Then NumVar = i : Exit For
        Next i
        ' A new variable grows all the parallel name and type arrays by one slot together, so
        ' index NumVar stays valid in each of them.
        If NumVar = 0 Then
            NumVarStat += 1
            NumVar = NumVarStat
            NumColFichierStat += 1
            ReDim Preserve NomColFichierStat(NumColFichierStat)
            ReDim Preserve NomVarStat(NumVarStat)
            ReDim Preserve NomVarStatSansType(NumVarStat)
            ReDim Preserve TypeStat(NumVarStat)
            ReDim Preserve NouvelleVariable(NumVarStat)
            NomColFichierStat(NumColFichierStat) = NomVariable
            NomVarStat(NumVar) = NomVariable & Extension
            NomVarStatSansType(NumVar) = NomVariable
            TypeStat(NumVar) = TypeVariable
            NouvelleVariable(NumVar) = True
        End If

        For i = 1 To UBound(TabloStat)
            ' A row's value array grows only when it is too short, so existing values are kept.
            If UBound(TabloStat(i).ValeurStat) < NumVar Then ReDim Preserve TabloStat(i).ValeurStat(CInt(NumVar))
            ' TryGetValue writes the found value straight into the cell through its ByRef
            ' argument. On failure the cell gets StringManquant.
            If Not Table.TryGetValue(TabloStat(i).Iden, TabloStat(i).ValeurStat(NumVar)) Then TabloStat(i).ValeurStat(NumVar) = StringManquant
        Next i
        For NumCalque = 1 To NumCalquesAI
            With FondAI(NumCalque)
                For k = 1 To .NumUnitesCalqueAI
                    ' Layer units that have no statistics array are skipped and get no value.
                    If .DataCalque(k).Stat.ValeurStat IsNot Nothing Then
                        If UBound(.DataCalque(k).Stat.ValeurStat) < NumVar Then ReDim Preserve .DataCalque(k).Stat.ValeurStat(CInt(NumVar))
                        If Not Table.TryGetValue(.DataCalque(k).Iden, .DataCalque(k).Stat.ValeurStat(NumVar)) Then .DataCalque(k).Stat.ValeurStat(NumVar) = StringManquant
                    End If
                Next k
            End With
        Next NumCalque
        ' The flag is set even when an existing variable was overwritten.
        NouvellesVariablesAjoutees = True
        Return NumVar
    End Function

End Module
