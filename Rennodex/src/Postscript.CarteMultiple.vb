' Exports four panels of a multiple-window view into a folder the user picks, either as EMF
' copies, as AI files, or as SVG files merged into one combined SVG. For EMF, prepared panel
' metafiles are copied, and then EnregistrerMetafileMultiple and EnregistrerMacroMultiple finish
' the job. For AI and SVG, each macro text file from Macro19 to Macro22 is cut at a resource
' marker and given an output path. It is then written to MacroCopy.txt and run through
' ExecuterMacro while its panel is highlighted. For SVG, the four panel files are then streamed
' into one file, each in its own group with a scale and offset so they tile the page.
' SelectionDossierMultiple supplies the folder, and EstPanneauSvg decides which files get merged.
Imports System.Math
Imports System.IO
Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports System.String
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Module Postscript

    ''' <summary>
    ''' TypeMultiple selects the path: "EMF" copies and returns early, while "AI" and "SVG" run the
    ''' macros with their own file extension. Any other value runs the macros without adding an
    ''' output path and skips the merge.
    ''' </summary>
    Sub EnregistrerCarteMultiple(ByVal TypeMultiple As String)


        Dim Texte1 As String
        Dim Texte2 As String
        Dim NewPath As String
        Dim files As Object
        Dim FichierTrouve As Object = Nothing
        Dim ds As Double
        Dim dq As Double
        Dim SvgReader As Object = Nothing
        Dim SvgWriter As Object
        Dim compteur As Long = 0
        Dim ActiveGroupID As Boolean = False
        Dim ValeurVraie As Boolean = True
        Dim FinEntete As Boolean = False
        Dim WriteToWriter As Boolean = True
        Dim Fichier As String
        Dim AdditionalTransform As String = ""
        Dim ScaleSVG As String = ""
        Dim LargeurSVG As Double = 0
        Dim NiemeFenetreMultiple As String = ""
        Dim NiemeFenetreMultipleEntier As String = ""
        Dim FinTexte1 As String
        Dim PositionNiemeFenetreMultiple As Long

        Dim aq As Double

        ' Radio buttons 44 to 47 map to panels 19 to 22. Each checked one records its number in
        ' DerniereFenetreMultiple and is passed to AffichageMultipleEnregistrerCMD before the
        ' folder is asked for, so a later check overrides an earlier one.
        If Fform1.RadioButton44.Checked = True Then
            DerniereFenetreMultiple = 19
            NiemeFenetreMultiple = "Macro19"
            AffichageMultipleEnregistrerCMD(NiemeFenetreMultiple)
        End If
        If Fform1.RadioButton45.Checked = True Then
            DerniereFenetreMultiple = 20
            NiemeFenetreMultiple = "Macro20"
            AffichageMultipleEnregistrerCMD(NiemeFenetreMultiple)
        End If
        If Fform1.RadioButton46.Checked = True Then
            DerniereFenetreMultiple = 21
            NiemeFenetreMultiple = "Macro21"
            AffichageMultipleEnregistrerCMD(NiemeFenetreMultiple)
        End If
        If Fform1.RadioButton47.Checked = True Then
            DerniereFenetreMultiple = 22
            NiemeFenetreMultiple = "Macro22"
            AffichageMultipleEnregistrerCMD(NiemeFenetreMultiple)
        End If

        Dim DossierDestination As String = SelectionDossierMultiple() ' Voir à la fin de cette procédure "EnregistrerCarteMultiple"

        ' An empty string comes back when the dialog is cancelled, and the whole export is then
        ' skipped.
        If DossierDestination <> "" Then

            If TypeMultiple = "EMF" Then

                Dim Dossier As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                ' Copies CarteMetafile1 to 4 from the Rennodex alias folder under My Documents,
                ' overwriting same-named files. A copy that fails, such as one with a missing
                ' source, is ignored and the loop goes on to the next panel.
                For i As Long = 1 To 4

                    Dim FichierMetafileCopy As String = Dossier & "\" & "Rennodex alias\CarteMetafile" & CStr(i) & ".emf"
                    NewPath = DossierDestination & "\" & RechercheResource("R079") & " n°" & i.ToString & ".emf"
                    Try
                        File.Copy(FichierMetafileCopy, NewPath, True)
                    Catch
                    End Try

                    Fform1.Text = RechercheResource("R1051")

                    ' DoEvents lets the new title paint before the UI thread blocks for two
                    ' seconds after each copy.
                    Application.DoEvents()

                    Threading.Thread.Sleep(2000)

                Next

                ' The combined metafile and the saved macros follow the four copies. Then the
                ' title is restored and the sub returns, so the macro path below never runs for
                ' EMF.
                Dim FichierSortie As String = DossierDestination & "\" & RechercheResource("R217") & ".emf"

                EnregistrerMetafileMultiple(FichierSortie)

                EnregistrerMacroMultiple(DossierDestination)

                Fform1.Text = "Rennodex"

                Application.DoEvents()

                Exit Sub
            End If

            Dim Dossier1 As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            ' Panel i runs macro number 18 + i, so panel 1 is Macro19 and panel 4 is Macro22.
            For i As Long = 1 To 4

                Select Case i
                    Case 1
                        NiemeFenetreMultiple = "Macro19"
                    Case 2
                        NiemeFenetreMultiple = "Macro20"
                    Case 3
                        NiemeFenetreMultiple = "Macro21"
                    Case 4
                        NiemeFenetreMultiple = "Macro22"
                End Select

                Try
                    FichierMacro = Dossier1 & "\" & "Rennodex Alias\" & NiemeFenetreMultiple & ".txt"
                    FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                    TexteMacro = FileStreamMacro.ReadToEnd
                    FileStreamMacro.Dispose()
                    FinTexte1 = RechercheResource("R643")
                    ' Keeps the macro text up to, but not including, the first occurrence of the
                    ' R643 marker; the marker and a new output path are appended back below.
                    ' Anything thrown here, including a marker that is absent (InStr gives 0, so
                    ' Mid gets length -1), lands in the Catch and moves on to the next panel.
                    PositionNiemeFenetreMultiple = InStr(1, TexteMacro, FinTexte1, CompareMethod.Binary) - 1
                    TexteMacro = Mid(TexteMacro, 1, PositionNiemeFenetreMultiple)

                    Select Case TypeMultiple

                        ' The output path is the destination folder, then the R079 text, " n°" and
                        ' i, with .ai or .svg. For example, i = 2 gives "… n°2.svg", the same
                        ' names EstPanneauSvg later looks for when merging.
                        Case "AI" : TexteMacro = TexteMacro & FinTexte1 & DossierDestination & "\" & RechercheResource("R079") & " n°" & i.ToString & ".ai" & vbCrLf
                        Case "SVG" : TexteMacro = TexteMacro & FinTexte1 & DossierDestination & "\" & RechercheResource("R079") & " n°" & i.ToString & ".svg" & vbCrLf

                    End Select

                    Dim FichierMacroCopy As System.IO.StreamWriter
                    ' The edited macro goes to MacroCopy.txt in UTF-16 (Encoding.Unicode) with
                    ' overwrite. FichierMacro is pointed at it before ExecuterMacro is called, and
                    ' the Macro file itself is only read.
                    FichierMacroCopy = New StreamWriter(Dossier1 & "\" & "Rennodex Alias\MacroCopy.txt", False, System.Text.Encoding.Unicode)
                    FichierMacroCopy.Write(TexteMacro) : FichierMacroCopy.Dispose()
                    FichierMacro = Dossier1 & "\" & "Rennodex Alias\MacroCopy.txt"

                    Select Case i

                        ' Each case gives the matching panel a 3D border, clears the other three,
                        ' checks its radio button, and hides its picture box while ExecuterMacro
                        ' runs with YaMacroEnCours set. Panel 1 hides before its one-second pause;
                        ' panels 2 to 4 hide after it.
                        Case 1
                            YaMacroEnCours = True
                            Fform1.PictureBox20.BorderStyle = BorderStyle.None
                            Fform1.PictureBox21.BorderStyle = BorderStyle.None
                            Fform1.PictureBox22.BorderStyle = BorderStyle.None
                            Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D
                            Fform1.RadioButton44.Checked = True
                            Fform1.PictureBox19.Hide()
                            Fform1.Text = RechercheResource("R1050") 'Execution de la Macro en cours...

                            Threading.Thread.Sleep(1000)
                            ExecuterMacro()
                            Fform1.PictureBox19.Show()
                            YaMacroEnCours = False

                        Case 2
                            YaMacroEnCours = True
                            Fform1.PictureBox21.BorderStyle = BorderStyle.None
                            Fform1.PictureBox22.BorderStyle = BorderStyle.None
                            Fform1.PictureBox19.BorderStyle = BorderStyle.None
                            Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D
                            Fform1.RadioButton45.Checked = True
                            Fform1.Text = RechercheResource("R1050") 'Execution de la Macro en cours...

                            Threading.Thread.Sleep(1000)
                            Fform1.PictureBox20.Hide()
                            ExecuterMacro()
                            Fform1.PictureBox20.Show()
                            YaMacroEnCours = False

                        Case 3
                            YaMacroEnCours = True
                            Fform1.PictureBox22.BorderStyle = BorderStyle.None
                            Fform1.PictureBox19.BorderStyle = BorderStyle.None
                            Fform1.PictureBox20.BorderStyle = BorderStyle.None
                            Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D
                            Fform1.RadioButton46.Checked = True
                            Fform1.Text = RechercheResource("R1050") 'Execution de la Macro en cours...

                            Threading.Thread.Sleep(1000)
                            Fform1.PictureBox21.Hide()
                            ExecuterMacro()
                            Fform1.PictureBox21.Show()
                            YaMacroEnCours = False

                        Case 4
                            YaMacroEnCours = True
                            Fform1.PictureBox19.BorderStyle = BorderStyle.None
                            Fform1.PictureBox20.BorderStyle = BorderStyle.None
                            Fform1.PictureBox21.BorderStyle = BorderStyle.None
                            Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D
                            Fform1.RadioButton47.Checked = True
                            Fform1.Text = RechercheResource("R1050") 'Execution de la Macro en cours...

                            Threading.Thread.Sleep(1000)
                            Fform1.PictureBox22.Hide()
                            ExecuterMacro()
                            Fform1.PictureBox22.Show()
                            YaMacroEnCours = False

                    End Select

                Catch

                    ' On any failure, the flag is cleared and all four picture boxes are shown
                    ' again, since the failing panel may have been left hidden.
                    YaMacroEnCours = False
                    Fform1.PictureBox19.Show()
                    Fform1.PictureBox20.Show()
                    Fform1.PictureBox21.Show()
                    Fform1.PictureBox22.Show()

                End Try

            Next

            ' For AI only, the title shows R242 for two seconds and then returns to the
            ' application name.
            If TypeMultiple = "AI" Then
                Fform1.Text = RechercheResource("R242") 'Enregistrement du fichier postscript en cours...
                Application.DoEvents()
                Threading.Thread.Sleep(2000)
                Fform1.Text = "Rennodex"
                Application.DoEvents()
            End If

            ' EnregistrerMacroMultiple runs for every non-EMF type, after all four macros.
            EnregistrerMacroMultiple(DossierDestination)

            If TypeMultiple <> "AI" Then
                Select Case TypeMultiple

                    Case "SVG"

                        ' Ajustement de la carte à la page A4 (293 x 205 mm, exportable de 270 x 185 mm)

                        ds = Abs(XmaxTousCalques - XminTousCalques) : dq = Abs(YmaxTousCalques - YminTousCalques)

                        ' ds is the width and dq the height of all layers. A zero width shows a
                        ' message and aborts the export. A zero height gives an infinite ratio in
                        ' Double division, which falls into the wide-layout branches. Example: ds
                        ' = 900 gives LargeurSVG = 450 / 900 * 0.5 = 0.25.
                        If ds > 0 Then
                            ' Ratios below 0.5, where the height is more than twice the width, use
                            ' the smaller factor 0.45. For example, ds = 300 and dq = 900 give 450
                            ' / 300 * 0.45 = 0.675.
                            If ds / dq < 0.5 Then
                                LargeurSVG = 450 / ds * 0.45
                            Else
                                LargeurSVG = 450 / ds * 0.5
                            End If
                            ' Rounded to three decimals, with any comma replaced by a dot, so
                            ' cultures that use a decimal comma still write a valid SVG number.
                            ScaleSVG = VB.Replace(Math.Round(LargeurSVG, 3).ToString, ",", ".")
                            ' aq = 450 / ds makes ds * aq equal 450 for any positive width, so the
                            ' offsets below are fixed numbers. In the wide layout, 450 + 170 = 620
                            ' and 450 - 140 = 310.
                            aq = 450 / ds
                        Else
                            MsgBox("Erreur de calcul de ScaleSVG# dans 'EnregistrerCarteMultiple'", MsgBoxStyle.Exclamation) : Exit Sub
                        End If

                        Fichier = DossierDestination & "\" & RechercheResource("R217") & ".svg"
                        ' StreamWriter opens the combined file with overwrite, so an earlier
                        ' combined file is replaced rather than appended to.
                        SvgWriter = New StreamWriter(Fichier)
                        ' The combined file already exists at this point, and the name check below
                        ' keeps it from merging into itself. Only the four panel .svg files are
                        ' merged, in GetFiles order.
                        files = (New IO.DirectoryInfo(DossierDestination)).GetFiles

                        For Each FichierTrouve In files

                            ' Extension matching ignores case. All three conditions are evaluated,
                            ' because And does not short-circuit.
                            If UCase(System.IO.Path.GetExtension(FichierTrouve.name)) = ".SVG" And FichierTrouve.name <> System.IO.Path.GetFileName(Fichier) And EstPanneauSvg(FichierTrouve.name) Then

                                ActiveGroupID = False

                                Texte1 = DossierDestination & "\" & FichierTrouve.name.ToString

                                ' The panel number is read from the full path, and a later match
                                ' replaces an earlier one. EstPanneauSvg has already required the
                                ' file name to carry one of n°1 to n°4.
                                If InStr(1, Texte1, "n°1") > 0 Then NiemeFenetreMultipleEntier = "n°1"
                                If InStr(1, Texte1, "n°2") > 0 Then NiemeFenetreMultipleEntier = "n°2"
                                If InStr(1, Texte1, "n°3") > 0 Then NiemeFenetreMultipleEntier = "n°3"
                                If InStr(1, Texte1, "n°4") > 0 Then NiemeFenetreMultipleEntier = "n°4"

                                SvgReader = New StreamReader(Texte1, System.Text.Encoding.UTF8)

                                ' Three layouts choose the offsets: wider than tall, tall with the
                                ' width over half the height, and taller still. In an SVG
                                ' transform list the translate acts before the scale, so each
                                ' offset is in panel units multiplied by ScaleSVG. With ds = 600,
                                ' the scale is 0.375, and n°2 in the wide case moves 620 * 0.375 =
                                ' 232.5.
                                If ds > dq Then

                                    Select Case NiemeFenetreMultipleEntier
                                        Case "n°1"
                                            AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-20 -120)" & Chr(34) & vbCrLf
                                        Case "n°2"
                                            AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq + 170, 0).ToString & " -120)" & Chr(34) & vbCrLf
                                        Case "n°3"
                                            AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-20 " & Math.Round(ds * aq - 140, 0).ToString & ")" & Chr(34) & vbCrLf
                                        Case "n°4"
                                            AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq + 170, 0).ToString & " " & Math.Round(ds * aq - 140, 0).ToString & ")" & Chr(34) & vbCrLf
                                    End Select

                                Else

                                    ' In this layout, panels 2 and 4 shift right by 450 + 130 =
                                    ' 580, and panels 3 and 4 shift down by 450 - 20 = 430.
                                    If ds / dq > 0.5 Then

                                        Select Case NiemeFenetreMultipleEntier
                                            Case "n°1"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-20 -120)" & Chr(34) & vbCrLf
                                            Case "n°2"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq + 130, 0).ToString & " -120)" & Chr(34) & vbCrLf
                                            Case "n°3"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-20 " & Math.Round(ds * aq - 20, 0).ToString & ")" & Chr(34) & vbCrLf
                                            Case "n°4"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq + 130, 0).ToString & " " & Math.Round(ds * aq - 20, 0).ToString & ")" & Chr(34) & vbCrLf
                                        End Select

                                    Else

                                        ' The tallest layout puts panels 1 and 3 at x = -120 and
                                        ' panels 2 and 4 at 450 - 80 = 370, with the same downward
                                        ' shift of 430.
                                        Select Case NiemeFenetreMultipleEntier
                                            Case "n°1"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-120 -120)" & Chr(34) & vbCrLf
                                            Case "n°2"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq - 80, 0).ToString & " -120)" & Chr(34) & vbCrLf
                                            Case "n°3"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(-120 " & Math.Round(ds * aq - 20, 0).ToString & ")" & Chr(34) & vbCrLf
                                            Case "n°4"
                                                AdditionalTransform = "transform= " & Chr(34) & "scale(" & ScaleSVG & ") translate(" & Math.Round(ds * aq - 80, 0).ToString & " " & Math.Round(ds * aq - 20, 0).ToString & ")" & Chr(34) & vbCrLf
                                        End Select

                                    End If

                                End If

                                ' Copies the panel line by line in two phases. Up to </metadata>,
                                ' a line is echoed only while WriteToWriter is true; after that,
                                ' the rest of the panel goes inside a group named after the file.
                                Do While SvgReader.EndOfStream = False

                                    Texte2 = SvgReader.ReadLine

                                    If ActiveGroupID = False Then

                                        ' WriteToWriter starts true, is set false at the first
                                        ' </metadata>, and is never reset. So only the first
                                        ' merged panel contributes the SVG header and metadata,
                                        ' and later panels' headers are dropped.
                                        If WriteToWriter = True Then

                                            SvgWriter.writeline(Texte2)

                                        End If

                                        ' The line is trimmed and upper-cased before the
                                        ' comparison, so it must hold only the closing metadata
                                        ' tag.
                                        If UCase(Trim(Texte2)) = "</METADATA>" Then

                                            ActiveGroupID = True

                                            WriteToWriter = False

                                            ' Opens a group whose id is the panel file name
                                            ' without its extension. The matching </g> is written
                                            ' after the panel's last line.
                                            Texte2 = "<g id=" & Chr(34) & System.IO.Path.GetFileNameWithoutExtension(FichierTrouve.name).ToString & Chr(34) & ">"

                                            SvgWriter.writeline(Texte2)

                                        End If

                                    Else

                                        If ActiveGroupID = ValeurVraie Then

                                            ' Each labelled element gets the running counter as a
                                            ' [n] prefix on its label, and the panel's transform
                                            ' text is put in front of the same line. compteur is
                                            ' not reset between panels, so three labels in the
                                            ' first file make the next file's first label [4].
                                            If InStr(1, Texte2, "inkscape:Label=") > 0 Then

                                                compteur = compteur + 1

                                                Texte2 = VB.Replace(Texte2, "inkscape:Label=" & Chr(34), "inkscape:Label=" & Chr(34) & "[" & compteur.ToString & "]")

                                                Texte2 = AdditionalTransform & Texte2

                                                FinEntete = True

                                            End If

                                            ' FinEntete stays set until a line with an id
                                            ' attribute is found, and that line gets the same [n]
                                            ' prefix, which keeps ids distinct across the merged
                                            ' panels. The label line itself counts if it carries
                                            ' the id.
                                            If FinEntete = True Then

                                                Dim Texte3 As String = VB.Replace(Texte2, "id=" & Chr(34), "id=" & Chr(34) & "[" & compteur.ToString & "]")

                                                If Texte3 <> Texte2 Then

                                                    Texte2 = Texte3

                                                    FinEntete = False

                                                End If

                                            End If

                                            ' Only an exact, untrimmed </svg> line is dropped, so
                                            ' each panel's root close is left out and one closing
                                            ' tag is written after all panels.
                                            If Texte2 <> "</svg>" Then

                                                SvgWriter.writeline(Texte2)

                                            End If

                                        End If

                                    End If

                                Loop

                                SvgWriter.writeline(vbCrLf & "</g>")

                                SvgReader.close()

                                SvgReader.Dispose()

                            End If

                        Next

                        ' Closes the root once after the last group, then flushes and closes the
                        ' combined file before the R1041 message is shown.
                        SvgWriter.writeline(vbCrLf & "</svg>")

                        SvgWriter.close()

                        SvgWriter.Dispose()

                        MsgBox(RechercheResource("R1041"), MsgBoxStyle.Information)

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns true only for the four panel names built on the macro path, from the R079 text with
    ''' " n°1.svg" to " n°4.svg". Names are compared ordinally, ignoring case.
    ''' </summary>
    Private Function EstPanneauSvg(ByVal Nom As String) As Boolean
        For k As Integer = 1 To 4
            If String.Equals(Nom, RechercheResource("R079") & " n°" & k.ToString & ".svg", StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Asks for a destination folder under a Desktop root, with a new-folder button and the R829
    ''' prompt. Cancel shows R843 and returns an empty string, which the caller treats as a stop.
    ''' </summary>
    Private Function SelectionDossierMultiple() As String

        Dim fldrDialog As New System.Windows.Forms.FolderBrowserDialog
        Dim Texte As String
        Dim RACINE As String

        fldrDialog.ShowNewFolderButton = True
        fldrDialog.RootFolder = System.Environment.SpecialFolder.Desktop
        Texte = RechercheResource("R829")
        fldrDialog.Description = Texte
        If fldrDialog.ShowDialog = DialogResult.OK Then
            RACINE = fldrDialog.SelectedPath
        Else
            RACINE = ""
            MsgBox(RechercheResource("R843"), MsgBoxStyle.Exclamation) : Return ""
        End If
        RACINE = RACINE
        ' Creates the chosen folder if it does not exist, so the caller can write into it
        ' directly.
        If Directory.Exists(RACINE) = False Then
            Directory.CreateDirectory(RACINE)
        End If
        ' Repaints the main form once the dialog has closed.
        Fform1.Refresh()
        Return RACINE

    End Function

End Module
