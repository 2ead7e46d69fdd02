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
        Dim i, Nb As Integer
        Dim nombretotal As Long
        Dim element As Object
        'Calcul du nombre de classes
        If Fform1.GroupBox38.Enabled = True Then
            ' The class count and the cold-class count are taken from the legend panel only while
            ' GroupBox38 is enabled.
            Nb = Fform1.NumericUpDown22.Value
            element = Fform1.Panel64.Controls
            ' NclassesFroides is shared, so it is reset before counting. Otherwise negatives from
            ' an earlier legend would add to this count.
            NclassesFroides = 0
            ' The collection is evaluated once before the loop starts, so reusing element as the
            ' loop variable still visits every control of Panel64. Every control is counted
            ' whatever its type. The late-bound .text call requires Option Strict Off.
            For Each element In element
                ' compte du nombre total d'éléments (classes de légende)
                nombretotal = nombretotal + 1
                'compte le nombre de classes froides
                If Val(element.text) < 0 Then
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
        Dim MaxFroid As Integer
        Dim MaxChaud As Integer
        Dim NombreMaximum As Integer
        ' MaxChaud is whatever remains after the cold classes. Example: Nb = 10 with 3 negative
        ' labels gives MaxFroid 3, MaxChaud 7 and NombreMaximum 7. If NclassesFroides is larger
        ' than Nb, MaxChaud is negative, NombreMaximum is the cold count, and no warm colour is
        ' written.
        MaxFroid = NclassesFroides
        MaxChaud = Nb - NclassesFroides
        If MaxFroid > MaxChaud Then
            NombreMaximum = MaxFroid
        Else
            NombreMaximum = MaxChaud
        End If
        '---------------------------------------------------------------
        'Calcul des classes
        '---------------------------------------------------------------
        Dim Red(20, 20) As Integer
        Dim Green(20, 20) As Integer
        Dim Blue(20, 20) As Integer
        ' The arrays are bounded 0 to 20 in each dimension, so an Nb above 20 raises
        ' IndexOutOfRangeException here. Red, Green and Blue hold the warm ramps, with one row per
        ' class count and the column giving the step away from zero. Column 0 of row Nb is white,
        ' and the copy loops below read only columns 1 and up.
        Red(Nb, 0) = 255 : Green(Nb, 0) = 255 : Blue(Nb, 0) = 255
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
                Red(20, 1) = 255 : Green(20, 1) = 255 : Blue(20, 1) = 217
                Red(20, 2) = 255 : Green(20, 2) = 255 : Blue(20, 2) = 179
                Red(20, 3) = 255 : Green(20, 3) = 255 : Blue(20, 3) = 153
                Red(20, 4) = 255 : Green(20, 4) = 255 : Blue(20, 4) = 102
                Red(20, 5) = 255 : Green(20, 5) = 255 : Blue(20, 5) = 0
                Red(20, 6) = 255 : Green(20, 6) = 230 : Blue(20, 6) = 0
                Red(20, 7) = 255 : Green(20, 7) = 204 : Blue(20, 7) = 0
                Red(20, 8) = 255 : Green(20, 8) = 179 : Blue(20, 8) = 0
                Red(20, 9) = 255 : Green(20, 9) = 153 : Blue(20, 9) = 0
                Red(20, 10) = 255 : Green(20, 10) = 127 : Blue(20, 10) = 0
                Red(20, 11) = 255 : Green(20, 11) = 102 : Blue(20, 11) = 0
                Red(20, 12) = 255 : Green(20, 12) = 85 : Blue(20, 12) = 0
                Red(20, 13) = 255 : Green(20, 13) = 26 : Blue(20, 13) = 0
                Red(20, 14) = 240 : Green(20, 14) = 0 : Blue(20, 14) = 0
                Red(20, 15) = 217 : Green(20, 15) = 0 : Blue(20, 15) = 0
                Red(20, 16) = 191 : Green(20, 16) = 0 : Blue(20, 16) = 0
                Red(20, 17) = 140 : Green(20, 17) = 0 : Blue(20, 17) = 0
                Red(20, 18) = 115 : Green(20, 18) = 0 : Blue(20, 18) = 0
                Red(20, 19) = 89 : Green(20, 19) = 0 : Blue(20, 19) = 0
                Red(20, 20) = 70 : Green(20, 20) = 0 : Blue(20, 20) = 0
            Case 19
                Red(19, 1) = 255 : Green(19, 1) = 255 : Blue(19, 1) = 179
                Red(19, 2) = 255 : Green(19, 2) = 255 : Blue(19, 2) = 153
                Red(19, 3) = 255 : Green(19, 3) = 255 : Blue(19, 3) = 102
                Red(19, 4) = 255 : Green(19, 4) = 255 : Blue(19, 4) = 0
                Red(19, 5) = 255 : Green(19, 5) = 230 : Blue(20, 5) = 0
                Red(19, 6) = 255 : Green(19, 6) = 204 : Blue(19, 6) = 0
                Red(19, 7) = 255 : Green(19, 7) = 179 : Blue(19, 7) = 0
                Red(19, 8) = 255 : Green(19, 8) = 153 : Blue(19, 8) = 0
                Red(19, 9) = 255 : Green(19, 9) = 127 : Blue(19, 9) = 0
                Red(19, 10) = 255 : Green(19, 10) = 102 : Blue(19, 10) = 0
                Red(19, 11) = 255 : Green(19, 11) = 85 : Blue(19, 11) = 0
                Red(19, 12) = 255 : Green(19, 12) = 26 : Blue(19, 12) = 0
                Red(19, 13) = 240 : Green(19, 13) = 0 : Blue(19, 13) = 0
                Red(19, 14) = 217 : Green(19, 14) = 0 : Blue(19, 14) = 0
                Red(19, 15) = 191 : Green(19, 15) = 0 : Blue(19, 15) = 0
                Red(19, 16) = 140 : Green(19, 16) = 0 : Blue(19, 16) = 0
                Red(19, 17) = 115 : Green(19, 17) = 0 : Blue(19, 17) = 0
                Red(19, 18) = 89 : Green(19, 18) = 0 : Blue(19, 18) = 0
                Red(19, 19) = 70 : Green(19, 19) = 0 : Blue(19, 19) = 0
            Case 18
                Red(18, 1) = 255 : Green(18, 1) = 255 : Blue(18, 1) = 179
                Red(18, 2) = 255 : Green(18, 2) = 255 : Blue(18, 2) = 153
                Red(18, 3) = 255 : Green(18, 3) = 255 : Blue(18, 3) = 102
                Red(18, 4) = 255 : Green(18, 4) = 255 : Blue(18, 4) = 0
                Red(18, 5) = 255 : Green(18, 5) = 230 : Blue(18, 5) = 0
                Red(18, 6) = 255 : Green(18, 6) = 204 : Blue(18, 6) = 0
                Red(18, 7) = 255 : Green(18, 7) = 179 : Blue(18, 7) = 0
                Red(18, 8) = 255 : Green(18, 8) = 153 : Blue(18, 8) = 0
                Red(18, 9) = 255 : Green(18, 9) = 127 : Blue(18, 9) = 0
                Red(18, 10) = 255 : Green(18, 10) = 102 : Blue(18, 10) = 0
                Red(18, 11) = 255 : Green(18, 11) = 85 : Blue(18, 11) = 0
                Red(18, 12) = 240 : Green(18, 12) = 0 : Blue(18, 12) = 0
                Red(18, 13) = 217 : Green(18, 13) = 0 : Blue(18, 13) = 0
                Red(18, 14) = 191 : Green(18, 14) = 0 : Blue(18, 14) = 0
                Red(18, 15) = 140 : Green(18, 15) = 0 : Blue(18, 15) = 0
                Red(18, 16) = 115 : Green(18, 16) = 0 : Blue(18, 16) = 0
                Red(18, 17) = 89 : Green(18, 17) = 0 : Blue(18, 17) = 0
                Red(18, 18) = 70 : Green(18, 18) = 0 : Blue(18, 18) = 0
            Case 17
                Red(17, 1) = 255 : Green(17, 1) = 255 : Blue(17, 1) = 179
                Red(17, 2) = 255 : Green(17, 2) = 255 : Blue(17, 2) = 153
                Red(17, 3) = 255 : Green(17, 3) = 255 : Blue(17, 3) = 102
                Red(17, 4) = 255 : Green(17, 4) = 255 : Blue(17, 4) = 0
                Red(17, 5) = 255 : Green(17, 5) = 230 : Blue(17, 5) = 0
                Red(17, 6) = 255 : Green(17, 6) = 204 : Blue(17, 6) = 0
                Red(17, 7) = 255 : Green(17, 7) = 179 : Blue(17, 7) = 0
                Red(17, 8) = 255 : Green(17, 8) = 153 : Blue(17, 8) = 0
                Red(17, 9) = 255 : Green(17, 9) = 127 : Blue(17, 9) = 0
                Red(17, 10) = 255 : Green(17, 10) = 102 : Blue(17, 10) = 0
                Red(17, 11) = 255 : Green(17, 11) = 85 : Blue(17, 11) = 0
                Red(17, 12) = 240 : Green(17, 12) = 0 : Blue(17, 12) = 0
                Red(17, 13) = 217 : Green(17, 13) = 0 : Blue(17, 13) = 0
                Red(17, 14) = 191 : Green(17, 14) = 0 : Blue(17, 14) = 0
                Red(17, 15) = 140 : Green(17, 15) = 0 : Blue(17, 15) = 0
                Red(17, 16) = 115 : Green(17, 16) = 0 : Blue(17, 16) = 0
                Red(17, 17) = 70 : Green(17, 17) = 0 : Blue(17, 17) = 0
            Case 16
                Red(16, 1) = 255 : Green(16, 1) = 255 : Blue(16, 1) = 179
                Red(16, 2) = 255 : Green(16, 2) = 255 : Blue(16, 2) = 153
                Red(16, 3) = 255 : Green(16, 3) = 255 : Blue(16, 3) = 102
                Red(16, 4) = 255 : Green(16, 4) = 230 : Blue(16, 4) = 0
                Red(16, 5) = 255 : Green(16, 5) = 204 : Blue(16, 5) = 0
                Red(16, 6) = 255 : Green(16, 6) = 179 : Blue(16, 6) = 0
                Red(16, 7) = 255 : Green(16, 7) = 153 : Blue(16, 7) = 0
                Red(16, 8) = 255 : Green(16, 8) = 127 : Blue(16, 8) = 0
                Red(16, 9) = 255 : Green(16, 9) = 102 : Blue(16, 9) = 0
                Red(16, 10) = 255 : Green(16, 10) = 85 : Blue(16, 10) = 0
                Red(16, 11) = 240 : Green(16, 11) = 0 : Blue(16, 11) = 0
                Red(16, 12) = 217 : Green(16, 12) = 0 : Blue(16, 12) = 0
                Red(16, 13) = 191 : Green(16, 13) = 0 : Blue(16, 13) = 0
                Red(16, 14) = 140 : Green(16, 14) = 0 : Blue(16, 14) = 0
                Red(16, 15) = 115 : Green(16, 15) = 0 : Blue(16, 15) = 0
                Red(16, 16) = 70 : Green(16, 16) = 0 : Blue(16, 16) = 0
            Case 15
                Red(15, 1) = 255 : Green(15, 1) = 255 : Blue(15, 1) = 179
                Red(15, 2) = 255 : Green(15, 2) = 255 : Blue(15, 2) = 153
                Red(15, 3) = 255 : Green(15, 3) = 255 : Blue(15, 3) = 102
                Red(15, 4) = 255 : Green(15, 4) = 230 : Blue(15, 4) = 0
                Red(15, 5) = 255 : Green(15, 5) = 204 : Blue(15, 5) = 0
                Red(15, 6) = 255 : Green(15, 6) = 179 : Blue(15, 6) = 0
                Red(15, 7) = 255 : Green(15, 7) = 153 : Blue(15, 7) = 0
                Red(15, 8) = 255 : Green(15, 8) = 127 : Blue(15, 8) = 0
                Red(15, 9) = 255 : Green(15, 9) = 102 : Blue(15, 9) = 0
                Red(15, 10) = 255 : Green(15, 10) = 85 : Blue(15, 10) = 0
                Red(15, 11) = 240 : Green(15, 11) = 0 : Blue(15, 11) = 0
                Red(15, 12) = 217 : Green(15, 12) = 0 : Blue(15, 12) = 0
                Red(15, 13) = 191 : Green(15, 13) = 0 : Blue(15, 13) = 0
                Red(15, 14) = 115 : Green(15, 14) = 0 : Blue(15, 14) = 0
                Red(15, 15) = 70 : Green(15, 15) = 0 : Blue(15, 15) = 0
            Case 14
                Red(14, 1) = 255 : Green(14, 1) = 255 : Blue(14, 1) = 179
                Red(14, 2) = 255 : Green(14, 2) = 255 : Blue(14, 2) = 153
                Red(14, 3) = 255 : Green(14, 3) = 255 : Blue(14, 3) = 102
                Red(14, 4) = 255 : Green(14, 4) = 230 : Blue(14, 4) = 0
                Red(14, 5) = 255 : Green(14, 5) = 204 : Blue(14, 5) = 0
                Red(14, 6) = 255 : Green(14, 6) = 179 : Blue(14, 6) = 0
                Red(14, 7) = 255 : Green(14, 7) = 127 : Blue(14, 7) = 0
                Red(14, 8) = 255 : Green(14, 8) = 102 : Blue(14, 8) = 0
                Red(14, 9) = 255 : Green(14, 9) = 85 : Blue(14, 9) = 0
                Red(14, 10) = 240 : Green(14, 10) = 0 : Blue(14, 10) = 0
                Red(14, 11) = 217 : Green(14, 11) = 0 : Blue(14, 11) = 0
                Red(14, 12) = 191 : Green(14, 12) = 0 : Blue(14, 12) = 0
                Red(14, 13) = 115 : Green(14, 13) = 0 : Blue(14, 13) = 0
                Red(14, 14) = 70 : Green(14, 14) = 0 : Blue(14, 14) = 0
            Case 13
                Red(13, 1) = 255 : Green(13, 1) = 255 : Blue(13, 1) = 179
                Red(13, 2) = 255 : Green(13, 2) = 255 : Blue(13, 2) = 102
                Red(13, 3) = 255 : Green(13, 3) = 230 : Blue(13, 3) = 0
                Red(13, 4) = 255 : Green(13, 4) = 204 : Blue(13, 4) = 0
                Red(13, 5) = 255 : Green(13, 5) = 179 : Blue(13, 5) = 0
                Red(13, 6) = 255 : Green(13, 6) = 127 : Blue(13, 6) = 0
                Red(13, 7) = 255 : Green(13, 7) = 102 : Blue(13, 7) = 0
                Red(13, 8) = 255 : Green(13, 8) = 85 : Blue(13, 8) = 0
                Red(13, 9) = 240 : Green(13, 9) = 0 : Blue(13, 9) = 0
                Red(13, 10) = 217 : Green(13, 10) = 0 : Blue(13, 10) = 0
                Red(13, 11) = 191 : Green(13, 11) = 0 : Blue(13, 11) = 0
                Red(13, 12) = 115 : Green(13, 12) = 0 : Blue(13, 12) = 0
                Red(13, 13) = 70 : Green(13, 13) = 0 : Blue(13, 13) = 0
            Case 12
                Red(12, 1) = 255 : Green(12, 1) = 255 : Blue(12, 1) = 179
                Red(12, 2) = 255 : Green(12, 2) = 255 : Blue(12, 2) = 102
                Red(12, 3) = 255 : Green(12, 3) = 230 : Blue(12, 3) = 0
                Red(12, 4) = 255 : Green(12, 4) = 204 : Blue(12, 4) = 0
                Red(12, 5) = 255 : Green(12, 5) = 179 : Blue(12, 5) = 0
                Red(12, 6) = 255 : Green(12, 6) = 127 : Blue(12, 6) = 0
                Red(12, 7) = 255 : Green(12, 7) = 102 : Blue(12, 7) = 0
                Red(12, 8) = 255 : Green(12, 8) = 85 : Blue(12, 8) = 0
                Red(12, 9) = 240 : Green(12, 9) = 0 : Blue(12, 9) = 0
                Red(12, 10) = 191 : Green(12, 10) = 0 : Blue(12, 10) = 0
                Red(12, 11) = 115 : Green(12, 11) = 0 : Blue(12, 11) = 0
                Red(12, 12) = 70 : Green(12, 12) = 0 : Blue(12, 12) = 0
            Case 11
                Red(11, 1) = 255 : Green(11, 1) = 255 : Blue(11, 1) = 179
                Red(11, 2) = 255 : Green(11, 2) = 255 : Blue(11, 2) = 102
                Red(11, 3) = 255 : Green(11, 3) = 230 : Blue(11, 3) = 0
                Red(11, 4) = 255 : Green(11, 4) = 204 : Blue(11, 4) = 0
                Red(11, 5) = 255 : Green(11, 5) = 179 : Blue(11, 5) = 0
                Red(11, 6) = 255 : Green(11, 6) = 127 : Blue(11, 6) = 0
                Red(11, 7) = 255 : Green(11, 7) = 85 : Blue(11, 7) = 0
                Red(11, 8) = 240 : Green(11, 8) = 0 : Blue(11, 8) = 0
                Red(11, 9) = 191 : Green(11, 9) = 0 : Blue(11, 9) = 0
                Red(11, 10) = 115 : Green(11, 10) = 0 : Blue(11, 10) = 0
                Red(11, 11) = 70 : Green(11, 11) = 0 : Blue(11, 11) = 0
            Case 10
                Red(10, 1) = 255 : Green(10, 1) = 255 : Blue(10, 1) = 179
                Red(10, 2) = 255 : Green(10, 2) = 255 : Blue(10, 2) = 102
                Red(10, 3) = 255 : Green(10, 3) = 230 : Blue(10, 3) = 0
                Red(10, 4) = 255 : Green(10, 4) = 179 : Blue(10, 4) = 0
                Red(10, 5) = 255 : Green(10, 5) = 127 : Blue(10, 5) = 0
                Red(10, 6) = 255 : Green(10, 6) = 85 : Blue(10, 6) = 0
                Red(10, 7) = 240 : Green(10, 7) = 0 : Blue(10, 7) = 0
                Red(10, 8) = 191 : Green(10, 8) = 0 : Blue(10, 8) = 0
                Red(10, 9) = 115 : Green(10, 9) = 0 : Blue(10, 9) = 0
                Red(10, 10) = 70 : Green(10, 10) = 0 : Blue(10, 10) = 0
            Case 9
                Red(9, 1) = 255 : Green(9, 1) = 255 : Blue(9, 1) = 179
                Red(9, 2) = 255 : Green(9, 2) = 255 : Blue(9, 2) = 102
                Red(9, 3) = 255 : Green(9, 3) = 230 : Blue(9, 3) = 0
                Red(9, 4) = 255 : Green(9, 4) = 179 : Blue(9, 4) = 0
                Red(9, 5) = 255 : Green(9, 5) = 127 : Blue(9, 5) = 0
                Red(9, 6) = 240 : Green(9, 6) = 0 : Blue(9, 6) = 0
                Red(9, 7) = 191 : Green(9, 7) = 0 : Blue(9, 7) = 0
                Red(9, 8) = 115 : Green(9, 8) = 0 : Blue(9, 8) = 0
                Red(9, 9) = 70 : Green(9, 9) = 0 : Blue(9, 9) = 0
            Case 8
                Red(8, 1) = 255 : Green(8, 1) = 255 : Blue(8, 1) = 179
                Red(8, 2) = 255 : Green(8, 2) = 255 : Blue(8, 2) = 102
                Red(8, 3) = 255 : Green(8, 3) = 230 : Blue(8, 3) = 0
                Red(8, 4) = 255 : Green(8, 4) = 179 : Blue(8, 4) = 0
                Red(8, 5) = 255 : Green(8, 5) = 127 : Blue(8, 5) = 0
                Red(8, 6) = 240 : Green(8, 6) = 0 : Blue(8, 6) = 0
                Red(8, 7) = 191 : Green(8, 7) = 0 : Blue(8, 7) = 0
                Red(8, 8) = 115 : Green(8, 8) = 0 : Blue(8, 8) = 0
            Case 7
                Red(7, 1) = 255 : Green(7, 1) = 255 : Blue(7, 1) = 179
                Red(7, 2) = 255 : Green(7, 2) = 255 : Blue(7, 2) = 102
                Red(7, 3) = 255 : Green(7, 3) = 230 : Blue(7, 3) = 0
                Red(7, 4) = 255 : Green(7, 4) = 179 : Blue(7, 4) = 0
                Red(7, 5) = 255 : Green(7, 5) = 127 : Blue(7, 5) = 0
                Red(7, 6) = 240 : Green(7, 6) = 0 : Blue(7, 6) = 0
                Red(7, 7) = 191 : Green(7, 7) = 0 : Blue(7, 7) = 0
            Case 6
                Red(6, 1) = 255 : Green(6, 1) = 255 : Blue(6, 1) = 179
                Red(6, 2) = 255 : Green(6, 2) = 255 : Blue(6, 2) = 110
                Red(6, 3) = 255 : Green(6, 3) = 204 : Blue(6, 3) = 0
                Red(6, 4) = 255 : Green(6, 4) = 127 : Blue(6, 4) = 0
                Red(6, 5) = 255 : Green(6, 5) = 0 : Blue(6, 5) = 0
                Red(6, 6) = 191 : Green(6, 6) = 0 : Blue(6, 6) = 0
            Case 5
                Red(5, 1) = 255 : Green(5, 1) = 255 : Blue(5, 1) = 179
                Red(5, 2) = 255 : Green(5, 2) = 255 : Blue(5, 2) = 110
                Red(5, 3) = 255 : Green(5, 3) = 204 : Blue(5, 3) = 0
                Red(5, 4) = 255 : Green(5, 4) = 127 : Blue(5, 4) = 0
                Red(5, 5) = 240 : Green(5, 5) = 0 : Blue(5, 5) = 0
            Case 4
                Red(4, 1) = 255 : Green(4, 1) = 255 : Blue(4, 1) = 110
                Red(4, 2) = 255 : Green(4, 2) = 204 : Blue(4, 2) = 0
                Red(4, 3) = 255 : Green(4, 3) = 127 : Blue(4, 3) = 0
                Red(4, 4) = 240 : Green(4, 4) = 0 : Blue(4, 4) = 0
            Case 3
                Red(3, 1) = 255 : Green(3, 1) = 255 : Blue(3, 1) = 110
                Red(3, 2) = 255 : Green(3, 2) = 127 : Blue(3, 2) = 0
                Red(3, 3) = 240 : Green(3, 3) = 0 : Blue(3, 3) = 0
            Case 2
                Red(2, 1) = 255 : Green(2, 1) = 255 : Blue(2, 1) = 0
                Red(2, 2) = 255 : Green(2, 2) = 26 : Blue(2, 2) = 0
            ' With one class on the longer side, both sides get their single strong entry instead
            ' of a pale one. Nb = 2 with one negative label gives a red-orange warm slot and a mid
            ' blue cold slot.
            Case 1
                Red(1, 1) = 255 : Green(1, 1) = 26 : Blue(1, 1) = 0
        End Select
        '---------------------------------------------------------------
        'Calcul des classes
        '---------------------------------------------------------------
        Dim Red_(20, 20) As Integer
        Dim Green_(20, 20) As Integer
        Dim Blue_(20, 20) As Integer
        ' Red_, Green_ and Blue_ hold the cold ramps in the same layout as the warm ones, so one
        ' NombreMaximum row serves both sides.
        Red_(Nb, 0) = 255 : Green_(Nb, 0) = 255 : Blue_(Nb, 0) = 255
        Select Case NombreMaximum
            Case 20
                ' The cold ramp for 20 classes starts with the palest cyan at index 1, next to
                ' zero. It goes through cyan and blue and ends at dark navy at index 20. It is
                ' read backwards when copied, so its deepest entry in use lands in slot 1.
                Red_(20, 1) = 240 : Green_(20, 1) = 255 : Blue_(20, 1) = 255
                Red_(20, 2) = 220 : Green_(20, 2) = 255 : Blue_(20, 2) = 255
                Red_(20, 3) = 200 : Green_(20, 3) = 255 : Blue_(20, 3) = 255
                Red_(20, 4) = 180 : Green_(20, 4) = 255 : Blue_(20, 4) = 255
                Red_(20, 5) = 160 : Green_(20, 5) = 255 : Blue_(20, 5) = 255
                Red_(20, 6) = 140 : Green_(20, 6) = 255 : Blue_(20, 6) = 255
                Red_(20, 7) = 90 : Green_(20, 7) = 255 : Blue_(20, 7) = 255
                Red_(20, 8) = 80 : Green_(20, 8) = 240 : Blue_(20, 8) = 255
                Red_(20, 9) = 80 : Green_(20, 9) = 220 : Blue_(20, 9) = 255
                Red_(20, 10) = 70 : Green_(20, 10) = 200 : Blue_(20, 10) = 255
                Red_(20, 11) = 70 : Green_(20, 11) = 190 : Blue_(20, 11) = 255
                Red_(20, 12) = 60 : Green_(20, 12) = 170 : Blue_(20, 12) = 255
                Red_(20, 13) = 60 : Green_(20, 13) = 140 : Blue_(20, 13) = 255
                Red_(20, 14) = 50 : Green_(20, 14) = 110 : Blue_(20, 14) = 255
                Red_(20, 15) = 50 : Green_(20, 15) = 80 : Blue_(20, 15) = 255
                Red_(20, 16) = 35 : Green_(20, 16) = 50 : Blue_(20, 16) = 220
                Red_(20, 17) = 35 : Green_(20, 17) = 50 : Blue_(20, 17) = 190
                Red_(20, 18) = 35 : Green_(20, 18) = 50 : Blue_(20, 18) = 170
                Red_(20, 19) = 35 : Green_(20, 19) = 50 : Blue_(20, 19) = 140
                Red_(20, 20) = 35 : Green_(20, 20) = 50 : Blue_(20, 20) = 110
            Case 19
                Red_(19, 1) = 240 : Green_(19, 1) = 255 : Blue_(19, 1) = 255
                Red_(19, 2) = 220 : Green_(19, 2) = 255 : Blue_(19, 2) = 255
                Red_(19, 3) = 200 : Green_(19, 3) = 255 : Blue_(19, 3) = 255
                Red_(19, 4) = 180 : Green_(19, 4) = 255 : Blue_(19, 4) = 255
                Red_(19, 5) = 160 : Green_(19, 5) = 255 : Blue_(19, 5) = 255
                Red_(19, 6) = 140 : Green_(19, 6) = 255 : Blue_(19, 6) = 255
                Red_(19, 7) = 90 : Green_(19, 7) = 255 : Blue_(19, 7) = 255
                Red_(19, 8) = 80 : Green_(19, 8) = 240 : Blue_(19, 8) = 255
                Red_(19, 9) = 80 : Green_(19, 9) = 220 : Blue_(19, 9) = 255
                Red_(19, 10) = 70 : Green_(19, 10) = 200 : Blue_(19, 10) = 255
                Red_(19, 11) = 70 : Green_(19, 11) = 190 : Blue_(19, 11) = 255
                Red_(19, 12) = 60 : Green_(19, 12) = 170 : Blue_(19, 12) = 255
                Red_(19, 13) = 60 : Green_(19, 13) = 140 : Blue_(19, 13) = 255
                Red_(19, 14) = 50 : Green_(19, 14) = 110 : Blue_(19, 14) = 255
                Red_(19, 15) = 50 : Green_(19, 15) = 80 : Blue_(19, 15) = 255
                Red_(19, 16) = 35 : Green_(19, 16) = 50 : Blue_(19, 16) = 220
                Red_(19, 17) = 35 : Green_(19, 17) = 50 : Blue_(19, 17) = 190
                Red_(19, 18) = 35 : Green_(19, 18) = 50 : Blue_(19, 18) = 140
                Red_(19, 19) = 35 : Green_(19, 19) = 50 : Blue_(19, 19) = 110
            Case 18
                Red_(18, 1) = 240 : Green_(18, 1) = 255 : Blue_(18, 1) = 255
                Red_(18, 2) = 220 : Green_(18, 2) = 255 : Blue_(18, 2) = 255
                Red_(18, 3) = 200 : Green_(18, 3) = 255 : Blue_(18, 3) = 255
                Red_(18, 4) = 180 : Green_(18, 4) = 255 : Blue_(18, 4) = 255
                Red_(18, 5) = 160 : Green_(18, 5) = 255 : Blue_(18, 5) = 255
                Red_(18, 6) = 140 : Green_(18, 6) = 255 : Blue_(18, 6) = 255
                Red_(18, 7) = 90 : Green_(18, 7) = 255 : Blue_(18, 7) = 255
                Red_(18, 8) = 80 : Green_(18, 8) = 240 : Blue_(18, 8) = 255
                Red_(18, 9) = 80 : Green_(18, 9) = 220 : Blue_(18, 9) = 255
                Red_(18, 10) = 70 : Green_(18, 10) = 200 : Blue_(18, 10) = 255
                Red_(18, 11) = 70 : Green_(18, 11) = 190 : Blue_(18, 11) = 255
                Red_(18, 12) = 60 : Green_(18, 12) = 170 : Blue_(18, 12) = 255
                Red_(18, 13) = 60 : Green_(18, 13) = 140 : Blue_(18, 13) = 255
                Red_(18, 14) = 50 : Green_(18, 14) = 80 : Blue_(18, 14) = 255
                Red_(18, 15) = 35 : Green_(18, 15) = 50 : Blue_(18, 15) = 220
                Red_(18, 16) = 35 : Green_(18, 16) = 50 : Blue_(18, 16) = 190
                Red_(18, 17) = 35 : Green_(18, 17) = 50 : Blue_(18, 17) = 140
                Red_(18, 18) = 35 : Green_(18, 18) = 50 : Blue_(18, 18) = 110
            Case 17
                Red_(17, 1) = 240 : Green_(17, 1) = 255 : Blue_(17, 1) = 255
                Red_(17, 2) = 220 : Green_(17, 2) = 255 : Blue_(17, 2) = 255
                Red_(17, 3) = 200 : Green_(17, 3) = 255 : Blue_(17, 3) = 255
                Red_(17, 4) = 180 : Green_(17, 4) = 255 : Blue_(17, 4) = 255
                Red_(17, 5) = 160 : Green_(17, 5) = 255 : Blue_(17, 5) = 255
                Red_(17, 6) = 140 : Green_(17, 6) = 255 : Blue_(17, 6) = 255
                Red_(17, 7) = 90 : Green_(17, 7) = 255 : Blue_(17, 7) = 255
                Red_(17, 8) = 80 : Green_(17, 8) = 220 : Blue_(17, 8) = 255
                Red_(17, 9) = 70 : Green_(17, 9) = 200 : Blue_(17, 9) = 255
                Red_(17, 10) = 70 : Green_(17, 10) = 190 : Blue_(17, 10) = 255
                Red_(17, 11) = 60 : Green_(17, 11) = 170 : Blue_(17, 11) = 255
                Red_(17, 12) = 60 : Green_(17, 12) = 140 : Blue_(17, 12) = 255
                Red_(17, 13) = 50 : Green_(17, 13) = 80 : Blue_(17, 13) = 255
                Red_(17, 14) = 35 : Green_(17, 14) = 50 : Blue_(17, 14) = 220
                Red_(17, 15) = 35 : Green_(17, 15) = 50 : Blue_(17, 15) = 190
                Red_(17, 16) = 35 : Green_(17, 16) = 50 : Blue_(17, 16) = 140
                Red_(17, 17) = 35 : Green_(17, 17) = 50 : Blue_(17, 17) = 110
            Case 16
                Red_(16, 1) = 240 : Green_(16, 1) = 255 : Blue_(16, 1) = 255
                Red_(16, 2) = 200 : Green_(16, 2) = 255 : Blue_(16, 2) = 255
                Red_(16, 3) = 180 : Green_(16, 3) = 255 : Blue_(16, 3) = 255
                Red_(16, 4) = 160 : Green_(16, 4) = 255 : Blue_(16, 4) = 255
                Red_(16, 5) = 140 : Green_(16, 5) = 255 : Blue_(16, 5) = 255
                Red_(16, 6) = 90 : Green_(16, 6) = 255 : Blue_(16, 6) = 255
                Red_(16, 7) = 80 : Green_(16, 7) = 220 : Blue_(16, 7) = 255
                Red_(16, 8) = 70 : Green_(16, 8) = 200 : Blue_(16, 8) = 255
                Red_(16, 9) = 70 : Green_(16, 9) = 190 : Blue_(16, 9) = 255
                Red_(16, 10) = 60 : Green_(16, 10) = 170 : Blue_(16, 10) = 255
                Red_(16, 11) = 60 : Green_(16, 11) = 140 : Blue_(16, 11) = 255
                Red_(16, 12) = 50 : Green_(16, 12) = 80 : Blue_(16, 12) = 255
                Red_(16, 13) = 35 : Green_(16, 13) = 50 : Blue_(16, 13) = 220
                Red_(16, 14) = 35 : Green_(16, 14) = 50 : Blue_(16, 14) = 190
                Red_(16, 15) = 35 : Green_(16, 15) = 50 : Blue_(16, 15) = 140
                Red_(16, 16) = 35 : Green_(16, 16) = 50 : Blue_(16, 16) = 110
            Case 15
                Red_(15, 1) = 240 : Green_(15, 1) = 255 : Blue_(15, 1) = 255
                Red_(15, 2) = 200 : Green_(15, 2) = 255 : Blue_(15, 2) = 255
                Red_(15, 3) = 160 : Green_(15, 3) = 255 : Blue_(15, 3) = 255
                Red_(15, 4) = 140 : Green_(15, 4) = 255 : Blue_(15, 4) = 255
                Red_(15, 5) = 90 : Green_(15, 5) = 255 : Blue_(15, 5) = 255
                Red_(15, 6) = 80 : Green_(15, 6) = 220 : Blue_(15, 6) = 255
                Red_(15, 7) = 70 : Green_(15, 7) = 200 : Blue_(15, 7) = 255
                Red_(15, 8) = 70 : Green_(15, 8) = 190 : Blue_(15, 8) = 255
                Red_(15, 9) = 60 : Green_(15, 9) = 170 : Blue_(15, 9) = 255
                Red_(15, 10) = 60 : Green_(15, 10) = 140 : Blue_(15, 10) = 255
                Red_(15, 11) = 50 : Green_(15, 11) = 80 : Blue_(15, 11) = 255
                Red_(15, 12) = 35 : Green_(15, 12) = 50 : Blue_(15, 12) = 220
                Red_(15, 13) = 35 : Green_(15, 13) = 50 : Blue_(15, 13) = 190
                Red_(15, 14) = 35 : Green_(15, 14) = 50 : Blue_(15, 14) = 140
                Red_(15, 15) = 35 : Green_(15, 15) = 50 : Blue_(15, 15) = 110
            Case 14
                Red_(14, 1) = 240 : Green_(14, 1) = 255 : Blue_(14, 1) = 255
                Red_(14, 2) = 200 : Green_(14, 2) = 255 : Blue_(14, 2) = 255
                Red_(14, 3) = 160 : Green_(14, 3) = 255 : Blue_(14, 3) = 255
                Red_(14, 4) = 140 : Green_(14, 4) = 255 : Blue_(14, 4) = 255
                Red_(14, 5) = 90 : Green_(14, 5) = 255 : Blue_(14, 5) = 255
                Red_(14, 6) = 80 : Green_(14, 6) = 220 : Blue_(14, 6) = 255
                Red_(14, 7) = 70 : Green_(14, 7) = 200 : Blue_(14, 7) = 255
                Red_(14, 8) = 70 : Green_(14, 8) = 190 : Blue_(14, 8) = 255
                Red_(14, 9) = 60 : Green_(14, 9) = 170 : Blue_(14, 9) = 255
                Red_(14, 10) = 60 : Green_(14, 10) = 140 : Blue_(14, 10) = 255
                Red_(14, 11) = 50 : Green_(14, 11) = 80 : Blue_(14, 11) = 255
                Red_(14, 12) = 35 : Green_(14, 12) = 50 : Blue_(14, 12) = 220
                Red_(14, 13) = 35 : Green_(14, 13) = 50 : Blue_(14, 13) = 190
                Red_(14, 14) = 35 : Green_(14, 14) = 50 : Blue_(14, 14) = 140
            Case 13
                Red_(13, 1) = 240 : Green_(13, 1) = 255 : Blue_(13, 1) = 255
                Red_(13, 2) = 200 : Green_(13, 2) = 255 : Blue_(13, 2) = 255
                Red_(13, 3) = 160 : Green_(13, 3) = 255 : Blue_(13, 3) = 255
                Red_(13, 4) = 140 : Green_(13, 4) = 255 : Blue_(13, 4) = 255
                Red_(13, 5) = 90 : Green_(13, 5) = 255 : Blue_(13, 5) = 255
                Red_(13, 6) = 80 : Green_(13, 6) = 220 : Blue_(13, 6) = 255
                Red_(13, 7) = 70 : Green_(13, 7) = 200 : Blue_(13, 7) = 255
                Red_(13, 8) = 70 : Green_(13, 8) = 190 : Blue_(13, 8) = 255
                Red_(13, 9) = 60 : Green_(13, 9) = 170 : Blue_(13, 9) = 255
                Red_(13, 10) = 60 : Green_(13, 10) = 140 : Blue_(13, 10) = 255
                Red_(13, 11) = 50 : Green_(13, 11) = 80 : Blue_(13, 11) = 255
                Red_(13, 12) = 35 : Green_(13, 12) = 50 : Blue_(13, 12) = 190
                Red_(13, 13) = 35 : Green_(13, 13) = 50 : Blue_(13, 13) = 140
            Case 12
                Red_(12, 1) = 240 : Green_(12, 1) = 255 : Blue_(12, 1) = 255
                Red_(12, 2) = 200 : Green_(12, 2) = 255 : Blue_(12, 2) = 255
                Red_(12, 3) = 160 : Green_(12, 3) = 255 : Blue_(12, 3) = 255
                Red_(12, 4) = 140 : Green_(12, 4) = 255 : Blue_(12, 4) = 255
                Red_(12, 5) = 90 : Green_(12, 5) = 255 : Blue_(12, 5) = 255
                Red_(12, 6) = 80 : Green_(12, 6) = 220 : Blue_(12, 6) = 255
                Red_(12, 7) = 70 : Green_(12, 7) = 200 : Blue_(12, 7) = 255
                Red_(12, 8) = 70 : Green_(12, 8) = 190 : Blue_(12, 8) = 255
                Red_(12, 9) = 60 : Green_(12, 9) = 140 : Blue_(12, 9) = 255
                Red_(12, 10) = 50 : Green_(12, 10) = 80 : Blue_(12, 10) = 255
                Red_(12, 11) = 35 : Green_(12, 11) = 50 : Blue_(12, 11) = 190
                Red_(12, 12) = 35 : Green_(12, 12) = 50 : Blue_(12, 12) = 140
            Case 11
                Red_(11, 1) = 240 : Green_(11, 1) = 255 : Blue_(11, 1) = 255
                Red_(11, 2) = 200 : Green_(11, 2) = 255 : Blue_(11, 2) = 255
                Red_(11, 3) = 160 : Green_(11, 3) = 255 : Blue_(11, 3) = 255
                Red_(11, 4) = 140 : Green_(11, 4) = 255 : Blue_(11, 4) = 255
                Red_(11, 5) = 90 : Green_(11, 5) = 255 : Blue_(11, 5) = 255
                Red_(11, 6) = 80 : Green_(11, 6) = 220 : Blue_(11, 6) = 255
                Red_(11, 7) = 70 : Green_(11, 7) = 190 : Blue_(11, 7) = 255
                Red_(11, 8) = 60 : Green_(11, 8) = 140 : Blue_(11, 8) = 255
                Red_(11, 9) = 50 : Green_(11, 9) = 80 : Blue_(11, 9) = 255
                Red_(11, 10) = 35 : Green_(11, 10) = 50 : Blue_(11, 10) = 190
                Red_(11, 11) = 35 : Green_(11, 11) = 50 : Blue_(11, 11) = 140
            Case 10
                Red_(10, 1) = 240 : Green_(10, 1) = 255 : Blue_(10, 1) = 255
                Red_(10, 2) = 200 : Green_(10, 2) = 255 : Blue_(10, 2) = 255
                Red_(10, 3) = 160 : Green_(10, 3) = 255 : Blue_(10, 3) = 255
                Red_(10, 4) = 90 : Green_(10, 4) = 255 : Blue_(10, 4) = 255
                Red_(10, 5) = 80 : Green_(10, 5) = 220 : Blue_(10, 5) = 255
                Red_(10, 6) = 70 : Green_(10, 6) = 190 : Blue_(10, 6) = 255
                Red_(10, 7) = 60 : Green_(10, 7) = 140 : Blue_(10, 7) = 255
                Red_(10, 8) = 50 : Green_(10, 8) = 80 : Blue_(10, 8) = 255
                Red_(10, 9) = 35 : Green_(10, 9) = 50 : Blue_(10, 9) = 190
                Red_(10, 10) = 35 : Green_(10, 10) = 50 : Blue_(10, 10) = 140
            Case 9
                Red_(9, 1) = 240 : Green_(9, 1) = 255 : Blue_(9, 1) = 255
                Red_(9, 2) = 200 : Green_(9, 2) = 255 : Blue_(9, 2) = 255
                Red_(9, 3) = 160 : Green_(9, 3) = 255 : Blue_(9, 3) = 255
                Red_(9, 4) = 90 : Green_(9, 4) = 255 : Blue_(9, 4) = 255
                Red_(9, 5) = 80 : Green_(9, 5) = 220 : Blue_(9, 5) = 255
                Red_(9, 6) = 70 : Green_(9, 6) = 200 : Blue_(9, 6) = 255
                Red_(9, 7) = 50 : Green_(9, 7) = 110 : Blue_(9, 7) = 255
                Red_(9, 8) = 35 : Green_(9, 8) = 50 : Blue_(9, 8) = 220
                Red_(9, 9) = 35 : Green_(9, 9) = 50 : Blue_(9, 9) = 140
            Case 8
                Red_(8, 1) = 220 : Green_(8, 1) = 255 : Blue_(8, 1) = 255
                Red_(8, 2) = 180 : Green_(8, 2) = 255 : Blue_(8, 2) = 255
                Red_(8, 3) = 90 : Green_(8, 3) = 255 : Blue_(8, 3) = 255
                Red_(8, 4) = 80 : Green_(8, 4) = 220 : Blue_(8, 4) = 255
                Red_(8, 5) = 70 : Green_(8, 5) = 200 : Blue_(8, 5) = 255
                Red_(8, 6) = 50 : Green_(8, 6) = 110 : Blue_(8, 6) = 255
                Red_(8, 7) = 35 : Green_(8, 7) = 50 : Blue_(8, 7) = 220
                Red_(8, 8) = 35 : Green_(8, 8) = 50 : Blue_(8, 8) = 140
            Case 7
                Red_(7, 1) = 220 : Green_(7, 1) = 255 : Blue_(7, 1) = 255
                Red_(7, 2) = 180 : Green_(7, 2) = 255 : Blue_(7, 2) = 255
                Red_(7, 3) = 80 : Green_(7, 3) = 240 : Blue_(7, 3) = 255
                Red_(7, 4) = 70 : Green_(7, 4) = 200 : Blue_(7, 4) = 255
                Red_(7, 5) = 60 : Green_(7, 5) = 140 : Blue_(7, 5) = 255
                Red_(7, 6) = 50 : Green_(7, 6) = 80 : Blue_(7, 6) = 255
                Red_(7, 7) = 35 : Green_(7, 7) = 50 : Blue_(7, 7) = 170
            Case 6
                Red_(6, 1) = 220 : Green_(6, 1) = 255 : Blue_(6, 1) = 255
                Red_(6, 2) = 180 : Green_(6, 2) = 255 : Blue_(6, 2) = 255
                Red_(6, 3) = 80 : Green_(6, 3) = 240 : Blue_(6, 3) = 255
                Red_(6, 4) = 70 : Green_(6, 4) = 200 : Blue_(6, 4) = 255
                Red_(6, 5) = 50 : Green_(6, 5) = 110 : Blue_(6, 5) = 255
                Red_(6, 6) = 35 : Green_(6, 6) = 50 : Blue_(6, 6) = 190
            Case 5
                Red_(5, 1) = 200 : Green_(5, 1) = 255 : Blue_(5, 1) = 255
                Red_(5, 2) = 90 : Green_(5, 2) = 255 : Blue_(5, 2) = 255
                Red_(5, 3) = 70 : Green_(5, 3) = 200 : Blue_(5, 3) = 255
                Red_(5, 4) = 50 : Green_(5, 4) = 110 : Blue_(5, 4) = 255
                Red_(5, 5) = 35 : Green_(5, 5) = 50 : Blue_(5, 5) = 190
            Case 4
                Red_(4, 1) = 200 : Green_(4, 1) = 255 : Blue_(4, 1) = 255
                Red_(4, 2) = 90 : Green_(4, 2) = 255 : Blue_(4, 2) = 255
                Red_(4, 3) = 70 : Green_(4, 3) = 200 : Blue_(4, 3) = 255
                Red_(4, 4) = 35 : Green_(4, 4) = 50 : Blue_(4, 4) = 220
            Case 3
                Red_(3, 1) = 140 : Green_(3, 1) = 255 : Blue_(3, 1) = 255
                Red_(3, 2) = 70 : Green_(3, 2) = 200 : Blue_(3, 2) = 255
                Red_(3, 3) = 35 : Green_(3, 3) = 50 : Blue_(3, 3) = 220
            Case 2
                Red_(2, 1) = 140 : Green_(2, 1) = 255 : Blue_(2, 1) = 255
                Red_(2, 2) = 35 : Green_(2, 2) = 50 : Blue_(2, 2) = 220
            Case 1
                Red_(1, 1) = 35 : Green_(1, 1) = 50 : Blue_(1, 1) = 220
        End Select
        '---------------------------------------------------------------
        'Affectation des couleurs dans le tableau principal
        '---------------------------------------------------------------
        CouleurLissage_R(Nb, 0) = 255 : CouleurLissage_G(Nb, 0) = 255 : CouleurLissage_B(Nb, 0) = 255
        Dim Decalage1, Decalage2 As Integer
        Dim Fin1, Fin2 As Integer
        Dim m As Long
        ' Warm classes begin right after the last cold slot.
        Decalage1 = NclassesFroides
        Fin1 = MaxChaud
        ' Warm colours go into slots NclassesFroides + 1 to Nb in ramp order, palest first. With
        ' Nb = 10 and 3 cold classes, slots 4 to 10 receive Red(7,1) to Red(7,7), the whole
        ' seven-step ramp. If Fin1 is 0 or less, the loop does not run.
        For m = 1 To Fin1
            CouleurLissage_R(Nb, m + Decalage1) = Red(NombreMaximum, m)
            CouleurLissage_G(Nb, m + Decalage1) = Green(NombreMaximum, m)
            CouleurLissage_B(Nb, m + Decalage1) = Blue(NombreMaximum, m)
        Next
        ' Decalage2 counts slots upward from 1 while m counts ramp indices downward, which pairs
        ' the deepest cold entry with slot 1.
        Decalage2 = 0
        ' Cold colours are copied in reverse order. Slot 1 gets the darkest blue in use, which is
        ' ramp index NclassesFroides. Slot NclassesFroides gets the palest, index 1. This way the
        ' shade deepens away from zero on both sides. Example: Nb = 10 with 3 cold classes puts
        ' Red_(7,3), Red_(7,2) and Red_(7,1) into slots 1, 2 and 3. When NclassesFroides is 0 this
        ' loop does not run and every slot is warm.
        For m = NclassesFroides To 1 Step -1
            Decalage2 = Decalage2 + 1
            CouleurLissage_R(Nb, Decalage2) = Red_(NombreMaximum, m)
            CouleurLissage_G(Nb, Decalage2) = Green_(NombreMaximum, m)
            CouleurLissage_B(Nb, Decalage2) = Blue_(NombreMaximum, m)
        Next
    End Sub


End Module
