' Writes a choropleth map of a nominal variable to an Adobe Illustrator text file through the
' shared FileStreamAI writer. C2a_ChoroNominaleTracerAI opens the file, writes the prologue and a
' layer of region polygons, then calls the map dressing, the legend and the bar chart in that
' order. The legend routine opens a second layer, and the bar chart closes it; the legend passes
' its last position to the chart through LegendeLastXPost and LegendeLastYPost. Unless the map
' type is "Choro+Cercles", C2a then writes the trailer and closes the stream. RecoderTexteAI
' escapes non-ASCII characters in labels and notes before they are written.
Partial Module ENREGISTRER_CARTES_AI


    '==============================================================================================
#Region " C2: CARTOGRAPHIE POINTS CHOROPLETHES: VARIABLE NOMINALE"
    '==============================================================================================


    'C2a_ChoroNominaleTracerAI

    'C2b_ChoroNominaleLegendeAI
    'C2c_ChoroNominaleLegendeCaissonAI

    'C2d_ChoroNominaleDiagramBatonsAI


#Region " C2a_ChoroNominaleTracerAI"
    '==============================================================================================

    Public Sub C2a_ChoroNominaleTracerAI(NumVarSelect As Integer, ByRef FichierCarteEnregistree As String)

        'appelée par DECOUPAGE_CARTE_AI.DessinerPano1AI

        Dim CouleursGeres(138) As String
        Dim AvPostscriptPano As String

        Fform1.Panel1.Refresh()
        Dim ctls = Fform1.Panel1.Controls
        Dim compte As Double = 0
        Dim j As Long = 0
        ' Panel1's controls are counted in order, and each odd-numbered control (1st, 3rd, 5th...)
        ' gives its BackColor. Controls 1, 3 and 5 therefore fill CouleursGeres(1), (2) and (3).
        For Each ltr In ctls
            compte += 1
            ' This test is true only when compte is odd.
            If compte / 2 <> Int(compte / 2) Then
                '                  ' le premier lit on ne le prend pas => pas nécessaire
                j += 1
                ' The array is declared with upper bound 138, so it holds indices 0 to 138.
                CouleursGeres(j) = CouleurSurfacesGdiToAI(ltr.backcolor)
            End If
        Next
        'la 1ere couleur (0) est toujours le blanc
        CouleursGeres(0) = CouleurSurfacesGdiToAI(Color.White)


        ' During a macro no file dialog is shown; the name saved in FichierCarteMacro by the last
        ' interactive run is reused.
        If _INITIALISATIONS.YaMacroEnCours = False Then
            FichierCarteEnregistree = NommerFichierAI()
            ' An empty name means no file was chosen, so the method returns before any stream is
            ' opened and FichierCarteEnregistree stays empty for the caller.
            If FichierCarteEnregistree = "" Then
                Exit Sub
            Else
                FichierCarteMacro = FichierCarteEnregistree
            End If
        Else
            FichierCarteEnregistree = FichierCarteMacro
        End If
        'ouvrir le fichier:
        FileStreamAI = New IO.StreamWriter(FichierCarteEnregistree)

        'imprimer le prologue AI.
        EcrirePrologueAI()
        Dim LibelleVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim s As String

        ' The first layer, named after the variable label, holds the region polygons. The "LB"
        ' written after the loop closes it.
        s = "%AI5_BeginLayer" & vbCrLf _
      & "1 1 1 1 0 0 2 79 255 79 Lb" & vbCrLf _
      & "(" & LibelleVar & ") Ln"

        s = RecoderTexteAI(s)
        FileStreamAI.WriteLine(s)

        Dim AVpostscript As String

        ' CarteChoro is scanned from index 1. Regions whose modality IsFiltrer rejects are left
        ' out of the file entirely.
        For k As Long = 1 To UBound(CarteChoro)
            With CarteChoro(k)
                If IsFiltrer(.ValeurModalChoro) = True Then
                    Dim Nbpts As Long = .NumCoordAI
                    ' Each region writes its precomputed fill and stroke colour strings, then a
                    ' 0.2 line width, before its path.
                    FileStreamAI.WriteLine(.CouleurChoroSurfacePost)
                    FileStreamAI.WriteLine(.CouleurChoroContourPost)
                    AVpostscript = "0.2 w"
                    FileStreamAI.WriteLine(AVpostscript)

                    ' The first vertex is written with "m" and the remaining NumCoordAI-1 vertices
                    ' with "l", rounded to 4 decimals. Str always uses a period as decimal
                    ' separator and pads positive numbers with a leading space.
                    FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(0).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(0).Y, 4)) & " m")
                    For n As Long = 1 To Nbpts - 1
                        FileStreamAI.WriteLine(Str(Math.Round(.CoordChoroAI(n).X, 4)) & " " & Str(Math.Round(.CoordChoroAI(n).Y, 4)) & " l")
                    Next
                    '-----Fermer le polygone + Tracer
                    If Fform1.CheckBox3.Checked = True Then
                        ' "b" closes, fills and strokes the path, while "f" closes and fills only,
                        ' so CheckBox3 decides whether region outlines appear.
                        FileStreamAI.WriteLine("b") 'Tracer de la région 
                    Else
                        FileStreamAI.WriteLine("f") 'Tracer de la région 
                    End If
                    ' Notes are written only when VieuxPostscript is False. Class 0 gets the
                    ' resource text T0302 instead of a "[variable= modality]" pair.
                    If VieuxPostscript = False Then
                        Dim LibelModalite As String = Modalites(.ClasseStatCouleur)
                        Dim LigneTexte As String = ""

                        If .ClasseStatCouleur = 0 Then
                            LigneTexte = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " _
                            & RechercheResource("T0302") & ") XT"

                        Else
                            LigneTexte = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " _
                            & "[" & LibelleVar & "= " & LibelModalite & "]) XT"

                        End If
                        LigneTexte = RecoderTexteAI(LigneTexte)
                        FileStreamAI.WriteLine(LigneTexte)
                    End If
                End If
            End With
        Next

        AvPostscriptPano = "%AI5_EndLayer--"
        ' "LB" precedes the end-of-layer marker so the region layer is closed before the dressing
        ' and legend write their content.
        AvPostscriptPano = "LB" & vbCrLf & AvPostscriptPano
        FileStreamAI.WriteLine(AvPostscriptPano)


        ' The order matters: C2b opens the legend layer and records LegendeLastXPost/YPost, which
        ' C2d reads before closing that layer.
        CarteHabillageAI()


        C2b_ChoroNominaleLegendeAI()


        C2d_ChoroNominaleDiagramBatonsAI()

        '--------------------** diag temporel
        Select Case TypeCarteEnCours
            Case "Choro_VariableNominale"
                ' The time graph is added only for this map type and only when CheckBox26 is
                ' ticked.
                If Fform1.CheckBox26.Checked = True Then C13a_ChoroGrapheTracerAI()
        End Select
        '--------------------------------

        Select Case TypeCarteEnCours
            Case "Choro+Cercles" 'Choro+Cercles : on sort pas ici, injonctions spéciales 5.1 pointées dans C5a_CercleProportionnelTracer_AI
            Case Else
                ' Every other map type ends the file here, and the writer must not be used after
                ' Close.
                EcrireTrailerAI()
                'finir
                FileStreamAI.Close()
        End Select

    End Sub
