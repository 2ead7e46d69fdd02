<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMGO
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMGO))
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.RadioButton10 = New System.Windows.Forms.RadioButton
        Me.RadioButton11 = New System.Windows.Forms.RadioButton
        Me.RadioButton12 = New System.Windows.Forms.RadioButton
        Me.RadioButton13 = New System.Windows.Forms.RadioButton
        Me.RadioButton14 = New System.Windows.Forms.RadioButton
        Me.RadioButton15 = New System.Windows.Forms.RadioButton
        Me.RadioButton16 = New System.Windows.Forms.RadioButton
        Me.RadioButton17 = New System.Windows.Forms.RadioButton
        Me.RadioButton18 = New System.Windows.Forms.RadioButton
        Me.RadioButton19 = New System.Windows.Forms.RadioButton
        Me.RadioButton20 = New System.Windows.Forms.RadioButton
        Me.RadioButton21 = New System.Windows.Forms.RadioButton
        Me.RadioButton22 = New System.Windows.Forms.RadioButton
        Me.RadioButton23 = New System.Windows.Forms.RadioButton
        Me.RadioButton24 = New System.Windows.Forms.RadioButton
        Me.RadioButton25 = New System.Windows.Forms.RadioButton
        Me.RadioButton26 = New System.Windows.Forms.RadioButton
        Me.RadioButton27 = New System.Windows.Forms.RadioButton
        Me.RadioButton28 = New System.Windows.Forms.RadioButton
        Me.RadioButton29 = New System.Windows.Forms.RadioButton
        Me.RadioButton30 = New System.Windows.Forms.RadioButton
        Me.RadioButton31 = New System.Windows.Forms.RadioButton
        Me.RadioButton32 = New System.Windows.Forms.RadioButton
        Me.RadioButton33 = New System.Windows.Forms.RadioButton
        Me.RadioButton34 = New System.Windows.Forms.RadioButton
        Me.RadioButton36 = New System.Windows.Forms.RadioButton
        Me.RadioButton37 = New System.Windows.Forms.RadioButton
        Me.RadioButton38 = New System.Windows.Forms.RadioButton
        Me.RadioButton39 = New System.Windows.Forms.RadioButton
        Me.RadioButton40 = New System.Windows.Forms.RadioButton
        Me.RadioButton41 = New System.Windows.Forms.RadioButton
        Me.RadioButton42 = New System.Windows.Forms.RadioButton
        Me.RadioButton43 = New System.Windows.Forms.RadioButton
        Me.RadioButton44 = New System.Windows.Forms.RadioButton
        Me.RadioButton45 = New System.Windows.Forms.RadioButton
        Me.RadioButton46 = New System.Windows.Forms.RadioButton
        Me.RadioButton47 = New System.Windows.Forms.RadioButton
        Me.RadioButton48 = New System.Windows.Forms.RadioButton
        Me.RadioButton49 = New System.Windows.Forms.RadioButton
        Me.RadioButton50 = New System.Windows.Forms.RadioButton
        Me.RadioButton51 = New System.Windows.Forms.RadioButton
        Me.RadioButton52 = New System.Windows.Forms.RadioButton
        Me.RadioButton53 = New System.Windows.Forms.RadioButton
        Me.RadioButton54 = New System.Windows.Forms.RadioButton
        Me.RadioButton55 = New System.Windows.Forms.RadioButton
        Me.RadioButton56 = New System.Windows.Forms.RadioButton
        Me.RadioButton57 = New System.Windows.Forms.RadioButton
        Me.RadioButton58 = New System.Windows.Forms.RadioButton
        Me.RadioButton59 = New System.Windows.Forms.RadioButton
        Me.RadioButton60 = New System.Windows.Forms.RadioButton
        Me.RadioButton61 = New System.Windows.Forms.RadioButton
        Me.RadioButton62 = New System.Windows.Forms.RadioButton
        Me.RadioButton63 = New System.Windows.Forms.RadioButton
        Me.RadioButton64 = New System.Windows.Forms.RadioButton
        Me.RadioButton65 = New System.Windows.Forms.RadioButton
        Me.RadioButton66 = New System.Windows.Forms.RadioButton
        Me.RadioButton67 = New System.Windows.Forms.RadioButton
        Me.RadioButton68 = New System.Windows.Forms.RadioButton
        Me.RadioButton69 = New System.Windows.Forms.RadioButton
        Me.RadioButton70 = New System.Windows.Forms.RadioButton
        Me.RadioButton71 = New System.Windows.Forms.RadioButton
        Me.RadioButton72 = New System.Windows.Forms.RadioButton
        Me.RadioButton73 = New System.Windows.Forms.RadioButton
        Me.RadioButton74 = New System.Windows.Forms.RadioButton
        Me.RadioButton75 = New System.Windows.Forms.RadioButton
        Me.RadioButton76 = New System.Windows.Forms.RadioButton
        Me.RadioButton77 = New System.Windows.Forms.RadioButton
        Me.RadioButton78 = New System.Windows.Forms.RadioButton
        Me.RadioButton79 = New System.Windows.Forms.RadioButton
        Me.RadioButton80 = New System.Windows.Forms.RadioButton
        Me.RadioButton81 = New System.Windows.Forms.RadioButton
        Me.RadioButton82 = New System.Windows.Forms.RadioButton
        Me.RadioButton83 = New System.Windows.Forms.RadioButton
        Me.RadioButton84 = New System.Windows.Forms.RadioButton
        Me.RadioButton85 = New System.Windows.Forms.RadioButton
        Me.RadioButton86 = New System.Windows.Forms.RadioButton
        Me.RadioButton87 = New System.Windows.Forms.RadioButton
        Me.RadioButton88 = New System.Windows.Forms.RadioButton
        Me.RadioButton89 = New System.Windows.Forms.RadioButton
        Me.RadioButton90 = New System.Windows.Forms.RadioButton
        Me.RadioButton91 = New System.Windows.Forms.RadioButton
        Me.RadioButton92 = New System.Windows.Forms.RadioButton
        Me.RadioButton93 = New System.Windows.Forms.RadioButton
        Me.RadioButton94 = New System.Windows.Forms.RadioButton
        Me.RadioButton95 = New System.Windows.Forms.RadioButton
        Me.RadioButton96 = New System.Windows.Forms.RadioButton
        Me.RadioButton97 = New System.Windows.Forms.RadioButton
        Me.RadioButton98 = New System.Windows.Forms.RadioButton
        Me.RadioButton99 = New System.Windows.Forms.RadioButton
        Me.RadioButton100 = New System.Windows.Forms.RadioButton
        Me.RadioButton101 = New System.Windows.Forms.RadioButton
        Me.RadioButton102 = New System.Windows.Forms.RadioButton
        Me.RadioButton103 = New System.Windows.Forms.RadioButton
        Me.RadioButton104 = New System.Windows.Forms.RadioButton
        Me.RadioButton105 = New System.Windows.Forms.RadioButton
        Me.RadioButton106 = New System.Windows.Forms.RadioButton
        Me.RadioButton107 = New System.Windows.Forms.RadioButton
        Me.RadioButton108 = New System.Windows.Forms.RadioButton
        Me.RadioButton109 = New System.Windows.Forms.RadioButton
        Me.RadioButton110 = New System.Windows.Forms.RadioButton
        Me.RadioButton111 = New System.Windows.Forms.RadioButton
        Me.RadioButton112 = New System.Windows.Forms.RadioButton
        Me.RadioButton113 = New System.Windows.Forms.RadioButton
        Me.RadioButton114 = New System.Windows.Forms.RadioButton
        Me.RadioButton115 = New System.Windows.Forms.RadioButton
        Me.RadioButton116 = New System.Windows.Forms.RadioButton
        Me.RadioButton117 = New System.Windows.Forms.RadioButton
        Me.RadioButton118 = New System.Windows.Forms.RadioButton
        Me.RadioButton119 = New System.Windows.Forms.RadioButton
        Me.RadioButton120 = New System.Windows.Forms.RadioButton
        Me.RadioButton121 = New System.Windows.Forms.RadioButton
        Me.RadioButton122 = New System.Windows.Forms.RadioButton
        Me.RadioButton123 = New System.Windows.Forms.RadioButton
        Me.RadioButton124 = New System.Windows.Forms.RadioButton
        Me.RadioButton125 = New System.Windows.Forms.RadioButton
        Me.RadioButton126 = New System.Windows.Forms.RadioButton
        Me.RadioButton127 = New System.Windows.Forms.RadioButton
        Me.RadioButton128 = New System.Windows.Forms.RadioButton
        Me.RadioButton129 = New System.Windows.Forms.RadioButton
        Me.RadioButton130 = New System.Windows.Forms.RadioButton
        Me.RadioButton131 = New System.Windows.Forms.RadioButton
        Me.RadioButton132 = New System.Windows.Forms.RadioButton
        Me.RadioButton133 = New System.Windows.Forms.RadioButton
        Me.RadioButton134 = New System.Windows.Forms.RadioButton
        Me.RadioButton135 = New System.Windows.Forms.RadioButton
        Me.RadioButton136 = New System.Windows.Forms.RadioButton
        Me.RadioButton137 = New System.Windows.Forms.RadioButton
        Me.RadioButton138 = New System.Windows.Forms.RadioButton
        Me.RadioButton139 = New System.Windows.Forms.RadioButton
        Me.RadioButton140 = New System.Windows.Forms.RadioButton
        Me.RadioButton141 = New System.Windows.Forms.RadioButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Button1
        Me.Button1.BackColor = System.Drawing.Color.LightGreen
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(86, 69)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 22)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Permuter"
        Me.Button1.UseVisualStyleBackColor = False
        'Button2
        Me.Button2.BackColor = System.Drawing.Color.DimGray
        Me.Button2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(1, 69)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 22)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Annuler"
        Me.Button2.UseVisualStyleBackColor = False
        'Button3
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(39, 67)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 30)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "?"
        Me.Button3.UseVisualStyleBackColor = False
        'Button4
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button4.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.Black
        Me.Button4.Location = New System.Drawing.Point(8, 67)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(30, 30)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "? précédente"
        Me.Button4.UseVisualStyleBackColor = False
        'Button5
        Me.Button5.BackColor = System.Drawing.Color.DimGray
        Me.Button5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(75, 71)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 22)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Réinitialiser"
        Me.Button5.UseVisualStyleBackColor = False
        'Button6
        Me.Button6.BackColor = System.Drawing.Color.Silver
        Me.Button6.BackgroundImage = CType(resources.GetObject("Button6.BackgroundImage"), System.Drawing.Image)
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.Black
        Me.Button6.Location = New System.Drawing.Point(3, 5)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(43, 41)
        Me.Button6.TabIndex = 12
        Me.Button6.UseVisualStyleBackColor = False
        'Button7
        Me.Button7.BackColor = System.Drawing.Color.Silver
        Me.Button7.BackgroundImage = CType(resources.GetObject("Button7.BackgroundImage"), System.Drawing.Image)
        Me.Button7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.Black
        Me.Button7.Location = New System.Drawing.Point(52, 5)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(43, 41)
        Me.Button7.TabIndex = 13
        Me.Button7.UseVisualStyleBackColor = False
        'Button8
        Me.Button8.BackColor = System.Drawing.Color.DimGray
        Me.Button8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(5, 67)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(220, 22)
        Me.Button8.TabIndex = 14
        Me.Button8.Text = "Préordonner la matrice"
        Me.Button8.UseVisualStyleBackColor = False
        'Button9
        Me.Button9.BackColor = System.Drawing.Color.DimGray
        Me.Button9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Location = New System.Drawing.Point(2, 453)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(112, 22)
        Me.Button9.TabIndex = 15
        Me.Button9.Text = "Copier matrice"
        Me.Button9.UseVisualStyleBackColor = False
        'Button10
        Me.Button10.BackColor = System.Drawing.Color.DimGray
        Me.Button10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Location = New System.Drawing.Point(116, 453)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(112, 22)
        Me.Button10.TabIndex = 16
        Me.Button10.Text = "Rejouer journal"
        Me.Button10.UseVisualStyleBackColor = False
        'Button11
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ForeColor = System.Drawing.Color.Black
        Me.Button11.Location = New System.Drawing.Point(76, 61)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(100, 38)
        Me.Button11.TabIndex = 9
        Me.Button11.Text = "Colorier lignes sélectionnées"
        Me.Button11.UseVisualStyleBackColor = False
        'Button13
        Me.Button13.BackColor = System.Drawing.Color.DimGray
        Me.Button13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button13.ForeColor = System.Drawing.Color.White
        Me.Button13.Location = New System.Drawing.Point(35, 477)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(160, 22)
        Me.Button13.TabIndex = 20
        Me.Button13.Text = "Enregistrer matrice"
        Me.Button13.UseVisualStyleBackColor = False
        'Button14
        Me.Button14.BackColor = System.Drawing.Color.DimGray
        Me.Button14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.ForeColor = System.Drawing.Color.White
        Me.Button14.Location = New System.Drawing.Point(29, 428)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(170, 22)
        Me.Button14.TabIndex = 21
        Me.Button14.Text = "Annuler toutes les couleurs"
        Me.Button14.UseVisualStyleBackColor = False
        'Button15
        Me.Button15.BackColor = System.Drawing.Color.DimGray
        Me.Button15.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Location = New System.Drawing.Point(35, 501)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(160, 22)
        Me.Button15.TabIndex = 22
        Me.Button15.Text = "Effacer enregistrements"
        Me.Button15.UseVisualStyleBackColor = False
        'Button16
        Me.Button16.BackColor = System.Drawing.Color.LightGreen
        Me.Button16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button16.ForeColor = System.Drawing.Color.Black
        Me.Button16.Location = New System.Drawing.Point(5, 568)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(220, 22)
        Me.Button16.TabIndex = 23
        Me.Button16.Text = "Carte choroplèthe"
        Me.Button16.UseVisualStyleBackColor = False
        'Button17
        Me.Button17.BackColor = System.Drawing.Color.Black
        Me.Button17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Location = New System.Drawing.Point(68, 595)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(95, 22)
        Me.Button17.TabIndex = 24
        Me.Button17.Text = "Quitter"
        Me.Button17.UseVisualStyleBackColor = False
        'Button18
        Me.Button18.BackColor = System.Drawing.Color.DimGray
        Me.Button18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Location = New System.Drawing.Point(129, 543)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(96, 22)
        Me.Button18.TabIndex = 25
        Me.Button18.Text = "Rechercher"
        Me.Button18.UseVisualStyleBackColor = False
        'Button19
        Me.Button19.BackColor = System.Drawing.Color.DimGray
        Me.Button19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button19.ForeColor = System.Drawing.Color.White
        Me.Button19.Location = New System.Drawing.Point(100, 5)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(121, 22)
        Me.Button19.TabIndex = 16
        Me.Button19.Text = "Agrandir fenêtre"
        Me.Button19.UseVisualStyleBackColor = False
        'Button20
        Me.Button20.BackColor = System.Drawing.Color.DimGray
        Me.Button20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button20.ForeColor = System.Drawing.Color.White
        Me.Button20.Location = New System.Drawing.Point(246, 0)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(65, 21)
        Me.Button20.TabIndex = 84
        Me.Button20.Text = "Aide"
        Me.Button20.UseVisualStyleBackColor = False
        'Button21
        Me.Button21.BackColor = System.Drawing.Color.DimGray
        Me.Button21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button21.ForeColor = System.Drawing.Color.White
        Me.Button21.Location = New System.Drawing.Point(5, 153)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(220, 36)
        Me.Button21.TabIndex = 83
        Me.Button21.Text = "Ordonner les lignes selon ces couleurs" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pppppppppppppppppppppppppppppppppp" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Button21.UseVisualStyleBackColor = False
        'CheckBox1
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(100, 28)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(69, 16)
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Son"
        Me.CheckBox1.UseVisualStyleBackColor = True
        'CheckBox3
        Me.CheckBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(177, 62)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(133, 36)
        Me.CheckBox3.TabIndex = 83
        Me.CheckBox3.Text = "Selection par bloc" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "continu de couleur"
        Me.CheckBox3.UseVisualStyleBackColor = True
        'CheckBox4
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(100, 47)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(127, 18)
        Me.CheckBox4.TabIndex = 26
        Me.CheckBox4.Text = "Numéros des lignes"
        Me.CheckBox4.UseVisualStyleBackColor = True
        'GroupBox1
        Me.GroupBox1.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox1.Controls.Add(Me.Button20)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button11)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(230, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 100)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sélection / Permutation / Coloriage"
        'Label1
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(302, 50)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Label1"
        'GroupBox2
        Me.GroupBox2.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(543, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(242, 100)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Action précédente / suivante"
        'Label4
        Me.Label4.BackColor = System.Drawing.Color.Gainsboro
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(6, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(220, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Label4"
        'Label3
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(6, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(220, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Label3"
        'Label2
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(220, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Label2"
        'GroupBox3
        Me.GroupBox3.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(241, 648)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(287, 70)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Visible = False
        'Label8
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(9, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(270, 41)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Label8"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label5
        Me.Label5.BackColor = System.Drawing.Color.Silver
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(0, 526)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(226, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "P"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        'Label6
        Me.Label6.BackColor = System.Drawing.Color.Black
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label6.Location = New System.Drawing.Point(231, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(554, 18)
        Me.Label6.TabIndex = 11
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label7
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(5, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(220, 30)
        Me.Label7.TabIndex = 78
        Me.Label7.Text = "Colorier les lignes selon les modalités de..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pppppppppppppppppppppppppppppppp"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'ListBox1
        Me.ListBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.Location = New System.Drawing.Point(2, 37)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(226, 116)
        Me.ListBox1.TabIndex = 79
        'Panel1
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(231, 177)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(554, 360)
        Me.Panel1.TabIndex = 1
        'PictureBox1
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(0, -57)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(312, 172)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        'Panel2
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Controls.Add(Me.CheckBox4)
        Me.Panel2.Controls.Add(Me.Button19)
        Me.Panel2.Controls.Add(Me.Button18)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Controls.Add(Me.Button17)
        Me.Panel2.Controls.Add(Me.Button16)
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.Button15)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Button14)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Button9)
        Me.Panel2.Controls.Add(Me.Button8)
        Me.Panel2.Controls.Add(Me.Button13)
        Me.Panel2.Controls.Add(Me.Button7)
        Me.Panel2.Controls.Add(Me.Button10)
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Controls.Add(Me.CheckBox1)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(230, 961)
        Me.Panel2.TabIndex = 4
        'TextBox1
        Me.TextBox1.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(3, 544)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(122, 20)
        Me.TextBox1.TabIndex = 13
        'Panel5
        Me.Panel5.AutoScroll = True
        Me.Panel5.Controls.Add(Me.RadioButton1)
        Me.Panel5.Controls.Add(Me.RadioButton2)
        Me.Panel5.Controls.Add(Me.RadioButton3)
        Me.Panel5.Controls.Add(Me.RadioButton4)
        Me.Panel5.Controls.Add(Me.RadioButton5)
        Me.Panel5.Controls.Add(Me.RadioButton6)
        Me.Panel5.Controls.Add(Me.RadioButton7)
        Me.Panel5.Controls.Add(Me.RadioButton8)
        Me.Panel5.Controls.Add(Me.RadioButton9)
        Me.Panel5.Controls.Add(Me.RadioButton10)
        Me.Panel5.Controls.Add(Me.RadioButton11)
        Me.Panel5.Controls.Add(Me.RadioButton12)
        Me.Panel5.Controls.Add(Me.RadioButton13)
        Me.Panel5.Controls.Add(Me.RadioButton14)
        Me.Panel5.Controls.Add(Me.RadioButton15)
        Me.Panel5.Controls.Add(Me.RadioButton16)
        Me.Panel5.Controls.Add(Me.RadioButton17)
        Me.Panel5.Controls.Add(Me.RadioButton18)
        Me.Panel5.Controls.Add(Me.RadioButton19)
        Me.Panel5.Controls.Add(Me.RadioButton20)
        Me.Panel5.Controls.Add(Me.RadioButton21)
        Me.Panel5.Controls.Add(Me.RadioButton22)
        Me.Panel5.Controls.Add(Me.RadioButton23)
        Me.Panel5.Controls.Add(Me.RadioButton24)
        Me.Panel5.Controls.Add(Me.RadioButton25)
        Me.Panel5.Controls.Add(Me.RadioButton26)
        Me.Panel5.Controls.Add(Me.RadioButton27)
        Me.Panel5.Controls.Add(Me.RadioButton28)
        Me.Panel5.Controls.Add(Me.RadioButton29)
        Me.Panel5.Controls.Add(Me.RadioButton30)
        Me.Panel5.Controls.Add(Me.RadioButton31)
        Me.Panel5.Controls.Add(Me.RadioButton32)
        Me.Panel5.Controls.Add(Me.RadioButton33)
        Me.Panel5.Controls.Add(Me.RadioButton34)
        Me.Panel5.Controls.Add(Me.RadioButton36)
        Me.Panel5.Controls.Add(Me.RadioButton37)
        Me.Panel5.Controls.Add(Me.RadioButton38)
        Me.Panel5.Controls.Add(Me.RadioButton39)
        Me.Panel5.Controls.Add(Me.RadioButton40)
        Me.Panel5.Controls.Add(Me.RadioButton41)
        Me.Panel5.Controls.Add(Me.RadioButton42)
        Me.Panel5.Controls.Add(Me.RadioButton43)
        Me.Panel5.Controls.Add(Me.RadioButton44)
        Me.Panel5.Controls.Add(Me.RadioButton45)
        Me.Panel5.Controls.Add(Me.RadioButton46)
        Me.Panel5.Controls.Add(Me.RadioButton47)
        Me.Panel5.Controls.Add(Me.RadioButton48)
        Me.Panel5.Controls.Add(Me.RadioButton49)
        Me.Panel5.Controls.Add(Me.RadioButton50)
        Me.Panel5.Controls.Add(Me.RadioButton51)
        Me.Panel5.Controls.Add(Me.RadioButton52)
        Me.Panel5.Controls.Add(Me.RadioButton53)
        Me.Panel5.Controls.Add(Me.RadioButton54)
        Me.Panel5.Controls.Add(Me.RadioButton55)
        Me.Panel5.Controls.Add(Me.RadioButton56)
        Me.Panel5.Controls.Add(Me.RadioButton57)
        Me.Panel5.Controls.Add(Me.RadioButton58)
        Me.Panel5.Controls.Add(Me.RadioButton59)
        Me.Panel5.Controls.Add(Me.RadioButton60)
        Me.Panel5.Controls.Add(Me.RadioButton61)
        Me.Panel5.Controls.Add(Me.RadioButton62)
        Me.Panel5.Controls.Add(Me.RadioButton63)
        Me.Panel5.Controls.Add(Me.RadioButton64)
        Me.Panel5.Controls.Add(Me.RadioButton65)
        Me.Panel5.Controls.Add(Me.RadioButton66)
        Me.Panel5.Controls.Add(Me.RadioButton67)
        Me.Panel5.Controls.Add(Me.RadioButton68)
        Me.Panel5.Controls.Add(Me.RadioButton69)
        Me.Panel5.Controls.Add(Me.RadioButton70)
        Me.Panel5.Controls.Add(Me.RadioButton71)
        Me.Panel5.Controls.Add(Me.RadioButton72)
        Me.Panel5.Controls.Add(Me.RadioButton73)
        Me.Panel5.Controls.Add(Me.RadioButton74)
        Me.Panel5.Controls.Add(Me.RadioButton75)
        Me.Panel5.Controls.Add(Me.RadioButton76)
        Me.Panel5.Controls.Add(Me.RadioButton77)
        Me.Panel5.Controls.Add(Me.RadioButton78)
        Me.Panel5.Controls.Add(Me.RadioButton79)
        Me.Panel5.Controls.Add(Me.RadioButton80)
        Me.Panel5.Controls.Add(Me.RadioButton81)
        Me.Panel5.Controls.Add(Me.RadioButton82)
        Me.Panel5.Controls.Add(Me.RadioButton83)
        Me.Panel5.Controls.Add(Me.RadioButton84)
        Me.Panel5.Controls.Add(Me.RadioButton85)
        Me.Panel5.Controls.Add(Me.RadioButton86)
        Me.Panel5.Controls.Add(Me.RadioButton87)
        Me.Panel5.Controls.Add(Me.RadioButton88)
        Me.Panel5.Controls.Add(Me.RadioButton89)
        Me.Panel5.Controls.Add(Me.RadioButton90)
        Me.Panel5.Controls.Add(Me.RadioButton91)
        Me.Panel5.Controls.Add(Me.RadioButton92)
        Me.Panel5.Controls.Add(Me.RadioButton93)
        Me.Panel5.Controls.Add(Me.RadioButton94)
        Me.Panel5.Controls.Add(Me.RadioButton95)
        Me.Panel5.Controls.Add(Me.RadioButton96)
        Me.Panel5.Controls.Add(Me.RadioButton97)
        Me.Panel5.Controls.Add(Me.RadioButton98)
        Me.Panel5.Controls.Add(Me.RadioButton99)
        Me.Panel5.Controls.Add(Me.RadioButton100)
        Me.Panel5.Controls.Add(Me.RadioButton101)
        Me.Panel5.Controls.Add(Me.RadioButton102)
        Me.Panel5.Controls.Add(Me.RadioButton103)
        Me.Panel5.Controls.Add(Me.RadioButton104)
        Me.Panel5.Controls.Add(Me.RadioButton105)
        Me.Panel5.Controls.Add(Me.RadioButton106)
        Me.Panel5.Controls.Add(Me.RadioButton107)
        Me.Panel5.Controls.Add(Me.RadioButton108)
        Me.Panel5.Controls.Add(Me.RadioButton109)
        Me.Panel5.Controls.Add(Me.RadioButton110)
        Me.Panel5.Controls.Add(Me.RadioButton111)
        Me.Panel5.Controls.Add(Me.RadioButton112)
        Me.Panel5.Controls.Add(Me.RadioButton113)
        Me.Panel5.Controls.Add(Me.RadioButton114)
        Me.Panel5.Controls.Add(Me.RadioButton115)
        Me.Panel5.Controls.Add(Me.RadioButton116)
        Me.Panel5.Controls.Add(Me.RadioButton117)
        Me.Panel5.Controls.Add(Me.RadioButton118)
        Me.Panel5.Controls.Add(Me.RadioButton119)
        Me.Panel5.Controls.Add(Me.RadioButton120)
        Me.Panel5.Controls.Add(Me.RadioButton121)
        Me.Panel5.Controls.Add(Me.RadioButton122)
        Me.Panel5.Controls.Add(Me.RadioButton123)
        Me.Panel5.Controls.Add(Me.RadioButton124)
        Me.Panel5.Controls.Add(Me.RadioButton125)
        Me.Panel5.Controls.Add(Me.RadioButton126)
        Me.Panel5.Controls.Add(Me.RadioButton127)
        Me.Panel5.Controls.Add(Me.RadioButton128)
        Me.Panel5.Controls.Add(Me.RadioButton129)
        Me.Panel5.Controls.Add(Me.RadioButton130)
        Me.Panel5.Controls.Add(Me.RadioButton131)
        Me.Panel5.Controls.Add(Me.RadioButton132)
        Me.Panel5.Controls.Add(Me.RadioButton133)
        Me.Panel5.Controls.Add(Me.RadioButton134)
        Me.Panel5.Controls.Add(Me.RadioButton135)
        Me.Panel5.Controls.Add(Me.RadioButton136)
        Me.Panel5.Controls.Add(Me.RadioButton137)
        Me.Panel5.Controls.Add(Me.RadioButton138)
        Me.Panel5.Controls.Add(Me.RadioButton139)
        Me.Panel5.Controls.Add(Me.RadioButton140)
        Me.Panel5.Controls.Add(Me.RadioButton141)
        Me.Panel5.Location = New System.Drawing.Point(5, 285)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(220, 140)
        Me.Panel5.TabIndex = 13
        'RadioButton1
        Me.RadioButton1.BackColor = System.Drawing.Color.Red
        Me.RadioButton1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1.ForeColor = System.Drawing.Color.Black
        Me.RadioButton1.Location = New System.Drawing.Point(120, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "Red"
        Me.RadioButton1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton1.UseVisualStyleBackColor = False
        'RadioButton2
        Me.RadioButton2.BackColor = System.Drawing.Color.Navy
        Me.RadioButton2.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton2.Location = New System.Drawing.Point(60, 200)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Tag = "Navy"
        Me.RadioButton2.UseVisualStyleBackColor = False
        'RadioButton3
        Me.RadioButton3.BackColor = System.Drawing.Color.LimeGreen
        Me.RadioButton3.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton3.Location = New System.Drawing.Point(80, 100)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Tag = "LimeGreen"
        Me.RadioButton3.UseVisualStyleBackColor = False
        'RadioButton4
        Me.RadioButton4.BackColor = System.Drawing.Color.LightPink
        Me.RadioButton4.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton4.Location = New System.Drawing.Point(140, 140)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton4.TabIndex = 5
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Tag = "LightPink"
        Me.RadioButton4.UseVisualStyleBackColor = False
        'RadioButton5
        Me.RadioButton5.BackColor = System.Drawing.Color.LightSkyBlue
        Me.RadioButton5.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton5.Location = New System.Drawing.Point(40, 60)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton5.TabIndex = 3
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Tag = "LightSkyBlue"
        Me.RadioButton5.UseVisualStyleBackColor = False
        'RadioButton6
        Me.RadioButton6.BackColor = System.Drawing.Color.Chartreuse
        Me.RadioButton6.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton6.Location = New System.Drawing.Point(80, 40)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton6.TabIndex = 4
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Tag = "Chartreuse"
        Me.RadioButton6.UseVisualStyleBackColor = False
        'RadioButton7
        Me.RadioButton7.BackColor = System.Drawing.Color.Brown
        Me.RadioButton7.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton7.Location = New System.Drawing.Point(180, 20)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton7.TabIndex = 8
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Tag = "Brown"
        Me.RadioButton7.UseVisualStyleBackColor = False
        'RadioButton8
        Me.RadioButton8.BackColor = System.Drawing.Color.SandyBrown
        Me.RadioButton8.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton8.Location = New System.Drawing.Point(160, 120)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton8.TabIndex = 6
        Me.RadioButton8.TabStop = True
        Me.RadioButton8.Tag = "SandyBrown"
        Me.RadioButton8.UseVisualStyleBackColor = False
        'RadioButton9
        Me.RadioButton9.BackColor = System.Drawing.Color.MediumTurquoise
        Me.RadioButton9.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton9.Location = New System.Drawing.Point(60, 60)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton9.TabIndex = 7
        Me.RadioButton9.TabStop = True
        Me.RadioButton9.Tag = "MediumTurquoise"
        Me.RadioButton9.UseVisualStyleBackColor = False
        'RadioButton10
        Me.RadioButton10.BackColor = System.Drawing.Color.RoyalBlue
        Me.RadioButton10.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton10.Location = New System.Drawing.Point(20, 40)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton10.TabIndex = 9
        Me.RadioButton10.TabStop = True
        Me.RadioButton10.Tag = "RoyalBlue"
        Me.RadioButton10.UseVisualStyleBackColor = False
        'RadioButton11
        Me.RadioButton11.BackColor = System.Drawing.Color.Peru
        Me.RadioButton11.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton11.Location = New System.Drawing.Point(160, 140)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton11.TabIndex = 10
        Me.RadioButton11.TabStop = True
        Me.RadioButton11.Tag = "Peru"
        Me.RadioButton11.UseVisualStyleBackColor = False
        'RadioButton12
        Me.RadioButton12.BackColor = System.Drawing.Color.MediumOrchid
        Me.RadioButton12.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton12.Location = New System.Drawing.Point(0, 120)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton12.TabIndex = 11
        Me.RadioButton12.TabStop = True
        Me.RadioButton12.Tag = "MediumOrchid"
        Me.RadioButton12.UseVisualStyleBackColor = False
        'RadioButton13
        Me.RadioButton13.BackColor = System.Drawing.Color.Gold
        Me.RadioButton13.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton13.Location = New System.Drawing.Point(160, 40)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton13.TabIndex = 12
        Me.RadioButton13.TabStop = True
        Me.RadioButton13.Tag = "Gold"
        Me.RadioButton13.UseVisualStyleBackColor = False
        'RadioButton14
        Me.RadioButton14.BackColor = System.Drawing.Color.OliveDrab
        Me.RadioButton14.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton14.Location = New System.Drawing.Point(80, 140)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton14.TabIndex = 13
        Me.RadioButton14.TabStop = True
        Me.RadioButton14.Tag = "OliveDrab"
        Me.RadioButton14.UseVisualStyleBackColor = False
        'RadioButton15
        Me.RadioButton15.BackColor = System.Drawing.Color.Green
        Me.RadioButton15.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton15.Location = New System.Drawing.Point(100, 20)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton15.TabIndex = 14
        Me.RadioButton15.TabStop = True
        Me.RadioButton15.Tag = "Green"
        Me.RadioButton15.UseVisualStyleBackColor = False
        'RadioButton16
        Me.RadioButton16.BackColor = System.Drawing.Color.BlueViolet
        Me.RadioButton16.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton16.Location = New System.Drawing.Point(0, 100)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton16.TabIndex = 15
        Me.RadioButton16.TabStop = True
        Me.RadioButton16.Tag = "BlueViolet"
        Me.RadioButton16.UseVisualStyleBackColor = False
        'RadioButton17
        Me.RadioButton17.BackColor = System.Drawing.Color.HotPink
        Me.RadioButton17.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton17.Location = New System.Drawing.Point(120, 60)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton17.TabIndex = 16
        Me.RadioButton17.TabStop = True
        Me.RadioButton17.Tag = "HotPink"
        Me.RadioButton17.UseVisualStyleBackColor = False
        'RadioButton18
        Me.RadioButton18.BackColor = System.Drawing.Color.CornflowerBlue
        Me.RadioButton18.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton18.Location = New System.Drawing.Point(20, 60)
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton18.TabIndex = 17
        Me.RadioButton18.TabStop = True
        Me.RadioButton18.Tag = "CornflowerBlue"
        Me.RadioButton18.UseVisualStyleBackColor = False
        'RadioButton19
        Me.RadioButton19.BackColor = System.Drawing.Color.Blue
        Me.RadioButton19.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton19.Location = New System.Drawing.Point(20, 20)
        Me.RadioButton19.Name = "RadioButton19"
        Me.RadioButton19.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton19.TabIndex = 18
        Me.RadioButton19.TabStop = True
        Me.RadioButton19.Tag = "Blue"
        Me.RadioButton19.UseVisualStyleBackColor = False
        'RadioButton20
        Me.RadioButton20.BackColor = System.Drawing.Color.DarkTurquoise
        Me.RadioButton20.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton20.Location = New System.Drawing.Point(40, 40)
        Me.RadioButton20.Name = "RadioButton20"
        Me.RadioButton20.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton20.TabIndex = 19
        Me.RadioButton20.TabStop = True
        Me.RadioButton20.Tag = "DarkTurquoise"
        Me.RadioButton20.UseVisualStyleBackColor = False
        'RadioButton21
        Me.RadioButton21.BackColor = System.Drawing.Color.Aquamarine
        Me.RadioButton21.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton21.Location = New System.Drawing.Point(60, 100)
        Me.RadioButton21.Name = "RadioButton21"
        Me.RadioButton21.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton21.TabIndex = 20
        Me.RadioButton21.TabStop = True
        Me.RadioButton21.Tag = "Aquamarine"
        Me.RadioButton21.UseVisualStyleBackColor = False
        'RadioButton22
        Me.RadioButton22.BackColor = System.Drawing.Color.MediumSeaGreen
        Me.RadioButton22.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton22.Location = New System.Drawing.Point(100, 60)
        Me.RadioButton22.Name = "RadioButton22"
        Me.RadioButton22.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton22.TabIndex = 21
        Me.RadioButton22.TabStop = True
        Me.RadioButton22.Tag = "MediumSeaGreen"
        Me.RadioButton22.UseVisualStyleBackColor = False
        'RadioButton23
        Me.RadioButton23.BackColor = System.Drawing.Color.Lime
        Me.RadioButton23.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton23.Location = New System.Drawing.Point(80, 0)
        Me.RadioButton23.Name = "RadioButton23"
        Me.RadioButton23.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton23.TabIndex = 22
        Me.RadioButton23.TabStop = True
        Me.RadioButton23.Tag = "Lime"
        Me.RadioButton23.UseVisualStyleBackColor = False
        'RadioButton24
        Me.RadioButton24.BackColor = System.Drawing.Color.Olive
        Me.RadioButton24.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton24.Location = New System.Drawing.Point(100, 160)
        Me.RadioButton24.Name = "RadioButton24"
        Me.RadioButton24.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton24.TabIndex = 23
        Me.RadioButton24.TabStop = True
        Me.RadioButton24.Tag = "Olive"
        Me.RadioButton24.UseVisualStyleBackColor = False
        'RadioButton25
        Me.RadioButton25.BackColor = System.Drawing.Color.DodgerBlue
        Me.RadioButton25.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton25.Location = New System.Drawing.Point(40, 0)
        Me.RadioButton25.Name = "RadioButton25"
        Me.RadioButton25.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton25.TabIndex = 24
        Me.RadioButton25.TabStop = True
        Me.RadioButton25.Tag = "DodgerBlue"
        Me.RadioButton25.UseVisualStyleBackColor = False
        'RadioButton26
        Me.RadioButton26.BackColor = System.Drawing.Color.DarkMagenta
        Me.RadioButton26.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton26.Location = New System.Drawing.Point(0, 40)
        Me.RadioButton26.Name = "RadioButton26"
        Me.RadioButton26.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton26.TabIndex = 25
        Me.RadioButton26.TabStop = True
        Me.RadioButton26.Tag = "DarkMagenta"
        Me.RadioButton26.UseVisualStyleBackColor = False
        'RadioButton27
        Me.RadioButton27.BackColor = System.Drawing.Color.Plum
        Me.RadioButton27.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton27.Location = New System.Drawing.Point(20, 120)
        Me.RadioButton27.Name = "RadioButton27"
        Me.RadioButton27.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton27.TabIndex = 26
        Me.RadioButton27.TabStop = True
        Me.RadioButton27.Tag = "Plum"
        Me.RadioButton27.UseVisualStyleBackColor = False
        'RadioButton28
        Me.RadioButton28.BackColor = System.Drawing.Color.DarkViolet
        Me.RadioButton28.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton28.Location = New System.Drawing.Point(140, 0)
        Me.RadioButton28.Name = "RadioButton28"
        Me.RadioButton28.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton28.TabIndex = 27
        Me.RadioButton28.TabStop = True
        Me.RadioButton28.Tag = "DarkViolet"
        Me.RadioButton28.UseVisualStyleBackColor = False
        'RadioButton29
        Me.RadioButton29.BackColor = System.Drawing.Color.Violet
        Me.RadioButton29.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton29.Location = New System.Drawing.Point(140, 60)
        Me.RadioButton29.Name = "RadioButton29"
        Me.RadioButton29.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton29.TabIndex = 28
        Me.RadioButton29.TabStop = True
        Me.RadioButton29.Tag = "Violet"
        Me.RadioButton29.UseVisualStyleBackColor = False
        'RadioButton30
        Me.RadioButton30.BackColor = System.Drawing.Color.Magenta
        Me.RadioButton30.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton30.Location = New System.Drawing.Point(140, 40)
        Me.RadioButton30.Name = "RadioButton30"
        Me.RadioButton30.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton30.TabIndex = 29
        Me.RadioButton30.TabStop = True
        Me.RadioButton30.Tag = "Magenta"
        Me.RadioButton30.UseVisualStyleBackColor = False
        'RadioButton31
        Me.RadioButton31.BackColor = System.Drawing.Color.DarkRed
        Me.RadioButton31.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton31.Location = New System.Drawing.Point(180, 0)
        Me.RadioButton31.Name = "RadioButton31"
        Me.RadioButton31.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton31.TabIndex = 30
        Me.RadioButton31.TabStop = True
        Me.RadioButton31.Tag = "DarkRed"
        Me.RadioButton31.UseVisualStyleBackColor = False
        'RadioButton32
        Me.RadioButton32.BackColor = System.Drawing.Color.IndianRed
        Me.RadioButton32.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton32.Location = New System.Drawing.Point(180, 40)
        Me.RadioButton32.Name = "RadioButton32"
        Me.RadioButton32.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton32.TabIndex = 31
        Me.RadioButton32.TabStop = True
        Me.RadioButton32.Tag = "IndianRed"
        Me.RadioButton32.UseVisualStyleBackColor = False
        'RadioButton33
        Me.RadioButton33.BackColor = System.Drawing.Color.Crimson
        Me.RadioButton33.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton33.Location = New System.Drawing.Point(120, 0)
        Me.RadioButton33.Name = "RadioButton33"
        Me.RadioButton33.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton33.TabIndex = 32
        Me.RadioButton33.TabStop = True
        Me.RadioButton33.Tag = "Crimson"
        Me.RadioButton33.UseVisualStyleBackColor = False
        'RadioButton34
        Me.RadioButton34.BackColor = System.Drawing.Color.Yellow
        Me.RadioButton34.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton34.Location = New System.Drawing.Point(0, 180)
        Me.RadioButton34.Name = "RadioButton34"
        Me.RadioButton34.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton34.TabIndex = 33
        Me.RadioButton34.TabStop = True
        Me.RadioButton34.Tag = "Yellow"
        Me.RadioButton34.UseVisualStyleBackColor = False
        'RadioButton36
        Me.RadioButton36.BackColor = System.Drawing.Color.GreenYellow
        Me.RadioButton36.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton36.Location = New System.Drawing.Point(80, 60)
        Me.RadioButton36.Name = "RadioButton36"
        Me.RadioButton36.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton36.TabIndex = 35
        Me.RadioButton36.TabStop = True
        Me.RadioButton36.Tag = "GreenYellow"
        Me.RadioButton36.UseVisualStyleBackColor = False
        'RadioButton37
        Me.RadioButton37.BackColor = System.Drawing.Color.LightCyan
        Me.RadioButton37.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton37.Location = New System.Drawing.Point(160, 220)
        Me.RadioButton37.Name = "RadioButton37"
        Me.RadioButton37.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton37.TabIndex = 36
        Me.RadioButton37.TabStop = True
        Me.RadioButton37.Tag = "LightCyan"
        Me.RadioButton37.UseVisualStyleBackColor = False
        'RadioButton38
        Me.RadioButton38.BackColor = System.Drawing.Color.DarkBlue
        Me.RadioButton38.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton38.Location = New System.Drawing.Point(40, 200)
        Me.RadioButton38.Name = "RadioButton38"
        Me.RadioButton38.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton38.TabIndex = 37
        Me.RadioButton38.TabStop = True
        Me.RadioButton38.Tag = "DarkBlue"
        Me.RadioButton38.UseVisualStyleBackColor = False
        'RadioButton39
        Me.RadioButton39.BackColor = System.Drawing.Color.DarkGreen
        Me.RadioButton39.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton39.Location = New System.Drawing.Point(100, 180)
        Me.RadioButton39.Name = "RadioButton39"
        Me.RadioButton39.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton39.TabIndex = 38
        Me.RadioButton39.TabStop = True
        Me.RadioButton39.Tag = "DarkGreen"
        Me.RadioButton39.UseVisualStyleBackColor = False
        'RadioButton40
        Me.RadioButton40.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton40.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton40.Location = New System.Drawing.Point(80, 220)
        Me.RadioButton40.Name = "RadioButton40"
        Me.RadioButton40.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton40.TabIndex = 39
        Me.RadioButton40.TabStop = True
        Me.RadioButton40.Tag = "WhiteSmoke"
        Me.RadioButton40.UseVisualStyleBackColor = False
        'RadioButton41
        Me.RadioButton41.BackColor = System.Drawing.Color.LightGreen
        Me.RadioButton41.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton41.Location = New System.Drawing.Point(60, 120)
        Me.RadioButton41.Name = "RadioButton41"
        Me.RadioButton41.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton41.TabIndex = 40
        Me.RadioButton41.TabStop = True
        Me.RadioButton41.Tag = "LightGreen"
        Me.RadioButton41.UseVisualStyleBackColor = False
        'RadioButton42
        Me.RadioButton42.BackColor = System.Drawing.Color.MistyRose
        Me.RadioButton42.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton42.Location = New System.Drawing.Point(0, 160)
        Me.RadioButton42.Name = "RadioButton42"
        Me.RadioButton42.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton42.TabIndex = 41
        Me.RadioButton42.TabStop = True
        Me.RadioButton42.Tag = "MistyRose"
        Me.RadioButton42.UseVisualStyleBackColor = False
        'RadioButton43
        Me.RadioButton43.BackColor = System.Drawing.Color.Orchid
        Me.RadioButton43.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton43.Location = New System.Drawing.Point(0, 140)
        Me.RadioButton43.Name = "RadioButton43"
        Me.RadioButton43.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton43.TabIndex = 42
        Me.RadioButton43.TabStop = True
        Me.RadioButton43.Tag = "Orchid"
        Me.RadioButton43.UseVisualStyleBackColor = False
        'RadioButton44
        Me.RadioButton44.BackColor = System.Drawing.Color.Moccasin
        Me.RadioButton44.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton44.Location = New System.Drawing.Point(120, 180)
        Me.RadioButton44.Name = "RadioButton44"
        Me.RadioButton44.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton44.TabIndex = 43
        Me.RadioButton44.TabStop = True
        Me.RadioButton44.Tag = "Moccasin"
        Me.RadioButton44.UseVisualStyleBackColor = False
        'RadioButton45
        Me.RadioButton45.BackColor = System.Drawing.Color.MediumSlateBlue
        Me.RadioButton45.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton45.Location = New System.Drawing.Point(20, 80)
        Me.RadioButton45.Name = "RadioButton45"
        Me.RadioButton45.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton45.TabIndex = 44
        Me.RadioButton45.TabStop = True
        Me.RadioButton45.Tag = "MediumSlateBlue"
        Me.RadioButton45.UseVisualStyleBackColor = False
        'RadioButton46
        Me.RadioButton46.BackColor = System.Drawing.Color.SlateGray
        Me.RadioButton46.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton46.Location = New System.Drawing.Point(140, 200)
        Me.RadioButton46.Name = "RadioButton46"
        Me.RadioButton46.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton46.TabIndex = 45
        Me.RadioButton46.TabStop = True
        Me.RadioButton46.Tag = "SlateGray"
        Me.RadioButton46.UseVisualStyleBackColor = False
        'RadioButton47
        Me.RadioButton47.BackColor = System.Drawing.Color.DarkCyan
        Me.RadioButton47.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton47.Location = New System.Drawing.Point(100, 100)
        Me.RadioButton47.Name = "RadioButton47"
        Me.RadioButton47.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton47.TabIndex = 46
        Me.RadioButton47.TabStop = True
        Me.RadioButton47.Tag = "DarkCyan"
        Me.RadioButton47.UseVisualStyleBackColor = False
        'RadioButton48
        Me.RadioButton48.BackColor = System.Drawing.Color.Fuchsia
        Me.RadioButton48.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton48.Location = New System.Drawing.Point(140, 20)
        Me.RadioButton48.Name = "RadioButton48"
        Me.RadioButton48.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton48.TabIndex = 47
        Me.RadioButton48.TabStop = True
        Me.RadioButton48.Tag = "Fuchsia"
        Me.RadioButton48.UseVisualStyleBackColor = False
        'RadioButton49
        Me.RadioButton49.BackColor = System.Drawing.Color.DarkOrchid
        Me.RadioButton49.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton49.Location = New System.Drawing.Point(0, 80)
        Me.RadioButton49.Name = "RadioButton49"
        Me.RadioButton49.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton49.TabIndex = 48
        Me.RadioButton49.TabStop = True
        Me.RadioButton49.Tag = "DarkOrchid"
        Me.RadioButton49.UseVisualStyleBackColor = False
        'RadioButton50
        Me.RadioButton50.BackColor = System.Drawing.Color.Tomato
        Me.RadioButton50.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton50.Location = New System.Drawing.Point(160, 0)
        Me.RadioButton50.Name = "RadioButton50"
        Me.RadioButton50.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton50.TabIndex = 49
        Me.RadioButton50.TabStop = True
        Me.RadioButton50.Tag = "Tomato"
        Me.RadioButton50.UseVisualStyleBackColor = False
        'RadioButton51
        Me.RadioButton51.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.RadioButton51.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton51.Location = New System.Drawing.Point(80, 200)
        Me.RadioButton51.Name = "RadioButton51"
        Me.RadioButton51.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton51.TabIndex = 50
        Me.RadioButton51.TabStop = True
        Me.RadioButton51.Tag = "DarkSlateBlue"
        Me.RadioButton51.UseVisualStyleBackColor = False
        'RadioButton52
        Me.RadioButton52.BackColor = System.Drawing.Color.DarkSlateGray
        Me.RadioButton52.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton52.Location = New System.Drawing.Point(100, 200)
        Me.RadioButton52.Name = "RadioButton52"
        Me.RadioButton52.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton52.TabIndex = 51
        Me.RadioButton52.TabStop = True
        Me.RadioButton52.Tag = "DarkSlateGray"
        Me.RadioButton52.UseVisualStyleBackColor = False
        'RadioButton53
        Me.RadioButton53.BackColor = System.Drawing.Color.DimGray
        Me.RadioButton53.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton53.Location = New System.Drawing.Point(120, 200)
        Me.RadioButton53.Name = "RadioButton53"
        Me.RadioButton53.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton53.TabIndex = 52
        Me.RadioButton53.TabStop = True
        Me.RadioButton53.Tag = "DimGray"
        Me.RadioButton53.UseVisualStyleBackColor = False
        'RadioButton54
        Me.RadioButton54.BackColor = System.Drawing.Color.LightSlateGray
        Me.RadioButton54.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton54.Location = New System.Drawing.Point(180, 200)
        Me.RadioButton54.Name = "RadioButton54"
        Me.RadioButton54.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton54.TabIndex = 53
        Me.RadioButton54.TabStop = True
        Me.RadioButton54.Tag = "LightSlateGray"
        Me.RadioButton54.UseVisualStyleBackColor = False
        'RadioButton55
        Me.RadioButton55.BackColor = System.Drawing.Color.Gray
        Me.RadioButton55.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton55.Location = New System.Drawing.Point(160, 200)
        Me.RadioButton55.Name = "RadioButton55"
        Me.RadioButton55.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton55.TabIndex = 54
        Me.RadioButton55.TabStop = True
        Me.RadioButton55.Tag = "Gray"
        Me.RadioButton55.UseVisualStyleBackColor = False
        'RadioButton56
        Me.RadioButton56.BackColor = System.Drawing.Color.DarkGray
        Me.RadioButton56.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton56.Location = New System.Drawing.Point(0, 220)
        Me.RadioButton56.Name = "RadioButton56"
        Me.RadioButton56.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton56.TabIndex = 55
        Me.RadioButton56.TabStop = True
        Me.RadioButton56.Tag = "DarkGray"
        Me.RadioButton56.UseVisualStyleBackColor = False
        'RadioButton57
        Me.RadioButton57.BackColor = System.Drawing.Color.Silver
        Me.RadioButton57.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton57.Location = New System.Drawing.Point(20, 220)
        Me.RadioButton57.Name = "RadioButton57"
        Me.RadioButton57.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton57.TabIndex = 56
        Me.RadioButton57.TabStop = True
        Me.RadioButton57.Tag = "Silver"
        Me.RadioButton57.UseVisualStyleBackColor = False
        'RadioButton58
        Me.RadioButton58.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton58.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton58.Location = New System.Drawing.Point(60, 220)
        Me.RadioButton58.Name = "RadioButton58"
        Me.RadioButton58.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton58.TabIndex = 57
        Me.RadioButton58.TabStop = True
        Me.RadioButton58.Tag = "Gainsboro"
        Me.RadioButton58.UseVisualStyleBackColor = False
        'RadioButton59
        Me.RadioButton59.BackColor = System.Drawing.Color.GhostWhite
        Me.RadioButton59.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton59.Location = New System.Drawing.Point(100, 220)
        Me.RadioButton59.Name = "RadioButton59"
        Me.RadioButton59.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton59.TabIndex = 58
        Me.RadioButton59.TabStop = True
        Me.RadioButton59.Tag = "GhostWhite"
        Me.RadioButton59.UseVisualStyleBackColor = False
        'RadioButton60
        Me.RadioButton60.BackColor = System.Drawing.Color.LightGray
        Me.RadioButton60.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton60.Location = New System.Drawing.Point(40, 220)
        Me.RadioButton60.Name = "RadioButton60"
        Me.RadioButton60.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton60.TabIndex = 59
        Me.RadioButton60.TabStop = True
        Me.RadioButton60.Tag = "LightGray"
        Me.RadioButton60.UseVisualStyleBackColor = False
        'RadioButton61
        Me.RadioButton61.BackColor = System.Drawing.Color.MidnightBlue
        Me.RadioButton61.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton61.Location = New System.Drawing.Point(20, 200)
        Me.RadioButton61.Name = "RadioButton61"
        Me.RadioButton61.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton61.TabIndex = 60
        Me.RadioButton61.TabStop = True
        Me.RadioButton61.Tag = "MidnightBlue"
        Me.RadioButton61.UseVisualStyleBackColor = False
        'RadioButton62
        Me.RadioButton62.BackColor = System.Drawing.Color.MediumBlue
        Me.RadioButton62.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton62.Location = New System.Drawing.Point(20, 0)
        Me.RadioButton62.Name = "RadioButton62"
        Me.RadioButton62.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton62.TabIndex = 61
        Me.RadioButton62.TabStop = True
        Me.RadioButton62.Tag = "MediumBlue"
        Me.RadioButton62.UseVisualStyleBackColor = False
        'RadioButton63
        Me.RadioButton63.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.RadioButton63.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton63.Location = New System.Drawing.Point(40, 20)
        Me.RadioButton63.Name = "RadioButton63"
        Me.RadioButton63.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton63.TabIndex = 62
        Me.RadioButton63.TabStop = True
        Me.RadioButton63.Tag = "DeepSkyBlue"
        Me.RadioButton63.UseVisualStyleBackColor = False
        'RadioButton64
        Me.RadioButton64.BackColor = System.Drawing.Color.SteelBlue
        Me.RadioButton64.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton64.Location = New System.Drawing.Point(40, 120)
        Me.RadioButton64.Name = "RadioButton64"
        Me.RadioButton64.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton64.TabIndex = 63
        Me.RadioButton64.TabStop = True
        Me.RadioButton64.Tag = "SteelBlue"
        Me.RadioButton64.UseVisualStyleBackColor = False
        'RadioButton65
        Me.RadioButton65.BackColor = System.Drawing.Color.LightSteelBlue
        Me.RadioButton65.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton65.Location = New System.Drawing.Point(40, 160)
        Me.RadioButton65.Name = "RadioButton65"
        Me.RadioButton65.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton65.TabIndex = 64
        Me.RadioButton65.TabStop = True
        Me.RadioButton65.Tag = "LightSteelBlue"
        Me.RadioButton65.UseVisualStyleBackColor = False
        'RadioButton66
        Me.RadioButton66.BackColor = System.Drawing.Color.SkyBlue
        Me.RadioButton66.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton66.Location = New System.Drawing.Point(40, 80)
        Me.RadioButton66.Name = "RadioButton66"
        Me.RadioButton66.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton66.TabIndex = 65
        Me.RadioButton66.TabStop = True
        Me.RadioButton66.Tag = "SkyBlue"
        Me.RadioButton66.UseVisualStyleBackColor = False
        'RadioButton67
        Me.RadioButton67.BackColor = System.Drawing.Color.PowderBlue
        Me.RadioButton67.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton67.Location = New System.Drawing.Point(40, 180)
        Me.RadioButton67.Name = "RadioButton67"
        Me.RadioButton67.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton67.TabIndex = 66
        Me.RadioButton67.TabStop = True
        Me.RadioButton67.Tag = "PowderBlue"
        Me.RadioButton67.UseVisualStyleBackColor = False
        'RadioButton68
        Me.RadioButton68.BackColor = System.Drawing.Color.PaleTurquoise
        Me.RadioButton68.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton68.Location = New System.Drawing.Point(60, 160)
        Me.RadioButton68.Name = "RadioButton68"
        Me.RadioButton68.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton68.TabIndex = 67
        Me.RadioButton68.TabStop = True
        Me.RadioButton68.Tag = "PaleTurquoise"
        Me.RadioButton68.UseVisualStyleBackColor = False
        'RadioButton69
        Me.RadioButton69.BackColor = System.Drawing.Color.Aqua
        Me.RadioButton69.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton69.Location = New System.Drawing.Point(60, 20)
        Me.RadioButton69.Name = "RadioButton69"
        Me.RadioButton69.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton69.TabIndex = 68
        Me.RadioButton69.TabStop = True
        Me.RadioButton69.Tag = "Aqua"
        Me.RadioButton69.UseVisualStyleBackColor = False
        'RadioButton70
        Me.RadioButton70.BackColor = System.Drawing.Color.Cyan
        Me.RadioButton70.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton70.Location = New System.Drawing.Point(60, 0)
        Me.RadioButton70.Name = "RadioButton70"
        Me.RadioButton70.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton70.TabIndex = 69
        Me.RadioButton70.TabStop = True
        Me.RadioButton70.Tag = "Cyan"
        Me.RadioButton70.UseVisualStyleBackColor = False
        'RadioButton71
        Me.RadioButton71.BackColor = System.Drawing.Color.Turquoise
        Me.RadioButton71.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton71.Location = New System.Drawing.Point(60, 80)
        Me.RadioButton71.Name = "RadioButton71"
        Me.RadioButton71.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton71.TabIndex = 70
        Me.RadioButton71.TabStop = True
        Me.RadioButton71.Tag = "Turquoise"
        Me.RadioButton71.UseVisualStyleBackColor = False
        'RadioButton72
        Me.RadioButton72.BackColor = System.Drawing.Color.Azure
        Me.RadioButton72.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton72.Location = New System.Drawing.Point(60, 180)
        Me.RadioButton72.Name = "RadioButton72"
        Me.RadioButton72.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton72.TabIndex = 71
        Me.RadioButton72.TabStop = True
        Me.RadioButton72.Tag = "Azure"
        Me.RadioButton72.UseVisualStyleBackColor = False
        'RadioButton73
        Me.RadioButton73.BackColor = System.Drawing.Color.MintCream
        Me.RadioButton73.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton73.Location = New System.Drawing.Point(140, 220)
        Me.RadioButton73.Name = "RadioButton73"
        Me.RadioButton73.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton73.TabIndex = 72
        Me.RadioButton73.TabStop = True
        Me.RadioButton73.Tag = "MintCream"
        Me.RadioButton73.UseVisualStyleBackColor = False
        'RadioButton74
        Me.RadioButton74.BackColor = System.Drawing.Color.AliceBlue
        Me.RadioButton74.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton74.Location = New System.Drawing.Point(120, 220)
        Me.RadioButton74.Name = "RadioButton74"
        Me.RadioButton74.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton74.TabIndex = 73
        Me.RadioButton74.TabStop = True
        Me.RadioButton74.Tag = "AliceBlue"
        Me.RadioButton74.UseVisualStyleBackColor = False
        'RadioButton75
        Me.RadioButton75.BackColor = System.Drawing.Color.Teal
        Me.RadioButton75.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton75.Location = New System.Drawing.Point(100, 120)
        Me.RadioButton75.Name = "RadioButton75"
        Me.RadioButton75.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton75.TabIndex = 74
        Me.RadioButton75.TabStop = True
        Me.RadioButton75.Tag = "Teal"
        Me.RadioButton75.UseVisualStyleBackColor = False
        'RadioButton76
        Me.RadioButton76.BackColor = System.Drawing.Color.CadetBlue
        Me.RadioButton76.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton76.Location = New System.Drawing.Point(40, 100)
        Me.RadioButton76.Name = "RadioButton76"
        Me.RadioButton76.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton76.TabIndex = 75
        Me.RadioButton76.TabStop = True
        Me.RadioButton76.Tag = "CadetBlue"
        Me.RadioButton76.UseVisualStyleBackColor = False
        'RadioButton77
        Me.RadioButton77.BackColor = System.Drawing.Color.MediumAquamarine
        Me.RadioButton77.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton77.Location = New System.Drawing.Point(80, 160)
        Me.RadioButton77.Name = "RadioButton77"
        Me.RadioButton77.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton77.TabIndex = 76
        Me.RadioButton77.TabStop = True
        Me.RadioButton77.Tag = "MediumAquamarine"
        Me.RadioButton77.UseVisualStyleBackColor = False
        'RadioButton78
        Me.RadioButton78.BackColor = System.Drawing.Color.Honeydew
        Me.RadioButton78.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton78.Location = New System.Drawing.Point(160, 240)
        Me.RadioButton78.Name = "RadioButton78"
        Me.RadioButton78.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton78.TabIndex = 77
        Me.RadioButton78.TabStop = True
        Me.RadioButton78.Tag = "HoneyDew"
        Me.RadioButton78.UseVisualStyleBackColor = False
        'RadioButton79
        Me.RadioButton79.BackColor = System.Drawing.Color.LightSeaGreen
        Me.RadioButton79.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton79.Location = New System.Drawing.Point(100, 140)
        Me.RadioButton79.Name = "RadioButton79"
        Me.RadioButton79.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton79.TabIndex = 78
        Me.RadioButton79.TabStop = True
        Me.RadioButton79.Tag = "LightSeaGreen"
        Me.RadioButton79.UseVisualStyleBackColor = False
        'RadioButton80
        Me.RadioButton80.BackColor = System.Drawing.Color.ForestGreen
        Me.RadioButton80.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton80.Location = New System.Drawing.Point(100, 80)
        Me.RadioButton80.Name = "RadioButton80"
        Me.RadioButton80.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton80.TabIndex = 79
        Me.RadioButton80.TabStop = True
        Me.RadioButton80.Tag = "ForestGreen"
        Me.RadioButton80.UseVisualStyleBackColor = False
        'RadioButton81
        Me.RadioButton81.BackColor = System.Drawing.Color.SeaGreen
        Me.RadioButton81.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton81.Location = New System.Drawing.Point(100, 40)
        Me.RadioButton81.Name = "RadioButton81"
        Me.RadioButton81.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton81.TabIndex = 80
        Me.RadioButton81.TabStop = True
        Me.RadioButton81.Tag = "SeaGreen"
        Me.RadioButton81.UseVisualStyleBackColor = False
        'RadioButton82
        Me.RadioButton82.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.RadioButton82.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton82.Location = New System.Drawing.Point(60, 40)
        Me.RadioButton82.Name = "RadioButton82"
        Me.RadioButton82.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton82.TabIndex = 81
        Me.RadioButton82.TabStop = True
        Me.RadioButton82.Tag = "MediumSpringGreen"
        Me.RadioButton82.UseVisualStyleBackColor = False
        'RadioButton83
        Me.RadioButton83.BackColor = System.Drawing.Color.SpringGreen
        Me.RadioButton83.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton83.Location = New System.Drawing.Point(80, 80)
        Me.RadioButton83.Name = "RadioButton83"
        Me.RadioButton83.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton83.TabIndex = 82
        Me.RadioButton83.TabStop = True
        Me.RadioButton83.Tag = "SpringGreen"
        Me.RadioButton83.UseVisualStyleBackColor = False
        'RadioButton84
        Me.RadioButton84.BackColor = System.Drawing.Color.LawnGreen
        Me.RadioButton84.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton84.Location = New System.Drawing.Point(80, 20)
        Me.RadioButton84.Name = "RadioButton84"
        Me.RadioButton84.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton84.TabIndex = 83
        Me.RadioButton84.TabStop = True
        Me.RadioButton84.Tag = "LawnGreen"
        Me.RadioButton84.UseVisualStyleBackColor = False
        'RadioButton85
        Me.RadioButton85.BackColor = System.Drawing.Color.PaleGreen
        Me.RadioButton85.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton85.Location = New System.Drawing.Point(60, 140)
        Me.RadioButton85.Name = "RadioButton85"
        Me.RadioButton85.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton85.TabIndex = 84
        Me.RadioButton85.TabStop = True
        Me.RadioButton85.Tag = "PaleGreen"
        Me.RadioButton85.UseVisualStyleBackColor = False
        'RadioButton86
        Me.RadioButton86.BackColor = System.Drawing.Color.YellowGreen
        Me.RadioButton86.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton86.Location = New System.Drawing.Point(80, 120)
        Me.RadioButton86.Name = "RadioButton86"
        Me.RadioButton86.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton86.TabIndex = 85
        Me.RadioButton86.TabStop = True
        Me.RadioButton86.Tag = "YellowGreen"
        Me.RadioButton86.UseVisualStyleBackColor = False
        'RadioButton87
        Me.RadioButton87.BackColor = System.Drawing.Color.DarkOliveGreen
        Me.RadioButton87.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton87.Location = New System.Drawing.Point(100, 0)
        Me.RadioButton87.Name = "RadioButton87"
        Me.RadioButton87.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton87.TabIndex = 86
        Me.RadioButton87.TabStop = True
        Me.RadioButton87.Tag = "DarkOliveGreen"
        Me.RadioButton87.UseVisualStyleBackColor = False
        'RadioButton88
        Me.RadioButton88.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.RadioButton88.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton88.Location = New System.Drawing.Point(80, 180)
        Me.RadioButton88.Name = "RadioButton88"
        Me.RadioButton88.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton88.TabIndex = 87
        Me.RadioButton88.TabStop = True
        Me.RadioButton88.Tag = "DarkSeaGreen"
        Me.RadioButton88.UseVisualStyleBackColor = False
        'RadioButton89
        Me.RadioButton89.BackColor = System.Drawing.Color.DarkKhaki
        Me.RadioButton89.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton89.Location = New System.Drawing.Point(160, 160)
        Me.RadioButton89.Name = "RadioButton89"
        Me.RadioButton89.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton89.TabIndex = 88
        Me.RadioButton89.TabStop = True
        Me.RadioButton89.Tag = "DarkKhaki"
        Me.RadioButton89.UseVisualStyleBackColor = False
        'RadioButton90
        Me.RadioButton90.BackColor = System.Drawing.Color.Khaki
        Me.RadioButton90.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton90.Location = New System.Drawing.Point(20, 180)
        Me.RadioButton90.Name = "RadioButton90"
        Me.RadioButton90.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton90.TabIndex = 89
        Me.RadioButton90.TabStop = True
        Me.RadioButton90.Tag = "Khaki"
        Me.RadioButton90.UseVisualStyleBackColor = False
        'RadioButton91
        Me.RadioButton91.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.RadioButton91.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton91.Location = New System.Drawing.Point(180, 240)
        Me.RadioButton91.Name = "RadioButton91"
        Me.RadioButton91.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton91.TabIndex = 90
        Me.RadioButton91.TabStop = True
        Me.RadioButton91.Tag = "PaleGoldenrod"
        Me.RadioButton91.UseVisualStyleBackColor = False
        'RadioButton92
        Me.RadioButton92.BackColor = System.Drawing.Color.Beige
        Me.RadioButton92.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton92.Location = New System.Drawing.Point(140, 260)
        Me.RadioButton92.Name = "RadioButton92"
        Me.RadioButton92.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton92.TabIndex = 91
        Me.RadioButton92.TabStop = True
        Me.RadioButton92.Tag = "Beige"
        Me.RadioButton92.UseVisualStyleBackColor = False
        'RadioButton93
        Me.RadioButton93.BackColor = System.Drawing.Color.Indigo
        Me.RadioButton93.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton93.Location = New System.Drawing.Point(0, 0)
        Me.RadioButton93.Name = "RadioButton93"
        Me.RadioButton93.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton93.TabIndex = 92
        Me.RadioButton93.TabStop = True
        Me.RadioButton93.Tag = "Indigo"
        Me.RadioButton93.UseVisualStyleBackColor = False
        'RadioButton94
        Me.RadioButton94.BackColor = System.Drawing.Color.SlateBlue
        Me.RadioButton94.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton94.Location = New System.Drawing.Point(40, 140)
        Me.RadioButton94.Name = "RadioButton94"
        Me.RadioButton94.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton94.TabIndex = 93
        Me.RadioButton94.TabStop = True
        Me.RadioButton94.Tag = "SlateBlue"
        Me.RadioButton94.UseVisualStyleBackColor = False
        'RadioButton95
        Me.RadioButton95.BackColor = System.Drawing.Color.Purple
        Me.RadioButton95.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton95.Location = New System.Drawing.Point(0, 20)
        Me.RadioButton95.Name = "RadioButton95"
        Me.RadioButton95.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton95.TabIndex = 94
        Me.RadioButton95.TabStop = True
        Me.RadioButton95.Tag = "Purple"
        Me.RadioButton95.UseVisualStyleBackColor = False
        'RadioButton96
        Me.RadioButton96.BackColor = System.Drawing.Color.MediumPurple
        Me.RadioButton96.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton96.Location = New System.Drawing.Point(20, 100)
        Me.RadioButton96.Name = "RadioButton96"
        Me.RadioButton96.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton96.TabIndex = 95
        Me.RadioButton96.TabStop = True
        Me.RadioButton96.Tag = "MediumPurple"
        Me.RadioButton96.UseVisualStyleBackColor = False
        'RadioButton97
        Me.RadioButton97.BackColor = System.Drawing.Color.Lavender
        Me.RadioButton97.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton97.Location = New System.Drawing.Point(180, 220)
        Me.RadioButton97.Name = "RadioButton97"
        Me.RadioButton97.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton97.TabIndex = 96
        Me.RadioButton97.TabStop = True
        Me.RadioButton97.Tag = "Lavender"
        Me.RadioButton97.UseVisualStyleBackColor = False
        'RadioButton98
        Me.RadioButton98.BackColor = System.Drawing.Color.MediumVioletRed
        Me.RadioButton98.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton98.Location = New System.Drawing.Point(0, 60)
        Me.RadioButton98.Name = "RadioButton98"
        Me.RadioButton98.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton98.TabIndex = 97
        Me.RadioButton98.TabStop = True
        Me.RadioButton98.Tag = "MediumVioletRed"
        Me.RadioButton98.UseVisualStyleBackColor = False
        'RadioButton99
        Me.RadioButton99.BackColor = System.Drawing.Color.PaleVioletRed
        Me.RadioButton99.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton99.Location = New System.Drawing.Point(140, 100)
        Me.RadioButton99.Name = "RadioButton99"
        Me.RadioButton99.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton99.TabIndex = 98
        Me.RadioButton99.TabStop = True
        Me.RadioButton99.Tag = "PaleVioletRed"
        Me.RadioButton99.UseVisualStyleBackColor = False
        'RadioButton100
        Me.RadioButton100.BackColor = System.Drawing.Color.PaleVioletRed
        Me.RadioButton100.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton100.Location = New System.Drawing.Point(140, 80)
        Me.RadioButton100.Name = "RadioButton100"
        Me.RadioButton100.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton100.TabIndex = 99
        Me.RadioButton100.TabStop = True
        Me.RadioButton100.Tag = "DeepPink"
        Me.RadioButton100.UseVisualStyleBackColor = False
        'RadioButton101
        Me.RadioButton101.BackColor = System.Drawing.Color.Pink
        Me.RadioButton101.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton101.Location = New System.Drawing.Point(20, 140)
        Me.RadioButton101.Name = "RadioButton101"
        Me.RadioButton101.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton101.TabIndex = 100
        Me.RadioButton101.TabStop = True
        Me.RadioButton101.Tag = "Pink"
        Me.RadioButton101.UseVisualStyleBackColor = False
        'RadioButton102
        Me.RadioButton102.BackColor = System.Drawing.Color.Thistle
        Me.RadioButton102.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton102.Location = New System.Drawing.Point(140, 160)
        Me.RadioButton102.Name = "RadioButton102"
        Me.RadioButton102.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton102.TabIndex = 101
        Me.RadioButton102.TabStop = True
        Me.RadioButton102.Tag = "Thistle"
        Me.RadioButton102.UseVisualStyleBackColor = False
        'RadioButton103
        Me.RadioButton103.BackColor = System.Drawing.Color.LavenderBlush
        Me.RadioButton103.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton103.Location = New System.Drawing.Point(180, 260)
        Me.RadioButton103.Name = "RadioButton103"
        Me.RadioButton103.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton103.TabIndex = 102
        Me.RadioButton103.TabStop = True
        Me.RadioButton103.Tag = "LavenderBlush"
        Me.RadioButton103.UseVisualStyleBackColor = False
        'RadioButton104
        Me.RadioButton104.BackColor = System.Drawing.Color.SeaShell
        Me.RadioButton104.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton104.Location = New System.Drawing.Point(160, 260)
        Me.RadioButton104.Name = "RadioButton104"
        Me.RadioButton104.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton104.TabIndex = 103
        Me.RadioButton104.TabStop = True
        Me.RadioButton104.Tag = "SeaShell"
        Me.RadioButton104.UseVisualStyleBackColor = False
        'RadioButton105
        Me.RadioButton105.BackColor = System.Drawing.Color.Firebrick
        Me.RadioButton105.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton105.Location = New System.Drawing.Point(180, 140)
        Me.RadioButton105.Name = "RadioButton105"
        Me.RadioButton105.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton105.TabIndex = 104
        Me.RadioButton105.TabStop = True
        Me.RadioButton105.Tag = "FireBrick"
        Me.RadioButton105.UseVisualStyleBackColor = False
        'RadioButton106
        Me.RadioButton106.BackColor = System.Drawing.Color.SaddleBrown
        Me.RadioButton106.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton106.Location = New System.Drawing.Point(180, 80)
        Me.RadioButton106.Name = "RadioButton106"
        Me.RadioButton106.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton106.TabIndex = 105
        Me.RadioButton106.TabStop = True
        Me.RadioButton106.Tag = "SaddleBrown"
        Me.RadioButton106.UseVisualStyleBackColor = False
        'RadioButton107
        Me.RadioButton107.BackColor = System.Drawing.Color.Sienna
        Me.RadioButton107.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton107.Location = New System.Drawing.Point(180, 160)
        Me.RadioButton107.Name = "RadioButton107"
        Me.RadioButton107.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton107.TabIndex = 106
        Me.RadioButton107.TabStop = True
        Me.RadioButton107.Tag = "Sienna"
        Me.RadioButton107.UseVisualStyleBackColor = False
        'RadioButton108
        Me.RadioButton108.BackColor = System.Drawing.Color.Chocolate
        Me.RadioButton108.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton108.Location = New System.Drawing.Point(180, 60)
        Me.RadioButton108.Name = "RadioButton108"
        Me.RadioButton108.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton108.TabIndex = 107
        Me.RadioButton108.TabStop = True
        Me.RadioButton108.Tag = "Chocolate"
        Me.RadioButton108.UseVisualStyleBackColor = False
        'RadioButton109
        Me.RadioButton109.BackColor = System.Drawing.Color.DarkGoldenrod
        Me.RadioButton109.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton109.Location = New System.Drawing.Point(180, 100)
        Me.RadioButton109.Name = "RadioButton109"
        Me.RadioButton109.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton109.TabIndex = 108
        Me.RadioButton109.TabStop = True
        Me.RadioButton109.Tag = "DarkGoldenrod"
        Me.RadioButton109.UseVisualStyleBackColor = False
        'RadioButton110
        Me.RadioButton110.BackColor = System.Drawing.Color.Goldenrod
        Me.RadioButton110.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton110.Location = New System.Drawing.Point(180, 120)
        Me.RadioButton110.Name = "RadioButton110"
        Me.RadioButton110.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton110.TabIndex = 109
        Me.RadioButton110.TabStop = True
        Me.RadioButton110.Tag = "Goldenrod"
        Me.RadioButton110.UseVisualStyleBackColor = False
        'RadioButton111
        Me.RadioButton111.BackColor = System.Drawing.Color.Wheat
        Me.RadioButton111.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton111.Location = New System.Drawing.Point(140, 180)
        Me.RadioButton111.Name = "RadioButton111"
        Me.RadioButton111.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton111.TabIndex = 110
        Me.RadioButton111.TabStop = True
        Me.RadioButton111.Tag = "Wheat"
        Me.RadioButton111.UseVisualStyleBackColor = False
        'RadioButton112
        Me.RadioButton112.BackColor = System.Drawing.Color.BurlyWood
        Me.RadioButton112.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton112.Location = New System.Drawing.Point(120, 120)
        Me.RadioButton112.Name = "RadioButton112"
        Me.RadioButton112.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton112.TabIndex = 111
        Me.RadioButton112.TabStop = True
        Me.RadioButton112.Tag = "BurlyWood"
        Me.RadioButton112.UseVisualStyleBackColor = False
        'RadioButton113
        Me.RadioButton113.BackColor = System.Drawing.Color.Tan
        Me.RadioButton113.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton113.Location = New System.Drawing.Point(120, 140)
        Me.RadioButton113.Name = "RadioButton113"
        Me.RadioButton113.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton113.TabIndex = 112
        Me.RadioButton113.TabStop = True
        Me.RadioButton113.Tag = "Tan"
        Me.RadioButton113.UseVisualStyleBackColor = False
        'RadioButton114
        Me.RadioButton114.BackColor = System.Drawing.Color.RosyBrown
        Me.RadioButton114.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton114.Location = New System.Drawing.Point(160, 180)
        Me.RadioButton114.Name = "RadioButton114"
        Me.RadioButton114.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton114.TabIndex = 113
        Me.RadioButton114.TabStop = True
        Me.RadioButton114.Tag = "RosyBrown"
        Me.RadioButton114.UseVisualStyleBackColor = False
        'RadioButton115
        Me.RadioButton115.BackColor = System.Drawing.Color.Coral
        Me.RadioButton115.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton115.Location = New System.Drawing.Point(160, 20)
        Me.RadioButton115.Name = "RadioButton115"
        Me.RadioButton115.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton115.TabIndex = 114
        Me.RadioButton115.TabStop = True
        Me.RadioButton115.Tag = "Coral"
        Me.RadioButton115.UseVisualStyleBackColor = False
        'RadioButton116
        Me.RadioButton116.BackColor = System.Drawing.Color.DarkOrange
        Me.RadioButton116.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton116.Location = New System.Drawing.Point(120, 80)
        Me.RadioButton116.Name = "RadioButton116"
        Me.RadioButton116.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton116.TabIndex = 115
        Me.RadioButton116.TabStop = True
        Me.RadioButton116.Tag = "DarkOrange"
        Me.RadioButton116.UseVisualStyleBackColor = False
        'RadioButton117
        Me.RadioButton117.BackColor = System.Drawing.Color.Orange
        Me.RadioButton117.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton117.Location = New System.Drawing.Point(120, 100)
        Me.RadioButton117.Name = "RadioButton117"
        Me.RadioButton117.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton117.TabIndex = 116
        Me.RadioButton117.TabStop = True
        Me.RadioButton117.Tag = "Orange"
        Me.RadioButton117.UseVisualStyleBackColor = False
        'RadioButton118
        Me.RadioButton118.BackColor = System.Drawing.Color.OrangeRed
        Me.RadioButton118.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton118.Location = New System.Drawing.Point(120, 40)
        Me.RadioButton118.Name = "RadioButton118"
        Me.RadioButton118.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton118.TabIndex = 117
        Me.RadioButton118.TabStop = True
        Me.RadioButton118.Tag = "OrangeRed"
        Me.RadioButton118.UseVisualStyleBackColor = False
        'RadioButton119
        Me.RadioButton119.BackColor = System.Drawing.Color.LightCoral
        Me.RadioButton119.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton119.Location = New System.Drawing.Point(140, 120)
        Me.RadioButton119.Name = "RadioButton119"
        Me.RadioButton119.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton119.TabIndex = 118
        Me.RadioButton119.TabStop = True
        Me.RadioButton119.Tag = "LightCoral"
        Me.RadioButton119.UseVisualStyleBackColor = False
        'RadioButton120
        Me.RadioButton120.BackColor = System.Drawing.Color.DarkSalmon
        Me.RadioButton120.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton120.Location = New System.Drawing.Point(160, 100)
        Me.RadioButton120.Name = "RadioButton120"
        Me.RadioButton120.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton120.TabIndex = 119
        Me.RadioButton120.TabStop = True
        Me.RadioButton120.Tag = "DarkSalmon"
        Me.RadioButton120.UseVisualStyleBackColor = False
        'RadioButton121
        Me.RadioButton121.BackColor = System.Drawing.Color.Salmon
        Me.RadioButton121.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton121.Location = New System.Drawing.Point(160, 80)
        Me.RadioButton121.Name = "RadioButton121"
        Me.RadioButton121.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton121.TabIndex = 120
        Me.RadioButton121.TabStop = True
        Me.RadioButton121.Tag = "Salmon"
        Me.RadioButton121.UseVisualStyleBackColor = False
        'RadioButton122
        Me.RadioButton122.BackColor = System.Drawing.Color.LightSalmon
        Me.RadioButton122.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton122.Location = New System.Drawing.Point(160, 60)
        Me.RadioButton122.Name = "RadioButton122"
        Me.RadioButton122.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton122.TabIndex = 121
        Me.RadioButton122.TabStop = True
        Me.RadioButton122.Tag = "LightSalmon"
        Me.RadioButton122.UseVisualStyleBackColor = False
        'RadioButton123
        Me.RadioButton123.BackColor = System.Drawing.Color.PeachPuff
        Me.RadioButton123.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton123.Location = New System.Drawing.Point(120, 160)
        Me.RadioButton123.Name = "RadioButton123"
        Me.RadioButton123.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton123.TabIndex = 122
        Me.RadioButton123.TabStop = True
        Me.RadioButton123.Tag = "PeachPuff"
        Me.RadioButton123.UseVisualStyleBackColor = False
        'RadioButton124
        Me.RadioButton124.BackColor = System.Drawing.Color.NavajoWhite
        Me.RadioButton124.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton124.Location = New System.Drawing.Point(20, 160)
        Me.RadioButton124.Name = "RadioButton124"
        Me.RadioButton124.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton124.TabIndex = 123
        Me.RadioButton124.TabStop = True
        Me.RadioButton124.Tag = "NavajoWhite"
        Me.RadioButton124.UseVisualStyleBackColor = False
        'RadioButton125
        Me.RadioButton125.BackColor = System.Drawing.Color.Bisque
        Me.RadioButton125.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton125.Location = New System.Drawing.Point(180, 180)
        Me.RadioButton125.Name = "RadioButton125"
        Me.RadioButton125.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton125.TabIndex = 124
        Me.RadioButton125.TabStop = True
        Me.RadioButton125.Tag = "Bisque"
        Me.RadioButton125.UseVisualStyleBackColor = False
        'RadioButton126
        Me.RadioButton126.BackColor = System.Drawing.Color.BlanchedAlmond
        Me.RadioButton126.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton126.Location = New System.Drawing.Point(0, 240)
        Me.RadioButton126.Name = "RadioButton126"
        Me.RadioButton126.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton126.TabIndex = 125
        Me.RadioButton126.TabStop = True
        Me.RadioButton126.Tag = "BlanchedAlmond"
        Me.RadioButton126.UseVisualStyleBackColor = False
        'RadioButton127
        Me.RadioButton127.BackColor = System.Drawing.Color.PapayaWhip
        Me.RadioButton127.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton127.Location = New System.Drawing.Point(20, 240)
        Me.RadioButton127.Name = "RadioButton127"
        Me.RadioButton127.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton127.TabIndex = 126
        Me.RadioButton127.TabStop = True
        Me.RadioButton127.Tag = "PapayaWhip"
        Me.RadioButton127.UseVisualStyleBackColor = False
        'RadioButton128
        Me.RadioButton128.BackColor = System.Drawing.Color.AntiqueWhite
        Me.RadioButton128.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton128.Location = New System.Drawing.Point(40, 240)
        Me.RadioButton128.Name = "RadioButton128"
        Me.RadioButton128.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton128.TabIndex = 127
        Me.RadioButton128.TabStop = True
        Me.RadioButton128.Tag = "AntiqueWhite"
        Me.RadioButton128.UseVisualStyleBackColor = False
        'RadioButton129
        Me.RadioButton129.BackColor = System.Drawing.Color.Linen
        Me.RadioButton129.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton129.Location = New System.Drawing.Point(60, 240)
        Me.RadioButton129.Name = "RadioButton129"
        Me.RadioButton129.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton129.TabIndex = 128
        Me.RadioButton129.TabStop = True
        Me.RadioButton129.Tag = "Linen"
        Me.RadioButton129.UseVisualStyleBackColor = False
        'RadioButton130
        Me.RadioButton130.BackColor = System.Drawing.Color.OldLace
        Me.RadioButton130.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton130.Location = New System.Drawing.Point(80, 240)
        Me.RadioButton130.Name = "RadioButton130"
        Me.RadioButton130.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton130.TabIndex = 129
        Me.RadioButton130.TabStop = True
        Me.RadioButton130.Tag = "OldLace"
        Me.RadioButton130.UseVisualStyleBackColor = False
        'RadioButton131
        Me.RadioButton131.BackColor = System.Drawing.Color.LemonChiffon
        Me.RadioButton131.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton131.Location = New System.Drawing.Point(100, 240)
        Me.RadioButton131.Name = "RadioButton131"
        Me.RadioButton131.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton131.TabIndex = 130
        Me.RadioButton131.TabStop = True
        Me.RadioButton131.Tag = "LemonChiffon"
        Me.RadioButton131.UseVisualStyleBackColor = False
        'RadioButton132
        Me.RadioButton132.BackColor = System.Drawing.Color.Cornsilk
        Me.RadioButton132.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton132.Location = New System.Drawing.Point(120, 240)
        Me.RadioButton132.Name = "RadioButton132"
        Me.RadioButton132.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton132.TabIndex = 131
        Me.RadioButton132.TabStop = True
        Me.RadioButton132.Tag = "Cornsilk"
        Me.RadioButton132.UseVisualStyleBackColor = False
        'RadioButton133
        Me.RadioButton133.BackColor = System.Drawing.Color.Ivory
        Me.RadioButton133.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton133.Location = New System.Drawing.Point(140, 240)
        Me.RadioButton133.Name = "RadioButton133"
        Me.RadioButton133.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton133.TabIndex = 132
        Me.RadioButton133.TabStop = True
        Me.RadioButton133.Tag = "Ivory"
        Me.RadioButton133.UseVisualStyleBackColor = False
        'RadioButton134
        Me.RadioButton134.BackColor = System.Drawing.Color.Ivory
        Me.RadioButton134.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton134.Location = New System.Drawing.Point(0, 260)
        Me.RadioButton134.Name = "RadioButton134"
        Me.RadioButton134.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton134.TabIndex = 133
        Me.RadioButton134.TabStop = True
        Me.RadioButton134.Tag = "Ivory"
        Me.RadioButton134.UseVisualStyleBackColor = False
        'RadioButton135
        Me.RadioButton135.BackColor = System.Drawing.Color.Ivory
        Me.RadioButton135.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton135.Location = New System.Drawing.Point(20, 260)
        Me.RadioButton135.Name = "RadioButton135"
        Me.RadioButton135.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton135.TabIndex = 134
        Me.RadioButton135.TabStop = True
        Me.RadioButton135.Tag = "Ivory"
        Me.RadioButton135.UseVisualStyleBackColor = False
        'RadioButton136
        Me.RadioButton136.BackColor = System.Drawing.Color.Ivory
        Me.RadioButton136.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton136.Location = New System.Drawing.Point(40, 260)
        Me.RadioButton136.Name = "RadioButton136"
        Me.RadioButton136.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton136.TabIndex = 135
        Me.RadioButton136.TabStop = True
        Me.RadioButton136.Tag = "Ivory"
        Me.RadioButton136.UseVisualStyleBackColor = False
        'RadioButton137
        Me.RadioButton137.BackColor = System.Drawing.Color.FloralWhite
        Me.RadioButton137.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton137.Location = New System.Drawing.Point(60, 260)
        Me.RadioButton137.Name = "RadioButton137"
        Me.RadioButton137.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton137.TabIndex = 136
        Me.RadioButton137.TabStop = True
        Me.RadioButton137.Tag = "FloralWhite"
        Me.RadioButton137.UseVisualStyleBackColor = False
        'RadioButton138
        Me.RadioButton138.BackColor = System.Drawing.Color.Snow
        Me.RadioButton138.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton138.Location = New System.Drawing.Point(80, 260)
        Me.RadioButton138.Name = "RadioButton138"
        Me.RadioButton138.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton138.TabIndex = 137
        Me.RadioButton138.TabStop = True
        Me.RadioButton138.Tag = "Snow"
        Me.RadioButton138.UseVisualStyleBackColor = False
        'RadioButton139
        Me.RadioButton139.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.RadioButton139.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton139.Location = New System.Drawing.Point(100, 260)
        Me.RadioButton139.Name = "RadioButton139"
        Me.RadioButton139.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton139.TabIndex = 138
        Me.RadioButton139.TabStop = True
        Me.RadioButton139.Tag = "LightGoldenrodYellow"
        Me.RadioButton139.UseVisualStyleBackColor = False
        'RadioButton140
        Me.RadioButton140.BackColor = System.Drawing.Color.White
        Me.RadioButton140.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton140.Location = New System.Drawing.Point(120, 260)
        Me.RadioButton140.Name = "RadioButton140"
        Me.RadioButton140.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton140.TabIndex = 139
        Me.RadioButton140.TabStop = True
        Me.RadioButton140.Tag = "White"
        Me.RadioButton140.UseVisualStyleBackColor = False
        'RadioButton141
        Me.RadioButton141.BackColor = System.Drawing.Color.Black
        Me.RadioButton141.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton141.Location = New System.Drawing.Point(0, 200)
        Me.RadioButton141.Name = "RadioButton141"
        Me.RadioButton141.Size = New System.Drawing.Size(20, 20)
        Me.RadioButton141.TabIndex = 140
        Me.RadioButton141.TabStop = True
        Me.RadioButton141.Tag = "Black"
        Me.RadioButton141.UseVisualStyleBackColor = False
        'Panel3
        Me.Panel3.Controls.Add(Me.Button21)
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.ListBox1)
        Me.Panel3.Location = New System.Drawing.Point(0, 91)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(228, 190)
        Me.Panel3.TabIndex = 1
        Me.Panel3.Visible = False
        'Panel4
        Me.Panel4.Controls.Add(Me.PictureBox2)
        Me.Panel4.Location = New System.Drawing.Point(231, 119)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(554, 58)
        Me.Panel4.TabIndex = 2
        'PictureBox2
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(314, 58)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        'FormMGO
        Me.AcceptButton = Me.Button7
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(784, 961)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMGO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormMGO"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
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
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton18 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton20 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton21 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton22 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton23 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton24 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton25 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton26 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton27 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton28 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton29 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton30 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton31 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton32 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton33 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton34 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton36 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton37 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton38 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton39 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton40 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton41 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton42 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton43 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton44 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton45 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton46 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton47 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton48 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton49 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton50 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton51 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton52 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton53 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton54 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton55 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton56 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton57 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton58 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton59 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton60 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton61 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton62 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton63 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton64 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton65 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton66 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton67 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton68 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton69 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton70 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton71 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton72 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton73 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton74 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton75 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton76 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton77 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton78 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton79 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton80 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton81 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton82 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton83 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton84 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton85 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton86 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton87 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton88 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton89 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton90 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton91 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton92 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton93 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton94 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton95 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton96 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton97 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton98 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton99 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton100 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton101 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton102 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton103 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton104 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton105 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton106 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton107 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton108 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton109 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton110 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton111 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton112 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton113 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton114 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton115 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton116 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton117 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton118 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton119 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton120 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton121 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton122 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton123 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton124 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton125 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton126 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton127 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton128 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton129 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton130 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton131 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton132 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton133 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

End Class
