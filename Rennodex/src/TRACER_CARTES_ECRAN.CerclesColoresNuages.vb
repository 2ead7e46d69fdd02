' Draws colored-circle maps and point-cloud maps onto a drawing surface that is either the screen
' bitmap or a metafile, and picks which map launcher runs for the current map type. C5b fills each
' circle's colors from the Panel1 swatches, and C5c draws each circle as a filled disc or a
' colored ring according to a threshold, then adds the legends. DistribuerCartes dispatches on
' TypeCarteEnCours. C4a chains the choropleth launcher and the circle launcher. C7a runs the cloud
' stages (define, calibrate, classify, draw) from a starting level, and C7b passes its sum to C7c
' through Label19's text. All of these share module-level arrays and Fform1 controls.
Imports System.Drawing
Imports System.Math
Imports System.Drawing.Imaging.ImageFormat
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Module TRACER_CARTES_ECRAN

#Region "C5. TRACER UNE CARTE DE CERCLES COLORES"

    ''' <summary>
    ''' Circles are drawn from the last index down to 1, so lower-indexed circles are painted last
    ''' and lie on top wherever circles overlap.
    ''' </summary>
    Public Sub C5c_CerclesColoresTracer(TypeAffichage As String)

        Fform1.Panel10.Show()                               'Bouton Terminer

        Dim col As Color
        ' The red is never seen, because the brush gets each circle's CouleurDisque before every
        ' fill.
        Dim PinceauContourCercle As New SolidBrush(Color.Red)
        ' The outline color comes from the first checked control in Panel9, and stays black if
        ' none is checked.
        Dim StyloContourCercle As New Pen(Color.Black)
        Dim couleurcontourcercle As String
        Dim StyloCircumplex As New Pen(Color.Black)

        'Récuperation de la couleurbac de l'élément cliqué
        For Each cb As Object In Fform1.Panel9.Controls
            ' This relies on late binding, so every control in Panel9 must expose Checked and
            ' BackColor, or a runtime error is raised.
            If cb.checked = True Then StyloContourCercle.Color = cb.backcolor : Exit For
        Next
        ' Converted once here and stored on every filled disc for the AI/PostScript export.
        couleurcontourcercle = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(StyloContourCercle.Color)      'Pour postscript
        StyloContourCercle.Width = 1
        ' An empty file name stands for the screen case when the graphic space is defined.
        Dim FichierGrille As String = ""
        'Définition de l'espace graphique -----------------------------------
        Select Case TypeAffichage
            Case "MetaFile"
                ' The order of choice is the multiple-display file, then the macro's file, then a
                ' new temporary metafile.
                If YaAffichageMultiple = True Then                           'AffichageMultiple
                    FichierGrille = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then  'Récupération du macro
                        FichierGrille = FichierCarteMacro
                    Else
                        FichierGrille = FichierMetaFile()                                            'Création d'un fichier métafile temporaire
                    End If
                End If
            Case "Ecran" : FichierGrille = ""
        End Select

        ' Every drawing call below goes through AffichageCarte, so the surface is defined before
        ' the frame, the dressing and the circles.
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierGrille)

        '0. Cadre--------------------------------
        C0_CadreTracer()

        '0. Habillage------------------------
        C0_HabillageTracer(TypeAffichage)

        'Calcul divers 
        CerclesGestionOptions()

        Dim NumCouleurPostScript As String
        'Tracé des cercles---------------------------------
        For M As Long = UBound(CarteEnCercles) To 1 Step -1
            With CarteEnCercles(M)

                ' Nominal circles that fail IsFiltrer are skipped, and they keep their earlier
                ' Disque and CouleurCirconferencePost values.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then           'Seuls les cercles selectionnés par filtre sont tracés
                    If IsFiltrer(.ValeurStatCouleur) = False Then GoTo CerclesMSuivant
                End If

                ' X and Y are the top-left corner of the bounding square, and r is the diameter:
                ' centre (100, 50) with radius 10 gives X=90, Y=40, r=20.
                Dim X As Integer = .CoordCercleEcran.X - .RayonCercleEcran
                Dim Y As Integer = .CoordCercleEcran.Y - .RayonCercleEcran
                Dim r As Integer = .RayonCercleEcran * 2

                'Corrige les valeurs de la grille avec des mailles trop serrées car une arrondi à 0 ne permet de visualiser qu'un point 
                If YaGrillePoints = True Then If r < 2& And r <> 0 Then r = 2

                ' Val turns empty or non-numeric text into 0, and the text box is read again for
                ' each circle.
                Dim ValeurStatSeuil As Double = Val(Fform1.TextBox12.Text)                                          'Classe à affecter à la valeur de seuil (donc = 0)

                'ValeurStatCercle est en faite la valeur de la super variable
                'la valeur du seuil, si le seuil est validé
                If ValeurStatSeuil > .ValeurStatCercleAbs Or ValeurStatSeuil < 0 Then                          ' Si la valeur de la variable est inférieure à la valeur limite
                    .Disque = True
                    PinceauContourCercle.Color = .CouleurDisque                                                ' Remplissage en disque
                    AffichageCarte.FillEllipse(PinceauContourCercle, X, Y, r, r)
                    AffichageCarte.DrawEllipse(StyloContourCercle, X, Y, r, r)
                    ' Filled discs export with the shared outline color, while rings export their
                    ' own disc color.
                    .CouleurCirconferencePost = couleurcontourcercle

                Else

                    .Disque = False
                    StyloCircumplex.Color = .CouleurDisque
                    ' Rings are 4 px wide on a single map and 2 px in multiple display.
                    If YaAffichageMultiple = False Then StyloCircumplex.Width = 4 Else StyloCircumplex.Width = 2
                    AffichageCarte.DrawEllipse(StyloCircumplex, X, Y, r, r)
                    .CouleurCirconferencePost = CouleurContoursGdiToAI(StyloCircumplex.Color)
                End If
            End With
