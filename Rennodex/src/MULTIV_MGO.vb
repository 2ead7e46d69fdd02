' Prepares the data behind a grid of per-cell bars. InitialiserMGO copies the selected rows and
' variables into module-level arrays indexed from 1, records the first undo snapshot and the
' default colours, then opens FormMGO. MinMaxMGO, CalculerPctMGO and CalculerHauteurCarre each
' read the arrays filled by the one before, so they must run in that order; together they turn
' each value into a bar height from 0 up to the cell height. DefinirEspaceGraphiqueMGO sizes a
' bitmap from the same counts and cell sizes. When given a file name, it sends drawing into an
' EMF+ metafile, which LibererFichierMetafileMGO can dispose.
Imports System.IO
Imports System.Math

Partial Module MULTIV_MGO
#Region "Initialiser"
    ''' <summary>
    ''' Values are indexed (row, variable) from 1. Index 0 of each dimension stays unused here and
    ''' in the other per-row and per-variable arrays.
    ''' </summary>
    Public MatInitialeMGO(,) As Double

    Public IdenMGO() As String
    Public NnomsMGO() As String
    Public IdenVariablesMGO() As String
    Public NumLignesMGO As Long
    Public NumVarMGO As Long

    Public MinMGO() As Double
    Public MaxMGO() As Double
    Public MaxMoinsMinMGO() As Double
    Public MatPctLignesMGO(,) As Double

    ''' <summary>
    ''' Whole bar heights from 0 to 20 per cell, rounded from the real heights kept in
    ''' HauteurCarreReelMGO.
    ''' </summary>
    Public HauteurCarreMGO(,) As Integer
    Public HauteurCarreReelMGO(,) As Double

    Public PileCarresMGO(,) As Rectangle
    Public PointClicMGO As Point
    Public BitmapMGO As System.Drawing.Bitmap = Nothing
    Public AffichageMGO As System.Drawing.Graphics = Nothing
    Public MetaFichierMGO As System.Drawing.Imaging.Metafile = Nothing

    ''' <summary>
    ''' Each undo array has the layout of its live array plus a last dimension for the snapshot
    ''' slot, running from 1 to the kUndos chosen in CopierDonnéesMGO.
    ''' </summary>
    Public UndoMatInitialeMGO(,,) As Double
    Public UndoIdenMGO(,) As String
    Public UndoNnomsMGO(,) As String
    Public UndoIdenVariablesMGO(,) As String
    Public UndoCouleursClassesMGO(,,) As String
    Public YaResizeBeginMGO As Boolean

    ' Taille des cellules
    Public HauteurCelluleMGO As Integer
    Public LargeurCelluleMGO As Integer

    Public ModalitesTrieesMGO() As String
    Public RangVariablesColoriageMGO() As Long
    Public IdenCouleursMGO(,) As String
    Public TypeTraitementMGO As String

#Disable Warning IDE1006 ' Règles d'affectation de noms
    Public CouleurClasseMGO As Color
