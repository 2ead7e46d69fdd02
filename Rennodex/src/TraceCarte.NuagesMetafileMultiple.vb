Imports System.Drawing.Imaging
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Module TraceCarte
#Region "Cartes nuages"

    ''' <summary>
    ''' Draws each area's fill, optional outline and dot cloud, keeping screen and map coordinates
    ''' of every dot so a later call redraws the same cloud.
    ''' </summary>
    Public Sub C6b_NuagesTracer(ByVal TypeAffichage As String)
        'OK 21/09/2014
        Dim NumPointsTraces As Long
        Dim NumCalque As Long

        Dim PosPremierVirgule As Long
        Dim i As Long
        Dim NumChoro As Long
        Dim CoordXMin As Double
        Dim CoordXMax As Double
        Dim CoordYMin As Double
        Dim CoordYMax As Double
        Dim DiametreMm As Double
        Dim DiametrePoint As Double
        Dim YaFichier As Boolean
        Dim AffichageCoordMin As Double
        Dim AffichageCoordMax As Double
        Dim CoordYMaxPourAffichageDansAI As Double
        Dim CoordYMinPourAffichageDansAI As Double
        Dim CentreFeuilleAI As PointF
        Dim TempStr As String
        Dim ValeurPostcript As String
        Dim PointClic As PointF
        Dim PointCarte As Point
        Dim P1 As Point
        Dim RectDefinitionPoint As Rectangle
        Dim QuelleCouleursNuages As Integer
        Dim i1, i2, i3 As Long
        Dim Increment As Double
        Dim AbscEcran As Double
        Dim OrdEcran As Double
        Dim AbscEcranPourAI As Double
        Dim OrdEcranPourAI As Double
        Dim CouleurPixel As Color
        Dim SearchValeur As String
        Dim ValeurAbscisse As Double
        Dim ValeurOrdonnee As Double
        Dim SearchAjustement As Double 'Permet d'éviter des bogues de décimales
        Dim NumPoints As Long
        Dim Pinceau As New SolidBrush(Color.Black)
        Dim PinceauNoir As New SolidBrush(Color.Black)
        Dim PostscriptPinceauNoir As String
        PostscriptPinceauNoir = CouleurGdiToPostscriptSurface(PinceauNoir.Color)
        Dim PinceauBleu As New SolidBrush(Color.Blue)
        Dim PinceauRouge As New SolidBrush(Color.Red)
        Dim PinceauBlanc As New SolidBrush(Color.White)
        Dim PostscriptPinceauBleu As String
        PostscriptPinceauBleu = CouleurGdiToPostscriptSurface(PinceauBleu.Color)
        Dim PostscriptPinceauRouge As String
        PostscriptPinceauRouge = CouleurGdiToPostscriptSurface(PinceauRouge.Color)
        Dim PostscriptPinceauBlanc As String
        PostscriptPinceauBlanc = CouleurGdiToPostscriptSurface(PinceauBlanc.Color)
        Dim PinceauContour As New Pen(Color.SlateGray)
        Dim PostscriptPinceauContour As String
        PostscriptPinceauContour = CouleurGdiToPostscriptContours(PinceauContour.Color)
        Dim PinceauSurface As New SolidBrush(Color.WhiteSmoke)
        Dim PostscriptPinceauSurface As String = "0 0 0 0.05 k"
        Dim nEpaisseurAIMm As Single
        nEpaisseurAIMm = 1
        PinceauContour.Width = nEpaisseurAIMm

        Negatif_PositifNuages = C7f_Negatif_Positif()
        'negatif_positif_nuage = 1, la couleur la plus vive represente la
        '   valeur moyenne de la variable (OBSOLETE 20/02/2011)
        'negatif_positif_nuage = 2 Les couleurs des points sont indepandantes
        '   de l'avis de la variable (OBSOLETE 20/02/2011)
        'negatif_positif_nuage = 3 la couleur de moyenne est blanche, on ne voit du nuage
        '   que les valeurs negatives
        Select Case Negatif_PositifNuages
            Case 1
                'Contour avec la couleur du contour
                For Each ControlPanel In Fform1.Panel16.Controls
                    ' Only the first checked control's colour is taken; with none checked the
                    ' points stay black.
                    If ControlPanel.checked = True Then
                        PinceauNoir.Color = ControlPanel.backcolor
                        PostscriptPinceauNoir = CouleurGdiToPostscriptSurface(PinceauNoir.Color)
                        Exit For
                    End If
                Next
        End Select

        ' The first checked control in Panel15 sets the area fill. With none checked, WhiteSmoke
        ' is used on screen and the CMYK string above in the vector output.
        For Each ControlPanel In Fform1.Panel15.Controls
            If ControlPanel.checked = True Then
                PinceauSurface.Color = ControlPanel.backcolor
                PostscriptPinceauSurface = CouleurGdiToPostscriptSurface(PinceauSurface.Color)
                Exit For
            End If
        Next

        TempStr = ""

        Select Case TypeAffichage
            Case "MetaFile"
                ' Multiple display writes to the selected slot file; otherwise a set macro file
                ' name takes precedence over the default metafile name.
                If YaAffichageMultiple = True Then
                    'Verifier qu'il y a des donnees pour le nuage de points
                    TempStr = FichierMetaFileAffichageMultiple()
                Else
                    'Le fichier carte sauvegarde la carte avec une legende, point
                    'Cela sert pour l'insertion des cartes dans les documents de MapInfo
                    If Len(FichierCarteMacro) > 0 Then
                        TempStr = FichierCarteMacro
                    Else
                        TempStr = FichierMetaFile()
                    End If
                End If
            Case "Ecran"
                TempStr = ""
        End Select

        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, TempStr)

        C0_CadreTracer()
        ' Seeds Rnd from the system timer, so each first draw gives new positions while replays
        ' reuse the stored ones.
        Randomize()

        Dim p As PointF = Nothing
        Dim rec As Rectangle = Nothing

        Dim CouleurFond As Color = CarteBitmap.GetPixel(1, 1)
        Dim diam As Double = Fform1.NumericUpDown4.Value

        'Lire les points dedans
        For NumChoro = 1 To UBound(CarteChoro)
            With CarteChoro(NumChoro)

                'Lire les nuages de points associé a chq choroplete
                NumPoints = .NumPointsNuages
                '-----------------------------------------------

                If NumPoints <= 0 Then
                    If Fform1.CheckBox3.Checked = True Then
                        'Tracer les contours unpeu lourd sur les commandes ecran
                        'La version postscript reprend sur la carte finale avec une
                        'couleur de surface blanche

                        AffichageCarte.DrawPolygon(PinceauContour, .CoordChoroEcran)
                        .CouleurChoroContourPost = PostscriptPinceauContour
                    End If

                    ' A zero count is stored below, so this area keeps no dot positions.
                    NumPointsTraces = 0
                    .CouleurChoroSurfacePost = PostscriptPinceauSurface
                    AffichageCarte.FillPolygon(PinceauSurface, .CoordChoroEcran)
                Else
                    NumPointsTraces = 0
                    If .NumCoordAI >= 3 Then

                        ' Fill comes before the outline so the outline stays on top. Areas with
                        ' fewer than three vertices get neither fill nor dots.
                        AffichageCarte.FillPolygon(PinceauSurface, .CoordChoroEcran)
                        .CouleurChoroSurfacePost = PostscriptPinceauSurface

                        If Fform1.CheckBox3.Checked = True Then
                            'Tracer les contours unpeu lourd sur les commandes ecran
                            'La version postscript reprend sur la carte finale avec une
                            'couleur de surface blanche
                            AffichageCarte.DrawPolygon(PinceauContour, .CoordChoroEcran)
                            .CouleurChoroContourPost = PostscriptPinceauContour
                        End If

                        'Lire les nuages de points associé a chq choroplete
                        'Reecrire la surcouche des points

                        Select Case Negatif_PositifNuages
                            'negatif_positif_nuage = 1, la couleur la plus vive represente la
                            '   valeur moyenne de la variable (OBSOLETE 20/02/2011)
                            'negatif_positif_nuage = 2 Les couleurs des points sont indepandantes
                            '   de l'avis de la variable (OBSOLETE 20/02/2011)
                            'negatif_positif_nuage = 3 la couleur de moyenne est blanche, on ne voit du nuage
                            '   que les valeurs negatives
                            Case 1
                                Pinceau.Color = PinceauNoir.Color
                                .CouleurPointNuagesPost = PostscriptPinceauNoir
                            Case 2, 3
                                ' Values other than 0, 1 or 2 leave Pinceau and
                                ' CouleurPointNuagesPost as an earlier area set them.
                                Select Case .ValeurStatNuagesPositive
                                    Case 0
                                        Pinceau.Color = PinceauBlanc.Color
                                        .CouleurPointNuagesPost = PostscriptPinceauBlanc
                                    Case 1
                                        Pinceau.Color = PinceauBleu.Color
                                        .CouleurPointNuagesPost = PostscriptPinceauBleu
                                    Case 2
                                        Pinceau.Color = PinceauRouge.Color
                                        .CouleurPointNuagesPost = PostscriptPinceauRouge
                                End Select
                        End Select

                        '-----------------------------------------------
                        'Notes 06/08/2013, le tirage des points pour les nuages colores étaient estimés
                        'sur la surface carto, ce qui n'était pas très équitable entre les territoires
                        'J'ai rajouté un calcul transversal de l'abscisse et de l'ordonnée du
                        'point pour démararer le test à un endroit différent.

                        Dim TestVariableVide As Boolean = True
                        ' X = -1 in slot 0 means no dots have been placed yet for this area. Any
                        ' other value means positions already sit in slots 1 to NumPoints and are
                        ' only redrawn. The array must hold at least NumPoints + 1 entries.
                        If .CoordNuagesEcran(0).X = -1 Then
                            TestVariableVide = True
                        Else
                            TestVariableVide = False
                        End If

                        Select Case TestVariableVide
                            Case True
                                'Premier cas TestVariableVide = True, on ne tire que
                                'les points dans le polygone, on ne teste pas
                                'au préalable la valeur associée au point
                                'ex: carte thématique globale

                                Dim gp As GraphicsPath = New GraphicsPath()
                                gp.AddPolygon(.CoordChoroEcran)
                                Dim RegionPolygone As Region = New Region(gp)

                                Dim LargPolygonePourPoint As Double = .XmaxPolyEcran - .XminPolyEcran
                                Dim HautPolygonePourPoint As Double = .YmaxPolyEcran - .YminPolyEcran
                                Dim CompteurBoucle As Long = 0
                                Dim CompteurTropDePoint As Long = 0
                                NumPointsTraces = 0
                                ' Decrementing i inside the loop repeats the same iteration, so a
                                ' rejected draw is retried without counting as a dot.
                                For i = 1 To NumPoints
                                    'L'abscisse du point tire suivant les abscisses mini/maxi X du polygone
                                    Dim K1 As Double = CDbl(Rnd(i))
                                    Dim K2 As Double = CDbl(Rnd(i))
                                    ' Positions are drawn uniformly over the polygon's bounding
                                    ' box and kept only if they fall inside the polygon. For
                                    ' example Xmin 100, width 40 and K1 0.25 give abscissa 110.
                                    AbscEcran = K1 * LargPolygonePourPoint
                                    OrdEcran = K2 * HautPolygonePourPoint
                                    AbscEcran = AbscEcran + .XminPolyEcran
                                    OrdEcran = OrdEcran + .YminPolyEcran
                                    p.X = AbscEcran
                                    p.Y = OrdEcran

                                    'Transfert AI
                                    If YaAffichageMultiple = True Then
                                        ' In multiple display the screen offsets are doubled
                                        ' before the 15 margin and CentrageY are removed; in
                                        ' single display they are used as is.
                                        AbscEcranPourAI = AbscEcran * 2 - 15
                                        OrdEcranPourAI = OrdEcran * 2 - CentrageY
                                    Else
                                        AbscEcranPourAI = AbscEcran - 15
                                        OrdEcranPourAI = OrdEcran - CentrageY
                                    End If


                                    'Affectation dans AI(1, NumCalque)
                                    'Transfert Ecran->Realite (avec coord AI en VarAI)
                                    AbscEcranPourAI = (AbscEcranPourAI / Facteur) + XminTousCalques
                                    ' Map coordinates are X = (screen X - 15) / Facteur +
                                    ' XminTousCalques and Y = YmaxTousCalques - (screen Y -
                                    ' CentrageY) / Facteur, flipped because screen Y grows
                                    ' downward. With Facteur 2, XminTousCalques 1000,
                                    ' YmaxTousCalques 500 and CentrageY 10, screen (115, 60) gives
                                    ' (1050, 475).
                                    OrdEcranPourAI = OrdEcranPourAI - ((YmaxTousCalques) * Facteur)
                                    OrdEcranPourAI = -OrdEcranPourAI
                                    OrdEcranPourAI = OrdEcranPourAI / Facteur


                                    ' The path uses its default alternate fill mode, so points
                                    ' covered an even number of times by a self-overlapping ring
                                    ' are rejected.
                                    If RegionPolygone.IsVisible(p) = True Then
                                        rec.X = CInt(AbscEcran)
                                        rec.Y = CInt(OrdEcran)

                                        ' Each dot is a diam by diam square with its top-left
                                        ' corner on the drawn point. CInt rounds half to even, so
                                        ' a diameter of 2.5 gives 2 pixels.
                                        rec.Width = CInt(diam)
                                        rec.Height = CInt(diam)

                                        CouleurPixel = Pinceau.Color
                                        If CarteBitmap.GetPixel(p.X, p.Y).ToArgb() = CouleurPixel.ToArgb() Then
                                            CompteurTropDePoint += 1
                                            If CompteurTropDePoint > 5 Then
                                                AffichageCarte.FillRectangle(Pinceau, rec)
                                                NumPointsTraces += 1

                                                'Nouveau dans nuages
                                                .CoordNuagesEcran(NumPointsTraces) = p
                                                .CoordNuagesAI(NumPointsTraces).X = AbscEcranPourAI
                                                .CoordNuagesAI(NumPointsTraces).Y = OrdEcranPourAI

                                                CompteurTropDePoint = 0
                                                CompteurBoucle = 0
                                            Else
                                                'ca passe pas
                                                i = i - 1
                                            End If
                                        Else
                                            AffichageCarte.FillRectangle(Pinceau, rec)
                                            NumPointsTraces += 1

                                            .CoordNuagesEcran(NumPointsTraces) = p
                                            'Nouveau dans nuages
                                            .CoordNuagesAI(NumPointsTraces).X = AbscEcranPourAI
                                            .CoordNuagesAI(NumPointsTraces).Y = OrdEcranPourAI

                                            CompteurTropDePoint = 0
                                            CompteurBoucle = 0
                                        End If

                                    Else
                                        'Initialisation du compteur 100 boucles
                                        CompteurBoucle += 1
                                        ' After 101 consecutive draws outside the polygon the dot
                                        ' is given up and the loop moves on, so NumPointsTraces
                                        ' can end below NumPoints. A polygon filling 1% of its
                                        ' bounding box loses a given dot with probability about
                                        ' 0.99^101, near 36%.
                                        If CompteurBoucle > 100 Then
                                            CompteurBoucle = 0
                                        Else
                                            'le tirage est nul , on refait le tirage
                                            i = i - 1
                                        End If
                                    End If

                                Next
                                gp.Dispose()
                                RegionPolygone.Dispose()

                            Case False
                                For i = 1 To NumPoints
                                    ' Replayed dots keep their stored position but take the
                                    ' current diameter and brush. Changing NumericUpDown4 or the
                                    ' colour mode resizes or recolours them without moving them.
                                    rec.X = CInt(CInt(.CoordNuagesEcran(i).X))
                                    rec.Y = CInt(CInt(.CoordNuagesEcran(i).Y))

                                    rec.Width = CInt(diam)
                                    rec.Height = CInt(diam)

                                    AffichageCarte.FillRectangle(Pinceau, rec)

                                Next
                                ' Skips the count update below, so a replay leaves NumPointsNuages
                                ' and slot 0 as the first draw set them.
                                Continue For
                        End Select
                    End If
                End If

                .NumPointsNuages = NumPointsTraces
                ' Slot 0 of the screen cloud array now holds the count of dots placed instead of
                ' the -1 marker. The next call therefore takes the replay branch and redraws the
                ' same positions, which are stored from index 1.
                .CoordNuagesEcran(0).X = NumPointsTraces
            End With
        Next

        'ya une couche superieure
        '11/08/2011 ajout image multiple

        C0_HabillageTracer(TypeAffichage)

        C7g_NuagesLegende(TypeAffichage)

        TransfererGraphicsVersPictureBox(CarteBitmap)

        LibererFichierMetafile(MetaFichier)

        Pinceau.Dispose()
        PinceauNoir.Dispose()
        PinceauBleu.Dispose()
        PinceauRouge.Dispose()
        PinceauBlanc.Dispose()
        PinceauContour.Dispose()
        PinceauSurface.Dispose()

        Exit Sub


    End Sub

    Private Sub ClicSurCarteNuages(ByVal PointClic As PointF)
        Dim P1 As Point
        If CarteChoro Is Nothing Then Exit Sub
        Dim NumPoints As Long = UBound(CarteChoro)
        Dim NomVarSelectCouleur As String = CStr(NomVarStatSansType(NumVarSelectCouleur))
        Dim NomVarSelectCercle As String = CStr(NomVarStatSansType(NumVarSelectCercle))

        ' The first area whose polygon contains the click sets the window title. When none does,
        ' the title is reset after the loop. Areas with fewer than three vertices are never hit.
        For i = 1 To NumPoints
            With CarteChoro(i)
                If .NumCoordAI >= 3 Then
                    Dim RegionPolygone As Region
                    Dim gp As GraphicsPath = New GraphicsPath()
                    gp.AddPolygon(.CoordChoroEcran)
                    RegionPolygone = New Region(gp)

                    If RegionPolygone.IsVisible(PointClic) Then
                        'VOIR: je ne comprends pas pourquoi on se retrouve
                        'dans la region de tracage en bas a droite

                        Dim NomChoro As String = CStr(.IdenChoro)
                        If Not .NomChoro = "" Then NomChoro &= CStr(" " & .NomChoro)

                        If YaAffichageMultiple = False Then
                            NomChoro &= CStr(" [" & NomVarSelectCercle & "=")
                            ' Val reads only a dot as decimal separator and stops at the first
                            ' other character, so "1,5" gives 1.
                            Dim TempVariant As Double = Val(.ValeurStatNuagesSignee)
                            ' The missing-value marker -1E+99 is shown as resource R215 instead of
                            ' a number.
                            TempVariant = Round(TempVariant, 2)
                            '20230228 bug quand ValeurStatNuagesSignee = -1e+99
                            '[Façade atlantique=-1e+99]
                            If TempVariant = -1.0E+99 Then
                                '[Front de Loire=-1e+99] Modif affichage grain fin
                                NomChoro &= RechercheResource("R215") & "]"
                            Else
                                ' Str always uses a dot and prefixes non-negative numbers with a
                                ' space, so 3.14 reads " 3.14".
                                NomChoro &= Str(TempVariant) & "]"
                            End If


                            Select Case TypeCarteEnCours
                                Case "NuagesColores"
                                    NomChoro &= CStr(" [" & NomVarSelectCouleur & "=")
                                    Select Case TypeStat(NumVarSelectCouleur)
                                        Case "TypeRapport"
                                            TempVariant = Val(.ValeurStatChoro)
                                            TempVariant = Round(TempVariant, 2)
                                            'Modifié 20230121
                                            '[Forêts=-1e+99]
                                            If TempVariant = -1.0E+99 Then
                                                '[Forêts=-1e+99] Modif affichage grain fin
                                                NomChoro &= RechercheResource("R215") & "]"
                                            Else
                                                NomChoro &= Str(TempVariant) & "]"
                                            End If


                                        Case "TypeNominal"
                                            Dim TempStrVariant As String = .ValeurModalChoro
                                            If TempStrVariant = StringManquant Then
                                                NomChoro &= RechercheResource("R215") & "]"
                                            Else
                                                NomChoro &= CStr(TempStrVariant & "]")
                                            End If


                                    End Select

                            End Select
                        End If

                        Fform1.Text = NomChoro
                        gp.Dispose()
                        RegionPolygone.Dispose()
                        Exit Sub

                    Else 'isvisible 
                        gp.Dispose()
                        RegionPolygone.Dispose()
                    End If
                End If
            End With
        Next

        Fform1.Text = "Rennodex"

    End Sub
