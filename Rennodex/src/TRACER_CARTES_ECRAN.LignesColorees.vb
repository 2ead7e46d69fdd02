#Disable Warning BC42105 ' La fonction ne retourne pas une valeur sur tous les chemins de code
Partial Module TRACER_CARTES_ECRAN

#Region "Traçage légende lignes"

    Private Sub C15e_LignesLegende(ByRef LastX As Integer, ByRef LastY As Integer, TypeAffichage As String)

        Dim i As Long

        Dim valsig As Double
        Dim YaValeurNulleOuManquante, YaValeurNegative As Boolean

        If (YaEpaisseurLigneConstante) Then
            Fform1.Label6.Hide()
            Fform1.Panel7.Hide()
            Exit Sub
        Else
            Fform1.Label6.Show()
            Fform1.Panel7.Show()
        End If

        Dim taillePoliceTitre As Long
        Dim taillePoliceModa As Long

        If YaAffichageMultiple = False Then
            taillePoliceTitre = 11
            taillePoliceModa = 9
        Else
            taillePoliceTitre = 9
            taillePoliceModa = 7
        End If

        Dim x_lgd3, y_lgd3 As Integer
        Dim RayonCercleLegende, hauteur_ligne, x_lgd2, Marge_Texte As Double
        Dim x_lgd, y_lgd As Integer
        Dim epaisseurLigne As Double

        Dim fntTitre As New Font("Arial", taillePoliceTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim fntTag As New Font("Arial", taillePoliceModa, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim pinSolidPetit As New SolidBrush(Color.Black)
        Dim pinTrait As New Pen(Color.Black)
        Dim CouleurTraitPost As String

        ' la couleur de la circonférence est fixée par pinTrait

        Dim ctrl As Object ' System.Windows.Forms.RadioButton

        ' On test pour savoir si existe carte bipolaire avec cercles
        ' si oui, définir les couleurs du contour
        If Negatif_Positif_Cercles = 1 Then
            ' on parcours le conteneur panel9. Contient radiobutton avec cercle jaune et cercle blanc
            For Each ctrl In Fform1.Panel9.Controls
                ' On cherche le radiobutton checked 'true'
                If ctrl.checked = True Then
                    ' est la couleur du contour, donc du tracé de la ligne
                    pinTrait.Color = ctrl.backcolor
                    ' on fait une seule fois (quand on trouve)
                    Exit For
                Else
                    pinTrait.Color = Color.Black
                End If
            Next
        End If

        ' Coloured-line maps always use a black outline, whatever was chosen in Panel9.
        If TypeCarteEnCours = "LignesColorees" Then
            pinTrait.Color = Color.Black
        End If

        ' on mets la couleur au format AI pour utilisations futures
        CouleurTraitPost = CouleurContoursGdiToAI(pinTrait.Color)

        ' "LML/Lgd/EpLn: Épaisseur par Rapport à une Valeur"
        ' "LMV/Lgd/EpLn: Épaisseur Variable"

        ' détermine x,y ligne
        x_lgd3 = (Fform1.Width) * 0.5
        y_lgd3 = Fform1.Height - 130

        ' détermine dimensions symbole
        RayonCercleLegende = (x_lgd3 / 100) * 4
        hauteur_ligne = RayonCercleLegende / 3 * 2

        x_lgd2 = (Fform1.Width) * 0.55
        Marge_Texte = 15

        ' In multiple display every size is halved. For a 1000 px form, x 500→250, radius 40→20
        ' and line height 26.7→13.3. The text margin drops from 15 to 2.
        If YaAffichageMultiple Then
            x_lgd3 = x_lgd3 / 2
            y_lgd3 = y_lgd3 / 2
            RayonCercleLegende = RayonCercleLegende / 2
            hauteur_ligne = hauteur_ligne / 2
            x_lgd2 = x_lgd2 / 2
            Marge_Texte = 2
        End If

        If TypeCarteEnCours = "LignesColorees" Then
            ' si cette instruction activée : pas d'espace et ligne sous rubrique

            x_lgd = LegendeLastXEcran
            y_lgd = LegendeLastYEcran - 10

            ' en cas de cartes multiples 
            If YaAffichageMultiple Then
                y_lgd = y_lgd - 10
            End If

        Else
            x_lgd = x_lgd2
            y_lgd = Marge_Texte
        End If

        ' trace et ecrit légende quantitative 
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItem, fntTitre, pinSolidPetit, x_lgd, y_lgd)

        '_____________________________________________________________________________

        Dim rayon As Double
        Dim val_ligne_pos As Double
        Dim vstr As Object
        Dim offsetcercle As Integer
        Dim PositionLigne As Long
        Dim texteLegende As String
        Dim VariableAffichee2 As String

        ' The last line's screen thickness and rounded value set the first vertical step of the
        ' legend.
        i = UBound(CarteEnLignes)

        rayon = CarteEnLignes(i).EpaisseurLigneEcran
        val_ligne_pos = Math.Round(CarteEnLignes(i).ValeurStatLigneAbs, 0)
        ' cherche largeur texte
        vstr = AffichageCarte.MeasureString(RTrim(Str(val_ligne_pos)), fntTag)

        y_lgd = y_lgd + rayon
        x_lgd3 = CInt(x_lgd + (rayon * 2) + 2) + vstr.width

        offsetcercle = 0
        VariableAffichee2 = ""

        For i = 0 To 5
            Select Case i
                Case 0
                    offsetcercle = 0

                Case 1
                    offsetcercle = 3

                Case 2
                    offsetcercle = 6

                Case 3
                    offsetcercle = 9

                Case 4
                    offsetcercle = 12

                Case 5
                    offsetcercle = 15

            End Select


            ctrl = Fform1.Panel7.Controls.Item(offsetcercle + 1)

            ' The control value becomes an index into CarteEnLignes, so it must lie within
            ' 0..UBound(CarteEnLignes).
            PositionLigne = CLng(Val(ctrl.value))

            With CarteEnLignes(PositionLigne)


                ctrl = Fform1.Panel7.Controls.Item(offsetcercle)

                valsig = Math.Round(.ValeurStatLigneSignee, 0)
                ctrl.Text = (Math.Abs(valsig))

                ctrl = Fform1.Panel7.Controls.Item(offsetcercle + 2)

                VariableAffichee2 = .IdenLigne
                If CarteEnLignes(PositionLigne).NomLigne <> "" Then
                    VariableAffichee2 = VariableAffichee2 & ":" & .NomLigne
                End If

                ctrl.Text = VariableAffichee2

                ' met à jour l'épaisseur des cercles à l'affichage 
                ' c'est la base pour l'épaisseur nouvelle calculée à l'export AI

                epaisseurLigne = .EpaisseurLigneAI

                ' Only the stored thickness is clamped to zero, so negative thicknesses never
                ' reach the legend records.
                If epaisseurLigne < 0 Then
                    .EpaisseurLigneAI = 0
                End If

                LegendeCarteCercle(i).RayonCercleAI = .EpaisseurLigneAI
                LegendeCarteCercle(i).ValeurStatCercleSignee = valsig
                LegendeCarteCercle(i).PositionCercle = PositionLigne
                LegendeCarteCercle(i).NomCercle = VariableAffichee2

                ' même si on modifie épaisseurligne = calculée à partir cartes
                ' elle ne restera pas dans la ihmsélec
                epaisseurLigne = .EpaisseurLigneEcran

                If epaisseurLigne < 0 Then
                    .EpaisseurLigneEcran = 0
                    epaisseurLigne = 0
                End If

                ' affiche valeur du cercle
                ctrl = Fform1.Panel7.Controls.Item(offsetcercle)

                If ctrl.checkstate = CheckState.Checked Then

                    ' affiche valeur du cercle dans la légende 
                    y_lgd = y_lgd + epaisseurLigne + taillePoliceTitre

                    pinTrait.Width = epaisseurLigne

                    ' The sample line is 50 px long. The value text ends at x + 100 and the name
                    ' starts at x + 105.
                    AffichageCarte.DrawLine(pinTrait, x_lgd, y_lgd, x_lgd + 50, y_lgd)

                    LegendeCarteCercle(i).CouleurCirconferencePost = CouleurTraitPost

                    vstr = AffichageCarte.MeasureString(RTrim(Str(valsig)), fntTag)

                    ' met la valeur de la modalité = raction gauche du cercle
                    texteLegende = Str(valsig)

                    ' ==> affiche la valeur de a modalité
                    AffichageCarte.DrawString(texteLegende, fntTag, pinSolidPetit, x_lgd + 100 - vstr.width, y_lgd - 4)

                    ' le nom de la modalité (type lac ou osm)
                    If YaLienNouveau = False Then
                        ' When YaLienNouveau is False, "Id:Name" is shown as "Id Name".
                        VariableAffichee2 = Replace(VariableAffichee2, ":", " ")
                    End If

                    texteLegende = " [" & VariableAffichee2 & "]"

                    ' ==> affiche le nom de la modalité
                    AffichageCarte.DrawString(texteLegende, fntTag, pinSolidPetit, x_lgd + 100 + 5, y_lgd - 4)

                    y_lgd = y_lgd + 10

                End If

            End With

        Next

        YaValeurNulleOuManquante = False
        YaValeurNegative = False

        ' Index 0 is not scanned. A value of -1.0E+99 is kept out of the negative marker and shown
        ' with zero under the second marker.
        For i = 1 To UBound(CarteEnLignes)

            ' on affiche les label 
            If CarteEnLignes(i).ValeurStatLigneSignee < 0 And Not (CarteEnLignes(i).ValeurStatLigneSignee = -1.0E+99) Then
                YaValeurNegative = True
            End If
            If CarteEnLignes(i).ValeurStatLigneSignee = -1.0E+99 _
                Or CarteEnLignes(i).ValeurStatLigneSignee = 0 Then
                YaValeurNulleOuManquante = True
            End If
        Next

        ' affichage entités inconnues
        If YaValeurNegative = True Then
            ' on arrete de bidouiller les légendes 
            y_lgd = y_lgd + 10
            ' These pen changes follow the sample rows, so they cannot affect them. The pen is
            ' reset for the next marker.
            pinTrait.Width = 3
            pinTrait.DashStyle = Drawing2D.DashStyle.Dash

            If TypeCarteEnCours = "LignesColorees" Then
                pinTrait.Color = Color.Black
            Else
                pinTrait.Color = Color.Blue
            End If

            AffichageCarte.DrawLine(pinTrait, x_lgd, y_lgd, x_lgd + 50, y_lgd)
            texteLegende = RechercheResource("T0282")

            ' ==> affiche la valeur de a modalité
            AffichageCarte.DrawString(texteLegende, fntTag, pinSolidPetit, x_lgd + 60 + 5, y_lgd - 4)
            y_lgd = y_lgd + 10

        End If

        If YaValeurNulleOuManquante = True Then
            ' on arrete de bidouiller les légendes 
            y_lgd = y_lgd + 10
            pinTrait.Width = 0.01
            pinTrait.DashStyle = Drawing2D.DashStyle.Dash
            pinTrait.Color = Color.Black
            AffichageCarte.DrawLine(pinTrait, x_lgd, y_lgd, x_lgd + 50, y_lgd)
            texteLegende = RechercheResource("T0283")

            ' ==> affiche la valeur de a modalité
            AffichageCarte.DrawString(texteLegende, fntTag, pinSolidPetit, x_lgd + 60 + 5, y_lgd - 4)
            y_lgd = y_lgd + 10

        End If

        fntTitre.Dispose()
        fntTag.Dispose()
        pinSolidPetit.Dispose()
        pinTrait.Dispose()

        Fform1.Panel7.Show()
        ' Lets the form repaint the panels before control returns.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Returns 1 when there are only positive values, 2 when there are only negative ones, 3 when
    ''' both occur, and 0 otherwise. It also returns 0 early when absva_max is zero.
    ''' </summary>
    Private Function C15f_Negatif_Positif() As Long
        ' utilisée fonction drawline carto 

        Dim i, k As Long
        Dim absva_max As Double
        Dim yaPositif, yaNegatif As Object
        Dim NegatifPositif As Long

        NegatifPositif = 0

        i = UBound(CarteEnLignes)
        absva_max = 0

        For k = 1 To i
            absva_max = Math.Max(absva_max, CarteEnLignes(k).ValeurStatLigneAbs)
        Next

        If absva_max = 0 Then
            ' erreur de procédure ; pas de variable choisie
            Exit Function

        End If

        ' A flag left at Nothing compares equal to False in the tests below, so an unset flag
        ' counts as "absent".
        yaPositif = Nothing
        yaNegatif = Nothing

        For k = 1 To i

            If CarteEnLignes(k).ValeurStatPositive = True Then
                yaPositif = True
            End If

            If CarteEnLignes(k).ValeurStatPositive = False Then
                yaNegatif = True
            End If

        Next

        If yaPositif = True And yaNegatif = False Then
            NegatifPositif = 1
        End If

        If yaPositif = False And yaNegatif = True Then
            NegatifPositif = 2
        End If

        If yaPositif = True And yaNegatif = True Then
            NegatifPositif = 3
        End If

        Return NegatifPositif

    End Function

#End Region

#Region "Carte des lignes colorées"

    Private Sub C16a_LignesColoreesLancer(TypeAffichage As String, kNiveau As Long)

        Dim ActionAbandonnee As Boolean

        ActionAbandonnee = False

        Fform1.GroupBox14.Text = RechercheResource("T0278")
        Fform1.Label6.Text = RechercheResource("T0279")
        Fform1.Label10.Text = RechercheResource("T0280")
        Fform1.Label12.Text = RechercheResource("T0281")

        Fform1.CheckBox21.Hide()
        Fform1.TextBox12.Hide()
        Fform1.Button43.Hide()
        Fform1.Panel46.Hide()
        Fform1.Label11.Hide()
        Fform1.Panel8.Hide()

        ' Level 2 keeps the user's choices, level 3 also skips calibration and classing, and any
        ' other level redefines the lines.
        Select Case kNiveau
            Case 2
                ' les sélections de l'utilisateur sont gardées en mémoire

            Case 3

            Case Else
                C15b_LignesDefinir(TypeAffichage)

        End Select

        If kNiveau <> 3 Then

            C15c_LignesCalibrer()

            Select Case TypeStat(NumVarSelectCouleur)

                Case "TypeRapport"
                    ' The arrays are sized 0..Nclas before discretisation fills them.
                    ReDim Effectifs(Nclas)
                    ReDim EffectifsHistogramme(Nclas)
                    ReDim Moyennes(Nclas)
                    ReDim EcartTypes(Nclas)
                    ReDim Minimas(Nclas)
                    ReDim Maximas(Nclas)
                    Discret_Initialiser(NumVarSelectCouleur, ActionAbandonnee)

                    ' When discretisation asks to stop, the mapping button state is restored and
                    ' nothing is drawn.
                    If ActionAbandonnee Then
                        ClicSurBoutonCarto()
                        Exit Sub
                    End If

                    DISCRETISATIONS.AffecterClasseLignesColorees_1()

                    C16b_LignesColoreesAffecterCouleursRapport()

                    If Fform1.GroupBox8.Visible = False And _
                        Fform1.GroupBox7.Visible = False Then
                        Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                        Fform1.GroupBox5.Show()
                    End If

                Case "TypeNominal"

                    Dim neffectifs As Integer

                    Tabulation(neffectifs)

                    ' tabulation
                    If neffectifs = 1 Then
                        Exit Sub
                    End If

                    C16b_LignesColoreesAffecterCouleursNominale()

                Case Else
            End Select

        End If


        If YaAffichageMultiple = True Then
            ' on doit faire une première passe pour compléter le tableau Carteenlignes avec de vraies valeurs discrétisées
            C15d_LignesTracer("MetaFile")
        End If

        ' on affecte valeurs définitives au tableau de lignes
        ' on trace la carte avec une épaisseur qui change à chaque appel de la function drawline
        C15d_LignesTracer(TypeAffichage)

        Select Case TypeStat(NumVarSelectCouleur)

            Case "TypeRapport"
                ' positionnement de la légende sous la légende par aplats
                Fform1.GroupBox14.Top = Fform1.GroupBox5.Bottom

            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom

            Case Else
        End Select

        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        Fform1.ToolStripMenuItem23.Enabled = False

        Fform1.Button1.Enabled = True

        Fform1.Panel10.Hide()
        Application.DoEvents()

    End Sub

    Sub C16b_LignesColoreesAffecterCouleursRapport()
        Dim b As Long
        Dim NomVar As String
        Dim PosPrefixe As Long
        Dim ClasseMilieu As Int32
        Dim NumCouleur As Integer
        Dim VariableACP As Boolean
        Dim i As Long

        ' lignes colorées
        ' choix gamme couleurs selon que la carte est par aplats, par symboles proportionnels ou autres
        ' premier choro sert à avoir n°couleur pour tracer classe 0
        Dim GammeRapport(0, 0) As Integer
        SelectionnerGammeCouleur(GammeRapport)

        ReDim PinceauxChoro(Nclas), PinceauxChoroPost(Nclas)

        ' première classe de valeurs
        PinceauxChoro(0) = New SolidBrush(Color.FromArgb(CByte(GammeRapport(0, 1)), CByte(GammeRapport(0, 2)), CByte(GammeRapport(0, 3))))
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        ' les autres classes de valeur
        NomVar = NomVarStatSansType(NumVarSelectCouleur)
        ' VariableACP is True only when a tag starts the name (InStr = 1). The first tag found
        ' anywhere stops the search, so a tag found later in the name gives False.
        PosPrefixe = InStr(1, NomVar, "CP1 [", CompareMethod.Binary)

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "CP2 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "CP3 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "CP4 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "FAC1 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "FAC2 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "FAC3 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 0 Then
            PosPrefixe = InStr(1, NomVar, "FAC4 [", CompareMethod.Binary)
        End If

        If PosPrefixe = 1 Then
            VariableACP = True
        Else
            VariableACP = False
        End If

        ' Middle class: Nclas 5 gives ClasseMilieu = 3, and Nclas 6 gives ClasseMilieu = 4.
        ClasseMilieu = (Nclas \ 2) + 1

        For b = 1 To Nclas

            ' NumCouleur is the GammeRapport row used for class b.
            CouleurChoroReperer(b, NumCouleur)

            ' ** renvoi n° couleur NumCouleur
            If b = ClasseMilieu And VariableACP = True And TypeDiscret = 3 Then
                PinceauxChoro(b) = New SolidBrush(Color.WhiteSmoke)

            Else
                PinceauxChoro(b) = New SolidBrush(Color.FromArgb(CByte(GammeRapport(NumCouleur, 1)), CByte(GammeRapport(NumCouleur, 2)), CByte(GammeRapport(NumCouleur, 3))))
            End If

            PinceauxChoroPost(b) = CouleurSurfacesGdiToAI(PinceauxChoro(b).Color)

        Next

        For i = 1 To UBound(CarteEnLignes)

            With CarteEnLignes(i)

                ' ClasseStatCouleur must lie in 0..Nclas. Class 0 uses row 0 of the palette.
                .CouleurLigne = PinceauxChoro(CarteEnLignes(i).ClasseStatCouleur).Color
                .CouleurLignePost = PinceauxChoroPost(CarteEnLignes(i).ClasseStatCouleur) ' color

            End With

        Next

    End Sub

    Public Sub C16b_LignesColoreesAffecterCouleursNominale()
        Dim a As Double
        Dim i2 As Long

        ' lignes colorées
        ReDim PinceauxChoro(138), PinceauxChoroPost(138)

        Dim ctrl As Object
        Dim ct As Object

        ct = Fform1.Panel1.Controls
        i2 = 0

        For Each ctrl In ct

            a += 1

            ' Only the 1st, 3rd, 5th… controls of Panel1 supply colours, and they fill slots 1, 2,
            ' 3… in that order.
            If (a / 2) = Int(a / 2) Then Continue For
            i2 += 1

            PinceauxChoro(i2) = New SolidBrush(ctrl.backcolor)
            PinceauxChoroPost(i2) = CouleurSurfacesGdiToAI(PinceauxChoro(i2).Color)

        Next

        ' cas nominal
        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        For i2 = 1 To UBound(CarteEnLignes)

            With CarteEnLignes(i2)

                .CouleurLigne = PinceauxChoro(CarteEnLignes(i2).ClasseStatCouleur).Color

                ' int
                .CouleurLignePost = PinceauxChoroPost(CarteEnLignes(i2).ClasseStatCouleur) ' color

                ' Any line in class 0 marks category 0 as used.
                If CarteEnLignes(i2).ClasseStatCouleur = 0 Then
                    EffectifModalite(0) = 1
                End If

            End With

        Next

    End Sub

#End Region

End Module