#Enable Warning IDE1006 ' Règles d'affectation de noms
    ''' <summary>
    ''' Per-row colour table: column 1 holds the identifier, column 2 the text colour name and
    ''' column 3 the cell colour code. InitialiserMGO fills it with defaults.
    ''' </summary>
    Public IdenCouleurClasse(,) As String
    Public AcpCoordMGO(,) As Double
    Public AcpIdenMGO() As String
    Public NumColAcp As Long
    Public NumLignesAcp As Long
    Public NFacteursPossibles As Integer

    Public AcpCoordVarMGO(,) As Double ' coordonnées pour afficher les vecteurs des variables

    Public DossierElementsMGO As String
    ' Chercher-----------------------------------------------------------------

    ' Formulaire
    Public LargeurFenetreMGO As Integer
    Public HauteurFenetreMGO As Integer
    Public TopFenetreMGO As Integer
    Public LeftFenetreMGO As Integer
    Public LargeurPanel1 As Integer
    Public HauteurPanel1 As Integer

    Public WindowGrow As Integer
    Public MaxLongueurIdenNomsMGO As Integer
    Public MaxLongueurNomVarMGO As Integer

    Public Sub InitialiserMGO(NomsVariablesSelectionnees() As String, IdenFI() As String, FIJ(,) As Double, nLignesMultiv As Long, nColonnesMultiv As Long, NomFI() As String)
        CopierDonnéesMGO(NomsVariablesSelectionnees, IdenFI, FIJ, nLignesMultiv, nColonnesMultiv, NomFI)

        ' UndoCouleursClassesMGO is allocated inside CopierDonnéesMGO, so that call must come
        ' before this loop. Slot 1 of the colour undo receives the same starting colours.
        ReDim IdenCouleurClasse(NumLignesMGO, 3)

        For i = 1 To NumLignesMGO
            IdenCouleurClasse(i, 1) = IdenMGO(i)
            IdenCouleurClasse(i, 2) = "Black" ' couleur texte
            IdenCouleurClasse(i, 3) = "0" ' couleur case
            ' Dans le cas des UNDO
            UndoCouleursClassesMGO(i, 1, 1) = IdenMGO(i)
            UndoCouleursClassesMGO(i, 2, 1) = "Black" ' couleur texte
            UndoCouleursClassesMGO(i, 3, 1) = "0" ' couleur case
        Next i

        ' Cells of 20 pixels: the bars of CalculerHauteurCarre go up to 20, a height TracerMGO lays out.
        HauteurCelluleMGO = 20
        LargeurCelluleMGO = 20
        ReCalculerReAfficherMGO()
        FormMGO.Show()
        FormMGO.TopMost = True

        ' Selects the first list entry whose text equals resource R956 and stops there. If no
        ' entry matches, nothing is selected.
        For i = 0 To FormMGO.ListBox1.Items.Count - 1
            If CStr(FormMGO.ListBox1.Items.Item(i)) = RechercheResource("R956") Then
                FormMGO.ListBox1.SetSelected(i, True)
                Exit Sub
            End If
        Next i

    End Sub

    Private Sub CopierDonnéesMGO(NomsVariablesSelectionnees() As String, IdenFI() As String, FIJ(,) As Double, nLignesMultiv As Long, nColonnesMultiv As Long, NomFI() As String)
        NumVarMGO = nColonnesMultiv
        ReDim IdenVariablesMGO(NumVarMGO)
        For i = 1 To NumVarMGO
            IdenVariablesMGO(i) = NomsVariablesSelectionnees(i)
        Next i

        ReDim MatInitialeMGO(nLignesMultiv, NumVarMGO)
        ReDim IdenMGO(nLignesMultiv)
        ReDim NnomsMGO(nLignesMultiv)
        NumLignesMGO = 0
        ' NumLignesMGO ends equal to nLignesMultiv, so the ReDim Preserve lines below keep the
        ' sizes unchanged.
        For i = 1 To nLignesMultiv
            NumLignesMGO = NumLignesMGO + 1
            IdenMGO(NumLignesMGO) = IdenFI(i)
            NnomsMGO(NumLignesMGO) = NomFI(i)
            For j = 1 To NumVarMGO
                ' A cell that FIJ cannot supply, for instance an index outside its bounds, becomes
                ' 0. The later steps treat 0 as an empty value.
                Try
                    MatInitialeMGO(NumLignesMGO, j) = FIJ(i, j)
                Catch
                    MatInitialeMGO(NumLignesMGO, j) = 0
                End Try
            Next j
        Next i

        ReDim Preserve MatInitialeMGO(NumLignesMGO, NumVarMGO)
        ReDim Preserve IdenMGO(NumLignesMGO)
        ReDim Preserve NnomsMGO(NumLignesMGO)

        ' Undo storage is first tried with 201 slots and shrinks by 10 each time allocation fails,
        ' so large tables get fewer undo levels. The label shows kUndos - 1 as the usable count.
        kUndos = 201 ' annulations, refaires et redos cf plus bas.
        Do
            Try
                ReDim UndoMatInitialeMGO(NumLignesMGO, NumVarMGO, kUndos)
                ReDim UndoIdenMGO(NumLignesMGO, kUndos)
                ReDim UndoNnomsMGO(NumLignesMGO, kUndos)
                ReDim UndoIdenVariablesMGO(NumVarMGO, kUndos)
                ReDim UndoCouleursClassesMGO(NumLignesMGO, 3, kUndos)
                Exit Do
            Catch
                kUndos = kUndos - 10
                If kUndos <= 0 Then Exit Do
            End Try
        Loop
        FormMGO.Label2.Text = RechercheResource("R960") & (kUndos - 1).ToString

        ' nAnnulations advances and becomes the new maximum, so no later slot counts as redoable.
        ' The snapshot is written into that slot only when UndoAnnulerAction does not return True.
        nAnnulations = nAnnulations + 1
        nAnnulationsMax = nAnnulations
        Dim YaDoubons As Object = False
        If Not UndoAnnulerAction() = True Then
            FormMGO.Label3.Text = RechercheResource("R958") & (nAnnulationsMax - 1).ToString
            FormMGO.Label4.Text = RechercheResource("R959") & (nAnnulations - 1).ToString
            Application.DoEvents()
            For i = 1 To NumVarMGO
                UndoIdenVariablesMGO(i, nAnnulations) = IdenVariablesMGO(i)
            Next i
            For i = 1 To NumLignesMGO
                UndoIdenMGO(i, nAnnulations) = IdenMGO(i)
                UndoNnomsMGO(i, nAnnulations) = NnomsMGO(i)
                For j = 1 To NumVarMGO
                    UndoMatInitialeMGO(i, j, nAnnulations) = MatInitialeMGO(i, j)
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Zeros are skipped, so min and max cover nonzero values only. For example, a column holding
    ''' 0, 5 and 15 gives min 5, max 15 and range 10. A column of zeros only keeps the sentinels
    ''' 1E+99 and -1E+99.
    ''' </summary>
    Public Sub MinMaxMGO()
        ReDim MinMGO(NumVarMGO)
        ReDim MaxMGO(NumVarMGO)
        ReDim MaxMoinsMinMGO(NumVarMGO)
        For J = 1 To NumVarMGO
            MinMGO(J) = 1.0E+99
            MaxMGO(J) = -1.0E+99
        Next J
        For I = 1 To NumLignesMGO
            For J = 1 To NumVarMGO
                If MatInitialeMGO(I, J) <> 0.0# Then
                    MinMGO(J) = Min(MinMGO(J), MatInitialeMGO(I, J))
                    MaxMGO(J) = Max(MaxMGO(J), MatInitialeMGO(I, J))
                End If
            Next J
        Next I
        For J = 1 To NumVarMGO
            MaxMoinsMinMGO(J) = MaxMGO(J) - MinMGO(J)
        Next J
    End Sub

#Disable Warning IDE1006 ' Règles d'affectation de noms
    ''' <summary>
    ''' Scales each nonzero value to (value - min) * HauteurCelluleMGO / range. With min 5, range 10
    ''' and 20-pixel cells, the value 10 gives 10, 5 gives 0 and 15 gives 20. A zero stays 0 and so
    ''' draws as an empty cell.
    ''' </summary>
    Public Sub CalculerPctMGO()
        ReDim MatPctLignesMGO(NumLignesMGO, NumVarMGO)
        For iigs = 1 To NumLignesMGO
            For iivgs = 1 To NumVarMGO
                If MatInitialeMGO(iigs, iivgs) = 0 Then
                    MatPctLignesMGO(iigs, iivgs) = 0
                Else
                    Try 'rapport hauteur carre / Etendue(Maxi - Mini)
                        MatPctLignesMGO(iigs, iivgs) = HauteurCelluleMGO / MaxMoinsMinMGO(iivgs)
                        '% de RayonCarres (ou rectangles)
                        MatPctLignesMGO(iigs, iivgs) = (MatInitialeMGO(iigs, iivgs) - MinMGO(iivgs)) * MatPctLignesMGO(iigs, iivgs)
                    Catch
                        MatPctLignesMGO(iigs, iivgs) = 0
                    End Try
                End If
            Next iivgs
        Next iigs
    End Sub
