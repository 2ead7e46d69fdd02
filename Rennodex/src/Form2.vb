' Lets the user pick one calculation through the radio buttons, choose variables in
' CheckedListBox1 and sometimes CheckedListBox2, and then either run ExecuterCalculateur or
' CalculerVoisinages before redisplaying the map through ReAfficherFenetreCarte. Each radio
' handler fills the lists with ListerVariablesDansCalculateur and moves Button1 and Button2 to the
' row that suits the visible panels. Button1_Click checks the choices against the selected option
' before any calculation runs. The handlers act on the controls of Fform2 rather than Me, and the
' form shares nNouvellesVariablesCalculateur and ControleBoutonPresser with other code.
' Form2_Shown sets the localized texts, sizes the form to Fform1 and shows option 11 only when a
' matching layer exists.
Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex._INITIALISATIONS
Imports System.Windows.Forms.Application
Public Class Form2

    ''' <summary>
    ''' Sizes the form to the full primary screen at the desktop origin and hides the parts that
    ''' only the option handlers reveal. Form2_Shown later replaces these bounds with those of
    ''' Fform1.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Dim ecran As Rectangle
        ' Rectangle is a structure, so the local can be used without New, and only its Height and
        ' Width are filled here.
        ecran.Height = Screen.PrimaryScreen.Bounds.Height
        ecran.Width = Screen.PrimaryScreen.Bounds.Width
        Me.SetDesktopLocation(0, 0)
        Me.SetBounds(0, 0, ecran.Width, ecran.Height)
        Me.BackColor = Color.White

        ' Panel1, Panel2 and Button1 stay hidden until a radio button handler shows the controls
        ' that its option needs.
        Panel1.Hide()
        Panel2.Hide()
        Button1.Hide()
    End Sub

    ''' <summary>
    ''' Returns, through its ByRef arguments, the offsets that centre a control horizontally and
    ''' place it one third of the way down the free vertical space of the form. The offsets are
    ''' negative when the control is larger than the form.
    ''' </summary>
    Private Sub CentrerControle(ByRef DecalageLargeur As Integer, ByRef DecalageHauteur As Integer, _
                                    ByVal LargeurControle As Integer, ByVal HauteurControle As Integer)

        Dim LargeurPanel As Integer = Me.Width
        Dim HauteurPanel As Integer = Me.Height
        ' The division yields a Double that is rounded when stored in the Integer, e.g. form
        ' 1200x900 and control 500x400 give (1200-500)/2 = 350 and (900-400)/3 = 166.67, rounded
        ' to 167.
        DecalageLargeur = (LargeurPanel - LargeurControle) / 2
        DecalageHauteur = (HauteurPanel - HauteurControle) / 3
    End Sub

    ''' <summary>
    ''' Validates the inputs required by whichever option is checked and leaves at the first failure
    ''' after a message, so nothing is computed or hidden. Option 11 then runs the neighbourhood
    ''' path, and every other option, including the case where no option is checked, runs
    ''' ExecuterCalculateur.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Choisir l'affichage de la fenêtre principale
        ' pour suivre les etapes du calculateur
        If Fform2.RadioButton1.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0328") & vbCr & vbCr & RechercheResource("T0329"), vbExclamation, "Rennodex")
                Exit Sub
            End If
        End If
        ' The growth-rate option requires one variable in each list and a period length in
        ' TextBox1.
        If Fform2.RadioButton2.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0330") & vbCr & vbCr & RechercheResource("T0331"), vbExclamation, "Rennodex")
                Exit Sub
            ElseIf Fform2.CheckedListBox2.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0332") & vbCr & vbCr & RechercheResource("T0331"), vbExclamation, "Rennodex")
                Exit Sub
            End If
            If Len(Fform2.TextBox1.Text) = 0 Then
                MsgBox(RechercheResource("T0333") & vbCr & vbCr & RechercheResource("T0334"), vbExclamation, "Rennodex")
                Exit Sub
            ElseIf Calculateur.VerifierValeurNumeriqueSaisie(Fform2.TextBox1.Text) = False Or Val(Fform2.TextBox1.Text) <= 0 Then
                MsgBox(RechercheResource("T0335") & vbCr & vbCr & RechercheResource("T0336"), vbExclamation, "Rennodex")
                Exit Sub
            End If
        End If
        If Fform2.RadioButton3.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0328") & vbCr & vbCr & RechercheResource("T0329"), vbExclamation, "Rennodex")
                Exit Sub
            End If
        End If
        If Fform2.RadioButton4.Checked = True Or Fform2.RadioButton5.Checked = True _
         Or Fform2.RadioButton6.Checked = True Or Fform2.RadioButton7.Checked = True _
         Or Fform2.RadioButton8.Checked = True Or Fform2.RadioButton9.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0328") & vbCr & vbCr & RechercheResource("T0329"), vbExclamation, "Rennodex")
                Exit Sub
            End If
        End If
        ' On this path the form is hidden and Fform1 activated before the computation. The other
        ' path computes first and hides afterwards.
        If Fform2.RadioButton11.Checked = True Then
            If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Then
                MsgBox(RechercheResource("T0328") & vbCr & vbCr & RechercheResource("T0329"), vbExclamation, "Rennodex")
                Exit Sub
            End If
            ' Reset before the computation so that the value passed to ReAfficherFenetreCarte, and
            ' used for the selection below, is only what this run leaves in it.
            nNouvellesVariablesCalculateur = 0
            Fform2.Hide()
            Fform1.PictureBox3.Hide()
            Fform1.Activate()
            CalculerVoisinages()
            ReAfficherFenetreCarte(nNouvellesVariablesCalculateur)
            Try
                ' Selects the entry n places from the end, e.g. 12 items with 3 new gives index 9,
                ' and a negative result is clamped to 0.
                Dim s As Long = Fform1.ListBox1.Items.Count - nNouvellesVariablesCalculateur
                If s < 0 Then s = 0
                ' The empty Catch discards the error that SetSelected raises for an index outside
                ' the list, such as index 0 on an empty list.
                Fform1.ListBox1.SetSelected(s, True)
            Catch
            End Try
        Else
            ' Option 10 needs a choice in both lists. It is the only option handled here, because
            ' options 1 to 9 were already checked above.
            If Fform2.RadioButton10.Checked = True Then
                If Fform2.CheckedListBox1.CheckedItems.Count <= 0 Or Fform2.CheckedListBox2.CheckedItems.Count <= 0 Then
                    MsgBox(RechercheResource("T0328") & vbCr & vbCr & RechercheResource("T0329"), vbExclamation, "Rennodex")
                    Exit Sub
                End If
            End If
            ' Set to zero before ExecuterCalculateur so that ReAfficherFenetreCarte receives only
            ' the count left by this run.
            nNouvellesVariablesCalculateur = 0
            ExecuterCalculateur()
            ReAfficherFenetreCarte(nNouvellesVariablesCalculateur)
            Fform2.Hide()
            ' Gives the message loop a turn so that hiding the form is painted before the handler
            ' returns.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Cancel path: redraws the map with zero new variables and hides the form without computing
    ''' anything.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ReAfficherFenetreCarte(0)
        Fform2.Hide()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Unchecks every item. For an empty list the range 0 To -1 runs no iteration, and the Long
        ' index is converted implicitly for SetItemChecked.
        For s As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
            Fform2.CheckedListBox1.SetItemChecked(s, False)
        Next s
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' Checks every item in the same way. RadioButton2 hides this button because its mode
        ' allows only one checked item.
        For s As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
            Fform2.CheckedListBox1.SetItemChecked(s, True)
        Next s
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Validates every control in Panel3 in two passes: all must pass the numeric check first, then
    ''' all must be above zero. A control failing both therefore shows the T0340 message and not
    ''' T0341.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Fform2.Label6.Hide()
        ' on verifie si plusieurs valeurs ont ete saisies pour chacune des categories
        For Each Tb As Object In Fform2.Panel3.Controls
            ' Tb is typed Object, so its text property is resolved late at run time.
            If Calculateur.VerifierValeurNumeriqueSaisie(Tb.text) = False Then
                Fform2.Label6.Text = RechercheResource("T0340")
                Fform2.Label6.Show()
                Beep()
                Exit Sub
            End If
        Next Tb
        ' on verifie si une valeur au moins a ete saisie pour chacune des categories
        For Each Tb As Object In Fform2.Panel3.Controls
            If Val(Tb.text) <= 0 Then
                Fform2.Label6.Text = RechercheResource("T0341")
                Fform2.Label6.Show()
                Beep()
                Exit Sub
            End If
        Next Tb
        Fform2.Label6.Hide()
        ' Success is reported only through ControleBoutonPresser = 1. Button6 sets 2 instead.
        ControleBoutonPresser = 1
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Hides GroupBox3 for Panel4, unchecks RadioButton3 and records the choice as
    ''' ControleBoutonPresser = 2.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Fform2.GroupBox3.Hide()
        Fform2.Panel4.Show()
        Fform2.RadioButton3.Checked = False
        Fform2.Button2.Show()
        ControleBoutonPresser = 2
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        ' permet de ne choisir qu'un item ; on utilise cette boucle For car setitemchecked provoque a nouveau cet evenement
        If Fform2.RadioButton2.Checked = True Then
            ' SelectedIndex is -1 when no item is selected, in which case the loop below leaves
            ' every item unchecked.
            Dim I As Long = Fform2.CheckedListBox1.SelectedIndex
            For Each Item As Long In Fform2.CheckedListBox1.CheckedIndices()
                If I = Item Then Exit For
            Next Item
            ' Rewrites the check state of every item, so that only the selected index remains
            ' checked, e.g. selecting item 2 of 5 unchecks 0, 1, 3 and 4.
            For L As Long = 0 To Fform2.CheckedListBox1.Items.Count - 1
                If L = I Then
                    Fform2.CheckedListBox1.SetItemChecked(L, True)
                Else
                    Fform2.CheckedListBox1.SetItemChecked(L, False)
                End If
            Next L
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies the same single-choice rule to CheckedListBox2 for options 1, 2 and 10, the options
    ''' that show Panel2.
    ''' </summary>
    Private Sub CheckedListBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox2.SelectedIndexChanged
        ' permet de ne choisir qu'un item ; on utilise cette boucle For car setitemchecked provoque a nouveau cet evenement
        If Fform2.RadioButton1.Checked = True Or Fform2.RadioButton2.Checked = True _
         Or Fform2.RadioButton10.Checked = True Then
            Dim I As Long = Fform2.CheckedListBox2.SelectedIndex
            For Each Item As Long In Fform2.CheckedListBox2.CheckedIndices()
                If I = Item Then Exit For
            Next Item
            For L As Long = 0 To Fform2.CheckedListBox2.Items.Count - 1
                If L = I Then
                    Fform2.CheckedListBox2.SetItemChecked(L, True)
                Else
                    Fform2.CheckedListBox2.SetItemChecked(L, False)
                End If
            Next L
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires when the button is checked and when it is unchecked, so the Else branch
    ''' restores the shared layout when another option takes over.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Fform2.RadioButton1.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            ' variables a. etre calculees                        
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            ' This final value right-aligns Button2 with the list, e.g. list Right 400 and button
            ' Width 75 give Left 325.
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Label2.Text = RechercheResource("T0337")
            Fform2.Label2.Refresh()
            Fform2.Panel2.Show() ' CheckedListBox2
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The growth-rate option shows both lists and Panel1 for the period length read by
    ''' Button1_Click. CheckedListBox1 becomes single-choice through its SelectedIndexChanged
    ''' handler.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Fform2.RadioButton2.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0338")
            Fform2.Label1.Refresh()
            Fform2.Label2.Text = RechercheResource("T0339")
            Fform2.Label2.Refresh()
            Fform2.Panel2.Show()
            Fform2.Panel1.Show()
            Fform2.Button1.Show()
            ' Check-all is hidden because the single-choice rule allows only one checked item in
            ' CheckedListBox1.
            Fform2.Button4.Hide()
        Else
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide() ' CheckedListBox2
            Fform2.Panel1.Hide() ' Textbox
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            ' Check-all is restored when the option is left, since the other options allow several
            ' items.
            Fform2.Button4.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        ' Unlike the other options, the lists are refilled here when the button is unchecked as
        ' well as when it is checked.
        ListerVariablesDansCalculateur("TypeQuantité")
        If Fform2.RadioButton3.Checked = True Then
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            ' Panel1 is shown and then hidden a few lines below, so it ends hidden, while the
            ' clear-all and check-all buttons end visible.
            Fform2.Panel1.Show()
            Fform2.Button1.Show()
            Fform2.Button3.Show()
            Fform2.Button4.Show()
            Fform2.Panel1.Hide()
            Fform2.GroupBox3.Hide()
        Else
            ' GroupBox3 ends hidden in both branches.
            Fform2.GroupBox3.Hide()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Option 4 uses one list. Both branches place the buttons on row 160, hide Panel2 and show
    ''' Button1, so the layout is the same whether the option is gained or lost.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If Fform2.RadioButton4.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same layout as option 4 for option 5, with the quantity variables listed when it becomes
    ''' checked.
    ''' </summary>
    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If Fform2.RadioButton5.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same layout as option 4 for option 6. Button1_Click applies the one-item-minimum rule to it.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If Fform2.RadioButton6.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same layout as option 4 for option 7, with Panel2 hidden in both branches.
    ''' </summary>
    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        If Fform2.RadioButton7.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same layout as option 4 for option 8. Its Else branch shows Button1, as its Then branch
    ''' does.
    ''' </summary>
    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        If Fform2.RadioButton8.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Option 10 mirrors option 1: row 312 and Panel2 with the Label2 text T0337. Button1_Click
    ''' requires a choice in both lists, and CheckedListBox2 is single-choice.
    ''' </summary>
    Private Sub RadioButton10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged
        If Fform2.RadioButton10.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Label2.Text = RechercheResource("T0337")
            Fform2.Label2.Refresh()
            Fform2.Panel2.Show()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 312
            Fform2.Button2.Top = 312
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub RadioButton11_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton11.CheckedChanged

        If Fform2.RadioButton11.Checked = True Then
            ' This option lists variables of type "TypeRapport" instead of "TypeQuantité".
            ' Form2_Shown hides it unless a matching layer was found.
            ListerVariablesDansCalculateur("TypeRapport")
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        Else
            Fform2.Button1.Top = 160
            Fform2.Button2.Top = 160
            Fform2.Button2.Left = 149
            Fform2.Button1.Left = Fform2.CheckedListBox1.Left
            Fform2.Button2.Left = Fform2.CheckedListBox1.Right - Fform2.Button2.Width
            Fform2.Panel2.Hide()
            Fform2.Label1.Text = RechercheResource("T0248")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' "All the indices": the quantity variables are listed, as for each specialisation index.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        ' There is no Else branch, so unchecking this option leaves the buttons at row 180 until
        ' the newly checked option moves them, and Button1.Left is not changed here.
        If Fform2.RadioButton9.Checked = True Then
            ListerVariablesDansCalculateur("TypeQuantité")
            Fform2.Button1.Top = 180
            Fform2.Button2.Top = 180
            Fform2.Button2.Left = 183
            Fform2.Label1.Text = RechercheResource("R178")
            Fform2.Label1.Refresh()
            Fform2.Panel2.Hide()
            Fform2.Button1.Show()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub TextBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseClick
        ' sender is bound late, so the call reaches the SelectAll of the clicked TextBox1, and a
        ' click selects the whole entry for retyping.
        sender.SelectAll()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs both when the form is shown and when it is hidden, and shows GroupBox1 each time.
    ''' </summary>
    Private Sub Form2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Fform2.GroupBox1.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Sets the localized texts, fits the form to the bounds of Fform1, centres GroupBox1 and
    ''' decides whether option 11 and its controls are offered.
    ''' </summary>
    Private Sub Form2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ToolTip1.SetToolTip(Button3, RechercheResource("T1064"))
        ToolTip1.SetToolTip(Button4, RechercheResource("T1065"))

        Button1.Text = RechercheResource("T0087")
        Button2.Text = RechercheResource("T0093")
        Button5.Text = RechercheResource("T0087")
        Button6.Text = RechercheResource("T0093")
        GroupBox1.Text = RechercheResource("T0025")
        GroupBox2.Text = RechercheResource("T0087") & "..."
        GroupBox3.Text = RechercheResource("T0317")
        Label1.Text = RechercheResource("T0248")
        Label5.Text = RechercheResource("T0318") ' "longueur de la période"
        Label8.Text = RechercheResource("T0554")

        RadioButton1.Text = RechercheResource("T0319") ' "Pourcentages"
        RadioButton2.Text = RechercheResource("T0321") ' "Taux de variation géométrique"
        RadioButton3.Text = RechercheResource("T0322") ' "Indice de concentration de Gini"
        RadioButton4.Text = RechercheResource("T0323") ' "spécialisation"
        RadioButton5.Text = RechercheResource("T0324") ' "spécialisation de Isard"
        RadioButton6.Text = RechercheResource("T0325") ' "spécialisation euclidien"
        RadioButton7.Text = RechercheResource("T0326") ' "specialisation du khi 2"
        RadioButton8.Text = RechercheResource("T0327") ' "diversification selon l'entropie"
        RadioButton10.Text = RechercheResource("T0320") ' distances à un pourcentage moyen
        RadioButton11.Text = RechercheResource("T0556")
        RadioButton9.Text = RechercheResource("R268") ' tous les indices de spécialisation

        ' These bounds replace the full-screen bounds set in the constructor, so the form covers
        ' exactly the area of Fform1.
        Me.SetDesktopLocation(Fform1.Left, Fform1.Top)
        Me.SetBounds(Fform1.Left, Fform1.Top, Fform1.Width, Fform1.Height)

        ' The height is fixed before centring because CentrerControle uses it to compute the
        ' vertical offset.
        GroupBox1.Height = 400
        Dim decalageLargeurcontrole As Integer
        Dim decalageHauteurcontrole As Integer
        CentrerControle(decalageLargeurcontrole, decalageHauteurcontrole, _
                        GroupBox1.Width, GroupBox1.Height)
        GroupBox1.Left = decalageLargeurcontrole
        GroupBox1.Top = decalageHauteurcontrole

        ' This is only the starting position, since each radio handler moves Button2 again.
        Button2.Left = 341
        Button2.Top = 360

        ' voisins
        Dim NumFondAITiquette As Long = 0

        ' Scans layers 1 to NumCalquesAI and keeps the index of the last one whose name ends in
        ' ".S", compared in upper case, and whose MatchData is 1.
        For I As Long = 1 To NumCalquesAI
            ' InStr returns the first occurrence, so the test holds only when that occurrence is
            ' the last two characters, e.g. "ZONES.S" (length 7, found at 6) matches while
            ' "X.SUD.S" (found at 2) does not.
            If InStr(1, UCase(FondAI(I).NomCalqueAI), ".S", vbBinaryCompare) = Len(FondAI(I).NomCalqueAI) - 1 AndAlso FondAI(I).MatchData = 1 Then
                NumFondAITiquette = I
            End If
        Next I
        ' Index 0 means no layer matched, so option 11, NumericUpDown1, Label8 and Label7 are
        ' hidden.
        If NumFondAITiquette = 0 Then
            RadioButton11.Hide()
            NumericUpDown1.Hide()
            Label8.Hide()
            Label7.Hide()
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
