Module FICHIER_LIRE_AI
    Private Sub AI_InitialiserMinMaxTousCalques()
        ' Sentinels let the first coordinate replace both min and max.
        XminTousCalques = 1.0E+99
        YminTousCalques = 1.0E+99
        XmaxTousCalques = -1.0E+99
        YmaxTousCalques = -1.0E+99

        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99
    End Sub
    Public Sub AI_Ecran_MinMaxTousCalques(ValCoordX As Double, ValCoordY As Double)
        XminEcranTousCalques = Math.Min(XminEcranTousCalques, ValCoordX)
        YminEcranTousCalques = Math.Min(YminEcranTousCalques, ValCoordY)
        XmaxEcranTousCalques = Math.Max(XmaxEcranTousCalques, ValCoordX)
        YmaxEcranTousCalques = Math.Max(YmaxEcranTousCalques, ValCoordY)
    End Sub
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
            For i As Long = 10 To 35
                If InStr(1, FondCarteAI, IAI(i)) > 0 Then
                    AInumeroVersion = True
                    Exit For
                End If
            Next i
        End If
    End Function
    Public Sub AI_CalculCoordEcran()
        Dim CarteLargeur, CarteHauteur As Integer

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

        dx = XmaxTousCalques - XminTousCalques
        dy = YmaxTousCalques - YminTousCalques

        ' dx and dy must be nonzero. A single point or an empty extent gives an infinite or NaN
        ' scale.
        ns = CarteLargeur / dx
        Dim Facteur_AI_EcranX = dx / CarteLargeur
        ew = CarteHauteur / dy
        Dim Facteur_AI_EcranY = dy / CarteHauteur

        ' The smaller of the two scales is used so the map fits both ways without distortion. With
        ' width 500, dx 1000 (ns 0.5), height 400 and dy 400 (ew 1), Facteur is 0.5 and CentrageY
        ' is (400 - 200) / 2 = 100.
        If ns > ew Then
            Facteur = ew
        Else
            Facteur = ns
        End If

        CentrageX = (CarteLargeur - dx * Facteur) / 2
        CentrageY = (CarteHauteur - dy * Facteur) / 2

        ' Reset so the screen extent reflects only the coordinates computed below.
        XminEcranTousCalques = 1.0E+99
        YminEcranTousCalques = 1.0E+99
        XmaxEcranTousCalques = -1.0E+99
        YmaxEcranTousCalques = -1.0E+99

        For K = 1 To NumCalquesAI

            With FondAI(K)

                For l = 1 To .NumUnitesCalqueAI

                    For m = 1 To .DataCalque(l).NumCoordAI

                        ' X is shifted so XminTousCalques sits at CentrageX, plus a fixed 15-pixel
                        ' offset.
                        .DataCalque(l).CoordEcran(m).X = CSng((.DataCalque(l).CoordAI(m).X - XminTousCalques) * Facteur + CentrageX + 15)
                        ' Screen Y grows downward, so map Y is flipped: (YmaxTousCalques - Y) *
                        ' Facteur + CentrageY. With Ymax = 100 and Facteur = 0.5, a point at Y =
                        ' 100 lands at CentrageY and Y = 0 lands 50 pixels lower.
                        .DataCalque(l).CoordEcran(m).Y = CSng(.DataCalque(l).CoordAI(m).Y * Facteur * -1 + YmaxTousCalques * Facteur + CentrageY)
                        AI_Ecran_MinMaxTousCalques(.DataCalque(l).CoordEcran(m).X, .DataCalque(l).CoordEcran(m).Y)

                    Next
                Next

            End With
        Next K

    End Sub
    Private Sub AI_RechercheEspaces(ByVal txt As String, ByRef kPos As Long, ByRef PosEspaces() As Integer)
        Dim EspaceRechercher As String
        Dim kLen As Long

        kLen = Len(txt)
        kPos = 0
        EspaceRechercher = " "

        For kmark = 1 To kLen
            If Mid(txt, kmark, 1) = EspaceRechercher Then
                kPos = kPos + 1
                ' The array is 1-based; index 0 stays unused and kPos ends as the count of spaces.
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
        ' Every line, including "%%EOF", must end with vbCrLf. Otherwise FinLigne is 0 and Mid
        ' gets a negative length.
        String_TEMPO = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)

        ' Compressed content cannot be read as text lines, so the program stops.
        If InStr(1, String_TEMPO, "FlateDecode") > 0 Then
            AI_AlerteZeroCalque()
        End If
        ' Skips the two characters of vbCrLf.
        DebutLigne = FinLigne + 2

        If UCase(String_TEMPO) = "%%EOF" Then
            AI_LireLigne = "%%EOF"
            Exit Function
        End If


        ' This looks ahead one line. If it is not an "endstream" line, DebutLigne is not advanced
        ' past it, so the next call reads it again.
        FinLigne = InStr(DebutLigne, ChaineFichier, vbCrLf)
        String_TEMPO2 = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)
        DebutLigne2 = FinLigne + 2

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

            ' Moves past the skipped block, so the line after it is consumed and joined to the
            ' current line.
            DebutLigne = FinLigne + 2

            String_TEMPO3 = String_TEMPO & String_TEMPO2

        Else
            String_TEMPO3 = String_TEMPO
        End If


        String_TEMPO3 = RTrim(String_TEMPO3)
        String_TEMPO3 = LTrim(String_TEMPO3)
        String_TEMPO3 = Replace(String_TEMPO3, vbCr, "")
        AI_LireLigne = Replace(String_TEMPO3, vbLf, "")

    End Function
    Private Sub AI_AlerteZeroCalque()
        ' End terminates the whole application, so callers never resume.
        MsgBox(RechercheResource("T0464") & vbCrLf & "(" & RechercheResource("T0465") & ")", MsgBoxStyle.Critical, "Rennodex")
        End
    End Sub
    Private Sub AI_MinMaxTousCalques(ByVal CoordX As String, ByVal CoordY As String, ByRef ValCoordX As Double, ByRef ValCoordY As Double)
        ' Val reads only the leading number and gives 0 for text that is not numeric.
        ValCoordX = Val(CoordX)
        ValCoordY = Val(CoordY)

        XminTousCalques = Math.Min(XminTousCalques, ValCoordX)
        YminTousCalques = Math.Min(YminTousCalques, ValCoordY)
        XmaxTousCalques = Math.Max(XmaxTousCalques, ValCoordX)
        YmaxTousCalques = Math.Max(YmaxTousCalques, ValCoordY)

    End Sub
End Module
