' Draws proportional circles coloured by a second variable, assigns those colours from the colour
' panel, and sends each map type to its own launch routine. DistribuerCartes is the entry point:
' it picks a launcher by TypeCarteEnCours, and launchers such as C4a and C7a prepare data, classes
' and colours before calling their tracing routine. Module state carries results between steps:
' CarteEnCercles and CarteChoro hold per-symbol geometry and colours, and PinceauxChoro holds the
' class brushes. Flags such as YaAffichageMultiple, YaGrillePoints and EMFsansLegende steer where
' and how output is drawn. C5c reads each circle's CouleurDisque, which C5b fills in from the
' class brushes.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports VB = Microsoft.VisualBasic
Imports Donnees = Rennodex.LireDonnees
Partial Module TraceCarte

#Region "Cercles proportionnels colorés"

    '*************************************************************
    Public Sub C5c_CerclesColoresTracer(ByVal TypeAffichage As String)
        'Traçage des cercles proportionnels colorés par une variable catégorielle
        '*************************************************************

        Dim Bp As New SolidBrush(Color.Red)
        Dim Stylo1 As New Pen(Color.Black)
        Dim Stylo2 As New Pen(Color.Black)
        Dim Sty As Pen
        Dim Sty2 As Pen
        Dim couleur_stylo As String
        Dim couleur_stylo_pos As String
        Dim couleur_stylo_neg As String
        Dim couleur_cercle As String
        Dim FichierEcran As String
        Dim i As Long
        Dim Xmin As Integer
        Dim Ymin As Integer
        Dim Diam As Integer
        Dim Meth As Double
        ' Stylo1 takes the back colour of the first checked control in Panel9 and stays black if
        ' none is checked.
        For Each Ct As Object In Donnees.Fform1.Panel9.Controls
            If Ct.checked = True Then
                Stylo1.Color = Ct.backcolor
                Exit For
            End If
        Next

        ' The PostScript forms of the three outline colours are computed once here and then stored
        ' on each circle as it is drawn, so EMF/PostScript output can repeat the same outlines.
        couleur_stylo = CouleurGdiToPostscriptContours(Stylo1.Color)
        Sty = New Pen(Color.Blue)
        Sty2 = New Pen(Color.Red)
        couleur_stylo_pos = CouleurGdiToPostscriptContours(Sty.Color)
        couleur_stylo_neg = CouleurGdiToPostscriptContours(Sty2.Color)

        Stylo1.Width = 1
        Sty.Width = 2
        Sty2.Width = 2

        'Caractéristiques de la carte
        '----------------------------
        With Donnees.Fform1
            ' Negatif_Positif decides below whether outlines use one colour or are split by the
            ' sign of each circle's value.
            Negatif_Positif = C3f_Negatif_Positif()
        End With


        'Nom du fichier Metafile
        '-----------------------
        FichierEcran = ""
        ' Only "MetaFile" gets a file name. Multiple display uses its own file, and otherwise a
        ' non-empty FichierCarteMacro wins over the default name; "Ecran" and any other value
        ' leave the name empty.
        Select Case TypeAffichage
            Case "MetaFile"
                If YaAffichageMultiple = True Then
                    FichierEcran = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then
                        FichierEcran = FichierCarteMacro
                    Else
                        FichierEcran = FichierMetaFile()
                    End If
                End If
            Case "Ecran" : FichierEcran = ""
        End Select

        'Définir la des caractéristiques du graphique
        '--------------------------------------------
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierEcran)

        'Traçage du cadre
        '----------------
        C0_CadreTracer()

        'Dessiner l'habillage
        ' -------------------
        C0_HabillageTracer(TypeAffichage)

        'Dessiner les cercles
        ' --------------------
        Dim NbCercles As Long = UBound(CarteEnCercles)
        Module2.CerclesGestionOptions()
        ' Circles are visited from the last index down to 1, so lower-index circles are painted
        ' later and sit on top of those drawn before them.
        For i = NbCercles To 1 Step -1
            With CarteEnCercles(i)
                ' For a nominal colour variable, circles whose category fails IsFiltrer jump to
                ' label 93 at End With. They draw nothing and keep their previous Disque and
                ' PostScript outline values.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    If IsFiltrer(.ValeurStatCouleur) = False Then
                        GoTo 93
                    End If
                End If
                'Coordonnées du cercle à l'échelle de l'écran
                Ymin = CDbl(.CoordCercleEcran.Y - .RayonCercleEcran)
                ' This is the top-left corner of the square enclosing the circle; assigning to
                ' Integer rounds the Double. For example, centre X 100.6 and radius 10.3 give Xmin
                ' 90.3 → 90 and Diam 20.6 → 21.
                Xmin = CDbl(.CoordCercleEcran.X - .RayonCercleEcran)
                Diam = CDbl(.RayonCercleEcran * 2)

                ' On a point grid, a circle whose diameter rounds to 1 is widened to 2 pixels so
                ' it stays visible. A zero diameter is left alone, so empty cells still draw
                ' nothing.
                If YaGrillePoints = True Then
                    If Diam < 2 And Diam <> 0 Then
                        Diam = 2
                    End If
                End If

                Meth = Val(Donnees.Fform1.TextBox12.Text)
                ' TextBox12 holds a threshold on the absolute value: circles below it are filled
                ' discs, and circles at or above it are rings in their category colour. With 50, a
                ' circle of 30 is filled and one of 120 becomes a ring; a negative threshold makes
                ' every circle a disc. .Disque records which case was drawn.
                If Meth > .ValeurStatCercleAbs Or Meth < 0 Then
                    .Disque = True
                    Bp.Color = .CouleurDisque

                    'Déssiner les cercles brillants
                    ' ----------------------------
                    AffichageCarte.FillEllipse(Bp, Xmin, Ymin, Diam, Diam)
                    ' With a uniform outline, the Panel9 colour is used. Otherwise circles with
                    ' positive values get the 2-pixel red pen and the others the blue one, and the
                    ' PostScript colour stored matches the pen drawn.
                    If Negatif_Positif = False Then
                        AffichageCarte.DrawEllipse(Stylo1, Xmin, Ymin, Diam, Diam) : .CouleurCirconferencePost = couleur_stylo
                    Else
                        If .ValeurStatPositive = True Then
                            AffichageCarte.DrawEllipse(Sty2, Xmin, Ymin, Diam, Diam)
                            .CouleurCirconferencePost = couleur_stylo_neg
                        Else
                            AffichageCarte.DrawEllipse(Sty, Xmin, Ymin, Diam, Diam)
                            .CouleurCirconferencePost = couleur_stylo_pos
                        End If
                    End If
                Else
                    .Disque = False
                    Stylo2.Color = .CouleurDisque
                    ' Rings are 4 pixels thick on a single map and 2 under multiple display.
                    If YaAffichageMultiple = False Then
                        Stylo2.Width = 4
                    Else
                        Stylo2.Width = 2
                    End If
                    AffichageCarte.DrawEllipse(Stylo2, Xmin, Ymin, Diam, Diam)
                    ' A ring's PostScript outline colour comes from its category colour, because
                    ' the ring itself carries that colour.
                    .CouleurCirconferencePost = CouleurGdiToPostscriptContours(Stylo2.Color)
                End If
