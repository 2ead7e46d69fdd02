' Writes map layers in Adobe Illustrator-style PostScript to the shared FileStreamAI writer. It
' covers the legend for smoothing and Huff maps, the Huff influence-boundary segments, an identity
' text block, and the complete line map with its legends. C15a_LignesColoresPostTracer opens the
' writer, writes the prologue and map dressing, draws every line, calls the legend routines and
' the trailer, then closes the file. The other routines expect FileStreamAI to be open already and
' append to it in sequence. Every layer is a %AI5_BeginLayer header passed through TexteAIRecoder
' and a closing "LB" plus %AI5_EndLayer-- line, and positions come from the shared
' XminTousCalques/XmaxTousCalques/YminTousCalques/YmaxTousCalques bounds.
Imports System.IO

Partial Module Postscript

    ''' <summary>
    ''' Builds one legend layer: the variable title, the identity block, a column of class boxes
    ''' from the highest class down to class 1 labelled with their bounds, the lowest bound Born(0)
    ''' under the last box, and then the method text split into lines.
    ''' </summary>
    Private Sub C8b_LissagePostLegende()

        '============================================================================================================
        'Écrit la légende 
        '============================================================================================================
        Dim j As Long
        Dim sFill As String
        Dim Valeur As String
        Dim No_var As Long
        Dim txt As String
        Dim X As Double
        Dim Y As Double
        Dim NumClasseMax As Integer
        Dim k As String
        Dim i As Long

        ' Sets a colour of zeros and a 0.2 stroke width before drawing, so settings left by an
        ' earlier layer do not carry into this legend.
        FileStreamAI.WriteLine("0 0 0 XA")
        FileStreamAI.WriteLine("0.2 w")

        Valeur = ""
        ' For a "3D" map the variable is chosen through TypeCarteEnCoursOld instead. Any other
        ' type leaves Valeur empty, so the layer name is only the R240 text.
        Select Case TypeCarteEnCours
            Case "Lissages"
                Valeur = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                Valeur = NomVarStatSansType(NumVarSelectCercle)
            Case "3D"
                Select Case TypeCarteEnCoursOld
                    Case "Lissages"
                        Valeur = NomVarStatSansType(NumVarSelectCouleur)
                    Case "Huff"
                        Valeur = NomVarStatSansType(NumVarSelectCercle)
                End Select
        End Select

        txt = ""
        txt = RechercheResource("R240") & Valeur
        ' The Lb line sets the layer flags and colour, and Ln names the layer. The whole block is
        ' re-encoded by TexteAIRecoder so the variable name is written in the form the file
        ' expects.
        sFill = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & "(" & txt & ") Ln"
        sFill = TexteAIRecoder(sFill)
        FileStreamAI.WriteLine(sFill)
        ' The identity block goes inside this legend layer, at the lower left of the map area.
        IdentiteEcrireTextePost(FileStreamAI)

        ' The title sits 60 units right of the map's right edge, while the boxes below start 50
        ' units right, so the title is indented 10 units from the box column.
        X = Math.Round(XmaxTousCalques + 60, 4)
        Y = Math.Round(YmaxTousCalques, 4)
        TexteAIEcrire(X, Y, TexteAIRecoder(Valeur), FileStreamAI, 10)


        'eCriture de la légende
        X = Math.Round(XmaxTousCalques, 4) + 50
        Y = Math.Round(YmaxTousCalques, 4)

        ' The class count comes from NumericUpDown22 when GroupBox38 is enabled and from
        ' NumericUpDown5 otherwise. It must match the number of Born bounds and PinceauxChoroPost
        ' brushes.
        If Fform1.GroupBox38.Enabled Then NumClasseMax = Fform1.NumericUpDown22.Value Else NumClasseMax = Fform1.NumericUpDown5.Value

        ' Walks classes downward so the highest class is on top, with each box 20 units lower. For
        ' example, 5 classes with Ymax 700 put boxes at 700, 680, 660, 640 and 620, leaving Y at
        ' 600.
        For j = NumClasseMax To 1 Step -1
            ' Str always uses a period as the decimal separator and adds a leading space for
            ' non-negative values. For example, Born(j) = 12.345 becomes " 12.35".
            Valeur = Str(Math.Round(Born(j), 2))
            ' If the colour variable's name contains DENSI or DICHT in any letter case, the bound
            ' is shown as Exp of the stored value. For example, a bound of 2 is printed as 7.39.
            ' If that conversion throws, the rounded raw bound is kept.
            No_var = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")     'Dichte Bedienten
            If No_var = 0 Then No_var = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")     'Dichte Bedienten
            If No_var > 0 Then
                Try
                    Valeur = Str(Math.Round(Math.Exp(Born(j)), 2))
                Catch
                End Try
            End If
            ' The class brush is written just before the box so the box is filled with class j's
            ' colour.
            FileStreamAI.WriteLine(PinceauxChoroPost(j))
            C1c_ChoroRapportPostLegendeCaisson(X, Y, Valeur, "")
            Y = Y - 20
        Next j
        ' Born(0) is the lower bound of the lowest class. It is printed once, 23 units below the Y
        ' left after the loop and 55 units right, with the same density conversion applied.
        Valeur = Str(Math.Round(Born(0), 2))
        No_var = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")     'Dichte Bedienten
        If No_var = 0 Then No_var = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")     'Dichte Bedienten
        If No_var > 0 Then
            Try
                Valeur = Str(Math.Round(Math.Exp(Born(0)), 2))
            Catch
            End Try
        End If
        TexteAIEcrire(X + 55, Y - 25 + 2, Valeur, FileStreamAI, 8)
        '%AI5_EndLayer--
        sFill = "%AI5_EndLayer--"
        ' "LB" closes the legend layer opened above.
        sFill = "LB" & vbCrLf & sFill
        FileStreamAI.WriteLine(sFill)
        'Méthode
        X = X
        ' The method text starts 60 units below the last legend position and is indented 20 units.
        Y = Y - 60
        'Les 3 façons d'écrire CR
        'vbCr Retour sans saut de ligne
        'vbLf Saut de ligne sans retour
        'vbCrLf Retour et saut de ligne
        '   AI Les retours sont : rc et un saut est : \r (en vbCrLf)
        sFill = ""
        'Ecriture de la méthode, compte tenu des retours à la ligne
        For i = 1 To Len(TexteMethode)
            k = Mid(TexteMethode, i, 1)
            Select Case k
                Case vbCr

                Case vbLf
                    'un saut de ligne
                    TexteAIEcrire(X + 20, Y, sFill, FileStreamAI, 5)
                    Y = Y - 12
                    sFill = ""
                Case Else
                    sFill = sFill & k
            End Select
        Next i
        TexteAIEcrire(X + 20, Y, sFill, FileStreamAI, 5)

    End Sub
    ''' <summary>
    ''' Draws the Huff influence boundaries from LimitesPost, a flat Double array of tagged records
    ''' read from index 1. Each tag is followed by its values, and the loop advances i past them
    ''' inside the For.
    ''' </summary>
    Private Sub C9e_HuffTracerLimitesInfluencePost()
        Dim i As Long
        Dim Xlim As Double
        Dim Ylim As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim XX As Integer
        Dim YY As Integer
        Dim XX2 As Integer
        Dim YY2 As Integer
        Dim TexteCalque As String

        FileStreamAI.WriteLine("0 0 0 XA")
        FileStreamAI.WriteLine("0.2 w")
        Dim Titre As String
        ' The layer is named with the R255 text followed by the circle variable's name.
        Titre = NomVarStatSansType(NumVarSelectCercle)
        Dim Fairevaleur As String
        Fairevaleur = ""

        Fairevaleur = RechercheResource("R255") & " " & Titre
        TexteCalque = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & Fairevaleur & ") Ln"
        TexteCalque = TexteAIRecoder(TexteCalque)
        FileStreamAI.WriteLine(TexteCalque)
        '*******************************************************

        'Trace de l'enveloppe des lim d'influence
        FileStreamAI.WriteLine("0.9 w")
        FileStreamAI.WriteLine(HuffPlumeLimitesPost)

        ' Tag 9 consumes three values and draws nothing. Tags 3 and 0 set a start point, and tag 2
        ' draws a segment from the current point to its point. For example, LimitesPost(1..6) = 3,
        ' 10, 20, 2, 30, 40: tag 3 reads (10,20) and sets i to 3, Next moves to 4, and tag 2 reads
        ' (30,40) and writes "10 20 m", "30 40 l", "S".
        For i = 1 To UBound(LimitesPost)
            Select Case LimitesPost(i)
                Case 9
                    Xlim = LimitesPost(i + 1)
                    Ylim = LimitesPost(i + 2)
                    Dim Rien As Double = LimitesPost(i + 3)
                    i = i + 3
                Case 3
                    Xlim = LimitesPost(i + 1)
                    Ylim = LimitesPost(i + 2)
                    i = i + 2
                    X1 = Xlim
                    Y1 = Ylim
                Case 2
                    Xlim = LimitesPost(i + 1)
                    Ylim = LimitesPost(i + 2)
                    i = i + 2
                    X2 = Xlim
                    Y2 = Ylim

                    ' Assigning to Integer rounds each coordinate to a whole unit, with VB
                    ' rounding halves to even. For example, 10.6 becomes 11 and 10.5 becomes 10.
                    XX = X1
                    YY = Y1
                    XX2 = X2
                    YY2 = Y2
                    FileStreamAI.WriteLine(Str(Math.Round(XX, 4)) & " " & Str(Math.Round(YY, 4)) & " m")
                    FileStreamAI.WriteLine(Str(Math.Round(XX2, 4)) & " " & Str(Math.Round(YY2, 4)) & " l")                                                 'segment de droite
                    FileStreamAI.WriteLine("S")
                    ' The segment's end point becomes the next start, so consecutive tag-2 records
                    ' chain into a polyline drawn as separate strokes.
                    X1 = Xlim
                    Y1 = Ylim
                Case 0
                    Xlim = LimitesPost(i + 1)
                    Ylim = LimitesPost(i + 2)
                    i = i + 2
                    X1 = Xlim
                    Y1 = Ylim

            End Select
        Next i


        '%AI5_EndLayer--
        TexteCalque = "%AI5_EndLayer--"
        TexteCalque = "LB" & vbCrLf & TexteCalque
        FileStreamAI.WriteLine(TexteCalque)

    End Sub

    ''' <summary>
    ''' Writes the identity block at the left edge under the map. It has up to three title lines
    ''' from TextBox7, TextBox8 and TextBox9, then a line with the R256 text and the current date
    ''' and time.
    ''' </summary>
    Public Sub IdentiteEcrireTextePost(ByVal FileStreamAI As StreamWriter)

        Dim XImpression As Double
        Dim YImpression As Double

        'Identite
        Dim Titre As String
        XImpression = Math.Round(XminTousCalques, 2)
        ' Text starts at 98% of YminTousCalques, and each written line first moves 10 units down.
        ' For example, with Ymin 100 the first line lands at 88. An empty box is skipped without
        ' leaving a gap.
        YImpression = Math.Round(YminTousCalques * 0.98, 2)
        Titre = LireDonnees.Fform1.TextBox7.Text
        If Len(Titre) > 0 Then
            YImpression = YImpression - 10
            TexteAIEcrire(XImpression, YImpression, Titre, FileStreamAI, 8)
        End If
        Titre = LireDonnees.Fform1.TextBox8.Text
        If Len(Titre) > 0 Then
            YImpression = YImpression - 10
            TexteAIEcrire(XImpression, YImpression, Titre, FileStreamAI, 8)
        End If
        Titre = LireDonnees.Fform1.TextBox9.Text
        If Len(Titre) > 0 Then
            YImpression = YImpression - 10
            TexteAIEcrire(XImpression, YImpression, Titre, FileStreamAI, 8)
        End If

        Dim Fairevaleur As String = ""

        ' CStr(Date.Now) formats the timestamp with the current culture.
        Fairevaleur = RechercheResource("R256") & " * " & CStr(Date.Now) & " * http://rennodex.example"


        ' The final line always drops 10 more units, so it sits below any title lines written
        ' above.
        YImpression = YImpression - 10
        TexteAIEcrire(XImpression, YImpression, Fairevaleur, FileStreamAI, 8)
    End Sub

    ''' <summary>
    ''' Entry point for the line maps. Outside a macro it asks for a file name and records it in
    ''' FichierCarteMacro, so a macro replay writes to the same path. An empty name exits before any
    ''' file is created. The chosen path is returned through the ByRef argument.
    ''' </summary>
    Public Sub C15a_LignesColoresPostTracer(ByRef FichierCarteEnregistree As String)
