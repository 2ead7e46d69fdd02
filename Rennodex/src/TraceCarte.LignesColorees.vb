' Draws maps made of lines, either as a plain network or coloured by class, onto the screen bitmap
' or a metafile, with a legend of line thicknesses. C16a_LignesColoreesLancer drives the sequence:
' depending on kNiveau it defines, calibrates and discretises the lines, gives each line a colour
' through one of the two C16b routines, then calls C15d_LignesTracer. C15d_LignesTracer draws
' every line and calls C15e_LignesLegende for the thickness legend. The routines share module
' data, chiefly CarteEnLignes, PinceauxChoro, PinceauxChoroPost, LegendeCarteCercle and the
' AffichageCarte surface, so the colour routines must run before drawing for each line's
' CouleurLigne to be current.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math

Partial Module TraceCarte
#Region "Cartes en ligne"
    ''' <summary>
    ''' Prepares the surface for screen or metafile output, draws the frame and dressing, then the
    ''' lines, the class legend for coloured maps and the thickness legend, and finally hands over
    ''' the bitmap and releases the metafile. Each drawn line gets its PostScript colour string
    ''' recorded in CouleurLignePost.
    ''' </summary>
    Public Sub C15d_LignesTracer(ByVal TypeAffichage As String)
        Dim LastX As Integer
        Dim LastY As Integer
        Dim ctl_color
        Dim CouleurContoursCartoLignes As String
        Dim NomFichierMetafile As String
        Dim penMince As New Pen(Color.Black)
        penMince.StartCap = Drawing2D.LineCap.Round
        penMince.EndCap = Drawing2D.LineCap.Round
        ' Thin dashed pen reserved for lines that have no value or a zero value.
        Dim penMinceAI As New Pen(Color.Black)
        penMinceAI.Width = 0.1
        penMinceAI.DashStyle = Drawing2D.DashStyle.Dash

        ' The first checked control in Panel9 sets the network colour; if none is checked the pen
        ' stays black.
        For Each ctl_color In Fform1.Panel9.Controls
            If ctl_color.checked = True Then
                penMince.Color = ctl_color.backcolor
                Exit For
            End If
        Next

        'Dans le cas où la plus forte couleur est un blanc
        If penMince.Color = Color.White Then
            penMince.Color = Color.Black
        End If
        ' Computed once from the network colour and reused for every line of a simple network.
        CouleurContoursCartoLignes = CouleurGdiToPostscriptContours(penMince.Color)
        ' Any TypeAffichage other than "MetaFile" leaves the name empty, exactly as "Ecran" does.
        NomFichierMetafile = ""
        Select Case TypeAffichage
            Case "MetaFile"
                If YaAffichageMultiple Then
                    NomFichierMetafile = FichierMetaFileAffichageMultiple()
                Else
                    NomFichierMetafile = FichierMetaFile()
                End If
            Case "Ecran"
                NomFichierMetafile = ""
        End Select
        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierMetafile)

        C0_CadreTracer()
        C0_HabillageTracer(TypeAffichage)

        ' Walks from the last index down to 1, so index 0 is never drawn and lines with lower
        ' indices are painted over those with higher ones.
        For i As Long = UBound(CarteEnLignes) To 1 Step -1
            With CarteEnLignes(i)
                'Filtrer les lignes ?    
                If TypeCarteEnCours = "LignesColorees" And TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    ' For nominal coloured maps, lines for which IsFiltrer returns False are
                    ' skipped entirely and keep their previous CouleurLignePost.
                    If IsFiltrer(.ValeurStatCouleur) = False Then
                        GoTo PasDeTrace
                    End If
                End If

                ' A line needs at least two coordinates to form a polyline; shorter ones are
                ' skipped.
                If .NumCoordAI < 2 Then
                    GoTo PasDeTrace
                End If
                'Si pas de valeur, on met un trait pointillé
                If .ValeurStatLigneSignee = -1.0E+99 Or .ValeurStatLigneAbs = 0 Then
                    AffichageCarte.DrawLines(penMinceAI, .CoordLigneEcran)
                    .CouleurLignePost = "0 0 0 1 K"
                Else
                    ' A negative screen thickness is drawn with width 0 instead.
                    If .EpaisseurLigneEcran > 0 Then
                        penMince.Width = .EpaisseurLigneEcran
                    Else
                        penMince.Width = 0
                    End If
                    'Lignes colorées, couleur de la ligne
                    If TypeCarteEnCours = "LignesColorees" Then
                        ' The colour comes from the class set by a C16b routine; the sign of the
                        ' value picks a solid stroke when positive and a dotted one when negative.
                        penMince.Color = .CouleurLigne
                        If .ValeurStatLigneSignee > 0 Then
                            penMince.DashStyle = Drawing2D.DashStyle.Solid
                        Else
                            penMince.DashStyle = Drawing2D.DashStyle.Dot
                        End If

                        AffichageCarte.DrawLines(penMince, .CoordLigneEcran)
                        .CouleurLignePost = CouleurGdiToPostscriptContours(penMince.Color)
                        'C'est un simple réseau
                    Else
                        ' A simple network keeps the checked Panel9 colour for every line; only
                        ' the dash style follows the sign.
                        If .ValeurStatLigneSignee > 0 Then
                            penMince.DashStyle = Drawing2D.DashStyle.Solid
                        Else
                            penMince.DashStyle = Drawing2D.DashStyle.Dot
                        End If

                        AffichageCarte.DrawLines(penMince, .CoordLigneEcran)
                        .CouleurLignePost = CouleurContoursCartoLignes
                    End If
                End If
            End With
            'Ne pas tracer la ligne
