''' <summary>
''' Drives the calculator dialog: a set of radio buttons picks a calculation mode, and each mode's
''' CheckedChanged handler fills the variable lists through ListerVariablesDansCalculateur and moves
''' panels and buttons into that mode's layout. Button1 checks that the list selections and TextBox1
''' fit the chosen mode, then runs ExecuterCalculateur, or CalculerVoisinages for the neighbourhood
''' mode. Both paths end by passing the shared counter nNouvellesVariablesCalculateur, reset to zero
''' beforehand, to ReAfficherFenetreCarte. Event handlers reach controls through Fform2, while the
''' constructor and the Shown handler use this instance's own controls. Button5 and Button6 record
''' their outcome in the shared flag ControleBoutonPresser.
''' </summary>
Public Class Form2

    ' FORM CALCULER

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Only Height and Width of this Rectangle are filled; its X and Y stay at their default of
        ' zero and are never read.
        Dim DimensionsEcran As Rectangle
        DimensionsEcran.Height = Screen.PrimaryScreen.Bounds.Height
        DimensionsEcran.Width = Screen.PrimaryScreen.Bounds.Width

        ' The form first covers the whole primary screen from its top-left corner. Form2_Shown
        ' later replaces these bounds with those of Fform1.
        SetDesktopLocation(0, 0)
        Me.SetBounds(0, 0, DimensionsEcran.Width, DimensionsEcran.Height)
        Me.BackColor = Color.White

        ' The panels and the calculate button stay hidden until a mode's CheckedChanged handler
        ' shows the parts that mode needs.
        Panel1.Hide()
        Panel2.Hide()
        Button1.Hide()

    End Sub

    ''' <summary>
    ''' Returns through its two ByRef arguments the left and top offsets that place a control of the
    ''' given size within the form. Form2_Shown calls it to position GroupBox1.
    ''' </summary>
    Private Sub CentrerControle(ByRef DecalageLargeur As Integer, ByRef DecalageHauteur As Integer, ByVal LargeurControle As Integer, ByVal HauteurControle As Integer)
        ' *targeting cadre écran

        Dim LargeurFormulaire, HauteurFormulaire As Integer

        ' The outer size of the form, borders and title bar included, is measured, not its client
        ' area.
        LargeurFormulaire = Me.Width()
        HauteurFormulaire = Me.Height()

        ' The division gives a Double that is rounded on assignment to the Integer argument. For
        ' example, a 1000-wide form and a 401-wide control give 599 / 2 = 299.5, stored as 300.
        DecalageLargeur = (LargeurFormulaire - LargeurControle) / 2 ' permet de centrer le cadre

        ' Dividing the spare height by 3 rather than 2 places the control above the vertical
        ' centre. An 800-high form and a 400-high group box give 400 / 3 = 133.33, stored as 133.
        DecalageHauteur = (HauteurFormulaire - HauteurControle) / 3 ' permet de centrer le cadre

    End Sub

    ''' <summary>
    ''' Validates the selections for whichever mode is checked, stopping with a message at the first
    ''' failure, then runs the calculation. When no mode radio button is checked, no check applies
    ''' and the code goes straight to ExecuterCalculateur.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        ' Modes 1, 3, 4 to 9, 10 and 11 need at least one variable checked in CheckedListBox1, and
        ' each gets the same pair of messages.
        If Fform2.RadioButton1.Checked = True Or Fform2.RadioButton10.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R269") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R270"), vbExclamation)
                Exit Sub
            End If
        End If

        ' The ratio mode needs a numerator in CheckedListBox1, a denominator in CheckedListBox2
        ' and a non-empty TextBox1, checked in that order.
        If Fform2.RadioButton2.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R271") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R272"), vbExclamation)
                Exit Sub
            ElseIf Fform2.CheckedListBox2.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R273") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R272"), vbExclamation)
                Exit Sub
            ElseIf Len(Fform2.TextBox1.Text) = 0 Then
                MsgBox(RechercheResource("R274") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R275"), vbExclamation)
                Exit Sub
            ElseIf Calculateur.VerifierValeurNumeriqueSaisie(Fform2.TextBox1.Text) = False Or Val(Fform2.TextBox1.Text) <= 0 Then
                MsgBox(RechercheResource("R276") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R277"), vbExclamation)
                Exit Sub
            Else
                ' aucun pb
            End If
        End If

        If Fform2.RadioButton3.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R269") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R270"), vbExclamation)
                Exit Sub
            End If
        End If

        ' In this line = binds tighter than Or, so only RadioButton9 is compared with True. The
        ' result is still true when any of the six buttons is checked.
        If Fform2.RadioButton4.Checked Or Fform2.RadioButton5.Checked Or Fform2.RadioButton6.Checked Or Fform2.RadioButton7.Checked Or Fform2.RadioButton8.Checked Or Fform2.RadioButton9.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R269") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R270"), vbExclamation)
                Exit Sub
            End If
        End If

        ' The neighbourhood mode takes its own path and always leaves through the Exit Sub below,
        ' so it never reaches ExecuterCalculateur.
        If Fform2.RadioButton11.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("R269") _
                & vbCrLf & vbCrLf _
                & RechercheResource("R270"), vbExclamation)
                Exit Sub
            Else
                ' The counter is zeroed before CalculerVoisinages, so the value then passed to
                ' ReAfficherFenetreCarte is whatever that run leaves in it.
                nNouvellesVariablesCalculateur = 0

                'calculer les voisinages en modifiant le fichier point centroides
                Fform2.Hide()
                ' The dialog and PictureBox3 are hidden and Fform1 is brought forward before the
                ' neighbourhood calculation runs.
                Fform1.PictureBox3.Hide()
                Fform1.Activate()
                ' on calcule les voisinages
                CalculerVoisinages()

                ' on réaffiche tout
                ReAfficherFenetreCarte(nNouvellesVariablesCalculateur)

                ' After the redisplay, the first of the new entries at the end of Fform1.ListBox1
                ' is selected. Any exception from SetSelected is swallowed, so a failed selection
                ' never interrupts the click.
                Try
                    Dim ivariablee As Long
                    ' With 12 items of which 3 are new, the index is 12 - 3 = 9. A negative result
                    ' is clamped to 0.
                    ivariablee = Fform1.ListBox1.Items.Count - nNouvellesVariablesCalculateur
                    If ivariablee < 0 Then
                        ivariablee = 0
                    End If
                    ' When the counter is 0, the index equals Items.Count, which is past the last
                    ' item; the empty Catch then absorbs the exception.
                    Fform1.ListBox1.SetSelected(ivariablee, True)
                Catch

                End Try

            End If
            Exit Sub
        End If

        ' Same reset as the neighbourhood path, so the redisplay counts only the variables added
        ' by this calculation.
        nNouvellesVariablesCalculateur = 0

        ' calcul

        ExecuterCalculateur()

        ' The dialog is hidden only after the map window has been rebuilt with the new variable
        ' count.
        ReAfficherFenetreCarte(nNouvellesVariablesCalculateur)


        Fform2.Hide()

    End Sub

    ''' <summary>
    ''' In mode 1, Panel2 is shown under the main list, and Button1 and Button2 drop to 360 to make
    ''' room for it. Unchecking restores the 180 layout and hides Panel2.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        If Fform2.RadioButton1.Checked = True Then


            ListerVariablesDansCalculateur("TypeQuantité")

            ' Button2.Left is set to 183 in every mode change, which moves it away from the 341
            ' set in Form2_Shown.
            Fform2.Button1.Top = 360
            Fform2.Button2.Top = 360
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Label2.Text = RechercheResource("R278") ' la variable à calculer en pourcentages ?
            Fform2.Label2.Refresh()

            Fform2.Panel2.Show()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            ' CheckedChanged also fires when this button loses its check, so this branch puts back
            ' the compact layout.
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183


            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' The ratio mode shows both Panel1 and Panel2 and hides Button4, because CheckedListBox1 holds
    ''' only one checked numerator in this mode.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        If Fform2.RadioButton2.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 360
            Fform2.Button2.Top = 360
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R279") ' "variables de numérateur "
            Fform2.Label1.Refresh()

            Fform2.Label2.Text = RechercheResource("R280") ' "la (les) variable(s) de dénominateur ?"
            Fform2.Label2.Refresh()

            Fform2.Panel2.Show()

            ' Panel1 is shown only in this mode; the Else branch hides it again.
            Fform2.Panel1.Show()

            Fform2.Button1.Show()
            ' Checking every item would break the single-selection rule that
            ' CheckedListBox1_SelectedIndexChanged applies in this mode.
            Fform2.Button4.Hide()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()
            Fform2.Panel1.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Button4.Show()

        End If

    End Sub

    ''' <summary>
    ''' Cancels: the map is redrawn with 0 as the count of new variables, then the dialog is hidden
    ''' without calculating.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' on recalcule l'affichage sans tenir compte des nouvelles variables
        ReAfficherFenetreCarte(0)

        Fform2.Hide()

    End Sub

    ''' <summary>
    ''' In modes 1, 2 and 10, CheckedListBox2 acts as a single choice. With five items and item 2
    ''' selected, only item 2 stays checked.
    ''' </summary>
    Private Sub CheckedListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox2.SelectedIndexChanged
        Dim iselection As Long

        ' In the other modes, CheckedListBox2 keeps whatever checks the user makes.
        If Fform2.RadioButton1.Checked = True Or Fform2.RadioButton2.Checked = True Or Fform2.RadioButton10.Checked = True Then

            iselection = Fform2.CheckedListBox2.SelectedIndex
            For Each ichector As Long In Fform2.CheckedListBox2.CheckedIndices
                If iselection = ichector Then Exit For
            Next ichector

            ' Every item is rewritten. When SelectedIndex is -1, no index matches, so every item
            ' ends up unchecked.
            For iivariable As Long = 0 To Fform2.CheckedListBox2.Items.Count - 1
                If iivariable = iselection Then
                    Fform2.CheckedListBox2.SetItemChecked(iivariable, True)
                Else
                    Fform2.CheckedListBox2.SetItemChecked(iivariable, False)
                End If
            Next iivariable
        End If

    End Sub

    '**********************************************************************
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        ' Enforces one checked item in CheckedListBox1, but only while RadioButton2 is checked.
        Dim iselection As Long

        If Fform2.RadioButton2.Checked = True Then

            iselection = Fform2.CheckedListBox1.SelectedIndex
            For Each ichector As Long In Fform2.CheckedListBox1.CheckedIndices
                If iselection = ichector Then Exit For
            Next ichector

            ' The loop checks the selected index and unchecks all the others, so clicking a second
            ' numerator replaces the first.
            For iivariable As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
                If iivariable = iselection Then
                    Fform2.CheckedListBox1.SetItemChecked(iivariable, True)
                Else
                    Fform2.CheckedListBox1.SetItemChecked(iivariable, False)
                End If
            Next iivariable

        End If

    End Sub

    ''' <summary>
    ''' Unchecks every entry of CheckedListBox1; Button4 does the reverse.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For iivariable As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
            Fform2.CheckedListBox1.SetItemChecked(iivariable, False)
        Next iivariable

    End Sub

    ''' <summary>
    ''' Checks every entry of CheckedListBox1. The ratio mode hides this button.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        For iivariable As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
            Fform2.CheckedListBox1.SetItemChecked(iivariable, True)
        Next iivariable

    End Sub

    ''' <summary>
    ''' ListerVariablesDansCalculateur runs here on both check and uncheck, unlike the other mode
    ''' handlers, which call it only when checked.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged

        ' Lists variables of type "TypeQuantité", as do all modes except RadioButton11.
        ListerVariablesDansCalculateur("TypeQuantité")

        If Fform2.RadioButton3.Checked = True Then

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel1.Show()

            Fform2.Button1.Show()
            Fform2.Button3.Show()
            Fform2.Button4.Show()
            Fform2.Panel1.Hide()
            Fform2.GroupBox3.Hide()

        Else
            Fform2.GroupBox3.Hide()

        End If

    End Sub

    ''' <summary>
    ''' Validates every control in Panel3 in two passes, so a non-numeric entry is reported before a
    ''' value that is zero or negative.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim sTextBox As Object

        Fform2.Label6.Hide()

        ' The controls are held as Object, so the Text property is read late-bound on each one.
        Dim lesControles As Object = Fform2.Panel3.Controls

        ' The first control that fails the numeric check shows its message in Label6, beeps and
        ' ends the handler, leaving ControleBoutonPresser unchanged.
        For Each sTextBox In lesControles
            If VerifierValeurNumeriqueSaisie(sTextBox.text) = False Then
                Fform2.Label6.Text = RechercheResource("R281")
                Fform2.Label6.Show()
                Beep()
                Exit Sub
            End If
        Next sTextBox

        ' Val of "0" or "-3" is 0 or less, so such entries are refused here.
        For Each sTextBox In lesControles
            If Val(sTextBox.text) <= 0 Then
                Fform2.Label6.Text = RechercheResource("R282")
                Fform2.Label6.Show()
                Beep()
                Exit Sub
            End If
        Next sTextBox

        Fform2.Label6.Hide()
        ' The value 1 marks that the Panel3 entries passed both checks; Button6 sets 2 instead.
        ControleBoutonPresser = 1

    End Sub

    ''' <summary>
    ''' Closes GroupBox3, shows Panel4, clears the RadioButton3 mode and records 2 in
    ''' ControleBoutonPresser.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Fform2.GroupBox3.Hide()
        Fform2.Panel4.Show()
        ' Unchecking raises RadioButton3_CheckedChanged, which reaches its Else branch and hides
        ' GroupBox3 again.
        Fform2.RadioButton3.Checked = False
        Fform2.Button2.Show()
        ControleBoutonPresser = 2

    End Sub

    ''' <summary>
    ''' Modes 4 to 9 share one layout: buttons at 180, Panel2 hidden and Button1 visible, in both
    ''' the checked and the unchecked branch.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If Fform2.RadioButton4.Checked = True Then

            ' The variable list is filled only when the mode becomes checked, not when it loses
            ' its check.
            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            ' Unlike modes 1, 2 and 10, this Else branch also shows Button1, so the button stays
            ' visible after switching away.
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()


            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If

    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If Fform2.RadioButton5.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()


            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()


            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If

    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If Fform2.RadioButton6.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If

    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        If Fform2.RadioButton7.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")


            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183


            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If

    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        If Fform2.RadioButton8.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")


            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()


            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If

    End Sub

    Private Sub RadioButton9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        If Fform2.RadioButton9.Checked = True Then

            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If


    End Sub

    ''' <summary>
    ''' Mode 10 uses the same layout as mode 1, with Panel2 shown and the buttons at 360.
    ''' Button1_Click validates it with mode 1's rule.
    ''' </summary>
    Private Sub RadioButton10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged

        ' fev 2013
        If Fform2.RadioButton10.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")

            Fform2.Button1.Top = 360
            Fform2.Button2.Top = 360
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Label2.Text = RechercheResource("R278") ' la variable à calculer en pourcentages ?
            Fform2.Label2.Refresh()

            Fform2.Panel2.Show()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183


            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Runs on both showing and hiding, so GroupBox1 is visible again whenever the dialog
    ''' reappears.
    ''' </summary>
    Private Sub Form2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' pour les controles cachés : form2.Visible = True
        ' pour les controles visibles  : form2.Hide() ou form2.Visible = False

        Fform2.GroupBox1.Show()


    End Sub

    ''' <summary>
    ''' Selects the whole text on a click, so typing replaces the previous value instead of
    ''' appending to it.
    ''' </summary>
    Private Sub TextBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseClick
        ' 27/06/2008

        sender.SelectAll()

    End Sub


    ''' <summary>
    ''' Each time the dialog is shown, it reloads control texts from RechercheResource, matches
    ''' Fform1's position and size, centres GroupBox1 and decides whether the neighbourhood option
    ''' is offered.
    ''' </summary>
    Private Sub Form2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ToolTip1.SetToolTip(Button3, RechercheResource("RToolTip035"))
        ToolTip1.SetToolTip(Button4, RechercheResource("RToolTip036"))

        Button1.Text = RechercheResource("R062")
        Button2.Text = RechercheResource("R071")
        Button5.Text = RechercheResource("R062")
        Button6.Text = RechercheResource("R071")

        GroupBox1.Text = RechercheResource("MenuItem8") ' Calculateur
        GroupBox2.Text = RechercheResource("R062") & "..." ' calculer      
        GroupBox3.Text = RechercheResource("R257")

        Label1.Text = RechercheResource("R178")
        Label5.Text = RechercheResource("R258")
        Label8.Text = RechercheResource("R539") ' voisin(s)

        RadioButton1.Text = RechercheResource("R259")
        RadioButton2.Text = RechercheResource("R261")
        RadioButton3.Text = RechercheResource("R262")
        RadioButton4.Text = RechercheResource("R263")
        RadioButton5.Text = RechercheResource("R264")
        RadioButton6.Text = RechercheResource("R265")
        RadioButton7.Text = RechercheResource("R266")
        RadioButton8.Text = RechercheResource("R267")
        RadioButton9.Text = RechercheResource("R268")
        RadioButton10.Text = RechercheResource("R260")
        RadioButton11.Text = RechercheResource("R541") ' Voisinages


        ' idem le programme d'agrandissement principal
        Me.SetDesktopLocation(Fform1.left, Fform1.top)
        ' These bounds replace the full-screen bounds set in the constructor.
        Me.SetBounds(Fform1.left, Fform1.top, Fform1.width, Fform1.height)


        '  *** CENTER THE GROUPBOX1
        GroupBox1.Height = 400


        ' GroupBox1 gets its fixed height of 400 before centring, so the offsets are computed from
        ' the final size.
        Dim DeplacementGauche, DeplacementHaut As Integer

        ' The offsets come back through the ByRef arguments of CentrerControle.
        CentrerControle(DeplacementGauche, DeplacementHaut, GroupBox1.Width, GroupBox1.Height)

        GroupBox1.Left = DeplacementGauche
        GroupBox1.Top = DeplacementHaut

        Button2.Left = 341
        Button2.Top = 360

        ' on teste s'il existe un calque vem (mentions dessus)
        Dim iiCalqueVEM As Long = 0
        ' Walks FondAI from index 1 to NumCalquesAI and keeps the last layer whose upper-cased
        ' name has its first ".S" as its final two characters and whose MatchData is 1.
        For iicalque As Long = 1 To NumCalquesAI
            ' For "ZONE.S", of length 6, InStr gives 5, which equals 6 - 1, so it matches.
            ' "A.SB.S" gives 2, not 5, and an empty name gives 0 against -1, so neither matches.
            If InStr(1, UCase(FondAI(iicalque).NomCalqueAI), ".S") = Len(FondAI(iicalque).NomCalqueAI) - 1 Then
                If FondAI(iicalque).MatchData = 1 Then
                    iiCalqueVEM = iicalque
                End If
            End If
        Next iicalque

        ' With no such layer, the neighbourhood radio button, its NumericUpDown1 and both labels
        ' are hidden. Once hidden here, nothing in this form shows them again.
        If iiCalqueVEM = 0 Then ' on masque une des options
            RadioButton11.Hide()
            NumericUpDown1.Hide()
            Label8.Hide()
            Label7.Hide()
        End If

    End Sub

    ''' <summary>
    ''' The neighbourhood mode lists variables of type "TypeRapport" instead of "TypeQuantité" and
    ''' uses the compact layout with buttons at 180.
    ''' </summary>
    Private Sub RadioButton11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged

        If Fform2.RadioButton11.Checked = True Then

            ' Only the list type differs from modes 4 to 9; the layout in both branches matches
            ' theirs.
            ListerVariablesDansCalculateur("TypeRapport")


            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        Else
            ' on met par défaut

            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183

            Fform2.Panel2.Hide()

            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()

            Fform2.Panel2.Hide()

            Fform2.Button1.Show()

        End If


    End Sub

End Class
