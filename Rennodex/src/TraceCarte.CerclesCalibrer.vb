Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Math

Partial Module TraceCarte
    Private Sub C3c_CerclesCalibrer()

        Dim leUBCercle As Long
        leUBCercle = UBound(CarteEnCercles)

        Dim ValeurDiam As Double      ' Valeur du rayon visible
        ValeurDiam = LireDonnees.Fform1.NumericUpDown3.Value
        Dim ValeurMAXCerc As Double      ' Valeur plus grande des cercles
        If Fform1.CheckBox22.CheckState = CheckState.Unchecked Then
            ' Only the first and last entries are compared, so the largest value is found only
            ' when CarteEnCercles is ordered by value.
            If CarteEnCercles(leUBCercle).ValeurStatCercleAbs < CarteEnCercles(1).ValeurStatCercleAbs Then
                ValeurMAXCerc = CarteEnCercles(1).ValeurStatCercleAbs
            Else
                ValeurMAXCerc = CarteEnCercles(leUBCercle).ValeurStatCercleAbs
            End If
        Else
            ' Val returns 0 for text that is not a number, and the check below then turns that
            ' zero into a divisor of 1.
            ValeurMAXCerc = Val(Fform1.TextBox13.Text)
        End If

        Dim ValeurMaxPourRacine As Double    ' Valeur qu on choisit pour la racine
        Dim FlagMIN As Integer
        Dim ValeurMinPourRacine As Double
        Dim R, Rserie, Rserieimage As Double     ' Rayon du cercle
        Dim i As Long
        Dim FlagModeCercle As Integer

        ' *********************
        ' Calcul des rayons des cercles
        If Not Fform1.RadioButton52.Checked Then  ' On teste si l utilisateur selectionne la calibration radio/racine
            ValeurMaxPourRacine = System.Math.Sqrt(System.Math.Abs(ValeurMAXCerc))   ' Valeur ou on applique la racine
            If FlagMIN = 1 Then ValeurMaxPourRacine = System.Math.Sqrt(System.Math.Abs(ValeurMinPourRacine))
            ' A zero reference would divide by zero, so 1 is used instead.
            If ValeurMaxPourRacine = 0 Then ValeurMaxPourRacine = 1

            For i = 1 To leUBCercle    'Application a tous les cercles
                R = System.Math.Sqrt(System.Math.Abs(CarteEnCercles(i).ValeurStatCercleAbs))        ' Calcul du rayon tout bete
                ' Example: value 25, reference 100, ValeurDiam 20 gives 5 / 10 * 20 = 10. The
                ' reference value gets exactly ValeurDiam.
                R = R / ValeurMaxPourRacine        ' Le rayon est une partie de ValeurMAXCerc
                R = (R * ValeurDiam)            ' Multiplication par la valeur du rayon visible
                Select Case FlagModeCercle
                    Case 0
                        CarteEnCercles(i).RayonCercleEcran = R
                    Case 1
                        CarteEnCercles(i).RayonCercleEcran = ValeurDiam
                End Select
                ' The print radius is set after the screen radius, because it is derived from it.
                CarteEnCercles(i).RayonCercleAI = CarteEnCercles(i).RayonCercleEcran * Facteur_AI_EcranX
            Next i
        End If

        ' Calibration par racine CUBIQUE
        If Fform1.RadioButton52.Checked Then
            ValeurMaxPourRacine = RacineCubique(System.Math.Abs(ValeurMAXCerc))   ' Valeur ou on applique la racine
            If FlagMIN = 1 Then ValeurMaxPourRacine = RacineCubique(System.Math.Abs(ValeurMinPourRacine))
            If ValeurMaxPourRacine = 0 Then ValeurMaxPourRacine = 1

            For i = 1 To leUBCercle    'Application a tous les cercles
                R = RacineCubique(System.Math.Abs(CarteEnCercles(i).ValeurStatCercleAbs))        ' Calcul du rayon tout bete
                R = R / ValeurMaxPourRacine        ' Le rayon est une partie de ValeurMAXCerc
                R = (R * ValeurDiam)            ' Multiplication par la valeur du rayon visible
                Select Case FlagModeCercle
                    Case 0
                        CarteEnCercles(i).RayonCercleEcran = R
                    Case 1
                        CarteEnCercles(i).RayonCercleEcran = ValeurDiam
                End Select
                CarteEnCercles(i).RayonCercleAI = CarteEnCercles(i).RayonCercleEcran * Facteur_AI_EcranX
            Next i
        End If


    End Sub

    Private Function RacineCubique(ByVal Valeur As Double) As Double

        ' Log(0) is negative infinity, so zero returns 0, and a negative input returns NaN. Both
        ' callers pass Abs values. Example: 27 gives Exp(Log(27) / 3) = 3.
        Return System.Math.Exp(System.Math.Log(Valeur) / 3)
    End Function


End Module
