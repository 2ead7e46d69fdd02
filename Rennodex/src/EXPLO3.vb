' Fits an ordinary least-squares line between two variables chosen for the bivariate exploratory
' plot, shows its equation and correlation, and turns each observation's standardized residual
' into a color class. The class is written back into the shared TabloStat table and, for circle
' maps, into CarteEnCercles. While the data load, GraphBivarExploTransformations applies the
' per-axis transformation chosen in Form3 and marks impossible results with the -1.0E+99 missing
' sentinel. The LOWESS helpers, ported from Fortran, are a heapsort that reorders XLowess together
' with YLowess, XPos and IdenLowess, a local weighted fit Lowest for one abscissa, and a heapsort
' of robustness weights RW. All arrays are read from index 1.
Partial Module EXPLO

#Region "Régressions linéaires et LOWESS"

    Public Sub GraphBivarExploRegression()

        '//Obtenir les numéros de variables:
        Dim NumX As Int64 = RangVariablesGraphiqueBivarie(Form3.ListBox3.SelectedIndex + 1)
        Dim NumY As Int64 = RangVariablesGraphiqueBivarie(Form3.ListBox4.SelectedIndex + 1)
        ' NUA is the upper bound of TabloStat; every work array is resized to it and filled from
        ' index 1, so slot 0 stays unused.
        Dim NUA As Int64 = UBound(TabloStat)

        ReDim AbscissesExplo(NUA)
        ReDim OrdonneesExplo(NUA)
        ReDim ModalGraphBivar(NUA)
        ReDim IdenExplo(NUA)

        '//Chargement des vecteurs d'absisses, ordonnées et idens:
        Dim i As Int64
        For i = 1 To NUA
            AbscissesExplo(i) = Val(TabloStat(i).ValeurStat(NumX)) ' x
            OrdonneesExplo(i) = Val(TabloStat(i).ValeurStat(NumY)) ' y
            ' The transformation is applied in place through ByRef, so the stored coordinates are
            ' already log, root, square or inverse values when the regression runs.
            GraphBivarExploTransformations(AbscissesExplo(i), "X")
            GraphBivarExploTransformations(OrdonneesExplo(i), "Y")
            IdenExplo(i) = TabloStat(i).Iden
        Next i

        ' Without CheckBox1 only the coordinates are loaded; no regression, label or color
        ' recoding takes place.
        If Form3.CheckBox1.Checked = False Then Exit Sub
        '//Calcul des coordonnees et classes ESDA:
        Dim MOYX As Double = 0                ' Variables temporaires:
        Dim MOYY As Double = 0                ' Moyennes de X et Y
        Dim var2X As Double = 0               ' Carrés de X
        Dim var2Y As Double = 0               ' Carrés de Y
        Dim MOYZ As Double = 0               ' Moyenne de XY
        Dim compteurX As Int64 = 0            ' Compteur

        Dim j As Int64

        For j = 1 To NUA
            Dim XX As Double = AbscissesExplo(j)
            Dim YY As Double = OrdonneesExplo(j)
            ' A pair with a missing or untransformable coordinate has its color variable
            ' overwritten with StringManquant, which then serves as the exclusion marker in this
            ' loop and in the two below.
            If XX = -1.0E+99 Or YY = -1.0E+99 Then

                TabloStat(j).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            If TabloStat(j).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                compteurX = compteurX + 1
                MOYX = MOYX + XX
                MOYY = MOYY + YY
                var2X = var2X + XX * XX
                var2Y = var2Y + YY * YY
                MOYZ = MOYZ + XX * YY
            End If
        Next j

        '//Moyennes et variances:
        Dim VARX, VARY, ECX, ECY, COV As Double
        ' Moments are population ones, divided by n. Example: points (1,2),(2,4),(3,6) give
        ' MOYX=2, MOYY=4 and VARX=14/3-4=2/3. With fewer than two valid points the code beeps and
        ' aborts.
        If compteurX > 1 Then
            MOYX = MOYX / compteurX
            MOYY = MOYY / compteurX
            VARX = var2X / compteurX - MOYX * MOYX
            VARY = var2Y / compteurX - MOYY * MOYY
            ECX = Math.Sqrt(VARX)
            ECY = Math.Sqrt(VARY)
        Else
            Beep()
            Exit Sub
        End If

        '//Coefficients || droite de régression linéaire:
        COV = MOYZ / compteurX - MOYX * MOYY
        If VARX <= 0 Then
            Beep()
            Exit Sub
        End If
        CoeffA = COV / VARX
        CoeffB = MOYY - CoeffA * MOYX

        'Coefficient de corrélation: 
        'ATTENTION: Cov(aX,Y)=aCov(X,Y)
        If ECX * ECY <> 0 Then
            CoeffR = COV / (ECX * ECY)
            CoeffR2 = CoeffR * CoeffR
        Else
            CoeffR = -1.0E+99
            CoeffR2 = -1.0E+99
        End If
        '//Affichage du résultat 
        Dim s As String
        s = ""
        If CoeffR <> -1.0E+99 Then s = s + GraphBivarExploRegressionEcrireCorrelation() + vbCrLf
        s = s + GraphBivarExploRegressionEcrireEquation()

        Form3.Label1.Text = s


        '//Chargement des résidus || la moyenne des résidus:
        Dim ResidusStand As Double

        Dim Modal As String = ""

        Dim Moye As Double = 0
        Dim Ecty As Double = 0
        Dim Comp As Int64 = 0
        Dim y_est As Double
        Dim ResiduTemp As Double

        ' Second pass: computes the mean and population standard deviation of the residuals y -
        ' (aX+b) over the same valid points. ResidusStand stays 0 if the variance comes out zero
        ' or negative.
        For j = 1 To NUA

            Dim XX As Double = AbscissesExplo(j)
            Dim YY As Double = OrdonneesExplo(j)
            If XX = -1.0E+99 Or YY = -1.0E+99 Then

                TabloStat(j).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If


            If TabloStat(j).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                Comp = Comp + 1
                y_est = CoeffA * XX + CoeffB
                ResiduTemp = YY - y_est
                Moye = Moye + ResiduTemp
                Ecty = Ecty + (ResiduTemp * ResiduTemp)
            End If

        Next j

        '//Calcul éventuel de l'écart-type des résidus:
        If Comp <= 0 Then
            ResidusStand = 0
        Else
            Moye = Moye / Comp
            Ecty = Ecty / Comp
            Ecty = Ecty - (Moye * Moye)
            If Ecty <= 0 Then
                ResidusStand = 0
            Else
                ResidusStand = Math.Sqrt(Ecty)
            End If
        End If

        '//Calcul des résidus standardisés:
        For j = 1 To NUA

            Dim XX As Double = AbscissesExplo(j)
            Dim YY As Double = OrdonneesExplo(j)
            If XX = -1.0E+99 Or YY = -1.0E+99 Then

                TabloStat(j).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            If TabloStat(j).ValeurStat(NumVarSelectCouleur) <> StringManquant Then

                y_est = CoeffA * XX + CoeffB
                ResiduTemp = YY - y_est

                ' Residuals are centred and then divided by their standard deviation; with zero
                ' spread every point falls into the middle class "012".
                ResiduTemp = ResiduTemp - Moye

                If ResidusStand > 0 Then
                    ResiduTemp = ResiduTemp / ResidusStand
                Else
                    ResiduTemp = 0
                End If


                '//Ecriture de la variable synthétique:
                If Form3.RadioButton4.Checked = True Then

                    Select Case ResiduTemp
                        'Construction multicolore:
                        Case < -1.5
                            Modal = "002"
                        Case < -1.0
                            Modal = "006"
                        Case < -0.5
                            Modal = "008"
                        Case <= 0.5
                            Modal = "012"
                        Case <= 1.0
                            Modal = "020"
                        Case <= 1.5
                            Modal = "022"
                        Case > 1.5
                            Modal = "028"
                    End Select

                End If

                If Form3.RadioButton2.Checked = True Then

                    Select Case ResiduTemp
                        'Construction multicolore:
                        Case < -1.5
                            Modal = "002"
                        Case < -0.5
                            Modal = "008"
                        Case <= 0.5
                            Modal = "012"
                        Case <= 1.5
                            Modal = "020"
                        Case > 1.5
                            Modal = "028"
                    End Select

                End If

                ' The class code replaces this observation's value of the color variable, so the
                ' previous value is overwritten.
                TabloStat(j).ValeurStat(NumVarSelectCouleur) = Modal

            End If

            ' Runs for every row, including excluded ones, which pass their StringManquant value
            ' on to the map.
            If TypeCarteEnCours = "CerclesColores" Then

                Dim ii As Int64

                Dim IdenL As String = TabloStat(j).Iden

                'Chercher si l'identifiant existe dans la table TabCerclesIdentifiants (objets Cartographiques):
                Try
                    ' BinarySearch expects TabCerclesIdentifiants to be sorted. A miss returns a
                    ' negative index and an exception is mapped to 0; the ii > 0 test skips both,
                    ' so slot 0 never matches. TabRangsCerclesIdentifiants then maps the sorted
                    ' position back to the index in CarteEnCercles.
                    ii = Array.BinarySearch(TabCerclesIdentifiants, IdenL)
                Catch
                    ii = 0
                End Try
                'Si oui remettre à jour la variable Synthétique:
                If ii > 0 Then

                    'Rechercher le vrai ii:
                    ii = TabRangsCerclesIdentifiants(ii)

                    '//remise à jour du fichier cartographique: 
                    CarteEnCercles(ii).ValeurStatCouleur = TabloStat(j).ValeurStat(NumVarSelectCouleur)
                End If
            End If
        Next j

    End Sub
