<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        Button6 = New Button()
        CheckedListBox1 = New CheckedListBox()
        CheckedListBox2 = New CheckedListBox()
        GroupBox1 = New GroupBox()
        GroupBox3 = New GroupBox()
        Label6 = New Label()
        Panel3 = New Panel()
        Panel4 = New Panel()
        Panel2 = New Panel()
        Label2 = New Label()
        Panel1 = New Panel()
        TextBox1 = New TextBox()
        Label5 = New Label()
        GroupBox2 = New GroupBox()
        Label8 = New Label()
        NumericUpDown1 = New NumericUpDown()
        RadioButton11 = New RadioButton()
        RadioButton10 = New RadioButton()
        RadioButton9 = New RadioButton()
        RadioButton8 = New RadioButton()
        RadioButton7 = New RadioButton()
        RadioButton6 = New RadioButton()
        RadioButton5 = New RadioButton()
        RadioButton4 = New RadioButton()
        RadioButton3 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton1 = New RadioButton()
        Label4 = New Label()
        Label3 = New Label()
        Label7 = New Label()
        Label1 = New Label()
        ToolTip1 = New ToolTip(components)
        GroupBox1.SuspendLayout()
        GroupBox3.SuspendLayout()
        Panel4.SuspendLayout()
        Panel2.SuspendLayout()
        Panel1.SuspendLayout()
        GroupBox2.SuspendLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Lime
        Button1.Font = New Font("Arial", 8.25F)
        Button1.Location = New Point(5, 312)
        Button1.Name = "Button1"
        Button1.Size = New Size(80, 23)
        Button1.TabIndex = 0
        Button1.Text = "Calculer"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Black
        Button2.Font = New Font("Arial", 8.25F)
        Button2.ForeColor = Color.White
        Button2.Location = New Point(149, 312)
        Button2.Name = "Button2"
        Button2.Size = New Size(80, 23)
        Button2.TabIndex = 5
        Button2.Text = "Annuler"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Button3
        ' 
        Button3.Image = CType(resources.GetObject("Button3.Image"), Image)
        Button3.Location = New Point(207, -1)
        Button3.Name = "Button3"
        Button3.Size = New Size(21, 21)
        Button3.TabIndex = 11
        ToolTip1.SetToolTip(Button3, "desselectionner toutes les variables")
        Button3.UseVisualStyleBackColor = True
        ' 
        ' Button4
        ' 
        Button4.Image = CType(resources.GetObject("Button4.Image"), Image)
        Button4.Location = New Point(187, -1)
        Button4.Name = "Button4"
        Button4.Size = New Size(21, 21)
        Button4.TabIndex = 12
        ToolTip1.SetToolTip(Button4, "sélectionner toutes les variables")
        Button4.UseVisualStyleBackColor = True
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.Lime
        Button5.Font = New Font("Arial", 8.25F)
        Button5.Location = New Point(6, 180)
        Button5.Name = "Button5"
        Button5.Size = New Size(80, 23)
        Button5.TabIndex = 1
        Button5.Text = "Calculer"
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Button6
        ' 
        Button6.BackColor = Color.Black
        Button6.Font = New Font("Arial", 8.25F)
        Button6.ForeColor = Color.White
        Button6.Location = New Point(139, 179)
        Button6.Name = "Button6"
        Button6.Size = New Size(80, 23)
        Button6.TabIndex = 6
        Button6.Text = "Annuler"
        Button6.UseVisualStyleBackColor = False
        ' 
        ' CheckedListBox1
        ' 
        CheckedListBox1.CheckOnClick = True
        CheckedListBox1.FormattingEnabled = True
        CheckedListBox1.Location = New Point(12, 19)
        CheckedListBox1.Name = "CheckedListBox1"
        CheckedListBox1.Size = New Size(215, 112)
        CheckedListBox1.TabIndex = 1
        ' 
        ' CheckedListBox2
        ' 
        CheckedListBox2.CheckOnClick = True
        CheckedListBox2.FormattingEnabled = True
        CheckedListBox2.Location = New Point(7, 16)
        CheckedListBox2.Name = "CheckedListBox2"
        CheckedListBox2.Size = New Size(215, 112)
        CheckedListBox2.TabIndex = 1
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        GroupBox1.Controls.Add(GroupBox3)
        GroupBox1.Controls.Add(Panel4)
        GroupBox1.Location = New Point(117, 33)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(463, 589)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Calculateur"
        ' 
        ' GroupBox3
        ' 
        GroupBox3.BackColor = Color.Silver
        GroupBox3.Controls.Add(Label6)
        GroupBox3.Controls.Add(Button6)
        GroupBox3.Controls.Add(Button5)
        GroupBox3.Controls.Add(Panel3)
        GroupBox3.ForeColor = Color.Black
        GroupBox3.Location = New Point(41, 354)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(225, 205)
        GroupBox3.TabIndex = 13
        GroupBox3.TabStop = False
        GroupBox3.Text = "centres des catégories"
        GroupBox3.Visible = False
        ' 
        ' Label6
        ' 
        Label6.Font = New Font("Microsoft Sans Serif", 6.75F)
        Label6.ForeColor = Color.Red
        Label6.Location = New Point(6, 167)
        Label6.Name = "Label6"
        Label6.Size = New Size(211, 12)
        Label6.TabIndex = 7
        Label6.Text = "Label6"
        Label6.TextAlign = ContentAlignment.MiddleLeft
        Label6.Visible = False
        ' 
        ' Panel3
        ' 
        Panel3.AutoScroll = True
        Panel3.Location = New Point(6, 15)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(213, 152)
        Panel3.TabIndex = 0
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(Panel2)
        Panel4.Controls.Add(Button3)
        Panel4.Controls.Add(Button1)
        Panel4.Controls.Add(Button4)
        Panel4.Controls.Add(Panel1)
        Panel4.Controls.Add(GroupBox2)
        Panel4.Controls.Add(Label1)
        Panel4.Controls.Add(Button2)
        Panel4.Controls.Add(CheckedListBox1)
        Panel4.Location = New Point(9, 11)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(446, 338)
        Panel4.TabIndex = 14
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(CheckedListBox2)
        Panel2.Controls.Add(Label2)
        Panel2.Location = New Point(5, 153)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(228, 155)
        Panel2.TabIndex = 10
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(4, 3)
        Label2.Name = "Label2"
        Label2.Size = New Size(51, 17)
        Label2.TabIndex = 6
        Label2.Text = "Label2"
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label5)
        Panel1.Location = New Point(243, 257)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(178, 29)
        Panel1.TabIndex = 9
        ' 
        ' TextBox1
        ' 
        TextBox1.Location = New Point(110, 6)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(65, 23)
        TextBox1.TabIndex = 8
        TextBox1.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(3, 9)
        Label5.Name = "Label5"
        Label5.Size = New Size(151, 17)
        Label5.TabIndex = 6
        Label5.Text = "longueur de la période"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(Label8)
        GroupBox2.Controls.Add(NumericUpDown1)
        GroupBox2.Controls.Add(RadioButton11)
        GroupBox2.Controls.Add(RadioButton10)
        GroupBox2.Controls.Add(RadioButton9)
        GroupBox2.Controls.Add(RadioButton8)
        GroupBox2.Controls.Add(RadioButton7)
        GroupBox2.Controls.Add(RadioButton6)
        GroupBox2.Controls.Add(RadioButton5)
        GroupBox2.Controls.Add(RadioButton4)
        GroupBox2.Controls.Add(RadioButton3)
        GroupBox2.Controls.Add(RadioButton2)
        GroupBox2.Controls.Add(RadioButton1)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Location = New Point(234, 14)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(209, 270)
        GroupBox2.TabIndex = 7
        GroupBox2.TabStop = False
        GroupBox2.Text = "Calculer..."
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(140, 220)
        Label8.Name = "Label8"
        Label8.Size = New Size(61, 17)
        Label8.TabIndex = 52
        Label8.Text = "voisin(s)"
        ' 
        ' NumericUpDown1
        ' 
        NumericUpDown1.Location = New Point(102, 218)
        NumericUpDown1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        NumericUpDown1.Name = "NumericUpDown1"
        NumericUpDown1.ReadOnly = True
        NumericUpDown1.Size = New Size(35, 23)
        NumericUpDown1.TabIndex = 51
        NumericUpDown1.TextAlign = HorizontalAlignment.Right
        NumericUpDown1.UpDownAlign = LeftRightAlignment.Left
        NumericUpDown1.Value = New Decimal(New Integer() {3, 0, 0, 0})
        ' 
        ' RadioButton11
        ' 
        RadioButton11.AutoSize = True
        RadioButton11.Location = New Point(8, 218)
        RadioButton11.Name = "RadioButton11"
        RadioButton11.Size = New Size(98, 21)
        RadioButton11.TabIndex = 4
        RadioButton11.TabStop = True
        RadioButton11.Text = "Voisinages"
        RadioButton11.UseVisualStyleBackColor = True
        ' 
        ' RadioButton10
        ' 
        RadioButton10.AutoSize = True
        RadioButton10.Location = New Point(8, 35)
        RadioButton10.Name = "RadioButton10"
        RadioButton10.Size = New Size(261, 21)
        RadioButton10.TabIndex = 2
        RadioButton10.TabStop = True
        RadioButton10.Text = "Distances aux pourcentages moyens"
        RadioButton10.UseVisualStyleBackColor = True
        ' 
        ' RadioButton8
        ' 
        RadioButton8.AutoSize = True
        RadioButton8.Location = New Point(8, 192)
        RadioButton8.Name = "RadioButton8"
        RadioButton8.Size = New Size(217, 21)
        RadioButton8.TabIndex = 0
        RadioButton8.TabStop = True
        RadioButton8.Text = "Diversification selon l'entropie"
        RadioButton8.UseVisualStyleBackColor = True
        ' 
        ' RadioButton9
        ' 
        RadioButton9.AutoSize = True
        RadioButton9.Location = New Point(8, 244)
        RadioButton9.Name = "RadioButton9"
        RadioButton9.Size = New Size(49, 21)
        RadioButton9.TabIndex = 5
        RadioButton9.TabStop = True
        RadioButton9.Text = "Tous"
        RadioButton9.UseVisualStyleBackColor = True
        ' 
        ' RadioButton7
        ' 
        RadioButton7.AutoSize = True
        RadioButton7.Location = New Point(8, 172)
        RadioButton7.Name = "RadioButton7"
        RadioButton7.Size = New Size(166, 21)
        RadioButton7.TabIndex = 0
        RadioButton7.TabStop = True
        RadioButton7.Text = "Spécialisation du khi2"
        RadioButton7.UseVisualStyleBackColor = True
        ' 
        ' RadioButton6
        ' 
        RadioButton6.AutoSize = True
        RadioButton6.Location = New Point(8, 152)
        RadioButton6.Name = "RadioButton6"
        RadioButton6.Size = New Size(176, 21)
        RadioButton6.TabIndex = 0
        RadioButton6.TabStop = True
        RadioButton6.Text = "Spécialisation euclidien"
        RadioButton6.UseVisualStyleBackColor = True
        ' 
        ' RadioButton5
        ' 
        RadioButton5.AutoSize = True
        RadioButton5.Location = New Point(8, 132)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New Size(171, 21)
        RadioButton5.TabIndex = 0
        RadioButton5.TabStop = True
        RadioButton5.Text = "Spécialisation de Isard"
        RadioButton5.UseVisualStyleBackColor = True
        ' 
        ' RadioButton4
        ' 
        RadioButton4.AutoSize = True
        RadioButton4.Location = New Point(8, 112)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(116, 21)
        RadioButton4.TabIndex = 0
        RadioButton4.TabStop = True
        RadioButton4.Text = "Spécialisation"
        RadioButton4.UseVisualStyleBackColor = True
        ' 
        ' RadioButton3
        ' 
        RadioButton3.AutoSize = True
        RadioButton3.Location = New Point(8, 81)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(225, 21)
        RadioButton3.TabIndex = 0
        RadioButton3.TabStop = True
        RadioButton3.Text = "Indice de concentration de Gini"
        RadioButton3.UseVisualStyleBackColor = True
        ' 
        ' RadioButton2
        ' 
        RadioButton2.AutoSize = True
        RadioButton2.Location = New Point(8, 53)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(221, 21)
        RadioButton2.TabIndex = 0
        RadioButton2.TabStop = True
        RadioButton2.Text = "Taux de variation géométrique"
        RadioButton2.UseVisualStyleBackColor = True
        ' 
        ' RadioButton1
        ' 
        RadioButton1.AutoSize = True
        RadioButton1.Location = New Point(8, 15)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(117, 21)
        RadioButton1.TabIndex = 0
        RadioButton1.TabStop = True
        RadioButton1.Text = "Pourcentages"
        RadioButton1.UseVisualStyleBackColor = True
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(5, 93)
        Label4.Name = "Label4"
        Label4.Size = New Size(240, 17)
        Label4.TabIndex = 1
        Label4.Text = "_____________________________"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(7, 63)
        Label3.Name = "Label3"
        Label3.Size = New Size(240, 17)
        Label3.TabIndex = 1
        Label3.Text = "_____________________________"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(5, 201)
        Label7.Name = "Label7"
        Label7.Size = New Size(240, 17)
        Label7.TabIndex = 3
        Label7.Text = "_____________________________"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(9, 5)
        Label1.Name = "Label1"
        Label1.Size = New Size(65, 17)
        Label1.TabIndex = 6
        Label1.Text = "variables"
        ' 
        ' Form2
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        ClientSize = New Size(703, 593)
        ControlBox = False
        Controls.Add(GroupBox1)
        Font = New Font("Microsoft Sans Serif", 8.25F)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form2"
        ShowInTaskbar = False
        Text = "   Rennodex"
        GroupBox1.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton11 As RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
