Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing
Imports System.Drawing.Text

Partial Module ENREGISTRER_CARTES_SVG

    ''' <summary>
    ''' Writes the line-map legend layer: up to six sample lines whose width shows the value, then
    ''' dashed samples for the special values found in CarteEnLignes.
    ''' </summary>
    Private Sub C15b_LignesLegendeSVG()

        ' No legend is written when all lines share one width.
        If YaEpaisseurLigneConstante = True Then
            Exit Sub
        End If

        Dim AAA As String
        AAA = Fform1.ListBox4.SelectedItem
        Dim Nom As String
        Nom = RechercheResource("T0303") + " " + AAA
        ' The layer group opened here is closed at the end of the sub. Its label and id are both
        ' Nom.
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + Nom + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + Nom + """>")

        Dim XYMinimum As Double
        Select Case TypeCarteEnCours
            Case "LignesColorees"
                ' Coloured-line maps continue 10 below the previous legend. Other map types start
                ' at the top of all layers and write the identity text first.
                XYMinimum = LegendeLastYPost - 10

            Case "Flux"
                XYMinimum = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(FileStreamAI)
            Case Else
                XYMinimum = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(FileStreamAI)

        End Select

        ' The legend sits 20 to the right of the rightmost layer. Sample lines span 40 from here,
        ' and their labels start 5 beyond them.
        Dim XMinimum As Double = Math.Round(XmaxTousCalques + 20, 4)

        EcrireTexteSVG(XMinimum, RetournerCoordYSVG(XYMinimum), AAA, FileStreamAI, 10)

        XYMinimum = XYMinimum - 15

        Dim XminiStat As Double = XMinimum + 45
        Dim Ouverture12 As String
        Dim ListeOrdre As Object
        Dim CouleurContour As String
        Dim AlphaIden2 As String
        Dim ZZZ10 As String
        Ouverture12 = ""

        ListeOrdre = Fform1.Panel7.Controls
        For IBC As Long = 0 To 5
            Dim OrdreDcrCercle As Long = -1
            Dim CercleNonCoche As Boolean = False
            For Each UnControl In ListeOrdre
                OrdreDcrCercle = OrdreDcrCercle + 1
                ' Panel7 holds three controls per entry. "/" is floating division, so only the
                ' control at position 3 × IBC matches, and its Checked state decides whether entry
                ' IBC is drawn. If Panel7 has too few controls, the entry is drawn.
                If IBC = OrdreDcrCercle / 3 Then

                    If UnControl.checked = False Then
                        CercleNonCoche = True
                    End If
                    Exit For

                End If
            Next UnControl
            If CercleNonCoche = True Then
                Continue For
            End If
            Dim newlegende As LegendeCercle
            newlegende = LegendeCarteCercle(IBC)
            CouleurContour = newlegende.CouleurCirconferencePost
            CouleurContour = CouleurHexaSVG(CouleurContour)
            Dim RayonCercleStr As String
            RayonCercleStr = ""

            ' Str always writes "." as the decimal separator and puts a leading space before
            ' non-negative numbers.
            RayonCercleStr = Str(Math.Round(newlegende.RayonCercleAI, 4))

            FileStreamAI.WriteLine("<path")
            Ouverture12 = "style=""fill:none;"
            Ouverture12 = Ouverture12 + "fill-rule:evenodd;"
            Ouverture12 = Ouverture12 + "stroke:" + "#" + CouleurContour + ";"
            ' The sample's stroke width equals the entry's RayonCercleAI, so the line shows the
            ' mapped thickness.
            Ouverture12 = Ouverture12 + "stroke-width:" + RayonCercleStr + "px;"
            Ouverture12 = Ouverture12 + "stroke-linecap:butt;"
            Ouverture12 = Ouverture12 + "stroke-linejoin:miter;"
            Ouverture12 = Ouverture12 + "stroke-opacity:1"""

            FileStreamAI.WriteLine(Ouverture12)

            Ouverture12 = "d="""

            Ouverture12 = Ouverture12 + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "
            Ouverture12 = Ouverture12 + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "

            Ouverture12 = Ouverture12 + """"

            FileStreamAI.WriteLine(Ouverture12)


            Dim AlphaIden As String = newlegende.NomCercle
            ' Colons are replaced by spaces before the name goes into the id and the label.
            AlphaIden = Replace(AlphaIden, ":", " ")
            AlphaIden2 = ""
            AlphaIden2 = "" + AlphaIden + " [" + AAA + "=" + Str(LegendeCarteCercle(IBC).ValeurStatCercleSignee)

            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            ZZZ10 = Str(LegendeCarteCercle(IBC).ValeurStatCercleSignee)
            Ouverture12 = ZZZ10 + " [" + AlphaIden + "]"
            EcrireTexteSVG(XminiStat, RetournerCoordYSVG(XYMinimum), Ouverture12, FileStreamAI, 8)


            ' The spacing grows with the line width; for example, a width of 8 moves the next
            ' entry down by 20.
            XYMinimum = XYMinimum - newlegende.RayonCercleAI - 12

        Next IBC

        'Cas légende carte lignes
        Dim Ynégatif As Boolean = False
        Dim Ypositif As Boolean = False

        ' Index 0 is skipped. Ypositif is set by any negative value other than -1E+99, and
        ' Ynégatif by -1E+99 or zero. Each flag adds one dashed sample.
        For I As Long = 1 To UBound(CarteEnLignes)
            If CarteEnLignes(I).ValeurStatLigneSignee < 0 And CarteEnLignes(I).ValeurStatLigneSignee <> -1.0E+99 Then
                Ypositif = True
            End If
            If CarteEnLignes(I).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(I).ValeurStatLigneSignee = 0 Then
                Ynégatif = True
            End If
        Next I
        'affichage du positif
        If Ypositif = True Then

            Select Case TypeCarteEnCours
                Case "LignesColorees"
                    CouleurContour = CouleurContoursGdiToAI(Color.Black)
                    CouleurContour = CouleurHexaSVG(CouleurContour)
                Case Else
                    CouleurContour = CouleurContoursGdiToAI(Color.Blue)
                    CouleurContour = CouleurHexaSVG(CouleurContour)
            End Select


            ' A path element is written as "<path", then the style line, then the d line, then the
            ' id line ending in "/>". These writes must stay in this order.
            FileStreamAI.WriteLine("<path")
            Ouverture12 = "style=""fill:none;"
            Ouverture12 = Ouverture12 + "fill-rule:evenodd;"
            Ouverture12 = Ouverture12 + "stroke:" + "#" + CouleurContour + ";"
            Ouverture12 = Ouverture12 + "stroke-width:2px;"
            Ouverture12 = Ouverture12 + "stroke-linecap:butt;"
            Ouverture12 = Ouverture12 + "stroke-linejoin:miter;"
            Ouverture12 = Ouverture12 + "stroke-opacity:1"

            Ouverture12 = Ouverture12 + ";stroke-miterlimit:4;stroke-dasharray:3,2" + ";stroke-dashoffset:0"""
            FileStreamAI.WriteLine(Ouverture12)

            ' Each special sample sits 10 below the previous entry.
            XYMinimum = XYMinimum - 10

            Ouverture12 = "d="""

            Ouverture12 = Ouverture12 + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "
            Ouverture12 = Ouverture12 + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "

            Ouverture12 = Ouverture12 + """"

            FileStreamAI.WriteLine(Ouverture12)

            AlphaIden2 = RechercheResource("T0282")

            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            ZZZ10 = RechercheResource("T0282")
            ' These labels start 10 further right than the circle entries' labels.
            EcrireTexteSVG(XminiStat + 10, RetournerCoordYSVG(XYMinimum), ZZZ10, FileStreamAI, 8)

        End If

        'affichage du négatif

        If Ynégatif = True Then

            CouleurContour = CouleurContoursGdiToAI(Color.Black)
            CouleurContour = CouleurHexaSVG(CouleurContour)


            FileStreamAI.WriteLine("<path")
            Ouverture12 = "style=""fill:none;"
            Ouverture12 = Ouverture12 + "fill-rule:evenodd;"
            Ouverture12 = Ouverture12 + "stroke:" + "#" + CouleurContour + ";"
            Ouverture12 = Ouverture12 + "stroke-width:0.2px;"
            Ouverture12 = Ouverture12 + "stroke-linecap:butt;"
            Ouverture12 = Ouverture12 + "stroke-linejoin:miter;"
            Ouverture12 = Ouverture12 + "stroke-opacity:1"

            Ouverture12 = Ouverture12 + ";stroke-miterlimit:4;stroke-dasharray:8,4" + ";stroke-dashoffset:0"""
            FileStreamAI.WriteLine(Ouverture12)

            XYMinimum = XYMinimum - 10

            Ouverture12 = "d="""

            Ouverture12 = Ouverture12 + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "
            Ouverture12 = Ouverture12 + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(XYMinimum, 4))) + " "

            Ouverture12 = Ouverture12 + """"

            FileStreamAI.WriteLine(Ouverture12)


            AlphaIden2 = RechercheResource("T0283")
            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            ZZZ10 = RechercheResource("T0283")
            EcrireTexteSVG(XminiStat + 10, RetournerCoordYSVG(XYMinimum), ZZZ10, FileStreamAI, 8)

        End If


        FileStreamAI.WriteLine("</g>")


    End Sub

    ''' <summary>
    ''' Writes the links between neighbouring units of the circle layer as straight lines between
    ''' their reference points, all in one layer.
    ''' </summary>
    Public Sub C13a_ChoroGrapheContiguitesTracerSVG()
        'Cette sub reprend les effets 13a

        Dim Nom As String = RechercheResource("T0122")
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + Nom + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + Nom + """>")

        Dim NbreLiaisons As Long
        Dim iden, AAA, BBB, CCC, NiveauContiguite As String
        Dim DDD, EEE As Long

        'posionnement des index-ID de chaque maille
        Dim TableauDeLaCarte As CalquesAI
        NbreLiaisons = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        TableauDeLaCarte = FondAI(CalqueCarteCercle)
        ' The arrays hold NbreLiaisons + 1 slots with slot 0 unused, so Array.IndexOf returns the
        ' same 1-based index that TabPointRef uses.
        Dim TabIden(NbreLiaisons) As String
        Dim TabPointRef(NbreLiaisons) As PointF

        For i As Long = 1 To NbreLiaisons

            TabIden(i) = TableauDeLaCarte.DataCalque(i).Iden
            ' Each unit is represented by its first coordinate.
            TabPointRef(i) = TableauDeLaCarte.DataCalque(i).CoordAI(1)

        Next i

        ' The string is read as follows: everything up to the first "&" is dropped, then the count
        ' runs up to "#", then there is one "first§second§level#" record per link. For
        ' "x&2#A§B§0#B§C§1#", NCoad is 2.
        AAA = CoadjacencesChoro(nCartesCoadjacencesChoro)
        DDD = InStr(1, AAA, "&") + 1
        AAA = Mid(AAA, DDD)
        DDD = InStr(1, AAA, "#")
        Dim NCoad As Long = Val(Mid(AAA, 1, DDD - 1))
        AAA = Mid(AAA, DDD + 1)

        For i As Long = 1 To NCoad

            'lecture des chaines
            DDD = InStr(1, AAA, "#")
            ' A record missing its "#" or either "§" gives Mid a negative length, which raises an
            ' error.
            iden = Mid(AAA, 1, DDD - 1)
            EEE = InStr(1, iden, "§")
            BBB = Mid(iden, 1, EEE - 1)
            iden = Mid(iden, EEE + 1)
            EEE = InStr(1, iden, "§")
            CCC = Mid(iden, 1, EEE - 1)
            NiveauContiguite = LTrim(Mid(iden, EEE + 1))

            AAA = Mid(AAA, DDD + 1)
            Dim DebutTriangle As Long = -1
            Dim FinTriangle As Long = -1

            DebutTriangle = Array.IndexOf(TabIden, BBB)
            FinTriangle = Array.IndexOf(TabIden, CCC)

            ' A link naming an identifier absent from the layer writes nothing. i still advances,
            ' so ids keep the record's position.
            If DebutTriangle > -1 And FinTriangle > -1 Then

                'tracé

                Dim OuvertureLigne As String

                OuvertureLigne = "<path" + vbCrLf
                OuvertureLigne = OuvertureLigne + "style=""fill:none;"
                OuvertureLigne = OuvertureLigne + "fill-rule:evenodd;"

                OuvertureLigne = OuvertureLigne + "stroke:#000000;"

                ' Only levels "0" and "1" set a width. Any other level omits stroke-width, leaving
                ' the SVG default of 1.
                Select Case NiveauContiguite
                    Case "0"
                        OuvertureLigne = OuvertureLigne + "stroke-width:1.5px;"
                    Case "1"
                        OuvertureLigne = OuvertureLigne + "stroke-width:0.6px;"
                End Select

                OuvertureLigne = OuvertureLigne + "stroke-linecap:butt;"
                OuvertureLigne = OuvertureLigne + "stroke-linejoin:miter;"
                OuvertureLigne = OuvertureLigne + "stroke-opacity:1"""

                FileStreamAI.WriteLine(OuvertureLigne)


                'coordonnées de la ligne X1,Y1,x2,y2
                Dim X1 As Double
                Dim Y1 As Double
                Dim X2 As Double
                Dim Y2 As Double
                X1 = TabPointRef(DebutTriangle).X
                Y1 = TabPointRef(DebutTriangle).Y
                X2 = TabPointRef(FinTriangle).X
                Y2 = TabPointRef(FinTriangle).Y

                OuvertureLigne = "d="""

                OuvertureLigne = OuvertureLigne + "M " + Str(Math.Round(X1, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(Y1, 4))) + " "
                OuvertureLigne = OuvertureLigne + "L " + Str(Math.Round(X2, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(Y2, 4))) + " "

                OuvertureLigne = OuvertureLigne + """"

                FileStreamAI.WriteLine(OuvertureLigne)

                Dim NonValue As String = BBB + " - " + CCC
                FileStreamAI.WriteLine("id=""" + "n°" + i.ToString + " " + NonValue + """ />")

            End If

        Next i

        FileStreamAI.WriteLine("</g>")

    End Sub

    Private Sub C8_CourbesDeNiveauxTracerSVG()

        Dim NbreLiaisons As Long
        Dim iden As Long

        ' Selects the row of CouleurLissage_R/G/B that is used for every level.
        Dim CompteCouleur As Integer = CInt(Fform1.NumericUpDown5.Value)


        Dim NomTroncature As String = NomVarStatSansType(NumVarSelectCouleur)


        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + "(" + RechercheResource("T0976") + " " + NomTroncature + ")" + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + "(" + RechercheResource("T0976") + NomTroncature + ")" + """>")


        'Color la couleiur classe
        Dim CouleurPen As New Pen(Drawing.Color.Goldenrod)
        Dim AlphapenLeger As New Pen(Drawing.Color.Black)

        ' Only the first checked control counts. If none is checked, the pen stays Goldenrod and
        ' IsolignePlumePost is left unchanged.
        For Each UnControl In Fform1.Panel68.Controls

            If UnControl.checked = True Then

                CouleurPen.Color = UnControl.backcolor
                IsolignePlumePost = CouleurSurfacesGdiToAI(CouleurPen.Color)
                Exit For
            End If

        Next UnControl
        'Coordonnées du lissage
        Dim X_Coordonnees_Lissage As Double

        Dim XPourCalculCarnet As Double


        Dim CouleurFinaleAI As String
        Dim IndexLissageAvant As Long
        Dim Orientation As String
        Dim Ouverture12 As String
        Dim Ouverture15 As String
        Dim jj As Long
        Dim coordlissagex(), coordlissagey(), CarnetX(), CarnetY() As Single

        'Positionnement des coordonnées dans le fichier illustrator

        Ouverture12 = ""

        ' Each level's lists carry a header in element 0. ListArrayX holds the point count and
        ' ListArrayY holds the level value; the points follow from index 1.
        For J_Niveau As Long = 0 To ListArrayX.Count - 1
            NbreLiaisons = ListArrayX(J_Niveau).Get(0) 'on va chercher le nombre de liaisons du périmètre
            Dim CheminTroncature As Double = ListArrayY(J_Niveau).Get(0)

            ' Picks the first class bound the level value does not exceed. For example, Born =
            ' {10, 20, 30} and a value of 15 give index 1. A value above every bound tested keeps
            ' the index from the previous level, or 0 for the first level.
            For i As Long = 1 To UBound(Born)

                If CheminTroncature <= Born(i - 1) Then
                    IndexLissageAvant = i - 1
                    Exit For
                End If
            Next i

            AlphapenLeger = New Pen(Drawing.Color.FromArgb(CInt(CouleurLissage_R(CompteCouleur, IndexLissageAvant)), CInt(CouleurLissage_G(CompteCouleur, IndexLissageAvant)), CInt(CouleurLissage_B(CompteCouleur, IndexLissageAvant))))

            ' The arrays run from 0 to NbreLiaisons. Element 0 receives the header value, and list
            ' entries past NbreLiaisons are ignored.
            ReDim coordlissagex(NbreLiaisons) ' en point de départ dim est à 0
            ReDim coordlissagey(NbreLiaisons)
            ReDim CarnetX(NbreLiaisons)
            ReDim CarnetY(NbreLiaisons)
            iden = -1
            For Each X_Coordonnees_Lissage In ListArrayX(J_Niveau)

                iden = iden + 1
                If iden > NbreLiaisons Then
                    Exit For
                End If
                ' The raw coordinates are kept for the clipping test against RegionHabillage. The
                ' converted ones in CarnetX/CarnetY are what gets written.
                XPourCalculCarnet = C8m_LissagesCalculMaillePost_X(CDbl(X_Coordonnees_Lissage))
                coordlissagex(iden) = CDbl(X_Coordonnees_Lissage)
                CarnetX(iden) = CSng(XPourCalculCarnet)
            Next X_Coordonnees_Lissage


            Dim Y_Coordonnees_Lissage As Double
            Dim Yprovis As Double
            'ajout des coordonnées Y
            iden = -1
            For Each Y_Coordonnees_Lissage In ListArrayY(J_Niveau)

                iden = iden + 1
                If iden > NbreLiaisons Then
                    Exit For
                End If
                Yprovis = C8n_LissagesCalculMaillePost_Y(CDbl(Y_Coordonnees_Lissage))
                coordlissagey(iden) = CDbl(Y_Coordonnees_Lissage)
                CarnetY(iden) = CSng(Yprovis)
            Next Y_Coordonnees_Lissage

            ' iden ends as the last index filled. After this decrement, the final stored point is
            ' not drawn by either loop.
            iden = iden - 1

            ' The stroke width is 0.4 times the spin box value; for example, 5 gives 2.
            Ouverture15 = CStr(0.4 * CDbl(Fform1.NumericUpDown24.Value))

            ' ---------------------------------------------------------------------------------------------
            'boucle de tracé
            'si yaregionalhabilage et que l'option lisser est cochée
            If Fform1.CheckBox39.Checked = False Then
                CouleurFinaleAI = CouleurContoursGdiToAI(AlphapenLeger.Color)
                CouleurFinaleAI = CouleurHexaSVG(CouleurFinaleAI)
            Else
                CouleurFinaleAI = CouleurContoursGdiToAI(CouleurPen.Color)
                CouleurFinaleAI = CouleurHexaSVG(CouleurFinaleAI)
            End If
            ' The clipped and unclipped branches have complementary conditions, so exactly one of
            ' them runs per level.
            If YaRegionHabillage = True And Fform1.CheckBox8.Checked = True Then

                Dim Point1, Point2 As New PointF
                Dim rengo As Boolean
                ' Assigning Nothing to a Boolean gives False. rengo being True means a path
                ' element is open and still needs its closing quote and id.
                rengo = Nothing

                For jj = 2 To iden
                    Point1.X = coordlissagex(jj - 1)
                    Point1.Y = coordlissagey(jj - 1)
                    Point2.X = coordlissagex(jj)
                    Point2.Y = coordlissagey(jj)

                    'recup info habillage en cours

                    If RegionHabillage.IsVisible(Point1) = True And RegionHabillage.IsVisible(Point2) = True Then
                        ' A segment is kept only when both of its ends lie inside the region. A
                        ' new path starts at the segment's end point, not its start point.
                        If rengo = Nothing Then

                            'nouvelle ligne, on revient au départ
                            FileStreamAI.WriteLine("<path")
                            Ouverture12 = "style=""fill:none;"
                            Ouverture12 = Ouverture12 + "fill-rule:evenodd;"
                            Ouverture12 = Ouverture12 + "stroke:" + "#" + CouleurFinaleAI + ";"
                            Ouverture12 = Ouverture12 + "stroke-width:" + Ouverture15 + "px;"
                            Ouverture12 = Ouverture12 + "stroke-linecap:butt;"
                            Ouverture12 = Ouverture12 + "stroke-linejoin:miter;"
                            Ouverture12 = Ouverture12 + "stroke-opacity:1"""

                            FileStreamAI.WriteLine(Ouverture12)

                            Ouverture12 = "d="""

                            Ouverture12 = Ouverture12 + "M " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "

                            rengo = True
                        Else
                            rengo = True
                            Ouverture12 = Ouverture12 + "L " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                        End If
                    Else
                        ' Leaving the region closes the open path, so one level can produce
                        ' several separate paths.
                        If rengo = True Then


                            Ouverture12 = Ouverture12 + """"

                            FileStreamAI.WriteLine(Ouverture12)

                            XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                            Dim zzz As Double
                            zzz = Math.Round(XPourCalculCarnet, 2)
                            Orientation = zzz.ToString

                            Orientation = "( " + Orientation + " )"

                            Orientation = "    " + Orientation
                            FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

                            rengo = False

                        End If
                    End If


                Next jj
                ' After the loop, jj equals iden + 1, so this id uses that value.
                If rengo = True Then 'cas particulier d'un point de sortie de zone en fin de banderole

                    Ouverture12 = Ouverture12 + """"

                    FileStreamAI.WriteLine(Ouverture12)

                    XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                    Dim zzz As Double
                    zzz = Math.Round(XPourCalculCarnet, 2)
                    Orientation = zzz.ToString

                    Orientation = "( " + Orientation + " )"

                    Orientation = "    " + Orientation
                    FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

                    rengo = False

                End If

            End If
            If YaRegionHabillage = False Or Fform1.CheckBox8.Checked = False Then

                ' Without clipping, each level gives one path: a move to point 1, then a line to
                ' each following point.
                For jj = 1 To iden

                    If jj = 1 Then
                        FileStreamAI.WriteLine("<path")
                        Ouverture12 = "style=""fill:none;"
                        Ouverture12 = Ouverture12 + "fill-rule:evenodd;"
                        Ouverture12 = Ouverture12 + "stroke:" + "#" + CouleurFinaleAI + ";"
                        Ouverture12 = Ouverture12 + "stroke-width:" + Ouverture15 + "px;"
                        Ouverture12 = Ouverture12 + "stroke-linecap:butt;"
                        Ouverture12 = Ouverture12 + "stroke-linejoin:miter;"
                        Ouverture12 = Ouverture12 + "stroke-opacity:1"""

                        FileStreamAI.WriteLine(Ouverture12)

                        Ouverture12 = "d="""

                        Ouverture12 = Ouverture12 + "M " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                    Else
                        Ouverture12 = Ouverture12 + "L " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                    End If
                Next jj
                Ouverture12 = Ouverture12 + """"

                FileStreamAI.WriteLine(Ouverture12)

                XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                Dim zzz As Double
                zzz = Math.Round(XPourCalculCarnet, 2)
                Orientation = zzz.ToString

                Orientation = "( " + Orientation + " )"

                Orientation = "    " + Orientation
                FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

            End If
        Next J_Niveau


        FileStreamAI.WriteLine("</g>")
    End Sub

End Module
