' Handles two jobs for the MGO form: dropping or completing a click-driven row or column
' selection, and running a principal component analysis on a numeric table. ANCOMP_MGO runs the
' analysis as a fixed chain: correlation matrix, Householder reduction to tridiagonal form, QL
' diagonalisation, then projection of variables and observations onto the retained factors. The
' steps share work arrays passed by reference (AcpOut, AcpWork1, AcpWork2, AcpZed), and what those
' arrays hold changes from step to step, so the steps must run in this order. Any step can set
' ErreurTraitement, and once it is set every later step is skipped. Results go into module-level
' arrays, scaled by 1000 and rounded.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ModuleMGO


    ''' <summary>
    ''' Abandons the current click selection. Every start, end and transfer index goes back to 0,
    ''' the grid is recalculated and redrawn, and the selection controls are hidden.
    ''' </summary>
    Public Sub ErreurIndexClicMGO()

        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0
        IndexColonneDebutSelect = 0
        IndexColonneFinSelect = 0
        IndexColonneTransfertSelect = 0
        ReCalculerReAfficherMGO()
        FormMGO.Button1.Hide()
        FormMGO.Button1.Hide()
        FormMGO.Button2.Hide()
        FormMGO.Button11.Hide()
        FormMGO.Label1.Text = ""
        FormMGO.Panel6.Hide()

    End Sub

    Public Sub PermuterParSecondClic()

        ' The pending permutation type is cleared before the permutation runs, so the second click
        ' uses it up. A later click, unless the type is set again, only tidies the interface in
        ' the Else branch.
        If TypePermutation = "lignes" Then
            TypePermutation = ""
            PermutationsLignes()
        ElseIf TypePermutation = "colonnes" Then
            TypePermutation = ""
            PermutationsColonnes()

        Else
            FormMGO.Label1.Text = ""
            FormMGO.Label1.Hide()
            FormMGO.Button1.Hide()
            FormMGO.Button2.Hide()
            FormMGO.Button11.Hide()
        End If

    End Sub


End Module

