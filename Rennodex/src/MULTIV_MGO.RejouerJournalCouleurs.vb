Imports System.Data.OleDb
Imports System.IO
Imports System.Threading

Partial Module MULTIV_MGO


    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" SUBROUTINE REJOUEMACRO                                                   "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '"  SERT A QUOI ?                                                           "
    '"    * Rejouer un fichier journal                                          "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Emplacement dans le source de la subroutine                             "
    '"    * MODULE MULTIV_MGO                                                  "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Version    Date       Commentaires                                      "
    '"  4.1.1      02/04/24   Création                                         "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub RejouerJournal()
        Dim LigneDetail As String, TEXTESTAT As String

        Dim T1 As String = RechercheResource("R551") 'Sélectionner un fichier journal
        Dim T2 As String = RechercheResource("R970") 'Votre fichier ne semble pas un fichier journal
        Dim T3 As String = RechercheResource("R971") 'Aucun fichier sélectionné
        Dim T4 As String = RechercheResource("R972")


        ' This local TexteJournal hides the module field of the same name, so the replay only
        ' builds the progress text and does not append to the module journal.
        Dim SourceMacro As String, TexteJournal As String
        Dim CurrMacro As New OpenFileDialog
        'Sélection du fichier journal à rejouer
SelectFichier:
        CurrMacro.InitialDirectory = CheminMesDocumentsRennodex
        CurrMacro.FileName = ""
        CurrMacro.Filter = T4 + " (*.log)|*.log"
        CurrMacro.Title = T2
        If CurrMacro.ShowDialog() = DialogResult.OK Then
            SourceMacro = CurrMacro.FileName
            ' Set before the checks; every early exit below puts it back to False.
            YaJournalEnCours = True
        Else
            ' si l'utilisateur clique sur Annuler
            MsgBox(T3, MsgBoxStyle.Critical, "Rennodex")
            YaJournalEnCours = False
            Exit Sub
        End If

        TEXTESTAT = ""
        ' The dialog filter can be bypassed by typing a name, so the extension is checked again
        ' and the dialog reopens until a .log file is chosen or the user cancels.
        If UCase(Path.GetExtension(SourceMacro)) <> ".LOG" Then
            TEXTESTAT = RechercheResource("R480") + " : .log" + vbCrLf + vbCrLf + RechercheResource("R481")
            MsgBox(TEXTESTAT, MsgBoxStyle.Exclamation, "Rennodex")
            YaJournalEnCours = False
            GoTo SelectFichier
        End If

        'ouverture du fichier
        Dim st As Object ' Déclaration dans le cas où ça bugue
        Try
            st = New IO.StreamReader(SourceMacro, System.Text.Encoding.UTF8)
        Catch ex As Exception
            TEXTESTAT = vbCrLf + vbCrLf + RechercheResource("R973") 'Le fichier à travailler est désormais un fichier vierge
            MsgBox(ex.Message + TEXTESTAT, MsgBoxStyle.Critical, "Rennodex")
            YaJournalEnCours = False
            Exit Sub
        End Try

        'vérification que 1er mot = journal
        TEXTESTAT = st.readline 'lecture du mot journal
        TEXTESTAT = UCase(TEXTESTAT)
        ' The first line only has to contain JOURNAL somewhere, in any case.
        If InStr(1, TEXTESTAT, "JOURNAL") = 0 Then
            MsgBox(RechercheResource("R974"), , "Rennodex")
            st.close()
            YaJournalEnCours = False
            Exit Sub
        End If

        'Sauvegarde etat sonore
        Dim SonActive As Boolean = FormMGO.CheckBox1.Checked

        ' Sound is forced on only for the opening sound, then turned off so the replayed button
        ' clicks stay silent. SonActive restores the user's setting at the exit label.
        FormMGO.CheckBox1.Checked = True

        JouerSonMGO("Journal_MGO-Ouvrir")

        'Couper l'ensonorisation
        FormMGO.CheckBox1.Checked = False

        'passage à la 2eme ligne
        TEXTESTAT = st.readline

        AfficherPatienterMGO(RechercheResource("R975")) 'Rejeu du fichier journal

        FormMGO.Panel2.Show()


        'lecture de toutes les lignes, de 2 en 2 et réaction
        Dim NumInstruction As Long = 0
        Try
            Do
                TEXTESTAT = UCase(st.readline)
                ' Keywords are matched after UCase, so the "ColorSelect" written by
                ' RadioButtonCouleursMGO matches "COLORSELECT". Value lines read afterwards are
                ' not uppercased and are compared exactly, but for the "oui" / "non" of
                ' PERMLIGPARCOULEURS.
                TexteJournal = TEXTESTAT + " "

                Select Case TEXTESTAT

                    Case "COLORSELECT" '--- COLORSELECT (Sélection + attribution couleur)
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT

                        'Récupération des variables => on calcule les index de ligne
                        Dim Pos1 As Integer = InStr(1, TEXTESTAT, ",")
                        Dim Part1 As String = Mid(TEXTESTAT, 1, Pos1 - 1)

                        Pos1 += 1
                        Dim Pos2 As Integer = InStr(Pos1, TEXTESTAT, ",")
                        ' The length takes the trailing comma too; Val stops at it. For "3,7,2":
                        ' Part1 = "3", Part2 = "7," giving 7, Part3 = "2".
                        Dim Part2 As String = Mid(TEXTESTAT, Pos1, Pos2 - Pos1 + 1)

                        Pos2 += 1
                        Dim Pos3 As Integer = InStr(Pos2, TEXTESTAT, ",")
                        ' With no third comma, Part3 runs to the end of the line.
                        If Pos3 = 0 Then Pos3 = Len(TEXTESTAT)
                        Dim Part3 As String = Mid(TEXTESTAT, Pos2, Pos3 - Pos2 + 1)

                        IndexLigneDebutSelect = Val(Part1)
                        IndexLigneFinSelect = Val(Part2)
                        CliquerSurBoutonRadioMGO(Part3)


                    Case "PERMLIGPARCOULEURS" '--- PERMLIGPARCOULEURS
                        ' Only these steps advance the shown counter; COLORSELECT, LIGSMGO and
                        ' COLSMGO do not.
                        NumInstruction += 1
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT
                        Dim PermuterParCouleurs As String = TEXTESTAT

                        If UCase(PermuterParCouleurs) = "OUI" Then
                            FormMGO.CheckBox3.Checked = True
                        Else
                            FormMGO.CheckBox3.Checked = False
                        End If

                    Case "PREORDONNER" '--- PREORDONNER
                        NumInstruction += 1
                        FormMGO.Button8.PerformClick()

                    Case "ORDONNERCOULEURS" '--- ORDONNERCOULEURS
                        NumInstruction += 1
                        FormMGO.Button21.PerformClick()

                    Case "COLORIER" '--- COLORIER (pour repositionner la listbox1 par rapport à la légende)
                        NumInstruction += 1
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT
                        LigneDetail = TEXTESTAT
                        ' "-1" clears the legend selection. Any other value must be a valid
                        ' integer index of ListBox1, otherwise the exception goes to the Catch
                        ' below.
                        If LigneDetail = "-1" Then 'cliquer sur ne pas colorier est masquer la barre histobarres
                            FormMGO.ListBox1.ClearSelected()
                            FormMGO.Button21.Hide()
                        Else
                            FormMGO.ListBox1.SetSelected(CInt(LigneDetail), True)
                        End If

                    Case "LIGSMGO" '--- LIGSMGO
                        LigneDetail = st.readline
                        TexteJournal += LigneDetail
                        Dim Ids() As String
                        ' Slot 0 stays Nothing and Array.Sort puts nulls first, so after sorting
                        ' the identifiers sit in 1 to NumLignesMGO. With identifiers B and A the
                        ' built string is "A*B*", which must match the journal line character for
                        ' character.
                        ReDim Ids(NumLignesMGO)
                        For i As Long = 1 To NumLignesMGO
                            Ids(i) = IdenMGO(i)
                        Next
                        Array.Sort(Ids)
                        TEXTESTAT = ""
                        For i As Long = 1 To NumLignesMGO
                            TEXTESTAT += Ids(i) + "*"
                        Next

                        If LigneDetail <> TEXTESTAT Then
                            TEXTESTAT = RechercheResource("R976") + vbCrLf & vbCrLf 'Les variables du fichier ont changé
                            TEXTESTAT += RechercheResource("R977")   ' "Arrêt du macro"
                            MsgBox(TEXTESTAT, MsgBoxStyle.Exclamation, "Rennodex")
                            ' The jump skips the closing sound, the redraw and the undo snapshot,
                            ' but still closes the file and restores the sound setting.
                            GoTo SortieJournal
                        End If

                    Case "COLSMGO" '--- COLSMGO
                        LigneDetail = st.readline
                        TexteJournal += LigneDetail
                        Dim ListeColonnes As String = ""
                        ' Checked columns are joined with "*" in CheckedItems order, so the same
                        ' columns in another order also stop the replay.
                        For Each itemChecked In FICHIER_UTILITAIRES.Fform1.CheckedListBox1.CheckedItems
                            ListeColonnes = ListeColonnes + itemChecked + "*"
                        Next

                        If LigneDetail <> ListeColonnes Then
                            TEXTESTAT = RechercheResource("R978") + vbCrLf & vbCrLf 'Les colonnes du fichier ont changé
                            TEXTESTAT += RechercheResource("R977")   ' "Arrêt du macro"
                            MsgBox(TEXTESTAT, MsgBoxStyle.Exclamation, "Rennodex")
                            GoTo SortieJournal
                        End If

                    Case "DATA" '--- DATA (contrôle du fichier source de donnée)
                        NumInstruction += 1
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT
                        LigneDetail = TEXTESTAT

                        ' Exact, case-sensitive comparison with the current data file name.
                        If LigneDetail <> FichierStat Then
                            TEXTESTAT = RechercheResource("R979") + vbCrLf & TEXTESTAT + vbCrLf & vbCrLf 'Le système a été conçu pour ce fichier
                            TEXTESTAT += RechercheResource("R980") + vbCrLf & FichierStat + vbCrLf & vbCrLf 'Vous avez sélectionnez ce fichier
                            TEXTESTAT += RechercheResource("R977")   ' "Arrêt du macro"
                            MsgBox(TEXTESTAT, MsgBoxStyle.Exclamation, "Rennodex")
                            GoTo SortieJournal
                        End If

                    Case "PERMLIG" '--- PERMLIG
                        NumInstruction += 1
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT

                        Dim Pos1 As Integer = InStr(1, TEXTESTAT, ",")
                        Dim Part1 As String = Mid(TEXTESTAT, 1, Pos1 - 1)

                        Pos1 += 1
                        Dim Pos2 As Integer = InStr(Pos1, TEXTESTAT, ",")
                        Dim Part2 As String = Mid(TEXTESTAT, Pos1, Pos2 - Pos1 + 1)

                        Pos2 += 1
                        Dim Pos3 As Integer = InStr(Pos2, TEXTESTAT, ",")
                        If Pos3 = 0 Then Pos3 = Len(TEXTESTAT)
                        Dim Part3 As String = Mid(TEXTESTAT, Pos2, Pos3 - Pos2 + 1)

                        IndexLigneDebutSelect = Val(Part1)
                        IndexLigneFinSelect = Val(Part2)
                        IndexLigneTransfertSelect = Val(Part3)
                        ' The column indices are zeroed so that only the row selection is set when
                        ' PermutationsLignes runs.
                        IndexColonneDebutSelect = 0 : IndexColonneFinSelect = 0 : IndexColonneTransfertSelect = 0

                        PermutationsLignes()

                    Case "PERMCOL" '--- PERMCOL
                        NumInstruction += 1
                        TEXTESTAT = st.readline
                        TexteJournal += TEXTESTAT
                        Dim Pos1 As Integer = InStr(1, TEXTESTAT, ",")
                        Dim Part1 As String = Mid(TEXTESTAT, 1, Pos1 - 1)
                        Pos1 += 1
                        Dim Pos2 As Integer = InStr(Pos1, TEXTESTAT, ",")
                        Dim Part2 As String = Mid(TEXTESTAT, Pos1, Pos2 - Pos1 + 1)
                        Pos2 += 1
                        Dim Pos3 As Integer = InStr(Pos2, TEXTESTAT, ",")
                        If Pos3 = 0 Then Pos3 = Len(TEXTESTAT)
                        Dim Part3 As String = Mid(TEXTESTAT, Pos2, Pos3 - Pos2 + 1)

                        ' The row indices are zeroed so that only the column selection is set when
                        ' PermutationsColonnes runs.
                        IndexLigneDebutSelect = 0 : IndexLigneFinSelect = 0 : IndexLigneTransfertSelect = 0
                        IndexColonneDebutSelect = Val(Part1)
                        IndexColonneFinSelect = Val(Part2)
                        IndexColonneTransfertSelect = Val(Part3)

                        PermutationsColonnes()

                End Select


                ' Blank lines, such as the empty line written after each ColorSelect entry, get no
                ' progress display and no pause.
                If TEXTESTAT <> "" Then
                    FormMGO.Label6.ForeColor = Color.Yellow
                    ' The step text is cut to 70 characters.
                    FormMGO.Label6.Text = RechercheResource("R981") & NumInstruction.ToString & " [" + Mid(TexteJournal, 1, 70) + "]"
                    ' DoEvents lets the label repaint; each non-blank line then pauses 250 ms on
                    ' the UI thread.
                    Application.DoEvents()
                    Thread.Sleep(250)
                End If
            Loop Until InStr(1, TEXTESTAT, "FIN DU JOURNAL") > 0 OrElse st.EndOfStream


            'Jouer le son de fermeture du journal
            FormMGO.CheckBox1.Checked = True
            JouerSonMGO("Journal_MGO-Fermer")
            FormMGO.CheckBox1.Checked = False


            FormMGO.Label6.ForeColor = Color.White
            FormMGO.Label6.Text = ""

            ' After all the steps there is one redraw and one undo snapshot.
            TracerMGO(HauteurCarreMGO, "Ecran")

            UndoEnregistrerMGO()

            Thread.Sleep(250)

