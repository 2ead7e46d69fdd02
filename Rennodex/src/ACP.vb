Module ACP

    ''' <summary>
    ''' Normalised principal component analysis of FIJ(1..CARDI, 1..CARDJ). Units whose
    ''' UniteSupSelection is 1 are supplementary: they take no part in the axes and are projected
    ''' afterwards. Fills TabloFacteursVariables (correlations with the factors, times 1000) and
    ''' TabloFacteursObservations (coordinates times 1000), with their qualities in percent, and
    ''' writes the eigenvalues in Fform1.RichTextBox1.
    ''' </summary>
    Public Sub ANCOMP(ByVal NomsVariablesSelectionnees() As String, ByVal IdenFIJ() As String, ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double,
                      ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NomFI() As String, ByVal UniteSupSelection() As Integer, ByRef ErreurTraitement As Boolean)
        Dim I, J, K, nActives, NFacteurs As Long
        Dim Moyenne(CInt(CARDJ)), EcartType(CInt(CARDJ)) As Double
        Dim Correlation(CInt(CARDJ), CInt(CARDJ)) As Double
        Dim ValeursPropres() As Double = Nothing
        Dim VecteursPropres(,) As Double = Nothing
        Dim Inertie, z, Somme As Double

        ErreurTraitement = False
        nActives = 0
        For I = 1 To CARDI
            If UniteSupSelection(I) <> 1 Then nActives += 1
        Next I
        If nActives < 2 Or CARDJ < 1 Then ErreurTraitement = True : Exit Sub

        ' Means and standard deviations (divided by n) of the active units.
        For J = 1 To CARDJ
            For I = 1 To CARDI
                If UniteSupSelection(I) <> 1 Then Moyenne(J) += FIJ(I, J)
            Next I
            Moyenne(J) /= nActives
            For I = 1 To CARDI
                If UniteSupSelection(I) <> 1 Then EcartType(J) += (FIJ(I, J) - Moyenne(J)) ^ 2
            Next I
            EcartType(J) = Math.Sqrt(EcartType(J) / nActives)
            If EcartType(J) <= 0.0000000001 Then EcartType(J) = 1
        Next J
        For J = 1 To CARDJ
            For K = J To CARDJ
                Somme = 0
                For I = 1 To CARDI
                    If UniteSupSelection(I) <> 1 Then Somme += (FIJ(I, J) - Moyenne(J)) * (FIJ(I, K) - Moyenne(K))
                Next I
                Correlation(J, K) = Somme / nActives / (EcartType(J) * EcartType(K))
                Correlation(K, J) = Correlation(J, K)
            Next K
        Next J

        DiagonaliserMatrice(Correlation, CARDJ, ValeursPropres, VecteursPropres, Inertie, NFacteurs, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        PreparerTablosFacteurs(CARDI, CARDJ, NFacteurs, Inertie, ValeursPropres)

        ' The correlation of a variable with factor K is sqrt(lambda K) times its loading.
        For J = 1 To CARDJ
            TabloFacteursVariables(J).Nom = NomsVariablesSelectionnees(J)
            For K = 1 To NFacteurs
                z = Math.Sqrt(ValeursPropres(K)) * VecteursPropres(J, K)
                TabloFacteursVariables(J).CoordFacVar(K) = Math.Round(z * 1000)
                TabloFacteursVariables(J).CoordFacQLT(K) = z * z * 100
            Next K
        Next J

        For I = 1 To CARDI
            Dim Centree(CInt(CARDJ)) As Double
            Dim Distance As Double = 0
            For J = 1 To CARDJ
                Centree(J) = (FIJ(I, J) - Moyenne(J)) / EcartType(J)
                Distance += Centree(J) * Centree(J)
            Next J
            TabloFacteursObservations(I).Iden = IdenFIJ(I)
            TabloFacteursObservations(I).Nom = NomFI(I)
            For K = 1 To NFacteurs
                z = 0
                For J = 1 To CARDJ
                    z += Centree(J) * VecteursPropres(J, K)
                Next J
                TabloFacteursObservations(I).CoordFacVar(K) = Math.Round(z * 1000)
                If Distance > 0 Then TabloFacteursObservations(I).CoordFacQLT(K) = z * z / Distance * 100
            Next K
        Next I

        EcrireValeursPropres("ACP", ValeursPropres, NFacteurs, Inertie, CARDI, CARDJ)
    End Sub

    ''' <summary>
    ''' Eigenvalues (descending) and unit eigenvectors (columns) of the symmetric matrix
    ''' S(1..n, 1..n), through the Householder reduction and QL iterations of the matrix module.
    ''' Only the factors whose eigenvalue exceeds a millionth of the trace are counted.
    ''' </summary>
    Friend Sub DiagonaliserMatrice(ByVal S(,) As Double, ByVal n As Long, ByRef ValeursPropres() As Double, ByRef VecteursPropres(,) As Double,
                                   ByRef Inertie As Double, ByRef NFacteurs As Long, ByRef ErreurTraitement As Boolean)
        Dim Matrice(CInt(n), CInt(n)) As Double
        Dim Travail1(CInt(n)), Travail2(CInt(n)) As Double
        Dim Zed(,) As Double = Nothing
        Dim NPossibles As Integer
        Dim J, K As Long

        For J = 1 To n
            For K = 1 To n
                Matrice(J, K) = S(J, K)
            Next K
        Next J
        AcpReduc_MGO(n, n, Matrice, Travail1, Travail2, Zed, ErreurTraitement)
        If ErreurTraitement Then Exit Sub
        Diagonalisation_MGO(n, n, Matrice, Travail1, Travail2, Zed, NPossibles, Inertie, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        Inertie = 0
        For J = 1 To n
            Inertie += S(J, J)
        Next J
        If Inertie <= 0 Then ErreurTraitement = True : Exit Sub

        ReDim ValeursPropres(CInt(n))
        ReDim VecteursPropres(CInt(n), CInt(n))
        NFacteurs = 0
        For K = 1 To n
            ' The QL step leaves the eigenvalues in ascending order.
            ValeursPropres(K) = Travail1(n - K + 1)
            For J = 1 To n
                VecteursPropres(J, K) = Zed(J, n - K + 1)
            Next J
            If ValeursPropres(K) > Inertie * 0.000001 Then NFacteurs = K
        Next K
        If NFacteurs = 0 Then ErreurTraitement = True
    End Sub

    ''' <summary>
    ''' Sizes TabloFacteursVariables (0..CARDJ) and TabloFacteursObservations (0..CARDI) for
    ''' NFacteurs factors (at least 3); row 0 holds the counts, the total inertia and the share of
    ''' each factor.
    ''' </summary>
    Friend Sub PreparerTablosFacteurs(ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NFacteurs As Long, ByVal Inertie As Double, ByVal ValeursPropres() As Double)
        Dim I, J, K As Long
        ReDim TabloFacteursVariables(CInt(CARDJ))
        For J = 0 To CARDJ
            ReDim TabloFacteursVariables(J).CoordFacVar(CInt(Math.Max(3, NFacteurs)))
            ReDim TabloFacteursVariables(J).CoordFacQLT(CInt(Math.Max(3, NFacteurs)))
        Next J
        ReDim TabloFacteursObservations(CInt(CARDI))
        For I = 0 To CARDI
            ReDim TabloFacteursObservations(I).CoordFacVar(CInt(Math.Max(3, NFacteurs)))
            ReDim TabloFacteursObservations(I).CoordFacQLT(CInt(Math.Max(3, NFacteurs)))
        Next I
        TabloFacteursVariables(0).CoordFacVar(1) = CARDJ
        TabloFacteursVariables(0).CoordFacVar(2) = NFacteurs
        TabloFacteursVariables(0).CoordFacVar(3) = Inertie
        TabloFacteursObservations(0).CoordFacVar(1) = CARDI
        TabloFacteursObservations(0).CoordFacVar(2) = NFacteurs
        TabloFacteursObservations(0).CoordFacVar(3) = Inertie
        For K = 1 To NFacteurs
            TabloFacteursVariables(0).CoordFacQLT(K) = ValeursPropres(K) / Inertie * 100
            TabloFacteursObservations(0).CoordFacQLT(K) = TabloFacteursVariables(0).CoordFacQLT(K)
        Next K
    End Sub

    ''' <summary>
    ''' Writes the table of eigenvalues, percentages and cumulated percentages in
    ''' Fform1.RichTextBox1, which RepertoireSortie saves with the graphics.
    ''' </summary>
    Friend Sub EcrireValeursPropres(ByVal Analyse As String, ByVal ValeursPropres() As Double, ByVal NFacteurs As Long, ByVal Inertie As Double, ByVal CARDI As Long, ByVal CARDJ As Long)
        Dim Texte As String
        Dim Cumul As Double = 0
        Texte = Analyse & " : " & CARDI.ToString & " x " & CARDJ.ToString & vbCrLf
        Texte &= "Inertie totale = " & Math.Round(Inertie, 6).ToString & vbCrLf & vbCrLf
        For K As Long = 1 To NFacteurs
            Cumul += ValeursPropres(K) / Inertie * 100
            Texte &= CAH.RepeterChaine(4 - Len(K.ToString), " ") & K.ToString & "  " & Format(ValeursPropres(K), "0.000000") & "  " &
                     Format(ValeursPropres(K) / Inertie * 100, "0.00") & "%  " & Format(Cumul, "0.00") & "%" & vbCrLf
        Next K
        Fform1.RichTextBox1.Text = Texte
    End Sub

End Module
