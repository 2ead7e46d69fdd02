' Writes the circle-map part of an Illustrator-format PostScript file through the shared
' FileStreamAI writer. C3a_CerclesTracerAI opens the file unless a choropleth map already has it
' open. It then takes one of two paths. The ordinary path draws circles from last to first, with
' notes and a legend built by C3b_CerclesLegendeAI. The identity path writes place names first and
' then small dots over them. DefinirCercleAI emits every circle, on the map and in the legend, as
' four Bézier arcs. Both paths end by closing the layer, writing the trailer and closing the
' stream. The two colour functions turn a GDI+ colour into an RGB operator line.
Imports System.IO

Partial Module ENREGISTRER_CARTES_AI
    '
    Public Sub C3a_CerclesTracerAI(ByRef FichierCarteEnregistree As String)
        '
        ' C3 si carte en cercles ordinaire 
        ' Tracer les cercles et disques
        '
        Select Case TypeCarteEnCours
            ' For a combined choropleth and circle map the stream is taken as already open with
            ' its prologue written, so nothing is opened here.
            Case "Choro+Cercles"
            Case Else
                ' Outside a macro the user names the file and the name is kept in
                ' FichierCarteMacro; during a macro that stored name is reused without asking.
                If Not YaMacroEnCours Then
                    FichierCarteEnregistree = NommerFichierAI()
                    ' An empty name ends the export before any file is created.
                    If FichierCarteEnregistree = "" Then Exit Sub
                    FichierCarteMacro = FichierCarteEnregistree
                Else
                    FichierCarteEnregistree = FichierCarteMacro
                End If
                ' The prologue has to be written right after opening, before the decoration and
                ' any layer.
                FileStreamAI = New StreamWriter(FichierCarteEnregistree)
                EcrirePrologueAI()
        End Select
        CarteHabillageAI()
        '
        Dim NomVariable, LigneEcrire, ValeurLigne As String
        Dim NombreCerclesCarte As Long
        Dim NumCercle As Long
        ' When none of these four boxes is checked, the ordinary circle map is written and the
        ' method returns early; any checked box leads to the identity layout further down.
        If Not (Fform1.CheckBox27.Checked Or Fform1.CheckBox28.Checked Or Fform1.CheckBox29.Checked Or Fform1.CheckBox34.Checked) Then
            ' Identité des cercles
            NomVariable = NomVarStatSansType(NumVarSelectCercle)
            LigneEcrire = "%AI5_BeginLayer" & vbCrLf
            ' Lb opens a layer and Ln names it with the variable name as a parenthesised
            ' PostScript string; the whole block goes through RecoderTexteAI before writing.
            LigneEcrire = LigneEcrire & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf
            LigneEcrire = LigneEcrire & "(" & NomVariable & ") Ln"
            LigneEcrire = RecoderTexteAI(LigneEcrire)
            FileStreamAI.WriteLine(LigneEcrire)
            ' Les cercles
            Dim ValeurStatCercleSignee As Double
            NombreCerclesCarte = UBound(CarteEnCercles)
            ' Circles are written from the highest index down to 1, so lower-indexed circles are
            ' painted over those written before them; index 0 is never drawn.
            For NumCercle = NombreCerclesCarte To 1 Step -1
                With CarteEnCercles(NumCercle)
                    ' Disks get a 0.6 line width and rings a 3.0 width.
                    If .Disque Then
                        ValeurLigne = "0.6 w"
                    Else
                        ValeurLigne = "3.0 w"
                    End If
                    FileStreamAI.WriteLine(ValeurLigne)
                    ' A disk writes both its fill and stroke colour lines; a ring writes only its
                    ' stroke colour and then repeats the width line.
                    If .Disque Then
                        FileStreamAI.WriteLine(.CouleurDisquePost)
                        FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    Else
                        FileStreamAI.WriteLine(.CouleurCirconferencePost)
                        FileStreamAI.WriteLine(ValeurLigne)
                    End If
                    DefinirCercleAI(.RayonCercleAI, .CoordCercleAI.X, .CoordCercleAI.Y)
                    '
                    If .Disque Then
                        ValeurLigne = "b"
                    Else
                        ValeurLigne = "s"
                    End If
                    FileStreamAI.WriteLine(ValeurLigne)
                    '
                    If VieuxPostscript Then GoTo FinIdentiteCercle
                    ' On met un filtre pour les valeurs fausses
                    ValeurStatCercleSignee = .ValeurStatCercleSignee
                    ' When VieuxPostscript is set the GoTo above skips this block, so no note line
                    ' is written for the circle.
                    LigneEcrire = ""
                    ' The value -1.0E+99 marks a circle without a valid value; its note then
                    ' carries the T0302 resource text instead of a number.
                    If (ValeurStatCercleSignee = -1.0E+99) Then
                        LigneEcrire = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " " & RechercheResource("T0302") & ") XT"
                    Else
                        ' The signed value is rounded to 4 decimals and Str always uses a period,
                        ' e.g. 1234.56789 becomes " 1234.5679".
                        LigneEcrire = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " [" & NomVariable & "= " & Str(Math.Round(ValeurStatCercleSignee, 4)) & "]) XT"
                    End If
                    '
                    LigneEcrire = RecoderTexteAI(LigneEcrire)
                    FileStreamAI.WriteLine(LigneEcrire)
