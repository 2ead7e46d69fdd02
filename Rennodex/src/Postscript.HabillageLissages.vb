' For each checked or indeterminate control in Panel4, writes one Illustrator-style PostScript
' layer to FileStreamAI, named after the control's text and stroked in its back color. Each layer
' is written in order: header, stroke color, line width, an optional fill color, then one path per
' unit of the FondAI layer whose name matches, then the layer end. Path points come from screen
' coordinates mapped to page space by the TraceLissageEtHuff functions. The routine reads and
' writes module state, including CouleurHabillageFond, TypeCarteEnCours and VieuxPostscript.
Partial Module Postscript
    Private Sub CarteHabillagePostLissages()

        Dim CoulFR As System.Drawing.Color
        Dim CouleurContours As String
        Dim TypeFinTrace As String = "s"
        Dim TypeTrait As String = ""
        Dim x As Int64
        Dim NumCalque As Integer

        Dim CiControl As Object
        For Each CiControl In Fform1.Panel4.Controls
            If Not (CiControl.checkstate = CheckState.Unchecked) Then
                ' CheckBox3 sets the stroke width written with the "w" operator: 0.6 when checked,
                ' 0.2 otherwise.
                If Fform1.CheckBox3.Checked = True Then
                    TypeTrait = "0.6 w"
                Else
                    TypeTrait = "0.2 w"
                End If
                CoulFR = CiControl.backcolor
                CouleurContours = CouleurGdiToPostscriptContours(CoulFR)
                Dim NomCalque As String = CiControl.text
                ' Linear search over all layers, so if several share the name the last matching
                ' index is used.
                For x = 1 To NumCalquesAI
                    If FondAI(x).NomCalqueAI = NomCalque Then
                        NumCalque = x
                    End If
                Next
                ' The layer name goes into the header and is passed through TexteAIRecoder before
                ' writing.
                Dim CalquePt As String = "%AI5_BeginLayer" + vbCrLf + "1 1 1 1 0 0 1 255 79 79 Lb" + vbCrLf + "(" + NomCalque + ") Ln"
                CalquePt = TexteAIRecoder(CalquePt)
                FileStreamAI.WriteLine(CalquePt)
                FileStreamAI.WriteLine(CouleurContours)
                FileStreamAI.WriteLine(TypeTrait)

                ' For smoothing maps with fill and no transparency, the fill is the back color of
                ' the first checked control in Panel11, or white if none is checked. Paths then
                ' end with "b" (fill and stroke) instead of "s". Other map types write the current
                ' CouleurHabillageFond.
                If TypeCarteEnCours = "Lissages" Then
                    If Fform1.RadioButton6.Checked = True Then 'si remplissage
                        If Fform1.CheckBox39.Checked = False Then  'si pas de transparence
                            Dim BrushTemp As New SolidBrush(Color.White)
                            For Each ParamLegCarre As Object In Fform1.Panel11.Controls
                                If ParamLegCarre.checked = True Then
                                    BrushTemp.Color = ParamLegCarre.backcolor
                                    Exit For
                                End If
                            Next
                            CouleurHabillageFond = CouleurGdiToPostscriptSurface(BrushTemp.Color)
                            BrushTemp.Dispose()
                            FileStreamAI.WriteLine(CouleurHabillageFond)
                            TypeFinTrace = "b"
                        End If
                    End If
                Else
                    FileStreamAI.WriteLine(CouleurHabillageFond)
                End If


                Dim Temp As Int64
                Dim _NumCoordAI As Int64
                Dim X_ As Double
                Dim Y_ As Double
                With FondAI(NumCalque)
                    ' Each unit becomes one path: point 1 with "m", then points 2 to NumCoordAI
                    ' with "l", each rounded to 4 decimals. A unit with one coordinate gives a
                    ' lone moveto.
                    For x = 1 To .NumUnitesCalqueAI
                        With .DataCalque(x)
                            _NumCoordAI = .NumCoordAI
                            X_ = TraceLissageEtHuff.C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                            Y_ = TraceLissageEtHuff.C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)
                            ' Str always uses a dot as the decimal separator and puts a leading
                            ' space before non-negative numbers, so the output does not depend on
                            ' locale.
                            FileStreamAI.WriteLine(Str(Math.Round(X_, 4)) + " " + Str(Math.Round(Y_, 4)) + " m")
                            For Temp = 2 To _NumCoordAI
                                X_ = TraceLissageEtHuff.C8m_LissagesCalculMaillePost_X(.CoordEcran(Temp).X)
                                Y_ = TraceLissageEtHuff.C8n_LissagesCalculMaillePost_Y(.CoordEcran(Temp).Y)
                                FileStreamAI.WriteLine(Str(Math.Round(X_, 4)) + " " + Str(Math.Round(Y_, 4)) + " l")
                            Next
                            FileStreamAI.WriteLine(TypeFinTrace)
                            ' The note attribute carrying the unit's Iden is written only when
                            ' VieuxPostscript is False.
                            If VieuxPostscript = False Then
                                Dim NotePt As String = "/AdobeNoteAttribute (" + .Iden + ") XT"
                                NotePt = TexteAIRecoder(NotePt)
                                FileStreamAI.WriteLine(NotePt)
                            End If
                        End With
                    Next
                End With
                Dim FinCalquePt As String = "%AI5_EndLayer--"
                ' "LB" must come before the end-layer marker to close the layer opened by "Lb".
                FinCalquePt = "LB" + vbCrLf + FinCalquePt
                FileStreamAI.WriteLine(FinCalquePt)
            End If
        Next
    End Sub
End Module
