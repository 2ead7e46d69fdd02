' Draws the MGO grid of coloured bars and moves blocks of its rows or columns. TracerMGO measures
' row and column labels on a throwaway drawing surface, rebuilds the surface at the picture box
' width (or for an .emf target), then paints headers, labels, selection shading and one bar per
' cell whose height comes from HauteurCarreMGO, recording each cell rectangle in PileCarresMGO.
' PermuterLignes and PermuterColonnes reject drops that leave a single line or column in place and
' otherwise only set TypePermutation. PermutationsLignes and PermutationsColonnes carry out the
' move from the shared selection indices, rewrite the module arrays, append to TexteJournal and
' clear the selection. AnnulerPermutation restores those arrays from the undo snapshot at
' nAnnulations.
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Math
Imports System.DirectoryServices
Imports System.Drawing.Imaging
Imports CG = System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Module MULTIV_MGO

    ''' <summary>
    ''' TypeAffichage chooses the target: "MetaFile" draws into an .emf file under
    ''' DossierElementsMGO, and "Ecran" draws into BitmapMGO and shows it. Any other value leaves
    ''' the file name empty and does not assign the picture boxes.
    ''' </summary>
    Public Sub TracerMGO(HauteurCarre As Integer(,), TypeAffichage As String)

        Dim Ligne, Colonne As Long
        Dim CurrentRectangle As Rectangle
        Dim DecalageY As Integer

        Dim Libelle, FichierBitmap As String
        Dim CurrentSize
        Dim n As Long
        Dim NomCouleur As String

        Libelle = ""
        Select Case TypeAffichage
            Case "MetaFile"
                Libelle = DossierElementsMGO & "\" & RechercheResource("R1000") & ".emf"
            Case "Ecran"
                Libelle = ""
        End Select

        ' The target file name is set aside and Libelle cleared, so the first surface, created
        ' with width 0, is used for measuring text. The real target is created once the label
        ' widths are known.
        FichierBitmap = Libelle
        Libelle = ""
        'Creer un BitmapMGO en memoire de la taille du PictureBox 
        DefinirEspaceGraphiqueMGO(BitmapMGO, AffichageMGO, MetaFichierMGO, Libelle, 0)

        Dim PoliceNormale As New Font("Arial", 8, FontStyle.Regular, Drawing.GraphicsUnit.Pixel)
        Dim PoliceClickable As New Font("Arial", 8, FontStyle.Underline, Drawing.GraphicsUnit.Pixel)


        'determination de la longueur maximale des identificateurs+nom 
        MaxLongueurIdenNomsMGO = 0
        ' Widest row label in pixels, measured on the same text drawn later, including the "[n] "
        ' prefix when CheckBox4 is checked. It becomes the left margin of every grid column.
        For ligne = 1 To NumLignesMGO
            If FormMGO.CheckBox4.Checked Then
                Libelle = "[" & ligne.ToString & "] " & IdenMGO(ligne) & " " & NnomsMGO(ligne)
            Else

                Libelle = IdenMGO(ligne) & " " & NnomsMGO(ligne)
            End If

            CurrentSize = AffichageMGO.MeasureString(Libelle, PoliceNormale)
            MaxLongueurIdenNomsMGO = Math.Max(MaxLongueurIdenNomsMGO, Math.Round(CurrentSize.Width))
        Next

        'determination de la longueur maximale des noms de variables 
        MaxLongueurNomVarMGO = 0
        For colonne = 1 To NumVarMGO
            ' Column names are cut to 25 characters both here and when the headers are drawn, so
            ' the measured width matches what appears.
            Libelle = Mid(IdenVariablesMGO(colonne), 1, 25)
            CurrentSize = AffichageMGO.MeasureString(Libelle, PoliceNormale)
            MaxLongueurNomVarMGO = Math.Max(MaxLongueurNomVarMGO, Math.Round(CurrentSize.Width))
        Next

        'redefinir l'espace graph pour ajuster a la largeur
        Libelle = FichierBitmap
        ' Rebuilds the surface at PictureBox1's width with the saved file name.
        DefinirEspaceGraphiqueMGO(BitmapMGO, AffichageMGO, MetaFichierMGO, Libelle, FormMGO.PictureBox1.Width)

        For colonne = 1 To NumVarMGO
            ' Each header is drawn at the origin of a translated and rotated coordinate system:
            ' moved to its column (margin plus colonne * LargeurCelluleMGO, plus 3) at y 52, then
            ' turned 30 degrees counter-clockwise. It is reset afterwards so the next header and
            ' the rows are unaffected.
            AffichageMGO.TranslateTransform(MaxLongueurIdenNomsMGO + (colonne * LargeurCelluleMGO) + 3, 52)
            AffichageMGO.RotateTransform(-30)
            AffichageMGO.DrawString(Mid(IdenVariablesMGO(colonne), 1, 25), PoliceNormale, System.Drawing.Brushes.Black, New Point(0, 0))
            AffichageMGO.ResetTransform()
        Next

        ' Vertical offset of the cell backgrounds: 60 for 10-pixel cells and 40 for 20-pixel
        ' cells. Any other height leaves it at 0.
        Select Case HauteurCelluleMGO
            Case 10
                DecalageY = 60
            Case 20
                DecalageY = 40
        End Select

        For ligne = 1 To NumLignesMGO

            ' The bar colour is the class colour looked up by row identifier and is applied by
            ' name through Color.FromName. A missing entry falls back to Black.
            Libelle = JointureCouleurClasseMGO(IdenMGO(ligne))
            If Libelle = Nothing Then Libelle = "Black"
            NomCouleur = Libelle

            If FormMGO.CheckBox4.Checked Then
                ' Each label is drawn twice at the same spot, first in underlined white, then in
                ' regular black. For row ligne, y is (ligne-1)*(HauteurCelluleMGO+2) +
                ' LargeurCelluleMGO + 51.
                AffichageMGO.DrawString("[" & ligne.ToString & "] " & IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceClickable, System.Drawing.Brushes.White, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                AffichageMGO.DrawString("[" & ligne.ToString & "] " & IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceNormale, System.Drawing.Brushes.Black, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
            Else
                AffichageMGO.DrawString(IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceClickable, System.Drawing.Brushes.White, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                AffichageMGO.DrawString(IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceNormale, System.Drawing.Brushes.Black, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
            End If


            'Voir s'il ne faut pas surligner cette ligne
            For n = 1 To nTrouverChaine
                ' A row whose identifier appears in PosTrouverChaine is redrawn in red over the
                ' black label. A match on the first entry also scrolls Panel1 to that row's
                ' offset.
                If (PosTrouverChaine(n) = IdenMGO(ligne)) Then
                    If FormMGO.CheckBox4.Checked Then
                        AffichageMGO.DrawString("[" & ligne.ToString & "] " & IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceClickable, System.Drawing.Brushes.White, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                        AffichageMGO.DrawString("[" & ligne.ToString & "] " & IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceNormale, System.Drawing.Brushes.Red, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                    Else
                        AffichageMGO.DrawString(IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceClickable, System.Drawing.Brushes.White, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                        AffichageMGO.DrawString(IdenMGO(ligne) & " " & NnomsMGO(ligne), PoliceNormale, System.Drawing.Brushes.Red, 5, (((ligne - 1) * (HauteurCelluleMGO + 2)) + LargeurCelluleMGO + 51))  'ajoute aoout ona  F1/F2
                    End If
                    If n = 1 Then FormMGO.Panel1.AutoScrollPosition = New Point(0, (ligne - 1) * (HauteurCelluleMGO + 2))
                End If
            Next

            For colonne = 1 To NumVarMGO
                ' Cell background is painted in layers: WhiteSmoke first, then Gainsboro for
                ' selected rows or columns, then DarkGray for the transfer row or column. Later
                ' fills paint over earlier ones, so this order decides which shade shows. For
                ' 10-pixel cells, row 1 spans y 67 to 77.
                CurrentRectangle.X = (colonne * LargeurCelluleMGO) + MaxLongueurIdenNomsMGO
                CurrentRectangle.Width = LargeurCelluleMGO - 1
                CurrentRectangle.Y = ligne * (HauteurCelluleMGO + 2) + DecalageY - 5
                CurrentRectangle.Height = HauteurCelluleMGO
                AffichageMGO.FillRectangle(System.Drawing.Brushes.WhiteSmoke, CurrentRectangle)

                ' A start index alone shades just that row, and a start plus an end shades the
                ' whole inclusive range. An index of 0 never matches, because rows and columns
                ' start at 1.
                If IndexLigneDebutSelect > 0 And (ligne = IndexLigneDebutSelect) Then AffichageMGO.FillRectangle(System.Drawing.Brushes.Gainsboro, CurrentRectangle)
                If IndexLigneDebutSelect > 0 And IndexLigneFinSelect > 0 Then
                    If ligne >= IndexLigneDebutSelect And ligne <= IndexLigneFinSelect Then AffichageMGO.FillRectangle(System.Drawing.Brushes.Gainsboro, CurrentRectangle)
                End If

                If ligne = IndexLigneTransfertSelect Then AffichageMGO.FillRectangle(System.Drawing.Brushes.DarkGray, CurrentRectangle)


                If IndexColonneDebutSelect > 0 And (colonne = IndexColonneDebutSelect) Then AffichageMGO.FillRectangle(System.Drawing.Brushes.Gainsboro, CurrentRectangle)
                If IndexColonneDebutSelect > 0 And IndexColonneFinSelect > 0 Then
                    If colonne >= IndexColonneDebutSelect And colonne <= IndexColonneFinSelect Then AffichageMGO.FillRectangle(System.Drawing.Brushes.Gainsboro, CurrentRectangle)
                End If
                If colonne = IndexColonneTransfertSelect Then AffichageMGO.FillRectangle(System.Drawing.Brushes.DarkGray, CurrentRectangle)

            Next

            'Tracer les carres
            For colonne = 1 To NumVarMGO

                CurrentRectangle.X = (colonne * LargeurCelluleMGO) + MaxLongueurIdenNomsMGO
                CurrentRectangle.Width = LargeurCelluleMGO - 1

                Select Case HauteurCelluleMGO
                    Case 10
                        ' Bars are bottom-aligned in the cell, so the top moves up by the bar
                        ' height. For 10-pixel cells, row 1 with a bar of 4 gives y = 12+60-4+5 =
                        ' 73 and height 4, ending at 77 like the background.
                        CurrentRectangle.Y = ligne * (HauteurCelluleMGO + 2) + 60 - HauteurCarreMGO(ligne, colonne) + 5
                        CurrentRectangle.Height = HauteurCarreMGO(ligne, colonne)
                    Case 20
                        ' With 20-pixel cells the bar also ends at the background bottom,
                        ' ligne*22+55. For any other height, the Y and Height left from the
                        ' background pass are reused, so the bar fills the whole cell.
                        CurrentRectangle.Y = ligne * (HauteurCelluleMGO + 2) + 50 - HauteurCarreMGO(ligne, colonne) + 5
                        CurrentRectangle.Height = HauteurCarreMGO(ligne, colonne)
                End Select

                Dim brush As New SolidBrush(System.Drawing.Color.FromName(NomCouleur))
                AffichageMGO.FillRectangle(brush, CurrentRectangle)
                brush.Dispose()

                ' PileCarresMGO keeps the full cell rectangle for each (ligne, colonne), not the
                ' bar, in the same coordinates as the background.
                CurrentRectangle.X = (colonne * LargeurCelluleMGO) + MaxLongueurIdenNomsMGO
                CurrentRectangle.Width = LargeurCelluleMGO - 1
                CurrentRectangle.Y = ligne * (HauteurCelluleMGO + 2) + DecalageY - 5
                CurrentRectangle.Height = HauteurCelluleMGO
                PileCarresMGO(ligne, colonne) = CurrentRectangle

            Next colonne

        Next ligne

        ' Only the screen target hands BitmapMGO to both picture boxes. The metafile is released
        ' in either case, and the fonts are disposed after the last DrawString.
        Select Case TypeAffichage
            Case "Ecran"
                FormMGO.PictureBox1.Image = BitmapMGO
                FormMGO.PictureBox2.Image = BitmapMGO
                FormMGO.PictureBox1.Show()
                FormMGO.PictureBox2.Show()
        End Select

        LibererFichierMetafileMGO(MetaFichierMGO)
        PoliceNormale.Dispose()
        PoliceClickable.Dispose()

    End Sub

    ''' <summary>
    ''' For a single selected column, a drop onto it or onto the column just after it would leave it
    ''' where it is. For example, start 3 and transfer 4 give insertion 4-1-1 = 2, so the column
    ''' lands back at 3. Such drops beep, clear every selection index and redraw; otherwise only
    ''' TypePermutation is set, and no data moves here.
    ''' </summary>
    Public Sub PermuterColonnes()

        If IndexColonneDebutSelect = IndexColonneTransfertSelect Or IndexColonneDebutSelect = (IndexColonneTransfertSelect - 1) Then
            Beep()
            IndexLigneDebutSelect = 0
            IndexLigneFinSelect = 0
            IndexLigneTransfertSelect = 0
            IndexColonneDebutSelect = 0
            IndexColonneFinSelect = 0
            IndexColonneTransfertSelect = 0
            ReCalculerReAfficherMGO()
            Exit Sub
        End If

        TypePermutation = "colonnes"


    End Sub

    ''' <summary>
    ''' Moves the block of columns IndexColonneDebutSelect..IndexColonneFinSelect so it sits before
    ''' column IndexColonneTransfertSelect, or at the end when it would overflow.
    ''' NouvellesColonnes(slot) receives the old column index for each new slot.
    ''' </summary>
    Public Sub PermutationsColonnes()

        Dim nCols, colonneCourante, ColonneSelectionnee, ColonneCarte, IndexColonne, IndexDernierElement As Long
        Dim Chaine As String
        Dim IndexNouvelleCarte As Object
        Dim IndexInsertion As Long
        Dim ColonnePas, NouvellesColonnes As Long()
        Dim IndexColonnesSelection As Long()
        Dim Ok As Boolean
        Dim MatriceRecup As Double(,)
        Dim colonneCoursante, ColonnePointeur, ColonneRecup, Ligne As Long
        Dim IdenligneRecup, NnomsligneRecup As String()
        Dim IdenColRecup As String()

        nCols = NumVarMGO
        ' ColonnePas is the identity order 1..n. A 0 in NouvellesColonnes marks a slot that is
        ' still free.
        ReDim ColonnePas(nCols)
        ReDim NouvellesColonnes(nCols)
        If YaJournalEnCours = False Then JouerSonMGO("ColonnePermute")
        For colonneCourante = 1 To nCols
            ColonnePas(colonneCourante) = colonneCourante
            NouvellesColonnes(colonneCourante) = 0
        Next colonneCourante

        ' An end of 0 means a single column. The block size k is end - start + 1.
        If IndexColonneFinSelect = 0 Then IndexColonneFinSelect = IndexColonneDebutSelect
        If IndexColonneFinSelect = IndexColonneDebutSelect Then
            ColonneSelectionnee = 1
        Else
            ColonneSelectionnee = IndexColonneFinSelect - IndexColonneDebutSelect + 1
        End If

        ReDim IndexColonnesSelection(ColonneSelectionnee)

        IndexDernierElement = 0
        For colonneCourante = IndexColonneDebutSelect To IndexColonneFinSelect
            IndexDernierElement = IndexDernierElement + 1
            IndexColonnesSelection(IndexDernierElement) = colonneCourante
        Next


        ' Any exception while placing the block shows a message and jumps to Termine. That path
        ' skips the reorder, the journal entry and the selection reset, but still redraws.
        Try
            'mettre a jour la liste en enlevant la portion de colonnes selectionnée, pour la reinserer a la nouvelle place  
            If IndexColonneTransfertSelect > IndexColonneFinSelect Then
                ' When the target is past the block, removing the block shifts the target left by
                ' k, hence the extra -k. Example: with 6 columns, block 2..3 and transfer 5,
                ' insertion is 5-2-1 = 2, so slots 3 and 4 take columns 2 and 3.
                IndexInsertion = IndexColonneTransfertSelect - ColonneSelectionnee - 1
                If IndexInsertion + ColonneSelectionnee > nCols Then IndexInsertion = nCols - ColonneSelectionnee
            Else
                ' When the target is at or before the block, the block starts at the target slot
                ' itself. A block that would run past n is pushed back so it ends at slot n.
                IndexInsertion = IndexColonneTransfertSelect - 1
                If IndexInsertion + ColonneSelectionnee > nCols Then IndexInsertion = nCols - ColonneSelectionnee
            End If

            For IndexColonne = 1 To IndexDernierElement
                IndexInsertion = IndexInsertion + 1
                NouvellesColonnes(IndexInsertion) = IndexColonnesSelection(IndexColonne)
            Next IndexColonne

        Catch ex As Exception
            Chaine = ex.Message & vbCrLf & vbCrLf
            Chaine = Chaine & RechercheResource("R822") & vbCrLf
            Chaine = Chaine & RechercheResource("R962") & vbCrLf & vbCrLf
            Chaine = Chaine & RechercheResource("R961")
            MsgBox(Chaine, vbExclamation)
            GoTo Termine
        End Try


        ' Free slots are filled left to right with the unselected columns in their old order.
        ' Continuing the example, columns 1,4,5,6 fill slots 1,2,5,6, giving 1,4,2,3,5,6. The free
        ' slot is found before the membership test, so a selected column leaves that slot for the
        ' next pass.
        For colonneCourante = 1 To nCols
            IndexNouvelleCarte = 0
            For ColonneCarte = 1 To nCols
                If NouvellesColonnes(ColonneCarte) = 0 Then
                    IndexNouvelleCarte = ColonneCarte
                    Exit For
                End If
            Next

            ColonneRecup = ColonnePas(colonneCourante)
            Ok = False
            For ColonnePointeur = 1 To IndexDernierElement
                If ColonneRecup = IndexColonnesSelection(ColonnePointeur) Then Ok = True
            Next ColonnePointeur
            If Ok = False Then NouvellesColonnes(IndexNouvelleCarte) = ColonneRecup
        Next colonneCourante

        ' The copy goes through MatriceRecup and the Recup arrays so that no source column is
        ' overwritten before it is read. Row identifiers and names are copied back unchanged.
        ReDim MatriceRecup(NumLignesMGO, nCols)
        ReDim IdenligneRecup(NumLignesMGO)
        ReDim NnomsligneRecup(NumLignesMGO)
        ReDim IdenColRecup(UBound(NomColFichierStat, 1))
        'lire dans la matrice et écrire dans la nouvelle configuration
        For ColonneCarte = 1 To nCols
            colonneCoursante = NouvellesColonnes(ColonneCarte)
            IdenColRecup(ColonneCarte) = IdenVariablesMGO(colonneCoursante)
            For Ligne = 1 To NumLignesMGO
                IdenligneRecup(Ligne) = IdenMGO(Ligne)
                NnomsligneRecup(Ligne) = NnomsMGO(Ligne)
                MatriceRecup(Ligne, ColonneCarte) = MatInitialeMGO(Ligne, colonneCoursante)
            Next Ligne
        Next ColonneCarte


        'on utilise IdenVariablesMGO pour la table dbf : c'est avec lui qu'on se repere
        'pas besoin de faire des manip avec les noms (1ere et derniere lignes)
        For ColonneCarte = 1 To nCols


            IdenVariablesMGO(ColonneCarte) = IdenColRecup(ColonneCarte)


            For Ligne = 1 To NumLignesMGO
                IdenMGO(Ligne) = IdenligneRecup(Ligne)
                NnomsMGO(Ligne) = NnomsligneRecup(Ligne)
                MatInitialeMGO(Ligne, ColonneCarte) = MatriceRecup(Ligne, ColonneCarte)

            Next

        Next
        ' The journal entry records start, end (already equal to start for a single column) and
        ' transfer index, in that order.
        Chaine = "PermCol" & vbCrLf & IndexColonneDebutSelect.ToString & "," & IndexColonneFinSelect.ToString & "," & IndexColonneTransfertSelect.ToString & vbCrLf & vbCrLf
        TexteJournal = TexteJournal & Chaine

        ' The sound and the undo snapshot are both skipped while YaJournalEnCours is True.
        If YaJournalEnCours = False Then UndoEnregistrerMGO()

        ' Clearing every selection index means the next TracerMGO draws no shading.
        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0
        IndexColonneDebutSelect = 0
        IndexColonneFinSelect = 0
        IndexColonneTransfertSelect = 0