#End Region

#Region " C2b_ChoroNominaleLegendeAI"
    '===============================================================================================

    Private Sub C2b_ChoroNominaleLegendeAI()
        'pb avec le texte affiché avec double clic => image vectorisée pour les rivières, pas le texte. Si modifie IdentiteFormattageAI ça change rien
        'Titre: voir TRACER_GRAPHIQUE.DonnerTitreGraphique

        Dim AvPostscript As String
        'tracer de la légende
        AvPostscript = "0 0 0 XA"   'noir
        ' Black and a 0.2 width are set before the layer begins, so the title and the first box
        ' outline use them.
        FileStreamAI.WriteLine(AvPostscript)
        AvPostscript = "0.2 w"
        FileStreamAI.WriteLine(AvPostscript)


        Dim LibelleVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim TitreVariable As String = _INITIALISATIONS.RechercheResource("T0303") & " " & LibelleVar

        Dim s As String
        ' The second layer is named from resource T0303 plus the variable label. It is still open
        ' when this method returns.
        s = "%AI5_BeginLayer" & vbCrLf _
            & "1 1 1 1 0 0 4 255 255 79 Lb" & vbCrLf _
            & "(" & TitreVariable & ") Ln"

        s = RecoderTexteAI(s)
        FileStreamAI.WriteLine(s)
        IdentiteEcrireTexteAI(FileStreamAI)
        ' The title is placed 20 units right of the rightmost extent of all layers, level with
        ' their top, in size 10.
        Dim XdebutTitre As Double = Math.Round(XmaxTousCalques + 20, 4)
        Dim YdebutTitre As Double = Math.Round(YmaxTousCalques, 4)
        EcrireTexteAI(XdebutTitre, YdebutTitre, RecoderTexteAI(LibelleVar), FileStreamAI, 10)

        '-------------------------------------------------

        'injection de la lgdXY suivante

        Dim Xdebut As Double = Math.Round(XmaxTousCalques, 4)
        Dim Ydebut As Double = Math.Round(YmaxTousCalques, 4)

        ' Each modality that IsFiltrer accepts gets one row, 13 units below the previous row. With
        ' YmaxTousCalques = 500 and three such modalities, rows start at 500, 487 and 474.
        For k As Long = 1 To nModalites
            If IsFiltrer(Modalites(k)) = True Then
            'le cercle est dessiné après 
            'remplir le caisson qui contient le cercle => interférence
            FileStreamAI.WriteLine(PinceauxChoroPost(k))

                Dim BorneTexte As String = Modalites(k)
            Dim NoteTexte As String = Modalites(k)

            ' The label beside the box is the modality, then " N=" and the count, e.g. "A N= 12",
            ' because Str pads positive numbers with a space.
            BorneTexte = BorneTexte & " N=" & Str(Effectifs(k))
            Dim LigneTexte As String = ""

            If VieuxPostscript = False Then
                LigneTexte = "/AdobeNoteAttribute (" & NoteTexte
                LigneTexte = LigneTexte & " [" & RechercheResource("T0309") & " :" & Str(Effectifs(k)) & "] "
                LigneTexte &= ") XT"

                LigneTexte = RecoderTexteAI(LigneTexte)
            End If

            'caisson pour la classe
            C2c_ChoroNominaleLegendeCaissonAI(Xdebut, Ydebut, BorneTexte, LigneTexte)
            Ydebut -= 13
            End If
        Next

        'modalite vide eventuelle
        If EffectifModalite(0) = 1 Then
            FileStreamAI.WriteLine(PinceauxChoroPost(0))
            Dim BorneTexte As String = _INITIALISATIONS.RechercheResource("T0289")
            Dim LigneTexte As String = ""

            If VieuxPostscript = False Then
                LigneTexte = "/AdobeNoteAttribute ([" & BorneTexte & "] ) XT"

                LigneTexte = RecoderTexteAI(LigneTexte)
            End If

            'caisson pour la classe
            C2c_ChoroNominaleLegendeCaissonAI(Xdebut, Ydebut, BorneTexte, LigneTexte)
        End If

        ' The layer stays open for the bar chart (C2d_ChoroNominaleDiagramBatonsAI), which closes it.
        LegendeLastXPost = Xdebut
        ' Continuing the example, Ydebut ends at 461 and LegendeLastYPost becomes 466; the bar
        ' chart positions itself from these values.
        LegendeLastYPost = Ydebut + 5

    End Sub
