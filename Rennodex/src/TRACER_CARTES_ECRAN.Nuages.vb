' Draws point-cloud maps, in which each CarteChoro polygon receives randomly placed square dots,
' and also handles the hover title, four-slot metafile composition and the contiguity-graph
' launch. C6a_NuagesLancer enters a define, calibrate and draw chain at a chosen step.
' C6b_NuagesTracer fills every polygon with a mask colour, generates dots by rejection sampling on
' the first pass, and replays the stored dots after that. Dot positions live in CarteChoro, where
' slot 0 of CoordNuagesEcran marks whether they have been generated, so redraws keep the same
' cloud. All drawing goes through the shared CarteBitmap, AffichageCarte and MetaFichier, which
' DefinirEspaceGraphique prepares before any fill.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices

Partial Module TRACER_CARTES_ECRAN

#Region "Cartes Nuages de points"

    ''' <summary>
    ''' Starts the point-cloud chain at step kNiveau: 1 defines, calibrates and draws, 2 calibrates
    ''' and draws, and 3 only draws. The labels fall through, so each entry point runs every later
    ''' step. A value outside 1 to 3 matches no case and also starts at definition.
    ''' </summary>
    Public Sub C6a_NuagesLancer(TypeAffichage As String, kNiveau As Long)

        Select Case kNiveau
            Case 1
                GoTo NiveauDefinir
            Case 2
                GoTo NiveauCalibre
            Case 3
                GoTo NiveauTracer
        End Select

NiveauDefinir:
        C7b_NuagesDefinir(TypeAffichage)
NiveauCalibre:
        C7c_NuagesCalibrer()
NiveauTracer:

        ' In multiple display the map is first written to the metafile of the selected slot and
        ' then drawn again with the requested type, so the slot file and the requested output
        ' match.
        If YaAffichageMultiple = True Then
            C6b_NuagesTracer("MetaFile")
        End If

        'Tracer la carte
        C6b_NuagesTracer(TypeAffichage)

        ' Once a map exists, the panels, options and save menus that need one are shown or
        ' enabled, while the clipboard copy entry is disabled.
        Fform1.Panel12.Hide()
        Fform1.CheckBox3.Show()

        Fform1.GroupBox16.Top = Fform1.GroupBox9.Top
        Fform1.GroupBox16.Left = Fform1.GroupBox9.Left
        Fform1.GroupBox16.Show()

        'Menu Enregistrer
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        'Menu Copier vers le Presse-papier
        Fform1.ToolStripMenuItem23.Enabled = False

        Fform1.Button1.Enabled = True

        Fform1.Label21.Show() 'Label Verouillage Cartes calques

        Fform1.Panel16.Show()

        ' Lets the form repaint and handle pending input before returning.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Draws in this order: mask fill of all polygons, dots per polygon, optional contours, then
    ''' frame dressing, legend and transfer to the PictureBox. The mask pass must come first,
    ''' because dot placement reads the bitmap back and treats pixels still of the mask colour as
    ''' free.
    ''' </summary>
    Public Sub C6b_NuagesTracer(TypeAffichage As String)

        'TypeAffichage = "Ecran" : affichage Ecran des variables colorées et/ou cercles proportionnels
        'TypeAffichage = "MetaFile" : sauvegarde en fichier Metafile (non tracé à l'écran)

        Dim pSolidBrushTexte = New SolidBrush(Color.Black) 'Objet SolidBrush: Texte

        ' Working brush for the dots. Its colour changes per polygon when colours follow the sign
        ' of the statistic. The AI strings are colour texts kept on each polygon in the *Post
        ' fields.
        Dim FillGdi_Point_PositifGdi As SolidBrush = New SolidBrush(Color.Black) 'Objet SolidBrush: points tracés
        Dim FillGdi_Point_PositifAI As String = CouleurSurfacesGdiToAI(FillGdi_Point_PositifGdi.Color)

        Dim CouleurPointPositifGdi As SolidBrush = New SolidBrush(Color.Blue) 'Objet SolidBrush: points positifs
        Dim CouleurPointNegatifGdi As SolidBrush = New SolidBrush(Color.Red) 'Objet SolidBrush: points négatifs
        Dim CouleurPointNuagesDefaut_Gdi As SolidBrush = New SolidBrush(Color.White) 'Objet SolidBrush: points sans statistiques

        Dim CouleurPointPositifAI As String
        Dim FillGdi_Point_NegatifAI As String
        Dim FillGdi_Point_DefautAI As String

        Dim FillGdi_Masque_ChoroGdi As SolidBrush

        Dim StrokeGdi_Fond_ChoroAI As String
        Dim StrokeGdi_Fond_ChoroGdi As Pen
        Dim CouleurFillAiMasqueChoro As String = "0 0 0 0.05 k"

        Dim Chaine As String

        Dim DiamEcartGdi As Double
        Dim rPolyTmp As Region

        Dim Controles As Object
        Dim Controle As Object

        'Lire la variable utilisée pour colorier les points positifs
        CouleurPointPositifAI = CouleurSurfacesGdiToAI(CouleurPointPositifGdi.Color)
        'Lire la variable utilisée pour colorier les points négatifs
        FillGdi_Point_NegatifAI = CouleurSurfacesGdiToAI(CouleurPointNegatifGdi.Color)
        'Lire la variable utilisée pour colorier les points sans statistiques
        FillGdi_Point_DefautAI = CouleurSurfacesGdiToAI(CouleurPointNuagesDefaut_Gdi.Color)

        'Définir la couleur des masques choro
        FillGdi_Masque_ChoroGdi = New SolidBrush(Color.WhiteSmoke)
        'Lire la couleur et l'epaisseur de trait des fonds choro
        StrokeGdi_Fond_ChoroGdi = New Pen(Color.SlateGray)
        StrokeGdi_Fond_ChoroAI = CouleurContoursGdiToAI(StrokeGdi_Fond_ChoroGdi.Color)

        StrokeGdi_Fond_ChoroGdi.Width = 1
        ' Colour mode 1 takes one colour from the checked swatch in Panel16. Modes 2 and 3 colour
        ' each polygon by ValeurStatNuagesPositive. Any other value keeps black.
        Negatif_PositifNuages = C7f_Negatif_Positif()

        Dim PointTmp As New PointF

        Dim rPtsTmp As New System.Drawing.Rectangle

        Select Case Negatif_PositifNuages
            Case 1
                Controles = Fform1.Panel16.Controls
                For Each Controle In Controles
                    ' The controls are reached through late binding, and the first checked one
                    ' wins.
                    If Controle.checked = True Then
                        FillGdi_Point_PositifGdi.Color = Controle.backcolor
                        FillGdi_Point_PositifAI = CouleurSurfacesGdiToAI(FillGdi_Point_PositifGdi.Color)
                        Exit For
                    End If
                Next
        End Select

        ' The mask colour comes from the first checked swatch in Panel15. When none is checked,
        ' WhiteSmoke stays.
        Controles = Fform1.Panel15.Controls
        For Each Controle In Controles
            If Controle.checked = True Then
                FillGdi_Masque_ChoroGdi.Color = Controle.backcolor
                CouleurFillAiMasqueChoro = CouleurSurfacesGdiToAI(FillGdi_Masque_ChoroGdi.Color)
                Exit For
            End If
        Next

        Chaine = ""
        ' Chaine is the target path for metafile output: the selected multiple-display slot file,
        ' else FichierCarteMacro when it is not empty, else the name from FichierMetaFile. Screen
        ' output passes no path.
        Select Case TypeAffichage
            Case "MetaFile"
                If YaAffichageMultiple = True Then
                    Chaine = FichierMetaFileAffichageMultiple()
                Else
                    If Len(FichierCarteMacro) > 0 Then
                        Chaine = FichierCarteMacro
                    Else
                        Chaine = FichierMetaFile()
                    End If
                End If
            Case "Ecran"
                Chaine = ""
        End Select
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, Chaine)

        C0_CadreTracer()

        ' Seeds Rnd from the system timer, so a newly generated cloud differs from run to run.
        ' Replayed clouds are not affected.
        Randomize()

        Dim rDensitePixelsBackColor As Color

        rDensitePixelsBackColor = CarteBitmap.GetPixel(1, 1)

        ' Side in pixels of each square dot. Replay also uses it, so changing it resizes the dots
        ' without moving them.
        DiamEcartGdi = Fform1.NumericUpDown4.Value

        Dim kChoro As Long = UBound(CarteChoro)
        Dim iChoro As Long
        Dim iPt As Long, NumPointsNuages As Long, NumCoordAI As Long

        'Remplir les masques choro
        For iChoro = 1 To kChoro

            With CarteChoro(iChoro)
                .CouleurChoroSurfacePost = CouleurFillAiMasqueChoro
                ' This fill is what makes the later GetPixel test work: an untouched interior
                ' pixel has exactly the mask colour, and a pixel already covered by a dot does
                ' not.
                AffichageCarte.FillPolygon(FillGdi_Masque_ChoroGdi, .CoordChoroEcran) 'trace le fond de la clé (pour le SWAP ENTRE COULEUR POSITIVE ET NEGATIVE + LEGENDE)
                .CouleurPointNuagesPost = FillGdi_Point_PositifAI
            End With

        Next iChoro

        For iChoro = 1 To kChoro

            With CarteChoro(iChoro)

                NumPointsNuages = .NumPointsNuages
                NumCoordAI = .NumCoordAI


                ' In modes 2 and 3, value 1 gives the blue positive colour, 2 gives the red
                ' negative colour, and anything else gives white.
                Select Case Negatif_PositifNuages
                    Case 2, 3
                        With CarteChoro(iChoro)
                            Select Case .ValeurStatNuagesPositive
                                Case 1 'Recherche des communes à points positifs
                                    FillGdi_Point_PositifGdi.Color = CouleurPointPositifGdi.Color
                                    .CouleurPointNuagesPost = CouleurPointPositifAI
                                Case 2 'Recherche des communes à points négatifs
                                    FillGdi_Point_PositifGdi.Color = CouleurPointNegatifGdi.Color
                                    .CouleurPointNuagesPost = FillGdi_Point_NegatifAI
                                Case Else 'Communes sans statistiques
                                    FillGdi_Point_PositifGdi.Color = CouleurPointNuagesDefaut_Gdi.Color
                                    .CouleurPointNuagesPost = FillGdi_Point_DefautAI
                            End Select
                        End With
                End Select


SuitePoint:
                ' Fewer than three vertices cannot enclose an area, so the polygon gets no dots.
                ' Slot 0 is set to 0 so it no longer holds the -1 marker, and later calls skip
                ' generation.
                If NumCoordAI < 3 Then
                    .NumPointsNuages = 0
                    .CoordNuagesEcran(0).X = 0
                    GoTo SuiteNuagesColores
                End If

                'Créer des coordonnées aléatoires dans le polygone

                Dim TestPoint As Boolean = True

                If .CoordNuagesEcran(0).X = -1 Then 'Calcul des points à l'intérieur des polygones choro
                    TestPoint = True
                Else
                    TestPoint = False
                End If

                ' Points are generated only while slot 0 holds the -1 marker. Every other call
                ' replays the stored points.
                If TestPoint Then 'Calcul des points à l'intérieur des polygones choro

                    Dim graphPath As New GraphicsPath()
                    graphPath.AddPolygon(.CoordChoroEcran)  ' Add a polygon. 
                    rPolyTmp = New Region(graphPath)

                    ' Candidates are drawn uniformly in the polygon's screen bounding box as min +
                    ' Rnd * extent. Example: an X range of 100 to 300 and Rnd 0.25 give 100 + 0.25
                    ' * 200 = 150.
                    Dim TauxRapX As Double = .XmaxPolyEcran - .XminPolyEcran
                    Dim TauxRapY As Double = .YmaxPolyEcran - .YminPolyEcran

                    Dim XminPolyEcran As Double = .XminPolyEcran
                    Dim YminPolyEcran As Double = .YminPolyEcran

                    'Création du semi de points
                    Dim CompteurPoint As Long = 0
                    Dim CompteurPointNonVisible As Long = 0
                    Dim CompteurPointsPlaces As Long = 0

                    For iPt = 1 To NumPointsNuages

                        ' A positive argument makes Rnd return the next number of the sequence
                        ' seeded by Randomize, so the value of iPt does not shape the result.
                        Dim x_Random As Double = Rnd(iPt)
                        Dim y_Random As Double = Rnd(iPt)

                        Dim XPointEcran As Double = x_Random * TauxRapX
                        Dim YPointEcran As Double = y_Random * TauxRapY

                        XPointEcran = XPointEcran + XminPolyEcran
                        YPointEcran = YPointEcran + YminPolyEcran

                        PointTmp.X = CSng(XPointEcran)
                        PointTmp.Y = CSng(YPointEcran)

                        ' Screen to map coordinates, the inverse of the screen conversion of the
                        ' units (FICHIER_LIRE_AI), with Y flipped. Example: screen X 530,
                        ' XminEcranTousCalques 30, Facteur 2 and XminTousCalques 1000 give
                        ' (530-30)/2+1000 = 1250. Screen Y 400, CentrageY 20 and
                        ' YmaxTousCalques*Facteur 1000 give -(400-20-1000)/2 = 310.
                        Dim XPointAI As Double = (XPointEcran - XminEcranTousCalques) / Facteur + XminTousCalques 'Trouver la coordonnée X du point à créer sur le plan de travail d'Illustrator
                        Dim YPointAI As Double = (YPointEcran - CentrageY - (YmaxTousCalques * Facteur)) * -1 / Facteur 'Trouver la coordonnée Y du point à créer sur le plan de travail d'Illustrator

                        ' Rejection sampling: a candidate outside the polygon's region is
                        ' discarded and retried.
                        If rPolyTmp.IsVisible(PointTmp) = True Then

                            ' Assigning Doubles to the Integer fields of a Rectangle rounds them.
                            ' The dot's top-left corner is therefore the rounded position, while
                            ' the unrounded PointF is what gets stored.
                            With rPtsTmp
                                .X = XPointEcran
                                .Y = YPointEcran
                                .Width = DiamEcartGdi
                                .Height = DiamEcartGdi
                            End With

                            ' Reads the pixel at the dot's corner. Any colour other than the mask
                            ' means something is already drawn there. Such a collision is retried
                            ' by stepping iPt back, and only the 101st consecutive collision is
                            ' drawn anyway, so crowded polygons still get their dots.
                            Dim ColorX As Color = CarteBitmap.GetPixel(rPtsTmp.X, rPtsTmp.Y)
                            If ColorX.ToArgb() <> FillGdi_Masque_ChoroGdi.Color.ToArgb() Then

                                'Comparer la densité de points en rapport avec le zoom d'affichage
                                CompteurPoint += 1
                                If CompteurPoint > 100 Then
                                    'Tracer le point si le même n'a pas été déjà tracé (voir propriété BackColor)
                                    AffichageCarte.FillRectangle(FillGdi_Point_PositifGdi, rPtsTmp)
                                    CompteurPointsPlaces += 1
                                    ' Dots are stored from index 1 upward, because index 0 of
                                    ' CoordNuagesEcran is reserved for the marker and count.
                                    .CoordNuagesEcran(CompteurPointsPlaces) = PointTmp
                                    .CoordNuagesAI(CompteurPointsPlaces).X = XPointAI
                                    .CoordNuagesAI(CompteurPointsPlaces).Y = YPointAI
                                    ' Both counters reset after every placement, so the collision
                                    ' and miss limits count consecutive failures for a single dot.
                                    CompteurPoint = 0
                                    CompteurPointNonVisible = 0
                                Else
                                    iPt -= 1
                                End If
                            Else

                                'Tracer le point si le même n'a pas été déjà tracé (voir propriété BackColor)
                                AffichageCarte.FillRectangle(FillGdi_Point_PositifGdi, rPtsTmp)
                                CompteurPointsPlaces += 1
                                .CoordNuagesEcran(CompteurPointsPlaces) = PointTmp
                                .CoordNuagesAI(CompteurPointsPlaces).X = XPointAI
                                .CoordNuagesAI(CompteurPointsPlaces).Y = YPointAI
                                CompteurPoint = 0
                                CompteurPointNonVisible = 0

                            End If


                        Else
                            ' Up to 1000 consecutive misses outside the polygon are retried. After
                            ' that the dot is abandoned and the loop moves on, so a thin polygon
                            ' covering a small share of its bounding box may end with fewer dots
                            ' than requested.
                            CompteurPointNonVisible += 1
                            If CompteurPointNonVisible > 1000 Then
                                CompteurPointNonVisible = 0
                            Else
                                iPt -= 1
                            End If

                        End If

                    Next iPt

                    graphPath.Dispose()
                    rPolyTmp.Dispose()

                    ' The placed count replaces the requested count. Writing it into slot 0
                    ' removes the -1 marker, so the next call replays these dots instead of
                    ' generating new ones. A count of 0 also keeps generation off.
                    .NumPointsNuages = CompteurPointsPlaces
                    .CoordNuagesEcran(0).X = CompteurPointsPlaces


                Else    'Calcul exécuté à chaque fois

                    ' Replay uses NumPointsNuages, which after generation equals the placed count,
                    ' and redraws each stored dot with the current colour and size.
                    For iPt = 1 To NumPointsNuages

                        rPtsTmp.X = .CoordNuagesEcran(iPt).X
                        rPtsTmp.Y = .CoordNuagesEcran(iPt).Y

                        With rPtsTmp
                            .Width = DiamEcartGdi
                            .Height = DiamEcartGdi
                        End With

                        AffichageCarte.FillRectangle(FillGdi_Point_PositifGdi, rPtsTmp)

                    Next iPt

                End If

            End With

SuiteNuagesColores:
        Next iChoro

        'Remplir les contours choro
        For iChoro = 1 To kChoro

            With CarteChoro(iChoro)

                ' Contours, and their export colour, are drawn only when CheckBox3 is checked.
                ' They are drawn over the dots.
                If Fform1.CheckBox3.Checked = True Then
                    AffichageCarte.DrawPolygon(StrokeGdi_Fond_ChoroGdi, .CoordChoroEcran)
                    .CouleurChoroContourPost = StrokeGdi_Fond_ChoroAI
                End If

            End With

        Next iChoro

        ' Dressing and legend are drawn after the dots so they sit on top. The bitmap is then
        ' shown, and the metafile is released only after all drawing.
        C0_HabillageTracer(TypeAffichage)

        C7g_NuagesLegende(TypeAffichage)

        TransfererGraphicsVersPictureBox(CarteBitmap)

        LibererFichierMetafile(MetaFichier)

        pSolidBrushTexte.Dispose()
        FillGdi_Point_PositifGdi.Dispose()
        CouleurPointPositifGdi.Dispose()
        CouleurPointNegatifGdi.Dispose()
        CouleurPointNuagesDefaut_Gdi.Dispose()
        FillGdi_Masque_ChoroGdi.Dispose()
        StrokeGdi_Fond_ChoroGdi.Dispose()

        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Finds the first polygon with at least three vertices whose screen region contains PointClic
    ''' and writes its identifier, name and values into the form title. When no polygon contains the
    ''' point, the title goes back to the program name.
    ''' </summary>
    Private Sub PointeurSurCarteNuages(PointClic As PointF)

        Dim YaTrouve As Boolean = True
        If CarteChoro Is Nothing Then Exit Sub
        Dim kChoro As Long = UBound(CarteChoro)
        'Regarder si le point est à l'intérieur d'un polygone choro
        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim NomVar2 As String = NomVarStatSansType(NumVarSelectCercle)
        Dim TexteTitre As String = ""

        Dim ArrondirNuagesColores As Double
        Dim lPosit As Long

        Dim iChoro As Long
        For iChoro = 1 To kChoro
            With CarteChoro(iChoro)
                If .NumCoordAI < 3 Then GoTo SuiteIchoro

                Dim graphPath As New GraphicsPath()
                graphPath.AddPolygon(.CoordChoroEcran)  ' Add a polygon. 

                Dim rPolyTmp As Region = New Region(graphPath)

                If rPolyTmp.IsVisible(PointClic) = True Then
                    TexteTitre = .IdenChoro
                    If .NomChoro <> "" Then
                        TexteTitre = TexteTitre & " " & .NomChoro
                    End If
                    ' In multiple display only the identifier and name are shown. Otherwise the
                    ' signed cloud value is appended in brackets, and for NuagesColores maps the
                    ' colour variable is appended as well.
                    Select Case YaAffichageMultiple
                        Case True
                            Fform1.Text = TexteTitre
                        Case False
                            'Ajouter Variable Légende
                            TexteTitre = TexteTitre & " [" & NomVar2 & "="
                            ' Values are rounded to two decimals. A value equal to -1.0E+99 after
                            ' rounding is replaced by resource text T0283. Str puts a leading
                            ' space before non-negative numbers, so NomVar2 "Pop" with 3.456 gives
                            ' "[Pop= 3.46]".
                            ArrondirNuagesColores = Round(Val(.ValeurStatNuagesSignee), 2)
                            If ArrondirNuagesColores = -1.0E+99 Then
                                TexteTitre = TexteTitre & RechercheResource("T0283") & "]"
                            Else
                                TexteTitre = TexteTitre & Str(ArrondirNuagesColores) & "]"
                            End If

                            'Ajouter Variable Couleur
                            Select Case TypeCarteEnCours
                                Case "NuagesColores"
                                    TexteTitre = TexteTitre & " [" & NomVar & "="

                                    Select Case TypeStat(NumVarSelectCouleur)
                                        Case "TypeRapport"

                                            ArrondirNuagesColores = Round(Val(.ValeurStatChoro), 2)

                                            If ArrondirNuagesColores = -1.0E+99 Then
                                                TexteTitre = TexteTitre & RechercheResource("T0283") & "]"
                                                Exit Select
                                            End If

                                            ' When the colour variable's name contains DENSI or
                                            ' DICHT in any letter case, the displayed value is Exp
                                            ' of the stored value, rounded after exponentiation: a
                                            ' stored 2 shows 7.39. The -1.0E+99 test above runs
                                            ' first, on the rounded stored value.
                                            lPosit = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")

                                            If lPosit = 0 Then
                                                lPosit = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                            End If

                                            If lPosit > 0 Then
                                                Try
                                                    ArrondirNuagesColores = Val(.ValeurStatChoro)
                                                    ArrondirNuagesColores = Exp(ArrondirNuagesColores)
                                                    ArrondirNuagesColores = Round(ArrondirNuagesColores, 2)
                                                Catch ex As Exception
                                                End Try
                                            End If


                                            TexteTitre = TexteTitre & Str(ArrondirNuagesColores) & "]"

                                        ' Nominal variables show their category text, or the T0283
                                        ' text when the category equals StringManquant.
                                        Case "TypeNominal"
                                            If .ValeurModalChoro = StringManquant Then
                                                TexteTitre = TexteTitre & RechercheResource("T0283") & "]"
                                            Else
                                                TexteTitre = TexteTitre & .ValeurModalChoro & "]"
                                            End If
                                    End Select
                            End Select


                            Fform1.Text = TexteTitre
                    End Select
                    ' The region and path are disposed on the hit path, before Exit For, as well
                    ' as on the miss path below.
                    graphPath.Dispose()
                    rPolyTmp.Dispose()
                    Exit For

                End If
                graphPath.Dispose()
                rPolyTmp.Dispose()
