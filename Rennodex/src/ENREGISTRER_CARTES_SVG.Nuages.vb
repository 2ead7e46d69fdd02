Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Module ENREGISTRER_CARTES_SVG


    '#########################################################################################################################
    '                                           NUAGES DE POINTS : C6a_NuagesTracerSVG
    '#########################################################################################################################
    Public Sub C6a_NuagesTracerSVG(ByRef FichierCarteEnregistree As String)

        Dim CheminProg As String
        Dim TailleWith, TailleHeight As Long

        'Pour Inkscape, l'enregistrement va tout de suite dans le répertoire temporaire Rennodex
        'et on affectera automatiquement le nom Temp.svg

        If YaInkscape = True Then
            ' In Inkscape mode the map always goes to Temp.svg under My Documents. StreamWriter
            ' overwrites that file each time, and FichierCarteMacro is left unchanged.
            CheminProg = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = CheminProg & "\Rennodex alias\Temp.svg"
            GoTo PasDeNom
        End If

        If YaMacroEnCours = False Then
            'Lancer l'enregistrement du fichier SVG
            FichierCarteEnregistree = NommerFichierSVG()
            ' An empty name means the save dialog was cancelled. Fin is reached before any file is
            ' opened, so nothing is written.
            If FichierCarteEnregistree = "" Then GoTo Fin
            ' The chosen name is kept so a macro replay writes to the same file without asking
            ' again.
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