FinIdentiteCercle:
                End With
            Next NumCercle
            LigneEcrire = "%AI5_EndLayer--"
            ' LB closes the layer before its end marker.
            LigneEcrire = "LB" & vbCrLf & LigneEcrire
            FileStreamAI.WriteLine(LigneEcrire)
            ' La légende (on la met sur un seul calque avec les noms et valeurs statistiques)
            C3b_CerclesLegendeAI()
            ' Fermeture et fin 
            EcrireTrailerAI()
            ' The legend must be written before the trailer, and the stream is closed here, so
            ' nothing may write to FileStreamAI afterwards.
            FileStreamAI.Close()
            '
            Exit Sub
        End If
        ' C3 si carte en cercles Identité: on écrit le nom des lieux derrière les cercles
        Dim SizeTexteCercle As Long = 2
        ' Maps the name size to the measuring font size: 6 gives 2, 8 gives 4, 10 gives 6, 12
        ' gives 8; any other SizeNom keeps 2.
        Select Case SizeNom
            Case 6
                SizeTexteCercle = 2
            Case 8
                SizeTexteCercle = 4
            Case 10
                SizeTexteCercle = 6
            Case 12
                SizeTexteCercle = 8
        End Select
        ' This font is used only to measure label widths and is disposed at the end of the method.
        Dim CarteFont1 As New Font("Arial Narrow", SizeTexteCercle)
        ' C3 Tracer les cercles et disques (pour identité)
        ' Identité des cercles
        NomVariable = NomVarStatSansType(NumVarSelectCercle)
        LigneEcrire = "%AI5_BeginLayer" & vbCrLf
        LigneEcrire = LigneEcrire & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf
        ' The layer is named Identification rather than after the variable.
        LigneEcrire = LigneEcrire & "(Identification) Ln" ' Identification au lieu du nom de la variable
        LigneEcrire = RecoderTexteAI(LigneEcrire)
        FileStreamAI.WriteLine(LigneEcrire)
        ' Pour l'identité on écrit les noms de lieu derrière les cercles et on passe une seconde fois
        Dim ValeurStatCercleAbs As Double
        NombreCerclesCarte = UBound(CarteEnCercles)
        ' First pass writes only the names, so that the dots of the second pass are painted over
        ' them.
        For NumCercle = 1 To NombreCerclesCarte
            With CarteEnCercles(NumCercle)
                ValeurStatCercleAbs = .ValeurStatCercleAbs
                ' The threshold is exp(TrackBar1.Value / 1000): a slider value of 0 gives 1 and
                ' 2303 gives about 10. Circles with an absolute value below it get neither a label
                ' nor a dot, since the second pass repeats the same test.
                If ValeurStatCercleAbs >= System.Math.Exp(Fform1.TrackBar1.Value / 1000) Then
                    Dim Identifiant As String
                    Dim Nom As String
                    Dim IdenPos As String
                    Dim LargeurTexte As Double
                    Identifiant = .IdenCercle
                    ' The label is taken from TousLesNoms at the circle's own index, so that array
                    ' must line up with CarteEnCercles.
                    Nom = TousLesNoms(NumCercle)
                    IdenPos = ""
                    ' Récupérer la position du lieu qui doit figurer derrière ce cercle dans sa structure
                    Dim J3 As Long
                    For J3 = 1 To NombreCerclesCarte
                        ' The identifier must equal IdenLoc exactly, and the first match wins.
                        ' LocIdentifiant is read up
                        ' to NombreCerclesCarte, so it needs at least that many entries.
                        If LocIdentifiant(J3).IdenLoc = Identifiant Then
                            IdenPos = LocIdentifiant(J3).IdenPos
                            Exit For
                        End If
                    Next J3
                    ' With no matching identifier the label is placed above the point.
                    If IdenPos = "" Then IdenPos = "dessus"
                    ' Ecrire le symbole et la légende
                    Dim X3, Y3 As Double
                    ' The width is measured on the map Graphics and then scaled by 0.84, e.g. 50
                    ' becomes 42.
                    LargeurTexte = AffichageCarte.MeasureString(Nom, CarteFont1).Width
                    LargeurTexte = LargeurTexte * 0.84 ' Un peu moins large que le DIP
                    ' Offsets are tuned per name size and side. With SizeNom 8 and "gauche", a
                    ' 42-wide label for a point at X = 100 starts at 100 - 42 + 1 = 59. Any
                    ' SizeNom or IdenPos outside these cases writes no label.
                    Select Case SizeNom
                        Case 6
                            Select Case IdenPos
                                Case "droite"
                                    X3 = .CoordCercleAI.X + 0.5
                                    Y3 = .CoordCercleAI.Y - 0.7
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "gauche"
                                    X3 = .CoordCercleAI.X - LargeurTexte + 0.2
                                    Y3 = .CoordCercleAI.Y - 0.7
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessous"
                                    X3 = .CoordCercleAI.X + 0.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y - 2.2
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessus"
                                    X3 = .CoordCercleAI.X + 0.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y + 0.7
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                            End Select
                        Case 8
                            Select Case IdenPos
                                Case "droite"
                                    X3 = .CoordCercleAI.X + 0.5
                                    Y3 = .CoordCercleAI.Y - 1
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "gauche"
                                    X3 = .CoordCercleAI.X - LargeurTexte + 1
                                    Y3 = .CoordCercleAI.Y - 1
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessous"
                                    X3 = .CoordCercleAI.X + 1 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y - 3.5
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessus"
                                    X3 = .CoordCercleAI.X + 1 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y + 0.7
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                            End Select
                        Case 10
                            Select Case IdenPos
                                Case "droite"
                                    X3 = .CoordCercleAI.X + 0.5
                                    Y3 = .CoordCercleAI.Y - 1.8
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "gauche"
                                    X3 = .CoordCercleAI.X - LargeurTexte + 2
                                    Y3 = .CoordCercleAI.Y - 1.8
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessous"
                                    X3 = .CoordCercleAI.X + 1.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y - 5
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessus"
                                    X3 = .CoordCercleAI.X + 1.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y + 0.65
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                            End Select
                        Case 12
                            Select Case IdenPos
                                Case "droite"
                                    X3 = .CoordCercleAI.X + 0.5
                                    Y3 = .CoordCercleAI.Y - 1.8
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "gauche"
                                    X3 = .CoordCercleAI.X - LargeurTexte + 3
                                    Y3 = .CoordCercleAI.Y - 1.8
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessous"
                                    X3 = .CoordCercleAI.X + 1.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y - 6.3
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                                Case "dessus"
                                    X3 = .CoordCercleAI.X + 1.2 - LargeurTexte / 2
                                    Y3 = .CoordCercleAI.Y + 0.65
                                    EcrireTexteAI(X3, Y3, Nom, FileStreamAI, SizeNom + 10)
                            End Select
                    End Select
                End If
            End With
        Next NumCercle
        ' Second pass draws a dot of radius 0.5 and width 0.2, always filled with b whatever the
        ' Disque flag.
        For NumCercle = 1 To NombreCerclesCarte
            With CarteEnCercles(NumCercle)
                ValeurStatCercleAbs = .ValeurStatCercleAbs
                If ValeurStatCercleAbs >= System.Math.Exp(Fform1.TrackBar1.Value / 1000) Then
                    ValeurLigne = "0.2 w"
                    FileStreamAI.WriteLine(ValeurLigne)
                    FileStreamAI.WriteLine(.CouleurDisquePost)
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    DefinirCercleAI(0.5, .CoordCercleAI.X, .CoordCercleAI.Y)
                    ValeurLigne = "b"
                    FileStreamAI.WriteLine(ValeurLigne)
                    '
                    Dim Nom As String
                    Nom = ""
                    If VieuxPostscript Then GoTo FinIdentiteCercle2
                    ' With VieuxPostscript the GoTo above skips this note; otherwise it holds the
                    ' identifier and name.
                    Nom = .IdenCercle & " " & .NomCercle
                    LigneEcrire = "/AdobeNoteAttribute (" & Nom & ") XT"
                    LigneEcrire = RecoderTexteAI(LigneEcrire)
                    FileStreamAI.WriteLine(LigneEcrire)
