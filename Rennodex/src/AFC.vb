Module AFC

    ''' <summary>
    ''' Correspondence analysis of the table of counts FIJ(1..CARDI, 1..CARDJ). The axes come from
    ''' the active units (UniteSupSelection not 1); every unit with a positive total is projected
    ''' through its profile. Coordinates are stored times 1000 in TabloFacteursVariables (columns)
    ''' and TabloFacteursObservations (rows), with the squared cosines in percent.
    ''' </summary>
    Public Sub ANCORR(ByVal NomsVariablesSelectionnees() As String, ByVal IdenFIJ() As String, ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double,
                      ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NomFI() As String, ByVal UniteSupSelection() As Integer, ByRef ErreurTraitement As Boolean)
        Dim I, J, K, NFacteurs As Long
        Dim Total, z, Distance As Double
        Dim SommeLigne(CInt(CARDI)), PoidsColonne(CInt(CARDJ)) As Double
        Dim S(CInt(CARDJ), CInt(CARDJ)) As Double
        Dim ValeursPropres() As Double = Nothing
        Dim VecteursPropres(,) As Double = Nothing
        Dim Inertie As Double

        ErreurTraitement = False
        Total = 0
        For I = 1 To CARDI
            For J = 1 To CARDJ
                SommeLigne(I) += FIJ(I, J)
            Next J
            If UniteSupSelection(I) <> 1 Then
                Total += SommeLigne(I)
                For J = 1 To CARDJ
                    PoidsColonne(J) += FIJ(I, J)
                Next J
            End If
        Next I
        If Total <= 0 Or CARDJ < 2 Then ErreurTraitement = True : Exit Sub
        For J = 1 To CARDJ
            PoidsColonne(J) /= Total
            If PoidsColonne(J) <= 0 Then ErreurTraitement = True : Exit Sub
        Next J

        ' S = sum over the active rows of r_i x (a_ij - c_j)(a_ik - c_k) / sqrt(c_j c_k), where a_i is
        ' the row profile; its trace is the total inertia (chi-square / N).
        For I = 1 To CARDI
            If UniteSupSelection(I) = 1 Or SommeLigne(I) <= 0 Then Continue For
            For J = 1 To CARDJ
                For K = J To CARDJ
                    S(J, K) += (SommeLigne(I) / Total) * (FIJ(I, J) / SommeLigne(I) - PoidsColonne(J)) * (FIJ(I, K) / SommeLigne(I) - PoidsColonne(K)) / Math.Sqrt(PoidsColonne(J) * PoidsColonne(K))
                Next K
            Next J
        Next I
        For J = 1 To CARDJ
            For K = 1 To J - 1
                S(J, K) = S(K, J)
            Next K
        Next J

        ACP.DiagonaliserMatrice(S, CARDJ, ValeursPropres, VecteursPropres, Inertie, NFacteurs, ErreurTraitement)
        If ErreurTraitement Then Exit Sub

        ACP.PreparerTablosFacteurs(CARDI, CARDJ, NFacteurs, Inertie, ValeursPropres)

        ' Columns: G_jk = sqrt(lambda_k) u_jk / sqrt(c_j); their chi-square distance to the centre
        ' is taken from the column profiles.
        For J = 1 To CARDJ
            TabloFacteursVariables(J).Nom = NomsVariablesSelectionnees(J)
            Distance = 0
            For I = 1 To CARDI
                If UniteSupSelection(I) <> 1 And SommeLigne(I) > 0 Then
                    Distance += (FIJ(I, J) / (PoidsColonne(J) * Total) - SommeLigne(I) / Total) ^ 2 / (SommeLigne(I) / Total)
                End If
            Next I
            For K = 1 To NFacteurs
                z = Math.Sqrt(ValeursPropres(K)) * VecteursPropres(J, K) / Math.Sqrt(PoidsColonne(J))
                TabloFacteursVariables(J).CoordFacVar(K) = Math.Round(z * 1000)
                If Distance > 0 Then TabloFacteursVariables(J).CoordFacQLT(K) = z * z / Distance * 100
            Next K
        Next J

        ' Rows: F_ik = sum over j of (a_ij - c_j) u_jk / sqrt(c_j).
        For I = 1 To CARDI
            TabloFacteursObservations(I).Iden = IdenFIJ(I)
            TabloFacteursObservations(I).Nom = NomFI(I)
            If SommeLigne(I) <= 0 Then Continue For
            Distance = 0
            For J = 1 To CARDJ
                Distance += (FIJ(I, J) / SommeLigne(I) - PoidsColonne(J)) ^ 2 / PoidsColonne(J)
            Next J
            For K = 1 To NFacteurs
                z = 0
                For J = 1 To CARDJ
                    z += (FIJ(I, J) / SommeLigne(I) - PoidsColonne(J)) * VecteursPropres(J, K) / Math.Sqrt(PoidsColonne(J))
                Next J
                TabloFacteursObservations(I).CoordFacVar(K) = Math.Round(z * 1000)
                If Distance > 0 Then TabloFacteursObservations(I).CoordFacQLT(K) = z * z / Distance * 100
            Next K
        Next I

        ACP.EcrireValeursPropres("AFC", ValeursPropres, NFacteurs, Inertie, CARDI, CARDJ)
    End Sub

End Module
