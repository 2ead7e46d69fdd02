''' <summary>
''' Holds the program-wide state as public module fields: map layers, statistics tables, circle,
''' choropleth and line maps, colour classes, data-analysis results, 3D view settings, macro files
''' and translation texts, together with the structures that describe them. Every feature reads and
''' writes these same instances for the life of the program. InitialiserDonnées resets a subset of
''' the fields to starting values and calls other initialisers partway through. LireTraduction loads
''' the translation file into ResourceTraduction. RechercheResource then looks up texts by name in
''' the language chosen by LangueShort, and returns an empty string while nothing has been loaded.
''' </summary>
Module _INITIALISATIONS
    ''' <summary>
    ''' Same value as Math.PI to the digits written here. Dtheta, DthetaLent and Dphi below are
    ''' derived from it at compile time.
    ''' </summary>
    Public Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' Equals the largest 32-bit Integer value, stored as a Double.
    ''' </summary>
    Public Const INFINITY As Double = 2147483647

    ''' <summary>
    ''' One row of the statistics table, with ValeurStat holding its values as text. Arrays are
    ''' reference types, so copying a LigneStat copies only the reference to ValeurStat, and the
    ''' copy and the original share one set of values.
    ''' </summary>
    Structure LigneStat
        Dim Matched As Integer
        Dim Iden As String
        Dim Nom As String
        Dim ValeurStat() As String
        Dim nPointsBertin As Long
    End Structure
    ''' <summary>
    ''' Declared without bounds, so both stay Nothing until a ReDim gives them elements.
    ''' </summary>
    Public TabloStat() As LigneStat
    Public FusionTabloStat() As LigneStat

    Structure LocalisationIdentifiant
        Dim IdenLoc As String
        Dim IdenPos As String
    End Structure
    Public CopieTabloStat() As String
    Public TabIdentifiantsCalqueSurfaceEnCours() As String
    Public TabRangsIdentifiantsCalqueSurfaceEnCours() As Long
    Public TabIdentifiantsCalquePointEnCours() As String
    Public TabRangsIdentifiantsCalquePointEnCours() As Long
    Public TabIdentifiantsDonneesEnCours() As String
    Public TabRangsIdentifiantsDonneesEnCours() As Long
    Public TabCerclesIdentifiants() As String
    ''' <summary>
    ''' Ranks are kept as String here, unlike the Long rank arrays above.
    ''' </summary>
    Public TabRangsCerclesIdentifiants() As String

    ''' <summary>
    ''' Each row owns two coordinate arrays; assigning a row to another variable shares those arrays
    ''' rather than duplicating them.
    ''' </summary>
    Structure LigneFacteursVariables
        Dim Nom As String
        Dim CoordFacVar() As Double
        Dim CoordFacQLT() As Double
    End Structure

    Structure LigneFacteursObservations
        Dim Iden As String
        Dim Nom As String
        Dim CoordFacVar() As Double
        Dim CoordFacQLT() As Double
    End Structure

    'Personnalisation des analyses de données (ACP, AFC, CAH : Multiv)
    Public RangVariablesObservationsSupplementaires() As Long
    Public TypeAnalyseDesDonnees As String
    Public RangVariablesDansAnalyseDesDonnees() As Long
    Public RangVariablesColoriageGraphiqueFacteurs() As Long
    Public AbsFacteur(,) As Double
    Public OrdFacteur(,) As Double
    Public IdenFacteur() As String
    Public NomFacteurs() As String
    Public TabloFacteursVariables() As LigneFacteursVariables
    Public TabloFacteursObservations() As LigneFacteursObservations
    Public NClasCah As Integer
    Public ErreurMemoireCAH As Boolean


    Public FichierGPKG As String
    Public OKFichierGPKG As String
    Public RaccourcisFichier As IWshRuntimeLibrary.IWshShortcut

    ''' <summary>
    ''' InitialiserDonnées fills entries 1 to 9 with header lines and entry 0 with the text "9", the
    ''' count of those lines. Indices 10 to 50 stay Nothing.
    ''' </summary>
    Public PrologAI(50) As String
    Public YaAffichageMultiple As Boolean
    ''' <summary>
    ''' All three start as Nothing, so drawing code must create them before use.
    ''' </summary>
    Public CarteBitmap As Bitmap = Nothing
    Public AffichageCarte As Graphics = Nothing
    Public MetaFichier As Imaging.Metafile = Nothing

    Structure LigneVoisins
        Dim VoisinageCentrePosition As Long
        Dim VoisinageCentreIden As String
        Dim VoisinageVoisinPosition(,) As Long
        Dim VoisinageVoisinIden(,) As String
    End Structure

    Public FichierFond As String
    ''' <summary>
    ''' One layer, whose DataCalque array holds DataAI units that each carry their own point arrays.
    ''' Assigning a CalquesAI copies only the references to these arrays.
    ''' </summary>
    Structure CalquesAI
        Dim NomCalqueAI As String
        Dim NumUnitesCalqueAI As Long
        Dim NumManquantes As Long
        Dim DataCalque() As DataAI
        Dim MatchData As Integer
        Dim TypeCalque As String
    End Structure
    ''' <summary>
    ''' InitialiserDonnées resets FondDisc to a single element at index 0, discarding any earlier
    ''' layers.
    ''' </summary>
    Public FondAI() As CalquesAI
    Public FondDisc() As CalquesAI

    ''' <summary>
    ''' CoordAI and CoordEcran are separate point arrays, so a unit keeps two coordinate sets side
    ''' by side. Stat is an embedded LigneStat held by value, but its ValeurStat array is still
    ''' shared when a DataAI is copied.
    ''' </summary>
    Structure DataAI
        Dim Iden As String
        Dim Nom As String
        Dim Segment As Long
        Dim NumCoordAI As Long
        Dim CoordAI() As PointF
        Dim CoordEcran() As PointF
        Dim Stat As LigneStat
        Dim IdenDiscA As String ' 2 champs car identifiant composite
        Dim IdenDiscB As String
    End Structure

    Public WindowForm1Location As Point  'permet le déplacement de la fenêtre
    Public LectureFichierEnCours As Boolean
    Structure Cercle
        Dim IdenCercle As String
        Dim NomCercle As String
        Dim CoordCercleAI As PointF
        Dim CoordCercleEcran As PointF
        Dim ValeurStatCercleAbs As Double
        Dim ValeurStatCercleSignee As Double
        Dim ValeurStatPositive As Boolean
        Dim RayonCercleEcran As Double
        Dim RayonCercleAI As Double
        Dim RayonCercleEcranMulti As Double
        Dim Disque As Boolean
        Dim CouleurDisquePost As String
        Dim CouleurCirconferencePost As String
        Dim ValeurStatCouleur As String
        Dim ClasseStatCouleur As Double
        Dim CouleurDisque As Color
        Dim CouleurSurfaceCerclePost As String
        Dim ASTEstimations As Double
        Dim ASTResidus As Double
    End Structure
    Public CarteEnCercles() As Cercle
    Public TransparenceKML As String

    Structure LegendeCercle
        Dim NomCercle As String
        Dim RayonCercleAI As Double
        Dim ValeurStatCercleSignee As Double
        Dim PositionCercle As Long
        Dim Disque As Boolean
        Dim CouleurDisquePost As String
        Dim CouleurCirconferencePost As String
    End Structure
    ''' <summary>
    ''' Six entries, indices 0 to 5, because VB array upper bounds are inclusive.
    ''' </summary>
    Public LegendeCarteCercle(5) As LegendeCercle

    Structure CercleMultiple
        Dim IdenCercle As String
        Dim NomCercle As String
        Dim CoordCercleAI As PointF
        Dim CoordCercleEcran As PointF
        Dim ValeurStatCercle() As Double
        Dim RayonCercleEcran() As Double
        Dim RayonCercleAI() As Double
        Dim EffectifTotal As Double
        Dim AnglesCercles() As Double
    End Structure
    Public CarteEnCerclesMultiples() As CercleMultiple
    Public nVarEnCerclesMultiples As Long
    Public VariableMaximorum As Long

    Public CalqueCarteSurface As Long
    Public CalqueCarteCercle As Long
    Public CalqueCarteLigne As Long
    Structure Choro
        Dim IdenChoro As String
        Dim NomChoro As String
        Dim NumCoordAI As Long
        Dim CoordChoroAI() As PointF
        Dim CoordChoroEcran() As PointF
        Dim ValeurStatChoro As Double
        Dim ClasseStatCouleur As Double
        Dim ValeurModalChoro As String
        Dim CouleurChoroSurfacePost As String
        Dim CouleurChoroContourPost As String
        Dim NumPointsNuages As Double
        Dim CoordNuagesAI() As PointF
        Dim CoordNuagesEcran() As PointF
        Dim ValeurStatNuagesAbs As Double
        Dim ValeurStatNuagesSignee As Double
        Dim ValeurStatNuagesPositive As Long
        Dim CouleurPointNuages As Color
        Dim CouleurPointNuagesPost As String
        Dim NumSegment As Double
        Dim XminPolyEcran As Double
        Dim XmaxPolyEcran As Double
        Dim YminPolyEcran As Double
        Dim YmaxPolyEcran As Double
        Dim XminPolyAI As Double
        Dim XmaxPolyAI As Double
        Dim YminPolyAI As Double
        Dim YmaxPolyAI As Double
    End Structure
    Public CarteChoro() As Choro
    Structure Ligne
        Dim IdenLigne As String
        Dim NomLigne As String
        Dim NumCoordAI As Long
        Dim CoordLigneAI() As PointF
        Dim CoordLigneEcran() As PointF
        Dim ValeurStatLigneAbs As Double
        Dim ValeurStatLigneSignee As Double
        Dim ValeurStatPositive As Boolean
        Dim EpaisseurLigneEcran As Double
        Dim EpaisseurLigneAI As Double
        Dim CouleurLignePost As String
        Dim ValeurStatCouleur As String
        Dim ClasseStatCouleur As Double
        Dim CouleurLigne As Color
    End Structure
    Public CarteEnLignes() As Ligne

    ''' <summary>
    ''' Each colour-component table has 22 by 22 entries, indices 0 to 21 in both dimensions.
    ''' </summary>
    Public CouleurLissage_R(21, 21) As Integer
    Public CouleurLissage_G(21, 21) As Integer
    Public CouleurLissage_B(21, 21) As Integer


    Structure TexteSQL
        Dim MotSQL As String
        Dim CouleurMotSQL As Color
    End Structure
    ''' <summary>
    ''' Starts with a single element at index 0.
    ''' </summary>
    Public TabloMotsSql(0) As TexteSQL
    Public NumCalquesAI As Integer

    Public NomColFichierStat() As String
    Public NomVarStat() As String
    Public NomVarStatSansType() As String
    Public TypeStat() As String
    Public NumColFichierStat As Integer
    Public NumLignesFichierStat As Long  'celui lu dans le fichier
    Public NumVarStat As Integer
    Public NouvelleVariable() As Boolean
    Public TypesVariablesDansNomsVariables As Boolean

    ''' <summary>
    ''' A parallel set to the fields above, prefixed Fusion, which keeps a second table's columns,
    ''' names and types apart from the main table.
    ''' </summary>
    Public FusionNumColFichierStat As Integer
    Public FusionNomColFichierStat() As String
    Public FusionNumLignesFichierStat As Long  'celui lu dans le fichier
    Public FusionNumVarStat As Integer
    Public FusionNomVarStat() As String
    Public FusionNomVarStatSansType() As String
    Public FusionTypeStat() As String

    Public GammeCouleur As Integer
    Public OldGammeCouleur As Integer
    ' codage des gammes de couleurs
    '   -1 : tirets
    '   0 : dégradé de gris
    '   1 : dégradé de couleurs
    '   2 à 5 : dégradés spéciaux
    '   10 out plus : camaïeux
    Public ChangeCouleur As Integer

    Public GammeCouleurHabillage As Color

    Public TypeCarteEnCours As String
    Public TypeCarteEnCoursOld As String
    Public TypeDiscret As Integer
    Public NomDiscret As String
    Public Nclas As Integer
    Public Born() As Double
    Public Effectifs() As Long
    Public Moyennes() As Double
    Public EcartTypes() As Double
    Public EffectifsHistogramme() As Long
    Public Minimas() As Double
    Public Maximas() As Double

    Public NumBoutonCouleurModalite As Long
    Public Modalites() As String
    Public EffectifModalite() As Long
    Public nModalites As Long

    ''' <summary>
    ''' Each array holds 12 values, indices 0 to 11.
    ''' </summary>
    Public BornesMemoriseesAuto(11) As Double
    Public BornesInitialesHisto(11) As Double
    Public BornesMemoriseesHisto(11) As Double

    Structure NewCouleurDiscrete
        Dim IdenCouleurDiscrete As String
        Dim RGBCouleurDiscrete As Color
    End Structure
    ''' <summary>
    ''' 1001 slots, indices 0 to 1000.
    ''' </summary>
    Public TabloCouleursDiscretes(1000) As NewCouleurDiscrete

    Public Langue As String
    Public StringManquant As String

    ''' <summary>
    ''' Sized to 12001 slots until LireTraduction runs. That method fills from index 1, then shrinks
    ''' the array with ReDim Preserve to the number of lines read, so index 0 is never filled.
    ''' </summary>
    Public ResourceTraduction(12000) As String
    ''' <summary>
    ''' Both arrays are 7 by 6. InitialiserCheckCerclesLegende sets only indices 1 to 6 by 1 to 5,
    ''' leaving row 0 and column 0 at the Integer default of 0.
    ''' </summary>
    Public CheckCerclesLegende(6, 5) As Integer
    Public CheckValeursCerclesLegende(6, 5) As Integer

    Public XminTousCalques As Double
    Public YminTousCalques As Double
    Public XmaxTousCalques As Double
    Public YmaxTousCalques As Double
    Public XminEcranTousCalques As Double
    Public YminEcranTousCalques As Double
    Public XmaxEcranTousCalques As Double
    Public YmaxEcranTousCalques As Double

    Public Tick As Long = 0
    Public ControleBoutonPresser As Integer

    Public VieuxPostscript As Boolean
    Public FileStreamAI As System.IO.StreamWriter

    Public NomCalqueHabillageClic As String
    Public CouleurHabillageFond As String

    Public NumCalquePolyMax As Integer  'Fond poly le plus grand ?
    Public NomCalqueHabillageCarteCercle As String

    Public PositionsVarCouleur() As Long ' Peut etre plusieurs
    Public PositionsVarPoids() As Long ' Peut etre plusieurs
    Public PositionsVarCercle() As Long 'Que une
    Public NumVarSelectCouleur As Long
    Public NumVarSelectCercle As Long
    ''' <summary>
    ''' Eleven entries each, indices 0 to 10.
    ''' </summary>
    Public AutoCorrMoran(10) As Double
    Public AutoCorrGeary(10) As Double


    Public Facteur_AI_EcranX As Double
    Public Facteur As Double
    Public CentrageY As Double
    Public CentrageX As Double
    Public NumericUpDownCercleValeur As Long
    Public ViaAffichageMultiple As Boolean
    Public nManquantesDansFond As Long
    Public nManquantesDansCopieVariable As Long
    Public Negatif_Positif_Cercles As Long

    Public Filtrer As Boolean

    Public BorneChange As Integer
    Public BorneChangeBis As Integer
    Public XXavant As Integer
    Public EpaisseurLigneEnCours As Long
    Public YaEpaisseurLigneConstante As Boolean


    Public PinceauxChoro() As SolidBrush
    Public PinceauxChoroPost() As String
    Public PlumeChoroPost() As String

    Public DerniereFenetreMultiple As Integer

    Public LegendeLastXEcran As Integer  'pour repositionnement
    Public LegendeLastYEcran As Integer
    Public LegendeLastXPost As Double  'pour repositionnement
    Public LegendeLastYPost As Double

    Public ValeurPoint As Double
    Public ValeurPointSignee As Double
    Public Negatif_PositifNuages As Long

    Public TypeLissage As String
    Public Maillage As Terrain14.QuadMesh
    Public nCellules As Long
    Public MaillageElement() As Rectangle
    Public MaillageElementDoitTracer() As Boolean
    Public MaillageElementPost() As RectangleF
    Public MaillageElementClasse() As Long
    Public MaillageValeur() As Double  'stockage de la valeur des données aux sommets des petits carrés (NE)
    Public nMaillesX As Long
    Public nMaillesY As Long
    Public TexteMethode As String

    Public YaRegionHabillage As Boolean
    ''' <summary>
    ''' New Region with no arguments creates an infinite region, so it excludes nothing until it is
    ''' replaced or intersected.
    ''' </summary>
    Public RegionHabillage As New Region
    Public YaChangeResolutionMaillage As Boolean

    Public YaFondCarteDansEcran As Boolean
    Public DossierDemarrageRennodex As String

    Public IsolignePlumePost As String
    Public Limites() As Double
    Public LimitesPost() As Double
    Public HuffPlumeLimitesPost As String
    Public PointMesurePinceauPost As String
    Public ErreurCalculLimite As Boolean
    Public ErreurCalculGradient As Boolean

    Public YaQuadrant As Boolean
    Public NumCarteQuadrant As Integer
    Public YaGrillePoints As Boolean

    Public DejaEnregistreNouvelleVariable As Boolean
    Public NouvellesVariablesAjoutees As Boolean

    ''' <summary>
    ''' Created once, when the module first initialises, and shared by all callers.
    ''' RaccourcisFichier has the shortcut type that this Windows Script Host shell's CreateShortcut
    ''' returns.
    ''' </summary>
    Public WindowsShell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShell
    Public YaInkscape As Boolean = False
    Public YaGoogleEarthPro As Boolean = False


    ''' <summary>
    ''' Both arrays are declared without bounds and must be allocated before a point's coordinates
    ''' can be set.
    ''' </summary>
    Public Structure Point3D
        Public coord() As Double
        Public trans() As Double
    End Structure

    ''' <summary>
    ''' These flags are Doubles rather than Booleans; 0.0 and 1.0 are named for parallel and
    ''' perspective projection.
    ''' </summary>
    Public Const m3Parallel As Double = 0.0
    Public Const m3Perspective As Double = 1.0
    ''' <summary>
    ''' PI / 20 is a 9-degree step. DthetaLent at PI / 200 is 0.9 degrees, a tenth of that step.
    ''' </summary>
    Public Const Dtheta As Double = PI / 20.0
    Public Const DthetaLent As Double = PI / 200.0
    ''' <summary>
    ''' The same 9-degree step as Dtheta.
    ''' </summary>
    Public Const Dphi As Double = PI / 20.0
    Public Const FocusX As Double = 0.0
    Public Const FocusY As Double = 0.0
    Public Const FocusZ As Double = 0.0

    Public points(,) As Point3D
    Public Klasses(,) As Byte
    Public DoitTracer(,) As Boolean
    Public NumX As Single
    Public NumZ As Single
    Public Tourne As Byte
    Public Size3D As Double

    Public ContourCarreau As Integer
    Public EyeR As Double
    Public EyeTheta As Double
    Public EyePhi As Double
    Public TraceOmbre As Boolean

    Public DejaEnregistreCarte3D As Boolean
    Public Maillage3DElementPost(,,) As PointF

    Public TypeAffichage3D As String
    Public NclassesFroides As Integer
    Public TheGrid As ValeyGrid3D

    Public RangVariablesDansCalculateur() As Long 'CalculerVar     'CalculerIndi     NClassif
    Public nNouvellesVariablesCalculateur As Long
    Public RangVariables_Q_DansLocalGlobal() As Long
    Public RangVariables_Niveaux_DansLocalGlobal() As Long
    Public NumerateurGlobalLocal() As Double
    Public DenominateurGlobalLocal() As Double
    Public IdenGlobalLocal() As String
    Public LongueurMaxIdenGlobalLocal As Long
    Public OrdreVoisinageEnCours As Long
    Public YaFichierCommandes As Boolean
    Public YaMacroEnCours As Boolean
    Public YaEuMacro As Boolean
    Public YaMacroOuverteMenu As Boolean

    Public FileStreamCMD As System.IO.StreamWriter
    Public FichierCMD As String
    Public FichierMacro As String
    Public FichierFondCMD As String
    Public FichierStatistiqueCMD As String
    Public FichierStat As String
    Public FileStreamMacro As System.IO.StreamReader
    Public NomFeuilleExcelSelectionnee As String

    Public FichierCarteMacro As String
    Public FormatFichierCarteMacro As String

    Public YaTraceMacro As Boolean
    Public YaPauseMacro As Boolean

    Public TexteMacro As String

    Public PoidsBatons As Boolean
    Public BornesMacro As String
    Public Bornes123Macro As String
    Public SeparMacro As String
    Public NomFichierMacro As String
    Public TexteEnteMacro As String

    Public RangVoisinMaximum As Long
    Public ProfilsClasses(,,) As Double

    Public YaEnregistrerMultiv As Boolean

    Public YaExplo As Boolean
    Public YaGraphBivarExplo As Boolean
    Public YaDiagTriExplo As Boolean

    Public EnregistrementGraphique As Boolean

    Public RangVariablesGraphiqueBivarie() As Long   'CalculerVarBivarie   NClassifBivarie
    Public AbscissesExplo() As Double
    Public OrdonneesExplo() As Double
    Public ModalGraphBivar() As String
    Public IdenExplo() As String
    Public NomExplo() As String
    Public PointExploClic() As Point
    Public BitmapGraphBivarExplo As Bitmap
    Public AffichageGraphBivarExplo As Graphics
    Public MetaFichierGraphiqueBivarExplo As Imaging.Metafile
    ''' <summary>
    ''' 1001 names, indices 0 to 1000; the two estimate arrays further down have the same bounds.
    ''' </summary>
    Public TousLesNoms(1000) As String

    Public CoeffA As Double
    Public CoeffB As Double
    Public CoeffR As Double
    Public CoeffR2 As Double
    Public YaLowess As Boolean
    Public NLowess As Long
    Public XLowess() As Double
    Public YLowessEstim() As Double
    Public XLigneEstimNiveaux(1000) As Double
    Public YLigneEstimNiveaux(1000) As Double

    Public PointDepartLasso As Point
    Public PointInitial As Point
    Public PointEnCours As Point
    ''' <summary>
    ''' Created empty at module initialisation. ListArrayX and ListArrayY are untyped ArrayLists, so
    ''' values read back from them need casting.
    ''' </summary>
    Public PathSelection As New System.Drawing.Drawing2D.GraphicsPath
    Public ListArrayX As New ArrayList
    Public ListArrayY As New ArrayList

    Public RangVariablesDiagTri() As Long   'CalculerVarDiagTri   NClassifDiagTri
    Public X_DiagTri() As Double
    Public Y_DiagTri() As Double
    Public Z_DiagTri() As Double
    Public ModalDiagTri() As String
    Public IdenDiagTri() As String
    Public PremierPointZoomDiagTri As Point
    Public SecondPointZoomDiagTri As Point
    Public YaZoomEnCours As Boolean
    Public XtriangleMin As Double
    Public XtriangleMax As Double
    Public YtriangleMin As Double
    Public YtriangleMax As Double
    Public ZtriangleMin As Double
    Public ZtriangleMax As Double

    Public RangVariablesColoriageDiagTriExplo() As Long   'CalculerVarColoriageDiagTri   NClassifColoriageDiagTri
    Public BitmapDiagTriExplo As Bitmap
    Public AffichageDiagTriExplo As Graphics
    Public MetaFichierGraphiqueDiagTriExplo As Imaging.Metafile

    Public YaLienNouveau As Boolean
    Public PosPointA As Long
    Public PosPointB As Long
    Public CoadjacencesChoro() As String
    Public nCartesCoadjacencesChoro As Long

    Public ValeurProgressionBarre As Long
    Public CranEnCours As Long
    Public NomsDansStats As Boolean
    Public nRessource As Long
    Public LangueShort As String
    Public YaCarteClipboard As Boolean
    Public EMFsansLegende As Boolean
    Public NouveauBoutonCouleur As Integer
    Public YaFondEtStatsOuverts As Boolean

    Public SizeNom As Long
    Public okVariableNom As Boolean
    Public NomVariableNom As String

    Public YaNouvelleGammeCouleursDiscretes As Boolean
    Public nbNouvellesCouleursDiscretes As Long
    Public FichierCouleursDiscretes As String
    Public NomFeuilleCouleursModal As String
    Public SelectionFeuilleCouleursDiscretes As Boolean
    Public DebuMouseMove As Double

    Public YaMailleMessage As Boolean

    Public BornesChangees As Boolean

    Public NumCouleurFondHabillage As Integer
    Public FrameworkEnCours As String   'en Net ou sur l'ancienne Framework ?
    Public HauteurMaille As Double
    Public AfficherErreurEncodageSHP As Boolean

    Public nUnitesMax As Long

    Public VersionDeWindows As String
    ''' <summary>
    ''' Resets display, colour, classification, legend and macro-separator state.
    ''' FichierEMFMultipleEffacerTout and InitialiserVariablesCartes are called partway through, so
    ''' any field they read that this method sets later still holds its previous value when they
    ''' run.
    ''' </summary>
    Public Sub InitialiserDonnées()
        YaAffichageMultiple = False
        FichierEMFMultipleEffacerTout()
        NouvellesVariablesAjoutees = False
        nCartesCoadjacencesChoro = 0
        ' With the count at 0, ReDim produces a one-element array at index 0 and drops the earlier
        ' contents.
        ReDim CoadjacencesChoro(nCartesCoadjacencesChoro)
        ReDim FondDisc(0)
        YaLowess = False
        EnregistrementGraphique = False
        ' Under the coding listed above ChangeCouleur, 1 selects the colour gradient, and 0 for
        ' OldGammeCouleur is the grey gradient.
        GammeCouleur = 1
        OldGammeCouleur = 0
        ChangeCouleur = 0
        GammeCouleurHabillage = Color.Black
        YaNouvelleGammeCouleursDiscretes = False
        SelectionFeuilleCouleursDiscretes = False
        NumCouleurFondHabillage = 1

        TypeCarteEnCours = ""
        TypeDiscret = 1
        ' The label carries the same 6 as Nclas, and both are set together here.
        NomDiscret = "[Q6]"
        Nclas = 6
        BorneChange = -1
        nManquantesDansFond = 0
        nManquantesDansCopieVariable = 0
        OrdreVoisinageEnCours = 0 'indicateur d'ordre Global (0), Local (1) ou Composite (autre)
        EpaisseurLigneEnCours = 10

        ' PostScript document-structuring comment lines, stored as given in entries 1 to 9.
        PrologAI(1) = "%%BoundingBox: 13 181 439 605"
        PrologAI(2) = "%%HiResBoundingBox: 13 181 439 605"
        PrologAI(3) = "%AI3_TemplateBox: 298.5 420.3896 298.5 420.3896"
        PrologAI(4) = "%AI3_TileBox: 10 31 586 835"
        PrologAI(5) = "%AI5_ArtSize: 595.2756 841.8898"
        PrologAI(6) = "%AI5_OpenToView: -356 853.8896 1 1586 1056 26 0 1 12 90 0 0"
        PrologAI(7) = "%%PageOrigin:10 31"
        PrologAI(8) = "%%AI3_PaperRect:-10 837 585 -5"
        PrologAI(9) = "%%AI3_Margin:10 -33 -9 5"
        ' Index 0 holds the number of filled header lines, 1 through 9, as text.
        PrologAI(0) = "9"

        InitialiserVariablesCartes()

        YaCarteClipboard = False
        EMFsansLegende = False
        NouveauBoutonCouleur = 0
        NomVariableNom = ""
        ' Str always writes a period as the decimal separator regardless of regional settings, so
        ' the text form of -1E+99 is the same on every machine.
        StringManquant = Str(-1.0E+99)

        ' A row of 150 asterisks.
        SeparMacro = StrDup(150, "*")

        InitialiserCheckCerclesLegende()

        ' Reads the description of the running runtime, then reduces it just below to one of two
        ' labels, ".NET" or "Framework". And evaluates both InStr calls.
        FrameworkEnCours = (Runtime.InteropServices.RuntimeInformation.FrameworkDescription)
        ' ".NET 8.0.1" or ".NET Core 3.1" is the modern runtime; ".NET Framework 4.8" and Mono, which
        ' runs the framework's assemblies, are the framework.
        If InStr(1, FrameworkEnCours, ".NET", CompareMethod.Binary) = 1 And InStr(1, FrameworkEnCours, ".NET Framework", CompareMethod.Binary) = 0 Then FrameworkEnCours = ".NET" Else FrameworkEnCours = "Framework"

        AfficherErreurEncodageSHP = False

    End Sub

    ''' <summary>
    ''' Loads every non-empty line of Sprache.spr into ResourceTraduction, starting at index 1.
    ''' Lines without Z_Date must cycle through the suffixes _A to _K in order, each followed by a
    ''' tab; any failure shows the offending line and stops the program with End. RechercheResource
    ''' reads language k at indices k, k+10, k+20 and so on.
    ''' </summary>
    Public Sub LireTraduction()
        Dim NumChamps As Long
        Dim LigneTraduction As String
        Dim Languesok As String
        ' Index 0 is unused, so NumChamps 1 to 10 picks its suffix directly. The list skips _I,
        ' going from _H to _J.
        Dim Langues(10) As String
        Langues(1) = "_A"
        Langues(2) = "_B"
        Langues(3) = "_C"
        Langues(4) = "_D"
        Langues(5) = "_E"
        Langues(6) = "_F"
        Langues(7) = "_G"
        Langues(8) = "_H"
        Langues(9) = "_J"
        Langues(10) = "_K"

        ' The path is built from the executable's folder, not the working directory. File.OpenRead
        ' throws if the file is absent, before any line is read.
        Dim Ioo As System.IO.Stream = IO.File.OpenRead(System.IO.Path.GetDirectoryName(reflection.assembly.getexecutingassembly.location) & "\Sprache.spr")
        ' Encoding.Default is the system ANSI code page on .NET Framework but UTF-8 on .NET Core
        ' and later, so the same file can decode differently depending on the runtime.
        Dim StreamReader As New IO.StreamReader(Ioo, System.Text.Encoding.Default)
        nRessource = 0
        NumChamps = 0
        Do
            LigneTraduction = StreamReader.ReadLine
            ' Empty lines are neither stored nor counted. The end-of-file Nothing passes through
            ' this test so the loop condition can stop on it.
            If LigneTraduction IsNot Nothing AndAlso LigneTraduction.Length = 0 Then Continue Do
            nRessource = (nRessource + 1)
            ' At end of file this stores Nothing one slot past the last real line; the decrement
            ' after the loop takes that slot back off the count.
            ResourceTraduction(nRessource) = LigneTraduction
            ' Lines containing Z_Date are stored but do not advance the language cycle. The
            ' Nothing test also excludes the end-of-file value.
            If InStr(1, LigneTraduction, "Z_Date") = 0 And LigneTraduction <> Nothing Then
                NumChamps = NumChamps + 1
                Languesok = Langues(NumChamps)
                ' InStr finds the expected suffix anywhere in the line and returns 0 when it is
                ' absent.
                If InStr(1, LigneTraduction, Languesok) <= 0 Then
                    MsgBox("Erreur à la ligne :" & nRessource.ToString & vbCrLf & vbCrLf & "Mauvaise séquence de langues" & vbCrLf & vbCrLf & LigneTraduction, MsgBoxStyle.OkOnly, "Rennodex")
                    End
                End If
                ' Languepos is one past the start of the suffix, so Mid at Languepos + 1 reads the
                ' character just after the two-character suffix. For "Ouvrir_A" followed by a tab,
                ' the suffix starts at 7, Languepos is 8, and position 9 must hold the tab.
                Dim Languepos As Long = InStr(1, LigneTraduction, Languesok) + 1
                If Mid(LigneTraduction, Languepos + 1, 1) <> vbTab Then
                    MsgBox("Erreur à la ligne :" & nRessource.ToString & vbCrLf & vbCrLf & "Absence de tabulation" & vbCrLf & vbCrLf & LigneTraduction, MsgBoxStyle.OkOnly, "Rennodex")
                    End
                End If
                ' After _K the cycle restarts, so the next stored line must carry _A.
                If NumChamps = 10 Then NumChamps = 0
            End If
        Loop Until LigneTraduction Is Nothing
        ' Drops the Nothing stored at end of file, so nRessource counts only real lines.
        nRessource = nRessource - 1
        ' Trims the array to indices 0 to nRessource and keeps the lines read.
        ReDim Preserve ResourceTraduction(nRessource)
        StreamReader.Close()
        Ioo.Close()
        ' Every load resets the active language to _A.
        LangueShort = "_A"      ' Sinon surprise

    End Sub

    ''' <summary>
    ''' Maps LangueShort to a column from 1 to 10, falling back to 1 for an unknown suffix. It then
    ''' scans only that language's lines, stepping by 10, for one that begins with the name plus the
    ''' suffix, compared case-sensitively, and returns the text after the first tab. With "_C" it
    ''' checks indices 3, 13, 23 and so on.
    ''' </summary>
    Public Function RechercheResource(ByVal NomResource As String) As String
        ' Until LireTraduction has loaded lines, every lookup returns an empty string and shows no
        ' message.
        If nRessource <= 0 Then Return ""
        Dim NomResourceTraduit As String = NomResource & LangueShort

        Dim Langue As Integer
        Select Case LangueShort
            Case "_A"
                Langue = 1
            Case "_B"
                Langue = 2
            Case "_C"
                Langue = 3
            Case "_D"
                Langue = 4
            Case "_E"
                Langue = 5
            Case "_F"
                Langue = 6
            Case "_G"
                Langue = 7
            Case "_H"
                Langue = 8
            Case "_J"
                Langue = 9
            Case "_K"
                Langue = 10
            Case Else
                Langue = 1
        End Select
        Dim lignetrouvee As String = ""
        Dim posTab As Long
        For i As Long = Langue To nRessource Step 10
            ' Only a match at position 1 counts, so the key "Ab_C" does not match a line that
            ' begins "XAb_C".
            If InStr(1, ResourceTraduction(i), NomResourceTraduit, CompareMethod.Binary) = 1 Then
                lignetrouvee = ResourceTraduction(i)
                ' When the line has no tab, InStr gives 0, posTab becomes 1, and the whole line is
                ' returned, name included.
                posTab = InStr(1, lignetrouvee, vbTab) + 1
                lignetrouvee = Mid(lignetrouvee, posTab)
                Return lignetrouvee
            End If
        Next

        ' Reached only when no line matched. MsgBox returns 2 for Cancel, which ends the program;
        ' OK falls through and the function returns an empty string.
        If lignetrouvee = "" Then
            If MsgBox("Erreur sur la ressource " & NomResource, vbOKCancel, "Traduction") = "2" Then End
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Sets every legend check to 1 and every value check to -1 over indices 1 to 6 by 1 to 5.
    ''' </summary>
    Public Sub InitialiserCheckCerclesLegende()
        For i As Long = 1 To 6
            For j As Long = 1 To 5
                CheckCerclesLegende(i, j) = 1
                CheckValeursCerclesLegende(i, j) = -1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Evaluated once when the module initialises. The derived folder path ends in a backslash, so
    ''' a file name can be appended to it directly.
    ''' </summary>
    Public CheminMesDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Public CheminMesDocumentsRennodex As String = CheminMesDocuments & "\Rennodex alias\"

    ''' <summary>
    ''' A value type, so assigning one AgregType to another copies all three fields.
    ''' </summary>
    Structure AgregType
        Dim TISA As Long
        Dim TISB As Long
        Dim TDIS As Double
    End Structure

    ''' <summary>
    ''' Fixed-size work arrays with inclusive bounds: TrendB has 16 entries, TrendE 7 by 7, and
    ''' TrendD 16 by 16.
    ''' </summary>
    Public TrendB(15) As Double
    Public TrendE(6, 6) As Double
    Public TrendD(15, 15) As Double
    Public TrendZ(3) As Double
    Public TrendY(6) As Double
    Public TrendG(10) As Double
    Public TrendH(15) As Double

    Public TrendX(15) As Double

    Public TrendGG(10, 10) As Double
    Public TrendHH(15, 15) As Double

    ''' <summary>
    ''' Five entries and a 5 by 5 matrix, indices 0 to 4.
    ''' </summary>
    Public TauxVarianceExpliquee(4) As Double
    Public Projector(4, 4) As Double

    ''' <summary>
    ''' A single Form2 instance, created when the module first initialises and shared by every
    ''' caller of Fform2.
    ''' </summary>
    Public Fform2 As Form2 = New Form2

End Module
