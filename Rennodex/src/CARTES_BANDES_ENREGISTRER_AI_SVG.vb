''' <summary>
''' Converts a binary map file into either an AI text file or an SVG file, drawing coloured band
''' rectangles, polygon and line outlines, and region labels. Metafile2AIorSVG chooses the output
''' name, opens the binary input, writes a format-specific prologue and a first layer, then walks
''' the input record by record, keyed by a 32-bit code. Across records it keeps the current fill
''' colour, line colour, scale factor and pending label text in locals. Each record is either
''' skipped by a fixed byte count or turned into calls to the AI* or SVG* writer helpers, which
''' share only the open StreamWriter and emit text in call order. Layers open and close in strict
''' sequence, and the final block closes the last layer before the trailer or closing svg tag.
''' </summary>
Module CARTES_BANDES_ENREGISTRER_AI_SVG
    ''' <summary>
    ''' TypeFileOut must be exactly "AI" or "ENREGISTRER_CARTES_SVG"; any other value leaves
    ''' NomFichierAI empty, so the whole body is skipped and nothing is read or written.
    ''' </summary>
    Sub Metafile2AIorSVG(ByVal TypeFileOut As String, ByVal FichierCarteEnregistree As String)
        Dim NomFichierAI As String = ""
        If TypeFileOut = "AI" Then
            ' An empty name from NommerFichierAI makes the guard below skip all work, which lets
            ' the naming step cancel the export.
            NomFichierAI = NommerFichierAI()
        ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
            If YaInkscape Then
                ' With YaInkscape set, the SVG goes to a fixed Temp.svg under My Documents without
                ' asking, overwriting any previous one; if that folder is absent, the StreamWriter
                ' creation below fails and the error is shown.
                NomFichierAI = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\Rennodex alias\Temp.svg"
            Else
                NomFichierAI = NommerFichierSVG()
            End If
        End If

        ' Everything after this point depends on a non-empty output path.
        If NomFichierAI <> "" Then

            ' True while label text gathered from one or more &H54 records is waiting to be
            ' written; records &H12, &H22 and &H57 flush it at CarteCoordX/CarteCoordY and reset
            ' it.
            Dim CalqueBandesAncien As Boolean = False
            ' Becomes true at the first &H57 record and never resets; from then on, polygon
            ' records switch from stroked outlines in the line colour to filled shapes in the fill
            ' colour.
            Dim CalqueContours As Boolean = False
            ' Makes the first &H56 record close the band layer and open the polygon layer exactly
            ' once.
            Dim Poid2 As Boolean = False
            Dim TexteSurFondSelectionne As Object = False
            Dim TexteNomRegion As String = ""
            ' Holds the colour text of the first polygon; later polygons compare against it to
            ' choose a 0.6 or 0.2 outline width.
            Dim XABandesPrecedent As String = ""
            Dim CouleurBandes As String = ""
            Dim Couleur As String = ""
            Dim EpaisseurBande As String = ""

            Dim LargeurFichierCarte As Integer
            Dim NomFichier As String
            NomFichier = FichierCarteEnregistree
            Dim FileStreamIn As System.IO.FileStream = Nothing
            Dim FileReaderIn As System.IO.BinaryReader = Nothing
            Dim FileStreamOut As System.IO.StreamWriter = Nothing

            'enregistrement au format AI
            Try
                ' The input is opened read-only before any output exists, so an open failure only
                ' shows the message and returns.
                FileStreamIn = System.IO.File.Open(NomFichier, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                FileReaderIn = New System.IO.BinaryReader(FileStreamIn)
                ' The file length bounds the record loop below; reading stops once the stream
                ' position reaches it.
                LargeurFichierCarte = FileStreamIn.Length
            Catch exc As Exception
                MsgBox(exc.Message, MsgBoxStyle.Exclamation, "Rennodex")
                If FileStreamIn IsNot Nothing Then FileStreamIn.Close()
                Exit Sub
            End Try

            ' Read from the header and used as the vertical flip constant: every Y from the file
            ' becomes LargeurCarte - y before it is written.
            Dim LargeurCarte As Long
            Try
                ' StreamWriter(path) creates or overwrites the target with UTF-8 text, so a
                ' previous file of the same name is replaced.
                FileStreamOut = New System.IO.StreamWriter(NomFichierAI)

                'ecriture de l'entete et du prologue
                If TypeFileOut = "AI" Then
                    AIBandesEcrirePrologue(FileStreamOut)
                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                    SVGBandesEcrirePrologue(FileStreamOut)
                End If

                If TypeFileOut = "AI" Then
                    ' This first layer, named from resource T0805, is opened before any record is
                    ' read, so band rectangles written before any polygon record land in it.
                    AIBandesEcrireNomCalque(RechercheResource("T0805"), FileStreamOut)
                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                    SVGBandesEcrireNomCalque(RechercheResource("T0805"), FileStreamOut)
                End If

                ' Header layout: 16 bytes skipped, a 32-bit width, then 88 more bytes skipped, so
                ' the first record code is read at offset 16 + 4 + 88 = 108.
                FileReaderIn.ReadBytes(16)
                'LARGEUR DE LA CARTE
                LargeurCarte = FileReaderIn.ReadInt32
                FileReaderIn.ReadBytes(88)
            Catch exc As Exception
                ' On a header or prologue failure, both files are closed and the sub exits; the
                ' partly written output file is left on disk.
                MsgBox(RechercheResource("T0808") & vbCrLf & exc.Message, MsgBoxStyle.Critical, "Rennodex")
                If FileStreamOut IsNot Nothing Then FileStreamOut.Close()
                FileReaderIn.Close()
                FileStreamIn.Close()
                Exit Sub
            End Try
            ' Counts band rectangles actually drawn and becomes the numeric suffix of each SVG
            ' band path id.
            Dim index2 As Long = 0

            ' Fill and line colour components are fractions from 0 to 1; they start at 1 so shapes
            ' drawn before any colour record get 1 1 1.
            Dim CouleurR As Double = 1
            Dim CouleurV As Double = 1
            Dim CouleurB As Double = 1
            Dim CouleurLigneR As Double = 1
            Dim CouleurLigneV As Double = 1
            Dim CouleurLigneB As Double = 1
            ' -1 acts as a "not yet set" marker: only the first &H24 record sets the scale applied
            ' to every Int16 coordinate of polygon and line records.
            Dim FactorXMUB As Single = -1
            ' Counts &H47 records and indexes BandesInfos; it is incremented before use, so the
            ' first band record reads BandesInfos(1).
            Dim nEnr As Long = 0

            Dim i As Long
            Dim Texte As String
            Dim Octets As Object
            Dim TexteDuCadre As String
            Dim NomBande As String
            Dim TailleCarteEnMo As Integer

            Dim BandeCoordX As Long
            Dim BandeCoordY As Long
            Dim BandeLargeur As Long
            Dim BandeHauteur As Long

            Dim CarteCoordX As Double
            Dim CarteCoordY As Double

            Dim CouleurBandeR As Long
            Dim CouleurBandeV As Long

            Dim EnrDouble As Single
            Dim CoordXMUBFloat As Double
            Dim CoordYMUBFloat As Double
            Dim BandeLongitudeDifference As Double
            Dim BandeLatitudeDifference As Double

            Try

                ' Each pass reads one 32-bit record code and then exactly that record's payload;
                ' an unknown code consumes nothing more, so the next 4 bytes are taken as the next
                ' code.
                While FileStreamIn.Position < LargeurFichierCarte 'tant qu'on n'est pas arrivé à la fin du fichier

                    i = FileReaderIn.ReadInt32
                    Select Case i

                        ' Record &HE carries no payload in this layout.
                        Case &HE

                        Case &H12 ' PAGE DE REPERES OU LIGNE BRISEE OU POLYGONE
                            ' The 8 payload bytes are skipped; only the flush of a pending label
                            ' matters here.
                            Octets = FileReaderIn.ReadBytes(8)

                            If CalqueBandesAncien = True Then
                                If TypeFileOut = "AI" Then
                                    ' The AI label is shifted 5 units left of the stored frame X.
                                    AIBandesEcrireTexte(CarteCoordX - 5, CarteCoordY, TexteNomRegion, FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    ' For SVG, Y is passed as CarteCoordY - LargeurCarte and
                                    ' SVGBandesEcrireTexte negates it, giving back the raw file Y:
                                    ' with LargeurCarte 1000 and raw Y 300, stored 700, passed
                                    ' -300, written 300.
                                    SVGBandesEcrireTexte(CarteCoordX - 5, CarteCoordY - LargeurCarte, TexteNomRegion, FileStreamOut)
                                End If
                                CalqueBandesAncien = False
                                TexteNomRegion = ""
                            End If

                            TexteSurFondSelectionne = True

                        Case &H16   'POINT DE REPERE

                            ' Fixed 8-byte payload, skipped.
                            Octets = FileReaderIn.ReadBytes(8)

                        Case &H18  'LIGNE BRISEE

                            ' Fixed 8-byte payload, skipped.
                            Octets = FileReaderIn.ReadBytes(8)

                        Case &H22   ' - enregistrement du vecteur

                            Octets = FileReaderIn.ReadBytes(8)
                            If CalqueBandesAncien = True Then 'on vient de terminer un calque, il faut écrire le texte 
                                If TypeFileOut = "AI" Then
                                    ' Unlike the &H12 case, the AI label here is placed at the
                                    ' stored frame X with no left shift.
                                    AIBandesEcrireTexte(CarteCoordX, (CarteCoordY), TexteNomRegion, FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    SVGBandesEcrireTexte(CarteCoordX - 5, CarteCoordY - LargeurCarte, TexteNomRegion, FileStreamOut)
                                End If
                                CalqueBandesAncien = False
                                TexteNomRegion = ""
                            End If

                        Case &H24   'épaisseur
                            ' Payload is 32 bytes: 4 skipped, a Single scale value, 20 skipped,
                            ' then 4 skipped below.
                            Octets = FileReaderIn.ReadBytes(4)
                            EnrDouble = FileReaderIn.ReadSingle()

                            Octets = FileReaderIn.ReadBytes(20)
                            ' Only the first scale value is kept; later &H24 records are read and
                            ' discarded so the stream stays aligned.
                            If FactorXMUB = -1 Then

                                FactorXMUB = EnrDouble

                            End If

                            Octets = FileReaderIn.ReadBytes(4)

                        Case &H25

                            Octets = FileReaderIn.ReadBytes(8)

                        Case &H27  'ENREGISTREMENT DE LA COULEUR DE SURFACE
                            ' Payload is 20 bytes: 12 skipped, one byte each of red, green and
                            ' blue, then 5 skipped.
                            Octets = FileReaderIn.ReadBytes(12)

                            CouleurBandeR = FileReaderIn.ReadByte
                            CouleurBandeV = FileReaderIn.ReadByte
                            Dim CouleurBandeB As Long = FileReaderIn.ReadByte

                            ' Byte to fraction: 128 gives 128 / 255 ≈ 0.502 and 255 gives 1.
                            CouleurR = CouleurBandeR / 255.0
                            CouleurV = CouleurBandeV / 255.0
                            CouleurB = CouleurBandeB / 255.0

                            Octets = FileReaderIn.ReadBytes(5)

                        Case &H28

                            Octets = FileReaderIn.ReadBytes(8)

                        Case &H3A

                            Octets = FileReaderIn.ReadBytes(8)

                        Case &H46     'ENREGISTREMENT DU NOMBRE DE MEMBRES DE BANDE
                            ' Variable-length record: 4 bytes skipped, a 32-bit length n, then n
                            ' bytes skipped.
                            Octets = FileReaderIn.ReadBytes(4)
                            TailleCarteEnMo = FileReaderIn.ReadInt32

                            Octets = FileReaderIn.ReadBytes(TailleCarteEnMo)

                        Case &H47  '--------MEMBRES BANDES------------

                            nEnr = nEnr + 1

                            ' Layout: 36 bytes skipped, a 32-bit count, 4 bytes skipped, then
                            ' count + 1 entries of four Int32 (16 bytes each); a count of 3 reads
                            ' 4 entries or 64 bytes.
                            Octets = FileReaderIn.ReadBytes(36)
                            Dim MembresBandesLignes As Long = FileReaderIn.ReadInt32

                            Octets = FileReaderIn.ReadBytes(4)

                            ' The loop runs count + 1 times so every entry is consumed, but the
                            ' first entry is only read and never drawn.
                            For k As Long = 1 To MembresBandesLignes + 1

                                BandeCoordX = FileReaderIn.ReadInt32

                                BandeCoordY = FileReaderIn.ReadInt32
                                ' Flip: raw 200 with LargeurCarte 1000 becomes 800.
                                BandeCoordY = BandeCoordY * (-1) + LargeurCarte

                                ' Though named as width and height, the third and fourth values
                                ' are used as the opposite corner's X and Y, and the fourth is
                                ' flipped like a Y.
                                BandeLargeur = FileReaderIn.ReadInt32

                                BandeHauteur = FileReaderIn.ReadInt32
                                BandeHauteur = BandeHauteur * (-1) + LargeurCarte

                                ' The first entry is skipped for drawing; only entries 2 onward
                                ' become rectangles.
                                If k <> 1 Then

                                    index2 = index2 + 1
                                    ' Builds "r g b Xa" and turns any decimal comma from the
                                    ' current culture into a point, so "0,5 1 1 Xa" becomes "0.5 1
                                    ' 1 Xa", which Val in SVGBandesCouleurHexa can parse.
                                    Texte = CouleurR.ToString & " " & CouleurV.ToString & " " & CouleurB.ToString & " " & "Xa"
                                    Texte = Replace(Texte, ",", ".")
                                    ' Kept for the SVG fill style, which is derived from this same
                                    ' text.
                                    CouleurBandes = Texte

                                    If TypeFileOut = "AI" Then
                                        AICouleur(Texte, FileStreamOut)
                                    End If

                                    ' The label is the band's identifier and name; when
                                    ' RadioButton86 is unchecked, " [variable = value]" from the
                                    ' same BandesInfos entry is appended.
                                    NomBande = BandesInfos(nEnr).BandeInfoIden & " " & BandesInfos(nEnr).BandeInfoNom
                                    If Fform1.RadioButton86.Checked = False Then
                                        NomBande = NomBande & " " & "[" & BandesInfos(nEnr).BandeInfoNomVar & " = " & BandesInfos(nEnr).BandeInfoValeur & "]"
                                    End If
                                    If TypeFileOut = "AI" Then

                                        ' Closed rectangle: a move to the first corner, four line
                                        ' segments back to the start, then a fill operator.
                                        AIBandesCalculCoord(BandeCoordX, BandeCoordY, "m", FileStreamOut)
                                        AIBandesCalculCoord(BandeLargeur, BandeCoordY, "l", FileStreamOut)
                                        AIBandesCalculCoord(BandeLargeur, BandeHauteur, "l", FileStreamOut)
                                        AIBandesCalculCoord(BandeCoordX, BandeHauteur, "l", FileStreamOut)
                                        AIBandesCalculCoord(BandeCoordX, BandeCoordY, "l", FileStreamOut)
                                        AIBandesFill(FileStreamOut)

                                        ' The band name is attached after the path as a note, in
                                        ' parentheses, and passed through RecoderTexteAI before
                                        ' writing.
                                        NomBande = "/AdobeNoteAttribute " & "(" & NomBande & ") XT"
                                        NomBande = RecoderTexteAI(NomBande)
                                        FileStreamOut.WriteLine(NomBande)

                                    ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then

                                        ' Opens a filled path whose colour comes from
                                        ' CouleurBandes; the d attribute stays open until
                                        ' SVGBandesEndPathBande.
                                        SVGBandesBeginPath(CouleurBandes, FileStreamOut)

                                        ' Y is shifted by -LargeurCarte and then negated inside
                                        ' SVGBandesCalculCoord, giving back the raw Y: raw 200
                                        ' becomes 800 stored, -200 passed and 200 written.
                                        SVGBandesCalculCoord(BandeCoordX, BandeCoordY - LargeurCarte, "M", FileStreamOut)
                                        SVGBandesCalculCoord(BandeLargeur, BandeCoordY - LargeurCarte, "L", FileStreamOut)
                                        SVGBandesCalculCoord(BandeLargeur, BandeHauteur - LargeurCarte, "L", FileStreamOut)
                                        SVGBandesCalculCoord(BandeCoordX, BandeHauteur - LargeurCarte, "L", FileStreamOut)
                                        SVGBandesCalculCoord(BandeCoordX, BandeCoordY - LargeurCarte, "L", FileStreamOut)
                                        SVGBandesCalculCoord(BandeCoordX, BandeCoordY - LargeurCarte, "L", FileStreamOut)
                                        ' Closes the path and sets its id from the band label plus
                                        ' the running rectangle count index2.
                                        SVGBandesEndPathBande(FileStreamOut, NomBande, index2)
                                    End If

                                End If

                            Next

                        Case &H4C

                            ' Fixed 96-byte payload, skipped.
                            Octets = FileReaderIn.ReadBytes(96)

                        Case &H52

                            ' Fixed 364-byte payload, skipped.
                            Octets = FileReaderIn.ReadBytes(364)

                        Case &H54  'PAGE DE BANDES (émergente)

                            ' Layout: 32 bytes skipped, X and Y as Int32, a character count n, 28
                            ' bytes skipped, n two-byte characters, 2 pad bytes if n is odd, (n -
                            ' 1) four-byte entries, then 4 final bytes.
                            Octets = FileReaderIn.ReadBytes(32)
                            CarteCoordX = CLng(FileReaderIn.ReadInt32)
                            CarteCoordY = CLng(FileReaderIn.ReadInt32)

                            ' The frame's Y is flipped like other Y values so the later label
                            ' flush can place it.
                            CarteCoordY = CarteCoordY * (-1) + LargeurCarte

                            TailleCarteEnMo = FileReaderIn.ReadInt32

                            Octets = FileReaderIn.ReadBytes(28)

                            TexteDuCadre = ""

                            For k As Long = 1 To TailleCarteEnMo
                                ' Only the first byte of each two-byte character is used: Str
                                ' gives " 65", which converts back to 65 for ChrW, so a byte of 65
                                ' becomes "A". A failing conversion drops the character but keeps
                                ' reading.
                                Octets = FileReaderIn.ReadBytes(2)
                                Try
                                    TexteDuCadre = TexteDuCadre & ChrW(Str(Octets(0)))
                                Catch ex As Exception

                                End Try
                            Next

                            ' The first frame starts a new label; frames read before the next
                            ' flush are appended with no separator.
                            If CalqueBandesAncien = False Then

                                TexteNomRegion = TexteDuCadre
                                CalqueBandesAncien = True

                            Else
                                TexteNomRegion = TexteNomRegion & TexteDuCadre

                            End If

                            ' Keeps the stream 4-byte aligned after the text: n = 3 reads 6 text
                            ' bytes plus 2 pad bytes, for 8 in all.
                            If CLng(TailleCarteEnMo / 2) <> TailleCarteEnMo / 2 Then
                                Octets = FileReaderIn.ReadBytes(2)
                            End If

                            ' After the decrement, n - 1 four-byte entries are skipped; n = 0
                            ' gives a bound of -1, so the loop does not run.
                            TailleCarteEnMo = TailleCarteEnMo - 1

                            For k As Long = 1 To TailleCarteEnMo
                                Octets = FileReaderIn.ReadBytes(4)
                            Next

                            Octets = FileReaderIn.ReadBytes(4)

                        Case &H56  'POLYGONES

                            ' The first polygon record closes the current layer and opens one
                            ' named from resource T0806; the AI name goes through
                            ' AIBandesTexteRecoder, while the SVG name is used as is.
                            If Poid2 = False Then

                                If TypeFileOut = "AI" Then
                                    AIBandesFinCalque(FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    SVGBandesFinCalque(FileStreamOut)
                                End If
                                If TypeFileOut = "AI" Then
                                    Texte = AIBandesTexteRecoder(RechercheResource("T0806"))
                                    AIBandesEcrireNomCalque(Texte, FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    Texte = RechercheResource("T0806")
                                    SVGBandesEcrireNomCalque(Texte, FileStreamOut)
                                End If

                            End If
                            Poid2 = True

                            ' 4 bytes skipped and four Int32 values read and discarded, so 20
                            ' bytes follow the code before the point count.
                            Octets = FileReaderIn.ReadBytes(4)

                            TailleCarteEnMo = FileReaderIn.ReadInt32
                            TailleCarteEnMo = FileReaderIn.ReadInt32
                            TailleCarteEnMo = FileReaderIn.ReadInt32
                            TailleCarteEnMo = FileReaderIn.ReadInt32

                            ' Once any line record has been seen, polygons use the fill colour and
                            ' are filled; before that, they use the line colour and are stroked.
                            If CalqueContours = True Then
                                Texte = CouleurR.ToString & " " & CouleurV.ToString & " " & CouleurB.ToString & " " & "Xa"
                                Texte = Replace(Texte, ",", ".")
                                CouleurBandes = Texte
                            Else
                                Texte = CouleurLigneR.ToString & " " & CouleurLigneV.ToString & " " & CouleurLigneB.ToString & " " & "XA"
                                Texte = Replace(Texte, ",", ".")
                                Couleur = Texte
                            End If

                            If TypeFileOut = "AI" Then
                                AICouleur(Texte, FileStreamOut)
                            End If

                            ' The first polygon's colour text becomes the reference; polygons with
                            ' a different colour text get width 0.6 and those with the same text
                            ' get 0.2. For SVG, the width is only stored for the contour style.
                            If XABandesPrecedent = "" Then
                                XABandesPrecedent = Texte
                            End If
                            If XABandesPrecedent <> Texte Then
                                If TypeFileOut = "AI" Then
                                    AIBandesWidth("0.6", FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    EpaisseurBande = "0.6"
                                End If
                            Else
                                If TypeFileOut = "AI" Then
                                    AIBandesWidth("0.2", FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    EpaisseurBande = "0.2"
                                End If
                            End If

                            ' For SVG, the path style is chosen here because the points are
                            ' written straight into the open d attribute by the loop below.
                            If TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                If CalqueContours = True Then
                                    SVGBandesBeginPath(CouleurBandes, FileStreamOut)
                                Else
                                    SVGBandesBeginPathContour(Couleur, EpaisseurBande, FileStreamOut)
                                End If
                            End If

                            'lire le NOMBRE DE POINTS puis les points
                            For k As Long = 1 To FileReaderIn.ReadInt32
                                ' The point count is read once as the loop bound. Each point is
                                ' two Int16 values scaled by FactorXMUB: raw (100, 40) with factor
                                ' 0.5 gives X 50 and Y LargeurCarte - 20. If no &H24 record came
                                ' first, the factor is -1, which negates the values.
                                BandeCoordX = FileReaderIn.ReadInt16

                                CoordXMUBFloat = BandeCoordX
                                CoordXMUBFloat = CoordXMUBFloat * FactorXMUB

                                BandeCoordY = FileReaderIn.ReadInt16

                                CoordYMUBFloat = BandeCoordY
                                CoordYMUBFloat = CoordYMUBFloat * FactorXMUB
                                CoordYMUBFloat = CoordYMUBFloat * -1 + LargeurCarte

                                ' The first point starts the subpath and the rest extend it; CInt
                                ' rounds half to even, so 2.5 becomes 2.
                                If k = 1 Then
                                    If TypeFileOut = "AI" Then
                                        AIBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat), "m", FileStreamOut)
                                    ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                        SVGBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat - LargeurCarte), "M", FileStreamOut)
                                    End If
                                Else
                                    If TypeFileOut = "AI" Then
                                        AIBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat), "L", FileStreamOut)
                                    ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                        SVGBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat - LargeurCarte), "L", FileStreamOut)
                                    End If
                                End If
                            Next

                            ' AI writes nothing at this point; its paint operator follows below.
                            If TypeFileOut = "AI" Then

                            ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                ' Closes the SVG path with an empty id.
                                SVGBandesEndPath(FileStreamOut)
                            End If

                            ' Stroked outline before the first line record, filled shape after it,
                            ' matching the colour choice above.
                            If CalqueContours = False Then
                                If TypeFileOut = "AI" Then
                                    AIBandesStroke(FileStreamOut)
                                End If
                            Else
                                If TypeFileOut = "AI" Then
                                    AIBandesFill(FileStreamOut)
                                End If
                            End If

                            NomBande = "/AdobeNoteAttribute " & "(Polygone) XT"

                        Case &H57   'LIGNES

                            ' The first line record closes the current layer and opens one named
                            ' from resource T0807; CalqueContours then stays true for the rest of
                            ' the file.
                            If CalqueContours = False Then
                                If TypeFileOut = "AI" Then
                                    AIBandesFinCalque(FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    SVGBandesFinCalque(FileStreamOut)
                                End If
                                If TypeFileOut = "AI" Then
                                    Texte = AIBandesTexteRecoder(RechercheResource("T0807"))
                                    AIBandesEcrireNomCalque(Texte, FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    Texte = RechercheResource("T0807")
                                    SVGBandesEcrireNomCalque(Texte, FileStreamOut)
                                End If

                            End If
                            CalqueContours = True

                            '>>>>>>>>  créer un calque contour

                            Octets = FileReaderIn.ReadBytes(20)
                            ' A segment uses the line colour set by the last &H5F record.
                            Texte = CouleurLigneR.ToString & " " & CouleurLigneV.ToString & " " & CouleurLigneB.ToString & " " & "XA"
                            Texte = Replace(Texte, ",", ".")

                            If TypeFileOut = "AI" Then
                                AICouleur(Texte, FileStreamOut)
                            ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                Couleur = Texte
                            End If

                            If TypeFileOut = "AI" Then
                                ' Line segments get a fixed width of 0.5.
                                AIBandesWidth("0.5", FileStreamOut)
                            ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                EpaisseurBande = "0.5"
                            End If

                            ' After the 20 skipped bytes and this Int32 come four Int16 values:
                            ' X1, Y1, X2 and Y2. Each is scaled, and both Y values are flipped, so
                            ' the record is 32 bytes after its code.
                            Dim BandeNumero As Long = FileReaderIn.ReadInt32

                            BandeCoordX = FileReaderIn.ReadInt16
                            CoordXMUBFloat = BandeCoordX
                            CoordXMUBFloat = CoordXMUBFloat * FactorXMUB

                            BandeCoordY = FileReaderIn.ReadInt16
                            CoordYMUBFloat = BandeCoordY
                            CoordYMUBFloat = CoordYMUBFloat * FactorXMUB
                            CoordYMUBFloat = CoordYMUBFloat * -1 + LargeurCarte

                            ' The third and fourth values are used as an absolute end point, not
                            ' as offsets from the start point.
                            BandeLargeur = FileReaderIn.ReadInt16
                            BandeLongitudeDifference = BandeLargeur
                            BandeLongitudeDifference = BandeLongitudeDifference * FactorXMUB

                            BandeLatitudeDifference = CLng(FileReaderIn.ReadInt16)
                            BandeLatitudeDifference = BandeLatitudeDifference * FactorXMUB
                            BandeLatitudeDifference = BandeLatitudeDifference * -1 + LargeurCarte

                            If TypeFileOut = "AI" Then

                                ' Two-point open path, stroked.
                                AIBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat), "m", FileStreamOut)
                                AIBandesCalculCoord(CInt(BandeLongitudeDifference), CInt(BandeLatitudeDifference), "L", FileStreamOut)

                                AIBandesStroke(FileStreamOut)

                            ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                ' Each segment is its own SVG path, with the width stored above.
                                SVGBandesBeginPathContour(Couleur, EpaisseurBande, FileStreamOut)

                                SVGBandesCalculCoord(CInt(CoordXMUBFloat), CInt(CoordYMUBFloat - LargeurCarte), "M", FileStreamOut)
                                SVGBandesCalculCoord(CInt(BandeLongitudeDifference), CInt(BandeLatitudeDifference - LargeurCarte), "L", FileStreamOut)

                                SVGBandesEndPath(FileStreamOut)
                            End If

                            ' A pending label is written after the segment, at the last stored
                            ' frame position.
                            If CalqueBandesAncien = True Then

                                If TypeFileOut = "AI" Then
                                    AIBandesEcrireTexte(CarteCoordX, CarteCoordY, TexteNomRegion, FileStreamOut)
                                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                                    SVGBandesEcrireTexte(CarteCoordX - 5, CarteCoordY - LargeurCarte, TexteNomRegion, FileStreamOut)
                                End If
                                CalqueBandesAncien = False
                                TexteNomRegion = ""
                            End If

                        Case &H5F

                            'ENREGISTREMENT DU FOND DE CARTE
                            Octets = FileReaderIn.ReadBytes(36)

                            'ENREGISTREMENT DE LA COULEUR DES LIGNES
                            CouleurBandeR = FileReaderIn.ReadByte
                            CouleurBandeV = FileReaderIn.ReadByte
                            Dim CouleurBandeB As Long = FileReaderIn.ReadByte
                            ' These become the line colour used by later polygons (before any line
                            ' record) and by line segments.
                            CouleurLigneR = CouleurBandeR / 255.0
                            CouleurLigneV = CouleurBandeV / 255.0
                            CouleurLigneB = CouleurBandeB / 255.0

                            Octets = FileReaderIn.ReadBytes(25)

                        ' An unknown code consumes no payload.
                        Case Else ' format inconnu

                    End Select
                End While

            Catch exc As Exception
                ' Any read failure in the loop ends up here, including a record truncated by the
                ' end of the file, which makes BinaryReader throw. The files are closed, the
                ' partial output is kept, and the sub returns without writing the layer end or
                ' trailer.
                Texte = RechercheResource("T0808") & vbCrLf & exc.Message
                MsgBox(Texte, MsgBoxStyle.Critical, "Rennodex")
                Try
                    FileStreamOut.Close()
                    FileReaderIn.Close()
                    FileStreamIn.Close()
                Catch exc2 As Exception
                    Texte = RechercheResource("T0808") & vbCrLf & exc2.Message
                    MsgBox(Texte, MsgBoxStyle.Critical, "Rennodex")
                End Try

                Exit Sub
            End Try

            Try

                ' AI ou SVG ************************************************
                If TypeFileOut = "AI" Then
                    ' Each new layer closes the previous one, so exactly one layer is still open
                    ' here and must be closed before the trailer.
                    AIBandesFinCalque(FileStreamOut)
                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                    SVGBandesFinCalque(FileStreamOut)
                End If

                If TypeFileOut = "AI" Then
                    ' The AI trailer ends the page; the SVG branch ends the root element left open
                    ' by SVGBandesEcrirePrologue.
                    AIBandesEcrireTrailer(FileStreamOut)
                ElseIf TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                    ' SVG
                    FileStreamOut.WriteLine("</svg>")
                End If

                ' On ferme les fichiers
                FileStreamOut.Close()
                ' The output must be closed and flushed before the .svgz step below copies it.
                FileReaderIn.Close()
                FileStreamIn.Close()  ' ferme le fichier carte bin

                If TypeFileOut = "ENREGISTRER_CARTES_SVG" Then
                    ' The comparison is exact, so an upper-case ".SVGZ" extension skips
                    ' compression.
                    If System.IO.Path.GetExtension(NomFichierAI) = ".svgz" Then

                        ' Only the extension changes: "C:\Maps\carte.svgz" gives "C:\Maps\carte.svg".
                        Dim NomFichierSVG As Object = System.IO.Path.ChangeExtension(NomFichierAI, ".svg")

                        Try
                            ' The freshly written file is copied to a .svg sibling, overwriting
                            ' any existing one, so it can serve as the source for compression into
                            ' the original .svgz name.
                            System.IO.File.Copy(NomFichierAI, NomFichierSVG, True)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Writes the compressed form back to the .svgz path, replacing the
                            ' plain SVG text written there earlier. Each of the three steps
                            ' swallows its own errors.
                            ConvertSVGToSVGZ(NomFichierSVG, NomFichierAI)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Removes the temporary .svg so only the .svgz remains.
                            System.IO.File.Delete(NomFichierSVG)
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Catch exc As Exception
                ' Failures while closing the layer, writing the trailer or closing the files are
                ' shown but not rethrown.
                Texte = RechercheResource("T0808") & vbCrLf & exc.Message
                MsgBox(Texte, MsgBoxStyle.Critical, "Rennodex")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Writes a fixed AI header and setup block; the bounding boxes, page and layer count are
    ''' constants, not derived from the map's width.
    ''' </summary>
    Private Sub AIBandesEcrirePrologue(ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("%!PS-Adobe-3.0")
        FileStreamOut.WriteLine("%%Creator: Adobe Illustrator(TM) for Windows, version 6.0")
        FileStreamOut.WriteLine("%Creation:Rennodex")
        FileStreamOut.WriteLine("%%DocumentProcessColors: Black")
        FileStreamOut.WriteLine("%%DocumentNeededResources: procset Adobe_level2_AI5 1.2 0")
        FileStreamOut.WriteLine("%%+ procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamOut.WriteLine("%%BoundingBox: 9 30 587 836")
        FileStreamOut.WriteLine("%%HiResBoundingBox: 9.5 30.5 586.5 835.5")
        FileStreamOut.WriteLine("%AI3_TemplateBox: 298.5 420.3896 298.5 420.3896")
        FileStreamOut.WriteLine("%AI3_TileBox: 10 31 586 835")
        FileStreamOut.WriteLine("%AI5_ArtSize: 10000 10000")
        FileStreamOut.WriteLine("%AI5_OpenToView: -356 853.8896 1 1586 1056 26 0 1 12 90 0 0")
        FileStreamOut.WriteLine("%%PageOrigin:10 31")
        FileStreamOut.WriteLine("%%AI3_PaperRect:-10 837 585 -5")
        FileStreamOut.WriteLine("%%AI3_Margin:10 -33 -9 5")
        FileStreamOut.WriteLine("%AI5_NumLayers: 2")
        FileStreamOut.WriteLine("%AI5_OpenViewLayers: 55")
        FileStreamOut.WriteLine("%%EndComments")
        FileStreamOut.WriteLine("%%BeginProlog")
        FileStreamOut.WriteLine("%%IncludeResource: procset Adobe_level2_AI5 1.2 0")
        FileStreamOut.WriteLine("%%IncludeResource: procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamOut.WriteLine("%%EndProlog")
        FileStreamOut.WriteLine("%%BeginSetup")
        FileStreamOut.WriteLine("Adobe_level2_AI5 /initialize get exec")
        FileStreamOut.WriteLine("Adobe_Illustrator_AI5_vars Adobe_Illustrator_AI5 /initialize get exec")
        FileStreamOut.WriteLine("Adobe_Illustrator_AI5 /initialize get exec")
        FileStreamOut.WriteLine("%%EndSetup")
    End Sub
    ''' <summary>
    ''' Ends the page and document; it must come after the last layer is closed.
    ''' </summary>
    Private Sub AIBandesEcrireTrailer(ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("%%PageTrailer")
        FileStreamOut.WriteLine("gsave annotatepage grestore showpage")
        FileStreamOut.WriteLine("%%Trailer")
        FileStreamOut.WriteLine("Adobe_Illustrator_AI5 /terminate get exec")
        FileStreamOut.WriteLine("Adobe_level2_AI5 /terminate get exec")
        FileStreamOut.WriteLine("%%EOF")
    End Sub
    ''' <summary>
    ''' Escapes characters for AI text: codes below 129 pass through unchanged, and higher codes
    ''' become a backslash plus their octal value, so code 233 gives "\351". FrameworkEnCours
    ''' decides whether Asc (ANSI code) or AscW (Unicode code point) supplies the code.
    ''' </summary>
    Private Function AIBandesTexteRecoder(ByVal Texte As String) As String
        Dim TexteAI As String = ""
        For i As Long = 1 To Len(Texte)
            Dim c As String = Mid(Texte, i, 1)
            Dim a As Integer
            If FrameworkEnCours <> ".NET" Then
                a = Asc(c)
            Else
                a = AscW(c)
            End If

            If a < 129 Then
                TexteAI = TexteAI & c
            Else
                TexteAI = TexteAI & "\" & Oct(a)
            End If
        Next

        AIBandesTexteRecoder = TexteAI
    End Function
    ''' <summary>
    ''' Writes one path point as "x y op" on its own line, so (120, 350, "l") gives "120 350 l".
    ''' </summary>
    Private Sub AIBandesCalculCoord(ByVal BandeCoordX As Long, ByVal BandeCoordY As Long, ByVal TypeCoord As String, ByVal FileStreamOut As System.IO.StreamWriter)

        Dim Texte As String

        Dim BandeCoordXTexte As String = BandeCoordX.ToString
        Dim BandeCoordYTexte As String = BandeCoordY.ToString

        Texte = BandeCoordXTexte & " " & BandeCoordYTexte & " " & TypeCoord

        Texte = Replace(Texte, "  ", " ")

        FileStreamOut.WriteLine(Texte)
    End Sub

    ''' <summary>
    ''' Numeric labels are written rotated (matrix 0 1 -1 0), shifted 6 units right, at size 8.
    ''' Other labels are horizontal at size 10, with parentheses removed because the text is wrapped
    ''' in "(...)". The double-space collapse turns "100 700  0 Tp" into "100 700 0 Tp".
    ''' </summary>
    Private Sub AIBandesEcrireTexte(ByVal BandeCoordX As Long, ByVal BandeCoordY As Long, ByVal TexteLegende As String, ByVal FileStreamOut As System.IO.StreamWriter)

        TexteLegende = AIBandesTexteRecoder(TexteLegende)

        Dim Texte As String = "0 To" & vbNewLine
        If IsNumeric(TexteLegende) = True Then

            BandeCoordX = BandeCoordX + 6

            Dim BandeCoordXTexte As String = BandeCoordX.ToString
            Dim BandeCoordYTexte As String = BandeCoordY.ToString
            Dim Coord As String = BandeCoordXTexte & " " & BandeCoordYTexte & "  0 Tp"
            Coord = Replace(Coord, "  ", " ")
            Texte = Texte & "0 1 -1 0  " & Coord & vbNewLine
            Texte = Texte & "TP" & vbNewLine & "0 Tr" & vbNewLine & "0 0 0 Xa" & vbNewLine & "0.20 w" & vbNewLine & "/_ArialNarrow 8 Tf" & vbNewLine
            Texte = Texte & "(" & TexteLegende & ") Tx 1 0 Tk" & vbNewLine & "(\r) TX" & vbNewLine & "TO"
        Else
            TexteLegende = Replace(TexteLegende, "(", "")
            TexteLegende = Replace(TexteLegende, ")", "")
            Dim BandeCoordXTexte As String = BandeCoordX.ToString
            Dim BandeCoordYTexte As String = BandeCoordY.ToString
            Dim Coord As String = BandeCoordXTexte & " " & BandeCoordYTexte & "  0 Tp"
            Coord = Replace(Coord, "  ", " ")
            Texte = Texte & "1 0 0 1  " & Coord & vbNewLine
            Texte = Texte & "TP" & vbNewLine & "0 Tr" & vbNewLine & "0 0 0 Xa" & vbNewLine & "0.25 w" & vbNewLine & "/_ArialNarrow 10 Tf" & vbNewLine
            Texte = Texte & "(" & TexteLegende & ") Tx 1 0 Tk" & vbNewLine & "(\r) TX" & vbNewLine & "TO"
        End If
        FileStreamOut.WriteLine(Texte)
    End Sub
    ''' <summary>
    ''' Ends the current AI layer; each call must follow an AIBandesEcrireNomCalque.
    ''' </summary>
    Private Sub AIBandesFinCalque(ByVal FileStreamOut As System.IO.StreamWriter)
        Dim Texte As String = "%AI5_EndLayer--"
        Texte = "LB" & vbNewLine & Texte
        FileStreamOut.WriteLine(Texte)
    End Sub
    Private Sub AIBandesStroke(ByVal FileStreamOut As System.IO.StreamWriter)
        Dim Texte As String = "S"
        FileStreamOut.WriteLine(Texte)
    End Sub
    ''' <summary>
    ''' Emits a line width, so "0.6" gives "0.6 w"; it applies to paths painted after it.
    ''' </summary>
    Private Sub AIBandesWidth(ByVal Texte As String, ByVal FileStreamOut As System.IO.StreamWriter)
        Texte = Texte & " " & "w"
        FileStreamOut.WriteLine(Texte)
    End Sub
    Private Sub AIBandesFill(ByVal FileStreamOut As System.IO.StreamWriter)
        Dim Texte As String = "f"
        FileStreamOut.WriteLine(Texte)
    End Sub
    ''' <summary>
    ''' Opens a named AI layer with a fixed options line; it pairs with AIBandesFinCalque.
    ''' </summary>
    Private Sub AIBandesEcrireNomCalque(ByVal Texte As String, ByVal FileStreamOut As System.IO.StreamWriter)
        Dim Texte2 As String = "%AI5_BeginLayer" & vbNewLine & "(" & Texte & ") Ln"
        Texte2 = Texte2 & vbNewLine & "1 1 1 1 0 0 0 79 128 255 Lb"
        FileStreamOut.WriteLine(Texte2)
    End Sub
    ''' <summary>
    ''' The colour text is written as built by the caller, with its suffix already included.
    ''' </summary>
    Private Sub AICouleur(ByVal Texte As String, ByVal FileStreamOut As System.IO.StreamWriter)

        FileStreamOut.WriteLine(Texte)

    End Sub
    ''' <summary>
    ''' Writes the XML declaration, the opening of the root svg element on a fixed 210 by 297 mm
    ''' page, and fixed defs, view and metadata blocks. The root element stays open until the caller
    ''' writes "&lt;/svg&gt;".
    ''' </summary>
    Private Sub SVGBandesEcrirePrologue(ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
        FileStreamOut.WriteLine("<!-- Created with Inkscape (http://www.inkscape.org/) -->")

        FileStreamOut.WriteLine("<svg")
        FileStreamOut.WriteLine("xmlns:dc=" & Chr(34) & "http://purl.org/dc/elements/1.1/" & Chr(34))
        FileStreamOut.WriteLine("xmlns:cc=" & Chr(34) & "http://web.resource.org/cc/" & Chr(34))
        FileStreamOut.WriteLine("xmlns:rdf=" & Chr(34) & "http://www.w3.org/1999/02/22-rdf-syntax-ns#" & Chr(34))
        FileStreamOut.WriteLine("xmlns:ENREGISTRER_CARTES_SVG=" & Chr(34) & "http://www.w3.org/2000/svg" & Chr(34))
        FileStreamOut.WriteLine("xmlns=" & Chr(34) & "http://www.w3.org/2000/svg" & Chr(34))
        FileStreamOut.WriteLine("xmlns:xlink=" & Chr(34) & "http://www.w3.org/1999/xlink" & Chr(34))
        FileStreamOut.WriteLine("xmlns:sodipodi=" & Chr(34) & "http://sodipodi.sourceforge.net/DTD/sodipodi-0.dtd" & Chr(34))
        FileStreamOut.WriteLine("xmlns:inkscape=" & Chr(34) & "http://www.inkscape.org/namespaces/inkscape" & Chr(34))
        FileStreamOut.WriteLine("width=" & Chr(34) & "210mm" & Chr(34))
        FileStreamOut.WriteLine("height=" & Chr(34) & "297mm" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & "svg2" & Chr(34))
        FileStreamOut.WriteLine("sodipodi:Version=" & Chr(34) & "0.32" & Chr(34))
        FileStreamOut.WriteLine("inkscape:Version=" & Chr(34) & "0.45.1" & Chr(34))
        FileStreamOut.WriteLine("sodipodi:docbase=" & Chr(34) & "D:\Users\utilisateur\Desktop" & Chr(34))
        FileStreamOut.WriteLine("sodipodi:docname=" & Chr(34) & "dessin.svg" & Chr(34))
        FileStreamOut.WriteLine("inkscape:output_extension=" & Chr(34) & "org.inkscape.output.svg.inkscape" & Chr(34) & ">")
        FileStreamOut.WriteLine("<defs")
        FileStreamOut.WriteLine("id=" & Chr(34) & "defs4" & Chr(34) & ">")
        FileStreamOut.WriteLine("<linearGradient")
        FileStreamOut.WriteLine("inkscape:collect=" & Chr(34) & "always" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & "linearGradient2172" & Chr(34) & ">")
        FileStreamOut.WriteLine("<stop")
        FileStreamOut.WriteLine("style=" & Chr(34) & "stop-color:#000000;stop-opacity:1;" & Chr(34))
        FileStreamOut.WriteLine("offset = " & Chr(34) & "0" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & "stop2174" & Chr(34) & " />")
        FileStreamOut.WriteLine("<stop")
        FileStreamOut.WriteLine("style =" & Chr(34) & "stop-color:#000000;stop-opacity:0;" & Chr(34))
        FileStreamOut.WriteLine("offset=" & Chr(34) & "1" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & "stop2176" & Chr(34) & " />")
        FileStreamOut.WriteLine("</linearGradient>")
        FileStreamOut.WriteLine("<linearGradient")
        FileStreamOut.WriteLine("inkscape:collect=" & Chr(34) & "always" & Chr(34))
        FileStreamOut.WriteLine("xlink:href=" & Chr(34) & "#linearGradient2172" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & "linearGradient2178" & Chr(34))
        FileStreamOut.WriteLine("x1=" & Chr(34) & "344" & Chr(34))
        FileStreamOut.WriteLine("y1=" & Chr(34) & "260.36218" & Chr(34))
        FileStreamOut.WriteLine("x2 = " & Chr(34) & "562" & Chr(34))
        FileStreamOut.WriteLine("y2=" & Chr(34) & "392.36218" & Chr(34))
        FileStreamOut.WriteLine("gradientUnits=" & Chr(34) & "userSpaceOnUse" & Chr(34) & " />")
        FileStreamOut.WriteLine("</defs>")
        FileStreamOut.WriteLine("<sodipodi:namedview")
        FileStreamOut.WriteLine("id =" & Chr(34) & "base" & Chr(34))
        FileStreamOut.WriteLine("pagecolor=" & Chr(34) & "#ffffff" & Chr(34))
        FileStreamOut.WriteLine("bordercolor=" & Chr(34) & "#666666" & Chr(34))
        FileStreamOut.WriteLine("borderopacity=" & Chr(34) & "1.0" & Chr(34))
        FileStreamOut.WriteLine("inkscape:pageopacity=" & Chr(34) & "0.0" & Chr(34))
        FileStreamOut.WriteLine("inkscape:pageshadow=" & Chr(34) & "2" & Chr(34))
        FileStreamOut.WriteLine("inkscape:zoom=" & Chr(34) & "1" & Chr(34))
        FileStreamOut.WriteLine("inkscape:cx=" & Chr(34) & "375" & Chr(34))
        FileStreamOut.WriteLine("inkscape:cy=" & Chr(34) & "520" & Chr(34))
        FileStreamOut.WriteLine("inkscape:document-units=" & Chr(34) & "px" & Chr(34))
        FileStreamOut.WriteLine("inkscape:current-layer=" & Chr(34) & "layer1" & Chr(34))
        FileStreamOut.WriteLine("inkscape:window-width=" & Chr(34) & "1280" & Chr(34))
        FileStreamOut.WriteLine("inkscape:window-height=" & Chr(34) & "974" & Chr(34))
        FileStreamOut.WriteLine("inkscape:window-x=" & Chr(34) & "-8" & Chr(34))
        FileStreamOut.WriteLine("inkscape:window-y=" & Chr(34) & "-8" & Chr(34) & " />")
        FileStreamOut.WriteLine("<metadata")
        FileStreamOut.WriteLine("id=" & Chr(34) & "metadata7" & Chr(34) & ">")
        FileStreamOut.WriteLine("<rdf:RDF>")
        FileStreamOut.WriteLine("<cc:Work")
        FileStreamOut.WriteLine("rdf:about=" & Chr(34) & "Rennodex" & Chr(34) & ">")
        FileStreamOut.WriteLine("<dc:format>image/svg+xml</dc:format>")
        FileStreamOut.WriteLine("<dc:type")
        FileStreamOut.WriteLine("rdf:resource=" & Chr(34) & "http://purl.org/dc/dcmitype/StillImage" & Chr(34) & " />")
        FileStreamOut.WriteLine("</cc:Work>")
        FileStreamOut.WriteLine("</rdf:RDF>")
        FileStreamOut.WriteLine("</metadata>")
    End Sub
    ''' <summary>
    ''' Opens a group used as a layer, with the given text as both label and id; SVGBandesFinCalque
    ''' closes it.
    ''' </summary>
    Private Sub SVGBandesEcrireNomCalque(ByVal Texte As String, ByVal FileStreamOut As System.IO.StreamWriter)

        FileStreamOut.WriteLine("<g")
        FileStreamOut.WriteLine("inkscape:Label=" & Chr(34) & Texte & Chr(34))
        FileStreamOut.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamOut.WriteLine("id=" & Chr(34) & Texte & Chr(34) & ">")
    End Sub
    Private Sub SVGBandesFinCalque(ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("</g>")
    End Sub
    ''' <summary>
    ''' Non-numeric labels become horizontal 10 px text; numeric labels go to the vertical writer. Y
    ''' is negated here, and Str is used because it always writes a point as the decimal separator.
    ''' </summary>
    Private Sub SVGBandesEcrireTexte(ByVal BandeCoordXe As Double, ByVal BandeCoordYe As Double, ByVal TexteLegende As String, ByVal FileStreamOut As System.IO.StreamWriter)
        If IsNumeric(TexteLegende) = False Then
            Dim FontSizeN As Integer = 10
            BandeCoordYe = SVGBandesRetournerCoordY(BandeCoordYe)
            FileStreamOut.WriteLine("<text")
            FileStreamOut.WriteLine("xml:space=" & Chr(34) & "preserve" & Chr(34))
            ' Mid$ removes the leading space Str adds to non-negative numbers, so 10 gives "10".
            FileStreamOut.WriteLine("style=" & Chr(34) & "font-size:" & Mid$(Str(FontSizeN), 2) & "px;font-style:normal;font-weight:normal;fill:#000000;fill-opacity:1;stroke:none;stroke-width:1px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1;font-family:Arial" & Chr(34))
            ' Str keeps that leading space in the coordinates, so 300 is written as " 300".
            FileStreamOut.WriteLine("x=" & Chr(34) & Str(BandeCoordXe) & Chr(34))
            FileStreamOut.WriteLine("y=" & Chr(34) & Str(BandeCoordYe) & Chr(34))
            FileStreamOut.WriteLine("id=" & Chr(34) & "texte" & Chr(34))
            FileStreamOut.WriteLine("sodipodi:linespacing=" & Chr(34) & "125%" & Chr(34) & "><tspan")
            FileStreamOut.WriteLine("sodipodi:role=" & Chr(34) & "line" & Chr(34))
            FileStreamOut.WriteLine("id=" & Chr(34) & "tspan2162" & Chr(34))
            FileStreamOut.WriteLine("x=" & Chr(34) & Str(BandeCoordXe) & Chr(34))
            ' SecurityElement.Escape turns &, <, >, quotes and apostrophes into entities, so the
            ' label cannot break the XML.
            FileStreamOut.WriteLine("y=" & Chr(34) & Str(BandeCoordYe) & Chr(34) & ">" & System.Security.SecurityElement.Escape(TexteLegende) & "</tspan></text>")
        Else
            SVGBandesEcrireTexteVertical(BandeCoordXe, BandeCoordYe, TexteLegende, FileStreamOut)
        End If

    End Sub
    ''' <summary>
    ''' Converts a flipped coordinate back to SVG's downward Y axis by negation: -300 becomes 300.
    ''' </summary>
    Private Function SVGBandesRetournerCoordY(ByVal CoordonneeY As Double) As Double
        CoordonneeY = CoordonneeY * -1
        Dim RetournerCoordY As Double = CoordonneeY

        SVGBandesRetournerCoordY = RetournerCoordY

    End Function
    ''' <summary>
    ''' Writes "op x, y " with no line break, so the points of one path build up inside the open d
    ''' attribute; (50, -300, "L") gives "L 50, 300 ".
    ''' </summary>
    Private Sub SVGBandesCalculCoord(ByVal BandeCoordX As Long, ByVal BandeCoordY As Long, ByVal TypeCoord As String, ByVal FileStreamOut As System.IO.StreamWriter)
        BandeCoordY = SVGBandesRetournerCoordY(BandeCoordY)

        Dim Texte As String

        Dim BandeCoordXTexte As String = BandeCoordX.ToString
        BandeCoordXTexte = Replace(BandeCoordXTexte, ",", ".")
        Dim BandeCoordYTexte As String = BandeCoordY.ToString
        BandeCoordYTexte = Replace(BandeCoordYTexte, ",", ".")
        Texte = TypeCoord & " " & BandeCoordXTexte & ", " & BandeCoordYTexte & " "
        FileStreamOut.Write(Texte)
    End Sub
    ''' <summary>
    ''' Starts a filled path: the element, its style line, then an open d attribute that the
    ''' coordinate calls and one of the EndPath helpers complete.
    ''' </summary>
    Private Sub SVGBandesBeginPath(ByVal CouleurSurfaceRegion As String, ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("<path")

        SVGBandesEcrireStyle(CouleurSurfaceRegion, FileStreamOut)

        FileStreamOut.Write("d=" & Chr(34))
    End Sub
    ''' <summary>
    ''' Same sequence as SVGBandesBeginPath, but with an outline-only style.
    ''' </summary>
    Private Sub SVGBandesBeginPathContour(ByVal CouleurContourRegion As String, ByVal EpaisseurContour As String, ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine("<path")

        SVGBandesEcrireStyleContour(CouleurContourRegion, EpaisseurContour, FileStreamOut)

        FileStreamOut.Write("d=" & Chr(34))
    End Sub
    ''' <summary>
    ''' No fill, with the stroke colour and the given width in px.
    ''' </summary>
    Private Sub SVGBandesEcrireStyleContour(ByVal CouleurContourRegion As String, ByVal EpaisseurContour As String, ByVal FileStreamOut As System.IO.StreamWriter)
        Dim CouleurHexa As String = SVGBandesCouleurHexa(CouleurContourRegion)
        FileStreamOut.WriteLine("style=" & Chr(34) & "fill:none;fill-rule:evenodd;stroke:#" & CouleurHexa & ";stroke-width:" & EpaisseurContour & "px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1" & Chr(34))
    End Sub
    ''' <summary>
    ''' Fill colour only, no stroke.
    ''' </summary>
    Private Sub SVGBandesEcrireStyle(ByVal CouleurSurfaceRegion As String, ByVal FileStreamOut As System.IO.StreamWriter)
        Dim CouleurHexa As String = SVGBandesCouleurHexa(CouleurSurfaceRegion)
        FileStreamOut.WriteLine("style=" & Chr(34) & "fill:#" & CouleurHexa & ";fill-rule:evenodd;stroke:none;stroke-width:0.2px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1" & Chr(34))
    End Sub
    ''' <summary>
    ''' Closes the subpath and the d attribute, then writes an escaped id of the form "name  n°N"
    ''' and ends the element.
    ''' </summary>
    Private Sub SVGBandesEndPathBande(ByVal FileStreamOut As System.IO.StreamWriter, ByVal Note As String, ByVal nEnr As Long)
        FileStreamOut.WriteLine(" z " & Chr(34))
        FileStreamOut.WriteLine("id =" & Chr(34) & System.Security.SecurityElement.Escape(Note) & "  n°" & nEnr.ToString & Chr(34) & " />")
    End Sub
    ''' <summary>
    ''' Closes a contour or polygon path with an empty id.
    ''' </summary>
    Private Sub SVGBandesEndPath(ByVal FileStreamOut As System.IO.StreamWriter)
        FileStreamOut.WriteLine(" z" & Chr(34))
        FileStreamOut.WriteLine("id =" & Chr(34) & Chr(34) & " />")
    End Sub
    ''' <summary>
    ''' Parses "r g b suffix" colour text with fractions into six hex digits. For "0.5 1 1 Xa": the
    ''' first space is at 4, so Val("0.5 ") is 0.5, times 255 is 127.5, and Hex$ rounds it to 128,
    ''' giving "80". The next fields give "FF" twice, so the result is "80FFFF".
    ''' </summary>
    Private Function SVGBandesCouleurHexa(ByVal Couleur As String) As String

        Dim Cp As Integer
        Dim CouleurHexa As String

        'rouge
        Cp = InStr(2, Couleur, " ")

        Dim Cr As Double
        If Cp > 0 Then
            Cr = Val(Mid$(Couleur, 1, Cp))
            Cr = 255 * Cr
        Else
            Cr = 0
        End If
        ' Values are clamped to 0..255 so each component yields one or two hex digits.
        If Cr < 0 Then Cr = 0
        If Cr > 255 Then Cr = 255
        Dim r As String = Hex$(Cr)
        ' Single digits are zero-padded, so 10 gives "0A".
        If Len(r) = 1 Then r = "0" & r

        'vert
        Cp = Cp + 1
        Dim Cp2 As Integer = InStr(Cp, Couleur, " ")

        Dim Cv As Double
        ' A missing separator after this field makes Cp2 - Cp zero or negative, and the component
        ' falls back to 0.
        If Cp2 - Cp > 0 Then
            Cv = Val(Mid$(Couleur, Cp, (Cp2 - Cp)))
            Cv = 255 * Cv
        Else
            Cv = 0
        End If
        If Cv < 0 Then Cv = 0
        If Cv > 255 Then Cv = 255
        Dim v As String = Hex$(Cv)
        If Len(v) = 1 Then v = "0" & v

        'bleu
        Cp = Cp2 + 1
        ' Blue needs a following space too, which the trailing colour suffix supplies.
        Cp2 = InStr(Cp, Couleur, " ")

        Dim Cb As Double
        If Cp2 - Cp > 0 Then
            Cb = Val(Mid$(Couleur, Cp, (Cp2 - Cp)))
            Cb = 255 * Cb
        Else
            Cb = 0
        End If
        If Cb < 0 Then Cb = 0
        If Cb > 255 Then Cb = 255
        Dim b As String = Hex$(Cb)
        If Len(b) = 1 Then b = "0" & b
        CouleurHexa = (r) & (v) & (b)

        SVGBandesCouleurHexa = CouleurHexa
    End Function
    ''' <summary>
    ''' Draws a numeric label turned -90 degrees. The group is translated to (x + 10, -y), and the
    ''' text sits at its origin at size 8, so x 95 and y -300 give "translate( 105, 300)".
    ''' </summary>
    Private Sub SVGBandesEcrireTexteVertical(ByVal BandeCoordXe As Double, ByVal BandeCoordYe As Double, ByVal TexteLegende As String, ByVal FileStreamOut As System.IO.StreamWriter)

        BandeCoordYe = SVGBandesRetournerCoordY(BandeCoordYe)
        FileStreamOut.WriteLine("<g transform=" & Chr(34) & "translate(" & Str(BandeCoordXe + 10) & "," & Str(BandeCoordYe) & ")" & Chr(34) & " >")
        FileStreamOut.WriteLine("<text")

        FileStreamOut.WriteLine("x=" & Chr(34) & "0" & Chr(34))
        FileStreamOut.WriteLine("y=" & Chr(34) & "0" & Chr(34))

        FileStreamOut.WriteLine("transform=" & Chr(34) & "rotate(-90)" & Chr(34))
        FileStreamOut.WriteLine("fill=" & Chr(34) & "black" & Chr(34))
        FileStreamOut.WriteLine("font-size=" & Chr(34) & "8" & Chr(34))
        FileStreamOut.WriteLine("font-family=" & Chr(34) & "Arial" & Chr(34))

        FileStreamOut.WriteLine(">" & TexteLegende & "</text>")
        FileStreamOut.WriteLine("</g>")
    End Sub

End Module