CerclesMSuivant:

        Next

        '----------------------l 0 l e g e n d e s -------------------------
        If EMFsansLegende = True Then GoTo pasdelegendepourMH
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                LegendeLastXEcran = 0                                           ' Variable semant le bordel si non reinitialisation
                LegendeLastYEcran = 0
                C1e_ChoroRapportLegende(TypeAffichage)
                ' Ratio variables get a legend plus a histogram, and nominal variables get a
                ' legend plus a bar diagram.
                C1d_ChoroRapportHistogramme()
            Case "TypeNominal"
                LegendeLastXEcran = 0                                                             ' Variable semant le bordel si non reinitialisation
                LegendeLastYEcran = 0
                C2c_ChoroNominaleLegende(TypeAffichage)
                C2d_ChoroNominaleDiagramBatons()
        End Select

        'ETAPE 2.1 : taille des classes--------------------------------------
        Dim LegendeCercleX As Integer, LegendeCercleY As Integer
        ' Both legend coordinates start at 0 and are passed as variables to the circle-size
        ' legend.
        C3e_CerclesLegende(LegendeCercleX, LegendeCercleY, TypeAffichage)
        ' The surface is transferred only after all legends are drawn, and the metafile is
        ' released afterwards.
        TransfererGraphicsVersPictureBox(CarteBitmap)
        LibererFichierMetafile(MetaFichier)
        Application.DoEvents()
