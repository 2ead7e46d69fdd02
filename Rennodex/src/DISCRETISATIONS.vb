Module DISCRETISATIONS
    ''' <summary>
    ''' Builds the category list of the selected field and its colour rows in Panel1, then stamps
    ''' each map item with its category number. YaErreur is set to 1 only when the field has more
    ''' than 138 distinct values; otherwise it is left as the caller passed it.
    ''' </summary>
    Public Sub Tabulation(ByRef YaErreur As Integer)

        'Génère Modalités()

        Dim NVar As Long, NumVarDispo As Long, i As Double, j As Long
        Dim Y As Long, Nligne As Long
        Dim Valeur, Titre As String, MaxModal As Long, i1 As Long, i2 As Long

        Dim CouleurSurveillee As String, deb As Long, OK As Boolean
        Dim Obs, ValeurRef As String, PremAcces As Long, titristat As String, irs As Integer
        Dim Tcoulmodal(138) As Color, YaCoul As Boolean

        YaCoul = False
        ' Panels 50 and 51 are hidden for an exploration and shown otherwise; the row loop below
        ' may hide them again for partition, exploration or MGO_/OGM_ fields.
        If YaExplo = True Then
            Fform1.Panel50.Hide()
            Fform1.Panel51.Hide()
        Else
            Fform1.Panel50.Show()
            Fform1.Panel51.Show()
        End If

        ' préserve les couleurs de modalités déjà choisies pour les ajouts de champs
        If Fform1.Panel1.Controls.Count > 0 And YaExplo = False Then
            ' Panel1 still holds the previous rows as label/button pairs added label first, so the
            ' odd positions (1st, 3rd, ...) are labels. Tcoulmodal(1..j) receives their colours in
            ' row order and j ends as the number of rows; the loop below reapplies them by row
            ' position, not by category text.
            i = 0 : j = 0
            For Each ctrl As Object In Fform1.Panel1.Controls
                i += 1
                If i / 2 <> Int(i / 2) Then j += 1 : Tcoulmodal(j) = ctrl.backcolor
            Next
            YaCoul = True
        End If

        nModalites = 0
        Dim NomVar(0) As String, mp(0) As Double

        ' These arrays restart empty and grow by one slot per new category, with slot 0 unused
        ' here. Effectifs is the same global array the numeric class statistics use, so after this
        ' sub it holds category counts.
        ReDim Modalites(0), EffectifModalite(0), Effectifs(0)
        Fform1.Panel1.Hide()

        Fform1.Panel2.Hide()
        ' CopierVariableModal returns the non-missing values already sorted, numerically or as
        ' text, so categories are numbered in that order. For example "10", "9", "2" read as
        ' numbers come back as 2, 9, 10 and become categories 1, 2 and 3.
        CopierVariableModal(NomVar, mp, NVar)
        nModalites = 0
        ' Linear search of the categories seen so far: a match bumps its counts, otherwise the
        ' value is appended as a new category. With the sorted input "A", "B", "B" this yields
        ' Modalites = A, B and Effectifs = 1, 2. The cost grows with rows times categories.
        For j1 = 1 To NVar
            Valeur = NomVar(j1)
            For j2 = 1 To nModalites

                ' The match is on the whole string, so "7" and "007" are separate categories.
                If Modalites(j2) = Valeur Then
                    If PremAcces = 0 Then
                        Effectifs(j2) += 1 : EffectifModalite(j2) += 1 ' effectif total
                    Else
                        Effectifs(j2) += 1 : EffectifModalite(j2) += mp(j1) ' effectif total
                    End If
                    GoTo Suite1
                End If
            Next
            nModalites += 1
            ReDim Preserve Modalites(nModalites), Effectifs(nModalites), EffectifModalite(nModalites)
            Modalites(nModalites) = Valeur
            If PremAcces = 0 Then
                Effectifs(nModalites) += 1 : EffectifModalite(nModalites) += 1 ' effectif total
            Else
                Effectifs(nModalites) += 1 : EffectifModalite(nModalites) += mp(j1) ' effectif total
            End If
Suite1:
        Next

        ' Procédure indispensable pour accélérer le tracé quand on gère de gros fichiers
        If nModalites > 138 Then
            ' 138 is also the size of Tcoulmodal and the number of palette entries
            ' ListerCouleursModalites lists. The sub returns here before Panel1 is cleared or
            ' shown again, with the selection removed and GroupBox9 visible, and the caller reads
            ' YaErreur = 1.
            Titre = ""
            Titre = RechercheResource("T0463") + vbNewLine +
                " « " + Fform1.ListBox1.SelectedItem + " » " + RechercheResource("T0378") + Str(nModalites) + " " + RechercheResource("T0379") + vbNewLine +
                RechercheResource("T0380") + vbNewLine + vbNewLine + RechercheResource("T0381")
            MsgBox(Titre, vbExclamation, "Rennodex")

            YaErreur = 1
            Fform1.ListBox1.ClearSelected()
            Fform1.GroupBox9.Show()
            Application.DoEvents()

            Exit Sub
        End If

        ' Disposing a child removes it from Panel1.Controls, so taking index 0 on each pass
        ' empties the panel and ends the loop.
        Do While Fform1.Panel1.Controls.Count > 0
            Fform1.Panel1.Controls(0).Dispose()
        Loop
        Fform1.Panel1.Controls.Clear() ' efface tous les contrôles pour gagner du temps
        Dim AjoutListe As Boolean
        ' CheckedListBox3 is filled, with every category checked, only when it is empty, so check
        ' states set earlier survive a rebuild.
        If Fform1.CheckedListBox3.Items.Count > 0 Then
            AjoutListe = False
        Else
            AjoutListe = True
        End If

        'Repère s'il s'agit d'un champ MBV (notamment MBVC5)
        irs = InStr(1, Fform1.ListBox1.SelectedItem, "MGO_")
        If irs = 0 Then
            irs = InStr(1, Fform1.ListBox1.SelectedItem, "OGM_")
        End If
        ' When the field name contains MGO_ or OGM_, PremAcces becomes nonzero (True stored in a
        ' Long) and the category text itself is later used as the colour name.
        If irs > 0 Then
            PremAcces = True
        Else
            PremAcces = False
        End If

        For j1 = 1 To nModalites ' construit la liste des modalités à couleurs

            Titre = Modalites(j1)
            'Ajoute les modalités dans la CheckedListBox3 si elle est vide
            If AjoutListe = True Then
                Fform1.CheckedListBox3.Items.Add(Titre, True)
            End If
            ' ajoute les modalités
            Dim LabelModal As Label = New Label
            Fform1.Panel1.Controls.Add(LabelModal)
            LabelModal.Text = Titre
            LabelModal.Height = 15
            LabelModal.Width = 195
            ' Rows are 16 pixels apart: a 195-wide label, then a 20-wide button at x = 197, both
            ' 15 high. Label and button are added in that order, which the colour-saving loop
            ' above and RadioBoutonCouleur_CheckedChanged rely on.
            LabelModal.Top = (j1 - 1) * 16
            CouleurSurveillee = Modalites(j1)

            ' préserve les couleurs déjà attribuées
            '------------------------------------------------
            Dim BackCouleur As String
            ' Codes "000" to "030" take the palette entry whose number is the code, whatever the
            ' category's rank: "007" gets entry 7 even when it is the first category. The colour
            ' name is the part of NomCouleurModalitesDansListe before the first underscore, read
            ' the same way ListerCouleursModalites reads it.
            Select Case CouleurSurveillee

                Case "000"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "001"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "002"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "003"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "004"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "005"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "006"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "007"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "008"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "009"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "010"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "011"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "012"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "013"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "014"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "015"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "016"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "017"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "018"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "019"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "020"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "021"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "022"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "023"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "024"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "025"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "026"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "027"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "028"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "029"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                Case "030"
                    BackCouleur = NomCouleurModalitesDansListe(Val(CouleurSurveillee))
                    BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                ' For other values, an MGO_/OGM_ field's category text is taken as the colour name
                ' as it stands; otherwise the category's rank j1 picks the palette entry.
                Case Else
                    If PremAcces = True Then
                        BackCouleur = CouleurSurveillee
                    Else
                        BackCouleur = NomCouleurModalitesDansListe(j1)
                        BackCouleur = Mid(BackCouleur, 1, InStr(1, BackCouleur, "_", vbBinaryCompare) - 1)
                    End If

            End Select
            '------------------------------------------------
            LabelModal.BackColor = Color.FromName(BackCouleur)

            ' ajoute les boutons couleur
            Dim BoutonCouleurModal As Button = New Button
            Fform1.Panel1.Controls.Add(BoutonCouleurModal)
            BoutonCouleurModal.Height = 15
            BoutonCouleurModal.Width = 20
            BoutonCouleurModal.Left = 197
            BoutonCouleurModal.Top = (j1 - 1) * 16
            BoutonCouleurModal.BackColor = Color.FromName(BackCouleur)
            'Ici met la couleur sauvee
            If YaCoul = True AndAlso j1 <= j Then
                BoutonCouleurModal.BackColor = Tcoulmodal(j1)
                LabelModal.BackColor = Tcoulmodal(j1)
            End If

            Dim couleurok As Object = False

            'MODALITES Discretes Rajoute
            '--------------------------------
            If YaNouvelleGammeCouleursDiscretes = True Then
                ' A user-defined discrete palette is applied only when it has at least as many
                ' entries as there are categories. Each row is matched by its label text against
                ' IdenCouleurDiscrete; a match fixes the colour and hides the button, so that row
                ' cannot be recoloured from the palette.
                If nModalites <= nbNouvellesCouleursDiscretes Then
                    For q = 1 To nbNouvellesCouleursDiscretes
                        If LabelModal.Text = TabloCouleursDiscretes(q).IdenCouleurDiscrete Then
                            BoutonCouleurModal.BackColor = TabloCouleursDiscretes(q).RGBCouleurDiscrete
                            BoutonCouleurModal.Hide()
                            LabelModal.BackColor = TabloCouleursDiscretes(q).RGBCouleurDiscrete
                            couleurok = True
                        End If
                    Next
                    Application.DoEvents()
                    ' A category with no entry in that palette makes the sub click RadioButton68
                    ' and return at once: later rows are not built, Panel1 stays hidden and no map
                    ' item gets a new ClasseStatCouleur.
                    If couleurok = False Then
                        Fform1.RadioButton68.PerformClick()
                        Exit Sub
                    End If
                End If
            End If
            '--------------------------------

            BoutonCouleurModal.FlatStyle = FlatStyle.Flat
            BoutonCouleurModal.ForeColor = Color.Black
            BoutonCouleurModal.FlatStyle = FlatStyle.Flat

            'Si c'est une partition
            Obs = Fform1.ListBox1.SelectedItem
            ' Each step searches for the current marker and switches to the next language's marker
            ' only while nothing has been found, so irs ends positive when any one of the eight
            ' markers is in the field name. Partition fields get no colour button and no panels
            ' 50/51.
            ValeurRef = "Partition n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "División n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Partição n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Aufteilung n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Sự phân chia số"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Partizione n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "划分編號 n°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Partiția nr."
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs > 0 Then
                BoutonCouleurModal.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If

            'Si c'est une exploration
            If YaExplo = True Then
                BoutonCouleurModal.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If
            ' Exploration fields are caught both by the global flag just above and by this
            ' localized marker chain, which works like the partition one.
            Obs = Fform1.ListBox1.SelectedItem
            ValeurRef = "Exploration"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Exploración"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Exploração"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Untersuchung"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Khảo sát"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Esplorazione"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "探索°"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "Explorare"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs > 0 Then
                BoutonCouleurModal.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If
            'SI c'est un MGO ou un ogm
            '------------------------
            Obs = Fform1.ListBox1.SelectedItem
            ' MGO_/OGM_ fields take their colours from the category text, so their buttons are
            ' hidden too.
            ValeurRef = "MGO_"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs = 0 Then ValeurRef = "OGM_"
            irs = InStr(1, Obs, ValeurRef, vbBinaryCompare)
            If irs > 0 Then
                BoutonCouleurModal.Hide()
                Fform1.Panel50.Hide()
                Fform1.Panel51.Hide()
            End If

            ' The buttons share one handler; the clicked button's TabIndex tells it which row to
            ' recolour.
            AddHandler BoutonCouleurModal.Click, AddressOf BoutonCouleurModalite_Click

        Next

        ' Panel1 stays hidden while rows are added and is shown once they are all in place.
        Fform1.Panel1.Show()
        Fform1.GroupBox1.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox1.Left = Fform1.GroupBox4.Left
        If YaExplo = True Then
            Fform1.CheckedListBox3.Items.Clear()
            Fform1.GroupBox28.Hide()
        Else
            Fform1.GroupBox28.Show()
        End If
        Fform1.GroupBox1.Show()
        ' Each map item's ClasseStatCouleur becomes the number of its value in Modalites, found by
        ' linear search; a value absent from the list gets class 0.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                For NVar = 1 To UBound(CarteEnCercles)

                    Valeur = CarteEnCercles(NVar).ValeurStatCouleur
                    For j2 = 1 To nModalites
                        If Modalites(j2) = Valeur Then
                            CarteEnCercles(NVar).ClasseStatCouleur = j2
                            GoTo Suite0
                        End If
                    Next
                    CarteEnCercles(NVar).ClasseStatCouleur = 0
Suite0:
                Next
            Case "LignesColorees"
                For NVar = 1 To UBound(CarteEnLignes)

                    Valeur = CarteEnLignes(NVar).ValeurStatCouleur
                    For j2 = 1 To nModalites
                        If Modalites(j2) = Valeur Then
                            CarteEnLignes(NVar).ClasseStatCouleur = j2
                            GoTo Suite4
                        End If
                    Next
                    CarteEnLignes(NVar).ClasseStatCouleur = 0
Suite4:
                Next
            ' Choropleth and flow maps read ValeurModalChoro rather than ValeurStatCouleur.
            Case Else ' carte choropleth ou choroflux
                For NVar = 1 To UBound(CarteChoro)

                    Valeur = CarteChoro(NVar).ValeurModalChoro
                    For j2 = 1 To nModalites
                        If Modalites(j2) = Valeur Then
                            CarteChoro(NVar).ClasseStatCouleur = j2
                            GoTo Suite5
                        End If
                    Next
                    CarteChoro(NVar).ClasseStatCouleur = 0
Suite5:
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds Panel2 as a column of 138 flat radio buttons, 22 pixels apart, one per palette
    ''' entry. The part of each entry before the first underscore is passed to Color.FromName for
    ''' the background; the visible text is the part after it when Langue is "Français" and the
    ''' colour name otherwise.
    ''' </summary>
    Public Sub ListerCouleursModalites()
        ' initialisation affichage des couleurs dans l'onglet Modalites
        Do While Fform1.Panel2.Controls.Count > 0
            Fform1.Panel2.Controls(0).Dispose()
        Loop
        Fform1.Panel2.Controls.Clear()

        For j = 1 To 138
            Dim couleurmodal As RadioButton = New RadioButton
            Fform1.Panel2.Controls.Add(couleurmodal)
            ' Wired to Click, so unchecking a neighbouring button does not fire it.
            AddHandler couleurmodal.Click, AddressOf RadioBoutonCouleur_CheckedChanged
            Dim nommodality, Moda As String
            nommodality = NomCouleurModalitesDansListe(j)

            'AFFICHE LE NOM NORMAL ET NON NUMEROTE COMME DANS LA LISTE AFIN DE DIMINUER L'ESPACE ECRAN
            Moda = Mid(nommodality, InStr(1, nommodality, "_", vbBinaryCompare) + 1)
            Dim Nom As String
            Nom = Mid(nommodality, 1, InStr(1, nommodality, "_", vbBinaryCompare) - 1)
            If Langue = "Français" Then
                couleurmodal.Text = Moda
            Else
                couleurmodal.Text = Nom
            End If
            '-----------------------
            couleurmodal.BackColor = Color.FromName(Nom)
            couleurmodal.ForeColor = Color.Black
            couleurmodal.Top = (j - 1) * 22
            couleurmodal.Width = 150
            couleurmodal.Height = 22
            couleurmodal.FlatStyle = FlatStyle.Flat

        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Remembers the clicked button's TabIndex as the key RadioBoutonCouleur_CheckedChanged uses to
    ''' find it again, then swaps the category rows for the palette.
    ''' </summary>
    Private Sub BoutonCouleurModalite_Click(sender As Object, e As EventArgs)
        'Permet de sélectionner une couleur pour les modalités, n'est pas utilisé en dehors
        NumBoutonCouleurModalite = sender.tabindex
        Fform1.Panel1.Hide()
        Fform1.Panel2.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies the clicked palette colour to the row chosen in BoutonCouleurModalite_Click, returns
    ''' to the category rows and redraws the map.
    ''' </summary>
    Private Sub RadioBoutonCouleur_CheckedChanged(sender As Object, e As EventArgs) ' Cocher un bouton couleur
        'Permet de changer la gamme de couleurs sur les modalités sans avoir recours aux fonctions de la gamme de couleurs
        Dim Moda As String = sender.text

        ' Radio texts are never empty, so this guard always passes. The handler runs on Click, so
        ' only the clicked button recolours, even when it is already checked.
        If Moda <> "" Then
            ' Turns the radio text back into a colour name. In French the text is an entry's part
            ' after the underscore, so the matching entry yields its part before it. In other
            ' languages the text already is the colour name; unless it also equals some entry's
            ' second part, no entry matches and Moda is used unchanged.
            For j = 1 To 138
                Dim Nom As String = NomCouleurModalitesDansListe(j)

                Dim finModa As String = Mid(Nom, InStr(1, Nom, "_", vbBinaryCompare) + 1)

                If finModa = Moda Then
                    Dim debutModa As String = Mid(Nom, 1, InStr(1, Nom, "_", vbBinaryCompare) - 1)
                    Moda = debutModa
                    Exit For
                End If

            Next
            'Changer la couleur des boutons et des modalités

            Dim Panel As Object = Fform1.Panel1.Controls
            ' Finds the button by the TabIndex stored on click; compteur ends as its 1-based
            ' position in Panel1.
            Dim compteur As Long = 0
            For Each ctrl As Object In Panel
                compteur += 1
                If ctrl.tabindex = NumBoutonCouleurModalite Then
                    ctrl.backcolor = Color.FromName(Moda)
                    ctrl.forecolor = Color.Black
                    Exit For
                End If
            Next
            ' Rows were added label first, then button, so the control at position compteur − 1 is
            ' that button's label.
            Dim comp As Long = 0
            For Each ctrllabel As Object In Panel
                comp += 1
                If comp = compteur - 1 Then
                    ctrllabel.backcolor = Color.FromName(Moda)
                    ctrllabel.forecolor = Color.Black
                    Exit For
                End If
            Next

            ' Returns to the category rows, then redraws the map so the new colour shows.
            Fform1.Panel2.Hide()
            Fform1.Panel1.Show()

            ' redessin couleurs de la carte

            DistribuerCartes("Ecran", 2)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Computes numeric class bounds for variable NumVarSelect with the method TypeDiscret names,
    ''' then fills per-class counts, means, standard deviations, minima and maxima. ErreurCopie is
    ''' set True only when the variable has no usable value; it is not reset otherwise.
    ''' </summary>
    Public Sub Discret_Initialiser(ByRef NumVarSelect As Integer, ByRef ErreurCopie As Boolean)
        Dim NlignesStat As Long
        Dim Litero As String
        Dim ValeurEnCours As Double
        Dim ClasseEnCours As Integer
        Dim j As Long
        Dim Effect As Long
        Dim moy, ect As Double
        Dim VecteurCopie(0) As Double
        ' Both copiers leave the non-missing values sorted ascending in
        ' VecteurCopie(1..NlignesStat), with slot 0 unused.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                CopierVariableCerclesColores(NumVarSelect, VecteurCopie, NlignesStat)
            Case Else
                CopierVariable(NumVarSelect, VecteurCopie, NlignesStat)
        End Select
        ' With no usable value there is nothing to bound, so the user is told and the sub returns
        ' before touching Born.
        If NlignesStat <= 0 Then
            Litero = RechercheResource("T0896") + vbNewLine & vbNewLine & RechercheResource("T0487")
            MsgBox(Litero, vbCritical, "Rennodex")
            ErreurCopie = True
            Exit Sub
        End If

        ' And binds tighter than Or, so this reads (at most 5 rows and method 1) or (a single row
        ' and method 4). Either case falls back to equal amplitude (type 5), with a message and
        ' the button highlight moved; the wording differs for a single row.
        If NlignesStat <= 5 And TypeDiscret = 1 Or NlignesStat = 1 And TypeDiscret = 4 Then
            If NlignesStat = 1 Then
                Litero = RechercheResource("T0892") + NlignesStat.ToString + RechercheResource("T0895") + vbNewLine & vbNewLine & RechercheResource("T0897") + vbNewLine & vbNewLine & RechercheResource("T0894")
            Else
                Litero = RechercheResource("T0892") + NlignesStat.ToString + RechercheResource("T0893") + vbNewLine & vbNewLine & RechercheResource("T0897") + vbNewLine & vbNewLine & RechercheResource("T0894")
            End If
            MsgBox(Litero, vbExclamation, "Rennodex")
            NomDiscret = "[=AM]"
            TypeDiscret = 5
            GererFondBoutonDiscret(TypeDiscret)
        End If
        ' Types 1 and 2 are the two quantile variants, 3 mean and deviation, 4 Jenks and 5 equal
        ' amplitude; ReDim Born(10) clears the old bounds first. Types 6 and 7 keep the bounds
        ' Born already holds.
        Select Case TypeDiscret
            Case 1
                ReDim Born(10)
                DiscretQuantiles(VecteurCopie, NlignesStat, 1)
            Case 2
                ReDim Born(10)
                DiscretQuantiles(VecteurCopie, NlignesStat, 2)
            Case 3
                ReDim Born(10)
                DiscretStandard(VecteurCopie, NlignesStat)
            Case 4
                ReDim Born(10)
                DiscretJenks(VecteurCopie, NlignesStat)
            Case 5
                ReDim Born(10)
                DiscretEgaleAmplitude(VecteurCopie, NlignesStat)
            Case 6
                ReDim Preserve Born(10)
            Case 7
                ReDim Preserve Born(10)
        End Select
        ' May pin one inner bound to the threshold, so it must run after the bounds are computed
        ' and before any value is classed.
        BorneZeroArbitraire()
        ' DiscretQuantiles and DiscretJenks reverse VecteurCopie in place (ByVal passes the array
        ' reference, not a copy), so a fresh ascending copy is taken before classing.
        Select Case TypeCarteEnCours
            Case "CerclesColores"
                CopierVariableCerclesColores(NumVarSelect, VecteurCopie, NlignesStat)
            Case Else
                CopierVariable(NumVarSelect, VecteurCopie, NlignesStat)
        End Select
        ' Counts are reset, then each value is classed against the final Born and its class totals
        ' grow; values outside Born(0)..Born(Nclas) go to class 0.
        StatistiquesParClasseInitialiser()
        For Effect = 1 To NlignesStat

            ValeurEnCours = VecteurCopie(Effect)
            AffecterClasse_2(ClasseEnCours, ValeurEnCours)
            StatistiquesParClasses(ClasseEnCours, ValeurEnCours)

        Next
        ' Class 0 also receives the missing entries: those the copier dropped plus
        ' FondAI(CalqueCarteSurface).NumManquantes.
        Effectifs(0) = Effectifs(0) + FondAI(CalqueCarteSurface).NumManquantes + nManquantesDansCopieVariable
        ' Turns the running sums into statistics: mean = sum / n and population variance = sum of
        ' squares / n − mean², whose square root is stored as the deviation. For values 2 and 4:
        ' sum 6, squares 20, mean 3, variance 10 − 9 = 1, deviation 1. Empty classes keep their
        ' zero sums.
        For j = Nclas To 1 Step -1
            Effect = Effectifs(j)
            If Effect > 0 Then
                Moyennes(j) /= Effectifs(j)
                moy = Moyennes(j)
                EcartTypes(j) = EcartTypes(j) / Effect - moy * moy
                ect = EcartTypes(j)
                If ect >= 0 Then ect = Math.Sqrt(ect) : EcartTypes(j) = ect
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits the range of the ascending values into Nclas equal steps. With minimum 10, maximum 50
    ''' and Nclas = 4, the step is 10 and Born becomes 10, 20, 30, 40, 50.
    ''' </summary>
    Public Sub DiscretEgaleAmplitude(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)
        Dim amp As Double
        If UBound(VecteurCopie) > 0 Then
            amp = (VecteurCopie(NlignesStat) - VecteurCopie(1)) / Nclas
            Born(0) = VecteurCopie(1) ' nb: les vecteurs sont remis dans l'ordre normal lors du tri
        Else
            amp = (VecteurCopie(NlignesStat) - VecteurCopie(0)) / Nclas
            Born(0) = VecteurCopie(0)
        End If
        For i As Integer = 1 To Nclas - 1
            Born(i) = Born(i - 1) + amp
        Next
        ' The top bound is set to the maximum itself rather than built from repeated additions, so
        ' rounding cannot leave the largest value above Born(Nclas), where AffecterClasse_2 would
        ' give it class 0.
        Born(Nclas) = VecteurCopie(NlignesStat)
    End Sub
    ''' <summary>
    ''' Copies the non-missing category strings of the colour field into
    ''' VecteurCopieModal(1..NlignesStat) and sorts them: numerically when every character of every
    ''' value looks numeric, as text otherwise. It also decides whether panel 50 is offered, and it
    ''' sets nManquantesDansCopieVariable to the number of missing values found.
    ''' </summary>
    Public Sub CopierVariableModal(ByRef VecteurCopieModal() As String, ByRef VecteurCopiePoids() As Double, ByRef NlignesStat As Long)
        Dim lon, NVar As Long, InValeur As Long
        Dim i As Long, Valeur, Valeur2 As String, Vpoid As Double
        Dim srtab() As Long, i1 As Long, i2 As Long, VecteurADechiffrer() As Double, VecteurAEcrire() As String
        Dim VecteurADechiffrerModal() As String, VecteurADechiffrerPoids() As Double

        nManquantesDansCopieVariable = 0
        NlignesStat = 0
        ' copie la variable selectionnee

        Select Case TypeCarteEnCours
            ' Circle maps read each circle's ValeurStatCouleur; other maps read column
            ' NumVarSelectCouleur of TabloStat. Values equal to StringManquant are counted as
            ' missing and skipped, so the kept ones are packed from index 1.
            Case "CerclesColores"
                lon = UBound(CarteEnCercles)
                ReDim Preserve VecteurCopieModal(lon)
                ReDim Preserve VecteurCopiePoids(lon)
                For NVar = 1 To lon
                    'Prend la modalité en cours
                    Valeur = CarteEnCercles(NVar).ValeurStatCouleur

                    If Valeur = StringManquant Then
                        nManquantesDansCopieVariable += 1
                    Else
                        NlignesStat += 1
                        VecteurCopieModal(NlignesStat) = Valeur
                    End If
                Next
            Case Else ' carte choropleth ou choroflux
                nPolygones = UBound(TabloStat)
                ReDim Preserve VecteurCopieModal(nPolygones)
                ReDim Preserve VecteurCopiePoids(nPolygones)
                For NVar = 1 To nPolygones

                    With TabloStat(NVar)
                        'Prend la modalité en cours
                        Valeur = .ValeurStat(NumVarSelectCouleur)
                        If Valeur = StringManquant Then
                            nManquantesDansCopieVariable += 1
                        Else
                            NlignesStat += 1

                            VecteurCopieModal(NlignesStat) = Valeur
                            If InValeur > 0 Then ' a priori une population
                                Vpoid = Val(.ValeurStat(InValeur))
                                If Vpoid <= 0 Then Vpoid = 0
                                VecteurCopiePoids(NlignesStat) = Vpoid
                            End If
                        End If

                    End With
                Next
        End Select
        ' Trims both arrays to the kept count; slot 0 stays unused.
        ReDim Preserve VecteurCopieModal(NlignesStat)
        ReDim Preserve VecteurCopiePoids(NlignesStat)

        'Vérifie que la modalité est dans [0-9], E, + - ,.
        'Si c'est le cas, InStat = 0
        'Si c'est une chaîne de Caractère Inutilisable, a+z, etc; InStat > 0
        Dim Instat As Long = 0
        Dim lstr As Long
        Dim Car, Care As String
        ' Instat counts the characters outside 0-9, E, +, -, . and , across all values, so it
        ' stays 0 only when every value looks numeric. "12,5" and "1E3" add nothing, "A1" adds 1,
        ' and a lowercase "e" counts as well.
        For NVar = 1 To NlignesStat

            ' verifie si tous les Effectifs de la dim peuvent être transformés en double
            Valeur = VecteurCopieModal(NVar)
            For lstr = 1 To Len(Valeur)
                Care = Mid(Valeur, lstr, 1)
                Select Case Care

                    Case "0" : GoTo caro
                    Case "1" : GoTo caro
                    Case "2" : GoTo caro
                    Case "3" : GoTo caro
                    Case "4" : GoTo caro
                    Case "5" : GoTo caro
                    Case "6" : GoTo caro
                    Case "7" : GoTo caro
                    Case "8" : GoTo caro
                    Case "9" : GoTo caro
                    Case "E" : GoTo caro
                    Case "+" : GoTo caro
                    Case "-" : GoTo caro
                    Case "." : GoTo caro
                    Case ","
