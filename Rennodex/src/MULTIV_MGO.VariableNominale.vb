Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Module MULTIV_MGO

    '********************************************************************************************
    '
    '   OBJET : ColorierAvecVariableNominaleMGO les entités à partir de la variable nominale spécifiée.
    '
    '*********************************************************************************
    Sub ColorierAvecVariableNominaleMGO()
        ' Builds the distinct values of the selected variable in ModalitesTrieesMGO and fills
        ' IdenCouleursMGO with one row per unit of TabloStat, starting at index 1.
        Dim IndexVariable As Long
        Dim j As Long
        Dim NumeroVariable, NumeroModalite As Long
        Dim Var1 As String
        Dim VariableSelectionnee As String = ""
        Dim VariableNominale As String = ""
        Dim ModaliteEnCours As String
        Dim ChaineVariableNominale As String
        Dim NumCar As Long
        Dim nCaracteresNonNumeriques As Long
        Dim Carac As String
        Dim n As Long
        Dim NumeroModaliteAvecZero As String
        Dim LongueurCode As Long
        Dim Ubd As Long

        '-----------------------------------------------------------------------------------------------------------------------
        If TypeTraitementMGO = "colorier" Or TypeTraitementMGO = "ordonner" Then
            'Numéro du champ que l'on désire traiter
            NumeroVariable = FormMGO.ListBox1.SelectedIndex 'commence à #0
            VariableSelectionnee = FormMGO.ListBox1.SelectedItem
        ElseIf TypeTraitementMGO = "" Then
            'Numéro du champ que l'on désire traiter
            NumeroVariable = 0 'commence à #0
            ' An empty processing type only deselects the first item and hides Button21. Nothing
            ' is computed.
            FormMGO.ListBox1.SetSelected(0, False)
            FormMGO.Button21.Hide()
            VariableSelectionnee = FormMGO.ListBox1.SelectedItem

            Exit Sub
        End If

        nPolygones = UBound(TabloStat, 1)
        ' Row 0 and column 0 stay unused. Column 1 holds the identifier, column 2 the colour name
        ' or raw value, and column 3 the raw value.
        ReDim IdenCouleursMGO(nPolygones, 3) 'indexé de 1 à nPolygones pour permettre la Sub dans Module Mapinfo
        If TypeTraitementMGO = "colorier" Or TypeTraitementMGO = "ordonner" Then
            'passer de 1 variable à >1 polygones
            If InStr(1, VariableSelectionnee, "MGO_") > 0 Or InStr(1, VariableSelectionnee, "OGM_") > 0 Then
                'mise en place des variables couleurMGO
                For IndexVariable = 1 To nPolygones
                    'Passage de Identifiant et nom (dans ChaineNomEntite) du polygone dans IdenVariables pour index la correspondance Identifiant/Couleur
                    With TabloStat(IndexVariable)
                        VariableNominale = .ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox1.SelectedIndex))
                        IdenCouleursMGO(IndexVariable, 1) = .Iden
                        IdenCouleursMGO(IndexVariable, 2) = VariableNominale
                        IdenCouleursMGO(IndexVariable, 3) = VariableNominale
                    End With
                Next IndexVariable
                VariableNominale = TabloStat(1).ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox1.SelectedIndex))
                j = 1
                ' This branch lists distinct values in order of first appearance, with no sort and
                ' no colour lookup, so columns 2 and 3 both keep the raw value. Slot 0 stays
                ' unused.
                ReDim Preserve ModalitesTrieesMGO(j)
                '----------------------------------------------------------
                ModalitesTrieesMGO(j) = VariableNominale
                '----------------------------------------------------------
                For IndexVariable = 1 To nPolygones
                    VariableNominale = TabloStat(IndexVariable).ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox1.SelectedIndex))
                    For n = 1 To j
                        ' Column 2 holds the same value as VariableNominale at this point, so this
                        ' acts as the duplicate check.
                        If ModalitesTrieesMGO(n) = IdenCouleursMGO(IndexVariable, 2) Then GoTo CONT2
                    Next n
                    j += 1
                    '----------------------------------------------------------
                    ReDim Preserve ModalitesTrieesMGO(j)
                    ModalitesTrieesMGO(j) = VariableNominale
                    '----------------------------------------------------------