PasDeTrace:
        Next i

        ' The class legend is only drawn for coloured maps: ratio variables get legend and
        ' histogram, nominal ones legend and bar chart.
        If TypeCarteEnCours = "LignesColorees" Then
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    C1e_ChoroRapportLegende(TypeAffichage)
                    C1d_ChoroRapportHistogramme()
                Case "TypeNominal"
                    C2c_ChoroNominaleLegende(TypeAffichage)
                    C2d_ChoroNominaleDiagramBatons()
            End Select
        End If

        LastY = LastY + 20
        C15e_LignesLegende(LastX, LastY, TypeAffichage)
        ' The pens are only needed for drawing, so they are disposed before the bitmap is
        ' transferred, the metafile released and DialogueLigne run.
        penMince.Dispose()
        penMinceAI.Dispose()

        'Libére la mémoire Graphics
        TransfererGraphicsVersPictureBox(CarteBitmap)
        LibererFichierMetafile(MetaFichier)
        DialogueLigne()
    End Sub

    ''' <summary>
    ''' Draws the thickness legend: a title, one sample stroke for each of six sample lines whose
    ''' Panel7 box is checked, and extra strokes for negative and for zero or missing values. It
    ''' also fills Panel7's text boxes and slots 0 to 5 of LegendeCarteCercle. When
    ''' YaEpaisseurLigneConstante is True it hides Label6 and Panel7 and draws nothing.
    ''' </summary>
    Private Sub C15e_LignesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)
        Dim j As Long
        Dim FontTitre, FontTxt As Font
        Dim BrushTxt As SolidBrush
        Dim PenTrait As Pen


        If YaEpaisseurLigneConstante = True Then
            Fform1.Label6.Hide()
            Fform1.Panel7.Hide()
            Exit Sub
        Else
            Fform1.Label6.Show()
            Fform1.Panel7.Show()
        End If

        Dim taill_EpaisseurMaxLigne As Long
        Dim taill_val As Long
        ' Font sizes are in pixels: 11 and 9 for a single map, 9 and 7 in multiple display.
        If YaAffichageMultiple = False Then
            taill_EpaisseurMaxLigne = 11
            taill_val = 9
        Else
            taill_EpaisseurMaxLigne = 9
            taill_val = 7
        End If

        FontTitre = New Font("Arial", taill_EpaisseurMaxLigne, FontStyle.Bold, GraphicsUnit.Pixel)
        FontTxt = New Font("Arial", taill_val, FontStyle.Regular, GraphicsUnit.Pixel)
        BrushTxt = New SolidBrush(Color.Black)
        PenTrait = New Pen(Color.Black)

        Dim ctl_color
        Dim CouleurContoursCartoLignes As String
        Dim ValeurLigneMax As Double
        Dim LargeurCercle As Double
        Dim DecalageY As Double
        Dim XDepCarte As Integer
        Dim YDepCarte As Integer
        Dim XDepTitre As Double
        Dim YDepTitre As Double
        Dim XDep As Integer
        Dim YDep As Integer
        Dim NomLigne As String
        Dim textMesure As Object
        Dim LigneAAfficher As String

        ' Pen colour comes from the first checked Panel8 control, but coloured maps always force
        ' black.
        For Each ctl_color In Fform1.Panel8.Controls
            If ctl_color.checked = True Then
                PenTrait.Color = ctl_color.backcolor
                Exit For
            End If
        Next

        Select Case TypeCarteEnCours
            Case "LignesColorees"
                PenTrait.Color = Color.Black
        End Select

        CouleurContoursCartoLignes = CouleurGdiToPostscriptContours(PenTrait.Color)

        ' Positions scale with the form; for a width of 1000, XDepTitre is 550, halved to 275 in
        ' multiple display, where YDepTitre also drops from 15 to 2.
        XDepCarte = Fform1.Width * 0.5
        YDepCarte = Fform1.Height - 130

        LargeurCercle = (XDepCarte / 100) * 4
        DecalageY = (LargeurCercle / 3) * 2

        XDepTitre = Fform1.Width * 0.55
        YDepTitre = 15

        If YaAffichageMultiple Then
            XDepCarte = XDepCarte / 2
            YDepCarte = YDepCarte / 2

            LargeurCercle = LargeurCercle / 2
            DecalageY = DecalageY / 2

            XDepTitre = XDepTitre / 2
            YDepTitre = 2
        End If

        Select Case TypeCarteEnCours
            ' Coloured maps place this legend just under the class legend, 10 pixels above
            ' LegendeLastYEcran, or 20 in multiple display; other maps use the title position.
            Case "LignesColorees"
                XDep = LegendeLastXEcran
                YDep = LegendeLastYEcran - 10

                If YaAffichageMultiple Then
                    YDep = YDep - 10
                End If
            Case Else
                XDep = XDepTitre
                YDep = YDepTitre
        End Select

        ' The title is the item currently selected in ListBox4.
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, FontTitre, BrushTxt, XDep, YDep)

        If YaAffichageMultiple = False Then
            YDep = YDep + 12
        Else
            YDep = YDep + 10
        End If

        ' The last element of CarteEnLignes supplies ValeurLigneMax, and the samples start below
        ' the title by that line's screen thickness.
        j = UBound(CarteEnLignes)

        ValeurLigneMax = CarteEnLignes(j).EpaisseurLigneEcran
        Dim ValeurStatLigneAbs_Max = Round(CarteEnLignes(j).ValeurStatLigneAbs, 0)
        ' Str puts a leading space before non-negative numbers and RTrim does not remove it, so
        ' the measured width includes that space.
        textMesure = AffichageCarte.MeasureString(RTrim(Str(ValeurStatLigneAbs_Max)), FontTxt)
        YDep = YDep + ValeurLigneMax

        XDepCarte = CInt(XDep + (ValeurLigneMax * 2) + 2) + textMesure.width

        '1.affectation de la bonne case de control
        Dim Numero_carre As Integer = 0
        Dim NomLignecourante As String = ""
        Dim ControlCourant
        Dim NumeroLigneChoisie As Long
        Dim EpaisseurLigneCourante As Double
        Dim ValeurStatLigneSignee As Double
        ' Each of the six samples uses three Panel7 controls starting at Loop_init * 3: the next
        ' one holds the line number in its value, the first receives the rounded absolute value
        ' and its check state decides drawing, the third receives the label. For example,
        ' Loop_init 2 uses controls 6, 7 and 8.
        For Loop_init As Long = 0 To 5
            Select Case Loop_init
                Case 0
                    Numero_carre = 0
                Case 1
                    Numero_carre = 3
                Case 2
                    Numero_carre = 6
                Case 3
                    Numero_carre = 9
                Case 4
                    Numero_carre = 12
                Case 5
                    Numero_carre = 15
            End Select

            ControlCourant = Fform1.Panel7.Controls(Numero_carre + 1)
            ' Val of that control's value becomes the index into CarteEnLignes with no range
            ' check.
            NumeroLigneChoisie = Val(ControlCourant.value)

            With CarteEnLignes(NumeroLigneChoisie)
                'On peut renvoyer la bonne case
                ControlCourant = Fform1.Panel7.Controls(Numero_carre)
                ValeurStatLigneSignee = Round(.ValeurStatLigneSignee, 0)
                ControlCourant.text = Abs(ValeurStatLigneSignee)

                'Ne pas tester
                ControlCourant = Fform1.Panel7.Controls(Numero_carre + 2)

                ' The label is the identifier, followed by ":" and the name when the name is not
                ' empty.
                NomLigne = .IdenLigne
                If .NomLigne <> "" Then
                    NomLigne = NomLigne & ":" & .NomLigne
                End If
                ControlCourant.text = NomLigne

                'stocker la legende cercle
                EpaisseurLigneCourante = .EpaisseurLigneAI

                ' A negative AI thickness is reset to 0 in the line itself before being copied
                ' into the legend slot.
                If EpaisseurLigneCourante < 0 Then .EpaisseurLigneAI = 0

                ' These slot fields are filled for every sample, checked or not; only
                ' CouleurCirconferencePost depends on the check box.
                LegendeCarteCercle(Loop_init).RayonCercleAI = .EpaisseurLigneAI
                LegendeCarteCercle(Loop_init).ValeurStatCercleSignee = ValeurStatLigneSignee
                LegendeCarteCercle(Loop_init).PositionCercle = NumeroLigneChoisie
                LegendeCarteCercle(Loop_init).NomCercle = NomLigne

                ' A negative screen thickness is reset to 0 both in the line and in the local
                ' value used for the stroke width.
                EpaisseurLigneCourante = .EpaisseurLigneEcran
                If EpaisseurLigneCourante < 0 Then .EpaisseurLigneEcran = 0
                If EpaisseurLigneCourante < 0 Then EpaisseurLigneCourante = 0
            End With

            ControlCourant = Fform1.Panel7.Controls(Numero_carre)
            If ControlCourant.checkstate = CheckState.Checked Then
                ' Each checked sample moves YDep down by its thickness, draws a 50-pixel stroke,
                ' then adds 10; a thickness of 6 at YDep 100 puts the stroke at 106 and the next
                ' sample starts from 116.
                YDep = YDep + EpaisseurLigneCourante
                PenTrait.Width = EpaisseurLigneCourante
                'on centre en x    
                AffichageCarte.DrawLine(PenTrait, XDep, YDep, XDep + 50, YDep)

                LegendeCarteCercle(Loop_init).CouleurCirconferencePost = CouleurContoursCartoLignes


                ' The value is right-aligned to XDep + 100 and the bracketed name starts 5 pixels
                ' after that.
                textMesure = AffichageCarte.MeasureString(RTrim(Str(ValeurStatLigneSignee)), FontTxt)
                LigneAAfficher = Str(ValeurStatLigneSignee)
                AffichageCarte.DrawString(LigneAAfficher, FontTxt, BrushTxt,
                                          XDep + 100 - textMesure.width, YDep - 4)

                ' The colon is replaced by a space only in the drawn label when YaLienNouveau is
                ' False; the Panel7 text keeps it.
                If YaLienNouveau = False Then
                    NomLigne = Replace(NomLigne, ":", " ")
                End If
                LigneAAfficher = " [" & NomLigne & "]"
                'on centre en x 
                AffichageCarte.DrawString(LigneAAfficher, FontTxt, BrushTxt,
                                          XDep + 100 + 5, YDep - 4)

                YDep = YDep + 10
            End If
        Next

        'Traiter les cas d'erreur
        Dim YaUnTropPetit As Boolean = False
        Dim YaUnZeroOuNoVal As Boolean = False
        For loop_i As Long = 1 To UBound(CarteEnLignes)
            If CarteEnLignes(loop_i).ValeurStatLigneSignee < 0 And CarteEnLignes(loop_i).ValeurStatLigneSignee <> -1.0E+99 Then
                YaUnTropPetit = True
            End If

            If CarteEnLignes(loop_i).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(loop_i).ValeurStatLigneSignee = 0 Then
                YaUnZeroOuNoVal = True
            End If
        Next

        ' Negative values are shown by a dotted 3-pixel sample with the R214 text at XDep + 65.
        If YaUnTropPetit Then
            YDep = YDep + 10
            PenTrait.Width = 3
            PenTrait.DashStyle = Drawing2D.DashStyle.Dot
            'on centre en x    
            AffichageCarte.DrawLine(PenTrait, XDep, YDep, XDep + 50, YDep)
            LigneAAfficher = ""
            LigneAAfficher = RechercheResource("R214")
            AffichageCarte.DrawString(LigneAAfficher, FontTxt, BrushTxt,
                                      XDep + 60 + 5, YDep - 4)
            YDep = YDep + 10
        End If
        ' Zero or missing values are shown by a very thin dashed sample with the R215 text.
        If YaUnZeroOuNoVal Then

            YDep = YDep + 10
            PenTrait.Width = 0.01
            PenTrait.DashStyle = Drawing2D.DashStyle.Dash
            'on centre en x    
            AffichageCarte.DrawLine(PenTrait, XDep, YDep, XDep + 50, YDep)
            LigneAAfficher = ""
            LigneAAfficher = RechercheResource("R215")
            AffichageCarte.DrawString(LigneAAfficher, FontTxt, BrushTxt,
                                      XDep + 60 + 5, YDep - 4)
            YDep = YDep + 10
        End If

        FontTitre.Dispose()
        FontTxt.Dispose()
        BrushTxt.Dispose()
        PenTrait.Dispose()

        Fform1.Panel7.Show()
    End Sub

    ''' <summary>
    ''' Runs a coloured-line map from a given stage: kNiveau 2 starts at calibration, 3 jumps
    ''' straight to drawing, and any other value also runs C15b_LignesDefinir first. Between
    ''' calibration and drawing, the colour variable is split into classes for ratio data or
    ''' tabulated for nominal data, and colours are given to the lines.
    ''' </summary>
    Private Sub C16a_LignesColoreesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        Dim TypeNominal As Integer
        Dim BoolPbDiscret As Boolean = False

        Fform1.GroupBox14.Text = RechercheResource("R210")

        Fform1.Label6.Text = RechercheResource("R211")
        Fform1.Label10.Text = RechercheResource("R212")
        Fform1.Label12.Text = RechercheResource("R213")

        'On cache l'affichage des autres types de cartes. 
        Fform1.CheckBox21.Hide()
        Fform1.TextBox12.Hide()
        Fform1.Button43.Hide()
        Fform1.Panel46.Hide()
        Fform1.Label11.Hide()
        Fform1.Panel8.Hide()

        Select Case kNiveau
            Case 2
                GoTo FaireLigne
            Case 3
                GoTo EtapeSuivante
        End Select
        C15b_LignesDefinir(TypeAffichage)

