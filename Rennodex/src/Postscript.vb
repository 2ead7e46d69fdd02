' Writes the current map as an Adobe Illustrator PostScript file, then saves a macro file beside
' it. EnregistrerCarteIllustration picks a writer from TypeCarteEnCours. The writer gets a file
' name, opens the module-level FileStreamAI, writes layers of path commands and returns the name
' by reference. An empty name means nothing was saved, and the caller stops there. After a
' successful write, a command writer for the map type runs and EnregistrerMacroAuto stores the
' macro. CarteHabillagePost adds one outline layer per control in Fform1.Panel4, using the same
' stream and the FondAI layer table.
Imports System.IO
Imports System.Threading

Partial Module Postscript

    ''' <summary>
    ''' Enregistre sous le même nom de fichier avec l'extension PMC
    ''' Avec ajout de MACRO après le nom pour pouvoir être activé directement dans Rennodex: "NomFichierCarteEnregistreeMACRO.pmc"
    ''' Indispensable pour visualiser directement la carte enregistrée via Rennodex avec ses légendes et titre avant export Adobe Illustrator
    ''' </summary>
    ''' <param name="FichierCarteEnregistree">Fichier de la carte enregistrée pour référence</param>
    Public Sub EnregistrerMacroAuto(ByVal FichierCarteEnregistree As String)
        'Enregistre sous le même nom de fichier avec l'extension PMC
        'Avec ajout de MACRO après le nom pour pouvoir être activé directement dans Rennodex: "NomFichierCarteEnregistree+MACRO.pmc"
        'Indispensable pour visualiser directement la carte enregistrée via Rennodex avec ses légendes et titre avant export Adobe Illustrator

        If FichierCarteEnregistree = "" Then Exit Sub

        ' Builds the macro path from the map's folder and its base name plus "MACRO" and ".pmc",
        ' so "D:\cartes\carte.ai" gives "D:\cartes\carteMACRO.pmc".
        Dim NomFichierMacro As String = Path.GetDirectoryName(FichierCarteEnregistree)
        Dim NomFichierCarte As String = Path.GetFileNameWithoutExtension(FichierCarteEnregistree)
        NomFichierCarte = NomFichierMacro & "\" & NomFichierCarte & "MACRO" & ".pmc"

        EnregistrerCMD(NomFichierCarte)

    End Sub

    ''' <summary>
    ''' Each branch checks the name returned by its writer and exits when it is empty, so no command
    ''' or macro file is written for an abandoned save.
    ''' </summary>
    Public Sub EnregistrerCarteIllustration()
        'Enregistrer une carte 

        Dim FichierCarteEnregistree As String = ""

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                ' The writer fills FichierCarteEnregistree by reference, and NumVarSelectCouleur
                ' chooses the variable whose classes colour the polygons.
                Call C1a_ChoroRapportPostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                ' The command writer runs only after a successful map write, and the macro is
                ' saved beside the map file.
                Call EcrireCMD_CHORO_Rapport()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Choro_VariableNominale"
                Call C2a_ChoroNominalePostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                Call EcrireCMD_CHORO_Nominale()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Cercles"
                'Cercles
                Call C3a_CerclesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_CERCLES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

                ' When CheckBox34 is ticked, the names table is also saved using the map file
                ' name.
                If Fform1.CheckBox34.Checked Then
                    EnregistrerTabloNOMS(FichierCarteEnregistree)
                End If

            Case "Choro+Cercles"
                'Choro puis Cercles

                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    ' The statistical type of the colour variable chooses the ratio or nominal
                    ' writer. For this map type C1a_ChoroRapportPostTracer leaves FileStreamAI
                    ' open without a trailer, so the circle layers can follow in the same file.
                    Call C1a_ChoroRapportPostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                Else
                    Call C2a_ChoroNominalePostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                End If

                ' The circle writer gets the same name variable, and an empty result here still
                ' stops before the macro is written.
                Call C3a_CerclesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_CHORO_CERCLES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "CerclesColores"
                'Cercles colorés
                Call C5a_CerclesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_CERCLES_COLORES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Nuages"
                'Nuages
                Call C6a_NuagesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_NUAGES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "NuagesColores"
                'Nuages colorés

                Call C7a_NuagesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_NUAGES_COLORES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Lignes"
                'Liens colorés et séparés
                Call C15a_LignesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub

                EcrireCMD_LIGNES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "LignesColorees"
                'Liens colorés et continus
                Call C15a_LignesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES_COLOREES()
                EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Lissages"
                'Matrice
                Fform1.WindowState = FormWindowState.Normal
                ' The window is restored and sized to 1000 by 800 before the smoothing writer
                ' runs. The Huff branch does the same and calls the same writer.
                Fform1.Width = 1000
                Fform1.Height = 800
                Call C8a_LissagesPostTracer(FichierCarteEnregistree)
                ' The smoothing, Huff and 3D branches save no macro; they jump to the labels
                ' below, which all fall through to the same confirmation code.
                If FichierCarteEnregistree <> "" Then GoTo Suite
                Exit Sub

            Case "Huff"
                'Huff
                Fform1.WindowState = FormWindowState.Normal
                Fform1.Width = 1000
                Fform1.Height = 800

                Call C8a_LissagesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree <> "" Then GoTo Suite2
                Exit Sub

            Case "3D"
                'Tracer une carte 3D
                Call C10a_Lissages3DPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree <> "" Then GoTo Suite3
                Exit Sub

            Case "CerclesMultiples"
                'Cercles multiples
                Call C20a_CerclesMultiplesPostTracer()
                If FichierCarteEnregistree = "" Then Exit Sub

        End Select