CONT2:
                Next IndexVariable

            Else
                GoTo CONT1
            End If  'fin passer de 1 variable à >1 polygones
            ' Leaves here so the sorting path at CONT1 never runs for these variables.
            Exit Sub

        Else
CONT1:
            ' SelectedIndex is -1 when nothing is selected, which skips all the work.
            If NumeroVariable >= 0 Then
                'Obtenir la liste des VariableNominale dans la variable de classement par ordre croissant mais en mettant en 1ère position la 1ère modalité
                '1) On fait divers essais de tri et on sélectionne le meilleur: Les modalités principales doivent être 0,1,2,3....

                nModalites = 0 'nModalites = le nbre de modalités observées dans la variable de travail instanciée par NumeroVariable
                ReDim Modalites(0)
                Dim ModalitesStockees(0) As String
                '---------------------------------------
                'Les valeurs non héritées par les futures cartes
                nPolygones = UBound(TabloStat, 1)
                Dim ValNonHeriteesMGO(nPolygones) As String
                ReDim IdenCouleursMGO(UBound(TabloStat, 1), 3)

                j = 0
                ReDim Preserve ModalitesStockees(nPolygones)
                For IndexVariable = 1 To nPolygones
                    With TabloStat(IndexVariable)
                        'Mise à jour des tableaux de modalités
                        'Si la variable n'est pas hérité, ne pas en tenir compte (Mais conserver l'ordre des modalités pour le coloriage )
                        IdenCouleursMGO(IndexVariable, 1) = .Iden

                        ' List index 0 means no variable, so every unit gets "000".
                        ' VariableNominale is not read in that case, and the value counted below
                        ' is whatever it held before.
                        If NumeroVariable > 0 Then
                            'VariableNominale première modalité
                            VariableNominale = .ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox1.SelectedIndex))
                            ValNonHeriteesMGO(IndexVariable) = VariableNominale
                        Else
                            ValNonHeriteesMGO(IndexVariable) = "000"
                        End If

                        'si la couleur n'est pas héritée, ne pas en tenir compte
                        If VariableNominale = StringManquant Then
                        Else
                            j = j + 1
                            ModalitesStockees(j) = VariableNominale
                        End If
                    End With

                Next IndexVariable
                nModalites = 0
                For IndexVariable = 1 To j
                    'La création de la liste des ModalitesTriees est un peu compliquée: Elle doit contenir toutes les VariableNominale sans répétition
                    Var1 = ModalitesStockees(IndexVariable)
                    For n = 1 To nModalites
                        If Modalites(n) = Var1 Then GoTo CONT
                    Next n

                    nModalites += 1

                    'Variables auxiliaires de modalités
                    ReDim Preserve Modalites(nModalites)
                    Modalites(nModalites) = Var1
