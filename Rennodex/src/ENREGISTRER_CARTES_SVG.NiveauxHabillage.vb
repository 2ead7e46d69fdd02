' Writes parts of an SVG map to the shared FileStreamAI writer: a contour-level legend,
' discontinuity lines and background layers for smoothed maps. Each part sits in an Inkscape layer
' group that opens with "<g" and closes with "</g>". Inside a group, each path element is written
' as a style attribute, then a "d" attribute of M/L commands whose Y values go through
' RetournerCoordYSVG, then an id. Colours from form controls go through CouleurContoursGdiToAI and
' then CouleurHexaSVG. ConvertSVGToSVGZ gzip-compresses a finished SVG file.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Drawing.Text

Partial Module ENREGISTRER_CARTES_SVG

    ''' <summary>
    ''' Builds the legend to the right of the map: the identity text, the variable name at
    ''' XmaxTousCalques + 20, then one 40-unit line segment and its bound label per contour level,
    ''' each row 20 units below the previous one.
    ''' </summary>
    Sub C8_CourbesDeNiveauxLegendeSVG()

        Dim NomVariable As String = NomVarStatSansType(NumVarSelectCouleur)

        ' on définit un groupe
        FileStreamAI.WriteLine("<g")
        ' The label and the id are the same resource text in parentheses, and the id also carries
        ' the variable name.
        FileStreamAI.WriteLine("inkscape:Label=" + Chr(34) + "(" & RechercheResource("T0974") & ")" & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" + Chr(34) + "layer" + Chr(34))
        FileStreamAI.WriteLine("id=" + Chr(34) + "(" & RechercheResource("T0974") & " " & NomVariable & ")" + Chr(34) + ">")
        ' ici on écrit l'identité de la carte
        IdentiteEcrireTexteSVG(FileStreamAI)
        Dim positionX As Double = Math.Round(XmaxTousCalques, 4) + 50
        Dim PositionY As Double = Math.Round(YmaxTousCalques, 4)
        ' on écrit le nom de la variable
        EcrireTexteSVG(Math.Round(XmaxTousCalques + 20, 4),
                       RetournerCoordYSVG(Math.Round(YmaxTousCalques, 4)),
                       NomVariable,
                       FileStreamAI, 10)
        ' 50 pixels vers la droite
        positionX = Math.Round(XmaxTousCalques, 4) + 50
        ' The rows start 20 units under the variable name: with YmaxTousCalques = 500 the name
        ' sits at 500 and the rows at 480, 460 and so on, before RetournerCoordYSVG converts them.
        PositionY = Math.Round(YmaxTousCalques, 4)
        ' 20 pixels vers le haut
        PositionY -= 20
        ' ici on écrit les texte des valeurs
        Dim Nbre As Integer
        ' The level count comes from NumericUpDown22 when GroupBox38 is enabled, otherwise from
        ' NumericUpDown5.
        If Fform1.GroupBox38.Enabled = True Then
            Nbre = Fform1.NumericUpDown22.Value
        Else
            Nbre = Fform1.NumericUpDown5.Value
        End If
        ' Runs from the highest bound down, so the highest level is drawn at the top; Nbre = 5
        ' gives rows for nn = 4, 3, 2, 1, and Nbre of 1 or less writes no rows.
        For nn As Long = (Nbre - 1) To 1 Step -1
            Dim PosDensite As Long = 0
            ' The bound is turned into text and implicitly parsed back to Double, so the
            ' conversion follows the current culture.
            Dim borneCourbesDeNiveaux As Double = Born(nn).ToString
            ' si niveaux de densité =  remettre valeur vraie (pas log)
            PosDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
            If PosDensite = 0 Then
                PosDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
            End If
            If PosDensite > 0 Then
                ' Any exception leaves the logarithmic value in place.
                Try
                    borneCourbesDeNiveaux = Math.Exp(Born(nn))
                Catch
                End Try
            End If
            borneCourbesDeNiveaux = Math.Round(borneCourbesDeNiveaux, 2)
            Dim valstring As String = borneCourbesDeNiveaux.ToString
            ' A whole number gets ",00" appended, so 10 becomes "10,00"; a value such as 10.5
            ' keeps its own separator and a single decimal.
            If InStr(1, valstring, ",") = 0 And InStr(1, valstring, ".") = 0 Then
                valstring += ",00"
            End If

            ' l'épaisseur d'une courbe de niveaux
            Dim widthString As String
            ' Str always writes a period as the decimal separator and puts a leading space before
            ' non-negative numbers, which Trim removes; a width setting of 3 gives "1.2".
            Dim ep As Double = 0.4 * Fform1.NumericUpDown24.Value
            widthString = Trim(Str(ep))
            ' on prend la couleur de la courbe de niveaux
            Dim penLegende As Object
            Dim R, G, B As Byte
            ' The colour for level nn out of Nbre, read one channel at a time.
            R = CouleurLissage_R(Nbre, nn)
            G = CouleurLissage_G(Nbre, nn)
            B = CouleurLissage_B(Nbre, nn)
            ' The Pen is only used to carry the colour into CouleurContoursGdiToAI.
            penLegende = New Pen(Color.FromArgb(R, G, B))
            Dim CouleurDeContourAI As String = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(penLegende.Color)
            ' ici on doit convertir la couleur en hexadécimal
            Dim hexaCouleurSVG As String
            hexaCouleurSVG = CouleurHexaSVG(CouleurDeContourAI)
            ' on écrit le symbole
            ' on écrit le path de la courbe de niveaux
            FileStreamAI.WriteLine("<path")
            Dim LigneSVG As String = "style=" + Chr(34) + "fill:none;"
            LigneSVG = LigneSVG + "fill-rule:evenodd;"
            LigneSVG = LigneSVG + "stroke:#" & hexaCouleurSVG & ";"
            LigneSVG = LigneSVG + "stroke-width:" + widthString + "px;"
            LigneSVG = LigneSVG + "stroke-linecap:butt;"
            LigneSVG = LigneSVG + "stroke-linejoin:miter;"
            LigneSVG = LigneSVG + "stroke-opacity:1" + Chr(34)
            FileStreamAI.WriteLine(LigneSVG)
            ' on écrit le d
            LigneSVG = "d=" + Chr(34)
            ' Both ends share the same Y, giving a horizontal segment from positionX to positionX
            ' + 40; the label is then placed 45 units right and 3 units lower.
            LigneSVG = LigneSVG + "M " & Str(Math.Round(positionX, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(PositionY, 4))) & " "
            LigneSVG = LigneSVG + "L " & Str(Math.Round(positionX + 40, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(PositionY, 4))) & " "
            LigneSVG = LigneSVG + Chr(34)
            FileStreamAI.WriteLine(LigneSVG)
            ' écrire le texte
            EcrireTexteSVG(positionX + 45, RetournerCoordYSVG(PositionY - 3), valstring, FileStreamAI, 10)
            ' décaler PositionY de 20
            PositionY -= 20
        Next

        ' end group
        FileStreamAI.WriteLine("</g>")

    End Sub

    ''' <summary>
    ''' Draws a line for each unit of FondDisc(0) that has a nonzero discontinuity class, and the
    ''' stroke width grows with the class.
    ''' </summary>
    Sub C1h_ChoroDiscontinuitesTracerSVG()

        ' Calculer les minimum et maximum
        Dim Minimum As Double = 1.0E+99
        ' The opposite extreme start values let the first real value replace either bound.
        Dim Maximum As Double = -1.0E+99
        DiscontinuitesMinMax(Minimum, Maximum)

        ' boucler pour trouver la checkbox cochée
        Dim controls As Object = Fform1.Panel69.Controls
        Dim CouleurAI As String = ""
        ' If several boxes are checked, the last one in the collection gives the colour.
        For Each c As Object In controls
            ' Late-bound: every control in Panel69 must expose Checked and BackColor, or a runtime
            ' error is raised.
            If c.checked = True Then
                CouleurAI = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(c.backcolor)
            End If
        Next
        CouleurAI = CouleurHexaSVG(CouleurAI)

        Dim NomVariable As String = NomVarStatSansType(NumVarSelectCercle)
        ' on définit un groupe
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" + Chr(34) + RechercheResource("T1004") + Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" + Chr(34) + "layer" + Chr(34))
        FileStreamAI.WriteLine("id=" + Chr(34) + RechercheResource("T1004") + Chr(34) + ">")

        ' pour chacun des objets de la carte de fond, on va prendre sa couleur, puis tous les éléments de cet objet, et les ajouter
        ' aux éléments de la carte
        With FondDisc(0)
            ' pour chaque unité
            For IndexChoro As Long = 1 To .NumUnitesCalqueAI
                With .DataCalque(IndexChoro)
                    ' nombre de coordonnees
                    Dim NumCoord As Long = .NumCoordAI
                    ' ValeurStat(2) holds the class; 0 jumps to Suivante, so that unit gets no
                    ' path element at all.
                    Dim ValDisc As Integer = .Stat.ValeurStat(2)
                    If ValDisc = 0 Then GoTo Suivante
                    Dim ValSVG As String = ""
                    ' Classes 1, 2 and 3 map to widths 0.2, 0.6 and 1.0; higher classes use
                    ' ValDisc - 2, so class 5 gives "3".
                    Select Case ValDisc
                        Case 0 : ValSVG = "0.0"
                        Case 1 : ValSVG = "0.2"
                        Case 2 : ValSVG = "0.6"
                        Case 3 : ValSVG = "1.0"
                        Case Else : ValSVG = ValDisc - 2
                    End Select

                    ' on écrit le path de la discontinuité
                    FileStreamAI.WriteLine("<path")
                    Dim ContourSVG As String
                    ContourSVG = "style=" + Chr(34) + "fill:none;"
                    ContourSVG = ContourSVG + "fill-rule:evenodd;"
                    ContourSVG = ContourSVG + "stroke:#" & CouleurAI & ";"
                    ContourSVG = ContourSVG + "stroke-width:" + ValSVG + "px;"
                    ContourSVG = ContourSVG + "stroke-linecap:round;"
                    ContourSVG = ContourSVG + "stroke-linejoin:round;"
                    ContourSVG = ContourSVG + "stroke-opacity:1" + Chr(34)
                    FileStreamAI.WriteLine(ContourSVG)
                    ' on écrit le d
                    ContourSVG = "d=" + Chr(34)
                    ' Here coordinates are 0-based: CoordAI(0) starts the path and the loop goes
                    ' to NumCoord - 1.
                    ContourSVG = ContourSVG + "M " & Str(Math.Round(.CoordAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordAI(0).Y, 4))) & " "
                    ' pour chaque coordonnees, retourner la position de l'unite
                    For ii As Long = 1 To NumCoord - 1
                        ' ignorer les points de coordonnées nulles
                        If .CoordAI(ii).X = 0 And .CoordAI(ii).Y = 0 Then
                        Else
                            ' Points at exactly (0, 0) are left out of the line, but the first
                            ' point is not checked.
                            ContourSVG = ContourSVG + "L " & Str(Math.Round(.CoordAI(ii).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordAI(ii).Y, 4))) & " "
                        End If
                    Next
                    ContourSVG = ContourSVG + Chr(34)
                    FileStreamAI.WriteLine(ContourSVG)
                    ' identifiant
                    Dim ValeurStat As Double = Val(Replace(.Stat.ValeurStat(1), ",", "."))
                    Dim NomSVG As String = .Iden & " : " & Math.Round(ValeurStat, 4).ToString
                    NomSVG = "    " + NomSVG
                    ' The id carries "n°", the unit index, then the name and the value rounded to
                    ' 4 decimals.
                    FileStreamAI.WriteLine("id=" + Chr(34) + "n°" + IndexChoro.ToString() + " " + NomSVG + Chr(34) + " />")
Suivante:
                End With
            Next

        End With

        ' end group
        FileStreamAI.WriteLine("</g>")

    End Sub

    ''' <summary>
    ''' For each checked box in Panel4, finds the FondAI layer whose name matches the box text and
    ''' writes its units as paths, mapping screen coordinates through the smoothing-grid functions
    ''' C8m and C8n.
    ''' </summary>
    Private Sub CarteHabillageLissagesSVG()

        Dim IndexFond As Integer
        ' StyleObjet is declared outside the loop, so a value set for one layer carries over to
        ' the layers after it.
        Dim StyleObjet As String = "s"
        Dim LargeurHabillage As String = ""
        Dim CouleurContourAI As String

        ' version vectorielle, on boucle sur les couches telles que définies dans Fond.MGI
        Dim controls As Object = Fform1.Panel4.Controls
        For Each c As Object In controls
            ' Only Unchecked is skipped, so Indeterminate boxes are drawn; the Def label comes
            ' after "</g>", so a skipped box writes no group.
            If c.checkstate = CheckState.Unchecked Then GoTo Def
            ' CheckBox3 selects the thicker 0.6 stroke over 0.2.
            If Fform1.CheckBox3.Checked = True Then
                LargeurHabillage = "0.6"
            Else
                LargeurHabillage = "0.2"
            End If
            ' On obtient la couleur d'habillage
            CouleurContourAI = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(c.backcolor)
            ' On cherche le nom du calque
            Dim NomCalque As String = c.text
            ' The last matching layer wins; if no layer matches, IndexFond keeps its value from an
            ' earlier pass, which is 0 at the start.
            For IndexCalque As Long = 1 To NumCalquesAI
                If FondAI(IndexCalque).NomCalqueAI = NomCalque Then
                    IndexFond = IndexCalque
                    ' récupérer le type : s ou b
                    Dim LongMot As Long = Len(NomCalque)
                    ' The last two characters decide the style: "Roads.l" gives ".L" and sets "S",
                    ' an open stroked line.
                    Dim type As String = UCase(Mid(NomCalque, LongMot - 1, 2))
                    If type = ".L" Then StyleObjet = "S"
                End If
            Next
            ' on définit un groupe
            FileStreamAI.WriteLine("<g")
            FileStreamAI.WriteLine("inkscape:Label=" + Chr(34) + NomCalque + Chr(34))
            FileStreamAI.WriteLine("inkscape:groupmode=" + Chr(34) + "layer" + Chr(34))
            FileStreamAI.WriteLine("id=" + Chr(34) + NomCalque + Chr(34) + ">")
            Dim couleurL As String
            couleurL = CouleurHexaSVG(CouleurContourAI)
            Dim couleurSurface As String
            couleurSurface = CouleurHexaSVG(CouleurHabillageFond)
            ' Smoothed maps with RadioButton6 checked and CheckBox39 unchecked get layers filled
            ' with CouleurHabillageFond.
            If TypeCarteEnCours = "Lissages" AndAlso Fform1.RadioButton6.Checked = True AndAlso Fform1.CheckBox39.Checked = False Then
                ' version blanc ou couleur de contour
                couleurSurface = CouleurHexaSVG(CouleurHabillageFond)
                StyleObjet = "b"
            End If
            ' pour chacun des objets de la carte de fond, on va prendre sa couleur, puis tous les éléments de cet objet, et les ajouter
            ' aux éléments de la carte
            With FondAI(IndexFond)
                ' pour chaque unité
                For IndexChoro As Long = 1 To .NumUnitesCalqueAI
                    With .DataCalque(IndexChoro)
                        ' nombre de coordonnees
                        Dim NumCoord As Long = .NumCoordAI
                        ' on écrit le path de l'objet
                        FileStreamAI.WriteLine("<path")
                        Dim ContourSVG As String
                        ' "s" and "S" are drawn without fill; "b" is filled with couleurSurface.
                        If StyleObjet = "s" Or StyleObjet = "S" Then
                            ContourSVG = "style=" + Chr(34) + "fill:none;"
                        Else
                            ContourSVG = "style=" + Chr(34) + "fill:#" & couleurSurface & ";"
                        End If
                        ContourSVG = ContourSVG + "fill-rule:evenodd;"
                        ContourSVG = ContourSVG + "stroke:#" & couleurL & ";"
                        ContourSVG = ContourSVG + "stroke-width:" + LargeurHabillage + "px;"
                        ContourSVG = ContourSVG + "stroke-linecap:butt;"
                        ContourSVG = ContourSVG + "stroke-linejoin:miter;"
                        ContourSVG = ContourSVG + "stroke-opacity:1" + Chr(34)
                        FileStreamAI.WriteLine(ContourSVG)
                        ' on écrit le d
                        ContourSVG = "d=" + Chr(34)
                        ' CoordEcran is 1-based here and runs to NumCoord, unlike CoordAI in the
                        ' discontinuity path.
                        Dim DX As Double = TRACER_LISSAGES_NIVEAUX_HUFF.C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                        Dim DY As Double = TRACER_LISSAGES_NIVEAUX_HUFF.C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)
                        ContourSVG = ContourSVG + "M " & Str(Math.Round(DX, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(DY, 4))) & " "
                        ' pour chaque coordonnees, retourner la position de l'unite
                        For ii As Long = 2 To NumCoord
                            DX = TRACER_LISSAGES_NIVEAUX_HUFF.C8m_LissagesCalculMaillePost_X(.CoordEcran(ii).X)
                            DY = TRACER_LISSAGES_NIVEAUX_HUFF.C8n_LissagesCalculMaillePost_Y(.CoordEcran(ii).Y)
                            ContourSVG = ContourSVG + "L " & Str(Math.Round(DX, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(DY, 4))) & " "
                        Next
                        ' All styles except "S" repeat the first point and end with "z", so "s"
                        ' shapes are closed outlines and "S" lines stay open.
                        If StyleObjet <> "S" Then
                            DX = TRACER_LISSAGES_NIVEAUX_HUFF.C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                            DY = TRACER_LISSAGES_NIVEAUX_HUFF.C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)
                            ContourSVG = ContourSVG + "L " & Str(Math.Round(DX, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(DY, 4))) & " "
                            ContourSVG = ContourSVG + "z "
                        End If
                        ContourSVG = ContourSVG + Chr(34)
                        FileStreamAI.WriteLine(ContourSVG)
                        FileStreamAI.WriteLine("id=" + Chr(34) + .Iden + Chr(34) + " />")
                    End With
                Next
            End With
            ' end group
            FileStreamAI.WriteLine("</g>")