93:         End With
        Next i

        'Afficher la légende de la taille des cercles
        '-------------------------------------------'
        If EMFsansLegende = True Then GoTo 1
        ' When EMFsansLegende is set, the jump above to label 1 skips the legends, the picture box
        ' transfer and the metafile release, and goes straight to disposal. xLeg and yLeg stay at
        ' 0 when passed to C3e_CerclesLegende.
        Dim xLeg As Integer, yLeg As Integer
        ' The colour legend and its histogram or bar chart depend on the colour variable's type,
        ' and the legend position trackers are reset to 0 first. Any other type gets only the
        ' circle-size legend.
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0
                C1e_ChoroRapportLegende(TypeAffichage)
                C1d_ChoroRapportHistogramme()
            Case "TypeNominal"
                LegendeLastXEcran = 0
                LegendeLastYEcran = 0
                C2c_ChoroNominaleLegende(TypeAffichage)
                C2d_ChoroNominaleDiagramBatons()
        End Select
        C3e_CerclesLegende(xLeg, yLeg, TypeAffichage)


        'Traçage de l'image à l'écran
        '----------------------------
        TransfererGraphicsVersPictureBox(CarteBitmap)

        'Libérer le pointeur
        ' ------------------
        LibererFichierMetafile(MetaFichier)

