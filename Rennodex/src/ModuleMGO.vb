#Region "Imports"

Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO
Imports System.Math
Imports System.Reflection
#End Region 'Imports

Partial Module ModuleMGO
#Region "Déclaration variables"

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
    Public HauteurCarreMGO(,) As Integer
    Public HauteurCarreReelMGO(,) As Double
    Public PileCarresMGO(,) As Rectangle
    Public PointClicMGO As Point

    Public IndexLigneDebutSelect As Long
    Public IndexLigneFinSelect As Long
    Public IndexLigneTransfertSelect As Long
    Public IndexColonneDebutSelect As Long
    Public IndexColonneFinSelect As Long
    Public IndexColonneTransfertSelect As Long

    Public UndoMatInitialeMGO(,,) As Double
    Public UndoIdenMGO(,) As String
    Public UndoNnomsMGO(,) As String
    Public UndoIdenVariablesMGO(,) As String
    Public UndoCouleursClassesMGO(,,) As String
    Public nAnnulations As Long
    Public nAnnulationsMax As Long                      'nombre d'annulations possibles dans cette session. Mais aussi pourrait être différent de nAnnulations si on a fait ensuite Restaurer (ceci implique pas mal de conséquences)
    Public kUndos As Long                             'nombre d'annulations de la session avant que la mémoire de l'appli ne soit saturée. Est fixé bientôt dans les lignes de programme
    Public NumUndo As Long                              'Numéro courant d'annulations. Si annulations successives, s'incrémente de 1 à chaque Undo. Et se remet à 0 dès qu'on refait une action sur le carto en cours : si les données ont été modifiées manuellement, appel d'un autre analyseur, permutations de lignes ou de colonnes dans le processus AFC, etc...
    Public TypePermutation As String                          '"Lignes" ou "Colonnes"

    Public YaResizeBeginMGO As Boolean
    Public HauteurCelluleMGO As Integer
    Public LargeurCelluleMGO As Integer

    Public ModalitesTrieesMGO() As String

    Public RangVariablesColoriageMGO() As Long

    Public IdenCouleursMGO(,) As String

    Public TypeTraitementMGO As String
    Public AcpCoordMGO(,) As Double
    Public AcpIdenMGO() As String
    Public NumColAcp As Long
    Public NumLignesAcp As Long
    Public NFacteursPossibles As Integer
    Public AcpCoordVarMGO(,) As Double

    Public FichierJournalMGO As String
    Public TexteJournal As String
    Public FileStreamSortieMGO As StreamWriter
    Public YaJournalEnCours As Boolean

    Public CouleurClasseMGO As Color
    Public IdenCouleurClasse(,) As String
    Public DossierEnregistrerMGO As String
    Public DossierElementsMGO As String

    Public PosTrouverChaine() As String
    Public nTrouverChaine As Long
    Public LargeurFenetreMGO As Integer
    Public HauteurFenetreMGO As Integer
    Public TopFenetreMGO As Integer
    Public LeftFenetreMGO As Integer
    Public LargeurPanel1 As Integer
    Public HauteurPanel1 As Integer
    Public WindowGrow As Integer
    Public BitmapMGO As Bitmap = Nothing
    Public AffichageMGO As Graphics = Nothing
    Public MetaFichierMGO As Metafile = Nothing

    Public MaxLongueurIdenNomsMGO As Integer
    Public MaxLongueurNomVarMGO As Integer

#End Region 'Déclaration variables