Suite:
Suite2:

        'Matrice

Suite3:
        'Enregistrer une carte 3D

        Application.DoEvents()

        ' The confirmation text R242 stays in the title bar for two seconds, then the title
        ' returns to "Rennodex". DoEvents repaints the title before Sleep blocks the UI thread. An
        ' unknown map type leaves the name empty, so nothing is shown.
        If FichierCarteEnregistree <> "" Then
            Fform1.Text = RechercheResource("R242")
            Application.DoEvents()
            Thread.Sleep(2000)
            Fform1.Text = "Rennodex"
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Writes one outline layer for each checkbox in Panel4, drawing the FondAI layer whose name
    ''' matches the checkbox text. Unchecked boxes write nothing, except the highlighted background
    ''' layer on circle and line maps.
    ''' </summary>
    Private Sub CarteHabillagePost()

        'Gérer habillage de la carte avec contour sombre pour les polygones
        'pour ainsi distinguer un contour plus épais pour le polygone le plus épais

        Dim HabiCarteCercles As String = ""
        Dim CalquePolyMaxDefini As Long = 0

        Dim NumCalquePoly As Integer
        Dim NomCalquePoly As String
        Dim NomCalqueCoche As String
        Dim CouleurHabillageContours As String
        Dim EnteteCalque As String
        Dim IdentifiantAI As String
        Dim CaracTerminaux As String
        Dim NombredePoints As Long
        Dim Pinceau1 As SolidBrush

        Select Case TypeCarteEnCours
            Case "Cercles", "CerclesColores", "CerclesMultiples"
                ' On circle maps a surface layer is highlighted only when CalqueCarteSurface is
                ' above 0 and CheckBox3 is ticked. With no surface layer CheckBox3 is cleared,
                ' which also makes later layers use the thin width.
                If CalqueCarteSurface > 0 Then
                    If Fform1.CheckBox3.Checked = True Then
                        CalquePolyMaxDefini = CalqueCarteSurface
                    End If
                Else
                    Fform1.CheckBox3.Checked = False
                End If
        End Select


        Dim TypeContour As String = ""

        Dim i As Integer = 0
        ' i counts the controls from 1 in panel order and is compared with NumCalquePolyMax
        ' further down.
        For Each Coche In Fform1.Panel4.Controls

            i = i + 1
            HabiCarteCercles = ""

            Select Case TypeCarteEnCours
                Case "Cercles", "CerclesColores", "Lignes", "LignesColorees", "CerclesMultiples"
                    'Repérer le fond ajouté pour bien visualiser le surfaces au contour plus épais
                    If CalquePolyMaxDefini > 0 Then
                        NomCalquePoly = FondAI(CalquePolyMaxDefini).NomCalqueAI
                        NomCalqueCoche = Coche.text
                        ' The highlighted background layer is written even when unchecked, in
                        ' gray, with the thin 0.2 w width. The jump skips the unchecked test
                        ' below.
                        If NomCalquePoly = NomCalqueCoche Then
                            If Coche.checkstate = CheckState.Unchecked Then
                                CouleurHabillageContours = CouleurGdiToPostscriptContours(Color.Gray)
                            Else
                                CouleurHabillageContours = CouleurGdiToPostscriptContours(Coche.backcolor)
                            End If
                            TypeContour = "0.2 w"
                            GoTo SuiteHabillage
                        End If
                    End If
            End Select

            ' Other layers get 0.6 w when CheckBox3 is ticked and 0.2 w otherwise. Unchecked ones
            ' jump to Suityy and write no layer.
            If Fform1.CheckBox3.Checked = True Then
                TypeContour = "0.6 w"
            Else
                TypeContour = "0.2 w"
            End If

            CouleurHabillageContours = CouleurGdiToPostscriptContours(Coche.backcolor)
            If Coche.checkstate = CheckState.Unchecked Then GoTo Suityy

SuiteHabillage:

            NomCalqueCoche = Coche.text
            ' Scans every FondAI entry, so the last entry with a matching name sets NumCalquePoly.
            For j As Long = 1 To NumCalquesAI
                If FondAI(j).NomCalqueAI = NomCalqueCoche Then
                    NumCalquePoly = j
                End If
            Next j

            ' InStr returns Len - 1 when the upper-cased name ends in ".S", for example "fond.s":
            ' length 6, ".S" found at 5. These layers get a closing operator chosen by map type.
            ' Any other layer gets "S", an open stroke with a 1.0 w width.
            If InStr(1, UCase(NomCalqueCoche), ".S") = Len(NomCalqueCoche) - 1 Then

                Select Case TypeCarteEnCours
                    Case "Cercles", "CerclesColores", "CerclesMultiples"
                        ' A layer already used as the circle background is filled and stroked
                        ' ("b"). With no background named, the widest-polygon layer gets "b"
                        ' unless CheckBox3 is ticked; in that case it is left empty and becomes
                        ' "s" below. Other layers are closed and stroked ("s").
                        If NomCalqueHabillageCarteCercle = NomCalqueCoche Then
                            'Le calque Cercle a déjà été créé
                            HabiCarteCercles = "b"
                            GoTo SuiteCarteCercles

                        ElseIf NomCalqueHabillageCarteCercle = "" Then
                            'Le calque Cercle n'a pas été créé
                            If NumCalquePolyMax = i Then
                                If Fform1.CheckBox3.Checked = True Then
                                    GoTo SuiteCarteCercles
                                Else
                                    HabiCarteCercles = "b"
                                End If

                            Else
                                HabiCarteCercles = "s"
                            End If

                        Else
                            HabiCarteCercles = "s"
                        End If
SuiteCarteCercles:

                    Case "Lignes"
                        HabiCarteCercles = "b"
                    Case "LignesColorees"
                        HabiCarteCercles = "b"
                    Case Else
                        HabiCarteCercles = "s"
                End Select

            Else
                HabiCarteCercles = "S"
            End If

            ' An operator left empty by the jump above falls back to "s", which closes and strokes
            ' the path.
            If HabiCarteCercles = "" Then
                HabiCarteCercles = "s"
            End If

            ' The layer header opens an Illustrator layer named after the checkbox text in
            ' parentheses. TexteAIRecoder is applied to the whole header before writing.
            EnteteCalque = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & Chr(40) & NomCalqueCoche & Chr(41) & " Ln"

            EnteteCalque = TexteAIRecoder(EnteteCalque)
            FileStreamAI.WriteLine(EnteteCalque)

            'Couleurs du calque
            FileStreamAI.WriteLine(CouleurHabillageContours)

            ' Largeur des contours
            If HabiCarteCercles = "S" Then
                ' Stroke-only layers always use 1.0 w, whatever width was chosen above.
                TypeContour = "1.0 w"
            End If
            FileStreamAI.WriteLine(TypeContour)

            'Contours
            If TypeCarteEnCours = "Lissages" Then
                ' On smoothing maps with RadioButton6 ticked and CheckBox39 cleared, the fill is
                ' the back colour of the first checked control in Panel11, or white if none is
                ' checked. The operator becomes "b" so that fill is painted. Otherwise smoothing
                ' maps write no fill colour, and other map types reuse the current
                ' CouleurHabillageFond.
                If Fform1.RadioButton6.Checked = True AndAlso Fform1.CheckBox39.Checked = False Then
                    Pinceau1 = New SolidBrush(Color.White)
                    For Each bouton3 In Fform1.Panel11.Controls
                        If bouton3.checked = True Then
                            Pinceau1.Color = bouton3.backcolor
                            Exit For
                        End If
                    Next
                    CouleurHabillageFond = CouleurGdiToPostscriptSurface(Pinceau1.Color)
                    FileStreamAI.WriteLine(CouleurHabillageFond)
                    HabiCarteCercles = "b"
                End If
            Else
                FileStreamAI.WriteLine(CouleurHabillageFond)
            End If

            ' Each unit is written as a moveto on point 1, then a lineto for points 2 to
            ' NumCoordAI, and then the operator. Coordinates are rounded to 4 decimals.
            For j As Long = 1 To FondAI(NumCalquePoly).NumUnitesCalqueAI

                With FondAI(NumCalquePoly).DataCalque(j)

                    NombredePoints = .NumCoordAI

                    FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(1).X, 4)) & " " & Str(Math.Round(.CoordAI(1).Y, 4)) & " m")

                    For jj As Long = 2 To NombredePoints

                        FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(jj).X, 4)) & " " & Str(Math.Round(.CoordAI(jj).Y, 4)) & " l")

                    Next jj

                    'Remplissage
                    FileStreamAI.WriteLine(HabiCarteCercles)

                    ' The unit identifier is attached as a note attribute only when
                    ' VieuxPostscript is False.
                    If VieuxPostscript = False Then
                        IdentifiantAI = "/AdobeNoteAttribute (" & .Iden & ") XT"
                        IdentifiantAI = TexteAIRecoder(IdentifiantAI)
                        FileStreamAI.WriteLine(IdentifiantAI)
                    End If

                End With
            Next j

            ' "LB" ends the layer body before the end-layer marker.
            CaracTerminaux = "%AI5_EndLayer--"
            CaracTerminaux = "LB" & vbCrLf & CaracTerminaux
            FileStreamAI.WriteLine(CaracTerminaux)
Suityy:

        Next

    End Sub

    ''' <summary>
    ''' Opens the Illustrator file and writes one layer of choropleth polygons. It then adds outline
    ''' layers, legend, histogram and optional overlays. The file is closed except on combined maps.
    ''' </summary>
    Public Sub C1a_ChoroRapportPostTracer(ByVal NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)

        Dim TypeContour As String

        ' Outside a macro, the user names the file and the name is kept in FichierCarteMacro.
        ' During macro replay that stored name is reused without asking.
        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then
                Exit Sub
            Else
                FichierCarteMacro = FichierCarteEnregistree
            End If
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' The new StreamWriter replaces any existing file. Every later writer in this module
        ' writes through the same FileStreamAI.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        Call TexteAIEcrirePrologue()

        'Choroplèthe
        Dim NomVar = NomVarStatSansType(NumVarSelectCouleur)

        'Ecriture des commandes AI
        Dim EnteteCalque As String = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & Chr(40) & NomVar & Chr(41) & " Ln"

        EnteteCalque = TexteAIRecoder(EnteteCalque)
        FileStreamAI.WriteLine(EnteteCalque)

        Dim NombredePoints As Long
        Dim IdentifiantAI As String
        Dim CaracTerminaux As String

        For i As Long = 1 To UBound(CarteChoro)

            With CarteChoro(i)

                NombredePoints = .NumCoordAI

                'Couleurs du fond de l'aplat

                If Fform1.CheckBox4.Checked = False Then
                    ' CheckBox4 switches from flat surface colour to the hatching pattern written
                    ' by Trame for the unit's class.
                    FileStreamAI.WriteLine(.CouleurChoroSurfacePost)
                Else
                    Trame(.ClasseStatCouleur)
                End If

                'Couleurs du contour
                FileStreamAI.WriteLine(.CouleurChoroContourPost)

                'Contours
                TypeContour = "0.2 w"
                FileStreamAI.WriteLine(TypeContour)

                ' CoordChoroAI is read from index 0, so the loop draws lines to points 1 to
                ' NumCoordAI - 1.
                FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) & Chr(32) & Str(Math.Round(.CoordChoroAI(0).Y, 4)) & " m")

                For j As Long = 1 To NombredePoints - 1

                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(j).X, 4)) & Chr(32) & Str(Math.Round(.CoordChoroAI(j).Y, 4)) & " l")

                Next j

                'Remplissage
                If Fform1.CheckBox3.Checked = True Then
                    ' With CheckBox3 ticked, polygons are filled and outlined ("b"); otherwise
                    ' they are only filled ("f").
                    FileStreamAI.WriteLine("b")
                Else
                    FileStreamAI.WriteLine("f")
                End If

                If VieuxPostscript = False Then

                    Dim ValRapport As Double = .ValeurStatChoro
                    IdentifiantAI = ""
                    ' -1.0E+99 marks a missing value, and the note then holds resource text R239
                    ' instead of a number. Otherwise a value such as 12.345678 is written as "
                    ' 12.3457", because Str adds a leading space for positive numbers.
                    If ValRapport = -1.0E+99 Then
                        IdentifiantAI = "/AdobeNoteAttribute (" & .IdenChoro & Chr(32) & .NomChoro & Chr(32) & RechercheResource("R239") & ") XT"
                    Else
                        IdentifiantAI = "/AdobeNoteAttribute (" & .IdenChoro & Chr(32) & .NomChoro & Chr(32) & "[" & NomVar & "= " & Str(Math.Round(ValRapport, 4)) & "]) XT"
                    End If

                    IdentifiantAI = TexteAIRecoder(IdentifiantAI)
                    FileStreamAI.WriteLine(IdentifiantAI)

                End If

            End With

        Next i

        '5.0.0.1
        CaracTerminaux = "%AI5_EndLayer--"
        ' Closes the choropleth layer before the outline layers start.
        CaracTerminaux = "LB" & vbCrLf & CaracTerminaux
        FileStreamAI.WriteLine(CaracTerminaux)

        ' Outline layers come next, then the legend and the histogram. A second layer close is
        ' written after them.
        CarteHabillagePost()

        Call C1b_ChoroRapportPostLegende()
        Call C1d_ChoroRapportPostHistogramme()

        CaracTerminaux = "%AI5_EndLayer--"
        CaracTerminaux = "LB" & vbCrLf & CaracTerminaux
        FileStreamAI.WriteLine(CaracTerminaux)

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                ' The skeleton is drawn only on pure ratio maps with CheckBox25 ticked.
                ' Discontinuities are drawn on ratio and combined maps with CheckBox41 ticked.
                If Fform1.CheckBox25.Checked = True Then
                    Call C13a_ChoroSqueletteTracerPost()
                End If
        End Select

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro+Cercles"
                If Fform1.CheckBox41.Checked = True Then
                    Call C1h_ChoroDiscontinuitesPostTracer()
                End If
        End Select

        ' For Choro+Cercles the trailer and Close are skipped, so the circle writer can continue
        ' in the same open file. Every other type gets a trailer and a closed stream here.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else

                Call TexteAIEcrireTrailer()
                FileStreamAI.Close()

        End Select

    End Sub

End Module