Module ModuleMGO_ACP

    '**********************************************
    '   MODULE POUR L'ANALYSE EN COMPOSANTES PRINCIPALES
    '**********************************************

    Public Sub ANCOMP_MGO(ByVal NomsVariablesSelectionnees() As String, ByVal IdenFI() As String, ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NomFI() As String, ByRef ErreurTraitement As Boolean)

        ' FIJ holds CARDI observations (rows) by CARDJ variables (columns), indexed from 1, and
        ' index 0 is unused in every array here.
        Dim InertieTotale As Double
        Dim i, k As Long
        Dim q As Long

        ' These are placeholders only; each callee re-dimensions the array it receives ByRef.
        Dim AcpOut(0, 0) As Double
        Dim AcpWork1(0) As Double
        Dim AcpWork2(0) As Double
        Dim AcpZed(0, 0) As Double
        Dim MatInertie(0, 0) As Double
        Dim AcpCoord(0, 0) As Double

        NFacteursPossibles = 0

        InertieTotale = 0

        ' k is passed as CARDI2 and comes back equal to CARDI, then is reused as a loop counter.
        k = 0
        ' Arrays are reference types, so passing FIJ ByVal still lets AcpCorrel_MGO overwrite the
        ' caller's elements with z-scores. AcpProjObs_MGO below depends on FIJ holding those
        ' standardised values.
        AcpCorrel_MGO(FIJ, FI, FJ, CARDI, CARDJ, AcpOut, AcpWork1, AcpWork2, MatInertie, k, ErreurTraitement)

        'En repartant de MatInertie
        If Not ErreurTraitement Then
            AcpReduc_MGO(CARDI, CARDJ, AcpOut, AcpWork1, AcpWork2, AcpZed, ErreurTraitement)
            If Not ErreurTraitement Then
                Diagonalisation_MGO(CARDI, CARDJ, AcpOut, AcpWork1, AcpWork2, AcpZed, NFacteursPossibles, InertieTotale, ErreurTraitement)
                If Not ErreurTraitement Then
                    AcpProjVar_MGO(CARDI, CARDJ, AcpOut, AcpWork1, AcpWork2, AcpZed, ErreurTraitement)
                    If Not ErreurTraitement Then
                        AcpProjObs_MGO(CARDI, CARDJ, FIJ, AcpWork1, AcpWork2, AcpZed, AcpCoord, NFacteursPossibles, ErreurTraitement)
                        If Not ErreurTraitement Then
                            ' Loadings are stored times 1000 and rounded, e.g. 0.8734 becomes 873.
                            ' Math.Round with no mode rounds halves to even, so 872.5 becomes 872.
                            ReDim AcpCoordVarMGO(CARDJ, NFacteursPossibles)
                            For i = 1 To CARDJ
                                For q = 1 To NFacteursPossibles
                                    AcpCoordVarMGO(i, q) = Math.Round(AcpOut(i, q) * 1000)
                                Next q
                            Next i
                            ' Observation coordinates were already scaled and rounded in
                            ' AcpProjObs_MGO, so they are copied unchanged next to their
                            ' identifiers.
                            ReDim AcpCoordMGO(CARDI, NFacteursPossibles)
                            ReDim AcpIdenMGO(CARDI)
                            NumLignesAcp = CARDI
                            NumColAcp = NFacteursPossibles
                            For k = 1 To NumLignesAcp
                                AcpIdenMGO(k) = IdenFI(k)
                                For q = 1 To NumColAcp
                                    AcpCoordMGO(k, q) = AcpCoord(k, q)
                                Next q
                            Next k
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub AcpCorrel_MGO(ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef MatInertie(,) As Double, ByRef CARDI2 As Long, ByRef ErreurTraitement As Boolean)

        ' Leaves column means in AcpWork1, population standard deviations in AcpWork2 and the
        ' correlation matrix in AcpOut, with a copy in MatInertie. On exit FIJ holds z-scores.
        Dim emach, Tempo As Double
        Dim k, j, ii, jj As Long

        ReDim AcpOut(CARDJ, CARDJ)
        ReDim AcpWork1(CARDJ)
        ReDim AcpWork2(CARDJ)
        ReDim MatInertie(CARDJ, CARDJ)

        emach = 0.0000000001

        For k = 1 To CARDJ
            AcpWork1(k) = 0
            ' CARDI2 is reset for each column and counts rows, so afterwards it equals CARDI. It
            ' is zero only when there are no rows, which is reported as an error.
            CARDI2 = 0
            For j = 1 To CARDI
                AcpWork1(k) = AcpWork1(k) + FIJ(j, k)
                CARDI2 = CARDI2 + 1
            Next j
            If CARDI2 = 0 Then
                ErreurTraitement = True
                Exit Sub
            Else
                AcpWork1(k) = AcpWork1(k) / CARDI2
            End If
        Next k

        For k = 1 To CARDJ

            AcpWork2(k) = 0
            For j = 1 To CARDI
                Tempo = FIJ(j, k) - AcpWork1(k)
                AcpWork2(k) = AcpWork2(k) + Tempo * Tempo
            Next j
            If CARDI2 = 0 Then
                ErreurTraitement = True
                Exit Sub
            Else
                ' Divides by n, not n-1, which gives the population variance.
                AcpWork2(k) = AcpWork2(k) / CARDI2
            End If

            If AcpWork2(k) < 0 Then
                ErreurTraitement = True
                Exit Sub
            End If

            AcpWork2(k) = Math.Sqrt(AcpWork2(k))
            ' A constant column has a standard deviation of 0. Replacing it with 1 avoids a
            ' division by zero, and every standardised value of that column becomes 0.
            If AcpWork2(k) <= emach Then AcpWork2(k) = 1
        Next k

        ' Dividing by sqrt(n)·sd makes the dot product of two columns equal their correlation.
        ' Example with values 2, 4, 6: mean 4, sd 1.633, so 2 becomes -2/(1.732·1.633) = -0.707.
        ' The column's squared sum is 0.5+0+0.5 = 1.
        For j = 1 To CARDI
            For k = 1 To CARDJ
                If CARDI2 >= 0 Then
                    If (Math.Sqrt(CARDI2) * AcpWork2(k)) <> 0 Then
                        FIJ(j, k) = (FIJ(j, k) - AcpWork1(k)) / (Math.Sqrt(CARDI2) * AcpWork2(k))
                    Else
                        ErreurTraitement = True
                        Exit Sub
                    End If
                Else
                    ErreurTraitement = True
                    Exit Sub
                End If
            Next k
        Next j

        ' Only the upper triangle is summed and then mirrored. Diagonals are set to 1 rather than
        ' computed, and this loop stops at CARDJ-1, so the last diagonal is set after it.
        For ii = 1 To CARDJ - 1
            AcpOut(ii, ii) = 1
            For jj = ii + 1 To CARDJ
                AcpOut(ii, jj) = 0
                For j = 1 To CARDI
                    AcpOut(ii, jj) = AcpOut(ii, jj) + FIJ(j, ii) * FIJ(j, jj)
                Next j
                AcpOut(jj, ii) = AcpOut(ii, jj)
            Next jj
        Next ii

        AcpOut(CARDJ, CARDJ) = 1
        For j = 1 To CARDJ
            For k = 1 To CARDJ
                MatInertie(j, k) = AcpOut(j, k)
            Next k
        Next j

        ' Multiplying by sqrt(n)·sd/sd, which is sqrt(n), turns each value into (x-mean)/sd. In
        ' the example, -0.707 becomes -1.225.
        For j = 1 To CARDI
            For k = 1 To CARDJ
                If CARDI2 >= 0 Then
                    If AcpWork2(k) <> 0 Then
                        FIJ(j, k) = FIJ(j, k) * (Math.Sqrt(CARDI2) * AcpWork2(k)) / AcpWork2(k)
                    Else
                        ErreurTraitement = True
                        Exit Sub
                    End If
                Else
                    ErreurTraitement = True
                    Exit Sub
                End If
            Next k
        Next j


    End Sub

    Private Sub AcpReduc_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef AcpZed(,) As Double, ByRef ErreurTraitement As Boolean)

        ' Householder reduction of the symmetric matrix, working on its lower triangle copied into
        ' AcpZed. On exit AcpWork1 is the diagonal, AcpWork2(l) is the subdiagonal linking l-1 and
        ' l, and AcpZed holds the accumulated orthogonal transform whose columns become
        ' eigenvectors.
        Dim Cacafah, z, s, f, Tempo, t As Double
        Dim i, j, k, l, m, q As Long

        ReDim AcpZed(CARDJ, CARDJ)

        For i = 1 To CARDJ
            For k = 1 To i
                AcpZed(i, k) = AcpOut(i, k)
            Next k
        Next i
        If CARDJ = 1 Then GoTo 40
        ' Rows are reduced from the last (l = CARDJ) down to l = 2. k is the last column to the
        ' left of the diagonal.
        For i = 2 To CARDJ
            l = CARDJ + 2 - i
            k = l - 1
            z = 0
            s = 0
            ' With k < 2, or a row that is already zero, nothing needs eliminating. z stays 0, so
            ' AcpWork1(l) = 0 tells the second phase to skip this row.
            If k < 2 Then GoTo 10
            ' The row is divided by its absolute sum s so that the squares in z cannot overflow or
            ' underflow.
            For m = 1 To k
                s = s + Math.Abs(AcpZed(l, m))
            Next m
            If s = 0 Then GoTo 10
            GoTo 20