#End Region

    Public Sub GraphBivarExploAnnulerCouleurs()
        ' Colors are reset first, then the selections are cleared.
        CouleursSelectionInitialiser()
        GraphBivarExploAnnulerSelections()
    End Sub

    Public Sub GraphBivarExploTransformations(ByRef Valeur As Double, ByVal Axe As String)

        ' Sentinel input is returned unchanged. Axe "X" reads ListBox1 and "Y" reads ListBox2; any
        ' other Axe string reads no list box.
        If Valeur = -1.0E+99 Then
            Exit Sub
        End If

        Dim ChoixTransfo As String = ""

        Select Case Axe
            Case "X"
                ChoixTransfo = Form3.ListBox1.Text
            Case "Y"
                ChoixTransfo = Form3.ListBox2.Text
        End Select


        '//Suppression des caractères parasites:
        ChoixTransfo = RTrim(ChoixTransfo)
        ChoixTransfo = LTrim(ChoixTransfo)
        'Attention ne pas remplacer ces codes par des codes de ressources:
        If InStr(1, ChoixTransfo, "log10") > 0 Then
            ChoixTransfo = "log10"
        End If
        If InStr(1, ChoixTransfo, "rac2") > 0 Then
            ChoixTransfo = "rac2"
        End If
        If InStr(1, ChoixTransfo, "**2") > 0 Then
            ChoixTransfo = "**2"
        End If
        If InStr(1, ChoixTransfo, "1/") > 0 Then
            ChoixTransfo = "1/"
        End If

        Dim ChoixT1 As String = ""
        ChoixT1 = RechercheResource("T0391")

        ' The label matching resource T0391 leaves the value unchanged, and text matching no case
        ' is also left unchanged.
        Select Case ChoixTransfo
            Case ChoixT1

                Valeur = Valeur

            Case "log10"
                ' Out-of-domain inputs become the -1.0E+99 sentinel, which the regression then
                ' excludes. log10 needs a positive value, rac2 a non-negative one and 1/ a nonzero
                ' one.
                If Valeur > 0.0 Then
                    Valeur = Math.Log10(Valeur)
                Else
                    Valeur = -1.0E+99
                End If

            Case "rac2"
                If Valeur >= 0.0 Then
                    Valeur = Math.Sqrt(Valeur)
                Else
                    Valeur = -1.0E+99
                End If

            Case "**2"
                ' Values above sqrt(Double.MaxValue) would overflow when squared, so they become
                ' the sentinel instead.
                Dim vMax As Double = Math.Sqrt(Double.MaxValue)
                If Valeur > vMax Then
                    Valeur = -1.0E+99
                Else
                    Valeur = Math.Pow(Valeur, 2)
                End If

            Case "1/"
                If Valeur <> 0.0 Then
                    Valeur = 1.0 / Valeur
                Else
                    Valeur = -1.0E+99
                End If

        End Select

    End Sub

