' Fills map polygons with one colour per class, either on screen or into an EMF metafile, and
' works out the metafile path and the default save name. The launch routines use kNiveau to decide
' how much setup to redo before they call their tracer. With a multiple display they first trace a
' "MetaFile" pass and then the requested one, except for "Choro+Cercles". C1c_ChoroRapportTracer
' builds one brush and one Postscript colour string per class, paints CarteChoro, then draws the
' legend and histogram. FichierMetaFile resolves the output path in a fixed order and updates the
' macro text, using NomFichierEnregistrer for the dialog's default name.
Imports System.Drawing.Drawing2D

Partial Module TraceCarte
    Public LocIdentifiant() As LocalisationIdentifiant
    Public CMBoutonCouleurClic As Long

#Region "choro"
    ''' <summary>
    ''' kNiveau 3 only redraws with the existing classes; kNiveau 2 keeps the current definitions
    ''' but recomputes the classes; any other value first resets to defaults. ErreurCopie is
    ''' returned by reference.
    ''' </summary>
    Public Sub C1a_ChoroRapportLancer(ByVal TypeAffichage As String, _
       ByVal kNiveau As Long, ByRef ErreurCopie As Boolean)

        Dim j As Long

        ErreurCopie = False

        If kNiveau <> 2 And kNiveau <> 3 Then 'valeurs par defaut au 1er clic
            C1b_ChoroDefinir()
        End If

        ' The class arrays are reallocated without Preserve, so they come back empty with Nclas+1
        ' slots (index 0 included) before the discretisation refills them.
        If kNiveau <> 3 Then 'bouton couleurs avant maintenant, images avant maintenant
            ReDim Effectifs(0 To Nclas)
            ReDim EffectifsHistogramme(0 To Nclas)
            ReDim Moyennes(0 To Nclas)
            ReDim EcartTypes(0 To Nclas)
            ' On a discretisation error nothing is drawn and the menu state below is left
            ' untouched; the caller sees ErreurCopie = True.
            Call Discret_Initialiser(NumVarSelectCouleur, ErreurCopie)
            If ErreurCopie Then
                Call ClicSurBoutonCarto()
                Exit Sub
            End If
            Call AffecterClasse_1()
        End If

        ' For a multiple display the metafile pass is traced first, so the requested pass comes
        ' second; "Choro+Cercles" skips it here.
        If YaAffichageMultiple Then
            If TypeCarteEnCours <> "Choro+Cercles" Then
                Call C1c_ChoroRapportTracer("MetaFile")
            End If
        End If
        Call C1c_ChoroRapportTracer(TypeAffichage)

        If Not (Fform1.GroupBox8.Visible) And Not Fform1.GroupBox7.Visible Then
            Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
            Fform1.GroupBox5.Show()
        End If
        Fform1.CheckBox3.Show()

        Fform1.Panel12.Hide()
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True

        If YaFondCoordGeo Then
            Fform1.MenuItem23.Enabled = True
        Else
            Fform1.MenuItem23.Enabled = False
        End If

        Fform1.Button1.Enabled = True

        ' CheckBox25 is hidden first and shown again only if a matched layer passes the test
        ' below, so it never stays visible from a previous map.
        Fform1.CheckBox25.Hide()

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                For j = 1 To NumCalquesAI
                    If FondAI(j).MatchData = 1 Then
                        ' The test holds when the first ".P" in the upper-cased name sits on its
                        ' last two characters: "ZONES.P" has length 7 and ".P" at 6 = 7-1. For an
                        ' empty name InStr gives 0 and Len-1 gives -1.
                        If InStr(1, UCase(FondAI(j).NomCalqueAI), ".P") = Len(FondAI(j).NomCalqueAI) - 1 Then
                            Fform1.CheckBox25.Show()
                        End If
                    End If
                Next

        End Select

        If Fform1.CheckBox25.Visible Then
            Fform1.MenuItem12.Visible = True
        Else
            Fform1.MenuItem12.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Follows the same sequence as C1a_ChoroRapportLancer, but the classes come from Tabulation
    ''' and a YaErreur of 1 stops before drawing; CheckBox26 plays CheckBox25's role for both choro
    ''' types.
    ''' </summary>
    Private Sub C2a_ChoroNominaleLancer(ByVal TypeAffichage As String,
ByVal kNiveau As Long, ByRef YaErreur As Integer)

        Dim j As Long

        If kNiveau <> 2 And kNiveau <> 3 Then 'valeurs par defaut au 1er clic
            C1b_ChoroDefinir()
        End If

        If kNiveau <> 3 Then
            Call Tabulation(YaErreur)
            If YaErreur = 1 Then
                Exit Sub
            End If
        End If

        If YaAffichageMultiple Then
            If TypeCarteEnCours <> "Choro+Cercles" Then
                Call C2b_ChoroNominaleTracer("MetaFile")
            End If
        End If

        Call C2b_ChoroNominaleTracer(TypeAffichage)

        Fform1.CheckBox3.Show()

        Fform1.Panel12.Hide()
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True

        If YaFondCoordGeo Then
            Fform1.MenuItem23.Enabled = True
        Else
            Fform1.MenuItem23.Enabled = False
        End If

        Fform1.Button1.Enabled = True
        Fform1.CheckBox26.Hide()

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale"
                For j = 1 To NumCalquesAI
                    If FondAI(j).MatchData = 1 Then
                        If InStr(1, UCase(FondAI(j).NomCalqueAI), ".P") = Len(FondAI(j).NomCalqueAI) - 1 Then
                            Fform1.CheckBox26.Show()
                        End If
                    End If
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Brushes are indexed by class number, so .ClasseStatCouleur of each drawn CarteChoro entry
    ''' must lie in 0..Nclas.
    ''' </summary>
    Public Sub C1c_ChoroRapportTracer(ByVal TypeAffichage As String)
        Dim pp As Long, j1 As Long, Icouleur As Integer
        Dim cl_spath As String
        Dim ContourFin As String
        Dim PinceauContour As New Pen(Color.SlateGray)
        ContourFin = CouleurGdiToPostscriptContours(PinceauContour.Color)
        PinceauContour.Width = 1.0#
        PinceauContour.LineJoin = LineJoin.Bevel

        cl_spath = ""

        ' A "MetaFile" pass targets a file path; "Ecran" and any other value leave cl_spath empty
        ' for DefinirEspaceGraphique.
        Select Case TypeAffichage
            Case "MetaFile"

                If YaAffichageMultiple Then
                    cl_spath = FichierMetaFileAffichageMultiple()
                Else
                    ' A macro-supplied path wins over FichierMetaFile, which may open a save
                    ' dialog.
                    If Len(FichierCarteMacro) > 0 Then
                        cl_spath = FichierCarteMacro
                    Else
                        cl_spath = FichierMetaFile()
                    End If
                End If

            Case "Ecran"
                cl_spath = ""

        End Select

        Call DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, cl_spath)

        Dim kgamme(,) As Integer
        ReDim kgamme(0, 0)

        ' kgamme rows are indexed by colour number, and columns 1 to 3 are read as red, green and
        ' blue; CByte throws an OverflowException for any value outside 0..255.
        Call SelectionnerGammeCouleur(kgamme)

        ' Brushes from the previous drawing are disposed before the ReDim drops their references,
        ' since GDI+ brushes hold unmanaged handles.
        If PinceauxChoro IsNot Nothing Then
            For pp = 0 To UBound(PinceauxChoro)
                If PinceauxChoro(pp) IsNot Nothing Then PinceauxChoro(pp).Dispose()
            Next
        End If
        ReDim PinceauxChoro(0 To Nclas)

        ReDim PinceauxChoroPost(0 To Nclas)

        ' Class 0 always takes row 0 of the range and is not looked up through
        ' CouleurChoroReperer.
        PinceauxChoro(0) = New System.Drawing.SolidBrush( _
       Color.FromArgb(CByte(kgamme(0, 1)), CByte(kgamme(0, 2)), CByte(kgamme(0, 3))))
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

        ' cpm is True only when one of the listed prefixes starts the variable name (InStr = 1). A
        ' prefix found later in the name gives inter above 1, which stops the search. For example,
        ' "CP2 [x]" gives 0 then 1, so cpm = True.
        Dim ChaineInter As String, inter As Long, cpm As Boolean, lll As Int32
        ChaineInter = NomVarStatSansType(NumVarSelectCouleur)
        inter = InStr(1, ChaineInter, "CP1 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "CP2 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "CP3 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "CP4 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "FAC1 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "FAC2 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "FAC3 [")
        If inter = 0 Then inter = InStr(1, ChaineInter, "FAC4 [")
        If inter = 1 Then cpm = True Else cpm = False
        ' lll is the middle class: Nclas = 5 gives 5\2+1 = 3, and Nclas = 4 also gives 3.
        lll = Nclas \ 2 + 1

        For pp = 1 To Nclas

            CouleurChoroReperer(pp, Icouleur)

            ' With such a variable and TypeDiscret 3, the middle class is painted WhiteSmoke
            ' instead of its range colour; every other class uses the colour index from
            ' CouleurChoroReperer.
            If pp = lll And cpm And TypeDiscret = 3 Then _
            PinceauxChoro(pp) = New System.Drawing.SolidBrush(Color.WhiteSmoke) Else _
            PinceauxChoro(pp) = New System.Drawing.SolidBrush( _
            Color.FromArgb(CByte(kgamme(Icouleur, 1)), CByte(kgamme(Icouleur, 2)), CByte(kgamme(Icouleur, 3))))

            ' Each brush colour is also kept as a Postscript string, which the loop below copies
            ' onto each drawn polygon.
            PinceauxChoroPost(pp) = CouleurGdiToPostscriptSurface(PinceauxChoro(pp).Color)
        Next

        Call C0_CadreTracer()

        ' CarteChoro is walked from index 1, so slot 0 is never drawn.
        For j1 = 1 To UBound(CarteChoro)
            With CarteChoro(j1)
                ' Entries with fewer than three points are skipped and keep whatever Postscript
                ' colours they already had.
                If .NumCoordAI >= 3 Then
                    AffichageCarte.FillPolygon( _
                    PinceauxChoro(.ClasseStatCouleur), .CoordChoroEcran)
                    .CouleurChoroSurfacePost = PinceauxChoroPost(.ClasseStatCouleur)

                    ' Outlines and their Postscript colour are written only when CheckBox3 is
                    ' checked.
                    If Fform1.CheckBox3.Checked Then
                        AffichageCarte.DrawPolygon( _
                            PinceauContour, .CoordChoroEcran)
                        .CouleurChoroContourPost = ContourFin
                    End If
                End If
            End With
        Next

        Fform1.GroupBox2.Hide()

        Call C0_HabillageTracer(TypeAffichage)
        PinceauContour.Dispose()

        ' With EMFsansLegende set, the legend, histogram, skeleton and the transfer to the picture
        ' box are all skipped.
        If EMFsansLegende = False Then
            ' The last legend position is reset to zero before C1e_ChoroRapportLegende runs.
            LegendeLastXEcran = 0
            LegendeLastYEcran = 0

            Call C1e_ChoroRapportLegende(TypeAffichage)

            Call C1d_ChoroRapportHistogramme()

            Select Case TypeCarteEnCours
                Case "Choro_VariableRapport"
                    If Fform1.CheckBox25.Checked Then
                        Call C12a_ChoroSqueletteLancer()
                    End If
            End Select

            If TypeCarteEnCours <> "Choro+Cercles" Then 'dans ce cas on tracera apres l'autre composante carto
                Call TransfererGraphicsVersPictureBox(CarteBitmap)
                Call LibererFichierMetafile(MetaFichier)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the default save name from the selected variable names: each is cleaned, cut, trimmed
    ''' and bracketed, with the R079 resource as the fallback when nothing is left.
    ''' </summary>
    Public Function NomFichierEnregistrer() As String
        Dim CM_ff As String, cm_SauvFF1 As String, cm_SauvFF2 As String, inter As String
        CM_ff = RechercheResource("R079")

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Lissages", "3D"
                cm_SauvFF1 = NomVarStatSansType(NumVarSelectCouleur)
                cm_SauvFF1 = NettoyerNomFichierCarteMacro(cm_SauvFF1)
                ' Cutting before trimming also removes spaces exposed by the cut, so the result is
                ' at most 52 characters with brackets; a cleaned "Densite " becomes "[Densite]".
                If Len(cm_SauvFF1) > 0 Then cm_SauvFF1 = Mid(cm_SauvFF1, 1, 50)
                cm_SauvFF1 = Trim(cm_SauvFF1)
                If Len(cm_SauvFF1) > 0 Then cm_SauvFF1 = "[" & cm_SauvFF1 & "]" Else cm_SauvFF1 = CM_ff
                inter = cm_SauvFF1
                NomFichierEnregistrer = inter
            Case "Cercles", "Nuages", "Huff", "Lignes"
                cm_SauvFF1 = NomVarStatSansType(NumVarSelectCercle)
                cm_SauvFF1 = NettoyerNomFichierCarteMacro(cm_SauvFF1)
                If Len(cm_SauvFF1) > 0 Then cm_SauvFF1 = Mid(cm_SauvFF1, 1, 50)
                cm_SauvFF1 = Trim(cm_SauvFF1)
                If Len(cm_SauvFF1) > 0 Then cm_SauvFF1 = "[" & cm_SauvFF1 & "]" Else cm_SauvFF1 = CM_ff
                inter = cm_SauvFF1
                NomFichierEnregistrer = inter

            ' Two-variable maps cut each name to 30 characters, and both must be non-empty;
            ' otherwise only the R079 default is returned.
            Case "CerclesColores", "Choro+Cercles", "NuagesColores", "LignesColorees"
                cm_SauvFF1 = NomVarStatSansType(NumVarSelectCercle)
                cm_SauvFF1 = NettoyerNomFichierCarteMacro(cm_SauvFF1)
                If Len(cm_SauvFF1) > 0 Then cm_SauvFF1 = Mid(cm_SauvFF1, 1, 30)
                cm_SauvFF1 = Trim(cm_SauvFF1)
                cm_SauvFF2 = NomVarStatSansType(NumVarSelectCouleur)
                cm_SauvFF2 = NettoyerNomFichierCarteMacro(cm_SauvFF2)
                If Len(cm_SauvFF2) > 0 Then cm_SauvFF2 = Mid(cm_SauvFF2, 1, 30)
                cm_SauvFF2 = Trim(cm_SauvFF2)
                If Len(cm_SauvFF1) > 0 And Len(cm_SauvFF2) > 0 Then
                    cm_SauvFF1 = "[" & cm_SauvFF1 & "]"
                    cm_SauvFF2 = "[" & cm_SauvFF2 & "]"
                    inter = cm_SauvFF1 & cm_SauvFF2
                    NomFichierEnregistrer = inter
                Else
                    NomFichierEnregistrer = CM_ff
                End If

            Case Else
                NomFichierEnregistrer = CM_ff
        End Select

    End Function

    ''' <summary>
    ''' The path is resolved in order. A pending FichierCarteMacro is returned and cleared, so it
    ''' serves one call only. Next comes the clipboard file in CheminMesDocuments, and otherwise a
    ''' save dialog. An empty result means the dialog was cancelled.
    ''' </summary>
    Public Function FichierMetaFile() As String

        Dim FileName As String
        Dim Filter As String
        Dim Title As String

        If Len(FichierCarteMacro) > 0 Then
            FichierMetaFile = FichierCarteMacro
            FichierCarteMacro = ""
            Exit Function
        End If

        ' Both early exits skip the name-list saving and the macro recording below.
        If YaCarteClipboard Then
            FichierMetaFile = CheminMesDocuments & "\clipboard.emf"
            Exit Function
        End If


        FileName = ""
        Title = ""

        Filter = "metafile (*.emf)|*.emf"
        Title = RechercheResource("R216")
        FileName = RechercheResource("R079")

        If YaAffichageMultiple Then
            FileName = RechercheResource("R217")
        End If

        ' With a multiple display the dialog proposes the R217 name instead of the one from
        ' NomFichierEnregistrer.
        Dim FileDialog As New SaveFileDialog()
        If YaAffichageMultiple Then
            FileDialog.FileName = FileName
        Else
            FileDialog.FileName = NomFichierEnregistrer()
        End If
        FileDialog.Filter = Filter
        FileDialog.Title = Title

        If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FichierMetaFile = FileDialog.FileName
        Else
            FichierMetaFile = ""
        End If

        ' For a multiple display, keeps the chosen name so the following call (the second pass)
        ' reuses it without asking. A cancelled dialog stores "".
        If YaAffichageMultiple Then FichierCarteMacro = FichierMetaFile

        ' EnregistrerTabloNOMS runs whenever either box is checked, receiving "" after a cancelled
        ' dialog.
        If Fform1.CheckBox34.Checked Or Fform1.CheckBox27.Checked Then
            Call EnregistrerTabloNOMS(FichierMetaFile)

        End If

        Fform1.Refresh()

        ' An earlier block in the macro text, starting at R687 and reaching an R643 entry followed
        ' by "0", is cut off before the new R687 and R643 lines are passed to CMDversTexteMacro.
        If Len(FichierMetaFile) > 0 Then
            Dim ipostStartMacro As Integer, ipostFinMacro As Integer
            ipostStartMacro = InStr(1, TexteMacro, RechercheResource("R687"))
            If (ipostStartMacro > 0) Then
                ipostFinMacro = InStr(ipostStartMacro, TexteMacro, RechercheResource("R643") & "0")
            End If
            ' ipostFinMacro stays 0 when R687 is absent, so the text is cut only when both markers
            ' are found.
            If (ipostFinMacro > 0) Then
                TexteMacro = Mid(TexteMacro, 1, ipostStartMacro - 1)
            End If
            TexteMacro = CMDversTexteMacro(RechercheResource("R687"))
            TexteMacro = CMDversTexteMacro(RechercheResource("R643") & FichierMetaFile & RechercheResource("R688"))
        End If


        ' The automatic macro is saved only for single displays of the listed map types.
        If YaAffichageMultiple Then
        Else
            Select Case TypeCarteEnCours
                Case "Choro_VariableRapport", "Choro_VariableNominale", "Cercles", "Choro+Cercles", "CerclesColores", "Nuages", "NuagesColores", "Lignes", "LignesColorees"
                    Call EnregistrerMacroAuto(FichierMetaFile)
            End Select
        End If

    End Function

#End Region

End Module
