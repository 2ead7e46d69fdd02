' Draws the legend for a proportional-circle map onto AffichageCarte: a title, then up to six
' sample circles, each with its rounded value and its identifier. Colours come from the first
' checked control in Fform1.Panel8 (circle fill) and Panel9 (outline), and sizes from
' YaAffichageMultiple and TypeAffichage. Each of the six rows reads a circle index from a triplet
' of Panel7 controls and writes that circle's value and name back into the triplet. It copies the
' circle's data and Illustrator-style colour strings into LegendeCarteCercle(I), and draws only
' the rows whose Panel7 control is checked. Last, it shows Panel7 and shows or hides Panel10
' depending on Negatif_Positif_Cercles.
Imports System.Runtime.CompilerServices

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices


Partial Module TRACER_CARTES_ECRAN


    ''' <summary>
    ''' TypeAffichage "MetaFile" gives thin 0.3 pens and "Ecran" gives 1-wide pens; any other value
    ''' keeps the pens' default width of 1. The legend starts either at the saved screen position or
    ''' at a column derived from the form width.
    ''' </summary>
    Private Sub C3e_CerclesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)

        '
        ' Légende des cercles
        '
        Dim PoliceTitre As Long, PoliceTexte As Long
        Dim tit, txt As Font
        Dim noir, blanc, bleu, rouge As SolidBrush

        Dim pencontournoir, pencontour, pencontourblanc, penbleu, penrouge As Pen
        Dim pencontourcercles As SolidBrush
        Dim QuadrilleLegende As SolidBrush, Quadrille As Pen
        ' Declared as Object, so members such as checked, backcolor, value, text and checkstate
        ' are bound late and resolved at run time; a control lacking the member throws at that
        ' point.
        Dim collection, c, recup As Object

        Dim AiContoursBidon As String
        Dim AiContours As String
        Dim AiContoursBlanc, AiContoursNoirTitre As String
        Dim AiSurfacesBleues As String
        Dim AiSurfacesRouges As String
        Dim AiSurfacesBlanches As String
        Dim AiContoursBleus As String
        Dim AiContoursRouges As String
        Dim AiSurfacesRougesCercles As String
        Dim AiContoursNoirCercles As String
        Dim flag As Boolean = True
        Dim Rayon As Double
        Dim xlg As Integer
        Dim ylg As Integer
        Dim ValeurArrondie As Double
        Dim PosCercle As Long, RayonEcran As Double, Ecart As Double
        Dim Numero As Long
        Dim gfx As Object
        Dim HautCercle, GaucheCercle, DiametreCercle As Integer

        Dim I As Long
        Dim Cote As Double

        ' A one-element array, so each gradient brush below gets a single surround colour for its
        ' whole ellipse boundary.
        Dim pos(0) As System.Drawing.Color
        Dim pathgradientbrush As PathGradientBrush
        Dim centerpoint As PointF
        Dim xleg As Integer
        Dim graph_path2 As New GraphicsPath()

        '
        ' Initialisations
        '
        If YaAffichageMultiple = False Then
            ' Multiple display shrinks both fonts by 2 points: title 11 to 9, text 9 to 7.
            PoliceTitre = 11
            PoliceTexte = 9
        Else
            PoliceTitre = 9
            PoliceTexte = 7
        End If
        tit = New Font("Arial", PoliceTitre, FontStyle.Bold, GraphicsUnit.Point)
        txt = New Font("Arial", PoliceTexte, FontStyle.Regular, GraphicsUnit.Point)
        noir = New SolidBrush(Color.Black)
        blanc = New SolidBrush(Color.White)
        bleu = New SolidBrush(Color.Blue)
        rouge = New SolidBrush(Color.Red)
        pencontournoir = New Pen(Color.Black)
        pencontourblanc = New Pen(Color.White)
        penbleu = New Pen(Color.Blue)
        penrouge = New Pen(Color.Red)
        pencontourcercles = New SolidBrush(Color.Red)
        pencontour = New Pen(Color.Black)
        Quadrille = New Pen(Color.Black)
        QuadrilleLegende = New SolidBrush(Color.LightGray)

        ' The first checked control in Panel8 sets both the circle fill colour and the thick
        ' Quadrille pen; if none is checked, the red fill and black pen set above remain.
        collection = Fform1.Panel8.Controls
        For Each c In collection
            If c.checked = True Then
                pencontourcercles.Color = c.backcolor
                Quadrille.Color = c.backcolor
                Exit For
            End If
        Next

        ' This runs after the Panel8 loop, so for "CerclesColores" it overrides the user's choice
        ' with black; reversing the two steps would let the panel colour win.
        Select Case _INITIALISATIONS.TypeCarteEnCours
            Case "CerclesColores"
                pencontourcercles.Color = Color.Black
                Quadrille.Color = Color.Black
        End Select


        ' The first checked control in Panel9 sets the thin outline colour; with none checked it
        ' stays black.
        recup = Fform1.Panel9.Controls
        For Each c In recup
            If c.checked = True Then
                pencontour.Color = c.backcolor
                Exit For
            End If
        Next

        ' Fixed colour strings, stored in the same CouleurDisquePost/CouleurCirconferencePost
        ' fields as the converted colours for the white-fill, black-fill and thick black ring
        ' cases.
        AiContoursBidon = "0 0 0 Xa"
        AiContoursBlanc = "1 1 1 Xa"
        AiContoursNoirTitre = "0 0 0 XA"

        ' These conversions come after all colour overrides, so each string matches the brush or
        ' pen actually used for drawing.
        AiSurfacesBleues = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(bleu.Color)
        AiSurfacesRouges = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(rouge.Color)
        AiSurfacesBlanches = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(QuadrilleLegende.Color)

        AiContoursBleus = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(penbleu.Color)
        AiContoursRouges = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(penrouge.Color)
        AiSurfacesRougesCercles = ENREGISTRER_CARTES_AI.CouleurSurfacesGdiToAI(pencontourcercles.Color)

        AiContours = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(pencontour.Color)
        AiContoursNoirCercles = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(Quadrille.Color)


        '
        ' Une faible epaisseur de quadrille suffit !
        '
        ' si trace sur page , trop fort
        '

        Select Case TypeAffichage
            ' Metafile output gets much thinner outlines than the screen. The thick ring pen
            ' Quadrille is 4 wide, or 2 in multiple display.
            Case "MetaFile"
                pencontourblanc.Width = 0.3
                pencontour.Width = 0.3
                If YaAffichageMultiple = False Then
                    Quadrille.Width = 4
                Else
                    Quadrille.Width = 2
                End If
            Case "Ecran"
                pencontourblanc.Width = 1
                pencontour.Width = 1
                If YaAffichageMultiple = False Then
                    Quadrille.Width = 4
                Else
                    Quadrille.Width = 2
                End If
        End Select


        ' The default legend column is 55% of the form width, halved in multiple display; a
        ' 1000-wide form gives 550, or 275.
        Cote = (Fform1.Width) * 0.55
        Ecart = 15
        If YaAffichageMultiple = True Then
            Cote = Cote / 2
            Ecart = 2
        End If


        ' Réinitialisation des coordonnées  de la legende
        ' apres fermeture panel legende
        Select Case TypeCarteEnCours
            ' These map types reuse the last saved screen position of the legend. In multiple
            ' display the legend is raised 15 units.
            Case "Choro+Cercles", "CerclesColores"
                xlg = _INITIALISATIONS.LegendeLastXEcran
                ylg = _INITIALISATIONS.LegendeLastYEcran

                If YaAffichageMultiple = True Then
                    ylg = ylg - 15
                End If

            Case Else
                ' Cote is a Double; assigning it to the Integer xlg rounds it to the nearest
                ' integer, with halves going to the even one.
                xlg = Cote
                ylg = Ecart

        End Select

        '
        ' Titre
        '
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, tit, noir, xlg, ylg)
        ' The title height is not measured, so the next items are placed only 5 units plus the
        ' offsets below, counted from the title's top.
        ylg += 5
        ' affichage retour 1 ligne

        Numero = UBound(_INITIALISATIONS.CarteEnCercles)

        '
        ' Calcul du Rayon max des cercles
        '

        If YaAffichageMultiple = False Then
            ' The reference radius is that of the last CarteEnCercles entry, or of entry 1 when
            ' Negatif_Positif_Cercles is 2. A zero radius ends the routine with only the title
            ' drawn and no panel shown or hidden.
            Rayon = CarteEnCercles(Numero).RayonCercleEcran
            If _INITIALISATIONS.Negatif_Positif_Cercles = 2 Then
                Rayon = CarteEnCercles(1).RayonCercleEcran
            End If

            If Rayon = 0 Then
                Exit Sub

            End If
        ElseIf YaAffichageMultiple = True Then
            ' Same choice of reference radius in multiple display. A zero radius jumps to the
            ' label at the end, which has the same effect as the Exit Sub above.
            Rayon = CarteEnCercles(Numero).RayonCercleEcranMulti
            If _INITIALISATIONS.Negatif_Positif_Cercles = 2 Then
                Rayon = CarteEnCercles(1).RayonCercleEcranMulti
            End If
            If Rayon = 0 Then
                GoTo probleme_rayon_legende
            End If

        End If


        '
        ' Valeur maximale du cercle 1 (sans decimale)
        '
        ValeurArrondie = Round(CarteEnCercles(Numero).ValeurStatCercleAbs, 0)

        '
        ' Place d'écriture de la plus grande valeur
        ' 
        gfx = AffichageCarte.MeasureString(RTrim(Str(ValeurArrondie)), txt)

        ' Before this, the largest absolute value was rounded with Round, which sends halves to
        ' the even number (2.5 gives 2), and its text was measured. Here the first row is pushed
        ' down by 5 plus a third of the reference radius; a radius of 30 adds 15.
        If YaAffichageMultiple = False Then

            ylg = CInt(ylg + 5 + CarteEnCercles(Numero).RayonCercleEcran / 3)

        ElseIf YaAffichageMultiple = True Then

            ylg = CInt(ylg + 5 + CarteEnCercles(Numero).RayonCercleEcranMulti / 3)
        End If

        ' xleg is the right edge of the value column: the left edge plus the reference diameter
        ' and a 2-unit gap, plus the width of the largest value. For example, xlg 500, Rayon 40
        ' and text width 30 give 500 + 80 + 2 + 30 = 612.
        xleg = CInt(xlg + (Rayon * 2) + 2)

        ' Ecart accru de 15 si affichage valeur negative
        ' et positive --> / 2

        If _INITIALISATIONS.Negatif_Positif_Cercles = 2 Then
            ' With two signs the gap becomes 15 instead of 2; the value width is still added
            ' afterwards.
            xleg = CInt(xlg + (Rayon * 2) + 15)
        End If

        xleg = CInt(xleg + gfx.width)
        '
        ' Légende des cercles
        '
        Dim Posi As Integer = 0
        Dim txt2 As String = ""

        ' Panel7 holds six triplets of controls, starting at index 3*I. Control Posi shows the
        ' value and carries the check state, Posi+1 holds the circle index, and Posi+2 shows the
        ' name.
        For I = 0 To 5
            Select Case I
                Case 0
                    Posi = 0
                Case 1
                    Posi = 3
                Case 2
                    Posi = 6
                Case 3
                    Posi = 9
                Case 4
                    Posi = 12
                Case 5
                    Posi = 15
            End Select
            c = Fform1.Panel7.Controls(Posi + 1)

            ' Val yields 0 for text with no leading number, which would select CarteEnCercles(0).
            PosCercle = Val(c.value)

            With CarteEnCercles(PosCercle)

                c = Fform1.Panel7.Controls(Posi)

                ' The rounded signed value is kept in ValeurArrondie for the text drawn after the
                ' circle.
                ValeurArrondie = Round(.ValeurStatCercleSignee, 0)
                ' The rounded signed value becomes the caption of the row's check control.
                c.text = ValeurArrondie


                c = Fform1.Panel7.Controls(Posi + 2)

                ' The name is "Iden:Nom", or only the identifier when NomCercle is empty.
                txt2 = .IdenCercle
                If .NomCercle <> "" Then
                    txt2 = txt2 & ":" & .NomCercle

                End If
                c.text = txt2
            End With

            ' Radius, value, position, name and Disque are recorded for every row, checked or not.
            ' The two colour fields are set only in some drawing branches below; a row that skips
            ' them keeps whatever colours it held before.
            LegendeCarteCercle(I).RayonCercleAI = CarteEnCercles(PosCercle).RayonCercleAI
            LegendeCarteCercle(I).ValeurStatCercleSignee = ValeurArrondie
            LegendeCarteCercle(I).PositionCercle = PosCercle
            LegendeCarteCercle(I).NomCercle = txt2
            LegendeCarteCercle(I).Disque = CarteEnCercles(PosCercle).Disque

            ' le plus grand cercle est toujours celui  de la plus grande valeur
            ' il est calcule en premier en position 1 sur le menu
            ' car trié ordre décroissant sur position menu


            Select Case YaAffichageMultiple
                Case False
                    RayonEcran = CarteEnCercles(PosCercle).RayonCercleEcran
                Case True
                    RayonEcran = CarteEnCercles(PosCercle).RayonCercleEcranMulti
            End Select

            c = Fform1.Panel7.Controls(Posi)

            ' Unchecked rows draw no circle and do not move ylg down.
            If c.checkstate = CheckState.Checked Then

                ' Rows stack with a 6-unit gap: after a row ends at ylg = 100 with a diameter of
                ' 20, the next circle's top is 106 and ylg becomes 126.
                ylg += 6
                HautCercle = ylg
                ' Each circle is centred on the column xlg + Rayon. For example, Rayon 40 and
                ' RayonEcran 10 give a left edge of xlg + 30 and a diameter of 20.
                GaucheCercle = xlg + Rayon - RayonEcran

                ' DiametreCercle is an Integer, so a fractional screen radius is rounded once
                ' doubled; 10.3 gives 21.
                DiametreCercle = RayonEcran * 2

                ' 1 means a single sign: filled circles use the Panel8 colour and hollow ones are
                ' white with the thick Quadrille ring. 2 and 3 colour each circle by the sign of
                ' its value.
                Select Case _INITIALISATIONS.Negatif_Positif_Cercles
                    Case 1

                        If CarteEnCercles(PosCercle).Disque = True Then
                            ' With RadioButton52 checked, the fill shades from white at the centre
                            ' to the chosen colour at the edge, and no colour strings are
                            ' recorded.
                            If Fform1.RadioButton52.Checked = True Then
                                ' The single GraphicsPath is reused across rows, so Reset must
                                ' clear the previous ellipse before this one is added.
                                graph_path2.Reset()
                                graph_path2.AddEllipse(GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)

                                ' afinement de la couleur du losange
                                pathgradientbrush = New System.Drawing.Drawing2D.PathGradientBrush(graph_path2)
                                centerpoint.X = GaucheCercle + DiametreCercle / 2
                                centerpoint.Y = HautCercle + DiametreCercle / 2
                                pathgradientbrush.CenterPoint = centerpoint
                                pathgradientbrush.CenterColor = Color.White
                                pos(0) = pencontourcercles.Color

                                pathgradientbrush.SurroundColors = pos

                                ' trace des cercles 
                                AffichageCarte.FillEllipse(pathgradientbrush, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                ' Each row creates a new gradient brush, so it is disposed right
                                ' after filling.
                                pathgradientbrush.Dispose()

                            Else

                                AffichageCarte.FillEllipse(pencontourcercles, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                LegendeCarteCercle(I).CouleurDisquePost = AiSurfacesRougesCercles

                                ' contours noirs fins
                                AffichageCarte.DrawEllipse(pencontour, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                LegendeCarteCercle(I).CouleurCirconferencePost = AiContours
                            End If

                        Else
                            ' trace des cercles 
                            AffichageCarte.FillEllipse(blanc, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                            ' Hollow circles are filled white first so that anything beneath does
                            ' not show inside the ring.
                            LegendeCarteCercle(I).CouleurDisquePost = AiContoursBlanc

                            ' contours noirs epais
                            AffichageCarte.DrawEllipse(Quadrille, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                            LegendeCarteCercle(I).CouleurCirconferencePost = AiContoursNoirCercles

                        End If

                    Case 2, 3

                        ' In gradient mode the centre is white and the edge is red for values of
                        ' zero or more and blue for negatives; the thin outline is drawn on top.
                        If Fform1.RadioButton52.Checked = True Then

                            graph_path2.Reset()
                            graph_path2.AddEllipse(GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)

                            ' afinement de la couleur du losange
                            If _INITIALISATIONS.LegendeCarteCercle(I).ValeurStatCercleSignee >= 0 Then
                                pathgradientbrush = New System.Drawing.Drawing2D.PathGradientBrush(graph_path2)
                                centerpoint.X = GaucheCercle + DiametreCercle / 2
                                centerpoint.Y = HautCercle + DiametreCercle / 2
                                pathgradientbrush.CenterPoint = centerpoint
                                pathgradientbrush.CenterColor = Color.White
                                pos(0) = rouge.Color
                                pathgradientbrush.SurroundColors = pos

                            Else
                                pathgradientbrush = New System.Drawing.Drawing2D.PathGradientBrush(graph_path2)
                                centerpoint.X = GaucheCercle + DiametreCercle / 2
                                centerpoint.Y = HautCercle + DiametreCercle / 2
                                pathgradientbrush.CenterPoint = centerpoint
                                pathgradientbrush.CenterColor = Color.White
                                pos(0) = bleu.Color
                                pathgradientbrush.SurroundColors = pos
                            End If

                            ' trace des cercles 
                            AffichageCarte.FillEllipse(pathgradientbrush, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                            pathgradientbrush.Dispose()

                            ' contours noirs fins
                            AffichageCarte.DrawEllipse(pencontour, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)

                        Else
                            ' Without the gradient, filled circles are plain red or blue with a
                            ' thin outline. Hollow ones are white with a thick coloured ring: red
                            ' 3 wide or blue 4 wide, both 2 in multiple display.
                            If CarteEnCercles(PosCercle).Disque = True Then
                                If LegendeCarteCercle(I).ValeurStatCercleSignee >= 0 Then

                                    ' trace des cercles 
                                    AffichageCarte.FillEllipse(rouge, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurDisquePost = AiSurfacesRouges

                                    ' contours noirs fins
                                    AffichageCarte.DrawEllipse(pencontour, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContours

                                Else
                                    ' trace des cercles 
                                    AffichageCarte.FillEllipse(bleu, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurDisquePost = AiSurfacesBleues

                                    ' contours noirs fins
                                    AffichageCarte.DrawEllipse(pencontour, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContours

                                End If

                            Else

                                ' Void
                                If LegendeCarteCercle(I).ValeurStatCercleSignee >= 0 Then
                                    ' trace des cercles 
                                    AffichageCarte.FillEllipse(blanc, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurDisquePost = AiContoursBlanc
                                    If YaAffichageMultiple = False Then
                                        penrouge.Width = 3
                                    Else
                                        penrouge.Width = 2
                                    End If

                                    ' contours rouges epais
                                    AffichageCarte.DrawEllipse(penrouge, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContoursRouges

                                Else
                                    ' trace des cercles 
                                    AffichageCarte.FillEllipse(blanc, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurDisquePost = AiContoursBlanc
                                    If YaAffichageMultiple = False Then
                                        penbleu.Width = 4
                                    Else
                                        penbleu.Width = 2
                                    End If

                                    ' contours bleus epais
                                    AffichageCarte.DrawEllipse(penbleu, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContoursBleus

                                End If

                            End If
                        End If

                End Select
            End If

            ' carte de type uniquement cercle colores
            If _INITIALISATIONS.TypeCarteEnCours = "CerclesColores" And c.checkstate = CheckState.Checked Then

                ' For "CerclesColores" the circle is drawn again over the one from the branch
                ' above. A filled one becomes black with a 1-wide outline; a hollow one only gets
                ' a 3-wide black ring, so the interior from the earlier drawing stays. c here is
                ' still the row's check control from the Controls(Posi) lookup before the checked
                ' test.
                If CarteEnCercles(PosCercle).Disque = True Then

                    AffichageCarte.FillEllipse(noir, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                    LegendeCarteCercle(I).CouleurDisquePost = AiContoursBidon
                    ' This width persists on pencontour for later rows, so their thin outlines are
                    ' also 1 wide.
                    pencontour.Width = 1
                    AffichageCarte.DrawEllipse(pencontour, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContours
                Else
                    pencontournoir.Width = 3
                    AffichageCarte.DrawEllipse(pencontournoir, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                    LegendeCarteCercle(I).CouleurCirconferencePost = AiContoursNoirTitre
                End If

            End If

            ' Any error while writing the row's text is swallowed. ylg is then not advanced, so
            ' the next row starts relative to the previous position.
            Try
                c = Fform1.Panel7.Controls(Posi)
                If Not c Is Nothing Then
                    If c.checkstate = CheckState.Checked Then
                        ' The width is measured on Str's output, which starts with a space for
                        ' non-negative numbers (Str(25) is " 25"). RTrim removes only trailing
                        ' spaces, so the measured width matches the drawn text, which is
                        ' right-aligned on xleg.
                        gfx = AffichageCarte.MeasureString(RTrim(Str(ValeurArrondie)), txt)
                        Dim dec1 As Integer = xleg - gfx.width

                        Dim txt3 As String = Str(ValeurArrondie)

                        ' The text is centred on the circle, less 3 units: a top of 106 and a
                        ' radius of 10 put it at y 113.
                        AffichageCarte.DrawString(txt3, txt, noir, dec1, CInt(HautCercle + RayonEcran - 3))

                        ' The colon is turned into a space inside brackets, so "A:Nom" is drawn as
                        ' " [A Nom]" just right of the value column.
                        txt2 = Replace(txt2, ":", " ")
                        txt3 = " [" & txt2 & "]"
                        AffichageCarte.DrawString(txt3, txt, noir, xleg + 2, CInt(HautCercle + RayonEcran - 3))

                        ' The next row is placed below the bottom of this circle.
                        ylg = HautCercle + DiametreCercle

                    End If
                End If
            Catch
            End Try
        Next
        ' Panel7 is shown once its captions are updated, and DoEvents lets the form repaint before
        ' Panel10 changes.
        Fform1.Panel7.Show()
        Application.DoEvents()

        ' Panel10 is visible only for single-sign circles; values other than 1, 2 and 3 leave it
        ' as it was.
        Select Case _INITIALISATIONS.Negatif_Positif_Cercles
            Case 1
                Fform1.Panel10.Show()
            Case 2, 3
                Fform1.Panel10.Hide()
        End Select

        Application.DoEvents()

' Target for a zero reference radius in multiple display: the panel updates above are skipped.
probleme_rayon_legende:

    End Sub





End Module