#End Region
#Region "Calculs Cartes nuages existent dans A2_AffecterClasses, restent la vérification des couleurs"
    ''' <summary>
    ''' Reads link and fill colours from Panel1 into 1-based tables, in both screen and vector form.
    ''' </summary>
    Public Sub C11b_LiensColoresAffecterCouleursNominale()
        'OK 27/12/2014 : modifié les couleurs avec une gestion via Postscript
        'H3 20/03/2008 meme algo que Cercles_Proportionnels
        Dim ColorAppli As Double = 0
        Dim NumChamp As Long = 0
        ' Slot 0 is reserved for the no-value colour set after the loop. Slots beyond the colours
        ' read stay empty.
        ReDim PlumesLiens(nModalites)
        ReDim PlumesLiensPost(nModalites)
        ReDim PinceauxChoro(138)
        ReDim PinceauxChoroPost(138)
        For Each ControlPanel In Fform1.Panel1.Controls
            ColorAppli = ColorAppli + 1
            ' Only controls at odd positions (1st, 3rd, 5th...) carry a colour, so six controls
            ' give colours 1 to 3. The count of odd-position controls must not exceed nModalites
            ' or 138, otherwise the assignment goes out of range.
            If ColorAppli / 2 <> Int(ColorAppli / 2) Then
                'impair, on traite
                NumChamp = NumChamp + 1
                PlumesLiens(NumChamp) = ControlPanel.backcolor
                'Version Postscript
                PlumesLiensPost(NumChamp) = CouleurGdiToPostscriptContours(PlumesLiens(NumChamp))

                'Version Postscript
                'patch .net 01/10/2011
                PinceauxChoro(NumChamp) = New SolidBrush(ControlPanel.backcolor)
                PinceauxChoroPost(NumChamp) = CouleurGdiToPostscriptSurface(PinceauxChoro(NumChamp).Color)

            End If
        Next

        'sans valeur
        PlumesLiens(0) = Color.White
        PlumesLiensPost(0) = CouleurGdiToPostscriptContours(PlumesLiens(0))

        PinceauxChoro(0) = New SolidBrush(Color.White)
        PinceauxChoroPost(0) = CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)

    End Sub
#End Region
#Region "Metafichiers"
    Public Function FichierMetaFileAffichageMultiple() As String
        'Affichage multiple dans une meme carte
        'Pour le moment il y a 4 fichiers potentiels de 4 cartes
        'On les affiche suivant un checkvalue des controles radiobutton
        Dim TempStr As String
        TempStr = ""
        ' The first checked of the four buttons picks the slot file; with none checked an empty
        ' name is returned.
        If Fform1.RadioButton44.Checked Then
            TempStr = CheminMesDocumentsRennodex & "CarteMetafile1.emf"
        ElseIf Fform1.RadioButton45.Checked Then
            TempStr = CheminMesDocumentsRennodex & "CarteMetafile2.emf"
        ElseIf Fform1.RadioButton46.Checked Then
            TempStr = CheminMesDocumentsRennodex & "CarteMetafile3.emf"
        ElseIf Fform1.RadioButton47.Checked Then
            TempStr = CheminMesDocumentsRennodex & "CarteMetafile4.emf"
        End If
        FichierMetaFileAffichageMultiple = TempStr
    End Function
    ''' <summary>
    ''' Combines the four slot metafiles into one 2 by 2 picture saved under a newly chosen file
    ''' name.
    ''' </summary>
    Public Sub EnregistrerMetafileMultiple(ByRef NomFichierMultiple As String)
        'csprojet afficherMetaFileMultiple
        'FichieAction
        '0 rien
        '1 image1
        '2 image2
        '3 image3
        '4 image4
        Dim FichierAOuvrir As String
        ' NomFichierMultiple returns the output file name to the caller; when it is empty nothing
        ' is written.
        NomFichierMultiple = FichierMetaFile()
        If NomFichierMultiple <> "" Then

            Dim l As Integer
            'Coordonnées de l'image 1 dans le document
            Dim h As Integer
            ' This bitmap replaces CarteBitmap and provides the reference device for the metafile.
            l = Fform1.Width - Fform1.GroupBox3.Width
            h = Fform1.Height - 10
            'Lire le fichier pour le recoller sur le document final
            CarteBitmap = New Bitmap(l, h)


            Dim CarteGraphiques As Object
            CarteGraphiques = Graphics.FromImage(CarteBitmap)


            ' These are the offsets for the right column and bottom row: half the width and 45% of
            ' the height, each plus 20. Assigning to Integer rounds half to even. For example,
            ' width 800 gives l = 420, and height 690 gives 310.5, rounded to 310, then h = 330.
            l = l / 2
            h = h * 0.45

            'Decalage en bas pour les images 3 et 4
            l = l + 20
            h = h + 20


            Dim GraphicsCarteHdc As IntPtr
            GraphicsCarteHdc = 0
            ' The reference device context sets the metafile's resolution and must be released
            ' before the Graphics is used or disposed.
            GraphicsCarteHdc = CarteGraphiques.GetHdc

            'Metafile
            Dim MetaFichierTempo As Metafile
            ' EmfPlusDual records both EMF+ and plain EMF, so readers without EMF+ support still
            ' show the picture.
            MetaFichier = New Metafile(NomFichierMultiple, GraphicsCarteHdc, EmfType.EmfPlusDual)

            CarteGraphiques.ReleaseHdc(GraphicsCarteHdc)
            CarteGraphiques.Dispose()
            CarteGraphiques = Graphics.FromImage(MetaFichier)

            CarteGraphiques.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

            'Lire l'image 1 et la dessiner
            FichierAOuvrir = CheminMesDocumentsRennodex & "CarteMetafile1.emf"
            If FichierEMFMultipleExiste(FichierAOuvrir) = True Then
                MetaFichierTempo = New Metafile(FichierAOuvrir)

                ' Slots are placed as 1 top-left, 2 top-right, 3 bottom-left and 4 bottom-right; a
                ' missing slot file leaves its quarter blank.
                CarteGraphiques.DrawImage(MetaFichierTempo, 0, 0)
                ' Disposing right after drawing releases the lock GDI+ keeps on the source file.
                MetaFichierTempo.Dispose()
            End If
            FichierAOuvrir = CheminMesDocumentsRennodex & "CarteMetafile2.emf"
            If FichierEMFMultipleExiste(FichierAOuvrir) = True Then
                MetaFichierTempo = New Metafile(FichierAOuvrir)
                CarteGraphiques.DrawImage(MetaFichierTempo, l, 0)
                MetaFichierTempo.Dispose()

            End If

            FichierAOuvrir = CheminMesDocumentsRennodex & "CarteMetafile3.emf"
            If FichierEMFMultipleExiste(FichierAOuvrir) = True Then

                MetaFichierTempo = New Metafile(FichierAOuvrir)
                CarteGraphiques.DrawImage(MetaFichierTempo, 0, h)
                MetaFichierTempo.Dispose()

            End If

            FichierAOuvrir = CheminMesDocumentsRennodex & "CarteMetafile4.emf"
            If FichierEMFMultipleExiste(FichierAOuvrir) = True Then
                MetaFichierTempo = New Metafile(FichierAOuvrir)
                CarteGraphiques.DrawImage(MetaFichierTempo, l, h)
                MetaFichierTempo.Dispose()
            End If

            ' The Graphics must be disposed before the Metafile so every record is written to the
            ' file.
            CarteGraphiques.Dispose()
            MetaFichier.Dispose()

        End If
    End Sub
    Public Function FichierEMFMultipleExiste(ByVal NomMetaFichier As String) As Boolean
        'OK 130501
        Dim TestFichier As FileInfo
        FichierEMFMultipleExiste = False

        TestFichier = New FileInfo(NomMetaFichier)
        ' FileInfo.Exists is False for a missing file, a directory or a path that cannot be
        ' checked, so each counts as an empty slot.
        If TestFichier.Exists = True Then
            FichierEMFMultipleExiste = True
        End If
    End Function
    Public Sub FichierEMFMultipleEffacer(ByVal NomMetaFichier As String)
        'OK 130501
        Dim TestFichier As FileInfo
        TestFichier = New FileInfo(NomMetaFichier)
        ' A missing file is skipped without error.
        If TestFichier.Exists = True Then TestFichier.Delete()
    End Sub
    Public Sub FichierEMFMultipleEffacerTout()
        'OK 130501
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile1.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile2.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile3.emf")
        FichierEMFMultipleEffacer(CheminMesDocumentsRennodex & "CarteMetafile4.emf")
    End Sub
#End Region
#Region "Squelette Choro Transparence"
    Private Sub C12a_ChoroSqueletteLancer()
        '---------------------------------
        'Enchaine les calculs pour donner tous les sommets et les coordonnees
        'pour l'affichage des TC3D
        '------------------------------------------------------------------------
        Dim Pb As Boolean
        Pb = False
        '1ere etape
        'Definit Carte_3d (IdenFonces,...)
        C12b_ChoroSqueletteDefinir()
        ' Only ratio maps recompute classes and colours; other types go straight to tracing with
        ' the existing colours.
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                'COUG pe il vaudrait mieux le passer en local--------------------------------
                ReDim Effectifs(0 To Nclas), EffectifsHistogramme(0 To Nclas), Moyennes(0 To Nclas), EcartTypes(0 To Nclas)
                '-----------------------------------------------------------------------------
                Discret_Initialiser(NumVarSelectCouleur, Pb)
                ' On an input problem the cartography action is restarted and nothing is traced.
                If Pb = True Then
                    'Probleme dans sortie de la saisie
                    ClicSurBoutonCarto()
                    Exit Sub
                Else
                    AffecterClasseCerclesColores_1()

                    C5b_CerclesColoresAffecterCouleursRapport()
                End If
        End Select

        C12c_ChoroSqueletteTracer()

    End Sub
    ''' <summary>
    ''' Builds a 1-based CarteEnCercles from the matched units of the circle layer.
    ''' </summary>
    Private Sub C12b_ChoroSqueletteDefinir()
        'Identifier les cercles choro = cercle_carte c'est a dire
        'ceux dont Stat.Matched = 1
        'Dans ce tableau le rayon associe au cercle choro sera calculer dans la lecture des donnees alternatives
        Dim NumCercle As Long
        NumCercle = 0
        Dim j As Long
        ' Sized for every unit, then trimmed to the matched count at the end. Index 0 stays
        ' unused, so no match leaves one empty element.
        ReDim CarteEnCercles(FondAI(CalqueCarteCercle).NumUnitesCalqueAI)
        With FondAI(CalqueCarteCercle)
            For j = 1 To FondAI(CalqueCarteCercle).NumUnitesCalqueAI
                With .DataCalque(j)
                    If .Stat.Matched = 1 Then
                        NumCercle += 1
                        CarteEnCercles(NumCercle).IdenCercle = .Iden
                        CarteEnCercles(NumCercle).NomCercle = .Stat.Nom
                        ' The circle sits on the unit's first vertex.
                        CarteEnCercles(NumCercle).CoordCercleAI.X = .CoordAI(1).X
                        CarteEnCercles(NumCercle).CoordCercleAI.Y = .CoordAI(1).Y
                        CarteEnCercles(NumCercle).CoordCercleEcran.X = .CoordEcran(1).X
                        CarteEnCercles(NumCercle).CoordCercleEcran.Y = .CoordEcran(1).Y

                        ' With no colour variable selected the value is left empty.
                        If NumVarSelectCouleur > 0 Then
                            CarteEnCercles(NumCercle).ValeurStatCouleur = .Stat.ValeurStat(NumVarSelectCouleur)
                        Else
                            'modifié 20200720
                            'la valeur de la surcouche peut etre une liste de variable libre, et pas juste celle de contour
                            CarteEnCercles(NumCercle).ValeurStatCouleur = "" 'vide
                        End If


                    End If
                End With
            Next

        End With
        ReDim Preserve CarteEnCercles(NumCercle)
    End Sub

#End Region
End Module
