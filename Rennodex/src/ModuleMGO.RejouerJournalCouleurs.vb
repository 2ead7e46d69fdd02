' Replays a recorded log of colouring and row or column permutation actions on the grid shown in
' FormMGO, and provides helpers that record colour choices and keep the identifier-to-colour table
' in step. RejouerJournal reads the log line by line. Each entry is a keyword line, and most
' keywords are followed by one argument line, which becomes selection indices, form control
' changes or calls to the permutation routines. RadioButtonCouleursMGO appends entries to
' TexteJournal in the same layout the replay parses: "ColorSelect", then "start,end,button". The
' shared table IdenCouleurClasse holds an identifier in column 1, a colour name in column 2 and a
' button number in column 3, for rows 1 to NumLignesMGO.
Imports System.IO
Imports System.Text
Imports System.Math

Partial Module ModuleMGO
    'Déclarations 

    Public Sub RejouerJournal()
        Dim RepDon, Dossier, ListeFich2, CheminFichierJournal, NomFichierJournal As String

        ' Declared as Object, so ReadLine, EndOfStream, close and dispose on the StreamReader are
        ' resolved at run time.
        Dim Fich As Object
        Dim EtatActuel As Boolean
        Dim NumAction As Long
        Dim TexteAction, AncienTexteAction As String
        Dim ArgDeb, ArgFin As Integer
        Dim Arg1 As String
        Dim ArgFin1 As Integer
        Dim Arg2 As String
        Dim ArgFin2 As Integer
        Dim Arg3 As String
        Dim ArgFin3 As Integer
        Dim IndexLigne As Long
        Dim IndexColonne As Long

        Dim Demande As String = RechercheResource("R551")
        Dim Message1 As String = RechercheResource("R970")
        Dim Message2 As String = RechercheResource("R971")
        Dim FiltreMessage As String = RechercheResource("R972")

        Dim AfficherSon As Boolean
        Dim TexteMessage As String

        Dim BoiteDialogue As New OpenFileDialog
        ' Shows the dialog again until a file with a .log extension is picked; the check is in
        ' upper case, so .LOG and .Log also pass. Cancelling shows Message2 and leaves with
        ' YaJournalEnCours reset.
        Do
            BoiteDialogue.InitialDirectory = CheminMesDocumentsRennodex
            BoiteDialogue.FileName = ""
            BoiteDialogue.Filter = FiltreMessage & " (*.log)|*.log"
            BoiteDialogue.Title = Message1
            If BoiteDialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                CheminFichierJournal = BoiteDialogue.FileName
                YaJournalEnCours = True
            Else
                MsgBox(Message2, MsgBoxStyle.Critical)
                YaJournalEnCours = False
                Exit Sub
            End If

            TexteMessage = ""
            If UCase(Path.GetExtension(CheminFichierJournal)) <> ".LOG" Then
                TexteMessage = RechercheResource("R480") & " : .log" & vbCrLf & vbCrLf & RechercheResource("R481")
                MsgBox(TexteMessage, 48 + 0)
                YaJournalEnCours = False
            Else
                Exit Do
            End If
        Loop

        ' If the file cannot be opened, the exception text is shown and the replay ends before
        ' anything is changed.
        Try
            Fich = New StreamReader(CheminFichierJournal, System.Text.Encoding.UTF8)
        Catch ex As Exception
            TexteMessage = vbCrLf & vbCrLf & RechercheResource("R973")
            MsgBox(ex.Message & TexteMessage, MsgBoxStyle.Critical, )
            YaJournalEnCours = False
            Exit Sub
        End Try

        ' The first line is a header and must contain JOURNAL in any letter case; otherwise
        ' nothing is replayed and the file is closed.
        TexteAction = Fich.ReadLine
        TexteAction = UCase(TexteAction)
        If InStr(1, TexteAction, "JOURNAL") <= 0 Then
            MsgBox(RechercheResource("R974"))
            YaJournalEnCours = False
            Fich.close()
            Fich.dispose()
            Exit Sub
        End If

        ' The current state of CheckBox1 is kept in AfficherSon. The box is forced on only around
        ' the opening sound, left off during the replay, and restored at the end, including after
        ' an early stop.
        AfficherSon = FormMGO.CheckBox1.Checked
        FormMGO.CheckBox1.Checked = True
        JouerSonMGO("Journal_MGO-Ouvrir")
        FormMGO.CheckBox1.Checked = False

        ' The second line of the log is read and ignored, so actions start on the third line.
        TexteAction = Fich.ReadLine

        NumAction = 0

        AfficherPatienterMGO(RechercheResource("R975"))
        FormMGO.Panel2.Show()
        ' Each pass reads one keyword line in upper case, and keywords with arguments read the
        ' next line as it is. A blank line, such as the one RadioButtonCouleursMGO writes after
        ' each entry, matches no Case and leaves TexteAction empty, so no progress is shown for
        ' it.
        Do
            TexteAction = UCase(Fich.ReadLine)
            AncienTexteAction = TexteAction & " "
            Select Case TexteAction

                Case "COLORSELECT"
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    ' Parses start,end,button. For "3,7,2": ArgFin1 = 2 gives Arg1 = "3"; ArgFin2
                    ' = 4 gives Arg2 = "7," with its comma; there is no third comma, so ArgFin3 =
                    ' Len = 5 and Arg3 = "2". Val reads only the leading digits, so Arg2 still
                    ' yields 7.
                    ArgDeb = 1
                    ArgFin1 = InStr(1, TexteAction, ",")
                    Arg1 = Mid(TexteAction, 1, ArgFin1 - 1)
                    ArgDeb = ArgFin1 + 1
                    ArgFin2 = InStr(ArgDeb, TexteAction, ",")
                    Arg2 = Mid(TexteAction, ArgDeb, ArgFin2 - ArgDeb + 1)
                    ArgDeb = ArgFin2 + 1
                    ArgFin3 = InStr(ArgDeb, TexteAction, ",")
                    If ArgFin3 = 0 Then
                        ArgFin3 = Len(TexteAction)
                    End If
                    Arg3 = Mid(TexteAction, ArgDeb, ArgFin3 - ArgDeb + 1)

                    ' Sets the row range the colour button acts on; NumAction is not increased for
                    ' this keyword.
                    IndexLigneDebutSelect = Val(Arg1)
                    IndexLigneFinSelect = Val(Arg2)
                    CliquerSurBoutonRadio(Arg3)

                Case "PERMLIGPARCOULEURS"
                    NumAction = NumAction + 1
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    Arg1 = TexteAction
                    ' The window writes "oui" or "non", so the argument line is uppercased here.
                    If UCase(Arg1) = "OUI" Then
                        ' Any value other than OUI unchecks CheckBox3.
                        FormMGO.CheckBox3.Checked = True
                    Else
                        FormMGO.CheckBox3.Checked = False
                    End If

                Case "PREORDONNER"
                    NumAction = NumAction + 1
                    FormMGO.Button8.PerformClick()

                Case "ORDONNERCOULEURS"
                    NumAction = NumAction + 1
                    FormMGO.CheckBox2.Checked = True

                Case "COLORIER"
                    NumAction = NumAction + 1
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    Arg1 = TexteAction
                    ' "-1" means no colour is selected, so the list is cleared and CheckBox2 is
                    ' hidden. Any other value is taken as a ListBox8 index and selected.
                    If Arg1 = "-1" Then
                        FormMGO.ListBox8.ClearSelected()
                        FormMGO.CheckBox2.Hide()
                    Else
                        FormMGO.ListBox8.SetSelected(CInt(Arg1), True)
                    End If

                ' Checks that the grid holds the same row identifiers as when the log was
                ' recorded, whatever their current order.
                Case "LIGSMGO"
                    Arg1 = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & Arg1
                    ' The array runs from 0 to NumLignesMGO. Slot 0 is never filled and, being
                    ' Nothing, sorts first, so indices 1 to NumLignesMGO hold the sorted
                    ' identifiers. With rows B and A the rebuilt text is "A*B*", which is compared
                    ' case-sensitively with the logged line.
                    Dim TabLigs(NumLignesMGO) As String
                    For IndexLigne = 1 To NumLignesMGO
                        TabLigs(IndexLigne) = IdenMGO(IndexLigne)
                    Next
                    Array.Sort(Of String)(TabLigs)
                    TexteAction = ""
                    For IndexLigne = 1 To NumLignesMGO
                        TexteAction = TexteAction & TabLigs(IndexLigne) & "*"
                    Next
                    Arg2 = TexteAction
                    ' A mismatch jumps to FinJournal. That skips the closing sound, the redraw and
                    ' the undo record, but still closes the file and restores the form.
                    If Arg1 <> Arg2 Then
                        TexteMessage = RechercheResource("R976") & vbCrLf & vbCrLf
                        TexteMessage = TexteMessage & RechercheResource("R977")
                        MsgBox(TexteMessage, MsgBoxStyle.Exclamation, )
                        GoTo FinJournal
                    End If

                Case "COLSMGO"
                    Arg1 = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & Arg1
                    Arg2 = ""
                    ' Joins the checked items of CheckedListBox1 in their listed order, each
                    ' followed by *, and requires exactly the logged text.
                    For Each ElementCoche As Object In LireDonnees.Fform1.CheckedListBox1.CheckedItems
                        Arg2 = Arg2 + ElementCoche + "*"
                    Next
                    If Arg1 <> Arg2 Then
                        TexteMessage = RechercheResource("R978") & vbCrLf & vbCrLf
                        TexteMessage = TexteMessage & RechercheResource("R977")
                        MsgBox(TexteMessage, MsgBoxStyle.Exclamation, )
                        GoTo FinJournal
                    End If

                Case "DATA"
                    NumAction = NumAction + 1
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    Arg1 = TexteAction
                    ' The logged data file name must equal FichierStat exactly; both names are
                    ' shown when they differ.
                    If Arg1 <> FichierStat Then
                        TexteMessage = RechercheResource("R979") & vbCrLf & TexteAction & vbCrLf & vbCrLf
                        TexteMessage = TexteMessage & RechercheResource("R980") & vbCrLf & FichierStat & vbCrLf & vbCrLf
                        TexteMessage = TexteMessage & RechercheResource("R977")
                        MsgBox(TexteMessage, MsgBoxStyle.Exclamation, )
                        GoTo FinJournal
                    End If

                Case "PERMLIG"
                    NumAction = NumAction + 1
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    ' Same parsing as for ColorSelect, with the third value taken as the transfer
                    ' row.
                    ArgDeb = 1
                    ArgFin1 = InStr(1, TexteAction, ",")
                    Arg1 = Mid(TexteAction, 1, ArgFin1 - 1)
                    ArgDeb = ArgFin1 + 1
                    ArgFin2 = InStr(ArgDeb, TexteAction, ",")
                    Arg2 = Mid(TexteAction, ArgDeb, ArgFin2 - ArgDeb + 1)
                    ArgDeb = ArgFin2 + 1
                    ArgFin3 = InStr(ArgDeb, TexteAction, ",")
                    If ArgFin3 = 0 Then
                        ArgFin3 = Len(TexteAction)
                    End If
                    Arg3 = Mid(TexteAction, ArgDeb, ArgFin3 - ArgDeb + 1)

                    IndexLigneDebutSelect = Val(Arg1)
                    IndexLigneFinSelect = Val(Arg2)
                    IndexLigneTransfertSelect = Val(Arg3)
                    ' Column indices are zeroed so PermutationsLignes receives only a row
                    ' selection; PERMCOL does the reverse.
                    IndexColonneDebutSelect = 0
                    IndexColonneFinSelect = 0
                    IndexColonneTransfertSelect = 0

                    PermutationsLignes()

                Case "PERMCOL"
                    NumAction = NumAction + 1
                    TexteAction = Fich.ReadLine
                    AncienTexteAction = AncienTexteAction & TexteAction
                    ArgDeb = 1
                    ArgFin1 = InStr(1, TexteAction, ",")
                    Arg1 = Mid(TexteAction, 1, ArgFin1 - 1)
                    ArgDeb = ArgFin1 + 1
                    ArgFin2 = InStr(ArgDeb, TexteAction, ",")
                    Arg2 = Mid(TexteAction, ArgDeb, ArgFin2 - ArgDeb + 1)
                    ArgDeb = ArgFin2 + 1
                    ArgFin3 = InStr(ArgDeb, TexteAction, ",")
                    If ArgFin3 = 0 Then
                        ArgFin3 = Len(TexteAction)
                    End If
                    Arg3 = Mid(TexteAction, ArgDeb, ArgFin3 - ArgDeb + 1)

                    IndexLigneDebutSelect = 0
                    IndexLigneFinSelect = 0
                    IndexLigneTransfertSelect = 0
                    IndexColonneDebutSelect = Val(Arg1)
                    IndexColonneFinSelect = Val(Arg2)
                    IndexColonneTransfertSelect = Val(Arg3)

                    PermutationsColonnes()

            End Select
            ' Shows the action count and the first 70 characters of keyword plus argument, lets
            ' the form repaint through DoEvents, and waits 250 ms so each step can be seen.
            If TexteAction <> "" Then
                FormMGO.Label6.ForeColor = Color.Yellow
                FormMGO.Label6.Text = RechercheResource("R981") & NumAction.ToString & " [" & Mid(AncienTexteAction, 1, 70) & "]"
                Application.DoEvents()
                Threading.Thread.Sleep(250)
            End If
        Loop While InStr(1, TexteAction, "FIN DU JOURNAL") <= 0 AndAlso Not Fich.EndOfStream
        ' Reached only when the loop ends normally, at a line containing FIN DU JOURNAL or at the
        ' end of the file. The final grid is drawn once and stored as an undo step.
        FormMGO.CheckBox1.Checked = True
        JouerSonMGO("Journal_MGO-Fermer")
        FormMGO.CheckBox1.Checked = False
        FormMGO.Label6.ForeColor = Color.White
        FormMGO.Label6.Text = ""
        TracerMGO(HauteurCarreMGO, "Ecran")
        UndoEnregistrer()
        Threading.Thread.Sleep(250)