pasdelegendepourMH:
        ' Disposal runs on both paths, with or without legends.
        PinceauContourCercle.Dispose()
        StyloContourCercle.Dispose()
        StyloCircumplex.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a brush table with slots 0 to 138. Slot 0 is white for class 0, and slots 1 upward
    ''' come from Panel1's controls at odd positions only: with six controls, controls 1, 3 and 5
    ''' become brushes 1, 2 and 3.
    ''' </summary>
    Public Sub C5b_CerclesColoresAffecterCouleursNominale()

        Dim NbCarClasses As Long
        Dim CouleurClasse As String

        ReDim PinceauxChoro(138)
        ReDim PinceauxChoroPost(138)

        Dim compteurbac As Double = 0, CompteurPinceau As Long = 0
        For Each bac In Fform1.Panel1.Controls
            compteurbac = compteurbac + 1
            ' Even-numbered positions are skipped.
            If compteurbac / 2 = Int(compteurbac / 2) Then Continue For
            CompteurPinceau += 1
            PinceauxChoro(CompteurPinceau) = New SolidBrush(bac.backcolor)
            ' Each brush also gets its surface-color string for the AI export, kept at the same
            ' index.
            PinceauxChoroPost(CompteurPinceau) = CouleurSurfacesGdiToAI(PinceauxChoro(CompteurPinceau).Color)
        Next

        ' The loop's counter starts at 1, so slot 0 is only ever set here.
        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        For M As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(M)
                ' ClasseStatCouleur indexes the table directly, so it must be 0 or a slot filled
                ' by the loop.
                .CouleurDisque = PinceauxChoro(.ClasseStatCouleur).Color
                .CouleurSurfaceCerclePost = PinceauxChoroPost(.ClasseStatCouleur)
                ' Any circle in class 0 sets EffectifModalite(0) to 1, so the white class is
                ' counted as present.
                If .ClasseStatCouleur = 0 Then EffectifModalite(0) = 1
            End With
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing when NumCarteQuadrant is 1 or more. Otherwise it runs the launcher for
    ''' TypeCarteEnCours and, for most types, records the macro command after drawing; Lissages,
    ''' Huff, 3D, CerclesMultiples and Bandes write no command here.
    ''' </summary>
    Public Sub DistribuerCartes(TypeAffichage As String, kNiveau As Long)

        If NumCarteQuadrant < 1 Then

            ' The empty Catch swallows any error raised while showing the menu.
            Try
                If Fform1 IsNot Nothing Then Fform1.MenuStrip1.Show()         'Bug si les menus sont absents
            Catch
            End Try

            YaFondCarteDansEcran = False
            Dim _ActionAlDebutTermine As Boolean = False
            Dim EffectifClasse As Integer

            Select Case TypeCarteEnCours
                Case "Choro_VariableRapport" : C1a_ChoroRapportLancer(TypeAffichage, kNiveau, False) : MACRO_ENREGISTRER.EcrireCMD_CHORO_Rapport()
                Case "Choro_VariableNominale" : C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, EffectifClasse) : MACRO_ENREGISTRER.EcrireCMD_CHORO_Nominale() : AfficherProfilCAH()
                Case "Cercles" : C3a_CerclesLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_CERCLES()
                Case "Choro+Cercles" : C4a_ChoroPlusCerclesLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_CHORO_CERCLES() : AfficherProfilCAH()
                Case "CerclesColores" : C5a_CerclesColoresLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_CERCLES_COLORES() : AfficherProfilCAH()
                Case "Nuages" : C6a_NuagesLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_NUAGES()
                Case "NuagesColores" : C7a_NuagesColoresLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_NUAGES_COLORES()
                Case "Lignes" : C15a_LignesLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_LIGNES()
                Case "LignesColorees" : C16a_LignesColoreesLancer(TypeAffichage, kNiveau) : MACRO_ENREGISTRER.EcrireCMD_LIGNES_COLOREES() : AfficherProfilCAH()
                Case "Lissages" : C8a_LissagesLancer(TypeAffichage, kNiveau)
                Case "Huff" : C9a_HuffLancer(TypeAffichage, kNiveau)
                Case "3D" : NewDraw1()
                ' When the multi-circles launcher reports its start-up action, the sub returns
                ' before the legend flag is reset and before the menu updates.
                Case "CerclesMultiples" : C20a_CerclesMultiplesLancer(TypeAffichage, kNiveau, _ActionAlDebutTermine) : If _ActionAlDebutTermine = True Then _ActionAlDebutTermine = False : Exit Sub
                Case "Bandes"
                    If Fform1.RadioButton86.Checked = False Then
                        ' RadioButton86 chooses between the plain band map and the band map by
                        ' ranks.
                        CARTES_BANDES.BandesAfficherCarte(TypeAffichage)
                    Else
                        CARTES_BANDES.BandesAfficherCarteRangs(TypeAffichage)
                    End If
                    Fform1.PictureBox32.Show()
            End Select

            ' Reset after each dispatch, so the next drawing includes its legends unless the flag
            ' is set again.
            EMFsansLegende = False
            If YaAffichageMultiple = True Then
                ' In multiple display, two export items are disabled when
                ' VerifierTagsPictureBoxSpheres returns True and enabled otherwise, while items 23
                ' and 30 are always disabled.
                If VerifierTagsPictureBoxSpheres() = True Then Fform1.ToolStripMenuItem5.Enabled = False : Fform1.ToolStripMenuItem15.Enabled = False Else Fform1.ToolStripMenuItem5.Enabled = True : Fform1.ToolStripMenuItem15.Enabled = True
                Fform1.ToolStripMenuItem23.Enabled = False : Fform1.ToolStripMenuItem30.Enabled = False
            End If

            'Panel des elements carte
            If YaGrillePoints = True Then
                Fform1.Panel47.Hide()
            End If
            Application.DoEvents()
        End If
    End Sub

