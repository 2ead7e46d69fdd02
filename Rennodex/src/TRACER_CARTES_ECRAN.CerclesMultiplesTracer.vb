' Draws a proportional-circle map of several variables and its legend. C20d_CerclesMultiplesTracer
' builds one brush per variable from the colours of the Panel63 controls and prepares a screen or
' metafile surface. It then paints the frame and dressing, and draws one circle per entry of
' CarteEnCerclesMultiples: a pie split by each variable's share or, with two variables and
' CheckBox31 checked, two facing half-discs. Next it calls the matching legend routine and copies
' the bitmap to the picture box. PinceauxChoro is shared state: it is filled by the drawing
' routine and read by the legend, and LibererPinceauxChoro must run before the array is sized
' again.
Partial Module TRACER_CARTES_ECRAN

    ''' <summary>Disposes the brushes of the previous map before PinceauxChoro is sized again.</summary>
    Friend Sub LibererPinceauxChoro()
        ' Before the first map the array has never been sized, so there is nothing to free.
        If PinceauxChoro Is Nothing Then Exit Sub
        For Each AncienPinceau In PinceauxChoro
            ' Empty slots are skipped, such as index 0, which the drawing routine never fills.
            If AncienPinceau IsNot Nothing Then AncienPinceau.Dispose()
        Next
    End Sub

    Private Sub C20d_CerclesMultiplesTracer(TypeAffichage As String)
        ' ReDim without Preserve drops the old brush references without disposing them, so they
        ' are freed first.
        LibererPinceauxChoro()
        ' The upper bound gives slots 0 to nVarEnCerclesMultiples, but only 1 to
        ' nVarEnCerclesMultiples get a brush below.
        ReDim PinceauxChoro(nVarEnCerclesMultiples)
        ReDim PinceauxChoroPost(nVarEnCerclesMultiples)
        Dim n As Long = 0
        For Each Controle As Object In Fform1.Panel63.Controls
            n += 1
            ' Only even-numbered controls supply colours: the 2nd control gives brush 1 and the
            ' 4th gives brush 2, so variable v takes the BackColor of control 2v in Panel63's
            ' collection order. PinceauxChoroPost keeps the converted colour at the same index.
            If n / 2 = CInt(n / 2) Then
                PinceauxChoro(n / 2) = New SolidBrush(Controle.backcolor)
                PinceauxChoroPost(n / 2) = CouleurSurfacesGdiToAI(PinceauxChoro(n / 2).Color)
            End If
        Next

        Dim NomFichierMetaFile As String = ""
        ' Any other TypeAffichage leaves the file name empty, as "Ecran" does.
        Select Case TypeAffichage
            Case Is = "MetaFile" : NomFichierMetaFile = FichierMetaFile()
            Case Is = "Ecran" : NomFichierMetaFile = ""
        End Select

        DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, NomFichierMetaFile)

        ' The frame and dressing are painted before the circles, so the circles lie over them.
        C0_CadreTracer()
        C0_HabillageTracer(TypeAffichage)

        Dim nCercleMultiple As Long = UBound(CarteEnCerclesMultiples)
        CerclesGestionOptions()

        ' The loop runs from the highest index down to 1, so lower-indexed circles are painted
        ' last and cover higher-indexed ones where they overlap. Element 0 is not drawn.
        For p As Long = nCercleMultiple To 1 Step -1
            With CarteEnCerclesMultiples(p)
                Dim DiametreCercle As Integer, RayonCercle As Integer, Angle As Integer
                Dim PointX As Integer, PointY As Integer, AngleBalaie As Integer

                ' In VB.NET one As clause types every name in the Dim, so all four are Integer and
                ' the doubled radius is rounded when it is assigned.
                Dim DiametreCercle1, RayonCercle1, PointX1, PointY1 As Integer
                Dim DiametreCercle2, RayonCercle2, PointX2, PointY2 As Integer

                If Fform1.CheckBox31.Checked = True And nVarEnCerclesMultiples = 2 Then

                    DiametreCercle1 = .RayonCercleEcran(1) * 2
                    ' The diameter is forced to be even so that the radius is whole and both
                    ' halves share one centre. Example: radius 7.3 gives 14.6, which is stored as
                    ' 15; 15 is odd, so it becomes 16, with radius 8 and the corner at the centre
                    ' minus 8.
                    If DiametreCercle1 / 2 <> CInt(DiametreCercle1 / 2) Then DiametreCercle1 = DiametreCercle1 + 1
                    RayonCercle1 = DiametreCercle1 / 2
                    PointY1 = CLng(Int(.CoordCercleEcran.Y) - RayonCercle1)
                    PointX1 = CLng(Int(.CoordCercleEcran.X) - RayonCercle1)

                    DiametreCercle2 = .RayonCercleEcran(2) * 2
                    If DiametreCercle2 / 2 <> CInt(DiametreCercle2 / 2) Then DiametreCercle2 = DiametreCercle2 + 1
                    RayonCercle2 = DiametreCercle2 / 2
                    PointY2 = CLng(Int(.CoordCercleEcran.Y) - RayonCercle2)
                    PointX2 = CLng(Int(.CoordCercleEcran.X) - RayonCercle2)

                    ' A drawing exception is swallowed, so a failing half-disc is left out and the
                    ' loop goes on to the next circle.
                    Try
                        If DiametreCercle1 > 0 Then
                            ' GDI+ angles run clockwise from the 3 o'clock direction. The sweep
                            ' from 0 to 180 is therefore the lower half, for variable 1, and the
                            ' sweep from 180 to 360 is the upper half, for variable 2, each at its
                            ' own radius.
                            AffichageCarte.FillPie(PinceauxChoro(1), PointX1, PointY1, DiametreCercle1, DiametreCercle1, 0, 180)
                            AffichageCarte.DrawArc(Pens.Black, PointX1, PointY1, DiametreCercle1, DiametreCercle1, 0, 180)
                        End If

                        If DiametreCercle2 > 0 Then
                            AffichageCarte.FillPie(PinceauxChoro(2), PointX2, PointY2, DiametreCercle2, DiametreCercle2, 180, 180)
                            AffichageCarte.DrawArc(Pens.Black, PointX2, PointY2, DiametreCercle2, DiametreCercle2, 180, 180)
                        End If
                    Catch
                    End Try

                Else

                    PointY = CInt(.CoordCercleEcran.Y - .RayonCercleEcran(1))
                    PointX = CInt(.CoordCercleEcran.X - .RayonCercleEcran(1))
                    DiametreCercle = CLng(.RayonCercleEcran(1) * 2)
                    AngleBalaie = 0
                    Angle = 0
                    .AnglesCercles(0) = 0

                    For v As Long = 1 To nVarEnCerclesMultiples
                        ' When the total is zero or negative, every angle is 0 and no sector is
                        ' drawn.
                        If .EffectifTotal <= 0 Then
                            Angle = 0
                        Else
                            ' Each sector is the variable's share of EffectifTotal, rounded to
                            ' whole degrees. Example: a total of 30 with values 10 and 20 gives
                            ' 120 and 240, and AnglesCercles becomes 0, 120, 360.
                            Angle = CInt(360 / .EffectifTotal * .ValeurStatCercle(v))
                        End If
                        .AnglesCercles(v) = .AnglesCercles(v - 1) + Angle
                        ' A zero-degree sector draws nothing and does not advance AngleBalaie, so
                        ' the next sector starts at the same place.
                        If Angle <> 0 Then
                            Try
                                If DiametreCercle > 0 Then
                                    AffichageCarte.FillPie(PinceauxChoro(v), PointX, PointY, DiametreCercle, DiametreCercle, AngleBalaie, Angle)
                                    AffichageCarte.DrawPie(Pens.Black, PointX, PointY, DiametreCercle, DiametreCercle, AngleBalaie, Angle)
                                End If
                            Catch
                            End Try
                            AngleBalaie = AngleBalaie + Angle
                        End If
                    Next
                    ' The last cumulative angle is set to exactly 360, so rounding of the
                    ' whole-degree sectors cannot leave it short or over, even when nothing was
                    ' drawn.
                    .AnglesCercles(nVarEnCerclesMultiples) = 360.0#
                End If
            End With
        Next


        ' The legend is chosen by the same condition that chose the drawing mode above.
        If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked = True Then
            C20e_CerclesAffrontesLegende(0, 0, TypeAffichage)
        Else
            C20e_CerclesMultiplesLegende(0, 0, TypeAffichage)
        End If

        ' The bitmap is copied only after the circles and legend are finished, and the metafile is
        ' released only after that.
        TransfererGraphicsVersPictureBox(CarteBitmap)

        LibererFichierMetafile(MetaFichier)

        ' Lets pending window messages run so that the new map shows at once.
        Application.DoEvents()

    End Sub

    Private Sub C20e_CerclesMultiplesLegende(ByRef LastX As Integer, ByRef LastY As Integer, _
                                         TypeAffichage As String)

        Dim TailleTexteTitre As Long = 11, TailleTexteLegende As Long = 9

        Dim ArialTitre As New Font("Arial", TailleTexteTitre, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim ArialLegende As New Font("Arial", TailleTexteLegende, FontStyle.Regular, GraphicsUnit.Pixel)
        ' The pen starts black and is then set to white, giving white outlines on the black
        ' reference circles. It is drawn thinner for metafile output than for the screen.
        Dim StylePinceau As Pen = New Pen(System.Drawing.Color.Black)
        StylePinceau.Color = Color.White
        Select Case TypeAffichage
            Case Is = "MetaFile" : StylePinceau.Width = 0.3
            Case Is = "Ecran" : StylePinceau.Width = 1
        End Select

        Dim TailleBloc, EcartBlocs As Double
        Dim EcartX, EcartY As Double
        Dim OrigineX, OrigineY As Integer
        Dim BlocX, BlocY As Integer

        Dim LargeurUtile As Integer = CInt((Fform1.Width) * 0.5)

        TailleBloc = LargeurUtile / 100 * 4

        EcartBlocs = (TailleBloc / 3 * 2)

        ' The legend is placed at 55% of the form width, 15 pixels from the top.
        OrigineX = CInt(Fform1.Width * 0.55)
        OrigineY = 15

        BlocX = OrigineX
        BlocY = OrigineY

        If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked = True Then
            ' ListBox4 is zero-based while variables are one-based, hence the -1.
            AffichageCarte.DrawString(Fform1.ListBox4.SelectedItems(VariableMaximorum - 1), ArialTitre, Brushes.Black, BlocX, BlocY)
        Else
            AffichageCarte.DrawString(RechercheResource("T0512"), ArialTitre, Brushes.Black, BlocX, BlocY)
        End If

        BlocY = BlocY + 20

        Dim n As Long
        Dim RayonCerclePlusGros As Double
        Dim vrStatMax As Double
        Dim W As Object

        If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked = True Then
            ' The last element is the reference. Its radius fixes the common horizontal centre,
            ' and the width of its rounded value sets the column where every value is
            ' right-aligned.
            n = UBound(CarteEnCerclesMultiples)
            RayonCerclePlusGros = CarteEnCerclesMultiples(n).RayonCercleEcran(VariableMaximorum)
            vrStatMax = Math.Round(CarteEnCerclesMultiples(n).ValeurStatCercle(VariableMaximorum), 0)
            W = AffichageCarte.MeasureString(RTrim(Str(vrStatMax)), ArialLegende)
        Else
            n = UBound(CarteEnCerclesMultiples)
            RayonCerclePlusGros = CarteEnCerclesMultiples(n).RayonCercleEcran(1)
            vrStatMax = Math.Round(CarteEnCerclesMultiples(n).EffectifTotal, 0)
            W = AffichageCarte.MeasureString(RTrim(Str(vrStatMax)), ArialLegende)
        End If

        BlocY = CInt(BlocY + RayonCerclePlusGros)

        ' Example: BlocX 550, radius 20 and a text width of 30 give 550 + 40 + 2 + 30 = 622.
        Dim LargeurMaxBloc = CInt(BlocX + RayonCerclePlusGros * 2 + 2)

        LargeurMaxBloc = LargeurMaxBloc + W.width

        Dim IndexLayer As Integer = 0

        Dim IdentCercle As String = ""


        ' Each of the six slots uses three consecutive Panel7 controls starting at 3v. The first
        ' holds the check state and receives the value, the second's value selects the circle, and
        ' the third receives the label.
        For v As Long = 0 To 5

            Select Case v
                Case Is = 0 : IndexLayer = 0
                Case Is = 1 : IndexLayer = 3
                Case Is = 2 : IndexLayer = 6
                Case Is = 3 : IndexLayer = 9
                Case Is = 4 : IndexLayer = 12
                Case Is = 5 : IndexLayer = 15
            End Select

            ' Val turns a non-numeric value into 0, which selects element 0.
            Dim PositionCercle As Long = CLng(Val(CObj(Fform1.Panel7.Controls(IndexLayer + 1)).value))


            With CarteEnCerclesMultiples(PositionCercle)

                If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked Then
                    vrStatMax = Math.Round(.ValeurStatCercle(VariableMaximorum), 0)
                Else
                    vrStatMax = Math.Round(.EffectifTotal, 0)
                End If
                ' The controls and LegendeCarteCercle are filled for all six slots, checked or
                ' not; only the drawing depends on the check state.
                Fform1.Panel7.Controls(IndexLayer).text = vrStatMax

                IdentCercle = .IdenCercle
                ' The colon joining the identifier and the name is turned into a space in the
                ' drawn text further down.
                If .NomCercle <> "" Then IdentCercle = IdentCercle & ":" & .NomCercle
                Fform1.Panel7.Controls(IndexLayer + 2).text = IdentCercle

                If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked Then
                    LegendeCarteCercle(v).RayonCercleAI = .RayonCercleAI(VariableMaximorum)
                Else
                    LegendeCarteCercle(v).RayonCercleAI = .RayonCercleAI(1)
                End If

                LegendeCarteCercle(v).ValeurStatCercleSignee = vrStatMax
                LegendeCarteCercle(v).PositionCercle = PositionCercle
                LegendeCarteCercle(v).NomCercle = IdentCercle

                Dim RayonCerclelocal As Double
                If nVarEnCerclesMultiples = 2 And Fform1.CheckBox31.Checked = True Then
                    RayonCerclelocal = .RayonCercleEcran(VariableMaximorum)
                Else
                    RayonCerclelocal = .RayonCercleEcran(1)
                End If

                If CObj(Fform1.Panel7.Controls(IndexLayer)).checkstate = CheckState.Checked Then

                    ' The centre of each checked circle lands on the bottom edge of the previous
                    ' one. Example: BlocY 55 with radius 20 draws from 35 to 75 and leaves BlocY
                    ' at 75; a next radius of 10 draws from 65 to 85, centred on 75.
                    BlocY = BlocY - RayonCerclelocal
                    Dim HautCercle As Integer = BlocY
                    ' Every circle shares the horizontal centre BlocX + RayonCerclePlusGros.
                    Dim GaucheCercle As Integer = CInt(BlocX + RayonCerclePlusGros - RayonCerclelocal)
                    Dim DiametreCercle As Integer = RayonCerclelocal * 2
                    AffichageCarte.FillEllipse(Brushes.Black, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)
                    AffichageCarte.DrawEllipse(StylePinceau, GaucheCercle, HautCercle, DiametreCercle, DiametreCercle)

                    W = AffichageCarte.MeasureString(RTrim(Str(vrStatMax)), ArialLegende)
                    ' The value ends at LargeurMaxBloc, and the bracketed label starts 2 pixels to
                    ' its right.
                    Dim X As Integer = LargeurMaxBloc - W.width
                    Dim T1 As String = Str(vrStatMax)
                    AffichageCarte.DrawString(T1, ArialLegende, Brushes.Black, X, BlocY)

                    IdentCercle = Replace(IdentCercle, ":", " ")
                    T1 = " [" & IdentCercle & "]"
                    AffichageCarte.DrawString(T1, ArialLegende, Brushes.Black, LargeurMaxBloc + 2, BlocY)

                    BlocY = BlocY + DiametreCercle

                End If
            End With
        Next

        Fform1.Panel7.Show()

        ' Example: a form width of 1000 gives LargeurUtile 500, TailleBloc 20, EcartBlocs 8,
        ' EcartX 4 and EcartY 5.6, with labels at BlocX + 24.
        TailleBloc = LargeurUtile / 100 * 4
        EcartBlocs = TailleBloc / 5 * 2

        EcartX = EcartBlocs * 0.5
        EcartY = EcartBlocs * 0.7
        Dim PositionX As Integer = CInt(BlocX + (TailleBloc * 1.2))

        For v As Long = 1 To nVarEnCerclesMultiples

            BlocY = BlocY + EcartY

            ' Label v-1 of ListBox4 sits beside a swatch of PinceauxChoro(v), so the list order
            ' and the brush order must agree.
            Dim T1 As String = CStr(Fform1.ListBox4.SelectedItems(v - 1))
            AffichageCarte.DrawString(T1, ArialLegende, Brushes.Black, PositionX, CInt(BlocY + (EcartBlocs - 5) + 1))
            BlocY = CInt(BlocY + EcartX)

            AffichageCarte.FillRectangle(PinceauxChoro(v), New Rectangle(BlocX, BlocY, CInt(TailleBloc), CInt(EcartBlocs)))
            AffichageCarte.DrawRectangle(Pens.Black, New Rectangle(BlocX, BlocY, CInt(TailleBloc), CInt(EcartBlocs)))

            BlocY = CInt(BlocY + EcartY)

        Next

        ' Only the fonts and pen created here are disposed; the shared Brushes and Pens objects
        ' are left alone.
        ArialTitre.Dispose()
        ArialLegende.Dispose()
        StylePinceau.Dispose()


    End Sub

End Module
