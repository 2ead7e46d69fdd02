Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Partial Module TraceCarte

#Region "C2 Choropleth"

#Region "C2c ChoroplethNominaleSurface"

    Private Sub C2c_ChoroNominaleLegende(ByVal TypeAffichage As String)
        '---------------------------------------------------------
        'Tracer la legende ds la carte
        '---------------------------------------------------------
        Dim texte As String
        Dim tailleTitre, tailleVar As Long
        If YaAffichageMultiple = False Then
            tailleTitre = 11.0#
            tailleVar = 9.0#
        Else
            tailleTitre = 9.0#
            tailleVar = 6.0#
        End If
        Dim fTitre As New Font("Arial", tailleTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim fTexte As New Font("Arial", tailleVar, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        Dim unCrayon As Object = New Pen(Color.Black)

        Dim TopDepartLegende As Integer = CInt(Fform1.Width * 0.5)    'x de départ du carre de la première modalite
        Dim LeftDepartLegende As Integer = CInt(Fform1.Height - 130)  'y de départ du carre de la première modalite
        Dim TopLegende, LeftLegende As Integer 'x et y du carre de legende en cours
        Dim LargeurCarre, HauteurCarre As Double
        ' The swatch width is 4% of half the form width; its height depends on the category count.
        ' A 1000 px wide form gives 500, a 20 px width, and a height of 8 for up to 25 categories
        ' or about 5.7 above.
        LargeurCarre = TopDepartLegende / 100 * 4
        If nModalites > 25 Then
            HauteurCarre = LargeurCarre / 7 * 2
        Else
            HauteurCarre = LargeurCarre / 5 * 2
        End If
        Dim DecalageTopTexteCarte As Double = Fform1.Width * 0.55 'moitié texte à gauche, carre à droite 
        Dim DecalageLeftTexteLegende As Double = 15

        ' In the four-map layout every quadrant is half size, so positions and swatch sizes are
        ' halved and the text margin shrinks.
        If YaAffichageMultiple = True Then
            TopDepartLegende = CInt(TopDepartLegende / 2)
            LeftDepartLegende = CInt(LeftDepartLegende / 2)
            LargeurCarre /= 2
            HauteurCarre /= 2
            DecalageTopTexteCarte /= 2
            DecalageTopTexteCarte -= 10
            DecalageLeftTexteLegende = 2
        End If

        '-----------------------
        'Titre 
        TopLegende = CInt(DecalageTopTexteCarte)
        LeftLegende = CInt(DecalageLeftTexteLegende)
        ' DrawString takes x then y, so the Top* variables carry horizontal positions and the
        ' Left* variables vertical ones throughout this routine.
        AffichageCarte.DrawString(Fform1.ListBox1.SelectedItem, fTitre, unBrush, TopLegende, LeftLegende) 'Titre 
        '------------------------
        'Modalites 

        Dim topLegendeCarre As Integer = CInt(LeftLegende + HauteurCarre * 1.2 + 2)
        Dim leftLegendeCarre As Integer = CInt(DecalageTopTexteCarte + LargeurCarre * 1.2)
        Dim TopLegendeDecalage As Double = HauteurCarre * 0.5
        Dim LeftLegendeDecalage As Double
        If nModalites <= 50 Then
            LeftLegendeDecalage = HauteurCarre * 0.8
        Else
            LeftLegendeDecalage = HauteurCarre * 0.7
        End If
        unBrush = New SolidBrush(Color.Black) ' Couleur de la valeur du paramétre

        ' Filtered-out categories are skipped without moving down, so the visible entries stay
        ' contiguous. Each row steps 0.5 + 0.8 swatch heights, or 0.5 + 0.7 above 50 categories. A
        ' height of 8 gives about 10 px per row.
        For i As Long = 1 To nModalites
            If IsFiltrer(Modalites(i)) = False Then Continue For
            TopLegende = leftLegendeCarre
            LeftLegende = CInt(topLegendeCarre + LeftLegendeDecalage)
            texte = Modalites(i) + " N=" + Str(Effectifs(i))
            AffichageCarte.DrawString(texte, fTexte, unBrush, TopLegende, LeftLegende - 2)
            'Couleurs 
            TopLegende = CInt(DecalageTopTexteCarte)
            LeftLegende = CInt(topLegendeCarre + TopLegendeDecalage)
            AffichageCarte.FillRectangle(PinceauxChoro(i), TopLegende, LeftLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            'bordure 
            Dim MyRectangle As New Rectangle(TopLegende, LeftLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            AffichageCarte.DrawRectangle(unCrayon, MyRectangle)
            '
            topLegendeCarre = CInt(LeftLegende + LeftLegendeDecalage)
        Next i

        '5. Vide 
        If EffectifModalite(0) = 1 Then
            ' The empty category entry is written only when EffectifModalite(0) is exactly 1. Its
            ' swatch is outlined but not filled.
            TopLegende = leftLegendeCarre
            LeftLegende = CInt(topLegendeCarre + LeftLegendeDecalage)
            unBrush = New SolidBrush(Color.Black) ' Couleur de la valeur du paramétre 
            texte = ""
            texte = RechercheResource("R221") 'Vide*
            AffichageCarte.DrawString(texte, fTexte, unBrush, TopLegende, LeftLegende - 2)
            'Couleurs 
            TopLegende = CInt(DecalageTopTexteCarte)
            LeftLegende = CInt(topLegendeCarre + TopLegendeDecalage)
            'bordure 
            Dim MyRectangle As New Rectangle(TopLegende, LeftLegende, CInt(LargeurCarre), CInt(HauteurCarre))
            AffichageCarte.DrawRectangle(unCrayon, MyRectangle)
            '
            topLegendeCarre = CInt(LeftLegende + LeftLegendeDecalage)
        End If ' If EffectifModalite(0) = 1
        '-----------------------
        'memoriser x et y fin de legende pour ajout discrétisation et lien
        '----------------------- 
        LegendeLastXEcran = CInt(DecalageTopTexteCarte)
        ' The histogram and bar chart routines read this end point to continue below the legend.
        ' When no category is drawn it is the title's position.
        LegendeLastYEcran = LeftLegende - 10
    End Sub


#End Region

#Region "C1d Choropleth CarteRapport"
    Private Sub C1d_ChoroRapportHistogramme()
        '----------------------------------------------------
        'Tracer un histogramme dans la legende de Surface 
        '-----------------------------------------------------
        Dim unCrayon As New Pen(Color.Black)

        'Recherche l'histogramme qui a l'effectif le plus élevé au quel on va comparer
        Dim effectifMax As Long = 0
        Dim iClasseMax As Integer
        For i As Long = 1 To Nclas
            ' The strict comparison keeps the first class on ties. The index stays 0 when every
            ' count is 0.
            If effectifMax < EffectifsHistogramme(i) Then
                effectifMax = EffectifsHistogramme(i)
                iClasseMax = CInt(i)
            End If
        Next i

        Dim nomStat As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim texte As String = RechercheResource("R224") & vbCrLf _
                            & RechercheResource("R225") & vbCrLf _
                            & RechercheResource("R226") & vbCrLf _
                            & "'" & nomStat & "'"
        texte = texte & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R229") & Str(iClasseMax)
        Dim tailleTexte As Long

        If YaAffichageMultiple = False Then
            tailleTexte = 8
        Else
            tailleTexte = 6
        End If

        Dim fTexte As New Font("Arial", tailleTexte, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 35
        Else
            LegendeLastYEcran = LegendeLastYEcran + 20
        End If
        AffichageCarte.DrawString(texte, fTexte, unBrush, LegendeLastXEcran, LegendeLastYEcran) 'Titre 
        If YaAffichageMultiple = False Then
            LegendeLastYEcran += 5
        Else
            LegendeLastYEcran = LegendeLastYEcran - 15
        End If
        Dim maxDensite As Double = -1.0E+99
        Dim longueurBase As Double
        Dim topBarre, leftBarre, LargeurBarre, HauteurBarre As Integer
        Dim densites(Nclas) As Double
        ' Bar height follows density, count divided by class width, so unequal classes compare
        ' fairly: 12 in [10, 16] gives 2. Zero-width classes get density 0 and are never divided
        ' by.
        For i As Long = 1 To Nclas
            longueurBase = Abs(Born(i) - Born(i - 1))
            If longueurBase > 0 Then
                densites(i) = EffectifsHistogramme(i) / longueurBase
                maxDensite = Max(maxDensite, densites(i))
            Else
                densites(i) = 0
            End If
        Next i
        Dim LongrightMini As Double = Abs(Born(Nclas) - Born(0))
        ' When the total span is zero or no class has a positive density, the text above stays
        ' drawn and LegendeLastYEcran stays advanced, but neither bars, the cumulative curve nor
        ' the final 175 px step are drawn.
        If LongrightMini = 0 Or maxDensite = 0 Then Exit Sub
        Dim hauteur As Double = 60
        For i As Long = 1 To Nclas
            ' Class bounds map onto a 130 px wide axis starting at Born(0); topBarre briefly holds
            ' the right edge. With Born 0..100 and a class 20..40: left 26 + 2 = 28, right 52,
            ' width 52 - 28 + 2 = 26. Each bar ends where the next one starts.
            leftBarre = CInt(130.0# / LongrightMini * (Born(i - 1) - Born(0)))
            topBarre = CInt(130 / LongrightMini * (Born(i) - Born(0)))
            leftBarre = leftBarre + 2
            LargeurBarre = topBarre - leftBarre + 2
            leftBarre = CInt(leftBarre + LegendeLastXEcran)
            If Effectifs(i) > 0 Then
                ' The densest class is 60 px high. Any class with a count keeps at least 1 px so
                ' it stays visible.
                HauteurBarre = CInt(hauteur / maxDensite * densites(i))
                If HauteurBarre <= 0 Then HauteurBarre = 1
            Else
                HauteurBarre = 0 'Pas d'effectif, mais si histogramme plat il faut quand même avoir un trait horizonatl
            End If

            ' Bars stand on a baseline 120 px below LegendeLastYEcran and grow upward.
            topBarre = 120 - HauteurBarre
            topBarre = topBarre + LegendeLastYEcran
            ' Zero-width classes draw nothing. A class without a count draws only a flat line on
            ' the baseline.
            If Not Born(i) = Born(i - 1) Then
                If Effectifs(i) > 0 Then
                    AffichageCarte.FillRectangle(PinceauxChoro(i), leftBarre, topBarre, LargeurBarre, HauteurBarre)
                    AffichageCarte.DrawRectangle(unCrayon, leftBarre, topBarre, LargeurBarre, HauteurBarre)
                Else
                    AffichageCarte.DrawLine(unCrayon, leftBarre, topBarre, leftBarre + LargeurBarre, topBarre)
                End If
            End If
        Next i
        '--------------------------------------------
        'Tracer la courbe cumulative 
        '--------------------------------------------
        HistogrammeCourbeCumulative(AffichageCarte, LegendeLastXEcran, LegendeLastYEcran)
        LegendeLastYEcran += 175
    End Sub
#End Region
#Region "C2d Choropleth NominaleBatons"
    Public Sub C2d_ChoroNominaleDiagramBatons()
        '-------------------------------------
        'Trace un graph en batons des effectifs par modalite
        '-------------------------------------
        Dim unCrayon As New Pen(Color.Black)
        Dim effectifMax As Long = 0
        Dim iModaliteMax As Integer
        For i As Long = 1 To nModalites
            If effectifMax < EffectifModalite(i) Then
                effectifMax = EffectifModalite(i)
                iModaliteMax = CInt(i)
            End If
        Next i

        Dim nomStat As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim texte As String
        If YaLien Then
            texte = RechercheResource("R230") & vbCrLf _
                & RechercheResource("R231") & vbCrLf _
                & RechercheResource("R232") & vbCrLf _
                 & "'" & nomStat & "'" & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R233") & " '" & Modalites(iModaliteMax) & "'"
        Else
            texte = RechercheResource("R230") & vbCrLf _
                    & RechercheResource("R234") & vbCrLf _
                    & RechercheResource("R235") & vbCrLf _
                    & " '" & nomStat & "'"
            texte = texte & vbCrLf & RechercheResource("R145") & Str(effectifMax) & " " & RechercheResource("R233") & " '" & Modalites(iModaliteMax) & "'"
        End If

        Dim tailleTexte As Long
        If YaAffichageMultiple = False Then
            tailleTexte = 8
        Else
            tailleTexte = 6
        End If

        Dim fTexte As New Font("Arial", tailleTexte, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim unBrush As Object = New SolidBrush(Color.Black)
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 35
        Else
            LegendeLastYEcran = LegendeLastYEcran + 20
        End If
        AffichageCarte.DrawString(texte, fTexte, unBrush, LegendeLastXEcran, LegendeLastYEcran) 'Titre 
        If YaAffichageMultiple = False Then
            LegendeLastYEcran = LegendeLastYEcran + 5
        Else
            LegendeLastYEcran = LegendeLastYEcran - 15
        End If

        Dim largeur As Double

        ' Bar width shrinks with the number of categories. 30 categories give 5 px each, about 150
        ' px in all.
        Select Case nModalites
            Case Is <= 15
                largeur = 10 * 1
            Case Is <= 20
                largeur = 10 * 0.8
            Case Is <= 35
                largeur = 10 * 0.5
            Case Is <= 50
                largeur = 10 * 0.3
            Case Is <= 75
                largeur = 10 * 0.2
            Case Else
                largeur = 10 * 0.2 / 2
        End Select
        Dim left As Integer
        Dim leftDep As Integer = LegendeLastXEcran
        Dim largeurRect As Integer
        Dim hauteurrect As Integer

        For i As Long = 1 To nModalites
            left = CInt(leftDep + largeur * (i - 1))
            largeurRect = CInt(largeur)
            ' The largest category is 60 px high. Categories with a count of 0 still get a 1 px
            ' bar.
            hauteurrect = CInt(60 / effectifMax * EffectifModalite(i))
            If hauteurrect <= 0 Then hauteurrect = 1
            Dim top As Integer = 120 - hauteurrect
            top += LegendeLastYEcran
            AffichageCarte.FillRectangle(PinceauxChoro(i), left, top, largeurRect, hauteurrect)
            ' Above 75 categories bars are 1 px wide, so only the fill is drawn.
            If nModalites <= 75 Then
                AffichageCarte.DrawRectangle(unCrayon, left, top, largeurRect, hauteurrect)
            End If
        Next i
        LegendeLastYEcran += 150
    End Sub
#End Region

#Region "C2e ChoroplethePositifNegatif"

    Private Function C3f_Negatif_Positif() As Boolean
        'teste si il y a des pos et des neg
        Dim nNeg, nPos As Boolean
        nNeg = False
        nPos = False
        Dim nnc As Long = UBound(CarteEnCercles)
        Dim totalValeurStat As Double = 0.0#
        For i As Long = 1 To nnc
            totalValeurStat += CarteEnCercles(i).ValeurStatCercleAbs
        Next
        ' An all-zero total returns False, the default, without testing signs.
        If totalValeurStat = 0 Then Exit Function
        nNeg = Nothing
        nPos = Nothing
        For i As Long = 1 To nnc
            If CarteEnCercles(i).ValeurStatPositive = True Then nPos = True
            If CarteEnCercles(i).ValeurStatPositive = False Then nNeg = True
        Next i
        ' True only when the circles carry both signs.
        If nNeg = True And nPos = True Then
            C3f_Negatif_Positif = True
        Else
            C3f_Negatif_Positif = False
        End If
    End Function
#End Region

#End Region

#Region "Fonctions Diverses"
    Private Function HabillageCalqueSurfaceRecherche() As Boolean
        '---------------------------------------------------------------------------
        'Calques VAR S cochés
        '---------------------------------------------------------------------------
        Dim temp1 As Object = Fform1.Panel4.Controls
        For Each UnControle As Object In temp1
            Dim nom As String = UnControle.text
            ' InStr returns the first ".S" only, so this matches when that first occurrence is the
            ' last two characters of the text, in any case. "A.S" gives 2 = 3 - 1; an empty text
            ' gives 0 against -1 and never matches.
            If InStr(1, UCase(nom), ".S") = Len(nom) - 1 Then
                If UnControle.checkstate = CheckState.Checked Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
#End Region

#Region "C5: Cartes cerclees coloriees"

#Region "C5c Affichage Carte Cercle Colore"

#Region "Scinder surface du PictureBox "

    Public Sub TransfererGraphicsVersPictureBox(ByVal CarteBitmap As Bitmap)
        If YaAffichageMultiple = False Then
            If YaQuadrant = True Then
                Fform1.PictureBox3.Hide()
            Else
                Fform1.PictureBox3.Show()
            End If
            Fform1.Panel45.Hide()
        Else
            '1. Cacher PictureBox sans multiples
            Fform1.PictureBox3.Hide()
            '2. Afficher les 4 PBox
            '2.1 Panel
            Fform1.Panel45.Width = Fform1.Width
            Fform1.Panel45.Height = Fform1.Height
            '2.2 PBox 19 (premier)
            Fform1.PictureBox19.Top = 1
            Fform1.PictureBox19.Left = 1
            Fform1.PictureBox19.Width = CarteBitmap.Width
            Fform1.PictureBox19.Height = CarteBitmap.Height
            Fform1.PictureBox19.BorderStyle = BorderStyle.None
            '2.3 PBox 20 (second, suivant le 1er à droite =1+w)
            Fform1.PictureBox20.Top = 1
            Fform1.PictureBox20.Left = CarteBitmap.Width
            Fform1.PictureBox20.Width = CarteBitmap.Width
            Fform1.PictureBox20.Height = CarteBitmap.Height
            Fform1.PictureBox20.BorderStyle = BorderStyle.None
            '2.4 PBox 21 (troisime, suivant le 1er en dessous 1+H)
            Fform1.PictureBox21.Top = CarteBitmap.Height
            Fform1.PictureBox21.Left = 1
            Fform1.PictureBox21.Width = CarteBitmap.Width
            Fform1.PictureBox21.Height = CarteBitmap.Height
            Fform1.PictureBox21.BorderStyle = BorderStyle.None
            '2.5 PBox 22 (quatrime , suivant le 2e en dessous 1+H)
            Fform1.PictureBox22.Top = CarteBitmap.Height
            Fform1.PictureBox22.Left = CarteBitmap.Width
            Fform1.PictureBox22.Width = CarteBitmap.Width
            Fform1.PictureBox22.Height = CarteBitmap.Height
            Fform1.PictureBox22.BorderStyle = BorderStyle.None
            '3. Pbox globale Afficher
            Fform1.Panel45.Top = 0
            Fform1.Panel45.Left = 0
            Fform1.Panel45.Show()
        End If

        If YaAffichageMultiple = False Then
            Fform1.PictureBox3.Top = 0
            Fform1.PictureBox3.Left = 0
            Fform1.PictureBox3.Width = CarteBitmap.Width
            Fform1.PictureBox3.Height = CarteBitmap.Height
            Fform1.PictureBox3.Image = CarteBitmap
        Else
            ' Only the quadrant whose radio button is checked receives this bitmap; the others
            ' keep their previous images. Tag records the type of the map now shown there.
            If Fform1.RadioButton44.Checked = True Then
                Fform1.PictureBox19.Image = CarteBitmap
                Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox19.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton45.Checked = True Then
                Fform1.PictureBox20.Image = CarteBitmap
                Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox20.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton46.Checked = True Then
                Fform1.PictureBox21.Image = CarteBitmap
                Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox21.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton47.Checked = True Then
                Fform1.PictureBox22.Image = CarteBitmap
                Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D

                Fform1.PictureBox22.Tag = TypeCarteEnCours
            End If
        End If
    End Sub


#End Region
#End Region

#Region "C5a Lancer Carte Cercle Colore"
    Public Sub C5a_CerclesColoresLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        '---------------------------------------------------------
        'Lancer la carte en cercles colories a partir du niveau demande
        '1 : definir les cercles, 2 : calibrer, 3 : tracer
        '---------------------------------------------------------
        Dim codeTabulation As Integer
        Dim abandon As Boolean = False
        Fform1.GroupBox14.Text = RechercheResource("R118")
        Fform1.Label6.Text = RechercheResource("R184")
        Fform1.Label10.Text = RechercheResource("R136")
        Fform1.Label12.Text = RechercheResource("R138")
        Fform1.RadioButton51.Checked = True
        Fform1.Panel47.Hide()
        Fform1.CheckBox21.Show()
        Fform1.Label11.Show()
        Fform1.Panel8.Show()
        Fform1.CheckBox25.Hide()

        ' Any level other than 2 or 3 runs all three steps. Level 2 skips defining the circles,
        ' and level 3 only draws.
        If kNiveau <> 2 And kNiveau <> 3 Then
            C3b_CerclesDefinir(TypeAffichage)
        End If
        If kNiveau <> 3 Then
            C3c_CerclesCalibrer()
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    ' ReDim without Preserve clears these arrays and sizes them 0..Nclas before a
                    ' new discretisation fills them.
                    ReDim Effectifs(Nclas)
                    ReDim EffectifsHistogramme(Nclas)
                    ReDim Moyennes(Nclas)
                    ReDim EcartTypes(Nclas)
                    Discretisations.Discret_Initialiser(NumVarSelectCouleur, abandon)
                    ' On abandon the map is not drawn and the menus and panels below are left as
                    ' they were.
                    If abandon Then
                        ClicSurBoutonCarto()
                        Exit Sub
                    End If
                    Discretisations.AffecterClasseCerclesColores_1()
                    C5b_CerclesColoresAffecterCouleursRapport()
                    If Not Fform1.GroupBox8.Visible And Not Fform1.GroupBox7.Visible Then
                        Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                        Fform1.GroupBox5.Show()
                    End If
                Case "TypeNominal"
                    Discretisations.Tabulation(codeTabulation)
                    ' A tabulation code of 1 likewise stops before any drawing.
                    If codeTabulation = 1 Then Exit Sub
                    C5b_CerclesColoresAffecterCouleursNominale()
            End Select
        End If

        'Tracer
        If YaAffichageMultiple Then
            ' In the four-map layout the map is drawn twice, first as "MetaFile" and then with the
            ' requested display type.
            C5c_CerclesColoresTracer("MetaFile")
        End If
        C5c_CerclesColoresTracer(TypeAffichage)
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                Fform1.GroupBox14.Top = Fform1.GroupBox8.Bottom
            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
        End Select
        Fform1.GroupBox14.Show()
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.MenuItem23.Enabled = False
        Fform1.Button1.Enabled = True
    End Sub
#End Region

#Region "C5b Couleurs Cercles Rapport"
    Public Sub C5b_CerclesColoresAffecterCouleursRapport()
        '---------------------------------------------------------
        'Affecter les couleurs des classes aux cercles (variable rapport)
        '---------------------------------------------------------
        Dim nomStat As String
        Dim posFacteur As Long
        Dim classeCentrale As Integer
        Dim indiceCouleur As Integer
        Dim gamme(0, 0) As Integer
        GammeCouleurs.SelectionnerGammeCouleur(gamme)
        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)
        ' Class 0 takes row 0 of the range.
        PinceauxChoro(0) = New SolidBrush(Color.FromArgb(CByte(gamme(0, 1)), CByte(gamme(0, 2)), CByte(gamme(0, 3))))
        PinceauxChoroPost(0) = Postscript.CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)
        nomStat = NomVarStatSansType(NumVarSelectCouleur)
        ' Only the first pattern found anywhere is kept, and it counts as a factor only at
        ' position 1. A name starting with "FAC2 [" that also contains "CP1 [" further on is not
        ' treated as a factor.
        posFacteur = InStr(1, nomStat, "CP1 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP2 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP3 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP4 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC1 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC2 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC3 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC4 [")
        Dim estFacteur As Boolean
        If posFacteur = 1 Then
            estFacteur = True
        Else
            estFacteur = False
        End If
        ' Middle class for an odd count, upper middle for an even one: Nclas 5 gives 3, Nclas 6
        ' gives 4. With a factor name and TypeDiscret 3 it is painted WhiteSmoke instead of its
        ' range colour.
        classeCentrale = Nclas \ 2 + 1
        For i As Long = 1 To Nclas
            CouleurChoroReperer(CInt(i), indiceCouleur)
            If i = classeCentrale And estFacteur And TypeDiscret = 3 Then
                PinceauxChoro(i) = New SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(i) = New SolidBrush(Color.FromArgb(CByte(gamme(indiceCouleur, 1)), CByte(gamme(indiceCouleur, 2)), CByte(gamme(indiceCouleur, 3))))
            End If
            PinceauxChoroPost(i) = Postscript.CouleurGdiToPostscriptSurface(PinceauxChoro(i).Color)
        Next i
        ' Each circle takes its class brush by ClasseStatCouleur, which must lie within 0..Nclas,
        ' the bounds of the arrays sized above.
        For i As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                .CouleurDisque = PinceauxChoro(CInt(.ClasseStatCouleur)).Color
                .CouleurSurfaceCerclePost = PinceauxChoroPost(CInt(.ClasseStatCouleur))
            End With
        Next i
    End Sub
#End Region

#End Region
End Module
