' Event handlers of the MGO window tie its buttons, picture boxes, list box, check boxes, text
' box, scroll panel and radio buttons to routines of the same partial class. Several handlers that
' change the grid follow one pattern: they append a keyword block to TexteJournal, run the
' coloring, ordering or permutation routines, then redraw with TracerMGO(HauteurCarreMGO,
' "Ecran"). The pending row or column selection lives in the shared IndexLigne* and IndexColonne*
' fields. The click handler fills them in a fixed order: start, optional shift-extended end, then
' the target that triggers the permutation. The save handler builds a time-stamped subfolder under
' a remembered folder and runs each export in its own Try, so one failed output does not stop the
' others.
Imports System.IO

Partial Public Class FormMGO
    Inherits System.Windows.Forms.Form

    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click
        ' DateMgo keeps the untouched date-time text for CreerJournalMGO, while DossierElementsMGO
        ' is rewritten in place into a folder name.
        Dim DateMgo As String
        Dim d As Object

        ' A save folder is asked for only once per session; later saves reuse it, until one cannot
        ' make its subfolder there. Cancelling the dialog warns and aborts before anything is
        ' created or written.
        If DossierEnregistrerMGO = "" Then
            Dim f1 As New FolderBrowserDialog
            f1.ShowNewFolderButton = True
            f1.RootFolder = Environment.SpecialFolder.Desktop
            f1.Description = RechercheResource("R955")
            If f1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                DossierEnregistrerMGO = f1.SelectedPath
            Else
                MsgBox(RechercheResource("R374"), vbExclamation, "Rennodex")
                Exit Sub
            End If
        End If

        ' Assigning Now to the text field formats it with the current culture, so the exact
        ' separators depend on the machine settings.
        DossierElementsMGO = Now
        DateMgo = DossierElementsMGO

        ' The Mid statement swaps one character without changing the length, so the Len bound
        ' computed at loop start stays valid. Text shaped like "d/m/y h:m:s" becomes
        ' "d-m-y_h-m-s". Separators other than space, slash and colon are left as they are.
        For i As Long = 1 To Len(DossierElementsMGO)
            If Mid(DossierElementsMGO, i, 1) = " " Then
                Mid(DossierElementsMGO, i, 1) = "_"
            End If

            If (Mid(DossierElementsMGO, i, 1) = "/") Or ((Mid(DossierElementsMGO, i, 1) = ":")) Then
                Mid(DossierElementsMGO, i, 1) = "-"
            End If
        Next i

        ' The subfolder is always placed directly under the remembered save folder.
        DossierElementsMGO = DossierEnregistrerMGO & "\" & DossierElementsMGO

        ' If the existence test reports a folder with this name, that folder and everything in it
        ' are deleted first. Any exception from the test or the deletion is swallowed, and
        ' creation is tried anyway.
        d = New DirectoryInfo(DossierEnregistrerMGO)
        Try
            If d.Exists(DossierElementsMGO) = True Then
                Directory.Delete(DossierElementsMGO, True)
            End If
        Catch ex As Exception
        End Try

        ' Without its subfolder nothing can be saved: the error is shown and the next save asks for
        ' a folder again.
        Try
            ' If the subfolder cannot be created, for example because the remembered folder was
            ' removed or is not writable, the next save shows the folder dialog again.
            Directory.CreateDirectory(DossierElementsMGO)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Rennodex")
            DossierEnregistrerMGO = ""
            Exit Sub
        End Try

        ' From here on, each output runs in its own empty Try. A failure in the journal, in either
        ' TracerMGO pass, in the Excel export, or in the post or SVG drawing is silent, and the
        ' later steps still run.
        Try
            CreerJournalMGO(DossierElementsMGO, DateMgo)
        Catch ex As Exception
        End Try

        Try
            TracerMGO(HauteurCarreMGO, "MetaFile")
        Catch ex As Exception
        End Try

        Try
            TracerMGO(HauteurCarreMGO, "Ecran")
        Catch ex As Exception
        End Try

        Try
            EnregistrerExcelMGO()
        Catch ex As Exception
        End Try

        Try
            TracerPostMGO(HauteurCarreMGO)
        Catch ex As Exception
        End Try

        Try
            TracerSvgMGO(HauteurCarreMGO)
        Catch ex As Exception
        End Try

        ' The bell plays even when some of the exports above failed silently, so it only signals
        ' that the sequence ended.
        JouerSonMGO("Cloche")

        ' DoEvents lets pending paint and input messages be handled before the handler returns.
        Application.DoEvents()

    End Sub

    ' Permutation of the rows (matrix, PictureBox1) or columns (their names, PictureBox2) picked:
    ' a first click selects, a shift-click extends the block, another click picks the place
    ' (PermuterLignes / PermuterColonnes); Button1 permutes, Button2 cancels the selection.
    Private Sub LignesOuColonnes_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick, PictureBox2.MouseClick
        Dim Ligne, Colonne As Long
        ' The column-name strip has no rows of its own. Its Y is replaced by one pixel inside the
        ' first square, PileCarresMGO(1, 1).Y + 1, so RechercheIndexMGO still finds a row and only
        ' e.X picks the column. A Ligne of 0 means the point fell outside the grid.
        If sender Is PictureBox2 Then
            RechercheIndexMGO(New PointF(e.X, PileCarresMGO(1, 1).Y + 1), Ligne, Colonne)
        Else
            RechercheIndexMGO(New PointF(e.X, e.Y), Ligne, Colonne)
        End If
        ' A click that misses the grid goes to ErreurIndexClicMGO, the same routine Button2 uses
        ' to cancel.
        If Ligne = 0 Then
            ErreurIndexClicMGO()
            Exit Sub
        End If
        ' Choosing columns clears every row index, and choosing rows clears every column index, so
        ' only one kind of selection is ever pending. The test uses exact equality with
        ' Keys.Shift, so Shift combined with Ctrl or Alt counts as a plain click and becomes the
        ' target.
        If sender Is PictureBox2 Then
            IndexLigneDebutSelect = 0 : IndexLigneFinSelect = 0 : IndexLigneTransfertSelect = 0
            If IndexColonneDebutSelect = 0 Then
                IndexColonneDebutSelect = Colonne
            ElseIf ModifierKeys = Keys.Shift Then
                ' Shift-clicks can repeat: each one overwrites the end of the block, and the last
                ' one wins.
                IndexColonneFinSelect = Colonne
            Else
                IndexColonneTransfertSelect = Colonne
                PermuterColonnes()
            End If
        Else
            IndexColonneDebutSelect = 0 : IndexColonneFinSelect = 0 : IndexColonneTransfertSelect = 0
            If IndexLigneDebutSelect = 0 Then
                IndexLigneDebutSelect = Ligne
            ElseIf ModifierKeys = Keys.Shift Then
                IndexLigneFinSelect = Ligne
            Else
                IndexLigneTransfertSelect = Ligne
                PermuterLignes()
            End If
        End If
        ' The start index set above stays nonzero unless PermuterLignes or PermuterColonnes
        ' cleared it. When both starts are 0, there is nothing to show, so no redraw happens and
        ' the buttons stay as they are.
        If IndexLigneDebutSelect + IndexColonneDebutSelect = 0 Then Exit Sub
        TracerMGO(HauteurCarreMGO, "Ecran")
        Button2.Show()
        ' Button1 appears only while TypePermutation is non-empty. Button2 empties it, so after a
        ' cancel Button1 stays hidden until something sets TypePermutation again.
        If TypePermutation <> "" Then Button1.Show()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Mouse movement over the grid is passed as a PointF for hover feedback. No selection
        ' index changes here.
        PointeurSourisSurMGO(New PointF(e.X, e.Y))
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        PermuterParSecondClic()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' Emptying TypePermutation first keeps Button1 hidden afterwards. The selection is then
        ' handled exactly as for a click outside the grid.
        TypePermutation = ""
        ErreurIndexClicMGO()
    End Sub

    ' Action précédente / suivante, and Button5 makes the current state the start of the history.
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        AnnulerPermutation()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        RejouerPermutation()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        ReinitialiserHistorique()
    End Sub

    ' Rows then columns put next to their nearest neighbours on the PCA of the bars (the distances
    ' read its coordinates, as PostOrdonnerLignesParCouleursMGO computes them); the journal
    ' replays it (PREORDONNER).
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        ' Index 0 of both dimensions is left at zero, because rows and variables are counted from
        ' 1. Copying the values means the analysis works on its own array and never writes into
        ' HauteurCarreMGO.
        Dim Matrice(NumLignesMGO, NumVarMGO) As Double
        Dim ErreurACP As Boolean = False
        For Ligne As Long = 1 To NumLignesMGO
            For Colonne As Long = 1 To NumVarMGO
                Matrice(Ligne, Colonne) = HauteurCarreMGO(Ligne, Colonne)
            Next
        Next
        ' The two extra arguments are fresh zero-filled arrays of NumLignesMGO + 1 and NumVarMGO +
        ' 1 elements. ErreurACP comes back True when the analysis fails.
        ACPPROG_MGO(IdenVariablesMGO, IdenMGO, Matrice, New Double(NumLignesMGO) {}, New Double(NumVarMGO) {}, NumLignesMGO, NumVarMGO, NnomsMGO, ErreurACP)
        ' On failure the handler stops before writing the journal entry or reordering, so the grid
        ' and the journal stay unchanged.
        If ErreurACP Then Exit Sub
        ' The keyword is appended before the rows are reordered, and rows are ordered before
        ' columns. During replay, the journal entry is followed by the same two-step sequence.
        TexteJournal &= "PreOrdonner" & vbCrLf & vbCrLf
        PreOrdonnerLignesMGO()
        PreOrdonnerColonnesMGO()
        ' An undo snapshot is taken only for a user action, not while a journal is being replayed.
        If YaJournalEnCours = False Then UndoEnregistrerMGO()
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        ' Nothing is copied until a first drawing has created BitmapMGO.
        If BitmapMGO IsNot Nothing Then Clipboard.SetImage(BitmapMGO)
    End Sub

    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        RejouerJournal()
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click

        ' Selecting item 0 raises ListBox1_SelectedIndexChanged when the selection actually
        ' changes. That handler logs "Colorier 0", recolors, redraws and hides Button21. Only the
        ' row selection indices are reset here; the column indices keep their values.
        ListBox1.SetSelected(0, True)
        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0

        Application.DoEvents()
    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click
        Try
            ' Any error while deleting the journals is ignored, and the bell plays regardless.
            SupprimerTousJournauxMGO()
        Catch ex As Exception
        End Try
        JouerSonMGO("Cloche")
    End Sub

    Private Sub Button16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button16.Click
        Try
            ' If AjouterVariableMGO throws, the error is swallowed and the steps on Fform1 still
            ' run.
            AjouterVariableMGO()
        Catch ex As Exception
        End Try

        ' PerformClick has no effect on a button that is hidden or disabled. GroupBox3 is shown
        ' for the two simulated clicks and hidden again afterwards. Between the clicks, the last
        ' entry of Fform1.ListBox1 is selected.
        Fform1.GroupBox3.Show()
        Fform1.Button1.PerformClick()
        Fform1.ListBox1.SetSelected(Fform1.ListBox1.Items.Count - 1, True)
        Fform1.Button5.PerformClick()
        Fform1.TopMost = True
        Fform1.GroupBox3.Hide()

        ' After the simulated clicks, Fform1's menu is set to a fixed state: four items are
        ' enabled and five are disabled.
        Fform1.ToolStripMenuItem10.Text = RechercheResource("R941")
        Fform1.ToolStripMenuItem10.Enabled = True
        Fform1.ToolStripMenuItem7.Enabled = True
        Fform1.ToolStripMenuItem3.Enabled = True
        Fform1.ToolStripMenuItem13.Enabled = False
        Fform1.ToolStripMenuItem8.Enabled = False
        Fform1.ToolStripMenuItem9.Enabled = False
        Fform1.ToolStripMenuItem12.Enabled = False
        Fform1.ToolStripMenuItem17.Enabled = False

        Application.DoEvents()
    End Sub

    Private Sub Button17_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button17.Click
        Me.Close()
    End Sub

    Private Sub Button18_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button18.Click
        ' The button toggles on its caption. Caption R071 means a search result is showing, so
        ' this click clears it and re-enables TextBox1 for a new entry.
        If Button18.Text = RechercheResource("R071") Then

            nTrouverChaine = 0
            Button18.Text = RechercheResource("R938")
            Label5.Text = ""
            Label5.Hide()
            TextBox1.Text = ""
            TextBox1.Enabled = True
        Else
            Try
                ' If the search throws or finds nothing, nTrouverChaine stays at 0. The caption
                ' and the editable text box then stay as they were, and the next click searches
                ' again.
                RechercherDansIdenNomMGO()
            Catch ex As Exception
            End Try
            If nTrouverChaine > 0 Then
                Button18.Text = RechercheResource("R071")
                TextBox1.Enabled = False
            End If
        End If

        ' The grid is redrawn in both branches, so a reset also removes the marks left by a
        ' search.
        TracerMGO(HauteurCarreMGO, "Ecran")

        Application.DoEvents()
    End Sub

    Private Sub Button19_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button19.Click
        ' The form is hidden while it is resized, so the new layout appears in one step. Me.Show
        ' runs even if the resize routine failed, because its exception is swallowed.
        Me.Hide()
        ' The caption holds the current mode. R940 switches to the small layout and sets the
        ' caption to R939; any other caption switches to the large layout.
        If Button19.Text = RechercheResource("R940") Then
            Button19.Text = RechercheResource("R939")
            Try
                DimensionnerFenetrePetiteMGO()
            Catch ex As Exception
            End Try
        Else
            Button19.Text = RechercheResource("R940")
            Try
                DimensionnerFenetreGrandeMGO()
            Catch ex As Exception
            End Try
        End If
        Me.Show()
    End Sub

    Private Sub Button20_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button20.Click
        Form9.Show(Me)
    End Sub

    Private Sub Button21_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button21.Click
        Dim Texte As String = "OrdonnerCouleurs" & vbCrLf & vbCrLf

        TexteJournal &= Texte
        ' TypeTraitementMGO is set before the routines run. The order is: color by the nominal
        ' variable, order with it, group rows by color, link the color tables, then redraw.
        TypeTraitementMGO = "ordonner"

        ColorierAvecVariableNominaleMGO()
        OrdonnerAvecVariableNominaleMGO()
        PostOrdonnerLignesParCouleursMGO()
        JointureIdenCouleursIdenCouleursClassesMGO()
        TracerMGO(HauteurCarreMGO, "Ecran")

        ' Scrolling back to the top-left corner shows the start of the newly ordered grid.
        ' Button21 stays hidden until ListBox1 selects an index other than 0 again.
        Panel1.AutoScrollPosition = New Point(0, 0)
        Button21.Hide()
        Application.DoEvents()
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox3.CheckedChanged
        ' This only logs. Any change of Checked, including one made in code, appends "oui" or
        ' "non" to the journal. The redraw and the use of the option are left to other routines.
        Dim Texte As String = "PermLigParCouleurs" & vbCrLf
        If CheckBox3.Checked = True Then
            Texte &= "oui" & vbCrLf & vbCrLf
        Else
            Texte &= "non" & vbCrLf & vbCrLf
        End If

        TexteJournal &= Texte

    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox4.CheckedChanged

        ' Before anything has been drawn, the toggle only changes the box state. After that, it
        ' redraws the grid so the option takes effect at once.
        If BitmapMGO Is Nothing = False Then
            TracerMGO(HauteurCarreMGO, "Ecran")
        End If

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Each selection change, including one made in code, logs its index. A SelectedIndex of
        ' -1, when nothing is selected, is logged as it is.
        Dim Texte As String = "Colorier" & vbCrLf & ListBox1.SelectedIndex.ToString & vbCrLf & vbCrLf
        TexteJournal &= Texte
        TypeTraitementMGO = "colorier"
        ColorierAvecVariableNominaleMGO()
        JointureIdenCouleursIdenCouleursClassesMGO()
        TracerMGO(HauteurCarreMGO, "Ecran")

        ' Index 0 hides the ordering button. Any other value shows it, including -1.
        If ListBox1.SelectedIndex = 0 Then
            Button21.Hide()
        Else
            Button21.Show()
        End If

        Application.DoEvents()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Enter Then
            ' Enter acts like clicking the search button. SuppressKeyPress stops the key from
            ' reaching the text box, and moving focus first makes the button the active control
            ' during the click.
            e.SuppressKeyPress = True
            Button18.Focus()
            Button18.PerformClick()
        End If
    End Sub

    Private Sub Panel1_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles Panel1.Scroll
        ' AutoScrollPosition.X is 0 or negative. Setting PictureBox2.Left to it shifts the
        ' column-name strip by the same amount the grid scrolled horizontally, e.g. -120 after
        ' scrolling 120 pixels right.
        PictureBox2.Left = Panel1.AutoScrollPosition.X
    End Sub

    Private Sub Panel1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel1.MouseWheel
        ' While the vertical bar is visible, the wheel is left to vertical scrolling and the
        ' column strip is not moved. Otherwise the strip is realigned with the horizontal offset.
        If Panel1.VerticalScroll.Visible = True Then

        Else
            PictureBox2.Left = Panel1.AutoScrollPosition.X
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1.CheckedChanged
        ' Each radio handler acts only on the button that becomes checked. The one that unchecks
        ' is ignored, so a switch calls RadioButtonCouleursMGO once. The number passed matches the
        ' control's own number, and Tag must not be Nothing, or ToString throws.
        If RadioButton1.Checked = True Then
            RadioButtonCouleursMGO(RadioButton1.Tag.ToString, 1)
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            RadioButtonCouleursMGO(RadioButton2.Tag.ToString, 2)
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            RadioButtonCouleursMGO(RadioButton3.Tag.ToString, 3)
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            RadioButtonCouleursMGO(RadioButton4.Tag.ToString, 4)
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked = True Then
            RadioButtonCouleursMGO(RadioButton5.Tag.ToString, 5)
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked = True Then
            RadioButtonCouleursMGO(RadioButton6.Tag.ToString, 6)
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked = True Then
            RadioButtonCouleursMGO(RadioButton7.Tag.ToString, 7)
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked = True Then
            RadioButtonCouleursMGO(RadioButton8.Tag.ToString, 8)
        End If
    End Sub

    Private Sub RadioButton9_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton9.CheckedChanged
        If RadioButton9.Checked = True Then
            RadioButtonCouleursMGO(RadioButton9.Tag.ToString, 9)
        End If
    End Sub

    Private Sub RadioButton10_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton10.CheckedChanged
        If RadioButton10.Checked = True Then
            RadioButtonCouleursMGO(RadioButton10.Tag.ToString, 10)
        End If
    End Sub

    Private Sub RadioButton11_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton11.CheckedChanged
        If RadioButton11.Checked = True Then
            RadioButtonCouleursMGO(RadioButton11.Tag.ToString, 11)
        End If
    End Sub

    Private Sub RadioButton12_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton12.CheckedChanged
        If RadioButton12.Checked = True Then
            RadioButtonCouleursMGO(RadioButton12.Tag.ToString, 12)
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton13.CheckedChanged
        If RadioButton13.Checked = True Then
            RadioButtonCouleursMGO(RadioButton13.Tag.ToString, 13)
        End If
    End Sub

    Private Sub RadioButton14_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton14.CheckedChanged
        If RadioButton14.Checked = True Then
            RadioButtonCouleursMGO(RadioButton14.Tag.ToString, 14)
        End If
    End Sub

    Private Sub RadioButton15_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton15.CheckedChanged
        If RadioButton15.Checked = True Then
            RadioButtonCouleursMGO(RadioButton15.Tag.ToString, 15)
        End If
    End Sub

    Private Sub RadioButton16_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton16.CheckedChanged
        If RadioButton16.Checked = True Then
            RadioButtonCouleursMGO(RadioButton16.Tag.ToString, 16)
        End If
    End Sub

    Private Sub RadioButton17_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton17.CheckedChanged
        If RadioButton17.Checked = True Then
            RadioButtonCouleursMGO(RadioButton17.Tag.ToString, 17)
        End If
    End Sub

    Private Sub RadioButton18_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton18.CheckedChanged
        If RadioButton18.Checked = True Then
            RadioButtonCouleursMGO(RadioButton18.Tag.ToString, 18)
        End If
    End Sub

    Private Sub RadioButton19_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton19.CheckedChanged
        If RadioButton19.Checked = True Then
            RadioButtonCouleursMGO(RadioButton19.Tag.ToString, 19)
        End If
    End Sub

    Private Sub RadioButton20_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton20.CheckedChanged
        If RadioButton20.Checked = True Then
            RadioButtonCouleursMGO(RadioButton20.Tag.ToString, 20)
        End If
    End Sub

    Private Sub RadioButton21_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton21.CheckedChanged
        If RadioButton21.Checked = True Then
            RadioButtonCouleursMGO(RadioButton21.Tag.ToString, 21)
        End If
    End Sub

    Private Sub RadioButton22_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton22.CheckedChanged
        If RadioButton22.Checked = True Then
            RadioButtonCouleursMGO(RadioButton22.Tag.ToString, 22)
        End If
    End Sub

    Private Sub RadioButton23_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton23.CheckedChanged
        If RadioButton23.Checked = True Then
            RadioButtonCouleursMGO(RadioButton23.Tag.ToString, 23)
        End If
    End Sub

    Private Sub RadioButton24_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton24.CheckedChanged
        If RadioButton24.Checked = True Then
            RadioButtonCouleursMGO(RadioButton24.Tag.ToString, 24)
        End If
    End Sub

    Private Sub RadioButton25_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton25.CheckedChanged
        If RadioButton25.Checked = True Then
            RadioButtonCouleursMGO(RadioButton25.Tag.ToString, 25)
        End If
    End Sub

    Private Sub RadioButton26_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton26.CheckedChanged
        If RadioButton26.Checked = True Then
            RadioButtonCouleursMGO(RadioButton26.Tag.ToString, 26)
        End If
    End Sub

    Private Sub RadioButton27_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton27.CheckedChanged
        If RadioButton27.Checked = True Then
            RadioButtonCouleursMGO(RadioButton27.Tag.ToString, 27)
        End If
    End Sub

    Private Sub RadioButton28_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton28.CheckedChanged
        If RadioButton28.Checked = True Then
            RadioButtonCouleursMGO(RadioButton28.Tag.ToString, 28)
        End If
    End Sub

    Private Sub RadioButton29_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton29.CheckedChanged
        If RadioButton29.Checked = True Then
            RadioButtonCouleursMGO(RadioButton29.Tag.ToString, 29)
        End If
    End Sub

    Private Sub RadioButton30_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton30.CheckedChanged
        If RadioButton30.Checked = True Then
            RadioButtonCouleursMGO(RadioButton30.Tag.ToString, 30)
        End If
    End Sub

    Private Sub RadioButton31_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton31.CheckedChanged
        If RadioButton31.Checked = True Then
            RadioButtonCouleursMGO(RadioButton31.Tag.ToString, 31)
        End If
    End Sub

    Private Sub RadioButton32_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton32.CheckedChanged
        If RadioButton32.Checked = True Then
            RadioButtonCouleursMGO(RadioButton32.Tag.ToString, 32)
        End If
    End Sub

    Private Sub RadioButton33_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton33.CheckedChanged
        If RadioButton33.Checked = True Then
            RadioButtonCouleursMGO(RadioButton33.Tag.ToString, 33)
        End If
    End Sub

    Private Sub RadioButton34_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton34.CheckedChanged
        If RadioButton34.Checked = True Then
            RadioButtonCouleursMGO(RadioButton34.Tag.ToString, 34)
        End If
    End Sub

    Private Sub RadioButton36_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton36.CheckedChanged
        If RadioButton36.Checked = True Then
            RadioButtonCouleursMGO(RadioButton36.Tag.ToString, 36)
        End If
    End Sub

    Private Sub RadioButton37_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton37.CheckedChanged
        If RadioButton37.Checked = True Then
            RadioButtonCouleursMGO(RadioButton37.Tag.ToString, 37)
        End If
    End Sub

    Private Sub RadioButton38_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton38.CheckedChanged
        If RadioButton38.Checked = True Then
            RadioButtonCouleursMGO(RadioButton38.Tag.ToString, 38)
        End If
    End Sub

    Private Sub RadioButton39_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton39.CheckedChanged
        If RadioButton39.Checked = True Then
            RadioButtonCouleursMGO(RadioButton39.Tag.ToString, 39)
        End If
    End Sub

    Private Sub RadioButton40_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton40.CheckedChanged
        If RadioButton40.Checked = True Then
            RadioButtonCouleursMGO(RadioButton40.Tag.ToString, 40)
        End If
    End Sub

    Private Sub RadioButton41_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton41.CheckedChanged
        If RadioButton41.Checked = True Then
            RadioButtonCouleursMGO(RadioButton41.Tag.ToString, 41)
        End If
    End Sub

    Private Sub RadioButton42_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton42.CheckedChanged
        If RadioButton42.Checked = True Then
            RadioButtonCouleursMGO(RadioButton42.Tag.ToString, 42)
        End If
    End Sub

    Private Sub RadioButton43_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton43.CheckedChanged
        If RadioButton43.Checked = True Then
            RadioButtonCouleursMGO(RadioButton43.Tag.ToString, 43)
        End If
    End Sub

    Private Sub RadioButton44_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton44.CheckedChanged
        If RadioButton44.Checked = True Then
            RadioButtonCouleursMGO(RadioButton44.Tag.ToString, 44)
        End If
    End Sub

    Private Sub RadioButton45_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton45.CheckedChanged
        If RadioButton45.Checked = True Then
            RadioButtonCouleursMGO(RadioButton45.Tag.ToString, 45)
        End If
    End Sub

    Private Sub RadioButton46_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton46.CheckedChanged
        If RadioButton46.Checked = True Then
            RadioButtonCouleursMGO(RadioButton46.Tag.ToString, 46)
        End If
    End Sub

    Private Sub RadioButton47_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton47.CheckedChanged
        If RadioButton47.Checked = True Then
            RadioButtonCouleursMGO(RadioButton47.Tag.ToString, 47)
        End If
    End Sub

    Private Sub RadioButton48_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton48.CheckedChanged
        If RadioButton48.Checked = True Then
            RadioButtonCouleursMGO(RadioButton48.Tag.ToString, 48)
        End If
    End Sub

    Private Sub RadioButton49_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton49.CheckedChanged
        If RadioButton49.Checked = True Then
            RadioButtonCouleursMGO(RadioButton49.Tag.ToString, 49)
        End If
    End Sub

    ''' <summary>
    ''' From RadioButton50 on, the handlers carry no Handles clause. They run only if they are
    ''' attached with AddHandler; otherwise checking these buttons calls nothing.
    ''' </summary>
    Private Sub RadioButton50_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton50.Checked = True Then
            RadioButtonCouleursMGO(RadioButton50.Tag.ToString, 50)
        End If
    End Sub

    Private Sub RadioButton51_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton51.Checked = True Then
            RadioButtonCouleursMGO(RadioButton51.Tag.ToString, 51)
        End If
    End Sub

    Private Sub RadioButton52_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton52.Checked = True Then
            RadioButtonCouleursMGO(RadioButton52.Tag.ToString, 52)
        End If
    End Sub

    Private Sub RadioButton53_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton53.Checked = True Then
            RadioButtonCouleursMGO(RadioButton53.Tag.ToString, 53)
        End If
    End Sub

    Private Sub RadioButton54_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton54.Checked = True Then
            RadioButtonCouleursMGO(RadioButton54.Tag.ToString, 54)
        End If
    End Sub

    Private Sub RadioButton55_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton55.Checked = True Then
            RadioButtonCouleursMGO(RadioButton55.Tag.ToString, 55)
        End If
    End Sub

    Private Sub RadioButton56_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton56.Checked = True Then
            RadioButtonCouleursMGO(RadioButton56.Tag.ToString, 56)
        End If
    End Sub

    Private Sub RadioButton57_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton57.Checked = True Then
            RadioButtonCouleursMGO(RadioButton57.Tag.ToString, 57)
        End If
    End Sub

    Private Sub RadioButton58_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton58.Checked = True Then
            RadioButtonCouleursMGO(RadioButton58.Tag.ToString, 58)
        End If
    End Sub

    Private Sub RadioButton59_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton59.Checked = True Then
            RadioButtonCouleursMGO(RadioButton59.Tag.ToString, 59)
        End If
    End Sub

    ''' <summary>
    ''' Like the other unwired handlers, this one passes its Tag text and the number 60 once its
    ''' button becomes checked.
    ''' </summary>
    Private Sub RadioButton60_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RadioButton60.Checked = True Then
            RadioButtonCouleursMGO(RadioButton60.Tag.ToString, 60)
        End If
    End Sub

End Class
