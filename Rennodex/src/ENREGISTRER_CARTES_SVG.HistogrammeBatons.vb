' Writes two legend layers into the shared SVG stream FileStreamAI: a histogram of the choropleth
' classes (filled bars, a cumulative-percent curve and a strip of density sticks) and a bar
' diagram of nominal modalities. Each public routine opens an Inkscape layer group, writes caption
' lines through EcrireTexteSVG, and builds paths whose y values pass through RetournerCoordYSVG.
' Positions are taken from LegendeLastXPost and LegendeLastYPost. Each routine then closes its
' group and lowers LegendeLastYPost, so the next legend is drawn below it. EcrireIdentifiantSVG
' writes one text element whose letter spacing depends on its font size.
Partial Module ENREGISTRER_CARTES_SVG
    ''' <summary>
    ''' Writes a single-line Inkscape text element at (XX, YY). Texte is inserted verbatim between
    ''' the tags, so it must already be valid XML text.
    ''' </summary>
    Private Sub EcrireIdentifiantSVG(XX As Double, YY As Double, Texte As String, FileStreamAI As System.IO.StreamWriter, Taille As Integer)
        FileStreamAI.WriteLine("<text")
        FileStreamAI.WriteLine("xml:space=""preserve""")

        ' Str puts a leading space before a positive number, so Mid(..., 2) drops it; for example,
        ' Str(8) is " 8" and becomes "8px".
        FileStreamAI.WriteLine("style=""font-style:normal;font-weight:normal;font-size:" & Mid(Str(Taille), 2) & "px;line-height:125%;font-family:Arial;letter-spacing:0px;word-spacing:0px;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;-inkscape-font-specification:'Arial, Condensed';font-stretch:condensed;font-variant:normal;text-anchor:start;text-align:start;writing-mode:lr""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """")
        FileStreamAI.WriteLine("id=""texte""")
        FileStreamAI.WriteLine("sodipodi:linespacing =""125%""><tspan")
        FileStreamAI.WriteLine("sodipodi:role=""line""")
        ' Only sizes 2, 4, 6 and 8 get a tighter letter spacing, equal to -0.05 px per font pixel.
        ' Any other size writes no style attribute on the tspan.
        Select Case Taille
            Case 2
                FileStreamAI.WriteLine("style=""letter-spacing:-0.1px""")
            Case 4
                FileStreamAI.WriteLine("style=""letter-spacing:-0.2px""")
            Case 6
                FileStreamAI.WriteLine("style=""letter-spacing:-0.3px""")
            Case 8
                FileStreamAI.WriteLine("style=""letter-spacing:-0.4px""")
        End Select
        FileStreamAI.WriteLine("id=""tspan2162""")
        FileStreamAI.WriteLine("x=""" & Str(XX) & """")
        FileStreamAI.WriteLine("y=""" & Str(YY) & """>" &
                  Texte & "</tspan></text>")
    End Sub

    ''' <summary>
    ''' Draws the class histogram legend. Bar heights are proportional to count divided by class
    ''' width, so classes of unequal width compare fairly. A cumulative curve and downward density
    ''' sticks come from the finer distribution that HistogrammeEffectifsCourbeDiagramme puts into
    ''' Fc.
    ''' </summary>
    Public Sub C1d_ChoroRapportHistogrammeSVG()

        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim Titre As String = RechercheResource("T0207") & " " & NomVar
        FileStreamAI.WriteLine("<g") 'contours
        FileStreamAI.WriteLine("inkscape:Label=""" & Titre & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & Titre & """>")
        ' Np is both the number of fine classes requested for Fc and the drawing width in units,
        ' so each fine class takes one unit. Fc column 1 is read as a count, and columns 2 and 3
        ' as the lower and upper bound.
        Dim Np As Integer = 130
        Dim ValMax As Long
        Dim Ic1 As Long
        Dim ClasseMax As Integer
        Dim TitreLigne1 As String
        Dim TitreLigne2 As String
        Dim TitreLigne3 As String
        Dim LigneTit5 As String
        Dim Ligne6 As String
        Dim XX, XA, YY As Double
        Dim Indic As Long
        Dim ColorPalier As String
        Dim X1, Y1b, Y1, X2 As Double
        Dim Styles As String
        Dim XLegende, DensiteMin, DensiteMax, DensiteMaxFc, YYmin, DY As Double
        Dim AmplitudeBornes, amplitudeMax As Double
        Dim Texte As String
        Dim Ymin As Double
        Dim X As Long
        Dim SommePourcentCumules, YYB, SommeFDR As Double
        Dim CouleurSVG As String


        '-----------------------------
        Dim Fc(Np, 3) As Double
        Dim DensiteAUtiliser(Nclas) As Double
        Dim coul(0, 0) As Integer

        Call GAMMES_COULEURS.SelectionnerGammeCouleur(coul)

        '............................................
        '   Recherche de l'effectif maxi
        '............................................
        ValMax = 0
        ' The strict comparison keeps the first class that reaches the maximum. If every count is
        ' 0, ValMax and ClasseMax both stay 0.
        For Ic1 = 1 To Nclas
            If ValMax < EffectifsHistogramme(Ic1) Then
                ValMax = EffectifsHistogramme(Ic1)
                ClasseMax = Ic1
            End If
        Next

        NomVar = NomVarStatSansType(NumVarSelectCouleur)
        TitreLigne1 = RechercheResource("T0292")
        TitreLigne2 = RechercheResource("T0293")
        TitreLigne3 = RechercheResource("T0294")
        LigneTit5 = "'" & NomVar & "'"
        Ligne6 = RechercheResource("T0219") & Str(ValMax) & " " & RechercheResource("T0295") & Str(ClasseMax)
        ' The caption starts 20 units right of and 60 units below the previous legend. Its five
        ' lines are 8 units apart, matching the font size of 8.
        XLegende = LegendeLastXPost + 20
        YYmin = LegendeLastYPost - 60

        Ymin = RetournerCoordYSVG(YYmin)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne1, FileStreamAI, 8)
        Ymin = RetournerCoordYSVG(YYmin - 8)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne2, FileStreamAI, 8)
        Ymin = RetournerCoordYSVG(YYmin - 16)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne3, FileStreamAI, 8)
        Ymin = RetournerCoordYSVG(YYmin - 24)
        EcrireTexteSVG(XLegende, Ymin, LigneTit5, FileStreamAI, 8)
        Ymin = RetournerCoordYSVG(YYmin - 32)
        EcrireTexteSVG(XLegende, Ymin, Ligne6, FileStreamAI, 8)


        ' Puts the chart back at the legend abscissa and 16 units lower. Its baseline, YYmin -
        ' 100, therefore sits below the last caption line.
        XLegende -= 20
        YYmin -= 16

        '............................................
        '   Recherche de la densite maxi
        '............................................
        DensiteMax = -1E+99
        ' Density is count divided by class width; for example, 20 items between bounds 10 and 15
        ' give 4. A zero-width class keeps a 0 density so that it still holds its index.
        For Ic1 = 1 To Nclas
            AmplitudeBornes = Math.Abs(Born(Ic1) - Born(Ic1 - 1))
            If AmplitudeBornes > 0 Then
                DensiteAUtiliser(Ic1) = EffectifsHistogramme(Ic1) / AmplitudeBornes
                DensiteMax = Math.Max(DensiteMax, DensiteAUtiliser(Ic1))
            Else 'on decide d'afficher une densite avec une valeur nulle, pour conserver le compte des feuillets à afficher.
                DensiteAUtiliser(Ic1) = 0
            End If
        Next Ic1

        amplitudeMax = Math.Abs(Born(Nclas) - Born(0))

        ' Both values are divisors in the x and y scales below. When either is 0, nothing is
        ' drawn, but the code at 5000 still moves the legend position and closes the group.
        If amplitudeMax = 0 Or DensiteMax = 0 Then
            GoTo 5000
        End If

        '............................................
        '   Construction des rectangles
        '............................................

        For Ic1 = 1 To Nclas
            XX = 0
            XA = 0
            ' When the selected list entry contains "DENSI" or "DICHT", the bounds are treated as
            ' logarithms and exponentiated for display, rounded to 2 decimals. If an exception is
            ' raised, XX and XA stay 0.
            Indic = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If Indic = 0 Then Indic = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")

            If Indic > 0 Then 'densite logart
                Try
                    XX = Math.Round(Math.Exp(Born(Ic1 - 1)), 2)
                    XA = Math.Round(Math.Exp(Born(Ic1)), 2)
                Catch
                End Try
            Else 'densite brute
                XX = Born(Ic1 - 1)
                XA = Born(Ic1)
            End If

            '...............................................
            '   Remplissage des rectangles en couleur
            '...............................................
            Ligne6 = "[" & RechercheResource("T0308") & " n°" & Str(Ic1) & "] "
            ' The element id carries the class number, its displayed bounds and its count, so each
            ' bar can be identified in an SVG editor.
            Ligne6 = Ligne6 & "[min :" & Str(Math.Round(XX, 4)) & "]"
            Ligne6 = Ligne6 & "[max :" & Str(Math.Round(XA, 4)) & "] "
            Ligne6 = Ligne6 & "[" & RechercheResource("T0309") & " :" & Str(Effectifs(Ic1)) & "] "
            ColorPalier = CouleurHexaSVG(PinceauxChoroPost(Ic1))
            Styles = "<path" & vbCrLf & "style=""fill:#" & ColorPalier & ";"
            Styles = Styles & "fill-rule:evenodd;"
            Styles = Styles & "stroke:#000000;"
            Styles = Styles & "stroke-width:0.2px;"
            Styles = Styles & "stroke-linecap:butt;"
            Styles = Styles & "stroke-linejoin:miter;"
            Styles = Styles & "stroke-opacity:1 """

            ' Maps bounds linearly onto 130 units starting at offset 20. For example, with
            ' Born(0)=0 and Born(Nclas)=100, a class from 25 to 50 spans x = 52.5 to 85 before
            ' XLegende is added.
            X1 = (130 / amplitudeMax) * (Born(Ic1 - 1) - Born(0)) + 20
            X2 = (130 / amplitudeMax) * (Born(Ic1) - Born(0)) + 20

            X1 = X1 + XLegende
            X2 = X2 + XLegende
            'restreindre le rectangle 1 entre YYmin et YYmin+60
            If Effectifs(Ic1) > 0 Then
                ' The densest class is 60 units tall. A non-empty class is at least 1 unit tall so
                ' it stays visible, and an empty class has no height.
                Y1 = (60 / DensiteMax) * DensiteAUtiliser(Ic1)
                If Y1 < 1 Then Y1 = 1
            Else
                Y1 = 0
            End If
            ' Shifts the height onto the baseline YYmin - 100; for example, a class at half the
            ' maximum density has its top at YYmin - 70.
            Y1 = Y1 - 100
            Y1 = Y1 + YYmin
            Y1b = YYmin - 100

            ' Zero-width classes produce no element.
            If Born(Ic1) <> Born(Ic1 - 1) Then
                ' The closed path runs along the baseline, up the right side, across the top and
                ' back down, so it fills the whole bar.
                If Effectifs(Ic1) > 0 Then
                    Styles = Styles & " d="""
                    Styles = Styles & "M " & Str(Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1b, 1))) & " " 'l on retrace les contours
                    Styles = Styles & Str(Math.Round(X2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1b, 1))) & " " 'de chaque classe avec le bord noir
                    Styles = Styles & Str(Math.Round(X2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1, 1))) & " "
                    Styles = Styles & Str(Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1, 1))) & " "
                    Styles = Styles & "L " & Str(Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1b, 1))) & " "
                    Styles = Styles & "z """
                    FileStreamAI.WriteLine(Styles)
                    FileStreamAI.WriteLine("id=""" & Ligne6 & """ />")
                Else
                    ' An empty class has Y1 on the baseline, so only an open horizontal segment is
                    ' drawn there.
                    Styles = Styles & " d="""
                    Styles = Styles & "M " & Str(Math.Round(X2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1, 1))) & " "
                    Styles = Styles & Str(Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(Y1, 1))) & " "
                    Styles = Styles & """"
                    FileStreamAI.WriteLine(Styles)
                    FileStreamAI.WriteLine("id=""" & Ligne6 & """ />")
                End If
            End If

        Next Ic1
        '...........................................
        '   Contour en noir des rectangles
        '...........................................
        CouleurSVG = "0 0 1 XA"
        ' Sets the stroke colour of the cumulative curve. The style string stays open so that the
        ' loop below can append its d attribute.
        CouleurSVG = CouleurHexaSVG(CouleurSVG)
        Styles = "<path" & vbCrLf & "style=""fill:none;"
        Styles = Styles & "fill-rule:evenodd;"
        Styles = Styles & "stroke:#" & CouleurSVG & ";"
        Styles = Styles & "stroke-width:0.4px;"
        Styles = Styles & "stroke-linecap:butt;"
        Styles = Styles & "stroke-linejoin:miter;"
        Styles = Styles & "stroke-opacity:1"""

        '...............................................
        '   Calcul des xx et yy de la courbe
        '   Courbe en forme de marches d'escalier
        '...............................................
        Call HistogrammeEffectifsCourbeDiagramme(Fc, Np)

        ' Assigning Nothing to a Double sets it to 0. SommeFDR is the total of the fine counts and
        ' is later used as the denominator of the cumulative fraction.
        SommeFDR = Nothing
        For Ic1 = 1 To Np
            SommeFDR += Fc(Ic1, 1)
        Next
        SommePourcentCumules = Nothing
        XX = 20
        YY = -100
        Texte = RechercheResource("T0312") ' Courbe des percents cumules
        Indic = 0
        For X = 1 To Np
            ' Empty fine classes add no vertex, so the curve runs straight across them. The last
            ' class is always kept, so the curve ends at 100% at x = Np + 20.
            If Fc(X, 1) = 0 And X < Np Then Continue For 'on ne prend pas en compte les classes vides
            XA = X + 20
            SommePourcentCumules += Fc(X, 1)
            ' The cumulative fraction is scaled to 60 units above the baseline; for example, half
            ' of the total gives -70, and the full total gives -40.
            YYB = 60 * (SommePourcentCumules / SommeFDR) - 100
            ' The first point opens the path with a move from the baseline origin (20, -100).
            ' Later points are appended as implicit line-to coordinates, and the path is left
            ' unclosed.
            Select Case Indic
                Case 0
                    Styles = Styles & " d="""
                    Styles = Styles & "M " & Str(Math.Round(XX + XLegende, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY + YYmin, 1))) & " " 'l on retrace les contours
                    Styles = Styles & Str(Math.Round(XA + XLegende, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YYB + YYmin, 1))) & " " 'de chaque classe avec le bord noir
                    Indic = 1
                Case 1
                    Styles = Styles & Str(Math.Round(XA + XLegende, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YYB + YYmin, 1))) & " "
            End Select
            YY = YYB
            XX = XA
        Next
        Styles = Styles & """"
        FileStreamAI.WriteLine(Styles)
        FileStreamAI.WriteLine("id=""" & Texte & """ />")
        '...............................................
        '   Construction de la courbe des densités
        '...............................................
        If Fform1.CheckBox4.Checked = False Then
            ' CheckBox4 selects which of the two colours the density sticks are drawn in.
            CouleurSVG = "1 0 0 XA"
        Else
            CouleurSVG = "0 0 0 XA"
        End If
        CouleurSVG = CouleurHexaSVG(CouleurSVG)
        ' The sticks hang downward from one unit below the histogram baseline. XX moves one unit
        ' for every fine class, empty or not, so stick X lands at x = 19 + X.
        XX = 20
        YY = -101
        DensiteMaxFc = -1E+99
        For X = 1 To Np
            DensiteMaxFc = Math.Max(DensiteMaxFc, Fc(X, 1))
        Next
        For X = 1 To Np
            If Fc(X, 1) = 0 Then
                XX = XX + 1
            Else
                Styles = "<path" & vbCrLf & "style=""fill:none;"
                Styles = Styles & "fill-rule:evenodd;"
                Styles = Styles & "stroke:#" & CouleurSVG & ";"
                Styles = Styles & "stroke-width:0.4px;"
                Styles = Styles & "stroke-linecap:butt;"
                Styles = Styles & "stroke-linejoin:miter;"
                Styles = Styles & "stroke-opacity:1"""
                ' The tallest stick is 40 units, and any non-empty class gets at least 1 unit; for
                ' example, a count of 5 with a maximum of 20 gives a stick from -101 to -111.
                DY = 40 / DensiteMaxFc * Fc(X, 1)
                If Fc(X, 1) > 0 And DY < 1 Then DY = 1
                YYB = YY - DY
                Styles = Styles & " d="""
                Styles = Styles & "M " & Str(Math.Round(XX + XLegende, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY + YYmin, 1))) & " " 'l on retrace les contours
                Styles = Styles & Str(Math.Round(XX + XLegende, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YYB + YYmin, 1))) & " " 'de chaque classe avec le bord noir
                Styles = Styles & """"
                FileStreamAI.WriteLine(Styles)

                DensiteMin = 0
                DensiteMax = 0
                ' This is the same logarithm test as for the bars, applied to the bounds held in
                ' Fc columns 2 and 3.
                Indic = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
                If Indic = 0 Then Indic = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")

                If Indic > 0 Then 'densite logart
                    Try
                        DensiteMin = Math.Round(Math.Exp(Fc(X, 2)), 2)
                        DensiteMax = Math.Round(Math.Exp(Fc(X, 3)), 2)
                    Catch
                    End Try
                Else 'densite brute
                    DensiteMin = Fc(X, 2)
                    DensiteMax = Fc(X, 3)
                End If

                Ligne6 = "[" & RechercheResource("T0309") & " :" & Str(Fc(X, 1)) & "] "
                Ligne6 = Ligne6 & "[min : " & Str(Math.Round(DensiteMin, 4)) & "] "
                Ligne6 = Ligne6 & "[max : " & Str(Math.Round(DensiteMax, 4)) & "] "
                FileStreamAI.WriteLine("id=""" & Ligne6 & """ />")

                XX = XX + 1
            End If
        Next
5000:   LegendeLastYPost -= 230
        FileStreamAI.WriteLine("</g>") 'description
    End Sub

    ''' <summary>
    ''' Draws one bar per nominal modality. Bar heights are scaled to the largest count, and the
    ''' bars sit in a row to the right of every existing layer.
    ''' </summary>
    Public Sub C2d_ChoroNominaleDiagramBatonsSVG()

        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim Titre As String = RechercheResource("T1102") & " " & NomVar
        FileStreamAI.WriteLine("<g") 'contours
        FileStreamAI.WriteLine("inkscape:Label=""" & Titre & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & Titre & """>")
        Dim ValMax As Long = 0
        Dim ClasseMax As Integer
        ' The first modality that reaches the maximum wins. If every count is 0, ClasseMax stays 0
        ' and Modalites(0) is named in the caption.
        For Ic1 As Long = 1 To nModalites
            If ValMax < EffectifModalite(Ic1) Then
                ValMax = EffectifModalite(Ic1)
                ClasseMax = Ic1
            End If
        Next

        NomVar = NomVarStatSansType(NumVarSelectCouleur)
        Dim TitreLigne1 As String = RechercheResource("T0296")
        Dim TitreLigne2 As String = RechercheResource("T0298")
        Dim TitreLigne3 As String = RechercheResource("T0299")
        Dim LigneTit5 As String = " '" & NomVar & "'"
        ' Unlike EcrireIdentifiantSVG callers, this escapes the modality name, so characters such
        ' as < or & cannot break the XML.
        Dim Ligne6 As String = RechercheResource("T0219") & Str(ValMax) & " " & RechercheResource("T0297") & " '" & System.Security.SecurityElement.Escape(Modalites(ClasseMax)) & "'"
        Dim XLegende As Double = LegendeLastXPost + 20
        Dim YYmin As Double = LegendeLastYPost - 60

        Dim Ymin As Double = RetournerCoordYSVG(YYmin)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne1, FileStreamAI, 10)
        Ymin = RetournerCoordYSVG(YYmin - 10)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne2, FileStreamAI, 10)
        Ymin = RetournerCoordYSVG(YYmin - 20)
        EcrireTexteSVG(XLegende, Ymin, TitreLigne3, FileStreamAI, 10)
        Ymin = RetournerCoordYSVG(YYmin - 30)
        EcrireTexteSVG(XLegende, Ymin, LigneTit5, FileStreamAI, 10)
        Ymin = RetournerCoordYSVG(YYmin - 40)
        EcrireTexteSVG(XLegende, Ymin, Ligne6, FileStreamAI, 10)

        YYmin -= 20

        ' The width is truncated to a whole number; for example, 7 modalities give 150/7 = 21.4,
        ' so 21, and the row is 147 units wide.
        Dim LargeurRect = 150 / nModalites
        LargeurRect = Int(LargeurRect)
        ' The bars start to the right of every layer, not at the caption abscissa XLegende.
        Dim AbscOrigine As Double = Math.Round(XmaxTousCalques, 4) + 20 'pour eviter que les diagrammes ne se chevauchent
        For Nc = 1 To nModalites
            ' Each bar begins where the previous one ends, so the bars share edges.
            Dim XX1 As Double = LargeurRect * (Nc - 1) + AbscOrigine
            Dim XX2 As Double = LargeurRect * Nc + AbscOrigine

            ' The most frequent modality is 60 units tall. When ValMax is 0, the ratio is NaN, and
            ' because NaN > 0 is false, such bars, like empty modalities, get a height of 1.
            Dim YY1 As Double = (60 / ValMax) * EffectifModalite(Nc)
            If Not (YY1 > 0) Then YY1 = 1
            YY1 -= 100
            YY1 += YYmin
            ' Bars rise from the same baseline, 100 units below YYmin, as in the histogram.
            Dim YY1b As Double = YYmin - 100


            'couleur remplir le diagramme
            Dim ColorClasse As String = CouleurHexaSVG(PinceauxChoroPost(Nc))
            Dim Styles As String = "<path" & vbCrLf & "style=""fill:#" & ColorClasse & ";"
            Styles = Styles & "fill-rule:evenodd;"
            Styles = Styles & "stroke:#000000;"
            Styles = Styles & "stroke-width:0.2px;"
            Styles = Styles & "stroke-linecap:butt;"
            Styles = Styles & "stroke-linejoin:miter;"
            Styles = Styles & "stroke-opacity:1"""
            Styles = Styles & vbCrLf & "d="""
            Styles = Styles & "M " & Str(Math.Round(XX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY1b, 1))) & " "
            Styles = Styles & Str(Math.Round(XX2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY1b, 1))) & " "
            Styles = Styles & Str(Math.Round(XX2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY1, 1))) & " "
            Styles = Styles & Str(Math.Round(XX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY1, 1))) & " "
            Styles = Styles & "L " & Str(Math.Round(XX1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(YY1b, 1))) & " "
            Styles = Styles & "z """
            FileStreamAI.WriteLine(Styles)
            ' These bar paths are closed without an id attribute.
            FileStreamAI.WriteLine(" />")

        Next Nc

        ' The next legend is placed 200 units lower.
        LegendeLastYPost -= 200
        FileStreamAI.WriteLine("</g>") 'description

    End Sub
End Module
