' Handles right-clicks on circle maps by matching the click against stored circle positions, and
' opens the explanatory image of the notebook selected in the main form. It also loads a discrete
' colour palette (one RGB colour per category) from an Excel sheet read through OLE DB, tests
' filter check boxes, and builds a panel of colour buttons for quantitative variables. These
' routines share state through _INITIALISATIONS and the controls of Fform1. The palette loader
' runs only while YaNouvelleGammeCouleursDiscretes is False, and it sets that flag once it has
' read a sheet. While it waits for a sheet choice, it pumps messages until ControleBoutonPresser
' becomes nonzero.
Imports System.Data.OleDb


Partial Module TRACER_CARTES_ECRAN

    ''' <summary>
    ''' Hit-tests the click against every stored circle using a square tolerance box. Each circle
    ''' inside the box calls AfficherDataClic, so overlapping circles each produce their own
    ''' display.
    ''' </summary>
    Private Sub RightClicSurCarteCercle(PointClic As PointF)
        'Description: Gère les clicks de souris pour les cartes de type cercle

        Dim NomProp As String = "", IdenProp As String
        Dim NumPropClic As Long

        ' The circle array is used from index 1, so its upper bound is the number of circles, and
        ' 0 means there is nothing to test.
        NumPropClic = UBound(_INITIALISATIONS.CarteEnCercles)

        If NumPropClic = 0 Then Exit Sub

        ' Half-width of the tolerance square. A click at (100,50) matches a circle at (103,47) but
        ' not one at (104,50).
        Dim Ecart As Long = 3

        For i As Long = 1 To NumPropClic
            With _INITIALISATIONS.CarteEnCercles(i)
                If PointClic.X - Ecart <= .CoordCercleEcran.X And
                   PointClic.X + Ecart >= .CoordCercleEcran.X And
                   PointClic.Y - Ecart <= .CoordCercleEcran.Y And
                   PointClic.Y + Ecart >= .CoordCercleEcran.Y Then
                    IdenProp = .IdenCercle
                    If .NomCercle <> "" Then NomProp = .NomCercle
                    AfficherDataClic(PointClic, IdenProp, NomProp, "")
                End If
            End With
        Next i

    End Sub


    ''' <summary>
    ''' Same hit-test as RightClicSurCarteCercle, but run over the multiple-circle map's array.
    ''' </summary>
    Private Sub RightClicSurCarteCercleMultiple(PointClic As PointF)
        'Description: Gère les clicks de souris pour les cartes de type cercles multiples

        Dim NomProp As String = "", IdenProp As String
        Dim NumPropClic As Long

        NumPropClic = UBound(_INITIALISATIONS.CarteEnCerclesMultiples)

        If NumPropClic = 0 Then Exit Sub

        Dim Ecart As Long = 3

        For i As Long = 1 To NumPropClic
            With _INITIALISATIONS.CarteEnCerclesMultiples(i)
                If PointClic.X - Ecart <= .CoordCercleEcran.X And
                   PointClic.X + Ecart >= .CoordCercleEcran.X And
                   PointClic.Y - Ecart <= .CoordCercleEcran.Y And
                   PointClic.Y + Ecart >= .CoordCercleEcran.Y Then
                    IdenProp = .IdenCercle
                    If .NomCercle <> "" Then NomProp = .NomCercle
                    AfficherDataClic(PointClic, IdenProp, NomProp, "")
                End If
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Loads the selected list entry plus ".emf" into both picture boxes and sizes the dialog from
    ''' the notebook number in its title. It then places the dialog at the bottom-left of the main
    ''' form. Any exception, such as a missing selection or file, is swallowed by the empty Catch
    ''' and the method simply returns.
    ''' </summary>
    Private Sub AfficherProfilCAH()
        'Description: ouvre fichier explicatif sur les cahiers

        Dim NomCahier As String, NomFichier2Lettres, NomFichierCahier As String
        Dim ic As Long

        Try
            NomCahier = Fform1.ListBox1.SelectedItem
            NomFichierCahier = NomCahier + ".emf"

            Dialog1.Text = System.IO.Path.GetFileNameWithoutExtension(NomFichierCahier)
            ' The number is read from the two characters after the first marker found: for "Cahier
            ' n°7 ", Mid gives "7 " and Val gives 7.
            ic = InStr(1, NomFichierCahier, "n°")
            If ic = 0 Then ic = InStr(1, NomFichierCahier, "số")
            If ic = 0 Then ic = InStr(1, NomFichierCahier, "r.")
            If ic > 4 Then
                NomFichier2Lettres = Mid(NomFichierCahier, ic + 2, 2)
                NomFichier2Lettres = RTrim(NomFichier2Lettres)
                ic = Val(NomFichier2Lettres)
            End If

            ' The old image is detached before it is disposed, so the PictureBox never shows a
            ' disposed image. Disposing it also releases the file lock that Image.FromFile keeps.
            Dim AncienneImage As Image = Dialog1.PictureBox1.Image
            Dialog1.PictureBox1.Image = Nothing
            If AncienneImage IsNot Nothing Then AncienneImage.Dispose()
            Dialog1.PictureBox1.Image = Image.FromFile(NomFichierCahier)
            AncienneImage = Dialog1.PictureBox2.Image
            Dialog1.PictureBox2.Image = Nothing
            If AncienneImage IsNot Nothing Then AncienneImage.Dispose()
            Dialog1.PictureBox2.Image = Image.FromFile(NomFichierCahier)
            ' Both heights come from PictureBox1's image, while PictureBox2 shows the same image
            ' as a strip 150 pixels wide.
            Dialog1.PictureBox1.Height = Dialog1.PictureBox1.Image.Height - 51
            Dialog1.PictureBox2.Height = Dialog1.PictureBox1.Image.Height - 51
            Dialog1.PictureBox1.Width = Dialog1.PictureBox1.Image.Width
            Dialog1.PictureBox2.Width = 150
            Dialog1.Panel1.Height = Dialog1.PictureBox1.Height
            Dialog1.Panel1.Left = 0
            Dialog1.Panel1.Height = Dialog1.Panel1.Height + 20

            NomFichier2Lettres = Dialog1.Text
            Dim TexteNumero As String = RechercheResource("T0453")
            ' Numbers are tested from 11 downward because the text for 1 is also contained in the
            ' text for 10 and 11. Width is 300 + 70 × (n − 1), so n = 4 gives 510. A title with no
            ' match keeps the current width.
            If InStr(1, NomFichier2Lettres, TexteNumero + "11") > 0 Then
                Dialog1.Width = 1000
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "10") > 0 Then
                Dialog1.Width = 930
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "9") > 0 Then
                Dialog1.Width = 860
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "8") > 0 Then
                Dialog1.Width = 790
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "7") > 0 Then
                Dialog1.Width = 720
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "6") > 0 Then
                Dialog1.Width = 650
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "5") > 0 Then
                Dialog1.Width = 580
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "4") > 0 Then
                Dialog1.Width = 510
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "3") > 0 Then
                Dialog1.Width = 440
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "2") > 0 Then
                Dialog1.Width = 370
            ElseIf InStr(1, NomFichier2Lettres, TexteNumero + "1") > 0 Then
                Dialog1.Width = 300
            End If
            Dialog1.Height = Dialog1.Panel1.Height + 39

            Dialog1.BackColor = Color.Black
            Dialog1.Show()
            Dialog1.Left = Fform1.Left
            Dialog1.Top = Fform1.Bottom - Dialog1.Height
            Dialog1.Show()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Asks for an .xls or .xlsx file and saves a shortcut to it in the Rennodex documents folder.
    ''' Then reads one worksheet, row by row, into TabloCouleursDiscretes and
    ''' nbNouvellesCouleursDiscretes. Cancelling the dialog or the sheet choice clicks RadioButton68
    ''' and returns without loading.
    ''' </summary>
    Sub OuvrirFichierCouleursDiscretes()
        'Description: ouvre le fichier de couleurs discrètes en xlsx: chaque modalité est associée à une couleur RVB

        If _INITIALISATIONS.YaNouvelleGammeCouleursDiscretes = True Then Exit Sub


        Dim Ouv As New OpenFileDialog()

        Dim Filtre As String = RechercheResource("T0733") +
                               "|*.xls;*.xlsx"
        Dim Titre As String = RechercheResource("T0735")
        Dim Message As String = RechercheResource("T0734") +
                                vbCrLf + RechercheResource("T0487")