FaireLigne:
        'Calibration
        C15c_LignesCalibrer()

        'Discrétisation - initialisation
        Select Case TypeStat(NumVarSelectCouleur)
            'Pour un choropleth de rapport
            Case "TypeRapport"
                'classes, effectifs, moyennes, ecarttypes
                ReDim Effectifs(Nclas)
                ReDim EffectifsHistogramme(Nclas)
                ReDim Moyennes(Nclas)
                ReDim EcartTypes(Nclas)

                ' When Discret_Initialiser sets BoolPbDiscret, ClicSurBoutonCarto is called and
                ' the map is not drawn.
                Discretisations.Discret_Initialiser(NumVarSelectCouleur, BoolPbDiscret)
                'classer (1)
                If BoolPbDiscret = True Then
                    ' There's been a problem in this discret no need to carry on .... go on
                    ClicSurBoutonCarto()
                    Exit Sub
                End If

                ' Classes must be assigned before colours, because the colour routine reads each
                ' line's ClasseStatCouleur.
                Discretisations.AffecterClasseLignesColorees_1()
                C16b_LignesColoreesAffecterCouleursRapport()

                ' When GroupBox8 and GroupBox7 are both hidden, GroupBox5 is moved to GroupBox4's
                ' left edge and shown.
                If Fform1.GroupBox8.Visible = False And Fform1.GroupBox7.Visible = False Then
                    Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                    Fform1.GroupBox5.Show()
                End If

            Case "TypeNominal"
                Discretisations.Tabulation(TypeNominal)
                ' A TypeNominal of 1 from Tabulation stops here without drawing.
                If TypeNominal = 1 Then Exit Sub
                C16b_LignesColoreesAffecterCouleursNominale()
            ' Other statistic types skip colour assignment and draw with the lines' existing
            ' colours.
            Case Else
                GoTo EtapeSuivante
        End Select