PasDeNom:
        'écriture du prologue SVG
        'These are the two mandatory XML lines that must appear at the very beginning of the document: note that other attributes.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        ' The prologue must be the first thing in the file. EcrirePrologueSVG and the legend subs
        ' all write through the shared FileStreamAI, so it is assigned first.
        EcrirePrologueSVG()

        Dim NomVarStat = NomVarStatSansType(NumVarSelectCercle) 'Nom var stat affichage carte

        'Ecriture du groupe de layer Nuages de point
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" & NomVarStat & """") 'NomVarStat= nom layer Inkscape : nomVariable
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & NomVarStat & """>")

        'Ecrire les nuages de point
        Dim TailleCercles = CDbl(Fform1.NumericUpDown4.Value) * Facteur_AI_EcranX / 2 'Choix sur 10 diamètres possibles 
        ' Half the control value is scaled to map units, then enlarged by 10 %. For example, a
        ' value of 4 with a scale factor of 1 gives 2, then a radius of 2.2.
        TailleCercles *= 1.1

        '################## Parcourir les variables Choro triées par ordre alphabétique ############################
        'Chaque entité choro = une couche graphique PS
        Dim NbSommets As Long
        Dim CoulChoroSurface, CoulChoroContour, CoulPointNuages As String
        ' Areas are read from index 1, so entry 0 of CarteChoro is never drawn.
        For i = 1 To UBound(CarteChoro)
            With CarteChoro(i)

                'Logique dans selectionvariables
                NbSommets = .NumCoordAI
                'Attention, les surfaces choropletes doivent être sous forme unibande RVB
                'car elles peuvent être colorisées avec Photoshop
                '3 couleurs : C'est alors un type image RVB
                CoulChoroSurface = .CouleurChoroSurfacePost
                CoulChoroSurface = CouleurHexaSVG(CoulChoroSurface)

                'Couleur des contours
                ' When the box is unchecked only the surface is meant to show, with no outline
                ' colour.
                If Fform1.CheckBox3.Checked = True Then
                    CoulChoroContour = .CouleurChoroContourPost 'Contour normal
                    CoulChoroContour = CouleurHexaSVG(CoulChoroContour)
                Else 'Surface seulement  
                    CoulChoroContour = "none" 'Pas de contour : suite logique issue de TracerCartesInkscape
                End If

                Dim LineWidth = "0.2"

                ''################## Ecrire maintenant le polygone choroplete ###########################################

                FileStreamAI.WriteLine("<path") 'SODIPODI:nodetypes="cccsc" inkscape:connector-curvature="0"
                'objet path :  problème des espaces ?
                'Flux de données : L 0 -5.83 L 9.96 -5.83 L 9.96 47.69 L -0.87 47.69 L 0 47.69 Z 
                Dim ligne As String
                ligne = "style=""fill:#" & CoulChoroSurface & ";"
                ligne = ligne & "fill-rule:evenodd;"
                ligne = ligne & "stroke:#" & CoulChoroContour & ";"
                ligne = ligne & "stroke-width:" & LineWidth & "px;"
                ligne = ligne & "stroke-linecap:butt;"
                ligne = ligne & "stroke-linejoin:miter;"
                ligne = ligne & "stroke-opacity:1"""
                FileStreamAI.WriteLine(ligne)

                ligne = "d="""
                ''Attention : Y inversé conformément au SVG
                ligne = ligne & "M " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                ' NbSommets is the vertex count and CoordChoroAI starts at index 0. With 4
                ' vertices the data reads M p0 L p1 L p2 L p3 L p0 z, so the ring is closed both
                ' by the repeated first point and by z.
                For j = 1 To NbSommets - 1
                    ligne = ligne & "L " & Str(Math.Round(.CoordChoroAI(j).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).Y, 4))) & " "
                Next
                ligne = ligne & "L " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                ligne = ligne & "z "
                ligne = ligne & """"
                FileStreamAI.WriteLine(ligne)

                'Pour identifier l'objet en tant que shape : id
                Dim IdenChoro = ""
                Dim Titre = ""
                ligne = ""
                Dim ValStat = .ValeurStatNuagesSignee
                ' -1E+99 marks a missing value. The label then carries the resource text instead
                ' of the value and the point count.
                If ValStat = -1E+99 Then
                    IdenChoro = .IdenChoro & " " & .NomChoro & " " & RechercheResource("T0302")
                Else 'Faire afficher la valeur de la variable carroyée 
                    IdenChoro = .IdenChoro & " " & .NomChoro & " [" & NomVarStat & "= " & Str(Math.Round(ValStat, 4)) & "]"
                    IdenChoro = IdenChoro & " [" & RechercheResource("T0304") & "=" & Str(.NumPointsNuages) & "]"
                End If
                Titre = "    " & IdenChoro 'pour tous inputs
                ' This id line closes the path element, so it must stay the last attribute
                ' written. The "n°" prefix with index i keeps ids distinct when area names repeat.
                FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & System.Security.SecurityElement.Escape(Titre) & """" & " " & "/>")

                'Ecriture et calcul des points
                Dim NumPointsNuages As Long = .NumPointsNuages
                Dim DiametreProp As Double 'parameter diameter for proportionnal circle
                'Tracer des points de taille fixe
                If NumPointsNuages > 0 Then
                    CoulPointNuages = .CouleurPointNuagesPost
                    CoulPointNuages = CouleurHexaSVG(CoulPointNuages)
                    ' The point group is named by the area code alone, while the polygon id above
                    ' also carries the name and values.
                    FileStreamAI.WriteLine("<g id=""" & .IdenChoro & """>")  'ouvrir le groupe de nom Choro
                    ' Point coordinates in CoordNuagesAI start at index 1, unlike the polygon
                    ' vertices, which start at 0.
                    For np = 1 To NumPointsNuages
                        ' In multiple display the radius is 3.5 times larger. With a base radius
                        ' of 2.2 this gives 7.7.
                        Select Case YaAffichageMultiple
                            Case False
                                ligne = "<circle cx=""" & Str(.CoordNuagesAI(np).X) & """ cy=""" & Str(RetournerCoordYSVG(.CoordNuagesAI(np).Y)) & """ r=""" & Str(TailleCercles) & """" _
                        & " fill=""" & CoulPointNuages & """" _
                        & " stroke=""" & CoulPointNuages & """" _
                        & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CoulPointNuages & ";stroke-opacity:1;fill:#" & CoulPointNuages & ";fill-opacity:1"" "
                            Case True
                                ligne = "<circle cx=""" & Str(.CoordNuagesAI(np).X) & """ cy=""" & Str(RetournerCoordYSVG(.CoordNuagesAI(np).Y)) & """ r=""" & Str(TailleCercles * 3.5) & """" _
                       & " fill=""" & CoulPointNuages & """" _
                       & " stroke=""" & CoulPointNuages & """" _
                       & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CoulPointNuages & ";stroke-opacity:1;fill:#" & CoulPointNuages & ";fill-opacity:1"" "
                        End Select
                        FileStreamAI.WriteLine(ligne & " />")
                    Next np
                    FileStreamAI.WriteLine("</g>") 'refermer le groupe de nom Choro
                End If

            End With
        Next i

        ' This closes the layer opened before the loop. It must come before the dressing and
        ' legend subs because they open their own layers at the root.
        FileStreamAI.WriteLine("</g>") 'fermer le layer de nom stat en cours

        'Creation Layer Ineksakpe pour la Legende/source
        CarteHabillageSVG()
        'Ecrire la Légende de l'ensemble des distributions (Choro continues + cercles + covariances)
        C7e_NuagesColoresLegendeSVG()

        ' The root closes only after every layer has been written. Close then flushes the writer,
        ' and a file left unclosed would be truncated.
        FileStreamAI.WriteLine("</svg>") 'fermeture du prog Inkscape

        FileStreamAI.Close()

Fin:
    End Sub

    '#########################################################################################################################
    '                          LEGENDE DES NUAGES DE POINTS COLORES - SVG 
    '#########################################################################################################################
    Private Sub C7e_NuagesColoresLegendeSVG()

        Dim CoordLegX, CoordLegY As Double 'coordonnées de la légende
        Dim RayCercle As Double = CDbl(Fform1.NumericUpDown4.Value) * Facteur_AI_EcranX / 2 'parameter diameter for proportionnal circle
        Dim Ligne As String
        Dim Titre As String

        Dim NomVarCercle As String = Fform1.ListBox4.SelectedItem  'variable cercle sélectionnée 
        Dim TitreCalque = RechercheResource("T0303") & " " & NomVarCercle

        'Creation Layer Illustrator pour la Legende/source
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=""" & TitreCalque & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & TitreCalque & """>")

        ' For coloured clouds the legend continues from LegendeLastYPost, below the area-variable
        ' legend. Otherwise it starts at the top of all layers and writes the identity text first.
        Select Case TypeCarteEnCours
            Case "NuagesColores"
                CoordLegY = LegendeLastYPost
            Case Else
                CoordLegY = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(FileStreamAI)
        End Select

        ' The legend sits 20 units to the right of the rightmost layer.
        CoordLegX = Math.Round(XmaxTousCalques + 20, 4)
        EcrireTexteSVG(CoordLegX, RetournerCoordYSVG(CoordLegY), NomVarCercle, FileStreamAI, 10)
        ' Map Y decreases downward before RetournerCoordYSVG flips it, so subtracting 10 moves the
        ' next item below the title.
        CoordLegY = CoordLegY - 10

        'Parametre des cercles de nuage
        Dim CouleurContourRVB As String = "0 0 0 Xa"
        CouleurContourRVB = CouleurHexaSVG(CouleurContourRVB)
        Select Case YaAffichageMultiple
            Case False
                Ligne = "<circle cx=""" & Str(CoordLegX) & """ cy=""" & Str(RetournerCoordYSVG(CoordLegY)) & """ r=""" & Str(RayCercle) & """" _
                        & " fill=""" & CouleurContourRVB & """" _
                        & " stroke=""" & CouleurContourRVB & """" _
                        & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CouleurContourRVB & ";stroke-opacity:1;fill:#" & CouleurContourRVB & ";fill-opacity:1"" "
            Case True
                Ligne = "<circle cx=""" & Str(CoordLegX) & """ cy=""" & Str(RetournerCoordYSVG(CoordLegY)) & """ r=""" & Str(RayCercle * 3.5) & """" _
                       & " fill=""" & CouleurContourRVB & """" _
                       & " stroke=""" & CouleurContourRVB & """" _
                       & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CouleurContourRVB & ";stroke-opacity:1;fill:#" & CouleurContourRVB & ";fill-opacity:1"" "
        End Select
        FileStreamAI.WriteLine(Ligne & " />")
        Ligne = RechercheResource("T0564") & " = "
        Ligne = Ligne & Str(ValeurPoint)
        ' The label is placed 5 units right of the sample circle and 2 units lower.
        EcrireTexteSVG(CoordLegX + 5, RetournerCoordYSVG(CoordLegY - 2), Ligne, FileStreamAI, 10)

        'Ecrire la Légende des choropletes continues Positives ou Negatives
        If Negatif_PositifNuages <> 1 Then 'On n'a pas dejà fait la légende
            Dim CouleurContourRVB0 = "0 0 0 XA"
            FileStreamAI.WriteLine(CouleurContourRVB0)
            Dim LarCont = "0.2"
            FileStreamAI.WriteLine(LarCont)

            CoordLegX = Math.Round(XmaxTousCalques + 20, 4)

            ' The MintCream box goes with T0290 and the Snow box with T0291.
            Dim CoulI1 = CouleurSurfacesGdiToAI(Color.MintCream)
            CoulI1 = CouleurHexaSVG(CoulI1)
            Dim CoulI2 = CouleurSurfacesGdiToAI(Color.Snow)
            CoulI2 = CouleurHexaSVG(CoulI2)

            For i = 1 To 2
                Dim CouleurRemplissgeRVB As String
                Select Case Negatif_PositifNuages
                    Case = 1 : GoTo Fin
                    ' In mode 2 the first box is skipped without moving down, so the second box
                    ' takes the first box's place. Mode 3 draws both boxes.
                    Case = 2 : If i = 1 Then GoTo Suite
                    Case = 3 'A rien faire
                End Select

                If i = 1 Then
                    CouleurRemplissgeRVB = CoulI1
                Else
                    CouleurRemplissgeRVB = CoulI2
                End If
                Dim barytitreFR = "", barytitreGB = ""
                If i = 1 Then
                    barytitreFR = RechercheResource("T0290")
                Else
                    barytitreFR = RechercheResource("T0291")
                    barytitreGB = RechercheResource("T0291")
                End If
                'Fin traduction
                C2c_ChoroNominaleLegendeCaissonSVG(CoordLegX - 20, CoordLegY, barytitreFR, CouleurRemplissgeRVB)
                ' Each box sits 13 units below the previous one.
                CoordLegY = CoordLegY - 13
Suite:
            Next i
        End If

Fin:
        ' Every path, including the jump to Fin, ends here, so the legend layer is always closed.
        FileStreamAI.WriteLine("</g>") 'fermer le groupe de nom NuagesColor
    End Sub

    '#########################################################################################################################
    '                    CARTES DE NUAGES DE POINTS COLORES : C7a_NuagesColoresTracerSVG
    '#########################################################################################################################
    Public Sub C7a_NuagesColoresTracerSVG(ByRef FichierCarteEnregistree As String)

        Dim CheminProg As String
        Dim TypeNumAlpha As String
        Dim TailleWith, TailleHeight As Long

        'Pour Inkscape, l'enregistrement va tout de suite dans le répertoire temporaire Rennodex
        'et on affectera automatiquement le nom Temp.svg

        If YaInkscape = True Then
            CheminProg = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            FichierCarteEnregistree = CheminProg & "\Rennodex alias\Temp.svg"
            GoTo PasDeNom
        End If

        ' This naming logic is the same as in C6a, so a change to one should be made in both.
        If YaMacroEnCours = False Then
            'Lancer l'enregistrement du fichier SVG
            FichierCarteEnregistree = NommerFichierSVG()
            If FichierCarteEnregistree = "" Then GoTo Fin
            FichierCarteMacro = FichierCarteEnregistree
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If

PasDeNom:
        'écriture du prologue SVG
        'These are the two mandatory XML lines that must appear at the very beginning of the document: note that other attributes.
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        EcrirePrologueSVG()

        'Nom des variables à afficher
        Dim NomVarStatCercle = NomVarStatSansType(NumVarSelectCercle)
        Dim NomVarStatCouleur = NomVarStatSansType(NumVarSelectCouleur)
        ' Utiliser l'objet path
        '<path
        'style="fill:#ffffff;stroke:#000000;stroke-width:0.28444597px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1"
        'd="M 202.441 50.0242 
        'L 15651.6 50.0242 
        'L 15651.6 29372.1 
        'L 202.441 29372.1 
        'L 15651.6 29372.1 
        'L 202.441 50.0242 
        'Z " />".

        'Ecriture du groupe de layer Nuages de point
        FileStreamAI.WriteLine("<g")
        ' The layer and its id join the circle variable and the colour variable with " + ".
        FileStreamAI.WriteLine("inkscape:Label=""" & NomVarStatCercle & " + " & NomVarStatCouleur & """")
        FileStreamAI.WriteLine("inkscape:groupmode=""layer""")
        FileStreamAI.WriteLine("id=""" & NomVarStatCercle & " + " & NomVarStatCouleur & """>")

        'Ecrire les nuages de point

        Dim TailleCercles = CDbl(Fform1.NumericUpDown4.Value) * Facteur_AI_EcranX / 2 'Choix sur 10 diamètres possibles
        TailleCercles *= 1.1


        '################## Parcourir les variables Choro ############################

        Dim NumChoro = UBound(CarteChoro)

        'Texte des valeurs manquantes
        Dim TexteManquant = RechercheResource("T0283")

        Dim NbSommets As Long
        Dim CoulChoroSurface, CoulChoroContour, CoulPointNuages As String
        Dim ValStatCercle As String
        Dim NomModal As String
        Dim TypeNumAlphaColor As Long

        Dim Titre As String
        Dim NumPointsNuages As Long
        Dim TailleCategorie As String
        Dim CoordNuageX, CoordNuageY As Double
        Dim ValStat As Double
        Dim Nbarre As Long
        Dim PosDensite As Long
        Dim TailleCercleProportionnel As Double

        'graphique Photoshop
        For i = 1 To NumChoro
            With CarteChoro(i)

                'FILTRER SI FILTRE CHAMP
                'Voir les diff entree selectionVariable
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" _
                    AndAlso Not TRACER_CARTES_ECRAN.IsFiltrer(.ValeurModalChoro) Then
                    GoTo SUIVANT
                End If

                'Logique dans selectionvariables
                NbSommets = .NumCoordAI
                'Attention, les surfaces choropletes doivent être sous forme unibande RVB
                'car elles peuvent être colorisées avec Photoshop
                '3 couleurs : C'est alors un type image RVB
                CoulChoroSurface = .CouleurChoroSurfacePost
                CoulChoroSurface = CouleurHexaSVG(CoulChoroSurface)

                'Couleur des contours
                If Fform1.CheckBox3.Checked = True Then
                    CoulChoroContour = .CouleurChoroContourPost 'Contour normal
                    CoulChoroContour = CouleurHexaSVG(CoulChoroContour)
                Else 'Surface seulement  
                    CoulChoroContour = "none" 'Pas de contour : suite logique issue de TracerCartesInkscape
                End If

                Dim LineWidth = "0.2"

                ''################## Ecrire maintenant le polygone choroplete ###########################################


                FileStreamAI.WriteLine("<path") 'SODIPODI:nodetypes="cccsc" inkscape:connector-curvature="0"
                'objet path :  problème des espaces ?
                'Flux de données : L 0 -5.83 L 9.96 -5.83 L 9.96 47.69 L -0.87 47.69 L 0 47.69 Z 
                Dim ligne As String
                ligne = "style=""fill:#" & CoulChoroSurface & ";"
                ligne = ligne & "fill-rule:evenodd;"
                ligne = ligne & "stroke:#" & CoulChoroContour & ";"
                ligne = ligne & "stroke-width:" & LineWidth & "px;"
                ligne = ligne & "stroke-linecap:butt;"
                ligne = ligne & "stroke-linejoin:miter;"
                ligne = ligne & "stroke-opacity:1"""
                FileStreamAI.WriteLine(ligne)

                ligne = "d="""
                '  <path
                'style="fill:#ffffff;stroke:#000000;stroke-width:0.28444597px;stroke-linecap:butt;stroke-linejoin:miter;stroke-opacity:1"
                'd="M 202.441 50.0242 
                'L 15651.6 50.0242 
                'L 15651.6 29372.1 
                'L 202.441 29372.1 
                'L 15651.6 29372.1 
                'L 202.441 50.0242 
                'Z " />".

                ''Attention : Y inversé conformément au SVG
                ligne = ligne & "M " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                For j = 1 To NbSommets - 1
                    ligne = ligne & "L " & Str(Math.Round(.CoordChoroAI(j).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(j).Y, 4))) & " "

                Next
                ligne = ligne & "L " & Str(Math.Round(.CoordChoroAI(0).X, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(.CoordChoroAI(0).Y, 4))) & " "
                ligne = ligne & "z "
                ligne = ligne & """"
                FileStreamAI.WriteLine(ligne)

                'Pour identifier l'objet en tant que shape : id
                Dim IdenChoro = ""
                Dim ValeurChoroTexte As String
                Dim Titre1 = ""
                Dim Titre2 = ""
                ligne = ""
                Dim ValStatDiam = .ValeurStatNuagesSignee
                If ValStatDiam = -1E+99 Then
                    IdenChoro = .IdenChoro & " " & .NomChoro & " [" & NomVarStatCercle & "= " _
                        & TexteManquant & "]"

                Else 'Faire afficher la valeur de la variable carroyée 
                    IdenChoro = .IdenChoro & " " & .NomChoro & " [" & NomVarStatCercle & "= " & Str(Math.Round(ValStatDiam, 4)) & "]"
                    IdenChoro = IdenChoro & " [" & RechercheResource("T0304") & " :" & Str(.NumPointsNuages) & "]"
                End If
                'Valeur à afficher pour les choropletes
                Select Case TypeStat(NumVarSelectCouleur)
                    Case "TypeRapport"
                        ' A ratio variable counts as a density when its list name contains DENSI
                        ' or DICHT. The name is upper-cased first, so the binary comparison
                        ' ignores case.
                        PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DENSI", CompareMethod.Binary)
                        If PosDensite = 0 Then
                            PosDensite = InStr(1, UCase(Fform1.ListBox1.SelectedItem), "DICHT", CompareMethod.Binary)
                        End If

                        If PosDensite > 0 Then 'on est en DENSITE
                            Try
                                ' Density variables are stored as logarithms, so the label shows
                                ' the exponential rounded to 2 decimals. For example, a stored
                                ' 2.302585 is shown as 10.
                                ValeurChoroTexte = Math.Round(Math.Exp(.ValeurStatChoro), 2).ToString
                            Catch ex As Exception
                            End Try
                        Else 'sinon ce n'est pas une densite
                            ValeurChoroTexte = .ValeurStatChoro.ToString
                        End If

                    Case Else 'case variable qualitative nominal, ordinal
                        ValeurChoroTexte = .ValeurModalChoro.ToString

                End Select

                'Inclure la variable qualitative  nominal, ordinal dans le nom entité 
                If ValeurChoroTexte = StringManquant Then
                    IdenChoro = IdenChoro & "  [" & NomVarStatCouleur & "= " & TexteManquant & "]"
                Else
                    IdenChoro = IdenChoro & " [" & NomVarStatCouleur & "= " & ValeurChoroTexte & "]"
                End If

                Titre1 = "    " & IdenChoro 'pour tous inputs
                ' The id carries both variables, the point count and the area index, so each area
                ' can be identified in the editor.
                FileStreamAI.WriteLine("id=""n°" & i.ToString & " " & Titre1 & """" & " " & "/>")

                'Ecriture et calcul des points
                NumPointsNuages = .NumPointsNuages  'Pays simples : a 1, représentés par le point 
                If NumPointsNuages > 0 Then
                    CoulPointNuages = .CouleurPointNuagesPost
                    CoulPointNuages = CouleurHexaSVG(CoulPointNuages)
                    FileStreamAI.WriteLine("<g id=""" & .IdenChoro & """>")  'ouvrir le groupe de nom Choro
                    'Tracer des points de taille fixe

                    For np = 1 To NumPointsNuages
                        Select Case YaAffichageMultiple
                            Case False ' "Points de rayon unique"
                                ligne = "<circle cx=""" & Str(.CoordNuagesAI(np).X) & """ cy=""" & Str(RetournerCoordYSVG(.CoordNuagesAI(np).Y)) & """ r=""" & Str(TailleCercles) & """" _
                        & " fill=""" & CoulPointNuages & """" _
                        & " stroke=""" & CoulPointNuages & """" _
                        & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CoulPointNuages & ";stroke-opacity:1;fill:#" & CoulPointNuages & ";fill-opacity:1"" "
                            Case True ' "Points de rayon variable sur 5 classes"
                                ligne = "<circle cx=""" & Str(.CoordNuagesAI(np).X) & """ cy=""" & Str(RetournerCoordYSVG(.CoordNuagesAI(np).Y)) & """ r=""" & Str(TailleCercles * 3.5) & """" _
                        & " fill=""" & CoulPointNuages & """" _
                        & " stroke=""" & CoulPointNuages & """" _
                        & " stroke-width=""" & Str(0) & "px"" style=""stroke:#" & CoulPointNuages & ";stroke-opacity:1;fill:#" & CoulPointNuages & ";fill-opacity:1"" "
                        End Select
                        FileStreamAI.WriteLine(ligne & " />")
                    Next np


                    FileStreamAI.WriteLine("</g>") 'refermer le groupe de nom Choro
                End If

            End With
' A filtered-out area jumps here and writes nothing.
SUIVANT:
        Next i

        FileStreamAI.WriteLine("</g>") 'fermer le layer de nom stat en cours

        'Creation Layer Ineksakpe pour la Legende/source
        CarteHabillageSVG() 'entité Habillage
        'Ecrire la Légende de l'ensemble des distributions (Choro continues + cercles + covariances)
        '' Legende de tous les types de carte
        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then 'LEGENDE CHORO RAPPORT
            C1b_ChoroRapportLegendeSVG() 'Echelle des choros rapports assossiées au cercles
            C1d_ChoroRapportHistogrammeSVG() 'HISTO CHORO RAPPORT EN DESSOUS DE LA LEGENDE
        Else
            C2b_ChoroNominaleLegendeSVG()
            C2d_ChoroNominaleDiagramBatonsSVG()
        End If

        'LEGENDE DES NUAGES DE POINTS
        C7e_NuagesColoresLegendeSVG()

        FileStreamAI.WriteLine("</svg>") 'fermeture du prog Inkscape

        FileStreamAI.Close()

Fin:
    End Sub

End Module