#Region "Lowess"
    'Purpose:    Fonctions/procedures annexes du lissage LOWESS.
    'Source : REMARK AS R58 APPL.STATIST. (1987) VOL.36, NO.1 - SUBROUTINE LOWEST
    '     Code VB .NET converti à partir du Fortran
    ' Adaptation au vbnet (essentiellement remplacement des entiers classiques par des entiers longs)

#Region "HeapsortLowess"

    'Tri par tas simultané de XLowess(i), YLowess(i), XPos(i) et IdenLowess(i) selon XLowess(i)

    Private Sub AdjustLowess(ByVal nHEAP As Int64, ByRef YLowess() As Double, ByRef XPos() As Int64, ByRef IdenLowess() As String, ByVal iADJUST As Int64, ByVal nADJUST As Int64)
        Dim LADJ As Int64
        Dim XADJ As Double
        Dim YADJ As Double
        Dim NPOSADJ As Int64
        Dim idenADJ As String

        ' Sift-down on a 1-based max-heap keyed on the module-level XLowess. The element at
        ' iADJUST is saved, and larger children move up to their parent Int(LADJ/2) until the
        ' saved element fits, within positions 1..nADJUST. YLowess, XPos and IdenLowess move with
        ' X so each row stays together.
        LADJ = iADJUST * 2
        XADJ = XLowess(iADJUST)
        YADJ = YLowess(iADJUST)
        NPOSADJ = XPos(iADJUST)
        idenADJ = IdenLowess(iADJUST)

        While LADJ <= nADJUST
            ' Picks the larger of the two children; the LADJ < nADJUST test keeps LADJ+1 inside
            ' the heap.
            If LADJ < nADJUST And XLowess(LADJ) < XLowess(LADJ + 1) Then LADJ = LADJ + 1

            If XADJ >= XLowess(LADJ) Then Exit While
            XLowess(Int(LADJ / 2)) = XLowess(LADJ)
            YLowess(Int(LADJ / 2)) = YLowess(LADJ)
            XPos(Int(LADJ / 2)) = XPos(LADJ)
            IdenLowess(Int(LADJ / 2)) = IdenLowess(LADJ)
            LADJ = LADJ * 2
        End While

        XLowess(Int(LADJ / 2)) = XADJ
        YLowess(Int(LADJ / 2)) = YADJ
        XPos(Int(LADJ / 2)) = NPOSADJ
        IdenLowess(Int(LADJ / 2)) = idenADJ

    End Sub


    Private Sub HeapSortLowess(ByVal nHEAP As Int64, ByRef YLowess() As Double, ByRef XPos() As Int64, ByRef IdenLowess() As String)
        Dim compt, LADJ, kADJ As Int64
        Dim VX, VY As Double
        Dim VNPOS As Int64
        Dim idenADJ As String

        ' The first loop builds the heap from the last parent down to the root. The second loop
        ' swaps the maximum at position 1 into position compt and re-sifts 1..compt-1, leaving
        ' XLowess ascending. Example with X = 5,1,9: the heap becomes 9,1,5, then 5,1,9, and
        ' finally 1,5,9.
        For compt = Int(nHEAP / 2) To 1 Step -1
            LADJ = compt
            kADJ = nHEAP
            AdjustLowess(nHEAP, YLowess, XPos, IdenLowess, LADJ, kADJ)
        Next

        For compt = nHEAP To 2 Step -1
            VX = XLowess(1)
            VY = YLowess(1)
            VNPOS = XPos(1)
            idenADJ = IdenLowess(1)
            XLowess(1) = XLowess(compt)
            YLowess(1) = YLowess(compt)
            XPos(1) = XPos(compt)
            IdenLowess(1) = IdenLowess(compt)
            XLowess(compt) = VX
            YLowess(compt) = VY
            XPos(compt) = VNPOS
            IdenLowess(compt) = idenADJ

            LADJ = 1
            kADJ = compt - 1
            AdjustLowess(nHEAP, YLowess, XPos, IdenLowess, LADJ, kADJ)
        Next compt

    End Sub