#End Region

#Region " C2c_ChoroNominaleLegendeCaissonAI"
    '===============================================================================================
    Private Sub C2c_ChoroNominaleLegendeCaissonAI(ByVal XXdebut As Double, ByVal YYdebut As Double, Borne As String, Note As String)


        ' The box is 30 wide and 10 high, with its top-left corner at (XXdebut+20, YYdebut-15).
        ' For (400, 500) it spans x 420 to 450 and y 475 to 485.
        Dim Xdebut As Double = XXdebut + 20
        Dim Ydebut As Double = YYdebut - 15

        Dim AvPostscript As String = Str(Math.Round(Xdebut, 1)) & " " & Str(Math.Round(Ydebut, 1)) & " m"
        FileStreamAI.WriteLine(AvPostscript)

        Dim Xsuivant As Double = Xdebut + 30
        Dim Ysuivant As Double = Ydebut
        AvPostscript = Str(Math.Round(Xsuivant, 1)) & " " & Str(Math.Round(Ysuivant, 1)) & " l"
        FileStreamAI.WriteLine(AvPostscript)

        Dim Xcoin As Double = Xsuivant
        Dim Ycoin As Double = Ysuivant - 10
        AvPostscript = Str(Math.Round(Xcoin, 1)) & " " & Str(Math.Round(Ycoin, 1)) & " l"
        FileStreamAI.WriteLine(AvPostscript)

        Dim Ybas As Double = Ycoin
        AvPostscript = Str(Math.Round(Xdebut, 1)) & " " & Str(Math.Round(Ybas, 1)) & " l"
        FileStreamAI.WriteLine(AvPostscript)

        ' The path returns explicitly to its first vertex before "b" closes it, fills it with the
        ' current brush and strokes it.
        AvPostscript = Str(Math.Round(Xdebut, 1)) & " " & Str(Math.Round(Ydebut, 1)) & " l"
        FileStreamAI.WriteLine(AvPostscript)

        AvPostscript = "b"
        FileStreamAI.WriteLine(AvPostscript)

        ' The note is written right after the box path, as is done for the map regions.
        If VieuxPostscript = False Then FileStreamAI.WriteLine(Note)

        ' The label sits 5 units right of the box and 8 below its top, in size 8; for the example
        ' above that is (455, 477).
        EcrireTexteAI(Xsuivant + 5, Ysuivant - 8, Borne, FileStreamAI, 8)

    End Sub
