' Shows the data of the area under a right click on a choropleth map. RightClicSurCarteChoro finds
' the first CarteChoro polygon containing the point and passes its identifier and name to
' AfficherDataClic. AfficherDataClic finds the matching TabloStat row, formats every variable,
' appends a tab-separated row to the clipboard and fills ListBox9 in Panel49 at the click point.
' FermerRightClic hides that panel, its list and its copy button.
Imports System.Drawing.Drawing2D

Partial Module TRACER_CARTES_ECRAN

    '=======RIGHT CLIC=================================
    Private Sub RightClicSurCarteChoro(ByVal PointClic As System.Drawing.PointF)

        Dim Iden As String = "" : Dim NomClic As String = ""
        Dim NomVar As String = NomVarStatSansType(NumVarSelectCouleur)
        ' Element 0 is skipped, and polygons with fewer than three points cannot enclose the
        ' click. A GraphicsPath and a Region are built for each polygon and disposed on both
        ' branches. The first polygon containing the point wins.
        For i As Long = 1 To UBound(CarteChoro)
            With CarteChoro(i)
                If .NumCoordAI >= 3 Then
                    Dim Trace As New GraphicsPath
                    Trace.AddPolygon(.CoordChoroEcran)
                    Dim Region As New Region(Trace)
                    If Region.IsVisible(PointClic) Then
                        ' iden
                        Iden = .IdenChoro
                        ' nom
                        If .NomChoro <> "" Then NomClic = .NomChoro
                        AfficherDataClic(PointClic, Iden, NomClic, "")
                        Trace.Dispose() : Region.Dispose()
                        Exit For
                    End If
                    Trace.Dispose() : Region.Dispose()
                End If
            End With
        Next

    End Sub

    Private Sub AfficherDataClic(ByVal PointClic As Drawing.PointF, ByVal IdenClic As String, ByVal NomClic As String, ByVal NomVarCouleur As String)
        ' au right clic de la souris
        Dim NumLigneClic As Long

        ' Both arrays are indexed from 1 to NumVarStat; element 0 stays unused.
        Dim NouvelleLigneVariable(NumVarStat) As String
        Dim NouvelleLigneValeurs(NumVarStat) As String

        ' Any exception abandons the rest with a message, possibly after the clipboard or list has
        ' changed.
        Try

            Fform1.ListBox9.Items.Clear()
            Fform1.ListBox9.Items.Add(IdenClic)
            If NomClic <> "" Then Fform1.ListBox9.Items.Add(NomClic)

            ' First row whose Iden matches wins. With none, NumLigneClic stays 0, the panel is
            ' hidden and nothing is copied.
            For KObs As Long = 1 To NumLignesFichierStat
                If TabloStat(KObs).Iden = IdenClic Then
                    NumLigneClic = KObs : Exit For
                End If
            Next

            If NumLigneClic <= 0 Then
                Fform1.Panel49.Hide()
                Exit Try
            End If


            Dim LigneNomsVariables As String = ""
            For KChamp As Long = 1 To NumVarStat
                Dim [Type] As String = TypeStat(KChamp)
                LigneNomsVariables = NomVarStatSansType(KChamp)
                NouvelleLigneVariable(KChamp) = LigneNomsVariables
                Dim ValTexte As String = TabloStat(NumLigneClic).ValeurStat(KChamp)
                Dim valResume As String = TabloStat(NumLigneClic).ValeurStat(KChamp)
                okVariableNom = False
                ' Variables recognised by RechercheVariableNom keep their raw text; all others are
                ' formatted below.
                okVariableNom = RechercheVariableNom(UCase(LigneNomsVariables))
                If okVariableNom = False Then
                    ' The text -1E+99 marks a missing value, which is shown as X.
                    If InStr(1, ValTexte, "-1E+99") > 0 Then
                        ValTexte = "X"
                    Else
                        ' For ratio variables whose upper-cased name contains DENSI or DICHT, the
                        ' stored value is replaced by its exponential.
                        If TypeStat(KChamp) = "TypeRapport" Then
                            Dim ValeurExp As Double = Val(ValTexte)
                            Dim p As Long = InStr(1, UCase(NomVarStat(KChamp)), "DENSI")
                            If p = 0 Then p = InStr(1, UCase(NomVarStat(KChamp)), "DICHT")
                            If p > 0 Then
                                Try
                                    ValeurExp = Math.Exp(ValeurExp)
                                    ValTexte = ValeurExp.ToString()
                                Catch
                                End Try
                            End If
                        End If

                        ' Commas become dots so that Val reads the decimals, and the value is
                        ' rounded to two places. A single decimal is then padded: 3.5 gives "
                        ' 3.5", with the dot at 3 and length 4, so it becomes " 3.50". Ratio
                        ' values with no decimal part get .00.
                        ValTexte = Replace(ValTexte, ",", ".")
                        Dim val1 As Double = Val(ValTexte)
                        val1 = Math.Round(val1, 2)
                        ValTexte = Str(val1)
                        Dim p3 As Long = InStr(1, ValTexte, ".")
                        If p3 = 0 Then
                            If TypeStat(KChamp) = "TypeRapport" Then ValTexte &= ".00"
                        End If
                        If Len(ValTexte) = p3 + 1 Then ValTexte &= "0"
                    End If
                End If
                ' Nominal variables keep their original text unless the value is missing.
                If [Type] = "TypeNominal" And ValTexte <> "X" Then
                    NouvelleLigneValeurs(KChamp) = valResume
                Else
                    NouvelleLigneValeurs(KChamp) = ValTexte
                End If
            Next
            ' The header row holds Iden, an optional name column from resource T0602, then the
            ' variable names. It is written only when the clipboard holds no text, so successive
            ' clicks stack value rows under one header. If other text is already there, the row is
            ' appended to it with no header.
            Dim LigneVariable As String = "Iden"
            If NomClic <> "" Then LigneVariable &= vbTab & RechercheResource("T0602")
            For K As Long = 1 To NumVarStat
                LigneVariable &= vbTab & NouvelleLigneVariable(K)
            Next
            If Clipboard.ContainsText() = False Then
                Clipboard.SetText(LigneVariable)
            End If
            LigneVariable = IdenClic
            If NomClic <> "" Then LigneVariable &= vbTab & NomClic
            For K As Long = 1 To NumVarStat
                ' Only the first dot of each value becomes a comma in the clipboard row.
                Dim ValeurCopiee As String = Replace(NouvelleLigneValeurs(K), ".", ",", 1, 1)
                LigneVariable &= vbTab & ValeurCopiee
            Next

            LigneVariable = Clipboard.GetText() & vbCrLf & LigneVariable
            Clipboard.SetText(LigneVariable)

            ' Lmax is one more than the length of the longest non-nominal value. Names are then
            ' cut or padded to 18 characters.
            Dim Lmax As Long = 0
            For k As Long = 1 To NumVarStat
                If Len(NouvelleLigneValeurs(k)) > Lmax And TypeStat(k) <> "TypeNominal" Then Lmax = Len(NouvelleLigneValeurs(k))
            Next
            Lmax += 1
            Dim LmaxNom As Long = 33 - Lmax
            For K As Long = 1 To NumVarStat
                NouvelleLigneVariable(K) = Mid(NouvelleLigneVariable(K), 1, 18)
                Dim l1 As Integer = Len(NouvelleLigneVariable(K))
                l1 = 18 - l1
                If l1 > 0 Then NouvelleLigneVariable(K) &= StrDup(l1, " ")
            Next
            For K As Long = 1 To NumVarStat
                Dim z1 As String = NouvelleLigneValeurs(K)
                Dim z2 As Long = Len(z1)
                ' Since 33 is odd, Lmax never equals LmaxNom, so one branch always runs. From Lmax
                ' 17 up, values are cut to Lmax characters, which only shortens nominal ones.
                ' Below 17, values are right-aligned in Lmax - 1 characters. Example: a longest
                ' value of " 123.45" gives Lmax 8, so " 3.50" gets two leading spaces.
                Select Case Lmax
                    Case Is > LmaxNom
                        z1 = Mid(z1, 1, Lmax)
                    Case Is < LmaxNom
                        Dim l1 As Long = (Lmax - z2 - 1)
                        If l1 > 0 Then z1 = StrDup(CInt(l1), " ") & z1
                End Select
                NouvelleLigneValeurs(K) = z1
            Next
            For K As Long = 1 To NumVarStat
                Fform1.ListBox9.Items.Add(NouvelleLigneVariable(K) & " :" & NouvelleLigneValeurs(K))
            Next
            Fform1.ListBox9.Show()  ' VOIR ci dessous Panel 49
            Fform1.Button86.Show() ' boutons copier dans le clipboard
            ' The panel's top-left corner is placed at the click point.
            Fform1.Panel49.Top = CInt(PointClic.Y)
            Fform1.Panel49.Left = CInt(PointClic.X)
            Fform1.Panel49.Show()
            Fform1.Panel49.BringToFront()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Application.DoEvents()

    End Sub

    Public Sub FermerRightClic()

        Fform1.ListBox9.Hide()
        Fform1.Button86.Hide() ' boutons copier dans le clipboard
        Fform1.Panel49.Hide()

    End Sub


End Module
