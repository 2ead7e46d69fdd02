' Fits trend surfaces of order one to four by least squares to the signed statistic of each circle
' in CarteEnCercles. It records how much of the variance each order explains, then fills
' MaillageValeur with the chosen order's surface evaluated at each mesh cell centre.
' C8q_LissagesAST builds one 15×15 set of normal equations from the monomials that RemplirMonomes
' writes into the shared TrendB. It copies the leading blocks into TrendE/TrendY, TrendGG/TrendG
' and TrendHH/TrendH, solves the linear case inline, and hands the others to GelgQuadratic,
' GelgCubic and GelgQuartic, which overwrite those shared arrays in place.
' C8r_LissagesCalculerTendance reads the solved coefficients, so it is meaningful only after the
' solvers have run, and degenerate systems are reported through ByRef Booleans that these routines
' only ever set to True.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Rennodex.FORMULAIRE_ELARGI23

Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

#Region "Formes"

    'SONT DANS LE MODULE TRACER_FORMES

#End Region

#Region "Gradués et lissés avec courbes isaritmiques"

    'TRAITEMENTS LISSAGES   TRAITEMENTS LISSAGES   TRAITEMENTS LISSAGES   TRAITEMENTS LISSAGES   TRAITEMENTS LISSAGES   --------------------
    'Ttm Lissages "Analyse Spatiale"

    'VALEURS

    Private Sub C8q_LissagesAST(ByRef ErreurAST As Boolean)
        Dim XC, YC, Zk, Zy, Zj, Zi, Zh, Zg, DZ2, DY2, DY, MoyY, SumY, SomDY2 As Double
        Dim nRow As Long
        Dim TexteTrend As String
        Dim i, j, k As Long

        'lecture des valeurs du fichier d'entree

        Dim ntr As Long

        ' UBound gives the highest index and rows are read from 1, so index 0 is never used; an
        ' upper bound of 0 means there are no circles, and this is flagged before any array is
        ' sized.
        ntr = UBound(CarteEnCercles)
        If ntr = 0 Then
            ErreurAST = True
            Exit Sub
        End If

        ' The local arrays are sized to ntr so they keep the 1-based row numbering of
        ' CarteEnCercles.
        Dim Tab_Yck(ntr), Tab_XC(ntr), Tab_Yc(ntr), Tab_ValStat(ntr) As Double
        Dim Tab_Iden(ntr), Tab_Nomc(ntr) As String
        Dim Tab_Index(ntr) As Long

        For nRow = 1 To ntr
            With CarteEnCercles(nRow)
                Tab_XC(nRow) = .CoordCercleEcran.X
                Tab_Yc(nRow) = .CoordCercleEcran.Y
                Tab_ValStat(nRow) = .ValeurStatCercleSignee
                Tab_Iden(nRow) = .IdenCercle
                Tab_Nomc(nRow) = .NomCercle

            End With

        Next nRow

        ' The sums are built once for all 15 quartic terms. Because RemplirMonomes orders its terms by
        ' degree, the leading 3×3, 6×6 and 10×10 blocks are exactly the linear, quadratic and
        ' cubic normal equations.
        For j = 1 To 15
            TrendX(j) = 0
            For i = 1 To 15
                TrendD(j, i) = 0
            Next i
        Next j

        ' Each row adds the outer product of its 15 monomials to TrendD and its value times each
        ' monomial to TrendX. TrendD(1,1) therefore ends as ntr, TrendD(1,2) as the sum of X,
        ' TrendD(2,2) as the sum of X², and so on.
        For nRow = 1 To ntr
            XC = Tab_XC(nRow)
            YC = Tab_Yc(nRow)
            RemplirMonomes(15, XC, YC)
            Zk = Tab_ValStat(nRow)
            For j = 1 To 15
                For i = 1 To 15

                    TrendD(j, i) += TrendB(j) * TrendB(i)

                Next i

                TrendX(j) += Zk * TrendB(j)
            Next j
        Next nRow

        ' résolution des 4 systèmes d analyse trend analysis

        For j = 1 To 15
            ' Copies are needed because each Gelg solver reduces its matrix to triangular form and
            ' replaces its right-hand side with the coefficients. TrendD and TrendX stay intact
            ' for the inline linear solve below.
            TrendH(j) = TrendX(j)
            For i = 1 To 15
                TrendHH(j, i) = TrendD(j, i)
            Next i
        Next j

        For j = 1 To 10
            TrendG(j) = TrendX(j)
            For i = 1 To 10
                TrendGG(j, i) = TrendD(j, i)
            Next i
        Next j

        For j = 1 To 6
            TrendY(j) = TrendX(j)
            For i = 1 To 6
                TrendE(j, i) = TrendD(j, i)
            Next i
        Next j

        ' TrendD(1,1) is the row count, so this guards the divisions by it that follow.
        If TrendD(1, 1) = 0 Then
            ErreurAST = True
            Exit Sub
        End If

        Dim p, q, g1, g2, g3, h1, h2, h3, dmt As Double

        ' Eliminates the constant term. Subtracting p times row 1 from row 2 and q times row 1
        ' from row 3 leaves, with signs flipped, g1·b + g2·c = g3 and h1·b + h2·c = h3 for the X
        ' and Y coefficients b and c; dmt is the determinant of that pair.
        p = TrendD(1, 2) / TrendD(1, 1)
        q = TrendD(1, 3) / TrendD(1, 1)
        g1 = TrendD(1, 2) * p - TrendD(2, 2)
        g2 = TrendD(1, 3) * p - TrendD(2, 3)
        g3 = TrendX(1) * p - TrendX(2)
        h1 = TrendD(1, 2) * q - TrendD(3, 2)
        h2 = TrendD(1, 3) * q - TrendD(3, 3)
        h3 = TrendX(1) * q - TrendX(3)
        dmt = g2 * h1 - h2 * g1

        Dim x1 As Double

        x1 = (g3 * h1) - (h3 * g1)

        If dmt = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        ' Take points (0,0), (1,0), (0,1) with values 1, 3, 2. Then p = q = 1/3, g1 = -2/3, g2 =
        ' 1/3, g3 = -1, h1 = 1/3, h2 = -2/3, h3 = 0, and dmt = x1 = -1/3. So the Y coefficient is
        ' 1, then the X coefficient is 2 and the constant is 1, giving Z = 1 + 2X + Y.
        TrendZ(3) = x1 / dmt

        If g1 = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        TrendZ(2) = (g3 - g2 * TrendZ(3)) / g1

        If TrendD(1, 1) = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        TrendZ(1) = (TrendX(1) - (TrendD(1, 2) * TrendZ(2) + TrendD(1, 3) * TrendZ(3))) / TrendD(1, 1)

        Dim SS1, SS2, SS3 As Double

        SS1 = 0
        SS2 = 0
        SS3 = 0

        Dim SY1, SY2, Y2, VT1 As Double

        SY2 = 0
        VT1 = 0

        For nRow = 1 To ntr

            ' Tab_Yck is reused by every order to hold the fitted value at each circle.
            Tab_Yck(nRow) = TrendZ(1) + (TrendZ(2) * Tab_XC(nRow)) + (TrendZ(3) * Tab_Yc(nRow))
            SY1 = Tab_ValStat(nRow) - Tab_Yck(nRow)
            SS1 += SY1 * SY1
            SS2 += Tab_Yck(nRow)
            SS3 += (Tab_Yck(nRow) * Tab_Yck(nRow))
            SY2 += Tab_ValStat(nRow)
            VT1 += Tab_ValStat(nRow) * Tab_ValStat(nRow)

        Next

        ' on calcule le taux de variance expliquee en premier

        Dim VT2, SS23 As Double

        ' VT2 is the spread of the observed values about their mean and SS23 that of the fitted
        ' values about theirs, each computed as the sum of squares minus the squared sum over n.
        ' In the three-point example VT1 = 14 and SY2 = 6, so VT2 = 2; the exact fit also gives
        ' SS23 = 2, so TV = 100.
        VT2 = VT1 - ((SY2 * SY2) / ntr)
        SS23 = SS3 - ((SS2 * SS2) / ntr)

        Dim TV As Double

        ' A constant field gives VT2 = 0 and is reported as 0% instead of being divided.
        If VT2 <> 0 Then
            TV = 100 * SS23 / VT2
        Else
            TV = 0
        End If

        TauxVarianceExpliquee(1) = TV
        ' Erreur is cleared before each solver because the solvers can only set it to True.
        Dim Erreur As Boolean = False

        GelgQuadratic(Erreur)
        If Erreur Then
            ErreurAST = True
            Exit Sub
        End If

        'LISSAGE QUADRATIQUK

        SS1 = 0
        SS2 = 0
        SS3 = 0

        For nRow = 1 To ntr

            ' After GelgQuadratic, TrendY holds the six coefficients in RemplirMonomes order. The
            ' sum starts from the constant term because TrendB(1) is 1.
            Tab_Yck(nRow) = TrendY(1)

            XC = Tab_XC(nRow)
            YC = Tab_Yc(nRow)
            RemplirMonomes(6, XC, YC)

            For k = 2 To 6
                Tab_Yck(nRow) = Tab_Yck(nRow) + (TrendY(k) * TrendB(k))
            Next k

            SY1 = Tab_ValStat(nRow) - Tab_Yck(nRow)
            SS1 += SY1 * SY1
            SS2 += Tab_Yck(nRow)
            SS3 += (Tab_Yck(nRow) * Tab_Yck(nRow))


        Next

        ' VT2 from the linear pass is reused, since the observed values are the same for every
        ' order.
        SS23 = SS3 - ((SS2 * SS2) / ntr)

        Dim TVQ As Double

        If VT2 <> 0 Then
            TVQ = 100 * SS23 / VT2
        Else
            TVQ = 0
        End If

        TauxVarianceExpliquee(2) = TVQ
        Erreur = False

        GelgCubic(Erreur)
        If Erreur Then
            ErreurAST = True
            Exit Sub
        End If

        SS1 = 0
        SS2 = 0
        SS3 = 0

        'LISSAGES CUBIQUES

        For nRow = 1 To ntr

            ' After GelgCubic, TrendG holds the ten cubic coefficients.
            Tab_Yck(nRow) = TrendG(1)

            XC = Tab_XC(nRow)
            YC = Tab_Yc(nRow)
            RemplirMonomes(10, XC, YC)

            For k = 2 To 10
                Tab_Yck(nRow) = Tab_Yck(nRow) + (TrendG(k) * TrendB(k))
            Next k

            SY1 = Tab_ValStat(nRow) - Tab_Yck(nRow)
            SS1 += SY1 * SY1
            SS2 += Tab_Yck(nRow)
            SS3 += (Tab_Yck(nRow) * Tab_Yck(nRow))


        Next

        SS23 = SS3 - ((SS2 * SS2) / ntr)

        Dim TVC As Double

        If VT2 <> 0 Then
            TVC = 100 * SS23 / VT2
        Else
            TVC = 0
        End If

        TauxVarianceExpliquee(3) = TVC
        Erreur = False

        GelgQuartic(Erreur)
        If Erreur Then
            ErreurAST = True
            Exit Sub
        End If

        SS1 = 0
        SS2 = 0
        SS3 = 0

        'LISSAGES QUARTIQUES

        For nRow = 1 To ntr

            ' After GelgQuartic, TrendH holds all fifteen coefficients, and RemplirMonomes must
            ' fill every term.
            Tab_Yck(nRow) = TrendH(1)

            XC = Tab_XC(nRow)
            YC = Tab_Yc(nRow)
            RemplirMonomes(15, XC, YC)

            For k = 2 To 15
                Tab_Yck(nRow) = Tab_Yck(nRow) + (TrendH(k) * TrendB(k))
            Next k

            SY1 = Tab_ValStat(nRow) - Tab_Yck(nRow)
            SS1 += SY1 * SY1
            SS2 += Tab_Yck(nRow)
            SS3 += (Tab_Yck(nRow) * Tab_Yck(nRow))


        Next

        SS23 = SS3 - ((SS2 * SS2) / ntr)

        Dim TVH As Double

        If VT2 <> 0 Then
            TVH = 100 * SS23 / VT2
        Else
            TVH = 0
        End If

        TauxVarianceExpliquee(4) = TVH

        'ECRITURE DES TAUX DE VARIANCE EXPLIQUEE

        TexteTrend = RechercheResource("T1079") & vbCrLf & vbCrLf

        For i = 1 To 4
            TexteTrend = TexteTrend & RechercheResource("T1080") & Str(i) & " : " & Str(TauxVarianceExpliquee(i)) & vbCrLf

        Next i

        'CALCUL DES VALEURS DE CHAQUE CELLULE

        Dim Ncell As Long
        Dim XT, YT As Double

        ' Only the first cell's size is read, so its half-width and half-height are added to every
        ' cell's corner. For example, a 7×6 rectangle at (10,20) gives the centre (13.5,23), since
        ' / yields a Double.
        Dim R1 As Rectangle = MaillageElement(1)
        Dim dX = R1.Width / 2
        Dim DemiY = R1.Height / 2

        ' The spin box value is converted to Integer and picks the order used for every cell and
        ' for the legend.
        Dim OrdreSurface As Integer = Fform1.NumericUpDown9.Value

        Ncell = 0
        ' Ncell is incremented before use, so cells run from 1 to nCellules, matching the 1-based
        ' MaillageElement and MaillageValeur.
        While Ncell < nCellules

            Ncell += 1

            R1 = MaillageElement(Ncell)
            XT = R1.X + dX
            YT = R1.Y + DemiY

            MaillageValeur(Ncell) = C8r_LissagesCalculerTendance(XT, YT, OrdreSurface)

        End While

        'TEXTE LEGENDE GAUCHE

        TexteMethode = RechercheResource("T1081") & vbCrLf & RechercheResource("T1080") & Str(OrdreSurface) & vbCrLf
        ' Math.Round to one decimal uses the default round-half-to-even rule, and Str puts a
        ' leading space before non-negative numbers, so 87.46 is written as " 87.5%".
        TexteMethode = TexteMethode & RechercheResource("T1079") & " = " & Str(Math.Round(TauxVarianceExpliquee(OrdreSurface), 1)) & "%"

    End Sub 'C8q_LissagesAST

    ''' <summary>
    ''' Evaluates the fitted surface of the given order at one point. It overwrites the shared
    ''' TrendB through RemplirMonomes.
    ''' </summary>
    Private Function C8r_LissagesCalculerTendance(XC As Double, YC As Double, OrdreSurface As Integer) As Double
        Dim LissageTrend As Double

        ' An order outside 1 to 4 matches no case, and the function returns 0.
        Select Case OrdreSurface

            Case 1

                ' Order 1 uses the inline-solved TrendZ directly and leaves TrendB untouched.
                LissageTrend = TrendZ(1) + (TrendZ(2) * XC) + (TrendZ(3) * YC)

            Case 2

                LissageTrend = TrendY(1)
                RemplirMonomes(6, XC, YC)
                For k As Long = 2 To 6
                    LissageTrend = LissageTrend + (TrendY(k) * TrendB(k))
                Next k

            Case 3

                LissageTrend = TrendG(1)
                RemplirMonomes(10, XC, YC)
                For k As Long = 2 To 10
                    LissageTrend = LissageTrend + (TrendG(k) * TrendB(k))
                Next k

            Case 4

                LissageTrend = TrendH(1)
                RemplirMonomes(15, XC, YC)
                For k As Long = 2 To 15
                    LissageTrend = LissageTrend + (TrendH(k) * TrendB(k))
                Next k

        End Select

        C8r_LissagesCalculerTendance = LissageTrend

    End Function

    ''' <summary>
    ''' Writes the monomials of X and Y into TrendB in degree order: 1, X, Y, X², XY, Y², X³, X²Y,
    ''' XY², Y³, X⁴, X³Y, X²Y², XY³, Y⁴. Nsize 3, 6 or 10 stops after that many terms and leaves the
    ''' higher entries as they were; any other value fills all 15. For X = 2, Y = 3 the list is 1,
    ''' 2, 3, 4, 6, 9, 8, 12, 18, 27, 16, 24, 36, 54, 81.
    ''' </summary>
    Private Sub RemplirMonomes(Nsize As Long, X As Double, Y As Double)

        TrendB(1) = 1
        TrendB(2) = X
        TrendB(3) = Y

        If Nsize <> 3 Then

            Dim XX = X * X
            Dim YY = Y * Y

            TrendB(4) = XX
            TrendB(5) = X * Y
            TrendB(6) = YY

            If Nsize <> 6 Then

                Dim XXX = XX * X
                Dim YYY = YY * Y

                TrendB(7) = XXX
                TrendB(8) = XX * Y
                TrendB(9) = X * YY
                TrendB(10) = YYY

                If Nsize <> 10 Then

                    Dim XXXX = XX * XX
                    Dim YYYY = YY * YY

                    TrendB(11) = XXXX
                    TrendB(12) = XXX * Y
                    TrendB(13) = XX * YY
                    TrendB(14) = X * YYY
                    TrendB(15) = YYYY

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Solves TrendHH·c = TrendH for 15 unknowns in place, by Gaussian elimination with partial
    ''' pivoting. On success TrendH holds the quartic coefficients and TrendHH a unit upper
    ''' triangle. A pivot below Eps sets the flag and leaves both arrays partly reduced, and any
    ''' exception is shown in a message box and also sets the flag.
    ''' </summary>
    Private Sub GelgQuartic(ByRef ErreurCalculAST As Boolean)

        Try

            Dim NNR As Long = 15 'nombre max de Ts utilises dans la procedure
            ' Any pivot whose magnitude is below this is treated as zero.
            Dim Eps As Double = 1.0E-30

            Dim LigneMax, i, j, k, kk As Long
            Dim Amax, SS, TT, UU, UD As Double

            'PoindDiv:
            For k = 1 To NNR - 1

                Amax = 0

                For i = k To NNR
                    ' Keeps the first row with the largest magnitude in column k. Only a strictly
                    ' greater value replaces it, so ties keep the upper row.
                    If Not (Amax >= Math.Abs(TrendHH(i, k))) Then
                        LigneMax = i
                        Amax = Math.Abs(TrendHH(i, k))
                    End If
                Next i

                If (Amax < Eps) Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                ' Columns before k are already zero in rows k and below, so the swap can start at
                ' column k.
                If LigneMax <> k Then

                    'PermutationLignePivot:
                    For j = k To NNR
                        SS = TrendHH(LigneMax, j)
                        TrendHH(LigneMax, j) = TrendHH(k, j)
                        TrendHH(k, j) = SS
                    Next j

                    SS = TrendH(LigneMax)
                    TrendH(LigneMax) = TrendH(k)
                    TrendH(k) = SS

                End If

                TT = TrendHH(k, k)

                If TT = 0 Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                'Divise la ligne pivot par TT:
                For j = k To NNR
                    ' This division makes the diagonal 1, which lets the back substitution skip
                    ' dividing.
                    TrendHH(k, j) = TrendHH(k, j) / TT
                Next j

                TrendH(k) = TrendH(k) / TT

                'Elimine x(k) de la ligne i:
                For i = k + 1 To NNR

                    ' UU is read before the row update because the update turns TrendHH(i,k) into
                    ' zero.
                    UU = TrendHH(i, k)
                    For j = k To NNR
                        TrendHH(i, j) = TrendHH(i, j) - (UU * TrendHH(k, j))
                    Next j

                    TrendH(i) = TrendH(i) - (UU * TrendH(k))
                Next i

            Next k

            'Resolution du systeme triangularise:

            UD = TrendHH(NNR, NNR)

            ' The elimination loop stops at NNR-1, so the last diagonal was neither pivot-checked
            ' nor normalised; that is done here instead.
            If Not (Math.Abs(UD) < Eps) Then

                TrendHH(NNR, NNR) = 1

                If UD = 0 Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                TrendH(NNR) = TrendH(NNR) / UD

                For k = 2 To NNR
                    ' kk runs from NNR-1 down to 1. Each unknown is its normalised right-hand side
                    ' minus the row's entries times the later unknowns, which are already solved.
                    kk = NNR - k + 1
                    SS = 0
                    For j = kk + 1 To NNR
                        SS = SS + (TrendHH(kk, j) * TrendH(j))
                    Next j
                    TrendH(kk) = TrendH(kk) - SS
                Next k

            Else
                ' Fin:
                ErreurCalculAST = True
                Exit Sub
            End If

        Catch ex As Exception
            ' The message shows the exception text followed by resource text T0808.
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("T0808") & vbCrLf & vbCrLf, vbExclamation, "Rennodex")
            ErreurCalculAST = True

        End Try


    End Sub



    ''' <summary>
    ''' Runs the same elimination and back substitution as GelgQuartic on the 6×6 TrendE. On success
    ''' TrendY holds the quadratic coefficients; on failure the flag is set.
    ''' </summary>
    Private Sub GelgQuadratic(ByRef ErreurCalculAST As Boolean)

        Try

            ' Six unknowns: 1, X, Y, X², XY, Y².
            Dim NNR As Long = 6 'nombre max de Ts utilises dans la procedure
            Dim Eps As Double = 1.0E-30

            Dim LigneMax, i, j, k, kk As Long
            Dim Amax, SS, TT, UU, UD As Double

            'PoindDiv:
            For k = 1 To NNR - 1

                Amax = 0

                For i = k To NNR
                    If Not (Amax >= Math.Abs(TrendE(i, k))) Then
                        LigneMax = i
                        Amax = Math.Abs(TrendE(i, k))
                    End If
                Next i

                If (Amax < Eps) Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                If LigneMax <> k Then

                    'PermutationLignePivot:
                    For j = k To NNR
                        SS = TrendE(LigneMax, j)
                        TrendE(LigneMax, j) = TrendE(k, j)
                        TrendE(k, j) = SS
                    Next j

                    SS = TrendY(LigneMax)
                    TrendY(LigneMax) = TrendY(k)
                    TrendY(k) = SS

                End If

                TT = TrendE(k, k)

                If TT = 0 Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                'Divise la ligne pivot par TT:
                For j = k To NNR
                    TrendE(k, j) = TrendE(k, j) / TT
                Next j

                TrendY(k) = TrendY(k) / TT

                'Elimine x(k) de la ligne i:
                For i = k + 1 To NNR

                    UU = TrendE(i, k)
                    For j = k To NNR
                        TrendE(i, j) = TrendE(i, j) - (UU * TrendE(k, j))
                    Next j

                    TrendY(i) = TrendY(i) - (UU * TrendY(k))
                Next i

            Next k

            'Resolution du systeme triangularise:

            UD = TrendE(NNR, NNR)

            If Not (Math.Abs(UD) < Eps) Then

                TrendE(NNR, NNR) = 1

                If UD = 0 Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                TrendY(NNR) = TrendY(NNR) / UD

                For k = 2 To NNR
                    kk = NNR - k + 1
                    SS = 0
                    For j = kk + 1 To NNR
                        SS = SS + (TrendE(kk, j) * TrendY(j))
                    Next j
                    TrendY(kk) = TrendY(kk) - SS
                Next k

            Else
                ' Fin:
                ErreurCalculAST = True
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("T0808") & vbCrLf & vbCrLf, vbExclamation, "Rennodex")
            ErreurCalculAST = True

        End Try


    End Sub

    ''' <summary>
    ''' Runs the same elimination and back substitution as GelgQuartic on the 10×10 TrendGG. On
    ''' success TrendG holds the cubic coefficients; on failure the flag is set.
    ''' </summary>
    Private Sub GelgCubic(ByRef ErreurCalculAST As Boolean)

        Try

            ' Ten unknowns: the quadratic terms plus X³, X²Y, XY², Y³.
            Dim NNR As Long = 10 'nombre max de Ts utilises dans la procedure
            Dim Eps As Double = 1.0E-30

            Dim LigneMax, i, j, k, kk As Long
            Dim Amax, SS, TT, UU, UD As Double

            'PoindDiv:
            For k = 1 To NNR - 1

                Amax = 0

                For i = k To NNR
                    If Not (Amax >= Math.Abs(TrendGG(i, k))) Then
                        LigneMax = i
                        Amax = Math.Abs(TrendGG(i, k))
                    End If
                Next i

                If (Amax < Eps) Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                If LigneMax <> k Then

                    'PermutationLignePivot:
                    For j = k To NNR
                        SS = TrendGG(LigneMax, j)
                        TrendGG(LigneMax, j) = TrendGG(k, j)
                        TrendGG(k, j) = SS
                    Next j

                    SS = TrendG(LigneMax)
                    TrendG(LigneMax) = TrendG(k)
                    TrendG(k) = SS

                End If

                TT = TrendGG(k, k)

                If TT = 0 Then
                    ErreurCalculAST = True
                    Exit Sub
                End If

                'Divise la ligne pivot par TT:
                For j = k To NNR
                    TrendGG(k, j) = TrendGG(k, j) / TT
                Next j

                TrendG(k) = TrendG(k) / TT

                'Elimine x(k) de la ligne i:
                For i = k + 1 To NNR

                    UU = TrendGG(i, k)
                    For j = k To NNR
                        TrendGG(i, j) = TrendGG(i, j) - (UU * TrendGG(k, j))
                    Next j

                    TrendG(i) = TrendG(i) - (UU * TrendG(k))
                Next i

            Next k

            'Resolution du systeme triangularise:

            UD = TrendGG(NNR, NNR)

            ' A last diagonal below Eps sets the flag; otherwise it becomes 1 and the right-hand
            ' side is divided by it.
            If Not (Math.Abs(UD) < Eps) Then

                TrendGG(NNR, NNR) = 1

                If UD = 0 Then
                    Exit Sub
                End If

                TrendG(NNR) = TrendG(NNR) / UD

                For k = 2 To NNR
                    kk = NNR - k + 1
                    SS = 0
                    For j = kk + 1 To NNR
                        SS = SS + (TrendGG(kk, j) * TrendG(j))
                    Next j
                    TrendG(kk) = TrendG(kk) - SS
                Next k

            Else
                ' Fin:
                ErreurCalculAST = True
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("T0808") & vbCrLf & vbCrLf, vbExclamation, "Rennodex")
            ErreurCalculAST = True

        End Try


    End Sub

#End Region

End Module
