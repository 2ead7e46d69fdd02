''' <summary>
''' Fills Form5's lists with quantity and nominal variables, then computes each zone's
''' numerator/denominator ratio relative to the overall ratio. The calls must run in order.
''' InitialiserLocalGlobalATM records which variable rank sits at each list index.
''' ExtraireDonnéesGlobalLocalATM uses the selected indices to copy per-zone values into the shared
''' GlobalLocal arrays. CalculerRapportsLocalGlobalATM reads those arrays, so it needs the
''' extraction done first. The value -1.0E+99 marks a missing value throughout.
''' </summary>
Module LOCAL_GLOBAL_ATM

    Sub InitialiserLocalGlobalATM()

        RangVoisinMaximum = 1

        Form5.RadioButton1.Checked = False
        Form5.RadioButton2.Checked = False
        Form5.RadioButton3.Checked = False

        Form5.Panel1.Hide()
        Form5.ListBox3.Hide()
        Form5.Panel3.Hide()

        Form5.RadioButton4.Checked = False

        Form5.ListBox1.Items.Clear()
        Form5.ListBox2.Items.Clear()
        Form5.ListBox3.Items.Clear()

        Form5.Button1.Hide()
        Form5.GroupBox2.Hide()
        Form5.NumericUpDown1.Value = 3
        Form5.RadioButton4.Checked = True

        Dim I, J As Long

        ' J starts at -1 so the first match lands at index 0, matching the list's zero-based
        ' index; e.g. if variables 2 and 5 are quantities, list item 0 maps to rank 2 and item 1
        ' to rank 5.
        J = -1

        For I = 1 To NumVarStat

            If TypeStat(I) = "TypeQuantité" Then
                Form5.ListBox1.Items.Add(NomVarStatSansType(I))
                Form5.ListBox2.Items.Add(NomVarStatSansType(I))
                J = J + 1
                ReDim Preserve RangVariables_Q_DansLocalGlobal(J)
                RangVariables_Q_DansLocalGlobal(J) = I
            End If

        Next I

        ' Same index-to-rank mapping, this time for nominal variables shown in ListBox3.
        J = -1

        For I = 1 To NumVarStat

            Dim L As String = TypeStat(I)

            If L = "TypeNominal" Then
                Form5.ListBox3.Items.Add(NomVarStatSansType(I))
                J = J + 1
                ReDim Preserve RangVariables_Niveaux_DansLocalGlobal(J)
                RangVariables_Niveaux_DansLocalGlobal(J) = I
            End If

        Next I

    End Sub

    Sub ExtraireDonnéesGlobalLocalATM()

        Dim RangVar_Num, RangVar_Den As Long

        RangVar_Num = RangVariables_Q_DansLocalGlobal(Form5.ListBox1.SelectedIndex)
        RangVar_Den = RangVariables_Q_DansLocalGlobal(Form5.ListBox2.SelectedIndex)

        ' A zero rank exits before any array is resized, so the previous extraction stays in
        ' place.
        If RangVar_Num = 0 Or RangVar_Den = 0 Then
            Exit Sub
        End If

        Dim NbZones, I, LongueurIden As Long

        NbZones = UBound(TabloStat)
        ReDim NumerateurGlobalLocal(NbZones)
        ReDim DenominateurGlobalLocal(NbZones)
        ReDim IdenGlobalLocal(NbZones)

        LongueurMaxIdenGlobalLocal = 0

        For I = 1 To NbZones

            Dim Num, Den As Double

            Num = Val(TabloStat(I).ValeurStat(RangVar_Num))
            Den = Val(TabloStat(I).ValeurStat(RangVar_Den))

            ' If either value is missing, both are stored as the marker, so later steps need only
            ' test the numerator.
            If Num = -1.0E+99 Or Den = -1.0E+99 Then
                NumerateurGlobalLocal(I) = -1.0E+99
                DenominateurGlobalLocal(I) = -1.0E+99
            Else
                NumerateurGlobalLocal(I) = Num
                DenominateurGlobalLocal(I) = Den
            End If

            Dim NomIdent As String

            NomIdent = TabloStat(I).Iden

            IdenGlobalLocal(I) = NomIdent

            LongueurIden = Len(NomIdent)

            If LongueurIden > LongueurMaxIdenGlobalLocal Then LongueurMaxIdenGlobalLocal = LongueurIden

        Next I

    End Sub

    ''' <summary>
    ''' The ratio of each unit (numerator over denominator) against the global ratio (sum of the
    ''' numerators over sum of the denominators), 100 being the global ratio, written as a ratio
    ''' variable "numerator/denominator local/global"; a unit with a missing value or no
    ''' denominator gets the missing value.
    ''' </summary>
    Sub CalculerRapportsLocalGlobalATM()

        Dim NbZones As Long = UBound(IdenGlobalLocal)
        Dim SommeNum, SommeDen As Double

        For I As Long = 1 To NbZones
            ' Missing zones are left out of both sums; e.g. zones (10,20) and (30,40) give 40/60,
            ' so zone 1 scores 100*0.5/0.6667 = 75 and zone 2 scores 112.5.
            If NumerateurGlobalLocal(I) <> -1.0E+99 Then
                SommeNum += NumerateurGlobalLocal(I)
                SommeDen += DenominateurGlobalLocal(I)
            End If
        Next I

        Dim Valeurs(NbZones) As String
        For I As Long = 1 To NbZones
            ' A zero denominator or zero sum yields the missing string instead of dividing by
            ' zero.
            If NumerateurGlobalLocal(I) = -1.0E+99 Or DenominateurGlobalLocal(I) = 0 Or SommeNum = 0 Or SommeDen = 0 Then
                Valeurs(I) = StringManquant
            Else
                ' Trim removes the leading space that Str puts before non-negative numbers.
                Valeurs(I) = Trim(Str(Math.Round(100 * (NumerateurGlobalLocal(I) / DenominateurGlobalLocal(I)) / (SommeNum / SommeDen), 4)))
            End If
        Next I

        AjouterVariableCalculee(Form5.ListBox1.SelectedItem & "/" & Form5.ListBox2.SelectedItem & " local/global", "TypeRapport", IdenGlobalLocal, Valeurs, NbZones)

    End Sub

End Module