' The success path and the error path both end here: redraw, hide Label1, Button1 and Button2,
' then call UndoAnnulerAction.
Termine:
        ReCalculerReAfficherMGO()

        FormMGO.Label1.Hide()
        FormMGO.Label1.Text = ""
        FormMGO.Button1.Hide()
        FormMGO.Button2.Hide()
        UndoAnnulerAction()

    End Sub

    ''' <summary>
    ''' Same no-move check as PermuterColonnes, but on rows. With CheckBox3 checked, a message is
    ''' shown instead of a beep.
    ''' </summary>
    Public Sub PermuterLignes()

        If IndexLigneDebutSelect = IndexLigneTransfertSelect Or IndexLigneDebutSelect = (IndexLigneTransfertSelect - 1) Then
            If FormMGO.CheckBox3.Checked Then
                MsgBox(RechercheResource("R963") & vbCrLf & vbCrLf & RechercheResource("R964"), vbExclamation)
            Else
                Beep()
            End If
            IndexLigneDebutSelect = 0
            IndexLigneFinSelect = 0
            IndexLigneTransfertSelect = 0
            IndexColonneDebutSelect = 0
            IndexColonneFinSelect = 0
            IndexColonneTransfertSelect = 0
            ReCalculerReAfficherMGO()
            Exit Sub
        End If


        TypePermutation = "lignes"


    End Sub

    ''' <summary>
    ''' Row version of PermutationsColonnes: it uses the same slot arithmetic over NumLignesMGO and
    ''' moves IdenMGO, NnomsMGO and every matrix cell of each row. Example: with 5 rows, block 4..5
    ''' and transfer 2, insertion is 1, slots 2 and 3 take rows 4 and 5, and rows 1,2,3 fill slots
    ''' 1,4,5, giving 1,4,5,2,3.
    ''' </summary>
    Public Sub PermutationsLignes()

        Dim nLignes, LigneCourante, LigneSelectionnee, LigneCarte, IndexLigne, IndexDernierElement As Long
        Dim Chaine As String
        Dim IndexNouvelleCarte As Object
        Dim IndexInsertion As Long
        Dim LignesPas, NouvellesLignes As Long()
        Dim IndexLignesSelection As Long()
        Dim Ok As Boolean
        Dim MatriceRecup As Double(,)
        Dim LigneCoursante, LigneRecup, Colonne, LignePointeur As Long
        Dim IdenligneRecup, NnomsligneRecup As String()

        nLignes = NumLignesMGO
        ReDim LignesPas(nLignes)
        ReDim NouvellesLignes(nLignes)
        If YaJournalEnCours = False Then JouerSonMGO("LignePermute")
        For LigneCourante = 1 To nLignes
            LignesPas(LigneCourante) = LigneCourante
            NouvellesLignes(LigneCourante) = 0
        Next LigneCourante

        If IndexLigneFinSelect = 0 Then IndexLigneFinSelect = IndexLigneDebutSelect
        If IndexLigneFinSelect = IndexLigneDebutSelect Then
            LigneSelectionnee = 1
        Else
            LigneSelectionnee = IndexLigneFinSelect - IndexLigneDebutSelect + 1
        End If

        ReDim IndexLignesSelection(LigneSelectionnee)

        IndexDernierElement = 0
        For LigneCourante = IndexLigneDebutSelect To IndexLigneFinSelect
            IndexDernierElement = IndexDernierElement + 1
            IndexLignesSelection(IndexDernierElement) = LigneCourante
        Next

        Try
            'mettre a jour la liste en enlevant la portion de lignes selectionnée, pour la reinserer a la nouvelle place  
            If IndexLigneTransfertSelect > IndexLigneFinSelect Then
                IndexInsertion = IndexLigneTransfertSelect - LigneSelectionnee - 1
                If IndexInsertion + LigneSelectionnee > NumLignesMGO Then IndexInsertion = NumLignesMGO - LigneSelectionnee
            Else
                IndexInsertion = IndexLigneTransfertSelect - 1
                If IndexInsertion + LigneSelectionnee > NumLignesMGO Then IndexInsertion = NumLignesMGO - LigneSelectionnee
            End If

            For IndexLigne = 1 To IndexDernierElement
                IndexInsertion = IndexInsertion + 1
                NouvellesLignes(IndexInsertion) = IndexLignesSelection(IndexLigne)
            Next IndexLigne

        Catch ex As Exception
            Chaine = ex.Message & vbCrLf & vbCrLf
            Chaine = Chaine & RechercheResource("R822") & vbCrLf
            Chaine = Chaine & RechercheResource("R962") & vbCrLf & vbCrLf
            Chaine = Chaine & RechercheResource("R961")
            MsgBox(Chaine, vbExclamation)
            GoTo Termine
        End Try


        For LigneCourante = 1 To NumLignesMGO
            IndexNouvelleCarte = 0
            For LigneCarte = 1 To NumLignesMGO
                If NouvellesLignes(LigneCarte) = 0 Then
                    IndexNouvelleCarte = LigneCarte
                    Exit For
                End If
            Next

            LigneRecup = LignesPas(LigneCourante)
            Ok = False
            For LignePointeur = 1 To IndexDernierElement
                If LigneRecup = IndexLignesSelection(LignePointeur) Then Ok = True
            Next LignePointeur
            If Ok = False Then NouvellesLignes(IndexNouvelleCarte) = LigneRecup
        Next LigneCourante

        ' Every row is copied into MatriceRecup before any is written back, since a row's new slot
        ' may still hold a row that has not been read yet.
        ReDim MatriceRecup(NumLignesMGO, NumVarMGO)
        ReDim IdenligneRecup(NumLignesMGO)
        ReDim NnomsligneRecup(NumLignesMGO)

        'lire dans la matrice et écrire dans la nouvelle configuration
        For LigneCarte = 1 To NumLignesMGO
            LigneCoursante = NouvellesLignes(LigneCarte)
            IdenligneRecup(LigneCarte) = IdenMGO(LigneCoursante)
            NnomsligneRecup(LigneCarte) = NnomsMGO(LigneCoursante)
            For Colonne = 1 To NumVarMGO
                MatriceRecup(LigneCarte, Colonne) = MatInitialeMGO(LigneCoursante, Colonne)
            Next
        Next LigneCarte

        For LigneCarte = 1 To NumLignesMGO
            IdenMGO(LigneCarte) = IdenligneRecup(LigneCarte)
            NnomsMGO(LigneCarte) = NnomsligneRecup(LigneCarte)
            For Colonne = 1 To NumVarMGO
                MatInitialeMGO(LigneCarte, Colonne) = MatriceRecup(LigneCarte, Colonne)
            Next
        Next LigneCarte


        ' Logged as "PermLig" with start, end and transfer, in the same format as the column
        ' entry.
        Chaine = "PermLig" & vbCrLf & IndexLigneDebutSelect.ToString & "," & IndexLigneFinSelect.ToString & "," & IndexLigneTransfertSelect.ToString & vbCrLf & vbCrLf
        TexteJournal = TexteJournal & Chaine

        If YaJournalEnCours = False Then UndoEnregistrerMGO()

        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0
        IndexColonneDebutSelect = 0
        IndexColonneFinSelect = 0
        IndexColonneTransfertSelect = 0