FinIdentiteCercle2:
                End If
            End With
        Next NumCercle
        ' Fin
        LigneEcrire = "%AI5_EndLayer--"
        ' No legend is written for the identity map; the layer is closed, then the trailer, the
        ' stream and the font.
        LigneEcrire = "LB" & vbCrLf & LigneEcrire
        FileStreamAI.WriteLine(LigneEcrire)
        ' Fermeture et fin 
        EcrireTrailerAI()
        FileStreamAI.Close()
        CarteFont1.Dispose()
    End Sub
    ' 
    Private Sub DefinirCercleAI(ByVal RayonEnCours As Double, ByVal XX As Double, ByVal YY As Double)
        ' On trace une suite de courbes de Bézier autour de x0,y0
        ' On définit le cercle de Bézier par une suite de courbes
        Dim Constante1 As Double = 0.5523 * RayonEnCours
        ' 0.5523 is the usual Bézier factor for a quarter circle, and 0.4477 is 1 - 0.5523. With
        ' YY moved to the bottom point, YY + 0.4477·r equals the centre y minus 0.5523·r.
        Dim Constante2 As Double = 0.4477 * RayonEnCours
        ' From here YY is the bottom point's y and every coordinate is measured from it, e.g.
        ' centre y 50 with radius 10 gives 40, and the top is 40 + 20 = 60.
        YY = YY - RayonEnCours
        Dim AAA, BBB, CCC, DDD, EEE, FFF As String
        Dim LigneEcrire As String
        ' On part du point SUD ( X, Y - Rayon)
        AAA = Str(Math.Round(XX, 1))
        BBB = Str(Math.Round(YY, 1))
        LigneEcrire = AAA & " " & BBB & "  m"
        FileStreamAI.WriteLine(LigneEcrire)
        ' Trait vers l'EST
        AAA = Str(Math.Round(XX + Constante1, 1))
        BBB = Str(Math.Round(YY, 1))
        CCC = Str(Math.Round(XX + RayonEnCours, 1))
        DDD = Str(Math.Round(YY + Constante2, 1))
        EEE = Str(Math.Round(XX + RayonEnCours, 1))
        FFF = Str(Math.Round(YY + RayonEnCours, 1))
        LigneEcrire = AAA & " " & BBB & " " & CCC & " " & DDD & " " & EEE & " " & FFF & " c"
        FileStreamAI.WriteLine(LigneEcrire)
        ' Trait vers le NORD
        AAA = Str(Math.Round(XX + RayonEnCours, 1))
        BBB = Str(Math.Round(YY + RayonEnCours + Constante1, 1))
        CCC = Str(Math.Round(XX + Constante1, 1))
        DDD = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        EEE = Str(Math.Round(XX, 1))
        FFF = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        LigneEcrire = AAA & " " & BBB & " " & CCC & " " & DDD & " " & EEE & " " & FFF & " c"
        FileStreamAI.WriteLine(LigneEcrire)
        ' Trait vers l'OUEST
        AAA = Str(Math.Round(XX - Constante1, 1))
        BBB = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        CCC = Str(Math.Round(XX - RayonEnCours, 1))
        DDD = Str(Math.Round(YY + RayonEnCours + Constante1, 1))
        EEE = Str(Math.Round(XX - RayonEnCours, 1))
        FFF = Str(Math.Round(YY + RayonEnCours, 1))
        LigneEcrire = AAA & " " & BBB & " " & CCC & " " & DDD & " " & EEE & " " & FFF & " c"
        FileStreamAI.WriteLine(LigneEcrire)
        ' Trait vers le Sud
        AAA = Str(Math.Round(XX - RayonEnCours, 1))
        BBB = Str(Math.Round(YY + Constante2, 1))
        CCC = Str(Math.Round(XX - Constante1, 1))
        DDD = Str(Math.Round(YY, 1))
        EEE = Str(Math.Round(XX, 1))
        FFF = Str(Math.Round(YY, 1))
        LigneEcrire = AAA & " " & BBB & " " & CCC & " " & DDD & " " & EEE & " " & FFF & " c"
        FileStreamAI.WriteLine(LigneEcrire)
    End Sub
    ' 
    Private Sub C3b_CerclesLegendeAI()
        '
        ' Legende de la carte
        Dim NomVariableCercle As String = ENREGISTRER_CARTES_AI.NomVarCerclePourLeg()
        ' The legend title is the T0303 resource text followed by the circle variable name.
        Dim TitreLegende As String = RechercheResource("T0303") & " " & NomVariableCercle
        Dim LigneEcrire As String
        LigneEcrire = "%AI5_BeginLayer" & vbCrLf
        LigneEcrire = LigneEcrire & "1 1 1 1 0 0 5 255 79 255 Lb" & vbCrLf
        LigneEcrire = LigneEcrire & "(" & TitreLegende & ") Ln"
        LigneEcrire = RecoderTexteAI(LigneEcrire)
        FileStreamAI.WriteLine(LigneEcrire)
        ' Coordonnées de la carte
        Dim Y3, X3 As Double
        ' Décomposition de la légende 
        Select Case TypeCarteEnCours
            ' After a coloured-circle or choropleth map the legend continues from
            ' LegendeLastYPost. Otherwise it starts level with the top of all layers, after the
            ' texts written by IdentiteEcrireTexteAI.
            Case "CerclesColores", "Choro+Cercles"
                Y3 = LegendeLastYPost
            Case Else
                Y3 = System.Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteAI(FileStreamAI)
        End Select
        ' The legend column sits 20 units right of all layers, and the title 30 units below the
        ' starting y.
        X3 = System.Math.Round(XmaxTousCalques + 20, 4)
        Y3 = Y3 - 30
        EcrireTexteAI(X3, Y3, RecoderTexteAI(TitreLegende), FileStreamAI, 10)
        ' Les cercles
        Dim RayonEnCours As Double = LegendeCarteCercle(0).RayonCercleAI
        ' When Negatif_Positif_Cercles is 2, the radius of entry 5 sets the first step and the
        ' text offsets instead of entry 0's.
        If Negatif_Positif_Cercles = 2 Then RayonEnCours = LegendeCarteCercle(5).RayonCercleAI
        Y3 = Y3 - RayonEnCours * 1.2
        ' X2 is the x of every legend circle's centre; X4 is the anchor for the texts, 0.3·r
        ' beyond its right edge.
        Dim X2 As Double = X3 + RayonEnCours
        Dim X4 As Double = X2 + RayonEnCours * 1.3
        ' Un coup d'enfer pour parcourir les radioboutons qui indiquent si différenciation positif et négatif
        Dim LesParams As Control.ControlCollection = Fform1.Panel7.Controls
        Dim NumeroCercle As Long, NoteCercle As String
        Dim NumRadio As Long
        ' Six legend entries, 0 to 5, so LegendeCarteCercle needs at least six elements.
        For NumeroCercle = 0 To 5
            NumRadio = -1
            For Each ctrl As Object In LesParams
                NumRadio = NumRadio + 1
                ' NumRadio / 3 is a floating division, so only the control at position 3 ×
                ' NumeroCercle in Panel7 matches; entry 2 checks the control at index 6. If that
                ' control is unchecked, the whole entry and its vertical step are skipped. If no
                ' such control exists, the entry is drawn. ctrl.Checked is late-bound.
                If NumeroCercle = (NumRadio / 3) Then
                    If ctrl.Checked = False Then
                        GoTo Pas_Positif_Negatif
                    Else
                        Exit For
                    End If
                End If
            Next
            '
            With LegendeCarteCercle(NumeroCercle)
                ' Colour lines are written here and again below in the same disk/ring order as on
                ' the map.
                FileStreamAI.WriteLine(.CouleurDisquePost)
                FileStreamAI.WriteLine(.CouleurCirconferencePost)
                '
                If .Disque Then
                    LigneEcrire = "0.6 w"
                Else
                    LigneEcrire = "3.0 w"
                End If
                FileStreamAI.WriteLine(LigneEcrire)
                '
                If .Disque Then
                    FileStreamAI.WriteLine(.CouleurDisquePost)
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                Else
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    FileStreamAI.WriteLine(LigneEcrire)
                End If
                DefinirCercleAI(.RayonCercleAI, X2, Y3)
                '
                If .Disque Then
                    LigneEcrire = "b"
                Else
                    LigneEcrire = "s"
                End If
                FileStreamAI.WriteLine(LigneEcrire)
                '
                Dim NomValeur As String = .NomCercle
                ' Colons in the entry name are replaced by spaces before it is used in the note
                ' and the label.
                NomValeur = Replace(NomValeur, ":", " ")
                NoteCercle = ""
                If VieuxPostscript Then GoTo S25
                NoteCercle = "/AdobeNoteAttribute (" & NomValeur & " [" & NomVariableCercle & "=" & Str(LegendeCarteCercle(NumeroCercle).ValeurStatCercleSignee) & "]) XT"