1:      Bp.Dispose()
        ' Label 1 sits on the first disposal, so the brush and pens are released on both the
        ' normal path and the legend-free jump.
        Stylo1.Dispose() : Stylo2.Dispose()
        Sty.Dispose() : Sty2.Dispose()
    End Sub

    '*************************************************************
    Sub C5b_CerclesColoresAffecterCouleursNominale()
        'Affecter les couleurs aux cercles selon les modalités de la variable nominale
        'décrites dans la liste des couleurs de la partie carto
        '*************************************************************

        ' Définir le nombre de pinceaux
        ' ------------------------------
        ReDim PinceauxChoro(138)
        ' Slots 0 to 138 are allocated for both the GDI brushes and their PostScript surface
        ' colours; slot 0 is filled with white below.
        ReDim PinceauxChoroPost(138)

        'Définir les couleurs des pinceaux cochés dans le panel des couleurs
        ' -----------------------------------------------------------------
        Dim Ncount As Double = 0
        Dim N As Long = 0
        ' Only odd-positioned controls of Panel1 (1st, 3rd, 5th...) yield a brush, because Ncount
        ' is odd when halving it leaves a fraction. Controls 1, 3 and 5 therefore become brushes
        ' 1, 2 and 3.
        For Each Ctrl As Object In Donnees.Fform1.Panel1.Controls
            Ncount = Ncount + 1
            If Ncount / 2 <> Int(Ncount / 2) Then
                N = N + 1
                PinceauxChoro(N) = New SolidBrush(Ctrl.backcolor)
                PinceauxChoroPost(N) = CouleurGdiToPostscriptSurface(PinceauxChoro(N).Color)    ' Pour le mode EMF
            End If
1:      Next Ctrl

        'Définir le pinceaux blanc pour les cercles de nombre=0 et non filtrés
        ' ---------------------------------------------------------------
        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

        'Affecter les couleurs aux cercles
        '---------------------------------
        For N = 1 To UBound(CarteEnCercles)
            ' Each circle takes the brush indexed by its class, so ClasseStatCouleur must be 0 or
            ' one of the indices filled above. EffectifModalite(0) is set to 1 whenever any circle
            ' falls in class 0.
            With CarteEnCercles(N)
                ' Pour l'écran
                .CouleurDisque = PinceauxChoro(.ClasseStatCouleur).Color
                ' Pour le mode EMF
                .CouleurSurfaceCerclePost = PinceauxChoroPost(.ClasseStatCouleur)
                If .ClasseStatCouleur = 0 Then EffectifModalite(0) = 1
            End With
        Next N

    End Sub

#End Region

End Module