#Enable Warning IDE1006 ' Règles d'affectation de noms

    ''' <summary>
    ''' Reads MatPctLignesMGO, so CalculerPctMGO must run first. PileCarresMGO is only resized here,
    ''' not filled.
    ''' </summary>
    Public Sub CalculerHauteurCarre()
        ReDim HauteurCarreMGO(NumLignesMGO, NumVarMGO)
        ReDim HauteurCarreReelMGO(NumLignesMGO, NumVarMGO)
        ReDim PileCarresMGO(NumLignesMGO, NumVarMGO)
        Dim entier As Double
        For iigs = 1 To NumLignesMGO
            For iivgs = 1 To NumVarMGO
                HauteurCarreReelMGO(iigs, iivgs) = MatPctLignesMGO(iigs, iivgs)
                ' Math.Round sends halves to the even neighbour, so 2.5 gives 2 and 3.5 gives 4. A
                ' positive value below 0.5 is raised to 1, so a nonzero value never draws as
                ' empty.
                entier = Round(MatPctLignesMGO(iigs, iivgs)) 'partie entiere
                If entier = 0 And MatPctLignesMGO(iigs, iivgs) > 0 Then entier = 1
                ' The cases map each whole value from 1 to 20 onto itself. Anything above 20 falls
                ' to Case Else and draws 0. So do NaN and infinity, which match no comparison.
                Select Case entier
                    Case 0
                        HauteurCarreMGO(iigs, iivgs) = 0
                    Case <= 1
                        HauteurCarreMGO(iigs, iivgs) = 1
                    Case <= 2
                        HauteurCarreMGO(iigs, iivgs) = 2
                    Case <= 3
                        HauteurCarreMGO(iigs, iivgs) = 3
                    Case <= 4
                        HauteurCarreMGO(iigs, iivgs) = 4
                    Case <= 5
                        HauteurCarreMGO(iigs, iivgs) = 5
                    Case <= 6
                        HauteurCarreMGO(iigs, iivgs) = 6
                    Case <= 7
                        HauteurCarreMGO(iigs, iivgs) = 7
                    Case <= 8
                        HauteurCarreMGO(iigs, iivgs) = 8
                    Case <= 9
                        HauteurCarreMGO(iigs, iivgs) = 9
                    Case <= 10
                        HauteurCarreMGO(iigs, iivgs) = 10
                    Case <= 11
                        HauteurCarreMGO(iigs, iivgs) = 11
                    Case <= 12
                        HauteurCarreMGO(iigs, iivgs) = 12
                    Case <= 13
                        HauteurCarreMGO(iigs, iivgs) = 13
                    Case <= 14
                        HauteurCarreMGO(iigs, iivgs) = 14
                    Case <= 15
                        HauteurCarreMGO(iigs, iivgs) = 15
                    Case <= 16
                        HauteurCarreMGO(iigs, iivgs) = 16
                    Case <= 17
                        HauteurCarreMGO(iigs, iivgs) = 17
                    Case <= 18
                        HauteurCarreMGO(iigs, iivgs) = 18
                    Case <= 19
                        HauteurCarreMGO(iigs, iivgs) = 19
                    Case <= 20
                        HauteurCarreMGO(iigs, iivgs) = 20
                    Case Else
                        HauteurCarreMGO(iigs, iivgs) = 0
                End Select
            Next iivgs
        Next iigs
    End Sub

    ''' <summary>
    ''' Width is cell width times the number of variables, plus the label width, plus 100. Height is
    ''' (cell height + 2) times the number of rows, plus 70. For example, 10 variables, 20-pixel
    ''' cells, 150-pixel labels and 30 rows give 450 by 730.
    ''' </summary>
    Private Sub DefinirEspaceGraphiqueMGO(ByRef BitmapMGO As Bitmap, ByRef AffichagMGO As Graphics, ByRef MetaFichierMGO As Imaging.Metafile, ByVal FichierMGOEnregistre As String, ByVal LargeurBitmap As Integer)

        Try
            Dim LargeurTableau As Integer = CInt(LargeurCelluleMGO * NumVarMGO + MaxLongueurIdenNomsMGO + 100)
            Dim HauteurTableau As Integer = CInt((HauteurCelluleMGO + 2) * NumLignesMGO + 70)

            ' On this early exit no new surface is made, AffichageMGO keeps whatever it held
            ' before, and the text hint at the end is not applied.
            If LargeurTableau <= 0 Or HauteurTableau <= 0 Then Exit Sub

            ' The previous bitmap is disposed before it is replaced. Because the parameter is
            ' ByRef, the caller's variable receives the new bitmap.
            If Not BitmapMGO Is Nothing Then
                BitmapMGO.Dispose()
            End If

            BitmapMGO = New Bitmap(LargeurTableau, HauteurTableau)
            AffichageMGO = Graphics.FromImage(BitmapMGO)
            Dim Hdc As IntPtr = New IntPtr
            ' The bitmap's device context gives the metafile its reference resolution. It must be
            ' released before the Graphics is used again.
            Hdc = AffichageMGO.GetHdc
            If FichierMGOEnregistre <> "" Then
                Dim Fichier As New FileInfo(FichierMGOEnregistre)
                ' Deleting an existing file first makes the metafile start from an empty file.
                If Fichier.Exists Then
                    Fichier.Delete()
                End If
                MetaFichierMGO = New Imaging.Metafile(FichierMGOEnregistre, Hdc, Imaging.EmfType.EmfPlusDual) ' ERREUR !!! frequente --- parametre incorrect
                AffichageMGO.ReleaseHdc(Hdc)
                If FichierMGOEnregistre <> "" Then
                    ' From here on, drawing through AffichageMGO goes into the metafile file
                    ' instead of the bitmap.
                    AffichageMGO.Dispose()
                    AffichageMGO = Graphics.FromImage(MetaFichierMGO)
                Else
                    MetaFichierMGO = Nothing
                End If
            Else
                AffichageMGO.ReleaseHdc(Hdc)
            End If
        Catch ex As Exception
            ' Any failure shows the message with the method name, then End stops the whole
            ' application.
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("R822") & vbCrLf & vbCrLf & "DefinirEspaceGraphiqueMGO" & vbCrLf & vbCrLf & RechercheResource("R1057") & vbCrLf, MsgBoxStyle.Exclamation, "Rennodex")
            End
        End Try

        AffichageMGO.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
    End Sub

    ''' <summary>
    ''' The parameter is ByVal, so setting it to Nothing clears only the local copy. The caller's
    ''' variable still refers to the disposed metafile.
    ''' </summary>
    Private Sub LibererFichierMetafileMGO(ByVal MetaFichierMGO As Imaging.Metafile)
        If Not MetaFichierMGO Is Nothing Then
            MetaFichierMGO.Dispose()
            MetaFichierMGO = Nothing
        End If
    End Sub
#End Region
End Module
