' Exports the four map panels, PictureBox19 to PictureBox22, together in one of three modes chosen
' by TypeMultiple. It first saves the macro of the selected panel and asks for a target folder.
' The EMF mode copies four metafiles from the Documents\Rennodex alias folder and hands a combined
' file name to EnregistrerMetafileMultiple. The AI and SVG modes rewrite each panel's macro text
' so that its output entry names a numbered file in that folder, and then replay it through
' ExecuterMacro, sharing TexteMacro, FichierMacro, YaMacroEnCours and DerniereFenetreMultiple with
' the rest of the module. In SVG mode the panel files produced this way are then merged into one
' drawing, each in its own group, scaled and shifted into a two-by-two grid, with labels and ids
' renumbered.
Imports System.IO
Imports System.IO.File
Imports System.Runtime.InteropServices

Partial Module ENREGISTRER_CARTES_AI
    ''' <summary>
    ''' TypeMultiple is compared with "EMF", "AI" and "ENREGISTRER_CARTES_SVG" exactly, so any other
    ''' spelling falls through every mode-specific branch.
    ''' </summary>
    Public Sub EnregistrerCarteMultiple(TypeMultiple As String)

        Dim NumeroMacro As String = ""
        Dim ScaleSVGTexte As String = ""
        Dim NumFichierSVGSource As String = ""
        Dim TransformationSVG As String = ""
        Dim ParScale As Double
        Dim EntreeMC As String
        Dim PosMC As Int64
        Dim FichierSVGSource As String
        Dim readerAction As Object = Nothing
        Dim fi As Object = Nothing
        Dim ScaleSVG As Double = 0
        Dim CompteurLabels As Int64 = 0
        Dim NumeroObjetsOuvert As Boolean = False
        Dim CorpsAtteint As Boolean = False
        Dim CopierEnTete As Boolean = True


        ' The panel with a Fixed3D border (TransfererGraphicsVersPictureBox marks the one drawn
        ' last, whose map TexteMacro holds) is the selected one, and its macro is saved first.
        ' If none has it, DerniereFenetreMultiple keeps its previous value.
        If Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D Then
            AffichageMultipleEnregistrerCMD("Macro19")
            DerniereFenetreMultiple = 19
        ElseIf Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D Then
            AffichageMultipleEnregistrerCMD("Macro20")
            DerniereFenetreMultiple = 20
        ElseIf Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D Then
            AffichageMultipleEnregistrerCMD("Macro21")
            DerniereFenetreMultiple = 21
        ElseIf Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D Then
            AffichageMultipleEnregistrerCMD("Macro22")
            DerniereFenetreMultiple = 22
        End If
        VerifierCoherenceMacroCarte()

        ' The selected panel's macro has already been saved by this point, so cancelling the
        ' folder choice (an empty result) still keeps that save.
        Dim DossierMultiple As String = SelectionDossierMultiple()
        If DossierMultiple = "" Then Exit Sub

        Dim DocumentsFolder As String

        If TypeMultiple = "EMF" Then
            DocumentsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            For I As Int64 = 1 To 4
                ' Source and target share the index I, so CarteMetafile2.emf becomes the file
                ' named with the T0101 text followed by " n°2.emf".
                Dim ligne As String = "" + DocumentsFolder + "\Rennodex alias\CarteMetafile" + I.ToString + ".emf"
                Dim NouveauFichier As String = DossierMultiple + "\" + RechercheResource("T0101") + " n°" + I.ToString + ".emf"
                ' The copy overwrites an existing target. Any copy error is swallowed and the loop
                ' goes on to the next index.
                Try
                    Copy(ligne, NouveauFichier, True)
                Catch
                End Try
                Fform1.Text = RechercheResource("T0134")
                Application.DoEvents()
                ' Each copy is followed by a two-second pause with the T0134 text in the title
                ' bar, so the four copies take about eight seconds.
                Threading.Thread.Sleep(2000)
            Next I
            Dim NomFichier As String = DossierMultiple + "\" + RechercheResource("T0285") + ".emf"
            EnregistrerMetafileMultiple(NomFichier)
            EnregistrerMacroMultiple(DossierMultiple)

            Fform1.Text = "Rennodex"
            Application.DoEvents()
            Exit Sub
        End If

        DocumentsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Dim CompteurObjets As Int64 = 0
        For I As Int64 = 1 To 4

            Select Case I
                Case 1
                    NumeroMacro = "Macro19"
                    ' A panel without an image is skipped entirely. Its macro is not replayed,
                    ' CompteurObjets is not incremented and DerniereFenetreMultiple is not updated
                    ' for it.
                    If Fform1.PictureBox19.Image Is Nothing Then Continue For
                Case 2
                    NumeroMacro = "Macro20"
                    If Fform1.PictureBox20.Image Is Nothing Then Continue For
                Case 3
                    NumeroMacro = "Macro21"
                    If Fform1.PictureBox21.Image Is Nothing Then Continue For
                Case 4
                    NumeroMacro = "Macro22"
                    If Fform1.PictureBox22.Image Is Nothing Then Continue For
            End Select


            Try

                FichierMacro = DocumentsFolder + "\Rennodex alias\" + NumeroMacro + ".txt"
                ' The panel macro is read with the system default encoding. The rewritten copy
                ' below is written as UTF-16 (Encoding.Unicode).
                FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
                TexteMacro = FileStreamMacro.ReadToEnd
                FileStreamMacro.Dispose()

                Select Case NumeroMacro
                    Case "Macro19"
                        Fform1.PictureBox19.Hide()
                        Application.DoEvents()
                        Fform1.PictureBox19.Show()
                        Application.DoEvents()
                    Case "Macro20"
                        Fform1.PictureBox20.Hide()
                        Application.DoEvents()
                        Fform1.PictureBox20.Show()
                        Application.DoEvents()
                    Case "Macro21"
                        Fform1.PictureBox21.Hide()
                        Application.DoEvents()
                        Fform1.PictureBox21.Show()
                        Application.DoEvents()
                    Case "Macro22"
                        Fform1.PictureBox22.Hide()
                        Application.DoEvents()
                        Fform1.PictureBox22.Show()
                        Application.DoEvents()
                End Select

                EntreeMC = RechercheResource("T0641")
                ' The macro is cut just before its T0641 entry. If the entry starts at character
                ' 120, InStr gives 120, PosMC is 119, and Mid keeps characters 1 to 119. If the
                ' entry is missing, PosMC is -1 and Mid throws, which sends this panel to the
                ' Catch block.
                PosMC = InStr(1, TexteMacro, EntreeMC) - 1
                TexteMacro = Mid(TexteMacro, 1, PosMC)

                ' Everything after the T0641 entry is dropped, and the entry is appended again
                ' with this panel's target path. For I = 2 in AI mode, it names the T0101 text
                ' followed by " n°2.ai" in the chosen folder. For another TypeMultiple, no entry
                ' is added.
                Select Case TypeMultiple
                    Case "AI"
                        TexteMacro = TexteMacro + EntreeMC + DossierMultiple + "\" + RechercheResource("T0101") + " n°" + I.ToString + ".ai" + vbNewLine
                    Case "ENREGISTRER_CARTES_SVG"
                        TexteMacro = TexteMacro + EntreeMC + DossierMultiple + "\" + RechercheResource("T0101") + " n°" + I.ToString + ".svg" + vbNewLine
                End Select

                ' The same MacroCopy.txt is overwritten for each panel, so it only ever holds the
                ' macro being replayed.
                Dim sw As New System.IO.StreamWriter(DocumentsFolder + "\Rennodex alias\MacroCopy.txt", False, System.Text.Encoding.Unicode)
                sw.Write(TexteMacro)
                sw.Dispose()

                ' From here on, FichierMacro names the rewritten copy rather than the panel's own
                ' macro file.
                FichierMacro = DocumentsFolder + "\Rennodex alias\MacroCopy.txt"
                Select Case I
                    Case 1
                        ' YaMacroEnCours stays True only while ExecuterMacro runs. The Catch block
                        ' resets it when the replay throws.
                        YaMacroEnCours = True
                        Fform1.PictureBox20.BorderStyle = BorderStyle.None
                        Fform1.PictureBox21.BorderStyle = BorderStyle.None
                        Fform1.PictureBox22.BorderStyle = BorderStyle.None
                        Fform1.PictureBox19.BorderStyle = BorderStyle.FixedSingle
                        ' RadioButton44 to RadioButton47 are checked in step with panels 19 to 22.
                        ' The replayed panel gets a FixedSingle border and the other three get
                        ' none.
                        Fform1.RadioButton44.Checked = True
                        Fform1.PictureBox19.Hide()
                        Fform1.Text = RechercheResource("T0133")
                        Threading.Thread.Sleep(1000)
                        ExecuterMacro()
                        ' CompteurObjets counts only panels whose replay returned without an
                        ' exception.
                        CompteurObjets += 1
                        Fform1.PictureBox19.Show()
                        YaMacroEnCours = False
                    Case 2
                        YaMacroEnCours = True
                        Fform1.PictureBox21.BorderStyle = BorderStyle.None
                        Fform1.PictureBox22.BorderStyle = BorderStyle.None
                        Fform1.PictureBox19.BorderStyle = BorderStyle.None
                        Fform1.PictureBox20.BorderStyle = BorderStyle.FixedSingle
                        Fform1.RadioButton45.Checked = True
                        Fform1.Text = RechercheResource("T0133")
                        Threading.Thread.Sleep(1000)
                        Fform1.PictureBox20.Hide()
                        ExecuterMacro()
                        CompteurObjets += 1
                        Fform1.PictureBox20.Show()
                        YaMacroEnCours = False
                    Case 3
                        YaMacroEnCours = True
                        Fform1.PictureBox22.BorderStyle = BorderStyle.None
                        Fform1.PictureBox19.BorderStyle = BorderStyle.None
                        Fform1.PictureBox20.BorderStyle = BorderStyle.None
                        Fform1.PictureBox21.BorderStyle = BorderStyle.FixedSingle
                        Fform1.RadioButton46.Checked = True
                        Fform1.Text = RechercheResource("T0133")
                        Threading.Thread.Sleep(1000)
                        Fform1.PictureBox21.Hide()
                        ExecuterMacro()
                        CompteurObjets += 1
                        Fform1.PictureBox21.Show()
                        YaMacroEnCours = False
                    Case 4
                        YaMacroEnCours = True
                        Fform1.PictureBox19.BorderStyle = BorderStyle.None
                        Fform1.PictureBox20.BorderStyle = BorderStyle.None
                        Fform1.PictureBox21.BorderStyle = BorderStyle.None
                        Fform1.PictureBox22.BorderStyle = BorderStyle.FixedSingle
                        Fform1.RadioButton47.Checked = True
                        Fform1.Text = RechercheResource("T0133")
                        Threading.Thread.Sleep(1000)
                        Fform1.PictureBox22.Hide()
                        ExecuterMacro()
                        CompteurObjets += 1
                        Fform1.PictureBox22.Show()
                        YaMacroEnCours = False
                End Select
                ' TexteMacro now holds the map of the frame replayed last, the one whose macro
                ' EnregistrerMacroMultiple (EcrireMacroMultiple) writes again.
                DerniereFenetreMultiple = 18 + I

            Catch ex As Exception
                ' A failure on one panel shows the exception message and makes the panel visible
                ' again. The loop then continues with the next panel.
                YaMacroEnCours = False
                Select Case I
                    Case 1
                        Fform1.PictureBox19.Show()
                    Case 2
                        Fform1.PictureBox20.Show()
                    Case 3
                        Fform1.PictureBox21.Show()
                    Case 4
                        Fform1.PictureBox22.Show()
                End Select
                MsgBox(ex.Message, vbExclamation, "Rennodex")
            End Try
            Application.DoEvents()

        Next

        ' In AI mode the T0305 text is shown in the title bar for one second before the title is
        ' restored.
        If TypeMultiple = "AI" Then
            Fform1.Text = RechercheResource("T0305")
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            Fform1.Text = "Rennodex"
            Application.DoEvents()
        End If

        ' The macros are saved in both the AI and the SVG mode, after all four panels have been
        ' tried.
        EnregistrerMacroMultiple(DossierMultiple)

        If TypeMultiple = "AI" Then
            ' The message reports CompteurObjets, the number of panels replayed, not the number of
            ' files found on disk.
            EntreeMC = RechercheResource("T1093") + " " + CompteurObjets.ToString + " " + RechercheResource("T1094")
            MsgBox(EntreeMC, vbInformation, "Rennodex")
            Exit Sub
        End If

        Select Case TypeMultiple
            Case "ENREGISTRER_CARTES_SVG"
                ' Math.Abs makes the extent independent of which bound is larger.
                Dim LargeurSVG As Double = Math.Abs(XmaxTousCalques - XminTousCalques)
                Dim HauteurSVG As Double = Math.Abs(YmaxTousCalques - YminTousCalques)
                If LargeurSVG > 0 Then
                    ' If HauteurSVG is 0 while the width is positive, the Double division
                    ' gives +Infinity instead of throwing, so the 0.5 factor applies.
                    If LargeurSVG / HauteurSVG < 0.5 Then
                        ' A narrow extent uses the 0.45 factor. For 300 x 1000, the ratio is 0.3
                        ' and ScaleSVG is 450 / 300 * 0.45 = 0.675. An exact ratio of 0.5 takes
                        ' the 0.5 factor.
                        ScaleSVG = 450 / LargeurSVG * 0.45
                    Else
                        ScaleSVG = 450 / LargeurSVG * 0.5
                    End If
                    Dim ParScaleSVG As Double = Math.Round(ScaleSVG, 3)
                    ' Double.ToString follows the current culture, which may use a comma. SVG
                    ' needs a dot, so 0.25 written as "0,25" becomes "0.25".
                    ScaleSVGTexte = Strings.Replace(ParScaleSVG.ToString, ",", ".")
                    ' LargeurSVG * ParScale is always 450, so the placement offsets below are
                    ' constants. For a 900 x 600 extent, the ratio is 1.5, ScaleSVG is 450 / 900 *
                    ' 0.5 = 0.25 and ParScale is 0.5. Panel 2 then moves to x = 450 + 170 = 620
                    ' and panel 3 to y = 450 - 140 = 310.
                    ParScale = 450 / LargeurSVG
                Else
                    ' A zero-width extent across all layers shows a message and stops the
                    ' export. Nothing is merged.
                    MsgBox("Erreur de calcul de ScaleSVG# dans 'EnregistrerCarteMultiple'", vbExclamation, "Rennodex")
                    Exit Sub
                End If
                Dim NomFichier As String = DossierMultiple + "\" + RechercheResource("T0285") + ".svg"
                ' The output file is created before the folder is listed, so it appears in
                ' GetFiles. The name test below excludes it.
                Dim writer As Object = New System.IO.StreamWriter(NomFichier)
                Dim di As Object = New IO.DirectoryInfo(DossierMultiple)
                ' lecture des fichiers contenus dans le répertoire.
                Dim aryFi As Object = di.GetFiles()
                ' Only the four panel .svg files are merged. The order is whatever GetFiles
                ' returns.
                For Each fi In aryFi
                    ' The extension test ignores case. The file must also be one of the four panel
                    ' names that the macros were pointed at.
                    If UCase$(Path.GetExtension(fi.name)) = ".SVG" And fi.name <> Path.GetFileName(NomFichier) And EstPanneauSvg(fi.name) Then
                        ' CorpsAtteint is reset for each file, so every file passes through its
                        ' own header phase.
                        CorpsAtteint = False
                        FichierSVGSource = DossierMultiple + "\" + fi.name.ToString
                        ' The panel number comes from the "n°k" text in the path. When several
                        ' numbers match, the last test wins.
                        If InStr(1, FichierSVGSource, "n°1") > 0 Then
                            NumFichierSVGSource = "n°1"
                        End If
                        If InStr(1, FichierSVGSource, "n°2") > 0 Then
                            NumFichierSVGSource = "n°2"
                        End If
                        If InStr(1, FichierSVGSource, "n°3") > 0 Then
                            NumFichierSVGSource = "n°3"
                        End If
                        If InStr(1, FichierSVGSource, "n°4") > 0 Then
                            NumFichierSVGSource = "n°4"
                        End If
                        ' Each panel file is read as UTF-8. The merged file uses the StreamWriter
                        ' default encoding.
                        readerAction = New System.IO.StreamReader(FichierSVGSource, System.Text.Encoding.UTF8)
                        ' Wider-than-tall extents use gaps of +170 and -140, which with ParScale
                        ' giving 450 places panels at x = 620 and y = 310. A square extent goes to
                        ' the Else branch.
                        If LargeurSVG > HauteurSVG Then
                            Select Case NumFichierSVGSource
                                Case "n°1"
                                    TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-20 -120)" + Chr(34) + vbNewLine
                                Case "n°2"
                                    ' Math.Round absorbs floating-point error in 450 / LargeurSVG
                                    ' * LargeurSVG, so the text is a whole number with no decimal
                                    ' separator.
                                    TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale + 170, 0).ToString + " -120)" + Chr(34) + vbNewLine
                                Case "n°3"
                                    TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-20 " + Math.Round(LargeurSVG * ParScale - 140, 0).ToString + ")" + Chr(34) + vbNewLine
                                Case "n°4"
                                    TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale + 170, 0).ToString + " " + Math.Round(LargeurSVG * ParScale - 140, 0).ToString + ")" + Chr(34) + vbNewLine
                            End Select
                        Else
                            ' For a ratio above 0.5 that is not wider than tall, the second column
                            ' sits at 450 + 130 = 580 and the second row at 450 - 20 = 430.
                            If LargeurSVG / HauteurSVG > 0.5 Then
                                Select Case NumFichierSVGSource
                                    Case "n°1"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-20 -120)" + Chr(34) + vbNewLine
                                    Case "n°2"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale + 130, 0).ToString + " -120)" + Chr(34) + vbNewLine
                                    Case "n°3"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-20 " + Math.Round(LargeurSVG * ParScale - 20, 0).ToString + ")" + Chr(34) + vbNewLine
                                    Case "n°4"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale + 130, 0).ToString + " " + Math.Round(LargeurSVG * ParScale - 20, 0).ToString + ")" + Chr(34) + vbNewLine
                                End Select
                            Else
                                ' A ratio of 0.5 or less shifts the first column to -120, the
                                ' second column to 450 - 80 = 370 and the second row to 430. An
                                ' exact ratio of 0.5 lands here, even though its scale used the
                                ' 0.5 factor.
                                Select Case NumFichierSVGSource
                                    Case "n°1"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-120 -120)" + Chr(34) + vbNewLine
                                    Case "n°2"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale - 80, 0).ToString + " -120)" + Chr(34) + vbNewLine
                                    Case "n°3"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(-120 " + Math.Round(LargeurSVG * ParScale - 20, 0).ToString + ")" + Chr(34) + vbNewLine
                                    Case "n°4"
                                        TransformationSVG = "transform= " + Chr(34) + "scale(" + ScaleSVGTexte + ") translate(" + Math.Round(LargeurSVG * ParScale - 80, 0).ToString + " " + Math.Round(LargeurSVG * ParScale - 20, 0).ToString + ")" + Chr(34) + vbNewLine
                                End Select
                            End If
                        End If
                        Do While readerAction.EndOfStream = False
                            Dim ligneFicSVG As String = readerAction.ReadLine
                            ' Header lines are copied only from the first file merged, because
                            ' CopierEnTete turns False at that file's end of header and never
                            ' turns True again.
                            If CorpsAtteint = False Then
                                If CopierEnTete = True Then
                                    writer.writeline(ligneFicSVG)
                                End If
                                ' The body starts only after a line that is exactly </metadata>
                                ' once trimmed, in any case. A file without such a line
                                ' contributes no body lines.
                                If UCase(Trim(ligneFicSVG)) = "</METADATA>" Then
                                    CorpsAtteint = True
                                    CopierEnTete = False
                                    ' Each panel's body is wrapped in a group whose id is the
                                    ' panel file name without its extension.
                                    writer.writeline("<g id=""" + Path.GetFileNameWithoutExtension(fi.name).ToString + """>")
                                End If
                            Else
                                If CorpsAtteint = True Then
                                    ' The counter runs across all files, so every label gets a
                                    ' distinct [n] prefix in the merged drawing. The panel's
                                    ' transform text is placed in front of the labelled line.
                                    ' Layers are labelled "inkscape:label" or "inkscape:Label".
                                    If InStr(1, ligneFicSVG, "inkscape:Label=", CompareMethod.Text) > 0 Then
                                        CompteurLabels += 1
                                        ' Strings.Replace compares case-sensitively, so both
                                        ' spellings are replaced. With a third label "Routes", the
                                        ' result is inkscape:label="[3]Routes".
                                        ligneFicSVG = Strings.Replace(ligneFicSVG, "inkscape:Label=" + Chr(34), "inkscape:Label=" + Chr(34) + "[" + CompteurLabels.ToString + "]")
                                        ligneFicSVG = Strings.Replace(ligneFicSVG, "inkscape:label=" + Chr(34), "inkscape:label=" + Chr(34) + "[" + CompteurLabels.ToString + "]")
                                        ' TransformationSVG ends with a newline, so the transform
                                        ' attribute lands on its own line just before the label
                                        ' line.
                                        ligneFicSVG = TransformationSVG + ligneFicSVG
                                        NumeroObjetsOuvert = True
                                    End If
                                    If NumeroObjetsOuvert = True Then
                                        ' The first line at or after a label that contains id="
                                        ' gets the same [n] prefix. For example, id="layer1"
                                        ' becomes id="[3]layer1", and the flag is then cleared.
                                        ' Every id=" on that line is prefixed.
                                        Dim TransformationSVG2 As String = Strings.Replace(ligneFicSVG, "id=" + Chr(34), "id=" + Chr(34) + "[" + CompteurLabels.ToString + "]")
                                        If TransformationSVG2 <> ligneFicSVG Then
                                            ligneFicSVG = TransformationSVG2
                                            NumeroObjetsOuvert = False
                                        End If
                                    End If
                                    ' Each source's closing tag is dropped so the merged file has
                                    ' a single root. Only a line exactly equal to </svg>, with no
                                    ' surrounding spaces, is matched.
                                    If ligneFicSVG <> "</svg>" Then
                                        writer.writeline(ligneFicSVG)
                                    End If
                                End If
                            End If
                        Loop
                        ' Closes the group opened for this panel once its file has been read to
                        ' the end.
                        writer.writeline(vbNewLine + "</g>")
                        readerAction.close()
                        readerAction.Dispose()
                    End If
                Next fi
                ' The single closing tag for the merged drawing is written after all panel groups.
                writer.writeline(vbNewLine + "</svg>")
                writer.close()
                writer.Dispose()
                ' As in AI mode, the count reports the panels replayed rather than the files
                ' merged.
                EntreeMC = RechercheResource("T1093") + " " + CompteurObjets.ToString + " " + RechercheResource("T1094")
                MsgBox(EntreeMC, vbInformation, "Rennodex")
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Returns True when Nom matches, ignoring case, the T0101 text followed by " n°1.svg" through
    ''' " n°4.svg". These are the same names the SVG macro entries produce, so other .svg files in
    ''' the folder are left out of the merge.
    ''' </summary>
    Private Function EstPanneauSvg(ByVal Nom As String) As Boolean
        For k As Integer = 1 To 4
            If String.Equals(Nom, RechercheResource("T0101") + " n°" + k.ToString + ".svg", StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Module
