' Builds the text of line-map macros and moves it between memory and files in the user's
' Documents\Rennodex alias folder. Each macro line goes through CMDversTexteMacro, whose result is
' stored back into the shared TexteMacro, so section order equals call order.
' EcrireCMD_LIGNES_COLOREES writes its colour and line-file sections, then its choropleth
' parameters, then calls EcrireCMD_LIGNES for the common sections. AffichageMultipleEnregistrerCMD
' then saves TexteMacro. CreerTexteMacroMultiple cuts one frame's block out of a multi-frame macro
' file. OuvrirFichierCouleursDiscretesMacro fills TabloCouleursDiscretes from a spreadsheet sheet.
Imports System.IO
Imports System.Data.OleDb
Partial Module CommandesCartes

    ''' <summary>
    ''' Reads sheet NomFeuilleCouleursModal of workbook FichierCouleursDiscretes into
    ''' TabloCouleursDiscretes, starting at index 1. Column one gives each row's identifier, and
    ''' columns headed red, green and blue give its colour. Any exception closes the connection,
    ''' clicks RadioButton68 and clears the file, the sheet and both selection flags.
    ''' </summary>
    Public Sub OuvrirFichierCouleursDiscretesMacro()
        Dim MonConnect As System.Data.OleDb.OleDbConnection
        Dim MesDonnees As New DataSet
        Dim MonCommand As System.Data.OleDb.OleDbDataAdapter
        Dim DataTableVar As Object
        Dim nomTitre As String
        Dim TitreTableau() As String
        Dim MaColonne As System.Data.DataColumn
        Dim MaLigneDonnees As System.Data.DataRow
        Dim VariableTableau() As String
        Dim NbColonnes As Integer
        Dim compteur As Long
        Dim CompteurColonnes As Long
        Try
            ' HDR=Yes makes the first sheet row the column names. IMEX=1 makes the ACE provider
            ' read mixed-type columns as text.
            MonConnect = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;" & "data source=" & FichierCouleursDiscretes & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
            Try
                MonConnect.Open()
            Catch ex As Exception
                ErreurOuvertureFichierFinRennodex(ex.Message, FichierCouleursDiscretes)
            End Try
            ' In ACE SQL, a sheet name followed by "$" inside brackets selects the whole
            ' worksheet.
            MonCommand = New System.Data.OleDb.OleDbDataAdapter("Select * from [" & NomFeuilleCouleursModal & "$]", MonConnect)
            MonCommand.Fill(MesDonnees)
            MonConnect.Close()
            DataTableVar = MesDonnees.Tables.Item(0)
            ' TitreTableau is 1-based and grows by one per column, so TitreTableau(k) is the
            ' cleaned header of the k-th column. Slot 0 stays unused.
            ReDim TitreTableau(0)
            NbColonnes = 0
            For Each MaColonne In DataTableVar.Columns
                NbColonnes = NbColonnes + 1
                ReDim Preserve TitreTableau(NbColonnes)
                nomTitre = MaColonne.ColumnName
                ' Cleans the header by removing "&", turning "#" into "_" and trimming spaces.
                ' Case is left alone, because the match further down upper-cases the header.
                nomTitre = Replace(nomTitre, "&", "")
                nomTitre = Replace(nomTitre, "#", "_")
                nomTitre = Trim(nomTitre)
                TitreTableau(NbColonnes) = nomTitre
            Next
            ReDim VariableTableau(NbColonnes)
            compteur = 0
            nbNouvellesCouleursDiscretes = 0
            ' compteur is the 1-based slot of TabloCouleursDiscretes for this row. The colour
            ' counters are reset for each row.
            For Each MaLigneDonnees In DataTableVar.Rows
                Dim N1 As Integer = 0
                Dim N2 As Integer = 0
                Dim N3 As Integer = 0
                Dim Cmpt3 As Integer = 0
                compteur = compteur + 1
                CompteurColonnes = 0
                For Each MaColonne In DataTableVar.Columns
                    CompteurColonnes = CompteurColonnes + 1
                    Try
                        ' A DBNull cell cannot convert to String, so it throws and is stored as
                        ' "".
                        VariableTableau(CompteurColonnes) = MaLigneDonnees.Item(MaColonne)
                    Catch
                        VariableTableau(CompteurColonnes) = ""
                    End Try
                    If CompteurColonnes = 1 Then
                        ' An empty identifier ends the whole read, not just this row. Rows after
                        ' the first blank identifier are never loaded.
                        If VariableTableau(CompteurColonnes) = "" Then GoTo FinLecture
                        TabloCouleursDiscretes(compteur).IdenCouleurDiscrete = VariableTableau(CompteurColonnes)
                    Else
                        ' Matching ignores case and accepts French names, English names or single
                        ' letters, with both "G" and "V" meaning green. Columns with any other
                        ' header are skipped.
                        Select Case UCase(TitreTableau(CompteurColonnes))
                            Case "ROUGE", "RED", "R"
                                Cmpt3 = Cmpt3 + 1
                                N1 = VariableTableau(CompteurColonnes)
                            Case "VERT", "GREEN", "G", "V"
                                N2 = VariableTableau(CompteurColonnes)
                                Cmpt3 = Cmpt3 + 1
                            Case "BLEU", "BLUE", "B"
                                N3 = VariableTableau(CompteurColonnes)
                                Cmpt3 = Cmpt3 + 1
                        End Select
                    End If
                    ' Once three colour columns have matched, the colour is stored and the rest of
                    ' the row is skipped. Example: headers Id,R,G,B with the row "A",255,0,0 reach
                    ' 3 at B and store FromArgb(255,0,0). A non-numeric or out-of-range component
                    ' throws here and the outer handler discards the selection.
                    If Cmpt3 = 3 Then
                        TabloCouleursDiscretes(compteur).RGBCouleurDiscrete = Color.FromArgb(N1, N2, N3)
                        YaNouvelleGammeCouleursDiscretes = True
                        ' Counts only the rows that got a full colour. Rows with a missing
                        ' component keep their identifier but are not counted.
                        nbNouvellesCouleursDiscretes = nbNouvellesCouleursDiscretes + 1
                        Exit For
                    End If
                Next
            Next