FinJournal:
        ' Common exit for a normal end and for a stop on mismatch.
        YaJournalEnCours = False
        Fich.close()
        Fich.dispose()

        MasquerPatienterMGO()
        FormMGO.CheckBox1.Checked = AfficherSon
    End Sub

    ''' <summary>
    ''' Gives GroupBox3 the width and left edge of Panel1 and places it 20% down the free vertical
    ''' space. With Panel1 Top 10 and Height 500 and a box 100 high, Top = 400 * 0.2 + 10 = 90.
    ''' Label44 is kept 8 pixels narrower than the box.
    ''' </summary>
    Public Sub CenterGroupBox3()
        Dim I As Integer
        Dim J As Integer
        With FormMGO
            .GroupBox3.Width = .Panel1.Width
            .GroupBox3.Top = (.Panel1.Height - .GroupBox3.Height) * 0.2 + .Panel1.Top
            .GroupBox3.Left = .Panel1.Left
            .Label44.Width = .GroupBox3.Width - 8
        End With
    End Sub

    ''' <summary>
    ''' Searches column 1 of IdenCouleurClasse for Iden and returns column 2 of the first match, or
    ''' an empty string when none of rows 1 to NumLignesMGO match.
    ''' </summary>
    Public Function JointureCouleurClasseMGO(Iden As String) As String
        Dim RechercheCouleur As String
        Dim IndexLigne As Long

        RechercheCouleur = ""
        For IndexLigne = 1 To NumLignesMGO
            If IdenCouleurClasse(IndexLigne, 1) = Iden Then
                RechercheCouleur = IdenCouleurClasse(IndexLigne, 2)
                Exit For
            End If
        Next

        Return RechercheCouleur
    End Function

    ''' <summary>
    ''' Gives Couleur and button number NumRbtnMGO to each grid row from IndexLigneDebutSelect to
    ''' IndexLigneFinSelect, matching rows to IdenCouleurClasse by identifier. It then logs the
    ''' choice, redraws the grid and resets the colour panel.
    ''' </summary>
    Public Sub RadioButtonCouleursMGO(Couleur As String, NumRbtnMGO As Long)

        ' An end of 0 means a single row, so end becomes start, and the logged entry then shows
        ' both, for example "5,5,2".
        If IndexLigneFinSelect = 0 Then
            IndexLigneFinSelect = IndexLigneDebutSelect
        End If
        For IndexLigne As Long = IndexLigneDebutSelect To IndexLigneFinSelect
            Dim Iden As String = IdenMGO(IndexLigne)
            ' Only the first table row that holds the identifier is updated.
            For IndexLigneCouleursClasse As Long = 1 To NumLignesMGO
                If Iden = IdenCouleurClasse(IndexLigneCouleursClasse, 1) Then
                    IdenCouleurClasse(IndexLigneCouleursClasse, 2) = Couleur
                    IdenCouleurClasse(IndexLigneCouleursClasse, 3) = NumRbtnMGO.ToString
                    Exit For
                End If
            Next
        Next

        ' Writes the entry that the COLORSELECT case of RejouerJournal reads back, followed by a
        ' blank separator line.
        Dim A As String = "ColorSelect" & vbCrLf
        TexteJournal = TexteJournal & A
        A = IndexLigneDebutSelect.ToString & "," & IndexLigneFinSelect.ToString & "," & NumRbtnMGO.ToString & vbCrLf & vbCrLf
        TexteJournal = TexteJournal & A
        ' The selection is cleared after logging, so the next colour choice needs a new selection.
        ' The grid is then redrawn and an undo step recorded.
        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        TracerMGO(HauteurCarreMGO, "Ecran")
        UndoEnregistrer()
        Threading.Thread.Sleep(250)

        ' Désélection des couleurs
        With FormMGO
            ' Unchecks each radio button in Panel6 so no colour stays preselected, hides the
            ' colour controls and clicks Button2.
            For Each controle As Control In .Panel6.Controls
                If TypeOf controle Is RadioButton Then
                    CType(controle, RadioButton).Checked = False
                End If
            Next
            .Button11.Hide()
            .Panel6.Hide()
            .Button2.PerformClick()
            Application.DoEvents()
        End With

    End Sub
    ''' <summary>
    ''' Copies identifier, colour and button number row by row from IdenCouleursMGO into
    ''' IdenCouleurClasse for rows 1 to NumLignesMGO, then records an undo step.
    ''' </summary>
    Public Sub JointureIdenCouleursIdenCouleursClasses()
        Dim Iden As String
        Dim IndexLigne As Long

        For IndexLigne = 1 To NumLignesMGO
            Iden = IdenCouleursMGO(IndexLigne, 1)
            For IndexLigneCouleursClasse As Long = 1 To NumLignesMGO
                If Iden = IdenCouleurClasse(IndexLigne, 1) Then
                    Exit For
                End If
            Next
            IdenCouleurClasse(IndexLigne, 1) = IdenCouleursMGO(IndexLigne, 1)
            IdenCouleurClasse(IndexLigne, 2) = IdenCouleursMGO(IndexLigne, 2)
            IdenCouleurClasse(IndexLigne, 3) = IdenCouleursMGO(IndexLigne, 3)
            ' When TypeTraitementMGO is empty, each row keeps its identifier but gets colour Black
            ' and button 0.
            If TypeTraitementMGO = "" Then
                IdenCouleurClasse(IndexLigne, 1) = IdenCouleursMGO(IndexLigne, 1)
                IdenCouleurClasse(IndexLigne, 2) = "Black"
                IdenCouleurClasse(IndexLigne, 3) = "0"
            End If
        Next

        UndoEnregistrer()

        Return
    End Sub

End Module
