' Fills row 20 of the shared CouleurLissage_R, _G and _B arrays with 21 colour stops that run from
' white through yellow and orange to dark red, one RGB triple per index.
Partial Module GAMMES_COULEURS

    ''' <summary>
    ''' The arrays must already be sized to at least (20, 20) or the first assignment throws;
    ''' calling again rewrites the same values.
    ''' </summary>
    Public Sub GammeHuffRouge()

        ' Stops 0 to 5 keep red and green at 255 and lower only blue, 255 to 0, so white fades to
        ' yellow.
        CouleurLissage_R(20, 0) = 255 : CouleurLissage_G(20, 0) = 255 : CouleurLissage_B(20, 0) = 255
        CouleurLissage_R(20, 1) = 255 : CouleurLissage_G(20, 1) = 255 : CouleurLissage_B(20, 1) = 217
        CouleurLissage_R(20, 2) = 255 : CouleurLissage_G(20, 2) = 255 : CouleurLissage_B(20, 2) = 179
        CouleurLissage_R(20, 3) = 255 : CouleurLissage_G(20, 3) = 255 : CouleurLissage_B(20, 3) = 153
        CouleurLissage_R(20, 4) = 255 : CouleurLissage_G(20, 4) = 255 : CouleurLissage_B(20, 4) = 102
        ' Stops 5 to 13 hold red at 255 and drop green from 255 to 26, moving yellow through
        ' orange.
        CouleurLissage_R(20, 5) = 255 : CouleurLissage_G(20, 5) = 255 : CouleurLissage_B(20, 5) = 0
        CouleurLissage_R(20, 6) = 255 : CouleurLissage_G(20, 6) = 230 : CouleurLissage_B(20, 6) = 0
        CouleurLissage_R(20, 7) = 255 : CouleurLissage_G(20, 7) = 204 : CouleurLissage_B(20, 7) = 0
        CouleurLissage_R(20, 8) = 255 : CouleurLissage_G(20, 8) = 179 : CouleurLissage_B(20, 8) = 0
        CouleurLissage_R(20, 9) = 255 : CouleurLissage_G(20, 9) = 153 : CouleurLissage_B(20, 9) = 0
        CouleurLissage_R(20, 10) = 255 : CouleurLissage_G(20, 10) = 127 : CouleurLissage_B(20, 10) = 0
        CouleurLissage_R(20, 11) = 255 : CouleurLissage_G(20, 11) = 102 : CouleurLissage_B(20, 11) = 0
        CouleurLissage_R(20, 12) = 255 : CouleurLissage_G(20, 12) = 85 : CouleurLissage_B(20, 12) = 0
        CouleurLissage_R(20, 13) = 255 : CouleurLissage_G(20, 13) = 26 : CouleurLissage_B(20, 13) = 0
        ' From stop 14 only red falls, in uneven steps: 191 to 140 is 51, then 140 to 115 is 25.
        CouleurLissage_R(20, 14) = 240 : CouleurLissage_G(20, 14) = 0 : CouleurLissage_B(20, 14) = 0
        CouleurLissage_R(20, 15) = 217 : CouleurLissage_G(20, 15) = 0 : CouleurLissage_B(20, 15) = 0
        CouleurLissage_R(20, 16) = 191 : CouleurLissage_G(20, 16) = 0 : CouleurLissage_B(20, 16) = 0
        CouleurLissage_R(20, 17) = 140 : CouleurLissage_G(20, 17) = 0 : CouleurLissage_B(20, 17) = 0
        CouleurLissage_R(20, 18) = 115 : CouleurLissage_G(20, 18) = 0 : CouleurLissage_B(20, 18) = 0
        CouleurLissage_R(20, 19) = 89 : CouleurLissage_G(20, 19) = 0 : CouleurLissage_B(20, 19) = 0
        ' Index 20 is the last stop, so the row holds 21 entries, indices 0 to 20.
        CouleurLissage_R(20, 20) = 70 : CouleurLissage_G(20, 20) = 0 : CouleurLissage_B(20, 20) = 0

    End Sub

End Module
