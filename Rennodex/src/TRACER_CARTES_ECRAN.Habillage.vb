' Draws the map's background layers onto the shared drawing surface `AffichageCarte` and clears
' the screen picture. `C0_HabillageTracer` works in three steps. First it takes a fill colour from
' the checked control in `Panel11`. Next it finds the checked layer in `Panel4` with the most
' units. Last it walks `Panel4` again, matching each control's text to a `FondAI` layer by name,
' and draws that layer's polygons or polylines. The map type in `TypeCarteEnCours` and several
' form checkboxes decide what is filled and how wide lines are. `EffacerEcran` drops the current
' image from `PictureBox3` and shows it unless multiple display is active.
Partial Module TRACER_CARTES_ECRAN
    Public Sub C0_HabillageTracer(TypeAffichage As String)
        'trace l'habillage de la carte (cercles ou le lissage)
        Dim NumCalqueTEmp As Long
        Dim NumPourFond As Integer
        Dim Cont As Integer
        Dim TexteControle As String
        Dim PtsCalque As Long
        Dim NomCalqueTemp As String
        Dim TypeCalque As String
        Dim Coord() As PointF
        Dim YaCalqueDeFond As Long
        Dim Stylo As Pen
        Dim NumCoord As Long
        Stylo = New Pen(Color.White)
        YaCalqueDeFond = 0
        NomCalqueHabillageCarteCercle = ""
        'ici, quand c'est une carte de cercle, seuls les calques de surface sont possible comme fond de lissage
        If (TypeCarteEnCours = "Cercles" OrElse TypeCarteEnCours = "CerclesColores" OrElse TypeCarteEnCours = "CerclesMultiples" OrElse TypeCarteEnCours = "Lignes" OrElse TypeCarteEnCours = "LignesColorees") Then
            ' For circle and line maps, a surface layer becomes the background only when
            ' `CalqueCarteSurface` is positive and `CheckBox3` is checked; otherwise there is no
            ' background layer.
            If CalqueCarteSurface > 0 Then
                If Fform1.CheckBox3.Checked = True Then
                    YaCalqueDeFond = CalqueCarteSurface
                    NomCalqueHabillageCarteCercle = FondAI(YaCalqueDeFond).NomCalqueAI
                End If
            Else
                If TypeCarteEnCours = "Cercles" OrElse TypeCarteEnCours = "CerclesColores" OrElse TypeCarteEnCours = "CerclesMultiples" Then
                    YaCalqueDeFond = 0
                    NomCalqueHabillageCarteCercle = ""
                End If
            End If
        End If
        ' The brush stays white unless some control in `Panel11` is checked; the first checked one
        ' gives the fill colour.
        Dim b As New System.Drawing.SolidBrush(Color.White)
        For Each somectrl In Fform1.Panel11.Controls
            If somectrl.checked = True Then
                b.Color = somectrl.backcolor
                Exit For
            End If
        Next
        CouleurHabillageFond = CouleurSurfacesGdiToAI(b.Color)

        Cont = 0
        PtsCalque = 0
        NumCalquePolyMax = 0
        ' First pass: `Cont` counts controls from 1, and `NumCalquePolyMax` records the position
        ' of the checked layer with the most units. The strict `>` keeps the earlier layer on a
        ' tie.
        For Each somectrl In Fform1.Panel4.Controls
            Cont = Cont + 1
            NomCalqueTemp = somectrl.text
            For NumCalqueTEmp = 1 To NumCalquesAI
                If FondAI(NumCalqueTEmp).NomCalqueAI = NomCalqueTemp Then
                    NumPourFond = NumCalqueTEmp
                    Exit For
                End If
            Next
            If somectrl.checkstate = CheckState.Checked Then
                If FondAI(NumPourFond).NumUnitesCalqueAI > PtsCalque Then
                    PtsCalque = FondAI(NumPourFond).NumUnitesCalqueAI
                    NumCalquePolyMax = Cont
                End If
            End If
        Next

        Cont = 0
        For Each somectrl In Fform1.Panel4.Controls
            Cont = Cont + 1
            Select Case (TypeCarteEnCours)
                Case "Cercles", "CerclesColores", "CerclesMultiples", "Lignes", "LignesColorees"
                    ' The background layer is drawn even when its box is unchecked, in gray at
                    ' width 1. The jump to `trace` bypasses the unchecked skip below.
                    If YaCalqueDeFond > 0 Then
                        NomCalqueTemp = FondAI(YaCalqueDeFond).NomCalqueAI
                        TexteControle = somectrl.text
                        If NomCalqueTemp = TexteControle Then
                            If somectrl.checkstate = CheckState.Unchecked Then
                                Stylo.Color = Color.Gray
                            Else
                                Stylo.Color = somectrl.backcolor
                            End If
                            Stylo.Width = 1
                            GoTo trace
                        End If
                    End If
            End Select
            ' Outlines are 2 wide when `CheckBox3` is checked, but line maps always use width 1.
            If Fform1.CheckBox3.Checked = True Then
                Stylo.Width = 2
            Else
                Stylo.Width = 1
            End If

            Select Case TypeCarteEnCours
                Case "Lignes", "LignesColorees"
                    Stylo.Width = 1
            End Select


            Stylo.Color = somectrl.backcolor
            Stylo.LineJoin = System.Drawing.Drawing2D.LineJoin.Bevel
            ' Unchecked layers are skipped entirely, apart from the background case above.
            If somectrl.checkstate = CheckState.Unchecked Then
                GoTo suite
            End If