' Retry point: a file with the wrong extension sends control back here to show the dialog again.
nouvelleouverture:

        With Ouv
            Ouv.InitialDirectory = _INITIALISATIONS.CheminMesDocumentsRennodex
            Ouv.FileName = ""
            Ouv.Filter = Filtre
            Ouv.Title = Titre
            If (Ouv.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                _INITIALISATIONS.FichierCouleursDiscretes = Ouv.FileName
            Else
                MsgBox(Message, MsgBoxStyle.Critical, "Rennodex")
                Fform1.RadioButton68.PerformClick()
                Exit Sub
            End If
        End With

        Dim NomSansExtension As String
        NomSansExtension = System.IO.Path.GetFileNameWithoutExtension(_INITIALISATIONS.FichierCouleursDiscretes)

        ' The shortcut is written to the Rennodex documents folder under the file name without
        ' its extension.
        _INITIALISATIONS.RaccourcisFichier = CType(_INITIALISATIONS.WindowsShell.CreateShortcut(
        _INITIALISATIONS.CheminMesDocumentsRennodex + NomSansExtension + ".lnk"), IWshRuntimeLibrary.IWshShortcut)
        With _INITIALISATIONS.RaccourcisFichier
            .TargetPath = _INITIALISATIONS.FichierCouleursDiscretes
            .WindowStyle = 1
            .Description = "Couleurs discrètes"
            .Save()
        End With

        Dim Texte As String = ""
        ' The extension test is case-insensitive because both sides are compared in upper case.
        If UCase(System.IO.Path.GetExtension(_INITIALISATIONS.FichierCouleursDiscretes)) <> ".XLSX" And UCase(System.IO.Path.GetExtension(_INITIALISATIONS.FichierCouleursDiscretes)) <> ".XLS" Then
            Texte = RechercheResource("T0518") + " : .xls ou .xlsx" + vbCrLf + vbCrLf + RechercheResource("T0519")
            MsgBox(Texte, MsgBoxStyle.Exclamation, "Rennodex")
            GoTo nouvelleouverture
        End If


        'lecture des feuilles de calcul du fichier de couleurs discrètes
        Dim NbFeuilles As Long
        ' Cleared here so that any early exit below leaves the flag False, and the next call
        ' prompts again.
        _INITIALISATIONS.YaNouvelleGammeCouleursDiscretes = False
        Dim ListeDesFeuilles(0) As String
        Dim ClasseBaseDeDonnees As OleDbConnection
        Dim OleDbAdapt As OleDbDataAdapter
        Dim DS As New DataSet

        ' HDR=Yes makes the first row supply the column names, and IMEX=1 makes the provider read
        ' mixed-type columns as text. The format part comes from FICHIER_LIRE_EXCEL.VersionExcel.
        Dim chaine = "Provider=Microsoft.ACE.OLEDB.12.0;data source=" + _INITIALISATIONS.FichierCouleursDiscretes +
          ";Extended Properties=""" + FICHIER_LIRE_EXCEL.VersionExcel(_INITIALISATIONS.FichierCouleursDiscretes) + ";HDR=Yes;IMEX=1"""

        ClasseBaseDeDonnees = New OleDbConnection(chaine)
        Try
            ClasseBaseDeDonnees.Open()
        Catch ex As Exception
            ErreurOuvertureFichierFinRennodex(ex.Message, _INITIALISATIONS.FichierCouleursDiscretes)
        End Try
        Dim restrictions(0) As [Object]
        ' A restriction array holding a single Nothing applies no filter, so every table of the
        ' workbook is listed.
        Dim schemaTable = ClasseBaseDeDonnees.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, restrictions)

        Dim LongueurNom As Long, LongueurNomNettoye As Long, FinNom As String
        Dim NomTable As String = ""
        ' Column 2 of the schema row is the table name. Worksheets end in "$", or in "$'" when
        ' quoted because of spaces; other names, such as named ranges, are skipped.
        For Each row As Object In schemaTable.rows
            NomTable = row.ItemArray(2)
            LongueurNom = Len(NomTable)
            FinNom = Mid(NomTable, LongueurNom, 1)
            If FinNom <> "$" Then
                LongueurNom = Len(NomTable)
                FinNom = Mid(NomTable, LongueurNom - 1, 2)
                If FinNom = "$'" Then FinNom = "$"
            End If
            If FinNom = "$" Then
                NbFeuilles += 1
                ReDim Preserve ListeDesFeuilles(NbFeuilles)
                ListeDesFeuilles(NbFeuilles) = NomTable
            End If
        Next

        ' Removes the quotes and the trailing "$", so "'Ma feuille$'" becomes "Ma feuille". The
        ' "$" is added back when the sheet is queried.
        For j As Long = 1 To NbFeuilles
            NomTable = ListeDesFeuilles(j)
            NomTable = Replace(NomTable, "'", "")
            LongueurNomNettoye = Len(NomTable)
            NomTable = Mid(NomTable, 1, LongueurNomNettoye - 1)
            ListeDesFeuilles(j) = NomTable
        Next

        Dim NomFeuille As String = ""
        ' With several sheets, the list box is filled and the loop pumps messages until something
        ' sets ControleBoutonPresser to a nonzero value. An empty selection yields Nothing, which
        ' VB treats as equal to "" in the check below.
        If NbFeuilles > 1 Then
            Dim Titre2 As String = RechercheResource("T0481")
            Dim Message2 As String = RechercheResource("T0482")
            Fform1.GroupBox12.Text = Titre2
            Fform1.Label8.Text = Message2
            Fform1.ListBox3.Items.Clear()
            For j As Long = 1 To NbFeuilles
                Fform1.ListBox3.Items.Add(ListeDesFeuilles(j))
            Next
            Fform1.GroupBox12.Visible = True
            Fform1.PictureBox3.Hide()
            _INITIALISATIONS.SelectionFeuilleCouleursDiscretes = True
            NomFeuille = ""
            _INITIALISATIONS.ControleBoutonPresser = 0
            Do While _INITIALISATIONS.ControleBoutonPresser = 0
                Application.DoEvents()
            Loop
            NomFeuille = Fform1.ListBox3.SelectedItem
        Else
            NomFeuille = ListeDesFeuilles(1)
        End If
        _INITIALISATIONS.SelectionFeuilleCouleursDiscretes = False

        If NomFeuille = "" Then
            ClasseBaseDeDonnees.Close()
            Fform1.RadioButton68.PerformClick()
            Exit Sub
        Else
            _INITIALISATIONS.NomFeuilleCouleursModal = NomFeuille
        End If
        Fform1.GroupBox12.Hide()

        'On dimensione et rempli la matrice à partir du fichier
        Try
            ' The brackets let sheet names containing spaces be used in the query.
            OleDbAdapt = New OleDbDataAdapter("select * from [" + _INITIALISATIONS.NomFeuilleCouleursModal + "$]", ClasseBaseDeDonnees)
            OleDbAdapt.Fill(DS)
            ClasseBaseDeDonnees.Close()

        Catch ex As Exception
            Texte = RechercheResource("T1100") + vbCrLf + vbCrLf +
                    RechercheResource("T1101")
            MsgBox(Texte, MsgBoxStyle.Critical, "Rennodex")
            ClasseBaseDeDonnees.Close()
            DS.Dispose()
            Exit Sub
        End Try

        'remplir IdenCouleurDiscrete et RVBCouleurDiscrete
        Dim Dt As Object = DS.Tables(0)
        ' Column names are stored from index 1 so they line up with NumColonne and Cellules in the
        ' row loop.
        Dim nomcolonne() As String = Nothing
        Dim NumDataColumn As Integer = 0


        Dim d As String
        For Each dc As System.Data.DataColumn In Dt.Columns
            NumDataColumn += 1
            ReDim Preserve nomcolonne(NumDataColumn)
            d = dc.ColumnName() 'Nom variable xls
            ' The same cleanup must produce the headers matched in the Select Case below, for
            ' example "#R" becomes "_R" and no longer counts as red.
            d = Replace(d, "&", "")
            d = Replace(d, "#", "_")
            d = Trim(d)
            nomcolonne(NumDataColumn) = d
        Next

        ' Sized so that indexes 1 to NumDataColumn exist; index 0 is never used.
        Dim Cellules As String() = New String(NumDataColumn) {}
        Dim NumLigneFeuille As Long = 0
        Dim Rouge As Integer, Vert As Integer, Bleu As Integer, NbRGB As Integer, NumColonne As Long
        _INITIALISATIONS.nbNouvellesCouleursDiscretes = 0
        ' NumLigneFeuille is the slot after the colours read so far, so a row skipped for an empty
        ' identifier or without a colour leaves no gap: the colours fill slots 1 to
        ' nbNouvellesCouleursDiscretes, where the legend looks for them.
        For Each dr As DataRow In Dt.Rows
            Rouge = 0
            Vert = 0
            Bleu = 0
            NbRGB = 0
            NumLigneFeuille = _INITIALISATIONS.nbNouvellesCouleursDiscretes + 1
            NumColonne = 0
            For Each dc As DataColumn In Dt.Columns
                NumColonne = NumColonne + 1
                Try
                    ' An empty cell comes back as DBNull, whose conversion to String throws, so
                    ' the Catch stores "" instead.
                    Cellules(NumColonne) = dr.Item(dc)
                Catch
                    Cellules(NumColonne) = ""
                End Try
                ' The first column holds the category identifier. An empty identifier ends the row
                ' without consuming a slot.
                If NumColonne = 1 Then 'le nom de la couleur discrète
                    If Cellules(NumColonne) = "" Then Exit For
                    _INITIALISATIONS.TabloCouleursDiscretes(NumLigneFeuille).IdenCouleurDiscrete = Cellules(NumColonne)
                Else
                    ' Headers are compared in upper case after the cleanup above, so "r", "Red"
                    ' and "ROUGE" all count as red. The colour is stored once three colour columns
                    ' holding a number have been seen, and any later columns in the row are ignored.
                    Select Case UCase(nomcolonne(NumColonne))
                        Case "ROUGE", "RED", "R"
                            If IsNumeric(Cellules(NumColonne)) Then
                                Rouge = Cellules(NumColonne)
                                NbRGB = NbRGB + 1
                            End If
                        Case "VERT", "GREEN", "G", "V"
                            If IsNumeric(Cellules(NumColonne)) Then
                                Vert = Cellules(NumColonne)
                                NbRGB = NbRGB + 1
                            End If
                        Case "BLEU", "BLUE", "B"
                            If IsNumeric(Cellules(NumColonne)) Then
                                Bleu = Cellules(NumColonne)
                                NbRGB = NbRGB + 1
                            End If
                    End Select
                    ' Example: headers Nom, R, G, B and the row "Forêt", 34, 139, 34 store
                    ' Color.FromArgb(34,139,34) in the next slot. Values outside 0–255 make
                    ' FromArgb throw.
                    If NbRGB = 3 Then
                        _INITIALISATIONS.TabloCouleursDiscretes(NumLigneFeuille).RGBCouleurDiscrete = Color.FromArgb(Rouge, Vert, Bleu)
                        _INITIALISATIONS.YaNouvelleGammeCouleursDiscretes = True
                        _INITIALISATIONS.nbNouvellesCouleursDiscretes = _INITIALISATIONS.nbNouvellesCouleursDiscretes + 1
                        Exit For
                    End If
                End If
            Next
        Next

        DS.Dispose()
        ' Set True after any completed read, even when no row produced a colour and the count
        ' stays 0.
        _INITIALISATIONS.YaNouvelleGammeCouleursDiscretes = True

    End Sub


    ''' <summary>
    ''' While YaExplo is True, every text counts as checked. Otherwise the text must equal a checked
    ''' item's ToString exactly, including case.
    ''' </summary>
    Function IsFiltrer(Texte As String) As Boolean
        'Description: retourne true si Texte apparait coché dans la checklistbox, sinon retourne False
        '0 pas coché
        '1 coché

        If _INITIALISATIONS.YaExplo = True Then
            IsFiltrer = True
            Exit Function
        End If

        IsFiltrer = False
        Dim z As Object = Fform1.CheckedListBox3.CheckedItems

        For Each s As Object In z
            If s.ToString = Texte Then
                IsFiltrer = True
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Clears Panel63 and adds one label and colour button per quantitative variable that is also
    ''' selected in ListBox4. Rows are stacked 15 pixels apart, and each button's colour is taken
    ''' from the palette name whose position matches the row. CMListerCouleurs runs after the panel
    ''' is built.
    ''' </summary>
    Public Sub CMListerVariables_Q_()
        'Description : remplit le panel63 à partir de la listbox4. contient les variables utiliseés en abscisse et en ordonnée

        Dim NumVariable As Long = 0

        'On vide les contols du panel63
        Fform1.Panel63.Controls.Clear()

        'Pour toutes les variables quantitatives

        For i As Long = 1 To _INITIALISATIONS.NumVarStat
            ' Only variables whose type is exactly "TypeQuantité" get a row.
            If _INITIALISATIONS.TypeStat(i) = "TypeQuantité" Then
                Dim a As String = _INITIALISATIONS.NomVarStatSansType(i)
                'Est ce que la variable i est en abscisse ou en ordonnée

                For j As Long = 0 To Fform1.ListBox4.SelectedItems.Count - 1
                    Dim xx As String = Fform1.ListBox4.SelectedItems.Item(j)
                    If a = xx Then
                        GoTo suite
                    End If
                Next
                Continue For