#End Region

#Region "SousProgLowess"

    Private Sub Lowest(ByVal iEnCours As Int64, ByVal XS As Double, ByRef YSS As Double, ByVal NLEFT As Int64, ByVal NRIGHT As Int64, ByVal USERW As Int64, ByRef ok As Integer, ByVal YLowess() As Double, ByRef RES() As Double, ByVal RW() As Double)

        ' RANGE spans the sorted abscissas and only scales the degeneracy test further down.
        ' HLowess is the larger distance from XS to the window ends NLEFT and NRIGHT.
        Dim RANGE As Double = XLowess(NLowess) - XLowess(1)
        Dim HLowess As Double = XS - XLowess(NLEFT)

        If HLowess < XLowess(NRIGHT) - XS Then HLowess = XLowess(NRIGHT) - XS

        Dim i As Int64
        Dim R As Double
        ' Points within 0.001*h get weight 1, points beyond 0.999*h get none, and points in
        ' between get the tricube (1-(r/h)^3)^3. For example, h=2 and r=1 give 0.875^3 ≈ 0.670.
        Dim h9 As Double = 0.999 * HLowess
        Dim h1 As Double = 0.001 * HLowess
        Dim A As Double = 0

        ' The scan starts at NLEFT and stops at the first point beyond the window on the right of
        ' XS. NRT is therefore the last index weighted, or NLowess if the scan reaches the end.
        For i = NLEFT To NLowess
            RES(i) = 0
            R = Math.Abs(XLowess(i) - XS)

            If R <= h9 Then
                If R <= h1 Then
                    RES(i) = 1

                ElseIf HLowess = 0 Then
                    GoTo L50
                Else
                    RES(i) = (1 - (R / HLowess) ^ 3) ^ 3
                End If

                ' USERW > 1 multiplies the distance weights by the robustness weights RW.
                If USERW > 1 Then RES(i) = RW(i) * RES(i)
                A = A + RES(i)
            ElseIf XLowess(i) > XS Then
                Exit For
            End If
        Next

        Dim NRT As Int64 = i - 1

        ' With no positive total weight, ok is 0 and YSS and YLowessEstim are left untouched;
        ' otherwise the weights are normalized to sum to 1.
        If A <= 0 Then
            ok = 0
            Exit Sub

        End If

        ok = 1

        For i = NLEFT To NRT
            If A = 0 Then GoTo L50

            RES(i) = RES(i) / A

        Next


        ' When the window has width, the weights are changed to give a local linear fit instead of
        ' a weighted mean. A becomes the weighted mean of x, C the weighted spread, and each
        ' weight is multiplied by 1 + B(x - A)/C with B = XS - A. This is skipped when sqrt(C) is
        ' at most 0.001 times RANGE, that is, when the x values are nearly equal.
        If HLowess > 0 Then
            A = 0

            For i = NLEFT To NRT
                A = A + RES(i) * XLowess(i)
            Next i

            Dim B As Double = XS - A
            Dim C As Double = 0

            For i = NLEFT To NRT
                C = C + RES(i) * ((XLowess(i) - A) ^ 2)
            Next i

            If Math.Sqrt(C) > 0.001 * RANGE Then
                If C = 0 Then
                    GoTo L50
                End If

                B = B / C
                For i = NLEFT To NRT
                    RES(i) = RES(i) * (B * (XLowess(i) - A) + 1)

                Next i
            End If
        End If


        ' The fitted value is the weighted sum of y; it is returned through YSS and also stored at
        ' iEnCours in YLowessEstim.
        YSS = 0
        For i = NLEFT To NRT
            YSS = YSS + RES(i) * YLowess(i)
        Next i

        YLowessEstim(iEnCours) = YSS
