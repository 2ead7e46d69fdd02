' Turns point values on the map into a colored grid of cells and draws it with a class legend.
' C8a_LissagesLancer handles triangulation, kriging and trend surfaces. It fills CarteEnCercles
' from the matched units of the circle layer, builds cells either from a Terrain5 quad mesh or
' from a plain grid, assigns each cell a class against the bound array Born, then paints it.
' C9a_HuffLancer reuses the same grid and tracer, but each cell holds the largest attraction share
' among the points; it uses twenty fixed bounds and can trace pairwise influence limits into the
' flat array Limites. Every step reads and writes module-level state (nCellules, MaillageElement,
' MaillageValeur, MaillageElementClasse, Born, TexteMethode, the form Fform1), so the order
' points, cells, values, classes, mask region, drawing must be kept.
Option Explicit On
Imports Terrain5
Module TraceLissageEtHuff

    ''' <summary>
    ''' Runs one smoothing pass for the method chosen by radio buttons 6, 7 or 8. kNiveau 2 and 3
    ''' skip C8b_LissagesDefinir, so they reuse the points already in CarteEnCercles and the range
    ''' text boxes. kNiveau 3 also skips rebuilding the mesh and only reclassifies the current
    ''' MaillageValeur against new bounds. TypeAffichage is passed down to C8f_LissagesTracer, where
    ''' "MetaFile" sends the drawing to a file and "Ecran" to the screen.
    ''' </summary>
    Public Sub C8a_LissagesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        'MODULE DE LANCEMENT DE L'ALGORYTHME SUR LES CAROYAGES

        Dim ErreurCopie As Boolean = False

        ' Clearing this flag lets C8s_LissagesEstimationsResidus add the residual variable once
        ' more during this pass; it sets the flag again after it has added it.
        DejaEnregistreNouvelleVariable = False
        ' The three radio tests are independent. If none is checked, TypeLissage keeps whatever
        ' value an earlier pass left, and the Select statements below follow that value.
        If Fform1.RadioButton6.Checked Then
            TypeLissage = "triangulation"
            Fform1.GroupBox2.Text = RechercheResource("R388") 'Lissages par triangulation
        End If
        If Fform1.RadioButton7.Checked Then
            TypeLissage = "krigeage"
            Fform1.GroupBox2.Text = RechercheResource("R389") 'Lissages par krigeage
        End If
        If Fform1.RadioButton8.Checked Then
            TypeLissage = "AST"
            Fform1.GroupBox2.Text = RechercheResource("R390") 'Surface de tendance
        End If
        ' Only kNiveau values other than 2 and 3 reload the points. The mesh step below runs for
        ' every value except 3.
        Select Case kNiveau
            Case 2
                'Calcule le carroyage et la maille en fonction des options par défaut
            Case 3
                'Discrétise seulement les valeurs du carroyage existant
            Case Else
                ' ErreurCopie comes back True when no unit has a usable, non-duplicate value. The
                ' map is then redrawn through ClicSurBoutonCarto, and nothing else in this pass
                ' runs.
                C8b_LissagesDefinir(TypeAffichage, ErreurCopie)
                If ErreurCopie = True Then
                    Call TraceCarte.ClicSurBoutonCarto()
                    Exit Sub
                End If
        End Select

        If kNiveau <> 3 Then
            ' AST needs the regular grid from C8t_BatirCarroyage before C8q_LissagesAST, which
            ' reads MaillageElement(1) for the cell size and writes MaillageValeur cell by cell.
            ' Triangulation and kriging get a quad mesh from C8c_LissagesCalculCarroyage, which
            ' C8d_LissagesDefinirMaillage turns into rectangles. A TypeLissage value outside these
            ' three builds nothing new.
            Select Case TypeLissage
                Case "AST"
                    C8t_BatirCarroyage()
                    Dim ErreurAST As Boolean = False
                    C8q_LissagesAST(ErreurAST)
                    ' On a trend-surface failure the method returns before classing and drawing,
                    ' so the menus and the button below keep their earlier enabled state.
                    If ErreurAST = True Then
                        MsgBox(RechercheResource("R379") & vbCrLf & RechercheResource("R391"), vbCritical)
                        Exit Sub
                    End If
                Case "triangulation", "krigeage"
                    C8c_LissagesCalculCarroyage()
                    C8d_LissagesDefinirMaillage()
                Case Else
            End Select
        End If

        ' Both discretisation routines fill MaillageElementClasse from MaillageValeur and Born.
        ' The hand-entered variant also builds the mask region, draws and sets up the dialogs by
        ' itself before returning here, after which the steps below draw once more with the same
        ' classes.
        If Fform1.GroupBox38.Enabled Then
            'Les Bornes de discrétisation sont définies à la main par l'utilisateur
            C8e_LissageDiscretiserZBornes()
        Else
            'Les Bornes de discrétisation sont automatiques
            Call C8e_LissageDiscretiserZ()
        End If

        ' The region is emptied before C8i_LissagesRegionHabillage unions layer polygons into it,
        ' so shapes from a previous pass do not stay in the mask.
        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False
        C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)
        ' With a multiple display the grid is drawn first into the metafile target and then again
        ' into the requested target, each call rebuilding its own brushes.
        If YaAffichageMultiple Then
            C8f_LissagesTracer("MetaFile", RegionHabillage, YaRegionHabillage)
        End If
        Call C8f_LissagesTracer(TypeAffichage, RegionHabillage, YaRegionHabillage)

        Fform1.Panel12.Hide()
        ' Residuals exist only for the trend surface, and only when CheckBox18 asks for them. The
        ' other methods give CarteEnCercles no estimate to compare with.
        Select Case TypeLissage
            Case "AST"
                If Fform1.CheckBox18.Checked Then
                    C8s_LissagesEstimationsResidus()
                End If
            Case Else
        End Select

        ' GroupBox17 is placed at GroupBox5's top and GroupBox6's left, so it takes the place of
        ' the parameter area once a map exists.
        C8p_LissagesGererDialogues()
        Fform1.GroupBox17.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox17.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox17.Show()

        ' These menu items and Button1 are enabled only at the end of a complete pass. The early
        ' exits above leave them as they were.
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.Button1.Enabled = True

    End Sub

    ''' <summary>
    ''' CarteEnCercles receives one entry per usable point, in screen and AI coordinates, sorted by
    ''' value. The min and max text boxes are filled from the data when the user left them empty,
    ''' and TextBox3 receives the class width. ErreurCopie is the only result the caller checks.
    ''' </summary>
    Private Sub C8b_LissagesDefinir(ByVal TypeAffichage As String, ByRef ErreurCopie As Boolean)
        'Définit la taille du tableau, les couleurs de discrétisation,
        'Copie dans le tableau CarteEnCercles les cercles AI et leurs valeurs
        'Vérifie que l'on a bien au moins 1 élément

        Dim T As Long, TT As Long, i As Long, nCercle As Long
        Dim IdenCercleT As String, XT As String, YT As String, DoublonT As String
        Dim IdenCercleTT As String, XTT As String, YTT As String, DoublonTT As String
        Dim TriValeur() As Double
        Dim ValVMax, ValVMin As Double, XEtiquette As Double
        Dim FormatVValeur As String
        Dim PositionNom As Long
        Dim ValeurRegroupement, ValVMin2 As String
        Dim ValeurFenetre As Double

        ErreurCopie = False
        ' The array is sized for every unit of the circle layer and used from index 1. It is
        ' trimmed to the kept count after the scan.
        Dim nCalques As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim CarteEnCercles(nCalques)
        nCercle = 0
        With FondAI(CalqueCarteCercle)
            For T = 1 To nCalques
                With .DataCalque(T)
                    ' Only units whose statistics matched a data row take part. Other units of the
                    ' layer are ignored.
                    If .Stat.Matched = 1 Then
                        nCercle = nCercle + 1
                        CarteEnCercles(nCercle).IdenCercle = .Iden
                        CarteEnCercles(nCercle).NomCercle = .Stat.Nom
                        CarteEnCercles(nCercle).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCercles(nCercle).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCercles(nCercle).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCercles(nCercle).CoordCercleEcran.Y = .CoordEcran(1).Y
                        ' Val reads the leading number of the text and gives 0 for text with no
                        ' number. Such values are therefore kept as 0, not dropped.
                        CarteEnCercles(nCercle).ValeurStatCercleSignee = Val(.Stat.ValeurStat(NumVarSelectCouleur))
                        ' The entry is written first and then dropped by stepping nCercle back, so
                        ' the next accepted unit overwrites the same slot. The value -1.0E+99 is
                        ' the one this module also writes into empty grid cells.
                        If CarteEnCercles(nCercle).ValeurStatCercleSignee = -1.0E+99 Then
                            nCercle = nCercle - 1
                        Else 'Chercher les points redondants
                            IdenCercleT = CarteEnCercles(nCercle).IdenCercle
                            XT = CarteEnCercles(nCercle).CoordCercleAI.X
                            YT = CarteEnCercles(nCercle).CoordCercleAI.Y
                            ' The duplicate key joins the identifier and both AI coordinates as
                            ' text. For example, identifier "A" at X 10 and Y 5 gives "A105". The
                            ' first unit with a given key is kept and later ones are dropped.
                            DoublonT = IdenCercleT & XT & YT
                            ' Each new point is compared with every point already kept, so the
                            ' scan grows with the square of the point count.
                            For TT = 1 To nCercle - 1
                                IdenCercleTT = CarteEnCercles(TT).IdenCercle
                                XTT = CarteEnCercles(TT).CoordCercleAI.X
                                YTT = CarteEnCercles(TT).CoordCercleAI.Y
                                DoublonTT = IdenCercleTT & XTT & YTT
                                If DoublonT = DoublonTT Then
                                    nCercle = nCercle - 1
                                    Exit For
                                End If
                            Next

                        End If
                    End If
                End With
            Next
        End With
        ' With no usable point the message names the variable selected in ListBox1. C8a then stops
        ' because ErreurCopie is set.
        If nCercle <= 0 Then
            ErreurCopie = True
            MsgBox(RechercheResource("R472") + Fform1.ListBox1.SelectedItem + RechercheResource("R473") + vbCrLf + vbCrLf & RechercheResource("R474"), vbCritical)
            Exit Sub
        End If
        ' TriValeur is sized nCercle + 1, so sorting from index 1 over nCercle items stays inside
        ' both arrays and leaves slot 0 alone.
        ReDim TriValeur(nCercle)
        ReDim Preserve CarteEnCercles(nCercle)
        For i = 1 To nCercle
            TriValeur(i) = CarteEnCercles(i).ValeurStatCercleSignee
        Next
        ' Array.Sort with a key array reorders CarteEnCercles by value. Afterwards element 1 holds
        ' the smallest value and element nCercle the largest, and the default min and max below
        ' rely on this.
        Call Array.Sort(TriValeur, CarteEnCercles, 1, nCercle)

        ' When both range boxes hold text, the user's range is taken as typed. Otherwise both ends
        ' are derived from the sorted data, and each box is filled only if it was empty.
        If Fform1.TextBox4.Text <> "" And Fform1.TextBox5.Text <> "" Then
            ValVMax = Val(Fform1.TextBox5.Text)
            ValVMin = Val(Fform1.TextBox4.Text)
        Else
            ValVMax = CarteEnCercles(nCercle).ValeurStatCercleSignee
            XEtiquette = ValVMax
            FormatVValeur = NomVarStatSansType(NumVarSelectCouleur)
            ' A variable whose name contains DENSI or DICHT, in any case, is treated as stored in
            ' logarithms, so the shown bounds are put back on the natural scale with Exp. For
            ' example, a stored 2.0 is shown as 7.38906.
            PositionNom = InStr(1, UCase(FormatVValeur), "DENSI")
            If PositionNom = 0 Then
                PositionNom = InStr(1, UCase(FormatVValeur), "DICHT")
            End If
            If PositionNom > 0 Then
                '..Il s'agit d'une variable Log(densité)
                Try
                    XEtiquette = Math.Exp(XEtiquette)
                    ' Val only reads a dot as decimal separator. Under a culture that writes
                    ' "7,389", ToString would make Val return 7, so the comma is replaced first.
                    XEtiquette = Val(Replace(XEtiquette.ToString, ",", "."))
                Catch

                End Try
            End If
            ValVMax = XEtiquette
            ' Str puts a leading space before positive numbers, and the value is rounded to five
            ' decimals before it is shown.
            ValeurRegroupement = Str(Math.Round(XEtiquette, 5))
            ' Label28 keeps the data maximum even when the user later edits TextBox5.
            ' C8e_LissageDiscretiserZ uses Label28 to refill an emptied box.
            If Fform1.TextBox5.Text = "" Then
                Fform1.Label28.Text = ValeurRegroupement
                Fform1.TextBox5.Text = ValeurRegroupement
            End If
            ValVMin = CarteEnCercles(1).ValeurStatCercleSignee
            XEtiquette = ValVMin
            FormatVValeur = NomVarStatSansType(NumVarSelectCouleur)
            PositionNom = InStr(1, UCase(FormatVValeur), "DENSI")
            If PositionNom = 0 Then
                PositionNom = InStr(1, UCase(FormatVValeur), "DICHT")
            End If
            If PositionNom > 0 Then
                '..Il s'agit d'une variable Log(densité)
                Try
                    XEtiquette = Math.Exp(XEtiquette)
                    XEtiquette = Val(Replace(XEtiquette.ToString, ",", "."))
                Catch

                End Try
            End If
            ValVMin = XEtiquette
            ValVMin2 = Str(Math.Round(XEtiquette, 5))
            If Fform1.TextBox4.Text = "" Then
                Fform1.Label29.Text = ValVMin2
                Fform1.TextBox4.Text = ValVMin2
            End If
        End If
        ' The class count comes from NumericUpDown5, the same control that C8e_LissageDiscretiserZ
        ' uses to build Born.
        ValeurFenetre = Convert.ToDouble(Fform1.NumericUpDown5.Value)

        ' Class width is (max - min) divided by the class count, each end rounded to five decimals
        ' first. For example, min 0, max 100 and 5 classes give " 20". For density variables both
        ' ends are already on the Exp scale here.
        ValeurRegroupement = Str((Math.Round(ValVMax, 5) - Math.Round(ValVMin, 5)) / ValeurFenetre)
        Fform1.TextBox3.Text = ValeurRegroupement

    End Sub

    ''' <summary>
    ''' Feeds every point of CarteEnCercles, by screen position and value, into a Terrain5 point
    ''' list, with optional border points. It then builds either a kriging quad mesh or a
    ''' triangulated mesh resampled into squares. The result is left in the module-level Maillage
    ''' and nCellules, and the method text for the legend in TexteMethode.
    ''' </summary>
    Private Sub C8c_LissagesCalculCarroyage()

        'Classe les données dans le triangulateur Terrain 5.dll
        '1. Calcule les mailles carrées du carroyage
        '2. Classe les données dans les cases

        Dim i As Long
        Dim xx, yy, zz As Double
        Dim nPoints As Long
        Dim NbrePassages As Long

        Dim Triangulateur As New Triangulator
        With Triangulateur
            .RegisterDLL("TERRAIN5_LICENCE_KEY")
        End With
        Dim MailleTriangles As New TriangleMesh
        Dim ListePoints As New PointList

        ' Screen coordinates are used, so the mesh comes out in pixels, the same space as the
        ' rectangles drawn later and as the screen extent tested in C8d_LissagesDefinirMaillage.
        For i = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                xx = .CoordCercleEcran.X
                yy = .CoordCercleEcran.Y
                zz = .ValeurStatCercleSignee
            End With

            'Restitue le point dans la classe courante dans le triangulateur
            ListePoints.AddVertex(xx, yy, zz, 0.0#)
        Next

        'Ajoute au besoin les points contours
        nPoints = ListePoints.Count
        ' nPoints goes in as the count of measured points and comes back including any border
        ' points added.
        Call c8g_LissagesAjouterPointsContours(ListePoints, nPoints)

        'Lissage par Krigeage, AST ou triangulation
        Dim ordre As Object = Fform1.NumericUpDown6.Value
        Dim Covariance As Object = 4
        Select Case TypeLissage

            Case "krigeage", "AST", "Huff" ' Sélection du variogramme KRIGING
                Dim Vario As String = Fform1.ComboBox1.Text
                ' The combo text is compared with localized resource strings. Any other text falls
                ' back to the exponential model (4), and Vario is rewritten so that the legend
                ' names the model actually used.
                Select Case Vario
                    Case RechercheResource("R392") : Covariance = 1 'Sphérique
                    Case RechercheResource("R468") : Covariance = 2 'Gaussienne
                    Case RechercheResource("R393") : Covariance = 3 'Exponentielle bornée
                    Case RechercheResource("R394") : Covariance = 4 'Exponentielle
                    Case Else
                        Vario = RechercheResource("R394")
                        Covariance = 4
                End Select
                Dim idx, p1 As Object
                idx = 0
                ListePoints.KrigeSet(idx, Covariance) 'Type de variogrammes

                ' p1 is the variogram parameter sent just below. Only the exponential model takes
                ' it from NumericUpDown8, and the others send 1. TexteMethode is written here
                ' because kriging returns before the text built at the end of the method.
                Select Case CInt(Covariance)
                    Case 1, 2
                        p1 = 1
                        TexteMethode = ""
                        TexteMethode = RechercheResource("R208") & " " & LCase(Vario)

                    Case 4
                        'Paramètre du variogramme exponentiel
                        p1 = Fform1.NumericUpDown8.Value
                        TexteMethode = RechercheResource("R208") & " " & LCase(Vario) & vbCrLf
                        TexteMethode &= RechercheResource("R395") & Str(p1) 'Seuillage de L
                    Case Else
                        p1 = 1
                        TexteMethode = RechercheResource("R208") & " " & LCase(Vario)
                End Select

                'Envoi du paramètre du variogramme
                Dim kcL As Object = 124
                ListePoints.KrigeSet(kcL, p1)

                'Envoi du nombre de lags
                Dim kcLagsCount As Object = 132
                ListePoints.KrigeSet(kcLagsCount, ordre)

                'Envoi du nombre de pas
                Dim kcStepCount As Object = 133
                ListePoints.KrigeSet(kcStepCount, ordre)

                '..Calcule la fenêtre de recherche
                Dim p3, p4, v2 As Object
                ' With CheckBox30 checked, a setting is sent and one value is read back. If that
                ' value equals p4, the method returns before any kriging, and Maillage and
                ' nCellules keep what an earlier run left.
                If Fform1.CheckBox30.Checked Then
                    p3 = -1
                    ListePoints.KrigeSet(p3, -150)
                    p3 = -3
                    p4 = -4
                    v2 = 0
                    ListePoints.KrigeGet(p3, v2)
                    If v2 = p4 Then
                        Exit Sub
                    End If
                End If

                ' If GetKriging throws, the user sees a message and End stops the whole
                ' application, not only this pass.
                Try
                    '..Calcule le modèle précis du krigeage
                    Maillage = ListePoints.GetKriging
                Catch Err As Exception
                    MsgBox(RechercheResource("R253") & vbCrLf & vbCrLf & RechercheResource("R007"), vbCritical)
                    End
                End Try
                ' Kriging returns here, so GetSquareQuadMesh and the triangulation text below are
                ' not used for it.
                nCellules = Maillage.QuadCount
                Exit Sub

            Case "triangulation"
                ' The triangulator is built from the same point list, border points included.
                Call Triangulateur.Initialise(ListePoints, Nothing)
                MailleTriangles = Triangulateur.GetTriangleMesh

                ' The first mesh counts as one pass, so a value N gives N - 1 extra MultiPass
                ' calls, each on the previous result. For example, 3 gives two calls, and 1 or
                ' less keeps the first mesh.
                NbrePassages = Convert.ToInt64(Fform1.NumericUpDown7.Value)

                If NbrePassages > 1 Then
                    For i = 2 To NbrePassages
                        MailleTriangles = MailleTriangles.MultiPass(Nothing, 0.0#, 0)
                    Next
                End If

            ' A method other than kriging or triangulation returns without touching Maillage or
            ' nCellules.
            Case Else
                Exit Sub

        End Select

        'Maillage en sortie du triangulateur
        Try
            ' ordre, the value of NumericUpDown6, sets the resolution of the square mesh, the same
            ' number sent above as the count of lags and steps for kriging. Cells with no data
            ' receive -1.0E+99.
            Maillage = MailleTriangles.GetSquareQuadMesh(ordre, -1.0E+99)
        Catch Err As Exception
            MsgBox(RechercheResource("R253") & vbCrLf & vbCrLf & RechercheResource("R007"), vbCritical)
            End
        End Try
        nCellules = Maillage.QuadCount

        ' The legend text gives the triangulation label and the number of passes. Str adds a
        ' leading space, for example " 3".
        TexteMethode = ""
        '..Calcule TexteMéthode global (avant de créer une légende séparée pour la surface)
        '..Affiche dans la légende
        TexteMethode = RechercheResource("R207") & vbCrLf
        TexteMethode &= RechercheResource("R156") & Str(NbrePassages)

    End Sub
    ''' <summary>
    ''' Shows the parameter panel that matches the chosen method and moves it to where Panel17 sits:
    ''' Panel18 for triangulation, Panel17 for kriging and Panel21 for the trend surface. The three
    ''' tests are independent, so with no button checked the panels are left as they are.
    ''' </summary>
    Public Sub C8p_LissagesGererDialogues()
        If Fform1.RadioButton6.Checked Then
            Fform1.Panel18.Top = Fform1.Panel17.Top
            Fform1.Panel18.Left = Fform1.Panel17.Left
            Fform1.Panel17.Hide()
            Fform1.Panel18.Show()
            Fform1.Panel21.Hide()
        End If
        If Fform1.RadioButton7.Checked Then
            Fform1.Panel18.Top = Fform1.Panel17.Top
            Fform1.Panel18.Left = Fform1.Panel17.Left
            Fform1.Panel17.Show()
            Fform1.Panel18.Hide()
            Fform1.Panel21.Hide()
        End If
        If Fform1.RadioButton8.Checked Then
            Fform1.Panel21.Top = Fform1.Panel17.Top
            Fform1.Panel21.Left = Fform1.Panel17.Left
            Fform1.Panel17.Hide()
            Fform1.Panel18.Hide()
            Fform1.Panel21.Show()
        End If

    End Sub

    ''' <summary>
    ''' Builds Nombre + 1 equally spaced bounds in Born from the min, max and width boxes, refilling
    ''' empty boxes from the labels set by C8b_LissagesDefinir. It then writes a class from 1 to
    ''' Nombre for each cell into MaillageElementClasse. It must run after the cells and
    ''' MaillageValeur exist, because it sizes its output with nCellules.
    ''' </summary>
    Private Sub C8e_LissageDiscretiserZ()
        'Définit les bornes de discrétisation à partir
        'des saisies dans la fenêtre de dialogue

        'Attribue une classe de discrétisation à chaque maille du carroyage
        Dim Nombre As Integer
        Dim ValVMax As String
        Dim ValVMin As Double, ValVMax2 As Double
        Dim i As Long
        Dim Taille_Classe As Double
        Dim ValeurRegroupement As String
        Dim TailleTexte As String
        Dim FormatVValeur As String
        Dim PositionNom, position As Long
        Dim Duree1 As Long
        Dim Detail(20) As Long
        Dim ValeurLissage, ValVMax3 As Double
        Dim classe As Long

        ReDim MaillageElementClasse(nCellules)
        ' Nombre gives both the number of classes and the highest index of Born, which runs from 0
        ' to Nombre.
        Nombre = Convert.ToInt32(Fform1.NumericUpDown5.Value)
        ReDim Born(Nombre)

        ValeurRegroupement = Fform1.TextBox4.Text
        ' An empty min box is refilled from Label29, the data minimum written by
        ' C8b_LissagesDefinir.
        Select Case ValeurRegroupement
            Case Nothing, ""
                Fform1.TextBox4.Text = Fform1.Label29.Text
                ValeurRegroupement = Fform1.Label29.Text
        End Select
        ValVMin = Val(Fform1.TextBox4.Text)

        ValVMax = Fform1.TextBox5.Text
        TailleTexte = Fform1.TextBox3.Text
        ' The width is recomputed only when its box is empty. If the max box is empty too, it is
        ' first refilled from Label28. For example, min 10, max 50 and 4 classes give a width of "
        ' 10".
        Select Case TailleTexte
            Case Nothing, ""
                Select Case ValVMax
                    Case Nothing, ""
                        Fform1.TextBox5.Text = Fform1.Label28.Text
                        ValVMax = Fform1.TextBox5.Text
                        Fform1.TextBox3.Text = Str((Val(ValVMax) - Val(ValeurRegroupement)) / Nombre)
                    Case Else
                        Fform1.TextBox3.Text = Str((Val(ValVMax) - Val(ValeurRegroupement)) / Nombre)
                End Select
        End Select

        ValVMax = Fform1.TextBox5.Text
        TailleTexte = Fform1.TextBox3.Text
        ' When the width was typed but the max box is empty, max becomes min + width × Nombre. For
        ' example, min 10, width 5 and 4 classes give " 30".
        Select Case ValVMax
            Case Nothing, ""
                Fform1.TextBox5.Text = Str(Val(ValeurRegroupement) + Val(TailleTexte) * Nombre)
        End Select

        ValVMin = Val(Fform1.TextBox4.Text)
        ValVMax2 = Val(Fform1.TextBox5.Text)
        Taille_Classe = Val(Fform1.TextBox3.Text)

        ' Bounds are built by repeated addition from the min, so the top bound follows the width
        ' box, not the max box. With min 0, width 20 and 4 classes, Born is 0, 20, 40, 60, 80 even
        ' if the max box reads 100.
        Born(0) = ValVMin
        For i = 1 To Nombre
            Born(i) = Born(i - 1) + Taille_Classe
        Next

        '..Préparation des variables de calcul d'effectifs
        FormatVValeur = NomVarStatSansType(NumVarSelectCouleur)

        PositionNom = InStr(1, UCase(FormatVValeur), "DENSI")
        If PositionNom = 0 Then
            PositionNom = InStr(1, UCase(FormatVValeur), "DICHT")
        End If
        Duree1 = PositionNom

        '..Traitement des variables de densité
        If Duree1 > 0 Then
            ' For density variables the typed ends are on the natural scale, while MaillageValeur
            ' holds logarithms. Positive ends are logged, non-positive ends are used unchanged,
            ' and the width is recomputed from the logged ends, so the width box has no effect.
            ' For example, 1 to 100 in 2 classes gives bounds 0, 2.3026 and 4.6052.
            If ValVMin > 0 Then ValVMin = Math.Log(ValVMin)
            If ValVMax2 > 0 Then ValVMax2 = Math.Log(ValVMax2)
            Taille_Classe = (ValVMax2 - ValVMin) / Convert.ToDouble(Fform1.NumericUpDown5.Value)
            Born(0) = ValVMin
            For i = 1 To Nombre
                ValVMax3 = Born(i - 1) + Taille_Classe
                Born(i) = ValVMax3
            Next
        End If

        ' Above the top bound a cell takes the last class, below Born(0) it takes class 1, and
        ' otherwise it takes the first class whose upper bound reaches it. With bounds 0, 10, 20:
        ' 10 gives class 1, 10.5 gives 2, 25 gives 2 and -3 gives 1. A cell holding -1.0E+99 lands
        ' in class 1.
        For i = 1 To nCellules
            ValeurLissage = MaillageValeur(i)
            classe = -1
            If ValeurLissage > Born(Nombre) Then
                '..Valeur trop grande
                classe = Nombre
            ElseIf ValeurLissage < Born(0) Then
                '..Valeur trop petite
                classe = 1
            Else
                For position = 1 To Nombre
                    If ValeurLissage <= Born(position) Then
                        classe = position
                        Exit For
                    End If
                Next
            End If
            MaillageElementClasse(i) = classe
            Detail(classe) = Detail(classe) + 1
        Next

    End Sub
    ''' <summary>
    ''' Turns the Terrain5 quads into screen rectangles in MaillageElement and their map-unit
    ''' corners in MaillageElementPost. Each cell's value is the mean of its four corner heights.
    ''' Quads not lying wholly inside the drawn extent are dropped and the rest are packed from
    ''' index 1, so nCellules ends as the kept count.
    ''' </summary>
    Private Sub C8d_LissagesDefinirMaillage()

        ' The four arrays are sized for every quad before filtering. Slots beyond the final
        ' nCellules stay at default values and are never read by the loops that stop at nCellules.
        ReDim MaillageElement(nCellules)
        ReDim MaillageElementDoitTracer(nCellules)
        ReDim MaillageElementPost(nCellules)
        ReDim MaillageValeur(nCellules)

        Dim x0, y0, z0, x1, y1, z1, x2, y2, z2, x3, y3, z3 As Double
        ' The cell size is read once from a single quad and applied to every rectangle, so all
        ' cells share dx and dy.
        Maillage.GetQuad(nCellules - 1, x0, y0, z0, x1, y1, z1, x2, y2, z2, x3, y3, z3)

        ' dx is the horizontal span from corner 0 to corner 2, and dy the vertical span from
        ' corner 1 to corner 3.
        Dim dy As Double = y3 - y1
        Dim dx As Double = x2 - x0

        '..Correction d'une erreur :
        '..Quand la triangulation remplit une surface inférieure
        '..à deux pixels la triangulation ne peut produire
        '..de valeurs sur ce carré
        If TypeLissage = "triangulation" Then
            If dy <= 0 Then dy = dx
            If dx <= 0 Then dx = dy
        End If

        Dim NombreVrai As Long = 0
        For i As Long = 1 To nCellules
            Maillage.GetQuad(i, x0, y0, z0, x1, y1, z1, x2, y2, z2, x3, y3, z3)

            ' For triangulation the corner used as the rectangle's top-left Y, and in the extent
            ' test, is taken from corner 2.
            If TypeLissage = "triangulation" Then
                y3 = y2
            End If

            ' A quad is kept only if its left and right edges and both Y corners lie inside the
            ' screen extent of all layers, the same extent C8t_BatirCarroyage and the border
            ' points use.
            If x0 >= XminEcranTousCalques And x2 <= XmaxEcranTousCalques And y3 >= YminEcranTousCalques And y0 <= YmaxEcranTousCalques Then
                NombreVrai += 1

                ' CInt rounds half to even, so a coordinate of 2.5 becomes 2 and 3.5 becomes 4.
                ' Adjacent cells can therefore differ by one pixel in position.
                MaillageElement(NombreVrai) = New Rectangle(CInt(x0), CInt(y3), CInt(dx), CInt(dy))

                ' The Post values are map-unit equivalents of the pixel edges, from the inverse
                ' transforms C8m and C8n.
                Dim XminPost = C8m_LissagesCalculMaillePost_X(x0)
                Dim XmaxPost = C8m_LissagesCalculMaillePost_X(x2)
                Dim YmaxPost = C8n_LissagesCalculMaillePost_Y(y3 - dy)
                Dim YminPost = C8n_LissagesCalculMaillePost_Y(y3)
                ' This RectangleF holds two corners, not a size: the left and upper map
                ' coordinates go in X and Y, and the right and lower ones in Width and Height.
                MaillageElementPost(NombreVrai) = New RectangleF(XminPost, YmaxPost, XmaxPost, YminPost)
                ' Mean of the four corner heights. For example, corners 1, 2, 3 and 6 give 3. A
                ' corner holding the -1.0E+99 empty value pulls the mean far below any bound.
                MaillageValeur(NombreVrai) = (z0 + z1 + z2 + z3) / 4
            End If
        Next
        ' From here on every loop over cells covers only the kept rectangles.
        nCellules = NombreVrai

    End Sub

    ''' <summary>
    ''' Maps a screen X back to map units: subtract the fixed offset 15, divide by Facteur and add
    ''' XminTousCalques. For example, XX 115, Facteur 2 and XminTousCalques 1000 give 1050.
    ''' </summary>
    Private Function C8m_LissagesCalculMaillePost_X(ByVal XX As Double) As Double
        Return (XX - 15) / Facteur + XminTousCalques
    End Function
    ''' <summary>
    ''' Maps a screen Y back to map units, flipping the axis because screen Y grows downward. For
    ''' example, YY 100, CentrageY 0, YmaxTousCalques 500 and Facteur 2 give (100 - 0 - 1000) × -1 /
    ''' 2 = 450, that is 500 - 100 / 2.
    ''' </summary>
    Private Function C8n_LissagesCalculMaillePost_Y(ByVal YY As Double) As Double
        Return (YY - CentrageY - YmaxTousCalques * Facteur) * -1 / Facteur
    End Function
    ''' <summary>
    ''' Paints every classed cell with the brush of its class, optionally only where the mask region
    ''' is, then adds the decoration layers, Huff limits, measure points and legend, and copies the
    ''' bitmap to the screen. Brushes are rebuilt on each call from the current palette, and the
    ''' legend later reads them through the module-level PinceauxChoro. It needs MaillageElement,
    ''' MaillageElementClasse, nCellules and Born to be current.
    ''' </summary>
    Private Sub C8f_LissagesTracer(ByVal TypeAffichage As String, ByVal RegionHabillage As Region, ByVal YaRegionHabillage As Boolean)

        'Dessine le carroyage
        Dim nNiveauxCouleurs As Integer
        Dim AffichageDansRegion As Boolean = True
        Dim StylCarre As New Pen(Color.SlateGray)
        Dim i As Long
        CouleurGdiToPostscriptContours(StylCarre.Color)
        StylCarre.Width = 1

        Dim FichierMetaFile As String = ""

        ' Only "MetaFile" gives a file name, chosen by whether the display is multiple. Any other
        ' TypeAffichage, "Ecran" included, passes an empty name to DefinirEspaceGraphique.
        Select Case TypeAffichage
            Case "MetaFile"
                If YaAffichageMultiple Then
                    FichierMetaFile = TraceCarte.FichierMetaFileAffichageMultiple
                Else
                    FichierMetaFile = TraceCarte.FichierMetaFile
                End If
            Case "Ecran"
                FichierMetaFile = ""
            Case Else
        End Select

        Call TraceCarte.DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierMetaFile)

        '..Définit les couleurs de discrétisation
        Select Case TypeCarteEnCours
            ' Huff maps use 20 levels, matching the 20 fixed bounds of C9d_HuffDiscretiserZ. The
            ' palette radio tests are independent, so with none checked the colour tables keep the
            ' last palette set.
            Case "Huff"
                nNiveauxCouleurs = 20

                If Fform1.RadioButton9.Checked Then
                    Call GammeHuffRouge()
                End If
                If Fform1.RadioButton10.Checked Then
                    Call GammeHuffBleu()
                End If
                If Fform1.RadioButton11.Checked Then
                    Call GammeHuffViolet()
                End If
                If Fform1.RadioButton12.Checked Then
                    Call GammeHuffVert()
                End If
                If Fform1.RadioButton13.Checked Then
                    Call GammeHuffGris()
                End If
                If Fform1.RadioButton14.Checked Then
                    Call GammeHuffCouleursOpposeesBleuRouge()
                End If
                If Fform1.RadioButton15.Checked Then
                    Call GammeHuffMauve()
                End If
                If Fform1.RadioButton16.Checked Then
                    Call GammeHuffOlive()
                End If
                If Fform1.RadioButton26.Checked Then
                    Call GammeHuffCouleursOpposeesVertRouge()
                End If
                If Fform1.RadioButton42.Checked Then
                    Call GammeHuffMarron()
                End If
            Case "Lissages"
                ' The level count must equal the class count used to build Born, so it reads the
                ' same control as the discretisation that ran: NumericUpDown22 for typed bounds
                ' and NumericUpDown5 otherwise.
                If Fform1.GroupBox38.Enabled Then
                    nNiveauxCouleurs = Convert.ToInt32(Fform1.NumericUpDown22.Value)
                Else
                    nNiveauxCouleurs = Convert.ToInt32(Fform1.NumericUpDown5.Value)
                End If
                If Fform1.RadioButton17.Checked Then
                    Call CouleurLissagesOlive()
                End If
                If Fform1.RadioButton18.Checked Then
                    Call CouleurLissagesMauve()
                End If
                If Fform1.RadioButton19.Checked Then
                    Call CouleurLissagesOpposeesBleuRouge()
                End If
                If Fform1.RadioButton20.Checked Then
                    Call CouleurLissagesViolet()
                End If
                If Fform1.RadioButton21.Checked Then
                    Call CouleurLissagesGris()
                End If
                If Fform1.RadioButton22.Checked Then
                    Call CouleurLissagesBleu()
                End If
                If Fform1.RadioButton23.Checked Then
                    Call CouleurLissagesVert()
                End If
                If Fform1.RadioButton24.Checked Then
                    Call CouleurLissagesRouge()
                End If
                If Fform1.RadioButton25.Checked Then
                    Call CouleurLissagesOpposeesVertRouge()
                End If
                If Fform1.RadioButton43.Checked Then
                    Call CouleurLissagesMarron()
                End If
                Dim i_cClassesNeg, i_cClassesPos As Integer
                i_cClassesNeg = 0
                i_cClassesPos = 0
                ' The palette order is reversed when LissageCompterClassesNegatives reports a
                ' non-zero count in its second argument, or when CheckBox17 is checked.
                LissageCompterClassesNegatives(i_cClassesNeg, i_cClassesPos)
                If i_cClassesPos > 0 Or Fform1.CheckBox17.Checked Then
                    InverserCouleursLissage()
                End If
        End Select
        ' PinceauxChoro persists between calls because the legend reuses it, so the previous
        ' brushes are disposed before the array is reallocated.
        If PinceauxChoro IsNot Nothing Then
            For Each AncienPinceau As IDisposable In PinceauxChoro
                If AncienPinceau IsNot Nothing Then AncienPinceau.Dispose()
            Next
        End If
        ' Index 0 holds a white brush and indexes 1 to nNiveauxCouleurs hold the palette. The Post
        ' arrays keep the matching PostScript colours in the same slots.
        ReDim PinceauxChoro(nNiveauxCouleurs)
        ReDim PinceauxChoroPost(nNiveauxCouleurs)

        Dim PlumeChoro(nNiveauxCouleurs)
        ReDim PlumeChoroPost(nNiveauxCouleurs)

        '..Prépare les pinceaux

        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)
        For i = 1 To nNiveauxCouleurs
            ' The colour of class i comes from the palette tables for an n-level scale, so the
            ' same class index gives a different colour when the level count changes.
            PinceauxChoro(i) = New SolidBrush(Color.FromArgb(CouleurLissage_R(nNiveauxCouleurs, i), CouleurLissage_G(nNiveauxCouleurs, i), CouleurLissage_B(nNiveauxCouleurs, i)))
            PinceauxChoroPost(i) = CouleurGdiToPostscriptSurface(PinceauxChoro(i).Color)
            PlumeChoro(i) = New Pen(PinceauxChoro(i).Color)
            PlumeChoro(i).width = 1
            PlumeChoroPost(i) = CouleurGdiToPostscriptContours(PinceauxChoro(i).Color)
        Next

        '..Dessin du cadre
        Call TraceCarte.C0_CadreTracer()

        '..Dessin du fond
        Dim Classe As Long
        Dim slug As Rectangle


        ' Masking applies only when a mask region exists and the map type's own checkbox is
        ' checked: CheckBox8 for smoothing maps and CheckBox11 for Huff. For any other map type
        ' every cell is painted.
        Dim ConditionDiscretisation As Boolean = False
        Select Case TypeCarteEnCours
            Case "Lissages"
                Dim YaHabill As Boolean
                YaHabill = YaRegionHabillage And Fform1.CheckBox8.CheckState = CheckState.Checked
                If YaHabill = True Then
                    ConditionDiscretisation = True
                Else
                    ConditionDiscretisation = False
                End If
            Case "Huff"
                Dim YaHabill As Boolean
                YaHabill = YaRegionHabillage And Fform1.CheckBox11.CheckState = CheckState.Checked
                If YaHabill = True Then
                    ConditionDiscretisation = True
                Else
                    ConditionDiscretisation = False
                End If
        End Select
        ' Cells run from 1 to nCellules in the packed order left by C8d_LissagesDefinirMaillage or
        ' C8t_BatirCarroyage. Decoration layers are drawn after this loop, so they lie over the
        ' cells.
        Dim i_nDetail As Long = 0
        While i_nDetail < nCellules
            i_nDetail = i_nDetail + 1
            Classe = MaillageElementClasse(i_nDetail)
            slug = MaillageElement(i_nDetail)
            ' Cells whose top edge lies lower than 130 pixels above the bottom of the form are
            ' left for the legend band. Their MaillageElementDoitTracer entry is not set here.
            If slug.Y <= Fform1.Height - 130 Then 'On ne trace plus l'habillage sous la légende...
                If ConditionDiscretisation Then
                    If ConditionDiscretisation = AffichageDansRegion Then
                        ' Region.IsVisible with a rectangle is true when any part of it meets the
                        ' region, so a cell that straddles the mask edge is painted whole.
                        If RegionHabillage.IsVisible(MaillageElement(i_nDetail)) Then
                            '..Le rectangle à dessiner est dans la région
                            '..de dessin marquée par le polygone
                            AffichageCarte.FillRectangle(PinceauxChoro(Classe), slug)
                            AffichageCarte.DrawRectangle(PlumeChoro(Classe), slug)
                            ' MaillageElementDoitTracer keeps, per cell, whether it was painted on
                            ' this pass.
                            MaillageElementDoitTracer(i_nDetail) = True
                        Else
                            '..Le rectangle à dessiner est à l'extérieur
                            '..de la région de dessin marquée par le polygone
                            '..On ne dessine pas ce rectangle
                            MaillageElementDoitTracer(i_nDetail) = False
                        End If
                    End If
                Else
                    AffichageCarte.FillRectangle(PinceauxChoro(Classe), slug)
                    AffichageCarte.DrawRectangle(PlumeChoro(Classe), slug)
                    MaillageElementDoitTracer(i_nDetail) = True
                End If

            End If
        End While

        '..Dessin du Habillage
        Call TraceCarte.C0_HabillageTracer(TypeAffichage)

        '..Dessin des limites d'influence dans le type "Huff"
        Select Case TypeCarteEnCours
            Case "Huff"
                If Fform1.CheckBox7.Checked Then
                    ' ErreurCalculLimite comes from the last run of
                    ' C9e_HuffCalculLimitesInfluence. Limits are drawn only when that run ended
                    ' without error; otherwise a message is shown and the map still completes.
                    Select Case ErreurCalculLimite
                        Case False
                            Call C9e_HuffTracerLimitesInfluence(RegionHabillage, YaRegionHabillage)
                        Case True
                            MsgBox(RechercheResource("R379") & vbCrLf & RechercheResource("R467"), vbCritical)
                    End Select
                End If

                '..Dessin des points de mesure
                If Fform1.CheckBox10.CheckState = CheckState.Checked Then
                    Call C8k_LissagesAfficherPointsMesure(TypeAffichage)
                End If

            Case "Lissages"
                If Fform1.CheckBox6.CheckState = CheckState.Checked Then
                    Call C8k_LissagesAfficherPointsMesure(TypeAffichage)
                End If
        End Select
        'Affiche la légende avant d'afficher à l'écran
        LegendeLastXEcran = 0
        LegendeLastYEcran = 0
        ' The legend is drawn into the same graphics before the transfer below, so it appears in
        ' both screen and file output. LegendeLastXEcran and LegendeLastYEcran, reset just above,
        ' are written by C8j_LissagesLegende.
        Call C8j_LissagesLegende(TypeAffichage)
        ' The bitmap is copied to the picture box only after every layer has been drawn.
        Call TraceCarte.TransfererGraphicsVersPictureBox(CarteBitmap)

        '..Si la carte a été acheminée vers un fichier, le traitement du métafichier passe par fermer le métafichier avant de conclure
        Select Case TypeAffichage
            Case "MetaFile"
                ' Disposing MetaFichier closes the metafile so the file is complete. The title bar
                ' shows a short notice, held by Temporiser(1) only for a single display, then
                ' returns to the program name.
                If FichierMetaFile <> "" Then
                    MetaFichier.Dispose()
                    Fform1.Text = "Carte métafile enregistrée..."
                    If YaAffichageMultiple = False Then Call Module1.Temporiser(1)
                    Fform1.Text = "Rennodex"
                End If
        End Select
        '..Mise en place de l'écran de paramétrage selon que la variable sélectionnée est une densité ..
        Dim PositionNom As Long
        ' Here the density test reads the text selected in ListBox1, while the other tests in this
        ' module read NomVarStatSansType(NumVarSelectCouleur). For density variables the width box
        ' is hidden because C8e_LissageDiscretiserZ recomputes the width from the logged ends.
        PositionNom = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
        If PositionNom = 0 Then
            PositionNom = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        End If

        If PositionNom > 0 Then
            Fform1.Label22.Hide()
            Fform1.TextBox3.Hide()
        Else
            Fform1.Label54.ForeColor = Color.Blue
            Fform1.Label22.Show()
            Fform1.TextBox3.Show()
        End If

        ' Pens exist only for indexes 1 to nNiveauxCouleurs, so the dispose loop starts at 1.
        For i = 1 To nNiveauxCouleurs
            PlumeChoro(i).Dispose()
        Next

        ' DoEvents lets the form repaint and handle pending input before control returns to the
        ' caller.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Adds border points to the Terrain5 list when at least one control in Panel4 has text ending
    ''' in ".S". There are four corners of the screen extent plus nine evenly spaced points on each
    ''' side, 40 points in all, each taking the value of the nearest measured point. Without them
    ''' the mesh reaches only as far as the hull of the measured points.
    ''' </summary>
    Private Sub c8g_LissagesAjouterPointsContours(ByVal ptlist As PointList, ByRef nPoints As Long)

        '..Ajoute des points 'contour' pour affiner les valeurs du lissage
        '..Utile pour régler le problème des extrêmes

        Dim AjouterPointsContours As Object = False
        Dim LesControles As Object = Fform1.Panel4.Controls
        ' Every control in Panel4 is checked, whether ticked or not, which differs from
        ' C8i_LissagesRegionHabillage, which skips unticked layers.
        For Each elt In LesControles
            Dim VariableDensit As String = UCase(elt.text)
            Dim PositionNom As Long = InStr(1, VariableDensit, ".S")
            ' The first ".S" must be the last two characters of the text. "COMMUNES.S" has length
            ' 10 and InStr returns 9, so it matches; "A.SB.S" has its first ".S" at 2, not 5, so
            ' it does not.
            If PositionNom > 0 And PositionNom = Len(VariableDensit) - 1 Then
                'Le calque est un sélectionné
                AjouterPointsContours = True
            Else
                'Le calque n'est pas un calque sélectionné
            End If
        Next

        If AjouterPointsContours = True Then
            Dim xmax As Double
            Dim xmin As Double
            Dim ymax As Double
            Dim ymin As Double
            ' The border follows the screen extent of all layers, the same extent that
            ' C8d_LissagesDefinirMaillage uses to keep quads.
            xmin = XminEcranTousCalques
            xmax = XmaxEcranTousCalques
            ymin = YminEcranTousCalques
            ymax = YmaxEcranTousCalques
            Dim x As Double
            Dim y As Double
            Dim z As Double

            ' The corners are added in the order lower-left, lower-right, upper-right and
            ' upper-left, in screen values.
            x = xmin
            y = ymin
            ' nPoints stays at the count of measured points for the whole method, so each border
            ' point copies the nearest measured value and never a border point added before it.
            z = C8h_LissagesRechercheZVoisin(x,
                                            y, ptlist, nPoints)
            ptlist.AddVertex(x, y, z, 0.0#)

            x = xmax
            z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
            ptlist.AddVertex(x, y, z, 0.0#)

            y = ymax
            z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
            ptlist.AddVertex(x, y, z, 0.0#)

            x = xmin
            z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
            ptlist.AddVertex(x, y, z, 0.0#)

            ' Each step is a tenth of the height, and i from 1 to 9 places points at 10 % to 90 %
            ' between the corners. For example, ymin 0 and ymax 200 give Y values 20, 40, … , 180.
            Dim dy1 As Double = Math.Abs(ymax - ymin) / 10
            x = xmin
            For i As Long = 1 To 9
                y = ymin + i * dy1
                z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
                ptlist.AddVertex(x, y, z, 0.0#)
            Next

            x = xmax
            For i As Long = 1 To 9
                y = ymin + i * dy1
                z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
                ptlist.AddVertex(x, y, z, 0.0#)
            Next

            ' The top and bottom edges are filled the same way with a tenth of the width.
            Dim dx1 As Double = Math.Abs(xmax - xmin) / 10

            y = ymax
            For i As Long = 1 To 9
                x = xmin + i * dx1
                z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
                ptlist.AddVertex(x, y, z, 0.0#)
            Next

            y = ymin
            For i As Long = 1 To 9
                x = xmin + i * dx1
                z = C8h_LissagesRechercheZVoisin(x, y, ptlist, nPoints)
                ptlist.AddVertex(x, y, z, 0.0#)
            Next

        End If
        ' nPoints is passed back including the border points.
        nPoints = ptlist.Count

    End Sub
    ''' <summary>
    ''' Returns the Z of the nearest listed point by straight-line distance, scanning indexes 1 to
    ''' nPoints of the point list.
    ''' </summary>
    Private Function C8h_LissagesRechercheZVoisin(ByVal XW As Double, ByVal YW As Double, ByVal ptlist As PointList, ByVal nPoints As Long) As Double

        '..Recherche la valeur de Z du point de coordonnées XW et YW qui soit la plus proche des points connus du plan
        Dim Zresu As Double
        Dim distance As Double
        ' DistMin starts very large, so the first point read always becomes the first candidate.
        Dim DistMin As Double = 1.0E+99
        Dim i As Long
        Dim XV, YV, ZV As Double
        For i = 1 To nPoints
            ptlist.GetPoint(i, XV, YV, ZV, 0.0#)
            distance = (XW - XV) * (XW - XV) + (YW - YV) * (YW - YV)
            distance = Math.Sqrt(distance)
            ' Strict comparison keeps the first of several points at the same distance. With
            ' nPoints 0 the loop does not run and 0 is returned.
            If DistMin > distance Then
                DistMin = distance
                Zresu = ZV
            End If
        Next
        Return Zresu

    End Function

    ''' <summary>
    ''' Builds the mask region from the screen polygons of the first ticked layer in Panel4 whose
    ''' name ends in ".S", then shows the masking checkbox for the current map type. If no such
    ''' layer is ticked, the region stays as the caller left it, the flag stays False, and that
    ''' checkbox is unticked and hidden.
    ''' </summary>
    Private Sub C8i_LissagesRegionHabillage(ByRef RegionHabillage As Region, ByRef YaRegionHabillage As Boolean)

        ' Définit l'habillage comme une couche masquante
        ' Prépare la région contenant toutes les surfaces présentes dans l'habillage
        ' Pour les maillages se trouvant hors de cette région, les carrés ne seront pas affichés, afin de faire apparaître l'habillage à cet emplacement.

        Dim LesCalques As Object = Fform1.Panel4.Controls

        '..Fabrique la simili-région masquante
        Dim Stotal As Integer = 0

        ' The panel's controls are read late-bound, so CheckState and text are resolved at run
        ' time on each control.
        For Each CalqueChoisi In LesCalques
            If CalqueChoisi.CheckState = CheckState.Unchecked Then
                'C'est un calque du bas non choisi
            Else
                '..étape 1 : Ajout Stotal
                Stotal = Stotal + 1

                '..étape 2 : La polyRegion
                Dim CalqueChoisiNom As String = CalqueChoisi.text
                Dim PositionNom As Long

                '..Quel est le calque choisi ......
                Dim j_CalqueTrouve As Integer
                ' The layer is found by exact name. With duplicate names the last match wins, and
                ' if no name matches, j_CalqueTrouve stays 0 and FondAI(0) is read.
                For j_CalqueChoisi As Long = 1 To NumCalquesAI
                    If FondAI(j_CalqueChoisi).NomCalqueAI = CalqueChoisiNom Then
                        j_CalqueTrouve = j_CalqueChoisi
                    End If
                Next

                ' The test works on the upper-case name, so ".s" matches as well. It requires the
                ' first ".S" to be the last two characters, as in
                ' c8g_LissagesAjouterPointsContours.
                PositionNom = InStr(1, UCase(CalqueChoisiNom), ".S")

                If PositionNom = Len(CalqueChoisiNom) - 1 Then
                    Dim NbreObjets As Long
                    NbreObjets = FondAI(j_CalqueTrouve).NumUnitesCalqueAI
                    Dim i_cc As Long
                    For i_cc = 1 To NbreObjets
                        With FondAI(j_CalqueTrouve).DataCalque(i_cc)
                            ' Only shapes with at least three AI points become polygons, and the
                            ' full CoordEcran array is added, so the region is in screen pixels
                            ' like the cells.
                            If .NumCoordAI >= 3 Then
                                Dim GraphPath As New System.Drawing.Drawing2D.GraphicsPath
                                GraphPath.AddPolygon(.CoordEcran)
                                RegionHabillage.Union(GraphPath)
                                GraphPath.Dispose()
                            End If
                        End With
                    Next
                    ' YaRegionHabillage is ByRef, and C8f_LissagesTracer reads it together with
                    ' the checkbox to decide whether cells are masked.
                    YaRegionHabillage = True

                    '..Rend visible la case habillage de densité
                    If Not Fform1.CheckBox8.Visible Then Fform1.CheckBox8.CheckState = CheckState.Checked
                    If Not Fform1.CheckBox11.Visible Then Fform1.CheckBox11.CheckState = CheckState.Checked

                    Select Case TypeCarteEnCours
                        Case "Lissages"
                            Fform1.CheckBox8.Show()
                        Case "Huff"
                            Fform1.CheckBox11.Show()
                    End Select

                    ' The method returns after the first matching layer, so later ".S" layers in
                    ' the panel do not add to the mask.
                    Exit Sub
                End If
            End If

        Next

        '..Abandonne l'habillage
        Select Case TypeCarteEnCours
            ' Without a mask layer, the box of the current map type is unticked as well as hidden,
            ' so the tracer's test of that box also fails.
            Case "Lissages"
                Fform1.CheckBox8.CheckState = CheckState.Unchecked
                Fform1.CheckBox8.Hide()
            Case "Huff"
                Fform1.CheckBox11.CheckState = CheckState.Unchecked
                Fform1.CheckBox11.Hide()
        End Select

    End Sub

    ''' <summary>
    ''' Draws the legend in the upper right of the map: the variable name, the top bound, then for
    ''' each class from the highest down a colour swatch followed by its lower bound, and finally
    ''' TexteMethode. It relies on PinceauxChoro from C8f_LissagesTracer and on Born from the last
    ''' discretisation. It leaves LegendeLastXEcran and LegendeLastYEcran at the position of the
    ''' last bound label.
    ''' </summary>
    Public Sub C8j_LissagesLegende(ByVal TypeAffichage As String)

        'TRACE LA LEGENDE PROGRESSIVE
        Dim TaillePoliceTitre As Long
        Dim TaillePoliceLegende As Long
        ' Font sizes are in pixels; the multiple display uses smaller type because every measure
        ' below is halved.
        If YaAffichageMultiple = False Then
            TaillePoliceTitre = 11
            TaillePoliceLegende = 9
        Else
            TaillePoliceTitre = 9
            TaillePoliceLegende = 7
        End If
        Dim FontTitre As New Font("Arial", TaillePoliceTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim FontLegende As New Font("Arial", TaillePoliceLegende, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim brush
        brush = New SolidBrush(Color.Black)
        Dim PlumeCadre
        PlumeCadre = New Pen(Color.Black)
        ' The swatch width dx is 4 % of half the form width and its height is two thirds of that.
        ' For example, a form 1000 wide gives Lx2 500, dx 20 and dy 13.33.
        Dim Lx2 As Integer = CInt(Fform1.Width * 0.5)
        Dim LY2 As Integer = Fform1.Height - 130

        Dim dx As Double = Lx2 / 100 * 4
        Dim dy As Double = dx / 3 * 2

        Dim x2 As Double = Fform1.Width * 0.55
        Dim y2 As Double
        y2 = 15

        ' In the multiple display the legend is laid out at half scale for the half-size map.
        If YaAffichageMultiple Then
            '..Le cas d'affichage en deux fois--------------------
            Lx2 = CInt(Lx2 / 2)
            LY2 = CInt(LY2 / 2)
            dx = dx / 2
            dy = dy / 2
            x2 = x2 / 2
            y2 = 15
        End If

        Dim x As Integer, y As Integer
        x = CInt(x2)
        y = CInt(y2)
        Dim TexteTitre As String = ""
        '///Prépare le nom de variable à afficher
        Select Case TypeCarteEnCours
            ' A "3D" map takes its title from the map type it was built from, held in
            ' TypeCarteEnCoursOld.
            Case "Lissages"
                TexteTitre = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                TexteTitre = NomVarStatSansType(NumVarSelectCercle)
            Case "3D"
                Select Case TypeCarteEnCoursOld
                    Case "Lissages"
                        TexteTitre = NomVarStatSansType(NumVarSelectCouleur)
                    Case "Huff"
                        TexteTitre = NomVarStatSansType(NumVarSelectCercle)
                End Select
        End Select
        AffichageCarte.DrawString(TexteTitre, FontTitre, brush, x, y)

        ' The swatch column is set 100 pixels right of the title start, or 50 at half scale.
        If YaAffichageMultiple Then
            x2 = x2 + 50
        Else
            x2 = x2 + 100
        End If
        y = CInt(y + dy * 1.2)
        x = CInt(x2 + dx * 1.2)

        ' LastIndex must equal the number of classes behind Born. For Huff maps C9a_HuffLancer
        ' sets NumericUpDown5 to 20, which matches the 20 Huff bounds unless GroupBox38 is
        ' enabled.
        Dim LastIndex As Integer
        If Fform1.GroupBox38.Enabled Then
            LastIndex = Convert.ToInt32(Fform1.NumericUpDown22.Value)
        Else
            LastIndex = Convert.ToInt32(Fform1.NumericUpDown5.Value)
        End If
        ' Born is read from index LastIndex down to 0, so it must hold at least LastIndex + 1
        ' entries.
        Dim TexteBorne As Double = Born(LastIndex)
        Dim FormatVValeur As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim PositionNom As Long = InStr(1, UCase(FormatVValeur), "DENSI")
        If PositionNom = 0 Then
            PositionNom = InStr(1, UCase(FormatVValeur), "DICHT")
        End If
        ' For density variables the stored logarithm is put back on the natural scale for display,
        ' as in C8b_LissagesDefinir. The test uses NumVarSelectCouleur even on Huff maps.
        If PositionNom > 0 Then
            '..Il s'agit d'une variable Log(densité)
            Try
                TexteBorne = Math.Exp(TexteBorne)
            Catch
            End Try
        End If
        AffichageCarte.DrawString(ValeurFormat(TexteBorne), FontLegende, brush, x, y)

        Dim topy As Integer = y

        ' Each step moves down one swatch and writes the bound below it, so labels fall between
        ' swatches. With 3 classes the order is Born(3), swatch 3, Born(2), swatch 2, Born(1),
        ' swatch 1, Born(0).
        For nCouleur As Long = LastIndex To 1 Step -1
            x = CInt(x2 + dx * 1.5)
            y = CInt(topy + dy * 0.7)
            brush.Dispose()
            brush = New SolidBrush(Color.Black)

            x = CInt(x2)
            y = CInt(topy + dy * 0.5)

            '..Identification de la classe de données
            AffichageCarte.FillRectangle(PinceauxChoro(nCouleur), New Rectangle(x, y, CInt(dx), CInt(dy)))
            ' The black frame is drawn over the fill so that light classes stay visible on a white
            ' map.
            AffichageCarte.DrawRectangle(PlumeCadre, New Rectangle(x, y, CInt(dx), CInt(dy)))


            '..Valeur de la borne
            topy = CInt(y + dy * 1.2)
            ' The label is raised by a fifth of a swatch height so that it sits on the boundary
            ' between two swatches.
            y = CInt(topy - dy * 0.2)
            x = CInt(x2 + dx * 1.2)
            brush.Dispose()
            brush = New SolidBrush(Color.Black)

            ' The lower bound of class n is Born(n - 1), and the top bound was written before the
            ' loop.
            Dim TexteBorne2 As Double = Born(nCouleur - 1)
            '..Traitement des variables de densité
            Dim FormatVValeur2 As String = NomVarStatSansType(NumVarSelectCouleur)
            Dim PositionNom2 As Long = InStr(1, UCase(FormatVValeur2), "DENSI")
            If PositionNom2 = 0 Then
                PositionNom2 = InStr(1, UCase(FormatVValeur2), "DICHT")
            End If
            If PositionNom2 > 0 Then
                '..Il s'agit d'une variable Log(densité)
                Try
                    TexteBorne2 = Math.Exp(TexteBorne2)
                Catch
                End Try
            End If

            AffichageCarte.DrawString(ValeurFormat(TexteBorne2), FontLegende, brush, x, y)
        Next nCouleur


        'Affichage de la technique de lissage
        If YaAffichageMultiple = True Then
            x2 = x2 - 50
        End If

        ' The method text is placed 20 pixels below the last bound label and in line with the
        ' swatches; at half scale x2 first moves back by the 50 added earlier.
        LegendeLastXEcran = CInt(x2)
        LegendeLastYEcran = y

        '..Mise en place de la légende décrivant le type de lissage ........................................
        'TexteMethode Défini préalablement
        Dim FontLegende2 As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)
        brush.Dispose()
        brush = New SolidBrush(Color.Black)

        LegendeLastYEcran = LegendeLastYEcran + 20

        AffichageCarte.DrawString(TexteMethode, FontLegende2, brush, LegendeLastXEcran, LegendeLastYEcran)
        ' After drawing, the Y position is put back to the last label, so callers that use
        ' LegendeLastYEcran start from there.
        LegendeLastYEcran = LegendeLastYEcran - 20 'Redressement de la coordonnée y pour la suite...

        brush.Dispose()
        PlumeCadre.Dispose()
        FontTitre.Dispose()
        FontLegende.Dispose()
        FontLegende2.Dispose()

    End Sub

    ''' <summary>
    ''' Marks each point of CarteEnCercles with a 2 × 2 pixel square at its screen position, in the
    ''' colour of the first ticked control in Panel29 for smoothing maps or Panel27 for Huff maps.
    ''' With nothing ticked the marks stay white. The chosen colour is also stored as
    ''' PointMesurePinceauPost.
    ''' </summary>
    Private Sub C8k_LissagesAfficherPointsMesure(ByVal TypeAffichage As String)
        Dim PinceauCouleur As New SolidBrush(Color.White)
        Dim PinceauSeparateur As New Pen(Color.White)
        Dim ListeCouleurs As Object = Fform1.Panel29.Controls
        Select Case TypeCarteEnCours
            Case "Lissages" : ListeCouleurs = Fform1.Panel29.Controls
            Case "Huff" : ListeCouleurs = Fform1.Panel27.Controls
        End Select
        ' Controls are read late-bound, and the first ticked one ends the search.
        For Each elt In ListeCouleurs
            If elt.checked = True Then
                PinceauSeparateur.Color = elt.backcolor
                PinceauCouleur.Color = elt.backcolor
                PointMesurePinceauPost = CouleurGdiToPostscriptSurface(PinceauCouleur.Color)
                Exit For
            End If
        Next

        Dim x, y As Integer

        Dim i_5 As Long
        ' CarteEnCercles is used from index 1, which both loaders keep, so its upper bound is the
        ' point count.
        For i_5 = 1 To UBound(CarteEnCercles)
            x = CarteEnCercles(i_5).CoordCercleEcran.X
            y = CarteEnCercles(i_5).CoordCercleEcran.Y
            ' Screen coordinates are Double, and assigning them to Integer rounds them, so each
            ' square starts at the nearest pixel.
            AffichageCarte.FillRectangle(PinceauCouleur, New Rectangle(x, y, 2, 2))
            AffichageCarte.DrawRectangle(PinceauSeparateur, New Rectangle(x, y, 2, 2))
        Next

    End Sub

    ''' <summary>
    ''' Fits polynomial trend surfaces of order 1 to 4 to the points by least squares on screen
    ''' coordinates. The rate of explained variance of each order is stored, and the order chosen in
    ''' NumericUpDown9 is evaluated at every cell centre. It needs CarteEnCercles from
    ''' C8b_LissagesDefinir and the regular grid from C8t_BatirCarroyage. ErreurAST is set on no
    ''' points, on a singular order-1 system, or on a failure reported by a Gelg routine.
    ''' </summary>
    Private Sub C8q_LissagesAST(ByRef ErreurAST As Boolean)

        '..Surface de tendance

        Dim Nombre_Cercles As Long
        Nombre_Cercles = UBound(CarteEnCercles)
        ' An upper bound of 0 means the loader kept no point, so no fit is attempted.
        If Nombre_Cercles = 0 Then
            ErreurAST = True
            Exit Sub
        End If

        Dim i As Long, j As Long
        Dim XT, M1I, M1J As Double
        Dim Z01, Z02 As Double
        Dim i1, j1 As Long
        Dim X1, X2 As Double
        '..Variables pour Calcul de l'ajustement des Surfaces du Second et Du Quatrième degré
        Dim ESM, MOYZ As Double, STDZ, VARZ, COEF As Double

        Dim Z_Estime() As Double
        Dim Coor_Cercle_Zxsig(), Coor_Cercle_Zysig() As Double
        Dim Coor_Cercle_Zsig() As Double
        Dim IdenCercle(), NomCercle() As String
        Dim Etat_Cercle() As Long
        Dim Infosup As String
        Dim Z_C2 As Double
        Dim ErreurGelg As Boolean

        ' These arrays are indexed from 1 like CarteEnCercles.
        ReDim Z_Estime(Nombre_Cercles)
        ReDim Coor_Cercle_Zxsig(Nombre_Cercles)
        ReDim Coor_Cercle_Zysig(Nombre_Cercles)
        ReDim Coor_Cercle_Zsig(Nombre_Cercles)
        ReDim IdenCercle(Nombre_Cercles)
        ReDim NomCercle(Nombre_Cercles)
        ReDim Etat_Cercle(Nombre_Cercles)

        '..Prépare les coordonnées et valeurs des centroïdes des cercles dans des tableaux faciles à lire.
        '..Reprend les données depuis le tableau des cercles CarteEnCercles
        Nombre_Cercles = UBound(CarteEnCercles)
        For i = 1 To Nombre_Cercles
            With CarteEnCercles(i)
                Coor_Cercle_Zxsig(i) = .CoordCercleEcran.X
                Coor_Cercle_Zysig(i) = .CoordCercleEcran.Y
                Coor_Cercle_Zsig(i) = .ValeurStatCercleSignee
                IdenCercle(i) = .IdenCercle
                NomCercle(i) = .NomCercle
            End With
        Next

        ' The 15 × 15 sums must start from zero because the loop below only adds to them.
        For i = 1 To 15
            TrendX(i) = 0
            For j = 1 To 15
                TrendD(i, j) = 0
            Next
        Next

        ' Normal equations for the 15-term quartic: TrendD collects the sum of b × bᵀ and TrendX
        ' the sum of z × b, where b is the basis from BXF for each point. Because the basis is
        ' ordered by degree, the leading 6 × 6 and 10 × 10 blocks are exactly the normal equations
        ' of the quadratic and cubic fits.
        For i = 1 To Nombre_Cercles
            X1 = Coor_Cercle_Zxsig(i)
            X2 = Coor_Cercle_Zysig(i)
            BXF(15, X1, X2)
            XT = Coor_Cercle_Zsig(i)
            For i1 = 1 To 15
                For j1 = 1 To 15
                    TrendD(i1, j1) = TrendD(i1, j1) + TrendB(i1) * TrendB(j1)
                Next
                TrendX(i1) = TrendX(i1) + XT * TrendB(i1)
            Next i1
        Next i

        ' The leading blocks are copied for orders 4, 3 and 2 into TrendH/TrendHH, TrendG/TrendGG
        ' and TrendY/TrendE. The Gelg routines below are called after this and their coefficients
        ' are read back from TrendH, TrendG and TrendY.
        For i = 1 To 15
            TrendH(i) = TrendX(i)
            For j = 1 To 15
                TrendHH(i, j) = TrendD(i, j)
            Next
        Next
        For i = 1 To 10
            TrendG(i) = TrendX(i)
            For j = 1 To 10
                TrendGG(i, j) = TrendD(i, j)
            Next
        Next
        For i = 1 To 6
            TrendY(i) = TrendX(i)
            For j = 1 To 6
                TrendE(i, j) = TrendD(i, j)
            Next
        Next

        ' TrendD(1, 1) is the sum of 1 × 1 over the points, that is the point count, so it is zero
        ' only when no point was added.
        If TrendD(1, 1) = 0 Then
            ErreurAST = True
            Exit Sub
        End If

        ' The order-1 plane is solved directly by elimination on the first three rows. M1I and M1J
        ' are the multipliers that clear the first unknown from rows 2 and 3.
        M1I = TrendD(1, 2) / TrendD(1, 1)
        M1J = TrendD(1, 3) / TrendD(1, 1)
        Dim D1, D2, D3, D4 As Double
        D1 = TrendD(1, 2) * M1I - TrendD(2, 2)
        D2 = TrendD(1, 3) * M1I - TrendD(2, 3)
        D3 = TrendX(1) * M1I - TrendX(2)
        D4 = TrendD(1, 2) * M1J - TrendD(3, 2)
        Dim E1, E2 As Double
        E1 = TrendD(1, 3) * M1J - TrendD(3, 3)
        E2 = TrendX(1) * M1J - TrendX(3)
        ' Z01 is zero exactly when the 3 × 3 system is singular, as when all points lie on one
        ' straight line; the fit is then abandoned.
        Z01 = D2 * D4 - E1 * D1
        Z02 = D3 * D4 - E2 * D1
        If Z01 = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        ' Back substitution gives the Y slope first, then the X slope, then the constant.
        TrendZ(3) = Z02 / Z01
        If D1 = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        TrendZ(2) = (D3 - D2 * TrendZ(3)) / D1
        If TrendD(1, 1) = 0 Then
            ErreurAST = True
            Exit Sub
        End If
        ' The constant follows from the first equation once both slopes are known.
        TrendZ(1) = (TrendX(1) - (TrendD(1, 2) * TrendZ(2) + TrendD(1, 3) * TrendZ(3))) / TrendD(1, 1)

        ESM = 0
        MOYZ = 0
        VARZ = 0
        STDZ = 0
        COEF = 0
        ' For each point, Z_Estime is the fitted value. MOYZ and VARZ gather the sum and sum of
        ' squares of fitted values, and STDZ and COEF those of observed values.
        For i = 1 To Nombre_Cercles
            Z_Estime(i) = TrendZ(1) + TrendZ(2) * Coor_Cercle_Zxsig(i) + TrendZ(3) * Coor_Cercle_Zysig(i)

            Z_C2 = Coor_Cercle_Zsig(i) - Z_Estime(i)

            ESM = ESM + Z_C2 * Z_C2
            MOYZ = MOYZ + Z_Estime(i)
            VARZ = VARZ + Z_Estime(i) * Z_Estime(i)
            STDZ = STDZ + Coor_Cercle_Zsig(i)
            COEF = COEF + Coor_Cercle_Zsig(i) * Coor_Cercle_Zsig(i)

        Next i
        Dim TSO As Double
        ' TSO is the total sum of squares of the observed values, computed once and used for all
        ' four orders. TSA is the same for the fitted values, so FT = 100 × TSA / TSO. For
        ' example, observed 1, 2, 3 and fitted 1.5, 2, 2.5 give TSO 2, TSA 0.5 and FT 25.
        TSO = COEF - STDZ * STDZ / Nombre_Cercles
        Dim TSA As Double
        TSA = VARZ - MOYZ * MOYZ / Nombre_Cercles
        Dim FT As Double
        ' With all observed values equal, TSO is 0 and the rate is set to 0 rather than divided.
        If TSO <> 0 Then
            FT = 100 * TSA / TSO
        Else
            FT = 0
        End If
        TauxVarianceExpliquee(1) = FT

        '..Calcule la surface de tendance d'ordre 2
        ErreurGelg = False
        ' The quadratic fit is solved by GelgQuadratic; a reported failure aborts the trend
        ' surface.
        Call GelgQuadratic(ErreurGelg)
        If ErreurGelg Then
            ErreurAST = True
            Exit Sub
        End If

        ESM = 0
        MOYZ = 0
        VARZ = 0
        For i = 1 To Nombre_Cercles
            ' The order-2 estimate is the constant TrendY(1) plus the five remaining coefficients
            ' times the basis values from BXF(6).
            Z_Estime(i) = TrendY(1)
            X1 = Coor_Cercle_Zxsig(i)
            X2 = Coor_Cercle_Zysig(i)
            BXF(6, X1, X2)
            For j = 2 To 6
                Z_Estime(i) = Z_Estime(i) + TrendY(j) * TrendB(j)
            Next
            Z_C2 = Coor_Cercle_Zsig(i) - Z_Estime(i)
            ESM = ESM + Z_C2 * Z_C2
            MOYZ = MOYZ + Z_Estime(i)
            VARZ = VARZ + Z_Estime(i) * Z_Estime(i)
        Next i
        TSA = VARZ - MOYZ * MOYZ / Nombre_Cercles
        If TSO <> 0 Then
            FT = 100 * TSA / TSO
        Else
            FT = 0
        End If
        TauxVarianceExpliquee(2) = FT

        '..Calcule la surface de tendance d'ordre 3
        ErreurGelg = False
        ' The cubic uses the leading 10 × 10 system and BXF(10), in the same pattern as the
        ' quadratic.
        Call GelgCubic(ErreurGelg)
        If ErreurGelg Then
            ErreurAST = True
            Exit Sub
        End If

        ESM = 0
        MOYZ = 0
        VARZ = 0
        For i = 1 To Nombre_Cercles
            Z_Estime(i) = TrendG(1)
            X1 = Coor_Cercle_Zxsig(i)
            X2 = Coor_Cercle_Zysig(i)
            BXF(10, X1, X2)
            For j = 2 To 10
                Z_Estime(i) = Z_Estime(i) + _
                    TrendG(j) * TrendB(j)
            Next
            Z_C2 = Coor_Cercle_Zsig(i) - Z_Estime(i)
            ESM = ESM + Z_C2 * Z_C2
            MOYZ = MOYZ + Z_Estime(i)
            VARZ = VARZ + Z_Estime(i) * Z_Estime(i)
        Next i
        TSA = VARZ - MOYZ * MOYZ / Nombre_Cercles
        If TSO <> 0 Then
            FT = 100 * TSA / TSO
        Else
            FT = 0
        End If
        TauxVarianceExpliquee(3) = FT

        '..Calcule la surface de tendance d'ordre 4
        ErreurGelg = False
        ' The quartic uses the full 15 × 15 system and BXF(15).
        Call GelgQuartic(ErreurGelg)
        If ErreurGelg Then
            ErreurAST = True
            Exit Sub
        End If

        ESM = 0
        MOYZ = 0
        VARZ = 0
        For i = 1 To Nombre_Cercles
            Z_Estime(i) = TrendH(1)
            X1 = Coor_Cercle_Zxsig(i)
            X2 = Coor_Cercle_Zysig(i)
            BXF(15, X1, X2)
            For j = 2 To 15
                Z_Estime(i) = Z_Estime(i) + TrendH(j) * TrendB(j)
            Next
            Z_C2 = Coor_Cercle_Zsig(i) - Z_Estime(i)
            ESM = ESM + Z_C2 * Z_C2
            MOYZ = MOYZ + Z_Estime(i)
            VARZ = VARZ + Z_Estime(i) * Z_Estime(i)
        Next i
        TSA = VARZ - MOYZ * MOYZ / Nombre_Cercles
        If TSO <> 0 Then
            FT = 100 * TSA / TSO
        Else
            FT = 0
        End If
        TauxVarianceExpliquee(4) = FT

        '..Résumé des taux de variance expliquée
        Infosup = "Taux de variance expliquée" & vbCrLf & vbCrLf
        ' Infosup lists the four rates, each with a leading space from Str.
        For i = 1 To 4
            Infosup = Infosup & "ordre" & Str(i) & " : " & Str(TauxVarianceExpliquee(i)) & vbCrLf
        Next

        '..Définit le 'centre' du rectangle "Maille carrée" à déterminer.
        Dim maillex As Rectangle, XC, YC, XCpost, YCpost As Double
        ' All cells built by C8t_BatirCarroyage share one size, so half of the first cell's width
        ' and height gives the centre offset of every cell.
        maillex = MaillageElement(1)

        XC = maillex.Width / 2
        YC = maillex.Height / 2

        ' The order from NumericUpDown9 selects both the formula used in
        ' C8r_LissagesCalculerTendance and the rate shown in the legend.
        Dim OrdreSurface As Integer = Convert.ToInt32(Fform1.NumericUpDown9.Value)
        Dim i_cellules As Long = 0
        While i_cellules < nCellules
            i_cellules += 1
            maillex = MaillageElement(i_cellules)

            XCpost = maillex.X + XC
            YCpost = maillex.Y + YC

            ' Values are computed at cell centres in screen coordinates, the same space the points
            ' were fitted in.
            MaillageValeur(i_cellules) = C8r_LissagesCalculerTendance(XCpost, YCpost, OrdreSurface)

        End While

        ' The legend shows the order and the explained variance rounded to one decimal, for
        ' example " 2" and " 87.3%".
        TexteMethode = "Surface de tendance" & vbCrLf & "Ordre :" & Str(OrdreSurface) & vbCrLf
        TexteMethode = TexteMethode & "Variance expliquée =" & Str(Math.Round(TauxVarianceExpliquee(OrdreSurface), 1)) & "%"

    End Sub

    ''' <summary>
    ''' Evaluates the fitted trend surface of the given order at screen point (XC, YC). Order 1 uses
    ''' the three plane coefficients directly, and orders 2 to 4 add coefficient × basis term over
    ''' the 6, 10 or 15 terms from BXF. An order outside 1 to 4 returns 0.
    ''' </summary>
    Private Function C8r_LissagesCalculerTendance(ByVal XC As Double, ByVal YC As Double, ByVal OrdreSurface As Integer) As Double

        Dim i As Long

        Dim Resu As Double, X1, X2 As Double

        Select Case OrdreSurface
            ' The plane is z = a + b·X + c·Y with the coefficients solved in C8q_LissagesAST.
            Case 1
                Resu = TrendZ(1) + TrendZ(2) * XC + TrendZ(3) * YC

            ' BXF overwrites the shared TrendB, so the sum has to be built right after the call.
            Case 2
                Resu = TrendY(1)
                X1 = XC
                X2 = YC
                BXF(6, X1, X2)
                For i = 2 To 6
                    Resu = Resu + TrendY(i) * TrendB(i)
                Next

            Case 3
                Resu = TrendG(1)
                X1 = XC
                X2 = YC
                BXF(10, X1, X2)
                For i = 2 To 10
                    Resu = Resu + TrendG(i) * TrendB(i)
                Next

            Case 4
                Resu = TrendH(1)
                X1 = XC
                X2 = YC
                BXF(15, X1, X2)
                For i = 2 To 15
                    Resu = Resu + TrendH(i) * TrendB(i)
                Next

        End Select

        Return Resu

    End Function
    ''' <summary>
    ''' Fills the shared TrendB with the monomials of X and Y ordered by degree: 1, X, Y, X², XY,
    ''' Y², X³, X²Y, XY², Y³ and then the five degree-4 terms. Nsize 3, 6 or 10 stops after degree
    ''' 1, 2 or 3, and any other value fills all 15. For example, X 2, Y 3 and Nsize 6 give 1, 2, 3,
    ''' 4, 6, 9.
    ''' </summary>
    Private Sub BXF(ByVal Nsize As Long, ByVal XT As Double, ByVal YT As Double)
        '
        '    BXF calcule le model lineaire.
        '
        Dim X, Y, X1, X2, X3, Y1, Y2, Y3 As Double
        X = XT
        Y = YT

        '..Première ligne de la matrice du polynôme
        TrendB(1) = 1
        ' Terms beyond Nsize keep whatever an earlier call left, and the callers only read up to
        ' their own count.
        TrendB(2) = X
        TrendB(3) = Y

        ' Powers are built from earlier ones, such as X³ = X² × X, so each needs only one
        ' multiplication.
        If Nsize <> 3 Then
            X1 = X * X
            Y1 = Y * Y

            '..Deuxième ligne de la matrice du polynôme
            TrendB(4) = X1
            TrendB(5) = X * Y
            TrendB(6) = Y1

            If Nsize <> 6 Then
                X2 = X1 * X
                Y2 = Y1 * Y

                '..Troisième ligne de la matrice du polynôme
                TrendB(7) = X2
                TrendB(8) = X1 * Y
                TrendB(9) = X * Y1
                TrendB(10) = Y2

                If Nsize <> 10 Then
                    X3 = X1 * X1
                    Y3 = Y1 * Y1

                    '..Quatrième ligne de la matrice du polynôme
                    TrendB(11) = X3
                    TrendB(12) = X2 * Y
                    TrendB(13) = X1 * Y1
                    TrendB(14) = X * Y2
                    TrendB(15) = Y3
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each point, stores the trend estimate at its screen position and the residual (observed
    ''' - estimate) in CarteEnCercles. The residuals are then added as a new variable through
    ''' AjouterVariable. DejaEnregistreNouvelleVariable keeps this to once per pass, since both the
    ''' launcher and the typed-bounds routine can call it.
    ''' </summary>
    Private Sub C8s_LissagesEstimationsResidus()
        '..Estime les valeurs du lissage pour tous les points mesurés (les cercles)

        If DejaEnregistreNouvelleVariable = False Then
            ' The order must be the one the surface was drawn with, so it reads the same
            ' NumericUpDown9 as C8q_LissagesAST.
            Dim OrdreSurface As Integer = Convert.ToInt32(Fform1.NumericUpDown9.Value)
            Dim i_Cercles As Long
            Dim XC, YC As Double
            Dim Estimation_ast_texte As String
            ' Points are read in the value order left by the sort in C8b_LissagesDefinir.
            For i_Cercles = 1 To UBound(CarteEnCercles)
                With CarteEnCercles(i_Cercles)
                    XC = .CoordCercleEcran.X
                    YC = .CoordCercleEcran.Y
                    .ASTEstimations = C8r_LissagesCalculerTendance(XC, YC, OrdreSurface)
                    ' A positive residual means the point lies above the fitted surface.
                    .ASTResidus = .ValeurStatCercleSignee - .ASTEstimations
                End With
            Next

            '..Ajoute les valeurs résiduelles aux valeurs statistiques connues
            Estimation_ast_texte = ""
            ' Mid(Str(n), 2) drops the leading space that Str adds, so order 3 gives "3". The rate
            ' keeps its space and is rounded to one decimal.
            Estimation_ast_texte = RechercheResource("R376") + " [" + Fform1.ListBox1.SelectedItem + " " + RechercheResource("R377") + Mid(Str(OrdreSurface), 2) + " " + Str(Math.Round(TauxVarianceExpliquee(OrdreSurface), 1)) + "%]"
            AjouterVariable("Cercle", "ASTResidus", Estimation_ast_texte & "_R_", Estimation_ast_texte, "TypeRapport")
            DejaEnregistreNouvelleVariable = True 'Empêche de recharger et d'enregistrer une seconde fois la même variable
        End If

    End Sub


#Region "Huff"

    ''' <summary>
    ''' Runs the Huff variant. It loads weighted points, optionally computes pairwise influence
    ''' limits, builds the regular grid, fills each cell with the largest share of attraction,
    ''' classes the cells against fixed bounds, builds the mask and draws. NumericUpDown5 is forced
    ''' to 20 so that the tracer and legend use the same 20 classes as C9d_HuffDiscretiserZ.
    ''' </summary>
    Public Sub C9a_HuffLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        'MODULE DE LANCEMENT DE L'ALGORYTHME SUR LES GRADIENTS D'INFLUENCE DES TYPES HUFF

        TypeLissage = "Huff"

        Dim Message As String = ""

        Message = RechercheResource("R378") 'Gradients d'influence
        Fform1.GroupBox2.Text = Message

        ' YaTraceLimite is cleared just before its test, so limits are recomputed on each pass
        ' whenever CheckBox7 is checked.
        YaTraceLimite = False

        Fform1.NumericUpDown5.Value = 20

        ' C9b_HuffDefinir must run first, because the limits, the gradient and the point marks all
        ' read CarteEnCercles.
        C9b_HuffDefinir(TypeAffichage)
        If YaTraceLimite = False Then
            If Fform1.CheckBox7.Checked = True Then
                Fform1.Panel25.Show()
                C9e_HuffCalculLimitesInfluence()
                YaTraceLimite = True
            Else
                Fform1.Panel25.Hide()
            End If
        End If

        ' The grid comes before the gradient, because C9c_HuffCalculGradientInfluence reads
        ' MaillageElement and writes MaillageValeur.
        C8t_BatirCarroyage()

        C9c_HuffCalculGradientInfluence()

        C9d_HuffDiscretiserZ()

        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False
        C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)

        ' When the gradient fails, nothing is drawn, but the dialog and menu set-up below still
        ' run.
        Select Case ErreurCalculGradient
            Case False

                If YaAffichageMultiple Then
                    C8f_LissagesTracer("MetaFile", RegionHabillage, YaRegionHabillage)
                End If
                Call C8f_LissagesTracer(TypeAffichage, RegionHabillage, YaRegionHabillage)

            Case True
                MsgBox(RechercheResource("R379") & vbCrLf & RechercheResource("R380"), vbCritical) 'Surface calculée à partir de l'affichage actuel
        End Select

        Fform1.Panel12.Hide()

        Fform1.GroupBox19.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox19.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox19.Show()

        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.Button1.Enabled = True

    End Sub

    ''' <summary>
    ''' Loads into CarteEnCercles the matched units whose value in the column picked in ComboBox3 is
    ''' one of the values ticked in Panel30, or all matched units when none is ticked. Each kept
    ''' unit must have a value above 0 in variable NumVarSelectCercle, which becomes its attraction
    ''' weight.
    ''' </summary>
    Private Sub C9b_HuffDefinir(ByVal TypeAffichage As String)
        'Définit la taille du tableau, les couleurs de discrétisation
        'Copie dans le tableau CarteEnCercles les cercles AI et leurs valeurs

        '..Préparation des données variées de type Huff
        Dim nCalques As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ReDim CarteEnCercles(nCalques)
        Dim control
        control = Fform1.Panel30.Controls

        Dim cControlChecked As Long


        Dim i As Long
        ' The array has one slot more than the control count and is used from index 1, so every
        ' ticked value fits before it is trimmed.
        Dim LesVariablesSelectionnees() As String = New String(control.count) {}
        i = 0
        For Each elt In control
            If elt.CheckState = CheckState.Checked Then
                i = i + 1
                LesVariablesSelectionnees(i) = elt.text
            End If
        Next

        cControlChecked = i
        ReDim Preserve LesVariablesSelectionnees(cControlChecked)

        ' With nothing ticked and the combo not on the entry named by R381, the user is warned,
        ' but loading continues with every matched unit.
        If cControlChecked <= 0 And Fform1.ComboBox3.Text <> RechercheResource("R381") Then
            MsgBox(RechercheResource("R383") & vbCrLf & vbCrLf & RechercheResource("R384"))
        End If
        Dim NumIndex As Long
        ' The combo position is used as a variable number in ValeurStat. This relies on
        ' C9g_HuffListerVariablesNiveauxHierarchiques appending variables 1 to NumVarStat in
        ' order.
        NumIndex = Fform1.ComboBox3.SelectedIndex

        Dim ValeurStatCercle As String
        Dim Position_i_variable As Long
        Dim kCercle As Long, kAI As Long
        Dim GoTraiter As Boolean

        kCercle = 0

        With FondAI(CalqueCarteCercle)
            For kAI = 1 To nCalques
                With .DataCalque(kAI)

                    If .Stat.Matched = 1 Then
                        '..Les valeurs choisies par l'utilisateur sont sélectionnées ?
                        ValeurStatCercle = .Stat.ValeurStat(NumIndex)
                        GoTraiter = False
                        ' With no ticked value every matched unit passes this test.
                        If cControlChecked <= 0 Then
                            GoTraiter = True
                        Else
                            '..Boucle pour vérifier les variables à sélectionner selon les choix de l'utilisateur
                            For Position_i_variable = 1 To cControlChecked
                                ' The comparison is exact text, so "01" does not select "1". This
                                ' is why C9g_HuffListerNiveauxHierarchiques keeps each value's own
                                ' text on its checkbox.
                                If ValeurStatCercle = LesVariablesSelectionnees(Position_i_variable) Then
                                    '..Variable trouvée !
                                    GoTraiter = True
                                End If
                            Next
                        End If

                        If GoTraiter Then
                            ' Val gives 0 for missing or non-numeric text, so such units are
                            ' skipped along with zero and negative weights, and every kept weight
                            ' is positive.
                            If Val(.Stat.ValeurStat(NumVarSelectCercle)) <= 0 Then
                                'Ignorer la valeur
                            Else
                                kCercle = kCercle + 1
                                CarteEnCercles(kCercle).IdenCercle = .Iden
                                CarteEnCercles(kCercle).NomCercle = .Stat.Nom
                                CarteEnCercles(kCercle).CoordCercleAI.X = .CoordAI(1).X
                                CarteEnCercles(kCercle).CoordCercleAI.Y = .CoordAI(1).Y
                                CarteEnCercles(kCercle).CoordCercleEcran.X = .CoordEcran(1).X
                                CarteEnCercles(kCercle).CoordCercleEcran.Y = .CoordEcran(1).Y
                                CarteEnCercles(kCercle).ValeurStatCercleSignee = Val(.Stat.ValeurStat(NumVarSelectCercle))
                            End If
                        End If

                    End If
                End With
            Next
        End With
        ' The array is trimmed to the kept count; with none kept its upper bound is 0 and the
        ' later loops do nothing.
        ReDim Preserve CarteEnCercles(kCercle)

    End Sub
    ''' <summary>
    ''' For each cell centre, every point i gets weight wᵢ = Zᵢ × dᵢ^(-λ), where d is the pixel
    ''' distance, and the cell value is the largest wᵢ divided by the sum of all weights. With
    ''' positive weights the result lies between 0 and 1, the range of the fixed Huff bounds. For
    ''' example, weights 1 and 1 at distances 1 and 2 with λ 2 give 1 and 0.25, sum 1.25, shares 0.8
    ''' and 0.2, so the cell value is 0.8.
    ''' </summary>
    Private Sub C9c_HuffCalculGradientInfluence()

        'Calcule les gradients d'influence sur le carroyage

        ErreurCalculGradient = False

        Dim Control_Cercles As Long
        ' The point arrays are copied into local arrays that are indexed from 1.
        Control_Cercles = UBound(CarteEnCercles)

        Dim i As Long
        Dim Coef_A, Valeur_Coeff_Huff As Double
        Dim Parametre_R_Huff As Double

        Dim Coor_Cercle_Zxsig(), Coor_Cercle_Zysig() As Double
        Dim Coor_Cercle_Zsig() As Double
        Dim IdenCercle(), NomCercle() As String
        Dim Etat_Cercle() As Long
        Dim XC2, YC2 As Double
        Dim C_Huff As Double
        Dim Z_Huff As Double

        ReDim Coor_Cercle_Zxsig(Control_Cercles)
        ReDim Coor_Cercle_Zysig(Control_Cercles)
        ReDim Coor_Cercle_Zsig(Control_Cercles)
        ReDim IdenCercle(Control_Cercles)
        ReDim NomCercle(Control_Cercles)
        ReDim Etat_Cercle(Control_Cercles)

        Control_Cercles = UBound(CarteEnCercles)
        For i = 1 To Control_Cercles
            With CarteEnCercles(i)
                Coor_Cercle_Zxsig(i) = .CoordCercleEcran.X
                Coor_Cercle_Zysig(i) = .CoordCercleEcran.Y
                Coor_Cercle_Zsig(i) = .ValeurStatCercleSignee
                IdenCercle(i) = .IdenCercle
                NomCercle(i) = .NomCercle
            End With
        Next

        '..Maille de calcul du gradient
        Dim maillex As Rectangle, XC As Double, YC As Double, XCpost As Double, YCpost As Double
        ' All cells of the regular grid share one size, so the centre offset is half of the first
        ' cell.
        maillex = MaillageElement(1)
        XC = maillex.Width / 2
        YC = maillex.Height / 2

        ' Val of empty or non-numeric text is 0, which becomes the exponent 2; values above 5 are
        ' capped at 5, and a negative entry is kept as typed.
        Valeur_Coeff_Huff = Val(Fform1.ComboBox2.Text)
        Select Case Valeur_Coeff_Huff
            Case Is = 0
                Valeur_Coeff_Huff = 2
            Case Is > 5
                Valeur_Coeff_Huff = 5
        End Select
        ' The exponent is negated so that attraction falls with distance.
        Parametre_R_Huff = Valeur_Coeff_Huff * (-1)

        Dim kDetail As Long = 0
        Dim PopupInfo As String = RechercheResource("R520")
        BarreInitialiser(nCellules)
        Fform1.Label44.Text = PopupInfo
        Fform1.Label44.Show()
        ' A progress bar runs over the cells while this loop works.
        While kDetail < nCellules
            If (kDetail / 100) = kDetail / 100 Then
                BarreMAJ(kDetail)
            End If
            kDetail += 1

            maillex = MaillageElement(kDetail)
            XCpost = maillex.X + XC
            YCpost = maillex.Y + YC
            ' First pass over the points: Coef_A becomes the sum of all weights at this cell
            ' centre.
            Coef_A = 0
            For i = 1 To Control_Cercles
                XC2 = Coor_Cercle_Zxsig(i) - XCpost
                YC2 = Coor_Cercle_Zysig(i) - YCpost
                If XC2 * XC2 + YC2 * YC2 < 0 Then
                    ErreurCalculGradient = True
                    Exit Sub
                Else
                    Z_Huff = Math.Sqrt(XC2 * XC2 + YC2 * YC2)
                    ' At distance 0, 0 raised to a negative power gives positive infinity in .NET,
                    ' so a cell centre lying on a point makes Coef_A infinite.
                    Z_Huff = Z_Huff ^ Parametre_R_Huff
                End If
                Coef_A = Coef_A + Coor_Cercle_Zsig(i) * Z_Huff
            Next

            C_Huff = 0
            For i = 1 To Control_Cercles
                XC2 = Coor_Cercle_Zxsig(i) - XCpost
                YC2 = Coor_Cercle_Zysig(i) - YCpost
                If XC2 * XC2 + YC2 * YC2 < 0 Then
                    ErreurCalculGradient = True
                    Exit Sub
                Else
                    Z_Huff = Math.Sqrt(XC2 * XC2 + YC2 * YC2)
                    Z_Huff = Z_Huff ^ Parametre_R_Huff
                    ' A zero sum of weights ends the gradient with ErreurCalculGradient set, and
                    ' C9a_HuffLancer then shows a message instead of drawing.
                    If Coef_A = 0 Then
                        ErreurCalculGradient = True
                        Exit Sub
                    End If
                    ' The share of point i is its weight divided by the sum.
                    Z_Huff = Coor_Cercle_Zsig(i) * Z_Huff / Coef_A
                    ' When the centre lies on point i, its share is infinity divided by infinity,
                    ' which is NaN; it is set to 1, while the other points get finite / infinity =
                    ' 0, so that cell takes the value 1.
                    If Double.IsNaN(Z_Huff) Then Z_Huff = 1
                    If C_Huff < Z_Huff Then C_Huff = Z_Huff
                End If
            Next

            ' Only the largest share is kept, not which point produced it.
            MaillageValeur(kDetail) = C_Huff

        End While
        Fform1.Label44.Text = ""
        Fform1.Label44.Hide()
        BarreFermer()

        ' With CheckBox33 checked, the grid values are copied at every unit of the circle layer
        ' into the data table. That routine then unticks the box.
        If Fform1.CheckBox33.CheckState = CheckState.Checked Then
            C9c_HuffEstimGradientInfluence()
        End If

        TexteMethode = ""

        '..Calcule TexteMéthode global (avant de créer une légende séparée pour la surface)
        '..Affiche dans la légende
        TexteMethode = RechercheResource("R378") & vbCrLf
        TexteMethode &= RechercheResource("R385") & Str(Math.Round(Valeur_Coeff_Huff, 2))

        Dim control
        ' When the combo is not on the entry named by R381, the legend text lists every ticked
        ' value, each in brackets.
        If Fform1.ComboBox3.Text <> RechercheResource("R381") Then
            TexteMethode &= vbCrLf & RechercheResource("R382") & " "
            control = Fform1.Panel30.Controls
            For Each elt In control
                If elt.CheckState = CheckState.Checked Then
                    TexteMethode = TexteMethode + " [" + elt.text + "]"
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Classes each cell's attraction share into 20 classes with fixed bounds, narrower toward 1 so
    ''' that areas of strong dominance are split more finely. The class rule is the same as in
    ''' C8e_LissageDiscretiserZ.
    ''' </summary>
    Private Sub C9d_HuffDiscretiserZ()

        'Discrétisation Huff
        Dim Nombre As Integer
        Dim i As Long
        Dim position As Long
        Dim ValeurLissage As Double
        Dim classe As Long
        Dim nCouleurs(20) As Long

        ReDim MaillageElementClasse(nCellules)

        ' Nombre is fixed at 20 to match nNiveauxCouleurs for Huff in C8f_LissagesTracer and the
        ' value C9a_HuffLancer puts in NumericUpDown5.
        Nombre = 20
        ReDim Born(Nombre)

        ' Bounds step by 0.05 up to 0.9, then by 0.025 and finally by 0.015 and 0.01 to 1; class 1
        ' covers 0 to 0.2.
        Born(0) = 0
        Born(1) = 0.2
        Born(2) = 0.25
        Born(3) = 0.3
        Born(4) = 0.35
        Born(5) = 0.4
        Born(6) = 0.45
        Born(7) = 0.5
        Born(8) = 0.55
        Born(9) = 0.6
        Born(10) = 0.65
        Born(11) = 0.7
        Born(12) = 0.75
        Born(13) = 0.8
        Born(14) = 0.85
        Born(15) = 0.9
        Born(16) = 0.925
        Born(17) = 0.95
        Born(18) = 0.975
        Born(19) = 0.99
        Born(20) = 1

        ' For example, 0.93 is above 0.925 (Born(16)) and not above 0.95 (Born(17)), so it takes
        ' class 17; 0.1 takes class 1 and exactly 1 takes class 20.
        For i = 1 To nCellules
            ValeurLissage = MaillageValeur(i)
            classe = -1
            ' Shares above 1 or below 0 are clamped into the end classes.
            If ValeurLissage > Born(Nombre) Then
                '..Valeur trop grande
                classe = Nombre
            ElseIf ValeurLissage < Born(0) Then
                '..Valeur trop petite
                classe = 1
            Else
                For position = 1 To Nombre
                    If ValeurLissage <= Born(position) Then
                        classe = position
                        Exit For
                    End If
                Next
            End If
            MaillageElementClasse(i) = classe
            nCouleurs(classe) = nCouleurs(classe) + 1
        Next


    End Sub

    ''' <summary>
    ''' Classifies a sample point for the limit tracing of pair (i, j) and returns 2 or 3. It
    ''' returns 2 if the point is outside the screen extent, within PRECI of any point on both axes,
    ''' or if some point other than i and j attracts it more than i does; otherwise 3. Attraction
    ''' here is AHuff / distance. Because the caller has already raised each weight to 1 / λ, this
    ''' ranks points the same way as weight / distance^λ. On ErreurCalculLimite the result stays 0.
    ''' </summary>
    Private Function C9f_HuffTypeAttraction(ByVal XX As Double, ByVal YY As Double, ByVal i As Long, ByVal j As Long, ByVal NC As Long, ByVal PRECI As Double, ByVal X0 As Double, ByVal X1 As Double, ByVal Y0 As Double, ByVal Y1 As Double, ByVal XHuff() As Double, ByVal YHuff() As Double, ByVal AHuff() As Double) As Long

        'GESTION DES CRITERES DE DUREE ET DE DISTANCE MAXI/MINI

        Dim chuff() As Double, Resultat As Long

        ' The default 0 is what the caller receives when the error jump skips both result
        ' assignments.
        Resultat = 0

        ReDim chuff(NC)

        Dim k As Long

        ' Points outside the drawn extent count as not on the limit, so the traced curves stop at
        ' the map edge.
        If XX > X1 Or XX < X0 Then
            GoTo LimiteEcranSortie
        End If
        If YY > Y1 Or YY < Y0 Then
            GoTo LimiteEcranSortie
        End If

        For k = 1 To NC
            ' A sample within PRECI of a point on both axes is treated as off the limit, so the
            ' caller never divides by a near-zero distance.
            If Math.Abs(XX - XHuff(k)) < PRECI And Math.Abs(YY - YHuff(k)) < PRECI Then
                GoTo LimiteEcranSortie
            End If
            If (XX - XHuff(k)) ^ 2 + (YY - YHuff(k)) ^ 2 <= 0 Then
                ErreurCalculLimite = True
                GoTo Fin_C9f_HuffTypeAttraction
            End If
            ' chuff(k) is the attraction of point k at the sample.
            chuff(k) = AHuff(k) / Math.Sqrt((XX - XHuff(k)) ^ 2 + (YY - YHuff(k)) ^ 2)
        Next

        Dim t As Long
        ' Only point i is compared with the others. The callers sample where i and j attract
        ' equally, so checking i is enough.
        For t = 1 To NC
            If t = i Or t = j Then
            Else
                If chuff(i) < chuff(t) Then
                    GoTo LimiteEcranSortie
                End If
            End If

        Next

        ' Result 3 means that i and j dominate this sample, so it lies on their shared boundary.
        Resultat = 3

        GoTo Fin_C9f_HuffTypeAttraction

LimiteEcranSortie:

        Resultat = 2

Fin_C9f_HuffTypeAttraction:
        ' The function name is assigned at a single exit label, reached by every path.
        C9f_HuffTypeAttraction = Resultat

    End Function

    ''' <summary>
    ''' Traces, for each pair of points (i, j), the curve where both attract equally, and keeps the
    ''' parts where no third point attracts more. The curve is the perpendicular bisector when the
    ''' adjusted weights are equal, and otherwise the circle of points whose distance ratio to i and
    ''' j equals the weight ratio. Samples are taken along the curve, C9f_HuffTypeAttraction
    ''' classifies each one, and each change is refined by bisection. Records go into Limites in
    ''' screen pixels and into LimitesPost in map units.
    ''' </summary>
    Public Sub C9e_HuffCalculLimitesInfluence()

        'Calcule les Limites d'influence 1/2 d'attraction commerciale
        'Calcule seulement les limites adjacentes
        '2 axes de forces d'attraction sont comparés

        ErreurCalculLimite = False

        ' Limites is reset to two slots and grows by 1000 as records are appended from index 1.
        ' The code 2 means draw a line to the point, 3 means start a line at the point, and 9 is a
        ' four-value marker record.
        ReDim Limites(1)

        Dim Control_Cercles As Long
        Control_Cercles = UBound(CarteEnCercles)

        Dim i As Long
        Dim Valeur_Coeff_Huff As Double
        Dim Nombre_Limites As Long
        Dim PremierPoint As Long

        Dim Coor_Cercle_Zxsig(), Coor_Cercle_Zysig() As Double
        Dim Coor_Cercle_Zsig() As Double
        Dim IdenCercle(), NomCercle() As String
        Dim pi2 As Double
        Dim DistMini As Double
        Dim NbreDecoup, NbreDecoup2, NbreDecoup3, Jpos As Long
        Dim xMiliFix, yMiliFix, xBorne, yBorne As Double

        ReDim Coor_Cercle_Zxsig(Control_Cercles)
        ReDim Coor_Cercle_Zysig(Control_Cercles)
        ReDim Coor_Cercle_Zsig(Control_Cercles)
        ReDim IdenCercle(Control_Cercles)
        ReDim NomCercle(Control_Cercles)

        ' The point arrays are copied into local arrays indexed from 1, so the weight changes
        ' below do not touch CarteEnCercles.
        For i = 1 To Control_Cercles
            With CarteEnCercles(i)
                Coor_Cercle_Zxsig(i) = .CoordCercleEcran.X
                Coor_Cercle_Zysig(i) = .CoordCercleEcran.Y
                Coor_Cercle_Zsig(i) = .ValeurStatCercleSignee
                IdenCercle(i) = .IdenCercle
                NomCercle(i) = .NomCercle
            End With
        Next

        '..Bornes d'affichage de la carte
        Dim X2DebXTous As Double, X2FinXTous As Double, X2DebYTous As Double, X2FinYTous As Double
        ' The search is limited to the screen extent of all layers, the same extent as the grid.
        X2DebXTous = XminEcranTousCalques
        X2FinXTous = XmaxEcranTousCalques
        X2DebYTous = YminEcranTousCalques
        X2FinYTous = YmaxEcranTousCalques

        '..Valeur du paramètre de calcul de la force d'attraction (d'influence)
        Valeur_Coeff_Huff = Val(Fform1.ComboBox2.Text)
        ' The exponent is clamped as in C9c_HuffCalculGradientInfluence, so both use the same λ.
        Select Case Valeur_Coeff_Huff
            Case Is = 0
                Valeur_Coeff_Huff = 2
            Case Is > 5
                Valeur_Coeff_Huff = 5 'Valeur max (selon Huff)
        End Select

        '..Erreur mini
        Dim Erreur, DecDroite, NumDecoupagLimite As Double
        ' Erreur is both the bisection tolerance in pixels and the PRECI passed to
        ' C9f_HuffTypeAttraction.
        Erreur = 0.01
        DecDroite = 50
        ' NumDecoupagLimite is the sampling step in pixels, at least 1. For example, an extent 900
        ' wide gives 18 here, and the pair code below recomputes it with 150, giving 6.
        NumDecoupagLimite = Int((X2FinXTous - X2DebXTous) / DecDroite)
        If NumDecoupagLimite <= 0 Then NumDecoupagLimite = 1

        '..Un degré en radians
        pi2 = 3.1415927 / 180

        '..Calcule le centre de la zone de recherche (comparaison des cercles entre eux)
        Dim xmo, ymo As Double
        ' xmo and ymo mark the centre of the extent, and DistMini is half its diagonal. For
        ' example, an 800 × 600 extent gives 500. Any point of the extent lies within DistMini of
        ' the centre.
        xmo = (X2DebXTous + X2FinXTous) / 2
        ymo = (X2DebYTous + X2FinYTous) / 2
        If (X2FinXTous - xmo) ^ 2 + (X2FinYTous - ymo) ^ 2 < 0 Then
            ErreurCalculLimite = True
            Exit Sub
        Else
            DistMini = Math.Sqrt((X2FinXTous - xmo) ^ 2 + (X2FinYTous - ymo) ^ 2)
        End If

        ' Raising each weight to 1 / λ lets equal attraction Zᵢ / dᵢ^λ be written as Zᵢ^(1/λ) /
        ' dᵢ, which is the circle-of-ratio form used below. For λ = 1 nothing changes.
        If Valeur_Coeff_Huff <> 1 Then
            If Valeur_Coeff_Huff = 0 Then
                ErreurCalculLimite = True
                Exit Sub
            End If
            Dim Exposant2 As Double = 1 / Valeur_Coeff_Huff
            Dim JJJ As Long
            For JJJ = 1 To Control_Cercles
                Coor_Cercle_Zsig(JJJ) = Coor_Cercle_Zsig(JJJ) ^ Exposant2
            Next
        End If

        ' 1. Ouvre la table de lecture des cercles

        Dim Message As String
        Message = RechercheResource("R521") 'Calcul des limites d'influence
        ' The progress bar advances once per first point of a pair, so it runs from 1 to the point
        ' count - 1.
        BarreInitialiser(Control_Cercles - 1)
        Fform1.Label44.Text = Message
        Fform1.Label44.Show()

        ' Each unordered pair is handled once, with i < j.
        For i = 1 To Control_Cercles - 1
            BarreMAJ(i)

            Dim Ipos As Long = i + 1
            Dim NomCercle_Init As String
            If NomCercle(i) <> "" Then
                NomCercle_Init = RTrim(NomCercle(i))
            Else
                NomCercle_Init = RTrim(IdenCercle(i))
            End If
            Dim Precisions As String = ""

            Precisions = RechercheResource("R386") & " " & NomCercle_Init & " " & RechercheResource("R387")
            Fform1.Label44.Text = Precisions & "                                                            "

            '.......  Boucle des Cercles par rapport i-1
            Dim NomCercle_Autres As String
            Dim j As Long
            For j = Ipos To Control_Cercles
                If NomCercle(i) <> "" Then
                    NomCercle_Autres = RTrim(NomCercle(j))
                Else
                    NomCercle_Autres = RTrim(IdenCercle(j))
                End If
                ' PremierPoint allows one marker record per pair, written at the first crossing
                ' found on its curve.
                PremierPoint = 1

                ' Equal adjusted weights make equal attraction mean equal distance, so the curve
                ' is the perpendicular bisector of the segment joining the two points.
                If Coor_Cercle_Zsig(i) = Coor_Cercle_Zsig(j) Then
                    ' Point d'intersection = milieu de la droite joignant les 2 centroïdes.
                    ' Calcul de la distance d_i_j entre les 2 points.

                    Dim d_i_j, xMilieu, yMilieu, p2, p3 As Double
                    Dim croxj, croyj As Double
                    ' croxj and croyj form the vector from point i to point j.
                    croxj = Coor_Cercle_Zxsig(j) - Coor_Cercle_Zxsig(i)
                    croyj = Coor_Cercle_Zysig(j) - Coor_Cercle_Zysig(i)
                    If croxj ^ 2 + croyj ^ 2 < 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    Else
                        d_i_j = Math.Sqrt(croxj ^ 2 + croyj ^ 2)
                    End If

                    ' Coordonnées du point milieu
                    xMilieu = (Coor_Cercle_Zxsig(i) + Coor_Cercle_Zxsig(j)) / 2
                    yMilieu = (Coor_Cercle_Zysig(i) + Coor_Cercle_Zysig(j)) / 2

                    If d_i_j = 0 Then
                        ErreurCalculLimite = True
                        Fform1.Label44.Text = ""
                        Fform1.Label44.Hide()
                        BarreFermer()
                        Exit Sub
                    End If

                    ' Coordonnées du vecteur perpendiculaire à la droite IJ
                    p2 = -croyj / d_i_j
                    ' (p2, p3) is the unit vector perpendicular to i → j. For example, i at (0, 0)
                    ' and j at (3, 4) give a length of 5 and the vector (-0.8, 0.6).
                    p3 = croxj / d_i_j

                    ' Définit la largeur de balayage
                    If DecDroite * 3 = 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    End If

                    ' The bisector is sampled three times more coarsely than the base value. For
                    ' example, an extent 900 wide gives a step of 6 pixels.
                    NumDecoupagLimite = Int((X2FinXTous - X2DebXTous) / (DecDroite * 3))
                    If NumDecoupagLimite <= 0 Then NumDecoupagLimite = 1
                    If NumDecoupagLimite * 3 = 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    End If

                    Dim NombreDecoupage1 As Long, StepDecoupage1 As Double
                    ' Samples run along the bisector from -2 × DistMini to +2 × DistMini around
                    ' the midpoint, which reaches the whole extent wherever the midpoint lies. For
                    ' example, DistMini 500 and step 6 give 333 samples.
                    NombreDecoupage1 = Int(4 * DistMini / NumDecoupagLimite)
                    StepDecoupage1 = NumDecoupagLimite

                    NumDecoupagLimite = Int((X2FinXTous - X2DebXTous) / (DecDroite * 3))
                    If NumDecoupagLimite <= 0 Then NumDecoupagLimite = 1

                    Dim pi5, AlongPerpendiculaire, PositiveLimite, NegativeLimite As Double
                    Dim pi1 As Long
                    ' NbreDecoup starts at 2 (off the limit), so the first sample that returns 3
                    ' counts as a change.
                    NbreDecoup = 2
                    pi5 = -2 * DistMini

                    ' pi5 is the signed distance of the sample from the midpoint along the
                    ' bisector.
                    For pi1 = 1 To NombreDecoupage1
                        pi5 = pi5 + StepDecoupage1
                        xMiliFix = xMilieu + p2 * pi5
                        yMiliFix = yMilieu + p3 * pi5
                        Jpos = NbreDecoup
                        NbreDecoup = C9f_HuffTypeAttraction(xMiliFix, yMiliFix, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig)
                        If ErreurCalculLimite = True Then GoTo Sortie_Error
                        ' A change between the previous and current sample means the limit is
                        ' crossed between them. NegativeLimite keeps the side with the old result,
                        ' and the interval is halved until it is shorter than Erreur.
                        If NbreDecoup <> Jpos Then
                            PositiveLimite = pi5
                            NegativeLimite = pi5 - StepDecoupage1
                            ' The loop leaves xBorne and yBorne at the last midpoint computed,
                            ' which is within Erreur of the crossing.
                            Do
                                AlongPerpendiculaire = (NegativeLimite + PositiveLimite) / 2
                                xBorne = xMilieu + p2 * AlongPerpendiculaire
                                yBorne = yMilieu + p3 * AlongPerpendiculaire
                                If Math.Abs(NegativeLimite - PositiveLimite) < Erreur Then Exit Do

                                NbreDecoup3 = C9f_HuffTypeAttraction(xBorne, yBorne, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig)
                                If ErreurCalculLimite = True Then GoTo Sortie_Error

                                If NbreDecoup3 <> Jpos Then
                                    PositiveLimite = AlongPerpendiculaire
                                Else
                                    NegativeLimite = AlongPerpendiculaire
                                End If
                            Loop
                            ' The record code is the new result, so entering a part of the curve
                            ' writes 3 (start a line) and leaving it writes 2 (end the line at the
                            ' crossing).
                            NbreDecoup2 = NbreDecoup
                            '..Affiche le point "limite" quand la courbe passe par le point médian entre A et B
                            If PremierPoint = 1 Then
                                PremierPoint = 0
                                ' The marker is written only if the midpoint of the two points is
                                ' itself on a dominant part of the limit. It holds 9, the midpoint
                                ' and the adjusted weight of i, and LimitesPost gets no fourth
                                ' value.
                                If C9f_HuffTypeAttraction(xMilieu, yMilieu, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig) = 3 Then
                                    If ErreurCalculLimite = True Then GoTo Sortie_Error
                                    Nombre_Limites = Nombre_Limites + 1
                                    ' Growing by 1000 when fewer than four free slots remain keeps
                                    ' room for the four values written next. LimitesPost is
                                    ' resized to the same bound each time.
                                    If Nombre_Limites + 4 > UBound(Limites) Then
                                        ReDim Preserve Limites(UBound(Limites) + 1000)
                                        ReDim Preserve LimitesPost(UBound(Limites))
                                    End If
                                    Limites(Nombre_Limites) = 9
                                    LimitesPost(Nombre_Limites) = 9

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = xMilieu
                                    LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(xMilieu)

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = yMilieu
                                    LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yMilieu)

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = Coor_Cercle_Zsig(i)

                                End If
                            End If
                            ' Three values per crossing record: the code, then X and Y.
                            Nombre_Limites = Nombre_Limites + 1
                            If Nombre_Limites + 3 > UBound(Limites) Then
                                ReDim Preserve Limites(UBound(Limites) + 1000)
                                ReDim Preserve LimitesPost(UBound(Limites))
                            End If
                            Limites(Nombre_Limites) = NbreDecoup2
                            LimitesPost(Nombre_Limites) = NbreDecoup2

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = xBorne
                            LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(xBorne)

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = yBorne
                            LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yBorne)
                        End If

                        ' Each sample inside a dominant part also adds a line-to record, so the
                        ' tracer joins successive samples into a polyline along the curve.
                        If NbreDecoup <> 2 Then
                            NbreDecoup2 = 2
                            Nombre_Limites = Nombre_Limites + 1
                            If Nombre_Limites + 3 > UBound(Limites) Then
                                ReDim Preserve Limites(UBound(Limites) + 1000)
                                ReDim Preserve LimitesPost(UBound(Limites))
                            End If
                            Limites(Nombre_Limites) = NbreDecoup2
                            LimitesPost(Nombre_Limites) = NbreDecoup2

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = xMiliFix
                            LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(xMiliFix)

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = yMiliFix
                            LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yMiliFix)
                        End If
                    Next
                Else
                    If Coor_Cercle_Zsig(i) - Coor_Cercle_Zsig(j) = 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    ElseIf Coor_Cercle_Zsig(i) + Coor_Cercle_Zsig(j) = 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    End If

                    Dim xint1A, xint1B, yint1A, yint1B, xint1, yint1 As Double
                    Dim xint2A, xint2B, yint2A, yint2B, xint2, yint2 As Double
                    Dim xc, yc, DistxcycMax, ss3 As Double
                    Dim DistxcycC2 As Double

                    ' xint1 and yint1 give the point dividing i → j externally in the ratio of the
                    ' weights, and xint2 and yint2 the point dividing it internally. These two
                    ' points are the ends of a diameter of the equal-attraction circle.
                    xint1A = Coor_Cercle_Zsig(i) * Coor_Cercle_Zxsig(j) : xint1B = Coor_Cercle_Zsig(j) * Coor_Cercle_Zxsig(i)
                    xint2A = Coor_Cercle_Zsig(i) * Coor_Cercle_Zxsig(j) : xint2B = Coor_Cercle_Zsig(j) * Coor_Cercle_Zxsig(i)
                    yint1A = Coor_Cercle_Zsig(i) * Coor_Cercle_Zysig(j) : yint1B = Coor_Cercle_Zsig(j) * Coor_Cercle_Zysig(i)
                    yint2A = Coor_Cercle_Zsig(i) * Coor_Cercle_Zysig(j) : yint2B = Coor_Cercle_Zsig(j) * Coor_Cercle_Zysig(i)

                    ' For example, i at (0, 0), j at (3, 0), weights 2 and 1: the external point
                    ' is (2·3 - 1·0) / (2 - 1) = 6 and the internal one is 6 / 3 = 2, so the
                    ' circle has centre 4 and radius 2; at (2, 0) the distances are 2 and 1,
                    ' matching the ratio 2.
                    xint1 = (xint1A - xint1B) / (Coor_Cercle_Zsig(i) - Coor_Cercle_Zsig(j))
                    xint2 = (xint2A + xint2B) / (Coor_Cercle_Zsig(i) + Coor_Cercle_Zsig(j))
                    yint1 = (yint1A - yint1B) / (Coor_Cercle_Zsig(i) - Coor_Cercle_Zsig(j))
                    yint2 = (yint2A + yint2B) / (Coor_Cercle_Zsig(i) + Coor_Cercle_Zsig(j))

                    ' The circle's centre is the midpoint of the two division points.
                    xc = (xint1 + xint2) / 2 'Point Milieu
                    yc = (yint1 + yint2) / 2 'Point Milieu

                    'Rayon du cercle
                    If (xint1 - xc) ^ 2 + (yint1 - yc) ^ 2 < 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    Else
                        ' The radius is half the distance between the two division points.
                        DistxcycMax = Math.Sqrt((xint1 - xc) ^ 2 + (yint1 - yc) ^ 2) 'Rayon du cercle
                    End If

                    If (xc - xmo) ^ 2 + (yc - ymo) ^ 2 < 0 Then
                        ErreurCalculLimite = True
                        Exit Sub
                    Else
                        ' ss3 is the distance from the circle centre to the centre of the extent,
                        ' used to decide how much of the circle can fall inside the extent.
                        ss3 = Math.Sqrt((xc - xmo) ^ 2 + (yc - ymo) ^ 2) 'Distance entre le point Milieu et le centre de la zone
                    End If

                    Dim AngleDepart, dd5 As Double
                    ' A circle centre at least DistMini from the extent centre can only meet the
                    ' extent on the arc facing it, so only that arc is sampled. A nearer centre
                    ' has its whole circle sampled.
                    Dim NombreDecoupage6 As Long

                    'Si la distance au centre de la zone n'est pas inférieure à la distance DistMini
                    If Not (ss3 < DistMini) Then
                        'Calcule la portion du cercle tournée vers le centre de la zone
                        If ss3 ^ 2 - DistMini ^ 2 <= 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        Else
                            ' The half-angle is atan(DistMini / √(ss3² - DistMini²)), the angle at
                            ' which a disc of radius DistMini around the extent centre is seen
                            ' from the circle centre. For example, ss3 1000 and DistMini 500 give
                            ' 30°.
                            DistxcycC2 = Math.Atan(DistMini / Math.Sqrt(ss3 ^ 2 - DistMini ^ 2))
                        End If

                        Dim a3, b3, AlphaProche As Double
                        ' AlphaProche is the direction from the circle centre to the extent
                        ' centre; adding π when a3 < 0 extends Atan to the left half-plane.
                        a3 = xmo - xc
                        b3 = ymo - yc
                        If a3 = 0 Then
                            If b3 > 0 Then AlphaProche = 3.1415927 / 2
                            If b3 < 0 Then AlphaProche = -3.1415927 / 2
                        Else
                            If a3 = 0 Then
                                ErreurCalculLimite = True
                                Exit Sub
                            End If
                            AlphaProche = Math.Atan(b3 / a3)
                            If a3 < 0 Then AlphaProche = AlphaProche + 3.1415927
                        End If
                        ' Angle de départ permettant de déterminer les coordonnées de l'arc de cercle.
                        AngleDepart = AlphaProche - DistxcycC2
                        ' The arc starts one half-angle before the direction of the extent centre.
                        If DistxcycMax = 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        End If
                        ' The angular step is the pixel step divided by the radius, so samples are
                        ' about NumDecoupagLimite pixels apart along the arc.
                        dd5 = NumDecoupagLimite / DistxcycMax
                        If dd5 = 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        End If
                        ' For example, radius 100 and step 6 give 0.06 rad, and a half-angle of
                        ' 0.5236 gives Int(1.0472 / 0.06) + 1 = 18 samples.
                        NombreDecoupage6 = Int(2 * DistxcycC2 / dd5) + 1

                    Else
                        'Le centre de la zone est proche : tout le cercle est parcouru
                        AngleDepart = 0
                        ' The full circle starts with a 5° step, reduced when that would put
                        ' samples more than NumDecoupagLimite pixels apart.
                        dd5 = 5 * pi2
                        If DistxcycMax = 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        End If
                        ' For example, radius 200 gives 200 × 0.0873 = 17.45 pixels for 5°, which
                        ' is more than a step of 6, so the step becomes 0.03 rad.
                        If DistxcycMax * dd5 > NumDecoupagLimite Then dd5 = NumDecoupagLimite / DistxcycMax
                        If dd5 = 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        End If
                        If dd5 = 0 Then
                            ErreurCalculLimite = True
                            Exit Sub
                        End If
                        ' With 0.03 rad this gives Int(6.2832 / 0.03) + 1 = 210 samples around the
                        ' circle.
                        NombreDecoupage6 = Int(360 * pi2 / dd5) + 1
                    End If

                    'Cercle
                    Dim pk As Long
                    Dim BaseCercle, ff, ff0, d0 As Double

                    ' The walk starts off the limit, so the first dominant sample opens a line.
                    NbreDecoup = 2
                    BaseCercle = AngleDepart
                    ' The first sample is one step past AngleDepart.
                    For pk = 1 To NombreDecoupage6
                        Jpos = NbreDecoup
                        BaseCercle = BaseCercle + dd5

                        ' Each sample is a point on the circle at angle BaseCercle.
                        xMiliFix = xc + DistxcycMax * Math.Cos(BaseCercle)
                        yMiliFix = yc + DistxcycMax * Math.Sin(BaseCercle)

                        NbreDecoup = C9f_HuffTypeAttraction(xMiliFix, yMiliFix, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig)
                        If ErreurCalculLimite = True Then GoTo Sortie_Error

                        ' A crossing is bisected over the angle until the arc between the two ends
                        ' is shorter than Erreur pixels.
                        If NbreDecoup <> Jpos Then
                            ff = BaseCercle
                            ff0 = BaseCercle - dd5
                            Do
                                d0 = (ff + ff0) / 2
                                xBorne = xc + DistxcycMax * Math.Cos(d0)
                                yBorne = yc + DistxcycMax * Math.Sin(d0)
                                If DistxcycMax * (ff - ff0) < Erreur Then Exit Do

                                NbreDecoup3 = C9f_HuffTypeAttraction(xBorne, yBorne, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig)
                                If ErreurCalculLimite = True Then GoTo Sortie_Error
                                If NbreDecoup3 <> Jpos Then
                                    ff = d0
                                Else
                                    ff0 = d0
                                End If
                            Loop
                            ' Crossing records follow the same scheme as on the bisector: 3 when
                            ' entering a dominant arc and 2 when leaving it.
                            NbreDecoup2 = NbreDecoup

                            If PremierPoint = 1 Then
                                PremierPoint = 0
                                Dim fi8 As Double, fi10 As Double, Xres As Double, yres As Double
                                If (xc - Coor_Cercle_Zxsig(j)) ^ 2 + (yc - Coor_Cercle_Zysig(j)) ^ 2 < 0 Then
                                    ErreurCalculLimite = True
                                    Exit Sub
                                End If
                                ' fi10 is the distance from the circle centre to point j.
                                fi10 = Math.Sqrt((xc - Coor_Cercle_Zxsig(j)) ^ 2 + (yc - Coor_Cercle_Zysig(j)) ^ 2)

                                If fi10 = 0 Then
                                    ErreurCalculLimite = True
                                    Exit Sub
                                End If
                                'Trouve la position du point sur le cercle
                                fi8 = DistxcycMax / fi10
                                ' Xres and yres are the point on the circle along the ray from its
                                ' centre toward j, used as the pair's marker position.
                                Xres = xc + (Coor_Cercle_Zxsig(j) - xc) * fi8
                                yres = yc + (Coor_Cercle_Zysig(j) - yc) * fi8

                                ' The marker is written only if that point is dominated by the
                                ' pair. Its fourth value is the adjusted weight of i divided by
                                ' its distance to the point, that is the attraction of i there.
                                If C9f_HuffTypeAttraction(Xres, yres, i, j, Control_Cercles, Erreur, X2DebXTous, X2FinXTous, X2DebYTous, X2FinYTous, Coor_Cercle_Zxsig, Coor_Cercle_Zysig, Coor_Cercle_Zsig) = 3 Then
                                    If ErreurCalculLimite = True Then GoTo Sortie_Error

                                    If (Coor_Cercle_Zxsig(i) - Xres) ^ 2 + (Coor_Cercle_Zysig(i) - yres) ^ 2 < 0 Then
                                        ErreurCalculLimite = True
                                        Exit Sub
                                    End If
                                    Dim DistPointFixeVersChercle As Double = Math.Sqrt((Coor_Cercle_Zxsig(i) - Xres) ^ 2 + (Coor_Cercle_Zysig(i) - yres) ^ 2)

                                    If DistPointFixeVersChercle = 0 Then
                                        ErreurCalculLimite = True
                                        Exit Sub
                                    End If
                                    Dim fi11 As Double = Coor_Cercle_Zsig(i) / DistPointFixeVersChercle
                                    Nombre_Limites = Nombre_Limites + 1
                                    If Nombre_Limites + 4 > UBound(Limites) Then
                                        ReDim Preserve Limites(UBound(Limites) + 1000)
                                        ReDim Preserve LimitesPost(UBound(Limites))
                                    End If

                                    Limites(Nombre_Limites) = 9
                                    LimitesPost(Nombre_Limites) = 9

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = Xres
                                    LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(Xres)

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = yres
                                    LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yres)

                                    Nombre_Limites = Nombre_Limites + 1
                                    Limites(Nombre_Limites) = fi11

                                End If
                            End If

                            ' Each crossing adds three values: the code, then X and Y in screen
                            ' pixels and, for LimitesPost, in map units.
                            Nombre_Limites = Nombre_Limites + 1
                            If Nombre_Limites + 3 > UBound(Limites) Then
                                ReDim Preserve Limites(UBound(Limites) + 1000)
                                ReDim Preserve LimitesPost(UBound(Limites))
                            End If
                            Limites(Nombre_Limites) = NbreDecoup2
                            LimitesPost(Nombre_Limites) = NbreDecoup2

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = xBorne
                            LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(xBorne)

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = yBorne
                            LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yBorne)
                        End If

                        ' As on the bisector, each dominant sample adds a line-to record so the
                        ' arc is drawn as a polyline.
                        If NbreDecoup <> 2 Then
                            NbreDecoup2 = 2
                            Nombre_Limites = Nombre_Limites + 1
                            If Nombre_Limites + 3 > UBound(Limites) Then
                                ReDim Preserve Limites(UBound(Limites) + 1000)
                                ReDim Preserve LimitesPost(UBound(Limites))
                            End If
                            Limites(Nombre_Limites) = NbreDecoup2
                            LimitesPost(Nombre_Limites) = NbreDecoup2

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = xMiliFix
                            LimitesPost(Nombre_Limites) = C8m_LissagesCalculMaillePost_X(xMiliFix)

                            Nombre_Limites = Nombre_Limites + 1
                            Limites(Nombre_Limites) = yMiliFix
                            LimitesPost(Nombre_Limites) = C8n_LissagesCalculMaillePost_Y(yMiliFix)
                        End If

                    Next
                End If
            Next
        Next

        Fform1.Label44.Text = ""
        Fform1.Label44.Hide()
        BarreFermer()
        ' Both arrays are trimmed to the values written, so UBound(Limites) gives the record
        ' length read by the tracer.
        ReDim Preserve Limites(Nombre_Limites)
        ReDim Preserve LimitesPost(Nombre_Limites)

' An error reported by C9f_HuffTypeAttraction jumps here and skips the trimming, leaving the
' arrays at their grown size.
Sortie_Error:

    End Sub

    ''' <summary>
    ''' Draws the influence limits stored in Limites in the colour of the first ticked control in
    ''' Panel24. When masking is active, line records whose point lies outside the mask region first
    ''' have their code set to 0, so the drawing loop starts a new segment there instead of joining
    ''' across the masked area.
    ''' </summary>
    Private Sub C9e_HuffTracerLimitesInfluence(ByVal RegionHabillage As Region, ByVal YaRegionHabillage As Boolean)

        'DESSINE LES LIMITES

        Dim xdep, ydep As Double

        Dim AffichageDansRegion As Boolean = True
        Dim control
        ' Controls are read late-bound, and the pen stays white when none is ticked.
        control = Fform1.Panel24.Controls
        Dim plumePoint As New Pen(Color.White)
        plumePoint.Width = 1
        For Each elt In control
            If elt.checked = True Then
                plumePoint.Color = elt.backcolor
                HuffPlumeLimitesPost = CouleurGdiToPostscriptContours(plumePoint.Color)
                Exit For
            End If
        Next

        Dim Nombre_Limites As Long

        ' Records start at index 1 and the upper bound is the length trimmed in
        ' C9e_HuffCalculLimitesInfluence.
        Nombre_Limites = UBound(Limites)

        Dim Forme As Double
        Dim x, y As Double
        Dim bAfficher As Boolean

        '..Accélerateur RegionHabillage
        If YaRegionHabillage = True And Fform1.CheckBox11.CheckState = CheckState.Checked Then
            ' Masking needs both a mask region and CheckBox11, as for Huff cells in
            ' C8f_LissagesTracer.
            bAfficher = True
        Else
            bAfficher = False
        End If
        Dim ptfx As PointF
        If bAfficher = AffichageDansRegion Then

            ' Elimination des limites qui ne sont pas dans la région de dessin
            Dim j As Long
            For j = 1 To Nombre_Limites
                Forme = Limites(j)
                ' Changing the loop variable inside the For is allowed in Visual Basic; adding 2
                ' plus the loop's own step moves to the next three-value record.
                If Forme = 2 OrElse Forme = 3 Then
                    x = Limites(j + 1)
                    y = Limites(j + 2)
                    ptfx.X = x
                    ptfx.Y = y
                    ' A record outside the region becomes code 0 in both arrays, which the drawing
                    ' loop reads as a move to the point.
                    If RegionHabillage.IsVisible(ptfx) = False Then
                        '..Le pixel est à l'extérieur de la région de dessin de la carte
                        Limites(j) = 0
                        LimitesPost(j) = 0
                    End If
                    j = j + 2
                ElseIf Forme = 9 Then
                    x = Limites(j + 1)
                    y = Limites(j + 2)
                    ' A marker record is four values long, so 3 more are skipped and its fields
                    ' are not drawn here.
                    Dim codeCercle As Double = Limites(j + 3)
                    j = j + 3
                End If
            Next j
        End If

        Dim j1 As Long
        ' The same record layout is walked again: 9 is skipped, 3 and 0 set the start point, and 2
        ' draws a line from the start point and then becomes the new start.
        For j1 = 1 To Nombre_Limites
            Forme = Limites(j1)

            If Forme = 9 Then
                x = Limites(j1 + 1)
                y = Limites(j1 + 2)
                Dim code As Double = Limites(j1 + 3)
                j1 = j1 + 3

            ElseIf Forme = 3 Then
                x = Limites(j1 + 1)
                y = Limites(j1 + 2)
                j1 = j1 + 2
                xdep = x
                ydep = y

            ElseIf Forme = 2 Then
                'trait
                x = Limites(j1 + 1)
                ' A line record draws from the previous point (xdep, ydep) to this one.
                y = Limites(j1 + 2)
                j1 = j1 + 2
                ' Assigning Double coordinates to Integer rounds them to whole pixels for
                ' DrawLine.
                Dim XL1, yl1, xl2, yl2 As Integer
                XL1 = xdep
                yl1 = ydep
                xl2 = x
                yl2 = y
                AffichageCarte.DrawLine(plumePoint, XL1, yl1, xl2, yl2)

                xdep = x
                ydep = y
            ElseIf Forme = 0 Then
                x = Limites(j1 + 1)
                y = Limites(j1 + 2)
                j1 = j1 + 2
                xdep = x
                ydep = y

            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds a regular kNiveau × kNiveau grid over the screen extent of all layers, giving each
    ''' cell a pixel rectangle, map-unit corners and the value -1.0E+99. The grid side comes from
    ''' NumericUpDown6 for smoothing maps and NumericUpDown10 for Huff maps; any other map type
    ''' gives 0 cells. Both the trend surface and the Huff gradient read these rectangles.
    ''' </summary>
    Private Sub C8t_BatirCarroyage()
        '..Construit les mailles du carroyage

        Dim kNiveau As Long

        Select Case TypeCarteEnCours
            Case "Lissages" : kNiveau = Convert.ToInt64(Fform1.NumericUpDown6.Value)
            Case "Huff" : kNiveau = Convert.ToInt64(Fform1.NumericUpDown10.Value)

        End Select

        ' The four cell arrays are resized here, which discards the values, classes and draw flags
        ' of any previous mesh.
        nCellules = kNiveau * kNiveau
        ReDim MaillageElement(nCellules)
        ReDim MaillageElementDoitTracer(nCellules)
        ReDim MaillageElementPost(nCellules)
        ReDim MaillageValeur(nCellules)

        Dim Xmax As Double = XmaxEcranTousCalques
        Dim Xmin As Double = XminEcranTousCalques
        Dim Ymax As Double = YmaxEcranTousCalques
        Dim Ymin As Double = YminEcranTousCalques

        ' Cell size is the extent divided by the grid side. For example, an extent from 0 to 300
        ' with kNiveau 3 gives cells 100 wide.
        Dim dx As Double = (Xmax - Xmin) / kNiveau
        Dim dy As Double = (Ymax - Ymin) / kNiveau
        Dim k As Long
        Dim Xa, Xb, Ya, Yb, maxi, Mini, maxiPost, MiniPost As Double
        k = 0
        ' Columns form the outer loop and rows the inner, so k = (i - 1) × kNiveau + j. For
        ' example, with kNiveau 3 the cell in column 2, row 2 is k = 5.
        For i As Long = 1 To kNiveau
            Xa = XminEcranTousCalques + dx * (i - 1)
            Xb = Xa + dx
            For j As Long = 1 To kNiveau

                Ya = YminEcranTousCalques + dy * (j - 1)
                Yb = Ya + dy

                k = k + 1
                ' CInt rounds position and size separately, so neighbouring cells can overlap or
                ' leave a one-pixel gap when the size is fractional.
                MaillageElement(k) = New Rectangle(CInt(Xa), CInt(Ya), CInt(dx), CInt(dy))
                maxi = C8m_LissagesCalculMaillePost_X(Xa)
                maxiPost = C8m_LissagesCalculMaillePost_X(Xb)
                Mini = C8n_LissagesCalculMaillePost_Y(Ya)
                MiniPost = C8n_LissagesCalculMaillePost_Y(Yb)
                ' As in C8d_LissagesDefinirMaillage, this RectangleF stores two corners in map
                ' units, not a size.
                MaillageElementPost(k) = New RectangleF(maxi, Mini, maxiPost, MiniPost)
                ' Every cell starts with -1.0E+99, which the class rule places in class 1 if no
                ' value is written later.
                MaillageValeur(k) = -1.0E+99
            Next j
        Next i

        nCellules = k
    End Sub


    ''' <summary>
    ''' Hides the value list and appends the names of variables 1 to NumVarStat to ComboBox3. Items
    ''' are added without clearing the list, and C9b_HuffDefinir reads the combo position as a
    ''' variable number.
    ''' </summary>
    Public Sub C9g_HuffListerVariablesNiveauxHierarchiques()

        '..Niveau 1 : rafraîchit tous champs
        Fform1.Label50.Hide()
        Fform1.Panel30.Hide()

        '..La liste des variables numériques -> NumVarStat
        For i As Long = 1 To NumVarStat
            Fform1.ComboBox3.Items.Add(NomVarStatSansType(i))
        Next

    End Sub

    ''' <summary>
    ''' Lists the distinct values of the variable picked in ComboBox3 as ticked checkboxes in
    ''' Panel30, which C9b_HuffDefinir then uses as a filter. Values are sorted as text, or by
    ''' number when every value looks numeric, and adjacent duplicates are dropped. Index 0 of the
    ''' combo clears the list.
    ''' </summary>
    Public Sub C9g_HuffListerNiveauxHierarchiques()

        Dim Ligne As Long

        Dim j As Long
        Dim k As Long
        Dim Nombre_lignes As Long
        Dim stringnumDefinit As String
        Dim Position_i_variable As Long
        Dim StatLue_i As String

        ' Both arrays are sized for every data row and used from index 1.
        Dim LesVariablesPossibles() As String = New String(NumLignesFichierStat) {}
        Dim LesProba() As Double = New Double(NumLignesFichierStat) {}

        ' The combo index is used directly as the variable number in ValeurStat.
        Ligne = Fform1.ComboBox3.SelectedIndex
        If Ligne = 0 Then
            'Rafraîchir le recueil de données
            Fform1.Panel30.Hide()
            Fform1.Panel30.Controls.Clear()
            Fform1.Label50.Hide()
            Exit Sub
        End If
        Nombre_lignes = 0
        For j = 1 To NumLignesFichierStat
            StatLue_i = TabloStat(j).ValeurStat(Ligne)
            ' Missing values, marked by StringManquant, are left out of the list.
            If StatLue_i <> StringManquant Then
                Nombre_lignes = Nombre_lignes + 1
                LesVariablesPossibles(Nombre_lignes) = StatLue_i
                LesProba(Nombre_lignes) = Val(StatLue_i)

            End If
        Next j

        Dim position As Long = Nombre_lignes : k = position
        ReDim Preserve LesVariablesPossibles(k)
        ' Strings are sorted from index 1 in culture-aware text order, so equal texts end up next
        ' to each other for the duplicate removal below.
        Call System.Array.Sort(LesVariablesPossibles, 1, CInt(k))
        k = Nombre_lignes
        ReDim Preserve LesProba(k)
        System.Array.Sort(LesProba, 1, CInt(k))

        stringnumDefinit = "Numérique"

        ' A value counts as numeric if it has only digits, "E", "+", "-", "." or ",". For example,
        ' "1,5" is numeric and "A12" is not. The first other character marks the whole list
        ' alphanumeric and leaves both loops.
        For j = 1 To k
            '..Vérifie que les variables existantes sont numériques :
            Dim lenstatss As Long = Len(LesVariablesPossibles(j))
            StatLue_i = LesVariablesPossibles(j)
            For Position_i_variable = 1 To lenstatss
                Dim OuiCaratereAlphanum As String
                OuiCaratereAlphanum = Mid(StatLue_i, Position_i_variable, 1)
                Select Case OuiCaratereAlphanum
                    Case "0"
                    Case "1"
                    Case "2"
                    Case "3"
                    Case "4"
                    Case "5"
                    Case "6"
                    Case "7"
                    Case "8"
                    Case "9"

                    ' Only capital "E" is accepted, so "1e3" marks the list alphanumeric.
                    Case "E"
                        '..On ne garde que les variables avec des chiffres et pas de lettre
                    Case "+", "-", ".", ","
                    Case Else
                        stringnumDefinit = "Alphanumérique"
                        GoTo AntiNuméro
                End Select
            Next
        Next
AntiNuméro:

        For j = 1 To k
            '..Les codes à trois chiffres sont traités comme des libellés :
            If Len(LesVariablesPossibles(j)) = 3 Then
                Select Case LesVariablesPossibles(j)
                    ' Three-digit codes from "000" to "030" mark the list as labels, so
                    ' zero-padded codes keep their text order instead of being sorted by number.
                    Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009",
                         "010", "011", "012", "013", "014", "015", "016", "017", "018", "019",
                         "020", "021", "022", "023", "024", "025", "026", "027", "028", "029",
                         "030"
                        stringnumDefinit = "Alphanumérique"
                End Select
            End If
        Next
        'Vérifie le cas échéant si les variables sont des entiers
        If stringnumDefinit = "Alphanumérique" Then
        ElseIf stringnumDefinit = "Numérique" Then
            '..Range les valeurs par nombre, sans réécrire leur texte
            ' Numeric lists are put in number order, each value keeping its own text ("01",
            ' "1,5") for C9b_HuffDefinir to compare. Example: text order "10", "9" becomes 9, 10.
            For j = 1 To k
                ' Val stops at a comma, so "1,5" is ordered as 1 while its text is kept.
                LesProba(j) = Val(LesVariablesPossibles(j))
            Next
            System.Array.Sort(LesProba, LesVariablesPossibles, 1, CInt(k))

        End If

        'Laisse les variables non répétées
        Dim finaleVariable(1) As String
        Dim d As Long

        ' Duplicates are removed by comparing each value with the last one kept, which works
        ' because equal texts are next to each other after sorting; "1" and "01" both stay because
        ' their texts differ.
        d = 0
        If k > 0 Then
            d = 1
            finaleVariable(d) = LesVariablesPossibles(1)
        End If
        For j = 2 To k
            If LesVariablesPossibles(j) = finaleVariable(d) Then

            Else
                d = d + 1
                ReDim Preserve finaleVariable(d)
                finaleVariable(d) = LesVariablesPossibles(j)

            End If
        Next

        ' The panel is rebuilt from scratch, so earlier ticks are lost and every value starts
        ' ticked.
        Fform1.Panel30.Controls.Clear()
        For j = 1 To d
            Dim control As New System.Windows.Forms.CheckBox
            Fform1.Panel30.Controls.Add(control)

            control.Text = finaleVariable(j)
            control.CheckState = CheckState.Checked
            control.Height = 16
            control.Width = 150
            ' Boxes are 16 pixels high and 17 apart, stacked from the top of the panel.
            control.Top = (j - 1) * 17

        Next
        Fform1.Label50.Show()
        Fform1.Panel30.Show()
    End Sub

    ''' <summary>
    ''' Writes the Huff grid value at every unit of the circle layer into the data table as a new
    ''' variable, adding rows for units with no data row. Units that are themselves attraction
    ''' points get 1. It reads MaillageElement and MaillageValeur, so it runs only after
    ''' C9c_HuffCalculGradientInfluence has filled them, and it unticks CheckBox33 at the end.
    ''' </summary>
    Private Sub C9c_HuffEstimGradientInfluence()

        'On enregistre la variable estimée à partir du lissage de type HUFF

        'Prépare les variables de travail
        Call TrierIdentifiantsDonnees()
        ' The identifier lists are sorted and the new variable is created before any value is
        ' written to it.
        Call TrierIdentifiantsCalqueEnCours()
        Call AjouterVariableHuff()

        '..Les cercles du calque CalqueCarteCercle
        Dim nCalques As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ' Codes, names, values and add flags are kept per unit, indexed from 1.
        Dim LesCodes(nCalques) As String
        Dim LesProba(nCalques) As Double
        Dim LesNoms(nCalques) As String
        Dim AjoutVariable(nCalques) As Boolean
        Dim PointCentre As PointF
        Dim LeMessage As String

        With FondAI(CalqueCarteCercle)
            '..Message d'attente
            LeMessage = RechercheResource("R522") '"Calcul des valeurs estimées du lissage"
            BarreInitialiser(nCalques)
            Fform1.Label44.Text = LeMessage
            Fform1.Label44.Show()
            ' The progress bar advances once per unit.
            For j = 1 To nCalques

                BarreMAJ(j)
                Dim EstimProba As Double = 0

                With .DataCalque(j)
                    PointCentre.X = .CoordEcran(1).X
                    PointCentre.Y = .CoordEcran(1).Y
                    '.. Appelle la fonction de calcul
                    Call HuffProbPoint(PointCentre, EstimProba)
                    ' Each unit is placed on the grid by its first screen coordinate; a unit
                    ' outside every cell keeps EstimProba 0.
                    LesCodes(j) = .Iden
                    LesNoms(j) = .Nom
                    LesProba(j) = EstimProba

                End With
            Next
        End With
        '..Efface la main courante et réinitialise
        Fform1.Label44.Text = ""
        Fform1.Label44.Hide()
        BarreFermer()

        '- Les points de calcul définis par l'utilisateur et absents du recueil de données (TableStat)

        Dim PointAjouter As String
        Dim StringCode As String

        ' A unit needs a new data row when no row has the same identifier; the search is linear
        ' over all rows for each unit.
        For j = 1 To nCalques
            AjoutVariable(j) = True
            PointAjouter = LesCodes(j)
            For k = 1 To NumLignesFichierStat
                StringCode = TabloStat(k).Iden
                If PointAjouter = StringCode Then
                    AjoutVariable(j) = False
                    Exit For
                End If
            Next
        Next

        ' New rows are appended after the current last row, so existing row numbers are not
        ' changed.
        Dim kref As Long = NumLignesFichierStat
        For j = 1 To nCalques
            If AjoutVariable(j) = True Then
                kref = kref + 1
                ' Each new row gets a ValeurStat array with room for every variable, and every
                ' variable is set to StringManquant.
                ReDim Preserve TabloStat(kref)
                ReDim Preserve TabloStat(kref).ValeurStat(NumVarStat)

                With TabloStat(kref)
                    .Iden = LesCodes(j)
                    .Nom = LesNoms(j)
                    For i1 = 1 To NumVarStat
                        .ValeurStat(i1) = StringManquant
                    Next
                End With
                ReDim Preserve TabIdentifiantsDonneesEnCours(kref)
                TabIdentifiantsDonneesEnCours(kref) = LesCodes(j)
            End If
        Next j

        ' The row count is updated once all new rows have been added, so later code sees them.
        NumLignesFichierStat = kref

        For j = 1 To nCalques
            Dim CodeCalqueAI As String = LesCodes(j)
            Dim i As Long
            Dim points_existants As String
            ' A unit whose identifier is one of the attraction points gets 1 instead of its cell
            ' value.
            For i = 1 To UBound(CarteEnCercles)
                points_existants = CarteEnCercles(i).IdenCercle
                If CodeCalqueAI = points_existants Then
                    LesProba(j) = 1
                    Exit For
                End If
            Next i

            'Enregistre la variable estimée à partir du lissage de type HUFF
            Call MettreAJourVariableEstimHuff(CodeCalqueAI, LesProba(j))
        Next j
        ' Unticking the box means the estimate is written once, not on every redraw.
        Fform1.CheckBox33.CheckState = CheckState.Unchecked

    End Sub
    ''' <summary>
    ''' Returns in EstimProba the value of the first cell, in index order, whose rectangle contains
    ''' PointCentre, testing each cell through a temporary region. If no cell contains the point,
    ''' EstimProba is left as the caller set it.
    ''' </summary>
    Private Sub HuffProbPoint(ByVal PointCentre As PointF, ByRef EstimProba As Double)

        'Parcourt le maillage global
        '- Boucle sur la maille jusqu'à trouver la maille contenant le point
        '- Récupère la valeur de la maille

        Dim iMaille As Long = 0
        ' The search covers cells 1 to nCellules, so it must run while the mesh matches the
        ' values.
        While iMaille < nCellules

            '..rectangles
            iMaille += 1
            ' The integer Rectangle is widened to a RectangleF so that it can be added to the
            ' path.
            Dim pixelAncien As RectangleF = MaillageElement(iMaille)


            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            path.AddRectangle(pixelAncien)
            Dim regionPixelAncien As New System.Drawing.Region(path)
            ' Both the path and the region are disposed on either exit from an iteration.
            If regionPixelAncien.IsVisible(PointCentre) Then
                '..Trouvé ! Arrêt de la recherche
                EstimProba = MaillageValeur(iMaille)
                path.Dispose()
                regionPixelAncien.Dispose()
                GoTo FinHuffProbPoint
            End If
            '..Continue de chercher...
            path.Dispose()
            regionPixelAncien.Dispose()

        End While

FinHuffProbPoint:


    End Sub

#End Region

    ''' <summary>
    ''' Classes the cells against bounds typed by the user in the text controls of Panel64, then
    ''' builds the mask, draws the map and sets up the dialogs, as C8a_LissagesLancer does after its
    ''' own discretisation. The bound count comes from NumericUpDown22.
    ''' </summary>
    Public Sub C8e_LissageDiscretiserZBornes()
        'Définit les bornes de discrétisation à partir
        'des saisies dans la fenêtre de dialogue

        'Attribue une classe de discrétisation à chaque maille du carroyage
        Dim Nombre As Integer
        Dim i As Long
        Dim FormatVValeur As String
        Dim PositionNom, position As Long
        Dim Duree1 As Long
        Dim Detail(20) As Long
        Dim ValeurLissage As Double
        Dim classe As Long
        Dim j As Long, i2 As Long, xvmin As Double
        Dim controltexte
        Dim TypeAffichage As String

        ' Classes are sized to the current nCellules, so the mesh must exist first.
        ReDim MaillageElementClasse(nCellules)
        Nombre = Convert.ToInt32(Fform1.NumericUpDown22.Value)
        ReDim Born(Nombre)

        ' Panel64's controls are read late-bound, in collection order, as the bounds from Born(0)
        ' upward.
        controltexte = Fform1.Panel64.Controls

        j = -1
        For Each elt In controltexte
            j += 1
            ' Val reads each text, so an empty box gives a bound of 0, and bounds not covered by a
            ' control stay 0.
            Born(j) = Val(elt.text)
        Next

        '..Préparation des variables de calcul d'effectifs
        FormatVValeur = NomVarStatSansType(NumVarSelectCouleur)

        ' Density variables are stored as logarithms, so each positive typed bound is logged and
        ' bounds at or below 0 are used unchanged.
        PositionNom = InStr(1, UCase(FormatVValeur), "DENSI")
        If PositionNom = 0 Then
            PositionNom = InStr(1, UCase(FormatVValeur), "DICHT")
        End If
        Duree1 = PositionNom

        '..Traitement des variables de densité
        If Duree1 > 0 Then
            ' All Nombre + 1 bounds are converted. For example, typed 1, 10 and 100 become 0,
            ' 2.3026 and 4.6052.
            For i2 = 0 To Nombre
                xvmin = Born(i2)
                If xvmin > 0 Then xvmin = Math.Log(xvmin)
                Born(i2) = xvmin
            Next

        End If

        ' Same class rule as C8e_LissageDiscretiserZ: above the top bound gives the last class,
        ' below the first gives class 1, otherwise the first bound not below the value.
        For i = 1 To nCellules
            ValeurLissage = MaillageValeur(i)
            classe = -1
            If ValeurLissage > Born(Nombre) Then
                '..Valeur trop grande
                classe = Nombre
            ElseIf ValeurLissage < Born(0) Then
                '..Valeur trop petite
                classe = 1
            Else
                For position = 1 To Nombre
                    If ValeurLissage <= Born(position) Then
                        classe = position
                        Exit For
                    End If
                Next
            End If
            MaillageElementClasse(i) = classe
            Detail(classe) = Detail(classe) + 1
        Next

        ' The region is rebuilt here because this method draws the map itself.
        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False
        Call C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)

        If YaAffichageMultiple Then
            C8f_LissagesTracer("MetaFile", RegionHabillage, YaRegionHabillage)
        End If

        ' TypeAffichage here is a local variable that is never assigned, so the tracer's Select
        ' falls to its Case Else and draws with an empty metafile name.
        Call C8f_LissagesTracer(TypeAffichage, RegionHabillage, YaRegionHabillage)

        Fform1.Panel12.Hide()

        Select Case TypeLissage
            Case "AST"
                If Fform1.CheckBox18.Checked Then
                    C8s_LissagesEstimationsResidus()
                End If
            Case Else
        End Select

        C8p_LissagesGererDialogues()
        Fform1.GroupBox17.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox17.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox17.Show()

        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.Button1.Enabled = True

    End Sub


End Module