'============================================================================================================
'Trace la carte postscript
'============================================================================================================
        'ouverture du fichier dans lequel seront écrites les données au format Postscript

        Dim s As String
        Dim TexteCalque As String
        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim TitreVariable As String
        Dim TitreVariableCouleur As String
        Dim ValeurEcrite As String
        Dim ValeurStatLigne As Double
        Dim ValCouleur As String

        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If
        ' The StreamWriter creates or overwrites the file. It stays open while every routine below
        ' writes into it and is closed only at the end of this method.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        '-----------------------------------------
        TexteAIEcrirePrologue()
        '---------------------------------------------------------
        'Tracer le titre, les caissons et la méthode, l'identité, l'échelle------------------------------------------------------------
        CarteHabillagePost() 'habillage
        '#############################################################################################
        'Ecriture des lignes
        '#############################################################################################
        'Identifie la variable traçée par son nom
        TitreVariable = ""
        TitreVariableCouleur = ""
        ' The layer is named after the circle variable, and "LignesColorees" adds the colour
        ' variable after " & ". Other map types write no header here.
        Select Case TypeCarteEnCours
            Case "Lignes"
                TitreVariable = NomVarStatSansType(NumVarSelectCercle)
                s = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & TitreVariable & ") Ln"
                s = TexteAIRecoder(s)
                FileStreamAI.WriteLine(s)
            Case "LignesColorees"
                TitreVariable = NomVarStatSansType(NumVarSelectCercle)
                TitreVariableCouleur = NomVarStatSansType(NumVarSelectCouleur)
                s = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & TitreVariable & " & " & TitreVariableCouleur & ") Ln"
                s = TexteAIRecoder(s)
                FileStreamAI.WriteLine(s)
        End Select
        '#############################################################################################
        'Ecriture de toutes les lignes, i par i 
        '#############################################################################################
        For i = UBound(CarteEnLignes) To 1 Step -1
            With CarteEnLignes(i)
                '*****************************
                'Sélectionner la valeur couleur
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
                    ValCouleur = .ValeurStatCouleur 'variable filtrée
                    If IsFiltrer(ValCouleur) Then
                    Else
                        'ne passe pas le filtre
                        GoTo SuivS
                    End If
                End If
                'Sélectionner la ligne
                j = .NumCoordAI
                ' NumCoordAI is the point count, with points stored in CoordLigneAI(0) to
                ' CoordLigneAI(NumCoordAI-1). Fewer than two points cannot form a segment, so the
                ' line is skipped.
                If j < 2 Then GoTo SuivS
                'Sélectionne la couleur de la ligne
                If .ValeurStatLigneSignee = -1.0E+99 Or .ValeurStatLigneAbs = 0 Then
                    TexteCalque = "0.1 w [6 3 6 3 6 3 ]0 d"
                    FileStreamAI.WriteLine(TexteCalque)
                    FileStreamAI.WriteLine(.CouleurLignePost)
                    ' Path pattern: the first point is a moveto ("m"), each later point a lineto
                    ' ("l"), and "S" strokes it. For example, NumCoordAI = 3 writes an "m" for
                    ' point 0 and "l" for points 1 and 2.
                    TexteCalque = Str(Math.Round(.CoordLigneAI(0).X, 4)) & " " & Str(Math.Round(.CoordLigneAI(0).Y, 4)) & " m"
                    FileStreamAI.WriteLine(TexteCalque)
                    j = j - 1
                    For k = 1 To j
                        TexteCalque = Str(Math.Round(.CoordLigneAI(k).X, 4)) & " " & Str(Math.Round(.CoordLigneAI(k).Y, 4)) & " l"
                        FileStreamAI.WriteLine(TexteCalque)
                    Next k
                    TexteCalque = "S"
                    FileStreamAI.WriteLine(TexteCalque)
                    s = ""
                    s = RechercheResource("R239")
                    TexteCalque = "/AdobeNoteAttribute" & " " & "(" & s & ") XT"
                    TexteCalque = TexteAIRecoder(TexteCalque)
                    FileStreamAI.WriteLine(TexteCalque)
                Else
                    ' Width is EpaisseurLigneAI. A negative signed value gets a 4-4 dash, while a
                    ' non-negative one gets the all-zero pattern. The legend in
                    ' C15b_LignesPostLegende repeats these styles.
                    If .ValeurStatLigneSignee < 0 Then
                        TexteCalque = Str(Math.Round(.EpaisseurLigneAI, 4)) & " w [4 4 4 4 4 4 ]0 d"
                        FileStreamAI.WriteLine(TexteCalque)
                    Else
                        TexteCalque = Str(Math.Round(.EpaisseurLigneAI, 4)) & " w [0 0 0 0 0 0 ]0 d"
                        FileStreamAI.WriteLine(TexteCalque)
                    End If
                    FileStreamAI.WriteLine(.CouleurLignePost)
                    TexteCalque = Str(Math.Round(.CoordLigneAI(0).X, 4)) & " " & Str(Math.Round(.CoordLigneAI(0).Y, 4)) & " m"
                    FileStreamAI.WriteLine(TexteCalque)
                    j = j - 1
                    For k = 1 To j
                        TexteCalque = Str(Math.Round(.CoordLigneAI(k).X, 4)) & " " & Str(Math.Round(.CoordLigneAI(k).Y, 4)) & " l"
                        FileStreamAI.WriteLine(TexteCalque)
                    Next k
                    TexteCalque = "S"
                    FileStreamAI.WriteLine(TexteCalque)
                    ' Ecriture des valeurs XT
                    '   Si illustration vectorielle alors la légende XT
                    s = ""
                    ' The note holds the line's identifier, its name and "[variable= value]"
                    ' rounded to 4 decimals, or R215 when missing. "LignesColorees" adds the
                    ' colour value, or R215 when it equals StringManquant. With VieuxPostscript, s
                    ' stays empty and an empty note is still written.
                    Select Case TypeCarteEnCours
                        Case "Lignes"
                            If VieuxPostscript Then GoTo SuivXT

                            ValeurStatLigne = .ValeurStatLigneSignee
                            s = ""
                            If ValeurStatLigne = -1.0E+99 Then
                                s = .IdenLigne & " " & .NomLigne & " [" & TitreVariable & "= " & RechercheResource("R215") & "]"
                            Else
                                s = .IdenLigne & " " & .NomLigne & " [" & TitreVariable & "= " & Str(Math.Round(ValeurStatLigne, 4)) & "]"
                            End If
                        Case "LignesColorees"
                            If Not VieuxPostscript Then
                                ValeurStatLigne = .ValeurStatLigneSignee
                                If ValeurStatLigne = -1.0E+99 Then
                                    s = .IdenLigne & " " & .NomLigne & " [" & TitreVariable & "= " & RechercheResource("R215") & "]"
                                Else
                                    s = .IdenLigne & " " & .NomLigne & " [" & TitreVariable & "= " & Str(Math.Round(ValeurStatLigne, 4)) & "]"
                                End If
                                ValeurEcrite = .ValeurStatCouleur 'valeur de la variable couleur
                                If ValeurEcrite = StringManquant Then
                                    s = s & "  [" & TitreVariableCouleur & "= " & RechercheResource("R215") & "]"
                                Else
                                    s = s & " [" & TitreVariableCouleur & "= " & ValeurEcrite & "]"
                                End If
                            End If
                    End Select