10:         AcpWork2(l) = AcpZed(l, k)
            GoTo 30

20:         If s = 0 Then
                ErreurTraitement = True
                Exit Sub
            End If
            For m = 1 To k
                AcpZed(l, m) = AcpZed(l, m) / s
                z = z + AcpZed(l, m) * AcpZed(l, m)
            Next m
            f = AcpZed(l, k)
            If f >= 0 Then
                Cacafah = 1
            Else

                Cacafah = -1
            End If
            If z < 0 Then
                ErreurTraitement = True
                Exit Sub
            End If
            ' Tempo takes the sign opposite to f, so f - Tempo adds magnitudes instead of
            ' cancelling. Example: f = 3 and z = 25 give Tempo = -5, AcpZed(l,k) = 8 and z = 40.
            Tempo = Math.Abs(Math.Sqrt(z)) * Cacafah * -1
            AcpWork2(l) = s * Tempo
            z = z - f * Tempo
            AcpZed(l, k) = f - Tempo
            f = 0
            If z = 0 Then
                ErreurTraitement = True
                Exit Sub
            End If
            ' Builds A·u/H in AcpWork2 by reading only the stored lower triangle, with row entries
            ' for m <= j and column entries for m > j. It also saves u/H in column l for the
            ' accumulation phase.
            For j = 1 To k
                AcpZed(j, l) = AcpZed(l, j) / z
                Tempo = 0
                For m = 1 To j
                    Tempo = Tempo + AcpZed(j, m) * AcpZed(l, m)
                Next m
                q = j + 1
                If k >= q Then
                    For m = q To k
                        Tempo = Tempo + AcpZed(m, j) * AcpZed(l, m)
                    Next m
                End If
                AcpWork2(j) = Tempo / z
                f = f + AcpWork2(j) * AcpZed(l, j)
            Next j
            If z + z = 0 Then
                ErreurTraitement = True
                Exit Sub
            End If
            ' After this, AcpWork2 becomes p - t·u, and the rank-two update below is applied to
            ' the lower triangle only.
            t = f / (z + z)
            For j = 1 To k
                f = AcpZed(l, j)
                Tempo = AcpWork2(j) - t * f
                AcpWork2(j) = Tempo
                For m = 1 To j
                    AcpZed(j, m) = AcpZed(j, m) - f * AcpWork2(m) - Tempo * AcpZed(l, m)
                Next m
            Next j
