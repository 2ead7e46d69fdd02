' Routes mouse moves and right clicks over the drawn map to hit-testing routines chosen by the map
' type, and prepares and redraws circle maps. The hover routines scan the screen-coordinate arrays
' CarteChoro and CarteEnCercles from index 1 and stop at the first shape under the pointer. They
' write that shape's identifier and name, plus the formatted variable value unless
' YaAffichageMultiple is set, into the main form's title. When nothing is hit the title reverts to
' "Rennodex". For "Choro+Cercles" the polygon test runs first, and the circle test may then
' overwrite its title. C3a_CerclesLancer sets resource texts on controls, runs the define,
' calibrate and draw steps, then sets panel and menu availability.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.IO.File
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math

Partial Module TRACER_CARTES_ECRAN

    ''' <summary>
    ''' Hover entry point: picks the hit test from TypeCarteEnCours. "Bandes" uses the polygon test,
    ''' and types not listed leave the title unchanged.
    ''' </summary>
    Public Sub DeplacerSourisSurCarte(ByVal PointClic As PointF)

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Bandes"
                PointeurSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores", "Lissages", "Huff"
                PointeurSurCarteCercles(PointClic)
            Case "CerclesMultiples"
                DeplacerSourisSurCarteCercleMultiple(PointClic)
            ' Order matters here. The circle test runs last and overwrites the polygon text when a
            ' circle is hit. For this map type it does not reset the title when no circle is hit,
            ' so the polygon text survives.
            Case "Choro+Cercles"
                PointeurSurCarteChoro(PointClic)
                PointeurSurCarteCercles(PointClic)
            Case "Nuages", "NuagesColores"
                PointeurSurCarteNuages(PointClic)
        End Select


    End Sub

    ''' <summary>
    ''' Right-click dispatch groups types differently from hovering: "Nuages" and "NuagesColores" go
    ''' to the polygon handler, and "Bandes" is not handled at all.
    ''' </summary>
    Public Sub RightClicSurCarteInitialiser(ByVal PointClic As PointF)

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Choro+Cercles", "Nuages", "NuagesColores"
                RightClicSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores", "Lissages", "Huff"
                RightClicSurCarteCercle(PointClic)
            Case "CerclesMultiples"
                RightClicSurCarteCercleMultiple(PointClic)
        End Select

    End Sub




    ''' <summary>
    ''' Same dispatch as DeplacerSourisSurCarte, but driven by the type passed in rather than
    ''' TypeCarteEnCours. It covers fewer map types: no "Bandes", "Lissages", "Huff" or
    ''' "CerclesMultiples".
    ''' </summary>
    Public Sub DeplacerSourisSurCarteMulti(ByVal PointClic As PointF, ByVal TypeMultiCarte As String)

        Select Case TypeMultiCarte
            Case "Choro_VariableRapport", "Choro_VariableNominale"
                PointeurSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores"
                PointeurSurCarteCercles(PointClic)
            Case "Choro+Cercles"
                PointeurSurCarteChoro(PointClic)
                PointeurSurCarteCercles(PointClic)
            Case "Nuages", "NuagesColores"
                PointeurSurCarteNuages(PointClic)
        End Select

    End Sub


    ''' <summary>
    ''' Finds the first polygon containing the pointer and puts its label in the title. Each
    ''' candidate gets a fresh GraphicsPath and Region, which are disposed on every path through the
    ''' loop body.
    ''' </summary>
    Private Sub PointeurSurCarteChoro(ByVal PointClic As PointF)

        If CarteChoro Is Nothing Then Exit Sub
        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)

        Dim IdChoro As String = ""

        For NumChoro As Long = 1 To UBound(CarteChoro)

            With CarteChoro(NumChoro)

                ' Entries with NumCoordAI below 3 are skipped, so no path or region is built for
                ' them.
                If .NumCoordAI < 3 Then Continue For

                Dim pth As New GraphicsPath
                pth.AddPolygon(.CoordChoroEcran)
                Dim reg As New Region(pth)

                If reg.IsVisible(PointClic) Then

                    IdChoro = .IdenChoro

                    If .NomChoro <> "" Then IdChoro = IdChoro + " " + .NomChoro

                    Select Case YaAffichageMultiple
                        Case True
                            Fform1.Text = IdChoro
                            pth.Dispose()
                            reg.Dispose()

                            Exit For

                        Case Else

                            ' The value part is appended as " [name=value]". The closing bracket
                            ' is added by each TypeStat branch below.
                            IdChoro = IdChoro + " [" + NomVar + "="

                            Select Case TypeStat(NumVarSelectCouleur)

                                Case "TypeRapport"

                                    Dim ValeurStat As Double
                                    ' -1.0E+99 marks a missing value. Rounding to two decimals
                                    ' leaves that sentinel unchanged, so the comparison still
                                    ' matches and the resource text T0283 is shown instead of a
                                    ' number.
                                    ValeurStat = Round(Val(.ValeurStatChoro), 2)

                                    If ValeurStat = -1.0E+99 Then
                                        IdChoro = IdChoro + RechercheResource("T0283") + "]"
                                        ' Exit Select leaves only the inner TypeStat select, so
                                        ' the title is still set and the path and region are
                                        ' disposed below.
                                        Exit Select
                                    End If

                                    ' For variables whose upper-cased name contains DENSI or
                                    ' DICHT, the raw value is re-read and exponentiated before
                                    ' rounding. For example, a stored 2.302585 gives Exp of about
                                    ' 9.999998, shown as 10.
                                    Dim i As Long = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                    If i = 0 Then i = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                    If i > 0 Then
                                        Try
                                            ValeurStat = Val(.ValeurStatChoro)
                                            ValeurStat = Exp(ValeurStat)
                                            ValeurStat = Round(ValeurStat, 2)
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    ' Str puts a leading space before non-negative numbers, so a
                                    ' value of 10 appears as "[name= 10]".
                                    IdChoro = IdChoro + Str(ValeurStat) + "]"

                                Case "TypeNominal"

                                    Dim ValeurStat As String = .ValeurModalChoro
                                    If ValeurStat = StringManquant Then
                                        IdChoro = IdChoro + RechercheResource("T0283") + "]"
                                    Else
                                        IdChoro = IdChoro + ValeurStat + "]"
                                    End If

                            End Select

                            Fform1.Text = IdChoro

                            pth.Dispose()
                            reg.Dispose()

                            Exit For

                    End Select

                Else
                    pth.Dispose()
                    reg.Dispose()
                End If

            End With

        Next

        ' IdChoro is empty only when no polygon was hit, or when YaAffichageMultiple is set and
        ' the hit polygon had an empty identifier and name. The title then reverts to "Rennodex".
        If IdChoro = "" Then Fform1.Text = "Rennodex"

    End Sub


    ''' <summary>
    ''' Hit-tests circle centres only, within a square of plus or minus Tolerance screen units
    ''' around the pointer, and ignores the drawn radius. With the pointer at (100,100), a centre at
    ''' (103,97) matches but one at (104,100) does not. The first match wins, and Exit Sub skips the
    ''' title reset at the end.
    ''' </summary>
    Private Sub PointeurSurCarteCercles(ByVal PointClic As PointF)

        If CarteEnCercles Is Nothing Then Exit Sub
        Dim Tolerance As Long = 3
        Dim NomVar As String = NomVarStatSansType(NumVarSelectCercle)
        Dim NomVarCoul As String = ""

        ' Only these two types append a second, colour variable. For "Cercles" and "Huff", only
        ' the circle value is shown.
        If TypeCarteEnCours = "CerclesColores" OrElse
            TypeCarteEnCours = "Lissages" Then NomVarCoul = NomVarStatSansType(NumVarSelectCouleur)

        Dim IdCercle As String = ""
        Dim ValeurStat As Double
        Dim ValeurStatCercle As String

        For NumCercle As Long = 1 To UBound(CarteEnCercles)

            With CarteEnCercles(NumCercle)

                If PointClic.X - Tolerance <= .CoordCercleEcran.X And
                   PointClic.X + Tolerance >= .CoordCercleEcran.X And
                   PointClic.Y - Tolerance <= .CoordCercleEcran.Y And
                   PointClic.Y + Tolerance >= .CoordCercleEcran.Y Then

                    IdCercle = .IdenCercle
                    If .NomCercle <> "" Then IdCercle = IdCercle + " " + .NomCercle

                    Select Case YaAffichageMultiple
                        Case True
                            Fform1.Text = IdCercle
                            Exit Sub
                        Case Else

                            IdCercle = IdCercle + " [" + NomVar + "="

                            ' Uses the same -1.0E+99 missing-value sentinel as the polygon path.
                            ' No exponent is applied to the circle variable here.
                            ValeurStat = Round(.ValeurStatCercleSignee, 2)
                            If ValeurStat = -1.0E+99 Then
                                IdCercle = IdCercle + RechercheResource("T0283") + "]"
                            Else
                                IdCercle = IdCercle + Str(ValeurStat) + "]"
                            End If

                            Select Case TypeCarteEnCours
                                Case "Cercles"

                                Case "CerclesColores"

                                    'rajout des value couleur sur pointer 
                                    IdCercle = IdCercle + " [" + NomVarCoul + "="

                                    ' The colour value follows the same TypeRapport and
                                    ' TypeNominal rules as PointeurSurCarteChoro, but is read from
                                    ' ValeurStatCouleur.
                                    Select Case TypeStat(NumVarSelectCouleur)

                                        Case "TypeRapport"

                                            ValeurStat = Round(Val(.ValeurStatCouleur), 2)

                                            If ValeurStat = -1.0E+99 Then
                                                IdCercle = IdCercle + RechercheResource("T0283") + "]"
                                                Exit Select
                                            End If

                                            Dim i As Long = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                            If i = 0 Then i = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                            If i > 0 Then
                                                Try
                                                    ValeurStat = Val(.ValeurStatCouleur)
                                                    ValeurStat = Exp(ValeurStat)
                                                    ValeurStat = Round(ValeurStat, 2)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            IdCercle = IdCercle + Str(ValeurStat) + "]"

                                        Case "TypeNominal"
                                            ValeurStatCercle = .ValeurStatCouleur
                                            If ValeurStatCercle = StringManquant Then
                                                IdCercle = IdCercle + RechercheResource("T0283") + "]"
                                            Else
                                                IdCercle = IdCercle + ValeurStatCercle + "]"
                                            End If
                                    End Select

                                Case "Lissages"

                                    ' The label is rebuilt from scratch, discarding the
                                    ' circle-variable part built above. The result shows the
                                    ' colour variable name paired with the value from
                                    ' ValeurStatCercleSignee.
                                    IdCercle = .IdenCercle
                                    If .NomCercle <> "" Then IdCercle = IdCercle + " " + .NomCercle

                                    'rajout des value couleur sur pointer cercle

                                    IdCercle = IdCercle + " [" + NomVarCoul + "="

                                    ValeurStat = Round(Val(.ValeurStatCercleSignee), 2)
                                    If ValeurStat = -1.0E+99 Then
                                        IdCercle = IdCercle + RechercheResource("T0283") + "]"
                                    Else

                                        Dim i As Long = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                        If i = 0 Then i = InStr(UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")

                                        If i > 0 Then
                                            Try
                                                ' As in the other branches, the raw value is re-read
                                                ' so Exp is applied before rounding.
                                                ValeurStat = Val(.ValeurStatCercleSignee)
                                                ValeurStat = Exp(ValeurStat)
                                                ValeurStat = Round(ValeurStat, 2)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        IdCercle = IdCercle + Str(ValeurStat) + "]"
                                    End If

                            End Select

                            Fform1.Text = IdCercle

                            Exit Sub
                    End Select

                End If
            End With

        Next

        ' Reached only when no circle matched. For "Choro+Cercles" the title set by
        ' PointeurSurCarteChoro is kept; every other type reverts to "Rennodex".
        Select Case TypeCarteEnCours
            Case "Choro+Cercles"

            Case Else
                Fform1.Text = "Rennodex"
        End Select

    End Sub

    ''' <summary>
    ''' kNiveau selects how much work is redone. A value of 2 recalibrates only, and 3 skips both
    ''' definition and calibration and just redraws. Any other value defines the circles from
    ''' TypeAffichage and then calibrates.
    ''' </summary>
    Public Sub C3a_CerclesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)

        ' Panel47 is hidden when CheckBox21 is checked. Otherwise it is shown only when
        ' YaGrillePoints is False, and left as it was when YaGrillePoints is True.
        If Fform1.CheckBox21.Checked = True Then
            Fform1.Panel47.Hide()
        Else
            If YaGrillePoints = False Then Fform1.Panel47.Show()
        End If

        Fform1.Label6.Text = RechercheResource("T0254")
        Fform1.Label10.Text = RechercheResource("T0210")
        Fform1.Label12.Text = RechercheResource("T0212")
        Fform1.RadioButton51.Text = RechercheResource("T0520")
        Fform1.RadioButton52.Text = RechercheResource("T0521")

        Select Case kNiveau
            Case 2
                C3c_CerclesCalibrer()

            Case 3

            Case Else
                C3b_CerclesDefinir(TypeAffichage)
                C3c_CerclesCalibrer()
        End Select

        ' When YaAffichageMultiple is set, circles are drawn an extra time to "MetaFile" before
        ' the requested target, except for "Choro+Cercles".
        If YaAffichageMultiple = True And TypeCarteEnCours <> "Choro+Cercles" Then C3d_CerclesTracer("MetaFile")

        C3d_CerclesTracer(TypeAffichage)

        'affichage de la grille de points
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If

        'mise à dispo des menus si c'est une carte avec des cercles ou des bandes
        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True

        'mise des legendes cercles sur BARGRAPH dispo
        If Fform1.RadioButton51.Checked = True Then
            Fform1.ToolStripMenuItem5.Enabled = True
            Fform1.ToolStripMenuItem15.Enabled = True
            Fform1.ToolStripMenuItem30.Enabled = True
            Fform1.ToolStripMenuItem23.Enabled = False
        Else
            Fform1.ToolStripMenuItem5.Enabled = False
            Fform1.ToolStripMenuItem15.Enabled = False
            Fform1.ToolStripMenuItem30.Enabled = False
            Fform1.ToolStripMenuItem23.Enabled = False
        End If
        If YaFondCoordGeo = True Then
            Fform1.ToolStripMenuItem23.Enabled = True
            Fform1.ToolStripMenuItem31.Enabled = True

        Else
            Fform1.ToolStripMenuItem23.Enabled = False
            Fform1.ToolStripMenuItem31.Enabled = False
        End If


        Fform1.Button1.Enabled = True

        ' Lets pending window messages, such as repaints from the drawing above, run before
        ' returning.
        Application.DoEvents()
    End Sub


End Module
