' Writes Adobe Illustrator style PostScript map files for three kinds of map: point clouds inside
' zones, smoothed grids and Huff influence maps. Each tracer opens the shared FileStreamAI writer
' on a chosen file and writes the prologue. It then emits one or more layers, each opened by
' "%AI5_BeginLayer" and closed by "LB" plus "%AI5_EndLayer--", and finally writes the trailer and
' closes the stream. The helpers (measure points, class legend, Huff limits, identity text) write
' to that same open stream, so they are called only between the prologue and the trailer.
' Coordinates are written with Str, which always uses a period as decimal separator, rounded to
' four decimals and followed by m (move) or l (line), and each shape ends with f, b or S.
Imports System.IO
Imports System.Math

Partial Module Postscript


    ''' <summary>
    ''' Draws each zone of CarteChoro as a filled polygon and then its cloud points as small filled
    ''' squares, all in one layer named after the circle variable. It then adds map dressing and the
    ''' legend. The chosen path is returned through the ByRef argument, and an empty path from the
    ''' naming dialog exits before any file is created.
    ''' </summary>
    Public Sub C6a_NuagesPostTracer(ByRef FichierCarteEnregistree As String)

        Dim cpt As Long, cpt0 As Long
        Dim varstat As String
        Dim NombrePoints As Long
        Dim IndiceR As Double
        Dim Rayon As Double
        Dim XX As Double, YY As Double

        ' Outside a macro the user picks the file, and the name is stored in FichierCarteMacro so
        ' that a macro run later writes to the same path without asking again.
        If YaMacroEnCours = False Then

            FichierCarteEnregistree = NommerFichierIllustration()
            If FichierCarteEnregistree = "" Then Exit Sub
            FichierCarteMacro = FichierCarteEnregistree

        Else

            FichierCarteEnregistree = FichierCarteMacro

        End If

        '-----------------------------------------------------

        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        TexteAIEcrirePrologue()

        '-------------------------------------------------------

        ' Repère des origines carroyées
        varstat = NomVarStatSansType(NumVarSelectCercle)
        Dim ch As String = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & varstat & ") Ln"
        ch = TexteAIRecoder(ch)
        FileStreamAI.WriteLine(ch)

        ' H is the side of each cloud square in output units: the on-screen size from
        ' NumericUpDown4 scaled by Facteur_AI_EcranX. H2 is half of H enlarged by 10% and sets the
        ' lower-left corner. For example, a spinner value of 4 and a factor of 1.5 give H = 6 and
        ' H2 = 3.3, so a point at (100, 50) yields a square from (96.7, 46.7) to (102.7, 52.7).
        Dim H As Double, H2 As Double

        H = Convert.ToDouble(Fform1.NumericUpDown4.Value)
        H = H * Facteur_AI_EcranX
        H2 = H / 2
        H2 *= 1.1

        ' CarteChoro is walked from index 1, so element 0 is never drawn.
        For cpt = 1 To UBound(CarteChoro)

            With CarteChoro(cpt)
                NombrePoints = .NumCoordAI

                FileStreamAI.WriteLine(.CouleurChoroSurfacePost)
                FileStreamAI.WriteLine(.CouleurChoroContourPost)

                Dim ElementDePostIllust As String
                ElementDePostIllust = "0.2 w"
                FileStreamAI.WriteLine(ElementDePostIllust)

                ' The outline starts with a move to point 0 and adds lines to points 1 through
                ' NumCoordAI - 1. A zone with NumCoordAI of 1 produces only the move before the
                ' paint operator.
                FileStreamAI.WriteLine(Str(Round(.CoordChoroAI(0).X, 4)) & " " & Str(Round(.CoordChoroAI(0).Y, 4)) & " " & "m")
                For cpt0 = 1 To NombrePoints - 1
                    FileStreamAI.WriteLine(Str(Round(.CoordChoroAI(cpt0).X, 4)) & " " & Str(Round(.CoordChoroAI(cpt0).Y, 4)) & " l")
                Next
                ' With CheckBox3 checked, the zone is filled and stroked (b) using the contour
                ' colour written above; otherwise it is only filled (f).
                If Fform1.CheckBox3.Checked Then FileStreamAI.WriteLine("b") Else FileStreamAI.WriteLine("f")

                ' Inscrire le contour de la zone de prospection en attribut invisible
                Dim Commentaire As String = ""
                Dim SS As String

                ' The note attribute carries the zone identity and value as non-printing text, and
                ' it is not written at all when VieuxPostscript is set.
                If VieuxPostscript = False Then

                    Dim Valeur As Double = .ValeurStatNuagesSignee
                    SS = ""

                    ' A value of exactly -1.0E+99 is written as resource text R239 instead of a
                    ' number, and in that case the cloud point count is left out of the note.
                    If Valeur = -1.0E+99 Then

                        Commentaire = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " " & RechercheResource("R239") & ") XT"
                    Else
                        Commentaire = "/AdobeNoteAttribute (" & .IdenChoro & " " & .NomChoro & " [" & varstat & "= " & Str(Round(Valeur, 4)) & "]"
                        Commentaire &= " [ " & RechercheResource("R241") & "=" & Str(.NumPointsNuages) & "]) XT"

                    End If
                    ' TexteAIRecoder is applied to each string holding user or resource text
                    ' before it is written, here the finished note, as with the layer name above.
                    Commentaire = TexteAIRecoder(Commentaire)
                    FileStreamAI.WriteLine(Commentaire)
                End If

                Dim NombrePointsNuages As Long
                Dim XL As Double, YL As Double

                ' Math.Round rounds halves to even, so 2.5 gives 2. A zero or negative count skips
                ' the squares and also the second copy of the note at the end of this iteration.
                NombrePointsNuages = Round(.NumPointsNuages)
                If NombrePointsNuages <= 0 Then Continue For

                FileStreamAI.WriteLine(.CouleurPointNuagesPost)

                ElementDePostIllust = "0.0 w"
                FileStreamAI.WriteLine(ElementDePostIllust)

                ' The squares of one zone sit between u and U so they form one group. Each square
                ' goes counterclockwise from its lower-left corner back to the start and is then
                ' filled.
                SS = "u"
                FileStreamAI.WriteLine(SS)
                ' CoordNuagesAI is read from index 1 up to the count, while the outline array
                ' starts at 0.
                For cpt0 = 1 To NombrePointsNuages

                    XX = .CoordNuagesAI(cpt0).X - H2
                    YY = .CoordNuagesAI(cpt0).Y - H2
                    FileStreamAI.WriteLine(Str(Round(XX, 4)) & " " & Str(Round(YY, 4)) & " " & "m")
                    XL = XX + H : YL = YY
                    FileStreamAI.WriteLine(Str(Round(XL, 4)) & " " & Str(Round(YL, 4)) & " " & "l")
                    XL = XX + H : YL = YY + H
                    FileStreamAI.WriteLine(Str(Round(XL, 4)) & " " & Str(Round(YL, 4)) & " " & "l")
                    XL = XX : YL = YY + H
                    FileStreamAI.WriteLine(Str(Round(XL, 4)) & " " & Str(Round(YL, 4)) & " " & "l")
                    XL = XX : YL = YY
                    FileStreamAI.WriteLine(Str(Round(XL, 4)) & " " & Str(Round(YL, 4)) & " " & "l")
                    FileStreamAI.WriteLine("f")
                Next
                SS = "U"
                FileStreamAI.WriteLine(SS)

                ' Inscrire le contour de la zone de prospection en attribut invisible
                'Idem
                If VieuxPostscript = False Then FileStreamAI.WriteLine(Commentaire)

            End With
        Next

        ' The layer is closed before the dressing and legend routines are called. The trailer is
        ' written only after both, just before the stream is closed.
        Dim CommentaireLayer As String
        CommentaireLayer = "%AI5_EndLayer--"
        CommentaireLayer = "LB" & vbCrLf & CommentaireLayer
        FileStreamAI.WriteLine(CommentaireLayer)

        CarteHabillagePost()
        C7e_NuagesColoresPostLegende()

        TexteAIEcrireTrailer()

        FileStreamAI.Close()

    End Sub


    ''' <summary>
    ''' Writes a smoothed (Lissages) or Huff map: class-coloured grid cells first, then influence
    ''' limits, contour lines, measure points, dressing and legends, depending on the map type and
    ''' form options. Unlike the cloud tracer it always asks for a file name and has no macro path.
    ''' </summary>
    Private Sub C8a_LissagesPostTracer(ByRef FichierCarteEnregistree As String)

        Dim cpt As Long, cpt0 As Long
        Dim VarStat As String = ""
        Dim AffichageMaille As Integer
        Dim er As Boolean

        Dim IndiceR As Double, Rayon As Double

        FichierCarteEnregistree = NommerFichierIllustration()
        If FichierCarteEnregistree = "" Then Exit Sub

        '-----------------------------------------------------

        FileStreamAI = New StreamWriter(FichierCarteEnregistree)
        TexteAIEcrirePrologue()

        ' Nom de la variable affichée
        ' cercle
        Dim ch As String
        ' The layer name uses the colour variable for smoothing and the circle variable for Huff;
        ' any other map type leaves it empty.
        If TypeCarteEnCours = "Lissages" Then
            VarStat = NomVarStatSansType(NumVarSelectCouleur)
        ElseIf TypeCarteEnCours = "Huff" Then
            VarStat = NomVarStatSansType(NumVarSelectCercle)
        End If

        '-------------------------------------------------------
        '1. Remplissages colorés de 1 ou 2 variables
        '-------------------------------------------------------

        If Not (TypeCarteEnCours = "Lissages" And Fform1.CheckBox39.Checked = False And TypeCarteEnCours <> "Huff") Then

            ' Repère des origines carroyées
            Dim Var As String = NomVarStatSansType(NumVarSelectCouleur)
            ch = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & VarStat & ") Ln"
            ch = TexteAIRecoder(ch)
            FileStreamAI.WriteLine(ch)

            Dim Numero As Long = Fform1.NumericUpDown6.Value - 1
            Dim NumeroTout As Long
            Dim NombreClasses As Integer
            Dim X As Double, Y As Double, LargeurX As Double, HauteurY As Double

            Dim SS As String
            Dim ColorClasse As String = ""

            ' The class count comes from NumericUpDown22 when GroupBox38 is enabled and from
            ' NumericUpDown5 otherwise. C8b_LissagePostLegende picks it the same way, so the
            ' legend boxes match the fill classes.
            If Fform1.GroupBox38.Enabled = True Then
                NombreClasses = Convert.ToInt32(Fform1.NumericUpDown22.Value)
            Else
                NombreClasses = Convert.ToInt32(Fform1.NumericUpDown5.Value)
            End If

            ' Cells are written class by class. For each class its brush is set once, then every
            ' cell whose MaillageElementClasse equals that class goes into one u…U group, so the
            ' whole grid is scanned once per class.
            For NumeroTout = 1 To NombreClasses

                ' Remplissage
                FileStreamAI.WriteLine(PinceauxChoroPost(NumeroTout))
                FileStreamAI.WriteLine("u")
                cpt = 0
                ' Cells are indexed from 1 to nCellules.
                Do While cpt < nCellules
                    cpt += 1

                    If MaillageElementClasse(cpt) <> NumeroTout Then Continue Do

                    ' The Width and Height fields of MaillageElementPost are written as the far
                    ' corner coordinates of the rectangle, not added to X and Y. For smoothing
                    ' maps with RadioButton8 unchecked, both edges move down by HauteurMaille; for
                    ' example, Y = 200, Height = 210 and HauteurMaille = 10 give edges at 190 and
                    ' 200.
                    Select Case TypeCarteEnCours
                        Case "Huff"
                            X = MaillageElementPost(cpt).X
                            LargeurX = MaillageElementPost(cpt).Width
                            Y = MaillageElementPost(cpt).Y
                            HauteurY = MaillageElementPost(cpt).Height
                        Case Else
                            X = MaillageElementPost(cpt).X
                            LargeurX = MaillageElementPost(cpt).Width
                            If Fform1.RadioButton8.Checked = False Then
                                Y = MaillageElementPost(cpt).Y - HauteurMaille
                                HauteurY = MaillageElementPost(cpt).Height - HauteurMaille
                            Else
                                Y = MaillageElementPost(cpt).Y
                                HauteurY = MaillageElementPost(cpt).Height
                            End If
                    End Select

                    ' Cells flagged not to be drawn are skipped after their coordinates are read,
                    ' so they add nothing to the group.
                    If MaillageElementDoitTracer(cpt) = False Then Continue Do

                    FileStreamAI.WriteLine(Str(Round(X, 4)) & " " & Str(Round(Y, 4)) & " " & "m")
                    FileStreamAI.WriteLine(Str(Round(LargeurX, 4)) & " " & Str(Round(Y, 4)) & " " & "l")
                    FileStreamAI.WriteLine(Str(Round(LargeurX, 4)) & " " & Str(Round(HauteurY, 4)) & " " & "l")
                    FileStreamAI.WriteLine(Str(Round(X, 4)) & " " & Str(Round(HauteurY, 4)) & " " & "l")
                    FileStreamAI.WriteLine(Str(Round(X, 4)) & " " & Str(Round(Y, 4)) & " " & "l")
                    FileStreamAI.WriteLine("f")

                Loop
                FileStreamAI.WriteLine("U")

            Next
            Dim CommentaireLayer As String
            CommentaireLayer = "%AI5_EndLayer--"
            CommentaireLayer = "LB" & vbCrLf & CommentaireLayer
            FileStreamAI.WriteLine(CommentaireLayer)

        End If

        '-----------------------------------

        Select Case TypeCarteEnCours

            Case "Huff"

                If Fform1.CheckBox7.Checked Then
                    ' A failed limit computation shows an error message built from R253 and R254,
                    ' and the map is still written without the limits.
                    Select Case ErreurCalculLimite
                        Case False
                            C9e_HuffTracerLimitesInfluencePost()
                        Case True
                            MsgBox(RechercheResource("R253") & vbCrLf & RechercheResource("R254"), vbOKOnly + vbCritical)
                    End Select
                End If

                ' Afficher les cercles des points de mesure
                If Fform1.CheckBox10.CheckState = CheckState.Checked Then
                    C8k_LissageAfficherPointsMesurePost()
                End If

            Case "Lissages"


                ' Lisser
                If Fform1.RadioButton6.Checked = True Or Fform1.RadioButton7.Checked = True Then

                    ' CouleursAuto voir les classes
                    If Fform1.CheckBox39.Checked = False Then

                        CarteHabillagePostLissages()

                        ' Courbes de niveaux
                        If Fform1.CheckBox38.Checked = True Then C8_CourbesNiveauxPost()

                        ' Afficher les cercles des points de mesure
                        If Fform1.CheckBox6.Checked = True Then C8k_LissageAfficherPointsMesurePost()

                        C8_CourbesNiveauxLegendePost()

                    Else

                        ' Courbes de niveaux avant legende
                        If Fform1.CheckBox38.Checked = True Then C8_CourbesNiveauxPost()
                        If Fform1.CheckBox6.Checked = True Then C8k_LissageAfficherPointsMesurePost()

                    End If
                End If


        End Select

        ' Voir intervalles et couleurs 
        If Fform1.CheckBox39.Checked = True Then

            CarteHabillagePostLissages()

            C8b_LissagePostLegende()

            ' Afficher les cercles des points de mesure (cellules)
            If Fform1.CheckBox6.Checked = True And Fform1.RadioButton8.Checked = True Then C8k_LissageAfficherPointsMesurePost()

        End If

        TexteAIEcrireTrailer()

        FileStreamAI.Close()

    End Sub

    ''' <summary>
    ''' Writes a separate layer with a small filled square for each entry of CarteEnCercles, each
    ''' followed by a note giving its identity and variable value.
    ''' </summary>
    Private Sub C8k_LissageAfficherPointsMesurePost()

        ' Créer un calque pour les points de mesure
        ' --------------------------------------
        Dim ch As String
        ch = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(Points de mesure) Ln"
        ch = TexteAIRecoder(ch)
        FileStreamAI.WriteLine(ch)

        ' Afficher les cercles des points de mesure et redéfinir les intervalles
        ' Ecrire chiffre de chaque point de mesure
        FileStreamAI.WriteLine(PointMesurePinceauPost)

        Dim ElementDePostIllust As String
        ElementDePostIllust = "0.0 w"
        FileStreamAI.WriteLine(ElementDePostIllust)

        ' RayonMesure is half the side of each square in screen units. Each corner is offset from
        ' the circle centre in screen space and only then converted by
        ' C8m_LissagesCalculMaillePost_X and C8n_LissagesCalculMaillePost_Y, one corner at a time.
        Dim RayonMesure As Double = 1
        Dim CommentairePointMesure As String = ""

        Dim cpt As Long, X As Double, Y As Double
        ' Index 0 of CarteEnCercles is not drawn.
        For cpt = 1 To UBound(CarteEnCercles)

            With CarteEnCercles(cpt)

                X = CarteEnCercles(cpt).CoordCercleEcran.X
                Y = CarteEnCercles(cpt).CoordCercleEcran.Y

                Dim X0 As Double = X - RayonMesure, Y0 As Double = Y - RayonMesure
                X0 = C8m_LissagesCalculMaillePost_X(X0)
                Y0 = C8n_LissagesCalculMaillePost_Y(Y0)
                FileStreamAI.WriteLine(Str(Round(X0, 4)) & " " & Str(Round(Y0, 4)) & " " & "m")

                X0 = X + RayonMesure : Y0 = Y - RayonMesure
                X0 = C8m_LissagesCalculMaillePost_X(X0)
                Y0 = C8n_LissagesCalculMaillePost_Y(Y0)
                FileStreamAI.WriteLine(Str(Round(X0, 4)) & " " & Str(Round(Y0, 4)) & " " & "l")

                X0 = X + RayonMesure : Y0 = Y + RayonMesure
                X0 = C8m_LissagesCalculMaillePost_X(X0)
                Y0 = C8n_LissagesCalculMaillePost_Y(Y0)
                FileStreamAI.WriteLine(Str(Round(X0, 4)) & " " & Str(Round(Y0, 4)) & " " & "l")

                X0 = X - RayonMesure : Y0 = Y + RayonMesure
                X0 = C8m_LissagesCalculMaillePost_X(X0)
                Y0 = C8n_LissagesCalculMaillePost_Y(Y0)
                FileStreamAI.WriteLine(Str(Round(X0, 4)) & " " & Str(Round(Y0, 4)) & " " & "l")

                X0 = X - RayonMesure : Y0 = Y - RayonMesure
                X0 = C8m_LissagesCalculMaillePost_X(X0)
                Y0 = C8n_LissagesCalculMaillePost_Y(Y0)
                FileStreamAI.WriteLine(Str(Round(X0, 4)) & " " & Str(Round(Y0, 4)) & " " & "l")
                FileStreamAI.WriteLine("f")

                ' Ajouter en attribut non imprimable
                If VieuxPostscript = False Then
                    ' Commentaire lié au point de mesure
                    CommentairePointMesure = .IdenCercle

                    If .NomCercle <> "" Then CommentairePointMesure &= " " & .NomCercle
                    Dim Var As String
                    ' For map types other than Lissages and Huff, no variable name or opening
                    ' bracket is added, but the value and the closing bracket still are.
                    Select Case TypeCarteEnCours
                        Case "Lissages"
                            Var = NomVarStatSansType(NumVarSelectCouleur)
                            CommentairePointMesure &= " [" & Var & "="
                        Case "Huff"
                            Dim VarStat As String = NomVarStatSansType(NumVarSelectCercle)
                            CommentairePointMesure &= " [" & VarStat & "="
                    End Select
                    ' The signed value is a string read with Val and rounded to two decimals; Val
                    ' returns 0 for non-numeric text, so such a value prints as 0. A value of
                    ' -1.0E+99 is replaced by resource text R215.
                    Dim VariableDuCercle As Double = Round(Val(CarteEnCercles(cpt).ValeurStatCercleSignee), 2)
                    If VariableDuCercle = -1.0E+99 Then
                        CommentairePointMesure &= RechercheResource("R215") & "]"
                    Else
                        CommentairePointMesure &= Str(VariableDuCercle) & "]"
                    End If
                    CommentairePointMesure = "/AdobeNoteAttribute (" & CommentairePointMesure & ") XT"
                    CommentairePointMesure = TexteAIRecoder(CommentairePointMesure)
                    FileStreamAI.WriteLine(CommentairePointMesure)
                End If

            End With
        Next

        Dim CommentaireLayer As String = "%AI5_EndLayer--"
        CommentaireLayer = "LB" & vbCrLf & CommentaireLayer

        FileStreamAI.WriteLine(CommentaireLayer)

    End Sub

    ''' <summary>
    ''' Writes the class legend layer in this order: a title, identity lines, the variable name, one
    ''' coloured box per class from the highest class down, the lowest bound under the last box, and
    ''' then the method text line by line.
    ''' </summary>
    Private Sub C8b_LissagePostLegende()

        ' Type de trait
        Dim TypeTrait As String
        TypeTrait = "0 0 0 XA"
        FileStreamAI.WriteLine(TypeTrait)
        TypeTrait = "0.2 w"
        FileStreamAI.WriteLine(TypeTrait)

        ' Variable
        Dim NumVarPourLissage As String = ""
        ' For 3D maps the variable is taken from the map type recorded in TypeCarteEnCoursOld.
        Select Case TypeCarteEnCours
            Case "Lissages"
                NumVarPourLissage = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                NumVarPourLissage = NomVarStatSansType(NumVarSelectCercle)
            Case "3D"
                ' altitude en z
                Select Case TypeCarteEnCoursOld
                    Case "Lissages"
                        NumVarPourLissage = NomVarStatSansType(NumVarSelectCouleur)
                    Case "Huff"
                        NumVarPourLissage = NomVarStatSansType(NumVarSelectCercle)
                End Select
        End Select

        Dim Titre As String
        Titre = RechercheResource("R240") & NumVarPourLissage
        Dim ch As String
        ch = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 1 255 79 79 Lb" & vbCrLf & "(" & Titre & ") Ln"
        ch = TexteAIRecoder(ch)
        FileStreamAI.WriteLine(ch)

        ' Identité
        IdentiteEcrireTextePost(FileStreamAI)

        Dim X As Double, Y As Double
        ' The variable name sits 60 units right of XmaxTousCalques at YmaxTousCalques, and the
        ' boxes start 50 units right of that edge.
        X = Round(XmaxTousCalques + 60, 4)
        Y = Round(YmaxTousCalques, 4)
        TexteAIEcrire(X, Y, TexteAIRecoder(NumVarPourLissage), FileStreamAI, 10)

        X = Round(XmaxTousCalques, 4) + 50
        Y = Round(YmaxTousCalques, 4)
        Dim cpt As Long, S As String, Classe As Integer
        Dim NombrePinceaux As Integer
        If Fform1.GroupBox38.Enabled = True Then
            NombrePinceaux = Convert.ToInt32(Fform1.NumericUpDown22.Value)
        Else
            NombrePinceaux = Convert.ToInt32(Fform1.NumericUpDown5.Value)
        End If
        ' Boxes run from the highest class down, each 20 units below the previous one, and box cpt
        ' is labelled with Born(cpt). With three classes the labels read Born(3), Born(2) and
        ' Born(1) from top to bottom, and Born(0) is written last.
        For cpt = NombrePinceaux To 1 Step -1
            S = Str(Round(Born(cpt), 2))
            ' When the upper-cased variable name contains DENSI or DICHT, the label shows e raised
            ' to the bound instead of the bound, so a bound of 2 prints as 7.39. If that
            ' computation throws, the plain bound is kept.
            Dim NumColonne As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
            If NumColonne = 0 Then NumColonne = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
            If NumColonne > 0 Then
                Try
                    S = Str(Round(Math.Exp(Born(cpt)), 2))
                Catch ex As Exception
                End Try
            End If
            FileStreamAI.WriteLine(PinceauxChoroPost(cpt))
            C1c_ChoroRapportPostLegendeCaisson(X, Y, S, "")
            Y -= 20
        Next

        S = Str(Round(Born(0), 2))
        Dim NumeroColonne As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
        If NumeroColonne = 0 Then NumeroColonne = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
        If NumeroColonne > 0 Then
            Try
                S = Str(Round(Math.Exp(Born(0)), 2))
            Catch ex As Exception
            End Try
        End If

        ' The lowest bound, Born(0), goes 55 units right of the box column and 23 units below the
        ' position that follows the last box.
        TexteAIEcrire(X + 55, Y - 25 + 2, S, FileStreamAI, 8)

        Dim CommentaireLayer As String
        CommentaireLayer = "%AI5_EndLayer--"
        CommentaireLayer = "LB" & vbCrLf & CommentaireLayer
        FileStreamAI.WriteLine(CommentaireLayer)

        '7. Méthode
        '-----------
        Dim Xdebut As Double, Ydebut As Double, LigneMeth As String
        ' TexteMethode is split at line feeds with carriage returns dropped, starting 60 units
        ' below the legend, and each line is written 12 units below the previous one. For "A" CR
        ' LF "B", "A" goes at Ydebut and "B" 12 units lower. The text after the last line feed is
        ' always written, even when empty.
        Xdebut = X
        Ydebut = Y - 60
        Dim cptM As Long, car As String

        LigneMeth = ""
        For cptM = 1 To Len(TexteMethode)
            car = Mid(TexteMethode, cptM, 1)
            If car <> vbCr Then
                If car = vbLf Then
                    TexteAIEcrire(Xdebut + 20, Ydebut, LigneMeth, FileStreamAI, 5)
                    Ydebut -= 12
                    LigneMeth = ""
                Else
                    LigneMeth &= car
                End If

            End If
        Next
        TexteAIEcrire(Xdebut + 20, Ydebut, LigneMeth, FileStreamAI, 5)

    End Sub


    ''' <summary>
    ''' Writes a layer of stroked segments for Huff influence limits read from LimitesPost, using a
    ''' 0.9 line width and the HuffPlumeLimitesPost stroke.
    ''' </summary>
    Private Sub C9e_HuffTracerLimitesInfluencePost()

        ' Type de trait
        Dim TypeTrait As String
        TypeTrait = "0 0 0 XA"
        FileStreamAI.WriteLine(TypeTrait)

        Dim ElementDePostIllust As String
        ElementDePostIllust = "0.2 w"
        FileStreamAI.WriteLine(ElementDePostIllust)

        ' Nom de la variable affichée
        ' cercle
        Dim NumVarPourLissage As String = NomVarStatSansType(NumVarSelectCercle)
        Dim NomcommentaireLayer As String = ""

        NomcommentaireLayer = RechercheResource("R255") & " " & NumVarPourLissage
        Dim DebutLayer As String
        DebutLayer = "%AI5_BeginLayer" & vbCrLf & "1 1 1 1 0 0 0 79 128 255 Lb" & vbCrLf & "(" & NomcommentaireLayer & ") Ln"
        DebutLayer = TexteAIRecoder(DebutLayer)
        FileStreamAI.WriteLine(DebutLayer)

        ElementDePostIllust = "0.9 w"
        FileStreamAI.WriteLine(ElementDePostIllust)

        FileStreamAI.WriteLine(HuffPlumeLimitesPost)

        Dim cpt As Long, X As Double, Y As Double, X0 As Double = Nothing, Y0 As Double = Nothing
        ' LimitesPost is a flat list of codes, each followed by its operands, and cpt is moved
        ' past the operands so that Next lands on the following code. Code 9 consumes three values
        ' and draws nothing. Codes 3 and 0 consume a point that becomes the start. Code 2 consumes
        ' a point, strokes a segment from the start to it and makes it the new start. Any other
        ' value is skipped alone. For example, 3, 10, 20, 2, 30, 40, 2, 50, 60 gives segments
        ' (10,20)-(30,40) and (30,40)-(50,60).
        For cpt = 1 To UBound(LimitesPost)
            Select Case LimitesPost(cpt)
                Case 9
                    X = LimitesPost(cpt + 1) : Y = LimitesPost(cpt + 2) : Dim R As Double = LimitesPost(cpt + 3)
                    cpt += 3
                Case 3
                    ' Première paire de coordonnées (source)
                    X = LimitesPost(cpt + 1) : Y = LimitesPost(cpt + 2)
                    cpt += 2
                    X0 = X : Y0 = Y
                Case 2
                    Dim Ptx As Integer, Pty As Integer, PtxR As Integer, PtyR As Integer
                    ' 2° paire de coordonnées (destination)
                    X = LimitesPost(cpt + 1) : Y = LimitesPost(cpt + 2)
                    cpt += 2
                    ' The end points are rounded into Integer variables before writing, so
                    ' segments are written at whole-number coordinates; halves round to even, so
                    ' 20.5 becomes 20.
                    Ptx = Round(X0) : Pty = Round(Y0) : PtxR = Round(X) : PtyR = Round(Y)
                    FileStreamAI.WriteLine(Str(Round(Ptx, 4)) & " " & Str(Round(Pty, 4)) & " " & "m")

                    FileStreamAI.WriteLine(Str(Round(PtxR, 4)) & " " & Str(Round(PtyR, 4)) & " " & "l")
                    FileStreamAI.WriteLine("S")

                    X0 = X : Y0 = Y
                Case 0
                    ' Première paire de coordonnées (destination)
                    X = LimitesPost(cpt + 1) : Y = LimitesPost(cpt + 2)
                    cpt += 2
                    X0 = X : Y0 = Y
            End Select

        Next

        Dim CommentaireLayer As String
        CommentaireLayer = "%AI5_EndLayer--"
        CommentaireLayer = "LB" & vbCrLf & CommentaireLayer
        FileStreamAI.WriteLine(CommentaireLayer)

    End Sub

    ''' <summary>
    ''' Writes identity text at the lower left of all layers to the writer passed in. It writes up
    ''' to three lines from TextBox7, TextBox8 and TextBox9, skipping empty ones, then a line with
    ''' resource text R256 and the current date and time.
    ''' </summary>
    Public Sub IdentiteEcrireTextePost(FileStreamAI As StreamWriter)

        Dim X As Double = Round(XminTousCalques, 2)
        ' Text starts at 98% of YminTousCalques and drops 10 units before each line. For example,
        ' YminTousCalques = 100 gives 98 and puts the first line at 88, and empty boxes take no
        ' space.
        Dim Y As Double = Round(YminTousCalques * 0.98, 2)

        Dim Ligne As String = Fform1.TextBox7.Text
        If Len(Ligne) > 0 Then
            Y -= 10
            TexteAIEcrire(X, Y, Ligne, FileStreamAI, 8)
        End If

        Ligne = Fform1.TextBox8.Text
        If Len(Ligne) > 0 Then
            Y -= 10
            TexteAIEcrire(X, Y, Ligne, FileStreamAI, 8)
        End If

        Ligne = Fform1.TextBox9.Text
        If Len(Ligne) > 0 Then
            Y -= 10
            TexteAIEcrire(X, Y, Ligne, FileStreamAI, 8)
        End If

        Ligne = ""
        Ligne = RechercheResource("R256") & " * " & CStr(Now) & " * http://maps.example"
        Y -= 10
        TexteAIEcrire(X, Y, Ligne, FileStreamAI, 8)

    End Sub
End Module