#Region "C4. CHORO PLUS CERCLES"

    ''' <summary>
    ''' Whatever level the caller passes, both launchers receive level 1.
    ''' </summary>
    Public Sub C4a_ChoroPlusCerclesLancer(TypeAffichage As String, kNiveau As Long)

        Dim _TypeAff As String
        Dim NumTague As Integer = 0

        kNiveau = 1
        Dim EffectifClasse As Integer = 0
        Dim ActionAbandonnee As Boolean = False

        _TypeAff = TypeAffichage
        ' In multiple display, the first pass always goes to a metafile, and the requested type is
        ' kept in _TypeAff.
        If YaAffichageMultiple = True Then
            TypeAffichage = "MetaFile"
        End If

TraitementParTypeDeStat:

        ' In exploration mode, the nominal launcher is used whatever the variable's type.
        If YaExplo = False Then
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    C1a_ChoroRapportLancer(TypeAffichage, kNiveau, ActionAbandonnee)  'Variables ET Définition du niveau de lissage + defaut classesStatCouleur()
                    ' If the ratio launcher is abandoned, the sub ends with no circles and no
                    ' panel changes.
                    If ActionAbandonnee = True Then Exit Sub
                Case "TypeNominal"
                    C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, EffectifClasse)  'Variables ET Définition du niveau de lissage + defaut classesStatCouleur()
            End Select
        Else
            C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, EffectifClasse)  'Variables ET Définition du niveau de lissage + defaut classesStatCouleur()
        End If
        ' Only the nominal launcher sets EffectifClasse; a result of 1 skips the circles and all
        ' interface setup.
        If EffectifClasse = 1 Then GoTo SortieParErreur

        C3a_CerclesLancer(TypeAffichage, kNiveau)      'Variable ET Définition du niveau de lissage  
        ' A screen request in multiple display is drawn to the metafile first, then the loop runs
        ' again for the screen. Clearing _TypeAff makes this test fail on the second pass, which
        ' ends the loop.
        If YaAffichageMultiple = True And _TypeAff = "Ecran" Then
            TypeAffichage = "Ecran" : _TypeAff = "" : GoTo TraitementParTypeDeStat
        End If

        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport" 'ECHELLE
                ' GroupBox5 takes GroupBox4's place only when groups 8 and 7 are both hidden.
                If Fform1.GroupBox8.Visible = False And Fform1.GroupBox7.Visible = False Then
                    Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                    Fform1.GroupBox5.Show()
                End If

        End Select

        Fform1.CheckBox3.Show()
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                ' GroupBox14 is stacked under the panel that belongs to the variable's type.
                Fform1.GroupBox14.Top = Fform1.GroupBox8.Bottom
            Case "TypeNominal" : Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
        End Select
        Fform1.GroupBox14.Show()
        Fform1.Panel12.Hide()
        Fform1.CheckBox21.Show()
        Fform1.ToolStripMenuItem4.Enabled = True : Fform1.ToolStripMenuItem18.Enabled = True
        ' Item 23 is disabled in both branches, and only a geographic-coordinate base map
        ' (YaFondCoordGeo) enables it again below.
        If Fform1.RadioButton51.Checked = True Then
            Fform1.ToolStripMenuItem5.Enabled = True : Fform1.ToolStripMenuItem15.Enabled = True : Fform1.ToolStripMenuItem30.Enabled = True : Fform1.ToolStripMenuItem23.Enabled = False
        Else
            Fform1.ToolStripMenuItem5.Enabled = False : Fform1.ToolStripMenuItem15.Enabled = False : Fform1.ToolStripMenuItem30.Enabled = False : Fform1.ToolStripMenuItem23.Enabled = False
        End If

        If YaFondCoordGeo = True Then                                                               'Cas d'un fondCoordGeo
            Fform1.ToolStripMenuItem23.Enabled = True : Fform1.ToolStripMenuItem31.Enabled = True                 'L'enregistre au format AI
        Else
            Fform1.ToolStripMenuItem23.Enabled = False : Fform1.ToolStripMenuItem31.Enabled = False
        End If

        Fform1.Button1.Enabled = True
        Application.DoEvents()
SortieParErreur:

    End Sub
#End Region

#Region "C7. TRACER UNE CARTE DE NUAGES DE POINTS AVEC COULEURS STATISTIQUES FONCTION DU TYPE DE VARIABLES : RAPPORT OU NOMINALE"
    ''' <summary>
    ''' The level sets the starting stage. Level 1 or any unknown value runs define, calibrate,
    ''' classify and draw; level 2 skips define; level 3 only draws, using the existing calibration
    ''' and colors.
    ''' </summary>
    Public Sub C7a_NuagesColoresLancer(TypeAffichage As String, kNiveau As Long)

        Dim intEffectifClasse As Integer
        Dim ActionAbandonnee As Boolean = False

        Fform1.CheckBox25.Hide()
        Select Case kNiveau
            Case 1 : GoTo qniv2   'Cas où le niveau de lissage doit être appliqué (on part de la variable de base)
            Case 2 : GoTo qniv1   'Cas où le niveau de lissage a deja été fait au cours d'une etape anterieure
            Case 3 : GoTo qniv3   'Cas où la calibration a deja été faite
            Case Else : GoTo qniv2
        End Select