CONT:
                Next IndexVariable

                'Tri alphabétique (int ou double) du tableau Modalites
                'On sauvegarderait si + de 138 modalités; on envoie un msgbox
                If nModalites > 138 Then
                    ChaineVariableNominale = RechercheResource("R320") + vbCrLf + " « " +
                    FormMGO.ListBox1.SelectedItem + " » " + RechercheResource("R321") + Str(nModalites) + " " +
                    RechercheResource("R322") + vbCrLf + RechercheResource("R323") + vbCrLf + vbCrLf +
                    RechercheResource("R324")
                    MsgBox(ChaineVariableNominale, MsgBoxStyle.Exclamation, "Rennodex")
                    FormMGO.ListBox1.SetSelected(0, True)
                    Exit Sub
                End If
                'On tente de classer par ordre croissant

                'pour réaliser la transformation du champ en numérique :
                nCaracteresNonNumeriques = 0
                For IndexVariable = 1 To nModalites 'pour chaque modalité
                    ModaliteEnCours = Modalites(IndexVariable)
                    'Dans le cas de double dans le cas de la typologie par exemple
                    '******************************************************************************************************
                    'On réalise la transformation du champ en numérique
                    '******************************************************************************************************
                    NumCar = Len(ModaliteEnCours)
                    ' A single character other than digits, "E", "+", "-", "." and "," in any
                    ' modality switches the whole list to a text sort, because the count is only
                    ' tested against zero. A lowercase "e" counts as text.
                    For j = 1 To NumCar
                        Carac = Mid(ModaliteEnCours, j, 1)

                        Select Case Carac
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                            Case Else
                                nCaracteresNonNumeriques += 1
                        End Select
                    Next j
                Next IndexVariable
                Dim tableauDouble(nModalites) As Double
                Dim tableauString(nModalites) As String
                For IndexVariable = 1 To nModalites
                    ModaliteEnCours = Modalites(IndexVariable)
                    'https://learn.microsoft.com/fr-fr/dotnet/visual-basic/language-reference/statements/select-case-statement
                    ' Case number_test[, number_range]
                    'où number_range est de la form [start To] end
                    Select Case nCaracteresNonNumeriques
                        Case 0
                            ' Val reads only a period as the decimal separator.
                            tableauDouble(IndexVariable) = Val(Replace(ModaliteEnCours, ",", "."))
                        Case > 0
                            tableauString(IndexVariable) = ModaliteEnCours
                    End Select
                Next IndexVariable

                'Trier la table Modalites par ordre alphabétique
                Select Case nCaracteresNonNumeriques
                    Case 0
                        ' Keys and Modalites are sorted together from index 1 for nModalites
                        ' items, which leaves index 0 in place. Both arrays have upper bound
                        ' nModalites.
                        Array.Sort(tableauDouble, Modalites, 1, CInt(nModalites))
                    Case > 0
                        Array.Sort(tableauString, Modalites, 1, CInt(nModalites))
                End Select

                'NON Mise à jour du rangTri
                'reconstituer le tableau Modalites trié
                'Tableau définitif des Modalités dans l'ordre
                ReDim ModalitesTrieesMGO(nModalites)
                For IndexVariable = 1 To nModalites
                    Select Case nCaracteresNonNumeriques
                        Case 0
                            ' Numeric modalities are stored in their Double form with the current
                            ' culture's separator, e.g. "007" becomes "7". ModalitesTrieesMGO can
                            ' therefore differ from the text held in Modalites and
                            ' ValNonHeriteesMGO.
                            ModalitesTrieesMGO(IndexVariable) = tableauDouble(IndexVariable).ToString
                        Case > 0
                            ModalitesTrieesMGO(IndexVariable) = tableauString(IndexVariable)
                    End Select
                Next IndexVariable

                'Mise à jour de l'identifiant de la couleur dans matCouleur
                '---------------------------------------------------------------------------
                'Mise à jour de matCouleur en affectant aux modalités nouvellement insérées l' identifiant correct
                Ubd = UBound(TabloStat, 1)
                VariableNominale = "000"

                For IndexVariable = 1 To Ubd
                    'Recherche de la couleur du polygone

                    NumeroModaliteAvecZero = ValNonHeriteesMGO(IndexVariable)
                    ' Values "000" to "030" are used directly as colour codes. Val("007") gives 7,
                    ' which is stored as the text "7" and padded back to "007" below. Any other
                    ' value is replaced by its 1-based rank in the sorted Modalites.
                    Select Case NumeroModaliteAvecZero
                        Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009", "010", "011", "012", "013", "014", "015", "016", "017", "018", "019", "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"

                            VariableNominale = Val(NumeroModaliteAvecZero)

                        Case Else
                            NumeroModalite = -1
                            For n = 1 To nModalites

                                If Modalites(n) = NumeroModaliteAvecZero Then
                                    NumeroModalite = n
                                    Exit For
                                End If
                            Next

                            If NumeroModalite = -1 Then
                                VariableNominale = StringManquant
                            Else
                                ' Str adds a leading space for the sign, e.g. Str(3) = " 3", so
                                ' both trims are needed before padding.
                                VariableNominale = Str(NumeroModalite)
                                'Elimination de tous les espaces entourant le nombre ?
                                VariableNominale = RTrim(VariableNominale)

                                'Suppression des espaces à gauche
                                VariableNominale = LTrim(VariableNominale)
                            End If

                    End Select

                    ' Pads to three characters: "3" becomes "003" and "12" becomes "012". Three or
                    ' more characters are left unchanged.
                    LongueurCode = Len(VariableNominale)

                    Select Case LongueurCode
                        Case 1
                            VariableNominale = "00" & VariableNominale
                        Case 2
                            VariableNominale = "0" & VariableNominale
                    End Select

                    ' Only the text before the first "_" of the returned name is kept. A name
                    ' without "_" makes InStr return 0 and Mid get a length of -1, which throws.
                    ' NumeroVariable is reused here as that position and no longer holds the list
                    ' index.
                    ChaineVariableNominale = NomCouleurModalitesDansListeMGO(VariableNominale)
                    NumeroVariable = InStr(1, ChaineVariableNominale, "_")
                    ChaineVariableNominale = Mid(ChaineVariableNominale, 1, NumeroVariable - 1)
                    IdenCouleursMGO(IndexVariable, 2) = ChaineVariableNominale
                    IdenCouleursMGO(IndexVariable, 3) = NumeroModaliteAvecZero

                Next IndexVariable

            End If

        End If


    End Sub

    'https://www.developpez.com/forum/d226663/dotnet/langages/vb-net/trier-tableau-2-dimensions/
    'https://www.developpez.net/forums/d462979/logiciels/developpement-3d-jeux-video/driver-realtime-moteur-3d/tableau-deux-dimensions-colonne-trie/
    'https://www.developpez.net/forums/d137084/dotnet/langages/vb-net/array-sort/trier-une-array-partir-d-une-autre/
    'https://vb.developpez.com/faq/?page=NET-General#Copy_Arrays
    'https://www.developpez.net/forums/d991325/dotnet/langages/vb-net/buweb/constante-array-premier-element-vb-net/
    'https://www.jrsoftware.org/ishelp/index.php?topic=isxfunc_array

    'https://www.developpez.net/forums/d527287/dotnet/langages/csharp/triage-caracteres-dans-chaines/
    'https://www.developpez.net/forums/d818702/dotnet/langages/vb-net/classe-string/probleme-accents/
    'https://www.developpez.net/forums/d1178557/applications/autres-langages-applications/vb/string-triage-alphabetique/

    Sub OrdonnerAvecVariableNominaleMGO()  'Tri de l'ordre de traitement TraiterDonnees
        'Remise des données dans l'ordre initial
        Dim MatInitialeTrieeMGO(,) As Double
        ' Regroups the rows of MatInitialeMGO, IdenMGO and NnomsMGO by category, following the
        ' order of ModalitesTrieesMGO. Rows of the same category keep their relative order. It
        ' then records an undo snapshot and redraws.
        Dim Nnoms(), Iden() As String

        Dim j, k, n As Long
        Dim Modalite As String

        ReDim MatInitialeTrieeMGO(NumLignesMGO, NumVarMGO)
        ReDim Iden(NumLignesMGO)
        ReDim Nnoms(NumLignesMGO)

        ' Index 0 of ModalitesTrieesMGO is skipped.
        n = UBound(ModalitesTrieesMGO, 1)

        k = 0
        For j = 1 To n
            Modalite = ModalitesTrieesMGO(j)

            For i = 1 To NumLignesMGO
                'si l'identifiant courant = Modalite alors conserver les COULEURS !!!!!!!!
                If JointureModalitesMGO(i) = Modalite Then
                    '-----------------------------------------------------------------------
                    k = k + 1
                    ' Every row must match exactly one entry. A row matching none leaves empty
                    ' entries at the end of the copies, and a row matched twice pushes k past
                    ' NumLignesMGO.
                    Iden(k) = IdenMGO(i)
                    Nnoms(k) = NnomsMGO(i)
                    For m = 1 To NumVarMGO
                        MatInitialeTrieeMGO(k, m) = MatInitialeMGO(i, m)
                    Next m
                    '--------------------------------------------------------------------
                End If
            Next i
        Next j

        'Copie de MatInitaleMGO
        For L = 1 To NumLignesMGO
            ' All NumLignesMGO rows are copied back, including any left unfilled above.
            IdenMGO(L) = Iden(L)
            'Releases.2.0 19/08/2020  A cause dela gestion de différentes projections on prend cette fois NNomsMGO(L) au lieu de MatInitialeMGO(L, 1)
            NnomsMGO(L) = Nnoms(L)

            For c = 1 To NumVarMGO
                MatInitialeMGO(L, c) = MatInitialeTrieeMGO(L, c)
            Next c
        Next L

        ' The snapshot holds the reordered data.
        UndoEnregistrerMGO()
        ReCalculerReAfficherMGO()

    End Sub
    ''' <summary>
    ''' Stores the current data as snapshot number nAnnulations in the last dimension of the Undo
    ''' arrays, so slot 0 is never written. Those arrays must already be sized for this slot.
    ''' </summary>
    Sub UndoEnregistrerMGO()
        '20/06/2020  Passage de la fonction Sub UndoEnregistrerMGO() du module CONSTRUCTION_CARTES dans MULTIV_MGO
        'pour l'appeler sans faire référence au module CONSTRUCTION_CARTES
        'UNDOMGO****************************************************************
        'Reappel MULTIV_MGO Button21_Click 'cas Case "Réinitialiser
        'Il n'y a qu'un seul point par UndoEnregistrer de MGO et il y a un seul UndoEnregistrer par point (Un seul appel)
        nAnnulations += 1
        ' The new snapshot becomes the highest one counted, so snapshots numbered above it are
        ' dropped from the count.
        nAnnulationsMax = nAnnulations
        FormMGO.Label3.Text = RechercheResource("R958") & (nAnnulationsMax).ToString
        FormMGO.Label4.Text = RechercheResource("R959") & (nAnnulations).ToString

        '*******************************************
        'Les variables:
        'Passer de 2 à 3 dimensions
        For IndexVariable = 1 To NumVarMGO
            UndoIdenVariablesMGO(IndexVariable, nAnnulations) = IdenVariablesMGO(IndexVariable)
        Next IndexVariable
        'Les entités:
        'Passer de 2 à 3 dimensions
        For IndexLigne = 1 To NumLignesMGO
            UndoIdenMGO(IndexLigne, nAnnulations) = IdenMGO(IndexLigne)
            UndoNnomsMGO(IndexLigne, nAnnulations) = NnomsMGO(IndexLigne)
            For IndexVariable = 1 To NumVarMGO
                UndoMatInitialeMGO(IndexLigne, IndexVariable, nAnnulations) =
                MatInitialeMGO(IndexLigne, IndexVariable)
            Next IndexVariable
        Next IndexLigne
        'les couleurs
        For IndexLigne = 1 To NumLignesMGO
            'La couleur doit être conservée dans l'ordre initial...
            UndoCouleursClassesMGO(IndexLigne, 1, nAnnulations) = IdenCouleurClasse(IndexLigne, 1)
            ' Colours are copied in line order from IdenCouleurClasse and are not reordered with
            ' the rows.
            UndoCouleursClassesMGO(IndexLigne, 2, nAnnulations) = IdenCouleurClasse(IndexLigne, 2)
            UndoCouleursClassesMGO(IndexLigne, 3, nAnnulations) = IdenCouleurClasse(IndexLigne, 3) 'RRRVVVBBB
        Next IndexLigne

        'FIN DE UNDOMGO**************************************************************

    End Sub
    ''' <summary>
    ''' Recomputes the extremes, percentages and HauteurCarreMGO before drawing. TracerMGO receives
    ''' HauteurCarreMGO, so it has to run last.
    ''' </summary>
    Sub ReCalculerReAfficherMGO()
        '20/06/2020  Passage de la fonction Sub ReCalculerReAfficherMGO() du module CONSTRUCTION_CARTES dans MULTIV_MGO
        'pour l'appeler sans faire référence au module CONSTRUCTION_CARTES
        'MIN MAX MGO*************************************************************
        MinMaxMGO()
        CalculerPctMGO()  'Recalculer MatPctMGO
        CalculerHauteurCarre()  'Recalculer HauteurCarreMGO 'Pour les Bâtons et Spirales seulement
        'FIN DE MIN MAX MGO*********************************************************

        '*********************************************************************
        'Retracer la carte avec l'ordre des nouvelles entités si besoin
        'HauteurCarreMGO recalculé par CalculerHauteurCarre
        TracerMGO(HauteurCarreMGO, "Ecran")

    End Sub
End Module