Termine:
        ReCalculerReAfficherMGO()

        FormMGO.Label1.Hide()
        FormMGO.Label1.Text = ""
        FormMGO.Button1.Hide()
        FormMGO.Button2.Hide()
        UndoAnnulerAction()

    End Sub

    ''' <summary>
    ''' Steps the undo counter back one and restores snapshot nAnnulations: column names, row
    ''' identifiers and names, the three IdenCouleurClasse fields and the matrix. From a count of 2
    ''' it restores snapshot 1.
    ''' </summary>
    Public Sub AnnulerPermutation()

        Dim ligne, variable As Long

        nAnnulations = nAnnulations - 1

        ' A decrement from 0 is undone, and nothing is restored.
        If nAnnulations = -1 Then
            nAnnulations = 0
            Beep()
            Exit Sub
        End If

        ' Label4 shows the count left after the step.
        FormMGO.Label4.Text = RechercheResource("R959") & nAnnulations.ToString


        'revenir a un état anterieur
        For variable = 1 To NumVarMGO
            IdenVariablesMGO(variable) = UndoIdenVariablesMGO(variable, nAnnulations)
        Next


        For ligne = 1 To NumLignesMGO
            IdenMGO(ligne) = UndoIdenMGO(ligne, nAnnulations)
            NnomsMGO(ligne) = UndoNnomsMGO(ligne, nAnnulations)
            IdenCouleurClasse(ligne, 1) = UndoCouleursClassesMGO(ligne, 1, nAnnulations)
            IdenCouleurClasse(ligne, 2) = UndoCouleursClassesMGO(ligne, 2, nAnnulations)
            IdenCouleurClasse(ligne, 3) = UndoCouleursClassesMGO(ligne, 3, nAnnulations)
            For variable = 1 To NumVarMGO
                MatInitialeMGO(ligne, variable) = UndoMatInitialeMGO(ligne, variable, nAnnulations)
            Next
        Next ligne

        ' NumVarMGO and NumLignesMGO are not taken from the snapshot; the current sizes bound the
        ' restore loops above.
        ReCalculerReAfficherMGO()

    End Sub

End Module
