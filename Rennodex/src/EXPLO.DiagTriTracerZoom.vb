' Plots three variables chosen in Form4 as a ternary diagram: each row of TabloStat becomes three
' shares of their sum, and each row is drawn as a coloured square on a bitmap or recorded into a
' metafile. DiagTriExploTracer fills the module arrays X_DiagTri, Y_DiagTri, Z_DiagTri,
' IdenDiagTri and PointExploClic, and the click lookup and the region search then read them, so it
' must run first. DiagTriExploZoomTriangle turns two clicked points into new triangle bounds
' (XtriangleMin/Max, YtriangleMin, ZtriangleMin/Max), and every later tracing or region search
' uses them to rescale the points. Colouring by a nominal variable writes category codes for each
' area and then redraws the maps and the diagram.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Rennodex.GESTION_DIALOGUES


Partial Module EXPLO

    ''' <summary>
    ''' Route stays empty unless TypeAffichage is "MetaFile", so any other value, "Ecran" included,
    ''' draws on the bitmap; with "MetaFile", RepertoireSortie is used as the full metafile name.
    ''' </summary>
    Public Sub DiagTriExploTracer(TypeAffichage As String, RepertoireSortie As String)

        Dim NumVarStat1, NumVarStat2, NumVarStat3 As Long
        Dim NB_Case As Long
        Dim EtendueZoom As Double
        Dim i As Long
        Dim Rapport As Double
        Dim PasGraduation As Double
        Dim PosGraduation As Long
        Dim StartX, StartY, StartZ, EndX, EndY, EndZ As Double
        Dim StartClientX, StartClientY, EndClientX, EndClientY As Long
        Dim SommetClientX, SommetClientY As Long
        Dim StartChaine As String
        Dim RectPolice As Object
        Dim TailleTexte As Long
        Dim RectClient As Rectangle
        Dim CouleurTrace As Color
        Dim StylePen As Pen
        Dim StyleBrush As Brush
        Dim monPath As GraphicsPath
        Dim flecheCustom As CustomLineCap
        Dim Fleche As Pen
        Dim font1, font2 As System.Drawing.Font
        Dim Route As String
        Dim rectangle1 As Rectangle
        Dim kk As Long

        Dim CoordonneeX As Double
        Dim CoordonneeY As Double
        Dim LargeurLabel As Long

        Dim Val1, Val2, Val3 As Double

        'Récupération du rang de chaque variable
        NumVarStat1 = RangVariablesDiagTri(Form4.ListBox1.SelectedIndex + 1)
        ' Each list selection index is shifted by one before the rank lookup, because
        ' RangVariablesDiagTri is read from index 1 upward for the entries.
        NumVarStat2 = RangVariablesDiagTri(Form4.ListBox2.SelectedIndex + 1)
        NumVarStat3 = RangVariablesDiagTri(Form4.ListBox3.SelectedIndex + 1)

        ' A rank of 0 for any of the three variables stops here, before any shared array is
        ' reallocated or the drawing surface is replaced.
        If NumVarStat1 = 0 Or NumVarStat2 = 0 Or NumVarStat3 = 0 Then Exit Sub

        ' The arrays get the same upper bound as TabloStat, so index i refers to the same area
        ' everywhere; all loops start at 1, leaving element 0 unused.
        NB_Case = UBound(TabloStat)
        ReDim X_DiagTri(NB_Case)
        ReDim Y_DiagTri(NB_Case)
        ReDim Z_DiagTri(NB_Case)
        ReDim IdenDiagTri(NB_Case)
        ReDim NomExplo(NB_Case)
        ReDim ModalDiagTri(NB_Case)
        ReDim PointExploClic(NB_Case)

        'Récupération des valeurs des 3 variables
        For i = 1 To NB_Case

            Val1 = Val(TabloStat(i).ValeurStat(NumVarStat1))
            Val2 = Val(TabloStat(i).ValeurStat(NumVarStat2))
            Val3 = Val(TabloStat(i).ValeurStat(NumVarStat3))

            ' -1.0E+99 is the missing-value marker: if any input is missing, all three shares are
            ' marked missing, and the colour variable is blanked so the area gets no colour.
            If Val1 = -1.0E+99 Or Val2 = -1.0E+99 Or Val3 = -1.0E+99 Then

                X_DiagTri(i) = -1.0E+99
                Y_DiagTri(i) = -1.0E+99
                Z_DiagTri(i) = -1.0E+99

                'S'il y a un NC sur l'une des trois variables, on met un ND sur la variable servant aux couleurs
                TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant
            Else

                ' Dividing each value by the sum and multiplying by 100 makes the three shares add
                ' up to 100; for example 2, 3 and 5 give a sum of 10 and shares of 20, 30 and 50.
                ' A zero sum marks the shares as missing rather than dividing by zero.
                Rapport = Val1 + Val2 + Val3

                If Rapport <> 0 Then

                    X_DiagTri(i) = (Val1 / Rapport) * 100
                    Y_DiagTri(i) = (Val2 / Rapport) * 100
                    Z_DiagTri(i) = (Val3 / Rapport) * 100

                Else

                    X_DiagTri(i) = -1.0E+99
                    Y_DiagTri(i) = -1.0E+99
                    Z_DiagTri(i) = -1.0E+99

                End If

            End If

            IdenDiagTri(i) = TabloStat(i).Iden
            NomExplo(i) = TabloStat(i).Nom

        Next

        ' Both are cleared so that DiagTriExploDefinirEspaceGraphique builds a fresh surface;
        ' every drawing call below needs that new Graphics.
        BitmapDiagTriExplo = Nothing
        AffichageDiagTriExplo = Nothing

        'Fichier de sauvegarde
        Route = ""

        'Sélection du lieu de sortie du graphique
        Select Case TypeAffichage
            Case "MetaFile"
                Route = RepertoireSortie
            Case "Ecran"
                Route = ""
        End Select

        DiagTriExploDefinirEspaceGraphique(Route)

        Form4.PictureBox1.Show()

        'STYLES D'AFFICHAGE
        rectangle1 = New System.Drawing.Rectangle

        'Mode enregistrement graphique
        If EnregistrementGraphique = False Then
            ' Outside recording mode the strokes are always white; in recording mode they are
            ' white on the black-background option (RadioButton2) and black otherwise.
            CouleurTrace = System.Drawing.Color.White
            StylePen = Pens.White
            StyleBrush = Brushes.White
        Else

            If Form4.RadioButton2.Checked = True Then

                'Fond noir
                CouleurTrace = System.Drawing.Color.White
                StylePen = Pens.White
                StyleBrush = Brushes.White
            Else

                'Affichage normal
                CouleurTrace = System.Drawing.Color.Black
                StylePen = Pens.Black
                StyleBrush = Brushes.Black
            End If

        End If

        'Délimitation du périmètre du triangle
        rectangle1.X = 0
        ' The frame is sized from Form3.PictureBox1 and starts 5 pixels above the top. It is
        ' filled black whenever RadioButton2 is checked, whatever the recording mode.
        rectangle1.Y = -5
        rectangle1.Width = Form3.PictureBox1.Width + 3
        rectangle1.Height = Form3.PictureBox1.Height + 5

        AffichageDiagTriExplo.DrawRectangle(Pens.Black, rectangle1)

        If Form4.RadioButton2.Checked = True Then
            AffichageDiagTriExplo.FillRectangle(Brushes.Black, rectangle1)
        End If

        'Définition de pointe de flèche
        monPath = New GraphicsPath()
        ' Two strokes from the tip at (0,0) back to (-5,-12) and (5,-12) form an open V head; the
        ' path is passed as the stroke path with no fill path, so each arrow drawn with Fleche
        ' ends in that V.
        monPath.AddLine(0, 0, -5, -12)
        monPath.AddLine(0, 0, 5, -12)
        flecheCustom = New CustomLineCap(Nothing, monPath)

        Fleche = New Pen(CouleurTrace)
        Fleche.Width = 1
        Fleche.CustomEndCap = flecheCustom

        'Déclaration des styles de la police de caractère
        font1 = New System.Drawing.Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
        font2 = New System.Drawing.Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)

        'X Triangle
        StartX = 0
        StartY = 0
        StartZ = 100

        ' The corners are given as (X,Y,Z) shares: (0,0,100) and (100,0,0) are the ends of the
        ' bottom edge and (0,100,0) is the apex. The X mapping takes X and Z, and the Y mapping
        ' takes Y only.
        StartClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
        StartClientY = DiagTriExploCoordYTriangle(StartY)

        'Y Triangle
        StartX = 100
        StartY = 0
        StartZ = 0

        EndClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
        EndClientY = DiagTriExploCoordYTriangle(StartY)

        AffichageDiagTriExplo.DrawLine(StylePen, StartClientX, StartClientY, EndClientX, EndClientY)
        ' The direction arrows use fixed pixel positions parallel to the sides, so they do not
        ' move with the picture box size or the zoom.
        AffichageDiagTriExplo.DrawLine(Fleche, 60, 290, 250, 290)

        'Z Triangle
        StartX = 0
        StartY = 100
        StartZ = 0

        SommetClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
        SommetClientY = DiagTriExploCoordYTriangle(StartY)

        AffichageDiagTriExplo.DrawLine(StylePen, EndClientX, EndClientY, SommetClientX, SommetClientY)
        AffichageDiagTriExplo.DrawLine(Fleche, 300, 200, 213, 50)
        AffichageDiagTriExplo.DrawLine(StylePen, SommetClientX, SommetClientY, StartClientX, StartClientY)
        AffichageDiagTriExplo.DrawLine(Fleche, 98, 50, 5, 205)

        'Indication de l'orientation des flèches

        '   => intitulé de la variable 1
        StartChaine = Form4.ListBox1.SelectedItem
        StartChaine = StartChaine & " : X"
        ' The X label's width is measured so that its right edge sits at pixel 240.
        RectPolice = AffichageDiagTriExplo.MeasureString(StartChaine, font1, TailleTexte)
        LargeurLabel = RectPolice.Width
        AffichageDiagTriExplo.DrawString(StartChaine, font1, StyleBrush, CSng(240 - LargeurLabel), 295)

        '   => intitulé de la variable 2
        StartChaine = Form4.ListBox2.SelectedItem
        StartChaine = "Y : " & StartChaine
        ' Rotations add up: +60 for the Y label, then 0 (no change) and -120, which gives a net
        ' -60 for the Z label. The final +60 brings the total back to 0 so the grid is drawn
        ' unrotated. The label positions are in rotated coordinates.
        AffichageDiagTriExplo.RotateTransform(60)
        AffichageDiagTriExplo.DrawString(StartChaine, font1, StyleBrush, 170, -180)

        '   => intitulé de la variable 3
        StartChaine = Form4.ListBox3.SelectedItem
        StartChaine = "Z : " & StartChaine
        AffichageDiagTriExplo.RotateTransform(0)
        AffichageDiagTriExplo.RotateTransform(-120)
        AffichageDiagTriExplo.DrawString(StartChaine, font1, StyleBrush, -155, 90)
        AffichageDiagTriExplo.RotateTransform(60)

        'Dessin de la grille de repère
        PasGraduation = (XtriangleMax - XtriangleMin) / 10

        ' The eleven positions are in display percent, not data percent. Grid lines are drawn only
        ' for the nine inner positions and only when CheckBox1 is checked; ticks and labels are
        ' drawn at all eleven.
        For PosGraduation = 0 To 100 Step 10

            'X Triangle
            StartX = PosGraduation
            StartY = 0
            StartZ = 100 - PosGraduation

            StartClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
            StartClientY = DiagTriExploCoordYTriangle(StartY)

            ' The end point uses a negative X with Z at 0; it serves both as the end of the grid
            ' line and as the anchor for the tick and label of this side.
            EndX = PosGraduation - 100
            EndY = PosGraduation
            EndZ = 0

            EndClientX = DiagTriExploCoordXTriangle(EndX, EndZ)
            EndClientY = DiagTriExploCoordYTriangle(EndY)

            If Form4.CheckBox1.Checked = True Then
                If PosGraduation <> 0 And PosGraduation <> 100 Then
                    AffichageDiagTriExplo.DrawLine(StylePen, StartClientX, StartClientY, EndClientX, EndClientY)
                End If
            End If

            'Dessin de la graduation
            AffichageDiagTriExplo.DrawLine(StylePen, EndClientX, EndClientY, EndClientX - 2, EndClientY - 5)

            'Texte des graduations
            StartChaine = Math.Round(ZtriangleMax - PasGraduation * (PosGraduation / 10), 1).ToString()
            LargeurLabel = AffichageDiagTriExplo.MeasureString(StartChaine, font1, TailleTexte).Width

            AffichageDiagTriExplo.DrawString(StartChaine, font2, StyleBrush, EndClientX - LargeurLabel + 6, EndClientY - 15)

            ' Y Triangle
            StartX = PosGraduation
            StartY = 100 - PosGraduation
            StartZ = 0

            SommetClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
            SommetClientY = DiagTriExploCoordYTriangle(StartY)

            If Form4.CheckBox1.Checked = True Then
                If PosGraduation <> 0 And PosGraduation <> 100 Then
                    AffichageDiagTriExplo.DrawLine(StylePen, StartClientX, StartClientY, SommetClientX, SommetClientY)
                End If
            End If

            'Dessin de la graduation
            AffichageDiagTriExplo.DrawLine(StylePen, StartClientX, StartClientY, StartClientX - 2, StartClientY + 3)

            'Texte des graduations
            StartChaine = Math.Round(XtriangleMin + PasGraduation * (PosGraduation / 10), 1).ToString()
            AffichageDiagTriExplo.DrawString(StartChaine, font2, StyleBrush, StartClientX - 8, StartClientY + 4)

            'Z Triangle
            StartX = 0
            StartY = 100 - PosGraduation
            StartZ = PosGraduation

            EndClientX = DiagTriExploCoordXTriangle(StartX, StartZ)
            EndClientY = DiagTriExploCoordYTriangle(StartY)

            If Form4.CheckBox1.Checked = True Then
                If PosGraduation <> 0 And PosGraduation <> 100 Then
                    AffichageDiagTriExplo.DrawLine(StylePen, SommetClientX, SommetClientY, EndClientX, EndClientY)
                End If
            End If

            ' The tick's end takes its Y from the point just computed for the Z side, which is at
            ' the same height as this point.
            AffichageDiagTriExplo.DrawLine(StylePen, SommetClientX, SommetClientY, SommetClientX + 3, EndClientY)

            'Texte des graduations
            StartChaine = Math.Round(100 - (ZtriangleMin + XtriangleMax - PasGraduation * ((100 - PosGraduation) / 10)), 1).ToString()
            AffichageDiagTriExplo.DrawString(StartChaine, font2, StyleBrush, SommetClientX + 4, EndClientY - 5)

        Next

        RectClient = New System.Drawing.Rectangle
        Dim PinceauPoint = New SolidBrush(Color.Black)
        ' The join below may swap PinceauPoint for a shared class brush, so only this one is disposed.
        Dim PinceauPointCree As SolidBrush = PinceauPoint

        ' (100-E)/E + 1 equals 100/E, the magnification that spreads the zoomed range over the
        ' full triangle; for example E = 40 gives 1.5 + 1 = 2.5, and the full range E = 100 gives
        ' 1.
        EtendueZoom = XtriangleMax - XtriangleMin

        Rapport = (100 - EtendueZoom) / EtendueZoom
        Rapport += 1

        'Préparation des couleurs selon le type de carte en cours
        Select Case TypeCarteEnCours
            Case "CerclesColores"

                JointurePreparerCarteEnCercles()

            Case "LignesColorees"

                JointurePreparerCarteEnLignes()

        End Select

        ' The square's side comes from NumericUpDown1, and the square is centred on the point
        ' below.
        RectClient.Width = CInt(Form4.NumericUpDown1.Value)
        RectClient.Height = RectClient.Width

        For kk = 1 To NB_Case

            'Récupération des valeurs des 3 variables
            Val1 = X_DiagTri(kk)
            Val2 = Y_DiagTri(kk)
            Val3 = Z_DiagTri(kk)

            If Val1 <> -1.0E+99 And Val2 <> -1.0E+99 And Val3 <> -1.0E+99 Then

                ' The shares are shifted by the zoom minimums, scaled, and Z is recomputed so the
                ' three still add up to 100; the first Val3 is overwritten. Example: X=30, Y=20,
                ' XtriangleMin=20, YtriangleMin=10, factor 2.5 gives 25, 25 and Z=50.
                Val1 -= XtriangleMin
                Val2 -= YtriangleMin
                Val3 = 100 - (Val1 + Val2)

                Val1 *= Rapport
                Val2 *= Rapport

                Val3 = 100 - (Val1 + Val2)

                CoordonneeX = DiagTriExploCoordXTriangle(Val1, Val3)
                CoordonneeY = DiagTriExploCoordYTriangle(Val2)

                ' Only points within 0–308 pixels on both axes are stored and drawn. The others
                ' keep the empty Point left by the ReDim, which DiagTriExploClic skips.
                If CoordonneeX >= 0 And CoordonneeX <= 308 Then
                    If CoordonneeY >= 0 And CoordonneeY <= 308 Then

                        PointExploClic(kk).X = CoordonneeX
                        PointExploClic(kk).Y = CoordonneeY

                        'Affichage des modalités
                        RectClient.X = CoordonneeX - RectClient.Width / 2
                        RectClient.Y = CoordonneeY - RectClient.Height / 2

                        ' The join sets the brush to the area's class colour; a white result is
                        ' not drawn, so areas left white stay invisible.
                        JointureCouleursGraphiqueAvecCouleursCarteChoro(IdenDiagTri(kk), PinceauPoint)

                        If PinceauPoint.Color <> Color.White Then
                            AffichageDiagTriExplo.FillRectangle(PinceauPoint, RectClient)
                        End If

                    End If
                End If

            End If

        Next


        ' Only objects created here are disposed; the stock Pens and Brushes are shared and must
        ' not be.
        PinceauPointCree.Dispose()
        Fleche.Dispose()
        flecheCustom.Dispose()
        monPath.Dispose()
        font1.Dispose()
        font2.Dispose()

        ' In metafile mode the drawing went into the metafile, so the bitmap assigned here is the
        ' one created by DiagTriExploDefinirEspaceGraphique before redirection.
        Form4.PictureBox1.Image = BitmapDiagTriExplo

        ' Disposing its Graphics writes the metafile, and disposing the metafile closes it.
        If TypeAffichage = "MetaFile" And Route <> "" Then AffichageDiagTriExplo.Dispose() : MetaFichierGraphiqueDiagTriExplo.Dispose()

        ' EnregistrementGraphique is reset, so the next tracing uses white strokes unless
        ' recording mode is set again.
        YaDiagTriExplo = True

        EnregistrementGraphique = False

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Each point is placed with the same shift, scale and pixel mapping as in DiagTriExploTracer,
    ''' but without the 0–308 limit. Every point inside RegionSelection gets the colour code derived
    ''' from Couleur. The arrays must already be filled by a tracing with the same number of rows as
    ''' TabloStat.
    ''' </summary>
    Public Sub DiagTriExploRechercherPointsDansRegionPartition(RegionSelection As Region, Couleur As String)

        Dim EtendueZoom As Double
        Dim i As Long
        Dim Rapport As Double
        Dim X, Y, Z As Double
        Dim NomCouleur As String
        Dim PointCarreCouleurIndiv As PointF
        Dim X2, Y2 As Double

        EtendueZoom = XtriangleMax - XtriangleMin

        Rapport = (100 - EtendueZoom) / EtendueZoom
        Rapport += 1

        ' Missing points (-1.0E+99) are skipped, so a region never recolours areas that are not
        ' plotted.
        For i = 1 To UBound(TabloStat)

            'Récupération des valeurs des 3 variables
            X = X_DiagTri(i)
            Y = Y_DiagTri(i)
            Z = Z_DiagTri(i)

            If X <> -1.0E+99 And Y <> -1.0E+99 And Z <> -1.0E+99 Then

                X -= XtriangleMin
                Y -= YtriangleMin
                Z = 100 - (X + Y)

                X *= Rapport
                Y *= Rapport

                Z = 100 - (X + Y)

                X2 = DiagTriExploCoordXTriangle(X, Z)
                Y2 = DiagTriExploCoordYTriangle(Y)

                PointCarreCouleurIndiv = New PointF(CSng(X2), CSng(Y2))

                If RegionSelection.IsVisible(PointCarreCouleurIndiv) = True Then

                    NomCouleur = DiagTriRenvoyerRangCouleursExploPartition(Couleur)
                    MettreAJourVariableExplo(IdenDiagTri(i), NomCouleur)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' The two clicked points become the base of an upward triangle whose vertices are converted
    ''' into percent values, shown in red with half-second pauses and then stored as the new bounds.
    ''' OkSaisiePoints is only set, to False, when the points give no usable base.
    ''' </summary>
    Public Sub DiagTriExploZoomTriangle(ByRef OkSaisiePoints As Boolean)

        Dim X1, Y1 As Double
        Dim X2, Y2 As Double
        Dim X3, Y3 As Double
        Dim Z3 As Double
        Dim XMilieu As Double
        Dim GrapheEcran As Graphics
        Dim PenRoute As Pen
        Dim XGrapheEcran1, YGrapheEcran1, ZGrapheEcran1 As Double
        Dim X1GrapheEcran, X2GrapheEcran, X3GrapheEcran As Long
        Dim Y1GrapheEcran, Y2GrapheEcran, Y3GrapheEcran As Long
        Dim XGrapheEcran2, YGrapheEcran2, ZGrapheEcran2 As Double
        Dim XGrapheEcran3, YGrapheEcran3, ZGrapheEcran3 As Double
        Dim XEcran1, XEcran2, XEcran3 As Long
        Dim YEcran1, YEcran2, YEcran3 As Long

        ' After the swap the first point is the leftmost, so X1 ≤ X2 and XtriangleMax ≥
        ' XtriangleMin.
        If PremierPointZoomDiagTri.X > SecondPointZoomDiagTri.X Then
            Dim Interversion = SecondPointZoomDiagTri
            SecondPointZoomDiagTri = PremierPointZoomDiagTri
            PremierPointZoomDiagTri = Interversion
        End If

        ' The second point takes the first one's Y, so the base is horizontal and Y1 always equals
        ' Y2 below.
        If PremierPointZoomDiagTri.Y <> SecondPointZoomDiagTri.Y Then
            SecondPointZoomDiagTri.Y = PremierPointZoomDiagTri.Y
        End If

        GrapheEcran = Form4.PictureBox1.CreateGraphics

        'Calcul des trois nouveaux sommets
        X1 = PremierPointZoomDiagTri.X
        Y1 = PremierPointZoomDiagTri.Y

        X1 -= 15
        X1 /= 2.78
        ' The pixel offsets and divisors turn the click into triangle values; X is then reduced by
        ' half of Y so it is measured along the slanted axis.
        Y1 = Int(100 - (Y1 / 2.42) + 6)

        X1 -= Y1 / 2

        X2 = SecondPointZoomDiagTri.X
        Y2 = SecondPointZoomDiagTri.Y

        X2 -= 15
        X2 /= 2.78
        Y2 = Int(100 - (Y2 / 2.42) + 6)

        X2 -= Y2 / 2

        X3 = PremierPointZoomDiagTri.X
        Y3 = PremierPointZoomDiagTri.Y
        Z3 = SecondPointZoomDiagTri.X

        ' The apex sits above the midpoint of the base, raised by 0.87 times the base width in
        ' pixels, and goes through the same conversion as the base points.
        XMilieu = X3 + (Z3 - X3) / 2
        Y3 = Y3 - ((Z3 - X3) * 0.87)
        X3 = XMilieu

        X3 -= 15
        X3 /= 2.78
        Y3 = Int(100 - Y3 / 2.42) + 6
        X3 -= Y3 / 2

        X1GrapheEcran = CInt(X1)
        Y1GrapheEcran = CInt(Y1)
        X2GrapheEcran = CInt(X2)
        Y2GrapheEcran = CInt(Y2)
        X3GrapheEcran = CInt(X3)
        Y3GrapheEcran = CInt(Y3)

        ' Since the Y values are equal, this catches clicks whose X values round to the same whole
        ' percent, for example points only a pixel or two apart. The bounds are then left
        ' unchanged.
        If X1GrapheEcran = X2GrapheEcran And Y1GrapheEcran = Y2GrapheEcran Then
            MsgBox(RechercheResource("T0375") & vbCrLf & vbCrLf & RechercheResource("T0376"), MsgBoxStyle.Exclamation, "Rennodex")
            OkSaisiePoints = False
            GrapheEcran.Dispose()
            Exit Sub
        End If

        'Conversion des sommets en coordonnées écran
        XGrapheEcran1 = X1GrapheEcran
        YGrapheEcran1 = Y1GrapheEcran
        ZGrapheEcran1 = 100 - (XGrapheEcran1 + YGrapheEcran1)

        XEcran1 = DiagTriExploCoordXTriangle(XGrapheEcran1, ZGrapheEcran1)
        YEcran1 = DiagTriExploCoordYTriangle(YGrapheEcran1)

        XGrapheEcran2 = X2GrapheEcran
        ' Y1GrapheEcran is used for the second vertex; it equals Y2GrapheEcran because the base
        ' was made horizontal.
        YGrapheEcran2 = Y1GrapheEcran
        ZGrapheEcran2 = 100 - (XGrapheEcran2 + YGrapheEcran2)

        XEcran2 = DiagTriExploCoordXTriangle(XGrapheEcran2, ZGrapheEcran2)
        YEcran2 = DiagTriExploCoordYTriangle(YGrapheEcran2)

        XGrapheEcran3 = X3GrapheEcran
        YGrapheEcran3 = Y3GrapheEcran
        ZGrapheEcran3 = 100 - (XGrapheEcran3 + YGrapheEcran3)

        XEcran3 = DiagTriExploCoordXTriangle(XGrapheEcran3, ZGrapheEcran3)
        YEcran3 = DiagTriExploCoordYTriangle(YGrapheEcran3)

        'Ajout d'un carré rouge à l'emplacement des sommets
        GrapheEcran.FillRectangle(Brushes.Red, CInt(XEcran1 - 2), CInt(YEcran1 - 1), 4, 4)
        GrapheEcran.FillRectangle(Brushes.Red, CInt(XEcran2 - 2), CInt(YEcran2 - 1), 4, 4)
        GrapheEcran.FillRectangle(Brushes.Red, CInt(XEcran3 - 2), CInt(YEcran3 - 1), 4, 4)

        Temporiser(0.5)

        'Définition du stylo
        PenRoute = New Pen(Color.Red)
        PenRoute.Width = 2

        'Tracé du triangle de zoom
        GrapheEcran.DrawLine(PenRoute, XEcran1, YEcran1, XEcran2, YEcran2)
        GrapheEcran.DrawLine(PenRoute, XEcran2, YEcran2, XEcran3, YEcran3)
        GrapheEcran.DrawLine(PenRoute, XEcran3, YEcran3, XEcran1, YEcran1)

        Temporiser(0.5)

        PenRoute.Dispose()
        GrapheEcran.Dispose()

        'Calcul des nouvelles bornes du triangle
        XtriangleMin = X1GrapheEcran
        XtriangleMax = X2GrapheEcran
        YtriangleMin = Y1GrapheEcran
        ZtriangleMin = 100 - X2GrapheEcran - Y1GrapheEcran
        ZtriangleMax = 100 - X1GrapheEcran - Y2GrapheEcran

    End Sub

    ''' <summary>
    ''' Only the lasso, zoom-click and selection state is reset; the triangle bounds keep their
    ''' current zoom.
    ''' </summary>
    Public Sub DiagTriExploInitialiserVariables()

        PointDepartLasso = Nothing
        PointInitial = Nothing
        PointEnCours = Nothing
        PremierPointZoomDiagTri = Nothing
        SecondPointZoomDiagTri = Nothing
        YaZoomEnCours = False
        PathSelection.Reset()

        Form4.Label4.Hide()
        Form4.Label4.Text = ""

    End Sub

    ''' <summary>
    ''' Prepares the surface the ternary diagram is drawn on: a bitmap the size of Form4.PictureBox1
    ''' (at least the 320 pixels the triangle needs), recorded into the metafile FichierDiagTriExplo
    ''' instead when a file name is given.
    ''' </summary>
    Sub DiagTriExploDefinirEspaceGraphique(ByVal FichierDiagTriExplo As String)
        Try
            Dim LargeurGraph As Integer = Math.Max(Form4.PictureBox1.Width, 320)
            Dim HauteurGraph As Integer = Math.Max(Form4.PictureBox1.Height, 320)

            BitmapDiagTriExplo = New Bitmap(LargeurGraph, HauteurGraph)
            AffichageDiagTriExplo = Graphics.FromImage(BitmapDiagTriExplo)

            If FichierDiagTriExplo <> "" Then
                ' The bitmap's device context is the reference for the metafile. It is released
                ' before that Graphics is disposed, and the new Graphics then records into the
                ' metafile instead of the bitmap. Any existing file of that name is deleted first.
                Dim HdcGraph As IntPtr = AffichageDiagTriExplo.GetHdc
                Dim MonFichier As New System.IO.FileInfo(FichierDiagTriExplo)
                If MonFichier.Exists Then MonFichier.Delete()
                MetaFichierGraphiqueDiagTriExplo = New System.Drawing.Imaging.Metafile(FichierDiagTriExplo, HdcGraph, System.Drawing.Imaging.EmfType.EmfPlusDual)
                AffichageDiagTriExplo.ReleaseHdc(HdcGraph)
                AffichageDiagTriExplo.Dispose()
                AffichageDiagTriExplo = Graphics.FromImage(MetaFichierGraphiqueDiagTriExplo)
            End If

            AffichageDiagTriExplo.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        Catch ex As Exception
            ' Any failure shows the message and then End stops the whole application, so the
            ' drawing code never receives a half-built surface.
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("T0808") _
                   & vbCrLf & vbCrLf & "DiagTriExploDefinirEspaceGraphique" & vbCrLf & vbCrLf & RechercheResource("T0139") & vbCrLf,
                   MsgBoxStyle.Exclamation, "Rennodex")
            End
        End Try

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows in Form4.Label7 the identifier, name and three shares of the first area drawn within 2
    ''' pixels of the pointer; hides the label when there is none.
    ''' </summary>
    Public Sub DiagTriExploClic(PointClic As Point)
        ' With a radius of 2 the hit area is a 5×5-pixel square around the pointer. Entries never
        ' drawn keep an empty Point and are skipped, which also skips a point drawn exactly at
        ' (0,0).
        Dim RayonClic As Long = 2
        Dim N As Long

        N = UBound(PointExploClic)
        For i As Long = 1 To N
            Dim PointSelection As Point = PointExploClic(i)
            If PointSelection.IsEmpty Or X_DiagTri(i) = -1.0E+99 Then Continue For
            If PointClic.X - RayonClic <= PointSelection.X And PointClic.X + RayonClic >= PointSelection.X And PointClic.Y - RayonClic <= PointSelection.Y And PointClic.Y + RayonClic >= PointSelection.Y Then
                Dim Texte As String = RTrim(IdenDiagTri(i)) & " " & RTrim(NomExplo(i))
                Texte = Texte & vbCrLf & "[" & RTrim(Form4.ListBox1.SelectedItem) & " = " & Math.Round(X_DiagTri(i), 2).ToString & "%]"
                Texte = Texte & vbCrLf & "[" & RTrim(Form4.ListBox2.SelectedItem) & " = " & Math.Round(Y_DiagTri(i), 2).ToString & "%]"
                Texte = Texte & vbCrLf & "[" & RTrim(Form4.ListBox3.SelectedItem) & " = " & Math.Round(Z_DiagTri(i), 2).ToString & "%]"
                Form4.Label7.Text = Texte
                ' The label is positioned in form coordinates, 5 pixels below and to the right of
                ' the point.
                Form4.Label7.Left = PointSelection.X + Form4.PictureBox1.Left + 5
                Form4.Label7.Top = PointSelection.Y + Form4.PictureBox1.Top + 5
                Form4.Label7.Show()
                Form4.PictureBox1.Cursor = Cursors.Cross
                Application.DoEvents()
                Exit Sub
            End If
        Next i
        Form4.Label7.Hide()
        Form4.PictureBox1.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Colours the areas, on the maps and in the diagram, by the categories of the nominal variable
    ''' chosen in Form4.ListBox4 (entry 0: no variable). Categories are sorted, numerically when they
    ''' all are numbers, and coded "001", "002"... in that order; a variable named "MGO_..." holds
    ''' colour names, which become the colours of those codes.
    ''' </summary>
    Friend Sub DiagTriExploColorierAvecVariableNominale()
        ' With no selection (index -1) the palette flags are still reset before the exit. Index 0
        ' codes every area "000".
        Dim RangSel As Long = Form4.ListBox4.SelectedIndex
        Dim i, ptr, NumModalite As Long
        Dim ValVariable, Code As String
        Dim Numerique As Boolean = True

        YaNouvelleGammeCouleursDiscretes = False
        nbNouvellesCouleursDiscretes = 0
        If RangSel < 0 Then Exit Sub

        nPolygones = UBound(TabloStat)
        nModalites = 0
        ' Modalites starts with a single unused slot, so the searches and sorts start at index 1
        ' and the category number equals its code.
        ReDim Modalites(0)
        ReDim ModalDiagTri(CInt(nPolygones))
        For i = 1 To nPolygones
            If RangSel > 0 Then
                ValVariable = TabloStat(i).ValeurStat(RangVariablesColoriageDiagTriExplo(RangSel))
            Else
                ValVariable = "000"
            End If
            ModalDiagTri(i) = ValVariable
            ' Missing values are not added as categories, so those areas end up coded
            ' StringManquant.
            If ValVariable <> StringManquant AndAlso Array.IndexOf(Modalites, ValVariable, 1) < 0 Then
                nModalites += 1
                ReDim Preserve Modalites(CInt(nModalites))
                Modalites(nModalites) = ValVariable
                If Not IsNumeric(ValVariable) Then Numerique = False
            End If
        Next i

        ' More than 138 categories clears the selection and stops without writing codes or
        ' redrawing.
        If nModalites > 138 Then
            MsgBox(RechercheResource("T0377") + vbCrLf + " « " + Form4.ListBox4.SelectedItem + " » " + RechercheResource("T0378") + Str(nModalites) + " " + RechercheResource("T0379") + vbCrLf + RechercheResource("T0380") + vbCrLf + vbCrLf + RechercheResource("T0381"), MsgBoxStyle.Exclamation, "Rennodex")
            Form4.ListBox4.ClearSelected()
            Exit Sub
        End If
        If Numerique Then
            Dim Cles(CInt(nModalites)) As Double
            ' Commas become dots before Val, so "1,5" sorts as 1.5. Keys and names are sorted
            ' together; "10", "9" and "2" become 2, 9, 10 and are coded 001, 002, 003, whereas a
            ' text sort would put "10" first.
            For ptr = 1 To nModalites : Cles(ptr) = Val(Replace(Modalites(ptr), ",", ".")) : Next ptr
            Array.Sort(Of Double, String)(Cles, Modalites, 1, CInt(nModalites))
        Else
            Array.Sort(Of String)(Modalites, 1, CInt(nModalites))
        End If

        Dim Nom As String = CStr(Form4.ListBox4.SelectedItem)
        ' A name starting with "MGO_" or "OGM_" turns the category names into palette colours in
        ' code order, with "Black" replaced by Silver.
        If InStr(1, Nom, "MGO_") = 1 Or InStr(1, Nom, "OGM_") = 1 Then
            For ptr = 1 To nModalites
                TabloCouleursDiscretes(ptr).IdenCouleurDiscrete = Format(ptr, "000")
                TabloCouleursDiscretes(ptr).RGBCouleurDiscrete = Color.FromName(Modalites(ptr))
                If Modalites(ptr) = "Black" Then TabloCouleursDiscretes(ptr).RGBCouleurDiscrete = Color.FromName("Silver")
            Next ptr
            YaNouvelleGammeCouleursDiscretes = True
            nbNouvellesCouleursDiscretes = nModalites
        End If

        For i = 1 To nPolygones
            NumModalite = Array.IndexOf(Modalites, ModalDiagTri(i), 1)
            If ModalDiagTri(i) = "000" Then
                Code = "000"
            ElseIf NumModalite < 0 Then
                Code = StringManquant
            Else
                Code = Format(NumModalite, "000")
            End If
            MettreAJourVariableExplo(IdenDiagTri(i), Code)
        Next i

        ' Once the codes are written, the maps and the diagram are redrawn while the custom
        ' palette flags are still set; the flags are cleared afterwards, so the palette applies
        ' only to these calls.
        DistribuerCartes("Ecran", 1)
        DiagTriExploTracer("Ecran", "")
        DiagTriExploManquantSelections()
        YaNouvelleGammeCouleursDiscretes = False
        nbNouvellesCouleursDiscretes = 0
        Application.DoEvents()
    End Sub

End Module