FinLecture:
            MesDonnees.Dispose()
        Catch ex As Exception
            If MonConnect IsNot Nothing Then MonConnect.Close()
            Fform1.RadioButton68.PerformClick()
            FichierCouleursDiscretes = ""
            NomFeuilleCouleursModal = ""
            SelectionFeuilleCouleursDiscretes = False
            YaNouvelleGammeCouleursDiscretes = False
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Appends the line-map sections to TexteMacro. The file and variable section is written only
    ''' when TypeCarteEnCours is "Lignes", because EcrireCMD_LIGNES_COLOREES writes that section
    ''' itself before calling here.
    ''' </summary>
    Public Sub EcrireCMD_LIGNES()
        Dim i As Long
        Dim texte As String
        If TypeCarteEnCours = "Lignes" Then
            EcrireEnTetesMacro()

            ' The result of every CMDversTexteMacro call replaces TexteMacro, so lines appear in
            ' call order. An empty argument separates sections.
            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))

            texte = RechercheResource("R770") & RechercheResource("R771")
            TexteMacro = CMDversTexteMacro(texte)
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("R783"))

            ' Throws if ListBox4 has no selected item.
            texte = RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694")
            TexteMacro = CMDversTexteMacro(texte)
            texte = RechercheResource("R695")
            TexteMacro = CMDversTexteMacro(texte)
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            texte = RechercheResource("R697") ' Valeurs des variables
            TexteMacro = CMDversTexteMacro(texte)
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("R772"))

        texte = RechercheResource("R773") & Fform1.NumericUpDown3.Value.ToString & RechercheResource("R774")
        TexteMacro = CMDversTexteMacro(texte)
        If Fform1.CheckBox22.Checked = True Then
            ' Writes the symbol scale flag "1#" followed by the trimmed TextBox13 value when
            ' CheckBox22 is checked, otherwise "0#0". Each case uses its own closing resource.
            texte = RechercheResource("R775") & "1#" & Trim(Fform1.TextBox13.Text) & RechercheResource("R776") ' Echelle symbole
        Else
            texte = RechercheResource("R775") & "0#0" & RechercheResource("R777") ' Echelle symbole
        End If
        TexteMacro = CMDversTexteMacro(texte)
        texte = RechercheResource("R778")
        TexteMacro = CMDversTexteMacro(texte)
        EcrireMaximumsMacro(TexteMacro)
        TexteMacro = CMDversTexteMacro("")

        ' The section built from Panel9 is left out of coloured-line maps.
        If TypeCarteEnCours <> "LignesColorees" Then
            TexteMacro = CMDversTexteMacro(RechercheResource("R779"))

            With Fform1.Panel9.Controls
                ' i becomes the 1-based position of the first checked control in Panel9, for
                ' example 3 when the third is checked. If none is checked, i equals the control
                ' count. The loop reads "checked" late-bound, so every control in Panel9 must
                ' expose it.
                i = 0
                For Each Itm As Object In Fform1.Panel9.Controls
                    i = i + 1
                    If Itm.checked = True Then Exit For
                Next
            End With
            texte = RechercheResource("R780") & i.ToString & RechercheResource("R784")
            TexteMacro = CMDversTexteMacro(texte)
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("R781")) ' TotauxLegende

        ' The legend totals returned by RechercherCerclesLegende are written between two resource
        ' texts.
        Dim TotauxLegende As String = RechercherCerclesLegende()
        texte = RechercheResource("R633") & TotauxLegende & RechercheResource("R782") ' Maxi et total légendes
        TexteMacro = CMDversTexteMacro(texte)
        TexteMacro = CMDversTexteMacro("")

        ' Calque habillage
        HabillageMacro()

        If Len(NomCalqueHabillageClic) > 0 Then
            ' The reader checks this 1-based position in Panel11, the surface colours of the
            ' dressing layer; 0 when none is checked.
            Dim PosSurface As Long = 0
            Dim kSurface As Long = 0
            For Each Itm As Object In Fform1.Panel11.Controls
                kSurface = kSurface + 1
                If Itm.checked = True Then PosSurface = kSurface : Exit For
            Next
            texte = RechercheResource("R641") & PosSurface.ToString & RechercheResource("R713")
        Else
            texte = RechercheResource("R641") & "0" & RechercheResource("R714")
        End If
        TexteMacro = CMDversTexteMacro(texte)

        ' Writes the legend flag as 1 or 0 from CheckBox3.
        If Fform1.CheckBox3.Checked = True Then
            texte = RechercheResource("R642") & "1" & RechercheResource("R685") ' Légende si
        Else
            texte = RechercheResource("R642") & "0" & RechercheResource("R686") ' Légende si
        End If
        TexteMacro = CMDversTexteMacro(texte)

        TexteMacro = CMDversTexteMacro("")
        TexteMacro = CMDversTexteMacro(RechercheResource("R687"))
        ' This map-save line starts with resource R643. AffichageMultipleEnregistrerCMD searches
        ' for that prefix to replace the whole line with the "0" form written when
        ' FichierCarteMacro is empty.
        If Len(FichierCarteMacro) > 0 Then
            texte = RechercheResource("R643") & FichierCarteMacro & RechercheResource("R688") ' Enrigistrement Carte
        Else
            texte = RechercheResource("R643") & "0" & RechercheResource("R689") ' Enrigistrement Carte
        End If
        TexteMacro = CMDversTexteMacro(texte)
    End Sub

    ''' <summary>
    ''' Writes the headers, the colour-variable section and the line-file section. It then adds the
    ''' choropleth parameters chosen by the statistic type of the selected colour variable, then the
    ''' common line sections. Any exception clears ListBox4's selection, and the lines already
    ''' appended stay in TexteMacro.
    ''' </summary>
    Public Sub EcrireCMD_LIGNES_COLOREES()
        Dim texte As String
        Try
            EcrireEnTetesMacro()

            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))

            texte = RechercheResource("R785") & RechercheResource("R786") ' deb fin section lignes tracées
            TexteMacro = CMDversTexteMacro(texte)
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("R726")) ' Variables de couleurs

            texte = RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662")
            TexteMacro = CMDversTexteMacro(texte)
            texte = RechercheResource("R663")
            TexteMacro = CMDversTexteMacro(texte)
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
            texte = RechercheResource("R664")
            TexteMacro = CMDversTexteMacro(texte)
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("R783")) ' Fichier lignes

            texte = RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694")
            TexteMacro = CMDversTexteMacro(texte)
            TexteMacro = CMDversTexteMacro(RechercheResource("R695"))
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro(RechercheResource("R697")) ' Valeurs des variables
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")

            ' Ecriture normale des paramètres choroplèthes, comme pour une carte lignes tracées
            Dim Categ As String = TypeStat(NumVarSelectCouleur)
            ' Statistic types other than TypeRapport and TypeNominal add no choropleth parameters.
            Select Case Categ
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport()
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale()
            End Select
            EcrireCMD_LIGNES()
        Catch
            Fform1.ListBox4.SelectedItems.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Checks each CheckedListBox3 item whose text equals Param, ignoring case and surrounding
    ''' spaces. Other items keep their state, and pending UI messages are processed before
    ''' returning.
    ''' </summary>
    Private Sub CocherFiltre(ByVal Param As String)
        Dim A As Long
        With Fform1
            For A = 0 To .CheckedListBox3.Items.Count - 1
                If Trim(UCase(Param)) = Trim(UCase(.CheckedListBox3.Items(A).ToString)) Then
                    .CheckedListBox3.SetItemChecked(A, True)
                End If
            Next
        End With
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves TexteMacro as UTF-16 to Documents\Rennodex alias\&lt;name&gt;.txt and sets
    ''' FichierMacro to that path. The map-save line is rewritten to its "0" form, so running the
    ''' saved macro never saves the map.
    ''' </summary>
    Public Sub AffichageMultipleEnregistrerCMD(ByVal NomFichierMacro As String)
        ' Reprise d' EnregistrerMacro dans Affichage multiple : mise en commentaire de l'ajout des valeurs max et totaux
        ' de la légende après l'exécution de la macro
        Dim Deb As Integer
        Dim TexteCarte1 As String
        Dim TexteCarte2 As String
        Dim TexteEcrire As String

        ' An empty TexteMacro writes nothing and leaves any existing file in place.
        If Len(TexteMacro) = 0 Then Exit Sub

        FichierMacro = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & "Rennodex alias" & "\" & NomFichierMacro & ".txt"
        Dim Fich As Object
        Fich = New System.IO.FileInfo(FichierMacro)
        Try
            ' A failed delete is ignored, because the writer opened next overwrites the file
            ' anyway.
            If Fich.Exists = True Then System.IO.File.Delete(FichierMacro)
        Catch
        End Try
        FileStreamCMD = New System.IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        ' Finds the map-save line by an exact, case-sensitive search for its prefix. TexteCarte1
        ' holds everything before it.
        Deb = InStr(1, TexteMacro, RechercheResource("R643"), vbBinaryCompare)
        If Deb > 0 Then
            TexteCarte1 = Mid(TexteMacro, 1, Deb - 1)
        Else
            TexteCarte1 = ""
        End If
        ' Deb moves to the CR of the first CR-LF after the prefix. TexteCarte2 keeps everything
        ' from the character after that CR.
        If Deb > 0 Then Deb = InStr(Deb, TexteMacro, vbCrLf, vbBinaryCompare)
        If Deb > 0 Then
            TexteCarte2 = Mid(TexteMacro, Deb + 1)
        Else
            TexteCarte2 = ""
        End If
        TexteEcrire = RechercheResource("R643") & "0" & RechercheResource("R689")
        ' When the prefix is absent, TexteMacro is saved without any replacement.
        If Len(TexteCarte1) > 0 Then
            TexteMacro = TexteCarte1 & TexteEcrire & TexteCarte2
        End If
        ' Drops the final character of the text before saving.
        TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)
        ' If SeparMacro occurs nowhere in the text, two separator lines are appended.
        If InStr(1, TexteMacro, SeparMacro, vbBinaryCompare) <= 0 Then TexteMacro = TexteMacro & vbCrLf & SeparMacro & vbCrLf & SeparMacro
        FileStreamCMD.Write(TexteMacro)
        FileStreamCMD.Close()

    End Sub

    ''' <summary>
    ''' Deletes a fixed set of files from the alias folder: Macro19 to Macro22, MacroGo and
    ''' CarteMetafile1 to CarteMetafile4. Each delete has its own Try, so a missing or locked file
    ''' does not stop the others.
    ''' </summary>
    Public Sub SupprimerMacroAlias()
        Dim Fich As Object
        Dim Repert As String
        Dim NomFichier As String
        Repert = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "Macro19.txt"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "Macro20.txt"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "Macro21.txt"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "Macro22.txt"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "MacroGo.txt"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try

        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "CarteMetafile1.emf"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "CarteMetafile2.emf"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "CarteMetafile3.emf"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
        NomFichier = Repert & "\" & "Rennodex alias" & "\" & "CarteMetafile4.emf"
        Fich = New System.IO.FileInfo(NomFichier)
        Try
            If Fich.Exists = True Then System.IO.File.Delete(NomFichier)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the lines between the begin and end markers for frame NumCadre from FichierMacro into
    ''' the alias-folder file FichierSortieMacro, preceded by TexteEnteMacro. The source is read
    ''' with the system default encoding and the output is written as UTF-16.
    ''' </summary>
    Public Sub CreerTexteMacroMultiple(ByVal NumCadre As String, ByVal FichierMacro As String, ByVal FichierSortieMacro As String)
        Dim Repert As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim Ligne As String
        Dim TexteEcrire As String = ""
        Dim FichierTexteMacro As Object
        FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
        While FileStreamMacro.EndOfStream = False
            Ligne = FileStreamMacro.ReadLine
            Select Case Ligne
                ' A marker must be the whole line, with exact case and no extra spaces, and may be
                ' in any of seven languages. With NumCadre "1", "*****BeginFrame1" matches but
                ' "*****BeginFrame10" does not.
                Case "*****DebutCadre" & NumCadre, "*****BeginFrame" & NumCadre, "*****InicioCuadro" & NumCadre, "*****InicioQuadro" & NumCadre,
                 "*****AnfangRahmen" & NumCadre, "*****InizioQuadro" & NumCadre, "*****ÎnceputCadru" & NumCadre
                    ' Collects lines until the matching end marker, or to the end of file if there
                    ' is none. The outer loop keeps scanning afterwards, so repeated blocks for
                    ' the same frame are joined.
                    While FileStreamMacro.EndOfStream = False
                        Ligne = FileStreamMacro.ReadLine
                        Select Case Ligne
                            Case "*****FinCadre" & NumCadre, "*****EndFrame" & NumCadre, "*****FinCuadro" & NumCadre, "*****FimQuadro" & NumCadre,
                             "*****EndeRahmen" & NumCadre, "*****FineQuadro" & NumCadre, "*****SfârșitCadru" & NumCadre
                                Exit While
                            Case Else
                                TexteEcrire = TexteEcrire & Ligne & vbCrLf
                        End Select
                    End While
            End Select
        End While
        FileStreamMacro.Dispose()


        ' No output file is written when no block was found or every block was empty.
        If TexteEcrire = "" Then Exit Sub

        ' Ecrire le texte trouvé dans le fichier
        TexteEcrire = TexteEnteMacro & vbCrLf & TexteEcrire
        ' The ByVal parameter is reused as the output path, so the caller's value does not change.
        FichierMacro = Repert & "\" & "Rennodex alias" & "\" & FichierSortieMacro
        FichierTexteMacro = New System.IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        FichierTexteMacro.Write(TexteEcrire)
        FichierTexteMacro.Close()
    End Sub
End Module
