' Drives map building from macro commands: it loads a statistics file and a base map, joins them,
' and sets the main form's map controls from '#'-separated command strings.
' OuvrirFichiersPourCarte guards against files already being open, then hands off to
' OuvrirFondStatMacro. That method reads the statistics (text or Excel), types the variables,
' reads the AI base map, applies links, runs the join and refreshes the colour displays.
' MacroReset returns the form's options to defaults, and OuvrirFichierCouleursDiscretesMacro fills
' the discrete colour table from an Excel sheet. The routines share module state such as
' FichierStat, FichierFond and NomFeuilleExcelSelectionnee.
Imports System.Data.OleDb
Imports System.IO

Partial Module CommandesCartes

#Region "Variables"

#End Region

#Region "fonctions générales de macros"

    ''' <summary>
    ''' Shows a trace message in Label79 along the bottom of the form. Width minus (Width minus
    ''' GroupBox3.Left) reduces to GroupBox3.Left, so the label runs from the left edge to the start
    ''' of GroupBox3. Its top sits 32 pixels above the bottom of the form, less the label's own
    ''' height. The text is cleared before the label is moved and set only at the end.
    ''' </summary>
    Private Sub AfficherTraceMacro(ByVal Texte As String)
        LireDonnees.Fform1.Label79.Text = ""
        LireDonnees.Fform1.Label79.Left = 0
        LireDonnees.Fform1.Label79.Top = LireDonnees.Fform1.Height - LireDonnees.Fform1.Label79.Height - 32
        LireDonnees.Fform1.Label79.Width = LireDonnees.Fform1.Width - (LireDonnees.Fform1.Width - LireDonnees.Fform1.GroupBox3.Left)
        LireDonnees.Fform1.Label79.Show()
        LireDonnees.Fform1.Label79.Text = Texte
    End Sub

    ''' <summary>
    ''' Reads five '#'-separated fields in order: legend (CheckBox34), numeric/categorical
    ''' (CheckBox27), CheckBox28, CheckBox29, then a category count for NumericUpDown17. For
    ''' example, "1#0#1#1#9" checks 34, unchecks 27, checks 28 and 29, and snaps 9 to 10.
    ''' </summary>
    Private Sub CocherCarteIdent(ByVal CMD As String)

        'cercles
        Try
            ' A trailing '#' is appended so the last field is terminated like the others and InStr
            ' finds it.
            CMD = CMD & "#"

            Dim I As Long
            Dim CMD_Carto As String
            CMD_Carto = CMD
            Dim libel As String
            Dim Choix As Long

            'legende / evenements
            I = InStr(1, CMD_Carto, "#")
            ' The field converts implicitly to Long, so an empty or non-numeric field throws. The
            ' empty Catch then ends the method, and fields already applied keep their new values.
            ' Values other than 0 or 1 leave the checkbox unchanged.
            Choix = Mid(CMD_Carto, 1, I - 1)
            Select Case Choix
                Case 0
                    ' The Integer 0 or 1 converts to Boolean, giving False or True.
                    LireDonnees.Fform1.CheckBox34.Checked = 0
                Case 1
                    LireDonnees.Fform1.CheckBox34.Checked = 1
            End Select

            'numerique/categoriel
            CMD_Carto = Mid(CMD_Carto, I + 1)
            I = InStr(1, CMD_Carto, "#")
            Choix = Mid(CMD_Carto, 1, I - 1)
            Select Case Choix
                Case 0
                    LireDonnees.Fform1.CheckBox27.Checked = 0
                Case 1
                    LireDonnees.Fform1.CheckBox27.Checked = 1
            End Select

            'limites
            CMD_Carto = Mid(CMD_Carto, I + 1)
            I = InStr(1, CMD_Carto, "#")
            Choix = Mid(CMD_Carto, 1, I - 1)
            Select Case Choix
                Case 0
                    LireDonnees.Fform1.CheckBox28.Checked = 0
                Case 1
                    LireDonnees.Fform1.CheckBox28.Checked = 1
            End Select

            'limites
            CMD_Carto = Mid(CMD_Carto, I + 1)
            I = InStr(1, CMD_Carto, "#")
            Choix = Mid(CMD_Carto, 1, I - 1)
            Select Case Choix
                Case 0
                    LireDonnees.Fform1.CheckBox29.Checked = 0
                Case 1
                    LireDonnees.Fform1.CheckBox29.Checked = 1
            End Select

            'variables numériques/categorielles
            CMD_Carto = Mid(CMD_Carto, I + 1)
            I = InStr(1, CMD_Carto, "#")
            Choix = Mid(CMD_Carto, 1, I - 1)
            Select Case Choix
                ' The count snaps to the even steps 6, 8, 10 or 12. Anything at or below 6 gives
                ' 6, and anything at or above 11 gives 12.
                Case Is <= 6
                    LireDonnees.Fform1.NumericUpDown17.Value = 6
                Case 7 To 8
                    LireDonnees.Fform1.NumericUpDown17.Value = 8
                Case 9 To 10
                    LireDonnees.Fform1.NumericUpDown17.Value = 10
                Case Is >= 11
                    LireDonnees.Fform1.NumericUpDown17.Value = 12
            End Select

            ' Lets the form process the change events raised by these controls before the caller
            ' continues.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Expects "flag#value". Flag "1" checks CheckBox21 and any other flag unchecks it. In both
    ''' branches the text after the first '#' goes into TextBox12, and Button43 is clicked to apply
    ''' it. For example, "1#250" fixes the empty-circle value at 250.
    ''' </summary>
    Private Sub ValeurCercleVide(ByVal CMD As String)

        CMD = NettoyerCMD(CMD)

        Dim I As Long
        Dim CMD_Carto As String
        CMD_Carto = CMD
        Dim libel As String
        Dim Choix As Long

        'Reinit
        I = InStr(1, CMD_Carto, "#")
        ' The flag is compared as a string, so only exactly "1" counts as checked.
        libel = Mid(CMD_Carto, 1, I - 1)
        If libel = "1" Then 'case cochée
            LireDonnees.Fform1.CheckBox21.Checked = True
            libel = Mid(CMD_Carto, I + 1)
            LireDonnees.Fform1.TextBox12.Text = libel
            LireDonnees.Fform1.Button43.PerformClick()
        Else 'décoché
            LireDonnees.Fform1.CheckBox21.Checked = False
            libel = Mid(CMD_Carto, I + 1)
            LireDonnees.Fform1.TextBox12.Text = libel
            LireDonnees.Fform1.Button43.PerformClick()
        End If


    End Sub
    ''' <summary>
    ''' Same "flag#value" layout as the empty-circle routine, but it drives CheckBox22, TextBox13
    ''' and Button46 for the maximum circle value.
    ''' </summary>
    Private Sub ValeurCercleMax(ByVal CMD As String)

        CMD = NettoyerCMD(CMD)

        Dim I As Long
        Dim CMD_Carto As String
        CMD_Carto = CMD
        Dim libel As String
        Dim Choix As Long

        'case activée
        I = InStr(1, CMD_Carto, "#")
        libel = Mid(CMD_Carto, 1, I - 1)
        If libel = "1" Then 'case cochée
            LireDonnees.Fform1.CheckBox22.Checked = True
            libel = Mid(CMD_Carto, I + 1)
            LireDonnees.Fform1.TextBox13.Text = libel
            LireDonnees.Fform1.Button46.PerformClick()
        Else 'décoché
            LireDonnees.Fform1.CheckBox22.Checked = False
            libel = Mid(CMD_Carto, I + 1)
            LireDonnees.Fform1.TextBox13.Text = libel
            LireDonnees.Fform1.Button46.PerformClick()
        End If


    End Sub

    ''' <summary>
    ''' Opens a map only when both paths are given. The End statements terminate the whole
    ''' application when a base map with an .AI extension or a statistics file is already recorded.
    ''' </summary>
    Public Sub OuvrirFichiersPourCarte(ByRef CMD_Fond As String, ByRef CMD_Stat As String)

        'vérifie qu'il n'y a pas deja un fond ai ouvert
        If CMD_Fond <> "" And UCase(System.IO.Path.GetExtension(FichierFond)) = ".AI" Then
            MsgBox(RechercheResource("R556") & vbNewLine & vbNewLine & RechercheResource("Rdigit158"), MsgBoxStyle.Critical)
            End
        End If

        'vérifie qu'il n'y a pas deja des fichiers de stat
        If FichierStat <> "" Then
            MsgBox(RechercheResource("R557") & vbNewLine & vbNewLine & RechercheResource("Rdigit158"), MsgBoxStyle.Critical)
            End
        End If

        ' The ByRef arguments are emptied after a successful open, so the caller's command strings
        ' are consumed and a repeated call opens nothing.
        If CMD_Fond <> "" And CMD_Stat <> "" Then
            OuvrirFondStatMacro(CMD_Fond, CMD_Stat)
            FichierFond = CMD_Fond
            ' FichierStatistiqueCMD holds the statistics path with any "#sheet" suffix already
            ' removed by OuvrirFondStatMacro.
            FichierStat = FichierStatistiqueCMD
            CMD_Fond = ""
            CMD_Stat = ""
        End If

    End Sub
    ''' <summary>
    ''' The statistics argument is either a .txt path or an Excel path followed by "#sheetname". Any
    ''' missing separator, missing file or unsupported extension shows a message and ends the
    ''' application. Steps run in a fixed order: statistics are read and typed, then the base map is
    ''' read, links are applied, and the join runs. After that the palettes and menus are refreshed.
    ''' </summary>
    Public Sub OuvrirFondStatMacro(ByVal CMD_Fond As String, ByVal CMD_Stat As String)

        'traite le cas ou le fichier de stats est un txt

        Dim I As Long
        Dim Extension As String
        Dim Libel As String

        ' A ".TXT" anywhere in the name only triggers the extension check. A name like "a.txt.xls"
        ' falls through to the Excel branch because its real extension is .XLS.
        I = InStr(1, UCase(CMD_Stat), ".TXT")

        If I > 0 Then 'le nom de fichier de stat est un fichier.txt
            Extension = UCase(System.IO.Path.GetExtension(CMD_Stat))
            Select Case Extension
                Case ".TXT"
                    FichierStat = CMD_Stat
                    ' Text files carry no sheet name, so the '#' parsing is skipped.
                    GoTo PasFichierStat
                Case Else

            End Select
        End If

        'traite le cas où le fichier de stats est un fichier XLS
        I = InStr(1, CMD_Stat, "#")

        ' Libel has not been assigned yet here, so the message holds only the resource texts.
        If I = 0 Then
            Libel = Libel & RechercheResource("R559") & vbNewLine & vbNewLine & RechercheResource("R443")
            MsgBox(Libel, MsgBoxStyle.Critical)
            End
        End If

        ' For example, "stats.xlsx#Feuil1" gives sheet "Feuil1" and file "stats.xlsx". Everything
        ' after the first '#' is taken as the sheet name.
        NomFeuilleExcelSelectionnee = Mid(CMD_Stat, I + 1)

        FichierStat = Mid(CMD_Stat, 1, I - 1)

PasFichierStat:

        FichierFondCMD = CMD_Fond
        FichierStatistiqueCMD = FichierStat

        Libel = ""

        If Not File.Exists(FichierStat) Then
            Libel = Libel & RechercheResource("Rdigit184") & vbNewLine & vbNewLine & FichierStat & vbNewLine & vbNewLine & RechercheResource("Rdigit991") & vbNewLine & vbNewLine & RechercheResource("R443")
            MsgBox(Libel, MsgBoxStyle.Critical)
            End
        End If

        LireDonnees.Fform1.GroupBox2.Text = RechercheResource("R441")
        'si il y a un fichier de stats, on le charge
        Extension = UCase(System.IO.Path.GetExtension(FichierStat))
        Select Case Extension
            Case ".TXT"
                ' The extension is upper-cased first, so ".xlsx" and ".XLSX" both reach the Excel
                ' reader.
                LireDonnees.StatLireFichierTexte(FichierStat)
            Case ".XLS"
                LireDonnees.StatLireFichierExcel(FichierStat)
            Case ".XLSX"
                LireDonnees.StatLireFichierExcel(FichierStat)
            Case Else
                Libel = RechercheResource("R560") & vbNewLine & vbNewLine & Extension & vbNewLine & vbNewLine & RechercheResource("R443")
                MsgBox(Libel, MsgBoxStyle.Critical)
                End
        End Select
        ' Variables are typed before the base map is read and joined.
        LireDonnees.StatTyperVariable()
        LireDonnees.Fform1.GroupBox2.Text = RechercheResource("R440")
        'puis on charge le fond de carte
        LireDonnees.AI_LireFichier(FichierFondCMD)
        System.Windows.Forms.Application.DoEvents()

        'si il y a un lien
        If YaLienNouveau Then
            LireDonnees.AI_Liens()
        End If

        LireDonnees.Fform1.GroupBox2.Text = RechercheResource("R442")
        ' The join runs only after both the statistics and the map (with any links) are loaded.
        LireDonnees.Jointure()
        System.Windows.Forms.Application.DoEvents()

        ' Marks that both files are loaded. The colour and legend refreshes that follow run after
        ' this flag is set.
        YaFondEtStatsOuverts = True

        Discretisations.ListerCouleursModalites()

        InitialiserLegendeCercleAffichageValeurs()
        CerclesAfficherCouleursDisques()
        CerclesAfficherCouleursCirconferences()
        NuagesAfficherCouleursPoints()
        NuagesAfficherCouleursFond()
        HabillageAfficherCouleursFond()
        HabillageAfficherCouleursContours()
        MenuForm1Enabled()
        IdentiteLire()
        'prendre les parametres de la premiere variable numerique
        Dim I2 As Long
        Dim varNum As String
        Dim CarNum As Long

        ' For each numeric layer (MatchData = 1), a name ending in ".P" sets NumericUpDown3 to 30
        ' and one ending in ".L" sets it to 10. For example, "POP.P" has length 5 and InStr
        ' returns 4, which is 5-1. Only the first occurrence is tested, so "A.PB.P" does not
        ' match. Later matching layers overwrite earlier ones, and nothing changes when
        ' YaAffichageMultiple is True.
        For I2 = 1 To NumCalquesAI
            If FondAI(I2).MatchData = 1 Then 'si c'est une variable numerique
                varNum = FondAI(I2).NomCalqueAI
                CarNum = Len(varNum)
                I = InStr(1, UCase(varNum), ".P")
                If I = CarNum - 1 Then
                    If YaAffichageMultiple = False Then
                        LireDonnees.Fform1.NumericUpDown3.Value = 30
                    End If
                End If
                varNum = FondAI(I2).NomCalqueAI
                CarNum = Len(varNum)
                I = InStr(1, UCase(varNum), ".L")
                If I = CarNum - 1 Then
                    If YaAffichageMultiple = False Then
                        LireDonnees.Fform1.NumericUpDown3.Value = 10
                    End If
                End If
            End If

        Next

        LireDonnees.Fform1.Cursor = System.Windows.Forms.Cursors.Arrow

        LireDonnees.Fform1.Refresh()

    End Sub

    ''' <summary>
    ''' Resets the form and core map variables to default settings. Each panel loop sets Checked
    ''' through late binding on every child control. A child without that member raises an error,
    ''' the empty Catch swallows it, and every reset after that point is skipped.
    ''' </summary>
    Public Sub MacroReset()
        Try
            ' TypeCarteEnCours is cleared again further down with the core variables.
            TypeCarteEnCours = ""
            'decocher les options graphiques
            LireDonnees.Fform1.Button14.PerformClick() 'couleurs de fond
            LireDonnees.Fform1.RadioButton35.PerformClick() 'cercles taille des disques table statistique
            LireDonnees.Fform1.RadioButton48.PerformClick() '0 voisinage controle peu
            LireDonnees.Fform1.RadioButton51.PerformClick()    'cadre carrée
            LireDonnees.Fform1.RadioButton65.PerformClick() 'echelle absolue
            LireDonnees.Fform1.RadioButton68.PerformClick() 'aucune gamme de couleur discrete

            'listboxes
            LireDonnees.Fform1.ListBox1.ClearSelected()
            LireDonnees.Fform1.ListBox4.ClearSelected()

            'positions par defaut de checkbox generales
            LireDonnees.Fform1.CheckBox1.Checked = False        'semis de points systematique
            LireDonnees.Fform1.CheckBox2.Checked = True         'legende
            LireDonnees.Fform1.CheckBox3.Checked = True         'dessin voisinage
            LireDonnees.Fform1.CheckBox4.Checked = False        'table stats aleatoire
            LireDonnees.Fform1.CheckBox19.Checked = False       'coins arrondis
            LireDonnees.Fform1.CheckBox21.Checked = False       'valeur du cercle vide fixée à
            LireDonnees.Fform1.CheckBox22.Checked = False       'valeur du cercle max fixée à
            LireDonnees.Fform1.CheckBox25.Checked = False       'nuages train de vagues

            'textbox
            LireDonnees.Fform1.TextBox1.Text = "0"              'nuages proportionex
            LireDonnees.Fform1.TextBox2.Text = "100"            'nuages proportion y
            LireDonnees.Fform1.TextBox12.Text = ""              'valeur du cercle vide
            LireDonnees.Fform1.TextBox13.Text = ""              'valeur du cercle max

            'resets
            LireDonnees.Fform1.NumericUpDown1.Value = 6         'legende discrete : nbclasses
            LireDonnees.Fform1.NumericUpDown3.Value = 30        'transparence du fond de cartes
            LireDonnees.Fform1.NumericUpDown4.Value = 2         'discretisation manuelle : nclasses
            LireDonnees.Fform1.NumericUpDown17.Value = 8        'variables categorielles : nombre de modalités

            'gammes de couleur
            GammeCouleur = 1
            OldGammeCouleur = 0
            ChangeCouleur = 0
            GammeCouleurHabillage = Color.Black

            'initialisations variables "core" du soft
            TypeCarteEnCours = ""
            TypeDiscret = 1
            ' NomDiscret "[Q6]" goes with Nclas = 6 and NumericUpDown1 = 6, so the label, class
            ' count and legend control agree.
            NomDiscret = "[Q6]"
            Nclas = 6
            BorneChange = -1
            OrdreVoisinageEnCours = 0


            Dim CC_Controles As Object
            Dim CC_Controle As Object
            Dim cpt As Long

            'panel 4: voisinage : decocher toutes les cases
            CC_Controles = LireDonnees.Fform1.Panel4.Controls
            For Each CC_Controle In CC_Controles
                CC_Controle.checked = False
            Next
            'panel 5 : contours / legende
            'decocher toutes les cases
            CC_Controles = LireDonnees.Fform1.Panel5.Controls
            For Each CC_Controle In CC_Controles
                CC_Controle.checked = False
            Next

            'panel 8 : valeur des disques 
            CC_Controles = LireDonnees.Fform1.Panel8.Controls
            ' After everything is unchecked, only the control at the given position in the
            ' Controls collection is checked. That is the first one here, the 17th in Panel9 and
            ' the 2nd in Panel16. Reordering controls on these panels changes which option becomes
            ' the default.
            cpt = 0
            For Each CC_Controle In CC_Controles
                cpt = cpt + 1
                CC_Controle.checked = False
                If cpt = 1 Then
                    CC_Controle.checked = True
                End If
            Next

            'panel 9 : cercles / semis de points
            CC_Controles = LireDonnees.Fform1.Panel9.Controls
            cpt = 0
            For Each CC_Controle In CC_Controles
                cpt = cpt + 1
                CC_Controle.checked = False
                If cpt = 17 Then
                    CC_Controle.checked = True
                End If
            Next
            ' Called after Panel9 is set so the circle dialog reflects the restored default
            ' option.
            DialogueCercle()


            '-----------------------------
            'panel 15 : cartogramme
            'decocher toutes les cases
            CC_Controles = LireDonnees.Fform1.Panel15.Controls
            cpt = 0
            For Each CC_Controle In CC_Controles
                cpt = cpt + 1
                CC_Controle.checked = False
                If cpt = 1 Then
                    CC_Controle.checked = True
                End If
            Next

            'panel 16 : cadre
            'decocher toutes les cases
            CC_Controles = LireDonnees.Fform1.Panel16.Controls
            cpt = 0
            For Each CC_Controle In CC_Controles
                cpt = cpt + 1
                CC_Controle.checked = False
                If cpt = 2 Then
                    CC_Controle.checked = True
                End If
            Next

            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Loads discrete colours from sheet NomFeuilleCouleursModal of FichierCouleursDiscretes
    ''' through the ACE OLE DB provider. Column 1 holds the colour identifier, and columns named
    ''' red/green/blue (French, English or one-letter) give the components. Any error in the outer
    ''' Try clears the colour file settings and selects RadioButton68, which MacroReset labels as no
    ''' discrete colour range.
    ''' </summary>
    Public Sub OuvrirFichierCouleursDiscretesMacro()
        Dim Tablo(0) As String
        Try
            ReDim Tablo(0)
            Dim OleDbConnexion As System.Data.OleDb.OleDbConnection

            Dim ConnString As String
            ' HDR=Yes makes the first sheet row the column names, which the R/G/B matching depends
            ' on. IMEX=1 reads mixed-type columns as text.
            ConnString = "Provider=Microsoft.ACE.OLEDB.12.0;data source=" & FichierCouleursDiscretes & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1"""
            Dim ConnTable As Object
            Dim ConnColumn As DataColumn
            Dim ConnRow As DataRow
            Dim MyDataset As New DataSet

            OleDbConnexion = New OleDb.OleDbConnection(ConnString)


            Try
                OleDbConnexion.Open()

            Catch ex As Exception
                'traiterrreur erreur
                ErreurOuvertureFichierFinRennodex(ex.Message, FichierCouleursDiscretes)

            End Try

            'un nom de feuille Excel ne peut pas contenir de crochet
            Try
                ' The sheet is addressed as [name$]. Any ']' is removed because it would close the
                ' bracketed name early.
                With New System.Data.OleDb.OleDbDataAdapter("Select * from [" & Replace(NomFeuilleCouleursModal, "]", "") & "$]", OleDbConnexion)
                    .Fill(MyDataset)
                End With
            Finally
                OleDbConnexion.Close()
            End Try

            ConnTable = MyDataset.Tables(0)

            Dim i As Integer
            Dim NVar As String

            'lire le tableau dans le fichier de mod
            'et stocker les colonnes du tableau dans le tablo
            i = 0

            ' Tablo is filled from index 1 so its indexes match Ind in the row loop. Slot 0 stays
            ' unused. Names lose '&', get '_' for '#' and are trimmed.
            For Each ConnColumn In ConnTable.Columns
                i = i + 1
                ReDim Preserve Tablo(i)
                NVar = ConnColumn.ColumnName
                NVar = Replace(NVar, "&", "")
                NVar = Replace(NVar, "#", "_")
                NVar = Trim(NVar)
                Tablo(i) = NVar
            Next

            ' Sized to the column count, so Ligne(1) through Ligne(i) line up with Tablo.
            Dim Ligne(i) As String

            'recuperer les donnees : 
            Dim Compteur As Long
            Dim Ind As Long

            Compteur = 0
            nbNouvellesCouleursDiscretes = 0
            For Each ConnRow In ConnTable.Rows
                Dim r, v, b As Integer
                Dim cptrgb As Integer
                r = 0
                v = 0
                b = 0
                cptrgb = 0

                ' Compteur advances for every row, including rows skipped for an empty identifier.
                ' Entries in TabloCouleursDiscretes therefore keep the sheet's row positions.
                Compteur = Compteur + 1
                Ind = 0
                For Each ConnColumn In ConnTable.Columns
                    Ind = Ind + 1

                    Try
                        ' A cell that cannot become a String, such as a DBNull, is read as an
                        ' empty string.
                        Ligne(Ind) = ConnRow(ConnColumn)
                    Catch ex As Exception
                        Ligne(Ind) = ""
                    End Try
                    If Ind = 1 Then 'la premiere colonne = idencoul
                        ' An empty identifier abandons the rest of that row, so no colour is
                        ' stored for it.
                        If Ligne(Ind) = "" Then 'arret de la boucle
                            Exit For
                        Else
                            TabloCouleursDiscretes(Compteur).IdenCouleurDiscrete = Ligne(Ind)
                        End If
                    Else
                        'si c'est une coul rouge
                        Select Case UCase(Tablo(Ind))
                            Case "ROUGE", "RED", "R"
                                cptrgb = cptrgb + 1
                                r = Ligne(Ind)
                            Case "VERT", "GREEN", "G", "V"
                                v = Ligne(Ind)
                                cptrgb = cptrgb + 1
                            Case "BLEU", "BLUE", "B"
                                b = Ligne(Ind)
                                cptrgb = cptrgb + 1
                        End Select
                    End If
                    ' The colour is stored once three component columns have been read. Columns
                    ' after that are ignored. For example, a row "A, 255, 0, 0" under headers
                    ' "Code, R, V, B" gives pure red for "A". A component outside 0-255 makes
                    ' Color.FromArgb throw into the outer Catch.
                    If cptrgb = 3 Then 'on a lu un triplet rgb
                        TabloCouleursDiscretes(Compteur).RGBCouleurDiscrete = Color.FromArgb(r, v, b)
                        YaNouvelleGammeCouleursDiscretes = True
                        nbNouvellesCouleursDiscretes = nbNouvellesCouleursDiscretes + 1
                        Exit For
                    End If
                Next
            Next

            MyDataset.Dispose()
        Catch ex As Exception
            ' Failure returns the form to no discrete colour range and clears the file, sheet and
            ' flags, so no partial palette is treated as loaded.
            LireDonnees.Fform1.RadioButton68.PerformClick()
            FichierCouleursDiscretes = ""
            NomFeuilleCouleursModal = ""
            SelectionFeuilleCouleursDiscretes = False
            YaNouvelleGammeCouleursDiscretes = False

        End Try

    End Sub

#End Region

End Module
