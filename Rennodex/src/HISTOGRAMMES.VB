Module HISTOGRAMMES

    ' #############################################################
    Private Sub HistogrammeDessinerBornes(ByVal AffichageHistogramme As System.Drawing.Graphics)
        '  trace le trait qui montre la position des bornes dans l'histogramme
        Dim PositionX, PositionY, Largeur As Integer
        Dim PasX As Double
        Dim PinceauxHistoBorneValeur As Pen = New Pen(Color.Blue)
        Dim Pinceau As SolidBrush = New SolidBrush(Color.Silver)
        Dim IndClas As Long
        If PositionY = 0 Then
            AffichageHistogramme.FillRectangle(Pinceau, New Rectangle(0, 111, 235, 10))
        End If
        PasX = Math.Abs(Born(Nclas) - Born(0))
        Largeur = 230
        For IndClas = 0 To Nclas
            PositionX = (Largeur / (PasX)) * (Born(IndClas) - Born(0))
            PositionX = PositionX + 2
            AffichageHistogramme.DrawLine(PinceauxHistoBorneValeur, PositionX, 120, PositionX, 111)
            AffichageHistogramme.DrawLine(PinceauxHistoBorneValeur, PositionX - 1, 120, PositionX - 1, 117)
            AffichageHistogramme.DrawLine(PinceauxHistoBorneValeur, PositionX + 1, 120, PositionX + 1, 117)
            AffichageHistogramme.DrawLine(PinceauxHistoBorneValeur, PositionX - 2, 120, PositionX - 2, 117)
            AffichageHistogramme.DrawLine(PinceauxHistoBorneValeur, PositionX + 2, 120, PositionX + 2, 117)
        Next

        Application.DoEvents()
    End Sub
    ' ################################################################""
    Public Sub HistogrammeCourbeCumulative(ByVal AffichageHistogramme As System.Drawing.Graphics, ByVal LastX As Integer, ByVal LastY As Integer)
        Dim EffectifsPoints(,) As Double
        Dim Largeur1 As Integer
        Dim PasY As Integer
        Dim PositionYdeb As Integer
        Dim PinceauxHistoCumul As Pen = New Pen(Color.Blue)
        Dim AxesCoordon As Pen = New Pen(Color.Black)
        Dim PinceauxHistoEffectifs As Pen = New Pen(Color.Red)
        Dim EffectifsMax As Double
        Dim IndiceScalePoints As Long
        Dim EffectifsHeights As Double
        Dim IndClas As Long
        Dim PositionX1 As Long
        Dim PositionY1 As Long
        Dim PositionX2 As Long
        Dim PositionY2 As Long
        Dim PositionDepartY As Double
        Dim EffectifsHeightsScale As Double
        If LastX = 0 Then
            ReDim EffectifsPoints(0 To 231, 0 To 3)
            Largeur1 = 231
            PasY = 99
            PositionYdeb = 100
        Else
            ReDim EffectifsPoints(0 To 131, 0 To 3)
            Largeur1 = 131
            PasY = 60
            PositionYdeb = 121
        End If

        ' #################### construction des points à tracer
        HistogrammeEffectifsCourbeDiagramme(EffectifsPoints, Largeur1)

        EffectifsMax = 0
        For IndiceScalePoints = 1 To Largeur1
            EffectifsMax = EffectifsMax + EffectifsPoints(IndiceScalePoints, 1)
        Next


        ' ######################## calcul effectifs
        EffectifsHeights = 0
        PositionX1 = 2
        PositionY1 = PositionYdeb

        ' ############ traçage de la courbe
        For IndClas = 1 To Largeur1
            If EffectifsPoints(IndClas, 1) = 0 And IndClas < Largeur1 Then GoTo PasTraceCourbeCumulative
            EffectifsHeights = EffectifsHeights + EffectifsPoints(IndClas, 1)
            PositionX2 = IndClas + 1

            PositionY2 = PasY * (EffectifsHeights / EffectifsMax)
            PositionY2 = PositionYdeb - PositionY2
            AffichageHistogramme.DrawLine(PinceauxHistoCumul, PositionX1 + LastX, PositionY1 + LastY, PositionX2 + LastX, PositionY2 + LastY)
            PositionY1 = PositionY2
            PositionX1 = PositionX2
