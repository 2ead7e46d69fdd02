' Writes SVG markup with Inkscape layer attributes to the shared FileStreamAI writer. It produces
' four kinds of output: a legend of contour-level strokes, a standalone SVG for a grid of
' proportional squares, stroked discontinuity lines whose width comes from a class code, and
' outline layers for smoothing maps. The legend, discontinuity and outline routines append one or
' more groups to a writer that must already be open, and each closes only its own groups.
' TracerSvgMGO instead creates its own file, writes the prologue through EcrirePrologueSVG, adds
' three layers and closes the stream. Y values are computed in map units and converted by
' RetournerCoordYSVG before writing; Str formats coordinates with a period decimal separator.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Drawing2D
Partial Module SVG
    ''' <summary>
    ''' Writes a legend layer: the statistic name at the top right of the combined layer extent,
    ''' then one 40-unit horizontal stroke per class boundary, from the highest boundary down. Each
    ''' stroke is coloured like its class and sits 20 units below the previous one. With 5 classes,
    ''' Born(4) down to Born(1) are drawn. With 1 class or fewer the loop does not run, and the
    ''' group holds only the title.
    ''' </summary>
    Public Sub C8_CourbesNiveauxLegendeSVG()

        Dim IndiceTranche As Long
        Dim NombreTranches As Integer
        Dim X As Double
        Dim Y As Double
        Dim Borne As Double
        Dim StrBorne As String
        Dim StyleString As String
        Dim Epaisseur As Double
        Dim StyleStr As String
        Dim NomStat As String
        Dim PosDensite As Long
        Dim CouleurContours As String
        Dim PenFond As Pen

        Dim CouleurHexa As String

        NomStat = NomVarStatSansType(NumVarSelectCouleur)
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""(" & RechercheResource("R994") & ")""")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""(" & RechercheResource("R994") & " " & NomStat & ")"">")

        ' Strokes start 50 units right of the rightmost extent of all layers, and the title starts
        ' 20 units right of it.
        X = System.Math.Round(XmaxTousCalques, 4) + 50
        Y = System.Math.Round(YmaxTousCalques, 4)
        TexteSVGEcrire(System.Math.Round(XmaxTousCalques + 20, 4), RetournerCoordYSVG(Y), NomStat, FileStreamAI, 10)


        Y = Y - 20
        NombreTranches = CInt(Fform1.NumericUpDown5.Value)

        For IndiceTranche = NombreTranches - 1 To 1 Step -1
            ' Under Option Strict Off the boundary passes through a string and is converted back
            ' to Double implicitly.
            Borne = Born(IndiceTranche).ToString
            PenFond = New Pen(Color.FromArgb(CouleurLissage_R(NombreTranches, IndiceTranche), CouleurLissage_G(NombreTranches, IndiceTranche), CouleurLissage_B(NombreTranches, IndiceTranche)))

            ' A statistic whose name contains DENSI or DICHT, in any case, has its boundaries held
            ' as logarithms. Exp restores the displayed value, so a stored 2 shows as 7.39.
            PosDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
            If PosDensite = 0 Then PosDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
            If PosDensite > 0 Then
                Try
                    Borne = Math.Exp(Born(IndiceTranche))
                Catch ex As Exception

                End Try
            End If


            ' The label keeps two decimals. An integral result such as 12 has no separator in its
            ' string, so it becomes "12,00". A value such as 12.5 keeps the culture's own format.
            Borne = System.Math.Round(Borne, 2)


            StrBorne = Borne.ToString
            If InStr(1, StrBorne, ",") = 0 And InStr(1, StrBorne, ".") = 0 Then
                StrBorne = StrBorne & ",00"
            End If


            ' The legend stroke width scales with NumericUpDown24, for example 3 gives 0.4 × 3 =
            ' 1.2 px.
            Epaisseur = 0.4 * CDbl(Fform1.NumericUpDown24.Value)
            StyleString = Epaisseur.ToString
            ' The class colour is converted to the contour colour format first, and that result is
            ' then turned into the hex string that SVG needs.
            CouleurContours = CouleurContoursGdiToAI(PenFond.Color)
            CouleurHexa = CouleurHexaSVG(CouleurContours)

            FileStreamAI.WriteLine("<path")
            StyleStr = "style=""fill:none;"
            StyleStr = StyleStr & "fill-rule:evenodd;"
            StyleStr = StyleStr & "stroke:#" & CouleurHexa & ";"
            StyleStr = StyleStr & "stroke-width:" & StyleString & "px;"
            StyleStr = StyleStr & "stroke-linecap:butt;"
            StyleStr = StyleStr & "stroke-linejoin:miter;"
            StyleStr = StyleStr & "stroke-opacity:1"""
            FileStreamAI.WriteLine(StyleStr)
            StyleStr = "d="""
            ' The path is a single segment from (X, Y) to (X + 40, Y).
            StyleStr = StyleStr & "M " & Str(System.Math.Round(X, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y, 4))) & " "
            StyleStr = StyleStr & "L " & Str(System.Math.Round(X + 40, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y, 4))) & " "
            StyleStr = StyleStr & """"
            FileStreamAI.WriteLine(StyleStr)

            ' The label is placed 5 units past the end of the stroke and shifted 3 units so that
            ' it lines up with the stroke.
            TexteSVGEcrire(X + 45, RetournerCoordYSVG(Y - 3), StrBorne, FileStreamAI, 10)

            Y = Y - 20


        Next

        FileStreamAI.WriteLine("</g>")
    End Sub
    '*********** MGO
    Public Sub TracerSvgMGO(ByVal HauteurCarre(,) As Integer)
        ' Builds a complete SVG file for the grid: a background layer of equal cells, a layer of
        ' squares whose heights vary per cell, and a layer of row and column labels. All three
        ' layers use the same start point, Y = 810 with X at the left margin, and the same
        ' stepping, so their cells line up.
        Dim NomFichierSVG As String
        Dim StyleStr As String
        Dim Ident As String = ""
        Dim CoorX As Double
        Dim CoorY As Double
        Dim RectEcran As Rectangle
        Dim iMGO As Long
        Dim jMGO As Long
        Dim StrNdonnee As String

        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim X3 As Double
        Dim Y3 As Double
        Dim X4 As Double
        Dim Y4 As Double

        Dim largC As Integer
        Dim hautC As Integer

        Dim NomCalque As String

        Dim CouleurCellule As String

        ' The 180-unit left margin is kept free for row labels; every row starts its columns at
        ' this X.
        MaxLongueurIdenNomsMGO = 180
        MaxLongueurNomVarMGO = 100


        NomCalque = RecoderTexteAI(RechercheResource("R1000"))

        ' The file is named after the resource layer name and placed in DossierElementsMGO.
        NomFichierSVG = DossierElementsMGO & "\" & NomCalque & ".svg"


        'pour éviter conflit sur variaable sotckées sur disque et nom temporaires fichiers
        Try
            ' Any existing file at that path is deleted first. An error while deleting is ignored.
            Dim myFile As New System.IO.FileInfo(NomFichierSVG)
            If myFile.Exists Then
                myFile.Delete()
            End If
        Catch ex As Exception

        End Try

        ' FileStreamAI is shared module state, so this replaces the writer that the other routines
        ' write to until it is closed below.
        FileStreamAI = New StreamWriter(NomFichierSVG)

        EcrirePrologueSVG()


        '*************************************************1ere couche pour le fond
        NomCalque = RecoderTexteAI(RechercheResource("R1001"))
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""(" & NomCalque & ")""")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""(" & NomCalque & ")"">")

        CouleurCellule = CouleurSurfacesGdiToAI(Color.FromName("WhiteSmoke"))

        CouleurCellule = CouleurHexaSVG(CouleurCellule)


            ' Cell sizes are the stored cell sizes divided by 1.5, so 30 × 15 gives largC = 20 and
            ' hautC = 10. Cells are drawn one unit smaller (19 × 9) and stepped one unit further
            ' (21, 11), which leaves a 2-unit gap between cells.
            CoorY = 810
            largC = CInt(LargeurCelluleMGO / 1.5)
            hautC = CInt(HauteurCelluleMGO / 1.5)
            For iMGO = 1 To NumLignesMGO
                CoorX = MaxLongueurIdenNomsMGO
                For jMGO = 1 To NumVarMGO
                    RectEcran.Width = largC - 1
                    RectEcran.Height = hautC - 1

                    ' The corners are listed in order and the rectangle spans from CoorY to CoorY
                    ' minus its height, before RetournerCoordYSVG converts Y.
                    X1 = CoorX
                    Y1 = CoorY
                    X2 = X1 + RectEcran.Width
                    Y2 = Y1
                    X3 = X2
                    Y3 = Y2 - RectEcran.Height
                    X4 = X1
                    Y4 = Y3

                    FileStreamAI.WriteLine("<path")

                    StyleStr = "style=""fill:#" & CouleurCellule & ";"


                    StyleStr = StyleStr & "fill-rule:evenodd;"
                    StyleStr = StyleStr & "stroke:#" & CouleurCellule & ";"
                    StyleStr = StyleStr & "stroke-width:0.2px;"
                    StyleStr = StyleStr & "stroke-linecap:butt;"
                    StyleStr = StyleStr & "stroke-linejoin:miter;"
                    StyleStr = StyleStr & "stroke-opacity:1"""
                    FileStreamAI.WriteLine(StyleStr)
                    StyleStr = "d="""

                    StyleStr = StyleStr & "M " & Str(System.Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y1, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X2, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y2, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X3, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y3, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X4, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y4, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y1, 1))) & " "


                    StyleStr = StyleStr & "z "
                    StyleStr = StyleStr & """"

                    FileStreamAI.WriteLine(StyleStr)
                    ' The number in the id is the row index times the column index, so row 2,
                    ' column 3 gives 6, the same as row 3, column 2.
                    FileStreamAI.WriteLine("id=""Base n°" & (iMGO * jMGO).ToString & " "" />")

                    CoorX = CoorX + largC + 1
                Next
                CoorY = CoorY - hautC - 1
            Next

            FileStreamAI.WriteLine("</g>")


            '*************************************************2eme couche pour les carres proportionnels
            NomCalque = RecoderTexteAI(RechercheResource("R1002"))
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:Label=""(" & NomCalque & ")""")
            FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
            FileStreamAI.WriteLine("id=""(" & NomCalque & ")"">")


            CoorY = 810

            For iMGO = 1 To NumLignesMGO
                ' Each row takes the colour named for its identifier. A Nothing or empty result
                ' falls back to Black, and the name is converted through a brush colour to hex.
                CouleurCellule = JointureCouleurClasseMGO(IdenMGO(iMGO))

                If CouleurCellule = Nothing Then
                    CouleurCellule = "Black"
                End If
                Dim br2 As New SolidBrush(Color.FromName(CouleurCellule))
                CouleurCellule = CouleurSurfacesGdiToAI(br2.Color)
                CouleurCellule = CouleurHexaSVG(CouleurCellule)
                CoorX = MaxLongueurIdenNomsMGO

                For jMGO = 1 To NumVarMGO

                    RectEcran.Width = largC - 1

                    ' The square height comes from the shared HauteurCarreMGO array, scaled by 1.5
                    ' like the cells.
                    RectEcran.Height = CInt(HauteurCarreMGO(iMGO, jMGO) / 1.5)

                    X1 = CoorX
                    ' The square is shifted so that its far edge matches CoorY − hautC. With hautC
                    ' = 10 and a height of 4, Y1 = CoorY − 6 and Y3 = CoorY − 10, so squares of
                    ' different heights share one baseline.
                    Y1 = CoorY - (hautC - RectEcran.Height)
                    X2 = X1 + RectEcran.Width
                    Y2 = Y1
                    X3 = X2
                    Y3 = Y2 - RectEcran.Height
                    X4 = X1
                    Y4 = Y3

                    FileStreamAI.WriteLine("<path")

                    StyleStr = "style=""fill:#" & CouleurCellule & ";"


                    StyleStr = StyleStr & "fill-rule:evenodd;"
                    StyleStr = StyleStr & "stroke:#" & CouleurCellule & ";"
                    StyleStr = StyleStr & "stroke-width:0.2px;"
                    StyleStr = StyleStr & "stroke-linecap:butt;"
                    StyleStr = StyleStr & "stroke-linejoin:miter;"
                    StyleStr = StyleStr & "stroke-opacity:1"""
                    FileStreamAI.WriteLine(StyleStr)
                    StyleStr = "d="""

                    StyleStr = StyleStr & "M " & Str(System.Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y1, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X2, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y2, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X3, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y3, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X4, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y4, 1))) & " "

                    StyleStr = StyleStr & "L " & Str(System.Math.Round(X1, 1)) & "," & Str(RetournerCoordYSVG(System.Math.Round(Y1, 1))) & " "

                    StyleStr = StyleStr & "z "
                    StyleStr = StyleStr & """"

                    FileStreamAI.WriteLine(StyleStr)
                    ' When VieuxPostscript is False, the id holds the row identifier, name,
                    ' initial value to 3 decimals and the variable identifier. Otherwise Ident
                    ' keeps its previous value, which starts as an empty string.
                    If VieuxPostscript = False Then
                        Ident = IdenMGO(iMGO) & " " & NnomsMGO(iMGO) & " " & System.Math.Round(MatInitialeMGO(iMGO, jMGO), 3).ToString & " [" & IdenVariablesMGO(jMGO) & "]"
                    End If

                    FileStreamAI.WriteLine("id=""" & Ident & " "" />")

                    CoorX = CoorX + largC + 1

                Next


                CoorY = CoorY - hautC - 1
            Next

            FileStreamAI.WriteLine("</g>")


            '*************************************************3eme couche pour IDENTIFIANTS + noms
            NomCalque = RecoderTexteAI(RechercheResource("R1003"))
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:Label=""(" & NomCalque & ")""")
            FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
            FileStreamAI.WriteLine("id=""(" & NomCalque & ")"">")


            CoorY = 810


            For iMGO = 1 To NumLignesMGO
                CoorX = MaxLongueurIdenNomsMGO
                ' When CheckBox4 is checked, the row label is prefixed with the row number, as in
                ' "[3] ". Labels are right-justified 5 units left of the grid and placed three
                ' quarters of a cell height into the row.
                If FormMGO.CheckBox4.Checked Then
                    StrNdonnee = "[" & iMGO.ToString & "] "
                Else
                    StrNdonnee = ""
                End If
                TexteSVGEcrireJustifDroite(MaxLongueurIdenNomsMGO - 5, RetournerCoordYSVG(CoorY - hautC * 0.75), StrNdonnee & IdenMGO(iMGO) & " " & NnomsMGO(iMGO), FileStreamAI, 7)
                CoorY = CoorY - hautC - 1
            Next

            ' Column headers start one unit beyond the first row, 0.3 of a cell width into each
            ' column. They are written at 30 degrees and stepped by largC + 1 so that each stays
            ' over its column.
            CoorY = 811
            CoorX = MaxLongueurIdenNomsMGO + largC * 0.3

            For jMGO = 1 To NumVarMGO
                StrNdonnee = IdenVariablesMGO(jMGO)
                TexteSVGEcrire30Degres(CoorX, RetournerCoordYSVG(CoorY), StrNdonnee, FileStreamAI, 7)
                CoorX = CoorX + largC + 1.0
            Next


            FileStreamAI.WriteLine("</g>")

            FileStreamAI.WriteLine("</svg>")

            ' The shared writer is closed and disposed here, so any later write to FileStreamAI
            ' needs a new writer first.
            FileStreamAI.Close()
        FileStreamAI.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one layer of discontinuity lines from FondDisc(0). Each unit whose width class in
    ''' ValeurStat(2) is non-zero becomes an open polyline with round caps, in one shared contour
    ''' colour.
    ''' </summary>
    Public Sub C1h_ChoroDiscontinuitesSVGTracer()
        Dim ValMin As Double = 1.0E+99
        Dim ValMax As Double = -1.0E+99
        Dim ct As Object
        Dim CouleurContours As String
        Dim NumData As Long
        Dim NbCoord As Long
        Dim Epaisseur As Integer
        Dim StrEpaisseur As String
        Dim StyleStr As String
        Dim NumCoord As Long
        Dim ValStat As Double
        Dim Ident As String

        ' ValMin and ValMax start at ±1E+99 before being passed to DiscontinuitesMinMax.
        TRACER_CARTES_ECRAN.DiscontinuitesMinMax(ValMin, ValMax)

        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" & RechercheResource("R1025") & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & RechercheResource("R1025") & """>")

        CouleurContours = ""
        ' The colour comes from the last checked control in Panel69, read late-bound under Option
        ' Strict Off. If none is checked, an empty string goes to CouleurHexaSVG.
        For Each ct In Fform1.Panel69.Controls
            If ct.checked = True Then
                CouleurContours = CouleurContoursGdiToAI(ct.backcolor)
            End If
        Next
        CouleurContours = CouleurHexaSVG(CouleurContours)

        With FondDisc(0)
            For NumData = 1 To .NumUnitesCalqueAI
                With .DataCalque(NumData)
                    NbCoord = .NumCoordAI
                    Epaisseur = CInt(.Stat.ValeurStat(2))
                    ' Width classes map 1 → 0.2, 2 → 0.6 and 3 → 1.0 px. Higher classes use class
                    ' − 2, so class 5 gives 3 px.
                    If Epaisseur <> 0 Then
                        Select Case Epaisseur
                            Case 0
                                StrEpaisseur = "0.0"
                            Case 1
                                StrEpaisseur = "0.2"
                            Case 2
                                StrEpaisseur = "0.6"
                            Case 3
                                StrEpaisseur = "1.0"
                            Case Else
                                StrEpaisseur = CStr(Epaisseur - 2)
                        End Select

                        FileStreamAI.WriteLine("<path")
                        StyleStr = "style=""fill:none;"
                        StyleStr = StyleStr & "fill-rule:evenodd;"
                        StyleStr = StyleStr & "stroke:#" & CouleurContours & ";"
                        StyleStr = StyleStr & "stroke-width:" & StrEpaisseur & "px;"
                        StyleStr = StyleStr & "stroke-linecap:round;"
                        StyleStr = StyleStr & "stroke-linejoin:round;"
                        StyleStr = StyleStr & "stroke-opacity:1"""
                        FileStreamAI.WriteLine(StyleStr)
                        StyleStr = "d="""
                        ' Coordinates here start at index 0 and run to NumCoordAI − 1. Any point
                        ' after the first that lies exactly at (0, 0) is left out, and the path
                        ' has no closing z.
                        StyleStr = StyleStr & "M " & Str(System.Math.Round(.CoordAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(.CoordAI(0).Y, 4))) & " "

                        For NumCoord = 1 To NbCoord - 1
                            If Not (.CoordAI(NumCoord).X = 0 And .CoordAI(NumCoord).Y = 0) Then
                                StyleStr = StyleStr & "L " & Str(System.Math.Round(.CoordAI(NumCoord).X, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(.CoordAI(NumCoord).Y, 4))) & " "
                            End If
                        Next

                        StyleStr = StyleStr & """"
                        FileStreamAI.WriteLine(StyleStr)

                        ' Commas are replaced because Val reads only a period as the decimal
                        ' separator, so "12,5" gives 12.5. The id is "n°<index>" followed by the
                        ' identifier and the value rounded to 4 decimals.
                        ValStat = Val(Replace(.Stat.ValeurStat(1), ",", "."))
                        Ident = .Iden & " : " & System.Math.Round(ValStat, 4).ToString
                        Ident = "    " & Ident
                        FileStreamAI.WriteLine("id=""n°" & NumData.ToString & " " & Ident & """ />")
                    End If
                End With
            Next
        End With

        FileStreamAI.WriteLine("</g>")
    End Sub

    ''' <summary>
    ''' Writes one outline layer per selected control in Panel4. Each layer draws every unit of the
    ''' layer named by the control text as a closed path, with coordinates passed through the
    ''' smoothing grid conversions.
    ''' </summary>
    Private Sub CarteHabillageSVGLissages()
        Dim CouleurBas As String
        Dim EpaisseurTrait As String
        Dim NomCalque As String

        Dim NumCalqueHabillage As Integer
        Dim CouleurRemplissage As String
        Dim StyleObjet As String

        StyleObjet = "s"

        EpaisseurTrait = ""

        Dim ct As Object
        Dim NumCalq As Long

        ' Controls whose state is anything other than Unchecked are drawn, so an indeterminate
        ' state also counts as selected.
        For Each ct In Fform1.Panel4.Controls
            If ct.checkstate = CheckState.Unchecked Then
                GoTo sui
            End If

            ' CheckBox3 chooses a thick stroke of 0.6 px or a thin stroke of 0.2 px for all
            ' outlines.
            If Fform1.CheckBox3.Checked Then

                EpaisseurTrait = "0.6"
            Else
                EpaisseurTrait = "0.2"
            End If
            Dim CouleurContours As String
            CouleurContours = CouleurContoursGdiToAI(ct.BackColor)

            NomCalque = ct.text

            ' The last layer whose name matches the control text is used. If none matches,
            ' NumCalqueHabillage keeps the value from the previous control, or 0 for the first.
            For NumCalq = 1 To NumCalquesAI


                If FondAI(NumCalq).NomCalqueAI = NomCalque Then
                    NumCalqueHabillage = NumCalq

                End If

            Next

            ' The group label and id are the control text, so the name matched above also names
            ' the layer.
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:Label=""" & NomCalque & """")
            FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
            FileStreamAI.WriteLine("id=""" & NomCalque & """>")

            Dim StyleStr As String
            Dim YPost As Double
            Dim XPost As Double
            Dim NumData As Long
            Dim NumCoord As Long
            Dim NumCoord2 As Long

            ' The stroke takes the control's back colour and the fill takes CouleurHabillageFond.
            CouleurBas = CouleurHexaSVG(CouleurContours)

            CouleurRemplissage = CouleurHexaSVG(CouleurHabillageFond)

            ' Outlines are filled only on a smoothing map with RadioButton6 checked and CheckBox39
            ' cleared. In every other case StyleObjet stays "s" and the fill is none.
            If TypeCarteEnCours = "Lissages" Then
                If Fform1.RadioButton6.Checked Then
                    If Fform1.CheckBox39.Checked = False Then

                        CouleurRemplissage = CouleurHexaSVG(CouleurHabillageFond)
                        StyleObjet = "b"
                    End If
                End If
            End If
            ' Coordinates here use CoordEcran from index 1 to NumCoordAI. Each point is converted
            ' by C8m and C8n into smoothing grid space, then the first point is repeated and z
            ' closes the outline.
            For NumData = 1 To FondAI(NumCalqueHabillage).NumUnitesCalqueAI

                With FondAI(NumCalqueHabillage).DataCalque(NumData)

                    NumCoord = .NumCoordAI

                    FileStreamAI.WriteLine("<path")
                    If StyleObjet = "s" Or StyleObjet = "S" Then
                        StyleStr = "style=""fill:none;"
                    Else
                        StyleStr = "style=""fill:#" & CouleurRemplissage & ";"

                    End If

                    StyleStr = StyleStr & "fill-rule:evenodd;"
                    StyleStr = StyleStr & "stroke:#" & CouleurBas & ";"
                    StyleStr = StyleStr & "stroke-width:" & EpaisseurTrait & "px;"
                    StyleStr = StyleStr & "stroke-linecap:butt;"
                    StyleStr = StyleStr & "stroke-linejoin:miter;"
                    StyleStr = StyleStr & "stroke-opacity:1"""
                    FileStreamAI.WriteLine(StyleStr)
                    StyleStr = "d="""
                    XPost = C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                    YPost = C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)

                    StyleStr = StyleStr & "M " & Str(System.Math.Round(XPost, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(YPost, 4))) & " "

                    For NumCoord2 = 2 To NumCoord
                        XPost = C8m_LissagesCalculMaillePost_X(.CoordEcran(NumCoord2).X)
                        YPost = C8n_LissagesCalculMaillePost_Y(.CoordEcran(NumCoord2).Y)

                        StyleStr = StyleStr & "L " & Str(System.Math.Round(XPost, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(YPost, 4))) & " "

                    Next
                    XPost = C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                    YPost = C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)
                    StyleStr = StyleStr & "L " & Str(System.Math.Round(XPost, 4)) & "," & Str(RetournerCoordYSVG(System.Math.Round(YPost, 4))) & " "
                    StyleStr = StyleStr & "z "

                    StyleStr = StyleStr & """"


                    FileStreamAI.WriteLine(StyleStr)
                    ' Each path id is the unit's identifier.
                    FileStreamAI.WriteLine("id=""" & .Iden & """ />")

                End With
            Next


            FileStreamAI.WriteLine("</g>")
sui:
        Next

    End Sub

End Module
