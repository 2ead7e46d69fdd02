' Runs the Visual Basic side of several macro commands: it loads discrete colours from an Excel
' sheet, sets checkboxes, radio buttons and the class count on Fform1, and turns colour numbers
' into colour names. Macro text is read from and written to the "Rennodex alias" folder under My
' Documents, and leftover files in that folder are deleted. The discrete-colour loader fills
' TabloCouleursDiscretes from record 1 upward and sets YaNouvelleGammeCouleursDiscretes and
' nbNouvellesCouleursDiscretes. If anything fails, it clears FichierCouleursDiscretes,
' NomFeuilleCouleursModal and the selection flags together, so no half-selected sheet is left
' behind.
Partial Module MACRO_EXECUTER
    ''' <summary>
    ''' Reads the sheet row by row. The first column gives each record's identifier, and columns
    ''' with red, green or blue headers give its colour. Reading stops at the first row whose
    ''' identifier is empty. Any exception inside the outer Try, such as a bad number or an
    ''' unreadable sheet, shows a message and discards the selection.
    ''' </summary>
    Private Sub OuvrirFichierCouleursDiscretesMacro()
        Dim TableauCouleursModal(0) As String
        Dim ADOcommand As OleDb.OleDbDataAdapter
        Dim ADOcn As OleDb.OleDbConnection = Nothing
        Dim ADOds As New DataSet
        Dim Chaine1 As String, NumRecord As Long
        Try
            ' HDR=Yes makes the first sheet row supply the column names read below, and IMEX=1
            ' makes the provider return mixed-type columns as text.
            ADOcn = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FichierCouleursDiscretes & ";Extended Properties=""" & FICHIER_LIRE_EXCEL.VersionExcel(FichierCouleursDiscretes) & ";HDR=Yes;IMEX=1""")
            Try
                ADOcn.Open()
            Catch ex As Exception
                FICHIER_UTILITAIRES.ErreurOuvertureFichierFinRennodex(ex.Message, FichierCouleursDiscretes)

            End Try
            ' The trailing "$" is how OLE DB addresses a whole worksheet by name.
            ADOcommand = New OleDb.OleDbDataAdapter("Select * from [" & NomFeuilleCouleursModal & "$]", ADOcn)
            ADOcommand.Fill(ADOds)
            ' Fill has already copied every row into ADOds, so the workbook connection is closed
            ' before the rows are processed.
            ADOcn.Close()
            Dim MyTable = ADOds.Tables(0)
            Dim I% = 0
            Dim NumCol As Long, Valeur As String
            ' Slot 0 stays unused so that header names sit at 1..n, matching the 1-based NumCol
            ' counter used for each row.
            ReDim TableauCouleursModal(I)

            'recherche des noms des colonnes
            For Each Column As DataColumn In MyTable.Columns
                I = I + 1
                ReDim Preserve TableauCouleursModal(I)
                Valeur = Column.ColumnName
                ' Cleans the header before matching, so a header such as " Rouge& " becomes
                ' "Rouge" and matches the red case below.
                Valeur = Replace(Valeur, "&", "")
                Valeur = Replace(Valeur, "#", "_")
                Valeur = Trim(Valeur)
                TableauCouleursModal(I) = Valeur
            Next
            ' Sized to the column count, so OneRow(NumCol) lines up with
            ' TableauCouleursModal(NumCol).
            Dim OneRow(I) As String
            Dim ValR, ValG, ValB, NumCompo As Integer
            nbNouvellesCouleursDiscretes = 0
            NumRecord = 0
            For Each Row As DataRow In MyTable.Rows
                ValR = 0
                ValG = 0
                ValB = 0
                NumCompo = 0
                ' The counter is incremented before use, so the first data row is stored in
                ' TabloCouleursDiscretes(1), not 0.
                NumRecord = NumRecord + 1
                NumCol = 0
                'initialisation des données à zero
                For Each Column As DataColumn In MyTable.Columns
                    NumCol = NumCol + 1
                    Try
                        ' A cell that cannot be converted to String, such as an empty cell read as
                        ' DBNull, is stored as an empty string.
                        OneRow(NumCol) = Row(Column)
                    Catch ex As Exception
                        OneRow(NumCol) = ""
                    End Try
                    'on passe à la colonne suivante si aucun transcodage
                    If NumCol = 1 Then
                        ' An empty identifier ends the whole load, not just this row, so rows
                        ' after a blank first cell are ignored.
                        If OneRow(NumCol) = "" Then GoTo FinLecture
                        TabloCouleursDiscretes(NumRecord).IdenCouleurDiscrete = OneRow(NumCol)
                        Continue For
                    End If
                    ' Matching ignores case, and both "G" and "V" mean green.
                    Select Case UCase(TableauCouleursModal(NumCol))
                        Case "ROUGE", "RED", "R"
                            NumCompo = NumCompo + 1
                            ' The text is converted to Integer implicitly, so an empty or
                            ' non-numeric component throws and is handled by the outer Catch.
                            ValR = OneRow(NumCol)
                        Case "VERT", "GREEN", "G", "V"
                            ValG = OneRow(NumCol)
                            NumCompo = NumCompo + 1
                        Case "BLEU", "BLUE", "B"
                            ValB = OneRow(NumCol)
                            NumCompo = NumCompo + 1
                    End Select
                    ' NumCompo counts component columns read so far. When it reaches 3, the colour
                    ' is built and the rest of the row is skipped. A row with fewer than three
                    ' component columns stores no colour and is not counted. Example: R=255,
                    ' G=128, B=0 gives an orange stored for that record. A value outside 0..255
                    ' makes FromArgb throw.
                    If NumCompo = 3 Then
                        TabloCouleursDiscretes(NumRecord).RGBCouleurDiscrete = Color.FromArgb(ValR, ValG, ValB)
                        YaNouvelleGammeCouleursDiscretes = True
                        nbNouvellesCouleursDiscretes = nbNouvellesCouleursDiscretes + 1
                        Exit For
                    End If
                Next
            Next