#Region "Séquenceur de cartes"
Partial Module TraceCarte
    ''' <summary>
    ''' Draws the current map by calling the launcher for TypeCarteEnCours, then builds its command
    ''' text through CommandesCartes where one is defined.
    ''' </summary>
    Public Sub DistribuerCartes(ByVal TypeAffichage As String, ByVal kNiveau As Long)

        Dim Cmd As String
        Dim NumArc As Integer

        ' Nothing is drawn while NumCarteQuadrant is 1 or more.
        If NumCarteQuadrant >= 1 Then Exit Sub

        YaFondCarteDansEcran = False

        ' An unknown map type draws nothing, but the resets and menu handling after the Select
        ' still run. Lissages, Huff, 3D, Liens, LiensColores, CerclesMultiples and Bandes produce
        ' no command text.
        Select Case TypeCarteEnCours

            Case "Choro_VariableRapport"
                ' ---------
                Dim AlerteMessage As Boolean = False
                C1a_ChoroRapportLancer(TypeAffichage, kNiveau, AlerteMessage)
                Cmd = CommandesCartes.EcrireCMD_CHORO_Rapport

            Case "Choro_VariableNominale"
                ' ---------
                C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, NumArc)
                Cmd = CommandesCartes.EcrireCMD_CHORO_Nominale
                ' AfficherProfilCAH follows nominal choropleths, choropleth plus circles, coloured
                ' circles and coloured lines only.
                AfficherProfilCAH()

            Case "Cercles"
                ' -------
                C3a_CerclesLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_CERCLES()

            Case "Choro+Cercles"
                ' --------------
                C4a_ChoroPlusCerclesLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_CHORO_CERCLES()
                AfficherProfilCAH()

            Case "CerclesColores"
                ' ---------------
                C5a_CerclesColoresLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_CERCLES_COLORES()
                AfficherProfilCAH()

            Case "Nuages"
                ' ------
                C6a_NuagesLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_NUAGES()

            Case "NuagesColores"
                ' --------------
                C7a_NuagesColoresLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_NUAGES_COLORES()

            Case "Lignes"
                ' ------
                C15a_LignesLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_LIGNES()

            Case "LignesColorees"
                ' ---------------
                C16a_LignesColoreesLancer(TypeAffichage, kNiveau)
                Cmd = CommandesCartes.EcrireCMD_LIGNES_COLOREES()
                AfficherProfilCAH()

            Case "Lissages"
                ' --------
                C8a_LissagesLancer(TypeAffichage, kNiveau)

            Case "Huff"
                ' ----
                C9a_HuffLancer(TypeAffichage, kNiveau)
            Case "3D"
                NewDraw1()
            ' Under multiple display, links are traced twice: first onto the metafile, then onto
            ' the requested target.
            Case "Liens"
                ' ------
                If YaAffichageMultiple = True Then C10a_LiensTracer("MetaFile") ' Dessiner les liens du fond de carte sur le métafile
                C10a_LiensTracer(TypeAffichage)

            Case "LiensColores"
                ' ------
                If YaAffichageMultiple = True Then C11a_LiensColoresTracer("MetaFile") ' Dessiner les liens du fond de carte sur le métafile
                C11a_LiensColoresTracer(TypeAffichage)

            Case "CerclesMultiples" : C20a_CerclesMultiplesLancer(TypeAffichage, kNiveau)

            Case "Bandes"
                ' RadioButton86 chooses between the rank-based band map and the plain one.
                If Fform1.RadioButton86.Checked = False Then
                    BandesAfficherCarte(TypeAffichage)
                Else
                    BandesAfficherCarteRangs(TypeAffichage)
                End If

                Fform1.PictureBox32.Show()
        End Select

12:     EMFsansLegende = False

        ' EMFsansLegende was just reset, so suppressing legends lasts for one map only. Multiple
        ' display then disables MenuItem5, 15 and 23, even if a launcher enabled them.
        If YaAffichageMultiple = True Then
            Fform1.MenuItem5.Enabled = False
            Fform1.MenuItem15.Enabled = False
            Fform1.MenuItem23.Enabled = False
        End If

        If YaGrillePoints = True Then Fform1.Panel47.Hide()

        ' DoEvents lets pending window messages, including repaints, run before returning.
        Application.DoEvents() '4.7.10

    End Sub

End Module
#End Region

#Region "Bibliothèque de traitements cartographiques"
Partial Module TraceCarte

    '*************************************************************
    Sub C4a_ChoroPlusCerclesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        '*************************************************************
        Dim NumArc As Integer = 0
        Dim Buff As Long
        Dim AncTypeAffichage As String
        Dim AlerteMessage As Boolean = False

        ' kNiveau is forced to 1 whatever the caller passed, so both launchers below always run at
        ' level 1.
        kNiveau = 1

        'Conserver le paramètre de TypeAffichage initial pour le traitement des cercles juste avant
        ' --------------------------------------------------------------------------------------
        AncTypeAffichage = TypeAffichage

        ' Under multiple display, the first pass always targets the metafile, and AncTypeAffichage
        ' keeps the requested target for a second pass.
        If YaAffichageMultiple = True Then TypeAffichage = "MetaFile"
