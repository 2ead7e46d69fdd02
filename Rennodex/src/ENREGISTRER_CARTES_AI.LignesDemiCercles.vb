' Writes map drawings as text AI files through the shared StreamWriter FileStreamAI, using layers
' bracketed by %AI5_BeginLayer and LB/%AI5_EndLayer and PostScript-style path operators (m, l, S,
' f, w, d). C15a and C20a each produce a whole file in a fixed order: choose a file name, open the
' stream, write the prologue, then CarteHabillageAI, then their own data layer, then legends, then
' EcrireTrailerAI, then close the stream. C15b and C13a only append layers to a stream that is
' already open, so they must run between the prologue and the trailer. Module-level state such as
' TypeCarteEnCours, VieuxPostscript and the CarteEnLignes and LegendeCarteCercle arrays chooses
' what is drawn and how it is labelled.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Module ENREGISTRER_CARTES_AI

    ''' <summary>
    ''' Produces the full AI file for a line map. The ByRef argument returns the file name that was
    ''' used. Outside macro mode the user is asked for a name, and that name is copied into
    ''' FichierCarteMacro so a later macro run writes to the same file. In macro mode the name is
    ''' read back from FichierCarteMacro and nobody is asked.
    ''' </summary>
    Public Sub C15a_LignesColoreesTracerAI(ByRef FichierCarteEnregistree As String)

        Dim NomVarLigne As String = ""
        Dim NomVarCouleur As String = ""

        'Si PAS MODE MACRO EN COURS
        If Not YaMacroEnCours Then

            'Demander nom du fichier carte à enregistrer
            FichierCarteEnregistree = NommerFichierAI()
            ' An empty name cancels the export before any StreamWriter is created, so no file is
            ' touched.
            If FichierCarteEnregistree = "" Then Exit Sub

            'Récupérer nom de fichier de la carte Macro
            FichierCarteMacro = FichierCarteEnregistree
        Else
            'Récupérer FichierCarteMacro pour l'enregistrer
            FichierCarteEnregistree = FichierCarteMacro
        End If

        'Initialisations carte AI
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        ' The prologue has to be the first thing in the file. The habillage layers come next, so
        ' the data layer written below sits after them in layer order.
        EcrirePrologueAI()

        'Écrire tracé couches AI si existent
        'et écrire textes et symboles sur layer Habillage après la dernière couche AI
        CarteHabillageAI()

        Dim ChaineAI As String
        'Write Color And Point of each Line
        Dim NumCoordLignePost As Long
        Dim ChaineTexte As String
        Dim ValeurStat As Double
        Dim ChaineStatLigne As String
        Dim ChaineStatCouleur As String
        Dim ChaineType As String = TypeCarteEnCours
        ' The layer title differs by map type. "Lignes" uses the line variable alone, and
        ' "LignesColorees" joins the line and colour variable names with " & ". Any other type
        ' writes no layer header here.
        Select Case ChaineType
            Case "Lignes"
                NomVarLigne = NomVarStatSansType(NumVarSelectCercle)
                ChaineAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & NomVarLigne & ") Ln"
                ' RecoderTexteAI encodes the variable names before they go inside the
                ' parenthesised layer name.
                ChaineAI = RecoderTexteAI(ChaineAI)
                FileStreamAI.WriteLine(ChaineAI)

            Case "LignesColorees"
                NomVarLigne = NomVarStatSansType(NumVarSelectCercle)
                NomVarCouleur = NomVarStatSansType(NumVarSelectCouleur)
                ChaineAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & _
                                         "(" & NomVarLigne & " & " & NomVarCouleur & ") Ln"
                ChaineAI = RecoderTexteAI(ChaineAI)
                FileStreamAI.WriteLine(ChaineAI)
        End Select

        ' Lines are written from the last entry down to index 1, so index 0 is never drawn.
        ' Objects written later in the file paint over earlier ones, so entry 1 ends up on top.
        For j As Long = UBound(CarteEnLignes) To 1 Step -1
            With CarteEnLignes(j)
                ' Only when the colour variable is nominal, a line whose category is rejected by
                ' IsFiltrer is skipped completely. With other variable types every line passes
                ' this test.
                If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then If Not IsFiltrer(.ValeurStatCouleur) Then GoTo SuivantLigneFiltrer
                With CarteEnLignes(j)
                    NumCoordLignePost = .NumCoordAI
                    ' A path needs at least a start point and one more point. Lines with 0 or 1 AI
                    ' coordinates are skipped.
                    If NumCoordLignePost < 2 Then GoTo SuivantLigneFiltrer

                    'Write each Point Coord of Line if >=2 and Line not Hidden
                    If .ValeurStatLigneSignee = -1.0E+99 Or .ValeurStatLigneAbs = 0 Then
                        ' The branch covers a missing value (the -1.0E+99 sentinel) or a zero
                        ' magnitude. Such a line is drawn as a thin 0.1-wide dash 6-3 in the
                        ' line's own colour, and its note text is the T0302 resource instead of a
                        ' value. C15b checks the same condition when it decides to show the
                        ' "missing" legend sample.
                        ChaineStatLigne = "0.1 w [6 3 6 3 6 3 ]0 d"
                        FileStreamAI.WriteLine(ChaineStatLigne)
                        FileStreamAI.WriteLine(.CouleurLignePost)
                        ChaineStatLigne = Str(Round(.CoordLigneAI(0).X, 4)) & " " &
                                          Str(Round(.CoordLigneAI(0).Y, 4)) & " m"
                        FileStreamAI.WriteLine(ChaineStatLigne)
                        ' The path is one moveto at point 0, then a lineto for each of points 1 to
                        ' NumCoordAI-1, then S to stroke it open. For example, NumCoordAI = 3
                        ' writes one "m" line, two "l" lines and "S". Coordinates are rounded to 4
                        ' decimals, and Str always uses a dot.
                        For k As Long = 1 To NumCoordLignePost - 1
                            ChaineStatLigne = Str(Round(.CoordLigneAI(k).X, 4)) & " " &
                                              Str(Round(.CoordLigneAI(k).Y, 4)) & " l"
                            FileStreamAI.WriteLine(ChaineStatLigne)
                        Next
                        ChaineStatLigne = "S"
                        FileStreamAI.WriteLine(ChaineStatLigne)
                        ChaineStatCouleur = RechercheResource("T0302")
                        ChaineTexte = "/AdobeNoteAttribute (" & ChaineStatCouleur & ") XT"
                        ChaineTexte = RecoderTexteAI(ChaineTexte)
                        FileStreamAI.WriteLine(ChaineTexte)
                    Else
                        'Write Width of Line
                        If .ValeurStatLigneSignee < 0 Then
                            'Symbole fer
                            ChaineStatLigne = Str(Round(.EpaisseurLigneAI, 4)) & " w" & " [4 4 4 4 4 4 ]0 d"
                            ' A negative signed value gets the computed width EpaisseurLigneAI
                            ' with a 4-4 dash pattern.
                            FileStreamAI.WriteLine(ChaineStatLigne)
                        Else
                            'Symbole Oubli
                            ChaineStatLigne = Str(Round(.EpaisseurLigneAI, 4)) & " w" & " [0 0 0 0 0 0 ]0 d"
                            ' A non-negative value sets round caps and joins (1 J 1 j) and then
                            ' the solid pattern. Nothing in the loop resets J/j, so that cap and
                            ' join setting carries over to every line written after it.
                            FileStreamAI.WriteLine("1 J 1 j")
                            FileStreamAI.WriteLine(ChaineStatLigne)
                        End If

                        'Write Color of Line
                        FileStreamAI.WriteLine(.CouleurLignePost)

                        'Write each Point Coord of Line if >=2 and Line not Hidden
                        ChaineStatLigne = Str(Round(.CoordLigneAI(0).X, 4)) & " " &
                                          Str(Round(.CoordLigneAI(0).Y, 4)) & " m"
                        FileStreamAI.WriteLine(ChaineStatLigne)
                        ' The point loop is the same as in the missing-value branch: point 0 is
                        ' moved to, each later point is joined with "l", and "S" strokes the open
                        ' path.
                        For k As Long = 1 To NumCoordLignePost - 1
                            ChaineStatLigne = Str(Round(.CoordLigneAI(k).X, 4)) & " " &
                                              Str(Round(.CoordLigneAI(k).Y, 4)) & " l"
                            FileStreamAI.WriteLine(ChaineStatLigne)
                        Next
                        ChaineStatLigne = "S"
                        FileStreamAI.WriteLine(ChaineStatLigne)

                        'Write Name and Value of Line
                        ChaineStatCouleur = ""
                        ' The note reads "Iden Nom [Var= value]". Str gives positive numbers a
                        ' leading space, so 12.34567 is written as " 12.3457". When
                        ' VieuxPostscript is set, no text is built, and the note line below is
                        ' still written with empty parentheses.
                        Select Case TypeCarteEnCours
                            Case "Lignes"
                                If Not VieuxPostscript Then
                                    'PSTricks
                                    ValeurStat = .ValeurStatLigneSignee
                                    ChaineStatCouleur = ""
                                    If ValeurStat = -1.0E+99 Then
                                        ChaineStatCouleur = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & RechercheResource("T0283") & "]"
                                    Else
                                        ChaineStatCouleur = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & Str(Round(ValeurStat, 4)) & "]"
                                    End If
                                End If

                            Case "LignesColorees"
                                If Not VieuxPostscript Then
                                    'PSTricks
                                    ValeurStat = .ValeurStatLigneSignee
                                    If ValeurStat = -1.0E+99 Then
                                        ChaineStatCouleur = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & RechercheResource("T0283") & "]"
                                    Else
                                        ChaineStatCouleur = .IdenLigne & " " & .NomLigne & " [" & NomVarLigne & "= " & Str(Round(ValeurStat, 4)) & "]"
                                    End If
                                    ' In coloured maps the colour category is appended to the
                                    ' note, and StringManquant is shown with the T0283 resource
                                    ' text instead of the raw value.
                                    Select Case .ValeurStatCouleur
                                        Case StringManquant
                                            ChaineStatCouleur = ChaineStatCouleur &
                                                "  [" & NomVarCouleur & "= " & RechercheResource("T0283") & "]"

                                        Case Else
                                            ChaineStatCouleur = ChaineStatCouleur &
                                                " [" & NomVarCouleur & "= " & .ValeurStatCouleur & "]"
                                    End Select
                                End If
                        End Select
                        ChaineTexte = "/AdobeNoteAttribute (" & ChaineStatCouleur & ") XT"
                        ChaineTexte = RecoderTexteAI(ChaineTexte)
                        FileStreamAI.WriteLine(ChaineTexte)
                    End If
                End With
            End With
