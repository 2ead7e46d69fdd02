' Draws the legend for a proportional-circle map onto the shared AffichageCarte surface. Fill and
' outline colours come from the checked controls in Panel8 and Panel9, and sizes depend on
' YaAffichageMultiple and on whether output goes to a metafile or the screen. Six legend slots are
' each read from three consecutive Panel7 controls: one gives the CarteEnCercles index, and the
' other two receive the value and the name. Every slot is copied into LegendeCarteCercle. Only
' checked slots are drawn, along with PostScript colour strings, as circles stacked down a common
' vertical axis with value and name labels. In signed mode, two red and blue key bars follow.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System
Imports Microsoft.VisualBasic

Partial Module TraceCarte

    '***********************************************************************
    '
    '
    '       CERCLES PROPORTIONNELS - LÉGENDES
    '
    '
    '***********************************************************************
    Private Sub C3e_CerclesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)
        Dim GrPg As New GraphicsPath()
        Dim CouleursGradient As Color() = New Color(0) {}

        ' Text sizes are in pixels (GraphicsUnit.Pixel below), so a multiple display simply gets 2
        ' pixels smaller text.
        Dim TaillePolice, TaillePoliceInfo As Long
        If YaAffichageMultiple = False Then
            TaillePolice = 11
            TaillePoliceInfo = 9
        Else
            TaillePolice = 9
            TaillePoliceInfo = 7
        End If
        Dim PoliceL As New Font("Arial", TaillePolice, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim PoliceInfo As New Font("Arial", TaillePoliceInfo, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim Noir As New SolidBrush(Color.Black)
        Dim Blanc As New SolidBrush(Color.White)
        Dim Bleu As New SolidBrush(Color.Blue)
        Dim Rouge As New SolidBrush(Color.Red)
        Dim PinceauNoir As New Pen(Color.Black)
        Dim PinceauBlanc As New Pen(Color.White)
        Dim PinceauBleu As New Pen(Color.Blue)
        Dim PinceauRouge As New Pen(Color.Red)
        Dim PinceauRougeContour As New SolidBrush(Color.Red)
        Dim PinceauNoirContour As New Pen(Color.Black)
        Dim PinceauContourPoliceLegende As New Pen(Color.Black)
        Dim PinceauGris As New SolidBrush(Color.LightGray)

        Dim Z As Object

        '------------- Recherche de la couleur de remplissage des disques
        For Each Z In Fform1.Panel8.Controls
            ' Z is late-bound, so any Panel8 control must expose Checked and BackColor. The first
            ' checked one decides the disc fill and the outline colour of plain rings, and if none
            ' is checked both stay red.
            If Z.checked = True Then
                PinceauRougeContour.Color = Z.backcolor
                PinceauContourPoliceLegende.Color = Z.backcolor
                Exit For
            End If
        Next
        ' CerclesColores maps ignore the Panel8 choice and always use black for these two colours.
        If TypeCarteEnCours = "CerclesColores" Then
            PinceauRougeContour.Color = Color.Black
            PinceauContourPoliceLegende.Color = Color.Black
        End If

        '------------- Recherche de la couleur de remplissage des circonférences
        For Each Z In Fform1.Panel9.Controls
            If Z.checked = True Then
                PinceauNoirContour.Color = Z.backcolor
                Exit For
            End If
        Next
        ' When the circumference colour equals the disc colour, the outline is switched to white
        ' so the edge stays visible. CerclesColores is excluded because its disc colour was forced
        ' to black above.
        If PinceauNoirContour.Color = PinceauRougeContour.Color And TypeCarteEnCours <> "CerclesColores" Then
            PinceauNoirContour.Color = Color.White
        End If

        Dim CouleurPSPinceauNoir As String = CouleurGdiToPostscriptContours(PinceauNoirContour.Color)


        ' PostScript strings are computed once here and stored per slot later, so an export can
        ' redraw the legend with the same colours that GDI used on screen.
        Dim CouleurPs00 As String = "0 0 0 0 k"
        Dim CouleurPSBleu As String = CouleurGdiToPostscriptSurface(Bleu.Color)
        Dim CouleurPsRouge As String = CouleurGdiToPostscriptSurface(Rouge.Color)
        Dim CouleurPsGris As String = CouleurGdiToPostscriptSurface(PinceauGris.Color)
        Dim CouleurPSPinceauBleu As String = CouleurGdiToPostscriptContours(PinceauBleu.Color)
        Dim CouleurPSPinceauRouge As String = CouleurGdiToPostscriptContours(PinceauRouge.Color)
        Dim CouleurPSPinceauRougeContour As String = CouleurGdiToPostscriptSurface(PinceauRougeContour.Color)
        CouleurPSPinceauNoir = CouleurGdiToPostscriptContours(PinceauNoirContour.Color)
        Dim CouleurPSPinceauNoirContour As String = CouleurGdiToPostscriptContours(PinceauContourPoliceLegende.Color)

        ' Metafile output gets 0.3-wide outlines, while the screen gets 1-pixel outlines. Any
        ' other TypeAffichage value leaves the widths as the pens were created. The wide legend
        ' ring pen is 4, or 2 in multiple display, in both modes.
        Select Case TypeAffichage
            Case "MetaFile"
                PinceauBlanc.Width = 0.3
                PinceauNoirContour.Width = 0.3
                If YaAffichageMultiple = False Then
                    PinceauContourPoliceLegende.Width = 4
                Else
                    PinceauContourPoliceLegende.Width = 2
                End If
            Case "Ecran"
                PinceauBlanc.Width = 1
                PinceauNoirContour.Width = 1
                If YaAffichageMultiple = False Then
                    PinceauContourPoliceLegende.Width = 4
                Else
                    PinceauContourPoliceLegende.Width = 2
                End If
        End Select


        ' MaXLeg drives the key-bar size at the end: bar width is 4 % of MaXLeg. For example, a
        ' 1000-pixel form gives MaXLeg 500 and bars 20 wide. MaYLeg and HauteurBatonLeg set here
        ' are not read again in this routine.
        Dim MaXLeg As Integer = Fform1.Width * 0.5
        Dim MaYLeg As Integer = Fform1.Height - 130
        Dim LargeurBatonLeg As Double = MaXLeg / 100 * 4
        Dim HauteurBatonLeg As Double = LargeurBatonLeg / 3 * 2
        Dim Position_X_Legende_Initiale As Double = Fform1.Width * 0.55
        Dim Position_Y_Legende_Initiale As Double = 15

        ' In multiple display everything is halved, so the 1000-pixel example gives bars 10 wide
        ' and the legend starts at x 275, 2 pixels from the top.
        If YaAffichageMultiple Then
            MaXLeg = MaXLeg / 2
            MaYLeg = MaYLeg / 2
            LargeurBatonLeg = LargeurBatonLeg / 2
            HauteurBatonLeg = HauteurBatonLeg / 2
            Position_X_Legende_Initiale = Position_X_Legende_Initiale / 2
            Position_Y_Legende_Initiale = 2
        End If

        Dim X, Y As Integer
        ' For Choro+Cercles and CerclesColores the legend starts at the stored
        ' LegendeLastXEcran/LegendeLastYEcran position, 15 pixels higher in multiple display.
        ' Every other map type uses the fixed initial position.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles", "CerclesColores"
                X = LegendeLastXEcran
                Y = LegendeLastYEcran
                If YaAffichageMultiple Then Y = Y - 15
            Case Else
                X = Position_X_Legende_Initiale
                Y = Position_Y_Legende_Initiale
        End Select

        ' The title is the selected ListBox4 item, and the circles start 20 pixels below it, or 10
        ' in multiple display.
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, PoliceL, Noir, X, Y)
        If YaAffichageMultiple = False Then
            Y = Y + 20
        Else
            Y = Y + 10
        End If

        ' The last element of CarteEnCercles supplies the reference radius. All circles are
        ' centred horizontally on X plus this radius, and its value sets the label column.
        Dim MaxCercle As Long = UBound(CarteEnCercles)
        Dim RayonMaxCercleEcran As Double = CarteEnCercles(MaxCercle).RayonCercleEcran
        Dim ValeurAbsolue As Double

        ' A zero reference radius skips everything below the title, including the
        ' LegendeCarteCercle updates and the key bars.
        If RayonMaxCercleEcran <> 0 Then
            ValeurAbsolue = Math.Round(CarteEnCercles(MaxCercle).ValeurStatCercleAbs, 0)
            Dim TailleValeurAbsolue = AffichageCarte.MeasureString(RTrim(Str(ValeurAbsolue)), PoliceInfo)
            ' Y now sits one reference radius below the title, so a circle of that radius drawn
            ' with its top at Y minus its radius touches the title block.
            Y = Y + RayonMaxCercleEcran

            Dim YLib As Integer = 0 '...Coordonnée Y de chaque rectangle d'information du cercle
            ' The value labels are right-aligned on XLib and the names start at XLib plus 2. XLib
            ' is the right edge of the widest circle, plus 2, plus the measured width of the
            ' reference value. With X 100, radius 20 and a value 25 pixels wide, XLib is 167.
            Dim XLib As Integer = X + (RayonMaxCercleEcran * 2) + 2 '...Coordonnée X de chaque rectangle d'information

            '...Taille de la chaine Texte d'information "12345 [12345:Rennodex]"
            XLib = XLib + TailleValeurAbsolue.width
            Dim j As Integer = 0
            Dim NumCercle As Long
            Dim NomCercle As String = ""
            Dim RayonCercleEcran As Double
            ' Slot n uses Panel7 controls 3n, 3n+1 and 3n+2, so j is simply 3 times NumCercle. The
            ' panel therefore needs at least 18 controls in this order.
            For NumCercle = 0 To 5
                Select Case NumCercle
                    Case Is = 0
                        j = 0
                    Case Is = 1
                        j = 3
                    Case Is = 2
                        j = 6
                    Case Is = 3
                        j = 9
                    Case Is = 4
                        j = 12
                    Case Is = 5
                        j = 15
                End Select

                Z = Fform1.Panel7.Controls(j + 1)
                ' Control j+1 holds the CarteEnCercles index shown in this slot. Val turns a
                ' non-numeric value into 0, which selects the first circle.
                Dim NumeroCercle As Long = Val(Z.value)
                With CarteEnCercles(NumeroCercle)

                    '...Composer la valeur statistique [4] puis le nom du cercle [SUD:RENNODEX]
                    Z = Fform1.Panel7.Controls(j)
                    ' The rounded signed value is written back into control j and also becomes the
                    ' number drawn in the legend.
                    ValeurAbsolue = Math.Round(.ValeurStatCercleSignee, 0)
                    Z.text = ValeurAbsolue

                    Z = Fform1.Panel7.Controls(j + 2)
                    NomCercle = .IdenCercle
                    ' The name is built as IDEN:NAME when a name exists, and as IDEN alone
                    ' otherwise. The colon is turned into a space only for the drawn label further
                    ' down.
                    If .NomCercle <> "" Then NomCercle = NomCercle & ":" & .NomCercle
                    Z.text = NomCercle

                    '...Inscrire ces informations dans LegendeCarteCercle
                    LegendeCarteCercle(NumCercle).RayonCercleAI = .RayonCercleAI
                    LegendeCarteCercle(NumCercle).ValeurStatCercleSignee = ValeurAbsolue
                    LegendeCarteCercle(NumCercle).PositionCercle = NumeroCercle
                    LegendeCarteCercle(NumCercle).NomCercle = NomCercle
                    LegendeCarteCercle(NumCercle).Disque = .Disque

                    RayonCercleEcran = .RayonCercleEcran

                    Z = Fform1.Panel7.Controls(j)

                    ' Only checked slots are drawn and advance Y. Unchecked slots leave no gap.
                    If Z.checkstate = CheckState.Checked Then
                        ' Each circle's top is Y minus its radius, and the next Y is its top plus
                        ' its diameter, which puts each following circle's centre on the previous
                        ' circle's lowest point. From Y 55 with radii 20, 10 and 5, the tops are
                        ' 35, 65 and 80.
                        Y = Y - RayonCercleEcran
                        Dim BasdeW As Integer = Y
                        ' YLib holds the previous circle's top. If the new top is within 11 pixels
                        ' of it, the circle is pushed 8 pixels down so the labels do not overlap.
                        ' After a top at 80, a radius-2 circle would start at 88, a gap of 8, and
                        ' is moved to 96. For the first slot YLib is 0, so only a top within 11
                        ' pixels of the surface edge is shifted.
                        If BasdeW - YLib <= 11 Then
                            BasdeW = BasdeW + 8
                        Else
                            BasdeW = BasdeW
                        End If
                        YLib = BasdeW

                        ' XL offsets smaller circles so they share the reference circle's vertical
                        ' centre line.
                        Dim XL As Integer = X + RayonMaxCercleEcran - RayonCercleEcran
                        Dim RayonCercleEcran2 As Integer = RayonCercleEcran * 2

                        ' In signed mode the colour follows the sign: zero and positive values are
                        ' red, negative values are blue.
                        If Negatif_Positif Then

                            ' With RadioButton52 checked, the disc is filled with a gradient from
                            ' white to red or blue. The gradient centre is set to the top-left
                            ' corner of the bounding square. These gradient branches assign no
                            ' PostScript colours, so those LegendeCarteCercle fields keep whatever
                            ' they held before.
                            If Fform1.RadioButton52.Checked Then
                                GrPg.Reset()
                                GrPg.AddEllipse(XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)

                                If LegendeCarteCercle(NumCercle).ValeurStatCercleSignee >= 0 Then      ' Rouge
                                    Dim PthGrBrushR As New PathGradientBrush(GrPg)
                                    Dim CentrR As New PointF()
                                    CentrR.X = XL
                                    CentrR.Y = BasdeW
                                    PthGrBrushR.CenterPoint = CentrR
                                    PthGrBrushR.CenterColor = Color.White
                                    CouleursGradient(0) = Rouge.Color
                                    PthGrBrushR.SurroundColors = CouleursGradient
                                    AffichageCarte.FillEllipse(PthGrBrushR, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                    ' Each gradient brush is created per circle and disposed right
                                    ' after use. GrPg is reset every time so it only holds the
                                    ' current ellipse.
                                    PthGrBrushR.Dispose()
                                Else                                                                   'Bleu
                                    Dim PthGrBrushB As New PathGradientBrush(GrPg)
                                    Dim CentrB As New PointF()
                                    CentrB.X = XL
                                    CentrB.Y = BasdeW
                                    PthGrBrushB.CenterPoint = CentrB
                                    PthGrBrushB.CenterColor = Color.White
                                    CouleursGradient(0) = Bleu.Color
                                    PthGrBrushB.SurroundColors = CouleursGradient
                                    AffichageCarte.FillEllipse(PthGrBrushB, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                    PthGrBrushB.Dispose()
                                End If

                                AffichageCarte.DrawEllipse(PinceauNoirContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                            Else
                                If CarteEnCercles(NumeroCercle).Disque Then
                                    Select Case TypeCarteEnCours
                                        ' On coloured and multiple circle maps, signed discs are
                                        ' grey, and the sign is shown only by the red or blue
                                        ' outline.
                                        Case "CerclesColores", "CerclesMultiples"
                                            If LegendeCarteCercle(NumCercle).ValeurStatCercleSignee >= 0 Then      ' Rouge
                                                AffichageCarte.FillEllipse(PinceauGris, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPsGris
                                                AffichageCarte.DrawEllipse(PinceauRouge, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauRouge


                                            Else                                                                   'Bleu

                                                AffichageCarte.FillEllipse(PinceauGris, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPsGris
                                                AffichageCarte.DrawEllipse(PinceauBleu, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauBleu  'Non blanc

                                            End If
                                        Case Else
                                            If LegendeCarteCercle(NumCercle).ValeurStatCercleSignee >= 0 Then      ' Rouge
                                                AffichageCarte.FillEllipse(Rouge, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPsRouge
                                                AffichageCarte.DrawEllipse(PinceauNoirContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauNoir
                                            Else                                                                   'Bleu
                                                AffichageCarte.FillEllipse(Bleu, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPSBleu
                                                AffichageCarte.DrawEllipse(PinceauNoirContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                                LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauNoir
                                            End If
                                    End Select
                                Else
                                    ' A circle whose Disque flag is off is drawn as a white disc
                                    ' with a thick red or blue ring. The width set here stays on
                                    ' PinceauRouge or PinceauBleu for the rest of this call,
                                    ' including any later grey-disc slot that outlines with the
                                    ' same pen.
                                    If LegendeCarteCercle(NumCercle).ValeurStatCercleSignee >= 0 Then      ' Rouge
                                        AffichageCarte.FillEllipse(Blanc, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                        LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPs00
                                        If YaAffichageMultiple = False Then
                                            PinceauRouge.Width = 4
                                        Else
                                            PinceauRouge.Width = 2
                                        End If
                                        AffichageCarte.DrawEllipse(PinceauRouge, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                        LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauRouge
                                    Else                                                                   'Bleu
                                        AffichageCarte.FillEllipse(Blanc, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                        LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPs00
                                        If YaAffichageMultiple = False Then
                                            PinceauBleu.Width = 4
                                        Else
                                            PinceauBleu.Width = 2
                                        End If

                                        AffichageCarte.DrawEllipse(PinceauBleu, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                        LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauBleu

                                    End If

                                End If


                            End If
                        Else
                            ' In unsigned mode, a disc takes the Panel8 colour, with the Panel9
                            ' outline. Coloured and multiple circle maps use grey instead, and
                            ' Disque off gives a white disc with the wide ring pen.
                            If CarteEnCercles(NumeroCercle).Disque Then
                                If Fform1.RadioButton52.Checked Then
                                    GrPg.Reset()
                                    GrPg.AddEllipse(XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                    Dim PthGrBrush As New PathGradientBrush(GrPg)
                                    Dim Centr As New PointF()
                                    Centr.X = XL
                                    Centr.Y = BasdeW
                                    PthGrBrush.CenterPoint = Centr
                                    PthGrBrush.CenterColor = Color.White
                                    CouleursGradient(0) = PinceauRougeContour.Color
                                    PthGrBrush.SurroundColors = CouleursGradient
                                    AffichageCarte.FillEllipse(PthGrBrush, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                    PthGrBrush.Dispose()
                                Else
                                    Select Case TypeCarteEnCours
                                        Case "CerclesColores", "CerclesMultiples"
                                            AffichageCarte.FillEllipse(PinceauGris, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                            LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPsGris
                                            AffichageCarte.DrawEllipse(PinceauNoirContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                            LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauNoir
                                        Case Else
                                            AffichageCarte.FillEllipse(PinceauRougeContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                            LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPSPinceauRougeContour
                                            AffichageCarte.DrawEllipse(PinceauNoirContour, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                            LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauNoir
                                    End Select

                                End If
                            Else
                                AffichageCarte.FillEllipse(Blanc, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                LegendeCarteCercle(NumCercle).CouleurDisquePost = CouleurPs00
                                AffichageCarte.DrawEllipse(PinceauContourPoliceLegende, XL, BasdeW, RayonCercleEcran2, RayonCercleEcran2)
                                LegendeCarteCercle(NumCercle).CouleurCirconferencePost = CouleurPSPinceauNoirContour
                            End If


                        End If

                        '...Inscrire une information sur la droite du cercle
                        TailleValeurAbsolue = AffichageCarte.MeasureString(RTrim(Str(ValeurAbsolue)), PoliceInfo)
                        ' The value is right-aligned on XLib and the bracketed name follows 2
                        ' pixels to its right. Both are drawn 3 pixels above the circle's centre
                        ' line.
                        Dim Valeur As Integer = XLib - TailleValeurAbsolue.width
                        Dim NombreACafficher As String = Str(ValeurAbsolue)
                        AffichageCarte.DrawString(NombreACafficher, PoliceInfo, Noir, Valeur, (BasdeW + RayonCercleEcran - 3))
                        NomCercle = Replace(NomCercle, ":", " ")
                        NombreACafficher = " [" & NomCercle & "]"
                        AffichageCarte.DrawString(NombreACafficher, PoliceInfo, Noir, XLib + 2, (BasdeW + RayonCercleEcran - 3))

                        '...Préparer la ligne suivante
                        Y = BasdeW + RayonCercleEcran2
                    End If
                End With
            Next NumCercle
            ' Panel7 is shown again after its value and name controls have been refreshed for
            ' every slot.
            Fform1.Panel7.Show()

            ' The key bars come only in signed mode and start below the last drawn circle. Their
            ' height is 2/5 of their width, unlike the 2/3 ratio set earlier. With a width of 20
            ' the height is 8, the small gap 4 and the large gap 5.6.
            If Negatif_Positif = True Then

                '...Baton positif
                LargeurBatonLeg = MaXLeg / 100 * 4
                HauteurBatonLeg = LargeurBatonLeg / 5 * 2
                Dim EcartBatonPetit As Double = HauteurBatonLeg * 0.5
                Dim EcartBatonGrand As Double = HauteurBatonLeg * 0.7
                ' Key texts start at 1.2 bar widths to the right of X, which is x 124 when X is
                ' 100 and the bar is 20 wide.
                Dim TexteX As Integer = X + LargeurBatonLeg * 1.2

                '...Composer texte supérieur
                For NumCercle = 1 To 2
                    Y = Y + EcartBatonGrand
                    Dim TexteLegende As String = ""
                    Select Case NumCercle
                        Case Is = 1
                            TexteLegende = RechercheResource("R222")
                        Case Is = 2
                            TexteLegende = RechercheResource("R223")
                    End Select
                    '...Composer texte en bas
                    AffichageCarte.DrawString(TexteLegende, PoliceInfo, Noir, TexteX, Y + 5)

                    '...Composer baton
                    Y = Y + EcartBatonPetit

                    Select Case NumCercle
                        Case Is = 1
                            AffichageCarte.FillRectangle(Rouge, New Rectangle(X, Y, LargeurBatonLeg, HauteurBatonLeg))
                        Case Is = 2
                            AffichageCarte.FillRectangle(Bleu, New Rectangle(X, Y, LargeurBatonLeg, HauteurBatonLeg))
                    End Select
                    ' Both bars get the same thin black border, whatever the colours chosen in
                    ' Panel8 and Panel9.
                    AffichageCarte.DrawRectangle(PinceauNoir, New Rectangle(X, Y, LargeurBatonLeg, HauteurBatonLeg))

                    Y = Y + EcartBatonGrand
                Next
            End If
        End If
    End Sub

End Module