#Region "Méthodes Initialiser, CopierDonnees, MinMax, Pct, HauteurCarre"
    Public Sub InitialiserMGO(NomsVariablesSelectionnees() As String, IdenFI() As String, FIJ(,) As Double, nLignesMultiv As Long, nColonnesMultiv As Long, NomFI() As String)

        ' This must run first: it sets NumLignesMGO and allocates UndoCouleursClassesMGO, which
        ' the loop below fills.
        CopierDonnéesMGO(NomsVariablesSelectionnees, IdenFI, FIJ, nLignesMultiv, nColonnesMultiv, NomFI)

        ' Columns 1 to 3 hold the row identifier, the colour name and "0". Undo slot 1 receives
        ' the same defaults.
        ReDim IdenCouleurClasse(NumLignesMGO, 3)     'initialisée avant les recalculs pour afficherun message en bas
        For Idl = 1 To NumLignesMGO       'Matrice des couleurs et du type de diagramme pour les classes : on met par défaut les couleurs par modalités de la première variable
            IdenCouleurClasse(Idl, 1) = IdenMGO(Idl)
            IdenCouleurClasse(Idl, 2) = "Black"
            IdenCouleurClasse(Idl, 3) = "0"
            UndoCouleursClassesMGO(Idl, 1, 1) = IdenMGO(Idl)
            UndoCouleursClassesMGO(Idl, 2, 1) = "Black"
            UndoCouleursClassesMGO(Idl, 3, 1) = "0"
        Next Idl

        ReCalculerReAfficherMGO()
        FormMGO.Show()
        FormMGO.TopMost = True
        ' Only the first list entry matching resource R956 is selected.
        For Idl = 0 To FormMGO.ListBox8.Items.Count - 1
            If CStr(FormMGO.ListBox8.Items(Idl)) = RechercheResource("R956") Then
                FormMGO.ListBox8.SetSelected(Idl, True)
                Exit For
            End If
        Next Idl   'On active par défaut l'option REduire (ligne    If Je < NumColonnesFI - 2 Then)
    End Sub

    Private Sub CopierDonnéesMGO(NomsVariablesSelectionnees() As String, IdenFI() As String, FIJ(,) As Double, nLignesMultiv As Long, nColonnesMultiv As Long, NomFI() As String)

        NumVarMGO = nColonnesMultiv
        'D'abord les idnetifiants des variables, puis la matrice de l'analyse factorielle (ACP, AFC, Tri à plat, etc...)
        ReDim IdenVariablesMGO(NumVarMGO)
        For Jv = 1 To NumVarMGO
            IdenVariablesMGO(Jv) = NomsVariablesSelectionnees(Jv)
        Next Jv

        ReDim MatInitialeMGO(nLignesMultiv, NumVarMGO)
        ReDim IdenMGO(nLignesMultiv)
        ReDim NnomsMGO(nLignesMultiv)

        NumLignesMGO = 0
        For Il = 1 To nLignesMultiv
            NumLignesMGO += 1
            IdenMGO(NumLignesMGO) = IdenFI(Il)
            NnomsMGO(NumLignesMGO) = NomFI(Il)
            For Jv = 1 To NumVarMGO
                Try
                    ' Any row or column that FIJ cannot supply is stored as 0.
                    MatInitialeMGO(NumLignesMGO, Jv) = FIJ(Il, Jv)
                Catch
                    MatInitialeMGO(NumLignesMGO, Jv) = 0
                End Try
            Next Jv
        Next Il

        ' Every source row is counted, so NumLignesMGO equals nLignesMultiv and these resizes keep
        ' the same bounds.
        ReDim Preserve MatInitialeMGO(NumLignesMGO, NumVarMGO)
        ReDim Preserve IdenMGO(NumLignesMGO)
        ReDim Preserve NnomsMGO(NumLignesMGO)

        'On recalcule les matrices au format choisi, à la fois pour la matrice de données et la matrice de coloriage
        'Vérifier d'abord si l'espace memoire est suffisant pour le nombre d'annulations demandées
        'Sinon baisser ce nombre par pas de 10, jusqu'à ce qu'on trouve un nombre de sauvegardes accepatbles
        kUndos = 201
