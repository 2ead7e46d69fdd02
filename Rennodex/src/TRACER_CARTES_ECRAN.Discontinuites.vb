' Computes and draws the discontinuity layer of a choropleth map, and holds checks for the
' multi-window and circle maps. C1g_ChoroDiscontinuitesValeurs fills slot 1 of each border unit's
' ValeurStat with the absolute gap between the choropleth values of the two units it separates, or
' "X". DiscontinuitesMinMax reads those slots for the range, and C1h_ChoroDiscontinuitesTracer
' scales each gap to a line width, writes it to slot 2 and draws the border. C1g must run first,
' since its ReDim sizes the array C1h writes into. The remaining routines inspect the four
' multi-window picture boxes or TabloStat, or cancel a circle map and reset the shared macro
' state.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.FileIO

Partial Friend Module TRACER_CARTES_ECRAN

    ''' <summary>
    ''' Four integer edges, held in the order Top, Left, Bottom, Right.
    ''' </summary>
    Public Structure Rect
        Public Top As Integer
        Public Left As Integer
        Public Bottom As Integer
        Public Right As Integer
    End Structure

    Public Sub C1h_ChoroDiscontinuitesTracer()

        ' These sentinels are overwritten by DiscontinuitesMinMax, which resets them itself.
        Dim ValMinFrontiere As Double = 1.0E+99
        Dim ValMaxFrontiere As Double = -1.0E+99
        DiscontinuitesMinMax(ValMinFrontiere,
                             ValMaxFrontiere)

        Dim StyloDisc As New Pen(Color.SlateGray)
        ' Each checked control overrides the previous one, so the last checked control in Panel69
        ' sets the colour, and SlateGray stays if none is checked.
        For Each PourCouleur In Fform1.Panel69.Controls
            If PourCouleur.checked = True Then
                StyloDisc.Color = PourCouleur.backcolor
            End If
        Next PourCouleur
        StyloDisc.Width = 0
        StyloDisc.SetLineCap(LineCap.Round,
                               LineCap.Round,
                               DashCap.Round)

        Dim EcartMinMax As Double = ValMaxFrontiere - ValMinFrontiere
        ' Maps the gap range onto 0..NumericUpDown25, e.g. gaps 2 to 12 with a maximum of 5 give a
        ' factor of 0.5; a zero range gives 0 so every width falls to the minimum of 1.
        Dim FacteurMultiplication As Double = If(EcartMinMax = 0, 0.0, Fform1.NumericUpDown25.Value / EcartMinMax)

        Dim EpaisseurTrait As Integer
        With FondDisc(0)
            Dim NumDiscA As Long
            For NumDiscA = 1 To .NumUnitesCalqueAI

                With .DataCalque(NumDiscA)

                    Dim NumCoord As Long
                    NumCoord = .NumCoordAI

                    If .Stat.ValeurStat(1) <> "X" And .Stat.ValeurStat(1) <> "1E+99" Then

                        ' Assigning the Double to an Integer rounds to nearest, halves to even:
                        ' with min 2 and factor 0.5, a gap of 7 gives 2.5, stored as 2, and a gap
                        ' of 12 gives 5.
                        EpaisseurTrait = (Val(Replace(.Stat.ValeurStat(1), ",", ".")) - ValMinFrontiere) * FacteurMultiplication
                        ' Raises the smallest gap to 1 so it can still pass the TrackBar2
                        ' threshold below.
                        If EpaisseurTrait = 0 Then
                            EpaisseurTrait = 1
                        End If
                        StyloDisc.Width = EpaisseurTrait

                        ' Widths under the TrackBar2 value are hidden by setting the pen to 0;
                        ' widths above NumericUpDown25 are clamped to it.
                        If EpaisseurTrait < Fform1.TrackBar2.Value Then
                            StyloDisc.Width = 0
                        ElseIf EpaisseurTrait > Fform1.NumericUpDown25.Value Then
                            EpaisseurTrait = Fform1.NumericUpDown25.Value
                            StyloDisc.Width = EpaisseurTrait
                        End If

                    Else
                        StyloDisc.Width = 0
                    End If

                    ' Slot 2 keeps the drawn width, 0 for hidden borders and for "X" values, for
                    ' later use by other code.
                    .Stat.ValeurStat(2) = StyloDisc.Width

                    ' The last segment joins index NumCoord - 2 to NumCoord - 1. A point at (0, 0)
                    ' breaks the line, so no segment is drawn to or from it.
                    For II = 0 To NumCoord - 2
                        If (.CoordEcran(II).X = 0 And .CoordEcran(II).Y = 0) Then

                        ElseIf (.CoordEcran(II + 1).X = 0 And .CoordEcran(II + 1).Y = 0) Then

                        Else
                            ' Width 0 means hidden here, so no call to DrawLine is made, since
                            ' GDI+ would still draw a zero-width pen as a thin line.
                            If StyloDisc.Width > 0 Then
                                AffichageCarte.DrawLine(StyloDisc,
                                                        .CoordEcran(II),
                                                        .CoordEcran(II + 1))
                            End If
                        End If
                    Next

                End With

            Next
        End With

        StyloDisc.Dispose()

        ' Lets the form process pending messages so the drawn map appears before the caller
        ' continues.
        Application.DoEvents()

    End Sub

    Public Sub C1g_ChoroDiscontinuitesValeurs()

        ' CarteChoro is searched from index 1 up to its upper bound, so index 0 is never read.
        Dim NumSelectChoro As Long = UBound(CarteChoro, 1)

        With FondDisc(0)
            For NumDiscA = 1 To .NumUnitesCalqueAI

                With .DataCalque(NumDiscA)

                    Dim IdentDiscA As String = .IdenDiscA
                    Dim IdentDiscB As String = .IdenDiscB
                    ' "-1E+99" marks a side whose identifier has not yet been found in CarteChoro.
                    Dim ValeurChoroA As String = "-1E+99"
                    Dim ValeurChoroB As String = "-1E+99"
                    ' The inner search does not depend on NumA, so each pass repeats the same
                    ' lookup, and Exit For leaves only the inner loop.
                    For NumA = 1 To FondDisc(0).NumUnitesCalqueAI

                        For NumB = 1 To NumSelectChoro

                            With CarteChoro(NumB)
                                If .IdenChoro = IdentDiscA Then
                                    ValeurChoroA = .ValeurModalChoro
                                ' Through ElseIf, a record matching IdentDiscA is never tested
                                ' against IdentDiscB.
                                ElseIf .IdenChoro = IdentDiscB Then
                                    ValeurChoroB = .ValeurModalChoro
                                End If
                                If ValeurChoroA <> "-1E+99" And ValeurChoroB <> "-1E+99" Then Exit For
                            End With

                        Next

                    Next

                    ' Resets the array to indices 0..2 before index 1 takes the difference or
                    ' "X". Index 2 later receives the drawn width.
                    ReDim .Stat.ValeurStat(2)
                    ' "1E+99" in ValeurModalChoro marks a unit without a value, so the border gets
                    ' "X" and is skipped by the min/max and drawing code.
                    If ValeurChoroA = "1E+99" Or ValeurChoroB = "1E+99" Then
                        .Stat.ValeurStat(1) = "X"
                    ' Values are stored with a decimal point whatever the culture, so they are
                    ' checked as numbers in the invariant culture.
                    ElseIf Double.TryParse(ValeurChoroA, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                        If Double.TryParse(ValeurChoroB, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) = True Then
                            ' Val always reads a decimal point, matching the invariant-culture
                            ' check above, e.g. "3.5" and "1.25" give "2.25" under the current
                            ' culture's ToString.
                            .Stat.ValeurStat(1) = Math.Abs(Val(ValeurChoroA) - Val(ValeurChoroB)).ToString
                        Else
                            .Stat.ValeurStat(1) = "X"
                        End If
                    Else
                        .Stat.ValeurStat(1) = "X"
                    End If

                End With

            Next

        End With


    End Sub

    ''' <summary>
    ''' Returns through ByRef the smallest and largest numeric gap in slot 1; when every slot is "X"
    ''' or "1E+99", the bounds stay at 1E+99 and -1E+99.
    ''' </summary>
    Public Sub DiscontinuitesMinMax(ByRef ValMinFrontiere As Double,
                                    ByRef ValMaxFrontiere As Double)

        ValMinFrontiere = 1.0E+99
        ValMaxFrontiere = -1.0E+99
        Dim ValFin As Double

        With FondDisc(0)
            For NumDiscA = 1 To .NumUnitesCalqueAI
                With .DataCalque(NumDiscA).Stat
                    If .ValeurStat(1) <> "X" And .ValeurStat(1) <> "1E+99" Then
                        ' Commas are turned into points because Val stops at a comma, which
                        ' ToString can write under a French-style culture.
                        ValFin = Val(Replace(.ValeurStat(1), ",", "."))
                        ValMinFrontiere = Math.Min(ValMinFrontiere, ValFin)
                        ValMaxFrontiere = Math.Max(ValMaxFrontiere, ValFin)
                    End If
                End With
            Next

        End With

    End Sub

    ''' <summary>
    ''' Returns True when any of the four multi-window boxes has a tag containing "_sphere", and
    ''' then disables the two menu items; this function never enables them again.
    ''' </summary>
    Function VerifierTagsPictureBoxSpheres() As Boolean

        Dim ReponseTrouver As Boolean = False

        If InStr(1, Fform1.PictureBox19.Tag, "_sphere") <> 0 Then
            ReponseTrouver = True
        End If

        If InStr(1, Fform1.PictureBox20.Tag, "_sphere") <> 0 Then
            ReponseTrouver = True
        End If

        If InStr(1, Fform1.PictureBox21.Tag, "_sphere") <> 0 Then
            ReponseTrouver = True
        End If

        If InStr(1, Fform1.PictureBox22.Tag, "_sphere") <> 0 Then
            ReponseTrouver = True
        End If

        If ReponseTrouver = True Then
            Fform1.ToolStripMenuItem5.Enabled = False
            Fform1.ToolStripMenuItem15.Enabled = False
        End If

        Return ReponseTrouver

    End Function

    ''' <summary>
    ''' Returns True as soon as one of the four multi-window boxes holds an image; the ElseIf chain
    ''' stops at the first.
    ''' </summary>
    Public Function VerifierFenetresMulti() As Boolean

        Dim ReponseTrouver As Boolean = False

        If Fform1.PictureBox19.Image IsNot Nothing Then
            ReponseTrouver = True
        ElseIf Fform1.PictureBox20.Image IsNot Nothing Then
            ReponseTrouver = True
        ElseIf Fform1.PictureBox21.Image IsNot Nothing Then
            ReponseTrouver = True
        ElseIf Fform1.PictureBox22.Image IsNot Nothing Then
            ReponseTrouver = True
        End If

        Return ReponseTrouver

    End Function

    ''' <summary>
    ''' For each multi-window box showing an image, writes a missing MacroNN.txt in the user's
    ''' Documents under "Rennodex alias" via AffichageMultipleEnregistrerCMD.
    ''' </summary>
    Public Sub VerifierCoherenceMacroCarte()

        Dim CheminDocuments As String = Environment.GetFolderPath(
                                            Environment.SpecialFolder.MyDocuments)


        If Fform1.PictureBox19.Image IsNot Nothing Then

            ' FichierMacro is shared module state and is left holding the path of the last box
            ' checked.
            FichierMacro = CheminDocuments & "\" & "Rennodex alias" & "\" & "Macro19.txt"

            If File.Exists(FichierMacro) = False Then
                AffichageMultipleEnregistrerCMD("Macro19")
                ' When several files are missing, boxes are checked in ascending order, so
                ' DerniereFenetreMultiple ends at the highest missing number.
                DerniereFenetreMultiple = 19
            End If

        End If

        If Fform1.PictureBox20.Image IsNot Nothing Then

            FichierMacro = CheminDocuments & "\" & "Rennodex alias" & "\" & "Macro20.txt"

            If File.Exists(FichierMacro) = False Then
                AffichageMultipleEnregistrerCMD("Macro20")
                DerniereFenetreMultiple = 20
            End If

        End If

        If Fform1.PictureBox21.Image IsNot Nothing Then

            FichierMacro = CheminDocuments & "\" & "Rennodex alias" & "\" & "Macro21.txt"

            If File.Exists(FichierMacro) = False Then
                AffichageMultipleEnregistrerCMD("Macro21")
                DerniereFenetreMultiple = 21
            End If

        End If

        If Fform1.PictureBox22.Image IsNot Nothing Then

            FichierMacro = CheminDocuments & "\" & "Rennodex alias" & "\" & "Macro22.txt"

            If File.Exists(FichierMacro) = False Then
                AffichageMultipleEnregistrerCMD("Macro22")
                DerniereFenetreMultiple = 22
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True on the first matched statistics row whose selected circle variable is negative.
    ''' </summary>
    Public Function VerifierEffectifsNegatifsCarteEnCercleColores() As Boolean

        Dim Valeur As Boolean = False

        Dim NumLigneStat As Long

        For NumLigneStat = 1 To NumLignesFichierStat
            With TabloStat(NumLigneStat)
                If .Matched = 1 Then
                    ' -1E+99 marks a missing value and is not counted as a negative count.
                    If Val(.ValeurStat(NumVarSelectCercle)) < 0 And
                                Val(.ValeurStat(NumVarSelectCercle)) <> -1.0E+99 Then
                        Valeur = True
                        Exit For
                    End If
                End If
            End With
        Next NumLigneStat

        Return Valeur

    End Function

    Public Sub AnnulerCarteSiEffectifsNegatifsCarteEnCercleColores()

        ' The selected ListBox4 item is spliced into the localised message, closed by a quote
        ' before T1095.
        MsgBox(RechercheResource("T0514") + Fform1.ListBox4.SelectedItem +
               "'" +
               RechercheResource("T1095") + "." + vbCrLf + vbCrLf +
                   RechercheResource("T1096") + "." + vbCrLf + vbCrLf +
                   RechercheResource("T0516"),
               vbCritical, "Rennodex")

        ' Clears the macro and circle-map state so no partial map or macro is carried into the
        ' next run.
        TexteMacro = ""
        YaMacroEnCours = False
        CarteEnCercles = Nothing
        NumVarSelectCercle = Nothing
        TypeCarteEnCours = ""

        Fform1.Button1.Enabled = True
        ' Button1 is enabled first because PerformClick raises Click only on an enabled control.
        Fform1.Button1.PerformClick()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Same test as the single-variable check, applied to the first numVarSelectListBox4 entries of
    ''' ListVarSelectListBox4 (from index 1) for each matched row.
    ''' </summary>
    Public Function VerifierEffectifsNegatifsCarteEnCerclesMultiples(ByVal numVarSelectListBox4 As Long,
                                                                     ByVal ListVarSelectListBox4() As Long) As Boolean

        Dim Valeur As Boolean = False

        Dim NumLigneStat As Long

        For NumLigneStat = 1 To NumLignesFichierStat
            With TabloStat(NumLigneStat)
                If .Matched = 1 Then
                    For NumVar = 1 To numVarSelectListBox4
                        If Val(.ValeurStat(ListVarSelectListBox4(NumVar))) < 0 And
                                        Val(.ValeurStat(ListVarSelectListBox4(NumVar))) <> -1.0E+99 Then
                            Valeur = True
                            ' Exit For leaves only the variable loop; later rows are still
                            ' scanned, but the result stays True.
                            Exit For
                        End If
                    Next
                End If
            End With
        Next NumLigneStat

        Return Valeur

    End Function

    ''' <summary>
    ''' Same reset as the single circle map, with a message that names no variable.
    ''' </summary>
    Public Sub AnnulerCarteSiEffectifsNegatifsCarteMultiple()

        MsgBox(RechercheResource("T1097") + " " +
               RechercheResource("T1095") + "." + vbCrLf + vbCrLf +
               RechercheResource("T1096") + "." + vbCrLf + vbCrLf +
                RechercheResource("T0516"),
               vbCritical, "Rennodex")

        TexteMacro = ""
        YaMacroEnCours = False
        CarteEnCercles = Nothing
        NumVarSelectCercle = Nothing
        TypeCarteEnCours = ""

        Fform1.Button1.Enabled = True
        Fform1.Button1.PerformClick()

        Application.DoEvents()

    End Sub

End Module