23:     If YaExplo = False Then
            'Tracer les discontinuité du fond de carte
            '----------------------------------------
            Select Case TypeStat(NumVarSelectCouleur)
                ' Without YaExplo the choropleth type follows the colour variable; with it, a
                ' nominal choropleth is always drawn. An alert from the ratio launcher ends the
                ' routine at label 1 before any circles are drawn.
                Case "TypeRapport" : C1a_ChoroRapportLancer(TypeAffichage, kNiveau, AlerteMessage)
                    If AlerteMessage = True Then GoTo 1
                Case "TypeNominal" : C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, NumArc)
            End Select
        Else
            C2a_ChoroNominaleLancer(TypeAffichage, kNiveau, NumArc)
        End If

        ' NumArc = 1 from the nominal launcher skips the circles and all panel setup.
        If NumArc = 1 Then GoTo 3
        C3a_CerclesLancer(TypeAffichage, kNiveau)
        ' With multiple display and a requested "Ecran", the metafile pass ends here.
        ' TypeAffichage becomes "Ecran" and AncTypeAffichage is emptied, and control returns to
        ' label 23 to redraw choropleth and circles on screen. The emptied value stops a third
        ' pass.
        If YaAffichageMultiple = True And AncTypeAffichage = "Ecran" Then TypeAffichage = "Ecran" : AncTypeAffichage = "" : GoTo 23

        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"  'Si Rapports : Montrer groupe d'options et Résidus
                ' GroupBox5 is aligned with GroupBox4 and shown only when GroupBox8 and GroupBox7
                ' are both hidden.
                If Fform1.GroupBox8.Visible = False And Fform1.GroupBox7.Visible = False Then
                    Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                    Fform1.GroupBox5.Show() '2.10C
                End If
            Case "TypeNominal"
        End Select

        Fform1.CheckBox3.Show()
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                ' GroupBox14 is stacked below GroupBox8 for ratio variables and below GroupBox1
                ' for nominal ones. For other types it keeps its position but is still shown.
                Fform1.GroupBox14.Top = Fform1.GroupBox8.Bottom
            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
        End Select
        Fform1.GroupBox14.Show()

        Fform1.Panel12.Hide()
        Fform1.CheckBox21.Show()  '1.24A

        '04.02.06
        Fform1.MenuItem4.Enabled = True : Fform1.MenuItem18.Enabled = True
        ' MenuItem5 and MenuItem15 follow RadioButton51; MenuItem23 stays disabled either way.
        If Fform1.RadioButton51.Checked = True Then
            Fform1.MenuItem5.Enabled = True : Fform1.MenuItem15.Enabled = True : Fform1.MenuItem23.Enabled = False
        Else
            Fform1.MenuItem5.Enabled = False : Fform1.MenuItem15.Enabled = False : Fform1.MenuItem23.Enabled = False
        End If

        Fform1.Button1.Enabled = True '1.26B

3:
1:  End Sub

    '*************************************************************
    Sub C7a_NuagesColoresLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        '*************************************************************

        Dim NumArc As Integer, AlerteMessage As Boolean = False

        Fform1.CheckBox25.Hide() 'bouton des valeurs cumul
        ' Level 1 and unlisted levels define the clouds. Level 2 keeps the existing definitions
        ' but still recalibrates and recolours. Level 3 jumps to label 2 and only redraws with the
        ' colours already assigned.
        Select Case kNiveau
            Case 1  'Niveau 1 = Var active nominale : TypeNominal
                    '------------------------------------------------------------
                C7b_NuagesDefinir(TypeAffichage)

            Case 2  'Niveau 2 = Var active rapport : TypeRapport
            Case 3  'Discontinuités sur clusters
                GoTo 2
            Case Else
                C7b_NuagesDefinir(TypeAffichage)
        End Select

        C7c_NuagesCalibrer()
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport" 'Variable active=rapport
                ' The per-class arrays are sized Nclas + 1, giving indices 0 to Nclas.
                Effectifs = New Int64(Nclas) {}
                EffectifsHistogramme = New Int64(Nclas) {}
                Moyennes = New Double(Nclas) {}
                EcartTypes = New Double(Nclas) {}

                ' On an alert, control returns to the carto button handler and the routine exits
                ' without drawing.
                Discret_Initialiser(NumVarSelectCouleur, AlerteMessage)
                If AlerteMessage = True Then ClicSurBoutonCarto() : Exit Sub
                AffecterClasse_1()      'Lui affecter une classe de discrétisation 
                C7d_NuagesColoresAffecterCouleursRapport()

                Fform1.GroupBox5.Left = Fform1.GroupBox4.Left : Fform1.GroupBox5.Show() '2.10C Afficher les barres d'options

                'Variable active=nominale : compter les variables nominales
                '----------------------------------------------------------
            Case "TypeNominal"
                ' NumArc = 1 from Tabulation exits through label 1 before anything is traced.
                Tabulation(NumArc)
                If NumArc = 1 Then GoTo 1
                C7d_NuagesColoresAffecterCouleursNominale()
        End Select

