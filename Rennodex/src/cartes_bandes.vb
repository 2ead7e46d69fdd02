' Builds stripe maps. The screen extent of the surface layer is cut into vertical stripes of a
' chosen pixel width, each unit polygon is clipped by the stripes it crosses, and each clipped
' piece is filled according to a classed statistic. The user ticks ratio variables and picks their
' colours in Panel57, which holds a check box and a colour button in alternating pairs;
' BandesTracerCarte then runs BandesGenererGrille, BandesIntersectUS, one of four class
' calculations, and finally BandesAfficherCarte or BandesAfficherCarteRangs. Stripes repeat in
' modules: in stripe mode each ticked variable owns a run of stripes and a unit colours as many of
' them as its class number, while in rank mode a module is 1+2+…+n stripes and the longest run
' goes to the variable with the highest value. Module-level arrays carry state from step to step,
' so BandesNvarGrille, the grid and the pieces must be current before classing and drawing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

Partial Module CARTES_BANDES

    ''' <summary>
    ''' Statistic column numbers of the listed ratio variables, 1-based in Panel57 order: entry k
    ''' belongs to the k-th check box. The class calculations read TabloStat through this table
    ''' rather than by check-box position.
    ''' </summary>
    Public RangVariablesDansBandes() As Long
    ''' <summary>
    ''' Zero-based Panel57 index of the colour button last clicked, which equals the 1-based
    ''' position of its check box; BandesRadioBoutonCouleur_CheckedChanged recolours the positions
    ''' equal to this value and to this value plus one.
    ''' </summary>
    Public BandesBoutonCouleurClic As Long
    ''' <summary>
    ''' Number of ticked variables, set by NumVarChecked. It sizes BandesBornes, BandesNomVars,
    ''' BrushesCouleur and the ValeurStat slots, and in stripe mode it multiplies the module size.
    ''' </summary>
    Public BandesNvarGrille As Long
    Public BandeTabRect() As Point
    ''' <summary>
    ''' Stripe width in screen pixels, read from NumericUpDown18 and kept at least 1; it is the
    ''' divisor that maps an X coordinate to a stripe number.
    ''' </summary>
    Public LargeurBande As Long
 

    ''' <summary>
    ''' Screen width (largest X minus smallest X) of each surface unit, indexed 1..nPolygones, with
    ''' its iden in LargeurUSIden; BandesVerifierModule lists the units narrower than one module.
    ''' </summary>
    Public LargeursUS() As Double
    Public LargeurUSIden() As String
    ''' <summary>
    ''' Working paths: each new stripe or unit path is built here and then stored in PilePathBandes
    ''' or PilePathPolyUS, so these fields hold only the last one built.
    ''' </summary>
    Public PathBande As New Drawing2D.GraphicsPath             'Pour chaque bandes
    Public PathPolyUS As New Drawing2D.GraphicsPath           'Pour chaque polygone
    ''' <summary>
    ''' Stripe rectangles 1..NumBandes from left to right, as paths and as regions; the regions are
    ''' intersected with each unit path.
    ''' </summary>
    Public PilePathBandes() As Drawing2D.GraphicsPath    'Chemins
    Public PileRegionBandes() As Region
    Public NumBandes As Long
    Public nPolygones As Long
    ''' <summary>
    ''' Outline path of each surface unit, 1..nPolygones; units with fewer than three vertices keep
    ''' an empty path. Both display routines draw these as unit borders after the fills.
    ''' </summary>
    Public PilePathPolyUS() As Drawing2D.GraphicsPath    'Pour chaque US les "PathPolyUS
    ''' <summary>
    ''' One entry per unit-by-stripe piece, 1..nUSBandes, in unit order and then stripe order;
    ''' BandesInfos uses the same indices.
    ''' </summary>
    Public PileUSBandes() As PileUSBande
    Public nUSBandes As Long
    ''' <summary>
    ''' Class bounds per ticked variable: columns 1..k hold the thresholds for k stripes and column
    ''' k+1 the largest value. A value at or above column c earns c stripes.
    ''' </summary>
    Public BandesBornes(,) As Double
    Public BandesNomVars() As String
    Public BandesColors() As Color
    ''' <summary>
    ''' Per statistic row, copies of Matched, Iden, Nom and the ticked variables' values in slots
    ''' 1..BandesNvarGrille; in rank mode those slots are overwritten with variable numbers ordered
    ''' by rank.
    ''' </summary>
    Public BandesTabloStat() As LigneStat
    ''' <summary>
    ''' Same rows holding class strings "n***value", where n is the number of stripes to colour (or
    ''' the variable number in rank mode), and "0***X" for unmatched or missing values. The display
    ''' routines sort this array in place by iden.
    ''' </summary>
    Public BandesNombreBandes() As LigneStat  'Pour cartes Bandes et Rangs
    Public BandesNombreBandesParVariable As Long
    ''' <summary>
    ''' Colours of the ticked variables in Panel57 order and the brushes built from them, rebuilt at
    ''' each drawing; index t is the t-th ticked variable.
    ''' </summary>
    Public TabCouleurs() As Color
    Public BrushesCouleur() As SolidBrush
    ''' <summary>
    ''' Set when a stripe map is traced; both legend routines draw nothing while it is False.
    ''' </summary>
    Public YaBandes As Boolean
    Public BandesMaxSurX As Double
    Public BandesMinSurY As Double
    ''' <summary>
    ''' True when the last drawn bitmap is at or under the pixel-area threshold tested after
    ''' drawing; it follows the enabled state of three export menu items.
    ''' </summary>
    Public BandesAIouSVG As Boolean
    ''' <summary>
    ''' Iden, name, variable name and rounded value of each piece, indexed like PileUSBandes and
    ''' rebuilt by each display routine.
    ''' </summary>
    Public BandesInfos() As BandeInfo
    ''' <summary>
    ''' Screen extent of the surface layer as set by BandesEcran_MinMaxTousCalques. Stripes start at
    ''' the X minimum; the legend and the frame are placed to the right of the X maximum.
    ''' </summary>
    Public BandesXminEcranTousCalques As Long
    Public BandesYminEcranTousCalques As Long
    Public BandesXmaxEcranTousCalques As Long
    Public BandesYmaxEcranTousCalques As Long


    ''' <summary>
    ''' Stripes per module in rank mode, 1+2+…+n for n ranks. BandesVerifierModule and
    ''' BandesIntersectUS both set it, and the limit label and the rank legend percentages divide by
    ''' it.
    ''' </summary>
    Public TailleModuleRangs As Long
    ''' <summary>
    ''' One unit clipped by one stripe: the clipped region, the unit iden, and which variable
    ''' (always 1 in rank mode) and which stripe within that variable's run or within the rank
    ''' module it belongs to.
    ''' </summary>
    Public Structure PileUSBande
        Dim PileUSBandesIntersect As Region
        Dim PileUSBandesIden As String
        Dim PileUSBandesNumVar As Long
        Dim PileUSBandesNumBande As Long
    End Structure

    ''' <summary>
    ''' Text shown for one piece; the value is kept as a string, with "X" for a missing value.
    ''' </summary>
    Public Structure BandeInfo
        Dim BandeInfoIden As String
        Dim BandeInfoNom As String
        Dim BandeInfoNomVar As String
        Dim BandeInfoValeur As String
    End Structure

    ''' <summary>
    ''' Lays out the stripe panel, rebuilds the variable list (which may tick the variable selected
    ''' in ListBox1 and so run the check handler at once) and shows the resolution limit.
    ''' </summary>
    Public Sub BandesAfficherInterface()
        'Afficher les variables statistiques et les couleurs disponibles
        Fform1.PictureBox3.Top = 2000
        Fform1.Panel56.Height = 550
        Fform1.Panel56.Top = Fform1.GroupBox9.Top + 3
        Fform1.Panel56.Left = Fform1.GroupBox9.Left
        Fform1.GroupBox6.Top = 600
        BandesListerVariables_R_()

        'Evaluer le nombre maximum d'unités selon la résolution choisie
        ' Same limit as BandesVerifierModule writes: NumericUpDown18 × (ticked variables × stripes
        ' per variable), or the rank module in rank mode.
        Dim Nlimite As Long = If(Fform1.RadioButton86.Checked, CLng(TailleModuleRangs * Fform1.NumericUpDown18.Value), CLng(Fform1.NumericUpDown18.Value * (CompterVarChecked() * Fform1.NumericUpDown20.Value)))
        Fform1.Label85.Text = RechercheResource("T0792") & Nlimite.ToString

        Fform1.Panel56.Show()
    End Sub

    ''' <summary>
    ''' Adds one check box and then one colour button per ratio variable to Panel57, so odd 1-based
    ''' positions are check boxes and the following even ones their buttons; every later routine
    ''' counts positions this way. Rows are 15 px apart: the fourth variable sits at Top 46.
    ''' </summary>
    Private Sub BandesListerVariables_R_()
        'Créer la liste des variables statistiques à traiter
        Dim NumCommence As Long, NbVar As Long, NumVar As Long
        Dim k As Long
        Fform1.Panel57.Controls.Clear()
        NumCommence = -1
        k = 0
        ' Sized for every statistic variable first, then trimmed to the k ratio variables actually
        ' listed.
        ReDim RangVariablesDansBandes(NumVarStat)

        For NumVar = 1 To NumVarStat
            If TypeStat(NumVar) = "TypeRapport" Then

                Dim CheckBoxBandes As New CheckBox
                Dim BoutonCouleurBandes As New Button
                Fform1.Panel57.Controls.Add(CheckBoxBandes)
                Fform1.Panel57.Controls.Add(BoutonCouleurBandes)
                ' Handlers are attached before the automatic tick below, so ticking the selected
                ' variable runs the colour assignment straight away.
                AddHandler CheckBoxBandes.CheckedChanged, AddressOf BandesCheckBoxListeVariable_CheckedChanged
                AddHandler BoutonCouleurBandes.Click, AddressOf BandesBoutonCouleurListeVariable_Click

                NumCommence = NumCommence + 1
                CheckBoxBandes.Height = 15
                CheckBoxBandes.Width = 192
                CheckBoxBandes.Top = NumCommence * 15 + 1
                CheckBoxBandes.Left = 2
                CheckBoxBandes.Text = NomVarStatSansType(NumVar)
                CheckBoxBandes.BackColor = Color.PaleTurquoise
                BoutonCouleurBandes.Height = 15
                BoutonCouleurBandes.Width = 20
                BoutonCouleurBandes.Top = NumCommence * 15 + 1
                BoutonCouleurBandes.Left = 195
                BoutonCouleurBandes.BackColor = Color.PaleTurquoise

                ' The variable chosen in ListBox1 is preselected, except when the current map type
                ' is already Bandes.
                If NomVarStatSansType(NumVar) = Fform1.ListBox1.SelectedItem AndAlso TypeCarteEnCours <> "Bandes" Then
                    If CheckBoxBandes.Checked = False Then CheckBoxBandes.Checked = True
                End If

                ' k counts listed variables only, so RangVariablesDansBandes(k) links the k-th
                ' check box to its statistic column.
                k = k + 1
                RangVariablesDansBandes(k) = NumVar

            End If

        Next NumVar

        ReDim Preserve RangVariablesDansBandes(k)

        BandesListerCouleurs()
    End Sub

    ''' <summary>
    ''' Runs on tick and untick. A tick gives the check box and its button the first palette colour
    ''' that no Panel57 control uses; an untick returns both to PaleTurquoise. In both cases the
    ''' ticked count is refreshed, the option groups are shown or hidden and the rank count range is
    ''' reset.
    ''' </summary>
    Private Sub BandesCheckBoxListeVariable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Lorsque l'utilisateur choisit une variable statistique, afficher à sa droite une couleur "disponible" parmi le nombre de couleurs requis (1 par bande)
        Fform1.PictureBox32.Hide()
        ' Panel57 is used late-bound; the code treats a control's TabIndex as its position in this
        ' collection, so sender.tabindex + 1 addresses the button paired with the check box.
        Dim Controle As Object = Fform1.Panel57.Controls
        If sender.checked = True Then
            Dim NumCoul As Long
            NumCoul = 1
            Dim NomCoul As String
Cherch:
            NomCoul = NomCouleurModalitesDansListe(NumCoul)
            ' Palette entries have the form "ColorName_Label"; the part before the underscore is
            ' used as a known colour name for Color.FromName.
            NomCoul = Mid(NomCoul, 1, InStr(1, NomCoul, "_") - 1)
            ' A colour is free when every control in Panel57 differs from it: with 4 controls,
            ' NbCoulPresentes must reach 4.
            If sender.backcolor <> Color.FromName(NomCoul) Then
                Dim NbCoulPresentes As Long = 0
                For Each Ctrl As Object In Controle
                    If Ctrl.backcolor <> Color.FromName(NomCoul) Then NbCoulPresentes = NbCoulPresentes + 1
                Next
                If NbCoulPresentes = Controle.count Then
                    Controle(sender.tabindex + 1).backcolor = Color.FromName(NomCoul)
                    sender.backcolor = Color.FromName(NomCoul)
                    GoTo Sortir
                End If
            End If
            NumCoul = NumCoul + 1
            ' Palette entries 1 to 138 are tried; when all are taken the controls keep their
            ' current colour and execution carries on at Sortir.
            If NumCoul < 139 Then GoTo Cherch
            'Arrivé là ce sont des couleurs identiques qui seront utilisées
        Else
            Controle(sender.tabindex).backcolor = Color.PaleTurquoise
            Controle(sender.tabindex + 1).backcolor = Color.PaleTurquoise
        End If

Sortir:
        Dim nVarChecked As Long
        ' NumVarChecked also stores the count in BandesNvarGrille and regenerates the grid, which
        ' refreshes LargeursUS before the module check.
        NumVarChecked(nVarChecked)

        If nVarChecked > 0 Then
            Fform1.Button98.Show()
            Fform1.GroupBox31.Show()
            Fform1.GroupBox32.Show()
            Fform1.GroupBox33.Show()
            Fform1.GroupBox34.Show()
        Else
            Fform1.Button98.Hide()
            Fform1.GroupBox31.Hide()
            Fform1.GroupBox32.Hide()
            Fform1.GroupBox33.Hide()
            Fform1.GroupBox34.Hide()
            Fform1.GroupBox35.Hide()
        End If

        'Indiquer le nombre de rangs possibles uniquement si on reste en Bandes classiques
        Dim Nrangs As Long = CompterVarChecked()

        ' The rank count may go up to the number of ticked variables and is set to that maximum;
        ' with none ticked the range becomes 0 to 0.
        Fform1.NumericUpDown21.Maximum = Nrangs
        If Nrangs = 0 Then Fform1.NumericUpDown21.Minimum = 0 Else Fform1.NumericUpDown21.Minimum = 1
        Fform1.NumericUpDown21.Value = Nrangs

        ' Run again here because NumericUpDown21 has just changed, so the rank-mode limit uses the
        ' new rank count.
        BandesVerifierModule()

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Opens the palette (GroupBox30 placed over GroupBox29) for a colour button, but only when its
    ''' check box is ticked. The button's zero-based TabIndex equals its check box's 1-based
    ''' position k, which is how the loop pairs them.
    ''' </summary>
    Private Sub BandesBoutonCouleurListeVariable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Fonction utilisée pour superposer l'interface BandesCouleurRadioBouton permettant de choisir une couleur pour les bandes disponibles.
        Dim Controle As Object = Fform1.Panel57.Controls
        Dim k As Long = 0
        For Each Ctrl As Object In Controle
            k = k + 1
            If k / 2 <> Int(k / 2) Then
                If Ctrl.checked = False And sender.tabindex = k Then Exit Sub
            End If
        Next

        BandesBoutonCouleurClic = sender.tabindex
        Fform1.GroupBox30.Top = Fform1.GroupBox29.Top
        Fform1.GroupBox30.Left = Fform1.GroupBox29.Left
        Fform1.GroupBox30.Show()
    End Sub

    ''' <summary>
    ''' Fills Panel58 with one radio button per palette entry 1..138, 18 px apart and painted in
    ''' that colour; the label is the text after the underscore when Langue is "Français" and the
    ''' colour name otherwise.
    ''' </summary>
    Private Sub BandesListerCouleurs()
        'Lister les couleurs qui peuvent être utilisées pour le thème "Bandes"
        Fform1.Panel58.Controls.Clear()
        For NumCoul As Long = 1 To 138
            Dim RadioBoutonCouleur As New RadioButton()
            Fform1.Panel58.Controls.Add(RadioBoutonCouleur)
            AddHandler RadioBoutonCouleur.CheckedChanged, AddressOf BandesRadioBoutonCouleur_CheckedChanged

            Dim NomCouleur As String = NomCouleurModalitesDansListe(NumCoul)
            Dim CouleurTexte As String = Mid(NomCouleur, InStr(1, NomCouleur, "_") + 1)
            Dim CouleurNom As String = Mid(NomCouleur, 1, InStr(1, NomCouleur, "_") - 1)

            If Langue = "Français" Then
                RadioBoutonCouleur.Text = CouleurTexte
            Else
                RadioBoutonCouleur.Text = CouleurNom
            End If

            RadioBoutonCouleur.BackColor = Color.FromName(CouleurNom)
            RadioBoutonCouleur.ForeColor = Color.Black
            RadioBoutonCouleur.Top = (NumCoul - 1) * 18
            RadioBoutonCouleur.Width = 218
            RadioBoutonCouleur.Height = 18
            RadioBoutonCouleur.FlatStyle = FlatStyle.Flat
        Next

    End Sub

    ''' <summary>
    ''' Applies a picked palette colour to the check box and button recorded in
    ''' BandesBoutonCouleurClic, then refreshes the module check. A colour already used by a Panel57
    ''' control is refused, which keeps one colour per variable.
    ''' </summary>
    Private Sub BandesRadioBoutonCouleur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Choisir la "bonne" couleur pour la variable statistique concernée
        Dim Controle As Object = Fform1.Panel57.Controls
        Fform1.GroupBox30.Top = Fform1.GroupBox29.Top
        Fform1.GroupBox30.Show()

        ' A colour found on any Panel57 control just closes the palette without recolouring.
        For Each Ctrl As Object In Controle
            If Ctrl.backcolor = sender.backcolor Then
                Fform1.GroupBox30.Hide()
                Exit Sub
            End If
        Next
        Dim k As Long = 0
        For Each Ctrl As Object In Controle
            k = k + 1
            ' Position k equal to BandesBoutonCouleurClic is the check box; the next position is
            ' its button.
            If k = BandesBoutonCouleurClic Then Ctrl.backcolor = sender.backcolor
            If k = BandesBoutonCouleurClic + 1 Then
                Ctrl.backcolor = sender.backcolor
                Fform1.GroupBox30.Hide()
                'Vérifier si les rangs interdisent une couleur identique dans le module
                If TypeCarteEnCours = "Bandes" AndAlso Fform1.PictureBox32.Visible = True Then
                    If Fform1.RadioButton86.Checked = False Then
                        BandesAfficherCarte("Ecran")
                    Else
                        BandesAfficherCarteRangs("Ecran")
                    End If
                End If
                Exit For
            End If
        Next
        BandesVerifierModule()
    End Sub

    ''' <summary>
    ''' Runs the whole stripe pipeline when Panel56 is shown: grid, clipping, class bounds for the
    ''' chosen mode, then display. The order matters: BandesIntersectUS needs the stripe regions and
    ''' NumBandes from BandesGenererGrille, and the display routines read PileUSBandes and
    ''' BandesNombreBandes produced by the steps before them.
    ''' </summary>
    Public Sub BandesTracerCarte()
        '''Tracer les cartes de type Bandes, ou Rangs si la case à cocher est active

        Fform1.PictureBox32.Hide()
        System.Windows.Forms.Application.DoEvents()
        ' Stripes per variable from NumericUpDown20; the class calculations have cases for 2 to 5
        ' only.
        BandesNombreBandesParVariable = Fform1.NumericUpDown20.Value
        ReDim BandeTabRect(BandesNombreBandesParVariable) 'Tableau qui stocke les bandes

        If Fform1.Panel56.Visible = True Then
            YaBandes = True
            Fform1.GroupBox2.Text = RechercheResource("T0804")
            BarreInitialiser_Form1(100)
            Fform1.Cursor = Cursors.WaitCursor
            Fform1.PictureBox32.Cursor = Cursors.WaitCursor

            BandesGenererGrille()

            Fform1.GroupBox2.Text = "Bandes en cours de génération"
            ' The progress loops only advance the bar with short pauses; the work happens in the
            ' calls between them.
            For i As Long = 1 To 20
                BarreMAJ_Form1(i)
                System.Threading.Thread.Sleep(10)
            Next

            BandesIntersectUS()

            Fform1.GroupBox2.Text = "Intersection des bandes avec les polygones"
            For i As Long = 21 To 70
                BarreMAJ_Form1(i)
                System.Threading.Thread.Sleep(10)
            Next

            'Colorier selon le mode de catégorisation choisi
            If Fform1.RadioButton74.Checked = True Then
                ' The If chain applies one discretisation, tested in the order median, mean,
                ' Jenks, ranks; with none checked BandesNombreBandes keeps its earlier content.
                BandesCalculerBornesMediane()
            ElseIf Fform1.RadioButton73.Checked = True Then
                BandesCalculerBornesMoyenne()
            ElseIf Fform1.RadioButton75.Checked = True Then
                BandesCalculerBornesJenks()
            ElseIf Fform1.RadioButton86.Checked = True Then
                BandesCalculerRangs()
            End If

            Fform1.GroupBox2.Text = "Discrétisation des valeurs statistiques"
            For i As Long = 71 To 100
                BarreMAJ_Form1(i)
                System.Threading.Thread.Sleep(10)
            Next
            BarreFermer_Form1()
            'Fenetres
            Fform1.Panel60.Show()

            ' Rank display reads variable numbers from the class strings, stripe display reads
            ' class counts, so it must match the discretisation just run.
            If Fform1.RadioButton86.Checked = True Then
                BandesAfficherCarteRangs("Ecran")
            Else
                BandesAfficherCarte("Ecran")
            End If

            Fform1.Cursor = Cursors.Arrow
            Fform1.PictureBox32.Cursor = Cursors.Arrow


            ' Disabled during the trace; the display routines enable it again when the map is
            ' drawn.
            Fform1.ToolStripMenuItem18.Enabled = False

            ' The Graphics is released once the bitmap has been handed to PictureBox32.
            AffichageCarte.Dispose()
            Fform1.GroupBox35.Show()
        End If
    End Sub

    ''' <summary>
    ''' Découpe l'étendue écran du calque surface en bandes verticales de LargeurBande pixels
    ''' (NumericUpDown18) : PilePathBandes et PileRegionBandes 1..NumBandes, de gauche à droite ;
    ''' LargeursUS et LargeurUSIden (1..nPolygones) donnent la largeur écran de chaque unité.
    ''' </summary>
    Private Sub BandesGenererGrille()
        ' A width of 0 would make the stripe count divide by zero, so it is raised to 1.
        LargeurBande = CLng(Fform1.NumericUpDown18.Value)
        If LargeurBande < 1 Then LargeurBande = 1
        ' The screen extent is refreshed first because the stripes are laid out from its X
        ' minimum.
        BandesMinMaxTousCalques()
        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI
        ReDim LargeursUS(nPolygones)
        ReDim LargeurUSIden(nPolygones)
        For NumUS As Long = 1 To nPolygones
            With FondAI(CalqueCarteSurface).DataCalque(NumUS)
                LargeurUSIden(NumUS) = .Iden
                ' Units without vertices keep width 0, so BandesVerifierModule lists them whenever
                ' its limit is positive.
                If .NumCoordAI < 1 Then Continue For
                ' CoordEcran is 1-based, so index 0 is skipped and NumCoordAI vertices are taken.
                Dim Xs = .CoordEcran.Skip(1).Take(CInt(.NumCoordAI))
                LargeursUS(NumUS) = Xs.Max(Function(p) p.X) - Xs.Min(Function(p) p.X)
            End With
        Next
        ' Enough stripes to cover the extent, rounding up: X from 100 to 401 with width 4 gives
        ' 301 / 4 = 75.25, so 76 stripes, the last ending at 404.
        NumBandes = CLng(Math.Ceiling((BandesXmaxEcranTousCalques - BandesXminEcranTousCalques) / LargeurBande))
        If NumBandes < 1 Then NumBandes = 1
        ReDim PilePathBandes(NumBandes)
        ReDim PileRegionBandes(NumBandes)
        For NumBande As Long = 1 To NumBandes
            PathBande = New Drawing2D.GraphicsPath
            ' Stripe n spans Xmin + (n-1)·width to Xmin + n·width over the full height plus one
            ' pixel, so the stripes tile the extent with no gap.
            PathBande.AddRectangle(New RectangleF(BandesXminEcranTousCalques + (NumBande - 1) * LargeurBande, BandesYminEcranTousCalques,
                                                  LargeurBande, BandesYmaxEcranTousCalques - BandesYminEcranTousCalques + 1))
            PilePathBandes(NumBande) = PathBande
            PileRegionBandes(NumBande) = New Region(PathBande)
        Next
    End Sub

    ''' <summary>
    ''' Coupe chaque unité du calque surface par les bandes qui la traversent. Les bandes se suivent
    ''' par modules : en bandes, BandesNvarGrille variables de BandesNombreBandesParVariable bandes ;
    ''' en rangs, 1+2+…+NumericUpDown21 bandes numérotées dans le module. Remplit PilePathPolyUS et
    ''' PileUSBandes (1..nUSBandes), sur la grille de BandesGenererGrille.
    ''' </summary>
    Private Sub BandesIntersectUS()
        ' Module size: in rank mode the triangular number 1+2+…+n (3 ranks give 6), otherwise
        ' ticked variables times stripes per variable (2 × 3 = 6). It is kept at least 1 so the
        ' Mod below is defined.
        Dim TailleModule As Long
        If Fform1.RadioButton86.Checked = True Then
            TailleModule = 0
            For i As Long = 1 To CLng(Fform1.NumericUpDown21.Value)
                TailleModule += i
            Next
            TailleModuleRangs = TailleModule
        Else
            TailleModule = BandesNvarGrille * BandesNombreBandesParVariable
        End If
        If TailleModule < 1 Then TailleModule = 1
        ReDim PilePathPolyUS(nPolygones)
        ' Pieces are appended one at a time with ReDim Preserve; index 0 stays unused.
        ReDim PileUSBandes(0)
        nUSBandes = 0
        For NumUS As Long = 1 To nPolygones
            PathPolyUS = New Drawing2D.GraphicsPath
            PilePathPolyUS(NumUS) = PathPolyUS
            With FondAI(CalqueCarteSurface).DataCalque(NumUS)
                ' Polygons with fewer than 3 vertices get no pieces and keep the empty path
                ' already stored.
                If .NumCoordAI < 3 Then Continue For
                ' AddPolygon takes a 0-based array, so the 1-based CoordEcran is shifted down by
                ' one.
                Dim Coord(CInt(.NumCoordAI - 1)) As PointF
                For k As Long = 1 To .NumCoordAI
                    Coord(k - 1) = .CoordEcran(k)
                Next
                PathPolyUS.AddPolygon(Coord)
                Dim Cadre As RectangleF = PathPolyUS.GetBounds
                ' Only stripes overlapping the bounding box are clipped: with Xmin 100, width 4
                ' and a box from 109.5 to 121, Premiere = floor(9.5/4)+1 = 3 and Derniere =
                ' floor(21/4)+1 = 6. Clamping keeps both within 1..NumBandes.
                Dim Premiere As Long = Math.Max(1, CLng(Math.Floor((Cadre.Left - BandesXminEcranTousCalques) / LargeurBande)) + 1)
                Dim Derniere As Long = Math.Min(NumBandes, CLng(Math.Floor((Cadre.Right - BandesXminEcranTousCalques) / LargeurBande)) + 1)
                For NumBande As Long = Premiere To Derniere
                    ' A new Region per piece, since Intersect changes the region it is called on;
                    ' the shared stripe region stays intact for the next unit.
                    Dim Morceau As New Region(PathPolyUS)
                    Morceau.Intersect(PileRegionBandes(NumBande))
                    nUSBandes += 1
                    ReDim Preserve PileUSBandes(nUSBandes)
                    ' Stripe numbers run across the whole map, so the position inside the
                    ' repeating module is taken modulo its size: stripe 10 with a module of 6 is
                    ' position 3.
                    Dim Position As Long = (NumBande - 1) Mod TailleModule
                    With PileUSBandes(nUSBandes)
                        .PileUSBandesIntersect = Morceau
                        .PileUSBandesIden = LargeurUSIden(NumUS)
                        If Fform1.RadioButton86.Checked = True Then
                            .PileUSBandesNumVar = 1
                            .PileUSBandesNumBande = Position + 1
                        Else
                            ' In stripe mode the module holds each variable's run in turn: with 3
                            ' stripes per variable, position 3 is variable 2, stripe 1, and
                            ' position 1 is variable 1, stripe 2.
                            .PileUSBandesNumVar = Position \ BandesNombreBandesParVariable + 1
                            .PileUSBandesNumBande = Position Mod BandesNombreBandesParVariable + 1
                        End If
                    End With
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Jenks classing: copies the ticked variables into BandesTabloStat, sorts each variable's
    ''' valid values, asks C3_DiscretJenksCercles for twice as many classes as there are stripes and
    ''' uses some of its breaks as bounds, then writes a class string for each row and variable in
    ''' BandesNombreBandes.
    ''' </summary>
    Private Sub BandesCalculerBornesJenks()
        Dim SommeCarre As Double, SommeNumerateur As Double, NumerateurNumVarLue As Double, NumerateurIden As String

        ' Arrays are sized from BandesNvarGrille, which must equal the number of ticked boxes,
        ' because jNumCouleur below indexes ValeurStat up to that count.
        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)
        ReDim BandesTabloStat(NumLignesFichierStat)
        ReDim BandesNombreBandes(NumLignesFichierStat)   'Variable globale reçevant l'affectation à partir de BandesTabloStat

        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim iLue As Long = 0 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim NumC As Long = 0
        Dim iBandeEnCours As Long = 0
        Dim NumVarLue As Long
        Dim Nombre As Double
        Dim Iden As String

        ' Odd positions in Panel57 are check boxes; kNumVar counts all of them, ticked or not, so
        ' it matches the index into RangVariablesDansBandes.
        For Each ctrl As Object In Fform1.Panel57.Controls

            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                kNumVar = kNumVar + 1
                If ctrl.checked = True Then
                    iBandeEnCours = iBandeEnCours + 1
                    BandesNomVars(iBandeEnCours) = ctrl.text
                    BandesColors(iBandeEnCours) = ctrl.backcolor
                    'Recherche du numéro de variable dans TabloStat par simple balyage
                    NumVarLue = RangVariablesDansBandes(kNumVar)
                    'Dans TabloStat la variable à chercher est à RangVariableDansBarres(i) Pas à i !!
                    jNumCouleur = jNumCouleur + 1
                    ' jNumCouleur is the variable's rank among ticked boxes; every row receives
                    ' the value in that slot, and ReDim Preserve keeps the slots already filled
                    ' for earlier variables.
                    For i As Long = 1 To NumLignesFichierStat
                        ReDim Preserve BandesTabloStat(i).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(i).ValeurStat(BandesNvarGrille)
                        With TabloStat(i)
                            BandesTabloStat(i).Matched = TabloStat(i).Matched
                            BandesTabloStat(i).Iden = TabloStat(i).Iden
                            BandesTabloStat(i).Nom = TabloStat(i).Nom
                            BandesTabloStat(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                            BandesNombreBandes(i).Matched = TabloStat(i).Matched
                            BandesNombreBandes(i).Iden = TabloStat(i).Iden
                            BandesNombreBandes(i).Nom = TabloStat(i).Nom
                            BandesNombreBandes(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                        End With
                    Next
                End If
            End If
        Next

        ' Break table filled by C3_DiscretJenksCercles, sized 2·stripes + 2 so its index range
        ' covers the class count requested.
        Dim Jenks(BandesNombreBandesParVariable * 2 + 1) As Double 'Table de retour de Jenks prioritairement vers la table Jenks locale à afficher puis ignorée

        For nV As Long = 1 To BandesNvarGrille
            ' Sorted valid values of one variable in positions 1..nPoly; position 0 is not part of
            ' the data.
            Dim Tabli(NumLignesFichierStat) As Double '1,2,3,4 ou 5 bandes possibles
            Dim nPoly As Long = 0
            For i As Long = 1 To NumLignesFichierStat
                ' Unmatched rows and the -1E+99 missing marker are left out of the classing.
                If BandesTabloStat(i).Matched = 1 AndAlso Val(BandesTabloStat(i).ValeurStat(nV)) <> -1.0E+99 Then
                    nPoly = nPoly + 1
                    Tabli(nPoly) = Val(BandesTabloStat(i).ValeurStat(nV))
                End If
            Next

            'Preparer le choix de classes
            ReDim Preserve Tabli(nPoly)
            ' Sorts positions 1..nPoly ascending and leaves position 0 in place, so break entries
            ' and nPoly can be used directly as positions.
            Array.Sort(Tabli, 1, CInt(nPoly))
            'Numéro de classe choisi= BandesNombreBandesParVariable-1
            Select Case BandesNombreBandesParVariable
                ' For k stripes, 2k classes are requested and breaks k+1 down to 2 become bounds
                ' 1..k, read from the highest-numbered break downwards; the last column is the
                ' largest value, Tabli(nPoly). A stripe count outside 2..5 leaves every bound at
                ' 0.
                Case 2 'Choix de 3 classes
                    'Les seuils Jenks à retirer sont dans le tableau retour, les VoxD sont à l'envers
                    C3_DiscretJenksCercles(Tabli, nPoly, 4, Jenks)
                    BandesBornes(nV, 1) = Tabli(Jenks(3))
                    BandesBornes(nV, 2) = Tabli(Jenks(2))
                    BandesBornes(nV, 3) = Tabli(nPoly)

                Case 3 'Choix de 5 classes
                    C3_DiscretJenksCercles(Tabli, nPoly, 6, Jenks)
                    BandesBornes(nV, 1) = Tabli(Jenks(4))
                    BandesBornes(nV, 2) = Tabli(Jenks(3))
                    BandesBornes(nV, 3) = Tabli(Jenks(2))
                    BandesBornes(nV, 4) = Tabli(nPoly)

                Case 4 'Choix de 7 classes
                    C3_DiscretJenksCercles(Tabli, nPoly, 8, Jenks)
                    BandesBornes(nV, 1) = Tabli(Jenks(5))
                    BandesBornes(nV, 2) = Tabli(Jenks(4))
                    BandesBornes(nV, 3) = Tabli(Jenks(3))
                    BandesBornes(nV, 4) = Tabli(Jenks(2))
                    BandesBornes(nV, 5) = Tabli(nPoly)

                Case 5 'Choix de 9 classes
                    C3_DiscretJenksCercles(Tabli, nPoly, 10, Jenks)
                    BandesBornes(nV, 1) = Tabli(Jenks(6))
                    BandesBornes(nV, 2) = Tabli(Jenks(5))
                    BandesBornes(nV, 3) = Tabli(Jenks(4))
                    BandesBornes(nV, 4) = Tabli(Jenks(3))
                    BandesBornes(nV, 5) = Tabli(Jenks(2))
                    BandesBornes(nV, 6) = Tabli(nPoly)
            End Select
        Next
        'Attention BandesBornes() a tout juste permis de discrétiser les valeurs statistiques.

        'Passage à Jenks pour le tableau BandesNombreBandes
        For i As Long = 1 To NumLignesFichierStat
            ' Each value is compared from the highest threshold down and the first one it reaches
            ' gives its class: with thresholds 10, 20, 30 for 3 stripes, 25 gets "2***25".
            ' Continue For moves on to the next variable once a class is written.
            For j As Long = 1 To BandesNvarGrille
                ' Unmatched rows and missing values get class 0 with the value X.
                If BandesTabloStat(i).Matched = 0 Then
                    BandesNombreBandes(i).ValeurStat(j) = "0***X"
                Else
                    If Val(BandesTabloStat(i).ValeurStat(j)) = -1.0E+99 Then
                        BandesNombreBandes(i).ValeurStat(j) = "0***X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            Case 2
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 3
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 4
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 5
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 5) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "5***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                        End Select

                        ' Reached for a value below threshold 1, or when no Case matches the
                        ' stripe count: slot 0 gets the row's current string for this variable,
                        ' replaced by any later such variable, and the variable itself gets class
                        ' 0 with its value.
                        BandesNombreBandes(i).ValeurStat(0) = BandesNombreBandes(i).ValeurStat(j)
                        BandesNombreBandes(i).ValeurStat(j) = "0***" & BandesTabloStat(i).ValeurStat(j).ToString
                    End If
                End If
            Next 'j
        Next 'i
    End Sub

    ''' <summary>
    ''' Percentile classing: the same copy step as the Jenks routine, then threshold 1 is the median
    ''' and the others are fixed percentiles of the sorted valid values, the last column being the
    ''' largest value.
    ''' </summary>
    Private Sub BandesCalculerBornesMediane()
        Dim SommeCarre As Double, SommeNumerateur As Double, NumerateurNumVarLue As Double, NumerateurIden As String

        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)
        ReDim BandesTabloStat(NumLignesFichierStat)
        ReDim BandesNombreBandes(NumLignesFichierStat)   'Variable globale reçevant l'affectation à partir de BandesTabloStat

        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim iLue As Long = 0 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim NumC As Long = 0
        Dim iBandeEnCours As Long = 0
        Dim NumVarLue As Long
        Dim Nombre As Double
        Dim Iden As String

        For Each ctrl As Object In Fform1.Panel57.Controls

            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                kNumVar = kNumVar + 1
                If ctrl.checked = True Then
                    iBandeEnCours = iBandeEnCours + 1
                    BandesNomVars(iBandeEnCours) = ctrl.text
                    BandesColors(iBandeEnCours) = ctrl.backcolor
                    'Recherche du numéro de variable dans TabloStat par simple balyage
                    NumVarLue = RangVariablesDansBandes(kNumVar)
                    'Dans TabloStat la variable à chercher est à RangVariableDansBarres(i) Pas à i !!
                    jNumCouleur = jNumCouleur + 1
                    For i As Long = 1 To NumLignesFichierStat

                        ReDim Preserve BandesTabloStat(i).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(i).ValeurStat(BandesNvarGrille)
                        With TabloStat(i)
                            BandesTabloStat(i).Matched = TabloStat(i).Matched
                            BandesTabloStat(i).Iden = TabloStat(i).Iden
                            BandesTabloStat(i).Nom = TabloStat(i).Nom
                            BandesTabloStat(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                            BandesNombreBandes(i).Matched = TabloStat(i).Matched
                            BandesNombreBandes(i).Iden = TabloStat(i).Iden
                            BandesNombreBandes(i).Nom = TabloStat(i).Nom
                            BandesNombreBandes(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                        End With
                    Next
                End If

            End If
        Next

        For nV As Long = 1 To BandesNvarGrille
            Dim Tabli(NumLignesFichierStat) As Double
            Dim nPoly As Long = 0

            For i As Long = 1 To NumLignesFichierStat

                If BandesTabloStat(i).Matched = 1 AndAlso Val(BandesTabloStat(i).ValeurStat(nV)) <> -1.0E+99 Then
                    nPoly = nPoly + 1
                    Tabli(nPoly) = Val(BandesTabloStat(i).ValeurStat(nV))
                End If
            Next

            'Pour chaque variable statistique Tabli(1-nPoly) contient toutes les données affectées à des polygones
            ReDim Preserve Tabli(nPoly)
            'Trier les données du tableau entre son début, 1 et la fin, nPoly.
            Array.Sort(Tabli, 1, CInt(nPoly))
            'Choix du nombre de bandes
            Select Case BandesNombreBandesParVariable
                Case 2
                    ' Positions are nPoly times a fraction, converted to Long with banker's
                    ' rounding: with nPoly = 7, 3.5 becomes 4 and 5.25 becomes 5, giving Tabli(4),
                    ' Tabli(5) and Tabli(7). With nPoly = 1 the median position 0.5 rounds to 0,
                    ' and Tabli(0) is 0.
                    NumVarLue = nPoly * 0.5
                    ' ----> Le nombre de classes à prendre est à NumVarLue, pas à nV, il est valable pour Tabli et pas BandesTabloStat
                    BandesBornes(nV, 1) = Tabli(NumVarLue)

                    NumVarLue = nPoly * 0.75
                    BandesBornes(nV, 2) = Tabli(NumVarLue)
                    NumVarLue = nPoly
                    BandesBornes(nV, 3) = Tabli(NumVarLue)

                Case 3
                    NumVarLue = nPoly * 0.5
                    BandesBornes(nV, 1) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.75
                    BandesBornes(nV, 2) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.9
                    BandesBornes(nV, 3) = Tabli(NumVarLue)
                    NumVarLue = nPoly
                    BandesBornes(nV, 4) = Tabli(NumVarLue)

                Case 4
                    NumVarLue = nPoly * 0.5
                    BandesBornes(nV, 1) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.65
                    BandesBornes(nV, 2) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.8
                    BandesBornes(nV, 3) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.9
                    BandesBornes(nV, 4) = Tabli(NumVarLue)
                    NumVarLue = nPoly
                    BandesBornes(nV, 5) = Tabli(NumVarLue)

                Case 5
                    NumVarLue = nPoly * 0.5
                    BandesBornes(nV, 1) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.6
                    BandesBornes(nV, 2) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.7
                    BandesBornes(nV, 3) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.8
                    BandesBornes(nV, 4) = Tabli(NumVarLue)
                    NumVarLue = nPoly * 0.9
                    BandesBornes(nV, 5) = Tabli(NumVarLue)
                    NumVarLue = nPoly
                    BandesBornes(nV, 6) = Tabli(NumVarLue)
            End Select

        Next
        'Attention BandesBornes() a tout juste permis de discrétiser les valeurs statistiques.

        'Passage à Mediane pour le tableau BandesNombreBandes 
        For i As Long = 1 To NumLignesFichierStat
            ' Same classing as in the Jenks routine: with 2 stripes and thresholds 40 (median) and
            ' 55 (75th percentile), 60 gets class 2, 45 class 1 and 30 class 0.
            For j As Long = 1 To BandesNvarGrille
                If BandesTabloStat(i).Matched = 0 Then
                    BandesNombreBandes(i).ValeurStat(j) = "0***X"
                Else
                    If Val(BandesTabloStat(i).ValeurStat(j)) = -1.0E+99 Then
                        BandesNombreBandes(i).ValeurStat(j) = "0***X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            Case 2
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 3
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 4
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 5
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 5) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "5***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                        End Select

                        'Sauvegarder en 0 pour les statistiques : seule la var 1 compte
                        BandesNombreBandes(i).ValeurStat(0) = BandesNombreBandes(i).ValeurStat(j)
                        'Attention, j a encore la dernière valeur de j
                        BandesNombreBandes(i).ValeurStat(j) = "0***" & BandesTabloStat(i).ValeurStat(j).ToString
                    End If
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Mean and standard deviation classing: the same copy step, then thresholds at the mean and at
    ''' the mean plus fixed multiples of the population standard deviation, the last column being
    ''' the largest value.
    ''' </summary>
    Private Sub BandesCalculerBornesMoyenne()

        Dim SommeCarre As Double, SommeNumerateur As Double, NumerateurNumVarLue As Double, NumerateurIden As String

        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)
        ReDim BandesTabloStat(NumLignesFichierStat)
        ReDim BandesNombreBandes(NumLignesFichierStat)   'Variable globale reçevant l'affectation à partir de BandesTabloStat

        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim iLue As Long = 0 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim NumC As Long = 0
        Dim iBandeEnCours As Long = 0
        Dim NumVarLue As Long
        Dim Nombre As Double
        Dim Iden As String

        For Each ctrl As Object In Fform1.Panel57.Controls

            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                kNumVar = kNumVar + 1
                If ctrl.checked = True Then
                    iBandeEnCours = iBandeEnCours + 1
                    BandesNomVars(iBandeEnCours) = ctrl.text
                    BandesColors(iBandeEnCours) = ctrl.backcolor
                    'Recherche du numéro de variable dans TabloStat par simple balyage
                    NumVarLue = RangVariablesDansBandes(kNumVar)
                    'Dans TabloStat la variable à chercher est à RangVariableDansBarres(i) Pas à i !!
                    jNumCouleur = jNumCouleur + 1
                    For i As Long = 1 To NumLignesFichierStat

                        ReDim Preserve BandesTabloStat(i).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(i).ValeurStat(BandesNvarGrille)
                        With TabloStat(i)
                            BandesTabloStat(i).Matched = TabloStat(i).Matched
                            BandesTabloStat(i).Iden = TabloStat(i).Iden
                            BandesTabloStat(i).Nom = TabloStat(i).Nom
                            BandesTabloStat(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                            BandesNombreBandes(i).Matched = TabloStat(i).Matched
                            BandesNombreBandes(i).Iden = TabloStat(i).Iden
                            BandesNombreBandes(i).Nom = TabloStat(i).Nom
                            BandesNombreBandes(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                        End With
                    Next
                End If

            End If
        Next

        Dim Moyenne As Double, Ecart As Double, Somme As Double, SommeCarres As Double, Valeur As Double

        'Calculer la moyenne et l'écart type pour chacune des variables. Puis créer des bornes en moyenne+k.sigma
        For nV As Long = 1 To BandesNvarGrille
            Dim Tabli(NumLignesFichierStat) As Double
            Dim nPoly As Long = 0

            For i As Long = 1 To NumLignesFichierStat

                If BandesTabloStat(i).Matched = 1 AndAlso Val(BandesTabloStat(i).ValeurStat(nV)) <> -1.0E+99 Then
                    nPoly = nPoly + 1
                    Tabli(nPoly) = Val(BandesTabloStat(i).ValeurStat(nV))
                End If

            Next

            'Pour chaque variable statistique Tabli(1-nPoly) contient toutes les données affectées à des polygones

            ReDim Preserve Tabli(nPoly)
            'Trier les données du tableau entre son début, 1 et la fin, nPoly.
            Array.Sort(Tabli, 1, CInt(nPoly))
            Dim Moy As Double = 0
            Dim EcarTy As Double = 0
            Dim Vali As Double
            ' Population deviation from the sum of squares: values 2, 4, 4, 4, 5, 5, 7, 9 give
            ' mean 5 and sqrt(232/8 − 25) = 2, so with 3 stripes the bounds are 5, 6, 7.5 and the
            ' largest value 9.
            Try
                For i As Long = 1 To nPoly
                    Vali = Tabli(i)
                    Moy = Moy + Vali
                    EcarTy = EcarTy + (Vali * Vali)
                Next
                Moyenne = Moy / nPoly
                Ecart = Math.Sqrt(EcarTy / nPoly - Moyenne * Moyenne)
            Catch
                ' If anything in the Try throws, mean 1 and deviation 0 are used, which sets every
                ' threshold before the last column to 1.
                Moyenne = 1
                Ecart = 0
            End Try

            Select Case BandesNombreBandesParVariable
                Case 2
                    BandesBornes(nV, 1) = Moyenne 'Pour une moyenne m et un écart type et deux bandes, BandesBornes(nV,2) est à m+0,75.sigma
                    BandesBornes(nV, 2) = Moyenne + Ecart * 0.75

                    NumVarLue = nPoly
                    BandesBornes(nV, 3) = Tabli(NumVarLue)

                Case 3
                    BandesBornes(nV, 1) = Moyenne 'Pour une moyenne m et un écart type, BandesBornes(nV,2) est à m+0,5.sigma et Bornes(nV,3) à m+1,25.sigma
                    BandesBornes(nV, 2) = Moyenne + Ecart * 0.5
                    BandesBornes(nV, 3) = Moyenne + Ecart * 1.25
                    NumVarLue = nPoly
                    BandesBornes(nV, 4) = Tabli(NumVarLue)

                Case 4
                    BandesBornes(nV, 1) = Moyenne 'Pour une moyenne m et un écart type, BandesBornes(nV,2) est à m+0,5.sigma et Bornes(nV,3) à m+1,5.sigma
                    BandesBornes(nV, 2) = Moyenne + Ecart * 0.5
                    BandesBornes(nV, 3) = Moyenne + Ecart * 1.0
                    BandesBornes(nV, 4) = Moyenne + Ecart * 1.5
                    NumVarLue = nPoly
                    BandesBornes(nV, 5) = Tabli(NumVarLue)

                Case 5
                    BandesBornes(nV, 1) = Moyenne 'Pour une moyenne m et un écart type, BandesBornes(nV,2) est à m+0,5.sigma et Bornes(nV,3) à m+2,0 sigma et Bornes(nV,4) à m+2,5 sigma
                    BandesBornes(nV, 2) = Moyenne + Ecart * 0.5
                    BandesBornes(nV, 3) = Moyenne + Ecart * 0.75
                    BandesBornes(nV, 4) = Moyenne + Ecart * 1.0
                    BandesBornes(nV, 5) = Moyenne + Ecart * 1.5
                    NumVarLue = nPoly
                    BandesBornes(nV, 6) = Tabli(NumVarLue)
            End Select

        Next

        'Passage à Moyenne pour le tableau BandesNombreBandes 
        For i As Long = 1 To NumLignesFichierStat
            ' Same descending comparison as the other routines: with the thresholds 5, 6, 7.5
            ' above, a value of 7 gets "2***7" and 4 gets class 0.
            For j As Long = 1 To BandesNvarGrille
                If BandesTabloStat(i).Matched = 0 Then
                    BandesNombreBandes(i).ValeurStat(j) = "0***X"
                Else
                    If Val(BandesTabloStat(i).ValeurStat(j)) = -1.0E+99 Then
                        BandesNombreBandes(i).ValeurStat(j) = "0***X"
                    Else
                        Select Case BandesNombreBandesParVariable
                            Case 2
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 3
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 4
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                            Case 5
                                'Les bornes sont dans les tables en ordre décroissant
                                If Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 5) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "5***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 4) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "4***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 3) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "3***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 2) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "2***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                ElseIf Val(BandesTabloStat(i).ValeurStat(j)) >= BandesBornes(j, 1) Then
                                    BandesNombreBandes(i).ValeurStat(j) = "1***" & BandesTabloStat(i).ValeurStat(j).ToString
                                    Continue For
                                End If
                        End Select

                        'Sauvegarder en 0 pour les statistiques : seule la var 1 compte
                        BandesNombreBandes(i).ValeurStat(0) = BandesNombreBandes(i).ValeurStat(j)
                        'Attention, j a encore la dernière valeur de j
                        BandesNombreBandes(i).ValeurStat(j) = "0***" & BandesTabloStat(i).ValeurStat(j).ToString
                    End If
                End If
            Next j
        Next i
    End Sub

  
    ''' <summary>
    ''' Rank classing: the same copy step, then for each matched row the ticked variables' values
    ''' are replaced by the variable numbers ordered from highest value to lowest, and each class
    ''' string holds that variable number.
    ''' </summary>
    Private Sub BandesCalculerRangs()

        Dim SommeCarre As Double, SommeNumerateur As Double, NumerateurNumVarLue As Double, NumerateurIden As String, SommeMax As Double

        ReDim BandesBornes(BandesNvarGrille, BandesNombreBandesParVariable + 1)
        ReDim BandesNomVars(BandesNvarGrille)
        ReDim BandesColors(BandesNvarGrille)
        ReDim BandesTabloStat(NumLignesFichierStat)
        ReDim BandesNombreBandes(NumLignesFichierStat)   'Variable globale reçevant l'affectation à partir de BandesTabloStat

        nPolygones = FondAI(CalqueCarteSurface).NumUnitesCalqueAI

        Dim iLue As Long = 0 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim NumC As Long = 0
        Dim iBandeEnCours As Long = 0
        Dim NumVarLue As Long
        Dim Nombre As Double
        Dim Iden As String

        For Each ctrl As Object In Fform1.Panel57.Controls

            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                kNumVar = kNumVar + 1
                If ctrl.checked = True Then
                    Dim Nom As String = ctrl.text
                    iBandeEnCours = iBandeEnCours + 1
                    BandesNomVars(iBandeEnCours) = ctrl.text
                    BandesColors(iBandeEnCours) = ctrl.backcolor
                    'Recherche du numéro de variable dans TabloStat par simple balyage
                    NumVarLue = RangVariablesDansBandes(kNumVar)
                    'Dans TabloStat la variable à chercher est à RangVariableDansBarres(i) Pas à i !!
                    jNumCouleur = jNumCouleur + 1

                    For i As Long = 1 To NumLignesFichierStat

                        ReDim Preserve BandesTabloStat(i).ValeurStat(BandesNvarGrille)
                        ReDim Preserve BandesNombreBandes(i).ValeurStat(BandesNvarGrille)
                        With TabloStat(i)
                            BandesTabloStat(i).Matched = TabloStat(i).Matched
                            BandesTabloStat(i).Iden = TabloStat(i).Iden
                            BandesTabloStat(i).Nom = TabloStat(i).Nom
                            BandesTabloStat(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                            BandesNombreBandes(i).Matched = TabloStat(i).Matched
                            BandesNombreBandes(i).Iden = TabloStat(i).Iden
                            BandesNombreBandes(i).Nom = TabloStat(i).Nom
                            BandesNombreBandes(i).ValeurStat(jNumCouleur) = TabloStat(i).ValeurStat(NumVarLue)
                        End With
                    Next
                End If

            End If
        Next

        'Préparer les rangs à partir du tableau des variables statistiques
        Dim ValeursRangs(BandesNvarGrille) As Double
        Dim ValeursRangsDecrois(BandesNvarGrille) As Double
        Dim ValeursRangsEnRangs(BandesNvarGrille) As Double

        ' For var1 = 3, var2 = 8, var3 = 5, positions 0..2 end up holding 8, 5, 3, so ranks 1, 2,
        ' 3 map to variables 2, 3 and 1.
        For i As Long = 1 To NumLignesFichierStat
            If BandesTabloStat(i).Matched = 1 Then
                For V As Long = 1 To BandesNvarGrille
                    ValeursRangs(V) = Val(BandesTabloStat(i).ValeurStat(V))
                    ValeursRangsDecrois(V) = ValeursRangs(V)
                Next
                ' Array.Reverse acts on the whole array including position 0, which moves the
                ' largest value to position 0; the rank loop below therefore reads positions 0 to
                ' N-1.
                Array.Sort(ValeursRangsDecrois, 1, CInt(BandesNvarGrille))
                Array.Reverse(ValeursRangsDecrois)

                For RangeÀAss As Long = 0 To BandesNvarGrille - 1
                    SommeMax = ValeursRangsDecrois(RangeÀAss)
                    For TabCompar As Long = 1 To BandesNvarGrille
                        ' Each rank takes the first variable with an equal value, so tied
                        ' variables all map to the lowest-numbered one of them; a value equal to
                        ' -1E+99 gives -1E+99 instead of a variable number.
                        If SommeMax = ValeursRangs(TabCompar) Then
                            ValeursRangsEnRangs(RangeÀAss + 1) = TabCompar 'Attention, on décale d'un cran vers la droite lors de la lecture du fichier, la 0 est la clef
                            If SommeMax <> -1.0E+99 Then
                                Exit For
                            Else
                                ValeursRangsEnRangs(RangeÀAss + 1) = -1.0E+99
                                Exit For
                            End If
                        End If
                    Next
                Next

                ' From here the slots hold variable numbers by rank, not statistics.
                For V As Long = 1 To BandesNvarGrille
                    BandesTabloStat(i).ValeurStat(V) = ValeursRangsEnRangs(V)
                Next
            End If 'Matched
        Next

        For i As Long = 1 To NumLignesFichierStat
            For j As Long = 1 To BandesNvarGrille
                If BandesTabloStat(i).Matched = 0 Then
                    BandesNombreBandes(i).ValeurStat(j) = "0***X"
                Else
                    If Val(BandesTabloStat(i).ValeurStat(j)) = -1.0E+99 Then
                        BandesNombreBandes(i).ValeurStat(j) = "0***X"
                    Else
                        ' A variable number n becomes "n***", which the rank display reads back
                        ' with Val.
                        If Val(BandesTabloStat(i).ValeurStat(j)) >= 0 Then
                            BandesNombreBandes(i).ValeurStat(j) = Val(BandesTabloStat(i).ValeurStat(j)).ToString & "***"
                        Else
                            'Attention j a la valeur de la dernière variable (V=N) non le j recherché dans cette section
                            BandesNombreBandes(i).ValeurStat(0) = BandesNombreBandes(i).ValeurStat(j)
                            BandesNombreBandes(i).ValeurStat(j) = "0***" & BandesTabloStat(i).ValeurStat(j).ToString
                        End If
                    End If
                End If
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Draws the stripe-mode map: sets up the target (screen bitmap or temporary EMF), fills each
    ''' piece with its variable colour or the background colour, outlines the units, then adds
    ''' frame, layout, legend, transfer to PictureBox32 and, for AI or SVG, conversion and removal
    ''' of the temporary file.
    ''' </summary>
    Public Sub BandesAfficherCarte(ByVal TypeAffichage As String)
        '''Tracer la carte proprement dite, après l'intersection et le calcul des bornes

        Dim NomFichierMetaFile As String = ""
        Dim ILue As Boolean = False 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim t As Long = 0
        Dim v As String
        Dim Nom As String

        Dim ValeurCle(NumLignesFichierStat) As String
        ' One info slot per piece; index 0 is not used.
        BandesInfos = New BandeInfo(nUSBandes) {} 'Stocke l'iden + les valeurs de toutes les US


        Select Case TypeAffichage
            Case "MetaFile"
                NomFichierMetaFile = FichierMetaFile()
            Case "AI"
                NomFichierMetaFile = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "ENREGISTRER_CARTES_SVG"
                NomFichierMetaFile = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "Ecran"
                NomFichierMetaFile = ""
        End Select

        ' Must come before any drawing: it creates CarteBitmap and AffichageCarte and, for a file
        ' target, points AffichageCarte at the metafile.
        BandesDefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierMetaFile)

        ' Background brush for stripes above a unit's class; its colour is replaced by the checked
        ' swatch in GroupBox33.
        Dim Pinceau As Object = New SolidBrush(Color.FromArgb(255, 250, 250, 250))
        ReDim BrushesCouleur(BandesNvarGrille)

        Dim Controle As Object = Fform1.Panel57.Controls

        t = 0
        Dim k As Long = 0
        ' Colours of the ticked boxes in Panel57 order, so TabCouleurs(t) belongs to the t-th
        ' ticked variable, the same order as BandesNomVars.
        For Each Ctrl As Object In Controle
            k = k + 1
            If k / 2 <> Int(k / 2) Then
                If Ctrl.checked = True Then
                    t = t + 1
                    ReDim Preserve TabCouleurs(t)
                    TabCouleurs(t) = Ctrl.backcolor
                End If
            End If
        Next

        For t = 1 To BandesNvarGrille
            ' Each brush is rebuilt from the colour name held in the control's BackColor.
            Dim BrushNomCouleur As New SolidBrush(Color.FromName(TabCouleurs(t).Name))
            BrushesCouleur(t) = BrushNomCouleur
        Next

        For Each Ctrl As Object In Fform1.GroupBox33.Controls
            If Ctrl.checked = True Then Pinceau.Color = Ctrl.backcolor
        Next

        ' ValeurCle is 0..N with only 1..N filled; Array.Sort places the empty entry at 0 and
        ' reorders BandesNombreBandes along with the keys, so a binary-search hit above 0
        ' addresses the matching row.
        For cleAssoc As Long = 1 To NumLignesFichierStat
            ValeurCle(cleAssoc) = BandesNombreBandes(cleAssoc).Iden
        Next
        Array.Sort(ValeurCle, BandesNombreBandes) 'Trier et éliminer les doublons

        Dim iBande As Long, NumVarBande As Long, NumVarLue As Long
        Dim v1, v2 As String
        Dim IdenCherchee As String, NumBandeCherchee As Long, NumVarTableau As Long, Resultat As Long
        Dim TotalValide As Boolean
        'Lire un par un chacun des polygones PileUSBandes().

        For iBande = 1 To nUSBandes
            IdenCherchee = PileUSBandes(iBande).PileUSBandesIden
            NumBandeCherchee = PileUSBandes(iBande).PileUSBandesNumBande
            NumVarTableau = PileUSBandes(iBande).PileUSBandesNumVar
            'On cherche son numéro dans BandesNombreBandes
            Resultat = Array.BinarySearch(ValeurCle, IdenCherchee)
            ' BinarySearch gives a negative result for an iden with no statistics row; such pieces
            ' stay unfilled.
            If Resultat > 0 Then
                'NumVarLue et BandesNombreBandes(Resultat).ValeurStat(NumVarLue) contiennent sous le signe *** des infos à traiter 
                For NumVarLue = 1 To BandesNvarGrille
                    ' Only the piece's own variable is processed, and the loop exits after it.
                    If NumVarLue = NumVarTableau Then
                        BandesInfos(iBande).BandeInfoIden = IdenCherchee
                        BandesInfos(iBande).BandeInfoNomVar = BandesNomVars(NumVarLue)
                        BandesInfos(iBande).BandeInfoNom = BandesNombreBandes(Resultat).Nom
                        v = BandesNombreBandes(Resultat).ValeurStat(NumVarLue)
                        If Len(v) >= 0 Then
                            ' Drops the four characters "n***" to keep the value text: "2***12.5"
                            ' gives "12.5".
                            v = Mid(v, 5) 'Car InverseGrille = 1
                            If v = "" Or v = " " Or v = "X" Then
                                BandesInfos(iBande).BandeInfoValeur = "X"
                            ElseIf IsNumeric(Val(v)) Then
                                BandesInfos(iBande).BandeInfoValeur = Math.Round(Val(v), 2).ToString
                            Else
                                BandesInfos(iBande).BandeInfoValeur = "X"
                            End If
                            If BandesInfos(iBande).BandeInfoValeur = "" Then BandesInfos(iBande).BandeInfoValeur = "X"
                        End If
                        ' The first character of the class string is the number of stripes the
                        ' unit earns for this variable. Stripes numbered above it get the
                        ' background brush, the others the variable's colour. With 4 stripes per
                        ' variable and "2***12.5", stripes 1 and 2 are coloured and stripes 3 and
                        ' 4 stay in the background colour. Class 0 leaves all four in background.
                        ' Each piece takes a brush of its own: Mono's GDI+ fills a region black when
                        ' the brush of the region before fills it again.
                        If Val(Mid(BandesNombreBandes(Resultat).ValeurStat(NumVarLue), 1, 1)) < NumBandeCherchee Then
                            Try
                                AffichageCarte.FillRegion(New SolidBrush(Pinceau.Color), PileUSBandes(iBande).PileUSBandesIntersect)
                            Catch
                            End Try
                        Else
                            Try
                                AffichageCarte.FillRegion(New SolidBrush(BrushesCouleur(NumVarLue).Color), PileUSBandes(iBande).PileUSBandesIntersect)
                            Catch
                            End Try
                        End If
                        Exit For
                    End If
                Next

            End If
        Next

        ' Unit outlines use the checked swatch in GroupBox34 and are drawn after the fills so
        ' borders stay visible.
        Dim PineauLigne As Object = New Pen(Color.FromArgb(255, 250, 250, 250))
        For Each Ctrl As Object In Fform1.GroupBox34.Controls
            If Ctrl.checked = True Then PineauLigne.Color = Ctrl.backcolor
        Next
        ' nPolygones is taken from the path array, which BandesIntersectUS sized to the unit
        ' count.
        nPolygones = UBound(PilePathPolyUS)
        For i As Long = 1 To nPolygones
            AffichageCarte.DrawPath(PineauLigne, PilePathPolyUS(i))
        Next

        ' Frame, layout texts and legend go on the same Graphics after the map content.
        BandesCadreTracer()
        C0_HabillageTracer(TypeAffichage)
        BandesLegende(Pinceau) 'Légende graphique
        TypeCarteEnCours = "Bandes" 'Attention Im n'est pas définie avant
        BandesTransfererGraphicsVersPictureBox(CarteBitmap)

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        Fform1.Button1.Enabled = True
        ' For a file target the Graphics and metafile are closed here so the EMF is complete
        ' before conversion.
        If NomFichierMetaFile <> "" Then
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
        End If
        Dim Larg As Long = CarteBitmap.Width
        Dim Haut As Long = CarteBitmap.Height
        Fform1.Label89.Text = Larg.ToString & " * " & Haut.ToString & " " & RechercheResource("T0255")
        Fform1.Label89.Tag = Larg.ToString & " * " & Haut.ToString
        Fform1.Label89.Show()
        ' A bitmap above this pixel area shows a warning, clears BandesAIouSVG and disables three
        ' menu items.
        If Larg * Haut > 1322500 Then
            Fform1.Label90.Text = RechercheResource("T0793")
            Fform1.Label90.Show()
            BandesAIouSVG = False
        Else
            Fform1.Label90.Hide()
            BandesAIouSVG = True
        End If
        If BandesAIouSVG = True Then
            Fform1.ToolStripMenuItem5.Enabled = True
            Fform1.ToolStripMenuItem15.Enabled = True
            Fform1.ToolStripMenuItem30.Enabled = True
        Else
            Fform1.ToolStripMenuItem5.Enabled = False
            Fform1.ToolStripMenuItem15.Enabled = False
            Fform1.ToolStripMenuItem30.Enabled = False
        End If


        Select Case TypeAffichage
            Case "AI"
                Metafile2AIorSVG("AI", NomFichierMetaFile)
            Case "ENREGISTRER_CARTES_SVG"
                Metafile2AIorSVG("ENREGISTRER_CARTES_SVG", NomFichierMetaFile)
        End Select

        ' The temporary EMF is deleted after conversion; a failed delete is ignored.
        Select Case TypeAffichage
            Case "AI", "ENREGISTRER_CARTES_SVG"
                Try
                    Dim fistats As New FileInfo(NomFichierMetaFile)
                    If fistats.Exists Then fistats.Delete()
                Catch
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Counts ticked check boxes at odd positions of Panel57, returns the count through nVarChecked
    ''' and stores it in BandesNvarGrille, then rebuilds the grid and the module check so LargeursUS
    ''' and the limit label follow the new selection.
    ''' </summary>
    Private Sub NumVarChecked(ByRef nVarChecked As Long)

        'Ajouts du 15/3/2013
        Dim Controle As Object = Fform1.Panel57.Controls
        Dim iLue As Long = 0
        Dim kNumVar As Long = 0

        For Each Ctrl As Object In Controle
            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                If Ctrl.checked = True Then kNumVar = kNumVar + 1
            End If
        Next
        nVarChecked = kNumVar
        BandesNvarGrille = nVarChecked
        BandesGenererGrille() 'Pour le MAJ des bandes minimum et maximum
        BandesVerifierModule()
    End Sub

    ''' <summary>
    ''' Draws the stripe legend right of the map: a title, then for each ticked variable a row of
    ''' stripes of growing width in its colour with the bound values written vertically at each
    ''' edge, then the missing-value swatch and three lines naming the classing mode.
    ''' </summary>
    Private Sub BandesLegende(ByVal PinceauGrisClair As SolidBrush)
        'Tracer la légende d'une carte Bandes
        Dim RectangleBande As Rectangle
        Dim Titre1 As String, Titre2 As String, Titre3 As String

        If YaBandes = True Then
            Dim TailleBiggest As Long = 12
            Dim TailleLarge As Long = 11
            Dim TailleLegende As Long = 9
            Dim FontBiggest As New Font("Arial", TailleBiggest, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim FontLarge As New Font("Arial Narrow", TailleLarge, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim FontLegende As New Font("Arial", TailleLegende, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim PineauNoir As Object = New SolidBrush(Color.Black)
            Dim PineauGrisNoir As Object = New Pen(Color.Black)
            Dim XLecture As Integer = BandesXmaxEcranTousCalques 'Attention la variable globale est mise à jour en cours
            Dim YLecture As Integer = BandesYmaxEcranTousCalques
            Dim X As Double = BandesXmaxEcranTousCalques + 35
            Dim Y As Double = BandesYminEcranTousCalques + 70
            Dim Largeur As Double = XLecture / 100 * 4

            If nModalites > 25 Then
                Dim grru As Double = Largeur / 7
            Else
                Dim grru As Double = Largeur / 5
            End If
            Dim MonTexte As String = RechercheResource("T0303")
            ' The title sits 70 px above the first variable row.
            Dim Decalage As Integer = X - 11
            Dim DecalageH As Integer = Y - 45 - 25
            AffichageCarte.DrawString(MonTexte, FontBiggest, Brushes.Black, Decalage, DecalageH)

            Dim Xa As Integer = X
            Dim Ya As Integer = Y
            Dim NumGrilleVar As Long
            Dim Large As Double
            Dim SensFormatage As New StringFormat
            SensFormatage.FormatFlags = (StringFormatFlags.DirectionVertical)

            ' Each variable takes 92 px of height: 32 to its name line and 60 more to the next
            ' row.
            For NumGrilleVar = 1 To BandesNvarGrille
                Xa = X
                PineauNoir.Color = BrushesCouleur(NumGrilleVar).Color 'Couleur de la palette
                AffichageCarte.DrawLine(Pens.Black, Xa - 3, Ya + 1, Xa - 3, Ya - 3)
                ' The label at the left edge is threshold 1, the lowest one.
                Large = BandesBornes(NumGrilleVar, 1)

                ' Names containing DENSI or DICHT in upper case have their bounds passed through
                ' Math.Exp before display, as BandesAfficherDataClic does for values.
                Dim NumInitialVar As Long = InStr(1, UCase(BandesNomVars(NumGrilleVar)), "DENSI")
                If NumInitialVar = 0 Then NumInitialVar = InStr(1, UCase(BandesNomVars(NumGrilleVar)), "DICHT")
                If NumInitialVar > 0 Then
                    Try
                        Large = Math.Exp(Large)
                    Catch ex As Exception

                    End Try
                End If
                ' One decimal with a comma separator: 12.46 becomes "12,5" and 7 becomes "7,0".
                Large = Math.Round(Large, 1)
                MonTexte = Large.ToString
                MonTexte = Replace(MonTexte, ".", ",")
                If InStr(1, MonTexte, ",") = 0 Then MonTexte = MonTexte & ",0"

                ' Vertical text is lifted 5 px per character so it ends just above the row: a
                ' 4-character label starts 25 px above.
                Select Case Len(MonTexte)
                    Case 1
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 10, SensFormatage)
                    Case 2
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 15, SensFormatage)
                    Case 3
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 20, SensFormatage)
                    Case 4
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 25, SensFormatage)
                    Case 5
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 30, SensFormatage)
                    Case Is > 5
                        AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 11, Ya - 35, SensFormatage)
                End Select

                ' Legend stripe i is LargeurBande·i px wide, so widths grow with the class they
                ' stand for; with width 3 and 3 stripes they are 3, 6 and 9 px, 6 px apart, each
                ' followed by the label of bound i+1.
                For iBande As Long = 1 To BandesNombreBandesParVariable

                    RectangleBande.X = Xa
                    RectangleBande.Y = Ya
                    RectangleBande.Width = LargeurBande * iBande
                    RectangleBande.Height = 30
                    AffichageCarte.FillRectangle(PineauNoir, RectangleBande)
                    Xa = Xa + RectangleBande.Width + 3

                    AffichageCarte.DrawLine(Pens.Black, Xa, Ya + 1, Xa, Ya - 3)
                    Large = BandesBornes(NumGrilleVar, iBande + 1)

                    NumInitialVar = InStr(1, UCase(BandesNomVars(NumGrilleVar)), "DENSI")
                    If NumInitialVar = 0 Then NumInitialVar = InStr(1, UCase(BandesNomVars(NumGrilleVar)), "DICHT")
                    If NumInitialVar > 0 Then
                        Try
                            Large = Math.Exp(Large)
                        Catch

                        End Try
                    End If
                    Large = Math.Round(Large, 1)
                    MonTexte = Large.ToString
                    MonTexte = Replace(MonTexte, ".", ",")
                    If InStr(1, MonTexte, ",") = 0 Then MonTexte = MonTexte & ",0"

                    ' The last label, the largest value, sits 3 px further right than the inner
                    ' ones.
                    If iBande <> BandesNombreBandesParVariable Then
                        Select Case Len(MonTexte)

                            Case 1
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 10, SensFormatage)
                            Case 2
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 15, SensFormatage)
                            Case 3
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 20, SensFormatage)
                            Case 4
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 25, SensFormatage)
                            Case 5
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 30, SensFormatage)
                            Case Is > 5
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 6, Ya - 35, SensFormatage)
                        End Select
                    Else
                        Select Case Len(MonTexte)

                            Case 1
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 10, SensFormatage)
                            Case 2
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 15, SensFormatage)
                            Case 3
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 20, SensFormatage)
                            Case 4
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 25, SensFormatage)
                            Case 5
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 30, SensFormatage)
                            Case Is > 5
                                AffichageCarte.DrawString(MonTexte, FontLegende, Brushes.Black, Xa - 3, Ya - 35, SensFormatage)
                        End Select
                    End If
                    Xa = Xa + 3

                Next iBande
                Ya = Ya + 32
                AffichageCarte.DrawString(BandesNomVars(NumGrilleVar), FontLarge, Brushes.Black, CInt(X), Ya)
                Ya = Ya + 60


            Next NumGrilleVar

            'Symbole = Modalités non renseignées
            Xa = X
            ' Missing-value swatch: a 16 px black square with a 14 px square of the background
            ' colour inside.
            Ya = Ya - 35
            AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)
            RectangleBande.X = Xa
            RectangleBande.Y = Ya
            RectangleBande.Width = 16
            RectangleBande.Height = 16
            AffichageCarte.FillRectangle(Brushes.Black, RectangleBande)
            RectangleBande.X = Xa + 1
            RectangleBande.Y = Ya + 1
            RectangleBande.Width = 14
            RectangleBande.Height = 14
            AffichageCarte.FillRectangle(PinceauGrisClair, RectangleBande)
            Xa = Xa + RectangleBande.Width + 3

            AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)
            AffichageCarte.DrawString(RechercheResource("T0813"), FontLarge, Brushes.Black, CInt(X + 20), Ya + 4)


            ' The three title strings are assigned only for the classing modes and stripe counts
            ' below; rank mode or a count outside 2..5 leaves them unassigned.
            If Fform1.RadioButton74.Checked = True Then
                Select Case BandesNombreBandesParVariable
                    Case 2
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0786")
                        Titre2 = "2 " & RechercheResource("T0801")
                        Titre3 = "[50%ile, 75%, Max]"
                    Case 3
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0786") '"- Valeurs > Médianes "
                        Titre2 = "3 " & RechercheResource("T0801")
                        Titre3 = "[50%ile, 75%, 90%, Max]"
                    Case 4
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0786") '"- Valeurs > Médianes "
                        Titre2 = "4 " & RechercheResource("T0801")
                        Titre3 = "[50%ile, 65%, 80%, 90%, Max]"
                    Case 5
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0786") '"- Valeurs > Médianes "
                        Titre2 = "5 " & RechercheResource("T0801")
                        Titre3 = "[50%ile, 60%, 70%, 80%, 90%, Max]"
                End Select
            End If
            If Fform1.RadioButton73.Checked = True Then
                Select Case BandesNombreBandesParVariable
                    Case 2
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0785")
                        Titre2 = "2 " & RechercheResource("T0801")
                        Titre3 = "[M, M+0,75σ, Max]"
                    Case 3
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0785")
                        Titre2 = "3 " & RechercheResource("T0801")
                        Titre3 = "[M, M+0,5σ, M+1,25σ, Max]"
                    Case 4
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0785")
                        Titre2 = "4 " & RechercheResource("T0801")
                        Titre3 = "[M, M+0,5σ, M+1,0σ, M+1,5σ, Max]"
                    Case 5
                        Titre1 = RechercheResource("T0800") & ">" & RechercheResource("T0785")
                        Titre2 = "5 " & RechercheResource("T0801")
                        Titre3 = "[M, M+0,5σ, M+0,75σ, M+1,0σ, M+1,5σ, Max]"
                End Select
            End If
            If Fform1.RadioButton75.Checked = True Then
                Select Case BandesNombreBandesParVariable
                    Case 2
                        Titre1 = RechercheResource("T0800") & "Jenks"
                        Titre2 = "2 " & RechercheResource("T0801")
                        Titre3 = "2 " & RechercheResource("T0802") & "4 " & RechercheResource("T0803")
                    Case 3
                        Titre1 = RechercheResource("T0800") & "Jenks"
                        Titre2 = "3 " & RechercheResource("T0801")
                        Titre3 = "3 " & RechercheResource("T0802") & "6 " & RechercheResource("T0803")
                    Case 4
                        Titre1 = RechercheResource("T0800") & "Jenks"
                        Titre2 = "4 " & RechercheResource("T0801")
                        Titre3 = "4 " & RechercheResource("T0802") & "8 " & RechercheResource("T0803")
                    Case 5
                        Titre1 = RechercheResource("T0800") & "Jenks"
                        Titre2 = "5 " & RechercheResource("T0801")
                        Titre3 = "5 " & RechercheResource("T0802") & "10 " & RechercheResource("T0803")
                End Select
            End If
            Xa = X
            Ya = Ya + 55
            AffichageCarte.DrawString(Titre1, FontLarge, Brushes.Black, Xa - 11, Ya - 35)
            AffichageCarte.DrawString(Titre2, FontLarge, Brushes.Black, Xa - 11, Ya - 25)
            AffichageCarte.DrawString(Titre3, FontLarge, Brushes.Black, Xa - 11, Ya - 15)

        End If

    End Sub

    ''' <summary>
    ''' Shows the smallest unit width one stripe module needs (stripe width times stripes per
    ''' module) and lists in ListBox10 each unit whose screen width is below it. With width 3, 2
    ''' variables and 4 stripes each, the limit is 24, so a unit 20 px wide is listed.
    ''' </summary>
    Public Sub BandesVerifierModule()

        'S'assurer que la discrétisation spatiale n'est pas trop fine (TailleCellule=0.007 cm sur support AI)
        Dim nLimite As Long, NumVar As Long, nVarChecked As Long

        'Nombre possible de variables (utilisé uniquement pour la discrétisation. Faible en cartes bandes et rangs.
        'Le problème de la limite n'existe pas ici même avec une stat faible. Sauf si le rapport est boiteux ou variables sans intérêt

        Dim nPoly As Long = nPolygones
        ' Sized from nPolygones, which BandesGenererGrille sets together with LargeursUS.
        Dim Iden(nPoly) As String
 

        If Fform1.RadioButton86.Checked = False Then
            nLimite = CLng(Fform1.NumericUpDown18.Value * (BandesNvarGrille * Fform1.NumericUpDown20.Value))
        Else 'BandeRang
            'Partie technique du calcul commune avec la procédure TRACER CARTES BANDES
            If Fform1.RadioButton86.Checked = True Then
                ' TailleModuleRangs = 1+2+…+nRang stripes per module; for example, 3 ranks give 6.
                ' BandesLegendeRangs divides by this value, which BandesIntersectUS sets again
                ' for the drawing.
                Dim nRang As Long = CLng(Fform1.NumericUpDown21.Value)
                TailleModuleRangs = 0
                For i As Long = 1 To nRang
                    TailleModuleRangs = TailleModuleRangs + i
                Next
            End If
            nLimite = CLng(TailleModuleRangs * Fform1.NumericUpDown18.Value)
        End If
        Fform1.Label85.Text = RechercheResource("T0792") & nLimite.ToString

        Fform1.ListBox10.Items.Clear()
        NumVar = 0
        For i As Long = 1 To nPoly
            If nLimite > LargeursUS(i) Then
                NumVar = NumVar + 1
                Iden(NumVar) = LargeurUSIden(i)
                Fform1.ListBox10.Items.Add(Iden(NumVar))
            End If
        Next
        If NumVar > 0 Then
            Fform1.Label86.Text = RechercheResource("T0798") & NumVar.ToString & RechercheResource("T0799")
            Fform1.ListBox10.Show()
        Else
            Fform1.Label86.Text = ""
            Fform1.ListBox10.Hide()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub BandesDefinirEspaceGraphique(ByRef CarteBitmap As Bitmap, ByRef AffichageCarte As Drawing.Graphics, ByRef MetaFichier As Imaging.Metafile, ByVal FichierCarteEnregistree As String)
        Dim ecran As Integer, hauteurEcran As Integer 'ATTENTION !!! Déclaration de sortie de boucle, inemployable avant 

        'Définir l'espace graphique proprement dit de la carte Bandes
        'La variable globale ci-dessous a été calculée lors de la lecture de l'AI ou du calcul des polygones
        If BandesXmaxEcranTousCalques = 0 Then
            ' A zero X maximum selects a size taken from the form, scaled by the zoom value;
            ' otherwise the bitmap is the extent plus margins.
            ecran = CInt(Fform1.Width - Fform1.GroupBox3.Width * 1.03)
            hauteurEcran = Fform1.Height - 10
            'Modifier l'affichage en fonction de la zoom bar. Si Zoom=2 on va vers deux fois plus grand
            ecran = CInt(ecran * Fform1.NumericUpDown19.Value)
            hauteurEcran = CInt(hauteurEcran * Fform1.NumericUpDown19.Value)
        Else
            BandesMinMaxTousCalques()
            ' The 200 px right of the map leave room for the legend, which starts at the X maximum
            ' plus 35.
            ecran = BandesXmaxEcranTousCalques + 200
            hauteurEcran = BandesYmaxEcranTousCalques + 100
        End If

        'Creer l'objet bitmap avec les bonnes dimensions
        CarteBitmap = New Bitmap(ecran, hauteurEcran)
        'Creer un objet graphique à partir du Bitmap
        AffichageCarte = System.Drawing.Graphics.FromImage(CarteBitmap)
        'Calculer les coordonnées ECRAN pour que la mise à l'échelle se fasse correctedment
        AI_CalculCoordEcran()
        'Dimension du fichier DXF1.Image
        Dim hDC As IntPtr = Nothing
        ' The reference device context must be released before the Graphics is used again; both
        ' paths below release it.
        hDC = AffichageCarte.GetHdc
        Try
            'On efface si nécessaire et on crée le fichier metafile
            Dim fistats As New FileInfo(FichierCarteEnregistree)
            ' An existing file of the same name is replaced.
            If fistats.Exists Then fistats.Delete()
            MetaFichier = New System.Drawing.Imaging.Metafile(FichierCarteEnregistree, hDC, Imaging.EmfType.EmfPlusDual)
        Catch
            ' With an empty name FileInfo throws, which is the screen case: the error is swallowed
            ' and MetaFichier is cleared below. For a real file name the error is rethrown after
            ' releasing the device context.
            If FichierCarteEnregistree <> "" Then
                AffichageCarte.ReleaseHdc(hDC)
                Throw
            End If
        End Try

        AffichageCarte.ReleaseHdc(hDC)

        ' From here drawing goes to the metafile, not the bitmap, until the caller disposes both.
        If FichierCarteEnregistree <> "" Then 'Pas besoin lorsqu'on trace directement à l'écran
            AffichageCarte.Dispose()
            AffichageCarte = System.Drawing.Graphics.FromImage(MetaFichier)
        Else
            MetaFichier = Nothing
        End If
        AffichageCarte.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
    End Sub

    ''' <summary>
    ''' Shows the finished bitmap in PictureBox32 under the menu bar and sizes Panel60 to the map
    ''' area; the previous image is disposed unless it is the same object.
    ''' </summary>
    Private Sub BandesTransfererGraphicsVersPictureBox(ByRef CarteBitmap As Bitmap)
        'Transférer l'affichage de la picture box

        Dim EcartH As Integer = Fform1.MenuStrip1.Height
        Dim Origine As New Point
        Origine.X = 0
        Origine.Y = 0
        Fform1.PictureBox3.Hide()

        Fform1.PictureBox32.Top = 0 + EcartH
        Fform1.PictureBox32.Left = 0
        Fform1.PictureBox32.Width = CarteBitmap.Width
        Fform1.PictureBox32.Height = CarteBitmap.Height
        Dim AncienneImage As Image = Fform1.PictureBox32.Image
        Fform1.PictureBox32.Image = CarteBitmap
        If AncienneImage IsNot Nothing AndAlso AncienneImage IsNot CarteBitmap Then AncienneImage.Dispose()
        Fform1.Panel60.Top = 0
        Fform1.Panel60.Left = 0
        Fform1.Panel60.Width = CInt(Fform1.Width - Fform1.GroupBox3.Width * 1.03)
        Fform1.Panel60.Height = Fform1.Height - 60
        ' Scrolling is turned on only when zoomed, and then reset to the top-left corner.
        If Fform1.NumericUpDown19.Value = 1 Then
            Fform1.Panel60.AutoScroll = False
        Else
            Fform1.Panel60.AutoScroll = True
            Fform1.Panel60.AutoScrollPosition = Origine
        End If
        Fform1.Panel60.Show()
        Fform1.PictureBox32.Show()

    End Sub

    ''' <summary>
    ''' Fills ListBox9 with the iden, the name and every statistic variable of the clicked unit,
    ''' appends a tab-separated line to the clipboard and shows Panel49 at the click point. Numbers
    ''' are formatted with two decimals; any exception ends with a beep.
    ''' </summary>
    Private Sub BandesAfficherDataClic(ByVal PointClic As PointF, ByVal IdenClic As String, ByVal NomClic As String, ByVal NomVarCouleur As String)
        'Lors du clic sur une carte bandes (ou Rangs), afficher l'iden, le nom, une valeur statistique.
        'Avant 2014, seule la première valeur statistique était stockée entre ***. Cette fonction disant bien la moyenne/médiane ou le rang 1. Depuis 2014, les données sont stquées entre ***

        Dim NumClic As Long, ValeurStatistique As String, Dixieme As Long, Valeur As Double, CarSeparation As String, MsgToClipBoard As String, ValeurT As String
        Dim TexteAffichageVariables(NumVarStat) As String
        Dim TexteAffichageNomVars(NumVarStat) As String

        Try
            'Boite à outils de début                                                 
            Fform1.ListBox9.Items.Clear()
            Fform1.ListBox9.Items.Add(IdenClic)
            If NomClic <> "" Then Fform1.ListBox9.Items.Add(NomClic)

            ' Linear search of TabloStat by iden; no match hides the panel and stops.
            NumClic = 0
            For iTS As Long = 1 To NumLignesFichierStat
                If TabloStat(iTS).Iden = IdenClic Then
                    NumClic = iTS
                    Exit For
                End If
            Next iTS
            'Abandonner s'il n'y a pas de variable statistique à afficher
            If NumClic <= 0 Then
                Fform1.Panel49.Hide()
                Exit Try
            End If

            Dim ColorName As String = ""
            Dim ILue As Boolean = False
            For LaVar As Long = 1 To NumVarStat
                ColorName = NomVarStatSansType(LaVar)
                TexteAffichageNomVars(LaVar) = ColorName
                ValeurStatistique = TabloStat(NumClic).ValeurStat(LaVar)
                ' Variables recognised by RechercheVariableNom keep their raw text; the others are
                ' formatted as numbers.
                okVariableNom = False
                okVariableNom = RechercheVariableNom(UCase(ColorName))

                If okVariableNom = False Then

                    ' The -1E+99 marker is shown as X.
                    If InStr(1, ValeurStatistique, "-1E+99") > 0 Then
                        ValeurStatistique = "X"
                        GoTo Sanatise
                    End If
                    Valeur = Val(ValeurStatistique)
                    Dixieme = InStr(1, UCase(NomVarStat(LaVar)), "DENSI")
                    If Dixieme = 0 Then Dixieme = InStr(1, UCase(NomVarStat(LaVar)), "DICHT")

                    ' DENSI and DICHT variables are shown through Math.Exp, as in the legend.
                    If Dixieme > 0 Then
                        Try
                            Valeur = Val(ValeurStatistique)
                            Valeur = Math.Exp(Valeur)
                            ValeurStatistique = Valeur.ToString
                        Catch

                        End Try
                    End If

                    ValeurStatistique = Replace(ValeurStatistique, ",", ".")
                    Valeur = Val(ValeurStatistique)
                    Valeur = Math.Round(Valeur, 2)
                    ' Str puts a space before positive numbers: 12.5 becomes " 12.5", the point is
                    ' at position 4 and a length of 5 adds a "0", giving " 12.50". A whole ratio
                    ' value such as 3 becomes " 3.00".
                    ValeurStatistique = Str(Valeur)
                    Dixieme = InStr(1, ValeurStatistique, ".")
                    If Dixieme = 0 Then
                        If TypeStat(LaVar) = "TypeRapport" Then
                            ValeurStatistique = ValeurStatistique & ".00"
                        Else
                            ValeurStatistique = ValeurStatistique
                        End If
                    End If
                    'Len vaut 4 ou 5 avant ajout du point
                    If Len(ValeurStatistique) = Dixieme + 1 Then ValeurStatistique = ValeurStatistique & "0"
                    If Len(ValeurStatistique) = Dixieme + 2 Then ValeurStatistique = ValeurStatistique

                End If

Sanatise:
                TexteAffichageVariables(LaVar) = ValeurStatistique
            Next
            Dim MsgCaption, nSpace As String
            MsgCaption = "Iden"
            If NomClic <> "" Then MsgCaption = MsgCaption & vbTab & RechercheResource("T0602")
            For i As Long = 1 To NumVarStat
                MsgCaption = MsgCaption & vbTab & TexteAffichageNomVars(i)
            Next
            ' When the clipboard holds no text a header line is written first; each click then
            ' appends its row to the clipboard text.
            If Clipboard.ContainsText Then
            Else
                Clipboard.SetText(MsgCaption)
                MsgCaption = ""
            End If
            'Debut de la chaine
            MsgCaption = IdenClic
            If NomClic <> "" Then MsgCaption = MsgCaption & vbTab & NomClic

            'Complément de la chaine Clipboard
            For i As Long = 1 To NumVarStat
                ' Only the first point in each value is turned into a comma for the clipboard.
                nSpace = Replace(TexteAffichageVariables(i), ".", ",", 1, 1)
                MsgCaption = MsgCaption & vbTab & nSpace
            Next

            'Finalisation de la chaine Clipboard
            MsgCaption = Clipboard.GetText & vbCrLf & MsgCaption
            Clipboard.SetText(MsgCaption)

            'AFFICHAGE dans la lisbox, d'abord chercher le nbe max de caractères
            Dim NCaracteres As Long = 0
            ' Column widths: with the longest value 6 characters, NCaracteres becomes 7 and names
            ' get 33 − 7 = 26 characters, cut or right-aligned with leading spaces.
            For i As Long = 1 To NumVarStat
                If Len(TexteAffichageVariables(i)) > NCaracteres Then NCaracteres = Len(TexteAffichageVariables(i))
            Next
            'NCaracteres = la variable la plus longue. 0 en cas d'erreur

            'Eliminer les trop longues et remplacer
            NCaracteres = NCaracteres + 1
            'Si NCaracteres = variable la plus longue, cela veut dire qu'un espace est prévu
            Dim NCaracteresDonnees As Long = 33 - NCaracteres

            For i As Long = 1 To NumVarStat
                ValeurT = TexteAffichageNomVars(i)
                Dixieme = Len(ValeurT)

                Select Case Dixieme
                    Case NCaracteresDonnees
                    Case Is > NCaracteresDonnees
                        ValeurT = Mid(ValeurT, 1, NCaracteresDonnees)
                    Case Is < NCaracteresDonnees
                        For j As Long = 1 To NCaracteresDonnees - Dixieme
                            ValeurT = " " & ValeurT
                        Next
                End Select
                TexteAffichageNomVars(i) = ValeurT
            Next
            'Les valeurs maintenant
            For i As Long = 1 To NumVarStat
                ' Values are right-aligned to NCaracteres − 1 characters when that is below the
                ' name width: a 5-character value gets one leading space when NCaracteres is 7.
                ValeurT = TexteAffichageVariables(i)
                Dixieme = Len(ValeurT)
                'NCaracteres = La plus longue variable plus un espace
                Select Case NCaracteres
                    Case NCaracteresDonnees
                    Case Is > NCaracteresDonnees
                        ValeurT = Mid(ValeurT, 1, NCaracteres)
                    Case Is < NCaracteresDonnees
                        For j As Long = 1 To NCaracteres - Dixieme - 1
                            ValeurT = " " & ValeurT
                        Next
                End Select
                TexteAffichageVariables(i) = ValeurT
            Next

            For i As Long = 1 To NumVarStat
                Fform1.ListBox9.Items.Add(TexteAffichageNomVars(i) & ":" & TexteAffichageVariables(i))
            Next

            Fform1.Panel49.Top = PointClic.Y
            Fform1.Panel49.Left = PointClic.X
            Fform1.Panel49.BringToFront()

            Fform1.ListBox9.Show()
            Fform1.Button86.Show()
            Fform1.Panel49.Show()

            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Beep()
        End Try
    End Sub

    ''' <summary>
    ''' Draws a silver frame from the origin to 210 px right of and 50 px below the map extent, then
    ''' C0_CadreTracer; the extent is refreshed first.
    ''' </summary>
    Private Sub BandesCadreTracer()
        'Trace un cadre autour d'une carte

        Dim PointsCadre(4) As PointF, [STop] As Integer, SBottom As Integer
        Dim b As Object = New Pen(Color.Silver)

        BandesMinMaxTousCalques()
        [STop] = BandesXmaxEcranTousCalques + 210
        SBottom = BandesYmaxEcranTousCalques + 50

        'Quatre angles
        PointsCadre(0).X = 0
        PointsCadre(0).Y = 0
        PointsCadre(1).X = [STop]
        PointsCadre(1).Y = 0
        PointsCadre(2).X = [STop]
        PointsCadre(2).Y = SBottom
        PointsCadre(3).X = 0
        PointsCadre(3).Y = SBottom
        'Retour à l'origine
        PointsCadre(4).X = 0
        PointsCadre(4).Y = 0

        ' Five points, the last equal to the first, close the outline.
        AffichageCarte.DrawPolygon(b, PointsCadre)
        C0_CadreTracer()
    End Sub

    Private Sub BandesIdentiteEcrireTexte()
        'Ecrire le texte sous forme graphique
        Fform1.GroupBox26.BringToFront()

        Dim [STop] As Integer = CInt(BandesXmaxEcranTousCalques)
        Dim SBottom As Integer = CInt(BandesYmaxEcranTousCalques + 50)
        Dim Taille As Long = 10

        Dim PolicePos As New Font("Arial", Taille, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim ClipRectPos As Long
        Dim TailleRectangleTexte As Object
        Dim BrushTexte As Object = New SolidBrush(Color.Black)
        Dim TextePos As String = ""

        'Ecrire la ligne d'inforamtions d'en haut
        TextePos = RechercheResource("T0316") & " * " & DateTime.Now & " * https://cartes.example"
        TailleRectangleTexte = AffichageCarte.MeasureString(TextePos, PolicePos, ClipRectPos)

        Dim YTexteHaut As Integer = SBottom - 15
        Dim XTexteGauche As Integer = 10 'Les textes au milieu bas sont en position hotr -> bas

        AffichageCarte.DrawString(TextePos, PolicePos, BrushTexte, XTexteGauche, YTexteHaut)


        'Ecrire la ligne IDEN
        TextePos = Fform1.TextBox9.Text
        If Len(TextePos) > 0 Then   'Ecriture du texte TextBox9 (Identificateur d'.AI)

            TailleRectangleTexte = AffichageCarte.MeasureString(TextePos, PolicePos, ClipRectPos)
            ' Right alignment: X is the extent's right edge minus the measured text width minus 2
            ' px.
            XTexteGauche = [STop] - TailleRectangleTexte.Width - 2
            YTexteHaut = CInt(YTexteHaut - Taille)
            AffichageCarte.DrawString(TextePos, PolicePos, BrushTexte, XTexteGauche, YTexteHaut)
        End If
        'Ecrire la ligne TITRE
        TextePos = Fform1.TextBox8.Text
        If Len(TextePos) > 0 Then 'Ecriture du texte Titre
            TailleRectangleTexte = AffichageCarte.MeasureString(TextePos, PolicePos, ClipRectPos)
            XTexteGauche = [STop] - TailleRectangleTexte.Width - 2
            YTexteHaut = CInt(YTexteHaut - Taille)
            AffichageCarte.DrawString(TextePos, PolicePos, BrushTexte, XTexteGauche, YTexteHaut)
        End If
        'Ecrire la ligne SOURCE
        TextePos = Fform1.TextBox7.Text
        If Len(TextePos) > 0 Then  'Ecriture du texte TextBox7 (source)

            TailleRectangleTexte = AffichageCarte.MeasureString(TextePos, PolicePos, ClipRectPos)
            XTexteGauche = [STop] - TailleRectangleTexte.Width - 2
            YTexteHaut = CInt(YTexteHaut - Taille)
            AffichageCarte.DrawString(TextePos, PolicePos, BrushTexte, XTexteGauche, YTexteHaut)

        End If


    End Sub

    ''' <summary>
    ''' Each call recomputes the Bandes extent from the general XminEcranTousCalques …
    ''' YmaxEcranTousCalques values and the given point, not from the previous Bandes values.
    ''' </summary>
    Private Sub BandesEcran_MinMaxTousCalques(ByVal ValCoordX As Double, ByVal ValCoordY As Double)
        'Cette fonction s'applique à une seule couche par opposition à TRACER_CARTES_ECRAN.Ecran_MinMaxTousCalques
        'Lors d'un seul calque, mais cette fonction permet de mettre à jour les variables d'espaces globales
        BandesXminEcranTousCalques = Math.Min(XminEcranTousCalques, ValCoordX)
        BandesYminEcranTousCalques = Math.Min(YminEcranTousCalques, ValCoordY)
        BandesXmaxEcranTousCalques = Math.Max(XmaxEcranTousCalques, ValCoordX)
        BandesYmaxEcranTousCalques = Math.Max(YmaxEcranTousCalques, ValCoordY)
    End Sub

    ''' <summary>
    ''' Étendue écran de la carte bandes : chaque sommet du calque surface passe par
    ''' BandesEcran_MinMaxTousCalques.
    ''' </summary>
    Private Sub BandesMinMaxTousCalques()
        ' Every vertex of every surface unit is read from CoordEcran, so the screen coordinates
        ' must be current before this runs.
        With FondAI(CalqueCarteSurface)
            For NumUS As Long = 1 To .NumUnitesCalqueAI
                For k As Long = 1 To .DataCalque(NumUS).NumCoordAI
                    BandesEcran_MinMaxTousCalques(.DataCalque(NumUS).CoordEcran(k).X, .DataCalque(NumUS).CoordEcran(k).Y)
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Counts ticked check boxes at odd positions of Panel57 without touching BandesNvarGrille or
    ''' the grid.
    ''' </summary>
    Public Function CompterVarChecked() As Long
        'Compter les variables cochées dans la Panel57
        Dim Controle As Object = Fform1.Panel57.Controls
        Dim iLue As Long = 0
        Dim kNumVar As Long = 0

        For Each Ctrl As Object In Controle
            iLue = iLue + 1
            If iLue / 2 <> Int(iLue / 2) Then
                If Ctrl.checked = True Then kNumVar = kNumVar + 1
            End If
        Next
        CompterVarChecked = kNumVar
    End Function

    ''' <summary>
    ''' Draws the rank-mode map. Each piece's stripe number within the rank module selects a rank;
    ''' the piece is filled with the colour of the variable holding that rank for its unit, or with
    ''' the background colour when the class string gives 0.
    ''' </summary>
    Public Sub BandesAfficherCarteRangs(ByVal TypeAffichage As String)
        'C'est une évidence, mais cette fonction permet de tracer l'affichage des rangs

        Dim NomFichierMetaFile As String = ""
        Dim ILue As Boolean = False 'Cette variable énumère les variables les unes après les autres dans la Panel57
        Dim jNumCouleur As Long = 0
        Dim kNumVar As Long = 0
        Dim t As Long = 0
        Dim v As String
        Dim v1, v2 As String
        Dim Nom As String
        Dim ValeurCle(NumLignesFichierStat) As String
        BandesInfos = New BandeInfo(nUSBandes) {} 'Stocke l'iden + les valeurs de toutes les US

        Select Case TypeAffichage
            Case "MetaFile"
                NomFichierMetaFile = FichierMetaFile()
            Case "AI"
                NomFichierMetaFile = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "ENREGISTRER_CARTES_SVG"
                NomFichierMetaFile = CheminMesDocumentsRennodex & "TempBandes.emf"
            Case "Ecran"
                NomFichierMetaFile = ""
        End Select

        Dim Pinceau As Object = New SolidBrush(Color.FromArgb(255, 250, 250, 250))
        ReDim BrushesCouleur(BandesNvarGrille)
        BandesDefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierMetaFile)

        Dim Controle As Object = Fform1.Panel57.Controls
        t = 0
        Dim k As Long = 0

        For Each Ctrl As Object In Controle
            k = k + 1
            If k / 2 <> Int(k / 2) Then
                If Ctrl.checked = True Then
                    t = t + 1
                    ReDim Preserve TabCouleurs(t)
                    TabCouleurs(t) = Ctrl.backcolor
                End If
            End If
        Next

        ' Brushes rebuilt from colour names, in ticked order, as in BandesAfficherCarte.
        For t = 1 To BandesNvarGrille
            Dim BrushNomCouleur As New SolidBrush(Color.FromName(TabCouleurs(t).Name))
            BrushesCouleur(t) = BrushNomCouleur
        Next

        For Each Ctrl As Object In Fform1.GroupBox33.Controls
            If Ctrl.checked = True Then Pinceau.Color = Ctrl.backcolor
        Next

        ' Same sorted iden lookup as in BandesAfficherCarte: index 0 holds the empty key after
        ' sorting.
        For cleAssoc As Long = 1 To NumLignesFichierStat
            ValeurCle(cleAssoc) = BandesNombreBandes(cleAssoc).Iden
        Next
        Array.Sort(ValeurCle, BandesNombreBandes) 'Trier et éliminer les doublons

        ' Stripe ranges per rank: rank r covers stripes RangDeTaille(r) to RangDeTailleMax(r).
        ' With 3 ranks, rank 1 covers stripes 1–3, rank 2 stripes 4–5 and rank 3 stripe 6,
        ' matching the module of 6 set in BandesIntersectUS.
        Dim Numrangmax As Long = CLng(Fform1.NumericUpDown21.Value)
        Dim RangDeTaille(Numrangmax) As Long, RangDeTailleMax(Numrangmax) As Long
        RangDeTaille(1) = 1
        RangDeTailleMax(1) = Numrangmax

        'Boucle sur les modules de rangs
        Dim iBande As Long, NumVarBande As Long, NumVarLue As Long
        Dim IdenCherchee As String, NumBandeCherchee As Long, NumVarTableau As Long, Resultat As Long

        'Afficher les bandes de rangs numéoro 1 et suivants
        For i As Long = 2 To Numrangmax
            RangDeTaille(i) = RangDeTaille(i - 1) + Numrangmax - (i - 2)
            RangDeTailleMax(i) = RangDeTailleMax(i - 1) + Numrangmax - (i - 1)
        Next

        Dim TotalValide As Boolean = False
        'Lire un par un chacun des polygones PileUSBandes().
        For iBande = 1 To nUSBandes
            IdenCherchee = PileUSBandes(iBande).PileUSBandesIden
            NumBandeCherchee = PileUSBandes(iBande).PileUSBandesNumBande
            NumVarTableau = PileUSBandes(iBande).PileUSBandesNumVar
            'On cherche son numéro dans BandesNombreBandes
            Resultat = Array.BinarySearch(ValeurCle, IdenCherchee)
            ' Pieces whose iden has no statistics row stay unfilled.
            If Resultat > 0 Then

                ' NumVarLue runs over ranks; the loop stops at the rank whose stripe range holds
                ' this piece.
                For NumVarLue = 1 To BandesNvarGrille ' NumVarLue est plein 1 2 3 et affecte BandesNombreBandes
                    'NumVarLue est au choeur du processus, ici il faudrait la vraie variable rang, pas le lien vers le tableau statistique
                    BandesInfos(iBande).BandeInfoIden = IdenCherchee
                    BandesInfos(iBande).BandeInfoNomVar = BandesNomVars(NumVarLue)
                    BandesInfos(iBande).BandeInfoNom = BandesNombreBandes(Resultat).Nom
                    v1 = BandesNombreBandes(Resultat).ValeurStat(NumVarLue)
                    'Les informations sont maintenant traitées entre trois étoiles
                    If Len(v1) >= 0 Then
                        If v1 = "" Or v1 = " " Or v1 = "X" Then
                            BandesInfos(iBande).BandeInfoValeur = "X"
                        ElseIf IsNumeric(Val(v1)) Then
                            BandesInfos(iBande).BandeInfoValeur = Math.Round(Val(v1), 2).ToString
                        Else
                            BandesInfos(iBande).BandeInfoValeur = "X"
                        End If
                        If BandesInfos(iBande).BandeInfoValeur = "" Then BandesInfos(iBande).BandeInfoValeur = "X"
                    End If
                    ' The whole number before "***" is read, whatever its number of digits. A
                    ' "0" here comes from a "0***" string and means no variable for that rank.
                    v2 = Val(BandesNombreBandes(Resultat).ValeurStat(NumVarLue)).ToString

                    Dim aa As Long = RangDeTaille(NumVarLue)
                    Dim bb As Long = RangDeTailleMax(NumVarLue)
                    If NumBandeCherchee >= aa And NumBandeCherchee <= bb Then
                        Try
                            ' v2 is a numeric string compared with a number, so "0" counts
                            ' as zero through implicit conversion.
                            ' A brush per piece, as in BandesAfficherCarte (Mono's GDI+).
                            If v2 <> 0 Then
                                AffichageCarte.FillRegion(New SolidBrush(BrushesCouleur(Val(v2)).Color), PileUSBandes(iBande).PileUSBandesIntersect)
                            Else
                                AffichageCarte.FillRegion(New SolidBrush(Pinceau.Color), PileUSBandes(iBande).PileUSBandesIntersect)
                                ' Records that at least one piece got the background colour, so
                                ' the legend adds the missing-value swatch.
                                TotalValide = True
                            End If
                        Catch
                        End Try
                        Exit For
                    End If

                Next
            End If
        Next

        ' Outlines are drawn after the fills, as in BandesAfficherCarte.
        Dim PineauLigne As Object = New Pen(Color.FromArgb(255, 250, 250, 250))
        For Each Ctrl As Object In Fform1.GroupBox34.Controls
            If Ctrl.checked = True Then PineauLigne.Color = Ctrl.backcolor
        Next

        nPolygones = UBound(PilePathPolyUS)
        For i As Long = 1 To nPolygones
            AffichageCarte.DrawPath(PineauLigne, PilePathPolyUS(i))
        Next

        BandesCadreTracer()
        C0_HabillageTracer(TypeAffichage)
        BandesLegendeRangs(TotalValide, Pinceau) 'Légende graphique
        TypeCarteEnCours = "Bandes" 'Attention Im n'est pas définie avant
        BandesTransfererGraphicsVersPictureBox(CarteBitmap)

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        Fform1.Button1.Enabled = True

        If NomFichierMetaFile <> "" Then
            AffichageCarte.Dispose()
            MetaFichier.Dispose()
        End If
        Dim Larg As Long = CarteBitmap.Width
        Dim Haut As Long = CarteBitmap.Height
        Fform1.Label89.Text = Larg.ToString & " * " & Haut.ToString & " " & RechercheResource("T0255")
        Fform1.Label89.Show()

        ' Same pixel-area threshold and menu handling as in BandesAfficherCarte.
        If Larg * Haut > 1322500 Then
            Fform1.Label90.Text = RechercheResource("T0793")
            Fform1.Label90.Show()
            BandesAIouSVG = False
        Else
            Fform1.Label90.Hide()
            BandesAIouSVG = True
        End If
        If BandesAIouSVG = True Then
            Fform1.ToolStripMenuItem5.Enabled = True
            Fform1.ToolStripMenuItem15.Enabled = True
            Fform1.ToolStripMenuItem30.Enabled = True
        Else
            Fform1.ToolStripMenuItem5.Enabled = False
            Fform1.ToolStripMenuItem15.Enabled = False
            Fform1.ToolStripMenuItem30.Enabled = False
        End If


        Select Case TypeAffichage
            Case "AI"
                Metafile2AIorSVG("AI", NomFichierMetaFile)
            Case "ENREGISTRER_CARTES_SVG"
                Metafile2AIorSVG("ENREGISTRER_CARTES_SVG", NomFichierMetaFile)
        End Select

        Select Case TypeAffichage
            Case "AI", "ENREGISTRER_CARTES_SVG"
                Try
                    Dim fistats As New FileInfo(NomFichierMetaFile)
                    If fistats.Exists Then fistats.Delete()
                Catch
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Draws the rank legend: a coloured square and name per ticked variable, the missing-value
    ''' swatch only when BandesYaValeurManquante is set, then for each rank the pixels it covers per
    ''' module and its share of the module.
    ''' </summary>
    Private Sub BandesLegendeRangs(ByVal BandesYaValeurManquante As Boolean, ByVal PinceauGrisClair As SolidBrush)
        'Tracer la légende d'une carte Bandes
        Dim RectangleBande As Rectangle

        If YaBandes = True Then
            Dim TailleBiggest As Long = 12
            Dim TailleLarge As Long = 11
            Dim TailleLegende As Long = 9
            Dim TailleTiny As Long = 8
            Dim FontBiggest As New Font("Arial", TailleBiggest, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim FontLarge As New Font("Arial Narrow", TailleLarge, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim FontTiny As New Font("Arial Narrow", TailleTiny, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim FontTinyBold As New Font("Arial Narrow", TailleLegende, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim FontLegende As New Font("Arial", TailleLegende, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim PineauNoir As Object = New SolidBrush(Color.Black)
            Dim PineauGrisNoir As Object = New Pen(Color.Black)
            Dim SensFormatage As New StringFormat
            SensFormatage.FormatFlags = StringFormatFlags.DirectionVertical

            Dim XLecture As Integer = BandesXmaxEcranTousCalques 'Attention la variable globale est mise à jour en cours
            Dim YLecture As Integer = BandesYmaxEcranTousCalques
            Dim X As Double = BandesXmaxEcranTousCalques + 35
            Dim Y As Double = BandesYminEcranTousCalques + 45
            Dim Largeur As Double = XLecture / 100 * 4

            If nModalites > 25 Then
                Dim grru As Double = Largeur / 7
            Else
                Dim grru As Double = Largeur / 5
            End If
            Dim MonTexte As String = RechercheResource("T0303")
            Dim Xa As Integer = X
            Dim Ya As Integer = Y - 45
            AffichageCarte.DrawString(MonTexte, FontBiggest, Brushes.Black, Xa, Ya)

            Xa = X
            Ya = Y - 30
            Dim NumGrilleVar As Long

            ' Variable rows are 20 px apart.
            For NumGrilleVar = 1 To BandesNvarGrille
                Xa = X
                PineauNoir.Color = BrushesCouleur(NumGrilleVar).Color 'Couleur de la palette
                AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)

                RectangleBande.X = Xa
                RectangleBande.Y = Ya
                RectangleBande.Width = 16
                RectangleBande.Height = 16
                AffichageCarte.FillRectangle(PineauNoir, RectangleBande)
                Xa = Xa + RectangleBande.Width + 3

                AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)

                Xa = Xa + 20

                AffichageCarte.DrawString(BandesNomVars(NumGrilleVar), FontLarge, Brushes.Black, CInt(X + 20), Ya + 4)
                Ya = Ya + 20


            Next NumGrilleVar

            If BandesYaValeurManquante = True Then
                'Symbole = Modalités non renseignées
                Xa = X
                AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)
                RectangleBande.X = Xa
                RectangleBande.Y = Ya
                RectangleBande.Width = 16
                RectangleBande.Height = 16
                AffichageCarte.FillRectangle(Brushes.Black, RectangleBande)
                RectangleBande.X = Xa + 1
                RectangleBande.Y = Ya + 1
                RectangleBande.Width = 14
                RectangleBande.Height = 14
                AffichageCarte.FillRectangle(PinceauGrisClair, RectangleBande)
                Xa = Xa + RectangleBande.Width + 3

                AffichageCarte.DrawLine(Pens.White, Xa, Ya + 1, Xa, Ya)
                Xa = Xa + 20

                AffichageCarte.DrawString(RechercheResource("T0812"), FontLarge, Brushes.Black, CInt(X + 20), Ya + 4)
                Ya = Ya + 20
            End If
            MonTexte = RechercheResource("T0800") & RechercheResource("T0814") 'Décomposition par RANGS
            Xa = X
            Ya = Ya + 15
            AffichageCarte.DrawString(MonTexte, FontTinyBold, Brushes.Black, Xa, Ya)
            Ya = Ya + 18

            ' Rank i covers n − i + 1 stripes of the module: with 3 ranks and width 4, rank 1 has
            ' 12 px of a 24 px module (50%), rank 2 has 8 px (33.3%) and rank 3 has 4 px (16.7%).
            ' TailleModuleRangs must match NumericUpDown21, which BandesVerifierModule and
            ' BandesIntersectUS set it from.
            For i As Long = 1 To CLng(Fform1.NumericUpDown21.Value)
                MonTexte = RechercheResource("T0816") & i.ToString
                ' The first and last rank rows carry extra bracketed texts; with a single rank
                ' both are added.
                If i = 1 Then
                    MonTexte = MonTexte & " [" & RechercheResource("T0817") & BandesNvarGrille.ToString & RechercheResource("T0818") & "]:"
                End If
                If i = Fform1.NumericUpDown21.Value Then
                    MonTexte = MonTexte & " [" & RechercheResource("T0819") & BandesNvarGrille.ToString & RechercheResource("T0818") & "]:"
                End If
                AffichageCarte.DrawString(MonTexte, FontTiny, Brushes.Black, Xa, Ya)
                Ya = Ya + 10
                Dim Poly As Long = CLng(Fform1.NumericUpDown21.Value - i + 1)
                Poly = CLng(Poly * Fform1.NumericUpDown18.Value)

                Dim Pourcentage As Double = Poly / CDbl(TailleModuleRangs * Fform1.NumericUpDown18.Value) * 100
                MonTexte = RechercheResource("T0820") & Poly.ToString & RechercheResource("T0821") 'unités dans 
                MonTexte = MonTexte & " [" & Format(Pourcentage, "##.0") & RechercheResource("T0822") & "]"
                AffichageCarte.DrawString(MonTexte, FontTiny, Brushes.Black, Xa, Ya)
                Ya = Ya + 13
            Next
        End If
    End Sub
End Module
