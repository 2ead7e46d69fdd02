' Reorders the rows of the MGO matrix by class, restores the matrix from its first undo slot,
' looks up each row's join colour and modality, and writes an action journal to a .log file.
' Reordering and restoring both rewrite the module arrays IdenMGO, NnomsMGO and MatInitialeMGO in
' place, using 1-based indices up to NumLignesMGO and NumVarMGO. Both then call
' ReCalculerReAfficherMGO to refresh the display. The class of a row comes from ModalJointureMGO,
' a linear lookup of the row identifier in IdenCouleursMGO. PostOrdonnerLignesParClassesMGO groups
' rows in ModalitesTrieesMGO order and chains each group by nearest distance.
Imports System.IO

Imports System.Text

Imports VB = Microsoft.VisualBasic

Partial Module ModuleMGO

    ''' <summary>
    ''' Returns the whole entry at Index, an English and a French name joined by an underscore:
    ''' index 0 gives "Black_Noir" and index 1 gives "Red_Rouge". The array is rebuilt on every
    ''' call. An Index outside the array raises an IndexOutOfRangeException.
    ''' </summary>
    Function NomCouleurModalitesDansListeMGO(ByVal Index As Long) As String
        ' Donne le nom anglais d'une couleur de la liste

        Dim Couleurs() As String

        Couleurs = {"Black_Noir", "Red_Rouge", "Blue_Bleu", "Lime_Lime", _
                "Gold_Or", "LightPink_Rose clair", _
                "LightSkyBlue_Bleu ciel clair", _
                "GreenYellow_Vert jaune", "LightCyan_Cyan clair", _
                "Brown_Brun", "DarkBlue_Bleu foncé", "DarkGreen_Vert foncé", _
                "RoyalBlue_Bleu roi", "SandyBrown_Sable", "MediumTurquoise_Turquoise moyen", "LightGreen_Vert clair", _
                "MistyRose_Rose léger", "DodgerBlue_Bleu dodge", "Peru_Pérou", _
                "Orchid_Ordchidée", "Moccasin_Mocassin", "MediumSlateBlue_Bleu ardoise moyen", "Yellow_Jaune", _
                "SlateGray_Gris ardoise", "OliveDrab_Olive terne", "DarkCyan_Cyan foncé", "Fuchsia_Fuchsia", _
                "DarkOrchid_Orchidée foncé", "Tomato_Tomate", "DarkSlateBlue_Bleu ardoise foncé", "HotPink_Rose chaud", "DarkSlateGray_Gris ardoise foncé", _
                "DimGray_Gris profond", "LightSlateGray_Gris ardoise clair", "Gray_Gris", _
                "DarkGray_Gris foncé", "Silver_Argent", "Gainsboro_Gris bore", _
                "GhostWhite_Blanc fantôme", "LightGray_Gris clair", "MidnightBlue_Bleu minuit", _
                "Navy_Bleu marine", "MediumBlue_Bleu moyen", "WhiteSmoke_Blanc cassé", _
                "CornflowerBlue_Bleu fleur de maïs", "DeepSkyBlue_Bleu ciel profond", "SteelBlue_Bleu acier", _
                "LightSteelBlue_Bleu acier léger", "SkyBlue_Bleu ciel", "LightSkyBlue_Bleu ciel léger", _
                "PowderBlue_Bleu poudre", "PaleTurquoise_Turquoise clair", "Aqua_Eau", "Cyan_Cyan", _
                "Turquoise_Turquoise", "Azure_Azur", "MintCream_Crème de menthe", "AliceBlue_Bleu Alice", _
                "Teal_Bleu Sarcelle", "CadetBlue_Bleu cadet", "DarkTurquoise_Turquoise foncé", "MediumAquamarine_Aigue marine moyen", "Aquamarine_Aigue marine", _
                "HoneyDew_HoneyDew", "LightSeaGreen_Vert mer léger", "Green_Vert", "ForestGreen_Vert forêt", "SeaGreen_Vert mer", "MediumSeaGreen_Vert mer moyen", _
                "LimeGreen_Vert lime", "MediumSpringGreen_Vert printemps moyen", _
                "SpringGreen_Vert printemps", "LawnGreen_Vert jardin", "Chartreuse_Chartreuse", "PaleGreen_vert pâle", "YellowGreen_vert jaune", _
                "DarkOliveGreen_vert olive foncé", "DarkSeaGreen_Vert mer foncé", "Olive_Olive", "DarkKhaki_Caqui foncé", "Khaki_Caqui", "PaleGoldenrod_Lingot d'or clair", _
                "Beige_Beige", "Indigo_Indigo", "SlateBlue_Bleu ardoise", "Purple_Violet", "DarkMagenta_Magenta foncé", _
                "DarkViolet_Violet foncé", "BlueViolet_Violet bleu", "MediumPurple_Violet moyen", _
                "Plum_Prune", "Lavender_Lavande", "MediumOrchid_Orchidée moyen", _
                "Violet_Violet rose", "Magenta_Magenta", "MediumVioletRed_Violet-rouge moyen", _
                "PaleVioletRed_Violet-rouge pâle", "DeepPink_Rose profond", "Pink_Rose", _
                "Thistle_Rose chardon", "LavenderBlush_Lavande clair", "SeaShell_Coquille", _
                "DarkRed_Rouge foncé", "FireBrick_Rouge brique", "SaddleBrown_Brun selle", "Sienna_Sienne", "IndianRed_Rouge indien", "Chocolate_Chocolat", _
                "DarkGoldenrod_Lingot d'or foncé", "Goldenrod_Lingot d'or", "Wheat_Blé", "BurlyWood_Bois clair", "Tan_Bronze", "RosyBrown_Brun-rose", _
                "Coral_Corail", "DarkOrange_Orange foncé", "Orange_Orange", "Crimson_Cramoisi", "OrangeRed_Orange-rouge", "LightCoral_Corail léger", "DarkSalmon_Saumon foncé", _
                "Salmon_Saumon", "LightSalmon_Saumon clair", "PeachPuff_Peau de pêche", "NavajoWhite_Blanc navaro", _
                "Bisque_Bisque", "BlanchedAlmond_Amande blanche", "PapayaWhip_Papaye", _
                "AntiqueWhite_Blanc antique", "Linen_Lin", "OldLace_Vieille dentelle", _
                "LemonChiffon_Citron clair", "Cornsilk_Cocon de maïs", "LightYellow_Jaune clair", _
                "Ivory_Ivoire clair", "FloralWhite_Blanc floral", "Snow_Neige", _
                "LightGoldenrodYellow_Jaune lingot clair", "White_Blanc"}

        NomCouleurModalitesDansListeMGO = Couleurs(Index)

    End Function

    Public Sub PostOrdonnerLignesParClassesMGO()

        Dim i As Long, L As Long, C As Long, n As Long, j As Long
        Dim L1 As Long, L2 As Long

        Dim ModalTri As String
        Dim NumLignesTemp As Long, NumLigneChoisie As Long, NumLigneSuivante As Long
        Dim NumLignesTriees As Long
        Dim Distance As Double
        Dim PremDistanceMini As Double
        Dim Distances As Double
        Dim NumLignePrec As Long

        Dim BoolAcp As Boolean
        Dim MatSys(,) As Double
        Dim ValPropres() As Double
        Dim SumValPropres() As Double

        Dim NumLignesTriMGO() As Long
        Dim HauteurCarreMGOTemp(,) As Integer
        Dim IdenTemp() As String
        Dim NnomsTemp() As String
        Dim MatDonneesTemp(,) As Double
        Dim MatDonneesTriMGO(,) As Double
        Dim IdenMGOTrie() As String
        Dim NnomsMGOTrie() As String

        BoolAcp = False

        ' MatSys receives HauteurCarreMGO from index 1, so its row and column 0 stay zero when it
        ' is passed to ANCOMP_MGO.
        MatSys = New Double(NumLignesMGO, NumVarMGO) {}
        ValPropres = New Double(NumLignesMGO) {}
        SumValPropres = New Double(NumVarMGO) {}

        For L = 1 To NumLignesMGO
            For C = 1 To NumVarMGO
                MatSys(L, C) = HauteurCarreMGO(L, C)
            Next
        Next

        ANCOMP_MGO(IdenVariablesMGO, IdenMGO, MatSys, ValPropres, SumValPropres, NumLignesMGO, NumVarMGO, NnomsMGO, BoolAcp)

        ' ANCOMP_MGO reports failure by setting BoolAcp to True; the sub then shows the message
        ' and returns before any array is touched.
        If BoolAcp = True Then
            MsgBox(RechercheResource("R082") & vbNewLine & vbNewLine & RechercheResource("R253") & vbNewLine & vbNewLine & RechercheResource("R443"), MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Slot 0 of ModalitesTrieesMGO is skipped, so classes are processed in the order of
        ' elements 1 to n, and that order becomes the order of the groups in the result.
        n = UBound(ModalitesTrieesMGO)

        ReDim NumLignesTriMGO(NumLignesMGO)
        ReDim HauteurCarreMGOTemp(NumLignesMGO, NumVarMGO)
        ReDim IdenTemp(NumLignesMGO)
        ReDim NnomsTemp(NumLignesMGO)
        MatDonneesTemp = New Double(NumLignesMGO, NumVarMGO) {}
        ReDim MatDonneesTriMGO(NumLignesMGO, NumVarMGO)
        ReDim IdenMGOTrie(NumLignesMGO)
        ReDim NnomsMGOTrie(NumLignesMGO)

        NumLignesTriees = 0

        For j = 1 To n

            '***ModalitesTrieesMGO[] est un tableau qui a été alimenté dans le sens que la
            ' modalité autonome de numéro j-ème est en j-ème élément de ModalitesTrieesMGO[]

            For L = 1 To NumLignesMGO
                ' Clears the class buffers. MatDonneesTemp is not cleared, but only its first
                ' NumLignesTemp rows are read later, and those are rewritten below.
                For C = 1 To NumVarMGO
                    HauteurCarreMGOTemp(L, C) = 0
                    IdenTemp(L) = ""
                    NnomsTemp(L) = ""
                Next
            Next

            ModalTri = ModalitesTrieesMGO(j)
            NumLignesTemp = 0
            For L = 1 To NumLignesMGO
                ' Rows of the current class are packed into buffer positions 1 to NumLignesTemp in
                ' their current order, so the row numbers below are positions within the class.
                ' ModalJointureMGO scans IdenCouleursMGO on every call, which costs n times
                ' NumLignesMGO lookups in total.
                If ModalJointureMGO(L) = ModalTri Then
                    NumLignesTemp = NumLignesTemp + 1
                    For C = 1 To NumVarMGO
                        MatDonneesTemp(NumLignesTemp, C) = MatInitialeMGO(L, C)
                        HauteurCarreMGOTemp(NumLignesTemp, C) = HauteurCarreMGO(L, C)
                        IdenTemp(NumLignesTemp) = IdenMGO(L)
                        NnomsTemp(NumLignesTemp) = NnomsMGO(L)
                    Next
                End If
            Next


            ' A single row needs no ordering. A class with no rows also enters this branch, but
            ' every loop runs empty and nothing is copied for it.
            If NumLignesTemp <> 1 Then

                NumLigneChoisie = 0

                ' The start row is found by measuring every ordered pair L1 <> L2 and keeping the
                ' L1 of the smallest distance. The test compares for equality after Math.Min, so a
                ' later pair with the same distance wins. With symmetric distances and one tied
                ' pair (a, b) where a < b, the chain therefore starts at b.
                PremDistanceMini = 1.0E+99

                NumLigneSuivante = 0
                For L1 = 1 To NumLignesTemp
                    For L2 = 1 To NumLignesTemp
                        If L1 <> L2 Then
                            Distance = CalculerDistancesLignesModalV2(L1, L2, IdenTemp)
                            PremDistanceMini = Math.Min(PremDistanceMini, Distance)
                            If PremDistanceMini = Distance Then
                                NumLigneSuivante = L1
                            End If
                        End If
                    Next
                Next
                NumLigneChoisie = NumLigneChoisie + 1
                NumLignesTriMGO(NumLigneChoisie) = NumLigneSuivante

                'Suite
                Do
                    ' Each pass measures from the last chosen row to every row not yet in
                    ' NumLignesTriMGO and appends the nearest; ties go to the highest L2. Example
                    ' with d(1,2)=4, d(1,3)=5 and d(2,3)=1 both ways: the start is 3, the nearest
                    ' to 3 is 2, and then only 1 is left, giving the order 3, 2, 1.
                    PremDistanceMini = 1.0E+99
                    For L2 = 1 To NumLignesTemp
                        NumLignePrec = NumLignesTriMGO(NumLigneChoisie)

                        ' Linear membership test against the rows already chosen, repeated for
                        ' every candidate in every pass.
                        For i = 1 To NumLigneChoisie
                            '***cette boucle est peut-être trop lourde à calculer en particulier avec les valeurs chiffrées

                            If L2 = NumLignesTriMGO(i) Then
                                GoTo lbl_NumLigneDejaChoisie
                            End If
                        Next

                        Distances = CalculerDistancesLignesModalV2(NumLignePrec, L2, IdenTemp)

                        PremDistanceMini = Math.Min(PremDistanceMini, Distances)
                        If PremDistanceMini = Distances Then
                            NumLigneSuivante = L2
                        End If
lbl_NumLigneDejaChoisie:
                    Next
                    NumLigneChoisie = NumLigneChoisie + 1
                    NumLignesTriMGO(NumLigneChoisie) = NumLigneSuivante
                Loop Until NumLigneChoisie >= NumLignesTemp

            End If
            '*** END IF NumLignesTemp <> 1 Then

            For i = 1 To NumLignesTemp
                ' The output position is i plus the rows placed by earlier classes: with classes
                ' of 2 and 3 rows, the second class fills positions 3 to 5. A single-row class
                ' reads buffer row 1 directly, because NumLignesTriMGO is not filled for it.
                If NumLignesTemp = 1 Then
                    IdenMGOTrie(i + NumLignesTriees) = IdenTemp(1)
                    NnomsMGOTrie(i + NumLignesTriees) = NnomsTemp(1)
                Else
                    IdenMGOTrie(i + NumLignesTriees) = IdenTemp(NumLignesTriMGO(i))
                    NnomsMGOTrie(i + NumLignesTriees) = NnomsTemp(NumLignesTriMGO(i))
                End If

                For C = 1 To NumVarMGO
                    If NumLignesTemp = 1 Then
                        MatDonneesTriMGO(i + NumLignesTriees, C) = MatDonneesTemp(1, C)
                    Else
                        MatDonneesTriMGO(i + NumLignesTriees, C) = MatDonneesTemp(NumLignesTriMGO(i), C)
                    End If
                Next
            Next
            NumLignesTriees = NumLignesTriees + NumLignesTemp
        Next
        '***END FOR j = 1 To n Triage terminé

        For L = 1 To NumLignesMGO
            ' The module arrays are overwritten only after every class is processed. Positions 1
            ' to NumLignesMGO are all filled only when the classes listed in ModalitesTrieesMGO
            ' together cover every row.
            IdenMGO(L) = IdenMGOTrie(L)
            NnomsMGO(L) = NnomsMGOTrie(L)
            For C = 1 To NumVarMGO
                MatInitialeMGO(L, C) = MatDonneesTriMGO(L, C)
            Next
        Next

        ReCalculerReAfficherMGO()

    End Sub

    Public Sub RetourTableauInitialMGO()

        Dim L As Long, C As Long

        ' Undo slot 1 is copied back into the column names, row identifiers, names and data.
        For C = 1 To NumVarMGO
            IdenVariablesMGO(C) = UndoIdenVariablesMGO(C, 1)
        Next
        For L = 1 To NumLignesMGO
            IdenMGO(L) = UndoIdenMGO(L, 1)
            NnomsMGO(L) = UndoNnomsMGO(L, 1)
            For C = 1 To NumVarMGO
                MatInitialeMGO(L, C) = UndoMatInitialeMGO(L, C, 1)
            Next
        Next

        ' ReDim without Preserve discards the earlier class colours. Each row then gets its
        ' identifier, "Black" and "0".
        ReDim IdenCouleurClasse(NumLignesMGO, 3)
        For L = 1 To NumLignesMGO
            IdenCouleurClasse(L, 1) = IdenMGO(L)
            IdenCouleurClasse(L, 2) = "Black"
            IdenCouleurClasse(L, 3) = "0"
        Next

        ReCalculerReAfficherMGO()

    End Sub

    Public Function CouleurJointureMGO(ByVal i As Long) As String
        '***Cette procédure donne la couleur de jointure de la ligne i

        Dim j As Long, CouleurTmp As String

        CouleurTmp = ""
        ' The first entry whose column 1 equals the identifier of row i supplies column 2. An
        ' identifier with no entry yields an empty string, and a duplicate identifier resolves to
        ' its first match.
        For j = 1 To UBound(IdenCouleursMGO)
            If IdenCouleursMGO(j, 1) = IdenMGO(i) Then
                CouleurTmp = IdenCouleursMGO(j, 2)
                Exit For
            End If
        Next
        CouleurJointureMGO = CouleurTmp

    End Function

    Private Function ModalJointureMGO(ByVal i As Long) As String
        '***Cette procédure donne la modalité de jointure de la ligne i

        Dim j As Long, ModalTmp As String

        ModalTmp = ""
        ' Same lookup as CouleurJointureMGO but returns column 3, which
        ' PostOrdonnerLignesParClassesMGO compares with ModalitesTrieesMGO to group rows.
        For j = 1 To UBound(IdenCouleursMGO)
            If IdenCouleursMGO(j, 1) = IdenMGO(i) Then
                ModalTmp = IdenCouleursMGO(j, 3)
                Exit For
            End If
        Next
        ModalJointureMGO = ModalTmp

    End Function


    Public Sub CreerJournalMGO(ByVal DossierElementsMGO As String, ByVal DateHeure As String)
        ' DateHeure est rempli uniquement avec les données lues dans le Fichier Journal
        Dim s As String
        Dim i As Long
        Dim item
        Dim Texte As String

        ' An empty DateHeure is replaced by the current date and time, converted to text with the
        ' current culture. The same value is used in the opening and closing lines.
        If DateHeure = "" Then
            DateHeure = Now()
        End If

        Texte = "Journal des actions sur la matrice graphique ordonnable en date du " & DateHeure & vbNewLine & vbNewLine
        Texte = Texte & "Data" & vbNewLine
        Texte = Texte & FichierStat & vbNewLine & vbNewLine

        s = ""
        For Each item In LireDonnees.Fform1.CheckedListBox1.CheckedItems
            ' Every checked item is followed by "*", so the list ends with a separator: checked
            ' items A and B give "A*B*".
            s = s + item + "*"
        Next
        Texte = Texte & "ColsMgo" & vbNewLine
        Texte = Texte & s & vbNewLine & vbNewLine

        Dim IdenMGOTri(NumLignesMGO) As String

        For i = 1 To NumLignesMGO
            IdenMGOTri(i) = IdenMGO(i)
        Next

        ' The array includes index 0, which is Nothing. Array.Sort places null before any string,
        ' so slots 1 to NumLignesMGO hold the identifiers in ascending order. The journal thus
        ' records the set of rows rather than their display order.
        System.Array.Sort(IdenMGOTri)

        s = ""
        For i = 1 To NumLignesMGO
            s = s & IdenMGOTri(i) & "*"
        Next

        Texte = Texte & "LigsMgo" & vbNewLine
        Texte = Texte & s & vbNewLine & vbNewLine

        ' The sections follow in this order: header, Data, ColsMgo, LigsMgo, the recorded actions
        ' from TexteJournal, then the closing line.
        s = Texte & TexteJournal

        s = s & "Fin du journal des actions sur la matrice graphique ordonnable en date du " & DateHeure


        ' The DossierElementsMGO parameter hides the module field of the same name. With an empty
        ' folder the log goes under CheminMesDocumentsRennodex after the user confirms; a given
        ' folder is written without asking.
        If DossierElementsMGO = "" Then
            FichierJournalMGO = CheminMesDocumentsRennodex & RechercheResource("R968") & ".log"
        Else
            FichierJournalMGO = DossierElementsMGO & "\" & RechercheResource("R968") & ".log"
        End If

        If DossierElementsMGO = "" Then
            s = RechercheResource("R967") & vbNewLine
            s = s & FichierJournalMGO

            ' Answering No returns before anything is deleted, so an existing log stays as it was.
            If MsgBox(s, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim FichierInfo = New FileInfo(FichierJournalMGO)

        Try

            ' An existing log is deleted first. The writer is also opened with append set to
            ' False, so old content is not kept.
            If FichierInfo.Exists = True Then
                File.Delete(FichierJournalMGO)
            End If

            FileStreamSortieMGO = New StreamWriter(FichierJournalMGO, False, System.Text.Encoding.UTF8)
            FileStreamSortieMGO.Write(s)

            FileStreamSortieMGO.Close()

            FileStreamSortieMGO.Dispose()

        Catch ex As Exception
            ' A failure in the delete, open or write is reported with the exception message and
            ' resource R969. Any existing writer is disposed, and an error while disposing it is
            ' ignored.
            s = ex.Message
            Try
                If FileStreamSortieMGO IsNot Nothing Then FileStreamSortieMGO.Dispose()
            Catch
            End Try
            MsgBox(s & vbNewLine & vbNewLine & RechercheResource("R969"), vbExclamation)
            Exit Sub
        End Try


    End Sub


End Module