' The undo arrays are allocated for kUndos snapshots at once; if allocation throws, the depth
' drops by 10 and is retried, e.g. 201, then 191, then 181.
D:      Try
            ReDim UndoMatInitialeMGO(NumLignesMGO, NumVarMGO, kUndos)
            ReDim UndoIdenMGO(NumLignesMGO, kUndos)
            ReDim UndoNnomsMGO(NumLignesMGO, kUndos)
            ReDim UndoIdenVariablesMGO(NumVarMGO, kUndos)
            ReDim UndoCouleursClassesMGO(NumLignesMGO, 3, kUndos)
        Catch
            kUndos = kUndos - 10            'Ca va peut-être passer avec moins de sauvegardes
            If kUndos <= 0 Then Exit Try
            GoTo D
        End Try

        ' The label shows one less than the undo array's upper bound.
        FormMGO.Label2.Text = RechercheResource("R960") & (kUndos - 1).ToString      'nom
        ' The counter is raised before saving, so a session starting at 0 puts its first snapshot
        ' in slot 1.
        nAnnulations += 1
        nAnnulationsMax = nAnnulations

        Dim SortiePCA As Object = False
        ' The current identifiers, names and values are saved into slot nAnnulations only when
        ' UndoAnnulerAction returns False.
        If Not UndoAnnulerAction() = True Then
            FormMGO.Label3.Text = RechercheResource("R958") & (nAnnulationsMax - 1).ToString          'Toujours égal à nAnnulations avec la version originelle. NE DEVIENT DIFFERENT QUE QUAND ON CREE UNE FOIS UNE RESTAURATION : ON SUPPRIME ALORS LE FUTUR
            FormMGO.Label4.Text = RechercheResource("R959") & (nAnnulations - 1).ToString      'nom
            Application.DoEvents()
            For Jv = 1 To NumVarMGO
                UndoIdenVariablesMGO(Jv, nAnnulations) = IdenVariablesMGO(Jv)
            Next Jv
            For Il = 1 To NumLignesMGO
                UndoIdenMGO(Il, nAnnulations) = IdenMGO(Il)
                UndoNnomsMGO(Il, nAnnulations) = NnomsMGO(Il)
                For Jv = 1 To NumVarMGO
                    UndoMatInitialeMGO(Il, Jv, nAnnulations) = MatInitialeMGO(Il, Jv)
                Next Jv
            Next Il
        End If

    End Sub

    Public Sub MinMaxMGO()

        ReDim MinMGO(NumVarMGO)                 'GRANDEURS : échelle de valeurs pour chaque variable.
        ReDim MaxMGO(NumVarMGO)
        ReDim MaxMoinsMinMGO(NumVarMGO)
        For Jv = 1 To NumVarMGO
            MinMGO(Jv) = 1.0E+99 : MaxMGO(Jv) = -1.0E+99
        Next Jv
        For Il = 1 To NumLignesMGO        'De 1 à la première ligne dont le nom (or \ ou espace) n'est pas vide
            For Jv = 1 To NumVarMGO       'et on boucle sur la totalité des colonnes remplies
                ' Zero cells are left out of the scale, so zero means "no square" rather than the
                ' minimum. For a column holding 0, 5, 15 and 25, the min is 5, the max is 25 and
                ' the range is 20. An all-zero column keeps 1E+99 and -1E+99.
                If MatInitialeMGO(Il, Jv) <> 0 Then
                    MinMGO(Jv) = Math.Min(MinMGO(Jv), MatInitialeMGO(Il, Jv))       'Test valeurs minima et maxima pour définir une échelle
                    MaxMGO(Jv) = Math.Max(MaxMGO(Jv), MatInitialeMGO(Il, Jv))
                End If
            Next Jv
        Next Il
        For Jv = 1 To NumVarMGO       'et on boucle sur la totalité des colonnes remplies
            MaxMoinsMinMGO(Jv) = MaxMGO(Jv) - MinMGO(Jv)        'LARGEURS cumulées
        Next Jv
    End Sub

    Public Sub CalculerPctMGO()

        ReDim MatPctLignesMGO(NumLignesMGO, NumVarMGO)        'CALCULS POUR CARRES PROPORTIONNELS et DIAGRAMMES JOINTIFS
        For Idl = 1 To NumLignesMGO
            For Jv = 1 To NumVarMGO     'SEULEMENT ceux qui n'ont pas bouton droit sur axe central (flèche ou position verticale)
                If MatInitialeMGO(Idl, Jv) = 0 Then
                    MatPctLignesMGO(Idl, Jv) = 0
                Else
                    Try
                        MatPctLignesMGO(Idl, Jv) = HauteurCelluleMGO / MaxMoinsMinMGO(Jv)   'Application d'un facteur de multiplication pour mesurer cela en fonction de la taille de la cellule
                        ' Height = (value − min) × cell height / range. With a cell height of 20,
                        ' min 5 and range 20, a value of 15 gives 10. The minimum value itself
                        ' gives 0.
                        MatPctLignesMGO(Idl, Jv) = (MatInitialeMGO(Idl, Jv) - MinMGO(Jv)) * MatPctLignesMGO(Idl, Jv)
                    Catch
                        MatPctLignesMGO(Idl, Jv) = 0
                    End Try
                End If
            Next Jv
        Next Idl
    End Sub

    Public Sub CalculerHauteurCarre()

        ReDim HauteurCarreMGO(NumLignesMGO, NumVarMGO)        'CALCULS POUR CARRES PROPORTIONNELS
        ReDim HauteurCarreReelMGO(NumLignesMGO, NumVarMGO)
        ReDim PileCarresMGO(NumLignesMGO, NumVarMGO)
        For Idl = 1 To NumLignesMGO
            For Jv = 1 To NumVarMGO     'SEULEMENT ceux qui n'ont pas bouton droit sur axe central (flèche ou position verticale)
                'les valeurs minimales des hauteurs des carrés sont 1 (c'est confus, resterab un minimum de 1 même si la longueur réelle est inférieure
                HauteurCarreReelMGO(Idl, Jv) = MatPctLignesMGO(Idl, Jv)
                ' Math.Round rounds halves to even by default: 2.5 gives 2 and 3.5 gives 4.
                Dim HauteurCarreValeur As Double = Round(MatPctLignesMGO(Idl, Jv))
                ' A positive value that rounds to 0 still gets a one-pixel square, so a nonzero
                ' cell is never invisible.
                If HauteurCarreValeur = 0 And MatPctLignesMGO(Idl, Jv) > 0 Then
                    HauteurCarreValeur = 1
                End If
                ' Rounded heights from 1 to 20 are kept as they are. A negative height falls into
                ' the "<= 1" case and becomes 1. Anything above 20 falls to Case Else and gets 0.
                Select Case HauteurCarreValeur
                    Case 0 : HauteurCarreMGO(Idl, Jv) = 0
                    Case <= 1 : HauteurCarreMGO(Idl, Jv) = 1
                    Case <= 2 : HauteurCarreMGO(Idl, Jv) = 2
                    Case <= 3 : HauteurCarreMGO(Idl, Jv) = 3
                    Case <= 4 : HauteurCarreMGO(Idl, Jv) = 4
                    Case <= 5 : HauteurCarreMGO(Idl, Jv) = 5
                    Case <= 6 : HauteurCarreMGO(Idl, Jv) = 6
                    Case <= 7 : HauteurCarreMGO(Idl, Jv) = 7
                    Case <= 8 : HauteurCarreMGO(Idl, Jv) = 8
                    Case <= 9 : HauteurCarreMGO(Idl, Jv) = 9
                    Case <= 10 : HauteurCarreMGO(Idl, Jv) = 10
                    Case <= 11 : HauteurCarreMGO(Idl, Jv) = 11
                    Case <= 12 : HauteurCarreMGO(Idl, Jv) = 12
                    Case <= 13 : HauteurCarreMGO(Idl, Jv) = 13
                    Case <= 14 : HauteurCarreMGO(Idl, Jv) = 14
                    Case <= 15 : HauteurCarreMGO(Idl, Jv) = 15
                    Case <= 16 : HauteurCarreMGO(Idl, Jv) = 16
                    Case <= 17 : HauteurCarreMGO(Idl, Jv) = 17
                    Case <= 18 : HauteurCarreMGO(Idl, Jv) = 18
                    Case <= 19 : HauteurCarreMGO(Idl, Jv) = 19
                    Case <= 20 : HauteurCarreMGO(Idl, Jv) = 20
                    Case Else : HauteurCarreMGO(Idl, Jv) = 0
                End Select
            Next Jv
        Next Idl
    End Sub
