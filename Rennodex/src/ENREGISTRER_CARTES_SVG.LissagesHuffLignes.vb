' Writes SVG layers into the shared writer FileStreamAI for smoothed ("Lissages"), Huff and line
' maps: a class legend with the method text, the measurement points, the Huff influence
' boundaries, and a complete line map file. The first three routines only append one group each to
' an already open stream, so FileStreamAI must be open before they are called.
' C15a_LignesColoreesTracerSVG is the routine that opens the file and writes the prologue and map
' dressing, then the line layer, the legends and the closing svg tag before closing the stream.
' Each layer is a group with an Inkscape label, groupmode "layer" and an id. Y values are computed
' in map coordinates and pass through RetournerCoordYSVG only when written.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Module ENREGISTRER_CARTES_SVG


    ''' <summary>
    ''' Appends the legend layer: the variable title, one colour box per class with its bound, the
    ''' lowest bound, then the method description. The box column's height depends on the class
    ''' count.
    ''' </summary>
    Private Sub C8b_LissageLegendeSVG()
        Dim Legende As String = ""
        Dim CouleurClasse As String
        Dim LigneMethode As String
        Dim Caractere As String
        Dim XXLF As Double, YYLF As Double, XXLFold As Double, YYLFold As Double
        Dim XXL As Double, YYL As Double
        Dim TexteBorne As String
        Dim L1 As Long


        ' The title comes from the colour variable for smoothing and from the circle variable for
        ' Huff. A "3D" map reuses the previous map type to decide. Any other type leaves the title
        ' empty.
        Select Case TypeCarteEnCours
            Case "Lissages"
                Legende = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                Legende = NomVarStatSansType(NumVarSelectCercle)
            Case "3D"
                Select Case TypeCarteEnCoursOld
                    Case "Lissages"
                        Legende = NomVarStatSansType(NumVarSelectCouleur)
                    Case "Huff"
                        Legende = NomVarStatSansType(NumVarSelectCercle)
                End Select
        End Select

        'fichier sortie
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & RechercheResource("T0978") & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "(" & RechercheResource("T0978") & " " & Legende & ")" & Chr(34) & ">")

        IdentiteEcrireTexteSVG(FileStreamAI)

        ' The title sits 60 units right of the maximum X of all layers, at the top Y. The boxes
        ' start 10 units to its left (X + 50).
        XXL = Math.Round(XmaxTousCalques + 60, 4)
        YYL = Math.Round(YmaxTousCalques, 4)
        YYL = RetournerCoordYSVG(YYL)
        EcrireTexteSVG(XXL, YYL, Legende, FileStreamAI, 10)

        XXLF = Math.Round(XmaxTousCalques, 4) + 50
        YYLF = Math.Round(YmaxTousCalques, 4)

        ' The class count comes from one of two spinners, depending on whether GroupBox38 is
        ' enabled.
        If Fform1.GroupBox38.Enabled Then
            L1 = CInt(Fform1.NumericUpDown22.Value)
        Else
            L1 = CInt(Fform1.NumericUpDown5.Value)

        End If
        ' Boxes are drawn from the highest class index down to 1, each 20 units lower than the
        ' previous one. Born(L1) labels class L1. With 5 classes the boxes sit at Ymax, Ymax-20 …
        ' Ymax-80, and YYLF ends at Ymax-100.
        Do While L1 >= 1
            TexteBorne = Str(Math.Round(Born(L1), 2))
            CouleurClasse = PinceauxChoroPost(L1)
            ' When the colour variable's name contains "DENSI" or "DICHT" (case-insensitive), the
            ' bounds are shown as Exp(bound). This is checked against the colour variable even on
            ' Huff maps.
            Dim LL As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
            If LL = 0 Then
                LL = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
            End If
            If LL > 0 Then
                ' If the exponential or the rounding throws, the exception is swallowed and the
                ' untransformed label is kept.
                Try
                    TexteBorne = Str(Math.Round(Math.Exp(Born(L1)), 2))
                Catch
                End Try
            End If
            Call C1c_ChoroRapportLegendeCaissonSVG(XXLF, YYLF, TexteBorne, "", CouleurClasse)
            YYLF = YYLF - 20
            L1 -= 1
        Loop
        ' Born(0) has no box of its own. It is written as a separate label below the last box,
        ' with the same density transformation.
        TexteBorne = Str(Math.Round(Born(0), 2))
        Dim L As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
        If L = 0 Then
            L = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
        End If
        If L > 0 Then
            Try
                TexteBorne = Str(Math.Round(Math.Exp(Born(0)), 2))
            Catch
            End Try
        End If
        ' The label goes 55 right of the box column, 23 below the next free slot. With 5 classes
        ' it lands at Ymax-123.
        XXLFold = XXLF + 55
        YYL = YYLF - 25 + 2

        EcrireTexteSVG(XXLFold, RetournerCoordYSVG(YYL), TexteBorne, FileStreamAI, 8)


        LigneMethode = ""

        XXLFold = XXLF
        ' The method text starts 40 below the next free slot and 20 right of the boxes.
        YYLFold = YYLF - 40

        ' The method text is split on line feeds, and each line is written 12 units lower than the
        ' one before. Carriage returns are dropped, so both CRLF and LF text give the same lines.
        For I1 As Long = 1 To Len(TexteMethode)
            Caractere = Mid(TexteMethode, I1, 1)
            If Caractere = Chr(13) Then
            ElseIf Caractere = Chr(10) Then
                EcrireTexteSVG(XXLFold + 20, RetournerCoordYSVG(YYLFold), LigneMethode, FileStreamAI, 8)
                YYLFold = YYLFold - 12
                LigneMethode = ""
            Else
                LigneMethode = LigneMethode & Caractere
            End If
        Next

        ' Writes the text collected after the last line feed. This call runs even when that text
        ' is empty.
        EcrireTexteSVG(XXLFold + 20, RetournerCoordYSVG(YYLFold), LigneMethode, FileStreamAI, 8)

        FileStreamAI.WriteLine("</g>")

    End Sub

    ''' <summary>
    ''' Appends one small filled circle per entry of CarteEnCercles. The circle's id holds the
    ''' point's identifier, its name and its formatted value.
    ''' </summary>
    Private Sub C8c_LissageAfficherPointsMesureSVG()
        Dim StatCercle1 As String = NomVarStatSansType(NumVarSelectCouleur)
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & "(Points de mesure)" & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "(Points de mesure)" & Chr(34) & ">")

        Dim CouleurPoint As String = PointMesurePinceauPost
        CouleurPoint = CouleurHexaSVG(CouleurPoint)
        Dim RayonPoint As Double = 1.5
        Dim StdaAttribute As String = ""
        Dim StatCercle2 As String, StatCercle3 As String
        Dim XXL0 As Double, YYL0 As Double, XXL As Double, YYL As Double
        ' Entries are read from index 1 to the upper bound, so index 0 is not drawn.
        For L7 As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(L7)
                StatCercle2 = .IdenCercle
                If .NomCercle <> "" Then StatCercle2 = StatCercle2 & " " & .NomCercle
                ' Only smoothing and Huff maps add the " [variable=" prefix. Other map types still
                ' get the value and the closing bracket, with no opening part.
                Select Case TypeCarteEnCours
                    Case "Lissages"
                        StatCercle1 = NomVarStatSansType(NumVarSelectCouleur)
                        StatCercle2 = StatCercle2 & " [" & StatCercle1 & "="
                    Case "Huff"
                        StatCercle3 = NomVarStatSansType(NumVarSelectCercle)
                        StatCercle2 = StatCercle2 & " [" & StatCercle3 & "="
                End Select
                ' A value of -1E+99 marks a missing value and is written as the text of resource
                ' T0283. The comparison is made after rounding to two decimals, which leaves that
                ' value unchanged.
                Dim VV As Double = Val(.ValeurStatCercleSignee)
                VV = Math.Round(VV, 2)
                If VV = (-1.0E+99) Then
                    StatCercle2 = StatCercle2 & RechercheResource("T0283") & "]"
                Else
                    StatCercle2 = StatCercle2 & Str(VV) & "]"
                End If
                StdaAttribute = StatCercle2
                XXL0 = .CoordCercleEcran.X
                YYL0 = .CoordCercleEcran.Y
                ' The screen coordinate is shifted down and left by the radius, then mapped
                ' through C8m/C8n. The result becomes the circle centre.
                XXL = XXL0 - RayonPoint
                YYL = YYL0 - RayonPoint
                XXL = C8m_LissagesCalculMaillePost_X(XXL)
                YYL = C8n_LissagesCalculMaillePost_Y(YYL)
                ' The fill and stroke attributes carry the colour without "#", and the style
                ' attribute repeats it with "#".
                StatCercle2 = "<circle" _
                    & " " & "cx=" & Chr(34) & Str(XXL) & Chr(34) _
                    & " " & "cy=" & Chr(34) & Str(RetournerCoordYSVG(YYL)) & Chr(34) _
                    & " " & "r=" & Chr(34) & Str(RayonPoint) & Chr(34) _
                    & " " & "fill=" & Chr(34) & CouleurPoint & Chr(34) _
                    & " " & "stroke=" & Chr(34) & CouleurPoint & Chr(34) _
                    & " " & "stroke-width=" & Chr(34) & Str(0) & "px" & Chr(34) _
                    & " " & "style=" & Chr(34) & "stroke:" & "#" & CouleurPoint & ";stroke-opacity:1;fill:" & "#" & CouleurPoint & ";fill-opacity:1" & Chr(34) _
                    & "  " & "id=" & Chr(34) & StdaAttribute & Chr(34)
                FileStreamAI.WriteLine(StatCercle2 & " />")
            End With
        Next

        FileStreamAI.WriteLine("</g>")

    End Sub
    ''' <summary>
    ''' Draws the Huff influence boundaries from the flat array LimitesPost. Each straight segment
    ''' is written as its own path with a fixed 0.9px stroke.
    ''' </summary>
    Private Sub C9a_HuffTracerLimitesInfluenceSVG()
        Dim StatCercle2 As String = NomVarStatSansType(NumVarSelectCercle)
        Dim TexteLegendes As String = RechercheResource("T0315") & " " & StatCercle2
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & TexteLegendes & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & TexteLegendes & Chr(34) & ">")
        Dim EpaisseurTraitL As String = "0.9"
        Dim CouleurLimites As String = HuffPlumeLimitesPost
        CouleurLimites = CouleurHexaSVG(CouleurLimites)
        Dim XpointDL0 As Double, YpointDL0 As Double, XpointDL1 As Double, YpointDL1 As Double
        Dim XpointFin As Double
        Dim L1 As Long

        ' LimitesPost holds a code followed by its coordinates. Each case advances L1 past the
        ' values it consumed, and the Next then moves to the following code. A code not listed
        ' here is skipped by one position.
        For L1 = 1 To UBound(LimitesPost)
            Select Case LimitesPost(L1)
                ' Code 9 consumes three values: X, Y and an end X. It does not change the previous
                ' point used by code 2.
                Case 9
                    XpointDL0 = LimitesPost(L1 + 1)
                    YpointDL0 = LimitesPost(L1 + 2)
                    XpointFin = LimitesPost(L1 + 3)
                    L1 = L1 + 3
                ' Code 3 starts a new polyline. It stores the point as both current and previous
                ' point, without drawing.
                Case 3
                    XpointDL0 = LimitesPost(L1 + 1)
                    YpointDL0 = LimitesPost(L1 + 2)
                    L1 = L1 + 2
                    XpointDL1 = XpointDL0
                    YpointDL1 = YpointDL0
                ' Code 2 draws from the previous point to the new one, both rounded to integers,
                ' and the new point becomes the previous one. For example, codes 3,10.4,20.6 then
                ' 2,30.2,40.9 give M 10,21 L 30,41, with both Y values converted by
                ' RetournerCoordYSVG.
                Case 2
                    XpointDL0 = LimitesPost(L1 + 1)
                    YpointDL0 = LimitesPost(L1 + 2)
                    L1 = L1 + 2
                    Dim XDebut As Integer = Round(XpointDL1)
                    Dim YDebut As Integer = Round(YpointDL1)
                    Dim XFin As Integer = Round(XpointDL0)
                    Dim YFin As Integer = Round(YpointDL0)
                    FileStreamAI.WriteLine("<path")
                    StatCercle2 = "style=" & Chr(34) & "fill:" & "none" & ";"
                    StatCercle2 = StatCercle2 & "fill-rule:evenodd" & ";"
                    StatCercle2 = StatCercle2 & "stroke:#" & CouleurLimites & ";"
                    StatCercle2 = StatCercle2 & "stroke-width:" & EpaisseurTraitL & "px" & ";"
                    StatCercle2 = StatCercle2 & "stroke-linecap:" & "butt" & ";"
                    StatCercle2 = StatCercle2 & "stroke-linejoin:" & "miter" & ";"
                    StatCercle2 = StatCercle2 & "stroke-opacity:1" & Chr(34)
                    FileStreamAI.WriteLine(StatCercle2)
                    StatCercle2 = "d=" & Chr(34)
                    StatCercle2 = StatCercle2 & "M" & " " & Str(Math.Round(XDebut, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(YDebut, 4))) & " "
                    StatCercle2 = StatCercle2 & "L" & " " & Str(Math.Round(XFin, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(YFin, 4)))
                    StatCercle2 = StatCercle2 & Chr(34) & " />"
                    FileStreamAI.WriteLine(StatCercle2)
                    XpointDL1 = XpointDL0
                    YpointDL1 = YpointDL0
                ' Code 0 behaves like code 3 and starts a new polyline.
                Case 0
                    XpointDL0 = LimitesPost(L1 + 1)
                    YpointDL0 = LimitesPost(L1 + 2)
                    L1 = L1 + 2
                    XpointDL1 = XpointDL0
                    YpointDL1 = YpointDL0
            End Select
        Next


        FileStreamAI.WriteLine("</g>")

    End Sub

    ''' <summary>
    ''' Writes a whole line map SVG file. The path used is returned through FichierCarteEnregistree.
    ''' </summary>
    Public Sub C15a_LignesColoreesTracerSVG(ByRef FichierCarteEnregistree As String)
        Dim EpaisseurTraitDL As String = ""
        ' With Inkscape, the file is always a fixed Temp.svg under the user's Documents folder.
        ' Otherwise the user names it, unless a macro is running.
        If YaInkscape Then
            Dim DossierDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = DossierDocuments & "\Rennodex alias\Temp.svg"
        Else
            If Not YaMacroEnCours Then
                FichierCarteEnregistree = NommerFichierSVG()
                ' An empty name means the user cancelled, so nothing is opened or written.
                If FichierCarteEnregistree = "" Then Exit Sub
                ' The chosen name is kept so that a macro replay reuses it without asking again.
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If
        End If

        'fichier sortie
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)

        ' The prologue and map dressing must come before the layers, because the layer groups are
        ' written inside the root element they open.
        EcrirePrologueSVG()
        CarteHabillageSVG()

        Dim NomVarLigne As String = ""
        Dim NomVarCouleur As String = ""
        ' The layer header is written only for "Lignes" and "LignesColorees". On "LignesColorees"
        ' the label joins both variable names with " + ".
        Select Case TypeCarteEnCours
            Case "Lignes"
                NomVarLigne = NomVarStatSansType(NumVarSelectCercle)
                FileStreamAI.WriteLine("<g")
                FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & NomVarLigne & Chr(34))
                FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
                FileStreamAI.WriteLine("id=" & Chr(34) & NomVarLigne & Chr(34) & ">")
            Case "LignesColorees"
                NomVarLigne = NomVarStatSansType(NumVarSelectCercle)
                NomVarCouleur = NomVarStatSansType(NumVarSelectCouleur)
                FileStreamAI.WriteLine("<g")
                FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & NomVarLigne & " + " & NomVarCouleur & Chr(34))
                FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
                FileStreamAI.WriteLine("id=" & Chr(34) & NomVarLigne & " + " & NomVarCouleur & Chr(34) & ">")
        End Select
        For L1 As Long = UBound(CarteEnLignes) To 1 Step -1
            With CarteEnLignes(L1)
                ' When the colour variable is nominal, a line is skipped if IsFiltrer returns
                ' False for its colour value. This check runs whatever the map type.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" AndAlso Not IsFiltrer(.ValeurStatCouleur) Then Continue For
                Dim NPointsL As Long = .NumCoordAI
                ' A path needs at least two points, since one M and at least one L are written
                ' from CoordLigneAI(0) to CoordLigneAI(NPointsL-1).
                If NPointsL < 2 Then Continue For
                Dim CouleurHexa As String
                Dim StatLigne1 As String
                ' A line with no value (-1E+99) or a zero absolute value is drawn as a thin 0.2px
                ' dashed stroke (8,4) in its post colour. It gets a fixed id from resource T0302.
                If .ValeurStatLigneSignee = -1.0E+99 Or .ValeurStatLigneAbs = 0.0R Then
                    'Carte sans variable de stock
                    CouleurHexa = .CouleurLignePost
                    CouleurHexa = CouleurHexaSVG(CouleurHexa)
                    EpaisseurTraitDL = "0.2"
                    FileStreamAI.WriteLine("<path")
                    StatLigne1 = "style=" & Chr(34) & "fill:" & "none" & ";"
                    StatLigne1 = StatLigne1 & "fill-rule:evenodd" & ";"
                    StatLigne1 = StatLigne1 & "stroke:#" & CouleurHexa & ";"
                    StatLigne1 = StatLigne1 & "stroke-width:" & EpaisseurTraitDL & "px" & ";"
                    StatLigne1 = StatLigne1 & "stroke-linecap:" & "butt" & ";"
                    StatLigne1 = StatLigne1 & "stroke-linejoin:" & "miter" & ";"
                    StatLigne1 = StatLigne1 & "stroke-opacity:1"
                    StatLigne1 = StatLigne1 & ";stroke-miterlimit:4;stroke-dasharray:8,4;stroke-dashoffset:0" & Chr(34)
                    FileStreamAI.WriteLine(StatLigne1)
                    StatLigne1 = "d=" & Chr(34)
                    StatLigne1 = StatLigne1 & "M" & " " & Str(Math.Round(.CoordLigneAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordLigneAI(0).Y, 4))) & " "
                    For L2 As Long = 1 To NPointsL - 1
                        StatLigne1 = StatLigne1 & "L" & " " & Str(Math.Round(.CoordLigneAI(L2).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordLigneAI(L2).Y, 4))) & " "
                    Next
                    StatLigne1 = StatLigne1 & Chr(34)
                    FileStreamAI.WriteLine(StatLigne1)
                    StatLigne1 = RechercheResource("T0302")
                    FileStreamAI.WriteLine("id=" & Chr(34) & StatLigne1 & Chr(34) & " />")
                Else
                    'Carte avec variable de stock
                    CouleurHexa = .CouleurLignePost
                    CouleurHexa = CouleurHexaSVG(CouleurHexa)
                    ' Stroke width is the line's own EpaisseurLigneAI, rounded to four decimals
                    ' and trimmed of the leading space that Str adds.
                    EpaisseurTraitDL = Trim(Str(Math.Round(.EpaisseurLigneAI, 4)))
                    ' Negative values get a butt-capped dashed stroke (3,2). Zero never reaches
                    ' this branch, so only positive values get the solid stroke with round caps
                    ' and joins.
                    If .ValeurStatLigneSignee < 0.0R Then
                        FileStreamAI.WriteLine("<path")
                        StatLigne1 = "style=" & Chr(34) & "fill:" & "none" & ";"
                        StatLigne1 = StatLigne1 & "fill-rule:evenodd" & ";"
                        StatLigne1 = StatLigne1 & "stroke:#" & CouleurHexa & ";"
                        StatLigne1 = StatLigne1 & "stroke-width:" & EpaisseurTraitDL & "px" & ";"
                        StatLigne1 = StatLigne1 & "stroke-linecap:" & "butt" & ";"
                        StatLigne1 = StatLigne1 & "stroke-linejoin:" & "miter" & ";"
                        StatLigne1 = StatLigne1 & "stroke-opacity:1"
                        StatLigne1 = StatLigne1 & ";stroke-miterlimit:4;stroke-dasharray:3,2;stroke-dashoffset:0" & Chr(34)
                        FileStreamAI.WriteLine(StatLigne1)
                    Else
                        FileStreamAI.WriteLine("<path")
                        StatLigne1 = "style=" & Chr(34) & "fill:" & "none" & ";"
                        StatLigne1 = StatLigne1 & "fill-rule:evenodd" & ";"
                        StatLigne1 = StatLigne1 & "stroke:#" & CouleurHexa & ";"
                        StatLigne1 = StatLigne1 & "stroke-width:" & EpaisseurTraitDL & "px" & ";"
                        StatLigne1 = StatLigne1 & "stroke-linecap:" & "round" & ";"
                        StatLigne1 = StatLigne1 & "stroke-linejoin:" & "round" & ";"
                        StatLigne1 = StatLigne1 & "stroke-opacity:1" & Chr(34)
                        FileStreamAI.WriteLine(StatLigne1)
                    End If
                    StatLigne1 = "d=" & Chr(34)
                    StatLigne1 = StatLigne1 & "M" & " " & Str(Math.Round(.CoordLigneAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordLigneAI(0).Y, 4))) & " "
                    For L2 As Long = 1 To NPointsL - 1
                        StatLigne1 = StatLigne1 & "L" & " " & Str(Math.Round(.CoordLigneAI(L2).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordLigneAI(L2).Y, 4))) & " "
                    Next
                    StatLigne1 = StatLigne1 & Chr(34)
                    FileStreamAI.WriteLine(StatLigne1)
                    StatLigne1 = ""


                    ' The id text is "identifier name [variable= value]". On "LignesColorees" it
                    ' also appends "[colour variable= value]", or the T0283 text when the colour
                    ' value equals StringManquant.
                    Select Case TypeCarteEnCours
                        Case "Lignes"
                            Dim VLS As Double = .ValeurStatLigneSignee
                            StatLigne1 = ""
                            If VLS = (-1.0E+99) Then
                                StatLigne1 = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & RechercheResource("T0283") & "]"
                            Else
                                StatLigne1 = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & Str(Math.Round(VLS, 4)) & "]"
                            End If
                        Case "LignesColorees"
                            Dim VLS As Double = .ValeurStatLigneSignee
                            If VLS = (-1.0E+99) Then
                                StatLigne1 = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & RechercheResource("T0283") & "]"
                            Else
                                StatLigne1 = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & Str(Math.Round(VLS, 4)) & "]"
                            End If
                            If .ValeurStatCouleur = StringManquant Then
                                StatLigne1 = StatLigne1 & "  " & "[" & NomVarCouleur & "= " & RechercheResource("T0283") & "]"
                            Else
                                StatLigne1 = StatLigne1 & " " & "[" & NomVarCouleur & "= " & .ValeurStatCouleur & "]"
                            End If
                    End Select
                    Dim StdaAttribute As String = StatLigne1
                    StdaAttribute = "    " & StdaAttribute
                    ' The id is prefixed with "n°" and the line's array index, then four spaces
                    ' and the label.
                    FileStreamAI.WriteLine("id=" & Chr(34) & "n°" & L1.ToString & " " & StdaAttribute & Chr(34) & " />")
                End If
            End With
        Next

        FileStreamAI.WriteLine("</g>")

        'légendes

        If TypeCarteEnCours = "LignesColorees" Then
            If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                Call C1b_ChoroRapportLegendeSVG()
                Call C1d_ChoroRapportHistogrammeSVG()
            Else
                Call C2b_ChoroNominaleLegendeSVG()
                Call C2d_ChoroNominaleDiagramBatonsSVG()
            End If
        End If
        ' The line-width legend is written for every map type.
        Call C15b_LignesLegendeSVG()

        ' The closing svg tag must be the last thing written before the stream is closed.
        FileStreamAI.WriteLine("</svg>")
        FileStreamAI.Close()

    End Sub


End Module
