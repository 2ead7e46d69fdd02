' Builds a map macro as text in the shared TexteMacro string and saves it as a UTF-16 text file.
' Each of the three writers starts with EcrireEnTetesMacro, which resets TexteMacro and adds
' header lines for the background map and the statistics file. It then adds the colour-variable
' and circle-variable blocks read from the main form's list boxes and hands over to the choropleth
' and symbol writers. Every line passes through CMDversTexteMacro and its result replaces
' TexteMacro, so the call order is the line order of the macro. EnregistrerCMD saves whatever
' TexteMacro holds, so it must run after a writer has filled it; two private functions convert
' between colour names and numbers through the same 139-entry table.
Imports System
Imports System.IO
Imports System.Security.Permissions
Imports System.Data.OleDb

Partial Module CommandesCartes

    ''' <summary>
    ''' Saves TexteMacro to disk. An empty NomEnregistrementMacro means the user picks the path in a
    ''' dialog; any other value is taken directly as the target file, skipping the dialog and its
    ''' cancel message. Either way the path ends up in FichierMacro.
    ''' </summary>
    Sub EnregistrerCMD(ByVal NomEnregistrementMacro As String)
        Dim FiltreFichier As String = ""
        Dim TitreFenetre As String = ""
        Dim Msg As String = ""
        Dim NomFichier As String
        If NomEnregistrementMacro = "" Then
            NomFichier = "Macro"
        Else
            ' A given name is used as it stands, with no extension or folder check.
            FichierMacro = NomEnregistrementMacro
            ' The jump skips the resource lookups and dialog setup, which are only needed when a
            ' path must be chosen.
            GoTo Ecrire
        End If

        FiltreFichier = RechercheResource("R551") & " (*.txt)|*.txt"
        TitreFenetre = RechercheResource("R553")
        Msg = RechercheResource("R006") & vbCrLf & RechercheResource("R374")

        Dim DialogueEnregistrement As New System.Windows.Forms.SaveFileDialog
        ' The dialog opens on the Desktop with "Macro" proposed as the name, and the filter lists
        ' only .txt files.
        DialogueEnregistrement.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        DialogueEnregistrement.FileName = NomFichier
        DialogueEnregistrement.Filter = FiltreFichier
        DialogueEnregistrement.Title = TitreFenetre

        ' Cancelling or closing the dialog writes nothing and shows the R006/R374 message as a
        ' critical alert; FichierMacro then keeps whatever value it had before.
        If DialogueEnregistrement.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FichierMacro = DialogueEnregistrement.FileName
        Else
            MsgBox(Msg, vbCritical)
            Exit Sub
        End If
Ecrire:
        ' Append is False, so an existing file at FichierMacro is overwritten. Encoding.Unicode
        ' writes UTF-16 little-endian with a byte order mark.
        FileStreamCMD = New StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        ' The last character of the accumulated text is dropped before writing, and the shortened
        ' string is stored back in TexteMacro. For "AB" the file receives "A", and a second save
        ' without rebuilding would drop one more character. An empty TexteMacro gives a length of
        ' -1, which Mid rejects with an exception.
        TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)
        FileStreamCMD.Write(TexteMacro)
        FileStreamCMD.Close()
    End Sub


    ''' <summary>
    ''' Starts a new macro by clearing TexteMacro and writing the opening lines, the background map
    ''' line and the statistics file line, each group followed by an empty entry. Each of the three
    ''' writers below calls it first.
    ''' </summary>
    Private Sub EcrireEnTetesMacro()
        Dim Texte As String
        Dim Temp As String
        Dim NomExtension As String
        TexteMacro = ""
        Texte = "MacroRennodex" & RechercheResource("R653")
        TexteMacro = CMDversTexteMacro(Texte)
        TexteMacro = CMDversTexteMacro("")
        TexteMacro = CMDversTexteMacro(RechercheResource("R654"))
        NomExtension = ""
        ' The last four characters, upper-cased, serve as the extension. For
        ' "D:\Fonds\communes.shp" Lg is 21, Mid starts at 18 and gives ".SHP". Paths of three
        ' characters or fewer leave NomExtension empty and take the non-shapefile branch.
        Dim Lg As Long = Microsoft.VisualBasic.Len(FichierFondCMD)
        If Lg > 3 Then NomExtension = UCase(Mid(FichierFondCMD, CInt(Lg - 3), 4))
        ' A shapefile background is not written as it stands. The macro instead names a .AI file
        ' inside the shapefile's folder, named after that folder. Any other background path is
        ' written unchanged.
        If NomExtension = ".SHP" Then
            ' GetDirectoryName strips the file name, so "D:\Fonds\communes.shp" gives "D:\Fonds",
            ' which the loop turns into "D:\Fonds\Fonds_Rennodex.AI".
            Dim dossier As String = System.IO.Path.GetDirectoryName(FichierFondCMD)
            Temp = ""
            ' Scans the folder path backwards to its last backslash. Example: "C:\Cartes\France"
            ' gives "C:\Cartes\France\France_Rennodex.AI". With no backslash Temp stays empty and
            ' no .AI path is built.
            For j As Long = Len(dossier) To 1 Step -1
                If Mid(dossier, CInt(j), 1) = "\" Then
                    ' A folder ending in a backslash, such as "C:\", has nothing after it, so the
                    ' name part is empty and the result is "C:\\_Rennodex.AI".
                    If j + 1 <= Len(dossier) Then Temp = Mid(dossier, CInt(j + 1))
                    Temp = dossier & "\" & Temp & "_Rennodex.AI"
                    Exit For
                End If
            Next
            ' The built .AI path sits between the same R601 prefix and R655 suffix as in the other
            ' branch, so only the path differs between the two cases.
            Texte = RechercheResource("R601") & Temp & RechercheResource("R655")
        Else
            Texte = RechercheResource("R601") & FichierFondCMD & RechercheResource("R655")
        End If
        TexteMacro = CMDversTexteMacro(Texte)

        ' This first text only feeds the Excel test below; both branches replace it.
        Texte = RechercheResource("R602") & FichierStatistiqueCMD & RechercheResource("R656")
        ' The search runs on the whole upper-cased text, resource prefix and suffix included, and
        ' finds ".XLS" anywhere, not only at the end. Because ".XLS" is also found inside ".XLSX",
        ' workbooks in either format take the Excel branch.
        Dim PosExcel As Long = InStr(1, UCase(Texte), ".XLS")
        Dim PosExcelx As Long = InStr(1, UCase(Texte), ".XLSX")
        If PosExcel > 0 Or PosExcelx > 0 Then
            ' Excel sources get "#" and the selected sheet name after the path, for example
            ' "D:\stats.xlsx#Feuil1", closed by R657. Every other statistics file is closed by
            ' R658 instead.
            Texte = RechercheResource("R602") & FichierStatistiqueCMD & "#" & NomFeuilleExcelSelectionnee & RechercheResource("R657")
        Else
            Texte = RechercheResource("R602") & FichierStatistiqueCMD & RechercheResource("R658")
        End If

        TexteMacro = CMDversTexteMacro(Texte)
        TexteMacro = CMDversTexteMacro("")
    End Sub

    ''' <summary>
    ''' Builds the macro in this order: header, then a type block with or without a grid of points,
    ''' then the colour-variable and circle-variable blocks. The choropleth part chosen by the
    ''' colour variable's type follows, and the circle commands come last. Any exception stops the
    ''' build where it occurred, clears the ListBox4 selection and shows the message, leaving
    ''' TexteMacro with the lines written so far.
    ''' </summary>
    Sub EcrireCMD_CERCLES_COLORES()
        Try
            EcrireEnTetesMacro()

            ' With a grid of points the type block also carries the grid value from
            ' NumericUpDown23 and the R876/R877 line. Otherwise it writes the R607/R729 line.
            If YaGrillePoints = True Then
                TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
                Dim txt As String = RechercheResource("R874")
                Dim value As Decimal = Fform1.NumericUpDown23.Value
                ' Decimal.ToString follows the current culture, so a value of 2.5 is written as
                ' "2,5" under a French culture and as "2.5" under an English one.
                TexteMacro = CMDversTexteMacro(txt & value.ToString & RechercheResource("R875"))
                TexteMacro = CMDversTexteMacro(RechercheResource("R876") & RechercheResource("R877"))
                TexteMacro = CMDversTexteMacro("")
            Else

                TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
                TexteMacro = CMDversTexteMacro(RechercheResource("R607") & RechercheResource("R729"))
                TexteMacro = CMDversTexteMacro("")
            End If

            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            ' SelectedItem is Nothing when ListBox1 has no selection. ToString then throws, and
            ' the Catch below ends the build; the same holds for ListBox4 a few lines further on.
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))
            ' Each variable block writes two lists, first with EcrireListeVariablesMacro and then
            ' with EcrireListeVariablesMacro2, tagged "couleurs" for the colour variable and
            ' "cercles" for the circle variable. All three writers in this module keep this same
            ' order and resource sequence.
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")

            ' TypeStat is indexed by NumVarSelectCouleur. Only "TypeRapport" and "TypeNominal" add
            ' a choropleth block; any other value goes straight on to the circle commands.
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            ' The circle commands are always appended after any choropleth block.
            EcrireCMD_CERCLES()
        Catch ex As Exception
            ' After a failure the circle-variable choice is cleared, so the user must select it
            ' again before the next attempt.
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, vbCritical)
        End Try


    End Sub


    ''' <summary>
    ''' Follows the same sequence as EcrireCMD_CERCLES_COLORES but uses the R608/R728 type line and
    ''' has no grid option. It adds one extra empty entry and then hands over to EcrireCMD_NUAGES
    ''' instead of EcrireCMD_CERCLES. Failures are handled the same way.
    ''' </summary>
    Sub EcrireCMD_NUAGES_COLORES()
        Try
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R608") & RechercheResource("R728"))
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))

            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")


            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            TexteMacro = CMDversTexteMacro("")
            EcrireCMD_NUAGES()
        Catch ex As Exception
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, vbCritical)
        End Try

    End Sub


    ''' <summary>
    ''' Follows the same sequence as the other two writers but uses the R606/R727 type line, with no
    ''' grid option and no extra empty entry before EcrireCMD_CERCLES. A failure clears the ListBox4
    ''' selection and shows the message.
    ''' </summary>
    Sub EcrireCMD_CHORO_CERCLES()
        Try
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R606") & RechercheResource("R727"))
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))

            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")


            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))

            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")

            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()

            End Select

            EcrireCMD_CERCLES()

        Catch ex As Exception
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, vbCritical)
        End Try

    End Sub


    ''' <summary>
    ''' Returns the table index of a colour name as text, matched without regard to case. For
    ''' example "dodgerblue" becomes "DODGERBLUE", matches entry 17 and returns "17". The loop
    ''' starts at 1, so "LightGray" at index 0 is never found, and a name missing from the table
    ''' leaves the result as Nothing.
    ''' </summary>
    Private Function NomCouleurVersNumero(ByVal NomCouleur As String) As String
        Dim Ch As String
        Dim i As Long
        NomCouleur = UCase(NomCouleur)
        ' This table must stay identical, entry for entry, to the one in NumeroVersNomCouleur, or
        ' numbers written by one will decode to other colours. "LightSkyBlue" (6 and 49) appears
        ' twice. Lookup by name always returns the first index, 6.
        Dim Tableau(138) As String
        Tableau(0) = "LightGray"
        Tableau(1) = "Red"
        Tableau(2) = "Blue"
        Tableau(3) = "Lime"
        Tableau(4) = "Yellow"
        Tableau(5) = "LightPink"
        Tableau(6) = "LightSkyBlue"
        Tableau(7) = "GreenYellow"
        Tableau(8) = "LightCyan"
        Tableau(9) = "Brown"
        Tableau(10) = "DarkBlue"
        Tableau(11) = "DarkGreen"
        Tableau(12) = "WhiteSmoke"
        Tableau(13) = "SandyBrown"
        Tableau(14) = "MediumTurquoise"
        Tableau(15) = "LightGreen"
        Tableau(16) = "MistyRose"
        Tableau(17) = "DodgerBlue"
        Tableau(18) = "Peru"
        Tableau(19) = "Orchid"
        Tableau(20) = "Moccasin"
        Tableau(21) = "MediumSlateBlue"
        Tableau(22) = "Gold"
        Tableau(23) = "SlateGray"
        Tableau(24) = "OliveDrab"
        Tableau(25) = "DarkCyan"
        Tableau(26) = "Fuchsia"
        Tableau(27) = "DarkOrchid"
        Tableau(28) = "Tomato"
        Tableau(29) = "DarkSlateBlue"
        Tableau(30) = "HotPink"
        Tableau(31) = "DarkSlateGray"
        Tableau(32) = "DimGray"
        Tableau(33) = "LightSlateGray"
        Tableau(34) = "Gray"
        Tableau(35) = "DarkGray"
        Tableau(36) = "Silver"
        Tableau(37) = "Gainsboro"
        Tableau(38) = "GhostWhite"
        Tableau(39) = "Black"
        Tableau(40) = "MidnightBlue"
        Tableau(41) = "Navy"
        Tableau(42) = "MediumBlue"
        Tableau(43) = "RoyalBlue"
        Tableau(44) = "CornflowerBlue"
        Tableau(45) = "DeepSkyBlue"
        Tableau(46) = "SteelBlue"
        Tableau(47) = "LightSteelBlue"
        Tableau(48) = "SkyBlue"
        Tableau(49) = "LightSkyBlue"
        Tableau(50) = "PowderBlue"
        Tableau(51) = "PaleTurquoise"
        Tableau(52) = "Aqua"
        Tableau(53) = "Cyan"
        Tableau(54) = "Turquoise"
        Tableau(55) = "Azure"
        Tableau(56) = "MintCream"
        Tableau(57) = "AliceBlue"
        Tableau(58) = "Teal"
        Tableau(59) = "CadetBlue"
        Tableau(60) = "DarkTurquoise"
        Tableau(61) = "MediumAquamarine"
        Tableau(62) = "AquaMarine"
        Tableau(63) = "HoneyDew"
        Tableau(64) = "LightSeaGreen"
        Tableau(65) = "Green"
        Tableau(66) = "ForestGreen"
        Tableau(67) = "SeaGreen"
        Tableau(68) = "MediumSeaGreen"
        Tableau(69) = "LimeGreen"
        Tableau(70) = "MediumSpringGreen"
        Tableau(71) = "SpringGreen"
        Tableau(72) = "LawnGreen"
        Tableau(73) = "Chartreuse"
        Tableau(74) = "PaleGreen"
        Tableau(75) = "YellowGreen"
        Tableau(76) = "DarkOliveGreen"
        Tableau(77) = "DarkSeaGreen"
        Tableau(78) = "Olive"
        Tableau(79) = "DarkKhaki"
        Tableau(80) = "Khaki"
        Tableau(81) = "PaleGoldenrod"
        Tableau(82) = "Beige"
        Tableau(83) = "Indigo"
        Tableau(84) = "SlateBlue"
        Tableau(85) = "Purple"
        Tableau(86) = "DarkMagenta"
        Tableau(87) = "DarkViolet"
        Tableau(88) = "BlueViolet"
        Tableau(89) = "MediumPurple"
        Tableau(90) = "Plum"
        Tableau(91) = "Lavender"
        Tableau(92) = "MediumOrchid"
        Tableau(93) = "Violet"
        Tableau(94) = "Magenta"
        Tableau(95) = "MediumVioletRed"
        Tableau(96) = "PaleVioletRed"
        Tableau(97) = "DeepPink"
        Tableau(98) = "Pink"
        Tableau(99) = "Thistle"
        Tableau(100) = "LavenderBlush"
        Tableau(101) = "SeaShell"
        Tableau(102) = "DarkRed"
        Tableau(103) = "FireBrick"
        Tableau(104) = "SaddleBrown"
        Tableau(105) = "Sienna"
        Tableau(106) = "IndianRed"
        Tableau(107) = "Chocolate"
        Tableau(108) = "DarkGoldenrod"
        Tableau(109) = "Goldenrod"
        Tableau(110) = "Wheat"
        Tableau(111) = "BurlyWood"
        Tableau(112) = "Tan"
        Tableau(113) = "RosyBrown"
        Tableau(114) = "Coral"
        Tableau(115) = "DarkOrange"
        Tableau(116) = "Orange"
        Tableau(117) = "Crimson"
        Tableau(118) = "OrangeRed"
        Tableau(119) = "LightCoral"
        Tableau(120) = "DarkSalmon"
        Tableau(121) = "Salmon"
        Tableau(122) = "LightSalmon"
        Tableau(123) = "PeachPuff"
        Tableau(124) = "NavajoWhite"
        Tableau(125) = "Bisque"
        Tableau(126) = "BlanchedAlmond"
        Tableau(127) = "PapayaWhip"
        Tableau(128) = "AntiqueWhite"
        Tableau(129) = "Linen"
        Tableau(130) = "OldLace"
        Tableau(131) = "LemonChiffon"
        Tableau(132) = "Cornsilk"
        Tableau(133) = "LightYellow"
        Tableau(134) = "Ivory"
        Tableau(135) = "FloralWhite"
        Tableau(136) = "Snow"
        Tableau(137) = "LightGoldenrodYellow"
        Tableau(138) = "White"

        For i = 1 To 138
            If NomCouleur = UCase(Tableau(CInt(i))) Then
                ' Str gives positive numbers a leading space, as in Str(17) = " 17", which Mid
                ' from position 2 strips to "17".
                NomCouleurVersNumero = Mid(Str(i), 2)
                Exit Function
            End If
        Next i
    End Function

    ''' <summary>
    ''' Reverse lookup by exact text. The number must equal the index's digits exactly, so "17"
    ''' gives "DodgerBlue", while "017", " 17" or "0" match nothing and fall through to the default
    ''' below.
    ''' </summary>
    Private Function NumeroVersNomCouleur(ByVal Numero As String) As String
        Dim Ch As String
        Dim i As Long

        Dim Tableau(138) As String
        Tableau(0) = "LightGray"
        Tableau(1) = "Red"
        Tableau(2) = "Blue"
        Tableau(3) = "Lime"
        Tableau(4) = "Yellow"
        Tableau(5) = "LightPink"
        Tableau(6) = "LightSkyBlue"
        Tableau(7) = "GreenYellow"
        Tableau(8) = "LightCyan"
        Tableau(9) = "Brown"
        Tableau(10) = "DarkBlue"
        Tableau(11) = "DarkGreen"
        Tableau(12) = "WhiteSmoke"
        Tableau(13) = "SandyBrown"
        Tableau(14) = "MediumTurquoise"
        Tableau(15) = "LightGreen"
        Tableau(16) = "MistyRose"
        Tableau(17) = "DodgerBlue"
        Tableau(18) = "Peru"
        Tableau(19) = "Orchid"
        Tableau(20) = "Moccasin"
        Tableau(21) = "MediumSlateBlue"
        Tableau(22) = "Gold"
        Tableau(23) = "SlateGray"
        Tableau(24) = "OliveDrab"
        Tableau(25) = "DarkCyan"
        Tableau(26) = "Fuchsia"
        Tableau(27) = "DarkOrchid"
        Tableau(28) = "Tomato"
        Tableau(29) = "DarkSlateBlue"
        Tableau(30) = "HotPink"
        Tableau(31) = "DarkSlateGray"
        Tableau(32) = "DimGray"
        Tableau(33) = "LightSlateGray"
        Tableau(34) = "Gray"
        Tableau(35) = "DarkGray"
        Tableau(36) = "Silver"
        Tableau(37) = "Gainsboro"
        Tableau(38) = "GhostWhite"
        Tableau(39) = "Black"
        Tableau(40) = "MidnightBlue"
        Tableau(41) = "Navy"
        Tableau(42) = "MediumBlue"
        Tableau(43) = "RoyalBlue"
        Tableau(44) = "CornflowerBlue"
        Tableau(45) = "DeepSkyBlue"
        Tableau(46) = "SteelBlue"
        Tableau(47) = "LightSteelBlue"
        Tableau(48) = "SkyBlue"
        Tableau(49) = "LightSkyBlue"
        Tableau(50) = "PowderBlue"
        Tableau(51) = "PaleTurquoise"
        Tableau(52) = "Aqua"
        Tableau(53) = "Cyan"
        Tableau(54) = "Turquoise"
        Tableau(55) = "Azure"
        Tableau(56) = "MintCream"
        Tableau(57) = "AliceBlue"
        Tableau(58) = "Teal"
        Tableau(59) = "CadetBlue"
        Tableau(60) = "DarkTurquoise"
        Tableau(61) = "MediumAquamarine"
        Tableau(62) = "AquaMarine"
        Tableau(63) = "HoneyDew"
        Tableau(64) = "LightSeaGreen"
        Tableau(65) = "Green"
        Tableau(66) = "ForestGreen"
        Tableau(67) = "SeaGreen"
        Tableau(68) = "MediumSeaGreen"
        Tableau(69) = "LimeGreen"
        Tableau(70) = "MediumSpringGreen"
        Tableau(71) = "SpringGreen"
        Tableau(72) = "LawnGreen"
        Tableau(73) = "Chartreuse"
        Tableau(74) = "PaleGreen"
        Tableau(75) = "YellowGreen"
        Tableau(76) = "DarkOliveGreen"
        Tableau(77) = "DarkSeaGreen"
        Tableau(78) = "Olive"
        Tableau(79) = "DarkKhaki"
        Tableau(80) = "Khaki"
        Tableau(81) = "PaleGoldenrod"
        Tableau(82) = "Beige"
        Tableau(83) = "Indigo"
        Tableau(84) = "SlateBlue"
        Tableau(85) = "Purple"
        Tableau(86) = "DarkMagenta"
        Tableau(87) = "DarkViolet"
        Tableau(88) = "BlueViolet"
        Tableau(89) = "MediumPurple"
        Tableau(90) = "Plum"
        Tableau(91) = "Lavender"
        Tableau(92) = "MediumOrchid"
        Tableau(93) = "Violet"
        Tableau(94) = "Magenta"
        Tableau(95) = "MediumVioletRed"
        Tableau(96) = "PaleVioletRed"
        Tableau(97) = "DeepPink"
        Tableau(98) = "Pink"
        Tableau(99) = "Thistle"
        Tableau(100) = "LavenderBlush"
        Tableau(101) = "SeaShell"
        Tableau(102) = "DarkRed"
        Tableau(103) = "FireBrick"
        Tableau(104) = "SaddleBrown"
        Tableau(105) = "Sienna"
        Tableau(106) = "IndianRed"
        Tableau(107) = "Chocolate"
        Tableau(108) = "DarkGoldenrod"
        Tableau(109) = "Goldenrod"
        Tableau(110) = "Wheat"
        Tableau(111) = "BurlyWood"
        Tableau(112) = "Tan"
        Tableau(113) = "RosyBrown"
        Tableau(114) = "Coral"
        Tableau(115) = "DarkOrange"
        Tableau(116) = "Orange"
        Tableau(117) = "Crimson"
        Tableau(118) = "OrangeRed"
        Tableau(119) = "LightCoral"
        Tableau(120) = "DarkSalmon"
        Tableau(121) = "Salmon"
        Tableau(122) = "LightSalmon"
        Tableau(123) = "PeachPuff"
        Tableau(124) = "NavajoWhite"
        Tableau(125) = "Bisque"
        Tableau(126) = "BlanchedAlmond"
        Tableau(127) = "PapayaWhip"
        Tableau(128) = "AntiqueWhite"
        Tableau(129) = "Linen"
        Tableau(130) = "OldLace"
        Tableau(131) = "LemonChiffon"
        Tableau(132) = "Cornsilk"
        Tableau(133) = "LightYellow"
        Tableau(134) = "Ivory"
        Tableau(135) = "FloralWhite"
        Tableau(136) = "Snow"
        Tableau(137) = "LightGoldenrodYellow"
        Tableau(138) = "White"


        ' Entries 6 and 49 share a name, so "49" yields "LightSkyBlue" here, but converting that
        ' name back gives "6".
        For i = 1 To 138
            If Numero = Mid(Str(i), 2) Then
                NumeroVersNomCouleur = Tableau(CInt(i))
                Exit Function
            End If
        Next i
        ' Unmatched input falls back to entry 138, "White". This covers "0", so index 0's
        ' "LightGray" is never returned, and it also covers a Nothing from NomCouleurVersNumero,
        ' which compares equal to no digit string.
        NumeroVersNomCouleur = Tableau(138)
    End Function

End Module
