' Drives the map dialogs of the main form. It decides which map-type buttons to show from the
' loaded layers and the selected colour and circle variables, and it builds colour swatch controls
' at runtime whose click handlers redraw the map through DistribuerCartes. It draws circle and
' line previews into PictureBox2 and keeps legend ranks, variable types and colour filters in
' module-level state held elsewhere (FondAI, TabloStat, CarteEnCercles, TypeCarteEnCours). Several
' dialogs block by pumping DoEvents until ControleBoutonPresser becomes non-zero, so something
' handled during that loop has to set it. Colour filtering only works after
' CouleursSelectionEnregistrer has copied the colour column into CopieTabloStat, which the
' checkbox handlers then restore from or blank out.
Imports System.Data.OleDb
Imports System.Data

Imports System.Security.Permissions
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D


Module GESTION_DIALOGUES
    ''' <summary>
    ''' Shows the map-type buttons that fit the current layers and selected variables. It first
    ''' hides them all, then finds which layer types are present, then picks buttons in one of two
    ''' branches depending on the exploration flag. GroupBox4 appears only if at least one branch
    ''' found a usable map type.
    ''' </summary>
    Public Sub AfficherTypesCartes()
        Dim FaireCarte As Boolean = True
        Dim FairePasCarte As Boolean = False
        Dim YaTypeCarte As Boolean
        Dim j As Long
        MasquerIconesTypesCartes()

        Fform1.GroupBox5.Hide()
        System.Windows.Forms.Application.DoEvents()
        ' Zero means no layer of that type. If several layers share a suffix, the loop keeps the
        ' last matching index.
        CalqueCarteSurface = 0
        CalqueCarteCercle = 0
        CalqueCarteLigne = 0


        For j = 1 To NumCalquesAI
            If FondAI(j).MatchData = 1 Then
                ' Suffix test: InStr returns the first ".S", and that position equals Len - 1 only
                ' when it is the final two characters. For "ZONES.S" (length 7) the match is at 6,
                ' so the layer counts. For "X.SUD.S" the first ".S" is at 2, so it does not count.
                ' Only layers with MatchData = 1 are considered.
                If InStr(1, UCase$(FondAI(j).NomCalqueAI), ".S") = Len(FondAI(j).NomCalqueAI) - 1 Then
                    CalqueCarteSurface = j
                End If
                If InStr(1, UCase$(FondAI(j).NomCalqueAI), ".P") = Len(FondAI(j).NomCalqueAI) - 1 Then
                    CalqueCarteCercle = j
                End If
                If InStr(1, UCase$(FondAI(j).NomCalqueAI), ".L") = Len(FondAI(j).NomCalqueAI) - 1 Then
                    CalqueCarteLigne = j
                End If

            End If
        Next
        Dim EtatExplo As Boolean
        EtatExplo = YaExplo

        ' False means normal mode, where each layer type and variable combination can add buttons.
        ' True means exploration mode, which offers a smaller set and can launch the line map
        ' directly.
        Select Case EtatExplo
            Case False
                YaTypeCarte = FairePasCarte
                If CalqueCarteSurface > 0 Then
                    If NumVarSelectCouleur > 0 Then
                        Fform1.Button5.Show()
                        YaTypeCarte = FaireCarte
                    End If
                    If NumVarSelectCouleur > 0 Then
                        ' A ratio-type colour variable on a surface layer also offers Button96,
                        ' except in multiple display.
                        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                            If YaAffichageMultiple = False Then
                                Fform1.Button96.Show()
                            End If
                            YaTypeCarte = FaireCarte
                        End If
                    End If

                    If NumVarSelectCercle > 0 Then
                        Fform1.Button27.Show()
                        Fform1.Button104.Show()
                        YaTypeCarte = FaireCarte
                    End If
                    ' VB And evaluates both sides. The pair test here needs both a colour and a
                    ' circle variable selected.
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button41.Show()
                        Fform1.Button105.Show()
                        YaTypeCarte = FaireCarte
                    End If
                End If
                If CalqueCarteLigne > 0 Then

                    If NumVarSelectCercle > 0 Then
                        Fform1.Button7.Show()
                        YaTypeCarte = FaireCarte
                    End If
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button39.Show()
                        YaTypeCarte = FaireCarte
                    End If
                End If
                If CalqueCarteCercle > 0 Then

                    If NumVarSelectCercle > 0 Then
                        Fform1.Button6.Show()
                        If YaAffichageMultiple = False Then
                            Fform1.Button50.Show()
                        End If
                        YaTypeCarte = FaireCarte
                    End If

                    If NumVarSelectCouleur > 0 Then
                        ' On a point layer, a nominal colour variable explicitly hides Button40
                        ' and does not count as a usable map type, while any other type shows it.
                        If TypeStat(NumVarSelectCouleur) <> "TypeNominal" Then
                            If YaAffichageMultiple = False Then
                                Fform1.Button40.Show()
                            End If

                            YaTypeCarte = FaireCarte
                        Else
                            Fform1.Button40.Hide()
                        End If
                    End If
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button44.Show()
                        YaTypeCarte = FaireCarte
                    End If
                    ' Runs after the show calls above, so with several circle variables selected
                    ' in ListBox4 it overrides them. The single-variable circle buttons are hidden
                    ' and Button45 is offered instead (not in multiple display).
                    If Fform1.ListBox4.SelectedItems.Count > 1 Then
                        Fform1.Button6.Hide()
                        Fform1.Button27.Hide()
                        Fform1.Button38.Hide()
                        Fform1.Button41.Hide()
                        Fform1.Button44.Hide()
                        Fform1.Button50.Hide()
                        Fform1.Button104.Hide()
                        Fform1.Button105.Hide()
                        If YaAffichageMultiple = False Then
                            Fform1.Button45.Show()
                        End If

                        YaTypeCarte = FaireCarte
                    End If

                End If

                ' Button38 needs both a surface and a point layer. The multi-selection hide is
                ' repeated here because Button38 is shown after the earlier hiding block and would
                ' otherwise stay visible.
                If CalqueCarteSurface > 0 And CalqueCarteCercle > 0 Then
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button38.Show()
                        YaTypeCarte = FaireCarte
                        If Fform1.ListBox4.SelectedItems.Count > 1 Then
                            Fform1.Button6.Hide()
                            Fform1.Button27.Hide()
                            Fform1.Button38.Hide()
                            Fform1.Button41.Hide()
                            Fform1.Button44.Hide()
                            Fform1.Button50.Hide()
                            If YaAffichageMultiple = False Then
                                Fform1.Button45.Show()
                            End If
                            YaTypeCarte = FaireCarte
                        End If
                    End If
                End If


            ' YaTypeCarte is not reset in this branch. It starts False as a local Boolean default,
            ' so the GroupBox4 test below still works.
            Case True
                If CalqueCarteSurface > 0 Then
                    If NumVarSelectCouleur > 0 Then
                        Fform1.Button5.Show()
                        YaTypeCarte = FaireCarte
                    End If
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button41.Show()
                        YaTypeCarte = FaireCarte
                    End If
                End If
                If CalqueCarteCercle > 0 Then
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button44.Show()
                        YaTypeCarte = FaireCarte
                        Fform1.GroupBox4.Show()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

                If CalqueCarteLigne > 0 Then
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button39.Show()
                        YaTypeCarte = FaireCarte
                        Fform1.GroupBox4.Show()
                        System.Windows.Forms.Application.DoEvents()
                        ' With a line layer and both variables, the line map is started at once by
                        ' clicking Button39 in code. The DoEvents before it lets GroupBox4 paint
                        ' first.
                        Fform1.Button39.PerformClick()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

                If CalqueCarteSurface > 0 And CalqueCarteCercle > 0 Then
                    If NumVarSelectCouleur > 0 And NumVarSelectCercle > 0 Then
                        Fform1.Button38.Show()
                        YaTypeCarte = FaireCarte
                    End If
                End If
        End Select

        ' GroupBox4 stays hidden when no branch set YaTypeCarte, for example when no variable is
        ' selected and ListBox4 has at most one selection.
        If YaTypeCarte = FaireCarte Then
            If YaTypeCarte = FaireCarte Then
                Fform1.GroupBox4.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides every map-type button that AfficherTypesCartes can show, plus Button78 and Button79.
    ''' This is called first so buttons from a previous selection do not linger.
    ''' </summary>
    Public Sub MasquerIconesTypesCartes()


        Fform1.Button5.Hide()
        Fform1.Button6.Hide()
        Fform1.Button44.Hide()
        Fform1.Button38.Hide()
        Fform1.Button7.Hide()
        Fform1.Button27.Hide()
        Fform1.Button40.Hide()
        Fform1.Button45.Hide()
        Fform1.Button39.Hide()
        Fform1.Button41.Hide()

        Fform1.Button50.Hide()
        Fform1.Button78.Hide()
        Fform1.Button79.Hide()
        Fform1.Button96.Hide()

        Fform1.Button104.Hide()
        Fform1.Button105.Hide()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Every show branch in AfficherTypesCartes except the ListBox4 multi-selection one tests these
    ''' two values for &gt; 0. After this reset those branches add nothing.
    ''' </summary>
    Public Sub InitialiserVariablesCartes()
        NumVarSelectCouleur = 0
        NumVarSelectCercle = 0
    End Sub

    ''' <summary>
    ''' Returns the form to its empty state: hides the map dialogs, shows GroupBox6 and Panel65,
    ''' unchecks options, clears the screen and the class-profile window, and resets the band and
    ''' map-type flags.
    ''' </summary>
    Public Sub DialoguesEffacerTout()
        Fform1.GroupBox38.Enabled = False
        Fform1.Panel65.Show()
        Fform1.ToolStripMenuItem20.Enabled = False
        Fform1.CheckedListBox3.Items.Clear()
        Fform1.GroupBox1.Hide()
        Fform1.GroupBox4.Hide()
        Fform1.GroupBox5.Hide()
        Fform1.GroupBox6.Show()
        Fform1.GroupBox7.Hide()
        Fform1.GroupBox8.Hide()
        Fform1.GroupBox9.Hide()
        Fform1.GroupBox10.Hide()
        Fform1.GroupBox14.Hide()
        Fform1.GroupBox16.Hide()
        Fform1.GroupBox17.Hide()
        Fform1.GroupBox19.Hide()
        Fform1.GroupBox20.Hide()
        Fform1.GroupBox25.Hide()
        Fform1.GroupBox27.Hide()
        Fform1.Panel56.Hide()
        Fform1.Panel7.Hide()
        Fform1.Label5.Hide()
        Fform1.CheckBox5.CheckState = CheckState.Unchecked
        Fform1.CheckBox9.CheckState = CheckState.Unchecked
        Fform1.CheckBox33.CheckState = CheckState.Unchecked
        ' Half the class count, for example Nclas = 6 gives 3.
        NclassesFroides = Nclas / 2
        YaChangeResolutionMaillage = False

        EffacerEcran()
        EffacerFenetreProfilsDesClasses()
        Fform1.GroupBox31.Hide()
        Fform1.Button98.Hide()
        Fform1.Panel57.Controls.Clear()
        Fform1.Panel60.Hide()
        YaBandes = False
        ' An empty map type makes DialogueCercle exit through its Case Else, and
        ' CercleNumUpDownRangValeur_MouseUp updates no legend text.
        TypeCarteEnCours = ""
        BandesAIouSVG = False
        ' Screen coordinates are recomputed only in single-display mode.
        If YaAffichageMultiple = False Then
            AI_CalculCoordEcran()
        End If

        Fform1.GroupBox36.Hide()
    End Sub

    ''' <summary>
    ''' Closes the class-profile window first, then attempts a recursive delete inside a Try whose
    ''' empty Catch swallows any IO error.
    ''' </summary>
    Public Sub EffacerRepertoireProfilsDesClasses()
        EffacerFenetreProfilsDesClasses()
        Dim RepertoireTravail As String
        Try
            If System.IO.Directory.Exists(RepertoireTravail) Then
                ' The True argument makes Directory.Delete remove nested files and folders as
                ' well.
                System.IO.Directory.Delete(RepertoireTravail, True)
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Releases the profile picture and the Dialog1 form. It is called from DialoguesEffacerTout
    ''' and EffacerRepertoireProfilsDesClasses.
    ''' </summary>
    Public Sub EffacerFenetreProfilsDesClasses()
        Try
            ' Each disposal has its own Try, so Dialog1 is disposed even if the image access
            ' throws. Errors are ignored.
            Dialog1.PictureBox1.Image.Dispose()
        Catch
        End Try
        Try
            Dialog1.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected row of ListBox1 (colour list) or ListBox4 (circle list) to a variable
    ''' number through PositionsVarCouleur or PositionsVarCercle. The result stays 0, the Long
    ''' default, when nothing is selected. It also hides GroupBox8 and disables six menu items.
    ''' </summary>
    Public Function NumVarSelectListe(ByVal NumListe As Integer) As Long
        Dim j As Long
        Fform1.GroupBox8.Hide()
        If TypeDiscret = 7 Then 'On peut avoir selectionné un nouveau nuage qui a écrasè le précédent, et changeant de ce fait le nombre de classes dans la boîte d'action; dans ce cas le type de disc doit se remettre qq part ici, en Quantile
            TypeDiscret = 1
            NomDiscret = "[Q6]"
            Nclas = 6
            GererFondBoutonDiscret(TypeDiscret)
        End If

        ' Only list numbers 1 and 4 are handled. Any other value returns 0 and leaves the menus
        ' unchanged.
        Select Case NumListe
            Case 1
                j = Fform1.ListBox1.SelectedIndex

                ' SelectedIndex is -1 with no selection. Skipping the lookup avoids indexing the
                ' position table with -1.
                If j > -1 Then
                    NumVarSelectListe = PositionsVarCouleur(j)
                End If
                Fform1.ToolStripMenuItem4.Enabled = False
                Fform1.ToolStripMenuItem5.Enabled = False
                Fform1.ToolStripMenuItem15.Enabled = False
                Fform1.ToolStripMenuItem30.Enabled = False
                Fform1.ToolStripMenuItem18.Enabled = False
                Fform1.ToolStripMenuItem23.Enabled = False

            Case 4
                j = Fform1.ListBox4.SelectedIndex
                If j > -1 Then
                    NumVarSelectListe = PositionsVarCercle(j)
                End If
                Fform1.ToolStripMenuItem4.Enabled = False
                Fform1.ToolStripMenuItem5.Enabled = False
                Fform1.ToolStripMenuItem15.Enabled = False
                Fform1.ToolStripMenuItem30.Enabled = False
                Fform1.ToolStripMenuItem18.Enabled = False
                Fform1.ToolStripMenuItem23.Enabled = False
        End Select
    End Function

    ''' <summary>
    ''' Resets the circle resize option (CheckBox21, TextBox12, Button43). The centre option is
    ''' reset only when CheckBox22 is not already checked.
    ''' </summary>
    Public Sub InitialiserDialogueCercles()

        Fform1.CheckBox21.Checked = False 'Redimensionnement
        Fform1.TextBox12.Hide()
        ' The Integer 1 is converted to the text "1".
        Fform1.TextBox12.Text = 1
        Fform1.Button43.Hide()
        If Fform1.CheckBox22.CheckState <> CheckState.Checked Then
            Fform1.CheckBox22.Checked = False 'Centre
            Fform1.TextBox13.Hide()
            Fform1.TextBox13.Text = 1
            Fform1.Button46.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Draws a single legend symbol into PictureBox2 for the current map type. Fill colour comes
    ''' from the checked swatch in Panel8, outline from Panel9, and size from NumericUpDown3. Line
    ''' map types are delegated to DialogueLigne, and any non-circle type leaves the preview
    ''' untouched.
    ''' </summary>
    Public Sub DialogueCercle()
        Dim P As New System.Drawing.Drawing2D.GraphicsPath()
        Dim colors(0) As Color
        Dim pthGrBrush As Drawing2D.PathGradientBrush
        Dim c As PointF
        'Afficher le cercle dans le picturebox
        Dim br As New SolidBrush(Color.Red)
        Dim p1 As New Pen(Color.Black)
        Dim cl As New SolidBrush(Color.Black)
        Dim Px As New Pen(Color.White)
        Dim br2 As New SolidBrush(Color.Red)
        Dim cri As New SolidBrush(Color.Blue)

        Select Case TypeCarteEnCours
            Case "Cercles", "Choro+Cercles"

                ' Late-bound access to Checked and BackColor. The first checked swatch wins. If
                ' none is checked, the red brush and black pen defaults remain.
                For Each ctl In Fform1.Panel8.Controls 'Disques
                    If ctl.checked = True Then br.Color = ctl.backcolor : Exit For
                Next

                For Each ctl In Fform1.Panel9.Controls 'Circonférences
                    If ctl.checked = True Then
                        p1.Color = ctl.backcolor
                        Exit For
                    End If
                Next
        End Select


        ' The swatch colours are read before this type check, but they are only used by the circle
        ' branches below.
        Select Case TypeCarteEnCours
            Case "Lignes", "LignesColorees"
                DialogueLigne()
                Exit Sub
            Case "Cercles", "CerclesColores", "Choro+Cercles", "CerclesMultiples"

            Case Else
                Exit Sub
        End Select

        Dim widthPictureBox2 As Integer = Fform1.PictureBox2.Width
        Dim heightPictureBox As Integer = Fform1.PictureBox2.Height


        ' Declared As Object, so the drawing calls below are late-bound. The bitmap matches
        ' PictureBox2's size.
        Dim bmp As Object = New Bitmap(widthPictureBox2, heightPictureBox)
        Dim Bmp_Graph As Object = Graphics.FromImage(bmp)
        Bmp_Graph.Clear(Color.Silver)
        Dim widthCircle As Integer = (Fform1.NumericUpDown3.Value)
        ' The bounding box starts at 40 - w and is 2w wide, so the circle is centred on (40, 40)
        ' at any size. For example w = 15 gives a box from 25 to 55.
        Dim testCentreX As Integer = 40 - widthCircle 'Diamètre extérieur cercle
        Select Case TypeCarteEnCours
            Case "Cercles", "Choro+Cercles"
                ' RadioButton52 selects a gradient fill: a PathGradientBrush on the circle path,
                ' white at the centre and fading to the edge colour.
                If Fform1.RadioButton52.Checked = True Then
                    P.Reset()
                    P.AddEllipse(testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                    pthGrBrush = New System.Drawing.Drawing2D.PathGradientBrush(P)
                    c.X = testCentreX + widthCircle : c.Y = testCentreX + widthCircle : pthGrBrush.CenterPoint = c : pthGrBrush.CenterColor = Color.White
                    ' Modes 2 and 3 use a blue edge and a white outline. Any other mode uses the
                    ' chosen disc colour and outline colour.
                    Select Case Negatif_Positif_Cercles 'true, 2, 3
                        Case 2, 3
                            colors(0) = Color.Blue
                        Case Else
                            colors(0) = br.Color
                    End Select
                    pthGrBrush.SurroundColors = colors
                    Bmp_Graph.FillEllipse(pthGrBrush, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                    pthGrBrush.Dispose()
                    Select Case Negatif_Positif_Cercles
                        Case 2, 3
                            p1.Color = Color.White
                    End Select
                    Bmp_Graph.drawEllipse(p1, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                Else
                    ' Flat fill: mode 1 fills with the chosen disc colour, and modes 2 and 3 fill
                    ' blue with a white outline. Any other mode draws the outline only.
                    Select Case Negatif_Positif_Cercles
                        Case 1
                            Bmp_Graph.FillEllipse(br, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                        Case 2, 3
                            p1.Color = Color.White
                            Bmp_Graph.FillEllipse(cri, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                    End Select
                    Bmp_Graph.drawEllipse(p1, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                End If
            ' Only CerclesColores and CerclesMultiples reach here. They always preview as a black
            ' disc with a white outline, ignoring the swatches.
            Case Else
                Bmp_Graph.FillEllipse(cl, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
                Bmp_Graph.drawEllipse(Px, testCentreX, testCentreX, widthCircle * 2, widthCircle * 2) ' top, left , largeur, hauteur)
        End Select
        ' The new bitmap is assigned before the old one is disposed, so the control never holds a
        ' disposed image.
        Dim AncienneImage As Image = Fform1.PictureBox2.Image
        Fform1.PictureBox2.Image = bmp
        If AncienneImage IsNot Nothing Then AncienneImage.Dispose()
        Fform1.PictureBox2.Show()
        System.Windows.Forms.Application.DoEvents()
        ' The Graphics and drawing objects are disposed; the bitmap stays in use as PictureBox2's image.
        Bmp_Graph.dispose()
        P.Dispose() : br.Dispose() : p1.Dispose() : cl.Dispose() : Px.Dispose() : br2.Dispose() : cri.Dispose()
    End Sub

    ''' <summary>
    ''' Stores the clicked checkbox's text, a layer name, so HabillageChekBoxCalquesAction can find
    ''' that checkbox again in Panel4.
    ''' </summary>
    Public Sub HabillageCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Remplir le picturebox[7] avec une bmp
        NomCalqueHabillageClic = sender.text
        HabillageChekBoxCalquesAction()
    End Sub

    ''' <summary>
    ''' Rebuilds Panel4 with one checkbox per layer whose name ends in ".L" or ".S", whatever its
    ''' MatchData. The checkboxes are stacked 17 px apart and each is wired to
    ''' HabillageCheckBox_CheckedChanged.
    ''' </summary>
    Public Sub HabillageListerCalques()

        Dim i As Long
        Fform1.Panel4.Controls.Clear() 'Effacer tous les boutons
        Fform1.Panel4.AutoScroll = False
        i = 0
        Dim ctl As CheckBox
        Dim nomcalque As String
        For j = 1 To NumCalquesAI
            ' Same last-two-characters suffix test as in AfficherTypesCartes.
            If InStr(1, UCase$(FondAI(j).NomCalqueAI), ".L") = Len(FondAI(j).NomCalqueAI) - 1 Or InStr(1, UCase$(FondAI(j).NomCalqueAI), ".S") = Len(FondAI(j).NomCalqueAI) - 1 Then 'Algo sauve avec .L et .S
                nomcalque = FondAI(j).NomCalqueAI
                i = i + 1
                ctl = New CheckBox
                Fform1.Panel4.Controls.Add(ctl)
                AddHandler ctl.CheckedChanged, AddressOf HabillageCheckBox_CheckedChanged
                ctl.Text = nomcalque
                ctl.Height = 16
                ctl.Width = 300
                ctl.Top = (i - 1) * 17
            End If
        Next
        ' The choice depends on NumCalquesAI, the count of all layers, not of listed ones. The
        ' narrower 215 px width goes with AutoScroll on.
        If NumCalquesAI > 2 Then
            For Each ctl In Fform1.Panel4.Controls
                ctl.Width = 215
            Next

            Fform1.Panel4.AutoScroll = True
        Else

            For Each ctl In Fform1.Panel4.Controls
                ctl.Width = 222
            Next

            Fform1.Panel4.AutoScroll = False
        End If


    End Sub

    ''' <summary>
    ''' Builds the 16 outline-colour swatches in Panel5, 15 px apart, with none checked.
    ''' HabillageRechercherRadioBoutonBackColor therefore returns White until one is clicked.
    ''' </summary>
    Public Sub HabillageAfficherCouleursContours()
        ' Disposing a control removes it from its parent, so this loop empties the panel. The
        ' Clear after it then has nothing left to remove.
        Do While Fform1.Panel5.Controls.Count > 0
            Fform1.Panel5.Controls(0).Dispose()
        Loop
        Fform1.Panel5.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton

        For i = 1 To 16
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 15
            ctl.Top = 0
            ctl.Left = (i - 1) * 15
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
            End Select

            AddHandler ctl.Click, AddressOf HabillageRadioBoutonCouleur_Click
            Fform1.Panel5.Controls.Add(ctl)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds both habillage palettes, then finds the Panel4 checkbox named in
    ''' NomCalqueHabillageClic. A newly checked layer shows the GroupBox15 overlay and Panel13,
    ''' locks Panel4 and returns without redrawing, waiting for a colour click. An unchecked layer
    ''' has its colours reset and then falls through to the redraw.
    ''' </summary>
    Public Sub HabillageChekBoxCalquesAction()
        HabillageAfficherCouleursContours()
        HabillageAfficherCouleursFond()
        Dim i As Integer
        Dim ctl
        i = 0
        For Each ctl In Fform1.Panel4.Controls
            i = i + 1
            If ctl.text = NomCalqueHabillageClic Then

                If ctl.checkstate = CheckState.Checked Then
                    ctl.refresh() 'nécessaire
                    DialoguesMasquerTout()
                    Fform1.Panel13.Show() 'Panel enrobant les boutons action/info/effacer
                    Fform1.Panel4.Enabled = False

                    Exit Sub
                Else

                    ctl.Backcolor = Color.White 'efface le fond bleu du bouton décocché
                    ctl.Forecolor = Color.Black
                    Fform1.Panel13.Hide()
                End If


            End If
        Next
        ' The redraw is skipped while a macro runs.
        If YaMacroEnCours = False Then
            DistribuerCartes("Ecran", 3)
        End If

    End Sub
    ''' <summary>
    ''' Puts the chosen outline colour on the checked layer checkbox named in
    ''' NomCalqueHabillageClic, as its BackColor. White text is used on black for contrast. It then
    ''' redraws and re-enables Panel4, which HabillageChekBoxCalquesAction disabled.
    ''' </summary>
    Public Sub HabillageRadioBoutonCouleur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Fform1.GroupBox15.Hide() 'Thèmes couleurs est un hasard le masquer ici
        Fform1.Panel13.Hide() 'Le masquer pendant que l'on clique
        System.Windows.Forms.Application.DoEvents()
        For Each ctl In Fform1.Panel4.Controls
            If ctl.checked = True Then
                If ctl.text = NomCalqueHabillageClic Then
                    ctl.BackColor = HabillageRechercherRadioBoutonBackColor()
                    If ctl.BackColor = Color.Black Then
                        ctl.forecolor = Color.White
                    Else
                        ctl.forecolor = Color.Black
                    End If

                End If
            End If
        Next
        DistribuerCartes("Ecran", 3)
        Fform1.Panel4.Enabled = True
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Returns the first checked swatch in Panel5, or White when none is checked.
    ''' </summary>
    Public Function HabillageRechercherRadioBoutonBackColor() As Color
        For Each ctl In Fform1.Panel5.Controls
            If ctl.checked = True Then
                Return ctl.BackColor
            End If
        Next
        Return Color.White
    End Function



    ''' <summary>
    ''' Fills ListView1 with one row per statistical variable: the type label looked up with
    ''' RechercheResource, the name without its type marker, and a background colour per type.
    ''' During a macro it clicks Button2 and returns. Otherwise it shows GroupBox13 and blocks until
    ''' ControleBoutonPresser becomes non-zero.
    ''' </summary>
    Public Sub TypesVariablesAfficher()
        Fform1.GroupBox13.Hide()
        Fform1.ListView1.Items.Clear()
        Dim i As Integer
        Dim StockLabelCaracAvecType, NomCaracAvecType As String
        StockLabelCaracAvecType = ""
        For i = 1 To NumVarStat
            ' Rows are addressed as Items(i - 1). That requires every variable from 1 to
            ' NumVarStat to hold one of these three type strings, so that row positions match
            ' variable numbers. TypesVariablesValider relies on the same order.
            Select Case TypeStat(i)
                Case "TypeNominal"
                    StockLabelCaracAvecType = RechercheResource("T1078")
                    Fform1.ListView1.Items.Add(StockLabelCaracAvecType) 'réinjecter le texte du label associé au type de la var
                    Fform1.ListView1.Items(i - 1).SubItems.Add(NomVarStatSansType(i))
                    Fform1.ListView1.Items(i - 1).BackColor = Color.Pink
                Case "TypeRapport"
                    StockLabelCaracAvecType = RechercheResource("T1077")
                    Fform1.ListView1.Items.Add(StockLabelCaracAvecType) 'réinjecter le texte du label associé au type de la var
                    Fform1.ListView1.Items(i - 1).SubItems.Add(NomVarStatSansType(i))
                    Fform1.ListView1.Items(i - 1).BackColor = Color.SkyBlue
                Case "TypeQuantité"
                    StockLabelCaracAvecType = RechercheResource("T1076")
                    Fform1.ListView1.Items.Add(StockLabelCaracAvecType) 'réinjecter le texte du label associé au type de la var
                    Fform1.ListView1.Items(i - 1).SubItems.Add(NomVarStatSansType(i))
                    Fform1.ListView1.Items(i - 1).BackColor = Color.LawnGreen
            End Select
        Next
        If YaMacroEnCours = True Then
            Fform1.GroupBox13.Show()
            Fform1.Button2.PerformClick() 'Sortie automatique de la macro
            Exit Sub
        End If
        Fform1.GroupBox13.BringToFront()
        Fform1.GroupBox13.Show()

        ControleBoutonPresser = 0
        ' Modal wait: DoEvents keeps the form responsive, and the loop ends only when a handler
        ' sets ControleBoutonPresser. The dialog is then hidden, the menus restored and the screen
        ' cleared.
        Do While ControleBoutonPresser = 0
            System.Windows.Forms.Application.DoEvents()
        Loop
        Fform1.GroupBox13.Hide()
        Fform1.GroupBox15.Hide()
        MenusForm1Afficher()
        EffacerEcran()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads the type label back from each ListView1 row, sets TypeStat to match, and rewrites the
    ''' variable name with the matching type marker. StatTyperVariable then runs once, after all
    ''' rows.
    ''' </summary>
    Public Sub TypesVariablesValider()
        Dim NomVar As String
        Dim j As Long
        Dim StockLabelCaracAvecType_X, StockLabelQuant, StockLabelRapport, StockLabelQual As String
        StockLabelQuant = RechercheResource("T1076") 'Quantité
        StockLabelRapport = RechercheResource("T1077") 'Rapport
        StockLabelCaracAvecType_X = RechercheResource("T1078") 'Qualitatif

        Dim i As Integer

        For i = 1 To NumVarStat
            ' A row whose text matches none of the three labels leaves that variable's type and
            ' name unchanged.
            Select Case Fform1.ListView1.Items(i - 1).Text

                Case StockLabelCaracAvecType_X
                    TypeStat(i) = "TypeNominal"
                    NomVar = NomVarStat(i)
                    ' Existing markers are searched in the order "_N_", "_Q_", "_R_", and the name
                    ' is cut before the first one found. For example "POP_Q_" becomes "POP" and
                    ' then "POP_N_". A name with no marker, such as "POP", simply gains the
                    ' suffix. Anything after the marker is dropped.
                    j = InStr(1, NomVar, "_N_")
                    If j = 0 Then
                        j = InStr(1, NomVar, "_Q_")

                    End If
                    If j = 0 Then
                        j = InStr(1, NomVar, "_R_")

                    End If
                    If j > 0 Then
                        NomVar = Mid$(NomVar, 1, j - 1)
                    End If
                    NomVar = NomVar & "_N_"
                    NomVarStat(i) = NomVar
                Case StockLabelQuant
                    TypeStat(i) = "TypeQuantité"
                    NomVar = NomVarStat(i)
                    j = InStr(1, NomVar, "_N_")
                    If j = 0 Then
                        j = InStr(1, NomVar, "_Q_")

                    End If
                    If j = 0 Then
                        j = InStr(1, NomVar, "_R_")

                    End If
                    If j > 0 Then
                        NomVar = Mid$(NomVar, 1, j - 1)
                    End If
                    NomVar = NomVar & "_Q_"
                    NomVarStat(i) = NomVar
                Case StockLabelRapport
                    TypeStat(i) = "TypeRapport"
                    NomVar = NomVarStat(i)
                    j = InStr(1, NomVar, "_N_")
                    If j = 0 Then
                        j = InStr(1, NomVar, "_Q_")

                    End If
                    If j = 0 Then
                        j = InStr(1, NomVar, "_R_")

                    End If
                    If j > 0 Then
                        NomVar = Mid$(NomVar, 1, j - 1)
                    End If
                    NomVar = NomVar & "_R_"
                    NomVarStat(i) = NomVar
            End Select

        Next
        StatTyperVariable()
        Fform1.GroupBox13.Hide()
    End Sub


    ''' <summary>
    ''' Places GroupBox15 from Button1's position, as wide as GroupBox3 and reaching 55 px past
    ''' GroupBox6's top. Label83, showing the T0780 text, sits 20 px above the box height.
    ''' HabillageChekBoxCalquesAction shows this while it waits for a colour choice.
    ''' </summary>
    Public Sub DialoguesMasquerTout()
        Fform1.GroupBox15.Top = Fform1.Button1.Top
        Fform1.GroupBox15.Left = Fform1.Button1.Left
        Fform1.GroupBox15.Width = Fform1.GroupBox3.Width
        Fform1.GroupBox15.Height = Fform1.GroupBox6.Top + 55
        Fform1.Label83.Top = (Fform1.GroupBox15.Height - 20)
        Fform1.Label83.Width = Fform1.GroupBox15.Width
        Fform1.Label83.Left = Fform1.GroupBox15.Left - 15
        Fform1.Label83.Text = RechercheResource("T0780") 'Pour ce type de carte vous pouvez : 
        Fform1.Label83.Show()
        Fform1.GroupBox15.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Variant that covers exactly GroupBox3's top, width and height and hides Label83.
    ''' </summary>
    Public Sub DialoguesMasquerTout_2()
        Fform1.GroupBox15.Top = Fform1.GroupBox3.Top
        Fform1.GroupBox15.Left = Fform1.Button1.Left
        Fform1.GroupBox15.Width = Fform1.GroupBox3.Width
        Fform1.GroupBox15.Height = Fform1.GroupBox3.Height
        Fform1.Label83.Hide()
        Fform1.GroupBox15.Show()
        System.Windows.Forms.Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Builds six legend rows, each added as CheckBox, NumericUpDown, Label in that order. Row r
    ''' therefore occupies Panel7.Controls indices 3r, 3r+1 and 3r+2, and the NumericUpDown is named
    ''' with its own index (1, 4, … 16). The rank handlers rely on this layout. Rows are 22 px
    ''' apart.
    ''' </summary>
    Public Sub InitialiserLegendeCercleAffichageValeurs() 'Remplir le panel avec les textesboxes de légende; cela permet de ne les créer qu'une seule fois, contrairement à le script datagridview.
        If Fform1.Panel7.Controls.Count > 0 Then Exit Sub
        Dim i As Long
        Dim myfont As New System.Drawing.Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
        For i = 0 To 5
            Dim ctl As CheckBox
            ctl = New CheckBox
            Fform1.Panel7.Controls.Add(ctl)
            ' CercleCheckBoxValeur_CheckedChanged identifies the row from TabIndex 0, 3, … 15,
            ' which matches each checkbox's position in this add order.
            AddHandler ctl.CheckedChanged, AddressOf CercleCheckBoxValeur_CheckedChanged
            ctl.Height = 15
            ctl.Width = 70

            ctl.Top = (((i) * 22) + 3)
            ctl.TextAlign = ContentAlignment.MiddleRight
            ctl.Font = myfont
            Dim ctl2 As NumericUpDown
            ctl2 = New NumericUpDown
            Fform1.Panel7.Controls.Add(ctl2)
            AddHandler ctl2.MouseUp, AddressOf CercleNumUpDownRangValeur_MouseUp 'Toujours placer AVant les lignes successives de propriétés
            AddHandler ctl2.KeyPress, AddressOf CercleNumUpDownRangValeur_Keydown 'Toujours placer AVant les lignes successives de propriétés
            ctl2.Left = 72
            ctl2.Width = 50

            ctl2.Top = (i) * 22
            ctl2.Name = CStr(i * 3 + 1)
            ctl2.ReadOnly = False
            Dim ctl3 As Label
            ctl3 = New Label
            Fform1.Panel7.Controls.Add(ctl3)

            ctl3.Left = 125
            ctl3.Height = 15
            ctl3.Width = 108
            ctl3.Top = (((i) * 22) + 3)
            ctl3.TextAlign = ContentAlignment.MiddleLeft
            ctl3.Font = myfont
        Next

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Records whether legend row k is ticked, for the current percentile set, in
    ''' CheckCerclesLegende(k, Centile), then redraws. For example, the third row (TabIndex 6) with
    ''' RadioButton45 checked in multiple display writes CheckCerclesLegende(3, 3).
    ''' </summary>
    Public Sub CercleCheckBoxValeur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TabIndex, k, IndexPourcentage, Centile As Integer
        TabIndex = sender.TabIndex
        Select Case TabIndex
            Case 0 : k = 1 : 'Maximum
            Case 3 : k = 2 : 'Group10
            Case 6 : k = 3 : 'Group100
            Case 9 : k = 4 : 'Group1000
            Case 12 : k = 5 : 'Group1000
            Case 15 : k = 6 : 'Group1000

        End Select
        Centile = 1 'Médiane par défaut
        ' The percentile column is 1 in single display. In multiple display the checked radio
        ' button among 44–47 gives 2 to 5, and a later test wins if several were checked.
        If YaAffichageMultiple = True Then
            If Fform1.RadioButton44.Checked = True Then
                Centile = 2 ' 20 % 
            End If
            If Fform1.RadioButton45.Checked = True Then
                Centile = 3 ' Quartiles
            End If
            If Fform1.RadioButton46.Checked = True Then
                Centile = 4 ' cinq
            End If
            If Fform1.RadioButton47.Checked = True Then
                Centile = 5 ' Décile
            End If
        End If


        If sender.checked = True Then
            CheckCerclesLegende(k, Centile) = 1
        Else
            CheckCerclesLegende(k, Centile) = 0
        End If
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Applies a rank typed or spun in a legend NumericUpDown. It stores the value, keeps ranks
    ''' strictly decreasing down the rows, and fills the row's checkbox text (index j - 1) and label
    ''' (index j + 1) from the ranked circle or line. It also copies size, signed value, position
    ''' and name into LegendeCarteCercle(rank). Other map types only trigger the redraw.
    ''' </summary>
    Public Sub CercleNumUpDownRangValeur_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim ctl, ctl2 As Object
        Dim RangExact As Long
        Dim j, rank, IndexPourcentage, Centile As Integer
        Dim jVoisin, jTexte As Integer
        Dim RangVoisin As Long
        Dim RangFinal As String
        Dim YaZero As Boolean
        ' The control's Name holds its own index in Panel7, so "4" gives j = 4 and row 1.
        j = Val(sender.name)
        ctl2 = Fform1.Panel7.Controls.Item(j)
        ctl2.Select(0, ctl2.Text.Length)
        RangExact = Val(ctl2.text) 'Mettre toute la sélection et remplacer par la touche.
        Select Case j
            Case 1 : rank = 0 : IndexPourcentage = 1
            Case 4 : rank = 1 : IndexPourcentage = 2
            Case 7 : rank = 2 : IndexPourcentage = 3
            Case 10 : rank = 3 : IndexPourcentage = 4
            Case 13 : rank = 4 : IndexPourcentage = 5
            Case 16 : rank = 5 : IndexPourcentage = 6

        End Select
        Centile = 1 'Médiane par défaut
        If YaAffichageMultiple = True Then
            If Fform1.RadioButton44.Checked = True Then
                Centile = 2 ' 20 % 
            End If
            If Fform1.RadioButton45.Checked = True Then
                Centile = 3 ' Quartiles
            End If
            If Fform1.RadioButton46.Checked = True Then
                Centile = 4 ' cinq
            End If
            If Fform1.RadioButton47.Checked = True Then
                Centile = 5 ' Décile
            End If
        End If
        ' The box's new value is first stored in the table for later calls, so when the table
        ' holds a rank for this row and percentile (anything but -1), the rank read back is the
        ' one just entered.
        CheckValeursCerclesLegende(IndexPourcentage, Centile) = Val(ctl2.text) 'Stocker la nouvelle valeur dans le tableau des valeurs des cercles de légende ; ce dernier sera utilisé par defaut lors des chargements ultérieurs. Son emploi par défaut sera indiqué par un -1 en colonne 1 dans le tableau.
        If CheckValeursCerclesLegende(IndexPourcentage, Centile) <> -1 Then
            RangExact = CheckValeursCerclesLegende(IndexPourcentage, Centile)
        End If
        ' The row above (j - 3) must hold a larger rank. For example, if it shows 10 and 12 is
        ' entered, the box becomes 9. Assigning outside the NumericUpDown's Minimum and Maximum
        ' throws, and the empty Catch then leaves both the box and RangExact unchanged.
        jVoisin = j - 3
        If jVoisin >= 1 Then
            ctl = Fform1.Panel7.Controls.Item(jVoisin)
            RangVoisin = Val(ctl.text)
            If RangExact >= RangVoisin Then
                Try
                    ctl2.value = RangVoisin - 1
                    RangExact = RangVoisin - 1
                Catch
                End Try
            End If
        End If
        jVoisin = j + 3
        ' The row below is checked only if it is visible. Its rank must be smaller: if it shows 5
        ' and 4 is entered, the box becomes 6.
        If jVoisin <= 16 Then
            ctl = Fform1.Panel7.Controls.Item(jVoisin)
            If ctl.visible = True Then
                RangVoisin = Val(ctl.text)
                If RangExact <= RangVoisin Then
                    Try
                        ctl2.value = RangVoisin + 1
                        RangExact = RangVoisin + 1
                    Catch
                    End Try
                End If
            End If
        End If
        jTexte = j - 1
        ctl2 = Fform1.Panel7.Controls.Item(jTexte)
        Select Case TypeCarteEnCours
            ' The rank indexes CarteEnCercles directly. The checkbox shows the absolute value, and
            ' the label shows the identifier, with ":" and the name appended when a name exists.
            Case "Cercles", "CerclesColores" : ctl2.text = CarteEnCercles(RangExact).ValeurStatCercleAbs 'ou Val en cas de pb
                RangFinal = CarteEnCercles(RangExact).IdenCercle
                If CarteEnCercles(RangExact).NomCercle <> "" Then RangFinal = RangFinal & ":" & CarteEnCercles(RangExact).NomCercle
                jTexte = j + 1
                ctl2 = Fform1.Panel7.Controls.Item(jTexte)
                ctl2.text = RangFinal
                LegendeCarteCercle(rank).RayonCercleAI = CarteEnCercles(RangExact).RayonCercleAI
                LegendeCarteCercle(rank).ValeurStatCercleSignee = CarteEnCercles(RangExact).ValeurStatCercleSignee
                LegendeCarteCercle(rank).PositionCercle = RangExact
                LegendeCarteCercle(rank).NomCercle = RangFinal
            Case "Lignes", "LignesColorees"
                ctl2.text = CarteEnLignes(RangExact).ValeurStatLigneAbs 'ou Val en cas de pb
                RangFinal = CarteEnLignes(RangExact).IdenLigne
                If CarteEnLignes(RangExact).NomLigne <> "" Then RangFinal = RangFinal & ":" & CarteEnLignes(RangExact).NomLigne
                jTexte = j + 1
                ctl2 = Fform1.Panel7.Controls.Item(jTexte)
                ctl2.text = RangFinal
                ' For line maps the line thickness goes into RayonCercleAI, so the legend code can
                ' treat lines like circles.
                LegendeCarteCercle(rank).RayonCercleAI = CarteEnLignes(RangExact).EpaisseurLigneAI
                LegendeCarteCercle(rank).ValeurStatCercleSignee = CarteEnLignes(RangExact).ValeurStatLigneSignee
                LegendeCarteCercle(rank).PositionCercle = RangExact
                LegendeCarteCercle(rank).NomCercle = RangFinal
        End Select
        DistribuerCartes("Ecran", 3) 'Recharger la carte car la cellule 5 (ligne upper) est la cellule 4 (cellule en cours)+1)

        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Enter redraws and reruns the MouseUp logic; e is passed as Nothing, which that handler never
    ''' reads. R or F opens GroupBox27 to type a value, waits for ControleBoutonPresser, converts
    ''' the value to the nearest rank and writes it to the box. SendKeys then posts Enter to the
    ''' focused box, which comes back through the Enter branch and applies it. Other keys return at
    ''' once.
    ''' </summary>
    Public Sub CercleNumUpDownRangValeur_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Str, Str2 As String, NumCercleExact, NumCercleMin, NumCercleMax, NbuValeursAbs As Long
        Dim StockValeurCouleur As String
        Dim j As Integer
        Dim Str4 As Long
        Dim NumCercleVoisin As Long
        Dim MoinsUp, MoinsBas As Long
        Dim Zero As Boolean
        If e.KeyChar = Chr(13) Then
            DistribuerCartes("Ecran", 3)
            CercleNumUpDownRangValeur_MouseUp(sender, Nothing)
            Exit Sub
        End If

        If UCase(e.KeyChar) = "R" Or UCase(e.KeyChar) = "F" Then 'Cette boucle d'événement permet de saisir R ou F (respectivement réel et flottant)
        Else
            Exit Sub
        End If

        ' The input box is placed at 80 % of GroupBox14's height, aligned with Panel7.
        Fform1.GroupBox27.Top = Fform1.GroupBox14.Top + Fform1.GroupBox14.Height * 0.8
        Fform1.GroupBox27.Left = Fform1.Panel7.Left
        Fform1.TextBox14.Text = ""
        Fform1.TextBox14.Select()
        Fform1.GroupBox27.Show()

        Fform1.ActiveControl = Fform1.TextBox14
        ControleBoutonPresser = 0

        Do While ControleBoutonPresser = 0
            System.Windows.Forms.Application.DoEvents()
        Loop
        Fform1.GroupBox27.Hide()


        Str = Fform1.TextBox14.Text

        Select Case TypeCarteEnCours
            Case "CerclesMultiples"
                ' Turns a typed value into a rank. NumCercleMin ends as the last index whose value
                ' is above zero, and only entries 1 to NumCercleMin are searched. A non-numeric
                ' entry changes nothing. When no searched entry satisfies the test, NumCercleExact
                ' stays 0 and the box is set to NumCercleMin.
                NumCercleMax = UBound(CarteEnCerclesMultiples)
                If IsNumeric(Str) = True Then
                    NumCercleMin = 0
                    For j = 1 To NumCercleMax
                        If CarteEnCerclesMultiples(j).ValeurStatCercle(VariableMaximorum) > 0 Then
                            NumCercleMin = j
                        End If
                    Next
                    For j = 1 To NumCercleMin
                        If Val(Str) <= CarteEnCerclesMultiples(j).ValeurStatCercle(VariableMaximorum) Then
                            NumCercleExact = j
                            Exit For
                        End If
                    Next
                    ' After Exit For, j equals NumCercleExact. When nothing qualified, the
                    ' finished loop leaves j = NumCercleMin + 1, so NumCercleVoisin exceeds
                    ' NumCercleMin and the box is set to NumCercleMin.
                    If NumCercleExact > 1 Then NumCercleVoisin = j - 1 Else NumCercleVoisin = j
                    If NumCercleExact > 0 And NumCercleVoisin > 0 Then
                        ' The closer of the first qualifying entry and its predecessor wins, and a
                        ' tie keeps the first qualifying entry. For example, if the values were
                        ' 10, 20, 40 and 25 was typed, entry 3 qualifies: MoinsUp = 15 and
                        ' MoinsBas = 5, so rank 2 is chosen.
                        MoinsUp = Math.Abs(CarteEnCerclesMultiples(NumCercleExact).ValeurStatCercle(VariableMaximorum) - Val(Str))
                        MoinsBas = Math.Abs(CarteEnCerclesMultiples(NumCercleVoisin).ValeurStatCercle(VariableMaximorum) - Val(Str))
                        If MoinsUp > MoinsBas Then
                            sender.value = (NumCercleVoisin.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        Else
                            sender.value = (NumCercleExact.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    Else
                        If NumCercleExact <= 0 And NumCercleVoisin <= NumCercleMin Then
                            sender.value = "1"
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                        If NumCercleVoisin > NumCercleMin Then
                            sender.value = (NumCercleMin)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case "Cercles", "CerclesColores", "Choro+Cercles" 'Choro+Cercles: la carte de cercles est cachée sous la choro mais tracée par dessus
                ' Same search on CarteEnCercles. NumCercleMin comes from the absolute values,
                ' entries are matched against signed values, and the distances use absolute
                ' values.
                NumCercleMax = UBound(CarteEnCercles)
                If IsNumeric(Str) = True Then
                    NumCercleMin = 0
                    For j = 1 To NumCercleMax
                        If CarteEnCercles(j).ValeurStatCercleAbs > 0 Then
                            NumCercleMin = j
                        End If
                    Next
                    For j = 1 To NumCercleMin
                        If Val(Str) <= CarteEnCercles(j).ValeurStatCercleSignee Then
                            NumCercleExact = j
                            Exit For
                        End If
                    Next
                    If NumCercleExact > 1 Then NumCercleVoisin = j - 1 Else NumCercleVoisin = j
                    If NumCercleExact > 0 And NumCercleVoisin > 0 Then
                        MoinsUp = Math.Abs(CarteEnCercles(NumCercleExact).ValeurStatCercleAbs - Val(Str))
                        MoinsBas = Math.Abs(CarteEnCercles(NumCercleVoisin).ValeurStatCercleAbs - Val(Str))
                        If MoinsUp > MoinsBas Then
                            sender.value = (NumCercleVoisin.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        Else
                            sender.value = (NumCercleExact.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    Else
                        If NumCercleExact <= 0 And NumCercleVoisin <= NumCercleMin Then
                            sender.value = "1"
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                        If NumCercleVoisin > NumCercleMin Then
                            sender.value = (NumCercleMin)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case "Lignes", "LignesColorees"
                ' Same search on CarteEnLignes, with the same split between signed values for
                ' matching and absolute values for the limit and the distances.
                NumCercleMax = UBound(CarteEnLignes)
                If IsNumeric(Str) = True Then
                    NumCercleMin = 0
                    For j = 1 To NumCercleMax
                        If CarteEnLignes(j).ValeurStatLigneAbs > 0 Then
                            NumCercleMin = j
                        End If
                    Next

                    For j = 1 To NumCercleMin
                        If Val(Str) <= CarteEnLignes(j).ValeurStatLigneSignee Then
                            NumCercleExact = j
                            Exit For
                        End If
                    Next
                    If NumCercleExact > 1 Then NumCercleVoisin = j - 1 Else NumCercleVoisin = j
                    If NumCercleExact > 0 And NumCercleVoisin > 0 Then
                        MoinsUp = Math.Abs(CarteEnLignes(NumCercleExact).ValeurStatLigneAbs - Val(Str))
                        MoinsBas = Math.Abs(CarteEnLignes(NumCercleVoisin).ValeurStatLigneAbs - Val(Str))
                        If MoinsUp > MoinsBas Then
                            sender.value = (NumCercleVoisin.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        Else
                            sender.value = (NumCercleExact.ToString)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    Else
                        If NumCercleExact <= 0 And NumCercleVoisin <= NumCercleMin Then
                            sender.value = "1"
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                        If NumCercleVoisin > NumCercleMin Then
                            sender.value = (NumCercleMin)
                            sender.focus()
                            System.Windows.Forms.SendKeys.Send("{ENTER}")
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Builds the 17 disc-colour swatches in Panel8, 13 px apart, with black pre-checked.
    ''' DialogueCercle reads the checked one as its fill colour.
    ''' </summary>
    Public Sub CerclesAfficherCouleursDisques()
        Fform1.Panel8.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black : ctl.Checked = True
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonCouleurDisque_Click
            Fform1.Panel8.Controls.Add(ctl)
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the preview with the new disc colour, then the map.
    ''' </summary>
    Public Sub RadioBoutonCouleurDisque_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DialogueCercle()
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Outline swatches in Panel9, none checked at first. DialogueCercle and DialogueLigne then
    ''' keep their black pen until one is clicked.
    ''' </summary>
    Public Sub CerclesAfficherCouleursCirconferences()
        Fform1.Panel9.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton

        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonCouleurCirconference_Click
            Fform1.Panel9.Controls.Add(ctl)
        Next

    End Sub

    Public Sub RadioBoutonCouleurCirconference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande

        DialogueCercle()
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Builds 10 background swatches in Panel11, 22 px apart. The one whose 1-based position equals
    ''' NumCouleurFondHabillage is pre-checked, so a previous choice survives the rebuild done by
    ''' HabillageChekBoxCalquesAction.
    ''' </summary>
    Public Sub HabillageAfficherCouleursFond()
        Do While Fform1.Panel11.Controls.Count > 0
            Fform1.Panel11.Controls(0).Dispose()
        Loop
        Fform1.Panel11.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 10
            ctl = New RadioButton
            ctl.Height = 25
            ctl.Width = 20
            ctl.Top = 0
            ctl.Left = (i - 1) * 22
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0
                    ctl.BackColor = Color.White
                    If NumCouleurFondHabillage = 1 Then
                        ctl.Checked = True
                    End If
                Case 1
                    ctl.BackColor = Color.WhiteSmoke
                    If NumCouleurFondHabillage = 2 Then
                        ctl.Checked = True
                    End If
                Case 2
                    ctl.BackColor = Color.Gainsboro
                    If NumCouleurFondHabillage = 3 Then
                        ctl.Checked = True
                    End If
                Case 3
                    ctl.BackColor = Color.MintCream
                    If NumCouleurFondHabillage = 4 Then
                        ctl.Checked = True
                    End If
                Case 4
                    ctl.BackColor = Color.LightYellow
                    If NumCouleurFondHabillage = 5 Then
                        ctl.Checked = True
                    End If
                Case 5
                    ctl.BackColor = Color.LemonChiffon
                    If NumCouleurFondHabillage = 6 Then
                        ctl.Checked = True
                    End If
                Case 6
                    ctl.BackColor = Color.PapayaWhip
                    If NumCouleurFondHabillage = 7 Then
                        ctl.Checked = True
                    End If
                Case 7
                    ctl.BackColor = Color.LavenderBlush
                    If NumCouleurFondHabillage = 8 Then
                        ctl.Checked = True
                    End If
                Case 8
                    ctl.BackColor = Color.Linen
                    If NumCouleurFondHabillage = 9 Then
                        ctl.Checked = True
                    End If
                Case 9
                    ctl.BackColor = Color.FromArgb(236, 255, 204) 'Vert d'eau
                    If NumCouleurFondHabillage = 10 Then
                        ctl.Checked = True
                    End If
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonCouleurHabillageFond_Click
            Fform1.Panel11.Controls.Add(ctl)
        Next

    End Sub

    ''' <summary>
    ''' Converts the checked swatch back to its 1-based position, the inverse of the pre-check
    ''' above. For example, clicking Gainsboro, the third swatch, stores 3.
    ''' </summary>
    Private Sub RadioBoutonCouleurHabillageFond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim j As Long
        j = 0
        For Each ctl In Fform1.Panel11.Controls
            j = j + 1
            If ctl.checked = True Then
                NumCouleurFondHabillage = j
                Exit For
            End If
        Next
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows or hides circle options by map type. Choro+Cercles and Cercles get the resize option
    ''' and colour panels, with Panel46 hidden for Choro+Cercles. CerclesColores hides the disc
    ''' colours, CerclesMultiples hides resizing and Panel10, and other types hide Panel10 only.
    ''' </summary>
    Public Sub CerclesGestionOptions()
        Dim ser As Object
        Select Case TypeCarteEnCours
            Case "Cercles", "Choro+Cercles"
                Fform1.CheckBox21.Show()
                If TypeCarteEnCours = "Choro+Cercles" Then Fform1.Panel46.Hide() Else Fform1.Panel46.Show() 'Le panel monopole 46 permet 2 choses : 1-les circonférences, 2- choix du type de montage de ronds (l'un sous l'autre ou un par groupe d'indic (comparaison)
                Fform1.Panel10.Show()

                If ser = True Then
                    Fform1.Label11.Hide()
                    Fform1.Panel8.Hide()
                Else
                    Fform1.Label11.Show()
                    Fform1.Panel8.Show()
                End If

            Case "CerclesColores"
                Fform1.CheckBox21.Show()
                Fform1.Panel46.Hide()
                Fform1.Panel10.Show()
                Fform1.Label11.Hide()
                Fform1.Panel8.Hide()

            Case "CerclesMultiples"
                Fform1.CheckBox21.Hide()
                Fform1.TextBox12.Hide()
                Fform1.Button43.Hide()
                Fform1.Panel46.Hide()
                Fform1.Panel10.Hide()
            Case Else
                Fform1.Panel10.Hide()
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Point-colour swatches in Panel16 with black pre-checked. The click handler only redraws, and
    ''' the choice is held solely as the checked swatch.
    ''' </summary>
    Public Sub NuagesAfficherCouleursPoints()
        Fform1.Panel16.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black : ctl.Checked = True
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonCouleurPoint_Click
            Fform1.Panel16.Controls.Add(ctl)
        Next

    End Sub

    ''' <summary>
    ''' Background swatches in Panel15 with WhiteSmoke pre-checked. Clicking also only triggers a
    ''' redraw.
    ''' </summary>
    Public Sub NuagesAfficherCouleursFond()
        Fform1.Panel15.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 10
            ctl = New RadioButton
            ctl.Height = 25
            ctl.Width = 20
            ctl.Top = 0
            ctl.Left = (i - 1) * 22
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.White
                Case 1 : ctl.BackColor = Color.WhiteSmoke : ctl.Checked = True
                Case 2 : ctl.BackColor = Color.Gainsboro
                Case 3 : ctl.BackColor = Color.MintCream
                Case 4 : ctl.BackColor = Color.LightYellow
                Case 5 : ctl.BackColor = Color.LemonChiffon
                Case 6 : ctl.BackColor = Color.PapayaWhip
                Case 7 : ctl.BackColor = Color.LavenderBlush
                Case 8 : ctl.BackColor = Color.Linen
                Case 9 : ctl.BackColor = Color.FromArgb(236, 255, 204) 'Vert d'eau
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonCouleurFond_Click
            Fform1.Panel15.Controls.Add(ctl)
        Next

    End Sub

    Public Sub RadioBoutonCouleurPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub RadioBoutonCouleurFond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande 
        DistribuerCartes("Ecran", 3)
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Influence-limit swatches in Panel24 with DodgerBlue pre-checked. Clicking redraws the map.
    ''' </summary>
    Public Sub HuffAfficherCouleursLimitesInfluence()
        Fform1.Panel24.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue : ctl.Checked = True
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonHuffCouleurLimitesInfluence_Click
            Fform1.Panel24.Controls.Add(ctl)
        Next

    End Sub

    Private Sub RadioBoutonHuffCouleurLimitesInfluence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DistribuerCartes("Ecran", 3) 'DialogueProfil? Faire fonction récupérant le profil ds le cas général 
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Measurement-point swatches in Panel27 with LimeGreen pre-checked.
    ''' </summary>
    Public Sub HuffAfficherCouleursPointsDeMesure()
        Fform1.Panel27.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen : ctl.Checked = True
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Khaki
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonHuffCouleurPointsDeMesure_Click
            Fform1.Panel27.Controls.Add(ctl)
        Next

    End Sub

    Public Sub RadioBoutonHuffCouleurPointsDeMesure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DistribuerCartes("Ecran", 3) 'DialogueProfil? Faire fonction récupérant le profil ds le cas général 
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Smoothing point swatches in Panel29. Gold replaces Khaki in the eighth place and is
    ''' pre-checked.
    ''' </summary>
    Public Sub LissagesAfficherCouleursPointsDeMesure()
        Fform1.Panel29.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Gold : ctl.Checked = True
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonLissagesCouleurPointsDeMesure_Click
            Fform1.Panel29.Controls.Add(ctl)
        Next

    End Sub

    Private Sub RadioBoutonLissagesCouleurPointsDeMesure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DistribuerCartes("Ecran", 3) 'DialogueProfil? Faire fonction récupérant le profil ds le cas général 
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Lists, as radio buttons, every layer with MatchData = 1 whose last two characters equal
    ''' TypeCalque (such as ".S"), with the first one pre-checked. It then centres GroupBox21 and
    ''' blocks until ControleBoutonPresser becomes non-zero. CalquePourCarteListerAction applies the
    ''' choice.
    ''' </summary>
    Public Sub CalquePourCarteLister(TypeCalque As String)

        Fform1.Panel33.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton
        Dim HabillageMatchData As Integer
        Dim i As Long
        Dim top, left As Integer
        i = 0
        Dim nomcalque As String
        For j = 1 To NumCalquesAI
            HabillageMatchData = FondAI(j).MatchData
            If HabillageMatchData = 1 Then
                nomcalque = FondAI(j).NomCalqueAI
                Dim NumLettres = Len(nomcalque)
                ' Mid$ from Len - 1 gives the final two characters, for example ".S" for
                ' "ZONES.S".
                Dim SuffixeCalque = Mid$(nomcalque, NumLettres - 1)
                If SuffixeCalque = TypeCalque Then
                    i = i + 1
                    ctl = New RadioButton
                    Fform1.Panel33.Controls.Add(ctl)
                    ctl.Text = FondAI(j).NomCalqueAI
                    ctl.Height = 16
                    ctl.Width = 200
                    ctl.Top = (i - 1) * 17
                    If i = 1 Then
                        ctl.Checked = True
                    End If
                End If
            End If
        Next
        ' left and top are filled ByRef by CentrerGroupBox21 before being applied.
        CentrerGroupBox21(left, top, Fform1.GroupBox21.Width, Fform1.GroupBox21.Height)
        Fform1.PictureBox3.Hide()
        Fform1.GroupBox21.Left = left
        Fform1.GroupBox21.Top = top
        Fform1.GroupBox21.Show()
        ControleBoutonPresser = 0
        Do While ControleBoutonPresser = 0
            System.Windows.Forms.Application.DoEvents()
        Loop
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Centres horizontally and puts the control at one third of the remaining height. For example,
    ''' a 1000×900 form and a 300×300 box give 350 and 200. Halves are rounded to even when stored
    ''' as Integer, so 350.5 becomes 350.
    ''' </summary>
    Private Sub CentrerGroupBox21(ByRef DecalageLargeur As Integer, ByRef DecalageHauteur As Integer, LargeurControle As Integer, HauteurControle As Integer)


        Dim largeurfenetre As Integer = Fform1.Width
        Dim hauteurfenetre As Integer = Fform1.Height
        'Ici recherche position Vue carte dans fenêtre
        DecalageLargeur = (largeurfenetre - LargeurControle) / 2
        DecalageHauteur = (hauteurfenetre - HauteurControle) / 3


    End Sub


    ''' <summary>
    ''' Hides the layer chooser and sets MatchData to 0 on every other layer sharing the chosen
    ''' layer's suffix, so later suffix scans find only the chosen one. For example, with "A.S",
    ''' "B.S" and "C.L" and "B.S" chosen, only "A.S" is dropped.
    ''' </summary>
    Public Sub CalquePourCarteListerAction()

        Dim ctl As Object
        Dim valeurButton As String
        Dim NomDuTypeKeepOnly As String
        Dim isB As String
        Dim NewNomCalque As String
        Dim NomFondAI As String
        Dim isBFondAI As String
        Dim MatchDataCalque As Integer
        Fform1.PictureBox3.Show()
        Fform1.GroupBox21.Hide()
        For Each ctl In Fform1.Panel33.Controls
            If ctl.checked = True Then
                valeurButton = Mid$(ctl.text, Len(ctl.text) - 1) 'On récupère le suffixe du nom de calque cliqué (elle même identifié par un suffixe)
                NomDuTypeKeepOnly = ctl.text
            End If

            ' This scan runs once per radio button. Before the checked one is reached,
            ' valeurButton is Nothing, which compares equal only to an empty suffix, so those
            ' passes change nothing.
            For j = 1 To NumCalquesAI
                isBFondAI = Mid$(FondAI(j).NomCalqueAI, Len(FondAI(j).NomCalqueAI) - 1) 'On compare le suffixe des calques enregistrés dans .ai avec valeurButton identifiant le suffixe du type sélectionné dans Dialogue
                If FondAI(j).NomCalqueAI <> NomDuTypeKeepOnly And isBFondAI = valeurButton Then
                    FondAI(j).MatchData = 0 'donc on passe le flag MatchData à 0 pour tous les autres types de suffixes des calques ayant 1 pour MatchData 
                End If
            Next
        Next
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds 30 colour swatches in Panel43, two rows of 15. Each colour is named by the text
    ''' before the first "_" in NomCouleurModalitesDansListe, and the first swatch is pre-checked.
    ''' </summary>
    Public Sub AfficherCouleursExplo()
        Fform1.Panel43.Controls.Clear() 'Effacer tous les boutons
        Dim ctl As RadioButton
        Dim StockNomCouleur As String
        Dim StockRangBARAUD As Long
        Dim NumControle As Long
        For NumControle = 1 To 15
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 15
            ctl.Top = 0
            ctl.Left = (NumControle - 1) * 15
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            StockNomCouleur = NomCouleurModalitesDansListe(NumControle)
            StockRangBARAUD = InStr(1, StockNomCouleur, "_")
            ' Every entry must contain "_". With none, InStr returns 0 and Mid$ gets a length of
            ' -1, which throws. For example, "Red_1" gives "Red".
            StockNomCouleur = Mid$(StockNomCouleur, 1, StockRangBARAUD - 1)
            ctl.BackColor = System.Drawing.Color.FromName(StockNomCouleur)
            If NumControle = 1 Then
                ctl.Checked = True
            End If

            Fform1.Panel43.Controls.Add(ctl)
        Next
        For NumControle = 16 To 30
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 15
            ctl.Top = 18
            ctl.Left = (NumControle - 16) * 15
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            StockNomCouleur = NomCouleurModalitesDansListe(NumControle)
            StockRangBARAUD = InStr(1, StockNomCouleur, "_")
            StockNomCouleur = Mid$(StockNomCouleur, 1, StockRangBARAUD - 1)
            ctl.BackColor = System.Drawing.Color.FromName(StockNomCouleur)
            Fform1.Panel43.Controls.Add(ctl)
        Next

    End Sub
    ''' <summary>
    ''' Returns the checked exploration colour, or White when none is checked.
    ''' </summary>
    Public Function RenvoyerCouleursExplo() As Color
        For Each ctl In Fform1.Panel43.Controls
            If ctl.checked = True Then
                Return ctl.backcolor
            End If
        Next
        Return Color.White
    End Function

    ''' <summary>
    ''' Takes the snapshot first, then builds 30 colour filter checkboxes, all checked. They are
    ''' named "001" to "030", and the click handlers compare those names with the snapshot values. A
    ''' box is shown only when some control in Panel1 has the same BackColor.
    ''' </summary>
    Public Sub SelecteursAfficherCouleurExplo()

        CouleursSelectionEnregistrer() ' Stocker le tableau initial, afin de pouvoir l'utiliser pour en extraire les modalités pendant le balayage SI valeur présente dans tablostat
        Fform1.Panel44.Controls.Clear() 'Effacer tous les boutons
        Dim Stockcaption, stockNomcouleur, NomColMod As String
        Dim ctl As CheckBox
        Dim i As Long
        Dim PosBarAud As Long
        For i = 1 To 15
            ctl = New CheckBox
            ctl.Hide()
            ctl.Height = 18
            ctl.Width = 15
            ctl.Top = 0
            ctl.Left = (i - 1) * 15
            ctl.Checked = True
            ctl.FlatStyle = FlatStyle.Flat
            ' Str puts a leading space before positive numbers, and LTrim removes it, so 7 becomes
            ' "7" and then "007".
            Stockcaption = LTrim(Str(i))
            Stockcaption = RTrim(Stockcaption)
            If i < 10 Then
                ctl.Name = "00" & Stockcaption
            Else
                ctl.Name = "0" & Stockcaption
            End If
            NomColMod = NomCouleurModalitesDansListe(i)
            PosBarAud = InStr(1, NomColMod, "_")
            NomColMod = Mid$(NomColMod, 1, PosBarAud - 1)
            ctl.BackColor = System.Drawing.Color.FromName(NomColMod)
            If CouleurExploPresente(ctl.BackColor) Then
                ctl.Show()
            Else
                ctl.Hide()
            End If
            AddHandler ctl.Click, AddressOf SelecteursCouleurExplo_Click
            Fform1.Panel44.Controls.Add(ctl)
        Next
        For i = 16 To 30
            ctl = New CheckBox
            ctl.Hide()
            ctl.Height = 18
            ctl.Width = 15
            ctl.Top = 18
            ctl.Left = (i - 16) * 15
            ctl.Checked = True
            ctl.FlatStyle = FlatStyle.Flat
            Stockcaption = LTrim(Str(i))
            Stockcaption = RTrim(Stockcaption)
            If i < 9 Then
                ctl.Name = "00" & Stockcaption
            Else
                ctl.Name = "0" & Stockcaption
            End If
            NomColMod = NomCouleurModalitesDansListe(i)
            PosBarAud = InStr(1, NomColMod, "_")
            NomColMod = Mid$(NomColMod, 1, PosBarAud - 1)
            ctl.BackColor = System.Drawing.Color.FromName(NomColMod)
            If CouleurExploPresente(ctl.BackColor) Then
                ctl.Show()
            Else
                ctl.Hide()
            End If
            AddHandler ctl.Click, AddressOf SelecteursCouleurExplo_Click
            Fform1.Panel44.Controls.Add(ctl)
        Next

        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Builds a presence-only copy: rows with a value become "000" and missing rows stay
    ''' StringManquant. "000" equals none of the "001"–"030" filter names. ReDim sizes it 0..j, and
    ''' index 0 is unused.
    ''' </summary>
    Public Sub CouleursSelectionInitialiser()
        Dim j As Long
        j = UBound(TabloStat)
        ReDim CopieTabloStat(j)

        For i = 1 To j
            If TabloStat(i).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                CopieTabloStat(i) = "000"
            Else
                CopieTabloStat(i) = StringManquant
            End If

        Next


    End Sub

    ''' <summary>
    ''' Snapshots the colour column so the filter handlers can restore values after blanking them.
    ''' NumVarSelectCouleur must be the same when restoring.
    ''' </summary>
    Public Sub CouleursSelectionEnregistrer()
        Dim j As Long
        j = UBound(TabloStat)
        ReDim CopieTabloStat(j)
        For i = 1 To j
            CopieTabloStat(i) = TabloStat(i).ValeurStat(NumVarSelectCouleur)
        Next
    End Sub

    ''' <summary>
    ''' Restores the snapshot and needs CopieTabloStat to be at least as long as TabloStat.
    ''' </summary>
    Public Sub CouleursSelectionRetablir()
        For i = 1 To UBound(TabloStat)
            TabloStat(i).ValeurStat(NumVarSelectCouleur) = CopieTabloStat(i)
        Next
    End Sub

    ''' <summary>
    ''' Checking a colour box writes its code back into every row whose snapshot holds that code,
    ''' and unchecking writes StringManquant instead. For CerclesColores the matching circle's
    ''' ValeurStatCouleur is updated too. The map and linked graphs are then redrawn.
    ''' </summary>
    Private Sub SelecteursCouleurExplo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NomBouton, NomBouton2 As String
        Dim j, k As Integer
        Dim Modalite As String
        Dim rang As Long
        NomBouton = sender.name

        j = UBound(TabloStat)
        If sender.checked = True Then
            For i = 1 To j
                If CopieTabloStat(i) = NomBouton Then
                    TabloStat(i).ValeurStat(NumVarSelectCouleur) = NomBouton
                    If TypeCarteEnCours = "CerclesColores" Then
                        Modalite = TabloStat(i).Iden
                        Try
                            ' BinarySearch needs TabCerclesIdentifiants to be sorted, and it
                            ' returns a negative number when the item is absent. The rang > 0 test
                            ' skips misses and position 0, and the Catch treats a thrown search as
                            ' a miss.
                            rang = Array.BinarySearch(TabCerclesIdentifiants, Modalite)
                        Catch
                            rang = 0
                        End Try
                        If rang > 0 Then
                            rang = TabRangsCerclesIdentifiants(rang)
                            CarteEnCercles(rang).ValeurStatCouleur = sender.name
                        End If
                    End If
                End If
            Next
        Else
            For i = 1 To j
                If CopieTabloStat(i) = NomBouton Then
                    TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant
                    If TypeCarteEnCours = "CerclesColores" Then
                        Modalite = TabloStat(i).Iden
                        Try
                            rang = Array.BinarySearch(TabCerclesIdentifiants, Modalite)
                        Catch
                            rang = 0
                        End Try
                        If rang > 0 Then
                            rang = TabRangsCerclesIdentifiants(rang)
                            CarteEnCercles(rang).ValeurStatCouleur = StringManquant
                        End If
                    End If
                End If
            Next
        End If

        SelecteursSuite()


        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' True when any control in Panel1 has exactly this BackColor. Color equality also compares how
    ''' the colour was created, so a named colour and an ARGB colour with the same channels do not
    ''' match.
    ''' </summary>
    Private Function CouleurExploPresente(ByVal CouleurCheckBox As Color) As Boolean
        Dim NumCouleurExploPresente As Color
        CouleurExploPresente = False

        For Each ctrl In Fform1.Panel1.Controls
            NumCouleurExploPresente = ctrl.Backcolor
            If NumCouleurExploPresente = CouleurCheckBox Then
                CouleurExploPresente = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Redraws the map in mode 2 for coloured circles and mode 1 otherwise, then redraws the
    ''' bivariate graph and triangular diagram when they are active.
    ''' </summary>
    Public Sub SelecteursSuite()
        If TypeCarteEnCours = "CerclesColores" Then
            DistribuerCartes("Ecran", 2)
        Else
            DistribuerCartes("Ecran", 1)
        End If
        System.Windows.Forms.Application.DoEvents()
        If YaGraphBivarExplo = True Then
            GraphBivarExploTracer("Ecran", 1)
        End If
        System.Windows.Forms.Application.DoEvents()
        If YaDiagTriExplo = True Then
            DiagTriExploTracer("Ecran", 1)
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Re-enables the main menu entries.
    ''' </summary>
    Public Sub MenuForm1Enabled()
        Fform1.ToolStripMenuItem1.Enabled = True
        Fform1.ToolStripMenuItem7.Enabled = True
        Fform1.ToolStripMenuItem3.Enabled = True
        Fform1.ToolStripMenuItem21.Enabled = True
        Fform1.MenuChangerStatistiques.Enabled = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disables only three of the entries that MenuForm1Enabled turns on.
    ''' </summary>
    Public Sub MenuForm1Disabled()
        Fform1.ToolStripMenuItem1.Enabled = False
        Fform1.ToolStripMenuItem7.Enabled = False
        Fform1.ToolStripMenuItem3.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes the three identity fields, one per line, to a text file in CheminMesDocuments. The
    ''' StreamWriter replaces any existing file, and errors are ignored.
    ''' </summary>
    Public Sub IdentiteEnregistrer()
        Dim NomFichierTravail As String
        Try
            NomFichierTravail = CheminMesDocuments & "\" & "Rennodex Identite.txt"
            Dim sw As New StreamWriter(NomFichierTravail)
            sw.WriteLine(Fform1.TextBox7.Text)
            sw.WriteLine(Fform1.TextBox8.Text)
            sw.WriteLine(Fform1.TextBox9.Text)
            sw.Close()
            sw.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the three lines back in the order they were written. A missing line comes back as
    ''' Nothing, which leaves that text box empty.
    ''' </summary>
    Public Sub IdentiteLire()
        Dim NomFichierTravail As String

        NomFichierTravail = CheminMesDocuments & "\" & "Rennodex Identite.txt"
        Try
            If (New System.IO.FileInfo(NomFichierTravail).Exists) Then
                Dim sr As New StreamReader(NomFichierTravail)
                Fform1.TextBox7.Text = sr.ReadLine()
                Fform1.TextBox8.Text = sr.ReadLine()
                Fform1.TextBox9.Text = sr.ReadLine()
                sr.Close()
                sr.Dispose()
                sr = Nothing
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Rechecks every visible colour filter box and writes its code back into the rows whose
    ''' snapshot holds it, including the coloured circles. Hidden boxes are left alone, and the
    ''' redraw happens only when at least one box was visible.
    ''' </summary>
    Public Sub SelecteursRetablir()

        Dim ctl As CheckBox
        Dim NomBouton As String
        Dim i, j As Long
        Dim rang As Long
        Dim Modalite As String
        i = 0
        j = UBound(CopieTabloStat)
        For Each ctl In Fform1.Panel44.Controls
            If ctl.visible = True Then
                i = i + 1
                ctl.checked = True
                For k = 1 To j
                    If CopieTabloStat(k) = ctl.name Then
                        TabloStat(k).ValeurStat(NumVarSelectCouleur) = ctl.name
                        If TypeCarteEnCours = "CerclesColores" Then
                            Modalite = TabloStat(k).Iden
                            Try
                                rang = Array.BinarySearch(TabCerclesIdentifiants, Modalite)
                            Catch
                                rang = 0
                            End Try
                            If rang > 0 Then
                                rang = TabRangsCerclesIdentifiants(rang)
                                CarteEnCercles(rang).ValeurStatCouleur = ctl.name
                            End If
                        End If
                    End If
                Next

            End If
        Next
        If i > 0 Then
            SelecteursSuite()
        End If

    End Sub

    ''' <summary>
    ''' Line-map preview: a horizontal line across PictureBox2 at half its height, with the width
    ''' set from NumericUpDown3 and the colour from the checked outline swatch. Modes 2 and 3
    ''' replace that colour with black for LignesColorees and blue otherwise.
    ''' </summary>
    Public Sub DialogueLigne()
        Dim j As Long
        Dim ctl As Object
        Dim p1 As New Pen(Color.Black)

        For Each ctl In Fform1.Panel9.Controls 'Circonférences
            If ctl.checked = True Then
                p1.Color = ctl.backcolor
                Exit For
            End If

        Next

        If Negatif_Positif_Cercles = 2 Or Negatif_Positif_Cercles = 3 Then
            Select Case TypeCarteEnCours
                Case "LignesColorees" : p1.Color = Color.Black
                Case Else : p1.Color = Color.Blue
            End Select
        End If


        Dim largeur As Integer = Fform1.PictureBox2.Width
        Dim hauteur As Integer = Fform1.PictureBox2.Height


        Dim bmp As Object = New Bitmap(largeur, hauteur)
        Dim Bmp_Graph As Object = Graphics.FromImage(bmp)
        Bmp_Graph.Clear(Color.Silver)

        p1.Width = Fform1.NumericUpDown3.Value 'Diamètre extérieur cercle

        ' Storing the half as an Integer rounds halves to even, so a height of 81 gives 40.
        Dim positionH As Integer = hauteur / 2

        Bmp_Graph.DrawLine(p1, 0, positionH, largeur, positionH)
        Dim AncienneImage As Image = Fform1.PictureBox2.Image
        Fform1.PictureBox2.Image = bmp
        If AncienneImage IsNot Nothing Then AncienneImage.Dispose()
        Fform1.PictureBox2.Show()
        System.Windows.Forms.Application.DoEvents()
        Bmp_Graph.dispose()
        p1.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the four main menus that MenusForm1Masquer hides.
    ''' </summary>
    Public Sub MenusForm1Afficher()
        Fform1.ToolStripMenuItem1.Visible = True
        Fform1.ToolStripMenuItem3.Visible = True
        Fform1.ToolStripMenuItem7.Visible = True
        Fform1.ToolStripMenuItem21.Visible = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub MenusForm1Masquer()
        Fform1.ToolStripMenuItem1.Visible = False
        Fform1.ToolStripMenuItem3.Visible = False
        Fform1.ToolStripMenuItem7.Visible = False
        Fform1.ToolStripMenuItem21.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub LissagesAfficherCouleursIsolignes()
        Fform1.Panel68.Controls.Clear() 'Effacer tous les boutons

        Dim ctl As RadioButton

        For i = 1 To 17
            ctl = New RadioButton
            ctl.Height = 18
            ctl.Width = 13
            ctl.Top = 0
            ctl.Left = (i - 1) * 13
            ctl.Checked = False
            ctl.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0 : ctl.BackColor = Color.Black
                Case 1 : ctl.BackColor = Color.Gray
                Case 2 : ctl.BackColor = Color.MediumBlue
                Case 3 : ctl.BackColor = Color.DodgerBlue
                Case 4 : ctl.BackColor = Color.SeaGreen
                Case 5 : ctl.BackColor = Color.LimeGreen
                Case 6 : ctl.BackColor = Color.Olive
                Case 7 : ctl.BackColor = Color.Gold : ctl.Checked = True
                Case 8 : ctl.BackColor = Color.Firebrick
                Case 9 : ctl.BackColor = Color.Chocolate
                Case 10 : ctl.BackColor = Color.Red
                Case 11 : ctl.BackColor = Color.Tomato
                Case 12 : ctl.BackColor = Color.DarkOrchid
                Case 13 : ctl.BackColor = Color.Orchid
                Case 14 : ctl.BackColor = Color.Fuchsia
                Case 15 : ctl.BackColor = Color.Violet
                Case 16 : ctl.BackColor = Color.White
            End Select

            AddHandler ctl.Click, AddressOf RadioBoutonLissagesCouleurIsolignes_Click
            Fform1.Panel68.Controls.Add(ctl)
        Next

    End Sub
    Private Sub RadioBoutonLissagesCouleurIsolignes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Utiliser tag, ajouter commande
        DistribuerCartes("Ecran", 3) 'DialogueProfil? Faire fonction récupérant le profil ds le cas général 
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Centres GroupBox2 horizontally (5 px to the left) and at a third of the form height, shows
    ''' the given message as its title, and hides PictureBox5 and PictureBox27 while it is up.
    ''' </summary>
    Public Sub AfficherDialogueService(ByVal TexteDialogue As String)
        Dim DefautTexteGroupBox2 As String

        Fform1.GroupBox2.Top = (Fform1.Height - Fform1.GroupBox2.Height) / 3
        Fform1.GroupBox2.Left = ((Fform1.Width - Fform1.GroupBox2.Width) / 2) - 5
        DefautTexteGroupBox2 = Fform1.GroupBox2.Text
        Fform1.GroupBox2.Text = TexteDialogue
        Fform1.PictureBox5.Hide()
        Fform1.PictureBox27.Hide()
        Fform1.GroupBox2.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Hides the box and puts the given text in its title for the next display. PictureBox27 is
    ''' shown again, but PictureBox5 stays hidden.
    ''' </summary>
    Public Sub MasquerDialogueService(ByVal TexteDialogue As String)
        Fform1.GroupBox2.Hide()
        Fform1.GroupBox2.Text = TexteDialogue
        Fform1.PictureBox27.Show()

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread with no DoEvents, so the form does not repaint during the wait.
    ''' For example, 0.25 gives 250 ms.
    ''' </summary>
    Public Sub Temporiser(secondes As Double)
        System.Threading.Thread.Sleep(CInt(secondes * 1000))
    End Sub

    ''' <summary>
    ''' Queries WMI through COM for the first Win32_OperatingSystem entry and returns its Caption
    ''' and Version. Any failure returns an empty string.
    ''' </summary>
    Private Function GetWinVersion() As String
        Dim r As String = ""

        Try
            Dim objWMIService = GetObject("winmgmts:\\.\root\cimv2")

            Dim objItems = objWMIService.ExecQuery("Select * from Win32_OperatingSystem")

            For Each objItem In objItems

                r = objItem.Caption & " - Version: " & objItem.Version
                Exit For
            Next

        Catch
        End Try

        Return r

    End Function

End Module