SuiteIchoro:
            End With

        Next 'Boucle iChoroChoro

        If TexteTitre = "" Then
            'Choro non survolé
            Fform1.Text = "Rennodex"
        End If

    End Sub

    ''' <summary>
    ''' Maps whichever of four radio buttons is checked to its slot file, CarteMetafile1 to 4.emf,
    ''' in CheminMesDocumentsRennodex. With none checked, the name stays empty.
    ''' </summary>
    Public Function FichierMetaFileAffichageMultiple() As String

        Dim NomFichierMetaFile As String = ""

        If Fform1.RadioButton44.Checked = True Then
            NomFichierMetaFile = CheminMesDocumentsRennodex & "CarteMetafile1.emf"
        ElseIf Fform1.RadioButton45.Checked = True Then
            NomFichierMetaFile = CheminMesDocumentsRennodex & "CarteMetafile2.emf"
        ElseIf Fform1.RadioButton46.Checked = True Then
            NomFichierMetaFile = CheminMesDocumentsRennodex & "CarteMetafile3.emf"
        ElseIf Fform1.RadioButton47.Checked = True Then
            NomFichierMetaFile = CheminMesDocumentsRennodex & "CarteMetafile4.emf"
        End If

        Return NomFichierMetaFile

    End Function


    ''' <summary>
    ''' Builds one EMF at NomFichierMultiple that combines the four slot files in a two-by-two grid.
    ''' The metafile takes its reference device from a new bitmap the size of the form, minus the
    ''' GroupBox3 width and 10 pixels of height. This bitmap replaces CarteBitmap.
    ''' </summary>
    Public Sub EnregistrerMetafileMultiple(ByRef NomFichierMultiple As String)

        Dim kWidth As Integer = Fform1.Width - Fform1.GroupBox3.Width
        Dim kHeight As Integer = Fform1.Height - 10
        CarteBitmap = New Bitmap(kWidth, kHeight)

        Dim gScreen = Graphics.FromImage(CarteBitmap)

        ' Cell offsets are half the width and 45 percent of the height, rounded back to Integer,
        ' plus a 20-pixel margin. Example: a 1000 by 790 area gives 500 + 20 = 520 and 356 + 20 =
        ' 376, since 355.5 rounds half to even.
        kWidth = kWidth * 0.5
        kHeight = kHeight * 0.45

        kWidth = kWidth + 20
        kHeight = kHeight + 20

        Dim hdc As IntPtr = New IntPtr
        ' The device context is needed only while the Metafile is constructed, so it is released
        ' right after.
        hdc = gScreen.GetHdc()

        MetaFichier = New Metafile(NomFichierMultiple, hdc, EmfType.EmfPlusDual)
        gScreen.ReleaseHdc(hdc)
        gScreen.Dispose()

        gScreen = Graphics.FromImage(MetaFichier)

        gScreen.TextRenderingHint = TextRenderingHint.AntiAlias

        Dim FichierTmp As String = CheminMesDocumentsRennodex & "CarteMetafile1.emf"

        ' Slot 1 goes top-left, 2 top-right, 3 bottom-left and 4 bottom-right. A missing slot file
        ' leaves its cell empty.
        If FichierEMFMultipleExiste(FichierTmp) = True Then
            Dim Fichier As New Metafile(FichierTmp)
            gScreen.DrawImage(Fichier, 0, 0)
            Fichier.Dispose()
        End If

        FichierTmp = CheminMesDocumentsRennodex & "CarteMetafile2.emf"

        If FichierEMFMultipleExiste(FichierTmp) = True Then
            Dim Fichier As New Metafile(FichierTmp)
            gScreen.DrawImage(Fichier, kWidth, 0)
            Fichier.Dispose()
        End If

        FichierTmp = CheminMesDocumentsRennodex & "CarteMetafile3.emf"

        If FichierEMFMultipleExiste(FichierTmp) = True Then
            Dim Fichier As New Metafile(FichierTmp)
            gScreen.DrawImage(Fichier, 0, kHeight)
            Fichier.Dispose()
        End If

        FichierTmp = CheminMesDocumentsRennodex & "CarteMetafile4.emf"

        If FichierEMFMultipleExiste(FichierTmp) = True Then
            Dim Fichier As New Metafile(FichierTmp)
            gScreen.DrawImage(Fichier, kWidth, kHeight)
            Fichier.Dispose()
        End If
        ' The recording Graphics is disposed before the metafile itself, which completes the
        ' recording before the file is released.
        gScreen.Dispose()
        MetaFichier.Dispose()

    End Sub

    ''' <summary>
    ''' Wraps File.Exists, which returns False for an empty or invalid path instead of throwing.
    ''' </summary>
    Public Function FichierEMFMultipleExiste(NomMetaFichier As String) As Boolean

        If File.Exists(NomMetaFichier) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Any deletion error, such as a file in use, is swallowed. File.Delete itself raises no error
    ''' when the file does not exist.
    ''' </summary>
    Public Sub FichierEMFMultipleEffacer(NomMetaFichier As String)
        Try
            File.Delete(NomMetaFichier)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears all four multiple-display slot files.
    ''' </summary>
    Public Sub FichierEMFMultipleEffacerTout()

        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile1.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile2.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile3.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile4.emf")

    End Sub

    ''' <summary>
    ''' Launches the contiguity-graph map. Neighbourhoods are computed when needed, then the graph
    ''' is defined. For ratio-variable maps the classes are recomputed before drawing.
    ''' </summary>
    Private Sub C12a_ChoroGrapheContiguitesLancer()

        Dim StatutAnnulerDiscret As Boolean = False

        ' The graph's neighbours (ListeVoisins), when no neighbourhood has been computed yet.
        If OrdreVoisinageEnCours = 0 Then CalculerVoisinages()
        C12b_ChoroGrapheContiguitesDefinir()

        'Calculer la variable rapport si c'est une carte Choro de type Variable Rapport
        If TypeCarteEnCours = "Choro_VariableRapport" Then

            ' Each array gets upper bound Nclas, so Nclas + 1 elements. It replaces any result of
            ' an earlier run before discretisation.
            Effectifs = New Long(Nclas) {}
            EffectifsHistogramme = New Long(Nclas) {}

            Moyennes = New Double(Nclas) {}
            EcartTypes = New Double(Nclas) {}
            Minimas = New Double(Nclas) {}
            Maximas = New Double(Nclas) {}

            Discret_Initialiser(NumVarSelectCouleur, StatutAnnulerDiscret)

            ' If Discret_Initialiser reports cancellation, control returns through
            ' ClicSurBoutonCarto and nothing is drawn.
            If StatutAnnulerDiscret = True Then
                ClicSurBoutonCarto()
                Exit Sub
            End If

            ' Classes are assigned before colours, and the drawing step then uses both.
            AffecterClasseCerclesColores_1()
            C5b_CerclesColoresAffecterCouleursRapport()
        End If

        C12c_ChoroGrapheContiguitesTracer()

    End Sub

#End Region


End Module
