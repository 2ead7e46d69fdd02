' Draws ratio and nominal choropleth maps on screen or into an enhanced metafile, and chooses the
' file names those metafiles get. The launch routines C1a and C2a fill CarteChoro from the matched
' units via C1b and then classify them: C1a through discretisation and class assignment, C2a
' through Tabulation. They then call the tracer, once for a metafile when several maps are shown
' together and once for the requested output, and update the form controls. The tracer builds one
' brush per class, paired with an AI-format colour string, and fills each unit polygon with the
' brush of its class. FichierMetaFile picks the target file: a pending FichierCarteMacro (used
' once), the clipboard file, or a save dialog. Its choice is recorded in the macro text.
Imports System.Drawing.Drawing2D
Partial Module TRACER_CARTES_ECRAN
    Public LocIdentifiant() As LocalisationIdentifiant
    Public CMBoutonCouleurClic As Long
    '/// Classes Géographiques (cartes)
    Sub C1a_ChoroRapportLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long, ByRef ErreurCopie As Boolean)
        ErreurCopie = False
        ' A level of 3 keeps CarteChoro and the class assignments from the previous run and only
        ' redraws. A level of 2 keeps CarteChoro but classifies again. Any other level rebuilds
        ' everything first.
        Select Case kNiveau
            Case 3
            Case Else
                If kNiveau <> 2 Then
                    C1b_ChoroDefinir()
                End If
                ' Sized Nclas, so indices run from 0 to Nclas and class 0 has a slot alongside
                ' classes 1 to Nclas.
                ReDim Effectifs(Nclas)
                ReDim EffectifsHistogramme(Nclas)
                ReDim Moyennes(Nclas)
                ReDim EcartTypes(Nclas)
                ReDim Minimas(Nclas)
                ReDim Maximas(Nclas)
                Call Discret_Initialiser(NumVarSelectCouleur, ErreurCopie)
                ' When discretisation fails, ClicSurBoutonCarto is called and the sub returns
                ' before drawing or touching the menus.
                If ErreurCopie Then
                    Call ClicSurBoutonCarto()
                    Exit Sub
                End If
                Call AffecterClasse_1()
        End Select
        ' With multiple display the map is first written to a metafile and then drawn again with
        ' the requested TypeAffichage. Choro+Cercles skips that extra pass.
        If YaAffichageMultiple And TypeCarteEnCours <> "Choro+Cercles" Then
            Call C1c_ChoroRapportTracer("MetaFile")
        End If
        Call C1c_ChoroRapportTracer(TypeAffichage)
        ' GroupBox5 takes GroupBox4's horizontal position only when neither GroupBox7 nor
        ' GroupBox8 is showing.
        If Fform1.GroupBox8.Visible = False And Fform1.GroupBox7.Visible = False Then
            Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
            Fform1.GroupBox5.Show()
        End If
        Fform1.CheckBox3.Show()
        Fform1.Panel12.Hide()
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        If YaFondCoordGeo Then
            Fform1.ToolStripMenuItem23.Enabled = True
            Fform1.ToolStripMenuItem31.Enabled = True
        Else
            Fform1.ToolStripMenuItem23.Enabled = False
            Fform1.ToolStripMenuItem31.Enabled = False
        End If
        Fform1.Button1.Enabled = True
        Fform1.CheckBox25.Hide()
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                For nc As Long = 1 To NumCalquesAI
                    If FondAI(nc).MatchData = 1 Then
                        ' True only when the first ".P" in the upper-cased layer name sits at its
                        ' last two characters. For example "ZONES.P" (length 7) has ".P" at
                        ' position 6 = 7 − 1, but a name with an earlier ".P" fails the test.
                        If InStr(1, UCase(FondAI(nc).NomCalqueAI), ".P") = Len(FondAI(nc).NomCalqueAI) - 1 Then
                            Fform1.CheckBox25.Show()
                        End If
                    End If
                Next
        End Select
        ' An indeterminate CheckBox25 counts as checked for showing ToolStripMenuItem12.
        If Fform1.CheckBox25.CheckState = CheckState.Checked Or Fform1.CheckBox25.CheckState = CheckState.Indeterminate Then
            Fform1.ToolStripMenuItem12.Visible = True
        Else
            Fform1.ToolStripMenuItem12.Visible = False
        End If
        ' Lets pending paint and input messages run before control returns.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Remplit CarteChoro (à partir de 1) avec les unités appariées du calque surface : identifiant,
    ''' nom, coordonnées (à partir de 0), rectangle englobant et valeur de la variable couleur.
    ''' </summary>
    Sub C1b_ChoroDefinir()
        ' Counts matched units only, so CarteChoro is filled densely from index 1 and index 0
        ' stays unused.
        Dim NumChoro As Long = 0
        With FondAI(CalqueCarteSurface)
            ' Sized for every unit as an upper bound, then trimmed to the matched count at the
            ' end.
            ReDim CarteChoro(.NumUnitesCalqueAI)
            For NumUnite As Long = 1 To .NumUnitesCalqueAI
                With .DataCalque(NumUnite)
                    If .Stat.Matched = 1 Then
                        NumChoro += 1
                        CarteChoro(NumChoro).IdenChoro = .Iden
                        CarteChoro(NumChoro).NomChoro = .Stat.Nom
                        CarteChoro(NumChoro).NumCoordAI = .NumCoordAI
                        ' Math.Max keeps at least one element. A unit with NumCoordAI = 0 gets
                        ' one-element arrays holding a default point, which the tracer later skips
                        ' because it needs at least 3 points.
                        ReDim CarteChoro(NumChoro).CoordChoroAI(Math.Max(.NumCoordAI - 1, 0))
                        ReDim CarteChoro(NumChoro).CoordChoroEcran(Math.Max(.NumCoordAI - 1, 0))
                        For NumCoord As Long = 1 To .NumCoordAI
                            ' Source coordinates are 1-based and the copies are 0-based, because
                            ' the whole array is handed to FillPolygon and DrawPolygon.
                            CarteChoro(NumChoro).CoordChoroAI(NumCoord - 1) = .CoordAI(NumCoord)
                            CarteChoro(NumChoro).CoordChoroEcran(NumCoord - 1) = .CoordEcran(NumCoord)
                        Next
                        With CarteChoro(NumChoro)
                            ' Starting at +INFINITY / −INFINITY lets the first point set both
                            ' bounds. With no points the box stays inverted, with min greater than
                            ' max.
                            .XminPolyEcran = INFINITY : .YminPolyEcran = INFINITY : .XmaxPolyEcran = -INFINITY : .YmaxPolyEcran = -INFINITY
                            .XminPolyAI = INFINITY : .YminPolyAI = INFINITY : .XmaxPolyAI = -INFINITY : .YmaxPolyAI = -INFINITY
                            For NumCoord As Long = 0 To .NumCoordAI - 1
                                .XminPolyEcran = Math.Min(.XminPolyEcran, .CoordChoroEcran(NumCoord).X)
                                .XmaxPolyEcran = Math.Max(.XmaxPolyEcran, .CoordChoroEcran(NumCoord).X)
                                .YminPolyEcran = Math.Min(.YminPolyEcran, .CoordChoroEcran(NumCoord).Y)
                                .YmaxPolyEcran = Math.Max(.YmaxPolyEcran, .CoordChoroEcran(NumCoord).Y)
                                .XminPolyAI = Math.Min(.XminPolyAI, .CoordChoroAI(NumCoord).X)
                                .XmaxPolyAI = Math.Max(.XmaxPolyAI, .CoordChoroAI(NumCoord).X)
                                .YminPolyAI = Math.Min(.YminPolyAI, .CoordChoroAI(NumCoord).Y)
                                .YmaxPolyAI = Math.Max(.YmaxPolyAI, .CoordChoroAI(NumCoord).Y)
                            Next
                        End With
                        'valeur de la variable couleur : -1E+99 (manquante) tombe en classe 0
                        If NumVarSelectCouleur > 0 Then
                            CarteChoro(NumChoro).ValeurModalChoro = .Stat.ValeurStat(NumVarSelectCouleur)
                            ' ValeurModalChoro keeps the raw text. Val reads the leading number,
                            ' so text that does not start with a number gives 0.
                            CarteChoro(NumChoro).ValeurStatChoro = Val(.Stat.ValeurStat(NumVarSelectCouleur))
                        Else
                            CarteChoro(NumChoro).ValeurModalChoro = ""
                            CarteChoro(NumChoro).ValeurStatChoro = -1.0E+99
                        End If
                    End If
                End With
            Next
        End With
        ' Trims to the matched count. With no matched unit only index 0 remains, so UBound is 0
        ' and the tracer's fill loop does not run.
        ReDim Preserve CarteChoro(NumChoro)
    End Sub

    Private Sub C2a_ChoroNominaleLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long, ByRef YaErreur As Integer)
        ' Uses the same level scheme as C1a, but classification is done by Tabulation. A YaErreur
        ' of 1 stops before any drawing.
        Select Case kNiveau
            Case 3
            Case Else
                If kNiveau <> 2 Then
                    C1b_ChoroDefinir()
                End If
                Tabulation(YaErreur)
                If YaErreur = 1 Then
                    Exit Sub
                End If
        End Select
        If YaAffichageMultiple And TypeCarteEnCours <> "Choro+Cercles" Then
            Call C2b_ChoroNominaleTracer("MetaFile")
        End If
        Call C2b_ChoroNominaleTracer(TypeAffichage)
        Fform1.CheckBox3.Show()
        Fform1.Panel12.Hide()
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        If YaFondCoordGeo Then
            Fform1.ToolStripMenuItem23.Enabled = True
            Fform1.ToolStripMenuItem31.Enabled = True
        Else
            Fform1.ToolStripMenuItem23.Enabled = False
            Fform1.ToolStripMenuItem31.Enabled = False
        End If
        Fform1.Button1.Enabled = True
        ' Applies the same ".P" name test as C1a's CheckBox25, here for CheckBox26.
        ' ToolStripMenuItem12 is not touched on this path.
        Fform1.CheckBox26.Hide()
        Select Case TypeCarteEnCours
            Case "Choro_VariableNominale"
                For nc As Long = 1 To NumCalquesAI
                    If FondAI(nc).MatchData = 1 Then
                        If InStr(1, UCase(FondAI(nc).NomCalqueAI), ".P") = Len(FondAI(nc).NomCalqueAI) - 1 Then
                            Fform1.CheckBox26.Show()
                        End If
                    End If
                Next
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Sub C1c_ChoroRapportTracer(ByVal TypeAffichage As String)
        Dim FichierMeta As String = ""
        Dim CouleurContours As String
        Dim Pen1 As Pen
        Dim NumCouleurBaseSauve As Integer
        Dim Nc As Long
        Dim K As Long
        Dim GammeDeCouleur(,) As Integer
        Dim VarPourCarto As String
        Dim P2divP2moins1 As Integer
        Dim PosP2BaseDuNom As Long
        Dim AvecPourcent As Boolean
        ' Any TypeAffichage other than these two leaves FichierMeta empty.
        Select Case TypeAffichage
            Case "MetaFile"
                ' Metafile target, in order of priority: multiple-display file, then the pending
                ' FichierCarteMacro (read here without clearing it), then FichierMetaFile, which
                ' may clear it, use the clipboard file, or open a dialog.
                If YaAffichageMultiple Then
                    FichierMeta = FichierMetaFileAffichageMultiple()
                ElseIf Len(FichierCarteMacro) > 0 Then
                    FichierMeta = FichierCarteMacro
                Else
                    FichierMeta = FichierMetaFile()
                End If
            Case "Ecran"
                FichierMeta = ""
        End Select
        Call DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierMeta)
        Pen1 = New Pen(Color.SlateGray)
        Pen1.Width = 1
        Pen1.LineJoin = LineJoin.Bevel
        ' The outline colour in AI form, stored on each unit whose outline is drawn.
        CouleurContours = CouleurContoursGdiToAI(Pen1.Color)
        ReDim GammeDeCouleur(0, 0)
        Call SelectionnerGammeCouleur(GammeDeCouleur)
        ' Brushes from the previous drawing are released before the arrays are resized to the
        ' current Nclas.
        LibererPinceauxChoro()
        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)
        ' Brush 0 comes from row 0 of the colour range and serves class 0.
        PinceauxChoro(0) = New SolidBrush(System.Drawing.Color.FromArgb(CByte(GammeDeCouleur(0, 1)), CByte(GammeDeCouleur(0, 2)), CByte(GammeDeCouleur(0, 3))))
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)
        VarPourCarto = NomVarStatSansType(NumVarSelectCouleur)
        ' The prefixes are tried in order, and the search stops at the first one found anywhere in
        ' the name. AvecPourcent is set only when that match starts at position 1. A name
        ' containing "CP1 [" later in the text ends the search with AvecPourcent false.
        PosP2BaseDuNom = InStr(1, VarPourCarto, "CP1 [")
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "CP2 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "CP3 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "CP4 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "FAC1 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "FAC2 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "FAC3 [")
        End If
        If PosP2BaseDuNom = 0 Then
            PosP2BaseDuNom = InStr(1, VarPourCarto, "FAC4 [")
        End If
        If PosP2BaseDuNom = 1 Then
            AvecPourcent = True
        Else
            AvecPourcent = False
        End If
        ' Integer division picks the middle class: Nclas = 5 gives 5\2 + 1 = 3, and Nclas = 4
        ' gives 3 as well.
        P2divP2moins1 = Nclas \ 2 + 1
        For Nc = 1 To Nclas
            ' Returns, in NumCouleurBaseSauve, the row of GammeDeCouleur to use for class Nc.
            Call CouleurChoroReperer(CInt(Nc), NumCouleurBaseSauve)
            ' Only with a matching prefix and TypeDiscret = 3 is the middle class painted
            ' WhiteSmoke instead of its range colour.
            If Nc = P2divP2moins1 And AvecPourcent And TypeDiscret = 3 Then
                PinceauxChoro(Nc) = New SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(Nc) = New SolidBrush(System.Drawing.Color.FromArgb(CByte(GammeDeCouleur(NumCouleurBaseSauve, 1)), CByte(GammeDeCouleur(NumCouleurBaseSauve, 2)), CByte(GammeDeCouleur(NumCouleurBaseSauve, 3))))
            End If
            PinceauxChoroPost(Nc) = CouleurSurfacesGdiToAI(PinceauxChoro(Nc).Color)
        Next
        Call C0_CadreTracer()
        ' With CheckBox42 cleared nothing is filled, and the legend and histogram are skipped. The
        ' discontinuity steps and the transfer to the picture box below still run.
        If Fform1.CheckBox42.Checked Then
            For K = 1 To UBound(CarteChoro)
                With CarteChoro(K)
                    ' Units with fewer than 3 points are skipped, including those holding only the
                    ' placeholder point from C1b.
                    If .NumCoordAI >= 3 Then
                        AffichageCarte.FillPolygon(PinceauxChoro(CInt(.ClasseStatCouleur)), .CoordChoroEcran)
                        ' The chosen colour, in the form returned by CouleurSurfacesGdiToAI, is
                        ' stored on the unit itself.
                        .CouleurChoroSurfacePost = PinceauxChoroPost(CInt(.ClasseStatCouleur))
                        If Fform1.CheckBox3.Checked = True Then
                            AffichageCarte.DrawPolygon(Pen1, .CoordChoroEcran)
                            .CouleurChoroContourPost = CouleurContours
                        End If
                    End If
                End With
            Next
            Pen1.Dispose()
            Call C0_HabillageTracer(TypeAffichage)
            ' With EMFsansLegende the sub returns after the frame and dressing. It skips the
            ' legend, histogram, discontinuities, the transfer to the picture box and the metafile
            ' release.
            If EMFsansLegende = True Then Exit Sub
            ' Resets the legend position before C1e lays the legend out.
            LegendeLastXEcran = 0
            LegendeLastYEcran = 0
            Call C1e_ChoroRapportLegende(TypeAffichage)
            Call C1d_ChoroRapportHistogramme()
            Select Case TypeCarteEnCours
                Case "Choro_VariableRapport"
                    If Fform1.CheckBox25.CheckState = CheckState.Checked Or Fform1.CheckBox25.CheckState = CheckState.Indeterminate Then
                        Call C12a_ChoroGrapheContiguitesLancer()
                        Fform1.ToolStripMenuItem12.Visible = True
                    End If
            End Select
        Else
            Pen1.Dispose()
        End If
        Select Case TypeCarteEnCours
            ' Discontinuities are searched, valued and drawn in that order, for both the ratio map
            ' and Choro+Cercles.
            Case "Choro_VariableRapport", "Choro+Cercles"
                If Fform1.CheckBox41.Checked Then
                    Call C1f_ChoroDiscontinuitesRecherche()
                    Call C1g_ChoroDiscontinuitesValeurs()
                    Call C1h_ChoroDiscontinuitesTracer()
                End If
        End Select
        ' For Choro+Cercles the drawing surface is neither transferred nor released here.
        If TypeCarteEnCours <> "Choro+Cercles" Then
            Call TransfererGraphicsVersPictureBox(CarteBitmap)
            Call LibererFichierMetafile(MetaFichier)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Function NomFichierEnregistrer() As String
        ' Fallback name used whenever no usable variable name remains.
        Dim AlternatifSiNomImpossible As String = RechercheResource("T0101")
        Dim NomCarte As String
        Dim VarChoro As String
        Dim VarCercle As String
        Dim VarCouleur As String
        Select Case TypeCarteEnCours
            Case "CerclesColores", "NuagesColores", "LignesColorees", "Choro+Cercles"
                ' Le nom du fichier enregistré ou caché est constitué des 2 noms de variable.
                VarCercle = NomVarStatSansType(NumVarSelectCercle)
                VarCercle = NettoyerNomFichierCarteMacro(VarCercle)
                ' Truncation to 30 characters happens before Trim, so spaces at the cut are
                ' removed as well.
                If Len(VarCercle) > 0 Then
                    VarCercle = Mid(VarCercle, 1, 30)
                End If
                VarCercle = Trim(VarCercle)
                VarCouleur = NomVarStatSansType(NumVarSelectCouleur)
                VarCouleur = NettoyerNomFichierCarteMacro(VarCouleur)
                If Len(VarCouleur) > 0 Then
                    VarCouleur = Mid(VarCouleur, 1, 30)
                End If
                VarCouleur = Trim(VarCouleur)
                ' Both names must be non-empty. Cleaned names "Pop" and "Taux" give "[Pop][Taux]";
                ' if either is empty the fallback is used.
                If Len(VarCercle) > 0 And Len(VarCouleur) > 0 Then
                    VarCercle = "[" & VarCercle & "]"
                    VarCouleur = "[" & VarCouleur & "]"
                    NomCarte = VarCercle & VarCouleur
                    NomFichierEnregistrer = NomCarte
                Else
                    NomFichierEnregistrer = AlternatifSiNomImpossible
                End If
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Lissages", "3D"
                ' Le nom du fichier enregistré ou caché est constitué du nom de la variable.
                VarChoro = NomVarStatSansType(NumVarSelectCouleur)
                VarChoro = NettoyerNomFichierCarteMacro(VarChoro)
                ' A single-variable name keeps up to 50 characters before trimming.
                If Len(VarChoro) > 0 Then
                    VarChoro = Mid(VarChoro, 1, 50)
                End If
                VarChoro = Trim(VarChoro)
                If Len(VarChoro) > 0 Then
                    VarChoro = "[" & VarChoro & "]"
                Else
                    VarChoro = AlternatifSiNomImpossible
                End If
                NomFichierEnregistrer = VarChoro
            Case "Cercles", "Nuages", "Huff", "Lignes"
                VarCercle = NomVarStatSansType(NumVarSelectCercle)
                VarCercle = NettoyerNomFichierCarteMacro(VarCercle)
                If Len(VarCercle) > 0 Then
                    VarCercle = Mid(VarCercle, 1, 50)
                End If
                VarCercle = Trim(VarCercle)
                If Len(VarCercle) > 0 Then
                    VarCercle = "[" & VarCercle & "]"
                Else
                    VarCercle = AlternatifSiNomImpossible
                End If
                NomFichierEnregistrer = VarCercle
            ' Map types not listed, and unknown ones, get the fallback name.
            Case Else
                NomFichierEnregistrer = AlternatifSiNomImpossible
        End Select
        Return NomFichierEnregistrer
    End Function

    Function FichierMetaFile() As String
        ' A pending name is returned once and cleared, so the next call goes on to the clipboard
        ' path or the dialog.
        If Len(FichierCarteMacro) > 0 Then
            FichierMetaFile = FichierCarteMacro
            FichierCarteMacro = ""
            Exit Function
        End If
        ' In clipboard mode the file goes to a fixed path in the documents folder and no dialog is
        ' shown.
        If YaCarteClipboard Then
            FichierMetaFile = CheminMesDocuments & "\clipboard.emf"
            Exit Function
        Else
            Dim Filtre As String = "metafile (*.emf)|*.emf"
            Dim TitreFenetre As String = RechercheResource("T0284") ' Enregistrer l'image sous 
            Dim NomDefaut As String = RechercheResource("T0101")
            If YaAffichageMultiple Then
                NomDefaut = RechercheResource("T0285") 'Profils
            End If
            Dim haha As DialogResult
            Dim SaveFileDialog1 As New SaveFileDialog()
            ' Multiple display suggests the fixed resource name; otherwise the name comes from the
            ' selected variables.
            If YaAffichageMultiple Then
                SaveFileDialog1.FileName = NomDefaut
            Else
                SaveFileDialog1.FileName = NomFichierEnregistrer()
            End If
            SaveFileDialog1.Filter = Filtre
            SaveFileDialog1.Title = TitreFenetre
            haha = SaveFileDialog1.ShowDialog()
            ' On cancel the function returns an empty name. C1c then passes that empty name to
            ' DefinirEspaceGraphique.
            If haha = System.Windows.Forms.DialogResult.OK Then
                FichierMetaFile = SaveFileDialog1.FileName
            Else
                FichierMetaFile = ""
            End If

            If FichierMetaFile = "" Then
                Exit Function
            Else
                ' Keeping the chosen path in FichierCarteMacro lets C1c reuse it for later
                ' metafile drawings without asking again.
                FichierCarteMacro = FichierMetaFile
                If Fform1.CheckBox34.Checked Or Fform1.CheckBox27.Checked Then
                    Call EnregistrerTabloNOMS(FichierMetaFile)
                End If
                System.Windows.Forms.Application.DoEvents()
                If Len(FichierMetaFile) > 0 Then
                    ' Rewrites the macro tail: looks for the end marker, then for a save command
                    ' with alias 0 after it.
                    Dim Pos As Integer = InStr(1, TexteMacro, RechercheResource("T0676")) ' Fin
                    Dim Pos2 As Integer
                    If Pos > 0 Then
                        Pos2 = InStr(Pos, TexteMacro, RechercheResource("T0641") & "0")  ' Enregistrer alias = 0
                    End If
                    ' The text is cut before the end marker only when both are found. Pos2 stays 0
                    ' whenever Pos is 0.
                    If Pos2 > 0 Then
                        TexteMacro = Mid(TexteMacro, 1, Pos - 1)
                    End If
                    ' Appends the end marker, then a save command carrying the chosen path.
                    TexteMacro = CMDversTexteMacro(RechercheResource("T0676"))
                    TexteMacro = CMDversTexteMacro(RechercheResource("T0641") & FichierMetaFile & RechercheResource("T0677"))
                End If
                ' EnregistrerMacroAuto runs only for a single display and the listed map types.
                ' Lissages, 3D and Huff are not among them.
                If YaAffichageMultiple = False Then
                    Select Case TypeCarteEnCours
                        Case "Choro_VariableRapport", "Choro_VariableNominale", "Cercles", "Choro+Cercles", "CerclesColores", "Nuages", "NuagesColores", "Lignes", "LignesColorees"
                            Call EnregistrerMacroAuto(FichierMetaFile)
                    End Select
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the map to the clipboard: with YaCarteClipboard the tracers draw it into
    ''' clipboard.emf of the documents folder without a dialog (FichierMetaFile), and that metafile
    ''' goes to the clipboard. A name kept from an earlier save (FichierCarteMacro) would take its
    ''' place, so it is cleared first.
    ''' </summary>
    Public Sub CopierCarteDansPressePapiers()
        FichierCarteMacro = ""
        ' This flag sends FichierMetaFile to the clipboard file instead of the dialog.
        YaCarteClipboard = True
        ' In C1a and C2a a level of 3 redraws from the existing CarteChoro and classes without
        ' rebuilding them.
        DistribuerCartes("MetaFile", 3)
        ' Reset right away so later metafile requests prompt for a file again.
        YaCarteClipboard = False
        Try
            ' A failure in loading the metafile or in setting the clipboard is reported to the
            ' user with the file path and the exception message.
            Clipboard.SetData(DataFormats.EnhancedMetafile, New Imaging.Metafile(CheminMesDocuments & "\clipboard.emf"))
        Catch ex As Exception
            MsgBox("La carte n'a pas pu être copiée dans le presse-papiers :" & vbCrLf & CheminMesDocuments & "\clipboard.emf" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Rennodex")
        End Try
    End Sub
End Module
