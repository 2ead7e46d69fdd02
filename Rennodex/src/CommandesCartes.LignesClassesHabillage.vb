' Builds the text of a map macro from the current state of the Fform1 controls, and saves,
' extracts and deletes macro and metafile files in the "Rennodex alias" folder under the user's
' Personal folder. EcrireCMD_LIGNES_COLOREES writes the headers, the colour and circle variable
' sections and a choropleth part. It then hands over to EcrireCMD_LIGNES, which adds the shared
' line, legend and dressing settings through HabillageMacro. Every step assigns the result of
' CMDversTexteMacro back to the module-level TexteMacro, so each step works on the text the one
' before left and the order of calls matters. AffichageMultipleEnregistrerCMD writes that text to
' a file, and CreerTexteMacroMultiple copies one frame block from an existing macro file into a
' new one.
Imports IWshRuntimeLibrary

Partial Module CommandesCartes
    ''' <summary>
    ''' Writes the line-map part of the macro. Only when TypeCarteEnCours is "Lignes" does it write
    ''' the headers and the circle variable section itself; EcrireCMD_LIGNES_COLOREES writes both
    ''' before calling this. The rest runs for every map type: class count, optional value,
    ''' maximums, chosen symbol, legend circles, dressing, surface colour, external data flag and
    ''' map file.
    ''' </summary>
    Sub EcrireCMD_LIGNES() 'Ajout 2.15 (carte classique seulement)

        Dim Param As String
        Dim compte As Long
        If TypeCarteEnCours = "Lignes" Then
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))
            Param = RechercheResource("R770") & RechercheResource("R771")
            TexteMacro = CMDversTexteMacro(Param)
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("R783"))
            ' ListBox4 must have a selected item, or ToString throws; nothing in this routine
            ' catches it.
            Param = RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694")
            TexteMacro = CMDversTexteMacro(Param)
            Param = RechercheResource("R695")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro(TexteMacro, "cercles")
            Param = RechercheResource("R697")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro2(TexteMacro, "cercles")
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("R772"))

        Param = RechercheResource("R773") & Fform1.NumericUpDown3.Value.ToString & RechercheResource("R774")
        TexteMacro = CMDversTexteMacro(Param)

        ' When CheckBox22 is ticked, flag 1 and the trimmed TextBox13 text follow R775, closed by
        ' R776. Otherwise the placeholder "0#0" is written, closed by R777.
        If Fform1.CheckBox22.Checked = True Then
            Param = RechercheResource("R775") & "1#" & Trim(Fform1.TextBox13.Text) & RechercheResource("R776")
        Else
            Param = RechercheResource("R775") & "0#0" & RechercheResource("R777")
        End If
        TexteMacro = CMDversTexteMacro(Param)

        Param = RechercheResource("R778")
        TexteMacro = CMDversTexteMacro(Param)
        EcrireMaximumsMacro(TexteMacro)

        TexteMacro = CMDversTexteMacro("")

        ' Skipped for "LignesColorees" maps. The loop gives the 1-based position of the first
        ' checked control in Panel9: with the third one checked, compte is 3. If none is checked,
        ' the loop runs to the end and compte equals the number of controls.
        If TypeCarteEnCours <> "LignesColorees" Then
            TexteMacro = CMDversTexteMacro(RechercheResource("R779"))
            Dim coll As Object = Fform1.Panel9.Controls
            compte = 0
            For Each Control As Object In coll
                compte = compte + 1
                ' Control is late-bound as Object, so each control in Panel9 needs a Checked
                ' property, or a MissingMemberException is raised at run time.
                If Control.checked = True Then
                    Exit For
                End If
            Next
            Param = RechercheResource("R780") & compte.ToString & RechercheResource("R784")
            TexteMacro = CMDversTexteMacro(Param)
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("R781"))
        Dim RacineC As String = RechercherCerclesLegende()
        Param = RechercheResource("R633") & RacineC & RechercheResource("R782")
        TexteMacro = CMDversTexteMacro(Param)
        TexteMacro = CMDversTexteMacro("")

        ' The dressing lines from HabillageMacro go in before the surface-colour line.
        HabillageMacro()

        ' Without a dressing layer name, position 0 is written and the line closes with R714
        ' rather than R713.
        If Len(NomCalqueHabillageClic) > 0 Then
            ' The reader checks this 1-based position in Panel11, the surface colours of the
            ' dressing layer; 0 when none is checked.
            Dim PosSurface As Long = 0
            Dim kSurface As Long = 0
            For Each Itm As Object In Fform1.Panel11.Controls
                kSurface = kSurface + 1
                If Itm.checked = True Then PosSurface = kSurface : Exit For
            Next
            Param = RechercheResource("R641") & PosSurface.ToString & RechercheResource("R713")
        Else
            Param = RechercheResource("R641") & "0" & RechercheResource("R714")
        End If
        TexteMacro = CMDversTexteMacro(Param)

        If Fform1.CheckBox3.Checked = True Then 'Donnees Externes Appeléees après Carte
            Param = RechercheResource("R642") & "1" & RechercheResource("R685")
        Else
            Param = RechercheResource("R642") & "0" & RechercheResource("R686")
        End If
        TexteMacro = CMDversTexteMacro(Param)

        TexteMacro = CMDversTexteMacro("")
        TexteMacro = CMDversTexteMacro(RechercheResource("R687"))

        ' An empty map file name becomes "0" with the R689 closing, the same form that
        ' AffichageMultipleEnregistrerCMD puts in place of this line when saving.
        If Len(FichierCarteMacro) > 0 Then
            Param = RechercheResource("R643") & FichierCarteMacro & RechercheResource("R688")
        Else
            Param = RechercheResource("R643") & "0" & RechercheResource("R689")
        End If
        TexteMacro = CMDversTexteMacro(Param)

    End Sub


    ''' <summary>
    ''' Writes the whole coloured-line macro: headers, the colour variable section from ListBox1,
    ''' the circle section from ListBox4, a choropleth part chosen by the statistic type of the
    ''' selected colour variable, then the shared settings from EcrireCMD_LIGNES.
    ''' </summary>
    Sub EcrireCMD_LIGNES_COLOREES() 'Ajout 2.15 (carte classique seulement)

        Dim Param As String
        Try
            EcrireEnTetesMacro()

            TexteMacro = CMDversTexteMacro(RechercheResource("R659"))

            Param = RechercheResource("R785") & RechercheResource("R786")
            TexteMacro = CMDversTexteMacro(Param)

            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("R726"))

            ' ListBox1 and ListBox4 both need a selected item; if either is Nothing, ToString
            ' throws and the Catch below ends the routine.
            Param = RechercheResource("R611") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("R662")
            TexteMacro = CMDversTexteMacro(Param)

            Param = RechercheResource("R663")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro(TexteMacro, "couleurs")

            TexteMacro = CMDversTexteMacro("")

            Param = RechercheResource("R664")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")

            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("R783"))
            Param = RechercheResource("R624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("R694")
            TexteMacro = CMDversTexteMacro(Param)

            Param = RechercheResource("R695")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro(TexteMacro, "cercles")

            Param = RechercheResource("R697")
            TexteMacro = CMDversTexteMacro(Param)
            EcrireListeVariablesMacro2(TexteMacro, "cercles")

            TexteMacro = CMDversTexteMacro("")


            ' Only "TypeRapport" and "TypeNominal" add a choropleth section; any other type goes
            ' straight on to the line settings.
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    EcrireCMD_CHORO_Rapport() 'Ajout 2.41
                Case "TypeNominal"
                    EcrireCMD_CHORO_Nominale() 'Ajout 2.41
            End Select

            EcrireCMD_LIGNES()


        Catch ex As Exception
            ' Any exception, such as a missing selection, ends the routine silently after clearing
            ' the ListBox4 selection; the text built up to the failing step stays in TexteMacro.
            Fform1.ListBox4.SelectedItems.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Ticks every item of CheckedListBox3 whose text equals Param once both are trimmed and
    ''' upper-cased, so " roads" ticks "Roads" and duplicates are all ticked. Items already ticked
    ''' stay ticked and none is unticked.
    ''' </summary>
    Private Sub CocherFiltre(Param As String)
        Dim I As Long
        For I = 0 To Fform1.CheckedListBox3.Items.Count - 1
            If Trim(UCase(Param)) = Trim(UCase(Fform1.CheckedListBox3.Items(I).ToString)) Then
                Fform1.CheckedListBox3.SetItemChecked(I, True)
            End If
        Next I
        Application.DoEvents() 'Ajout 2.53 Bug acceleration avec Office 6
    End Sub
    ''' <summary>
    ''' Saves TexteMacro as UTF-16 to Personal\Rennodex alias\&lt;name&gt;.txt and also sets the
    ''' module-level FichierMacro to that path. Before writing, it swaps the R643 map-file line for
    ''' its "0" form, drops the last character and makes sure the separator appears.
    ''' </summary>
    Sub AffichageMultipleEnregistrerCMD(ByVal NomFichierMacro As String)
        ' With no text, nothing is written and no file is deleted.
        If Len(TexteMacro) = 0 Then Exit Sub

        FichierMacro = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\Rennodex alias\" & NomFichierMacro & ".txt"

        Dim F As Object = New System.IO.FileInfo(FichierMacro)
        Try
            ' A failed delete is ignored; the writer below opens with append False, which
            ' overwrites an existing file anyway.
            If F.Exists = True Then
                System.IO.File.Delete(FichierMacro)
            End If
        Catch
        End Try

        ' The writer is created before the Try, so if it cannot be opened the exception leaves the
        ' routine with no writer to close.
        FileStreamCMD = New System.IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        Try

        'Suppression de l'Apple Opérationnel
        Dim p As Integer = InStr(1, TexteMacro, RechercheResource("R643"), CompareMethod.Binary)
        Dim Texte, Suite As String
        If p > 0 Then
            Texte = Mid(TexteMacro, 1, p - 1)
        Else
            Texte = ""
        End If
        ' If R643 is absent, p is 0 and the search starts at position 1.
        Dim p2 As Integer = InStr(Math.Max(p, 1), TexteMacro, vbCrLf, CompareMethod.Binary) 'Apres l'Apple OP
        If p2 > 0 Then
            ' p2 points at the carriage return ending the R643 line, so Suite starts at its line
            ' feed and keeps every following line.
            Suite = Mid(TexteMacro, p2 + 1)
        Else
            Suite = ""
        End If

        Dim ppp As String = RechercheResource("R643") & "0" & RechercheResource("R689")

        ' The swap happens only when R643 is found after the first character. If it is absent, or
        ' at the very start so that Texte is empty, TexteMacro is kept as it is.
        If Len(Texte) > 0 Then
            TexteMacro = Texte & ppp & Suite
        End If

        ' TexteMacro is non-empty here, so at worst this leaves an empty string.
        TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)

        ' When SeparMacro occurs nowhere in the text, two separator lines are added at the end.
        If InStr(1, TexteMacro, SeparMacro, CompareMethod.Binary) <= 0 Then
            TexteMacro += vbCrLf & SeparMacro & vbCrLf & SeparMacro
        End If
        FileStreamCMD.Write(TexteMacro)
        Finally
            ' Closing in Finally flushes and releases the file even if a step above throws.
            FileStreamCMD.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes eight fixed files from the alias folder: Macro19 to Macro22 .txt and CarteMetafile1
    ''' to CarteMetafile4 .emf. Each is in its own Try, so a failure on one file does not stop the
    ''' others.
    ''' </summary>
    Sub SupprimerMacroAlias()
        Dim F As Object

        Dim Rep As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

        Dim fich As String
        fich = Rep & "\Rennodex alias\Macro19.txt"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\Macro20.txt"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\Macro21.txt"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\Macro22.txt"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\CarteMetafile1.emf"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\CarteMetafile2.emf"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\CarteMetafile3.emf"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try

        fich = Rep & "\Rennodex alias\CarteMetafile4.emf"

        F = New System.IO.FileInfo(fich)
        Try
            If F.Exists = True Then
                System.IO.File.Delete(fich)
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Copies the lines between the start and end markers of frame NumCadre into Personal\Rennodex
    ''' alias\FichierSortieMacro, prefixed with TexteEnteMacro. The source is read in the system
    ''' default code page and the output is written as UTF-16. Markers are accepted in seven
    ''' languages and must match a whole line: with NumCadre "2", "*****BeginFrame2" opens the block
    ''' but "*****BeginFrame21" does not.
    ''' </summary>
    Sub CreerTexteMacroMultiple(ByVal NumCadre As String, ByVal FichierMacro As String, ByVal FichierSortieMacro As String)
        Dim Chaine As String

        Dim Rep As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

        FileStreamMacro = New System.IO.StreamReader(FichierMacro, System.Text.Encoding.Default)
        Dim Texte As String = ""
        Do While FileStreamMacro.EndOfStream = False
            Chaine = FileStreamMacro.ReadLine
            Select Case Chaine
                Case "*****DebutCadre" & NumCadre, "*****BeginFrame" & NumCadre, _
                    "*****InicioCuadro" & NumCadre, "*****InicioQuadro" & NumCadre, "*****AnfangRahmen" & NumCadre, "*****InizioQuadro" & NumCadre, "*****ÎnceputCadru" & NumCadre
                Dim chaine2 As String
                    Do While FileStreamMacro.EndOfStream = False
                        chaine2 = FileStreamMacro.ReadLine
                        Select Case chaine2
                            Case "*****FinCadre" & NumCadre, "*****EndFrame" & NumCadre, _
                                "*****FinCuadro" & NumCadre, "*****FimQuadro" & NumCadre, "*****EndeRahmen" & NumCadre, "*****FineQuadro" & NumCadre, "*****SfârșitCadru" & NumCadre
                                ' The first end marker stops reading altogether, so only the first
                                ' block is copied; start and end markers need not be in the same
                                ' language. With no end marker, lines are collected up to the end
                                ' of the file.
                                GoTo FinLecture
                            Case Else
                                Texte += (chaine2 & vbCrLf)
                        End Select
                    Loop
            End Select
        Loop