PasTraceCourbeCumulative:
        Next

        '       On trace les effectifs
        PositionX1 = 2
        If LastY = 0 Then
            PositionY1 = 99 + 25
        Else
            PositionY1 = PositionYdeb
        End If

        PositionDepartY = -1.0E+99
        For IndClas = 1 To Largeur1
            PositionDepartY = Math.Max(PositionDepartY, EffectifsPoints(IndClas, 1))
        Next
        For IndClas = 1 To Largeur1

            EffectifsHeightsScale = 39 / PositionDepartY * EffectifsPoints(IndClas, 1)
            ' if position = 0 then, cela veut dire qu'on a un effectif non nul !
            If EffectifsHeightsScale < 1 And EffectifsHeightsScale <> 0 Then
                EffectifsHeightsScale = 1
            End If
            If EffectifsPoints(IndClas, 1) > 0 And EffectifsHeightsScale < 1 Then
                EffectifsHeightsScale = 1
            End If
            PositionY2 = PositionY1 + EffectifsHeightsScale
            AffichageHistogramme.DrawLine(PinceauxHistoEffectifs, PositionX1 + LastX, PositionY1 + LastY, PositionX1 + LastX, PositionY2 + LastY)

            PositionX1 = PositionX1 + 1
        Next

        Application.DoEvents()
    End Sub
    ' ################################################################""
    Public Sub HistogrammeEffectifsCourbeDiagramme(ByRef EffectifsPoints(,) As Double, ByVal Largeur As Integer)
        Dim TypeInterpolSelect As Integer
        TypeInterpolSelect = Fform1.ListBox1.SelectedIndex + 1
        Dim ScaleBornesX1 As Double
        Dim ScaleBornesX2 As Double

        Dim IndValeur As Long
        Dim IndVarSelect As Long
        Dim ScaleX As Double
        Dim ScaleX1 As Double
        Dim ScaleX2 As Double
        Dim LigneAffiche As Long
        Dim Tablo_Y_PourCalculStats() As Double
        ReDim Tablo_Y_PourCalculStats(NumLignesFichierStat)
        CopierVariable(NumVarSelectCouleur, Tablo_Y_PourCalculStats, LigneAffiche)

        Array.Sort(Tablo_Y_PourCalculStats)
        '  recherche des effectifs par classe
        ScaleBornesX2 = Math.Abs(Born(Nclas) - Born(0))
        For IndValeur = 1 To Largeur
            EffectifsPoints(IndValeur, 1) = 0
        Next
        ScaleX = ScaleBornesX2 / Largeur
        ScaleX1 = Born(0)
        For IndVarSelect = 1 To LigneAffiche
            ScaleX2 = Tablo_Y_PourCalculStats(IndVarSelect)
            For IndValeur = 1 To Largeur
                ScaleBornesX1 = ScaleX * (IndValeur - 1)
                ScaleBornesX2 = ScaleX * IndValeur
                ScaleBornesX1 = ScaleBornesX1 + ScaleX1
                ScaleBornesX2 = ScaleBornesX2 + ScaleX1
                If ScaleX2 >= ScaleBornesX1 And ScaleX2 < ScaleBornesX2 Then
                    EffectifsPoints(IndValeur, 1) = EffectifsPoints(IndValeur, 1) + 1
                    EffectifsPoints(IndValeur, 2) = ScaleBornesX1
                    EffectifsPoints(IndValeur, 3) = ScaleBornesX2
                    Exit For
                ElseIf IndValeur = Largeur Then
                    If ScaleX2 >= ScaleBornesX1 Then
                        EffectifsPoints(IndValeur, 1) = EffectifsPoints(IndValeur, 1) + 1
                        EffectifsPoints(IndValeur, 2) = ScaleBornesX1
                        EffectifsPoints(IndValeur, 3) = ScaleBornesX2
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub
    ' ################################################################""
    Public Sub HistogrammeDessiner()
        Dim BorneSupDensit As Double
        Dim IndClas As Integer
        Dim EcartBornes As Double
        Dim LargeurTotale As Double
        Dim Largeur As Integer
        Dim Hauteur As Integer
        Dim FichierTif, AffichageHistogramme As Object
        Dim PositionX, PositionY As Integer
        Dim PinceauxHisto As Pen = New Pen(Color.Black)

        Fform1.TextBox11.Hide()                 ' modif borne
        Fform1.Button33.Hide()
        Fform1.GroupBox8.Left = Fform1.GroupBox5.Left
        Fform1.GroupBox8.Show()                 ' histogramme

        ' DENSITE
        Dim DENS() As Double
        ReDim DENS(Nclas)
        ' ############## calcul de la borne sup densité
        BorneSupDensit = -1.0#
        For IndClas = 1 To Nclas
            EcartBornes = Math.Abs(Born(IndClas) - Born(IndClas - 1))
            If EcartBornes > 0 Then
                DENS(IndClas) = EffectifsHistogramme(IndClas) / EcartBornes
                BorneSupDensit = Math.Max(BorneSupDensit, DENS(IndClas))
            Else
                DENS(IndClas) = EffectifsHistogramme(IndClas)
            End If
        Next
        ' ############## fin calcul de la borne sup densité
        ' ############## TRACAGE
        LargeurTotale = Math.Abs(Born(Nclas) - Born(0))
        If LargeurTotale = 0 Or BorneSupDensit = 0 Then Exit Sub
        Largeur = Fform1.PictureBox1.Width
        Hauteur = Fform1.PictureBox1.Height
        FichierTif = New Bitmap(Largeur, Hauteur)

        AffichageHistogramme = Graphics.FromImage(FichierTif)
        For IndClas = 1 To Nclas
            PositionX = (230 / LargeurTotale) * (Born(IndClas - 1) - Born(0))
            Largeur = (230 / LargeurTotale) * (Born(IndClas) - Born(0))
            PositionX = PositionX + 2
            Largeur = Largeur - PositionX + 2
            If Effectifs(IndClas) > 0 Then
                Hauteur = (109 / BorneSupDensit) * DENS(IndClas)
                PositionY = 110 - Hauteur
            End If
            If Born(IndClas) <> Born(IndClas - 1) Then
                If Effectifs(IndClas) > 0 Then
                    AffichageHistogramme.FillRectangle(PinceauxChoro(IndClas), New Rectangle(PositionX, PositionY, Largeur, Hauteur))
                    AffichageHistogramme.DrawRectangle(PinceauxHisto, New Rectangle(PositionX, PositionY, Largeur, Hauteur))
                Else
                    AffichageHistogramme.drawline(PinceauxHisto, PositionX, 110, (PositionX + Largeur), 110)
                End If
            End If
        Next
        '<< tracer les effectifs >>
        HistogrammeDessinerBornes(AffichageHistogramme)
        '<< tracer la courbe cumulative >>
        HistogrammeCourbeCumulative(AffichageHistogramme, 0, 0)

        Fform1.GroupBox8.Show()                 ' histogramme
        Fform1.PictureBox1.Image = FichierTif
        AffichageHistogramme.Dispose()
        Application.DoEvents()
    End Sub
    ' ##############################################################""
    Public Function ValeurFormat(ByVal ValeurInitiale As Double) As String
        If Math.Abs(ValeurInitiale) < 1 Then
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "0.#0")
        Else
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "#.#0")
        End If
    End Function
    ' ####################################################################
    Public Sub HistogrammeBorneSaisie()
        Dim BorneInfDensit As Double
        Dim BorneSupDensit As Double
        Dim BorneTextBox11 As Double
        Dim BorneChange As Long
        Dim BorneChangeX As Double
        Dim PinceauAvant As Color
        Dim IndClas1 As Long
        Select Case BorneChangeBis
            Case 0
                BorneInfDensit = -1.0E+99
            Case Else
                BorneInfDensit = Born(BorneChangeBis - 1)
        End Select
        If BorneChangeBis = Nclas Then
            BorneSupDensit = 1.0E+99
        Else
            BorneSupDensit = Born(BorneChangeBis + 1)
        End If
        ' generée du macro qui replace les bornes
        BorneTextBox11 = Val(Replace(Fform1.TextBox11.Text, ",", "."))
        BorneChange = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
        ' At ou an
        If BorneChange = 0 Then BorneChange = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        ' At ou an
        If BorneChange > 0 Then
            ' c'est le CAS du logarithme
            BorneTextBox11 = Math.Log(BorneTextBox11)
        End If

        If BorneTextBox11 > BorneInfDensit And BorneTextBox11 < BorneSupDensit Then
            Born(BorneChangeBis) = BorneTextBox11
        Else
            PinceauAvant = Fform1.TextBox11.BackColor
            Fform1.TextBox11.BackColor = Color.Red

            Fform1.TextBox11.Text = RechercheResource("T1092")

            Application.DoEvents()
            Temporiser(2)
            Fform1.TextBox11.BackColor = PinceauAvant

            If BorneChange > 0 Then
                Fform1.TextBox11.Text = ValeurFormat(Math.Exp(Born(BorneChangeBis)))
            Else
                Fform1.TextBox11.Text = ValeurFormat(Born(BorneChangeBis))
            End If
            Application.DoEvents()
            Exit Sub
        End If

        BornesMacro = ""
        For IndClas1 = 0 To Nclas
            'modif 3.0.3
            Select Case IndClas1
                Case 0
                    If Math.Round(Born(IndClas1), 2) > Born(IndClas1) Then
                        BorneChangeX = Math.Round(Born(IndClas1), 2) - 0.01
                    Else
                        BorneChangeX = Math.Round(Born(IndClas1), 2)
                    End If
                    BornesMacro = BornesMacro + Trim(Str(BorneChangeX)) + "#"
                Case Nclas
                    If Math.Round(Born(IndClas1), 2) < Born(IndClas1) Then
                        BorneChangeX = Math.Round(Born(IndClas1), 2) + 0.01
                    Else
                        BorneChangeX = Math.Round(Born(IndClas1), 2)
                    End If
                    BornesMacro = BornesMacro + Trim(Str(BorneChangeX))
                Case Else
                    BornesMacro = BornesMacro + Trim(Str(Math.Round(Born(IndClas1), 2))) + "#"
            End Select
        Next

        HistogrammeNouvelleStatistiques()

    End Sub
    ' ######################################################################
    Public Sub HistogrammeNouvelleStatistiques()
        Fform1.Button33.Hide()
        Fform1.TextBox11.Hide()                 ' modif borne
        TypeDiscret = 7
        Application.DoEvents()
        DistribuerCartes("Ecran", 2)
        Fform1.GroupBox8.Left = Fform1.GroupBox5.Left
        Fform1.GroupBox5.Hide()
        Application.DoEvents()
        HistogrammeDessiner()
        Application.DoEvents()
    End Sub
    ' ######################################################################
    Public Sub HistogrammeSelectionnerBorneClic(ByVal XX As Integer, ByVal YY As Integer)
        HistogrammeDessiner()
        Dim MonGraph As Object
        Dim PinceauCurseur As Pen = New Pen(Color.Aqua)
        Dim PositionX As Integer
        Dim EchelleLog As Long
        MonGraph = Fform1.PictureBox1.CreateGraphics()

        Dim IndClas As Long
        Dim BorneChangeX As Double
        BorneChange = -1
        Dim PasX As Double
        PasX = Math.Abs(Born(Nclas) - Born(0))
        For IndClas = 0 To Nclas

            PositionX = (230 / (PasX)) * (Born(IndClas) - Born(0))
            PositionX = PositionX + 2
            If PositionX = XX Or (PositionX = XX - 2 Or PositionX = XX - 1 Or PositionX = XX + 1 Or PositionX = XX + 2) And YY > 106 Then
                MonGraph.drawline(PinceauCurseur, PositionX, 180, PositionX, 0)
                BorneChange = IndClas
                BorneChangeBis = IndClas
                Fform1.TextBox11.Show()
                BorneChangeX = Born(BorneChange)
                ' At ou an
                EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
                ' At ou an
                If EchelleLog = 0 Then EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
                If EchelleLog > 0 Then
                    ' c'est le CAS du logarithme
                    Try
                        BorneChangeX = Math.Exp(BorneChangeX)
                    Catch
                    End Try
                End If
                Fform1.TextBox11.Text = ValeurFormat(BorneChangeX)
                XXavant = PositionX
                XX = PositionX
                Application.DoEvents()
                Exit Sub
            End If
        Next
        Application.DoEvents()
    End Sub
    ' ########################################################################
    Public Sub HistogrammeMoveBorne(ByVal XX As Integer, ByVal YY As Integer)
        If BorneChange = -1 Then Exit Sub
        Dim MonGraph As Object
        Dim PositionX As Integer
        Dim BorneDebut As Integer
        Dim BorneFin As Integer
        Dim EchelleLog As Long
        Try
            MonGraph = Fform1.PictureBox1.CreateGraphics()
        Catch
            Application.DoEvents()
            Exit Sub
        End Try

        Try
            Dim IndClas As Long
            Dim BorneChangeX As Double
            Dim PasX As Double
            PasX = Math.Abs(Born(Nclas) - Born(0))
            For IndClas = 0 To Nclas

                PositionX = (230 / (PasX)) * (Born(IndClas) - Born(0))
                PositionX = PositionX + 2
                If PositionX = XX Or (PositionX = XX - 2 Or PositionX = XX - 1 Or PositionX = XX + 1 Or PositionX = XX + 2) And YY > 106 Then
                    XX = PositionX
                End If
            Next

            If XXavant = XX Then Exit Sub
            HistogrammeDessiner()
            Dim PinceauBorne As Pen = New Pen(Color.Aqua)

            PasX = Math.Abs(Born(Nclas) - Born(0))

            Select Case BorneChange
                Case 0
                    BorneDebut = -Integer.MaxValue
                Case Nclas
                    BorneDebut = (231 / (PasX)) * (Born(BorneChange - 1) - Born(0))
                Case Else
                    BorneDebut = (231 / (PasX)) * (Born(BorneChange - 1) - Born(0))
                    BorneDebut = BorneDebut + 2
            End Select

            If BorneChange = Nclas Then
                BorneFin = Integer.MaxValue
            Else
                BorneFin = (231 / (PasX)) * (Born(BorneChange + 1) - Born(0))
                BorneFin = BorneFin + 2

            End If
            If XX > BorneDebut And XX <= BorneFin Then
                MonGraph.drawline(PinceauBorne, XX, 180, XX, 0)
                BorneChangeX = (PasX / 230) * (XX - 2) + Born(0)
                ' At ou an
                EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
                ' At ou an
                If EchelleLog = 0 Then EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
                If EchelleLog > 0 Then
                    ' c'est le CAS du logarithme
                    Try
                        BorneChangeX = Math.Exp(BorneChangeX)
                    Catch
                    End Try
                End If
                Fform1.TextBox11.Text = ValeurFormat(BorneChangeX)
                Fform1.TextBox11.Show()
                Application.DoEvents()
            End If
            MonGraph = Nothing
            Application.DoEvents()
        Catch
            Application.DoEvents()
            Exit Sub
        End Try
    End Sub
    ' ##################################################################""
    Public Sub HistogrammeSetNewBorne(ByVal XX As Integer, ByVal YY As Integer)
        If BorneChange = -1 Then Exit Sub
        Dim MonGraph As Object
        Dim IndClas As Long
        Dim BorneChangeX As Double
        Dim EchelleLog As Long
        Try
            MonGraph = Fform1.PictureBox1.CreateGraphics()
        Catch
            Application.DoEvents()
            Exit Sub
        End Try

        Dim PasX As Double
        Dim PositionX As Integer
        PasX = Math.Abs(Born(Nclas) - Born(0))
        For IndClas = 0 To Nclas

            PositionX = (230 / (PasX)) * (Born(IndClas) - Born(0))
            PositionX = PositionX + 2
            If PositionX = XX Or (PositionX = XX - 2 Or PositionX = XX - 1 Or PositionX = XX + 1 Or PositionX = XX + 2) And YY > 106 Then
                XX = PositionX
            End If
        Next

        If XXavant = XX Then
            BorneChangeX = Born(BorneChange)
            ' At ou an
            EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            ' At ou an
            If EchelleLog = 0 Then EchelleLog = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            If EchelleLog > 0 Then
                ' c'est le CAS du logarithme
                Try
                    BorneChangeX = Math.Exp(BorneChangeX)
                Catch
                End Try
            End If
            Fform1.TextBox11.Text = ValeurFormat(BorneChangeX)
            BorneChange = -1
            HistogrammeDessinerBornes(MonGraph)
            Exit Sub
        End If

        PasX = Math.Abs(Born(Nclas) - Born(0))
        BorneChangeX = (PasX / 230) * (XX - 2) + Born(0)

        Select Case BorneChange

            Case 0
                If BorneChangeX <= Born(BorneChange + 1) Then

                    Born(BorneChange) = BorneChangeX

                End If

            Case Nclas
                If BorneChangeX >= Born(BorneChange - 1) Then
                    Born(BorneChange) = BorneChangeX

                End If

            Case Else
                If BorneChangeX >= Born(BorneChange - 1) And BorneChangeX <= Born(BorneChange + 1) Then

                    Born(BorneChange) = BorneChangeX

                End If
        End Select

        BorneChange = -1

        HistogrammeNouvelleStatistiques()
    End Sub
    ' ##################################################################""
    Public Sub HistogrammeEffectifsParClasses()
        Dim IndValeur As Long
        Dim IndClas1 As Long
        Dim IndVarSelect As Long
        Dim LigneAffiche As Long
        Dim Tablo_Y_PourCalculStats() As Double
        ReDim Tablo_Y_PourCalculStats(NumLignesFichierStat)
        Dim ValeurATant As Double

        ReDim EffectifsHistogramme(Nclas)
        ReDim Effectifs(Nclas)
        '       On remet les effectifs à zéro
        For IndClas1 = 1 To Nclas
            EffectifsHistogramme(IndClas1) = 0
        Next

        LigneAffiche = 0

        For IndVarSelect = 1 To NumLignesFichierStat ' lignes NumLignesFichierStat (l'imorte s'est, croisé ou non, les valeurs manquantes seront exclues
            ValeurATant = Val(TabloStat(IndVarSelect).ValeurStat(NumVarSelectCouleur))
            If ValeurATant <> -1.0E+99 And TabloStat(IndVarSelect).Matched = 1 Then
                LigneAffiche = LigneAffiche + 1
                Tablo_Y_PourCalculStats(LigneAffiche) = ValeurATant
                For IndValeur = 0 To Nclas - 1
                    If ValeurATant >= Born(IndValeur) Then
                        If Born(IndValeur) = Born(IndValeur + 1) And ValeurATant = Born(IndValeur) Then
                            EffectifsHistogramme(IndValeur + 1) = EffectifsHistogramme(IndValeur + 1) + 1
                            If BornesChangees Then Effectifs(IndValeur + 1) = Effectifs(IndValeur + 1) + 1
                        ElseIf ValeurATant < Born(IndValeur + 1) Then
                            EffectifsHistogramme(IndValeur + 1) = EffectifsHistogramme(IndValeur + 1) + 1
                            If BornesChangees Then Effectifs(IndValeur + 1) = Effectifs(IndValeur + 1) + 1
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Module
