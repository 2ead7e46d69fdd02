' Draws the static parts of a map on the shared Graphics held in _initialisations.AffichageCarte:
' the background layers ticked in Panel4, the frame, and the legend of a choropleth map with an
' optional autocorrelation table. The routines read their settings from controls on
' LireDonnees.Fform1 and from fields of _initialisations. They also write values back there for
' other code: the habillage layer name, the PostScript background colour, the position of the
' largest layer and where the legend ends. EffacerEcran swaps in a blank map bitmap.
' EffacerLegende only whitens the right part of whatever Graphics it is given.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Module TraceCarte




    ''' <summary>
    ''' Draws each checked background layer listed in Panel4, as a polygon when its name ends in
    ''' ".S" and as a polyline otherwise. It first picks the fill colour and which layer gets
    ''' filled. On circle and line maps with CheckBox3 ticked, the layer chosen by
    ''' CalqueCarteSurface becomes the habillage layer: it is drawn even when unchecked, in grey,
    ''' and filled with the background colour. Without such a layer, only the checked layer with the
    ''' most units can be filled. TypeAffichage is not read.
    ''' </summary>
    Sub C0_HabillageTracer(ByVal TypeAffichage As String)

        Dim Objet As Object
        Dim CoulPoly As New Drawing.Pen(Drawing.Color.White)
        Dim NumCalquesAIHab As Long = 0
        Dim BrushHab As Drawing.SolidBrush
        Dim TableauPoly() As PointF
        Dim Lb As Long
        Dim NumCalq As Integer = 0
        Dim NumPoly As Integer
        Dim NbPolyMax As Long = 0
        Dim NumUnit As Long
        Dim LayerLenToCompare As Long
        Dim NomCalque As String
        Dim NomCalque2 As String

        ' Reset first, so every map type outside the five circle and line types, and any such map
        ' without CheckBox3 ticked, ends with no habillage layer name.
        _initialisations.NomCalqueHabillageCarteCercle = ""
        If _initialisations.TypeCarteEnCours = "Cercles" Or _initialisations.TypeCarteEnCours = "CerclesColores" Or _initialisations.TypeCarteEnCours = "CerclesMultiples" Or _initialisations.TypeCarteEnCours = "Lignes" Or _initialisations.TypeCarteEnCours = "LignesColorees" Then
            If _initialisations.CalqueCarteSurface > 0 Then
                If LireDonnees.Fform1.CheckBox3.Checked Then
                    NumCalquesAIHab = _initialisations.CalqueCarteSurface
                    _initialisations.NomCalqueHabillageCarteCercle = _initialisations.FondAI(NumCalquesAIHab).NomCalqueAI
                End If
            Else
                Select Case _initialisations.TypeCarteEnCours
                    Case "Cercles", "CerclesColores", "CerclesMultiples"
                        NumCalquesAIHab = 0
                        _initialisations.NomCalqueHabillageCarteCercle = ""
                End Select
            End If
        End If

        ' White is the fallback when nothing in Panel11 is checked; otherwise the back colour of
        ' the first checked control is used.
        BrushHab = New SolidBrush(Drawing.Color.White)
        'recuperation de la couleur de fond
        For Each Objet In LireDonnees.Fform1.Panel11.Controls
            If Objet.checked = True Then
                BrushHab.Color = Objet.backcolor
                Exit For
            End If
        Next

        ' The same colour is also stored in PostScript form in CouleurHabillageFond.
        _initialisations.CouleurHabillageFond = Postscript.CouleurGdiToPostscriptSurface(BrushHab.Color)

        NumPoly = 0
        NumUnit = 0
        ' First pass: find the checked layer with the most units. NumCalquePolyMax records its
        ' 1-based position in Panel4, not its layer index, because the second pass compares it
        ' with NumPoly. The strict > keeps the first of two equal layers, and if nothing is
        ' checked the value stays 0, so no largest-layer fill happens.
        _initialisations.NumCalquePolyMax = 0
        For Each Objet In LireDonnees.Fform1.Panel4.Controls
            NumPoly = NumPoly + 1
            NomCalque = Objet.text
            ' There is no early exit, so the last matching index wins. If no layer matches,
            ' NumCalq keeps its value from the previous control, which is 0 at the start.
            For Lb = 1 To _initialisations.NumCalquesAI
                'il peut exister plusieurs calques qui portent le même nom
                If _initialisations.FondAI(Lb).NomCalqueAI = NomCalque Then   'cette ligne compare le nom du calque avec celui enregistré dans le tableau des calques AI
                    NumCalq = Lb
                End If
            Next

            If Objet.checkstate = CheckState.Checked Then
                NbPolyMax = _initialisations.FondAI(NumCalq).NumUnitesCalqueAI
                If NbPolyMax > NumUnit Then
                    NumUnit = NbPolyMax
                    _initialisations.NumCalquePolyMax = NumPoly
                End If
            End If
        Next


        NumPoly = 0
        ' Second pass: set up the pen for each control, then draw its layer.
        For Each Objet In LireDonnees.Fform1.Panel4.Controls
            NumPoly = NumPoly + 1
            Select Case _initialisations.TypeCarteEnCours
                Case "Cercles", "CerclesColores", "CerclesMultiples", "Lignes", "LignesColorees"
                    ' The habillage layer jumps past the unchecked test to Suite. It is therefore
                    ' drawn with a 1-pixel pen even when unchecked, in grey in that case.
                    If NumCalquesAIHab > 0 Then
                        NomCalque = _initialisations.FondAI(NumCalquesAIHab).NomCalqueAI
                        NomCalque2 = Objet.text
                        If NomCalque = NomCalque2 Then
                            If Objet.checkstate = CheckState.Unchecked Then
                                CoulPoly.Color = Color.Gray
                            Else
                                CoulPoly.Color = Objet.backcolor
                            End If
                            CoulPoly.Width = 1
                            GoTo Suite
                        End If
                    End If
            End Select

            ' Other layers get a 2-pixel pen when CheckBox3 is ticked, but line maps always use 1
            ' pixel.
            If LireDonnees.Fform1.CheckBox3.Checked Then
                CoulPoly.Width = 2
            Else
                CoulPoly.Width = 1
            End If

            Select Case _initialisations.TypeCarteEnCours
                Case "Lignes", "LignesColorees"
                    CoulPoly.Width = 1
            End Select
            CoulPoly.Color = Objet.backcolor
            CoulPoly.LineJoin = Drawing2D.LineJoin.Bevel
            ' Any unchecked layer other than the habillage layer is not drawn.
            If Objet.checkstate = CheckState.Unchecked Then Continue For
