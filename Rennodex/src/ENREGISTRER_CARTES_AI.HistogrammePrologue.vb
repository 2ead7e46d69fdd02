' Writes parts of an Adobe Illustrator (AI5 PostScript) map file through the shared FileStreamAI
' writer: the histogram block at the foot of a choropleth legend, the save dialog that picks the
' file name, the document prologue and the trailer. The routines share module state such as Nclas,
' Born, the class counts, the legend position LegendeLastXPost/LegendeLastYPost and the
' VieuxPostscript flag. NommerFichierAI sets VieuxPostscript, and the histogram routine then
' leaves out every AdobeNoteAttribute note when it is true. EcrirePrologueAI opens the PostScript
' document with its setup section, and EcrireTrailerAI ends the page and the document.
Partial Module ENREGISTRER_CARTES_AI

    ''' <summary>
    ''' Draws three things in order: a text heading, one bar per class whose area is proportional to
    ''' the class count, and a 130-interval view with a cumulative curve and vertical ticks below
    ''' the bars. Everything is placed relative to the last legend position, which moves down 220
    ''' points when drawing succeeds.
    ''' </summary>
    Private Sub C1d_ChoroRapportHistogrammeAI()

        ' Must stay equal to the first bound of TABHIS and to the 130-point width of the drawing,
        ' because each interval i is drawn at x = 20 + i.
        Dim NbI As Integer = 130 'Nombre d'Intervalles de l'histogramme

        Dim i As Long, ClasseModeHisto As Integer
        Dim Rep As String, TEXTEC As String
        Dim XL0L1 As Double, YL0L1 As Double
        Dim YUsrs As Double, YUsr As Double, dZ As Double, dY As Double
        Dim TEXTE As String
        Dim MinC As Double, MaxC As Double
        Dim ecart As Double
        Dim j As Long
        Dim MinY As Double, MaxY As Double
        Dim ComptesCumules As Double
        Dim PCULX As Double, PCULY As Double, XDroiteBarre As Double
        Dim LL As Integer
        Dim dX As Double, Dyk As Double
        Dim DYEff As Double
        Dim PosDensite As Long

        Dim PcumY As Double

        ' TABHIS rows 1..NbI hold a count in column 1 and the interval's lower and upper bounds in
        ' columns 2 and 3, as read further down. TABYHIS is indexed 1..Nclas like the classes.
        Dim TABHIS(130, 3) As Double, TABYHIS() As Double, ColorPa(,) As Integer
        ReDim TABYHIS(Nclas)

        'Gamme de couleurs
        ReDim ColorPa(0, 0)

        GAMMES_COULEURS.SelectionnerGammeCouleur(ColorPa)

        'calcul de l'effectif maxi des classes et du n° de la classe
        i = 0
        For j = 1 To Nclas
            If i < EffectifsHistogramme(j) Then
                i = EffectifsHistogramme(j)
                ClasseModeHisto = j
            End If
        Next j

        'Partie supérieure
        Rep = NomVarStatSansType(NumVarSelectCouleur)
        TEXTEC = RechercheResource("T0292") '"Histogramme de la variable, sommée par unité spatiale"
        TEXTEC = TEXTEC & vbCr & RechercheResource("T0293") '"indicateur synthétique comprenant L'ensemble des unités spatiales"
        TEXTEC = TEXTEC & vbCr & RechercheResource("T0294") '"La donnée est diagrammée par de la couleur proportionnelle au rapport durée / nombre de départs"
        TEXTEC = TEXTEC & vbCr & "'" & Rep & "'"
        TEXTEC = TEXTEC & vbCr & RechercheResource("T0219") & Str(i) & " " & RechercheResource("T0295") & Str(ClasseModeHisto) '"Effectif le plus élevé :" & " ... en classe ..."
        ' A heading longer than 250 characters first drops the modal-class line. If it is still
        ' too long, the second check cuts it with Mid.
        If Len(TEXTEC) > 250 Then TEXTEC = RechercheResource("T0292") & vbCr & RechercheResource("T0293") & vbCr & RechercheResource("T0294") & vbCr & "'" & Rep & "'"
        If Len(TEXTEC) > 250 Then TEXTEC = Mid(TEXTEC, 1, 255)
        ' The heading sits at the last legend X, 60 points below the last legend Y. Every later
        ' coordinate is offset by XL0L1 and YL0L1.
        XL0L1 = LegendeLastXPost
        YL0L1 = LegendeLastYPost - 60
        TEXTEC = RecoderTexteAI(TEXTEC)
        EcrireTexteAI(XL0L1 + 20, YL0L1, TEXTEC, FileStreamAI, 5)

        'Calcul des effectifs proportionnels à la largeur des intervalles
        YUsrs = -1.0E+99
        For i = 1 To Nclas
            ecart = Math.Abs(Born(i) - Born(i - 1))
            If ecart > 0 Then
                ' Count divided by class width gives a density, so wide classes are not drawn too
                ' tall. For example, 20 items over a width of 4 give 5. Classes with zero width
                ' get 0.
                TABYHIS(i) = EffectifsHistogramme(i) / ecart
                YUsrs = Math.Max(YUsrs, TABYHIS(i))
            Else
                TABYHIS(i) = 0
            End If
        Next i

        'Partie centrale Choroplèthes
        'Histogramme gris
        MinC = Born(0)
        MaxC = Born(Nclas)

        'Limites X1 et X2 des classe s(fin de classe précédente et fin de classe courante) sur ne taille totale de 130 + axes
        ecart = Math.Abs(MaxC - MinC)
        ' When all bounds are equal or the largest density is zero, nothing is drawn and the
        ' legend position is not moved. The closing "LB" line is still written.
        If ecart <> 0 And YUsrs <> 0 Then
            'pour chaque classe
            FileStreamAI.WriteLine("0.2 w") ' épaisseur du trait
            For i = 1 To Nclas
                ' With CheckBox4 off, each class uses its colour pen. With it on, it uses a
                ' pattern, except on "CerclesColores" maps, which keep the colour pen.
                If Fform1.CheckBox4.Checked = False Then
                    FileStreamAI.WriteLine(PinceauxChoroPost(i))
                Else
                    If TypeCarteEnCours <> "CerclesColores" Then
                        TrameAI(i)
                    Else
                        FileStreamAI.WriteLine(PinceauxChoroPost(i))
                    End If
                End If
                ' Maps bounds onto 130 points of width starting at x = 20. Example: Born(0)=0,
                ' Born(Nclas)=65, class 10..20 gives PCULX 40 and XDroiteBarre 60.
                PCULX = (130 / ecart) * (Born(i - 1) - Born(0)) + 20 'PCULX et PCULY sont le Point Courant sur L'Histogramme
                XDroiteBarre = (130 / ecart) * (Born(i) - Born(0)) + 20
                'Limite gauche par rapport au translate général de AI
                PCULX = PCULX + XL0L1
                XDroiteBarre = XDroiteBarre + XL0L1
                'hauteur maxi chosie 60 suffisants, sans frontières
                If Effectifs(i) > 0 Then
                    ' The densest class gets 60 points of height. A class with items never gets
                    ' less than 1 point. For example, YUsrs = 5 and density 2 give 24. Presence is
                    ' tested on Effectifs, while the height comes from EffectifsHistogramme
                    ' through TABYHIS.
                    DYEff = (60 / YUsrs) * TABYHIS(i)
                    If DYEff < 1 Then DYEff = 1
                Else
                    DYEff = 0
                End If
                ' Shifts the bar top so that it stands on the baseline 100 points below YL0L1,
                ' which is also the value of Dyk.
                DYEff = DYEff - 100
                DYEff = DYEff + YL0L1

                Dyk = YL0L1 - 100
                'petit segment avec épaisseur
                If Born(i) <> Born(i - 1) Then
                    ' A class with items becomes a closed, painted rectangle ("m", four "l", "b").
                    ' An empty class becomes a black stroked segment along the baseline, because
                    ' its DYEff is 0 - 100 + YL0L1.
                    If Effectifs(i) > 0 Then
                        TEXTE = Str(Math.Round(PCULX, 1)) & " " & Str(Math.Round(Dyk, 1)) & " m"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(XDroiteBarre, 1)) & " " & Str(Math.Round(Dyk, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(XDroiteBarre, 1)) & " " & Str(Math.Round(DYEff, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(PCULX, 1)) & " " & Str(Math.Round(DYEff, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(PCULX, 1)) & " " & Str(Math.Round(Dyk, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = "b"
                        FileStreamAI.WriteLine(TEXTE)
                    Else
                        FileStreamAI.WriteLine("0 0 0 Xa")
                        TEXTE = Str(Math.Round(XDroiteBarre, 1)) & " " & Str(Math.Round(DYEff, 1)) & " m"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(PCULX, 1)) & " " & Str(Math.Round(DYEff, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = "S"
                        FileStreamAI.WriteLine(TEXTE)
                    End If

                    ' commentaire
                    TEXTE = ""
                    MinY = 0 : MaxY = 0
                    ' If the selected list item contains "DENSI" or "DICHT" in upper case, the
                    ' bounds are treated as logarithms and shown as Exp values rounded to 2
                    ' decimals. Any exception is ignored, which leaves whatever was assigned
                    ' before it.
                    PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI", CompareMethod.Binary)
                    If PosDensite = 0 Then
                        PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT", CompareMethod.Binary)
                    End If

                    If PosDensite > 0 Then
                        'transforme si densité
                        Try
                            MinY = Math.Exp(Born(i - 1))
                            MinY = Math.Round(MinY, 2)
                            MaxY = Math.Exp(Born(i))
                            MaxY = Math.Round(MaxY, 2)
                        Catch
                        End Try
                    Else
                        MinY = Born(i - 1)
                        MaxY = Born(i)
                    End If
                    ' Notes attached to each bar are written only for files not chosen as .a6 in
                    ' NommerFichierAI.
                    If Not VieuxPostscript Then
                        TEXTE = "/AdobeNoteAttribute ([" & RechercheResource("T0308") & " n°" & Str(i) & "] " '"Classe n°"
                        TEXTE = TEXTE & "[min :" & Str(Math.Round(MinY, 4)) & "]"
                        TEXTE = TEXTE & "[max :" & Str(Math.Round(MaxY, 4)) & "] "
                        TEXTE = TEXTE & "[" & RechercheResource("T0309") & " :" & Str(Effectifs(i)) & "] "
                        TEXTE = TEXTE & ") XT"
                        TEXTE = RecoderTexteAI(TEXTE)
                        FileStreamAI.WriteLine(TEXTE)
                    End If
                End If
            Next i

            FileStreamAI.WriteLine("0 0 1 XA")

            'COURBE de densité
            FileStreamAI.WriteLine("0.4 w")
            ' Fills TABHIS with NbI intervals of counts and bounds, which the curve and the ticks
            ' below both use.
            HistogrammeEffectifsCourbeDiagramme(TABHIS, NbI)
            'calcule facteur de tralation Y du dessin de la courbe
            ComptesCumules = 0
            ' The total count normalises the curve, so that the last cumulative point reaches 60
            ' points above the baseline.
            For i = 1 To NbI : ComptesCumules = TABHIS(i, 1) + ComptesCumules : Next i
            PcumY = 0
            PCULX = 20 : PCULY = -100
            LL = 0
            ' Draws the cumulative distribution. Empty intervals are skipped, except the last one,
            ' so the curve joins straight across gaps and always ends at the full total. The first
            ' drawn point starts with a move to (20, -100). For example, with a total of 200, a
            ' cumulative count of 50 at i = 10 gives the point (30, 60*0.25 - 100 = -85).
            For i = 1 To NbI
                'saute les classes vides
                If TABHIS(i, 1) = 0 And i < NbI Then
                    GoTo SautClasseVide : End If
                'Ici on a un Point Courant pour calculer le suivant
                PcumY = PcumY + TABHIS(i, 1)
                dX = i * 1 + 20
                dY = 60 * (PcumY / ComptesCumules)
                dY = dY - 100

                'COURBE DENSITE
                Select Case LL
                    Case 0
                        TEXTE = Str(Math.Round(PCULX + XL0L1, 1)) & " " & Str(Math.Round(PCULY + YL0L1, 1)) & " m"
                        FileStreamAI.WriteLine(TEXTE)
                        TEXTE = Str(Math.Round(dX + XL0L1, 1)) & " " & Str(Math.Round(dY + YL0L1, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                        LL = 1
                    Case 1
                        TEXTE = Str(Math.Round(dX + XL0L1, 1)) & " " & Str(Math.Round(dY + YL0L1, 1)) & " l"
                        FileStreamAI.WriteLine(TEXTE)
                End Select

                'Fonction de transfert Y à utiliser ici
                PCULY = dY
                PCULX = dX
SautClasseVide:
            Next i

            FileStreamAI.WriteLine("S")

            ' commentaire
            TEXTE = ""
            If Not VieuxPostscript Then
                TEXTE = "/AdobeNoteAttribute (" & RechercheResource("T0312") & ") XT" 'effectifs de chaque classe dans chaque unité spatiale"
                TEXTE = RecoderTexteAI(TEXTE)
                FileStreamAI.WriteLine(TEXTE)
            End If

            ' Ticks are red when colours are used and black when patterns are used, matching the
            ' CheckBox4 choice made for the bars.
            If Fform1.CheckBox4.Checked = False Then
                FileStreamAI.WriteLine("1 0 0 XA") 'rouge
            Else
                FileStreamAI.WriteLine("0 0 0 XA") 'noir
            End If

            'lignes de niveau en dessous de la courbe de densité
            FileStreamAI.WriteLine("0.4 w")
            ' Ticks hang down from 1 point below the baseline. PCULX advances one point per
            ' interval, including empty ones, so the tick for interval i is at x = 19 + i.
            PCULX = 20 : PCULY = -101
            ' YUsr becomes the largest interval count, so the tallest tick is 40 points long.
            YUsr = -1.0E+99
            For i = 1 To NbI
                YUsr = Math.Max(YUsr, TABHIS(i, 1))
            Next i
            For i = 1 To NbI
                'saute les classes vides
                If TABHIS(i, 1) = 0 Then
                    PCULX = PCULX + 1
                    GoTo SautClasseVideLN
                End If
                ' For example, YUsr = 80 and a count of 20 give a tick 10 points long, from -101
                ' down to -111. Any non-empty interval gets at least 1 point.
                dZ = (40 / YUsr) * TABHIS(i, 1)
                If TABHIS(i, 1) > 0 And dZ < 1 Then dZ = 1
                dY = PCULY - dZ
                'ligne de niveau
                TEXTE = Str(Math.Round(PCULX + XL0L1, 1)) & " " & Str(Math.Round(PCULY + YL0L1, 1)) & " m"
                FileStreamAI.WriteLine(TEXTE)
                TEXTE = Str(Math.Round(PCULX + XL0L1, 1)) & " " & Str(Math.Round(dY + YL0L1, 1)) & " l"
                FileStreamAI.WriteLine(TEXTE)
                FileStreamAI.WriteLine("S")
                MinY = 0 : MaxY = 0
                PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI", CompareMethod.Binary)
                If PosDensite = 0 Then
                    PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT", CompareMethod.Binary)
                End If

                If PosDensite > 0 Then
                    'transforme si densité
                    Try
                        MinY = Math.Exp(TABHIS(i, 2))
                        MinY = Math.Round(MinY, 2)
                        MaxY = Math.Exp(TABHIS(i, 3))
                        MaxY = Math.Round(MaxY, 2)
                    Catch
                    End Try
                Else
                    MinY = TABHIS(i, 2)
                    MaxY = TABHIS(i, 3)
                End If


                ' commentaire
                If Not VieuxPostscript Then
                    TEXTE = "/AdobeNoteAttribute ([" & RechercheResource("T0309") & " :" & Str(TABHIS(i, 1)) & "] "
                    TEXTE = TEXTE & "[min : " & Str(Math.Round(MinY, 4)) & "] "
                    TEXTE = TEXTE & "[max : " & Str(Math.Round(MaxY, 4)) & "] )" & " XT"
                    TEXTE = RecoderTexteAI(TEXTE)
                    FileStreamAI.WriteLine(TEXTE)
                End If

                PCULX = PCULX + 1
SautClasseVideLN:
            Next i

            'décalage de hauteur de partie légendage
            LegendeLastYPost = LegendeLastYPost - 220
        End If

        ' "LB" closes the legend's layer (C1b_ChoroRapportLegendeAI), which holds the histogram.
        FileStreamAI.WriteLine("LB" & vbCrLf & "%AI5_EndLayer--")

    End Sub

    ''' <summary>
    ''' Opens a save dialog prefilled with NomFichierEnregistrer() and returns the chosen path, or
    ''' an empty string on cancel. A name whose last character is "6" (the .a6 choice) has that
    ''' character replaced by "i", so "carte.a6" is written as "carte.ai", and VieuxPostscript is
    ''' set to true. Any other name sets VieuxPostscript to false.
    ''' </summary>
    Public Function NommerFichierAI() As String

        Dim FilterAI As String, CapCommonDialog As String
        Dim DialogTitle As String, NomFichierAI As String

        ' The filter lists .ai first and .a6 second, and the rest of the function relies on the
        ' .a6 extension ending in "6".
        FilterAI = RechercheResource("T0306") & " (*.ai)|*.ai|" & RechercheResource("T0307") & " (*.a6)|*.a6" ' "Fichier Adobe (*.ai)|*.ai|Caos pour photogravure (*.a6)|*.a6"
        CapCommonDialog = RechercheResource("T0284") '"Titre de la carte"
        DialogTitle = RechercheResource("T0101") '"Sauvegarder la carte"

        Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog
        SaveFileDialog.FileName = NomFichierEnregistrer()
        SaveFileDialog.Filter = FilterAI
        SaveFileDialog.Title = CapCommonDialog
        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            NomFichierAI = SaveFileDialog.FileName
            If Mid(NomFichierAI, Len(NomFichierAI), 1) = "6" Then
                NomFichierAI = Mid(NomFichierAI, 1, Len(NomFichierAI) - 1) & "i"
                VieuxPostscript = True
            Else
                VieuxPostscript = False
            End If
            Fform1.Text = RechercheResource("T0133") '"Carte en cours de réalisation..."
            System.Threading.Thread.Sleep(1000)
        Else
            NomFichierAI = ""
        End If

        ' Runs in both branches, so pending window messages, such as the form's new caption, are
        ' processed before the caller starts writing.
        Application.DoEvents() 'IMPORTANT C'est ici que l'on agit

        Return NomFichierAI

    End Function

    ''' <summary>
    ''' Writes the fixed DSC header with a constant bounding box, then the lines from PrologAI, the
    ''' layer count of 2 and the setup section that initialises the three procsets.
    ''' </summary>
    Public Sub EcrirePrologueAI()
        Dim i As Long
        FileStreamAI.WriteLine("%!PS-Adobe-3.0")
        FileStreamAI.WriteLine("%%Creator: Rennodex V5 Windows")
        FileStreamAI.WriteLine("%%HiResBoundingBox: " & "48.5 316.7227 366.167 711.0562")
        FileStreamAI.WriteLine("%%DocumentProcessColors: Black")
        FileStreamAI.WriteLine("%%DocumentNeededResources: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%+ procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%+ procset Adobe_pattern_AI5 1.0 0")
        FileStreamAI.WriteLine("%AI5_FileFormat 2.0") 'doit etre avant %AI%5_NumLayers
        For i = 1 To Val(PrologAI(0))
            FileStreamAI.WriteLine(PrologAI(i))
        Next i

        FileStreamAI.WriteLine("%AI5_NumLayers: 2")
        FileStreamAI.WriteLine("%AI5_OpenViewLayers: 77")
        FileStreamAI.WriteLine("%%EndComments")
        FileStreamAI.WriteLine("%%BeginProlog")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_pattern_AI5 1.0 0")
        FileStreamAI.WriteLine("%%EndProlog")
        FileStreamAI.WriteLine("%%BeginSetup")
        FileStreamAI.WriteLine("Adobe_level2_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5_vars Adobe_Illustrator_AI5 Adobe_pattern_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /initialize get exec")

        ' When patterns are chosen, dot or line patterns for Nclas classes are defined inside the
        ' setup section, before any drawing.
        If Fform1.CheckBox4.Checked = True Then
            If Fform1.RadioButton1.Checked = True Then
                DefinirTramesPoints(Nclas)
            Else
                DefinirTramesLignes(Nclas)
            End If
        End If

        FileStreamAI.WriteLine("%%EndSetup")
    End Sub

    ''' <summary>
    ''' Ends the page, then runs the terminate procedures in the reverse order of their
    ''' initialisation in EcrirePrologueAI.
    ''' </summary>
    Public Sub EcrireTrailerAI()
        FileStreamAI.WriteLine("%%PageTrailer")
        FileStreamAI.WriteLine("gsave annotatepage grestore showpage")
        'fermer AI
        FileStreamAI.WriteLine("%%Trailer")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /terminate get exec")
        FileStreamAI.WriteLine("Adobe_pattern_AI5 /terminate get exec")
        FileStreamAI.WriteLine("Adobe_level2_AI5 /terminate get exec")
        FileStreamAI.WriteLine("%%EOF")
    End Sub

End Module
