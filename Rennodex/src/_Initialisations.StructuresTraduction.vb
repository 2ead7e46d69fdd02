' Holds the program's shared state in one module: structure types for map layers, statistics rows
' and 3D grid points, plus public arrays, flags and constants that other code reads and writes
' directly. InitialiserDonnées resets map and colour defaults, empties the co-adjacency list and
' fills the PostScript prolog lines. LireTraduction loads every line of a translation file into
' ResourceTraduction and sets the language suffix, and RechercheResource later finds entries by
' key plus that suffix. Lookups only return text after LireTraduction has run; before that
' nRessource is zero and they return Nothing without any message.
Imports System.IO

Module _initialisations

    ''' <summary>
    ''' Pairs an identifier with a colour; TabloCouleursDiscretes keeps 1001 of these, indices 0 to
    ''' 1000.
    ''' </summary>
    Structure NewCouleurDiscrete
        Dim IdenCouleurDiscrete As String
        Dim RGBCouleurDiscrete As Color
    End Structure

    ''' <summary>
    ''' One named row carrying two parallel Double arrays of coordinates; the observation variant
    ''' below adds an identifier beside the name.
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

    ''' <summary>
    ''' Couples a word with the colour used to show it; TabloMotsSql holds the list of these pairs.
    ''' </summary>
    Structure TexteSQL
        Dim MotSQL As String
        Dim CouleurMotSQL As Color
    End Structure

    Public TabloMotsSql() As TexteSQL

    Public TabloStat() As LigneStat
    Public FusionTabloStat() As LigneStat

    ''' <summary>
    ''' Created when the module is first touched; the path fields below read from it during that
    ''' same initialisation.
    ''' </summary>
    Public WindowsShell As New IWshRuntimeLibrary.WshShell
    Public RaccourcisFichier As IWshRuntimeLibrary.IWshShortcut
    ''' <summary>
    ''' Module fields are initialised in declaration order, so this line must stay below
    ''' WindowsShell or it would read a field that is still Nothing.
    ''' </summary>
    Public CheminMesDocuments As String = WindowsShell.SpecialFolders.Item("MyDocuments")
    ''' <summary>
    ''' Ends with a backslash so a file name can be appended directly, for example "C:\Docs" gives
    ''' "C:\Docs\Rennodex alias\".
    ''' </summary>
    Public CheminMesDocumentsRennodex As String = CheminMesDocuments & "\Rennodex alias\"

    ''' <summary>
    ''' One map layer: its name, the count of its units and missing units, and the units themselves
    ''' in DataCalque.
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
    ''' One unit of a layer, with the same outline held twice, in source coordinates (CoordAI) and
    ''' in screen coordinates (CoordEcran), plus the statistics row matched to it.
    ''' </summary>
    Structure DataAI
        Dim Iden As String
        Dim Nom As String
        Dim Segment As Long
        Dim NumCoordAI As Long
        Dim CoordAI() As PointF
        Dim CoordEcran() As PointF
        Dim Stat As LigneStat
    End Structure

    Public YaAffichageMultiple As Boolean
    Public FichierFond As String
    Public FondAI() As CalquesAI
    Public LectureFichierEnCours As Boolean
    Public TransparenceKML As String

    Public CarteChoro() As Choro
    ''' <summary>
    ''' Per-polygon record for choropleth maps; colours for PostScript output are kept as text while
    ''' screen colours use Color, and the point-cloud and bounding-box fields share the same record.
    ''' </summary>
    Public Structure Choro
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
        Dim ValeurStatPoids As String
        'Ajout 09/10 pour inclure les nuages de points
        Dim NumPointsNuages As Double
        Dim CoordNuagesAI() As PointF
        Dim CoordNuagesEcran() As PointF
        Dim ValeurStatNuagesAbs As Double
        Dim ValeurStatNuagesSignee As Double
        Dim ValeurStatNuagesPositive As Long
        Dim CouleurPointNuages As Color
        Dim CouleurPointNuagesPost As String
        Dim NumSegment As Double
        'Ajout 19/04/2011 pour calculer les coordonnees en metres (utiles pour calcul distances)
        Dim XminPolyAI As Double
        Dim XmaxPolyAI As Double
        Dim YminPolyAI As Double
        Dim YmaxPolyAI As Double
        Dim XminPolyEcran As Double
        Dim XmaxPolyEcran As Double
        Dim YminPolyEcran As Double
        Dim YmaxPolyEcran As Double
    End Structure

    Public CarteEnCercles() As Cercle
    ''' <summary>
    ''' Per-unit record for proportional circle maps, with the radius kept both in screen and source
    ''' units and the value stored both as absolute and signed.
    ''' </summary>
    Public Structure Cercle
        Dim IdenCercle As String
        Dim NomCercle As String
        Dim CoordCercleAI As PointF
        Dim CoordCercleEcran As PointF
        'Modif 02/11 ajout cercles chroma
        Dim ValeurStatCercleAbs As Double
        Dim ValeurStatCercleSignee As Double
        Dim ValeurStatPositive As Boolean
        Dim RayonCercleEcran As Double
        Dim RayonCercleAI As Double
        Dim Disque As Boolean
        Dim CouleurDisquePost As String
        Dim CouleurCirconferencePost As String
        Dim ValeurStatCouleur As String
        Dim ClasseStatCouleur As Double
        Dim CouleurDisque As Color
        'Ajout 09/12/15
        Dim CouleurSurfaceCerclePost As String
        Dim ValeurStatPoids As String
        Dim ASTEstimations As Double
        Dim ASTResidus As Double
    End Structure
    ''' <summary>
    ''' Declared with upper bound 5, so it holds six legend circles, indices 0 to 5.
    ''' </summary>
    Public LegendeCarteCercle(5) As LegendeCercle
    Public Structure LegendeCercle
        Dim NomCercle As String
        Dim RayonCercleAI As Double
        'Modif 09/02 ajout cercles chroma
        Dim ValeurStatCercleSignee As Double
        Dim PositionCercle As Long
        Dim Disque As Boolean
        Dim CouleurDisquePost As String
        Dim CouleurCirconferencePost As String
    End Structure

    Public CarteEnLignes() As Ligne
    ''' <summary>
    ''' Per-unit record for line maps, with thickness kept both on screen and in source units.
    ''' </summary>
    Public Structure Ligne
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
        Dim ValeurStatPoids As String


    End Structure

    Public CarteEnCerclesMultiples() As CercleMultiple
    ''' <summary>
    ''' One centre with several circles, one per variable; ValeurStatCercle, the radius arrays and
    ''' AnglesCercles are indexed alike.
    ''' </summary>
    Public Structure CercleMultiple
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

    'Ajout 05/02/2016
    Public Structure Point3D
        Public coord() As Double
        Public trans() As Double
    End Structure

    Public nVarEnCerclesMultiples As Long
    Public VariableMaximorum As Long
    Public CalqueCarteSurface As Long
    Public CalqueCarteCercle As Long
    Public CalqueCarteLigne As Long

    Public NumCalquesAI As Int32

    Public NumColFichierStat As Int32
    Public NomColFichierStat() As String
    Public NumLignesFichierStat As Long

    Public NumVarStat As Int32 'le nombre de variables creees pour les couleurs chorochromes
    Public NomVarStat() As String
    Public NomVarStatSansType() As String
    Public TypeStat() As String
    Public NouvelleVariable() As Boolean

    ''' <summary>
    ''' ValeurStat holds values as strings, so missing ones are written with the StringManquant
    ''' marker rather than a numeric sentinel.
    ''' </summary>
    Public Structure LigneStat 'La structure pour creer la matrice regroupant les stats par com
        Dim Matched As Integer
        Dim Iden As String
        Dim Nom As String
        Dim ValeurStat() As String
        Dim nPointsBertin As Long 'Pour connaitre le nombre de variables pour passer au format points Bertin
    End Structure

    Public FusionNumColFichierStat As Int32
    Public FusionNomColFichierStat() As String
    Public FusionNumLignesFichierStat As Long

    Public FusionNumVarStat As Integer
    Public FusionNomVarStat() As String
    Public FusionNomVarStatSansType() As String
    Public FusionTypeStat() As String

    ''' <summary>
    ''' Two Long fields and one Double grouped as a single record.
    ''' </summary>
    Public Structure AgregType
        Dim TISA As Long
        Dim TISB As Long
        Dim TDIS As Double
    End Structure

    Public TypesVariablesDansNomsVariables As Boolean

    'initialisation des categories / couleurs choro
    Public GammeCouleur As Integer
    Public OldGammeCouleur As Integer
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

    Public NumBoutonCouleurModalite As Long
    Public Modalites() As String
    Public EffectifModalite() As Long
    Public nModalites As Long

    'initialisation des langues
    Public Langue As String
    Public StringManquant As String

    'Determination du Bbox de toutes les cartes affichees
    Public XminTousCalques As Double
    Public YminTousCalques As Double
    Public XmaxTousCalques As Double
    Public YmaxTousCalques As Double

    Public XminEcranTousCalques As Double
    Public YminEcranTousCalques As Double
    Public XmaxEcranTousCalques As Double
    Public YmaxEcranTousCalques As Double

    'Determination du Bbox AI/Ecran
    Public Facteur_AI_EcranX As Double
    Public Facteur As Double
    Public CentrageY As Double
    ''' <summary>
    ''' Declared with Dim, so unlike the surrounding Public fields it is visible only inside this
    ''' module.
    ''' </summary>
    Dim ViaAffichageMultiple As Boolean

    Public nManquantesDansFond As Long
    Public nManquantesDansCopieVariable As Long
    Public BorneChange As Int32
    Public BorneChangeBis As Int32
    Public XXavant As Int32
    Public ControleBoutonPresser As Int32

    'Initialisation des variables pour le fichier AI
    Public PrologAI(50) As String
    Public VieuxPostscript As Boolean

    'Initialisation de l'entete postscript
    Public FileStreamAI As StreamWriter

    'Gestion des calques derives
    Public NomCalqueHabillageClic As String
    Public CouleurHabillageFond As String
    Public NumCalquePolyMax As Integer
    Public NomCalqueHabillageCarteCercle As String

    'Initialisations pour les cartes choro
    Public PositionsVarCouleur() As Long 'Array qui contient toutes les variables affictees comme couleur
    Public PositionsVarPoids() As Long 'Array qui contient toutes les variables affictees comme poids
    Public PositionsVarCercle() As Long 'Array qui contient toutes les variables affictees comme cercle
    Public NumVarSelectCouleur As Long
    Public NumVarSelectCercle As Long

    'Modif 28/03 initialiser le LastX et LastY des legendes
    Public LegendeLastXEcran As Int32
    Public LegendeLastYEcran As Int32
    Public LegendeLastXPost As Double
    Public LegendeLastYPost As Double

    'Ajout 29/09 pinceaux pour cartes choro, nuages points et lignes
    Public PinceauxChoro() As SolidBrush
    Public PinceauxChoroPost() As String
    Public PlumeChoroPost() As String

    'Sensibilite de l'interface (permet de selectionner les formes que l'on voudrait modifier)
    Public NumericUpDownCercleValeur As Long
    Public Negatif_Positif As Boolean

    'graphique en histogramme
    Public CarteBitmap As Bitmap = Nothing
    Public AffichageCarte As Graphics = Nothing
    Public MetaFichier As System.Drawing.Imaging.Metafile = Nothing

    'variable pour la carte choro
    Public ValeurPoint As Double
    Public ValeurPointSignee As Double
    Public Negatif_PositifNuages As Long

    'Variables lies aux lissages
    Public TypeLissage As String
    Public Maillage As Terrain5.QuadMesh
    Public nCellules As Long
    Public MaillageElement() As Rectangle
    Public MaillageElementDoitTracer() As Boolean
    Public MaillageElementPost() As RectangleF
    Public MaillageElementClasse() As Long
    Public MaillageValeur() As Double
    Public nMaillesX As Long
    Public nMaillesY As Long
    ''' <summary>
    ''' Each of the three colour-component tables is 22 by 22, indices 0 to 21 in both dimensions.
    ''' </summary>
    Public CouleurLissage_R(21, 21) As Integer
    Public CouleurLissage_G(21, 21) As Integer
    Public CouleurLissage_B(21, 21) As Integer

    Public TexteMethode As String
    ''' <summary>
    ''' A Region built with no arguments covers the whole plane until it is narrowed.
    ''' </summary>
    Public RegionHabillage As New Region

    Public YaRegionHabillage As Boolean
    Public YaChangeResolutionMaillage As Boolean

    Public TrendB(15) As Double
    Public TrendE(6, 6) As Double
    Public TrendD(15, 15) As Double
    Public TrendX(15) As Double
    Public TrendGG(10, 10) As Double
    Public TrendHH(15, 15) As Double
    Public TrendZ(3) As Double
    Public TrendY(6) As Double
    Public TrendG(10) As Double
    Public TrendH(15) As Double
    Public TauxVarianceExpliquee(4) As Double
    Public Limites() As Double
    Public LimitesPost() As Double
    Public HuffPlumeLimitesPost As String
    Public PointMesurePinceauPost As String
    Public YaTraceLimite As Boolean
    Public ErreurCalculLimite As Boolean
    Public ErreurCalculGradient As Boolean
    Public DejaEnregistreNouvelleVariable As Boolean
    Public NouvellesVariablesAjoutees As Boolean '= True si la stat, et donc la carte contient des nvelles variables
    Public DejaEnregistreCarte3D As Boolean
    Public TheGrid As _3D.ValeyGrid3D

    'Ajout 05/02/2016
    Public TypeAffichage3D As String
    ''' <summary>
    ''' Angle steps are fractions of PI: Dtheta and Dphi are PI/20, 9 degrees per step, and
    ''' DthetaLent is PI/200, 0.9 degrees, ten times finer.
    ''' </summary>
    Public Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' Equal to the largest Int32 value, stored as a Double.
    ''' </summary>
    Public Const INFINITY As Double = 2147483647.0
    ''' <summary>
    ''' The two projection modes are Double constants, 0 for parallel and 1 for perspective.
    ''' </summary>
    Public Const m3Parallel As Double = 0
    Public Const m3Perspective As Double = 1
    Public Const Dtheta As Double = PI / 20
    Public Const DthetaLent As Double = PI / 200
    Public Const Dphi As Double = PI / 20
    Public Const FocusX As Double = 0.0
    Public Const FocusY As Double = 0.0
    Public Const FocusZ As Double = 0.0
    Public Projector(4, 4) As Double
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
    Public Maillage3DElementPost(,,) As PointF
    Public NclassesFroides As Integer


    '----------------------- init des proc stat non parametriques ------------------------
    Public Fform2 As New Form2
    Public RangVariablesDansCalculateur() As Long
    Public nNouvellesVariablesCalculateur As Long


    '----------------- init des proc stat parametriques ---------------
    Public Fform5 As New Form5

    '------------------------ Init du global-local --------------------------
    Public RangVariables_Q_DansLocalGlobal() As Long
    Public RangVariables_Niveaux_DansLocalGlobal() As Long
    Public NumerateurGlobalLocal() As Double
    Public DenominateurGlobalLocal() As Double
    Public IdenGlobalLocal() As String
    Public LongueurMaxIdenGlobalLocal As Long

    '----------------------- init du voisinage ------------------------
    Public OrdreVoisinageEnCours As Long
    ''' <summary>
    ''' For each centre unit, its position and identifier, plus two-dimensional arrays of neighbour
    ''' positions and identifiers.
    ''' </summary>
    Structure LigneVoisins
        Dim VoisinageCentrePosition As Long
        Dim VoisinageCentreIden As String
        Dim VoisinageVoisinPosition(,) As Long
        Dim VoisinageVoisinIden(,) As String
    End Structure

    '----------------------- init des methodes statistiques--------------------------
    '*************Lowess
    Public YaLowess As Boolean
    Public NLowess As Long
    Public XLowess() As Double
    Public YLowessEstim() As Double

    Public YaFichierCommandes As Boolean
    Public YaMacroEnCours As Boolean
    Public YaEuMacro As Boolean
    Public YaMacroOuverteMenu As Boolean
    Public FileStreamCMD As StreamWriter
    Public FichierCMD As String
    Public FichierMacro As String
    Public FichierFondCMD As String
    Public FichierStatistiqueCMD As String
    Public FichierStat As String
    Public FileStreamMacro As StreamReader
    Public NomFeuilleExcelSelectionnee As String
    Public FichierCarteMacro As String
    Public FormatFichierCarteMacro As String
    Public YaTraceMacro As Boolean
    Public YaPauseMacro As Boolean

    'Modif pour afficher le texte de la macro minimisee
    Public TexteMacro As String
    Public PoidsBatons As Boolean
    Public BornesMacro As String
    Public Bornes123Macro As String
    Public SeparMacro As String
    '------------------------ Calcul Autocorrélation----------
    Public AutoCorrMoran(10) As Double
    Public AutoCorrGeary(10) As Double
    Public RangVoisinMaximum As Long

    'Personnalisation des analyses de données
    Public ADPositionsNouvellesVariables() As Long
    Public ADNombreNouvellesVariables As Long
    Public YaACP As Boolean

    '---------------------init des CAH-------------------
    Public RepertoireProfilsCAH As String = CheminMesDocuments & "\ProfilsCAH\"
    Public CAHopt As Long

    ''' <summary>
    ''' Three arrays declared on one line; each still needs its own ReDim before use.
    ''' </summary>
    Public indiceCah(,) As Double, EffectifsCah(,) As Long, Dicot(,) As Long
    Public RangNiveauTotal As Integer, VarianceTotale As Double
    Public Aine() As Long
    Public TauxInertieCumul() As Double
    Public ProfilsClasses(,,) As Double
    Public ListeVariablesProfilsClasses() As String
    Public NombreProfils As Long
    Public NomsProfils() As String
    Public YaEnregistrerMultiv As Boolean
    '------------------------------------------------------------------------
    Public YaExplo As Boolean
    Public YaGraphBivarExplo As Boolean
    Public YaDiagTriExplo As Boolean

    Public CopieTabloStat() As String 'Backup tableau des stats

    'Gestion des identifiants carto
    Structure LocalisationIdentifiant
        Dim IdenLoc As String
        Dim IdenPos As String
    End Structure

    Public TabIdentifiantsCalqueSurfaceEnCours() As String
    Public TabRangsIdentifiantsCalqueSurfaceEnCours() As Long
    Public TabIdentifiantsCalquePointEnCours() As String
    Public TabRangsIdentifiantsCalquePointEnCours() As Long

    Public TabIdentifiantsDonneesEnCours() As String
    Public TabRangsIdentifiantsDonneesEnCours() As Long

    Public TabCerclesIdentifiants() As String
    Public TabRangsCerclesIdentifiants() As String

    'ajout du graphique bivarie
    Public EnregistrementGraphique As Boolean
    Public RangVariablesGraphiqueBivarie() As Long
    Public AbscissesExplo() As Double
    Public OrdonneesExplo() As Double
    Public ModalGraphBivar() As String
    Public IdenExplo() As String
    Public NomExplo() As String
    Public PointExploClic() As Point
    Public BitmapGraphBivarExplo As Bitmap
    Public AffichageGraphBivarExplo As Graphics
    Public MetaFichierGraphiqueBivarExplo As System.Drawing.Imaging.Metafile
    Public CoeffA As Double
    Public CoeffB As Double
    Public CoeffR As Double
    Public CoeffR2 As Double
    Public PointDepartLasso As Point
    Public PointInitial As Point
    Public PointEnCours As Point
    ''' <summary>
    ''' Starts as an empty path that selection code adds points to.
    ''' </summary>
    Public PathSelection As New System.Drawing.Drawing2D.GraphicsPath

    'ajout du diagramme triangulaire
    Public RangVariablesDiagTri() As Long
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
    Public RangVariablesColoriageDiagTriExplo() As Long
    Public BitmapDiagTriExplo As Bitmap
    Public AffichageDiagTriExplo As Graphics
    Public MetaFichierGraphiqueDiagTriExplo As System.Drawing.Imaging.Metafile

    'Ajout 30-09-2010 pour palette couleurs modalites
    Public YaLien As Boolean
    Public YaLienModal As Boolean
    Public ModalitesLiens() As String
    Public nModalTab As Long
    Public PlumesLiens() As System.Drawing.Color
    Public PlumesLiensPost() As String
    Public YaLienNouveau As Boolean
    Public PosPointA As Long
    Public PosPointB As Long

    'ajout 14 octobre 2015 - création d'une chaine de coadjacences à la volée
    Public CoadjacencesChoro() As String
    Public nCartesCoadjacencesChoro As Long

    ''' <summary>
    ''' Upper bound 200, so 201 entries.
    ''' </summary>
    Public ValeurBarreFait(200) As Long

    'Ajout 13/02
    Public CranEnCours As Long

    'Ajout 30/09
    Public NomsDansStats As Boolean

    'Traductions
    Public nRessource As Long
    ''' <summary>
    ''' LireTraduction fills indices from 1 upward, leaving index 0 unused, then shrinks the array
    ''' to the lines read; a file of 10000 lines or more overflows it on the final read.
    ''' </summary>
    Public ResourceTraduction(10000) As String
    Public LangueShort As String


    'Personnalisation des modalites de la carte discretes
    Public YaCarteClipboard As Boolean
    Public nUnitesMax As Long
    Public EMFsansLegende As Boolean

    Public NouveauBoutonCouleur As Int32
    Public YaFondEtStatsOuverts As Boolean

    Public SizeNom As Long
    ''' <summary>
    ''' Upper bound 1000, so 1001 names.
    ''' </summary>
    Public TousLesNoms(1000) As String
    Public okVariableNom As Boolean
    Public NomVariableNom As String
    Public TabloCouleursDiscretes(1000) As NewCouleurDiscrete

    Public YaNouvelleGammeCouleursDiscretes As Boolean
    Public nbNouvellesCouleursDiscretes As Long
    Public FichierCouleursDiscretes As String
    Public NomFeuilleCouleursModal As String
    Public SelectionFeuilleCouleursDiscretes As Boolean
    Public Filtrer As Boolean 'MAJ 15/11/01

    Public EpaisseurLigneEnCours As Long
    Public YaEpaisseurLigneConstante As Boolean
    Public TypeProcessus As Integer

    'Initialisations pour l'affichage multiple
    Public DerniereFenetreMultiple As System.Int32
    Public YaFondCarteDansEcran As Boolean
    Public DossierDemarrageRennodex As String

    'Initialisations pour les macros
    Public NomFichierMacro As String
    Public TexteEnteMacro As String

    'Initialisations pour les quadrants
    Public YaQuadrant As Boolean
    Public NumCarteQuadrant As Int32
    Public YaGrillePoints As Boolean

    Public BornesMemoriseesAuto(11) As Double


    'initialisationd de bornes à memoiser les legendes et histos de stats
    Public BornesInitialesHisto(11) As Double
    Public BornesMemoriseesHisto(11) As Double
    Public BornesChargees As Boolean

    Public NumCouleurFondHabillage As Int32

    ''' <summary>
    ''' Both grids are 7 by 6; InitialiserCheckCerclesLegende fills only rows 1 to 6 and columns 1
    ''' to 5.
    ''' </summary>
    Public CheckCerclesLegende(6, 5) As Int32
    Public CheckValeursCerclesLegende(6, 5) As Int32

    ''' <summary>
    ''' Resets per-session state to defaults; it does not touch the translation table, so
    ''' RechercheResource keeps working after a reset.
    ''' </summary>
    Public Sub InitialiserDonnées()
        ' Assigning Nothing to a Long stores 0; the same holds for the other Long fields set to
        ' Nothing below.
        ADNombreNouvellesVariables = Nothing
        nCartesCoadjacencesChoro = 0
        ' ReDim with bound 0 leaves a one-element array, index 0, rather than an empty one.
        ReDim CoadjacencesChoro(nCartesCoadjacencesChoro)

        YaAffichageMultiple = False
        YaLowess = False
        EnregistrementGraphique = False

        'Ajout 09/10
        TraceCarte.FichierEMFMultipleEffacerTout()

        ' Str always writes a period as decimal mark, so the marker text is the same under any
        ' regional setting and can be compared as a string.
        StringManquant = Str(-1.0E+99) 'puisque c'est le seul nombre impossible dans un fichier stat, on l'utilise comme marqueur de manquant
        NouvellesVariablesAjoutees = False

        ' Default colour settings: range 1, with the previous range 0 so that it differs from the
        ' current one.
        GammeCouleur = 1
        OldGammeCouleur = 0
        ChangeCouleur = 0
        GammeCouleurHabillage = Color.Black
        TypeCarteEnCours = ""
        ' The default classification uses six classes, set both as Nclas and in the label
        ' NomDiscret.
        TypeDiscret = 1
        NomDiscret = "[Q6]"
        Nclas = 6
        ' BorneChange starts at -1 while the other counters start at 0.
        BorneChange = -1
        nManquantesDansFond = Nothing
        nManquantesDansCopieVariable = Nothing
        OrdreVoisinageEnCours = Nothing
        EpaisseurLigneEnCours = 10

        'initialiser le prolog AI
        PrologAI(1) = "%%BoundingBox: 13 181 439 605"
        PrologAI(2) = "%%HiResBoundingBox: 13 181 439 605"
        PrologAI(3) = "%AI3_TemplateBox: 298.5 420.3896 298.5 420.3896"
        PrologAI(4) = "%AI3_TileBox: 10 31 586 835"
        PrologAI(5) = "%AI5_ArtSize: 595.2756 841.8898"
        PrologAI(6) = "%AI5_OpenToView: -356 853.8896 1 1586 1056 26 0 1 12 90 0 0"
        PrologAI(7) = "%%PageOrigin:10 31"
        PrologAI(8) = "%%AI3_PaperRect:-10 837 585 -5"
        PrologAI(9) = "%%AI3_Margin:10 -33 -9 5"
        ' Index 0 receives "9", the number of entries filled above (1 to 9), and is written last
        ' after them.
        PrologAI(0) = "9"

        'initialiser les variables des cartes
        InitialiserVariablesCartes()

        YaCarteClipboard = False
        EMFsansLegende = False
        NouveauBoutonCouleur = 0
        NomVariableNom = ""
        YaNouvelleGammeCouleursDiscretes = False
        SelectionFeuilleCouleursDiscretes = False
        ' A separator made of 150 asterisks.
        SeparMacro = StrDup(150, "*")
        NumCouleurFondHabillage = 1
        ' Runs last so the legend grids are reset after the map variables.
        InitialiserCheckCerclesLegende()
    End Sub

    ''' <summary>
    ''' Reads the whole translation file into ResourceTraduction, one line per entry, then sets the
    ''' default language suffix.
    ''' </summary>
    Public Sub LireTraduction()
        Dim i As Long
        Dim FichierResource As String

        FichierResource = System.Reflection.Assembly.GetExecutingAssembly().Location
        i = InStr(1, FichierResource, "Rennodex.exe")
        ' Only the text before "Rennodex.exe" in the assembly path is kept, so the executable
        ' must carry that name and Sprache.spr must sit in the same folder. For
        ' C:\Apps\Rennodex.exe the file read is C:\Apps\Sprache.spr.
        FichierResource = Mid(FichierResource, 1, i - 1) & "Sprache.spr"

        Dim ligneCourante As String
        ' No error handling here: a missing file makes File.OpenRead throw, and the exception goes
        ' to the caller.
        Dim Afile As Stream = File.OpenRead(FichierResource)
        ' Encoding.Default uses the system's ANSI code page, so the file must be saved in that
        ' encoding for accented text to read back correctly.
        Dim Fichier As New StreamReader(Afile, System.Text.Encoding.Default)

        nRessource = 0
        ' Each read line is stored before the test, so the end-of-file Nothing is also stored and
        ' then dropped by the decrement below.
        Do
            ligneCourante = Fichier.ReadLine
            nRessource = nRessource + 1
            ResourceTraduction(nRessource) = ligneCourante
        Loop While ligneCourante <> Nothing
        nRessource = nRessource - 1
        ' Shrinks the array to exactly the lines read, indices 0 to nRessource.
        ReDim Preserve ResourceTraduction(nRessource)
        Fichier.Close()
        Afile.Close()

        ' Set only after loading; RechercheResource appends it to every key.
        LangueShort = "_A"  'par defaut c'est la langue anglaise

    End Sub

    ''' <summary>
    ''' Looks up NomResource &amp; LangueShort as a line prefix and returns the text after the first
    ''' tab; for key "Titre", suffix "_A" and line "Titre_A&lt;tab&gt;Map" it returns "Map".
    ''' </summary>
    Function RechercheResource(ByVal NomResource As String) As String
        Dim NomResourceCle As String
        Dim RecupText As String
        Dim i As Long
        Dim j As Long

        ' With no table loaded the function assigns nothing and returns Nothing.
        If nRessource <> 0 Then
            NomResourceCle = NomResource & LangueShort
            RecupText = ""
            For i = 1 To nRessource
                ' Matching is by prefix and the first matching line wins, so "Titre_A" also
                ' matches a line starting with "Titre_AB"; key order in the file decides which one
                ' is returned.
                If InStr(1, ResourceTraduction(i), NomResourceCle) = 1 Then
                    RecupText = ResourceTraduction(i)
                    ' If the line has no tab, InStr returns 0 and j becomes 1, so the whole line,
                    ' key included, is returned.
                    j = InStr(1, RecupText, vbTab) + 1
                    RecupText = Mid(RecupText, j)
                    RechercheResource = RecupText
                    Exit Function
                End If
            Next

            ' Reached only when no line matched, since a match exits the function first.
            If RecupText = "" Then
                ' Cancel returns 2 and ends the whole program; OK lets the function return
                ' Nothing.
                If MsgBox("Erreur sur la ressource " & NomResource, MsgBoxStyle.OkCancel, "Traduction") = 2 Then
                    End
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets every used cell of the first grid to 1 and of the second to -1.
    ''' </summary>
    Public Sub InitialiserCheckCerclesLegende()
        Dim i As Long, j As Long
        For i = 1 To 6
            For j = 1 To 5
                CheckCerclesLegende(i, j) = 1
                CheckValeursCerclesLegende(i, j) = -1
            Next
        Next
    End Sub

End Module
