' Writes the current map as an Adobe Illustrator PostScript file and saves a command macro beside
' it. EnregistrerCarteIllustration picks a writer from TypeCarteEnCours and passes it
' FichierCarteEnregistree; a writer that leaves the name empty stops the rest of the save.
' C1a_ChoroRapportPostTracer opens the shared FileStreamAI, writes the prologue and a layer of
' shaded polygons, then calls CarteHabillagePost for the background layers, followed by the legend
' and histogram writers. For "Choro+Cercles" it leaves the stream open and without a trailer, and
' the circle writer is called next. Layout choices come from checkboxes on Fform1 and geometry
' from FondAI.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic

Partial Module Postscript

    ''' <summary>
    ''' Builds the macro path from the saved map's folder and base name, e.g. "C:\cartes\pop.ai"
    ''' gives "C:\cartes\popMACRO.pmc"; an empty name writes nothing.
    ''' </summary>
    Public Sub EnregistrerMacroAuto(ByVal FichierCarteEnregistree As String)
        If FichierCarteEnregistree <> "" Then
            Dim répertoireCarte As String = System.IO.Path.GetDirectoryName(FichierCarteEnregistree)
            Dim nomFichierCarteMacro As String = System.IO.Path.GetFileNameWithoutExtension(FichierCarteEnregistree)
            nomFichierCarteMacro = répertoireCarte & "\" & nomFichierCarteMacro & "MACRO.pmc"
            EnregistrerCMD(nomFichierCarteMacro)
        End If
    End Sub

    Public Sub EnregistrerCarteIllustration()

        ' Starts empty; a writer fills it through its ByRef parameter, and if it is still empty
        ' afterwards no file was chosen, so the command and macro steps are skipped.
        Dim FichierCarteEnregistree As String = ""
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                C1a_ChoroRapportPostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_Rapport()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "Choro_VariableNominale"
                C2a_ChoroNominalePostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_Nominale()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "Cercles"
                C3a_CerclesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CERCLES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
                ' Only the plain circle map can also save the names table, and only when
                ' CheckBox34 is ticked.
                If Fform1.CheckBox34.Checked = True Then EnregistrerTabloNOMS(FichierCarteEnregistree)
            Case "Choro+Cercles"
                ' The shaded layer of a combined map comes from the ratio writer when the colour
                ' variable is of type "TypeRapport", otherwise from the nominal writer; the circle
                ' writer then runs on the same file name.
                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    C1a_ChoroRapportPostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                Else
                    C2a_ChoroNominalePostTracer(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                End If
                C3a_CerclesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CHORO_CERCLES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "CerclesColores"
                C5a_CerclesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_CERCLES_COLORES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "Nuages"
                C6a_NuagesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "NuagesColores"
                C7a_NuagesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_NUAGES_COLORES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "Lignes"
                C15a_LignesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            Case "LignesColorees"
                C15a_LignesColoresPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                EcrireCMD_LIGNES_COLOREES()
                EnregistrerMacroAuto(FichierCarteEnregistree)
            ' From here on the map types write only the illustration file; no command record or
            ' macro is saved for them. Lissages and Huff share one writer.
            Case "Lissages"
                C8a_LissagesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
            Case "Huff"
                C8a_LissagesPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
            Case "3D"
                C10a_Lissages3DPostTracer(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
            Case "Liens"
                C11a_LiensTracerPost(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
            Case "LiensColores"
                C12a_LiensColoresTracerPost(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
            Case "CerclesMultiples"
                C20a_CerclesMultiplesPostTracer()
                If FichierCarteEnregistree = "" Then Exit Sub
            Case Else
        End Select

        ' Shows the copy notice in the title bar for one Temporiser period, then puts back
        ' "Rennodex".
        If FichierCarteEnregistree <> "" Then
            Fform1.Text = RechercheResource("R242")
            Temporiser(1)
            Fform1.Text = "Rennodex"
        End If

    End Sub

    ''' <summary>
    ''' Writes one PostScript layer per control in Fform1.Panel4, taking the geometry from the
    ''' FondAI entry with the same name and choosing the contour colour, line width and paint
    ''' operator for each layer.
    ''' </summary>
    Private Sub CarteHabillagePost()

        Dim NumCalque, NumCalqueFond As Integer
        Dim MotifAI As String
        Dim NomCalque As String
        Dim CouleurContoursAI As String
        Dim CalqueAI As Long
        Dim N As Long = 0

        ' On circle maps N holds the surface layer index only when a surface layer exists and
        ' CheckBox3 is ticked; without a surface layer CheckBox3 is cleared here, which also
        ' changes the widths and the "b" rule used below.
        Select Case TypeCarteEnCours
            Case "Cercles", "CerclesColores", "CerclesMultiples"
                If CalqueCarteSurface > 0 Then
                    If Fform1.CheckBox3.Checked = True Then
                        N = CalqueCarteSurface
                    End If
                Else
                    Fform1.CheckBox3.Checked = False
                End If
        End Select

        MotifAI = ""
        ' NumCalque is the 1-based position of the control in Panel4, compared later with
        ' NumCalquePolyMax.
        For Each CTL As Object In Fform1.Panel4.Controls
            NumCalque += 1
            Dim CalqueSurfaceTrouve As Boolean = False
            Select Case TypeCarteEnCours
                Case "Cercles", "CerclesColores", "Lignes", "LignesColorees", "CerclesMultiples"
                    If N > 0 Then
                        Dim NomCalqueAI As String = FondAI(N).NomCalqueAI
                        Dim NomCalqueFS As String = CTL.text
                        ' The surface layer is written even when unchecked, then in gray with a
                        ' 0.2 width, so circles keep their base map.
                        If NomCalqueAI = NomCalqueFS Then
                            If CTL.checkstate = CheckState.Unchecked Then 'N'apparait pas
                                CouleurContoursAI = CouleurGdiToPostscriptContours(Color.Gray)
                            Else
                                CouleurContoursAI = CouleurGdiToPostscriptContours(CTL.backcolor)
                            End If
                            MotifAI = "0.2 w"
                            CalqueSurfaceTrouve = True
                        End If
                    End If

            End Select
            ' Other layers get width 0.6 when CheckBox3 is ticked, 0.2 otherwise, and are skipped
            ' entirely when unchecked.
            If CalqueSurfaceTrouve = False Then
                If Fform1.CheckBox3.Checked = True Then
                    MotifAI = "0.6 w"
                Else
                    MotifAI = "0.2 w"
                End If
                CouleurContoursAI = CouleurGdiToPostscriptContours(CTL.backcolor)
                If CTL.checkstate = CheckState.Unchecked Then Continue For
            End If

            NomCalque = CTL.text
            ' Looks up the FondAI index by layer name; if several match, the last one wins.
            For CalqueAI = 1 To NumCalquesAI
                If FondAI(CalqueAI).NomCalqueAI = NomCalque Then
                    NumCalqueFond = CalqueAI
                End If
            Next
            Dim HabAI As String = ""
            ' True when the first ".S" in the upper-cased name starts at the second-to-last
            ' character, e.g. "COMMUNES.S" (length 10) gives 9 = 10 - 1. Such layers are closed
            ' paths; any other name gets "S", which strokes without closing.
            If InStr(1, UCase(NomCalque), ".S") = Len(NomCalque) - 1 Then
                Select Case TypeCarteEnCours
                    Case "Cercles", "CerclesColores", "Liens", "LiensColores", "CerclesMultiples"
                        ' On circle and link maps the named habillage layer is filled ("b" closes,
                        ' fills and strokes). With none named, the layer at NumCalquePolyMax is
                        ' filled only when CheckBox3 is off; otherwise HabAI stays empty and
                        ' becomes "s" below, a closed outline without fill.
                        If NomCalqueHabillageCarteCercle = NomCalque Then
                            HabAI = "b"
                        Else
                            If NomCalqueHabillageCarteCercle = "" Then
                                If NumCalquePolyMax = NumCalque Then
                                    If Fform1.CheckBox3.Checked = False Then
                                        HabAI = "b"
                                    End If
                                Else
                                    HabAI = "s"
                                End If
                            Else
                                HabAI = "s"
                            End If
                        End If
                    Case "Lignes", "LignesColorees"
                        HabAI = "b"
                    Case Else
                        HabAI = "s"
                End Select
            Else
                HabAI = "S"
            End If
            If HabAI = "" Then HabAI = "s"
            Dim NomCalquePostscript As String = "%AI5_BeginLayer" & vbCrLf & _
                "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & _
                "(" + NomCalque + ") Ln"
            NomCalquePostscript = TexteAIRecoder(NomCalquePostscript)
            FileStreamAI.WriteLine(NomCalquePostscript)

            FileStreamAI.WriteLine(CouleurContoursAI)
            ' Open line layers always get width 1.0, overriding the width chosen above.
            If HabAI = "S" Then MotifAI = "1.0 w" 'Cas des lignes de flux
            FileStreamAI.WriteLine(MotifAI)

            ' The background fill colour is written for every layer but is only painted where the
            ' operator is "b".
            FileStreamAI.WriteLine(CouleurHabillageFond)

            'CARTES CHORO TRACE
            For NumUnites As Long = 1 To FondAI(NumCalqueFond).NumUnitesCalqueAI

                ' Each unit is traced as moveto "m" on point 1 and lineto "l" on the following
                ' points; Str always writes a period as decimal separator, so the output does not
                ' depend on the system locale.
                With FondAI(NumCalqueFond).DataCalque(NumUnites)
                    Dim NumCoordAI As Long = .NumCoordAI

                    'trace polygone
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(1).X, 4)) & " " & Str(Math.Round(.CoordAI(1).Y, 4)) & " m")
                    For NumPoints As Long = 2 To NumCoordAI
                        FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(NumPoints).X, 4)) & " " & Str(Math.Round(.CoordAI(NumPoints).Y, 4)) & " l")
                    Next
                    FileStreamAI.WriteLine(HabAI)
                    ' The unit identifier is attached as a note attribute unless the old
                    ' PostScript format is selected.
                    If VieuxPostscript = False Then
                        Dim AtributeNoteAI As String = "/AdobeNoteAttribute (" + .Iden + ") XT"
                        AtributeNoteAI = TexteAIRecoder(AtributeNoteAI)
                        FileStreamAI.WriteLine(AtributeNoteAI)
                    End If


                End With
            Next

            ' "LB" closes the layer opened with "Lb" above.
            Dim FinCalquePostscript As String = "%AI5_EndLayer--"
            FinCalquePostscript = "LB" & vbCrLf & FinCalquePostscript
            FileStreamAI.WriteLine(FinCalquePostscript)
        Next

    End Sub

    Public Sub C1a_ChoroRapportPostTracer(ByVal NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)

        ' During a macro run the stored file name is reused without asking; otherwise the chosen
        ' name is remembered in FichierCarteMacro for later macro runs.
        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' Creates or overwrites the file; the stream stays in FileStreamAI for the habillage,
        ' legend and histogram writers called below.
        FileStreamAI = New System.IO.StreamWriter(FichierCarteEnregistree)
        TexteAIEcrirePrologue()

        ' The layer name comes from the colour variable NumVarSelectCouleur.
        Dim NomVarSelect As String = NomVarStatSansType(NumVarSelectCouleur)

        Dim NomCalqueAI As String = "%AI5_BeginLayer" & vbCrLf & _
        "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & _
        "(" + NomVarSelect + ") Ln"
        NomCalqueAI = TexteAIRecoder(NomCalqueAI)
        FileStreamAI.WriteLine(NomCalqueAI)

        Dim NumPolygones As Long
        ' CarteChoro is read from index 1, but each polygon's points are 0-based, from
        ' CoordChoroAI(0) to NumCoordAI - 1, unlike the 1-based FondAI points.
        For NumPolygones = 1 To UBound(CarteChoro)
            With CarteChoro(NumPolygones)
                Dim NumPointsAI As Long = .NumCoordAI
                'couleur de surface
                If Fform1.CheckBox4.Checked = False Then
                    FileStreamAI.WriteLine(.CouleurChoroSurfacePost)
                Else
                    Trame(CInt(.ClasseStatCouleur))
                End If
                'couleur de contour
                FileStreamAI.WriteLine(.CouleurChoroContourPost)
                'Modif Juillet 2009
                Dim MotifLigneAI As String
                MotifLigneAI = "0.2 w"
                FileStreamAI.WriteLine(MotifLigneAI)

                'trace
                With CarteChoro(NumPolygones)
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(0).Y, 4)) & " m")
                    Dim X2 As Long
                    For X2 = 1 To (NumPointsAI - 1)
                        FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(X2).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(X2).Y, 4)) & " l")
                    Next
                End With

                ' "b" fills and strokes; "f" only fills, so the contour colour and width written
                ' above show only when CheckBox3 is ticked.
                If Fform1.CheckBox3.Checked = True Then
                    FileStreamAI.WriteLine("b")
                Else
                    FileStreamAI.WriteLine("f")
                End If

                If VieuxPostscript = False Then
                    Dim ValeurStat As Double = CarteChoro(NumPolygones).ValeurStatChoro
                    Dim ValeurIdeC1 As String = ""
                    ' -1.0E+99 marks a missing value; the note then carries the resource text R239
                    ' instead of a number, e.g. "[Pop= 12.5]" becomes that text.
                    If ValeurStat = -1.0E+99 Then
                        ValeurIdeC1 = "/AdobeNoteAttribute (" & CarteChoro(NumPolygones).IdenChoro & " " & CarteChoro(NumPolygones).NomChoro & " " & RechercheResource("R239") & ") XT"  'ND
                    Else
                        ValeurIdeC1 = "/AdobeNoteAttribute (" & CarteChoro(NumPolygones).IdenChoro & " " & CarteChoro(NumPolygones).NomChoro & " [" & NomVarSelect & "= " & Str(Math.Round(ValeurStat, 4)) & "]) XT"
                    End If
                    ValeurIdeC1 = TexteAIRecoder(ValeurIdeC1)
                    FileStreamAI.WriteLine(ValeurIdeC1)
                End If

            End With
        Next

        Dim FinCalqueAI As String = "%AI5_EndLayer--"
        FinCalqueAI = "LB" & vbCrLf & FinCalqueAI
        FileStreamAI.WriteLine(FinCalqueAI)

        'TRACE DES FONDS DE CARTES
        CarteHabillagePost()

        'TRACE LEGENDE

        C1b_ChoroRapportPostLegende()

        'TRACE DES HISTOGRAMMES
        C1d_ChoroRapportPostHistogramme()

        FinCalqueAI = "%AI5_EndLayer--"
        FinCalqueAI = "LB" & vbCrLf & FinCalqueAI
        FileStreamAI.WriteLine(FinCalqueAI)

        ' The skeleton overlay is added only on a pure ratio map with CheckBox25 ticked, not on
        ' "Choro+Cercles".
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                If Fform1.CheckBox25.Checked = True Then
                    C13a_ChoroSqueletteTracerPost()
                End If
        End Select

        ' The combined map keeps the file open without a trailer; every other type finishes and
        ' closes the file here.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else
                TexteAIEcrireTrailer()
                FileStreamAI.Close()
        End Select

    End Sub

End Module