2:      If YaAffichageMultiple = True Then C7e_NuagesColoresTracer("MetaFile") ' Dessiner les liens du fond de carte sur le métafile
        ' Under multiple display this second call follows the metafile pass just above, so both
        ' targets carry the clouds.
        C7e_NuagesColoresTracer(TypeAffichage)

        Fform1.Panel12.Hide()
3:      Fform1.CheckBox3.Show() 'bouton légende

        ' GroupBox16 is placed below GroupBox5 or GroupBox1 according to the variable type, then
        ' aligned with GroupBox6.
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport" : Fform1.GroupBox16.Top = Fform1.GroupBox5.Bottom
            Case "TypeNominal" : Fform1.GroupBox16.Top = Fform1.GroupBox1.Bottom
        End Select

        Fform1.GroupBox16.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox16.Show()

        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True : Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.MenuItem23.Enabled = False
        Fform1.Button1.Enabled = True

        Fform1.Label21.Hide()  '5.10
        Fform1.Panel16.Hide()  'Inclusion - commentaire  '5.10

        '1.22E 17.05.02- Si traitement par lot, et que l'on traite une discrétisation comme variable de deux carto nominale
        If YaMacroEnCours = True And TypeDiscret = 7 Then
            ' During a macro run with TypeDiscret 7, Button31 is focused and clicked in code,
            ' chaining the next step without user input.
            Fform1.Button31.Focus()
            Fform1.Button31.PerformClick()
        End If

1:  End Sub

    '*************************************************************
    Private Sub C7c_NuagesCalibrer()
        '*************************************************************
        ' -----------------------------------------
        'Valeur d'un point le la symbologie nuage
        ' -----------------------------------------
        Dim TotalVariable As Double
        Dim i As Long
        Dim Avaleur As Double
        Dim Nb_pts As Double
        Dim NbreDePoints As Double

        ' Polygons are processed from index 1 up to this upper bound of CarteChoro.
        nPolygones = UBound(CarteChoro)   ' je le garde sans le décaler !!!
        TotalVariable = Val(Fform1.Label19.Text)
        ValeurPoint = Val(Fform1.TextBox2.Text)
        NbreDePoints = Val(Fform1.TextBox1.Text)

        ' A non-positive point value is derived from the total and the requested point count; for
        ' example, a total of 10000 with 500 points gives 20 per point.
        If ValeurPoint <= 0 Then ValeurPoint = TotalVariable / NbreDePoints

        ' -------------------
        ' Création des points
        ' --------------------
        For i = 1 To nPolygones
            With CarteChoro(i)
                Avaleur = .ValeurStatNuagesAbs

                ' A value of 0 or the 1.0E+99 marker gets no points, only one screen coordinate
                ' with X = -1. CoordNuagesAI is not reallocated in that case.
                Select Case Avaleur
                    Case 0, 1.0E+99
                        .NumPointsNuages = 0
                        ReDim .CoordNuagesEcran(0)
                        .CoordNuagesEcran(0).X = -1
                    Case Else
                        ' The count is the value divided by the point value and by NumSegment,
                        ' then rounded by Math.Round, where halves go to the even number. For
                        ' example, 130 / 20 / 2 = 3.25 gives 3. A positive value that rounds to 0
                        ' still gets one point.
                        Nb_pts = Avaleur / ValeurPoint / .NumSegment
                        .NumPointsNuages = Round(Nb_pts, 0)
                        If .NumPointsNuages = 0 And Avaleur > 0 Then .NumPointsNuages = 1
                        ' Both coordinate arrays get indices 0 to NumPointsNuages, and entry 0 of
                        ' the screen array is set to X = -1.
                        ReDim .CoordNuagesAI(CDbl(.NumPointsNuages))
                        ReDim .CoordNuagesEcran(CDbl(.NumPointsNuages))
                        CarteChoro(i).CoordNuagesEcran(0).X = -1
                End Select
            End With
1:      Next i

    End Sub

End Module
#End Region
