' Writes PostScript-based illustration files with %AI5 layer markers for three kinds of map. The
' first draws lines whose stroke width and dash show a statistic, optionally coloured by a second
' variable. The second links pairs of units with straight strokes between their reference points,
' and the third draws circles split into two filled halves for two variables. Every routine writes
' into the shared FileStreamAI writer. The file-level routines open it, write the prologue and map
' dressing, emit layers bracketed by %AI5_BeginLayer and LB/%AI5_EndLayer--, add legends, write
' the trailer and close it. C13a_ChoroSqueletteTracerPost only writes a layer, so its caller must
' already hold an open stream.
Imports System.IO
Imports System.Text
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Module Postscript

    ''' <summary>
    ''' Writes a complete line map file and passes its path back through the ByRef argument. Lines
    ''' come from CarteEnLignes, and legends are chosen from TypeCarteEnCours and the colour
    ''' variable's type. The stream is closed at the end, so later routines cannot write to
    ''' FileStreamAI without reopening it.
    ''' </summary>
    Public Sub C15a_LignesColoresPostTracer(ByRef FichierCarteEnregistree As String)

        Dim NomCouleurPost As String = ""


        ' Outside a macro the user picks the file name and it is stored in FichierCarteMacro.
        ' Inside a macro that stored name is reused, so a macro run relies on an earlier
        ' interactive run having set it.
        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            ' An empty name ends the routine before any stream is created, so there is nothing to
            ' close.
            If FichierCarteEnregistree = "" Then
                Exit Sub
            Else
                FichierCarteMacro = FichierCarteEnregistree
            End If
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' A StreamWriter opened on a path overwrites any existing file of that name.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        ' The prologue and map dressing must come before the first layer so that the layers sit
        ' inside the document body.
        TexteAIEcrirePrologue()
        CarteHabillagePost()

        Dim NomVarEpaisseurPost As String = ""
        Dim NomVarCouleur As String = ""

        ' The layer name records which variables drive the drawing: the thickness variable alone
        ' for "Lignes", or thickness & colour for "LignesColorees".
        Select Case TypeCarteEnCours
            Case Is = "Lignes"
                NomVarEpaisseurPost = NomVarStatSansType(NumVarSelectCercle)
                Dim Texte As String = ""
                ' Text that can hold variable names goes through TexteAIRecoder before it is
                ' written, as every label and note in this file does.
                Texte = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 0 79 128 255 Lb" + vbCrLf + "(" + NomVarEpaisseurPost + ") Ln"
                Texte = TexteAIRecoder(Texte)
                FileStreamAI.WriteLine(Texte)
            Case Is = "LignesColorees"
                NomVarEpaisseurPost = NomVarStatSansType(NumVarSelectCercle)
                NomVarCouleur = NomVarStatSansType(NumVarSelectCouleur)
                Dim Texte As String = ""
                Texte = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 0 79 128 255 Lb" + vbCrLf + "(" + NomVarEpaisseurPost + " & " + NomVarCouleur + ") Ln"
                Texte = TexteAIRecoder(Texte)
                FileStreamAI.WriteLine(Texte)
        End Select


        Dim x As Long
        Dim ValeurCouleur As String
        Dim NbCoord As Long
        Dim LigneAI As String
        Dim NumCoord As Long
        Dim Texte2 As String
        Dim ValeurNumStat As Double
        Dim ValeurStatLigneCouleurPost As String
        Dim Multi As String

        ' Lines are written from the last index down to 1, so lower-numbered lines are painted
        ' later and end up on top; index 0 is never drawn.
        For x = UBound(CarteEnLignes) To 1 Step -1
            With CarteEnLignes(x)

                ' For a TypeNominal colour variable, lines whose category IsFiltrer rejects are
                ' skipped entirely: no stroke and no note.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    ValeurCouleur = .ValeurStatCouleur
                    If IsFiltrer(ValeurCouleur) = False Then Continue For
                End If


                NbCoord = .NumCoordAI
                ' A path needs a start point and at least one further point, so lines with fewer
                ' than two coordinates write nothing.
                If NbCoord < 2 Then
                    Continue For

                ' Lines carrying the -1.0E+99 marker or a zero absolute value get a thin 0.1
                ' stroke with a 6-3 dash, the style the legend uses for its R215 sample, and a
                ' fixed R239 note instead of a value.
                ElseIf .ValeurStatLigneSignee = -1.0E+99 Or .ValeurStatLigneAbs = 0 Then
                    LigneAI = "0.1 w [6 3 6 3 6 3 ]0 d"
                    FileStreamAI.WriteLine(LigneAI)

                    ' CouleurLignePost is written verbatim as the colour operator line, so it must
                    ' already be valid PostScript.
                    FileStreamAI.WriteLine(.CouleurLignePost)
                    ' Str puts a period as decimal separator whatever the culture, and coordinates
                    ' are rounded to four decimals. The first point opens the path with m, each
                    ' later point adds a segment with l, and S strokes it.
                    LigneAI = Str(Math.Round(.CoordLigneAI(0).X, 4)) + " " + Str(Math.Round(.CoordLigneAI(0).Y, 4)) + " m"
                    FileStreamAI.WriteLine(LigneAI)

                    ' Coordinates are indexed from 0, so the last valid index is NumCoordAI - 1.
                    ' For NumCoordAI = 3, points 0, 1 and 2 are written.
                    NbCoord = NbCoord - 1
                    For NumCoord = 1 To NbCoord
                        LigneAI = Str(Math.Round(.CoordLigneAI(NumCoord).X, 4)) + " " + Str(Math.Round(.CoordLigneAI(NumCoord).Y, 4)) + " l"
                        FileStreamAI.WriteLine(LigneAI)
                    Next NumCoord

                    LigneAI = "S"
                    FileStreamAI.WriteLine(LigneAI)

                    Dim TexteFR As String = RechercheResource("R239")
                    Dim Texte As String = "/AdobeNoteAttribute (" + TexteFR + ") XT"
                    Texte = TexteAIRecoder(Texte)
                    FileStreamAI.WriteLine(Texte)

                Else
                    ' Negative values are drawn with a 4-4 dash and positive ones solid, both at
                    ' width EpaisseurLigneAI. The legend's R214 sample reproduces the dashed
                    ' style.
                    If .ValeurStatLigneSignee < 0 Then
                        LigneAI = Str(Math.Round(.EpaisseurLigneAI, 4)) + " w [4 4 4 4 4 4 ]0 d"
                        FileStreamAI.WriteLine(LigneAI)

                    Else
                        LigneAI = Str(Math.Round(.EpaisseurLigneAI, 4)) + " w [0 0 0 0 0 0 ]0 d"
                        ' Round caps and joins (1 J 1 j) are set only before solid lines, but they
                        ' stay in the graphics state for the paths that follow.
                        FileStreamAI.WriteLine("1 J 1 j")
                        FileStreamAI.WriteLine(LigneAI)
                    End If

                    FileStreamAI.WriteLine(.CouleurLignePost)
                    LigneAI = Str(Math.Round(.CoordLigneAI(0).X, 4)) + " " + Str(Math.Round(.CoordLigneAI(0).Y, 4)) + " m"
                    FileStreamAI.WriteLine(LigneAI)

                    NbCoord = NbCoord - 1
                    For NumCoord = 1 To NbCoord
                        LigneAI = Str(Math.Round(.CoordLigneAI(NumCoord).X, 4)) + " " + Str(Math.Round(.CoordLigneAI(NumCoord).Y, 4)) + " l"
                        FileStreamAI.WriteLine(LigneAI)
                    Next NumCoord

                    LigneAI = "S"
                    FileStreamAI.WriteLine(LigneAI)

                    ' Texte2 is cleared for each line so that a label never carries over from the
                    ' previous line, including when VieuxPostscript suppresses the label.
                    Texte2 = ""

                    ' The note lists the identifier, name and signed thickness value rounded to
                    ' four decimals. For coloured maps the colour value follows, translated by
                    ' NomCouleurEnFrancaisMGO when Langue is French, and falling back to the raw
                    ' value when no translation comes back.
                    Select Case TypeCarteEnCours

                        Case Is = "Lignes"
                            If VieuxPostscript = False Then
                                ValeurNumStat = .ValeurStatLigneSignee
                                Texte2 = ""
                                If ValeurNumStat = -1.0E+99 Then
                                    Texte2 = .IdenLigne + " " + .NomLigne + " [" + NomVarEpaisseurPost + "= " + RechercheResource("R215") + "]"
                                Else
                                    Texte2 = .IdenLigne + " " + .NomLigne + " [" + NomVarEpaisseurPost + "= " + Str(Math.Round(ValeurNumStat, 4)) + "]"
                                End If
                            End If

                        Case Is = "LignesColorees"
                            If VieuxPostscript = False Then
                                ValeurNumStat = .ValeurStatLigneSignee
                                If ValeurNumStat = -1.0E+99 Then
                                    Texte2 = .IdenLigne + " " + .NomLigne + " [" + NomVarEpaisseurPost + "= " + RechercheResource("R215") + "]"
                                Else
                                    Texte2 = .IdenLigne + " " + .NomLigne + " [" + NomVarEpaisseurPost + "= " + Str(Math.Round(ValeurNumStat, 4)) + "]"
                                End If

                                ValeurStatLigneCouleurPost = .ValeurStatCouleur

                                NomCouleurPost = ""
                                If Langue = "Français" Then
                                    NomCouleurPost = NomCouleurEnFrancaisMGO(ValeurStatLigneCouleurPost)
                                End If
                                If NomCouleurPost = "" Then
                                    NomCouleurPost = ValeurStatLigneCouleurPost
                                End If


                                ' A colour value equal to StringManquant is reported with the R215
                                ' text instead of a colour name.
                                If ValeurStatLigneCouleurPost = StringManquant Then
                                    Texte2 = Texte2 + "  [" + NomVarCouleur + "= " + RechercheResource("R215") + "]"
                                Else
                                    Texte2 = Texte2 + " [" + NomVarCouleur + "= " + NomCouleurPost + "]"
                                End If
                            End If

                    End Select

                    Dim Texte As String = "/AdobeNoteAttribute (" + Texte2 + ") XT"
                    Texte = TexteAIRecoder(Texte)
                    FileStreamAI.WriteLine(Texte)

                End If

            End With
        Next x

        ' Resets the dash pattern to solid so that later layers, including the legends, do not
        ' inherit the last line's dash.
        Multi = "[]0 d"
        FileStreamAI.WriteLine(Multi)


        Dim TexteAR As String
        TexteAR = "%AI5_EndLayer--"
        ' LB is written before the %AI5_EndLayer-- marker to close the layer opened above.
        TexteAR = "LB" + vbCrLf + TexteAR
        FileStreamAI.WriteLine(TexteAR)


        ' The colour legend and its chart are written before C15b_LignesPostLegende, which for
        ' this map type starts its entries at LegendeLastYPost rather than at the map's top edge.
        ' A TypeRapport variable uses the C1 legend and histogram; other types use the C2 legend
        ' and bar diagram.
        If TypeCarteEnCours = "LignesColorees" Then
            If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                C1b_ChoroRapportPostLegende()
                C1d_ChoroRapportPostHistogramme()
            Else
                C2b_ChoroNominalePostLegende()
                C2d_ChoroNominalePostDiagramBatons()
            End If
        End If

        C15b_LignesPostLegende()
        ' The trailer has to be written before Close, which flushes and releases the file.
        TexteAIEcrireTrailer()

        FileStreamAI.Close()

    End Sub

    ''' <summary>
    ''' Appends a thickness legend layer to the open FileStreamAI: up to six sample strokes from
    ''' LegendeCarteCercle, then extra samples for the dashed styles actually present among the
    ''' map's lines. Nothing is written when YaEpaisseurLigneConstante is True.
    ''' </summary>
    Private Sub C15b_LignesPostLegende()
        If YaEpaisseurLigneConstante = True Then Exit Sub

        ' The selected item of ListBox4 appears in the layer title, in the heading text and in
        ' every legend note.
        Dim NomCouleurFR As String = CStr(Fform1.ListBox4.SelectedItem)
        Dim TitreLegendeCarte As String = ""
        TitreLegendeCarte = RechercheResource("R240") + " " + NomCouleurFR

        Dim Texte As String
        Texte = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 1 255 79 79 Lb" + vbCrLf + "(" + TitreLegendeCarte + ") Ln"
        Texte = TexteAIRecoder(Texte)
        FileStreamAI.WriteLine(Texte)

        Dim YY As Double
        ' Coloured maps continue below the colour legend at LegendeLastYPost. Other maps start at
        ' the top of the map extent and first call IdentiteEcrireTextePost.
        Select Case TypeCarteEnCours
            Case Is = "LignesColorees"
                YY = LegendeLastYPost
            Case Else
                YY = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTextePost(FileStreamAI)
        End Select

        Dim XX As Double
        ' The legend column starts 20 units right of the rightmost layer. Samples run 40 units
        ' from XX, and text is anchored from XX2 = XX + 40.
        XX = Math.Round(XmaxTousCalques + 20, 4)

        Dim Ascii As Long

        TexteAIEcrire(XX, YY, TexteAIRecoder(NomCouleurFR), FileStreamAI, 10)
        ' The 20-unit step leaves room below the 10-point heading.
        YY = YY - 20

        Dim XX2 As Double = XX + 40

        Dim Controle As Object
        Dim Texte2 As String = ""

        ' Entry i is shown only if the control at position 3*i of Panel7.Controls is checked,
        ' because Ascii = Ascii2 / 3 holds exactly when Ascii2 equals 3*Ascii. For entry 2 that is
        ' the control at index 6. If the panel has fewer controls, the entry is kept.
        For Ascii = 0 To 5
            Dim Ascii2 As Long = -1
            Dim CaseCochee As Boolean = True
            For Each Controle In Fform1.Panel7.Controls
                Ascii2 = Ascii2 + 1
                If Ascii = Ascii2 / 3 Then
                    If Controle.checked = False Then
                        CaseCochee = False
                    End If
                    Exit For
                End If
            Next Controle

            If CaseCochee = False Then Continue For

            With LegendeCarteCercle(Ascii)
                ' Butt caps and miter joins replace any round caps left by the map lines, so each
                ' sample stroke is exactly 40 units long.
                FileStreamAI.WriteLine("0 J 0 j")
                FileStreamAI.WriteLine(.CouleurCirconferencePost)
                ' The stroke width is the entry's RayonCercleAI, so the sample is as thick as a
                ' map line with that value.
                Texte = Str(Math.Round(.RayonCercleAI, 4)) + " w [0 0 0 0 0 0 ]0 d"
                FileStreamAI.WriteLine(Texte)
                Texte = Str(Math.Round(XX, 4)) + " " + Str(Math.Round(YY, 4)) + " m"
                FileStreamAI.WriteLine(Texte)

                Texte = Str(Math.Round(XX + 40, 4)) + " " + Str(Math.Round(YY, 4)) + " l"
                FileStreamAI.WriteLine(Texte)

                Texte = "S"
                FileStreamAI.WriteLine(Texte)

                Dim NomCercle As String
                NomCercle = .NomCercle
                ' Colons in the entry name are replaced by spaces before the name is used in the
                ' note and the text.
                NomCercle = Replace(NomCercle, ":", " ")

                Texte2 = ""
                If VieuxPostscript = False Then
                    Texte2 = "/AdobeNoteAttribute (" + NomCercle + " [" + NomCouleurFR + "=" + Str(LegendeCarteCercle(Ascii).ValeurStatCercleSignee) + "]" + ") XT"
                    Texte2 = TexteAIRecoder(Texte2)
                    FileStreamAI.WriteLine(Texte2)
                End If


                Dim TexteAlire As String
                TexteAlire = Str(LegendeCarteCercle(Ascii).ValeurStatCercleSignee)
                ' The value is right-aligned at XX + 75 and the name starts at XX + 85, both 8
                ' point, on the sample's baseline.
                TexteAIEcrireJustifDroite(XX2 + 35, YY, TexteAlire, FileStreamAI, 8)
                TexteAIEcrire(XX2 + 45, YY, NomCercle, FileStreamAI, 8)
                ' The next entry moves down by the current width plus 5, so thicker samples get
                ' more room. With YY = 480 and width 4, the next entry sits at 471.
                YY = YY - .RayonCercleAI - 5
            End With
        Next Ascii


        Dim PresenceValeurCarteCouleur As Boolean = False
        Dim PresenceValeurNulle As Boolean = False
        ' Scans every drawn line, from index 1 as in the map loop, to decide which extra samples
        ' are needed. Negative values other than the marker need the 4-4 dashed sample; the marker
        ' or zero needs the thin 6-3 one.
        For Ascii = 1 To UBound(CarteEnLignes)
            If CarteEnLignes(Ascii).ValeurStatLigneSignee < 0 And CarteEnLignes(Ascii).ValeurStatLigneSignee <> -1.0E+99 Then
                PresenceValeurCarteCouleur = True
            End If
            If CarteEnLignes(Ascii).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(Ascii).ValeurStatLigneSignee = 0 Then
                PresenceValeurNulle = True
            End If
        Next Ascii

        If PresenceValeurCarteCouleur = True Then
            Texte = "2 w [4 4 4 4 4 4 ]0 d"
            FileStreamAI.WriteLine(Texte)
            ' Each extra sample sits 10 units below the previous entry, with its label at XX + 50.
            YY = YY - 10
            Texte = Str(Math.Round(XX, 4)) + " " + Str(Math.Round(YY, 4)) + " m"
            FileStreamAI.WriteLine(Texte)
            Texte = Str(Math.Round(XX + 40, 4)) + " " + Str(Math.Round(YY, 4)) + " l"
            FileStreamAI.WriteLine(Texte)
            Texte = "S"
            FileStreamAI.WriteLine(Texte)

            Texte2 = ""
            If VieuxPostscript = False Then
                Texte2 = "/AdobeNoteAttribute (" + RechercheResource("R214") + ")" + " XT"
                Texte2 = TexteAIRecoder(Texte2)
                FileStreamAI.WriteLine(Texte2)
            End If

            Dim TexteAlire As String = ""
            TexteAlire = RechercheResource("R214")
            TexteAIEcrire(XX2 + 10, YY, TexteAlire, FileStreamAI, 8)
        End If

        If PresenceValeurNulle = True Then
            ' Matches the 0.1 width and 6-3 dash that C15a uses for lines without a usable value.
            Texte = "0.1 w [6 3 6 3 6 3 ]0 d"
            FileStreamAI.WriteLine(Texte)
            YY = YY - 10
            Texte = Str(Math.Round(XX, 4)) + " " + Str(Math.Round(YY, 4)) + " m"
            FileStreamAI.WriteLine(Texte)
            Texte = Str(Math.Round(XX + 40, 4)) + " " + Str(Math.Round(YY, 4)) + " l"
            FileStreamAI.WriteLine(Texte)
            Texte = "S"
            FileStreamAI.WriteLine(Texte)

            Texte2 = ""
            If VieuxPostscript = False Then
                Texte2 = "/AdobeNoteAttribute (" + RechercheResource("R215") + ") XT"
                Texte2 = TexteAIRecoder(Texte2)
                FileStreamAI.WriteLine(Texte2)
            End If

            Dim TexteAlire As String = ""
            TexteAlire = RechercheResource("R215")
            TexteAIEcrire(XX2 + 10, YY, TexteAlire, FileStreamAI, 8)
        End If

        Dim ArTexte5 As String
        ArTexte5 = "%AI5_EndLayer--"
        ArTexte5 = "LB" + vbCrLf + ArTexte5
        FileStreamAI.WriteLine(ArTexte5)

    End Sub

    ''' <summary>
    ''' Writes a layer into the already open FileStreamAI that joins pairs of units of layer
    ''' CalqueCarteCercle with straight strokes. The pairs are read from the CoadjacencesChoro entry
    ''' at index nCartesCoadjacencesChoro. This routine neither opens nor closes the stream.
    ''' </summary>
    Public Sub C13a_ChoroSqueletteTracerPost()

        Dim EpaisseurTrait As String = ""

        Dim TitreLegendeCarte As String = ""
        TitreLegendeCarte = RechercheResource("R104")

        Dim Texte As String
        Texte = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 1 255 79 79 Lb" + vbCrLf + "(" + TitreLegendeCarte + ") Ln"
        Texte = TexteAIRecoder(Texte)
        FileStreamAI.WriteLine(Texte)

        Texte = "0 0 0 XA"
        FileStreamAI.WriteLine(Texte)


        Dim NbPays As Long
        Dim NbContours As Long

        Dim Position As Long
        Dim Segment As String
        Dim PosSeparateur As Long
        Dim Iden1 As String
        Dim Iden2 As String

        'Récupérer les identités des pays et leurs Centroids
        NbPays = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        ' The arrays hold NbPays + 1 slots and are filled from index 1, so slot 0 stays Nothing
        ' and lookups succeed only for identifiers of the layer's units.
        Dim IdenCarteCercle(NbPays) As String
        Dim CentroidCarteCercle(NbPays) As PointF

        Dim i As Long
        With FondAI(CalqueCarteCercle)
            For i = 1 To NbPays
                With .DataCalque(i)
                    IdenCarteCercle(i) = .Iden
                    ' The first coordinate of each unit, CoordAI(1), is the point where its links
                    ' start and end.
                    CentroidCarteCercle(i) = .CoordAI(1)
                End With
            Next
        End With

        ''Chercher le max de l'intervisibilité graphique.
        Dim NumColonne As Long
        NumColonne = nCartesCoadjacencesChoro

        Dim TexteIntervisibilite As String
        TexteIntervisibilite = CoadjacencesChoro(NumColonne)
        ' The entry is parsed as: text up to "&", then the pair count ended by "#", then one
        ' "Iden1§Iden2§limit#" segment per pair. For "x&2#A§B§0#B§C§1#" the count is 2; A-B has
        ' limit "0" and is drawn 1.5 wide, and B-C has "1" and is drawn 0.6 wide.
        Position = InStr(1, TexteIntervisibilite, "&") + 1
        TexteIntervisibilite = Mid(TexteIntervisibilite, Position)

        Position = InStr(1, TexteIntervisibilite, "#")
        NbContours = Val(Mid(TexteIntervisibilite, 1, Position - 1))
        TexteIntervisibilite = Mid(TexteIntervisibilite, Position + 1)

        Dim Maxlimit As String
        Dim f As Long
        For f = 1 To NbContours
            Position = InStr(1, TexteIntervisibilite, "#")

            Segment = Mid(TexteIntervisibilite, 1, Position - 1)

            PosSeparateur = InStr(1, Segment, "§")
            Iden1 = Mid(Segment, 1, PosSeparateur - 1)

            Segment = Mid(Segment, PosSeparateur + 1)
            PosSeparateur = InStr(1, Segment, "§")
            Iden2 = Mid(Segment, 1, PosSeparateur - 1)
            ' LTrim drops leading spaces so that the limit can compare equal to "0" or "1".
            Maxlimit = LTrim(Mid(Segment, PosSeparateur + 1))

            TexteIntervisibilite = Mid(TexteIntervisibilite, Position + 1)

            Dim IdxIden1 As Integer = -1
            Dim IdxIden2 As Integer = -1

            IdxIden1 = Array.IndexOf(IdenCarteCercle, Iden1)
            IdxIden2 = Array.IndexOf(IdenCarteCercle, Iden2)

            ' A pair is skipped, with nothing written, unless both identifiers are found among the
            ' layer's units.
            If IdxIden1 > -1 And IdxIden2 > -1 Then
                Select Case Maxlimit
                    Case Is = "0"
                        EpaisseurTrait = "1.5 w"
                    Case Is = "1"
                        EpaisseurTrait = "0.6 w"
                End Select

                FileStreamAI.WriteLine(EpaisseurTrait)

                Dim XX As Single = CentroidCarteCercle(IdxIden1).X
                Dim YY As Single = CentroidCarteCercle(IdxIden1).Y

                Dim X2 As String
                X2 = Str(Math.Round(XX, 4)) + " " + Str(Math.Round(YY, 4)) + " m"
                FileStreamAI.WriteLine(X2)

                XX = CentroidCarteCercle(IdxIden2).X
                YY = CentroidCarteCercle(IdxIden2).Y

                X2 = Str(Math.Round(XX, 4)) + " " + Str(Math.Round(YY, 4)) + " l"
                FileStreamAI.WriteLine(X2)


                X2 = " S"
                FileStreamAI.WriteLine(X2)

                Dim TexteAlire As String = ""
                If VieuxPostscript = False Then
                    ' The note names the two linked identifiers, for example "A - B".
                    TexteAlire = Iden1 + " - " + Iden2
                    TexteAlire = "/AdobeNoteAttribute (" + TexteAlire + ") XT"
                    TexteAlire = TexteAIRecoder(TexteAlire)
                    FileStreamAI.WriteLine(TexteAlire)
                End If
            End If
        Next f

        Dim Texte2 As String = "%AI5_EndLayer--"
        Texte2 = "LB" + vbCrLf + Texte2
        FileStreamAI.WriteLine(Texte2)

    End Sub

    ''' <summary>
    ''' Writes a complete two-variable circle map. Each circle of CarteEnCerclesMultiples is drawn
    ''' as two filled halves: the first variable with PinceauxChoroPost(1), the second with
    ''' PinceauxChoroPost(2), each with its own radius. The C20b legend is then appended. Unlike
    ''' C15a, this routine always asks for a file name and has no macro path.
    ''' </summary>
    Private Sub C20a_CerclesMultiplesPostTracer()
        Dim CouleurPince1 As String = PinceauxChoroPost(2)
        Dim Couleurpince2 As String = PinceauxChoroPost(1)
        Dim CouleurContoursPost As String = CouleurGdiToPostscriptContours(Color.White)

        Dim FichierCarteEnregistree As String = NommerFichierIllustration()

        If FichierCarteEnregistree <> "" Then
            FileStreamAI = New StreamWriter(FichierCarteEnregistree)

            TexteAIEcrirePrologue()
            CarteHabillagePost()

            ' ListBox4 needs at least two selected items. Items 0 and 1, joined by " // ", name
            ' the layer, and item i2 - 1 labels half i2.
            Dim NomVarCouleur As String = CStr(Fform1.ListBox4.SelectedItems(0))
            NomVarCouleur = NomVarCouleur + " // " + Fform1.ListBox4.SelectedItems(1)

            Dim Texte As String
            Texte = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 0 79 128 255 Lb" + vbCrLf + "(" + NomVarCouleur + ") Ln"
            Texte = TexteAIRecoder(Texte)
            FileStreamAI.WriteLine(Texte)

            Dim Ascii As Long
            Dim LignePost As String

            Dim i2 As Long
            Dim rsng As Double
            Dim vsng As Double
            Dim TracePost As String
            Dim Texte2 As String
            Dim Texte4 As String

            ' Circles are written from the last index down to 1, so lower indices are painted over
            ' higher ones.
            For Ascii = UBound(CarteEnCerclesMultiples) To 1 Step -1
                With CarteEnCerclesMultiples(Ascii)
                    LignePost = "0.6 w"
                    FileStreamAI.WriteLine(LignePost)

                    ' In pass i2, the brush, radius and value all belong to variable i2, and i2 is
                    ' passed on to both half-circle writers.
                    For i2 = 1 To 2
                        Select Case i2
                            Case Is = 1
                                LignePost = Couleurpince2
                            Case Is = 2
                                LignePost = CouleurPince1
                        End Select

                        FileStreamAI.WriteLine(LignePost)

                        Dim RayonCercleAI As Double = .RayonCercleAI(i2)
                        Dim ValeurStatCercle As Double = .ValeurStatCercle(i2)

                        rsng = RayonCercleAI
                        vsng = ValeurStatCercle
                        TracePost = ""
                        ' TracePost is cleared beforehand so that no earlier path text leaks in;
                        ' EcrireDemiCerclePost fills it and f then fills the shape.
                        EcrireDemiCerclePost(TracePost, rsng, .CoordCercleAI.X, .CoordCercleAI.Y, i2)

                        FileStreamAI.WriteLine(TracePost)

                        LignePost = "f"
                        FileStreamAI.WriteLine(LignePost)

                        ' Notes and the white outline are written only when VieuxPostscript is
                        ' False, so in that mode the halves are filled without outlines.
                        If VieuxPostscript = False Then
                            vsng = .ValeurStatCercle(i2)
                            Texte2 = CStr(Fform1.ListBox4.SelectedItems(CInt(i2 - 1)))
                            Texte2 = TexteAIRecoder(Texte2)

                            Texte4 = ""
                            ' The -1.0E+99 marker replaces the value with the R239 text. Otherwise
                            ' the variable name and the value, rounded to four decimals, follow
                            ' the identifier and name.
                            If vsng = -1.0E+99 Then
                                Texte4 = "/AdobeNoteAttribute (" + .IdenCercle + " " + .NomCercle + " " + RechercheResource("R239") + ") XT"
                            Else
                                Texte4 = "/AdobeNoteAttribute (" + _
                                        .IdenCercle + " " + .NomCercle + " " + "[" + Texte2 + "= " & Str(Math.Round(vsng, 4)) & "]" + ") XT"
                            End If
                            Texte4 = TexteAIRecoder(Texte4)
                            FileStreamAI.WriteLine(Texte4)

                            LignePost = CouleurContoursPost
                            FileStreamAI.WriteLine(LignePost)

                            Dim rsng1 As Double = .RayonCercleAI(1)
                            Dim rsng2 As Double = .RayonCercleAI(2)
                            TracePost = ""
                            ' The outline path is built from both radii of the circle, not only
                            ' the radius of the current half.
                            EcrireDemiCirconferencePost(TracePost, rsng1, rsng2, .CoordCercleAI.X, .CoordCercleAI.Y, i2)
                            FileStreamAI.WriteLine(TracePost)

                            LignePost = "S"
                            FileStreamAI.WriteLine(LignePost)
                            ' The same note is written after the stroke as after the fill, so both
                            ' the filled half and its outline are followed by it.
                            FileStreamAI.WriteLine(Texte4)
                        End If

                    Next
                End With
            Next Ascii

            Dim Texte5 As String

            Texte5 = "%AI5_EndLayer--"
            Texte5 = "LB" + vbCrLf + Texte5
            FileStreamAI.WriteLine(Texte5)

            ' The legend is written after the map layer is closed and before the trailer.
            C20b_CerclesMultiplesPostLegende()

            TexteAIEcrireTrailer()

            FileStreamAI.Close()
        End If
    End Sub

End Module
