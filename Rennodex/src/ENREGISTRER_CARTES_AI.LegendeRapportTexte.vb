' Writes the legend of a ratio-variable choropleth map into an Adobe Illustrator file as raw
' Illustrator operators, all through the shared writer FileStreamAI. C1b_ChoroRapportLegendeAI
' opens a layer and stacks one swatch per class, from the highest class down. Each swatch is
' filled by a pen string or by TrameAI and drawn by C1c_ChoroRapportLegendeCaissonAI. It then adds
' the class-0 swatch and, when enabled, a table of Moran and Geary autocorrelation values.
' EcrireTexteAI and EcrireTexte30DegresAI emit every text object, and the final legend position is
' left in LegendeLastXPost and LegendeLastYPost.
Imports System.IO

Partial Module ENREGISTRER_CARTES_AI

#Region "Procédures de legende ECW pour Adobe Illustrator"
    ''' <summary>
    ''' Builds the whole legend column: it starts at (XmaxTousCalques, YmaxTousCalques) and moves
    ''' down 20 units per swatch. Born must hold the class bounds for indexes 0 to Nclas, and
    ''' Moyennes, EcartTypes and Effectifs must hold per-class values for the same classes.
    ''' </summary>
    Private Sub C1b_ChoroRapportLegendeAI()
        Dim MotCle As String
        Dim XX As Double
        Dim YY As Double
        Dim ChaineLegende As String
        Dim Variable As String
        Dim ChaineOrdre As String
        Dim EspacesMoran As String
        Dim ChaineEspaces As String
        Dim ChaineLegendeTypes As String
        Dim Valeur As Double
        Dim ValeurMin As Double
        Dim ValeurMax As Double
        Dim XXdiam As Double
        Dim YYdiam As Double
        Dim Moyenne As Double
        Dim EcartType As Double
        Dim NoteChoroplethe As String
        Dim I1 As Long

        ' Colour 0 0 0 and line width 0.2 are set before the layer opens, so the swatch outlines
        ' below are drawn with them.
        MotCle = "0 0 0 XA"
        FileStreamAI.WriteLine(MotCle)

        MotCle = "0.2 w"
        FileStreamAI.WriteLine(MotCle)

        Variable = Rennodex._INITIALISATIONS.NomVarStatSansType(Rennodex._INITIALISATIONS.NumVarSelectCouleur)

        Dim ChaineV As String = RechercheResource("T0303") & " " & Variable

        ' The layer header and its name go through RecoderTexteAI as a single block before
        ' writing.
        Dim C As String = "%AI5_BeginLayer" & vbCrLf
        C &= "1 1 1 1 0 0 4 255 255 79 Lb" & vbCrLf
        C &= "(" & ChaineV & ") Ln"
        C = RecoderTexteAI(C)
        FileStreamAI.WriteLine(C)

        IdentiteEcrireTexteAI(FileStreamAI)

        Dim S As String = RecoderTexteAI(NomDiscret & " " & Variable)
        ' The title sits 20 units right of the rightmost extent of all layers, at their top, in
        ' size 10.
        EcrireTexteAI(Math.Round(XmaxTousCalques + 20, 4), Math.Round(YmaxTousCalques, 4), S, FileStreamAI, 10)

        ' XX stays fixed as the legend's left edge; YY is the top of the current swatch slot and
        ' drops by 20 after each swatch.
        XX = Math.Round(XmaxTousCalques, 4)
        YY = Math.Round(YmaxTousCalques, 4)
        ' Walking from Nclas down to 1 puts the highest class at the top; each swatch is labelled
        ' with its upper bound Born(I).
        For I = Nclas To 1 Step -1

            ' A pen string is used unless CheckBox4 asks for patterns; circle maps keep the pen
            ' even then, and only the other map types get TrameAI.
            If FICHIER_UTILITAIRES.Fform1.CheckBox4.Checked = False Then
                FileStreamAI.WriteLine(PinceauxChoroPost(I))
            Else
                If TypeCarteEnCours <> "CerclesColores" Then
                    TrameAI(I)
                Else
                    FileStreamAI.WriteLine(PinceauxChoroPost(I))
                End If

            End If

            ' These are reset on every pass, so if the Exp block below throws, the note shows
            ' zeros rather than the previous class's values.
            ValeurMin = 0
            ValeurMax = 0
            Moyenne = 0
            EcartType = 0

#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            ' A selected variable whose upper-cased name contains DENSI or DICHT has its bounds,
            ' means and deviations stored as logarithms, so Exp turns them back into real values;
            ' e.g. Born(I) = 2.302585 gives 10.
            I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DENSI")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            If I1 = 0 Then
#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
                I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DICHT")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            End If
            If I1 > 0 Then
                Try
                    ValeurMin = Math.Round(Math.Exp(Born(I - 1)), 4)
                    ValeurMax = Math.Round(Math.Exp(Born(I)), 4)
                    Moyenne = Math.Round(Math.Exp(Moyennes(I)), 2)
                    EcartType = Math.Round(Math.Exp(EcartTypes(I)), 2)
                Catch
                End Try
            Else
                ValeurMin = Math.Round(Born(I - 1), 4)
                ValeurMax = Math.Round(Born(I), 4)
                Moyenne = Math.Round(Moyennes(I), 2)
                EcartType = Math.Round(EcartTypes(I), 2)
            End If
            NoteChoroplethe = ""
            ' The note is built only for the newer format; otherwise an empty note is passed on,
            ' and C1c does not write it in that case anyway.
            If VieuxPostscript = False Then
                ' Str always uses a dot as decimal separator and puts a leading space before
                ' non-negative numbers, e.g. Str(12.5) gives " 12.5".
                NoteChoroplethe = "/AdobeNoteAttribute ([" & RechercheResource("T0308") & " n°" & Str(I) & "] "
                NoteChoroplethe = NoteChoroplethe & "[min :" & Str(ValeurMin) & "]"
                NoteChoroplethe = NoteChoroplethe & "[max :" & Str(ValeurMax) & "] "
                NoteChoroplethe = NoteChoroplethe & "[" & RechercheResource("T0309") & " :" & Str(Effectifs(I)) & "] "
                NoteChoroplethe = NoteChoroplethe & "[" & RechercheResource("T0310") & " :" & Str(Moyenne) & "] "
                NoteChoroplethe = NoteChoroplethe & "[" & RechercheResource("T0311") & " :" & Str(EcartType) & "]"
                NoteChoroplethe = NoteChoroplethe & ") XT"
            End If
            NoteChoroplethe = RecoderTexteAI(NoteChoroplethe)

#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DENSI")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            If I1 = 0 Then
#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
                I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DICHT")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            End If
            If I1 > 0 Then
                Try
                    Valeur = Math.Round(Math.Exp(Born(I)), 2)
                Catch
                End Try
            Else
                Valeur = Born(I)
            End If
            ChaineLegendeTypes = Str(Math.Round(Valeur, 2))

            ' C1c draws the 30 by 15 box at (XX+20..XX+50, YY-25..YY-40) and writes the label 2
            ' units above its top edge.
            C1c_ChoroRapportLegendeCaissonAI(XX, YY, ChaineLegendeTypes, NoteChoroplethe)

            YY = YY - 20

        Next I

#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
        ' The lowest bound Born(0) has no swatch of its own; it closes the scale under the last
        ' box.
        I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DENSI")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
        If I1 = 0 Then
#Disable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
            I1 = InStr(1, UCase(FICHIER_UTILITAIRES.Fform1.ListBox1.SelectedItem), "DICHT")
#Enable Warning BC42016 ' Conversion de "ByRef/ByVal" à Microsoft.VisualBasic.CompareMethod.'.
        End If
        If I1 > 0 Then
            Try
                Valeur = Math.Round(Math.Exp(Born(0)), 2)
            Catch ex As Exception

            End Try
        Else
            Valeur = Born(0)
        End If
        ChaineLegendeTypes = Str(Math.Round(Valeur, 2))

        ' XX+55 is the same label column C1c uses; with YY already moved down 20, YY-23 falls 3
        ' units below the last box's bottom edge (old YY-40).
        XXdiam = XX + 55
        YYdiam = YY - 25 + 2

        EcrireTexteAI(XXdiam, YYdiam, ChaineLegendeTypes, FileStreamAI, 8)

        ' Class 0 gets its own swatch only when it has members; it takes the next slot, so the
        ' Born(0) label sits just above it.
        If Effectifs(0) > 0 Then

            FileStreamAI.WriteLine(PinceauxChoroPost(0))

            ChaineLegendeTypes = RechercheResource("T0289")
            NoteChoroplethe = ""
            If VieuxPostscript = False Then
                ' Unlike the class notes, this one carries only the label text.
                NoteChoroplethe = "/AdobeNoteAttribute (" & "[" & ChaineLegendeTypes & "]" & ") XT"
                NoteChoroplethe = RecoderTexteAI(NoteChoroplethe)
            End If
            C1c_ChoroRapportLegendeCaissonAI(XX, YY, ChaineLegendeTypes, NoteChoroplethe)
            YY = YY - 20

        End If

        Dim CadreAutocorrelation As Rectangle
        ' The autocorrelation table is shown only for ratio maps: either Choro_VariableRapport, or
        ' Choro+Cercles when the colour variable's statistic type is TypeRapport.
        If (TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport") Or
            (TypeCarteEnCours = "Choro_VariableRapport") Then

            If OrdreVoisinageEnCours > 0 And FICHIER_UTILITAIRES.Fform1.CheckBox19.Checked Then

                ' Moves the table down one more slot so it clears the class-0 swatch.
                If Effectifs(0) > 0 Then
                    YYdiam = YYdiam - 20
                End If

                ' The frame is 105 wide and 135 high, hanging down from its top-left corner at
                ' (XX+20, YYdiam-10), and is drawn as a closed path ending with s.
                CadreAutocorrelation.Y = YYdiam - 10
                CadreAutocorrelation.X = XX + 20
                CadreAutocorrelation.Width = 105
                CadreAutocorrelation.Height = 135
                FileStreamAI.WriteLine("0 0 0 XA")
                FileStreamAI.WriteLine("0.25 w")
                ChaineLegende = Str(CadreAutocorrelation.X) & " " & Str(CadreAutocorrelation.Y) & " m"
                FileStreamAI.WriteLine(ChaineLegende)
                ChaineLegende = Str(CadreAutocorrelation.X + CadreAutocorrelation.Width) & " " & Str(CadreAutocorrelation.Y) & " L"
                FileStreamAI.WriteLine(ChaineLegende)
                ChaineLegende = Str(CadreAutocorrelation.X + CadreAutocorrelation.Width) & " " & Str(CadreAutocorrelation.Y - CadreAutocorrelation.Height) & " L"
                FileStreamAI.WriteLine(ChaineLegende)
                ChaineLegende = Str(CadreAutocorrelation.X) & " " & Str(CadreAutocorrelation.Y - CadreAutocorrelation.Height) & " L"
                FileStreamAI.WriteLine(ChaineLegende)
                ChaineLegende = Str(CadreAutocorrelation.X) & " " & Str(CadreAutocorrelation.Y) & " L"
                FileStreamAI.WriteLine(ChaineLegende)
                FileStreamAI.WriteLine("s")

                ' Three header lines follow at decreasing heights; the value rows then start 10
                ' units lower.
                YYdiam = YYdiam - 20
                ChaineLegende = RechercheResource("T0286")
                EcrireTexteAI(XX + 23, YYdiam, ChaineLegende, FileStreamAI, 8)
                YYdiam = YYdiam - 9
                ChaineLegende = RechercheResource("T0288")
                EcrireTexteAI(XX + 23, YYdiam, ChaineLegende, FileStreamAI, 8)
                YYdiam = YYdiam - 10
                ChaineLegende = RechercheResource("T0287")
                EcrireTexteAI(XX + 23, YYdiam, ChaineLegende, FileStreamAI, 8)
                ' One row per neighbourhood order, 10 units apart; with the 135-unit frame,
                ' roughly ten orders fit inside it.
                For I As Integer = 1 To OrdreVoisinageEnCours
                    YYdiam = YYdiam - 10
                    ChaineOrdre = Format(I, "##")
                    ' Orders below 10 get three leading spaces and two-digit orders get one, so
                    ' the digits end up roughly aligned.
                    If I < 10 Then
                        ChaineOrdre = "   " & ChaineOrdre
                    Else
                        ChaineOrdre = " " & ChaineOrdre
                    End If
#Disable Warning BC42016 ' Conversion de "Double" à "String".
                    Dim ValeurM As Double = AutoCorrMoran(I)
#Enable Warning BC42016 ' Conversion de "Double" à "String".
                    ' -1.0E+99 marks an order with no computed index, and that sentinel or NaN
                    ' prints as xxxx.
                    If ValeurM <> -1.0E+99 And Not Double.IsNaN(ValeurM) Then
                        ChaineLegende = Format(ValeurM, "##0.00")
                        ' Format follows the current culture's decimal separator, so both forms of
                        ' zero are tested; only a value that formats to zero gets the extra
                        ' leading space.
                        If ChaineLegende = "0.00" Or ChaineLegende = "0,00" Then
                            ChaineLegende = " " & ChaineLegende
                        End If
                    Else
                        ChaineLegende = "xxxx  "
                    End If
                    ' A negative value gets one space fewer, so its minus sign takes that space's
                    ' place; a NaN value also gets the shorter gap.
                    If ValeurM >= 0 Or ValeurM = -1.0E+99 Then
                        EspacesMoran = "       "
                    Else
                        EspacesMoran = "      "
                    End If
#Disable Warning BC42016 ' Conversion de "Double" à "String".
                    Dim ValeurC As Double = AutoCorrGeary(I)
#Enable Warning BC42016 ' Conversion de "Double" à "String".
                    If ValeurC <> -1.0E+99 And Not Double.IsNaN(ValeurC) Then
                        ChaineLegendeTypes = Format(ValeurC, "##0.00")
                        ChaineLegendeTypes = ChaineLegendeTypes & " "
                    Else
                        ChaineLegendeTypes = "xxxx"
                    End If
                    If ValeurC >= 0 Or ValeurC = -1.0E+99 Then
                        ChaineEspaces = "          "
                    Else
                        ChaineEspaces = "         "
                    End If
                    ' Example row for order 3, Moran 0.25, Geary -0.1: "   3" + 7 spaces + "0.25"
                    ' + 9 spaces + "-0.10 ".
                    Variable = ChaineOrdre & EspacesMoran & ChaineLegende & ChaineEspaces & ChaineLegendeTypes
                    EcrireTexteAI(XX + 23, YYdiam, Variable, FileStreamAI, 8)

                Next I
            End If

        End If

        ' The layer opened with %AI5_BeginLayer stays open: the histogram that follows
        ' (C1d_ChoroRapportHistogrammeAI) is drawn in it and closes it.

        LegendeLastXPost = XX

        ' The stored Y is where the following drawing should start: 40 above the last table row
        ' when the table was drawn, otherwise 5 above the next empty swatch slot.
        If (TypeCarteEnCours = "Choro+Cercles" And TypeStat(NumVarSelectCouleur) = "TypeRapport") Or
            (TypeCarteEnCours = "Choro_VariableRapport") Then

            If OrdreVoisinageEnCours > 0 And FICHIER_UTILITAIRES.Fform1.CheckBox19.Checked Then
                LegendeLastYPost = YYdiam + 40
            Else
                LegendeLastYPost = YY + 5
            End If

        Else
            LegendeLastYPost = YY + 5
        End If

    End Sub

    ''' <summary>
    ''' Draws one legend swatch as a closed, filled path with whatever pen or pattern is current.
    ''' The box spans XXdebut+20 to +50 horizontally and YYdebut-25 to -40 vertically. The note and
    ''' the label are written after the path.
    ''' </summary>
    Private Sub C1c_ChoroRapportLegendeCaissonAI(XXdebut As Double, YYdebut As Double, Borne As String, Note As String)

        Dim XXfin = XXdebut + 20
        Dim YYfin = YYdebut - 25
        Dim ChaineLegende = Str(Math.Round(XXfin, 1)) & " " & Str(Math.Round(YYfin, 1)) & " m"
        FileStreamAI.WriteLine(ChaineLegende)
        XXfin = XXfin + 30

        ChaineLegende = Str(Math.Round(XXfin, 1)) & " " & Str(Math.Round(YYfin, 1)) & " l"
        FileStreamAI.WriteLine(ChaineLegende)
        YYfin = YYfin - 15
        ChaineLegende = Str(Math.Round(XXfin, 1)) & " " & Str(Math.Round(YYfin, 1)) & " l"
        FileStreamAI.WriteLine(ChaineLegende)
        XXfin = XXdebut + 20
        ChaineLegende = Str(Math.Round(XXfin, 1)) & " " & Str(Math.Round(YYfin, 1)) & " l"
        FileStreamAI.WriteLine(ChaineLegende)
        ' The last segment returns to the start corner (YYdebut-25) before b closes the path, so
        ' the box's outline is complete.
        ChaineLegende = Str(Math.Round(XXfin, 1)) & " " & Str(Math.Round(YYdebut - 25, 1)) & " l"
        FileStreamAI.WriteLine(ChaineLegende)
        ChaineLegende = "b"
        FileStreamAI.WriteLine(ChaineLegende)

        ' The note is written right after the path's closing b.
        If VieuxPostscript = False Then
            FileStreamAI.WriteLine(Note)
        End If

        ' The class-0 label (text T0289) is placed at YYdebut-37, inside the box's height; bound
        ' labels sit at YYdebut-23, 2 units above the top edge.
        If Borne = RechercheResource("T0289") Then
            EcrireTexteAI(XXdebut + 20 + 30 + 5, YYdebut - 25 - 12, Borne, FileStreamAI, 8)
        Else
            EcrireTexteAI(XXdebut + 20 + 30 + 5, YYdebut - 25 + 2, Borne, FileStreamAI, 8)
        End If

    End Sub

    ''' <summary>
    ''' Emits one point-text object at (XX, YY), rounded to 0.1, after passing the text through
    ''' RecoderTexteAI. Taille selects both tracking and font size.
    ''' </summary>
    Public Sub EcrireTexteAI(XX As Double,
                             YY As Double,
                             Texte As String,
                             FileStreamAI As StreamWriter,
                             Taille As Integer)

        Texte = RecoderTexteAI(Texte)
        Dim ChaineSave As String = "0 To"
        FileStreamAI.WriteLine(ChaineSave)
        ' Sizes above 10 get tight tracking of -75.
        If Taille > 10 Then
            ChaineSave = "-75 Tt"
            FileStreamAI.WriteLine(ChaineSave)
        End If
        ChaineSave = "1 0 0 1 " & Str(Math.Round(XX, 1)) & " " & Str(Math.Round(YY, 1)) & " 0 Tp"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "TP"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0 Tr"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0 0 0 Xa"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0.25 w"
        FileStreamAI.WriteLine(ChaineSave)
        ' Sizes 5 to 10 map directly; 16, 18, 20 and 22 map to 2, 4, 6 and 8 (Taille - 14). Any
        ' other size matches no case, so no font line is built.
        Select Case Taille
            Case 5
                ChaineSave = "/_ArialNarrow 5 Tf"
            Case 6
                ChaineSave = "/_ArialNarrow 6 Tf"
            Case 7
                ChaineSave = "/_ArialNarrow 7 Tf"
            Case 8
                ChaineSave = "/_ArialNarrow 8 Tf"
            Case 9
                ChaineSave = "/_ArialNarrow 9 Tf"
            Case 10
                ChaineSave = "/_ArialNarrow 10 Tf"
            Case 16
                ChaineSave = "/_ArialNarrow 2 Tf"
            Case 18
                ChaineSave = "/_ArialNarrow 4 Tf"
            Case 20
                ChaineSave = "/_ArialNarrow 6 Tf"
            Case 22
                ChaineSave = "/_ArialNarrow 8 Tf"
        End Select
        FileStreamAI.WriteLine(ChaineSave)

        ChaineSave = "(" & Texte & ") Tx 1 0 Tk"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "(\r) TX "
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "TO"
        FileStreamAI.WriteLine(ChaineSave)

    End Sub

    ''' <summary>
    ''' Same output as EcrireTexteAI, except that the text matrix 0.866 0.5 -0.5 0.866 (cos 30°, sin
    ''' 30°) rotates the text 30 degrees counter-clockwise around (XX, YY).
    ''' </summary>
    Public Sub EcrireTexte30DegresAI(XX As Double,
                                     YY As Double,
                                     Texte As String,
                                     FileStreamAI As StreamWriter,
                                     Taille As Integer)

        Texte = RecoderTexteAI(Texte)
        Dim ChaineSave As String = "0 To"
        FileStreamAI.WriteLine(ChaineSave)
        If Taille > 10 Then
            ChaineSave = "-75 Tt"
            FileStreamAI.WriteLine(ChaineSave)
        End If
        ChaineSave = "0.866 0.5 -0.5 0.866 " & Str(Math.Round(XX, 1)) & " " & Str(Math.Round(YY, 1)) & " 0 Tp"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "TP"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0 Tr"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0 0 0 Xa"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "0.25 w"
        FileStreamAI.WriteLine(ChaineSave)
        Select Case Taille
            Case 5
                ChaineSave = "/_ArialNarrow 5 Tf"
            Case 6
                ChaineSave = "/_ArialNarrow 6 Tf"
            Case 7
                ChaineSave = "/_ArialNarrow 7 Tf"
            Case 8
                ChaineSave = "/_ArialNarrow 8 Tf"
            Case 9
                ChaineSave = "/_ArialNarrow 9 Tf"
            Case 10
                ChaineSave = "/_ArialNarrow 10 Tf"
            Case 16
                ChaineSave = "/_ArialNarrow 2 Tf"
            Case 18
                ChaineSave = "/_ArialNarrow 4 Tf"
            Case 20
                ChaineSave = "/_ArialNarrow 6 Tf"
            Case 22
                ChaineSave = "/_ArialNarrow 8 Tf"
        End Select
        FileStreamAI.WriteLine(ChaineSave)

        ChaineSave = "(" & Texte & ") Tx 1 0 Tk"
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "(\r) TX "
        FileStreamAI.WriteLine(ChaineSave)
        ChaineSave = "TO"
        FileStreamAI.WriteLine(ChaineSave)

    End Sub

    ''' <summary>
    ''' Sets the fill of the next swatch to a named pattern instead of a pen colour. The pattern
    ''' style comes from RadioButton1 to RadioButton5, and each class has its own pattern.
    ''' </summary>
    Private Sub TrameAI(ClasseEnCours As Integer)

        Dim CodeTrame As Integer
        ' Class 0 gets the plain fill colour 1 1 1 rather than a pattern.
        If ClasseEnCours = 0 Then
            FileStreamAI.WriteLine("1 1 1 Xa")
            Exit Sub
        End If

        ' The checks run in order, so the last checked button wins; with none checked CodeTrame
        ' stays 0 and nothing is written.
        If FICHIER_UTILITAIRES.Fform1.RadioButton1.Checked = True Then
            CodeTrame = 1
        End If
        If FICHIER_UTILITAIRES.Fform1.RadioButton2.Checked = True Then
            CodeTrame = 2
        End If
        If FICHIER_UTILITAIRES.Fform1.RadioButton3.Checked = True Then
            CodeTrame = 3
        End If
        If FICHIER_UTILITAIRES.Fform1.RadioButton4.Checked = True Then
            CodeTrame = 4
        End If
        If FICHIER_UTILITAIRES.Fform1.RadioButton5.Checked = True Then
            CodeTrame = 5
        End If

        Select Case CodeTrame
            Case 1
                ' Mid(Str(n), 2) drops the leading space that Str gives a positive number, so
                ' class 3 gives the pattern name Point3.
                FileStreamAI.WriteLine("(Point" & Mid(Str(ClasseEnCours), 2) & ") 0 0 1 1 0 0 0 0 0 [1 0 0 1 0 0] p")
            Case 2
                FileStreamAI.WriteLine("(Ligne" & Mid(Str(ClasseEnCours), 2) & ") 0 0 1 1 0 0 0 0 0 [1 0 0 1 0 0] p")
            Case 3
                ' Styles 3 to 5 reuse the Ligne patterns and add a matrix that rotates them: 90
                ' degrees here, 45 degrees for style 4, 135 degrees for style 5.
                FileStreamAI.WriteLine("(Ligne" & Mid(Str(ClasseEnCours), 2) & ") 0 0 1 1 0 0 0 0 0 [0 1 -1 0 670.1826 8748.4209] p")
            Case 4
                FileStreamAI.WriteLine("(Ligne" & Mid(Str(ClasseEnCours), 2) & ") 0 0 1 1 0 0 0 0 0 [0.7071 0.7071 -0.7071 0.7071 2165.4834 4172.8657] p")
            Case 5
                FileStreamAI.WriteLine("(Ligne" & Mid(Str(ClasseEnCours), 2) & ") 0 0 1 1 0 0 0 0 0 [-0.7071 0.7071 -0.7071 -0.7071 -3496.3818 10867.334] p")
        End Select

    End Sub

#End Region

End Module
