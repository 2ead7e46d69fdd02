Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module GAMMES_COULEURS

    Public Sub GammeHuffCouleursOpposeesVertRouge()

        ' Slot 0 is grey and sits outside the green-to-red run in slots 1 to 20.
        ' InverserCouleursLissage only reorders slots 1 to NclasLissage, so slot 0 keeps this
        ' colour.
        CouleurLissage_R(20, 0) = 138
        CouleurLissage_G(20, 0) = 138
        CouleurLissage_B(20, 0) = 138
        CouleurLissage_R(20, 1) = 0
        CouleurLissage_G(20, 1) = 70
        CouleurLissage_B(20, 1) = 30
        CouleurLissage_R(20, 2) = 10
        CouleurLissage_G(20, 2) = 90
        CouleurLissage_B(20, 2) = 30
        CouleurLissage_R(20, 3) = 30
        CouleurLissage_G(20, 3) = 130
        CouleurLissage_B(20, 3) = 30
        CouleurLissage_R(20, 4) = 70
        CouleurLissage_G(20, 4) = 170
        CouleurLissage_B(20, 4) = 70
        CouleurLissage_R(20, 5) = 110
        CouleurLissage_G(20, 5) = 200
        CouleurLissage_B(20, 5) = 100
        CouleurLissage_R(20, 6) = 150
        CouleurLissage_G(20, 6) = 200
        CouleurLissage_B(20, 6) = 100
        CouleurLissage_R(20, 7) = 170
        CouleurLissage_G(20, 7) = 210
        CouleurLissage_B(20, 7) = 100
        CouleurLissage_R(20, 8) = 200
        CouleurLissage_G(20, 8) = 240
        CouleurLissage_B(20, 8) = 110
        CouleurLissage_R(20, 9) = 210
        CouleurLissage_G(20, 9) = 240
        CouleurLissage_B(20, 9) = 110
        CouleurLissage_R(20, 10) = 230
        CouleurLissage_G(20, 10) = 250
        CouleurLissage_B(20, 10) = 120
        CouleurLissage_R(20, 11) = 255
        CouleurLissage_G(20, 11) = 255
        CouleurLissage_B(20, 11) = 100
        CouleurLissage_R(20, 12) = 255
        CouleurLissage_G(20, 12) = 240
        CouleurLissage_B(20, 12) = 80
        CouleurLissage_R(20, 13) = 255
        CouleurLissage_G(20, 13) = 220
        CouleurLissage_B(20, 13) = 40
        CouleurLissage_R(20, 14) = 255
        CouleurLissage_G(20, 14) = 190
        CouleurLissage_B(20, 14) = 30
        CouleurLissage_R(20, 15) = 255
        CouleurLissage_G(20, 15) = 160
        CouleurLissage_B(20, 15) = 10
        CouleurLissage_R(20, 16) = 255
        CouleurLissage_G(20, 16) = 110
        CouleurLissage_B(20, 16) = 0
        CouleurLissage_R(20, 17) = 220
        CouleurLissage_G(20, 17) = 0
        CouleurLissage_B(20, 17) = 0
        CouleurLissage_R(20, 18) = 200
        CouleurLissage_G(20, 18) = 0
        CouleurLissage_B(20, 18) = 0
        CouleurLissage_R(20, 19) = 150
        CouleurLissage_G(20, 19) = 0
        CouleurLissage_B(20, 19) = 0
        CouleurLissage_R(20, 20) = 100
        CouleurLissage_G(20, 20) = 0
        CouleurLissage_B(20, 20) = 0

    End Sub


    ''' <summary>
    ''' NclasNegatives is added to, not reset, and ToutesNegatives is only ever set to 1, so the
    ''' caller must pass both in as 0.
    ''' </summary>
    Public Sub LissageCompterClassesNegatives(ByRef NclasNegatives As Integer, ByRef ToutesNegatives As Integer)

        '*** Compter le nombre de couleurs négatives dans le dessin
        '

        Dim i As Long, NclasLissage As Integer

        ' For Huff maps nothing is counted and both arguments come back unchanged.
        Select Case TypeCarteEnCours
            Case "Huff"
            Case Else

                ' Bar smoothing takes its class count from NumericUpDown22, while
                ' InverserCouleursLissage always reads NumericUpDown5.
                If Fform1.GroupBox38.Enabled = True Then
                    'lissage barres
                    NclasLissage = System.Convert.ToInt32(Fform1.NumericUpDown22.Value)
                Else
                    NclasLissage = System.Convert.ToInt32(Fform1.NumericUpDown5.Value)
                End If

                '*** Borne négative
                For i = 0 To NclasLissage
                    ' The loop checks bounds 0 to NclasLissage, which is NclasLissage + 1 values.
                    If Born(i) < 0 Then
                        'compter les couleurs négatives
                        NclasNegatives = NclasNegatives + 1
                    End If
                Next

                'avertissement : toutes les classes sont négatives => mettre ToutesNegatives=1
                If NclasNegatives = NclasLissage + 1 Then
                    ' Set only when every one of the NclasLissage + 1 bounds is negative.
                    ToutesNegatives = 1
                End If

        End Select

    End Sub

    Public Sub InverserCouleursLissage()

        Dim i As Long, j As Long, NclasLissage As Integer
        Dim LissR(,) As Integer, LissV(,) As Integer, LissB(,) As Integer

        Select Case TypeCarteEnCours
            Case "Huff"
            Case Else

                ' Inverser les couleurs du lissage
                NclasLissage = System.Convert.ToInt32(Fform1.NumericUpDown5.Value)
                ' Only row NclasLissage of these arrays is used.
                ReDim LissR(NclasLissage, NclasLissage), LissV(NclasLissage, NclasLissage), LissB(NclasLissage, NclasLissage)

                ' copier les couleurs de lissage et inverser
                '
                i = 0
                ' The colours are copied out first because reversing in place would overwrite slots
                ' before they are read. With NclasLissage = 5, new slot 1 takes old slot 5 and slot
                ' 2 takes old slot 4. Running it twice restores the order.
                For j = NclasLissage To 1 Step -1
                    i = i + 1
                    LissR(NclasLissage, i) = CouleurLissage_R(NclasLissage, j)
                    LissV(NclasLissage, i) = CouleurLissage_G(NclasLissage, j)
                    LissB(NclasLissage, i) = CouleurLissage_B(NclasLissage, j)

                Next j

                ' écrire les couleurs de lissage inversées
                '
                For j = 1 To NclasLissage
                    CouleurLissage_R(NclasLissage, j) = LissR(NclasLissage, j)
                    CouleurLissage_G(NclasLissage, j) = LissV(NclasLissage, j)
                    CouleurLissage_B(NclasLissage, j) = LissB(NclasLissage, j)
                Next

        End Select

    End Sub


End Module
