' Supports a form that draws a data matrix as a bitmap. It selects a radio button by number,
' deletes log files and result subfolders, shows or hides a waiting panel, and searches row
' identifiers and names for a text. It also resets all module-level state and sizes the window
' around the drawn bitmap. Everything goes through FormMGO controls and shared module variables
' such as NumLignesMGO, IdenMGO, NnomsMGO, PosTrouverChaine, BitmapMGO and the saved window
' geometry. AfficherPatienterMGO is meant to come before a long task and MasquerPatienterMGO after
' it. After ReInitialiserVariablesMGO, the search finds nothing and the window is sized from
' scratch until those variables are filled again.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.IO

Partial Module ModuleMGO

    ''' <summary>
    ''' Checks the radio button whose number is given as text. Val reads only the leading number and
    ''' CLng rounds to even, so "12abc" gives 12, "2.5" gives 2 and "3.5" gives 4. A value with no
    ''' matching case, such as 0 from an empty or non-numeric string, leaves every button as it was.
    ''' </summary>
    Private Sub CliquerSurBoutonRadio(Parm3 As String)

        Select Case CLng(Val(Parm3))

            Case 1
                FormMGO.RadioButton1.Checked = True
            Case 2
                FormMGO.RadioButton2.Checked = True
            Case 3
                FormMGO.RadioButton3.Checked = True
            Case 4
                FormMGO.RadioButton4.Checked = True

            Case 5
                FormMGO.RadioButton5.Checked = True
            Case 6
                FormMGO.RadioButton6.Checked = True
            Case 7
                FormMGO.RadioButton7.Checked = True
            Case 8
                FormMGO.RadioButton8.Checked = True

            Case 9
                FormMGO.RadioButton9.Checked = True
            Case 10
                FormMGO.RadioButton10.Checked = True
            Case 11
                FormMGO.RadioButton11.Checked = True
            Case 12
                FormMGO.RadioButton12.Checked = True

            Case 13
                FormMGO.RadioButton13.Checked = True
            Case 14
                FormMGO.RadioButton14.Checked = True
            Case 15
                FormMGO.RadioButton15.Checked = True
            Case 16
                FormMGO.RadioButton16.Checked = True

            Case 17
                FormMGO.RadioButton17.Checked = True
            Case 18
                FormMGO.RadioButton18.Checked = True
            Case 19
                FormMGO.RadioButton19.Checked = True
            Case 20
                FormMGO.RadioButton20.Checked = True

            Case 21
                FormMGO.RadioButton21.Checked = True
            Case 22
                FormMGO.RadioButton22.Checked = True
            Case 23
                FormMGO.RadioButton23.Checked = True
            Case 24
                FormMGO.RadioButton24.Checked = True

            Case 25
                FormMGO.RadioButton25.Checked = True
            Case 26
                FormMGO.RadioButton26.Checked = True
            Case 27
                FormMGO.RadioButton27.Checked = True
            Case 28
                FormMGO.RadioButton28.Checked = True

            Case 29
                FormMGO.RadioButton29.Checked = True
            Case 30
                FormMGO.RadioButton30.Checked = True
            Case 31
                FormMGO.RadioButton31.Checked = True
            Case 32
                FormMGO.RadioButton32.Checked = True

            Case 33
                FormMGO.RadioButton33.Checked = True
            Case 34
                FormMGO.RadioButton34.Checked = True
            Case 36
                FormMGO.RadioButton36.Checked = True

            Case 37
                FormMGO.RadioButton37.Checked = True
            Case 38
                FormMGO.RadioButton38.Checked = True
            Case 39
                FormMGO.RadioButton39.Checked = True
            Case 40
                FormMGO.RadioButton40.Checked = True

            Case 41
                FormMGO.RadioButton41.Checked = True
            Case 42
                FormMGO.RadioButton42.Checked = True
            Case 43
                FormMGO.RadioButton43.Checked = True
            Case 44
                FormMGO.RadioButton44.Checked = True

            Case 45
                FormMGO.RadioButton45.Checked = True
            Case 46
                FormMGO.RadioButton46.Checked = True
            Case 47
                FormMGO.RadioButton47.Checked = True
            Case 48
                FormMGO.RadioButton48.Checked = True

            Case 49
                FormMGO.RadioButton49.Checked = True
            Case 50
                FormMGO.RadioButton50.Checked = True
            Case 51
                FormMGO.RadioButton51.Checked = True
            Case 52
                FormMGO.RadioButton52.Checked = True

            Case 53
                FormMGO.RadioButton53.Checked = True
            Case 54
                FormMGO.RadioButton54.Checked = True
            Case 55
                FormMGO.RadioButton55.Checked = True
            Case 56
                FormMGO.RadioButton56.Checked = True

            Case 57
                FormMGO.RadioButton57.Checked = True
            Case 58
                FormMGO.RadioButton58.Checked = True
            Case 59
                FormMGO.RadioButton59.Checked = True
            Case 60
                FormMGO.RadioButton60.Checked = True

            Case 61
                FormMGO.RadioButton61.Checked = True
            Case 62
                FormMGO.RadioButton62.Checked = True
            Case 63
                FormMGO.RadioButton63.Checked = True
            Case 64
                FormMGO.RadioButton64.Checked = True

            Case 65
                FormMGO.RadioButton65.Checked = True
            Case 66
                FormMGO.RadioButton66.Checked = True
            Case 67
                FormMGO.RadioButton67.Checked = True
            Case 68
                FormMGO.RadioButton68.Checked = True

            Case 69
                FormMGO.RadioButton69.Checked = True
            Case 70
                FormMGO.RadioButton70.Checked = True
            Case 71
                FormMGO.RadioButton71.Checked = True
            Case 72
                FormMGO.RadioButton72.Checked = True

            Case 73
                FormMGO.RadioButton73.Checked = True
            Case 74
                FormMGO.RadioButton74.Checked = True
            Case 75
                FormMGO.RadioButton75.Checked = True
            Case 76
                FormMGO.RadioButton76.Checked = True

            Case 77
                FormMGO.RadioButton77.Checked = True
            Case 78
                FormMGO.RadioButton78.Checked = True
            Case 79
                FormMGO.RadioButton79.Checked = True
            Case 80
                FormMGO.RadioButton80.Checked = True

            Case 81
                FormMGO.RadioButton81.Checked = True
            Case 82
                FormMGO.RadioButton82.Checked = True
            Case 83
                FormMGO.RadioButton83.Checked = True
            Case 84
                FormMGO.RadioButton84.Checked = True

            Case 85
                FormMGO.RadioButton85.Checked = True
            Case 86
                FormMGO.RadioButton86.Checked = True
            Case 87
                FormMGO.RadioButton87.Checked = True
            Case 88
                FormMGO.RadioButton88.Checked = True

            Case 89
                FormMGO.RadioButton89.Checked = True
            Case 90
                FormMGO.RadioButton90.Checked = True
            Case 91
                FormMGO.RadioButton91.Checked = True
            Case 92
                FormMGO.RadioButton92.Checked = True

            Case 93
                FormMGO.RadioButton93.Checked = True
            Case 94
                FormMGO.RadioButton94.Checked = True
            Case 95
                FormMGO.RadioButton95.Checked = True
            Case 96
                FormMGO.RadioButton96.Checked = True

            Case 97
                FormMGO.RadioButton97.Checked = True
            Case 98
                FormMGO.RadioButton98.Checked = True
            Case 99
                FormMGO.RadioButton99.Checked = True
            Case 100
                FormMGO.RadioButton100.Checked = True

            Case 101
                FormMGO.RadioButton101.Checked = True
            Case 102
                FormMGO.RadioButton102.Checked = True
            Case 103
                FormMGO.RadioButton103.Checked = True
            Case 104
                FormMGO.RadioButton104.Checked = True

            Case 105
                FormMGO.RadioButton105.Checked = True
            Case 106
                FormMGO.RadioButton106.Checked = True
            Case 107
                FormMGO.RadioButton107.Checked = True
            Case 108
                FormMGO.RadioButton108.Checked = True

            Case 109
                FormMGO.RadioButton109.Checked = True
            Case 110
                FormMGO.RadioButton110.Checked = True
            Case 111
                FormMGO.RadioButton111.Checked = True
            Case 112
                FormMGO.RadioButton112.Checked = True

            Case 113
                FormMGO.RadioButton113.Checked = True
            Case 114
                FormMGO.RadioButton114.Checked = True
            Case 115
                FormMGO.RadioButton115.Checked = True
            Case 116
                FormMGO.RadioButton116.Checked = True

            Case 117
                FormMGO.RadioButton117.Checked = True
            Case 118
                FormMGO.RadioButton118.Checked = True
            Case 119
                FormMGO.RadioButton119.Checked = True
            Case 120
                FormMGO.RadioButton120.Checked = True

            Case 121
                FormMGO.RadioButton121.Checked = True
            Case 122
                FormMGO.RadioButton122.Checked = True
            Case 123
                FormMGO.RadioButton123.Checked = True
            Case 124
                FormMGO.RadioButton124.Checked = True

            Case 125
                FormMGO.RadioButton125.Checked = True
            Case 126
                FormMGO.RadioButton126.Checked = True
            Case 127
                FormMGO.RadioButton127.Checked = True
            Case 128
                FormMGO.RadioButton128.Checked = True

            Case 129
                FormMGO.RadioButton129.Checked = True
            Case 130
                FormMGO.RadioButton130.Checked = True
            Case 131
                FormMGO.RadioButton131.Checked = True
            Case 132
                FormMGO.RadioButton132.Checked = True

            Case 133
                FormMGO.RadioButton133.Checked = True
            Case 134
                FormMGO.RadioButton134.Checked = True
            Case 135
                FormMGO.RadioButton135.Checked = True
            Case 136
                FormMGO.RadioButton136.Checked = True

            Case 137
                FormMGO.RadioButton137.Checked = True
            Case 138
                FormMGO.RadioButton138.Checked = True
            Case 139
                FormMGO.RadioButton139.Checked = True
            Case 140
                FormMGO.RadioButton140.Checked = True

            Case 141
                FormMGO.RadioButton141.Checked = True

        End Select
        ' Processes pending window messages so the new check state is painted before the caller
        ' goes on.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Deletes the log files in CheminMesDocumentsRennodex, then every subfolder of the results
    ''' folder, asking the user for that folder first if none is set. The folder chosen in the
    ''' dialog stays in DossierEnregistrerMGO, so later calls do not ask again until
    ''' ReInitialiserVariablesMGO clears it.
    ''' </summary>
    Public Sub SupprimerTousJournaux()

        Dim FichierJournal As String
        Dim extension As String

        ' GetFiles is called outside the Try and lists only the top level, so the folder must
        ' exist and files in its subfolders are never examined.
        Dim ListeFichiers() As String = Directory.GetFiles(CheminMesDocumentsRennodex)

        ' One Try covers the whole loop, so the first file that cannot be deleted silently ends
        ' the loop and leaves the remaining logs in place.
        Try
            For Each FichierJournal In ListeFichiers
                extension = Path.GetExtension(FichierJournal)
                ' The comparison is case-sensitive: "a.log" is deleted but "a.LOG" is not.
                If extension = ".log" Then
                    File.Delete(FichierJournal)
                End If
            Next
        Catch
        End Try

        If DossierEnregistrerMGO = "" Then
            Dim FBD As New FolderBrowserDialog
            FBD.ShowNewFolderButton = True
            FBD.RootFolder = System.Environment.SpecialFolder.Desktop
            FBD.Description = RechercheResource("R955") ' Dossier pour enregistrer les fichiers de résutats ?
            If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                DossierEnregistrerMGO = FBD.SelectedPath
            Else
                ' On cancel the message is shown and the sub returns, so the log files are gone
                ' but no subfolder is touched.
                MsgBox(RechercheResource("R374"), vbExclamation) ' Opération annulée.
                Exit Sub
            End If
        End If
        ' Only subfolders are removed, each recursively with all its contents. Files lying
        ' directly in the results folder are kept. As above, one failure stops the remaining
        ' deletions without any message.
        Try

            Dim DossierIteration
            Dim ListeDossiers As String() = Directory.GetDirectories(DossierEnregistrerMGO)

            For Each DossierIteration In ListeDossiers
                Directory.Delete(DossierIteration, True)
            Next

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Replaces the working controls with GroupBox3, which shows the given message followed by a
    ''' blank line and the resource text R982. Pair it with MasquerPatienterMGO, which brings the
    ''' controls back.
    ''' </summary>
    Public Sub AfficherPatienterMGO(ByVal msgMGO As String)


        FormMGO.Panel2.Hide()
        FormMGO.GroupBox1.Hide()
        FormMGO.GroupBox2.Hide()

        ' Lets the hidden controls disappear from the screen before CenterGroupBox3 runs.
        Application.DoEvents()

        CenterGroupBox3()

        Dim strMsg = msgMGO & vbCrLf & vbCrLf & RechercheResource("R982")

        FormMGO.Label44.Text = strMsg
        FormMGO.GroupBox3.Show()

        ' Forces the waiting box to paint now, because a long task that follows on the same thread
        ' would block repainting.
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Undoes AfficherPatienterMGO. It hides GroupBox3, plays the end-of-wait sound and shows the
    ''' working controls again. Enabled is set as well as visibility, so the controls come back
    ''' usable whatever their Enabled state was.
    ''' </summary>
    Public Sub MasquerPatienterMGO()

        FormMGO.Panel2.Enabled = True
        FormMGO.GroupBox1.Enabled = True
        FormMGO.GroupBox2.Enabled = True
        FormMGO.GroupBox3.Hide()

        ' The sound plays after the waiting box is hidden but before the controls reappear.
        JouerSonMGO("FinAttenteMGO")

        FormMGO.Panel2.Show()
        FormMGO.GroupBox1.Show()
        FormMGO.GroupBox2.Show()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Finds every row whose identifier or name contains the text in TextBox1, ignoring case. It
    ''' stores the matching identifiers, not row indexes, in PosTrouverChaine from index 1 up to
    ''' nTrouverChaine, and reports the count in Label5.
    ''' </summary>
    Public Sub RechercherDansIdenNom()

        ' ReDim without Preserve discards the previous results and makes room for one match per
        ' row plus the unused index 0.
        ReDim PosTrouverChaine(NumLignesMGO)
        Dim ChaineRecherchee As String = UCase(FormMGO.TextBox1.Text)

        ' An empty search only beeps. It comes after the ReDim, so the old results are already
        ' cleared, but nTrouverChaine keeps its old value.
        If ChaineRecherchee = "" Then
            Beep()
            Exit Sub
        End If

        nTrouverChaine = 0
        ' Rows are indexed from 1 to NumLignesMGO, so IdenMGO and NnomsMGO must hold at least
        ' NumLignesMGO + 1 elements.
        For i = 1 To NumLignesMGO
            ' Identifier and name are joined with no separator and both sides are uppercased, so
            ' the binary comparison acts as case-insensitive. Example: identifier "AB" and name
            ' "CD" give "ABCD", so the search "bc" matches across the join.
            Dim indetnom = UCase(IdenMGO(i) & NnomsMGO(i))
            If InStr(1, indetnom, ChaineRecherchee, CompareMethod.Binary) > 0 Then
                nTrouverChaine += 1
                PosTrouverChaine(nTrouverChaine) = IdenMGO(i)
            End If
        Next

        ' Chooses the wording by count: R986 alone for no match, and the count followed by R987
        ' for one match or R988 for several.
        Select Case nTrouverChaine

            Case 0
                FormMGO.Label5.Text = RechercheResource("R986")
                FormMGO.Label5.Show()
            Case 1
                FormMGO.Label5.Text = nTrouverChaine.ToString & " " & RechercheResource("R987")
                FormMGO.Label5.Show()
            Case Else
                FormMGO.Label5.Text = nTrouverChaine.ToString & " " & RechercheResource("R988")
                FormMGO.Label5.Show()

        End Select
    End Sub


    ''' <summary>
    ''' Returns the module to its empty state. Arrays become one-element arrays rather than Nothing,
    ''' so their upper bound is 0 in every dimension and code that reads bounds still works.
    ''' Counters, selection indexes and undo counters go to 0, strings to "", flags to False, and
    ''' drawing objects to Nothing.
    ''' </summary>
    Public Sub ReInitialiserVariablesMGO()

        MatInitialeMGO = New Double(0, 0) {}
        IdenMGO = New String(0) {}
        NnomsMGO = New String(0) {}
        IdenVariablesMGO = New String(0) {}
        MinMGO = New Double(0) {}
        MaxMGO = New Double(0) {}
        MaxMoinsMinMGO = New Double(0) {}
        MatPctLignesMGO = New Double(0, 0) {}
        HauteurCarreMGO = New Integer(0, 0) {}
        HauteurCarreReelMGO = New Double(0, 0) {}
        PileCarresMGO = New Rectangle(0, 0) {}
        UndoMatInitialeMGO = New Double(0, 0, 0) {}
        UndoIdenMGO = New String(0, 0) {}
        UndoNnomsMGO = New String(0, 0) {}
        UndoIdenVariablesMGO = New String(0, 0) {}
        UndoCouleursClassesMGO = New String(0, 0, 0) {}
        ModalitesTrieesMGO = New String(0) {}
        RangVariablesColoriageMGO = New Long(0) {}
        IdenCouleursMGO = New String(0, 0) {}
        AcpCoordMGO = New Double(0, 0) {}
        AcpIdenMGO = New String(0) {}
        AcpCoordVarMGO = New Double(0, 0) {}
        IdenCouleurClasse = New String(0, 0) {}
        PosTrouverChaine = New String(0) {}


        NumLignesMGO = 0
        NumVarMGO = 0

        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0

        IndexColonneDebutSelect = 0
        IndexColonneFinSelect = 0
        IndexColonneTransfertSelect = 0

        nAnnulations = 0
        nAnnulationsMax = 0

        kUndos = 0
        NumUndo = 0

        HauteurCelluleMGO = 0
        LargeurCelluleMGO = 0

        NumColAcp = 0
        NumLignesAcp = 0

        NFacteursPossibles = 0
        nTrouverChaine = 0

        ' A zero LargeurFenetreMGO makes DimensionnerFenetreMGO_Petite compute the window size
        ' instead of restoring the saved geometry.
        LargeurFenetreMGO = 0
        HauteurFenetreMGO = 0

        TopFenetreMGO = 0
        LeftFenetreMGO = 0
        LargeurPanel1 = 0

        TypePermutation = ""

        TypeTraitementMGO = ""

        FichierJournalMGO = ""
        TexteJournal = ""
        ' With an empty results folder, SupprimerTousJournaux asks the user for the folder again.
        DossierEnregistrerMGO = ""

        YaResizeBeginMGO = False
        YaJournalEnCours = False

        FileStreamSortieMGO = Nothing

        ' With BitmapMGO set to Nothing, the next DimensionnerFenetreMGO_Petite calls TracerMGO
        ' before sizing.
        BitmapMGO = Nothing
        AffichageMGO = Nothing
        MetaFichierMGO = Nothing

        PointClicMGO = New Point()
        CouleurClasseMGO = New Color()

    End Sub


    ''' <summary>
    ''' Fits Panel1 and the form to the drawn bitmap, leaving room for Panel2 on the side and
    ''' GroupBox1 and Label6 vertically. When a window size has been saved, that saved size and
    ''' position replace the computed ones at the end.
    ''' </summary>
    Public Sub DimensionnerFenetreMGO_Petite()

        ' The lines below read BitmapMGO's width and height, so a bitmap must exist once TracerMGO
        ' returns.
        If BitmapMGO Is Nothing Then
            TracerMGO(HauteurCarreMGO, "Ecran")
        End If

        FormMGO.Panel1.AutoScroll = True

        FormMGO.PictureBox1.Width = BitmapMGO.Width
        FormMGO.PictureBox1.Height = BitmapMGO.Height
        FormMGO.PictureBox2.Width = BitmapMGO.Width

        ' Lets the new sizes take effect so that the scroll bar visibility checked next is
        ' current.
        Application.DoEvents()

        ' Example: a form 1200 wide with Panel2 300 wide leaves 900. A 1000-wide bitmap gives
        ' Panel1 a width of 900, and a 600-wide bitmap gives 637, which is the 37-pixel margin.
        If BitmapMGO.Width > FormMGO.Width - FormMGO.Panel2.Width Then
            FormMGO.Panel1.Width = FormMGO.Width - FormMGO.Panel2.Width
        Else
            FormMGO.Panel1.Width = FormMGO.PictureBox1.Width + 37
            ' When no scroll bar is shown, Panel1 fits the picture exactly and the border becomes
            ' FixedSingle, so the user can no longer resize the window.
            If (Not FormMGO.Panel1.VerticalScroll.Visible) And (Not FormMGO.Panel1.HorizontalScroll.Visible) Then
                FormMGO.Panel1.Width = FormMGO.PictureBox2.Width
                FormMGO.FormBorderStyle = FormBorderStyle.FixedSingle
            End If
        End If

        ' Takes 20 pixels off the width when a vertical scroll bar is shown, unless Panel1 already
        ' matches the picture width.
        If (FormMGO.Panel1.VerticalScroll.Visible = True) And (Not FormMGO.Panel1.Width = FormMGO.PictureBox1.Width) Then
            FormMGO.Panel1.Width = FormMGO.Panel1.Width - 20
        End If


        ' Example: form height 800, GroupBox1 150 and Label6 20 give a limit of 582. A 700-high
        ' bitmap makes Panel1 800 - 170 - 82 = 548, or 528 if a horizontal scroll bar is shown. A
        ' 400-high bitmap gives 400 - 82 + 48 = 366.
        If BitmapMGO.Height > FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height - 48 Then
            FormMGO.Panel1.Height = FormMGO.Height - FormMGO.GroupBox1.Height - FormMGO.Label6.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25
            If FormMGO.Panel1.HorizontalScroll.Visible = True Then
                FormMGO.Panel1.Height = FormMGO.Panel1.Height - 20
            End If
        Else
            FormMGO.Panel1.Height = FormMGO.PictureBox1.Height
            FormMGO.Panel1.Height = FormMGO.Panel1.Height - 57 - 25
            FormMGO.Panel1.Height = FormMGO.Panel1.Height + 48
        End If

        ' The form is GroupBox1, Label6 and Panel1 plus 100, but never less than 660. With 150, 20
        ' and 366, the sum of 636 is raised to 660.
        Dim hauteurForm As Integer = FormMGO.GroupBox1.Height + FormMGO.Label6.Height + FormMGO.Panel1.Height
        hauteurForm = hauteurForm + 100
        If hauteurForm < 660 Then
            hauteurForm = 660
        End If
        FormMGO.Height = hauteurForm

        ' A saved window size overrides everything computed above, including Panel1's size, which
        ' comes back from LargeurPanel1 and HauteurPanel1.
        If LargeurFenetreMGO > 0 Then
            FormMGO.Width = LargeurFenetreMGO
            FormMGO.Height = HauteurFenetreMGO
            FormMGO.Top = TopFenetreMGO
            FormMGO.Left = LeftFenetreMGO
            FormMGO.Panel1.Width = LargeurPanel1
            FormMGO.Panel1.Height = HauteurPanel1
        End If

        Application.DoEvents()

    End Sub

End Module
