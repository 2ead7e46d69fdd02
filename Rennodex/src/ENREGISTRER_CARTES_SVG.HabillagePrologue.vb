' Writes the pieces of an SVG map file to the shared writer FileStreamAI. It emits a fixed
' document header, then one layer group per layer listed in the form's Panel4, with each object of
' that layer as a path. Helpers turn a space-separated colour string into six hex digits, mirror Y
' coordinates and ask the user for a target file name. EcrirePrologueSVG has to run first because
' it opens the svg root element without closing it, and CarteHabillageSVG then appends its groups
' inside it. The layer loop reads the map type in TypeCarteEnCours, the layer table FondAI and
' several form checkboxes, and passes colours through CouleurHexaSVG and every Y through
' RetournerCoordYSVG.
Partial Module ENREGISTRER_CARTES_SVG

    ''' <summary>
    ''' Each control in Panel4 stands for one layer through its Text. CalquePoly counts the
    ''' control's position and is compared with NumCalquePolyMax to spot the last one. Unticked
    ''' controls are skipped, except the surface layer of circle maps, which is always written.
    ''' </summary>
    Public Sub CarteHabillageSVG()

        Dim NumCalqueCarreaux As Long = 0, CalquePoly As Integer
        Dim Codage As String, Ligne As String, NomCalquePoly As String, NomCalqueLit As String, FichierPoly As String
        Dim MinX1 As String, MinY1 As String, MaxX1 As String, MaxY1 As String
        Dim Epaisseur As String
        Dim CouleurL As String, CouleurF As String
        Dim NumObjet As Long, NumCalque As Integer
        Dim I As Long
        Dim X As Object
        Dim EpaisseurTraitCarreaux As String

        '*********************************************
        Select Case TypeCarteEnCours
            ' For circle maps the surface layer index is kept only when a surface layer exists and
            ' CheckBox3 is ticked. Without a surface layer the box is cleared on the form itself,
            ' so the stroke width and fill choices below see it unticked.
            Case "Cercles", "CerclesColores", "CerclesMultiples"
                If CalqueCarteSurface > 0 Then
                    If Fform1.CheckBox3.Checked Then
                        NumCalqueCarreaux = CalqueCarteSurface
                    End If
                Else
                    Fform1.CheckBox3.Checked = False
                End If

        End Select
        EpaisseurTraitCarreaux = ""

        For Each X In Fform1.Panel4.Controls
            CalquePoly += 1
            Codage = ""
            Select Case TypeCarteEnCours
                Case "Cercles", "CerclesColores", "Lignes", "LignesColorees", "CerclesMultiples"
                    If NumCalqueCarreaux > 0 Then
                        NomCalquePoly = FondAI(NumCalqueCarreaux).NomCalqueAI
                        NomCalqueLit = CType(X.Text, String)
                        ' The surface layer's control jumps straight to pt2 with a thin 0.2
                        ' stroke, bypassing the unticked skip below. It is therefore written even
                        ' when unticked, then in grey.
                        If NomCalquePoly = NomCalqueLit Then
                            If X.checkstate = CheckState.Unchecked Then
                                CouleurF = CouleurContoursGdiToAI(Color.Gray)
                            Else
                                CouleurF = CouleurContoursGdiToAI(X.backcolor)
                            End If
                            EpaisseurTraitCarreaux = "0.2"
                            GoTo pt2
                        End If
                    End If
            End Select

            ' Other layers get a 0.6 stroke when CheckBox3 is ticked and 0.2 otherwise. Their
            ' colour comes from the control's back colour, and unticked layers stop here.
            If Fform1.CheckBox3.Checked Then
                EpaisseurTraitCarreaux = "0.6"
            Else
                EpaisseurTraitCarreaux = "0.2"
            End If
            CouleurF = CouleurContoursGdiToAI(X.backcolor)
            If X.checkstate = CheckState.Unchecked Then Continue For


pt2:
            NomCalquePoly = CType(X.Text, String)
            'recupere num calque du Poly
            For I = 1 To NumCalquesAI
                ' The whole table is searched without stopping, so if two layers share the name
                ' the higher index wins; a name with no match leaves NumCalque unchanged.
                If FondAI(I).NomCalqueAI = NomCalquePoly Then NumCalque = I
            Next

            ' The name counts as ending in ".s" (any case) only when the first ".S" in the
            ' upper-cased name sits at the second-to-last position, e.g. "Zones.s" has length 7
            ' and ".S" at 6. Such layers get closed outlines: "b" filled with the background
            ' colour, "s" unfilled. Any other name gets "S", an open polyline.
            If InStr(1, UCase(NomCalquePoly), ".S") = Len(NomCalquePoly) - 1 Then
                Select Case TypeCarteEnCours

                    Case "Cercles", "CerclesColores", "Lignes", "LignesColorees", "CerclesMultiples"
                        If NomCalqueHabillageCarteCercle = NomCalquePoly Then
                            Codage = "b"
                        Else
                            ' With no habillage layer named, the layer in the last panel position
                            ' is filled unless CheckBox3 is ticked; in that case Codage stays
                            ' empty and becomes "s" just below.
                            If NomCalqueHabillageCarteCercle = "" Then
                                If NumCalquePolyMax = CalquePoly Then
                                    If Fform1.CheckBox3.Checked = False Then Codage = "b"
                                Else
                                    Codage = "s"
                                End If
                            Else
                                Codage = "s"
                            End If
                        End If
                    Case Else
                        Codage = "s"
                End Select
            Else
                Codage = "S"

            End If

            If Codage = "" Then Codage = "s"

            ' Each layer becomes one group whose label and id are both the layer name, marked with
            ' groupmode layer.
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & NomCalquePoly & Chr(34))
            FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
            FileStreamAI.WriteLine("id=" & Chr(34) & NomCalquePoly & Chr(34) & ">")

            ' The stroke colour CouleurL is taken from the colour chosen above before CouleurF is
            ' reused for the fill, which is always the background colour CouleurHabillageFond.
            CouleurL = CouleurHexaSVG(CouleurF)
            CouleurF = CouleurHexaSVG(CouleurHabillageFond)

            ' For Lissages maps with RadioButton6 ticked and CheckBox39 unticked, every layer is
            ' forced to "b". Names that would otherwise give open "S" polylines are then closed
            ' and filled too.
            If TypeCarteEnCours = "Lissages" Then
                If Fform1.RadioButton6.Checked Then
                    If Fform1.CheckBox39.Checked Then
                    Else
                        CouleurF = CouleurHexaSVG(CouleurHabillageFond)
                        Codage = "b"
                    End If
                End If
            End If

            'pour tous les objets
            For NumObjet = 1 To FondAI(NumCalque).NumUnitesCalqueAI
                ' NumCoordAI gives the point count, and the points of CoordAI are read from index
                ' 1.
                Dim ObjetAI As DataAI = FondAI(NumCalque).DataCalque(NumObjet)
                Dim NumCoord As Long = ObjetAI.NumCoordAI

                'ecriture des coordonnees
                FileStreamAI.WriteLine("<path")
                ' Both "s" and "S" leave the interior empty; only "b" fills with the background
                ' colour.
                If Codage = "s" Or Codage = "S" Then
                    Ligne = "style=" & Chr(34) & "fill:none;"
                Else
                    Ligne = "style=" & Chr(34) & "fill:#" & CouleurF & ";"
                End If
                Ligne = Ligne & "fill-rule:evenodd;"
                Ligne = Ligne & "stroke:#" & CouleurL & ";"
                Ligne = Ligne & "stroke-width:" & EpaisseurTraitCarreaux & "px;"
                Ligne = Ligne & "stroke-linecap:butt;"
                Ligne = Ligne & "stroke-linejoin:miter;"
                Ligne = Ligne & "stroke-opacity:1" & Chr(34)

                FileStreamAI.WriteLine(Ligne)

                ' Str writes decimals with a period whatever the locale and puts a space before
                ' non-negative numbers, which path data tolerates. Each X and Y is rounded to four
                ' decimals, and Y is rounded before it is mirrored.
                Ligne = "d=" & Chr(34)
                Ligne = Ligne & "M " & Str(Math.Round(ObjetAI.CoordAI(1).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(ObjetAI.CoordAI(1).Y, 4))) & " "
                For I = 2 To NumCoord
                    Ligne = Ligne & "L " & Str(Math.Round(ObjetAI.CoordAI(I).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(ObjetAI.CoordAI(I).Y, 4))) & " "
                Next
                ' Closed codes repeat the first point and add z. For example, points (1,1), (3,1),
                ' (3,2) give "M 1,y L 3,y L 3,y L 1,y z", with each Y mirrored. "S" stops after
                ' the last point.
                If Codage <> "S" Then
                    Ligne = Ligne & "L " & Str(Math.Round(ObjetAI.CoordAI(1).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(ObjetAI.CoordAI(1).Y, 4))) & " "
                    Ligne = Ligne & "z "
                End If
                Ligne = Ligne & Chr(34)
                FileStreamAI.WriteLine(Ligne)

                ' The object's Iden becomes the path id and closes the path element.
                FileStreamAI.WriteLine("id=" & Chr(34) & ObjetAI.Iden & Chr(34) & " />")
            Next

            FileStreamAI.WriteLine("</g>")
        Next

    End Sub

    Public Sub EcrirePrologueSVG()


        ' Writes the XML declaration, then opens the root svg element with its namespaces and a
        ' fixed page size in millimetres. Gradient definitions, viewer settings and metadata
        ' follow. The root element is left open, so the layer groups and a closing </svg> must
        ' follow on the same writer.
        FileStreamAI.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
        FileStreamAI.WriteLine("<!-- Created with Inkscape (http://www.inkscape.org/) -->")
        FileStreamAI.WriteLine("<svg")
        FileStreamAI.WriteLine("xmlns:dc=" & Chr(34) & "http://purl.org/dc/elements/1.1/" & Chr(34))
        FileStreamAI.WriteLine("xmlns:cc=" & Chr(34) & "http://web.resource.org/cc/" & Chr(34))
        FileStreamAI.WriteLine("xmlns:rdf=" & Chr(34) & "http://www.w3.org/1999/02/22-rdf-syntax-ns#" & Chr(34))
        FileStreamAI.WriteLine("xmlns:SVG=" & Chr(34) & "http://www.w3.org/2000/svg" & Chr(34))
        FileStreamAI.WriteLine("xmlns=" & Chr(34) & "http://www.w3.org/2000/svg" & Chr(34))
        FileStreamAI.WriteLine("xmlns:xlink=" & Chr(34) & "http://www.w3.org/1999/xlink" & Chr(34))
        FileStreamAI.WriteLine("xmlns:sodipodi=" & Chr(34) & "http://sodipodi.sourceforge.net/DTD/sodipodi-0.dtd" & Chr(34))
        FileStreamAI.WriteLine("xmlns:inkscape=" & Chr(34) & "http://www.inkscape.org/namespaces/inkscape" & Chr(34))
        FileStreamAI.WriteLine("width=" & Chr(34) & "210mm" & Chr(34))
        FileStreamAI.WriteLine("height=" & Chr(34) & "297mm" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "svg2" & Chr(34))
        FileStreamAI.WriteLine("sodipodi:Version=" & Chr(34) & "0.32" & Chr(34))
        FileStreamAI.WriteLine("inkscape:Version=" & Chr(34) & "0.45.1" & Chr(34))
        FileStreamAI.WriteLine("sodipodi:docbase=" & Chr(34) & "D:\Users\jean dupont\Desktop" & Chr(34))
        FileStreamAI.WriteLine("sodipodi:docname=" & Chr(34) & "dessin.svg" & Chr(34))
        FileStreamAI.WriteLine("inkscape:output_extension=" & Chr(34) & "org.inkscape.output.svg.inkscape" & Chr(34) & ">")
        FileStreamAI.WriteLine("<defs")
        FileStreamAI.WriteLine("id=" & Chr(34) & "defs4" & Chr(34) & ">")
        FileStreamAI.WriteLine("<linearGradient")
        FileStreamAI.WriteLine("inkscape:collect=" & Chr(34) & "always" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "linearGradient2172" & Chr(34) & ">")
        FileStreamAI.WriteLine("<stop")
        FileStreamAI.WriteLine("style=" & Chr(34) & "stop-color:#000000;stop-opacity:1;" & Chr(34))
        FileStreamAI.WriteLine("offset = " & Chr(34) & "0" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "stop2174" & Chr(34) & " />")
        FileStreamAI.WriteLine("<stop")
        FileStreamAI.WriteLine("style =" & Chr(34) & "stop-color:#000000;stop-opacity:0;" & Chr(34))
        FileStreamAI.WriteLine("offset=" & Chr(34) & "1" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "stop2176" & Chr(34) & " />")
        FileStreamAI.WriteLine("</linearGradient>")
        FileStreamAI.WriteLine("<linearGradient")
        FileStreamAI.WriteLine("inkscape:collect=" & Chr(34) & "always" & Chr(34))
        FileStreamAI.WriteLine("xlink:href=" & Chr(34) & "#linearGradient2172" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "linearGradient2178" & Chr(34))
        FileStreamAI.WriteLine("x1=" & Chr(34) & "344" & Chr(34))
        FileStreamAI.WriteLine("y1=" & Chr(34) & "260.36218" & Chr(34))
        FileStreamAI.WriteLine("x2 = " & Chr(34) & "562" & Chr(34))
        FileStreamAI.WriteLine("y2=" & Chr(34) & "392.36218" & Chr(34))
        FileStreamAI.WriteLine("gradientUnits=" & Chr(34) & "userSpaceOnUse" & Chr(34) & " />")
        FileStreamAI.WriteLine("</defs>")
        FileStreamAI.WriteLine("<sodipodi:namedview")
        FileStreamAI.WriteLine("id =" & Chr(34) & "base" & Chr(34))
        FileStreamAI.WriteLine("pagecolor=" & Chr(34) & "#ffffff" & Chr(34))
        FileStreamAI.WriteLine("bordercolor=" & Chr(34) & "#666666" & Chr(34))
        FileStreamAI.WriteLine("borderopacity=" & Chr(34) & "1.0" & Chr(34))
        FileStreamAI.WriteLine("inkscape:pageopacity=" & Chr(34) & "0.0" & Chr(34))
        FileStreamAI.WriteLine("inkscape:pageshadow=" & Chr(34) & "2" & Chr(34))
        FileStreamAI.WriteLine("inkscape:zoom=" & Chr(34) & "1" & Chr(34))
        FileStreamAI.WriteLine("inkscape:cx=" & Chr(34) & "375" & Chr(34))
        FileStreamAI.WriteLine("inkscape:cy=" & Chr(34) & "520" & Chr(34))
        FileStreamAI.WriteLine("inkscape:document-units=" & Chr(34) & "px" & Chr(34))
        FileStreamAI.WriteLine("inkscape:current-layer=" & Chr(34) & "layer1" & Chr(34))
        FileStreamAI.WriteLine("inkscape:window-width=" & Chr(34) & "1280" & Chr(34))
        FileStreamAI.WriteLine("inkscape:window-height=" & Chr(34) & "974" & Chr(34))
        FileStreamAI.WriteLine("inkscape:window-x=" & Chr(34) & "-8" & Chr(34))
        FileStreamAI.WriteLine("inkscape:window-y=" & Chr(34) & "-8" & Chr(34) & " />")
        FileStreamAI.WriteLine("<metadata")
        FileStreamAI.WriteLine("id=" & Chr(34) & "metadata7" & Chr(34) & ">")
        FileStreamAI.WriteLine("<rdf:RDF>")
        FileStreamAI.WriteLine("<cc:Work")
        FileStreamAI.WriteLine("rdf:about=" & Chr(34) & "Rennodex" & Chr(34) & ">")
        FileStreamAI.WriteLine("<dc:format>image/svg+xml</dc:format>")
        FileStreamAI.WriteLine("<dc:type")
        FileStreamAI.WriteLine("rdf:resource=" & Chr(34) & "http://purl.org/dc/dcmitype/StillImage" & Chr(34) & " />")
        FileStreamAI.WriteLine("</cc:Work>")
        FileStreamAI.WriteLine("</rdf:RDF>")
        FileStreamAI.WriteLine("</metadata>")
    End Sub

    ''' <summary>
    ''' Reads the first three space-separated numbers as red, green and blue in 0..1, scales each by
    ''' 255, clamps it to 0..255 and writes it as two uppercase hex digits. For example, "1 0.2 0 1"
    ''' gives FF, 33 (255 × 0.2 = 51) and 00, so "FF3300", and the fourth value is ignored. A
    ''' component is read only when a space follows it, so a blue value with no trailing space
    ''' becomes 00.
    ''' </summary>
    Public Function CouleurHexaSVG(Couleur As String) As String

        Dim NumPosEspace, LenCode As Integer
        Dim CodeR, CodeV, CodeB As Double
        Dim CodeRHexa, CodeVHexa, CodeBHexa As String
        'rahmenl gris couleur
        'cercles bleu, couleurh

        NumPosEspace = InStr(2, Couleur, " ")
        ' The search for the first space starts at position 2, and Val reads the text up to that
        ' space, always taking a period as the decimal separator.
        If NumPosEspace > 0 Then
            CodeR = Val(Mid(Couleur, 1, NumPosEspace))
            CodeR = 255 * CodeR
        Else
            CodeR = 0
        End If
        Select Case CodeR
            Case Is < 0
                CodeR = 0
            Case Is > 255
                CodeR = 255
        End Select
        CodeRHexa = Hex(CodeR)
        LenCode = Len(CodeRHexa)
        ' Hex gives no leading zero, so a one-digit result is padded to keep each component two
        ' characters long.
        If LenCode = 1 Then CodeRHexa = "0" & CodeRHexa

        NumPosEspace += 1
        LenCode = InStr(NumPosEspace, Couleur, " ")
        If LenCode - NumPosEspace > 0 Then
            CodeV = Val(Mid(Couleur, NumPosEspace, LenCode - NumPosEspace))
            CodeV = 255 * CodeV
        Else
            CodeV = 0
        End If
        Select Case CodeV
            Case Is < 0
                CodeV = 0
            Case Is > 255
                CodeV = 255
        End Select
        CodeVHexa = Hex(CodeV)
        If Len(CodeVHexa) = 1 Then CodeVHexa = "0" & CodeVHexa

        ' Blue starts just after the space that ended green.
        NumPosEspace = LenCode + 1
        LenCode = InStr(NumPosEspace, Couleur, " ")
        If LenCode - NumPosEspace > 0 Then
            CodeB = Val(Mid(Couleur, NumPosEspace, LenCode - NumPosEspace))
            CodeB = Int(255 * CodeB)
        Else
            CodeB = 0
        End If
        Select Case CodeB
            Case Is < 0
                CodeB = 0
            Case Is > 255
                CodeB = 255
        End Select
        CodeBHexa = Hex(CodeB)
        LenCode = Len(CodeBHexa)
        If LenCode = 1 Then CodeBHexa = "0" & CodeBHexa

        CouleurHexaSVG = CodeRHexa & CodeVHexa & CodeBHexa

        ' For NuagesColores maps, four exact results are swapped for fixed substitutes, matched
        ' against the uppercase string built above.
        If TypeCarteEnCours = "NuagesColores" Then
            Select Case CouleurHexaSVG
                Case "080000"
                    CouleurHexaSVG = "FAFFFF"
                Case "0000FC"
                    CouleurHexaSVG = "FAFFFF"
                Case "000800"
                    CouleurHexaSVG = "FFFAFF"
                Case "FC0000"
                    CouleurHexaSVG = "FFFAFF"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Mirrors Y within the combined extent of all layers as Ymax + Ymin − y, so that the top and
    ''' bottom bounds swap. With Ymin 0 and Ymax 100, a point at 30 is written at 70.
    ''' </summary>
    Public Function RetournerCoordYSVG(CoordonneeY As Double) As Double

        'retourne la coordonnée Y inversée itous calques
        CoordonneeY = -1 * CoordonneeY
        RetournerCoordYSVG = CoordonneeY + YmaxTousCalques + YminTousCalques

    End Function

    ''' <summary>
    ''' Offers .svg and .svgz filters and the default name from NomFichierEnregistrer. It returns
    ''' the chosen path, or an empty string when the dialog is cancelled, which callers must treat
    ''' as abandoning. On OK the form title is set to a resource text and the thread pauses one
    ''' second; DoEvents then lets the form repaint after the dialog closes.
    ''' </summary>
    Public Function NommerFichierSVG() As String

        Dim Filtre, Titre, Nom As String

        Filtre = RechercheResource("T0517") & " (*.svg)|*.svg"
        Filtre = Filtre & "|" & RechercheResource("T1123") & " (*.svgz)|*.svgz"
        Titre = RechercheResource("T0284")
        Nom = RechercheResource("T0101")
        Dim result As DialogResult
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.FileName = NomFichierEnregistrer()
        saveFileDialog1.Filter = Filtre
        saveFileDialog1.Title = Titre

        result = saveFileDialog1.ShowDialog()
        If result = DialogResult.OK Then
            NommerFichierSVG = saveFileDialog1.FileName
            Fform1.Text = RechercheResource("T0133")
            Threading.Thread.Sleep(1000)
        Else
            NommerFichierSVG = ""
        End If
        Application.DoEvents()
    End Function


End Module