30:         AcpWork1(l) = z
        Next i
40:     AcpWork1(1) = 0
        ' The first row has no subdiagonal partner.
        AcpWork2(1) = 0

        ' Second phase: the saved transformations are multiplied together into AcpZed. AcpWork1(i)
        ' still holds H for row i until the line labelled 60 overwrites it with the diagonal.
        For i = 1 To CARDJ
            k = i - 1
            If AcpWork1(i) = 0 Then GoTo 60
            For j = 1 To k
                Tempo = 0

                For m = 1 To k

                    Tempo = Tempo + AcpZed(i, m) * AcpZed(m, j)
                Next m
                For m = 1 To k
                    AcpZed(m, j) = AcpZed(m, j) - Tempo * AcpZed(m, i)
                Next m
            Next j
60:         AcpWork1(i) = AcpZed(i, i)
            ' Once row i has been used, its row and column become the identity part of the growing
            ' transform.
            AcpZed(i, i) = 1
            If k < 1 Then GoTo 80
            For j = 1 To k
                AcpZed(i, j) = 0
                AcpZed(j, i) = 0
            Next j
80:     Next i

    End Sub

    Private Sub Diagonalisation_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef AcpZed(,) As Double, ByRef NFacteursPossibles As Integer, ByRef InertieTotale As Double, ByRef ErreurTraitement As Boolean)

        ' Implicit shifted QL on the tridiagonal matrix. Eigenvalues end up in AcpWork1, and each
        ' rotation is also applied to AcpZed's columns so that they become the eigenvectors. The
        ' pairs are then sorted ascending and the number of factors is counted.
        Dim CALD1, mutuel, s, r, u, v, Cacafah, epsilon_Dble, Tempo, uu, vv As Double
        Dim i, j, k, l, m, o As Long
        Dim inertiePC As Double
        Dim nbC As Integer

        epsilon_Dble = 0.000000000001

        ' With a single variable the reduction already left AcpWork1(1) = 1, so the code goes
        ' straight to the inertia count.
        If Not CARDJ = 1 Then

            ' Shifts the subdiagonal down so that AcpWork2(i) links i and i+1, with the last entry
            ' set to 0.
            For i = 2 To CARDJ
                AcpWork2(i - 1) = AcpWork2(i)
            Next i

            s = 0
            CALD1 = 0
            AcpWork2(CARDJ) = 0
            For l = 1 To CARDJ
                j = 0
                mutuel = epsilon_Dble * (Math.Abs(AcpWork1(l)) + Math.Abs(AcpWork2(l)))

                ' CALD1 keeps the largest tolerance seen so far, relative to the sizes of the
                ' diagonal and subdiagonal.
                If CALD1 < mutuel Then CALD1 = mutuel


                ' The search always stops by CARDJ because AcpWork2(CARDJ) = 0. If o = l,
                ' AcpWork1(l) is already isolated and needs no iteration.
                For o = l To CARDJ
                    If Math.Abs(AcpWork2(o)) <= CALD1 Then Exit For
                Next o

                If o <> l Then

                    Do

                        ' QL iterations are capped at 30 per eigenvalue. Reaching the cap sets
                        ' ErreurTraitement and leaves the step.
                        If j = 30 Then ErreurTraitement = True : Exit Sub
                        j = j + 1
                        'les lignes suivantes sont issues de TQL1
                        i = l + 1
                        u = AcpWork1(l)
                        If 2 * AcpWork2(l) = 0 Then
                            ErreurTraitement = True
                            Exit Sub
                        End If

                        ' The shift comes from the leading 2×2 block, with the sign chosen to
                        ' avoid cancellation. The shift is removed from the diagonal from i onward
                        ' and summed in s, which is added back to AcpWork1(l) after convergence.
                        v = (AcpWork1(i) - u) / (2 * AcpWork2(l))
                        If (v * v + 1) < 0 Then
                            ErreurTraitement = True
                            Exit Sub
                        End If
                        r = Math.Sqrt(v * v + 1)

                        If v >= 0 Then
                            Cacafah = 1
                        Else
                            Cacafah = -1
                        End If

                        If (v + Math.Abs(r) * Cacafah) = 0 Then
                            ErreurTraitement = True
                            Exit Sub
                        End If

                        AcpWork1(l) = AcpWork2(l) / (v + Math.Abs(r) * Cacafah)
                        mutuel = u - AcpWork1(l)
                        For k = i To CARDJ
                            AcpWork1(k) = AcpWork1(k) - mutuel
                        Next k
                        s = s + mutuel
                        v = AcpWork1(o)
                        uu = 1
                        vv = 0
                        ' Plane rotations run from o-1 up to l. Each branch divides the smaller
                        ' magnitude by the larger, which keeps r = sqrt(uu²+1) finite. uu and vv
                        ' are the cosine and sine.
                        For m = 1 To (o - l)
                            i = o - m
                            u = uu * AcpWork2(i)
                            mutuel = uu * v
                            If Math.Abs(v) >= Math.Abs(AcpWork2(i)) Then
                                If v = 0 Then
                                    ErreurTraitement = True
                                    Exit Sub
                                Else
                                    uu = AcpWork2(i) / v
                                    If (uu * uu + 1) < 0 Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    End If
                                    r = Math.Sqrt(uu * uu + 1)
                                    AcpWork2(i + 1) = vv * v * r
                                    If r = 0 Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    Else
                                        vv = uu / r
                                        uu = 1 / r
                                    End If
                                End If

                            Else
                                If AcpWork2(i) = 0 Then
                                    ErreurTraitement = True
                                    Exit Sub
                                Else

                                    uu = v / AcpWork2(i)
                                    If (uu * uu + 1) < 0 Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    End If
                                    r = Math.Sqrt(uu * uu + 1)
                                    AcpWork2(i + 1) = vv * AcpWork2(i) * r
                                    If r = 0 Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    Else

                                        vv = 1 / r
                                        uu = uu * vv
                                    End If
                                End If
                            End If
                            v = uu * AcpWork1(i) - vv * u
                            AcpWork1(i + 1) = mutuel + vv * (uu * u + vv * AcpWork1(i))
                            ' The same rotation applied to columns i and i+1 of AcpZed keeps those
                            ' columns paired with their eigenvalues.
                            For nbC = 1 To CARDJ
                                mutuel = AcpZed(nbC, i + 1)
                                AcpZed(nbC, i + 1) = vv * AcpZed(nbC, i) + uu * mutuel

                                AcpZed(nbC, i) = uu * AcpZed(nbC, i) - vv * mutuel

                            Next nbC

                        Next m
                        'end TQL1
                        AcpWork2(l) = vv * v
                        AcpWork1(l) = uu * v

                    Loop While Math.Abs(AcpWork2(l)) > CALD1
                End If

                AcpWork1(l) = AcpWork1(l) + s
            Next l

            ' Selection sort into ascending order. Each column swap keeps an eigenvector with its
            ' eigenvalue, and the largest eigenvalue ends up at index CARDJ.
            For i = 2 To CARDJ
                k = i - 1
                l = k
                Tempo = AcpWork1(k)
                For j = i To CARDJ
                    If AcpWork1(j) >= Tempo Then GoTo 70
                    l = j
                    Tempo = AcpWork1(j)
