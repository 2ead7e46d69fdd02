' Reorders the rows of the graphic matrix by class category, restores the matrix to its first
' saved state, and exports it as a text log, an .xls workbook or a nominal variable. The
' reordering runs ACPPROG_MGO on the squared heights and then walks ModalitesTrieesMGO. For each
' category it pulls the matching rows through JointureModalitesMGO, chains them by nearest
' distance and packs the groups one after another. The result is copied back into IdenMGO,
' NnomsMGO and MatInitialeMGO. All routines work on module-wide arrays indexed from 1, and
' reordering and restoring end with ReCalculerReAfficherMGO.
Option Explicit On
Imports System.IO
Imports System.Text
Partial Module MULTIV_MGO


    ''' <summary>
    ''' Maps an index to an "EnglishName_FrenchName" colour label from a fixed 139-entry table; an
    ''' index below 0 or above 138 becomes 138, so out-of-range input gives "White_Blanc", while 0
    ''' gives "Black_Noir".
    ''' </summary>
    Private Function NomCouleurModalitesDansListeMGO(ByVal Index As Long) As String
        If Index > 138 Or Index < 0 Then Index = 138
        Dim Tableau() As String = {"Black_Noir", "Red_Rouge", "Blue_Bleu", "Lime_Lime", "Gold_Or", "LightPink_Rose clair", "LightSkyBlue_Bleu ciel clair", "GreenYellow_Vert jaune", "LightCyan_Cyan clair", "Brown_Brun", "DarkBlue_Bleu foncé", "DarkGreen_Vert foncé", "RoyalBlue_Bleu roi", "SandyBrown_Sable", "MediumTurquoise_Turquoise moyen", "LightGreen_Vert clair", "MistyRose_Rose léger", "DodgerBlue_Bleu dodge", "Peru_Pérou", "Orchid_Ordchidée",
            "Moccasin_Mocassin", "MediumSlateBlue_Bleu ardoise moyen", "Yellow_Jaune", "SlateGray_Gris ardoise", "OliveDrab_Olive terne", "DarkCyan_Cyan foncé", "Fuchsia_Fuchsia", "DarkOrchid_Orchidée foncé", "Tomato_Tomate", "DarkSlateBlue_Bleu ardoise foncé", "HotPink_Rose chaud", "DarkSlateGray_Gris ardoise foncé", "DimGray_Gris profond", "LightSlateGray_Gris ardoise clair", "Gray_Gris", "DarkGray_Gris foncé", "Silver_Argent", "Gainsboro_Gris bore", "GhostWhite_Blanc fantôme", "LightGray_Gris clair", "MidnightBlue_Bleu minuit",
            "Navy_Bleu marine", "MediumBlue_Bleu moyen", "WhiteSmoke_Blanc cassé", "CornflowerBlue_Bleu fleur de maïs", "DeepSkyBlue_Bleu ciel profond", "SteelBlue_Bleu acier", "LightSteelBlue_Bleu acier léger", "SkyBlue_Bleu ciel", "LightSkyBlue_Bleu ciel léger", "PowderBlue_Bleu poudre", "PaleTurquoise_Turquoise clair", "Aqua_Eau", "Cyan_Cyan", "Turquoise_Turquoise", "Azure_Azur", "MintCream_Crème de menthe", "AliceBlue_Bleu Alice", "Teal_Bleu Sarcelle", "CadetBlue_Bleu cadet", "DarkTurquoise_Turquoise foncé",
            "MediumAquamarine_Aigue marine moyen", "Aquamarine_Aigue marine", "HoneyDew_HoneyDew", "LightSeaGreen_Vert mer léger", "Green_Vert", "ForestGreen_Vert forêt", "SeaGreen_Vert mer", "MediumSeaGreen_Vert mer moyen", "LimeGreen_Vert lime", "MediumSpringGreen_Vert printemps moyen", "SpringGreen_Vert printemps", "LawnGreen_Vert jardin", "Chartreuse_Chartreuse", "PaleGreen_vert pâle", "YellowGreen_vert jaune", "DarkOliveGreen_vert olive foncé", "DarkSeaGreen_Vert mer foncé", "Olive_Olive", "DarkKhaki_Caqui foncé", "Khaki_Caqui",
            "PaleGoldenrod_Lingot d'or clair", "Beige_Beige", "Indigo_Indigo", "SlateBlue_Bleu ardoise", "Purple_Violet", "DarkMagenta_Magenta foncé", "DarkViolet_Violet foncé", "BlueViolet_Violet bleu", "MediumPurple_Violet moyen", "Plum_Prune", "Lavender_Lavande", "MediumOrchid_Orchidée moyen", "Violet_Violet rose", "Magenta_Magenta", "MediumVioletRed_Violet-rouge moyen", "PaleVioletRed_Violet-rouge pâle", "DeepPink_Rose profond", "Pink_Rose", "Thistle_Rose chardon", "LavenderBlush_Lavande clair",
            "SeaShell_Coquille", "DarkRed_Rouge foncé", "FireBrick_Rouge brique", "SaddleBrown_Brun selle", "Sienna_Sienne", "IndianRed_Rouge indien", "Chocolate_Chocolat", "DarkGoldenrod_Lingot d'or foncé", "Goldenrod_Lingot d'or", "Wheat_Blé", "BurlyWood_Bois clair", "Tan_Bronze", "RosyBrown_Brun-rose", "Coral_Corail", "DarkOrange_Orange foncé", "Orange_Orange", "Crimson_Cramoisi", "OrangeRed_Orange-rouge", "LightCoral_Corail léger", "DarkSalmon_Saumon foncé", "Salmon_Saumon",
            "LightSalmon_Saumon clair", "PeachPuff_Peau de pêche", "NavajoWhite_Blanc navaro", "Bisque_Bisque", "BlanchedAlmond_Amande blanche", "PapayaWhip_Papaye", "AntiqueWhite_Blanc antique", "Linen_Lin", "OldLace_Vieille dentelle", "LemonChiffon_Citron clair", "Cornsilk_Cocon de maïs", "LightYellow_Jaune clair", "Ivory_Ivoire clair", "FloralWhite_Blanc floral", "Snow_Neige", "LightGoldenrodYellow_Jaune lingot clair", "White_Blanc"}
        Return Tableau(Index)
    End Function
    ''' <summary>
    ''' Groups rows by category and orders each group by a greedy nearest-neighbour chain; groups
    ''' follow ModalitesTrieesMGO from entry 1 up. When ACPPROG_MGO reports an error, a message is
    ''' shown and the matrix is left as it was.
    ''' </summary>
    Public Sub PostOrdonnerLignesParCouleursMGO()

        'Méthode ACP
        Dim ordretotstr As Long

        Dim ModaliteEnCours As String
        Dim ordrejtmod, ordrejtstr As Long
        Dim distancedeplacement As Double
        Dim hdepartstr As Long
        Dim distancedepart As Double
        Dim hdepartmod As Long
        Dim ErreurACP As Boolean = False

        ' Copy of HauteurCarreMGO handed to ACPPROG_MGO together with the two score arrays; rows
        ' and columns use indexes 1..N.
        Dim MatHauteursACP(NumLignesMGO, NumVarMGO) As Double
        Dim ScoresLignesGChoroprod(NumLignesMGO) As Double
        Dim ScoresColsGChoroprod(NumVarMGO) As Double

        For JC As Long = 1 To NumLignesMGO
            For IV As Long = 1 To NumVarMGO
                MatHauteursACP(JC, IV) = HauteurCarreMGO(JC, IV)
            Next
        Next

        ACPPROG_MGO(IdenVariablesMGO, IdenMGO, MatHauteursACP, ScoresLignesGChoroprod, ScoresColsGChoroprod, NumLignesMGO, NumVarMGO, NnomsMGO, ErreurACP)
        ' Only when ErreurACP is still False after the call does the reordering go on.
        If ErreurACP Then
            MsgBox(RechercheResource("R082") + vbCrLf + vbCrLf + RechercheResource("R253") + vbCrLf + vbCrLf + RechercheResource("R443"), MsgBoxStyle.Critical, "Rennodex")
            Exit Sub
        End If

        ' The category loop below starts at 1, so entry 0 of ModalitesTrieesMGO is never used as a
        ' category.
        Dim DimModTriees As Long = UBound(ModalitesTrieesMGO)
        'on récupère toutes les couleurs différentes dans un tableau

        Dim OrdreOrigine(NumLignesMGO) As Long

        'Déclarations de tableaux d'ordre 1
        Dim IdenClasse(NumLignesMGO), NnomsClasse(NumLignesMGO) As String

        'Déclarations de tableaux d'ordre 2
        Dim MatClasse(NumLignesMGO, NumVarMGO), MatTriee(NumLignesMGO, NumVarMGO) As Double

        Dim IdenTries(NumLignesMGO), NnomsTries(NumLignesMGO) As String

        ' Running count of rows already written to the output arrays; each group lands at
        ' ordretotstr+1 .. ordretotstr+ordrejtmod.
        ordretotstr = 0


        For K As Long = 1 To DimModTriees

            'première Boucle
            For M As Long = 1 To NumLignesMGO
                For N As Long = 1 To NumVarMGO
                    ' Clears class identifiers and names before each category so no value from the
                    ' previous group remains.
                    IdenClasse(M) = ""
                    NnomsClasse(M) = ""
                Next
            Next

            ModaliteEnCours = ModalitesTrieesMGO(K)
            ordrejtmod = 0
            'on remplit les valeurs pour les lignes de l'une des couleurs, en prenant bien soin de rétablir 
            'les nouvelles hauteurs, largeurs et l'ordre des anciennes lignes
            For J As Long = 1 To NumLignesMGO
                ' The row's category comes from column 3 of IdenCouleursMGO for its identifier; a
                ' row with no entry gets "" and joins only a category equal to "".
                If JointureModalitesMGO(J) = ModaliteEnCours Then
                    ' ordrejtmod counts matching rows and is also their packed slot, so the class
                    ' arrays hold the group in original row order at 1..ordrejtmod.
                    ordrejtmod += 1
                    For I As Long = 1 To NumVarMGO
                        MatClasse(ordrejtmod, I) = MatInitialeMGO(J, I)
                        IdenClasse(ordrejtmod) = IdenMGO(J)
                        NnomsClasse(ordrejtmod) = NnomsMGO(J)
                    Next
                End If
            Next

            'on trie les lignes à l'intérieur du groupes de couleur par ordre de distance,  empiriquement en faisant commencer par trier 
            'la lignes dont la somme des distance est la plus faibles
            If ordrejtmod = 1 Then GoTo AddColor
            ordrejtstr = 0
            ' Starting row: every ordered pair of distinct rows is scanned and hdepartstr keeps
            ' the J of the closest pair. Because of the "=" test after Math.Min, a later pair with
            ' an equal distance takes over. Example with d(1,2)=5, d(1,3)=d(3,1)=2, d(2,3)=4: pair
            ' (1,3) reaches 2, then (3,1) equals it, so row 3 starts.
            distancedeplacement = 1.0E+99
            hdepartstr = 0

            For J As Long = 1 To ordrejtmod
                For K1 As Long = 1 To ordrejtmod
                    If J <> K1 Then
                        distancedepart = CalculerDistancesLignesModalMGO(J, K1, IdenClasse)
                        distancedeplacement = Math.Min(distancedeplacement, distancedepart)
                        If distancedeplacement = distancedepart Then
                            hdepartstr = J
                        End If
                    End If
                Next
            Next

            ordrejtstr = ordrejtstr + 1
            OrdreOrigine(ordrejtstr) = hdepartstr



            ' Greedy chain: each pass starts from the last row placed and appends the nearest row
            ' not yet in OrdreOrigine, until ordrejtmod rows are placed. Continuing the example,
            ' from row 3 the candidates are row 1 (2) and row 2 (4), so row 1 follows. Row 2 is
            ' then the only one left, giving the order 3, 1, 2.
            Do
                distancedeplacement = 1.0E+99
                For J As Long = 1 To ordrejtmod
                    hdepartmod = OrdreOrigine(ordrejtstr)
                    For K1 As Long = 1 To ordrejtstr
                        ' Rows already in OrdreOrigine(1..ordrejtstr) are skipped as candidates.
                        If J = OrdreOrigine(K1) Then GoTo suiteboucle3
                    Next
                    distancedepart = CalculerDistancesLignesModalMGO(hdepartmod, J, IdenClasse)

                    distancedeplacement = Math.Min(distancedeplacement, distancedepart)
                    If distancedeplacement = distancedepart Then
                        hdepartstr = J
                    End If