#End Region 'Méthodes Initialiser, CopierDonnees, MinMax, Pct, HauteurCarre

#Region "Méthodes Bitmaps"
    ''' <summary>
    ''' The ByRef parameters hide the module fields of the same names, so this procedure assigns to
    ''' the caller's variables. Example size: 30 px cells × 10 variables + 120 px of labels + 100 =
    ''' 520 px wide; (20 + 2) × 50 rows + 70 = 1170 px high.
    ''' </summary>
    Public Sub DefinirEspaceGraphiqueMGO(ByRef BitmapMGO As Bitmap, ByRef AffichagMGO As Graphics, ByRef MetaFichierMGO As Metafile, FichierMGOEnregistre As String, LargeurBitmap As Integer)

        'Définit la surface graphique pour l'affichage géographique
        Dim LargeurGraphMGO As Integer
        Dim HauteurGraphMGO As Integer
        LargeurGraphMGO = LargeurCelluleMGO * NumVarMGO + MaxLongueurIdenNomsMGO + 100
        HauteurGraphMGO = (HauteurCelluleMGO + 2) * NumLignesMGO + 70                   'Hauteur cellule plus deux de marge inférieure - xx lignes.
        ' A size of zero or less leaves the bitmap, graphics and metafile unchanged.
        If LargeurGraphMGO <= 0 Or HauteurGraphMGO <= 0 Then Exit Sub
        If BitmapMGO IsNot Nothing Then BitmapMGO.Dispose()
        BitmapMGO = New Bitmap(LargeurGraphMGO, HauteurGraphMGO)
        AffichagMGO = Graphics.FromImage(BitmapMGO)
        Dim IptrDeviceContext As IntPtr = Nothing
        IptrDeviceContext = AffichagMGO.GetHdc
        ' From here on, run-time errors in this procedure are ignored, so a failed delete or
        ' metafile creation carries on silently.
        On Error Resume Next
        Dim FichierMGOAEffacer As FileInfo = New FileInfo(FichierMGOEnregistre)
        If FichierMGOAEffacer.Exists Then FichierMGOAEffacer.Delete()
        ' The metafile takes its reference device from the bitmap's device context, which must be
        ' released before the Graphics is used again. Any existing file at that path is deleted
        ' first so the metafile starts empty.
        MetaFichierMGO = New Metafile(FichierMGOEnregistre, IptrDeviceContext, EmfType.EmfPlusDual)
        AffichagMGO.ReleaseHdc(IptrDeviceContext)
        ' With a file path, drawing goes to the metafile; with an empty path it goes to the bitmap
        ' and no metafile is kept.
        If FichierMGOEnregistre <> "" Then
            'Définir la surface graphique : un carré compris entre deux lignes de niveau (valeurs extrêmes)
            AffichagMGO.Dispose()
            AffichagMGO = Graphics.FromImage(MetaFichierMGO)       'Important pour inclure le fichier Métafile dans Annuler/Restaurer
        Else
            MetaFichierMGO = Nothing
        End If

        AffichagMGO.TextRenderingHint = TextRenderingHint.AntiAlias
    End Sub

    Public Sub LibererFichierMetafileMGO(MetaFichierMGO As Metafile)
        If MetaFichierMGO IsNot Nothing Then
            MetaFichierMGO.Dispose()
            ' The parameter is passed by value, so this only clears the local copy. The caller's
            ' variable still refers to the disposed metafile.
            MetaFichierMGO = Nothing
        End If
    End Sub

#End Region 'Méthodes Bitmaps

End Module
