' Writes the legend layer of a choropleth map into the SVG text stream FileStreamAI. Each legend
' is an Inkscape layer group holding a title, one coloured box per class or category with its
' label, an optional box for unknown values and, for ratio maps, an optional table of
' autocorrelation values by neighbourhood order. Both legend writers start at the corner
' XmaxTousCalques/YmaxTousCalques and step downward by fixed amounts. They hand each box to a
' caisson helper that writes one closed path plus a text label. Y positions stay in internal
' coordinates and go through RetournerCoordYSVG only when written out. After closing the group,
' each writer stores LegendeLastXPost/LegendeLastYPost as the point where the legend ends.
Option Strict Off
Option Explicit On

Partial Module ENREGISTRER_CARTES_SVG
    ''' <summary>
    ''' Writes the legend for a classed numeric (ratio) variable. Classes run from Nclas down to 1,
    ''' so the highest class is drawn at the top. Born(i-1) and Born(i) are the lower and upper
    ''' bounds of class i. When the selected list item contains "DENSI" or "DICHT"
    ''' (case-insensitive), bounds, means and standard deviations are passed through Math.Exp,
    ''' following the log-transform note below.
    ''' </summary>
    Private Sub C1b_ChoroRapportLegendeSVG()
        Dim nomVariable As String
        Dim nomCalque As String

        nomVariable = NomVarStatSansType(NumVarSelectCouleur)
        nomCalque = RechercheResource("T0303") & " " & nomVariable

        ' The group's label and id are the same text. The attributes go on separate lines, and the
        ' opening tag is only closed by the ">" on the id line.
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & nomCalque & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & nomCalque & Chr(34) & ">")

        IdentiteEcrireTexteSVG(FileStreamAI)

        'ennuyeux mais pour selfcontained il faut convertir toutes les data (surtoutles decimal en double
        Dim XdebutL As Double
        ' The title sits 20 units right of the map extent at its top Y and is converted to SVG Y
        ' here. XXdebut/YYdebut below stay unconverted, because the helpers convert them
        ' themselves.
        XdebutL = Math.Round(XmaxTousCalques + 20, 4)
        Dim YdebutL As Double
        YdebutL = Math.Round(YmaxTousCalques, 4)
        YdebutL = RetournerCoordYSVG(YdebutL)

        EcrireTexteSVG(XdebutL, YdebutL, NomDiscret & " " & nomVariable, FileStreamAI, 10)

        Dim XXdebut As Double
        Dim YYdebut As Double
        XXdebut = Math.Round(XmaxTousCalques, 4)
        YYdebut = Math.Round(YmaxTousCalques, 4)

        Dim CouleurClasse As String
        Dim TexteBorneL As String
        Dim PosDensite As Long

        ' Each class lowers YYdebut by 20. With Nclas = 5 and a start of 500, boxes are anchored
        ' at 500, 480, 460, 440 and 420, and YYdebut ends at 400.
        For i As Long = Nclas To 1 Step -1
            CouleurClasse = PinceauxChoroPost(i)

            Dim MinL As Double
            Dim MaxL As Double
            Dim MoyennesL As Double
            Dim EcarttypesL As Double

            MinL = 0
            MaxL = 0
            MoyennesL = 0
            EcarttypesL = 0

            PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If PosDensite = 0 Then
                PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            End If
            '-------------------------------------------------------------

            If PosDensite > 0 Then
                ' With an empty Catch, any value not yet assigned when an exception occurs keeps
                ' the 0 set just above.
                Try
                    MinL = Math.Round(Math.Exp(Born(i - 1)), 4)
                    MaxL = Math.Round(Math.Exp(Born(i)), 4)
                    MoyennesL = Math.Round(Math.Exp(Moyennes(i)), 2)
                    EcarttypesL = Math.Round(Math.Exp(EcartTypes(i)), 2)
                    'les trucs eponymes doivent etre mis sous etat expo s'il y a une
                    'transfo log
                Catch
                End Try
            Else
                MinL = Math.Round(Born(i - 1), 4)
                MaxL = Math.Round(Born(i), 4)
                MoyennesL = Math.Round(Moyennes(i), 2)
                EcarttypesL = Math.Round(EcartTypes(i), 2)
            End If

            ' This text holds class number, min, max, count, mean and standard deviation. Str
            ' prefixes non-negative numbers with a space. It is written as the box path's id, not
            ' as visible text.
            TexteBorneL = "[" & RechercheResource("T0308") & " né" & Str(i) & "] "
            TexteBorneL = TexteBorneL & "[min :" & Str(MinL) & "]"
            TexteBorneL = TexteBorneL & "[max :" & Str(MaxL) & "] "
            TexteBorneL = TexteBorneL & "[" & RechercheResource("T0309") & " :" & Str(Effectifs(i)) & "] "
            TexteBorneL = TexteBorneL & "[" & RechercheResource("T0310") & " :" & Str(MoyennesL) & "] "
            TexteBorneL = TexteBorneL & "[" & RechercheResource("T0311") & " :" & Str(EcarttypesL) & "]"

            Dim FormatbarreValeurCritereL As String
            Dim ValeurCritereL As Double

            PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If PosDensite = 0 Then
                PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            End If
            If PosDensite > 0 Then
                Try
                    ' Only the upper bound of each class is drawn, as text beside its box, rounded
                    ' to 2 decimals.
                    ValeurCritereL = Math.Exp(Born(i))
                Catch
                End Try
            Else
                ValeurCritereL = Born(i)
            End If

            FormatbarreValeurCritereL = Str(Math.Round(ValeurCritereL, 2))

            C1c_ChoroRapportLegendeCaissonSVG(XXdebut, YYdebut, FormatbarreValeurCritereL, TexteBorneL, CouleurClasse)

            ' 20 units per class, while boxes are 15 tall, which leaves a 5-unit gap between
            ' boxes.
            YYdebut = YYdebut - 20
        Next i
        '------------------------------traiter ici la borne mini-----------------

        Dim FormatbarreValeurCritereLO As String
        Dim ValeurCritereLO As Double

        ' The lowest bound Born(0) is written once, after the loop. It uses the same density test
        ' and exponentiation as the class bounds.
        PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
        If PosDensite = 0 Then
            PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
        End If
        If PosDensite > 0 Then
            Try
                ValeurCritereLO = Math.Exp(Born(0))
            Catch
            End Try
        Else
            ValeurCritereLO = Born(0)
        End If
        FormatbarreValeurCritereLO = Str(Math.Round(ValeurCritereLO, 2))

        Dim xminiL As Double
        ' XXdebut + 55 matches the helper's label x (XXdebut + 20 + 30 + 5). If the last box was
        ' anchored at 420, YYdebut is 400 here and the label lands at 377, just under that box's
        ' bottom edge at 380.
        xminiL = XXdebut + 55
        YdebutL = YYdebut - 25 + 2
        YdebutL = RetournerCoordYSVG(YdebutL)
        EcrireTexteSVG(xminiL, YdebutL, FormatbarreValeurCritereLO, FileStreamAI, 8)

        '-----------------------------ajout caisson manquant si necessaire---------------------
        '------------------
        'SVG
        'si presence des inconnus
        If Effectifs(0) > 0 Then
            'l'effectif comprend les manquant
            'preparer un caisson additionnel
            CouleurClasse = PinceauxChoroPost(0)        'blanc pas important
            ' An extra box for unknown values is drawn when Effectifs(0) > 0. It takes the slot at
            ' the current YYdebut and does not lower YYdebut afterwards; the table code below
            ' compensates for this. Its label is the T0289 text, which the helper recognises to
            ' place the label lower.
            FormatbarreValeurCritereLO = RechercheResource("T0289")
            TexteBorneL = "[" & FormatbarreValeurCritereLO & "]"
            C1c_ChoroRapportLegendeCaissonSVG(XXdebut, YYdebut, FormatbarreValeurCritereLO, TexteBorneL, CouleurClasse)

        End If

        '---------------------------------------
        If TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport" _
        Or TypeCarteEnCours = "Choro_VariableRapport" Then
            ' The enclosing test reads as (Choro+Cercles And TypeRapport) Or
            ' Choro_VariableRapport, because And binds tighter than Or. The table is drawn only
            ' when a neighbourhood order is set and CheckBox19 is checked.
            If OrdreVoisinageEnCours > 0 And Fform1.CheckBox19.Checked = True Then
                Dim PosCaisson As Rectangle
                Dim TexteInitial As String
                Dim LigneSVG As String

                Dim TexteTitreMoranLocal As String
                Dim TexteLigneMoranLocal As String
                Dim TexteTitreKernel As String
                Dim TexteTitreGeary As String
                Dim MoranLocal As Double
                Dim ValAbsMoranLocal As String
                Dim GearyLocal As Double
                Dim ValAbsGearyLocal As String

                YdebutL = YYdebut - 25 + 2
                ' This skips the slot taken by the unknown-values box.
                If Effectifs(0) > 0 Then
                    YdebutL = YdebutL - 20
                End If
                'soit X0 YO le point d'origine le haut gauche de RX de la cellule
                PosCaisson.Y = CInt(YdebutL - 10)
                ' The frame is 105 wide and 135 tall, with its top-left at (XXdebut + 20, YdebutL
                ' - 10). Height is subtracted in internal Y. Row h is drawn at YdebutL - 39 - 10h
                ' against a bottom edge at YdebutL - 145, so rows up to h = 10 lie inside the
                ' frame.
                PosCaisson.X = CInt(XXdebut + 20)
                PosCaisson.Width = 105
                PosCaisson.Height = 135

                'caisson
                TexteInitial = "<path" + Chr(13) + Chr(10) + _
                "style=" + Chr(34) + "fill:#FFFFFF;" + _
                "fill-rule:evenodd;" + _
                "stroke:#000000;" + _
                "stroke-width:0.25px;" + _
                "stroke-linecap:butt;" + _
                "stroke-linejoin:miter;" + _
                "stroke-opacity:1" + Chr(34)
                FileStreamAI.WriteLine(TexteInitial)
                LigneSVG = "d=" + Chr(34)

                ' The path runs top-left, top-right, bottom-right, bottom-left, with implicit
                ' line-tos after M. It then draws back to the start and closes. Each Y is rounded
                ' via Decimal before conversion.
                LigneSVG = LigneSVG + "M " + _
                Str(Math.Round(CDec(PosCaisson.X), 1)) + "," + Str(RetournerCoordYSVG(CDbl(Math.Round(CDec(PosCaisson.Y), 1)))) + " "
                LigneSVG = LigneSVG + Str(Math.Round(CDec(PosCaisson.X + PosCaisson.Width), 1)) + "," + Str(RetournerCoordYSVG(CDbl(Math.Round(CDec(PosCaisson.Y), 1)))) + " "
                LigneSVG = LigneSVG + Str(Math.Round(CDec(PosCaisson.X + PosCaisson.Width), 1)) + "," + Str(RetournerCoordYSVG(CDbl(Math.Round(CDec(PosCaisson.Y - PosCaisson.Height), 1)))) + " "
                LigneSVG = LigneSVG + Str(Math.Round(CDec(PosCaisson.X), 1)) + "," + Str(RetournerCoordYSVG(CDbl(Math.Round(CDec(PosCaisson.Y - PosCaisson.Height), 1)))) + " "
                LigneSVG = LigneSVG + "L " + Str(Math.Round(CDec(PosCaisson.X), 1)) + "," + Str(RetournerCoordYSVG(CDbl(Math.Round(CDec(PosCaisson.Y), 1)))) + " "
                LigneSVG = LigneSVG + "z "
                LigneSVG = LigneSVG + Chr(34)

                LigneSVG = LigneSVG + " />"

                FileStreamAI.WriteLine(LigneSVG)
                '-----------------
                YdebutL = YdebutL - 20
                TexteTitreMoranLocal = RechercheResource("T0286")
                ' Three title lines are drawn 9 and 10 units apart, and the rows start 10 below
                ' the last one.
                EcrireTexteSVG(XXdebut + 23, RetournerCoordYSVG(YdebutL), TexteTitreMoranLocal, FileStreamAI, 8)
                YdebutL = YdebutL - 9
                TexteTitreGeary = RechercheResource("T0288")
                EcrireTexteSVG(XXdebut + 23, RetournerCoordYSVG(YdebutL), TexteTitreGeary, FileStreamAI, 8)
                YdebutL = YdebutL - 10
                TexteTitreKernel = RechercheResource("T0287")
                EcrireTexteSVG(XXdebut + 23, RetournerCoordYSVG(YdebutL), TexteTitreKernel, FileStreamAI, 8)

                ' Each row is one text string whose columns are aligned with spaces. For example,
                ' h = 3 with Moran 0.25 and Geary -0.10 gives "   3", 7 spaces, "0.25", 9 spaces,
                ' "-0.10 ".
                For h As Integer = 1 To OrdreVoisinageEnCours
                    YdebutL = YdebutL - 10
                    TexteLigneMoranLocal = Format(CDbl(h), "##")
                    If h < 10 Then
                        TexteLigneMoranLocal = "   " & TexteLigneMoranLocal
                    Else
                        TexteLigneMoranLocal = " " & TexteLigneMoranLocal
                    End If
                    MoranLocal = AutoCorrMoran(h)

                    ' -1.0E+99 and NaN both mean no value and are shown as "xxxx".
                    If MoranLocal <> -1.0E+99 And Not Double.IsNaN(MoranLocal) Then
                        ValAbsMoranLocal = Format(MoranLocal, "##0.00")
                        ' Format follows the current culture's decimal separator, so zero is
                        ' matched in both forms and gets one extra leading space.
                        If ValAbsMoranLocal = "0.00" Or ValAbsMoranLocal = "0,00" Then ValAbsMoranLocal = " " & ValAbsMoranLocal
                    Else
                        ValAbsMoranLocal = "xxxx  "
                    End If

                    ' Non-negative or missing values get one more space than negative ones, to
                    ' make up for the minus sign.
                    If MoranLocal >= 0 Or MoranLocal = -1.0E+99 Then
                        TexteLigneMoranLocal = TexteLigneMoranLocal & "       "
                    Else
                        TexteLigneMoranLocal = TexteLigneMoranLocal & "      "
                    End If
                    GearyLocal = AutoCorrGeary(h)
                    If GearyLocal <> -1.0E+99 And Not Double.IsNaN(GearyLocal) Then
                        ValAbsGearyLocal = Format(GearyLocal, "##0.00")
                        ValAbsGearyLocal = ValAbsGearyLocal & " "
                    Else
                        ValAbsGearyLocal = "xxxx"
                    End If
                    If GearyLocal >= 0 Or GearyLocal = -1.0E+99 Then
                        ValAbsGearyLocal = "          " & ValAbsGearyLocal
                    Else
                        ValAbsGearyLocal = "         " & ValAbsGearyLocal
                    End If
                    TexteLigneMoranLocal = TexteLigneMoranLocal & ValAbsMoranLocal & ValAbsGearyLocal
                    EcrireTexteSVG(XXdebut + 23, RetournerCoordYSVG(YdebutL), TexteLigneMoranLocal, FileStreamAI, 8)
                Next
            End If
        End If
        '--------------------------------------------
        FileStreamAI.WriteLine("</g>")

        'memo du point arrivée X
        LegendeLastXPost = XXdebut

        If TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport" _
        Or TypeCarteEnCours = "Choro_VariableRapport" Then
            If OrdreVoisinageEnCours > 0 And Fform1.CheckBox19.Checked = True Then
                ' With the table, the end point is 40 above the last table row. Otherwise it is 5
                ' above the next free box slot. Both are in internal Y.
                LegendeLastYPost = YdebutL + 40
            Else
                LegendeLastYPost = YYdebut + 5
            End If
        Else
            LegendeLastYPost = YYdebut + 5
        End If

    End Sub

    ''' <summary>
    ''' Writes the legend for a categorical variable. Only categories for which IsFiltrer returns
    ''' True get a box, and they are spaced 13 units apart. Colours are converted to hex here,
    ''' before C2c is called, because C2c writes the colour as given.
    ''' </summary>
    Private Sub C2b_ChoroNominaleLegendeSVG()
        'pas de valeurs seulement les modalites et les effectifs par modalite
        Dim nomVariable As String
        Dim nomCalque As String

        nomVariable = NomVarStatSansType(NumVarSelectCouleur)
        nomCalque = RechercheResource("T0303") & " " & nomVariable

        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" + Chr(34) & nomCalque & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" + Chr(34) + "layer" + Chr(34))
        FileStreamAI.WriteLine("id=" + Chr(34) & nomCalque & Chr(34) & ">")

        IdentiteEcrireTexteSVG(FileStreamAI)

        'ennuyeux mais pour selfcontained il faut convertir toutes les data (surtoutles decimal en double
        Dim XdebutL As Double
        XdebutL = Math.Round(XmaxTousCalques + 20, 4)
        Dim YdebutL As Double
        YdebutL = Math.Round(YmaxTousCalques, 4)
        YdebutL = RetournerCoordYSVG(YdebutL)

        EcrireTexteSVG(XdebutL, YdebutL, NomDiscret & " " & nomVariable, FileStreamAI, 10)

        Dim XXdebut As Double
        Dim YYdebut As Double
        XXdebut = Math.Round(XmaxTousCalques, 4)
        YYdebut = Math.Round(YmaxTousCalques, 4)

        For i As Long = 1 To nModalites
            If IsFiltrer(Modalites(i)) = True Then

                Dim CouleurClasse As String = PinceauxChoroPost(i)
                CouleurClasse = CouleurHexaSVG(CouleurClasse)
                ' SecurityElement.Escape turns &, <, >, quotes and apostrophes into entities, so
                ' category text cannot break the SVG markup.
                Dim FormatBarre As String = System.Security.SecurityElement.Escape(Modalites(i)) & " N=" & Str(Effectifs(i))
                C2c_ChoroNominaleLegendeCaissonSVG(XXdebut, YYdebut, FormatBarre, CouleurClasse)
                ' Filtered-out categories take no space, so the boxes stay contiguous.
                YYdebut = YYdebut - 13
            End If
        Next
        '-----------------------------ajout caisson manquant si necessaire---------------------
        '------------------
        'SVG
        'si presence des inconnus
        If EffectifModalite(0) = 1 Then
            'l'effectif comprend les manquant
            'preparer un caisson additionnel
            Dim CouleurClasse As String = PinceauxChoroPost(0)        'blanc pas important
            CouleurClasse = CouleurHexaSVG(CouleurClasse)
            Dim FormatBarre As String = RechercheResource("T0289")
            C2c_ChoroNominaleLegendeCaissonSVG(XXdebut, YYdebut, FormatBarre, CouleurClasse)
        End If

        FileStreamAI.WriteLine("</g>")

        'memo du point arrivée X
        LegendeLastXPost = XXdebut
        ' 5 above the next free slot, in internal Y.
        LegendeLastYPost = YYdebut + 5

    End Sub

    ''' <summary>
    ''' Draws one 30 × 15 class box with its top-left at (XXdebut + 20, YYdebut - 25). For example,
    ''' XXdebut = 100 and YYdebut = 500 give the corners (120,475), (150,475), (150,460) and
    ''' (120,460) before Y conversion. Note becomes the path id, and Borne is drawn as text at x =
    ''' 155.
    ''' </summary>
    Private Sub C1c_ChoroRapportLegendeCaissonSVG(ByVal XXdebut As Double, ByVal YYdebut As Double, ByVal Borne As String, ByVal Note As String, ByVal CouleurCaisson As String)

        'SVG
        FileStreamAI.WriteLine("<path")
        ' Callers pass the raw PinceauxChoroPost value, and the conversion to hex happens here.
        CouleurCaisson = CouleurHexaSVG(CouleurCaisson)
        Dim LigneSVG As String = "style=" & Chr(34) & "fill:#" & CouleurCaisson & ";"
        LigneSVG = LigneSVG & "fill-rule:evenodd;"
        LigneSVG = LigneSVG & "stroke:#000000;"
        LigneSVG = LigneSVG & "stroke-width:0.2px;"
        LigneSVG = LigneSVG & "stroke-linecap:butt;"
        LigneSVG = LigneSVG & "stroke-linejoin:miter;"
        LigneSVG = LigneSVG & "stroke-opacity:1" & Chr(34)
        FileStreamAI.WriteLine(LigneSVG)

        '_____________________________________________________

        Dim x1 As Double = XXdebut + 20
        Dim y1 As Double = YYdebut - 25

        Dim x2 As Double = x1 + 30
        Dim y2 As Double = y1

        Dim x3 As Double = x2
        Dim y3 As Double = y2 - 15

        Dim x4 As Double = x1
        Dim y4 As Double = y3

        LigneSVG = "d=" & Chr(34)
        LigneSVG = LigneSVG & "M " & Str(Math.Round(x1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y1, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y2, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x3, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y3, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x4, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y4, 1))) & " "


        LigneSVG = LigneSVG & "L " & Str(Math.Round(x1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y1, 1))) & " "
        LigneSVG = LigneSVG & "z " & Chr(34)

        FileStreamAI.WriteLine(LigneSVG)
        ' This closes the path element, with the class description as its id.
        FileStreamAI.WriteLine("id=" + Chr(34) & Note & Chr(34) & " />")

        'ajout des bornes et des effectifs
        '------------------
        'SVG
        Dim y5 As Double

        ' The unknown-values label is placed 12 below the top edge, 3 above the bottom. Class
        ' bound labels sit 2 above the top edge, on the line between adjacent boxes.
        If Borne = RechercheResource("T0289") Then
            y5 = y2 - 12
        Else
            y5 = y2 + 2
        End If
        Dim x5 As Double = x2 + 5
        y5 = RetournerCoordYSVG(y5)

        EcrireTexteSVG(x5, y5, Borne, FileStreamAI, 8)

    End Sub

    ''' <summary>
    ''' Draws one 30 × 10 category box with its top-left at (XXdebut + 20, YYdebut - 15). With the
    ''' caller's 13-unit step, this leaves 3 units between boxes. CouleurCaisson must already be a
    ''' hex colour without "#".
    ''' </summary>
    Private Sub C2c_ChoroNominaleLegendeCaissonSVG(ByVal XXdebut As Double, ByVal YYdebut As Double, ByVal Borne As String, ByVal CouleurCaisson As String)

        'SVG
        FileStreamAI.WriteLine("<path")
        Dim LigneSVG As String = "style=" & Chr(34) & "fill:#" & CouleurCaisson & ";"
        LigneSVG = LigneSVG & "fill-rule:evenodd;"
        LigneSVG = LigneSVG & "stroke:#000000;"
        LigneSVG = LigneSVG & "stroke-width:0.2px;"
        LigneSVG = LigneSVG & "stroke-linecap:butt;"
        LigneSVG = LigneSVG & "stroke-linejoin:miter;"
        LigneSVG = LigneSVG & "stroke-opacity:1" & Chr(34)
        FileStreamAI.WriteLine(LigneSVG)

        '_____________________________________________________

        'POUR LE MOMENT POUR LES COMPARATIFS ON MET COTE A COTE

        Dim x1 As Double = XXdebut + 20
        Dim y1 As Double = YYdebut - 15

        Dim x2 As Double = x1 + 30
        Dim y2 As Double = y1

        Dim x3 As Double = x2
        Dim y3 As Double = y2 - 10

        Dim x4 As Double = x1
        Dim y4 As Double = y3

        LigneSVG = "d=" & Chr(34)
        LigneSVG = LigneSVG & "M " & Str(Math.Round(x1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y1, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x2, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y2, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x3, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y3, 1))) & " "
        LigneSVG = LigneSVG & Str(Math.Round(x4, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y4, 1))) & " "

        LigneSVG = LigneSVG & "L " & Str(Math.Round(x1, 1)) & "," & Str(RetournerCoordYSVG(Math.Round(y1, 1))) & " "
        LigneSVG = LigneSVG & "z " & Chr(34)

        FileStreamAI.WriteLine(LigneSVG)
        ' Unlike the ratio box, this path gets no id.
        FileStreamAI.WriteLine(" />")

        'ajout des bornes et des effectifs
        '------------------
        'SVG
        Dim x5 As Double = x2 + 5
        ' y2 - 8 puts the label baseline 8 below the top edge, inside the 10-unit box height.
        Dim y5 As Double = y2 - 8
        y5 = RetournerCoordYSVG(y5)
        EcrireTexteSVG(x5, y5, Borne, FileStreamAI, 8)

    End Sub

End Module
