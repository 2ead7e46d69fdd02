''' <summary>
''' Holds fixed colour ramps for smoothed maps and a routine that resamples one of them to a chosen
''' number of classes. Each GammeHuff sub writes 21 RGB triples, indices 0 to 20, into row 20 of the
''' shared arrays CouleurLissage_R, CouleurLissage_G and CouleurLissage_B. Calling one replaces
''' whatever ramp row 20 held before, so the last call wins. CouleurLissagesOlive reads the class
''' count from the form or from Nclas and loads the olive ramp into row 20. It then fills row ns by
''' picking ns entries spread from index 1 to index 20, so code that later reads row 20 sees the
''' olive ramp.
''' </summary>
Module GAMMES_COULEURS

#Region "Gammes de lissage (suite)"

    ''' <summary>
    ''' Fills row 20 with a diverging ramp. Index 0 is a mid grey (138,138,138) rather than white.
    ''' Indices 1 to 7 climb from dark blue to a near-white blue, 8 to 16 run from pale yellow
    ''' through orange, and 17 to 20 are pure reds darkening from 220 to 100. Only row 20 is
    ''' written; other rows keep their values.
    ''' </summary>
    Public Sub GammeHuffCouleursOpposeesBleuRouge()
        '-----------------------------------------------
        'Gamme Bleu - Rouge
        '-----------------------------------------------
        'Couleur de sous classe 0
        CouleurLissage_R(20, 0) = 138
        ' Index 0 is the only grey entry in the module; every other ramp here starts with white at
        ' index 0.
        CouleurLissage_G(20, 0) = 138
        CouleurLissage_B(20, 0) = 138
        'Couleur de sous classe 1
        CouleurLissage_R(20, 1) = 10
        ' From index 1 to 7 all three channels rise together, so the blue lightens step by step
        ' toward (230,250,255).
        CouleurLissage_G(20, 1) = 15
        CouleurLissage_B(20, 1) = 115
        'Couleur de sous classe 2
        CouleurLissage_R(20, 2) = 60
        CouleurLissage_G(20, 2) = 90
        CouleurLissage_B(20, 2) = 165
        'Couleur de sous classe 3
        CouleurLissage_R(20, 3) = 110
        CouleurLissage_G(20, 3) = 155
        CouleurLissage_B(20, 3) = 205
        'Couleur de sous classe 4
        CouleurLissage_R(20, 4) = 130
        CouleurLissage_G(20, 4) = 190
        CouleurLissage_B(20, 4) = 220
        'Couleur de sous classe 5
        CouleurLissage_R(20, 5) = 180
        CouleurLissage_G(20, 5) = 220
        CouleurLissage_B(20, 5) = 240
        'Couleur de sous classe 6
        CouleurLissage_R(20, 6) = 205
        CouleurLissage_G(20, 6) = 240
        CouleurLissage_B(20, 6) = 245
        'Couleur de sous classe 7
        CouleurLissage_R(20, 7) = 230
        CouleurLissage_G(20, 7) = 250
        CouleurLissage_B(20, 7) = 255
        'Couleur de sous classe 8
        CouleurLissage_R(20, 8) = 255
        ' Red and green stay at 255 from index 8 to 11 while blue falls from 210 to 100, giving
        ' yellows that deepen.
        CouleurLissage_G(20, 8) = 255
        CouleurLissage_B(20, 8) = 210
        'Couleur de sous classe 9
        CouleurLissage_R(20, 9) = 255
        CouleurLissage_G(20, 9) = 255
        CouleurLissage_B(20, 9) = 180
        'Couleur de sous classe 10
        CouleurLissage_R(20, 10) = 255
        CouleurLissage_G(20, 10) = 255
        CouleurLissage_B(20, 10) = 140
        'Couleur de sous classe 11
        CouleurLissage_R(20, 11) = 255
        CouleurLissage_G(20, 11) = 255
        CouleurLissage_B(20, 11) = 100
        'Couleur de sous classe 12
        CouleurLissage_R(20, 12) = 255
        CouleurLissage_G(20, 12) = 240
        CouleurLissage_B(20, 12) = 80
        'Couleur de sous classe 13
        CouleurLissage_R(20, 13) = 255
        CouleurLissage_G(20, 13) = 220
        CouleurLissage_B(20, 13) = 40
        'Couleur de sous classe 14
        CouleurLissage_R(20, 14) = 255
        CouleurLissage_G(20, 14) = 190
        CouleurLissage_B(20, 14) = 30
        'Couleur de sous classe 15
        CouleurLissage_R(20, 15) = 255
        CouleurLissage_G(20, 15) = 160
        CouleurLissage_B(20, 15) = 10
        'Couleur de sous classe 16
        CouleurLissage_R(20, 16) = 255
        ' Blue reaches 0 at index 16 while green still holds 110, so the ramp passes through
        ' orange before the pure reds that follow.
        CouleurLissage_G(20, 16) = 110
        CouleurLissage_B(20, 16) = 0
        'Couleur de sous classe 17
        CouleurLissage_R(20, 17) = 220
        ' From index 17 onward green and blue are both 0 and only red falls: 220, 200, 150, 100.
        CouleurLissage_G(20, 17) = 0
        CouleurLissage_B(20, 17) = 0
        'Couleur de sous classe 18
        CouleurLissage_R(20, 18) = 200
        CouleurLissage_G(20, 18) = 0
        CouleurLissage_B(20, 18) = 0
        'Couleur de sous classe 19
        CouleurLissage_R(20, 19) = 150
        CouleurLissage_G(20, 19) = 0
        CouleurLissage_B(20, 19) = 0
        'Couleur de sous classe 20
        CouleurLissage_R(20, 20) = 100
        CouleurLissage_G(20, 20) = 0
        CouleurLissage_B(20, 20) = 0
    End Sub

    ''' <summary>
    ''' Neutral ramp in which every entry sets R, G and B to the same value. It starts at white
    ''' (255) and ends at black (0) at index 20. Steps are 5 for indices 1 to 6, then mostly 10,
    ''' then 20 near the dark end, and the last step jumps from 80 straight to 0.
    ''' </summary>
    Public Sub GammeHuffGris()
        '-----------------------------------------------
        'Gamme Blanc - Gris
        '-----------------------------------------------
        'Couleur de sous classe 0
        CouleurLissage_R(20, 0) = 255
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        'Couleur de sous classe 1
        CouleurLissage_R(20, 1) = 250
        CouleurLissage_G(20, 1) = 250
        CouleurLissage_B(20, 1) = 250
        'Couleur de sous classe 2
        CouleurLissage_R(20, 2) = 245
        CouleurLissage_G(20, 2) = 245
        CouleurLissage_B(20, 2) = 245
        'Couleur de sous classe 3
        CouleurLissage_R(20, 3) = 240
        CouleurLissage_G(20, 3) = 240
        CouleurLissage_B(20, 3) = 240
        'Couleur de sous classe 4
        CouleurLissage_R(20, 4) = 235
        CouleurLissage_G(20, 4) = 235
        CouleurLissage_B(20, 4) = 235
        'Couleur de sous classe 5
        CouleurLissage_R(20, 5) = 230
        CouleurLissage_G(20, 5) = 230
        CouleurLissage_B(20, 5) = 230
        'Couleur de sous classe 6
        CouleurLissage_R(20, 6) = 225
        CouleurLissage_G(20, 6) = 225
        CouleurLissage_B(20, 6) = 225
        'Couleur de sous classe 7
        CouleurLissage_R(20, 7) = 215
        ' The step size alternates here: 225, 215, 210, 200 for indices 6 to 9, before settling at
        ' 10 per index.
        CouleurLissage_G(20, 7) = 215
        CouleurLissage_B(20, 7) = 215
        'Couleur de sous classe 8
        CouleurLissage_R(20, 8) = 210
        CouleurLissage_G(20, 8) = 210
        CouleurLissage_B(20, 8) = 210
        'Couleur de sous classe 9
        CouleurLissage_R(20, 9) = 200
        CouleurLissage_G(20, 9) = 200
        CouleurLissage_B(20, 9) = 200
        'Couleur de sous classe 10
        CouleurLissage_R(20, 10) = 190
        CouleurLissage_G(20, 10) = 190
        CouleurLissage_B(20, 10) = 190
        'Couleur de sous classe 11
        CouleurLissage_R(20, 11) = 180
        CouleurLissage_G(20, 11) = 180
        CouleurLissage_B(20, 11) = 180
        'Couleur de sous classe 12
        CouleurLissage_R(20, 12) = 170
        CouleurLissage_G(20, 12) = 170
        CouleurLissage_B(20, 12) = 170
        'Couleur de sous classe 13
        CouleurLissage_R(20, 13) = 160
        CouleurLissage_G(20, 13) = 160
        CouleurLissage_B(20, 13) = 160
        'Couleur de sous classe 14
        CouleurLissage_R(20, 14) = 150
        CouleurLissage_G(20, 14) = 150
        CouleurLissage_B(20, 14) = 150
        'Couleur de sous classe 15
        CouleurLissage_R(20, 15) = 140
        CouleurLissage_G(20, 15) = 140
        CouleurLissage_B(20, 15) = 140
        'Couleur de sous classe 16
        CouleurLissage_R(20, 16) = 130
        CouleurLissage_G(20, 16) = 130
        CouleurLissage_B(20, 16) = 130
        'Couleur de sous classe 17
        CouleurLissage_R(20, 17) = 120
        CouleurLissage_G(20, 17) = 120
        CouleurLissage_B(20, 17) = 120
        'Couleur de sous classe 18
        CouleurLissage_R(20, 18) = 100
        CouleurLissage_G(20, 18) = 100
        CouleurLissage_B(20, 18) = 100
        'Couleur de sous classe 19
        CouleurLissage_R(20, 19) = 80
        CouleurLissage_G(20, 19) = 80
        CouleurLissage_B(20, 19) = 80
        'Couleur de sous classe 20
        CouleurLissage_R(20, 20) = 0
        CouleurLissage_G(20, 20) = 0
        CouleurLissage_B(20, 20) = 0
    End Sub

    ''' <summary>
    ''' White-to-blue ramp in three phases. From index 1 to 7 only red falls (240 down to 90) while
    ''' green and blue stay at 255. From 8 to 15 green falls (240 to 80) with blue still at 255 and
    ''' red easing down. From 16 to 20 red and green hold at 35 and 50 while blue falls from 220 to
    ''' 110.
    ''' </summary>
    Public Sub GammeHuffBleu()
        '-----------------------------------------------
        'Gamme Blanc - Bleu
        '-----------------------------------------------
        'Couleur de sous classe 0
        CouleurLissage_R(20, 0) = 255
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        'Couleur de sous classe 1
        CouleurLissage_R(20, 1) = 240
        CouleurLissage_G(20, 1) = 255
        CouleurLissage_B(20, 1) = 255
        'Couleur de sous classe 2
        CouleurLissage_R(20, 2) = 220
        CouleurLissage_G(20, 2) = 255
        CouleurLissage_B(20, 2) = 255
        'Couleur de sous classe 3
        CouleurLissage_R(20, 3) = 200
        CouleurLissage_G(20, 3) = 255
        CouleurLissage_B(20, 3) = 255
        'Couleur de sous classe 4
        CouleurLissage_R(20, 4) = 180
        CouleurLissage_G(20, 4) = 255
        CouleurLissage_B(20, 4) = 255
        'Couleur de sous classe 5
        CouleurLissage_R(20, 5) = 160
        CouleurLissage_G(20, 5) = 255
        CouleurLissage_B(20, 5) = 255
        'Couleur de sous classe 6
        CouleurLissage_R(20, 6) = 140
        CouleurLissage_G(20, 6) = 255
        CouleurLissage_B(20, 6) = 255
        'Couleur de sous classe 7
        CouleurLissage_R(20, 7) = 90
        CouleurLissage_G(20, 7) = 255
        CouleurLissage_B(20, 7) = 255
        'Couleur de sous classe 8
        CouleurLissage_R(20, 8) = 80
        CouleurLissage_G(20, 8) = 240
        CouleurLissage_B(20, 8) = 255
        'Couleur de sous classe 9
        CouleurLissage_R(20, 9) = 80
        CouleurLissage_G(20, 9) = 220
        CouleurLissage_B(20, 9) = 255
        'Couleur de sous classe 10
        CouleurLissage_R(20, 10) = 70
        CouleurLissage_G(20, 10) = 200
        CouleurLissage_B(20, 10) = 255
        'Couleur de sous classe 11
        CouleurLissage_R(20, 11) = 70
        CouleurLissage_G(20, 11) = 190
        CouleurLissage_B(20, 11) = 255
        'Couleur de sous classe 12
        CouleurLissage_R(20, 12) = 60
        CouleurLissage_G(20, 12) = 170
        CouleurLissage_B(20, 12) = 255
        'Couleur de sous classe 13
        CouleurLissage_R(20, 13) = 60
        CouleurLissage_G(20, 13) = 140
        CouleurLissage_B(20, 13) = 255
        'Couleur de sous classe 14
        CouleurLissage_R(20, 14) = 50
        CouleurLissage_G(20, 14) = 110
        CouleurLissage_B(20, 14) = 255
        'Couleur de sous classe 15
        CouleurLissage_R(20, 15) = 50
        CouleurLissage_G(20, 15) = 80
        CouleurLissage_B(20, 15) = 255
        'Couleur de sous classe 16
        CouleurLissage_R(20, 16) = 35
        ' Blue leaves 255 for the first time at index 16. Since R and G are fixed from here to the
        ' end, only the blue channel darkens.
        CouleurLissage_G(20, 16) = 50
        CouleurLissage_B(20, 16) = 220
        'Couleur de sous classe 17
        CouleurLissage_R(20, 17) = 35
        CouleurLissage_G(20, 17) = 50
        CouleurLissage_B(20, 17) = 190
        'Couleur de sous classe 18
        CouleurLissage_R(20, 18) = 35
        CouleurLissage_G(20, 18) = 50
        CouleurLissage_B(20, 18) = 170
        'Couleur de sous classe 19
        CouleurLissage_R(20, 19) = 35
        CouleurLissage_G(20, 19) = 50
        CouleurLissage_B(20, 19) = 140
        'Couleur de sous classe 20
        CouleurLissage_R(20, 20) = 35
        CouleurLissage_G(20, 20) = 50
        CouleurLissage_B(20, 20) = 110
    End Sub

    ''' <summary>
    ''' White-to-green ramp written without per-class comments: each group of three lines is one
    ''' index, R then G then B, from 0 to 20. Index 1 is a pale yellow (255,255,170). From index 2
    ''' to the end green is the strongest channel, and the ramp ends at dark green (0,40,10).
    ''' </summary>
    Public Sub GammeHuffVert()
        '-----------------------------------------------
        'Gamme Blanc - Vert
        '-----------------------------------------------
        CouleurLissage_R(20, 0) = 255 'Blanc
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        ' Index 1 lowers only blue, to 170, while red and green stay at 255, so the first coloured
        ' class is yellowish rather than pale green.
        CouleurLissage_R(20, 1) = 255
        CouleurLissage_G(20, 1) = 255
        CouleurLissage_B(20, 1) = 170
        CouleurLissage_R(20, 2) = 240
        CouleurLissage_G(20, 2) = 255
        CouleurLissage_B(20, 2) = 150
        CouleurLissage_R(20, 3) = 230
        CouleurLissage_G(20, 3) = 250
        CouleurLissage_B(20, 3) = 120
        CouleurLissage_R(20, 4) = 220
        CouleurLissage_G(20, 4) = 240
        CouleurLissage_B(20, 4) = 130
        CouleurLissage_R(20, 5) = 210
        CouleurLissage_G(20, 5) = 240
        CouleurLissage_B(20, 5) = 110
        CouleurLissage_R(20, 6) = 200
        CouleurLissage_G(20, 6) = 240
        CouleurLissage_B(20, 6) = 110
        CouleurLissage_R(20, 7) = 180
        CouleurLissage_G(20, 7) = 220
        CouleurLissage_B(20, 7) = 110
        CouleurLissage_R(20, 8) = 170
        CouleurLissage_G(20, 8) = 210
        CouleurLissage_B(20, 8) = 100
        CouleurLissage_R(20, 9) = 150
        CouleurLissage_G(20, 9) = 200
        CouleurLissage_B(20, 9) = 100
        CouleurLissage_R(20, 10) = 130
        CouleurLissage_G(20, 10) = 200
        CouleurLissage_B(20, 10) = 100
        CouleurLissage_R(20, 11) = 110
        CouleurLissage_G(20, 11) = 200
        CouleurLissage_B(20, 11) = 100
        CouleurLissage_R(20, 12) = 100
        CouleurLissage_G(20, 12) = 190
        CouleurLissage_B(20, 12) = 100
        CouleurLissage_R(20, 13) = 70
        CouleurLissage_G(20, 13) = 170
        CouleurLissage_B(20, 13) = 70
        CouleurLissage_R(20, 14) = 30
        CouleurLissage_G(20, 14) = 150
        CouleurLissage_B(20, 14) = 50
        CouleurLissage_R(20, 15) = 30
        CouleurLissage_G(20, 15) = 130
        CouleurLissage_B(20, 15) = 30
        CouleurLissage_R(20, 16) = 20
        CouleurLissage_G(20, 16) = 110
        CouleurLissage_B(20, 16) = 30
        CouleurLissage_R(20, 17) = 10
        CouleurLissage_G(20, 17) = 90
        CouleurLissage_B(20, 17) = 30
        ' Red reaches 0 at index 18; from there green falls 80, 70, 40 and blue ends at 10.
        CouleurLissage_R(20, 18) = 0
        CouleurLissage_G(20, 18) = 80
        CouleurLissage_B(20, 18) = 30
        CouleurLissage_R(20, 19) = 0
        CouleurLissage_G(20, 19) = 70
        CouleurLissage_B(20, 19) = 30
        CouleurLissage_R(20, 20) = 0
        CouleurLissage_G(20, 20) = 40
        CouleurLissage_B(20, 20) = 10
    End Sub

    ''' <summary>
    ''' White-to-violet ramp, three lines per index. Index 1 is a pale cyan (240,255,255) and the
    ''' middle entries are greyish blues and lilacs. From index 11 red exceeds green, so the tone
    ''' turns purple, ending at (70,40,80). Indices 17 to 20 hold exactly the same triples as
    ''' GammeHuffMauve.
    ''' </summary>
    Public Sub GammeHuffViolet()
        '-----------------------------------------------
        'Gamme Blanc - Violet
        '-----------------------------------------------
        CouleurLissage_R(20, 0) = 255 'Blanc
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        CouleurLissage_R(20, 1) = 240
        CouleurLissage_G(20, 1) = 255
        CouleurLissage_B(20, 1) = 255
        CouleurLissage_R(20, 2) = 230
        CouleurLissage_G(20, 2) = 250
        CouleurLissage_B(20, 2) = 250
        CouleurLissage_R(20, 3) = 220
        CouleurLissage_G(20, 3) = 250
        CouleurLissage_B(20, 3) = 250
        CouleurLissage_R(20, 4) = 220
        CouleurLissage_G(20, 4) = 240
        CouleurLissage_B(20, 4) = 240
        CouleurLissage_R(20, 5) = 210
        CouleurLissage_G(20, 5) = 230
        CouleurLissage_B(20, 5) = 240
        CouleurLissage_R(20, 6) = 200
        CouleurLissage_G(20, 6) = 220
        CouleurLissage_B(20, 6) = 230
        CouleurLissage_R(20, 7) = 200
        CouleurLissage_G(20, 7) = 210
        CouleurLissage_B(20, 7) = 230
        CouleurLissage_R(20, 8) = 190
        CouleurLissage_G(20, 8) = 200
        CouleurLissage_B(20, 8) = 220
        CouleurLissage_R(20, 9) = 180
        CouleurLissage_G(20, 9) = 180
        CouleurLissage_B(20, 9) = 220
        CouleurLissage_R(20, 10) = 170
        CouleurLissage_G(20, 10) = 170
        CouleurLissage_B(20, 10) = 200
        ' This is the first index where red passes green (160 over 150); from here on the colours
        ' read as purple rather than blue-grey.
        CouleurLissage_R(20, 11) = 160
        CouleurLissage_G(20, 11) = 150
        CouleurLissage_B(20, 11) = 190
        CouleurLissage_R(20, 12) = 160
        CouleurLissage_G(20, 12) = 140
        CouleurLissage_B(20, 12) = 190
        CouleurLissage_R(20, 13) = 160
        CouleurLissage_G(20, 13) = 120
        CouleurLissage_B(20, 13) = 190
        CouleurLissage_R(20, 14) = 150
        CouleurLissage_G(20, 14) = 90
        CouleurLissage_B(20, 14) = 190
        CouleurLissage_R(20, 15) = 150
        CouleurLissage_G(20, 15) = 90
        CouleurLissage_B(20, 15) = 170
        CouleurLissage_R(20, 16) = 130
        CouleurLissage_G(20, 16) = 70
        CouleurLissage_B(20, 16) = 150
        ' From here to index 20 the values match GammeHuffMauve entry for entry.
        CouleurLissage_R(20, 17) = 120
        CouleurLissage_G(20, 17) = 60
        CouleurLissage_B(20, 17) = 130
        CouleurLissage_R(20, 18) = 100
        CouleurLissage_G(20, 18) = 50
        CouleurLissage_B(20, 18) = 120
        CouleurLissage_R(20, 19) = 80
        CouleurLissage_G(20, 19) = 40
        CouleurLissage_B(20, 19) = 110
        CouleurLissage_R(20, 20) = 70
        CouleurLissage_G(20, 20) = 40
        CouleurLissage_B(20, 20) = 80
    End Sub

    ''' <summary>
    ''' White-to-mauve ramp. Red stays at 255 up to index 10 while green falls in steps of about 15
    ''' and blue stays near 250, giving pinks. From index 11 all three channels fall together, red
    ''' by 20 per step down to 80 at index 19, before the last entry (70,40,80).
    ''' </summary>
    Public Sub GammeHuffMauve()
        '-----------------------------------------------
        'Gamme Blanc - Mauve
        '-----------------------------------------------
        CouleurLissage_R(20, 0) = 255 'Blanc
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        CouleurLissage_R(20, 1) = 255
        CouleurLissage_G(20, 1) = 240
        CouleurLissage_B(20, 1) = 250
        CouleurLissage_R(20, 2) = 255
        CouleurLissage_G(20, 2) = 230
        CouleurLissage_B(20, 2) = 255
        CouleurLissage_R(20, 3) = 255
        CouleurLissage_G(20, 3) = 215
        CouleurLissage_B(20, 3) = 255
        CouleurLissage_R(20, 4) = 255
        CouleurLissage_G(20, 4) = 200
        CouleurLissage_B(20, 4) = 255
        CouleurLissage_R(20, 5) = 255
        CouleurLissage_G(20, 5) = 190
        CouleurLissage_B(20, 5) = 250
        CouleurLissage_R(20, 6) = 255
        CouleurLissage_G(20, 6) = 175
        CouleurLissage_B(20, 6) = 255
        CouleurLissage_R(20, 7) = 255
        CouleurLissage_G(20, 7) = 160
        CouleurLissage_B(20, 7) = 250
        CouleurLissage_R(20, 8) = 255
        CouleurLissage_G(20, 8) = 145
        CouleurLissage_B(20, 8) = 250
        CouleurLissage_R(20, 9) = 255
        CouleurLissage_G(20, 9) = 140
        CouleurLissage_B(20, 9) = 220
        ' This is the last entry with red at 255; from index 11 red decreases too.
        CouleurLissage_R(20, 10) = 255
        CouleurLissage_G(20, 10) = 130
        CouleurLissage_B(20, 10) = 210
        CouleurLissage_R(20, 11) = 240
        CouleurLissage_G(20, 11) = 120
        CouleurLissage_B(20, 11) = 200
        CouleurLissage_R(20, 12) = 220
        CouleurLissage_G(20, 12) = 110
        CouleurLissage_B(20, 12) = 180
        CouleurLissage_R(20, 13) = 200
        CouleurLissage_G(20, 13) = 100
        CouleurLissage_B(20, 13) = 170
        CouleurLissage_R(20, 14) = 180
        CouleurLissage_G(20, 14) = 90
        CouleurLissage_B(20, 14) = 160
        CouleurLissage_R(20, 15) = 160
        CouleurLissage_G(20, 15) = 80
        CouleurLissage_B(20, 15) = 150
        CouleurLissage_R(20, 16) = 140
        CouleurLissage_G(20, 16) = 70
        CouleurLissage_B(20, 16) = 140
        CouleurLissage_R(20, 17) = 120
        CouleurLissage_G(20, 17) = 60
        CouleurLissage_B(20, 17) = 130
        CouleurLissage_R(20, 18) = 100
        CouleurLissage_G(20, 18) = 50
        CouleurLissage_B(20, 18) = 120
        CouleurLissage_R(20, 19) = 80
        CouleurLissage_G(20, 19) = 40
        CouleurLissage_B(20, 19) = 110
        CouleurLissage_R(20, 20) = 70
        CouleurLissage_G(20, 20) = 40
        CouleurLissage_B(20, 20) = 80
    End Sub

    ''' <summary>
    ''' White-to-olive ramp in which red and green are equal at every index, so the hue comes from
    ''' blue alone, which is always held below them. Values fall from (255,255,230) at index 1 to
    ''' (70,70,20) at index 20. CouleurLissagesOlive samples this ramp.
    ''' </summary>
    Public Sub GammeHuffOlive()
        '-----------------------------------------------
        'Gamme Blanc - Olive
        '-----------------------------------------------
        CouleurLissage_R(20, 0) = 255 'Blanc
        CouleurLissage_G(20, 0) = 255
        CouleurLissage_B(20, 0) = 255
        ' Entry 1 is always the first class colour that CouleurLissagesOlive copies, whatever ns
        ' is.
        CouleurLissage_R(20, 1) = 255
        CouleurLissage_G(20, 1) = 255
        CouleurLissage_B(20, 1) = 230
        CouleurLissage_R(20, 2) = 250
        CouleurLissage_G(20, 2) = 250
        CouleurLissage_B(20, 2) = 210
        CouleurLissage_R(20, 3) = 250
        CouleurLissage_G(20, 3) = 250
        CouleurLissage_B(20, 3) = 190
        CouleurLissage_R(20, 4) = 250
        CouleurLissage_G(20, 4) = 250
        CouleurLissage_B(20, 4) = 180
        CouleurLissage_R(20, 5) = 240
        CouleurLissage_G(20, 5) = 240
        CouleurLissage_B(20, 5) = 180
        CouleurLissage_R(20, 6) = 240
        CouleurLissage_G(20, 6) = 240
        CouleurLissage_B(20, 6) = 170
        CouleurLissage_R(20, 7) = 230
        CouleurLissage_G(20, 7) = 230
        CouleurLissage_B(20, 7) = 170
        CouleurLissage_R(20, 8) = 230
        CouleurLissage_G(20, 8) = 230
        CouleurLissage_B(20, 8) = 150
        CouleurLissage_R(20, 9) = 230
        CouleurLissage_G(20, 9) = 230
        CouleurLissage_B(20, 9) = 130
        CouleurLissage_R(20, 10) = 220
        CouleurLissage_G(20, 10) = 220
        CouleurLissage_B(20, 10) = 130
        ' Entry 11, (210,210,120), is the single colour used when CouleurLissagesOlive runs with
        ' ns equal to 1. It is also the middle pick when ns is 3.
        CouleurLissage_R(20, 11) = 210
        CouleurLissage_G(20, 11) = 210
        CouleurLissage_B(20, 11) = 120
        CouleurLissage_R(20, 12) = 190
        CouleurLissage_G(20, 12) = 190
        CouleurLissage_B(20, 12) = 100
        CouleurLissage_R(20, 13) = 190
        CouleurLissage_G(20, 13) = 190
        CouleurLissage_B(20, 13) = 80
        CouleurLissage_R(20, 14) = 170
        CouleurLissage_G(20, 14) = 170
        CouleurLissage_B(20, 14) = 60
        CouleurLissage_R(20, 15) = 160
        CouleurLissage_G(20, 15) = 160
        CouleurLissage_B(20, 15) = 60
        CouleurLissage_R(20, 16) = 150
        CouleurLissage_G(20, 16) = 150
        CouleurLissage_B(20, 16) = 50
        CouleurLissage_R(20, 17) = 140
        CouleurLissage_G(20, 17) = 140
        CouleurLissage_B(20, 17) = 50
        CouleurLissage_R(20, 18) = 120
        CouleurLissage_G(20, 18) = 120
        CouleurLissage_B(20, 18) = 25
        CouleurLissage_R(20, 19) = 100
        CouleurLissage_G(20, 19) = 100
        CouleurLissage_B(20, 19) = 20
        ' Entry 20 is the last class colour for every ns from 2 to 20 in CouleurLissagesOlive.
        CouleurLissage_R(20, 20) = 70
        CouleurLissage_G(20, 20) = 70
        CouleurLissage_B(20, 20) = 20
    End Sub

    ''' <summary>
    ''' Gamme Blanc - Olive des lissages : la ligne ns prend ns couleurs réparties le long des 20
    ''' couleurs de GammeHuffOlive, de la plus claire (classe 1) à la plus foncée (classe ns).
    ''' </summary>
    Public Sub CouleurLissagesOlive()
        ' For smoothed or Huff maps, ns comes from one of two NumericUpDown controls, chosen by
        ' whether GroupBox38 is enabled. For every other map type it is Nclas. The control's
        ' Decimal Value is converted to Integer on assignment.
        Dim ns As Integer
        Select Case TypeCarteEnCours
            Case "Lissages", "Huff"
                If Fform1.GroupBox38.Enabled = True Then
                    ns = Fform1.NumericUpDown22.Value
                Else
                    ns = Fform1.NumericUpDown5.Value
                End If
            Case Else
                ns = Nclas
        End Select
        ' Each local array has indices 0 to 20, one slot per ramp entry.
        Dim R(20), G(20), B(20) As Integer
        ' Loading the olive ramp rewrites row 20 of the shared arrays, so any ramp that another
        ' GammeHuff sub placed there before is lost.
        GammeHuffOlive()
        ' Copying row 20 into locals keeps the source fixed while row ns is written; when ns is
        ' 20, the destination is row 20 itself.
        For k As Integer = 0 To 20
            R(k) = CouleurLissage_R(20, k) : G(k) = CouleurLissage_G(20, k) : B(k) = CouleurLissage_B(20, k)
        Next
        ' Index 0 of row ns is set to white before the range check. It is therefore written even
        ' when ns falls outside 1 to 20, after which the sub returns without filling any class.
        CouleurLissage_R(ns, 0) = 255
        CouleurLissage_G(ns, 0) = 255
        CouleurLissage_B(ns, 0) = 255
        ' For ns of 0, only entry (0,0) was set above, and no class colours are written.
        If ns < 1 Or ns > 20 Then Exit Sub
        ' Classes 1 to ns each get one ramp entry; entries of row ns above index ns keep their
        ' previous values.
        For k As Integer = 1 To ns
            ' Maps class k linearly onto ramp indices 1 to 20 with j = 1 + round((k-1)*19/(ns-1)).
            ' Here / is floating-point division, and Math.Round rounds halves to even. For ns = 5,
            ' the values 0, 4.75, 9.5, 14.25 and 19 round to 0, 5, 10, 14 and 19, so j is 1, 6,
            ' 11, 15, 20. For ns = 3, 9.5 rounds to 10, giving 1, 11, 20. With ns = 1 the formula
            ' would compute 0/0, so that case takes the fixed middle entry 11 instead. With ns =
            ' 20, j equals k and the row becomes a straight copy.
            Dim j As Integer = If(ns = 1, 11, CInt(1 + Math.Round((k - 1) * 19 / (ns - 1))))
            ' Only row ns index k receives the copied triple; rows other than ns and 20 are not
            ' touched by this sub.
            CouleurLissage_R(ns, k) = R(j)
            CouleurLissage_G(ns, k) = G(j)
            CouleurLissage_B(ns, k) = B(j)
        Next
    End Sub

#End Region
End Module