70:             Next j
                If l = k Then GoTo 100
                AcpWork1(l) = AcpWork1(k)
                AcpWork1(k) = Tempo
                For j = 1 To CARDJ
                    Tempo = AcpZed(j, k)
                    AcpZed(j, k) = AcpZed(j, l)
                    AcpZed(j, l) = Tempo
                Next j
100:        Next i

        End If

        'FACTEURS AVEC VALEURS FORTES 
        '------------------------------------------------
65:     InertieTotale = 0
        ' Equals the trace, which is CARDJ up to rounding because the correlation matrix has a
        ' unit diagonal.
        For o = CARDJ To 1 Step -1
            InertieTotale = InertieTotale + AcpWork1(o)
        Next o
        If InertieTotale = 0 Then
            ErreurTraitement = True
            Exit Sub
        End If

        ' Starting from the largest eigenvalue, with at most 10 factors, a factor is kept while
        ' the cumulative share before it is at most 75%. Shares of 50, 30, 15 and 5 keep 2
        ' factors: the second is kept at 50%, and the third is refused at 80%.
        NFacteursPossibles = 0
        inertiePC = 0
        nbC = 0
        For o = CARDJ To 1 Step -1
            nbC = nbC + 1
            If nbC > 10 Then Exit For 'pas plus de 10 facteurs
            If inertiePC <= 75 Then
                NFacteursPossibles = NFacteursPossibles + 1
            End If
            Tempo = AcpWork1(o) / InertieTotale * 100
            inertiePC = inertiePC + Tempo
        Next o

    End Sub

    Private Sub AcpProjVar_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef AcpZed(,) As Double, ByRef ErreurTraitement As Boolean)

        ' Turns AcpOut from the correlation matrix into variable loadings, overwriting it row by
        ' row.
        Dim i, j, k, m As Long

        For i = 1 To CARDJ

            ' Row i is both input and output, so it is copied to AcpWork2 before it is
            ' overwritten. Each row's result depends only on that row.
            For k = 1 To CARDJ
                AcpWork2(k) = AcpOut(i, k)
            Next k

            For j = 1 To CARDJ
                AcpOut(i, j) = 0
                For m = 1 To CARDJ
                    ' Column CARDJ-j+1 makes j = 1 the factor with the largest eigenvalue.
                    AcpOut(i, j) = AcpOut(i, j) + AcpWork2(m) * AcpZed(m, CARDJ - j + 1)
                Next m

                ' Because R·v = λ·v, dividing by sqrt(λ) leaves sqrt(λ)·v_i, the correlation of
                ' variable i with factor j. Eigenvalues at or below 0.00005 give a loading of 0.
                If AcpWork1(CARDJ - j + 1) <= 0 Then
                    AcpOut(i, j) = 0
                Else
                    If AcpWork1(CARDJ - j + 1) > 0.00005 Then AcpOut(i, j) = AcpOut(i, j) / Math.Sqrt(AcpWork1(CARDJ - j + 1))
                    If AcpWork1(CARDJ - j + 1) <= 0.00005 Then AcpOut(i, j) = 0
                End If

            Next j
        Next i

    End Sub

    Private Sub AcpProjObs_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByVal FIJ(,) As Double, ByVal AcpWork1() As Double, ByVal AcpWork2() As Double, ByVal AcpZed(,) As Double, ByRef AcpCoord(,) As Double, ByVal NFacteursPossibles As Integer, ByRef ErreurTraitement As Boolean)

        ' Projects each z-scored observation row onto the retained eigenvectors in descending
        ' order. Unlike the loadings, the results are not divided by sqrt(λ).
        Dim i, j, k, m As Long

        ReDim AcpCoord(CARDI, NFacteursPossibles)

        For i = 1 To CARDI
            For k = 1 To NFacteursPossibles
                AcpCoord(i, k) = 0
            Next k
        Next i

        For i = 1 To CARDI

            For k = 1 To CARDJ
                ' AcpWork2 is reused as a row buffer because its earlier contents are no longer
                ' needed.
                AcpWork2(k) = FIJ(i, k)
            Next k

            For j = 1 To NFacteursPossibles
                AcpCoord(i, j) = 0

                For m = 1 To CARDJ
                    AcpCoord(i, j) = AcpCoord(i, j) + AcpWork2(m) * AcpZed(m, CARDJ - j + 1)
                Next m
                ' Stored times 1000 as a whole number, e.g. 1.23456 becomes 1235.
                AcpCoord(i, j) = Math.Round(AcpCoord(i, j) * 1000, 0)

            Next j
        Next i

    End Sub

End Module
