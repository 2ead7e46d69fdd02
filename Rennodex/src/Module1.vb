''' <summary>
''' Draws and edits an interactive class histogram for the selected variable, using fixed pixel
''' coordinates about 235 wide. HistogrammePonderation counts values per class between the bounds
''' held in Born. HistogrammeDessiner turns those counts into density bars, then adds a strip of
''' bound ticks and a cumulative curve built from a per-pixel binning. Bounds are edited either by
''' typing in TextBox11 or by a click, drag and release sequence on the tick strip, and the three
''' mouse handlers share BorneChange, BorneChangeBis and XXavant. Each accepted edit redraws through
''' HistogrammeNouvelleStatistiques, and variables whose list entry contains DENSI or DICHT keep
''' logarithms in Born, so shown and typed values pass through Exp and Log.
''' </summary>
Module Module1

    ''' <summary>
    ''' Draws the bound strip between y 111 and 121 as a silver band with one tick per bound. Each
    ''' tick is a 9-pixel center line plus four shorter lines at ±1 and ±2, making it 5 pixels wide.
    ''' Bound positions map linearly onto 230 pixels plus a 2-pixel margin.
    ''' </summary>
    Public Sub HistogrammeDessinerBornes(ByVal AffichageHistogramme As Graphics)
        Dim Largeur As Integer
        Dim PinceauBorne As New Pen(Color.Blue)
        Dim PinceauFond As New SolidBrush(Color.Silver)
        Dim nb As Long
        Dim XX As Integer
        Dim Echelle As Double
        Dim LargeurAbs As Integer

        ' Largeur is never assigned, so the band is always painted; painting it first wipes any
        ' aqua drag cursor that HistogrammeMoveBorne left in the strip.
        If Largeur = 0 Then
            AffichageHistogramme.FillRectangle(PinceauFond, New Rectangle(0, 111, 235, 10))
        End If
        Echelle = Math.Abs(Born(Nclas) - Born(0))
        LargeurAbs = 230
        For nb = 0 To Nclas
            ' Example: Born(0)=0, Born(Nclas)=100 and Born(nb)=50 give 230/100*50 = 115, then 117
            ' after the margin; the Double is rounded when stored in the Integer.
            XX = LargeurAbs / Echelle * (Born(nb) - Born(0))
            XX = XX + 2
            AffichageHistogramme.DrawLine(PinceauBorne, XX, 120, XX, 111)
            AffichageHistogramme.DrawLine(PinceauBorne, XX - 1, 120, XX - 1, 117)
            AffichageHistogramme.DrawLine(PinceauBorne, XX + 1, 120, XX + 1, 117)
            AffichageHistogramme.DrawLine(PinceauBorne, XX - 2, 120, XX - 2, 117)
            AffichageHistogramme.DrawLine(PinceauBorne, XX + 2, 120, XX + 2, 117)
        Next
    End Sub

    ''' <summary>
    ''' Draws the cumulative distribution as a blue polyline and the per-column counts as red lines
    ''' hanging below it. LastX = 0 selects the full layout: 231 columns, with the curve running
    ''' from y 100 up to y 1. Any other LastX selects 131 columns spanning y 121 to 61, and LastX
    ''' and LastY shift the whole drawing.
    ''' </summary>
    Public Sub HistogrammeCourbeCumulative(ByVal AffichageHistogramme As Graphics, ByVal LastX As Integer, ByVal LastY As Integer)

        Dim Pente As Double
        Dim cc As Long
        Dim SommeNbCum, SommeNbCum2 As Double
        Dim xxb As Long
        Dim xxa As Long
        Dim yya As Long
        Dim yyb As Long
        Dim HautBarreMax As Double
        Dim HautBarre As Double
        Dim EffectifsPoints(,) As Double
        Dim LargeurCourbe As Integer
        Dim YMax As Integer
        Dim YMin As Integer
        Dim PinceauCourbe As New Pen(Color.Blue)
        Dim PinceauBarre As New Pen(Color.Black)
        Dim PinceauEffCour As New Pen(Color.Red)

        If LastX = 0 Then
            ReDim EffectifsPoints(231, 3)
            LargeurCourbe = 231
            YMax = 99
            YMin = 100
        Else
            ReDim EffectifsPoints(131, 3)
            LargeurCourbe = 131
            YMax = 60
            YMin = 121
        End If

        ' Bins the values into one column per pixel; counts come back in EffectifsPoints(cc, 1),
        ' and their sum normalizes the curve.
        HistogrammeEffectifsCourbeDiagramme(EffectifsPoints, LargeurCourbe)
        SommeNbCum = 0
        For cc = 1 To LargeurCourbe
            SommeNbCum = SommeNbCum + EffectifsPoints(cc, 1)
        Next
        SommeNbCum2 = 0
        xxa = 2
        yya = YMin
        For cc = 1 To LargeurCourbe
            ' Empty columns are skipped so the line runs straight across gaps, but the last column
            ' is always drawn so the curve ends at x = LargeurCourbe + 1.
            If EffectifsPoints(cc, 1) = 0 And cc < LargeurCourbe Then
                Continue For
            End If
            SommeNbCum2 = SommeNbCum2 + EffectifsPoints(cc, 1)
            xxb = cc + 1
            ' Scales the fraction of values up to this column to YMax pixels; in the full layout a
            ' quarter gives 99*0.25 = 24.75, stored as 25, so y = 100 - 25 = 75.
            yyb = YMax * (SommeNbCum2 / SommeNbCum)
            yyb = YMin - yyb
            AffichageHistogramme.DrawLine(PinceauCourbe, xxa + LastX, yya + LastY, xxb + LastX, yyb + LastY)
            yya = yyb
            xxa = xxb
        Next
        xxa = 2
        ' With LastY = 0 the red lines start at y 124, just under the bound strip; otherwise they
        ' start at YMin.
        If LastY = 0 Then
            yya = 124
        Else
            yya = YMin
        End If
        HautBarreMax = -1.0E+99
        For cc = 1 To LargeurCourbe
            If HautBarreMax < EffectifsPoints(cc, 1) Then
                HautBarreMax = EffectifsPoints(cc, 1)
            End If
        Next
        For cc = 1 To LargeurCourbe
            ' The tallest column gets 39 pixels, and any nonzero column is raised to at least 1
            ' pixel so sparse columns stay visible; lines grow downward because y increases
            ' downward.
            HautBarre = 39 / HautBarreMax * EffectifsPoints(cc, 1)
            If HautBarre < 1 And Not HautBarre = 0 Then
                HautBarre = 1
            End If
            If EffectifsPoints(cc, 1) > 0 And HautBarre < 1 Then
                HautBarre = 1
            End If
            yyb = yya + HautBarre
            AffichageHistogramme.DrawLine(PinceauEffCour, xxa + LastX, yya + LastY, xxa + LastX, yyb + LastY)
            xxa = xxa + 1
        Next
    End Sub

    ''' <summary>
    ''' Splits the span from Born(0) to Born(Nclas) into Largeur equal columns and counts the
    ''' working values in each. For a hit column, indexes 2 and 3 receive its lower and upper edge.
    ''' Only index 1 is reset, and the array must have at least Largeur + 1 rows.
    ''' </summary>
    Public Sub HistogrammeEffectifsCourbeDiagramme(ByRef EffectifsPoints(,) As Double, ByVal Largeur As Integer)
        Dim ValClas As Double
        Dim ClasNb, ii As Long
        Dim w, v As Double
        Dim ww As Long
        Dim vv As Double
        Dim bb As Double
        Dim uu As Long
        Dim VariableClasUtilise() As Double
        Dim Echelle As Double
        Dim ValeursTravail(NumLignesFichierStat) As Double
        Dim BornesSignificatives() As Double

        Dim ind As Long
        ii = Fform1.ListBox1.SelectedIndex
        ii = ii + 1

        ' CopierVariable fills ValeursTravail and sets ind, which bounds the counting loop; the
        ' array is sorted before positions 1 to ind are read.
        CopierVariable(NumVarSelectCouleur, ValeursTravail, ind)
        Array.Sort(ValeursTravail)

        '************** Effectifs ************
        'Calcul des bornes des classes et des effectifs/classe (variable choro)
        '**************

        Echelle = Math.Abs(Born(Nclas) - Born(0))

        For uu = 1 To Largeur
            EffectifsPoints(uu, 1) = 0
        Next

        ' Column width; example: Born(0)=0, Born(Nclas)=231 and Largeur=231 give bb=1, so the
        ' value 5.5 lands in column 6, which covers [5, 6).
        bb = Echelle / Largeur

        vv = Born(0)
        For ww = 1 To ind
            ValClas = ValeursTravail(ww)
            For ClasNb = 1 To Largeur
                v = bb * (ClasNb - 1)
                w = bb * (ClasNb)
                v = v + vv
                w = w + vv
                ' Columns are half-open, and a value below Born(0) matches none, so it is not
                ' counted.
                If ValClas >= v And ValClas < w Then
                    EffectifsPoints(ClasNb, 1) = EffectifsPoints(ClasNb, 1) + 1
                    EffectifsPoints(ClasNb, 2) = v
                    EffectifsPoints(ClasNb, 3) = w
                    Exit For
                ElseIf ClasNb = Largeur Then
                    If ValClas >= v Then
                        EffectifsPoints(ClasNb, 1) = EffectifsPoints(ClasNb, 1) + 1
                        EffectifsPoints(ClasNb, 2) = v
                        EffectifsPoints(ClasNb, 3) = w
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Renders the class histogram into a new bitmap the size of PictureBox1 and makes it the
    ''' picture box image. Bar heights are counts divided by class width, so unequal classes compare
    ''' by density. The bound strip and the cumulative curve are drawn on top.
    ''' </summary>
    Public Sub HistogrammeDessiner()

        Dim PinceauHistogramme As New Pen(Color.Black)

        Dim HauteurHistogramme As Integer
        Dim LargeurHistogramme As Integer
        Dim LargeurBarre As Integer
        Dim XDépart As Integer
        Dim YDépart As Integer
        Dim HauteurBarre As Integer
        Dim HauteurBarreMax As Double
        Dim EffPondération(Nclas) As Double

        Dim BMP As Object
        Dim File As Object
        Dim ii As Long
        Dim CoefPonderation As Double
        Dim Largeur As Double


        ' Hides the bound editor and shows GroupBox8 at GroupBox5's horizontal position.
        Fform1.TextBox11.Hide()
        Fform1.Button33.Hide()
        Fform1.GroupBox8.Left = Fform1.GroupBox5.Left
        Fform1.GroupBox8.Show()
        HauteurBarreMax = -1.0E+99
        For ii = 1 To Nclas
            Largeur = Math.Abs(Born(ii) - Born(ii - 1))
            ' A zero-width class keeps its raw count and takes no part in the maximum, since it
            ' has no width to divide by.
            If Largeur > 0 Then
                EffPondération(ii) = EffectifsHistogramme(ii) / Largeur
                If HauteurBarreMax < EffPondération(ii) Then HauteurBarreMax = EffPondération(ii)
            Else
                EffPondération(ii) = EffectifsHistogramme(ii)
            End If
        Next ii
        Largeur = Math.Abs(Born(Nclas) - Born(0))
        ' With no span, or no class with a positive count per unit, nothing is drawn and the
        ' picture box keeps its previous image.
        If Largeur = 0 Or HauteurBarreMax = 0 Then
            Exit Sub
        End If
        LargeurHistogramme = Fform1.PictureBox1.Width
        HauteurHistogramme = Fform1.PictureBox1.Height
        BMP = New Bitmap(LargeurHistogramme, HauteurHistogramme)

        File = Graphics.FromImage(BMP)
        For ii = 1 To Nclas
            XDépart = 230 / Largeur * (Born(ii - 1) - Born(0))
            LargeurBarre = 230 / Largeur * (Born(ii) - Born(0))
            XDépart = XDépart + 2
            ' The width runs from the left edge to the right bound's pixel; with bounds 0, 50,
            ' 100, class 2 gets XDépart = 115 + 2 = 117 and width 230 - 117 + 2 = 115, ending at x
            ' 232.
            LargeurBarre = LargeurBarre - XDépart + 2

            If Effectifs(ii) > 0 Then
                ' The densest class reaches 109 pixels, and bars stand on the baseline at y 110.
                HauteurBarre = 109 / HauteurBarreMax * EffPondération(ii)
                YDépart = 110 - HauteurBarre
            End If
            ' Zero-width classes are not drawn, and classes whose Effectifs entry is zero get only
            ' a baseline segment.
            If Not (Born(ii) = Born(ii - 1)) Then

                If Effectifs(ii) > 0 Then
                    ' Each class is filled with its own brush from PinceauxChoro, indexed like the
                    ' classes.
                    File.FillRectangle(PinceauxChoro(ii), New Rectangle(XDépart, YDépart, LargeurBarre, HauteurBarre))
                    File.DrawRectangle(PinceauHistogramme, New Rectangle(XDépart, YDépart, LargeurBarre, HauteurBarre))
                Else
                    File.drawline(PinceauHistogramme, XDépart, 110, XDépart + LargeurBarre, 110)

                End If


            End If
        Next ii

        ' The bound strip and the curve are painted after the bars so that they stay on top.
        HistogrammeDessinerBornes(File)

        HistogrammeCourbeCumulative(File, 0, 0)

        Fform1.GroupBox8.Show()

        Fform1.PictureBox1.Image = BMP
        File.Dispose

    End Sub
    ''' <summary>
    ''' Rounds to two decimals; values below 1 in magnitude keep a leading 0, so 0.5 prints as 0.50
    ''' rather than .50, and larger values print like 12.30.
    ''' </summary>
    Public Function ValeurFormat(ByVal ValeurInitiale As Double) As String
        Dim ValeurMod As Double

        If Math.Abs(ValeurInitiale) < 1 Then
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "0.#0")
        Else
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "#.#0")
        End If

    End Function
    ''' <summary>
    ''' Applies a value typed in TextBox11 to the bound selected last (BorneChangeBis). The value
    ''' must lie strictly between the neighboring bounds. The first and last bounds are open on
    ''' their outer side through limits of ±1.0E+99.
    ''' </summary>
    Public Sub HistogrammeBorneSaisie()

        Dim vlimb As Double
        Dim vlima As Double
        Dim valSaisie As Double
        Dim nn As Long
        Dim gg As Long
        Dim valA As Double
        Dim un As Color

        If BorneChangeBis = 0 Then
            vlimb = -1.0E+99
        Else
            vlimb = Born(BorneChangeBis - 1)
        End If

        If BorneChangeBis = Nclas Then
            vlima = 1.0E+99
        Else
            vlima = Born(BorneChangeBis + 1)
        End If

        ' Val reads only a dot as the decimal separator, so commas are converted first.
        valSaisie = Val(Replace(Fform1.TextBox11.Text, ",", "."))
        ' A selected variable whose name contains DENSI or DICHT, in any case, keeps logarithms in
        ' Born, so the typed value is logged before comparison.
        nn = (InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI"))
        If nn = 0 Then
            nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        End If
        If nn > 0 Then
            valSaisie = Math.Log(valSaisie)
        End If

        ' Example: with bounds 10, 20, 30 and index 1 being edited, any value above 10 and below
        ' 30 is accepted; 10 and 30 themselves are refused.
        If valSaisie > vlimb And valSaisie < vlima Then
            Born(BorneChangeBis) = valSaisie
        Else
            un = Fform1.TextBox11.BackColor
            Fform1.TextBox11.BackColor = Color.Red
            Fform1.TextBox11.Text = "Erreur !"
            ' Refresh paints the error at once, because Temporiser then holds the UI thread for
            ' about two seconds.
            Fform1.TextBox11.Refresh()
            Temporiser(2)
            Fform1.TextBox11.BackColor = un
            ' Restores the text to the unchanged bound, converted back with Exp for log-stored
            ' variables.
            If nn > 0 Then
                Fform1.TextBox11.Text = ValeurFormat(Math.Exp(Born(BorneChangeBis)))
            Else
                Fform1.TextBox11.Text = ValeurFormat(Born(BorneChangeBis))
            End If
            Fform1.TextBox11.Refresh()
            Exit Sub
        End If

        ' Rebuilds BornesMacro as the bounds rounded to two decimals and joined by #, with no
        ' trailing #.
        BornesMacro = ""
        For gg = 0 To Nclas
            Select Case gg
                Case 0
                    ' The lowest bound is rounded down so it never rises above its real value;
                    ' 1.236 rounds to 1.24, so 1.23 is used. The highest bound is rounded up the
                    ' same way.
                    If Math.Round(Born(gg), 2) > Born(gg) Then
                        valA = Math.Round(Born(gg), 2) - 0.01
                    Else
                        valA = Math.Round(Born(gg), 2)
                    End If
                    ' Str leaves a leading space for positive numbers, which Trim removes.
                    BornesMacro = BornesMacro & Trim(Str(valA)) & "#"
                Case Nclas
                    If Math.Round(Born(gg), 2) < Born(gg) Then
                        valA = Math.Round(Born(gg), 2) + 0.01
                    Else
                        valA = Math.Round(Born(gg), 2)
                    End If

                    BornesMacro = BornesMacro & Trim(Str(valA))
                Case Else
                    BornesMacro = BornesMacro & Trim(Str(Math.Round(Born(gg), 2))) & "#"
            End Select
        Next gg
        HistogrammeNouvelleStatistiques()

    End Sub

    ''' <summary>
    ''' Hides the bound editor, sets TypeDiscret to 7 and calls DistribuerCartes, then puts
    ''' GroupBox8 in GroupBox5's place. The histogram is redrawn last, from the bounds and counts as
    ''' they stand after that call.
    ''' </summary>
    Public Sub HistogrammeNouvelleStatistiques()

        Dim valeur_classes() As Double

        ReDim valeur_classes(NumLignesFichierStat)

        Fform1.Button33.Hide()
        Fform1.TextBox11.Hide()
        TypeDiscret = 7
        DistribuerCartes("Ecran", 2)
        Fform1.GroupBox8.Left = Fform1.GroupBox5.Left
        Fform1.GroupBox5.Hide()

        HistogrammeDessiner()

    End Sub

    ''' <summary>
    ''' Busy-waits by polling the seconds field of the clock, which blocks the calling thread. Only
    ''' whole seconds are compared, so the wait lasts between secondes - 1 and secondes seconds.
    ''' Since the difference never exceeds 59, secondes must be below 60.
    ''' </summary>
    Public Sub Temporiser(secondes As Integer)
        Dim dd As Integer, tt1 As Integer, tt2 As Integer

        tt2 = Second(Now)
        While True
            tt1 = Second(Now)
            If tt2 <= tt1 Then
                dd = tt1 - tt2
            Else
                ' Handles the minute wrap; a start of 58 and a current second of 1 give 60 - 58 +
                ' 1 = 3.
                dd = 60 - tt2 + tt1
            End If
            If dd >= secondes Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Mouse-down handler: selects the first bound whose tick lies within 2 pixels of the click,
    ''' when YY is above 106. It draws an aqua cursor and records the bound in BorneChange for
    ''' dragging and in BorneChangeBis for typed edits. It also shows the bound's value in TextBox11
    ''' and stores the tick pixel in XXavant.
    ''' </summary>
    Public Sub HistogrammeSelectionnerBorneClic(ByVal XX As Integer, ByVal YY As Integer)

        Dim Pinc As Pen
        Dim Echelle As Double
        Dim nb As Long
        Dim XV As Integer
        Dim f As Object
        Dim vl As Double
        Dim nn As Long

        Pinc = New Pen(Color.Aqua)
        f = Fform1.PictureBox1.CreateGraphics
        ' -1 means no bound is being dragged, and HistogrammeMoveBorne and HistogrammeSetNewBorne
        ' return early while it stays -1.
        BorneChange = -1
        Echelle = Math.Abs(Born(Nclas) - Born(0))

        For nb = 0 To Nclas
            XV = 230 / Echelle * (Born(nb) - Born(0))
            XV = XV + 2
            If (XV = XX Or XV = XX - 2 _
              Or XV = XX - 1 Or XV = XX + 1 _
            Or XV = XX + 2) And YY > 106 Then
                ' Drawn through CreateGraphics, so the cursor appears on screen only and not in
                ' the picture box image.
                f.drawline(Pinc, XV, 120, XV, 110)
                BorneChange = nb
                BorneChangeBis = nb
                Fform1.TextBox11.Show()
                vl = Born(BorneChange)

                nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
                If nn = 0 Then
                    nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
                End If
                If nn > 0 Then
                    Try
                        vl = Math.Exp(vl)
                    Catch ex As Exception

                    End Try
                End If

                Fform1.TextBox11.Text = ValeurFormat(vl)
                ' XXavant lets the other handlers tell a release on the starting tick from a real
                ' move.
                XXavant = XV
                XX = XV
                Exit For
            End If

        Next nb
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Mouse-move handler during a drag: repaints the tick strip to erase the old cursor. It then
    ''' draws the cursor at the pointer and shows the matching value, if the pointer lies strictly
    ''' between the neighboring bounds' pixels.
    ''' </summary>
    Public Sub HistogrammeMoveBorne(ByVal XX As Integer, ByVal YY As Integer)

        Dim Echelle As Double
        Dim nb As Long
        Dim XV As Integer
        Dim XV1 As Integer
        Dim XV2 As Integer
        Dim vl As Double
        Dim nn As Long
        Dim f As Object
        Dim Pinc As Pen

        f = Fform1.PictureBox1.CreateGraphics

        Echelle = Math.Abs(Born(Nclas) - Born(0))

        ' Snaps the pointer onto any tick within 2 pixels, and when several match, the last one
        ' wins.
        For nb = 0 To Nclas
            XV = 230 / Echelle * (Born(nb) - Born(0))
            XV = XV + 2
            If (XV = XX Or XV = XX - 2 _
             Or XV = XX - 1 Or XV = XX + 1 _
            Or XV = XX + 2) And YY > 106 Then
                XX = XV
            End If
        Next nb

        ' Nothing is redrawn while the pointer is still on the starting tick.
        If XXavant = XX Then
            f.Dispose()
            Exit Sub
        End If

        If BorneChange = -1 Then
            f.Dispose()
            Exit Sub
        End If

        HistogrammeDessinerBornes(f)
        Pinc = New Pen(Color.Aqua)

        Echelle = Math.Abs(Born(Nclas) - Born(0))
        Select Case BorneChange

            ' The first bound has no lower pixel limit and the last has no upper one; these
            ' products stay within Integer range.
            Case 0
                XV1 = -100000 * 10000
            Case Nclas
                XV1 = 231 / Echelle * (Born(BorneChange - 1) - Born(0))
                XV1 = XV1 + 2
            Case Else
                XV1 = 231 / Echelle * (Born(BorneChange - 1) - Born(0))
                XV1 = XV1 + 2
        End Select
        If BorneChange = Nclas Then
            XV2 = 1000000 * 1000
        Else
            XV2 = 231 / Echelle * (Born(BorneChange + 1) - Born(0))
            XV2 = XV2 + 2
        End If

        If (XX > XV1 And XX < XV2) Then
            f.drawline(Pinc, XX, 120, XX, 111)
            ' Pixel to value, for example with a range of 100 and XX = 117: 100/230*115 = 50.
            vl = Echelle / 230 * (XX - 2) + Born(0)

            nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If nn = 0 Then
                nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            End If
            If nn > 0 Then
                Try
                    vl = Math.Exp(vl)
                Catch ex As Exception

                End Try
            End If
            Fform1.TextBox11.Text = ValeurFormat(vl)
        End If
        f.Dispose()


    End Sub

    ''' <summary>
    ''' Mouse-up handler: turns the release pixel into a bound value and stores it if the bound
    ''' order holds, then clears the drag state and rebuilds the statistics. A release on the
    ''' starting tick cancels instead: the text shows the unchanged bound and the strip is repainted
    ''' to erase the cursor.
    ''' </summary>
    Public Sub HistogrammeSetNewBorne(ByVal XX As Integer, ByVal YY As Integer)



        Dim XV As Integer, XV1 As Integer, XV2 As Integer
        Dim ii As Long
        Dim f As Object
        Dim vl As Double
        Dim Echelle As Double
        Dim nn As Long
        Dim vly As Double

        If BorneChange = -1 Then Exit Sub
        f = Fform1.PictureBox1.CreateGraphics

        Echelle = Math.Abs(Born(Nclas) - Born(0))
        For ii = 0 To Nclas
            XV = 230 / Echelle * (Born(ii) - Born(0))
            XV = XV + 2
            If (XV = XX Or XV = XX - 2 _
              Or XV = XX - 1 Or XV = XX + 1 _
            Or XV = XX + 2) And YY > 106 Then
                XX = XV
            End If
        Next ii

        If XXavant = XX Then
            vl = Born(BorneChange)
            nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If nn = 0 Then
                nn = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            End If
            If nn > 0 Then
                Try
                    vl = Math.Exp(vl)
                Catch ex As Exception

                End Try
            End If
            Fform1.TextBox11.Text = ValeurFormat(vl)
            BorneChange = -1
            HistogrammeDessinerBornes(f)
            f.Dispose()
            Exit Sub
        End If

        Echelle = Math.Abs(Born(Nclas) - Born(0))
        ' Uses the same pixel-to-value mapping as HistogrammeMoveBorne; a span of 0 to 100 with XX
        ' = 59 gives 100/230*57 ≈ 24.78.
        vly = Echelle / 230 * (XX - 2) + Born(0)

        ' Unlike a typed edit, a value equal to a neighbor is accepted here, which gives a
        ' zero-width class. A value outside the neighbors is dropped without notice, yet the
        ' statistics are still rebuilt.
        Select Case BorneChange
            Case 0
                ' The first bound only has to stay at or below the next one, so it can move below
                ' the old minimum and widen the span.
                If vly <= Born(BorneChange + 1) Then Born(BorneChange) = vly
            Case Nclas
                If vly >= Born(BorneChange - 1) Then Born(BorneChange) = vly
            Case Else
                If vly < Born(BorneChange - 1) Or vly > Born(BorneChange + 1) Then
                Else
                    Born(BorneChange) = vly
                End If
        End Select

        BorneChange = -1
        f.Dispose()

        HistogrammeNouvelleStatistiques()

    End Sub

    ''' <summary>
    ''' Counts the selected variable's values per class into EffectifsHistogramme, and also into
    ''' Effectifs when BornesChargees is true; otherwise Effectifs keeps the zeros from ReDim. Rows
    ''' whose value is -1.0E+99 or whose Matched flag isn't 1 are skipped.
    ''' </summary>
    Public Sub HistogrammePonderation()

        Dim sommeVar As Double
        Dim ii As Long
        Dim jj As Long
        Dim ENb_Err As Long
        Dim ValClas As Double
        Dim valeur As Double
        Dim ValeurCourante As Double
        Dim trouve As Boolean
        Dim XY As Long

        Dim valeur_classes(NumLignesFichierStat) As Double

        ReDim EffectifsHistogramme(Nclas), Effectifs(Nclas)
        ENb_Err = 0
        For ii = 1 To Nclas
            EffectifsHistogramme(ii) = 0
        Next
        For ii = 1 To NumLignesFichierStat
            valeur = Val(TabloStat(ii).ValeurStat(NumVarSelectCouleur))
            If valeur = -1.0E+99 Or TabloStat(ii).Matched <> 1 Then Continue For
            ENb_Err = ENb_Err + 1
            valeur_classes(ENb_Err) = valeur
            ' Classes are half-open, [Born(jj), Born(jj+1)), except that a zero-width class takes
            ' values equal to its bound; with bounds 0, 10, 20, the value 10 goes to class 2, not
            ' class 1.
            For jj = 0 To Nclas - 1

                If valeur >= Born(jj) Then
                    If Born(jj) = Born(jj + 1) And valeur = Born(jj) Then
                        EffectifsHistogramme(jj + 1) = EffectifsHistogramme(jj + 1) + 1
                        If BornesChargees Then Effectifs(jj + 1) = Effectifs(jj + 1) + 1
                        GoTo ValeurSuivante
                    ElseIf valeur < Born(jj + 1) Then
                        EffectifsHistogramme(jj + 1) = EffectifsHistogramme(jj + 1) + 1
                        If BornesChargees Then Effectifs(jj + 1) = Effectifs(jj + 1) + 1
                        GoTo ValeurSuivante
                    End If
                End If

            Next jj
            ' Values the loop did not place, if at or above the last class's lower bound, go to
            ' the last class; this includes Born(Nclas) itself and anything larger, while values
            ' below Born(0) stay uncounted.
            If valeur >= Born(Nclas - 1) Then
                EffectifsHistogramme(Nclas) = EffectifsHistogramme(Nclas) + 1
                If BornesChargees Then Effectifs(Nclas) = Effectifs(Nclas) + 1
            End If
ValeurSuivante:
        Next ii

    End Sub


End Module