Suite:
            NomCalque = Objet.text
            ' The index is looked up again because the GoTo path skips nothing before Suite that
            ' sets it for this control.
            For Lb = 1 To _initialisations.NumCalquesAI
                'il peut exister plusieurs calques qui portent le même nom
                If _initialisations.FondAI(Lb).NomCalqueAI = NomCalque Then   'cette ligne compare le nom du calque avec celui enregistré dans le tableau des calques AI
                    NumCalq = Lb
                End If
            Next
            ' A name counts as a surface when its first ".S", compared case-insensitively, starts
            ' at the second-to-last character. For example, "Communes.s" has length 10 and InStr
            ' returns 9. Any other name is drawn as an open line.
            If InStr(1, UCase(NomCalque), ".S") = Len(NomCalque) - 1 Then
                NomCalque2 = "Surface"
            Else
                NomCalque2 = "Ligne"
            End If
            NbPolyMax = _initialisations.FondAI(NumCalq).NumUnitesCalqueAI

            ' Units with too few screen points for their kind are skipped: a polygon needs 3
            ' points and a polyline needs 2.
            For NumUnit = 1 To NbPolyMax
                With _initialisations.FondAI(NumCalq).DataCalque(NumUnit)
                    LayerLenToCompare = .NumCoordAI
                    If NomCalque2 = "Surface" And LayerLenToCompare < 3 Then Continue For
                    If NomCalque2 = "Ligne" And LayerLenToCompare < 2 Then Continue For
                    ' CoordEcran is 1-based, so point Lb goes into slot Lb-1 of the zero-based
                    ' array that the GDI+ calls take.
                    ReDim TableauPoly(LayerLenToCompare - 1)

                    For Lb = 1 To LayerLenToCompare
                        TableauPoly(Lb - 1) = .CoordEcran(Lb)
                    Next

                    If NomCalque2 = "Surface" Then
                        ' Fills happen only for these map types; on other map types surfaces are
                        ' outlined only.
                        Select Case _initialisations.TypeCarteEnCours
                            Case "Cercles", "CerclesColores", "Liens", "LiensColores", "Lignes", "LignesColorees", "CerclesMultiples"
                                ' The habillage layer is always filled with the background colour.
                                ' With no habillage layer, the largest checked layer is filled
                                ' when CheckBox3 is off. On line maps it is filled whatever
                                ' CheckBox3 says, so when both conditions hold it is filled twice.
                                If _initialisations.NomCalqueHabillageCarteCercle = NomCalque Then
                                    _initialisations.AffichageCarte.FillPolygon(BrushHab, TableauPoly)
                                Else
                                    If _initialisations.NomCalqueHabillageCarteCercle = "" Then
                                        If _initialisations.NumCalquePolyMax = NumPoly Then
                                            If LireDonnees.Fform1.CheckBox3.Checked = False Then
                                                _initialisations.AffichageCarte.FillPolygon(BrushHab, TableauPoly)
                                            End If
                                            Select Case _initialisations.TypeCarteEnCours
                                                Case "Lignes", "LignesColorees"
                                                    _initialisations.AffichageCarte.FillPolygon(BrushHab, TableauPoly)
                                            End Select
                                        End If
                                    End If
                                End If
                        End Select
                        ' The outline comes after any fill so that the fill does not hide it.
                        _initialisations.AffichageCarte.DrawPolygon(CoulPoly, TableauPoly)
                    Else
                        If NomCalque2 = "Ligne" Then
                            _initialisations.AffichageCarte.DrawLines(CoulPoly, TableauPoly)
                        End If
                    End If
                End With
            Next
        Next
        CoulPoly.Dispose()
        BrushHab.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the map by storing a new blank bitmap the size of the form in CarteBitmap and showing
    ''' it in PictureBox3, then calls FermerRightClic.
    ''' </summary>
    Sub EffacerEcran()
        Dim SizeOfForm1X As Integer = LireDonnees.Fform1.Width
        Dim SizeOfForm1Y As Integer = LireDonnees.Fform1.Height

        'effacer carte
        _initialisations.CarteBitmap = New Bitmap(SizeOfForm1X, SizeOfForm1Y)
        LireDonnees.Fform1.PictureBox3.Image = _initialisations.CarteBitmap
        FermerRightClic()
    End Sub

    ''' <summary>
    ''' Paints white over the right 45 % of the form's extent for the full height. With a form 1000
    ''' wide, the strip runs from x=550 to x=1000.
    ''' </summary>
    Private Sub EffacerLegende(ByVal AffichageCarte As Graphics)
        Dim BrushEffaceLegend As Object = New Drawing.SolidBrush(Drawing.Color.White)
        AffichageCarte.FillRectangle(BrushEffaceLegend, New Rectangle(LireDonnees.Fform1.Width * 0.55, 0, LireDonnees.Fform1.Width * 0.45, LireDonnees.Fform1.Height))
    End Sub

    ''' <summary>
    ''' Draws the choropleth legend: a title, then the class boundaries from highest to lowest, with
    ''' a coloured swatch and a count/mean/deviation line per class. An extra box is added when
    ''' class 0 has members. For ratio variables, when requested, it adds a table of Moran and Geary
    ''' values per neighbourhood order. The final position is saved in LegendeLastXEcran and
    ''' LegendeLastYEcran. TypeAffichage is not read.
    ''' </summary>
    Private Sub C1e_ChoroRapportLegende(ByVal TypeAffichage As String)
        Dim FontLegendeGrand As Drawing.Font
        Dim FontLegendePetit As Drawing.Font
        Dim FontSizeLegendeGrand As Long
        Dim FontSizeLegendePetit As Long

        'calcul des variables utiles pour l'affichage des classes de couleur

        Dim BrushCoul As Object
        Dim Posx, Posy As Integer
        Dim PosXColor As Double
        Dim PosYLegendeEnCours As Double
        Dim PoscarreX, PoscarreY As Double
        Dim PosDensite As Long
        Dim ValeurEnCours As Double
        Dim NumClasse As Long
        Dim ValLegendeEnCours As String
        Dim NbrPinc As Long
        Dim NumPinceau As Integer
        Dim lb As Integer

        ' Multiple display shrinks both fonts by 2. Sizes are in pixels, so they match the other
        ' pixel positions used here.
        If _initialisations.YaAffichageMultiple = False Then
            FontSizeLegendeGrand = 11
            FontSizeLegendePetit = 9
        Else
            FontSizeLegendeGrand = 9
            FontSizeLegendePetit = 7
        End If
        FontLegendeGrand = New Font("Arial", FontSizeLegendeGrand, Drawing.FontStyle.Bold, GraphicsUnit.Pixel)
        FontLegendePetit = New Font("Arial", FontSizeLegendePetit, Drawing.FontStyle.Regular, GraphicsUnit.Pixel)

        BrushCoul = New Drawing.SolidBrush(Drawing.Color.Black)
        Dim CoulCarre As Object = New Drawing.Pen(Drawing.Color.Black)

        ' Swatch width PosXColor is 2 % of the form width, and swatch height is two thirds of
        ' that. With a form 1000 wide, PosXColor=20, PosYLegendeEnCours≈13.3 and the legend column
        ' starts at x=520. Multiple display halves these values.
        Posx = LireDonnees.Fform1.Width * 0.5
        Posy = LireDonnees.Fform1.Height - 130
        PosXColor = Posx / 100 * 4
        PosYLegendeEnCours = PosXColor / 3 * 2
        PoscarreX = LireDonnees.Fform1.Width * 0.52
        PoscarreY = 15
        If _initialisations.YaAffichageMultiple = True Then
            Posx = Posx / 2
            Posy = Posy / 2
            PosXColor = PosXColor / 2
            PosYLegendeEnCours = PosYLegendeEnCours / 2
            PoscarreX = PoscarreX / 2
            PoscarreY = 2
        End If

        ' The Posx and Posy values computed above are overwritten here; the title starts at the
        ' top of the legend column.
        Posx = PoscarreX
        Posy = PoscarreY
        _initialisations.AffichageCarte.DrawString(_initialisations.NomDiscret + " " + LireDonnees.Fform1.ListBox1.SelectedItem, FontLegendeGrand, BrushCoul, Posx, Posy)

        Posy = Posy + PosYLegendeEnCours * 1.2 + 1
        Posx = PoscarreX + PosXColor * 1.2
        ' When the upper-cased variable name contains DENSI or DICHT, the boundary is passed
        ' through Math.Exp before display. If that step fails, the previous ValeurEnCours is
        ' shown, which is 0 for the top boundary.
        PosDensite = InStr(1, UCase(LireDonnees.Fform1.ListBox1.SelectedItem), "DENSI")
        If PosDensite = 0 Then
            PosDensite = InStr(1, UCase(LireDonnees.Fform1.ListBox1.SelectedItem), "DICHT")
        End If
        If PosDensite > 0 Then
            Try
                ValeurEnCours = Math.Exp(_initialisations.Born(_initialisations.Nclas))
            Catch ex As Exception
            End Try
        Else
            ValeurEnCours = _initialisations.Born(_initialisations.Nclas)
        End If
        _initialisations.AffichageCarte.DrawString(ValeurFormat(ValeurEnCours), FontLegendePetit, BrushCoul, Posx, Posy)
        ' NumPinceau serves here as the running y baseline of the legend, not as a pen index.
        NumPinceau = Posy
        ' Classes run from Nclas down to 1, so the highest values are on top. Each step draws the
        ' stats line, the swatch, then the lower boundary Born(NumClasse-1), so Nclas+1
        ' boundaries, Born(0) to Born(Nclas), appear in all.
        For NumClasse = _initialisations.Nclas To 1 Step -1
            Posx = PoscarreX + PosXColor * 1.5
            Posy = NumPinceau + PosYLegendeEnCours * 0.7

            BrushCoul.Dispose()
            BrushCoul = New Drawing.SolidBrush(Drawing.Color.Black)

            ValLegendeEnCours = ""
            NbrPinc = _initialisations.Effectifs(NumClasse)
            ' Str puts a leading space before a non-negative number, giving "N= 12". Mean and
            ' deviation are added only for non-empty classes.
            ValLegendeEnCours = "N=" & Str(NbrPinc)
            If NbrPinc > 0 Then
                Dim ValeurMoyenne As Double = _initialisations.Moyennes(NumClasse)
                ' Means below 1 in magnitude use "0.#0" so the leading zero is kept; larger ones
                ' use "#.#0".
                If Math.Abs(ValeurMoyenne) < 1 Then
                    ValLegendeEnCours = ValLegendeEnCours & "  M=" & Format(ValeurMoyenne, "0.#0")
                Else
                    ValLegendeEnCours = ValLegendeEnCours & "  M=" & Format(ValeurMoyenne, "#.#0")
                End If
                Dim ValeurEcart As Double = _initialisations.EcartTypes(NumClasse)
                ' A negative deviation is left out of the line.
                If ValeurEcart >= 0 Then
                    ValLegendeEnCours = ValLegendeEnCours & "  S=" & Format(ValeurEcart, "0.#0")
                End If
            End If

            _initialisations.AffichageCarte.DrawString(ValLegendeEnCours, FontLegendePetit, BrushCoul, Posx, Posy)

            Posx = PoscarreX
            Posy = NumPinceau + PosYLegendeEnCours * 0.5
            ' The swatch is filled with the class's brush from PinceauxChoro and outlined in
            ' black. With PosYLegendeEnCours≈13.3, its top sits 6.7 below the baseline, the next
            ' baseline is 16 below that top, and the boundary text sits 2.7 above the new
            ' baseline: about 22.7 pixels per class.
            _initialisations.AffichageCarte.FillRectangle(_initialisations.PinceauxChoro(NumClasse), New Rectangle(Posx, Posy, PosXColor, PosYLegendeEnCours))

            _initialisations.AffichageCarte.DrawRectangle(CoulCarre, New Rectangle(Posx, Posy, PosXColor, PosYLegendeEnCours))


            NumPinceau = Posy + PosYLegendeEnCours * 1.2
            Posy = NumPinceau - PosYLegendeEnCours * 0.2

            Posx = PoscarreX + PosXColor * 1.2
            BrushCoul.Dispose()
            BrushCoul = New Drawing.SolidBrush(Drawing.Color.Black)
            PosDensite = InStr(1, UCase(LireDonnees.Fform1.ListBox1.SelectedItem), "DENSI")
            If PosDensite = 0 Then
                PosDensite = InStr(1, UCase(LireDonnees.Fform1.ListBox1.SelectedItem), "DICHT")
            End If
            If PosDensite > 0 Then
                Try
                    ValeurEnCours = Math.Exp(_initialisations.Born(CInt((NumClasse - 1))))
                Catch ex As Exception
                End Try
            Else
                ValeurEnCours = _initialisations.Born(CInt((NumClasse - 1)))
            End If
            _initialisations.AffichageCarte.DrawString(ValeurFormat(ValeurEnCours), FontLegendePetit, BrushCoul, Posx, Posy)
        Next

        'confine
        If _initialisations.Effectifs(CInt(0)) > 0 Then
            ' Reached only when class 0 has members. It adds an unfilled outlined box labelled
            ' with resource R221 below the last class.
            Posx = PoscarreX
            Posy = NumPinceau + PosYLegendeEnCours * 0.5
            _initialisations.AffichageCarte.DrawRectangle(CoulCarre, New Rectangle(Posx, Posy, PosXColor, PosYLegendeEnCours))

            NumPinceau = Posy + PosYLegendeEnCours * 1.2
            Posy = NumPinceau - PosYLegendeEnCours * 0.8

            Posx = PoscarreX + PosXColor * 1.2
            BrushCoul.Dispose()
            BrushCoul = New Drawing.SolidBrush(Drawing.Color.Black)
            _initialisations.AffichageCarte.DrawString(_initialisations.RechercheResource("R221"), FontLegendePetit, BrushCoul, Posx, Posy)
        End If

        Dim RectangleContourLegendeAutoCor As Rectangle
        ' The autocorrelation table needs CheckBox19 ticked and a ratio colour variable: either
        ' Choro+Cercles with a TypeRapport variable, or Choro_VariableRapport. It also needs a
        ' neighbourhood order above 0. AutocorrelationCalculCoefficients is called before
        ' AutoCorrMoran and AutoCorrGeary are read.
        If LireDonnees.Fform1.CheckBox19.Checked = True Then
            If (_initialisations.TypeCarteEnCours = "Choro+Cercles" And _initialisations.TypeStat(_initialisations.NumVarSelectCouleur) = "TypeRapport") Or _initialisations.TypeCarteEnCours = "Choro_VariableRapport" Then
                Posx = PoscarreX + 3
                If _initialisations.OrdreVoisinageEnCours > 0 Then
                    Autocorrelation.AutocorrelationCalculCoefficients()

                    If _initialisations.YaAffichageMultiple = False Then
                        Posy = Posy + 15
                    Else
                        Posy = Posy + 2
                    End If
                    ' The table gets a fixed-size frame, 120×135 (95×128 in multiple display),
                    ' placed 7 pixels below the current y and 3 pixels left of the text.
                    RectangleContourLegendeAutoCor.Y = Posy + 7
                    RectangleContourLegendeAutoCor.X = Posx - 3
                    If _initialisations.YaAffichageMultiple = False Then
                        RectangleContourLegendeAutoCor.Height = 135
                        RectangleContourLegendeAutoCor.Width = 120
                    Else
                        RectangleContourLegendeAutoCor.Height = 128
                        RectangleContourLegendeAutoCor.Width = 95
                    End If

                    _initialisations.AffichageCarte.DrawRectangle(Pens.Black, RectangleContourLegendeAutoCor)

                    Posy = Posy + 9

                    Dim ValLegendeEnCours1 As String = ""
                    Dim ValLegendeEnCours2 As String = ""
                    ValLegendeEnCours1 = _initialisations.RechercheResource("R218") & vbNewLine & _initialisations.RechercheResource("R220")

                    ValLegendeEnCours2 = _initialisations.RechercheResource("R219")

                    _initialisations.AffichageCarte.DrawString(ValLegendeEnCours1, FontLegendePetit, BrushCoul, Posx, Posy)
                    If _initialisations.YaAffichageMultiple = False Then
                        Posy = Posy + 22
                    Else
                        Posy = Posy + 18
                    End If
                    _initialisations.AffichageCarte.DrawString(ValLegendeEnCours2, FontLegendePetit, BrushCoul, Posx, Posy)

                    Dim ValAutocorLigneEnCours As String
                    Dim ValEcartTypeEnCours As String
                    Dim ValEcartTypeEnCours2 As String

                    ' One row per neighbourhood order: the order number, the Moran value and the
                    ' Geary value, separated by runs of spaces that keep the columns roughly
                    ' aligned.
                    For lb = 1 To _initialisations.OrdreVoisinageEnCours
                        Posy = Posy + 10
                        ValAutocorLigneEnCours = Format(CDbl(lb), "##")
                        ' Orders below 10 get three leading spaces and others get one, so the
                        ' numbers line up on the right.
                        If lb < 10 Then ValAutocorLigneEnCours = "   " & ValAutocorLigneEnCours Else ValAutocorLigneEnCours = " " & ValAutocorLigneEnCours
                        Dim ValAutocorrelationLagEnCours As Double = _initialisations.AutoCorrMoran(lb)
                        ' -1.0E+99 and NaN mark a value that cannot be shown; it is written as
                        ' "xxxx".
                        If ValAutocorrelationLagEnCours <> -1.0E+99 And Not Double.IsNaN(ValAutocorrelationLagEnCours) Then
                            ValEcartTypeEnCours = Format(ValAutocorrelationLagEnCours, "##0.00")
                            ' Both decimal separators are tested because Format follows the
                            ' current culture. A zero result gets an extra leading space.
                            If ValEcartTypeEnCours = "0.00" Or ValEcartTypeEnCours = "0,00" Then ValEcartTypeEnCours = " " & ValEcartTypeEnCours
                        Else
                            ValEcartTypeEnCours = "xxxx  "
                        End If
                        Dim EspaceMoran As String
                        ' Negative values get one space less so that the minus sign takes its
                        ' place. The -1.0E+99 marker counts as non-negative because its text
                        ' "xxxx" has no sign.
                        If ValAutocorrelationLagEnCours >= 0 Or ValAutocorrelationLagEnCours = -1.0E+99 Then
                            EspaceMoran = "       "
                        Else
                            EspaceMoran = "      "
                        End If

                        Dim AutocorrelationLagGearyEnCours As Double = _initialisations.AutoCorrGeary(lb)
                        If AutocorrelationLagGearyEnCours <> -1.0E+99 And Not Double.IsNaN(AutocorrelationLagGearyEnCours) Then
                            ValEcartTypeEnCours2 = Format(AutocorrelationLagGearyEnCours, "##0.00")
                            ValEcartTypeEnCours2 = ValEcartTypeEnCours2 & " "
                        Else
                            ValEcartTypeEnCours2 = "xxxx"
                        End If
                        Dim ValeurEnCours2 As String
                        ' The Geary column uses the same alignment rule, with a wider gap before
                        ' it.
                        If AutocorrelationLagGearyEnCours >= 0 Or AutocorrelationLagGearyEnCours = -1.0E+99 Then
                            ValeurEnCours2 = "          "
                        Else
                            ValeurEnCours2 = "         "
                        End If

                        Dim ValAutocorrelationEnCours As String
                        ValAutocorrelationEnCours = ValAutocorLigneEnCours & EspaceMoran & ValEcartTypeEnCours & ValeurEnCours2 & ValEcartTypeEnCours2

                        _initialisations.AffichageCarte.DrawString(ValAutocorrelationEnCours, FontLegendePetit, BrushCoul, Posx, Posy)
                    Next
                End If
            End If
        End If
        BrushCoul.Dispose()
        CoulCarre.Dispose()
        FontLegendeGrand.Dispose()
        FontLegendePetit.Dispose()
        ' Callers can continue below the legend from these values. The y value is 10 above the
        ' last text position, which is the last boundary, class 0 label or table row drawn.
        _initialisations.LegendeLastXEcran = CInt(PoscarreX)
        _initialisations.LegendeLastYEcran = Posy - 10
    End Sub


    ''' <summary>
    ''' Maps a class number to a brush index. The two are identical, so class k uses
    ''' PinceauxChoro(k).
    ''' </summary>
    Sub CouleurChoroReperer(ByVal ClasseEnCours As Integer, ByRef NumPinceau As Integer)
        NumPinceau = ClasseEnCours
    End Sub


    ''' <summary>
    ''' Draws a WhiteSmoke frame from the origin and calls IdentiteEcrireTexte, unless
    ''' EMFsansLegende is set. On a single display the frame spans 74 % of the form width and the
    ''' form height minus 130. On a multiple display it spans half the width left beside GroupBox3
    ''' and 45 % of the height minus 10; for example, a form 1200 wide with GroupBox3 200 wide gives
    ''' a frame 500 wide.
    ''' </summary>
    Sub C0_CadreTracer()

        Dim CoulCarre As Object = New Pen(Drawing.Color.WhiteSmoke)
        Dim Posx, Posy As Integer

        Posx = LireDonnees.Fform1.Width * 0.74
        Posy = LireDonnees.Fform1.Height - 130
        If _initialisations.YaAffichageMultiple = True Then
            Dim PleinEcranX As Integer = LireDonnees.Fform1.Width - LireDonnees.Fform1.GroupBox3.Width
            Dim PleinEcranY As Integer = LireDonnees.Fform1.Height - 10
            Posx = PleinEcranX * 0.5
            Posy = PleinEcranY * 0.45
        End If

        If _initialisations.EMFsansLegende = False Then
            _initialisations.AffichageCarte.DrawRectangle(CoulCarre, New Rectangle(0, 0, Posx, Posy))
            IdentiteEcrireTexte()
        End If
        CoulCarre.Dispose()

    End Sub

End Module