' Accepted characters jump here, into the empty body of Case ",", and leave the Select without
' reaching Case Else.
caro:
                    Case Else
                        Instat += 1
                End Select
            Next
        Next
        ' Outside exploration, panel 50 is offered only for all-numeric values; checking
        ' RadioButton66 then forces the text sort by making Instat nonzero.
        If YaExplo = True Then
            Fform1.Panel50.Hide()
            Fform1.Panel51.Hide()
        Else
            Fform1.Panel50.Show()
            Fform1.Panel51.Show()
            If Instat = 0 Then
                Fform1.Panel50.Show()
                If Fform1.RadioButton66.Checked = True Then Instat = 1
            Else
                Fform1.Panel50.Hide()
            End If
        End If
        Application.DoEvents()
        ReDim VecteurADechiffrer(NlignesStat), VecteurADechiffrerModal(NlignesStat), VecteurAEcrire(NlignesStat), VecteurADechiffrerPoids(NlignesStat)
        ' Builds the sort keys: Val of each value for the numeric sort, the strings themselves for
        ' the text sort. Val reads up to the first character it cannot parse, so "12,5" keys as
        ' 12.
        For NVar = 1 To NlignesStat
            Valeur = VecteurCopieModal(NVar)
            Select Case Instat
                Case 0
                    VecteurADechiffrer(NVar) = Val(Valeur) : VecteurADechiffrerPoids(NVar) = Val(Valeur)
                Case Is > 0
                    VecteurADechiffrerModal(NVar) = Valeur : VecteurAEcrire(NVar) = Valeur
            End Select
        Next
        ' Array.Sort(keys, items, 1, n) reorders positions 1..n of the items by the keys and
        ' leaves slot 0 alone; the weights are sorted with keys built from the same values. For
        ' "10", "9", "2" the numeric sort gives 2, 9, 10 and the text sort gives "10", "2", "9".
        Select Case Instat
            Case 0 : Array.Sort(VecteurADechiffrer, VecteurCopieModal, 1, CInt(NlignesStat)) : Array.Sort(VecteurADechiffrerPoids, VecteurCopiePoids, 1, CInt(NlignesStat))
            Case Is > 0 : Array.Sort(VecteurADechiffrerModal, VecteurCopieModal, 1, CInt(NlignesStat)) : Array.Sort(VecteurAEcrire, VecteurCopiePoids, 1, CInt(NlignesStat))
        End Select
    End Sub

    ''' <summary>
    ''' Sets Born from class sizes counted in rows rather than from value ranges. The ascending
    ''' values are reversed to descending, sizes are fixed from the top class down, and each inner
    ''' bound is the smallest value of the class above it. optDiscretisation 1 fills a six-class
    ''' layout with 5% tails; 2 splits the rows into Nclas near-equal groups.
    ''' </summary>
    Public Sub DiscretQuantiles(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByVal optDiscretisation As Integer)
        ReDim Preserve Born(11)
        Dim e, d As Double, value, v, val15 As Double
        Dim y, yy As Long

        'Discretisation Quantile standard(SPSS) INT((n*i)/NClas) Avec i = 1 à Nclas
        'Discretisation Quantile harmonieux



        Dim Statsizeclass(11), groupvaluetoclass(11) As Long


        ' From here VecteurCopie(1) is the largest value and VecteurCopie(NlignesStat) the
        ' smallest; the reversal also reaches the caller's array.
        Array.Reverse(VecteurCopie, 1, CInt(NlignesStat))


        For y = 0 To 10
            Statsizeclass(y) = 0 : groupvaluetoclass(11) = 0
        Next

        e = NlignesStat
        d = Nclas

        Select Case optDiscretisation
            ' Quarters with tails: the two outer quarters each give 5% of the rows (at least one)
            ' to an end class, then the sizes shift up one slot to fill 1..6. For 100 rows:
            ' quarters of 25 and tails of 5 give 5, 20, 25, 25, 20, 5 from the top. Math.Round
            ' rounds halves to even, so 10 rows give quarters of 2 and sizes 1, 1, 3, 3, 1, 1.
            Case 1
                ' max 10 classes
                v = Math.Round(e / 4, 0)
                Statsizeclass(1) = v
                Statsizeclass(4) = v
                yy = (NlignesStat - (Statsizeclass(1) + Statsizeclass(4))) / 2
                Statsizeclass(2) = yy
                Statsizeclass(3) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(4))
                val15 = Math.Round((e / 100) * 5, 0)
                If val15 < 1 Then val15 = 1
                Statsizeclass(0) = val15
                Statsizeclass(1) = Statsizeclass(1) - Statsizeclass(0)
                Statsizeclass(5) = val15
                Statsizeclass(4) = Statsizeclass(4) - Statsizeclass(5)
                Statsizeclass(6) = Statsizeclass(5)
                Statsizeclass(5) = Statsizeclass(4)
                Statsizeclass(4) = Statsizeclass(3)
                Statsizeclass(3) = Statsizeclass(2)
                Statsizeclass(2) = Statsizeclass(1)
                Statsizeclass(1) = Statsizeclass(0)


            Case 2
                ' max 10 classes

                v = Math.Round(e / d, 0)
                ' Near-equal groups: both end classes get round(n / Nclas) rows, inner classes are
                ' filled in pairs from the outside in with the integer share of what is left, and
                ' the middle class takes the remainder. For 23 rows in 5 classes: ends of 5, next
                ' pair Int(13 / 3) = 4, middle 23 − 18 = 5, giving 5, 4, 5, 4, 5.
                Select Case Nclas
                    Case 2
                        Statsizeclass(1) = v
                        Statsizeclass(2) = NlignesStat - v
                    Case 3
                        Statsizeclass(1) = v
                        Statsizeclass(3) = v
                        Statsizeclass(2) = NlignesStat - (Statsizeclass(1) + Statsizeclass(3))
                    Case 4
                        Statsizeclass(1) = v
                        Statsizeclass(4) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(4))) / 2)
                        Statsizeclass(2) = yy
                        Statsizeclass(3) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(4))
                    Case 5
                        Statsizeclass(1) = v
                        Statsizeclass(5) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(5))) / 3)
                        Statsizeclass(2) = yy
                        Statsizeclass(4) = yy
                        Statsizeclass(3) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(4) + Statsizeclass(5))
                    Case 6
                        Statsizeclass(1) = v
                        Statsizeclass(6) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(6))) / 4)
                        Statsizeclass(2) = yy
                        Statsizeclass(5) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(5) + Statsizeclass(6))) / 2)
                        Statsizeclass(3) = yy
                        Statsizeclass(4) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(5) + Statsizeclass(6))
                    Case 7
                        Statsizeclass(1) = v
                        Statsizeclass(7) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(7))) / 5)
                        Statsizeclass(2) = yy
                        Statsizeclass(6) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(6) + Statsizeclass(7))) / 3)
                        Statsizeclass(3) = yy
                        Statsizeclass(5) = yy
                        Statsizeclass(4) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(5) + Statsizeclass(6) + Statsizeclass(7))
                    Case 8
                        Statsizeclass(1) = v
                        Statsizeclass(8) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(8))) / 6)
                        Statsizeclass(2) = yy
                        Statsizeclass(7) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(7) + Statsizeclass(8))) / 4)
                        Statsizeclass(3) = yy
                        Statsizeclass(6) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(6) + Statsizeclass(7) + Statsizeclass(8))) / 2)
                        Statsizeclass(4) = yy
                        Statsizeclass(5) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(4) + Statsizeclass(6) + Statsizeclass(7) + Statsizeclass(8))
                    Case 9
                        Statsizeclass(1) = v
                        Statsizeclass(9) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(9))) / 7)
                        Statsizeclass(2) = yy
                        Statsizeclass(8) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(8) + Statsizeclass(9))) / 5)
                        Statsizeclass(3) = yy
                        Statsizeclass(7) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(7) + Statsizeclass(8) + Statsizeclass(9))) / 3)
                        Statsizeclass(4) = yy
                        Statsizeclass(6) = yy
                        Statsizeclass(5) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(4) + Statsizeclass(6) + Statsizeclass(7) + Statsizeclass(8) + Statsizeclass(9))
                    Case 10
                        Statsizeclass(1) = v
                        Statsizeclass(10) = v
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(10))) / 8)
                        Statsizeclass(2) = yy
                        Statsizeclass(9) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(9) + Statsizeclass(10))) / 6)
                        Statsizeclass(3) = yy
                        Statsizeclass(8) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(8) + Statsizeclass(9) + Statsizeclass(10))) / 4)
                        Statsizeclass(4) = yy
                        Statsizeclass(7) = yy
                        yy = Int((NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(4) + Statsizeclass(7) + Statsizeclass(8) + Statsizeclass(9) + Statsizeclass(10))) / 2)
                        Statsizeclass(5) = yy
                        Statsizeclass(6) = NlignesStat - (Statsizeclass(1) + Statsizeclass(2) + Statsizeclass(3) + Statsizeclass(4) + Statsizeclass(5) + Statsizeclass(7) + Statsizeclass(8) + Statsizeclass(9) + Statsizeclass(10))
                End Select
        End Select


        ' Small row counts can make a size negative, for instance option 1 with two rows; such
        ' sizes are clamped to 0.
        For y = 1 To Nclas
            If Statsizeclass(y) < 0 Then Statsizeclass(y) = 0
        Next

        ' groupvaluetoclass(y) is the number of rows in the top y classes, which is the rank of
        ' the last row of class y in the descending order.
        groupvaluetoclass(1) = Statsizeclass(1)
        For yy = 2 To Nclas
            groupvaluetoclass(yy) = groupvaluetoclass(yy - 1) + Statsizeclass(yy)

        Next


        ' Born(Nclas − y) takes the value at that rank, the smallest value of the y-th class from
        ' the top. With the 5, 4, 5, 4, 5 split of 23 rows, Born(4), Born(3), Born(2) and Born(1)
        ' are the values ranked 5, 9, 14 and 18. AffecterClasse_2 puts a value equal to a bound in
        ' the class above, so the rank-5 value stays in the top class.
        For y = 1 To Nclas - 1
            value = groupvaluetoclass(y)
            Select Case y - 1
                Case 0 : Born(Nclas - 1) = VecteurCopie(value)
                Case 1 : Born(Nclas - 2) = VecteurCopie(value)
                Case 2 : Born(Nclas - 3) = VecteurCopie(value)
                Case 3 : Born(Nclas - 4) = VecteurCopie(value)
                Case 4 : Born(Nclas - 5) = VecteurCopie(value)
                Case 5 : Born(Nclas - 6) = VecteurCopie(value)
                Case 6 : Born(Nclas - 7) = VecteurCopie(value)
                Case 7 : Born(Nclas - 8) = VecteurCopie(value)
                Case 8 : Born(Nclas - 9) = VecteurCopie(value)
            End Select
        Next

        ' The outer bounds are the extremes: Born(0) is the smallest value, last after the
        ' reversal, and Born(Nclas) is the largest.
        Born(0) = VecteurCopie(NlignesStat)

        If UBound(VecteurCopie) > 0 Then
            Born(Nclas) = VecteurCopie(1) ' nb: les vecteurs sont remis dans l'ordre normal lors du tri
        Else
            Born(Nclas) = VecteurCopie(0)
        End If

        For y = 1 To Nclas - 1
            ' Statsizeclass(y) is the y-th class from the top, between Born(Nclas − y) and
            ' Born(Nclas + 1 − y). A class holding a single value becomes zero-width, which
            ' AffecterClasse_2 matches only on exact equality; not when the class under it holds a
            ' single value too, as that value would then lose its own lower bound.
            If Statsizeclass(y) = 1 And Statsizeclass(y + 1) <> 1 Then Born(Nclas + 1 - y) = Born(Nclas - y)
        Next


    End Sub

    ''' <summary>
    ''' Sets bounds at fixed multiples of the population standard deviation around the mean, with
    ''' Born(0) the minimum and Born(Nclas) the maximum. Only 3, 5, 7 and 9 classes have multiples
    ''' here; for any other Nclas this sub does not write the inner bounds.
    ''' </summary>
    Public Sub DiscretStandard(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)
        ' interval standard depuis moyenne : Centre , Moyenne -+ 0.35 , Moyenne -/+ 1.1, Moyenne -/+ 1.75

        Dim moy, ect, val, e, v As Double
        Dim Typeproj As String
        Dim nn, nn1 As Long
        Dim InstatAxes, InstatVariables As Long

        ' Single pass: mean = sum / n and variance = mean of squares − mean², dividing by n, not n
        ' − 1. A variance of 0 or below (all values equal, or rounding) gives a deviation of 0.
        moy = 0 : ect = 0
        For j = 1 To NlignesStat
            val = VecteurCopie(j)
            moy += val
            ect += val * val
        Next

        moy /= NlignesStat
        ect = ect / NlignesStat - moy * moy
        If ect > 0 Then ect = Math.Sqrt(ect) Else ect = 0
        ' VecteurCopie is ascending here, so element 1 is the minimum.
        If UBound(VecteurCopie) > 0 Then Born(0) = VecteurCopie(1) Else Born(0) = VecteurCopie(0)

        Typeproj = Fform1.ListBox1.SelectedItem
        'Verifie si on est sur une Analyse factorielle afin de centrer sur 0 ou sur la moyenne

        InstatAxes = InStr(1, Typeproj, "FAC", vbBinaryCompare)
        ' When the field name contains both "FAC" and "Coordonnées", the bounds are centred on 0
        ' instead of the mean.
        InstatVariables = InStr(1, Typeproj, "Coordonnées", vbBinaryCompare)

        ' Odd counts give a middle class that straddles the centre, with symmetric multiples on
        ' either side.
        Select Case Nclas

            Case 3
                If InstatAxes <> 0 And InstatVariables <> 0 Then
                    Born(1) = 0 - (ect) * 0.65
                    Born(2) = 0 + (ect) * 0.65
                    Born(3) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = moy - (ect) * 0.65
                    Born(2) = moy + (ect) * 0.65
                    Born(3) = VecteurCopie(NlignesStat)
                End If
            Case 5
                If InstatAxes <> 0 And InstatVariables <> 0 Then
                    Born(1) = 0 - (ect) * 1.5
                    Born(2) = 0 - (ect) * 0.5
                    Born(3) = 0 + (ect) * 0.5
                    Born(4) = 0 + (ect) * 1.5
                    Born(5) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = moy - (ect) * 1.5
                    Born(2) = moy - (ect) * 0.5
                    Born(3) = moy + (ect) * 0.5
                    Born(4) = moy + (ect) * 1.5
                    Born(5) = VecteurCopie(NlignesStat)
                End If
            Case 7
                If InstatAxes <> 0 And InstatVariables <> 0 Then
                    Born(1) = 0 - (ect) * 1.75
                    Born(2) = 0 - (ect) * 1.1
                    Born(3) = 0 - (ect) * 0.35
                    Born(4) = 0 + (ect) * 0.35
                    Born(5) = 0 + (ect) * 1.1
                    Born(6) = 0 + (ect) * 1.75
                    Born(7) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = moy - (ect) * 1.75
                    Born(2) = moy - (ect) * 1.1
                    Born(3) = moy - (ect) * 0.35
                    Born(4) = moy + (ect) * 0.35
                    Born(5) = moy + (ect) * 1.1
                    Born(6) = moy + (ect) * 1.75
                    Born(7) = VecteurCopie(NlignesStat)
                End If

            Case 9
                If InstatAxes <> 0 And InstatVariables <> 0 Then
                    Born(1) = 0 - (ect) * 1.95
                    Born(2) = 0 - (ect) * 1.5
                    Born(3) = 0 - (ect) * 0.7
                    Born(4) = 0 - (ect) * 0.25
                    Born(5) = 0 + (ect) * 0.25
                    Born(6) = 0 + (ect) * 0.7
                    Born(7) = 0 + (ect) * 1.5
                    Born(8) = 0 + (ect) * 1.95
                    Born(9) = VecteurCopie(NlignesStat)
                Else
                    Born(1) = moy - (ect) * 1.95
                    Born(2) = moy - (ect) * 1.5
                    Born(3) = moy - (ect) * 0.7
                    Born(4) = moy - (ect) * 0.25
                    Born(5) = moy + (ect) * 0.25
                    Born(6) = moy + (ect) * 0.7
                    Born(7) = moy + (ect) * 1.5
                    Born(8) = moy + (ect) * 1.95
                    Born(9) = VecteurCopie(NlignesStat)
                End If


        End Select


        ' corrige si necessaire buggs du centre
        For i = 1 To Nclas
            ' Forces the bounds to be non-decreasing by lifting any bound that falls below the
            ' previous one. For mean 10, deviation 2 and 3 classes, the inner bounds are 8.7 and
            ' 11.3; if the minimum is 9, Born(1) is lifted from 8.7 to 9, leaving class 1
            ' zero-width.
            If Born(i) < Born(i - 1) Then Born(i) = Born(i - 1)
        Next

    End Sub

    ''' <summary>
    ''' Jenks natural breaks by dynamic programming: it finds the split of the ordered values into
    ''' Nclas contiguous classes with the least total within-class sum of squared deviations. The
    ''' bounds come out ascending like those of the other methods, each inner bound being the
    ''' smallest value of the class above it.
    ''' </summary>
    Public Sub DiscretJenks(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long)

        ' Algo Gradative de Jenks
        ' Ref : http://www.geocodage.ign.fr/Articles/Discretjenks.htm
        ' VecteurCopie() doit être déjà rangé dans l'ordre
        Dim moy, ect, v, val, d As Double
        Dim e, e1, een, een1, ez, j, k, jj, jjj, jjjj, ic, ject1, mAcum As Double
        Dim jfin, ifin As Long
        Dim io As Long

        ' The number of classes must stay below the row count; otherwise, after a message, the
        ' spinner and Nclas are lowered to NlignesStat − 1. With 4 rows, a request for 5 classes
        ' becomes 3.
        If Fform1.NumericUpDown1.Value > NlignesStat - 1 Then
            Dim Titre As String = RechercheResource("T0866") + vbNewLine 'Erreur : Valeur Impossible
            Titre = Titre + RechercheResource("T0867") + vbNewLine + vbNewLine ' Nombre de classes supérieur au nombre de lignes.
            Titre = Titre + RechercheResource("T0868") + NlignesStat.ToString + RechercheResource("T0869") + Str(NlignesStat - 1) + "."
            MsgBox(Titre, vbInformation, "Rennodex")

            Fform1.NumericUpDown1.Value = NlignesStat - 1
            Nclas = NlignesStat - 1
            Application.DoEvents()
        End If


        ' With no rows, every bound is set to 0 and the sub returns.
        If NlignesStat <= 0 Then
            For ig = 0 To Nclas : Born(ig) = 0 : Next : Exit Sub
        End If

        ' ImatClasses(i, k) holds the least total squared deviation found for the first i values
        ' in k classes, and matD(i, k) holds the index where the last of those k classes starts.
        ' The second dimension of 10 caps Nclas at 10.
        Dim ImatClasses(NlignesStat, 10), matD(NlignesStat, 10) As Double
        Dim Poids(NlignesStat) As Double

        Array.Reverse(VecteurCopie, 1, CInt(NlignesStat)) ' remet dans l'ordre decroissant
        For ii = 1 To NlignesStat
            ' Every weight is 1, so ez below is simply the length of the segment.
            Poids(ii) = 1
        Next
        ' One value in any number of classes costs 0; longer prefixes start at 10^99, so the first
        ' real candidate replaces them.
        For io = 1 To Nclas
            matD(1, io) = 1 : ImatClasses(1, io) = 0
            For il = 2 To NlignesStat
                ImatClasses(il, io) = 10 ^ 99

            Next
        Next

        ' For each prefix 1..il, the inner loop grows the last class backwards from il to 1,
        ' keeping running sums of x², x and weight. ject1 is that segment's squared deviation, and
        ' each k ≥ 2 tries it on top of the best (k − 1)-class split of the values before it.
        For il = 2 To NlignesStat
            v = 0 : e = 0 : ez = 0
            For j = 1 To il
                jjjj = il - j + 1
                val = VecteurCopie(jjjj)
                e += val * val * Poids(jjjj)
                v += val * Poids(jjjj)
                ez += Poids(jjjj)
                ' Sum of squared deviations from the sums: Σx² − (Σx)² / n. For the values 2 and
                ' 1: 5 − 9 / 2 = 0.5.
                ject1 = e - v * v / ez
                mAcum = jjjj - 1
                If mAcum <> 0 Then
                    For io = 1 To Nclas
                        If io <> 1 Then
                            If (ImatClasses(il, io) >= ject1 + ImatClasses(mAcum, io - 1)) Then
                                matD(il, io) = jjjj
                                ImatClasses(il, io) = ject1 + ImatClasses(mAcum, io - 1)
                            End If
                        End If
                        If io - 1 = 0 Then
                            ImatClasses(mAcum, io - 1) = 0
                        End If
                    Next
                End If
            Next
            ' After the inner loop the segment covers the whole prefix, so ject1 is the one-class
            ' cost of values 1..il.
            matD(il, 1) = 1
            ImatClasses(il, 1) = ject1
        Next
        'Construction des classes
        ifin = Nclas
        ' Walks back from the whole list: matD gives where class ic starts, the value just before
        ' that start (the smallest of the class above, in descending order) becomes the bound, and
        ' the search resumes on the part before it. For ascending 1, 2, 10, 11 in 2 classes, the
        ' descending list is 11, 10, 2, 1; the best split costs 0.5 + 0.5 = 1 with the lower class
        ' starting at index 3, so the bound is 10.
        jfin = NlignesStat + 1
        For jj = 1 To Nclas
            ic = ifin - jj + 1
            jjj = jfin - 1
            If jjj > 0 Then
                jfin = matD(jjj, ic)
                Born(ic - 1) = VecteurCopie(jfin - 1)
            Else
                Exit Sub
            End If
        Next
        ' The ends are set to the smallest and largest values, then the bounds are reversed into
        ' ascending order; in the example Born goes from 11, 10, 1 to 1, 10, 11.
        Born(Nclas) = VecteurCopie(NlignesStat)
        Born(0) = VecteurCopie(1)
        Array.Reverse(Born, 0, Nclas + 1) ' remet dans l'ordre decroissant

    End Sub

    ''' <summary>
    ''' Returns the 1–20 index of the checked colour-range radio button, or 0 when none of the
    ''' twenty is checked. GammeCouleurNumeroBtn uses the same numbering in reverse, so the two
    ''' lists must be changed together.
    ''' </summary>
    Private Function NumeroBtnGammeCouleur() As Integer
        ' retourne Id bouton selectionné parmi les gammes de couleur 
        If Fform1.RadioButton35.Checked = True Then NumeroBtnGammeCouleur = 1
        If Fform1.RadioButton59.Checked = True Then NumeroBtnGammeCouleur = 2
        If Fform1.RadioButton56.Checked = True Then NumeroBtnGammeCouleur = 3
        If Fform1.RadioButton55.Checked = True Then NumeroBtnGammeCouleur = 4
        If Fform1.RadioButton60.Checked = True Then NumeroBtnGammeCouleur = 5
        If Fform1.RadioButton29.Checked = True Then NumeroBtnGammeCouleur = 6
        If Fform1.RadioButton36.Checked = True Then NumeroBtnGammeCouleur = 7
        If Fform1.RadioButton31.Checked = True Then NumeroBtnGammeCouleur = 8
        If Fform1.RadioButton33.Checked = True Then NumeroBtnGammeCouleur = 9
        If Fform1.RadioButton34.Checked = True Then NumeroBtnGammeCouleur = 10
        If Fform1.RadioButton58.Checked = True Then NumeroBtnGammeCouleur = 11
        If Fform1.RadioButton62.Checked = True Then NumeroBtnGammeCouleur = 12
        If Fform1.RadioButton61.Checked = True Then NumeroBtnGammeCouleur = 13
        If Fform1.RadioButton63.Checked = True Then NumeroBtnGammeCouleur = 14
        If Fform1.RadioButton57.Checked = True Then NumeroBtnGammeCouleur = 15
        If Fform1.RadioButton28.Checked = True Then NumeroBtnGammeCouleur = 16
        If Fform1.RadioButton30.Checked = True Then NumeroBtnGammeCouleur = 17
        If Fform1.RadioButton32.Checked = True Then NumeroBtnGammeCouleur = 18
        If Fform1.RadioButton27.Checked = True Then NumeroBtnGammeCouleur = 19
        If Fform1.RadioButton64.Checked = True Then NumeroBtnGammeCouleur = 20

    End Function
    ''' <summary>
    ''' Checks the radio button that NumeroBtnGammeCouleur numbers BtnNum; a number outside 1..20
    ''' changes nothing.
    ''' </summary>
    Private Sub GammeCouleurNumeroBtn(ByVal BtnNum As Integer)
        ' Selectionne le bouton correspondant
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
    ''' When CheckBox2 is checked, moves one inner bound onto the threshold typed in TextBox6, so
    ''' that no class straddles it, and switches the colour range to RadioButton30's. When nothing
    ''' moves, or the box is unchecked, it restores the range saved before the switch. ChangeCouleur
    ''' (1 while switched) and OldGammeCouleur (the saved index) carry that state between calls.
    ''' </summary>
    Public Sub BorneZeroArbitraire()
        'gere les couleurs negatives et positives, non opérationnel pour le champ SurfOkm2 (pb avec SecteurSuperficie jointe : 0 m2 !)
        Dim Tst As Integer = 0, compt As Long, Valoss As Double
        ' Val of an empty or non-numeric box gives 0.
        Valoss = Val(Fform1.TextBox6.Text)
        Dim Obs, ValeurRef As String
        Dim lng1 As Long
        Obs = Fform1.ListBox1.SelectedItem.ToString
        ' For a field whose upper-cased name contains DENSI or DICHT, the threshold is compared on
        ' a natural-log scale. A threshold of 0 or below then becomes −Infinity or NaN, and no
        ' class qualifies below.
        ValeurRef = "DENSI"
        lng1 = InStr(1, UCase(Obs), ValeurRef, vbBinaryCompare)
        If lng1 = 0 Then ValeurRef = "DICHT"     ' Allemand
        lng1 = InStr(1, UCase(Obs), ValeurRef, vbBinaryCompare)
        If lng1 > 0 Then
            Valoss = Math.Log(Valoss)
        End If
        Dim GammeCouleurNumBouton As Integer
        If Fform1.CheckBox2.Checked = True Then
            For compt = 1 To Nclas
                ' Only a class with the threshold strictly inside it qualifies; a bound already
                ' equal to the threshold leaves Tst at 0. The absolute sizes of the two bounds and
                ' the class position choose which bound moves; for Nclas ≥ 2 it is an inner bound,
                ' so the data range is kept. Example: Born = −10, −2, 5, 20 with threshold 0:
                ' class 2 qualifies, |5| > |−2| and compt = 2 < Nclas, so Born(2) becomes 0.
                If Born(compt) > Valoss And Born(compt - 1) < Valoss Then
                    If Math.Abs(Born(compt)) > Math.Abs(Born(compt - 1)) Then
                        If compt - 1 > 1 OrElse (compt = Nclas AndAlso compt - 1 > 0) Then
                            If Born(compt - 1) <> Valoss Then Born(compt - 1) = Valoss : Tst = 1
                        Else
                            If Born(compt) <> Valoss Then Born(compt) = Valoss : Tst = 1
                        End If
                    Else
                        If compt < Nclas Then
                            If Born(compt) <> Valoss Then Born(compt) = Valoss : Tst = 1
                        Else
                            If Born(compt - 1) <> Valoss Then Born(compt - 1) = Valoss : Tst = 1
                        End If
                    End If
                End If
            Next
            If Tst = 1 Then
                GammeCouleur = NumeroBtnGammeCouleur()      ' Index du bouton couleur selectione dans onglet couleur
                If ChangeCouleur = 0 Then
                    ' RadioButton30, the range this sub switches to, has index 17 in
                    ' NumeroBtnGammeCouleur, so 17 (like 19 and 20) is not saved here as the range
                    ' to restore. The saved choice is taken only on the first switch, while
                    ' ChangeCouleur is still 0.
                    If GammeCouleur <> 17 AndAlso GammeCouleur <> 19 AndAlso GammeCouleur <> 20 Then
                        OldGammeCouleur = GammeCouleur
                    End If
                End If
                If GammeCouleur <> 17 AndAlso GammeCouleur <> 19 AndAlso GammeCouleur <> 20 Then
                    Fform1.TabControl1.SelectTab(2)     ' affiche l'onglet couleur
                    Fform1.RadioButton30.Checked = True ' Cocher le bouton "Rouge et vert"
                End If
                Fform1.CheckBox1.Hide()
                ChangeCouleur = 1
                GammeCouleur = NumeroBtnGammeCouleur()      ' Index du bouton couleur selectione dans onglet couleur
            Else
                ' No bound moved this time: if an earlier call had switched ranges, the saved
                ' range is shown and checked again and CheckBox1 returns.
                If ChangeCouleur = 1 Then
                    AfficherOngletCouleur(OldGammeCouleur)
                    GammeCouleurNumeroBtn(OldGammeCouleur)   ' rappelle le  bouton qui etait selectione
                    Fform1.CheckBox1.Show()
                    ChangeCouleur = 0
                End If
            End If
        Else
            ' With the box unchecked, any saved range is restored and forgotten, and the switch
            ' state is cleared.
            If OldGammeCouleur <> 0 Then
                AfficherOngletCouleur(OldGammeCouleur)
                GammeCouleurNumeroBtn(OldGammeCouleur)   ' rappelle le  bouton qui etait selectione
                OldGammeCouleur = 0 ' Reset variable
            End If
            ChangeCouleur = 0
            Fform1.CheckBox1.Show()
        End If
Suite6:
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Greys the seven method buttons and colours the current one blue. Types 3 and 4 are crossed:
    ''' 4 lights Button16 and 3 lights Button17.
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
        Application.DoEvents() ' rafraichissement
    End Sub
    ''' <summary>
    ''' Zeroes the count of class 0 and, for classes 1..Nclas, the counts, sums and histogram
    ''' counts. Min and max start at ±10^99 so the first value replaces them, and a class that
    ''' receives no value keeps them. The arrays must already hold at least Nclas + 1 slots.
    ''' </summary>
    Public Sub StatistiquesParClasseInitialiser()


        Dim j As Long
        Effectifs(0) = 0
        For j = 1 To Nclas
            Effectifs(j) = 0 ' = 0 permet de differencier les classes correspondant a une valeurstat = 0 des classes "manquantes"
            Moyennes(j) = 0 : EcartTypes(j) = 0
            Minimas(j) = 10 ^ 99 : Maximas(j) = -10 ^ 99
            EffectifsHistogramme(j) = 0
        Next
        HistogrammeEffectifsParClasses()
    End Sub
    ''' <summary>
    ''' Adds one value to its class's count, sum, sum of squares, minimum and maximum; class 0 only
    ''' counts. Discret_Initialiser turns the sums into mean and deviation afterwards.
    ''' </summary>
    Public Sub StatistiquesParClasses(ByVal ClasseEnCours As Integer, ByVal ValeurEnCours As Double)
        If ClasseEnCours = 0 Then '  valeur manquante
            Effectifs(0) += 1
        Else
            Effectifs(ClasseEnCours) += 1
            Moyennes(ClasseEnCours) += ValeurEnCours
            EcartTypes(ClasseEnCours) += ValeurEnCours * ValeurEnCours
            Minimas(ClasseEnCours) = Math.Min(Minimas(ClasseEnCours), ValeurEnCours)
            Maximas(ClasseEnCours) = Math.Max(Maximas(ClasseEnCours), ValeurEnCours)
        End If
    End Sub
    ''' <summary>
    ''' Classes every choropleth item by ValeurStatChoro against the current Born and stores the
    ''' result in ClasseStatCouleur.
    ''' </summary>
    Public Sub AffecterClasse_1()
        Dim ClasseEnCours, j As Integer

        For j = 1 To UBound(CarteChoro)
            With CarteChoro(j)
                AffecterClasse_2(ClasseEnCours, .ValeurStatChoro)
                CarteChoro(j).ClasseStatCouleur = ClasseEnCours
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns in ClasseEnCours the class 1..Nclas whose bounds contain the value, or 0 for the
    ''' −10^99 missing marker and for values outside Born(0)..Born(Nclas). A value equal to a bound
    ''' goes to the class above it, except the maximum, which stays in class Nclas.
    ''' </summary>
    Public Sub AffecterClasse_2(ByRef ClasseEnCours As Integer, ByVal ValeurEnCours As Double)

        'affectation d'une valeur statistique a une classe dont on a les bornes
        Dim Valeur As Double, j As Integer

        Valeur = ValeurEnCours
        If Valeur = -10 ^ 99 Then ClasseEnCours = 0 : Exit Sub
        If Valeur < Born(0) Then ClasseEnCours = 0 : Exit Sub
        If Valeur > Born(Nclas) Then ClasseEnCours = 0 : Exit Sub
        If Valeur = Born(Nclas) Then ClasseEnCours = Nclas : Exit Sub ' cas particulier valeur= => Dernier

        ' Scans from the bottom for the first j with Born(j) ≤ value < Born(j + 1); a zero-width
        ' class (equal bounds) takes only a value equal to that bound. With Born = 0, 10, 10, 20:
        ' 5 goes to class 1, 10 to class 2 and 15 to class 3.
        For j = 0 To Nclas - 1 ' cas general pour les autres
            If ValeurEnCours >= Born(j) Then
                If Born(j) = Born(j + 1) Then
                    If ValeurEnCours = Born(j) Then ClasseEnCours = j + 1 : Exit Sub 'cas particulier discret pb 50%
                Else
                    If ValeurEnCours < Born(j + 1) Then ClasseEnCours = j + 1 : Exit Sub
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same classing for circle maps. The colour value is stored as text and read with Val, so text
    ''' that does not start with a number is classed as the value 0.
    ''' </summary>
    Public Sub AffecterClasseCerclesColores_1()
        Dim ClasseEnCours, j As Integer

        For j = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(j)
                AffecterClasse_2(ClasseEnCours, Val(.ValeurStatCouleur))
                CarteEnCercles(j).ClasseStatCouleur = ClasseEnCours
            End With
        Next
    End Sub
    ''' <summary>
    ''' Copies the circles' ValeurStatCouleur values into VecteurCopie(1..NlignesStat), sorted
    ''' ascending, and counts the rest in nManquantesDansCopieVariable.
    ''' </summary>
    Public Sub CopierVariableCerclesColores(ByVal NumVarSelect As Integer, ByRef VecteurCopie() As Double, ByRef NlignesStat As Long)
        Dim NVar As Long, Valeurnum As Double, Valeurstr, Valeur2 As String
        Dim i1, i2, nn As Integer
        Dim r1, r2, r As Double

        nManquantesDansCopieVariable = 0
        NlignesStat = 0

        ' copie la variable selectionnee 
        nn = UBound(CarteEnCercles)
        ReDim VecteurCopie(nn)
        For NVar = 1 To nn

            With CarteEnCercles(NVar)
                Valeurstr = .ValeurStatCouleur
                Valeurnum = Val(Valeurstr)
                ' With CheckBox35 checked, a zero becomes the −10^99 missing marker; because Val
                ' gives 0 for text that does not start with a number, such text is dropped too.
                ' Otherwise only a value equal to the marker counts as missing.
                If Fform1.CheckBox35.Checked = True AndAlso Valeurnum = 0 Then Valeurnum = -10 ^ 99
                If Valeurnum <> -10 ^ 99 Then
                    NlignesStat += 1
                    VecteurCopie(NlignesStat) = Valeurnum
                Else
                    nManquantesDansCopieVariable += 1
                End If
            End With
        Next
        ' Array.Sort(array, 1, n) orders positions 1..n and leaves slot 0 at zero.
        ReDim Preserve VecteurCopie(NlignesStat)
        i2 = NlignesStat : Array.Sort(VecteurCopie, 1, i2)


    End Sub
    ''' <summary>
    ''' Same copy for the column of TabloStat selected by NumVarSelect; it also sets the global
    ''' nPolygones to the table's upper bound.
    ''' </summary>
    Public Sub CopierVariable(ByVal NumVarSelect As Integer, ByRef VecteurCopie() As Double, ByRef NlignesStat As Long)
        Dim NVar As Long, Valeurnum As Double, Valeurstr, Valeur2 As String
        Dim i1, i2, nn As Integer
        Dim r1, r2, r As Double

        nManquantesDansCopieVariable = 0
        NlignesStat = 0
        ' copie la variable selectionnee
        nPolygones = UBound(TabloStat)
        ReDim VecteurCopie(nPolygones)
        For NVar = 1 To nPolygones

            With TabloStat(NVar)
                Valeurstr = .ValeurStat(NumVarSelect)
                Valeurnum = Val(Valeurstr)
                If Fform1.CheckBox35.Checked = True AndAlso Valeurnum = 0 Then Valeurnum = -10 ^ 99
                If Valeurnum <> -10 ^ 99 Then
                    NlignesStat += 1
                    VecteurCopie(NlignesStat) = Valeurnum
                Else
                    nManquantesDansCopieVariable += 1
                End If
            End With
        Next

        ReDim Preserve VecteurCopie(NlignesStat)
        i2 = NlignesStat : Array.Sort(VecteurCopie, 1, i2)

    End Sub
    ''' <summary>
    ''' Same classing for line maps, reading ValeurStatCouleur with Val.
    ''' </summary>
    Public Sub AffecterClasseLignesColorees_1()
        Dim ClasseEnCours, j As Integer

        For j = 1 To UBound(CarteEnLignes)
            With CarteEnLignes(j)
                AffecterClasse_2(ClasseEnCours, Val(.ValeurStatCouleur))
                CarteEnLignes(j).ClasseStatCouleur = ClasseEnCours
            End With
        Next
    End Sub

End Module