Def:
        Next

    End Sub

    Public Sub IdentiteEcrireTexteSVG(ByVal FileStreamAI As StreamWriter)

        ' Calcul des coordonnees du coin en haut à gauche
        Dim XX As Double = Math.Round(XminTousCalques, 2)
        ' The block starts 2% beyond YmaxTousCalques; with 500 it starts at 510 and the first line
        ' is at 520. These Y values go to EcrireTexteSVG without RetournerCoordYSVG.
        Dim YY As Double = Math.Round((YmaxTousCalques) * (1.02), 2)

        ' Espace inter ligne
        Dim TexteIdentite = Fform1.TextBox7.Text
        If Len(TexteIdentite) > 0 Then
            YY = YY + 10
            EcrireTexteSVG(XX, YY, TexteIdentite, FileStreamAI, 8)
        End If

        TexteIdentite = Fform1.TextBox8.Text
        If Len(TexteIdentite) > 0 Then
            YY = YY + 10
            EcrireTexteSVG(XX, YY, TexteIdentite, FileStreamAI, 8)
        End If

        TexteIdentite = Fform1.TextBox9.Text
        If Len(TexteIdentite) > 0 Then
            YY = YY + 10
            EcrireTexteSVG(XX, YY, TexteIdentite, FileStreamAI, 8)
        End If

        ' This line is always written: the resource text, the current date and time in the current
        ' culture, and a fixed web address, joined by " * ".
        TexteIdentite = RechercheResource("T0316") & " * " & Date.Now & " * " & "https://atlas.example"
        YY = YY + 10
        EcrireTexteSVG(XX, YY, TexteIdentite, FileStreamAI, 8)

    End Sub

    ''' <summary>
    ''' The nested Using blocks close the GZipStream before the file, so the gzip data is fully
    ''' written before the output file closes; File.Create replaces any existing target.
    ''' </summary>
    Sub ConvertSVGToSVGZ(ByVal svgFilePath As String, ByVal svgzFilePath As String)
        Using originalFileStream As FileStream = File.OpenRead(svgFilePath)
            Using compressedFileStream As FileStream = File.Create(svgzFilePath)
                Using compressionStream As New GZipStream(compressedFileStream, CompressionLevel.Optimal)
                    originalFileStream.CopyTo(compressionStream)
                End Using
            End Using
        End Using
    End Sub

End Module