L50:

    End Sub

    Private Sub AdjustRW(ByVal iADJUST As Int64, ByVal nADJUST As Int64, ByRef RW() As Double)


        ' Same sift-down as AdjustLowess but on the single array RW, with no companion arrays.
        Dim LADJ As Int64 = iADJUST * 2
        Dim RWADJ As Double = RW(iADJUST)

        While LADJ <= nADJUST
            If LADJ < nADJUST And RW(LADJ) < RW(LADJ + 1) Then LADJ = LADJ + 1

            If RWADJ >= RW(LADJ) Then Exit While

            RW(Int(LADJ / 2)) = RW(LADJ)
            LADJ = LADJ * 2
        End While

        RW(Int(LADJ / 2)) = RWADJ

    End Sub


    Private Sub HeapSortRW(ByVal nHEAP As Int64, ByRef RW() As Double) 'Heapsort RW(i)

        ' Builds a max-heap, then repeatedly moves the root to the end, sorting RW(1..nHEAP) in
        ' place in ascending order.
        For iTas As Int64 = Int(nHEAP / 2) To 1 Step -1
            AdjustRW(iTas, nHEAP, RW)
        Next

        'Declaration des variables temporaires:
        Dim compt As Int64
        Dim VRW As Double

        For compt = nHEAP To 2 Step -1
            VRW = RW(1)
            RW(1) = RW(compt)
            RW(compt) = VRW
            AdjustRW(1, compt - 1, RW)
        Next

    End Sub




#End Region

#End Region

End Module
