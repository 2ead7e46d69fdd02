' Writes three kinds of Inkscape layer groups to the shared FileStreamAI: a legend for line maps,
' a graph of straight segments linking adjacent units, and contour lines coloured by class. Each
' sub opens a "<g" element with inkscape label, groupmode and id lines, writes its paths, and
' closes with "</g>". Each path is written as a "<path" line, a style line, a "d" line and an id
' line ending in " />", so the id must always come last. Every Y value passes through
' RetournerCoordYSVG before it is written, while X is written rounded to four decimals. The subs
' read module state that must be filled before the call: LegendeCarteCercle, CarteEnLignes,
' CoadjacencesChoro, FondAI, ListArrayX/ListArrayY, Born and the form controls.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing
Imports System.Drawing.Text

Partial Module ENREGISTRER_CARTES_SVG

    Private Sub C15b_LignesLegendeSVG()

        ' When the flag is True the sub returns before opening the group, so no legend layer is
        ' written at all.
        If YaEpaisseurLigneConstante = True Then
            Exit Sub
        End If

        Dim NomVarLigne As String
        ' Under Option Strict Off the selected item is converted to a String; this variable name
        ' becomes the legend title and part of every sample id.
        NomVarLigne = Fform1.ListBox4.SelectedItem
        Dim Nom As String
        Nom = RechercheResource("T0303") + " " + NomVarLigne
        ' The same text serves as both label and id of the layer, so the id may contain spaces.
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + Nom + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + Nom + """>")

        Dim YLegende As Double
        ' "LignesColorees" starts the legend 10 units below LegendeLastYPost without identity
        ' text; every other type starts at YmaxTousCalques and writes identity text first, as the
        ' Flux and Else branches do the same thing.
        Select Case TypeCarteEnCours
            Case "LignesColorees"
                YLegende = LegendeLastYPost - 10

            Case "Flux"
                YLegende = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(FileStreamAI)
            Case Else
                YLegende = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(FileStreamAI)

        End Select

        ' The legend column sits 20 units right of the widest layer; samples run from XMinimum to
        ' XMinimum+40 and their labels start at XMinimum+45.
        Dim XMinimum As Double = Math.Round(XmaxTousCalques + 20, 4)

        EcrireTexteSVG(XMinimum, RetournerCoordYSVG(YLegende), NomVarLigne, FileStreamAI, 10)

        ' The first sample sits 15 units below the title in legend Y; each later item subtracts
        ' further from YLegende.
        YLegende = YLegende - 15

        Dim XminiStat As Double = XMinimum + 45
        Dim LigneSVG As String
        Dim ListeOrdre As Object
        Dim CouleurContour As String
        Dim AlphaIden2 As String
        Dim TexteValeur As String
        LigneSVG = ""

        ' Panel7's controls are read in groups of three, one group per legend entry. Because "/"
        ' is floating division, IBC = OrdreDcrCercle / 3 holds only when the control index is
        ' exactly 3*IBC, so entry 2 tests the control at index 6. If there are too few controls no
        ' match occurs and the entry is drawn.
        ListeOrdre = Fform1.Panel7.Controls
        ' Exactly six circle legend entries, LegendeCarteCercle(0) to (5), are considered.
        For IBC As Long = 0 To 5
            Dim OrdreDcrCercle As Long = -1
            Dim CercleNonCoche As Boolean = False
            For Each UnControl In ListeOrdre
                OrdreDcrCercle = OrdreDcrCercle + 1
                If IBC = OrdreDcrCercle / 3 Then

                    ' Late-bound access: the control at that position must expose a checked
                    ' property.
                    If UnControl.checked = False Then
                        CercleNonCoche = True
                    End If
                    Exit For

                End If
            Next UnControl
            ' Unchecked entries are skipped entirely and take no vertical space.
            If CercleNonCoche = True Then
                Continue For
            End If
            Dim newlegende As LegendeCercle
            newlegende = LegendeCarteCercle(IBC)
            CouleurContour = newlegende.CouleurCirconferencePost
            CouleurContour = CouleurHexaSVG(CouleurContour)
            Dim RayonCercleStr As String
            RayonCercleStr = ""

            ' The sample's stroke width equals RayonCercleAI, so the thickness shows that entry's
            ' line width; the same value sets the spacing to the next entry.
            RayonCercleStr = Str(Math.Round(newlegende.RayonCercleAI, 4))

            FileStreamAI.WriteLine("<path")
            LigneSVG = "style=""fill:none;"
            LigneSVG = LigneSVG + "fill-rule:evenodd;"
            LigneSVG = LigneSVG + "stroke:" + "#" + CouleurContour + ";"
            LigneSVG = LigneSVG + "stroke-width:" + RayonCercleStr + "px;"
            LigneSVG = LigneSVG + "stroke-linecap:butt;"
            LigneSVG = LigneSVG + "stroke-linejoin:miter;"
            LigneSVG = LigneSVG + "stroke-opacity:1"""

            FileStreamAI.WriteLine(LigneSVG)

            LigneSVG = "d="""

            ' A horizontal stroke 40 units long at YLegende; Str puts a leading space before
            ' non-negative numbers.
            LigneSVG = LigneSVG + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "
            LigneSVG = LigneSVG + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "

            LigneSVG = LigneSVG + """"

            FileStreamAI.WriteLine(LigneSVG)


            Dim AlphaIden As String = newlegende.NomCercle
            ' Colons in the entry name are replaced by spaces before the name goes into the id and
            ' label.
            AlphaIden = Replace(AlphaIden, ":", " ")
            AlphaIden2 = ""
            ' The id combines the entry name, the variable name and the signed statistic value.
            AlphaIden2 = "" + AlphaIden + " [" + NomVarLigne + "=" + Str(LegendeCarteCercle(IBC).ValeurStatCercleSignee)

            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            TexteValeur = Str(LegendeCarteCercle(IBC).ValeurStatCercleSignee)
            LigneSVG = TexteValeur + " [" + AlphaIden + "]"
            ' The label is written at size 8: the signed value followed by the entry name in
            ' brackets.
            EcrireTexteSVG(XminiStat, RetournerCoordYSVG(YLegende), LigneSVG, FileStreamAI, 8)


            ' The next entry moves down by this entry's width plus 12, so thick samples do not
            ' overlap; width 6 at Y=100 puts the next sample at 82.
            YLegende = YLegende - newlegende.RayonCercleAI - 12

        Next IBC

        'Cas légende carte lignes
        Dim YaValeurManquante As Boolean = False
        Dim YaValeurNegative As Boolean = False

        ' Index 0 is skipped. YaValeurNegative is set by any negative value other than -1E+99, and
        ' YaValeurManquante by -1E+99 or zero. Each flag adds one dashed sample.
        For I As Long = 1 To UBound(CarteEnLignes)
            ' The loop never exits early, so both flags can end up True and both dashed samples
            ' are then drawn, negatives first.
            If CarteEnLignes(I).ValeurStatLigneSignee < 0 And CarteEnLignes(I).ValeurStatLigneSignee <> -1.0E+99 Then
                YaValeurNegative = True
            End If
            If CarteEnLignes(I).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(I).ValeurStatLigneSignee = 0 Then
                YaValeurManquante = True
            End If
        Next I
        'affichage des valeurs négatives
        If YaValeurNegative = True Then

            ' The negative-value sample is black for "LignesColorees" and blue for all other map
            ' types, drawn 2px wide with 3,2 dashes.
            Select Case TypeCarteEnCours
                Case "LignesColorees"
                    CouleurContour = CouleurContoursGdiToAI(Color.Black)
                    CouleurContour = CouleurHexaSVG(CouleurContour)
                Case Else
                    CouleurContour = CouleurContoursGdiToAI(Color.Blue)
                    CouleurContour = CouleurHexaSVG(CouleurContour)
            End Select


            FileStreamAI.WriteLine("<path")
            LigneSVG = "style=""fill:none;"
            LigneSVG = LigneSVG + "fill-rule:evenodd;"
            LigneSVG = LigneSVG + "stroke:" + "#" + CouleurContour + ";"
            LigneSVG = LigneSVG + "stroke-width:2px;"
            LigneSVG = LigneSVG + "stroke-linecap:butt;"
            LigneSVG = LigneSVG + "stroke-linejoin:miter;"
            LigneSVG = LigneSVG + "stroke-opacity:1"

            LigneSVG = LigneSVG + ";stroke-miterlimit:4;stroke-dasharray:3,2" + ";stroke-dashoffset:0"""
            FileStreamAI.WriteLine(LigneSVG)

            ' Moves down 10 before drawing, so this sample sits 10 units below the last circle
            ' entry.
            YLegende = YLegende - 10

            LigneSVG = "d="""

            LigneSVG = LigneSVG + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "
            LigneSVG = LigneSVG + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "

            LigneSVG = LigneSVG + """"

            FileStreamAI.WriteLine(LigneSVG)

            ' The same resource text is used as the path id and as the label beside it.
            AlphaIden2 = RechercheResource("T0282")

            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            TexteValeur = RechercheResource("T0282")
            ' Dashed-sample labels start 10 units further right than the circle-entry labels.
            EcrireTexteSVG(XminiStat + 10, RetournerCoordYSVG(YLegende), TexteValeur, FileStreamAI, 8)

        End If

        'affichage des valeurs manquantes

        If YaValeurManquante = True Then

            ' The missing-value sample is thin black (0.2px) with longer 8,4 dashes, placed
            ' another 10 units lower.
            CouleurContour = CouleurContoursGdiToAI(Color.Black)
            CouleurContour = CouleurHexaSVG(CouleurContour)


            FileStreamAI.WriteLine("<path")
            LigneSVG = "style=""fill:none;"
            LigneSVG = LigneSVG + "fill-rule:evenodd;"
            LigneSVG = LigneSVG + "stroke:" + "#" + CouleurContour + ";"
            LigneSVG = LigneSVG + "stroke-width:0.2px;"
            LigneSVG = LigneSVG + "stroke-linecap:butt;"
            LigneSVG = LigneSVG + "stroke-linejoin:miter;"
            LigneSVG = LigneSVG + "stroke-opacity:1"

            LigneSVG = LigneSVG + ";stroke-miterlimit:4;stroke-dasharray:8,4" + ";stroke-dashoffset:0"""
            FileStreamAI.WriteLine(LigneSVG)

            YLegende = YLegende - 10

            LigneSVG = "d="""

            LigneSVG = LigneSVG + "M " + Str(Math.Round(XMinimum, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "
            LigneSVG = LigneSVG + "L " + Str(Math.Round(XMinimum + 40, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(YLegende, 4))) + " "

            LigneSVG = LigneSVG + """"

            FileStreamAI.WriteLine(LigneSVG)


            AlphaIden2 = RechercheResource("T0283")
            FileStreamAI.WriteLine("id=""" + AlphaIden2 + """ />")

            TexteValeur = RechercheResource("T0283")
            EcrireTexteSVG(XminiStat + 10, RetournerCoordYSVG(YLegende), TexteValeur, FileStreamAI, 8)

        End If


        ' Closes the legend layer; every path inside was already closed by its id line ending in "
        ' />".
        FileStreamAI.WriteLine("</g>")


    End Sub

    ''' <summary>
    ''' Draws a black straight segment between the reference points of each adjacent pair of units
    ''' listed in CoadjacencesChoro(nCartesCoadjacencesChoro), one path per pair, all inside one
    ''' layer labelled with resource T0122.
    ''' </summary>
    Public Sub C13a_ChoroGrapheContiguitesTracerSVG()
        'Cette sub reprend les effets 13a

        Dim Nom As String = RechercheResource("T0122")
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + Nom + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + Nom + """>")

        Dim NbUnites As Long
        Dim iden, ChaineCoad, Iden1, Iden2, NiveauContiguite As String
        Dim PosDiese, PosSeparateur As Long

        'posionnement des index-ID de chaque maille
        Dim TableauDeLaCarte As CalquesAI
        ' Units come from the layer CalqueCarteCercle; each unit's reference point is its first AI
        ' coordinate, CoordAI(1).
        NbUnites = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        TableauDeLaCarte = FondAI(CalqueCarteCercle)
        ' The arrays hold NbUnites + 1 slots with slot 0 unused, so Array.IndexOf returns the
        ' same 1-based index that TabPointRef uses.
        Dim TabIden(NbUnites) As String
        Dim TabPointRef(NbUnites) As PointF

        For i As Long = 1 To NbUnites

            TabIden(i) = TableauDeLaCarte.DataCalque(i).Iden
            TabPointRef(i) = TableauDeLaCarte.DataCalque(i).CoordAI(1)

        Next i

        ' The coded string is read as "...&N#id1§id2§level#id1§id2§level#...": everything up to
        ' the first "&" is dropped, and N is read up to the first "#". For example
        ' "x&2#A§B§0#A§C§1#" gives N=2, with pair A–B at level 0 and pair A–C at level 1.
        ChaineCoad = CoadjacencesChoro(nCartesCoadjacencesChoro)
        PosDiese = InStr(1, ChaineCoad, "&") + 1
        ChaineCoad = Mid(ChaineCoad, PosDiese)
        PosDiese = InStr(1, ChaineCoad, "#")
        ' Val ignores leading spaces and stops at the first non-numeric character; N sets how many
        ' records are read, whatever the string actually holds.
        Dim NCoad As Long = Val(Mid(ChaineCoad, 1, PosDiese - 1))
        ChaineCoad = Mid(ChaineCoad, PosDiese + 1)

        For i As Long = 1 To NCoad

            'lecture des chaines
            PosDiese = InStr(1, ChaineCoad, "#")
            ' Each record runs up to the next "#" and is split on its first two "§"; everything
            ' after the second "§" is the level.
            iden = Mid(ChaineCoad, 1, PosDiese - 1)
            PosSeparateur = InStr(1, iden, "§")
            Iden1 = Mid(iden, 1, PosSeparateur - 1)
            iden = Mid(iden, PosSeparateur + 1)
            PosSeparateur = InStr(1, iden, "§")
            Iden2 = Mid(iden, 1, PosSeparateur - 1)
            ' LTrim removes leading spaces so that " 0" still matches Case "0".
            NiveauContiguite = LTrim(Mid(iden, PosSeparateur + 1))

            ChaineCoad = Mid(ChaineCoad, PosDiese + 1)
            Dim NumUnite1 As Long = -1
            Dim NumUnite2 As Long = -1

            ' Array.IndexOf does an exact, case-sensitive match and returns the first matching
            ' slot, so duplicate identifiers resolve to the lower unit number.
            NumUnite1 = Array.IndexOf(TabIden, Iden1)
            NumUnite2 = Array.IndexOf(TabIden, Iden2)

            ' Pairs in which either identifier is not found (-1) are skipped without output.
            If NumUnite1 > -1 And NumUnite2 > -1 Then

                'tracé

                Dim OuvertureLigne As String

                ' OuvertureLigne starts with "<path" and a line break, so one WriteLine emits both
                ' the element opening and its style.
                OuvertureLigne = "<path" + vbCrLf
                OuvertureLigne = OuvertureLigne + "style=""fill:none;"
                OuvertureLigne = OuvertureLigne + "fill-rule:evenodd;"

                OuvertureLigne = OuvertureLigne + "stroke:#000000;"

                ' Levels other than "0" and "1" add no stroke-width, leaving the SVG default
                ' width.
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
                X1 = TabPointRef(NumUnite1).X
                Y1 = TabPointRef(NumUnite1).Y
                X2 = TabPointRef(NumUnite2).X
                Y2 = TabPointRef(NumUnite2).Y

                OuvertureLigne = "d="""

                OuvertureLigne = OuvertureLigne + "M " + Str(Math.Round(X1, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(Y1, 4))) + " "
                OuvertureLigne = OuvertureLigne + "L " + Str(Math.Round(X2, 4)) + "," + Str(RetournerCoordYSVG(Math.Round(Y2, 4))) + " "

                OuvertureLigne = OuvertureLigne + """"

                FileStreamAI.WriteLine(OuvertureLigne)

                Dim NonValue As String = Iden1 + " - " + Iden2
                ' The id number is the record's position i in the string, not a unit number, so
                ' skipped pairs leave gaps in the numbering.
                FileStreamAI.WriteLine("id=""" + "n°" + i.ToString + " " + NonValue + """ />")

            End If

        Next i

        FileStreamAI.WriteLine("</g>")

    End Sub

    ''' <summary>
    ''' Writes one layer holding each contour level from ListArrayX/ListArrayY as SVG polylines,
    ''' coloured by the class of the level's value or by one chosen colour, and optionally clipped
    ''' to RegionHabillage.
    ''' </summary>
    Private Sub C8_CourbesDeNiveauxTracerSVG()

        Dim NbPoints As Long
        Dim iden As Long

        ' NumericUpDown5 selects the palette row passed to CouleurLissage_R/G/B.
        Dim CompteCouleur As Integer = CInt(Fform1.NumericUpDown5.Value)


        Dim NomVarLissage As String = NomVarStatSansType(NumVarSelectCouleur)


        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" + "(" + RechercheResource("T0976") + " " + NomVarLissage + ")" + """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" + "(" + RechercheResource("T0976") + NomVarLissage + ")" + """>")


        'Color la couleiur classe
        Dim CouleurPen As New Pen(Drawing.Color.Goldenrod)
        Dim PlumeClasse As New Pen(Drawing.Color.Black)

        ' The first checked control in Panel68 supplies the single colour used when CheckBox39 is
        ' checked, and is also stored in IsolignePlumePost; if none is checked, the pen stays
        ' Goldenrod.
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
        Dim LigneSVG As String
        Dim EpaisseurTrait As String
        Dim jj As Long
        Dim coordlissagex(), coordlissagey(), CarnetX(), CarnetY() As Single

        'Positionnement des coordonnées dans le fichier illustrator

        LigneSVG = ""

        For J_Niveau As Long = 0 To ListArrayX.Count - 1
            ' Element 0 of each X list holds the point count and element 0 of the Y list holds the
            ' level's value; drawn points start at index 1.
            NbPoints = ListArrayX(J_Niveau).Get(0) 'on va chercher le nombre de liaisons du périmètre
            Dim ValeurNiveau As Double = ListArrayY(J_Niveau).Get(0)

            ' Picks the first class bound the level value does not exceed. For example, Born =
            ' {10, 20, 30} and a value of 15 give index 1. A value above every bound tested gets
            ' the top class.
            IndexLissageAvant = UBound(Born)
            For i As Long = 1 To UBound(Born)

                If ValeurNiveau <= Born(i - 1) Then
                    IndexLissageAvant = i - 1
                    Exit For
                End If
            Next i

            ' The pen is replaced for every level and the previous one disposed; only its Color is
            ' used afterwards.
            PlumeClasse.Dispose()
            ' The class colour is looked up by palette row CompteCouleur and class index
            ' IndexLissageAvant.
            PlumeClasse = New Pen(Drawing.Color.FromArgb(CouleurLissage_R(CompteCouleur, IndexLissageAvant), CouleurLissage_G(CompteCouleur, IndexLissageAvant), CouleurLissage_B(CompteCouleur, IndexLissageAvant)))

            ' The arrays run from 0 to NbPoints. Element 0 receives the header value, and list
            ' entries past NbPoints are ignored.
            ReDim coordlissagex(NbPoints) ' en point de départ dim est à 0
            ReDim coordlissagey(NbPoints)
            ReDim CarnetX(NbPoints)
            ReDim CarnetY(NbPoints)
            iden = -1
            ' coordlissagex keeps the raw coordinates used for the region test, while CarnetX
            ' keeps the converted coordinates written to the SVG.
            For Each X_Coordonnees_Lissage In ListArrayX(J_Niveau)

                iden = iden + 1
                If iden > NbPoints Then
                    Exit For
                End If
                XPourCalculCarnet = C8m_LissagesCalculMaillePost_X(X_Coordonnees_Lissage)
                coordlissagex(iden) = X_Coordonnees_Lissage
                CarnetX(iden) = CSng(XPourCalculCarnet)
            Next X_Coordonnees_Lissage


            Dim Y_Coordonnees_Lissage As Double
            Dim Yprovis As Double
            'ajout des coordonnées Y
            iden = -1
            For Each Y_Coordonnees_Lissage In ListArrayY(J_Niveau)

                iden = iden + 1
                If iden > NbPoints Then
                    Exit For
                End If
                ' Y gets the same handling as X: raw values for the region test and converted
                ' values for output.
                Yprovis = C8n_LissagesCalculMaillePost_Y(Y_Coordonnees_Lissage)
                coordlissagey(iden) = Y_Coordonnees_Lissage
                CarnetY(iden) = CSng(Yprovis)
            Next Y_Coordonnees_Lissage

            ' The stroke width is 0.4 times NumericUpDown24, so 5 gives "2"; Trim removes the
            ' leading space Str adds.
            EpaisseurTrait = Trim(Str(0.4 * CDbl(Fform1.NumericUpDown24.Value)))

            ' ---------------------------------------------------------------------------------------------
            'boucle de tracé
            'si yaregionalhabilage et que l'option lisser est cochée
            If Fform1.CheckBox39.Checked = False Then
                ' With CheckBox39 unchecked each level takes its class colour; with it checked all
                ' levels share the Panel68 colour.
                CouleurFinaleAI = CouleurContoursGdiToAI(PlumeClasse.Color)
                CouleurFinaleAI = CouleurHexaSVG(CouleurFinaleAI)
            Else
                CouleurFinaleAI = CouleurContoursGdiToAI(CouleurPen.Color)
                CouleurFinaleAI = CouleurHexaSVG(CouleurFinaleAI)
            End If
            ' Clipped drawing runs only when a region exists and CheckBox8 is checked; the
            ' condition at the unclipped branch is its exact complement, so one branch runs per
            ' level.
            If YaRegionHabillage = True And Fform1.CheckBox8.Checked = True Then

                Dim Point1, Point2 As New PointF
                Dim CheminOuvert As Boolean
                ' CheminOuvert being True means a path element is open and still needs its closing
                ' quote and id.
                CheminOuvert = False

                ' Starting at 2 makes each step test the segment from point jj-1 to point jj, so
                ' index 0, which holds the header value, is never drawn.
                For jj = 2 To iden
                    Point1.X = coordlissagex(jj - 1)
                    Point1.Y = coordlissagey(jj - 1)
                    Point2.X = coordlissagex(jj)
                    Point2.Y = coordlissagey(jj)

                    'recup info habillage en cours

                    If RegionHabillage.IsVisible(Point1) = True And RegionHabillage.IsVisible(Point2) = True Then
                        ' A segment is kept only when both of its ends lie inside the region. A
                        ' new path starts at the segment's start point.
                        If CheminOuvert = False Then

                            'nouvelle ligne, on revient au départ
                            FileStreamAI.WriteLine("<path")
                            LigneSVG = "style=""fill:none;"
                            LigneSVG = LigneSVG + "fill-rule:evenodd;"
                            LigneSVG = LigneSVG + "stroke:" + "#" + CouleurFinaleAI + ";"
                            LigneSVG = LigneSVG + "stroke-width:" + EpaisseurTrait + "px;"
                            LigneSVG = LigneSVG + "stroke-linecap:butt;"
                            LigneSVG = LigneSVG + "stroke-linejoin:miter;"
                            LigneSVG = LigneSVG + "stroke-opacity:1"""

                            FileStreamAI.WriteLine(LigneSVG)

                            LigneSVG = "d="""

                            LigneSVG = LigneSVG + "M " + Str(Math.Round(CarnetX(jj - 1), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj - 1), 4))) + " "
                            LigneSVG = LigneSVG + "L " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "

                            CheminOuvert = True
                        Else
                            CheminOuvert = True
                            ' The path is already open, so only the segment's end point is
                            ' appended; its start is the previous end point.
                            LigneSVG = LigneSVG + "L " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                        End If
                    Else
                        ' A segment with either end outside the region closes the current path,
                        ' and a later segment back inside starts a new one, so one level can yield
                        ' several paths.
                        If CheminOuvert = True Then


                            LigneSVG = LigneSVG + """"

                            FileStreamAI.WriteLine(LigneSVG)

                            ' XPourCalculCarnet is reused as scratch to hold the level value,
                            ' shown in the id rounded to two decimals.
                            XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                            Orientation = Math.Round(XPourCalculCarnet, 2).ToString

                            Orientation = "( " + Orientation + " )"

                            Orientation = "    " + Orientation
                            ' The id number is J_Niveau * jj, so every piece of level 0 gets 0,
                            ' and different levels can share a number: level 2 at jj 6 and level 3
                            ' at jj 4 both give 12.
                            FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

                            CheminOuvert = False

                        End If
                    End If


                Next jj
                ' Closes a path that was still open because the last segment lay inside the
                ' region; jj is iden + 1 at this point.
                If CheminOuvert = True Then 'cas particulier d'un point de sortie de zone en fin de banderole

                    LigneSVG = LigneSVG + """"

                    FileStreamAI.WriteLine(LigneSVG)

                    XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                    Orientation = Math.Round(XPourCalculCarnet, 2).ToString

                    Orientation = "( " + Orientation + " )"

                    Orientation = "    " + Orientation
                    FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

                    CheminOuvert = False

                End If

            End If
            If YaRegionHabillage = False Or Fform1.CheckBox8.Checked = False Then

                ' Unclipped: one path per level, with "M" at index 1 and "L" for each later point.
                For jj = 1 To iden

                    If jj = 1 Then
                        FileStreamAI.WriteLine("<path")
                        LigneSVG = "style=""fill:none;"
                        LigneSVG = LigneSVG + "fill-rule:evenodd;"
                        LigneSVG = LigneSVG + "stroke:" + "#" + CouleurFinaleAI + ";"
                        LigneSVG = LigneSVG + "stroke-width:" + EpaisseurTrait + "px;"
                        LigneSVG = LigneSVG + "stroke-linecap:butt;"
                        LigneSVG = LigneSVG + "stroke-linejoin:miter;"
                        LigneSVG = LigneSVG + "stroke-opacity:1"""

                        FileStreamAI.WriteLine(LigneSVG)

                        LigneSVG = "d="""

                        LigneSVG = LigneSVG + "M " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                    Else
                        LigneSVG = LigneSVG + "L " + Str(Math.Round(CarnetX(jj), 4)) + "," + Str(RetournerCoordYSVG(Math.Round(CarnetY(jj), 4))) + " "
                    End If
                Next jj
                LigneSVG = LigneSVG + """"

                FileStreamAI.WriteLine(LigneSVG)

                XPourCalculCarnet = ListArrayY(J_Niveau).Get(0)

                Orientation = Math.Round(XPourCalculCarnet, 2).ToString

                Orientation = "( " + Orientation + " )"

                Orientation = "    " + Orientation
                ' After the loop jj equals iden + 1, so the id number is J_Niveau * (iden + 1).
                FileStreamAI.WriteLine("id=""" + RechercheResource("T0977") + (J_Niveau * jj).ToString + " " + Orientation + """ />")

            End If
        Next J_Niveau
        ' Disposes the last class pen created in the loop.
        PlumeClasse.Dispose()


        ' Closes the contour layer opened at the start of the sub.
        FileStreamAI.WriteLine("</g>")
    End Sub

End Module