' With VieuxPostscript the note stays empty but an empty recoded line is still written.
S25:            NoteCercle = RecoderTexteAI(NoteCercle)
                FileStreamAI.WriteLine(NoteCercle)
                ' Calcul du texte à afficher
                Dim ValeurString As String = Str(LegendeCarteCercle(NumeroCercle).ValeurStatCercleSignee)
                '
                EcrireTexteJustifDroiteAI(X4 + 40, Y3 - RayonEnCours * 0.2, ValeurString, FileStreamAI, SizeNom - 2)
                EcrireTexteAI(X4 + 50, Y3 - RayonEnCours * 0.2, NomValeur, FileStreamAI, SizeNom - 2)
                ' Steps down to the next centre by 1.2 × this radius plus the next radius, leaving
                ' a gap of 0.2 × this radius. Radii 20 then 15 move Y3 by 24 + 15 = 39, and the
                ' two circles' edges end up 4 apart.
                If NumeroCercle < 5 Then Y3 = Y3 - LegendeCarteCercle(NumeroCercle).RayonCercleAI * 1.2 - LegendeCarteCercle(NumeroCercle + 1).RayonCercleAI
            End With
Pas_Positif_Negatif:
        Next NumeroCercle
        '
        LigneEcrire = "%AI5_EndLayer--"
        LigneEcrire = "LB" & vbCrLf & LigneEcrire
        FileStreamAI.WriteLine(LigneEcrire)
    End Sub
    ' 
    ''' <summary>
    ''' Name of the circle variable, without its type, as the circle legend shows it.
    ''' </summary>
    Public Function NomVarCerclePourLeg() As String
        Return NomVarStatSansType(NumVarSelectCercle)
    End Function

    Public Function CouleurSurfacesGdiToAI(ByVal couleur As System.Drawing.Color) As String
        ' Convertir la couleur GDI+ en couleur Postscript pour les surfaces
        Dim CouleurPostscript As String
        ' ToArgb gives AARRGGBB as a signed integer. When alpha is 16 or more, Hex renders it as 8
        ' digits, and Mid at 3, 5 and 7 picks red, green and blue, dropping alpha.
        Dim Couleurhex As String = Hex(couleur.ToArgb())
        Dim CouleurRRR, CouleurGGG, CouleurBBB As Double
        Try
            CouleurRRR = Val("&h" & Mid(Couleurhex, 3, 2))
            CouleurGGG = Val("&h" & Mid(Couleurhex, 5, 2))
            CouleurBBB = Val("&h" & Mid(Couleurhex, 7, 2))
            Dim RRR, GGG, BBB As Double
            ' Each channel is scaled to 0..1. Opaque (255, 128, 0) gives " 1 .50196... 0 Xa",
            ' because Str supplies the separating spaces and omits the leading zero.
            RRR = CouleurRRR / 255
            GGG = CouleurGGG / 255
            BBB = CouleurBBB / 255
            CouleurPostscript = Str(RRR) & Str(GGG) & Str(BBB) & " Xa"
        Catch
            ' On any exception the colour falls back to black, 0 0 0.
            CouleurRRR = 0
            CouleurGGG = 0
            CouleurBBB = 0
            CouleurPostscript = Str(CouleurRRR) & Str(CouleurGGG) & Str(CouleurBBB) & " Xa"
        End Try
        Return CouleurPostscript
    End Function
    ' 
    Public Function CouleurContoursGdiToAI(ByVal couleur As System.Drawing.Color) As String
        ' Convertir la couleur GDI+ en couleur EPS
        Dim CouleurPostscript As String
        ' Same channel parsing as CouleurSurfacesGdiToAI; the success branch ends with XA for
        ' outlines instead of Xa for surfaces.
        Dim Couleurhex As String = Hex(couleur.ToArgb())
        Dim CouleurRRR, CouleurGGG, CouleurBBB As Double
        Try
            CouleurRRR = Val("&h" & Mid(Couleurhex, 3, 2))
            CouleurGGG = Val("&h" & Mid(Couleurhex, 5, 2))
            CouleurBBB = Val("&h" & Mid(Couleurhex, 7, 2))
            Dim RRR, GGG, BBB As Double
            RRR = CouleurRRR / 255
            GGG = CouleurGGG / 255
            BBB = CouleurBBB / 255
            CouleurPostscript = Str(RRR) & Str(GGG) & Str(BBB) & " XA"
        Catch
            CouleurRRR = 0
            CouleurGGG = 0
            CouleurBBB = 0
            CouleurPostscript = Str(CouleurRRR) & Str(CouleurGGG) & Str(CouleurBBB) & " Xa"
        End Try
        Return CouleurPostscript
    End Function

End Module