#End Region

#Region " C2d_ChoroNominaleDiagramBatonsAI"
    '===============================================================================================

    Private Sub C2d_ChoroNominaleDiagramBatonsAI()

        ' The strict "<" keeps the first modality when counts tie. If every count is 0, EffecMax
        ' and IMax stay 0, so the title names Modalites(0).
        Dim EffecMax As Long = 0
        Dim IMax As Integer
        For k As Long = 1 To nModalites
            If EffecMax < EffectifModalite(k) Then EffecMax = EffectifModalite(k) : IMax = k
        Next

        'Pratiquement identique à la partie page de garde

        '=======================================================================
        Dim LibelleVar As String = NomVarStatSansType(NumVarSelectCouleur)
        Dim TitreDiag As String = _INITIALISATIONS.RechercheResource("T0296") & vbCr _
            & _INITIALISATIONS.RechercheResource("T0298") & vbCr _
            & _INITIALISATIONS.RechercheResource("T0299") & vbCr & " '" & LibelleVar & "'"
        ' The title lines are separated by vbCr, and the last line gives the largest count and its
        ' modality.
        TitreDiag = TitreDiag & vbCr & _INITIALISATIONS.RechercheResource("T0219") & Str(EffecMax) & " " & _INITIALISATIONS.RechercheResource("T0297") & " '" & Modalites(IMax) & "'"

        ' The title is placed 60 units below and 20 units right of the legend's end position, in
        ' size 5.
        Dim YdebutDiag As Double = LegendeLastYPost - 60
        EcrireTexteAI(LegendeLastXPost + 20, YdebutDiag, TitreDiag, FileStreamAI, 5)
        FileStreamAI.WriteLine("0.2 w")


        '=========================================

        Dim largeurBatonPost As Double = 150 / nModalites
        ' All bars share a total width of 150, truncated to an integer per bar. Four modalities
        ' give 37.5, then 37, so the chart spans 148. More than 150 modalities give a width of 0.
        largeurBatonPost = Int(largeurBatonPost)
        Dim Xdebut As Double = Math.Round(XmaxTousCalques, 4) + 20
        Dim Xsuivant As Double
        Dim XfinBaton As Double
        Dim Ysuivant As Double


        ' Unlike the legend, every modality from 1 to nModalites gets a bar, whether or not
        ' IsFiltrer accepts it.
        For k As Long = 1 To nModalites
            FileStreamAI.WriteLine(PinceauxChoroPost(k))

            Xsuivant = (largeurBatonPost * (k - 1)) + Xdebut

            XfinBaton = (largeurBatonPost * k) + Xdebut
            ' Heights scale so the largest count reaches 60; a count of 5 with a maximum of 10
            ' gives 30. A zero count gives 0, and all-zero counts give NaN (infinity times 0).
            ' Both fail "> 0" and become a 1-unit bar.
            Dim hauteurBaton As Double = (60 / EffecMax * EffectifModalite(k))
            If Not (hauteurBaton > 0) Then hauteurBaton = 1

            ' The baseline is 100 units below YdebutDiag, and the top is baseline plus height.
            ' With YdebutDiag 406 and height 30, the bar runs from y 306 to 336.
            hauteurBaton -= 100

            hauteurBaton += YdebutDiag
            Ysuivant = YdebutDiag - 100

            Dim AvPostscript As String = Str(Math.Round(Xsuivant, 1)) & " " & Str(Math.Round(Ysuivant, 1)) & " m"
            FileStreamAI.WriteLine(AvPostscript)

            AvPostscript = Str(Math.Round(XfinBaton, 1)) & " " & Str(Math.Round(Ysuivant, 1)) & " l"
            FileStreamAI.WriteLine(AvPostscript)

            AvPostscript = Str(Math.Round(XfinBaton, 1)) & " " & Str(Math.Round(hauteurBaton, 1)) & " l"
            FileStreamAI.WriteLine(AvPostscript)

            AvPostscript = Str(Math.Round(Xsuivant, 1)) & " " & Str(Math.Round(hauteurBaton, 1)) & " l"
            FileStreamAI.WriteLine(AvPostscript)

            AvPostscript = Str(Math.Round(Xsuivant, 1)) & " " & Str(Math.Round(Ysuivant, 1)) & " l"
            FileStreamAI.WriteLine(AvPostscript)

            AvPostscript = "b"
            FileStreamAI.WriteLine(AvPostscript)

            Dim BorneTexte As String = Modalites(k)
            Dim LigneTexte As String = ""

            If VieuxPostscript = False Then
                LigneTexte = "/AdobeNoteAttribute (" & BorneTexte
                ' The note reports Effectifs(k), while the bar height comes from
                ' EffectifModalite(k).
                LigneTexte = LigneTexte & " [" & RechercheResource("T0309") & " :" & Str(Effectifs(k)) & "] "
                LigneTexte &= ") XT"

                LigneTexte = RecoderTexteAI(LigneTexte)
                FileStreamAI.WriteLine(LigneTexte)
            End If

        Next
        ' The legend cursor moves 190 units down, past the title and bars, for content written
        ' after the chart.
        LegendeLastYPost -= 190

        ' "LB" closes the legend's layer (C2b_ChoroNominaleLegendeAI), which holds the chart.
        FileStreamAI.WriteLine("LB" & vbCrLf & "%AI5_EndLayer--")

    End Sub
