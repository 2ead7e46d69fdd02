' Supports the exploration view: it numbers and creates the nominal exploration variable, fills
' the bivariate graph's variable lists, prepares its drawing surface and works out axis ticks.
' NumeroExploration supplies the number that ExploInitialiser puts in the new variable's name.
' GraphBivarExploListerVariables fills RangVariablesGraphiqueBivarie, which maps list positions to
' variable ranks. GraphBivarExploDefinirEspaceGraphique leaves the drawing target in
' AffichageGraphBivarExplo, which is either the bitmap or a metafile. GraphBivarExploMinMax widens
' a caller-seeded range, and GraphBivarExploGraduations fills a 1-based array of tick positions.
Partial Module EXPLO
    ''' <summary>
    ''' Returns one more than the highest number found after "n°" in ListBox1 entries that contain
    ''' the T0374 text followed by " n°", or 1 when there are none; entries n°1 and n°3 give 4.
    ''' </summary>
    Private Function NumeroExploration() As Long
        Dim Numero As Long = 0
        Dim NumMax As Long = 0

        For i As Long = 0 To Fform1.ListBox1.Items.Count - 1
            Dim Ligne As String = Fform1.ListBox1.Items.Item(i)
            Dim n As Long
            n = InStr(1, Ligne, RechercheResource("T0374") & " n°")
            If n > 0 Then
                ' The first "n°" anywhere in the entry is used, not necessarily the one after the
                ' T0374 text.
                n = InStr(1, Ligne, "n°")
                Dim txt As String = Mid(Ligne, n)
                ' Requires at least one character after "n°" before parsing it.
                If n > 0 And Len(txt) > 2 Then
                    Numero = CLng(Mid(Ligne, n + 2))
                    NumMax = Math.Max(NumMax, Numero)
                End If
            End If
        Next

        If NumMax = 0 Then
            NumMax = 1
        Else
            NumMax += 1
        End If
        Numero = NumMax

        Return Numero
    End Function

    '---------------------------------------------------------------------
    Sub GraphBivarExploListerVariables()
        Form3.ListBox3.Items.Clear()
        Form3.ListBox4.Items.Clear()
        Dim nVar As Long = 0

        For i As Long = 1 To NumVarStat
            Dim Nom As String = NomVarStat(i)
            Dim pj As Long = InStr(1, UCase(Nom), "_N_")
            ' InStr gives the first "_N_"; it equals Len-2 only when the name ends there, e.g.
            ' "AGE_N_" (pj 4, length 6), so such names are skipped. A two-character name without
            ' "_N_" also gives 0 = 0 and is skipped.
            If pj <> Len(Nom) - 2 Then
                Form3.ListBox3.Items.Add(NomVarStatSansType(i))
                Form3.ListBox4.Items.Add(NomVarStatSansType(i))
                nVar += 1
                ' Element k holds the rank for list index k-1 in both ListBox3 and ListBox4;
                ' element 0 is unused.
                ReDim Preserve RangVariablesGraphiqueBivarie(nVar)
                RangVariablesGraphiqueBivarie(nVar) = i
            End If
        Next i

        ' The colouring list, as the triangular diagram's (GraphBivarExploColorierAvecVariableNominale
        ' reads the same ranks).
        ListerVariablesColoriageExplo(Form3.ListBox5)

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Starts an exploration (bivariate graph, triangular diagram and the SQL panel Panel48, which
    ''' ExploFermerFenetres closes with them): the exploration colours go in a new nominal variable
    ''' "Exploration n°N", every unit "000", taken as the colour variable and mapped; the identifiers
    ''' are sorted for MettreAJourVariableExplo, the colour selectors shown, and the SQL base built on
    ''' the variables before it.
    ''' </summary>
    Sub ExploInitialiser()
        ' Units are read from index 1 to UBound, so element 0 of TabloStat is skipped.
        Dim n As Long = UBound(TabloStat)
        Dim Iden(n), Valeurs(n) As String
        Dim Nom As String = RechercheResource("T0374") & " n°" & NumeroExploration()
        Dim ErreurCode As Long
        Dim TexteErreur As String = ""

        For i As Long = 1 To n
            Iden(i) = TabloStat(i).Iden
            Valeurs(i) = "000"
        Next i
        AjouterVariableCalculee(Nom, "TypeNominal", Iden, Valeurs, n)
        StatListerVariables()
        Fform1.ListBox1.SelectedItem = Nom
        TrierIdentifiantsDonnees()
        TrierIdentifiantsCalqueEnCours()
        AfficherCouleursExplo()
        ' The map is redrawn as a nominal choropleth only when a surface layer is set.
        If CalqueCarteSurface > 0 Then
            TypeCarteEnCours = "Choro_VariableNominale"
            DistribuerCartes("Ecran", 1)
        End If
        SelecteursAfficherCouleurExplo()

        Fform1.ComboBox4.Items.Clear()
        ConstruireBDD(ErreurCode, TexteErreur)
        ' The colour combo is filled only the first time, while it is still empty.
        If Fform1.ComboBox7.Items.Count = 0 Then InitialiserComboCouleurs()
        SqlAfficher_1()
        Fform1.Panel48.Show()
    End Sub
    '---------------------------------------------------------------------
    Private Sub GraphBivarExploMinMax(ByVal Tableau() As Double, ByVal nPts As Long, ByRef Minimum As Double, ByRef Maximum As Double)
        Dim valeur As Double

        For j As Long = 1 To nPts
            valeur = Tableau(j)
            If valeur <> -1.0E+99 Then
                Minimum = Math.Min(valeur, Minimum)
                Maximum = Math.Max(valeur, Maximum)
            End If
        Next j
    End Sub

    '-------------------------------------------------------------------------------
    Sub GraphBivarExploDefinirEspaceGraphique(ByVal FichierGraphBivarExplo As String)

        Try
            Dim LargeurGraph As Integer = Form3.Width
            Dim HauteurGraph As Integer = Form3.Height

            BitmapGraphBivarExplo = New Bitmap(LargeurGraph, HauteurGraph)
            AffichageGraphBivarExplo = Graphics.FromImage(BitmapGraphBivarExplo)

            Dim HdcGraph As New IntPtr
            ' The device context is held only while the metafile is created and is released before
            ' the Graphics is used, disposed or replaced.
            HdcGraph = AffichageGraphBivarExplo.GetHdc

            If FichierGraphBivarExplo <> "" Then
                Dim MonFichier As New System.IO.FileInfo(FichierGraphBivarExplo)
                ' Any existing file is deleted before the metafile is written to that path.
                If MonFichier.Exists Then MonFichier.Delete()
                MetaFichierGraphiqueBivarExplo = New System.Drawing.Imaging.Metafile(FichierGraphBivarExplo, HdcGraph, System.Drawing.Imaging.EmfType.EmfPlusDual)
                AffichageGraphBivarExplo.ReleaseHdc(HdcGraph)
                If FichierGraphBivarExplo <> "" Then
                    AffichageGraphBivarExplo.Dispose()
                    ' From here on, drawing goes into the EMF+ dual metafile instead of the
                    ' bitmap.
                    AffichageGraphBivarExplo = Graphics.FromImage(MetaFichierGraphiqueBivarExplo)
                End If
            Else
                AffichageGraphBivarExplo.ReleaseHdc(HdcGraph)
            End If

            AffichageGraphBivarExplo.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        Catch ex As Exception
            ' Any failure shows the message and then ends the whole application.
            MsgBox(ex.Message & vbCrLf & vbCrLf & RechercheResource("T0808") _
                   & vbCrLf & vbCrLf & "GraphBivarExploDefinirEspaceGraphique" & vbCrLf & vbCrLf & RechercheResource("T0139") & vbCrLf,
                   MsgBoxStyle.Exclamation, "Rennodex")

            End
        End Try

        Application.DoEvents()
    End Sub

    '-------------------------------------------------------------------------------
    Private Sub GraphBivarExploGraduations(ByRef TabGraduation() As Double, ByRef kGraduations As Long, ByVal Etendue As Double, ByRef GraduationMajeure As Double, ByRef GraduationMineure As Double, ByVal MinX As Double, ByVal MaxX As Double)
        ' Str puts a leading space before positive numbers and a "-" before negative ones, and
        ' Mid(…,2) drops it. For example, 347.5 becomes "347.5".
        Dim EtendueEntiere As String = Mid(Str(Etendue), 2)
        EtendueEntiere = LTrim(EtendueEntiere)
        EtendueEntiere = RTrim(EtendueEntiere)
        Dim n As Long
        Dim nChiffres As Long

        ' A positive range counts the digits before the point, so 347.5 gives 3, a major step of
        ' 100 and a minor step of 50. A negative range counts the digits after the point.
        If Etendue >= 0 Then
            n = InStr(1, EtendueEntiere, ".")
            If n > 0 Then
                nChiffres = Len(Mid(EtendueEntiere, 1, n - 1))
            Else
                nChiffres = Len(EtendueEntiere)
            End If
        Else
            n = InStr(1, EtendueEntiere, ".")
            nChiffres = Len(Mid(EtendueEntiere, n + 1))
        End If

        If Etendue >= 0 Then
            GraduationMajeure = 10 ^ (nChiffres - 1)
        Else
            GraduationMajeure = 10 ^ ((nChiffres - 1) * -1)
        End If

        GraduationMineure = GraduationMajeure / 2

        ' Halves the steps until the range spans more than 4 minor steps. For a range of 15, the
        ' minor step 5 gives 3, so it is halved to 2.5 (major 5), which gives 6 and stops.
        Do While True
            Dim Temp As Long = Math.Round(Etendue / GraduationMineure, 0)
            If Temp <= 4 Then
                GraduationMineure = GraduationMineure / 2
                GraduationMajeure = GraduationMineure * 2
            Else
                Exit Do
            End If
        Loop

        ' The first tick is the smallest multiple of the minor step at or above MinX. MinX 12 with
        ' a step of 50 gives 50.
        Dim xstart As Double = MinX / GraduationMineure
        If xstart = Int(xstart) Then
            xstart = xstart * GraduationMineure
        Else
            xstart = (Int(xstart) + 1) * GraduationMineure
        End If

        kGraduations = 1
        ReDim TabGraduation(kGraduations)
        TabGraduation(kGraduations) = xstart
        ' Ticks are added while they stay strictly below MaxX. With MaxX 359.5 this gives 50 to
        ' 350, so kGraduations is 7.
        Do While True
            xstart = xstart + GraduationMineure
            If xstart < MaxX Then
                kGraduations += 1
                ReDim Preserve TabGraduation(kGraduations)
                TabGraduation(kGraduations) = xstart
            Else
                Exit Do
            End If
        Loop

    End Sub

End Module
