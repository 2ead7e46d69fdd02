' Builds a text macro that records the current map settings one line at a time, then writes it to
' a .txt file. Every writer passes its lines to CMDversTexteMacro and stores the result back in
' the shared TexteMacro, so the order of calls is the order of lines in the file.
' EcrireEnTetesMacro clears TexteMacro before writing the header, so it has to run before anything
' else is added. The combined writers (coloured lines, coloured circles, coloured clouds,
' choropleth with circles) call it once, add the colour and symbol variable lists, then hand over
' to the choropleth writer for the colour variable's type and to the symbol writer; those inner
' writers only rewrite the header when TypeCarteEnCours names their own standalone map type.
' EnregistrerCMD saves the accumulated text, so it belongs after the writers. Settings are read
' straight from Fform1 controls, often as the 1-based position of the checked control in a panel.
Imports System.IO

Module MACRO_ENREGISTRER
    '******************************************************************
    '* ENREGISTRER UNE SERIE DE COMMANDES DANS UN FICHIER .TXT
    '******************************************************************
    Sub EnregistrerCMD(ByVal NomEnregistrementMacro As String)
        ' Saves TexteMacro to a file. A non-empty NomEnregistrementMacro is used directly as the
        ' path; otherwise a save dialog asks for one. The chosen path is kept in FichierMacro, and
        ' a write failure is reported in a message box instead of being thrown to the caller.
        Dim TypeFichierTxt, TitreBox, ThisMessage, ListeCmd As String
        Dim save As SaveFileDialog

        TypeFichierTxt = RechercheResource("T0565") & " (*.txt)|*.txt"
        TitreBox = RechercheResource("T0567")
        ThisMessage = RechercheResource("T0176") & vbCrLf & RechercheResource("T0426")

        ' An empty name means the user must pick the file; any other value jumps past the dialog
        ' straight to the write step at fichierok.
        If NomEnregistrementMacro = "" Then
            ListeCmd = "Macro"
        Else
            FichierMacro = NomEnregistrementMacro
            GoTo fichierok
        End If

        save = New SaveFileDialog
        With save
            ' The dialog opens on the desktop, proposes "Macro" as the file name and lists only
            ' .txt files.
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .FileName = ListeCmd
            .Filter = TypeFichierTxt
            .Title = TitreBox
            If .ShowDialog() = DialogResult.OK Then
                FichierMacro = .FileName
            Else
                ' Cancelling shows the message and leaves without writing, so neither TexteMacro
                ' nor the previous FichierMacro is changed.
                MsgBox(ThisMessage, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
                Exit Sub
            End If
        End With
fichierok:
        Try
            ' Drops the final character of the accumulated text before writing. If TexteMacro is
            ' empty, Len - 1 is -1 and Mid raises an exception, which the Catch below turns into
            ' the error message.
            TexteMacro = Mid(TexteMacro, 1, Len(TexteMacro) - 1)
            ' False overwrites any existing file, and Encoding.Unicode writes UTF-16 little-endian
            ' with a byte order mark, so whatever reads the macro back must expect that encoding.
            FileStreamCMD = New System.IO.StreamWriter(FichierMacro, False, System.Text.Encoding.Unicode)
            FileStreamCMD.Write(TexteMacro)
            FileStreamCMD.Close()
        Catch ex As Exception
            ' The writer is closed here as well so the file handle is released when Write fails
            ' after the file was opened.
            If FileStreamCMD IsNot Nothing Then FileStreamCMD.Close()
            ThisMessage = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ThisMessage, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new macro: clears TexteMacro, then writes a title line, a blank line, a section
    ''' line, the background map line and the statistics file line, and ends with a blank line.
    ''' Writers producing a standalone macro call this before adding their own lines, since anything
    ''' written earlier is lost.
    ''' </summary>
    Private Sub EcrireEnTetesMacro()
        Dim ChaineTitre, CMD, NomFicFond, NomFond As String
        Dim ShpPos, PosPath, i As Long

        ' Resetting here discards whatever a previous recording left in the shared text.
        TexteMacro = ""
        ChaineTitre = "MacroRennodex" & RechercheResource("T0645")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        TexteMacro = CMDversTexteMacro("")
        TexteMacro = CMDversTexteMacro(RechercheResource("T0646"))

        'Fichier fond
        NomFicFond = ""
        ShpPos = Len(FichierFondCMD)
        ' Takes the last four characters in upper case, so "pays.shp" gives ".SHP"; a path of
        ' three characters or fewer leaves NomFicFond empty and falls to the plain-path branch.
        If ShpPos > 3 Then NomFicFond = UCase(Mid$(FichierFondCMD, ShpPos - 3, 4))
        If NomFicFond = ".SHP" Then
            ' For a shapefile, the macro names an .AI file in the same folder, named after that
            ' folder. Example: "C:\Cartes\Europe\pays.shp" gives
            ' "C:\Cartes\Europe\Europe_Rennodex.AI". If the folder path holds no backslash, CMD
            ' stays empty.
            NomFond = Path.GetDirectoryName(FichierFondCMD)
            CMD = ""
            'Recherche la position du dernier \
            For PosPath = Len(NomFond) To 1 Step -1
                If Mid(NomFond, PosPath, 1) = "\" Then
                    If PosPath + 1 <= Len(NomFond) Then CMD = Mid(NomFond, PosPath + 1)
                    CMD = NomFond & "\" & CMD & "_Rennodex.AI"
                    Exit For
                End If
            Next
            ChaineTitre = RechercheResource("T0604") & CMD & RechercheResource("T0647")
        Else
            ' Any background file other than a shapefile is recorded with its full path unchanged.
            ChaineTitre = RechercheResource("T0604") & FichierFondCMD & RechercheResource("T0647")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        'Fichier données
        ChaineTitre = RechercheResource("T0605") & FichierStatistiqueCMD & RechercheResource("T0648")
        i = InStr(1, UCase(ChaineTitre), ".XLS", CompareMethod.Binary)
        PosPath = InStr(1, UCase(ChaineTitre), ".XLSX", CompareMethod.Binary)
        'Si c'est un fichier excel indiquer dans la macro le nom de la feuille sélectionnée !!
        If i > 0 Or PosPath > 0 Then
            ' For an Excel file the selected sheet is appended after "#", so "C:\data\stats.xlsx"
            ' with sheet Feuil1 becomes "C:\data\stats.xlsx#Feuil1"; a ".XLS" hit also covers
            ' ".XLSX" names. Other files get the plain path with a different trailing resource.
            ChaineTitre = RechercheResource("T0605") & FichierStatistiqueCMD & "#" & NomFeuilleExcelSelectionnee & RechercheResource("T0649")
        Else
            ChaineTitre = RechercheResource("T0605") & FichierStatistiqueCMD & RechercheResource("T0650")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        ' The blank line closes the header block before the caller's own sections.
        TexteMacro = CMDversTexteMacro("")
    End Sub

    ''' <summary>
    ''' Writes the line-map part of a macro. For a standalone "Lignes" map it first writes the
    ''' header and the symbol variable list. It then records NumericUpDown3, the
    ''' CheckBox22/TextBox13 pair, the sorted maxima, the Panel9 choice, the fixed legend circles,
    ''' the dressing block, the legend colour choice, CheckBox3 and the map file to recall.
    ''' </summary>
    Public Sub EcrireCMD_LIGNES()
        Dim ChaineTitre, CerclesFixeLeg As String
        Dim PosEffectif As Long
        Dim obj As Object

        'Fichier Macro
        ChaineTitre = ""
        ' Only a standalone line map writes the header here; with another map type the call to
        ' EcrireEnTetesMacro is skipped, so a colour section written beforehand by
        ' EcrireCMD_LIGNES_COLOREES is kept.
        If TypeCarteEnCours = "Lignes" Then
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            ChaineTitre = RechercheResource("T0757") & RechercheResource("T0758")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0770"))
            ' Needs an item selected in ListBox4; with none, SelectedItem is Nothing and ToString
            ' throws.
            ChaineTitre = RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ChaineTitre = RechercheResource("T0684")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            ChaineTitre = RechercheResource("T0685")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("T0759"))
        ChaineTitre = RechercheResource("T0760") & Fform1.NumericUpDown3.Value.ToString & RechercheResource("T0761")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ' The option is written as "1#value" with the trimmed TextBox13 text when CheckBox22 is
        ' ticked, otherwise as "0#0", so the reader always finds two "#"-separated fields.
        If Fform1.CheckBox22.Checked = True Then
            ChaineTitre = RechercheResource("T0762") & "1#" & Trim(Fform1.TextBox13.Text) & RechercheResource("T0763")
        Else
            ChaineTitre = RechercheResource("T0762") & "0#0" & RechercheResource("T0764")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ChaineTitre = RechercheResource("T0765")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ' Lists every ListBox4 variable with its rounded maximum, largest first, as comment lines.
        EcrireMaximumsMacro(TexteMacro)
        TexteMacro = CMDversTexteMacro("")

        ' Skipped for "LignesColorees", so the Panel9 choice is recorded only for other map types.
        If TypeCarteEnCours <> "LignesColorees" Then
            TexteMacro = CMDversTexteMacro(RechercheResource("T0766"))
            obj = Fform1.Panel9.Controls
            PosEffectif = 0
            ' Counts controls up to and including the first checked one, giving its 1-based
            ' position: with the third checked, PosEffectif is 3. If none is checked the loop runs
            ' to the end and the value equals the number of controls.
            For Each Obj3 In obj
                PosEffectif += 1
                If Obj3.checked = True Then Exit For
            Next
            ChaineTitre = RechercheResource("T0767") & PosEffectif.ToString & RechercheResource("T0771")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("T0768"))
        ' Adds the fixed legend circle settings gathered from Panel7, in the "flag,text#flag,text"
        ' form built by RechercherCerclesLegende.
        CerclesFixeLeg = RechercherCerclesLegende()
        ChaineTitre = RechercheResource("T0632") & CerclesFixeLeg & RechercheResource("T0769")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        TexteMacro = CMDversTexteMacro("")

        'Fichier habillage
        HabillageMacro()
        ' When NomCalqueHabillageClic is empty the colour choice is not looked at and 0 is written
        ' with its own trailing resource.
        If Len(NomCalqueHabillageClic) > 0 Then
            ' The reader takes the 1-based position of the checked Panel11 colour; 0 when none is.
            PosEffectif = 0
            For Each Obj3 In Fform1.Panel11.Controls
                If Obj3.checked = True Then PosEffectif = Fform1.Panel11.Controls.IndexOf(Obj3) + 1 : Exit For
            Next
            ChaineTitre = RechercheResource("T0639") & PosEffectif.ToString & RechercheResource("T0701")
        Else
            ChaineTitre = RechercheResource("T0639") & "0" & RechercheResource("T0702")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        ' CheckBox3 is written as 1 or 0 with a matching trailing resource; the same pair of lines
        ' is written by every map writer in this module.
        If Fform1.CheckBox3.Checked = True Then
            ChaineTitre = RechercheResource("T0640") & "1" & RechercheResource("T0674")
        Else
            ChaineTitre = RechercheResource("T0640") & "0" & RechercheResource("T0675")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        TexteMacro = CMDversTexteMacro("")

        'Rappeler la carte que l'on habille
        TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
        ' The map file to recall is written when FichierCarteMacro is set; otherwise "0" marks
        ' that there is none.
        If Len(FichierCarteMacro) > 0 Then
            ChaineTitre = RechercheResource("T0641") & FichierCarteMacro & RechercheResource("T0677")
        Else
            ChaineTitre = RechercheResource("T0641") & "0" & RechercheResource("T0678")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

    End Sub

    ''' <summary>
    ''' Writes a complete coloured-line macro: header, colour variable from ListBox1 with the full
    ''' colour list, symbol variable from ListBox4 with its list, then the choropleth section for
    ''' the colour variable and finally the line section. Any exception, such as an empty selection
    ''' in either list box, shows the error, clears the ListBox4 selection and stops, leaving
    ''' TexteMacro partly built.
    ''' </summary>
    Public Sub EcrireCMD_LIGNES_COLOREES()

        'Ecrire un fichier macro 
        Try
            EcrireEnTetesMacro()

            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0772") & RechercheResource("T0773"))
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0713"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("T0654"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0655"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0656"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("T0770"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0684"))
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0685"))
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")

            'CHOROPLETHE
            Select Case TypeStat(NumVarSelectCouleur)
                ' The colour variable's type decides which choropleth writer runs; a type other
                ' than "TypeRapport" or "TypeNominal" adds no choropleth section at all.
                Case "TypeRapport" : EcrireCMD_CHORO_Rapport()
                Case "TypeNominal" : EcrireCMD_CHORO_Nominale()
            End Select
            ' Runs after the choropleth part; it writes its own header only for "Lignes", so with
            ' any other map type the text assembled above stays in place.
            EcrireCMD_LIGNES()
        Catch ex As Exception
            Dim ec As String
            ec = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ec, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
            ' On failure the ListBox4 selection is cleared as well as the message being shown.
            Fform1.ListBox4.SelectedItems.Clear()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the choropleth section for a ratio variable: discretisation method, class count,
    ''' optional bounds, palette, display flags and the variation settings. As a standalone
    ''' "Choro_VariableRapport" map it also writes the header and the trailing dressing block and
    ''' map recall; with another map type only the middle part is added.
    ''' </summary>
    Public Sub EcrireCMD_CHORO_Rapport()
        Dim ChaineTitre, Vers1234, PosRef As String
        Dim Xunite As Long
        Dim Borne As Double

        'ecriture du fichier macro 
        ChaineTitre = ""
        ' The header and colour variable list are written here only for the standalone ratio map;
        ' combined writers have already written their own.
        If TypeCarteEnCours = "Choro_VariableRapport" Then
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            ChaineTitre = RechercheResource("T0606") & RechercheResource("T0652")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0653"))
            ChaineTitre = RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("T0654")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ChaineTitre = RechercheResource("T0655")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            ChaineTitre = RechercheResource("T0656")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("T0657"))
        ' TypeDiscret goes out as a bare number followed by an inline comment listing the method
        ' codes 1 to 7, so Jenks appears as 4 followed by that list.
        ChaineTitre = RechercheResource("T0614") & TypeDiscret.ToString & "'1=Q6, 2=EF, 3=ST, 4=Jenks, 5=AM, 6=1,2,3 , 7=Histo"
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ChaineTitre = RechercheResource("T0615") & Nclas.ToString & RechercheResource("T0658")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ' CheckBox35 unticked writes "0" and ticked writes "1", each with its own trailing
        ' resource.
        If Fform1.CheckBox35.Checked = False Then
            ChaineTitre = RechercheResource("T0743") & "0" & RechercheResource("T0744")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        Else
            ChaineTitre = RechercheResource("T0743") & "1" & RechercheResource("T0745")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        'Bornes pour densi/dicho
        If Bornes123Macro <> "" And TypeDiscret = 6 Then
            ' Manual bounds are written only for method 6 when Bornes123Macro holds text. If the
            ' selected colour variable's upper-cased name contains "DENSI" or "DICHT", the
            ' variable name is appended between two further resources on the same line.
            ChaineTitre = RechercheResource("T0616") & Bornes123Macro & RechercheResource("T0659")
            Xunite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI")
            If Xunite = 0 Then Xunite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT")
            If Xunite > 0 Then ChaineTitre = ChaineTitre + RechercheResource("T0864") + Fform1.ListBox1.SelectedItem + RechercheResource("T0865")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If
        ' For method 7 the bounds come from Born(0) to Born(Nclas), joined by "#" with no trailing
        ' separator. With Nclas = 3 and bounds 0, 10.5, 20, 35 the line carries "0#10.5#20#35";
        ' Str writes a period as decimal mark whatever the system culture.
        If TypeDiscret = 7 Then
            BornesMacro = ""
            For Xunite = 0 To Nclas
                Select Case Xunite
                    Case 0
                        Borne = Born(Xunite)
                        BornesMacro = BornesMacro & Trim(Str(Borne)) & "#"
                    Case Nclas
                        Borne = Born(Xunite)
                        BornesMacro = BornesMacro & Trim(Str(Borne))
                    Case Else
                        BornesMacro = BornesMacro & Trim(Str(Born(Xunite))) & "#"
                End Select
            Next
            ChaineTitre = RechercheResource("T0616") & BornesMacro & RechercheResource("T0659")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        'Palette de couleurs
        PosRef = RechercheResource("T0660")
        ' Each palette button maps to a code from 1 to 20 in this fixed order of tests, not by the
        ' button numbers; the tests do not stop at a match, so the last checked button in the list
        ' decides.
        If Fform1.RadioButton35.Checked = True Then ChaineTitre = RechercheResource("T0617") & "1" & PosRef
        If Fform1.RadioButton59.Checked = True Then ChaineTitre = RechercheResource("T0617") & "2" & PosRef
        If Fform1.RadioButton56.Checked = True Then ChaineTitre = RechercheResource("T0617") & "3" & PosRef
        If Fform1.RadioButton55.Checked = True Then ChaineTitre = RechercheResource("T0617") & "4" & PosRef
        If Fform1.RadioButton60.Checked = True Then ChaineTitre = RechercheResource("T0617") & "5" & PosRef
        If Fform1.RadioButton29.Checked = True Then ChaineTitre = RechercheResource("T0617") & "6" & PosRef
        If Fform1.RadioButton36.Checked = True Then ChaineTitre = RechercheResource("T0617") & "7" & PosRef
        If Fform1.RadioButton31.Checked = True Then ChaineTitre = RechercheResource("T0617") & "8" & PosRef
        If Fform1.RadioButton33.Checked = True Then ChaineTitre = RechercheResource("T0617") & "9" & PosRef
        If Fform1.RadioButton34.Checked = True Then ChaineTitre = RechercheResource("T0617") & "10" & PosRef
        If Fform1.RadioButton58.Checked = True Then ChaineTitre = RechercheResource("T0617") & "11" & PosRef
        If Fform1.RadioButton62.Checked = True Then ChaineTitre = RechercheResource("T0617") & "12" & PosRef
        If Fform1.RadioButton61.Checked = True Then ChaineTitre = RechercheResource("T0617") & "13" & PosRef
        If Fform1.RadioButton63.Checked = True Then ChaineTitre = RechercheResource("T0617") & "14" & PosRef
        If Fform1.RadioButton57.Checked = True Then ChaineTitre = RechercheResource("T0617") & "15" & PosRef
        If Fform1.RadioButton28.Checked = True Then ChaineTitre = RechercheResource("T0617") & "16" & PosRef
        If Fform1.RadioButton30.Checked = True Then ChaineTitre = RechercheResource("T0617") & "17" & PosRef
        If Fform1.RadioButton32.Checked = True Then ChaineTitre = RechercheResource("T0617") & "18" & PosRef
        If Fform1.RadioButton27.Checked = True Then ChaineTitre = RechercheResource("T0617") & "19" & PosRef
        If Fform1.RadioButton64.Checked = True Then ChaineTitre = RechercheResource("T0617") & "20" & PosRef
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ' CheckBox1 is written as 1 when ticked and 0 otherwise.
        If Fform1.CheckBox1.Checked = True Then
            ChaineTitre = RechercheResource("T0618") & "1" & RechercheResource("T0661")
        Else
            ChaineTitre = RechercheResource("T0618") & "0" & RechercheResource("T0662")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        TexteMacro = CMDversTexteMacro("")

        TexteMacro = CMDversTexteMacro(RechercheResource("T0663"))

        ' This option and the two flags and variation block below are left out when
        ' TypeCarteEnCours is a coloured cloud, circle or line map.
        If TypeCarteEnCours <> "NuagesColores" And TypeCarteEnCours <> "CerclesColores" And TypeCarteEnCours <> "LignesColorees" Then
            Vers1234 = ""
            'Virgules 
            If Fform1.CheckBox4.Checked = True Then
                ' Vers1234 is the number, 1 to 5, of the checked RadioButton1 to RadioButton5; the
                ' line holds "1#n" when CheckBox4 is ticked and "0#1" otherwise. With none of the
                ' five checked, the line holds "1#" with an empty second field.
                If Fform1.RadioButton1.Checked = True Then Vers1234 = "1"
                If Fform1.RadioButton2.Checked = True Then Vers1234 = "2"
                If Fform1.RadioButton3.Checked = True Then Vers1234 = "3"
                If Fform1.RadioButton4.Checked = True Then Vers1234 = "4"
                If Fform1.RadioButton5.Checked = True Then Vers1234 = "5"
                ChaineTitre = RechercheResource("T0619") & "1#" & Vers1234 & RechercheResource("T0664")
            Else
                ChaineTitre = RechercheResource("T0619") & "0#1" & RechercheResource("T0665")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        ' CheckBox2 ticked gives "1#" followed by the raw, untrimmed TextBox6 text; unticked gives
        ' "0#0".
        If Fform1.CheckBox2.Checked = True Then
            ChaineTitre = RechercheResource("T0620") & "1#" & Fform1.TextBox6.Text & RechercheResource("T0666")
        Else
            ChaineTitre = RechercheResource("T0620") & "0#0" & RechercheResource("T0667")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        If TypeCarteEnCours <> "NuagesColores" And TypeCarteEnCours <> "CerclesColores" And TypeCarteEnCours <> "LignesColorees" Then
            If Fform1.CheckBox25.Checked = True Then
                ChaineTitre = RechercheResource("T0621") & "1" & RechercheResource("T0668")
            Else
                ChaineTitre = RechercheResource("T0621") & "0" & RechercheResource("T0669")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

            If Fform1.CheckBox19.Checked = True Then
                ChaineTitre = RechercheResource("T0622") & "1" & RechercheResource("T0670")
            Else
                ChaineTitre = RechercheResource("T0622") & "0" & RechercheResource("T0671")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

            TexteMacro = CMDversTexteMacro("")

            'Destockage des variations
            TexteMacro = CMDversTexteMacro(RechercheResource("T1015"))
            'Flag 
            If Fform1.CheckBox41.Checked = True Then
                ' CheckBox41 sets the first field of the variation block to 1 or 0.
                ChaineTitre = RechercheResource("T1007") & "1" & RechercheResource("T1005")
            Else
                ChaineTitre = RechercheResource("T1007") & "0" & RechercheResource("T1006")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            'BIP
            If Fform1.RadioButton87.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "1" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton88.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "2" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton89.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "3" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton90.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "4" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton91.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "5" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton92.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "6" & RechercheResource("T1014")
            ElseIf Fform1.RadioButton93.Checked = True Then
                ChaineTitre = RechercheResource("T1010") & "7" & RechercheResource("T1014")
            Else
                ' With none of RadioButton87 to RadioButton93 checked, code 1 is written, the same
                ' code as the first button.
                ChaineTitre = RechercheResource("T1010") & "1" & RechercheResource("T1014")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            'Ton 
            If Fform1.CheckBox42.Checked = True Then
                ChaineTitre = RechercheResource("T1011") & "1" & RechercheResource("T1012")
            Else
                ChaineTitre = RechercheResource("T1011") & "0" & RechercheResource("T1013")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            'Duree 
            ChaineTitre = RechercheResource("T1016") & Fform1.NumericUpDown25.Value.ToString & RechercheResource("T1017")
            ' NumericUpDown25 and TrackBar2 are written as the plain ToString text of their
            ' values.
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            'Fenetre
            ChaineTitre = RechercheResource("T1018") & Fform1.TrackBar2.Value.ToString & RechercheResource("T1019")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        TexteMacro = CMDversTexteMacro("")

        'Fichier habillage
        If TypeCarteEnCours = "Choro_VariableRapport" Then
            ' The dressing block, CheckBox3 flag and map recall are added only for a standalone
            ' ratio choropleth; in the combined writers the symbol writer that runs afterwards
            ' adds them.
            HabillageMacro()
            If Fform1.CheckBox3.Checked = True Then
                ChaineTitre = RechercheResource("T0640") & "1" & RechercheResource("T0674")
            Else
                ChaineTitre = RechercheResource("T0640") & "0" & RechercheResource("T0675")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

            TexteMacro = CMDversTexteMacro("")

            'Rappeler la carte que l'on habille
            TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
            If Len(FichierCarteMacro) > 0 Then
                ChaineTitre = RechercheResource("T0641") & FichierCarteMacro & RechercheResource("T0677")
                ' The recall line is appended only if that exact line is not already somewhere in
                ' TexteMacro, which keeps it from appearing twice.
                If InStr(1, TexteMacro, ChaineTitre) = 0 Then TexteMacro = CMDversTexteMacro(ChaineTitre)
            Else
                ChaineTitre = RechercheResource("T0641") & "0" & RechercheResource("T0678")
                If InStr(1, TexteMacro, ChaineTitre) = 0 Then TexteMacro = CMDversTexteMacro(ChaineTitre)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the choropleth section for a nominal variable: the colour of each modality, the full
    ''' list of modalities, the checked ones numbered in order, and some display flags. As a
    ''' standalone "Choro_VariableNominale" map it adds the header first and, at the end, the
    ''' dressing block, colour range file and map recall; for other map types it returns before
    ''' those. Errors are shown in a message box and clear the ListBox4 selection.
    ''' </summary>
    Public Sub EcrireCMD_CHORO_Nominale()
        Dim ChaineTitre As String
        Dim ValNum As Double
        Dim Obj As Object
        Dim TextBoxSymboleCoul, NomModalite As String
        Dim Controle As Boolean
        Dim PosGauche, IndexModalite, NumModalite As Long
        Dim ObjNom As Object

        Try

            'ecriture du fichier macro 
            If TypeCarteEnCours = "Choro_VariableNominale" Then
                EcrireEnTetesMacro()
                TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
                ChaineTitre = RechercheResource("T0606") & RechercheResource("T0652")
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                TexteMacro = CMDversTexteMacro("")
                TexteMacro = CMDversTexteMacro(RechercheResource("T0679"))
                ChaineTitre = RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & "'Nom de la variable nominale à cartographier"
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                ChaineTitre = RechercheResource("T0655")
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                EcrireListeVariablesMacro(TexteMacro, "couleurs")
                ChaineTitre = RechercheResource("T0656")
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                EcrireListeVariablesMacro2(TexteMacro, "couleurs")
                TexteMacro = CMDversTexteMacro("")
            End If
            TexteMacro = CMDversTexteMacro(RechercheResource("T0680"))

            'Enregistrer les correspondances COULEURS/MODALITES
            Controle = False
            ' Panel1 is read as pairs: each odd-numbered control carries a modality text and the
            ' next even-numbered control carries its colour. Controle ensures a colour line is
            ' written only after its text has been read.
            ValNum = 0
            Obj = Fform1.Panel1.Controls
            For Each ObjCtrl In Obj
                ValNum += 1
                ' Tests for an odd position: for ValNum = 3, 3 / 2 is 1.5 while 3 \ 2 is 1, so
                ' they differ; for 4 both give 2.
                If ValNum / 2 <> ValNum \ 2 Then
                    TextBoxSymboleCoul = ObjCtrl.text.ToString
                    ChaineTitre = RechercheResource("T0623") & TextBoxSymboleCoul & "#"
                    Controle = True
                Else
                    If Controle = True Then
                        ' Color.ToString yields text like "Color [Red]"; the code keeps what
                        ' follows "[" and drops the final "]", giving "Red", which
                        ' NomCouleurVersNumero turns into "1". A colour without a known name gives
                        ' text that matches no table entry and also becomes "1".
                        TextBoxSymboleCoul = ObjCtrl.backcolor.ToString
                        PosGauche = InStr(1, TextBoxSymboleCoul, "[")
                        TextBoxSymboleCoul = Mid(TextBoxSymboleCoul, PosGauche + 1)
                        TextBoxSymboleCoul = Mid(TextBoxSymboleCoul, 1, Len(TextBoxSymboleCoul) - 1)
                        TextBoxSymboleCoul = NomCouleurVersNumero(TextBoxSymboleCoul)
                        ChaineTitre = ChaineTitre & TextBoxSymboleCoul
                        TexteMacro = CMDversTexteMacro(ChaineTitre)
                        Controle = False
                    End If
                End If
            Next

            TexteMacro = CMDversTexteMacro("")
            TextBoxSymboleCoul = RechercheResource("T0774") & Fform1.ListBox1.SelectedItem.ToString
            ChaineTitre = TextBoxSymboleCoul
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ' Every modality in CheckedListBox3, checked or not, is written as a comment line
            ' starting with an apostrophe.
            For IndexModalite = 0 To Fform1.CheckedListBox3.Items.Count - 1
                TextBoxSymboleCoul = "'" & Fform1.CheckedListBox3.Items(IndexModalite).ToString
                ChaineTitre = TextBoxSymboleCoul
                TexteMacro = CMDversTexteMacro(ChaineTitre)
            Next
            TextBoxSymboleCoul = RechercheResource("T0775")
            ChaineTitre = TextBoxSymboleCoul
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ' The count of checked modalities comes first, then each checked modality with its
            ' rank: 1 for the first checked one, 2 for the next, in list order.
            ObjNom = Fform1.CheckedListBox3.CheckedItems
            TextBoxSymboleCoul = RechercheResource("T0776") & ObjNom.Count.ToString
            ChaineTitre = TextBoxSymboleCoul
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            NumModalite = 0
            For Each ModaliteNomTxt In ObjNom
                NumModalite += 1
                NomModalite = ModaliteNomTxt.ToString
                TextBoxSymboleCoul = RechercheResource("T0777") & NomModalite & RechercheResource("T0778") & NumModalite.ToString
                ChaineTitre = TextBoxSymboleCoul
                TexteMacro = CMDversTexteMacro(ChaineTitre)
            Next

            TexteMacro = CMDversTexteMacro("")

            ' CheckBox26 and RadioButton65 are skipped for coloured clouds and circles;
            ' RadioButton65 checked writes 0, otherwise 1.
            If TypeCarteEnCours <> "NuagesColores" And TypeCarteEnCours <> "CerclesColores" Then
                If Fform1.CheckBox26.Checked = True Then
                    ChaineTitre = RechercheResource("T0621") & "1" & RechercheResource("T0668")
                Else
                    ChaineTitre = RechercheResource("T0621") & "0" & RechercheResource("T0669")
                End If
                TexteMacro = CMDversTexteMacro(ChaineTitre)

                If Fform1.RadioButton65.Checked = True Then
                    ChaineTitre = RechercheResource("T0738") & "0" & RechercheResource("T0739")
                Else
                    ChaineTitre = RechercheResource("T0738") & "1" & RechercheResource("T0740")
                End If
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                TexteMacro = CMDversTexteMacro("")
            End If

            ' For any other map type the caller's symbol writer adds the dressing block and map
            ' recall, so this method stops here.
            If Not TypeCarteEnCours = "Choro_VariableNominale" Then Exit Sub

            HabillageMacro()
            If Fform1.CheckBox3.Checked = True Then
                ChaineTitre = RechercheResource("T0640") & "1" & RechercheResource("T0674")
            Else
                ChaineTitre = RechercheResource("T0640") & "0" & RechercheResource("T0675")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

            TexteMacro = CMDversTexteMacro("")

            ChaineTitre = RechercheResource("T0741")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            'Gamme de couleurs
            If YaNouvelleGammeCouleursDiscretes = True Then
                ' When a new discrete colour range was loaded, its file and sheet go out as
                ' "file#sheet"; otherwise "0#0".
                ChaineTitre = RechercheResource("T0742") & FichierCouleursDiscretes & "#" & NomFeuilleCouleursModal
            Else
                ChaineTitre = RechercheResource("T0742") & "0#0"
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

            TexteMacro = CMDversTexteMacro("")

            'Rappeler la carte que l'on habille
            TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
            If Len(FichierCarteMacro) > 0 Then
                ChaineTitre = RechercheResource("T0641") & FichierCarteMacro & RechercheResource("T0677")
            Else
                ChaineTitre = RechercheResource("T0641") & "0" & RechercheResource("T0678")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)

        Catch ex As Exception
            Dim ec As String
            ec = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ec, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
            Fform1.ListBox4.SelectedItems.Clear()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the proportional circle section. For a standalone "Cercles" map it first writes the
    ''' header, a map-type line (a different one, carrying NumericUpDown23, when YaGrillePoints is
    ''' set) and the symbol variable list. Then come the CarteIdentMacro string, NumericUpDown3, the
    ''' CheckBox21 and CheckBox22 pairs, sorted maxima, panel positions, fixed legend circles,
    ''' dressing and map recall. Positions are 1-based indexes of the checked control in Panel8,
    ''' Panel9 and Panel11.
    ''' </summary>
    Public Sub EcrireCMD_CERCLES()
        Dim ChaineTitre, CerclesFixeLeg As String
        Dim Obj As Object
        Dim PosEffectif As Long
        Dim RangPosLegendeDansFrame As Integer

        'Fichier Macro
        ChaineTitre = ""
        If TypeCarteEnCours = "Cercles" Then
            EcrireEnTetesMacro()
            'Macro pour les grilles de carroyage
            If YaGrillePoints = True Then
                TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
                TexteMacro = CMDversTexteMacro(RechercheResource("T0855") & Fform1.NumericUpDown23.Value.ToString & RechercheResource("T0856"))
                ChaineTitre = RechercheResource("T0845") & RechercheResource("T0846")
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                TexteMacro = CMDversTexteMacro("")
            Else
                TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
                ChaineTitre = RechercheResource("T0607") & RechercheResource("T0681")
                TexteMacro = CMDversTexteMacro(ChaineTitre)
                TexteMacro = CMDversTexteMacro("")
            End If

            TexteMacro = CMDversTexteMacro(RechercheResource("T0682"))
            ChaineTitre = RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ChaineTitre = RechercheResource("T0684")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            ChaineTitre = RechercheResource("T0685")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")
        End If

        If TypeCarteEnCours <> "CerclesColores" Then
            ' Not written for "CerclesColores": the CarteIdentMacro string and the RadioButton51
            ' choice, where checked gives 0 and unchecked 1.
            ChaineTitre = RechercheResource("T0625") & CarteIdentMacro()
            TexteMacro = CMDversTexteMacro(ChaineTitre & RechercheResource("T0686"))
            TexteMacro = CMDversTexteMacro("")
            If Fform1.RadioButton51.Checked = True Then
                ChaineTitre = RechercheResource("T0626") & "0" & RechercheResource("T0687")
            Else
                ChaineTitre = RechercheResource("T0626") & "1" & RechercheResource("T0688")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
        End If

        TexteMacro = CMDversTexteMacro(RechercheResource("T0689"))
        ChaineTitre = RechercheResource("T0627") & Fform1.NumericUpDown3.Value.ToString & RechercheResource("T0690")
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        ' Unticked CheckBox21 writes "0#-1", while unticked CheckBox22 below writes "0#0"; each
        ' ticked box writes "1#" followed by its trimmed text.
        If Fform1.CheckBox21.Checked = True Then
            ChaineTitre = RechercheResource("T0628") & "1#" & Trim(Fform1.TextBox12.Text) & RechercheResource("T0691")
        Else
            ChaineTitre = RechercheResource("T0628") & "0#-1" & RechercheResource("T0692")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        If Fform1.CheckBox22.Checked = True Then
            ChaineTitre = RechercheResource("T0629") & "1#" & Trim(Fform1.TextBox13.Text) & RechercheResource("T0693")
        Else
            ChaineTitre = RechercheResource("T0629") & "0#0" & RechercheResource("T0694")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        ChaineTitre = RechercheResource("T0695")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        EcrireMaximumsMacro(TexteMacro)
        TexteMacro = CMDversTexteMacro("")

        'On enregistre la position de la légende du cercle avec effectifs (pour positionnement automatique)
        TexteMacro = CMDversTexteMacro(RechercheResource("T0696"))
        ' The Panel8 position is skipped for "CerclesColores", while the Panel9 position below is
        ' written for every map type. Counting works as in the line writer: with nothing checked
        ' the value equals the control count.
        If TypeCarteEnCours <> "CerclesColores" Then
            Obj = Fform1.Panel8.Controls
            PosEffectif = 0
            For Each Obj3 In Obj
                PosEffectif += 1
                If Obj3.checked = True Then Exit For
            Next
            ChaineTitre = RechercheResource("T0630") & PosEffectif.ToString & RechercheResource("T0697")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        Obj = Fform1.Panel9.Controls
        PosEffectif = 0
        For Each Obj3 In Obj
            PosEffectif += 1
            If Obj3.checked = True Then Exit For
        Next
        ChaineTitre = RechercheResource("T0631") & PosEffectif.ToString & RechercheResource("T0698")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        TexteMacro = CMDversTexteMacro("")

        TexteMacro = CMDversTexteMacro(RechercheResource("T0699"))
        CerclesFixeLeg = RechercherCerclesLegende()
        ChaineTitre = RechercheResource("T0632") & CerclesFixeLeg & RechercheResource("T0700")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        TexteMacro = CMDversTexteMacro("")

        'Fichier habillage
        HabillageMacro()
        ' For "Choro+Cercles" no legend colour line is written. Otherwise the Panel11 position is
        ' written only when NomCalqueHabillageClic is set and some control is checked; if either
        ' condition fails, "0" is written.
        If TypeCarteEnCours <> "Choro+Cercles" Then
            Obj = Fform1.Panel11.Controls
            PosEffectif = 0
            RangPosLegendeDansFrame = 0
            For Each Obj3 In Obj
                PosEffectif += 1
                If Obj3.checked = True Then
                    RangPosLegendeDansFrame = PosEffectif
                    Exit For
                End If
            Next
            If Len(NomCalqueHabillageClic) > 0 And RangPosLegendeDansFrame > 0 Then
                ChaineTitre = RechercheResource("T0639") & PosEffectif.ToString & RechercheResource("T0701")
            Else
                ChaineTitre = RechercheResource("T0639") & "0" & RechercheResource("T0702")
            End If
            TexteMacro = CMDversTexteMacro(ChaineTitre)
        End If

        If Fform1.CheckBox3.Checked = True Then
            ChaineTitre = RechercheResource("T0640") & "1" & RechercheResource("T0674")
        Else
            ChaineTitre = RechercheResource("T0640") & "0" & RechercheResource("T0675")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        TexteMacro = CMDversTexteMacro("")

        'Rappeler la carte que l'on habille
        TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
        If Len(FichierCarteMacro) > 0 Then
            ChaineTitre = RechercheResource("T0641") & FichierCarteMacro & RechercheResource("T0677")
        Else
            ChaineTitre = RechercheResource("T0641") & "0" & RechercheResource("T0678")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

    End Sub

    ''' <summary>
    ''' Writes a complete coloured-circle macro. With YaGrillePoints set the map-type line carries
    ''' NumericUpDown23; otherwise a different type line is used. After the colour and symbol
    ''' variable lists, the choropleth writer for the colour variable's type and then
    ''' EcrireCMD_CERCLES add their sections; any exception shows the error, clears the ListBox4
    ''' selection and stops.
    ''' </summary>
    Public Sub EcrireCMD_CERCLES_COLORES()

        'Ecrire un fichier macro 
        Try
            EcrireEnTetesMacro()
            'Macro pour les grilles de carroyage
            If YaGrillePoints = True Then
                TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
                TexteMacro = CMDversTexteMacro(RechercheResource("T0855") & Fform1.NumericUpDown23.Value.ToString & RechercheResource("T0856"))
                TexteMacro = CMDversTexteMacro(RechercheResource("T0857") & RechercheResource("T0858"))
                TexteMacro = CMDversTexteMacro("")
            Else
                TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
                TexteMacro = CMDversTexteMacro(RechercheResource("T0610") & RechercheResource("T0716"))
                TexteMacro = CMDversTexteMacro("")
            End If
            TexteMacro = CMDversTexteMacro(RechercheResource("T0713"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("T0654"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0655"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0656"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0684"))
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0685"))
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")

            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport" : EcrireCMD_CHORO_Rapport()
                Case "TypeNominal" : EcrireCMD_CHORO_Nominale()
            End Select

            ' EcrireCMD_CERCLES rewrites the header only when TypeCarteEnCours is "Cercles", so
            ' with any other type the lines above are kept.
            EcrireCMD_CERCLES()

        Catch ex As Exception
            Dim ec As String
            ec = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ec, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
            Fform1.ListBox4.SelectedItems.Clear()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the cloud section. A standalone "Nuages" map also gets the header, the symbol
    ''' variable list and the Panel16 and Panel15 positions; other map types get only the TextBox
    ''' and NumericUpDown4 settings, maxima, dressing, CheckBox3 and map recall.
    ''' </summary>
    Public Sub EcrireCMD_NUAGES()
        Dim ChaineTitre As String
        Dim Obj, Obj2 As Object
        Dim PosEffectif As Long

        'Fichier Macro
        ChaineTitre = ""
        If TypeCarteEnCours = "Nuages" Then
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            ChaineTitre = RechercheResource("T0608") & RechercheResource("T0703")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0682"))
            ChaineTitre = RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            ChaineTitre = RechercheResource("T0684")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            ChaineTitre = RechercheResource("T0685")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")
        End If
        ' TextBox2 and TextBox1 are copied as raw text and NumericUpDown4 as its value, so the
        ' reader receives them exactly as entered.
        TexteMacro = CMDversTexteMacro(RechercheResource("T0704"))
        ChaineTitre = RechercheResource("T0633") & Fform1.TextBox2.Text & RechercheResource("T0705")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ChaineTitre = RechercheResource("T0634") & Fform1.TextBox1.Text & RechercheResource("T0706")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ChaineTitre = RechercheResource("T0635") & Fform1.NumericUpDown4.Value.ToString & RechercheResource("T0707")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        ChaineTitre = RechercheResource("T0708")
        TexteMacro = CMDversTexteMacro(ChaineTitre)
        EcrireMaximumsMacro(TexteMacro)
        TexteMacro = CMDversTexteMacro("")

        If TypeCarteEnCours = "Nuages" Then
            TexteMacro = CMDversTexteMacro(RechercheResource("T0709"))
            ' Both the Panel16 and Panel15 positions are 1-based and equal the control count when
            ' nothing is checked.
            Obj = Fform1.Panel16.Controls
            PosEffectif = 0
            For Each Obj3 In Obj
                PosEffectif += 1
                If Obj3.checked = True Then Exit For
            Next
            ChaineTitre = RechercheResource("T0636") & PosEffectif.ToString & RechercheResource("T0710")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
        End If
        'Fichier habillage
        If TypeCarteEnCours = "Nuages" Then
            TexteMacro = CMDversTexteMacro(RechercheResource("T0711"))
            Obj2 = Fform1.Panel15.Controls
            PosEffectif = 0
            For Each Obj3 In Obj2
                PosEffectif += 1
                If Obj3.checked = True Then Exit For
            Next
            ChaineTitre = RechercheResource("T0637") & PosEffectif.ToString & RechercheResource("T0712")
            TexteMacro = CMDversTexteMacro(ChaineTitre)
            TexteMacro = CMDversTexteMacro("")
        End If
        ' Unlike the circle and line writers, no Panel11 legend colour line follows the dressing
        ' block here.
        HabillageMacro()
        If Fform1.CheckBox3.Checked = True Then
            ChaineTitre = RechercheResource("T0640") & "1" & RechercheResource("T0674")
        Else
            ChaineTitre = RechercheResource("T0640") & "0" & RechercheResource("T0675")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

        TexteMacro = CMDversTexteMacro("")

        'Rappeler la carte que l'on habille
        TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
        If Len(FichierCarteMacro) > 0 Then
            ChaineTitre = RechercheResource("T0641") & FichierCarteMacro & RechercheResource("T0677")
        Else
            ChaineTitre = RechercheResource("T0641") & "0" & RechercheResource("T0678")
        End If
        TexteMacro = CMDversTexteMacro(ChaineTitre)

    End Sub

    ''' <summary>
    ''' Writes a complete coloured-cloud macro: header, colour and symbol variable lists, the
    ''' choropleth section for the colour variable's type, an extra blank line, then the cloud
    ''' section; errors are reported and clear the ListBox4 selection.
    ''' </summary>
    Public Sub EcrireCMD_NUAGES_COLORES()
        'Ecrire un fichier macro 
        Try
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0611") & RechercheResource("T0715"))
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0713"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("T0654"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0655"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0656"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0684"))
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0685"))
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")

            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport" : EcrireCMD_CHORO_Rapport()
                Case "TypeNominal" : EcrireCMD_CHORO_Nominale()
            End Select
            TexteMacro = CMDversTexteMacro("")

            EcrireCMD_NUAGES()
        Catch ex As Exception
            Dim ec As String
            ec = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ec, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
            Fform1.ListBox4.SelectedItems.Clear()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes a complete choropleth-with-circles macro in the same order as the coloured-circle
    ''' writer but with its own map-type line and no grid case; when TypeCarteEnCours is
    ''' "Choro+Cercles", EcrireCMD_CERCLES leaves out the legend colour line.
    ''' </summary>
    Public Sub EcrireCMD_CHORO_CERCLES()
        'Ecrire un fichier macro 

        Try
            EcrireEnTetesMacro()
            TexteMacro = CMDversTexteMacro(RechercheResource("T0651"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0609") & RechercheResource("T0714"))
            TexteMacro = CMDversTexteMacro("")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0713"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0612") & Fform1.ListBox1.SelectedItem.ToString & RechercheResource("T0654"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0655"))
            EcrireListeVariablesMacro(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0656"))
            EcrireListeVariablesMacro2(TexteMacro, "couleurs")
            TexteMacro = CMDversTexteMacro("")

            TexteMacro = CMDversTexteMacro(RechercheResource("T0624") & Fform1.ListBox4.SelectedItem.ToString & RechercheResource("T0683"))
            TexteMacro = CMDversTexteMacro(RechercheResource("T0684"))
            EcrireListeVariablesMacro(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro(RechercheResource("T0685"))
            EcrireListeVariablesMacro2(TexteMacro, "symboles")
            TexteMacro = CMDversTexteMacro("")

            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport" : EcrireCMD_CHORO_Rapport()
                Case "TypeNominal" : EcrireCMD_CHORO_Nominale()
            End Select
            EcrireCMD_CERCLES()

        Catch ex As Exception
            Dim ec As String
            ec = RechercheResource("T0808") & vbCrLf & ex.Message & vbCrLf & vbCrLf & RechercheResource("T0177")
            MsgBox(ec, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Rennodex")
            Fform1.ListBox4.SelectedItems.Clear()
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Turns a colour name into its position in a fixed table of 139 names, indexes 0 to 138,
    ''' returned as text without the leading space Str adds. Matching ignores case because both
    ''' sides are upper-cased.
    ''' </summary>
    Private Function NomCouleurVersNumero(ByVal NomCouleur As String) As String
        Dim i As Long
        Dim ListeCouleurs(138) As String
        NomCouleur = UCase(NomCouleur)
        'charger le tableau avec les noms des couleurs
        ListeCouleurs(0) = "LightGray"
        ListeCouleurs(1) = "Red"
        ListeCouleurs(2) = "Blue"
        ListeCouleurs(3) = "Lime"
        ListeCouleurs(4) = "Yellow"
        ListeCouleurs(5) = "LightPink"
        ListeCouleurs(6) = "LightSkyBlue"
        ListeCouleurs(7) = "GreenYellow"
        ListeCouleurs(8) = "LightCyan"
        ListeCouleurs(9) = "Brown"
        ListeCouleurs(10) = "DarkBlue"
        ListeCouleurs(11) = "DarkGreen"
        ListeCouleurs(12) = "WhiteSmoke"
        ListeCouleurs(13) = "SandyBrown"
        ListeCouleurs(14) = "MediumTurquoise"
        ListeCouleurs(15) = "LightGreen"
        ListeCouleurs(16) = "MistyRose"
        ListeCouleurs(17) = "DodgerBlue"
        ListeCouleurs(18) = "Peru"
        ListeCouleurs(19) = "Orchid"
        ListeCouleurs(20) = "Moccasin"
        ListeCouleurs(21) = "MediumSlateBlue"
        ListeCouleurs(22) = "Gold"
        ListeCouleurs(23) = "SlateGray"
        ListeCouleurs(24) = "OliveDrab"
        ListeCouleurs(25) = "DarkCyan"
        ListeCouleurs(26) = "Fuchsia"
        ListeCouleurs(27) = "DarkOrchid"
        ListeCouleurs(28) = "Tomato"
        ListeCouleurs(29) = "DarkSlateBlue"
        ListeCouleurs(30) = "HotPink"
        ListeCouleurs(31) = "DarkSlateGray"
        ListeCouleurs(32) = "DimGray"
        ListeCouleurs(33) = "LightSlateGray"
        ListeCouleurs(34) = "Gray"
        ListeCouleurs(35) = "DarkGray"
        ListeCouleurs(36) = "Silver"
        ListeCouleurs(37) = "Gainsboro"
        ListeCouleurs(38) = "GhostWhite"
        ListeCouleurs(39) = "Black"
        ListeCouleurs(40) = "MidnightBlue"
        ListeCouleurs(41) = "Navy"
        ListeCouleurs(42) = "MediumBlue"
        ListeCouleurs(43) = "RoyalBlue"
        ListeCouleurs(44) = "CornflowerBlue"
        ListeCouleurs(45) = "DeepSkyBlue"
        ListeCouleurs(46) = "SteelBlue"
        ListeCouleurs(47) = "LightSteelBlue"
        ListeCouleurs(48) = "SkyBlue"
        ListeCouleurs(49) = "LightSkyBlue"
        ListeCouleurs(50) = "PowderBlue"
        ListeCouleurs(51) = "PaleTurquoise"
        ListeCouleurs(52) = "Aqua"
        ListeCouleurs(53) = "Cyan"
        ListeCouleurs(54) = "Turquoise"
        ListeCouleurs(55) = "Azure"
        ListeCouleurs(56) = "MintCream"
        ListeCouleurs(57) = "AliceBlue"
        ListeCouleurs(58) = "Teal"
        ListeCouleurs(59) = "CadetBlue"
        ListeCouleurs(60) = "DarkTurquoise"
        ListeCouleurs(61) = "MediumAquamarine"
        ListeCouleurs(62) = "Aquamarine"
        ListeCouleurs(63) = "HoneyDew"
        ListeCouleurs(64) = "LightSeaGreen"
        ListeCouleurs(65) = "Green"
        ListeCouleurs(66) = "ForestGreen"
        ListeCouleurs(67) = "SeaGreen"
        ListeCouleurs(68) = "MediumSeaGreen"
        ListeCouleurs(69) = "LimeGreen"
        ListeCouleurs(70) = "MediumSpringGreen"
        ListeCouleurs(71) = "SpringGreen"
        ListeCouleurs(72) = "LawnGreen"
        ListeCouleurs(73) = "Chartreuse"
        ListeCouleurs(74) = "PaleGreen"
        ListeCouleurs(75) = "YellowGreen"
        ListeCouleurs(76) = "DarkOliveGreen"
        ListeCouleurs(77) = "DarkSeaGreen"
        ListeCouleurs(78) = "Olive"
        ListeCouleurs(79) = "DarkKhaki"
        ListeCouleurs(80) = "Khaki"
        ListeCouleurs(81) = "PaleGoldenrod"
        ListeCouleurs(82) = "Beige"
        ListeCouleurs(83) = "Indigo"
        ListeCouleurs(84) = "SlateBlue"
        ListeCouleurs(85) = "Purple"
        ListeCouleurs(86) = "DarkMagenta"
        ListeCouleurs(87) = "DarkViolet"
        ListeCouleurs(88) = "BlueViolet"
        ListeCouleurs(89) = "MediumPurple"
        ListeCouleurs(90) = "Plum"
        ListeCouleurs(91) = "Lavender"
        ListeCouleurs(92) = "MediumOrchid"
        ListeCouleurs(93) = "Violet"
        ListeCouleurs(94) = "Magenta"
        ListeCouleurs(95) = "MediumVioletRed"
        ListeCouleurs(96) = "PaleVioletRed"
        ListeCouleurs(97) = "DeepPink"
        ListeCouleurs(98) = "Pink"
        ListeCouleurs(99) = "Thistle"
        ListeCouleurs(100) = "LavenderBlush"
        ListeCouleurs(101) = "SeaShell"
        ListeCouleurs(102) = "DarkRed"
        ListeCouleurs(103) = "FireBrick"
        ListeCouleurs(104) = "SaddleBrown"
        ListeCouleurs(105) = "Sienna"
        ListeCouleurs(106) = "IndianRed"
        ListeCouleurs(107) = "Chocolate"
        ListeCouleurs(108) = "DarkGoldenrod"
        ListeCouleurs(109) = "Goldenrod"
        ListeCouleurs(110) = "Wheat"
        ListeCouleurs(111) = "BurlyWood"
        ListeCouleurs(112) = "Tan"
        ListeCouleurs(113) = "RosyBrown"
        ListeCouleurs(114) = "Coral"
        ListeCouleurs(115) = "DarkOrange"
        ListeCouleurs(116) = "Orange"
        ListeCouleurs(117) = "Crimson"
        ListeCouleurs(118) = "OrangeRed"
        ListeCouleurs(119) = "LightCoral"
        ListeCouleurs(120) = "DarkSalmon"
        ListeCouleurs(121) = "Salmon"
        ListeCouleurs(122) = "LightSalmon"
        ListeCouleurs(123) = "PeachPuff"
        ListeCouleurs(124) = "NavajoWhite"
        ListeCouleurs(125) = "Bisque"
        ListeCouleurs(126) = "BlanchedAlmond"
        ListeCouleurs(127) = "PapayaWhip"
        ListeCouleurs(128) = "AntiqueWhite"
        ListeCouleurs(129) = "Linen"
        ListeCouleurs(130) = "OldLace"
        ListeCouleurs(131) = "LemonChiffon"
        ListeCouleurs(132) = "Cornsilk"
        ListeCouleurs(133) = "LightYellow"
        ListeCouleurs(134) = "Ivory"
        ListeCouleurs(135) = "FloralWhite"
        ListeCouleurs(136) = "Snow"
        ListeCouleurs(137) = "LightGoldenrodYellow"
        ListeCouleurs(138) = "White"


        ' Default result for a name not in the table: Str(1) is " 1", and Mid from position 2
        ' gives "1".
        NomCouleurVersNumero = Mid(Str(1), 2)

        ' The first match wins, so a name listed twice, such as LightSkyBlue at 6 and 49, returns
        ' the lower index, "6".
        For i = 0 To 138
            If NomCouleur = UCase(ListeCouleurs(i)) Then
                NomCouleurVersNumero = Mid(Str(i), 2)
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Writes a header resource and then the symbol (ListBox4) or colour (ListBox1) variables as
    ''' comment lines. Each entry is "[position][rank]name" followed by three spaces, position being
    ''' 1-based in the list box and rank coming from RangVariableDansFichierMacro. The ByRef
    ''' TexteMacro parameter hides the shared name, so results go back through the argument that
    ''' callers pass.
    ''' </summary>
    Private Sub EcrireListeVariablesMacro(ByRef TexteMacro As String, ByVal TypeVarMacro As String)
        Dim ChaineVariable, CMD, IndexVar As String
        Dim i As Long

        CMD = "'"
        Select Case TypeVarMacro
            Case "symboles"
                ChaineVariable = RechercheResource("T0717")
                TexteMacro = CMDversTexteMacro(ChaineVariable)
                For i = 0 To Fform1.ListBox4.Items.Count - 1
                    ChaineVariable = Fform1.ListBox4.Items(i).ToString
                    IndexVar = Str(i + 1)
                    IndexVar = Trim(IndexVar)
                    ' The length test runs before appending, so a line is flushed once it has
                    ' reached 80 characters and may itself be longer than 80. Example: "'[1][3]POP
                    ' [2][X]AREA   " stays open and keeps growing until it reaches 80 characters.
                    If Len(CMD) < 80 Then
                        CMD = CMD & "[" & IndexVar & "][" & RangVariableDansFichierMacro(ChaineVariable) & "]" & ChaineVariable & "   "
                    Else
                        TexteMacro = CMDversTexteMacro(CMD)
                        CMD = "'"
                        CMD = CMD & "[" & IndexVar & "][" & RangVariableDansFichierMacro(ChaineVariable) & "]" & ChaineVariable & "   "
                    End If
                Next

            Case "couleurs"
                ChaineVariable = RechercheResource("T0718")
                TexteMacro = CMDversTexteMacro(ChaineVariable)
                For i = 0 To Fform1.ListBox1.Items.Count - 1
                    ChaineVariable = Fform1.ListBox1.Items(i).ToString
                    IndexVar = Str(i + 1)
                    IndexVar = Trim(IndexVar)
                    If Len(CMD) < 80 Then
                        CMD = CMD & "[" & IndexVar & "][" & RangVariableDansFichierMacro(ChaineVariable) & "]" & ChaineVariable & "   "
                    Else
                        TexteMacro = CMDversTexteMacro(CMD)
                        CMD = "'"
                        CMD = CMD & "[" & IndexVar & "][" & RangVariableDansFichierMacro(ChaineVariable) & "]" & ChaineVariable & "   "
                    End If
                Next

        End Select
        ' CMD starts with "'", so the last partial line is written even when the list box is
        ' empty, as a lone apostrophe.
        If Len(CMD) > 0 Then TexteMacro = CMDversTexteMacro(CMD)
    End Sub

    ''' <summary>
    ''' Writes all symbol or colour variable names on one comment line joined by "&amp;", such as
    ''' "'POP&amp;AREA&amp;DENS", after cutting the trailing "&amp;". With an empty list, cutting
    ''' the last character of "'" leaves an empty string, and that is what gets written.
    ''' </summary>
    Private Sub EcrireListeVariablesMacro2(ByRef TexteMacro As String, ByVal TypeVarMacro As String)
        'ecriture des variables sous la forme VAR&VAR&VAR ... pour possibilité d'ajout de variables dans Rennodex
        Dim ChaineVariable, CMD As String
        Dim i, pos As Long

        CMD = "'"
        Select Case TypeVarMacro
            Case "symboles"
                For i = 0 To Fform1.ListBox4.Items.Count - 1
                    ChaineVariable = Fform1.ListBox4.Items(i).ToString
                    CMD = CMD & ChaineVariable & "&"
                Next

            Case "couleurs"
                For i = 0 To Fform1.ListBox1.Items.Count - 1
                    ChaineVariable = Fform1.ListBox1.Items(i).ToString
                    CMD = CMD & ChaineVariable & "&"
                Next

        End Select
        'pb avec ancienne macro BILAN en CerclesSimples
        pos = Len(CMD)
        If Len(pos) > 0 Then
            CMD = Mid(CMD, 1, pos - 1)
            TexteMacro = CMDversTexteMacro(CMD)
        End If
    End Sub

    ''' <summary>
    ''' Packs four checkbox states and two values into one "#"-separated string: CheckBox34,
    ''' CheckBox27, CheckBox28 and CheckBox29 as 1 or 0, then NumericUpDown17, then TextBox15 or,
    ''' when it is empty, TrackBar1.Minimum. Example: "1#0#0#1#3#50".
    ''' </summary>
    Private Function CarteIdentMacro() As String
        Dim Valeur As String
        Valeur = ""
        If Fform1.CheckBox34.CheckState = CheckState.Checked Then Valeur = "1#" Else Valeur = "0#"
        If Fform1.CheckBox27.CheckState = CheckState.Checked Then Valeur = Valeur & "1#" Else Valeur = Valeur & "0#"
        If Fform1.CheckBox28.CheckState = CheckState.Checked Then Valeur = Valeur & "1#" Else Valeur = Valeur & "0#"
        If Fform1.CheckBox29.CheckState = CheckState.Checked Then Valeur = Valeur & "1#" Else Valeur = Valeur & "0#"
        Valeur = Valeur & Trim(Fform1.NumericUpDown17.Value.ToString) & "#"
        If Fform1.TextBox15.Text = "" Then
            Valeur = Valeur & Fform1.TrackBar1.Minimum.ToString
        Else
            Valeur = Valeur & Fform1.TextBox15.Text
        End If
        CarteIdentMacro = Valeur
    End Function

    ''' <summary>
    ''' Writes one comment line per ListBox4 variable with its rounded maximum, sorted from largest
    ''' to smallest and right-aligned on the number. ValeurMaxSymbole is called with each list
    ''' position, which it maps to a statistics column through PositionsVarCercle.
    ''' </summary>
    Private Sub EcrireMaximumsMacro(ByRef TexteMacro As String)
        Dim Nbre, i, PositionBlanc, PosSeparateur As Long
        Dim Chaine, TexteAvecEspaceDevant, NomVariable As String
        Dim Valeurs() As Double
        Dim VarNames() As String

        Nbre = Fform1.ListBox4.Items.Count
        ' Both arrays get Nbre + 1 slots; the extra last slot keeps 0 and no name, and takes part
        ' in the sort.
        ReDim Valeurs(Nbre)
        ReDim VarNames(Nbre)

        For i = 0 To Nbre - 1
            Valeurs(i) = Math.Round(ValeurMaxSymbole(i), 0)
            VarNames(i) = Str(Valeurs(i)) & " : " & Fform1.ListBox4.Items(i).ToString
        Next
        ' Sorts the values ascending and moves each name with its value; only the names are then
        ' reversed, so VarNames runs from largest to smallest while Valeurs stays ascending. With
        ' maxima above zero the empty slot sorts to the front and ends up last among the names,
        ' outside the 0 to Nbre - 1 range that is written.
        Array.Sort(Valeurs, VarNames)
        Array.Reverse(VarNames)  'trier en décroissant

        'Code pour aligner le texte
        PositionBlanc = -1
        ' PositionBlanc becomes the length of the longest value text among Valeurs(1) to
        ' Valeurs(Nbre), leaving out the smallest slot at index 0.
        Chaine = "" 'variables colonne classe
        For i = 1 To Nbre
            Chaine = Valeurs(i).ToString
            Chaine = Trim(Chaine)
            If Len(Chaine) > PositionBlanc Then PositionBlanc = Len(Chaine)
        Next

        For i = 0 To Nbre - 1
            ' The text before ":" is the value written by Str; padding it to PositionBlanc
            ' right-aligns the numbers. With maxima 1234 and 56 the width is 4 and "56" gets two
            ' leading spaces, so the lines read "' 1234 : A" and "'   56 : B".
            PosSeparateur = InStr(1, VarNames(i), ":")
            If PosSeparateur > 1 Then NomVariable = Mid(VarNames(i), 1, PosSeparateur - 1) Else NomVariable = Mid(VarNames(i), 1, PosSeparateur)
            NomVariable = Trim(NomVariable)
            Dim NbreBlancs As Long
            NbreBlancs = PositionBlanc - Len(NomVariable)
            TexteAvecEspaceDevant = ""
            For j = 1 To NbreBlancs
                TexteAvecEspaceDevant = TexteAvecEspaceDevant & " "
            Next
            Chaine = "'" & TexteAvecEspaceDevant & VarNames(i)
            TexteMacro = CMDversTexteMacro(Chaine)
        Next
    End Sub

    ''' <summary>
    ''' Reads Panel7 in groups of three controls, for up to six groups: the first control of a group
    ''' gives its checked state as 1 or 0 followed by ",", the second gives its text followed by
    ''' "#", and the third is ignored. Two groups, checked with "500" and unchecked with "100", give
    ''' "1,500#0,100" once the final "#" is cut.
    ''' </summary>
    Private Function RechercherCerclesLegende() As String
        Dim Obj As Object
        Dim NomVarFixe As String
        Dim i, j As Long
        j = 0
        NomVarFixe = ""
        Obj = Fform1.Panel7.Controls
        For Each Objet In Obj
            j += 1
            Select Case j
                Case 1, 4, 7, 10, 13, 16
                    If Objet.checked = True Then
                        NomVarFixe = NomVarFixe & "1" & ","
                    Else
                        NomVarFixe = NomVarFixe & "0" & ","
                    End If
                Case 2, 5, 8, 11, 14, 17
                    NomVarFixe = NomVarFixe + Objet.text + "#"
            End Select
        Next
        i = Len(NomVarFixe)
        ' Cuts the trailing "#"; an empty result stays empty.
        If i >= 2 Then NomVarFixe = Mid(NomVarFixe, 1, i - 1)
        RechercherCerclesLegende = NomVarFixe
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the name in NomVarStatSansType(1 to NumVarStat) as text, or "X"
    ''' when no statistical variable has that name.
    ''' </summary>
    Private Function RangVariableDansFichierMacro(ByVal Texte As String) As String
        Dim i As Long
        For i = 1 To NumVarStat
            If Texte = NomVarStatSansType(i) Then
                RangVariableDansFichierMacro = Trim(Str(i))
                Exit Function
            End If
        Next i
        RangVariableDansFichierMacro = "X" 'la variable est classée en variables fixes...
    End Function

    ' Valeur absolue du code manquant StringManquant (Str(-1.0E+99)) une fois lu par Val.
    Private Const DefautValeur As Double = 1.0E+99
    ''' <summary>
    ''' Returns the largest absolute value of one symbol variable over the matched units of the
    ''' circle layer (circle, cloud and Choro+Cercles maps) or of the line layer (line maps). The
    ''' statistics column comes from PositionsVarCercle for the given list position. Missing values
    ''' and zeros are left out; with nothing left the result is 0.
    ''' </summary>
    Private Function ValeurMaxSymbole(ByVal RangDansListe As Long) As Double
        Dim PosVariable, PosTableau As Long
        Dim ValeurTableau() As Double
        Dim Valeur As Double
        'rechercher la position de la variable dans le tableau des statistiques
        PosVariable = PositionsVarCercle(RangDansListe)
        'mettre ses différentes valeurs dans un tableau 
        Select Case TypeCarteEnCours
            Case "Cercles", "CerclesColores", "Nuages", "NuagesColores", "Choro+Cercles"
                ReDim ValeurTableau(FondAI(CalqueCarteCercle).NumUnitesCalqueAI)
                With FondAI(CalqueCarteCercle)
                    For i = 1 To .NumUnitesCalqueAI
                        With .DataCalque(i)
                            ' Each matched unit is first stored at the next slot; a value equal to
                            ' DefautValeur or to 0 steps the counter back so the next kept value
                            ' overwrites it. Slot 0 is never filled and stays 0. Val reads the
                            ' stored text, so text that does not start with a number reads as 0
                            ' and is left out too.
                            If .Stat.Matched = 1 Then
                                PosTableau += 1
                                Valeur = Val(.Stat.ValeurStat(PosVariable))
                                Valeur = Math.Abs(Valeur)
                                ValeurTableau(PosTableau) = Valeur
                                If Valeur = DefautValeur Then
                                    PosTableau = PosTableau - 1
                                Else
                                    If Valeur = 0 Then PosTableau = PosTableau - 1
                                End If
                            End If
                        End With
                    Next
                End With
            Case "Lignes", "LignesColorees"
                ReDim ValeurTableau(FondAI(CalqueCarteLigne).NumUnitesCalqueAI)
                With FondAI(CalqueCarteLigne)
                    For i = 1 To .NumUnitesCalqueAI
                        With .DataCalque(i)
                            If .Stat.Matched = 1 Then
                                PosTableau += 1
                                Valeur = Val(.Stat.ValeurStat(PosVariable))
                                Valeur = Math.Abs(Valeur)
                                ValeurTableau(PosTableau) = Valeur
                                If Valeur = DefautValeur Then
                                    PosTableau = PosTableau - 1
                                Else
                                    If Valeur = 0 Then PosTableau = PosTableau - 1
                                End If
                            End If
                        End With
                    Next
                End With
        End Select

        ' The array is cut to the kept values plus slot 0, sorted, and its last element taken.
        ' Kept values 3 and 12 give [0, 3, 12] and a result of 12; no kept value leaves [0] and a
        ' result of 0.
        ReDim Preserve ValeurTableau(PosTableau)
        Array.Sort(ValeurTableau)
        ValeurMaxSymbole = ValeurTableau(PosTableau)
    End Function

    ''' <summary>
    ''' Writes the dressing text lines: for each text control in Panel4 it looks up the Panel5
    ''' control with the same background colour and records "text#position". Texts that are empty,
    ''' have no matching colour, or match beyond the 15th colour control are left out.
    ''' </summary>
    Private Sub HabillageMacro()
        'Fichier Macro Habillage dans la Macro avec le texte à droite
        TexteMacro = CMDversTexteMacro(RechercheResource("T0672"))

        Dim ListeSymboleVariablesTXt As Object
        Dim ListeCouleurSymbolesTXt As Object
        Dim i, NS, NbreTextes As Long
        Dim obj As Object

        ListeSymboleVariablesTXt = Fform1.Panel4.Controls
        ListeCouleurSymbolesTXt = Fform1.Panel5.Controls
        ' The arrays are indexed from 1 to NbreTextes; slot 0 is not used.
        Dim TEXTE_TEXT(ListeSymboleVariablesTXt.count) As String
        Dim TEXTE_BACKCOLOR(ListeSymboleVariablesTXt.count) As System.Drawing.Color
        Dim POSITIONTEXTEDANSCOULEUR(ListeSymboleVariablesTXt.count) As Integer
        NbreTextes = 0
        For Each obj In ListeSymboleVariablesTXt
            NbreTextes += 1
            TEXTE_TEXT(NbreTextes) = obj.text
            TEXTE_BACKCOLOR(NbreTextes) = obj.backcolor
        Next
        For i = 1 To NbreTextes
            NS = 0
            For Each Obj3 In ListeCouleurSymbolesTXt
                NS += 1
                ' The loop has no exit, so when several Panel5 controls share the colour the last
                ' one's position is kept; with no match the position stays 0.
                If Obj3.backcolor = TEXTE_BACKCOLOR(i) Then POSITIONTEXTEDANSCOULEUR(i) = NS
            Next
        Next
        For i = 1 To NbreTextes
            If POSITIONTEXTEDANSCOULEUR(i) <> 0 And POSITIONTEXTEDANSCOULEUR(i) <= 15 Then
                ' Each dressing line carries its own extra vbCrLf at the end of the text passed to
                ' CMDversTexteMacro.
                If Len(TEXTE_TEXT(i)) > 0 Then TexteMacro = CMDversTexteMacro(RechercheResource("T0638") & TEXTE_TEXT(i) & "#" & POSITIONTEXTEDANSCOULEUR(i).ToString & RechercheResource("T0673") & vbCrLf)
            End If
        Next
    End Sub

End Module
