' Draws a choropleth map legend in report layout onto the shared surface AffichageCarte, and draws
' the frame around the map background. Positions and sizes come from Fform1's dimensions and are
' halved when YaAffichageMultiple is set. C1e_ChoroRapportLegende reads class statistics from
' shared arrays (Born, Effectifs, Moyennes, EcartTypes, Minimas, Maximas, PinceauxChoro), so these
' must be filled before it runs. It may also add a Moran/Geary table and stores its last position
' in LegendeLastXEcran and LegendeLastYEcran. C0_CadreTracer outlines the frame, then calls
' IdentiteEcrireTexte.
Imports System.Drawing.Drawing2D
Imports Rennodex.MODULE_SUBCLASSING_1
Imports System.Data.OleDb

Partial Module TRACER_CARTES_ECRAN
    ''' <summary>
    ''' Classes are drawn from the highest (Nclas) down to 1. Each class is a coloured square with a
    ''' bound label above it, count, mean and spread text, and min/max text. An outlined square for
    ''' missing values and an optional autocorrelation table may follow. Born is read from index
    ''' Nclas down to 0.
    ''' </summary>
    Private Sub C1e_ChoroRapportLegende(ByVal TypeAffichage As String)
        ' Description         : Dessin de la légende de la carte choropleth au format rapport

        Dim NumPinceau As Long
        Dim TailleFontTitre, TailleFont, TailleFontBorne As Long
        ' Declared as Object, so the DrawString and Dispose calls that use it are resolved at run
        ' time.
        Dim TextePinceau As Object
        Dim Stylo As Object

        ' Font sizes are in pixels because the fonts below use GraphicsUnit.Pixel. The
        ' multiple-display layout uses sizes two pixels smaller.
        If YaAffichageMultiple = False Then
            TailleFontTitre = 11 : TailleFont = 9 : TailleFontBorne = 9
        Else
            TailleFontTitre = 9 : TailleFont = 7 : TailleFontBorne = 7
        End If

        Dim PoliceTitre As New Font("Arial", TailleFontTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim PoliceLigne As New Font("Arial", TailleFont, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim PoliceLigneBorne As New Font("Arial", TailleFontBorne, FontStyle.Regular, GraphicsUnit.Pixel)

        TextePinceau = New SolidBrush(Color.Black)
        Stylo = New Pen(Color.Black)

        ' Rectangle de la legende
        Dim LargeurLegende As Integer = Fform1.Width * 0.5
        Dim HauteurLegende As Integer = Fform1.Height - 130
        ' Example: with a form 1000 wide, the legend is 500 wide, the square is 500/100*4 = 20 by
        ' 20/2.5*2 = 16, and x starts at 520. In multiple display these become 10, 8 and 260, and
        ' y starts at 2.
        Dim LargeurCarre As Double = LargeurLegende / 100.0 * 4.0
        Dim HauteurCarre As Double = LargeurCarre / 2.5 * 2.0
        Dim dXdebScreen As Double = Fform1.Width * 0.52
        Dim dyDebScreen As Double = 15
        If YaAffichageMultiple = True Then
            LargeurLegende /= 2
            HauteurLegende /= 2
            LargeurCarre /= 2 : HauteurCarre /= 2
            dXdebScreen /= 2 : dyDebScreen = 2
        End If
        ' Titre de la legende et nom de la variable
        Dim ixScreen As Integer = CInt(dXdebScreen)
        Dim iyScreen As Integer = CInt(dyDebScreen)
        Dim iy As Integer
        AffichageCarte.DrawString(NomDiscret + " " + Fform1.ListBox1.SelectedItem, PoliceTitre, TextePinceau, ixScreen, iyScreen)
        ' Assigning to an Integer rounds the value. With HauteurCarre 16, the first bound label
        ' goes to 15 + 16*1.2 + 1 = 35.2, which becomes 35.
        iyScreen = iyScreen + HauteurCarre * 1.2 + 1
        ixScreen = dXdebScreen + LargeurCarre * 1.2

        ' Est ce que la variable est en densité ?
        Dim iDensi As Long, bEnDensite As Boolean
        Dim dBorneMin As Double
        bEnDensite = False
        ' The variable counts as density when its upper-cased name contains "DENSI" or "DICHT".
        ' Bounds, means, spreads and min/max are then passed through Math.Exp before display.
        iDensi = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
        If iDensi = 0 Then iDensi = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        If iDensi > 0 Then
            bEnDensite = True
            ' La borne max est en fait la borne de la dernière classe+1
            Try
                ' If this lookup throws, the error is swallowed and dBorneMin keeps its default of
                ' zero.
                dBorneMin = Math.Exp(Born(Nclas))
            Catch
            End Try
        Else
            dBorneMin = Born(Nclas)
        End If

        ' The top label is the upper bound of the highest class. Inside the loop, each class then
        ' adds its lower bound Born(NumPinceau-1) below its square.
        AffichageCarte.DrawString(ValeurFormat(dBorneMin), PoliceLigne, TextePinceau, ixScreen, iyScreen)
        iy = iyScreen

        For NumPinceau = Nclas To 1 Step -1

            ixScreen = dXdebScreen + LargeurCarre * 1.5
            iyScreen = iy + HauteurCarre * 0.7
            ' The brush is disposed before it is replaced, so only one text brush is alive at a
            ' time.
            TextePinceau.Dispose()
            TextePinceau = New SolidBrush(Color.Black)

            ' Recherche du libellé
            Dim sNbCas As String = ""
            Dim dNbCas As Long
            dNbCas = Effectifs(NumPinceau)
            ' Str puts a leading space before non-negative numbers, so a count of 5 prints as "N=
            ' 5". With a count of zero, only this part is printed.
            sNbCas = "N=" & Str(dNbCas)
            Dim dMoy As Double, dEcart As Double
            If dNbCas > 0 Then
                If bEnDensite = False Then
                    dMoy = Moyennes(NumPinceau)
                    dEcart = EcartTypes(NumPinceau)
                Else
                    dMoy = Moyennes(NumPinceau)
                    ' Exp is applied to the mean. A negative spread is kept as it is, so it is not
                    ' printed.
                    dMoy = Math.Exp(dMoy)
                    dEcart = EcartTypes(NumPinceau)
                    If dEcart >= 0 Then dEcart = Math.Exp(dEcart)
                End If
                ' "0.#0" keeps the leading zero below magnitude 1, so 0.5 shows as "0.50". "#.#0"
                ' prints 12.3 as "12.30".
                If Math.Abs(dMoy) < 1 Then
                    sNbCas &= "  M=" & Format(dMoy, "0.#0")
                Else
                    sNbCas &= "  M=" & Format(dMoy, "#.#0")
                End If
                ' The spread is printed only when it is non-negative; a negative value suppresses
                ' the S= part.
                If dEcart >= 0 Then
                    sNbCas &= "  S=" & Format(dEcart, "0.#0")
                End If
            End If

            ' Dessin du texte
            AffichageCarte.DrawString(sNbCas, PoliceLigneBorne, TextePinceau, ixScreen + 5, iyScreen - 2)

            ' Autres borne
            Dim dMinimas As Double, dMaximas As Double
            sNbCas = ""
            If bEnDensite = False Then
                dMinimas = Minimas(NumPinceau)
                dMaximas = Maximas(NumPinceau)
            Else
                dMinimas = Minimas(NumPinceau)
                dMinimas = Math.Exp(dMinimas)
                dMaximas = Maximas(NumPinceau)
                ' 1E+99 (min) and -1E+99 (max) mark missing values. Exp is applied to the min
                ' without a check, so the marker becomes +Infinity, which is why the test below
                ' also checks IsInfinity.
                If dMaximas <> -1.0E+99 Then dMaximas = Math.Exp(dMaximas)
            End If
            If Not (dMinimas = 1.0E+99 Or Double.IsInfinity(dMinimas)) Then
                If Math.Abs(dMinimas) < 1 Then
                    sNbCas &= "Min=" & Format(dMinimas, "0.#0")
                Else
                    sNbCas &= "Min=" & Format(dMinimas, "#.#0")
                End If
            End If
            If Not (dMaximas = -1.0E+99 Or Double.IsInfinity(dMaximas)) Then
                If Math.Abs(dMaximas) < 1 Then
                    sNbCas &= "  Max=" & Format(dMaximas, "0.#0")
                Else
                    sNbCas &= "  Max=" & Format(dMaximas, "#.#0")
                End If
            End If
            AffichageCarte.DrawString(sNbCas, PoliceLigneBorne, TextePinceau, ixScreen + 5, iyScreen + 7)

            ' Remplissage du carre
            ixScreen = CInt(dXdebScreen)
            ' The square's top sits half a square below the row start. The two text lines at
            ' offsets 0.7h-2 and 0.7h+7 sit beside it.
            iyScreen = iy + HauteurCarre * 0.5
            ' The fill brush is taken from PinceauxChoro by class number, which is the same index
            ' CouleurChoroReperer returns.
            AffichageCarte.FillRectangle(PinceauxChoro(NumPinceau), New Rectangle(ixScreen, iyScreen, LargeurCarre, HauteurCarre))
            AffichageCarte.DrawRectangle(Stylo, New Rectangle(ixScreen, iyScreen, CInt(LargeurCarre), CInt(HauteurCarre)))

            ' The next row starts 1.2 square heights below this square's top. Each class therefore
            ' takes 1.7h vertically, which is 27.2 pixels for h = 16.
            iy = iyScreen + HauteurCarre * 1.2
            iyScreen = iy
            ixScreen = CInt(dXdebScreen + LargeurCarre * 1.2)
            TextePinceau.Dispose()
            TextePinceau = New SolidBrush(Color.Black)

            ' Recherche du libellé
            iDensi = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If iDensi = 0 Then iDensi = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            If iDensi > 0 Then
                Try
                    dBorneMin = Math.Exp(Born(NumPinceau - 1))
                Catch
                End Try
            Else
                dBorneMin = Born(NumPinceau - 1)
            End If
            AffichageCarte.DrawString(ValeurFormat(dBorneMin), PoliceLigne, TextePinceau, ixScreen, iyScreen)

        Next
        ' Carre pour les manquantes
        If Effectifs(0) > 0 Then

            ' Drawn only when class 0 has members. The square is outlined but not filled, and its
            ' label comes from resource T0289.
            ixScreen = CInt(dXdebScreen)
            iyScreen = CInt(iy + HauteurCarre * 0.5)
            AffichageCarte.DrawRectangle(Stylo, New Rectangle(ixScreen, iyScreen, CInt(LargeurCarre), CInt(HauteurCarre)))

            iy = iyScreen + HauteurCarre * 1.2
            ' Puts the label 0.4 square heights below the square's top, level with the square.
            iyScreen = CInt(iy - HauteurCarre * 0.8)
            ixScreen = CInt(dXdebScreen + LargeurCarre * 1.2)
            TextePinceau.Dispose()
            TextePinceau = New SolidBrush(Color.Black)
            AffichageCarte.DrawString(RechercheResource("T0289"), PoliceLigne, TextePinceau, ixScreen, iyScreen)

        End If
        ' Calcul de l'auto correlation pour la représentation des ronds proportionnels + histogramme
        Dim recCorr As Rectangle
        If Fform1.CheckBox19.Checked = True Then
            If (TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport") Or TypeCarteEnCours = "Choro_VariableRapport" Then
                ixScreen = dXdebScreen + 3
                ' The neighbours by order, when no neighbourhood has been computed yet.
                If OrdreVoisinageEnCours = 0 Then CalculerVoisinages()
                ' If computing neighbourhoods still leaves the order at zero, the whole table is
                ' skipped.
                If OrdreVoisinageEnCours > 0 Then
                    AutocorrelationCalculCoefficients()

                    ' Calcul de la position de la légende de l'autocorrélation (bas de la légende de la carte choro)
                    If YaAffichageMultiple = False Then
                        iyScreen += 15
                    Else
                        iyScreen += 2
                    End If


                    ' The box has a fixed size and does not grow with the number of orders listed
                    ' below.
                    recCorr.Y = iyScreen + 7
                    recCorr.X = ixScreen - 3
                    If YaAffichageMultiple = False Then
                        recCorr.Height = 135
                        recCorr.Width = 120
                    Else
                        recCorr.Height = 128
                        recCorr.Width = 95
                    End If
                    AffichageCarte.DrawRectangle(Pens.Black, recCorr)
                    iyScreen += 9
                    Dim sCorrelation As String = RechercheResource("T0286") & vbCrLf & RechercheResource("T0288")
                    Dim sCorrelation2 As String = RechercheResource("T0287")

                    AffichageCarte.DrawString(sCorrelation, PoliceLigne, TextePinceau, ixScreen, iyScreen)
                    If YaAffichageMultiple = False Then
                        iyScreen = iyScreen + 22
                    Else
                        iyScreen = iyScreen + 18
                    End If

                    AffichageCarte.DrawString(sCorrelation2, PoliceLigne, TextePinceau, ixScreen, iyScreen)

                    Dim dblCorr As Double
                    ' Passage à une boucle basée sur l'ordre sélectionné
                    For iOrdre As Integer = 1 To OrdreVoisinageEnCours
                        iyScreen = iyScreen + 10
                        sCorrelation = Format(CDbl(iOrdre), "##")
                        ' Orders below 10 get two extra spaces so that one- and two-digit orders
                        ' line up.
                        If iOrdre < 10 Then sCorrelation = "   " & sCorrelation Else sCorrelation = " " & sCorrelation
                        dblCorr = AutoCorrMoran(iOrdre)
                        ' -1E+99 and NaN both show as "xxxx".
                        If dblCorr <> -1.0E+99 And Not Double.IsNaN(dblCorr) Then
                            sCorrelation2 = Format(dblCorr, "##0.00")
                            ' Both separators are tested because Format uses the current culture's
                            ' decimal separator.
                            If sCorrelation2 = "0.00" Or sCorrelation2 = "0,00" Then
                                ' Pour que les valeurs 0.00 soient bien alignées
                                sCorrelation2 = " " & sCorrelation2
                            End If
                        Else
                            sCorrelation2 = "xxxx  "
                        End If
                        Dim sCorrelation3 As String
                        ' The gap is one space shorter before a negative value, leaving room for
                        ' the minus sign. This must run before dblCorr is overwritten with the
                        ' Geary value on the next line.
                        If dblCorr >= 0 Or dblCorr = -1.0E+99 Then sCorrelation3 = "       " Else sCorrelation3 = "      "
                        dblCorr = AutoCorrGeary(iOrdre)
                        Dim sCorrelation4, sCorrelation5 As String
                        If dblCorr <> -1.0E+99 And Not Double.IsNaN(dblCorr) Then
                            sCorrelation4 = Format(dblCorr, "##0.00")
                            sCorrelation4 &= " "
                        Else
                            sCorrelation4 = "xxxx"
                        End If
                        If dblCorr >= 0 Or dblCorr = -1.0E+99 Then sCorrelation5 = "          " Else sCorrelation5 = "         "
                        Dim sCorrelationTotal As String = sCorrelation & sCorrelation3 & sCorrelation2 & sCorrelation5 & sCorrelation4
                        AffichageCarte.DrawString(sCorrelationTotal, PoliceLigne, TextePinceau, ixScreen, iyScreen)
                    Next
                End If
            End If
        End If

        ' Released in the reverse of creation order. The text brush is the last one created by the
        ' loop or by the sections after it.
        PoliceTitre.Dispose()
        PoliceLigne.Dispose()
        PoliceLigneBorne.Dispose()
        TextePinceau.Dispose()
        Stylo.Dispose()

        LegendeLastXEcran = CInt(dXdebScreen)
        ' Records the legend's end, 10 pixels above the last text row drawn, for later drawing.
        LegendeLastYEcran = iyScreen - 10

        ' Lets pending window messages, including repaints, run before returning.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Maps each class one-to-one to its brush index and returns it through the ByRef parameter.
    ''' </summary>
    Public Sub CouleurChoroReperer(ByVal ClasseEnCours As Integer, ByRef NumPinceau As Integer)
        ' Description         : trouver le pinceau correspondant a la classe en cours
        '                     : peut se compliquer en cas de classes cavalieres
        ' Parametres d'entree : Classe en cours
        ' Parametres clefs    : Aucun
        ' Resultats           : Numero de pinceau a utiliser

        NumPinceau = ClasseEnCours
    End Sub

    ''' <summary>
    ''' Exits at once when EMFsansLegende is set, so IdentiteEcrireTexte is not called in that case.
    ''' Example: on a 1000 by 700 form, the frame runs from the origin to (740, 570).
    ''' </summary>
    Public Sub C0_CadreTracer()
        ' Description         : Dessin du cadre de fond de la carte

        ' Parametres clefs    : Aucun

        ' Modif du 2 juillet 2017

        If EMFsansLegende = True Then Exit Sub

        Dim Stylo = New Pen(Color.WhiteSmoke)
        Dim ixScreen As Integer
        Dim iyScreen As Integer
        ixScreen = CInt(Fform1.Width * 0.74)
        iyScreen = CInt(Fform1.Height - 130)
        If YaAffichageMultiple = True Then
            Dim dWidthScreen As Integer = Fform1.Width - Fform1.GroupBox3.Width
            Dim dHeightScreen As Integer = Fform1.Height - 10
            ' In multiple display, the frame covers half of the width left beside GroupBox3 and
            ' 45% of the height minus 10.
            ixScreen = CInt(dWidthScreen * 0.5)
            iyScreen = CInt(dHeightScreen * 0.45)
        End If
        AffichageCarte.DrawRectangle(Stylo, New Rectangle(0, 0, ixScreen, iyScreen))
        Stylo.Dispose()
        ' Called only after the frame has been drawn.
        Call IdentiteEcrireTexte()
    End Sub
End Module
