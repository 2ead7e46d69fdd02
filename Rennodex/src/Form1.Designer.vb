<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.Button37 = New System.Windows.Forms.Button()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.Button40 = New System.Windows.Forms.Button()
        Me.Button41 = New System.Windows.Forms.Button()
        Me.Button43 = New System.Windows.Forms.Button()
        Me.Button44 = New System.Windows.Forms.Button()
        Me.Button45 = New System.Windows.Forms.Button()
        Me.Button46 = New System.Windows.Forms.Button()
        Me.Button50 = New System.Windows.Forms.Button()
        Me.Button59 = New System.Windows.Forms.Button()
        Me.Button66 = New System.Windows.Forms.Button()
        Me.Button67 = New System.Windows.Forms.Button()
        Me.Button77 = New System.Windows.Forms.Button()
        Me.Button78 = New System.Windows.Forms.Button()
        Me.Button79 = New System.Windows.Forms.Button()
        Me.Button86 = New System.Windows.Forms.Button()
        Me.Button94 = New System.Windows.Forms.Button()
        Me.Button96 = New System.Windows.Forms.Button()
        Me.Button98 = New System.Windows.Forms.Button()
        Me.Button104 = New System.Windows.Forms.Button()
        Me.Button105 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.CheckBox21 = New System.Windows.Forms.CheckBox()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.CheckBox23 = New System.Windows.Forms.CheckBox()
        Me.CheckBox24 = New System.Windows.Forms.CheckBox()
        Me.CheckBox25 = New System.Windows.Forms.CheckBox()
        Me.CheckBox26 = New System.Windows.Forms.CheckBox()
        Me.CheckBox27 = New System.Windows.Forms.CheckBox()
        Me.CheckBox28 = New System.Windows.Forms.CheckBox()
        Me.CheckBox29 = New System.Windows.Forms.CheckBox()
        Me.CheckBox31 = New System.Windows.Forms.CheckBox()
        Me.CheckBox32 = New System.Windows.Forms.CheckBox()
        Me.CheckBox33 = New System.Windows.Forms.CheckBox()
        Me.CheckBox34 = New System.Windows.Forms.CheckBox()
        Me.CheckBox35 = New System.Windows.Forms.CheckBox()
        Me.CheckBox36 = New System.Windows.Forms.CheckBox()
        Me.CheckBox38 = New System.Windows.Forms.CheckBox()
        Me.CheckBox39 = New System.Windows.Forms.CheckBox()
        Me.CheckBox41 = New System.Windows.Forms.CheckBox()
        Me.CheckBox42 = New System.Windows.Forms.CheckBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.CheckedListBox3 = New System.Windows.Forms.CheckedListBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.GroupBox25 = New System.Windows.Forms.GroupBox()
        Me.GroupBox26 = New System.Windows.Forms.GroupBox()
        Me.GroupBox27 = New System.Windows.Forms.GroupBox()
        Me.GroupBox28 = New System.Windows.Forms.GroupBox()
        Me.GroupBox29 = New System.Windows.Forms.GroupBox()
        Me.GroupBox30 = New System.Windows.Forms.GroupBox()
        Me.GroupBox31 = New System.Windows.Forms.GroupBox()
        Me.GroupBox32 = New System.Windows.Forms.GroupBox()
        Me.GroupBox33 = New System.Windows.Forms.GroupBox()
        Me.GroupBox34 = New System.Windows.Forms.GroupBox()
        Me.GroupBox35 = New System.Windows.Forms.GroupBox()
        Me.GroupBox36 = New System.Windows.Forms.GroupBox()
        Me.GroupBox37 = New System.Windows.Forms.GroupBox()
        Me.GroupBox38 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.ListBox4 = New System.Windows.Forms.ListBox()
        Me.ListBox5 = New System.Windows.Forms.ListBox()
        Me.ListBox6 = New System.Windows.Forms.ListBox()
        Me.ListBox7 = New System.Windows.Forms.ListBox()
        Me.ListBox8 = New System.Windows.Forms.ListBox()
        Me.ListBox9 = New System.Windows.Forms.ListBox()
        Me.ListBox10 = New System.Windows.Forms.ListBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown9 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown10 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown13 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown14 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown15 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown16 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown17 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown18 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown19 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown20 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown21 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown22 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown23 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown24 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown25 = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.Panel58 = New System.Windows.Forms.Panel()
        Me.Panel60 = New System.Windows.Forms.Panel()
        Me.Panel62 = New System.Windows.Forms.Panel()
        Me.Panel63 = New System.Windows.Forms.Panel()
        Me.Panel64 = New System.Windows.Forms.Panel()
        Me.Panel65 = New System.Windows.Forms.Panel()
        Me.Panel68 = New System.Windows.Forms.Panel()
        Me.Panel69 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox16 = New System.Windows.Forms.PictureBox()
        Me.PictureBox17 = New System.Windows.Forms.PictureBox()
        Me.PictureBox19 = New System.Windows.Forms.PictureBox()
        Me.PictureBox20 = New System.Windows.Forms.PictureBox()
        Me.PictureBox21 = New System.Windows.Forms.PictureBox()
        Me.PictureBox22 = New System.Windows.Forms.PictureBox()
        Me.PictureBox27 = New System.Windows.Forms.PictureBox()
        Me.PictureBox32 = New System.Windows.Forms.PictureBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.RadioButton15 = New System.Windows.Forms.RadioButton()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.RadioButton17 = New System.Windows.Forms.RadioButton()
        Me.RadioButton18 = New System.Windows.Forms.RadioButton()
        Me.RadioButton19 = New System.Windows.Forms.RadioButton()
        Me.RadioButton20 = New System.Windows.Forms.RadioButton()
        Me.RadioButton21 = New System.Windows.Forms.RadioButton()
        Me.RadioButton22 = New System.Windows.Forms.RadioButton()
        Me.RadioButton23 = New System.Windows.Forms.RadioButton()
        Me.RadioButton24 = New System.Windows.Forms.RadioButton()
        Me.RadioButton25 = New System.Windows.Forms.RadioButton()
        Me.RadioButton26 = New System.Windows.Forms.RadioButton()
        Me.RadioButton27 = New System.Windows.Forms.RadioButton()
        Me.RadioButton28 = New System.Windows.Forms.RadioButton()
        Me.RadioButton29 = New System.Windows.Forms.RadioButton()
        Me.RadioButton30 = New System.Windows.Forms.RadioButton()
        Me.RadioButton31 = New System.Windows.Forms.RadioButton()
        Me.RadioButton32 = New System.Windows.Forms.RadioButton()
        Me.RadioButton33 = New System.Windows.Forms.RadioButton()
        Me.RadioButton34 = New System.Windows.Forms.RadioButton()
        Me.RadioButton35 = New System.Windows.Forms.RadioButton()
        Me.RadioButton36 = New System.Windows.Forms.RadioButton()
        Me.RadioButton37 = New System.Windows.Forms.RadioButton()
        Me.RadioButton38 = New System.Windows.Forms.RadioButton()
        Me.RadioButton39 = New System.Windows.Forms.RadioButton()
        Me.RadioButton40 = New System.Windows.Forms.RadioButton()
        Me.RadioButton41 = New System.Windows.Forms.RadioButton()
        Me.RadioButton42 = New System.Windows.Forms.RadioButton()
        Me.RadioButton43 = New System.Windows.Forms.RadioButton()
        Me.RadioButton44 = New System.Windows.Forms.RadioButton()
        Me.RadioButton45 = New System.Windows.Forms.RadioButton()
        Me.RadioButton46 = New System.Windows.Forms.RadioButton()
        Me.RadioButton47 = New System.Windows.Forms.RadioButton()
        Me.RadioButton48 = New System.Windows.Forms.RadioButton()
        Me.RadioButton49 = New System.Windows.Forms.RadioButton()
        Me.RadioButton50 = New System.Windows.Forms.RadioButton()
        Me.RadioButton51 = New System.Windows.Forms.RadioButton()
        Me.RadioButton52 = New System.Windows.Forms.RadioButton()
        Me.RadioButton55 = New System.Windows.Forms.RadioButton()
        Me.RadioButton56 = New System.Windows.Forms.RadioButton()
        Me.RadioButton57 = New System.Windows.Forms.RadioButton()
        Me.RadioButton58 = New System.Windows.Forms.RadioButton()
        Me.RadioButton59 = New System.Windows.Forms.RadioButton()
        Me.RadioButton60 = New System.Windows.Forms.RadioButton()
        Me.RadioButton61 = New System.Windows.Forms.RadioButton()
        Me.RadioButton62 = New System.Windows.Forms.RadioButton()
        Me.RadioButton63 = New System.Windows.Forms.RadioButton()
        Me.RadioButton64 = New System.Windows.Forms.RadioButton()
        Me.RadioButton65 = New System.Windows.Forms.RadioButton()
        Me.RadioButton66 = New System.Windows.Forms.RadioButton()
        Me.RadioButton67 = New System.Windows.Forms.RadioButton()
        Me.RadioButton68 = New System.Windows.Forms.RadioButton()
        Me.RadioButton69 = New System.Windows.Forms.RadioButton()
        Me.RadioButton72 = New System.Windows.Forms.RadioButton()
        Me.RadioButton73 = New System.Windows.Forms.RadioButton()
        Me.RadioButton74 = New System.Windows.Forms.RadioButton()
        Me.RadioButton75 = New System.Windows.Forms.RadioButton()
        Me.RadioButton86 = New System.Windows.Forms.RadioButton()
        Me.RadioButton87 = New System.Windows.Forms.RadioButton()
        Me.RadioButton88 = New System.Windows.Forms.RadioButton()
        Me.RadioButton89 = New System.Windows.Forms.RadioButton()
        Me.RadioButton90 = New System.Windows.Forms.RadioButton()
        Me.RadioButton91 = New System.Windows.Forms.RadioButton()
        Me.RadioButton92 = New System.Windows.Forms.RadioButton()
        Me.RadioButton93 = New System.Windows.Forms.RadioButton()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuACP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAFC = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCAHMesures = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCAHCorrespondances = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoutonLancerAnalyse = New System.Windows.Forms.Button()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.TrackBar2 = New System.Windows.Forms.TrackBar()
        Me.GroupeRadiosReference = New System.Windows.Forms.Panel()
        Me.GroupeRadiosFichierCouleurs = New System.Windows.Forms.Panel()
        Me.GroupeRadiosMultiv1 = New System.Windows.Forms.Panel()
        Me.GroupeRadiosMultiv2 = New System.Windows.Forms.Panel()
        Me.GroupeRadiosCadres = New System.Windows.Forms.Panel()
        Me.GroupeRadiosCercles = New System.Windows.Forms.Panel()
        Me.GroupeRadiosBandes = New System.Windows.Forms.Panel()
        Me.GroupeRadiosRangs = New System.Windows.Forms.Panel()
        Me.GroupeRadiosMotifs = New System.Windows.Forms.Panel()
        Me.GroupeRadiosLissage = New System.Windows.Forms.Panel()
        Me.GroupeRadiosHuff = New System.Windows.Forms.Panel()
        Me.GroupeRadiosLissagesCouleurs = New System.Windows.Forms.Panel()
        Me.GroupeRadiosOrdre = New System.Windows.Forms.Panel()
        Me.GroupeRadiosLocaliser = New System.Windows.Forms.Panel()
        Me.GroupeRadiosMacro = New System.Windows.Forms.Panel()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.BoutonValiderVariables = New System.Windows.Forms.Button()
        Me.BoutonCocherAnciennes = New System.Windows.Forms.Button()
        Me.BoutonCocherNouvelles = New System.Windows.Forms.Button()
        Me.GroupeRadiosMultiv3 = New System.Windows.Forms.Panel()
        Me.Groupe_MACRO_EXECUTER = New System.Windows.Forms.GroupBox()
        Me.Groupe_MULTIV = New System.Windows.Forms.GroupBox()
        Me.Groupe_MULTIV_MGO = New System.Windows.Forms.GroupBox()
        Me.Groupe_HISTOGRAMMES = New System.Windows.Forms.GroupBox()
        Me.Groupe_GESTION_DIALOGUES = New System.Windows.Forms.GroupBox()
        Me.Groupe_PERSPECTIVE = New System.Windows.Forms.GroupBox()
        Me.Groupe_TRACER_CARTES_ECRAN = New System.Windows.Forms.GroupBox()
        Me.Groupe_CARTES_BANDES = New System.Windows.Forms.GroupBox()
        Me.Groupe_TRAMESPOST = New System.Windows.Forms.GroupBox()
        Me.Groupe_ENREGISTRER_CARTES_AI = New System.Windows.Forms.GroupBox()
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF = New System.Windows.Forms.GroupBox()
        Me.Groupe_SQL = New System.Windows.Forms.GroupBox()
        Me.Groupe_DISCRETISATIONS = New System.Windows.Forms.GroupBox()
        Me.Groupe_OU_SUR_CARTE = New System.Windows.Forms.GroupBox()
        Me.Groupe_EXPLO = New System.Windows.Forms.GroupBox()
        Me.Groupe_GAMMECOULEURS = New System.Windows.Forms.GroupBox()
        Me.Groupe_IMPORTER_SHP = New System.Windows.Forms.GroupBox()
        Me.Groupe_FICHIER_UTILITAIRES = New System.Windows.Forms.GroupBox()
        Me.Groupe_MACRO_ENREGISTRER = New System.Windows.Forms.GroupBox()
        Me.FluxDroite = New System.Windows.Forms.FlowLayoutPanel()
        Me.MenuOuvrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFusionner = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuChangerStatistiques = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSupprimerAlias = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEnregistrerDonnees = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExecuterMacro = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separateur1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Separateur2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuEnregistrerMacro = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuGraphiqueBivarie = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDiagrammeTriangulaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        Me.GroupBox25.SuspendLayout()
        Me.GroupBox26.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.GroupBox28.SuspendLayout()
        Me.GroupBox29.SuspendLayout()
        Me.GroupBox30.SuspendLayout()
        Me.GroupBox31.SuspendLayout()
        Me.GroupBox32.SuspendLayout()
        Me.GroupBox33.SuspendLayout()
        Me.GroupBox34.SuspendLayout()
        Me.GroupBox35.SuspendLayout()
        Me.GroupBox36.SuspendLayout()
        Me.GroupBox37.SuspendLayout()
        Me.GroupBox38.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel40.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel46.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel54.SuspendLayout()
        Me.Panel56.SuspendLayout()
        Me.Panel57.SuspendLayout()
        Me.Panel58.SuspendLayout()
        Me.Panel60.SuspendLayout()
        Me.Panel62.SuspendLayout()
        Me.Panel63.SuspendLayout()
        Me.Panel64.SuspendLayout()
        Me.Panel65.SuspendLayout()
        Me.Panel68.SuspendLayout()
        Me.Panel69.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.GroupeRadiosReference.SuspendLayout()
        Me.GroupeRadiosFichierCouleurs.SuspendLayout()
        Me.GroupeRadiosMultiv1.SuspendLayout()
        Me.GroupeRadiosMultiv2.SuspendLayout()
        Me.GroupeRadiosCadres.SuspendLayout()
        Me.GroupeRadiosCercles.SuspendLayout()
        Me.GroupeRadiosBandes.SuspendLayout()
        Me.GroupeRadiosRangs.SuspendLayout()
        Me.GroupeRadiosMotifs.SuspendLayout()
        Me.GroupeRadiosLissage.SuspendLayout()
        Me.GroupeRadiosHuff.SuspendLayout()
        Me.GroupeRadiosLissagesCouleurs.SuspendLayout()
        Me.GroupeRadiosOrdre.SuspendLayout()
        Me.GroupeRadiosLocaliser.SuspendLayout()
        Me.GroupeRadiosMacro.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupeRadiosMultiv3.SuspendLayout()
        Me.Groupe_MACRO_EXECUTER.SuspendLayout()
        Me.Groupe_MULTIV.SuspendLayout()
        Me.Groupe_MULTIV_MGO.SuspendLayout()
        Me.Groupe_HISTOGRAMMES.SuspendLayout()
        Me.Groupe_GESTION_DIALOGUES.SuspendLayout()
        Me.Groupe_PERSPECTIVE.SuspendLayout()
        Me.Groupe_TRACER_CARTES_ECRAN.SuspendLayout()
        Me.Groupe_CARTES_BANDES.SuspendLayout()
        Me.Groupe_TRAMESPOST.SuspendLayout()
        Me.Groupe_ENREGISTRER_CARTES_AI.SuspendLayout()
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.SuspendLayout()
        Me.Groupe_SQL.SuspendLayout()
        Me.Groupe_DISCRETISATIONS.SuspendLayout()
        Me.Groupe_OU_SUR_CARTE.SuspendLayout()
        Me.Groupe_EXPLO.SuspendLayout()
        Me.Groupe_GAMMECOULEURS.SuspendLayout()
        Me.Groupe_IMPORTER_SHP.SuspendLayout()
        Me.Groupe_FICHIER_UTILITAIRES.SuspendLayout()
        Me.Groupe_MACRO_ENREGISTRER.SuspendLayout()
        Me.FluxDroite.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(184, 72)
        Me.Button1.Size = New System.Drawing.Size(100, 23)
        Me.Button1.Name = "Button1"
        Me.Button1.Text = "Discrétiser"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(6, 172)
        Me.Button2.Size = New System.Drawing.Size(100, 23)
        Me.Button2.Name = "Button2"
        Me.Button2.Text = "Valider"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(6, 18)
        Me.Button3.Size = New System.Drawing.Size(100, 23)
        Me.Button3.Name = "Button3"
        Me.Button3.Text = "Identifiants"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(110, 18)
        Me.Button4.Size = New System.Drawing.Size(100, 23)
        Me.Button4.Name = "Button4"
        Me.Button4.Text = "Recalibrer"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(6, 18)
        Me.Button5.Size = New System.Drawing.Size(100, 23)
        Me.Button5.Name = "Button5"
        Me.Button5.Text = "Choroplèthe"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(110, 18)
        Me.Button6.Size = New System.Drawing.Size(100, 23)
        Me.Button6.Name = "Button6"
        Me.Button6.Text = "Cercles"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(214, 18)
        Me.Button7.Size = New System.Drawing.Size(100, 23)
        Me.Button7.Name = "Button7"
        Me.Button7.Text = "Lignes"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(6, 350)
        Me.Button8.Size = New System.Drawing.Size(100, 23)
        Me.Button8.Name = "Button8"
        Me.Button8.Text = ""
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(6, 18)
        Me.Button11.Size = New System.Drawing.Size(165, 23)
        Me.Button11.Name = "Button11"
        Me.Button11.Text = "Pas personnalisés"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(6, 99)
        Me.Button12.Size = New System.Drawing.Size(100, 23)
        Me.Button12.Name = "Button12"
        Me.Button12.Text = "Discrétiser"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(6, 18)
        Me.Button13.Size = New System.Drawing.Size(100, 23)
        Me.Button13.Name = "Button13"
        Me.Button13.Text = "Enregistrer…"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(6, 18)
        Me.Button14.Size = New System.Drawing.Size(100, 23)
        Me.Button14.Name = "Button14"
        Me.Button14.Text = "[Q6]"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(110, 18)
        Me.Button15.Size = New System.Drawing.Size(100, 23)
        Me.Button15.Name = "Button15"
        Me.Button15.Text = "[EF]"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(6, 45)
        Me.Button16.Size = New System.Drawing.Size(100, 23)
        Me.Button16.Name = "Button16"
        Me.Button16.Text = "[Jenks]"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(214, 18)
        Me.Button17.Size = New System.Drawing.Size(100, 23)
        Me.Button17.Name = "Button17"
        Me.Button17.Text = "[ST]"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(110, 45)
        Me.Button18.Size = New System.Drawing.Size(100, 23)
        Me.Button18.Name = "Button18"
        Me.Button18.Text = "[AM]"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(214, 45)
        Me.Button19.Size = New System.Drawing.Size(100, 23)
        Me.Button19.Name = "Button19"
        Me.Button19.Text = "[1, 2, 3]"
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(6, 45)
        Me.Button27.Size = New System.Drawing.Size(100, 23)
        Me.Button27.Name = "Button27"
        Me.Button27.Text = "Densité points"
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(6, 72)
        Me.Button31.Size = New System.Drawing.Size(100, 23)
        Me.Button31.Name = "Button31"
        Me.Button31.Text = "[HISTO]"
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(110, 99)
        Me.Button32.Size = New System.Drawing.Size(100, 23)
        Me.Button32.Name = "Button32"
        Me.Button32.Text = "Histogramme"
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(6, 18)
        Me.Button33.Size = New System.Drawing.Size(100, 23)
        Me.Button33.Name = "Button33"
        Me.Button33.Text = "Valider"
        '
        'Button36
        '
        Me.Button36.Location = New System.Drawing.Point(214, 18)
        Me.Button36.Size = New System.Drawing.Size(100, 23)
        Me.Button36.Name = "Button36"
        Me.Button36.Text = "Trames…"
        '
        'Button37
        '
        Me.Button37.Location = New System.Drawing.Point(6, 45)
        Me.Button37.Size = New System.Drawing.Size(100, 23)
        Me.Button37.Name = "Button37"
        Me.Button37.Text = "Fermer"
        '
        'Button38
        '
        Me.Button38.Location = New System.Drawing.Point(110, 45)
        Me.Button38.Size = New System.Drawing.Size(100, 23)
        Me.Button38.Name = "Button38"
        Me.Button38.Text = "Choro + cercles"
        '
        'Button39
        '
        Me.Button39.Location = New System.Drawing.Point(214, 45)
        Me.Button39.Size = New System.Drawing.Size(100, 23)
        Me.Button39.Name = "Button39"
        Me.Button39.Text = "Lignes colorées"
        '
        'Button40
        '
        Me.Button40.Location = New System.Drawing.Point(6, 72)
        Me.Button40.Size = New System.Drawing.Size(100, 23)
        Me.Button40.Name = "Button40"
        Me.Button40.Text = "Lissages"
        '
        'Button41
        '
        Me.Button41.Location = New System.Drawing.Point(110, 72)
        Me.Button41.Size = New System.Drawing.Size(100, 23)
        Me.Button41.Name = "Button41"
        Me.Button41.Text = "Densité colorée"
        '
        'Button43
        '
        Me.Button43.Location = New System.Drawing.Point(6, 18)
        Me.Button43.Size = New System.Drawing.Size(100, 23)
        Me.Button43.Name = "Button43"
        Me.Button43.Text = "Appliquer"
        '
        'Button44
        '
        Me.Button44.Location = New System.Drawing.Point(214, 72)
        Me.Button44.Size = New System.Drawing.Size(100, 23)
        Me.Button44.Name = "Button44"
        Me.Button44.Text = "Cercles colorés"
        '
        'Button45
        '
        Me.Button45.Location = New System.Drawing.Point(6, 99)
        Me.Button45.Size = New System.Drawing.Size(100, 23)
        Me.Button45.Name = "Button45"
        Me.Button45.Text = "Cercles multiples"
        '
        'Button46
        '
        Me.Button46.Location = New System.Drawing.Point(110, 45)
        Me.Button46.Size = New System.Drawing.Size(100, 23)
        Me.Button46.Name = "Button46"
        Me.Button46.Text = "Appliquer"
        '
        'Button50
        '
        Me.Button50.Location = New System.Drawing.Point(110, 99)
        Me.Button50.Size = New System.Drawing.Size(100, 23)
        Me.Button50.Name = "Button50"
        Me.Button50.Text = "Huff"
        '
        'Button59
        '
        Me.Button59.Location = New System.Drawing.Point(6, 18)
        Me.Button59.Size = New System.Drawing.Size(100, 23)
        Me.Button59.Name = "Button59"
        Me.Button59.Text = "Vue 3D"
        '
        'Button66
        '
        Me.Button66.Location = New System.Drawing.Point(110, 18)
        Me.Button66.Size = New System.Drawing.Size(100, 23)
        Me.Button66.Name = "Button66"
        Me.Button66.Text = "Impression…"
        '
        'Button67
        '
        Me.Button67.Location = New System.Drawing.Point(214, 18)
        Me.Button67.Size = New System.Drawing.Size(100, 23)
        Me.Button67.Name = "Button67"
        Me.Button67.Text = "Fermer"
        '
        'Button77
        '
        Me.Button77.Location = New System.Drawing.Point(214, 45)
        Me.Button77.Size = New System.Drawing.Size(100, 23)
        Me.Button77.Name = "Button77"
        Me.Button77.Text = "Appliquer"
        '
        'Button78
        '
        Me.Button78.Location = New System.Drawing.Point(214, 99)
        Me.Button78.Size = New System.Drawing.Size(100, 23)
        Me.Button78.Name = "Button78"
        Me.Button78.Text = ""
        '
        'Button79
        '
        Me.Button79.Location = New System.Drawing.Point(6, 126)
        Me.Button79.Size = New System.Drawing.Size(100, 23)
        Me.Button79.Name = "Button79"
        Me.Button79.Text = ""
        '
        'Button86
        '
        Me.Button86.Location = New System.Drawing.Point(6, 18)
        Me.Button86.Size = New System.Drawing.Size(100, 23)
        Me.Button86.Name = "Button86"
        Me.Button86.Text = "Copier"
        '
        'Button94
        '
        Me.Button94.Location = New System.Drawing.Point(6, 72)
        Me.Button94.Size = New System.Drawing.Size(100, 23)
        Me.Button94.Name = "Button94"
        Me.Button94.Text = "Filtrer"
        '
        'Button96
        '
        Me.Button96.Location = New System.Drawing.Point(110, 126)
        Me.Button96.Size = New System.Drawing.Size(100, 23)
        Me.Button96.Name = "Button96"
        Me.Button96.Text = "Bandes"
        '
        'Button98
        '
        Me.Button98.Location = New System.Drawing.Point(6, 18)
        Me.Button98.Size = New System.Drawing.Size(100, 23)
        Me.Button98.Name = "Button98"
        Me.Button98.Text = "Tracer"
        Me.Button98.Visible = False
        '
        'Button104
        '
        Me.Button104.Location = New System.Drawing.Point(214, 126)
        Me.Button104.Size = New System.Drawing.Size(100, 23)
        Me.Button104.Name = "Button104"
        Me.Button104.Text = "Densité (grille)"
        '
        'Button105
        '
        Me.Button105.Location = New System.Drawing.Point(6, 153)
        Me.Button105.Size = New System.Drawing.Size(150, 23)
        Me.Button105.Name = "Button105"
        Me.Button105.Text = "Densité colorée (grille)"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox1.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Inverser les couleurs"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(110, 72)
        Me.CheckBox2.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Borne de divergence"
        Me.CheckBox2.Checked = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(110, 18)
        Me.CheckBox3.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Contours"
        Me.CheckBox3.Checked = True
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox4.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Text = "Trames"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(110, 18)
        Me.CheckBox5.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Text = ""
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(160, 18)
        Me.CheckBox6.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Text = "Points de mesure"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox7.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Text = "Limites d'influence"
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(160, 18)
        Me.CheckBox8.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Text = "Découper sur le fond"
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(6, 45)
        Me.CheckBox9.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Text = ""
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(6, 42)
        Me.CheckBox10.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Text = "Points de mesure"
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(6, 42)
        Me.CheckBox11.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Text = "Découper sur le fond"
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(160, 42)
        Me.CheckBox17.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Text = "Inverser les couleurs"
        '
        'CheckBox18
        '
        Me.CheckBox18.Location = New System.Drawing.Point(6, 66)
        Me.CheckBox18.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Text = "Estimations et résidus"
        '
        'CheckBox19
        '
        Me.CheckBox19.Location = New System.Drawing.Point(6, 99)
        Me.CheckBox19.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Text = "Autocorrélation"
        '
        'CheckBox20
        '
        Me.CheckBox20.Location = New System.Drawing.Point(6, 152)
        Me.CheckBox20.Size = New System.Drawing.Size(200, 20)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Text = "Rangs"
        '
        'CheckBox21
        '
        Me.CheckBox21.Location = New System.Drawing.Point(6, 45)
        Me.CheckBox21.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Text = "Valeur cercle vide"
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(160, 99)
        Me.CheckBox22.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Text = "Valeur cercle max."
        '
        'CheckBox23
        '
        Me.CheckBox23.Location = New System.Drawing.Point(6, 378)
        Me.CheckBox23.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Text = "Identifiants"
        '
        'CheckBox24
        '
        Me.CheckBox24.Location = New System.Drawing.Point(160, 378)
        Me.CheckBox24.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox24.Name = "CheckBox24"
        Me.CheckBox24.Text = "Borner à ±3 écarts-types"
        '
        'CheckBox25
        '
        Me.CheckBox25.Location = New System.Drawing.Point(160, 45)
        Me.CheckBox25.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Text = "Graphe de contiguïté"
        Me.CheckBox25.ThreeState = True
        '
        'CheckBox26
        '
        Me.CheckBox26.Location = New System.Drawing.Point(6, 123)
        Me.CheckBox26.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Text = "Graphe de contiguïté"
        '
        'CheckBox27
        '
        Me.CheckBox27.Location = New System.Drawing.Point(160, 123)
        Me.CheckBox27.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Text = "Identifiant"
        '
        'CheckBox28
        '
        Me.CheckBox28.Location = New System.Drawing.Point(6, 147)
        Me.CheckBox28.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Text = "Nom"
        '
        'CheckBox29
        '
        Me.CheckBox29.Location = New System.Drawing.Point(160, 147)
        Me.CheckBox29.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Text = "Valeur"
        '
        'CheckBox31
        '
        Me.CheckBox31.Location = New System.Drawing.Point(6, 69)
        Me.CheckBox31.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox31.Name = "CheckBox31"
        Me.CheckBox31.Text = "Cercles affrontés"
        '
        'CheckBox32
        '
        Me.CheckBox32.Location = New System.Drawing.Point(155, 84)
        Me.CheckBox32.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Text = "Garder la 1re couleur"
        '
        'CheckBox33
        '
        Me.CheckBox33.Location = New System.Drawing.Point(160, 66)
        Me.CheckBox33.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox33.Name = "CheckBox33"
        Me.CheckBox33.Text = "Gradient d'influence"
        '
        'CheckBox34
        '
        Me.CheckBox34.Location = New System.Drawing.Point(6, 171)
        Me.CheckBox34.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox34.Name = "CheckBox34"
        Me.CheckBox34.Text = "Numéro"
        '
        'CheckBox35
        '
        Me.CheckBox35.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox35.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox35.Name = "CheckBox35"
        Me.CheckBox35.Text = "Zéro = manquant"
        '
        'CheckBox36
        '
        Me.CheckBox36.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox36.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox36.Name = "CheckBox36"
        Me.CheckBox36.Text = "Contour noir"
        '
        'CheckBox38
        '
        Me.CheckBox38.Location = New System.Drawing.Point(6, 90)
        Me.CheckBox38.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox38.Name = "CheckBox38"
        Me.CheckBox38.Text = "Isolignes"
        Me.CheckBox38.Checked = True
        '
        'CheckBox39
        '
        Me.CheckBox39.Location = New System.Drawing.Point(160, 90)
        Me.CheckBox39.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox39.Name = "CheckBox39"
        Me.CheckBox39.Text = "Mailles colorées"
        Me.CheckBox39.Checked = True
        '
        'CheckBox41
        '
        Me.CheckBox41.Location = New System.Drawing.Point(160, 171)
        Me.CheckBox41.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox41.Name = "CheckBox41"
        Me.CheckBox41.Text = "Discontinuités"
        '
        'CheckBox42
        '
        Me.CheckBox42.Location = New System.Drawing.Point(6, 195)
        Me.CheckBox42.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox42.Name = "CheckBox42"
        Me.CheckBox42.Text = "Voir la choroplèthe"
        Me.CheckBox42.Checked = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Location = New System.Drawing.Point(0, 0)
        Me.CheckedListBox1.Size = New System.Drawing.Size(316, 130)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.Location = New System.Drawing.Point(6, 42)
        Me.CheckedListBox2.Size = New System.Drawing.Size(300, 95)
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.CheckOnClick = True
        '
        'CheckedListBox3
        '
        Me.CheckedListBox3.Location = New System.Drawing.Point(6, 42)
        Me.CheckedListBox3.Size = New System.Drawing.Size(300, 95)
        Me.CheckedListBox3.Name = "CheckedListBox3"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(6, 114)
        Me.ComboBox1.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox1.Name = "ComboBox1"
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(160, 114)
        Me.ComboBox2.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Text = "2"
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(6, 139)
        Me.ComboBox3.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox3.Name = "ComboBox3"
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(0, 58)
        Me.ComboBox4.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox4.Name = "ComboBox4"
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(155, 58)
        Me.ComboBox5.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Items.AddRange(New Object() {"=", "<>", "<", "<=", ">", ">=", "AND", "OR", "NOT"})
        '
        'ComboBox6
        '
        Me.ComboBox6.Location = New System.Drawing.Point(155, 16)
        Me.ComboBox6.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Items.AddRange(New Object() {"SELECT * FROM BDD WHERE", ";"})
        '
        'ComboBox7
        '
        Me.ComboBox7.Location = New System.Drawing.Point(0, 16)
        Me.ComboBox7.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox7.Name = "ComboBox7"
        '
        'ComboBox8
        '
        Me.ComboBox8.Location = New System.Drawing.Point(0, 100)
        Me.ComboBox8.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox8.Name = "ComboBox8"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(160, 69)
        Me.GroupBox1.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "Modalités"
        Me.GroupBox1.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox5)
        Me.GroupBox2.Location = New System.Drawing.Point(120, 250)
        Me.GroupBox2.Size = New System.Drawing.Size(440, 60)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Text = ""
        Me.GroupBox2.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.FluxDroite)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(370, 676)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Text = " "
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox3.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button5)
        Me.GroupBox4.Controls.Add(Me.Button6)
        Me.GroupBox4.Controls.Add(Me.Button7)
        Me.GroupBox4.Controls.Add(Me.Button27)
        Me.GroupBox4.Controls.Add(Me.Button38)
        Me.GroupBox4.Controls.Add(Me.Button39)
        Me.GroupBox4.Controls.Add(Me.Button40)
        Me.GroupBox4.Controls.Add(Me.Button41)
        Me.GroupBox4.Controls.Add(Me.Button44)
        Me.GroupBox4.Controls.Add(Me.Button45)
        Me.GroupBox4.Controls.Add(Me.Button50)
        Me.GroupBox4.Controls.Add(Me.Button78)
        Me.GroupBox4.Controls.Add(Me.Button79)
        Me.GroupBox4.Controls.Add(Me.Button96)
        Me.GroupBox4.Controls.Add(Me.Button104)
        Me.GroupBox4.Controls.Add(Me.Button105)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 246)
        Me.GroupBox4.Size = New System.Drawing.Size(324, 182)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Text = "Types de cartes"
        Me.GroupBox4.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button14)
        Me.GroupBox5.Controls.Add(Me.Button15)
        Me.GroupBox5.Controls.Add(Me.Button17)
        Me.GroupBox5.Controls.Add(Me.Button16)
        Me.GroupBox5.Controls.Add(Me.Button18)
        Me.GroupBox5.Controls.Add(Me.Button19)
        Me.GroupBox5.Controls.Add(Me.Button31)
        Me.GroupBox5.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.Button12)
        Me.GroupBox5.Controls.Add(Me.Button32)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 432)
        Me.GroupBox5.Size = New System.Drawing.Size(324, 128)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Text = "Discrétisation"
        Me.GroupBox5.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(160, 139)
        Me.GroupBox6.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Text = ""
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(224, 69)
        Me.GroupBox7.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Text = ""
        Me.GroupBox7.Visible = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Location = New System.Drawing.Point(6, 103)
        Me.GroupBox8.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Text = "Histogramme"
        Me.GroupBox8.Visible = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label1)
        Me.GroupBox9.Controls.Add(Me.ListBox1)
        Me.GroupBox9.Controls.Add(Me.ListBox4)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(316, 238)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Text = "Variables"
        '
        'GroupBox10
        '
        Me.GroupBox10.Location = New System.Drawing.Point(160, 18)
        Me.GroupBox10.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Text = "Trames"
        Me.GroupBox10.Visible = False
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.ListBox3)
        Me.GroupBox12.Location = New System.Drawing.Point(150, 120)
        Me.GroupBox12.Size = New System.Drawing.Size(316, 139)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Text = "Feuilles"
        Me.GroupBox12.Visible = False
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.ListView1)
        Me.GroupBox13.Controls.Add(Me.Button2)
        Me.GroupBox13.Location = New System.Drawing.Point(150, 80)
        Me.GroupBox13.Size = New System.Drawing.Size(316, 201)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Text = "Types des variables"
        Me.GroupBox13.Visible = False
        '
        'GroupBox14
        '
        Me.GroupBox14.Location = New System.Drawing.Point(70, 103)
        Me.GroupBox14.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Text = "Paramètres cartographiques"
        Me.GroupBox14.Visible = False
        '
        'GroupBox15
        '
        Me.GroupBox15.Location = New System.Drawing.Point(160, 45)
        Me.GroupBox15.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Text = ""
        '
        'GroupBox16
        '
        Me.GroupBox16.Location = New System.Drawing.Point(134, 103)
        Me.GroupBox16.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Text = "Densité de points"
        Me.GroupBox16.Visible = False
        '
        'GroupBox17
        '
        Me.GroupBox17.Location = New System.Drawing.Point(224, 139)
        Me.GroupBox17.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Text = "Lissage"
        Me.GroupBox17.Visible = False
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.ListView2)
        Me.GroupBox18.Controls.Add(Me.BoutonValiderVariables)
        Me.GroupBox18.Controls.Add(Me.BoutonCocherAnciennes)
        Me.GroupBox18.Controls.Add(Me.BoutonCocherNouvelles)
        Me.GroupBox18.Location = New System.Drawing.Point(150, 80)
        Me.GroupBox18.Size = New System.Drawing.Size(324, 201)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Text = "Variables à enregistrer"
        Me.GroupBox18.Visible = False
        '
        'GroupBox19
        '
        Me.GroupBox19.Location = New System.Drawing.Point(6, 173)
        Me.GroupBox19.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Text = "Huff"
        Me.GroupBox19.Visible = False
        '
        'GroupBox20
        '
        Me.GroupBox20.Location = New System.Drawing.Point(224, 45)
        Me.GroupBox20.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Text = ""
        '
        'GroupBox21
        '
        Me.GroupBox21.Location = New System.Drawing.Point(6, 79)
        Me.GroupBox21.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Text = "Choix du calque"
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.Panel34)
        Me.GroupBox23.Controls.Add(Me.CheckBox20)
        Me.GroupBox23.Controls.Add(Me.Label77)
        Me.GroupBox23.Controls.Add(Me.NumericUpDown13)
        Me.GroupBox23.Controls.Add(Me.Label56)
        Me.GroupBox23.Controls.Add(Me.PictureBox16)
        Me.GroupBox23.Controls.Add(Me.ListBox5)
        Me.GroupBox23.Controls.Add(Me.BoutonLancerAnalyse)
        Me.GroupBox23.Location = New System.Drawing.Point(6, 18)
        Me.GroupBox23.Size = New System.Drawing.Size(328, 326)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Text = "Variables"
        '
        'BoutonLancerAnalyse
        '
        Me.BoutonLancerAnalyse.Location = New System.Drawing.Point(6, 296)
        Me.BoutonLancerAnalyse.Size = New System.Drawing.Size(100, 23)
        Me.BoutonLancerAnalyse.Name = "BoutonLancerAnalyse"
        Me.BoutonLancerAnalyse.Text = "Lancer"
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.Button13)
        Me.GroupBox24.Controls.Add(Me.Button66)
        Me.GroupBox24.Controls.Add(Me.Button67)
        Me.GroupBox24.Controls.Add(Me.RichTextBox1)
        Me.GroupBox24.Controls.Add(Me.PictureBox17)
        Me.GroupBox24.Controls.Add(Me.GroupeRadiosMultiv3)
        Me.GroupBox24.Controls.Add(Me.Panel37)
        Me.GroupBox24.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox24.Size = New System.Drawing.Size(1000, 600)
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.Text = "Résultats"
        Me.GroupBox24.Visible = False
        '
        'GroupBox25
        '
        Me.GroupBox25.Location = New System.Drawing.Point(6, 18)
        Me.GroupBox25.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.Text = ""
        Me.GroupBox25.Visible = False
        '
        'GroupBox26
        '
        Me.GroupBox26.Location = New System.Drawing.Point(110, 18)
        Me.GroupBox26.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.Text = ""
        '
        'GroupBox27
        '
        Me.GroupBox27.Controls.Add(Me.TextBox14)
        Me.GroupBox27.Location = New System.Drawing.Point(150, 200)
        Me.GroupBox27.Size = New System.Drawing.Size(156, 44)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Text = "Valeur"
        Me.GroupBox27.Visible = False
        '
        'GroupBox28
        '
        Me.GroupBox28.Location = New System.Drawing.Point(6, 141)
        Me.GroupBox28.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox28.Name = "GroupBox28"
        Me.GroupBox28.Text = "Filtre des modalités"
        '
        'GroupBox29
        '
        Me.GroupBox29.Location = New System.Drawing.Point(110, 18)
        Me.GroupBox29.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox29.Name = "GroupBox29"
        Me.GroupBox29.Text = ""
        '
        'GroupBox30
        '
        Me.GroupBox30.Location = New System.Drawing.Point(174, 18)
        Me.GroupBox30.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.Text = "Couleurs"
        '
        'GroupBox31
        '
        Me.GroupBox31.Location = New System.Drawing.Point(238, 18)
        Me.GroupBox31.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox31.Name = "GroupBox31"
        Me.GroupBox31.Text = ""
        Me.GroupBox31.Visible = False
        '
        'GroupBox32
        '
        Me.GroupBox32.Location = New System.Drawing.Point(6, 52)
        Me.GroupBox32.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.Text = ""
        '
        'GroupBox33
        '
        Me.GroupBox33.Location = New System.Drawing.Point(70, 52)
        Me.GroupBox33.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox33.Name = "GroupBox33"
        Me.GroupBox33.Text = "Couleur de fond"
        '
        'GroupBox34
        '
        Me.GroupBox34.Location = New System.Drawing.Point(134, 52)
        Me.GroupBox34.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox34.Name = "GroupBox34"
        Me.GroupBox34.Text = "Couleur des contours"
        '
        'GroupBox35
        '
        Me.GroupBox35.Location = New System.Drawing.Point(198, 52)
        Me.GroupBox35.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox35.Name = "GroupBox35"
        Me.GroupBox35.Text = ""
        '
        'GroupBox36
        '
        Me.GroupBox36.Location = New System.Drawing.Point(198, 103)
        Me.GroupBox36.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox36.Name = "GroupBox36"
        Me.GroupBox36.Text = "Couleurs des variables"
        Me.GroupBox36.Visible = False
        '
        'GroupBox37
        '
        Me.GroupBox37.Location = New System.Drawing.Point(262, 103)
        Me.GroupBox37.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox37.Name = "GroupBox37"
        Me.GroupBox37.Text = "Couleurs"
        '
        'GroupBox38
        '
        Me.GroupBox38.Location = New System.Drawing.Point(6, 18)
        Me.GroupBox38.Enabled = False
        Me.GroupBox38.Size = New System.Drawing.Size(60, 30)
        Me.GroupBox38.Name = "GroupBox38"
        Me.GroupBox38.Text = "Schéma de couleurs"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Size = New System.Drawing.Size(150, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 137)
        Me.Label5.Size = New System.Drawing.Size(150, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(160, 137)
        Me.Label6.Size = New System.Drawing.Size(150, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Mode de discrétisation"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 18)
        Me.Label8.Size = New System.Drawing.Size(150, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 157)
        Me.Label10.Size = New System.Drawing.Size(150, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Taille maximale"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(160, 157)
        Me.Label11.Size = New System.Drawing.Size(150, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Couleur des cercles"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(6, 177)
        Me.Label12.Size = New System.Drawing.Size(150, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Réserver les petits"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(160, 177)
        Me.Label19.Size = New System.Drawing.Size(150, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(6, 197)
        Me.Label21.Size = New System.Drawing.Size(150, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "Couleur des points"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(70, 173)
        Me.Label22.Size = New System.Drawing.Size(150, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "Pas"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(6, 18)
        Me.Label23.Size = New System.Drawing.Size(150, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Text = ""
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(6, 207)
        Me.Label28.Size = New System.Drawing.Size(150, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Text = ""
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(160, 207)
        Me.Label29.Size = New System.Drawing.Size(150, 16)
        Me.Label29.Name = "Label29"
        Me.Label29.Text = ""
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(6, 227)
        Me.Label50.Size = New System.Drawing.Size(150, 16)
        Me.Label50.Name = "Label50"
        Me.Label50.Text = "Niveaux hiérarchiques"
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(160, 227)
        Me.Label54.Size = New System.Drawing.Size(150, 16)
        Me.Label54.Name = "Label54"
        Me.Label54.Text = ""
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(6, 200)
        Me.Label56.Size = New System.Drawing.Size(150, 16)
        Me.Label56.Name = "Label56"
        Me.Label56.Text = "Unités supplémentaires"
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(6, 202)
        Me.Label62.Size = New System.Drawing.Size(150, 16)
        Me.Label62.Name = "Label62"
        Me.Label62.Text = ""
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(512, 0)
        Me.Label63.Size = New System.Drawing.Size(150, 16)
        Me.Label63.Name = "Label63"
        Me.Label63.Text = "Colorier selon"
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(6, 18)
        Me.Label66.Size = New System.Drawing.Size(150, 16)
        Me.Label66.Name = "Label66"
        Me.Label66.Text = "Alias"
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(0, 126)
        Me.Label71.Size = New System.Drawing.Size(300, 36)
        Me.Label71.Name = "Label71"
        Me.Label71.Text = ""
        Me.Label71.Visible = False
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(0, 42)
        Me.Label72.Size = New System.Drawing.Size(150, 16)
        Me.Label72.Name = "Label72"
        Me.Label72.Text = "Variable"
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(155, 42)
        Me.Label73.Size = New System.Drawing.Size(150, 16)
        Me.Label73.Name = "Label73"
        Me.Label73.Text = "Opérateur"
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(155, 0)
        Me.Label74.Size = New System.Drawing.Size(150, 16)
        Me.Label74.Name = "Label74"
        Me.Label74.Text = "Instruction"
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(0, 0)
        Me.Label75.Size = New System.Drawing.Size(150, 16)
        Me.Label75.Name = "Label75"
        Me.Label75.Text = "Couleur"
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(0, 84)
        Me.Label76.Size = New System.Drawing.Size(150, 16)
        Me.Label76.Name = "Label76"
        Me.Label76.Text = "Valeur"
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(6, 178)
        Me.Label77.Size = New System.Drawing.Size(150, 16)
        Me.Label77.Name = "Label77"
        Me.Label77.Text = ""
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(160, 195)
        Me.Label79.Size = New System.Drawing.Size(150, 16)
        Me.Label79.Name = "Label79"
        Me.Label79.Text = ""
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(70, 79)
        Me.Label83.Size = New System.Drawing.Size(150, 16)
        Me.Label83.Name = "Label83"
        Me.Label83.Text = "Pour ce type de carte vous pouvez :"
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(6, 86)
        Me.Label85.Size = New System.Drawing.Size(150, 16)
        Me.Label85.Name = "Label85"
        Me.Label85.Text = ""
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(160, 86)
        Me.Label86.Size = New System.Drawing.Size(150, 16)
        Me.Label86.Name = "Label86"
        Me.Label86.Text = ""
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(6, 106)
        Me.Label89.Size = New System.Drawing.Size(150, 16)
        Me.Label89.Name = "Label89"
        Me.Label89.Text = ""
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(160, 106)
        Me.Label90.Size = New System.Drawing.Size(150, 16)
        Me.Label90.Name = "Label90"
        Me.Label90.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(6, 38)
        Me.ListBox1.Size = New System.Drawing.Size(300, 95)
        Me.ListBox1.Name = "ListBox1"
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(6, 38)
        Me.ListBox3.Size = New System.Drawing.Size(300, 95)
        Me.ListBox3.Name = "ListBox3"
        '
        'ListBox4
        '
        Me.ListBox4.Location = New System.Drawing.Point(6, 137)
        Me.ListBox4.Size = New System.Drawing.Size(300, 95)
        Me.ListBox4.Name = "ListBox4"
        Me.ListBox4.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'ListBox5
        '
        Me.ListBox5.Location = New System.Drawing.Point(6, 220)
        Me.ListBox5.Size = New System.Drawing.Size(316, 70)
        Me.ListBox5.Name = "ListBox5"
        '
        'ListBox6
        '
        Me.ListBox6.Location = New System.Drawing.Point(0, 0)
        Me.ListBox6.Size = New System.Drawing.Size(150, 64)
        Me.ListBox6.Name = "ListBox6"
        '
        'ListBox7
        '
        Me.ListBox7.Location = New System.Drawing.Point(154, 0)
        Me.ListBox7.Size = New System.Drawing.Size(150, 64)
        Me.ListBox7.Name = "ListBox7"
        '
        'ListBox8
        '
        Me.ListBox8.Location = New System.Drawing.Point(512, 18)
        Me.ListBox8.Size = New System.Drawing.Size(150, 46)
        Me.ListBox8.Name = "ListBox8"
        '
        'ListBox9
        '
        Me.ListBox9.Location = New System.Drawing.Point(6, 217)
        Me.ListBox9.Size = New System.Drawing.Size(300, 95)
        Me.ListBox9.Name = "ListBox9"
        '
        'ListBox10
        '
        Me.ListBox10.Location = New System.Drawing.Point(6, 126)
        Me.ListBox10.Size = New System.Drawing.Size(300, 95)
        Me.ListBox10.Name = "ListBox10"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(6, 18)
        Me.ListView1.Size = New System.Drawing.Size(300, 150)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.Columns.Add("Type", 120)
        Me.ListView1.Columns.Add("Variable", 170)
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(6, 18)
        Me.ListView2.Size = New System.Drawing.Size(300, 150)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.CheckBoxes = True
        Me.ListView2.Columns.Add("Variable", 280)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem3, Me.ToolStripMenuItem7, Me.ToolStripMenuItem21})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Top
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(110, 72)
        Me.NumericUpDown1.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown1.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(6, 316)
        Me.NumericUpDown2.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown2.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(80, 316)
        Me.NumericUpDown3.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown3.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(160, 42)
        Me.NumericUpDown4.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown4.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(70, 18)
        Me.NumericUpDown5.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown5.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown6
        '
        Me.NumericUpDown6.Location = New System.Drawing.Point(6, 247)
        Me.NumericUpDown6.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown6.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'NumericUpDown7
        '
        Me.NumericUpDown7.Location = New System.Drawing.Point(80, 247)
        Me.NumericUpDown7.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown7.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown9
        '
        Me.NumericUpDown9.Location = New System.Drawing.Point(154, 247)
        Me.NumericUpDown9.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown9.Name = "NumericUpDown9"
        Me.NumericUpDown9.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown9.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown10
        '
        Me.NumericUpDown10.Location = New System.Drawing.Point(228, 247)
        Me.NumericUpDown10.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown10.Name = "NumericUpDown10"
        Me.NumericUpDown10.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown10.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown13
        '
        Me.NumericUpDown13.Location = New System.Drawing.Point(160, 176)
        Me.NumericUpDown13.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown13.Name = "NumericUpDown13"
        Me.NumericUpDown13.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        '
        'NumericUpDown14
        '
        Me.NumericUpDown14.Location = New System.Drawing.Point(80, 638)
        Me.NumericUpDown14.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown14.Name = "NumericUpDown14"
        Me.NumericUpDown14.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown14.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown15
        '
        Me.NumericUpDown15.Location = New System.Drawing.Point(154, 638)
        Me.NumericUpDown15.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown15.Name = "NumericUpDown15"
        Me.NumericUpDown15.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        '
        'NumericUpDown16
        '
        Me.NumericUpDown16.Location = New System.Drawing.Point(228, 638)
        Me.NumericUpDown16.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown16.Name = "NumericUpDown16"
        Me.NumericUpDown16.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        '
        'NumericUpDown17
        '
        Me.NumericUpDown17.Location = New System.Drawing.Point(6, 219)
        Me.NumericUpDown17.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown17.Name = "NumericUpDown17"
        Me.NumericUpDown17.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown17.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'NumericUpDown18
        '
        Me.NumericUpDown18.Location = New System.Drawing.Point(6, 225)
        Me.NumericUpDown18.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown18.Name = "NumericUpDown18"
        Me.NumericUpDown18.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown18.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'NumericUpDown19
        '
        Me.NumericUpDown19.Location = New System.Drawing.Point(80, 225)
        Me.NumericUpDown19.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown19.Name = "NumericUpDown19"
        Me.NumericUpDown19.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown19.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown20
        '
        Me.NumericUpDown20.Location = New System.Drawing.Point(154, 225)
        Me.NumericUpDown20.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown20.Name = "NumericUpDown20"
        Me.NumericUpDown20.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown20.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'NumericUpDown21
        '
        Me.NumericUpDown21.Location = New System.Drawing.Point(228, 225)
        Me.NumericUpDown21.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown21.Name = "NumericUpDown21"
        Me.NumericUpDown21.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        '
        'NumericUpDown22
        '
        Me.NumericUpDown22.Location = New System.Drawing.Point(144, 18)
        Me.NumericUpDown22.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown22.Name = "NumericUpDown22"
        Me.NumericUpDown22.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown22.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown23
        '
        Me.NumericUpDown23.Location = New System.Drawing.Point(6, 18)
        Me.NumericUpDown23.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown23.Name = "NumericUpDown23"
        Me.NumericUpDown23.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown23.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown23.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'NumericUpDown24
        '
        Me.NumericUpDown24.Location = New System.Drawing.Point(6, 271)
        Me.NumericUpDown24.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown24.Name = "NumericUpDown24"
        Me.NumericUpDown24.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown24.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown25
        '
        Me.NumericUpDown25.Location = New System.Drawing.Point(80, 219)
        Me.NumericUpDown25.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown25.Name = "NumericUpDown25"
        Me.NumericUpDown25.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumericUpDown25.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(70, 141)
        Me.Panel1.Size = New System.Drawing.Size(60, 30)
        Me.Panel1.Name = "Panel1"
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(134, 141)
        Me.Panel2.Size = New System.Drawing.Size(60, 30)
        Me.Panel2.Name = "Panel2"
        '
        'Panel4
        '
        Me.Panel4.Location = New System.Drawing.Point(224, 79)
        Me.Panel4.Size = New System.Drawing.Size(60, 30)
        Me.Panel4.Name = "Panel4"
        '
        'Panel5
        '
        Me.Panel5.Location = New System.Drawing.Point(6, 113)
        Me.Panel5.Size = New System.Drawing.Size(60, 30)
        Me.Panel5.Name = "Panel5"
        '
        'Panel7
        '
        Me.Panel7.Location = New System.Drawing.Point(154, 316)
        Me.Panel7.Size = New System.Drawing.Size(60, 30)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Visible = False
        '
        'Panel8
        '
        Me.Panel8.Location = New System.Drawing.Point(70, 113)
        Me.Panel8.Size = New System.Drawing.Size(60, 30)
        Me.Panel8.Name = "Panel8"
        '
        'Panel9
        '
        Me.Panel9.Location = New System.Drawing.Point(218, 316)
        Me.Panel9.Size = New System.Drawing.Size(60, 30)
        Me.Panel9.Name = "Panel9"
        '
        'Panel10
        '
        Me.Panel10.Location = New System.Drawing.Point(6, 350)
        Me.Panel10.Size = New System.Drawing.Size(60, 30)
        Me.Panel10.Name = "Panel10"
        '
        'Panel11
        '
        Me.Panel11.Location = New System.Drawing.Point(134, 113)
        Me.Panel11.Size = New System.Drawing.Size(60, 30)
        Me.Panel11.Name = "Panel11"
        '
        'Panel12
        '
        Me.Panel12.Location = New System.Drawing.Point(70, 350)
        Me.Panel12.Size = New System.Drawing.Size(60, 30)
        Me.Panel12.Name = "Panel12"
        '
        'Panel13
        '
        Me.Panel13.Location = New System.Drawing.Point(198, 113)
        Me.Panel13.Size = New System.Drawing.Size(60, 30)
        Me.Panel13.Name = "Panel13"
        '
        'Panel15
        '
        Me.Panel15.Location = New System.Drawing.Point(262, 113)
        Me.Panel15.Size = New System.Drawing.Size(60, 30)
        Me.Panel15.Name = "Panel15"
        '
        'Panel16
        '
        Me.Panel16.Location = New System.Drawing.Point(134, 350)
        Me.Panel16.Size = New System.Drawing.Size(60, 30)
        Me.Panel16.Name = "Panel16"
        '
        'Panel18
        '
        Me.Panel18.Location = New System.Drawing.Point(80, 271)
        Me.Panel18.Size = New System.Drawing.Size(60, 30)
        Me.Panel18.Name = "Panel18"
        '
        'Panel21
        '
        Me.Panel21.Location = New System.Drawing.Point(144, 271)
        Me.Panel21.Size = New System.Drawing.Size(60, 30)
        Me.Panel21.Name = "Panel21"
        '
        'Panel24
        '
        Me.Panel24.Location = New System.Drawing.Point(6, 147)
        Me.Panel24.Size = New System.Drawing.Size(60, 30)
        Me.Panel24.Name = "Panel24"
        '
        'Panel27
        '
        Me.Panel27.Location = New System.Drawing.Point(70, 147)
        Me.Panel27.Size = New System.Drawing.Size(60, 30)
        Me.Panel27.Name = "Panel27"
        '
        'Panel29
        '
        Me.Panel29.Location = New System.Drawing.Point(134, 147)
        Me.Panel29.Size = New System.Drawing.Size(60, 30)
        Me.Panel29.Name = "Panel29"
        '
        'Panel30
        '
        Me.Panel30.Location = New System.Drawing.Point(208, 271)
        Me.Panel30.Size = New System.Drawing.Size(60, 30)
        Me.Panel30.Name = "Panel30"
        '
        'Panel33
        '
        Me.Panel33.Location = New System.Drawing.Point(198, 147)
        Me.Panel33.Size = New System.Drawing.Size(60, 30)
        Me.Panel33.Name = "Panel33"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.CheckedListBox1)
        Me.Panel34.Location = New System.Drawing.Point(6, 18)
        Me.Panel34.Size = New System.Drawing.Size(316, 130)
        Me.Panel34.Name = "Panel34"
        '
        'Panel35
        '
        Me.Panel35.Location = New System.Drawing.Point(160, 18)
        Me.Panel35.Size = New System.Drawing.Size(60, 30)
        Me.Panel35.Name = "Panel35"
        '
        'Panel36
        '
        Me.Panel36.Location = New System.Drawing.Point(70, 662)
        Me.Panel36.Size = New System.Drawing.Size(60, 30)
        Me.Panel36.Name = "Panel36"
        '
        'Panel37
        '
        Me.Panel37.Controls.Add(Me.ListBox6)
        Me.Panel37.Controls.Add(Me.ListBox7)
        Me.Panel37.Controls.Add(Me.GroupeRadiosMultiv2)
        Me.Panel37.Controls.Add(Me.Label63)
        Me.Panel37.Controls.Add(Me.ListBox8)
        Me.Panel37.Location = New System.Drawing.Point(6, 400)
        Me.Panel37.Size = New System.Drawing.Size(668, 64)
        Me.Panel37.Name = "Panel37"
        '
        'Panel38
        '
        Me.Panel38.Location = New System.Drawing.Point(198, 662)
        Me.Panel38.Size = New System.Drawing.Size(60, 30)
        Me.Panel38.Name = "Panel38"
        '
        'Panel40
        '
        Me.Panel40.Location = New System.Drawing.Point(262, 662)
        Me.Panel40.Size = New System.Drawing.Size(60, 30)
        Me.Panel40.Name = "Panel40"
        '
        'Panel41
        '
        Me.Panel41.Location = New System.Drawing.Point(6, 696)
        Me.Panel41.Size = New System.Drawing.Size(60, 30)
        Me.Panel41.Name = "Panel41"
        '
        'Panel43
        '
        Me.Panel43.Location = New System.Drawing.Point(70, 18)
        Me.Panel43.Size = New System.Drawing.Size(60, 30)
        Me.Panel43.Name = "Panel43"
        '
        'Panel44
        '
        Me.Panel44.Location = New System.Drawing.Point(262, 147)
        Me.Panel44.Size = New System.Drawing.Size(60, 30)
        Me.Panel44.Name = "Panel44"
        '
        'Panel45
        '
        Me.Panel45.Controls.Add(Me.PictureBox19)
        Me.Panel45.Controls.Add(Me.PictureBox20)
        Me.Panel45.Controls.Add(Me.PictureBox21)
        Me.Panel45.Controls.Add(Me.PictureBox22)
        Me.Panel45.Location = New System.Drawing.Point(0, 24)
        Me.Panel45.Size = New System.Drawing.Size(984, 614)
        Me.Panel45.Name = "Panel45"
        Me.Panel45.Visible = False
        '
        'Panel46
        '
        Me.Panel46.Location = New System.Drawing.Point(6, 181)
        Me.Panel46.Size = New System.Drawing.Size(60, 30)
        Me.Panel46.Name = "Panel46"
        '
        'Panel47
        '
        Me.Panel47.Location = New System.Drawing.Point(198, 350)
        Me.Panel47.Size = New System.Drawing.Size(60, 30)
        Me.Panel47.Name = "Panel47"
        '
        'Panel48
        '
        Me.Panel48.Location = New System.Drawing.Point(6, 18)
        Me.Panel48.Size = New System.Drawing.Size(308, 250)
        Me.Panel48.Name = "Panel48"
        Me.Panel48.Visible = False
        '
        'Panel49
        '
        Me.Panel49.Location = New System.Drawing.Point(262, 350)
        Me.Panel49.Size = New System.Drawing.Size(60, 30)
        Me.Panel49.Name = "Panel49"
        '
        'Panel50
        '
        Me.Panel50.Location = New System.Drawing.Point(198, 141)
        Me.Panel50.Size = New System.Drawing.Size(60, 30)
        Me.Panel50.Name = "Panel50"
        '
        'Panel51
        '
        Me.Panel51.Location = New System.Drawing.Point(262, 141)
        Me.Panel51.Size = New System.Drawing.Size(60, 30)
        Me.Panel51.Name = "Panel51"
        '
        'Panel54
        '
        Me.Panel54.Location = New System.Drawing.Point(6, 141)
        Me.Panel54.Size = New System.Drawing.Size(230, 30)
        Me.Panel54.Name = "Panel54"
        '
        'Panel56
        '
        Me.Panel56.Location = New System.Drawing.Point(6, 249)
        Me.Panel56.Size = New System.Drawing.Size(330, 530)
        Me.Panel56.Name = "Panel56"
        Me.Panel56.Visible = False
        '
        'Panel57
        '
        Me.Panel57.Location = New System.Drawing.Point(6, 283)
        Me.Panel57.Size = New System.Drawing.Size(300, 150)
        Me.Panel57.AutoScroll = True
        Me.Panel57.Name = "Panel57"
        '
        'Panel58
        '
        Me.Panel58.Location = New System.Drawing.Point(134, 249)
        Me.Panel58.Size = New System.Drawing.Size(60, 30)
        Me.Panel58.Name = "Panel58"
        '
        'Panel60
        '
        Me.Panel60.Location = New System.Drawing.Point(198, 249)
        Me.Panel60.Size = New System.Drawing.Size(60, 30)
        Me.Panel60.Name = "Panel60"
        Me.Panel60.Visible = False
        '
        'Panel62
        '
        Me.Panel62.Location = New System.Drawing.Point(6, 384)
        Me.Panel62.Size = New System.Drawing.Size(60, 30)
        Me.Panel62.Name = "Panel62"
        '
        'Panel63
        '
        Me.Panel63.Location = New System.Drawing.Point(70, 384)
        Me.Panel63.Size = New System.Drawing.Size(60, 30)
        Me.Panel63.Name = "Panel63"
        '
        'Panel64
        '
        Me.Panel64.Location = New System.Drawing.Point(218, 18)
        Me.Panel64.Size = New System.Drawing.Size(60, 30)
        Me.Panel64.Name = "Panel64"
        '
        'Panel65
        '
        Me.Panel65.Location = New System.Drawing.Point(70, 181)
        Me.Panel65.Size = New System.Drawing.Size(60, 30)
        Me.Panel65.Name = "Panel65"
        '
        'Panel68
        '
        Me.Panel68.Location = New System.Drawing.Point(134, 181)
        Me.Panel68.Size = New System.Drawing.Size(60, 30)
        Me.Panel68.Name = "Panel68"
        '
        'Panel69
        '
        Me.Panel69.Location = New System.Drawing.Point(234, 42)
        Me.Panel69.Size = New System.Drawing.Size(60, 30)
        Me.Panel69.Name = "Panel69"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 45)
        Me.PictureBox1.Size = New System.Drawing.Size(300, 150)
        Me.PictureBox1.Name = "PictureBox1"
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(198, 181)
        Me.PictureBox2.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox2.Name = "PictureBox2"
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox3.Size = New System.Drawing.Size(650, 676)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BackColor = System.Drawing.Color.White
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(6, 18)
        Me.PictureBox5.Size = New System.Drawing.Size(420, 20)
        Me.PictureBox5.Name = "PictureBox5"
        '
        'PictureBox16
        '
        Me.PictureBox16.Location = New System.Drawing.Point(300, 200)
        Me.PictureBox16.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox16.Name = "PictureBox16"
        '
        'PictureBox17
        '
        Me.PictureBox17.Location = New System.Drawing.Point(6, 129)
        Me.PictureBox17.Size = New System.Drawing.Size(300, 150)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.BackColor = System.Drawing.Color.Black
        '
        'PictureBox19
        '
        Me.PictureBox19.Location = New System.Drawing.Point(6, 4)
        Me.PictureBox19.Size = New System.Drawing.Size(320, 300)
        Me.PictureBox19.Name = "PictureBox19"
        Me.PictureBox19.BackColor = System.Drawing.Color.White
        '
        'PictureBox20
        '
        Me.PictureBox20.Location = New System.Drawing.Point(330, 4)
        Me.PictureBox20.Size = New System.Drawing.Size(320, 300)
        Me.PictureBox20.Name = "PictureBox20"
        Me.PictureBox20.BackColor = System.Drawing.Color.White
        '
        'PictureBox21
        '
        Me.PictureBox21.Location = New System.Drawing.Point(654, 4)
        Me.PictureBox21.Size = New System.Drawing.Size(320, 300)
        Me.PictureBox21.Name = "PictureBox21"
        Me.PictureBox21.BackColor = System.Drawing.Color.White
        '
        'PictureBox22
        '
        Me.PictureBox22.Location = New System.Drawing.Point(6, 308)
        Me.PictureBox22.Size = New System.Drawing.Size(320, 300)
        Me.PictureBox22.Name = "PictureBox22"
        Me.PictureBox22.BackColor = System.Drawing.Color.White
        '
        'PictureBox27
        '
        Me.PictureBox27.Location = New System.Drawing.Point(6, 265)
        Me.PictureBox27.Size = New System.Drawing.Size(120, 60)
        Me.PictureBox27.Name = "PictureBox27"
        '
        'PictureBox32
        '
        Me.PictureBox32.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox32.Size = New System.Drawing.Size(300, 150)
        Me.PictureBox32.Name = "PictureBox32"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton1.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Text = "Points"
        Me.RadioButton1.Checked = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton2.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Text = "Lignes"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton3.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Text = "Lignes à 90°"
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton4.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Text = "Lignes à 45°"
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton5.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Text = "Lignes à 135°"
        '
        'RadioButton6
        '
        Me.RadioButton6.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton6.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Text = "Triangulation"
        Me.RadioButton6.Checked = True
        '
        'RadioButton8
        '
        Me.RadioButton8.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton8.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Text = "Surface de tendance"
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton9.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Text = "Rouge"
        Me.RadioButton9.Checked = True
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton10.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Text = "Bleu"
        '
        'RadioButton11
        '
        Me.RadioButton11.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton11.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Text = "Violet"
        '
        'RadioButton12
        '
        Me.RadioButton12.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton12.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Text = "Vert"
        '
        'RadioButton13
        '
        Me.RadioButton13.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton13.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Text = "Gris"
        '
        'RadioButton14
        '
        Me.RadioButton14.Location = New System.Drawing.Point(160, 52)
        Me.RadioButton14.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Text = "Bleu / rouge"
        '
        'RadioButton15
        '
        Me.RadioButton15.Location = New System.Drawing.Point(6, 76)
        Me.RadioButton15.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Text = "Mauve"
        '
        'RadioButton16
        '
        Me.RadioButton16.Location = New System.Drawing.Point(160, 76)
        Me.RadioButton16.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Text = "Olive"
        '
        'RadioButton17
        '
        Me.RadioButton17.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton17.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Text = "Olive"
        Me.RadioButton17.Checked = True
        '
        'RadioButton18
        '
        Me.RadioButton18.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton18.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.Text = "Mauve"
        '
        'RadioButton19
        '
        Me.RadioButton19.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton19.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton19.Name = "RadioButton19"
        Me.RadioButton19.Text = "Bleu / rouge"
        '
        'RadioButton20
        '
        Me.RadioButton20.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton20.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton20.Name = "RadioButton20"
        Me.RadioButton20.Text = "Violet"
        '
        'RadioButton21
        '
        Me.RadioButton21.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton21.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton21.Name = "RadioButton21"
        Me.RadioButton21.Text = "Gris"
        '
        'RadioButton22
        '
        Me.RadioButton22.Location = New System.Drawing.Point(160, 52)
        Me.RadioButton22.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton22.Name = "RadioButton22"
        Me.RadioButton22.Text = "Bleu"
        '
        'RadioButton23
        '
        Me.RadioButton23.Location = New System.Drawing.Point(6, 76)
        Me.RadioButton23.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton23.Name = "RadioButton23"
        Me.RadioButton23.Text = "Vert"
        '
        'RadioButton24
        '
        Me.RadioButton24.Location = New System.Drawing.Point(160, 76)
        Me.RadioButton24.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton24.Name = "RadioButton24"
        Me.RadioButton24.Text = "Rouge"
        '
        'RadioButton25
        '
        Me.RadioButton25.Location = New System.Drawing.Point(6, 100)
        Me.RadioButton25.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton25.Name = "RadioButton25"
        Me.RadioButton25.Text = "Vert / rouge"
        '
        'RadioButton26
        '
        Me.RadioButton26.Location = New System.Drawing.Point(6, 100)
        Me.RadioButton26.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton26.Name = "RadioButton26"
        Me.RadioButton26.Text = "Vert / rouge"
        '
        'RadioButton27
        '
        Me.RadioButton27.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton27.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton27.Name = "RadioButton27"
        Me.RadioButton27.Text = "Gamme 19"
        '
        'RadioButton28
        '
        Me.RadioButton28.Location = New System.Drawing.Point(160, 76)
        Me.RadioButton28.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton28.Name = "RadioButton28"
        Me.RadioButton28.Text = "Gamme 16"
        '
        'RadioButton29
        '
        Me.RadioButton29.Location = New System.Drawing.Point(160, 52)
        Me.RadioButton29.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton29.Name = "RadioButton29"
        Me.RadioButton29.Text = "Gamme 6"
        '
        'RadioButton30
        '
        Me.RadioButton30.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton30.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton30.Name = "RadioButton30"
        Me.RadioButton30.Text = "Gamme 17"
        '
        'RadioButton31
        '
        Me.RadioButton31.Location = New System.Drawing.Point(160, 76)
        Me.RadioButton31.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton31.Name = "RadioButton31"
        Me.RadioButton31.Text = "Gamme 8"
        '
        'RadioButton32
        '
        Me.RadioButton32.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton32.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton32.Name = "RadioButton32"
        Me.RadioButton32.Text = "Gamme 18"
        '
        'RadioButton33
        '
        Me.RadioButton33.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton33.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton33.Name = "RadioButton33"
        Me.RadioButton33.Text = "Gamme 9"
        '
        'RadioButton34
        '
        Me.RadioButton34.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton34.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton34.Name = "RadioButton34"
        Me.RadioButton34.Text = "Gamme 10"
        '
        'RadioButton35
        '
        Me.RadioButton35.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton35.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton35.Name = "RadioButton35"
        Me.RadioButton35.Text = "Gamme 1"
        Me.RadioButton35.Checked = True
        '
        'RadioButton36
        '
        Me.RadioButton36.Location = New System.Drawing.Point(6, 76)
        Me.RadioButton36.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton36.Name = "RadioButton36"
        Me.RadioButton36.Text = "Gamme 7"
        '
        'RadioButton37
        '
        Me.RadioButton37.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton37.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton37.Name = "RadioButton37"
        Me.RadioButton37.Text = "Profils"
        '
        'RadioButton38
        '
        Me.RadioButton38.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton38.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton38.Name = "RadioButton38"
        Me.RadioButton38.Text = "Arbre"
        Me.RadioButton38.Checked = True
        '
        'RadioButton39
        '
        Me.RadioButton39.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton39.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton39.Name = "RadioButton39"
        Me.RadioButton39.Text = "Variables"
        '
        'RadioButton40
        '
        Me.RadioButton40.Location = New System.Drawing.Point(6, 22)
        Me.RadioButton40.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton40.Name = "RadioButton40"
        Me.RadioButton40.Text = "Observations"
        '
        'RadioButton41
        '
        Me.RadioButton41.Location = New System.Drawing.Point(6, 40)
        Me.RadioButton41.Size = New System.Drawing.Size(180, 20)
        Me.RadioButton41.Name = "RadioButton41"
        Me.RadioButton41.Text = "Observations et variables"
        '
        'RadioButton42
        '
        Me.RadioButton42.Location = New System.Drawing.Point(160, 100)
        Me.RadioButton42.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton42.Name = "RadioButton42"
        Me.RadioButton42.Text = "Marron"
        '
        'RadioButton43
        '
        Me.RadioButton43.Location = New System.Drawing.Point(160, 100)
        Me.RadioButton43.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton43.Name = "RadioButton43"
        Me.RadioButton43.Text = "Marron"
        '
        'RadioButton44
        '
        Me.RadioButton44.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton44.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton44.Name = "RadioButton44"
        Me.RadioButton44.Text = "Cadre 1"
        '
        'RadioButton45
        '
        Me.RadioButton45.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton45.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton45.Name = "RadioButton45"
        Me.RadioButton45.Text = "Cadre 2"
        '
        'RadioButton46
        '
        Me.RadioButton46.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton46.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton46.Name = "RadioButton46"
        Me.RadioButton46.Text = "Cadre 3"
        '
        'RadioButton47
        '
        Me.RadioButton47.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton47.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton47.Name = "RadioButton47"
        Me.RadioButton47.Text = "Cadre 4"
        '
        'RadioButton48
        '
        Me.RadioButton48.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton48.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton48.Name = "RadioButton48"
        Me.RadioButton48.Text = "Sans référence"
        Me.RadioButton48.Checked = True
        '
        'RadioButton49
        '
        Me.RadioButton49.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton49.Size = New System.Drawing.Size(90, 20)
        Me.RadioButton49.Name = "RadioButton49"
        Me.RadioButton49.Text = "fond blanc"
        Me.RadioButton49.Checked = True
        '
        'RadioButton50
        '
        Me.RadioButton50.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton50.Size = New System.Drawing.Size(90, 20)
        Me.RadioButton50.Name = "RadioButton50"
        Me.RadioButton50.Text = "fond noir"
        '
        'RadioButton51
        '
        Me.RadioButton51.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton51.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton51.Name = "RadioButton51"
        Me.RadioButton51.Text = "Cercles"
        Me.RadioButton51.Checked = True
        '
        'RadioButton52
        '
        Me.RadioButton52.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton52.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton52.Name = "RadioButton52"
        Me.RadioButton52.Text = "Sphères"
        '
        'RadioButton55
        '
        Me.RadioButton55.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton55.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton55.Name = "RadioButton55"
        Me.RadioButton55.Text = "Gamme 4"
        '
        'RadioButton56
        '
        Me.RadioButton56.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton56.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton56.Name = "RadioButton56"
        Me.RadioButton56.Text = "Gamme 3"
        '
        'RadioButton57
        '
        Me.RadioButton57.Location = New System.Drawing.Point(6, 76)
        Me.RadioButton57.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton57.Name = "RadioButton57"
        Me.RadioButton57.Text = "Gamme 15"
        '
        'RadioButton58
        '
        Me.RadioButton58.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton58.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton58.Name = "RadioButton58"
        Me.RadioButton58.Text = "Gamme 11"
        '
        'RadioButton59
        '
        Me.RadioButton59.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton59.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton59.Name = "RadioButton59"
        Me.RadioButton59.Text = "Gamme 2"
        '
        'RadioButton60
        '
        Me.RadioButton60.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton60.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton60.Name = "RadioButton60"
        Me.RadioButton60.Text = "Gamme 5"
        '
        'RadioButton61
        '
        Me.RadioButton61.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton61.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton61.Name = "RadioButton61"
        Me.RadioButton61.Text = "Gamme 13"
        '
        'RadioButton62
        '
        Me.RadioButton62.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton62.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton62.Name = "RadioButton62"
        Me.RadioButton62.Text = "Gamme 12"
        '
        'RadioButton63
        '
        Me.RadioButton63.Location = New System.Drawing.Point(160, 52)
        Me.RadioButton63.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton63.Name = "RadioButton63"
        Me.RadioButton63.Text = "Gamme 14"
        '
        'RadioButton64
        '
        Me.RadioButton64.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton64.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton64.Name = "RadioButton64"
        Me.RadioButton64.Text = "Gamme 20"
        '
        'RadioButton65
        '
        Me.RadioButton65.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton65.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton65.Name = "RadioButton65"
        Me.RadioButton65.Text = "Ordre numérique"
        Me.RadioButton65.Checked = True
        '
        'RadioButton66
        '
        Me.RadioButton66.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton66.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton66.Name = "RadioButton66"
        Me.RadioButton66.Text = "Ordre alphabétique"
        '
        'RadioButton67
        '
        Me.RadioButton67.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton67.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton67.Name = "RadioButton67"
        Me.RadioButton67.Text = "Fichier de couleurs"
        '
        'RadioButton68
        '
        Me.RadioButton68.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton68.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton68.Name = "RadioButton68"
        Me.RadioButton68.Text = "Sans fichier"
        Me.RadioButton68.Checked = True
        '
        'RadioButton69
        '
        Me.RadioButton69.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton69.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton69.Name = "RadioButton69"
        Me.RadioButton69.Text = "Petit repère"
        '
        'RadioButton72
        '
        Me.RadioButton72.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton72.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton72.Name = "RadioButton72"
        Me.RadioButton72.Text = "Identifiant d'abord"
        '
        'RadioButton73
        '
        Me.RadioButton73.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton73.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton73.Name = "RadioButton73"
        Me.RadioButton73.Text = "Moyenne"
        '
        'RadioButton74
        '
        Me.RadioButton74.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton74.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton74.Name = "RadioButton74"
        Me.RadioButton74.Text = "Médiane"
        Me.RadioButton74.Checked = True
        '
        'RadioButton75
        '
        Me.RadioButton75.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton75.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton75.Name = "RadioButton75"
        Me.RadioButton75.Text = "Jenks"
        '
        'RadioButton86
        '
        Me.RadioButton86.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton86.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton86.Name = "RadioButton86"
        Me.RadioButton86.Text = "Rangs"
        '
        'RadioButton87
        '
        Me.RadioButton87.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton87.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton87.Name = "RadioButton87"
        Me.RadioButton87.Text = "Couleur 1"
        '
        'RadioButton88
        '
        Me.RadioButton88.Location = New System.Drawing.Point(160, 4)
        Me.RadioButton88.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton88.Name = "RadioButton88"
        Me.RadioButton88.Text = "Couleur 2"
        '
        'RadioButton89
        '
        Me.RadioButton89.Location = New System.Drawing.Point(6, 28)
        Me.RadioButton89.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton89.Name = "RadioButton89"
        Me.RadioButton89.Text = "Couleur 3"
        Me.RadioButton89.Checked = True
        '
        'RadioButton90
        '
        Me.RadioButton90.Location = New System.Drawing.Point(160, 28)
        Me.RadioButton90.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton90.Name = "RadioButton90"
        Me.RadioButton90.Text = "Couleur 4"
        '
        'RadioButton91
        '
        Me.RadioButton91.Location = New System.Drawing.Point(6, 52)
        Me.RadioButton91.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton91.Name = "RadioButton91"
        Me.RadioButton91.Text = "Couleur 5"
        '
        'RadioButton92
        '
        Me.RadioButton92.Location = New System.Drawing.Point(160, 52)
        Me.RadioButton92.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton92.Name = "RadioButton92"
        Me.RadioButton92.Text = "Couleur 6"
        '
        'RadioButton93
        '
        Me.RadioButton93.Location = New System.Drawing.Point(6, 76)
        Me.RadioButton93.Size = New System.Drawing.Size(150, 20)
        Me.RadioButton93.Name = "RadioButton93"
        Me.RadioButton93.Text = "Couleur 7"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 45)
        Me.RichTextBox1.Size = New System.Drawing.Size(300, 80)
        Me.RichTextBox1.Name = "RichTextBox1"
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Location = New System.Drawing.Point(0, 126)
        Me.RichTextBox2.Size = New System.Drawing.Size(300, 118)
        Me.RichTextBox2.Name = "RichTextBox2"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(6, 564)
        Me.TabControl1.Size = New System.Drawing.Size(328, 128)
        Me.TabControl1.Name = "TabControl1"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(154, 219)
        Me.TextBox1.Size = New System.Drawing.Size(140, 20)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Text = "0"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(6, 243)
        Me.TextBox2.Size = New System.Drawing.Size(140, 20)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Text = "100"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(6, 305)
        Me.TextBox3.Size = New System.Drawing.Size(140, 20)
        Me.TextBox3.Name = "TextBox3"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(150, 305)
        Me.TextBox4.Size = New System.Drawing.Size(140, 20)
        Me.TextBox4.Name = "TextBox4"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(6, 329)
        Me.TextBox5.Size = New System.Drawing.Size(140, 20)
        Me.TextBox5.Name = "TextBox5"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(150, 243)
        Me.TextBox6.Size = New System.Drawing.Size(140, 20)
        Me.TextBox6.Name = "TextBox6"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(130, 265)
        Me.TextBox7.Size = New System.Drawing.Size(140, 20)
        Me.TextBox7.Name = "TextBox7"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(6, 329)
        Me.TextBox8.Size = New System.Drawing.Size(140, 20)
        Me.TextBox8.Name = "TextBox8"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(150, 329)
        Me.TextBox9.Size = New System.Drawing.Size(140, 20)
        Me.TextBox9.Name = "TextBox9"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(160, 18)
        Me.TextBox10.Size = New System.Drawing.Size(140, 20)
        Me.TextBox10.Name = "TextBox10"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(6, 199)
        Me.TextBox11.Size = New System.Drawing.Size(140, 20)
        Me.TextBox11.Name = "TextBox11"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(134, 384)
        Me.TextBox12.Size = New System.Drawing.Size(140, 20)
        Me.TextBox12.Name = "TextBox12"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(6, 267)
        Me.TextBox13.Size = New System.Drawing.Size(140, 20)
        Me.TextBox13.Name = "TextBox13"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(6, 18)
        Me.TextBox14.Size = New System.Drawing.Size(140, 20)
        Me.TextBox14.Name = "TextBox14"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(80, 18)
        Me.TextBox15.Size = New System.Drawing.Size(140, 20)
        Me.TextBox15.Name = "TextBox15"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOuvrir, Me.MenuChangerStatistiques, Me.MenuFusionner, Me.MenuEnregistrerDonnees, Me.MenuExecuterMacro, Me.Separateur1, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem15, Me.ToolStripMenuItem23, Me.ToolStripMenuItem31, Me.ToolStripMenuItem18, Me.ToolStripMenuItem30, Me.Separateur2, Me.MenuEnregistrerMacro, Me.MenuSupprimerAlias})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Fichier"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem10, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem17, Me.ToolStripMenuItem20})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Text = "Analyses"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Text = "Enregistrer en EMF…"
        Me.ToolStripMenuItem4.Enabled = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Text = "Enregistrer en AI…"
        Me.ToolStripMenuItem5.Enabled = False
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuGraphiqueBivarie, Me.MenuDiagrammeTriangulaire})
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = "Exploration"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = "ToolStripMenuItem8"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuACP, Me.MenuAFC, Me.MenuCAHMesures, Me.MenuCAHCorrespondances})
        Me.ToolStripMenuItem9.Text = "Analyse multivariée"
        '
        'MenuACP
        '
        Me.MenuACP.Name = "MenuACP"
        Me.MenuACP.Tag = "ACP"
        Me.MenuACP.Text = "ACP"
        '
        'MenuAFC
        '
        Me.MenuAFC.Name = "MenuAFC"
        Me.MenuAFC.Tag = "AFC"
        Me.MenuAFC.Text = "AFC"
        '
        'MenuCAHMesures
        '
        Me.MenuCAHMesures.Name = "MenuCAHMesures"
        Me.MenuCAHMesures.Tag = "CAHmesures"
        Me.MenuCAHMesures.Text = "CAH (mesures)"
        '
        'MenuCAHCorrespondances
        '
        Me.MenuCAHCorrespondances.Name = "MenuCAHCorrespondances"
        Me.MenuCAHCorrespondances.Tag = "CAHcorrespondances"
        Me.MenuCAHCorrespondances.Text = "CAH (correspondances)"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Text = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Enabled = False
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Visible = False
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Tag = "MGO"
        Me.ToolStripMenuItem13.Text = "Matrice ordonnable (MGO)"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Text = "Enregistrer en SVG…"
        Me.ToolStripMenuItem15.Enabled = False
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Text = "Rapports local / global…"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Text = "Copier la carte dans le presse-papiers"
        Me.ToolStripMenuItem18.Enabled = False
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Text = "Koroskop…"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Text = ""
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Text = "Enregistrer en KML…"
        Me.ToolStripMenuItem23.Enabled = False
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Text = "Afficher dans Inkscape"
        Me.ToolStripMenuItem30.Enabled = False
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Text = "Afficher dans Google Earth Pro"
        Me.ToolStripMenuItem31.Enabled = False
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(6, 76)
        Me.TrackBar1.Size = New System.Drawing.Size(150, 45)
        Me.TrackBar1.Name = "TrackBar1"
        '
        'TrackBar2
        '
        Me.TrackBar2.Location = New System.Drawing.Point(6, 42)
        Me.TrackBar2.Size = New System.Drawing.Size(150, 45)
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Maximum = 15
        '
        'GroupeRadiosReference
        '
        Me.GroupeRadiosReference.Controls.Add(Me.RadioButton48)
        Me.GroupeRadiosReference.Location = New System.Drawing.Point(150, 267)
        Me.GroupeRadiosReference.Size = New System.Drawing.Size(166, 30)
        Me.GroupeRadiosReference.Name = "GroupeRadiosReference"
        '
        'GroupeRadiosFichierCouleurs
        '
        Me.GroupeRadiosFichierCouleurs.Controls.Add(Me.RadioButton67)
        Me.GroupeRadiosFichierCouleurs.Controls.Add(Me.RadioButton68)
        Me.GroupeRadiosFichierCouleurs.Location = New System.Drawing.Point(6, 301)
        Me.GroupeRadiosFichierCouleurs.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosFichierCouleurs.Name = "GroupeRadiosFichierCouleurs"
        '
        'GroupeRadiosMultiv1
        '
        Me.GroupeRadiosMultiv1.Controls.Add(Me.RadioButton37)
        Me.GroupeRadiosMultiv1.Controls.Add(Me.RadioButton38)
        Me.GroupeRadiosMultiv1.Location = New System.Drawing.Point(6, 884)
        Me.GroupeRadiosMultiv1.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosMultiv1.Name = "GroupeRadiosMultiv1"
        '
        'GroupeRadiosMultiv2
        '
        Me.GroupeRadiosMultiv2.Controls.Add(Me.RadioButton39)
        Me.GroupeRadiosMultiv2.Controls.Add(Me.RadioButton40)
        Me.GroupeRadiosMultiv2.Controls.Add(Me.RadioButton41)
        Me.GroupeRadiosMultiv2.Location = New System.Drawing.Point(308, 0)
        Me.GroupeRadiosMultiv2.Size = New System.Drawing.Size(200, 64)
        Me.GroupeRadiosMultiv2.Name = "GroupeRadiosMultiv2"
        '
        'GroupeRadiosCadres
        '
        Me.GroupeRadiosCadres.Controls.Add(Me.RadioButton44)
        Me.GroupeRadiosCadres.Controls.Add(Me.RadioButton45)
        Me.GroupeRadiosCadres.Controls.Add(Me.RadioButton46)
        Me.GroupeRadiosCadres.Controls.Add(Me.RadioButton47)
        Me.GroupeRadiosCadres.Location = New System.Drawing.Point(6, 418)
        Me.GroupeRadiosCadres.Size = New System.Drawing.Size(320, 54)
        Me.GroupeRadiosCadres.Name = "GroupeRadiosCadres"
        '
        'GroupeRadiosCercles
        '
        Me.GroupeRadiosCercles.Controls.Add(Me.RadioButton51)
        Me.GroupeRadiosCercles.Controls.Add(Me.RadioButton52)
        Me.GroupeRadiosCercles.Location = New System.Drawing.Point(6, 476)
        Me.GroupeRadiosCercles.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosCercles.Name = "GroupeRadiosCercles"
        '
        'GroupeRadiosBandes
        '
        Me.GroupeRadiosBandes.Controls.Add(Me.RadioButton73)
        Me.GroupeRadiosBandes.Controls.Add(Me.RadioButton74)
        Me.GroupeRadiosBandes.Controls.Add(Me.RadioButton75)
        Me.GroupeRadiosBandes.Location = New System.Drawing.Point(6, 437)
        Me.GroupeRadiosBandes.Size = New System.Drawing.Size(320, 54)
        Me.GroupeRadiosBandes.Name = "GroupeRadiosBandes"
        '
        'GroupeRadiosRangs
        '
        Me.GroupeRadiosBandes.Controls.Add(Me.RadioButton86)
        Me.GroupeRadiosRangs.Location = New System.Drawing.Point(6, 495)
        Me.GroupeRadiosRangs.Size = New System.Drawing.Size(166, 30)
        Me.GroupeRadiosRangs.Name = "GroupeRadiosRangs"
        '
        'GroupeRadiosMotifs
        '
        Me.GroupeRadiosMotifs.Controls.Add(Me.RadioButton1)
        Me.GroupeRadiosMotifs.Controls.Add(Me.RadioButton2)
        Me.GroupeRadiosMotifs.Controls.Add(Me.RadioButton3)
        Me.GroupeRadiosMotifs.Controls.Add(Me.RadioButton4)
        Me.GroupeRadiosMotifs.Controls.Add(Me.RadioButton5)
        Me.GroupeRadiosMotifs.Location = New System.Drawing.Point(6, 125)
        Me.GroupeRadiosMotifs.Size = New System.Drawing.Size(320, 78)
        Me.GroupeRadiosMotifs.Name = "GroupeRadiosMotifs"
        '
        'GroupeRadiosLissage
        '
        Me.GroupeRadiosLissage.Controls.Add(Me.RadioButton6)
        Me.GroupeRadiosLissage.Controls.Add(Me.RadioButton8)
        Me.GroupeRadiosLissage.Location = New System.Drawing.Point(6, 353)
        Me.GroupeRadiosLissage.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosLissage.Name = "GroupeRadiosLissage"
        '
        'GroupeRadiosHuff
        '
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton9)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton10)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton11)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton12)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton13)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton14)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton15)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton16)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton26)
        Me.GroupeRadiosHuff.Controls.Add(Me.RadioButton42)
        Me.GroupeRadiosHuff.Location = New System.Drawing.Point(6, 387)
        Me.GroupeRadiosHuff.Size = New System.Drawing.Size(320, 126)
        Me.GroupeRadiosHuff.Name = "GroupeRadiosHuff"
        '
        'GroupeRadiosLissagesCouleurs
        '
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton17)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton18)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton19)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton20)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton21)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton22)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton23)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton24)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton25)
        Me.GroupeRadiosLissagesCouleurs.Controls.Add(Me.RadioButton43)
        Me.GroupeRadiosLissagesCouleurs.Location = New System.Drawing.Point(6, 517)
        Me.GroupeRadiosLissagesCouleurs.Size = New System.Drawing.Size(320, 126)
        Me.GroupeRadiosLissagesCouleurs.Name = "GroupeRadiosLissagesCouleurs"
        '
        'GroupeRadiosOrdre
        '
        Me.GroupeRadiosOrdre.Controls.Add(Me.RadioButton65)
        Me.GroupeRadiosOrdre.Controls.Add(Me.RadioButton66)
        Me.GroupeRadiosOrdre.Location = New System.Drawing.Point(6, 175)
        Me.GroupeRadiosOrdre.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosOrdre.Name = "GroupeRadiosOrdre"
        '
        'GroupeRadiosLocaliser
        '
        Me.GroupeRadiosLocaliser.Controls.Add(Me.RadioButton69)
        Me.GroupeRadiosLocaliser.Controls.Add(Me.RadioButton72)
        Me.GroupeRadiosLocaliser.Location = New System.Drawing.Point(6, 175)
        Me.GroupeRadiosLocaliser.Size = New System.Drawing.Size(320, 30)
        Me.GroupeRadiosLocaliser.Name = "GroupeRadiosLocaliser"
        '
        'GroupeRadiosMacro
        '
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton87)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton88)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton89)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton90)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton91)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton92)
        Me.GroupeRadiosMacro.Controls.Add(Me.RadioButton93)
        Me.GroupeRadiosMacro.Location = New System.Drawing.Point(6, 91)
        Me.GroupeRadiosMacro.Size = New System.Drawing.Size(320, 102)
        Me.GroupeRadiosMacro.Name = "GroupeRadiosMacro"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.RadioButton35)
        Me.TabPage1.Controls.Add(Me.RadioButton59)
        Me.TabPage1.Controls.Add(Me.RadioButton56)
        Me.TabPage1.Controls.Add(Me.RadioButton55)
        Me.TabPage1.Controls.Add(Me.RadioButton60)
        Me.TabPage1.Controls.Add(Me.RadioButton29)
        Me.TabPage1.Controls.Add(Me.RadioButton36)
        Me.TabPage1.Controls.Add(Me.RadioButton31)
        Me.TabPage1.Size = New System.Drawing.Size(314, 96)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "Couleurs 1-8"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RadioButton33)
        Me.TabPage2.Controls.Add(Me.RadioButton34)
        Me.TabPage2.Controls.Add(Me.RadioButton58)
        Me.TabPage2.Controls.Add(Me.RadioButton62)
        Me.TabPage2.Controls.Add(Me.RadioButton61)
        Me.TabPage2.Controls.Add(Me.RadioButton63)
        Me.TabPage2.Controls.Add(Me.RadioButton57)
        Me.TabPage2.Controls.Add(Me.RadioButton28)
        Me.TabPage2.Size = New System.Drawing.Size(314, 96)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Couleurs 9-16"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.RadioButton30)
        Me.TabPage3.Controls.Add(Me.RadioButton32)
        Me.TabPage3.Controls.Add(Me.RadioButton27)
        Me.TabPage3.Controls.Add(Me.RadioButton64)
        Me.TabPage3.Size = New System.Drawing.Size(314, 48)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Couleurs 17-20"
        '
        'BoutonValiderVariables
        '
        Me.BoutonValiderVariables.Location = New System.Drawing.Point(6, 172)
        Me.BoutonValiderVariables.Size = New System.Drawing.Size(100, 23)
        Me.BoutonValiderVariables.Name = "BoutonValiderVariables"
        Me.BoutonValiderVariables.Text = "Valider"
        '
        'BoutonCocherAnciennes
        '
        Me.BoutonCocherAnciennes.Location = New System.Drawing.Point(110, 172)
        Me.BoutonCocherAnciennes.Size = New System.Drawing.Size(100, 23)
        Me.BoutonCocherAnciennes.Name = "BoutonCocherAnciennes"
        Me.BoutonCocherAnciennes.Text = "Anciennes"
        '
        'BoutonCocherNouvelles
        '
        Me.BoutonCocherNouvelles.Location = New System.Drawing.Point(214, 172)
        Me.BoutonCocherNouvelles.Size = New System.Drawing.Size(100, 23)
        Me.BoutonCocherNouvelles.Name = "BoutonCocherNouvelles"
        Me.BoutonCocherNouvelles.Text = "Nouvelles"
        '
        'GroupeRadiosMultiv3
        '
        Me.GroupeRadiosMultiv3.Controls.Add(Me.RadioButton49)
        Me.GroupeRadiosMultiv3.Controls.Add(Me.RadioButton50)
        Me.GroupeRadiosMultiv3.Location = New System.Drawing.Point(6, 283)
        Me.GroupeRadiosMultiv3.Size = New System.Drawing.Size(166, 54)
        Me.GroupeRadiosMultiv3.Name = "GroupeRadiosMultiv3"
        '
        'Groupe_MACRO_EXECUTER
        '
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button3)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button4)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button36)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button37)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button46)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button77)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Button94)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox2)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox19)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox22)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox26)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox27)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox28)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox29)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox34)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox41)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.CheckBox42)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.Label79)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.NumericUpDown17)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.NumericUpDown25)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.TextBox1)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.TextBox2)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.TextBox6)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.TextBox13)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.GroupeRadiosReference)
        Me.Groupe_MACRO_EXECUTER.Controls.Add(Me.GroupeRadiosFichierCouleurs)
        Me.Groupe_MACRO_EXECUTER.Location = New System.Drawing.Point(6, 696)
        Me.Groupe_MACRO_EXECUTER.Size = New System.Drawing.Size(336, 337)
        Me.Groupe_MACRO_EXECUTER.Name = "Groupe_MACRO_EXECUTER"
        Me.Groupe_MACRO_EXECUTER.Text = "Options de la carte"
        '
        'Groupe_MULTIV
        '
        Me.Groupe_MULTIV.Controls.Add(Me.Button8)
        Me.Groupe_MULTIV.Controls.Add(Me.CheckBox23)
        Me.Groupe_MULTIV.Controls.Add(Me.CheckBox24)
        Me.Groupe_MULTIV.Controls.Add(Me.GroupBox23)
        Me.Groupe_MULTIV.Controls.Add(Me.Label62)
        Me.Groupe_MULTIV.Controls.Add(Me.NumericUpDown14)
        Me.Groupe_MULTIV.Controls.Add(Me.NumericUpDown15)
        Me.Groupe_MULTIV.Controls.Add(Me.NumericUpDown16)
        Me.Groupe_MULTIV.Controls.Add(Me.Panel36)
        Me.Groupe_MULTIV.Controls.Add(Me.Panel38)
        Me.Groupe_MULTIV.Controls.Add(Me.Panel40)
        Me.Groupe_MULTIV.Controls.Add(Me.Panel41)
        Me.Groupe_MULTIV.Controls.Add(Me.GroupeRadiosMultiv1)
        Me.Groupe_MULTIV.Location = New System.Drawing.Point(6, 1037)
        Me.Groupe_MULTIV.Size = New System.Drawing.Size(340, 1325)
        Me.Groupe_MULTIV.Name = "Groupe_MULTIV"
        Me.Groupe_MULTIV.Text = "Analyse multivariée"
        '
        'Groupe_MULTIV_MGO
        '
        Me.Groupe_MULTIV_MGO.Controls.Add(Me.Button11)
        Me.Groupe_MULTIV_MGO.Controls.Add(Me.GroupBox26)
        Me.Groupe_MULTIV_MGO.Location = New System.Drawing.Point(6, 2366)
        Me.Groupe_MULTIV_MGO.Size = New System.Drawing.Size(180, 54)
        Me.Groupe_MULTIV_MGO.Name = "Groupe_MULTIV_MGO"
        Me.Groupe_MULTIV_MGO.Text = "MGO"
        '
        'Groupe_HISTOGRAMMES
        '
        Me.Groupe_HISTOGRAMMES.Controls.Add(Me.Button33)
        Me.Groupe_HISTOGRAMMES.Controls.Add(Me.PictureBox1)
        Me.Groupe_HISTOGRAMMES.Controls.Add(Me.TextBox11)
        Me.Groupe_HISTOGRAMMES.Location = New System.Drawing.Point(6, 2424)
        Me.Groupe_HISTOGRAMMES.Size = New System.Drawing.Size(316, 225)
        Me.Groupe_HISTOGRAMMES.Name = "Groupe_HISTOGRAMMES"
        Me.Groupe_HISTOGRAMMES.Text = "Histogramme"
        '
        'Groupe_GESTION_DIALOGUES
        '
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Button43)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.CheckBox5)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.CheckBox9)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.GroupBox15)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.GroupBox20)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.GroupBox21)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Label83)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel4)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel5)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel8)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel11)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel13)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel15)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel24)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel27)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel29)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel33)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel44)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel46)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel65)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.Panel68)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.PictureBox2)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.PictureBox27)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.TextBox7)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.TextBox8)
        Me.Groupe_GESTION_DIALOGUES.Controls.Add(Me.TextBox9)
        Me.Groupe_GESTION_DIALOGUES.Location = New System.Drawing.Point(6, 2653)
        Me.Groupe_GESTION_DIALOGUES.Size = New System.Drawing.Size(332, 355)
        Me.Groupe_GESTION_DIALOGUES.Name = "Groupe_GESTION_DIALOGUES"
        Me.Groupe_GESTION_DIALOGUES.Text = "Dialogues"
        '
        'Groupe_PERSPECTIVE
        '
        Me.Groupe_PERSPECTIVE.Controls.Add(Me.Button59)
        Me.Groupe_PERSPECTIVE.Location = New System.Drawing.Point(6, 3012)
        Me.Groupe_PERSPECTIVE.Size = New System.Drawing.Size(116, 47)
        Me.Groupe_PERSPECTIVE.Name = "Groupe_PERSPECTIVE"
        Me.Groupe_PERSPECTIVE.Text = "Perspective"
        '
        'Groupe_TRACER_CARTES_ECRAN
        '
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Button86)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.CheckBox3)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.CheckBox21)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.CheckBox25)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.CheckBox31)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox1)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox7)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox8)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox14)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox16)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox36)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupBox37)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label5)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label6)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label10)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label11)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label12)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label19)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Label21)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.ListBox9)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.NumericUpDown2)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.NumericUpDown3)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel7)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel9)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel10)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel12)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel16)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel47)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel49)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel62)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.Panel63)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.TextBox12)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupeRadiosCadres)
        Me.Groupe_TRACER_CARTES_ECRAN.Controls.Add(Me.GroupeRadiosCercles)
        Me.Groupe_TRACER_CARTES_ECRAN.Location = New System.Drawing.Point(6, 3063)
        Me.Groupe_TRACER_CARTES_ECRAN.Size = New System.Drawing.Size(336, 512)
        Me.Groupe_TRACER_CARTES_ECRAN.Name = "Groupe_TRACER_CARTES_ECRAN"
        Me.Groupe_TRACER_CARTES_ECRAN.Text = "Carte"
        '
        'Groupe_CARTES_BANDES
        '
        Me.Panel56.Controls.Add(Me.Button98)
        Me.Panel56.Controls.Add(Me.GroupBox29)
        Me.Panel56.Controls.Add(Me.GroupBox30)
        Me.Panel56.Controls.Add(Me.GroupBox31)
        Me.Panel56.Controls.Add(Me.GroupBox32)
        Me.Panel56.Controls.Add(Me.GroupBox33)
        Me.Panel56.Controls.Add(Me.GroupBox34)
        Me.Panel56.Controls.Add(Me.GroupBox35)
        Me.Panel56.Controls.Add(Me.Label85)
        Me.Panel56.Controls.Add(Me.Label86)
        Me.Panel56.Controls.Add(Me.Label89)
        Me.Panel56.Controls.Add(Me.Label90)
        Me.Panel56.Controls.Add(Me.ListBox10)
        Me.Panel56.Controls.Add(Me.NumericUpDown18)
        Me.Panel56.Controls.Add(Me.NumericUpDown19)
        Me.Panel56.Controls.Add(Me.NumericUpDown20)
        Me.Panel56.Controls.Add(Me.NumericUpDown21)
        Me.Groupe_CARTES_BANDES.Controls.Add(Me.Panel56)
        Me.Panel56.Controls.Add(Me.Panel57)
        Me.Panel56.Controls.Add(Me.Panel58)
        Me.Panel60.Controls.Add(Me.PictureBox32)
        Me.Panel56.Controls.Add(Me.GroupeRadiosBandes)
        Me.Panel56.Controls.Add(Me.GroupeRadiosRangs)
        Me.Groupe_CARTES_BANDES.Location = New System.Drawing.Point(6, 3579)
        Me.Groupe_CARTES_BANDES.Size = New System.Drawing.Size(336, 531)
        Me.Groupe_CARTES_BANDES.Name = "Groupe_CARTES_BANDES"
        Me.Groupe_CARTES_BANDES.Text = "Bandes"
        '
        'Groupe_TRAMESPOST
        '
        Me.Groupe_TRAMESPOST.Controls.Add(Me.CheckBox1)
        Me.Groupe_TRAMESPOST.Controls.Add(Me.GroupBox10)
        Me.Groupe_TRAMESPOST.Location = New System.Drawing.Point(6, 4114)
        Me.Groupe_TRAMESPOST.Size = New System.Drawing.Size(230, 54)
        Me.Groupe_TRAMESPOST.Name = "Groupe_TRAMESPOST"
        Me.Groupe_TRAMESPOST.Text = "Trames"
        '
        'Groupe_ENREGISTRER_CARTES_AI
        '
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.CheckBox4)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.CheckBox6)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.CheckBox10)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.NumericUpDown4)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.Panel69)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.TrackBar1)
        Me.Groupe_ENREGISTRER_CARTES_AI.Controls.Add(Me.GroupeRadiosMotifs)
        Me.Groupe_ENREGISTRER_CARTES_AI.Location = New System.Drawing.Point(6, 4172)
        Me.Groupe_ENREGISTRER_CARTES_AI.Size = New System.Drawing.Size(336, 209)
        Me.Groupe_ENREGISTRER_CARTES_AI.Name = "Groupe_ENREGISTRER_CARTES_AI"
        Me.Groupe_ENREGISTRER_CARTES_AI.Text = "Enregistrement"
        '
        'Groupe_TRACER_LISSAGES_NIVEAUX_HUFF
        '
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox7)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox8)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox11)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox17)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox18)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox33)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox38)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.CheckBox39)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.ComboBox1)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.ComboBox2)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.ComboBox3)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupBox6)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupBox17)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupBox19)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Label22)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Label28)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Label29)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Label50)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Label54)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.NumericUpDown6)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.NumericUpDown7)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.NumericUpDown9)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.NumericUpDown10)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.NumericUpDown24)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Panel18)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Panel21)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.Panel30)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.TextBox3)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.TextBox4)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.TextBox5)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupeRadiosLissage)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupeRadiosHuff)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Controls.Add(Me.GroupeRadiosLissagesCouleurs)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Location = New System.Drawing.Point(6, 4385)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Size = New System.Drawing.Size(336, 649)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Name = "Groupe_TRACER_LISSAGES_NIVEAUX_HUFF"
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.Text = "Lissages et Huff"
        '
        'Groupe_SQL
        '
        Me.Panel48.Controls.Add(Me.CheckBox32)
        Me.Panel48.Controls.Add(Me.ComboBox4)
        Me.Panel48.Controls.Add(Me.ComboBox5)
        Me.Panel48.Controls.Add(Me.ComboBox6)
        Me.Panel48.Controls.Add(Me.ComboBox7)
        Me.Panel48.Controls.Add(Me.ComboBox8)
        Me.Panel48.Controls.Add(Me.Label71)
        Me.Panel48.Controls.Add(Me.Label72)
        Me.Panel48.Controls.Add(Me.Label73)
        Me.Panel48.Controls.Add(Me.Label74)
        Me.Panel48.Controls.Add(Me.Label75)
        Me.Panel48.Controls.Add(Me.Label76)
        Me.Groupe_SQL.Controls.Add(Me.Panel48)
        Me.Panel48.Controls.Add(Me.RichTextBox2)
        Me.Groupe_SQL.Location = New System.Drawing.Point(6, 5038)
        Me.Groupe_SQL.Size = New System.Drawing.Size(320, 273)
        Me.Groupe_SQL.Name = "Groupe_SQL"
        Me.Groupe_SQL.Text = "SQL"
        '
        'Groupe_DISCRETISATIONS
        '
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.CheckBox35)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.CheckedListBox3)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.GroupBox28)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.Panel1)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.Panel2)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.Panel50)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.Panel51)
        Me.Groupe_DISCRETISATIONS.Controls.Add(Me.GroupeRadiosOrdre)
        Me.Groupe_DISCRETISATIONS.Location = New System.Drawing.Point(6, 5315)
        Me.Groupe_DISCRETISATIONS.Size = New System.Drawing.Size(336, 211)
        Me.Groupe_DISCRETISATIONS.Name = "Groupe_DISCRETISATIONS"
        Me.Groupe_DISCRETISATIONS.Text = "Discrétisation"
        '
        'Groupe_OU_SUR_CARTE
        '
        Me.Groupe_OU_SUR_CARTE.Controls.Add(Me.CheckBox36)
        Me.Groupe_OU_SUR_CARTE.Controls.Add(Me.CheckedListBox2)
        Me.Groupe_OU_SUR_CARTE.Controls.Add(Me.Panel54)
        Me.Groupe_OU_SUR_CARTE.Controls.Add(Me.TextBox10)
        Me.Groupe_OU_SUR_CARTE.Controls.Add(Me.GroupeRadiosLocaliser)
        Me.Groupe_OU_SUR_CARTE.Location = New System.Drawing.Point(6, 5530)
        Me.Groupe_OU_SUR_CARTE.Size = New System.Drawing.Size(336, 211)
        Me.Groupe_OU_SUR_CARTE.Name = "Groupe_OU_SUR_CARTE"
        Me.Groupe_OU_SUR_CARTE.Text = "Localiser"
        '
        'Groupe_EXPLO
        '
        Me.Groupe_EXPLO.Controls.Add(Me.GroupBox25)
        Me.Groupe_EXPLO.Controls.Add(Me.Panel43)
        Me.Groupe_EXPLO.Location = New System.Drawing.Point(6, 5745)
        Me.Groupe_EXPLO.Size = New System.Drawing.Size(140, 54)
        Me.Groupe_EXPLO.Name = "Groupe_EXPLO"
        Me.Groupe_EXPLO.Text = "Exploration"
        '
        'Groupe_GAMMECOULEURS
        '
        Me.Groupe_GAMMECOULEURS.Controls.Add(Me.GroupBox38)
        Me.Groupe_GAMMECOULEURS.Controls.Add(Me.NumericUpDown5)
        Me.Groupe_GAMMECOULEURS.Controls.Add(Me.NumericUpDown22)
        Me.Groupe_GAMMECOULEURS.Controls.Add(Me.Panel64)
        Me.Groupe_GAMMECOULEURS.Location = New System.Drawing.Point(6, 5803)
        Me.Groupe_GAMMECOULEURS.Size = New System.Drawing.Size(288, 54)
        Me.Groupe_GAMMECOULEURS.Name = "Groupe_GAMMECOULEURS"
        Me.Groupe_GAMMECOULEURS.Text = "Couleurs"
        '
        'Groupe_IMPORTER_SHP
        '
        Me.Groupe_IMPORTER_SHP.Controls.Add(Me.Label23)
        Me.Groupe_IMPORTER_SHP.Location = New System.Drawing.Point(6, 5861)
        Me.Groupe_IMPORTER_SHP.Size = New System.Drawing.Size(166, 40)
        Me.Groupe_IMPORTER_SHP.Name = "Groupe_IMPORTER_SHP"
        Me.Groupe_IMPORTER_SHP.Text = "Import SHP"
        '
        'Groupe_FICHIER_UTILITAIRES
        '
        Me.Groupe_FICHIER_UTILITAIRES.Controls.Add(Me.Label66)
        Me.Groupe_FICHIER_UTILITAIRES.Controls.Add(Me.Panel35)
        Me.Groupe_FICHIER_UTILITAIRES.Location = New System.Drawing.Point(6, 5905)
        Me.Groupe_FICHIER_UTILITAIRES.Size = New System.Drawing.Size(230, 54)
        Me.Groupe_FICHIER_UTILITAIRES.Name = "Groupe_FICHIER_UTILITAIRES"
        Me.Groupe_FICHIER_UTILITAIRES.Text = "Fichiers"
        '
        'Groupe_MACRO_ENREGISTRER
        '
        Me.Groupe_MACRO_ENREGISTRER.Controls.Add(Me.NumericUpDown23)
        Me.Groupe_MACRO_ENREGISTRER.Controls.Add(Me.TextBox15)
        Me.Groupe_MACRO_ENREGISTRER.Controls.Add(Me.TrackBar2)
        Me.Groupe_MACRO_ENREGISTRER.Controls.Add(Me.GroupeRadiosMacro)
        Me.Groupe_MACRO_ENREGISTRER.Location = New System.Drawing.Point(6, 5963)
        Me.Groupe_MACRO_ENREGISTRER.Size = New System.Drawing.Size(336, 199)
        Me.Groupe_MACRO_ENREGISTRER.Name = "Groupe_MACRO_ENREGISTRER"
        Me.Groupe_MACRO_ENREGISTRER.Text = "Macro (enregistrement)"
        '
        'FluxDroite
        '
        Me.FluxDroite.Controls.Add(Me.GroupBox9)
        Me.FluxDroite.Controls.Add(Me.GroupBox4)
        Me.FluxDroite.Controls.Add(Me.GroupBox5)
        Me.FluxDroite.Controls.Add(Me.TabControl1)
        Me.FluxDroite.Controls.Add(Me.Groupe_MACRO_EXECUTER)
        Me.FluxDroite.Controls.Add(Me.Groupe_MULTIV)
        Me.FluxDroite.Controls.Add(Me.Groupe_MULTIV_MGO)
        Me.FluxDroite.Controls.Add(Me.Groupe_HISTOGRAMMES)
        Me.FluxDroite.Controls.Add(Me.Groupe_GESTION_DIALOGUES)
        Me.FluxDroite.Controls.Add(Me.Groupe_PERSPECTIVE)
        Me.FluxDroite.Controls.Add(Me.Groupe_TRACER_CARTES_ECRAN)
        Me.FluxDroite.Controls.Add(Me.Groupe_CARTES_BANDES)
        Me.FluxDroite.Controls.Add(Me.Groupe_TRAMESPOST)
        Me.FluxDroite.Controls.Add(Me.Groupe_ENREGISTRER_CARTES_AI)
        Me.FluxDroite.Controls.Add(Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF)
        Me.FluxDroite.Controls.Add(Me.Groupe_SQL)
        Me.FluxDroite.Controls.Add(Me.Groupe_DISCRETISATIONS)
        Me.FluxDroite.Controls.Add(Me.Groupe_OU_SUR_CARTE)
        Me.FluxDroite.Controls.Add(Me.Groupe_EXPLO)
        Me.FluxDroite.Controls.Add(Me.Groupe_GAMMECOULEURS)
        Me.FluxDroite.Controls.Add(Me.Groupe_IMPORTER_SHP)
        Me.FluxDroite.Controls.Add(Me.Groupe_FICHIER_UTILITAIRES)
        Me.FluxDroite.Controls.Add(Me.Groupe_MACRO_ENREGISTRER)
        Me.FluxDroite.Location = New System.Drawing.Point(6, 18)
        Me.FluxDroite.Size = New System.Drawing.Size(356, 6168)
        Me.FluxDroite.Name = "FluxDroite"
        Me.FluxDroite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FluxDroite.AutoScroll = True
        Me.FluxDroite.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FluxDroite.WrapContents = False
        '
        'MenuOuvrir
        '
        Me.MenuOuvrir.Name = "MenuOuvrir"
        Me.MenuOuvrir.Text = "Ouvrir…"
        '
        'MenuFusionner
        '
        Me.MenuFusionner.Name = "MenuFusionner"
        Me.MenuFusionner.Text = "Fusionner un tableau…"
        '
        'MenuChangerStatistiques
        '
        Me.MenuChangerStatistiques.Name = "MenuChangerStatistiques"
        Me.MenuChangerStatistiques.Text = "Changer seulement le tableau statistique…"
        Me.MenuChangerStatistiques.Enabled = False
        '
        'MenuSupprimerAlias
        '
        Me.MenuSupprimerAlias.Name = "MenuSupprimerAlias"
        Me.MenuSupprimerAlias.Text = "Supprimer tous les alias"
        '
        'MenuEnregistrerDonnees
        '
        Me.MenuEnregistrerDonnees.Name = "MenuEnregistrerDonnees"
        Me.MenuEnregistrerDonnees.Text = "Enregistrer les données…"
        '
        'MenuExecuterMacro
        '
        Me.MenuExecuterMacro.Name = "MenuExecuterMacro"
        Me.MenuExecuterMacro.Text = "Exécuter une macro…"
        '
        'Separateur1
        '
        Me.Separateur1.Name = "Separateur1"
        '
        'Separateur2
        '
        Me.Separateur2.Name = "Separateur2"
        '
        'MenuEnregistrerMacro
        '
        Me.MenuEnregistrerMacro.Name = "MenuEnregistrerMacro"
        Me.MenuEnregistrerMacro.Text = "Enregistrer la macro…"
        '
        'MenuGraphiqueBivarie
        '
        Me.MenuGraphiqueBivarie.Name = "MenuGraphiqueBivarie"
        Me.MenuGraphiqueBivarie.Text = "Graphique bivarié"
        '
        'MenuDiagrammeTriangulaire
        '
        Me.MenuDiagrammeTriangulaire.Name = "MenuDiagrammeTriangulaire"
        Me.MenuDiagrammeTriangulaire.Text = "Diagramme triangulaire"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Controls.Add(Me.GroupBox24)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.GroupBox18)
        Me.Controls.Add(Me.GroupBox27)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel60)
        Me.Controls.Add(Me.Panel45)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Rennodex"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.FluxDroite.ResumeLayout(False)
        Me.Groupe_MACRO_ENREGISTRER.ResumeLayout(False)
        Me.Groupe_FICHIER_UTILITAIRES.ResumeLayout(False)
        Me.Groupe_IMPORTER_SHP.ResumeLayout(False)
        Me.Groupe_GAMMECOULEURS.ResumeLayout(False)
        Me.Groupe_EXPLO.ResumeLayout(False)
        Me.Groupe_OU_SUR_CARTE.ResumeLayout(False)
        Me.Groupe_DISCRETISATIONS.ResumeLayout(False)
        Me.Groupe_SQL.ResumeLayout(False)
        Me.Groupe_TRACER_LISSAGES_NIVEAUX_HUFF.ResumeLayout(False)
        Me.Groupe_ENREGISTRER_CARTES_AI.ResumeLayout(False)
        Me.Groupe_TRAMESPOST.ResumeLayout(False)
        Me.Groupe_CARTES_BANDES.ResumeLayout(False)
        Me.Groupe_TRACER_CARTES_ECRAN.ResumeLayout(False)
        Me.Groupe_PERSPECTIVE.ResumeLayout(False)
        Me.Groupe_GESTION_DIALOGUES.ResumeLayout(False)
        Me.Groupe_HISTOGRAMMES.ResumeLayout(False)
        Me.Groupe_MULTIV_MGO.ResumeLayout(False)
        Me.Groupe_MULTIV.ResumeLayout(False)
        Me.Groupe_MACRO_EXECUTER.ResumeLayout(False)
        Me.GroupeRadiosMultiv3.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupeRadiosMacro.ResumeLayout(False)
        Me.GroupeRadiosLocaliser.ResumeLayout(False)
        Me.GroupeRadiosOrdre.ResumeLayout(False)
        Me.GroupeRadiosLissagesCouleurs.ResumeLayout(False)
        Me.GroupeRadiosHuff.ResumeLayout(False)
        Me.GroupeRadiosLissage.ResumeLayout(False)
        Me.GroupeRadiosMotifs.ResumeLayout(False)
        Me.GroupeRadiosRangs.ResumeLayout(False)
        Me.GroupeRadiosBandes.ResumeLayout(False)
        Me.GroupeRadiosCercles.ResumeLayout(False)
        Me.GroupeRadiosCadres.ResumeLayout(False)
        Me.GroupeRadiosMultiv2.ResumeLayout(False)
        Me.GroupeRadiosMultiv1.ResumeLayout(False)
        Me.GroupeRadiosFichierCouleurs.ResumeLayout(False)
        Me.GroupeRadiosReference.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Panel69.ResumeLayout(False)
        Me.Panel68.ResumeLayout(False)
        Me.Panel65.ResumeLayout(False)
        Me.Panel64.ResumeLayout(False)
        Me.Panel63.ResumeLayout(False)
        Me.Panel62.ResumeLayout(False)
        Me.Panel60.ResumeLayout(False)
        Me.Panel58.ResumeLayout(False)
        Me.Panel57.ResumeLayout(False)
        Me.Panel56.ResumeLayout(False)
        Me.Panel54.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel50.ResumeLayout(False)
        Me.Panel49.ResumeLayout(False)
        Me.Panel48.ResumeLayout(False)
        Me.Panel47.ResumeLayout(False)
        Me.Panel46.ResumeLayout(False)
        Me.Panel45.ResumeLayout(False)
        Me.Panel44.ResumeLayout(False)
        Me.Panel43.ResumeLayout(False)
        Me.Panel41.ResumeLayout(False)
        Me.Panel40.ResumeLayout(False)
        Me.Panel38.ResumeLayout(False)
        Me.Panel37.ResumeLayout(False)
        Me.Panel36.ResumeLayout(False)
        Me.Panel35.ResumeLayout(False)
        Me.Panel34.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.Panel30.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.Panel27.ResumeLayout(False)
        Me.Panel24.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.GroupBox38.ResumeLayout(False)
        Me.GroupBox37.ResumeLayout(False)
        Me.GroupBox36.ResumeLayout(False)
        Me.GroupBox35.ResumeLayout(False)
        Me.GroupBox34.ResumeLayout(False)
        Me.GroupBox33.ResumeLayout(False)
        Me.GroupBox32.ResumeLayout(False)
        Me.GroupBox31.ResumeLayout(False)
        Me.GroupBox30.ResumeLayout(False)
        Me.GroupBox29.ResumeLayout(False)
        Me.GroupBox28.ResumeLayout(False)
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox26.ResumeLayout(False)
        Me.GroupBox25.ResumeLayout(False)
        Me.GroupBox24.ResumeLayout(False)
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Button43 As System.Windows.Forms.Button
    Friend WithEvents Button44 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button50 As System.Windows.Forms.Button
    Friend WithEvents Button59 As System.Windows.Forms.Button
    Friend WithEvents Button66 As System.Windows.Forms.Button
    Friend WithEvents Button67 As System.Windows.Forms.Button
    Friend WithEvents Button77 As System.Windows.Forms.Button
    Friend WithEvents Button78 As System.Windows.Forms.Button
    Friend WithEvents Button79 As System.Windows.Forms.Button
    Friend WithEvents Button86 As System.Windows.Forms.Button
    Friend WithEvents Button94 As System.Windows.Forms.Button
    Friend WithEvents Button96 As System.Windows.Forms.Button
    Friend WithEvents Button98 As System.Windows.Forms.Button
    Friend WithEvents Button104 As System.Windows.Forms.Button
    Friend WithEvents Button105 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox22 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox27 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox28 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox31 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox32 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox33 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox34 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox35 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox36 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox38 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox39 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox41 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox42 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox3 As System.Windows.Forms.CheckedListBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox28 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox29 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox30 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox31 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox32 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox33 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox34 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox35 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox36 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox37 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox38 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox6 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox7 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox8 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox9 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox10 As System.Windows.Forms.ListBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown13 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown14 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown15 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown16 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown17 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown18 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown19 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown21 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown22 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown23 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown24 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown25 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents Panel43 As System.Windows.Forms.Panel
    Friend WithEvents Panel44 As System.Windows.Forms.Panel
    Friend WithEvents Panel45 As System.Windows.Forms.Panel
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents Panel47 As System.Windows.Forms.Panel
    Friend WithEvents Panel48 As System.Windows.Forms.Panel
    Friend WithEvents Panel49 As System.Windows.Forms.Panel
    Friend WithEvents Panel50 As System.Windows.Forms.Panel
    Friend WithEvents Panel51 As System.Windows.Forms.Panel
    Friend WithEvents Panel54 As System.Windows.Forms.Panel
    Friend WithEvents Panel56 As System.Windows.Forms.Panel
    Friend WithEvents Panel57 As System.Windows.Forms.Panel
    Friend WithEvents Panel58 As System.Windows.Forms.Panel
    Friend WithEvents Panel60 As System.Windows.Forms.Panel
    Friend WithEvents Panel62 As System.Windows.Forms.Panel
    Friend WithEvents Panel63 As System.Windows.Forms.Panel
    Friend WithEvents Panel64 As System.Windows.Forms.Panel
    Friend WithEvents Panel65 As System.Windows.Forms.Panel
    Friend WithEvents Panel68 As System.Windows.Forms.Panel
    Friend WithEvents Panel69 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox16 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox19 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox20 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox21 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox22 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox27 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox32 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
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
    Friend WithEvents RadioButton35 As System.Windows.Forms.RadioButton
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
    Friend WithEvents RadioButton72 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton73 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton74 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton75 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton86 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton87 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton88 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton89 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton90 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton91 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton92 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton93 As System.Windows.Forms.RadioButton
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuACP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAFC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCAHMesures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCAHCorrespondances As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BoutonLancerAnalyse As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents GroupeRadiosReference As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosFichierCouleurs As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosMultiv1 As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosMultiv2 As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosCadres As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosCercles As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosBandes As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosRangs As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosMotifs As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosLissage As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosHuff As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosLissagesCouleurs As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosOrdre As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosLocaliser As System.Windows.Forms.Panel
    Friend WithEvents GroupeRadiosMacro As System.Windows.Forms.Panel
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents BoutonValiderVariables As System.Windows.Forms.Button
    Friend WithEvents BoutonCocherAnciennes As System.Windows.Forms.Button
    Friend WithEvents BoutonCocherNouvelles As System.Windows.Forms.Button
    Friend WithEvents GroupeRadiosMultiv3 As System.Windows.Forms.Panel
    Friend WithEvents Groupe_MACRO_EXECUTER As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_MULTIV As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_MULTIV_MGO As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_HISTOGRAMMES As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_GESTION_DIALOGUES As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_PERSPECTIVE As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_TRACER_CARTES_ECRAN As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_CARTES_BANDES As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_TRAMESPOST As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_ENREGISTRER_CARTES_AI As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_TRACER_LISSAGES_NIVEAUX_HUFF As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_SQL As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_DISCRETISATIONS As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_OU_SUR_CARTE As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_EXPLO As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_GAMMECOULEURS As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_IMPORTER_SHP As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_FICHIER_UTILITAIRES As System.Windows.Forms.GroupBox
    Friend WithEvents Groupe_MACRO_ENREGISTRER As System.Windows.Forms.GroupBox
    Friend WithEvents FluxDroite As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MenuOuvrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFusionner As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuChangerStatistiques As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSupprimerAlias As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEnregistrerDonnees As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExecuterMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separateur1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Separateur2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuEnregistrerMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGraphiqueBivarie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDiagrammeTriangulaire As System.Windows.Forms.ToolStripMenuItem
End Class