trace:
            TexteControle = somectrl.text
            For NumCalqueTEmp = 1 To NumCalquesAI
                If FondAI(NumCalqueTEmp).NomCalqueAI = TexteControle Then
                    NumPourFond = NumCalqueTEmp
                    Exit For
                End If
            Next
            ' A layer is a surface when its name ends in ".S" in any case. `InStr` gives the first
            ' ".S", so "ZONE.S" (length 6) returns 5 = 6-1 and is a surface. "A.SB.S" returns 2,
            ' not 5, so it is treated as a line.
            If InStr(1, UCase(TexteControle), ".S") = Len(TexteControle) - 1 Then
                TypeCalque = "Surface"
            Else
                TypeCalque = "Ligne"
            End If
            Dim NumPointsDuCalqueAI As Long
            NumPointsDuCalqueAI = FondAI(NumPourFond).NumUnitesCalqueAI 'nombre de polygones ou de lignes
            For NumPolyn = 1 To NumPointsDuCalqueAI
                With FondAI(NumPourFond).DataCalque(NumPolyn)
                    'remplissage des coordonnees ecrans
                    NumCoord = .NumCoordAI
                    ' A polygon needs at least 3 points and a line at least 2; shorter entries are
                    ' skipped.
                    If TypeCalque = "Surface" And NumCoord < 3 Then GoTo suiv
                    If TypeCalque = "Ligne" And NumCoord < 2 Then GoTo suiv
                    ' `CoordEcran` is indexed from 1, so point n goes to `Coord(n-1)` of the
                    ' 0-based array given to GDI+.
                    ReDim Coord(NumCoord - 1)
                    For NumPointsdunpoly = 1 To NumCoord
                        Coord(NumPointsdunpoly - 1) = .CoordEcran(NumPointsdunpoly) 'coordonnee du point en cours du polygone
                    Next
                End With
                If TypeCalque = "Surface" Then
                    Select Case TypeCarteEnCours
                        Case "Cercles", "CerclesColores", "Lignes", "LignesColorees", "CerclesMultiples"
                            ' On circle and line maps the background layer is always filled. With
                            ' no background layer, only the layer at position `NumCalquePolyMax`
                            ' is filled: on circle maps only when `CheckBox3` is off, and on line
                            ' maps always.
                            If NomCalqueHabillageCarteCercle = TexteControle Then
                                AffichageCarte.FillPolygon(b, Coord)
                            ElseIf NomCalqueHabillageCarteCercle = "" Then
                                If NumCalquePolyMax = Cont Then
                                    If Fform1.CheckBox3.Checked = False Then
                                        AffichageCarte.FillPolygon(b, Coord)
                                    End If
                                    Select Case TypeCarteEnCours
                                        Case "Lignes", "LignesColorees"
                                            AffichageCarte.FillPolygon(b, Coord)
                                    End Select
                                End If
                            End If
                        Case "Lissages"
                            ' On smoothing maps, every surface is filled when `RadioButton6` is
                            ' checked and `CheckBox39` is not.
                            If Fform1.RadioButton6.Checked = True And Fform1.CheckBox39.Checked = False Then AffichageCarte.FillPolygon(b, Coord)
                    End Select
                    ' Surfaces always get an outline, whether or not they were filled.
                    AffichageCarte.DrawPolygon(Stylo, Coord)
                ElseIf TypeCalque = "Ligne" Then
                    AffichageCarte.DrawLines(Stylo, Coord)
                End If
suiv:
            Next
suite:
        Next
        Stylo.Dispose()
        b.Dispose()
        ' `DoEvents` lets the form process pending paint messages so the drawing shows before
        ' control returns.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub EffacerEcran()
        ' Clearing the image leaves `PictureBox3` blank until the next drawing is assigned.
        Fform1.PictureBox3.Image = Nothing 'effacer l'image précédente
        If YaAffichageMultiple = False Then
            Fform1.PictureBox3.Show()
        End If
        ' Closing the right-click menu follows every clear, even when the picture box is not
        ' shown.
        FermerRightClic()
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Module
