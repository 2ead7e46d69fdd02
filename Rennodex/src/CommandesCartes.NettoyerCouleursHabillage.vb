' Macro commands for the map window: each one takes a value read from a macro line and applies it
' to the main form. Most routines check boxes, pick radio buttons by text or by position inside a
' panel, fill a text box or call PerformClick on buttons, then call the matching colour click
' handler so the choice takes effect. NettoyerCMD removes tabs, comments and outer spaces from a
' line. BorneDivergence cleans its own argument, while the other routines compare their argument
' as it is received. Several routines split their argument at the first "#" into a flag or level
' before it and a value after it, and one helper strips characters from a window title so it can
' serve as a file name.
Imports System.io
Imports System.text
Partial Module CommandesCartes

#Region "Commandes Macro"

    ''' <summary>
    ''' The class count picks the tab: "1" to "8" select tab 0, "9" to "16" tab 1, and "17" to "20"
    ''' tab 2, so "12" shows tab 1. Any other string, including "" or " 3", leaves the current tab
    ''' as it is.
    ''' </summary>
    Public Sub AfficherOngletCouleur(ByVal Couleur As String)
        Select Case Couleur
            ' ## TRIER LES CLASSES DECROISSANT --> AfficherOngletCouleur 
            Case "1" : Fform1.TabControl1.SelectTab(0)
            Case "2" : Fform1.TabControl1.SelectTab(0)
            Case "3" : Fform1.TabControl1.SelectTab(0)
            Case "4" : Fform1.TabControl1.SelectTab(0)
            Case "5" : Fform1.TabControl1.SelectTab(0)
            Case "6" : Fform1.TabControl1.SelectTab(0)
            Case "7" : Fform1.TabControl1.SelectTab(0)
            Case "8" : Fform1.TabControl1.SelectTab(0)
            Case "9" : Fform1.TabControl1.SelectTab(1)
            Case "10" : Fform1.TabControl1.SelectTab(1)
            Case "11" : Fform1.TabControl1.SelectTab(1)
            Case "12" : Fform1.TabControl1.SelectTab(1)
            Case "13" : Fform1.TabControl1.SelectTab(1)
            Case "14" : Fform1.TabControl1.SelectTab(1)
            Case "15" : Fform1.TabControl1.SelectTab(1)
            Case "16" : Fform1.TabControl1.SelectTab(1)
            Case "17" : Fform1.TabControl1.SelectTab(2)
            Case "18" : Fform1.TabControl1.SelectTab(2)
            Case "19" : Fform1.TabControl1.SelectTab(2)
            Case "20" : Fform1.TabControl1.SelectTab(2)
        End Select
    End Sub


    ' quand on récupère une ligne de commande dans un fichier macro Rennodex, il faut nettoyer le commentaire pour ne garder que 
    ' la commande / Il faut éliminer l'étoile * et les espaces
    Public Function NettoyerCMD(ByVal CMD As String) As String
        ' ne pas tenir compte des tabulations
        CMD = Replace(CMD, vbTab, "")
        Dim Pos As Long


        ' The keyword test runs on the upper-cased line. The three keyword branches cut only at
        ' the first "*", while the last branch also cuts at an apostrophe.
        If InStr(1, UCase(CMD), RechercheResource("R601")) > 0 Then
            Pos = InStr(1, CMD, "*")
            If Pos > 0 Then
                CMD = Mid(CMD, 1, Pos - 1)
            Else
                CMD = CMD
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
            NettoyerCMD = CMD

        ElseIf InStr(1, UCase(CMD), RechercheResource("R602")) > 0 Then
            Pos = InStr(1, CMD, "*")
            If Pos > 0 Then
                CMD = Mid(CMD, 1, Pos - 1)
            Else
                CMD = CMD
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
            NettoyerCMD = CMD

        ElseIf InStr(1, UCase(CMD), RechercheResource("R643")) > 0 Then
            Pos = InStr(1, CMD, "*")
            If Pos > 0 Then
                CMD = Mid(CMD, 1, Pos - 1)
            Else
                CMD = CMD
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
            NettoyerCMD = CMD
        Else
            ' Lines without a keyword are cut at a star first, so "5 * five classes" gives "5"
            ' after trimming.
            Pos = InStr(1, CMD, "*")
            If Pos > 0 Then
                CMD = Mid(CMD, 1, Pos - 1)
            Else
                CMD = CMD
                ' The apostrophe is searched only when there is no star, so "5 'a *b" is cut at
                ' the star and gives "5 'a".
                Pos = InStr(1, CMD, "'")
                'il y a un commentaire
                If Pos > 0 Then
                    CMD = Mid(CMD, 1, Pos - 1)
                Else
                    CMD = CMD
                End If
            End If
            CMD = LTrim(CMD)
            CMD = RTrim(CMD)
            NettoyerCMD = CMD
        End If
    End Function
    ''' <summary>
    ''' ReadLine returns Nothing once the stream is at its end, so callers must test for Nothing
    ''' before using the line.
    ''' </summary>
    Public Function LireLigneMacro(ByVal FileStreamReader As StreamReader) As String
        Return FileStreamReader.ReadLine
    End Function


    Private Sub ChoixTrame(ByVal CMD As String)
        ' troisième commande sur la trame, choix du type de trame
        ' c'est dans cette procédure que l'on ajoute une couche de trame
        Dim Pos As Long
        Dim Trame As String
        ' A "#" must be present, because Pos - 1 is passed to Mid as a length.
        Pos = InStr(1, CMD, "#")
        Trame = Mid(CMD, 1, Pos - 1)

        ' For "1#3", CheckBox4 is checked, Button36 is clicked, RadioButton3 is chosen, then
        ' Button37 is clicked.
        If Trame = "1" Then
            Fform1.CheckBox4.Checked = True
            Fform1.Button36.PerformClick()

            Trame = Mid(CMD, Pos + 1)
            ' A style outside "1" to "5" leaves the radio selection unchanged, but Button37 is
            ' still clicked.
            Select Case Trame
                Case "1" : Fform1.RadioButton1.Checked = True
                Case "2" : Fform1.RadioButton2.Checked = True
                Case "3" : Fform1.RadioButton3.Checked = True
                Case "4" : Fform1.RadioButton4.Checked = True
                Case "5" : Fform1.RadioButton5.Checked = True
            End Select
            Fform1.Button37.PerformClick()
        Else
            ' Any flag other than "1" clears the box and falls back to RadioButton1 before
            ' Button37 is clicked.
            Fform1.CheckBox4.Checked = False
            Fform1.RadioButton1.Checked = True
            Fform1.Button37.PerformClick()
        End If
    End Sub
    Private Sub BorneDivergence(ByVal CMD As String)
        Dim Pos As Long
        Dim Bornes As String
        ' The command is cleaned here, so the raw macro line can be passed in.
        CMD = NettoyerCMD(CMD)
        Pos = InStr(1, CMD, "#")
        Bornes = Mid(CMD, 1, Pos - 1)
        ' Both branches write the text after "#" into TextBox6 and click Button77, and only
        ' CheckBox2 differs. For "1#10" the box is checked and TextBox6 holds "10".
        If Bornes = "1" Then
            Fform1.CheckBox2.Checked = True
            Bornes = Mid(CMD, Pos + 1)
            Fform1.TextBox6.Text = Bornes
            Fform1.Button77.PerformClick()
        Else
            Fform1.CheckBox2.Checked = False
            Bornes = Mid(CMD, Pos + 1)
            Fform1.TextBox6.Text = Bornes
            Fform1.Button77.PerformClick()
        End If


    End Sub
    Private Sub CalqueHabillage(ByVal CMD As String)
        Dim NiveauNeutre As String
        Dim NiveauLegende As String
        Dim Pos As Long
        Dim i As Long
        Pos = InStr(1, CMD, "#")
        NiveauNeutre = Mid(CMD, 1, Pos - 1)
        NiveauLegende = Mid(CMD, Pos + 1)
        '1. on choisit couleur neutre
        For Each j As Object In Fform1.Panel4.Controls
            If j.text = NiveauNeutre Then
                j.checked = True
            End If
        Next
        '2. on choisit le niveau de la légende
        i = 0
        ' The legend level is a 1-based position in Panel5.Controls order: "x#3" checks the third
        ' control. The handler runs once and only on a match.
        For Each j As Object In Fform1.Panel5.Controls
            i = i + 1
            If i.ToString = NiveauLegende Then
                j.checked = True
                HabillageRadioBoutonCouleur_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub
    Private Sub CoulSurfHabillage(ByVal CMD As String)
        Dim Pos As Long
        Pos = 0
        ' Same 1-based position rule as the legend: "3" checks the third Panel11 control. Because
        ' the match is a string compare, "03" or " 3" selects nothing and the handler is not
        ' called.
        For Each j As Object In Fform1.Panel11.Controls
            Pos = Pos + 1
            If Pos.ToString = CMD Then
                j.checked = True
                HabillageRadioBoutonCouleur_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub
    Private Sub CouleurDisc(ByVal CMD As String)
        Dim Pos As Long
        Pos = 0
        ' Same position rule for Panel8, followed by the disc colour handler.
        For Each j As Object In Fform1.Panel8.Controls
            Pos = Pos + 1
            If Pos.ToString = CMD Then
                j.checked = True
                RadioBoutonCouleurDisque_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub
    Private Sub CouleurPoints(ByVal CMD As String)
        Dim Pos As Long
        Pos = 0
        ' Same position rule for Panel16, followed by the point colour handler.
        For Each j As Object In Fform1.Panel16.Controls
            Pos = Pos + 1
            If Pos.ToString = CMD Then
                j.checked = True
                RadioBoutonCouleurPoint_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub
    Private Sub CouleurFond(ByVal CMD As String)
        Dim Pos As Long
        Pos = 0
        ' Same position rule for Panel15, followed by the background colour handler.
        For Each j As Object In Fform1.Panel15.Controls
            Pos = Pos + 1
            If Pos.ToString = CMD Then
                j.checked = True
                RadioBoutonCouleurFond_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub
    Private Sub CouleurCirc(ByVal CMD As String)
        Dim Pos As Long
        Pos = 0
        ' Same position rule for Panel9, followed by the circumference colour handler.
        For Each j As Object In Fform1.Panel9.Controls
            Pos = Pos + 1
            If Pos.ToString = CMD Then
                j.checked = True
                RadioBoutonCouleurCirconference_Click(Nothing, Nothing)
                Exit For
            End If
        Next

    End Sub
#End Region

    ' cette fonction permet de transformer un texte de titre de fenêtre map Point en texte utilisable comme nom de fichier
    ' en Rennodex le titre de fenêtre est automatiquement renseigné par le nom du fichier carte affiché. /On ne peut donc pas
    ' laisser toutes les niches ouverteq conernant le caractère
    Public Function NettoyerNomFichierCarteMacro(ByVal Texte As String) As String
        ' The characters Windows forbids in file names are removed, and the dot is removed as
        ' well. For example, "Carte: Nord.map" becomes "Carte Nordmap". Spaces are kept.
        Texte = Replace(Texte, "<", "") ' on enlève les balises ouvertes
        Texte = Replace(Texte, ">", "") ' on enlève les balises fermantes
        Texte = Replace(Texte, ":", "") ' on enlève les deux points
        Texte = Replace(Texte, Chr(34), "") ' on enlève les guillemets
        Texte = Replace(Texte, "/", "")
        Texte = Replace(Texte, "\", "")
        Texte = Replace(Texte, "|", "") ' on enlève les barres verticales
        Texte = Replace(Texte, "?", "")
        Texte = Replace(Texte, "*", "")
        Texte = Replace(Texte, ".", "")
        Return Texte
    End Function

End Module
