' Holds module-wide state for the grid shown on FormMGO and a set of helpers that act on it. The
' helpers select a numbered radio button, delete log files and the subfolders of a chosen save
' folder, show and hide a waiting panel, search row identifiers and names for a substring, and
' reset every shared variable. AfficherPatienterMGO is meant to come before a long task and
' MasquerPatienterMGO after it, since only the latter restores the hidden panels.
' RechercherDansIdenNomMGO reads IdenMGO and NnomsMGO for rows 1 to NumLignesMGO, so those arrays
' must be filled first. ReInitialiserVariablesMGO clears everything, including the chosen save
' folder, so the next folder cleanup asks for it again.
Imports System.IO
Imports System.Drawing.Imaging
Partial Module MULTIV_MGO

    '
    ' Ce module est la suite de Multivariable, qui est arrivé à la taille limite de 64 k VB6 
    '
    Public IndexLigneDebutSelect&, IndexLigneFinSelect&, IndexLigneTransfertSelect&, IndexColonneDebutSelect&, IndexColonneFinSelect&, IndexColonneTransfertSelect&

    ''' <summary>
    ''' Long counters plus a string; ReInitialiserVariablesMGO sets the counters to zero and
    ''' TypePermutation to an empty string.
    ''' </summary>
    Public nAnnulations&, nAnnulationsMax&, kUndos&, NumUndo&, TypePermutation$
    'Journal
    Public FichierJournalMGO As String, TexteJournal As String, FileStreamSortieMGO As StreamWriter, YaJournalEnCours As Boolean,
        DossierEnregistrerMGO As String

    'Trouver
    Public PosTrouverChaine() As String, nTrouverChaine&
    'CreerGraphiqueMGO

    Private Sub CliquerSurBoutonRadioMGO(ByVal Parm3 As String)
        Dim NumBoutonRadio As Long

        ' Val reads the leading numeric part and CLng rounds it, so "12abc" gives 12, "3.7" gives
        ' 4, and non-numeric text gives 0.
        NumBoutonRadio = CLng(Val(Parm3))
        ' Zero or negative numbers, including unreadable text, return before any button or
        ' DoEvents call.
        If NumBoutonRadio <= 0 Then
            Exit Sub
        End If
        Select Case NumBoutonRadio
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
        ' Lets the form process pending messages, so the new check state is painted before the
        ' caller continues.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs in three steps: delete the .log files in CheminMesDocumentsRennodex, make sure a save
    ''' folder is known (asking for it if needed), then delete every subfolder of that folder
    ''' together with its contents. Files sitting directly in the save folder are kept.
    ''' </summary>
    Public Sub SupprimerTousJournauxMGO()

        Dim FichierListe() As String, Fichier As String, NomDossier As String, Extension As String
        NomDossier = CheminMesDocumentsRennodex

        ' This listing sits outside the Try, so an error reading the documents folder reaches the
        ' caller before anything is deleted.
        FichierListe = Directory.GetFiles(NomDossier)
        Try
            For Each Fichier In FichierListe
                Extension = Path.GetExtension(Fichier)
                ' GetExtension returns the extension with its dot, and the comparison is
                ' case-sensitive, so a file ending in ".LOG" is kept.
                If Extension = ".log" Then
                    ' A file that cannot be deleted is skipped and the loop goes on with the
                    ' remaining files.
                    Try
                        File.Delete(Fichier)
                    Catch

                    End Try
                End If
            Next

        Catch

        End Try
        ' The dialog appears only while no folder is stored; once one is chosen it is reused on
        ' every later call until ReInitialiserVariablesMGO empties it.
        If DossierEnregistrerMGO = "" Then
            Dim FolderBrowserDialog1 As FolderBrowserDialog = New FolderBrowserDialog()
            ' Descriptive text.

            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
            FolderBrowserDialog1.Description = RechercheResource("R955")  'Folder Browser Dialog " & vbCrLf & "sélectionner le dossier pour enregistrer les cartes produites le cas échéant "
            Dim Result As DialogResult = FolderBrowserDialog1.ShowDialog()
            If Result = DialogResult.OK Then
                DossierEnregistrerMGO = FolderBrowserDialog1.SelectedPath

            Else
                ' On cancel the log files are already gone but no folder is touched, and
                ' DossierEnregistrerMGO stays empty, so the next call asks again.
                MsgBox(RechercheResource("R374"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Rennodex")
                Exit Sub

            End If
        End If
        Try
            ' FichierListe now holds directory paths. Because one Try wraps the whole loop, the
            ' first folder that fails to delete stops the loop and any later folders stay in
            ' place.
            FichierListe = Directory.GetDirectories(DossierEnregistrerMGO)
            For Each Dossier In FichierListe
                Directory.Delete(Dossier, True)
            Next

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the working controls with GroupBox3, which shows the caller's message followed by a
    ''' resource text. It hides the controls but does not disable them.
    ''' </summary>
    Public Sub AfficherPatienterMGO(ByVal msgMGO As String)
        FormMGO.Panel2.Hide()
        FormMGO.GroupBox1.Hide()
        FormMGO.GroupBox2.Hide()
        ' Processing messages here lets the hidden controls disappear before the wait box is
        ' positioned and shown.
        Application.DoEvents()

        ' The box is centred before Show, so it appears in its final position.
        CenterGroupBox3()
        Dim Texte As String
        ' The message comes first, then a line break, then the resource text, so "Export" gives
        ' "Export" on one line and the resource text on the next.
        Texte = msgMGO & vbCrLf & RechercheResource("R982") 'Veuillez patienter...
        FormMGO.Label8.Text = Texte
        FormMGO.GroupBox3.Show()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Undoes AfficherPatienterMGO. It also sets Enabled to True on the three controls, so they
    ''' come back usable whatever disabled them. The sound plays after GroupBox3 is hidden and
    ''' before the controls reappear.
    ''' </summary>
    Public Sub MasquerPatienterMGO()

        FormMGO.Panel2.Enabled = True
        FormMGO.GroupBox1.Enabled = True
        FormMGO.GroupBox2.Enabled = True
        FormMGO.GroupBox3.Hide()
        JouerSonMGO("FinAttenteMGO")


        FormMGO.Panel2.Show()
        FormMGO.GroupBox1.Show()
        FormMGO.GroupBox2.Show()
        ' Pumps messages so the restored controls are painted before the caller goes on.
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Matches case-insensitively, because both sides go through UCase. Identifier and name are
    ''' joined with no separator, so a match can span the join: identifier "AB" with name "CD"
    ''' matches a search for "BC".
    ''' </summary>
    Public Sub RechercherDansIdenNomMGO()
        Dim ChaineCherchee As String, Ligne As String
        Dim ILigne As Long
        ' ReDim without Preserve throws away the previous results and makes room for NumLignesMGO
        ' matches at indices 1 to NumLignesMGO. This happens before the empty-text check.
        ReDim PosTrouverChaine(NumLignesMGO)

        ChaineCherchee = UCase(FormMGO.TextBox1.Text)
        ' An empty search only beeps; the label and nTrouverChaine are left as they were.
        If ChaineCherchee = "" Then
            Beep()
            Exit Sub
        End If
        nTrouverChaine = 0
        For ILigne = 1 To NumLignesMGO
            Ligne = UCase(IdenMGO(ILigne) & NnomsMGO(ILigne))
            ' InStr is 1-based and returns 0 when the text is absent, so any positive value means
            ' a match.
            If InStr(1, Ligne, ChaineCherchee) > 0 Then
                nTrouverChaine = nTrouverChaine + 1
                ' The row's identifier is stored, not its index, so callers have to look up the
                ' row by identifier.
                PosTrouverChaine(nTrouverChaine) = IdenMGO(ILigne)
            End If

        Next
        ' The count picks the label text: a no-match resource for 0, the singular word for 1, and
        ' the plural word for 2 or more, e.g. "3 " followed by the plural text.
        Select Case nTrouverChaine
            Case 0
                FormMGO.Label5.Text = RechercheResource("R986")  'Pas de correspondance
                FormMGO.Label5.Show()
            Case 1
                FormMGO.Label5.Text = nTrouverChaine.ToString & " " & RechercheResource("R987")  'occurrence
                FormMGO.Label5.Show()

            Case Else
                FormMGO.Label5.Text = nTrouverChaine.ToString & " " & RechercheResource("R988")  'occurrences
                FormMGO.Label5.Show()

        End Select

    End Sub

    ''' <summary>
    ''' Shrinks every module array to a single element per dimension (upper bound 0), which drops
    ''' its data. Scalars go back to their defaults and strings to "". Because DossierEnregistrerMGO
    ''' is emptied, the next SupprimerTousJournauxMGO call shows the folder dialog again.
    ''' </summary>
    Public Sub ReInitialiserVariablesMGO()


        ReDim MatInitialeMGO(0, 0), IdenMGO(0), NnomsMGO(0), IdenVariablesMGO(0), MinMGO(0), MaxMGO(0), MaxMoinsMinMGO(0),
        MatPctLignesMGO(0, 0), HauteurCarreMGO(0, 0), HauteurCarreReelMGO(0, 0), PileCarresMGO(0, 0),
        UndoMatInitialeMGO(0, 0, 0), UndoIdenMGO(0, 0), UndoNnomsMGO(0, 0), UndoIdenVariablesMGO(0, 0),
        UndoCouleursClassesMGO(0, 0, 0), ModalitesTrieesMGO(0), RangVariablesColoriageMGO(0), IdenCouleursMGO(0, 0),
        AcpCoordMGO(0, 0), AcpIdenMGO(0), AcpCoordVarMGO(0, 0), IdenCouleurClasse(0, 0),
        PosTrouverChaine(0)

        ' Assigning Nothing to a numeric variable gives 0, and to a Boolean gives False.
        NumLignesMGO = Nothing : NumVarMGO = Nothing : IndexLigneDebutSelect = Nothing : IndexLigneFinSelect = Nothing
        IndexLigneTransfertSelect = Nothing : IndexColonneDebutSelect = Nothing
        nAnnulations = Nothing : nAnnulationsMax = Nothing : kUndos = Nothing
        NumUndo = Nothing : HauteurCelluleMGO = Nothing : LargeurCelluleMGO = Nothing : NumColAcp = Nothing
        NumLignesAcp = Nothing
        NFacteursPossibles = Nothing : nTrouverChaine = Nothing : LargeurFenetreMGO = Nothing
        HauteurFenetreMGO = Nothing : TopFenetreMGO = Nothing
        LeftFenetreMGO = Nothing : LargeurPanel1 = Nothing

        IndexColonneFinSelect = Nothing
        TypePermutation = ""
        IndexColonneTransfertSelect = Nothing : TypeTraitementMGO = "" : FichierJournalMGO = ""
        ' With YaJournalEnCours False and FichierJournalMGO and TexteJournal emptied, no journal
        ' state survives the reset.
        TexteJournal = "" : DossierEnregistrerMGO = "" : YaResizeBeginMGO = Nothing : YaJournalEnCours = Nothing
        ' These lines only drop the references; nothing here calls Close or Dispose on the writer
        ' or the bitmap.
        FileStreamSortieMGO = Nothing : BitmapMGO = Nothing : AffichageMGO = Nothing : MetaFichierMGO = Nothing
        PointClicMGO = Nothing : CouleurClasseMGO = Nothing

    End Sub

End Module