suite:
                'cette variable est en x et y
                NumVariable += 1
                'Création d'un label et d'un bouton
                Dim LB As New Label
                Dim BB As New Button
                'Ajout du label et du bouton au panel
                Fform1.Panel63.Controls.Add(LB)
                Fform1.Panel63.Controls.Add(BB)
                ' Every button shares this handler, so the handler must tell the buttons apart by
                ' its sender.
                AddHandler BB.Click, AddressOf CMBoutonCouleurVariable_Click
                'définition de la taille du label
                LB.Height = 15
                LB.Width = 192
                ' The row index sets the vertical position: the third variable's label and button
                ' sit at Top = 31.
                LB.Top = (NumVariable - 1) * 15 + 1
                LB.Left = 2
                LB.Text = _INITIALISATIONS.NomVarStatSansType(i)
                'définition de la taille du bouton
                BB.Height = 15
                BB.Width = 20
                BB.Top = (NumVariable - 1) * 15 + 1
                BB.Left = 195
                Dim TexteNC, Texte As String
                'On affecte une variable discrete, la 1ere couleur de la gamme de couleur discrete
                Texte = GAMMES_COULEURS.NomCouleurModalitesDansListe(NumVariable)
                ' Keeps the text before the first "_" as a colour name, so a value "Red_x" gives
                ' "Red". Color.FromName returns a colour with all-zero ARGB when the name is not a
                ' known colour.
                TexteNC = Mid(Texte, 1, InStr(1, Texte, "_") - 1)
                BB.BackColor = Color.FromName(TexteNC)
            End If
        Next
        Fform1.Panel63.Show()
        CMListerCouleurs()
        Application.DoEvents()

    End Sub
End Module
