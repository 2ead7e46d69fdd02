<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form3
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.ListBox4 = New System.Windows.Forms.ListBox()
        Me.ListBox5 = New System.Windows.Forms.ListBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.GroupeRadiosAffichage = New System.Windows.Forms.Panel()
        Me.GroupeRadiosFond = New System.Windows.Forms.Panel()
        Me.GroupeRadiosAffichage.SuspendLayout()
        Me.GroupeRadiosFond.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 230)
        Me.PictureBox1.Size = New System.Drawing.Size(600, 420)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(610, 4)
        Me.ListBox1.Size = New System.Drawing.Size(140, 45)
        Me.ListBox1.Name = "ListBox1"
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(610, 54)
        Me.ListBox2.Size = New System.Drawing.Size(140, 45)
        Me.ListBox2.Name = "ListBox2"
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(6, 4)
        Me.ListBox3.Size = New System.Drawing.Size(200, 95)
        Me.ListBox3.Name = "ListBox3"
        '
        'ListBox4
        '
        Me.ListBox4.Location = New System.Drawing.Point(210, 4)
        Me.ListBox4.Size = New System.Drawing.Size(200, 95)
        Me.ListBox4.Name = "ListBox4"
        '
        'ListBox5
        '
        Me.ListBox5.Location = New System.Drawing.Point(414, 4)
        Me.ListBox5.Size = New System.Drawing.Size(190, 95)
        Me.ListBox5.Name = "ListBox5"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(6, 103)
        Me.CheckBox1.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Régression"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(160, 103)
        Me.CheckBox2.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Lowess"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(314, 103)
        Me.CheckBox3.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Exclure les points"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(470, 101)
        Me.Button1.Size = New System.Drawing.Size(136, 23)
        Me.Button1.Name = "Button1"
        Me.Button1.Text = "annuler couleurs"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(610, 101)
        Me.Button9.Size = New System.Drawing.Size(140, 23)
        Me.Button9.Name = "Button9"
        Me.Button9.Text = "enregistrer"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton1.Size = New System.Drawing.Size(100, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Text = "fond blanc"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton2.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Text = "résidus en 5 classes"
        Me.RadioButton2.Checked = True
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(110, 4)
        Me.RadioButton3.Size = New System.Drawing.Size(100, 20)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Text = "fond noir"
        Me.RadioButton3.Checked = True
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton4.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Text = "résidus en 7 classes"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(80, 161)
        Me.Label1.Size = New System.Drawing.Size(300, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(390, 161)
        Me.Label7.Size = New System.Drawing.Size(300, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(6, 185)
        Me.Label14.Size = New System.Drawing.Size(150, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = ""
        Me.Label14.Visible = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(610, 130)
        Me.NumericUpDown1.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown1.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(6, 161)
        Me.NumericUpDown2.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown2.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'GroupeRadiosAffichage
        '
        Me.GroupeRadiosAffichage.Controls.Add(Me.RadioButton2)
        Me.GroupeRadiosAffichage.Controls.Add(Me.RadioButton4)
        Me.GroupeRadiosAffichage.Location = New System.Drawing.Point(6, 127)
        Me.GroupeRadiosAffichage.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosAffichage.Name = "GroupeRadiosAffichage"
        '
        'GroupeRadiosFond (background of the graph, as in the triangular diagram)
        '
        Me.GroupeRadiosFond.Controls.Add(Me.RadioButton1)
        Me.GroupeRadiosFond.Controls.Add(Me.RadioButton3)
        Me.GroupeRadiosFond.Location = New System.Drawing.Point(330, 127)
        Me.GroupeRadiosFond.Size = New System.Drawing.Size(220, 30)
        Me.GroupeRadiosFond.Name = "GroupeRadiosFond"
        '
        'Form3
        '
        Me.ClientSize = New System.Drawing.Size(760, 660)
        Me.Controls.Add(Me.ListBox3)
        Me.Controls.Add(Me.ListBox4)
        Me.Controls.Add(Me.ListBox5)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.GroupeRadiosAffichage)
        Me.Controls.Add(Me.GroupeRadiosFond)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.Name = "Form3"
        Me.Text = "Graphique bivarié"
        Me.GroupeRadiosAffichage.ResumeLayout(False)
        Me.GroupeRadiosFond.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupeRadiosAffichage As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosFond As System.Windows.Forms.Panel
End Class
