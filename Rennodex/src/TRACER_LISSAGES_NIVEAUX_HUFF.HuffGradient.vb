Partial Module TRACER_LISSAGES_NIVEAUX_HUFF


    Private Sub C8s_LissagesEstimationsResidus()

        ' This flag stops the variable from being added again on a later call. It is set only
        ' after AjouterVariable.
        If DejaEnregistreNouvelleVariable = False Then
            Dim Taille As Integer = Convert.ToInt32(Fform1.NumericUpDown9.Value)
            Dim xcM As Double
            Dim ycM As Double
            Dim cell As Long
            For cell = 1 To UBound(CarteEnCercles, 1)
                With CarteEnCercles(cell)
                    xcM = .CoordCercleEcran.X
                    ycM = .CoordCercleEcran.Y

                    ' Calcul de l'estimation et du residu à l'emplacement du cercle
                    .ASTEstimations = C8r_LissagesCalculerTendance(xcM, ycM, Taille)
                    ' The residual is the signed circle value minus the smoothed estimate at the
                    ' circle's screen position.
                    .ASTResidus = .ValeurStatCercleSignee - .ASTEstimations
                End With
            Next cell

            Dim titrevar As String = ""
            ' Str puts a leading space before non-negative numbers, and Mid from position 2
            ' removes it. For example, 5 becomes " 5" and then "5". The rounded percentage keeps
            ' its space.
            titrevar = RechercheResource("T0428") + " [" + Fform1.ListBox1.SelectedItem + " " + RechercheResource("T0429") + Mid(Str(Taille), 2) + " " + Str(Math.Round(TauxVarianceExpliquee(Taille), 1)) + "%]"
            AjouterVariable("Cercle", "ASTResidus", titrevar & "_R_", titrevar, "TypeRapport")
            DejaEnregistreNouvelleVariable = True
        End If
    End Sub


    '-------------------------------------------------------------------------
    '			SUBROUTINE HUFF TYPE FORCE D'ATTRACTION
    '-------------------------------------------------------------------------
    Public Sub C9a_HuffLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        'CODES DES ERREURS
        'False : aucune erreur
        'True : une erreur

        'initialement dans l'btnAfficherGD_Click
        If kNiveau <> 3 Then
            'ENREGISTREMENT DU TYPE de LISSAGE QUI VA ETRE FAIT
            TypeLissage = "Huff"
            ' When kNiveau is 3, the grid, values and classes from the previous run are only
            ' redrawn. Otherwise the steps run in order: select circles, build the grid, compute
            ' the values, then class them.
            Fform1.GroupBox2.Text = RechercheResource("T0430")

            'REGLAGES DE BASE
            Fform1.NumericUpDown5.Value = 20 'grosseur du maillage
            '-------STATISTIQUE A CARTOGRAPHIER, CONSTITUENT DE L'INTERPOLATION
            C9b_HuffDefinir(TypeAffichage)
            '-------construction du carroyage
            C8t_BatirCarroyage()

            '--------------CALCULS--------------
            '-----CALCUL DU GRADIENT D'INFLUENCE DANS chaque CELLULE DU MAillage
            C9c_HuffCalculGradientInfluence()
            '------calcul des classes de Z
            C9d_HuffDiscretiserZ()
        End If

        '--------------TRACE-----------
        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False
        C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)
        ' When the computation aborted (ErreurCalculGradient True), only the message is shown and
        ' nothing is drawn.
        Select Case ErreurCalculGradient
            Case False
                'affichage de la surface coupee par la region d'lissage
                C8f_LissagesTracer(TypeAffichage, RegionHabillage, YaRegionHabillage)
            Case True
                MsgBox(RechercheResource("T0431") & vbCrLf & RechercheResource("T0432"), MsgBoxStyle.Critical, "Rennodex")
        End Select

        Fform1.Panel12.Hide()
        Fform1.GroupBox19.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox19.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox19.Show()
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        Fform1.Button1.Enabled = True
        Application.DoEvents()
    End Sub
    '---------------------------------------------------------------
    '		SUBROUTINE HUFF TYPE :      DEFINITIONS
    '---------------------------------------------------------------
    Private Sub C9b_HuffDefinir(ByVal TypeAffichage As String)

        Dim NbrCercles As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ' Index 0 stays unused. The array is shrunk to the number of accepted circles at the end.
        ReDim CarteEnCercles(NbrCercles)

        Dim childs As Object = Fform1.Panel30.Controls
        Dim NbrVarSelect As Long
        ' Slot 0 is left empty, and checked labels fill slots 1 upward.
        Dim TabVarSelect(childs.count) As String ' élément 0 superflu, il faut mini 1 élément pour construire le tableau != null
        Dim xVariable As Long = 0
        For Each tt As Object In childs
            If tt.CheckState = CheckState.Checked Then
                xVariable = xVariable + 1
                TabVarSelect(xVariable) = tt.text
            End If
        Next

        'ON REDIMENSIONNE LES TABLEAUX AU BON NB DE CATEGORIES SELECTIONNEES
        NbrVarSelect = xVariable
        ' With nothing checked, only the empty slot 0 remains.
        ReDim Preserve TabVarSelect(NbrVarSelect)
        'nb de stat à Traiter = 1 ou catégories sélectionnées (return 0)
        If NbrVarSelect <= 0 And Fform1.ComboBox3.Text <> RechercheResource("T0433") Then
            ' Execution continues after this message. With no category checked, every matched
            ' circle is accepted below.
            MsgBox(RechercheResource("T0435") + vbCrLf & vbCrLf & RechercheResource("T0436"), MsgBoxStyle.ApplicationModal, "Rennodex")
        End If

        ' The selected ComboBox3 index picks the column holding each circle's category name.
        Dim index As Long = Fform1.ComboBox3.SelectedIndex
        Dim xNom As String
        'compteur cercles utilises
        Dim xCompteur As Long = 0
        'parcours des cercles
        With FondAI(CalqueCarteCercle)
            For k As Long = 1 To NbrCercles
                With .DataCalque(k)
                    If .Stat.Matched = 1 Then
                        'stat en cerle appartient elle à catégories choisies
                        xNom = .Stat.ValeurStat(index)
                        Dim OkVariable As Boolean = False
                        If NbrVarSelect <= 0 Then
                            OkVariable = True
                        Else
                            ' boucle sur les varibles lues
                            For i As Long = 1 To NbrVarSelect
                                ' A circle is kept only if its category text is exactly equal to
                                ' one of the checked labels.
                                If xNom = TabVarSelect(i) Then
                                    OkVariable = True ' stat ok
                                End If
                            Next
                        End If
                        ' fcercle ok ?
                        If OkVariable = True Then
                            ' Only strictly positive values are kept. Val gives 0 for non-numeric
                            ' text, so such circles are dropped.
                            If Val(.Stat.ValeurStat(NumVarSelectCercle)) > 0 Then
                                xCompteur = xCompteur + 1
                                CarteEnCercles(xCompteur).IdenCercle = .Iden
                                CarteEnCercles(xCompteur).NomCercle = .Stat.Nom

                                'abscisse de fond de carte
                                CarteEnCercles(xCompteur).CoordCercleAI.X = .CoordAI(1).X
                                ' Only the first coordinate of the unit is used as the circle
                                ' centre.
                                CarteEnCercles(xCompteur).CoordCercleAI.Y = .CoordAI(1).Y

                                CarteEnCercles(xCompteur).CoordCercleEcran.X = .CoordEcran(1).X
                                CarteEnCercles(xCompteur).CoordCercleEcran.Y = .CoordEcran(1).Y

                                CarteEnCercles(xCompteur).ValeurStatCercleSignee = Val(.Stat.ValeurStat(NumVarSelectCercle))
                            End If
                        End If
                    End If
                End With
            Next
        End With

        'nb final de cercles
        ReDim Preserve CarteEnCercles(xCompteur)

    End Sub

    Private Sub C9c_HuffCalculGradientInfluence()
        ErreurCalculGradient = False

        ' MAXIDW is the number of accepted circles, and the working arrays are indexed from 1.
        Dim MAXIDW As Long = UBound(CarteEnCercles, 1)
        'dim their values
        Dim GradientInfluence(MAXIDW) As Double

        'dim storage array
        Dim xFenetre(MAXIDW) As Double
        Dim yFenetre(MAXIDW) As Double
        Dim zFenetre(MAXIDW) As Double
        Dim idFenetre(MAXIDW) As String
        Dim NomFenetre(MAXIDW) As String
        Dim iazFenetre(MAXIDW) As Long

        '---transferer dans un tableau de travail
        Dim lacell As Long
        For lacell = 1 To MAXIDW
            With CarteEnCercles(lacell)
                xFenetre(lacell) = .CoordCercleEcran.X
                yFenetre(lacell) = .CoordCercleEcran.Y
                zFenetre(lacell) = .ValeurStatCercleSignee
                idFenetre(lacell) = .IdenCercle
                NomFenetre(lacell) = .NomCercle
            End With
        Next

        'MaillageElement 'taille de la cellule
        Dim xDecalX As Double = MaillageElement(1).Width / 2
        ' Adding half the cell size to the cell corner gives the cell centre. Every cell is taken
        ' to be the size of cell 1.
        Dim yDecalY As Double = MaillageElement(1).Height / 2

        'puissance de l'inverse de la distance. idpownn=1 fait apparaitre un pic autour de chaque influence
        Dim idpownn As Double = Val(Fform1.ComboBox2.Text)
        ' Val gives 0 for empty or non-numeric text, so that case falls back to power 2. Anything
        ' above 5 is capped at 5, and other values pass through unchanged.
        Select Case idpownn
            Case Is = 0
                idpownn = 2
            Case Is > 5
                idpownn = 5
        End Select
        ' A negative exponent turns the power into an inverse distance weight. With power 2, a
        ' distance of 10 gives 10 ^ -2 = 0.01.
        Dim idpower As Double = idpownn * (-1)
        Fform1.PictureBox3.Hide()

        'DEBUT BARRE DE PROGRESSION
        Fform1.GroupBox2.Text = RechercheResource("T0539")
        Call BarreInitialiser_Form1(nCellules)

        'parcours de cellule
        Dim zell As Long = 0
        Dim xTotalNumerateur As Long = System.Convert.ToInt64(Fform1.NumericUpDown6.Value)
        While zell < nCellules
            Call BarreMAJ_Form1(zell)
            ' zell is raised before use, so cells 1 to nCellules are processed while the bar shows
            ' the previous index.
            zell = zell + 1
            With MaillageElement(zell)
                Dim XCellMil As Double = .X + xDecalX
                Dim YCellMil As Double = .Y + yDecalY
                'parcours de la fenetre de parcours    (dst, val)
                Dim xsommenume As Double = 0  'somme valeur*dist au numerateur
                For ai As Long = 1 To MAXIDW
                    'distance entr cellule & centre influence
                    Dim xdiffx As Double = xFenetre(ai) - XCellMil
                    Dim xdiffy As Double = yFenetre(ai) - YCellMil
                    Dim xdiffx2 As Double = xdiffx * xdiffx
                    Dim xdiffy2 As Double = xdiffy * xdiffy
                    If (xdiffx2 + xdiffy2) < 0 Then
                        ErreurCalculGradient = True
                        Exit Sub 'pb
                    End If
                    Dim xdist As Double = Math.Sqrt(xdiffx2 + xdiffy2)
                    Dim PoidsDistance As Double = xdist ^ idpower
                    'ajout à somme totale
                    xsommenume = xsommenume + (zFenetre(ai) * PoidsDistance)
                Next

                'parcours de la fenetre de parcours   (dst, val)
                Dim xgradentCel As Double = 0
                'somme valeur*dist au dénominateur
                For ai As Long = 1 To MAXIDW

                    'distance entr cellule & centre influence
                    Dim xdiffx As Double = xFenetre(ai) - XCellMil
                    Dim xdiffy As Double = yFenetre(ai) - YCellMil
                    Dim xdiffx2 As Double = xdiffx * xdiffx
                    Dim xdiffy2 As Double = xdiffy * xdiffy
                    If (xdiffx2 + xdiffy2) < 0 Then
                        ErreurCalculGradient = True
                        Exit Sub
                    End If
                    Dim xdist As Double = Math.Sqrt(xdiffx2 + xdiffy2)
                    Dim PoidsDistance As Double = xdist ^ idpower
                    '
                    'pour eviter div par zero
                    If xsommenume = 0.0# Then
                        ErreurCalculGradient = True
                        Exit Sub 'pb
                    End If
                    ' This is the share of circle ai in the summed attraction at this cell, and
                    ' the cell keeps the largest share. For example, terms of 3 and 1 give shares
                    ' 0.75 and 0.25, so the cell gets 0.75. Values above zero are the only ones
                    ' kept by C9b_HuffDefinir, so results lie between 0 and 1, which is what the
                    ' twenty bands assume.
                    Dim PartInfluence As Double = (zFenetre(ai) * PoidsDistance) / xsommenume
                    'maximum des influences
                    xgradentCel = Math.Max(xgradentCel, PartInfluence)
                Next

                '----resultat a cellule courante
                ' A cell centred exactly on a circle belongs wholly to that circle.
                If Double.IsNaN(xgradentCel) Then xgradentCel = 1
                MaillageValeur(zell) = xgradentCel

            End With
        End While

        'fin de barre de progression
        Call BarreFermer_Form1()
        Fform1.PictureBox3.Show()
        Application.DoEvents()

        If Fform1.CheckBox33.CheckState = CheckState.Checked Then
            ' The optional estimation runs only after every cell has a value.
            C9c_HuffEstimGradientInfluence()
        End If

        'stockage texte Methode
        TexteMethode = ""
        TexteMethode = RechercheResource("T0430") & vbCrLf
        TexteMethode = TexteMethode & RechercheResource("T0437") & Str(Math.Round(idpownn, 2))
        ' Checked categories are listed only when a category filter is in use.
        If Fform1.ComboBox3.Text <> RechercheResource("T0433") Then
            TexteMethode = TexteMethode & vbCrLf & RechercheResource("T0434") & " "
            Dim childs As Object = Fform1.Panel30.Controls
            For Each tt As Object In childs
                If tt.CheckState = CheckState.Checked Then
                    TexteMethode = TexteMethode + " [" + tt.text + "]"
                End If
            Next
        End If
    End Sub
    '----------------------------
    '     DISCRETISATION EN 20 NIVEAUX
    '----------------------------
    Private Sub C9d_HuffDiscretiserZ()
        Dim j As Long
        Dim i As Long
        Dim valeurmaillage As Double
        Dim ClasseMaillage As Long
        ' ré-échantillonnage des valeurs du maillage selon classes de _INITIALISATIONS.Born
        Dim Effectif(20) As Long
        Dim NbrClasses As Integer = 20
        '----------
        ReDim MaillageElementClasse(nCellules)
        ReDim _INITIALISATIONS.Born(NbrClasses)
        _INITIALISATIONS.Born(0) = 0             'mini
        _INITIALISATIONS.Born(20) = 1            'maxi
        _INITIALISATIONS.Born(1) = 0.2
        _INITIALISATIONS.Born(2) = 0.25
        _INITIALISATIONS.Born(3) = 0.3
        _INITIALISATIONS.Born(4) = 0.35
        _INITIALISATIONS.Born(5) = 0.4
        ' Above 0.9 the steps shrink to 0.025 and then 0.015, separating cells where one circle
        ' dominates.
        _INITIALISATIONS.Born(6) = 0.45
        _INITIALISATIONS.Born(7) = 0.5
        _INITIALISATIONS.Born(8) = 0.55
        _INITIALISATIONS.Born(9) = 0.6
        _INITIALISATIONS.Born(10) = 0.65
        _INITIALISATIONS.Born(11) = 0.7
        _INITIALISATIONS.Born(12) = 0.75
        _INITIALISATIONS.Born(13) = 0.8
        _INITIALISATIONS.Born(14) = 0.85
        _INITIALISATIONS.Born(15) = 0.9
        _INITIALISATIONS.Born(16) = 0.925
        _INITIALISATIONS.Born(17) = 0.95
        _INITIALISATIONS.Born(18) = 0.975
        _INITIALISATIONS.Born(19) = 0.99
        '------------
        For j = 1 To nCellules
            valeurmaillage = MaillageValeur(j)
            'initialisation classe possible
            ClasseMaillage = -1
            ' Values above 1 go to band 20 and values below 0 go to band 1. Otherwise the band is
            ' the first bound at or above the value. For example, 0.62 goes to band 10 (bound
            ' 0.65), and both 0 and 0.2 go to band 1.
            Select Case valeurmaillage
                Case Is > _INITIALISATIONS.Born(NbrClasses)                'plus grand que le plus fort
                    ClasseMaillage = NbrClasses 'max
                Case Is < _INITIALISATIONS.Born(0)            'plus petit que le plus petit
                    ClasseMaillage = 1 'mini
                Case Else
                    For i = 1 To NbrClasses           'entre les deux
                        If _INITIALISATIONS.Born(i) >= valeurmaillage Then
                            ClasseMaillage = i
                            Exit For
                        End If
                    Next
            End Select

            'classe d'affichage de la cellule courante
            MaillageElementClasse(j) = ClasseMaillage

            'on enregistre le nb d'elts de la classe de la cellule courante
            Effectif(ClasseMaillage) = Effectif(ClasseMaillage) + 1
        Next
    End Sub

    '----------------------------------------------------------------
    '     s'il existe une bissectrice attractive
    '----------------------------------------------------------------
    Private Function C9f_HuffTypeAttraction(ByVal XX As Double, ByVal YY As Double, ByVal i As Long, ByVal j As Long, ByVal NC As Long, ByVal PRECI As Double, ByVal X0 As Double, ByVal X1 As Double, ByVal Y0 As Double, ByVal Y1 As Double, ByVal XHuff() As Double, ByVal YHuff() As Double, ByVal AHuff() As Double) As Long
        ' The function returns 2 when the point is outside the box, close to a centre, or beaten
        ' by a third circle. It returns 3 only when circle i is not beaten.
        Const OKAFF As Long = 2
        'TYPE ATTR: TYPE D ATTRACTION  DE LA COUPURE
        'OKAFF (OK AFFICHAGE)=2: LA COUPURE DOIT ETRE AFFICHEE
        'OKAFF (OK AFFICHAGE)=3: LA COUPURE DOIT ETRE CACHEE
        Dim k As Long
        ' Index 0 is unused, and circles are 1 to NC.
        Dim Z(NC) As Double
        '-------------------------------------------
        'TROP NEAR COURBE DE DISCONTINUITE
        'SI LES COORD DU CENTRE EXISTE
        If XX > X1 Or XX < X0 Then Return (OKAFF)
        If YY > Y1 Or YY < Y0 Then Return (OKAFF)
        For k = 1 To NC
            'SI TRES PRES D'UN CENTRE D'INFLUENCE C'EST TRICHE ON SORT
            If Math.Abs(XX - XHuff(k)) < PRECI And Math.Abs(YY - YHuff(k)) < PRECI Then
                ' Closeness is tested on each axis separately, so the zone is a square of
                ' half-side PRECI.
                Return (OKAFF)
            End If
            'gestion eventuelle de distance au centre d'influence

            If (XX - XHuff(k)) ^ 2.0# + (YY - YHuff(k)) ^ 2.0# <= 0.0# Then
                ErreurCalculLimite = True
                ' Leaving without a return value gives 0, which is neither 2 nor 3. Callers must
                ' check ErreurCalculLimite.
                Exit Function
            End If

            ' Attraction here is weight over plain distance, with no power setting. A weight of 10
            ' at distance 5 gives 2.
            Z(k) = AHuff(k) / Math.Sqrt((XX - XHuff(k)) ^ 2.0# + (YY - YHuff(k)) ^ 2.0#)
        Next
        'SI LE Z MAX EST SUPE A TOUS LES AUTRES LA COURBE PEUT ETRE PLACEE
        For k = 1 To NC
            ' Circles i and j are left out, so Z(i) is compared only with third circles. A tie
            ' keeps the cut hidden, because the test is a strict less-than.
            If k <> i And k <> j Then
                If Z(i) < Z(k) Then
                    Return (OKAFF)
                End If
            End If
        Next
        'ATTRACTION EST GRANDE ON PEUT PLACER LA COUPURE
        Return (3)
    End Function
End Module
