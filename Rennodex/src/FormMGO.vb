' Sets up a localized window, keeps its inner panels in step with the user's resizing, and
' restores the main form's state when it closes. On load it translates the control texts through
' RechercheResource, sizes and places the window, lists the nominal variables, records a first
' undo snapshot and saves the window geometry in shared variables. ResizeBegin and ResizeEnd work
' as a pair through the shared YaResizeBeginMGO flag and the WindowGrow field. On closing, the
' form runs its cleanup routines, re-enables the main form's menus, clears the search and geometry
' state, and disposes itself.
Partial Public Class FormMGO
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton134 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton135 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton136 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton137 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton138 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton139 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton140 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton141 As System.Windows.Forms.RadioButton

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Holds the width at the start of a resize, and after ResizeEnd the width change instead; for
    ''' example, going from 800 to 950 leaves 150.
    ''' </summary>
    Public WindowGrow As Integer

    ''' <summary>
    ''' The flag lets ResizeEnd act only after a matching ResizeBegin.
    ''' </summary>
    Private Sub FormMGO_ResizeBegin(sender As Object, e As EventArgs) Handles MyBase.ResizeBegin
        YaResizeBeginMGO = True
        WindowGrow = Width
    End Sub
    Private Sub FormMGO_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        If YaResizeBeginMGO = True Then
            Try
                ' A negative delta makes the panels shrink by the same amount.
                WindowGrow = Width - WindowGrow
                Panel1.Width += WindowGrow
                Panel4.Width += WindowGrow
                GroupBox2.Width += WindowGrow
                Label6.Width += WindowGrow
                ' This uses the same 45-pixel bottom margin as Load, so Panel1 keeps filling the
                ' window.
                Panel1.Height = Me.Height - Panel1.Top - 45
                ' The drawing is redone only after the panels have their new sizes, and any
                ' exception in this block is ignored.
                TracerMGO(HauteurCarreMGO, "Ecran")
            Catch
            End Try
        End If
        ' The flag is cleared even when the adjustments fail, so a later ResizeEnd without a
        ' ResizeBegin changes nothing.
        YaResizeBeginMGO = False
    End Sub

    ''' <summary>
    ''' Each cleanup call is wrapped on its own, so one failure does not skip the later calls or the
    ''' menu restoration.
    ''' </summary>
    Private Sub FormMGO_Closed(sender As Object, e As EventArgs) Handles MyBase.FormClosed
        Try : CreerJournalMGO("", "")
        Catch
        End Try
        Try : ReAfficherForm1MGO()
        Catch
        End Try
        Try : AjouterVariableMGO()
        Catch
        End Try
        Fform1.ToolStripMenuItem10.Enabled = False
        Fform1.ToolStripMenuItem10.Text = RechercheResource("MenuItem10")
        Fform1.ToolStripMenuItem13.Enabled = True
        Fform1.ToolStripMenuItem8.Enabled = True
        Fform1.ToolStripMenuItem9.Enabled = True
        Fform1.ToolStripMenuItem12.Enabled = True
        Fform1.ToolStripMenuItem17.Enabled = True
        MenusForm1Afficher()
        ' The search results go back to a single-element array with a count of zero.
        nTrouverChaine = 0
        ReDim PosTrouverChaine(nTrouverChaine)
        ' Zeroing the saved geometry means the next opening starts from the values that Load
        ' computes.
        LargeurFenetreMGO = 0
        HauteurFenetreMGO = 0
        TopFenetreMGO = 0
        LeftFenetreMGO = 0
        LargeurPanel1 = 0
        BitmapMGO = Nothing
        Me.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub FormMGO_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button1.Text = RechercheResource("R927")
        Button2.Text = RechercheResource("R071")
        Button5.Text = RechercheResource("R928")
        Button8.Text = RechercheResource("R929")
        Button9.Text = RechercheResource("R930")
        Button10.Text = RechercheResource("R931")
        Button11.Text = RechercheResource("R932")
        Button13.Text = RechercheResource("R933")
        Button14.Text = RechercheResource("R935")
        Button15.Text = RechercheResource("R936")
        Button16.Text = RechercheResource("R937")
        Button17.Text = RechercheResource("R068")
        Button18.Text = RechercheResource("R938")
        Button19.Text = RechercheResource("R939")
        Button20.Text = RechercheResource("R1004")
        Button21.Text = RechercheResource("R943")
        CheckBox1.Text = RechercheResource("R942")
        CheckBox3.Text = RechercheResource("R944")
        CheckBox4.Text = RechercheResource("R989")
        GroupBox1.Text = RechercheResource("R945")
        GroupBox2.Text = RechercheResource("R946")
        Label7.Text = RechercheResource("R947")
        CheckBox1.Checked = True
        CheckBox4.Checked = True
        ' The loop stops at the first layer of type ".S" whose MatchData is 1. If NumCalquesAI is
        ' below 1, nothing is checked and Button16 stays hidden.
        Dim YaMatch As Object = False
        For n As Long = 1 To NumCalquesAI
            If FondAI(n).TypeCalque = ".S" AndAlso FondAI(n).MatchData = 1 Then
                YaMatch = True : Exit For
            End If
        Next n
        If YaMatch Then
            Button16.Show()
        Else
            Button16.Hide()
        End If
        ' The undo counters are reset here, before UndoEnregistrerMGO below records the starting
        ' state.
        nAnnulations = -1 : nAnnulationsMax = 0 : NumUndo = 0
        Me.Text = RechercheResource("R926")
        Panel3.Hide() : Panel5.Hide() : Label1.Hide() : Button1.Hide() : Button2.Hide() : Button11.Hide() : Button21.Hide()
        Me.Width = 800
        ' On a 1080-pixel-high screen this gives 810.
        Me.Height = CInt(My.Computer.Screen.Bounds.Height * 0.75)
        Me.Panel1.Height = Me.Height - Panel1.Top - 45
        Button6.Show() : Button7.Hide()
        Button1.Left = Button11.Left
        Application.DoEvents()

        ' Item 0 is the R334 entry, so list index i from 1 upward maps to variable
        ' RangVariablesColoriageMGO(i). For example, if nominal variables are at 2 and 5, items 1
        ' and 2 map to 2 and 5. Panel3 is shown only when at least one such variable exists.
        Dim k As Long = 0
        ListBox1.Items.Clear()
        ListBox1.Items.Add(RechercheResource("R334"))
        For n As Long = 1 To NumVarStat
            If TypeStat(n) = "TypeNominal" Then
                ListBox1.Items.Add(NomVarStatSansType(n))
                k += 1 : ReDim Preserve RangVariablesColoriageMGO(k) : RangVariablesColoriageMGO(k) = n
            End If
        Next n
        If k > 0 Then Panel3.Show() Else Panel3.Hide()
        UndoEnregistrerMGO()
        ' Each radio button in Panel5 gets its Tag as a tooltip and starts unchecked.
        For Each Ctrl As Control In Panel5.Controls
            If TypeOf Ctrl Is RadioButton Then
                Dim RadioN As RadioButton = CType(Ctrl, RadioButton)
                ToolTip1.SetToolTip(RadioN, CStr(RadioN.Tag))
                RadioN.Checked = False
            End If
        Next Ctrl
        ' The window is placed at 40% of the spare vertical space; with 1080 and 810, that is 270
        ' × 0.4 = 108.
        Dim AA As Integer = My.Computer.Screen.Bounds.Height : AA = CInt((AA - Me.Height) * 0.4) : Me.Top = AA
        Call DimensionnerFenetrePetiteMGO()
        ' The geometry is saved after DimensionnerFenetrePetiteMGO, so it reflects any size that
        ' call sets.
        LargeurFenetreMGO = Me.Width : HauteurFenetreMGO = Me.Height : TopFenetreMGO = Me.Top : LeftFenetreMGO = Me.Left : LargeurPanel1 = Panel1.Width : HauteurPanel1 = Panel1.Height
        ' Button19 is hidden when Panel1 shows neither scrollbar at load.
        If Panel1.HorizontalScroll.Visible = False And Panel1.VerticalScroll.Visible = False Then Button19.Hide()
    End Sub
End Class
