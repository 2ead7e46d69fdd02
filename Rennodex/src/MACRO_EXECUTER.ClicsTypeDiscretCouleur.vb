' Turns macro command strings into the same form actions a user would take: choosing a map type,
' choosing a discretisation method, and choosing a colour option on Fform1. Each routine matches
' its string in a Select Case and either clicks a button through PerformClick or checks a radio
' button. The discretisation routine also records the choice in the shared TypeDiscret and
' NomDiscret fields. The colour routine then hands the same command on to AfficherOngletCouleur.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports Terrain14

Partial Module MACRO_EXECUTER
    ''' <summary>
    ''' Several spellings of one map type lead to the same button, so "CIRCLES" and "KREISE" both
    ''' click Button6. A string that matches no Case falls through the Select and does nothing,
    ''' because there is no Case Else. Each branch gives the button focus before clicking it, as a
    ''' real click would.
    ''' </summary>
    Private Sub ClicIconeTypeCarteMacro(ByVal CMD As String)
        Select Case CMD
            Case "CHORO"
                Fform1.Button5.Focus()
                Fform1.Button5.PerformClick()
            Case "CERCLES", "CIRCLES", "CIRCULOS", "KREISE", "CERCHI", "CERCURI"
                Fform1.Button6.Focus()
                Fform1.Button6.PerformClick()
            Case "DENSITEPOINTSGRILLE", "DOTSDENSITYGRID", "DENSIDADEPUNTOSCUADRICULA", "DENSIDADEPONTOSGRADE", "PUNKTDICHTEGITTER", "DENSITAPUNTIGRIGLIA", "DENSITATEPUNCTEGRILA"
                Fform1.Button104.Focus()
                Fform1.Button104.PerformClick()
            Case "DENSITEPOINTSCOLORGRILLE", "COLORDOTSDENSITYGRID", "DENSIDADEPUNTOSCOLORCUADRICULA", "DENSIDADEPONTOSCOLORGRADE", "FARBIGPUNKTDICHTEGITTER", "DENSITAPUNTICOLOGRIGLIA", "DENSITATEPUNCTECULOAREGRILA"
                Fform1.Button105.Focus()
                Fform1.Button105.PerformClick()
            Case "CHORO_CERCLES", "CHORO_CIRCLES", "CHORO_CIRCULOS", "CHORO_KREISE", "CHORO_CERCHI", "CHORO_CERCURI"
                Fform1.Button38.Focus()
                Fform1.Button38.PerformClick()
            Case "CERCLES_COLORES", "COLORED_CIRCLES", "CIRCULOS_COLORIDOS", "FARBIGE_KREISE", "CERCHI_COLORATI", "CERCURI_COLORATI"
                Fform1.Button44.Focus()
                Fform1.Button44.PerformClick()
            ' Both the cloud names and the dot-density names click Button27, so the two groups of
            ' keywords are aliases for one action here.
            Case "NUAGES", "CLOUDS", "NUBENS", "NUVENS", "WOLKEN", "NUVOLE", "NORI", "DENSITEPOINTS", "DOTSDENSITY", "DENSIDADEPUNTOS", "DENSIDADEPONTOS", "PUNKTDICHTE", "DENSITAPUNTI", "DENSITATEPUNCTE"
                Fform1.Button27.Focus()
                Fform1.Button27.PerformClick()
            Case "NUAGES_COLORES", "COLORED_CLOUDS", "NUBENS_COLORIDAS", "NUVENS_COLORIDAS", "FARBIGE_WOLKEN", "NUVOLE_COLORATI", "NORI_COLORATI", "DENSITEPOINTS_COLORES", "COLORED_DOTSDENSITY", "DENSIDADEPUNTOS_COLORIDOS", "DENSIDADEPONTOS_COLORIDOS", "FARBIGE_PUNKTDICHTE", "DENSITAPUNTI_COLORATI", "DENSITATEPUNCTE_COLORATE"
                Fform1.Button41.Focus()
                Fform1.Button41.PerformClick()
            Case "LIGNES", "LINES", "LINEAS", "LINHAS", "LINIEN", "LINEE", "LINII"
                Fform1.Button7.Focus()
                Fform1.Button7.PerformClick()
            Case "LIGNES_COLOREES", "COLORED_LINES", "LINEAS_COLORIDAS", "LINHAS_COLORIDAS", "FARBIGE_LINIEN", "LINEE_COLORATE", "LINII_COLORATE"
                Fform1.Button39.Focus()
                Fform1.Button39.PerformClick()
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Maps a code from "1" to "7" to a discretisation method. Codes 1 to 5 click a form button and
    ''' then set TypeDiscret and NomDiscret. Because the assignments come after the click, these
    ''' values are the ones left in place even if the click handler changes them. Any other code
    ''' changes nothing.
    ''' </summary>
    Private Sub ClicIconDiscretisationMacro(ByVal CMD As String)
        Select Case CMD
            Case "1"
                Fform1.Button14.PerformClick()
                TypeDiscret = 1
                NomDiscret = "[Q6]"
            Case "2"
                Fform1.Button15.PerformClick()
                TypeDiscret = 2
                NomDiscret = "[EF]"
            Case "3"
                Fform1.Button17.PerformClick()
                TypeDiscret = 3
                NomDiscret = "[ST]"
            Case "4"
                Fform1.Button16.PerformClick()
                TypeDiscret = 4
                NomDiscret = "[Jenks]"
            Case "5"
                Fform1.Button18.PerformClick()
                TypeDiscret = 5
                NomDiscret = "[AM]"
            ' Codes 6 and 7 click no button and only update the shared TypeDiscret and NomDiscret
            ' fields.
            Case "6"
                TypeDiscret = 6
                NomDiscret = "[1, 2, 3]"
            Case "7"
                TypeDiscret = 7
                NomDiscret = "[HISTO]"
        End Select
    End Sub

    ''' <summary>
    ''' Checks one of twenty radio buttons, chosen by a code from "1" to "20"; the order of the
    ''' codes does not follow the control numbering.
    ''' </summary>
    Private Sub ClicBoutonCouleurMacro(ByVal cmd As String)
        Select Case cmd
            Case "1"
                Fform1.RadioButton35.Checked = True
            Case "2"
                Fform1.RadioButton59.Checked = True
            Case "3"
                Fform1.RadioButton56.Checked = True
            Case "4"
                Fform1.RadioButton55.Checked = True
            Case "5"
                Fform1.RadioButton60.Checked = True
            Case "6"
                Fform1.RadioButton29.Checked = True
            Case "7"
                Fform1.RadioButton36.Checked = True
            Case "8"
                Fform1.RadioButton31.Checked = True
            Case "9"
                Fform1.RadioButton33.Checked = True
            Case "10"
                Fform1.RadioButton34.Checked = True
            Case "11"
                Fform1.RadioButton58.Checked = True
            Case "12"
                Fform1.RadioButton62.Checked = True
            Case "13"
                Fform1.RadioButton61.Checked = True
            Case "14"
                Fform1.RadioButton63.Checked = True
            Case "15"
                Fform1.RadioButton57.Checked = True
            Case "16"
                Fform1.RadioButton28.Checked = True
            Case "17"
                Fform1.RadioButton30.Checked = True
            Case "18"
                Fform1.RadioButton32.Checked = True
            Case "19"
                Fform1.RadioButton27.Checked = True
            Case "20"
                Fform1.RadioButton64.Checked = True
            ' Any unlisted code, such as "25" or "", falls back to the same radio button as code
            ' "1".
            Case Else
                Fform1.RadioButton35.Checked = True
        End Select
        ' The original cmd is passed on even after a fallback, so "25" checks RadioButton35 but
        ' AfficherOngletCouleur still receives "25".
        AfficherOngletCouleur(cmd)
    End Sub

End Module
