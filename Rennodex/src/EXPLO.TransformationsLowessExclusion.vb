' Turns the two selected statistics of each record into plotted X/Y values, smooths Y against X
' with a locally weighted regression (LOWESS) and colours each record by its standardised
' residual. Missing or invalid values travel through as the sentinel -1.0E+99, and records
' carrying it are marked missing and left out of the fit. The surviving rows are copied into the
' module-level XLowess and local parallel arrays, heap-sorted by X, then fitted point by point in
' one ordinary pass followed by two robust passes whose weights come from the previous residuals.
' Lowest reads XLowess and NLowess and writes YLowessEstim, so those arrays must be filled and
' sorted before any fit. The resulting R² and residual classes are written back to the form, to
' TabloStat and, for circle maps, to CarteEnCercles.
Partial Module EXPLO
    Public Sub GraphBivarExploTransformations(ByRef Valeur As Double, ByVal Axe As String)

        ' -1.0E+99 is the missing-value sentinel; it passes through untouched, and every invalid
        ' input below is turned into it as well, so callers only ever test this one value.
        If Valeur = -1.0E+99 Then Exit Sub
        Dim Transfo As String = ""
        Select Case Axe
            Case "X"
                Transfo = Form3.ListBox1.Text
            Case "Y"
                Transfo = Form3.ListBox2.Text
        End Select
        Transfo = RTrim(Transfo)
        Transfo = LTrim(Transfo)
        ' Matching is by substring, and each later test overrides the earlier ones, so a label
        ' containing both "log10" and "1/" ends up as "1/"; a label that matches no Case below
        ' leaves Valeur unchanged.
        If InStr(1, Transfo, "log10") > 0 Then Transfo = "log10"
        If InStr(1, Transfo, "rac2") > 0 Then Transfo = "rac2"
        If InStr(1, Transfo, "**2") > 0 Then Transfo = "**2"
        If InStr(1, Transfo, "1/") > 0 Then Transfo = "1/"

        Dim CoupureCroissantNormal As String = ""
        ' The identity choice is a localised label loaded from resources, so it can only be
        ' compared at run time and not as a literal Case string.
        CoupureCroissantNormal = RechercheResource("R334")

        Dim MaxValeursAutorisees As Double
        Select Case Transfo
            Case CoupureCroissantNormal
                Valeur = Valeur
            Case "log10"
                If Valeur > 0 Then
                    Valeur = Math.Log10(Valeur)
                Else
                    Valeur = -1.0E+99
                End If
            Case "rac2"
                If Valeur >= 0 Then
                    Valeur = Math.Sqrt(Valeur)
                Else
                    Valeur = -1.0E+99
                End If
            Case "**2"
                ' sqrt(Double.MaxValue), about 1.34E+154, is the largest value whose square stays
                ' finite; values above it become the sentinel instead of Infinity.
                MaxValeursAutorisees = Math.Sqrt(Double.MaxValue)
                If Valeur > MaxValeursAutorisees Then
                    Valeur = -1.0E+99
                Else
                    Valeur = Valeur ^ 2
                End If
            Case "1/"
                If Valeur <> 0 Then
                    Valeur = 1 / Valeur
                Else
                    Valeur = -1.0E+99
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Sift-down for a 1-based max-heap keyed on the module-level XLowess, with YLowess, XPos and
    ''' IdenLowess moved in step so each row stays intact; node k has children 2k and 2k+1, and
    ''' nADJUST is the last index still inside the heap.
    ''' </summary>
    Private Sub AdjustLowess(ByVal nHEAP As Long, ByRef YLowess() As Double, ByRef XPos() As Long, ByRef IdenLowess() As String,
                       ByVal iADJUST As Long,
                       ByVal nADJUST As Long)

        Dim j As Long

        Dim X2 As Double
        Dim Y2 As Double
        Dim XPOS2 As Long
        Dim IDEN2 As String

        j = iADJUST * 2
        X2 = XLowess(iADJUST)
        Y2 = YLowess(iADJUST)
        XPOS2 = XPos(iADJUST)
        IDEN2 = IdenLowess(iADJUST)

        Do While j <= nADJUST

            ' Pick the larger of the two children so that the value moved up keeps the max-heap
            ' order.
            If j < nADJUST And XLowess(j) < XLowess(j + 1) Then j = j + 1

            ' Once the saved value is at least as large as that child, the hole at Int(j / 2) is
            ' its place; otherwise the child moves up and the search descends.
            If X2 >= XLowess(j) Then Exit Do

            XLowess(Int(j / 2)) = XLowess(j)
            YLowess(Int(j / 2)) = YLowess(j)
            XPos(Int(j / 2)) = XPos(j)
            IdenLowess(Int(j / 2)) = IdenLowess(j)

            j = j * 2

        Loop

        XLowess(Int(j / 2)) = X2
        YLowess(Int(j / 2)) = Y2
        XPos(Int(j / 2)) = XPOS2
        IdenLowess(Int(j / 2)) = IDEN2

    End Sub
    ''' <summary>
    ''' Builds the heap from nHEAP/2 down to 1, because leaves are already heaps, then repeatedly
    ''' swaps the maximum to position i and re-sifts 1..i-1. The rows end up in ascending X order,
    ''' and equal X values may change order; for X = 5,1,3 the swaps give 3,1,5 and then 1,3,5.
    ''' </summary>
    Private Sub HeapSortLowess(ByVal nHEAP As Long, ByRef YLowess() As Double, ByRef XPos() As Long, ByRef IdenLowess() As String)

        Dim ISTART As Long
        Dim jEND As Long
        Dim i As Long

        For i = Int(nHEAP / 2) To 1 Step -1
            ISTART = i
            jEND = nHEAP
            AdjustLowess(nHEAP, YLowess, XPos, IdenLowess, ISTART, jEND)
        Next i
        For i = nHEAP To 2 Step -1

            Dim XTemp As Double
            XTemp = XLowess(1)
            XLowess(1) = XLowess(i)
            XLowess(i) = XTemp

            Dim YTemp As Double
            YTemp = YLowess(1)
            YLowess(1) = YLowess(i)
            YLowess(i) = YTemp

            Dim XPosTemp As Long
            XPosTemp = XPos(1)
            XPos(1) = XPos(i)
            XPos(i) = XPosTemp

            Dim IdenTemp As String
            IdenTemp = IdenLowess(1)
            IdenLowess(1) = IdenLowess(i)
            IdenLowess(i) = IdenTemp

            ISTART = 1
            jEND = i - 1
            AdjustLowess(nHEAP, YLowess, XPos, IdenLowess, ISTART, jEND)

        Next i

    End Sub
    ''' <summary>
    ''' Fits one LOWESS value at XS from rows NLEFT..NRIGHT of the X-sorted data: tricube weights,
    ''' optionally multiplied by robustness weights, are normalised and then tilted into local
    ''' linear regression weights. It uses RES as scratch space for the weights and sets ok to 0
    ''' when no point gets any weight.
    ''' </summary>
    Private Sub Lowest( _
ByVal iEnCours As Long,
ByVal XS As Double,
ByRef YSS As Double,
ByVal NLEFT As Long,
ByVal NRIGHT As Long,
ByVal USERW As Long,
ByRef ok As Integer,
ByVal YLowess() As Double,
ByRef RES() As Double,
ByVal RW() As Double
)

        Dim h As Double
        Dim hmin As Double
        Dim hs As Double
        Dim i As Long
        Dim j As Double
        Dim JMX As Long
        Dim RANGEX As Double
        Dim TOTWT As Double
        Dim XM As Double
        Dim YM As Double

        RANGEX = XLowess(NLowess) - XLowess(1)
        ' The bandwidth h is the distance from XS to the farther end of the window, so every
        ' window point lies within h of XS.
        h = XS - XLowess(NLEFT)

        If h < XLowess(NRIGHT) - XS Then h = XLowess(NRIGHT) - XS

        ' Points closer than hmin get full weight, and points beyond hs count as outside the
        ' window, which avoids near-zero tricube tails.
        hs = 0.999 * h
        hmin = 0.001 * h
        TOTWT = 0

        ' The scan starts at NLEFT and stops at the first point to the right beyond hs; left-hand
        ' points beyond hs only get weight 0, and JMX becomes the last index visited.
        For i = NLEFT To NLowess
            RES(i) = 0
            j = Math.Abs(XLowess(i) - XS)
            If j <= hs Then
                If j <= hmin Then
                    RES(i) = 1
                ElseIf h = 0 Then
                    Exit Sub
                Else
                    ' Tricube weight; for example h = 2 and a distance of 1 give (1 - 0.125)^3 ≈
                    ' 0.670.
                    RES(i) = (1 - (j / h) ^ 3) ^ 3
                End If
                ' USERW > 1 multiplies in the robustness weights RW from the previous pass.
                If USERW > 1 Then RES(i) = RW(i) * RES(i)
                TOTWT = TOTWT + RES(i)
            ElseIf XLowess(i) > XS Then
                Exit For
            End If
        Next i
        JMX = i - 1
        ' With ok = 0 the caller falls back to the observed Y for this point.
        If TOTWT <= 0 Then
            ok = 0
            Exit Sub
        Else
            ok = 1
        End If

        ' Normalising makes the weights sum to 1, so the final sum of weight times Y is a weighted
        ' mean.
        For i = NLEFT To JMX
            If TOTWT = 0 Then
                Exit Sub
            Else
                RES(i) = RES(i) / TOTWT
            End If
        Next i

        ' TOTWT is reused as the weighted mean x̄ and YM as the weighted sum of squares about x̄;
        ' multiplying each weight by 1 + (XS - x̄)(xi - x̄)/YM turns the weighted mean into the
        ' local straight-line fit evaluated at XS.
        If h > 0 Then
            TOTWT = 0
            For i = NLEFT To JMX
                TOTWT = TOTWT + RES(i) * XLowess(i)
            Next i
            XM = XS - TOTWT
            YM = 0
            For i = NLEFT To JMX
                YM = YM + RES(i) * (XLowess(i) - TOTWT) ^ 2
            Next i
            ' When the weighted spread is within 0.1% of the full X range the slope would be
            ' unstable, so the plain weighted mean is kept.
            If Math.Sqrt(YM) > 0.001 * RANGEX Then
                If YM = 0 Then
                    Exit Sub
                Else
                    XM = XM / YM
                    For i = NLEFT To JMX
                        RES(i) = RES(i) * (XM * (XLowess(i) - TOTWT) + 1)
                    Next i
                End If
            End If
        End If

        ' The estimate is returned in YSS and also stored directly in the module-level
        ' YLowessEstim at iEnCours.
        YSS = 0
        For i = NLEFT To JMX
            YSS = YSS + RES(i) * YLowess(i)
        Next i
        YLowessEstim(iEnCours) = YSS

    End Sub
    ''' <summary>
    ''' The same sift-down as AdjustLowess, applied to the single array RW.
    ''' </summary>
    Private Sub AdjustRW(ByVal iADJUST As Long, ByVal nADJUST As Long, ByRef RW() As Double)

        Dim j As Long
        Dim R2 As Double
        j = iADJUST * 2
        R2 = RW(iADJUST)
        Do While j <= nADJUST
            If j < nADJUST And RW(j) < RW(j + 1) Then j = j + 1
            If R2 >= RW(j) Then Exit Do
            RW(Int(j / 2)) = RW(j)
            j = j * 2
        Loop
        RW(Int(j / 2)) = R2
    End Sub
    ''' <summary>
    ''' Sorts RW ascending in place, 1-based; the smoothing uses it to find the middle absolute
    ''' residuals.
    ''' </summary>
    Private Sub HeapSortRW(ByVal nHEAP As Long, ByRef RW() As Double)

        Dim ISTART As Long
        Dim jEND As Long
        Dim i As Long

        For i = Int(nHEAP / 2) To 1 Step -1
            ISTART = i
            jEND = nHEAP
            AdjustRW(ISTART, jEND, RW)
        Next i
        For i = nHEAP To 2 Step -1
            Dim XTemp As Double
            XTemp = RW(1)
            RW(1) = RW(i)
            RW(i) = XTemp
            ISTART = 1
            jEND = i - 1
            AdjustRW(ISTART, jEND, RW)
        Next i

    End Sub

    ''' <summary>
    ''' Reads both variables for every record, applies the axis transformations, fits the robust
    ''' LOWESS curve on the valid records and then recolours every fitted record by its standardised
    ''' residual class.
    ''' </summary>
    Public Sub GraphBivarExploLowess(ByVal TypeAffichage As String, ByVal RepertoireSortie As String)

        Dim iVarX As Long
        ' The list boxes are 0-based while RangVariablesGraphiqueBivarie is indexed from 1.
        iVarX = RangVariablesGraphiqueBivarie(Form3.ListBox6.SelectedIndex + 1)
        Dim iVarY As Long
        iVarY = RangVariablesGraphiqueBivarie(Form3.ListBox7.SelectedIndex + 1)

        Dim NbreIdentifiantsExplo As Long
        NbreIdentifiantsExplo = UBound(TabloStat)
        ReDim AbscissesExplo(NbreIdentifiantsExplo)
        ReDim OrdonneesExplo(NbreIdentifiantsExplo)
        ReDim ModalGraphBivar(NbreIdentifiantsExplo)
        ReDim IdenExplo(NbreIdentifiantsExplo)

        'Récupération des valeurs et transformations
        Dim iCompt As Long
        Dim Z As Double
        Dim A As Double

        For iCompt = 1 To NbreIdentifiantsExplo
            AbscissesExplo(iCompt) = Val(TabloStat(iCompt).ValeurStat(iVarX))
            OrdonneesExplo(iCompt) = Val(TabloStat(iCompt).ValeurStat(iVarY))
            ' The transformations work in place through ByRef, so an invalid value such as log10
            ' of 0 is replaced by the sentinel here.
            GraphBivarExploTransformations(AbscissesExplo(iCompt), "X")
            GraphBivarExploTransformations(OrdonneesExplo(iCompt), "Y")
            IdenExplo(iCompt) = TabloStat(iCompt).Iden
        Next iCompt

        Dim XMIN As Double = 1.0E+99
        Dim XMAX As Double = -1.0E+99
        Dim YMIN As Double = 1.0E+99
        Dim YMAX As Double = -1.0E+99

        NLowess = 0
        ReDim XLowess(NbreIdentifiantsExplo)
        Dim YLowess(NbreIdentifiantsExplo) As Double
        Dim XPos(NbreIdentifiantsExplo) As Long
        Dim IdenLowess(NbreIdentifiantsExplo) As String

        'Repère les données manquantes pour l'exclure des lissages et /0
        ReDim YLowessEstim(NbreIdentifiantsExplo)
        Dim YEstimSuivi(NbreIdentifiantsExplo) As Double
        Dim ResOK(NbreIdentifiantsExplo) As Double
        For iCompt = 1 To NbreIdentifiantsExplo
            Z = AbscissesExplo(iCompt)
            A = OrdonneesExplo(iCompt)
            ' Writing StringManquant into the colour variable is what excludes the record both
            ' from the fit below and from the residual colouring later.
            If Z = -1.0E+99 Or A = -1.0E+99 Then
                TabloStat(iCompt).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            If TabloStat(iCompt).ValeurStat(NumVarSelectCouleur) = StringManquant Then
            Else
                ' The valid rows are packed from index 1 upward, and XPos keeps each row's
                ' original record number.
                NLowess = NLowess + 1
                XLowess(NLowess) = Z
                YLowess(NLowess) = A
                XPos(NLowess) = iCompt
                IdenLowess(NLowess) = IdenExplo(iCompt)

                XMIN = Math.Min(Z, XMIN)
                XMAX = Math.Max(Z, XMAX)
                YMIN = Math.Min(A, YMIN)
                YMAX = Math.Max(A, YMAX)
            End If
        Next
        ReDim Preserve XLowess(NLowess + 1)
        ReDim Preserve YLowess(NLowess + 1)
        ReDim Preserve XPos(NLowess + 1)
        ReDim Preserve IdenLowess(NLowess + 1)

        ReDim Preserve YLowessEstim(NLowess + 1)
        ReDim Preserve YEstimSuivi(NLowess + 1)
        ReDim Preserve ResOK(NLowess + 1)

        ' When X or Y is constant there is no spread to smooth and the R² denominator would be
        ' zero, so processing jumps to the end; otherwise the rows are next sorted by X, which the
        ' sliding window relies on.
        If XMAX - XMIN = 0 OrElse YMAX - YMIN = 0 Then GoTo FinLissage

        'Echantillonne les points à tracer
        HeapSortLowess(NLowess, YLowess, XPos, IdenLowess)


        ' The control gives the span as a percentage of the points, and two iterations mean three
        ' passes in all: one plain and two robust.
        Dim Fraction As Double = Form3.NumericUpDown1.Value / 100
        Dim Delta As Double = 1
        Dim Iterations As Long = 2

        Dim Alpha As Double
        Dim Cut As Double
        Dim IPOS As Long
        Dim I1 As Long
        Dim I2 As Long
        Dim [IS] As Long
        Dim JS As Long
        Dim LASTT As Long
        Dim M1 As Long
        Dim M2 As Long
        Dim NS As Double
        Dim NT As Double
        Dim XS As Double
        Dim YS As Double

        Dim MoyResiduals As Double = 0
        Dim VarResiduals As Double = 0
        Dim MoyYExperimental As Double = 0
        Dim VarYExperimental As Double = 0
        Dim StdResiduals As Double
        Dim RSquare As Double
        Dim SigneResiduals As String = ""

        Dim Residu As Double
        Dim TexteR2 As String
        Dim IdenteBivar As String
        Dim RESJK As Integer

        ' A single point is taken as its own estimate.
        If NLowess < 2 Then
            YLowessEstim(1) = YLowess(1)
            Exit Sub
        End If

        ' The span in points is clamped to between 2 and NLowess, and assigning it to the Long JS
        ' rounds it; for example 30% of 25 points is 7.5, which gives JS = 8.
        Alpha = Fraction * NLowess

        If Alpha > NLowess Then Alpha = NLowess
        If Alpha < 2 Then Alpha = 2


        NS = Alpha
        JS = NS

        ' [IS] is passed to Lowest as USERW, so pass 1 ignores ResOK while passes 2 and 3 use the
        ' robustness weights computed at the end of the previous pass.
        For [IS] = 1 To Iterations + 1
            LASTT = 0
            I1 = 1
            I2 = JS
            NT = 0

            IPOS = 1
            Do
                ' The JS-point window slides right while the next point on the right is closer to
                ' the current X than the leftmost point, so it always holds the nearest
                ' neighbours.
                If I2 < NLowess Then
                    Dim aaa As Double
                    Dim bbb As Double
                    aaa = XLowess(IPOS) - XLowess(I1)
                    bbb = (XLowess(I2 + 1) - XLowess(IPOS))
                    If aaa > bbb Then
                        I1 = I1 + 1
                        I2 = I2 + 1
                        Continue Do
                    End If
                End If

                XS = XLowess(IPOS)
                YS = YLowess(IPOS)
                ' YEstimSuivi serves as Lowest's scratch weight array here; it only receives the
                ' residuals once every point of the pass has been fitted.
                Lowest(IPOS, XS, YS, I1, I2, [IS], RESJK, YLowess, YEstimSuivi, ResOK)
                YS = YS
                If RESJK <> 1 Then YLowessEstim(IPOS) = YLowess(IPOS)

                If LASTT < (IPOS - 1) Then

                    M1 = LASTT + 1
                    NT = XLowess(IPOS) - XLowess(LASTT)
                    For M2 = M1 To IPOS - 1
                        If NT = 0 Then
                            GoTo FinLissage
                        Else
                            Alpha = (XLowess(M2) - XLowess(LASTT)) / NT
                            YLowessEstim(M2) = Alpha * YLowessEstim(IPOS) + (1 - Alpha) * YLowessEstim(LASTT)
                        End If
                    Next M2

                End If

                ' Later rows with exactly the same X copy this estimate instead of being refitted,
                ' and the scan stops at the first row more than Delta beyond it.
                LASTT = IPOS
                Cut = XLowess(LASTT) + Delta
                For IPOS = LASTT + 1 To NLowess

                    If XLowess(IPOS) > Cut Then Exit For
                    If XLowess(IPOS) = XLowess(LASTT) Then
                        YLowessEstim(IPOS) = YLowessEstim(LASTT)
                        LASTT = IPOS
                    End If

                Next IPOS
                IPOS = LASTT + 1
                If IPOS < (IPOS - 1) Then IPOS = IPOS - 1
                ' The pass ends once the last fitted or copied row is the final row.
                If LASTT >= NLowess Then Exit Do

            Loop
            'CalculResidus
            For IPOS = 1 To NLowess
                ' These are the raw residuals of this pass, observed minus fitted.
                YEstimSuivi(IPOS) = YLowess(IPOS) - YLowessEstim(IPOS)
            Next IPOS
            If [IS] <= Iterations Then
                For IPOS = 1 To NLowess
                    ResOK(IPOS) = Math.Abs(YEstimSuivi(IPOS))
                Next IPOS

                ' After sorting, M1 and M2 are the middle indices, both equal to the median for
                ' odd N (N = 5 gives 3 and 3) and the two central values for even N (N = 4 gives 3
                ' and 2), so NS is six times the median absolute residual.
                HeapSortRW(NLowess, ResOK)
                M1 = 1 + NLowess \ 2
                M2 = NLowess - M1 + 1
                NS = 3 * (ResOK(M1) + ResOK(M2))
                Dim S9 As Double
                S9 = 0.999 * NS
                Dim S1 As Double
                S1 = 0.001 * NS

                ' Bisquare robustness weights, looked up in residual order because ResOK is
                ' overwritten index by index; a residual of half of NS gets (1 - 0.25)^2 = 0.5625,
                ' tiny residuals get 1 and those beyond 99.9% of NS get 0.
                For IPOS = 1 To NLowess
                    Cut = Math.Abs(YEstimSuivi(IPOS))
                    If Cut <= S1 Then
                        ResOK(IPOS) = 1
                    ElseIf Cut <= S9 Then
                        If NS = 0 Then
                            GoTo FinLissage
                        Else
                            ResOK(IPOS) = (1 - (Cut / NS) ^ 2) ^ 2
                        End If
                    Else
                        ResOK(IPOS) = 0
                    End If
                Next IPOS

                Continue For

            End If
        Next [IS]

        'CalculsR2
        SigneResiduals = ""
        MoyResiduals = 0
        VarResiduals = 0
        MoyYExperimental = 0
        VarYExperimental = 0
        ' Population means and variances of the residuals and of Y are built from sums and sums of
        ' squares.
        For IPOS = 1 To NLowess
            YEstimSuivi(IPOS) = YLowess(IPOS) - YLowessEstim(IPOS)
            MoyResiduals = MoyResiduals + YEstimSuivi(IPOS)
            VarResiduals = VarResiduals + (YEstimSuivi(IPOS) * YEstimSuivi(IPOS))
            MoyYExperimental = MoyYExperimental + YLowess(IPOS)
            VarYExperimental = VarYExperimental + (YLowess(IPOS) * YLowess(IPOS))
        Next IPOS
        MoyResiduals = MoyResiduals / NLowess
        'SSRes ://VarResiduals/pointlowess
        VarResiduals = VarResiduals / NLowess
        'VarResiduals ://VarResiduals-MoyResiduals*MoyResiduals
        VarResiduals = VarResiduals - (MoyResiduals * MoyResiduals)
        StdResiduals = Math.Sqrt(VarResiduals)
        MoyYExperimental = MoyYExperimental / NLowess
        VarYExperimental = VarYExperimental / NLowess
        VarYExperimental = VarYExperimental - (MoyYExperimental * MoyYExperimental)
        'R2
        RSquare = (VarYExperimental - VarResiduals) / VarYExperimental

        ' R² is 1 - VarResiduals/VarYExperimental, so a Y variance of 4 and a residual variance of
        ' 1 give 0.75; slot 0 of XLowess holds no data point and is used to store it.
        XLowess(0) = RSquare
        TexteR2 = ""
        ' Str puts a leading space before a non-negative number, so 0.75 is shown as "R2= .75".
        If RSquare <> -1.0E+99 Then TexteR2 = "R2=" & Str(Math.Round(RSquare, 2))
        Form3.Label7.Text = TexteR2
        ' Each record is matched to its fitted row by identifier with a linear search.
        For iCompt = 1 To NbreIdentifiantsExplo
            If TabloStat(iCompt).ValeurStat(NumVarSelectCouleur) = StringManquant Then Continue For
            For IPOS = 1 To NLowess
                If IdenLowess(IPOS) = IdenExplo(iCompt) Then
                    ' The residual is standardised with the population mean and standard deviation
                    ' of all residuals.
                    Residu = (YEstimSuivi(IPOS) - MoyResiduals) / StdResiduals
                    ' Seven classes with bounds at ±0.5, ±1 and ±1.5; for example a standardised
                    ' residual of -1.2 gets "006".
                    If Form3.RadioButton4.Checked Then
                        Select Case Residu
                            Case Is < -1.5
                                SigneResiduals = "002"
                            Case Is < -1
                                SigneResiduals = "006"
                            Case Is < -0.5
                                SigneResiduals = "008"
                            Case Is <= 0.5
                                SigneResiduals = "012"
                            Case Is <= 1
                                SigneResiduals = "020"
                            Case Is <= 1.5
                                SigneResiduals = "022"
                            Case Is > 1.5
                                SigneResiduals = "028"
                        End Select
                    End If
                    ' Five classes with bounds at ±0.5 and ±1.5, so -1.2 gets "008" here.
                    If (Form3.RadioButton2.Checked) Then
                        Select Case Residu
                            Case Is < -1.5
                                SigneResiduals = "002"
                            Case Is < -0.5
                                SigneResiduals = "008"
                            Case Is <= 0.5
                                SigneResiduals = "012"
                            Case Is <= 1.5
                                SigneResiduals = "020"
                            Case Is > 1.5
                                SigneResiduals = "028"
                        End Select
                    End If
                    TabloStat(iCompt).ValeurStat(NumVarSelectCouleur) = SigneResiduals

                    ' Only circle maps carry a second copy of the colour value that also needs
                    ' updating.
                    If TypeCarteEnCours <> "CerclesColores" Then
                        Exit For
                    End If

                    'CERCLESCOLORES
                    IdenteBivar = TabloStat(iCompt).Iden
                    ' Array.BinarySearch needs TabCerclesIdentifiants to be sorted; overwriting
                    ' the loop variable IPOS is harmless only because the inner loop exits right
                    ' after.
                    IPOS = Array.BinarySearch(TabCerclesIdentifiants, IdenteBivar)

                    If IPOS > 0 Then
                        IPOS = TabRangsCerclesIdentifiants(IPOS)
                        CarteEnCercles(IPOS).ValeurStatCouleur = SigneResiduals
                    End If


                    Exit For
                End If
            Next IPOS
        Next iCompt

' Every path that jumps here, including the constant-data and zero-divisor cases, still sets
' YaLowess.
FinLissage:
        YaLowess = True

    End Sub
    ''' <summary>
    ''' Unless CheckBox3 is ticked, every record is passed to MettreAJourVariableExplo with the code
    ''' "000", the two check boxes are cleared and the maps are redistributed before the plot is
    ''' redrawn.
    ''' </summary>
    Public Sub GraphBivarSelectionExclusion()

        If Form3.CheckBox3.Checked = True Then Exit Sub
        Dim BTEST1 As String = "000"

        Dim iCompt As Long
        ' IdenExplo must hold at least UBound(TabloStat) entries, as GraphBivarExploLowess sizes
        ' it.
        For iCompt = 1 To UBound(TabloStat)
            MettreAJourVariableExplo(IdenExplo(iCompt), BTEST1)
        Next iCompt

        Form3.CheckBox1.Checked = False
        Form3.CheckBox2.Checked = False
        DistribuerCartes("Ecran", 1)
        GraphBivarExploManquantSelections()
        GraphBivarExploTracer("Ecran", 1)

    End Sub

End Module
