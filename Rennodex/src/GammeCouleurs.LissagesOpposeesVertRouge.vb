' Fills one row of the shared CouleurLissage_R, CouleurLissage_G and CouleurLissage_B arrays with
' a two-sided colour scale: greens for the first NclassesFroides classes, then pale yellow through
' orange to dark red for the rest. The class total comes from one of two NumericUpDown controls on
' Fform1. When GroupBox38 is enabled, the cold count is recounted from the boxes in Panel64;
' otherwise the NclassesFroides value already held is reused. Both sides are then sized by the
' larger count, one row of a fresh warm table and one row of a fresh cold table are filled from
' hard-coded RGB values, and both are copied into the palette row numbered by the class total.
' Warm shades go in rising column order after the cold positions, and cold shades go in reverse
' column order from position 1. Column 0 of that palette row is set to white.
Partial Module GAMMES_COULEURS

    ''' <summary>
    ''' Builds the two-sided palette for the class count currently set on the form. Classes with a
    ''' negative bound get greens, and the rest get yellow-to-red shades. The result is written into
    ''' row NclassesTotale of CouleurLissage_R, CouleurLissage_G and CouleurLissage_B.
    ''' </summary>
    Public Sub CouleurLissagesOpposeesVertRouge()

        ' NclassesTotale is re-read from the form on every call. NclassesFroides is not declared
        ' in this sub, so its value outlives the call, and the Else branch below depends on that.
        ' NumericUpDown.Value is a Decimal, and it is converted implicitly when stored in this
        ' Integer.
        Dim NclassesTotale As Integer
        ' When GroupBox38 is enabled, the class boxes in Panel64 decide how many classes are cold.
        ' Otherwise the total comes from NumericUpDown5 and the cold count is left as it is.
        If Fform1.GroupBox38.Enabled = True Then
            ' This is the total number of classes to colour, and it is also the palette row that
            ' will be written.
            NclassesTotale = Fform1.NumericUpDown22.Value
            ' The count restarts at zero on every call that reads the boxes, so classes from an
            ' earlier run are never added in.
            NclassesFroides = 0
            ' Every child control of Panel64 is read through late binding, whatever its type. Any
            ' control placed in that panel whose text starts with a negative number is counted as
            ' a cold class.
            For Each element In Fform1.Panel64.Controls
                ' Val reads only the leading number and takes the period as the decimal separator.
                ' An empty or non-numeric box reads as 0 and is not counted. Text such as "-0,5"
                ' stops at the comma, reads as zero and is not counted either.
                If Val(element.text) < 0 Then
                    ' Only the number of negative boxes matters, not which boxes they are or their
                    ' order in the panel. The cold classes always take the lowest palette
                    ' positions, 1 to NclassesFroides, wherever the negative boxes sit.
                    NclassesFroides = NclassesFroides + 1
                End If
            Next
            ' When no class bound is negative, half of the total is taken as cold. For example, 10
            ' classes gives 5 cold and 5 warm.
            If NclassesFroides = 0 Then NclassesFroides = NclassesTotale / 2
        Else
            ' On this branch NclassesFroides is not recomputed. The cold count left from the last
            ' time it was set is split against this total.
            NclassesTotale = Fform1.NumericUpDown5.Value
        End If
        ' NclassesPourGamme is the size of the larger side, and both sides take their shades from
        ' rows of that size. The smaller side uses only the lower, paler columns of its row, so a
        ' class the same number of steps from the boundary gets a similar shade depth on either
        ' side. For example, 10 classes with 3 cold gives 7 warm, so NclassesPourGamme is 7.
        Dim NclassesChaudes, NclassesPourGamme As Integer
        ' The warm side takes whatever the cold side leaves, so the two counts always add up to
        ' NclassesTotale.
        NclassesChaudes = NclassesTotale - NclassesFroides
        ' When both sides are equal, either branch gives the same value.
        If NclassesFroides > NclassesChaudes Then
            ' With 20 classes and 12 cold, this branch gives 12. The cold table is then row 12,
            ' and the warm table is row 13.
            NclassesPourGamme = NclassesFroides
        Else
            ' With 20 classes and 5 cold, the warm count of 15 wins, so the cold side reads only
            ' columns 1 to 5 of cold row 15. Because the larger side is picked, NclassesPourGamme
            ' is never below half of NclassesTotale.
            NclassesPourGamme = NclassesChaudes
        End If

        ' Every dimension runs from 0 to 20. The first index is the size of the table and the
        ' second is the shade step. Within a row, low columns are pale and high columns are dark.
        ' An NclassesTotale above 20 throws on the next line.
        Dim CouleurChaud_R(20, 20) As Integer, CouleurChaud_G(20, 20) As Integer, CouleurChaud_B(20, 20) As Integer
        CouleurChaud_R(NclassesTotale, 0) = 255
        CouleurChaud_G(NclassesTotale, 0) = 255
        CouleurChaud_B(NclassesTotale, 0) = 255
        ' The warm table is chosen by NclassesPourGamme + 1, not by NclassesPourGamme. That extra
        ' entry is the one the copy loop skips. With a bound of 20, a NclassesPourGamme of 20
        ' uses row 20 itself, and the copy then skips no entry.
        Dim LigneChaude As Integer = Math.Min(NclassesPourGamme + 1, 20)
        ' DecalageChaud is 1 for every NclassesPourGamme below 20 and 0 when it is 20. It is the
        ' column offset added to jj in the warm copy loop.
        Dim DecalageChaud As Integer = LigneChaude - NclassesPourGamme
        ' Only the branch matching LigneChaude runs, so a single row of the warm tables receives
        ' colours and every other row keeps the zeros it was allocated with.
        Select Case LigneChaude
            ' Each warm row runs from pale yellow through orange to dark red as the column rises.
            ' This row is used when NclassesPourGamme is 19.
            Case Is = 20
                ' Column 1 of row 20 is read only when NclassesPourGamme is 20, because
                ' DecalageChaud is then 0. When NclassesPourGamme is 19, reading starts at column
                ' 2, which is (255,255,179). Column 1 here is paler in blue than column 1 of the
                ' other warm rows.
                CouleurChaud_R(20, 1) = 255 : CouleurChaud_G(20, 1) = 255 : CouleurChaud_B(20, 1) = 217
                CouleurChaud_R(20, 2) = 255 : CouleurChaud_G(20, 2) = 255 : CouleurChaud_B(20, 2) = 179
                CouleurChaud_R(20, 3) = 255 : CouleurChaud_G(20, 3) = 255 : CouleurChaud_B(20, 3) = 153
                CouleurChaud_R(20, 4) = 255 : CouleurChaud_G(20, 4) = 255 : CouleurChaud_B(20, 4) = 102
                ' Blue reaches 0 at column 5. From here to column 13 only green falls, moving the
                ' shade from yellow through orange.
                CouleurChaud_R(20, 5) = 255 : CouleurChaud_G(20, 5) = 255 : CouleurChaud_B(20, 5) = 0
                CouleurChaud_R(20, 6) = 255 : CouleurChaud_G(20, 6) = 230 : CouleurChaud_B(20, 6) = 0
                CouleurChaud_R(20, 7) = 255 : CouleurChaud_G(20, 7) = 204 : CouleurChaud_B(20, 7) = 0
                CouleurChaud_R(20, 8) = 255 : CouleurChaud_G(20, 8) = 179 : CouleurChaud_B(20, 8) = 0
                CouleurChaud_R(20, 9) = 255 : CouleurChaud_G(20, 9) = 153 : CouleurChaud_B(20, 9) = 0
                CouleurChaud_R(20, 10) = 255 : CouleurChaud_G(20, 10) = 127 : CouleurChaud_B(20, 10) = 0
                CouleurChaud_R(20, 11) = 255 : CouleurChaud_G(20, 11) = 102 : CouleurChaud_B(20, 11) = 0
                CouleurChaud_R(20, 12) = 255 : CouleurChaud_G(20, 12) = 85 : CouleurChaud_B(20, 12) = 0
                CouleurChaud_R(20, 13) = 255 : CouleurChaud_G(20, 13) = 26 : CouleurChaud_B(20, 13) = 0
                ' From column 14 on, green stays at 0 and only red falls, from 240 down to 70,
                ' which gives the dark reds at the hot end.
                CouleurChaud_R(20, 14) = 240 : CouleurChaud_G(20, 14) = 0 : CouleurChaud_B(20, 14) = 0
                CouleurChaud_R(20, 15) = 217 : CouleurChaud_G(20, 15) = 0 : CouleurChaud_B(20, 15) = 0
                CouleurChaud_R(20, 16) = 191 : CouleurChaud_G(20, 16) = 0 : CouleurChaud_B(20, 16) = 0
                CouleurChaud_R(20, 17) = 140 : CouleurChaud_G(20, 17) = 0 : CouleurChaud_B(20, 17) = 0
                CouleurChaud_R(20, 18) = 115 : CouleurChaud_G(20, 18) = 0 : CouleurChaud_B(20, 18) = 0
                CouleurChaud_R(20, 19) = 89 : CouleurChaud_G(20, 19) = 0 : CouleurChaud_B(20, 19) = 0
                ' For 19 warm classes, jj runs from 1 to 19 and reads columns 2 to 20, so this
                ' dark red (70,0,0) becomes the last palette position.
                CouleurChaud_R(20, 20) = 70 : CouleurChaud_G(20, 20) = 0 : CouleurChaud_B(20, 20) = 0
            ' Row 19 serves NclassesPourGamme 18. For example, 20 classes with 2 cold leaves 18
            ' warm, so columns 2 to 19 fill positions 3 to 20, and the last position gets
            ' (70,0,0).
            Case Is = 19
                CouleurChaud_R(19, 1) = 255 : CouleurChaud_G(19, 1) = 255 : CouleurChaud_B(19, 1) = 179
                CouleurChaud_R(19, 2) = 255 : CouleurChaud_G(19, 2) = 255 : CouleurChaud_B(19, 2) = 153
                CouleurChaud_R(19, 3) = 255 : CouleurChaud_G(19, 3) = 255 : CouleurChaud_B(19, 3) = 102
                CouleurChaud_R(19, 4) = 255 : CouleurChaud_G(19, 4) = 255 : CouleurChaud_B(19, 4) = 0
                CouleurChaud_R(19, 5) = 255 : CouleurChaud_G(19, 5) = 230 : CouleurChaud_B(20, 5) = 0
                CouleurChaud_R(19, 6) = 255 : CouleurChaud_G(19, 6) = 204 : CouleurChaud_B(19, 6) = 0
                CouleurChaud_R(19, 7) = 255 : CouleurChaud_G(19, 7) = 179 : CouleurChaud_B(19, 7) = 0
                CouleurChaud_R(19, 8) = 255 : CouleurChaud_G(19, 8) = 153 : CouleurChaud_B(19, 8) = 0
                CouleurChaud_R(19, 9) = 255 : CouleurChaud_G(19, 9) = 127 : CouleurChaud_B(19, 9) = 0
                CouleurChaud_R(19, 10) = 255 : CouleurChaud_G(19, 10) = 102 : CouleurChaud_B(19, 10) = 0
                CouleurChaud_R(19, 11) = 255 : CouleurChaud_G(19, 11) = 85 : CouleurChaud_B(19, 11) = 0
                CouleurChaud_R(19, 12) = 255 : CouleurChaud_G(19, 12) = 26 : CouleurChaud_B(19, 12) = 0
                CouleurChaud_R(19, 13) = 240 : CouleurChaud_G(19, 13) = 0 : CouleurChaud_B(19, 13) = 0
                CouleurChaud_R(19, 14) = 217 : CouleurChaud_G(19, 14) = 0 : CouleurChaud_B(19, 14) = 0
                CouleurChaud_R(19, 15) = 191 : CouleurChaud_G(19, 15) = 0 : CouleurChaud_B(19, 15) = 0
                CouleurChaud_R(19, 16) = 140 : CouleurChaud_G(19, 16) = 0 : CouleurChaud_B(19, 16) = 0
                CouleurChaud_R(19, 17) = 115 : CouleurChaud_G(19, 17) = 0 : CouleurChaud_B(19, 17) = 0
                CouleurChaud_R(19, 18) = 89 : CouleurChaud_G(19, 18) = 0 : CouleurChaud_B(19, 18) = 0
                CouleurChaud_R(19, 19) = 70 : CouleurChaud_G(19, 19) = 0 : CouleurChaud_B(19, 19) = 0
            ' Row 18 serves NclassesPourGamme 17. With 20 classes and 17 cold, the 3 warm classes
            ' read only columns 2 to 4, giving (255,255,153), (255,255,102) and (255,255,0) at
            ' positions 18 to 20, which are all pale yellows.
            Case Is = 18
                CouleurChaud_R(18, 1) = 255 : CouleurChaud_G(18, 1) = 255 : CouleurChaud_B(18, 1) = 179
                CouleurChaud_R(18, 2) = 255 : CouleurChaud_G(18, 2) = 255 : CouleurChaud_B(18, 2) = 153
                CouleurChaud_R(18, 3) = 255 : CouleurChaud_G(18, 3) = 255 : CouleurChaud_B(18, 3) = 102
                CouleurChaud_R(18, 4) = 255 : CouleurChaud_G(18, 4) = 255 : CouleurChaud_B(18, 4) = 0
                CouleurChaud_R(18, 5) = 255 : CouleurChaud_G(18, 5) = 230 : CouleurChaud_B(18, 5) = 0
                CouleurChaud_R(18, 6) = 255 : CouleurChaud_G(18, 6) = 204 : CouleurChaud_B(18, 6) = 0
                CouleurChaud_R(18, 7) = 255 : CouleurChaud_G(18, 7) = 179 : CouleurChaud_B(18, 7) = 0
                CouleurChaud_R(18, 8) = 255 : CouleurChaud_G(18, 8) = 153 : CouleurChaud_B(18, 8) = 0
                CouleurChaud_R(18, 9) = 255 : CouleurChaud_G(18, 9) = 127 : CouleurChaud_B(18, 9) = 0
                CouleurChaud_R(18, 10) = 255 : CouleurChaud_G(18, 10) = 102 : CouleurChaud_B(18, 10) = 0
                CouleurChaud_R(18, 11) = 255 : CouleurChaud_G(18, 11) = 85 : CouleurChaud_B(18, 11) = 0
                CouleurChaud_R(18, 12) = 240 : CouleurChaud_G(18, 12) = 0 : CouleurChaud_B(18, 12) = 0
                CouleurChaud_R(18, 13) = 217 : CouleurChaud_G(18, 13) = 0 : CouleurChaud_B(18, 13) = 0
                CouleurChaud_R(18, 14) = 191 : CouleurChaud_G(18, 14) = 0 : CouleurChaud_B(18, 14) = 0
                CouleurChaud_R(18, 15) = 140 : CouleurChaud_G(18, 15) = 0 : CouleurChaud_B(18, 15) = 0
                CouleurChaud_R(18, 16) = 115 : CouleurChaud_G(18, 16) = 0 : CouleurChaud_B(18, 16) = 0
                CouleurChaud_R(18, 17) = 89 : CouleurChaud_G(18, 17) = 0 : CouleurChaud_B(18, 17) = 0
                CouleurChaud_R(18, 18) = 70 : CouleurChaud_G(18, 18) = 0 : CouleurChaud_B(18, 18) = 0
            ' Row 17 serves NclassesPourGamme 16. With 20 classes and 16 cold, columns 2 to 5 give
            ' (255,255,153), (255,255,102), (255,255,0) and (255,230,0) at positions 17 to 20.
            Case Is = 17
                CouleurChaud_R(17, 1) = 255 : CouleurChaud_G(17, 1) = 255 : CouleurChaud_B(17, 1) = 179
                CouleurChaud_R(17, 2) = 255 : CouleurChaud_G(17, 2) = 255 : CouleurChaud_B(17, 2) = 153
                CouleurChaud_R(17, 3) = 255 : CouleurChaud_G(17, 3) = 255 : CouleurChaud_B(17, 3) = 102
                CouleurChaud_R(17, 4) = 255 : CouleurChaud_G(17, 4) = 255 : CouleurChaud_B(17, 4) = 0
                CouleurChaud_R(17, 5) = 255 : CouleurChaud_G(17, 5) = 230 : CouleurChaud_B(17, 5) = 0
                CouleurChaud_R(17, 6) = 255 : CouleurChaud_G(17, 6) = 204 : CouleurChaud_B(17, 6) = 0
                CouleurChaud_R(17, 7) = 255 : CouleurChaud_G(17, 7) = 179 : CouleurChaud_B(17, 7) = 0
                CouleurChaud_R(17, 8) = 255 : CouleurChaud_G(17, 8) = 153 : CouleurChaud_B(17, 8) = 0
                CouleurChaud_R(17, 9) = 255 : CouleurChaud_G(17, 9) = 127 : CouleurChaud_B(17, 9) = 0
                CouleurChaud_R(17, 10) = 255 : CouleurChaud_G(17, 10) = 102 : CouleurChaud_B(17, 10) = 0
                CouleurChaud_R(17, 11) = 255 : CouleurChaud_G(17, 11) = 85 : CouleurChaud_B(17, 11) = 0
                CouleurChaud_R(17, 12) = 240 : CouleurChaud_G(17, 12) = 0 : CouleurChaud_B(17, 12) = 0
                CouleurChaud_R(17, 13) = 217 : CouleurChaud_G(17, 13) = 0 : CouleurChaud_B(17, 13) = 0
                CouleurChaud_R(17, 14) = 191 : CouleurChaud_G(17, 14) = 0 : CouleurChaud_B(17, 14) = 0
                CouleurChaud_R(17, 15) = 140 : CouleurChaud_G(17, 15) = 0 : CouleurChaud_B(17, 15) = 0
                CouleurChaud_R(17, 16) = 115 : CouleurChaud_G(17, 16) = 0 : CouleurChaud_B(17, 16) = 0
                CouleurChaud_R(17, 17) = 70 : CouleurChaud_G(17, 17) = 0 : CouleurChaud_B(17, 17) = 0
            ' Row 16 serves NclassesPourGamme 15. With 16 classes and 15 cold, the single warm
            ' class reads column 2, so position 16 gets (255,255,153).
            Case Is = 16
                CouleurChaud_R(16, 1) = 255 : CouleurChaud_G(16, 1) = 255 : CouleurChaud_B(16, 1) = 179
                CouleurChaud_R(16, 2) = 255 : CouleurChaud_G(16, 2) = 255 : CouleurChaud_B(16, 2) = 153
                CouleurChaud_R(16, 3) = 255 : CouleurChaud_G(16, 3) = 255 : CouleurChaud_B(16, 3) = 102
                CouleurChaud_R(16, 4) = 255 : CouleurChaud_G(16, 4) = 230 : CouleurChaud_B(16, 4) = 0
                CouleurChaud_R(16, 5) = 255 : CouleurChaud_G(16, 5) = 204 : CouleurChaud_B(16, 5) = 0
                CouleurChaud_R(16, 6) = 255 : CouleurChaud_G(16, 6) = 179 : CouleurChaud_B(16, 6) = 0
                CouleurChaud_R(16, 7) = 255 : CouleurChaud_G(16, 7) = 153 : CouleurChaud_B(16, 7) = 0
                CouleurChaud_R(16, 8) = 255 : CouleurChaud_G(16, 8) = 127 : CouleurChaud_B(16, 8) = 0
                CouleurChaud_R(16, 9) = 255 : CouleurChaud_G(16, 9) = 102 : CouleurChaud_B(16, 9) = 0
                CouleurChaud_R(16, 10) = 255 : CouleurChaud_G(16, 10) = 85 : CouleurChaud_B(16, 10) = 0
                CouleurChaud_R(16, 11) = 240 : CouleurChaud_G(16, 11) = 0 : CouleurChaud_B(16, 11) = 0
                CouleurChaud_R(16, 12) = 217 : CouleurChaud_G(16, 12) = 0 : CouleurChaud_B(16, 12) = 0
                CouleurChaud_R(16, 13) = 191 : CouleurChaud_G(16, 13) = 0 : CouleurChaud_B(16, 13) = 0
                CouleurChaud_R(16, 14) = 140 : CouleurChaud_G(16, 14) = 0 : CouleurChaud_B(16, 14) = 0
                CouleurChaud_R(16, 15) = 115 : CouleurChaud_G(16, 15) = 0 : CouleurChaud_B(16, 15) = 0
                CouleurChaud_R(16, 16) = 70 : CouleurChaud_G(16, 16) = 0 : CouleurChaud_B(16, 16) = 0
            ' Row 15 serves NclassesPourGamme 14. With 20 classes and 6 cold, the 14 warm classes
            ' read columns 2 to 15 into positions 7 to 20, ending on (70,0,0).
            Case Is = 15
                CouleurChaud_R(15, 1) = 255 : CouleurChaud_G(15, 1) = 255 : CouleurChaud_B(15, 1) = 179
                CouleurChaud_R(15, 2) = 255 : CouleurChaud_G(15, 2) = 255 : CouleurChaud_B(15, 2) = 153
                CouleurChaud_R(15, 3) = 255 : CouleurChaud_G(15, 3) = 255 : CouleurChaud_B(15, 3) = 102
                CouleurChaud_R(15, 4) = 255 : CouleurChaud_G(15, 4) = 230 : CouleurChaud_B(15, 4) = 0
                CouleurChaud_R(15, 5) = 255 : CouleurChaud_G(15, 5) = 204 : CouleurChaud_B(15, 5) = 0
                CouleurChaud_R(15, 6) = 255 : CouleurChaud_G(15, 6) = 179 : CouleurChaud_B(15, 6) = 0
                CouleurChaud_R(15, 7) = 255 : CouleurChaud_G(15, 7) = 153 : CouleurChaud_B(15, 7) = 0
                CouleurChaud_R(15, 8) = 255 : CouleurChaud_G(15, 8) = 127 : CouleurChaud_B(15, 8) = 0
                CouleurChaud_R(15, 9) = 255 : CouleurChaud_G(15, 9) = 102 : CouleurChaud_B(15, 9) = 0
                CouleurChaud_R(15, 10) = 255 : CouleurChaud_G(15, 10) = 85 : CouleurChaud_B(15, 10) = 0
                CouleurChaud_R(15, 11) = 240 : CouleurChaud_G(15, 11) = 0 : CouleurChaud_B(15, 11) = 0
                CouleurChaud_R(15, 12) = 217 : CouleurChaud_G(15, 12) = 0 : CouleurChaud_B(15, 12) = 0
                CouleurChaud_R(15, 13) = 191 : CouleurChaud_G(15, 13) = 0 : CouleurChaud_B(15, 13) = 0
                CouleurChaud_R(15, 14) = 115 : CouleurChaud_G(15, 14) = 0 : CouleurChaud_B(15, 14) = 0
                CouleurChaud_R(15, 15) = 70 : CouleurChaud_G(15, 15) = 0 : CouleurChaud_B(15, 15) = 0
            ' Row 14 serves NclassesPourGamme 13. With 20 classes and 7 cold, columns 2 to 14 fill
            ' positions 8 to 20. The first warm shade is (255,255,153) and the last is (70,0,0).
            Case Is = 14
                CouleurChaud_R(14, 1) = 255 : CouleurChaud_G(14, 1) = 255 : CouleurChaud_B(14, 1) = 179
                CouleurChaud_R(14, 2) = 255 : CouleurChaud_G(14, 2) = 255 : CouleurChaud_B(14, 2) = 153
                CouleurChaud_R(14, 3) = 255 : CouleurChaud_G(14, 3) = 255 : CouleurChaud_B(14, 3) = 102
                CouleurChaud_R(14, 4) = 255 : CouleurChaud_G(14, 4) = 230 : CouleurChaud_B(14, 4) = 0
                CouleurChaud_R(14, 5) = 255 : CouleurChaud_G(14, 5) = 204 : CouleurChaud_B(14, 5) = 0
                CouleurChaud_R(14, 6) = 255 : CouleurChaud_G(14, 6) = 179 : CouleurChaud_B(14, 6) = 0
                CouleurChaud_R(14, 7) = 255 : CouleurChaud_G(14, 7) = 127 : CouleurChaud_B(14, 7) = 0
                CouleurChaud_R(14, 8) = 255 : CouleurChaud_G(14, 8) = 102 : CouleurChaud_B(14, 8) = 0
                CouleurChaud_R(14, 9) = 255 : CouleurChaud_G(14, 9) = 85 : CouleurChaud_B(14, 9) = 0
                CouleurChaud_R(14, 10) = 240 : CouleurChaud_G(14, 10) = 0 : CouleurChaud_B(14, 10) = 0
                CouleurChaud_R(14, 11) = 217 : CouleurChaud_G(14, 11) = 0 : CouleurChaud_B(14, 11) = 0
                CouleurChaud_R(14, 12) = 191 : CouleurChaud_G(14, 12) = 0 : CouleurChaud_B(14, 12) = 0
                CouleurChaud_R(14, 13) = 115 : CouleurChaud_G(14, 13) = 0 : CouleurChaud_B(14, 13) = 0
                CouleurChaud_R(14, 14) = 70 : CouleurChaud_G(14, 14) = 0 : CouleurChaud_B(14, 14) = 0
            ' Row 13 serves NclassesPourGamme 12. With 20 classes and 8 cold, columns 2 to 13 fill
            ' positions 9 to 20, starting from (255,255,102) because column 1 is skipped.
            Case Is = 13
                CouleurChaud_R(13, 1) = 255 : CouleurChaud_G(13, 1) = 255 : CouleurChaud_B(13, 1) = 179
                CouleurChaud_R(13, 2) = 255 : CouleurChaud_G(13, 2) = 255 : CouleurChaud_B(13, 2) = 102
                CouleurChaud_R(13, 3) = 255 : CouleurChaud_G(13, 3) = 230 : CouleurChaud_B(13, 3) = 0
                CouleurChaud_R(13, 4) = 255 : CouleurChaud_G(13, 4) = 204 : CouleurChaud_B(13, 4) = 0
                CouleurChaud_R(13, 5) = 255 : CouleurChaud_G(13, 5) = 179 : CouleurChaud_B(13, 5) = 0
                CouleurChaud_R(13, 6) = 255 : CouleurChaud_G(13, 6) = 127 : CouleurChaud_B(13, 6) = 0
                CouleurChaud_R(13, 7) = 255 : CouleurChaud_G(13, 7) = 102 : CouleurChaud_B(13, 7) = 0
                CouleurChaud_R(13, 8) = 255 : CouleurChaud_G(13, 8) = 85 : CouleurChaud_B(13, 8) = 0
                CouleurChaud_R(13, 9) = 240 : CouleurChaud_G(13, 9) = 0 : CouleurChaud_B(13, 9) = 0
                CouleurChaud_R(13, 10) = 217 : CouleurChaud_G(13, 10) = 0 : CouleurChaud_B(13, 10) = 0
                CouleurChaud_R(13, 11) = 191 : CouleurChaud_G(13, 11) = 0 : CouleurChaud_B(13, 11) = 0
                CouleurChaud_R(13, 12) = 115 : CouleurChaud_G(13, 12) = 0 : CouleurChaud_B(13, 12) = 0
                CouleurChaud_R(13, 13) = 70 : CouleurChaud_G(13, 13) = 0 : CouleurChaud_B(13, 13) = 0
            ' Row 12 serves NclassesPourGamme 11. With 20 classes and 11 cold, the 9 warm classes
            ' read columns 2 to 10 into positions 12 to 20. The scale stops at (191,0,0), and the
            ' two darkest entries of the row go unread.
            Case Is = 12
                CouleurChaud_R(12, 1) = 255 : CouleurChaud_G(12, 1) = 255 : CouleurChaud_B(12, 1) = 179
                CouleurChaud_R(12, 2) = 255 : CouleurChaud_G(12, 2) = 255 : CouleurChaud_B(12, 2) = 102
                CouleurChaud_R(12, 3) = 255 : CouleurChaud_G(12, 3) = 230 : CouleurChaud_B(12, 3) = 0
                CouleurChaud_R(12, 4) = 255 : CouleurChaud_G(12, 4) = 204 : CouleurChaud_B(12, 4) = 0
                CouleurChaud_R(12, 5) = 255 : CouleurChaud_G(12, 5) = 179 : CouleurChaud_B(12, 5) = 0
                CouleurChaud_R(12, 6) = 255 : CouleurChaud_G(12, 6) = 127 : CouleurChaud_B(12, 6) = 0
                CouleurChaud_R(12, 7) = 255 : CouleurChaud_G(12, 7) = 102 : CouleurChaud_B(12, 7) = 0
                CouleurChaud_R(12, 8) = 255 : CouleurChaud_G(12, 8) = 85 : CouleurChaud_B(12, 8) = 0
                CouleurChaud_R(12, 9) = 240 : CouleurChaud_G(12, 9) = 0 : CouleurChaud_B(12, 9) = 0
                CouleurChaud_R(12, 10) = 191 : CouleurChaud_G(12, 10) = 0 : CouleurChaud_B(12, 10) = 0
                CouleurChaud_R(12, 11) = 115 : CouleurChaud_G(12, 11) = 0 : CouleurChaud_B(12, 11) = 0
                CouleurChaud_R(12, 12) = 70 : CouleurChaud_G(12, 12) = 0 : CouleurChaud_B(12, 12) = 0
            ' Row 11 serves NclassesPourGamme 10. With 20 classes and no negative bound, the
            ' halving gives 10 cold and 10 warm. Columns 2 to 11 then fill positions 11 to 20,
            ' running from (255,255,102) to (70,0,0).
            Case Is = 11
                CouleurChaud_R(11, 1) = 255 : CouleurChaud_G(11, 1) = 255 : CouleurChaud_B(11, 1) = 179
                CouleurChaud_R(11, 2) = 255 : CouleurChaud_G(11, 2) = 255 : CouleurChaud_B(11, 2) = 102
                CouleurChaud_R(11, 3) = 255 : CouleurChaud_G(11, 3) = 230 : CouleurChaud_B(11, 3) = 0
                CouleurChaud_R(11, 4) = 255 : CouleurChaud_G(11, 4) = 204 : CouleurChaud_B(11, 4) = 0
                CouleurChaud_R(11, 5) = 255 : CouleurChaud_G(11, 5) = 179 : CouleurChaud_B(11, 5) = 0
                CouleurChaud_R(11, 6) = 255 : CouleurChaud_G(11, 6) = 127 : CouleurChaud_B(11, 6) = 0
                CouleurChaud_R(11, 7) = 255 : CouleurChaud_G(11, 7) = 85 : CouleurChaud_B(11, 7) = 0
                CouleurChaud_R(11, 8) = 240 : CouleurChaud_G(11, 8) = 0 : CouleurChaud_B(11, 8) = 0
                CouleurChaud_R(11, 9) = 191 : CouleurChaud_G(11, 9) = 0 : CouleurChaud_B(11, 9) = 0
                CouleurChaud_R(11, 10) = 115 : CouleurChaud_G(11, 10) = 0 : CouleurChaud_B(11, 10) = 0
                CouleurChaud_R(11, 11) = 70 : CouleurChaud_G(11, 11) = 0 : CouleurChaud_B(11, 11) = 0
            ' Row 10 serves NclassesPourGamme 9. For 18 classes split 9 and 9, columns 2 to 10
            ' fill positions 10 to 18, from (255,255,102) to (70,0,0).
            Case Is = 10
                CouleurChaud_R(10, 1) = 255 : CouleurChaud_G(10, 1) = 255 : CouleurChaud_B(10, 1) = 179
                CouleurChaud_R(10, 2) = 255 : CouleurChaud_G(10, 2) = 255 : CouleurChaud_B(10, 2) = 102
                CouleurChaud_R(10, 3) = 255 : CouleurChaud_G(10, 3) = 230 : CouleurChaud_B(10, 3) = 0
                CouleurChaud_R(10, 4) = 255 : CouleurChaud_G(10, 4) = 179 : CouleurChaud_B(10, 4) = 0
                CouleurChaud_R(10, 5) = 255 : CouleurChaud_G(10, 5) = 127 : CouleurChaud_B(10, 5) = 0
                CouleurChaud_R(10, 6) = 255 : CouleurChaud_G(10, 6) = 85 : CouleurChaud_B(10, 6) = 0
                CouleurChaud_R(10, 7) = 240 : CouleurChaud_G(10, 7) = 0 : CouleurChaud_B(10, 7) = 0
                CouleurChaud_R(10, 8) = 191 : CouleurChaud_G(10, 8) = 0 : CouleurChaud_B(10, 8) = 0
                CouleurChaud_R(10, 9) = 115 : CouleurChaud_G(10, 9) = 0 : CouleurChaud_B(10, 9) = 0
                CouleurChaud_R(10, 10) = 70 : CouleurChaud_G(10, 10) = 0 : CouleurChaud_B(10, 10) = 0
            ' Row 9 serves NclassesPourGamme 8. For 16 classes split 8 and 8, columns 2 to 9 fill
            ' positions 9 to 16, and the last position gets (70,0,0).
            Case Is = 9
                CouleurChaud_R(9, 1) = 255 : CouleurChaud_G(9, 1) = 255 : CouleurChaud_B(9, 1) = 179
                CouleurChaud_R(9, 2) = 255 : CouleurChaud_G(9, 2) = 255 : CouleurChaud_B(9, 2) = 102
                CouleurChaud_R(9, 3) = 255 : CouleurChaud_G(9, 3) = 230 : CouleurChaud_B(9, 3) = 0
                CouleurChaud_R(9, 4) = 255 : CouleurChaud_G(9, 4) = 179 : CouleurChaud_B(9, 4) = 0
                CouleurChaud_R(9, 5) = 255 : CouleurChaud_G(9, 5) = 127 : CouleurChaud_B(9, 5) = 0
                CouleurChaud_R(9, 6) = 240 : CouleurChaud_G(9, 6) = 0 : CouleurChaud_B(9, 6) = 0
                CouleurChaud_R(9, 7) = 191 : CouleurChaud_G(9, 7) = 0 : CouleurChaud_B(9, 7) = 0
                CouleurChaud_R(9, 8) = 115 : CouleurChaud_G(9, 8) = 0 : CouleurChaud_B(9, 8) = 0
                CouleurChaud_R(9, 9) = 70 : CouleurChaud_G(9, 9) = 0 : CouleurChaud_B(9, 9) = 0
            ' Row 8 serves NclassesPourGamme 7 and stops at column 8. For 14 classes split 7 and
            ' 7, columns 2 to 8 fill positions 8 to 14, so the darkest warm shade used is
            ' (115,0,0).
            Case Is = 8
                CouleurChaud_R(8, 1) = 255 : CouleurChaud_G(8, 1) = 255 : CouleurChaud_B(8, 1) = 179
                CouleurChaud_R(8, 2) = 255 : CouleurChaud_G(8, 2) = 255 : CouleurChaud_B(8, 2) = 102
                CouleurChaud_R(8, 3) = 255 : CouleurChaud_G(8, 3) = 230 : CouleurChaud_B(8, 3) = 0
                CouleurChaud_R(8, 4) = 255 : CouleurChaud_G(8, 4) = 179 : CouleurChaud_B(8, 4) = 0
                CouleurChaud_R(8, 5) = 255 : CouleurChaud_G(8, 5) = 127 : CouleurChaud_B(8, 5) = 0
                CouleurChaud_R(8, 6) = 240 : CouleurChaud_G(8, 6) = 0 : CouleurChaud_B(8, 6) = 0
                CouleurChaud_R(8, 7) = 191 : CouleurChaud_G(8, 7) = 0 : CouleurChaud_B(8, 7) = 0
                CouleurChaud_R(8, 8) = 115 : CouleurChaud_G(8, 8) = 0 : CouleurChaud_B(8, 8) = 0
            ' Row 7 serves NclassesPourGamme 6. For 12 classes split 6 and 6, positions 7 to 12
            ' get (255,255,102), (255,230,0), (255,179,0), (255,127,0), (240,0,0) and (191,0,0).
            Case Is = 7
                CouleurChaud_R(7, 1) = 255 : CouleurChaud_G(7, 1) = 255 : CouleurChaud_B(7, 1) = 179
                CouleurChaud_R(7, 2) = 255 : CouleurChaud_G(7, 2) = 255 : CouleurChaud_B(7, 2) = 102
                CouleurChaud_R(7, 3) = 255 : CouleurChaud_G(7, 3) = 230 : CouleurChaud_B(7, 3) = 0
                CouleurChaud_R(7, 4) = 255 : CouleurChaud_G(7, 4) = 179 : CouleurChaud_B(7, 4) = 0
                CouleurChaud_R(7, 5) = 255 : CouleurChaud_G(7, 5) = 127 : CouleurChaud_B(7, 5) = 0
                CouleurChaud_R(7, 6) = 240 : CouleurChaud_G(7, 6) = 0 : CouleurChaud_B(7, 6) = 0
                CouleurChaud_R(7, 7) = 191 : CouleurChaud_G(7, 7) = 0 : CouleurChaud_B(7, 7) = 0
            ' Row 6 serves NclassesPourGamme 5. For 10 classes split 5 and 5, positions 6 to 10
            ' get (255,255,0), (255,204,0), (255,127,0), (255,0,0) and (191,0,0). Pure yellow
            ' comes first because column 1 is skipped.
            Case Is = 6
                CouleurChaud_R(6, 1) = 255 : CouleurChaud_G(6, 1) = 255 : CouleurChaud_B(6, 1) = 179
                CouleurChaud_R(6, 2) = 255 : CouleurChaud_G(6, 2) = 255 : CouleurChaud_B(6, 2) = 0
                CouleurChaud_R(6, 3) = 255 : CouleurChaud_G(6, 3) = 204 : CouleurChaud_B(6, 3) = 0
                CouleurChaud_R(6, 4) = 255 : CouleurChaud_G(6, 4) = 127 : CouleurChaud_B(6, 4) = 0
                CouleurChaud_R(6, 5) = 255 : CouleurChaud_G(6, 5) = 0 : CouleurChaud_B(6, 5) = 0
                CouleurChaud_R(6, 6) = 191 : CouleurChaud_G(6, 6) = 0 : CouleurChaud_B(6, 6) = 0
            ' Row 5 serves NclassesPourGamme 4. For 8 classes split 4 and 4, positions 5 to 8 get
            ' (255,255,0), (255,204,0), (255,127,0) and (240,0,0).
            Case Is = 5
                CouleurChaud_R(5, 1) = 255 : CouleurChaud_G(5, 1) = 255 : CouleurChaud_B(5, 1) = 179
                CouleurChaud_R(5, 2) = 255 : CouleurChaud_G(5, 2) = 255 : CouleurChaud_B(5, 2) = 0
                CouleurChaud_R(5, 3) = 255 : CouleurChaud_G(5, 3) = 204 : CouleurChaud_B(5, 3) = 0
                CouleurChaud_R(5, 4) = 255 : CouleurChaud_G(5, 4) = 127 : CouleurChaud_B(5, 4) = 0
                CouleurChaud_R(5, 5) = 240 : CouleurChaud_G(5, 5) = 0 : CouleurChaud_B(5, 5) = 0
            ' Row 4 serves NclassesPourGamme 3. For 6 classes split 3 and 3, column 1 (255,255,0)
            ' is skipped, and positions 4 to 6 get (255,204,0), (255,127,0) and (240,0,0).
            Case Is = 4
                CouleurChaud_R(4, 1) = 255 : CouleurChaud_G(4, 1) = 255 : CouleurChaud_B(4, 1) = 0
                CouleurChaud_R(4, 2) = 255 : CouleurChaud_G(4, 2) = 204 : CouleurChaud_B(4, 2) = 0
                CouleurChaud_R(4, 3) = 255 : CouleurChaud_G(4, 3) = 127 : CouleurChaud_B(4, 3) = 0
                CouleurChaud_R(4, 4) = 240 : CouleurChaud_G(4, 4) = 0 : CouleurChaud_B(4, 4) = 0
            ' Row 3 serves NclassesPourGamme 2. For 4 classes split 2 and 2, positions 3 and 4 get
            ' (255,127,0) and (240,0,0).
            Case Is = 3
                CouleurChaud_R(3, 1) = 255 : CouleurChaud_G(3, 1) = 255 : CouleurChaud_B(3, 1) = 0
                CouleurChaud_R(3, 2) = 255 : CouleurChaud_G(3, 2) = 127 : CouleurChaud_B(3, 2) = 0
                CouleurChaud_R(3, 3) = 240 : CouleurChaud_G(3, 3) = 0 : CouleurChaud_B(3, 3) = 0
            ' Row 2 serves NclassesPourGamme 1, which happens only with 1 or 2 classes. For 2
            ' classes split 1 and 1, position 2 gets column 2, (255,26,0). Column 1 of this row is
            ' not reached, because NclassesChaudes is at most 1 and DecalageChaud is 1.
            Case Is = 2
                CouleurChaud_R(2, 1) = 255 : CouleurChaud_G(2, 1) = 255 : CouleurChaud_B(2, 1) = 0
                CouleurChaud_R(2, 2) = 255 : CouleurChaud_G(2, 2) = 26 : CouleurChaud_B(2, 2) = 0
            ' This row is only selected when NclassesPourGamme is 0, which means there are no
            ' classes and nothing is copied from it.
            Case Is = 1
                CouleurChaud_R(1, 1) = 255 : CouleurChaud_G(1, 1) = 26 : CouleurChaud_B(1, 1) = 0
        End Select


        ' Like the warm tables, these are allocated zero-filled on every call. Any entry that the
        ' chosen branch leaves unset reads as 0, not as a colour left from an earlier call.
        Dim CouleurFroid_R(20, 20) As Integer, CouleurFroid_G(20, 20) As Integer, CouleurFroid_B(20, 20) As Integer
        CouleurFroid_R(NclassesTotale, 0) = 255
        CouleurFroid_G(NclassesTotale, 0) = 255
        CouleurFroid_B(NclassesTotale, 0) = 255
        ' Unlike the warm table, the cold table is chosen by NclassesPourGamme itself, and only
        ' columns 1 to NclassesFroides are read.
        Select Case NclassesPourGamme
            ' Each cold row runs from pale yellow-green to dark green as the column rises.
            Case Is = 20
                ' Row 20 is chosen only when NclassesPourGamme is 20. If all 20 classes are cold,
                ' columns 20 down to 1 fill positions 1 to 20, from (0,40,10) to (255,255,170). If
                ' all 20 are warm, the cold loop does not run.
                CouleurFroid_R(20, 1) = 255 : CouleurFroid_G(20, 1) = 255 : CouleurFroid_B(20, 1) = 170
                CouleurFroid_R(20, 2) = 240 : CouleurFroid_G(20, 2) = 255 : CouleurFroid_B(20, 2) = 150
                CouleurFroid_R(20, 3) = 230 : CouleurFroid_G(20, 3) = 250 : CouleurFroid_B(20, 3) = 120
                CouleurFroid_R(20, 4) = 220 : CouleurFroid_G(20, 4) = 240 : CouleurFroid_B(20, 4) = 130
                CouleurFroid_R(20, 5) = 210 : CouleurFroid_G(20, 5) = 240 : CouleurFroid_B(20, 5) = 110
                CouleurFroid_R(20, 6) = 200 : CouleurFroid_G(20, 6) = 240 : CouleurFroid_B(20, 6) = 110
                CouleurFroid_R(20, 7) = 180 : CouleurFroid_G(20, 7) = 220 : CouleurFroid_B(20, 7) = 110
                CouleurFroid_R(20, 8) = 170 : CouleurFroid_G(20, 8) = 210 : CouleurFroid_B(20, 8) = 100
                CouleurFroid_R(20, 9) = 150 : CouleurFroid_G(20, 9) = 200 : CouleurFroid_B(20, 9) = 100
                CouleurFroid_R(20, 10) = 130 : CouleurFroid_G(20, 10) = 200 : CouleurFroid_B(20, 10) = 100
                CouleurFroid_R(20, 11) = 110 : CouleurFroid_G(20, 11) = 200 : CouleurFroid_B(20, 11) = 100
                CouleurFroid_R(20, 12) = 100 : CouleurFroid_G(20, 12) = 190 : CouleurFroid_B(20, 12) = 100
                CouleurFroid_R(20, 13) = 70 : CouleurFroid_G(20, 13) = 170 : CouleurFroid_B(20, 13) = 70
                CouleurFroid_R(20, 14) = 30 : CouleurFroid_G(20, 14) = 150 : CouleurFroid_B(20, 14) = 50
                CouleurFroid_R(20, 15) = 30 : CouleurFroid_G(20, 15) = 130 : CouleurFroid_B(20, 15) = 30
                CouleurFroid_R(20, 16) = 20 : CouleurFroid_G(20, 16) = 110 : CouleurFroid_B(20, 16) = 30
                CouleurFroid_R(20, 17) = 10 : CouleurFroid_G(20, 17) = 90 : CouleurFroid_B(20, 17) = 30
                CouleurFroid_R(20, 18) = 0 : CouleurFroid_G(20, 18) = 80 : CouleurFroid_B(20, 18) = 30
                CouleurFroid_R(20, 19) = 0 : CouleurFroid_G(20, 19) = 70 : CouleurFroid_B(20, 19) = 30
                CouleurFroid_R(20, 20) = 0 : CouleurFroid_G(20, 20) = 40 : CouleurFroid_B(20, 20) = 10
            ' Row 19 is used when one side has 19 classes. With 20 classes and 19 cold, positions
            ' 1 to 19 run from (0,40,10) to (255,255,170), and warm row 20 column 2,
            ' (255,255,179), fills position 20.
            Case Is = 19
                CouleurFroid_R(19, 1) = 255 : CouleurFroid_G(19, 1) = 255 : CouleurFroid_B(19, 1) = 170
                CouleurFroid_R(19, 2) = 240 : CouleurFroid_G(19, 2) = 255 : CouleurFroid_B(19, 2) = 150
                CouleurFroid_R(19, 3) = 230 : CouleurFroid_G(19, 3) = 250 : CouleurFroid_B(19, 3) = 120
                CouleurFroid_R(19, 4) = 220 : CouleurFroid_G(19, 4) = 240 : CouleurFroid_B(19, 4) = 130
                CouleurFroid_R(19, 5) = 210 : CouleurFroid_G(19, 5) = 240 : CouleurFroid_B(19, 5) = 110
                CouleurFroid_R(19, 6) = 200 : CouleurFroid_G(19, 6) = 240 : CouleurFroid_B(19, 6) = 110
                CouleurFroid_R(19, 7) = 180 : CouleurFroid_G(19, 7) = 220 : CouleurFroid_B(19, 7) = 110
                CouleurFroid_R(19, 8) = 170 : CouleurFroid_G(19, 8) = 210 : CouleurFroid_B(19, 8) = 100
                CouleurFroid_R(19, 9) = 150 : CouleurFroid_G(19, 9) = 200 : CouleurFroid_B(19, 9) = 100
                CouleurFroid_R(19, 10) = 130 : CouleurFroid_G(19, 10) = 200 : CouleurFroid_B(19, 10) = 100
                CouleurFroid_R(19, 11) = 110 : CouleurFroid_G(19, 11) = 200 : CouleurFroid_B(19, 11) = 100
                CouleurFroid_R(19, 12) = 100 : CouleurFroid_G(19, 12) = 190 : CouleurFroid_B(19, 12) = 100
                CouleurFroid_R(19, 13) = 70 : CouleurFroid_G(19, 13) = 170 : CouleurFroid_B(19, 13) = 70
                CouleurFroid_R(19, 14) = 30 : CouleurFroid_G(19, 14) = 150 : CouleurFroid_B(19, 14) = 50
                CouleurFroid_R(19, 15) = 30 : CouleurFroid_G(19, 15) = 130 : CouleurFroid_B(19, 15) = 30
                CouleurFroid_R(19, 16) = 20 : CouleurFroid_G(19, 16) = 110 : CouleurFroid_B(19, 16) = 30
                CouleurFroid_R(19, 17) = 10 : CouleurFroid_G(19, 17) = 90 : CouleurFroid_B(19, 17) = 30
                CouleurFroid_R(19, 18) = 0 : CouleurFroid_G(19, 18) = 70 : CouleurFroid_B(19, 18) = 30
                CouleurFroid_R(19, 19) = 0 : CouleurFroid_G(19, 19) = 40 : CouleurFroid_B(19, 19) = 10
            ' Row 18 is used when NclassesPourGamme is 18. With 20 classes and 2 cold, the
            ' reversed copy puts column 2, (240,255,150), at position 1 and column 1,
            ' (255,255,170), at position 2.
            Case Is = 18
                CouleurFroid_R(18, 1) = 255 : CouleurFroid_G(18, 1) = 255 : CouleurFroid_B(18, 1) = 170
                CouleurFroid_R(18, 2) = 240 : CouleurFroid_G(18, 2) = 255 : CouleurFroid_B(18, 2) = 150
                CouleurFroid_R(18, 3) = 230 : CouleurFroid_G(18, 3) = 250 : CouleurFroid_B(18, 3) = 120
                CouleurFroid_R(18, 4) = 210 : CouleurFroid_G(18, 4) = 240 : CouleurFroid_B(18, 4) = 110
                CouleurFroid_R(18, 5) = 200 : CouleurFroid_G(18, 5) = 240 : CouleurFroid_B(18, 5) = 110
                CouleurFroid_R(18, 6) = 180 : CouleurFroid_G(18, 6) = 220 : CouleurFroid_B(18, 6) = 110
                CouleurFroid_R(18, 7) = 170 : CouleurFroid_G(18, 7) = 210 : CouleurFroid_B(18, 7) = 100
                CouleurFroid_R(18, 8) = 150 : CouleurFroid_G(18, 8) = 200 : CouleurFroid_B(18, 8) = 100
                CouleurFroid_R(18, 9) = 130 : CouleurFroid_G(18, 9) = 200 : CouleurFroid_B(18, 9) = 100
                CouleurFroid_R(18, 10) = 110 : CouleurFroid_G(18, 10) = 200 : CouleurFroid_B(18, 10) = 100
                CouleurFroid_R(18, 11) = 100 : CouleurFroid_G(18, 11) = 190 : CouleurFroid_B(18, 11) = 100
                CouleurFroid_R(18, 12) = 70 : CouleurFroid_G(18, 12) = 170 : CouleurFroid_B(18, 12) = 70
                CouleurFroid_R(18, 13) = 30 : CouleurFroid_G(18, 13) = 150 : CouleurFroid_B(18, 13) = 50
                CouleurFroid_R(18, 14) = 30 : CouleurFroid_G(18, 14) = 130 : CouleurFroid_B(18, 14) = 30
                CouleurFroid_R(18, 15) = 20 : CouleurFroid_G(18, 15) = 110 : CouleurFroid_B(18, 15) = 30
                CouleurFroid_R(18, 16) = 10 : CouleurFroid_G(18, 16) = 90 : CouleurFroid_B(18, 16) = 30
                CouleurFroid_R(18, 17) = 0 : CouleurFroid_G(18, 17) = 70 : CouleurFroid_B(18, 17) = 30
                CouleurFroid_R(18, 18) = 0 : CouleurFroid_G(18, 18) = 40 : CouleurFroid_B(18, 18) = 10
            ' Row 17 is used when NclassesPourGamme is 17. With 20 classes and 17 cold, the whole
            ' row is read in reverse, so position 1 gets (0,40,10) and position 17 gets
            ' (255,255,170).
            Case Is = 17
                CouleurFroid_R(17, 1) = 255 : CouleurFroid_G(17, 1) = 255 : CouleurFroid_B(17, 1) = 170
                CouleurFroid_R(17, 2) = 230 : CouleurFroid_G(17, 2) = 250 : CouleurFroid_B(17, 2) = 120
                CouleurFroid_R(17, 3) = 210 : CouleurFroid_G(17, 3) = 240 : CouleurFroid_B(17, 3) = 110
                CouleurFroid_R(17, 4) = 200 : CouleurFroid_G(17, 4) = 240 : CouleurFroid_B(17, 4) = 110
                CouleurFroid_R(17, 5) = 180 : CouleurFroid_G(17, 5) = 220 : CouleurFroid_B(17, 5) = 110
                CouleurFroid_R(17, 6) = 170 : CouleurFroid_G(17, 6) = 210 : CouleurFroid_B(17, 6) = 100
                CouleurFroid_R(17, 7) = 150 : CouleurFroid_G(17, 7) = 200 : CouleurFroid_B(17, 7) = 100
                CouleurFroid_R(17, 8) = 130 : CouleurFroid_G(17, 8) = 200 : CouleurFroid_B(17, 8) = 100
                CouleurFroid_R(17, 9) = 110 : CouleurFroid_G(17, 9) = 200 : CouleurFroid_B(17, 9) = 100
                CouleurFroid_R(17, 10) = 100 : CouleurFroid_G(17, 10) = 190 : CouleurFroid_B(17, 10) = 100
                CouleurFroid_R(17, 11) = 70 : CouleurFroid_G(17, 11) = 170 : CouleurFroid_B(17, 11) = 70
                CouleurFroid_R(17, 12) = 30 : CouleurFroid_G(17, 12) = 150 : CouleurFroid_B(17, 12) = 50
                CouleurFroid_R(17, 13) = 30 : CouleurFroid_G(17, 13) = 130 : CouleurFroid_B(17, 13) = 30
                CouleurFroid_R(17, 14) = 20 : CouleurFroid_G(17, 14) = 110 : CouleurFroid_B(17, 14) = 30
                CouleurFroid_R(17, 15) = 10 : CouleurFroid_G(17, 15) = 90 : CouleurFroid_B(17, 15) = 30
                CouleurFroid_R(17, 16) = 0 : CouleurFroid_G(17, 16) = 70 : CouleurFroid_B(17, 16) = 30
                CouleurFroid_R(17, 17) = 0 : CouleurFroid_G(17, 17) = 40 : CouleurFroid_B(17, 17) = 10
            ' Row 16 is used when NclassesPourGamme is 16. With 20 classes and 4 cold, columns 4
            ' to 1 fill positions 1 to 4, from (200,240,110) to (255,255,170), and none of the
            ' darker greens appear.
            Case Is = 16
                CouleurFroid_R(16, 1) = 255 : CouleurFroid_G(16, 1) = 255 : CouleurFroid_B(16, 1) = 170
                CouleurFroid_R(16, 2) = 230 : CouleurFroid_G(16, 2) = 250 : CouleurFroid_B(16, 2) = 120
                CouleurFroid_R(16, 3) = 210 : CouleurFroid_G(16, 3) = 240 : CouleurFroid_B(16, 3) = 110
                CouleurFroid_R(16, 4) = 200 : CouleurFroid_G(16, 4) = 240 : CouleurFroid_B(16, 4) = 110
                CouleurFroid_R(16, 5) = 180 : CouleurFroid_G(16, 5) = 220 : CouleurFroid_B(16, 5) = 110
                CouleurFroid_R(16, 6) = 170 : CouleurFroid_G(16, 6) = 210 : CouleurFroid_B(16, 6) = 100
                CouleurFroid_R(16, 7) = 150 : CouleurFroid_G(16, 7) = 200 : CouleurFroid_B(16, 7) = 100
                CouleurFroid_R(16, 8) = 130 : CouleurFroid_G(16, 8) = 200 : CouleurFroid_B(16, 8) = 100
                CouleurFroid_R(16, 9) = 110 : CouleurFroid_G(16, 9) = 200 : CouleurFroid_B(16, 9) = 100
                CouleurFroid_R(16, 10) = 100 : CouleurFroid_G(16, 10) = 190 : CouleurFroid_B(16, 10) = 100
                CouleurFroid_R(16, 11) = 70 : CouleurFroid_G(16, 11) = 170 : CouleurFroid_B(16, 11) = 70
                CouleurFroid_R(16, 12) = 30 : CouleurFroid_G(16, 12) = 150 : CouleurFroid_B(16, 12) = 50
                CouleurFroid_R(16, 13) = 30 : CouleurFroid_G(16, 13) = 130 : CouleurFroid_B(16, 13) = 30
                CouleurFroid_R(16, 14) = 10 : CouleurFroid_G(16, 14) = 90 : CouleurFroid_B(16, 14) = 30
                CouleurFroid_R(16, 15) = 0 : CouleurFroid_G(16, 15) = 70 : CouleurFroid_B(16, 15) = 30
                CouleurFroid_R(16, 16) = 0 : CouleurFroid_G(16, 16) = 40 : CouleurFroid_B(16, 16) = 10
            ' Row 15 is used when NclassesPourGamme is 15. With 18 classes and 15 cold, position 1
            ' gets (0,40,10), and the 3 warm classes take columns 2 to 4 of warm row 16 at
            ' positions 16 to 18.
            Case Is = 15
                CouleurFroid_R(15, 1) = 255 : CouleurFroid_G(15, 1) = 255 : CouleurFroid_B(15, 1) = 170
                CouleurFroid_R(15, 2) = 230 : CouleurFroid_G(15, 2) = 250 : CouleurFroid_B(15, 2) = 120
                CouleurFroid_R(15, 3) = 210 : CouleurFroid_G(15, 3) = 240 : CouleurFroid_B(15, 3) = 110
                CouleurFroid_R(15, 4) = 200 : CouleurFroid_G(15, 4) = 240 : CouleurFroid_B(15, 4) = 110
                CouleurFroid_R(15, 5) = 180 : CouleurFroid_G(15, 5) = 220 : CouleurFroid_B(15, 5) = 110
                CouleurFroid_R(15, 6) = 170 : CouleurFroid_G(15, 6) = 210 : CouleurFroid_B(15, 6) = 100
                CouleurFroid_R(15, 7) = 150 : CouleurFroid_G(15, 7) = 200 : CouleurFroid_B(15, 7) = 100
                CouleurFroid_R(15, 8) = 130 : CouleurFroid_G(15, 8) = 200 : CouleurFroid_B(15, 8) = 100
                CouleurFroid_R(15, 9) = 110 : CouleurFroid_G(15, 9) = 200 : CouleurFroid_B(15, 9) = 100
                CouleurFroid_R(15, 10) = 100 : CouleurFroid_G(15, 10) = 190 : CouleurFroid_B(15, 10) = 100
                CouleurFroid_R(15, 11) = 70 : CouleurFroid_G(15, 11) = 170 : CouleurFroid_B(15, 11) = 70
                CouleurFroid_R(15, 12) = 30 : CouleurFroid_G(15, 12) = 130 : CouleurFroid_B(15, 12) = 30
                CouleurFroid_R(15, 13) = 10 : CouleurFroid_G(15, 13) = 90 : CouleurFroid_B(15, 13) = 30
                CouleurFroid_R(15, 14) = 0 : CouleurFroid_G(15, 14) = 70 : CouleurFroid_B(15, 14) = 30
                CouleurFroid_R(15, 15) = 0 : CouleurFroid_G(15, 15) = 40 : CouleurFroid_B(15, 15) = 10
            ' Row 14 is the longest cold row whose darkest entry is (0,70,30) instead of
            ' (0,40,10). With 20 classes and 6 cold, columns 6 to 1 are used, so position 1 gets
            ' (170,210,100).
            Case Is = 14
                CouleurFroid_R(14, 1) = 255 : CouleurFroid_G(14, 1) = 255 : CouleurFroid_B(14, 1) = 170
                CouleurFroid_R(14, 2) = 230 : CouleurFroid_G(14, 2) = 250 : CouleurFroid_B(14, 2) = 120
                CouleurFroid_R(14, 3) = 210 : CouleurFroid_G(14, 3) = 240 : CouleurFroid_B(14, 3) = 110
                CouleurFroid_R(14, 4) = 200 : CouleurFroid_G(14, 4) = 240 : CouleurFroid_B(14, 4) = 110
                CouleurFroid_R(14, 5) = 180 : CouleurFroid_G(14, 5) = 220 : CouleurFroid_B(14, 5) = 110
                CouleurFroid_R(14, 6) = 170 : CouleurFroid_G(14, 6) = 210 : CouleurFroid_B(14, 6) = 100
                CouleurFroid_R(14, 7) = 150 : CouleurFroid_G(14, 7) = 200 : CouleurFroid_B(14, 7) = 100
                CouleurFroid_R(14, 8) = 130 : CouleurFroid_G(14, 8) = 200 : CouleurFroid_B(14, 8) = 100
                CouleurFroid_R(14, 9) = 110 : CouleurFroid_G(14, 9) = 200 : CouleurFroid_B(14, 9) = 100
                CouleurFroid_R(14, 10) = 100 : CouleurFroid_G(14, 10) = 190 : CouleurFroid_B(14, 10) = 100
                CouleurFroid_R(14, 11) = 70 : CouleurFroid_G(14, 11) = 170 : CouleurFroid_B(14, 11) = 70
                CouleurFroid_R(14, 12) = 30 : CouleurFroid_G(14, 12) = 130 : CouleurFroid_B(14, 12) = 30
                CouleurFroid_R(14, 13) = 10 : CouleurFroid_G(14, 13) = 90 : CouleurFroid_B(14, 13) = 30
                CouleurFroid_R(14, 14) = 0 : CouleurFroid_G(14, 14) = 70 : CouleurFroid_B(14, 14) = 30
            ' Row 13 is used when NclassesPourGamme is 13. With 20 classes and 7 cold, position 1
            ' gets column 7, (150,200,100), and position 7 gets (255,255,170).
            Case Is = 13
                CouleurFroid_R(13, 1) = 255 : CouleurFroid_G(13, 1) = 255 : CouleurFroid_B(13, 1) = 170
                CouleurFroid_R(13, 2) = 230 : CouleurFroid_G(13, 2) = 250 : CouleurFroid_B(13, 2) = 120
                CouleurFroid_R(13, 3) = 210 : CouleurFroid_G(13, 3) = 240 : CouleurFroid_B(13, 3) = 110
                CouleurFroid_R(13, 4) = 200 : CouleurFroid_G(13, 4) = 240 : CouleurFroid_B(13, 4) = 110
                CouleurFroid_R(13, 5) = 180 : CouleurFroid_G(13, 5) = 220 : CouleurFroid_B(13, 5) = 110
                CouleurFroid_R(13, 6) = 170 : CouleurFroid_G(13, 6) = 210 : CouleurFroid_B(13, 6) = 100
                CouleurFroid_R(13, 7) = 150 : CouleurFroid_G(13, 7) = 200 : CouleurFroid_B(13, 7) = 100
                CouleurFroid_R(13, 8) = 130 : CouleurFroid_G(13, 8) = 200 : CouleurFroid_B(13, 8) = 100
                CouleurFroid_R(13, 9) = 110 : CouleurFroid_G(13, 9) = 200 : CouleurFroid_B(13, 9) = 100
                CouleurFroid_R(13, 10) = 70 : CouleurFroid_G(13, 10) = 170 : CouleurFroid_B(13, 10) = 70
                CouleurFroid_R(13, 11) = 30 : CouleurFroid_G(13, 11) = 130 : CouleurFroid_B(13, 11) = 30
                CouleurFroid_R(13, 12) = 10 : CouleurFroid_G(13, 12) = 90 : CouleurFroid_B(13, 12) = 30
                CouleurFroid_R(13, 13) = 0 : CouleurFroid_G(13, 13) = 70 : CouleurFroid_B(13, 13) = 30
            ' Row 12 is used when NclassesPourGamme is 12. With 20 classes and 8 cold, position 1
            ' gets column 8, (110,200,100).
            Case Is = 12
                CouleurFroid_R(12, 1) = 255 : CouleurFroid_G(12, 1) = 255 : CouleurFroid_B(12, 1) = 170
                CouleurFroid_R(12, 2) = 230 : CouleurFroid_G(12, 2) = 250 : CouleurFroid_B(12, 2) = 120
                CouleurFroid_R(12, 3) = 210 : CouleurFroid_G(12, 3) = 240 : CouleurFroid_B(12, 3) = 110
                CouleurFroid_R(12, 4) = 200 : CouleurFroid_G(12, 4) = 240 : CouleurFroid_B(12, 4) = 110
                CouleurFroid_R(12, 5) = 170 : CouleurFroid_G(12, 5) = 210 : CouleurFroid_B(12, 5) = 100
                CouleurFroid_R(12, 6) = 150 : CouleurFroid_G(12, 6) = 200 : CouleurFroid_B(12, 6) = 100
                CouleurFroid_R(12, 7) = 130 : CouleurFroid_G(12, 7) = 200 : CouleurFroid_B(12, 7) = 100
                CouleurFroid_R(12, 8) = 110 : CouleurFroid_G(12, 8) = 200 : CouleurFroid_B(12, 8) = 100
                CouleurFroid_R(12, 9) = 70 : CouleurFroid_G(12, 9) = 170 : CouleurFroid_B(12, 9) = 70
                CouleurFroid_R(12, 10) = 30 : CouleurFroid_G(12, 10) = 130 : CouleurFroid_B(12, 10) = 30
                CouleurFroid_R(12, 11) = 10 : CouleurFroid_G(12, 11) = 90 : CouleurFroid_B(12, 11) = 30
                CouleurFroid_R(12, 12) = 0 : CouleurFroid_G(12, 12) = 70 : CouleurFroid_B(12, 12) = 30
            ' Row 11 is used when NclassesPourGamme is 11. With 20 classes and 9 cold, position 1
            ' gets column 9, (30,130,30). With 11 cold, the full row is read and position 1 gets
            ' (0,70,30).
            Case Is = 11
                CouleurFroid_R(11, 1) = 255 : CouleurFroid_G(11, 1) = 255 : CouleurFroid_B(11, 1) = 170
                CouleurFroid_R(11, 2) = 230 : CouleurFroid_G(11, 2) = 250 : CouleurFroid_B(11, 2) = 120
                CouleurFroid_R(11, 3) = 210 : CouleurFroid_G(11, 3) = 240 : CouleurFroid_B(11, 3) = 110
                CouleurFroid_R(11, 4) = 200 : CouleurFroid_G(11, 4) = 240 : CouleurFroid_B(11, 4) = 110
                CouleurFroid_R(11, 5) = 170 : CouleurFroid_G(11, 5) = 210 : CouleurFroid_B(11, 5) = 100
                CouleurFroid_R(11, 6) = 150 : CouleurFroid_G(11, 6) = 200 : CouleurFroid_B(11, 6) = 100
                CouleurFroid_R(11, 7) = 110 : CouleurFroid_G(11, 7) = 200 : CouleurFroid_B(11, 7) = 100
                CouleurFroid_R(11, 8) = 70 : CouleurFroid_G(11, 8) = 170 : CouleurFroid_B(11, 8) = 70
                CouleurFroid_R(11, 9) = 30 : CouleurFroid_G(11, 9) = 130 : CouleurFroid_B(11, 9) = 30
                CouleurFroid_R(11, 10) = 10 : CouleurFroid_G(11, 10) = 90 : CouleurFroid_B(11, 10) = 30
                CouleurFroid_R(11, 11) = 0 : CouleurFroid_G(11, 11) = 70 : CouleurFroid_B(11, 11) = 30
            ' Row 10 is used when NclassesPourGamme is 10. With 15 classes and 5 cold, columns 5
            ' to 1 fill positions 1 to 5, starting from (150,200,100), while warm row 11 fills
            ' positions 6 to 15.
            Case Is = 10
                CouleurFroid_R(10, 1) = 255 : CouleurFroid_G(10, 1) = 255 : CouleurFroid_B(10, 1) = 170
                CouleurFroid_R(10, 2) = 230 : CouleurFroid_G(10, 2) = 250 : CouleurFroid_B(10, 2) = 120
                CouleurFroid_R(10, 3) = 210 : CouleurFroid_G(10, 3) = 240 : CouleurFroid_B(10, 3) = 110
                CouleurFroid_R(10, 4) = 180 : CouleurFroid_G(10, 4) = 220 : CouleurFroid_B(10, 4) = 110
                CouleurFroid_R(10, 5) = 150 : CouleurFroid_G(10, 5) = 200 : CouleurFroid_B(10, 5) = 100
                CouleurFroid_R(10, 6) = 110 : CouleurFroid_G(10, 6) = 200 : CouleurFroid_B(10, 6) = 100
                CouleurFroid_R(10, 7) = 70 : CouleurFroid_G(10, 7) = 170 : CouleurFroid_B(10, 7) = 70
                CouleurFroid_R(10, 8) = 30 : CouleurFroid_G(10, 8) = 130 : CouleurFroid_B(10, 8) = 30
                CouleurFroid_R(10, 9) = 10 : CouleurFroid_G(10, 9) = 90 : CouleurFroid_B(10, 9) = 30
                CouleurFroid_R(10, 10) = 0 : CouleurFroid_G(10, 10) = 70 : CouleurFroid_B(10, 10) = 30
            ' From this row down, column 1 is no longer (255,255,170), so small palettes start
            ' from a darker pale green. For 18 classes split 9 and 9, position 1 gets (0,80,30)
            ' and position 9 gets (240,255,150).
            Case Is = 9
                CouleurFroid_R(9, 1) = 240 : CouleurFroid_G(9, 1) = 255 : CouleurFroid_B(9, 1) = 150
                CouleurFroid_R(9, 2) = 220 : CouleurFroid_G(9, 2) = 240 : CouleurFroid_B(9, 2) = 130
                CouleurFroid_R(9, 3) = 200 : CouleurFroid_G(9, 3) = 240 : CouleurFroid_B(9, 3) = 110
                CouleurFroid_R(9, 4) = 170 : CouleurFroid_G(9, 4) = 210 : CouleurFroid_B(9, 4) = 100
                CouleurFroid_R(9, 5) = 130 : CouleurFroid_G(9, 5) = 200 : CouleurFroid_B(9, 5) = 100
                CouleurFroid_R(9, 6) = 100 : CouleurFroid_G(9, 6) = 190 : CouleurFroid_B(9, 6) = 100
                CouleurFroid_R(9, 7) = 30 : CouleurFroid_G(9, 7) = 150 : CouleurFroid_B(9, 7) = 50
                CouleurFroid_R(9, 8) = 20 : CouleurFroid_G(9, 8) = 110 : CouleurFroid_B(9, 8) = 30
                CouleurFroid_R(9, 9) = 0 : CouleurFroid_G(9, 9) = 80 : CouleurFroid_B(9, 9) = 30
            ' Row 8 is used when NclassesPourGamme is 8. With 10 classes and 2 cold, position 1
            ' gets (210,240,110) and position 2 gets (230,250,120), while warm row 9 fills
            ' positions 3 to 10.
            Case Is = 8
                CouleurFroid_R(8, 1) = 230 : CouleurFroid_G(8, 1) = 250 : CouleurFroid_B(8, 1) = 120
                CouleurFroid_R(8, 2) = 210 : CouleurFroid_G(8, 2) = 240 : CouleurFroid_B(8, 2) = 110
                CouleurFroid_R(8, 3) = 180 : CouleurFroid_G(8, 3) = 220 : CouleurFroid_B(8, 3) = 110
                CouleurFroid_R(8, 4) = 150 : CouleurFroid_G(8, 4) = 200 : CouleurFroid_B(8, 4) = 100
                CouleurFroid_R(8, 5) = 110 : CouleurFroid_G(8, 5) = 200 : CouleurFroid_B(8, 5) = 100
                CouleurFroid_R(8, 6) = 70 : CouleurFroid_G(8, 6) = 170 : CouleurFroid_B(8, 6) = 70
                CouleurFroid_R(8, 7) = 30 : CouleurFroid_G(8, 7) = 130 : CouleurFroid_B(8, 7) = 30
                CouleurFroid_R(8, 8) = 10 : CouleurFroid_G(8, 8) = 90 : CouleurFroid_B(8, 8) = 30
            ' This is the row from the existing 10-class, 3-cold example. Positions 1, 2 and 3 get
            ' (170,210,100), (210,240,110) and (230,250,120).
            Case Is = 7
                CouleurFroid_R(7, 1) = 230 : CouleurFroid_G(7, 1) = 250 : CouleurFroid_B(7, 1) = 120
                CouleurFroid_R(7, 2) = 210 : CouleurFroid_G(7, 2) = 240 : CouleurFroid_B(7, 2) = 110
                CouleurFroid_R(7, 3) = 170 : CouleurFroid_G(7, 3) = 210 : CouleurFroid_B(7, 3) = 100
                CouleurFroid_R(7, 4) = 130 : CouleurFroid_G(7, 4) = 200 : CouleurFroid_B(7, 4) = 100
                CouleurFroid_R(7, 5) = 70 : CouleurFroid_G(7, 5) = 170 : CouleurFroid_B(7, 5) = 70
                CouleurFroid_R(7, 6) = 30 : CouleurFroid_G(7, 6) = 130 : CouleurFroid_B(7, 6) = 30
                CouleurFroid_R(7, 7) = 10 : CouleurFroid_G(7, 7) = 90 : CouleurFroid_B(7, 7) = 30
            ' Row 6 is used when NclassesPourGamme is 6. For 12 classes split 6 and 6, the full
            ' row is reversed, so position 1 gets (10,90,30) and position 6 gets (230,250,120).
            Case Is = 6
                CouleurFroid_R(6, 1) = 230 : CouleurFroid_G(6, 1) = 250 : CouleurFroid_B(6, 1) = 120
                CouleurFroid_R(6, 2) = 200 : CouleurFroid_G(6, 2) = 240 : CouleurFroid_B(6, 2) = 110
                CouleurFroid_R(6, 3) = 150 : CouleurFroid_G(6, 3) = 200 : CouleurFroid_B(6, 3) = 100
                CouleurFroid_R(6, 4) = 100 : CouleurFroid_G(6, 4) = 190 : CouleurFroid_B(6, 4) = 100
                CouleurFroid_R(6, 5) = 30 : CouleurFroid_G(6, 5) = 130 : CouleurFroid_B(6, 5) = 30
                CouleurFroid_R(6, 6) = 10 : CouleurFroid_G(6, 6) = 90 : CouleurFroid_B(6, 6) = 30
            ' For 10 classes split 5 and 5, positions 1 to 5 get (10,90,30), (30,150,50),
            ' (110,200,100), (170,210,100) and (220,240,130).
            Case Is = 5
                CouleurFroid_R(5, 1) = 220 : CouleurFroid_G(5, 1) = 240 : CouleurFroid_B(5, 1) = 130
                CouleurFroid_R(5, 2) = 170 : CouleurFroid_G(5, 2) = 210 : CouleurFroid_B(5, 2) = 100
                CouleurFroid_R(5, 3) = 110 : CouleurFroid_G(5, 3) = 200 : CouleurFroid_B(5, 3) = 100
                CouleurFroid_R(5, 4) = 30 : CouleurFroid_G(5, 4) = 150 : CouleurFroid_B(5, 4) = 50
                CouleurFroid_R(5, 5) = 10 : CouleurFroid_G(5, 5) = 90 : CouleurFroid_B(5, 5) = 30
            ' For 8 classes split 4 and 4, position 1 gets (30,130,30) and position 4 gets
            ' (200,240,110).
            Case Is = 4
                CouleurFroid_R(4, 1) = 200 : CouleurFroid_G(4, 1) = 240 : CouleurFroid_B(4, 1) = 110
                CouleurFroid_R(4, 2) = 150 : CouleurFroid_G(4, 2) = 200 : CouleurFroid_B(4, 2) = 100
                CouleurFroid_R(4, 3) = 100 : CouleurFroid_G(4, 3) = 190 : CouleurFroid_B(4, 3) = 100
                CouleurFroid_R(4, 4) = 30 : CouleurFroid_G(4, 4) = 130 : CouleurFroid_B(4, 4) = 30
            ' For 6 classes split 3 and 3, positions 1 to 3 get (30,150,50), (130,200,100) and
            ' (200,240,110).
            Case Is = 3
                CouleurFroid_R(3, 1) = 200 : CouleurFroid_G(3, 1) = 240 : CouleurFroid_B(3, 1) = 110
                CouleurFroid_R(3, 2) = 130 : CouleurFroid_G(3, 2) = 200 : CouleurFroid_B(3, 2) = 100
                CouleurFroid_R(3, 3) = 30 : CouleurFroid_G(3, 3) = 150 : CouleurFroid_B(3, 3) = 50
            ' For 4 classes split 2 and 2, position 1 gets (30,150,50) and position 2 gets
            ' (180,220,110). For 3 classes with 1 cold, only column 1 is read.
            Case Is = 2
                CouleurFroid_R(2, 1) = 180 : CouleurFroid_G(2, 1) = 220 : CouleurFroid_B(2, 1) = 110
                CouleurFroid_R(2, 2) = 30 : CouleurFroid_G(2, 2) = 150 : CouleurFroid_B(2, 2) = 50
            ' NclassesPourGamme is 1 only for 1 or 2 classes. With 2 classes and 1 cold, position
            ' 1 gets (100,190,100). When NclassesPourGamme is 0, no branch matches, but
            ' NclassesFroides is then 0 and the cold loop does not run.
            Case Is = 1
                CouleurFroid_R(1, 1) = 100 : CouleurFroid_G(1, 1) = 190 : CouleurFroid_B(1, 1) = 100
        End Select

        ' Only the row for NclassesTotale of the shared palette is written; the other rows keep
        ' their contents. Column 0 is the white base, and the class colours occupy columns 1 to
        ' NclassesTotale.
        CouleurLissage_R(NclassesTotale, 0) = 255
        CouleurLissage_G(NclassesTotale, 0) = 255
        CouleurLissage_B(NclassesTotale, 0) = 255

        'les chaudes
        Dim ii, jj As Int64
        ' Warm classes come after the cold ones, at positions NclassesFroides + 1 up to
        ' NclassesTotale.
        ii = NclassesFroides
        ' With no warm classes the loop does not run and only the cold positions are filled.
        For jj = 1 To NclassesChaudes
            ' The warm row holds one more shade than the larger side, and reading from column jj +
            ' 1 skips its palest entry (column 1). For example, with 10 classes of which 3 are
            ' cold, NclassesPourGamme is 7, so columns 2 to 8 of warm row 8 fill positions 4 to
            ' 10.
            CouleurLissage_R(NclassesTotale, jj + ii) = CouleurChaud_R(LigneChaude, jj + DecalageChaud)
            ' The columns read run from 1 + DecalageChaud to NclassesChaudes + DecalageChaud. For
            ' 18 warm classes with NclassesPourGamme 18, that is columns 2 to 19 of row 19. The
            ' same row and column are used for all three channels, so each warm colour is copied
            ' as one RGB triple.
            CouleurLissage_G(NclassesTotale, jj + ii) = CouleurChaud_G(LigneChaude, jj + DecalageChaud)
            CouleurLissage_B(NclassesTotale, jj + ii) = CouleurChaud_B(LigneChaude, jj + DecalageChaud)
        Next

        'les froides
        ii = 0
        ' The cold loop runs backwards, so position 1 gets the darkest green used and position
        ' NclassesFroides gets the palest. The greens therefore lighten towards the
        ' boundary with the warm side. With 3 cold classes out of 10, columns 3, 2 and 1 of cold
        ' row 7 go to positions 1, 2 and 3.
        For jj = NclassesFroides To 1 Step -1
            ' ii counts palette positions upward while jj counts table columns downward, so
            ' position ii reads column NclassesFroides + 1 - ii. Resetting ii to 0 before this
            ' loop is what places the greens from position 1. Without the reset they would start
            ' after NclassesFroides and overwrite warm positions.
            ii = ii + 1
            ' The cold row is NclassesPourGamme, not NclassesFroides. When the warm side is
            ' larger, the greens come from the pale end of a longer row. For example, 20 classes
            ' with 5 cold reads columns 5 to 1 of row 15.
            CouleurLissage_R(NclassesTotale, ii) = CouleurFroid_R(NclassesPourGamme, jj)
            CouleurLissage_G(NclassesTotale, ii) = CouleurFroid_G(NclassesPourGamme, jj)
            ' After both loops, positions 1 to NclassesFroides hold greens and positions
            ' NclassesFroides + 1 to NclassesTotale hold warm shades. When NclassesFroides lies
            ' between 0 and NclassesTotale, the two ranges do not overlap, so running the cold
            ' loop after the warm one does not change the result.
            CouleurLissage_B(NclassesTotale, ii) = CouleurFroid_B(NclassesPourGamme, jj)
        Next

    End Sub


End Module