qniv2:
        C7b_NuagesDefinir(TypeAffichage)

qniv1:
        C7c_NuagesCalibrer()

        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                ' The per-class arrays are sized to Nclas before the discretization fills them.
                ReDim Effectifs(Nclas)                          'Tableau d'effectif de la variable rapport
                ReDim EffectifsHistogramme(Nclas)
                ReDim Moyennes(Nclas)
                ReDim EcartTypes(Nclas)
                ReDim Minimas(Nclas)
                ReDim Maximas(Nclas)
                Discret_Initialiser(NumVarSelectCouleur, ActionAbandonnee)
                ' On abandonment, ClicSurBoutonCarto is called and nothing is drawn.
                If ActionAbandonnee = True Then ClicSurBoutonCarto() : Exit Sub
                AffecterClasse_1()
                C7d_NuagesColoresAffecterCouleursRapport()
                Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                Fform1.GroupBox5.Show()
            Case "TypeNominal" : DISCRETISATIONS.Tabulation(intEffectifClasse)
                ' A single nominal class ends the sub without drawing.
                If intEffectifClasse = 1 Then GoTo SortieParErreur
                C7d_NuagesColoresAffecterCouleursNominale()
        End Select

qniv3:
        ' Multiple display always draws a metafile first, then draws the requested type, so a
        ' "MetaFile" request is drawn twice.
        If YaAffichageMultiple = True Then
            C7e_NuagesColoresTracer("MetaFile")
        End If
        C7e_NuagesColoresTracer(TypeAffichage)

        Fform1.CheckBox3.Show()
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                Fform1.GroupBox16.Top = Fform1.GroupBox5.Bottom
            Case "TypeNominal" : Fform1.GroupBox16.Top = Fform1.GroupBox1.Bottom
        End Select
        Fform1.GroupBox16.Left = Fform1.GroupBox6.Left : Fform1.GroupBox16.Show()

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True : Fform1.ToolStripMenuItem15.Enabled = True : Fform1.ToolStripMenuItem30.Enabled = True : Fform1.ToolStripMenuItem18.Enabled = True : Fform1.ToolStripMenuItem23.Enabled = False
        Fform1.Button1.Enabled = True
        Fform1.Label21.Hide() : Fform1.Panel16.Hide()
        ' During a macro with TypeDiscret 7, Button31 is clicked by code.
        If YaMacroEnCours = True And TypeDiscret = 7 Then Fform1.Button31.Focus() : Fform1.Button31.PerformClick()
        Application.DoEvents()

