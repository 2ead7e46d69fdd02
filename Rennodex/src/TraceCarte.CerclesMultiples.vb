' Builds and draws the multiple-circle map. C20a_CerclesMultiplesLancer prepares the options
' panel, then, depending on its level argument, runs C20b_CerclesMultiplesDefinir and/or
' C20c_CerclesMultiplesCalibrer before drawing through C20d_CerclesMultiplesTracer. C20b copies
' the matched units of the circle layer into the shared CarteEnCerclesMultiples array, with one
' value per selected variable and their positive sum. It then sorts that array ascending by a
' sizing key and loads the Jenks class boundaries into the Panel7 controls. C20c takes the last,
' largest entry as reference and gives each value a screen radius and an AI radius whose areas
' follow the values. C20c therefore needs the array to have been filled and sorted by C20b first;
' level 2 reuses the array left by an earlier run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Partial Module TraceCarte


    ''' <summary>
    ''' kNiveau sets how much is recomputed: 1, or any value other than 2 and 3, rebuilds values,
    ''' classes and radii; 2 recalibrates radii from the existing array only; 3 recomputes nothing
    ''' and just redraws.
    ''' </summary>
    Private Sub C20a_CerclesMultiplesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)

        Fform1.GroupBox14.Text = RechercheResource("R118") ' Titre options de cercles Multiples
        Fform1.Label6.Text = RechercheResource("R184") ' Surface de cercle proportionnelle à
        Fform1.Label10.Text = RechercheResource("R136") ' Superficie 3x plus forte
        Fform1.Label12.Text = RechercheResource("R138") ' Rayon 3x plus fort

        Fform1.CheckBox21.Show() ' Variable de taux
        Fform1.Label11.Show() ' Légende
        Fform1.Panel8.Show()
        Fform1.CheckBox25.Hide()

        Select Case kNiveau

            Case 1
                C20b_CerclesMultiplesDefinir(TypeAffichage) ' Détermination de ValeurCercleMaxi, ValeurCercleMini, DivLimite1, DivLimite2, CarteEnCerclesMultiples (): Valeurs de stats, Rayons, Tailles effectif total
                C20c_CerclesMultiplesCalibrer() ' Calibrage et calculs des rayons, des proportions
            Case 2
                C20c_CerclesMultiplesCalibrer()
            Case 3
            Case Else
                C20b_CerclesMultiplesDefinir(TypeAffichage)
                C20c_CerclesMultiplesCalibrer()
        End Select

        ' When several displays are requested the metafile image is drawn first, then the
        ' requested display type; both calls read the same CarteEnCerclesMultiples entries and
        ' radii.
        If YaAffichageMultiple Then C20d_CerclesMultiplesTracer("MetaFile") ' Tracé (écritude) des cartes en Cercles Multiples dans l'image Métafile
        C20d_CerclesMultiplesTracer(TypeAffichage)                          ' Tracer les mêmes cartes sur l'écran  Win ou AI ou IMG

        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
            Fform1.Panel12.Visible = False
        End If

        ' The options box goes below GroupBox5 for ratio statistics and below GroupBox1 for
        ' nominal ones; for any other TypeStat it keeps its previous position.
        Select Case TypeStat(NumVarSelectCouleur)

            Case "TypeRapport"
                Fform1.GroupBox14.Top = Fform1.GroupBox5.Bottom ' départ à 147 -167-
            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom ' départ à 50 -70-
        End Select
        Fform1.GroupBox14.Show()
        Fform1.MenuItem4.Enabled = True  ' graphique
        Fform1.MenuItem18.Enabled = True ' grille
        ' MenuItem5 becomes available only in the two-variable mode with CheckBox31 ticked;
        ' MenuItem15 and MenuItem23 are disabled in both branches.
        If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked Then
            Fform1.MenuItem5.Enabled = True  ' variable de taux
            Fform1.MenuItem15.Enabled = False ' symboles proportionnels
            Fform1.MenuItem23.Enabled = False ' courbe de Lorenz
        Else
            Fform1.MenuItem5.Enabled = False ' variable de taux
            Fform1.MenuItem15.Enabled = False ' symboles proportionnels
            Fform1.MenuItem23.Enabled = False ' courbe de Lorenz
        End If
        Fform1.Button1.Enabled = True
    End Sub
    ' Détermine ValeurCercleMaxi, ValeurCercleMini, DivLimite1 DivLimite2, CarteEnCerclesMultiples (): Valeurs de stats, Rayons, Tailles effectif total
    Private Sub C20b_CerclesMultiplesDefinir(ByVal TypeAffichage As String)
        ' Fills CarteEnCerclesMultiples with one entry per matched unit and sets
        ' nVarEnCerclesMultiples and VariableMaximorum. It sorts the entries ascending by their
        ' sizing key and classes that key with Jenks, putting the boundaries into the Panel7
        ' controls.
        Dim i As Object
        Dim ValeurMaximorum, ValeurCoucou, ValeurEffectifTotal, ValeurStatCercle As Double
        Dim ValeurCercleMaxi As Double
        Dim k, CompteurCerclesMultiples, kk As Long
        Dim kVarCercle As Long
        Dim ValeurTotale As Double
        Dim kCalque, kUnite As Long
        Dim NbClassesJenks As Integer
        Dim NbCerclesNotNull As Long
        Dim ValeurMaxim, ValeurMaxArrondie As String
        Dim kAffichage As String
        Dim CoucouControls As Object
        Dim CoucouControl As Object
        Dim nCoucouControl, nMaxNumeric As Integer
        Dim coucoumax As Object
        Dim tTotaux() As Long
        Dim ValeurStatCerclesTotal() As Double
        Dim DifinCercless() As Double

        ' Lecture de TOUTES les variables + listes des positions
        nVarEnCerclesMultiples = Fform1.ListBox4.SelectedItems.Count
        ' Index 0 is unused; tTotaux(k) maps the k-th selected list entry to the column of
        ' ValeurStat that holds that variable.
        ReDim tTotaux(nVarEnCerclesMultiples) ' dimensionnement du tableau qui contient toutes les listes de positions

        k = 0
        For Each i In Fform1.ListBox4.SelectedIndices ' on remplit tTotaux
            k = k + 1
            tTotaux(k) = PositionsVarCercle(i)
        Next

        ' Starts below any real value, so the first positive value always becomes the maximum;
        ' VariableMaximorum stays 0 when no unit has a positive value.
        ValeurCercleMaxi = -1.0E+99
        VariableMaximorum = 0

        ' On fait une copie de la carte pour la réorganiser selon le tri du graphique
        kCalque = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim CarteEnCerclesMultiples(kCalque)

        CompteurCerclesMultiples = 0
        With FondAI(CalqueCarteCercle)
            For kUnite = 1 To kCalque

                With .DataCalque(kUnite)

                    ' Only units matched with the statistics get an entry, so
                    ' CompteurCerclesMultiples counts them and later becomes the array's upper
                    ' bound; each circle is anchored at the unit's first coordinate.
                    If .Stat.Matched = 1 Then

                        CompteurCerclesMultiples = CompteurCerclesMultiples + 1
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).IdenCercle = .Iden
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).NomCercle = .Stat.Nom
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).CoordCercleEcran.Y = .CoordEcran(1).Y
                        ' Per-unit arrays are used from 1 to nVarEnCerclesMultiples; slot 0 stays
                        ' unused.
                        ReDim CarteEnCerclesMultiples(CompteurCerclesMultiples).ValeurStatCercle(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(CompteurCerclesMultiples).RayonCercleEcran(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(CompteurCerclesMultiples).RayonCercleAI(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(CompteurCerclesMultiples).AnglesCercles(nVarEnCerclesMultiples)

                        ValeurTotale = 0
                        NbCerclesNotNull = 0
                        For kVarCercle = 1 To nVarEnCerclesMultiples

                            k = tTotaux(kVarCercle)

                            ' Val reads the leading number of the text and gives 0 when the text
                            ' doesn't start with one, which the next test then treats like a
                            ' missing value.
                            ValeurStatCercle = CDbl(Val(.Stat.ValeurStat(k)))

                            ' Zero, negative and missing (-1.0E+99) values are stored as 0 and
                            ' kept out of the total; NbCerclesNotNull is counted here but reset
                            ' before its next use.
                            If ValeurStatCercle <= 0 Or ValeurStatCercle = -1.0E+99 Then

                                NbCerclesNotNull = NbCerclesNotNull + 1
                                ValeurStatCercle = 0
                                CarteEnCerclesMultiples(CompteurCerclesMultiples).ValeurStatCercle(kVarCercle) = ValeurStatCercle
                            Else

                                ' VariableMaximorum becomes the variable holding the single
                                ' largest positive value across all units, e.g. with unit values
                                ' (3, 9) and (7, 4) it is 2.
                                If ValeurCercleMaxi < ValeurStatCercle Then
                                    ValeurCercleMaxi = ValeurStatCercle
                                    VariableMaximorum = kVarCercle
                                End If

                                ValeurTotale = ValeurTotale + ValeurStatCercle
                                CarteEnCerclesMultiples(CompteurCerclesMultiples).ValeurStatCercle(kVarCercle) = ValeurStatCercle
                            End If ' If ValeurCercle <= 0 Or ValeurCercle = -1.0E+99 Then

                        Next kVarCercle

                        ' EffectifTotal sums the positive values only, e.g. values 5, -1 and 3
                        ' give 8.
                        CarteEnCerclesMultiples(CompteurCerclesMultiples).EffectifTotal = ValeurTotale

                    End If

                End With

            Next kUnite
        End With

        ' Redimensionner la carte selon les entités appariées avec la stat.
        ReDim Preserve CarteEnCerclesMultiples(CompteurCerclesMultiples)

        ' proportionner selon la somme des stats des variables sélectionnées
        ReDim ValeurStatCerclesTotal(CompteurCerclesMultiples)

        ' In the two-variable mode with CheckBox31 ticked, the sizing key is the value of
        ' VariableMaximorum; otherwise it is the unit's total, and only that branch can raise
        ' ValeurCercleMaxi.
        If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then

            For k = 1 To CompteurCerclesMultiples
                ValeurStatCerclesTotal(k) = CarteEnCerclesMultiples(k).ValeurStatCercle(VariableMaximorum)
            Next
        Else

            For kUnite = 1 To CompteurCerclesMultiples
                ValeurEffectifTotal = CarteEnCerclesMultiples(kUnite).EffectifTotal
                ValeurStatCerclesTotal(kUnite) = ValeurEffectifTotal
                If ValeurCercleMaxi < ValeurEffectifTotal Then ValeurCercleMaxi = ValeurEffectifTotal
            Next
        End If

        ' Sorts keys and map entries together, ascending, over CompteurCerclesMultiples items from
        ' index 1, so the entry with the largest key ends at the upper bound that
        ' C20c_CerclesMultiplesCalibrer reads as its reference.
        Array.Sort(ValeurStatCerclesTotal, CarteEnCerclesMultiples, 1, CompteurCerclesMultiples)

        ' Boundary slots 1 to 6 stay 0 unless C3_DiscretJenksCercles sets them; a slot left at 0
        ' hides its trio of controls below.
        ReDim DifinCercless(6)
        For kk = 0 To 6
            DifinCercless(kk) = 0
        Next

        ' Counts the distinct keys in the sorted list by counting each strict rise. For sorted
        ' totals 2, 2, 5, 8, 8 this gives k = 3. With no matched unit, unused slot 0 is read and
        ' k stays 1.
        ValeurMaximorum = ValeurStatCerclesTotal(Min(1, CompteurCerclesMultiples))
        k = 1
        For kUnite = 1 To CompteurCerclesMultiples
            If ValeurMaximorum < ValeurStatCerclesTotal(kUnite) Then
                ValeurMaximorum = ValeurStatCerclesTotal(kUnite)
                k = k + 1
            End If
        Next kUnite

        ' The class count equals the number of distinct keys, capped at 6, e.g. 3 distinct totals
        ' give 3 classes and 9 give 6.
        Select Case k

            Case 1
                NbClassesJenks = 1
            Case 2
                NbClassesJenks = 2
            Case 3
                NbClassesJenks = 3
            Case 4
                NbClassesJenks = 4
            Case 5
                NbClassesJenks = 5
            Case Is > 5
                NbClassesJenks = 6
        End Select

        C3_DiscretJenksCercles(ValeurStatCerclesTotal, CompteurCerclesMultiples, NbClassesJenks, DifinCercless)

        ' Counts units whose sizing key is zero or less, choosing the key the same way as above.
        NbCerclesNotNull = 0

        If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then

            For kUnite = 1 To CompteurCerclesMultiples
                ValeurCoucou = CarteEnCerclesMultiples(kUnite).ValeurStatCercle(VariableMaximorum)
                If ValeurCoucou <= 0 Then NbCerclesNotNull = NbCerclesNotNull + 1
            Next
        Else
            For kUnite = 1 To CompteurCerclesMultiples
                ValeurEffectifTotal = CarteEnCerclesMultiples(kUnite).EffectifTotal
                If ValeurEffectifTotal <= 0 Then NbCerclesNotNull = NbCerclesNotNull + 1
            Next
        End If

        ' Math.Round without a mode rounds halves to the even neighbour, so 2.5 shows as 2 and 3.5
        ' as 4; ValeurCercleMaxi is the largest single value, or the largest total when totals are
        ' the key.
        ValeurMaxim = CStr(Round(ValeurCercleMaxi, 0))
        ValeurMaxArrondie = ""
        ValeurMaxArrondie = RechercheResource("R145") & ValeurMaxim ' Valeur maximale trouvée
        Fform1.Label5.Text = ValeurMaxArrondie
        Fform1.Label5.Show()

        ' graphisme des cases à cocher
        kAffichage = TypeCarteEnCours
        ' TypeCarteEnCours reads "Rien" while the Panel7 controls are changed and gets its saved
        ' value back at the end, so any code reading it during these changes sees "Rien".
        TypeCarteEnCours = "Rien"
        CoucouControls = Fform1.Panel7.Controls
        ' Every control is shown and every check box is ticked first; empty classes are hidden and unticked below.
        For Each CoucouControl In CoucouControls
            CoucouControl.visible = True
            If CoucouControl.GetType.Name = "CheckBox" Then
                CoucouControl.checkstate = System.Windows.Forms.CheckState.Checked
            End If
        Next CoucouControl

        ' nCoucouControl is the control's position counted from the end: the first control in the
        ' collection gets Count - 1 and each later one one less, so a given position always picks
        ' the same control whatever its type.
        nCoucouControl = CoucouControls.count - 1
        For Each CoucouControl In CoucouControls
            If CoucouControl.GetType.Name = "NumericUpDown" Then
                ' Each boundary shown must lie between 1 and CompteurCerclesMultiples, because
                ' NumericUpDown raises an exception for a Value outside Minimum to Maximum.
                CoucouControl.minimum = 1
                CoucouControl.maximum = CompteurCerclesMultiples
                ' Positions 16, 13, 10, 7, 4 and 1 hold the boxes for boundaries 1 to 6, each in
                ' the middle of a trio of controls. When its boundary is 0, the whole trio
                ' (positions n-1 to n+1) is hidden and any check box in it unticked; e.g. an unset
                ' DifinCercless(1) hides positions 15, 16 and 17.
                Select Case nCoucouControl

                    Case 16
                        If DifinCercless(1) > 0 Then
                            CoucouControl.value = DifinCercless(1)
                        Else
                            nMaxNumeric = CoucouControls.count - 1
                            ' Walks the collection again with the same end-based position count,
                            ' so the trio is found by position.
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 15, 16, 17
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If
                    Case 13
                        If DifinCercless(2) > 0 Then
                            CoucouControl.value = DifinCercless(2)
                        Else
                            nMaxNumeric = CoucouControls.count - 1
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 12, 13, 14
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If
                    Case 10
                        If DifinCercless(3) > 0 Then
                            CoucouControl.value = DifinCercless(3)
                        Else
                            nMaxNumeric = CoucouControls.count - 1
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 9, 10, 11
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If
                    Case 7
                        If DifinCercless(4) > 0 Then
                            CoucouControl.value = DifinCercless(4)
                        Else
                            nMaxNumeric = CInt(CoucouControls.count - 1)
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 6, 7, 8
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If
                    Case 4
                        If DifinCercless(5) > 0 Then
                            CoucouControl.value = DifinCercless(5)
                        Else
                            nMaxNumeric = CInt(CoucouControls.count - 1)
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 3, 4, 5
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If
                    Case 1
                        If DifinCercless(6) > 0 Then
                            CoucouControl.value = DifinCercless(6)
                        Else
                            nMaxNumeric = CInt(CoucouControls.count - 1)
                            For Each coucoumax In CoucouControls
                                Select Case nMaxNumeric
                                    Case 0, 1, 2
                                        coucoumax.visible = False
                                        If coucoumax.GetType.Name = "CheckBox" Then coucoumax.checkstate = System.Windows.Forms.CheckState.Unchecked
                                End Select
                                nMaxNumeric = nMaxNumeric - 1
                            Next coucoumax
                        End If

                End Select

            End If
            nCoucouControl = nCoucouControl - 1
        Next CoucouControl

        ' Restores the map type saved before the controls were changed.
        TypeCarteEnCours = kAffichage

    End Sub
    ' Calibrage et calculs des rayons, des proportions
    Private Sub C20c_CerclesMultiplesCalibrer()
        ' Turns each value into a radius whose square is proportional to the value, scaled so that
        ' a value equal to the reference gets radius Coeff. It relies on CarteEnCerclesMultiples
        ' being filled and sorted ascending by C20b_CerclesMultiplesDefinir.
        Dim kUnite, kVarCercle As Long
        Dim V, ValeurCercle As Double
        Dim Coeff As Double
        Dim IndexCercleMaxi As Long
        Dim NbCarres As Integer
        Dim Rayon, ValeurCoucou As Double

        ' - "Proportionnel à la surface au choix entre linéaire 1x (pas de déformation),
        '    la superficie 3x plus forte mais non signifiante, ou
        '    le rayon 3x plus fort mais non signifiant."
        'Panel47||_RadioButton51___(sens de cette option directe)
        ' |_RadioButton49__(option superficie 3x plus forte)
        ' |_RadioButton50 (rayon 3x plus fort)
        ' |_RadioButton51 (pas de déformation - sélectionné par défaut)

        ' Calibrage 
        ' Coeffficient de proportion
        Fform1.RadioButton51.Checked = True
        Fform1.Panel47.Hide()

        ' After the sort in C20b_CerclesMultiplesDefinir the last entry has the largest sizing
        ' key, so it is the default reference.
        IndexCercleMaxi = UBound(CarteEnCerclesMultiples)
        Coeff = CDbl(Fform1.NumericUpDown3.Value)

        ' With CheckBox22 ticked the reference comes from TextBox13 instead; units above a typed
        ' reference get radii above Coeff.
        If Fform1.CheckBox22.CheckState = System.Windows.Forms.CheckState.Unchecked Then ' proportion aux effectifs
            If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then ' s.a.r. '_CheckBox31 (CheckBox, Case a cocher)
                ValeurCercle = CarteEnCerclesMultiples(IndexCercleMaxi).ValeurStatCercle(VariableMaximorum)
            Else
                ValeurCercle = CarteEnCerclesMultiples(IndexCercleMaxi).EffectifTotal
            End If
        Else  ' calibrage proportionnel sur valeur saisie en zone d'édition
            ValeurCercle = CDbl(Val(Fform1.TextBox13.Text))
        End If

        V = Sqrt(Abs(ValeurCercle))

        If NbCarres = 1 Then
            V = Sqrt(Abs(ValeurCoucou))
        End If

        ' A zero reference would divide by zero; with V = 1 each radius is just the square root of
        ' its value times Coeff.
        If V = 0 Then V = 1

        ' Worked example: reference 400 gives V = 20; a unit value of 100 with Coeff 30 gives
        ' sqrt(100) / 20 * 30 = 15, a quarter of the area of the reference circle of radius 30.
        For kUnite = 1 To IndexCercleMaxi

            With CarteEnCerclesMultiples(kUnite)

                If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then ' s.a.r. '_CheckBox31 (CheckBox, Case a cocher)

                    ' Each of the two variables gets its own radius against the same reference, so
                    ' their circles compare directly.
                    For kVarCercle = 1 To nVarEnCerclesMultiples

                        ' Calibrage
                        Rayon = Sqrt(Abs(.ValeurStatCercle(kVarCercle)))

                        Rayon = Rayon / V ' 1 si premier appel de cette macro
                        Rayon = Rayon * Coeff

                        .RayonCercleEcran(kVarCercle) = Rayon
                        ' The AI radius is the screen radius scaled by Facteur_AI_EcranX, so both
                        ' drawings keep the same proportions.
                        .RayonCercleAI(kVarCercle) = .RayonCercleEcran(kVarCercle) * Facteur_AI_EcranX
                    Next kVarCercle

                Else
                    ' Otherwise only slot 1 gets a radius, taken from the positive total of all
                    ' selected variables.
                    Rayon = Sqrt(Abs(.EffectifTotal))
                    Rayon = Rayon / V ' 1 si premier appel de cette macro
                    Rayon = Rayon * Coeff

                    .RayonCercleEcran(1) = Rayon
                    .RayonCercleAI(1) = .RayonCercleEcran(1) * Facteur_AI_EcranX
                    .RayonCercleAI(1) = .RayonCercleAI(1)
                End If

            End With

        Next kUnite

    End Sub

End Module
