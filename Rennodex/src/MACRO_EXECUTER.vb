' Builds and prepares macro text for Rennodex. Command lines are appended to the shared TexteMacro
' buffer with trailing comments aligned. A legend-circle parameter string is loaded into Panel7
' and the CheckCerclesLegende and CheckValeursCerclesLegende arrays. The user picks a macro file,
' and its include commands are expanded into MacroGo.txt. OuvrirFichierMacro must set FichierMacro
' before calling InclureMacro, which then points FichierMacro at the expanded file and sets
' YaMacroEnCours.
Imports System.IO
Imports System.Text
Partial Module MACRO_EXECUTER
    'Fonction invoquée dans l'enregistrement d'un fichier macro
    Public Function CMDversTexteMacro(CMD As String) As String
        Dim pos As Long
        'Traitement des apostrophes en fin de ligne
        If InStr(1, UCase(CMD), RechercheResource("T0604")) > 0 Then
            TexteMacro &= CMD & vbCrLf
            Return TexteMacro
        ElseIf InStr(1, UCase(CMD), RechercheResource("T0605")) > 0 Then
            TexteMacro &= CMD & vbCrLf
            Return TexteMacro
        ElseIf InStr(1, UCase(CMD), RechercheResource("T0641")) > 0 Then
            TexteMacro &= CMD & vbCrLf
            Return TexteMacro
        End If
        ' Only the first apostrophe counts; everything from it onward is kept as the comment part.
        pos = InStr(1, CMD, "'")
        If pos > 0 Then
            Dim gauche, droite As String
            gauche = Mid(CMD, 1, pos - 1)
            droite = Mid(CMD, pos)
            Dim dec As Long
            ' Pads the code part so the comment starts at column 81; a 30-character code part gets
            ' 50 spaces. A code part of 80 or more characters gets five spaces instead.
            dec = 80 - Len(gauche)
            If dec > 0 Then
                For i As Long = 1 To dec
                    gauche &= " "
                Next
            Else
                gauche &= "     "
            End If
            CMD = gauche & droite
        End If
        ' TexteMacro is shared and accumulates, so the returned value is the whole text so far,
        ' not just this line.
        TexteMacro &= CMD & vbCrLf
        Return TexteMacro
    End Function
    'Fonction invoquée dans l'affichage du champ sélectionné dans la liste
    'de la macro dans la fiche Macro
    Private Sub ClicValeursCerclesLegendeMacro(cmd As String)
        ' col is 1 by default and becomes 2 to 5 only in multiple display; if several buttons were
        ' checked, the later test wins.
        Dim pos As Long, A As Object
        Dim col As Integer = 1
        If YaAffichageMultiple Then
            If Fform1.RadioButton44.Checked = True Then col = 2
            If Fform1.RadioButton45.Checked = True Then col = 3
            If Fform1.RadioButton46.Checked = True Then col = 4
            If Fform1.RadioButton47.Checked = True Then col = 5
        End If
        Dim valcoché(6) As String
        Dim valeur(6) As String
        ' Parses six "flag,value#" groups; "1,10#0,20#..." gives valcoché(1)="1" and
        ' valeur(1)="10". The last group has no '#' and takes the remainder. Each group needs a
        ' comma, and index 0 stays unused.
        For i As Long = 1 To 6
            pos = InStr(1, cmd, ",")
            valcoché(i) = Mid(cmd, 1, pos - 1)
            cmd = Mid(cmd, pos + 1)
            pos = InStr(1, cmd, "#")
            If pos = 0 Then
                pos = Len(cmd)
                valeur(i) = Mid(cmd, 1, pos)
            Else
                valeur(i) = Mid(cmd, 1, pos - 1)
            End If
            cmd = Mid(cmd, pos + 1)
        Next
        A = Fform1.Panel7.Controls
        Dim j As Long = 0
        Dim val As Long = 1
        Dim CheckNum As Long = 0
        ' Panel7 controls are walked in collection order as groups of three: the first of each
        ' group is the checkbox and the second is the value text. The third is left alone.
        ' CheckNum and val both advance once per group, and the value must convert with CInt.
        For Each c As Object In A
            j += 1
            Select Case j - 1
                Case 0, 3, 6, 9, 12, 15
                    CheckNum += 1
                    If valcoché(val) = "1" Then
                        c.checked = True
                        CheckCerclesLegende(CheckNum, col) = 1
                    Else
                        c.checked = False
                        CheckCerclesLegende(CheckNum, col) = 0
                    End If
                Case 1, 4, 7, 10, 13, 16
                    c.text = valeur(val)
                    CheckValeursCerclesLegende(CheckNum, col) = CInt(valeur(val))
                    val += 1
            End Select
        Next
    End Sub
    'Ouvrir un fichier macro
    Public Sub OuvrirFichierMacro()
        Dim dlg As New OpenFileDialog()
        Dim T1 As String = RechercheResource("T0565")
        Dim T2 As String = RechercheResource("T0566")
        Dim Tinc As String = RechercheResource("T0570")
        Dim f As String = "Texte (*.txt) , Macro (*.pmc)|*.txt; *.pmc"
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        dlg.FileName = ""
        dlg.Filter = f
        dlg.Title = T2
        ' On OK the chosen path is stored for InclureMacro to read; on cancel a message is shown
        ' and YaMacroEnCours is cleared.
        If (dlg.ShowDialog() = DialogResult.OK) Then
            FichierMacro = dlg.FileName
            InclureMacro()
        Else
            MsgBox(Tinc, MsgBoxStyle.Critical, "Rennodex")
            YaMacroEnCours = False
            Return
        End If
    End Sub
    'Inclusion d'un fichier macro dans un autre
    Public Sub InclureMacro()
        Dim FichierFichiers As String
        ' The folder path is concatenated directly, so it is expected to end with a separator.
        FichierFichiers = CheminMesDocumentsRennodex & "MacroGo.txt"
        Try
            Try
                ' A failed delete is ignored; the writer below opens with append set to False and
                ' overwrites anyway.
                File.Delete(FichierFichiers)
            Catch
            End Try
            'ouverture du fichier existant en lecture
            FileStreamMacro = New StreamReader(FichierMacro, Encoding.Default)
            'ouverture du fichier macro en écriture et inscription entête
            Dim FileStreamMacroGo As Object
            FileStreamMacroGo = New StreamWriter(FichierFichiers, False, Encoding.Default)
            Dim BufferMacro As String = "", ligneMacro As String = "", mot As String = ""
            ' Each line is split into a command word and a parameter, which are read back from
            ' ligneMacro and mot.
            While FileStreamMacro.EndOfStream = False
                'lecture ligne
                TexteMacro = LireLigneMacro(FileStreamMacro)
                ExtraireCommandeParametreLigneMacro(TexteMacro, ligneMacro, mot)
                'Ecriture de la ligne lue dans un tampon sauf si commande "Inclure"
                Select Case UCase(ligneMacro)
                    ' The include command is recognised in five spellings, and its parameter is a
                    ' file path. Only existing .txt or .pmc files are inlined; otherwise a warning
                    ' is shown and the line is dropped. Inlined text is not scanned again, so
                    ' inclusion is one level deep.
                    Case "INCLURE", "INCLUDE", "INCLUIR", "INCLUDIEREN", "INCLUDERE"
                        Dim Extension As String = ""
                        Extension = UCase(IO.Path.GetExtension(mot))
                        If Extension <> ".TXT" And Extension <> ".PMC" Then
                            Extension = RechercheResource("T1028") & vbCrLf & mot & vbCrLf & RechercheResource("T0727") & " / .pmc" & vbCrLf & vbCrLf & RechercheResource("T0728")
                            MsgBox(Extension, MsgBoxStyle.Exclamation, "Rennodex")
                        ElseIf New IO.FileInfo(mot).Exists = False Then
                            Extension = RechercheResource("T1028") & vbCrLf & mot & vbCrLf & RechercheResource("T1029")
                            MsgBox(Extension, MsgBoxStyle.Exclamation, "Rennodex")
                        Else
                            Dim inclusion As StreamReader = New StreamReader(mot, Encoding.Default)
                            Dim exception As String = inclusion.ReadToEnd
                            ' A line break precedes the included text, and one is added after it
                            ' when the text does not end with a line feed.
                            BufferMacro &= vbCrLf & exception
                            If Not exception.EndsWith(vbLf) Then BufferMacro &= vbCrLf
                            inclusion.Dispose()
                        End If
                        Try
                        Catch
                        End Try
                    Case Else
                        BufferMacro &= TexteMacro & vbCrLf
                End Select
            End While
            ' Nothing is written until the whole source has been read.
            FileStreamMacroGo.Write(BufferMacro)
            FileStreamMacroGo.Close()
            FileStreamMacro.Close()
            ' Later execution reads the expanded MacroGo.txt instead of the chosen file.
            FichierMacro = FichierFichiers
            YaMacroEnCours = True
        Catch ex As Exception
            ' Any failure shows the error with the documents folders, and End then terminates the
            ' application.
            Dim texte As String = RechercheResource("T0579") & vbCrLf & vbCrLf
            Dim T As String = RechercheResource("T1027")
            Dim M As String = ex.Message & vbCrLf
            Dim C As String = RechercheResource("T1001")
            Dim V As String = RechercheResource("T1002")
            MsgBox(texte & M & vbCrLf & T & vbCrLf & vbCrLf & C & CheminMesDocuments & "\" & vbCrLf & V & CheminMesDocumentsRennodex, MsgBoxStyle.Critical, "Rennodex")
            End
            Try
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Selects the first ListBox1 item whose text equals CMD exactly; earlier selections are not
    ''' cleared, and no match changes nothing.
    ''' </summary>
    Private Sub SelectVariableCouleurMacro(CMD As String)
        Dim i As Long
        For i = 0 To Fform1.ListBox1.Items.Count - 1
            If Fform1.ListBox1.Items(i).ToString = CMD Then
                Fform1.ListBox1.Focus()
                Fform1.ListBox1.SetSelected(i, True)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears the ListBox4 selection first, so with no exact match nothing stays selected.
    ''' </summary>
    Private Sub SelectVariableSymboleMacro(CMD As String)
        Dim i As Long
        Fform1.ListBox4.SelectedItems.Clear()
        For i = 0 To Fform1.ListBox4.Items.Count - 1
            If Fform1.ListBox4.Items(i).ToString = CMD Then
                Fform1.ListBox4.Focus()
                Fform1.ListBox4.SetSelected(i, True)
                Exit Sub
            End If
        Next
    End Sub
End Module