SuivantLigneFiltrer:
        Next

        'Reset StyleStatLigne: noir
        ChaineStatLigne = "[]0 d"

        ' The dash pattern is reset to solid after the last line so that legend strokes drawn
        ' later do not inherit a dash.
        FileStreamAI.WriteLine(ChaineStatLigne)
        Dim Fin As String
        Fin = "%AI5_EndLayer--"
        ' "LB" closes the layer opened above and %AI5_EndLayer-- marks its end. Each BeginLayer in
        ' this module is paired this way.
        Fin = "LB" & vbCrLf & Fin
        FileStreamAI.WriteLine(Fin)

        'Écrire légende et diagramme des couleurs
        Select Case TypeCarteEnCours
            ' A colour legend is added only for coloured line maps. A ratio variable gets the
            ' ratio legend and histogram, and any other variable type gets the nominal legend and
            ' bar diagram.
            Case "LignesColorees"
                If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                    C1b_ChoroRapportLegendeAI()
                    C1d_ChoroRapportHistogrammeAI()
                Else
                    C2b_ChoroNominaleLegendeAI()
                    C2d_ChoroNominaleDiagramBatonsAI()
                End If
        End Select

        ' The width legend is always called, but it writes nothing when YaEpaisseurLigneConstante
        ' is set.
        C15b_LignesLegendeAI()

        'Écrire Trailer carte AI
        EcrireTrailerAI()
        'Fermer Distri
        FileStreamAI.Close()
    End Sub

    ''' <summary>
    ''' Adds a separate legend layer for line widths. It holds one horizontal sample stroke for each
    ''' ticked legend class in LegendeCarteCercle, then optional samples for negative and missing
    ''' values. The whole body is skipped when the line width is constant.
    ''' </summary>
    Private Sub C15b_LignesLegendeAI()

        Dim nLignes As Short
        Dim nLignesTrace As Short
        Dim EcritureStatLigneWidth As String = ""
        Dim NomVarLigne As String
        Dim NomCercleLegende As String
        Dim ChaineStatLigne As String
        Dim EcritureNomCercleLegende As String
        Dim ValeurLegende As String

        'EPAISSEUR CONSTANTE
        'Écrire texte Légende Valeur / Epaisseur constante
        'si YaEpaisseurLigneConstante Patienter et attendre écriture totalité Lignes
        If Not YaEpaisseurLigneConstante Then
            'Ecrire Titre Lignes Signee et Non Signee sur Layer Legende
            Dim SauvNomVarLigne As String
            'Récupérer nom de la variable
            SauvNomVarLigne = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItem
            'Écrire Titre Lignes Signee et Non Signees
            NomVarLigne = RechercheResource("T0303") & " " & SauvNomVarLigne
            'Ecrire Titre dossier layer Legende
            Dim ChaineAI As String = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & "(" & NomVarLigne & ") Ln"
            ' The layer name is the T0303 resource followed by the variable currently selected in
            ' ListBox4.
            ChaineAI = RecoderTexteAI(ChaineAI)
            FileStreamAI.WriteLine(ChaineAI)

            Dim yDepartLigneAI As Double
            Dim xDepartLigneAI As Double
            Dim xFinLigneAI As Double
            Dim EcritureEpaisseurLigneSortieLegende As String = ""
            Dim ChaineX As String
            Dim ChaineTexte As String = ""
            Dim ValeurStat As Double

            'Écrire Titre Cercles Légende et Valeurs Stat Centrées à Droite
            Select Case TypeCarteEnCours
                ' A coloured map stacks this legend below the colour legend, continuing from
                ' LegendeLastYPost. Other map types start at the top of all layers and first write
                ' the identity text.
                Case "LignesColorees"
                    'Cumulatif
                    yDepartLigneAI = LegendeLastYPost

                Case Else
                    yDepartLigneAI = Round(YmaxTousCalques, 4)
                    IdentiteEcrireTexteAI(FileStreamAI)
            End Select
            'Grande Nouveauté: laisser la carte respirer et se poser !
            xDepartLigneAI = Round(XmaxTousCalques + 20, 4)
            ' The legend column starts 20 units to the right of the rightmost layer extent. The
            ' title uses size 10, and the first sample sits 15 units lower. Value text is
            ' right-justified at xDepart+80 and names start at xDepart+90.
            EcrireTexteAI(xDepartLigneAI, yDepartLigneAI, RecoderTexteAI(SauvNomVarLigne), FileStreamAI, 10)
            'Descendre texte
            yDepartLigneAI -= 15
            xFinLigneAI = xDepartLigneAI + 45

            Dim SauvNumCercleLegende As Long = 0
            ' Up to six legend classes (slots 0 to 5) are examined, and SauvNumCercleLegende
            ' advances by one each pass, whether the slot is drawn or skipped.
            For nLignesTrace = 0 To 5 'Max: tous: manque carre gris blanc
                nLignes = -1
                ' Panel7 controls are grouped three per slot by index\3, and the first control of
                ' each group is checked with a late-bound .checked. For example, slot 2 reads
                ' control 6. Unchecked skips the slot and checked draws it. If the panel has too
                ' few controls, the slot is drawn.
                For Each Chose As Object In FICHIER_UTILITAIRES.Fform1.Panel7.Controls
                    nLignes += 1
                    If SauvNumCercleLegende = nLignes \ 3 Then
                        If Chose.checked = False Then
                            GoTo SuivantTracer
                        Else
                            Exit For
                        End If
                    End If
                Next
                ' Each sample is a 40-unit horizontal stroke whose width is the class's
                ' RayonCercleAI. The next sample is placed lower by that width plus 12. For
                ' example, y = 500 with a width of 4 moves to 484.
                With LegendeCarteCercle(SauvNumCercleLegende)
                    FileStreamAI.WriteLine("0 J 0 j")
                    'Symbole Oubli : noir
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    EcritureEpaisseurLigneSortieLegende = Str(Round(.RayonCercleAI, 4)) & " w" & " [0 0 0 0 0 0 ]0 d"
                    FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                    ChaineX = Str(Round(xDepartLigneAI, 4))
                    EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " m"
                    FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                    ChaineX = Str(Round(xDepartLigneAI + 40, 4))
                    EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " l"
                    FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                    ChaineTexte = "S"
                    FileStreamAI.WriteLine(ChaineTexte)
                    NomCercleLegende = .NomCercle
                    ' Colons in the class name are replaced with spaces before the name is used in
                    ' the note and the label.
                    NomCercleLegende = Replace(NomCercleLegende, ":", " ")
                    EcritureNomCercleLegende = ""
                    If Not VieuxPostscript Then
                        EcritureNomCercleLegende = "/AdobeNoteAttribute (" & NomCercleLegende & " [" & SauvNomVarLigne & "=" & Str(LegendeCarteCercle(SauvNumCercleLegende).ValeurStatCercleSignee) & "])" & " XT"
                        EcritureNomCercleLegende = RecoderTexteAI(EcritureNomCercleLegende)
                        FileStreamAI.WriteLine(EcritureNomCercleLegende)
                    End If
                    'Valeur stat Localisation façon PS
                    ValeurStat = RennodexEnglishToLocal(LegendeCarteCercle(SauvNumCercleLegende).ValeurStatCercleSignee)
                    ValeurLegende = ValeurStat
                    EcrireTexteJustifDroiteAI(xFinLigneAI + 35, yDepartLigneAI, ValeurLegende, FileStreamAI, 8)
                    'Write Name
                    EcrireTexteAI(xFinLigneAI + 45, yDepartLigneAI, NomCercleLegende, FileStreamAI, 8)
                    yDepartLigneAI = yDepartLigneAI - .RayonCercleAI - 12
                End With
SuivantTracer:
                SauvNumCercleLegende += 1
            Next

            Dim YaValeurNegative As Boolean = False
            Dim YaValeurManquante As Boolean = False
            For k = 1 To UBound(CarteEnLignes)
                If CarteEnLignes(k).ValeurStatLigneSignee < 0 And CarteEnLignes(k).ValeurStatLigneSignee <> -1.0E+99 Then YaValeurNegative = True
                If CarteEnLignes(k).ValeurStatLigneSignee = -1.0E+99 Or CarteEnLignes(k).ValeurStatLigneSignee = 0 Then YaValeurManquante = True
            Next

            'Titre: Relevement Defaveur - Pas traité si signees
            If YaValeurNegative Then
                ' The negative-value sample uses a width of 2 with a 4-4 dash, 10 units below the
                ' last sample. It is black on coloured maps and an RGB blue stroke otherwise, and
                ' it is labelled with T0282 at xDepart+55.
                EcritureStatLigneWidth = "2 w [4 4 4 4 4 4 ]0 d"
                FileStreamAI.WriteLine(EcritureStatLigneWidth)
                Select Case TypeCarteEnCours
                    Case "LignesColorees"
                        FileStreamAI.WriteLine(CouleurContoursGdiToAI(Color.Black))
                    Case Else
                        FileStreamAI.WriteLine("0.00 0.00 1.00 RG")
                End Select
                yDepartLigneAI = yDepartLigneAI - 10
                ChaineX = Str(Round(xDepartLigneAI, 4))
                EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " m"
                FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                ChaineX = Str(Round(xDepartLigneAI + 40, 4))
                EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " l"
                FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                ChaineStatLigne = "S"
                FileStreamAI.WriteLine(ChaineStatLigne)

                EcritureNomCercleLegende = ""
                If Not VieuxPostscript Then
                    EcritureNomCercleLegende = "/AdobeNoteAttribute (" & RechercheResource("T0282") & ") XT"
                    EcritureNomCercleLegende = RecoderTexteAI(EcritureNomCercleLegende)
                    FileStreamAI.WriteLine(EcritureNomCercleLegende)
                End If
                EcritureNomCercleLegende = RechercheResource("T0282")
                EcrireTexteAI(xFinLigneAI + 10, yDepartLigneAI, EcritureNomCercleLegende, FileStreamAI, 8)
            End If

            'Titre: Oubli
            If YaValeurManquante Then
                ' The missing-value sample repeats C15a's 0.1-wide 6-3 dash, black on coloured
                ' maps and blue otherwise, and is labelled with the T0283 text.
                EcritureStatLigneWidth = "0.1 w [6 3 6 3 6 3 ]0 d"
                FileStreamAI.WriteLine(EcritureStatLigneWidth)
                Select Case TypeCarteEnCours
                    Case "LignesColorees"
                        'Symbole Relevement Defaveur : noir
                        FileStreamAI.WriteLine(CouleurContoursGdiToAI(Color.Black))
                    Case Else
                        FileStreamAI.WriteLine(CouleurContoursGdiToAI(Color.Blue))
                End Select
                yDepartLigneAI = yDepartLigneAI - 10
                ChaineX = Str(Round(xDepartLigneAI, 4))
                EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " m"
                FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                ChaineX = Str(Round(xDepartLigneAI + 40, 4))
                EcritureEpaisseurLigneSortieLegende = ChaineX & " " & Str(Round(yDepartLigneAI, 4)) & " l"
                FileStreamAI.WriteLine(EcritureEpaisseurLigneSortieLegende)
                ChaineStatLigne = "S"
                FileStreamAI.WriteLine(ChaineStatLigne)
                EcritureNomCercleLegende = ""
                If Not VieuxPostscript Then
                    EcritureNomCercleLegende = "/AdobeNoteAttribute (" & RechercheResource("T0283") & ") XT"
                    EcritureNomCercleLegende = RecoderTexteAI(EcritureNomCercleLegende)
                    FileStreamAI.WriteLine(EcritureNomCercleLegende)
                End If
                EcritureNomCercleLegende = RechercheResource("T0283")
                EcrireTexteAI(xFinLigneAI + 10, yDepartLigneAI, EcritureNomCercleLegende, FileStreamAI, 8)
            End If


            'Write end of layer
            Dim Fin As String = "%AI5_EndLayer--"
            ' This closes the legend layer opened at the start of the block.
            Fin = "LB" & vbCrLf & Fin
            FileStreamAI.WriteLine(Fin)

        End If

    End Sub

    ''' <summary>
    ''' Appends a graph layer to an already open FileStreamAI. It draws one straight segment for
    ''' each coadjacency pair, between the first AI coordinates of the two units of the circle
    ''' layer. It neither opens nor closes the stream, so the caller must run it between the
    ''' prologue and the trailer.
    ''' </summary>
    Public Sub C13a_ChoroGrapheTracerAI()

        Dim SauvLigneWidth As String = ""
        Dim Couleur As String
        Dim TitreCercleLegende As String

        Dim ChaineAI As String 'StyleStatCercle Width & Color End
        'Initialiser séquence écriture 1 Layer "Symboles Proportionnels"
        TitreCercleLegende = RechercheResource("T0122")
        ChaineAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 -1 153 0 51 0 50 Lb" & vbCrLf & "(" & TitreCercleLegende & ") Ln"
        ChaineAI = RecoderTexteAI(ChaineAI)
        FileStreamAI.WriteLine(ChaineAI)
        Couleur = "0 0 0 XA" 'Couleur depart Noir
        FileStreamAI.WriteLine(Couleur)

        'Memoriser dans tableaux tous les ident et coord de chaque cercle
        'Le tableau est dimentionner à UBound +1
        Dim uCals As Long = FondAI(CalqueCarteCercle).NumUnitesCalqueAI
        Dim ChercheCoord(uCals) As String
        Dim Figure(uCals) As PointF
        With FondAI(CalqueCarteCercle)
            For j = 1 To uCals
                With .DataCalque(j)
                    ChercheCoord(j) = .Iden

                    ' Each unit is represented by its first AI coordinate, CoordAI(1), which is
                    ' the point the segment ends attach to.
                    Figure(j) = .CoordAI(1)
                End With
            Next
        End With

        Dim ChaineVecteur As String
        Dim ChainePeriodeSuivante As Long
        Dim FinChaineIdentitesCoadjacentes As Long
        Dim ChaineIdenCoad1 As String
        Dim ChaineIdenCoad2 As String
        Dim PosSeparateur As Long
        Dim ChaineTexte As String
        Dim NumCoord1 As Long
        Dim NumCoord2 As Long
        Dim CoordFigure As Double
        Dim ChaineCercle As String
        Dim ChaineStyle As String
        Dim ChaineStatGraphe As String

        'Recopier chaine coadjacence, couper en chaines legende
        ChaineVecteur = CoadjacencesChoro(nCartesCoadjacencesChoro)

        ' The string holds a prefix, then "&", then the record count, then "#", then records of
        ' the form "id1§id2§flag#". For example, "x&2#A§B§0#B§C§ 1#" gives a count of 2, then the
        ' records A,B,"0" and B,C,"1", since LTrim removes the space. Without an "&", InStr
        ' returns 0 and parsing starts at the first character.
        ChainePeriodeSuivante = InStr(1, ChaineVecteur, "&") + 1
        ChaineVecteur = Mid(ChaineVecteur, ChainePeriodeSuivante)
        ChainePeriodeSuivante = InStr(1, ChaineVecteur, "#")
        FinChaineIdentitesCoadjacentes = Val(Mid(ChaineVecteur, 1, ChainePeriodeSuivante - 1))

        ChaineVecteur = Mid(ChaineVecteur, ChainePeriodeSuivante + 1)
        For NumCoadjacence As Long = 1 To FinChaineIdentitesCoadjacentes
            ChainePeriodeSuivante = InStr(1, ChaineVecteur, "#")
            ChaineTexte = Mid(ChaineVecteur, 1, ChainePeriodeSuivante - 1)
            PosSeparateur = InStr(1, ChaineTexte, "§")
            ChaineIdenCoad1 = Mid(ChaineTexte, 1, PosSeparateur - 1)
            ChaineTexte = Mid(ChaineTexte, PosSeparateur + 1)
            PosSeparateur = InStr(1, ChaineTexte, "§")
            ChaineIdenCoad2 = Mid(ChaineTexte, 1, PosSeparateur - 1)
            ChaineStatGraphe = LTrim(Mid(ChaineTexte, PosSeparateur + 1))
            ' The rest of the string advances even when a pair is not drawn, which keeps the
            ' following records aligned.
            ChaineVecteur = Mid(ChaineVecteur, ChainePeriodeSuivante + 1)

            NumCoord1 = Array.IndexOf(ChercheCoord, ChaineIdenCoad1)
            NumCoord2 = Array.IndexOf(ChercheCoord, ChaineIdenCoad2)
            ' A pair is drawn only if both identifiers are found in the layer. Flag "0" gives a
            ' 1.5 width and "1" gives 0.6. Any other flag rewrites the previous record's width,
            ' which is empty for the very first record.
            If NumCoord1 > -1 And NumCoord2 > -1 Then
                Select Case ChaineStatGraphe
                    Case "0"
                        SauvLigneWidth = "1.5 w"
                    Case "1"
                        SauvLigneWidth = "0.6 w"
                End Select
                FileStreamAI.WriteLine(SauvLigneWidth)
                CoordFigure = Figure(NumCoord1).X
                ChaineTexte = Str(Round(CoordFigure, 4))
                CoordFigure = Figure(NumCoord1).Y
                ChaineCercle = ChaineTexte & " " & Str(Round(CoordFigure, 4)) & " m"
                FileStreamAI.WriteLine(ChaineCercle)

                CoordFigure = Figure(NumCoord2).X
                ChaineTexte = Str(Round(CoordFigure, 4))
                CoordFigure = Figure(NumCoord2).Y
                ChaineCercle = ChaineTexte & " " & Str(Round(CoordFigure, 4)) & " l"
                FileStreamAI.WriteLine(ChaineCercle)

                ChaineStyle = " S"
                FileStreamAI.WriteLine(ChaineStyle)
                ChaineTexte = ""
                If Not VieuxPostscript Then
                    ' The note names the segment as "id1 - id2".
                    ChaineTexte = ChaineIdenCoad1 & " - " & ChaineIdenCoad2
                    ChaineTexte = "/AdobeNoteAttribute (" & ChaineTexte & ") XT"
                    ChaineTexte = RecoderTexteAI(ChaineTexte)
                    FileStreamAI.WriteLine(ChaineTexte)
                End If
            End If
        Next
        Dim Fin As String
        Fin = "%AI5_EndLayer--"
        Fin = "LB" & vbCrLf & Fin
        FileStreamAI.WriteLine(Fin)
    End Sub

    ''ENREGISTRER CARTE DE CERCLES MULTIPLES AI
    Private Sub C20a_CerclesMultiplesTracerAI()
        ' Produces the full AI file for paired half-discs. Each unit carries two values, and each
        ' value is drawn as a filled half-disc with radius RayonCercleAI(index). The half-disc is
        ' outlined in black and given a note, unless VieuxPostscript is set.
        Dim ChaineAI As String
        Dim TitreCercleLegende As String
        Dim StyleCirconference1 As String
        Dim StyleCirconference2 As String
        Dim Circonference As String
        Dim FichierCarteEnregistree As String
        Dim ChaineStatCercle As String
        Dim ValeurStat As Double
        Dim RayonCercle As Double
        Dim EcritureStatCercle As String
        Dim RayonCirco1 As Double
        Dim RayonCirco2 As Double
        Dim NomVarCircos As String
        Dim Fin As String

        ' Half-disc 1 is filled with PinceauxChoroPost(1) and half-disc 2 with
        ' PinceauxChoroPost(2). All outlines are black.
        StyleCirconference1 = PinceauxChoroPost(2)
        StyleCirconference2 = PinceauxChoroPost(1)
        Circonference = CouleurContoursGdiToAI(Color.Black)

        'Déterminer couleur de chaque pinceau et écrire une fois pour toutes
        'Trouver nom de fichier carte
        FichierCarteEnregistree = NommerFichierAI()
        ' An empty name cancels the export before the stream exists.
        If FichierCarteEnregistree = "" Then Exit Sub

        'Initialisations carte AI
        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        ' The Finally block closes FileStreamAI even if an exception is thrown anywhere after the
        ' stream was opened.
        Try
        EcrirePrologueAI()

        'Écrire tracé couches AI si existent
        'et écrire textes et symboles sur layer Habillage après la dernière couche AI
        CarteHabillageAI()

        'Ecrire Titre dossier layer Legende
        TitreCercleLegende = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(0)
        ' At least two items must be selected in ListBox4. With fewer, SelectedItems(1) throws,
        ' and Finally still closes the partly written file.
        TitreCercleLegende = TitreCercleLegende + " // " + FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(1)
        ChaineAI = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf & "(" & TitreCercleLegende & ") Ln"
        ChaineAI = RecoderTexteAI(ChaineAI)
        FileStreamAI.WriteLine(ChaineAI)

        ' Units are written from the last entry down to 1, so lower indexes paint over higher
        ' ones.
        For j As Long = UBound(CarteEnCerclesMultiples) To 1 Step -1
            With CarteEnCerclesMultiples(j)
                'Établir 3 couleurs de tracé circonference ou de surface Global - Noir si un seul circonference 
                EcritureStatCercle = "0.3 w"
                FileStreamAI.WriteLine(EcritureStatCercle)

                For index As Long = 1 To 2 'Ordre d'affichage des disques: du Plus Grand au Plus Petit
                    Select Case index
                        Case 1
                            EcritureStatCercle = StyleCirconference2
                        Case 2
                            EcritureStatCercle = StyleCirconference1
                    End Select
                    FileStreamAI.WriteLine(EcritureStatCercle)

                    'Write sector Coord
                    'Write the two coords of semi circle: circo and surface
                    RayonCercle = .RayonCercleAI(index)
                    ValeurStat = .ValeurStatCercle(index)
                    EcritureStatCercle = ""
                    ' DefinirDemiCercleAI fills EcritureStatCercle with the path of the half that
                    ' index selects. The "f" that follows fills that path.
                    DefinirDemiCercleAI(EcritureStatCercle, RayonCercle, .CoordCercleAI.X, .CoordCercleAI.Y, index)
                    FileStreamAI.WriteLine(EcritureStatCercle)

                    'Fermer et remplir la figure
                    EcritureStatCercle = "f"
                    FileStreamAI.WriteLine(EcritureStatCercle)

                    ' In VieuxPostscript mode only the fills are written, with no note and no
                    ' outline.
                    If Not VieuxPostscript Then
                        'Write name of sector
                        ValeurStat = .ValeurStatCercle(index)

                        ' Value 1 is labelled with selected item 0 and value 2 with selected item
                        ' 1. A sentinel value shows the T0302 resource text instead of "[var=
                        ' value]".
                        NomVarCircos = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(index - 1)
                        NomVarCircos = RecoderTexteAI(NomVarCircos)
                        ChaineStatCercle = ""
                        If ValeurStat = -1.0E+99 Then
                            ChaineStatCercle = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " " & RechercheResource("T0302") & ") XT"
                        Else
                            ChaineStatCercle = "/AdobeNoteAttribute (" & .IdenCercle & " " & .NomCercle & " [" & NomVarCircos & "= " & Str(Round(ValeurStat, 4)) & "]) XT"
                        End If
                        ChaineStatCercle = RecoderTexteAI(ChaineStatCercle)
                        FileStreamAI.WriteLine(ChaineStatCercle)

                        'Write Style - no change
                        EcritureStatCercle = Circonference
                        FileStreamAI.WriteLine(EcritureStatCercle)

                        'Write each Point Coord of Polygone
                        'SEMICIRCO dans VB.NET
                        RayonCirco1 = .RayonCercleAI(1)
                        RayonCirco2 = .RayonCercleAI(2)
                        EcritureStatCercle = ""
                        ' The outline builder receives both radii and the index, so each half's
                        ' outline can follow both discs. It is then stroked in the black style
                        ' written just before.
                        DefinirDemiCirconferenceAI(EcritureStatCercle, RayonCirco1, RayonCirco2, .CoordCercleAI.X, .CoordCercleAI.Y, index)
                        FileStreamAI.WriteLine(EcritureStatCercle)

                        'Write Stroke
                        EcritureStatCercle = "S"
                        FileStreamAI.WriteLine(EcritureStatCercle)
                    End If
                Next
            End With
        Next


        'Write end of layer
        Fin = "%AI5_EndLayer--"
        Fin = "LB" & vbCrLf & Fin
        FileStreamAI.WriteLine(Fin)

        ' The legend and trailer are written inside the Try, so the file is closed whether or not
        ' they succeed.
        C20b_CerclesMultiplesLegendeAI()
        EcrireTrailerAI()

        'Fermer Distri"
        Finally
            FileStreamAI.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads a number written with a dot (English) or with the local decimal comma.
    ''' </summary>
    Public Function RennodexEnglishToLocal(ByVal Valeur As String) As Double
        ' Commas become dots before Val, and Val reads only dot decimals, whatever the culture,
        ' stopping at the first character that cannot be part of the number. For example, "3,25"
        ' becomes "3.25" and gives 3.25, and "12,5abc" gives 12.5.
        Return Val(Replace(Valeur, ",", "."))
    End Function

End Module
