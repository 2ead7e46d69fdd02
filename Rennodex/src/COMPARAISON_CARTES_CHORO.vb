''' <summary>
''' Compares entries of CoadjacencesChoro, each a label followed by a list of arcs, and writes the
''' results into Form6's rich text box. InitialiserCoadjacences must run first. It stops when there
''' are fewer than two entries; otherwise it lists each label in Form6's checklist and shows Form6
''' modally. CalculerDegreAdjacence reads the checked items of that list. For every pair of checked
''' entries, TrierArcsGraphes tallies both entries' arcs into one shared list, and
''' ImprimerIndiceCoadjacence turns that tally into a percentage stored in a square matrix. The
''' matrix is then mirrored and printed as a table.
''' </summary>
Module COMPARAISON_CARTES_CHORO
    Public Sub InitialiserCoadjacences()

        Dim S As String = ""

        ' With fewer than two entries, the message is built from looked-up resource texts and
        ' shown, and the procedure returns before Form6 is filled.
        If nCartesCoadjacencesChoro = 0 Then S = RechercheResource("T0415")
        If nCartesCoadjacencesChoro = 1 Then S = RechercheResource("T0416")
        If nCartesCoadjacencesChoro < 2 Then

            S += vbCrLf & vbCrLf & RechercheResource("T0417") & vbCrLf

            MsgBox(S, MsgBoxStyle.Critical, "Rennodex")
            Form6.Hide()
            Exit Sub
        End If

        Form6.RichTextBox1.Clear()
        Form6.Button2.Hide()
        Form6.CheckedListBox1.Items.Clear()

        ' Each entry must contain "&", because the label is the text before the first one. Without
        ' it, InStr returns 0 and Mid gets a length of -1, which raises an exception. Checklist
        ' position k corresponds to entry k+1.
        For i As Long = 1 To nCartesCoadjacencesChoro
            S = CoadjacencesChoro(i)
            S = Mid(S, 1, InStr(1, S, "&") - 1)
            Form6.CheckedListBox1.Items.Add(S)
        Next

        ' ShowDialog blocks until Form6 closes, so DoEvents runs only after that.
        Form6.ShowDialog()
        Application.DoEvents()

    End Sub

    Public Sub CalculerDegreAdjacence()

        Dim S As String
        Dim separateur As String = "------------------------------------------------------------------------------"
        Dim oneline As String = separateur & separateur & vbCrLf
        Dim CheckedItemIndices = Form6.CheckedListBox1.CheckedIndices
        Dim NbreCartesSelectionnees As Long = CheckedItemIndices.count
        Dim item As Long
        Dim Coadjacences As String

        Dim ArcsGraphe0 As String()
        Dim FrequencesArcsGraphe0() As Long
        Dim NbreModalitesArcsGraphe0 As Long
        Dim ItemXY As String
        Dim Position_1 As Long
        Dim ArcsGrapheXY As String
        Dim PositionSquelette2 As Long

        Dim nMax As Long

        Dim MatCoadjacences(,) As Double
        Dim val As String


        ' Indices run from 0 to n in both dimensions. Row 0 and column 0 hold the 1-based entry
        ' numbers used as table headings, and cells 1..n hold the indices.
        ReDim MatCoadjacences(NbreCartesSelectionnees, NbreCartesSelectionnees)

        For i As Long = 1 To NbreCartesSelectionnees
            MatCoadjacences(i, 0) = CheckedItemIndices(i - 1) + 1
            MatCoadjacences(0, i) = CheckedItemIndices(i - 1) + 1
        Next

        'Imprimer les cartes sélectionnées

        S = ""
        S = RechercheResource("T0418") & vbCrLf & vbCrLf
        For nb As Long = 0 To NbreCartesSelectionnees - 1
            item = CheckedItemIndices(nb) + 1
            Coadjacences = CoadjacencesChoro(item)
            Position_1 = InStr(1, Coadjacences, "&") - 1
            Coadjacences = Mid(Coadjacences, 1, Position_1)
            S = S & "•" & Str(item) & " " & Coadjacences & vbCrLf
        Next

        Form6.RichTextBox1.Text += S & vbCrLf & oneline

        '---------------------------

        'Affichage des paires de cartes permettant le calcul des indices

        ReDim ArcsGraphe0(0)
        ReDim FrequencesArcsGraphe0(0)
        NbreModalitesArcsGraphe0 = 0

        For nb As Long = 0 To NbreCartesSelectionnees - 1
            For nc As Long = nb + 1 To NbreCartesSelectionnees - 1
                ' The tally is reset for each pair so that each index counts only the arcs of
                ' those two entries.
                ReDim ArcsGraphe0(0)
                ReDim FrequencesArcsGraphe0(0)
                NbreModalitesArcsGraphe0 = 0

                item = CheckedItemIndices(nb) + 1
                ItemXY = CoadjacencesChoro(item)

                ' Both entries are tallied into the same list. An arc present in both ends with
                ' frequency 2, and an arc present in only one ends with frequency 1.
                TrierArcsGraphes(ItemXY, ArcsGraphe0, FrequencesArcsGraphe0, NbreModalitesArcsGraphe0)
                PositionSquelette2 = CheckedItemIndices(nc) + 1
                ArcsGrapheXY = CoadjacencesChoro(PositionSquelette2)
                TrierArcsGraphes(ArcsGrapheXY, ArcsGraphe0, FrequencesArcsGraphe0, NbreModalitesArcsGraphe0)
                ' nb and nc are zero-based and nb < nc, so the callee fills only the upper
                ' triangle of the matrix.
                ImprimerIndiceCoadjacence(ItemXY, ArcsGrapheXY, ArcsGraphe0, FrequencesArcsGraphe0, NbreModalitesArcsGraphe0, CheckedItemIndices(nb), CheckedItemIndices(nc), nb, nc, MatCoadjacences)

                Form6.RichTextBox1.Text += oneline
            Next
        Next

        S = ""
        S = RechercheResource("T0419") & vbCrLf & vbCrLf

        For nb As Long = 0 To NbreCartesSelectionnees - 1

            item = CheckedItemIndices(nb) + 1
            Coadjacences = CoadjacencesChoro(item)
            Position_1 = InStr(1, Coadjacences, "&") - 1
            Coadjacences = Mid(Coadjacences, 1, Position_1)
            S = S & "•" & Str(item) & " " & Coadjacences & vbCrLf

        Next
        Form6.RichTextBox1.Text += S & vbCrLf

        For nb As Long = 1 To NbreCartesSelectionnees

            For nc As Long = 1 To NbreCartesSelectionnees

                If nb = nc Then
                    MatCoadjacences(nb, nc) = 100
                End If

                ' When nb < nc, the upper value is copied into the lower cell. When nb > nc, the
                ' lower cell, already filled on an earlier row, is copied back onto the upper one,
                ' so both triangles end up equal.
                MatCoadjacences(nc, nb) = MatCoadjacences(nb, nc)

            Next
        Next

        S = ""

        For nb As Long = 1 To NbreCartesSelectionnees

            ' Str puts a leading space before non-negative numbers, which Mid strips. The padding
            ' makes each heading 7 characters wide; for example, entry 12 becomes five spaces plus
            ' "12". Only one- to three-digit numbers match a case.
            val = Mid(Str(MatCoadjacences(nb, 0)), 2)
            nMax = Len(val)

            Select Case nMax
                Case 1
                    S += "      " & val
                Case 2
                    S += "     " & val
                Case 3
                    S += "    " & val
            End Select

        Next

        Form6.RichTextBox1.Text += " " & S & vbCrLf

        For nb As Long = 1 To NbreCartesSelectionnees

            val = Mid(Str(MatCoadjacences(nb, 0)), 2)
            nMax = Len(val)

            Select Case nMax
                Case 1
                    S = "  " & val
                Case 2
                    S = " " & val
                Case 3
                    S = val
            End Select

            For nc As Long = 1 To NbreCartesSelectionnees
                ' Cells are padded to six characters. For example, 50 formats as "50.00" and gets
                ' one space, while 0 formats as "0.00" and gets two. With the separating space,
                ' each cell is 7 wide like the headings.
                val = Format(MatCoadjacences(nb, nc), "##0.00")
                nMax = Len(val)

                Select Case nMax
                    Case 4
                        val = "  " & val
                    Case 5
                        val = " " & val
                End Select

                ' Format follows the current culture, so a comma decimal separator is turned into
                ' a dot.
                val = Replace(val, ",", ".")
                S = S & " " & val
            Next

            Form6.RichTextBox1.Text += S & vbCrLf
        Next

    End Sub

    ''' <summary>
    ''' TexteArc1 and TexteArc2 are passed ByVal, so cutting them down to their labels leaves the
    ''' caller's strings unchanged. The positions are zero-based and are printed with 1 added.
    ''' </summary>
    Private Sub ImprimerIndiceCoadjacence(ByVal TexteArc1 As String, ByVal TexteArc2 As String, ByVal ListeArc As String(), ByVal FrequenceArcs() As Long, ByVal nModalitesArcs As Long, ByVal PositionSquelette1 As Long, ByVal PositionSquelette2 As Long, ByVal LigneIndice As Long, ByVal ColonneIndice As Long, ByRef MatIndicesAdjacence(,) As Double)
        Dim S As String
        Dim i As Long
        S = ""
        S = RechercheResource("T0007") & " :" & vbCrLf
        i = InStr(1, TexteArc1, "&") - 1
        TexteArc1 = Mid(TexteArc1, 1, i)
        S = S & "•" & Str(PositionSquelette1 + 1) & " " & TexteArc1 & vbCrLf
        i = InStr(1, TexteArc2, "&") - 1
        TexteArc2 = Mid(TexteArc2, 1, i)
        S = S & "•" & Str(PositionSquelette2 + 1) & " " & TexteArc2 & vbCrLf & vbCrLf

        Dim nCommunes As Long = 0
        Dim nDiff As Long = 0
        Dim NbreCartes As Long
        Dim IndiceAdjacence As Double
        For nb As Long = 1 To nModalitesArcs
            ' Frequency 1 counts arcs found in only one of the two entries, and frequency 2 counts
            ' arcs found in both. Any higher frequency, which comes from an arc repeated within
            ' one entry, is counted in neither.
            Select Case FrequenceArcs(nb)
                Case 1
                    nCommunes += 1
                Case 2
                    nDiff += 1
            End Select
        Next
        NbreCartes = nCommunes + nDiff
        ' The index is the percentage of distinct arcs shared by both entries. With arcs {a,b,c}
        ' and {b,c,d}, a and d have frequency 1 and b and c have frequency 2, giving 2 / 4 * 100 =
        ' 50. The / operator yields a Double, so nothing is truncated.
        IndiceAdjacence = Math.Round(nDiff / NbreCartes * 100, 2)
        S = S & RechercheResource("T0420") & " :" & Str(NbreCartes) & vbCrLf
        S = S & RechercheResource("T0421") & " :" & Str(nDiff) & vbCrLf
        S = S & RechercheResource("T0422") & " :" & Str(nCommunes) & vbCrLf
        S = S & RechercheResource("T0423") & " :" & Str(IndiceAdjacence) & vbCrLf

        ' Adding 1 skips past the heading row and column of the matrix.
        MatIndicesAdjacence(LigneIndice + 1, ColonneIndice + 1) = IndiceAdjacence

        Form6.RichTextBox1.Text += S & vbCrLf
    End Sub

    ''' <summary>
    ''' Expects text of the form label&amp;count#arc#arc#...#. It skips past the first "&amp;",
    ''' reads the count before the first "#", and then takes that many "#"-terminated arc strings.
    ''' Val yields 0 for a non-numeric count, which gives no arcs. If there are fewer "#" than the
    ''' count, InStr returns 0 and Mid raises an exception.
    ''' </summary>
    Private Sub TrierArcsGraphes(ByVal TexteArc As String, ByRef ListeArc() As String, ByRef FrequenceArcs() As Long, ByRef nModalitesArcs As Long)
        Dim Position_1, Position_2 As Long

        Dim NbreArcs, nb As Long
        Dim TexteArcTronque As String
        Dim ArcEnCours As Boolean

        Position_2 = InStr(1, TexteArc, "&") + 1
        TexteArc = Mid(TexteArc, Position_2)
        Position_1 = InStr(1, TexteArc, "#")
        NbreArcs = Val(Mid(TexteArc, 1, Position_1 - 1))
        TexteArc = Mid(TexteArc, Position_1 + 1)

        For nb = 1 To NbreArcs
            Position_1 = InStr(1, TexteArc, "#")
            TexteArcTronque = Mid(TexteArc, 1, Position_1 - 1)
            TexteArc = Mid(TexteArc, Position_1 + 1)
            ArcEnCours = False
            ' This is a linear search over the arcs gathered so far. Entries in the list are
            ' unique, so at most one matches.
            For nc As Long = 1 To nModalitesArcs
                If ListeArc(nc) = TexteArcTronque Then
                    FrequenceArcs(nc) += 1
                    ArcEnCours = True
                End If
            Next

            If ArcEnCours = False Then
                nModalitesArcs += 1
                ' The arrays grow by one for each new arc, and index 0 is never used.
                ReDim Preserve ListeArc(nModalitesArcs)
                ReDim Preserve FrequenceArcs(nModalitesArcs)
                ListeArc(nModalitesArcs) = TexteArcTronque
                FrequenceArcs(nModalitesArcs) = 1
            End If

        Next

    End Sub

End Module
