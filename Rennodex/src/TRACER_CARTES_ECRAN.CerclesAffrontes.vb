' Draws the legend for the multiple-circle map, shows a circle's details in the window caption
' when the pointer is near its centre, and resets the main form when the mapping button is
' pressed. The legend routine reads circle numbers from groups of controls in Panel7, writes each
' circle's value and label back into them and fills LegendeCarteCercle. It then draws half
' circles, lower or upper depending on VariableMaximorum, and adds two colour swatches for the
' first two selected variables. Drawing and hit-testing both read the shared
' CarteEnCerclesMultiples array, so it must be filled before either runs. The legend also needs
' AffichageCarte, the ListBox4 selections and PinceauxChoro to be ready.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Module TRACER_CARTES_ECRAN

    '========== C20e CARTES EN CERCLES MULTIPLES  ================
    '------- Légende pour carte en cercles multiples
    Private Sub C20e_CerclesAffrontesLegende(ByRef LastX As Integer, ByRef LastY As Integer, ByVal TypeAffichage As String)

        'Déclarations
        Dim GROS, Petit As Long
        ' Font sizes are in points: 11 for the title and 9 for values and names.
        GROS = 11 : Petit = 9

        Dim PoliceCarte As New Font("Arial", GROS, FontStyle.Bold, GraphicsUnit.Point)
        Dim PoliceTexte As New Font("Arial", Petit, FontStyle.Regular, GraphicsUnit.Point)

        Dim Crayon As Pen = New Pen(Color.White)
        Select Case TypeAffichage
            Case "MetaFile" : Crayon.Width = 0.3
            Case "Ecran" : Crayon.Width = 1
        End Select

        ' Example: a form 1000 wide gives LargeurLegende 500 and LargeurCarre 20.
        Dim LargeurLegende As Integer = CInt(Fform1.Width * 0.5)
        Dim HauteurLegende As Integer = Fform1.Height - 130
        Dim LargeurCarre As Double = (LargeurLegende / 100.0) * 4
        Dim HauteurCarre As Double = LargeurCarre / 3.0 * 2

        Dim XPosiLegende As Integer, YposiLegende As Integer
        ' The legend starts at 55% of the form width, 15 pixels from the top. Its title is the
        ' ListBox4 selection for the current variable, at index VariableMaximorum - 1.
        XPosiLegende = CInt(Fform1.Width * 0.55)
        YposiLegende = 15
        AffichageCarte.DrawString(Fform1.ListBox4.SelectedItems(VariableMaximorum - 1), PoliceCarte, Brushes.Black, XPosiLegende, YposiLegende)
        YposiLegende += 20
        ' The last element of CarteEnCerclesMultiples is the reference. Its radius fixes the
        ' shared centre column and, with the width of its rounded value, where the value column
        ' ends.
        Dim DernierCercle As Long = UBound(CarteEnCerclesMultiples)
        Dim LeRayon As Double = CarteEnCerclesMultiples(DernierCercle).RayonCercleEcran(VariableMaximorum)
        Dim LaValeur As Double = Math.Round(CarteEnCerclesMultiples(DernierCercle).ValeurStatCercle(VariableMaximorum), 0)
        Dim TailleTexte As Object = AffichageCarte.MeasureString(RTrim(Str(LaValeur)), PoliceTexte)
        ' Only variables 1 and 2 shift the first row. Variable 2 moves down by the reference
        ' radius, rounded because YposiLegende is an Integer.
        Select Case VariableMaximorum
            Case 1 : YposiLegende += 10
            Case 2 : YposiLegende += LeRayon
        End Select
        ' Values are right-aligned on XposiValeurs. Example: XPosiLegende 550, LeRayon 12 and a
        ' value 40 pixels wide give 550 + 24 + 2 + 40 = 616.
        Dim XposiValeurs As Integer = CInt(XPosiLegende + (LeRayon * 2) + 2)
        XposiValeurs += TailleTexte.width()
        Dim KGeneral As Integer = 0
        Dim NomNumerique As String = ""
        ' There are six legend rows. Row i uses three consecutive Panel7 controls starting at
        ' KGeneral = 3 * i, so row 2 uses controls 6, 7 and 8.
        For i As Long = 0 To 5
            Select Case i
                Case 0 : KGeneral = 0
                Case 1 : KGeneral = 3
                Case 2 : KGeneral = 6
                Case 3 : KGeneral = 9
                Case 4 : KGeneral = 12
                Case 5 : KGeneral = 15
            End Select
            ' The middle control of the group holds the circle number. A non-numeric value gives 0
            ' through Val, so element 0 is used.
            Dim enCours As Object = Fform1.Panel7.Controls(KGeneral + 1)
            Dim LeNumeroCercle As Long = CLng(Val(enCours.value))   ' 1= valeur par défaut, ListeCercleMultiple
            With CarteEnCerclesMultiples(LeNumeroCercle)
                ' The first control receives the rounded value, and its check state decides
                ' whether the row is drawn. The third control receives the label Iden or Iden:Nom.
                enCours = Fform1.Panel7.Controls(KGeneral)
                LaValeur = Math.Round(.ValeurStatCercle(VariableMaximorum), 0)
                enCours.text = LaValeur
                enCours = Fform1.Panel7.Controls(KGeneral + 2)
                NomNumerique = .IdenCercle
                If .NomCercle <> "" Then NomNumerique &= ":" & .NomCercle
                enCours.text = NomNumerique
                ' LegendeCarteCercle is filled for every row, whether or not the row is checked.
                LegendeCarteCercle(i).RayonCercleAI = .RayonCercleAI(VariableMaximorum)
                LegendeCarteCercle(i).ValeurStatCercleSignee = LaValeur
                LegendeCarteCercle(i).PositionCercle = LeNumeroCercle
                LegendeCarteCercle(i).NomCercle = NomNumerique
                Dim LeRayonEf As Double = .RayonCercleEcran(VariableMaximorum)
                enCours = Fform1.Panel7.Controls(KGeneral)
                If enCours.checkstate = CheckState.Checked Then
                    Dim DiamCompa, DemiDiamCompa As Integer
                    Select Case VariableMaximorum
                        Case 1
                            ' The diameter is made even so that half of it is an exact integer.
                            ' Example: radius 4.3 gives CInt(8.6) = 9. Then 9 / 2 = 4.5 differs
                            ' from CInt(4.5) = 4 under banker's rounding, so the diameter becomes
                            ' 10 and its half 5.
                            DiamCompa = CInt(LeRayonEf * 2)
                            Dim DCompa As Double = DiamCompa / 2 : Dim DCompa1 As Integer = CInt(DiamCompa / 2)
                            If DCompa <> DCompa1 Then DiamCompa += 1
                            DemiDiamCompa = CInt((DiamCompa / 2))
                            ' Moving up by half the diameter puts the circle's centre on the row's
                            ' former Y. The left edge puts every centre at XPosiLegende + LeRayon,
                            ' so circles of different sizes share one vertical axis.
                            YposiLegende -= DemiDiamCompa
                            Dim HautDemiCercle As Integer = YposiLegende
                            Dim GaucheDemiCercle As Integer = CInt(XPosiLegende - DemiDiamCompa + LeRayon)
                            Try
                                ' GDI+ angles run clockwise from the positive x axis with y
                                ' pointing down, so 0 to 180 is the lower half. Variable 2 below
                                ' draws 180 to 360, the upper half. Drawing errors are ignored and
                                ' the row still advances.
                                AffichageCarte.FillPie(Brushes.Black, GaucheDemiCercle, HautDemiCercle, DiamCompa, DiamCompa, 0, 180)
                                AffichageCarte.DrawArc(Pens.White, GaucheDemiCercle, HautDemiCercle, DiamCompa, DiamCompa, 0, 180)
                            Catch
                            End Try
                        Case 2
                            DiamCompa = CInt(LeRayonEf * 2)
                            Dim DCompa As Double = DiamCompa / 2 : Dim DCompa1 As Integer = CInt(DiamCompa / 2)
                            If DCompa <> DCompa1 Then DiamCompa += 1
                            DemiDiamCompa = CInt((DiamCompa / 2))
                            YposiLegende -= DemiDiamCompa
                            Dim HautDemiCercle As Integer = YposiLegende
                            Dim GaucheDemiCercle As Integer = CInt(XPosiLegende - DemiDiamCompa + LeRayon)
                            Try
                                AffichageCarte.FillPie(Brushes.Black, GaucheDemiCercle, HautDemiCercle, DiamCompa, DiamCompa, 180, 180)
                                AffichageCarte.DrawArc(Pens.White, GaucheDemiCercle, HautDemiCercle, DiamCompa, DiamCompa, 180, 180)
                            Catch
                            End Try
                    End Select
                    If enCours.checkstate = CheckState.Checked Then
                        ' The value is drawn right-aligned, ending at XposiValeurs. The name, with
                        ' its colon turned into a space, is drawn in brackets just to its right.
                        TailleTexte = AffichageCarte.MeasureString(RTrim(Str(LaValeur)), PoliceTexte)
                        Dim XTexte As Integer = CInt(XposiValeurs - TailleTexte.width())
                        Dim TexteLegende As String
                        Select Case VariableMaximorum
                            Case 1
                                TexteLegende = Str(LaValeur)
                                ' For the lower half the text sits 1.2 half-diameters below the
                                ' top edge. The next row then starts DiamCompa + 2 below that
                                ' edge. Example: Y 100 and diameter 10 put the circle top at 95
                                ' and the next row at 107.
                                AffichageCarte.DrawString(TexteLegende, PoliceTexte, Brushes.Black, XTexte, CInt(YposiLegende + (DemiDiamCompa * 1.2)))
                                NomNumerique = Replace(NomNumerique, ":", " ")
                                TexteLegende = " [" & NomNumerique & "]"
                                AffichageCarte.DrawString(TexteLegende, PoliceTexte, Brushes.Black, CInt(XposiValeurs + 2), CInt(YposiLegende + (DemiDiamCompa * 1.2)))
                                YposiLegende += (DiamCompa + 2)
                            Case 2
                                TexteLegende = Str(LaValeur)
                                ' For the upper half the text sits higher, 0.3 half-diameters
                                ' below the top edge. The row advances by 0.9 of the diameter plus
                                ' 2, rounded: with Y 100 and diameter 10 the next row starts at
                                ' 106.
                                AffichageCarte.DrawString(TexteLegende, PoliceTexte, Brushes.Black, XTexte, CInt(YposiLegende + (DemiDiamCompa * 0.3)))
                                NomNumerique = Replace(NomNumerique, ":", " ")
                                TexteLegende = " [" & NomNumerique & "]"
                                AffichageCarte.DrawString(TexteLegende, PoliceTexte, Brushes.Black, CInt(XposiValeurs + 2), CInt(YposiLegende + (DemiDiamCompa * 0.3)))
                                YposiLegende = CInt(YposiLegende + DiamCompa * 0.9 + 2)
                        End Select
                    End If
                End If
            End With
        Next i
        Fform1.Panel7.Show()
        ' --- REPRESENTE EN BAS LES COULEUR DE LA VARIABLE CHOROPLETHE
        LargeurCarre = (LargeurLegende / 100.0) * 4.0
        ' Swatch height is 2/5 of LargeurCarre. Example: LargeurCarre 20 gives HauteurCarre 8, Ye 4
        ' and Mi 5.6.
        ' YposiLegende is an Integer, so each Double step is rounded as it is added.
        HauteurCarre = LargeurCarre / 5 * 2
        Dim Ye As Double = HauteurCarre * 0.5
        Dim Mi As Double = HauteurCarre * 0.7
        ' Swatch labels start 1.2 swatch widths right of the legend's left edge, which is 24
        ' pixels when LargeurCarre is 20.
        Dim XposiLegendeChoro As Integer = CInt(XPosiLegende + (LargeurCarre * 1.2))
        ' There is one swatch per variable, using the first two ListBox4 selections and
        ' PinceauxChoro(1) and (2). Each row advances by Mi, Ye and Mi, each rounded on its own: 6
        ' + 4 + 6 = 16 pixels in the example above.
        For i As Long = 1 To 2
            YposiLegende += Mi
            Dim ValeurChoro As String = Fform1.ListBox4.SelectedItems(i - 1)
            ' The label top is placed HauteurCarre - 4 below the current Y, and the swatch top
            ' lands Ye below it. With HauteurCarre 8 both offsets are 4, so label and swatch line
            ' up.
            AffichageCarte.DrawString(ValeurChoro, PoliceTexte, Brushes.Black, XposiLegendeChoro, CInt(YposiLegende + (HauteurCarre - 5) + 1))
            YposiLegende += Ye
            Select Case i
                Case 1
                    AffichageCarte.FillRectangle(PinceauxChoro(1), New Rectangle(XPosiLegende, YposiLegende, CInt(LargeurCarre), CInt(HauteurCarre)))
                Case 2
                    AffichageCarte.FillRectangle(PinceauxChoro(2), New Rectangle(XPosiLegende, YposiLegende, CInt(LargeurCarre), CInt(HauteurCarre)))
            End Select
            AffichageCarte.DrawRectangle(Pens.Black, New Rectangle(XPosiLegende, YposiLegende, CInt(LargeurCarre), CInt(HauteurCarre)))
            YposiLegende += Mi
        Next
        PoliceCarte.Dispose()
        PoliceTexte.Dispose()
        Crayon.Dispose()
    End Sub

    Private Sub DeplacerSourisSurCarteCercleMultiple(ByVal PointClic As Drawing.PointF)

        ' Nothing can be tested until the circle array exists.
        If CarteEnCerclesMultiples Is Nothing Then Exit Sub
        Dim DernierCercle As Long = UBound(CarteEnCerclesMultiples)
        Dim Marge As Long = 3
        Dim j As Long
        ' Element 0 is skipped. A circle is hit when its screen centre lies within 3 pixels of the
        ' pointer on both axes. The first hit in array order sets the caption and ends the search.
        For k As Long = 1 To DernierCercle
            With CarteEnCerclesMultiples(k)
                If PointClic.X - Marge <= .CoordCercleEcran.X And PointClic.X + Marge >= .CoordCercleEcran.X _
                    And PointClic.Y - Marge <= .CoordCercleEcran.Y And PointClic.Y + Marge >= .CoordCercleEcran.Y Then
                    ' SCANNER AI DU CENTRE PUIS AFFICHAGE PANNEAU
                    Dim TexteTitre As String = .IdenCercle
                    If .NomCercle <> "" Then TexteTitre &= " " & .NomCercle

                    If Fform1.CheckBox31.Checked = False Then
                        TexteTitre &= " [" & RechercheResource("T0512") & " = "
                        Dim val As Double = Math.Round(.ValeurStatCercle(j), 2)
                        ' The value -10^99 marks a missing value and is shown with the T0283
                        ' resource text. Otherwise EffectifTotal is shown, rounded to one decimal.
                        If val = -10 ^ 99 Then
                            TexteTitre &= RechercheResource("T0283") & "]"
                        Else
                            val = Math.Round(.EffectifTotal, 1)
                            TexteTitre &= Str(val) & "] "
                        End If
                    End If

                    ' Each variable adds one bracketed entry, named from the matching ListBox4
                    ' selection.
                    For j = 1 To nVarEnCerclesMultiples
                        Dim KVarChoro As String = Fform1.ListBox4.SelectedItems(j - 1)
                        TexteTitre &= " [" & KVarChoro & "="
                        Dim val As Double = Math.Round(.ValeurStatCercle(j), 2)
                        If val = -10 ^ 99 Then
                            TexteTitre &= RechercheResource("T0283") & "]"
                        Else
                            ' The percentage is taken of EffectifTotal, and Mid(..., 2) drops the
                            ' leading space that Str gives non-negative numbers. Example: 25 of
                            ' 200 gives " 12.5" and then 12.5%. With CheckBox31 checked, only the
                            ' raw value is shown, and the total is left out as above.
                            Dim Pourcentage As Double = Math.Round((val / .EffectifTotal) * 100, 1)
                            If Fform1.CheckBox31.Checked = False Then
                                TexteTitre &= Str(val) & " {" & Mid(Str(Pourcentage), 2) & "%}] "
                            Else
                                TexteTitre &= Str(val) & "] "
                            End If
                        End If
                    Next j

                    Fform1.Text = TexteTitre
                    Exit Sub
                End If

            End With
        Next k

        ' With no circle under the pointer, the caption returns to the program name. DoEvents lets
        ' the caption repaint while the mouse moves.
        Fform1.Text = "Rennodex"
        Application.DoEvents()

    End Sub

    Public Sub ClicSurBoutonCarto()

        ' Discretisation type 6 is switched back to type 1 with six classes labelled [Q6] before
        ' entering map mode, and its button background is refreshed.
        If TypeDiscret = 6 Then
            Nclas = 6
            TypeDiscret = 1
            NomDiscret = "[Q6]"
            GererFondBoutonDiscret(1)
        End If

        ' The exploration and triangular diagram windows are closed and their flags cleared.
        ' Selections and the statistics panel are then emptied so that no previous map stays
        ' selected.
        ExploFermerFenetres()

        YaExplo = False
        YaGraphBivarExplo = False
        Form3.Hide()

        YaDiagTriExplo = False
        Form4.Hide()

        DialoguesEffacerTout()      ' Ferme aussi diagrammes triangulaires

        TypeCarteEnCours = ""
        ControleBoutonPresser = 1
        Fform1.ListBox1.ClearSelected()
        Fform1.ListBox4.ClearSelected()
        Fform1.GroupBox9.Show() ' Tableaux variables
        Fform1.ListBox1.Show() ' Tableaux variables
        Fform1.Label1.Show() ' Tableaux variables
        Fform1.Panel1.Controls.Clear() ' Panneau de statistiques
        Fform1.CheckBox18.Checked = False ' Case a cocher tableau stat
        Fform1.Button1.Enabled = False ' bouton pour discretiser
        Fform1.Button12.Enabled = True  ' bouton pour discretiser
        YaExplo = False
        ' The right-click data panel is closed and the variable list is rebuilt.
        FermerRightClic()
        StatListerVariables()
        Application.DoEvents()
    End Sub

End Module
