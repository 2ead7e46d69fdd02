' Writes vector drawing commands as text into the shared FileStreamAI for three layers: contour
' lines coloured by class, the legend for those classes, and discontinuity lines taken from
' FondDisc(0). It also offers a folder picker. Each drawing routine opens its own layer with the
' %AI5_BeginLayer/Lb/Ln header and closes it with LB and %AI5_EndLayer--, so FileStreamAI must be
' open before any of them is called. The contour and legend routines choose the class count from
' the same controls and read colours from the same CouleurLissage tables, so a line and its legend
' row share a colour for a given class index. Numbers are written with a decimal point: ToString
' results have commas replaced, and Str is used elsewhere.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Partial Module ENREGISTRER_CARTES_AI

    ''' <summary>
    ''' Asks for a folder from a dialog rooted at the Desktop and returns its path, creating it if
    ''' it does not exist; returns an empty string after a warning when the dialog is cancelled.
    ''' </summary>
    Private Function SelectionDossierMultiple() As String
        Dim DossierCourant As String
        Dim DossierSelection As String

        Dim folderSelect As FolderBrowserDialog
        folderSelect = New FolderBrowserDialog

        folderSelect.RootFolder = System.Environment.SpecialFolder.Desktop
        folderSelect.Description = RechercheResource("T0810")
        If folderSelect.ShowDialog() = DialogResult.OK Then
            DossierSelection = folderSelect.SelectedPath
        Else
            DossierSelection = ""
            MsgBox(RechercheResource("T0824"), MsgBoxStyle.Exclamation, "Rennodex")
            Return ""
        End If

        DossierCourant = DossierSelection
        ' A path returned by the dialog can point to a folder that is missing by the time it is
        ' used, so the folder is created here rather than by the caller.
        If System.IO.Directory.Exists(DossierCourant) = False Then
            System.IO.Directory.CreateDirectory(DossierCourant)
        End If
        SelectionDossierMultiple = DossierCourant
        ' Processes pending window messages before returning.
        System.Windows.Forms.Application.DoEvents()

    End Function


    ''' <summary>
    ''' Writes one layer holding every contour in ListArrayX/ListArrayY as stroked paths, coloured
    ''' by the class of its level and broken wherever a segment leaves RegionHabillage.
    ''' </summary>
    Private Sub C8_CourbesDeNiveauxTracerAI()
        Dim ligneSuivante As String
        Dim i As Long
        Dim FondDepart As Long
        Dim Fdx As Single, Fdy As Single, Fdx0 As Single, Fdy0 As Single
        Dim Trace As Object
        Dim k As Double, x As Long, y As Double, x0 As Double, y0 As Double, minimum As Double, maximum As Double, Valeur As Double
        Dim t As Long, ValStat As Long, Valeur2 As Double
        Dim Landx As Double, Landy As Double, Epaisseur As Double
        Dim couleur As System.Drawing.Pen
        Dim couleur2 As System.Drawing.Pen
        Dim Lissage As Long, Lissage2 As Long
        Dim TableauX() As Single
        Dim TableauY() As Single
        Dim TableauX2() As Single
        Dim TableauY2() As Single
        Dim VariableLissage As String

        Dim TitreCarte As String
        Dim NombreLissages As Integer
        Dim PointDepart As Long
        Dim IntensiteOmbrage As Double
        Dim NomSerieCourbesN As String

        VariableLissage = NomVarStatSansType(NumVarSelectCouleur)
        'nom de la série
        ligneSuivante = "%AI5_BeginLayer" & vbCrLf
        ligneSuivante &= "1 1 1 1 0 0 6 79 255 255 Lb" & vbCrLf
        ligneSuivante &= "( " & RecoderTexteAI(RechercheResource("T0976")) & " " & RecoderTexteAI(VariableLissage) & " ) Ln"
        ligneSuivante = RecoderTexteAI(ligneSuivante)
        FileStreamAI.WriteLine(ligneSuivante)

        ligneSuivante = ""
        couleur = New System.Drawing.Pen(System.Drawing.Color.Goldenrod)
        couleur2 = New System.Drawing.Pen(System.Drawing.Color.Black)
        'recherche de la couleur de l'isoligne principale
        For Each ctrl As Object In Fform1.Panel68.Controls
            ' Option Strict is off, so Checked and BackColor are late-bound: every control in
            ' Panel68 must expose them or this line throws at run time. If no control is checked,
            ' couleur stays Goldenrod and IsolignePlumePost is left unchanged.
            If ctrl.checked = True Then
                couleur.Color = ctrl.backcolor
                IsolignePlumePost = CouleurSurfacesGdiToAI(couleur.Color)
                Exit For
            End If
        Next
        'ListArrayY La liste de tableaux contenant les coordonnées y pour chaque isoligne
        'ListArrayX La liste de tableaux contenant les coordonnées x pour chaque isoligne

        ' The same class count as the bounds in Born and the legend: NumericUpDown22 while
        ' GroupBox38 is enabled, NumericUpDown5 otherwise.
        If Fform1.GroupBox38.Enabled = True Then NombreLissages = CInt(Fform1.NumericUpDown22.Value) Else NombreLissages = CInt(Fform1.NumericUpDown5.Value)

        'premier point
        For FondDepart = 0 To ListArrayX.Count - 1
            ' Element 0 of each list is a header, not a point: in the X list it is the last index
            ' to keep, which sizes the arrays below, and in the Y list it is the contour's level.
            x = ListArrayX(FondDepart).Get(0)
            Valeur = ListArrayY(FondDepart).Get(0)

            'Test sur la couleur (Classes)
            'Déterminer la classe de la surface
            ValStat = UBound(Born)
            ' Example with Born = {10, 20, 30}: 15 fails at 10 and passes at 20, giving class 1; 5
            ' gives class 0; 35 passes no bound and keeps class 2, the upper bound of Born.
            For t = 1 To UBound(Born)
                ' The first bound that is not below the value gives the class. If the value is
                ' above every bound, ValStat stays at the top class.
                If Valeur <= Born(t - 1) Then
                    ValStat = t - 1
                    Exit For
                End If
            Next
            couleur2.Dispose()
            ' A new pen is made for each contour, so the previous one is disposed of first.
            couleur2 = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CouleurLissage_R(NombreLissages, CInt(ValStat)), CouleurLissage_G(NombreLissages, CInt(ValStat)), CouleurLissage_B(NombreLissages, CInt(ValStat))))

            ' Sized x so indexes 0 (the header) through x fit.
            ReDim TableauX(x)
            ReDim TableauY(x)
            ReDim TableauX2(x)
            ReDim TableauY2(x)


            i = -1
            ' TableauX keeps the raw coordinate for the region test, and TableauX2 keeps the
            ' converted coordinate that is written to the file. The header also lands at index 0,
            ' so drawing starts from index 1.
            For Each k In ListArrayX(FondDepart)
                i = i + 1
                If i > x Then Exit For
                'déterminer la valeur interpolée en i/20 du trajet i-1/i
                Landx = TRACER_LISSAGES_NIVEAUX_HUFF.C8m_LissagesCalculMaillePost_X(k)

                'sauvegarde des valeurs
                TableauX(i) = CSng(k)
                TableauX2(i) = CSng(Landx)

            Next
            i = -1
            For Each k In ListArrayY(FondDepart)
                i = i + 1
                If i > x Then Exit For
                'déterminer la valeur interpolée en i/20 du trajet i-1/i
                Landy = TRACER_LISSAGES_NIVEAUX_HUFF.C8n_LissagesCalculMaillePost_Y(k)

                'sauvegarde des valeurs
                TableauY(i) = CSng(k)
                TableauY2(i) = CSng(Landy)

            Next

            'Epaisseur de la ligne
            Epaisseur = 0.4 * CDbl(Fform1.NumericUpDown24.Value)
            ' The width is 0.4 times NumericUpDown24, followed by the dash setting. For example, 2
            ' becomes "0.8 w". The comma is replaced because ToString follows the current culture.
            ligneSuivante = Epaisseur.ToString
            ligneSuivante = Replace(ligneSuivante, ",", ".")
            ligneSuivante = ligneSuivante & " w [0 0 0 0 0 0 ]0 d"
            FileStreamAI.WriteLine(ligneSuivante)

            ' With CheckBox39 unchecked, each contour takes the colour of its class. When it is
            ' checked, all contours use the single colour picked from Panel68.
            If Fform1.CheckBox39.Checked = False Then
                ligneSuivante = CouleurContoursGdiToAI(couleur2.Color)
                FileStreamAI.WriteLine(ligneSuivante)


            Else
                'Mode à la plume ou à la Opera
                ligneSuivante = CouleurContoursGdiToAI(couleur.Color)
                FileStreamAI.WriteLine(ligneSuivante)
            End If

            ' Trace False means a path is open and receiving segments. True means the last piece
            ' has been stroked and no path is open.
            Trace = False
            ligneSuivante = Replace(TableauX2(1).ToString, ",", ".") & " " & Replace(TableauY2(1).ToString, ",", ".") & " m"
            FileStreamAI.WriteLine(ligneSuivante)

            Dim PointCourant As PointF
            Dim PointSuivant As PointF
            For t = 2 To i
                'trace de la ligne de niveau
                PointCourant.X = TableauX(t - 1)
                PointCourant.Y = TableauY(t - 1)
                PointSuivant.X = TableauX(t)
                PointSuivant.Y = TableauY(t)
                ' Cutting applies only when a region exists and CheckBox8 is checked. Otherwise
                ' every point becomes a plain lineto.
                If YaRegionHabillage = True Then
                    If Fform1.CheckBox8.Checked = True Then
                        ' The test uses the raw coordinates, which share the region's space, while
                        ' the file receives the converted ones.
                        If RegionHabillage.IsVisible(PointCourant) And RegionHabillage.IsVisible(PointSuivant) Then
                            ' Coming back inside after a gap opens a new path at the previous
                            ' point. Its width is 0.2 times NumericUpDown24, half the width of the
                            ' first piece, and its colour follows the same CheckBox39 rule.
                            If Trace = True Then
                                Epaisseur = 0.2 * CDbl(Fform1.NumericUpDown24.Value)
                                ligneSuivante = Epaisseur.ToString
                                ligneSuivante = Replace(ligneSuivante, ",", ".")
                                ligneSuivante = ligneSuivante & " w [0 0 0 0 0 0 ]0 d"
                                FileStreamAI.WriteLine(ligneSuivante)

                                If Fform1.CheckBox39.Checked = False Then
                                    ligneSuivante = CouleurContoursGdiToAI(couleur2.Color)
                                    FileStreamAI.WriteLine(ligneSuivante)

                                Else
                                    'Mode à la plume ou à la Opera
                                    ligneSuivante = CouleurContoursGdiToAI(couleur.Color)
                                    FileStreamAI.WriteLine(ligneSuivante)

                                End If


                                ligneSuivante = Replace(TableauX2(t - 1).ToString, ",", ".") & " " & Replace(TableauY2(t - 1).ToString, ",", ".") & " m"
                                FileStreamAI.WriteLine(ligneSuivante)
                                ligneSuivante = Replace(TableauX2(t).ToString, ",", ".") & " " & Replace(TableauY2(t).ToString, ",", ".") & " l"
                                FileStreamAI.WriteLine(ligneSuivante)

                                Trace = False
                            Else
                                'trace de la ligne de niveau
                                ligneSuivante = Replace(TableauX2(t).ToString, ",", ".") & " " & Replace(TableauY2(t).ToString, ",", ".") & " l"
                                FileStreamAI.WriteLine(ligneSuivante)

                            End If
                        Else
                            ' The first segment leaving the region strokes the open piece and tags
                            ' it with the level rounded to 2 places. Later outside segments write
                            ' nothing because Trace is now True.
                            If Trace = False Then
                                'on termine la ligne courante:
                                ligneSuivante = "S"
                                FileStreamAI.WriteLine(ligneSuivante)
                                ligneSuivante = "/AdobeNoteAttribute ( " & Math.Round(Valeur, 2).ToString & " ) XT"
                                FileStreamAI.WriteLine(ligneSuivante)


                            End If
                            Trace = True
                        End If
                    Else
                        ligneSuivante = Replace(TableauX2(t).ToString, ",", ".") & " " & Replace(TableauY2(t).ToString, ",", ".") & " l"
                        FileStreamAI.WriteLine(ligneSuivante)

                    End If
                Else

                    ligneSuivante = Replace(TableauX2(t).ToString, ",", ".") & " " & Replace(TableauY2(t).ToString, ",", ".") & " l"
                    FileStreamAI.WriteLine(ligneSuivante)

                End If

            Next
            ' A contour that ended outside the region was already stroked, so only a still-open
            ' path is closed here.
            If Trace = False Then
                'on termine la ligne courante:
                ligneSuivante = "S"
                FileStreamAI.WriteLine(ligneSuivante)
                ligneSuivante = "/AdobeNoteAttribute ( " & Math.Round(Valeur, 2).ToString & " ) XT"
                FileStreamAI.WriteLine(ligneSuivante)


            End If

        Next
        couleur2.Dispose()

        ligneSuivante = "%AI5_EndLayer--"
        ' LB ends the layer before the end-of-layer marker.
        ligneSuivante = "LB" & vbCrLf & ligneSuivante
        FileStreamAI.WriteLine(ligneSuivante)

    End Sub

    ' CETTE PROCEDURE EST UNIVERSELLE POUR UNE CARTE UNIQUE
    ' ELLE GENERE LA LEGENDE
    ' GESTION DES COULEURS INDIQUEES
    Public Sub C8_CourbesDeNiveauxLegendeAI()
        ' Writes the legend layer to the right of all layers: a title with the variable name, then
        ' one coloured sample line per class bound, from the highest shown bound downwards.
        Dim barres As Boolean
        Dim ligneSuivante As String
        Dim Largeur As Single, Hauteur As Single, longueur As Single
        Dim Arrondi As String
        Dim dx As Double, dy As Double, x As Double, y As Double
        Dim KX As Double, KY As Double
        Dim k As Double, XX As Double, YY As Double
        Dim XXdebut As Double, YYdebut As Double
        Dim XXfin As Double, YYfin As Double
        Dim Note As String
        Dim ValLeg As Double
        Dim PositionDensite As Long

        Dim NombreLissages As Integer

        Dim Epaisseur As Double
        Dim couleur As System.Drawing.Pen
        Dim PetitX As Double, PetitY As Double
        Dim NX As Long, NY As Long
        Dim Landx As Double, Landy As Double, DX2 As Double
        Dim numlissages As Long
        Dim VariableLissage As String

        VariableLissage = NomVarStatSansType(NumVarSelectCouleur)

        ligneSuivante = "%AI5_BeginLayer" & vbCrLf
        ligneSuivante &= "1 1 1 1 0 0 5 255 79 255 Lb" & vbCrLf
        ligneSuivante &= "( " & RecoderTexteAI(RechercheResource("T0974")) & " ) Ln"
        ligneSuivante = RecoderTexteAI(ligneSuivante)
        FileStreamAI.WriteLine(ligneSuivante)

        IdentiteEcrireTexteAI(FileStreamAI)

        XX = Math.Round(XmaxTousCalques, 4) + 50
        YY = Math.Round(YmaxTousCalques, 4)
        ' The title sits at XmaxTousCalques+60 in size 10. Entries start at +50, 20 units below
        ' the title.
        EcrireTexteAI(Math.Round(XmaxTousCalques + 60, 4), Math.Round(YmaxTousCalques, 4), RecoderTexteAI(VariableLissage), FileStreamAI, 10)

        XXdebut = Math.Round(XmaxTousCalques, 4) + 50
        YYdebut = Math.Round(YmaxTousCalques, 4)
        YYdebut -= 20
        'trace des lignes de niveaux
        Dim offset As Integer
        ' The class count comes from NumericUpDown22 when several variables are in play, and from
        ' NumericUpDown5 otherwise, as for the colours of the drawn contours.
        If Fform1.GroupBox38.Enabled = True Then 'Il y a plusieurs variables en jeu: on calcule les couleurs en fonction du schéma
            offset = CInt(Fform1.NumericUpDown22.Value)
        Else
            offset = CInt(Fform1.NumericUpDown5.Value)
        End If
        ' With 5 classes, t runs 4, 3, 2, 1, giving four rows. Born(0) and any bound above
        ' offset-1 are not listed.
        For t As Long = (offset - 1) To 1 Step -1
            ValLeg = CDbl(Born(t).ToString)
            ' If the variable name contains DENSI or DICHT in any case, the label shows e raised
            ' to the bound, rounded to 2 places, instead of the bound itself.
            PositionDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
            If PositionDensite = 0 Then
                PositionDensite = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
            End If
            If PositionDensite > 0 Then
                Try
                    ValLeg = Math.Round(Math.Exp(Born(t)), 2)
                Catch ex As Exception
                End Try
            End If
            ValLeg = Math.Round(ValLeg, 2)
            Note = ValLeg.ToString
            ' A whole value gets a decimal part so that labels line up: 20 becomes "20,00", while
            ' 2.5 keeps its own form.
            If InStr(1, Note, ",") = 0 And InStr(1, Note, ".") = 0 Then
                Note &= ",00"
            End If

            Epaisseur = 0.4 * CDbl(Fform1.NumericUpDown24.Value)
            ligneSuivante = Epaisseur.ToString
            ligneSuivante = Replace(ligneSuivante, ",", ".")
            ligneSuivante = ligneSuivante & " w [0 0 0 0 0 0 ]0 d"
            FileStreamAI.WriteLine(ligneSuivante)
            'couleur
            couleur = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CouleurLissage_R(offset, t), CouleurLissage_G(offset, t), CouleurLissage_B(offset, t)))
            ligneSuivante = CouleurContoursGdiToAI(couleur.Color)
            couleur.Dispose()
            FileStreamAI.WriteLine(ligneSuivante)

            ' The formatted value goes in as the label (Borne), and the last argument is the raw
            ' line that is written when VieuxPostscript is false.
            C8_LigneDeNiveauLegendeTracerAI(XXdebut, YYdebut, Note, "")

            YYdebut -= 20


        Next
        ligneSuivante = "%AI5_EndLayer--"
        ligneSuivante = "LB" & vbCrLf & ligneSuivante
        FileStreamAI.WriteLine(ligneSuivante)

    End Sub


    ''' <summary>
    ''' Draws one legend sample: a 30-unit horizontal stroke, 5 units above YYdebut, between
    ''' XXdebut+50 and XXdebut+20, with its label just right of the stroke.
    ''' </summary>
    Private Sub C8_LigneDeNiveauLegendeTracerAI(ByVal XXdebut As Double, ByVal YYdebut As Double, ByVal Borne As String, ByVal Note As String)
        Dim ligneSuivante As String
        Dim x As Double, y As Double, X0 As Double, Y0 As Double
        Dim KK As Double, ir As Single


        x = XXdebut + 20
        y = YYdebut

        X0 = x + 30
        Y0 = y

        ' Str always writes a decimal point whatever the culture, and it adds a leading space
        ' before non-negative numbers.
        ligneSuivante = Str(Math.Round(X0, 1)) & " " & Str(Math.Round(Y0 + 5, 1)) & " m"
        FileStreamAI.WriteLine(ligneSuivante)
        ligneSuivante = Str(Math.Round(x, 1)) & " " & Str(Math.Round(Y0 + 5, 1)) & " l"
        FileStreamAI.WriteLine(ligneSuivante)
        ligneSuivante = "S"
        FileStreamAI.WriteLine(ligneSuivante)

        ' Note is written unchanged, so an empty Note gives a blank line.
        If VieuxPostscript = False Then
            FileStreamAI.WriteLine(Note)
        End If


        ' A label equal to resource T0289 is placed 12 units below the line, and any other label 2
        ' units above it.
        If Borne = RechercheResource("T0289") Then 'si c'est le niveau 0 ...
            KK = Y0 - 12
        Else
            KK = Y0 + 2
        End If
        EcrireTexteAI(X0 + 5, KK, Borne, FileStreamAI, 8)


    End Sub


    ''' <summary>
    ''' Writes a layer of open stroked paths, one for each unit of FondDisc(0) whose ValeurStat(2)
    ''' is not zero. The width comes from that value and each path is tagged with the unit's
    ''' identifier and its ValeurStat(1).
    ''' </summary>
    Public Sub C1h_ChoroDiscontinuitesTracerAI()
        Dim k As Long, minimum As Double, maximum As Double

        'recherche min-max variable
        minimum = 1.0E+99
        maximum = -1.0E+99
        DiscontinuitesMinMax(minimum, maximum)

        Dim DrawStringFill As String = "S"
        Dim coumin As String
        Dim coumax As String
        Dim CouleurIsoline As String = ""

        ' The loop does not stop at the first match, so the last checked control in Panel69 sets
        ' the colour. If none is checked, an empty line is written for each unit.
        For Each ctrl As Object In Fform1.Panel69.Controls
            If ctrl.checked = True Then
                CouleurIsoline = CouleurContoursGdiToAI(ctrl.backcolor)
            End If
        Next
        Dim ligneSuivante As String
        ligneSuivante = "%AI5_BeginLayer" & vbCrLf
        ligneSuivante &= "1 1 1 1 0 0 6 79 255 255 Lb" & vbCrLf
        ligneSuivante &= "(" & _
            RechercheResource("T1004") & _
            ") Ln"
        ligneSuivante = RecoderTexteAI(ligneSuivante)
        FileStreamAI.WriteLine(ligneSuivante)

        'optimisation du temps de traitement par la passage de structures
        'calques et données
        With FondDisc(0)
            Dim NumDonnees As Long
            Dim NumCoord As Long
            Dim Epaisseur As Integer
            Dim epaisseurcontour As String
            Dim idenclasse As String
            Dim CouleurFill As String
            Dim CouleurStroke As String

            For k = 1 To .NumUnitesCalqueAI
                With .DataCalque(k)
                    NumCoord = .NumCoordAI
                    ' The colour line is written for every unit, including units that are then
                    ' skipped because their width is zero.
                    FileStreamAI.WriteLine(CouleurIsoline)
                    ' The code maps width codes 1, 2 and 3 to 0.2, 0.6 and 1.0, and any larger
                    ' code n to n-2. For example, 5 becomes "3 w". A code of 0 skips the whole
                    ' unit.
                    Epaisseur = .Stat.ValeurStat(2)
                    If Epaisseur <> 0 Then
                        Select Case Epaisseur
                            Case 0
                                epaisseurcontour = "0.0"
                            Case 1
                                epaisseurcontour = "0.2"
                            Case 2 : epaisseurcontour = "0.6"
                            Case 3 : epaisseurcontour = "1.0"
                            Case Else : epaisseurcontour = CStr(Epaisseur - 2)
                        End Select
                        epaisseurcontour = epaisseurcontour & " w"

                        ' Sets round line caps and round joins before the width.
                        FileStreamAI.WriteLine("1 J 1 j")
                        FileStreamAI.WriteLine(epaisseurcontour)

                        FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(0).X, 4)) & " " & Str(Math.Round(.CoordAI(0).Y, 4)) & " m")

                        For p As Long = 1 To NumCoord - 1
                            ' A coordinate of exactly (0,0) is left out of the path rather than
                            ' drawn to the origin.
                            If .CoordAI(p).X = 0 And .CoordAI(p).Y = 0 Then GoTo suivant
                            FileStreamAI.WriteLine(Str(Math.Round(.CoordAI(p).X, 4)) & " " & Str(Math.Round(.CoordAI(p).Y, 4)) & " l")
suivant:
                        Next
                        FileStreamAI.WriteLine(DrawStringFill)

                        'ajout d'un indicateur de contenu
                        If VieuxPostscript = False Then
                            Dim XP, YP As Double
                            ' Val reads only point decimals, so the comma is replaced first.
                            ' "12,345678" appears in the note as 12.3457, or with a comma under a
                            ' comma culture because of ToString.
                            XP = Val(Replace(.Stat.ValeurStat(1), ",", "."))
                            ligneSuivante = "/AdobeNoteAttribute (" & .Iden & " : " & Math.Round(XP, 4).ToString & ") XT"
                            ligneSuivante = RecoderTexteAI(ligneSuivante)
                            FileStreamAI.WriteLine(ligneSuivante)

                        End If
                    End If


                End With
            Next
        End With
        ' LB closes the discontinuity layer before its end marker.
        ligneSuivante = "%AI5_EndLayer--"
        ligneSuivante = "LB" & vbCrLf & ligneSuivante
        FileStreamAI.WriteLine(ligneSuivante)

    End Sub

End Module
