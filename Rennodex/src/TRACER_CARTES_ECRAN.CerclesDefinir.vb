' Builds the data and class legend of proportional-circle maps. C3b_CerclesDefinir takes one entry
' per matched unit of the circle layer, or per grid node from C3g_GrillePointsDefinir when
' YaGrillePoints is set, and stores them in the shared 1-based array CarteEnCercles, sorted
' ascending by signed value. It then counts distinct values to choose up to six classes.
' C3_DiscretJenksCercles turns natural breaks into rank bounds in Born, and these bounds are
' loaded into the NumericUpDown and CheckBox rows of Panel7 on Fform1, with rows for empty classes
' hidden. TypeCarteEnCours is set to "Rien" while the controls change and is restored afterwards.
Imports Microsoft.Win32
Imports IWshRuntimeLibrary
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Compression

Partial Module TRACER_CARTES_ECRAN

    ''Cartes Proportionnelles
    Sub C3b_CerclesDefinir(ByVal TypeAffichage As String)
        ' Saved here and restored once the legend controls are updated; the early exit below comes
        ' before the value is changed.
        Dim TypeCarteEnCours1 As String = TypeCarteEnCours
        ' The grid maps put their circles on the points of a grid laid over the surface units.
        Dim CalqueCercles As CalquesAI = If(YaGrillePoints, C3g_GrillePointsDefinir(), FondAI(CalqueCarteCercle))
        ' Sized for every unit; unmatched units and dropped values leave an unused tail until the
        ' trim below.
        ReDim CarteEnCercles(CalqueCercles.NumUnitesCalqueAI)
        ' Number of circles kept so far, which is also the slot being written; index 0 stays
        ' empty.
        Dim NumCercle As Long = 0
        ' Circles whose absolute value is 0; used for the all-zero exit and as the base of
        ' Born(6).
        Dim nZero As Long = 0  '10/02/2021
        'Stockage des valeurs
        With CalqueCercles
            For IdIndiv As Long = 1 To .NumUnitesCalqueAI
                With .DataCalque(IdIndiv)
                    ' Only units matched with data get a circle, placed at the unit's first vertex
                    ' (a grid map's single node).
                    If .Stat.Matched = 1 Then
                        NumCercle += 1
                        CarteEnCercles(NumCercle).IdenCercle = .Iden
                        CarteEnCercles(NumCercle).NomCercle = .Stat.Nom
                        CarteEnCercles(NumCercle).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCercles(NumCercle).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCercles(NumCercle).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCercles(NumCercle).CoordCercleEcran.Y = .CoordEcran(1).Y

                        ' Val reads the selected variable's text; text that doesn't parse as a
                        ' number gives 0 and so counts as a zero circle.
                        Dim ValeurStat As Double = Val(.Stat.ValeurStat(NumVarSelectCercle))
                        If YaGrillePoints = True Then
                            ' Grid maps share a unit's value equally over its points, e.g. 120
                            ' over 4 points gives 30 per circle; -1.0E+99 is not divided so the
                            ' test below still matches it.
                            If .Stat.nPointsBertin > 0 Then
                                If ValeurStat <> -1.0E+99 Then ValeurStat /= .Stat.nPointsBertin
                            End If
                        End If
                        ' Circle size uses the absolute value and the sign is kept apart; zero
                        ' counts as positive.
                        If ValeurStat >= 0 Then
                            CarteEnCercles(NumCercle).ValeurStatPositive = True
                        Else
                            CarteEnCercles(NumCercle).ValeurStatPositive = False
                        End If
                        CarteEnCercles(NumCercle).ValeurStatCercleAbs = Math.Abs(ValeurStat)
                        CarteEnCercles(NumCercle).ValeurStatCercleSignee = ValeurStat

                        ' The colour variable is kept as raw text, or empty when none is selected.
                        If NumVarSelectCouleur > 0 Then CarteEnCercles(NumCercle).ValeurStatCouleur = .Stat.ValeurStat(NumVarSelectCouleur) Else CarteEnCercles(NumCercle).ValeurStatCouleur = ""
                        If CarteEnCercles(NumCercle).ValeurStatCercleSignee = -1.0E+99 Then
                            ' Stepping back lets the next matched unit overwrite this slot, so
                            ' kept circles stay contiguous.
                            NumCercle -= 1
                        Else
                            If CarteEnCercles(NumCercle).ValeurStatCercleAbs = 0 Then nZero += 1
                        End If
                    End If
                End With
            Next
        End With
        ' Index 0 is never filled, so arrays here are 1-based. Trimmed before an all-zero exit too,
        ' so no slot left by a missing value follows.
        If NumCercle > 0 Then ReDim Preserve CarteEnCercles(NumCercle)
        ' Nothing to classify when there are no circles or all of them are zero.
        If NumCercle = 0 OrElse nZero = NumCercle Then Exit Sub ' C'est-à-dire exit si carte vide 10/02/2021
        ' Sort keys; slot 0 is unused, which is why the sort below starts at index 1.
        Dim TrieCercles(NumCercle) As Double
        For NumCercle1 As Long = 1 To NumCercle
            TrieCercles(NumCercle1) = CarteEnCercles(NumCercle1).ValeurStatCercleSignee
        Next
        ' Sorts keys and CarteEnCercles together over 1..NumCercle, so CarteEnCercles(1) holds the
        ' smallest signed value and CarteEnCercles(NumCercle) the largest.
        Array.Sort(TrieCercles, CarteEnCercles, 1, CInt(NumCercle))
        ' Born(1..6) will hold one rank bound per legend row; a zero marks a row to hide.
        Dim Born(6) As Double
        For BC As Long = 0 To 6
            Born(BC) = 0
        Next
        Dim Max As Double
        ' The keys are sorted, so each strict rise is a new distinct value: 2, 2, 5, 7 gives
        ' NbreClasses = 3.
        Max = TrieCercles(1)
        Dim NbreClasses As Long = 1
        For NumCercle1 As Long = 1 To NumCercle
            If Max < TrieCercles(NumCercle1) Then
                Max = TrieCercles(NumCercle1)
                NbreClasses += 1
            End If
        Next
        Dim nClasses As Integer

        ' The class count is the number of distinct values capped at 6, so nClasses does not
        ' exceed NumCercle.
        Select Case NbreClasses
            Case 1
                nClasses = 1
            Case 2
                nClasses = 2
            Case 3
                nClasses = 3
            Case 4
                nClasses = 4
            Case 5
                nClasses = 5
            Case Is > 5
                nClasses = 6
        End Select

        ' Born comes back holding ranks in the ascending order, not values.
        C3_DiscretJenksCercles(TrieCercles, NumCercle, nClasses, Born)
        ' The last row starts just above the zero circles: with 3 zeros its bound is rank 4.
        Born(6) = nZero + 1
        If Born(6) = 0 Then Born(6) = 1
        ' Equal neighbouring bounds mean an empty class; the later one is zeroed so its row is
        ' hidden, and the zero is then compared with the next bound.
        For NumClasses As Long = 2 To nClasses
            If Born(NumClasses - 1) = Born(NumClasses) Then
                Born(NumClasses) = 0
            End If
        Next

        Dim TexteNombreClasses As String = RechercheResource("T0219") ''Nombre de classes =
        Dim s2 As String
        ' s2 is one more than the larger magnitude of the two ends, rounded: values -50..10 give
        ' 51, values 3..40 give 41. Str puts a space before a non-negative number.
        If Math.Abs(CarteEnCercles(NumCercle).ValeurStatCercleSignee) < Math.Abs(CarteEnCercles(1).ValeurStatCercleSignee) Then
            s2 = Str(Math.Round(Math.Abs(CarteEnCercles(1).ValeurStatCercleSignee - 1), 0))
        Else
            s2 = Str(Math.Round(Math.Abs(CarteEnCercles(NumCercle).ValeurStatCercleSignee + 1), 0))
        End If

        Fform1.Label5.Text = TexteNombreClasses & s2
        Fform1.Label5.Show()

        If Fform1.CheckBox21.CheckState <> CheckState.Checked Then ''Ne pas redéfinir nclasses dans le mode Diapo
            Fform1.TextBox12.Text = s2
        End If

        TypeCarteEnCours = "Rien"  'pour eviter de relancer l'affichage des cartes lors de la modification des NumericUpDown
        ' Every control is shown first; rows of empty classes are hidden again in the loop below.
        For i As Integer = 0 To Fform1.Panel7.Controls.Count - 1
            Fform1.Panel7.Controls.Item(i).visible = True
        Next

        ' indexCheck picks the column of stored legend settings: 1 for a single map, otherwise
        ' 2..5 from the radio buttons, the last checked one winning.
        Dim indexCheck As Integer = 1
        If YaAffichageMultiple = True Then
            If Fform1.RadioButton44.Checked = True Then indexCheck = 2
            If Fform1.RadioButton45.Checked = True Then indexCheck = 3
            If Fform1.RadioButton46.Checked = True Then indexCheck = 4
            If Fform1.RadioButton47.Checked = True Then indexCheck = 5
        End If
        Dim NumControl As Long = 0
        'Affichage de la checkBox adaptée au nombre de classes
        For Each item In Fform1.Panel7.Controls

            '' L'objet contrôlé par la boucle est-il un CheckBox ?
            If item.GetType.Name = "CheckBox" Then
                NumControl += 1
                ' CheckBoxes are numbered in Controls order; the n-th takes its state from
                ' CheckCerclesLegende(n, indexCheck).
                If CheckCerclesLegende(NumControl, indexCheck) = 1 Then item.checkstate = CheckState.Checked Else item.checkstate = CheckState.Unchecked
            End If
        Next

        ' NumClasses0 drops by one for every control in Panel7, not only NumericUpDowns, so its
        ' value reflects position: with 18 controls the first gets 17 and the last 0. Cases 16,
        ' 13, 10, 7, 4 and 1 pick the NumericUpDown of each three-control row and map it to
        ' Born(1)..Born(6).
        Dim NumClasses0 As Integer = Fform1.Panel7.Controls.Count - 1
        NumControl = 0
        For Each item In Fform1.Panel7.Controls

            '' L'objet contrôlé par la boucle est-il un NumericUpDown ?
            If item.GetType.Name = "NumericUpDown" Then
                ' Bounds are ranks, so the range is 1..NumCercle, set before Value so any rank
                ' fits.
                item.minimum = 1
                item.maximum = NumCercle
                NumControl += 1
                Select Case NumClasses0
                    Case 16
                        ' In this Case only, an exception from setting Value is swallowed and the
                        ' control keeps its previous value.
                        If Born(1) > 0 Then
                            Try
                                item.value = Born(1)
                                ' A stored legend value other than -1 replaces the computed bound.
                                If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                                Exit Select
                            Catch

                            End Try
                        Else
                            ' An empty class hides the three controls counted 15, 16 and 17 from
                            ' the end and unchecks the CheckBox among them, redoing the
                            ' NumClasses0 count-down; the other Cases do the same with their own
                            ' triple.
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 15 OrElse NumControl0 = 16 OrElse NumControl0 = 17 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                    Case 13
                        If Born(2) > 0 Then
                            item.value = Born(2)
                            If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                        Else
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 12 OrElse NumControl0 = 13 OrElse NumControl0 = 14 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                    Case 10
                        If Born(3) > 0 Then
                            item.value = Born(3)
                            If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                        Else
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 9 OrElse NumControl0 = 10 OrElse NumControl0 = 11 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                    Case 7
                        If Born(4) > 0 Then
                            item.value = Born(4)
                            If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                        Else
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 6 OrElse NumControl0 = 7 OrElse NumControl0 = 8 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                    Case 4
                        If Born(5) > 0 Then
                            item.value = Born(5)
                            If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                        Else
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 3 OrElse NumControl0 = 4 OrElse NumControl0 = 5 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                    Case 1
                        ' Born(6) is nZero + 1, so this row stays visible unless it was zeroed as
                        ' equal to Born(5).
                        If Born(6) > 0 Then
                            item.value = Born(6)
                            If CheckValeursCerclesLegende(NumControl, indexCheck) <> -1 Then item.value = CheckValeursCerclesLegende(NumControl, indexCheck)
                        Else
                            Dim NumControl0 As Integer = Fform1.Panel7.Controls.Count - 1
                            For Each item1 In Fform1.Panel7.Controls
                                If NumControl0 = 0 OrElse NumControl0 = 1 OrElse NumControl0 = 2 Then
                                    item1.visible = False
                                    If item1.GetType.Name = "CheckBox" Then
                                        item1.checkstate = CheckState.Unchecked
                                    End If
                                End If
                                NumControl0 -= 1
                            Next
                        End If
                End Select
            End If
            NumClasses0 -= 1

        Next
        ' Restores the map type saved at entry, so NumericUpDown changes trigger redraws again.
        TypeCarteEnCours = TypeCarteEnCours1


        ' Lets the form process pending messages so the updated legend is painted.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Grid of points of the grid maps (YaGrillePoints): the nodes of a regular grid of
    ''' NumericUpDown23 screen pixels that fall inside the units of the surface layer, as a point
    ''' layer. Each point carries its unit's identifier, name and data, and in nPointsBertin the
    ''' number of points of its unit, among which C3b_CerclesDefinir shares the unit's value.
    ''' </summary>
    Function C3g_GrillePointsDefinir() As CalquesAI
        ' Grid spacing in screen pixels.
        Dim Pas As Single = Fform1.NumericUpDown23.Value
        Dim Grille As CalquesAI
        ' Dummy slot 0 keeps the layer 1-based like the other layers.
        Dim Points As New List(Of DataAI) From {New DataAI}   ' slot 0 unused
        ' Points per unit identifier; units that share an identifier share one count.
        Dim nPoints As New Dictionary(Of String, Long)
        With FondAI(CalqueCarteSurface)
            For NumUnite As Long = 1 To .NumUnitesCalqueAI
                ' A polygon needs at least three vertices; smaller units get no points.
                If .DataCalque(NumUnite).NumCoordAI < 3 Then Continue For
                Dim Contour As New Drawing2D.GraphicsPath
                ' Outline from screen vertices 1..NumCoordAI; Skip(1) drops slot 0.
                Contour.AddPolygon(.DataCalque(NumUnite).CoordEcran.Skip(1).Take(CInt(.DataCalque(NumUnite).NumCoordAI)).ToArray())
                Dim Cadre As RectangleF = Contour.GetBounds()
                ' The nodes are the multiples of the step, so that the grid runs on from unit to unit.
                For X As Single = CSng(Math.Ceiling(Cadre.Left / Pas)) * Pas To Cadre.Right Step Pas
                    ' With Pas = 10 and Top = 23, rows start at 30 and go 40, 50 and on up to
                    ' Bottom.
                    For Y As Single = CSng(Math.Ceiling(Cadre.Top / Pas)) * Pas To Cadre.Bottom Step Pas
                        ' Only nodes inside the outline are kept, so a unit smaller than the step
                        ' may get no node and then no circle.
                        If Not Contour.IsVisible(X, Y) Then Continue For
                        Dim Point As DataAI = .DataCalque(NumUnite)
                        ' The point carries the unit's data with a single vertex at the node.
                        Point.Segment = 1
                        Point.NumCoordAI = 1
                        ReDim Point.CoordAI(1), Point.CoordEcran(1)
                        Point.CoordEcran(1) = New PointF(X, Y)
                        ' The screen point back in the base map's coordinates (AI_CalculCoordEcran).
                        Point.CoordAI(1) = New PointF(CSng((X - 15 - CentrageX) / Facteur + XminTousCalques), CSng(YmaxTousCalques - (Y - CentrageY) / Facteur))
                        Points.Add(Point)
                        If nPoints.ContainsKey(Point.Iden) Then nPoints(Point.Iden) += 1 Else nPoints.Add(Point.Iden, 1)
                    Next
                Next
            Next
        End With
        ' Point count without the dummy slot.
        Grille.NumUnitesCalqueAI = Points.Count - 1
        Grille.DataCalque = Points.ToArray()
        For NumPoint As Long = 1 To Grille.NumUnitesCalqueAI
            ' The count per unit is final only after every node is placed, so it is written in
            ' this second pass.
            Grille.DataCalque(CInt(NumPoint)).Stat.nPointsBertin = nPoints(Grille.DataCalque(CInt(NumPoint)).Iden)
        Next
        Return Grille
    End Function
    ''' <summary>
    ''' Natural breaks by dynamic programming: splits ValCercles(1..NlignesStat) into Nclasses
    ''' groups with the least total squared deviation and returns the bounds in Born as ascending
    ''' ranks. On any exception every Born(0..Nclasses) becomes NlignesStat.
    ''' </summary>
    Sub C3_DiscretJenksCercles(ByVal ValCercles() As Double, ByVal NlignesStat As Long, ByVal Nclasses As Integer, ByRef Born() As Double)
        Try

            Dim Hi, Si, Wi, iBcl1, i6, ij, i3, i4 As Long
            Dim V, val, S2, SDCM, s3 As Double

            ' Matrice1(i, k) holds the least total squared deviation of the first i values split
            ' into k classes; Matrice2(i, k) holds where the last of those classes starts.
            Dim Matrice1(NlignesStat, Nclasses) As Double
            Dim Matrice2(NlignesStat, Nclasses) As Double
            Dim poids(NlignesStat), VecteurCopie(NlignesStat) As Double


            For i6 = 1 To NlignesStat
                VecteurCopie(i6) = ValCercles(i6)
            Next
            Array.Sort(VecteurCopie, 1, CInt(NlignesStat))
            ' C3b_CerclesDefinir passes at most as many classes as values, so from there this
            ' branch does not run.
            If NlignesStat < Nclasses Then C3_JenksNo(NlignesStat, VecteurCopie, Born) : Exit Sub

            ' From here the values are descending: index 1 holds the largest.
            Array.Reverse(VecteurCopie, 1, CInt(NlignesStat))
            ' All weights are 1, so s3 below is just the class size.
            For i3 = 1 To NlignesStat
                poids(i3) = 1
            Next i3

            For i4 = 1 To Nclasses
                Matrice2(1, i4) = 1
                Matrice1(1, i4) = 0

                For i1 = 2 To NlignesStat
                    ' Large starting cost, so any real split replaces it.
                    Matrice1(i1, i4) = 10 ^ 99
                Next i1
            Next i4

            For ij = 2 To NlignesStat
                S2 = 0
                SDCM = 0
                s3 = 0

                ' Grows the last class downward from ij to iBcl1 with running sums, so V = sum of
                ' squares - sum^2 / n is its squared deviation: 4 and 2 give 20 - 36 / 2 = 2.
                For Wi = 1 To ij
                    iBcl1 = ij - Wi + 1
                    val = VecteurCopie(iBcl1)
                    SDCM = SDCM + val * val * poids(iBcl1)
                    S2 = S2 + val * poids(iBcl1)
                    s3 = s3 + poids(iBcl1)
                    V = SDCM - (S2 * S2) / s3
                    Hi = iBcl1 - 1
                    If Hi <> 0 Then
                        ' Tries iBcl1..ij as class Si after the best Si - 1 classes over 1..Hi;
                        ' with >= a tie takes the later, smaller iBcl1, giving a longer last
                        ' class.
                        For Si = 1 To Nclasses
                            If Si <> 1 Then
                                If Matrice1(ij, Si) >= V + Matrice1(Hi, Si - 1) Then
                                    Matrice2(ij, Si) = iBcl1
                                    Matrice1(ij, Si) = V + Matrice1(Hi, Si - 1)
                                End If
                            End If
                            If Si - 1 = 0 Then Matrice1(Hi, Si - 1) = 0
                        Next
                    End If
                Next
                ' A single class covers the whole range 1..ij; V was last computed with Wi = ij.
                Matrice2(ij, 1) = 1
                Matrice1(ij, 1) = V
            Next

            Dim k As Long = Nclasses
            Dim kid As Long = NlignesStat + 1
            Dim SS2 As Integer
            Dim SS As Long

            ' Walks back from the last class: SS ends class SS2, Matrice2 gives its start kid, and
            ' Born(SS2 - 1) takes the value just before that start, the smallest value of the
            ' class before it.
            For j As Integer = 1 To k
                SS2 = k - j + 1
                SS = kid - 1
                ' If the trace ends before the first class, Born keeps only the bounds set so far.
                If SS <= 0 Then Exit Sub
                kid = Matrice2(SS, SS2)
                Born(SS2 - 1) = VecteurCopie(kid - 1)
            Next

            ' Born(0) is the largest value and Born(Nclasses) the smallest.
            Born(Nclasses) = VecteurCopie(NlignesStat)
            Born(0) = VecteurCopie(1)
            Dim Corresp(Nclasses) As Double

            ' Each bound maps to its last position in descending order, then to ascending rank N -
            ' i + 1, which is the first occurrence in ascending order.
            For i = 1 To NlignesStat
                For ki As Long = 0 To Nclasses
                    If Born(ki) = VecteurCopie(i) Then Corresp(ki) = i
                Next
            Next
            For ki As Long = 0 To Nclasses
                Born(ki) = NlignesStat - Corresp(ki) + 1
            Next

            ' For 1, 2, 8, 9 in 2 classes, {9, 8} and {2, 1}, Born is 9, 8, 1, then ranks 4, 3, 1;
            ' as 4 > 3 the shift gives Born(1) = 4 and Born(2) = 3. For 1, 2, 2, 5, 9 in 4 classes
            ' the first class is 9 alone, Born(0) equals Born(1), and the ranks 5, 4, 2, 1 stay.
            If Born(0) > Born(1) Then
                For i As Long = Nclasses To 1 Step -1
                    Born(i) = Born(i - 1)
                Next
            End If

        Catch : For i As Long = 0 To Nclasses : Born(i) = NlignesStat : Next : End Try
    End Sub

    ''' <summary>
    ''' Fills Born(1..7) with ranks counting down by one from NlignesStat and then held, e.g. 6
    ''' values give 6, 5, 4, 3, 2, 1, 1. The Select tests the fixed nBclasses = 6 against each Case,
    ''' so the first Case applies when NlignesStat is 6.
    ''' </summary>
    Sub C3_JenksNo(ByVal NlignesStat As Long, ByVal VecteurCopie() As Double, ByRef Born() As Double)
        Dim nBclasses As Integer = 6
        Select Case nBclasses
            Case NlignesStat
                Born(1) = NlignesStat
                Born(2) = NlignesStat - 1
                Born(3) = NlignesStat - 2
                Born(4) = NlignesStat - 3
                Born(5) = NlignesStat - 4
                Born(6) = NlignesStat - 5
                Born(7) = NlignesStat - 5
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
