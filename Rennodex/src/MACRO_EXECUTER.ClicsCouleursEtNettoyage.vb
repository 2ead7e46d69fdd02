' Runs the color, layer and frame commands of a macro by setting checkboxes, radio buttons and
' text boxes on Fform1 and then clicking its buttons or calling the matching color handlers.
' Commands with two parts put them around a "#", such as "1#3", and the part before it is compared
' to "1" to choose the branch. The color commands take a 1-based position that is matched against
' the order of a panel's Controls collection. It also strips comments from macro lines, reads
' lines from a StreamReader and removes characters from map file names.
Imports System.IO

Partial Module MACRO_EXECUTER

    Public Sub AfficherOngletCouleur(ByVal Couleur As String)
        ' Colors "1" to "8" show tab 0, "9" to "16" tab 1 and "17" to "20" tab 2; any other value
        ' leaves the current tab selected.
        Select Case Couleur
            Case "1", "2", "3", "4", "5", "6", "7", "8"
                Fform1.TabControl1.SelectTab(0)
            Case "9", "10", "11", "12", "13", "14", "15", "16"
                Fform1.TabControl1.SelectTab(1)
            Case "17", "18", "19", "20"
                Fform1.TabControl1.SelectTab(2)
        End Select
    End Sub

    Public Function NettoyerCMDMacro(ByVal CMD As String) As String
        Dim j As Long

        CMD = Replace(CMD, Chr(9), "")

        ' For the three resource keywords only "*" ends the command, so an apostrophe stays in the
        ' text. For example, "X 'a' * note" becomes "X 'a'".
        If InStr(1, UCase(CMD), RechercheResource("T0604")) > 0 Then
            j = InStr(1, CMD, "*", CompareMethod.Binary)
            If j > 0 Then
                CMD = Mid(CMD, 1, j - 1)
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
        ElseIf InStr(1, UCase(CMD), RechercheResource("T0605")) > 0 Then
            j = InStr(1, CMD, "*", CompareMethod.Binary)
            If j > 0 Then
                CMD = Mid(CMD, 1, j - 1)
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
        ElseIf InStr(1, UCase(CMD), RechercheResource("T0641")) > 0 Then
            j = InStr(1, CMD, "*", CompareMethod.Binary)
            If j > 0 Then
                CMD = Mid(CMD, 1, j - 1)
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
        Else
            ' Other commands are cut at the first "*", or at the first "'" only if there is no
            ' "*". For example, " TRACE 'note" becomes "TRACE".
            j = InStr(1, CMD, "*", CompareMethod.Binary)
            If j > 0 Then
                CMD = Mid(CMD, 1, j - 1)
            Else
                j = InStr(1, CMD, "'", CompareMethod.Binary)
                If j > 0 Then
                    CMD = Mid(CMD, 1, j - 1)
                End If
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
        End If

        Return CMD

    End Function

    Public Function LireLigneMacro(ByVal FileStreamReader As StreamReader) As String

        ' At the end of the stream ReadLine returns Nothing, which the caller must handle.
        Return FileStreamReader.ReadLine

    End Function

    Private Sub ClicChoixTrameMacro(ByVal CMD As String)

        Dim s As String
        Dim j As Long

        ' CMD must contain "#". Without one, j is 0 and Mid gets a length of -1, which raises an
        ' exception.
        j = InStr(1, CMD, "#", CompareMethod.Binary)
        s = Mid(CMD, 1, j - 1)

        If s = "1" Then
            Fform1.CheckBox4.Checked = True
            Fform1.Button36.PerformClick()
            ' For "1#3", RadioButton3 is checked after Button36 is clicked and before Button37 is
            ' clicked.
            s = Mid(CMD, j + 1)
            Select Case s
                Case "1"
                    Fform1.RadioButton1.Checked = True
                Case "2"
                    Fform1.RadioButton2.Checked = True
                Case "3"
                    Fform1.RadioButton3.Checked = True
                Case "4"
                    Fform1.RadioButton4.Checked = True
                Case "5"
                    Fform1.RadioButton5.Checked = True
            End Select
            Fform1.Button37.PerformClick()
        Else
            ' Any prefix other than "1" ignores the value after "#", resets to RadioButton1 and
            ' clicks Button37.
            Fform1.CheckBox4.Checked = False
            Fform1.RadioButton1.Checked = True
            Fform1.Button37.PerformClick()
        End If

    End Sub

    Private Sub ClicBorneDivergenceMacro(ByVal CMD As String)

        Dim s As String
        Dim j As Long

        ' Unlike the frame command, this command is cleaned here before it is split at "#".
        CMD = NettoyerCMDMacro(CMD)

        j = InStr(1, CMD, "#", CompareMethod.Binary)
        s = Mid(CMD, 1, j - 1)
        If s = "1" Then
            Fform1.CheckBox2.Checked = True
            s = Mid(CMD, j + 1)
            Fform1.TextBox6.Text = s
            Fform1.Button77.PerformClick()
        Else
            Fform1.CheckBox2.Checked = False 'par défaut à décocher
            ' Both branches copy the value after "#" to TextBox6 and click Button77; only
            ' CheckBox2 differs.
            s = Mid(CMD, j + 1)
            Fform1.TextBox6.Text = s
            Fform1.Button77.PerformClick()
        End If

    End Sub

    Private Sub ClicCalqueHabillageMacro(ByVal CMD As String)

        Dim j As Long

        j = InStr(1, CMD, "#", CompareMethod.Binary)
        Dim h As String = Mid(CMD, 1, j - 1)  'nom : 103 - Fond de sous cartes pour usage thématique
        Dim g As String = Mid(CMD, j + 1)  'clic sur : 2
        ' Every Panel4 control whose text equals h is checked, because the loop doesn't stop at
        ' the first match.
        For Each r As Object In Fform1.Panel4.Controls
            If r.text = h Then
                r.checked = True
            End If
        Next

        ' j is reset so it can count positions in Panel5. For "…#2", the second control is
        ' checked.
        j = 0
        For Each r As Object In Fform1.Panel5.Controls
            j = j + 1
            If j.ToString = g Then
                r.checked = True
                HabillageRadioBoutonCouleur_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub

    Private Sub CouleurSurfaceHabillageMacro(ByVal CMD As String)
        Dim j As Long
        ' The match is on the string form of the counter, so "3" selects the third control but
        ' "03" selects nothing, and no handler runs then.
        For Each r As Object In Fform1.Panel11.Controls
            j = j + 1
            If j.ToString = CMD Then
                r.checked = True
                HabillageRadioBoutonCouleur_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Private Sub ClicCouleurDisquesMacro(ByVal CMD As String)
        Dim j As Long
        For Each r As Object In Fform1.Panel8.Controls
            j = j + 1
            If j.ToString = CMD Then
                r.checked = True
                RadioBoutonCouleurDisque_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Private Sub ClicCouleurCirconferencesEtLignesMacro(ByVal CMD As String)
        Dim j As Long
        For Each r As Object In Fform1.Panel9.Controls
            j = j + 1
            If j.ToString = CMD Then
                r.checked = True
                RadioBoutonCouleurCirconference_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Private Sub ClicCouleurPointsMacro(ByVal CMD As String)
        Dim j As Long
        For Each r As Object In Fform1.Panel16.Controls
            j = j + 1
            If j.ToString = CMD Then
                r.checked = True
                RadioBoutonCouleurPoint_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Private Sub ClicCouleurFondMacro(ByVal CMD As String)
        Dim j As Long
        For Each r As Object In Fform1.Panel15.Controls
            j = j + 1
            If j.ToString = CMD Then
                r.checked = True
                RadioBoutonCouleurFond_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Public Function NettoyerNomFichierCarteMacro(ByVal Texte As String) As String
        'remplace par chaine vide les caractères interdits\/:*?"<>|. 

        Texte = Replace(Texte, "<", "")
        ' For example, "carte:v1.2" becomes "cartev12", because dots are removed as well.
        Texte = Replace(Texte, ">", "")
        Texte = Replace(Texte, ":", "")
        Texte = Replace(Texte, Chr(34), "")
        Texte = Replace(Texte, "/", "")
        Texte = Replace(Texte, "\", "")
        Texte = Replace(Texte, "|", "")
        Texte = Replace(Texte, "?", "")
        Texte = Replace(Texte, "*", "")
        Texte = Replace(Texte, ".", "")

        NettoyerNomFichierCarteMacro = Texte
    End Function

End Module