SortieParErreur:

    End Sub

    ''' <summary>
    ''' Définit les polygones des nuages : CarteChoro (C1b_ChoroDefinir) plus, pour chaque unité, la
    ''' valeur de la variable quantité (absolue, signée, signe : 1 positif, 2 négatif, 0 nul ou
    ''' manquant) et le nombre de polygones de son identifiant ; la somme va dans Label19.
    ''' </summary>
    Private Sub C7b_NuagesDefinir(TypeAffichage As String)
        C1b_ChoroDefinir()
        ' Counts the polygons of each IdenChoro: an identifier with three polygons gets NumSegment
        ' 3.
        Dim Segments As New Dictionary(Of String, Long)
        For k As Long = 1 To UBound(CarteChoro)
            If Segments.ContainsKey(CarteChoro(k).IdenChoro) Then
                Segments(CarteChoro(k).IdenChoro) += 1
            Else
                Segments.Add(CarteChoro(k).IdenChoro, 1)
            End If
        Next
        Dim SommeStat As Double = 0
        Dim k1 As Long = 0
        With FondAI(CalqueCarteSurface)
            For NumUnite As Long = 1 To .NumUnitesCalqueAI
                If .DataCalque(NumUnite).Stat.Matched <> 1 Then Continue For
                ' k1 pairs the n-th matched unit with CarteChoro(n); unmatched units do not
                ' advance it.
                k1 += 1
                Dim Valeur As Double = Val(.DataCalque(NumUnite).Stat.ValeurStat(NumVarSelectCercle))
                With CarteChoro(k1)
                    .NumSegment = Segments(.IdenChoro)
                    .ValeurStatNuagesSignee = Valeur
                    .ValeurStatNuagesAbs = Math.Abs(Valeur)
                    If Valeur = -1.0E+99 Or Valeur = 0 Then
                        .ValeurStatNuagesPositive = 0
                    ElseIf Valeur > 0 Then
                        .ValeurStatNuagesPositive = 1
                    Else
                        .ValeurStatNuagesPositive = 2
                    End If
                    ' The missing marker is left out of the sum, and each polygon adds its share
                    ' of the value: 90 over 3 polygons adds 30 for each.
                    If Valeur <> -1.0E+99 Then SommeStat += .ValeurStatNuagesAbs / .NumSegment
                End With
            Next
        End With
        ' Str puts a leading space before positive numbers; Val ignores it when C7c reads the sum
        ' back.
        Fform1.Label19.Text = Str(SommeStat)
    End Sub

    Private Sub C7c_NuagesCalibrer()

        Dim k As Long
        Dim Total As Double, NumClasseMax As Double = 0


        nPolygones = UBound(CarteChoro)
        ' This is the sum that C7b wrote into Label19.
        Dim SumStat As Double = Val(Fform1.Label19.Text)                            'Récupération de la somme de la variable choro
        ValeurPoint = Val(Fform1.TextBox2.Text)                                     'Lecture de la valeur d'un point
        Dim NbPGenere As Double = Val(Fform1.TextBox1.Text)                         '# de points a générer

        ' With no point value given, the sum is spread over the requested count: a sum of 1000 and
        ' 200 points gives 5 per point.
        If ValeurPoint <= 0 Then ValeurPoint = SumStat / NbPGenere                  'Si pas de valeur définie alors alors ValeurPoint = SumStat / NbPGenere

        For k = 1 To nPolygones
            With CarteChoro(k)
                Total = .ValeurStatNuagesAbs
                Select Case Total
                    ' 1E+99 is the absolute value of the missing marker -1E+99. Missing or zero
                    ' values get no points, and slot 0 holds X = -1.
                    Case 1 * 10 ^ 99, Is = 0
                        .NumPointsNuages = 0
                        ReDim .CoordNuagesEcran(0)
                        .CoordNuagesEcran(0).X = -1
                    Case Else
                        ' Rounds half up: 90 / 5 / 3 = 6 points; 7 / 5 / 1 = 1.4 gives 1; 2.5
                        ' gives 3. Any positive value that rounds to 0 still gets one point.
                        Dim Fois As Double = Total / ValeurPoint / .NumSegment, PartieDecimale As Double = Fois - Int(Fois)      'PartieDecimale est soit 0 soit un chiffre décimal
                        If PartieDecimale < 0.5 Then .NumPointsNuages = Int(Fois)
                        If PartieDecimale >= 0.5 Then .NumPointsNuages = Int(Fois) + 1
                        If .NumPointsNuages = 0 And Total > 0 Then .NumPointsNuages = 1

                        ' The arrays run from 0 to n, with slot 0 holding X = -1 and the points in
                        ' slots 1 to n.
                        ReDim .CoordNuagesEcran(.NumPointsNuages)
                        ReDim .CoordNuagesAI(.NumPointsNuages)
                        .CoordNuagesEcran(0).X = -1
                End Select


            End With
        Next


    End Sub
#End Region


End Module