SortieJournal:

            YaJournalEnCours = False

            st.close()
            st.dispose()

            MasquerPatienterMGO() 'Rejeu du fichier journal

            FormMGO.CheckBox1.Checked = SonActive

        Catch ex As Exception
            ' Parsing errors such as CInt on text, or an out-of-range list index, end up here; the
            ' replay is ended as at the exit label, so the window and its undo steps come back.
            YaJournalEnCours = False
            st.close()
            MasquerPatienterMGO()
            FormMGO.CheckBox1.Checked = SonActive
            TEXTESTAT = RechercheResource("R822") + vbCrLf & vbCrLf 'Echec du traitement
            TEXTESTAT += "Message envoyé par le système :" & vbCrLf & ex.Message
            MsgBox(TEXTESTAT, MsgBoxStyle.Exclamation, "Rennodex")
        End Try

    End Sub

    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" SUBROUTINE CENTERGROUPBOX3                                                "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '"  SERT A QUOI ?                                                           "
    '"    * Centrer le groupebox3                                               "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Emplacement dans le source de la subroutine                             "
    '"    * MODULE MULTIV_MGO                                                  "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Version    Date       Commentaires                                      "
    '"  4.1.1      02/04/24   Crée                                             "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CenterGroupBox3()
        FormMGO.GroupBox3.Width = FormMGO.Panel1.Width
        ' The box sits 20% down the free height. For example, Panel1 height 500 and box height 100
        ' give Panel1.Top + 80.
        FormMGO.GroupBox3.Top = ((FormMGO.Panel1.Height - FormMGO.GroupBox3.Height) * (20 / 100)) + FormMGO.Panel1.Top
        FormMGO.GroupBox3.Left = FormMGO.Panel1.Left
        ' Keeps the label 8 pixels narrower than the group box.
        FormMGO.Label8.Width = FormMGO.GroupBox3.Width - 8
    End Sub

    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" FONCTION JOINTURECOULEURCLASSEMGO                                        "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '"  SERT A QUOI ?                                                           "
    '"    * Retrouver la couleur liée à une variable                            "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function JointureCouleurClasseMGO(ByVal Iden As String) As String
        Dim Couleur As String = ""
        ' Only the first NumLignesMGO rows are scanned and the first match wins. It returns ""
        ' when the identifier is absent.
        For I As Long = 1 To NumLignesMGO
            If IdenCouleurClasse(I, 1) = Iden Then
                Couleur = IdenCouleurClasse(I, 2)
                Exit For
            End If
        Next
        JointureCouleurClasseMGO = Couleur
    End Function

    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" SUBROUTINE RADIOBUTTONCOULEURSMGO                                        "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '"  SERT A QUOI ?                                                           "
    '"    * Attribuer une couleur aux lignes sélectionnées et l'inscrire       "
    '"      dans le journal                                                     "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub RadioButtonCouleursMGO(ByVal Couleur As String, ByVal NumRbtnMGO As Long)
        ' An end of 0 means a single-row selection.
        If IndexLigneFinSelect = 0 Then IndexLigneFinSelect = IndexLigneDebutSelect

        Dim Iden As String, TexteAjout As String
        ' The range is inclusive; if the start is greater than the end, nothing is coloured.
        For Ligne As Long = IndexLigneDebutSelect To IndexLigneFinSelect
            Iden = IdenMGO(Ligne)
            For I As Long = 1 To NumLignesMGO
                ' Only the first entry with this identifier is updated; identifiers without an
                ' entry are left unchanged.
                If Iden = IdenCouleurClasse(I, 1) Then
                    IdenCouleurClasse(I, 2) = Couleur
                    IdenCouleurClasse(I, 3) = NumRbtnMGO.ToString
                    Exit For
                End If
            Next
        Next

        'Enregistrement dans le journal
        TexteAjout = "ColorSelect" & vbCrLf
        TexteJournal += TexteAjout
        ' Written in the same start,end,button format that the COLORSELECT replay parses, followed
        ' by a blank line.
        TexteAjout = IndexLigneDebutSelect.ToString & "," & IndexLigneFinSelect.ToString & "," & NumRbtnMGO.ToString & vbCrLf & vbCrLf
        TexteJournal += TexteAjout

        ' Reset so that the next selection starts from scratch.
        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0

        TracerMGO(HauteurCarreMGO, "Ecran")

        UndoEnregistrerMGO()

        Thread.Sleep(250)

        'Décocher les boutons radio
        For Each Ctrl As Control In FormMGO.Panel5.Controls
            If TypeOf Ctrl Is RadioButton Then
                CType(Ctrl, RadioButton).Checked = False
            End If
        Next

        FormMGO.Button11.Hide()
        FormMGO.Panel5.Hide()
        FormMGO.Button2.PerformClick()
        Application.DoEvents()
    End Sub

    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" SUBROUTINE JOINTUREIDENCOULEURSIDENCOULEURSCLASSESMGO                    "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '"  SERT A QUOI ?                                                           "
    '"    * Créer la liaison entre les variables et les couleurs de remplissages"
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Emplacement dans le source de la subroutine                             "
    '"    * MODULE MULTIV_MGO                                                  "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '" Version    Date       Commentaires                                      "
    '"  4.1.1      02/04/24   Creation                                         "
    '"''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ' CONSERVER LES COULEURS LIEES A UNE VARIABLE QUAND DES LIGNES SONT RAJOUTEES 
    ' OU REMPLACEES (QUAND IL Y A REMPLACEMENT, C'EST COMME SI ON RAJOUTAIT UNE 
    ' LIGNE. C'EST POUR CELA QUE L'ON TESTE TYPETRAITEMENT="")
    Public Sub JointureIdenCouleursIdenCouleursClassesMGO()
        ' Both arrays must hold rows 1 to NumLignesMGO with columns 1 to 3.
        For Ligne As Long = 1 To NumLignesMGO
            ' Je mets dans ce nouveau tableau bidimensionnel ce qu'il y avait
            ' dans IDENCOULEURSMGO, idem pour couleur et classe
            IdenCouleurClasse(Ligne, 1) = IdenCouleursMGO(Ligne, 1)
            IdenCouleurClasse(Ligne, 2) = IdenCouleursMGO(Ligne, 2)
            IdenCouleurClasse(Ligne, 3) = IdenCouleursMGO(Ligne, 3)
            ' Je mets en place une couleur "passe partout" pour les lignes
            ' ajoutées ou modifiées à partir d'IDENCOULEURSMGO
            If TypeTraitementMGO = "" Then
                IdenCouleurClasse(Ligne, 1) = IdenCouleursMGO(Ligne, 1)
                IdenCouleurClasse(Ligne, 2) = "Black"
                IdenCouleurClasse(Ligne, 3) = "0"
            End If
        Next
        UndoEnregistrerMGO()
    End Sub

End Module
