' Writes Adobe Illustrator-style PostScript for half circles and a proportional-circle legend into
' the open AI stream. Both helpers build four cubic Bézier quarter arcs around a centre. They keep
' the lower pair for Couleur 1 or the upper pair for Couleur 2, and hand the path back through the
' ByRef Texte string. The legend routine opens a layer and writes the title. It then draws one
' half disc per checked legend entry with its value and name, adds one box per variable and closes
' the layer. It relies on module state (FileStreamAI, VariableMaximorum, LegendeCarteCercle, the
' legend Y position), so FileStreamAI must already be open for writing.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design


Partial Module Postscript

    ''' <summary>
    ''' Appends to Texte and never replaces it, using radius 1 for Couleur 1 and radius 2 for
    ''' Couleur 2. When the chosen radius is the larger one, horizontal segments at centre height
    ''' join the other radius's endpoints to this arc. Any other Couleur leaves the radius at zero
    ''' and appends nothing.
    ''' </summary>
    Private Sub EcrireDemiCirconferencePost(ByRef Texte As String, ByVal RayonEnCours1 As Double, ByVal RayonEnCours2 As Double, ByVal XX As Double, ByVal YY As Double, ByVal Couleur As Long)
        Dim RayonEnCours As Double
        Dim Vert, Blan As Double
        Dim PremierPointX, PremierPointY As String
        Dim PremierX, PremierY, Point2X, Point2Y, Point3X, Point3Y As String
        Dim DeuxiemeX, DeuxiemeY, TroisiemeX, TroisiemeY As String
        Dim Bezier1, Bezier2, Bezier3, Bezier4 As String
        Dim Anormal As Boolean = False
        '
        Select Case Couleur
            Case 1
                RayonEnCours = RayonEnCours1
                ' Anormal flags the case where the half drawn here is wider than the other half,
                ' e.g. Couleur 1 with radius 1 = 12 and radius 2 = 8.
                If RayonEnCours1 > RayonEnCours2 Then Anormal = True
            Case 2
                RayonEnCours = RayonEnCours2
                If RayonEnCours2 > RayonEnCours1 Then Anormal = True
        End Select
        ' 0.5523 is the usual factor that places cubic Bézier control points so one curve
        ' approximates a quarter circle. Blan is 1 - 0.5523, so after the shift below YY + Blan
        ' lands exactly Vert below the centre.
        Vert = 0.5523 * RayonEnCours
        Blan = 0.4477 * RayonEnCours
        ' After this shift YY is the bottom of the circle, YY + RayonEnCours its centre and YY + 2
        ' * RayonEnCours its top, so the incoming YY is the centre.
        YY = YY - RayonEnCours
        '
        PremierX = Str(Round(XX + Vert, 1))
        PremierY = Str(Round(YY, 1))
        Point2X = Str(Round(XX + RayonEnCours, 1))
        Point2Y = Str(Round(YY + Blan, 1))
        Point3X = Str(Round(XX + RayonEnCours, 1))
        Point3Y = Str(Round(YY + RayonEnCours, 1))
        '
        Bezier1 = PremierX & " " & PremierY & " " & Point2X & " " & Point2Y & " " & Point3X & " " & Point3Y & " c"
        '
        PremierPointX = Str(Round(XX + RayonEnCours, 1))
        ' Bezier1 runs bottom to right, Bezier2 right to top, Bezier3 top to left and Bezier4 left
        ' to bottom. Each "c" line holds two control points and an end point, and starts from the
        ' current point.
        PremierPointY = Str(Round(YY + RayonEnCours + Vert, 1))
        DeuxiemeX = Str(Round(XX + Vert, 1))
        DeuxiemeY = Str(Round(YY + 2 * RayonEnCours, 1))
        TroisiemeX = Str(Round(XX, 1))
        TroisiemeY = Str(Round(YY + 2 * RayonEnCours, 1))
        Bezier2 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        PremierPointX = Str(Round(XX - Vert, 1))
        PremierPointY = Str(Round(YY + 2 * RayonEnCours, 1))
        DeuxiemeX = Str(Round(XX - RayonEnCours, 1))
        DeuxiemeY = Str(Round(YY + RayonEnCours + Vert, 1))
        TroisiemeX = Str(Round(XX - RayonEnCours, 1))
        TroisiemeY = Str(Round(YY + RayonEnCours, 1))
        Bezier3 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        PremierPointX = Str(Round(XX - RayonEnCours, 1))
        PremierPointY = Str(Round(YY + Blan, 1))
        DeuxiemeX = Str(Round(XX - Vert, 1))
        DeuxiemeY = Str(Round(YY, 1))
        TroisiemeX = Str(Round(XX, 1))
        TroisiemeY = Str(Round(YY, 1))
        Bezier4 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        Select Case Couleur
            ' Moving to the left point and chaining Bezier4 then Bezier1 draws the lower half from
            ' left to right. Texte ends without a line break after the last segment.
            Case 1 ' début
                If Anormal Then
                    ' Trace with XX = 100, radius 1 = 12, radius 2 = 8: move to x 92, line to 88,
                    ' arc to 112, then line to 108, all at centre height.
                    PremierX = Str(Round(XX - RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  m" & vbCrLf
                    PremierX = Str(Round(XX - RayonEnCours, 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  l" & vbCrLf
                Else
                    PremierX = Str(Round(XX - RayonEnCours, 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  m" & vbCrLf

                End If
                Texte = Texte & Bezier4 & vbCrLf & Bezier1
                If Anormal Then
                    Texte = Texte & vbCrLf
                    PremierX = Str(Round(XX + RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  l"
                End If
            Case 2 '  fin
                If Anormal Then
                    ' Mirror of Couleur 1: start right and draw the upper half right to left. With
                    ' radius 1 = 6, radius 2 = 9 and XX = 100, the segments run 106 to 109 before
                    ' the arc and 91 to 94 after it.
                    PremierX = Str(Round(XX + RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  m" & vbCrLf
                    PremierX = Str(Round(XX + RayonEnCours, 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  l" & vbCrLf
                Else
                    PremierX = Str(Round(XX + RayonEnCours, 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  m" & vbCrLf
                End If
                Texte = Texte & Bezier2 & vbCrLf & Bezier3
                If Anormal Then
                    Texte = Texte & vbCrLf
                    PremierX = Str(Round(XX - RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    PremierY = Str(Round(YY + RayonEnCours, 1))
                    Texte = Texte & PremierX & " " & PremierY & "  l"
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Same geometry with a single radius, but Texte is overwritten rather than appended, and a
    ''' final lineto back to the start closes the half disc along its diameter. Example: radius 10
    ''' centred at (100, 50) with Couleur 1 gives "90 50 m", a lower arc through (100, 40) to (110,
    ''' 50), then "90 50 l". For other Couleur values Texte is left unchanged.
    ''' </summary>
    Private Sub EcrireDemiCerclePost(ByRef Texte As String, ByVal RayonEnCours As Double, ByVal XX As Double, ByVal YY As Double, ByVal Couleur As Long)
        Dim Vert, Blan As Double
        Dim PremierPointX, PremierPointY As String
        Dim PremierX, PremierY, Point2X, Point2Y, Point3X, Point3Y As String
        Dim DeuxiemeX, DeuxiemeY, TroisiemeX, TroisiemeY As String
        Dim Bezier1, Bezier2, Bezier3, Bezier4 As String
        '
        Vert = 0.5523 * RayonEnCours
        Blan = 0.4477 * RayonEnCours
        YY = YY - RayonEnCours
        '
        PremierX = Str(Round(XX + Vert, 1))
        PremierY = Str(Round(YY, 1))
        Point2X = Str(Round(XX + RayonEnCours, 1))
        Point2Y = Str(Round(YY + Blan, 1))
        Point3X = Str(Round(XX + RayonEnCours, 1))
        Point3Y = Str(Round(YY + RayonEnCours, 1))
        '
        Bezier1 = PremierX & " " & PremierY & " " & Point2X & " " & Point2Y & " " & Point3X & " " & Point3Y & " c"
        '
        PremierPointX = Str(Round(XX + RayonEnCours, 1))
        PremierPointY = Str(Round(YY + RayonEnCours + Vert, 1))
        DeuxiemeX = Str(Round(XX + Vert, 1))
        DeuxiemeY = Str(Round(YY + 2 * RayonEnCours, 1))
        TroisiemeX = Str(Round(XX, 1))
        TroisiemeY = Str(Round(YY + 2 * RayonEnCours, 1))
        Bezier2 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        PremierPointX = Str(Round(XX - Vert, 1))
        PremierPointY = Str(Round(YY + 2 * RayonEnCours, 1))
        DeuxiemeX = Str(Round(XX - RayonEnCours, 1))
        DeuxiemeY = Str(Round(YY + RayonEnCours + Vert, 1))
        TroisiemeX = Str(Round(XX - RayonEnCours, 1))
        TroisiemeY = Str(Round(YY + RayonEnCours, 1))
        Bezier3 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        PremierPointX = Str(Round(XX - RayonEnCours, 1))
        PremierPointY = Str(Round(YY + Blan, 1))
        DeuxiemeX = Str(Round(XX - Vert, 1))
        DeuxiemeY = Str(Round(YY, 1))
        TroisiemeX = Str(Round(XX, 1))
        TroisiemeY = Str(Round(YY, 1))
        Bezier4 = PremierPointX & " " & PremierPointY & " " & DeuxiemeX & " " _
                             & DeuxiemeY & " " & TroisiemeX & " " & TroisiemeY & " c"
        '
        Select Case Couleur
            Case 1 ' début
                PremierX = Str(Round(XX - RayonEnCours, 1))
                PremierY = Str(Round(YY + RayonEnCours, 1))
                Texte = PremierX & " " & PremierY & "  m" & vbCrLf
                Texte = Texte & Bezier4 & vbCrLf & Bezier1 & vbCrLf
                ' PremierX and PremierY still hold the start point, so this segment is the
                ' diameter.
                Texte = Texte & PremierX & " " & PremierY & "  l"
            Case 2 ' fin
                PremierX = Str(Round(XX + RayonEnCours, 1))
                PremierY = Str(Round(YY + RayonEnCours, 1))
                Texte = PremierX & " " & PremierY & "  m" & vbCrLf
                Texte = Texte & Bezier2 & vbCrLf & Bezier3 & vbCrLf
                Texte = Texte & PremierX & " " & PremierY & "  l"
        End Select

    End Sub
    ''' <summary>
    ''' Writes the circle legend as a layer: title, then up to six entries of LegendeCarteCercle
    ''' stacked downward, each with a half disc, value and name, then one box per selected variable.
    ''' VariableMaximorum (1 or 2) picks the title item and which half is drawn. Other values write
    ''' no paths and no value labels.
    ''' </summary>
    Private Sub C20b_CerclesMultiplesPostLegende()
        Dim Titre As String = "", TitreObjet As String = "", Texte As String
        Dim XX, YY, XAxeCercle, XAxeValeur, Rayon, RayonEnCours As Double
        Dim CommentaireStat As String = ""
        Dim ValeurTexte As String
        '
        Titre = LireDonnees.Fform1.ListBox4.SelectedItems(VariableMaximorum - 1)
        TitreObjet = RechercheResource("R240") & " " & Titre
        ' The Lb line opens an Illustrator layer named after the title. It is paired with the LB
        ' and %AI5_EndLayer-- lines written at the end.
        TitreObjet = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & "(" & TitreObjet & ") Ln"
        TitreObjet = TexteAIRecoder(TitreObjet)
        FileStreamAI.WriteLine(TitreObjet)
        ' For combined map types the legend continues below LegendeLastYPost. Otherwise it starts
        ' at the top of all layers, after the identity text.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles", "CerclesColores"
                YY = LegendeLastYPost
            Case Else
                YY = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTextePost(FileStreamAI)
        End Select
        XX = Math.Round(XmaxTousCalques + 20, 4)
        TexteAIEcrire(XX, YY, TexteAIRecoder(Titre), FileStreamAI, 10)
        '
        Rayon = LegendeCarteCercle(0).RayonCercleAI
        ' All offsets come from entry 0's radius. With Rayon = 20 and XX = 520, circles centre at
        ' x 540, XAxeValeur is 566, values end at 606 and names start at 616.
        YY = YY - Rayon * 1.2
        XAxeCercle = XX + Rayon
        XAxeValeur = XAxeCercle + Rayon * 1.3
        Dim c As Object
        ' Entry i is skipped when its checkbox is unchecked. "/" yields a Double, so only j = 3 *
        ' i matches, and entry 2 is governed by control 6. If Panel7 has no control at that index,
        ' the entry is drawn.
        For i As Long = 0 To 5
            Dim j As Long = -1
            For Each c In LireDonnees.Fform1.Panel7.Controls
                j += 1
                If i = j / 3 Then
                    If c.checked = False Then GoTo Suivant
                    Exit For
                End If
            Next
            With LegendeCarteCercle(i)
                ' Disque
                FileStreamAI.WriteLine(.CouleurDisquePost)
                ' circonférence
                FileStreamAI.WriteLine(.CouleurCirconferencePost)
                ' Epaisseur du trait
                If .Disque Then
                    Texte = "0.4 w"
                Else
                    Texte = "0.8 w"
                End If
                FileStreamAI.WriteLine(Texte)
                RayonEnCours = .RayonCercleAI
                Texte = ""
                Select Case VariableMaximorum
                    Case 1
                        ' Variable 1 draws the lower half with its centre raised by entry 0's
                        ' radius. Variable 2 draws the upper half centred at YY.
                        EcrireDemiCerclePost(Texte, RayonEnCours, XAxeCercle, YY + LegendeCarteCercle(0).RayonCercleAI, VariableMaximorum)
                        FileStreamAI.WriteLine(Texte)
                    Case 2
                        EcrireDemiCerclePost(Texte, RayonEnCours, XAxeCercle, YY, VariableMaximorum)
                        FileStreamAI.WriteLine(Texte)
                End Select
                ' "b" ends the path, painted with the disc and circumference colours written
                ' above. It is written even when VariableMaximorum produced no path.
                Texte = "b"
                FileStreamAI.WriteLine(Texte)
                CommentaireStat = .NomCercle
                ' Colons become spaces before the name is used both in the note attribute and as
                ' the printed label.
                CommentaireStat = Replace(CommentaireStat, ":", " ")
                TitreObjet = ""
                If VieuxPostscript = False Then
                    TitreObjet = "/AdobeNoteAttribute (" & CommentaireStat & " [" & Titre & "=" & Str(LegendeCarteCercle(i).ValeurStatCercleSignee) & "]) XT"
                    TitreObjet = TexteAIRecoder(TitreObjet)
                    FileStreamAI.WriteLine(TitreObjet)
                End If
                ' valeur
                ValeurTexte = Str(LegendeCarteCercle(i).ValeurStatCercleSignee)
                Select Case VariableMaximorum
                    Case 1
                        ' Labels sit at YY + 0.7 * Rayon for variable 1 and at YY + 0.15 * Rayon
                        ' for variable 2. Both use entry 0's radius, not the current one.
                        TexteAIEcrireJustifDroite(XAxeValeur + 40, YY - Rayon * 0.3 + Rayon, ValeurTexte, FileStreamAI, 8)
                        TexteAIEcrire(XAxeValeur + 50, YY - Rayon * 0.3 + Rayon, CommentaireStat, FileStreamAI, 8)
                    Case 2
                        TexteAIEcrireJustifDroite(XAxeValeur + 40, YY + Rayon * 0.15, ValeurTexte, FileStreamAI, 8)
                        TexteAIEcrire(XAxeValeur + 50, YY + Rayon * 0.15, CommentaireStat, FileStreamAI, 8)
                End Select
                ' Each drawn entry lowers the baseline by its own radius, so smaller circles stack
                ' more tightly. Skipped entries do not move it.
                YY = YY - RayonEnCours
            End With
Suivant:
        Next
        '
        '
        XX = Math.Round(XmaxTousCalques + 20, 4)
        ' One box per variable, each preceded by its brush from PinceauxChoroPost, the "0 0 0 XA"
        ' line written twice and a 0.4 width.
        For i As Long = 1 To 2
            If i = 1 Then
                Texte = PinceauxChoroPost(1)
            Else
                Texte = PinceauxChoroPost(2)
            End If
            FileStreamAI.WriteLine(Texte)
            Texte = "0 0 0 XA"
            FileStreamAI.WriteLine(Texte)
            FileStreamAI.WriteLine(Texte)
            Texte = "0.4 w"
            FileStreamAI.WriteLine(Texte)
            TitreObjet = ""
            CommentaireStat = ""
            ' Boxes are drawn, and YY drops by 13, only when VieuxPostscript is False. Otherwise
            ' only the style lines are written.
            If VieuxPostscript = False Then
                TitreObjet = "/AdobeNoteAttribute (" + LireDonnees.Fform1.ListBox4.SelectedItems(i - 1) + ") XT"
                CommentaireStat = LireDonnees.Fform1.ListBox4.SelectedItems(i - 1)
                TitreObjet = TexteAIRecoder(TitreObjet)
                C2c_ChoroNominalePostLegendeCaisson(XX - 20, YY, CommentaireStat, TitreObjet)
                YY = YY - 13
            End If
        Next
        '
        TitreObjet = "%AI5_EndLayer--"
        ' LB closes the layer opened by the Lb line at the start.
        TitreObjet = "LB" & vbCrLf & TitreObjet
        FileStreamAI.WriteLine(TitreObjet)
    End Sub

End Module
