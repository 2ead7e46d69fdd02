' Exports the current map as Adobe Illustrator PostScript, written layer by layer through the
' shared FileStreamAI. EnregistrerCarteAI chooses a tracer from TypeCarteEnCours; the tracer fills
' the file name ByRef, and an empty name stops the save before any command record or macro is
' written. C1a_ChoroRapportTracerAI opens the stream, writes the prologue and the choropleth
' layer, then adds the frame layers (CarteHabillageAI), legend, histogram and optional extras. It
' writes the trailer and closes the stream except for "Choro+Cercles", where EnregistrerCarteAI
' then calls C3a_CerclesTracerAI with the same file name.
Imports System.Drawing
Imports System.IO
Imports System.Threading

Partial Module ENREGISTRER_CARTES_AI

    ''' <summary>
    ''' Builds the macro path from the map path: same folder, same base name plus "MACRO.pmc", so
    ''' "D:\cartes\pop.ai" gives "D:\cartes\popMACRO.pmc", which EnregistrerCMD then writes. An
    ''' empty map name writes nothing.
    ''' </summary>
    Public Sub EnregistrerMacroAuto(FichierCarteEnregistree As String)
        Dim NomDossier, NomFic5 As String
        If FichierCarteEnregistree = "" Then Exit Sub
        NomDossier = System.IO.Path.GetDirectoryName(FichierCarteEnregistree)
        NomFic5 = Path.GetFileNameWithoutExtension(FichierCarteEnregistree)
        NomFic5 = NomDossier & "\" & NomFic5 & "MACRO.pmc"
        EnregistrerCMD(NomFic5)
    End Sub


    ''' <summary>
    ''' FichierCarteEnregistree starts empty and is filled ByRef by the tracers; it is also what
    ''' decides whether the title notice is shown at the end.
    ''' </summary>
    Sub EnregistrerCarteAI()
        Dim FichierCarteEnregistree As String = ""

        Select Case TypeCarteEnCours

            Case "Choro_VariableRapport"
                ' The tracer leaves the name empty when no file was chosen, so the command and
                ' macro are only written for a map that was actually saved.
                Call C1a_ChoroRapportTracerAI(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_CHORO_Rapport()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Choro_VariableNominale"
                Call C2a_ChoroNominaleTracerAI(NumVarSelectCouleur, FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_CHORO_Nominale()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Cercles"
                ' The circles are drawn again on screen first, so that the names asked for since
                ' the last drawing (CheckBox27/28/29/34) are placed (LocIdentifiant, TousLesNoms).
                C3a_CerclesLancer("Ecran", 3)
                Call C3a_CerclesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_CERCLES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)
                ' The names table goes beside the map only when CheckBox34 is checked.
                If Fform1.CheckBox34.Checked Then Call EnregistrerTabloNOMS(FichierCarteEnregistree)

            Case "Choro+Cercles"
                ' In the combined map the choropleth half is chosen by the variable's statistic
                ' type: "TypeRapport" goes to the ratio tracer, any other type to the nominal one.
                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    Call C1a_ChoroRapportTracerAI(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                Else
                    Call C2a_ChoroNominaleTracerAI(NumVarSelectCouleur, FichierCarteEnregistree)
                    If FichierCarteEnregistree = "" Then Exit Sub
                End If
                ' The circles tracer receives the name already filled by the choropleth tracer.
                Call C3a_CerclesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_CHORO_CERCLES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "CerclesColores"
                Call C5a_CerclesColoresTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_CERCLES_COLORES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Nuages"
                Call C6a_NuagesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_NUAGES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "NuagesColores"
                Call C7a_NuagesColoresTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_NUAGES_COLORES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Lignes"
                Call C15a_LignesColoreesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_LIGNES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "LignesColorees"
                Call C15a_LignesColoreesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree = "" Then Exit Sub
                Call EcrireCMD_LIGNES_COLOREES()
                Call EnregistrerMacroAuto(FichierCarteEnregistree)

            Case "Lissages"
                ' Smoothing, "Huff" (same tracer) and "3D" maps save only the map file; no command
                ' record or macro is written for them.
                Call C8a_LissagesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree <> "" Then
                Else
                    Exit Sub
                End If

            Case "Huff"
                Call C8a_LissagesTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree <> "" Then
                Else
                    Exit Sub
                End If

            Case "3D"
                Call C10a_Lissages3DTracerAI(FichierCarteEnregistree)
                If FichierCarteEnregistree <> "" Then
                Else
                    Exit Sub
                End If

            Case "CerclesMultiples"
                ' This tracer takes no file-name argument, so FichierCarteEnregistree is still
                ' empty and the Sub returns here, before the title notice.
                Call C20a_CerclesMultiplesTracerAI()
                If FichierCarteEnregistree = "" Then Exit Sub

            ' The band map is drawn into a temporary EMF that Metafile2AIorSVG converts; it asks
            ' for the file name itself.
            Case "Bandes"
                ' No name is set in this branch, so the title notice below is skipped.
                DistribuerCartes("AI", 3)

        End Select

        ' Lets pending window messages run after the long drawing work.
        System.Windows.Forms.Application.DoEvents()

        ' The title shows resource T0305 for one second and is then reset; each DoEvents makes the
        ' change paint, and Sleep blocks the UI thread for that second.
        If FichierCarteEnregistree <> "" Then
            Fform1.Text = RechercheResource("T0305")
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(1000)
            Fform1.Text = "Rennodex"
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Writes one AI layer per control of Panel4, each drawn from the FondAI layer of the same
    ''' name, with outline colour, line width and a path operator ("S" stroke, "s" close and stroke,
    ''' "f" fill, "b" close, fill and stroke). Unchecked layers are skipped, except that on circle
    ''' and line maps the surface layer CalqueCarteSurface is still written when CheckBox3 is
    ''' checked.
    ''' </summary>
    Private Sub CarteHabillageAI()
        Dim NumCalque As Integer
        Dim NumCalqueTrace As Integer
        Dim StyleSurface As String = ""

        Dim CouleurContours As String
        Dim t1, t2 As String
        Dim LigneTrait As String = ""
        Dim NumCalqueHabillage As Long = 0
        Select Case TypeCarteEnCours
            Case "Cercles", "CerclesColores", "CerclesMultiples"
                ' With no surface layer CheckBox3 is unchecked here, which also changes its state
                ' on the form and so the later width and style choices.
                If CalqueCarteSurface > 0 Then
                    With Fform1.CheckBox3
                        If .Checked = True Then
                            NumCalqueHabillage = CalqueCarteSurface
                        End If
                    End With
                Else
                    Fform1.CheckBox3.Checked = False
                End If
        End Select

        ' Tracé des surfaces habillage des pourtours
        LigneTrait = "" 'Tracé normal
        ' NumCalque is the 1-based position in Panel4 and is compared later with NumCalquePolyMax.
        For Each A In Fform1.Panel4.Controls
            NumCalque += 1
            Select Case TypeCarteEnCours
                Case "Cercles", "CerclesColores", "CerclesMultiples", "Lignes", "LignesColorees"
                    If NumCalqueHabillage > 0 Then
                        t1 = FondAI(NumCalqueHabillage).NomCalqueAI
                        t2 = A.text
                        ' The surface layer gets a grey outline if its box is unchecked and its
                        ' own colour otherwise, width 0.2, and jumps past the unchecked skip so it
                        ' is written anyway.
                        If t1 = t2 Then
                            If A.checkstate = CheckState.Unchecked Then
                                CouleurContours = CouleurContoursGdiToAI(Color.Gray)
                            Else
                                CouleurContours = CouleurContoursGdiToAI(A.backcolor)
                            End If
                            LigneTrait = "0.2 w"
                            GoTo 107
                        End If
                    End If
            End Select
            ' Other layers are outlined at 0.6 when CheckBox3 is checked, else 0.2.
            If Fform1.CheckBox3.Checked = True Then
                LigneTrait = "0.6 w"
            Else
                LigneTrait = "0.2 w"
            End If

            CouleurContours = CouleurContoursGdiToAI(A.backcolor)
            If A.checkstate = CheckState.Unchecked Then Continue For

107:
            StyleSurface = ""
            t1 = A.text
            ' Finds the FondAI index by name; when several layers share the name the last one
            ' wins.
            For i = 1 To NumCalquesAI
                If FondAI(i).NomCalqueAI = t1 Then NumCalqueTrace = i
            Next

            ' True when the first ".S" (case ignored) sits at the end: for "Communes.s", Len is 10
            ' and InStr gives 9, so the layer is a surface; "A.S.S" fails because InStr finds the
            ' first match at 2.
            If InStr(1, UCase(t1), ".S") = Len(t1) - 1 Then
                Select Case TypeCarteEnCours
                    Case "Cercles", "CerclesColores", "CerclesMultiples"
                        If NomCalqueHabillageCarteCercle = t1 Then
                            StyleSurface = "b"
                        Else
                            If NomCalqueHabillageCarteCercle = "" Then
                                ' Without a named frame layer, only the largest polygon layer is
                                ' filled ("b"), and only when CheckBox3 is off; every other
                                ' surface is closed and stroked.
                                If NumCalquePolyMax = NumCalque Then
                                    If Fform1.CheckBox3.Checked = True Then
                                    Else
                                        StyleSurface = "b"
                                    End If
                                Else
                                    StyleSurface = "s"
                                End If
                            Else
                                StyleSurface = "s"
                            End If
                        End If
                    Case "Lignes", "LignesColorees"

                        StyleSurface = "b"
                    Case Else
                        StyleSurface = "s"
                End Select
            Else
                StyleSurface = "S"
            End If

            ' When CheckBox3 is checked on the largest polygon layer, no style is assigned, so it
            ' falls back to "s" here.
            If StyleSurface = "" Then StyleSurface = "s"

            ' Layer header: begin marker, an Lb line with fixed options and colour, then the layer
            ' name; RecoderTexteAI is applied to the whole block.
            t2 = "%AI5_BeginLayer" & vbCrLf
            t2 = t2 & "1 1 1 1 0 0 -1 255 102 0 Lb"
            t2 = t2 & vbCrLf & "(" & t1 & ") Ln"
            t2 = RecoderTexteAI(t2)
            FileStreamAI.WriteLine(t2)

            FileStreamAI.WriteLine(CouleurContours)
            ' Non-surface layers are only stroked, and at width 1.0 whatever was chosen above.
            If StyleSurface = "S" Then LigneTrait = "1.0 w"
            FileStreamAI.WriteLine(LigneTrait)

            Select Case TypeCarteEnCours
                Case "Lissages"

                    ' For smoothing maps with RadioButton6 on and CheckBox39 off, the fill colour
                    ' is the first checked control of Panel11 (white if none), stored in the
                    ' shared CouleurHabillageFond, and the layer is filled; otherwise no fill
                    ' colour is written for smoothing maps.
                    If Fform1.RadioButton6.Checked = True Then
                        If Fform1.CheckBox39.Checked = False Then
                            Dim maCouleur = New SolidBrush(Color.White)
                            For Each Choix As Object In Fform1.Panel11.Controls
                                If Choix.checked = True Then
                                    maCouleur.Color = Choix.backcolor
                                    Exit For
                                End If
                            Next
                            CouleurHabillageFond = CouleurSurfacesGdiToAI(maCouleur.Color)
                            maCouleur.Dispose()
                            FileStreamAI.WriteLine(CouleurHabillageFond)
                            StyleSurface = "b"
                        End If
                    End If
                Case Else
                    ' Other map types reuse whatever CouleurHabillageFond already holds.
                    FileStreamAI.WriteLine(CouleurHabillageFond)
            End Select

            ' Each unit is one path: point 1 with "m", points 2 to NumCoordAI with "l", then the
            ' style operator and, unless VieuxPostscript is set, a note carrying the unit's
            ' identifier.
            For g = 1 To FondAI(NumCalqueTrace).NumUnitesCalqueAI
                With FondAI(NumCalqueTrace).DataCalque(g)
                    Dim NumCoordAI = .NumCoordAI

                    ' Coordinates are rounded to four decimals; Str always uses a dot and puts a
                    ' space before positive values, so 12.345678 becomes " 12.3457".
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(1).X, 4)) & " " & Str(Math.Round(.CoordAI(1).Y, 4)) & " m")
                    For i = 2 To NumCoordAI
                        t1 = Str(Math.Round(.CoordAI(i).X, 4)) & " " & Str(Math.Round(.CoordAI(i).Y, 4))
                        FileStreamAI.WriteLine(t1 & " l")
                    Next
                    FileStreamAI.WriteLine(StyleSurface)

                    If VieuxPostscript = False Then
                        t1 = "/AdobeNoteAttribute (" & .Iden & ") XT"
                        t1 = RecoderTexteAI(t1)
                        FileStreamAI.WriteLine(t1)
                    End If
                End With
            Next
            ' "LB" closes the layer before the end marker.
            t2 = "%AI5_EndLayer--"
            t2 = "LB" & vbCrLf & t2
            FileStreamAI.WriteLine(t2)

        Next
    End Sub

    ''' <summary>
    ''' Outside a macro the name comes from NommerFichierAI and is kept in FichierCarteMacro; during
    ''' a macro that stored name is reused without asking. The layer name and legend variable come
    ''' from NumVarSelectCouleur.
    ''' </summary>
    Public Sub C1a_ChoroRapportTracerAI(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)
        Dim m1 As String
        Dim m2 As Double, m3 As String
        Dim t2 As String
        Dim i1, i2, i3 As Long

        If YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierAI()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' The StreamWriter replaces any existing file, and every writer called below appends to
        ' this shared FileStreamAI.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        EcrirePrologueAI()

        m1 = NomVarStatSansType(NumVarSelectCouleur)

        'Titre et description en infos
        t2 = "%AI5_BeginLayer" & vbCrLf
        t2 = t2 & "1 1 1 1 0 0 2 79 255 79 Lb"
        t2 = t2 & vbCrLf & "(" & m1 & ") Ln"
        t2 = RecoderTexteAI(t2)
        FileStreamAI.WriteLine(t2)

        'Cartographie des polygones de chro
        For i1 = 1 To UBound(CarteChoro, 1)
            With CarteChoro(i1)
                i2 = .NumCoordAI
                ' CheckBox4 swaps the flat fill colour for a pattern chosen from the unit's class.
                If Fform1.CheckBox4.Checked = False Then
                    FileStreamAI.WriteLine(.CouleurChoroSurfacePost)
                Else
                    TrameAI(.ClasseStatCouleur)
                End If
                FileStreamAI.WriteLine(.CouleurChoroContourPost)
                t2 = "0.2 w"
                FileStreamAI.WriteLine(t2)

                FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(0).Y, 4)) & " m")
                For i3 = 1 To i2 - 1
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(i3).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(i3).Y, 4)) & " l")
                Next
                ' CheckBox3 adds the outline to the fill ("b"); otherwise only "f" is used,
                ' although the outline colour and width were written anyway.
                If Fform1.CheckBox3.Checked = True Then
                    FileStreamAI.WriteLine("b")
                Else
                    FileStreamAI.WriteLine("f")
                End If

                If VieuxPostscript = False Then
                    m2 = .ValeurStatChoro
                    m3 = ""
                    ' -1.0E+99 marks a missing value; the note then shows resource T0302 instead
                    ' of a number.
                    If m2 = -1.0E+99 Then
                        m3 = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " & RechercheResource("T0302") & ") XT"
                    Else
                        m3 = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " [" & m1 & "= " & Str(Math.Round(m2, 4)) & "]) XT"
                    End If
                    m3 = RecoderTexteAI(m3)
                    FileStreamAI.WriteLine(m3)
                End If

            End With
        Next

        t2 = "%AI5_EndLayer--"
        t2 = "LB" & vbCrLf & t2
        FileStreamAI.WriteLine(t2)

        ' Frame layers, legend and histogram are written after the choropleth layer, in this
        ' order.
        Call CarteHabillageAI()
        Call C1b_ChoroRapportLegendeAI()
        Call C1d_ChoroRapportHistogrammeAI()

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                If Fform1.CheckBox25.Checked Then
                    ' The graph is added only to a pure ratio map and only when CheckBox25 is
                    ' checked.
                    C13a_ChoroGrapheTracerAI()
                End If
        End Select

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro+Cercles"
                If Fform1.CheckBox41.Checked = True Then Call C1h_ChoroDiscontinuitesTracerAI()
        End Select

        ' For "Choro+Cercles" the stream stays open and the trailer unwritten while the circles
        ' are added.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"
            Case Else
                Call EcrireTrailerAI()
                FileStreamAI.Close()
        End Select

    End Sub

End Module
