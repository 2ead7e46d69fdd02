Partial Module TraceCarte

    ''' <summary>
    ''' C3b : cercles proportionnels
    ''' </summary>
    Sub C3b_CerclesDefinir(ByVal TypeAffichage As String)
        ' Keeps the current map type so it can be put back once the legend controls have been
        ' reset, since the type is set to "Rien" in between.
        Dim TypeCarteEncoursBis As String
        TypeCarteEncoursBis = TypeCarteEnCours

        Dim CercleMax As Long

        ' Count of kept units, and also the write position in CarteEnCercles, which is filled from
        ' index 1 with index 0 unused.
        Dim CercleN As Long
        ' Count of kept units whose value is exactly zero; if it equals CercleN nothing is
        ' classified.
        Dim CercleV As Long
        Dim ValeurStatCercleSignee2 As Double
        ' Late-bound Object variables, so the properties set below (visible, checkstate, minimum,
        ' value) are resolved at run time for each control type.
        Dim NumCheck, NumValeur As Object
        Dim NumC As Object
        Dim TotalControls As Integer
        Dim NumCheckLegendesCercles As Long
        Dim NumClassePourDefaut As Integer
        Dim NumDernierControl As Integer
        Dim IndiceLigneCarte, i, j As Long

        CercleN = 0
        CercleV = 0


        ' One slot per unit of the circle layer is the most ever needed; the array is trimmed to
        ' the kept count after the loop.
        CercleMax = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim CarteEnCercles(CercleMax)


        '# recherche du nombre de ligne statistiques non nulles
        For IndiceLigneCarte = 1 To CercleMax
            ' Only units whose statistics row was matched are kept, packed into slots 1..CercleN
            ' whatever their position in the layer.
            If FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.Matched = 1 Then
                CercleN = CercleN + 1
                '# memorisation de l'Identifiant 
                CarteEnCercles(CercleN).IdenCercle = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Iden

                '# memorisation du nom de l'unite
                CarteEnCercles(CercleN).NomCercle = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.Nom

                '# memorisation des coordonnees du point où sera centre le cercle
                CarteEnCercles(CercleN).CoordCercleAI.X = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).CoordAI(1).X
                CarteEnCercles(CercleN).CoordCercleAI.Y = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).CoordAI(1).Y

                '# memorisation coordonnees ecran du point où sera centre le cercle
                CarteEnCercles(CercleN).CoordCercleEcran.X = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).CoordEcran(1).X
                CarteEnCercles(CercleN).CoordCercleEcran.Y = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).CoordEcran(1).Y

                '# memorisation du sens et calcul du rayon
                ValeurStatCercleSignee2 = Val(FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.ValeurStat(NumVarSelectCercle))

                'sur une Grille
                If YaGrillePoints = True Then
                    ' On a point grid the value is averaged over the unit's points, e.g. 120 over
                    ' 4 points gives 30; the missing-value marker -1E99 is left as is so it is
                    ' still recognised below, and a zero point count leaves the value undivided.
                    If FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.nPointsBertin > 0 AndAlso ValeurStatCercleSignee2 <> -1.0E+99 Then
                        ValeurStatCercleSignee2 = ValeurStatCercleSignee2 / FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.nPointsBertin
                    End If
                End If

                'Passage au Signe
                If ValeurStatCercleSignee2 >= 0 Then
                    ' Zero counts as positive; the sign is kept apart because the circle size uses
                    ' only the absolute value.
                    CarteEnCercles(CercleN).ValeurStatPositive = True
                Else
                    CarteEnCercles(CercleN).ValeurStatPositive = False
                End If
                'On veut une taille de point proportionnelle à la valeur
                CarteEnCercles(CercleN).ValeurStatCercleAbs = Math.Abs(ValeurStatCercleSignee2)

                CarteEnCercles(CercleN).ValeurStatCercleSignee = ValeurStatCercleSignee2

                ' The colour variable is copied as text only when one is selected; otherwise an
                ' empty string is stored.
                If NumVarSelectCouleur > 0 Then
                    CarteEnCercles(CercleN).ValeurStatCouleur = FondAI(CalqueCarteCercle).DataCalque(IndiceLigneCarte).Stat.ValeurStat(NumVarSelectCouleur)
                Else
                    CarteEnCercles(CercleN).ValeurStatCouleur = ""
                End If

                CarteEnCercles(CercleN).ValeurStatPoids = ""

                'valeurs manquantes
                If CarteEnCercles(CercleN).ValeurStatCercleSignee = -1.0E+99 Then
                    ' A missing value releases its slot: lowering CercleN lets the next matched
                    ' unit overwrite it, e.g. values 5, missing, 3 end up in slots 1 and 2, and a
                    ' trailing one is cut off by the ReDim Preserve below.
                    CercleN = CercleN - 1
                ElseIf CarteEnCercles(CercleN).ValeurStatCercleAbs = 0 Then
                    ' Zero values stay in the list but are counted, both for the all-zero test and
                    ' for the rank stored in ClasseCercle(6).
                    CercleV = CercleV + 1
                End If
            End If
        Next

        ' Nothing below runs, and the legend and map type keep their state, when no matched unit
        ' has a value or when the zero count equals the number of units kept.
        If CercleN <> 0 AndAlso CercleV <> CercleN Then

            ' Parallel key array indexed 1..CercleN like CarteEnCercles; slot 0 stays 0 and is
            ' excluded from the sort.
            Dim ValeurStatCercleTrieeSignee(CercleN) As Double
            ' Drops the unused tail, including the record of a trailing missing value, so both
            ' arrays end at index CercleN.
            ReDim Preserve CarteEnCercles(CercleN)

            '#Tri des cercles suivant les valeurs
            For i = 1 To CercleN
                ValeurStatCercleTrieeSignee(i) = CarteEnCercles(i).ValeurStatCercleSignee
            Next

            ' Sorts keys and records together over positions 1..CercleN in ascending signed order,
            ' so negatives come first, e.g. -4, 2, 0 becomes -4, 0, 2 and the records follow the
            ' same order.
            System.Array.Sort(ValeurStatCercleTrieeSignee, CarteEnCercles, 1, CInt(CercleN))

            Dim EcartEnMax As Double
            ' Indices 1..6 receive the class breaks as ranks; index 6 is afterwards forced to the
            ' first rank after the zeros.
            Dim ClasseCercle(6) As Double
            Dim Npoints As Long
            Dim NumClassesCercleProportionnel As Integer

            'RAZ valeurs classes
            For j = 0 To 6
                ClasseCercle(j) = 0 'classe exacte
            Next

            '## recherche du nombre de valeurs differentes
            EcartEnMax = ValeurStatCercleTrieeSignee(1)
            ' Counts distinct values: in the ascending array each strict rise starts a new value,
            ' e.g. 1, 1, 3, 7, 7 gives 3; the first pass of the loop compares the first value with
            ' itself and adds nothing.
            Npoints = 1
            For i = 1 To CercleN
                If EcartEnMax < ValeurStatCercleTrieeSignee(i) Then
                    EcartEnMax = ValeurStatCercleTrieeSignee(i)
                    Npoints = Npoints + 1
                End If
            Next

            ' The class count is the distinct-value count capped at six, so it never exceeds the
            ' number of kept units.
            Select Case Npoints
                Case 1
                    NumClassesCercleProportionnel = 1
                Case 2
                    NumClassesCercleProportionnel = 2
                Case 3
                    NumClassesCercleProportionnel = 3
                Case 4
                    NumClassesCercleProportionnel = 4
                Case 5
                    NumClassesCercleProportionnel = 5
                Case Is > 5
                    NumClassesCercleProportionnel = 6
            End Select

            '###################################################################################

            C3_DiscretJenksCercles(ValeurStatCercleTrieeSignee, CercleN, NumClassesCercleProportionnel, ClasseCercle)

            ' Overrides the sixth break with the rank just past the zero-valued units, e.g. three
            ' zeros give 4; with no negative values this is the first nonzero unit in ascending
            ' order.
            ClasseCercle(6) = CercleV + 1
            If ClasseCercle(6) = 0 Then ClasseCercle(6) = 1

            '#Affichage des classes dans la zone Texte des 0
            For i = 2 To NumClassesCercleProportionnel
                ' A break equal to the one before is cleared to 0, which the legend code below
                ' treats as an empty class whose controls are hidden; e.g. breaks 12, 12, 5 become
                ' 12, 0, 5. The loop runs left to right, so a cleared break is compared as 0.
                If ClasseCercle(i - 1) = ClasseCercle(i) Then
                    ClasseCercle(i) = 0
                End If
            Next
            Dim Classe1, Classe2 As String
            Classe1 = ""
            ' The label text is the resource R145 followed by the rounded value computed next.
            Classe1 = RechercheResource("R145")

            ' Takes whichever end of the sorted records has the larger magnitude and shifts it by
            ' one before rounding: for -10..3 it gives abs(-10 - 1) = 11, for 1..40.4 it gives
            ' 41.4 rounded to 41. Str puts a leading space before non-negative numbers, and
            ' Math.Round rounds halves to even.
            If Math.Abs(CarteEnCercles(CercleN).ValeurStatCercleSignee) < Math.Abs(CarteEnCercles(1).ValeurStatCercleSignee) Then
                Classe2 = Str(Math.Round(Math.Abs(CarteEnCercles(1).ValeurStatCercleSignee - 1), 0))
            Else
                Classe2 = Str(Math.Round(Math.Abs(CarteEnCercles(CercleN).ValeurStatCercleSignee + 1), 0))
            End If

            Fform1.Label5.Text = Classe1 + Classe2
            Fform1.Label5.Show()
            ' TextBox12 keeps its text when CheckBox21 is checked; otherwise it receives the same
            ' value without the resource prefix.
            If Fform1.CheckBox21.CheckState <> CheckState.Checked Then ' ajout pour  afficher texte class 
                Fform1.TextBox12.Text = Classe2
            End If
            '###################################################################################

            TypeCarteEncours = "Rien"
            'Afficher les checkbox des legendes
            NumC = Fform1.Panel7.Controls
            ' Every control in Panel7 is first made visible so that groups hidden for an earlier
            ' map reappear; empty classes are hidden again below.
            For Each NumCheck In NumC
                NumCheck.visible = True
            Next

            'Pour les cartes comparatives, le numero de la carte à traiter
            NumClassePourDefaut = 1
            ' In multi-map mode the checked radio button selects column 2 to 5 of the default
            ' tables; the tests run in order, so the last checked one wins.
            If YaAffichageMultiple = True Then
                If Fform1.RadioButton44.Checked = True Then NumClassePourDefaut = 2
                If Fform1.RadioButton45.Checked = True Then NumClassePourDefaut = 3
                If Fform1.RadioButton46.Checked = True Then NumClassePourDefaut = 4
                If Fform1.RadioButton47.Checked = True Then NumClassePourDefaut = 5
            End If


            'Afficher les dernieres checkbox 16,15 ...
            'avec les valeur par defaut
            NumCheckLegendesCercles = 0
            ' CheckBoxes are numbered 1, 2, ... in collection order, and that number is the row
            ' read from CheckCerclesLegende; a stored 1 checks the box and anything else unchecks
            ' it.
            For Each NumCheck In NumC
                If NumCheck.GetType().Name = "CheckBox" Then
                    NumCheckLegendesCercles = NumCheckLegendesCercles + 1
                    If CheckCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) = 1 Then
                        '#Affichage d'un cercle
                        NumCheck.checkstate = CheckState.Checked
                    Else
                        NumCheck.checkstate = CheckState.Unchecked
                    End If
                End If
            Next

            'Afficher les valeurs 
            '16,15 ...
            TotalControls = NumC.count - 1

            'Pour les valeurs
            'avec les valeur par defaut
            NumCheckLegendesCercles = 0
            ' TotalControls starts at Count - 1 and drops by one for every control, so it is the
            ' current control's position counted from the end; positions 16, 13, 10, 7, 4 and 1
            ' receive breaks 1 to 6, one NumericUpDown per group of three controls.
            For Each NumCheck In NumC
                If NumCheck.GetType().Name = "NumericUpDown" Then
                    ' The range is set before the value, because a NumericUpDown rejects a value
                    ' outside Minimum..Maximum with an exception; each computed rank lies in
                    ' 1..CercleN.
                    NumCheck.minimum = 1
                    NumCheck.maximum = CercleN
                    NumCheckLegendesCercles = NumCheckLegendesCercles + 1
                    Select Case TotalControls

                        Case Is = 16
                            ' A positive break becomes the control value unless the saved default
                            ' for this row and map is other than -1, in which case the default is
                            ' used; a cleared break hides its group instead.
                            If ClasseCercle(1) > 0 Then
                                NumCheck.value = ClasseCercle(1)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                ' Hides and unchecks the three controls at positions 15 to 17 from
                                ' the end, the group holding this NumericUpDown; NumDernierControl
                                ' repeats the same end-relative numbering over the whole
                                ' collection, so with 18 controls these are the first three.
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 15 Or NumDernierControl = 16 Or NumDernierControl = 17 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If
                        Case Is = 13
                            ' Same rule for break 2, whose group sits at positions 12 to 14 from
                            ' the end.
                            If ClasseCercle(2) > 0 Then
                                NumCheck.value = ClasseCercle(2)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 12 Or NumDernierControl = 13 Or NumDernierControl = 14 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If

                        Case Is = 10
                            ' Same rule for break 3, group at positions 9 to 11 from the end.
                            If ClasseCercle(3) > 0 Then
                                NumCheck.value = ClasseCercle(3)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 9 Or NumDernierControl = 10 Or NumDernierControl = 11 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If
                        Case Is = 7
                            ' Same rule for break 4, group at positions 6 to 8 from the end.
                            If ClasseCercle(4) > 0 Then
                                NumCheck.value = ClasseCercle(4)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 6 Or NumDernierControl = 7 Or NumDernierControl = 8 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If
                        Case Is = 4
                            ' Same rule for break 5, group at positions 3 to 5 from the end.
                            If ClasseCercle(5) > 0 Then
                                NumCheck.value = ClasseCercle(5)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 3 Or NumDernierControl = 4 Or NumDernierControl = 5 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If
                        Case Is = 1
                            ' Same rule for break 6, whose group is the last three controls,
                            ' positions 0 to 2 from the end.
                            If ClasseCercle(6) > 0 Then
                                NumCheck.value = ClasseCercle(6)
                                If CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut) <> -1 Then
                                    NumCheck.value = CheckValeursCerclesLegende(NumCheckLegendesCercles, NumClassePourDefaut)
                                End If
                            Else
                                NumDernierControl = NumC.count - 1
                                For Each NumValeur In NumC
                                    If NumDernierControl = 0 Or NumDernierControl = 1 Or NumDernierControl = 2 Then
                                        NumValeur.visible = False
                                        If NumValeur.GetType().Name = "CheckBox" Then
                                            NumValeur.checkstate = CheckState.Unchecked
                                        End If
                                    End If
                                    NumDernierControl = NumDernierControl - 1
                                Next
                            End If
                    End Select
                End If
                ' Decremented for every control, not only NumericUpDowns, which keeps the
                ' end-relative position in step with the collection.
                TotalControls = TotalControls - 1
            Next
            ' Puts back the map type saved at the start.
            TypeCarteEncours = TypeCarteEncoursBis

        End If

    End Sub

    ''' <summary>
    ''' C3_DiscretJenksCercles
    ''' </summary>
    Public Sub C3_DiscretJenksCercles(ByVal ValCercles() As Double, ByVal NlignesStat As Long, ByVal Nclasses As Integer, ByRef Born() As Double)
        ' Declared outside the Try so the Catch can use it to fill every break with NlignesStat.
        Dim i As Long
        Try
            Dim variance As Double
            ' Vance(l, j) is the least total within-class sum of squares for splitting the first l
            ' descending values into j classes, and BornIndex(l, j) is the start of the last class
            ' in that split.
            Dim Vance(NlignesStat, Nclasses) As Double
            Dim BornIndex(NlignesStat, Nclasses) As Double
            ' Weights are all 1, so w counts values and the sums are unweighted.
            Dim matV(NlignesStat) As Double
            Dim Vec(NlignesStat) As Double

            Dim Ilig, l, m, i4, j, k, V As Long
            Dim s2, w, val As Double
            Dim s1, s, BornI() As Double

            ' Works on a copy, so sorting and reversing leave the caller's array untouched.
            For Ilig = 1 To NlignesStat
                Vec(Ilig) = ValCercles(Ilig)
            Next

            ' Positions 1..N are sorted ascending; slot 0 stays 0 and is outside the range.
            System.Array.Sort(Vec, 1, CInt(NlignesStat))

            ' With fewer values than classes no search is made; from C3b_CerclesDefinir this
            ' cannot occur, because the class count is capped by the number of distinct values.
            If NlignesStat < Nclasses Then
                C3_JenksNo(NlignesStat, Vec, Born)
                Exit Sub
            End If

            ' Descending order: Vec(1) is the largest value and Vec(N) the smallest, so class 1
            ' below holds the highest values.
            System.Array.Reverse(Vec, 1, NlignesStat)

            For Ilig = 1 To NlignesStat
                matV(Ilig) = 1
            Next

            ' A single value costs nothing in any number of classes; every longer prefix starts at
            ' 1E+99, so any real split replaces it.
            For l = 1 To Nclasses
                BornIndex(1, l) = 1
                Vance(1, l) = 0
                For k = 2 To NlignesStat
                    Vance(k, l) = 1.0E+99
                Next k
            Next l

            ' For each prefix 1..l, m moves the candidate start V of the last class from l back to
            ' 1 while s1, s2 and w accumulate Vec(V..l); s2 - s1*s1/w is their sum of squared
            ' deviations, e.g. 9 and 7 give 130 - 256/2 = 2.
            For l = 2 To NlignesStat
                s1 = 0
                s2 = 0
                w = 0
                For m = 1 To l
                    V = l - m + 1
                    val = Vec(V)
                    s2 = s2 + val * val * matV(V)
                    s1 = s1 + val * matV(V)
                    w = w + matV(V)
                    variance = s2 - s1 * s1 / w
                    ' The earlier classes then cover 1..V-1; when V is 1 nothing precedes it and
                    ' only the one-class cost below applies.
                    i4 = V - 1
                    If i4 <> 0 Then
                        For j = 1 To Nclasses
                            ' Keeps the cheaper of the current best and this class plus the best
                            ' (j-1)-class split of 1..V-1; on a tie the later candidate, which
                            ' starts earlier, is taken.
                            If j <> 1 AndAlso Not (Vance(l, j) < variance + Vance(i4, j - 1)) Then
                                BornIndex(l, j) = V
                                Vance(l, j) = variance + Vance(i4, j - 1)
                            End If
                            If (j - 1) = 0 Then Vance(i4, j - 1) = 0
                        Next j
                    End If
                Next m
                ' After the inner loop V has reached 1, so variance covers the whole prefix and is
                ' its one-class cost.
                BornIndex(l, 1) = 1
                Vance(l, 1) = variance
            Next l


            ' Backtracks from the full list: each pass takes the class ending at l = k - 1, finds
            ' its start k and stores in Born(i4 - 1) the value just before it, the smallest value
            ' of the class above.
            m = Nclasses
            k = NlignesStat + 1

            For j = 1 To Nclasses
                i4 = m - j + 1
                l = k - 1
                If l <= 0 Then Exit Sub
                k = BornIndex(l, i4)
                Born(i4 - 1) = Vec(k - 1)
            Next j

            ' Fixes both ends: Born(Nclasses) is the smallest value and Born(0) the largest,
            ' replacing the Vec(0) written when the first class was reached.
            Born(Nclasses) = Vec(NlignesStat)
            Born(0) = Vec(1)


            ReDim BornI(Nclasses)

            ' Finds the position of each break value in descending Vec; with repeated values the
            ' last, lowest position is kept.
            For k = 1 To NlignesStat
                For j = 0 To Nclasses
                    If Born(j) = Vec(k) Then
                        BornI(j) = k
                    End If
                Next
            Next

            ' Converts descending positions to ascending ranks, N - k + 1, to match the caller's
            ' sorted records; e.g. descending 9, 7, 7, 4, 1 puts 7 last at position 3, giving rank
            ' 3, the first 7 in ascending order.
            For j = 0 To Nclasses
                Born(j) = NlignesStat - BornI(j) + 1
            Next

            ' Born(0) is rank N; when it exceeds Born(1) the breaks move up one so Born(1) becomes
            ' N, e.g. ranks 5, 3, 2, 1 in Born(0..3) become 5, 3, 2 in Born(1..3), and the rank of
            ' the smallest value is dropped.
            If Born(0) > Born(1) Then
                For i = Nclasses To 1 Step -1
                    Born(i) = Born(i - 1)
                Next
            End If
        Catch
            ' On any error every break, including Born(0), becomes NlignesStat, the rank of the
            ' largest value.
            For i = 0 To Nclasses
                Born(i) = NlignesStat
            Next
        End Try
    End Sub

    ''' <summary>
    ''' C3_JenksNo
    ''' </summary>
    Public Sub C3_JenksNo(ByVal NlignesStat As Long, ByVal VecteurCopie() As Double, ByRef Born() As Double)
        ' The selector is this constant 6, tested against each case value in turn.
        Dim Nlig As Integer = 6


        Select Case Nlig
            ' Six rows: breaks count down from NlignesStat one rank at a time, and slot 7 repeats
            ' the last rank.
            Case CInt(NlignesStat)
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 2
                Born(4) = NlignesStat - 3
                Born(5) = NlignesStat - 4
                Born(6) = NlignesStat - 5
                Born(7) = NlignesStat - 5
            ' Same countdown for five rows, with the last rank repeated in the remaining slots.
            Case 5
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 2
                Born(4) = NlignesStat - 3
                Born(5) = NlignesStat - 4
                Born(6) = NlignesStat - 4
                Born(7) = NlignesStat - 4
            Case 4
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 2
                Born(4) = NlignesStat - 3
                Born(5) = NlignesStat - 3
                Born(6) = NlignesStat - 3
                Born(7) = NlignesStat - 3
            Case 3
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 2
                Born(4) = NlignesStat - 2
                Born(5) = NlignesStat - 2
                Born(6) = NlignesStat - 2
                Born(7) = NlignesStat - 2
            Case 2
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 1
                Born(4) = NlignesStat - 1
                Born(5) = NlignesStat - 1
                Born(6) = NlignesStat - 1
                Born(7) = NlignesStat - 1
            Case 1
                Born(1) = NlignesStat
                Born(2) = NlignesStat
                Born(3) = NlignesStat
                Born(4) = NlignesStat
                Born(5) = NlignesStat
                Born(6) = NlignesStat
                Born(7) = NlignesStat
        End Select
    End Sub

End Module