#End Region

    ''' <summary>
    ''' Each character whose UTF-16 code is 129 or more is replaced by a backslash and its octal
    ''' code, the PostScript string escape form; lower codes are copied unchanged. For example, "é"
    ''' (code 233) becomes "\351".
    ''' </summary>
    Public Function RecoderTexteAI(ByVal Texte As String) As String

        'Si texte ascii haut appliquer conversion décimal => octal
        'Les cara accentués s'affichent ds la fenêtre MODELE
        'Les cara accentués s'affichent correctement dans AI en PDF
        'Les cara accentués ne sont pas pris en compte en EPS(WMF) dans AI.
        '  Ne sont pas "décodés" par la Table des Caratères StandardEncoding
        '  Indépendant de AI les codes octal comme 231 foirent en boxes

        Dim LngTexte As Long = Len(Texte)

        ' Empty input returns "" at once.
        If LngTexte = 0 Then
            RecoderTexteAI = ""
            Exit Function
        End If


        Dim TexteRecode As String = ""
        Dim s As String
        Dim c As Integer
        ' Mid is 1-based, so i runs from 1 to the length of Texte.
        For i As Long = 1 To LngTexte
            s = Mid(Texte, i, 1)
            c = AscW(s)
            If c < 129 Then
                TexteRecode &= s
            Else
                TexteRecode &= "\" & Oct(c)
            End If
        Next

        RecoderTexteAI = TexteRecode

    End Function

#End Region

End Module
