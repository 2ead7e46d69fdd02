''' <summary>
''' Turns the selected statistical variable into map classes and builds the matching colour legend.
''' For categorical data, Tabulation and TabulationLiens collect the distinct text values and count
''' them. They lay out one label-and-button row per category in Panel1 with palette colours, and
''' Tabulation then tags each map item with its category rank; the buttons open the palette radio
''' buttons that ListerCouleursModalites puts in Panel2. For numeric data, Discret_Initialiser
''' copies and sorts the non-missing values and fills the shared bound array Born through the
''' equal-amplitude, quantile, standard-deviation or Jenks routine. It then lets BorneZeroArbitraire
''' pull a bound onto a user threshold, classifies each value with AffecterClasse_2 and gathers
''' per-class counts, means and deviations. AffecterClasse_1, AffecterClasseCerclesColores_1 and
''' AffecterClasseLignesColorees_1 tag map items from Born, so they depend on a bounds computation
''' having been run first.
''' </summary>
Module Discretisations

    Public Sub Tabulation(ByRef YaErreur As Integer)

        Dim Z As Long
        Dim ModaliteEnCoursString As String

        ' Coul keeps the colours of the previous legend by row, slots 1 to 138 matching the 138
        ' palette entries; slot 0 is unused and any slot not filled from the old legend stays
        ' Color.Empty.
        Dim Coul(138) As System.Drawing.Color
        Dim ExisteModalitesColorees As Boolean = False

        ' In exploration mode the two option panels stay hidden; CopierVariableModal applies the
        ' same rule again and then decides on Panel50 from the data itself.
        If YaExplo = True Then
            Fform1.Panel50.Hide()
            Fform1.Panel51.Hide()
        Else
            Fform1.Panel50.Show()
            Fform1.Panel51.Show()
        End If

        ' Before the old legend is destroyed, its colours are harvested so the user's choices
        ' survive a retabulation. Each legend row was added as a Label then a Button, so the 1st,
        ' 3rd, 5th... controls are the labels; the odd-count test keeps those and stores the
        ' colour of row k in Coul(k). Example: six controls fill Coul(1), Coul(2) and Coul(3) from
        ' controls 1, 3 and 5.
        If Fform1.Panel1.Controls.Count > 0 And YaExplo = False Then
            Dim collection2 As Object = Fform1.Panel1.Controls
            Dim kk As Double = 0
            Dim compteur As Long = 0
            For Each couleurs In collection2
                kk = kk + 1
                If kk / 2 <> Int(kk / 2) Then
                    compteur = compteur + 1
                    Coul(compteur) = couleurs.backcolor
                End If
            Next
            ExisteModalitesColorees = True
        End If

        ' Modalites, Effectifs and EffectifModalite are shared 1-based arrays, grown by one slot
        ' each time a new value is found; slot 0 stays unused here.
        nModalites = 0
        ReDim Modalites(0)
        ReDim EffectifModalite(0)
        ReDim Effectifs(0)

        Fform1.Panel1.Hide()
        Fform1.Panel2.Hide()

        ' ANCIEN MODE:

        Dim VecteurCopieModal(0) As String
        Dim VecteurCopiePoids(0) As Double
        ' Fills VecteurCopieModal(1..Z) with the non-missing values as text, already sorted
        ' numerically or as text, with the matching weights in VecteurCopiePoids and the row count
        ' in Z.
        CopierVariableModal(VecteurCopieModal, VecteurCopiePoids, Z)
        nModalites = 0

        Dim ModaliteEnCours As String
        Dim i, l As Long
        Dim CarSelect As String
        Dim K1 As Long

        ' Each value is searched linearly among the categories found so far; a match increments
        ' that category and jumps past the creation step, otherwise a new category is appended.
        ' Because the input is sorted, categories come out in that same order. Example: values B,
        ' A, B sorted to A, B, B give Modalites = A, B with counts 1 and 2.
        For i = 1 To Z
            '========================= CREATION DES MODALITES=====================

            ModaliteEnCours = VecteurCopieModal(i)
            For l = 1 To nModalites
                If Modalites(l) = ModaliteEnCours Then
                    ' With K1 at zero both counters grow by one per row; otherwise Effectifs still
                    ' counts rows while EffectifModalite adds the row's weight.
                    If K1 = 0 Then
                        Effectifs(l) = Effectifs(l) + 1
                        EffectifModalite(l) = EffectifModalite(l) + 1
                        GoTo ARET1
                    Else
                        Effectifs(l) = Effectifs(l) + 1
                        EffectifModalite(l) = EffectifModalite(l) + VecteurCopiePoids(i)
                        GoTo ARET1
                    End If
                End If
            Next l

            nModalites = nModalites + 1
            ReDim Preserve Modalites(nModalites)
            ReDim Preserve Effectifs(nModalites)
            ReDim Preserve EffectifModalite(nModalites)
            Modalites(nModalites) = ModaliteEnCours

            If K1 = 0 Then
                Effectifs(nModalites) = Effectifs(nModalites) + 1
                EffectifModalite(nModalites) = EffectifModalite(nModalites) + 1
            Else
                Effectifs(nModalites) = Effectifs(nModalites) + 1
                EffectifModalite(nModalites) = EffectifModalite(nModalites) + VecteurCopiePoids(i)
            End If
ARET1:
        Next

        ' The palette and Coul hold 138 colours, so more categories than that abort. YaErreur = 1
        ' tells the caller to stop, the variable selection is cleared, and the shared counts keep
        ' the values just computed.
        If nModalites > 138 Then
            Dim Message As String = ""
            Message = Message + RechercheResource("R416") + vbCrLf + " « " + Fform1.ListBox1.SelectedItem + " » " + RechercheResource("R321") + Str(nModalites) + " " + RechercheResource("R322") + vbCrLf + RechercheResource("R323") + vbCrLf + vbCrLf + RechercheResource("R324")
            MsgBox(Message, MsgBoxStyle.Exclamation)
            YaErreur = 1 'pour sortir en urgence avant le traitement
            Fform1.ListBox1.ClearSelected()
            Fform1.GroupBox9.Show()
            Exit Sub
        End If

        ' Disposing a control removes it from Panel1.Controls, so repeatedly disposing index 0
        ' empties the collection and the loop ends; the Clear that follows then finds nothing
        ' left.
        Do While Fform1.Panel1.Controls.Count > 0
            Fform1.Panel1.Controls(0).Dispose()
        Loop
        Fform1.Panel1.Controls.Clear()
        Dim Nouveau As Boolean

        ' The category checklist is filled only when it is empty, so check marks set during an
        ' earlier tabulation are kept; newly added entries start checked.
        If Fform1.CheckedListBox3.Items.Count > 0 Then
            Nouveau = False
        Else
            Nouveau = True
        End If

        For l = 1 To nModalites

            If Nouveau = True Then
                Fform1.CheckedListBox3.Items.Add(Modalites(l), True)
            End If

            ' Each row is a 195-pixel label with a 20-pixel button at x = 197, both 15 pixels high
            ' on a 16-pixel pitch, so row l sits at (l - 1) * 16. The label must be added before
            ' its button: the colour-picker handler and the next tabulation both rely on that
            ' pairing order.
            Dim Lab As New Label
            Fform1.Panel1.Controls.Add(Lab)
            Lab.Text = Modalites(l)
            Lab.Height = 15
            Lab.Width = 195
            Lab.Top = (l - 1) * 16

            ModaliteEnCoursString = Modalites(l)

            ' Text values 000 to 030 take palette entry Val(text) whatever their rank, so a
            ' category coded 007 keeps entry 7 even when lower codes are absent; every other value
            ' takes the entry of its rank l.
            Select Case ModaliteEnCoursString
                Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009", "010", "011", "012", "013", "014", "015", "016", "017", "018", "019", "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"
                    CarSelect = NomCouleurModalitesDansListe(Val(ModaliteEnCoursString)) ' les couleurs des 30 premieres modalites sont specifiées en dur (sinon pbme avec des prenoms comme Manon Loic)
                Case Else
                    CarSelect = NomCouleurModalitesDansListe(l)
            End Select

            Dim NomModaliteCouleur As String
            ' Palette entries are stored as colour name, underscore, display label; the part
            ' before the first underscore is the name given to Color.FromName, so every entry must
            ' contain an underscore.
            NomModaliteCouleur = Mid(CarSelect, 1, (InStr(1, CarSelect, "_", CompareMethod.Binary) - 1))
            Lab.BackColor = Color.FromName(NomModaliteCouleur)

            Dim BtnCoul As New Button
            Fform1.Panel1.Controls.Add(BtnCoul)
            BtnCoul.Height = 15
            BtnCoul.Width = 20
            BtnCoul.Left = 197
            BtnCoul.Top = (l - 1) * 16
            BtnCoul.BackColor = Color.FromName(NomModaliteCouleur)

            ' A colour kept from the previous legend overrides the palette default for the same
            ' row; rows beyond the old legend find Color.Empty and keep the default.
            If ExisteModalitesColorees = True AndAlso Not Coul(l).IsEmpty Then

                BtnCoul.BackColor = Coul(l)
                Lab.BackColor = Coul(l)
            End If

            Dim Present As Object = False
            ' With a custom discrete palette large enough for all categories, each label is
            ' matched by text against TabloCouleursDiscretes and takes that RGB colour, and its
            ' button is hidden since the colour is fixed. If any category has no match,
            ' RadioButton68 is clicked and the routine leaves at once, so the remaining rows and
            ' the class assignment below are skipped.
            If YaNouvelleGammeCouleursDiscretes = True Then
                If nModalites <= nbNouvellesCouleursDiscretes Then
                    For n = 1 To nbNouvellesCouleursDiscretes
                        If Lab.Text = TabloCouleursDiscretes(n).IdenCouleurDiscrete Then
                            BtnCoul.BackColor = TabloCouleursDiscretes(n).RGBCouleurDiscrete
                            BtnCoul.Hide()
                            Lab.BackColor = TabloCouleursDiscretes(n).RGBCouleurDiscrete
                            Present = True
                        End If
                    Next
                    If Present = False Then
                        Fform1.RadioButton68.PerformClick()
                        Exit Sub
                    End If
                End If
            End If

            BtnCoul.FlatStyle = FlatStyle.Flat
            BtnCoul.ForeColor = Color.Black
            BtnCoul.FlatStyle = FlatStyle.Flat

            ' When the selected field name contains the text of resource R406, the colour button
            ' and the option panels are hidden, the same as in exploration mode just below.
            Dim type As String
            type = Fform1.ListBox1.SelectedItem
            Dim champ As String
            champ = RechercheResource("R406")

            If InStr(1, type, champ) > 0 Then

                BtnCoul.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If

            If YaExplo Then
                BtnCoul.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If

            ' The click handler and RadioBoutonCouleur_CheckedChanged identify this button only by
            ' its TabIndex within Panel1.
            AddHandler BtnCoul.Click, AddressOf BoutonCouleurModalite_Click

        Next

        Fform1.Panel1.Show()
        ' The legend group box is moved to the top of GroupBox5 and the left of GroupBox4 before
        ' it is shown.
        Fform1.GroupBox1.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox1.Left = Fform1.GroupBox4.Left

        ' In exploration mode the category checklist is emptied, so the next tabulation refills it
        ' from scratch with every entry checked.
        If YaExplo Then
            Fform1.CheckedListBox3.Items.Clear()
            Fform1.GroupBox28.Hide()
        Else
            Fform1.GroupBox28.Show()
        End If
        Fform1.GroupBox1.Show()

        ' Each map item gets the rank of its value among Modalites as ClasseStatCouleur, matched
        ' by exact text; a value not found, such as the missing marker that was left out of the
        ' categories, gets class 0. Example: with Modalites A, B, C an item valued B gets class 2.
        ' Z and i are reused here as plain loop counters.
        Select Case TypeCarteEnCours '2
            Case "CerclesColores"
                Dim valeur As String
                For Z = 1 To UBound(CarteEnCercles) ' on tabule selon les valeurs TYPE et pas les valeurs CERCLES
                    Dim Coeff = CarteEnCercles(Z).ValeurStatCouleur
                    valeur = Coeff
                    For i = 1 To nModalites
                        If Modalites(i) = valeur Then
                            CarteEnCercles(Z).ClasseStatCouleur = i
                            GoTo ARETURN1
                        End If
                    Next
                    CarteEnCercles(Z).ClasseStatCouleur = 0 ' pas trouvée
ARETURN1:
                Next

            ' Same matching for line maps, on each line's ValeurStatCouleur.
            Case "LignesColorees"
                Dim valeur As String
                For Z = 1 To UBound(CarteEnLignes) ' on tabule selon les valeurs TYPE et pas les valeurs CERCLES
                    Dim Coeff = CarteEnLignes(Z).ValeurStatCouleur
                    valeur = Coeff
                    For i = 1 To nModalites
                        If Modalites(i) = valeur Then
                            CarteEnLignes(Z).ClasseStatCouleur = i
                            GoTo ARETURN2
                        End If
                    Next
                    CarteEnLignes(Z).ClasseStatCouleur = 0 ' pas trouvée
ARETURN2:
                Next

            ' Any other map type uses the choropleth array, matched on ValeurModalChoro.
            Case Else
                Dim valeur As String
                For Z = 1 To UBound(CarteChoro)
                    Dim Coeff = CarteChoro(Z)
                    valeur = Coeff.ValeurModalChoro
                    For i = 1 To nModalites
                        If Modalites(i) = valeur Then
                            CarteChoro(Z).ClasseStatCouleur = i
                            GoTo ARETURN
                        End If
                    Next
                    CarteChoro(Z).ClasseStatCouleur = 0 ' pas trouvée
ARETURN:
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Builds the colour picker: one radio button per palette entry, 22 pixels apart in Panel2,
    ''' each wired to the handler that recolours the legend row chosen earlier. Repeatedly disposing
    ''' index 0 removes the previous set first.
    ''' </summary>
    Public Sub ListerCouleursModalites()

        Dim compteur As Long
        Dim CarSelect As String
        Dim UneCouleur As String, RGBColor As String

        Fform1.Panel2.Hide()
        Do While Fform1.Panel2.Controls.Count > 0
            Fform1.Panel2.Controls(0).Dispose()
        Loop
        Fform1.Panel2.Controls.Clear()

        For compteur = 1 To 138
            Dim RadioBouton As New RadioButton
            Fform1.Panel2.Controls.Add(RadioBouton)
            AddHandler RadioBouton.Click, AddressOf RadioBoutonCouleur_CheckedChanged

            CarSelect = NomCouleurModalitesDansListe(compteur)
            UneCouleur = Mid(CarSelect, InStr(1, CarSelect, "_", CompareMethod.Binary) + 1)
            RGBColor = Mid(CarSelect, 1, (InStr(1, CarSelect, "_", CompareMethod.Binary) - 1))
            ' French users see the label part after the underscore; other languages see the colour
            ' name itself, which RadioBoutonCouleur_CheckedChanged depends on when it turns the
            ' caption back into a colour name.
            If Langue = "Français" Then
                RadioBouton.Text = UneCouleur
            Else
                RadioBouton.Text = RGBColor
            End If

            RadioBouton.BackColor = Color.FromName(RGBColor)
            RadioBouton.ForeColor = Color.Black
            RadioBouton.Top = (compteur - 1) * 22
            RadioBouton.Width = 150
            RadioBouton.Height = 22
            RadioBouton.FlatStyle = FlatStyle.Flat
        Next


    End Sub

    ''' <summary>
    ''' Remembers which legend button was clicked through its TabIndex, then swaps the legend panel
    ''' for the colour-picker panel.
    ''' </summary>
    Private Sub BoutonCouleurModalite_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        NumBoutonCouleurModalite = sender.tabindex
        Fform1.Panel1.Hide()
        Fform1.Panel2.Show()

    End Sub

    ''' <summary>
    ''' Turns the picked radio caption back into a colour name, paints the remembered legend button
    ''' and its label with it, then redraws the map.
    ''' </summary>
    Private Sub RadioBoutonCouleur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim CarSelect As String
        Dim UneCouleur As String
        Dim RGBColor As String = sender.text
        Dim compteur As Long

        ' A caption equal to an entry's display label is replaced by that entry's colour name; a
        ' caption matching no label is used unchanged, which covers the non-French display where
        ' the caption already is the name.
        For compteur = 1 To 138
            CarSelect = NomCouleurModalitesDansListe(compteur)
            UneCouleur = Mid(CarSelect, InStr(1, CarSelect, "_", CompareMethod.Binary) + 1)

            If UneCouleur = RGBColor Then
                RGBColor = Mid(CarSelect, 1, (InStr(1, CarSelect, "_", CompareMethod.Binary) - 1))
            End If

        Next

        ' compteur1 ends as the 1-based position of the matching button in Panel1.Controls.
        ' Because each label was added just before its button, position compteur1 - 1 is that
        ' row's label, which the second loop paints the same colour. Example: the button of row 3
        ' is control 6, so control 5, its label, is repainted too.
        Dim collection As Object = Fform1.Panel1.Controls
        Dim compteur1 As Long = 0
        For Each bouton In collection
            compteur1 = compteur1 + 1
            If bouton.tabindex = NumBoutonCouleurModalite Then
                bouton.backcolor = Color.FromName(RGBColor)
                bouton.forecolor = Color.Black
                Exit For
            End If
        Next

        Dim compteur2 As Long = 0
        For Each bouton In collection
            compteur2 = compteur2 + 1
            If compteur2 = compteur1 - 1 Then
                bouton.backcolor = Color.FromName(RGBColor)
                bouton.forecolor = Color.Black
                Exit For
            End If
        Next

        Fform1.Panel2.Hide()
        Fform1.Panel1.Show()

        ' The chosen colour is held only by the legend controls; Tabulation reads it back from
        ' Panel1 when it rebuilds the legend.
        DistribuerCartes("Ecran", 2)

    End Sub

    ''' <summary>
    ''' Numeric classification: copy and sort the selected variable, choose bounds with the method
    ''' in TypeDiscret, adjust them to the user threshold, then assign every value to a class and
    ''' compute per-class count, mean and standard deviation. ErreurCopie is set only when the
    ''' variable has no usable value.
    ''' </summary>
    Public Sub Discret_Initialiser(ByRef NumVarSelect As Integer, ByRef ErreurCopie As Boolean)

        Dim nbEnregistrementsCopieVariable As Long
        Dim VecteurCopie(0) As Double

        ' Both copy routines return the non-missing values sorted ascending in VecteurCopie(1..n),
        ' with n in nbEnregistrementsCopieVariable and the number of dropped values in
        ' nManquantesDansCopieVariable.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                CopierVariableCerclesColores(NumVarSelect, VecteurCopie, nbEnregistrementsCopieVariable)
            Case Else
                CopierVariable(NumVarSelect, VecteurCopie, nbEnregistrementsCopieVariable)
        End Select

        '========================= ERREUR TABLEAU VIDE ====================
        If nbEnregistrementsCopieVariable <= 0 Then
            ' With no usable value at all, the routine reports and returns before any bound is
            ' computed, leaving Born untouched.
            Dim msg As String
            msg = RechercheResource("R915") + vbCrLf + vbCrLf + RechercheResource("R443")
            MsgBox(msg, MsgBoxStyle.Critical)
            ErreurCopie = True : Exit Sub
        End If

        ' Quantiles need more than five values and Jenks more than one. Otherwise the method is
        ' switched to equal amplitude (5), and its name and highlighted button are updated, so
        ' later calls keep that choice. The singular message (R914) is used for a single value,
        ' the plural one (R912) otherwise.
        If (nbEnregistrementsCopieVariable <= 5 And TypeDiscret = 1) Or (nbEnregistrementsCopieVariable = 1 And TypeDiscret = 4) Then
            Dim msg As String
            If nbEnregistrementsCopieVariable = 1 Then
                msg = RechercheResource("R911") + nbEnregistrementsCopieVariable.ToString() + RechercheResource("R914") + vbCrLf & vbCrLf + RechercheResource("R916") + vbCrLf + vbCrLf + RechercheResource("R913")
            Else
                msg = RechercheResource("R911") + nbEnregistrementsCopieVariable.ToString() + RechercheResource("R912") + vbCrLf + vbCrLf + RechercheResource("R916") + vbCrLf + vbCrLf + RechercheResource("R913")
            End If
            NomDiscret = "[=AM]"
            MsgBox(msg, MsgBoxStyle.Exclamation)
            TypeDiscret = 5
            GererFondBoutonDiscret(TypeDiscret)
        End If

        '========================= APPEL SUBROUTINE DU TYPE DE DISCRETISATION ====================

        Select Case TypeDiscret

            ' Born is reset to eleven zero bounds before each computed method; the manual and file
            ' methods keep their existing bounds through Preserve, resized to eleven.
            Case 1 ' quantile
                ReDim Born(10)
                DiscretQuantiles(VecteurCopie, nbEnregistrementsCopieVariable, 1)

            Case 2 ' anciens quartiles
                ReDim Born(10)
                DiscretQuantiles(VecteurCopie, nbEnregistrementsCopieVariable, 2)

            Case 3 ' Standardisée
                ReDim Born(10)
                DiscretStandard(VecteurCopie, nbEnregistrementsCopieVariable)

            Case 4 ' Jenks
                ReDim Born(10)
                DiscretJenks(VecteurCopie, nbEnregistrementsCopieVariable)

            Case 5 ' Egale amplitude
                ReDim Born(10)
                DiscretEgaleAmplitude(VecteurCopie, nbEnregistrementsCopieVariable)

            Case 6 ' Manuelle
                ReDim Preserve Born(10)

            Case 7 ' fichier
                ReDim Preserve Born(10)

        End Select

        ' Runs after the bounds exist and before any value is assigned, since it may move one of
        ' them onto the user threshold.
        BorneZeroArbitraire()

        ' The quantile and Jenks routines reverse the array they receive; an array passed ByVal
        ' still shares its contents, so the data is copied afresh before classification.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                CopierVariableCerclesColores(NumVarSelect, VecteurCopie, nbEnregistrementsCopieVariable)
            Case Else
                CopierVariable(NumVarSelect, VecteurCopie, nbEnregistrementsCopieVariable)
        End Select

        '=====================STATISTIQUES PAR CLASSE=====================
        StatistiquesParClasseInitialiser()

        ' StatistiquesParClasses adds count, sum and sum of squares into classes 1..Nclas and
        ' counts class-0 values, those outside the bounds, into Effectifs(0).
        Dim i As Long
        Dim ClasseEnCours As Integer
        Dim ValeurEnCours As Double

        For i = 1 To nbEnregistrementsCopieVariable
            ValeurEnCours = VecteurCopie(i)
            '===================AFFECTATION DES CLASSES ==============
            AffecterClasse_2(ClasseEnCours, ValeurEnCours)
            '===================CALCUL STATISTIQUES PAR CLASSE========
            StatistiquesParClasses(ClasseEnCours, ValeurEnCours)

        Next

        'affectation des manquantes
        Effectifs(0) = Effectifs(0) + FondAI(CalqueCarteSurface).NumManquantes + nManquantesDansCopieVariable 'rajouter 04/02/06

        'calcul moyenne et ecart type par classe

        For i = Nclas To 1 Step -1
            ' At this point Moyennes and EcartTypes hold sums and sums of squares; they become the
            ' mean and the population standard deviation sqrt(E[x²] - mean²). Example: values 2
            ' and 4 give sums 6 and 20, mean 3, variance 10 - 9 = 1, deviation 1. Empty classes
            ' keep zeros, and a slightly negative variance from rounding is left as it is.
            Dim effmoy As Long = Effectifs(i)
            Dim moy, var As Double
            If effmoy > 0 Then
                Moyennes(i) = Moyennes(i) / Effectifs(i)
                moy = Moyennes(i)
                EcartTypes(i) = EcartTypes(i) / effmoy - moy * moy
                var = EcartTypes(i)
                If var >= 0 Then
                    var = System.Math.Sqrt(var)
                    EcartTypes(i) = var
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Splits [min, max] into Nclas intervals of equal width from the ascending copy. Example: min
    ''' 10, max 50, Nclas 4 gives step 10 and bounds 10, 20, 30, 40, 50. The last bound is set to
    ''' the maximum directly so rounding in the repeated additions cannot leave it short. With an
    ''' empty copy (upper bound 0), element 0 serves as the minimum.
    ''' </summary>
    Public Sub DiscretEgaleAmplitude(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)

        Dim Pas As Double
        If UBound(VecteurCopie) > 0 Then
            Pas = (VecteurCopie(NlignesStat) - VecteurCopie(1)) / Nclas
            Born(0) = VecteurCopie(1)
        Else
            Pas = (VecteurCopie(NlignesStat) - VecteurCopie(0)) / Nclas
            Born(0) = VecteurCopie(0)
        End If

        Dim i As Integer

        For i = 1 To Nclas - 1
            Born(i) = Born(i - 1) + Pas
        Next
        Born(Nclas) = VecteurCopie(NlignesStat)

    End Sub

    ''' <summary>
    ''' Categorical counterpart of CopierVariable. It gathers the selected variable as text,
    ''' skipping the missing marker StringManquant, decides whether the values can be sorted as
    ''' numbers, and returns them sorted in VecteurCopieModal(1..NlignesStat). Circle maps read
    ''' CarteEnCercles; every other map type reads column NumVarSelectCouleur of TabloStat.
    ''' </summary>
    Public Sub CopierVariableModal(ByRef VecteurCopieModal() As String, ByRef VecteurCopiePoids() As Double, ByRef NlignesStat As Long)

        nManquantesDansCopieVariable = 0
        Dim poids As Double
        Dim chaine As String
        Dim compteur, long1 As Long
        Dim i As Long
        NlignesStat = 0

        Select Case TypeCarteEnCours ' 1
            Case "CerclesColores"
                compteur = UBound(CarteEnCercles)
                ReDim Preserve VecteurCopieModal(compteur)
                ReDim Preserve VecteurCopiePoids(compteur)
                For i = 1 To compteur
                    chaine = CarteEnCercles(i).ValeurStatCouleur
                    If chaine = StringManquant Then
                        nManquantesDansCopieVariable = nManquantesDansCopieVariable + 1
                    Else
                        NlignesStat = NlignesStat + 1
                        VecteurCopieModal(NlignesStat) = chaine
                    End If
                Next
            Case Else
                nPolygones = UBound(TabloStat)
                ReDim Preserve VecteurCopieModal(nPolygones)
                ReDim Preserve VecteurCopiePoids(nPolygones)
                For i = 1 To nPolygones
                    With TabloStat(i)
                        chaine = .ValeurStat(NumVarSelectCouleur)
                        If chaine = StringManquant Then
                            nManquantesDansCopieVariable = nManquantesDansCopieVariable + 1
                        Else
                            NlignesStat = NlignesStat + 1
                            VecteurCopieModal(NlignesStat) = chaine
                            ' Weights are read only when long1 is positive; negative weights and
                            ' text that Val cannot read (giving 0) both end as weight 0.
                            If long1 > 0 Then 'proportionnel
                                poids = Val(.ValeurStat(long1))
                                If poids <= 0 Then poids = 0
                                VecteurCopiePoids(NlignesStat) = poids
                            End If
                        End If
                    End With
                Next
        End Select

        ' The arrays are trimmed to the non-missing count so the sorts and loops below see no
        ' empty tail.
        ReDim Preserve VecteurCopieModal(NlignesStat)
        ReDim Preserve VecteurCopiePoids(NlignesStat)

        Dim car1 As String
        Dim m As Long
        Dim Z As Integer = 0
        ' Z counts characters that cannot belong to a number; the Continue For inside the Select
        ' moves on to the next character, so only other characters reach the increment. Z = 0
        ' means every value is made of digits, E, signs, points or commas. Example: 12, -3.5, 1E4
        ' give 0; 12, 3a give 1.
        For i = 1 To NlignesStat
            chaine = VecteurCopieModal(i)
            For m = 1 To Len(chaine)
                car1 = Mid(chaine, m, 1)
                Select Case car1
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                        Continue For
                    Case Else

                End Select
                Z = Z + 1 'compteur
            Next m
        Next i

        ' Panel50 is shown only for all-numeric data; there, a checked RadioButton66 forces Z to 1
        ' so numeric-looking values are sorted as text.
        If YaExplo = True Then
            Fform1.Panel50.Hide()
            Fform1.Panel51.Hide()
        Else
            Fform1.Panel50.Show()
            Fform1.Panel51.Show()
            If Z = 0 Then 'pas de vecteur entierement numerique
                Fform1.Panel50.Show()
                If Fform1.RadioButton66.Checked = True Then Z = 1
            Else
                Fform1.Panel50.Hide()
            End If
        End If

        '----------------------------------tri vecteur----------------------------
        Application.DoEvents()
        ' The sort keys are the Val numbers when Z = 0 and the text itself otherwise. Each target
        ' array gets its own copy of the keys because Array.Sort reorders the key array along with
        ' the items, so a second sort reusing the keys would find them already ordered. Example:
        ' 10, 9, 100 sort as 9, 10, 100 numerically but as 10, 100, 9 as text.
        Dim VecteurModal(NlignesStat) As Double
        Dim VecteurTempo(NlignesStat) As String
        Dim VecteurPoids(NlignesStat) As Double
        Dim VecteurTempoPoids(NlignesStat) As String

        For i = 1 To NlignesStat
            chaine = VecteurCopieModal(i)
            Select Case Z
                Case 0 ' entierement numerique
                    VecteurModal(i) = Val(chaine)
                    VecteurPoids(i) = Val(chaine)
                Case Is > 0
                    VecteurTempo(i) = chaine
                    VecteurTempoPoids(i) = chaine
            End Select
        Next i

        ' Only indexes 1..NlignesStat are sorted; index 0 stays in place.
        Select Case Z
            Case 0
                Array.Sort(VecteurModal, VecteurCopieModal, 1, CInt(NlignesStat))
                Array.Sort(VecteurPoids, VecteurCopiePoids, 1, CInt(NlignesStat))
            Case Is > 0
                Array.Sort(VecteurTempo, VecteurCopieModal, 1, CInt(NlignesStat))
                Array.Sort(VecteurTempoPoids, VecteurCopiePoids, 1, CInt(NlignesStat))
        End Select

    End Sub

    ''' <summary>
    ''' Expects the ascending copy and reverses it in place, so VecteurCopie(1) is the largest
    ''' value. Borne(k) then holds how many values fall in class k counted from the top, and the
    ''' bounds are read at the cumulative counts. Option 1 yields six class counts; option 2 gives
    ''' each outer class N / Nclas values, splits the rest symmetrically inward and lets the middle
    ''' class take the remainder.
    ''' </summary>
    Public Sub DiscretQuantiles(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByVal optDiscretisation As Integer)

        ReDim Preserve Born(11)

        Dim i As Long
        Dim borneinf, Intermed, Borne(11), somcum(11) As Long

        Array.Reverse(VecteurCopie, 1, NlignesStat)

        For i = 0 To 10
            Borne(i) = 0
            somcum(11) = 0
        Next i

        Dim num As Double = NlignesStat
        Dim den As Double = Nclas
        Select Case optDiscretisation
            Case 1
                Dim minimac As Long

                ' Option 1 first splits into quarters, then carves a 5% tail (at least one value)
                ' from each outer quarter and shifts the counts up one slot. The six counts then
                ' read tail, quarter minus tail, middle, middle, quarter minus tail, tail.
                ' Example: N = 100 gives 5, 20, 25, 25, 20, 5. Intermed is stored in a Long, so
                ' the halving here rounds rather than truncates.
                Borne(1) = Int(num / 4)
                Borne(4) = Int(num / 4)
                Intermed = (Nlignesstat - (Borne(4) + Borne(1))) / 2
                Borne(2) = Intermed
                Borne(3) = Nlignesstat - (Borne(1) + Borne(2) + Borne(4))

                minimac = Int(num / 100 * 5)
                If minimac < 1 Then
                    minimac = 1
                End If

                Borne(0) = minimac
                Borne(1) = Borne(1) - Borne(0)

                Borne(5) = minimac
                Borne(4) = Borne(4) - Borne(5)
                Borne(6) = Borne(5)
                Borne(5) = Borne(4)
                Borne(4) = Borne(3)
                Borne(3) = Borne(2)
                Borne(2) = Borne(1)
                Borne(1) = Borne(0)


            Case 2
                Dim minimac, reste As Long
                'traitement de l'effectif

                minimac = Int(num / den)

                ' Option 2 example: N = 10, Nclas = 4 gives outer classes of Int(10/4) = 2 and
                ' inner ones of Int(6/2) = 3 and 10 - 7 = 3. Each inner pair is an even share of
                ' what the outer classes leave, and the central class absorbs the rounding so the
                ' counts add up to N. Nclas outside 2..10 leaves every count at zero.
                Select Case Nclas
                    Case 2
                        Borne(1) = minimac
                        Borne(2) = Nlignesstat - minimac
                    Case 3
                        Borne(1) = minimac
                        Borne(3) = minimac
                        Borne(2) = Nlignesstat - (Borne(1) + Borne(3))
                    Case 4
                        Borne(1) = minimac
                        Borne(4) = minimac

                        Intermed = Int((Nlignesstat - (Borne(4) + Borne(1))) / 2)
                        Borne(2) = Intermed
                        Borne(3) = Nlignesstat - (Borne(1) + Borne(2) + Borne(4))
                    Case 5
                        Borne(1) = minimac
                        Borne(5) = minimac
                        Intermed = Int((Nlignesstat - (Borne(5) + Borne(1))) / 3)

                        Borne(2) = Intermed
                        Borne(4) = Intermed

                        Reste = Nlignesstat - (Borne(1) + Borne(2) + Borne(4) + Borne(5))
                        Borne(3) = Reste

                    Case 6
                        Borne(1) = minimac
                        Borne(6) = minimac

                        Intermed = Int((Nlignesstat - (Borne(6) + Borne(1))) / 4)
                        Borne(2) = Intermed
                        Borne(5) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(2) + Borne(5) + Borne(6) + Borne(1))) / 2)
                        Borne(3) = Intermed
                        Reste = Nlignesstat - (Borne(1) + Borne(2) + Borne(3) + Borne(5) + Borne(6))
                        Borne(4) = Reste

                    Case 7
                        Borne(1) = minimac
                        Borne(7) = minimac

                        Intermed = Int((Nlignesstat - (Borne(7) + Borne(1))) / 5)
                        Borne(2) = Intermed
                        Borne(6) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(6) + Borne(2) + Borne(1) + Borne(7))) / 3)
                        Borne(3) = Intermed
                        Borne(5) = Intermed
                        Reste = Nlignesstat - (Borne(7) + Borne(6) + Borne(1) + Borne(3) + Borne(5) + Borne(2))
                        Borne(4) = Reste

                    Case 8
                        Borne(1) = minimac
                        Borne(8) = minimac

                        Intermed = Int((Nlignesstat - (Borne(8) + Borne(1))) / 6)
                        Borne(2) = Intermed
                        Borne(7) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(7) + Borne(8) + Borne(1) + Borne(2))) / 4)
                        Borne(3) = Intermed
                        Borne(6) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(3) + Borne(6) + Borne(2) + Borne(1) + Borne(7) + Borne(8))) / 2)
                        Borne(4) = Intermed
                        Reste = Nlignesstat - (Borne(1) + Borne(4) + Borne(2) + Borne(3) + Borne(7) + Borne(6) + Borne(8))
                        Borne(5) = Reste

                    Case 9
                        Borne(1) = minimac
                        Borne(9) = minimac

                        Intermed = Int((Nlignesstat - (Borne(1) + Borne(9))) / 7)
                        Borne(2) = Intermed
                        Borne(8) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(8) + Borne(2) + Borne(1) + Borne(9))) / 5)
                        Borne(3) = Intermed
                        Borne(7) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(3) + Borne(7) + Borne(2) + Borne(1) + Borne(8) + Borne(9))) / 3)
                        Borne(4) = Intermed
                        Borne(6) = Intermed

                        Reste = Nlignesstat - (Borne(4) + Borne(2) + Borne(1) + Borne(3) + Borne(6) + Borne(7) + Borne(9) + Borne(8))
                        Borne(5) = Reste

                    Case 10
                        Borne(1) = minimac
                        Borne(10) = minimac

                        Intermed = Int((Nlignesstat - (Borne(1) + Borne(10))) / 8)
                        Borne(2) = Intermed
                        Borne(9) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(1) + Borne(2) + Borne(9) + Borne(10))) / 6)
                        Borne(3) = Intermed
                        Borne(8) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(2) + Borne(1) + Borne(8) + Borne(9) + Borne(10) + Borne(3))) / 4)
                        Borne(4) = Intermed
                        Borne(7) = Intermed

                        Intermed = Int((Nlignesstat - (Borne(7) + Borne(8) + Borne(9) + Borne(10) + Borne(2) + Borne(1) + Borne(3) + Borne(4))) / 2)
                        Borne(5) = Intermed
                        Reste = Nlignesstat - (Borne(1) + Borne(2) + Borne(3) + Borne(4) + Borne(5) + Borne(7) + Borne(8) + Borne(9) + Borne(10))
                        Borne(6) = Reste

                End Select


        End Select

        ' Small samples can make a count negative, for instance N = 3 in option 1 gives a quarter
        ' of 0 and a tail of 1; negatives are clamped to zero.
        For i = 1 To Nclas
            If Borne(i) < 0 Then Borne(i) = 0
        Next i

        'calcul des effectifs cumules
        somcum(1) = Borne(1)
        ' somcum(i) is the position, in the descending array, of the last value of class i counted
        ' from the top. With N = 100 and the option-1 counts the positions are 5, 25, 50, 75, 95,
        ' 100.
        For i = 2 To Nclas
            somcum(i) = somcum(i - 1) + Borne(i)
        Next

        ' Top class i maps to bound Nclas - i, so reading the descending array at somcum(i) yields
        ' ascending bounds. Continuing the example with Nclas = 6: Born(5) is the 5th largest
        ' value and Born(4) the 25th, down to Born(1), the 95th. Born(0) then takes the minimum
        ' and Born(6) the maximum. The cases cover i up to 9, enough for ten classes.
        For i = 1 To Nclas - 1
            borneinf = somcum(i)
            Select Case i - 1
                Case 0
                    Born(Nclas - 1) = VecteurCopie(borneinf)
                Case 1
                    Born(Nclas - 2) = VecteurCopie(borneinf)
                Case 2
                    Born(Nclas - 3) = VecteurCopie(borneinf)
                Case 3
                    Born(Nclas - 4) = VecteurCopie(borneinf)
                Case 4
                    Born(Nclas - 5) = VecteurCopie(borneinf)
                Case 5
                    Born(Nclas - 6) = VecteurCopie(borneinf)
                Case 6
                    Born(Nclas - 7) = VecteurCopie(borneinf)
                Case 7
                    Born(Nclas - 8) = VecteurCopie(borneinf)
                Case 8
                    Born(Nclas - 9) = VecteurCopie(borneinf)
            End Select
        Next
        Born(0) = VecteurCopie(NlignesStat)
        If UBound(VecteurCopie) > 0 Then
            Born(Nclas) = VecteurCopie(1)
        Else
            Born(Nclas) = VecteurCopie(0)
        End If

        'traitement des classes vides---------------------------------------
        For i = 1 To Nclas - 1
            ' A class counted as holding a single value gets a zero-width range: bound i is set
            ' equal to bound i - 1.
            If Borne(i) = 1 Then
                Born(i) = Born(i - 1)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Places bounds at fixed multiples of the standard deviation around the mean for 3, 5, 7 or 9
    ''' classes, with the minimum and maximum as outer bounds. Mean and population deviation come
    ''' from one pass of sums. Example: mean 50, deviation 10 and three classes give min, 43.5,
    ''' 56.5, max.
    ''' </summary>
    Public Sub DiscretStandard(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)

        Dim i As Long, Xn As Double, Xn2 As Double, Xi As Double
        Dim m1 As String, k1 As Long, k2 As Long

        Xn = 0 : Xn2 = 0
        For i = 1 To NlignesStat
            Xi = VecteurCopie(i)
            Xn = Xn + Xi
            Xn2 = Xn2 + Xi * Xi
        Next

        ' Division by NlignesStat assumes at least one value, which Discret_Initialiser checks
        ' before calling.
        Xn = Xn / NlignesStat
        Xn2 = Xn2 / NlignesStat - Xn * Xn

        ' A non-positive variance, from constant data or rounding, gives deviation 0, so all inner
        ' bounds collapse onto the centre.
        If Xn2 > 0 Then
            Xn2 = System.Math.Sqrt(Xn2)
        Else
            Xn2 = 0
        End If

        If UBound(VecteurCopie) > 0 Then
            Born(0) = VecteurCopie(1)
        Else
            Born(0) = VecteurCopie(0)
        End If
        ' A field whose name contains both FAC and Coordonnées is centred on 0 instead of its
        ' mean; the deviation still comes from the data.
        m1 = CType(Fform1.ListBox1.SelectedItem(), String) 'nom du champ
        k1 = InStr(1, m1, "FAC")
        k2 = InStr(1, m1, "Coordonnées")
        ' Any other class count sets no bound here, leaving Born(1..Nclas) as the caller left them
        ' apart from the ordering pass below.
        Select Case Nclas
            Case 3
                If k1 <> 0 And k2 <> 0 Then
                    Born(1) = 0 - (Xn2 * 0.65)
                    Born(2) = 0 + (Xn2 * 0.65)
                    Born(3) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = Xn - (Xn2 * 0.65)
                    Born(2) = Xn + (Xn2 * 0.65)
                    Born(3) = VecteurCopie(NlignesStat)
                End If
            Case 5
                If k1 <> 0 And k2 <> 0 Then
                    Born(1) = 0 - (Xn2 * 1.5)
                    Born(2) = 0 - (Xn2 * 0.5)
                    Born(3) = 0 + (Xn2 * 0.5)
                    Born(4) = 0 + (Xn2 * 1.5)
                    Born(5) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = Xn - (Xn2 * 1.5)
                    Born(2) = Xn - (Xn2 * 0.5)
                    Born(3) = Xn + (Xn2 * 0.5)
                    Born(4) = Xn + (Xn2 * 1.5)
                    Born(5) = VecteurCopie(NlignesStat)
                End If
            Case 7
                If k1 <> 0 And k2 <> 0 Then
                    Born(1) = 0 - (Xn2 * 1.75)
                    Born(2) = 0 - (Xn2 * 1.1)
                    Born(3) = 0 - (Xn2 * 0.35)
                    Born(4) = 0 + (Xn2 * 0.35)
                    Born(5) = 0 + (Xn2 * 1.1)
                    Born(6) = 0 + (Xn2 * 1.75)
                    Born(7) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = Xn - (Xn2 * 1.75)
                    Born(2) = Xn - (Xn2 * 1.1)
                    Born(3) = Xn - (Xn2 * 0.35)
                    Born(4) = Xn + (Xn2 * 0.35)
                    Born(5) = Xn + (Xn2 * 1.1)
                    Born(6) = Xn + (Xn2 * 1.75)
                    Born(7) = VecteurCopie(NlignesStat)
                End If
            Case 9
                If k1 <> 0 And k2 <> 0 Then
                    Born(1) = 0 - (Xn2 * 1.95)
                    Born(2) = 0 - (Xn2 * 1.5)
                    Born(3) = 0 - (Xn2 * 0.7)
                    Born(4) = 0 - (Xn2 * 0.25)
                    Born(5) = 0 + (Xn2 * 0.25)
                    Born(6) = 0 + (Xn2 * 0.7)
                    Born(7) = 0 + (Xn2 * 1.5)
                    Born(8) = 0 + (Xn2 * 1.95)
                    Born(9) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = Xn - (Xn2 * 1.95)
                    Born(2) = Xn - (Xn2 * 1.5)
                    Born(3) = Xn - (Xn2 * 0.7)
                    Born(4) = Xn - (Xn2 * 0.25)
                    Born(5) = Xn + (Xn2 * 0.25)
                    Born(6) = Xn + (Xn2 * 0.7)
                    Born(7) = Xn + (Xn2 * 1.5)
                    Born(8) = Xn + (Xn2 * 1.95)
                    Born(9) = VecteurCopie(NlignesStat)
                End If
        End Select

        ' Bounds are forced non-decreasing: a bound below the previous one is raised to it, giving
        ' an empty class rather than a reversed one. Example: with a minimum of 45 and Born(1) at
        ' 43.5, Born(1) becomes 45.
        For i = 1 To Nclas
            If Born(i) < Born(i - 1) Then Born(i) = Born(i - 1)
        Next i

    End Sub

    ''' <summary>
    ''' Jenks natural breaks by dynamic programming. t(s, p) is the least total within-class squared
    ''' deviation for splitting the first s values, in descending order, into p classes, and m(s, p)
    ''' is the start of the last class in that best split. t and m have columns only up to 10, so
    ''' Nclas must not exceed 10.
    ''' </summary>
    Public Sub DiscretJenks(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)
        ' More classes than N - 1 are refused: the user is told, and both the spinner and Nclas
        ' drop to N - 1.
        If Fform1.NumericUpDown1.Value > NlignesStat - 1 Then
            Dim mesg As String
            mesg = RechercheResource("R885") + vbCrLf
            mesg = mesg + RechercheResource("R886") + vbCrLf + vbCrLf
            mesg = mesg + RechercheResource("R887") + NlignesStat.ToString() + RechercheResource("R888") + Str(NlignesStat - 1) + "."
            MsgBox(mesg, MsgBoxStyle.Information)
            Fform1.NumericUpDown1.Value = NlignesStat - 1
            Nclas = NlignesStat - 1
        End If

        Dim i As Long, j As Long, SommeX As Double, SommeXSquare As Double ' sum of values, sum of squared values
        Dim w As Double, Variance As Double ' w = # of items in current class
        Dim s1, s2, p, n As Long 'premier et second element, indice de la valeur courante
        Dim valeurmax As Double
        ' With no value at all, every bound is zero and nothing else is computed.
        If NlignesStat <= 0 Then

            For i = 0 To Nclas
                Born(i) = 0
            Next
            Exit Sub

        End If

        Dim t(NlignesStat, 10) As Double
        Dim m(NlignesStat, 10) As Double
        Dim VecteurPoids(NlignesStat) As Double

        ' Works on the values in descending order; the caller's array is reversed too, since the
        ' contents are shared.
        Array.Reverse(VecteurCopie, 1, NlignesStat)

        ' All weights are 1, so w is a plain count and the objective is the ordinary sum of
        ' squared deviations.
        For n = 1 To NlignesStat
            VecteurPoids(n) = 1
        Next

        ' Initialisation des valeurs
        For p = 1 To Nclas
            ' A single value costs 0 for any class count; every longer prefix starts at 1e99, so
            ' the first real candidate always replaces it.
            m(1, p) = 1 : t(1, p) = 0
            For n = 2 To NlignesStat : t(n, p) = 1.0E+99 : Next

        Next

        ' For each prefix end s1, the inner loop grows the last class backwards from j = s1
        ' towards 1, keeping running sums so that Variance is its sum of squared deviations,
        ' sum(x²) - sum(x)²/w. Each start j is tried for every class count p ≥ 2 at cost Variance
        ' + t(j - 1, p - 1). The Not < test also accepts ties, so the smallest j wins among equal
        ' costs.
        For s1 = 2 To NlignesStat
            SommeX = 0 : SommeXSquare = 0 : w = 0
            For s2 = 1 To s1
                j = s1 - s2 + 1
                valeurmax = VecteurCopie(j)
                SommeXSquare = SommeXSquare + valeurmax * valeurmax * VecteurPoids(j)
                SommeX = SommeX + valeurmax * VecteurPoids(j)
                w = w + VecteurPoids(j)
                Variance = SommeXSquare - SommeX * SommeX / w
                i = j - 1
                If i <> 0 Then
                    For p = 1 To Nclas
                        If p <> 1 Then
                            If Not t(s1, p) < (Variance + t(i, p - 1)) Then
                                m(s1, p) = j
                                t(s1, p) = Variance + t(i, p - 1)
                            End If
                        End If
                        If p - 1 = 0 Then t(i, p - 1) = 0
                    Next
                End If

            Next
            ' After the inner loop, Variance covers values 1..s1, which is the cost of a single
            ' class.
            m(s1, 1) = 1 : t(s1, 1) = Variance
        Next

        'Et on prépare les bornes
        s2 = NlignesStat + 1
        ' Backtracking from the last value: for class p, i is its last index and m(i, p) its
        ' first, so Born(p - 1) takes the value just before that start, the smallest value of the
        ' class above. If a path runs out (i ≤ 0), the routine leaves with Born partly filled and
        ' not reversed. The final reversal puts the bounds in ascending order. Example: 9, 8, 2, 1
        ' in two classes splits into {9, 8} and {2, 1} and ends with bounds 1, 8, 9.
        For p = Nclas To 1 Step -1
            n = p
            i = s2 - 1
            If i <= 0 Then
                Exit Sub
            Else
                s2 = m(i, n)
                Born(n - 1) = VecteurCopie(s2 - 1)
            End If
        Next

        Born(Nclas) = VecteurCopie(NlignesStat)
        Born(0) = VecteurCopie(1)
        Array.Reverse(Born, 0, Nclas + 1)

    End Sub

    ''' <summary>
    ''' Returns the number, 1 to 20, of the checked palette radio button, or 0 when none is checked.
    ''' GammeCouleurNumeroBtn holds the inverse mapping, so the two must change together.
    ''' </summary>
    Private Function NumeroBtnGammeCouleur() As Integer
        Dim TypeGamme As Integer

        If Fform1.RadioButton35.Checked = True Then TypeGamme = 1

        If Fform1.RadioButton59.Checked = True Then TypeGamme = 2
        If Fform1.RadioButton56.Checked = True Then TypeGamme = 3
        If Fform1.RadioButton55.Checked = True Then TypeGamme = 4
        If Fform1.RadioButton60.Checked = True Then TypeGamme = 5
        If Fform1.RadioButton29.Checked = True Then TypeGamme = 6
        If Fform1.RadioButton36.Checked = True Then TypeGamme = 7
        If Fform1.RadioButton31.Checked = True Then TypeGamme = 8
        If Fform1.RadioButton33.Checked = True Then TypeGamme = 9
        If Fform1.RadioButton34.Checked = True Then TypeGamme = 10
        If Fform1.RadioButton58.Checked = True Then TypeGamme = 11
        If Fform1.RadioButton62.Checked = True Then TypeGamme = 12
        If Fform1.RadioButton61.Checked = True Then TypeGamme = 13
        If Fform1.RadioButton63.Checked = True Then TypeGamme = 14
        If Fform1.RadioButton57.Checked = True Then TypeGamme = 15
        If Fform1.RadioButton28.Checked = True Then TypeGamme = 16
        If Fform1.RadioButton30.Checked = True Then TypeGamme = 17
        If Fform1.RadioButton32.Checked = True Then TypeGamme = 18
        If Fform1.RadioButton27.Checked = True Then TypeGamme = 19
        If Fform1.RadioButton64.Checked = True Then TypeGamme = 20

        Return TypeGamme

    End Function

    ''' <summary>
    ''' Checks the radio button for palette number BtnNum; numbers outside 1..20 change nothing.
    ''' </summary>
    Private Sub GammeCouleurNumeroBtn(ByVal BtnNum As Integer)

        If BtnNum = 1 Then Fform1.RadioButton35.Checked = True

        If BtnNum = 2 Then Fform1.RadioButton59.Checked = True
        If BtnNum = 3 Then Fform1.RadioButton56.Checked = True
        If BtnNum = 4 Then Fform1.RadioButton55.Checked = True
        If BtnNum = 5 Then Fform1.RadioButton60.Checked = True
        If BtnNum = 6 Then Fform1.RadioButton29.Checked = True
        If BtnNum = 7 Then Fform1.RadioButton36.Checked = True
        If BtnNum = 8 Then Fform1.RadioButton31.Checked = True
        If BtnNum = 9 Then Fform1.RadioButton33.Checked = True
        If BtnNum = 10 Then Fform1.RadioButton34.Checked = True
        If BtnNum = 11 Then Fform1.RadioButton58.Checked = True
        If BtnNum = 12 Then Fform1.RadioButton62.Checked = True
        If BtnNum = 13 Then Fform1.RadioButton61.Checked = True
        If BtnNum = 14 Then Fform1.RadioButton63.Checked = True
        If BtnNum = 15 Then Fform1.RadioButton57.Checked = True
        If BtnNum = 16 Then Fform1.RadioButton28.Checked = True
        If BtnNum = 17 Then Fform1.RadioButton30.Checked = True
        If BtnNum = 18 Then Fform1.RadioButton32.Checked = True
        If BtnNum = 19 Then Fform1.RadioButton27.Checked = True
        If BtnNum = 20 Then Fform1.RadioButton64.Checked = True

    End Sub
    ''' <summary>
    ''' Optionally moves one class bound onto a user threshold read from TextBox6, where Val turns
    ''' unreadable text into 0. It also switches the colour palette while a bound is moved and
    ''' restores the previous palette afterwards; OldGammeCouleur and ChangeCouleur carry that state
    ''' between calls.
    ''' </summary>
    Public Sub BorneZeroArbitraire()
        Dim changeborne As Integer = 0
        Dim borne0 As Double
        borne0 = Val(Fform1.TextBox6.Text)
        Dim nomchamp As String
        nomchamp = Fform1.ListBox1.SelectedItem.ToString
        Dim DepartDENS As Long
        ' For fields whose upper-cased name contains DENSI or DICHT, the threshold is taken as its
        ' natural logarithm; a threshold of 0 or below gives negative infinity or NaN, which no
        ' interval contains, so nothing moves.
        DepartDENS = InStr(1, UCase(nomchamp), "DENSI")
        If DepartDENS = 0 Then DepartDENS = InStr(1, UCase(nomchamp), "DICHT")
        If DepartDENS > 0 Then borne0 = Math.Log(borne0)

        If Fform1.CheckBox2.Checked = True Then

            Dim n As Long

            ' Only an interval strictly containing the threshold is adjusted, and mostly the bound
            ' with the smaller absolute value is the one moved; some positions near the ends move
            ' the other bound instead. Example: bounds -9, -6, -2, 7, 10 with threshold 0: the
            ' third interval contains it and |7| > |-2|, so Born(2) becomes 0, giving -9, -6, 0,
            ' 7, 10.
            For n = 1 To Nclas
                If Born(n) > borne0 And Born(n - 1) < borne0 Then
                    If Math.Abs(Born(n)) > Math.Abs(Born(n - 1)) Then
                        If n - 1 > 1 OrElse (n = Nclas AndAlso n - 1 > 0) Then
                            If Born(n - 1) <> borne0 Then
                                Born(n - 1) = borne0
                                changeborne = 1
                            End If
                        Else
                            If Born(n) <> borne0 Then
                                Born(n) = borne0
                                changeborne = 1
                            End If
                        End If
                    Else
                        If n < Nclas Then
                            If Born(n) <> borne0 Then
                                Born(n) = borne0
                                changeborne = 1
                            End If
                        Else
                            If Born(n - 1) <> borne0 Then
                                Born(n - 1) = borne0
                                changeborne = 1
                            End If
                        End If
                    End If
                End If
            Next

            'changement de couleur si Born trop petites
            If changeborne = 1 Then
                GammeCouleur = NumeroBtnGammeCouleur()

                If ChangeCouleur = 0 Then
                    Select Case GammeCouleur
                        Case 17, 19, 20

                        Case Else
                            OldGammeCouleur = GammeCouleur
                    End Select
                End If

                Select Case GammeCouleur
                    Case 17, 19, 20

                    Case Else
                        Fform1.TabControl1.SelectTab(2)
                        Fform1.RadioButton30.Checked = True
                End Select

                Fform1.CheckBox1.Hide()
                ChangeCouleur = 1
                GammeCouleur = NumeroBtnGammeCouleur()
            Else
                'rebasculer vers ancienne couleur

                If ChangeCouleur = 1 Then
                    ' No bound moved this time but an earlier call switched the palette, so the
                    ' saved palette is shown and checked again.
                    CommandesCartes.AfficherOngletCouleur(OldGammeCouleur)
                    GammeCouleurNumeroBtn(OldGammeCouleur)
                    Fform1.CheckBox1.Show()
                    ChangeCouleur = 0
                End If
            End If

        Else

            ' With the threshold option off, any saved palette is restored once and then
            ' forgotten.
            If OldGammeCouleur <> 0 Then
                CommandesCartes.AfficherOngletCouleur(OldGammeCouleur)
                GammeCouleurNumeroBtn(OldGammeCouleur)
                OldGammeCouleur = 0
            End If

            ChangeCouleur = 0
            Fform1.CheckBox1.Show()
        End If

    End Sub

    ''' <summary>
    ''' Greys all seven method buttons, then highlights the one for TypeDiscret in blue. Codes 3 and
    ''' 4 map to Button17 and Button16 respectively, and any other code leaves every button grey.
    ''' </summary>
    Public Sub GererFondBoutonDiscret(ByVal TypeDiscret As Integer)

        Fform1.Button14.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button15.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button16.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button17.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button18.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button19.BackColor = Color.FromArgb(224, 224, 224)
        Fform1.Button31.BackColor = Color.FromArgb(224, 224, 224)

        Select Case TypeDiscret

            Case 1
                Fform1.Button14.BackColor = Color.Blue
            Case 2
                Fform1.Button15.BackColor = Color.Blue
            Case 4
                Fform1.Button16.BackColor = Color.Blue
            Case 3
                Fform1.Button17.BackColor = Color.Blue
            Case 5
                Fform1.Button18.BackColor = Color.Blue
            Case 6
                Fform1.Button19.BackColor = Color.Blue
            Case 7
                Fform1.Button31.BackColor = Color.Blue
        End Select

        Fform1.GroupBox5.Refresh()

    End Sub


    ''' <summary>
    ''' Clears the per-class accumulators for classes 1..Nclas before a classification pass; the
    ''' arrays must already extend to index Nclas.
    ''' </summary>
    Public Sub StatistiquesParClasseInitialiser()

        Dim i As Long
        For i = 1 To Nclas
            Effectifs(i) = 0

            Moyennes(i) = 0
            EcartTypes(i) = 0

            EffectifsHistogramme(i) = 0
        Next

        HistogrammePonderation()

    End Sub

    ''' <summary>
    ''' Class 0 means the value lay outside the bounds or was the missing marker, so only its count
    ''' grows. Other classes accumulate count, sum and sum of squares for Discret_Initialiser to
    ''' turn into mean and deviation.
    ''' </summary>
    Public Sub StatistiquesParClasses(ByVal ClasseEnCours As Integer, ByVal ValeurEnCours As Double)

        If ClasseEnCours <> 0 Then
            Effectifs(ClasseEnCours) = Effectifs(ClasseEnCours) + 1
            Moyennes(ClasseEnCours) = Moyennes(ClasseEnCours) + ValeurEnCours
            EcartTypes(ClasseEnCours) = EcartTypes(ClasseEnCours) + ValeurEnCours * ValeurEnCours
        Else
            Effectifs(0) = Effectifs(0) + 1
        End If

    End Sub

    ''' <summary>
    ''' Classifies every choropleth item by its numeric ValeurStatChoro against the current Born
    ''' bounds and stores the result in ClasseStatCouleur.
    ''' </summary>
    Public Sub AffecterClasse_1()

        ' For cartes chorochromatiques

        Dim ClasseEnCours As Integer
        Dim ValeurEnCours As Double

        Dim i As Long

        For i = 1 To UBound(CarteChoro)
            Dim Carte1 = CarteChoro(i)
            ValeurEnCours = Carte1.ValeurStatChoro
            AffecterClasse_2(ClasseEnCours, ValeurEnCours)
            CarteChoro(i).ClasseStatCouleur = ClasseEnCours

        Next

    End Sub

    ''' <summary>
    ''' Maps a value to its class with half-open intervals [Born(i), Born(i+1)), the top one closed
    ''' at the maximum. Example: bounds 0, 10, 20, 30 put 5 in class 1, 10 in class 2 and 30 in
    ''' class 3, while 31 and the -1e99 missing marker get class 0. When two bounds are equal, a
    ''' value on them goes to that zero-width class: bounds 0, 10, 10, 20 put 10 in class 2. If no
    ''' interval matches, ClasseEnCours keeps the value passed in.
    ''' </summary>
    Public Sub AffecterClasse_2(ByRef ClasseEnCours As Integer, ByVal ValeurEnCours As Double) 'modif cf 03/2020

        If ValeurEnCours = -1.0E+99 Then ' pb
            ClasseEnCours = 0 : Exit Sub
        End If

        If ValeurEnCours < Born(0) Or ValeurEnCours > Born(Nclas) Then
            ClasseEnCours = 0 : Exit Sub
        End If

        ' cas ou val = min ou max
        If ValeurEnCours = Born(Nclas) Then
            ClasseEnCours = Nclas : Exit Sub 'dernier incrément
        End If

        Dim i As Long
        For i = 0 To Nclas - 1
            If ValeurEnCours >= Born(i) Then
                If Born(i) = Born(i + 1) Then 'classes vides
                    If ValeurEnCours = Born(i) Then
                        ClasseEnCours = i + 1
                        Exit Sub
                    End If
                Else
                    If ValeurEnCours < Born(i + 1) Then
                        ClasseEnCours = i + 1 : Exit Sub
                    End If
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Circles store their value as text; Val turns it into a number (0 for non-numeric text)
    ''' before classification.
    ''' </summary>
    Public Sub AffecterClasseCerclesColores_1()

        Dim i As Long, ClasseEnCours As Integer

        For i = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                Call AffecterClasse_2(ClasseEnCours, Val(.ValeurStatCouleur))
                CarteEnCercles(i).ClasseStatCouleur = ClasseEnCours
            End With

        Next

    End Sub

    ''' <summary>
    ''' Circle-map version of CopierVariable, reading the text value ValeurStatCouleur of each
    ''' CarteEnCercles item through Val.
    ''' </summary>
    Public Sub CopierVariableCerclesColores(ByVal NumVarSelect As Integer, ByRef VecteurCopie() As Double, ByRef NlignesStat As Long)

        nManquantesDansCopieVariable = 0
        NlignesStat = 0

        Dim nVar As Long = UBound(CarteEnCercles)
        ReDim VecteurCopie(nVar)
        Dim i As Long
        Dim valeurmax As Double
        Dim Position As Integer

        For i = 1 To nVar

            valeurmax = Val(CarteEnCercles(i).ValeurStatCouleur) ' on considere que le champ est numerique
            'variable categorie avec regroupement pour le min max
            If fform1.CheckBox35.Checked = True And valeurmax = 0 Then
                ' With CheckBox35 checked, a zero, including text that Val reads as 0, is treated
                ' as missing through the -1e99 marker, so it neither enters the copy nor sets the
                ' minimum.
                valeurmax = -1.0E+99
            End If

            If valeurmax <> -1.0E+99 Then
                NlignesStat = NlignesStat + 1
                VecteurCopie(NlignesStat) = valeurmax
            Else
                nManquantesDansCopieVariable = nManquantesDansCopieVariable + 1
            End If

        Next

        ' Trimmed to the usable count; the sort then orders elements 1..N ascending and leaves the
        ' unused slot 0 at zero.
        ReDim Preserve VecteurCopie(NlignesStat)

        ' Trier le tableau par ordre croissant des valeurs
        Position = NlignesStat
        Array.Sort(VecteurCopie, 1, Position)

    End Sub
    ''' <summary>
    ''' Copies column NumVarSelect of TabloStat as numbers and drops the -1e99 marker, and zeros too
    ''' when CheckBox35 is checked. The drops are counted in nManquantesDansCopieVariable, and the
    ''' rest come back sorted ascending in VecteurCopie(1..NlignesStat). nPolygones is set to the
    ''' table size along the way.
    ''' </summary>
    Public Sub CopierVariable(ByVal NumVarSelect As Integer, ByRef VecteurCopie() As Double, ByRef NlignesStat As Long)

        nManquantesDansCopieVariable = 0
        NlignesStat = 0

        nPolygones = UBound(TabloStat)
        ReDim VecteurCopie(nPolygones)
        Dim i As Long
        Dim valeurmax As Double
        Dim Position As Integer

        For i = 1 To nPolygones
            With TabloStat(i)
                valeurmax = Val(.ValeurStat(NumVarSelect)) ' on considere que le champ est numerique
            End With
            'variable categorie avec regroupement pour le min max
            If fform1.CheckBox35.Checked = True And valeurmax = 0 Then
                ' Same zero-as-missing rule as in the circle version.
                valeurmax = -1.0E+99
            End If

            If valeurmax <> -1.0E+99 Then
                NlignesStat = NlignesStat + 1
                VecteurCopie(NlignesStat) = valeurmax
            Else
                nManquantesDansCopieVariable = nManquantesDansCopieVariable + 1
            End If

        Next

        ReDim Preserve VecteurCopie(NlignesStat)

        ' Trier le tableau par ordre croissant des valeurs
        Position = NlignesStat
        Array.Sort(VecteurCopie, 1, Position)

    End Sub

    ''' <summary>
    ''' Categorical legend for links: categories come from ModalitesLiens(1..nModalTab) rather than
    ''' the statistics table, are sorted by name, and take palette colours by rank only, without
    ''' kept colours, the 000–030 rule or the category checklist.
    ''' </summary>
    Public Sub TabulationLiens(ByRef YaErreur As Integer)
        Dim ModaliteEnCoursString As String

        If Fform1.Panel1.Controls.Count > 0 And YaExplo = False Then Exit Sub
        'Inutile de tabuler 2 fois
        nModalites = 0
        ReDim Modalites(0)
        ReDim EffectifModalite(0)

        Fform1.Panel1.Hide()
        Fform1.Panel2.Hide()

        '--------------- ANCIEN MODE------------------------

        Dim VecteurCopieModal(0) As String
        Dim VecteurCopiePoids(0) As Double
        ReDim Modalites(0), EffectifModalite(0), Effectifs(0)
        nModalites = 0

        Dim ModaliteEnCours As String
        Dim i, l As Long
        Dim Z As Long
        Dim J As Long
        For i = 1 To nModalTab

            '========================= CREATION DES MODALITES=====================

            ModaliteEnCours = ModalitesLiens(i) 'ayant remplie au préalable les 2 vecteur avec les informations nécessaires
            ' A value may carry a prefix ending in **; only the text after the first ** names the
            ' category. Example: 12**Road counts as Road.
            J = InStr(1, ModaliteEnCours, "**", CompareMethod.Binary)
            Dim modalite As String = ""
            If J > 0 Then
                modalite = Mid(ModaliteEnCours, J + 2)
            Else
                modalite = ModaliteEnCours
            End If


            ' Effectifs mirrors EffectifModalite here; both are plain counts.
            For l = 1 To nModalites
                If Modalites(l) = modalite Then
                    EffectifModalite(l) = EffectifModalite(l) + 1
                    Effectifs(l) = EffectifModalite(l)
                    GoTo Arret1
                End If
            Next l

            nModalites = nModalites + 1
            ReDim Preserve Modalites(nModalites)
            ReDim Preserve EffectifModalite(nModalites)
            ReDim Preserve Effectifs(nModalites)
            Modalites(nModalites) = modalite
            EffectifModalite(nModalites) = EffectifModalite(nModalites) + 1
            Effectifs(nModalites) = EffectifModalite(nModalites)
Arret1:
        Next i


        ' Same 138-category limit and abort path as in Tabulation.
        If nModalites > 138 Then
            Dim message As String = ""
            message = message + RechercheResource("R416") + vbCrLf + " « " + Fform1.ListBox1.SelectedItem + " » " + RechercheResource("R321") + Str(nModalites) + " " + RechercheResource("R322") + vbCrLf + RechercheResource("R323") + vbCrLf + vbCrLf + RechercheResource("R324")
            MsgBox(message, MsgBoxStyle.Exclamation)
            YaErreur = 1 'pour sortir en urgence avant le traitement
            Fform1.ListBox1.ClearSelected()
            Fform1.GroupBox9.Show()
            Exit Sub
        End If

        ' The categories were built in first-seen order. They are sorted as text from index 1,
        ' then each sorted name looks up its count in the unsorted arrays, and all three arrays
        ' are overwritten, slot 0 included. Example: first-seen B(3), A(1) becomes A(1), B(3).
        Dim tempolist(nModalites) As Long
        Dim tempo1(nModalites) As Long
        Dim tempomodal(nModalites) As String

        Array.Copy(Modalites, tempomodal, nModalites + 1)
        Array.Sort(tempomodal, 1, nModalites)

        For Z = 1 To (nModalites)
            ModaliteEnCours = tempomodal(Z)
            For i = 1 To nModalites
                If ModaliteEnCours = Modalites(i) Then
                    tempolist(Z) = EffectifModalite(i)
                    tempo1(Z) = EffectifModalite(i)
                    Exit For
                End If
            Next i

        Next Z

        Array.Copy(tempomodal, Modalites, nModalites + 1)
        Array.Copy(tempolist, EffectifModalite, nModalites + 1)
        Array.Copy(tempo1, Effectifs, nModalites + 1)
        Do While Fform1.Panel1.Controls.Count > 0
            Fform1.Panel1.Controls(0).Dispose()
        Loop

        Fform1.Panel1.Controls.Clear()

        ' Same row layout as in Tabulation, a label followed by its button for each category,
        ' which the colour-picker handlers depend on.
        For l = 1 To nModalites
            Dim Lab As New Label
            Fform1.Panel1.Controls.Add(Lab)
            Lab.Text = Modalites(l)
            Lab.Height = 15
            Lab.Width = 195
            Lab.Top = (l - 1) * 16

            ModaliteEnCoursString = Modalites(l)
            Dim CarSelect As String
            CarSelect = NomCouleurModalitesDansListe(l)

            Dim NomModalitesCouleur As String
            NomModalitesCouleur = Mid(CarSelect, 1, (InStr(1, CarSelect, "_", CompareMethod.Binary) - 1))
            Lab.BackColor = Color.FromName(NomModalitesCouleur)

            Dim BtnCoul As New Button
            Fform1.Panel1.Controls.Add(BtnCoul)
            BtnCoul.Height = 15
            BtnCoul.Width = 20
            BtnCoul.Left = 197
            BtnCoul.Top = (l - 1) * 16
            BtnCoul.BackColor = Color.FromName(NomModalitesCouleur)
            BtnCoul.FlatStyle = FlatStyle.Flat
            BtnCoul.ForeColor = Color.Black
            BtnCoul.FlatStyle = FlatStyle.Flat

            AddHandler BtnCoul.Click, AddressOf BoutonCouleurModalite_Click

        Next

        Fform1.Panel1.Show()
        Fform1.GroupBox1.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox1.Left = Fform1.GroupBox4.Left
        Fform1.GroupBox1.Show()

    End Sub

    ''' <summary>
    ''' Line-map counterpart of AffecterClasseCerclesColores_1, reading each line's text value
    ''' through Val before classifying it against Born.
    ''' </summary>
    Public Sub AffecterClasseLignesColorees_1()
        Dim ClasseEnCours As Integer
        Dim i As Long

        For i = 1 To UBound(CarteEnLignes)
            With CarteEnLignes(i)
                Call AffecterClasse_2(ClasseEnCours, Val(.ValeurStatCouleur))
                CarteEnLignes(i).ClasseStatCouleur = ClasseEnCours
            End With

        Next
    End Sub
End Module
