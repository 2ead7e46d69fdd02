Imports Terrain14
Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

    'LISSAGE, INTERPOLATION, CARROYAGE

    Public Triangulateur As Triangulator
    'valeur manquante (-1E+99), aussi cote de base du maillage
    Private Const VAL1 As Double = -1.0E+99
    ''' <summary>
    ''' kNiveau 3 reuses the existing mesh and only reclassifies. kNiveau 2 rebuilds the mesh
    ''' without reading the units again. Any other value first gathers the units in C8b.
    ''' </summary>
    Public Sub C8a_LissagesLancer(TypeAffichage As String, kNiveau As Long)

        'kNiveau =1 premier lancement des lissages
        '        2 modif maillage
        '        3 seul modif classif

        Dim ErreurCopie As Boolean

        DejaEnregistreNouvelleVariable = False

        ' If neither radio button is checked, TypeLissage keeps its previous value.
        If Fform1.RadioButton6.Checked = True Then
            TypeLissage = "triangulation"
            Fform1.GroupBox2.Text = RechercheResource("T0440")
        End If
        If Fform1.RadioButton8.Checked = True Then
            TypeLissage = "AST"
            Fform1.GroupBox2.Text = RechercheResource("T0441")
        End If

        'Si c'est le premier lancement, on définit le maillage
        Select Case kNiveau
            Case 2 'Maillage modifié
            'rien
            Case 3 'calcul déjà fait
                ' The jump skips the mesh computation, so Maillage, nCellules and Born from the
                ' previous run are reused.
                GoTo C8e_debut
            Case Else 'Lancement
                'MODULE 8b - Définition des points du maillage : LissagesDefinir
                C8b_LissagesDefinir(TypeAffichage, ErreurCopie)
                If ErreurCopie = True Then
                    ClicSurBoutonCarto()
                    Exit Sub
                End If
        End Select

        Select Case TypeLissage
            Case "AST"

                'MODULE 8h - Batir carroyage : C8t_BatirCarroyage
                C8t_BatirCarroyage()

                'MODULE 8q - Lissages AST : LissagesAST
                Dim ErreurConvergence As Boolean
                ErreurConvergence = False
                C8q_LissagesAST(ErreurConvergence)
                If ErreurConvergence = True Then
                    MsgBox(RechercheResource("T0431") & vbCrLf & RechercheResource("T0442"), MsgBoxStyle.Critical, "Rennodex")
                    Exit Sub
                End If
                'Isolignes de la surface de tendance
                C8c_LissagesCalculCarroyage()
                GoTo C8e_debut

            Case "triangulation"

                Fform1.PictureBox3.Hide()
                Fform1.GroupBox2.Text = RechercheResource("T0979")

                ' Initialiser la barre de progression
                BarreInitialiser_Form1(100)

                Dim kTemp As Long

                For kTemp = 0 To 25
                    BarreMAJ_Form1(kTemp)
                    ' Each step sleeps 10 ms. The four stages (0–25, 26–60, 61–85, 86–100) add
                    ' about one second in all.
                    Threading.Thread.Sleep(10) 'Récupération pour exécuter le 'BarreMaj'  
                Next

                'MODULE 8c - Calcul du carroyage : LissagesCalculCarroyage
                C8c_LissagesCalculCarroyage()

                For kTemp = 26 To 60
                    BarreMAJ_Form1(kTemp)
                    Threading.Thread.Sleep(10) 'Récupération pour exécuter le 'BarreMaj'  
                Next

                'MODULE 8d - Définition du Maillage : LissagesDefinirMaillage
                C8d_LissagesDefinirMaillage()

                For kTemp = 61 To 85
                    BarreMAJ_Form1(kTemp)
                    Threading.Thread.Sleep(10) 'Récupération pour exécuter le 'BarreMaj'  
                Next

        End Select

