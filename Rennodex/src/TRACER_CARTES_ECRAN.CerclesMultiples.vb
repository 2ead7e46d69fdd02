' Builds and sizes a proportional multiple-circle map from the variables selected in ListBox4.
' C20a_CerclesMultiplesLancer checks the data and lays out the form. Then, depending on kNiveau,
' it runs C20b_CerclesMultiplesDefinir and/or C20c_CerclesMultiplesCalibrer before drawing. The
' definition step fills the shared array CarteEnCerclesMultiples with one entry per matched unit
' of the circle layer, sorts it in ascending order on a key, derives up to six Jenks class bounds
' and writes them into the Panel7 spinners. Calibration takes the last entry, which holds the
' largest key, as reference and gives each circle a radius proportional to the square root of its
' value, so nVarEnCerclesMultiples, VariableMaximorum and the CheckBox31 mode must not change
' between the two steps.
Partial Module TRACER_CARTES_ECRAN
    ''' <summary>
    ''' kNiveau chooses how much is rebuilt: 1, or any value other than 2 and 3, redefines and
    ''' recalibrates, 2 only recalibrates, and 3 draws with what is already stored; YaErreur is set
    ''' only when the negative-count check fails.
    ''' </summary>
    Private Sub C20a_CerclesMultiplesLancer(TypeAffichage As String, ByVal kNiveau As Long, ByRef YaErreur As Boolean)
        Dim p As Object
        nVarEnCerclesMultiples = Fform1.ListBox4.SelectedItems.Count
        ' PosVar is used from index 1 and slot 0 stays unused, so with three selected items r runs
        ' from 1 to 3 and PosVar(1..3) holds the data positions of the chosen variables.
        Dim PosVar(nVarEnCerclesMultiples) As Long
        Dim r As Long = 0
        For Each p In Fform1.ListBox4.SelectedIndices
            r += 1
            PosVar(r) = PositionsVarCercle(p)
        Next
        Dim Ya_EffectifNegatifOuNul As Boolean = False
        ' The check receives the filled count r and the positions; when it fails the map is
        ' cancelled and nothing below runs, so the form layout and menus keep their previous
        ' state.
        If VerifierEffectifsNegatifsCarteEnCerclesMultiples(r, PosVar) Then
            YaErreur = True
            AnnulerCarteSiEffectifsNegatifsCarteMultiple()
            Exit Sub
        End If
        '
        Fform1.GroupBox14.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox14.Show()
        '
        Fform1.GroupBox36.Top = Fform1.Panel7.Top + Fform1.Panel7.Height + 40
        Fform1.GroupBox36.Left = Fform1.Panel7.Left
        Fform1.GroupBox36.Show()
        DialogueCercle()

        Fform1.GroupBox14.Text = RechercheResource("T0192")
        Fform1.Label6.Text = RechercheResource("T0254")
        Fform1.Label10.Text = RechercheResource("T0210")
        Fform1.Label12.Text = RechercheResource("T0212")

        Fform1.CheckBox21.Hide()
        Fform1.Label11.Hide()
        Fform1.Panel8.Hide()
        ' CheckBox31 is offered only for one or two variables, and the mode it turns on is applied
        ' further on only when nVarEnCerclesMultiples = 2.
        Select Case Fform1.ListBox4.SelectedItems.Count
            Case 0
                Fform1.CheckBox31.Hide()
            Case 1, 2
                Fform1.CheckBox31.Show()
            Case Else
                Fform1.CheckBox31.Hide()
        End Select

        ' DoEvents lets the form repaint the layout changes before the definition and drawing
        ' steps run.
        Application.DoEvents()
        '
        Fform1.CheckBox25.Hide()
        ' With 2 or 3 the existing CarteEnCerclesMultiples is reused, so an earlier definition run
        ' must have filled it; 3 also keeps the radii already stored.
        Select Case kNiveau
            Case 1
                C20b_CerclesMultiplesDefinir()
                C20c_CerclesMultiplesCalibrer()
            Case 2
                C20c_CerclesMultiplesCalibrer()
            Case 3
            Case Else
                C20b_CerclesMultiplesDefinir()
                C20c_CerclesMultiplesCalibrer()
        End Select
        C20d_CerclesMultiplesTracer(TypeAffichage)
        '
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If
        Fform1.GroupBox14.Show()
        '
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        ' The menu items tied to the two-variable CheckBox31 mode are enabled only in that mode,
        ' while ToolStripMenuItem23 is disabled in both branches.
        If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked Then
            Fform1.ToolStripMenuItem5.Enabled = True
            Fform1.ToolStripMenuItem15.Enabled = True
            Fform1.ToolStripMenuItem30.Enabled = True
            Fform1.ToolStripMenuItem23.Enabled = False
        Else
            Fform1.ToolStripMenuItem5.Enabled = False
            Fform1.ToolStripMenuItem15.Enabled = False
            Fform1.ToolStripMenuItem30.Enabled = False
            Fform1.ToolStripMenuItem23.Enabled = False
        End If
        Fform1.Button1.Enabled = True
        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' PosVar is rebuilt from the current selection instead of being passed in, so the list box
    ''' selection must be the same as when the launch check ran.
    ''' </summary>
    Private Sub C20b_CerclesMultiplesDefinir()
        Dim p As Object
        nVarEnCerclesMultiples = Fform1.ListBox4.SelectedItems.Count
        Dim PosVar(nVarEnCerclesMultiples) As Long
        Dim r As Long = 0
        For Each p In Fform1.ListBox4.SelectedIndices
            r += 1
            PosVar(r) = PositionsVarCercle(p)
        Next

        ' on a besoin de connaître la variable qui a la valeur maximum pour les cercles multiples
        CMListerVariables_Q_()

        Dim DonneeStatistique As Double
        ' VMax starts far below any real value and ends as the largest positive single value over
        ' all units, with VariableMaximorum as the variable index that holds it; units (3, 8) and
        ' (10, 2) give VMax 10 and VariableMaximorum 1.
        Dim VMax As Double = -1E+99
        VariableMaximorum = 0
        ' The array is first sized to every unit of the layer, then matched units are packed from
        ' index 1 and the tail is trimmed by the ReDim Preserve after the loop.
        Dim NbCerclesMultiples As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim CarteEnCerclesMultiples(NbCerclesMultiples)
        Dim nUnite As Long = 0
        With FondAI(CalqueCarteCercle)
            For k As Long = 1 To NbCerclesMultiples
                With .DataCalque(k)
                    If .Stat.Matched = 1 Then
                        nUnite += 1
                        CarteEnCerclesMultiples(nUnite).IdenCercle = .Iden
                        CarteEnCerclesMultiples(nUnite).NomCercle = .Stat.Nom
                        ' Only the first coordinate pair of each unit is used as the circle
                        ' centre.
                        CarteEnCerclesMultiples(nUnite).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCerclesMultiples(nUnite).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCerclesMultiples(nUnite).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCerclesMultiples(nUnite).CoordCercleEcran.Y = .CoordEcran(1).Y
                        ' The per-variable arrays start at index 1 like PosVar; outside the
                        ' two-variable mode calibration fills only slot 1 of the radius arrays.
                        ReDim CarteEnCerclesMultiples(nUnite).ValeurStatCercle(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(nUnite).RayonCercleEcran(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(nUnite).RayonCercleAI(nVarEnCerclesMultiples)
                        ReDim CarteEnCerclesMultiples(nUnite).AnglesCercles(nVarEnCerclesMultiples)

                        Dim TotalCerclesMultiples As Double = 0   'calcul de la somme des valeurs des variables
                        Dim EffectifNulAffiche As Long = 0
                        '
                        For b As Long = 1 To nVarEnCerclesMultiples
                            r = PosVar(b)
                            ' Val reads the leading numeric part of the stored text and gives 0
                            ' when none is found, which then falls into the zero case below.
                            DonneeStatistique = Val(.Stat.ValeurStat(r))
                            ' A zero or negative value keeps 0 and is left out of the total; the
                            ' remaining variables of this area are still read.
                            If (DonneeStatistique <= 0 Or DonneeStatistique = -1E+99) Then
                                EffectifNulAffiche += 1
                                DonneeStatistique = 0
                                CarteEnCerclesMultiples(nUnite).ValeurStatCercle(b) = DonneeStatistique
                                Continue For
                            End If
                            If VMax < DonneeStatistique Then
                                VMax = DonneeStatistique
                                VariableMaximorum = b
                            End If
                            CarteEnCerclesMultiples(nUnite).ValeurStatCercle(b) = DonneeStatistique
                            TotalCerclesMultiples += DonneeStatistique
                        Next
                        ' EffectifTotal sums only the positive values, so values 4, -2 and 6 give
                        ' 10.
                        CarteEnCerclesMultiples(nUnite).EffectifTotal = TotalCerclesMultiples
                    End If
                End With
            Next
        End With
        ReDim Preserve CarteEnCerclesMultiples(nUnite)

        Dim Valeurs_a_trier(nUnite) As Double
        ' In the two-variable mode units are ranked by the variable that holds the overall
        ' maximum, otherwise by their total; in both cases VMax ends as the largest sort key.
        If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then
            For i As Long = 1 To nUnite
                Valeurs_a_trier(i) = CarteEnCerclesMultiples(i).ValeurStatCercle(VariableMaximorum)
            Next
        Else
            Dim Y As Double
            For i As Long = 1 To nUnite
                Y = CarteEnCerclesMultiples(i).EffectifTotal
                Valeurs_a_trier(i) = Y
                VMax = Math.Max(VMax, Y)
            Next
        End If
        ' Sorts the keys in ascending order from index 1 over nUnite items and moves
        ' CarteEnCerclesMultiples in step, leaving slot 0 untouched; C20c relies on the last
        ' element holding the largest key.
        Array.Sort(Valeurs_a_trier, CarteEnCerclesMultiples, 1, CInt(nUnite))

        ' calcul des points des classes jenks
        Dim nClasses As Integer
        Dim BornesDiscretJenks(6) As Double
        For iboucle As Long = 0 To 6
            BornesDiscretJenks(iboucle) = 0
        Next

        ' Since the keys are sorted, each strict increase marks a new distinct value. For example,
        ' 2, 2, 5, 7, 7 gives Compteur = 3. With no matched unit, unused slot 0 is read.
        Dim ValeurMaxCourante As Double = Valeurs_a_trier(Math.Min(1, nUnite))
        Dim Compteur As Long = 1
        For iboucle As Long = 1 To nUnite
            If ValeurMaxCourante < Valeurs_a_trier(iboucle) Then
                ValeurMaxCourante = Valeurs_a_trier(iboucle)
                Compteur = Compteur + 1
            End If
        Next
        ' Fewer distinct values give fewer classes, up to six, so 2, 2, 5, 7, 7 gives three
        ' classes.
        If Compteur = 1 Then
            nClasses = 1
        ElseIf Compteur = 2 Then
            nClasses = 2
        ElseIf Compteur = 3 Then
            nClasses = 3
        ElseIf Compteur = 4 Then
            nClasses = 4
        ElseIf Compteur = 5 Then
            nClasses = 5
        ElseIf Compteur > 5 Then
            nClasses = 6
        End If

        ' C3_DiscretJenksCercles fills BornesDiscretJenks; slots 1 to 6 are read below, and any
        ' slot holding 0 or less hides its spinner group.
        Call C3_DiscretJenksCercles(Valeurs_a_trier, nUnite, nClasses, BornesDiscretJenks)

        ' calcul du nombre de cercles qui sont <=0 ou egaux a 1 ou vide si tous les cercles multiples sont concernés par cette remarque
        Dim ValeurChoisie As Long = 0
        If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then
            For i As Long = 1 To nUnite
                If CarteEnCerclesMultiples(i).ValeurStatCercle(VariableMaximorum) <= 0 Then ValeurChoisie += 1  ' presence d'effectif insuffisant 
            Next
        Else
            For i As Long = 1 To nUnite
                If CarteEnCerclesMultiples(i).EffectifTotal <= 0 Then ValeurChoisie += 1  ' presence d'effectif insuffisant 
            Next
        End If

        ' affichage du message dans Label5
        Fform1.Label5.Text = RechercheResource("T0219") & Str(Math.Round(VMax, 0))
        Fform1.Label5.Show()

        ' The current map type is saved here and restored once the control updates are done.
        Dim TypeCarteSauve As String
        TypeCarteSauve = TypeCarteEnCours
        TypeCarteEnCours = "Rien"  ' stop l'exécution des routines qui sont appelees quand on touche aux ctls
        ' initialisation des checkboxes
        Dim ControlesPanel7 As Object = Fform1.Panel7.Controls
        ' All Panel7 controls are first made visible and all check boxes checked, so groups hidden
        ' by an earlier run come back before the bounds decide again.
        For Each a As Object In ControlesPanel7
            a.visible = True
            If a.GetType.Name = "CheckBox" Then a.checkstate = CheckState.Checked
        Next
        ' NumeroCtl numbers the controls in reverse of enumeration order, the first one getting
        ' Count - 1; the cases expect positions 17 down to 0 in six groups of three, each with its
        ' spinner in the middle at 16, 13, 10, 7, 4 or 1.
        Dim NumeroCtl As Integer = ControlesPanel7.count - 1
        For Each ctlp As Object In ControlesPanel7
            If ctlp.GetType.Name = "NumericUpDown" Then
                ' The spinner range is set before its value so that the bound assigned next is
                ' checked against 1 to nUnite.
                ctlp.minimum = 1
                ctlp.maximum = nUnite
                Select Case NumeroCtl
                    Case 16
                        ' Spinner 16 takes bound 1, 13 takes bound 2 and so on, down to spinner 1
                        ' with bound 6; if bounds 4 to 6 stay 0, the groups at positions 8 to 6, 5
                        ' to 3 and 2 to 0 are hidden and their check boxes unchecked.
                        If BornesDiscretJenks(1) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(1)
                        Else
                            ' remise a blanc depuis ce controle
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            ' This inner pass walks the whole collection again with its own
                            ' reverse counter so it can reach the controls on both sides of the
                            ' spinner.
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 17 Or numctl = 16 Or numctl = 15 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                    Case 13
                        If BornesDiscretJenks(2) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(2)
                        Else
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 14 Or numctl = 13 Or numctl = 12 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                    Case 10
                        If BornesDiscretJenks(3) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(3)
                        Else
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 11 Or numctl = 10 Or numctl = 9 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                    Case 7
                        If BornesDiscretJenks(4) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(4)
                        Else
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 8 Or numctl = 7 Or numctl = 6 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                    Case 4
                        If BornesDiscretJenks(5) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(5)
                        Else
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 5 Or numctl = 4 Or numctl = 3 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                    Case 1
                        If BornesDiscretJenks(6) > 0 Then ' cas le plus representatif
                            ctlp.value = BornesDiscretJenks(6)
                        Else
                            Dim numctl As Integer = ControlesPanel7.count - 1
                            For Each Controle As Object In ControlesPanel7
                                If numctl = 2 Or numctl = 1 Or numctl = 0 Then
                                    Controle.visible = False
                                    If Controle.GetType.Name = "CheckBox" Then Controle.checkstate = CheckState.Unchecked
                                End If
                                numctl -= 1
                            Next
                        End If
                End Select
            End If
            NumeroCtl -= 1
        Next
        ' restitution du type de carte
        TypeCarteEnCours = TypeCarteSauve
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Gives each circle a screen radius in proportion to the square root of its value, so circle
    ''' area follows the value, and converts it to layout units with Facteur_AI_EcranX; it reads the
    ''' array in the order C20b sorted it.
    ''' </summary>
    Private Sub C20c_CerclesMultiplesCalibrer()
        ' initialisations
        Fform1.RadioButton51.Checked = True  ' pour demarrer avec la case précalibrage generique cochée
        Fform1.Panel47.Hide()
        Application.DoEvents()
        '
        Dim NbCerclesMultiples As Long = UBound(CarteEnCerclesMultiples)
        Dim RayonMax As Double = Convert.ToDouble(Fform1.NumericUpDown3.Value)
        Dim ValeurMax As Double

        ' When CheckBox22 is unchecked the reference is that largest key, chosen with the same
        ' mode test as the sort; when it is checked, the TextBox13 value is used, and circles with
        ' larger values get radii above RayonMax.
        If Fform1.CheckBox22.CheckState = CheckState.Unchecked Then
            If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then
                ValeurMax = CarteEnCerclesMultiples(NbCerclesMultiples).ValeurStatCercle(VariableMaximorum)
            Else
                ValeurMax = CarteEnCerclesMultiples(NbCerclesMultiples).EffectifTotal
            End If
        Else
            ValeurMax = Val(Fform1.TextBox13.Text)
        End If

        Dim RacineMax As Double = Math.Sqrt(Math.Abs(ValeurMax))
        ' A zero reference would cause a division by zero, so it is replaced by 1 and each radius
        ' is then sqrt(value) * RayonMax.
        If RacineMax = 0 Then RacineMax = 1

        Dim RacineStat As Double
        '
        For ii As Long = 1 To NbCerclesMultiples
            With CarteEnCerclesMultiples(ii)
                ' With RayonMax 30 and a reference of 400, RacineMax is 20; a value of 100 gets
                ' sqrt 10 / 20 * 30 = 15, so a quarter of the value gives half the radius and a
                ' quarter of the area.
                If Fform1.CheckBox31.Checked And nVarEnCerclesMultiples = 2 Then
                    For j As Long = 1 To nVarEnCerclesMultiples
                        ' In the two-variable mode each variable of the unit gets its own radius
                        ' on the same scale.
                        RacineStat = Math.Sqrt(Math.Abs(.ValeurStatCercle(j)))
                        RacineStat = RacineStat / RacineMax
                        RacineStat = RacineStat * RayonMax
                        .RayonCercleEcran(j) = RacineStat
                        .RayonCercleAI(j) = .RayonCercleEcran(j) * Facteur_AI_EcranX
                    Next
                Else
                    ' Outside that mode only slot 1 gets a radius, computed from the unit's total.
                    RacineStat = Math.Sqrt(Math.Abs(.EffectifTotal))
                    RacineStat = RacineStat / RacineMax
                    RacineStat = RacineStat * RayonMax
                    .RayonCercleEcran(1) = RacineStat
                    .RayonCercleAI(1) = .RayonCercleEcran(1) * Facteur_AI_EcranX
                End If

            End With
        Next

    End Sub

End Module
