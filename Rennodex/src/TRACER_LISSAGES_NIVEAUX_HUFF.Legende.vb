' Draws the supporting elements of smoothing ("Lissages") and Huff maps onto the shared
' AffichageCarte surface. It builds a background clip region from checked surface layers, draws
' the class legend and marks the measurement points. The routines read module state such as FondAI
' layers, the Born class bounds, the PinceauxChoro brushes, the CarteEnCercles centres and
' TypeCarteEnCours, along with controls on Fform1. They hand results back through ByRef parameters
' and module fields such as LegendeLastXEcran, LegendeLastYEcran and PointMesurePinceauPost.
' Whether CheckBox8 or CheckBox11 is shown or hidden depends on whether the map type is "Lissages"
' or "Huff".
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

#Region "Lissages réguliers et bivariés, niveaux et comparaison cartogrammes en anamorphoses et lissages, lissages Huff,"

#Region "Affichage du fond d'habillage si besoin"

    ''' <summary>
    ''' Unions into the caller's RegionHabillage the polygons of the first checked layer whose name
    ''' ends in ".S", and sets YaRegionHabillage when at least one polygon was added. The caller
    ''' must create the region. YaRegionHabillage is ByRef and is only ever set to True here, so a
    ''' True passed in also takes the success branch.
    ''' </summary>
    Private Sub C8i_LissagesRegionHabillage(ByRef RegionHabillage As Drawing.Region, ByRef YaRegionHabillage As Boolean)

        Dim NumCalque As Integer
        Dim i As Long
        Dim NomCalque As String
        Dim NumCalqueSelect As Integer
        Dim NbPolygones As Long
        Dim NumOt As Long
        Dim GraphicsObject3 As Drawing2D.GraphicsPath

        NumCalque = 0
        ' Controls are typed Object, so CheckState and Text are late bound at run time under
        ' Option Strict Off. Any state other than Unchecked, including Indeterminate, counts as
        ' selected.
        For Each C As Object In Fform1.Panel4.Controls
            If Not C.CheckState = CheckState.Unchecked Then
                NumCalque += 1
                NomCalque = CStr(C.Text)
                ' Finds the FondAI index whose NomCalqueAI equals the checkbox text. If none
                ' matches, NumCalqueSelect keeps its value from an earlier pass, which is 0 on the
                ' first pass.
                For i = 1 To NumCalquesAi
                    If FondAI(i).NomCalqueAI = NomCalque Then
                        NumCalqueSelect = i
                        Exit For
                    End If
                Next

                ' True only when the first case-insensitive occurrence of ".S" falls on the last
                ' two characters. For example, "ZONES.S" has length 7 and InStr returns 6, which
                ' equals 7-1. A name containing ".S" earlier does not match.
                Select Case InStr(1, UCase(NomCalque), ".S") = Len(NomCalque) - 1
                    Case True
                        With FondAI(NumCalqueSelect)
                            'Projection du calque demandé en cours
                            NbPolygones = 0
                            With FondAI(NumCalqueSelect)
                                For NumOt = 1 To .NumUnitesCalqueAI
                                    With .DataCalque(NumOt)
                                        ' Units with fewer than three screen points cannot form a
                                        ' polygon and are skipped.
                                        If .NumCoordAI < 3 Then
                                            Continue For
                                        End If 'si au moins 3 points c'est un polygone
                                        GraphicsObject3 = New Drawing2D.GraphicsPath()
                                        GraphicsObject3.AddPolygon(.CoordEcran)
                                        NbPolygones += 1
                                        ' Each unit gets its own path, which is disposed as soon
                                        ' as its area has been merged into the region.
                                        RegionHabillage.Union(GraphicsObject3)
                                        GraphicsObject3.Dispose()
                                    End With
                                Next NumOt
                            End With

                            If NbPolygones > 0 Then YaRegionHabillage = True

                            ' A checkbox that was hidden is first set to Checked, so it reappears
                            ' checked; a box already visible keeps its state. Exit Sub stops at
                            ' the first layer that supplied polygons, so later checked layers are
                            ' never read.
                            If YaRegionHabillage = True Then
                                If Fform1.CheckBox8.Visible = False Then Fform1.CheckBox8.CheckState = CheckState.Checked
                                If Fform1.CheckBox11.Visible = False Then Fform1.CheckBox11.CheckState = CheckState.Checked
                                Select Case TypeCarteEnCours
                                    Case "Lissages"
                                        Fform1.CheckBox8.Show()
                                    Case "Huff"
                                        Fform1.CheckBox11.Show()
                                End Select
                                Exit Sub
                            End If

                        End With
                End Select

            End If
        Next

        'Si aucun calque surfacique sélectionné, Y-a-t-il déjà un fond d'habillage de carte fourni par l'utilisateur ?
        Select Case TypeCarteEnCours
            ' Reached when no checked surface layer supplied polygons: the checkbox for the
            ' current map type is cleared and hidden.
            Case "Lissages"
                Fform1.CheckBox8.CheckState = CheckState.Unchecked
                Fform1.CheckBox8.Hide()
            Case "Huff"
                Fform1.CheckBox11.CheckState = CheckState.Unchecked
                Fform1.CheckBox11.Hide()
        End Select

    End Sub

