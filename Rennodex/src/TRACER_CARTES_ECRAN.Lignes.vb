Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Module TRACER_CARTES_ECRAN

    Private Sub C15b_LignesDefinir(ByVal TypeAffichage As String)
        'définit la largeur des lignes

        Dim STypeCarte As String
        Dim NumUnitesCalque As Long         ' le nombre de coordonnées

        Dim Contenance As Double

        'gestion de la légende
        Dim NumLigneLegende As Long
        Dim NumColonneLegende As Integer

        Dim RangPremierNonNul As Long
        Dim PoidsMax As Double
        Dim Decompte As Object
        '-----------------------------------------------------

        'on sauvegarde le type de carte
        STypeCarte = _INITIALISATIONS.TypeCarteEnCours

        'donne le nombre de coordonnées nécessaires
        NumUnitesCalque = _INITIALISATIONS.FondAI(_INITIALISATIONS.CalqueCarteLigne).NumUnitesCalqueAI

        'redim
        ReDim _INITIALISATIONS.CarteEnLignes(NumUnitesCalque)

        'liste déroulante label 11 & 12
        Dim NumLigneValide As Long          'le compteur de lignes valides
        Dim NumLigneNulle As Long

        NumLigneValide = 0
        NumLigneNulle = 0

        'remplissage du tableau des centroides valides une seule fois
        For NumUnite = 1 To NumUnitesCalque
            With _INITIALISATIONS.FondAI(_INITIALISATIONS.CalqueCarteLigne).DataCalque(NumUnite)

                'si on a un match alors on remplit le tableau des centroides valides
                If (.Stat.Matched = 1) Then
                    NumLigneValide = NumLigneValide + 1
                    _INITIALISATIONS.CarteEnLignes(NumLigneValide).IdenLigne = .Iden        'c'est l'identificateur de la ligne permettant de la retrouver
                    _INITIALISATIONS.CarteEnLignes(NumLigneValide).NomLigne = .Stat.Nom     'c'est l'identificateur de la ligne permettant de la retrouver

                    'on place le nombre de coordonnées de l'objet dans le tableau : NumCoordonneesAI
                    Dim NumCoordEnCours As Long
                    NumCoordEnCours = .NumCoordAI
                    _INITIALISATIONS.CarteEnLignes(NumLigneValide).NumCoordAI = NumCoordEnCours

                    'le redim du tableau des coordonnées
                    ReDim _INITIALISATIONS.CarteEnLignes(NumLigneValide).CoordLigneAI(NumCoordEnCours - 1)
                    ReDim _INITIALISATIONS.CarteEnLignes(NumLigneValide).CoordLigneEcran(NumCoordEnCours - 1)

                    'gestion des coordonnées AI : elles sont dans le repère AI transformé
                    For NumCoord = 1 To NumCoordEnCours
                        ' The source arrays start at 1 and the copies start at 0, so DrawLines
                        ' gets exactly NumCoordEnCours points with no empty first point.
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).CoordLigneAI(NumCoord - 1) = .CoordAI(NumCoord)
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).CoordLigneEcran(NumCoord - 1) = .CoordEcran(NumCoord)
                    Next

                    'la contenance
                    Contenance = Val(.Stat.ValeurStat(_INITIALISATIONS.NumVarSelectCercle))

                    ' Contenance comes from Val, so text that is not numeric reads as 0. Zero
                    ' counts as positive here; the sign is kept apart because widths use only the
                    ' absolute value.
                    If (Contenance >= 0) Then
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatPositive = True
                    Else
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatPositive = False
                    End If

                    _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatLigneAbs = Math.Abs(Contenance)
                    _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatLigneSignee = Contenance

                    'stockage  de la valeur de couleur
                    If (_INITIALISATIONS.NumVarSelectCouleur > 0) Then
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatCouleur = (.Stat.ValeurStat(_INITIALISATIONS.NumVarSelectCouleur))
                    Else
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatCouleur = ""
                    End If

                    ' on permet le positionnement spécifique de P(Y Na1) <0 et Pos (Y Na1>0),
                    'c'est à dire donne à cette stat négative la couleur de la position positive
                    'on indique la position relative en se basant sur le fait que 1 est différent de -1
                    'en attribuer < 1 et > -1 est donc une façon d'arriver à cela !
                    If (_INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatLigneSignee = -1 * 10 ^ 99) Then

                        'ici on aura  perdu une ligne
                        NumLigneValide = NumLigneValide - 1

                    Else

                        ' Reached only when the value is not the -1E99 sentinel. A sentinel line
                        ' has already been taken back out of NumLigneValide, so the next matched
                        ' unit overwrites its slot and CarteEnLignes stays packed from index 1.
                        _INITIALISATIONS.CarteEnLignes(NumLigneValide).NomLigne = .Nom 'on remplace le numéro de la ligne par son nom pour affichage ultérieur

                        'valeur statistique NULLE c'est à dire ZERO
                        If (_INITIALISATIONS.CarteEnLignes(NumLigneValide).ValeurStatLigneAbs = 0) Then
                            ' Counts only the lines that were kept; sentinel lines never reach
                            ' this point.
                            NumLigneNulle = NumLigneNulle + 1
                        End If
                    End If

                End If
            End With
        Next

        'on recherche le cas ou la seule variable sélectionnée est NULLE pour TOUTES LES UNITES
        'ou bien simplement ou bien encore divisée
        If (NumLigneValide <> 0) Then 'cela signifie qu'il existe AU MOINS UN centroide
            ' Compared with NumLigneValide, so this block is skipped whenever every kept line is
            ' zero.
            If (NumLigneNulle <> NumLigneValide) Then  'cela signifie que TOUTES les lignes n'ont pas la même valeur NULLE

                'définition de l'épaisseur des lignes
                'création du tableau des valeurs brutes absolues
                Dim TableauValeursAbsolues() As Double
                ReDim TableauValeursAbsolues(NumLigneValide)
                For NumLigne = 1 To NumLigneValide
                    TableauValeursAbsolues(NumLigne) = _INITIALISATIONS.CarteEnLignes(NumLigne).ValeurStatLigneAbs
                Next

                Array.Sort(TableauValeursAbsolues, _INITIALISATIONS.CarteEnLignes, 1, CInt(NumLigneValide))

                'définir l'épaisseur des lignes
                If (Fform1.NumericUpDown3.Value <> 1) Then
                    ' Saved before the control may be forced to 1 below, so a later map whose
                    ' values differ gets the user's width back. A value of 1 is not saved, since
                    ' it may be the forced one.
                    _INITIALISATIONS.EpaisseurLigneEnCours = CType(Fform1.NumericUpDown3.Value, Int64)
                End If
                ' After the sort, index 1 holds the smallest value and index NumLigneValide the
                ' largest. If they are equal, every line gets the same width.
                If (TableauValeursAbsolues(1) = TableauValeursAbsolues(NumLigneValide)) Then
                    Fform1.NumericUpDown3.Value = 1
                    _INITIALISATIONS.YaEpaisseurLigneConstante = True
                Else
                    Fform1.NumericUpDown3.Value = _INITIALISATIONS.EpaisseurLigneEnCours
                    _INITIALISATIONS.YaEpaisseurLigneConstante = False
                End If

                ''''''''''''''''''''''
                PoidsMax = -1 * 10 ^ 99
                RangPremierNonNul = 0
                ' Ends equal to NumLigneValide and becomes the upper bound of the legend ranks.
                Decompte = 0

                For NumLigne = 1 To NumLigneValide

                    With _INITIALISATIONS.CarteEnLignes(NumLigne)

                        PoidsMax = Math.Max(PoidsMax, .ValeurStatLigneAbs)
                        Decompte = Decompte + 1

                        ' RangPremierNonNul is a rank, the position of the first non-zero line in
                        ' the sorted order. For example, sorted values 0, 0, 3, 8 give
                        ' RangPremierNonNul = 3. It stays 0 when every line is zero.
                        If (RangPremierNonNul = 0) Then
                            If (.ValeurStatLigneAbs > 0) Then       'SINON c'EST LE ZERO - IL NE MARQUE PAS CAR LA TAILLE DOIT ÊTRE NULLE
                                RangPremierNonNul = NumLigne
                            End If
                        End If

                    End With
                Next

                'mise dans le label
                Dim Variable1 As String
                Dim Variable2 As String
                ' Str puts a leading space before a non-negative number, which separates it from
                ' the resource text.
                Variable1 = Str(Math.Round(PoidsMax, 0))
                Variable2 = _INITIALISATIONS.RechercheResource("T0219") & Variable1

                Fform1.Label5.Text = Variable2

                Fform1.Label5.Show()

                ' The map type is set to "Rien" while the legend controls are updated and restored
                ' from STypeCarte at the end. Code that reads it meanwhile sees "Rien".
                _INITIALISATIONS.TypeCarteEnCours = "Rien"

                'affichage de la légende de la couleur de remplissage
                Dim objets_control As Object
                objets_control = Fform1.Panel7.Controls
                For Each objet_control In objets_control
                    With objet_control
                        .visible = True
                    End With
                Next

                'calcul du rang du checkbox à cocher
                Dim RangCheck As Integer
                RangCheck = 1

                ' When several radio buttons are checked, the last one tested wins. RangCheck
                ' picks column 1 to 5 of the stored legend settings.
                If (_INITIALISATIONS.YaAffichageMultiple = True) Then

                    If (Fform1.RadioButton44.Checked = True) Then
                        RangCheck = 2
                    End If
                    If (Fform1.RadioButton45.Checked = True) Then
                        RangCheck = 3
                    End If
                    If (Fform1.RadioButton46.Checked = True) Then
                        RangCheck = 4
                    End If
                    If (Fform1.RadioButton47.Checked = True) Then
                        RangCheck = 5
                    End If

                End If

                NumLigneLegende = 0

                'boucle des checkbox seulement
                For Each objet_control In objets_control
                    With objet_control
                        If (.GetType.Name = "CheckBox") Then
                            ' Checkboxes are matched to legend rows in the order of the Controls
                            ' collection.
                            NumLigneLegende = NumLigneLegende + 1

                            'checkboxes
                            If (_INITIALISATIONS.CheckCerclesLegende(NumLigneLegende, RangCheck) = 1) Then
                                .checkstate = CheckState.Checked
                            Else
                                .checkstate = CheckState.Unchecked
                            End If

                        End If
                    End With
                Next

                ' NumColonneLegende counts down for every control in Panel7, not only the
                ' NumericUpDowns. Each Case value therefore picks a control by its position in the
                ' Controls collection, so adding or reordering controls shifts which default each
                ' one gets.
                NumColonneLegende = 17
                NumLigneLegende = 0

                'puis boucle des valeurs de raison
                For Each objet_control In objets_control
                    With objet_control

                        If (.GetType.Name = "NumericUpDown") Then
                            NumLigneLegende = NumLigneLegende + 1
                            'définition des valeurs min et max de la raison
                            'il ya donc pour chaque variable
                            '18 index de legendes dont 17 intervalles
                            .minimum = 1
                            ' Legend values are ranks among the Decompte sorted lines. A stored
                            ' value or computed default outside 1 to Decompte is rejected by
                            ' NumericUpDown when assigned to Value.
                            .maximum = Decompte

                            Select Case NumColonneLegende
                                Case 16
                                    .value = Decompte

                                    ' -1 in CheckValeursCerclesLegende means no stored value, so
                                    ' the computed default is kept.
                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                                Case 13
                                    .value = Math.Max(Decompte - 1, 1)

                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                                Case 10
                                    ' For example, Decompte = 10 gives 8 here, 7 for case 7, 5 for
                                    ' case 4 and 9 for case 13.
                                    .value = Math.Max(Int(Decompte * 0.8), 1)

                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                                Case 7
                                    .value = Math.Max(Int(Decompte * 0.7), 1)

                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                                Case 4
                                    .value = Math.Max(Int(Decompte * 0.5), 1)

                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                                Case 1
                                    .value = RangPremierNonNul

                                    If (_INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck) <> -1) Then
                                        .value = _INITIALISATIONS.CheckValeursCerclesLegende(NumLigneLegende, RangCheck)
                                    End If

                            End Select

                        End If
                    End With
                    NumColonneLegende = NumColonneLegende - 1
                Next

                _INITIALISATIONS.TypeCarteEnCours = STypeCarte

                ' Lets the updated legend controls repaint before returning.
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub C15c_LignesCalibrer()
        'définit la largeur des lignes
        Dim Max As Double                   'la plus grande valeur absolue
        Dim MaxVal As Double
        Dim EpaisseurCalculee As Double
        Dim EpaisseurLigneMax As Double  'l'épaisseur de la ligne la plus large sur la carte
        Dim Ratio As Double                 'valeur du  ratio
        Dim LigneEchelleOption As Integer   'option d'échelle des lignes : 0 relative, 1 constante

        Fform1.Panel47.Hide()

        EpaisseurLigneMax = CType(Fform1.NumericUpDown3.Value, Double)   ' ICI LA VARIABLE EPAISSEUR LIGNE = VALEUR UTILISATEUR OU VALEUR N & N + 1 MOYENNE

        'recherche de la plus grande valeur
        'donne le nombre de coordonnées
        Dim NumUnitesCalque As Long         'le nombre de coordonnées
        NumUnitesCalque = UBound(_INITIALISATIONS.CarteEnLignes)

        Max = -1 * 10 ^ 99

        For NumUnite = 1 To NumUnitesCalque
            With _INITIALISATIONS.CarteEnLignes(NumUnite)
                If (.ValeurStatLigneSignee <> -1 * 10 ^ 99) Then
                    Max = Math.Max(Max, .ValeurStatLigneAbs)
                End If
            End With
        Next

        ' Unchecked uses the largest value in the data. Checked uses the typed maximum, so several
        ' maps can share one scale. Val reads non-numeric text as 0.
        If (Fform1.CheckBox22.CheckState = CheckState.Unchecked) Then
            MaxVal = Max
        Else
            MaxVal = Val(Fform1.TextBox13.Text)
        End If

        'évaluation du ratio de calcul pour fixer l'épaisseur de la ligne la plus large
        If (MaxVal > 0) Then
            ' EpaisseurLigneMax is the width given to MaxVal. For example, width 10 and
            ' MaxVal 250 give Ratio 0.04, and a line of value 100 is drawn 4 wide.
            Ratio = EpaisseurLigneMax / MaxVal
        ElseIf (MaxVal < 0) Then
            Ratio = 1 / MaxVal
        End If

        For NumUnite = 1 To NumUnitesCalque
            'affectation de l'épaisseur des lignes
            With _INITIALISATIONS.CarteEnLignes(NumUnite)
                ' The absolute value is used, so a negative line is as wide as a positive one of
                ' the same size.
                EpaisseurCalculee = .ValeurStatLigneAbs * Ratio

                Select Case LigneEchelleOption
                    Case 0
                        'relative
                        .EpaisseurLigneEcran = EpaisseurCalculee
                    Case 1
                        'constante
                        .EpaisseurLigneEcran = 1
                End Select

                'passage des écrans aux metres dans AI par le facteur de passage
                .EpaisseurLigneAI = .EpaisseurLigneEcran * _INITIALISATIONS.Facteur_AI_EcranX

            End With
        Next
    End Sub

    Public Sub C15d_LignesTracer(ByVal TypeAffichage As String)

        'tracage d'une carte de lignes carte
        '1 - retrouver les lignes à partir de l'état
        '2- stocker les coordonnées des lignes qui seront ensuite transférées au gestionnaire de métadonnées
        '3- gérer les métadonnées dans le panel sur l'acetate
        '4- tracer la carte
        Dim NumLigneLegende As Integer          'suivi dans la légende
        Dim NumColonneLegende As Integer        'suivi dans la légende

        Dim NomFichier As String 'PDF eventuellement

        Dim StyloLigne As Pen        'couleur lignes
        Dim StyloNegatif As Pen      'lignes négatives (bleu)
        Dim StyloPositif As Pen      'lignes positives (rouge)

        Dim CouleurLigneMetaFile As String
        Dim CouleurLigneMetaFileNegatif As String
        Dim CouleurLigneMetaFilePositif As String

        'un pen de couleur par couleur de pen
        StyloLigne = New Pen(Color.Black)
        ' Round caps keep wide lines from ending in square corners.
        StyloLigne.StartCap = Drawing2D.LineCap.Round
        StyloLigne.EndCap = Drawing2D.LineCap.Round

        StyloNegatif = New Pen(Color.Blue)
        StyloNegatif.StartCap = Drawing2D.LineCap.Round
        StyloNegatif.EndCap = Drawing2D.LineCap.Round

        StyloPositif = New Pen(Color.Red)
        StyloPositif.StartCap = Drawing2D.LineCap.Round
        StyloPositif.EndCap = Drawing2D.LineCap.Round

        'déterminer la présence d'une couche en négatif positif ou non
        _INITIALISATIONS.Negatif_Positif_Cercles = C15f_Negatif_Positif()

        ' Panel9 holds the colour choices read into StyloLigne below; StyloLigne is the pen for
        ' sign mode 1.
        If (_INITIALISATIONS.Negatif_Positif_Cercles = 1) Then   'la variable est positionnée à zéro dans la procedure _INITIALISATION
            Fform1.Label12.Show()
            Fform1.Panel9.Show()
        Else
            Fform1.Label12.Hide()
            Fform1.Panel9.Hide()
        End If

        'pen des lignes de poids nul
        Dim PenEnCours As Pen
        PenEnCours = New Pen(Color.Black)
        ' Thin dashed black marks lines whose value is zero or missing.
        PenEnCours.Width = 0.1
        PenEnCours.DashStyle = Drawing2D.DashStyle.Dash

        'on regarde la couleur sélectionnée dans la légende
        Dim ItemCouleur As Object
        Dim ItemNewPen As Object
        ItemCouleur = Fform1.Panel9.Controls
        ' Every control in Panel9 is read through late binding, so each one must expose Checked
        ' and BackColor. The first checked control wins.
        For Each ItemNewPen In ItemCouleur
            If (ItemNewPen.checked = True) Then
                StyloLigne.color = ItemNewPen.backcolor
                Exit For
            End If
        Next

        If (StyloLigne.Color = Color.White) Then
            StyloLigne.color = Color.Black
        End If

        ' These strings are computed once. Coloured line maps convert each line's own colour at
        ' draw time instead.
        CouleurLigneMetaFile = CouleurContoursGdiToAI(StyloLigne.Color)
        CouleurLigneMetaFileNegatif = CouleurContoursGdiToAI(StyloNegatif.Color)
        CouleurLigneMetaFilePositif = CouleurContoursGdiToAI(StyloPositif.Color)

        'const
        NomFichier = ""

        ' Any other value, like "Ecran", leaves NomFichier empty.
        Select Case TypeAffichage
            Case "MetaFile"

                If (_INITIALISATIONS.YaAffichageMultiple = True) Then
                    NomFichier = FichierMetaFileAffichageMultiple()
                Else
                    NomFichier = FichierMetaFile()
                End If

            Case "Ecran"
                NomFichier = ""
        End Select

        'fabrication du fichier Metafile dans le ENREGISTRER_CALQUE_METAFILE
        DefinirEspaceGraphique(_INITIALISATIONS.CarteBitmap, _INITIALISATIONS.AffichageCarte, _INITIALISATIONS.MetaFichier, NomFichier)

        ' The frame and layout are drawn before the lines, so the lines paint over them.
        C0_CadreTracer()
        C0_HabillageTracer(TypeAffichage)

        'boucle décroissante pour remplir les contours plus petits en dernier
        For NumLigne = UBound(_INITIALISATIONS.CarteEnLignes) To 1 Step -1
            ' Indices 1 to NumLigneValide are sorted ascending by C15b, so counting down draws the
            ' widest lines first and leaves the thinner ones visible on top.
            With _INITIALISATIONS.CarteEnLignes(NumLigne)

                'on gère la variable remplissage
                If (_INITIALISATIONS.TypeCarteEnCours = "LignesColorees" And _INITIALISATIONS.TypeStat(_INITIALISATIONS.NumVarSelectCouleur) = "TypeNominal") Then
                    ' A line whose nominal class does not pass IsFiltrer is not drawn and gets no
                    ' CouleurLignePost.
                    If (IsFiltrer(.ValeurStatCouleur) = False) Then
                        Continue For
                    End If
                End If

                ' DrawLines needs at least two points.
                If (.NumCoordAI < 2) Then           'une ligne de deux points - il ya des lignes vides inutiles à tracer et à enregistrer
                    Continue For
                End If

                'on gère les lignes avec un poids NUL ou -1E^99
                If (.ValeurStatLigneSignee = -1 * 10 ^ 99 Or .ValeurStatLigneAbs = 0) Then

                    ' Zero and sentinel lines always get the thin dashed black pen, whatever the
                    ' map type or sign mode.
                    _INITIALISATIONS.AffichageCarte.DrawLines(PenEnCours, .CoordLigneEcran)
                    ' This fixed colour string is independent of the pens chosen below.
                    .CouleurLignePost = "0 0 0 1 K"

                Else

                    'on détermine si lignes colorées
                    If (_INITIALISATIONS.TypeCarteEnCours = "LignesColorees") Then

                        If (.ValeurStatPositive = False) Then

                            ' Only negative values are dashed; zero never reaches this branch.
                            StyloLigne.DashStyle = Drawing2D.DashStyle.Dash
                        Else
                            StyloLigne.DashStyle = Drawing2D.DashStyle.Solid
                        End If

                        'gestion de l'épaisseur du pen
                        If (.EpaisseurLigneEcran > 0) Then
                            StyloLigne.Width = CType(.EpaisseurLigneEcran, Single)
                        Else
                            ' A GDI+ pen of width 0 still draws one pixel wide.
                            StyloLigne.Width = 0
                        End If

                        'on place la couleur de la ligne sur base des lignes avec gradient de couleur

                        StyloLigne.Color = .CouleurLigne
                        _INITIALISATIONS.AffichageCarte.DrawLines(StyloLigne, .CoordLigneEcran)
                        'conversion en couleur AI
                        .CouleurLignePost = CouleurContoursGdiToAI(StyloLigne.Color)
                    Else
                        'APPEL DE LA COULEUR normale des lignes

                        'on gère la même stat négative et positive
                        Select Case Negatif_Positif_Cercles

                            ' Positive lines use solid red StyloPositif and negative lines use
                            ' blue StyloNegatif, which is dashed. StyloNegatif keeps the Dash
                            ' style once set.
                            Case 2, 3

                                If (.EpaisseurLigneEcran > 0) Then
                                    StyloNegatif.Width = CType(.EpaisseurLigneEcran, Single)
                                    StyloPositif.Width = CType(.EpaisseurLigneEcran, Single)
                                    StyloNegatif.DashStyle = Drawing2D.DashStyle.Dash
                                Else
                                    StyloNegatif.Width = 0
                                    StyloPositif.Width = 0
                                End If

                                If (.ValeurStatPositive = True) Then

                                    _INITIALISATIONS.AffichageCarte.DrawLines(StyloPositif, .CoordLigneEcran)
                                    'conversion en couleur AI
                                    .CouleurLignePost = CouleurLigneMetaFilePositif
                                Else

                                    _INITIALISATIONS.AffichageCarte.DrawLines(StyloNegatif, .CoordLigneEcran)
                                    'conversion en couleur AI
                                    .CouleurLignePost = CouleurLigneMetaFileNegatif
                                End If

                            Case 1
                                'gestion de l'épaisseur du pen
                                If (.EpaisseurLigneEcran > 0) Then
                                    StyloLigne.Width = CType(.EpaisseurLigneEcran, Single)
                                Else
                                    StyloLigne.Width = 0
                                End If

                                _INITIALISATIONS.AffichageCarte.DrawLines(StyloLigne, .CoordLigneEcran)
                                'conversion en couleur AI
                                .CouleurLignePost = CouleurLigneMetaFile

                            ' Nothing is drawn and CouleurLignePost keeps its previous value.
                            Case 0
                                'si neg et positif on ne trace rien
                        End Select

                    End If

                End If
            End With
        Next

        ' The detailed legend and chart are added only for coloured line maps, and only for ratio
        ' or nominal colour statistics.
        Select Case _INITIALISATIONS.TypeCarteEnCours
            Case "LignesColorees"

                Select Case _INITIALISATIONS.TypeStat(_INITIALISATIONS.NumVarSelectCouleur)
                    Case "TypeRapport"

                        C1e_ChoroRapportLegende(TypeAffichage)
                        C1d_ChoroRapportHistogramme()

                    Case "TypeNominal"

                        C2c_ChoroNominaleLegende(TypeAffichage)
                        C2d_ChoroNominaleDiagramBatons()

                    Case Else
                        'pas de légende détaillée
                End Select
        End Select

        'px exprime la position de départ dans le sens horizontal gauche droite
        NumColonneLegende = NumColonneLegende + 20

        'affichage de la légende des lignes
        C15e_LignesLegende(NumLigneLegende, NumColonneLegende, TypeAffichage)
        StyloLigne.Dispose()
        StyloNegatif.Dispose()
        StyloPositif.Dispose()
        PenEnCours.Dispose()

        'renvoi vers la pictureBox dans FORM1
        'de l'écran final
        TransfererGraphicsVersPictureBox(_INITIALISATIONS.CarteBitmap)
        ' Released only after the bitmap has been passed to the PictureBox.
        LibererFichierMetafile(_INITIALISATIONS.MetaFichier)

        GESTION_DIALOGUES.DialogueLigne()
        Application.DoEvents()

    End Sub
End Module