C8e_debut:
        'Calculs commun à toutes les méthodes

        'MODULE 8e - Discrétisation/Classification - LissageDiscretiserZ
        If Fform1.GroupBox38.Enabled = True Then
            C8e_LissageDiscretiserZBornes()
        Else
            C8e_LissageDiscretiserZ()
        End If

        For kTemp As Long = 86 To 100
            BarreMAJ_Form1(kTemp)
            Threading.Thread.Sleep(10) 'Récupération pour exécuter le 'BarreMaj'  
        Next
        ' The region is cleared first so that a region from an earlier run does not carry over if
        ' C8i defines none.
        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False

        'MODULE 8i - Définition de la région d'habillage : LissagesRegionHabillage
        C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)

        BarreFermer_Form1()
        Fform1.PictureBox3.Show()

        ' With multiple display, the map is first drawn to a metafile and then to the requested
        ' target.
        If YaAffichageMultiple = True Then
            C8f_LissagesTracer("MetaFile", RegionHabillage, YaRegionHabillage)
        End If

        C8f_LissagesTracer(TypeAffichage, RegionHabillage, YaRegionHabillage)

        ' If neither box is checked, Panel12 keeps its current visibility.
        If YaRegionHabillage = True Then
            If Fform1.CheckBox39.Checked = True Then
                'Carte liée à la region, pas affichage opacifié
                Fform1.Panel12.Hide()
            Else
                If Fform1.CheckBox38.Checked = True Then
                    'affichage opacifié
                    Fform1.Panel12.Show()
                End If
            End If
        End If

        Select Case TypeLissage
            Case "AST"
                'MODULE 8s - Tracer les estimations et les résidus : LissagesEstimationsResidus
                If Fform1.CheckBox18.Checked = True Then
                    C8s_LissagesEstimationsResidus()
                End If
        End Select

        'MODULE 8p - Gérer les dialogues : LissagesGererDialogues
        C8p_LissagesGererDialogues()

        'D'abord la group box
        Fform1.GroupBox17.Top = Fform1.GroupBox5.Top
        ' GroupBox17 takes GroupBox6's position before GroupBox6 is moved 5 pixels below it.
        Fform1.GroupBox17.Left = Fform1.GroupBox6.Left 'patch2
        Fform1.GroupBox17.Show()
        'Puis la groupe box Onglets
        Fform1.GroupBox6.Top = Fform1.GroupBox17.Top + Fform1.GroupBox17.Height + 5

        Fform1.ToolStripMenuItem4.Enabled = True 'patch3
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        Fform1.Button1.Enabled = True

        ' DoEvents lets pending repaints run before returning.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub C8b_LissagesDefinir(TypeAffichage As String, ByRef ErreurCopie As Boolean)

        'Module 8b - Définition des points du maillage : LissagesDefinir
        'Ajusté version 2.1.1
        'Ajusté version 5.0

        'Un maillage est conçu avec :
        '- un pas en x, un pas en y
        '- un nombre de pixels de largeur, de hauteur
        '- des contours de Caroyage : x et y minimum et maximum

        ErreurCopie = False

        'Calcul des normes d'amplitude et de pas 
        '---------------------------------------

        ReDim CarteEnCercles(FondAI(CalqueCarteCercle).NumUnitesCalqueAI)

        Dim CptNbCercles As Long = 0

        With FondAI(CalqueCarteCercle)
            'Va chercher les identificateurs, les coordonnees et les valeurs des stats
            For kTemp As Long = 1 To FondAI(CalqueCarteCercle).NumUnitesCalqueAI
                With .DataCalque(kTemp)
                    ' Only units with Stat.Matched = 1 are kept.
                    If .Stat.Matched = 1 Then
                        CptNbCercles = CptNbCercles + 1
                        CarteEnCercles(CptNbCercles).IdenCercle = .Iden
                        CarteEnCercles(CptNbCercles).NomCercle = .Stat.Nom
                        CarteEnCercles(CptNbCercles).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCercles(CptNbCercles).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCercles(CptNbCercles).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCercles(CptNbCercles).CoordCercleEcran.Y = .CoordEcran(1).Y
                        CarteEnCercles(CptNbCercles).ValeurStatCercleSignee = Val(.Stat.ValeurStat(NumVarSelectCouleur))
                        ' A value equal to VAL1 means no value. Stepping the counter back lets the
                        ' next unit reuse the slot.
                        If CarteEnCercles(CptNbCercles).ValeurStatCercleSignee = VAL1 Then
                            'patch 20210815
                            CptNbCercles = CptNbCercles - 1
                        Else
                            ' The duplicate key joins the identifier and the AI X and Y coordinates. When
                            ' an entry matches an earlier one, the counter goes back by one, so
                            ' the next kept unit overwrites that slot.
                            Dim i1 As String = CarteEnCercles(CptNbCercles).IdenCercle
                            Dim i2 As String = CarteEnCercles(CptNbCercles).CoordCercleAI.X
                            Dim i3 As String = CarteEnCercles(CptNbCercles).CoordCercleAI.Y
                            Dim i4 As String = i1 & i2 & i3 'on met dans la moulinette
                            For kTemp2 As Long = 1 To CptNbCercles - 1
                                Dim j1 As String = CarteEnCercles(kTemp2).IdenCercle
                                Dim j2 As String = CarteEnCercles(kTemp2).CoordCercleAI.X
                                Dim j3 As String = CarteEnCercles(kTemp2).CoordCercleAI.Y
                                Dim j4 As String = j1 & j2 & j3
                                If i4 = j4 Then
                                    CptNbCercles = CptNbCercles - 1
                                    Exit For
                                End If
                            Next kTemp2
                        End If
                    End If
                End With 'DataCalque(kTemp)
            Next kTemp
        End With 'FondAI(CalqueCarteCercle

        ' If no unit is kept, the caller returns to the map view.
        If CptNbCercles <= 0 Then
            ErreurCopie = True
            MsgBox(RechercheResource("T0514") & Fform1.ListBox1.SelectedItem & RechercheResource("T0515") & vbCrLf & vbCrLf & RechercheResource("T0516"), MsgBoxStyle.Critical, "Rennodex")
            Exit Sub
        End If

        'patch 20200907, redim avec préserve sinon, ca fait disparaitre tous les éléments du tableau
        Dim Trier(CptNbCercles) As Double

        ' Preserve keeps the gathered entries while trimming the array to CptNbCercles. Index 0
        ' stays unused.
        ReDim Preserve CarteEnCercles(CptNbCercles)

        ' Trier holds the sort keys. Sorting from index 1 for CptNbCercles items leaves slot 0
        ' out. Afterwards CarteEnCercles(1) holds the minimum and CarteEnCercles(CptNbCercles) the
        ' maximum.
        For kTemp As Long = 1 To CptNbCercles
            Trier(kTemp) = CarteEnCercles(kTemp).ValeurStatCercleSignee
        Next kTemp

        'tri croissant
        Array.Sort(Trier, CarteEnCercles, 1, CInt(CptNbCercles))

        'Définition des amplitudes de valeur, du pas et de la normale

        Dim Max, min As Double

        Dim ValNormStr As String


        'MODULE 8b-01 : Calcul des valeurs max et min (provenant des valeurs saisies)

        'MODULE 8b-02 : Calcul des valeurs max et min :ou provenant du fichier de données
        If Fform1.TextBox4.Text <> "" And Fform1.TextBox5.Text <> "" Then
            ' Bounds typed by the user take precedence over the data range.
            Max = Val(Fform1.TextBox5.Text)
            min = Val(Fform1.TextBox4.Text)
        Else
            Max = CarteEnCercles(CptNbCercles).ValeurStatCercleSignee
            Dim savvar1 As Double
            savvar1 = Max
            Dim nomvarstat As String = NomVarStatSansType(NumVarSelectCouleur)
            ' A variable whose name contains DENSI or DICHT (any case) holds log values. Exp
            ' brings the bounds back to display scale; for example, a stored 2 shows as about
            ' 7.38906.
            Dim posvarstat As Long = InStr(1, UCase(nomvarstat), "DENSI")
            If posvarstat = 0 Then posvarstat = InStr(1, UCase(nomvarstat), "DICHT")
            If posvarstat > 0 Then
                Try
                    savvar1 = Math.Exp(savvar1)
                    ' ToString can use a comma as the decimal separator, and Val stops at the
                    ' first comma, so "7,389" would read as 7. Replacing it with a point keeps the
                    ' fraction.
                    savvar1 = Val(Replace(savvar1.ToString, ",", "."))
                Catch
                End Try
            End If
            Max = savvar1

            ' Str puts a leading space before non-negative numbers. Label28 and Label29 keep these
            ' defaults for C8e when the boxes are emptied later.
            ValNormStr = Str(Math.Round(savvar1, 5))
            If Fform1.TextBox5.Text = "" Then
                Fform1.Label28.Text = ValNormStr
                Fform1.TextBox5.Text = ValNormStr
            End If
            min = CarteEnCercles(1).ValeurStatCercleSignee
            savvar1 = min
            nomvarstat = NomVarStatSansType(NumVarSelectCouleur)
            posvarstat = InStr(1, UCase(nomvarstat), "DENSI")
            If posvarstat = 0 Then posvarstat = InStr(1, UCase(nomvarstat), "DICHT")
            If posvarstat > 0 Then
                Try
                    savvar1 = Math.Exp(savvar1)
                    savvar1 = Val(Replace(savvar1.ToString, ",", "."))
                Catch
                End Try
            End If
            min = savvar1
            ValNormStr = Str(Math.Round(savvar1, 5))
            If Fform1.TextBox4.Text = "" Then
                Fform1.Label29.Text = ValNormStr
                Fform1.TextBox4.Text = ValNormStr
            End If
        End If


        'MODULE 8b-03 : Calcul du pas

        'Calcul du pas par defaut et boites de choix
        Dim Pas As Double
        Dim PasStr As String

        Pas = Convert.ToDouble(Fform1.NumericUpDown5.Value)

        ' The displayed step is the range divided by the class count; for example, 0 to 100 with 5
        ' classes gives 20. A count of 0 gives Infinity or NaN rather than an exception.
        PasStr = Str((Math.Round(Max, 5) - Math.Round(min, 5)) / Pas)
        Fform1.TextBox3.Text = PasStr

        Application.DoEvents()
    End Sub

    Private Sub C8c_LissagesCalculCarroyage()

        'Version 5

        Dim Triangles As New Triangulator
        Dim TriangleMesh1 As TriangleMesh
        TriangleMesh1 = New TriangleMesh
        Dim PointList1 As PointList
        PointList1 = New PointList
        For kTemp As Long = 1 To UBound(CarteEnCercles) Step 1
            With CarteEnCercles(kTemp)
                Dim x As Double = .CoordCercleEcran.X
                Dim y As Double = .CoordCercleEcran.Y
                Dim Val As Double = .ValeurStatCercleSignee
                PointList1.AddVertex(x, y, Val)
            End With
        Next kTemp

        'Ajout des coordonnees du contour

        Dim NuPoint As Long = PointList1.Count

        ' Contour points are appended after the statistical points; NuPoint is the count before
        ' they are added.
        C8g_LissagesAjouterPointsContours(PointList1, NuPoint)

        Dim Classes As Object
        Classes = Fform1.NumericUpDown6.Value


        'MODULE 8d - Définition du Maillage : LissagesDefinirMaillage
        Select Case TypeLissage
            ' The trend surface keeps the cells of C8t and C8q; its isolines follow the values of
            ' their centres, triangulated.
            Case "AST"
                PointList1 = New PointList
                For kTemp As Long = 1 To nCellules
                    PointList1.AddVertex(MaillageElement(kTemp).X + MaillageElement(kTemp).Width / 2, MaillageElement(kTemp).Y + MaillageElement(kTemp).Height / 2, MaillageValeur(kTemp))
                Next kTemp
                Triangles.Initialise(PointList1)
                TriangleMesh1 = Triangles.GetTriangleMesh()

            ' For Huff, Maillage is already built. Only the cell count is taken and no contour
            ' levels are computed here.
            Case "Huff"
                nCellules = Maillage.QuadCount
                Exit Sub

            Case "triangulation"
                Triangles.Initialise(PointList1)
                TriangleMesh1 = Triangles.GetTriangleMesh()

                Dim Fusions As Long
                Fusions = CLng(Fform1.NumericUpDown7.Value)

                ' NumericUpDown7 counts the total passes, so 3 means two extra MultiPass calls. A
                ' value of 1 or less means no extra pass.
                If Fusions > 1 Then
                    For kTemp5 As Long = 2 To Fusions
                        TriangleMesh1 = TriangleMesh1.MultiPass(Nothing)
                    Next kTemp5
                End If

                'patch 20210813 ca peut planter
                Try
                    ' If the mesh cannot be built, a message is shown and End closes the whole
                    ' application.
                    Maillage = TriangleMesh1.GetSquareQuadMesh(Classes, VAL1, Fform1.ComboBox1.Text)
                Catch ex As Exception

                    MsgBox(RechercheResource("T0313") & vbCrLf & vbCrLf & RechercheResource("T0033"), MsgBoxStyle.Critical, "Rennodex")
                    End
                End Try

                nCellules = Maillage.QuadCount

                TexteMethode = ""
                TexteMethode = RechercheResource("T0276") & vbCrLf
                TexteMethode = TexteMethode & RechercheResource("T0229") & Str(Fusions)

            ' Any other method leaves Maillage and nCellules unchanged.
            Case Else
                Exit Sub

        End Select

        'Calcul des isolignes

        Dim savvar1 As Double, savvar2 As Double

        Dim i1 As Double

        'MODULE 8b-02 : Calcul des valeurs max et min 
        savvar1 = Val(Fform1.TextBox4.Text)
        savvar2 = Val(Fform1.TextBox5.Text)

        Dim nomvarstat As String = NomVarStatSansType(NumVarSelectCouleur)

        Dim posvarstat As Long = InStr(1, UCase(nomvarstat), "DENSI")
        If posvarstat = 0 Then posvarstat = InStr(1, UCase(nomvarstat), "DICHT")

        ' For density variables the text boxes hold display-scale bounds, so Log returns them to
        ' the scale of the mesh values. Bounds of zero or below are left unlogged.
        If posvarstat > 0 Then
            If savvar1 > 0 Then savvar1 = Math.Log(savvar1)
            If savvar2 > 0 Then savvar2 = Math.Log(savvar2)
        End If


        'MODULE 8b-03 : Calcul du pas
        Dim Pas As Double
        Pas = (savvar2 - savvar1) / Convert.ToDouble(Fform1.NumericUpDown5.Value)

        Dim MonBornage As Collection = Nothing

        ' Any failure here leaves MonBornage as Nothing. The sub then empties ListArrayX/Y and
        ' exits, so no contour points of the earlier run are drawn.
        Try
            MonBornage = TriangleMesh1.InterpolateCurveLevel(Pas, savvar1, 1, Terrain14.TriangleMesh.clCurveMode.swConvex)
        Catch
        End Try

        If IsNothing(MonBornage) = True Then
            ListArrayX.Clear()
            ListArrayY.Clear()
            Exit Sub
        End If

        Dim Nb_Bornes As Long = MonBornage.Count

        ' Born gets 51 slots pre-filled with VAL1, so the first elevation always differs from
        ' Born(0). At most 50 distinct levels fit.
        ReDim Born(50)


        For kTemp As Long = 0 To 50
            Born(kTemp) = VAL1
        Next kTemp

        Dim NbIso As Long = 0

        For kTemp As Long = 1 To Nb_Bornes
            i1 = MonBornage.Item(kTemp).Elevation
            ' Only consecutive equal elevations are merged; for example, 1, 1, 2, 1 gives 1, 2, 1.
            If Born(NbIso) <> i1 Then
                NbIso = NbIso + 1
                Born(NbIso) = i1
            End If
        Next kTemp

        ReDim Preserve Born(NbIso)

        'Calcul des points intermédiaires pour les elevation dans les images

        Dim DistAcceptable As Double = 0.1

        ListArrayX.Clear()
        ListArrayY.Clear()

        ' The loop runs over every curve (Nb_Bornes), not over the distinct levels (NbIso).
        For kTemp As Integer = 1 To Nb_Bornes
            NiveauxPointsIntermediaires(kTemp, MonBornage, ListArrayX, ListArrayY, DistAcceptable)
        Next kTemp

    End Sub

    ''' <summary>
    ''' Panel18 goes with triangulation and Panel21 with AST.
    ''' </summary>
    Public Sub C8p_LissagesGererDialogues()

        If Fform1.RadioButton6.Checked = True Then
            Fform1.Panel18.Left = 5
            Fform1.Panel18.Show()
            Fform1.Panel21.Hide()
        End If
        If Fform1.RadioButton8.Checked = True Then
            Fform1.Panel21.Show()
            Fform1.Panel18.Hide()
        End If
        Application.DoEvents()
    End Sub
    Private Sub C8e_LissageDiscretiserZ()

        'MODULE 8c - Calcul du Maillage : LissageDiscretiserZ
        'Ajusté version 5.0

        'Classification en tranche en serie - Definition des bornes



        'Lissages - 8c Definition des classes - Rennodex 5.0
        Dim NiveauxPoids(20) As Long

        ' Cells are indexed 1 to nCellules.
        ReDim MaillageElementClasse(nCellules)

        Dim NbreDeTranche As Integer = Convert.ToInt32(Fform1.NumericUpDown5.Value)

        ReDim Born(NbreDeTranche)

        Dim bMin1 As String = Fform1.TextBox4.Text

        ' An empty minimum takes the default that C8b left in Label29.
        Select Case bMin1
            Case Nothing, ""
                'Patch 20240409
                Fform1.TextBox4.Text = Fform1.Label29.Text
                bMin1 = Fform1.Label29.Text
                'Patch 20240409

        End Select

        Dim bMin As Double = Val(Fform1.TextBox4.Text)

        Dim bMax As String = Fform1.TextBox5.Text
        Dim bPas As String = Fform1.TextBox3.Text

        'Calcul des 3 valeurs si 2 d'entre elles sont vides

        Select Case bPas
            ' If the step is empty it is derived from the maximum, which falls back to Label28.
            ' For example, min 0, max 100 and 5 classes give " 20".
            Case Nothing, ""
                Select Case bMax
                    Case Nothing, ""
                        'Patch 20240409
                        Fform1.TextBox5.Text = Fform1.Label28.Text
                        bMax = Fform1.TextBox5.Text
                        Fform1.TextBox3.Text = Str((Val(bMax) - Val(bMin1)) / NbreDeTranche)
                        'Patch 20240409

                    Case Else
                        Fform1.TextBox3.Text = Str((Val(bMax) - Val(bMin1)) / NbreDeTranche)

                End Select
        End Select

        'MODULE 8c-02 : Calcul de la valeur de borne Max
        'Calcul et affichage de la valeur de borne maximale

        bMax = Fform1.TextBox5.Text
        bPas = Fform1.TextBox3.Text

        ' If only the maximum is empty, it becomes min + step × number of classes.
        Select Case bMax
            Case Nothing, ""
                Fform1.TextBox5.Text = Str(Val(bMin1) + (Val(bPas) * NbreDeTranche))
        End Select

        'Patch 20240409

        bMin = Val(Fform1.TextBox4.Text)
        Dim bMax2 As Double = Val(Fform1.TextBox5.Text)
        Dim bPas2 As Double = Val(Fform1.TextBox3.Text)
        Born(0) = bMin

        'Attention le datapresentation de la classe (boites de choix) a trois functions
        '1- Produire bPas2 à partir de bmin et bmax (dans une type de lissage
        '2- Produire bmax à partir de bmin et bpas2 (comme ici)
        '3 - Produire bmin à partir de bmax et bpas2(non déveoppé)       

        For kTemp As Long = 1 To NbreDeTranche
            ' The bounds are equal steps from the minimum; for example, min 0 and step 20 with 5
            ' classes give 0, 20, 40, 60, 80, 100.
            Born(kTemp) = Born(kTemp - 1) + bPas2
        Next kTemp

        'Pour les sequentielles (logarithme) on recalcule

        Dim nomvarstat As String = NomVarStatSansType(NumVarSelectCouleur)

        Dim posvarstat As Long = InStr(1, UCase(nomvarstat), "DENSI")
        If posvarstat = 0 Then posvarstat = InStr(1, UCase(nomvarstat), "DICHT")

        ' For density variables the bounds are rebuilt in log space. Each class keeps the same
        ' width in log units; for example, logged bounds 0 and 4 with 4 classes give 0, 1, 2, 3,
        ' 4.
        If posvarstat > 0 Then
            If bMin > 0 Then bMin = Math.Log(bMin)
            If bMax2 > 0 Then bMax2 = Math.Log(bMax2)
            bPas2 = (bMax2 - bMin) / Convert.ToDouble(Fform1.NumericUpDown5.Value)
            Born(0) = bMin
            For kTemp As Long = 1 To NbreDeTranche
                Dim NBVT4 As Double = Born(kTemp - 1) + bPas2
                Born(kTemp) = NBVT4
            Next kTemp
        End If
        For kTemp As Long = 1 To nCellules

            Dim v1 As Double = MaillageValeur(kTemp)

            Dim ClasseTemp As Long = -1

            ' A value above the top bound falls in the last class and one below Born(0) in class
            ' 1. Otherwise the first k with v1 <= Born(k) is taken, so v1 = Born(0) also gets
            ' class 1.
            Select Case v1
                Case Is > Born(NbreDeTranche)
                    ClasseTemp = NbreDeTranche
                Case Is < Born(0)
                    ClasseTemp = 1
                Case Else
                    For kTemp3 As Long = 1 To NbreDeTranche
                        If v1 <= Born(kTemp3) Then
                            ClasseTemp = kTemp3
                            Exit For
                        End If
                    Next kTemp3
            End Select

            MaillageElementClasse(kTemp) = ClasseTemp

            ' NiveauxPoids counts cells per class.
            NiveauxPoids(ClasseTemp) = NiveauxPoids(ClasseTemp) + 1

        Next kTemp

    End Sub

End Module