suiteboucle3:
                Next

                ordrejtstr = ordrejtstr + 1
                OrdreOrigine(ordrejtstr) = hdepartstr
                ' The exit test comes after the append, so a two-row group gets exactly one pass.
                If ordrejtstr >= ordrejtmod Then Exit Do
            Loop
AddColor:
            'on remplit le tableau pour les lignes relatives à l'une des couleurs, les nouvelles hauteurs et largeurs ont été rétablies
            For J As Long = 1 To ordrejtmod

                ' For a single row OrdreOrigine was never filled, so class entry 1 goes directly
                ' to output slot ordretotstr+1.
                If ordrejtmod = 1 Then
                    IdenTries(ordrejtmod + ordretotstr) = IdenClasse(1)
                    NnomsTries(ordrejtmod + ordretotstr) = NnomsClasse(1)
                Else
                    ' Otherwise the J-th output row is the class row at chain position J.
                    IdenTries(J + ordretotstr) = IdenClasse(OrdreOrigine(J))
                    NnomsTries(J + ordretotstr) = NnomsClasse(OrdreOrigine(J))
                End If

                For I As Long = 1 To NumVarMGO
                    If ordrejtmod = 1 Then
                        MatTriee(ordrejtmod + ordretotstr, I) = MatClasse(1, I)
                    Else
                        MatTriee(J + ordretotstr, I) = MatClasse(OrdreOrigine(J), I)
                    End If

                Next

            Next

            ' Moves the offset past this group so the next category is packed right after it.
            ordretotstr = ordretotstr + ordrejtmod
        Next

        'on remplit pour terminer les tableaux réellement utilisés par la suite
        For J As Long = 1 To NumLignesMGO

            ' Writes the packed order over the working arrays before ReCalculerReAfficherMGO is
            ' called.
            IdenMGO(J) = IdenTries(J)
            NnomsMGO(J) = NnomsTries(J)
            For I As Long = 1 To NumVarMGO
                MatInitialeMGO(J, I) = MatTriee(J, I)
            Next
        Next
        ReCalculerReAfficherMGO()

    End Sub

    ''' <summary>
    ''' Restores column labels, identifiers, names and values from undo slot 1, then rebuilds the
    ''' colour table so every row is "Black" with "0" before redisplay.
    ''' </summary>
    Public Sub RetourTableauInitialMGO()
        'on remet tout en place
        For IV As Long = 1 To NumVarMGO
            IdenVariablesMGO(IV) = UndoIdenVariablesMGO(IV, 1)
        Next
        For IV As Long = 1 To NumLignesMGO
            IdenMGO(IV) = UndoIdenMGO(IV, 1)
            NnomsMGO(IV) = UndoNnomsMGO(IV, 1)
            For JV As Long = 1 To NumVarMGO
                MatInitialeMGO(IV, JV) = UndoMatInitialeMGO(IV, JV, 1)
            Next
        Next
        'on supprime les attributs relatifs aux couleurs de lignes
        ReDim IdenCouleurClasse(NumLignesMGO, 3)
        ' The ReDim above empties the colour table; it is refilled with one entry per row:
        ' identifier, "Black", "0".
        For IV As Long = 1 To NumLignesMGO
            IdenCouleurClasse(IV, 1) = IdenMGO(IV)
            IdenCouleurClasse(IV, 2) = "Black"
            IdenCouleurClasse(IV, 3) = "0"
        Next

        ReCalculerReAfficherMGO()

    End Sub

    ''' <summary>
    ''' Scans column 1 of IdenCouleursMGO from entry 1 upward for the row's identifier and returns
    ''' column 2 of the first match, or "" when none matches; entry 0 is never read.
    ''' </summary>
    Private Function JointureCouleursMGO(ByVal i As Long) As String
        Dim k As Long
        Dim ValColor As String = ""
        For k = 1 To UBound(IdenCouleursMGO)
            If IdenCouleursMGO(k, 1) = IdenMGO(i) Then
                ValColor = IdenCouleursMGO(k, 2)
                Exit For
            End If
        Next
        Return ValColor
    End Function
    ''' <summary>
    ''' Same lookup as JointureCouleursMGO but returns column 3, the category used to group rows in
    ''' the reordering.
    ''' </summary>
    Private Function JointureModalitesMGO(ByVal i As Long) As String
        Dim k As Long
        Dim ValModal As String = ""
        For k = 1 To UBound(IdenCouleursMGO)
            If IdenCouleursMGO(k, 1) = IdenMGO(i) Then
                ValModal = IdenCouleursMGO(k, 3)
                Exit For
            End If
        Next
        Return ValModal
    End Function
    ''' <summary>
    ''' Builds the log text from a header (date, FichierStat, checked column names, row
    ''' identifiers), the accumulated TexteJournal and a closing line, and writes it as UTF-8. With
    ''' no folder given, the file goes under CheminMesDocumentsRennodex after a Yes/No prompt. With
    ''' a folder, it is written without asking.
    ''' </summary>
    Public Sub CreerJournalMGO(ByVal DossierElementsMGO As String, ByVal DateHeure As String)
        ' An empty DateHeure is replaced by the current date and time in the default string form.
        If DateHeure = "" Then DateHeure = CStr(Now)
        Dim ListeNoms As String
        Dim EnTeteJournal As String
        EnTeteJournal = "Journal des actions sur la matrice graphique ordonnable en date du " + DateHeure + vbCrLf + vbCrLf
        EnTeteJournal = EnTeteJournal + "Data" + vbCrLf
        EnTeteJournal = EnTeteJournal + FichierStat + vbCrLf + vbCrLf
        ListeNoms = ""
        For Each Nomchamp As Object In FICHIER_UTILITAIRES.Fform1.CheckedListBox1.CheckedItems
            ' Every name is followed by "*", the last one included, e.g. "A*B*".
            ListeNoms = ListeNoms + Nomchamp + "*"
        Next
        EnTeteJournal = EnTeteJournal + "ColsMgo" + vbCrLf
        EnTeteJournal = EnTeteJournal + ListeNoms + vbCrLf + vbCrLf

        'on trie par ordre alphabétique des identifiants pour la suite..
        Dim IdenTries(NumLignesMGO) As String
        For I As Long = 1 To NumLignesMGO
            IdenTries(I) = IdenMGO(I)
        Next
        ' Slot 0 of IdenTries is Nothing, which Array.Sort places before any string, so the
        ' identifiers still occupy 1..NumLignesMGO after sorting and the loop below reads them
        ' all.
        Array.Sort(IdenTries)
        ListeNoms = ""
        For I As Long = 1 To NumLignesMGO
            ListeNoms = ListeNoms + IdenTries(I) + "*"
        Next

        EnTeteJournal = EnTeteJournal + "LigsMgo" + vbCrLf
        EnTeteJournal = EnTeteJournal + ListeNoms + vbCrLf + vbCrLf

        Dim TexteJournal1 As String
        TexteJournal1 = EnTeteJournal + TexteJournal


        TexteJournal1 = TexteJournal1 + "Fin du journal des actions sur la matrice graphique ordonnable en date du " + DateHeure
        If DossierElementsMGO = "" Then
            FichierJournalMGO = CheminMesDocumentsRennodex + RechercheResource("R968") + ".log"
        Else
            FichierJournalMGO = DossierElementsMGO + "\" + RechercheResource("R968") + ".log"
        End If

        If DossierElementsMGO = "" Then
            Dim TexteMsg As String
            TexteMsg = RechercheResource("R967") + vbCrLf
            TexteMsg = TexteMsg + FichierJournalMGO
            ' Answering No ends the routine before any file is touched.
            Dim Rep As MsgBoxResult = MsgBox(TexteMsg, MsgBoxStyle.YesNo, "Rennodex")
            If Rep = MsgBoxResult.No Then Exit Sub
        End If

        Try

            Try
                ' Any existing log is removed first; a failure here is ignored, and the
                ' StreamWriter opened with append False overwrites the file anyway.
                File.Delete(FichierJournalMGO)
            Catch
            End Try

            FileStreamSortieMGO = New StreamWriter(FichierJournalMGO, False, Encoding.UTF8)

            FileStreamSortieMGO.Write(TexteJournal1)
            FileStreamSortieMGO.Close()
            FileStreamSortieMGO.Dispose()
        Catch ex As Exception
            ' The message is kept before the writer is disposed, then shown together with the R969
            ' text.
            Dim msg As String = ex.Message
            Try
                If FileStreamSortieMGO IsNot Nothing Then FileStreamSortieMGO.Dispose()
            Catch
            End Try
            MsgBox(msg + vbCrLf + vbCrLf + RechercheResource("R969"), MsgBoxStyle.Exclamation, "Rennodex")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Saves the matrix as it stands (rows and columns in their current order, with the class
    ''' colour of each row) into the workbook "R1000.xls" of the save folder DossierElementsMGO.
    ''' </summary>
    Public Sub EnregistrerExcelMGO()
        Dim Classeur As New Global.NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim Feuille As Global.NPOI.SS.UserModel.ISheet = Classeur.CreateSheet("MGO")
        Dim Ligne As Global.NPOI.SS.UserModel.IRow = Feuille.CreateRow(0)
        Dim Colonne As Integer

        ' Header row 0: column 0 holds NomColFichierStat(1), column 1 a resource label, columns
        ' 2..NumVarMGO+1 the variable labels in current order, and the last column "MGO" heads
        ' each row's colour.
        Ligne.CreateCell(0).SetCellValue(NomColFichierStat(1))
        Ligne.CreateCell(1).SetCellValue(RechercheResource("T0602"))
        For Colonne = 1 To CInt(NumVarMGO)
            Ligne.CreateCell(Colonne + 1).SetCellValue(IdenVariablesMGO(Colonne))
        Next Colonne
        Ligne.CreateCell(CInt(NumVarMGO) + 2).SetCellValue("MGO")
        ' Matrix row NumLigne becomes sheet row NumLigne, with the identifier in column 0, the
        ' name in column 1 and the values from column 2.
        For NumLigne As Integer = 1 To CInt(NumLignesMGO)
            Ligne = Feuille.CreateRow(NumLigne)
            Ligne.CreateCell(0).SetCellValue(IdenMGO(NumLigne))
            Ligne.CreateCell(1).SetCellValue(NnomsMGO(NumLigne))
            For Colonne = 1 To CInt(NumVarMGO)
                Ligne.CreateCell(Colonne + 1).SetCellValue(MatInitialeMGO(NumLigne, Colonne))
            Next Colonne
            Dim Couleur As String = JointureCouleurClasseMGO(IdenMGO(NumLigne))
            ' A row without a class colour is written as "Black".
            If Couleur = "" Then Couleur = "Black"
            Ligne.CreateCell(CInt(NumVarMGO) + 2).SetCellValue(Couleur)
        Next NumLigne
        ' FileMode.Create replaces an existing workbook of that name; the Using block closes the
        ' stream even if Write throws.
        Using Flux As New FileStream(DossierElementsMGO & "\" & RechercheResource("R1000") & ".xls", FileMode.Create, FileAccess.Write)
            Classeur.Write(Flux)
        End Using
    End Sub

    ''' <summary>
    ''' Adds, or updates, the nominal variable MGO_COULEURS: the class colour given to each row of
    ''' the matrix ("Black" when none). Its "MGO_" prefix makes the exploration windows read its
    ''' categories as colour names.
    ''' </summary>
    Public Sub AjouterVariableMGO()
        ' A zero or negative row count leaves the variables untouched.
        If NumLignesMGO <= 0 Then Exit Sub
        ' Valeurs is indexed 1..NumLignesMGO like IdenMGO; slot 0 stays Nothing.
        Dim Valeurs(CInt(NumLignesMGO)) As String
        For NumLigne As Long = 1 To NumLignesMGO
            Valeurs(NumLigne) = JointureCouleurClasseMGO(IdenMGO(NumLigne))
            If Valeurs(NumLigne) = "" Then Valeurs(NumLigne) = "Black"
        Next NumLigne
        ' The values are passed with IdenMGO in current row order, so each colour stays paired
        ' with its row identifier.
        AjouterVariableCalculee("MGO_COULEURS", "TypeNominal", IdenMGO, Valeurs, NumLignesMGO)
        StatListerVariables()
    End Sub

End Module
