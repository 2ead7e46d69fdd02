''' <summary>
''' Turns a text PostScript map background into the module's layer array FondAI and projects it onto
''' screen coordinates. AI_LireFichier normalises line endings and pulls lines one at a time from
''' AI_LireLigne. Each path point goes through AI_MinMaxTousCalques, which converts it and widens
''' the map bounds shared across all layers, and is then stored in the current layer's unit. Each
''' time a layer ends, AI_FermerCalque trims it. Layers with no paths are dropped, and
''' AI_CalculCoordEcran then fits the complete bounds to the form. AI_Liens can run afterwards to
''' add a layer of links built from stored point coordinates.
''' </summary>
Module FICHIER_LIRE_AI
    ''' <summary>
    ''' Sets the sentinels to ±1E+99 so that the first point read replaces both the minimum and the
    ''' maximum on each axis.
    ''' </summary>
    Private Sub AI_InitialiserMinMaxTousCalques()
        XminTousCalques = 1.0E+99
        YminTousCalques = 1.0E+99
        XmaxTousCalques = -1.0E+99
        YmaxTousCalques = -1.0E+99

        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99
    End Sub
    ''' <summary>
    ''' Widens the screen-coordinate bounds by one point. AI_CalculCoordEcran calls it for every
    ''' projected point after resetting those bounds.
    ''' </summary>
    Public Sub AI_Ecran_MinMaxTousCalques(ValCoordX As Double, ValCoordY As Double)
        XminEcranTousCalques = Math.Min(XminEcranTousCalques, ValCoordX)
        YminEcranTousCalques = Math.Min(YminEcranTousCalques, ValCoordY)
        XmaxEcranTousCalques = Math.Max(XmaxEcranTousCalques, ValCoordX)
        YmaxEcranTousCalques = Math.Max(YmaxEcranTousCalques, ValCoordY)
    End Sub
    ''' <summary>
    ''' Returns True when the text holds the single-line creator marker or one of the header lines
    ''' numbered 10 to 35. Entries 0 to 9 of the array stay Nothing and are never searched.
    ''' </summary>
    Private Function AInumeroVersion(ByVal FondCarteAI As String) As Boolean
        AInumeroVersion = False

        If InStr(1, FondCarteAI, "Creator(Adobe Illustrator CS3)") > 0 Then
            AInumeroVersion = True
        Else
            Dim IAI(35) As String
            IAI(10) = "%%Creator: Adobe Illustrator(R) 10"
            IAI(11) = "%%Creator: Adobe Illustrator(R) 11"
            IAI(12) = "%%Creator: Adobe Illustrator(R) 12"
            IAI(13) = "%%Creator: Adobe Illustrator(R) 13"
            IAI(14) = "%%Creator: Adobe Illustrator(R) 14"
            IAI(15) = "%%Creator: Adobe Illustrator(R) 15"
            IAI(16) = "%%Creator: Adobe Illustrator(R) 16"
            IAI(17) = "%%Creator: Adobe Illustrator(R) 17"
            IAI(18) = "%%Creator: Adobe Illustrator(R) 18"
            IAI(19) = "%%Creator: Adobe Illustrator(R) 19"
            IAI(20) = "%%Creator: Adobe Illustrator(R) 20"
            IAI(21) = "%%Creator: Adobe Illustrator(R) 21"
            IAI(22) = "%%Creator: Adobe Illustrator(R) 22"
            IAI(23) = "%%Creator: Adobe Illustrator(R) 23"
            IAI(24) = "%%Creator: Adobe Illustrator(R) 24"
            IAI(25) = "%%Creator: Adobe Illustrator(R) 25"
            IAI(26) = "%%Creator: Adobe Illustrator(R) 26"
            IAI(27) = "%%Creator: Adobe Illustrator(R) 27"
            IAI(28) = "%%Creator: Adobe Illustrator(R) 28"
            IAI(29) = "%%Creator: Adobe Illustrator(R) 29"
            IAI(30) = "%%Creator: Adobe Illustrator(R) 30"
            IAI(31) = "%%Creator: Adobe Illustrator(R) 31"
            IAI(32) = "%%Creator: Adobe Illustrator(R) 32"
            IAI(33) = "%%Creator: Adobe Illustrator(R) 33"
            IAI(34) = "%%Creator: Adobe Illustrator(R) 34"
            IAI(35) = "%%Creator: Adobe Illustrator(R) 35"
            ' Stops at the first header that matches. Any match is enough for True.
            For i As Long = 10 To 35
                If InStr(1, FondCarteAI, IAI(i)) > 0 Then
                    AInumeroVersion = True
                    Exit For
                End If
            Next i
        End If
    End Function
    ''' <summary>
    ''' Lit un fond de carte AI (Illustrator en texte PostScript, tel que l'écrivent aussi
    ''' IMPORTER_SHP et ENREGISTRER_CARTES_AI) dans FondAI et NumCalquesAI : chaque calque
    ''' "%AI5_BeginLayer" ... "(Nom) Ln" ... "%AI5_EndLayer" en est un, chaque tracé commencé par
    ''' "x y m" une unité (points "x y l|L", "... c|C|v|V|y|Y"), dont l'identifiant est le premier
    ''' mot de la note "/AdobeNoteAttribute (...) XT" qui suit le tracé, ou le tracé composé
    ''' "*u" ... "*U". Un fichier sans calque ou compressé arrête le programme (AI_AlerteZeroCalque).
    ''' </summary>
    Public Sub AI_LireFichier(ByVal FichierFondCarte As String)
        Dim ChaineFichier As String = ""
        Try
            ' Code page 28591 (ISO-8859-1) maps each byte to the code point of the same value.
            ' Bytes and octal escapes therefore come through unchanged.
            ChaineFichier = IO.File.ReadAllText(FichierFondCarte, System.Text.Encoding.GetEncoding(28591))
        Catch ex As Exception
            ' A read failure is passed on with its message and path. ChaineFichier then stays
            ' empty apart from the "%%EOF" appended below.
            ErreurOuvertureFichierFinRennodex(ex.Message, FichierFondCarte)
        End Try
        ' AI_LireLigne découpe sur vbCrLf et s'arrête sur "%%EOF" : fins de ligne Mac ou Unix ramenées
        ' à vbCrLf, et une dernière ligne "%%EOF" assurée.
        ChaineFichier = Replace(Replace(Replace(ChaineFichier, vbCrLf, vbLf), vbCr, vbLf), vbLf, vbCrLf)
        ChaineFichier = ChaineFichier & vbCrLf & "%%EOF" & vbCrLf

        AI_InitialiserMinMaxTousCalques()
        NumCalquesAI = 0
        ReDim FondAI(0)
        ' Un nouveau fond (ou le même relu avec un autre tableau) : la carte en cours, les
        ' voisinages, les graphes de contiguïté et les frontières des discontinuités du précédent
        ' repartent de zéro, comme au démarrage (InitialiserDonnées).
        TypeCarteEnCours = ""
        OrdreVoisinageEnCours = 0
        nCartesCoadjacencesChoro = 0
        ReDim CoadjacencesChoro(0)
        ReDim FondDisc(0)
        ' La ListBox de Mono ne lève pas SelectedIndexChanged quand on vide la liste des variables :
        ' les types de cartes et les discrétisations de la variable précédente sont cachés ici
        ' (aucun calque n'est encore lu) jusqu'au choix d'une nouvelle.
        AfficherTypesCartes()
        Fform1.GroupBox2.Text = RechercheResource("T0484") & " : " & IO.Path.GetFileName(FichierFondCarte)
        ' The progress bar is sized by character count. It is advanced below with DebutLigne, the
        ' character offset, once every 2000 lines.
        BarreInitialiser_Form1(Len(ChaineFichier))

        Dim DebutLigne As Integer = 1, FinLigne As Integer, NumLigne As Long = 0
        Dim Ligne, CoordX, CoordY As String
        Dim ValX, ValY As Double
        Dim PosEspaces() As Integer = Nothing, kPos As Long
        Dim DansCalque As Boolean = False, DansComposite As Boolean = False
        Dim PremiereUniteNote As Long = 1     'première unité du tracé (ou tracé composé) qui attend sa note
        Dim n As Long = 0                     'unités du calque en cours
        Do
            Ligne = AI_LireLigne(DebutLigne, FinLigne, ChaineFichier)
            If Ligne = "%%EOF" Then Exit Do
            NumLigne += 1
            If NumLigne Mod 2000 = 0 Then BarreMAJ_Form1(DebutLigne)
            Ligne = Replace(Ligne, vbTab, " ")
            ' Tabs and runs of spaces are collapsed to single spaces. Each space found by
            ' AI_RechercheEspaces then separates exactly two tokens.
            Do While InStr(1, Ligne, "  ") > 0
                Ligne = Replace(Ligne, "  ", " ")
            Loop

            If Left(Ligne, 15) = "%AI5_BeginLayer" Then
                ' Closes the previous layer before NumCalquesAI moves on. For the first layer,
                ' AI_FermerCalque does nothing because NumCalquesAI is still 0.
                AI_FermerCalque(n)
                NumCalquesAI += 1
                ReDim Preserve FondAI(NumCalquesAI)
                FondAI(NumCalquesAI).NomCalqueAI = ""
                FondAI(NumCalquesAI).TypeCalque = ""
                ' Starts with room for 16 units. This grows by doubling below, and AI_FermerCalque
                ' trims it back to n.
                ReDim FondAI(NumCalquesAI).DataCalque(16)
                n = 0
                PremiereUniteNote = 1
                DansCalque = True
                DansComposite = False
            ElseIf Left(Ligne, 13) = "%AI5_EndLayer" Then
                DansCalque = False
            ElseIf DansCalque Then
                ' The layer name line ends in the Ln operator. The type comes from the last two
                ' characters of the name, upper-cased: "Communes.p" gives ".P", while "Routes"
                ' gives "ES", which is cleared to "".
                If Right(Ligne, 3) = " Ln" Or Right(Ligne, 3) = ")Ln" Then
                    With FondAI(NumCalquesAI)
                        .NomCalqueAI = AI_TexteEntreParentheses(Ligne)
                        .TypeCalque = UCase(Right(.NomCalqueAI, 2))
                        If .TypeCalque <> ".S" And .TypeCalque <> ".P" And .TypeCalque <> ".L" Then .TypeCalque = ""
                    End With
                ElseIf Ligne = "*u" Then
                    DansComposite = True
                    ' Every subpath of a compound path is a separate unit. Starting the note range
                    ' here lets the single note after "*U" label all of them.
                    PremiereUniteNote = n + 1
                ElseIf Ligne = "*U" Then
                    DansComposite = False
                ElseIf InStr(1, Ligne, "AdobeNoteAttribute") > 0 Then
                    Dim Iden As String = AI_TexteEntreParentheses(Ligne)
                    ' Only the first word of the note becomes the identifier, so "75056 Paris"
                    ' gives "75056".
                    If InStr(1, Iden, " ") > 0 Then Iden = Left(Iden, InStr(1, Iden, " ") - 1)
                    For u As Long = PremiereUniteNote To n
                        FondAI(NumCalquesAI).DataCalque(u).Iden = Iden
                    Next u
                    ' Units read after this note wait for the next one. A later note does not
                    ' relabel these.
                    PremiereUniteNote = n + 1
                Else
                    AI_RechercheEspaces(Ligne, kPos, PosEspaces)
                    ' Le point final du segment est toujours formé des deux nombres qui précèdent
                    ' l'opérateur : "x y m", "x y l", "x1 y1 x2 y2 x y c", "x2 y2 x y v", "x1 y1 x y y".
                    If kPos >= 2 Then
                        Dim Operateur As String = Mid(Ligne, PosEspaces(kPos) + 1)
                        Select Case Operateur
                            Case "m", "l", "L", "c", "C", "v", "V", "y", "Y"
                                ' Drawing operators that come before the first "m" of a layer have
                                ' no unit to attach to and are skipped.
                                If Operateur <> "m" AndAlso n = 0 Then Continue Do
                                If kPos = 2 Then
                                    CoordX = Left(Ligne, PosEspaces(1) - 1)
                                Else
                                    ' Example: for "10 20 30 40 50 60 c", kPos is 6. CoordX lies
                                    ' between the 4th and 5th spaces ("50"), and CoordY lies
                                    ' between the 5th and 6th ("60"). Only curve end points are
                                    ' kept; control points are dropped.
                                    CoordX = Mid(Ligne, PosEspaces(kPos - 2) + 1, PosEspaces(kPos - 1) - PosEspaces(kPos - 2) - 1)
                                End If
                                CoordY = Mid(Ligne, PosEspaces(kPos - 1) + 1, PosEspaces(kPos) - PosEspaces(kPos - 1) - 1)
                                AI_MinMaxTousCalques(CoordX, CoordY, ValX, ValY)
                                With FondAI(NumCalquesAI)
                                    If Operateur = "m" Then
                                        n += 1
                                        ' When n reaches 17 with capacity 16, the array grows to
                                        ' 34. Doubling keeps the number of reallocations small on
                                        ' large layers.
                                        If n > UBound(.DataCalque) Then ReDim Preserve .DataCalque(2 * n)
                                        .DataCalque(n).Iden = ""
                                        .DataCalque(n).Nom = ""
                                        .DataCalque(n).NumCoordAI = 0
                                        ReDim .DataCalque(n).CoordAI(16)
                                        ' Outside a compound path, each "m" moves the note range
                                        ' to the new unit. An earlier path that got no note keeps
                                        ' its empty identifier.
                                        If Not DansComposite Then PremiereUniteNote = n
                                    End If
                                    With .DataCalque(n)
                                        .NumCoordAI += 1
                                        If .NumCoordAI > UBound(.CoordAI) Then ReDim Preserve .CoordAI(2 * .NumCoordAI)
                                        ' Coordinates are narrowed to Single to fit PointF.
                                        .CoordAI(.NumCoordAI) = New PointF(CSng(ValX), CSng(ValY))
                                    End With
                                End With
                        End Select
                    End If
                End If
            End If
        Loop
        AI_FermerCalque(n)
        BarreFermer_Form1()

        ' Les calques sans tracé (textes, légendes) ne sont pas gardés.
        Dim NumCalquesGardes As Integer = 0
        For k As Integer = 1 To NumCalquesAI
            If FondAI(k).NumUnitesCalqueAI > 0 Then
                NumCalquesGardes += 1
                FondAI(NumCalquesGardes) = FondAI(k)
            End If
        Next k
        NumCalquesAI = NumCalquesGardes
        ReDim Preserve FondAI(NumCalquesAI)
        ' AI_AlerteZeroCalque ends the program. AI_CalculCoordEcran is therefore only reached with
        ' at least one layer and with real bounds in place of the sentinels.
        If NumCalquesAI = 0 Then AI_AlerteZeroCalque()

        AI_CalculCoordEcran()
    End Sub
    ''' <summary>
    ''' Arrête le calque en cours à ses n unités : tableaux ramenés à leur taille, et pour chaque
    ''' unité le nombre d'unités de même identifiant (Segment : parties d'une même unité).
    ''' </summary>
    Private Sub AI_FermerCalque(ByVal n As Long)
        ' Called before any layer exists (first "%AI5_BeginLayer"), it has nothing to close.
        If NumCalquesAI = 0 Then Exit Sub
        With FondAI(NumCalquesAI)
            .NumUnitesCalqueAI = n
            .NumManquantes = 0
            .MatchData = 0
            ReDim Preserve .DataCalque(n)
            Dim Segments As New Dictionary(Of String, Long)
            For u As Long = 1 To n
                With .DataCalque(u)
                    ' CoordEcran is only sized here. AI_CalculCoordEcran fills it.
                    ReDim Preserve .CoordAI(.NumCoordAI)
                    ReDim .CoordEcran(.NumCoordAI)
                    ' Units with an empty identifier are counted together as one group too.
                    ' Example: identifiers "A", "A", "B" give Segment values 2, 2 and 1.
                    If Segments.ContainsKey(.Iden) Then Segments(.Iden) += 1 Else Segments.Add(.Iden, 1)
                End With
            Next u
            For u As Long = 1 To n
                .DataCalque(u).Segment = Segments(.DataCalque(u).Iden)
            Next u
        End With
    End Sub
    ''' <summary>
    ''' Texte d'une chaîne PostScript "(...)" de la ligne, échappements décodés : "\351" (octal, voir
    ''' ENREGISTRER_CARTES_AI.RecoderTexteAI), "\(", "\)", "\\".
    ''' </summary>
    Private Function AI_TexteEntreParentheses(ByVal Ligne As String) As String
        ' Takes text from the first "(" to the last ")". For "(Nom (a)) Ln" the raw text is "Nom
        ' (a)".
        Dim Debut As Long = InStr(1, Ligne, "("), Fin As Long = InStrRev(Ligne, ")")
        If Debut = 0 Or Fin <= Debut Then Return ""
        Dim Texte As String = Mid(Ligne, Debut + 1, Fin - Debut - 1)
        Dim Resultat As String = ""
        Dim i As Long = 1
        Do While i <= Len(Texte)
            Dim c As String = Mid(Texte, i, 1)
            ' A backslash in the last position has nothing after it and is copied as is.
            If c = "\" And i < Len(Texte) Then
                Dim Octal As Long = 0, k As Long = 0
                ' Reads at most three octal digits: "\101" gives 65, and "\1014" gives 65 followed
                ' by a literal "4".
                Do While k < 3 AndAlso i + 1 + k <= Len(Texte) AndAlso Mid(Texte, i + 1 + k, 1) Like "[0-7]"
                    Octal = Octal * 8 + CLng(Mid(Texte, i + 1 + k, 1))
                    k += 1
                Loop
                If k > 0 Then
                    c = ChrW(CInt(Octal))
                    i += k
                Else
                    ' Any other escaped character is kept literally and the backslash is dropped,
                    ' which covers "\(", "\)" and "\\".
                    c = Mid(Texte, i + 1, 1)
                    i += 1
                End If
            End If
            Resultat &= c
            i += 1
        Loop
        Return Trim(Resultat)
    End Function
    ''' <summary>
    ''' Mode liens (en-têtes PointA / PointB) : chaque ligne du tableau, d'identifiant "A:B", devient
    ''' une unité d'un calque de lignes "&lt;tableau&gt;.L" qui joint le point A au point B des calques
    ''' de points ".P". Jointure relie ensuite ces liens aux lignes du tableau.
    ''' </summary>
    Public Sub AI_Liens()
        ' Maps each point identifier to its layer and unit. Only the first occurrence across the
        ' ".P" layers is kept, and empty identifiers are ignored.
        Dim Points As New Dictionary(Of String, Long())
        For k As Long = 1 To NumCalquesAI
            If FondAI(k).TypeCalque = ".P" Then
                For u As Long = 1 To FondAI(k).NumUnitesCalqueAI
                    Dim Iden As String = FondAI(k).DataCalque(u).Iden
                    If Iden <> "" AndAlso Not Points.ContainsKey(Iden) Then Points.Add(Iden, New Long() {k, u})
                Next u
            End If
        Next k

        Dim Liens(NumLignesFichierStat) As DataAI, n As Long = 0
        For i As Long = 1 To NumLignesFichierStat
            Dim Iden As String = TabloStat(i).Iden
            ' Splits at the first colon, so "12:34:5" gives A = "12" and B = "34:5". Rows whose
            ' ends are not both known points are skipped.
            Dim Sep As Long = InStr(1, Iden, ":")
            If Sep = 0 Then Continue For
            Dim A As String = Left(Iden, Sep - 1), B As String = Mid(Iden, Sep + 1)
            If Not (Points.ContainsKey(A) And Points.ContainsKey(B)) Then Continue For
            n += 1
            With Liens(n)
                .Iden = Iden
                .Nom = ""
                .Segment = 1
                .NumCoordAI = 2
                ReDim .CoordAI(2), .CoordEcran(2)
                Dim j As Long = 1
                For Each Extremite As Long() In {Points(A), Points(B)}
                    ' Each end is the first coordinate of its point unit. The screen copy is
                    ' refreshed whenever AI_CalculCoordEcran runs again, and since link ends lie
                    ' on existing points, the bounds do not change.
                    .CoordAI(j) = FondAI(Extremite(0)).DataCalque(Extremite(1)).CoordAI(1)
                    .CoordEcran(j) = FondAI(Extremite(0)).DataCalque(Extremite(1)).CoordEcran(1)
                    j += 1
                Next
            End With
        Next i
        ' Without any valid link, no layer is added.
        If n = 0 Then Exit Sub

        NumCalquesAI += 1
        ReDim Preserve FondAI(NumCalquesAI)
        ' Trims the array, sized to the table's row count, down to the n links built. Index 0
        ' stays unused.
        ReDim Preserve Liens(n)
        With FondAI(NumCalquesAI)
            .NomCalqueAI = IO.Path.GetFileNameWithoutExtension(FichierStat) & ".L"
            .TypeCalque = ".L"
            .NumUnitesCalqueAI = n
            .NumManquantes = 0
            .MatchData = 0
            .DataCalque = Liens
        End With
    End Sub
    Public Sub AI_CalculCoordEcran()
        Dim CarteLargeur, CarteHauteur As Integer

        ' CarteLargeur and CarteHauteur are Integer, so the products are rounded on assignment.
        CarteLargeur = fform1.Width * 0.5
        CarteHauteur = fform1.Height - 129

        Dim dx As Double
        Dim dy As Double
        Dim ns As Double
        Dim ew As Double

        If YaBandes Then
            CarteLargeur = CarteLargeur * fform1.NumericUpDown19.Value
            CarteHauteur = CarteHauteur * fform1.NumericUpDown19.Value
        End If
        ' A frame of the multiple display is half as wide and 0.45 as high (DefinirEspaceGraphique).
        If YaAffichageMultiple Then
            CarteLargeur = CarteLargeur / 2
            CarteHauteur = CarteHauteur * 0.45
        End If

        dx = XmaxTousCalques - XminTousCalques
        dy = YmaxTousCalques - YminTousCalques

        ' ns is the scale that fits the width and ew the scale that fits the height. The smaller
        ' one is kept so the whole map fits. Example: a 1000×729 form gives 500×600. With dx =
        ' 1000 and dy = 400, ns = 0.5 and ew = 1.5, so Facteur = 0.5. The map is then 500×200,
        ' CentrageX = 0 and CentrageY = 200.
        ns = CarteLargeur / dx
        Facteur_AI_EcranX = dx / CarteLargeur
        ew = CarteHauteur / dy
        Dim Facteur_AI_EcranY = dy / CarteHauteur

        If ns > ew Then
            Facteur = ew
        Else
            Facteur = ns
        End If

        CentrageX = (CarteLargeur - dx * Facteur) / 2
        CentrageY = (CarteHauteur - dy * Facteur) / 2

        ' Screen bounds are reset here because every point is projected again below.
        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99

        For K = 1 To NumCalquesAI

            With FondAI(K)

                For l = 1 To .NumUnitesCalqueAI

                    For m = 1 To .DataCalque(l).NumCoordAI

                        ' X is shifted so that XminTousCalques falls at CentrageX + 15. Y is
                        ' flipped as (Ymax − Y) × Facteur + CentrageY, because screen Y grows
                        ' downward: in the example above, the top point lands at 200.
                        .DataCalque(l).CoordEcran(m).X = CSng((.DataCalque(l).CoordAI(m).X - XminTousCalques) * Facteur + CentrageX + 15)
                        .DataCalque(l).CoordEcran(m).Y = CSng(.DataCalque(l).CoordAI(m).Y * Facteur * -1 + YmaxTousCalques * Facteur + CentrageY)
                        AI_Ecran_MinMaxTousCalques(.DataCalque(l).CoordEcran(m).X, .DataCalque(l).CoordEcran(m).Y)

                    Next
                Next

            End With
        Next K

    End Sub
    ''' <summary>
    ''' Records the 1-based position of every space, with index 0 unused. On a line with no space,
    ''' kPos stays 0 and the array is left as it was.
    ''' </summary>
    Private Sub AI_RechercheEspaces(ByVal txt As String, ByRef kPos As Long, ByRef PosEspaces() As Integer)
        Dim EspaceRechercher As String
        Dim kLen As Long

        kLen = Len(txt)
        kPos = 0
        EspaceRechercher = " "

        For kmark = 1 To kLen
            If Mid(txt, kmark, 1) = EspaceRechercher Then
                kPos = kPos + 1
                ReDim Preserve PosEspaces(kPos)
                PosEspaces(kPos) = kmark
            End If
        Next kmark

    End Sub
    Private Function AI_LireLigne(ByRef DebutLigne As Integer, ByRef FinLigne As Integer, ByRef ChaineFichier As String) As String
        Dim String_TEMPO, String_TEMPO2, String_TEMPO3 As String
        Dim DebutLigne2 As Integer

        '************** Lecture d'une ligne ********************
        FinLigne = InStr(DebutLigne, ChaineFichier, vbCrLf)
        ' Every line must end with vbCrLf, except the last one, which may end at the end of the file.
        If FinLigne = 0 Then FinLigne = Len(ChaineFichier) + 1
        String_TEMPO = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)

        ' Compressed streams cannot be parsed as text. Reaching one ends the program through
        ' AI_AlerteZeroCalque.
        If InStr(1, String_TEMPO, "FlateDecode") > 0 Then
            AI_AlerteZeroCalque()
        End If
        DebutLigne = FinLigne + 2

        ' The comparison ignores case, so a "%%eof" line inside the file also stops reading there.
        If UCase(String_TEMPO) = "%%EOF" Then
            AI_LireLigne = "%%EOF"
            Exit Function
        End If


        ' Peeks at the next line without consuming it. DebutLigne only moves past it in the
        ' "endstream" branch.
        FinLigne = InStr(DebutLigne, ChaineFichier, vbCrLf)
        If FinLigne = 0 Then FinLigne = Len(ChaineFichier) + 1
        String_TEMPO2 = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)
        DebutLigne2 = FinLigne + 2

        ' When the next line contains "endstream", the following lines are skipped up to and
        ' including the first one containing "stream". The line after that is appended to the
        ' current one and consumed.
        If InStr(1, String_TEMPO2, "endstream") > 0 Then

            Do
                FinLigne = InStr(DebutLigne2, ChaineFichier, vbCrLf)
                String_TEMPO2 = Mid(ChaineFichier, DebutLigne2, FinLigne - DebutLigne2)
                If InStr(1, String_TEMPO2, "FlateDecode") > 0 Then
                    AI_AlerteZeroCalque()
                End If
                DebutLigne2 = FinLigne + 2
            Loop Until InStr(1, String_TEMPO2, "stream") <> 0

            FinLigne = InStr(DebutLigne2, ChaineFichier, vbCrLf)
            String_TEMPO2 = Mid(ChaineFichier, DebutLigne2, FinLigne - DebutLigne2)

            If InStr(1, String_TEMPO2, "FlateDecode") > 0 Then
                AI_AlerteZeroCalque()
            End If

            DebutLigne = FinLigne + 2

            String_TEMPO3 = String_TEMPO & String_TEMPO2

        Else
            String_TEMPO3 = String_TEMPO
        End If


        ' Trims both ends and strips stray CR or LF characters, so the caller can compare whole
        ' lines such as "*u".
        String_TEMPO3 = RTrim(String_TEMPO3)
        String_TEMPO3 = LTrim(String_TEMPO3)
        String_TEMPO3 = Replace(String_TEMPO3, vbCr, "")
        AI_LireLigne = Replace(String_TEMPO3, vbLf, "")

    End Function
    Private Sub AI_AlerteZeroCalque()
        ' After the message, End stops the whole process, so a caller never resumes after this
        ' call.
        MsgBox(RechercheResource("T0464") & vbCrLf & "(" & RechercheResource("T0465") & ")", MsgBoxStyle.Critical, "Rennodex")
        End
    End Sub
    Private Sub AI_MinMaxTousCalques(ByVal CoordX As String, ByVal CoordY As String, ByRef ValCoordX As Double, ByRef ValCoordY As Double)
        ' Val always reads a dot as the decimal point, whatever the culture, and stops at the
        ' first character that is not numeric. A token with no number gives 0, which still widens
        ' the bounds.
        ValCoordX = Val(CoordX)
        ValCoordY = Val(CoordY)

        XminTousCalques = Math.Min(XminTousCalques, ValCoordX)
        YminTousCalques = Math.Min(YminTousCalques, ValCoordY)
        XmaxTousCalques = Math.Max(XmaxTousCalques, ValCoordX)
        YmaxTousCalques = Math.Max(YmaxTousCalques, ValCoordY)

    End Sub
End Module
