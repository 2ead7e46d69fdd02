' Sizes every circle of the map from its absolute statistic so that circle area (square root) or
' volume (cube root) stays proportional to the value, relative to a reference value mapped to the
' size chosen on the form. Radii for screen, export and, when several maps are shown, the
' multiple-map view are written back into CarteEnCercles.
Partial Module TRACER_CARTES_ECRAN

    Private Sub C3c_CerclesCalibrer()
        Dim RefTaille As Double = FICHIER_UTILITAIRES.Fform1.NumericUpDown3.Value
        Dim RefAbs As Double
        Dim N As Long = UBound(CarteEnCercles)
        ' Unless a reference is typed in, the larger of the first and last entries' statistics is
        ' used as the reference.
        If FICHIER_UTILITAIRES.Fform1.CheckBox22.CheckState = CheckState.Unchecked Then
            If CarteEnCercles(N).ValeurStatCercleAbs < CarteEnCercles(1).ValeurStatCercleAbs Then
                RefAbs = CarteEnCercles(1).ValeurStatCercleAbs
            Else
                RefAbs = CarteEnCercles(N).ValeurStatCercleAbs
            End If
        Else
            RefAbs = Val(FICHIER_UTILITAIRES.Fform1.TextBox13.Text)
        End If

        Dim RapportMax, RapportAbs As Double
        If FICHIER_UTILITAIRES.Fform1.RadioButton52.Checked = True Then
            RapportMax = RacineCubique(Math.Abs(RefAbs))
        Else
            RapportMax = Math.Sqrt(Math.Abs(RefAbs))
        End If
        ' A zero reference would make every ratio a division by zero, so it is replaced by 1.
        If RapportMax = 0 Then RapportMax = 1

        For I As Long = 1 To N
            With CarteEnCercles(I)
                If FICHIER_UTILITAIRES.Fform1.RadioButton52.Checked = True Then
                    ' Example with cube root: value 8 and reference 64 give 2 / 4 = 0.5, so a size
                    ' of 10 gives radius 5.
                    RapportAbs = RacineCubique(Math.Abs(.ValeurStatCercleAbs))
                    RapportAbs = RapportAbs / RapportMax
                Else
                    RapportAbs = Math.Sqrt(Math.Abs(.ValeurStatCercleAbs))
                    RapportAbs = RapportAbs / RapportMax
                End If
                Dim R As Double

                Select Case YaAffichageMultiple
                    Case False
                        R = RapportAbs * RefTaille
                        .RayonCercleEcran = R
                        .RayonCercleAI = .RayonCercleEcran * Facteur_AI_EcranX
                    ' The multiple-map radius uses the base size, and the screen and export radii
                    ' use double that size.
                    Case True
                        R = RapportAbs * RefTaille
                        .RayonCercleEcranMulti = R
                        R = RapportAbs * (RefTaille * 2)
                        .RayonCercleEcran = R
                        .RayonCercleAI = R * Facteur_AI_EcranX
                End Select
            End With
        Next
    End Sub

    Private Function RacineCubique(ByVal Valeur As Double) As Double
        Try
            ' Computes the cube root as exp(ln(x) / 3); for 0, Log returns negative infinity and
            ' Exp turns it back into 0.
            Return Math.Exp(Math.Log(Valeur) / 3)
        Catch
        End Try
    End Function

End Module
