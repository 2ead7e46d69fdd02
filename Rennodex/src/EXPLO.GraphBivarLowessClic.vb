' Fits a robust Lowess curve of one explorer variable on another, turns each observation's
' standardized residual into a colour class code, and shows a label for the plotted point under a
' mouse click. GraphBivarExploLowess fills the shared IdenExplo, AbscissesExplo and OrdonneesExplo
' arrays in TabloStat order. The two other routines read those arrays by the same index, so they
' depend on it having filled them. The colour variable column of TabloStat (NumVarSelectCouleur)
' is read as a missing flag and then overwritten with the class codes, and circle maps receive the
' same codes. The fitted values, the R² and the YaLowess flag are left in _INITIALISATIONS.
Partial Module EXPLO

    ''' <summary>
    ''' Calcule la courbe de Lowess du graphe bivarié et colorie les observations selon les résidus standardisés
    ''' </summary>
    ''' <param name="TypeAffichage">Ecran, Page de garde, Page libre,Fenetre 1, Fenetre 2, Export carte, PDF A4</param>
    ''' <param name="RepertoireSortie"></param>
    Public Sub GraphBivarExploLowess(TypeAffichage As String, RepertoireSortie As String)

        'PROGRAMME LOWESS

        Dim NumVariableExploX As Long
        Dim NumVariableExploY As Long

        ' ListBox indices start at 0 while RangVariablesGraphiqueBivarie is read from 1, hence the
        ' +1. The result is the ValeurStat column holding each chosen variable.
        NumVariableExploX = _INITIALISATIONS.RangVariablesGraphiqueBivarie(Form3.ListBox3.SelectedIndex + 1)

        NumVariableExploY = _INITIALISATIONS.RangVariablesGraphiqueBivarie(Form3.ListBox4.SelectedIndex + 1)

        ' TabloStat is used from index 1, so NIden is the number of observations. Every working
        ' array is sized to it here and shrunk to the kept count further down.
        Dim NIden As Long = UBound(_INITIALISATIONS.TabloStat)

        'Dimensionnement
        ReDim _INITIALISATIONS.AbscissesExplo(NIden)
        ReDim _INITIALISATIONS.OrdonneesExplo(NIden)
        ReDim _INITIALISATIONS.ModalGraphBivar(NIden)
        ReDim _INITIALISATIONS.IdenExplo(NIden)

        ReDim _INITIALISATIONS.XLowess(NIden)

        Dim YLowess(NIden) As Double
        Dim TriAbscLowess(NIden) As Long
        Dim TriIdenLowess(NIden) As String
        ReDim _INITIALISATIONS.YLowessEstim(NIden)
        Dim RobusWeights(NIden) As Double
        Dim YLowessResiduels(NIden) As Double

        'Lecture des valeurs X et Y et des identifiants
        For i = 1 To NIden
            ' Val reads the leading number of the text with a period as decimal separator, so
            ' non-numeric text becomes 0. The transformation chosen for each axis is then applied
            ' in place.
            _INITIALISATIONS.AbscissesExplo(i) = Val(_INITIALISATIONS.TabloStat(i).ValeurStat(NumVariableExploX))
            _INITIALISATIONS.OrdonneesExplo(i) = Val(_INITIALISATIONS.TabloStat(i).ValeurStat(NumVariableExploY))
            GraphBivarExploTransformations(_INITIALISATIONS.AbscissesExplo(i), "X")
            GraphBivarExploTransformations(_INITIALISATIONS.OrdonneesExplo(i), "Y")
            _INITIALISATIONS.IdenExplo(i) = _INITIALISATIONS.TabloStat(i).Iden
        Next

        'INITIALISATION des valeurs extrêmes
        Dim MindeExplo_X As Double = 1.0E+99
        Dim MaxdeExplo_X As Double = -1.0E+99

        Dim MindeExplo_Y As Double = 1.0E+99
        Dim MaxdeExplo_Y As Double = -1.0E+99

        Dim AbscissesExplo_temp As Double = 0
        Dim OrdonneesExplo_temp As Double = 0

        'Début de la boucle sur les Idens
        _INITIALISATIONS.NLowess = 0

        For i = 1 To NIden

            AbscissesExplo_temp = _INITIALISATIONS.AbscissesExplo(i)
            OrdonneesExplo_temp = _INITIALISATIONS.OrdonneesExplo(i)

            'Valeur statistique manquante
            If AbscissesExplo_temp = -1.0E+99 Or OrdonneesExplo_temp = -1.0E+99 Then
                ' The -1E+99 test runs on the transformed values. An observation with either
                ' coordinate missing gets the missing string in its colour variable, which also
                ' keeps it out of the fit below.
                _INITIALISATIONS.TabloStat(i).ValeurStat(_INITIALISATIONS.NumVarSelectCouleur) = _INITIALISATIONS.StringManquant
            End If

            'Permet d'avoir du "manquant" sur Z pour la "carte manquant"
            If _INITIALISATIONS.TabloStat(i).ValeurStat(_INITIALISATIONS.NumVarSelectCouleur) <> _INITIALISATIONS.StringManquant Then

                ' Observations already marked missing in the colour variable, here or by an
                ' earlier call, are skipped. Kept ones are packed from index 1, with their
                ' TabloStat index in TriAbscLowess and their identifier in TriIdenLowess, so they
                ' can be matched again after sorting.
                _INITIALISATIONS.NLowess = _INITIALISATIONS.NLowess + 1

                _INITIALISATIONS.XLowess(_INITIALISATIONS.NLowess) = AbscissesExplo_temp

                YLowess(_INITIALISATIONS.NLowess) = OrdonneesExplo_temp

                TriAbscLowess(_INITIALISATIONS.NLowess) = i

                TriIdenLowess(_INITIALISATIONS.NLowess) = _INITIALISATIONS.IdenExplo(i)

                MindeExplo_X = Math.Min(AbscissesExplo_temp, MindeExplo_X)

                MaxdeExplo_X = Math.Max(AbscissesExplo_temp, MaxdeExplo_X)
                MindeExplo_Y = Math.Min(OrdonneesExplo_temp, MindeExplo_Y)
                MaxdeExplo_Y = Math.Max(OrdonneesExplo_temp, MaxdeExplo_Y)

            End If

        Next

        'Mise à jour du dimensionnement
        ReDim Preserve _INITIALISATIONS.XLowess(_INITIALISATIONS.NLowess + 1)
        ' The size NLowess + 1 keeps index 1 valid even when nothing is kept. Index 0 of XLowess
        ' later carries the R².
        ReDim Preserve YLowess(_INITIALISATIONS.NLowess + 1)
        ReDim Preserve TriAbscLowess(_INITIALISATIONS.NLowess + 1)
        ReDim Preserve TriIdenLowess(_INITIALISATIONS.NLowess + 1)
        ReDim Preserve _INITIALISATIONS.YLowessEstim(_INITIALISATIONS.NLowess + 1)
        ReDim Preserve RobusWeights(_INITIALISATIONS.NLowess + 1)
        ReDim Preserve YLowessResiduels(_INITIALISATIONS.NLowess + 1)

        '#############################################################
        '#######            COURBES DE LOWESS                #########
        '#############################################################

        If Not (MaxdeExplo_X - MindeExplo_X = 0.0 Or MaxdeExplo_Y - MindeExplo_Y = 0.0) Then


            '######################################
            '###   TRI SUIVANT LES VALEURS DE X ###

            HeapSortLowess(_INITIALISATIONS.NLowess, YLowess, TriAbscLowess, TriIdenLowess)

            ' This block runs only when both X and Y vary; a non-zero Y range also keeps the Y
            ' variance used as the R² divisor above zero. From here on the window and
            ' interpolation rely on XLowess being ascending. NumericUpDown1 gives the span as a
            ' percentage: 30 means each local fit uses 30 % of the kept points.
            Dim FractionPoints As Double = Form3.NumericUpDown1.Value / 100

            ' distance is in X units, and NumIterations = 2 gives three passes: one plain fit and
            ' two robust refits.
            Dim distance As Double = 1

            Dim NumIterations As Long = 2

            '#######################################
            'CALCUL ESTIMATEURS DE LOWESS DEBUT

            If _INITIALISATIONS.NLowess < 2 Then
                ' Reached with zero kept points too, because the sentinels give a non-zero range.
                ' The copy then uses the spare index 1.
                _INITIALISATIONS.YLowessEstim(1) = YLowess(1)
                Exit Sub
            End If

            '/* Determine the number of observations to be used in calculating each Y Loess estimate. */
            Dim ns As Double  '/* to avoid integer division */

            ' Window size example: 30 % of 20 points gives 6. The value is clamped to [2, NLowess]
            ' and converted to a whole count in nsm, where VB rounds half to even, so 7.5 becomes
            ' 8.
            ns = FractionPoints * _INITIALISATIONS.NLowess

            If (ns > _INITIALISATIONS.NLowess) Then
                ns = _INITIALISATIONS.NLowess
            End If

            If (ns < 2) Then
                ns = 2
            End If

            Dim nsm As Long = ns

            '/* using ns as the number of points in the window width around each Y observation, calculate the loess smoother */
            '/* begin the main loop of loess smoothing (reweighting) */

            Dim iter As Long
            Dim j As Long
            Dim j1 As Long
            Dim EstimationOk As Integer

            For iter = 1 To NumIterations + 1

                Dim jMin As Long '/* points considered are from jMin to jMax */
                Dim jMax As Long
                Dim nrt As Long

                ' Each pass restarts with the window on the first nsm points and with no point
                ' evaluated yet (nrt = 0).
                jMin = 1
                jMax = nsm
                nrt = 0
                j = 1

                Do

                    '/* move the window jMin to jMax so that it holds the points nearest to x(j) */
                    If jMax < _INITIALISATIONS.NLowess Then
                        ' While a point lies beyond the window, the window slides right whenever
                        ' x(j) is farther from its left end than from that next point. Continue Do
                        ' re-tests with the same j, so the window can move several steps. Example:
                        ' x = 1,2,3,4, nsm = 2, j = 3. First 3−1 = 2 > 3−3 = 0, so the window
                        ' moves to 2..3. Then 3−2 = 1 is not > 4−3 = 1, so it stays.
                        Dim DistGauche As Double = _INITIALISATIONS.XLowess(j) - _INITIALISATIONS.XLowess(jMin)
                        Dim DistDroite As Double = _INITIALISATIONS.XLowess(jMax + 1) - _INITIALISATIONS.XLowess(j)
                        If DistGauche > DistDroite Then
                            jMin = jMin + 1
                            jMax = jMax + 1
                            Continue Do
                        End If
                    End If

                    '/* use the subroutine lowest to obtain the Y loess estimate at _INITIALISATIONS.XLowess(j) */

                    Dim xlowj As Double = _INITIALISATIONS.XLowess(j)
                    Dim YLowessEstimj As Double = YLowess(j)

                    ' Lowest fits the local estimate at x(j) from points jMin..jMax and reports
                    ' success in EstimationOk. The pass number, the residuals and RobusWeights
                    ' from the previous pass are passed along with it.
                    Lowest(j, xlowj, YLowessEstimj, jMin, jMax, iter, EstimationOk, YLowess, YLowessResiduels, RobusWeights)

                    '/* if the loess estimate was unreliable, the observed value is kept */
                    If EstimationOk <> 1 Then
                        _INITIALISATIONS.YLowessEstim(j) = YLowess(j)
                    End If

                    '/* points between the present and previous used in the loess estimate are given interpolated loess values between the two points */
                    If (nrt < (j - 1)) Then
                        ' Points skipped since the last evaluated one (nrt) get a linear
                        ' interpolation between the two estimates. For example, x(nrt) = 2, x(j) =
                        ' 4 and x(j1) = 3 give Alpha = 0.5, the average of both. nrt is 0 only for
                        ' j = 1, where this test is false.
                        Dim DENLowess As Double

                        DENLowess = _INITIALISATIONS.XLowess(j) - _INITIALISATIONS.XLowess(nrt)

                        For j1 = nrt + 1 To j - 1

                            ' Equal X at both ends would divide by zero. In that case the whole
                            ' routine jumps to 9999, skipping the R², the colouring and YaLowess.
                            If DENLowess = 0 Then
                                GoTo 9999
                            End If

                            Dim Alpha As Double = (_INITIALISATIONS.XLowess(j1) - _INITIALISATIONS.XLowess(nrt)) / DENLowess
                            _INITIALISATIONS.YLowessEstim(j1) = Alpha * _INITIALISATIONS.YLowessEstim(j) + (1.0 - Alpha) * _INITIALISATIONS.YLowessEstim(nrt)
                        Next
                    End If

                    ' Starting from the point just evaluated, the scan ahead stops at the first X
                    ' beyond Coupure = x(nrt) + distance or at the last point. Along the way,
                    ' points with exactly the same X as x(nrt) copy its estimate and advance nrt.
                    nrt = j

                    '/* at a new x(i) that is greater than the previous x(i), calculate the loess y at the next x(i). */
                    Dim Coupure As Double = _INITIALISATIONS.XLowess(nrt) + distance

                    '/* find next place for loess y evaluation */
                    For j = nrt + 1 To _INITIALISATIONS.NLowess
                        If _INITIALISATIONS.XLowess(j) > Coupure Then
                            GoTo 250
                        End If
                        If _INITIALISATIONS.XLowess(j) <> _INITIALISATIONS.XLowess(nrt) Then
                            GoTo 240
                        End If
                        _INITIALISATIONS.YLowessEstim(j) = _INITIALISATIONS.YLowessEstim(nrt)
                        nrt = j
240:
                    Next

250:
                    '/* do not extrapolate before first point or after the last */
                    j = nrt + 1

                    If j < (j - 1) Then
                        j = j - 1
                    End If

                    ' The pass ends once the last point has an estimate. Otherwise evaluation
                    ' resumes at nrt + 1, the first point without one.
                    If (nrt >= _INITIALISATIONS.NLowess) Then
                        Exit Do
                    End If

                Loop

                '/* finished the calculation of the loess estimator */

                '/* calculate the residuals at each of the points to be used in the next iteration of the robust smoother calculation */
                For j = 1 To _INITIALISATIONS.NLowess
                    ' Residuals against this pass's estimates give the robustness weights, and
                    ' through them the next pass's local fits.
                    YLowessResiduels(j) = YLowess(j) - _INITIALISATIONS.YLowessEstim(j)
                Next

                '/* no reweighting is needed for the final iteration */

                If iter <= NumIterations Then
                    ' RobusWeights first holds the absolute residuals so they can be sorted to
                    ' find their median. It is then overwritten with the weights by observation
                    ' index.
                    For j = 1 To _INITIALISATIONS.NLowess
                        RobusWeights(j) = Math.Abs(YLowessResiduels(j))
                    Next

                    HeapSortRW(_INITIALISATIONS.NLowess, RobusWeights)

                    ' Middle ranks: with 7 points JLevel = JHigh = 4, the median. With 8 points
                    ' JLevel = 5 and JHigh = 4, so 3 times their sum is 6 times the mean of the
                    ' two middle values.
                    Dim JLevel As Long = (_INITIALISATIONS.NLowess \ 2) + 1
                    Dim JHigh As Long = (_INITIALISATIONS.NLowess) - JLevel + 1

                    '/*  calculate the 6*the median of the absolute residuals */
                    Dim CMAD As Double

                    CMAD = 3.0 * (RobusWeights(JLevel) + RobusWeights(JHigh))
                    ' Weights follow the bisquare on R/CMAD. Residuals up to 0.1 % of CMAD keep
                    ' weight 1, those beyond 99.9 % get 0, and R = 3 with CMAD = 6 gives (1 −
                    ' 0.25)² = 0.5625.
                    Dim C9 As Double = 0.999 * CMAD
                    Dim C1 As Double = 0.001 * CMAD

                    '/* calculate the robustness weights */
                    For j = 1 To _INITIALISATIONS.NLowess
                        Dim R As Double
                        R = Math.Abs(YLowessResiduels(j))
                        If R <= C1 Then
                            RobusWeights(j) = 1.0
                        ElseIf R <= C9 Then
                            If CMAD = 0 Then
                                GoTo 9999
                            End If
                            RobusWeights(j) = Math.Pow(1.0 - (Math.Pow(R / CMAD, 2)), 2)
                        Else
                            RobusWeights(j) = 0.0
                        End If
                    Next
                End If
            Next

            '/* end of reweighting loop */

            'CALCUL ESTIMATEURS DE LOWESS FIN

            '#######################################


            '######################################################################
            'CALCUL DES ECARTS PAR RAPPORT AUX ESTIMATEURS ET DES Z STANDARDISES

            '/*****   now get moments of nonstandardized residuals and the mean ordinate. calculate the Z standardized residuals */
            Dim TypeP_Bivar As String = ""
            Dim SumeLowess As Double = 0.0
            Dim SSe As Double = 0.0
            Dim SumyLowess As Double = 0.0
            Dim Ssy As Double = 0.0
            Dim Varex As Double
            Dim ZLowessResidualStd As Double

            ' Residuals are recomputed from the last pass. Their mean and population variance
            ' (mean of squares minus square of mean) are used to standardize them, and the same
            ' moments are taken for Y.
            For j = 1 To _INITIALISATIONS.NLowess
                YLowessResiduels(j) = YLowess(j) - _INITIALISATIONS.YLowessEstim(j)
                SumeLowess += YLowessResiduels(j)
                SSe += YLowessResiduels(j) * YLowessResiduels(j)
                SumyLowess += YLowess(j)
                Ssy += YLowess(j) * YLowess(j)
            Next

            SumeLowess /= _INITIALISATIONS.NLowess
            SSe /= _INITIALISATIONS.NLowess
            SSe -= (SumeLowess * SumeLowess)
            Dim SSeLowess As Double = Math.Sqrt(SSe)
            SumyLowess /= _INITIALISATIONS.NLowess
            Ssy /= _INITIALISATIONS.NLowess
            Ssy -= (SumyLowess * SumyLowess)

            ' Share of Y variance explained is 1 − Var(residuals)/Var(Y); residual variance 4 with
            ' Y variance 10 gives 0.6. It is kept in XLowess(0), a slot no point uses.
            Varex = (Ssy - SSe) / Ssy

            _INITIALISATIONS.XLowess(0) = Varex

            'Affichage du R2
            Dim TexteR2 As String = ""
            ' Rounded to two decimals for Label7. Str puts a leading space before a non-negative
            ' value.
            If Varex <> -1.0E+99 Then
                TexteR2 = "R2=" & Str(Math.Round(Varex, 2))
            End If
            Form3.Label7.Text = TexteR2

            ' Back in TabloStat order, each kept observation is matched to its sorted position by
            ' identifier, taking the first equal identifier.
            For iden = 1 To NIden

                If _INITIALISATIONS.TabloStat(iden).ValeurStat(_INITIALISATIONS.NumVarSelectCouleur) <> _INITIALISATIONS.StringManquant Then

                    For j = 1 To _INITIALISATIONS.NLowess

                        If TriIdenLowess(j) = _INITIALISATIONS.IdenExplo(iden) Then

                            ' Z is the residual minus the mean residual, divided by the residuals'
                            ' standard deviation.
                            ZLowessResidualStd = (YLowessResiduels(j) - SumeLowess) / SSeLowess

                            '#####################################
                            'GRADUATION
                            'Le Z standardisé est utilisé pour la classification par discrétisation

                            If Form3.RadioButton4.Checked Then

                                ' Seven classes with cut-offs at ±0.5, ±1 and ±1.5; Z = 1.2 gives
                                ' 022. A value exactly on a positive cut-off falls in the lower
                                ' class, and one on a negative cut-off in the upper class.
                                Select Case ZLowessResidualStd

                                    Case Is < (-1.5)
                                        TypeP_Bivar = "002"
                                    Case Is < -1
                                        TypeP_Bivar = "006"
                                    Case Is < -0.5
                                        TypeP_Bivar = "008"
                                    Case Is <= 0.5
                                        TypeP_Bivar = "012"
                                    Case Is <= 1
                                        TypeP_Bivar = "020"
                                    Case Is <= 1.5
                                        TypeP_Bivar = "022"
                                    Case Is > 1.5
                                        TypeP_Bivar = "028"

                                End Select

                            End If

                            ' Five classes with cut-offs at ±0.5 and ±1.5, reusing codes from the
                            ' seven-class scale; Z = 1.2 gives 020 here. If neither button is
                            ' checked, TypeP_Bivar keeps its previous value, which is the empty
                            ' string for the first point.
                            If Form3.RadioButton2.Checked Then
                                Select Case ZLowessResidualStd
                                    Case Is < (-1.5)
                                        TypeP_Bivar = "002"
                                    Case Is < -0.5
                                        TypeP_Bivar = "008"
                                    Case Is <= 0.5
                                        TypeP_Bivar = "012"
                                    Case Is <= 1.5
                                        TypeP_Bivar = "020"
                                    Case Is > 1.5
                                        TypeP_Bivar = "028"
                                End Select
                            End If

                            ' The class code replaces the colour variable value, which the missing
                            ' test reads on the next call.
                            _INITIALISATIONS.TabloStat(iden).ValeurStat(_INITIALISATIONS.NumVarSelectCouleur) = TypeP_Bivar

                            If _INITIALISATIONS.TypeCarteEnCours = "CerclesColores" Then

                                Dim IdenCercle As String = _INITIALISATIONS.TabloStat(iden).Iden

                                Dim RangIdenCercle As Long

                                Try

                                    ' BinarySearch needs TabCerclesIdentifiants sorted and returns
                                    ' a negative number when the identifier is absent. Only
                                    ' positive results are used, mapped through
                                    ' TabRangsCerclesIdentifiants to the circle's own rank.
                                    RangIdenCercle = Array.BinarySearch(_INITIALISATIONS.TabCerclesIdentifiants, IdenCercle) 'Find the location of exact string

                                Catch ex As Exception

                                    RangIdenCercle = 0

                                End Try


                                If RangIdenCercle > 0 Then

                                    RangIdenCercle = _INITIALISATIONS.TabRangsCerclesIdentifiants(RangIdenCercle)

                                    _INITIALISATIONS.CarteEnCercles(RangIdenCercle).ValeurStatCouleur = TypeP_Bivar 'Variable couleur

                                End If

                            End If

                            Exit For

                        End If
                    Next

                End If
            Next

            ' Set only when fitting and colouring ran to the end; the early exits leave it
            ' unchanged.
            _INITIALISATIONS.YaLowess = True

        End If

9999:

    End Sub

    ''' <summary>
    ''' Colorie en manquant les observations sélectionnées dans l'explorateur
    ''' </summary>
    Public Sub GraphBivarSelectionExclusion()

        ' Acts only while CheckBox3 is unchecked.
        If Form3.CheckBox3.Checked = False Then

            Dim CodeManquant As String = "000"

            ' IdenExplo is read up to UBound(TabloStat), the size GraphBivarExploLowess gives it.
            ' Each identifier is passed with code 000.
            For rang = 1 To UBound(_INITIALISATIONS.TabloStat)

                MettreAJourVariableExplo(_INITIALISATIONS.IdenExplo(rang), CodeManquant)

            Next

            Form3.CheckBox1.Checked = False
            Form3.CheckBox2.Checked = False

            ' Maps are redistributed first, then the missing selections are applied, then the plot
            ' is redrawn for the screen.
            DistribuerCartes("Ecran", 1)
            GraphBivarExploManquantSelections()
            GraphBivarExploTracer("Ecran", 1)

        End If

    End Sub

    ''' <summary>
    ''' Affiche l'étiquette du point cliqué par la souris
    ''' </summary>
    ''' <param name="PointClic"></param>
    Public Sub GrafBivarExploClic(PointClic As Point)

        ' The font only serves to measure the label lines. It is disposed at End Using, including
        ' on the early Exit Sub.
        Using Police_Affichage_texte As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Pixel)

        Dim N As Long = UBound(_INITIALISATIONS.PointExploClic)

        ' A hit is a point within 2 pixels on both axes, a 5 × 5 box around the click; the first
        ' matching point wins.
        Dim RayonClic As Long = 2
        Dim NbUnites As Long

        NbUnites = UBound(_INITIALISATIONS.TabloStat)

        ' PointExploClic(i) must line up with IdenExplo(i), NomExplo(i) and the coordinates at the
        ' same i, since all are read by that index.
        For i = 1 To N

            Dim PointSelection As Point = _INITIALISATIONS.PointExploClic(i)

            Dim YaClic As Boolean

            YaClic = PointClic.X - RayonClic <= PointSelection.X And PointClic.X + RayonClic >= PointSelection.X And PointClic.Y - RayonClic <= PointSelection.Y And PointClic.Y + RayonClic >= PointSelection.Y

            If YaClic Then
                Form3.Label14.Cursor = System.Windows.Forms.Cursors.Cross
                Form3.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross

                Dim Label14Text As String

                Dim IdenExplo As String = RTrim(_INITIALISATIONS.IdenExplo(i))

                Label14Text = IdenExplo

                'BOUCLE SI DONNEES MANQUANTES
                For k = 1 To NbUnites

                    ' If the clicked identifier's colour variable is marked missing, the search
                    ' ends and the label is hidden instead of shown.
                    If _INITIALISATIONS.TabloStat(k).Iden = IdenExplo Then
                        If _INITIALISATIONS.TabloStat(k).ValeurStat(_INITIALISATIONS.NumVarSelectCouleur) = _INITIALISATIONS.StringManquant Then
                            GoTo FinRecherche
                        End If
                    End If

                Next

                Label14Text = Label14Text & " " & RTrim(_INITIALISATIONS.NomExplo(i))

                Dim Var1 As String = RTrim(Form3.ListBox3.SelectedItem)
                Dim Var2 As String = RTrim(Form3.ListBox4.SelectedItem)

                Dim X2 As String
                Dim Y2 As String

                ' Str already puts a space before non-negative numbers, so the extra space goes only
                ' in the other branch. Example: 12.5 gives "[Var = 12.5]" and -3 gives "[Var =
                ' -3]".
                If Math.Round(_INITIALISATIONS.AbscissesExplo(i), 2) >= 0 Then
                    X2 = "[" & Var1 & " =" & Str(Math.Round(_INITIALISATIONS.AbscissesExplo(i), 2)) & "]"
                Else
                    X2 = "[" & Var1 & " = " & Str(Math.Round(_INITIALISATIONS.AbscissesExplo(i), 2)) & "]"
                End If

                If Math.Round(_INITIALISATIONS.OrdonneesExplo(i), 2) >= 0 Then
                    Y2 = "[" & Var2 & " =" & Str(Math.Round(_INITIALISATIONS.OrdonneesExplo(i), 2)) & "]"
                Else
                    Y2 = "[" & Var2 & " = " & Str(Math.Round(_INITIALISATIONS.OrdonneesExplo(i), 2)) & "]"
                End If

                Dim SizeString1 As Object
                Dim SizeString2 As Object
                Dim SizeString3 As Object

                SizeString1 = _INITIALISATIONS.AffichageGraphBivarExplo.MeasureString(RTrim(Label14Text), Police_Affichage_texte)
                SizeString2 = _INITIALISATIONS.AffichageGraphBivarExplo.MeasureString(RTrim(X2), Police_Affichage_texte)
                SizeString3 = _INITIALISATIONS.AffichageGraphBivarExplo.MeasureString(RTrim(Y2), Police_Affichage_texte)

                Dim TailleTexte As Long

                ' Width of the widest of the three lines. The measured sizes are held as Object
                ' and read late-bound.
                TailleTexte = Math.Max(SizeString1.width, SizeString2.width)

                '2/ Taille Texte
                TailleTexte = Math.Max(TailleTexte, SizeString3.width)

                '3/ Décalage éventuel pour le premier rectangle

                Dim Decallage1 As Long = _INITIALISATIONS.PointExploClic(i).X + TailleTexte - Form3.PictureBox1.Width

                ' If the label would pass the picture box's right edge, it moves left by the
                ' overflow. For example, point X 380, text width 60 and box width 400 give an
                ' overflow of 40 and Left 340.
                If Decallage1 > 0 Then
                    Form3.Label14.Left = _INITIALISATIONS.PointExploClic(i).X - Decallage1
                Else
                    Form3.Label14.Left = _INITIALISATIONS.PointExploClic(i).X
                End If

                Form3.Label14.Top = _INITIALISATIONS.PointExploClic(i).Y

                ' Three lines separated by CR LF: identifier and name, then the X value, then the
                ' Y value.
                Form3.Label14.Text = Label14Text & Chr(13) & Chr(10) & X2 & Chr(13) & Chr(10) & Y2
                Form3.Label14.Show()

                ' DoEvents lets the label and cursor repaint before returning.
                Application.DoEvents()

                Exit Sub

            End If

        Next

FinRecherche:

        ' Reached when no point is hit or when the hit point is missing.
        Form3.Label14.Hide()
        Form3.PictureBox1.Cursor = System.Windows.Forms.Cursors.Arrow
        Application.DoEvents()

        End Using

    End Sub

End Module
