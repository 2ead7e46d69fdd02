<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form6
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form6))
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        CheckedListBox1 = New CheckedListBox()
        GroupBox1 = New GroupBox()
        RichTextBox1 = New RichTextBox()
        Label1 = New Label()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Black
        Button1.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button1.ForeColor = Color.White
        Button1.Location = New Point(404, 177)
        Button1.Name = "Button1"
        Button1.Size = New Size(233, 23)
        Button1.TabIndex = 16
        Button1.Text = "Fermer la fenêtre"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Lime
        Button2.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button2.ForeColor = Color.Black
        Button2.Location = New Point(404, 31)
        Button2.Name = "Button2"
        Button2.Size = New Size(233, 23)
        Button2.TabIndex = 19
        Button2.Text = "Calcul des indices de coadjacence"
        Button2.UseVisualStyleBackColor = False
        Button2.Visible = False
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Red
        Button3.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button3.ForeColor = Color.Black
        Button3.Location = New Point(404, 152)
        Button3.Name = "Button3"
        Button3.Size = New Size(233, 23)
        Button3.TabIndex = 61
        Button3.Text = "Effacer tous les indices"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' CheckedListBox1
        ' 
        CheckedListBox1.CheckOnClick = True
        CheckedListBox1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        CheckedListBox1.FormattingEnabled = True
        CheckedListBox1.Location = New Point(8, 31)
        CheckedListBox1.Name = "CheckedListBox1"
        CheckedListBox1.Size = New Size(395, 166)
        CheckedListBox1.TabIndex = 18
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        GroupBox1.Controls.Add(Button3)
        GroupBox1.Controls.Add(RichTextBox1)
        GroupBox1.Controls.Add(Button2)
        GroupBox1.Controls.Add(CheckedListBox1)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(Button1)
        GroupBox1.Location = New Point(37, 27)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(643, 396)
        GroupBox1.TabIndex = 4
        GroupBox1.TabStop = False
        GroupBox1.Text = "Coadjacence des cartes choroplèthes"
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.BorderStyle = BorderStyle.None
        RichTextBox1.Font = New Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RichTextBox1.Location = New Point(8, 206)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        RichTextBox1.Size = New Size(629, 184)
        RichTextBox1.TabIndex = 60
        RichTextBox1.Text = ""
        RichTextBox1.WordWrap = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(5, 15)
        Label1.Name = "Label1"
        Label1.Size = New Size(293, 20)
        Label1.TabIndex = 17
        Label1.Text = "Graphes de cartes choroplèthes enregistrés"
        ' 
        ' Form6
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        ClientSize = New Size(820, 461)
        ControlBox = False
        Controls.Add(GroupBox1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form6"
        ShowInTaskbar = False
        Text = "   Rennodex"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
End Class
