' Builds the text of a Rennodex macro in the shared string TexteMacro and saves it to a UTF-16
' text file. Each public EcrireCMD_ builder first calls EcrireEnTetesMacro, which resets
' TexteMacro and writes the background-map and statistics-file lines. It then adds a
' representation line, a colour section and a circle-size section read from Fform1 list boxes.
' Next it adds a block chosen by the colour variable's statistic type and finishes with the circle
' or cloud block. EnregistrerCMD writes whatever TexteMacro holds at that moment, to a given path
' or to one picked in a save dialog. The two colour functions convert between names and numbers
' over one fixed 139-entry table.
Imports System.IO

Partial Module CommandesCartes


    ''' <summary>
    ''' Writes TexteMacro to disk. A non-empty NomEnregistrementMacro is used as the target path as
    ''' it stands and skips the dialog. An empty one opens a save dialog on the desktop that
    ''' proposes 'Macro' with a .txt filter. The chosen path is kept in the shared FichierMacro, so
    ''' it stays set after the call.
    ''' </summary>
    Public Sub EnregistrerCMD(NomEnregistrementMacro As String)

        Dim Titre As String = ""
        Dim NomFichier As String = ""
        Dim Consigne As String = ""
        Dim DefaultFilename As String
        If NomEnregistrementMacro = "" Then
            DefaultFilename = "Macro"
        Else
            ' fichier macro imposé 
            FichierMacro = NomEnregistrementMacro
            ' GoTo jumps past the dialog and its local setup, so Titre, NomFichier and Consigne
            ' stay empty on this path.
            GoTo SuiteCMD
        End If

        ' A dialog Filter needs the 'description|pattern' form, so the resource text is followed
        ' by ' (*.txt)|*.txt'.
        Titre = RechercheResource("R551") & " (*.txt)|*.txt"
        NomFichier = RechercheResource("R553")
        Consigne = RechercheResource("R006") & vbCrLf & RechercheResource("R374")

        Dim EnregistrerSous As New SaveFileDialog

        EnregistrerSous.InitialDirectory = (Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        EnregistrerSous.FileName = DefaultFilename
        EnregistrerSous.Filter = Titre
        EnregistrerSous.Title = NomFichier
        ' Cancelling or closing the dialog shows the R006/R374 message and returns before any file
        ' is opened, so FichierMacro is left unchanged and nothing is written.
        If EnregistrerSous.ShowDialog() = DialogResult.OK Then
            FichierMacro = EnregistrerSous.FileName
        Else
            MsgBox(Consigne, MsgBoxStyle.Critical)
            Exit Sub
        End If
SuiteCMD:
        ' Append is False, so an existing file at FichierMacro is overwritten; Encoding.Unicode
        ' writes UTF-16 little-endian with a byte-order mark.
        FileStreamCMD = New StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        ' Mid is 1-based, so taking Len-1 characters from position 1 drops the last character: a
        ' three-character text 'ABx' becomes 'AB'. TexteMacro itself is reassigned, so the
        ' shortened text is what remains in the shared variable after saving.
        TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)
        FileStreamCMD.Write(TexteMacro)
        ' Close flushes and releases the file, while the writer object stays referenced in the
        ' shared FileStreamCMD.
        FileStreamCMD.Close()

    End Sub

    ''' <summary>
    ''' Starts a new macro. It clears TexteMacro, then writes the title, a blank line, the R654
    ''' line, the background-map line and the statistics-file line, and ends with a blank line.
    ''' Every builder calls it first, so any text built earlier is discarded.
    ''' </summary>
    Private Sub EcrireEnTetesMacro()
        ' en-têtes et le fond cartographique
        TexteMacro = ""
        Dim Titre As String = "MacroRennodex" & RechercheResource("R653")
        TexteMacro = CMDversTexteMacro(Titre)

        TexteMacro = CMDversTexteMacro("")
        TexteMacro = CMDversTexteMacro(RechercheResource("R654"))
        Dim ExtensionFondCarto As String = ""
        Dim LongueurNomFichierFondCarto As Long = Len(FichierFondCMD)
        ' Mid is 1-based, so starting at Len-3 with length 4 takes the last four characters:
        ' 'zone.shp' (8 characters) gives Mid from 5, which is '.shp', upper-cased to '.SHP'.
        ' Names of three characters or fewer keep an empty extension and go to the Else branch.
        If LongueurNomFichierFondCarto > 3 Then
            ExtensionFondCarto = UCase(Mid(FichierFondCMD, LongueurNomFichierFondCarto - 3, 4))
        End If
        Dim RepFichierFond As String
        Dim FichierFondProjete As String
        ' Only an upper-cased '.SHP' ending takes this branch; any other background, including a
        ' name with no extension, is written as given in the Else branch.
        If ExtensionFondCarto = ".SHP" Then
            RepFichierFond = IO.Path.GetDirectoryName(FichierFondCMD)
            ' Stays empty if the folder path holds no backslash, and the R601 line then carries
            ' nothing between its two resource parts.
            FichierFondProjete = ""
            ' Walks back to the last backslash of the folder path so the folder's own name can be
            ' reused. For example "C:\Cartes\Region\fond.shp" gives
            ' "C:\Cartes\Region\Region_Rennodex.AI".
            For IB As Long = Len(RepFichierFond) To 1 Step -1
                If Mid(RepFichierFond, IB, 1) = "\" Then
                    ' When the folder path ends with its backslash, as a drive root such as 'C:\'
                    ' does, nothing follows it, so FichierFondProjete stays empty and the file
                    ' name part is just '_Rennodex.AI'.
                    If IB + 1 <= Len(RepFichierFond) Then
                        FichierFondProjete = Mid(RepFichierFond, IB + 1)
                    End If
                    FichierFondProjete = RepFichierFond & "\" & FichierFondProjete & "_Rennodex.AI"
                    ' Stopping at the first backslash met from the right keeps only the innermost
                    ' folder name.
                    Exit For
                End If
            Next
            Titre = RechercheResource("R601") & FichierFondProjete & RechercheResource("R655")
        Else
            Titre = RechercheResource("R601") & FichierFondCMD & RechercheResource("R655")
        End If
        TexteMacro = CMDversTexteMacro(Titre)
        Titre = RechercheResource("R602") & FichierStatistiqueCMD & RechercheResource("R656")

        ' The search runs over the whole upper-cased line, resource text included, and matches
        ' '.XLS' anywhere, so both 'stats.xls' and 'stats.xlsx' take the workbook form. Binary
        ' comparison is enough because both sides are already upper case.
        Dim YaLeTXT As Long = InStr(1, UCase(Titre), ".XLS", vbBinaryCompare)
        Dim YaLeXlsX As Long = InStr(1, UCase(Titre), ".XLSX", vbBinaryCompare)
        If YaLeTXT > 0 Or YaLeXlsX > 0 Then
            ' Workbook sources get '#' and the selected sheet name after the path, for example
            ' 'stats.xlsx#Feuil1', closed by R657; other sources such as text files get R658
            ' instead.
            Titre = RechercheResource("R602") & FichierStatistiqueCMD & "#" & NomFeuilleExcelSelectionnee & RechercheResource("R657")

        Else
            Titre = RechercheResource("R602") & FichierStatistiqueCMD & RechercheResource("R658")
        End If


        TexteMacro = CMDversTexteMacro(Titre)
        ' The trailing blank line separates the header block from the representation section that
        ' each builder writes next.
        TexteMacro = CMDversTexteMacro("")
    End Sub
    ''' <summary>
    ''' Builds the coloured-circles macro. After the header it writes a representation line that
    ''' depends on YaGrillePoints, then the colour and circle-size sections. It then adds the
    ''' choropleth part that matches the colour variable's statistic type and ends with the circle
    ''' part. Nothing is saved here.
    ''' </summary>
    Public Sub EcrireCMD_CERCLES_COLORES()

        Try

            EcrireEnTetesMacro()
            ' With a point grid the macro also carries the mesh size; without one it writes the
            ' user-defined representation line R607/R729.
            If YaGrillePoints Then
                ' depuis V5.02 ajout de la grille sur la carte
                TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
                ' depuis V5.02 ajout de la grille sur la carte, il faut la creer sur la carte
                Dim TailleMaille As Decimal = Fform1.NumericUpDown23.Value
                ' The mesh size comes from NumericUpDown23 as a Decimal, and ToString uses the
                ' current culture, so 2.5 may be written as '2,5' under a French culture.
                TexteMacro = CMDversTexteMacro(RechercheResource("R874") & TailleMaille.ToString & RechercheResource("R875"))
                TexteMacro = CMDversTexteMacro(RechercheResource("R876") & RechercheResource("R877"))
                TexteMacro = CMDversTexteMacro("")

            Else
                ' Definit par l'utilisateur
                TexteMacro = CMDversTexteMacro(RechercheResource("R659"))

                TexteMacro = CMDversTexteMacro(RechercheResource("R607") & RechercheResource("R729"))

                TexteMacro = CMDversTexteMacro("")

            End If
            ' ******************************** Couleurs ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            ' SelectedItem is Nothing when ListBox1 has no selection, and calling ToString on it
            ' raises a NullReferenceException, which the Catch below turns into a message box.
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))
            ' Both list routines receive the current TexteMacro and the 'couleurs' tag: the first
            ' runs after the R663 line and the second after the R664 line.
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            ' ******************************** Taille des cercles ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            ' Same two-list pattern as the colour section, tagged 'cercles' and headed by the
            ' variable chosen in ListBox4.
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")


            ' TypeStat is indexed by the colour variable, so the choropleth block follows that
            ' variable's type. 'TypeRapport' and 'TypeNominal' each add their own block, and any
            ' other value adds none before the circles are written.
            Dim LaStat As String = TypeStat(NumVarSelectCouleur)
            Select Case LaStat
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            ' The circle block always comes last, after any choropleth block.
            EcrireCMD_CERCLES()

        Catch ex As Exception
            ' Any failure, including a missing list selection, clears ListBox4's selection and
            ' shows the message. TexteMacro keeps whatever was built up to the error, and
            ' EnregistrerCMD writes that text if it is called afterwards.
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Same layout as the coloured-circles builder, with three differences. It always writes the
    ''' R608/R728 representation line and has no grid option. It ends with an extra blank line and
    ''' the EcrireCMD_NUAGES block instead of the circle block.
    ''' </summary>
    Public Sub EcrireCMD_NUAGES_COLORES()

        Try
            EcrireEnTetesMacro()

            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R608") & RechercheResource("R728"))

            TexteMacro = CMDversTexteMacro("")


            ' ******************************** Couleurs ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            ' ******************************** Taille des cercles ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")

            Dim LaStat As String = TypeStat(NumVarSelectCouleur)
            Select Case LaStat
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            ' This blank line separates the cloud block from what precedes it: the choropleth
            ' block, or the circle-size section when the statistic type adds no block.
            TexteMacro = CMDversTexteMacro("")
            EcrireCMD_NUAGES()

        Catch ex As Exception
            ' Errors are handled as in the coloured-circles builder: the ListBox4 selection is
            ' cleared and the message is shown.
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Matches the coloured-circles builder without a point grid, except that its representation
    ''' line uses R606/R727.
    ''' </summary>
    Public Sub EcrireCMD_CHORO_CERCLES()


        Try
            EcrireEnTetesMacro()

            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R606") & RechercheResource("R727"))
            TexteMacro = CMDversTexteMacro("")

            ' ******************************** Couleurs ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R663"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R664"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            ' ******************************** Taille des cercles ********************************************
            TexteMacro = CMDversTexteMacro(RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697"))
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")

            ' Same statistic-type dispatch as the other builders; unrecognised types skip the
            ' choropleth block.
            Dim LaStat As String = TypeStat(NumVarSelectCouleur)
            Select Case LaStat
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            EcrireCMD_CERCLES()

        Catch ex As Exception
            Fform1.ListBox4.SelectedItems.Clear()
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Maps a colour name to its index in a fixed table and returns that index as a string without
    ''' the leading space Str adds. Matching ignores case because both sides are upper-cased, and a
    ''' name that is not found returns '1'.
    ''' </summary>
    Private Function NomCouleurVersNumero(NomCouleur As String) As String

        NomCouleur = UCase(NomCouleur)

        Dim NumCouleur As String
        ' Bounds 0 to 138 give 139 entries. NumeroVersNomCouleur repeats the same table in the
        ' same order, so both must change together for the mapping to stay reversible.
        Dim LesCouleurs(138) As String
        LesCouleurs(0) = "LightGray"
        LesCouleurs(1) = "Red"
        LesCouleurs(2) = "Blue"
        LesCouleurs(3) = "Lime"
        LesCouleurs(4) = "Yellow"
        LesCouleurs(5) = "LightPink"
        LesCouleurs(6) = "LightSkyBlue"
        LesCouleurs(7) = "GreenYellow"
        LesCouleurs(8) = "LightCyan"
        LesCouleurs(9) = "Brown"
        LesCouleurs(10) = "DarkBlue"
        LesCouleurs(11) = "DarkGreen"
        LesCouleurs(12) = "WhiteSmoke"
        LesCouleurs(13) = "SandyBrown"
        LesCouleurs(14) = "MediumTurquoise"
        LesCouleurs(15) = "LightGreen"
        LesCouleurs(16) = "MistyRose"
        LesCouleurs(17) = "DodgerBlue"
        LesCouleurs(18) = "Peru"
        LesCouleurs(19) = "Orchid"
        LesCouleurs(20) = "Moccasin"
        LesCouleurs(21) = "MediumSlateBlue"
        LesCouleurs(22) = "Gold"
        LesCouleurs(23) = "SlateGray"
        LesCouleurs(24) = "OliveDrab"
        LesCouleurs(25) = "DarkCyan"
        LesCouleurs(26) = "Fuchsia"
        LesCouleurs(27) = "DarkOrchid"
        LesCouleurs(28) = "Tomato"
        LesCouleurs(29) = "DarkSlateBlue"
        LesCouleurs(30) = "HotPink"
        LesCouleurs(31) = "DarkSlateGray"
        LesCouleurs(32) = "DimGray"
        LesCouleurs(33) = "LightSlateGray"
        LesCouleurs(34) = "Gray"
        LesCouleurs(35) = "DarkGray"
        LesCouleurs(36) = "Silver"
        LesCouleurs(37) = "Gainsboro"
        LesCouleurs(38) = "GhostWhite"
        LesCouleurs(39) = "Black"
        LesCouleurs(40) = "MidnightBlue"
        LesCouleurs(41) = "Navy"
        LesCouleurs(42) = "MediumBlue"
        LesCouleurs(43) = "RoyalBlue"
        LesCouleurs(44) = "CornflowerBlue"
        LesCouleurs(45) = "DeepSkyBlue"
        LesCouleurs(46) = "SteelBlue"
        LesCouleurs(47) = "LightSteelBlue"
        LesCouleurs(48) = "SkyBlue"
        LesCouleurs(49) = "LightSkyBlue"
        LesCouleurs(50) = "PowderBlue"
        LesCouleurs(51) = "PaleTurquoise"
        LesCouleurs(52) = "Aqua"
        LesCouleurs(53) = "Cyan"
        LesCouleurs(54) = "Turquoise"
        LesCouleurs(55) = "Azure"
        LesCouleurs(56) = "MintCream"
        LesCouleurs(57) = "AliceBlue"
        LesCouleurs(58) = "Teal"
        LesCouleurs(59) = "CadetBlue"
        LesCouleurs(60) = "DarkTurquoise"
        LesCouleurs(61) = "MediumAquamarine"
        LesCouleurs(62) = "Aquamarine"
        LesCouleurs(63) = "HoneyDew"
        LesCouleurs(64) = "LightSeaGreen"
        LesCouleurs(65) = "Green"
        LesCouleurs(66) = "ForestGreen"
        LesCouleurs(67) = "SeaGreen"
        LesCouleurs(68) = "MediumSeaGreen"
        LesCouleurs(69) = "LimeGreen"
        LesCouleurs(70) = "MediumSpringGreen"
        LesCouleurs(71) = "SpringGreen"
        LesCouleurs(72) = "LawnGreen"
        LesCouleurs(73) = "Chartreuse"
        LesCouleurs(74) = "PaleGreen"
        LesCouleurs(75) = "YellowGreen"
        LesCouleurs(76) = "DarkOliveGreen"
        LesCouleurs(77) = "DarkSeaGreen"
        LesCouleurs(78) = "Olive"
        LesCouleurs(79) = "DarkKhaki"
        LesCouleurs(80) = "Khaki"
        LesCouleurs(81) = "PaleGoldenrod"
        LesCouleurs(82) = "Beige"
        LesCouleurs(83) = "Indigo"
        LesCouleurs(84) = "SlateBlue"
        LesCouleurs(85) = "Purple"
        LesCouleurs(86) = "DarkMagenta"
        LesCouleurs(87) = "DarkViolet"
        LesCouleurs(88) = "BlueViolet"
        LesCouleurs(89) = "MediumPurple"
        LesCouleurs(90) = "Plum"
        LesCouleurs(91) = "Lavender"
        LesCouleurs(92) = "MediumOrchid"
        LesCouleurs(93) = "Violet"
        LesCouleurs(94) = "Magenta"
        LesCouleurs(95) = "MediumVioletRed"
        LesCouleurs(96) = "PaleVioletRed"
        LesCouleurs(97) = "DeepPink"
        LesCouleurs(98) = "Pink"
        LesCouleurs(99) = "Thistle"
        LesCouleurs(100) = "LavenderBlush"
        LesCouleurs(101) = "SeaShell"
        LesCouleurs(102) = "DarkRed"
        LesCouleurs(103) = "FireBrick"
        LesCouleurs(104) = "SaddleBrown"
        LesCouleurs(105) = "Sienna"
        LesCouleurs(106) = "IndianRed"
        LesCouleurs(107) = "Chocolate"
        LesCouleurs(108) = "DarkGoldenrod"
        LesCouleurs(109) = "Goldenrod"
        LesCouleurs(110) = "Wheat"
        LesCouleurs(111) = "BurlyWood"
        LesCouleurs(112) = "Tan"
        LesCouleurs(113) = "RosyBrown"
        LesCouleurs(114) = "Coral"
        LesCouleurs(115) = "DarkOrange"
        LesCouleurs(116) = "Orange"
        LesCouleurs(117) = "Crimson"
        LesCouleurs(118) = "OrangeRed"
        LesCouleurs(119) = "LightCoral"
        LesCouleurs(120) = "DarkSalmon"
        LesCouleurs(121) = "Salmon"
        LesCouleurs(122) = "LightSalmon"
        LesCouleurs(123) = "PeachPuff"
        LesCouleurs(124) = "NavajoWhite"
        LesCouleurs(125) = "Bisque"
        LesCouleurs(126) = "BlanchedAlmond"
        LesCouleurs(127) = "PapayaWhip"
        LesCouleurs(128) = "AntiqueWhite"
        LesCouleurs(129) = "Linen"
        LesCouleurs(130) = "OldLace"
        LesCouleurs(131) = "LemonChiffon"
        LesCouleurs(132) = "Cornsilk"
        LesCouleurs(133) = "LightYellow"
        LesCouleurs(134) = "Ivory"
        LesCouleurs(135) = "FloralWhite"
        LesCouleurs(136) = "Snow"
        LesCouleurs(137) = "LightGoldenrodYellow"
        LesCouleurs(138) = "White"

        ' Str(1) gives ' 1', with a leading space for the sign, and Mid from position 2 strips it,
        ' so the default is '1'.
        NumCouleur = Mid(Str(1), 2)

        ' The loop starts at 1, so entry 0 is never compared: 'LightGray' is not found and returns
        ' the default '1'. The first match wins, so 'LightSkyBlue', present at 6 and 49, returns
        ' '6', and 'navy' upper-cases to 'NAVY' and returns '41'.
        For IC As Long = 1 To 138
            Dim NomCouleurTmp As String
            NomCouleurTmp = UCase(LesCouleurs(IC))
            If NomCouleur = NomCouleurTmp Then
                NumCouleur = Mid(Str(IC), 2)
                Exit For
            End If
        Next

        NomCouleurVersNumero = NumCouleur

    End Function

    ''' <summary>
    ''' Turns a number string back into a colour name using the same table. The comparison is exact
    ''' text against the unpadded numbers 1 to 138, so '41' gives 'Navy' but '041', ' 41' and '0'
    ''' find nothing.
    ''' </summary>
    Private Function NumeroVersNomCouleur(Numero As String) As String

        Dim NomCouleur As String
        Dim LesCouleurs(138) As String
        LesCouleurs(0) = "LightGray"
        LesCouleurs(1) = "Red"
        LesCouleurs(2) = "Blue"
        LesCouleurs(3) = "Lime"
        LesCouleurs(4) = "Yellow"
        LesCouleurs(5) = "LightPink"
        LesCouleurs(6) = "LightSkyBlue"
        LesCouleurs(7) = "GreenYellow"
        LesCouleurs(8) = "LightCyan"
        LesCouleurs(9) = "Brown"
        LesCouleurs(10) = "DarkBlue"
        LesCouleurs(11) = "DarkGreen"
        LesCouleurs(12) = "WhiteSmoke"
        LesCouleurs(13) = "SandyBrown"
        LesCouleurs(14) = "MediumTurquoise"
        LesCouleurs(15) = "LightGreen"
        LesCouleurs(16) = "MistyRose"
        LesCouleurs(17) = "DodgerBlue"
        LesCouleurs(18) = "Peru"
        LesCouleurs(19) = "Orchid"
        LesCouleurs(20) = "Moccasin"
        LesCouleurs(21) = "MediumSlateBlue"
        LesCouleurs(22) = "Gold"
        LesCouleurs(23) = "SlateGray"
        LesCouleurs(24) = "OliveDrab"
        LesCouleurs(25) = "DarkCyan"
        LesCouleurs(26) = "Fuchsia"
        LesCouleurs(27) = "DarkOrchid"
        LesCouleurs(28) = "Tomato"
        LesCouleurs(29) = "DarkSlateBlue"
        LesCouleurs(30) = "HotPink"
        LesCouleurs(31) = "DarkSlateGray"
        LesCouleurs(32) = "DimGray"
        LesCouleurs(33) = "LightSlateGray"
        LesCouleurs(34) = "Gray"
        LesCouleurs(35) = "DarkGray"
        LesCouleurs(36) = "Silver"
        LesCouleurs(37) = "Gainsboro"
        LesCouleurs(38) = "GhostWhite"
        LesCouleurs(39) = "Black"
        LesCouleurs(40) = "MidnightBlue"
        LesCouleurs(41) = "Navy"
        LesCouleurs(42) = "MediumBlue"
        LesCouleurs(43) = "RoyalBlue"
        LesCouleurs(44) = "CornflowerBlue"
        LesCouleurs(45) = "DeepSkyBlue"
        LesCouleurs(46) = "SteelBlue"
        LesCouleurs(47) = "LightSteelBlue"
        LesCouleurs(48) = "SkyBlue"
        LesCouleurs(49) = "LightSkyBlue"
        LesCouleurs(50) = "PowderBlue"
        LesCouleurs(51) = "PaleTurquoise"
        LesCouleurs(52) = "Aqua"
        LesCouleurs(53) = "Cyan"
        LesCouleurs(54) = "Turquoise"
        LesCouleurs(55) = "Azure"
        LesCouleurs(56) = "MintCream"
        LesCouleurs(57) = "AliceBlue"
        LesCouleurs(58) = "Teal"
        LesCouleurs(59) = "CadetBlue"
        LesCouleurs(60) = "DarkTurquoise"
        LesCouleurs(61) = "MediumAquamarine"
        LesCouleurs(62) = "Aquamarine"
        LesCouleurs(63) = "HoneyDew"
        LesCouleurs(64) = "LightSeaGreen"
        LesCouleurs(65) = "Green"
        LesCouleurs(66) = "ForestGreen"
        LesCouleurs(67) = "SeaGreen"
        LesCouleurs(68) = "MediumSeaGreen"
        LesCouleurs(69) = "LimeGreen"
        LesCouleurs(70) = "MediumSpringGreen"
        LesCouleurs(71) = "SpringGreen"
        LesCouleurs(72) = "LawnGreen"
        LesCouleurs(73) = "Chartreuse"
        LesCouleurs(74) = "PaleGreen"
        LesCouleurs(75) = "YellowGreen"
        LesCouleurs(76) = "DarkOliveGreen"
        LesCouleurs(77) = "DarkSeaGreen"
        LesCouleurs(78) = "Olive"
        LesCouleurs(79) = "DarkKhaki"
        LesCouleurs(80) = "Khaki"
        LesCouleurs(81) = "PaleGoldenrod"
        LesCouleurs(82) = "Beige"
        LesCouleurs(83) = "Indigo"
        LesCouleurs(84) = "SlateBlue"
        LesCouleurs(85) = "Purple"
        LesCouleurs(86) = "DarkMagenta"
        LesCouleurs(87) = "DarkViolet"
        LesCouleurs(88) = "BlueViolet"
        LesCouleurs(89) = "MediumPurple"
        LesCouleurs(90) = "Plum"
        LesCouleurs(91) = "Lavender"
        LesCouleurs(92) = "MediumOrchid"
        LesCouleurs(93) = "Violet"
        LesCouleurs(94) = "Magenta"
        LesCouleurs(95) = "MediumVioletRed"
        LesCouleurs(96) = "PaleVioletRed"
        LesCouleurs(97) = "DeepPink"
        LesCouleurs(98) = "Pink"
        LesCouleurs(99) = "Thistle"
        LesCouleurs(100) = "LavenderBlush"
        LesCouleurs(101) = "SeaShell"
        LesCouleurs(102) = "DarkRed"
        LesCouleurs(103) = "FireBrick"
        LesCouleurs(104) = "SaddleBrown"
        LesCouleurs(105) = "Sienna"
        LesCouleurs(106) = "IndianRed"
        LesCouleurs(107) = "Chocolate"
        LesCouleurs(108) = "DarkGoldenrod"
        LesCouleurs(109) = "Goldenrod"
        LesCouleurs(110) = "Wheat"
        LesCouleurs(111) = "BurlyWood"
        LesCouleurs(112) = "Tan"
        LesCouleurs(113) = "RosyBrown"
        LesCouleurs(114) = "Coral"
        LesCouleurs(115) = "DarkOrange"
        LesCouleurs(116) = "Orange"
        LesCouleurs(117) = "Crimson"
        LesCouleurs(118) = "OrangeRed"
        LesCouleurs(119) = "LightCoral"
        LesCouleurs(120) = "DarkSalmon"
        LesCouleurs(121) = "Salmon"
        LesCouleurs(122) = "LightSalmon"
        LesCouleurs(123) = "PeachPuff"
        LesCouleurs(124) = "NavajoWhite"
        LesCouleurs(125) = "Bisque"
        LesCouleurs(126) = "BlanchedAlmond"
        LesCouleurs(127) = "PapayaWhip"
        LesCouleurs(128) = "AntiqueWhite"
        LesCouleurs(129) = "Linen"
        LesCouleurs(130) = "OldLace"
        LesCouleurs(131) = "LemonChiffon"
        LesCouleurs(132) = "Cornsilk"
        LesCouleurs(133) = "LightYellow"
        LesCouleurs(134) = "Ivory"
        LesCouleurs(135) = "FloralWhite"
        LesCouleurs(136) = "Snow"
        LesCouleurs(137) = "LightGoldenrodYellow"
        LesCouleurs(138) = "White"

        For IC As Long = 1 To 138
            If Numero = Mid(Str(IC), 2) Then
                NomCouleur = LesCouleurs(IC)
                GoTo SuiteNomColor
            End If
        Next
        ' Any number that is not matched falls through to entry 138, 'White'; a match skips this
        ' line through GoTo.
        NomCouleur = LesCouleurs(138)
SuiteNomColor:
        ' Passing a name through NomCouleurVersNumero and then through this function gives back
        ' the table's spelling for every name in entries 1 to 138. An unknown name and 'LightGray'
        ' both come back as 'Red', through '1'.
        NumeroVersNomCouleur = NomCouleur

    End Function


End Module
