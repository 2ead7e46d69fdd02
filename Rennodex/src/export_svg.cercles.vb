' Writes proportional-circle maps as SVG with Inkscape layer attributes. An output file is chosen
' (a fixed temporary path when YaInkscape is set, a name asked for through NommerFichierSVG, or
' the name kept for a running macro), opened into the shared FileStreamAI writer, and given its
' prologue and background before any circles are added. C3a_CerclesTracerSVG writes either one
' layer of sized disks or rings, or, when any of four options is ticked, small dots each grouped
' with a positioned place label. C5a_CerclesColoresTracerSVG writes circles coloured by a second
' variable, then the legend that matches that variable's type. Both call C3b_CerclesLegendeSVG
' while the writer is still open, then close the svg element and the stream.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Strings
Imports System.Drawing.Imaging
Partial Module ENREGISTRER_CARTES_SVG
#Region "Cartes Cercles"
    ''' <summary>
    ''' Produces the circle map. In the "Choro+Cercles" case it neither opens a file nor writes a
    ''' prologue, so FileStreamAI must already be open and positioned inside the svg element. In
    ''' every path it writes the closing svg tag and closes the stream itself.
    ''' </summary>
    Sub C3a_CerclesTracerSVG(ByRef FichierCarteEnregistree As String)

        ' The empty "Choro+Cercles" case appends to the document already under way instead of
        ' starting a new file.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else
                ' The file name comes from one of three sources: the fixed Temp.svg under the
                ' documents folder when YaInkscape is set; the name asked for when no macro is
                ' running; or, during a macro, the name stored when that macro was recorded.
                If YaInkscape Then
                    Dim doc As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    FichierCarteEnregistree = doc & "\Rennodex alias\" & "Temp.svg"
                Else
                    If YaMacroEnCours = False Then
                        FichierCarteEnregistree = NommerFichierSVG()
                        ' An empty name returns before any stream is opened or anything is
                        ' written.
                        If FichierCarteEnregistree = "" Then Exit Sub
                        ' The chosen name is kept in FichierCarteMacro so that a later macro run
                        ' writes to the same file without asking again.
                        FichierCarteMacro = FichierCarteEnregistree
                    Else
                        FichierCarteEnregistree = FichierCarteMacro
                    End If
                End If
                ' StreamWriter created from a path overwrites any existing file. The prologue must
                ' come first, because everything after it is written inside the svg element.
                FileStreamAI = New StreamWriter(FichierCarteEnregistree)
                EcrirePrologueSVG()
        End Select

        CarteHabillageSVG() 'Couleur des eaux

        ' When all four checkboxes are clear, the plain circle layer is written and the sub exits
        ' at its end. When any of them is ticked, the dot-and-label branch below runs instead.
        If Fform1.CheckBox27.Checked = False And Fform1.CheckBox28.Checked = False And Fform1.CheckBox29.Checked = False And Fform1.CheckBox34.Checked = False Then
            Dim nomchamp As String = NomVarStatSansType(NumVarSelectCercle)
            'enregistrement du groupe dans GROUPE_DESSIN_CERCLE
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:label=" & Chr(34) & EchapperAttributSVG(nomchamp) & Chr(34))
            FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
            FileStreamAI.WriteLine("id=" & Chr(34) & EchapperAttributSVG(nomchamp) & Chr(34) & ">")
            Dim i As Long = UBound(CarteEnCercles)
            'parcours par ordre décroissant pour éviter d'avoir des valeurs trop petites recouvertes par les plus grosses
            Dim chaine As String = ""
            ' The loop stops at 1, so element 0 of CarteEnCercles is never written to the SVG.
            For i = UBound(CarteEnCercles) To 1 Step -1
                With CarteEnCercles(i)
                    Dim WidthCercle As String
                    ' Filled disks get a thin 0.6px outline. Rings have no fill, so they get a
                    ' 3.0px stroke to stay visible.
                    If .Disque Then WidthCercle = "0.6" Else WidthCercle = "3.0"
                    Dim CouleurSurface As String
                    Dim CouleurCircon As String
                    If .Disque Then
                        CouleurSurface = .CouleurDisquePost
                        CouleurSurface = CouleurHexaSVG(CouleurSurface)
                        CouleurCircon = .CouleurCirconferencePost
                        CouleurCircon = CouleurHexaSVG(CouleurCircon)
                    Else
                        CouleurSurface = "none"
                        CouleurCircon = .CouleurCirconferencePost
                        CouleurCircon = CouleurHexaSVG(CouleurCircon)
                    End If

                    ' Str always uses a period as the decimal separator, whatever the culture, and
                    ' puts a leading space before non-negative numbers. The Y coordinate goes
                    ' through RetournerCoordYSVG, while X is written unchanged.
                    chaine = "<circle cx=" & Chr(34) & Str(.CoordCercleAI.X) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(.CoordCercleAI.Y)) & Chr(34) & " r=" & Chr(34) & Str(.RayonCercleAI) & Chr(34) & " fill=" & Chr(34) & CouleurSurface & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurSurface & ";fill-opacity:1" & Chr(34) & " "

                    Dim ValeurCercle As Double = .ValeurStatCercleSignee 'pas .ValeurStatCercleAbs pour avoir les négatifs
                    Dim info As String = ""
                    ' -1.0E+99 marks a missing value. Such circles get the resource text T0302 in
                    ' their id instead of a number.
                    If ValeurCercle = -1.0E+99 Then
                        info = .IdenCercle & " " & .NomCercle & " " & RechercheResource("T0302")
                    Else
                        ' Example: a value of 12.345678 is rounded to 12.3457, and Str renders it
                        ' as " 12.3457". The id text therefore reads "= " followed by " 12.3457".
                        info = .IdenCercle & " " & .NomCercle & " [" & nomchamp & "= " & Str(Math.Round(ValeurCercle, 4)) & "]"
                    End If

                    info = "    " & info

                    ' Prefixing the loop index i makes each id in this loop distinct, even when
                    ' two circles share the same identifier and name.
                    FileStreamAI.WriteLine(chaine & "id=" & Chr(34) & "n°" & i.ToString() & " " & EchapperAttributSVG(info) & Chr(34) & " />")
                End With
            Next

            FileStreamAI.WriteLine("</g>") 'fin calque texte

            '############### Ecrire la legende de la carte de cercles
            C3b_CerclesLegendeSVG()

            ' The svg element and the stream are closed here, and Exit Sub keeps the label branch
            ' below from writing a second layer into the closed writer.
            FileStreamAI.WriteLine("</svg>")
            FileStreamAI.Close()
            Exit Sub
        End If

        'on enregistre les cercles et les noms de localisations avec les cercles 
        'cette méthode marche partout mais fournit parfois des cercles seuls sans identifiant
        'en particulier lorsqu'on modifie la carte avec filtrer, rejeter
        Dim nomchamp2 As String = NomVarStatSansType(NumVarSelectCercle)
        'enregistrement du groupe dans GROUPE_DESSIN_CERCLE
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:label=" & Chr(34) & EchapperAttributSVG(nomchamp2) & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & EchapperAttributSVG(nomchamp2) & Chr(34) & ">")

        ' Maps the label size setting to a smaller point size used only for measuring text: 6→2,
        ' 8→4, 10→6, 12→8. Any other SizeNom keeps 2.
        Dim taillepolice As Long = 2
        Select Case SizeNom
            Case 6 : taillepolice = 2
            Case 8 : taillepolice = 4
            Case 10 : taillepolice = 6
            Case 12 : taillepolice = 8
        End Select
        ' This font is used only to measure label widths, and it is disposed after the loop.
        Dim policenom As New Font("Arial Narrow", taillepolice, FontStyle.Regular, GraphicsUnit.Point)

        Dim NomRep As String, NomPos As String, PointX As Double, PointY As Double
        ' nombre, the circle count, is also used below as the upper bound when scanning
        ' LocIdentifiant.
        Dim nombre As Long = UBound(CarteEnCercles)
        For i As Long = UBound(CarteEnCercles) To 1 Step -1
            With CarteEnCercles(i)
                ' Only circles whose absolute value reaches exp(TrackBar1.Value/1000) are written.
                ' Example: a track bar at 0 gives a threshold of 1, and at 2303 it gives about 10.
                If Not (.ValeurStatCercleAbs >= Math.Exp(Fform1.TrackBar1.Value / 1000)) Then Continue For
                NomRep = .IdenCercle

                'enregistrement du groupe limité au cercle
                FileStreamAI.WriteLine("<g" & " id=" & Chr(34) & EchapperAttributSVG(.IdenCercle) & Chr(34) & ">")
                'enregistrement du cercle 
                Dim WidthCercle = "0.5"
                Dim CouleurCircon As String = .CouleurCirconferencePost
                CouleurCircon = CouleurHexaSVG(CouleurCircon)

                ' Each circle becomes a dot with a fixed 0.5 radius, whatever its value. Its fill
                ' and stroke both use the circumference colour.
                Dim chaine As String = "<circle cx=" & Chr(34) & Str(.CoordCercleAI.X) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(.CoordCercleAI.Y)) & Chr(34) & " r=" & Chr(34) & Str(0.5) & Chr(34) & " fill=" & Chr(34) & CouleurCircon & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurCircon & ";fill-opacity:1" & Chr(34) & " "

                Dim info As String = .IdenCercle & " " & .NomCercle
                FileStreamAI.WriteLine(chaine & "id=" & Chr(34) & EchapperAttributSVG(info) & Chr(34) & " />")

                'enregistrement du nom de localisation proche du cercle
                'cet enregistrement est limté au groupe cercle
                NomRep = TousLesNoms(i)
                PointX = .CoordCercleAI.X + 2
                PointY = .CoordCercleAI.Y - 2
                NomPos = ""
                Dim k As Long
                ' Scans LocIdentifiant from index 1 up to the circle count to find the label
                ' position stored for this identifier.
                For k = 1 To nombre 'recherche correspondance entre nom localisation et nom symbole
                    ' The identifier must equal IdenLoc exactly, and the first match wins.
                    If LocIdentifiant(k).IdenLoc = .IdenCercle Then
                        NomPos = LocIdentifiant(k).IdenPos
                        Exit For
                    End If
                Next

                ' Circles with no stored position place their label above the dot.
                If NomPos = "" Then NomPos = "dessus"
                ' The measured width is reduced by 10 percent. It is used to right-align "gauche"
                ' labels and to centre "dessus" and "dessous" labels on the dot.
                Dim TailleTexte As Double = AffichageCarte.MeasureString(NomRep, policenom).Width
                TailleTexte *= 0.9

                ' Offsets grow with the label size. A SizeNom other than 6, 8, 10 or 12 writes no
                ' label, but the circle's group is still opened and closed.
                Select Case SizeNom
                    Case 6 '1
                        Select Case NomPos
                            Case "droite"
                                Dim X1 As Double = .CoordCercleAI.X + 0.7
                                PointY = .CoordCercleAI.Y - 0.7
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "gauche"
                                Dim X1 As Double = .CoordCercleAI.X - TailleTexte
                                PointY = .CoordCercleAI.Y - 0.7
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessous"
                                ' Centred placement: the label starts half its width left of the
                                ' circle's X, nudged right by a small per-size constant.
                                Dim X1 As Double = .CoordCercleAI.X + 0.3 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y - 2.4
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessus"
                                Dim X1 As Double = .CoordCercleAI.X + 0.3 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y + 0.9
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                        End Select
                    Case 8 '2
                        Select Case NomPos
                            Case "droite"
                                Dim X1 As Double = .CoordCercleAI.X + 0.7
                                PointY = .CoordCercleAI.Y - 1.4
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "gauche"
                                ' Example: X = 100 and a measured width of 20, scaled to 18, give
                                ' X1 = 100 − 18 + 1.0 = 83. The label's baseline sits 1.4 below
                                ' the centre before the Y flip.
                                Dim X1 As Double = .CoordCercleAI.X - TailleTexte + 1.0
                                PointY = .CoordCercleAI.Y - 1.4
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessous"
                                Dim X1 As Double = .CoordCercleAI.X + 1.0 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y - 3.8
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessus"
                                Dim X1 As Double = .CoordCercleAI.X + 1.0 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y + 1.0
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                        End Select
                    Case 10 '3 
                        Select Case NomPos
                            Case "droite"
                                Dim X1 As Double = .CoordCercleAI.X + 0.7
                                PointY = .CoordCercleAI.Y - 1.9
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "gauche"
                                Dim X1 As Double = .CoordCercleAI.X - TailleTexte + 1.8
                                PointY = .CoordCercleAI.Y - 1.9
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessous"
                                Dim X1 As Double = .CoordCercleAI.X + 1.2 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y - 5.5
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessus"
                                Dim X1 As Double = .CoordCercleAI.X + 1.2 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y + 1.3
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                        End Select
                    Case 12 '4
                        Select Case NomPos
                            Case "droite"
                                Dim X1 As Double = .CoordCercleAI.X + 0.7
                                PointY = .CoordCercleAI.Y - 1.9
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "gauche"
                                Dim X1 As Double = .CoordCercleAI.X - TailleTexte + 2.5
                                PointY = .CoordCercleAI.Y - 1.9
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessous"
                                Dim X1 As Double = .CoordCercleAI.X + 2.5 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y - 7.0
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                            Case "dessus"
                                Dim X1 As Double = .CoordCercleAI.X + 2.5 - TailleTexte / 2
                                PointY = .CoordCercleAI.Y + 2.0
                                EcrireIdentifiantSVG(X1, RetournerCoordYSVG(PointY), NomRep, FileStreamAI, taillepolice)
                        End Select
                End Select
                ' Closes the per-circle group opened before the dot, so each dot and its label
                ' stay together as one unit.
                FileStreamAI.WriteLine("</g>") 'fin du groupe limité au cercle
            End With
        Next
        policenom.Dispose()
        ' This tag closes the layer named after the variable, which holds all the per-circle
        ' groups.
        FileStreamAI.WriteLine("</g>") 'fin groupe NomVarStat

        FileStreamAI.WriteLine("</svg>")
        FileStreamAI.Close()
    End Sub
    ''' <summary>
    ''' Writes the circle legend as its own layer, placed right of all layers. It shows up to six
    ''' reference circles with their values and names, read from LegendeCarteCercle(0) to (5).
    ''' FileStreamAI must be open.
    ''' </summary>
    Private Sub C3b_CerclesLegendeSVG()
        ' ########## ENREGISTRER LA LEGENDE #############

        Dim TitreVariable As String = CStr(Fform1.ListBox4.SelectedItem)
        Dim titre As String = RechercheResource("T0303") & Chr(32) & TitreVariable
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:label=" & Chr(34) & EchapperAttributSVG(titre) & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & EchapperAttributSVG(titre) & Chr(34) & ">")
        Dim YmaxLegende As Double

        ' For combined maps the legend starts below the previous legend at LegendeLastYPost.
        ' Otherwise it starts at the top of all layers, and the identity text is written first.
        Select Case TypeCarteEnCours

            Case "Choro+Cercles", "CerclesColores"
                YmaxLegende = LegendeLastYPost

            Case Else
                YmaxLegende = Math.Round(YmaxTousCalques, 4)
                'Marge
                IdentiteEcrireTexteSVG(FileStreamAI)
        End Select

        ' The legend starts 20 units right of the widest layer. Its Y moves downward from the
        ' chosen start as each row is written.
        Dim XmaxLegende As Double = Math.Round(XmaxTousCalques + 20.0, 4)
        YmaxLegende -= 30.0
        EcrireTexteSVG(XmaxLegende, RetournerCoordYSVG(YmaxLegende), TitreVariable, FileStreamAI, 10)

        Dim XPosToutPetitCerc As Double = LegendeCarteCercle(0).RayonCercleAI
        ' When Negatif_Positif_Cercles is 2, the first row's reference radius is taken from
        ' element 5 instead of element 0.
        If Negatif_Positif_Cercles = 2 Then XPosToutPetitCerc = LegendeCarteCercle(5).RayonCercleAI
        ' The reference radius sets the first row's drop, where the circle centre sits (one radius
        ' right of the left edge) and the value column (a further 1.3 radii right).
        YmaxLegende -= (XPosToutPetitCerc * 1.2)
        Dim XPosCercle As Double = XmaxLegende + XPosToutPetitCerc
        Dim XPosValeurTexte As Double = XPosCercle + XPosToutPetitCerc * 1.3
        Dim ListeControles As Object = Fform1.Panel7.Controls
        ' Each of the six rows is tied to a control in Panel7. Row k uses the control at position
        ' 3k, so rows are taken to be three controls apart.
        For k As Long = 0 To 5
            Dim i As Long = -1
            For Each bidon In ListeControles
                i += 1
                ' i / 3 is floating division, so the test holds only when i is exactly 3k.
                ' Example: row 2 matches the control at index 6. If there are fewer controls, no
                ' match is found and the row is drawn.
                If k = i / 3 Then
                    ' checked is read late-bound, which Option Strict Off allows. An unchecked row
                    ' jumps to suivant, skipping both its drawing and the Y step, so the next row
                    ' takes its place.
                    If bidon.checked = False Then GoTo suivant
                    Exit For
                End If
            Next
            With LegendeCarteCercle(k)
                Dim CouleurSurface As String
                Dim CouleurCircon As String
                Dim NomLoc As String = .NomCercle

                If .Disque Then
                    CouleurSurface = .CouleurDisquePost
                    CouleurSurface = CouleurHexaSVG(CouleurSurface)
                    CouleurCircon = .CouleurCirconferencePost
                    CouleurCircon = CouleurHexaSVG(CouleurCircon)
                    Dim WidthCercle = "0.6"
                    Dim chaine As String = "<circle cx=" & Chr(34) & Str(XPosCercle) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(YmaxLegende)) & Chr(34) & " r=" & Chr(34) & Str(.RayonCercleAI) & Chr(34) & " fill=" & Chr(34) & CouleurSurface & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurSurface & ";fill-opacity:1" & Chr(34) & " "
                    ' The legend id combines the row name, the variable title and the signed
                    ' value, formatted by Str.
                    Dim info As String = NomLoc & " " & "[" & TitreVariable & "=" & Str(LegendeCarteCercle(k).ValeurStatCercleSignee) & "]"

                    FileStreamAI.WriteLine(chaine & "id=" & Chr(34) & EchapperAttributSVG(info) & Chr(34) & " />")

                Else
                    ' In the legend, rings get a white fill so the text behind them does not show
                    ' through. On the map, rings are left unfilled.
                    CouleurSurface = "FFFFFF"
                    CouleurCircon = .CouleurCirconferencePost
                    CouleurCircon = CouleurHexaSVG(CouleurCircon)

                    Dim WidthCercle = "3.0"
                    Dim chaine As String = "<circle cx=" & Chr(34) & Str(XPosCercle) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(YmaxLegende)) & Chr(34) & " r=" & Chr(34) & Str(.RayonCercleAI) & Chr(34) & " fill=" & Chr(34) & CouleurSurface & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurSurface & ";fill-opacity:1" & Chr(34) & " "
                    Dim info As String = NomLoc & " " & "[" & TitreVariable & "=" & Str(LegendeCarteCercle(k).ValeurStatCercleSignee) & "]"
                    FileStreamAI.WriteLine(chaine & "id=" & Chr(34) & EchapperAttributSVG(info) & Chr(34) & " />")
                End If
                Dim TexteValeurCercle As String = Str(LegendeCarteCercle(k).ValeurStatCercleSignee)
                ' The value text and the row name share a baseline 0.2 reference radii below the
                ' circle centre. The name sits 40 units right of the value.
                EcrireTexteSVG(XPosValeurTexte, RetournerCoordYSVG(YmaxLegende - XPosToutPetitCerc * 0.2), TexteValeurCercle, FileStreamAI, 10)
                EcrireTexteSVG(XPosValeurTexte + 40.0, RetournerCoordYSVG(YmaxLegende - XPosToutPetitCerc * 0.2), NomLoc, FileStreamAI, 10)
                ' Moves down by 1.2 times this row's radius plus the next row's radius, leaving
                ' room between neighbouring circles. Example: radii 5 and 8 move Y down by 6 + 8 =
                ' 14. After the last row there is no step.
                If k < 5 Then YmaxLegende = YmaxLegende - LegendeCarteCercle(CInt(k)).RayonCercleAI * 1.2 - LegendeCarteCercle(k + 1).RayonCercleAI
            End With