' Reached both at the first blank identifier and after the last row.
FinLecture:
            ADOds.Dispose()
            Return

        Catch ex As Exception
            Chaine1 = RechercheResource("T0185") & vbCrLf & vbCrLf
            Chaine1 = Chaine1 & RechercheResource("T0534") & vbCrLf
            Chaine1 = Chaine1 & ex.Message & vbCrLf & vbCrLf
            Chaine1 = Chaine1 & RechercheResource("T0186")
            MsgBox(Chaine1, MsgBoxStyle.Information, "Rennodex")
            ' The connection may never have been created if the failure came before it, hence the
            ' Nothing check.
            If ADOcn IsNot Nothing Then ADOcn.Close()

            ' Clicks RadioButton68 and then clears every discrete-colour setting, so a failed load
            ' leaves no file, sheet or new colour range marked as chosen.
            Fform1.RadioButton68.PerformClick()
            FichierCouleursDiscretes = ""
            NomFeuilleCouleursModal = ""
            SelectionFeuilleCouleursDiscretes = False
            YaNouvelleGammeCouleursDiscretes = False
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Checks every list item whose trimmed, upper-cased text equals Param, so all duplicates are
    ''' checked. It never unchecks anything, and if nothing matches, nothing changes.
    ''' </summary>
    Private Sub ClicFiltreModalitesDiscretesMacro(Param As String)
        For I& = 0 To Fform1.CheckedListBox3.Items.Count - 1
            If Trim(UCase(Param)) = Trim(UCase(Fform1.CheckedListBox3.Items.Item(I&).ToString)) Then
                Fform1.CheckedListBox3.SetItemChecked(I&, True)
            End If
        Next
        ' Lets the form handle the pending check events before the macro goes on to its next
        ' command.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Saves TexteMacro as NomFichierMacro.txt in UTF-16, after rewriting the line that holds the
    ''' T0641 resource text. It does nothing when TexteMacro is empty.
    ''' </summary>
    Public Sub AffichageMultipleEnregistrerCMD(NomFichierMacro As String)
        If Len(TexteMacro) = 0 Then Exit Sub 'pas de carte
        FichierMacro = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Rennodex alias\" & NomFichierMacro & ".txt"
        Try
            ' Errors from the delete are ignored; the writer below opens with append False and
            ' overwrites the file in any case.
            IO.File.Delete(FichierMacro)
        Catch

        End Try
        FileStreamCMD = New IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        Dim Chaine1 As String, Chaine2 As String
        Dim Position As Integer, pos As Integer
        ' Chaine1 is the text before the marker. Example: with the marker at position 10, Chaine1
        ' is characters 1 to 9.
        Position = InStr(1, TexteMacro, RechercheResource("T0641"), CompareMethod.Binary)
        If Position > 0 Then
            Chaine1 = Mid(TexteMacro, 1, Position - 1)
        Else
            Chaine1 = ""
        End If
        ' Searches for the first CRLF from the marker, or from the start if there is no marker.
        ' Chaine2 starts at the line-feed character of that CRLF.
        pos = InStr(Math.Max(Position, 1), TexteMacro, vbCrLf)
        If pos > 0 Then
            Chaine2 = Mid(TexteMacro, pos + 1)
        Else
            Chaine2 = ""
        End If
        Dim Chain3 As String
        Chain3 = RechercheResource("T0641") & "0" & RechercheResource("T0678")
        ' The rebuilt marker line is used only when Chaine1 is non-empty, that is, when the marker
        ' was found after position 1.
        If Len(Chaine1) > 0 Then
            TexteMacro = Chaine1 & Chain3 & Chaine2
        End If
        ' Drops the last character. This is safe because the length check above guarantees at
        ' least one character.
        TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)
        ' If the separator is missing, two separator lines are added so the saved text always
        ' contains it.
        If InStr(1, TexteMacro, SeparMacro) <= 0 Then
            TexteMacro = TexteMacro & vbCrLf & SeparMacro & vbCrLf & SeparMacro
        End If
        FileStreamCMD.Write(TexteMacro)
        FileStreamCMD.Close()
    End Sub
    Public Sub SupprimerMacrosDossierAlias()
        SupprimerMacro19DossierAlias()
        SupprimerMacro20DossierAlias()
        SupprimerMacro21DossierAlias()
        SupprimerMacro22DossierAlias()
    End Sub
    ''' <summary>
    ''' Copies the lines between the begin and end markers for frame NumCadre into
    ''' FichierSortieMacro in the alias folder, preceded by TexteEnteMacro. The source file is read
    ''' with the system's default code page and the output is written in UTF-16.
    ''' </summary>
    Private Sub CreerTexteMacroMultiple(NumCadre As String, FichierMacro As String, FichierSortieMacro As String)
        'recherche du cadre
        Dim ChaineIden$, ChaineTemp$, ChaineMacro$
        Dim FileStreamSortiMacro As Object = Nothing
        Dim DossierAlias$ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        FileStreamMacro = New IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
        ChaineMacro = ""
        While FileStreamMacro.EndOfStream = False
            ChaineIden = FileStreamMacro.ReadLine()
            Select Case ChaineIden
                ' Markers must match a whole line exactly in one of seven languages. With NumCadre
                ' "1", "*****DebutCadre1" matches but "*****DebutCadre12" does not.
                Case "*****DebutCadre" & NumCadre, "*****BeginFrame" & NumCadre, "*****InicioCuadro" & NumCadre, "*****InicioQuadro" & NumCadre, "*****AnfangRahmen" & NumCadre, "*****InizioQuadro" & NumCadre, "*****ÎnceputCadru" & NumCadre
                    Do While FileStreamMacro.EndOfStream = False
                        ChaineTemp = FileStreamMacro.ReadLine()
                        ' Exit While leaves the outer While loop, so reading stops at the first
                        ' matching end marker. If no end marker appears, every remaining line is
                        ' copied.
                        If ChaineTemp = "*****FinCadre" & NumCadre Or ChaineTemp = "*****EndFrame" & NumCadre Or ChaineTemp = "*****FinCuadro" & NumCadre Or
                            ChaineTemp = "*****FimQuadro" & NumCadre Or ChaineTemp = "*****EndeRahmen" & NumCadre Or ChaineTemp = "*****FineQuadro" & NumCadre Or ChaineTemp = "*****SfârșitCadru" & NumCadre Then Exit While
                        ChaineMacro = ChaineMacro & ChaineTemp & vbCrLf
                    Loop
            End Select
        End While
        FileStreamMacro.Dispose()
        ' No file is written when no block was found or the block was empty.
        If ChaineMacro = "" Then Exit Sub
        ChaineMacro = TexteEnteMacro & vbCrLf & ChaineMacro
        ' This reassigns only the local parameter, which now holds the output path.
        FichierMacro = DossierAlias & "\Rennodex alias\" & FichierSortieMacro
        FileStreamSortiMacro = New IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        FileStreamSortiMacro.write(ChaineMacro)
        FileStreamSortiMacro.Close()
    End Sub
    ''' <summary>
    ''' Sets the class count from Param, mirrors it into NumericUpDown2 and, under any of three
    ''' radio buttons, sets NclassesFroides to half of it. A value outside the control's
    ''' Minimum..Maximum makes the Value setter throw.
    ''' </summary>
    Private Sub ActiverNombreClassesMacro(Param As String)
        Fform1.NumericUpDown1.Value = Val(Param)
        Nclas = CInt(Fform1.NumericUpDown1.Value)
        Fform1.NumericUpDown2.Value = Fform1.NumericUpDown1.Value
        'si discret A
        If Fform1.RadioButton27.Checked = True Then NclassesFroides = Nclas / 2
        If Fform1.RadioButton30.Checked = True Then NclassesFroides = Nclas / 2
        If Fform1.RadioButton64.Checked = True Then NclassesFroides = Nclas / 2
        '-----------------------------------------------

        'Si uniquement pour les modalités validées
        If TypeDiscret = 6 Then
            Fform1.GroupBox7.Show()
            Exit Sub
        End If

        'autres cas
        DistribuerCartes("Ecran", 2)
    End Sub
    ''' <summary>
    ''' Maps "1" to "7" onto RadioButton87 to RadioButton93. Any other value selects RadioButton89,
    ''' the same as "3".
    ''' </summary>
    Private Sub ClicBoutonRadioCouleursDiscontinuitesMacro(CMD As String)
        Select Case CMD
            Case "1"
                Fform1.RadioButton87.Checked = True
            Case "2"
                Fform1.RadioButton88.Checked = True
            Case "3"
                Fform1.RadioButton89.Checked = True
            Case "4"
                Fform1.RadioButton90.Checked = True
            Case "5"
                Fform1.RadioButton91.Checked = True
            Case "6"
                Fform1.RadioButton92.Checked = True
            Case "7"
                Fform1.RadioButton93.Checked = True
            Case Else
                Fform1.RadioButton89.Checked = True
        End Select
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns the colour name stored at index Numero, from 0 to 138. Anything that does not match
    ''' exactly returns the entry at 138.
    ''' </summary>
    Private Function NumeroCouleurVersNomCouleurMacro(Numero As String) As String
        Dim LesNomsCouleur(138) As String
        LesNomsCouleur(0) = "LightGray"
        LesNomsCouleur(1) = "Red"
        LesNomsCouleur(2) = "Blue"
        LesNomsCouleur(3) = "Lime"
        LesNomsCouleur(4) = "Yellow"
        LesNomsCouleur(5) = "LightPink"
        LesNomsCouleur(6) = "LightSkyBlue"
        LesNomsCouleur(7) = "GreenYellow"
        LesNomsCouleur(8) = "LightCyan"
        LesNomsCouleur(9) = "Brown"
        LesNomsCouleur(10) = "DarkBlue"
        LesNomsCouleur(11) = "DarkGreen"
        LesNomsCouleur(12) = "WhiteSmoke"
        LesNomsCouleur(13) = "SandyBrown"
        LesNomsCouleur(14) = "MediumTurquoise"
        LesNomsCouleur(15) = "LightGreen"
        LesNomsCouleur(16) = "MistyRose"
        LesNomsCouleur(17) = "DodgerBlue"
        LesNomsCouleur(18) = "Peru"
        LesNomsCouleur(19) = "Orchid"
        LesNomsCouleur(20) = "Moccasin"
        LesNomsCouleur(21) = "MediumSlateBlue"
        LesNomsCouleur(22) = "Gold"
        LesNomsCouleur(23) = "SlateGray"
        LesNomsCouleur(24) = "OliveDrab"
        LesNomsCouleur(25) = "DarkCyan"
        LesNomsCouleur(26) = "Fuchsia"
        LesNomsCouleur(27) = "DarkOrchid"
        LesNomsCouleur(28) = "Tomato"
        LesNomsCouleur(29) = "DarkSlateBlue"
        LesNomsCouleur(30) = "HotPink"
        LesNomsCouleur(31) = "DarkSlateGray"
        LesNomsCouleur(32) = "DimGray"
        LesNomsCouleur(33) = "LightSlateGray"
        LesNomsCouleur(34) = "Gray"
        LesNomsCouleur(35) = "DarkGray"
        LesNomsCouleur(36) = "Silver"
        LesNomsCouleur(37) = "Gainsboro"
        LesNomsCouleur(38) = "GhostWhite"
        LesNomsCouleur(39) = "Black"
        LesNomsCouleur(40) = "MidnightBlue"
        LesNomsCouleur(41) = "Navy"
        LesNomsCouleur(42) = "MediumBlue"
        LesNomsCouleur(43) = "RoyalBlue"
        LesNomsCouleur(44) = "CornflowerBlue"
        LesNomsCouleur(45) = "DeepSkyBlue"
        LesNomsCouleur(46) = "SteelBlue"
        LesNomsCouleur(47) = "LightSteelBlue"
        LesNomsCouleur(48) = "SkyBlue"
        LesNomsCouleur(49) = "LightSkyBlue"
        LesNomsCouleur(50) = "PowderBlue"
        LesNomsCouleur(51) = "PaleTurquoise"
        LesNomsCouleur(52) = "Aqua"
        LesNomsCouleur(53) = "Cyan"
        LesNomsCouleur(54) = "Turquoise"
        LesNomsCouleur(55) = "Azure"
        LesNomsCouleur(56) = "MintCream"
        LesNomsCouleur(57) = "AliceBlue"
        LesNomsCouleur(58) = "Teal"
        LesNomsCouleur(59) = "CadetBlue"
        LesNomsCouleur(60) = "DarkTurquoise"
        LesNomsCouleur(61) = "MediumAquamarine"
        LesNomsCouleur(62) = "Aquamarine"
        LesNomsCouleur(63) = "HoneyDew"
        LesNomsCouleur(64) = "LightSeaGreen"
        LesNomsCouleur(65) = "Green"
        LesNomsCouleur(66) = "ForestGreen"
        LesNomsCouleur(67) = "SeaGreen"
        LesNomsCouleur(68) = "MediumSeaGreen"
        LesNomsCouleur(69) = "LimeGreen"
        LesNomsCouleur(70) = "MediumSpringGreen"
        LesNomsCouleur(71) = "SpringGreen"
        LesNomsCouleur(72) = "LawnGreen"
        LesNomsCouleur(73) = "Chartreuse"
        LesNomsCouleur(74) = "PaleGreen"
        LesNomsCouleur(75) = "YellowGreen"
        LesNomsCouleur(76) = "DarkOliveGreen"
        LesNomsCouleur(77) = "DarkSeaGreen"
        LesNomsCouleur(78) = "Olive"
        LesNomsCouleur(79) = "DarkKhaki"
        LesNomsCouleur(80) = "Khaki"
        LesNomsCouleur(81) = "PaleGoldenrod"
        LesNomsCouleur(82) = "Beige"
        LesNomsCouleur(83) = "Indigo"
        LesNomsCouleur(84) = "SlateBlue"
        LesNomsCouleur(85) = "Purple"
        LesNomsCouleur(86) = "DarkMagenta"
        LesNomsCouleur(87) = "DarkViolet"
        LesNomsCouleur(88) = "BlueViolet"
        LesNomsCouleur(89) = "MediumPurple"
        LesNomsCouleur(90) = "Plum"
        LesNomsCouleur(91) = "Lavender"
        LesNomsCouleur(92) = "MediumOrchid"
        LesNomsCouleur(93) = "Violet"
        LesNomsCouleur(94) = "Magenta"
        LesNomsCouleur(95) = "MediumVioletRed"
        LesNomsCouleur(96) = "PaleVioletRed"
        LesNomsCouleur(97) = "DeepPink"
        LesNomsCouleur(98) = "Pink"
        LesNomsCouleur(99) = "Thistle"
        LesNomsCouleur(100) = "LavenderBlush"
        LesNomsCouleur(101) = "SeaShell"
        LesNomsCouleur(102) = "DarkRed"
        LesNomsCouleur(103) = "FireBrick"
        LesNomsCouleur(104) = "SaddleBrown"
        LesNomsCouleur(105) = "Sienna"
        LesNomsCouleur(106) = "IndianRed"
        LesNomsCouleur(107) = "Chocolate"
        LesNomsCouleur(108) = "DarkGoldenrod"
        LesNomsCouleur(109) = "Goldenrod"
        LesNomsCouleur(110) = "Wheat"
        LesNomsCouleur(111) = "BurlyWood"
        LesNomsCouleur(112) = "Tan"
        LesNomsCouleur(113) = "RosyBrown"
        LesNomsCouleur(114) = "Coral"
        LesNomsCouleur(115) = "DarkOrange"
        LesNomsCouleur(116) = "Orange"
        LesNomsCouleur(117) = "Crimson"
        LesNomsCouleur(118) = "OrangeRed"
        LesNomsCouleur(119) = "LightCoral"
        LesNomsCouleur(120) = "DarkSalmon"
        LesNomsCouleur(121) = "Salmon"
        LesNomsCouleur(122) = "LightSalmon"
        LesNomsCouleur(123) = "PeachPuff"
        LesNomsCouleur(124) = "NavajoWhite"
        LesNomsCouleur(125) = "Bisque"
        LesNomsCouleur(126) = "BlanchedAlmond"
        LesNomsCouleur(127) = "PapayaWhip"
        LesNomsCouleur(128) = "AntiqueWhite"
        LesNomsCouleur(129) = "Linen"
        LesNomsCouleur(130) = "OldLace"
        LesNomsCouleur(131) = "LemonChiffon"
        LesNomsCouleur(132) = "Cornsilk"
        LesNomsCouleur(133) = "LightYellow"
        LesNomsCouleur(134) = "Ivory"
        LesNomsCouleur(135) = "FloralWhite"
        LesNomsCouleur(136) = "Snow"
        LesNomsCouleur(137) = "LightGoldenrodYellow"
        LesNomsCouleur(138) = "White"
        Dim I As Long
        For I = 0 To UBound(LesNomsCouleur)
            ' Str puts a leading space before a non-negative number, and Mid from position 2
            ' strips it, so "5" matches index 5 while "05" or " 5" match nothing.
            If Numero = Mid(Str(I), 2) Then
                NumeroCouleurVersNomCouleurMacro = LesNomsCouleur(I)
                Exit Function
            End If
        Next
        'si erreur
        NumeroCouleurVersNomCouleurMacro = LesNomsCouleur(138)
    End Function
    ''' <summary>
    ''' Deletes Macro19.txt, CarteMetafile1.emf and three files it shares with
    ''' SupprimerMacro20DossierAlias. Deleting a shared file twice does no harm, because File.Delete
    ''' does nothing when the file is already gone.
    ''' </summary>
    Public Sub SupprimerMacro19DossierAlias()
        Dim DossierAlias$ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Try
            ' Each delete has its own Try so that one failure does not stop the rest. Windows
            ' paths ignore case, so this is the folder written to as "Rennodex alias".
            IO.File.Delete(DossierAlias & "\Rennodex alias\Macro19.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\CarteMetafile1.emf")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\MacroGo.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\MacroCopy.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\Temp.svg")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as SupprimerMacro19DossierAlias, but its own files are Macro20.txt and
    ''' CarteMetafile2.emf.
    ''' </summary>
    Public Sub SupprimerMacro20DossierAlias()
        Dim DossierAlias$ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\Macro20.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\CarteMetafile2.emf")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\MacroGo.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\MacroCopy.txt")
        Catch
        End Try
        Try
            IO.File.Delete(DossierAlias & "\Rennodex alias\Temp.svg")
        Catch
        End Try
    End Sub
End Module