FinLecture:

        FileStreamMacro.Dispose()

        ' If no block was found, or it was empty, no output file is written and any existing one
        ' is left unchanged.
        If Texte = "" Then Exit Sub

        Texte = TexteEnteMacro & vbCrLf & Texte
        ' The ByVal parameter FichierMacro shadows the module field of the same name, so only the
        ' local copy takes the output path.
        FichierMacro = Rep & "\Rennodex alias\" & FichierSortieMacro
        Dim F0 = New System.IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
        F0.write(Texte)
        F0.Close()
    End Sub

    ''' <summary>
    ''' Val reads the leading number of Param, so "5 classes" gives 5 and text without a number
    ''' gives 0. A value outside NumericUpDown1's Minimum to Maximum range throws
    ''' ArgumentOutOfRangeException. The count is mirrored into Nclas and NumericUpDown2.
    ''' </summary>
    Public Sub ActiverNombreClassesMacro(ByVal Param As String)
        Fform1.NumericUpDown1.Value = Val(Param)
        Nclas = Fform1.NumericUpDown1.Value
        Fform1.NumericUpDown2.Value = Fform1.NumericUpDown1.Value
        ' The three checks give the same result, so any of the radio buttons being checked sets
        ' NclassesFroides to half the count, e.g. 6 classes gives 3; with none checked it keeps
        ' its previous value.
        If Fform1.RadioButton27.Checked = True Then 'Boucle appelée avant que la carte soit tracée
            NclassesFroides = Nclas / 2
        End If
        If Fform1.RadioButton30.Checked = True Then
            NclassesFroides = Nclas / 2
        End If
        If Fform1.RadioButton64.Checked = True Then
            NclassesFroides = Nclas / 2
        End If
        'Suite à la sélection du nombre de classes, lancer du traçage de la carte
        If TypeDiscret = 6 Then
            Fform1.GroupBox7.Show()
        Else
            DistribuerCartes("Ecran", 2)
        End If
    End Sub
    ''' <summary>
    ''' Writes one macro line for each dressing text box in Panel4 whose back colour matches a
    ''' swatch in Panel5, giving the text and the swatch's 1-based position.
    ''' </summary>
    Public Sub HabillageMacro()
        Dim Param As String
        TexteMacro = CMDversTexteMacro(RechercheResource("R682"))
        Dim collTexte As Object = Fform1.Panel4.Controls
        Dim collColors As Object = Fform1.Panel5.Controls
        Dim i As Long
        ' The arrays have count+1 slots so that positions run from 1 to count like the loop
        ' counters; slot 0 is never used.
        Dim Texte(0 To collTexte.count) As String
        Dim Couleurs(0 To collTexte.count) As System.Drawing.Color
        Dim PaletteHab(0 To collTexte.count) As Integer
        i = 0
        For Each Cadre As Object In collTexte
            i += 1
            Texte(i) = Cadre.text
            Couleurs(i) = Cadre.backColor
        Next
        Dim j As Long
        Dim k As Long
        For j = 1 To i
            k = 0
            ' The loop does not stop at a match, so when several swatches share a colour the last
            ' one wins. Color equality also compares the name state, so a named colour does not
            ' match the same ARGB value made with FromArgb.
            For Each Cadre As Object In collColors
                k += 1
                If CType(Cadre.backColor, System.Drawing.Color) = Couleurs(j) Then
                    PaletteHab(j) = k
                End If
            Next
        Next
        For j = 1 To i
            ' Boxes with no matching swatch (0), a swatch beyond the 15th, or empty text are
            ' skipped. For example, box 2 with text "Nord" and the colour of the fourth swatch
            ' gives R640 & "Nord#4" & R683 followed by a CrLf.
            If (PaletteHab(j) <> 0 And PaletteHab(j) <= 15) And Len(Texte(j)) > 0 Then
                Param = RechercheResource("R640") & Texte(j) & "#" & PaletteHab(j).ToString & RechercheResource("R683") & vbCrLf
                TexteMacro = CMDversTexteMacro(Param)
            End If
        Next
    End Sub

End Module
