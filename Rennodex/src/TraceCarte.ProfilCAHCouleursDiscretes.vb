' Shows a dendrogram profile picture in a dialog, loads a table of discrete colours from an Excel
' workbook, tests whether a tool page is filtered, and builds the controls that let the user
' recolour quantity variables. OuvrirFichierCouleursDiscretes asks for a workbook and picks a
' sheet, waiting in a DoEvents loop until another handler sets ControleBoutonPresser. It then
' fills TabloCouleursDiscretes and nbNouvellesCouleursDiscretes and sets
' YaNouvelleGammeCouleursDiscretes. CMListerVariables_Q_ builds one colour button per selected
' variable and then calls CMListerCouleurs for the palette. Clicking a button stores its TabIndex
' in CMBoutonCouleurClic, and checking a palette radio reads that value to pick the button to
' recolour before the maps are redrawn.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging

Imports VB = Microsoft.VisualBasic

Partial Module TraceCarte
    ''' <summary>
    ''' Resets the dialog layout, then loads the .emf whose name is selected in ListBox1 into both
    ''' picture boxes and sizes them by the row number found in the name. Any exception, such as a
    ''' missing file, is swallowed, so the dialog is then simply not shown.
    ''' </summary>
    Private Sub AfficherProfilCAH()
        Dialog1.PictureBox1.Width = 157
        Dialog1.PictureBox1.Height = 126
        Dialog1.PictureBox1.Left = -3
        Dialog1.PictureBox1.Top = 0

        Dialog1.PictureBox2.Width = 157
        Dialog1.PictureBox2.Height = 126
        Dialog1.PictureBox2.Left = 0
        Dialog1.PictureBox2.Top = 0

        Dialog1.Panel1.Width = 229
        Dialog1.Panel1.Height = 140
        Dialog1.Panel1.Left = 155
        Dialog1.Panel1.Top = 0

        Try

            Dim nomCAH As String
            nomCAH = Fform1.ListBox1.SelectedItem
            Dim cheminCAH As String

            cheminCAH = RepertoireProfilsCAH & nomCAH & ".emf"

            Dialog1.Text = System.IO.Path.GetFileNameWithoutExtension(cheminCAH)

            Dim compteur As Long, LigneEnCours As Long
            ' The row number is the two characters after the first marker found ("n°", then "số",
            ' then "r."), read with Val. For example, "...n°12.emf" gives Mid from compteur+2 =
            ' "12", so 12. A marker at position 4 or earlier, or no marker, gives row 1.
            compteur = InStr(1, cheminCAH, "n°")
            If compteur = 0 Then compteur = InStr(1, cheminCAH, "số")
            If compteur = 0 Then compteur = InStr(1, cheminCAH, "r.")
            If compteur > 4 Then
                LigneEnCours = Val(RTrim(Mid$(cheminCAH, compteur + 2, 2)))
            Else
                LigneEnCours = 1
            End If
            ' The old images are detached before they are disposed, so the boxes never paint a
            ' disposed image. The second image is skipped when it is the same object as the first,
            ' so nothing is disposed twice.
            Dim ancienneImage1 As System.Drawing.Image = Dialog1.PictureBox1.Image
            Dim ancienneImage2 As System.Drawing.Image = Dialog1.PictureBox2.Image
            Dialog1.PictureBox1.Image = Nothing
            Dialog1.PictureBox2.Image = Nothing
            If ancienneImage1 IsNot Nothing Then ancienneImage1.Dispose()
            If ancienneImage2 IsNot Nothing AndAlso ancienneImage2 IsNot ancienneImage1 Then ancienneImage2.Dispose()

            ' The file is loaded twice so that each box holds its own Image instance, which the
            ' disposal above depends on.
            Dialog1.PictureBox1.Image = System.Drawing.Image.FromFile(cheminCAH)
            Dialog1.PictureBox2.Image = System.Drawing.Image.FromFile(cheminCAH)

            ' Rows 1 and 2 crop 66 and 69 pixels from the image height, other rows 51 and 54. The
            ' panel is always 20 pixels taller than PictureBox2.
            If LigneEnCours = 1 Or LigneEnCours = 2 Then
                Dialog1.PictureBox1.Height = Dialog1.PictureBox1.Image.Height - 66
                Dialog1.PictureBox2.Height = Dialog1.PictureBox2.Image.Height - 69
                Dialog1.Panel1.Height = Dialog1.PictureBox2.Height + 20
            Else
                Dialog1.PictureBox1.Height = Dialog1.PictureBox1.Image.Height - 51
                Dialog1.PictureBox2.Height = Dialog1.PictureBox2.Image.Height - 54
                Dialog1.Panel1.Height = Dialog1.PictureBox2.Height + 20
            End If

            Dialog1.PictureBox1.Width = 140
            Dialog1.PictureBox2.Width = Dialog1.PictureBox2.Image.Width + 35

            Dialog1.Panel1.Left = Dialog1.PictureBox1.Left
            Dim autreLigne As Object
            Select Case LigneEnCours
                Case 1, 2
                Case autreLigne
                    Dialog1.Panel1.Height = Dialog1.Panel1.Height + 20
            End Select

            ' The dialog height follows the panel plus 39 pixels. It is placed 10 pixels inside
            ' the lower-left corner of Fform1, and that position uses the height set just above.
            Dialog1.Width = 300
            Dialog1.Height = Dialog1.Panel1.Height + 39
            Dialog1.BackColor = System.Drawing.Color.Black
            Dialog1.Show()
            Dialog1.Left = Fform1.Left + 10
            Dialog1.Top = Fform1.Bottom - Dialog1.Height - 10
            Dialog1.Show()

        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Returns at once while a discrete-colour range is flagged as loaded. The loop shows the file
    ''' dialog again until the chosen file has an .xls or .xlsx extension, compared in upper case.
    ''' Cancelling shows a message, clicks RadioButton68 and leaves.
    ''' </summary>
    Public Sub OuvrirFichierCouleursDiscretes()
        If YaNouvelleGammeCouleursDiscretes = True Then Exit Sub
        Dim apl As New OpenFileDialog
        Dim fil As String = ""
        Dim tit As String = ""
        Dim tex As String = ""
        fil = RechercheResource("R746")
        fil = fil & "|*.xls;*.xlsx"
        tit = RechercheResource("R748")
        tex = RechercheResource("R747") & vbCrLf & RechercheResource("R443")
        Do
            apl.InitialDirectory = CheminMesDocumentsRennodex
            apl.FileName = ""
            apl.Filter = fil
            apl.Title = tit
            If apl.ShowDialog() = Windows.Forms.DialogResult.OK Then
                FichierCouleursDiscretes = apl.FileName
            Else
                MsgBox(tex, MsgBoxStyle.Critical)
                Fform1.RadioButton68.PerformClick()
                Exit Sub
            End If
            Dim NomFichierCouleurCouleur As String
            NomFichierCouleurCouleur = Path.GetFileName(FichierCouleursDiscretes)
            NomFichierCouleurCouleur = Path.GetFileNameWithoutExtension(FichierCouleursDiscretes)

            ' A shortcut named after the file, without its extension, is saved in
            ' CheminMesDocumentsRennodex. This happens before the extension check, so a rejected
            ' file also gets one.
            RaccourcisFichier = WindowsShell.CreateShortcut(CheminMesDocumentsRennodex & NomFichierCouleurCouleur & ".lnk")
            With RaccourcisFichier
                .TargetPath = FichierCouleursDiscretes
                .WindowStyle = 1
                .Description = "Couleurs discrètes"
                .Save()
            End With

            Dim masined3 As String = ""
            If UCase(Path.GetExtension(FichierCouleursDiscretes)) <> ".XLSX" And UCase(Path.GetExtension(FichierCouleursDiscretes)) <> ".XLS" Then
                masined3 = RechercheResource("R480") & " : " & ".xls ou .xlsx" & vbCrLf & vbCrLf & RechercheResource("R481")
                MsgBox(masined3, MsgBoxStyle.Exclamation)
            Else
                Exit Do
            End If
        Loop
        YaNouvelleGammeCouleursDiscretes = False
        Dim nomsFeuillesCouleursDiscretes(0) As String
        Dim ds As New DataSet
        Dim dbConn As OleDbConnection
        ' HDR=Yes makes the first sheet row the column names. IMEX=1 has the Excel driver read
        ' mixed-type columns as text.
        dbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FichierCouleursDiscretes & ";Extended Properties=" & Chr(34) & "Excel 8.0;HDR=Yes;IMEX=1" & Chr(34))
        Try
            dbConn.Open()
        Catch ex As Exception
            ErreurOuvertureFichierFinRennodex(ex.Message, FichierCouleursDiscretes)
        End Try

        Dim sheetsName As Object, filterName As Object() = New Object(0) {}
        ' In the OLE DB tables schema, item 2 of each row is TABLE_NAME. Worksheets end in "$", or
        ' in "$'" when the name is quoted. Any other entries are skipped. Sheet names are stored
        ' from index 1, and index 0 is left unused.
        sheetsName = dbConn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, filterName)
        Dim compteur As Integer = 0
        For Each drSheet In sheetsName.rows
            Dim nomfeuille As String
            nomfeuille = drSheet.ItemArray(2)
            Dim longueur As Long, sigle As String
            longueur = Len(nomfeuille)
            sigle = Mid(nomfeuille, longueur, 1)
            If sigle <> "$" Then
                longueur = Len(nomfeuille)
                sigle = Mid(nomfeuille, longueur - 1, 2)
                If sigle = "$'" Then sigle = "$"
            End If
            If sigle = "$" Then
                compteur = compteur + 1
                ReDim Preserve nomsFeuillesCouleursDiscretes(compteur)
                nomsFeuillesCouleursDiscretes(compteur) = nomfeuille
            End If
        Next
        Dim nomtexte As String
        Dim t As Long, isheet As Long
        t = compteur
        ' Removes the quotes and the final "$". For example, "'Ma feuille$'" becomes "Ma feuille$"
        ' and then "Ma feuille".
        For isheet = 1 To t
            nomtexte = nomsFeuillesCouleursDiscretes(isheet)
            nomtexte = Replace$(nomtexte, "'", "")
            Dim longueur As Long
            longueur = Len(nomtexte)
            nomtexte = Mid(nomtexte, 1, longueur - 1)
            nomsFeuillesCouleursDiscretes(isheet) = nomtexte
        Next

        Dim nom4 As String
        ' With several sheets, the names go into ListBox3, and the method spins on DoEvents until
        ' ControleBoutonPresser becomes non-zero. The item selected at that moment is the sheet
        ' used. With a single sheet, that sheet is used directly.
        If compteur > 1 Then
            Dim masined As String = ""
            Dim masinef As String = ""
            masined = RechercheResource("R437")
            masinef = RechercheResource("R438")
            Fform1.GroupBox12.Text = masined
            Fform1.Label8.Text = masinef
            Fform1.ListBox3.Items.Clear()
            For isheet = 1 To compteur
                Fform1.ListBox3.Items.Add(nomsFeuillesCouleursDiscretes(isheet))
            Next
            Fform1.GroupBox12.Visible = True
            Fform1.PictureBox3.Hide()
            SelectionFeuilleCouleursDiscretes = True
            nom4 = ""
            ControleBoutonPresser = 0
            Do While ControleBoutonPresser = 0
                Application.DoEvents()
            Loop
            nom4 = Fform1.ListBox3.SelectedItem
        Else
            nom4 = nomsFeuillesCouleursDiscretes(1)
        End If
        SelectionFeuilleCouleursDiscretes = False
        ' If no sheet was selected, the connection is closed and the colour mode is reverted
        ' through RadioButton68.
        If nom4 = "" Then
            dbConn.Close()
            Fform1.RadioButton68.PerformClick()
            Exit Sub
        End If
        NomFeuilleCouleursModal = nom4
        Fform1.GroupBox12.Hide()
        Dim sqlCurvesSheet As String
        ' The "$" stripped earlier is added back, and the brackets allow spaces in the sheet name.
        sqlCurvesSheet = "select * from [" & nom4 & "$]"
        Dim adaptCurves As New OleDbDataAdapter(sqlCurvesSheet, dbConn)
        adaptCurves.Fill(ds)
        dbConn.Close()
        Dim dt As Object
        Dim dccd As DataColumn
        Dim drcd As DataRow
        dt = ds.Tables(0)
        Dim titres() As String
        Dim icol As Integer = 0
        ' titres is 1-based, in the same order as the columns. Headers lose "&", have "#" turned
        ' into "_" and are trimmed. For example, " Rouge " becomes "Rouge", which the channel
        ' match below then compares in upper case.
        For Each dccd In dt.Columns
            icol = icol + 1
            ReDim Preserve titres(icol)
            nomtexte = dccd.ColumnName
            nomtexte = Replace(nomtexte, "&", "")
            nomtexte = Replace(nomtexte, "#", "_")
            nomtexte = Trim$(nomtexte)
            titres(icol) = nomtexte
        Next
        Dim vals(icol) As String
        Dim icol0 As Long, nbcoulcom As Long
        icol0 = 0
        nbNouvellesCouleursDiscretes = 0
        ' In each row the first column is the identifier, and an empty identifier skips the row.
        ' The other columns are matched to a channel by header. A row that sets its identifier but
        ' never reaches three numeric channels does not advance the counter, so the next row
        ' overwrites that slot.
        For Each drcd In dt.Rows
            Dim rouge As Integer, vert As Integer, bleu As Integer, ok As Integer
            rouge = 0
            vert = 0
            bleu = 0
            ok = 0
            ' The entry is the one after the colours read so far, so a skipped row leaves no gap in
            ' TabloCouleursDiscretes.
            icol0 = nbNouvellesCouleursDiscretes + 1
            nbcoulcom = 0
            For Each dccd In dt.Columns
                nbcoulcom = nbcoulcom + 1

                Try
                    ' A DBNull or unconvertible cell throws on the string assignment and is
                    ' treated as "".
                    vals(nbcoulcom) = drcd(dccd)
                Catch
                    vals(nbcoulcom) = ""
                End Try
                Select Case nbcoulcom
                    Case 1
                        If vals(nbcoulcom) = "" Then Exit For
                        TabloCouleursDiscretes(icol0).IdenCouleurDiscrete = vals(nbcoulcom)
                    Case Else
                        Select Case UCase$(titres(nbcoulcom))
                            ' ok counts numeric channel cells. For example, headers "Code, R, G,
                            ' B" with the row "A1, 255, 0, 0" reach ok = 3 at the B column and
                            ' store Color.FromArgb(255, 0, 0). Two columns for the same channel
                            ' each count, and Color.FromArgb throws for values outside 0–255.
                            Case "ROUGE", "RED", "R"
                                If IsNumeric(vals(nbcoulcom)) Then
                                    ok = ok + 1
                                    rouge = vals(nbcoulcom)
                                End If
                            Case "VERT", "GREEN", "G", "V"
                                If IsNumeric(vals(nbcoulcom)) Then
                                    vert = vals(nbcoulcom)
                                    ok = ok + 1
                                End If
                            Case "BLEU", "BLUE", "B"
                                If IsNumeric(vals(nbcoulcom)) Then
                                    bleu = vals(nbcoulcom)
                                    ok = ok + 1
                                End If
                        End Select
                End Select
                If ok = 3 Then
                    TabloCouleursDiscretes(icol0).RGBCouleurDiscrete = Color.FromArgb(rouge, vert, bleu)
                    YaNouvelleGammeCouleursDiscretes = True
                    nbNouvellesCouleursDiscretes = nbNouvellesCouleursDiscretes + 1
                    Exit For
                End If
            Next
        Next
        ds.Dispose()
        ' Set even when no row produced a colour, so nbNouvellesCouleursDiscretes may be 0 here.
        YaNouvelleGammeCouleursDiscretes = True
    End Sub
    ''' <summary>
    ''' Always True while YaExplo is set. Otherwise it is True only when Texte equals the text of a
    ''' checked item in CheckedListBox3.
    ''' </summary>
    Function IsFiltrer(ByVal Texte As String) As Boolean
        If YaExplo = True Then
            IsFiltrer = True
        Else
            IsFiltrer = False
            For Each PageOutils In Fform1.CheckedListBox3.CheckedItems
                If PageOutils.ToString = Texte Then
                    IsFiltrer = True
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Rebuilds Panel63 with a label and a button, 15 pixels apart, for each "TypeQuantité"
    ''' variable selected in ListBox4. Rows follow NumVarStat order, not selection order. Each label
    ''' is added before its button, so Panel63.Controls alternates label, button.
    ''' </summary>
    Public Sub CMListerVariables_Q_()
        Dim compteur As Long
        compteur = 0
        Fform1.Panel63.Controls.Clear()
        Dim v As Long, nomvar As String, w As Long, nomvarlist As String
        For v = 1 To NumVarStat
            If TypeStat(v) = "TypeQuantité" Then
                nomvar = NomVarStatSansType(v)
                For w = 0 To Fform1.ListBox4.SelectedItems.Count - 1
                    nomvarlist = Fform1.ListBox4.SelectedItems.Item(w)
                    If nomvar = nomvarlist Then
                        compteur = compteur + 1
                        Dim Box As New Label
                        Dim B As New Button
                        Fform1.Panel63.Controls.Add(Box)
                        Fform1.Panel63.Controls.Add(B)
                        AddHandler B.Click, AddressOf CMBoutonCouleurVariable_Click
                        Box.Height = 15
                        Box.Width = 192
                        Box.Top = (compteur - 1) * 15 + 1
                        Box.Left = 2
                        Box.Text = NomVarStatSansType(v)

                        B.Height = 15
                        B.Width = 20
                        B.Top = (compteur - 1) * 15 + 1
                        B.Left = 195
                        Dim couleurnom As String, nomcouleur As String
                        ' Entry compteur of the colour list gives the button colour. The text
                        ' before "_" is the English colour name that Color.FromName takes.
                        couleurnom = GammeCouleurs.NomCouleurModalitesDansListe(compteur)
                        nomcouleur = Mid$(couleurnom, 1, InStr(1, couleurnom, "_") - 1)
                        B.BackColor = Color.FromName(nomcouleur)
                        Exit For
                    End If
                Next
            End If
        Next
        Fform1.Panel63.Show()

        CMListerCouleurs()
    End Sub
    ''' <summary>
    ''' Shows the palette over GroupBox29 and stores the clicked button's TabIndex.
    ''' CMRadioBoutonCouleur_CheckedChanged later reads it as a 0-based position in
    ''' Panel63.Controls.
    ''' </summary>
    Sub CMBoutonCouleurVariable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Fform1.GroupBox37.Top = Fform1.GroupBox29.Top
        Fform1.GroupBox37.Left = Fform1.GroupBox29.Left
        Fform1.GroupBox37.Show()
        CMBoutonCouleurClic = sender.tabindex
    End Sub
    ''' <summary>
    ''' Creates 138 radios, one per list entry, 18 pixels apart. Each caption uses the text after
    ''' "_" when Langue is "Français", and the text before it otherwise. The background always comes
    ''' from the English part.
    ''' </summary>
    Public Sub CMListerCouleurs()
        Fform1.Panel62.Controls.Clear()
        Dim compt As Long
        For compt = 1 To 138
            Dim radio As New RadioButton
            Fform1.Panel62.Controls.Add(radio)
            AddHandler radio.CheckedChanged, AddressOf CMRadioBoutonCouleur_CheckedChanged

            Dim couleurnom As String, nomcouleur As String, nomcouleuranglais As String
            couleurnom = GammeCouleurs.NomCouleurModalitesDansListe(compt)
            nomcouleur = Mid$(couleurnom, InStr(1, couleurnom, "_") + 1)
            nomcouleuranglais = Mid$(couleurnom, 1, InStr(1, couleurnom, "_") - 1)

            If Langue = "Français" Then
                radio.Text = nomcouleur
            Else
                radio.Text = nomcouleuranglais
            End If
            radio.BackColor = Color.FromName(nomcouleuranglais)
            radio.ForeColor = Color.Black
            radio.Top = (compt - 1) * 18
            radio.Width = 218
            radio.Height = 18
            radio.FlatStyle = FlatStyle.Flat
        Next
    End Sub
    ''' <summary>
    ''' If any control in Panel63, labels included, already has the chosen colour, the palette is
    ''' hidden and nothing changes, so two variables cannot share a colour. Otherwise the control at
    ''' 1-based position CMBoutonCouleurClic + 1 takes the colour, and the maps are redrawn with
    ''' DistribuerCartes("Ecran", 3).
    ''' </summary>
    Private Sub CMRadioBoutonCouleur_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim bout, bout0 As Object
        bout0 = Fform1.Panel63.Controls
        Fform1.GroupBox37.Top = Fform1.GroupBox36.Top
        Fform1.GroupBox37.Show()
        For Each bout In bout0
            If bout.backcolor = sender.backcolor Then
                Fform1.GroupBox37.Hide()
                Exit Sub
            End If
        Next
        Dim compt As Long
        compt = 0
        For Each bout In bout0
            compt = compt + 1
            If compt = CMBoutonCouleurClic + 1 Then
                bout.backcolor = sender.backcolor
                Fform1.GroupBox30.Hide()
                Exit For
            End If
        Next

        DistribuerCartes("Ecran", 3)

    End Sub

End Module
