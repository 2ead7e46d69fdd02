Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports System.Math

Partial Module TraceCarte

    Public Sub IdentiteEcrireTexte()
        'utilisé par 14d_AI_RayonnerCarteraster
        'et par VersEpsImage (pour réserver la place)
        '2018 déplacé de 9_Dessin

        Fform1.GroupBox26.BringToFront()

        ' The footer is right- and bottom-aligned to this box. For a 1000 px wide form it ends
        ' at x = 730.
        Dim fnLargeur As Integer = Fform1.Width * 0.73
        Dim fnHauteur As Integer = Fform1.Height - 130
        Dim hFontSize As Long
        If YaAffichageMultiple = False Then
            hFontSize = 10
        Else
            hFontSize = 8
            fnLargeur = (Fform1.Width - Fform1.GroupBox3.Width) * 0.48
            fnHauteur = (Fform1.Height - 10) * 0.45
        End If

        ' This runs after the multiple-display sizing, so the taller height for these map
        ' types applies in both modes.
        If TypeCarteEnCours = "Lissages" OrElse TypeCarteEnCours = "Huff" Then
            fnHauteur = Fform1.Height - 90
        End If
        ' The size is in pixels, so hFontSize is also the line step used to stack the captions
        ' upward.
        Dim hFont As Font = New Font("Arial", hFontSize, FontStyle.Regular, GraphicsUnit.Pixel)

        ' ".MeasureString" renvoie les dimensions du texte
        ' Create a SolidBrush and sets its color to be used to draw the rectangle.
        Dim hBrush As Object = New SolidBrush(Color.Black)
        Dim hFormat As Object
        Dim MonTEXTE As String = ""
        Dim fgLargeurMesure As Int64
        Dim fgX As Integer
        Dim fgY As Integer

        '1/ AFFICHAGE NOM DU LOGICIEL 
        MonTEXTE = RechercheResource("R256") & " * " & DateTime.Now() & " * http://www.thematic-maps.example"

        hFormat = AffichageCarte.MeasureString(MonTEXTE, hFont, fgLargeurMesure)
        'taille disponible pour l'affichage
        fgX = fnLargeur - hFormat.width - 2
        fgY = fnHauteur - 15
        AffichageCarte.DrawString(MonTEXTE, hFont, hBrush, fgX, fgY)

        'ligne 1
        MonTEXTE = Fform1.TextBox9.Text
        If Len(MonTEXTE) > 0 Then
            hFormat = AffichageCarte.MeasureString(MonTEXTE, hFont, fgLargeurMesure)
            fgX = fnLargeur - hFormat.width - 2
            fgY = fgY - hFontSize
            AffichageCarte.DrawString(MonTEXTE, hFont, hBrush, fgX, fgY)
        End If

        'ligne 2
        MonTEXTE = Fform1.TextBox8.Text
        If Len(MonTEXTE) > 0 Then
            hFormat = AffichageCarte.MeasureString(MonTEXTE, hFont, fgLargeurMesure)
            fgX = fnLargeur - hFormat.width - 2
            fgY = fgY - hFontSize
            AffichageCarte.DrawString(MonTEXTE, hFont, hBrush, fgX, fgY)
        End If

        'ligne 3
        MonTEXTE = Fform1.TextBox7.Text
        If Len(MonTEXTE) > 0 Then
            hFormat = AffichageCarte.MeasureString(MonTEXTE, hFont, fgLargeurMesure)
            fgX = fnLargeur - hFormat.width - 2
            fgY = fgY - hFontSize
            AffichageCarte.DrawString(MonTEXTE, hFont, hBrush, fgX, fgY)
        End If
        hFont.Dispose()
        hBrush.Dispose()
    End Sub

    Public Sub LibererFichierMetafile(MetaFichier As Metafile)
        'utilisé par 14d_AI_RayonnerCarteraster

        If MetaFichier IsNot Nothing Then
            MetaFichier.Dispose()
            ' The parameter is passed ByVal, so this clears only the local copy. The caller's
            ' variable still refers to the disposed metafile.
            MetaFichier = Nothing
            Fform1.Text = RechercheResource("R238")
            ' The R238 title is held for a pause only in single display. In multiple display
            ' it is replaced at once.
            If YaAffichageMultiple = False Then Temporiser(1)
            Fform1.Text = "Rennodex"
        End If
    End Sub

    Private Sub C15a_LignesLancer(TypeAffichage As String, kNiveau As Int64)

        Fform1.GroupBox14.Text = RechercheResource("R210")
        Fform1.Label6.Text = RechercheResource("R211")
        Fform1.Label10.Text = RechercheResource("R212")
        Fform1.Label12.Text = RechercheResource("R213")
        Fform1.CheckBox21.Hide()
        Fform1.TextBox12.Hide()
        Fform1.Button43.Hide()
        Fform1.Panel46.Hide()
        Fform1.Label11.Hide()
        Fform1.Panel8.Hide()

        ' kNiveau 2 or 3 keeps the existing line tables, and 3 also keeps the calibration. Any
        ' other value rebuilds both before drawing.
        Select Case kNiveau
            Case 2, 3
            Case Else
                ' 2. On crée les tableaux d'affichage et la légende
                C15b_LignesDefinir(TypeAffichage)
        End Select

        Select Case kNiveau
            Case 3
            Case Else
                ' 3. on calibre l'affichage
                C15c_LignesCalibrer()
        End Select

        '2016/ 4. on trace les lignes:
        'on trace les lignes d'abord sur une fenêtre bitmap cachée
        'Si besoin, dans l'affichage multiple, on creera une legende
        If YaAffichageMultiple = True Then
            'cette ligne crée une image dans une fenêtre non affichée
            C15d_LignesTracer("MetaFile")
        End If

        C15d_LignesTracer(TypeAffichage)

        If HabillageCalqueSurfaceRecherche() = True Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If

        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.MenuItem23.Enabled = False
        Fform1.Button1.Enabled = True
        Fform1.Panel10.Show()
    End Sub

    Private Sub C15b_LignesDefinir(TypeAffichage As String)
        'on sauvegarde le type de carte en cours avant conversion en text box
        Dim fgSauvetypeCarte As String = TypeCarteEnCours
        Dim fgNLigne As Int64 = FondAI(CalqueCarteLigne).NumUnitesCalqueAI
        ' The array is sized for every unit, but only matched units are packed from index 1 to
        ' Effectif. Later slots keep default values.
        ReDim CarteEnLignes(fgNLigne)
        Dim Effectif As Int64 = 0
        Dim Compteurs0 As Long = 0, fnMaxAbs As Double = -1.0E+99
        Dim fnSigne As Double
        Dim fnMax As Object = 0
        Dim iStep As Long
        Dim i As Int64

        '01 : récupération des valeurs et écritures dans le tableau des lignes
        With FondAI(CalqueCarteLigne)
            For iStep = 1 To fgNLigne
                With .DataCalque(iStep)
                    If .Stat.Matched = 1 Then
                        Effectif = Effectif + 1
                        'ces données ont été récupérées par Lire fichier de valeurs
                        ' et stockées dans FondAI (data de fond d'affichage)
                        CarteEnLignes(Effectif).IdenLigne = .Iden
                        CarteEnLignes(Effectif).NomLigne = .Stat.Nom
                        '2013 : NbPointsFond a été transformé en Coordai
                        Dim NbCoordAI As Int64 = .NumCoordAI
                        CarteEnLignes(Effectif).NumCoordAI = NbCoordAI
                        ' Source coordinates start at 1, while the line arrays start at 0,
                        ' hence the i - 1 shift.
                        ReDim CarteEnLignes(Effectif).CoordLigneAI(NbCoordAI - 1)
                        ReDim CarteEnLignes(Effectif).CoordLigneEcran(NbCoordAI - 1)
                        For i = 1 To NbCoordAI
                            CarteEnLignes(Effectif).CoordLigneAI(i - 1) = .CoordAI(i)
                            CarteEnLignes(Effectif).CoordLigneEcran(i - 1) = .CoordEcran(i)
                        Next

                        ' Val returns 0 for text that does not start with a number. Zero
                        ' counts as positive.
                        fnSigne = Val(.Stat.ValeurStat(NumVarSelectCercle)) 'cette fonction renvoie un DOUBLE
                        'attention des fois ce sont des valeurs négatives
                        CarteEnLignes(Effectif).ValeurStatPositive = False
                        If fnSigne >= 0 Then
                            CarteEnLignes(Effectif).ValeurStatPositive = True
                        Else
                            CarteEnLignes(Effectif).ValeurStatPositive = False
                        End If
                        CarteEnLignes(Effectif).ValeurStatLigneAbs = Abs(fnSigne)
                        CarteEnLignes(Effectif).ValeurStatLigneSignee = fnSigne
                        '2014 : var invariable?
                        If NumVarSelectCouleur > 0 Then
                            CarteEnLignes(Effectif).ValeurStatCouleur = .Stat.ValeurStat(NumVarSelectCouleur)
                        Else
                            CarteEnLignes(Effectif).ValeurStatCouleur = ""
                        End If
                        CarteEnLignes(Effectif).ValeurStatPoids = ""
                        ' This replaces the name taken from .Stat.Nom above.
                        CarteEnLignes(Effectif).NomLigne = .Nom
                        If CarteEnLignes(Effectif).ValeurStatLigneAbs = 0 Then
                            Compteurs0 = Compteurs0 + 1
                        End If
                    End If
                End With
            Next
        End With

        '03 : sort
        Dim tableauAbs(Effectif) As Double
        'on remplit le tableau avec les valeurs absolues
        For iStep = 1 To Effectif
            tableauAbs(iStep) = CarteEnLignes(iStep).ValeurStatLigneAbs
        Next
        'on trie par rapport aux valeurs absolues
        Array.Sort(tableauAbs, CarteEnLignes, 1, CInt(Effectif))

        '1. est ce que l'utilisateur a modifié le ratio?
        If Fform1.NumericUpDown3.Value <> 1 Then EpaisseurLigneEnCours = Convert.ToInt64(Fform1.NumericUpDown3.Value)

        'Valeurs MIN et MAX
        If Effectif <= 1 OrElse tableauAbs(1) = tableauAbs(Effectif) Then
            ' ratio = 1
            Fform1.NumericUpDown3.Value = 1
            YaEpaisseurLigneConstante = True
        Else
            '2. sinon, remet à la valeur par defaut (la var est dans une commande séparée)
            '2022
            Fform1.NumericUpDown3.Value = EpaisseurLigneEnCours
            YaEpaisseurLigneConstante = False
        End If

        fnMax = 0
        Dim fnoLigne As Long = 0
        For iStep = 1 To Effectif

            With CarteEnLignes(iStep)

                fnMaxAbs = Max(fnMaxAbs, CarteEnLignes(iStep).ValeurStatLigneAbs)

                ' fnMax ends equal to Effectif, the highest rank. fnoLigne is the rank of the
                ' first line with a non-zero value.
                fnMax = fnMax + 1

                If fnoLigne = 0 Then
                    If .ValeurStatLigneAbs > 0 Then
                        fnoLigne = iStep
                    End If
                End If
            End With
        Next

        '2. si en numériques
        Dim valeurmax As String = Str(Math.Round(fnMaxAbs, 0))
        Dim dtitre As String = ""
        dtitre = RechercheResource("R145") & valeurmax

        Fform1.Label5.Text = dtitre
        Fform1.Label5.Show()

        '2. Sur la barre de défilement on bloque à 0
        TypeCarteEnCours = "Rien"
        '=> empeche de regenerer des calculs
        '2. on bloque les visibles

        Dim CTR As Object = Fform1.Panel7.Controls
        Dim oControl As Object
        For Each oControl In CTR

            oControl.visible = True

        Next

        'Controle sur comparer les cartes
        Dim ComparerCartes As Int32 = 1
        ' ComparerCartes picks the column, 1 to 5, of stored legend settings to use.
        If YaAffichageMultiple Then
            If Fform1.RadioButton44.Checked Then ComparerCartes = 2
            If Fform1.RadioButton45.Checked Then ComparerCartes = 3
            If Fform1.RadioButton46.Checked Then ComparerCartes = 4
            If Fform1.RadioButton47.Checked Then ComparerCartes = 5
        End If

        '2022/ 1. réglage des cases à cocher
        Dim NumTextBox As Int64 = 0
        For Each oControl In CTR
            If oControl.GetType().Name = "CheckBox" Then
                ' Check boxes are numbered in the order of Panel7.Controls, matching the rows
                ' of CheckCerclesLegende.
                NumTextBox = NumTextBox + 1
                If CheckCerclesLegende(NumTextBox, ComparerCartes) = 1 Then
                    oControl.checkstate = CheckState.Checked
                Else
                    oControl.checkstate = CheckState.Unchecked
                End If
            End If
        Next

        '2. Sur la barre de défilement
        Dim StepDefilement As Integer = 17
        NumTextBox = 0
        For Each oControl In CTR
            If oControl.GetType().Name = "NumericUpDown" Then
                NumTextBox = NumTextBox + 1
                ' The limits are set before the value, so a value must lie between 1 and the
                ' line count. A stored value of -1 means none, and the default is kept.
                oControl.minimum = 1
                oControl.maximum = fnMax
                Select Case StepDefilement
                    Case 16
                        ' The defaults are ranks. With 50 lines they are 50, 49, 40, 35, 25
                        ' and the first non-zero rank.
                        oControl.value = fnMax
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case 13
                        oControl.value = Max(1L, CLng(fnMax) - 1)
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case 10
                        oControl.value = Max(1L, CLng(Int(fnMax * 0.8)))
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case 7
                        oControl.value = Max(1L, CLng(Int(fnMax * 0.7)))
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case 4
                        oControl.value = Max(1L, CLng(Int(fnMax * 0.5)))
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case 1
                        oControl.value = Max(1L, fnoLigne)
                        If CheckValeursCerclesLegende(NumTextBox, ComparerCartes) <> -1 Then
                            oControl.value = CheckValeursCerclesLegende(NumTextBox, ComparerCartes)
                        End If
                    Case Else
                        'rien
                End Select
            End If

            StepDefilement = StepDefilement - 1
        Next

        'fin patch anti destruction, on retourne au type de carte sauvegardé
        TypeCarteEnCours = fgSauvetypeCarte

    End Sub

    Private Sub C15c_LignesCalibrer()
        'nécessaire pour calibrer trace ligne et ecrire le titre

        '2017/ on cache également la legende multiple
        Fform1.Panel47.Hide()

        'on dimensionne l'affichage en fonction de l'ampleur max

        Dim fnNLignes As Int64 = UBound(CarteEnLignes)
        Dim MaxValeur As Double = -1.0E+99
        Dim iStep As Int64
        For iStep = 1 To fnNLignes
            With CarteEnLignes(iStep)
                'On ecarte les bouts de lignes qui ne bougent pas
                If (.ValeurStatLigneSignee <> -1.0E+99) Then
                    MaxValeur = Max(MaxValeur, .ValeurStatLigneAbs)
                End If
            End With
        Next iStep

        'calcul du facteur d'ajustement entre valeur stat et épaisseur affichée
        Dim EpaisseurMaxArray As Double = CDbl(Fform1.NumericUpDown3.Value)
        If Fform1.CheckBox22.CheckState = CheckState.Unchecked Then
            ' par defaut
            MaxValeur = MaxValeur
        Else
            'on a choisi une valeur max differente 
            MaxValeur = Val(Fform1.TextBox13.Text)
        End If

        Dim Ratio_ValeursStat_Epaisseur As Double
        If MaxValeur > 0 Then
            ' For example, a thickness of 10 and a maximum of 200 give a ratio of 0.05, so a
            ' value of 50 is drawn 2.5 px wide.
            Ratio_ValeursStat_Epaisseur = EpaisseurMaxArray / (MaxValeur)
        ElseIf MaxValeur < 0 Then
            Ratio_ValeursStat_Epaisseur = 1 / (MaxValeur)
        End If

        ' pour chaque ligne, on calcule l'épaisseur à l'écran
        For iStep = 1 To fnNLignes
            With CarteEnLignes(iStep)
                Dim AffichageEpaisseurEcran As Double = .ValeurStatLigneAbs * Ratio_ValeursStat_Epaisseur

                'ces éléments sont utilisés par l'affichage

                Dim AffichageEpaisseurArray As Integer

                Select Case AffichageEpaisseurArray
                    Case 0
                        .EpaisseurLigneEcran = AffichageEpaisseurEcran
                    Case 1
                        .EpaisseurLigneEcran = 1
                End Select
                ' The thickness for the AI export is the screen thickness scaled by
                ' Facteur_AI_EcranX.
                .EpaisseurLigneAI = .EpaisseurLigneEcran * Facteur_AI_EcranX
            End With
        Next iStep

    End Sub

End Module
