Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Rennodex.FICHIER_UTILITAIRES

Partial Module ENREGISTRER_CARTES_AI

    ''' <summary>
    ''' Writes a map of circles over coloured areas. The order is prologue, dressing, one layer of
    ''' circles with their notes, the colour legend and chart, the circle legend, then the trailer.
    ''' </summary>
    Public Sub C5a_CerclesColoresTracerAI(ByRef FichierCarteEnregistree As String)

        'C5: CartesCerclesColores

        Dim SelectNumVar_Cerc As Long
        Dim SelectNumVar_Choro As Long
        Dim NomVar_Cerc As String
        Dim NomVar_Choro As String
        Dim StatCentreeCercles As Double
        Dim ValeurString As String
        Dim Valeur As String

        ' In a macro the file name chosen earlier is reused. Otherwise an empty name from the
        ' dialog means the user cancelled, and nothing is written.
        If Not YaMacroEnCours Then
            FichierCarteEnregistree = NommerFichierAI()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        ' An existing file of that name is overwritten. Every later step writes to this
        ' module-level writer until it is closed at the end.
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)
        EcrirePrologueAI()
        CarteHabillageAI()

        'Initialisations
        SelectNumVar_Cerc = NumVarSelectCercle
        SelectNumVar_Choro = NumVarSelectCouleur
        NomVar_Cerc = NomVarStatSansType(SelectNumVar_Cerc)
        NomVar_Choro = NomVarStatSansType(SelectNumVar_Choro)

        'Commentaires dans le fichier Postscript
        Dim EnTeteCalque As String = "%AI5_BeginLayer" & Chr(13) & Chr(10) & "1 1 1 1 0 0" _
       & " 2" & " 79 255 79" & " Lb"
        ValeurString = "(" + NomVar_Cerc & " & " & NomVar_Choro & ") Ln"
        EnTeteCalque = EnTeteCalque & Chr(13) & Chr(10) & ValeurString
        EnTeteCalque = RecoderTexteAI(EnTeteCalque)
        FileStreamAI.WriteLine(EnTeteCalque)

        'On force l'ecriture ordre inverse pour respecter la superposition sur l'ecran

        Dim NumCercles As Long = UBound(CarteEnCercles)
        Dim ValeurManquant As String = RechercheResource("T0283")
        For No = NumCercles To 1 Step -1

            With CarteEnCercles(No)
                ' The filter only applies to nominal variables. For any other type every circle is
                ' written.
                If TypeStat(NumVarSelectCouleur) <> "TypeNominal" OrElse IsFiltrer(.ValeurStatCouleur) Then

                    'Si initialement il y avait une circonférence de couleur noire (ou une autre couleur)
                    'Il faut simuler la même chose en début de fichier
                    'Le problème est que ces circonférences ne figurent pas dans les macros Grapher
                    'Du coup elles ne sont pas transcrites telles quelles en .ai et en .ps
                    'A la place tout reste noir

                    'Epaisseur du trait
                    If .Disque Then
                        ValeurString = "0.6 w"
                    Else
                        ValeurString = "3.0 w"
                    End If
                    FileStreamAI.WriteLine(ValeurString)

                    If .Disque Then
                        'Couleur de remplissage
                        FileStreamAI.WriteLine(.CouleurSurfaceCerclePost)
                        'Couleur de contour
                        FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    Else
                        'Couleur du trait tracé avec le style de ligne et l'epaisseur du trait
                        FileStreamAI.WriteLine(.CouleurCirconferencePost)
                        ' For a ring the width line is written again after the stroke colour.
                        FileStreamAI.WriteLine(ValeurString)
                    End If

                    'Définition du cercle
                    DefinirCercleAI(.RayonCercleAI, .CoordCercleAI.X, .CoordCercleAI.Y)
                    ' "b" closes, fills and strokes the path, while "s" closes and strokes only,
                    ' so a ring keeps an unfilled interior.
                    If .Disque Then
                        ValeurString = "b"
                    Else
                        ValeurString = "s"
                    End If
                    FileStreamAI.WriteLine(ValeurString)
                    'Attribut Adobe au cercle
                    If Not VieuxPostscript Then
                        'Variable, ident et nom du cercle
                        StatCentreeCercles = .ValeurStatCercleSignee
                        ' -1.0E+99 marks a missing value and is tested by exact equality. Any
                        ' other sentinel would be printed as a number.
                        If StatCentreeCercles = -1.0E+99 Then
                            ValeurString = .IdenCercle & " " & .NomCercle & " [" & NomVar_Cerc & "= " & ValeurManquant & "]"
                        Else
                            ' Str always uses a dot as the decimal separator and puts a space
                            ' before non-negative numbers. For example, 12.345678 becomes "
                            ' 12.3457".
                            ValeurString = .IdenCercle & " " & .NomCercle & " [" & NomVar_Cerc & "= " & Str(Math.Round(StatCentreeCercles, 4)) & "]"
                        End If
                        If .ValeurStatCouleur = StringManquant Then
                            ValeurString = ValeurString & "  [" & NomVar_Choro & "= " & ValeurManquant & "]"
                        Else
                            ValeurString = ValeurString & " [" & NomVar_Choro & "= " & .ValeurStatCouleur & "]"
                        End If
                        ' The note follows the painting operator of the path, so it attaches to
                        ' the circle just drawn.
                        Valeur = "/AdobeNoteAttribute (" & ValeurString & ") XT"
                        Valeur = RecoderTexteAI(Valeur)
                        FileStreamAI.WriteLine(Valeur)
                    End If
                End If
            End With
        Next  'Cercle

        'Commentaires dans le fichier Postscript
        Valeur = "%AI5_EndLayer--"
        ' "LB" closes the layer opened with "Lb" and must come before the end-of-layer comment.
        Valeur = "LB" & Chr(13) & Chr(10) & Valeur
        FileStreamAI.WriteLine(Valeur)  'Marque la fin de calque

        ' Ratio variables get the continuous legend and histogram; every other type gets the class
        ' legend and bar chart.
        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
            C1b_ChoroRapportLegendeAI()
            C1d_ChoroRapportHistogrammeAI()
        Else
            C2b_ChoroNominaleLegendeAI()
            C2d_ChoroNominaleDiagramBatonsAI()
        End If

        ' The circle legend follows the colour legend, and the trailer must be the last thing
        ' written before the file is closed.
        C3b_CerclesLegendeAI()
        EcrireTrailerAI()

        '############ Fermeture du fichier des données #########################
        FileStreamAI.Close()
        '##################################################

    End Sub


    ''' <summary>
    ''' Writes one right-aligned point text at (XX, YY), with coordinates rounded to 0.1. The writer
    ''' passed in hides the module-level one.
    ''' </summary>
    Public Sub EcrireTexteJustifDroiteAI(ByVal XX As Double, ByVal YY As Double, ByVal Texte As String, ByVal FileStreamAI As StreamWriter _
                                         , ByVal Taille As Integer)

        Dim ValeurString As String

        ' Only the text is recoded; the operator lines around it are written as they are.
        Texte = RecoderTexteAI(Texte)
        ValeurString = "0 To" ' Start Text attribute
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "1 0 0 1 " + Str(Math.Round(XX, 1)) + " " + Str(Math.Round(YY, 1)) + " 0 Tp"
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "TP" 'Point text
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "0 Tr"
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "2 Ta" 'Aligne à droite
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "0 0 0 Xa" 'CMYK text color
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "0.25 w" 'Stroke thickness
        FileStreamAI.WriteLine(ValeurString)

        ' Only sizes 7 to 10 set a font. With any other size, ValeurString still holds "0.25 w",
        ' so that line is written again and no Tf is emitted.
        Select Case Taille
            Case 7
                ValeurString = "/_ArialNarrow 7 Tf"
            Case 8
                ValeurString = "/_ArialNarrow 8 Tf"
            Case 9
                ValeurString = "/_ArialNarrow 9 Tf"
            Case 10
                ValeurString = "/_ArialNarrow 10 Tf"
        End Select

        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "(" & Texte & ")" + " Tx 1 0 Tk"
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "(\r) TX " 'Eot (CR} 
        FileStreamAI.WriteLine(ValeurString)
        ' Alignment is set back to left so that texts written afterwards are not right-aligned.
        ValeurString = "0 Ta" 'Retablissement de l'alignement normal
        FileStreamAI.WriteLine(ValeurString)
        ValeurString = "TO" 'End Point text
        FileStreamAI.WriteLine(ValeurString)

    End Sub

    ''' <summary>
    ''' Writes the coloured-cloud map. Each area gets a polygon, an optional note, then its cloud
    ''' points drawn as grouped filled squares.
    ''' </summary>
    Public Sub C7a_NuagesColoresTracerAI(ByRef FichierCarteEnregistree As String)

        Dim j As Long, JJ As Long, LongueurNuage As Double
        Dim CoordCentreeX As Double, CoordCentreeY As Double
        Dim CoordPX As Double, CoordPY As Double, CoordQX As Double, CoordQY As Double
        Dim NumVar_Cerc As Long, NumVar_Choro As Long, NomVar_Cerc As String, NomVar_Choro As String
        Dim ValeurString As String, Valeur As String
        Dim ValeurChoro As String
        Dim StatCentreeChoro As Double
        Dim ValeurDecimale As Double

        If Not YaMacroEnCours Then
            FichierCarteEnregistree = NommerFichierAI()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        'Création d'un fichier texte
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)

        EcrirePrologueAI()

        'Initialisations
        NumVar_Cerc = NumVarSelectCercle
        NumVar_Choro = NumVarSelectCouleur
        NomVar_Cerc = NomVarStatSansType(NumVar_Cerc)
        NomVar_Choro = NomVarStatSansType(NumVar_Choro)

        'Commentaires dans le fichier Postscript
        Dim EnTeteCalque As String = "%AI5_BeginLayer" & Chr(13) & Chr(10) & "1 1 1 1 0 0" _
       & " 2" & " 79 255 79" & " Lb"
        ValeurString = "(" + NomVar_Cerc & " & " & NomVar_Choro & ") Ln"
        EnTeteCalque = EnTeteCalque & Chr(13) & Chr(10) & ValeurString
        EnTeteCalque = RecoderTexteAI(EnTeteCalque)
        FileStreamAI.WriteLine(EnTeteCalque)

        'Retaille du nuage selon la taille passée à Grapher par Rennodex (par analogie avec Postcript)
        ValeurDecimale = Convert.ToDouble(Fform1.NumericUpDown4.Value)
        LongueurNuage = ValeurDecimale * Facteur_AI_EcranX
        ' Worked example: a setting of 2 and a factor of 1.5 give a side of 3 and a shift of 1.5 ×
        ' 1.1 = 1.65. The square then spans x − 1.65 to x + 1.35, so it sits 0.15 left of and
        ' below the point.
        CoordCentreeX = LongueurNuage / 2.0

        'Elargissement
        'Dimension des points individuels du nuage, pour calquer sur Grapher deux ellipses superposées
        'Par contre celles ci sont obligatoirement de même taille en x et en y. D'où l'elargissement du grand côté 
        'Ainsi le plus petit côté est nettement présent, et le grand côté est moins marquant
        'Par contre quand on écrit le chiffre ou le nom de la ville au milieu du nuage c'est moins réussi
        CoordCentreeX *= 1.1
        CoordCentreeY = CoordCentreeX

        Dim ValeurManquant As String = RechercheResource("T0283")
        For no_choro = 1L To UBound(CarteChoro)
            With CarteChoro(no_choro)

                If TypeStat(NumVarSelectCouleur) <> "TypeNominal" OrElse IsFiltrer(.ValeurModalChoro) Then

                    ' Vertex 0 starts the path and vertices 1 to po − 1 continue it. With po of 1
                    ' or less, only the moveto is written.
                    Dim po As Long = .NumCoordAI

                    'Couleur de remplissage
                    FileStreamAI.WriteLine(.CouleurChoroSurfacePost)

                    'Couleur du trait tracé avec le style de ligne et l'epaisseur du trait
                    FileStreamAI.WriteLine(.CouleurChoroContourPost)
                    ValeurString = "0.2 w"
                    FileStreamAI.WriteLine(ValeurString)

                    'Polygone
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) + " " & Str(Math.Round(.CoordChoroAI(0).Y, 4)) + " m")
                    For i = 1 To po - 1
                        FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(i).X, 4)) + " " & Str(Math.Round(.CoordChoroAI(i).Y, 4)) + " l")
                    Next 'i
                    ' CheckBox3 decides whether area outlines are stroked or the areas are only
                    ' filled.
                    If Fform1.CheckBox3.Checked Then
                        FileStreamAI.WriteLine("b") 'Close, fill and stroke path using nonzero winding rule
                    Else
                        FileStreamAI.WriteLine("f") 'Close and fill path using nonzero winding rule
                    End If

                    'Attribut Adobe au polygone
                    Valeur = ""
                    If Not VieuxPostscript Then
                        StatCentreeChoro = .ValeurStatNuagesSignee
                        ' When the value is missing, the point count is left out of the note.
                        If StatCentreeChoro = -1.0E+99 Then
                            ValeurString = .IdenChoro & " " & .NomChoro & " [" & NomVar_Cerc & "= " & ValeurManquant & "]"
                        Else
                            ValeurString = .IdenChoro & " " & .NomChoro & " [" & NomVar_Cerc & "= " & Str(Math.Round(StatCentreeChoro, 4)) & "]"

                            'Ajout du nombre de points de nuages

                            ValeurString = ValeurString & " [" & RechercheResource("T0304") & " :" & Str(.NumPointsNuages) & "]"

                        End If
                        Select Case TypeStat(NumVarSelectCouleur)
                            Case "TypeRapport"
                                'Pour les variables stockées dans les fichiers temp.dbf en Log, etc ... la procédure suivante 
                                'est nécessaire. Normalement on n'entre jamais ici
                                'suivant le traitement adopté, les valeurs sont exprimées en Log ou en Log.x0 ou exp(Log.X0)
                                'En Log et en Log.X0, il faut en sortir des 
                                'valeurs naturelles, avec... Exp(Log.X0)
                                If InStr(UCase(Fform1.ListBox1.SelectedItem), "DENSI") > 0 OrElse InStr(UCase(Fform1.ListBox1.SelectedItem), "DICHT") > 0 Then
                                    Try
                                        ValeurChoro = Math.Round(Math.Exp(.ValeurStatChoro), 2).ToString
                                    Catch ex As Exception
                                    End Try
                                Else
                                    ValeurChoro = (.ValeurStatChoro).ToString
                                End If
                            Case Else
                                'TypeOrdinal ou TypeNominal
                                'Pour les variables stockées dans les fichiers temp.DBF
                                'en modal chez Rennodex c'est la statchoro
                                ValeurChoro = (.ValeurModalChoro).ToString
                        End Select
                        If ValeurChoro = StringManquant Then
                            ValeurString = ValeurString & "  [" & NomVar_Choro & "= " & ValeurManquant & "]"
                        Else
                            ValeurString = ValeurString & " [" & NomVar_Choro & "= " & ValeurChoro & "]"
                        End If
                        Valeur = "/AdobeNoteAttribute (" & ValeurString & ") XT"
                        Valeur = RecoderTexteAI(Valeur)
                        FileStreamAI.WriteLine(Valeur)
                    End If

                    'Points de nuages
                    JJ = .NumPointsNuages
                    ' Areas with no points get no group and no second note.
                    If JJ > 0 Then
                        FileStreamAI.WriteLine(.CouleurPointNuagesPost)
                        ValeurString = "0.0 w"
                        FileStreamAI.WriteLine(ValeurString)
                        ' "u" and "U" group one area's squares so that they move as one object.
                        ValeurString = "u"
                        FileStreamAI.WriteLine(ValeurString)
                        ' Cloud coordinates are 1-based, unlike the polygon vertices.
                        For j = 1 To JJ
                            'Carré 1ère couleur de remplissage
                            CoordPX = .CoordNuagesAI(j).X - CoordCentreeX
                            CoordPY = .CoordNuagesAI(j).Y - CoordCentreeY
                            FileStreamAI.WriteLine(Str(Math.Round(CoordPX, 4)) + " " & Str(Math.Round(CoordPY, 4)) & " m")

                            CoordQX = CoordPX + LongueurNuage
                            CoordQY = CoordPY
                            FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                            CoordQX = CoordPX + LongueurNuage
                            CoordQY = CoordPY + LongueurNuage
                            FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                            CoordQX = CoordPX
                            CoordQY = CoordPY + LongueurNuage
                            FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                            'Traversée discrète
                            CoordQX = CoordPX
                            CoordQY = CoordPY
                            FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")
                            FileStreamAI.WriteLine("f") 'Close, fill  path using nonzero winding rule
                        Next
                        ValeurString = "U"
                        FileStreamAI.WriteLine(ValeurString)
                        ' The same note is written a second time after the group closes, so both
                        ' the polygon and the group of squares carry it. Valeur is reset to ""
                        ' above so that it holds only this area's note.
                        If Not VieuxPostscript Then FileStreamAI.WriteLine(Valeur)
                    End If
                End If
            End With
        Next 'No_choro

        'Commentaires dans le fichier Postscript
        Valeur = "%AI5_EndLayer--"
        Valeur = "LB" & Chr(13) & Chr(10) & Valeur
        FileStreamAI.WriteLine(Valeur)

        ' Here the dressing goes after the data layer, whereas C5a writes it before. Moving it
        ' changes the stacking order of the layers in the file.
        CarteHabillageAI()
        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
            C1b_ChoroRapportLegendeAI()
            C1d_ChoroRapportHistogrammeAI()
        Else
            C2b_ChoroNominaleLegendeAI()
            C2d_ChoroNominaleDiagramBatonsAI()
        End If

        C7e_NuagesColoresLegendeAI()

        EcrireTrailerAI()

        '############ Fermeture du fichier des données #########################
        FileStreamAI.Close()
        '##################################################

    End Sub

    ''' <summary>
    ''' Writes the cloud legend as its own layer. It holds a title, one square of cloud-point size
    ''' with its value label, and optional boxes for negative and positive values.
    ''' </summary>
    Private Sub C7e_NuagesColoresLegendeAI()

        Dim ValeurString As String = ""
        Dim ValeurLongueur As Double, Coord_X As Double, Coord_Y As Double
        Dim CoordCoinX As Double, CoordCoinY As Double
        Dim Valeur As String
        Dim ValeurDecimale As Double
        Dim CouleurCartouche As String

        'Initialisation
        Valeur = Fform1.ListBox4.SelectedItem

        'Commentaires dans le fichier Postscript
        ValeurString = RechercheResource("T0303") & " " & Valeur
        Dim texte1 As String = "%AI5_BeginLayer" & Chr(13) & Chr(10) & "1 1 1 1 0 0" _
           & " 5" & " 255 79 255" & " Lb"
        texte1 = texte1 & Chr(13) & Chr(10) & "(" + ValeurString + ") Ln"
        texte1 = RecoderTexteAI(texte1)
        FileStreamAI.WriteLine(texte1)

        Dim CoordYCentreeCarre As Double, CoordXCentreeCarre As Double
        ' Coloured clouds start below the previous legend, whose last Y is in LegendeLastYPost, so
        ' the two do not overlap. Other map types start at the top of all layers and first write
        ' the identity text.
        Select Case TypeCarteEnCours
            Case "NuagesColores"
                'Pour éviter les chevauchements
                CoordYCentreeCarre = LegendeLastYPost
            Case Else
                CoordYCentreeCarre = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteAI(FileStreamAI)
        End Select

        'Couleurs et symboles en boxes
        CoordXCentreeCarre = Math.Round(XmaxTousCalques + 20, 4)
        EcrireTexteAI(CoordXCentreeCarre, CoordYCentreeCarre, RecoderTexteAI(Valeur), FileStreamAI, 10)

        '###################################
        'Cartouche de couleurs: Un seul carré avec la nuance de gris à l'intérieur
        CoordYCentreeCarre = CoordYCentreeCarre - 10

        'Couleur de remplissage
        FileStreamAI.WriteLine("0 0 0 Xa")
        'Couleur du trait tracé avec le style de ligne et l'epaisseur du trait
        ValeurString = "0.0 w"
        FileStreamAI.WriteLine(ValeurString)

        'Grandeur du carré en points
        ValeurDecimale = Convert.ToDouble(Fform1.NumericUpDown4.Value)
        ValeurDecimale = ValeurDecimale * Facteur_AI_EcranX 'Devient un facteur ecran de AI
        ValeurLongueur = ValeurDecimale

        Coord_X = CoordXCentreeCarre - ValeurLongueur / 2
        Coord_Y = CoordYCentreeCarre - ValeurLongueur / 2
        FileStreamAI.WriteLine(Str(Math.Round(Coord_X, 4)) + " " & Str(Math.Round(Coord_Y, 4)) & " m")
        CoordCoinX = Coord_X + ValeurLongueur
        CoordCoinY = Coord_Y
        FileStreamAI.WriteLine(Str(Math.Round(CoordCoinX, 4)) + " " & Str(Math.Round(CoordCoinY, 4)) & " l")
        CoordCoinX = Coord_X + ValeurLongueur
        CoordCoinY = Coord_Y + ValeurLongueur
        FileStreamAI.WriteLine(Str(Math.Round(CoordCoinX, 4)) + " " & Str(Math.Round(CoordCoinY, 4)) & " l")
        CoordCoinX = Coord_X
        CoordCoinY = Coord_Y + ValeurLongueur
        FileStreamAI.WriteLine(Str(Math.Round(CoordCoinX, 4)) + " " & Str(Math.Round(CoordCoinY, 4)) & " l")
        'Traversée discrète
        CoordCoinX = Coord_X
        CoordCoinY = Coord_Y
        FileStreamAI.WriteLine(Str(Math.Round(CoordCoinX, 4)) + " " & Str(Math.Round(CoordCoinY, 4)) & " l")
        FileStreamAI.WriteLine("f") 'Close, fill  path using nonzero winding rule

        ' The value label goes 5 right of and 2 below the square's centre.
        ValeurString = RechercheResource("T0564") & " = "
        ValeurString = ValeurString & Str(ValeurPoint)
        EcrireTexteAI(CoordXCentreeCarre + 5, CoordYCentreeCarre - 2, RecoderTexteAI(ValeurString), FileStreamAI, 8)

        'Objets positifs et negatifs (quand la variable a des valeurs + et -, par exemple Δ population 1990-2007)
        If Negatif_PositifNuages <> 1 Then

            'Coordonnées de l'abscisse pour la légende
            CoordXCentreeCarre = Math.Round(XmaxTousCalques + 20, 4)

            For ii = 1 To 2
                Select Case Negatif_PositifNuages
                    Case 1
                        Exit For
                    Case 2  ' positifs
                        If ii = 1 Then Continue For
                    Case 3
                        'Les 2 
                End Select

                ' The first pass uses Snow with resource T0290, the second MintCream with T0291.
                Dim CouleurNiveau1 As String = CouleurSurfacesGdiToAI(Color.MintCream)
                Dim CouleurNiveau2 As String = CouleurSurfacesGdiToAI(Color.Snow)

                If ii = 1 Then
                    CouleurCartouche = CouleurNiveau2
                Else
                    CouleurCartouche = CouleurNiveau1
                End If
                FileStreamAI.WriteLine(CouleurCartouche)
                CouleurCartouche = "0 0 0 XA"
                FileStreamAI.WriteLine(CouleurCartouche)

                FileStreamAI.WriteLine(CouleurCartouche)
                CouleurCartouche = "0.4 w"

                Dim BorneTexte As String = "", NoteTexte As String = ""
                If VieuxPostscript = False Then
                    If ii = 1 Then
                        NoteTexte = "/AdobeNoteAttribute (" & RechercheResource("T0290") & ") XT"
                        BorneTexte = RechercheResource("T0290")
                    Else
                        NoteTexte = "/AdobeNoteAttribute (" & RechercheResource("T0291") & ") XT"
                        BorneTexte = RechercheResource("T0291")
                    End If
                    ' The "0.4 w" width line is written only when notes are enabled.
                    FileStreamAI.WriteLine(CouleurCartouche)
                    NoteTexte = RecoderTexteAI(NoteTexte)
                End If
                ' Each box is placed 20 left of the column, and the next one comes 13 lower: an
                ' 8-unit box and a 5-unit gap. In old PostScript mode both texts stay empty.
                C2c_ChoroNominaleLegendeCaissonAI(CoordXCentreeCarre - 8 - 12, CoordYCentreeCarre, BorneTexte, NoteTexte)
                CoordYCentreeCarre = CoordYCentreeCarre - 8 - 5
            Next 'ii
        End If

        'Fin de légende
        Dim texte4 As String = "%AI5_EndLayer--"
        texte4 = "LB" & Chr(13) & Chr(10) & texte4
        FileStreamAI.WriteLine(texte4)

    End Sub

    ''' <summary>
    ''' Writes the single-variable cloud map. Every area is drawn, without filtering, and the
    ''' coloured-cloud legend is reused.
    ''' </summary>
    Public Sub C6a_NuagesTracerAI(ByRef FichierCarteEnregistree As String)

        Dim j As Long, JJ As Long, LongueurNuage As Double
        Dim CoordCentreeX As Double, CoordCentreeY As Double
        Dim CoordPX As Double, CoordPY As Double, CoordQX As Double, CoordQY As Double
        Dim NumVar_Cerc As Long, NomVar_Cerc As String
        Dim ValeurString As String, Valeur As String
        Dim StatCentreeChoro As Double

        If Not YaMacroEnCours Then
            FichierCarteEnregistree = NommerFichierAI()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

        'Création d'un fichier texte
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)

        EcrirePrologueAI()

        'Initialisations

        NumVar_Cerc = NumVarSelectCercle
        NomVar_Cerc = NomVarStatSansType(NumVar_Cerc)

        'Commentaires dans le fichier Postscript
        Dim EnTeteCalque As String = "%AI5_BeginLayer" & Chr(13) & Chr(10) & "1 1 1 1 0 0" _
       & " 2" & " 79 255 79" & " Lb"
        ValeurString = "(" + NomVar_Cerc + ") Ln"
        EnTeteCalque = EnTeteCalque & Chr(13) & Chr(10) & ValeurString
        EnTeteCalque = RecoderTexteAI(EnTeteCalque)
        FileStreamAI.WriteLine(EnTeteCalque)

        'Retaille du nuage selon la taille passée à Grapher par Rennodex (par analogie avec Postcript)
        Dim ValeurDecimale = Convert.ToDouble(Fform1.NumericUpDown4.Value)
        LongueurNuage = ValeurDecimale * Facteur_AI_EcranX
        CoordCentreeX = LongueurNuage / 2.0
        'elargissement
        CoordCentreeX = CoordCentreeX * 1.1
        CoordCentreeY = CoordCentreeX

        For no_choro = 1 To UBound(CarteChoro)
            With CarteChoro(no_choro)

                ' JJ first holds the vertex count, then it is reused for the number of cloud
                ' points.
                JJ = .NumCoordAI

                'Couleur de remplissage
                FileStreamAI.WriteLine(.CouleurChoroSurfacePost)

                'Couleur du trait tracé avec le style de ligne et l'epaisseur du trait
                FileStreamAI.WriteLine(.CouleurChoroContourPost)
                ValeurString = "0.2 w"
                FileStreamAI.WriteLine(ValeurString)

                'Polygone
                FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) + " " & Str(Math.Round(.CoordChoroAI(0).Y, 4)) + " m")
                For i = 1 To JJ - 1
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(i).X, 4)) + " " & Str(Math.Round(.CoordChoroAI(i).Y, 4)) + " l")
                Next 'i
                If Fform1.CheckBox3.Checked Then
                    FileStreamAI.WriteLine("b") 'Close, fill and stroke path using nonzero winding rule
                Else
                    FileStreamAI.WriteLine("f") 'Close and fill path using nonzero winding rule
                End If

                'Attribut Adobe au polygone
                Valeur = Chr(34)
                If VieuxPostscript = False Then
                    StatCentreeChoro = .ValeurStatNuagesSignee
                    Select Case StatCentreeChoro
                        ' Exact match on the missing-value sentinel: the note then shows only the
                        ' resource text T0302, with no variable value.
                        Case -1.0E+99
                            Valeur = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " _
                             & RechercheResource("T0302") & ") XT"
                        Case Else
                            Valeur = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " _
                                & "[" & NomVar_Cerc & "= " & Str(Math.Round(StatCentreeChoro, 4)) & "]"
                            Valeur = Valeur & " [ " & RechercheResource("T0304") & "=" & Str(.NumPointsNuages) & "]) XT"
                    End Select
                    Valeur = RecoderTexteAI(Valeur)
                    FileStreamAI.WriteLine(Valeur)
                End If

                'Points de nuages
                JJ = .NumPointsNuages
                If JJ > 0 Then
                    FileStreamAI.WriteLine(.CouleurPointNuagesPost)
                    ValeurString = "0.0 w"
                    FileStreamAI.WriteLine(ValeurString)
                    ValeurString = "u"
                    FileStreamAI.WriteLine(ValeurString)
                    For j = 1 To JJ
                        'Carré 1ère couleur de remplissage
                        CoordPX = .CoordNuagesAI(j).X - CoordCentreeX
                        CoordPY = .CoordNuagesAI(j).Y - CoordCentreeY
                        FileStreamAI.WriteLine(Str(Math.Round(CoordPX, 4)) + " " & Str(Math.Round(CoordPY, 4)) & " m")

                        CoordQX = CoordPX + LongueurNuage
                        CoordQY = CoordPY
                        FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                        CoordQX = CoordPX + LongueurNuage
                        CoordQY = CoordPY + LongueurNuage
                        FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                        CoordQX = CoordPX
                        CoordQY = CoordPY + LongueurNuage
                        FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")

                        'Traversée discrète
                        CoordQX = CoordPX
                        CoordQY = CoordPY
                        FileStreamAI.WriteLine(Str(Math.Round(CoordQX, 4)) + " " & Str(Math.Round(CoordQY, 4)) & " l")
                        FileStreamAI.WriteLine("f") 'Close, fill  path using nonzero winding rule
                    Next
                    ValeurString = "U"
                    FileStreamAI.WriteLine(ValeurString)
                    If Not VieuxPostscript Then FileStreamAI.WriteLine(Valeur)
                End If
            End With
        Next 'No_choro

        'Commentaires dans le fichier Postscript
        Valeur = "%AI5_EndLayer--"
        Valeur = "LB" & Chr(13) & Chr(10) & Valeur
        FileStreamAI.WriteLine(Valeur)

        CarteHabillageAI()
        ' TypeCarteEnCours decides where this legend starts vertically.
        C7e_NuagesColoresLegendeAI()

        EcrireTrailerAI()

        '############ Fermeture du fichier des données #########################
        FileStreamAI.Close()
        '##################################################

    End Sub

End Module
