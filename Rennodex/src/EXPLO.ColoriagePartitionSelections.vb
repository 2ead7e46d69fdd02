' Colours the exploration map and diagrams from a nominal variable or from a four-class partition
' of the triangular diagram, and restores or closes those views. The nominal path gathers each
' unit's value from TabloStat, removes duplicates and sorts the modalities, recodes each unit as a
' three-character rank through MettreAJourVariableExplo, then redraws through DistribuerCartes and
' the plotting routines. The partition path draws four filled triangles. Each triangle reuses the
' module-level PathSelection to build a Region and passes it, with its colour, to the point
' search. YaNouvelleGammeCouleursDiscretes and nbNouvellesCouleursDiscretes stay false and zero
' except between the recoding and the end of the redraw.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module EXPLO

    ''' <summary>
    ''' Recodes every unit by the rank of its value for the variable chosen in Form3.ListBox5, then
    ''' redraws the bivariate exploration. List position 0 maps every unit to "000". When the
    ''' selected item starts with MGO_ or OGM_, the values are treated as colour names and become a
    ''' temporary discrete palette.
    ''' </summary>
    Friend Sub GraphBivarExploColorierAvecVariableNominale()
        Dim RangSelVarColorExplo As Long
        Dim CodeVar, Ch, NouvelleModalite As String
        Dim i, nPoly As Long
        Dim M As Long
        Dim IdenUnite As String
        Dim ValVariable As String
        Dim idef As Long
        Dim nCarModalite As Long
        Dim CaractereModalite As String
        Dim TabloAvantTriDouble() As Double
        Dim TabloAvantTriString() As String
        Dim ptr As Long

        Dim j As Long

        RangSelVarColorExplo = Form3.ListBox5.SelectedIndex

        ' Cleared first, so an early exit on too many modalities leaves no palette from an earlier
        ' call active.
        YaNouvelleGammeCouleursDiscretes = False
        nbNouvellesCouleursDiscretes = 0
        NouvelleModalite = ""

        Fform1.GroupBox25.Show()  ' GroupeParamPropErreur

        If RangSelVarColorExplo >= 0 Then

            nModalites = 0
            ReDim Modalites(0)

            Dim TabloValMod(0) As String

            ' Générer la liste des modalites de la variable à colorier
            nPolygones = UBound(TabloStat)
            ' TabloValMod is 1-based like TabloStat: slot 0 stays empty and at most nPolygones
            ' values are stored.
            ReDim Preserve TabloValMod(CInt(nPolygones))
            ' Varier sur chaque polygone et stocker les valeurs
            j = 0
            For nPoly = 1 To nPolygones

                ' The list position is turned into a column of ValeurStat through
                ' RangVariablesColoriageDiagTriExplo.
                ValVariable = TabloStat(nPoly).ValeurStat(RangVariablesColoriageDiagTriExplo(Form3.ListBox5.SelectedIndex)) ' String

                ' For list position 0, every unit gets "000", which the recoding loop below keeps
                ' as code 000.
                If RangSelVarColorExplo > 0 Then
                    ModalGraphBivar(nPoly) = ValVariable
                Else
                    ModalGraphBivar(nPoly) = "000"
                End If

                'Prise en compte des modalités explicites et différentes de manquant: implicite ou explicite
                If ValVariable <> StringManquant Then
                    ' Missing values stay in ModalGraphBivar but are left out of the modality
                    ' list, so they never get a rank.
                    j = j + 1
                    TabloValMod(j) = ValVariable
                End If
            Next nPoly


            ' Creer une nouvelle liste de modalités: elimination des redondances
            nModalites = 0
            For i = 1 To j
                ValVariable = TabloValMod(i)
                ' Linear search over the modalities found so far. If no match stops the loop, ptr
                ' ends at nModalites + 1, which marks a new value. Matching is by exact string, so
                ' "1.0" and "1" count as two modalities.
                For ptr = 1 To nModalites
                    If Modalites(ptr) = ValVariable Then
                        Exit For
                    End If
                Next ptr
                If ptr > nModalites Then
                    nModalites = nModalites + 1
                    ReDim Preserve Modalites(CInt(nModalites))
                    Modalites(CInt(nModalites)) = ValVariable
                End If
            Next i

            ' Test: trop de modalités à visualiser si plus de 138 modalités: entre autres, temps d'affichage trop long
            If nModalites > 138 Then
                ' Above 138 distinct values the user is warned with the count, the selection is
                ' cleared, and nothing is recoded or redrawn.
                Ch = RechercheResource("T0377") + vbCrLf + " « " + Form3.ListBox5.SelectedItem + " » " + RechercheResource("T0378") + Str(nModalites) + " " + RechercheResource("T0379") + vbCrLf + RechercheResource("T0380") + vbCrLf + vbCrLf + RechercheResource("T0381")
                MsgBox(Ch, MsgBoxStyle.Exclamation, "Rennodex")
                Form3.ListBox5.ClearSelected()
                Exit Sub
            Else

                'On teste si c'est un champs de nombres
                Dim TypeChampNumerique As Long
                ' Counts characters other than digits, E, sign, point and comma over all
                ' modalities. A single such character makes the whole field sort as text. The test
                ' looks only at characters, so "1-2" still counts as numeric.
                TypeChampNumerique = 0
                For ptr = 1 To nModalites
                    Ch = Modalites(ptr)
                    idef = Len(Ch)
                    If idef > 0 Then
                        For nCarModalite = 1 To idef
                            CaractereModalite = Mid(Ch, nCarModalite, 1)
                            Select Case CaractereModalite
                                Case "0"
                                Case "1"
                                Case "2"
                                Case "3"
                                Case "4"
                                Case "5"
                                Case "6"
                                Case "7"
                                Case "8"
                                Case "9"
                                Case "E"
                                Case "+"
                                Case "-"
                                Case "."
                                Case ","

                                Case Else
                                    'La modalité n'est pas numerique
                                    TypeChampNumerique = TypeChampNumerique + 1
                            End Select
                        Next nCarModalite
                    End If
                Next ptr

                ReDim TabloAvantTriDouble(CInt(nModalites))
                ReDim TabloAvantTriString(CInt(nModalites))

                For ptr = 1 To nModalites
                    Ch = Modalites(ptr)
                    Select Case TypeChampNumerique
                        Case 0
                            ' Commas become points because Val reads only a point as decimal
                            ' separator, so "2,5" gives 2.5. Val stops at the first character it
                            ' cannot use, so "1-2" gives 1.
                            TabloAvantTriDouble(ptr) = Val(Replace(Ch, ",", "."))
                        Case Is > 0
                            TabloAvantTriString(ptr) = Ch
                    End Select
                Next ptr
                Select Case TypeChampNumerique
                    Case 0
                        ' Sorts the keys and reorders Modalites in step, starting at index 1 so
                        ' that slot 0 is left out. The ranks given below therefore follow
                        ' ascending numeric or text order. For 10, 2 and 33, a numeric sort gives
                        ' 2, 10, 33, while a text sort gives 10, 2, 33.
                        Array.Sort(Of Double, String)(TabloAvantTriDouble, Modalites, 1, CInt(nModalites))
                    Case Is > 0
                        Array.Sort(Of String, String)(TabloAvantTriString, Modalites, 1, CInt(nModalites))
                End Select

                Ch = Form3.ListBox5.SelectedItem
                ' i ends at 1 only when the item starts with MGO_, or when it contains no MGO_ at
                ' all and starts with OGM_.
                i = InStr(1, Ch, "MGO_", CompareMethod.Binary)
                If i <= 0 Then i = InStr(1, Ch, "OGM_", CompareMethod.Binary)
                If i = 1 Then

                    CodeVar = ""
                    ' Each sorted modality becomes a palette entry. Its identifier is the rank
                    ' padded to three digits (rank 7 gives "007", rank 42 gives "042"), and its
                    ' colour is looked up by name from the sorted text keys.
                    For ptr = 1 To nModalites
                        Select Case ptr
                            Case 0 To 9
                                CodeVar = "00"
                            Case 10 To 99
                                CodeVar = "0"
                            Case Else
                                CodeVar = ""
                        End Select
                        TabloCouleursDiscretes(ptr).IdenCouleurDiscrete = CodeVar & ptr.ToString()
                        TabloCouleursDiscretes(ptr).RGBCouleurDiscrete = Color.FromName(TabloAvantTriString(ptr))

                        If TabloAvantTriString(ptr) = "Black" Then TabloCouleursDiscretes(ptr).RGBCouleurDiscrete = Color.FromName("Silver")
                    Next ptr
                    YaNouvelleGammeCouleursDiscretes = True
                    nbNouvellesCouleursDiscretes = nModalites

                    ' The group box shown at the start is hidden again when a colour-name palette
                    ' is built.
                    Fform1.GroupBox25.Hide()
                End If

                'Colorier les polygones de la carte selon la gamme de couleurs
                Dim UbTabloStat As Long = UBound(TabloStat)

                Dim NumModalite As Long
                'Rencoder les valeurs numeriques
                NouvelleModalite = "000"
                Dim Lid As Long
                ' Turns each unit's stored value into a three-character code and passes it to
                ' MettreAJourVariableExplo.
                For i = 1 To UbTabloStat

                    IdenUnite = IdenExplo(i)
                    ValVariable = ModalGraphBivar(i)

                    Select Case ValVariable
                        ' Values already written as codes 000 to 030 are kept as codes, not
                        ' ranked. Val gives their number: "012" becomes 12, then "12" as text, and
                        ' is padded back to "012" below.
                        Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009", _
                             "010", "011", "012", "013", "014", "015", "016", "017", "018", "019", _
                             "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"
                            ' Convertir la valeur texte en valeur numerique
                            NouvelleModalite = Val(ValVariable)

                        Case Else

                            ' -1 marks a value not found among the modalities, which includes
                            ' missing values.
                            NumModalite = -1

                            ' Rechercher le rang de la modalite
                            For M = 1 To nModalites
                                If Modalites(M) = ValVariable Then
                                    NumModalite = M
                                    Exit For
                                End If
                            Next M

                            If NumModalite = -1 Then
                                NouvelleModalite = StringManquant
                            Else
                                ' Str puts a leading space before positive numbers, hence the
                                ' trims: rank 5 gives " 5", then "5".
                                NouvelleModalite = Str(NumModalite)
                                NouvelleModalite = RTrim(NouvelleModalite)
                                NouvelleModalite = LTrim(NouvelleModalite)
                            End If


                    End Select
                    ' Pads one- and two-character results with leading zeros; other lengths pass
                    ' through unchanged.
                    Lid = Len(NouvelleModalite)
                    Select Case Lid
                        Case 1
                            NouvelleModalite = "00" & NouvelleModalite
                        Case 2
                            NouvelleModalite = "0" & NouvelleModalite
                        Case Else
                            ' le texte est de longueur 3
                    End Select


                    MettreAJourVariableExplo(IdenUnite, NouvelleModalite)
                Next i

                ' Tracer la carece
                DistribuerCartes("Ecran", 1)

                ' Draws the map, then the bivariate graph, then rewrites each unit with its raw
                ' value of the colour selection variable. The palette flags are still set during
                ' these calls.
                GraphBivarExploTracer("Ecran", "1")
                GraphBivarExploManquantSelections()
            End If
        End If
        ' Reached on every path that gets past the modality-count check, so the palette is active
        ' only during the redraw above.
        YaNouvelleGammeCouleursDiscretes = False
        nbNouvellesCouleursDiscretes = 0

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Splits the triangular diagram into four equal triangles, each 140 wide and 122 high: two at
    ''' the base corners, one at the top, and one upside down in the middle sharing the top one's
    ''' base. Each triangle marks the units inside it with its colour before the display is
    ''' refreshed.
    ''' </summary>
    Friend Sub DiagTriExploPartition4Classes()
        Dim RAI As Graphics
        Dim LargeurTriangle, HauteurTriangle As Long

        RAI = Form4.PictureBox1.CreateGraphics


        LargeurTriangle = 140
        HauteurTriangle = 122
        ' Base from x 15 to 155 at y 256, apex at (85, 134). Together the four pieces form one
        ' triangle with base 15 to 295 and apex (155, 12).
        DiagTriTrianglePartition(15, 256, LargeurTriangle, HauteurTriangle, RAI, "Tomato")  ' couleur de remplissage Tomato

        DiagTriTrianglePartition(155, 256, LargeurTriangle, HauteurTriangle, RAI, "Blue")  ' couleur de remplissage Blue

        DiagTriTrianglePartition(85, 134, LargeurTriangle, HauteurTriangle, RAI, "GreenYellow")  ' couleur de remplissage GreenYellow

        ' A negative height puts the apex below the base, at (155, 256), which fills the gap
        ' between the three upright triangles.
        DiagTriTrianglePartition(85, 134, LargeurTriangle, -HauteurTriangle, RAI, "Moccasin")  ' couleur de remplissage Moccasin
        RAI.Dispose()

        ' The pause comes before the map, the diagram and the colour selectors are redrawn.
        Temporiser(1.5)

        DistribuerCartes("Ecran", 1)
        DiagTriExploTracer("Ecran", "1")

        SelecteursAfficherCouleurExplo()

        'Get rid of the path
        PathSelection.Reset()

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Outlines a triangle with base (XX, YY) to (XX + Largeur, YY) and apex (XX + Largeur/2, YY -
    ''' Hauteur), then fills it. It then checks the matching colour button and passes the enclosed
    ''' region, with the colour name, to the point search. PathSelection is reset at the start, so
    ''' afterwards it holds only this triangle.
    ''' </summary>
    Private Sub DiagTriTrianglePartition(ByVal XX As Long, ByVal YY As Long, ByVal Largeur As Long, _
                            ByVal Hauteur As Long, ByRef AffichageDiagTriExplo As Graphics, _
                            ByVal Couleur As String)
        Dim aX, bX, aY, bY As Long

        Dim PlumeTriangle As Pen
        PlumeTriangle = New Pen(Color.Black)
        PlumeTriangle.Color = Color.FromName(Couleur)
        ' A width of 0 makes GDI+ draw one-pixel lines whatever the scale.
        PlumeTriangle.Width = 0
        Dim BrushTriangleTracer As New SolidBrush(Color.Black)
        BrushTriangleTracer.Color = Color.FromName(Couleur)

        PathSelection.Reset()

        aX = XX
        bX = aX + Largeur
        aY = YY
        AffichageDiagTriExplo.DrawLine(PlumeTriangle, aX, aY, bX, aY)
        PathSelection.AddLine(aX, aY, bX, aY)

        aX = bX
        ' Largeur / 2 is a Double division stored back into a Long; with 140 it is exactly 70.
        bX = aX - Largeur / 2
        aY = YY
        bY = YY - Hauteur
        AffichageDiagTriExplo.DrawLine(PlumeTriangle, aX, aY, bX, bY)
        PathSelection.AddLine(aX, aY, bX, bY)

        aX = bX
        bX = XX
        aY = bY
        bY = YY
        AffichageDiagTriExplo.DrawLine(PlumeTriangle, aX, aY, bX, bY)
        PathSelection.AddLine(aX, aY, bX, bY)

        ' Tracer le triangle de selection intérieur
        Dim F1 As Long
        ' The path points are copied into an array because FillPolygon takes points rather than a
        ' path; the array length follows PointCount.
        Dim PointsSelection(0 To PathSelection.PointCount - 1) As PointF
        For F1 = 0 To PathSelection.PointCount - 1
            PointsSelection(F1) = PathSelection.PathPoints(F1)
        Next F1


        AffichageDiagTriExplo.FillPolygon(BrushTriangleTracer, PointsSelection)

        ' Selectionner le bouton radio de la couleur choisie
        DiagTriExploSelectionnerBoutonCouleurPartition(PlumeTriangle)

        'Rechercher les id_med dans la region
        Using RegionTriangle As New Region(PathSelection)
            ' The Region is disposed when the Using block ends, after the search has run.
            DiagTriExploRechercherPointsDansRegionPartition(RegionTriangle, Couleur)
        End Using

        PlumeTriangle.Dispose()
        BrushTriangleTracer.Dispose()

        Application.DoEvents()
    End Sub

    Private Sub DiagTriExploSelectionnerBoutonCouleurPartition(ByVal PlumeTriangle As Pen)
        Dim variable As Object
        For Each variable In Fform1.Panel43.Controls                 ' SelecteursCouleurExplo
            ' Late binding, allowed by Option Strict Off, reads backcolor and sets checked on the
            ' first control in Panel43 whose back colour equals the pen colour.
            If CType(variable.backcolor, System.Drawing.Color) = PlumeTriangle.Color Then
                variable.checked = True
                Exit For
            End If
        Next variable
    End Sub

    ''' <summary>
    ''' Rewrites every unit of the triangular diagram with its raw value of the colour selection
    ''' variable. Both branches write the same value, missing included, and then only the map is
    ''' redrawn.
    ''' </summary>
    Friend Sub DiagTriExploManquantSelections()

        Dim IdenUnite As String
        Dim ValStat As String
        Dim i As Long
        Dim UbTabloStat As Long = UBound(TabloStat)

        For i = 1 To UbTabloStat

            IdenUnite = IdenDiagTri(i)
            If TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                ValStat = StringManquant
            Else
                ValStat = TabloStat(i).ValeurStat(NumVarSelectCouleur)
            End If

            MettreAJourVariableExplo(IdenUnite, ValStat)

        Next i

        ' Tracer la carece
        DistribuerCartes("Ecran", 1)

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Undoes the partition: non-missing units go back to code 000 while missing units keep the
    ''' missing marker. Then the map, the diagram and the colour selectors are redrawn.
    ''' </summary>
    Friend Sub DiagTriExploAnnulerSelections()

        Dim IdenUnite As String
        Dim ValStat As String
        Dim i As Long
        Dim UbTabloStat As Long = UBound(TabloStat)

        For i = 1 To UbTabloStat

            IdenUnite = IdenDiagTri(i)
            If TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                ValStat = StringManquant
            Else
                ValStat = "000"
            End If

            MettreAJourVariableExplo(IdenUnite, ValStat)

        Next i

        ' Tracer la carece
        DistribuerCartes("Ecran", 1)

        ' Tracer l'ensemble des cartes
        DiagTriExploTracer("Ecran", "1")

        SelecteursAfficherCouleurExplo()

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears any colour selection before both exploration windows close, then resets their flags.
    ''' </summary>
    Friend Sub ExploFermerFenetres()

        'Supprimer l'éventuelle sélection de couleur
        CouleursSelectionInitialiser()

        Form3.Close()
        YaGraphBivarExplo = False
        Form4.Close()
        YaDiagTriExplo = False

        Fform1.Panel48.Hide()  ' Panel
        ' Only while exploration is active, GroupBox6 is moved to 80 pixels above the bottom of
        ' the main form.
        If YaExplo Then Fform1.GroupBox6.Top = Fform1.Height - Fform1.GroupBox6.Height - 80


        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Same as DiagTriExploManquantSelections, but addresses units through IdenExplo, the
    ''' identifiers the recoding above also uses.
    ''' </summary>
    Friend Sub GraphBivarExploManquantSelections()

        Dim IdenUnite As String
        Dim ValStat As String
        Dim i As Long
        Dim UbTabloStat As Long = UBound(TabloStat)

        For i = 1 To UbTabloStat

            IdenUnite = IdenExplo(i)
            If TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                ValStat = StringManquant
            Else
                ValStat = TabloStat(i).ValeurStat(NumVarSelectCouleur)
            End If

            MettreAJourVariableExplo(IdenUnite, ValStat)

        Next i

        ' Tracer la carece
        DistribuerCartes("Ecran", 1)

        Application.DoEvents()
    End Sub

End Module
