' Writes vector drawing commands as text into the shared FileStreamAI writer. It covers smoothed
' contour lines coloured by class, a legend listing the class bounds, a standalone matrix drawing
' in its own file, and outlines weighted by a per-unit statistic. Every layer opens with a
' %AI5_BeginLayer block carrying "Lb" and "Ln" lines and closes with "LB" and %AI5_EndLayer--.
' Paths inside a layer start with "m", continue with "l", and end with "S" to stroke or "f" to
' fill. C8_CourbesNiveauxPost, C8_CourbesNiveauxLegendePost and C1h_ChoroDiscontinuitesPostTracer
' write to a FileStreamAI that must already be open. TracerPostMGO assigns FileStreamAI a new
' writer of its own, then closes and disposes it, so the next writer must open a new stream.
Partial Module Postscript

    ''' <summary>
    ''' For each contour it picks a colour class from the level value and writes the smoothed points
    ''' as one path. The path is split where segments leave RegionHabillage, and a note with the
    ''' rounded level follows each stroked piece.
    ''' </summary>
    Private Sub C8_CourbesNiveauxPost()
        Dim NomVar As String
        Dim X1 As Long, Y1 As Double
        Dim ligne As String
        Dim CouleurPen, CouleurCote(1) As System.Drawing.Pen
        Dim y As Integer
        Dim ii As Long
        Dim i, j, nbr, x As Long
        Dim LimiteValeurChoisie As Long
        Dim DeltaX, DeltaY As Double
        Dim VariableMaillagePointX As Double
        Dim VariableMaillagePointY As Double
        Dim largeurligne As String
        Dim TableauPointsX(), TableauPointsY(), TableauLissageX(), TableauLissageY() As Single
        Dim PointDepartPost, PointArriveePost As System.Drawing.PointF

        ' Names the layer after the selected variable, prefixed by the text of resource R996.
        NomVar = NomVarStatSansType(NumVarSelectCouleur)
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 0 79 128 255 Lb" & vbNewLine
        ligne = ligne & "( " & RecoderTexteAI(RechercheResource("R996")) & " " & RecoderTexteAI(NomVar) & " ) Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)
        Dim ctl As Object
        Dim ctr As Object
        CouleurPen = New Pen(Color.Goldenrod)
        CouleurCote(1) = New Pen(Color.Black)
        ctl = Fform1.Panel68.Controls
        ' Only the first checked control is used because of Exit For. If none is checked, the pen
        ' stays Goldenrod and IsolignePlumePost keeps its previous value.
        For Each ctr In ctl
            If ctr.checked = True Then
                CouleurPen.Color = ctr.backcolor
                IsolignePlumePost = CouleurSurfacesGdiToAI(CouleurPen.Color)
                Exit For
            End If
        Next
        ' This row index into the CouleurLissage_R/G/B tables stays fixed for all contours; the
        ' column comes from the class found below.
        y = Fform1.NumericUpDown5.Value
        For i = 0 To ListArrayX.Count - 1
            ' Element 0 of each list is a header: the X list gives the last point index X1, and
            ' the Y list gives the contour level Y1. Real points occupy indexes 1 to X1.
            X1 = ListArrayX(i).Get(0)
            Y1 = ListArrayY(i).Get(0)

            LimiteValeurChoisie = UBound(Born)
            ' Finds the first bound at or above the level. With Born = {10, 20, 30} and Y1 = 15, j
            ' = 1 fails and j = 2 succeeds, so nbr = 1. If no bound matches, nbr keeps the value
            ' from the previous contour, or 0 for the first.
            For j = 1 To LimiteValeurChoisie
                If Y1 <= Born(j - 1) Then
                    nbr = j - 1
                    Exit For
                End If
            Next
            CouleurCote(1) = New Pen(Color.FromArgb(CByte(CouleurLissage_R(y, nbr)), CByte(CouleurLissage_G(y, nbr)), CByte(CouleurLissage_B(y, nbr))))

            ' ReDim to X1 gives X1 + 1 slots, so the header value can sit at index 0 next to
            ' points 1 to X1.
            ReDim TableauPointsX(X1)
            ReDim TableauPointsY(X1)
            ReDim TableauLissageX(X1)
            ReDim TableauLissageY(X1)
            x = -1
            ' The raw value goes to TableauPoints for the region test, and the smoothed value from
            ' C8m_LissagesCalculMaillePost_X goes to TableauLissage for output. The GoTo stops
            ' reading once the arrays are full.
            For Each VariableMaillagePointX In ListArrayX(i)
                x = x + 1
                If x > X1 Then GoTo ExitLissage0
                DeltaX = C8m_LissagesCalculMaillePost_X(VariableMaillagePointX)
                TableauPointsX(x) = VariableMaillagePointX
                TableauLissageX(x) = DeltaX
            Next
ExitLissage0:
            x = -1
            ' Fills the Y arrays the same way through C8n_LissagesCalculMaillePost_Y, so indexes
            ' match those of X.
            For Each VariableMaillagePointY In ListArrayY(i)
                x = x + 1
                If x > X1 Then GoTo ExitLissage1
                DeltaY = C8n_LissagesCalculMaillePost_Y(VariableMaillagePointY)
                TableauPointsY(x) = VariableMaillagePointY
                TableauLissageY(x) = DeltaY
            Next
ExitLissage1:
            'indique la taille de la premiere repartition
            x = X1
            'forcer la largeur de la ligne  c8EditPen
            Dim DeltaMM As Double
            ' Line width is 0.4 times NumericUpDown24; a value of 2 writes "0.8 w [0 0 0 0 0 0 ]0
            ' d". Commas are replaced because ToString follows the current culture.
            DeltaMM = 0.4 * Fform1.NumericUpDown24.Value
            largeurligne = DeltaMM.ToString
            largeurligne = Replace(largeurligne, ",", ".")
            largeurligne = largeurligne & " w [0 0 0 0 0 0 ]0 d"
            FileStreamAI.WriteLine(largeurligne)

            'tracé du contour
            If Fform1.CheckBox39.Checked = False Then
                'trace un contour noir
                ligne = CouleurContoursGdiToAI(CouleurCote(1).Color)
                ' When CheckBox39 is unchecked the stroke uses the class colour from
                ' CouleurLissage; otherwise it uses the panel colour chosen above.
                FileStreamAI.WriteLine(ligne)
            Else
                'trace un contour coloré
                ligne = CouleurContoursGdiToAI(CouleurPen.Color)
                FileStreamAI.WriteLine(ligne)
            End If
            'préambule de la gestion des notes AI
            Dim SuiviNotes As Object
            ' True means the current path was already stroked after leaving the region, so the
            ' next visible segment has to start a new path with "m".
            SuiviNotes = False
            ' Starts the path at index 1, skipping the header in slot 0.
            ligne = Replace(TableauLissageX(1).ToString, ",", ".") & " " & Replace(TableauLissageY(1).ToString, ",", ".") & " m"
            FileStreamAI.WriteLine(ligne)
            For ii = 2 To x
                PointDepartPost.X = TableauPointsX(ii - 1)
                PointDepartPost.Y = TableauPointsY(ii - 1)
                PointArriveePost.X = TableauPointsX(ii)
                PointArriveePost.Y = TableauPointsY(ii)
                ' There are three cases: region clipping on, a region present but clipping off,
                ' and no region. Only the first can break the path.
                If YaRegionHabillage = True Then
                    'tracés gérés par region
                    If Fform1.CheckBox8.Checked = True Then
                        'si le segment ne coupe pas la region habillage
                        If RegionHabillage.IsVisible(PointDepartPost) = True And RegionHabillage.IsVisible(PointArriveePost) = True Then
                            'si le suivi réclame une nouvelle ligne
                            If SuiviNotes = True Then
                                'forcer la largeur de la ligne  c8EditPen
                                DeltaMM = 0.2 * Fform1.NumericUpDown24.Value
                                largeurligne = DeltaMM.ToString
                                largeurligne = Replace(largeurligne, ",", ".")
                                largeurligne = largeurligne & " w [0 0 0 0 0 0 ]0 d"
                                FileStreamAI.WriteLine(largeurligne)
                                'tracé du contour
                                If Fform1.CheckBox39.Checked = False Then
                                    'trace un contour noir
                                    ligne = CouleurContoursGdiToAI(CouleurCote(1).Color)
                                    FileStreamAI.WriteLine(ligne)
                                Else
                                    'trace un contour coloré
                                    ligne = CouleurContoursGdiToAI(CouleurPen.Color)
                                    FileStreamAI.WriteLine(ligne)
                                End If
                                ' The new path begins at the segment's arrival point, so the
                                ' segment that re-enters the region is not drawn.
                                ligne = Replace(TableauLissageX(ii).ToString, ",", ".") & " " & Replace(TableauLissageY(ii).ToString, ",", ".") & " m"
                                FileStreamAI.WriteLine(ligne)
                                SuiviNotes = False
                            Else
                                'si le suivi n'a pas changé
                                'on rajoute
                                ligne = Replace(TableauLissageX(ii).ToString, ",", ".") & " " & Replace(TableauLissageY(ii).ToString, ",", ".") & " l"
                                FileStreamAI.WriteLine(ligne)
                            End If
                        Else
                            'sinon si coupe l'habillage
                            'fermer la ligne
                            If SuiviNotes = False Then
                                ligne = "S"
                                FileStreamAI.WriteLine(ligne)


                                ' The note carries the level rounded to two decimals, e.g. 12.3456
                                ' becomes 12.35.
                                ligne = "/AdobeNoteAttribute ( " & Math.Round(Y1, 2).ToString & " ) XT"

                                FileStreamAI.WriteLine(ligne)
                            End If
                            'forcer le suivi d'une nouvelle ligne
                            SuiviNotes = True
                        End If
                    Else
                        'si pas de gestion par habillage
                        'poursuivre normalmement
                        ligne = Replace(TableauLissageX(ii).ToString, ",", ".") & " " & Replace(TableauLissageY(ii).ToString, ",", ".") & " l"
                        FileStreamAI.WriteLine(ligne)
                    End If
                Else
                    'si pas d'habillage
                    'poursuivre normalmente
                    ligne = Replace(TableauLissageX(ii).ToString, ",", ".") & " " & Replace(TableauLissageY(ii).ToString, ",", ".") & " l"
                    FileStreamAI.WriteLine(ligne)
                End If
            Next

            ' If the contour ended outside the region, its last piece was already stroked and
            ' annotated, so nothing is repeated here.
            If SuiviNotes = False Then
                ligne = "S"
                FileStreamAI.WriteLine(ligne)

                ligne = "/AdobeNoteAttribute ( " & Math.Round(Y1, 2).ToString & " ) XT"

                FileStreamAI.WriteLine(ligne)
            End If

        Next
        ligne = "%AI5_EndLayer--"
        ' "LB" must precede the end-of-layer marker inside the same write.
        ligne = "LB" & vbNewLine & ligne
        FileStreamAI.WriteLine(ligne)


    End Sub

    ''' <summary>
    ''' Writes a legend layer with one coloured stroke and a bound label per class, stacked downward
    ''' to the right of every drawn layer.
    ''' </summary>
    Public Sub C8_CourbesNiveauxLegendePost()
        Dim NomVar As String

        Dim XXdebut, YYdebut, XTitre, YTitre As Double
        Dim numligne As Integer
        Dim ligne As String
        Dim y As Long
        Dim Debut As Long
        Dim texte As String
        Dim Valeur As Double
        Dim DeltaMM As Double
        Dim largeurligne As String


        NomVar = NomVarStatSansType(NumVarSelectCouleur)
        'titre de l'element
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine
        ligne = ligne & "( " & RecoderTexteAI(RechercheResource("R994")) & " ) Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)
        IdentiteEcrireTexteAI(FileStreamAI)

        ' Legend strokes start 50 units right of the largest X of all layers; the title sits 60
        ' units right, and entries begin 20 units below it.
        XXdebut = Math.Round(Xmaxtouscalques, 4) + 50
        YYdebut = Math.Round(Ymaxtouscalques, 4)

        ' Directive Texte
        XTitre = Math.Round(Xmaxtouscalques + 60, 4)
        YTitre = Math.Round(Ymaxtouscalques, 4)
        EcrireTexteAI(XTitre, YTitre, RecoderTexteAI(NomVar), FileStreamAI, 10)
        YYdebut = YYdebut - 20

        ' The class count comes from NumericUpDown22 when GroupBox38 is enabled, otherwise from
        ' NumericUpDown5. NumericUpDown5 is the same count that picks the contour colour row.
        If Fform1.GroupBox38.Enabled = True Then
            numligne = Fform1.NumericUpDown22.Value
        Else
            numligne = Fform1.NumericUpDown5.Value
        End If
        ' Runs from the highest bound down to index 1, so Born(0) gets no entry, and each entry is
        ' placed 20 units below the previous one.
        For y = numligne - 1 To 1 Step -1
            Valeur = Born(y).ToString
            ' For variables whose upper-cased name contains "DENSI" or "DICHT", the label shows
            ' Math.Exp of the bound; a bound of 2 is shown as 7.39.
            Debut = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI", CompareMethod.Binary)
            If Debut = 0 Then Debut = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT", CompareMethod.Binary)
            If Debut > 0 Then
                Try
                    Valeur = Math.Exp(Born(y))
                Catch ex As Exception
                End Try
            End If
            Valeur = Math.Round(Valeur, 2)
            Texte = Valeur.ToString
            ' Whole numbers get ",00" appended, so 12 becomes "12,00". Values that already have a
            ' separator are left as they are.
            If InStr(1, Texte, ",") = 0 And InStr(1, Texte, ".") = 0 Then
                Texte &= ",00"
            End If
            'forcer la largeur de la ligne  c8EditPen
            DeltaMM = 0.4 * Fform1.NumericUpDown24.Value
            largeurligne = DeltaMM.ToString
            largeurligne = Replace(largeurligne, ",", ".")
            largeurligne = largeurligne & " w [0 0 0 0 0 0 ]0 d"
            FileStreamAI.WriteLine(largeurligne)
            'tracé du contour
            Dim di As Object
            ' Takes the colour from row numligne and column y of the same tables used for the
            ' contour strokes.
            di = New Pen(Color.FromArgb(CByte(CouleurLissage_R(numligne, y)), CByte(CouleurLissage_G(numligne, y)), CByte(CouleurLissage_B(numligne, y))))
            ligne = CouleurContoursGdiToAI(di.Color)
            FileStreamAI.WriteLine(ligne)
            C8_TracerLigneLegendePost(XXdebut, YYdebut, Texte, "")
            YYdebut = YYdebut - 20
        Next
        'ecriture note  dans AI
        ligne = "%AI5_EndLayer--"
        ligne = "LB" & vbNewLine & ligne
        FileStreamAI.WriteLine(ligne)


    End Sub

    ''' <summary>
    ''' Draws a 30-unit horizontal stroke and its label for one legend entry. With XXdebut = 100 and
    ''' YYdebut = 500, it moves to 150 505, draws to 120 505, and writes the label at 155, 502.
    ''' </summary>
    Private Sub C8_TracerLigneLegendePost(ByVal XXdebut As Double, ByVal YYdebut As Double, ByVal Borne As String, ByVal Note As String)
        Dim XXf As Double
        Dim XFinTrait As Double
        Dim ligne As String


        XXf = XXdebut + 20
        'dessin trait legende
        XFinTrait = XXf + 30
        Dim M1, M2 As Double
        'tracé du trait
        M1 = XFinTrait
        M2 = YYdebut + 5
        ' Str always uses a point as decimal separator and puts a leading space before positive
        ' numbers, so no comma replacement is needed here.
        ligne = Str(Math.Round(M1, 1)) & " " & Str(Math.Round(M2, 1)) & " m"
        FileStreamAI.WriteLine(ligne)
        M1 = XXf
        M2 = YYdebut + 5
        ligne = Str(Math.Round(M1, 1)) & " " & Str(Math.Round(M2, 1)) & " l"
        FileStreamAI.WriteLine(ligne)
        ligne = "S"
        FileStreamAI.WriteLine(ligne)


        ' The legend caller passes an empty Note, so in that case this writes a blank line.
        If VieuxPostscript = False Then FileStreamAI.WriteLine(Note)
        Dim YTexte As Double
        ' A label equal to the text of resource R221 is placed 12 units below the entry instead of
        ' 2 units above it.
        If Borne = RechercheResource("R221") Then
            YTexte = YYdebut - 12
        Else
            YTexte = YYdebut + 2
        End If
        EcrireTexteAI(XFinTrait + 5, YTexte, Borne, FileStreamAI, 8)

    End Sub
    ''' <summary>
    ''' Writes a separate file holding three layers: a background grid, one bar per cell sized by
    ''' HauteurCarreMGO, and the row and column labels. Rows run down from y = 730, and columns run
    ''' right from x = 150.
    ''' </summary>
    Public Sub TracerPostMGO(ByVal HauteurCarre(,) As Integer)
        Dim NomVar As String
        Dim Fichier As String
        Dim InfoMGO As System.IO.FileInfo
        Dim PosX, PosY As Double
        Dim Largeur, Hauteur As Integer
        Dim I, J As Long
        Dim ligne As String
        Dim x1, y1 As Double
        Dim rect As System.Drawing.Rectangle
        MaxLongueurIdenNomsMGO = 150
        MaxLongueurNomVarMGO = 100
        'supprimer ancien sortie texte
        NomVar = RecoderTexteAI(RechercheResource("R1000"))
        ' Any existing file is deleted first, and errors during the delete are ignored. The
        ' StreamWriter below then creates the file.
        Fichier = DossierElementsMGO & "\" & NomVar & ".ai"
        Try
            InfoMGO = New IO.FileInfo(Fichier)
            If InfoMGO.Exists = True Then InfoMGO.Delete()
        Catch ex As Exception
        End Try
        ' Replaces the shared FileStreamAI for the length of this method, and the trailer and
        ' close at the end finish the file.
        FileStreamAI = New IO.StreamWriter(Fichier)
        '<==== prologue
        EcrirePrologueAI()

        'titre de l'element
        NomVar = RecoderTexteAI(RechercheResource("R1001"))
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine
        ligne = ligne & "(" & NomVar & ") Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)

        Dim CouleurPlume As String
        'grille en background
        Dim BackGround As String
        BackGround = CouleurSurfacesGdiToAI(Color.FromName("WhiteSmoke"))

        PosY = 730
        ' Integer assignment rounds the quotient; a width of 30 gives 20. Each rectangle is
        ' Largeur - 1 wide while the step is Largeur + 1, which leaves a 2-unit gap between cells.
        Largeur = (LargeurCelluleMGO / 1.5)
        Hauteur = (HauteurCelluleMGO / 1.5)
        For I = 1 To NumLignesMGO
            PosX = MaxLongueurIdenNomsMGO
            ' The background colour is written once per row and applies to every "f" fill that
            ' follows it in that row.
            FileStreamAI.WriteLine(BackGround)
            For J = 1 To NumVarMGO
                rect.Width = Largeur - 1
                rect.Height = Hauteur - 1
                'haut gauche
                x1 = PosX
                y1 = PosY
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " m"
                FileStreamAI.WriteLine(ligne)
                'haut droit
                x1 = x1 + rect.Width
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'bas droite
                y1 = y1 - rect.Height
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)

                'bas gauche
                x1 = PosX
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'Haut gauche
                y1 = PosY
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'trace remplissage
                ligne = "f"
                FileStreamAI.WriteLine(ligne)

                PosX = PosX + Largeur + 1
            Next
            PosY = PosY - Hauteur - 1
        Next
        ligne = "LB" & vbNewLine & "%AI5_EndLayer--"
        FileStreamAI.WriteLine(ligne)

        'carreaux de couleur selon la couleurJoint
        'titre de l'element
        NomVar = RecoderTexteAI(RechercheResource("R1002"))
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine
        ligne = ligne & "(" & NomVar & ") Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)

        Dim Couleur As String
        PosY = 730
        For I = 1 To NumLignesMGO
            'CouleurNom
            Couleur = JointureCouleurClasseMGO(IdenMGO(I))
            'cas pas de joint
            If Couleur = Nothing Then
                Couleur = "Black"
            End If
            CouleurPlume = CouleurSurfacesGdiToAI(Color.FromName(Couleur))
            FileStreamAI.WriteLine(CouleurPlume)

            PosX = MaxLongueurIdenNomsMGO
            For J = 1 To NumVarMGO
                'dessine juste la cellule
                rect.Width = Largeur - 1
                ' Bars are bottom-aligned with the background cell. With Hauteur = 20 and
                ' HauteurCarreMGO = 15, the bar is 9 high, its top is PosY - 10, and its bottom is
                ' PosY - 19, the same bottom as the background cell.
                rect.Height = HauteurCarreMGO(I, J) / 1.5 - 1
                'haut gauche
                x1 = PosX
                y1 = PosY - (Hauteur - rect.Height) + 1
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " m"
                FileStreamAI.WriteLine(ligne)
                'haut droit
                x1 = x1 + rect.Width
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'bas droite
                y1 = y1 - rect.Height
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)

                'bas gauche
                x1 = PosX
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'Haut gauche
                y1 = PosY - (Hauteur - rect.Height) + 1
                ligne = Math.Round(x1, 1).ToString & " " & Math.Round(y1, 1).ToString & " l"
                FileStreamAI.WriteLine(ligne)
                'trace remplissage
                ligne = "f"
                FileStreamAI.WriteLine(ligne)

                If VieuxPostscript = False Then
                    'trace annotation pour la vue avec pointeurs de souris
                    ligne = "/AdobeNoteAttribute (" & IdenMGO(I) & " " & NnomsMGO(I) & " " & Math.Round(MatInitialeMGO(I, J), 3).ToString & " [" & IdenVariablesMGO(J) & "]) XT"
                    ligne = RecoderTexteAI(ligne)
                    FileStreamAI.WriteLine(ligne)
                End If

                PosX = PosX + Largeur + 1
            Next
            PosY = PosY - Hauteur - 1
        Next
        ligne = "LB" & vbNewLine & "%AI5_EndLayer--"
        FileStreamAI.WriteLine(ligne)

        'écriture des indices d'observation
        'titre de l'element
        NomVar = RecoderTexteAI(RechercheResource("R1003"))
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine
        ligne = ligne & "(" & NomVar & ") Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)

        PosY = 730
        For I = 1 To NumLignesMGO
            PosX = MaxLongueurIdenNomsMGO
            ' When CheckBox4 is checked, the label is prefixed with the row's 1-based position in
            ' brackets.
            If My.Forms.FormMGO.CheckBox4.Checked Then
                'ajout Num devant IDEN
                NomVar = "[" & I.ToString & "] " & IdenMGO(I) & " " & NnomsMGO(I)
            Else
                NomVar = IdenMGO(I) & " " & NnomsMGO(I)
            End If

            ' Row labels are right-justified 5 units left of the grid, with their baseline three
            ' quarters of a row height below the row top.
            EcrireTexteJustifDroiteAI(MaxLongueurIdenNomsMGO - 5, PosY - (Hauteur * 0.75), NomVar, FileStreamAI, 7)
            PosY = PosY - Hauteur - 1
        Next
        'ecriture noms des var MGO
        PosY = 731
        PosX = MaxLongueurIdenNomsMGO + (Largeur * 0.3)
        For J = 1 To NumVarMGO
            NomVar = IdenVariablesMGO(J)
            EcrireTexte30DegresAI(PosX, PosY, NomVar, FileStreamAI, 7)
            PosX = PosX + Largeur + 1
        Next
        ligne = "LB" & vbNewLine & "%AI5_EndLayer--"
        FileStreamAI.WriteLine(ligne)

        '<==== trailer
        EcrireTrailerAI()
        FileStreamAI.Close()
        FileStreamAI.Dispose()

    End Sub
    Public Sub C1h_ChoroDiscontinuitesPostTracer()
        ' The extreme starting values give DiscontinuitesMinMax room to narrow both bounds.
        Dim Minimum As Double = 10 ^ 99
        Dim Maximum As Double = -(10 ^ 99)
        DiscontinuitesMinMax(Minimum, Maximum)
        Dim OperateurTrace As String = "S"
        Dim ctl As Object
        Dim ctr As Object
        Dim CouleurContour As String = ""
        ctl = Fform1.Panel69.Controls
        ' There is no Exit For, so the last checked control sets the colour. If none is checked,
        ' an empty string is written before each unit.
        For Each ctr In ctl
            If ctr.checked = True Then
                CouleurContour = CouleurContoursGdiToAI(ctr.backcolor)
            End If
        Next
        Dim ligne As String
        ligne = "%AI5_BeginLayer" & vbNewLine
        ligne = ligne & "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine
        ligne = ligne & "(" & RechercheResource("R1025") & ") Ln"
        ligne = RecoderTexteAI(ligne)
        FileStreamAI.WriteLine(ligne)
        With FondDisc(0)
            Dim i, NbCoord, ij As Long
            Dim LigneEpaisseur As String
            Dim NG As Integer
            'premiere etape tracé
            For i = 1 To .NumUnitesCalqueAI
                With .DataCalque(i)
                    NbCoord = .NumCoordAI
                    ' The colour line is written for every unit, including those skipped below
                    ' because their weight is zero.
                    FileStreamAI.WriteLine(CouleurContour)
                    'ajouter surcharge de tracé avec NG
                    NG = CInt(.Stat.ValeurStat(2))
                    If NG <> 0 Then
                        ' Weights map to stroke widths: 1 gives 0.2, 2 gives 0.6, 3 gives 1.0, and
                        ' higher weights give weight minus 2, so 5 gives "3 w".
                        Select Case NG
                            Case 0 : LigneEpaisseur = "0.0 w"
                            Case 1 : LigneEpaisseur = "0.2 w"
                            Case 2 : LigneEpaisseur = "0.6 w"
                            Case 3 : LigneEpaisseur = "1.0 w"
                            Case Else : LigneEpaisseur = NG - 2 & " w"
                        End Select
                        ' Sets round caps and joins before each path.
                        FileStreamAI.WriteLine("1 J 1 j")
                        FileStreamAI.WriteLine(LigneEpaisseur)
                        FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(0).X, 4)) & " " & Str(Math.Round(.CoordAI(0).Y, 4)) & " m")
                        For ij = 1 To NbCoord - 1
                            ' Nothing compares as 0 for these coordinates, so points with both X
                            ' and Y equal to zero are left out of the path.
                            If .CoordAI(ij).X <> Nothing Or .CoordAI(ij).Y <> Nothing Then
                                FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(ij).X, 4)) & " " & Str(Math.Round(.CoordAI(ij).Y, 4)) & " l")
                            End If
                        Next
                        FileStreamAI.WriteLine(OperateurTrace)
                        If VieuxPostscript = False Then
                            Dim Val1 As Double
                            ' The comma is replaced because Val only accepts a point as decimal
                            ' separator. The note then reads "Iden : value" with four decimals.
                            Val1 = Val(Replace(.Stat.ValeurStat(1), ",", "."))
                            Dim ligneN As String
                            ligneN = "/AdobeNoteAttribute (" & .Iden & " : " & Math.Round(Val1, 4).ToString & ") XT"
                            ligneN = RecoderTexteAI(ligneN)
                            FileStreamAI.WriteLine(ligneN)
                        End If
                    End If
                End With
            Next
        End With
        ligne = "%AI5_EndLayer--"
        ligne = "LB" & vbNewLine & ligne
        FileStreamAI.WriteLine(ligne)

    End Sub


End Module