EtapeSuivante:
        'Diagramme
        If YaAffichageMultiple = True Then
            C15d_LignesTracer("MetaFile")
        End If

        C15d_LignesTracer(TypeAffichage)

        'Mettre la légende au bon endroit
        Select Case TypeStat(NumVarSelectCouleur)
            ' The legend box GroupBox14 goes below GroupBox5 for ratio data and below GroupBox1
            ' for nominal data.
            Case "TypeRapport"
                Fform1.GroupBox14.Top = Fform1.GroupBox5.Bottom
            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
        End Select

        ' Panel12 is shown only when HabillageCalqueSurfaceRecherche returns True.
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If

        Fform1.MenuItem4.Enabled = True ' facS' ligne intermédiaire 
        Fform1.MenuItem5.Enabled = True ' lignes à générer auto
        'sauf pour les cartes ----
        Fform1.MenuItem15.Enabled = True '   finaliser
        Fform1.MenuItem18.Enabled = True '   imagerie
        Fform1.MenuItem23.Enabled = False
        Fform1.Button1.Enabled = True
        Fform1.Panel10.Hide()

    End Sub

    ''' <summary>
    ''' Builds brushes 0 to Nclas from the selected colour range and gives each line the brush of
    ''' its class. Brush 0 uses row 0 of Gamme; for class i the row is NumCouleur as it stands after
    ''' CouleurChoroReperer, with columns 1 to 3 as red, green and blue.
    ''' </summary>
    Public Sub C16b_LignesColoreesAffecterCouleursRapport()
        Dim NomVariable As String
        Dim pos_crochet As Long
        Dim x As Boolean
        Dim NumCouleur As Integer
        Dim i As Long

        Dim Gamme(0, 0) As Integer
        SelectionnerGammeCouleur(Gamme)

        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)

        PinceauxChoro(0) = New SolidBrush(Color.FromArgb(Gamme(0, 1), Gamme(0, 2), Gamme(0, 3)))
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

        NomVariable = NomVarStatSansType(NumVarSelectCouleur)
        ' Markers are tried in order and the search stops at the first one found; x is True only
        ' when that first-found marker starts the name. "FAC2 [a]" gives position 1 and x True;
        ' "Var CP1 [a]" gives 5 and x False.
        pos_crochet = InStr(1, NomVariable, "CP1 [")

        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "CP2 [")
        End If

        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "CP3 [")
        End If

        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "CP4 [")
        End If

        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "FAC1 [")
        End If
        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "FAC2 [")
        End If

        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "FAC3 [")
        End If
        If pos_crochet = 0 Then
            pos_crochet = InStr(1, NomVariable, "FAC4 [")
        End If


        If pos_crochet = 1 Then
            x = True
        Else
            x = False
        End If

        ' mm is the middle class: Nclas 5 gives 3, Nclas 6 gives 4. With x True and TypeDiscret 3,
        ' that class is painted WhiteSmoke instead of its range colour.
        Dim mm = Nclas \ 2 + 1

        For i = 1 To Nclas
            CouleurChoroReperer(i, NumCouleur)
            'correction Effectif vide
            If i = mm And x And TypeDiscret = 3 Then
                PinceauxChoro(i) = New SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(i) = New SolidBrush(Color.FromArgb(Gamme(NumCouleur, 1), Gamme(NumCouleur, 2), Gamme(NumCouleur, 3)))
            End If
            PinceauxChoroPost(i) = CouleurGdiToPostscriptSurface(PinceauxChoro(i).Color)
        Next

        ' Each line's ClasseStatCouleur must lie between 0 and Nclas to index these arrays.
        For i = 1 To UBound(CarteEnLignes)
            With CarteEnLignes(i)
                .CouleurLigne = PinceauxChoro(.ClasseStatCouleur).Color
                .CouleurLignePost = PinceauxChoroPost(.ClasseStatCouleur)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Builds one brush per pair of Panel1 controls from the first control of each pair, with index
    ''' 0 white for class 0, then colours every line by its category.
    ''' </summary>
    Public Sub C16b_LignesColoreesAffecterCouleursNominale()
        'Tableau contenant les pinceaux choro
        ReDim PinceauxChoro(138)
        ReDim PinceauxChoroPost(138)
        Dim k As Double = 0
        Dim m As Long = 0
        For Each ctl In Fform1.Panel1.Controls
            k = k + 1
            ' k is odd for the 1st, 3rd, 5th control, so six controls give brushes 1, 2 and 3 from
            ' controls 1, 3 and 5.
            If k / 2 <> Int(k / 2) Then
                m = m + 1
                PinceauxChoro(m) = New SolidBrush(ctl.backcolor)
                PinceauxChoroPost(m) = CouleurGdiToPostscriptSurface(PinceauxChoro(m).Color)
            End If
        Next
        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

        For i As Long = 1 To UBound(CarteEnLignes)
            With CarteEnLignes(i)
                .CouleurLigne = PinceauxChoro(.ClasseStatCouleur).Color
                .CouleurLignePost = PinceauxChoroPost(.ClasseStatCouleur)
                ' EffectifModalite(0) is set to 1 as soon as any line falls in class 0.
                If .ClasseStatCouleur = 0 Then
                    EffectifModalite(0) = 1
                End If
            End With
        Next
    End Sub
#End Region 'Cartes en ligne

End Module