suivant:
        Next

        FileStreamAI.WriteLine("</g>") 'fin calque legende
    End Sub
#End Region

#Region "Cartes cercles couleur"
    ''' <summary>
    ''' Writes a map whose circle size comes from one variable and whose colour comes from another.
    ''' It always opens its own file, even in combined modes. Afterwards it writes the colour legend
    ''' and then the circle legend, before closing the stream.
    ''' </summary>
    Sub C5a_CerclesColoresTracerSVG(ByRef FichierCarteEnregistree As String)

        'dessin cercles
        If YaInkscape Then
            Dim doc As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = doc & "\Rennodex alias\" & "Temp.svg"
        Else
            If YaMacroEnCours = False Then
                FichierCarteEnregistree = NommerFichierSVG()
                If FichierCarteEnregistree = "" Then Exit Sub
                FichierCarteMacro = FichierCarteEnregistree
            Else
                FichierCarteEnregistree = FichierCarteMacro
            End If

        End If
        ' The same name choice as C3a applies. An empty name returns before the stream is created.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        EcrirePrologueSVG()

        CarteHabillageSVG() 'Couleur des eaux

        Dim nomchamp As String = NomVarStatSansType(NumVarSelectCercle)
        Dim nomchampCouleur As String = NomVarStatSansType(NumVarSelectCouleur)

        'enregistrement du nom de calque
        Dim nomchampTotal As String = nomchamp & " + " & nomchampCouleur

        'enregistrement du groupe dans GROUPE_DESSIN_CERCLE
        FileStreamAI.WriteLine("<g")
        ' The layer label joins the size variable and the colour variable with " + ".
        FileStreamAI.WriteLine("inkscape:label=" & Chr(34) & EchapperAttributSVG(nomchampTotal) & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & EchapperAttributSVG(nomchampTotal) & Chr(34) & ">")
        Dim i As Long = UBound(CarteEnCercles)
        Dim Manquant As String = RechercheResource("T0283")
        'parcours par ordre décroissant pour éviter d'avoir des valeurs trop petites recouvertes par les plus grosses
        Dim chaine As String = ""
        For i = UBound(CarteEnCercles) To 1 Step -1
            With CarteEnCercles(i)
                ' For a nominal colour variable, circles whose category IsFiltrer rejects are left
                ' out. Ratio variables are never filtered here.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    If IsFiltrer(.ValeurStatCouleur) = False Then Continue For
                End If
                Dim WidthCercle As String
                If .Disque Then WidthCercle = "0.6" Else WidthCercle = "3.0"
                Dim CouleurSurface As String
                Dim CouleurCircon As String
                If .Disque Then
                    ' Disk fill comes from CouleurSurfaceCerclePost, while C3a uses
                    ' CouleurDisquePost. The outline colour is handled the same way in both.
                    CouleurSurface = .CouleurSurfaceCerclePost
                    CouleurSurface = CouleurHexaSVG(CouleurSurface)
                    CouleurCircon = .CouleurCirconferencePost
                    CouleurCircon = CouleurHexaSVG(CouleurCircon)
                Else
                    CouleurSurface = "none"
                    CouleurCircon = .CouleurCirconferencePost
                    CouleurCircon = CouleurHexaSVG(CouleurCircon)
                End If
                ' In multiple display the circle is drawn 3.5 times larger. Example: a radius of 4
                ' is written as 14. The legend radii are not scaled.
                Select Case YaAffichageMultiple
                    Case False
                        chaine = "<circle cx=" & Chr(34) & Str(.CoordCercleAI.X) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(.CoordCercleAI.Y)) & Chr(34) & " r=" & Chr(34) & Str(.RayonCercleAI) & Chr(34) & " fill=" & Chr(34) & CouleurSurface & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurSurface & ";fill-opacity:1" & Chr(34) & " "
                    Case True
                        chaine = "<circle cx=" & Chr(34) & Str(.CoordCercleAI.X) & Chr(34) & " cy=" & Chr(34) & Str(RetournerCoordYSVG(.CoordCercleAI.Y)) & Chr(34) & " r=" & Chr(34) & Str(.RayonCercleAI * 3.5) & Chr(34) & " fill=" & Chr(34) & CouleurSurface & Chr(34) & " stroke=" & Chr(34) & CouleurCircon & Chr(34) & " stroke-width=" & Chr(34) & WidthCercle & "px" & Chr(34) & " style=" & Chr(34) & "stroke:#" & CouleurCircon & ";stroke-opacity:1;fill:#" & CouleurSurface & ";fill-opacity:1" & Chr(34) & " "
                End Select

                'enregistrement des attributs .id
                Dim ValeurCercle As Double = .ValeurStatCercleSignee
                Dim info As String = ""
                ' A missing size value, marked by -1.0E+99, shows the resource text T0283 instead
                ' of a number.
                If ValeurCercle = -1.0E+99 Then
                    info = .IdenCercle & " " & .NomCercle & " [" & nomchamp & "= " & Manquant & "]"
                Else
                    info = .IdenCercle & " " & .NomCercle & " [" & nomchamp & "= " & Str(Math.Round(ValeurCercle, 4)) & "]"
                End If

                'ajout couleur
                Dim ValeurCouleur As String = .ValeurStatCouleur
                ValeurCouleur = ValeurCouleur

                ' A colour value equal to StringManquant also shows the missing text. The colour
                ' value is written exactly as stored, not rounded.
                If ValeurCouleur = StringManquant Then
                    info = info & "  [" & nomchampCouleur & "= " & Manquant & "]"
                Else
                    info = info & " [" & nomchampCouleur & "= " & ValeurCouleur & "]"
                End If

                info = "    " & info
                FileStreamAI.WriteLine(chaine & "id=" & Chr(34) & "n°" & i.ToString() & " " & EchapperAttributSVG(info) & Chr(34) & " />")
            End With
        Next
        FileStreamAI.WriteLine("</g>") 'end groupe *

        ' The colour legend depends on the colour variable's type. TypeRapport gets the ratio
        ' legend and histogram, and any other type gets the nominal legend and bar diagram.
        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
            'En Bas: Ecrire la legende de la carte choroplethe rapports
            C1b_ChoroRapportLegendeSVG()

            'A droite: Ecrire la legende de la carte histogrammes
            C1d_ChoroRapportHistogrammeSVG()
        Else  '"Nominale") Then
            C2b_ChoroNominaleLegendeSVG()

            'A droite: Ecrire la legende de la carte batons
            C2d_ChoroNominaleDiagramBatonsSVG()
        End If

        'En Haut de la carte: Ecrire la legende de la carte des cercles
        C3b_CerclesLegendeSVG()

        'fermer svg
        FileStreamAI.WriteLine("</svg>")
        ' Closing the stream flushes the buffered text to the file. No more writes may go to
        ' FileStreamAI until it is reopened.
        FileStreamAI.Close()
    End Sub

#End Region

    ''' <summary>
    ''' SecurityElement.Escape replaces the characters &lt;, &gt;, &amp;, " and ' with XML entities,
    ''' so names and values placed in quoted attributes cannot end the attribute early.
    ''' </summary>
    Private Function EchapperAttributSVG(ByVal texte As String) As String
        Return System.Security.SecurityElement.Escape(texte)
    End Function
End Module
