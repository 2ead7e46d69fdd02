' Writes Adobe Illustrator PostScript layers for two kinds of map. The first draws straight links
' between unit points for the pairs listed in a coadjacency string. The second draws each place as
' two half-disks, the lower half for the first selected variable and the upper half for the
' second, followed by a matching legend layer. Every routine writes through the shared
' FileStreamAI writer: C20a_CerclesMultiplesPostTracer opens it, writes the prologue, map frame,
' half-disk layer, legend and trailer, and closes it in a Finally block, while
' C13a_ChoroSqueletteTracerPost writes into a writer that must already be open.
' EcrireDemiCerclePost and EcrireDemiCirconferencePost turn a centre and radius into
' quarter-circle Bezier paths rounded to one decimal, and Option Strict Off is what allows the
' late-bound Controle.checked read in the legend.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module Postscript

#Region "Carto tracer sur fond choro"

    ' ---------------------------------------------------------------------------------------------------
    ' But : tracer chorolignes sur le fond carto choix utilisateur dans listbox9 
    ' ---------------------------------------------------------------------------------------------------
    Public Sub C13a_ChoroSqueletteTracerPost()

        ' constantes
        Dim TexteZZ As String = ""
        ' The layer name comes from resource R104 and is passed through TexteAIRecoder together
        ' with the layer header, so the name is recoded the same way as every other AI text
        ' written here.
        TexteZZ = RechercheResource("R104") ' Carte Coadjacences
        Dim TexteEcrireAI As String = "%AI5_BeginLayer" & vbNewLine & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine & "(" & TexteZZ & ") Ln"
        TexteEcrireAI = TexteAIRecoder(TexteEcrireAI)
        FileStreamAI.WriteLine(TexteEcrireAI)
        TexteEcrireAI = "0 0 0 XA"
        FileStreamAI.WriteLine(TexteEcrireAI)

        ' identifier les cartes situées "en dessous" impliquées dans une chorolignes
        ' on utilise double array : representation XY des cartes (numéro et coordonnées XY)
        Dim NumeroUnites As Int64
        Dim NetudeEnCours As Long
        Dim Xunites As Long
        Dim Yunites As Long
        Dim LigneEnCours As String
        Dim LigneCoadja As String
        Dim LigneCoadjaTotale As String
        Dim AntEnCoursPosition As Long
        Dim PostEnCoursPosition As Long
        Dim IdentResearchAnt As String
        Dim IdentResearchPost As String
        Dim ReferentCoadjacence As String
        Dim TexteData As String, TextePostscriptFinal As String, Texte2 As String

        ' definir dimensions tableaux XY
        Dim NombreUnites As Int64 = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ' Both arrays are sized NombreUnites + 1 so that units occupy indexes 1 to NombreUnites,
        ' matching DataCalque numbering; index 0 is left unfilled by the loop below.
        Dim IdentUnite(NombreUnites) As String
        Dim CoordUnites(NombreUnites) As System.Drawing.PointF

        ' assigner idents et coordonnées postscript centroides 
        With FondAI(CalqueCarteCercle)
            ' Copies each unit's identifier and its first AI coordinate into parallel arrays, so
            ' that a coadjacency identifier can later be turned into a drawing point with a single
            ' IndexOf lookup on IdentUnite and the same index into CoordUnites.
            For NumeroUnites = 1 To NombreUnites
                With .DataCalque(NumeroUnites)
                    IdentUnite(NumeroUnites) = .Iden
                    ' postscript reference is lower left corner of the layer 
                    CoordUnites(NumeroUnites) = .CoordAI(1)
                End With
            Next NumeroUnites
        End With

        ' boucle: balayer coadjacences + repérer dans double array (IdentUnit, CoordUnit) > tracer ligne postscript
        LigneCoadjaTotale = CoadjacencesChoro(nCartesCoadjacencesChoro)

        ' sauter le nom de la carte et un &
        Xunites = InStr(1, LigneCoadjaTotale, "&") + 1
        ' The coadjacency string is read as "name&count#ant§post§ref#ant§post§ref#..."; everything
        ' up to and including the first "&" is dropped, so "Carte&2#A§B§0#C§D§ 1#" becomes
        ' "2#A§B§0#C§D§ 1#".
        LigneCoadjaTotale = Mid(LigneCoadjaTotale, Xunites)
        ' identifier nombre de coadjacences total 
        Xunites = InStr(1, LigneCoadjaTotale, "#")
        ' The number before the first "#" drives the loop; the string must contain that "#" and at
        ' least that many "#"-terminated records, and Val gives 0 for a non-numeric prefix so no
        ' link is drawn. In the example the count is 2 and the remainder is "A§B§0#C§D§ 1#".
        Dim nCoadjaChoroTotal As Long = Val(Mid(LigneCoadjaTotale, 1, Xunites - 1))
        ' boucler chaque coadja
        LigneCoadjaTotale = Mid(LigneCoadjaTotale, Xunites + 1)
        ' boucle
        For NetudeEnCours = 1 To nCoadjaChoroTotal
            ' extraire ligne coadja stat
            Xunites = InStr(1, LigneCoadjaTotale, "#")
            ' Each record is cut at the next "#"; in the example the first pass takes "A§B§0", and
            ' the remainder shrinks to "C§D§ 1#" at the end of this iteration.
            LigneCoadja = Mid(LigneCoadjaTotale, 1, Xunites - 1)
            ' extraire codagents + referent + symbo  
            Yunites = InStr(1, LigneCoadja, "§")
            ' The first "§" field is the identifier of the first unit and the second field the
            ' identifier of the second unit; everything after the second "§" is the referent.
            IdentResearchAnt = Mid(LigneCoadja, 1, Yunites - 1)
            LigneCoadja = Mid(LigneCoadja, Yunites + 1)
            Yunites = InStr(1, LigneCoadja, "§")
            IdentResearchPost = Mid(LigneCoadja, 1, Yunites - 1)
            ' LTrim drops leading spaces only, so a referent written as " 1" still compares equal
            ' to "1" below.
            ReferentCoadjacence = LTrim(Mid(LigneCoadja, Yunites + 1))
            ' passer à la coadja suivante
            LigneCoadjaTotale = Mid(LigneCoadjaTotale, Xunites + 1)

            ' chercher identité unité antérieure et identité unité postérieure
            ' voir si codagent1 correspond à une unite EnCoursAI
            AntEnCoursPosition = -1
            ' IndexOf returns -1 when an identifier is absent, and a link is drawn only when both
            ' identifiers are units of this layer; pairs touching other units are skipped without
            ' output.
            AntEnCoursPosition = System.Array.IndexOf(IdentUnite, IdentResearchAnt)
            PostEnCoursPosition = -1
            PostEnCoursPosition = System.Array.IndexOf(IdentUnite, IdentResearchPost)
            If AntEnCoursPosition > -1 And PostEnCoursPosition > -1 Then

                ' postscript act
                If ReferentCoadjacence = "0" Then
                    ' Referent "0" gives a thick 1.5 stroke and "1" a thin 0.6 stroke; any other
                    ' referent leaves LigneEnCours as it was for the previous drawn pair.
                    LigneEnCours = "1.5 w"
                ElseIf ReferentCoadjacence = "1" Then
                    LigneEnCours = "0.6 w"
                End If
                ' The width line is written before the path so it applies to the stroke that
                ' follows.
                FileStreamAI.WriteLine(LigneEnCours)
                ' The link is one AI path: "m" moves to the first unit's point, "l" draws to the
                ' second, and " S" strokes it. Coordinates are rounded to four decimals and Str
                ' puts a leading space before non-negative numbers, so point (120.5, 80) becomes "
                ' 120.5  80 m".
                Dim XpostscriptTotalLigne As Double = CoordUnites(AntEnCoursPosition).X
                Dim YpostscriptTotalLigne As Double = CoordUnites(AntEnCoursPosition).Y
                TexteData = Str(System.Math.Round(XpostscriptTotalLigne, 4)) & " " & Str(System.Math.Round(YpostscriptTotalLigne, 4)) & " m"
                FileStreamAI.WriteLine(TexteData)
                XpostscriptTotalLigne = CoordUnites(PostEnCoursPosition).X
                YpostscriptTotalLigne = CoordUnites(PostEnCoursPosition).Y
                TexteData = Str(System.Math.Round(XpostscriptTotalLigne, 4)) & " " & Str(System.Math.Round(YpostscriptTotalLigne, 4)) & " l"
                FileStreamAI.WriteLine(TexteData)
                TexteData = " S"
                FileStreamAI.WriteLine(TexteData)

                ' avec réseau : ecrire les coadjacences dans le fichier des attributs
                Texte2 = ""
                ' With the newer format each drawn link is followed by a note attribute "ant -
                ' post" naming its two units; with VieuxPostscript set only the path is written.
                If Not VieuxPostscript Then
                    Texte2 = IdentResearchAnt & " - " & IdentResearchPost
                    Texte2 = "/AdobeNoteAttribute (" & Texte2 & ") XT"
                    Texte2 = TexteAIRecoder(Texte2)
                    FileStreamAI.WriteLine(Texte2)
                End If

            End If

        Next NetudeEnCours

        ' "LB" and the end-layer marker close the layer opened at the start; they come after the
        ' loop so every link path falls inside that layer.
        TextePostscriptFinal = "%AI5_EndLayer--"
        TextePostscriptFinal = "LB" & vbNewLine & TextePostscriptFinal
        FileStreamAI.WriteLine(TextePostscriptFinal)

    End Sub

    ' ----------------------------------------------------------------------------------------------
    ' But : Créer une carte de communes en cercles multiples avec secteurs valeurs positives et négatives
    ' ----------------------------------------------------------------------------------------------
    Private Sub C20a_CerclesMultiplesPostTracer()

        ' définir couleurs des pinceaux
        Dim CoulPinceauPositif As String
        Dim CoulPinceauNegatif As String
        Dim CoulPinceauFond As String

        ' Brush 1 fills the positive (lower) half and brush 2 the negative (upper) half; white,
        ' converted by CouleurGdiToPostscriptContours, is the outline colour used for the
        ' half-circle borders.
        CoulPinceauNegatif = PinceauxChoroPost(2)
        CoulPinceauPositif = PinceauxChoroPost(1)
        CoulPinceauFond = CouleurGdiToPostscriptContours(Color.White)

        ' --------------------------------------------------
        ' Définir fichier d'écriture postscript Illustrator
        ' --------------------------------------------------
        Dim FichierIllustration As String = NommerFichierIllustration()
        ' An empty file name ends the routine before any file is created, so none of the layers,
        ' the legend or the trailer are written.
        If FichierIllustration = "" Then Exit Sub
        ' FileStreamAI is module-wide; the Try/Finally closes it even if a later step throws, and
        ' C20b_CerclesMultiplesPostLegende writes into this same open file.
        FileStreamAI = New StreamWriter(FichierIllustration)
        Try
        TexteAIEcrirePrologue()
        CarteHabillagePost()

        ' --------------------------------------------------
        ' Ecrire les cercles multiples par boucle
        ' --------------------------------------------------
        ' couleur libelles
        Dim TexteLibelle As String = LireDonnees.Fform1.ListBox4.SelectedItems(0)
        ' The layer name joins the first two ListBox4 selections with " // ", so at least two
        ' items must be selected for SelectedItems(1) to exist.
        TexteLibelle = TexteLibelle + " // " + LireDonnees.Fform1.ListBox4.SelectedItems(1)

        Dim TexteEcrireAI As String = "%AI5_BeginLayer" & vbNewLine & "1 1 1 1 0 0 0 79 128 255 Lb" & vbNewLine & "(" & TexteLibelle & ") Ln"
        TexteEcrireAI = TexteAIRecoder(TexteEcrireAI)
        FileStreamAI.WriteLine(TexteEcrireAI)

        ' commencer par les petits cerles (stat) 
        Dim Net As Int64
        Dim LigneEcrireAI As String
        Dim Cercle As Int64
        Dim RayonCercleProp As Double
        Dim ValeurStatCercleEnCours As Double
        Dim TextePostscriptFinal As String
        Dim TexteAttributFinal As String
        Dim TexteValeurStat As String

        ' Entries are written from the last index down to 1, so index 0 is never drawn and
        ' lower-index entries come later in the file, painting over earlier ones.
        For Net = UBound(CarteEnCerclesMultiples) To 1 Step -1

            With CarteEnCerclesMultiples(Net)

                ' postscript act
                LigneEcrireAI = "0.6 w"
                ' One 0.6 width is set per place and serves both halves and both outlines, since
                ' nothing inside the inner loop writes another width.
                FileStreamAI.WriteLine(LigneEcrireAI)

                ' Pass 1 draws the lower half with radius RayonCercleAI(1) and the positive
                ' colour, pass 2 the upper half with RayonCercleAI(2) and the negative colour;
                ' both use the same centre, so the halves meet on a horizontal diameter.
                For Cercle = 1 To 2

                    ' couleur rempli: 1=positif / 2=négatif
                    If Cercle = 1 Then
                        LigneEcrireAI = CoulPinceauPositif
                    ElseIf Cercle = 2 Then
                        LigneEcrireAI = CoulPinceauNegatif
                    End If
                    FileStreamAI.WriteLine(LigneEcrireAI)

                    ' reprendre protocole réservé aux CerclesMultiples postscript
                    RayonCercleProp = .RayonCercleAI(Cercle)
                    ValeurStatCercleEnCours = .ValeurStatCercle(Cercle)
                    ' postscript legende 
                    TextePostscriptFinal = ""
                    ' EcrireDemiCerclePost returns a closed half-disk path in
                    ' TextePostscriptFinal, which the "f" line then fills.
                    EcrireDemiCerclePost(TextePostscriptFinal, RayonCercleProp, .CoordCercleAI.X, .CoordCercleAI.Y, Cercle)
                    ' postscript act
                    FileStreamAI.WriteLine(TextePostscriptFinal)
                    ' postscript act
                    LigneEcrireAI = "f"
                    FileStreamAI.WriteLine(LigneEcrireAI)

                    ' écrire attribut par demi-cercle
                    If Not VieuxPostscript Then

                        ValeurStatCercleEnCours = .ValeurStatCercle(Cercle)
                        ' coder var
                        TexteValeurStat = LireDonnees.Fform1.ListBox4.SelectedItems(Cercle - 1)
                        TexteValeurStat = TexteAIRecoder(TexteValeurStat)
                        ' fixer legende totale
                        TexteAttributFinal = ""
                        ' -1.0E+99 is tested as a marker: such a half gets the R239 resource text
                        ' in its note instead of a number. Otherwise a value of 12.34567 is
                        ' written as "[var=  12.3457]" after the identifier and name, because Str
                        ' adds a leading space.
                        If ValeurStatCercleEnCours = -1.0E+99 Then
                            TexteAttributFinal = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " " & RechercheResource("R239") & ") XT"
                        Else
                            TexteAttributFinal = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " [" & TexteValeurStat & "= " & Str(System.Math.Round(ValeurStatCercleEnCours, 4)) & "]) XT"
                        End If
                        ' coder
                        TexteAttributFinal = TexteAIRecoder(TexteAttributFinal)
                        ' postscript act
                        FileStreamAI.WriteLine(TexteAttributFinal)

                        ' After the fill, the border is drawn as a separate path in the background
                        ' colour and stroked with "S"; the same note is written before and after
                        ' this border path.
                        LigneEcrireAI = CoulPinceauFond
                        FileStreamAI.WriteLine(LigneEcrireAI)

                        ' ecrire topo instruction
                        Dim RayonCercleProp1 As Double = .RayonCercleAI(1)
                        Dim RayonCercleProp2 As Double = .RayonCercleAI(2)
                        TextePostscriptFinal = ""
                        ' EcrireDemiCirconferencePost receives both radii so it can also stroke
                        ' the part of the diameter where this half reaches past the other; a half
                        ' that is not strictly larger gets only its arc.
                        EcrireDemiCirconferencePost(TextePostscriptFinal, RayonCercleProp1, RayonCercleProp2, .CoordCercleAI.X, .CoordCercleAI.Y, Cercle)
                        ' postscript act
                        FileStreamAI.WriteLine(TextePostscriptFinal)
                        LigneEcrireAI = "S"
                        FileStreamAI.WriteLine(LigneEcrireAI)
                        ' postscript act
                        FileStreamAI.WriteLine(TexteAttributFinal)

                    End If

                Next Cercle

            End With

        Next Net

        TextePostscriptFinal = "%AI5_EndLayer--"
        TextePostscriptFinal = "LB" & vbNewLine & TextePostscriptFinal
        FileStreamAI.WriteLine(TextePostscriptFinal)

        ' ajouter header legende
        C20b_CerclesMultiplesPostLegende()

        ' The trailer goes last, after the legend layer, and the Finally block then closes the
        ' writer.
        TexteAIEcrireTrailer()
        Finally
        FileStreamAI.Close()
        End Try

    End Sub

    ' But :  ecrire les deux demi-cercles en postscript
    Private Sub EcrireDemiCirconferencePost(ByRef Texte As String _
                                            , ByVal RayonEnCours1 As Double _
                                            , ByVal RayonEnCours2 As Double _
                                            , ByVal XX As Double _
                                            , ByVal YY As Double _
                                            , ByVal Couleur As Long)

        ' courbes bezier et décalage entre lignes de base séquences
        Dim RayonEnCours As Double
        Dim Eloignement As Double
        Dim Droitemonte As Double
        Dim TextePostscriptPartie1 As String
        Dim TextePostscriptPartie2 As String
        Dim TextePostscriptPartie3 As String
        Dim TextePostscriptPartie4 As String
        Dim TextePostscriptPartieX As String
        Dim TextePostscriptPartieY As String
        Dim TextePostscriptPartieZ As String
        Dim TextePostscriptExtend As String
        Dim TextePostscriptPartieQ As String, TextePostscriptPartieS As String
        Dim ExtendCarre As Boolean = False

        ' Couleur 1 selects the lower arc with RayonEnCours1 and Couleur 2 the upper arc with
        ' RayonEnCours2. ExtendCarre is set only when the drawn half is strictly larger than the
        ' other. Any other Couleur leaves the radius at 0 and appends nothing to Texte.
        Select Case Couleur

            Case 1

                RayonEnCours = RayonEnCours1
                If RayonEnCours1 > RayonEnCours2 Then ExtendCarre = True

            Case 2

                RayonEnCours = RayonEnCours2
                If RayonEnCours2 > RayonEnCours1 Then ExtendCarre = True

        End Select

        ' 0.5523 is the usual handle-length factor for approximating a quarter circle with one
        ' cubic Bezier. Because 0.4477 = 1 - 0.5523, bottom + 0.4477r equals centre - 0.5523r. The
        ' caller's YY is the circle centre, and after the subtraction YY is its bottom point; for
        ' r = 10 the handles sit 5.523 from each quarter's end point.
        Eloignement = 0.5523 * RayonEnCours
        Droitemonte = 0.4477 * RayonEnCours

        ' fixer valeur Y base = sommet cercle - rayon
        YY = YY - RayonEnCours

        ' coder coordonnées points centraux
        TextePostscriptPartieX = Str(System.Math.Round(XX + Eloignement, 1))
        ' The four endpoints are bottom (XX, YY), right (XX+r, YY+r), top (XX, YY+2r) and left
        ' (XX-r, YY+r). Partie4 runs bottom to right, Partie3 right to top, Partie2 top to left
        ' and Partie1 left to bottom. Each "c" line holds two control points and an end point, and
        ' starts from the current point.
        TextePostscriptPartieY = Str(System.Math.Round(YY, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + Droitemonte, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + RayonEnCours, 1))
        TextePostscriptPartie4 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"
        TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours + Eloignement, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX + Eloignement, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartie3 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"
        TextePostscriptPartieX = Str(System.Math.Round(XX - Eloignement, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + RayonEnCours + Eloignement, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + RayonEnCours, 1))
        TextePostscriptPartie2 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"
        TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + Droitemonte, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX - Eloignement, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY, 1))
        TextePostscriptPartie1 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"

        Select Case Couleur

            Case 1

                ' ajouter if pour extender carre
                If ExtendCarre Then
                    ' The lower outline starts on the diameter at XX - r2 (XX - r1 - (r2 - r1))
                    ' and runs out to the arc's left end XX - r1. With r1 = 10, r2 = 6 and XX = 0,
                    ' it moves to -6, draws a line to -10, arcs under to +10, then draws a line
                    ' back in to +6, stroking the diameter stretch that only the larger lower half
                    ' borders.
                    TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                    TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours, 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l" & vbNewLine
                Else
                    ' Without extension the path starts directly at the arc's left end and the
                    ' diameter is not stroked.
                    TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours, 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                End If

                ' Partie1 then Partie4 run left, bottom, right to give the lower semicircle; Texte
                ' is appended to, not replaced, and no closing line crosses the diameter.
                Texte = Texte & TextePostscriptPartie1 & vbNewLine & TextePostscriptPartie4

                If ExtendCarre Then
                    Texte = Texte & vbNewLine
                    ' XX + r1 + (r2 - r1) works out to XX + r2, the end of the smaller upper
                    ' half's diameter.
                    TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l"
                End If

            Case 2

                ' ajouter if pour extender carre
                If ExtendCarre Then
                    ' The upper outline mirrors the lower one: it starts at XX + r1 (XX + r2 - (r2
                    ' - r1)), draws a line out to XX + r2, arcs over the top to XX - r2, and the
                    ' final line comes back in to XX - r1.
                    TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                    TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours, 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l" & vbNewLine
                Else
                    TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours, 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                End If

                ' Partie3 then Partie2 run right, top, left to give the upper semicircle.
                Texte = Texte & TextePostscriptPartie3 & vbNewLine & TextePostscriptPartie2

                If ExtendCarre Then
                    Texte = Texte & vbNewLine
                    TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                    Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l"

                End If

        End Select

    End Sub

    ' But :  ecrire les deux demi-cercles en postscript
    Private Sub EcrireDemiCerclePost(ByRef Texte As String _
                                        , ByVal RayonEnCours As Double _
                                        , ByVal XX As Double _
                                        , ByVal YY As Double _
                                        , ByVal Couleur As Long)

        ' courbes bezier et décalage entre lignes de base séquences
        Dim Eloignement As Double = 0.5523 * RayonEnCours
        ' Builds the same four Bezier quarters as EcrireDemiCirconferencePost but from a single
        ' radius, and assigns Texte instead of appending to it; YY enters as the centre and
        ' becomes the bottom point below.
        Dim Droitemonte As Double = 0.4477 * RayonEnCours
        Dim TextePostscriptPartie1 As String
        Dim TextePostscriptPartie2 As String
        Dim TextePostscriptPartie3 As String
        Dim TextePostscriptPartie4 As String
        Dim TextePostscriptPartieX As String
        Dim TextePostscriptPartieY As String
        Dim TextePostscriptPartieZ As String
        Dim TextePostscriptExtend As String
        Dim TextePostscriptPartieQ As String, TextePostscriptPartieS As String

        ' fixer valeur Y base = sommet cercle - rayon
        YY = YY - RayonEnCours

        ' ----------------
        ' P1 Ecrire première série postscript
        ' ----------------
        TextePostscriptPartieX = Str(System.Math.Round(XX + Eloignement, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + Droitemonte, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + RayonEnCours, 1))
        TextePostscriptPartie4 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ _
                                    & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"

        ' ----------------
        ' P2 : voir si finalement courbes bezier fitte les cercles reels
        ' ----------------
        TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours + Eloignement, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX + Eloignement, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartie3 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ _
                                    & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"

        '' ----------------
        '' P3 : nouveau vecteur initial
        '' ----------------
        TextePostscriptPartieX = Str(System.Math.Round(XX - Eloignement, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + 2 * RayonEnCours, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY + RayonEnCours + Eloignement, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY + RayonEnCours, 1))
        TextePostscriptPartie2 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ _
                                    & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"

        '' ----------------
        '' P4 : nouveau vecteur initial
        '' ----------------
        TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours, 1))
        TextePostscriptPartieY = Str(System.Math.Round(YY + Droitemonte, 1))
        TextePostscriptPartieZ = Str(System.Math.Round(XX - Eloignement, 1))
        TextePostscriptExtend = Str(System.Math.Round(YY, 1))
        TextePostscriptPartieQ = Str(System.Math.Round(XX, 1))
        TextePostscriptPartieS = Str(System.Math.Round(YY, 1))
        TextePostscriptPartie1 = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & TextePostscriptPartieZ _
                                    & " " & TextePostscriptExtend & " " & TextePostscriptPartieQ & " " & TextePostscriptPartieS & " c"

        Select Case Couleur

            Case 2

                ' Couleur 2 gives the upper half-disk: it moves to the right end of the diameter,
                ' arcs over the top to the left end, and the "l" back to the start closes it along
                ' the diameter.
                TextePostscriptPartieX = Str(System.Math.Round(XX + RayonEnCours, 1))
                TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                Texte = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                Texte = Texte & TextePostscriptPartie3 & vbNewLine & TextePostscriptPartie2 & vbNewLine
                Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l"

            Case 1

                ' Couleur 1 gives the lower half-disk through the bottom; for r = 10 at (0, 0) it
                ' moves to -10 0, arcs to 10 0, and draws a line back to -10 0. Any other Couleur
                ' leaves Texte untouched.
                TextePostscriptPartieX = Str(System.Math.Round(XX - RayonEnCours, 1))
                TextePostscriptPartieY = Str(System.Math.Round(YY + RayonEnCours, 1))
                Texte = TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " m" & vbNewLine
                Texte = Texte & TextePostscriptPartie1 & vbNewLine & TextePostscriptPartie4 & vbNewLine
                Texte = Texte & TextePostscriptPartieX & " " & TextePostscriptPartieY & " " & " l"

        End Select

    End Sub

    ' ----------------------------------------------------------------------
    ' But : Afficher legende carte en cercles multiples en Postscript AI
    ' -----------------------------------------------------------------------
    Private Sub C20b_CerclesMultiplesPostLegende()

        ' préparer lecture
        Dim VariableCerclesMultiples As String = LireDonnees.Fform1.ListBox4.SelectedItems(VariableMaximorum - 1)
        Dim TexteLibelle As String = ""
        TexteLibelle = RechercheResource("R240") & " " & VariableCerclesMultiples
        Dim TexteEcrireAI As String = "%AI5_BeginLayer" & vbNewLine & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine & "(" & TexteLibelle & ") Ln"
        TexteEcrireAI = TexteAIRecoder(TexteEcrireAI)
        FileStreamAI.WriteLine(TexteEcrireAI)
        Dim CoumulY As Double
        Dim TexteStat As Double
        Dim XPostscript1 As Double
        Dim XPostscript2 As Double
        Dim Controles As Object
        Dim NetudeEnCours As Long
        Dim nControle As Long
        Dim Controle As Object
        Dim SauterCercle As Boolean
        Dim LigneEcrireAI As String
        Dim RayonCercleEnCours As Double
        Dim TexteData1 As String
        Dim TexteVarStatLibelle As String
        Dim TexteAttributFinal As String
        Dim TexteVarLibelle As String
        Dim TextePostscriptFinal As String

        ' definir coordonnees lorsqu"il y a une choro 
        Select Case TypeCarteEnCours

            ' For these two map types the legend starts at LegendeLastYPost instead of the top of
            ' all layers; only in the other case is the dataset identity written first.
            Case "Choro+Cercles", "CerclesColores"

                CoumulY = LegendeLastYPost

            Case Else

                ' se baser sur zone cercles multiples
                CoumulY = System.Math.Round(YmaxTousCalques, 4)

                ' ecrire identite dataset
                IdentiteEcrireTextePost(FileStreamAI)

        End Select

        ' coder futur
        TexteStat = System.Math.Round(XmaxTousCalques + 20, 4)

        ' ecrire texte 
        TexteAIEcrire(TexteStat, CoumulY, TexteAIRecoder(VariableCerclesMultiples), FileStreamAI, 10)

        ' vars auxiliaires coordonnees
        Dim RayonCercleInit As Double = LegendeCarteCercle(0).RayonCercleAI
        ' The first legend circle's radius r0 sets the layout: the title sits at X =
        ' XmaxTousCalques + 20, the first row is 1.2·r0 lower, circles are centred r0 right of X,
        ' and the text columns start 1.3·r0 further right. With r0 = 20 and X = 520, the centre is
        ' at 540, values are right-justified at 606 and names start at 616.
        CoumulY = CoumulY - RayonCercleInit * 1.2

        ' coder futur
        XPostscript1 = TexteStat + RayonCercleInit
        XPostscript2 = XPostscript1 + RayonCercleInit * 1.3

        Controles = LireDonnees.Fform1.Panel7.Controls

        ' La boucle pour les 6 cercles
        For NetudeEnCours = 0 To 5

            ' sauter légende extra (un chiffre sur trois)
            SauterCercle = False
            nControle = -1
            ' Only controls at enumeration positions 0, 3, 6 and so on can match, because
            ' nControle / 3 is a floating division equal to the whole number NetudeEnCours only
            ' for multiples of three. Legend circle k is dropped when control 3k is unchecked, and
            ' is drawn when Panel7 has no such control.
            For Each Controle In Controles
                nControle = nControle + 1
                If NetudeEnCours = nControle / 3 Then
                    If Controle.checked = False Then SauterCercle = True
                    Exit For
                End If
            Next

            If SauterCercle = False Then

                ' COULEURS
                With LegendeCarteCercle(NetudeEnCours)

                    ' Each circle writes its own disk and outline colours, then a 0.4 width when
                    ' Disque is set and 0.8 otherwise.
                    FileStreamAI.WriteLine(.CouleurDisquePost)
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    If .Disque Then
                        LigneEcrireAI = "0.4 w"
                    Else
                        LigneEcrireAI = "0.8 w"
                    End If
                    FileStreamAI.WriteLine(LigneEcrireAI)

                    ' POSTSCRIPT cercle
                    RayonCercleEnCours = .RayonCercleAI

                    ' vars posts act
                    TexteData1 = ""
                    ' test couleur
                    Select Case VariableMaximorum
                        Case 1
                            ' Lower halves are centred at CoumulY + r0 and hang down from it,
                            ' while upper halves are centred at CoumulY and rise from it; for the
                            ' largest circle (r = r0) both fill the band from CoumulY to CoumulY +
                            ' r0.
                            EcrireDemiCerclePost(TexteData1, RayonCercleEnCours, XPostscript1, CoumulY + RayonCercleInit, VariableMaximorum)
                            ' postscript act
                            FileStreamAI.WriteLine(TexteData1)
                        Case 2
                            EcrireDemiCerclePost(TexteData1, RayonCercleEnCours, XPostscript1, CoumulY, VariableMaximorum)
                            ' postscript act
                            FileStreamAI.WriteLine(TexteData1)
                    End Select

                    ' postscript act
                    LigneEcrireAI = "b"
                    ' "b" paints the half-disk path just written, using the disk and outline
                    ' colours set above.
                    FileStreamAI.WriteLine(LigneEcrireAI)

                    ' TEXTES
                    ' postscript texte stat
                    TexteVarStatLibelle = .NomCercle
                    ' Colons in the circle name become spaces before the name is used in the note
                    ' and in the label text.
                    TexteVarStatLibelle = Replace(TexteVarStatLibelle, ":", " ")

                    ' ecrire attributs xt pour chaque cercle
                    TexteAttributFinal = ""

                    If Not VieuxPostscript Then

                        ' coder le tout
                        TexteAttributFinal = "/AdobeNoteAttribute (" & TexteVarStatLibelle & " [" & VariableCerclesMultiples & "=" & Str(LegendeCarteCercle(NetudeEnCours).ValeurStatCercleSignee) & "]) XT"
                        ' coder
                        TexteAttributFinal = TexteAIRecoder(TexteAttributFinal)

                        ' postscript act
                        FileStreamAI.WriteLine(TexteAttributFinal)

                    End If

                    ' ecrire attribut postcript
                    ' postscript act
                    TexteData1 = Str(LegendeCarteCercle(NetudeEnCours).ValeurStatCercleSignee)
                    Select Case VariableMaximorum
                        Case 1
                            ' Lower-half labels sit at CoumulY + 0.7·r0 and upper-half labels at
                            ' CoumulY + 0.15·r0 (14 and 3 for r0 = 20). After the texts, CoumulY
                            ' drops by this circle's own radius, so rows tighten as circles
                            ' shrink, and skipped circles do not move it.
                            TexteAIEcrireJustifDroite(XPostscript2 + 40, CoumulY - RayonCercleInit * 0.3 + RayonCercleInit, TexteData1, FileStreamAI, 8)
                            TexteAIEcrire(XPostscript2 + 50, CoumulY - RayonCercleInit * 0.3 + RayonCercleInit, TexteVarStatLibelle, FileStreamAI, 8)
                        Case 2
                            TexteAIEcrireJustifDroite(XPostscript2 + 40, CoumulY + RayonCercleInit * 0.15, TexteData1, FileStreamAI, 8)
                            TexteAIEcrire(XPostscript2 + 50, CoumulY + RayonCercleInit * 0.15, TexteVarStatLibelle, FileStreamAI, 8)
                    End Select

                    ' ajuster a la taille souhaitée
                    CoumulY = CoumulY - RayonCercleEnCours

                End With

            End If

        Next

        ' abaisser Y pour les deux caissons
        TexteStat = System.Math.Round(XmaxTousCalques + 20, 4)
        ' Two colour boxes follow, brush 1 then brush 2, each labelled with the matching ListBox4
        ' selection at X = XmaxTousCalques and placed 13 units below the previous one. With
        ' VieuxPostscript set, the colour and width lines are still written, but no box is drawn
        ' and Y stays put.
        For NetudeEnCours = 1 To 2

            ' couleur 
            If NetudeEnCours = 1 Then
                LigneEcrireAI = PinceauxChoroPost(1)
            Else
                LigneEcrireAI = PinceauxChoroPost(2)
            End If
            FileStreamAI.WriteLine(LigneEcrireAI)
            ' couleur traits et textes
            LigneEcrireAI = "0 0 0 XA"
            FileStreamAI.WriteLine(LigneEcrireAI)
            FileStreamAI.WriteLine(LigneEcrireAI)

            ' postscript act
            LigneEcrireAI = "0.4 w"
            FileStreamAI.WriteLine(LigneEcrireAI)

            ' ecrire variable selectionnee comme attribut unique postscript
            TexteAttributFinal = ""
            TexteVarLibelle = ""
            If Not VieuxPostscript Then
                TexteAttributFinal = "/AdobeNoteAttribute (" + LireDonnees.Fform1.ListBox4.SelectedItems(NetudeEnCours - 1) + ") XT"
                TexteVarLibelle = LireDonnees.Fform1.ListBox4.SelectedItems(NetudeEnCours - 1)
                ' nettoyer la variable de la ponctuation
                TexteAttributFinal = TexteAIRecoder(TexteAttributFinal)
                ' The box routine receives the note already passed through TexteAIRecoder, while
                ' the label text is passed unrecoded.
                C2c_ChoroNominalePostLegendeCaisson(TexteStat - 20, CoumulY, TexteVarLibelle, TexteAttributFinal)
                CoumulY = CoumulY - 13
            End If

        Next

        ' Closes the legend layer opened at the start of this routine;
        ' C20a_CerclesMultiplesPostTracer writes the trailer after it.
        TextePostscriptFinal = "%AI5_EndLayer--"
        TextePostscriptFinal = "LB" & vbNewLine & TextePostscriptFinal
        FileStreamAI.WriteLine(TextePostscriptFinal)

    End Sub

#End Region

End Module
