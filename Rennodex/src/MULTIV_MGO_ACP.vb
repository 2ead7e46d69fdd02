' Runs a normed principal component analysis on a table of observations by variables and stores
' the results in module-level arrays. ACPPROG_MGO chains five steps in order: correlation and
' standardisation, Householder reduction to tridiagonal form, QL diagonalisation with sorting,
' variable coordinates, then observation scores. The steps share arrays. AcpOut holds the
' correlation matrix and later the variable coordinates. AcpWork1 and AcpWork2 hold means and
' deviations, then diagonal and off-diagonal terms, and finally eigenvalues. AcpZed accumulates
' the eigenvectors. Each step reports failure through ErreurTraitement, and the first failure
' stops the chain; arrays are 1-based with index 0 unused.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Math
Imports Microsoft.VisualBasic.FileIO

Module MULTIV_MGO_ACP

    ''' <summary>
    ''' FIJ holds CARDI observations by CARDJ variables. Since arrays are references, the caller's
    ''' FIJ is left holding z-scores after the correlation step.
    ''' </summary>
    Public Sub ACPPROG_MGO(ByVal NomsVariablesSelectionnees() As String, ByVal IdenFI() As String, ByVal FIJ(,) As Double, ByVal FI() As Double, _
                           ByVal FJ() As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NomFI() As String, ByRef ErreurTraitement As Boolean)

        Dim ValVP As Double
        Dim AcpOutMGO(,) As Double
        Dim AcpWork1MGO(), AcpWork2MGO() As Double
        Dim AcpZedMGO(,) As Double
        Dim CARDI2 As Long
        Dim MatInertie(,) As Double
        Dim AcpCoordObs(,) As Double

        ' These are zero-size placeholders; each step resizes them with ReDim through its ByRef
        ' parameters.
        ReDim AcpOutMGO(0, 0)
        ReDim AcpWork1MGO(0), AcpWork2MGO(0)
        ReDim AcpZedMGO(0, 0)
        ReDim MatInertie(0, 0)
        ReDim AcpCoordObs(0, 0)

        NFacteursPossibles = 0
        ValVP = 0
        CARDI2 = 0

        ' matrice de correlation des variables
        AcpCorrel_MGO(FIJ, FI, FJ, CARDI, CARDJ, AcpOutMGO, AcpWork1MGO, AcpWork2MGO, MatInertie, CARDI2, ErreurTraitement)
        ' On failure the module-level result arrays keep what an earlier run left there, because
        ' they are only resized after every step has succeeded.
        If ErreurTraitement Then Exit Sub

        ' matrice centree reduite des variables
        AcpReduc_MGO(CARDI, CARDJ, AcpOutMGO, AcpWork1MGO, AcpWork2MGO, AcpZedMGO, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        ' diagonalisation
        Diagonalisation_MGO(CARDI, CARDJ, AcpOutMGO, AcpWork1MGO, AcpWork2MGO, AcpZedMGO, NFacteursPossibles, ValVP, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        ' projection des variables
        AcpProjVar_MGO(CARDI, CARDJ, AcpOutMGO, AcpWork1MGO, AcpWork2MGO, AcpZedMGO, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        ' projection des observations
        AcpProjObs_MGO(CARDI, CARDJ, FIJ, AcpWork1MGO, AcpWork2MGO, AcpZedMGO, AcpCoordObs, NFacteursPossibles, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        'cercle de correlation
        ReDim AcpCoordVarMGO(CARDJ, NFacteursPossibles)
        For ligne As Long = 1 To CARDJ
            For Colonne As Long = 1 To NFacteursPossibles
                AcpCoordVarMGO(ligne, Colonne) = Math.Round(AcpOutMGO(ligne, Colonne) * 1000)
            Next Colonne
        Next ligne

        ' Observation scores are already scaled by 1000 in AcpProjObs_MGO. NumLignesAcp and
        ' NumColAcp record the dimensions of AcpCoordMGO.
        ReDim AcpCoordMGO(CARDI, NFacteursPossibles)
        ReDim AcpIdenMGO(CARDI)
        NumLignesAcp = CARDI
        NumColAcp = NFacteursPossibles
        For ligne As Long = 1 To NumLignesAcp
            AcpIdenMGO(ligne) = IdenFI(ligne)
            For Colonne As Long = 1 To NumColAcp
                AcpCoordMGO(ligne, Colonne) = AcpCoordObs(ligne, Colonne)
            Next Colonne
        Next ligne

    End Sub

    ''' <summary>
    ''' Computes the column means and population standard deviations. FIJ is first turned into (x -
    ''' mean) / (sqrt(n) * sd), so dot products of its columns are Pearson correlations, and AcpOut
    ''' is filled with those. FIJ is then rescaled in place to plain z-scores.
    ''' </summary>
    Private Sub AcpCorrel_MGO(ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef MatInertie(,) As Double, ByRef CARDI2 As Long, ByRef ErreurTraitement As Boolean)

        Dim SignI As Double
        Dim Epsilon As Double

        ReDim AcpOut(CARDJ, CARDJ)
        ReDim AcpWork1(CARDJ)
        ReDim AcpWork2(CARDJ)
        ReDim MatInertie(CARDJ, CARDJ)

        Epsilon = 1.0E-10

        '********************************************************
        'Phase 3 --- Correlation
        'Calculer la matrice de coefficient de corrélations (acp normée)
        '*******************************************************
        'Phase 2 --- Calcul des coefficients
        'sommes par colonnes et sommes des carrés pour calcul des écart-types

        For J As Long = 1 To CARDJ
            AcpWork1(J) = 0
            ' CARDI2 is recounted for each column and ends equal to CARDI; an empty table (CARDI =
            ' 0) is reported as an error.
            CARDI2 = 0
            For I As Long = 1 To CARDI
                AcpWork1(J) = AcpWork1(J) + FIJ(I, J)
                CARDI2 = CARDI2 + 1
            Next I
            If CARDI2 = 0 Then
                ErreurTraitement = True
                Exit Sub
            Else
                AcpWork1(J) = AcpWork1(J) / CARDI2
            End If
        Next J

        'Boucle de Normation des données
        For J As Long = 1 To CARDJ
            AcpWork2(J) = 0
            For I As Long = 1 To CARDI
                SignI = FIJ(I, J) - AcpWork1(J)
                AcpWork2(J) = AcpWork2(J) + SignI * SignI
            Next I
            If CARDI2 = 0 Then
                ErreurTraitement = True
                Exit Sub
            Else
                ' Dividing by n rather than n - 1 gives the population standard deviation.
                AcpWork2(J) = AcpWork2(J) / CARDI2
            End If
            If AcpWork2(J) < 0 Then
                ErreurTraitement = True
                Exit Sub
            Else
                AcpWork2(J) = Sqrt(AcpWork2(J))
            End If
            ' A constant column has zero deviation. Replacing it by 1 avoids a division by zero
            ' and leaves the centred column all zeros, so its correlation with every other
            ' variable is 0.
            If AcpWork2(J) <= Epsilon Then
                AcpWork2(J) = 1#
            End If
        Next J

        For I As Long = 1 To CARDI
            For J As Long = 1 To CARDJ
                If CARDI2 >= 0 Then
                    If (Sqrt(CARDI2) * AcpWork2(J) <> 0) Then
                        ' Example with n = 4, mean 4 and sd 2: the value 6 becomes (6 - 4) / (2 *
                        ' 2) = 0.5. Each column's sum of squares is then 1.
                        FIJ(I, J) = (FIJ(I, J) - AcpWork1(J)) / (Sqrt(CARDI2) * AcpWork2(J))
                    Else
                        ErreurTraitement = True
                        Exit Sub
                    End If
                Else
                    ErreurTraitement = True
                    Exit Sub
                End If
            Next J
        Next I

        ' Only the upper triangle is summed and then mirrored. Diagonal entries are set to 1
        ' directly, since each standardised column has a unit sum of squares.
        For J As Long = 1 To CARDJ - 1
            AcpOut(J, J) = 1.0#
            For K As Long = J + 1 To CARDJ
                AcpOut(J, K) = 0.0#
                For I As Long = 1 To CARDI
                    AcpOut(J, K) = AcpOut(J, K) + FIJ(I, J) * FIJ(I, K)
                Next I
                AcpOut(K, J) = AcpOut(J, K)
            Next K

        Next J

        ' The loop above stops at CARDJ - 1, so the last diagonal entry is set here. With a single
        ' variable this is the only entry.
        AcpOut(CARDJ, CARDJ) = 1.0#

        For J As Long = 1 To CARDJ
            For K As Long = 1 To CARDJ
                MatInertie(J, K) = AcpOut(J, K)
            Next K
        Next J

        'Transformation des données originelles pour pouvoir appliquer la PCA
        For I As Long = 1 To CARDI
            For K As Long = 1 To CARDJ
                If CARDI2 >= 0 Then
                    If (AcpWork2(K) <> 0) Then
                        ' The factor (sqrt(n) * sd) / sd reduces to sqrt(n). The example value 0.5
                        ' becomes 0.5 * 2 = 1, which is its z-score (6 - 4) / 2; AcpProjObs_MGO
                        ' later projects these values.
                        FIJ(I, K) = FIJ(I, K) * (Sqrt(CARDI2) * AcpWork2(K)) / AcpWork2(K)
                    Else
                        ErreurTraitement = True
                        Exit Sub
                    End If
                Else
                    ErreurTraitement = True
                    Exit Sub
                End If
            Next K
        Next I

    End Sub


    ''' <summary>
    ''' Reduces the symmetric matrix in AcpOut to tridiagonal form by Householder reflections,
    ''' working from the last row up and reading only the lower triangle. On return AcpWork1 holds
    ''' the diagonal, AcpWork2(I) holds the element left of the diagonal in row I, and AcpZed holds
    ''' the accumulated orthogonal matrix.
    ''' </summary>
    Friend Sub AcpReduc_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef AcpZed(,) As Double, ByRef ErreurTraitement As Boolean)

        Dim I, J, K, II As Long
        Dim SignH, H, T, F1, F2, G As Double
        Dim L, IP1 As Long

        ReDim AcpZed(CARDJ, CARDJ)

        '*** initialisation AcpZed
        For I = 1 To CARDJ
            For J = 1 To I
                AcpZed(I, J) = AcpOut(I, J)
            Next J
        Next I

        If CARDJ <> 1 Then

            '***BOUCLE de Reduction Centrée
            For II = 2 To CARDJ
                ' As II runs from 2 to CARDJ, L runs from CARDJ down to 2; IP1 is the number of
                ' entries in row L left of the diagonal.
                L = CARDJ - II + 2
                IP1 = L - 1
                H = 0
                T = 0
                ' T, the sum of absolute values left of the diagonal, is used to scale the row.
                ' For row 2, or a row already zero, no reflection is built: the single subdiagonal
                ' element is kept and H stays 0.
                If IP1 >= 2 Then
                    For I = 1 To IP1
                        T = T + Abs(AcpZed(L, I))
                    Next I
                    If T <> 0 Then
                        GoTo 160
                    End If
                End If
                AcpWork2(L) = AcpZed(L, IP1)
                GoTo 420

160:            If T = 0 Then
                    ErreurTraitement = True
                    Exit Sub
                End If
                For I = 1 To IP1
                    AcpZed(L, I) = AcpZed(L, I) / T
                    H = H + AcpZed(L, I) * AcpZed(L, I)
                Next I
                F1 = AcpZed(L, IP1)
                If F1 < 0.0# Then
                    SignH = -1.0#
                Else
                    SignH = +1.0#
                End If
                If H < 0.0# Then
                    ErreurTraitement = True
                    Exit Sub
                End If
                ' F2 is the square root of H with the sign opposite to F1, so F1 - F2 adds
                ' magnitudes. For example, F1 = 0.6 and H = 1 give F2 = -1, a stored entry of 1.6,
                ' and a new H of 1 - 0.6 * -1 = 1.6.
                F2 = System.Math.Abs(Math.Sqrt(H)) * SignH * -1
                AcpWork2(L) = T * F2
                H = H - F1 * F2
                AcpZed(L, IP1) = F1 - F2
                F1 = 0.0#
                If H = 0.0# Then
                    ErreurTraitement = True
                    Exit Sub
                End If
                For J = 1 To IP1
                    ' The part of column L above the diagonal stores the reflection vector divided
                    ' by H for the accumulation pass. AcpWork2(J) collects the matrix times the
                    ' vector, divided by H.
                    AcpZed(J, L) = AcpZed(L, J) / H

                    F2 = 0.0#
                    For I = 1 To J : F2 = F2 + AcpZed(J, I) * AcpZed(L, I) : Next I
                    K = J + 1
                    If IP1 >= K Then
                        For I = K To IP1 : F2 = F2 + AcpZed(I, J) * AcpZed(L, I) : Next I
                    End If
                    AcpWork2(J) = F2 / H

                    F1 = F1 + AcpWork2(J) * AcpZed(L, J)
                Next J
                If H + H = 0.0# Then
                    ErreurTraitement = True
                    Exit Sub
                End If
                ' G corrects that product so that the update below applies the reflection to both
                ' sides of the lower triangle in one pass.
                G = F1 / (H + H)

                For J = 1 To IP1
                    F1 = AcpZed(L, J)
                    F2 = AcpWork2(J) - G * F1
                    AcpWork2(J) = F2
                    For K = 1 To J : AcpZed(J, K) = AcpZed(J, K) - F1 * AcpWork2(K) - F2 * AcpZed(L, K) : Next K
                Next J
420:
                ' AcpWork1(L) keeps H as a flag: zero means no reflection exists for this row, and
                ' the accumulation pass skips it.
                AcpWork1(L) = H
            Next II
        End If

        AcpWork1(1) = 0
        AcpWork2(1) = 0
        For I = 1 To CARDJ
            L = I - 1
            If AcpWork1(I) <> 0 Then
                For J = 1 To L
                    F2 = 0.0#
                    For K = 1 To L : F2 = F2 + AcpZed(I, K) * AcpZed(K, J) : Next K
                    For K = 1 To L : AcpZed(K, J) = AcpZed(K, J) - F2 * AcpZed(K, I) : Next K
                Next J
            End If
            ' The diagonal element is read before it is replaced by 1. From here AcpWork1 switches
            ' from reflection flags to the tridiagonal diagonal.
            AcpWork1(I) = AcpZed(I, I)
            AcpZed(I, I) = 1.0#

            If L >= 1 Then
                For J = 1 To L
                    AcpZed(I, J) = 0.0#
                    AcpZed(J, I) = 0.0#
                Next J
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Finds eigenvalues and eigenvectors of the tridiagonal matrix by shifted QL iterations,
    ''' applying each plane rotation to the columns of AcpZed so that they become eigenvectors of
    ''' the correlation matrix. Eigenvalues end in AcpWork1 in increasing order with matching AcpZed
    ''' columns. InertieTotale receives their sum and NFacteursPossibles the count of axes.
    ''' </summary>
    Friend Sub Diagonalisation_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, _
                               ByRef AcpZed(,) As Double, ByRef NFacteursPossibles As Integer, ByRef InertieTotale As Double, ByRef ErreurTraitement As Boolean)

        Dim Epsilon As Double = 1.0E-12
        Dim F1, G As Double
        Dim L As Long
        Dim S, H, DCon, C, SGn, Z, Y, Reco As Double
        Dim K1, K1Plus1, IP1, I, J As Long
        Dim ValPropVP As Double
        Dim PoidsFac As Integer


        ' With a single variable AcpWork1(1) already holds the only eigenvalue 1 and AcpZed(1,1)
        ' is 1, so only the totals below run.
        If CARDJ <> 1 Then
            For I = 2 To CARDJ
                AcpWork2(I - 1) = AcpWork2(I)
            Next I
            ' F1 accumulates the total shift taken from the diagonal; it is added back to each
            ' eigenvalue once that eigenvalue converges.
            F1 = 0
            G = 0
            AcpWork2(CARDJ) = 0
            For K1 = 1 To CARDJ
                IP1 = 0
                ' G is the largest tolerance seen so far, Epsilon times the size of the local
                ' diagonal and off-diagonal terms. An off-diagonal element at or below G counts as
                ' zero and splits the matrix.
                S = Epsilon * (System.Math.Abs(AcpWork1(K1)) + System.Math.Abs(AcpWork2(K1)))
                If G < S Then G = S
                For J = K1 To CARDJ
                    If System.Math.Abs(AcpWork2(J)) <= G Then Exit For
                Next J
                ' J is the first split point from K1 on; J = K1 means AcpWork1(K1) is already an
                ' eigenvalue and needs no iteration.
                If J <> K1 Then ''' REPERAGE DES VALEURS PROPRES DE L'ATTRACTEUR
                    Do
                        ' Sweeps for one eigenvalue are capped at 30. Reaching the cap sets
                        ' ErreurTraitement and leaves the step.
                        If IP1 = 30 Then
                            ErreurTraitement = True
                            Exit Sub
                        End If
                        IP1 = IP1 + 1
                        K1Plus1 = K1 + 1
                        H = AcpWork1(K1)
                        If 2 * AcpWork2(K1) = 0 Then
                            ' PROBLME VALEUR PROPRE POSITIVE LIMITROPHE
                            ErreurTraitement = True
                            Exit Sub
                        Else : DCon = (AcpWork1(K1Plus1) - H) / (2.0# * AcpWork2(K1))
                            If DCon * DCon + 1.0# < 0 Then
                                ErreurTraitement = True
                                Exit Sub
                            End If
                            Z = Math.Sqrt(DCon * DCon + 1.0#)
                            If DCon >= 0 Then
                                SGn = 1.0#
                            Else
                                SGn = -1.0#
                            End If

                            If DCon + Abs(Z) * SGn = 0.0# Then
                                ErreurTraitement = True
                                Exit Sub
                            Else : AcpWork1(K1) = AcpWork2(K1) / (DCon + Abs(Z) * SGn)
                            End If
                            S = H - AcpWork1(K1)
                            For I = K1Plus1 To CARDJ : AcpWork1(I) = AcpWork1(I) - S : Next I
                            F1 = F1 + S
                            'STEP 2.3 LA DIAGONALISATION
                            DCon = AcpWork1(J)

                            C = 1.0#
                            Y = 0.0#
                            ' Rotations run from row J - 1 back up to K1. Both branches produce a
                            ' cosine C and a sine Y with C² + Y² = 1, dividing by the larger of
                            ' DCon and AcpWork2(I) so that the ratio stays at most 1.
                            For I1 = 1 To J - K1
                                I = J - I1
                                H = C * AcpWork2(I)
                                S = C * DCon
                                If Math.Abs(DCon) >= System.Math.Abs(AcpWork2(I)) Then
                                    If DCon = 0.0# Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    Else
                                        C = AcpWork2(I) / DCon
                                        Z = C * C + 1.0#
                                        If Z < 0 Then
                                            ErreurTraitement = True
                                            Exit Sub
                                        Else : Z = Math.Sqrt(Z)
                                            AcpWork2(I + 1) = Y * DCon * Z
                                            If Z = 0.0# Then
                                                ErreurTraitement = True
                                                Exit Sub
                                            Else
                                                Y = C / Z
                                                C = 1.0# / Z
                                            End If
                                        End If
                                    End If
                                ElseIf AcpWork2(I) = 0.0# Then
                                    ErreurTraitement = True
                                    Exit Sub
                                Else
                                    C = DCon / AcpWork2(I)
                                    Z = C * C + 1.0#
                                    If Z < 0 Then
                                        ErreurTraitement = True
                                        Exit Sub
                                    Else : Z = Math.Sqrt(Z)
                                        AcpWork2(I + 1) = Y * AcpWork2(I) * Z
                                        If Z = 0.0# Then
                                            ErreurTraitement = True
                                            Exit Sub
                                        Else
                                            Y = 1.0# / Z
                                            C = C * Y
                                        End If
                                    End If
                                End If
                                DCon = C * AcpWork1(I) - Y * H
                                AcpWork1(I + 1) = S + Y * (C * H + Y * AcpWork1(I))
                                For L = 1 To CARDJ
                                    S = AcpZed(L, I + 1)
                                    AcpZed(L, I + 1) = Y * AcpZed(L, I) + C * S
                                    AcpZed(L, I) = C * AcpZed(L, I) - Y * S
                                Next L
                            Next I1
                            ' The loop repeats until the coupling AcpWork2(K1) falls to the
                            ' tolerance G.
                            AcpWork2(K1) = Y * DCon
                            AcpWork1(K1) = C * DCon
                        End If
                    Loop While (System.Math.Abs(AcpWork2(K1)) > G)
                End If

                AcpWork1(K1) = AcpWork1(K1) + F1
            Next K1

            ''' Tri des valeurs propres par le sorted
            For I = 2 To CARDJ
                IP1 = I - 1
                K1 = IP1
                DCon = AcpWork1(IP1)
                For J = I To CARDJ
                    If AcpWork1(J) >= DCon Then Continue For
                    K1 = J
                    DCon = AcpWork1(J)
                Next J

                If K1 <> IP1 Then
                    AcpWork1(K1) = AcpWork1(IP1)
                    AcpWork1(IP1) = DCon
                    For J = 1 To CARDJ
                        DCon = AcpZed(J, IP1)
                        AcpZed(J, IP1) = AcpZed(J, K1)
                        AcpZed(J, K1) = DCon
                    Next J
                End If
                'FIJ(I,J) comprise desormais les nouvelles variables, calculées comme les parties projectives dans le sous espace défini par les attracteurs
            Next I
        End If

1200:

        ''' Calcul de l'inertie totale
        InertieTotale = 0.0#
        ' The sum equals the trace of the correlation matrix, so up to rounding it is the number
        ' of variables (3.0 in the example above).
        For I = CARDJ To 1 Step -1
            InertieTotale = InertieTotale + AcpWork1(I)
        Next I

        'en principe, toute les trace de la variance doit se trouver dans la cpte partie, inferieure à 10exp-40, de fait essentiellement distribuée sur quelques
        'axes seulement
        If InertieTotale = 0 Then
            ErreurTraitement = True
            Exit Sub
        End If

        ''' Ajustement des variables : Suppression des axes d'Inertie nulle ou Négative
        NFacteursPossibles = 0
        ValPropVP = 0
        PoidsFac = 0
        For K1 = CARDJ To 1 Step -1
            PoidsFac = PoidsFac + 1
            NFacteursPossibles = NFacteursPossibles + 1
            Reco = AcpWork1(K1) / InertieTotale * 100
            ValPropVP = ValPropVP + Reco
            'somme depuis la dernière valeur Propre
        Next

    End Sub

    ''' <summary>
    ''' Overwrites AcpOut with variable coordinates. Row K of the correlation matrix times
    ''' eigenvector v gives the eigenvalue times v(K), and dividing by the square root of the
    ''' eigenvalue leaves the correlation of variable K with that factor. Column J uses AcpZed
    ''' column CARDJ - J + 1, which is factor J in decreasing order.
    ''' </summary>
    Private Sub AcpProjVar_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByRef AcpOut(,) As Double, ByRef AcpWork1() As Double, ByRef AcpWork2() As Double, ByRef AcpZed(,) As Double, ByRef ErreurTraitement As Boolean)

        'calcul des Coordonnées Factorielles par variable 
        'boucle sur les variables 

        For K = 1 To CARDJ
            'Boucle de transfert de la valeur des colonnes de la matrice de corrélations dans l'objet ACPWork2() pour manipulations ultérieures
            For J = 1 To CARDJ
                ' Row K is copied first because AcpOut(K, J) is overwritten as J advances while
                ' the whole original row is still needed.
                AcpWork2(J) = AcpOut(K, J)
            Next J
            'Boucle de calcul des coordonnées en projection du vecteur propre..
            'i.e multiplication de ACPWORK2() par les valeurs propres du vecteur MAX-1 à 1
            For J = 1 To CARDJ
                AcpOut(K, J) = 0.0#
                For I = 1 To CARDJ
                    ' With CARDJ = 3, J = 1 reads AcpZed column 3, the eigenvector of the largest
                    ' eigenvalue.
                    AcpOut(K, J) = AcpOut(K, J) + AcpWork2(I) * AcpZed(I, CARDJ - J + 1)
                Next I
                ' Eigenvalues at or below 5.0E-5, including zero or negative ones from rounding,
                ' give a coordinate of 0 instead of dividing by a tiny or undefined root.
                If AcpWork1(CARDJ - J + 1) <= 0.0# Then
                    AcpOut(K, J) = 0.0#
                Else
                    '--- Tolérance = 5.0E-5
                    If AcpWork1(CARDJ - J + 1) > 0.00005 Then
                        ' For example, eigenvalue 2.1 and v(K) = 0.6 give 2.1 * 0.6 / sqrt(2.1),
                        ' about 0.87.
                        AcpOut(K, J) = AcpOut(K, J) / Math.Sqrt(AcpWork1(CARDJ - J + 1))
                    End If
                    If AcpWork1(CARDJ - J + 1) <= 0.00005 Then
                        AcpOut(K, J) = 0.0#
                    End If
                End If
            Next J
        Next K

    End Sub

    ''' <summary>
    ''' Each observation's score on factor J is the dot product of its z-score row in FIJ with
    ''' AcpZed column CARDJ - J + 1, stored times 1000 and rounded. For example, z-scores (1, 1)
    ''' with eigenvector (0.7071, 0.7071) give 1.4142, stored as 1414. AcpWork2 serves as scratch
    ''' for the current row.
    ''' </summary>
    Private Sub AcpProjObs_MGO(ByVal CARDI As Long, ByVal CARDJ As Long, ByVal FIJ(,) As Double, ByVal AcpWork1() As Double, _
                              ByVal AcpWork2() As Double, ByVal AcpZed(,) As Double, ByRef AcpCoord(,) As Double, ByVal NFacteursPossibles As Integer, ByRef ErreurTraitement As Boolean)

        ReDim AcpCoord(CARDI, NFacteursPossibles)

        'Boucle de sélection de la ligne à partir des données originales.. 
        'Initialisation des coordonnées en projection de la ième ligne to zero for TOUS PO LES VECTEURS
        For I = 1 To CARDI
            For J = 1 To NFacteursPossibles
                AcpCoord(I, J) = 0.0#
            Next J
        Next I

        'calcul des coordonnées projectives
        For I = 1 To CARDI
            'Boucle de collection des données pour le ième observation ""
            For L = 1 To CARDJ
                AcpWork2(L) = FIJ(I, L)
            Next L
            'Boucle de calcul des coordonnées projectives par observation 
            For J = 1 To NFacteursPossibles
                AcpCoord(I, J) = 0.0#
                For K = 1 To CARDJ
                    AcpCoord(I, J) = AcpCoord(I, J) + AcpWork2(K) * AcpZed(K, CARDJ - J + 1)
                Next K
                AcpCoord(I, J) = Math.Round(AcpCoord(I, J) * 1000, 0)

            Next J
        Next I

    End Sub
End Module