#End Region

#Region "LissagesLegende"

    ''' <summary>
    ''' Draws the legend to the right of the map. It shows the title, then Max coloured boxes from
    ''' the highest class downward, each with a bound value, then the method text. Born is read from
    ''' index Max down to 0, so it must hold Max+1 values, and PinceauxChoro must cover 1 to Max.
    ''' </summary>
    Public Sub C8j_LissagesLegende(ByVal TypeAffichage As String)

        'Voir référence des couleurs et constantes dans Outils / Macros / Signets
        'Mais se référer aux couleurs VB

        Const ConstanteCarte As Long = 4     '1 pour un carré de 2 cms de côté sinon 2, 4, 8

        Dim TaillePoliceLegende As Long = 11
        Dim TaillePoliceTexte As Long = 9
        Dim TitreFont As Drawing.Font
        Dim TexteFont As Drawing.Font
        TitreFont = New Drawing.Font("Arial", TaillePoliceLegende, FontStyle.Bold, GraphicsUnit.Pixel)
        TexteFont = New Drawing.Font("Arial", TaillePoliceTexte, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim BrushBlack As Object = New SolidBrush(Color.Black)
        Dim PenBlack As Object = New Pen(Color.Black)

        'Calcul de la pleine surface écran sans les infos à droite
        Dim Largeur As Integer
        Dim Hauteur As Integer
        Largeur = CInt(Fform1.Width * 0.5)
        Hauteur = Fform1.Height - 130
        ' Example: a form 1200 wide gives Largeur 600, LargeurCarre 24, HauteurCarre 16 and a
        ' legend left edge of 660; multiple display halves these to 12, 8 and 330.
        Dim LargeurCarre As Double = Largeur / 100 * ConstanteCarte
        Dim HauteurCarre As Double = LargeurCarre / 3 * 2
        Dim ValeurLeftLegende As Double = Fform1.Width * 0.55
        Dim ValeurTopLegende As Double = 15

        If YaAffichageMultiple Then
            Largeur = CInt(Largeur / 2)
            Hauteur = CInt(Hauteur / 2)
            LargeurCarre = LargeurCarre / 2
            HauteurCarre = HauteurCarre / 2
            ValeurLeftLegende = ValeurLeftLegende / 2
            ValeurTopLegende = 15
        End If

        Dim ValeurLeft As Integer = CInt(ValeurLeftLegende)
        Dim ValeurTop As Integer = CInt(ValeurTopLegende)

        'Titre
        Dim TitreLegende As String = ""

        Select Case TypeCarteEnCours
            Case "Lissages"
                TitreLegende = NomVarStatSansType(NumVarSelectCouleur)
            Case "Huff"
                TitreLegende = NomVarStatSansType(NumVarSelectCercle)
            Case "3D"
                ' A 3D view takes its title from the map type held in TypeCarteEnCoursOld; any
                ' other type leaves the title empty.
                Select Case TypeCarteEnCoursOld
                    Case "Lissages"
                        TitreLegende = NomVarStatSansType(NumVarSelectCouleur)
                    Case "Huff"
                        TitreLegende = NomVarStatSansType(NumVarSelectCercle)
                End Select
        End Select

        'Titre
        AffichageCarte.DrawString(TitreLegende, TitreFont, BrushBlack, ValeurLeft, ValeurTop)
        'Création de la valeur et boucle sur toutes les classes
        ValeurLeftLegende = ValeurLeftLegende + 100
        ' With the 24 by 16 boxes of the example above, the top bound label lands at 15+19.2,
        ' giving 34. Its left edge is 760+28.8, giving 789, just right of the box column that
        ' starts at 760.
        ValeurTop = CInt(ValeurTop + HauteurCarre * 1.2)
        ValeurLeft = CInt(ValeurLeftLegende + LargeurCarre * 1.2)
        Dim Max As Integer
        ' The class count comes from NumericUpDown22 when GroupBox38 is enabled, otherwise from
        ' NumericUpDown5.
        If Fform1.GroupBox38.Enabled Then Max = CInt(Fform1.NumericUpDown22.Value) Else Max = CInt(Fform1.NumericUpDown5.Value)
        Dim Valeur As Double = Born(Max)
        'on passe la mediane en valeurs exponentielles si variable demandée a cette échelle
        Dim VariableEchelleLog As String = NomVarStatSansType(NumVarSelectCouleur)
        ' Variables whose name contains DENSI or DICHT, in any case, are held on a log scale, so
        ' their bounds are shown through Exp; a stored bound of 2 prints as about 7.39. The test
        ' always uses the colour variable, also on Huff maps.
        Dim YAEchelleLogExp As Long = InStr(1, UCase(VariableEchelleLog), "DENSI")
        If YAEchelleLogExp = 0 Then YAEchelleLogExp = InStr(1, UCase(VariableEchelleLog), "DICHT")
        If YAEchelleLogExp > 0 Then
            Try
                Valeur = Math.Exp(Valeur)
            Catch
            End Try
        End If
        AffichageCarte.DrawString(ValeurFormat(Valeur), TexteFont, BrushBlack, ValeurLeft, ValeurTop)
        'Inscription dernière borne
        'Description

        Dim ValeurTopBorne As Integer
        ValeurTopBorne = ValeurTop
        ' Boxes stack downward from the highest class. Each pass puts a box half a box height
        ' below the previous label, then prints its lower bound Born(NumBorne-1) at the box's
        ' bottom edge. With HauteurCarre 16, the first box spans 42 to 58, its label sits at 58
        ' and the next box starts at 69, so classes step 27 pixels.
        For NumBorne As Long = Max To 1 Step -1
            'Color Box
            ValeurLeft = CInt(ValeurLeftLegende)
            ValeurTop = CInt(ValeurTopBorne + HauteurCarre * 0.5)
            AffichageCarte.FillRectangle(PinceauxChoro(NumBorne), New Rectangle(ValeurLeft, ValeurTop, CInt(LargeurCarre), CInt(HauteurCarre)))
            'BorderColor
            AffichageCarte.DrawRectangle(PenBlack, New Rectangle(ValeurLeft, ValeurTop, CInt(LargeurCarre), CInt(HauteurCarre)))

            'Valeur
            'On recommence au dessus
            ValeurTopBorne = CInt(ValeurTop + HauteurCarre * 1.2)
            ValeurTop = CInt(ValeurTopBorne - HauteurCarre * 0.2)
            ValeurLeft = CInt(ValeurLeftLegende + LargeurCarre * 1.2)
            Valeur = Born(NumBorne - 1)
            'on passe la mediane en valeurs exponentielles
            VariableEchelleLog = NomVarStatSansType(NumVarSelectCouleur)
            YAEchelleLogExp = InStr(1, UCase(VariableEchelleLog), "DENSI")
            If YAEchelleLogExp = 0 Then YAEchelleLogExp = InStr(1, UCase(VariableEchelleLog), "DICHT")
            If YAEchelleLogExp > 0 Then
                Try
                    Valeur = Math.Exp(Valeur)
                Catch
                End Try
            End If
            AffichageCarte.DrawString(ValeurFormat(Valeur), TexteFont, BrushBlack, ValeurLeft, ValeurTop)
            'Description
        Next
        'On mesmorise pour que s'il y a comparaison la condition dans fform1 mode default soit fausse
        LegendeLastXEcran = CInt(ValeurLeftLegende - 50)
        LegendeLastYEcran = ValeurTop

        'On garde la police pour l'affichage de la méthode si affichage multiple
        Dim TexteFontMethode As New Drawing.Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)
        'Inscription de la méthode de lissage
        LegendeLastYEcran = LegendeLastYEcran + 20
        AffichageCarte.DrawString(TexteMethode, TexteFontMethode, BrushBlack, LegendeLastXEcran, LegendeLastYEcran)
        LegendeLastYEcran = LegendeLastYEcran - 20
        TexteFontMethode.Dispose()
        TitreFont.Dispose()
        TexteFont.Dispose()
        ' BrushBlack and PenBlack are typed Object, so their Dispose calls are late bound.
        BrushBlack.Dispose()
        PenBlack.Dispose()
    End Sub

#End Region

#End Region

#Region "Suppression des mesures pour les lissages"

    ''' <summary>
    ''' Marks the screen centre of every CarteEnCercles entry from index 1 upward. The colour is the
    ''' back colour of the first checked option in Panel27 for Huff maps, or Panel29 otherwise. If
    ''' no option is checked, the marks stay white and PointMesurePinceauPost keeps its previous
    ''' value.
    ''' </summary>
    Private Sub C8k_LissagesAfficherPointsMesure(ByVal TypeAffichage As String)


        'Renseignement des couleurs
        'Sélection de la couleur des centroïdes
        'héritage de fform1 pour gérer le type d'affichage, le support de text est différent
        Dim BrushW As SolidBrush = New SolidBrush(Color.White)
        Dim PenW As Pen = New Pen(Color.White)

        Dim Controles As Object
        Select Case TypeCarteEnCours
            Case "Lissages"
                Controles = Fform1.Panel29.Controls
            Case "Huff"
                Controles = Fform1.Panel27.Controls
            Case Else
                Controles = Fform1.Panel29.Controls
        End Select
        For Each C As Object In Controles
            If C.checked = True Then
                PenW.Color = C.backcolor
                BrushW.Color = C.backcolor
                ' The chosen colour is also converted and kept in the module field
                ' PointMesurePinceauPost.
                PointMesurePinceauPost = CouleurSurfacesGdiToAI(BrushW.Color)
                Exit For
            End If
        Next

        'Affichage des ronds
        Dim xEcranCentroide As Integer, yEcranCentroide As Integer
        For NumCentroide As Long = 1 To UBound(CarteEnCercles)
            xEcranCentroide = CInt(CarteEnCercles(NumCentroide).CoordCercleEcran.X)
            yEcranCentroide = CInt(CarteEnCercles(NumCentroide).CoordCercleEcran.Y)
            'Centre
            AffichageCarte.FillRectangle(BrushW, New Rectangle(xEcranCentroide, yEcranCentroide, 2, 2))
            'BorderColor
            AffichageCarte.DrawRectangle(PenW, New Rectangle(xEcranCentroide, yEcranCentroide, 2, 2))
        Next
        BrushW.Dispose()
        PenW.Dispose()

    End Sub

#End Region

End Module
