' Writes SVG map files for three kinds of map: a two-variable map where each place gets two
' half-discs back to back, a smoothing map made of grid cells coloured by class with optional
' Huff, contour and measure-point overlays, and a 3D view of a smoothing. Each public routine
' picks the output path, opens the shared writer _INITIALISATIONS.FileStreamAI and writes the
' prologue. It then emits Inkscape layers as `<g>` groups and calls helpers that append their own
' groups to that same writer. Last, it writes the closing `</svg>` and closes the writer. Helpers
' may only run between the prologue and that closing tag. Because SVG paints in document order,
' whatever is written later lies on top.
Imports System.IO

Partial Module ENREGISTRER_CARTES_SVG

    Public Sub C20a_CerclesMultiplesTracerSVG(Optional ByRef FichierCarteEnregistree As String = "")
        '*****************************
        '
        '   carte 20 : tracer s.v.g.
        '
        '*****************************
        '*******
        '
        ' tracer dans un fichier s.v.g. de la carte
        '   d'une Représentation à Cercles Multiples
        '
        '*******

        Dim Cx#, Cy#  ' coordonnées du centre du cercle à tracer en pixels
        Dim R#  ' rayon du cercle en coordonnées Legende
        Dim C$, C1$, C2$  ' couleurs au format hexadécimal Legende
        Dim ReponseColorRGB As String
        Dim StrokeValueCercle$ ' épaisseur du trait des cercles
        Dim NumVar&, IndexCerclePost&, DernierVariable&, ValeurVariable#
        Dim CoulFondHexaSVG$
        Dim Titre$, IdDemiCercle$, NomVariable$
        Dim FichierCarte20$
        Dim Guillemets$, ValeurStrokeSVG$

        Dim ValStringDCx$, ValStringDCy$ ' rayon sous la forme d'une chaîne de caractères pour le tracé du rayon
        Dim XDebutArc#, YDebutArc# ' extrémités du demi-cercle
        Dim XFinArc#, YFinArc#

        Dim NumCercle As Long, CarteEnCerclesMultiplesTrouvee As Boolean
        Dim ValOriginaleCercle#
        Dim ValString$ = ""

        Dim CoulBordureCerclesHexaSVG$

        Dim R1 As Double
        Dim R2 As Double
        Dim RayonPlusPetit As Double
        Dim DemiCerclePlusGrand As Boolean
        Dim CarteIllisible As Boolean

        ' The two half-disc colours come from brushes 1 and 2 of PinceauxChoroPost. C20b uses the
        ' same two entries for its colour boxes, so the map and the legend stay matched.
        Dim CouleurDemiCercle2AI As String = _INITIALISATIONS.PinceauxChoroPost(2)
        Dim CouleurDemiCercle1AI As String = _INITIALISATIONS.PinceauxChoroPost(1)
        Dim CouleurBordCerclesGdi As Color = Color.Black
        Dim CouleurBordCerclesHexa As String = ENREGISTRER_CARTES_AI.CouleurContoursGdiToAI(CouleurBordCerclesGdi)

        ' choisir ou créer le fichier
        ' ça dépend si Inkscape est là ou pas

        Dim CheminFichierSVG As String

        ' est-ce qu'il y a un fichier créé automatiquement par Inkscape ?

        If _INITIALISATIONS.YaInkscape Then
            ' With Inkscape present, the output always goes to this fixed file and overwrites it
            ' each time. StreamWriter throws if the "Rennodex alias" folder does not exist.
            CheminFichierSVG = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Rennodex alias\Temp.svg"

        Else
            ' When NommerFichierSVG returns an empty string, the routine leaves before any writer
            ' exists, so no file is created and the ByRef path keeps its incoming value.
            CheminFichierSVG = NommerFichierSVG()
            If CheminFichierSVG = "" Then
                Exit Sub
            End If

        End If

        ' The writer goes into the shared FileStreamAI field because the prologue, framing and
        ' legend helpers below all write through that field. StreamWriter(path) overwrites any
        ' existing file, so the fixed Temp.svg is replaced on every run.
        _INITIALISATIONS.FileStreamAI = New StreamWriter(CheminFichierSVG)

        ' The prologue opens the SVG root, so it must be written first; the framing goes next so
        ' that the circles painted after it lie above it.
        EcrirePrologueSVG()

        CarteHabillageSVG()


        NomVariable = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(0)
        NomVariable &= " // "
        NomVariable += FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(1)


        NomVariable = _INITIALISATIONS.NomVarStatSansType(_INITIALISATIONS.NumVarSelectCercle)
        ' A `<g>` carrying inkscape:groupmode="layer" shows up as a layer in Inkscape, and its
        ' label is the name shown in the layers panel.
        _INITIALISATIONS.FileStreamAI.WriteLine("<g")
        _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:label=" & Chr(34) & NomVariable & Chr(34))
        _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        _INITIALISATIONS.FileStreamAI.WriteLine("id=" & Chr(34) & NomVariable & Chr(34) & ">")

        Guillemets = Chr(34)

        ' Circles are written from the highest index down to 1, so circle 1 is painted last and
        ' stays on top wherever circles overlap; entry 0 of CarteEnCerclesMultiples is not drawn.
        For NumCercle = UBound(_INITIALISATIONS.CarteEnCerclesMultiples) To 1 Step -1
            ' grande boucle sur les cercles
            With _INITIALISATIONS.CarteEnCerclesMultiples(NumCercle)

                StrokeValueCercle = "0.3"
                _INITIALISATIONS.FileStreamAI.WriteLine("<g id=" & Chr(34) & " " & Chr(34) & ">")


                ' k selects everything for one half: RayonCercleAI(k), ValeurStatCercle(k), brush
                ' k and ListBox4 item k-1.
                For k As Long = 1 To 2 ' premier cercle plein couleur 1, deuxième couleur 2 pour former une lune

                    _INITIALISATIONS.FileStreamAI.WriteLine("<g id=" & Chr(34) & " " & Chr(34) & ">")

                    Cx# = .CoordCercleAI.X
                    ' Only y goes through RetournerCoordYSVG to reach SVG coordinates; x is used
                    ' as stored.
                    Cy# = RetournerCoordYSVG(.CoordCercleAI.Y)
                    R# = .RayonCercleAI(k)

                    ' la variable selon laquelle on va faire varier la taille (ou rayon) du cercle
                    ValeurVariable = .ValeurStatCercle(k)

                    ' on cherche la couleur du cercle ==> fonction des variables
                    C = ""
                    If (k = 1) Then
                        C = CouleurDemiCercle1AI
                        ' pour contrer le bogue de Illustrator: ---------------------------
                        C = CouleurHexaSVG(C)
                        ' For k=1 the arc runs from the right end of the horizontal diameter to
                        ' the left end. With sweep flag 1 and SVG's downward y axis, that is the
                        ' lower half. For k=2 it runs left to right, which gives the upper half.
                        ' Example: Cx=100, Cy=50, R=10 gives M 100,50 L 110,50 A 10,10 0 0 1 90,50
                        ' Z for k=1.
                        XDebutArc = Cx# + R#
                        YDebutArc = Cy#
                        XFinArc = Cx# - R#
                        YFinArc = Cy#

                    ElseIf (k = 2) Then
                        XDebutArc = Cx# - R#
                        YDebutArc = Cy#
                        XFinArc = Cx# + R#
                        YFinArc = Cy#
                        C = CouleurDemiCercle2AI
                        ' pour contrer le bogue de Illustrator: ---------------------------
                        C = CouleurHexaSVG(C)

                    End If

                    ' Str always writes a point as the decimal separator, whatever the culture,
                    ' and prefixes non-negative numbers with a space. That space is what separates
                    ' "0 0 1" from the next coordinate; a negative value starts with its minus
                    ' sign, which SVG path syntax also accepts as a separator.
                    ValString = "<path d=" & Guillemets & "M " & Str(System.Math.Round(Cx#, 1)) & "," & Str(System.Math.Round(Cy#, 1))
                    ValString &= " L " & Str(System.Math.Round(XDebutArc#, 1)) & "," & Str(System.Math.Round(YDebutArc#, 1)) ' Cx+DCx
                    ValString &= " A " & Str(R#) & "," & Str(R#)
                    ' These are the rotation, large-arc and sweep flags. With endpoints exactly
                    ' opposite, both candidate arcs are halves, so only the sweep flag decides
                    ' which side is drawn.
                    ValString &= " 0 0 1"
                    ValString &= Str(System.Math.Round(XFinArc#, 1)) & "," & Str(System.Math.Round(YFinArc#, 1))

                    ' The colour is set both as a fill attribute and in style. In SVG the style
                    ' property takes precedence over the presentation attribute.
                    ValString &= " Z" & Guillemets & " fill=" & Guillemets & C & Guillemets _
                        & " stroke=" & Guillemets & "none" & Guillemets & " stroke-width=" & Guillemets & StrokeValueCercle & Guillemets
                    ValString &= " style=" & Guillemets & "stroke:#none;stroke-opacity:1;fill:#" & C & ";fill-opacity:1" & Guillemets & " "

                    ' on va rechercher le nom de la variable variant en couleur
                    NomVariable = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(k - 1)
                    NomVariable = ENREGISTRER_CARTES_AI.RecoderTexteAI(NomVariable)

                    IdDemiCercle = ""
                    ' A value exactly equal to -1.0E+99 is labelled with resource text T0302 in
                    ' place of a number.
                    If ValeurVariable = -1.0E+99 Then
                        IdDemiCercle = .IdenCercle & " " & .NomCercle & " " & _INITIALISATIONS.RechercheResource("T0302")
                    Else
                        ' Example: IdenCercle "12", NomCercle "A", NomVariable "V" and value
                        ' 3.14159 give "12 A [V=  3.1416]", with two spaces because Str adds its
                        ' own leading space.
                        IdDemiCercle = .IdenCercle & " " & .NomCercle & " " _
                        & "[" & NomVariable & "= " & Str(Math.Round(ValeurVariable, 4)) & "]"
                    End If
                    ' Escape turns <, >, &, " and ' into entities, so names containing them stay
                    ' valid inside the quoted id attribute.
                    IdDemiCercle = System.Security.SecurityElement.Escape(IdDemiCercle)

                    _INITIALISATIONS.FileStreamAI.WriteLine(ValString & "id=" & Chr(34) & IdDemiCercle & Chr(34) & " />")

                    ' 9) --------------------------tracé des bords des cercles

                    ' couleur des bords des cercles => fonction des couleurs
                    C1 = CouleurBordCerclesHexa
                    ' pour contrer le bogue de Illustrator: ---------------------------
                    C1 = CouleurHexaSVG(C1)
                    ' The outline needs both radii, because whether this half sticks out past the
                    ' other decides whether part of the diameter gets stroked.
                    R1# = .RayonCercleAI(1)
                    R2# = .RayonCercleAI(2)
                    DemiCerclePlusGrand = False

                    If (k = 1) Then
                        R# = R1#

                        ' DemiCerclePlusGrand is set only when this half is strictly larger than the
                        ' other. With equal radii, both halves get the plain arc.
                        If R1# > R2# Then
                            DemiCerclePlusGrand = True
                        End If

                        XDebutArc# = Cx# + R1#
                        YDebutArc# = Cy#
                        XFinArc# = Cx# - R1#
                        YFinArc# = Cy#
                        ' RayonPlusPetit is the other half's radius, which is where the exposed
                        ' part of the diameter starts on each side.
                        RayonPlusPetit = R2#
                    ElseIf (k = 2) Then
                        R# = R2#

                        If R2# > R1# Then
                            DemiCerclePlusGrand = True
                        End If

                        '---
                        XDebutArc# = Cx# - R2#
                        YDebutArc# = Cy#
                        XFinArc# = Cx# + R2#
                        YFinArc# = Cy#
                        RayonPlusPetit = R1#

                    End If

                    ' on trace un demi-cercle quand le plus grand cercle dépasse le plus petit, avec le rayon (R1 -R2)
                    If DemiCerclePlusGrand Then

                        If k = 1 Then
                            ValStringDCx = Str(System.Math.Round(Cx# + RayonPlusPetit, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = "<path d=" & Guillemets & "M " & ValStringDCx & "," & ValStringDCy


                            ValStringDCx = Str(System.Math.Round(Cx# + R#, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = ValString & " " & "L" & ValStringDCx & "," & ValStringDCy & " "


                        ElseIf k = 2 Then
                            ValStringDCx = Str(System.Math.Round(Cx# - RayonPlusPetit, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = "<path d=" & Guillemets & "M " & ValStringDCx & "," & ValStringDCy

                            ValStringDCx = Str(System.Math.Round(Cx# - R#, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = ValString & " " & "L" & ValStringDCx & "," & ValStringDCy & " "


                        End If



                    Else
                        ' on trace un demi-cercle normal si le plus grand cercle ne dépasse pas le plus petit


                        If k = 1 Then
                            ValStringDCx = Str(System.Math.Round(Cx# + R#, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = "<path d=" & Guillemets & "M " & ValStringDCx & "," & ValStringDCy

                        ElseIf k = 2 Then
                            ValStringDCx = Str(System.Math.Round(Cx# - R#, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = "<path d=" & Guillemets & "M " & ValStringDCx & "," & ValStringDCy

                        End If

                    End If

                    ' DEMI-CERCLE
                    ValString &= " A " & Str(R#) & "," & Str(R#)
                    ValString &= " 0 0 1"

                    ' XFinArc was computed above with the same radius as R, so the arc ends
                    ' exactly at the opposite rim.
                    ValString &= Str(System.Math.Round(XFinArc#, 1)) & "," & Str(System.Math.Round(YFinArc#, 1))

                    If DemiCerclePlusGrand Then

                        If k = 1 Then

                            ValStringDCx = Str(System.Math.Round(Cx# - RayonPlusPetit, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = ValString & " " & "L" & ValStringDCx & "," & ValStringDCy & " "


                        ElseIf k = 2 Then

                            ValStringDCx = Str(System.Math.Round(Cx# + RayonPlusPetit, 1))
                            ValStringDCy = Str(System.Math.Round(Cy#, 1))
                            ValString = ValString & " " & "L" & ValStringDCx & "," & ValStringDCy & " "


                        End If

                    End If

                    ' The outline ends without Z and has fill none, so the path stays open and
                    ' only its drawn segments are stroked.
                    ValString &= " " & Guillemets & " fill=" & Guillemets & "none" & Guillemets _
                              & " stroke=" & Guillemets & C1 & Guillemets & " stroke-width=" & Guillemets & StrokeValueCercle & Guillemets

                    ValString &= " style=" & Guillemets & "stroke:#" & C1 & ";stroke-opacity:1;fill:#none;fill-opacity:1" & Guillemets & " "

                    _INITIALISATIONS.FileStreamAI.WriteLine(ValString & "id=" & Chr(34) & IdDemiCercle & Chr(34) & " />")


                    _INITIALISATIONS.FileStreamAI.WriteLine("</g>")

                Next k

                _INITIALISATIONS.FileStreamAI.WriteLine("</g>") ' fin du groupe

            End With

        Next NumCercle


        _INITIALISATIONS.FileStreamAI.WriteLine("</g>") ' fin du groupe

        '---------------------------------------------------
        ' tracé de la légende "encadrant" la carte
        '---------------------------------------------------
        C20b_CerclesMultiplesLegendeSVG()

        ' refermer le fichier avant qu'Illustrator ne le rouvre
        _INITIALISATIONS.FileStreamAI.WriteLine("</svg>")
        _INITIALISATIONS.FileStreamAI.Close()
        FichierCarteEnregistree = CheminFichierSVG

9999:

    End Sub

    ''' <summary>
    ''' Writes the legend layer to the right of the map: a title, up to six stacked half-discs from
    ''' LegendeCarteCercle(0..5) filtered by the Panel7 check boxes, then one colour box per
    ''' variable. It writes through the already open FileStreamAI, so it must run before
    ''' `&lt;/svg&gt;` is written.
    ''' </summary>
    Private Sub C20b_CerclesMultiplesLegendeSVG()
        '**************************************
        '
        '   carte 20-2 : tracé légende SVG
        '
        '**************************************
        '*******
        '
        ' tracé dans un fichier svg de
        ' la légende de la carte d'une Représentation
        ' à Cercles Multiples
        '
        '*******
        Dim X#, Y# ' coordonnées en pixels du centre du cercle de la légende
        Dim R# ' rayon en pixels du cercle de la légende
        Dim R1# ' rayon du cercle de la légende en cours
        Dim IndexCerclePost& ' n° légende cercle dans la table des postscripts
        Dim Rpix#
        Dim NomVariable$
        Dim ValeurVariable, ValeurVariableSigneeLegende#
        Dim Guillemets$
        Dim StrokeValueCercle$

        Dim XVal1#, YVal1#
        Dim XVal2#, YVal2#
        Dim XVal3#, YVal3#
        Dim XVal4#, YVal4#
        Dim ValOriginaleCercle#
        Dim C1, C2 ' codes couleurs au format postscript de la légende
        Dim ValString$
        Dim TitreFichierSortie$

        Dim UnPouce#

        Dim X2#, Y2#
        Dim IdenCercle$

        Dim XTexteDepart#, YTexteDepart#
        Dim XTexteOrigineChoro#, YTexteOrigineChoro#
        Dim XTexteSens1#, XTexteSens2#, XTexteSens3#
        Dim DernierVariable&
        Dim UniteDimension As Double = 1
        Dim Yadecales As Boolean = False
        Dim SensDecalage, SensTexte

        Dim IDProprietiesSortie$ = ""


        Guillemets = Chr(34)

        '
        Dim TitreCalque As String
        Dim CarteEnSymbolesProportionnels As Boolean

        ' VariableMaximorum chooses both the ListBox4 entry (index VariableMaximorum-1) and,
        ' further down, which half is drawn and where labels go; the code handles the values 1 and
        ' 2.
        NomVariable = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(_INITIALISATIONS.VariableMaximorum - 1)
        TitreCalque = _INITIALISATIONS.RechercheResource("T0303") & " " & NomVariable

        _INITIALISATIONS.FileStreamAI.WriteLine("<g")
        _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & TitreCalque & Chr(34))
        _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        _INITIALISATIONS.FileStreamAI.WriteLine("id=" & Chr(34) & TitreCalque & Chr(34) & ">")



        '-----
        ' coordonnées de l'origine de la légende
        '---

        ' un titre en plus pour la carte choro + cercles

        ' titre de la carte
        Select Case _INITIALISATIONS.TypeCarteEnCours
            ' For these two map types the legend continues from the stored LegendeLastYPost; any
            ' other type starts at the top of all layers and first writes the
            ' IdentiteEcrireTexteSVG text.
            Case "Choro+Cercles", "CerclesColores"
                YTexteDepart = _INITIALISATIONS.LegendeLastYPost

            Case Else
                YTexteDepart# = System.Math.Round(_INITIALISATIONS.YmaxTousCalques, 4)
                IdentiteEcrireTexteSVG(_INITIALISATIONS.FileStreamAI)

        End Select


        ' The legend starts 20 units to the right of the rightmost extent of all layers.
        XTexteDepart# = System.Math.Round(_INITIALISATIONS.XmaxTousCalques + 20#, 4)

        EcrireTexteSVG(XTexteDepart#, RetournerCoordYSVG(YTexteDepart), NomVariable, _INITIALISATIONS.FileStreamAI, 10)

        ' Entry 0's radius R sets the first drop below the title and the shared centre x
        ' (XTexteDepart+R), so all half-discs line up on one vertical axis, with labels 1.3R
        ' further right.
        R# = _INITIALISATIONS.LegendeCarteCercle(0).RayonCercleAI
        ' forcer le plus grand cercle à être en haut
        ' (1.25 chez IDentité, mais en AI la rep à cercles m'a semblé trop
        ' tassée avec 1.25)
        YTexteDepart# = YTexteDepart# - 1.25 * R#

        ' With the second variable, the whole stack starts a further 25 units lower.
        If _INITIALISATIONS.VariableMaximorum = 2 Then
            YTexteDepart# = YTexteDepart# - 25.0#
        End If

        XVal1# = XTexteDepart# + R#
        XVal2# = XVal1# + R# * 1.3


        ' 
        '   AFFICHER CHACUN DES CERCLES DANS LE CADRE DE LA LEGENDE
        '

        Dim ControlesLegende As Object = FICHIER_UTILITAIRES.Fform1.Panel7.Controls
        Dim j As Long
        Dim L As Long
        ' Exactly six legend entries are visited, so LegendeCarteCercle must hold indices 0 to 5.
        For L = 0 To 5
            j = -1
            For Each c As Object In ControlesLegende
                j = j + 1
                ' j counts Panel7 controls from 0, and j/3 is floating division, so this matches
                ' only at j = 3L. For example, L=2 tests the seventh control (j=6), whose Checked
                ' property is read late-bound. If no control sits at that index, the entry is
                ' drawn.
                If (L = j / 3) Then

                    If c.checked = False Then

                        ' An unchecked entry skips both its drawing and its vertical step, so
                        ' hidden entries leave no gap in the stack.
                        GoTo SuiteLegendePostscript

                    End If
                    Exit For
                End If
            Next


            With _INITIALISATIONS.LegendeCarteCercle(L)

                ' After this entry is drawn, YTexteDepart drops by R1+5 for the next one. For
                ' example, R1=12 starting at 500 moves the next entry to 483.
                R1# = .RayonCercleAI

                X2# = XVal1
                ' The centre's y adds the largest radius R, not R1, to the current YTexteDepart
                ' before conversion to SVG coordinates.
                Y2# = RetournerCoordYSVG(YTexteDepart + R#)


                ' The half drawn follows the map's convention: variable 1 goes right to left
                ' (lower half), variable 2 left to right (upper half).
                If (_INITIALISATIONS.VariableMaximorum = 1) Then

                    XVal3# = X2# + R1#
                    YVal3# = Y2#
                    XVal4# = X2# - R1#
                    YVal4# = Y2#

                ElseIf (_INITIALISATIONS.VariableMaximorum = 2) Then
                    XVal3# = X2# - R1#
                    YVal3# = Y2#
                    XVal4# = X2# + R1#
                    YVal4# = Y2#

                End If

                ValString = "<path d=" & Guillemets & "M " & Str(System.Math.Round(X2#, 1)) & "," & Str(System.Math.Round(Y2#, 1))



                ValString &= " L " & Str(System.Math.Round(XVal3#, 1)) & "," & Str(System.Math.Round(YVal3#, 1))

                ValString &= " A " & Str(R1#) & "," & Str(R1#)
                ValString &= " 0 0 1"


                ValString &= Str(System.Math.Round(XVal4#, 1)) & "," & Str(System.Math.Round(YVal4#, 1))



                ' Legend half-discs are filled black, with no stroke, whatever the map colours
                ' are.
                ValString &= " Z" & Guillemets & " fill=" & Guillemets & "black" & Guillemets _
                                  & " stroke=" & Guillemets & "none" & Guillemets & " stroke-width=" & Guillemets & "0.4" & Guillemets

                ValString &= " style=" & Guillemets & "stroke:#none;stroke-opacity:1;fill:#black;fill-opacity:1" & Guillemets & " "

                TitreFichierSortie = " [" & NomVariable & "=" & Str(_INITIALISATIONS.LegendeCarteCercle(L).ValeurStatCercleSignee) & "])"

                _INITIALISATIONS.FileStreamAI.WriteLine(ValString & "id=" & Chr(34) & TitreFichierSortie & Chr(34) & " />")

                ' libellé central situé en dessous du centre du cercle
                ValString = Str(_INITIALISATIONS.LegendeCarteCercle(L).ValeurStatCercleSignee)
                ValString = ValString & " [" & .NomCercle & "]"
                Select Case _INITIALISATIONS.VariableMaximorum
                    Case 1
                        ' With variable 1 the label sits at YTexteDepart + 0.7R. With variable 2
                        ' it sits at YTexteDepart + 30 − 0.15R and 5 units further right.
                        EcrireTexteSVG(XVal2#, RetournerCoordYSVG(YTexteDepart - R# * 0.3 + R#), ValString, _INITIALISATIONS.FileStreamAI, 8)

                        'Écrire le nombre
                    Case 2
                        EcrireTexteSVG(XVal2# + 5.0#, RetournerCoordYSVG(YTexteDepart + 25.0# - R# * 0.15 + 5.0#), ValString, _INITIALISATIONS.FileStreamAI, 8)


                End Select

                '-----------------
                ' rafraîchir YTexteDepart, la prochaine valeur verticale du cercle suivant

                YTexteDepart = YTexteDepart - R1# - 5.0#


            End With

SuiteLegendePostscript:
        Next L

        ' ==========================
        ' COULEURS DES cases de la legende de la variable choroplèthe post


        Dim CouleurDemiCercle2Hexa As String, CouleurDemiCercle1Hexa As String
        Dim CouleurChoix As String


        ' These are the same brushes 1 and 2 used for the halves in C20a, so each box matches its
        ' half-disc colour.
        CouleurDemiCercle2Hexa = CouleurHexaSVG(_INITIALISATIONS.PinceauxChoroPost(2))
        CouleurDemiCercle1Hexa = CouleurHexaSVG(_INITIALISATIONS.PinceauxChoroPost(1))

        Dim NumVarSelect As Long
        Dim NomModalitesVariables As String


        ' Subtracting 20 at the call below places the boxes at XmaxTousCalques itself. They start
        ' 20 units above the last YTexteDepart and step down 13 units per box.
        XTexteOrigineChoro# = Math.Round(_INITIALISATIONS.XmaxTousCalques + 20#, 4)

        YTexteOrigineChoro# = YTexteDepart + 20
        '--------------------------------------
        ' ici tracés les 2 catégories de légende pour la cartouche choro
        '------------------------------------


        For NumVarSelect = 1 To 2

            If NumVarSelect = 1 Then
                CouleurChoix = CouleurDemiCercle1Hexa
            Else
                CouleurChoix = CouleurDemiCercle2Hexa
            End If


            ' Box NumVarSelect is labelled with ListBox4 entry NumVarSelect-1, the same entry that
            ' names half k in C20a.
            NomModalitesVariables = FICHIER_UTILITAIRES.Fform1.ListBox4.SelectedItems(NumVarSelect - 1)
            C2c_ChoroNominaleLegendeCaissonSVG(XTexteOrigineChoro - 20.0, YTexteOrigineChoro, NomModalitesVariables, CouleurChoix)
            YTexteOrigineChoro = YTexteOrigineChoro - 13.0

        Next


        _INITIALISATIONS.FileStreamAI.WriteLine("</g>") ' fin du jeu de calques

    End Sub

    ''' <summary>
    ''' Writes a smoothing or Huff map. It first writes one layer of grid cells grouped by class,
    ''' unless the type is "Lissages" with CheckBox39 unchecked. It then adds overlays (influence
    ''' limits, contour lines, measure points) and the framing and legend according to the form's
    ''' controls, and finally closes the file.
    ''' </summary>
    Public Sub C8a_LissagesTracerSVG(ByRef FichierCarteEnregistree As String)
        '*****************************
        '
        '   carte 8 : tracer s.v.g.
        '
        '*****************************
        '*******
        '
        ' tracer dans un fichier s.v.g. de la carte
        '   d'un lissage
        '
        '*******

        Dim x, Y
        Dim Lissage As Boolean
        Dim PointMaillage As PointF
        Dim HauteurLegende, LargeurLegende As Double
        Dim TailleEchelle, CoinSOEtalonXPost, CoinSOEtalonYPost
        Dim NumVar As Long, NumVarColor As Long
        Dim FichierCarte$
        Dim ZoneDejaCalculée As Boolean
        Dim NumClasseLissage As Long
        Dim XVal1#, YVal1# '**************
        Dim XVal2#, YVal2#


        Dim extRectDr As Double, extRectH As Double ' dimensions du rectangle élémentaire de lissage (hauteur)
        Dim NumClasse As Long ' numéro de la classe choropleth
        Dim couleurpostscript As String ' couleur du rectangle élémentaire de lissage au format postscript
        Dim Guillemets As String ' guillemets


        Dim NomCarte As String
        Dim CoordMailleAI As PointF


        Dim ValString As String

        '---------------------------------------------------------------
        ' tracé dans un fichier svg de
        ' la légende de la carte d'un lissage
        ' et s'il y en a un, d'un tracé de Huff
        '---------------------------------------------------------------
        Dim couleurHexadecimal As String

        Dim NbClasses As Integer
        Dim NumClasseLissageLong As Long
        Dim CodeCouleurPostscript As String
        Dim extXRectDr As Double, extYRectDr As Double
        Dim extRectL As Double

        Dim MiOmbragePostscript As Boolean, AvecOmbragePostscript As Boolean

        Dim CouleurAE As String = "" ' pour l'ombrage multilocal


        Dim CoordonneesElement As String

        Dim ZoneFermee As Boolean = True

        Dim GraphicPathMaille As Drawing2D.GraphicsPath

        Dim XMailles As Double
        Dim YMailles As Double
        Dim LargeurMailles As Double
        Dim HauteurMailles As Double

        Dim CouleurLissage, c As String
        Dim IDProprietiesSortie$ = ""
        Dim NumVarSelect, NumVarSelectCouleur As Long

        Dim NumVariable As Long

        Dim ntranches As Long


        ' choisir ou créer le fichier
        If _INITIALISATIONS.YaInkscape Then
            Dim CheminResultat As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' The path is stored in the ByRef argument right away. On cancel it becomes an empty
            ' string and nothing is written.
            FichierCarteEnregistree = CheminResultat + "\Rennodex alias\Temp.svg"

        Else
            FichierCarteEnregistree = NommerFichierSVG()
            If FichierCarteEnregistree = "" Then
                Exit Sub
            End If

        End If

        _INITIALISATIONS.FileStreamAI = New StreamWriter(FichierCarteEnregistree)

        EcrirePrologueSVG()

        ' The third test can only be true when the first one is, so the cell layer is skipped
        ' exactly when the type is "Lissages" and CheckBox39 is unchecked. Huff, any other type,
        ' or "Lissages" with CheckBox39 checked all get the cells.
        If Not (_INITIALISATIONS.TypeCarteEnCours = "Lissages" And Not FICHIER_UTILITAIRES.Fform1.CheckBox39.Checked And
                     _INITIALISATIONS.TypeCarteEnCours <> "Huff") Then

            '----------------------------------------------------------------------
            ' le cartouche qui cache le maillage en dessous
            '----------------------------------------------------------------------
            NomCarte = _INITIALISATIONS.NomVarStatSansType(_INITIALISATIONS.NumVarSelectCouleur)

            ' The layer label uses resource T0975 and the id uses T0970, each followed by the
            ' colour variable's name in parentheses.
            _INITIALISATIONS.FileStreamAI.WriteLine("<g")
            _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & "(" _
            & _INITIALISATIONS.RechercheResource("T0975") & " " & NomCarte & ")" & Chr(34))

            _INITIALISATIONS.FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
            _INITIALISATIONS.FileStreamAI.WriteLine("id=" & Chr(34) _
                    & "(" & _INITIALISATIONS.RechercheResource("T0970") & " " & NomCarte & ")" & Chr(34) & ">")

            Dim NumClasseCarreau As Long ' numéro de la classe choropleth

            Dim NumCellule As Long

            Dim CercleDispo As Double

            ' The class count comes from NumericUpDown22 while GroupBox38 is enabled, otherwise
            ' from NumericUpDown5.
            If FICHIER_UTILITAIRES.Fform1.GroupBox38.Enabled Then

                NbClasses = FICHIER_UTILITAIRES.Fform1.NumericUpDown22.Value

            Else
                NbClasses = FICHIER_UTILITAIRES.Fform1.NumericUpDown5.Value
            End If

            ' One group per class, so Inkscape can select a whole class at once. All cells are
            ' scanned once per class, which costs NbClasses × nCellules tests.
            For NumClasseLissageLong = 1 To NbClasses

                ' Str gives the group id a leading space, so class 3 gets id " 3".
                _INITIALISATIONS.FileStreamAI.WriteLine("<g id=" & Chr(34) & Str(NumClasseLissageLong) & Chr(34) & ">")
                ' Class n uses brush n, so PinceauxChoroPost needs an entry for each class up to
                ' NbClasses.
                couleurpostscript = _INITIALISATIONS.PinceauxChoroPost(NumClasseLissageLong)
                ' pour contrer le bogue de Illustrator: ---------------------------
                couleurpostscript = CouleurHexaSVG(couleurpostscript)

                NumCellule = 0

                ' Cells are numbered from 1 to nCellules; the counter is incremented before use.
                While NumCellule < _INITIALISATIONS.nCellules
                    NumCellule = NumCellule + 1

                    NumClasse = _INITIALISATIONS.MaillageElementClasse(NumCellule)
                    ' A cell is drawn only if it is flagged for drawing and its class is the one
                    ' being written in this pass.
                    If _INITIALISATIONS.MaillageElementDoitTracer(NumCellule) Then

                        If NumClasse = NumClasseLissageLong Then
                            ' tracé de la cellule du lissage

                            ' rectangle élémentaire ------------------------------------------
                            Select Case _INITIALISATIONS.TypeCarteEnCours


                                Case "Huff"


                                    extXRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).X
                                    extRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).Width


                                    extYRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).Y


                                    extRectH = _INITIALISATIONS.MaillageElementPost(NumCellule).Height


                                Case Else

                                    extXRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).X
                                    extRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).Width

                                    If FICHIER_UTILITAIRES.Fform1.RadioButton8.Checked = False Then
                                        ' With RadioButton8 unchecked, both y bounds move down by
                                        ' half a mesh height. Example: Y=100, Height=110 and
                                        ' HauteurMaille=10 give 95 and 105, so the band keeps its
                                        ' height of 10 but shifts by 5.
                                        extYRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).Y - 0.5 * _INITIALISATIONS.HauteurMaille


                                        extRectH = _INITIALISATIONS.MaillageElementPost(NumCellule).Height - 0.5 * _INITIALISATIONS.HauteurMaille
                                    Else
                                        extYRectDr = _INITIALISATIONS.MaillageElementPost(NumCellule).Y
                                        extRectH = _INITIALISATIONS.MaillageElementPost(NumCellule).Height

                                    End If
                            End Select

                            ' The outline uses the fill colour at 0.2px. A stroke straddles its
                            ' edge, so each cell reaches 0.1px past its bounds and touches its
                            ' neighbours.
                            ValString = "<path style=" & Chr(34) & "fill:#" & couleurpostscript & ";"
                            ValString &= "fill-rule:evenodd;"
                            ValString &= "stroke:#" & couleurpostscript & ";"
                            ValString &= "stroke-width:0.2px;"
                            ValString &= "stroke-linecap:butt;"
                            ValString &= "stroke-linejoin:miter;"
                            ValString &= "stroke-opacity:1" & Chr(34)
                            ValString &= " d=" & Chr(34)

                            ' Each y is rounded to four places before RetournerCoordYSVG converts
                            ' it. The path visits (X,Y), (W,Y), (W,H), (X,H) and back to (X,Y).
                            ValString &= "M " & Str(Math.Round(extXRectDr, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(extYRectDr, 4))) & " "
                            ValString &= "L " & Str(Math.Round(extRectDr, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(extYRectDr, 4))) & " "
                            ValString &= "L " & Str(Math.Round(extRectDr, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(extRectH, 4))) & " "
                            ValString &= "L " & Str(Math.Round(extXRectDr, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(extRectH, 4))) & " "
                            ValString &= "L " & Str(Math.Round(extXRectDr, 4)) & "," & Str(RetournerCoordYSVG(Math.Round(extYRectDr, 4))) & " "
                            ValString &= "z "
                            ValString &= Chr(34)
                            ValString &= " />"


                            _INITIALISATIONS.FileStreamAI.WriteLine(ValString)

                        End If

                    End If

                End While


                _INITIALISATIONS.FileStreamAI.WriteLine("</g>") ' fin du jeu de calques


            Next NumClasseLissageLong


            _INITIALISATIONS.FileStreamAI.WriteLine("</g>")
        End If
        'lissage et/ou légende du lissage
        ' et s'il y en a un, d'un tracé de Huff

SuitePrologue:

        ' The overlays are written after the cell layer, so they paint above the cells.
        Select Case _INITIALISATIONS.TypeCarteEnCours


            Case "Huff"

                If FICHIER_UTILITAIRES.Fform1.CheckBox7.Checked Then  ' influence
                    Select Case _INITIALISATIONS.ErreurCalculLimite

                        Case False
                            C9a_HuffTracerLimitesInfluenceSVG()

                        ' If computing the limits failed, only a message built from T0313 and
                        ' T0314 is shown. The limits are omitted, but the file is still completed.
                        Case True
                            ValString = _INITIALISATIONS.RechercheResource("T0313") & vbNewLine
                            ValString &= _INITIALISATIONS.RechercheResource("T0314")
                            MsgBox(ValString, MsgBoxStyle.Critical, "Rennodex")
                    End Select
                End If


                If FICHIER_UTILITAIRES.Fform1.CheckBox10.CheckState = CheckState.Checked Then ' pointsmesures
                    C8c_LissageAfficherPointsMesureSVG()
                End If

            Case "Lissages"

                ' The "Lissages" overlays are written only while RadioButton6 is checked.
                If FICHIER_UTILITAIRES.Fform1.RadioButton6.Checked Then
                    If FICHIER_UTILITAIRES.Fform1.CheckBox39.Checked = False Then

                        CarteHabillageLissagesSVG()
                        If FICHIER_UTILITAIRES.Fform1.CheckBox38.Checked Then
                            C8_CourbesDeNiveauxTracerSVG()
                        End If

                        If FICHIER_UTILITAIRES.Fform1.CheckBox6.CheckState = CheckState.Checked Then
                            C8c_LissageAfficherPointsMesureSVG()
                        End If

                        C8_CourbesDeNiveauxLegendeSVG()

                    Else
                        If FICHIER_UTILITAIRES.Fform1.CheckBox38.Checked Then
                            C8_CourbesDeNiveauxTracerSVG()
                        End If

                        If FICHIER_UTILITAIRES.Fform1.CheckBox6.CheckState = CheckState.Checked Then ' pointsmesures
                            C8c_LissageAfficherPointsMesureSVG()
                        End If

                    End If


                End If

        End Select

        ' This block does not depend on the map type: with CheckBox39 checked, the framing and
        ' smoothing legend are added after all the overlays above.
        If FICHIER_UTILITAIRES.Fform1.CheckBox39.Checked Then ' legendelissage
            ' tracer la légende
            CarteHabillageLissagesSVG()
            C8b_LissageLegendeSVG()

            ' Measure points are added again here when CheckBox6 and RadioButton8 are both
            ' checked.
            If FICHIER_UTILITAIRES.Fform1.CheckBox6.Checked = True And FICHIER_UTILITAIRES.Fform1.RadioButton8.Checked = True Then ' pointsmesures
                C8c_LissageAfficherPointsMesureSVG()
            End If

        End If

        ' The root is closed only after every overlay and legend, all of which write inside it.
        _INITIALISATIONS.FileStreamAI.WriteLine("</svg>")
        _INITIALISATIONS.FileStreamAI.Close()


    End Sub

    ''' <summary>
    ''' Writes the 3D view of a smoothing as an SVG file, cell by cell in the order of
    ''' ENREGISTRER_CARTES_AI.Carreaux3DOrdonnes, each filled with the colour of its class, then
    ''' the smoothing legend.
    ''' </summary>
    Public Sub C10a_Lissages3DTracerSVG(ByRef FichierCarteEnregistree As String)

        ' The output path is chosen as in the other routines; on cancel the argument becomes an
        ' empty string and no file is created.
        If _INITIALISATIONS.YaInkscape Then
            FichierCarteEnregistree = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Rennodex alias\Temp.svg"
        Else
            FichierCarteEnregistree = NommerFichierSVG()
            If FichierCarteEnregistree = "" Then Exit Sub
        End If
        _INITIALISATIONS.FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        EcrirePrologueSVG()

        Dim NomCarte As String = ""
        ' TypeCarteEnCoursOld chooses the variable that names the layer; any value other than
        ' "Lissages" or "Huff" leaves the label empty.
        Select Case _INITIALISATIONS.TypeCarteEnCoursOld
            Case "Lissages" : NomCarte = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff" : NomCarte = NomVarStatSansType(NumVarSelectCercle)
        End Select
        FileStreamAI.WriteLine("<g")
        FileStreamAI.WriteLine("inkscape:Label=" & Chr(34) & NomCarte & Chr(34))
        FileStreamAI.WriteLine("inkscape:groupmode=" & Chr(34) & "layer" & Chr(34))
        FileStreamAI.WriteLine("id=" & Chr(34) & "3D" & Chr(34) & ">")

        ' When ContourCarreau is 1 each cell gets a black outline; otherwise it has none.
        Dim Contour As String = IIf(ContourCarreau = 1, "#000000", "none")
        ' Later paths paint over earlier ones, so the order returned by Carreaux3DOrdonnes decides
        ' which cells hide others.
        For Each Carreau As Point In ENREGISTRER_CARTES_AI.Carreaux3DOrdonnes()
            Dim i As Integer = Carreau.X, j As Integer = Carreau.Y
            ' The four corners are grid nodes (i,j), (i+1,j), (i+1,j+1) and (i,j+1), so points
            ' must have nodes up to i+1 and j+1.
            Dim Coins() As Point = {New Point(i, j), New Point(i + 1, j), New Point(i + 1, j + 1), New Point(i, j + 1)}
            Dim Ligne As String = "<path d=" & Chr(34)
            For k As Integer = 0 To 3
                ' Each corner uses its projected trans(1) and trans(2), shifted by XminTousCalques
                ' and YminTousCalques.
                With points(Coins(k).X, Coins(k).Y)
                    ' The SVG y axis runs down like the screen, so the projected y is kept.
                    Ligne = Ligne & IIf(k = 0, "M ", "L ") & Str(Math.Round(XminTousCalques + .trans(1), 4)) & "," & Str(Math.Round(YminTousCalques + .trans(2), 4)) & " "
                End With
            Next
            ' The class index is capped at the last brush. For example, with
            ' UBound(PinceauxChoroPost)=7, a cell of class 9 takes brush 7.
            Ligne = Ligne & "z" & Chr(34) & " style=" & Chr(34) & "fill:#" & CouleurHexaSVG(PinceauxChoroPost(Math.Min(Klasses(i, j), UBound(PinceauxChoroPost)))) & ";stroke:" & Contour & ";stroke-width:0.2" & Chr(34) & " />"
            FileStreamAI.WriteLine(Ligne)
        Next
        FileStreamAI.WriteLine("</g>")

        ' The legend is written after the 3D layer closes but still inside the root, which is
        ' closed right after.
        C8b_LissageLegendeSVG()
        FileStreamAI.WriteLine("</svg>")
        FileStreamAI.Close()

    End Sub

End Module
