' Writes the legend of a two-variable half-circle map to the Illustrator-format stream
' FileStreamAI, as one named layer. Two helpers compute four cubic Bezier quarter arcs around a
' centre and radius. They emit one half, the lower for code 1 and the upper for code 2, as moveto,
' curveto and lineto text. C20b_CerclesMultiplesLegendeAI opens the layer and writes a title. For
' each enabled entry of LegendeCarteCercle it writes paints, a line width, a half-circle path, a
' note and labels, then two sample boxes, and closes the layer. Every item is placed by lowering a
' running YY, so the write order is also the top-to-bottom layout.
Partial Module ENREGISTRER_CARTES_AI

    'Cercle => dans le sens des aiguilles d'une montre  parfois Bezier positionne le point de départ du cercle en bas à gauche
    'Circonférence =>dans le sens inverse des aiguilles d'une montre
    Private Sub DefinirDemiCirconferenceAI(ByRef Texte As String, RayonEnCours1 As Double, RayonEnCours2 As Double, XX As Double, YY As Double, Couleur As Long)
        ' Radius drawn here: RayonEnCours1 for code 1 (lower half), RayonEnCours2 for code 2
        ' (upper half); any other code leaves it 0 and appends nothing to Texte.
        Dim RayonEnCours As Double
        Dim ReculBezier1 As Double
        Dim ReculBezier2 As Double
        Dim x1, y1, x2, y2, x3, y3 As String
        Dim DemiCerclePlusGrand As Boolean
        Dim QuartSudEst As String
        Dim QuartNordOuest As String

        Dim QuartNordEst, QuartSudOuest As String

        DemiCerclePlusGrand = False
        Select Case Couleur 'Choisir si couleur = fond: 1 ou contour: 2
            Case 1
                RayonEnCours = RayonEnCours1
                ' True only when this half is strictly the larger of the two radii; with equal
                ' radii no connecting segments are added.
                If RayonEnCours1 > RayonEnCours2 Then DemiCerclePlusGrand = True
            Case 2
                RayonEnCours = RayonEnCours2
                If RayonEnCours2 > RayonEnCours1 Then DemiCerclePlusGrand = True
        End Select
        ' 0.5523 is the usual handle ratio for drawing a quarter circle as one cubic Bezier;
        ' 0.4477 is 1 − 0.5523, so a handle measured from the bottom edge sits 0.5523·R below the
        ' centre. For R = 10 the handles round to 5.5 and 4.5.
        ReculBezier1 = 0.5523 * RayonEnCours
        ReculBezier2 = 0.4477 * RayonEnCours
        ' YY now holds the bottom of the circle, and every y below is an offset up from it; the
        ' centre is YY + RayonEnCours.
        YY -= RayonEnCours

        ' Str formats with a period whatever the culture and puts a leading space before
        ' non-negative values, which also separates the tokens; values are rounded to one decimal.
        ' Each curve starts from the current point, so the quarters must be chained end to start.
        x1 = Str(Math.Round(XX + ReculBezier1, 1))
        y1 = Str(Math.Round(YY, 1))
        x2 = Str(Math.Round(XX + RayonEnCours, 1))
        y2 = Str(Math.Round(YY + ReculBezier2, 1))
        x3 = Str(Math.Round(XX + RayonEnCours, 1))
        y3 = Str(Math.Round(YY + RayonEnCours, 1))
        ' Bottom point to right point.
        QuartSudEst = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX + RayonEnCours, 1))
        y1 = Str(Math.Round(YY + RayonEnCours + ReculBezier1, 1))
        x2 = Str(Math.Round(XX + ReculBezier1, 1))
        y2 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        x3 = Str(Math.Round(XX, 1))
        y3 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        ' Right point to top point.
        QuartNordEst = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX - ReculBezier1, 1))
        y1 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        x2 = Str(Math.Round(XX - RayonEnCours, 1))
        y2 = Str(Math.Round(YY + RayonEnCours + ReculBezier1, 1))
        x3 = Str(Math.Round(XX - RayonEnCours, 1))
        y3 = Str(Math.Round(YY + RayonEnCours, 1))
        ' Top point to left point.
        QuartNordOuest = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX - RayonEnCours, 1))
        y1 = Str(Math.Round(YY + ReculBezier2, 1))
        x2 = Str(Math.Round(XX - ReculBezier1, 1))
        y2 = Str(Math.Round(YY, 1))
        x3 = Str(Math.Round(XX, 1))
        y3 = Str(Math.Round(YY, 1))
        ' Left point back to bottom point.
        QuartSudOuest = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        Select Case Couleur 'Choisir si couleur = fond: 1 ou contour: 2
            Case 1

                ' Code 1 when R1 > R2: with XX = 100, R1 = 10, R2 = 6, the path moves to 94 (XX −
                ' R2), draws a line to 90, runs the lower arcs to 110, then draws a line to 106
                ' (XX + R2). The flat ends reach the smaller circle's diameter.
                If DemiCerclePlusGrand = True Then
                    x1 = Str(Math.Round(XX - RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  m" & vbCrLf
                    x1 = Str(Math.Round(XX - RayonEnCours, 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  l" & vbCrLf
                Else
                    x1 = Str(Math.Round(XX - RayonEnCours, 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  m" & vbCrLf
                End If

                'DEMI CERCLE 1
                Texte &= QuartSudOuest & vbCrLf & QuartSudEst
                'DEMI CERCLE 2
                If DemiCerclePlusGrand = True Then
                    ' Texte is appended to, not reset, so any existing content is kept ahead of
                    ' this path.
                    Texte &= vbCrLf
                    x1 = Str(Math.Round(XX + RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  l"

                End If
            Case 2
                ' Code 2 mirrors it for R2 > R1: it starts at XX + R1, draws a line to XX + R2,
                ' runs the upper arcs to XX − R2, and ends with a line to XX − R1.
                If DemiCerclePlusGrand = True Then
                    x1 = Str(Math.Round(XX + RayonEnCours - (RayonEnCours2 - RayonEnCours1), 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  m" & vbCrLf
                    x1 = Str(Math.Round(XX + RayonEnCours, 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  l" & vbCrLf
                Else
                    x1 = Str(Math.Round(XX + RayonEnCours, 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  m" & vbCrLf
                End If
                'DEMI CERCLE 1
                Texte &= QuartNordEst & vbCrLf & QuartNordOuest

                If DemiCerclePlusGrand = True Then
                    Texte &= vbCrLf
                    x1 = Str(Math.Round(XX - RayonEnCours + (RayonEnCours2 - RayonEnCours1), 1))
                    y1 = Str(Math.Round(YY + RayonEnCours, 1))
                    Texte &= x1 & " " & y1 & "  l"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Same quarter arcs as above, but Texte is overwritten and the half is closed by a line back
    ''' to the start point, giving a half disc. A code other than 1 or 2 leaves Texte as passed in.
    ''' </summary>
    Private Sub DefinirDemiCercleAI(ByRef Texte As String, RayonEnCours As Double, XX As Double, YY As Double, Couleur As Long)
        Dim ReculBezier1 As Double
        Dim ReculBezier2 As Double
        Dim x1, y1, x2, y2, x3, y3 As String
        Dim QuartSudEst, QuartNordOuest As String

        ReculBezier1 = 0.5523 * RayonEnCours
        ReculBezier2 = 0.4477 * RayonEnCours

        YY -= RayonEnCours

        x1 = Str(Math.Round(XX + ReculBezier1, 1))
        y1 = Str(Math.Round(YY, 1))
        x2 = Str(Math.Round(XX + RayonEnCours, 1))
        y2 = Str(Math.Round(YY + ReculBezier2, 1))
        x3 = Str(Math.Round(XX + RayonEnCours, 1))
        y3 = Str(Math.Round(YY + RayonEnCours, 1))
        QuartSudEst = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX + RayonEnCours, 1))
        y1 = Str(Math.Round(YY + RayonEnCours + ReculBezier1, 1))
        x2 = Str(Math.Round(XX + ReculBezier1, 1))
        y2 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        x3 = Str(Math.Round(XX, 1))
        y3 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        Dim QuartNordEst As String = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX - ReculBezier1, 1))
        y1 = Str(Math.Round(YY + 2 * RayonEnCours, 1))
        x2 = Str(Math.Round(XX - RayonEnCours, 1))
        y2 = Str(Math.Round(YY + RayonEnCours + ReculBezier1, 1))
        x3 = Str(Math.Round(XX - RayonEnCours, 1))
        y3 = Str(Math.Round(YY + RayonEnCours, 1))
        QuartNordOuest = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        x1 = Str(Math.Round(XX - RayonEnCours, 1))
        y1 = Str(Math.Round(YY + ReculBezier2, 1))
        x2 = Str(Math.Round(XX - ReculBezier1, 1))
        y2 = Str(Math.Round(YY, 1))
        x3 = Str(Math.Round(XX, 1))
        y3 = Str(Math.Round(YY, 1))
        Dim QuartSudOuest As String = x1 & " " & y1 & " " & x2 & " " & y2 & " " & x3 & " " & y3 & " c"

        Select Case Couleur 'Choisir si couleur = fond: 1 ou contour: 2
            Case 1
                x1 = Str(Math.Round(XX - RayonEnCours, 1))
                y1 = Str(Math.Round(YY + RayonEnCours, 1))
                Texte = x1 & " " & y1 & "  m" & vbCrLf
                'DEMI CERCLE 1
                Texte &= QuartSudOuest & vbCrLf & QuartSudEst & vbCrLf
                ' x1 and y1 still hold the start point set at the moveto, which closes along the
                ' diameter; they must not be reassigned in between.
                Texte &= x1 & " " & y1 & "  l"
            Case 2
                x1 = Str(Math.Round(XX + RayonEnCours, 1))
                y1 = Str(Math.Round(YY + RayonEnCours, 1))
                Texte = x1 & " " & y1 & "  m" & vbCrLf
                'DEMI CERCLE 1
                Texte &= QuartNordEst & vbCrLf & QuartNordOuest & vbCrLf
                Texte &= x1 & " " & y1 & "  l"
        End Select

    End Sub

    'DOIVENT ÊTRE PLACÉES AU-DESSUS
    Private Sub C20b_CerclesMultiplesLegendeAI()
        ' Writes the half-circle legend layer to FileStreamAI, which must already be open.
        Dim EnTeteCalque, FinCalque, Ligne As String
        'CERCLES BI PROPORTIONNELS

        Dim Varstring As String = CStr(Fform1.ListBox4.SelectedItems(VariableMaximorum - 1))
        ' VariableMaximorum, 1 or 2, picks which selected item of ListBox4 names the legend, so at
        ' least that many items must be selected.
        Dim TitreCalque = RechercheResource("T0303") & " " & Varstring

        ' Opens the layer with its attributes (Lb) and name (Ln); it pairs with the LB and end
        ' marker written last.
        EnTeteCalque = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 5 255 79 255 Lb"
        EnTeteCalque &= vbCrLf & "(" & TitreCalque & ") Ln"
        EnTeteCalque = RecoderTexteAI(EnTeteCalque)
        FileStreamAI.WriteLine(EnTeteCalque)
        Dim YY As Double
        ' For these map types the legend continues below the previous one (LegendeLastYPost). Any
        ' other type starts at the top of all layers and also writes the identity text.
        Select Case TypeCarteEnCours
            Case "Choro+Cercles", "CerclesColores"
                YY = LegendeLastYPost

            Case Else
                YY = Math.Round(YmaxTousCalques, 4)
                IdentiteEcrireTexteAI(FileStreamAI)
        End Select

        'En abscisses
        Dim XX As Double
        ' The legend column starts 20 units right of the rightmost extent of all layers.
        XX = Math.Round(XmaxTousCalques + 20, 4)

        'Valeurs en fonction des cercles 1 à 7 + 1 rectangle plein de choro
        Call EcrireTexteAI(XX, YY, RecoderTexteAI(Varstring), FileStreamAI, 10)
        ' Entry 0's radius sets the layout. For RayonMax 20 and XX 520, the first row drops 24,
        ' circles are centred at 540, and labels are based at 566.
        Dim RayonMax = LegendeCarteCercle(0).RayonCercleAI
        YY -= (RayonMax * 1.2)
        Dim XXCercle = XX + RayonMax
        Dim XXTexte = XXCercle + RayonMax * 1.3
        With Fform1.Panel7.Controls
            ' Reads entries 0 to 5 of LegendeCarteCercle, so it must hold at least six.
            For NumCercle As Long = 0 To 5 'Il y a autant de cercles que de combinaisons demi/plein* 3 classes de valeurs
                Dim Compteur As Long = -1
                ' Finds the control at index 3·NumCercle. If it is unchecked, the whole entry is
                ' skipped and YY is not moved; if Panel7 has no such control, the entry is drawn.
                ' Checked is read late-bound.
                For Each controleur As Object In Fform1.Panel7.Controls
                    Compteur += 1
                    ' "/" is floating division, so only the control at index 3 * NumCercle
                    ' decides; the other two controls of each group of three are never tested.
                    If NumCercle = Compteur / 3 Then
                        If (controleur.checked = False) Then
                            GoTo Suivant

                        Else
                            Exit For

                        End If
                    End If

                Next
                With LegendeCarteCercle(NumCercle)
                    ' Fill and stroke paint strings come prebuilt from the entry; filled discs get
                    ' the thinner outline.
                    FileStreamAI.WriteLine(.CouleurDisquePost)
                    FileStreamAI.WriteLine(.CouleurCirconferencePost)
                    If .Disque = True Then
                        Ligne = "0.4 w"
                    Else : Ligne = "0.8 w"
                    End If
                    FileStreamAI.WriteLine(Ligne)

                    Dim RayonEnCours As Double = .RayonCercleAI

                    Dim Texte As String = ""

                    ' The code picks the half. 1 draws the lower half with its centre lifted by
                    ' RayonMax; 2 draws the upper half centred on YY. Any other value writes no
                    ' path, yet "b" is still written.
                    Select Case VariableMaximorum
                        Case 1
                            DefinirDemiCercleAI(Texte, RayonEnCours, XXCercle, YY + RayonMax, VariableMaximorum)
                            FileStreamAI.WriteLine(Texte)

                        Case 2

                            DefinirDemiCercleAI(Texte, RayonEnCours, XXCercle, YY, VariableMaximorum)
                            FileStreamAI.WriteLine(Texte)

                    End Select

                    Ligne = "b"
                    FileStreamAI.WriteLine(Ligne)

                    Dim NomCercleLegende As String
                    NomCercleLegende = .NomCercle
                    ' Colons become spaces in both the note and the label.
                    NomCercleLegende = Replace(NomCercleLegende, ":", " ")

                    Dim NoteCercle As String = ""
                    ' The note, written only when VieuxPostscript is False, carries the name and
                    ' the signed value.
                    If VieuxPostscript = False Then
                        NoteCercle = "/AdobeNoteAttribute (" & NomCercleLegende & " [" & Varstring & "=" & Str(LegendeCarteCercle(NumCercle).ValeurStatCercleSignee) & "]) XT"
                        NoteCercle = RecoderTexteAI(NoteCercle)
                        FileStreamAI.WriteLine(NoteCercle)
                    End If

                    Dim ValeurTexte As String
                    ValeurTexte = Str(LegendeCarteCercle(NumCercle).ValeurStatCercleSignee)

                    ' The value is right-aligned ending at XXTexte + 40 and the name starts at
                    ' XXTexte + 50. The baseline sits 0.7·RayonMax above YY for lower halves and
                    ' 0.15·RayonMax for upper ones, i.e. 14 or 3 for RayonMax 20.
                    Select Case VariableMaximorum
                        Case 1
                            EcrireTexteJustifDroiteAI(XXTexte + 40, YY - (RayonMax * 0.3) + RayonMax, ValeurTexte, FileStreamAI, 8)
                            EcrireTexteAI(XXTexte + 50, YY - (RayonMax * 0.3) + RayonMax, NomCercleLegende, FileStreamAI, 8)

                        Case 2
                            EcrireTexteJustifDroiteAI(XXTexte + 40, YY + (RayonMax * 0.15), ValeurTexte, FileStreamAI, 8)
                            EcrireTexteAI(XXTexte + 50, YY + (RayonMax * 0.15), NomCercleLegende, FileStreamAI, 8)
                    End Select

                    ' The next entry goes below this one by its own radius plus a 5-unit gap.
                    YY = YY - RayonEnCours - 5
                End With
Suivant:
            Next
            XX = Math.Round(XmaxTousCalques + 20, 4)
            ' Adds one sample box per variable, using paints 1 and 2 and selected items 0 and 1 of
            ' ListBox4, so two selections are required.
            For boucle As Long = 1 To 2
                If boucle = 1 Then
                    Ligne = PinceauxChoroPost(1)
                Else : Ligne = PinceauxChoroPost(2)
                End If
                FileStreamAI.WriteLine(Ligne)
                Ligne = "0 0 0 XA"

                FileStreamAI.WriteLine(Ligne)
                Ligne = "0.4 w"
                FileStreamAI.WriteLine(Ligne)
                Dim NoteTexte As String = ""
                Dim BorneTexte As String = ""
                If VieuxPostscript = False Then
                    ' The note text is built from the raw list item; the visible label is its CStr
                    ' value.
                    NoteTexte = "/AdobeNoteAttribute (" + Fform1.ListBox4.SelectedItems(boucle - 1) + ") XT"
                    NoteTexte = RecoderTexteAI(NoteTexte)
                End If
                BorneTexte = CStr(Fform1.ListBox4.SelectedItems(boucle - 1))
                ' XX − 20 equals XmaxTousCalques, so the boxes sit left of the circle column, 13
                ' units apart.
                C2c_ChoroNominaleLegendeCaissonAI(XX - 20, YY, BorneTexte, NoteTexte)
                YY -= 13

            Next
        End With
        FinCalque = "%AI5_EndLayer--"
        ' LB closes the layer opened by the header before the end marker is written.
        FinCalque = "LB" & vbCrLf & FinCalque
        FileStreamAI.WriteLine(FinCalque)
    End Sub
End Module