SuivXT:
                    TexteCalque = "/AdobeNoteAttribute" & " " & "(" & s & ") XT"
                    TexteCalque = TexteAIRecoder(TexteCalque)
                    FileStreamAI.WriteLine(TexteCalque)
                End If
            End With
SuivS:
        Next i
        ' Resets the dash pattern so later layers are not drawn with the last line's dashes.
        TexteCalque = "[]0 d"
        FileStreamAI.WriteLine(TexteCalque)
        '%AI5_EndLayer--
        TexteCalque = "%AI5_EndLayer--"
        TexteCalque = "LB" & vbCrLf & TexteCalque
        FileStreamAI.WriteLine(TexteCalque)
        'si lignescoloreds, ecrire aussi la légende ****
        If TypeCarteEnCours = "LignesColorees" Then
            'Lignes colorées --> si choro ou si nominales
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    C1b_ChoroRapportPostLegende()  'si choro
                    C1d_ChoroRapportPostHistogramme()  '
                Case Else
                    C2b_ChoroNominalePostLegende()  'si nominale
                    C2d_ChoroNominalePostDiagramBatons()

            End Select
        End If
        C15b_LignesPostLegende() 'légende, toujours
        ' The trailer must follow every layer, and the file is complete only after Close.
        TexteAIEcrireTrailer()
        FileStreamAI.Close()

    End Sub
    ''' <summary>
    ''' Writes the width legend layer. It has the ListBox4 variable title, up to six sample strokes
    ''' from LegendeCarteCercle, then extra dashed samples for negative and for missing or zero
    ''' lines. Nothing is written when YaEpaisseurLigneConstante is set.
    ''' </summary>
    Private Sub C15b_LignesPostLegende()
        'Trace la legende dans la carte Postscript

        Dim hh As String
        Dim sHelp As String
        Dim Titre As String
        Dim i As Long

        If YaEpaisseurLigneConstante Then Exit Sub

        Titre = Fform1.ListBox4.SelectedItem()
        Dim Fairevaleur As String = ""
        Fairevaleur = RechercheResource("R240") & " " & Titre
        Dim TexteCalque As String = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & "(" & Fairevaleur & ") Ln"
        TexteCalque = TexteAIRecoder(TexteCalque)
        FileStreamAI.WriteLine(TexteCalque)


        Dim XLeg As Double
        Dim YLeg As Double
        '------------------------------------------------------
        'Ecriture de la légende de la variable --> en haut
        '------------------------------------------------------
        Select Case TypeCarteEnCours
            Case "LignesColorees"
                YLeg = LegendeLastYPost
            Case Else
                YLeg = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTextePost(FileStreamAI)
        End Select
        XLeg = Math.Round(XmaxTousCalques + 20, 4)
        TexteAIEcrire(XLeg, YLeg, TexteAIRecoder(Titre), FileStreamAI, 10)

        YLeg = YLeg - 20
        Dim XLeg2 As Double = XLeg + 40
        Dim SouhaitsColorees As Object = Fform1.Panel7.Controls
        Dim CibleCociChecked As Long
        Dim m As Long
        ' For each of the six entries, the controls in Panel7 are counted from m = 0. Since m / 3
        ' is floating division, only the control with m = 3 × entry matches; for example, entry 2
        ' pairs with control 6. An unchecked match skips the entry, and a checked one stops the
        ' scan and draws it. When nothing matches, the entry is drawn.
        For CibleCociChecked = 0 To 5
            m = -1
            For Each CocheCouleurSouhaite As Object In SouhaitsColorees
                m = m + 1
                If CibleCociChecked = m / 3 Then
                    If CocheCouleurSouhaite.checked = False Then
                        GoTo Suiv
                    Else
                        Exit For
                    End If
                End If
            Next
            ' Each sample is a 40-unit horizontal stroke in the entry's colour, as wide as
            ' RayonCercleAI. Colons in the name become spaces, the value is right-justified at
            ' XLeg2+30 and the name starts at XLeg2+40.
            With LegendeCarteCercle(CibleCociChecked)
                FileStreamAI.WriteLine(.CouleurCirconferencePost)
                Dim hh1 As String = Str(Math.Round(.RayonCercleAI, 4)) & " w [0 0 0 0 0 0 ]0 d"
                FileStreamAI.WriteLine(hh1)
                hh1 = Str(Math.Round(XLeg, 4)) & " " & Str(Math.Round(YLeg, 4)) & " m"
                FileStreamAI.WriteLine(hh1)
                hh1 = Str(Math.Round(XLeg + 40, 4)) & " " & Str(Math.Round(YLeg, 4)) & " l"
                FileStreamAI.WriteLine(hh1)
                hh1 = "S"
                FileStreamAI.WriteLine(hh1)
                Dim hh2 As String = .NomCercle
                hh2 = Replace(hh2, ":", " ")
                hh = ""
                If Not VieuxPostscript Then
                    hh = "/AdobeNoteAttribute" & " " & "(" & hh2 & " [" & Titre & "="
                    hh = hh & Str(LegendeCarteCercle(CibleCociChecked).ValeurStatCercleSignee) & "]) XT"
                    hh = TexteAIRecoder(hh)
                    FileStreamAI.WriteLine(hh)
                End If
                '*******************************************************************
                Dim Lstring As String
                Lstring = Str(LegendeCarteCercle(CibleCociChecked).ValeurStatCercleSignee)
                TexteAIEcrireJustifDroite(XLeg2 + 30, YLeg, Lstring, FileStreamAI, 8)
                TexteAIEcrire(XLeg2 + 40, YLeg, hh2, FileStreamAI, 8)
                '********************************************************************
                YLeg = YLeg - .RayonCercleAI - 5
            End With

Suiv:
        Next CibleCociChecked
        '*********************************************************************
        Dim coulour As Boolean = False
        Dim ligneNegative As Boolean = False
        ' Scans every line. Any negative value other than the missing marker enables the dashed
        ' negative sample, and any missing or zero value enables the fine-dash sample, matching
        ' the styles used when the lines were drawn.
        For i = 1 To UBound(CarteEnLignes)
            If CarteEnLignes(i).ValeurStatLigneSignee < 0 And CarteEnLignes(i).ValeurStatLigneSignee <> -1.0E+99 Then
                ligneNegative = True
            End If
            If CarteEnLignes(i).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(i).ValeurStatLigneSignee = 0 Then
                coulour = True
            End If
        Next
        'Ecriture de la définition des pointillés

        If ligneNegative Then

            ' The negative sample is 2 wide with the same 4-4 dash as negative lines, 10 units
            ' below the previous sample, and labelled with R214 at XLeg2+10.
            TexteCalque = "2 w [4 4 4 4 4 4 ]0 d"
            FileStreamAI.WriteLine(TexteCalque)
            YLeg = YLeg - 10
            TexteCalque = Str(Math.Round(XLeg, 4)) & " " & Str(Math.Round(YLeg, 4)) & " m"
            FileStreamAI.WriteLine(TexteCalque)
            TexteCalque = Str(Math.Round(XLeg + 40, 4)) & " " & Str(Math.Round(YLeg, 4)) & " l"
            FileStreamAI.WriteLine(TexteCalque)
            TexteCalque = "S"
            FileStreamAI.WriteLine(TexteCalque)
            hh = ""
            If Not VieuxPostscript Then
                hh = "/AdobeNoteAttribute" & " " & "(" & RechercheResource("R214") & ") XT"
                hh = TexteAIRecoder(hh)
                FileStreamAI.WriteLine(hh)
            End If
            sHelp = ""
            sHelp = RechercheResource("R214")
            TexteAIEcrire(XLeg2 + 10, YLeg, sHelp, FileStreamAI, 8)
        End If

        If coulour = True Then
            ' Uses the same 0.1 width and 6-3 dash as missing or zero lines, labelled with the
            ' R215 text that the line notes also use for missing values.
            TexteCalque = "0.1 w [6 3 6 3 6 3 ]0 d"
            FileStreamAI.WriteLine(TexteCalque)
            YLeg = YLeg - 10
            TexteCalque = Str(Math.Round(XLeg, 4)) & " " & Str(Math.Round(YLeg, 4)) & " m"
            FileStreamAI.WriteLine(TexteCalque)
            TexteCalque = Str(Math.Round(XLeg + 40, 4)) & " " & Str(Math.Round(YLeg, 4)) & " l"
            FileStreamAI.WriteLine(TexteCalque)
            TexteCalque = "S"
            FileStreamAI.WriteLine(TexteCalque)
            hh = ""
            If Not VieuxPostscript Then
                hh = "/AdobeNoteAttribute" & " " & "(" & RechercheResource("R215") & ") XT"
                hh = TexteAIRecoder(hh)
                FileStreamAI.WriteLine(hh)
            End If
            sHelp = ""
            sHelp = RechercheResource("R215")
            TexteAIEcrire(XLeg2 + 10, YLeg, sHelp, FileStreamAI, 8)
        End If

        '*********************************************************************
        '%AI5_EndLayer--
        TexteCalque = "%AI5_EndLayer--"
        ' Closes the width legend layer.
        TexteCalque = "LB" & vbCrLf & TexteCalque
        FileStreamAI.WriteLine(TexteCalque)
    End Sub

End Module
