' Builds a diverging blue-to-red colour scale for row Nb of the shared arrays CouleurLissage_R,
' CouleurLissage_G and CouleurLissage_B, with white in column 0. The class count comes from one of
' two numeric controls on Fform1. When GroupBox38 is enabled, the number of cold classes is also
' worked out, by counting controls in Panel64 whose text reads as negative, and is kept in the
' shared NclassesFroides. The larger of the cold and warm counts picks one row in each of two
' local tables of fixed ramps, one from pale yellow to dark red and one from pale cyan to navy.
' Warm entries are then copied palest first into the slots after the cold ones, and cold entries
' are copied in reverse from slot 1 upward, so colour deepens away from the boundary between
' negative and positive classes. The second branch reuses whatever NclassesFroides an earlier call
' left, so results can depend on call order.
Imports System.DirectoryServices
Imports System.Math

Partial Module GAMMES_COULEURS

    '------------------------------------------------------------------------------------------
    'COULEURS
    '   Codes COUL..., suivis du code de la trame
    '      4000 à 10000: couleurs unies, 1è chiffre donne la couleur en 100è= % foncé, 2è et 3è chiffres, % gris si couleur, si les 2 derniers sont identiques couleur unie
    '      1000 à 1024: couleurs prédéfinies dans les palettes 0 à 4
    '      1... à 4...: permutation des 1er chiffres de 1 à 4
    '      2 chiffres: 0 dernier chiffre pour une couleur croissante, 1 dernier chiffre pour une couleur décroissante
    '      3 chiffres:
    '               1 dernier chiffre trame  croissante, 2 dernier chiffre trame décroissante
    '               le dernier chiffre est égal à 2 pour une trame simple, sinon c'est le nombre de couleurs supplémentaires de part et d'autre de la couleur prédéfinie
    '------------------------------------------------------------------------------------------
    '---------------------------------------------------------------
    'Calcul des classes en bleu-rouge, 
    'mais en répartissant les classes comme si on était dans un modèle de couleurs lissées (zéro au milieu)
    'Les lignes de codes sont donc identiques aux lissages à couleurs opposés
    '---------------------------------------------------------------
    Sub CouleurLissagesOpposeesBleuRouge()
        ' Fills row Nb of CouleurLissage_R, CouleurLissage_G and CouleurLissage_B with a diverging
        ' scale. Slots 1 to NclassesFroides are blue, deepening toward slot 1. The remaining slots
        ' up to Nb run from yellow to red, deepening toward slot Nb. NclassesFroides stays set
        ' after this sub returns.
        Dim Nb As Integer
        ' element is declared As Object so that element.text below is resolved at run time. Every
        ' item of a control collection is a Control, and every Control has a Text property.
        Dim element As Object
        'Calcul du nombre de classes
        If Fform1.GroupBox38.Enabled = True Then
            ' The class count and the cold-class count are taken from the legend panel only while
            ' GroupBox38 is enabled.
            Nb = Fform1.NumericUpDown22.Value
            ' Only the direct children of Panel64 are enumerated, so a label inside another
            ' container within the panel is not seen by the count below.
            Dim controles As Object = Fform1.Panel64.Controls
            ' NclassesFroides is shared, so it is reset before counting. Otherwise negatives from
            ' an earlier legend would add to this count.
            NclassesFroides = 0
            ' Every control is checked whatever its type. The late-bound .text call requires
            ' Option Strict Off.
            For Each element In controles
                'compte le nombre de classes froides
                If Val(element.text) < 0 Then
                    ' This counts controls, not classes, so it equals the number of cold classes
                    ' only when each class has exactly one control in Panel64 showing a negative
                    ' value. Val reads only the leading number and accepts only the period as
                    ' decimal separator, so a text of -2,5 reads as -2 and is counted, while -0,5
                    ' reads as 0 and is not.
                    NclassesFroides = NclassesFroides + 1
                End If
            Next
            ' With no negative label, the split falls back to half the classes. Nb / 2 is
            ' floating-point division. If NclassesFroides is an integer type, the assignment
            ' rounds half to even: Nb = 5 gives 2 cold classes, Nb = 7 gives 4, and Nb = 1 gives
            ' 0, which leaves the single class warm.
            If NclassesFroides = 0 Then
                NclassesFroides = Nb / 2
            End If
        Else
            ' This branch neither counts nor resets NclassesFroides. Whatever value it already
            ' holds is combined with the new Nb, so the split depends on the previous state.
            Nb = Fform1.NumericUpDown5.Value
        End If
        ' MaxFroid is the cold count, MaxChaud the warm count and NombreMaximum the larger of the
        ' two. NombreMaximum selects the single row of both ramp tables that the copy loops read.
        Dim MaxFroid As Integer
        Dim MaxChaud As Integer
        Dim NombreMaximum As Integer
        ' MaxChaud is whatever remains after the cold classes. Example: Nb = 10 with 3 negative
        ' labels gives MaxFroid 3, MaxChaud 7 and NombreMaximum 7. If NclassesFroides is larger
        ' than Nb, MaxChaud is negative, NombreMaximum is the cold count, and no warm colour is
        ' written.
        MaxFroid = NclassesFroides
        MaxChaud = Nb - NclassesFroides
        ' On a tie both branches give the same value. Nb = 10 with 5 negative labels gives
        ' NombreMaximum 5, so both sides use the five-step ramps and reach their deepest entries,
        ' 240,0,0 in slot 10 and 35,50,190 in slot 1.
        If MaxFroid > MaxChaud Then
            ' When the cold side is longer, the warm side gets only pale entries. Nb = 6 with 4
            ' negative labels gives NombreMaximum 4, so slots 5 and 6 receive 255,255,110 and
            ' 255,204,0 from row 4 and no red at all.
            NombreMaximum = MaxFroid
        Else
            NombreMaximum = MaxChaud
        End If
        '---------------------------------------------------------------
        'Calcul des classes
        '---------------------------------------------------------------
        Dim CouleurChaud_R(20, 20) As Integer
        ' These tables are local, so every call starts them at 0 and fills only row NombreMaximum,
        ' plus column 0 of row Nb. All other rows stay 0 and are never read.
        Dim CouleurChaud_G(20, 20) As Integer
        Dim CouleurChaud_B(20, 20) As Integer
        ' The arrays are bounded 0 to 20 in each dimension, so an Nb above 20 raises
        ' IndexOutOfRangeException here. CouleurChaud_R, CouleurChaud_G and CouleurChaud_B hold the
        ' warm ramps, with one row per class count and the column giving the step away from zero.
        ' Column 0 of row Nb is white, and the copy loops below read only columns 1 and up.
        CouleurChaud_R(Nb, 0) = 255 : CouleurChaud_G(Nb, 0) = 255 : CouleurChaud_B(Nb, 0) = 255
        ' Both ramps are read from the row of the longer side, so the shorter side only uses the
        ' first, palest entries of that row. The same distance from zero therefore gets the same
        ' depth of shade on either side, as in a smoothed scale centred on zero. Example: 3 cold
        ' classes against 7 warm ones give the three palest blues of the 7-class ramp, not the
        ' 3-class ramp that ends in dark blue. A NombreMaximum outside 1 to 20, including 0,
        ' matches no case and leaves the row at 0, which is black.
        Select Case NombreMaximum
            Case 20
                ' The warm ramp for 20 classes starts with the palest yellow at index 1, next to
                ' zero. It goes through yellow, orange and red and ends at dark red at index 20.
                ' The shorter cases below hold fewer steps of the same kind of ramp, palest first.
                CouleurChaud_R(20, 1) = 255 : CouleurChaud_G(20, 1) = 255 : CouleurChaud_B(20, 1) = 217
                ' Index 1 above, 255,255,217, exists only in row 20. Every row from 19 down to 5
                ' starts at 255,255,179, the value on this line.
                CouleurChaud_R(20, 2) = 255 : CouleurChaud_G(20, 2) = 255 : CouleurChaud_B(20, 2) = 179
                CouleurChaud_R(20, 3) = 255 : CouleurChaud_G(20, 3) = 255 : CouleurChaud_B(20, 3) = 153
                CouleurChaud_R(20, 4) = 255 : CouleurChaud_G(20, 4) = 255 : CouleurChaud_B(20, 4) = 102
                ' Index 5 is pure yellow, 255,255,0. From here on blue stays 0 and only green
                ' falls, through the oranges, until index 13.
                CouleurChaud_R(20, 5) = 255 : CouleurChaud_G(20, 5) = 255 : CouleurChaud_B(20, 5) = 0
                CouleurChaud_R(20, 6) = 255 : CouleurChaud_G(20, 6) = 230 : CouleurChaud_B(20, 6) = 0
                CouleurChaud_R(20, 7) = 255 : CouleurChaud_G(20, 7) = 204 : CouleurChaud_B(20, 7) = 0
                CouleurChaud_R(20, 8) = 255 : CouleurChaud_G(20, 8) = 179 : CouleurChaud_B(20, 8) = 0
                CouleurChaud_R(20, 9) = 255 : CouleurChaud_G(20, 9) = 153 : CouleurChaud_B(20, 9) = 0
                CouleurChaud_R(20, 10) = 255 : CouleurChaud_G(20, 10) = 127 : CouleurChaud_B(20, 10) = 0
                CouleurChaud_R(20, 11) = 255 : CouleurChaud_G(20, 11) = 102 : CouleurChaud_B(20, 11) = 0
                CouleurChaud_R(20, 12) = 255 : CouleurChaud_G(20, 12) = 85 : CouleurChaud_B(20, 12) = 0
                ' Index 13, 255,26,0, is the last entry with any green. The same value is the
                ' whole one-class ramp and the deeper entry of the two-class ramp further down.
                CouleurChaud_R(20, 13) = 255 : CouleurChaud_G(20, 13) = 26 : CouleurChaud_B(20, 13) = 0
                ' From index 14 only red changes, falling from 240 to 70, so the deep end of the
                ' ramp is pure red of decreasing intensity.
                CouleurChaud_R(20, 14) = 240 : CouleurChaud_G(20, 14) = 0 : CouleurChaud_B(20, 14) = 0
                CouleurChaud_R(20, 15) = 217 : CouleurChaud_G(20, 15) = 0 : CouleurChaud_B(20, 15) = 0
                CouleurChaud_R(20, 16) = 191 : CouleurChaud_G(20, 16) = 0 : CouleurChaud_B(20, 16) = 0
                CouleurChaud_R(20, 17) = 140 : CouleurChaud_G(20, 17) = 0 : CouleurChaud_B(20, 17) = 0
                CouleurChaud_R(20, 18) = 115 : CouleurChaud_G(20, 18) = 0 : CouleurChaud_B(20, 18) = 0
                CouleurChaud_R(20, 19) = 89 : CouleurChaud_G(20, 19) = 0 : CouleurChaud_B(20, 19) = 0
                ' Every warm row from 9 to 20 ends on 70,0,0, but the warm side reaches that entry
                ' in slot Nb only when MaxChaud equals NombreMaximum.
                CouleurChaud_R(20, 20) = 70 : CouleurChaud_G(20, 20) = 0 : CouleurChaud_B(20, 20) = 0
            ' Row 19 is row 20 without its palest entry 255,255,217. Apart from the blue written
            ' at index 5, index k here equals index k + 1 of row 20.
            Case 19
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
            ' Row 18 is row 19 without the 255,26,0 step, so the last orange, 255,85,0, is
            ' followed directly by 240,0,0.
            Case 18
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
            ' Row 17 is row 18 without 89,0,0, so its red tail runs 140 and 115 and then goes
            ' straight to 70.
            Case 17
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
            ' Row 16 is row 17 without the pure yellow 255,255,0, so 255,255,102 leads straight to
            ' 255,230,0.
            Case 16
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
            ' Row 15 is row 16 without 140,0,0, so its red tail is 240, 217, 191, 115 and 70.
            Case 15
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
            ' Row 14 is row 15 without 255,153,0, so green falls from 179 to 127 in one step.
            Case 14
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
            ' Row 13 is row 14 without 255,255,153, so blue falls from 179 to 102 at index 2.
            Case 13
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
            ' Row 12 is row 13 without 217,0,0, so its red tail is 240, 191, 115 and 70.
            Case 12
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
            ' Row 11 is row 12 without 255,102,0, so 255,127,0 is followed directly by 255,85,0.
            Case 11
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
            ' Row 10 is row 11 without 255,204,0, so over indices 3 to 6 green falls 230, 179, 127
            ' and 85.
            Case 10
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
            ' Row 9 is row 10 without 255,85,0, so 255,127,0 at index 5 is followed directly by
            ' 240,0,0.
            Case 9
                CouleurChaud_R(9, 1) = 255 : CouleurChaud_G(9, 1) = 255 : CouleurChaud_B(9, 1) = 179
                CouleurChaud_R(9, 2) = 255 : CouleurChaud_G(9, 2) = 255 : CouleurChaud_B(9, 2) = 102
                CouleurChaud_R(9, 3) = 255 : CouleurChaud_G(9, 3) = 230 : CouleurChaud_B(9, 3) = 0
                CouleurChaud_R(9, 4) = 255 : CouleurChaud_G(9, 4) = 179 : CouleurChaud_B(9, 4) = 0
                CouleurChaud_R(9, 5) = 255 : CouleurChaud_G(9, 5) = 127 : CouleurChaud_B(9, 5) = 0
                CouleurChaud_R(9, 6) = 240 : CouleurChaud_G(9, 6) = 0 : CouleurChaud_B(9, 6) = 0
                CouleurChaud_R(9, 7) = 191 : CouleurChaud_G(9, 7) = 0 : CouleurChaud_B(9, 7) = 0
                CouleurChaud_R(9, 8) = 115 : CouleurChaud_G(9, 8) = 0 : CouleurChaud_B(9, 8) = 0
                CouleurChaud_R(9, 9) = 70 : CouleurChaud_G(9, 9) = 0 : CouleurChaud_B(9, 9) = 0
            ' Row 8 is row 9 without its final 70,0,0. From here down, the deepest warm colour
            ' available gets paler: 115,0,0 here, 191,0,0 in rows 7 and 6, and 240,0,0 in rows 5
            ' to 3.
            Case 8
                CouleurChaud_R(8, 1) = 255 : CouleurChaud_G(8, 1) = 255 : CouleurChaud_B(8, 1) = 179
                CouleurChaud_R(8, 2) = 255 : CouleurChaud_G(8, 2) = 255 : CouleurChaud_B(8, 2) = 102
                CouleurChaud_R(8, 3) = 255 : CouleurChaud_G(8, 3) = 230 : CouleurChaud_B(8, 3) = 0
                CouleurChaud_R(8, 4) = 255 : CouleurChaud_G(8, 4) = 179 : CouleurChaud_B(8, 4) = 0
                CouleurChaud_R(8, 5) = 255 : CouleurChaud_G(8, 5) = 127 : CouleurChaud_B(8, 5) = 0
                CouleurChaud_R(8, 6) = 240 : CouleurChaud_G(8, 6) = 0 : CouleurChaud_B(8, 6) = 0
                CouleurChaud_R(8, 7) = 191 : CouleurChaud_G(8, 7) = 0 : CouleurChaud_B(8, 7) = 0
                CouleurChaud_R(8, 8) = 115 : CouleurChaud_G(8, 8) = 0 : CouleurChaud_B(8, 8) = 0
            ' Row 7 is row 8 without 115,0,0. It is the last row formed by dropping a single entry
            ' from the row above it.
            Case 7
                CouleurChaud_R(7, 1) = 255 : CouleurChaud_G(7, 1) = 255 : CouleurChaud_B(7, 1) = 179
                CouleurChaud_R(7, 2) = 255 : CouleurChaud_G(7, 2) = 255 : CouleurChaud_B(7, 2) = 102
                CouleurChaud_R(7, 3) = 255 : CouleurChaud_G(7, 3) = 230 : CouleurChaud_B(7, 3) = 0
                CouleurChaud_R(7, 4) = 255 : CouleurChaud_G(7, 4) = 179 : CouleurChaud_B(7, 4) = 0
                CouleurChaud_R(7, 5) = 255 : CouleurChaud_G(7, 5) = 127 : CouleurChaud_B(7, 5) = 0
                CouleurChaud_R(7, 6) = 240 : CouleurChaud_G(7, 6) = 0 : CouleurChaud_B(7, 6) = 0
                CouleurChaud_R(7, 7) = 191 : CouleurChaud_G(7, 7) = 0 : CouleurChaud_B(7, 7) = 0
            ' Row 6 is not a subset of row 7. Index 2 has blue 110 where row 7 has 102, 255,204,0
            ' stands where row 7 has 255,230,0 and 255,179,0, and 255,0,0 appears in no other row.
            Case 6
                CouleurChaud_R(6, 1) = 255 : CouleurChaud_G(6, 1) = 255 : CouleurChaud_B(6, 1) = 179
                CouleurChaud_R(6, 2) = 255 : CouleurChaud_G(6, 2) = 255 : CouleurChaud_B(6, 2) = 110
                CouleurChaud_R(6, 3) = 255 : CouleurChaud_G(6, 3) = 204 : CouleurChaud_B(6, 3) = 0
                CouleurChaud_R(6, 4) = 255 : CouleurChaud_G(6, 4) = 127 : CouleurChaud_B(6, 4) = 0
                CouleurChaud_R(6, 5) = 255 : CouleurChaud_G(6, 5) = 0 : CouleurChaud_B(6, 5) = 0
                CouleurChaud_R(6, 6) = 191 : CouleurChaud_G(6, 6) = 0 : CouleurChaud_B(6, 6) = 0
            ' Row 5 is row 6 with its last two entries, 255,0,0 and 191,0,0, replaced by the
            ' single 240,0,0.
            Case 5
                CouleurChaud_R(5, 1) = 255 : CouleurChaud_G(5, 1) = 255 : CouleurChaud_B(5, 1) = 179
                CouleurChaud_R(5, 2) = 255 : CouleurChaud_G(5, 2) = 255 : CouleurChaud_B(5, 2) = 110
                CouleurChaud_R(5, 3) = 255 : CouleurChaud_G(5, 3) = 204 : CouleurChaud_B(5, 3) = 0
                CouleurChaud_R(5, 4) = 255 : CouleurChaud_G(5, 4) = 127 : CouleurChaud_B(5, 4) = 0
                CouleurChaud_R(5, 5) = 240 : CouleurChaud_G(5, 5) = 0 : CouleurChaud_B(5, 5) = 0
            ' Row 4 is row 5 without its palest entry 255,255,179, so index 1 already has blue at
            ' 110.
            Case 4
                CouleurChaud_R(4, 1) = 255 : CouleurChaud_G(4, 1) = 255 : CouleurChaud_B(4, 1) = 110
                CouleurChaud_R(4, 2) = 255 : CouleurChaud_G(4, 2) = 204 : CouleurChaud_B(4, 2) = 0
                CouleurChaud_R(4, 3) = 255 : CouleurChaud_G(4, 3) = 127 : CouleurChaud_B(4, 3) = 0
                CouleurChaud_R(4, 4) = 240 : CouleurChaud_G(4, 4) = 0 : CouleurChaud_B(4, 4) = 0
            ' Row 3 is row 4 without 255,204,0, so 255,255,110 goes straight to 255,127,0.
            Case 3
                CouleurChaud_R(3, 1) = 255 : CouleurChaud_G(3, 1) = 255 : CouleurChaud_B(3, 1) = 110
                CouleurChaud_R(3, 2) = 255 : CouleurChaud_G(3, 2) = 127 : CouleurChaud_B(3, 2) = 0
                CouleurChaud_R(3, 3) = 240 : CouleurChaud_G(3, 3) = 0 : CouleurChaud_B(3, 3) = 0
            ' Row 2 pairs pure yellow with 255,26,0, so even its palest entry has no blue at all.
            Case 2
                CouleurChaud_R(2, 1) = 255 : CouleurChaud_G(2, 1) = 255 : CouleurChaud_B(2, 1) = 0
                CouleurChaud_R(2, 2) = 255 : CouleurChaud_G(2, 2) = 26 : CouleurChaud_B(2, 2) = 0
            ' With one class on the longer side, both sides get their single strong entry instead
            ' of a pale one. Nb = 2 with one negative label gives a red-orange warm slot and a mid
            ' blue cold slot.
            Case 1
                CouleurChaud_R(1, 1) = 255 : CouleurChaud_G(1, 1) = 26 : CouleurChaud_B(1, 1) = 0
        End Select
        '---------------------------------------------------------------
        'Calcul des classes
        '---------------------------------------------------------------
        Dim CouleurFroid_R(20, 20) As Integer
        ' Like the warm tables, these are recreated on every call, so a cold row not matched below
        ' reads as 0 in all three channels.
        Dim CouleurFroid_G(20, 20) As Integer
        Dim CouleurFroid_B(20, 20) As Integer
        ' CouleurFroid_R, CouleurFroid_G and CouleurFroid_B hold the cold ramps in the same layout
        ' as the warm ones, so one NombreMaximum row serves both sides.
        CouleurFroid_R(Nb, 0) = 255 : CouleurFroid_G(Nb, 0) = 255 : CouleurFroid_B(Nb, 0) = 255
        ' A NombreMaximum of 0 matches no Case here. It arises in the first branch when Nb is 0
        ' and no label is negative, and in that case both copy loops are also skipped, so only the
        ' white column 0 is written.
        Select Case NombreMaximum
            Case 20
                ' The cold ramp for 20 classes starts with the palest cyan at index 1, next to
                ' zero. It goes through cyan and blue and ends at dark navy at index 20. It is
                ' read backwards when copied, so its deepest entry in use lands in slot 1.
                CouleurFroid_R(20, 1) = 240 : CouleurFroid_G(20, 1) = 255 : CouleurFroid_B(20, 1) = 255
                ' Green and blue stay at 255 for indices 1 to 7 while red falls from 240 to 90, so
                ' the cyans deepen before any green is removed.
                CouleurFroid_R(20, 2) = 220 : CouleurFroid_G(20, 2) = 255 : CouleurFroid_B(20, 2) = 255
                CouleurFroid_R(20, 3) = 200 : CouleurFroid_G(20, 3) = 255 : CouleurFroid_B(20, 3) = 255
                CouleurFroid_R(20, 4) = 180 : CouleurFroid_G(20, 4) = 255 : CouleurFroid_B(20, 4) = 255
                CouleurFroid_R(20, 5) = 160 : CouleurFroid_G(20, 5) = 255 : CouleurFroid_B(20, 5) = 255
                CouleurFroid_R(20, 6) = 140 : CouleurFroid_G(20, 6) = 255 : CouleurFroid_B(20, 6) = 255
                CouleurFroid_R(20, 7) = 90 : CouleurFroid_G(20, 7) = 255 : CouleurFroid_B(20, 7) = 255
                ' From index 8, green falls while blue stays at 255, moving from cyan toward pure
                ' blue. Index 15, 50,80,255, is the last entry with blue at 255.
                CouleurFroid_R(20, 8) = 80 : CouleurFroid_G(20, 8) = 240 : CouleurFroid_B(20, 8) = 255
                CouleurFroid_R(20, 9) = 80 : CouleurFroid_G(20, 9) = 220 : CouleurFroid_B(20, 9) = 255
                CouleurFroid_R(20, 10) = 70 : CouleurFroid_G(20, 10) = 200 : CouleurFroid_B(20, 10) = 255
                CouleurFroid_R(20, 11) = 70 : CouleurFroid_G(20, 11) = 190 : CouleurFroid_B(20, 11) = 255
                CouleurFroid_R(20, 12) = 60 : CouleurFroid_G(20, 12) = 170 : CouleurFroid_B(20, 12) = 255
                CouleurFroid_R(20, 13) = 60 : CouleurFroid_G(20, 13) = 140 : CouleurFroid_B(20, 13) = 255
                CouleurFroid_R(20, 14) = 50 : CouleurFroid_G(20, 14) = 110 : CouleurFroid_B(20, 14) = 255
                CouleurFroid_R(20, 15) = 50 : CouleurFroid_G(20, 15) = 80 : CouleurFroid_B(20, 15) = 255
                ' From index 16, red and green hold at 35 and 50 and only blue falls: 220, 190,
                ' 170, 140 and then 110.
                CouleurFroid_R(20, 16) = 35 : CouleurFroid_G(20, 16) = 50 : CouleurFroid_B(20, 16) = 220
                CouleurFroid_R(20, 17) = 35 : CouleurFroid_G(20, 17) = 50 : CouleurFroid_B(20, 17) = 190
                CouleurFroid_R(20, 18) = 35 : CouleurFroid_G(20, 18) = 50 : CouleurFroid_B(20, 18) = 170
                CouleurFroid_R(20, 19) = 35 : CouleurFroid_G(20, 19) = 50 : CouleurFroid_B(20, 19) = 140
                ' Every cold row from 15 to 20 ends on 35,50,110. Rows 8 to 14 end on 35,50,140,
                ' row 7 on 35,50,170, rows 5 and 6 on 35,50,190, and rows 1 to 4 on 35,50,220.
                CouleurFroid_R(20, 20) = 35 : CouleurFroid_G(20, 20) = 50 : CouleurFroid_B(20, 20) = 110
            ' Row 19 is row 20 without 35,50,170, so its blue tail falls 220, 190, 140 and 110.
            Case 19
                CouleurFroid_R(19, 1) = 240 : CouleurFroid_G(19, 1) = 255 : CouleurFroid_B(19, 1) = 255
                CouleurFroid_R(19, 2) = 220 : CouleurFroid_G(19, 2) = 255 : CouleurFroid_B(19, 2) = 255
                CouleurFroid_R(19, 3) = 200 : CouleurFroid_G(19, 3) = 255 : CouleurFroid_B(19, 3) = 255
                CouleurFroid_R(19, 4) = 180 : CouleurFroid_G(19, 4) = 255 : CouleurFroid_B(19, 4) = 255
                CouleurFroid_R(19, 5) = 160 : CouleurFroid_G(19, 5) = 255 : CouleurFroid_B(19, 5) = 255
                CouleurFroid_R(19, 6) = 140 : CouleurFroid_G(19, 6) = 255 : CouleurFroid_B(19, 6) = 255
                CouleurFroid_R(19, 7) = 90 : CouleurFroid_G(19, 7) = 255 : CouleurFroid_B(19, 7) = 255
                CouleurFroid_R(19, 8) = 80 : CouleurFroid_G(19, 8) = 240 : CouleurFroid_B(19, 8) = 255
                CouleurFroid_R(19, 9) = 80 : CouleurFroid_G(19, 9) = 220 : CouleurFroid_B(19, 9) = 255
                CouleurFroid_R(19, 10) = 70 : CouleurFroid_G(19, 10) = 200 : CouleurFroid_B(19, 10) = 255
                CouleurFroid_R(19, 11) = 70 : CouleurFroid_G(19, 11) = 190 : CouleurFroid_B(19, 11) = 255
                CouleurFroid_R(19, 12) = 60 : CouleurFroid_G(19, 12) = 170 : CouleurFroid_B(19, 12) = 255
                CouleurFroid_R(19, 13) = 60 : CouleurFroid_G(19, 13) = 140 : CouleurFroid_B(19, 13) = 255
                CouleurFroid_R(19, 14) = 50 : CouleurFroid_G(19, 14) = 110 : CouleurFroid_B(19, 14) = 255
                CouleurFroid_R(19, 15) = 50 : CouleurFroid_G(19, 15) = 80 : CouleurFroid_B(19, 15) = 255
                CouleurFroid_R(19, 16) = 35 : CouleurFroid_G(19, 16) = 50 : CouleurFroid_B(19, 16) = 220
                CouleurFroid_R(19, 17) = 35 : CouleurFroid_G(19, 17) = 50 : CouleurFroid_B(19, 17) = 190
                CouleurFroid_R(19, 18) = 35 : CouleurFroid_G(19, 18) = 50 : CouleurFroid_B(19, 18) = 140
                CouleurFroid_R(19, 19) = 35 : CouleurFroid_G(19, 19) = 50 : CouleurFroid_B(19, 19) = 110
            ' Row 18 is row 19 without 50,110,255, so green falls from 140 to 80 in one step.
            Case 18
                CouleurFroid_R(18, 1) = 240 : CouleurFroid_G(18, 1) = 255 : CouleurFroid_B(18, 1) = 255
                CouleurFroid_R(18, 2) = 220 : CouleurFroid_G(18, 2) = 255 : CouleurFroid_B(18, 2) = 255
                CouleurFroid_R(18, 3) = 200 : CouleurFroid_G(18, 3) = 255 : CouleurFroid_B(18, 3) = 255
                CouleurFroid_R(18, 4) = 180 : CouleurFroid_G(18, 4) = 255 : CouleurFroid_B(18, 4) = 255
                CouleurFroid_R(18, 5) = 160 : CouleurFroid_G(18, 5) = 255 : CouleurFroid_B(18, 5) = 255
                CouleurFroid_R(18, 6) = 140 : CouleurFroid_G(18, 6) = 255 : CouleurFroid_B(18, 6) = 255
                CouleurFroid_R(18, 7) = 90 : CouleurFroid_G(18, 7) = 255 : CouleurFroid_B(18, 7) = 255
                CouleurFroid_R(18, 8) = 80 : CouleurFroid_G(18, 8) = 240 : CouleurFroid_B(18, 8) = 255
                CouleurFroid_R(18, 9) = 80 : CouleurFroid_G(18, 9) = 220 : CouleurFroid_B(18, 9) = 255
                CouleurFroid_R(18, 10) = 70 : CouleurFroid_G(18, 10) = 200 : CouleurFroid_B(18, 10) = 255
                CouleurFroid_R(18, 11) = 70 : CouleurFroid_G(18, 11) = 190 : CouleurFroid_B(18, 11) = 255
                CouleurFroid_R(18, 12) = 60 : CouleurFroid_G(18, 12) = 170 : CouleurFroid_B(18, 12) = 255
                CouleurFroid_R(18, 13) = 60 : CouleurFroid_G(18, 13) = 140 : CouleurFroid_B(18, 13) = 255
                CouleurFroid_R(18, 14) = 50 : CouleurFroid_G(18, 14) = 80 : CouleurFroid_B(18, 14) = 255
                CouleurFroid_R(18, 15) = 35 : CouleurFroid_G(18, 15) = 50 : CouleurFroid_B(18, 15) = 220
                CouleurFroid_R(18, 16) = 35 : CouleurFroid_G(18, 16) = 50 : CouleurFroid_B(18, 16) = 190
                CouleurFroid_R(18, 17) = 35 : CouleurFroid_G(18, 17) = 50 : CouleurFroid_B(18, 17) = 140
                CouleurFroid_R(18, 18) = 35 : CouleurFroid_G(18, 18) = 50 : CouleurFroid_B(18, 18) = 110
            ' Row 17 is row 18 without 80,240,255, so green falls from 255 straight to 220 at
            ' index 8.
            Case 17
                CouleurFroid_R(17, 1) = 240 : CouleurFroid_G(17, 1) = 255 : CouleurFroid_B(17, 1) = 255
                CouleurFroid_R(17, 2) = 220 : CouleurFroid_G(17, 2) = 255 : CouleurFroid_B(17, 2) = 255
                CouleurFroid_R(17, 3) = 200 : CouleurFroid_G(17, 3) = 255 : CouleurFroid_B(17, 3) = 255
                CouleurFroid_R(17, 4) = 180 : CouleurFroid_G(17, 4) = 255 : CouleurFroid_B(17, 4) = 255
                CouleurFroid_R(17, 5) = 160 : CouleurFroid_G(17, 5) = 255 : CouleurFroid_B(17, 5) = 255
                CouleurFroid_R(17, 6) = 140 : CouleurFroid_G(17, 6) = 255 : CouleurFroid_B(17, 6) = 255
                CouleurFroid_R(17, 7) = 90 : CouleurFroid_G(17, 7) = 255 : CouleurFroid_B(17, 7) = 255
                CouleurFroid_R(17, 8) = 80 : CouleurFroid_G(17, 8) = 220 : CouleurFroid_B(17, 8) = 255
                CouleurFroid_R(17, 9) = 70 : CouleurFroid_G(17, 9) = 200 : CouleurFroid_B(17, 9) = 255
                CouleurFroid_R(17, 10) = 70 : CouleurFroid_G(17, 10) = 190 : CouleurFroid_B(17, 10) = 255
                CouleurFroid_R(17, 11) = 60 : CouleurFroid_G(17, 11) = 170 : CouleurFroid_B(17, 11) = 255
                CouleurFroid_R(17, 12) = 60 : CouleurFroid_G(17, 12) = 140 : CouleurFroid_B(17, 12) = 255
                CouleurFroid_R(17, 13) = 50 : CouleurFroid_G(17, 13) = 80 : CouleurFroid_B(17, 13) = 255
                CouleurFroid_R(17, 14) = 35 : CouleurFroid_G(17, 14) = 50 : CouleurFroid_B(17, 14) = 220
                CouleurFroid_R(17, 15) = 35 : CouleurFroid_G(17, 15) = 50 : CouleurFroid_B(17, 15) = 190
                CouleurFroid_R(17, 16) = 35 : CouleurFroid_G(17, 16) = 50 : CouleurFroid_B(17, 16) = 140
                CouleurFroid_R(17, 17) = 35 : CouleurFroid_G(17, 17) = 50 : CouleurFroid_B(17, 17) = 110
            ' Row 16 is row 17 without 220,255,255, so at the pale end red runs 240, 200 and 180.
            Case 16
                CouleurFroid_R(16, 1) = 240 : CouleurFroid_G(16, 1) = 255 : CouleurFroid_B(16, 1) = 255
                CouleurFroid_R(16, 2) = 200 : CouleurFroid_G(16, 2) = 255 : CouleurFroid_B(16, 2) = 255
                CouleurFroid_R(16, 3) = 180 : CouleurFroid_G(16, 3) = 255 : CouleurFroid_B(16, 3) = 255
                CouleurFroid_R(16, 4) = 160 : CouleurFroid_G(16, 4) = 255 : CouleurFroid_B(16, 4) = 255
                CouleurFroid_R(16, 5) = 140 : CouleurFroid_G(16, 5) = 255 : CouleurFroid_B(16, 5) = 255
                CouleurFroid_R(16, 6) = 90 : CouleurFroid_G(16, 6) = 255 : CouleurFroid_B(16, 6) = 255
                CouleurFroid_R(16, 7) = 80 : CouleurFroid_G(16, 7) = 220 : CouleurFroid_B(16, 7) = 255
                CouleurFroid_R(16, 8) = 70 : CouleurFroid_G(16, 8) = 200 : CouleurFroid_B(16, 8) = 255
                CouleurFroid_R(16, 9) = 70 : CouleurFroid_G(16, 9) = 190 : CouleurFroid_B(16, 9) = 255
                CouleurFroid_R(16, 10) = 60 : CouleurFroid_G(16, 10) = 170 : CouleurFroid_B(16, 10) = 255
                CouleurFroid_R(16, 11) = 60 : CouleurFroid_G(16, 11) = 140 : CouleurFroid_B(16, 11) = 255
                CouleurFroid_R(16, 12) = 50 : CouleurFroid_G(16, 12) = 80 : CouleurFroid_B(16, 12) = 255
                CouleurFroid_R(16, 13) = 35 : CouleurFroid_G(16, 13) = 50 : CouleurFroid_B(16, 13) = 220
                CouleurFroid_R(16, 14) = 35 : CouleurFroid_G(16, 14) = 50 : CouleurFroid_B(16, 14) = 190
                CouleurFroid_R(16, 15) = 35 : CouleurFroid_G(16, 15) = 50 : CouleurFroid_B(16, 15) = 140
                CouleurFroid_R(16, 16) = 35 : CouleurFroid_G(16, 16) = 50 : CouleurFroid_B(16, 16) = 110
            ' Row 15 is row 16 without 180,255,255, so red goes from 200 to 160 in one step.
            Case 15
                CouleurFroid_R(15, 1) = 240 : CouleurFroid_G(15, 1) = 255 : CouleurFroid_B(15, 1) = 255
                CouleurFroid_R(15, 2) = 200 : CouleurFroid_G(15, 2) = 255 : CouleurFroid_B(15, 2) = 255
                CouleurFroid_R(15, 3) = 160 : CouleurFroid_G(15, 3) = 255 : CouleurFroid_B(15, 3) = 255
                CouleurFroid_R(15, 4) = 140 : CouleurFroid_G(15, 4) = 255 : CouleurFroid_B(15, 4) = 255
                CouleurFroid_R(15, 5) = 90 : CouleurFroid_G(15, 5) = 255 : CouleurFroid_B(15, 5) = 255
                CouleurFroid_R(15, 6) = 80 : CouleurFroid_G(15, 6) = 220 : CouleurFroid_B(15, 6) = 255
                CouleurFroid_R(15, 7) = 70 : CouleurFroid_G(15, 7) = 200 : CouleurFroid_B(15, 7) = 255
                CouleurFroid_R(15, 8) = 70 : CouleurFroid_G(15, 8) = 190 : CouleurFroid_B(15, 8) = 255
                CouleurFroid_R(15, 9) = 60 : CouleurFroid_G(15, 9) = 170 : CouleurFroid_B(15, 9) = 255
                CouleurFroid_R(15, 10) = 60 : CouleurFroid_G(15, 10) = 140 : CouleurFroid_B(15, 10) = 255
                CouleurFroid_R(15, 11) = 50 : CouleurFroid_G(15, 11) = 80 : CouleurFroid_B(15, 11) = 255
                CouleurFroid_R(15, 12) = 35 : CouleurFroid_G(15, 12) = 50 : CouleurFroid_B(15, 12) = 220
                CouleurFroid_R(15, 13) = 35 : CouleurFroid_G(15, 13) = 50 : CouleurFroid_B(15, 13) = 190
                CouleurFroid_R(15, 14) = 35 : CouleurFroid_G(15, 14) = 50 : CouleurFroid_B(15, 14) = 140
                CouleurFroid_R(15, 15) = 35 : CouleurFroid_G(15, 15) = 50 : CouleurFroid_B(15, 15) = 110
            ' Row 14 is row 15 without its last entry 35,50,110, so its deepest cold colour is
            ' 35,50,140.
            Case 14
                CouleurFroid_R(14, 1) = 240 : CouleurFroid_G(14, 1) = 255 : CouleurFroid_B(14, 1) = 255
                CouleurFroid_R(14, 2) = 200 : CouleurFroid_G(14, 2) = 255 : CouleurFroid_B(14, 2) = 255
                CouleurFroid_R(14, 3) = 160 : CouleurFroid_G(14, 3) = 255 : CouleurFroid_B(14, 3) = 255
                CouleurFroid_R(14, 4) = 140 : CouleurFroid_G(14, 4) = 255 : CouleurFroid_B(14, 4) = 255
                CouleurFroid_R(14, 5) = 90 : CouleurFroid_G(14, 5) = 255 : CouleurFroid_B(14, 5) = 255
                CouleurFroid_R(14, 6) = 80 : CouleurFroid_G(14, 6) = 220 : CouleurFroid_B(14, 6) = 255
                CouleurFroid_R(14, 7) = 70 : CouleurFroid_G(14, 7) = 200 : CouleurFroid_B(14, 7) = 255
                CouleurFroid_R(14, 8) = 70 : CouleurFroid_G(14, 8) = 190 : CouleurFroid_B(14, 8) = 255
                CouleurFroid_R(14, 9) = 60 : CouleurFroid_G(14, 9) = 170 : CouleurFroid_B(14, 9) = 255
                CouleurFroid_R(14, 10) = 60 : CouleurFroid_G(14, 10) = 140 : CouleurFroid_B(14, 10) = 255
                CouleurFroid_R(14, 11) = 50 : CouleurFroid_G(14, 11) = 80 : CouleurFroid_B(14, 11) = 255
                CouleurFroid_R(14, 12) = 35 : CouleurFroid_G(14, 12) = 50 : CouleurFroid_B(14, 12) = 220
                CouleurFroid_R(14, 13) = 35 : CouleurFroid_G(14, 13) = 50 : CouleurFroid_B(14, 13) = 190
                CouleurFroid_R(14, 14) = 35 : CouleurFroid_G(14, 14) = 50 : CouleurFroid_B(14, 14) = 140
            ' Row 13 is row 14 without 35,50,220, so blue falls from 255 straight to 190 at index
            ' 12.
            Case 13
                CouleurFroid_R(13, 1) = 240 : CouleurFroid_G(13, 1) = 255 : CouleurFroid_B(13, 1) = 255
                CouleurFroid_R(13, 2) = 200 : CouleurFroid_G(13, 2) = 255 : CouleurFroid_B(13, 2) = 255
                CouleurFroid_R(13, 3) = 160 : CouleurFroid_G(13, 3) = 255 : CouleurFroid_B(13, 3) = 255
                CouleurFroid_R(13, 4) = 140 : CouleurFroid_G(13, 4) = 255 : CouleurFroid_B(13, 4) = 255
                CouleurFroid_R(13, 5) = 90 : CouleurFroid_G(13, 5) = 255 : CouleurFroid_B(13, 5) = 255
                CouleurFroid_R(13, 6) = 80 : CouleurFroid_G(13, 6) = 220 : CouleurFroid_B(13, 6) = 255
                CouleurFroid_R(13, 7) = 70 : CouleurFroid_G(13, 7) = 200 : CouleurFroid_B(13, 7) = 255
                CouleurFroid_R(13, 8) = 70 : CouleurFroid_G(13, 8) = 190 : CouleurFroid_B(13, 8) = 255
                CouleurFroid_R(13, 9) = 60 : CouleurFroid_G(13, 9) = 170 : CouleurFroid_B(13, 9) = 255
                CouleurFroid_R(13, 10) = 60 : CouleurFroid_G(13, 10) = 140 : CouleurFroid_B(13, 10) = 255
                CouleurFroid_R(13, 11) = 50 : CouleurFroid_G(13, 11) = 80 : CouleurFroid_B(13, 11) = 255
                CouleurFroid_R(13, 12) = 35 : CouleurFroid_G(13, 12) = 50 : CouleurFroid_B(13, 12) = 190
                CouleurFroid_R(13, 13) = 35 : CouleurFroid_G(13, 13) = 50 : CouleurFroid_B(13, 13) = 140
            ' Row 12 is row 13 without 60,170,255, so green falls from 190 to 140 at index 9.
            Case 12
                CouleurFroid_R(12, 1) = 240 : CouleurFroid_G(12, 1) = 255 : CouleurFroid_B(12, 1) = 255
                CouleurFroid_R(12, 2) = 200 : CouleurFroid_G(12, 2) = 255 : CouleurFroid_B(12, 2) = 255
                CouleurFroid_R(12, 3) = 160 : CouleurFroid_G(12, 3) = 255 : CouleurFroid_B(12, 3) = 255
                CouleurFroid_R(12, 4) = 140 : CouleurFroid_G(12, 4) = 255 : CouleurFroid_B(12, 4) = 255
                CouleurFroid_R(12, 5) = 90 : CouleurFroid_G(12, 5) = 255 : CouleurFroid_B(12, 5) = 255
                CouleurFroid_R(12, 6) = 80 : CouleurFroid_G(12, 6) = 220 : CouleurFroid_B(12, 6) = 255
                CouleurFroid_R(12, 7) = 70 : CouleurFroid_G(12, 7) = 200 : CouleurFroid_B(12, 7) = 255
                CouleurFroid_R(12, 8) = 70 : CouleurFroid_G(12, 8) = 190 : CouleurFroid_B(12, 8) = 255
                CouleurFroid_R(12, 9) = 60 : CouleurFroid_G(12, 9) = 140 : CouleurFroid_B(12, 9) = 255
                CouleurFroid_R(12, 10) = 50 : CouleurFroid_G(12, 10) = 80 : CouleurFroid_B(12, 10) = 255
                CouleurFroid_R(12, 11) = 35 : CouleurFroid_G(12, 11) = 50 : CouleurFroid_B(12, 11) = 190
                CouleurFroid_R(12, 12) = 35 : CouleurFroid_G(12, 12) = 50 : CouleurFroid_B(12, 12) = 140
            ' Row 11 is row 12 without 70,200,255, so 80,220,255 is followed directly by
            ' 70,190,255.
            Case 11
                CouleurFroid_R(11, 1) = 240 : CouleurFroid_G(11, 1) = 255 : CouleurFroid_B(11, 1) = 255
                CouleurFroid_R(11, 2) = 200 : CouleurFroid_G(11, 2) = 255 : CouleurFroid_B(11, 2) = 255
                CouleurFroid_R(11, 3) = 160 : CouleurFroid_G(11, 3) = 255 : CouleurFroid_B(11, 3) = 255
                CouleurFroid_R(11, 4) = 140 : CouleurFroid_G(11, 4) = 255 : CouleurFroid_B(11, 4) = 255
                CouleurFroid_R(11, 5) = 90 : CouleurFroid_G(11, 5) = 255 : CouleurFroid_B(11, 5) = 255
                CouleurFroid_R(11, 6) = 80 : CouleurFroid_G(11, 6) = 220 : CouleurFroid_B(11, 6) = 255
                CouleurFroid_R(11, 7) = 70 : CouleurFroid_G(11, 7) = 190 : CouleurFroid_B(11, 7) = 255
                CouleurFroid_R(11, 8) = 60 : CouleurFroid_G(11, 8) = 140 : CouleurFroid_B(11, 8) = 255
                CouleurFroid_R(11, 9) = 50 : CouleurFroid_G(11, 9) = 80 : CouleurFroid_B(11, 9) = 255
                CouleurFroid_R(11, 10) = 35 : CouleurFroid_G(11, 10) = 50 : CouleurFroid_B(11, 10) = 190
                CouleurFroid_R(11, 11) = 35 : CouleurFroid_G(11, 11) = 50 : CouleurFroid_B(11, 11) = 140
            ' Row 10 is row 11 without 140,255,255, so red falls from 160 to 90 between indices 3
            ' and 4.
            Case 10
                CouleurFroid_R(10, 1) = 240 : CouleurFroid_G(10, 1) = 255 : CouleurFroid_B(10, 1) = 255
                CouleurFroid_R(10, 2) = 200 : CouleurFroid_G(10, 2) = 255 : CouleurFroid_B(10, 2) = 255
                CouleurFroid_R(10, 3) = 160 : CouleurFroid_G(10, 3) = 255 : CouleurFroid_B(10, 3) = 255
                CouleurFroid_R(10, 4) = 90 : CouleurFroid_G(10, 4) = 255 : CouleurFroid_B(10, 4) = 255
                CouleurFroid_R(10, 5) = 80 : CouleurFroid_G(10, 5) = 220 : CouleurFroid_B(10, 5) = 255
                CouleurFroid_R(10, 6) = 70 : CouleurFroid_G(10, 6) = 190 : CouleurFroid_B(10, 6) = 255
                CouleurFroid_R(10, 7) = 60 : CouleurFroid_G(10, 7) = 140 : CouleurFroid_B(10, 7) = 255
                CouleurFroid_R(10, 8) = 50 : CouleurFroid_G(10, 8) = 80 : CouleurFroid_B(10, 8) = 255
                CouleurFroid_R(10, 9) = 35 : CouleurFroid_G(10, 9) = 50 : CouleurFroid_B(10, 9) = 190
                CouleurFroid_R(10, 10) = 35 : CouleurFroid_G(10, 10) = 50 : CouleurFroid_B(10, 10) = 140
            ' Row 9 is not a subset of row 10. From index 6 it uses 70,200,255, 50,110,255 and
            ' 35,50,220, where row 10 has 70,190,255, 60,140,255, 50,80,255 and 35,50,190.
            Case 9
                CouleurFroid_R(9, 1) = 240 : CouleurFroid_G(9, 1) = 255 : CouleurFroid_B(9, 1) = 255
                CouleurFroid_R(9, 2) = 200 : CouleurFroid_G(9, 2) = 255 : CouleurFroid_B(9, 2) = 255
                CouleurFroid_R(9, 3) = 160 : CouleurFroid_G(9, 3) = 255 : CouleurFroid_B(9, 3) = 255
                CouleurFroid_R(9, 4) = 90 : CouleurFroid_G(9, 4) = 255 : CouleurFroid_B(9, 4) = 255
                CouleurFroid_R(9, 5) = 80 : CouleurFroid_G(9, 5) = 220 : CouleurFroid_B(9, 5) = 255
                CouleurFroid_R(9, 6) = 70 : CouleurFroid_G(9, 6) = 200 : CouleurFroid_B(9, 6) = 255
                CouleurFroid_R(9, 7) = 50 : CouleurFroid_G(9, 7) = 110 : CouleurFroid_B(9, 7) = 255
                CouleurFroid_R(9, 8) = 35 : CouleurFroid_G(9, 8) = 50 : CouleurFroid_B(9, 8) = 220
                CouleurFroid_R(9, 9) = 35 : CouleurFroid_G(9, 9) = 50 : CouleurFroid_B(9, 9) = 140
            ' Row 8 starts at 220,255,255 rather than 240,255,255. From index 3 on, it equals row
            ' 9 from index 4 on.
            Case 8
                CouleurFroid_R(8, 1) = 220 : CouleurFroid_G(8, 1) = 255 : CouleurFroid_B(8, 1) = 255
                CouleurFroid_R(8, 2) = 180 : CouleurFroid_G(8, 2) = 255 : CouleurFroid_B(8, 2) = 255
                CouleurFroid_R(8, 3) = 90 : CouleurFroid_G(8, 3) = 255 : CouleurFroid_B(8, 3) = 255
                CouleurFroid_R(8, 4) = 80 : CouleurFroid_G(8, 4) = 220 : CouleurFroid_B(8, 4) = 255
                CouleurFroid_R(8, 5) = 70 : CouleurFroid_G(8, 5) = 200 : CouleurFroid_B(8, 5) = 255
                CouleurFroid_R(8, 6) = 50 : CouleurFroid_G(8, 6) = 110 : CouleurFroid_B(8, 6) = 255
                CouleurFroid_R(8, 7) = 35 : CouleurFroid_G(8, 7) = 50 : CouleurFroid_B(8, 7) = 220
                CouleurFroid_R(8, 8) = 35 : CouleurFroid_G(8, 8) = 50 : CouleurFroid_B(8, 8) = 140
            ' Row 7 shares its first two entries with row 8. It then takes a different path,
            ' through 80,240,255 and 60,140,255, and ends on 35,50,170.
            Case 7
                CouleurFroid_R(7, 1) = 220 : CouleurFroid_G(7, 1) = 255 : CouleurFroid_B(7, 1) = 255
                CouleurFroid_R(7, 2) = 180 : CouleurFroid_G(7, 2) = 255 : CouleurFroid_B(7, 2) = 255
                CouleurFroid_R(7, 3) = 80 : CouleurFroid_G(7, 3) = 240 : CouleurFroid_B(7, 3) = 255
                CouleurFroid_R(7, 4) = 70 : CouleurFroid_G(7, 4) = 200 : CouleurFroid_B(7, 4) = 255
                CouleurFroid_R(7, 5) = 60 : CouleurFroid_G(7, 5) = 140 : CouleurFroid_B(7, 5) = 255
                CouleurFroid_R(7, 6) = 50 : CouleurFroid_G(7, 6) = 80 : CouleurFroid_B(7, 6) = 255
                CouleurFroid_R(7, 7) = 35 : CouleurFroid_G(7, 7) = 50 : CouleurFroid_B(7, 7) = 170
            ' Row 6 matches row 7 up to index 4, then jumps to 50,110,255 and ends at 35,50,190.
            Case 6
                CouleurFroid_R(6, 1) = 220 : CouleurFroid_G(6, 1) = 255 : CouleurFroid_B(6, 1) = 255
                CouleurFroid_R(6, 2) = 180 : CouleurFroid_G(6, 2) = 255 : CouleurFroid_B(6, 2) = 255
                CouleurFroid_R(6, 3) = 80 : CouleurFroid_G(6, 3) = 240 : CouleurFroid_B(6, 3) = 255
                CouleurFroid_R(6, 4) = 70 : CouleurFroid_G(6, 4) = 200 : CouleurFroid_B(6, 4) = 255
                CouleurFroid_R(6, 5) = 50 : CouleurFroid_G(6, 5) = 110 : CouleurFroid_B(6, 5) = 255
                CouleurFroid_R(6, 6) = 35 : CouleurFroid_G(6, 6) = 50 : CouleurFroid_B(6, 6) = 190
            ' Row 5 is row 6 with its first three entries replaced by 200,255,255 and 90,255,255.
            ' From 70,200,255 on, the two rows match.
            Case 5
                CouleurFroid_R(5, 1) = 200 : CouleurFroid_G(5, 1) = 255 : CouleurFroid_B(5, 1) = 255
                CouleurFroid_R(5, 2) = 90 : CouleurFroid_G(5, 2) = 255 : CouleurFroid_B(5, 2) = 255
                CouleurFroid_R(5, 3) = 70 : CouleurFroid_G(5, 3) = 200 : CouleurFroid_B(5, 3) = 255
                CouleurFroid_R(5, 4) = 50 : CouleurFroid_G(5, 4) = 110 : CouleurFroid_B(5, 4) = 255
                CouleurFroid_R(5, 5) = 35 : CouleurFroid_G(5, 5) = 50 : CouleurFroid_B(5, 5) = 190
            ' Row 4 is row 5 with its last two entries replaced by the single 35,50,220.
            Case 4
                CouleurFroid_R(4, 1) = 200 : CouleurFroid_G(4, 1) = 255 : CouleurFroid_B(4, 1) = 255
                CouleurFroid_R(4, 2) = 90 : CouleurFroid_G(4, 2) = 255 : CouleurFroid_B(4, 2) = 255
                CouleurFroid_R(4, 3) = 70 : CouleurFroid_G(4, 3) = 200 : CouleurFroid_B(4, 3) = 255
                CouleurFroid_R(4, 4) = 35 : CouleurFroid_G(4, 4) = 50 : CouleurFroid_B(4, 4) = 220
            ' With two or three classes on the longer side, the palest cold colour available is
            ' 140,255,255.
            Case 3
                CouleurFroid_R(3, 1) = 140 : CouleurFroid_G(3, 1) = 255 : CouleurFroid_B(3, 1) = 255
                CouleurFroid_R(3, 2) = 70 : CouleurFroid_G(3, 2) = 200 : CouleurFroid_B(3, 2) = 255
                CouleurFroid_R(3, 3) = 35 : CouleurFroid_G(3, 3) = 50 : CouleurFroid_B(3, 3) = 220
            Case 2
                CouleurFroid_R(2, 1) = 140 : CouleurFroid_G(2, 1) = 255 : CouleurFroid_B(2, 1) = 255
                CouleurFroid_R(2, 2) = 35 : CouleurFroid_G(2, 2) = 50 : CouleurFroid_B(2, 2) = 220
            Case 1
                CouleurFroid_R(1, 1) = 35 : CouleurFroid_G(1, 1) = 50 : CouleurFroid_B(1, 1) = 220
        End Select
        '---------------------------------------------------------------
        'Affectation des couleurs dans le tableau principal
        '---------------------------------------------------------------
        CouleurLissage_R(Nb, 0) = 255 : CouleurLissage_G(Nb, 0) = 255 : CouleurLissage_B(Nb, 0) = 255
        ' A single As clause types every name in its list, so Decalage1 and Decalage2 are both
        ' Integer, as are Fin1 and Fin2 below.
        Dim Decalage1, Decalage2 As Integer
        Dim Fin1, Fin2 As Integer
        ' m indexes the ramp tables in both loops, counting up in the warm loop and down in the
        ' cold one.
        Dim m As Long
        ' Warm classes begin right after the last cold slot.
        Decalage1 = NclassesFroides
        ' The warm loop always starts at index 1, the palest end of the row. If NclassesFroides
        ' holds 0 when the second branch runs with Nb = 6, Fin1 is 6 and slots 1 to 6 receive the
        ' whole of row 6, from 255,255,179 to 191,0,0.
        Fin1 = MaxChaud
        ' Warm colours go into slots NclassesFroides + 1 to Nb in ramp order, palest first. With
        ' Nb = 10 and 3 cold classes, slots 4 to 10 receive CouleurChaud_R(7,1) to
        ' CouleurChaud_R(7,7), the whole seven-step ramp. If Fin1 is 0 or less, the loop does not run.
        For m = 1 To Fin1
            ' The column m + Decalage1 runs from NclassesFroides + 1 up to Nb. When
            ' NclassesFroides lies between 0 and Nb, the warm slots therefore never overlap the
            ' cold slots 1 to NclassesFroides.
            CouleurLissage_R(Nb, m + Decalage1) = CouleurChaud_R(NombreMaximum, m)
            CouleurLissage_G(Nb, m + Decalage1) = CouleurChaud_G(NombreMaximum, m)
            CouleurLissage_B(Nb, m + Decalage1) = CouleurChaud_B(NombreMaximum, m)
        Next
        ' Decalage2 counts slots upward from 1 while m counts ramp indices downward, which pairs
        ' the deepest cold entry with slot 1.
        Decalage2 = 0
        ' Cold colours are copied in reverse order. Slot 1 gets the darkest blue in use, which is
        ' ramp index NclassesFroides. Slot NclassesFroides gets the palest, index 1. This way the
        ' shade deepens away from zero on both sides. Example: Nb = 10 with 3 cold classes puts
        ' CouleurFroid_R(7,3), CouleurFroid_R(7,2) and CouleurFroid_R(7,1) into slots 1, 2 and 3.
        ' When NclassesFroides is 0 this loop does not run and every slot is warm.
        For m = NclassesFroides To 1 Step -1
            ' Decalage2 is increased before the write, so the first cold colour lands in slot 1
            ' and the white slot 0 keeps the value set above.
            Decalage2 = Decalage2 + 1
            ' Example: Nb = 20 with no negative label gives 10 cold classes and NombreMaximum 10.
            ' Slot 1 gets CouleurFroid(10,10), 35,50,140, and slot 10 gets CouleurFroid(10,1),
            ' 240,255,255, while slots 11 to 20 get warm row 10, from 255,255,179 to 70,0,0.
            CouleurLissage_R(Nb, Decalage2) = CouleurFroid_R(NombreMaximum, m)
            CouleurLissage_G(Nb, Decalage2) = CouleurFroid_G(NombreMaximum, m)
            CouleurLissage_B(Nb, Decalage2) = CouleurFroid_B(NombreMaximum, m)
        Next
    End Sub


End Module
