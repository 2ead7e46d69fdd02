' Routines that macro commands use to drive the main form Fform1: each parses a "#"-separated
' command string, sets checkboxes, numeric boxes and text boxes, then clicks a button so the
' form's own handlers do the work. The file-loading pair shares the module-level FichierFond and
' FichierStat. NomsFichiersFondEtStatsMacro checks them and only then calls
' OuvrirFichiersFondEtStatMacro, which reads the statistics, reads the background layer, joins
' them and refreshes the colour displays. Several fatal cases show a message and stop the whole
' program with End. ResetMacro puts the form controls and display globals back to defaults.
Partial Module MACRO_EXECUTER


#Region "Macro complément"
    ''' <summary>
    ''' Clears and repositions the label before writing the new text. Top is computed from the
    ''' label's current Height, so a taller label is placed higher.
    ''' </summary>
    Private Sub AfficherTraceMacro(ByVal Texte As String)
        Fform1.Label79.Text = ""
        Fform1.Label79.Left = 0
        Fform1.Label79.Top = Fform1.Height - Fform1.Label79.Height - 32
        ' The label sits 32 pixels above the form's bottom edge and is as wide as GroupBox3.Left.
        Fform1.Label79.Width = Fform1.GroupBox3.Left
        Fform1.Label79.Show()
        Fform1.Label79.Text = Texte


    End Sub

    ''' <summary>
    ''' Expects six "#"-separated fields: four 0/1 flags, a size and an index. For example
    ''' "1#0#1#1#9#3" checks boxes 34, 28 and 29, unchecks 27, sets size 10, puts "3" in TextBox15
    ''' and clicks Button3. A flag other than 0 or 1 leaves its checkbox unchanged. A non-numeric
    ''' field, or a missing separator (Mid then gets length -1 and throws), is swallowed by the
    ''' empty Catch, and settings already applied stay in place.
    ''' </summary>
    Private Sub ClicCarteIdentifiantsMacro(ByVal CMD As String)

        Try

            ' The appended "#" gives the last field a terminator, so every field is cut the same
            ' way.
            CMD = CMD & "#"
            Dim CMD1 As String
            Dim PosSeparateur As Long
            'Sélection champ à l'écran
            PosSeparateur = InStr(1, CMD, "#")
            Select Case CLng(Mid(CMD, 1, PosSeparateur - 1))
                Case 0
                    Fform1.CheckBox34.Checked = False
                Case 1
                    Fform1.CheckBox34.Checked = True
            End Select
            CMD1 = Mid(CMD, PosSeparateur + 1)

            'Affichage valeur identifiant à l'écran
            PosSeparateur = InStr(1, CMD1, "#")
            Select Case CLng(Mid(CMD1, 1, PosSeparateur - 1))
                Case 0
                    Fform1.CheckBox27.Checked = False
                Case 1
                    Fform1.CheckBox27.Checked = True
            End Select
            CMD1 = Mid(CMD1, PosSeparateur + 1)

            'Affichage code identifiant à l'écran
            PosSeparateur = InStr(1, CMD1, "#")
            Select Case CLng(Mid(CMD1, 1, PosSeparateur - 1))
                Case 0
                    Fform1.CheckBox28.Checked = False
                Case 1
                    Fform1.CheckBox28.Checked = True
            End Select
            CMD1 = Mid(CMD1, PosSeparateur + 1)

            'Affichage nom identifiant à l'écran
            PosSeparateur = InStr(1, CMD1, "#")
            Select Case CLng(Mid(CMD1, 1, PosSeparateur - 1))
                Case 0
                    Fform1.CheckBox29.Checked = False
                Case 1
                    Fform1.CheckBox29.Checked = True
            End Select
            CMD1 = Mid(CMD1, PosSeparateur + 1)

            'Taille identifiants
            PosSeparateur = InStr(1, CMD1, "#")
            ' Snaps the size to 6, 8, 10 or 12: 7 gives 8, 9 gives 10, anything at or above 11
            ' gives 12, and anything at or below 6, negatives included, gives 6.
            Select Case CLng(Mid(CMD1, 1, PosSeparateur - 1))
                Case Is <= 6
                    Fform1.NumericUpDown17.Value = 6
                Case 7, 8
                    Fform1.NumericUpDown17.Value = 8
                Case 9, 10
                    Fform1.NumericUpDown17.Value = 10
                Case Is >= 11
                    Fform1.NumericUpDown17.Value = 12
            End Select
            CMD1 = Mid(CMD1, PosSeparateur + 1)

            'Champ identifiant
            PosSeparateur = InStr(1, CMD1, "#")
            ' The value is written back through ToString, so "03" reaches the text box as "3".
            Dim Indice As Long = CLng(Mid(CMD1, 1, PosSeparateur - 1))
            Fform1.TextBox15.Text = Indice.ToString
            Fform1.Button3.PerformClick()
            ' Lets the click's queued UI work run before the macro continues.
            Application.DoEvents()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Only an exact "1" before the first "#" checks CheckBox21; anything else unchecks it.
    ''' Everything after that first "#" goes verbatim to TextBox12, even if it holds further "#", so
    ''' "1#250" gives checked and "250". With no "#" at all, Mid gets length -1 and the exception
    ''' reaches the caller, because there is no Try here.
    ''' </summary>
    Private Sub ClicValeurCercleVideMacro(ByVal CMD As String)

        CMD = NettoyerCMDMacro(CMD)

        Dim PosSeparateur As Long
        'Sélection champ à l'écran
        Dim CMD1 As String
        PosSeparateur = InStr(1, CMD, "#")
        CMD1 = Mid(CMD, 1, PosSeparateur - 1)
        If CMD1 = "1" Then
            Fform1.CheckBox21.Checked = True
            CMD1 = Mid(CMD, PosSeparateur + 1)
            Fform1.TextBox12.Text = CMD1
            Fform1.Button43.PerformClick()
        Else
            Fform1.CheckBox21.Checked = False
            CMD1 = Mid(CMD, PosSeparateur + 1)
            Fform1.TextBox12.Text = CMD1
            Fform1.Button43.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Same parsing as the empty-circle routine above, applied to CheckBox22, TextBox13 and
    ''' Button46.
    ''' </summary>
    Private Sub ClicValeurCercleMaxMacro(ByVal CMD As String)

        CMD = NettoyerCMDMacro(CMD)
        Dim PosSeparateur As Long
        'Sélection champ à l'écran
        Dim CMD1 As String
        PosSeparateur = InStr(1, CMD, "#")
        CMD1 = Mid(CMD, 1, PosSeparateur - 1)
        If CMD1 = "1" Then
            Fform1.CheckBox22.Checked = True
            CMD1 = Mid(CMD, PosSeparateur + 1)
            Fform1.TextBox13.Text = CMD1
            Fform1.Button46.PerformClick()
        Else
            Fform1.CheckBox22.Checked = False
            CMD1 = Mid(CMD, PosSeparateur + 1)
            Fform1.TextBox13.Text = CMD1
            Fform1.Button46.PerformClick()
        End If

    End Sub


#End Region

#Region "Lire fichiers et ouvrir cartes et données"

    ''' <summary>
    ''' Ends the program if a background name is given while the loaded background has an .AI
    ''' extension, or if any statistics file is already set. With And, both sides of each test are
    ''' evaluated. Files open only when both names are non-empty.
    ''' </summary>
    Private Sub NomsFichiersFondEtStatsMacro(ByRef CMD_Fond As String, ByRef CMD_Stat As String)

        If CMD_Fond <> "" And UCase(IO.Path.GetExtension(FichierFond)) = ".AI" Then
            MsgBox(RechercheResource("T0568") & vbCrLf & vbCrLf & RechercheResource("T1027"), MsgBoxStyle.Critical, "Rennodex")
            End
        End If
        If FichierStat <> "" Then
            MsgBox(RechercheResource("T0569") & vbCrLf & vbCrLf & RechercheResource("T1027"), MsgBoxStyle.Critical, "Rennodex")
            End
        End If
        If CMD_Fond <> "" And CMD_Stat <> "" Then
            OuvrirFichiersFondEtStatMacro(CMD_Fond, CMD_Stat)
            ' Recording the names makes a later call stop at the check above. Clearing the ByRef
            ' arguments empties the caller's variables.
            FichierFond = CMD_Fond
            FichierStat = CMD_Stat
            CMD_Fond = ""
            CMD_Stat = ""
        End If

    End Sub

    ''' <summary>
    ''' The statistics argument is either a .TXT path or "workbook#sheet".
    ''' </summary>
    Private Sub OuvrirFichiersFondEtStatMacro(ByVal CMD_Fond As String, ByVal CMD_Stat As String)
        Dim PosSeparateur As Long
        Dim Extension As String
        Dim StrMess As String = ""
        'Traitement du fichier statistique

        PosSeparateur = InStr(1, UCase(CMD_Stat), ".TXT")
        ' InStr finds ".TXT" anywhere in the name, so the extension test confirms it is the real
        ' extension. "a.txt.xlsx#F1" goes on to sheet parsing.
        If PosSeparateur > 0 Then
            Extension = UCase(IO.Path.GetExtension(CMD_Stat))
            If Extension = ".TXT" Then
                FichierStat = CMD_Stat
                GoTo suite
            End If
        End If

        ' A non-text name without "#" has no sheet and ends the program.
        PosSeparateur = InStr(1, CMD_Stat, "#")
        If PosSeparateur = 0 Then
            StrMess = StrMess & RechercheResource("T0571") & vbCrLf & vbCrLf & RechercheResource("T0487")
            MsgBox(StrMess, MsgBoxStyle.Critical, "Rennodex")
            End
        End If

        'Nom du fichier et de la feuille
        NomFeuilleExcelSelectionnee = Mid(CMD_Stat, PosSeparateur + 1)
        ' Splits at the first "#": "C:\d\pop.xlsx#Feuil1" gives file "C:\d\pop.xlsx" and sheet
        ' "Feuil1". A sheet name may itself contain "#".
        FichierStat = Mid(CMD_Stat, 1, PosSeparateur - 1)



' Both branches meet here; a statistics file that does not exist ends the program.
suite:
        FichierFondCMD = CMD_Fond
        FichierStatistiqueCMD = FichierStat
        StrMess = ""
        If IO.File.Exists(FichierStat) = False Then
            StrMess = StrMess & RechercheResource("T1028") & vbCrLf & vbCrLf & FichierStat & vbCrLf & vbCrLf & RechercheResource("T1029") & vbCrLf & vbCrLf & RechercheResource("T0487")
            MsgBox(StrMess, MsgBoxStyle.Critical, "Rennodex")
            End
        End If

        Fform1.GroupBox2.Text = RechercheResource("T0485")
        Extension = UCase(IO.Path.GetExtension(FichierStat))
        ' Only .TXT, .XLS and .XLSX have a reader; any other extension ends the program.
        Select Case Extension
            Case ".TXT"
                StatLireFichierTexte(FichierStat)
            Case ".XLS"
                StatLireFichierExcel(FichierStat)
            Case ".XLSX"
                StatLireFichierExcel(FichierStat)
            Case Else
                StrMess = RechercheResource("T0572") & vbCrLf & vbCrLf & Extension & vbCrLf & vbCrLf & RechercheResource("T0487")
                MsgBox(StrMess, MsgBoxStyle.Critical, "Rennodex")
                End
        End Select
        ' Runs once either reader has filled the statistics.
        StatTyperVariable()

        'Traitement de la couche fond
        Fform1.GroupBox2.Text = RechercheResource("T0484")
        ' The background is read from the saved command name. Links are built only when the reader
        ' set YaLienNouveau.
        AI_LireFichier(FichierFondCMD)
        Application.DoEvents()
        If YaLienNouveau = True Then
            AI_Liens()
        End If
        Fform1.GroupBox2.Text = RechercheResource("T0486")
        ' The join runs after both sources are loaded. The open flag is set before the colour,
        ' legend and menu routines that follow.
        Jointure()
        Application.DoEvents()
        YaFondEtStatsOuverts = True
        ListerCouleursModalites()
        InitialiserLegendeCercleAffichageValeurs()
        CerclesAfficherCouleursDisques()
        CerclesAfficherCouleursCirconferences()
        NuagesAfficherCouleursPoints()
        NuagesAfficherCouleursFond()
        HabillageAfficherCouleursFond()
        HabillageAfficherCouleursContours()
        MenuForm1Enabled()
        IdentiteLire()
        Dim Lon As Long
        Dim NomCalquage As String
        ' Tests only layers with MatchData = 1. A name ending in ".P" (any case) sets
        ' NumericUpDown3 to 30 and one ending in ".L" sets it to 10, unless YaAffichageMultiple is
        ' set. InStr returns the first occurrence, so "a.pb.p" is not matched. When several layers
        ' match, the last one wins.
        For i As Long = 1 To NumCalquesAI
            If FondAI(i).MatchData = 1 Then
                NomCalquage = FondAI(i).NomCalqueAI
                Lon = Len(NomCalquage)
                PosSeparateur = InStr(1, UCase(NomCalquage), ".P") 'Cas point
                If PosSeparateur = Lon - 1 Then 'on grossit pt
                    If YaAffichageMultiple = False Then
                        Fform1.NumericUpDown3.Value = 30
                    End If
                End If
                NomCalquage = FondAI(i).NomCalqueAI
                Lon = Len(NomCalquage)
                PosSeparateur = InStr(1, UCase(NomCalquage), ".L") 'Cas lignes simple
                If PosSeparateur = Lon - 1 Then 'on grossit trait
                    If YaAffichageMultiple = False Then
                        Fform1.NumericUpDown3.Value = 10
                    End If
                End If
            End If
        Next

        ' Restores the arrow cursor and repaints once loading is complete.
        Fform1.Cursor = Cursors.Arrow
        Fform1.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Clicks the default buttons first, then sets fields and globals directly. Any exception shows
    ''' T0579 with its message and skips the remaining steps.
    ''' </summary>
    Private Sub ResetMacro()

        Try
            TypeCarteEnCours = ""
            Fform1.Button14.PerformClick()
            Fform1.RadioButton35.PerformClick()
            Fform1.RadioButton48.PerformClick()
            Fform1.RadioButton51.PerformClick()
            Fform1.RadioButton65.PerformClick()
            Fform1.RadioButton68.PerformClick()

            Fform1.ListBox1.ClearSelected()
            Fform1.ListBox4.ClearSelected()
            Fform1.CheckBox1.Checked = False
            Fform1.CheckBox2.Checked = True
            Fform1.CheckBox3.Checked = True
            Fform1.CheckBox4.Checked = False
            Fform1.CheckBox19.Checked = False
            Fform1.CheckBox21.Checked = False
            Fform1.CheckBox22.Checked = False
            Fform1.CheckBox25.Checked = False
            Fform1.TextBox1.Text = "0"
            Fform1.TextBox2.Text = "100"
            Fform1.TextBox12.Text = ""
            Fform1.TextBox13.Text = ""


            Fform1.NumericUpDown1.Value = 6
            Fform1.NumericUpDown3.Value = 30 'Lignes et points par défaut à 3 mm
            Fform1.NumericUpDown4.Value = 2
            Fform1.NumericUpDown17.Value = 8
            GammeCouleur = 1
            OldGammeCouleur = 0
            ChangeCouleur = 0
            GammeCouleurHabillage = Color.Black

            ' Cleared again after the clicks above have run their handlers.
            TypeCarteEnCours = ""
            TypeDiscret = 1
            NomDiscret = "[Q6]"
            Nclas = 6
            BorneChange = -1
            OrdreVoisinageEnCours = 0
            ' Cont is untyped and Checked is called late-bound, so every control in these panels
            ' must expose Checked or the Catch is reached.
            Dim Cont
            Cont = Fform1.Panel4.Controls
            For Each k In Cont 'Nomenclature
                k.checked = False
            Next
            Cont = Fform1.Panel5.Controls
            For Each k As Object In Cont 'Discrétisation
                k.checked = False
            Next
            Cont = Fform1.Panel8.Controls
            Dim i As Long = 0
            ' Checks the first control in the Controls collection's order and clears the rest.
            For Each k In Cont 'Figurés carte
                i += 1
                k.checked = False
                If i = 1 Then k.checked = True
            Next
            Cont = Fform1.Panel9.Controls
            i = 0
            ' Checks the 17th control; with fewer than 17, every control ends up unchecked.
            For Each k In Cont 'Voisinage
                i += 1
                k.checked = False
                If i = 17 Then k.checked = True
            Next

            ' Runs between the panel resets, before the angle panels are set.
            DialogueCercle()

            Cont = Fform1.Panel15.Controls
            i = 0
            For Each k In Cont 'Angle 1
                i += 1
                k.checked = False
                If i = 1 Then k.checked = True
            Next
            Cont = Fform1.Panel16.Controls
            i = 0
            ' Here the second control is the one checked.
            For Each k In Cont 'Angle 2
                i += 1
                k.checked = False
                If i = 2 Then k.checked = True
            Next
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(RechercheResource("T0579") & vbCrLf & vbCrLf & ex.Message & vbCrLf, MsgBoxStyle.Information, "Rennodex")
        End Try

    End Sub


#End Region



End Module
