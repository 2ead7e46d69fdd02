' Routes mouse clicks on the map to the hit test for the map type being drawn, and runs the staged
' drawing of circle maps. Each click handler walks a 1-based global array (CarteChoro or
' CarteEnCercles) using the screen coordinates stored in it. It builds a label from the element's
' identifier, name and selected variable values, writes it to Fform1's title, and falls back to
' "Rennodex" when nothing is hit. C3a_CerclesLancer runs the define, calibrate and trace steps
' from a chosen starting level, then updates panels and menus.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices ' pour dll
Imports VB = Microsoft.VisualBasic
Imports System.Security
Imports stdole
Imports System.Math

Partial Module TraceCarte

#Region "Trace carte"


#Region "Affichage de points de couleur pour montrer les variables"

#End Region

#Region "Test du clic sur la carte"


    ''' <summary>
    ''' Dispatches a left click by the global TypeCarteEnCours string, and unknown types do nothing.
    ''' For "Choro+Cercles" the choro test runs first, so a circle hit overwrites the title and a
    ''' circle miss leaves the choro label in place.
    ''' </summary>
    Public Sub ClicSurCarteInitialiser(ByVal PointClic As PointF)
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Bandes" : ClicSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores", "Lissages", "Huff" : ClicSurCarteCercle(PointClic)
            Case "CerclesMultiples" : ClicSurCarteCercleMultiple(PointClic)
            Case "Choro+Cercles" : ClicSurCarteChoro(PointClic) : ClicSurCarteCercle(PointClic)
            Case "Nuages", "NuagesColores" : ClicSurCarteNuages(PointClic)
            Case "Liens", "LiensColores" : ClicSurCarteLiens(PointClic)
        End Select
    End Sub
    ''' <summary>
    ''' Right clicks share the choro handler for Choro+Cercles and the cloud types; "Bandes" and the
    ''' link types fall to Case Else and are ignored.
    ''' </summary>
    Public Sub RightClicSurCarteInitialiser(ByVal PointClic As PointF)
        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale", "Choro+Cercles", "Nuages", "NuagesColores" : RightClicSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores", "Lissages", "Huff" : RightClicSurCarteCercle(PointClic)
            Case "CerclesMultiples" : RightClicSurCarteCercleMultiple(PointClic)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Same routing as a left click, but keyed by the type passed in rather than TypeCarteEnCours;
    ''' "Bandes" and the link types are not handled here.
    ''' </summary>
    Public Sub ClicSurCarteInitialiserMulti(ByVal PointClic As PointF, ByVal TypeMultiCarte As String)
        Select Case TypeMultiCarte
            Case "Choro_VariableRapport", "Choro_VariableNominale" : ClicSurCarteChoro(PointClic)
            Case "Cercles", "CerclesColores", "Lissages", "Huff" : ClicSurCarteCercle(PointClic)
            Case "CerclesMultiples" : ClicSurCarteCercleMultiple(PointClic)
            Case "Choro+Cercles" : ClicSurCarteChoro(PointClic) : ClicSurCarteCercle(PointClic)
            Case "Nuages", "NuagesColores" : ClicSurCarteNuages(PointClic)
            Case Else
        End Select
    End Sub

    Private Sub ClicSurCarteChoro(ByVal PointClic As PointF)
        Dim i As Long
        Dim fmap As String
        Dim fmap1 As String
        Dim nomvar As String
        Dim arrondi As Double
        Dim kpos As Long
        Dim kmin As Long

        If CarteChoro Is Nothing Then Exit Sub
        ' CarteChoro is read from index 1 up to its upper bound, so slot 0 is never tested.
        kmin = UBound(CarteChoro)
        nomvar = NomVarStatSansType(NumVarSelectCouleur)
        fmap1 = ""
        ' The loop does not stop on a hit, so when polygons overlap, the last matching one sets
        ' the title.
        For i = 1 To kmin 'on cherche si le point de clic est dans un choro
            With CarteChoro(i)
                ' A polygon needs at least three vertices; smaller entries are skipped before a
                ' path is built.
                If .NumCoordAI >= 3 Then
                    Dim path As New GraphicsPath()
                    path.AddPolygon(.CoordChoroEcran)
                    ' Region.IsVisible gives a point-in-polygon test on the screen coordinates,
                    ' using the path's default alternate fill rule.
                    Dim reg As New Region(path)
                    If reg.IsVisible(PointClic) = True Then
                        fmap1 = .IdenChoro
                        If .NomChoro <> "" Then fmap1 = fmap1 & " " & .NomChoro
                        ' In multiple display only the identifier and name are shown, without the
                        ' variable value.
                        If YaAffichageMultiple = False Then 'le clic ne sera pas gérer en affichage multiple
                            fmap1 = fmap1 & " [" & nomvar & "="
                            Select Case TypeStat(NumVarSelectCouleur)
                                Case "TypeRapport"
                                    ' Val parses the stored string. A result that rounds to
                                    ' -1.0E+99 is written as the R215 resource text instead of a
                                    ' number, and the GoTo skips the number formatting.
                                    arrondi = Math.Round(Val(.ValeurStatChoro), 2)
                                    If arrondi = -1.0E+99 Then
                                        fmap1 = fmap1 & RechercheResource("R215") & "]"
                                        GoTo suivant
                                    End If
                                    ' When the uppercased variable name contains DENSI, or failing
                                    ' that DICHT, the stored value goes through Exp before
                                    ' display; e.g. a stored 2 becomes 7.389..., shown as 7.39. If
                                    ' this fails, the earlier rounded value is kept.
                                    kpos = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                    If kpos = 0 Then kpos = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                    If kpos > 0 Then
                                        Try
                                            arrondi = Val(.ValeurStatChoro)
                                            arrondi = Math.Exp(arrondi)
                                            arrondi = Math.Round(arrondi, 2)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' Str puts a leading space before non-negative numbers, so the
                                    ' label reads like "[name= 7.39]".
                                    fmap1 = fmap1 & Str(arrondi) & "]"
                                Case "TypeNominal"
                                    fmap = .ValeurModalChoro
                                    ' Nominal values equal to StringManquant get the R215 text
                                    ' instead.
                                    If fmap = StringManquant Then
                                        fmap1 = fmap1 & RechercheResource("R215") & "]"
                                    Else
                                        fmap1 = fmap1 & fmap & "]"
                                    End If
                            End Select
                        End If
suivant:
                        ' Reached both for a complete label and through the GoTo; the title is set
                        ' for each polygon that is hit.
                        Fform1.Text = fmap1
                        path.Dispose()
                        reg.Dispose()
                    End If
                    path.Dispose()
                    reg.Dispose()
                End If
            End With
        Next

        ' The title is reset to the program name only when no polygon matched.
        If fmap1 = "" Then Fform1.Text = "Rennodex"
    End Sub

    Private Sub ClicSurCarteCercle(ByVal PointClic As PointF)
        If CarteEnCercles Is Nothing Then Exit Sub
        ' amin is a 3-pixel half width, and only the centre is tested, not the radius. A circle is
        ' hit when its centre lies in the 7x7 square around the click; e.g. a click at (100,50)
        ' hits a centre at (102,48) but not one at (104,50).
        Dim amin As Long = 3
        Dim kmin As Long = UBound(CarteEnCercles)
        Dim nomvar1 As String = NomVarStatSansType(NumVarSelectCercle)
        Dim nomvar2 As String = ""
        ' A second variable name is needed only for the colour-based types.
        If TypeCarteEnCours = "CerclesColores" Or TypeCarteEnCours = "Lissages" Then nomvar2 = NomVarStatSansType(NumVarSelectCouleur)
        Dim i As Long
        For i = 1 To kmin
            With CarteEnCercles(i)
                If PointClic.X - amin <= .CoordCercleEcran.X And PointClic.X + amin >= .CoordCercleEcran.X Then
                    If PointClic.Y - amin <= .CoordCercleEcran.Y And PointClic.Y + amin >= .CoordCercleEcran.Y Then
                        Dim fmap As String = .IdenCercle
                        If .NomCercle <> "" Then fmap = fmap & " " & .NomCercle
                        If YaAffichageMultiple = False Then
                            fmap = fmap & " [" & nomvar1 & "="
                            ' ValeurStatCercleSignee is rounded directly here as a number; the
                            ' Lissages branch below re-reads it through Val.
                            Dim arrondi As Double = Math.Round(.ValeurStatCercleSignee, 2)
                            If arrondi = -1.0E+99 Then
                                fmap = fmap & RechercheResource("R215") & "]"
                            Else
                                fmap = fmap & Str(arrondi) & "]"
                            End If
                            ' Plain "Cercles", and also "Huff" through Case Else, add nothing
                            ' after the circle value.
                            Select Case TypeCarteEnCours
                                Case "Cercles" 'aucune variable à traiter dans ce cas
                                Case "CerclesColores"
                                    fmap = fmap & " [" & nomvar2 & "="
                                    Select Case TypeStat(NumVarSelectCouleur)
                                        Case "TypeRapport"
                                            arrondi = Math.Round(Val(.ValeurStatCouleur), 2)
                                            If arrondi = -1.0E+99 Then
                                                fmap = fmap & RechercheResource("R215") & "]"
                                            Else
                                                Dim kpos As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                                If kpos = 0 Then kpos = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                                If kpos > 0 Then
                                                    Try
                                                        arrondi = Val(.ValeurStatCouleur)
                                                        arrondi = Math.Exp(arrondi)
                                                        arrondi = Math.Round(arrondi, 2)
                                                    Catch
                                                    End Try
                                                End If
                                                fmap = fmap & Str(arrondi) & "]"
                                            End If
                                        Case "TypeNominal"
                                            Dim valmodal As String = .ValeurStatCouleur
                                            If valmodal = StringManquant Then
                                                fmap = fmap & RechercheResource("R215") & "]"
                                            Else
                                                fmap = fmap & valmodal & "]"
                                            End If
                                        Case Else
                                    End Select
                                Case "Lissages"
                                    ' Lissages rebuilds the label from scratch. The bracket with
                                    ' the circle variable built above is dropped, and only nomvar2
                                    ' with the circle value remains.
                                    fmap = .IdenCercle
                                    If .NomCercle <> "" Then fmap = fmap & " " & .NomCercle
                                    fmap = fmap & " [" & nomvar2 & "="
                                    arrondi = Math.Round(Val(.ValeurStatCercleSignee), 2)
                                    If arrondi = -1.0E+99 Then
                                        fmap = fmap & RechercheResource("R215") & "]"
                                    Else
                                        Dim kpos As Long = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DENSI")
                                        If kpos = 0 Then kpos = InStr(1, UCase(NomVarStat(NumVarSelectCouleur)), "DICHT")
                                        If kpos > 0 Then
                                            Try
                                                ' Here the exponential is applied to the
                                                ' unrounded value.
                                                arrondi = Val(.ValeurStatCercleSignee)
                                                arrondi = Math.Exp(arrondi)
                                                arrondi = Math.Round(arrondi, 2)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        fmap = fmap & Str(arrondi) & "]"
                                    End If
                                Case Else
                            End Select
                        End If

                        ' The first circle in range wins: Exit Sub stops both the search and the
                        ' title reset below.
                        Fform1.Text = fmap
                        Exit Sub
                    End If
                End If
            End With
        Next
        ' In Choro+Cercles the choro handler has already set the title, so a circle miss leaves it
        ' unchanged.
        If TypeCarteEnCours <> "Choro+Cercles" Then
            Fform1.Text = "Rennodex"
        End If
    End Sub

    ''' <summary>
    ''' kNiveau picks the starting stage: 2 recalibrates and traces, 3 only traces, and any other
    ''' value also re-runs C3b_CerclesDefinir first. Every branch keeps the order define, calibrate,
    ''' trace.
    ''' </summary>
    Private Sub C3a_CerclesLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        ' Panel47 is hidden when CheckBox21 is checked and shown otherwise.
        If Fform1.CheckBox21.Checked = True Then
            Fform1.Panel47.Hide()
        Else
            Fform1.Panel47.Show()
        End If
        Fform1.Label6.Text = RechercheResource("R184") 'Calcul en cours ...
        Fform1.Label10.Text = RechercheResource("R136") 'Lecture des cercles ....
        Fform1.Label12.Text = RechercheResource("R138") ' Calcul des r^'s 
        Fform1.RadioButton51.Text = RechercheResource("R500") '"de ronds"
        Fform1.RadioButton52.Text = RechercheResource("R501") '"proportionnel" 

        Select Case kNiveau
            Case 2
                C3c_CerclesCalibrer()
                ' In multiple display, except for Choro+Cercles, the circles are first traced to
                ' "MetaFile" and then traced again for TypeAffichage.
                If YaAffichageMultiple And TypeCarteEnCours <> "Choro+Cercles" Then
                    C3d_CerclesTracer("MetaFile")
                End If
                C3d_CerclesTracer(TypeAffichage)
            Case 3
                If YaAffichageMultiple And TypeCarteEnCours <> "Choro+Cercles" Then
                    C3d_CerclesTracer("MetaFile")
                End If
                C3d_CerclesTracer(TypeAffichage)
            Case Else
                C3b_CerclesDefinir(TypeAffichage)
                C3c_CerclesCalibrer()
                If YaAffichageMultiple And TypeCarteEnCours <> "Choro+Cercles" Then
                    C3d_CerclesTracer("MetaFile")
                End If
                C3d_CerclesTracer(TypeAffichage)
        End Select

        ' Panel12's visibility follows the result of HabillageCalqueSurfaceRecherche.
        If HabillageCalqueSurfaceRecherche() = True Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem18.Enabled = True
        ' MenuItem5 and MenuItem15 are enabled only when RadioButton51 is checked; MenuItem23 ends
        ' up disabled either way.
        If Fform1.RadioButton51.Checked = True Then
            Fform1.MenuItem5.Enabled = True
            Fform1.MenuItem15.Enabled = True
            Fform1.MenuItem23.Enabled = False
        Else
            Fform1.MenuItem5.Enabled = False
            Fform1.MenuItem15.Enabled = False
            Fform1.MenuItem23.Enabled = False
        End If
        Fform1.Button1.Enabled = True
    End Sub

#End Region

#End Region


End Module
