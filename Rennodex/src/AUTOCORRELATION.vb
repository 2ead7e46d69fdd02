Module AUTOCORRELATION
    Structure GeometrieAutoCorrChoro
        Dim IdenChoro As String
        Dim NomChoro As String
        Dim NumCoordAI As Long
        Dim CoordChoroEcran As PointF()
    End Structure

    Public ListeVoisins() As _INITIALISATIONS.LigneVoisins
    Private Sub NettoyerListeVoisins()

        'Cette procedure sert à supprimer les doublons dans la liste des voisins
        'Supprimer les doublons en ne gardant que la ligne qui a le plus de voisins
        'Il y avait d'autres moyens, mais j'ai préféré faire simple, plutôt que rapide
        Dim N As Long
        N = UBound(AUTOCORRELATION.ListeVoisins)
        Dim A As Long
        Dim C As Long
        Dim D As Long
        Dim E As Long
        Dim F As Long
        Dim G As Long
        Dim H As Long
        Dim Iden As String
        ' Index 0 is never read as a line; both passes start at 1.
        For A = 1 To N
            Iden = AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden
            'Somme des voisins de la ligne A
            C = 0
            For D = 1 To _INITIALISATIONS.RangVoisinMaximum
                ' Column 0 of each order holds that order's neighbour count, so lines are compared
                ' by their total across all orders.
                C = C + AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(D, 0)
            Next
            For E = A + 1 To N
                'Si deux lignes ont le même centre, on garde la plus longue et on nettoie l'autre
                If Iden = AUTOCORRELATION.ListeVoisins(E).VoisinageCentreIden Then
                    'Somme des voisins de la ligne E
                    D = 0
                    For F = 1 To RangVoisinMaximum
                        D = D + AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinPosition(F, 0)
                    Next
                    '------------------------------------
                    'Nettoyage de la ligne contenant le moins de voisins
                    '------------------------------------
                    'C'est la ligne A qui contient le moins de voisins, on nettoie
                    If D >= C Then
                        ' On a tie the earlier line A is cleared, so the later line with the same
                        ' centre is the one kept.
                        AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden = ""
                        For G = 1 To RangVoisinMaximum
                            AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0) = 0
                            AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, 0) = ""
                        Next
                    Else
                        'C'est la ligne E qui contient le moins de voisins
                        AUTOCORRELATION.ListeVoisins(E).VoisinageCentreIden = ""
                        For G = 1 To RangVoisinMaximum
                            AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinPosition(G, 0) = 0
                            AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinIden(G, 0) = ""
                        Next
                    End If
                End If
            Next
        Next A
        For A = 1 To N  'Supprimer les doublons dans chaque ligne
            ' Lines emptied by the first pass are skipped here.
            If AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden <> "" Then
                For G = 1 To RangVoisinMaximum
                    C = AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0)
                    H = 0
                    For D = 1 To C
                        Iden = AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, D)
                        ' Only the last copy of each identifier is kept. Survivors are packed to
                        ' the front, and H never exceeds D, so no unread entry is overwritten.
                        For E = D + 1 To C
                            If AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, E) = Iden Then GoTo SuivantJ
                        Next E
                        H = H + 1
                        AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, H) = Iden
SuivantJ:
                    Next D
                    ' Entries past H are left in place, but the count now ignores them.
                    AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0) = H
                Next
            End If
        Next
    End Sub
    Public Sub BarreInitialiser_Form5(ByVal MaxBarre As Long)
        ' The maximum is kept in Tag, so this must run before the update and close routines read
        ' it.
        Form5.PictureBox1.Tag = MaxBarre
        Form5.PictureBox1.BackColor = Color.SteelBlue
        Form5.Panel2.Hide()
        Form5.Panel3.Show()
        Form5.Cursor = Cursors.WaitCursor
        ' Repaints the dialog while the caller keeps the UI thread busy.
        Application.DoEvents()
    End Sub
    Public Sub BarreMAJ_Form5(ByVal Maj As Long)
        Dim WLargeur As Double
        Dim Brosse As Object = Nothing
        Dim CadreVert As Rectangle
        Dim Img As Bitmap
        ' The bar is 420 pixels wide at the maximum, e.g. Tag 200 and Maj 50 give 105 pixels.
        WLargeur = (420 / CDbl(Form5.PictureBox1.Tag)) * Maj
        Select Case WLargeur
            Case Is >= 420
                WLargeur = 420
                Brosse = New SolidBrush(Color.SpringGreen)
            Case Is >= 1
                Brosse = New SolidBrush(Color.Turquoise)
            ' Under one pixel nothing is drawn, since a bitmap needs a positive width.
            Case Is <= 1
                Exit Sub
        End Select
        Img = New Bitmap(CInt(WLargeur), 20)
        With System.Drawing.Graphics.FromImage(Img)
            CadreVert.Width = CInt(WLargeur)
            CadreVert.Height = 20
            .FillRectangle(Brosse, CadreVert)
            .Dispose()
        End With
        CType(Brosse, IDisposable).Dispose()
        Form5.PictureBox1.Image = Img
        Application.DoEvents()
    End Sub
    Public Sub BarreFermer_Form5()
        FICHIER_UTILITAIRES.BarreMAJ_Form1(CLng(CDbl(Form5.PictureBox1.Tag)))
        Threading.Thread.Sleep(300)
        Application.DoEvents()
        Form5.Panel3.Hide()
        Form5.Panel2.Show()
        Form5.Hide()
        Form5.Cursor = Cursors.Arrow
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds ListeVoisins for the units of the matched surface layer: two units are neighbours of
    ''' order 1 when their outlines share a point, and of order k when the shortest chain of
    ''' neighbours between them has k steps, up to the order set in Form2 (at most 10). Then, for each
    ''' ratio variable checked in Form2, adds the mean of its order-1 neighbours as a new variable.
    ''' </summary>
    Public Sub CalculerVoisinages()
        Dim NumCalque, i, j, k, n, Ordre As Long
        Dim Position As New Dictionary(Of String, Long)
        Dim CentreIden() As String
        Dim Sommets As New Dictionary(Of String, List(Of Long))
        Dim Voisins1() As List(Of Long)
        Dim Rang() As Long
        Dim Cle As String

        NumCalque = 0
        For i = 1 To NumCalquesAI
            If InStr(1, UCase(FondAI(i).NomCalqueAI), ".S", vbBinaryCompare) = Len(FondAI(i).NomCalqueAI) - 1 AndAlso FondAI(i).MatchData = 1 Then NumCalque = i
        Next i
        If NumCalque = 0 Then Exit Sub

        RangVoisinMaximum = CLng(Fform2.NumericUpDown1.Value)
        If RangVoisinMaximum < 1 Then RangVoisinMaximum = 1
        If RangVoisinMaximum > 10 Then RangVoisinMaximum = 10

        ' Units are counted once, whatever the number of their polygons.
        n = 0
        ReDim CentreIden(0)
        With FondAI(NumCalque)
            For k = 1 To .NumUnitesCalqueAI
                If Not Position.ContainsKey(.DataCalque(k).Iden) Then
                    n += 1
                    Position.Add(.DataCalque(k).Iden, n)
                    ReDim Preserve CentreIden(CInt(n))
                    CentreIden(n) = .DataCalque(k).Iden
                End If
            Next k
            BarreInitialiser_Form5(.NumUnitesCalqueAI)
            For k = 1 To .NumUnitesCalqueAI
                If .DataCalque(k).CoordAI IsNot Nothing Then
                    ' Index 0 of CoordAI is left unused at (0,0) by the AI reader.
                    For p As Integer = 1 To UBound(.DataCalque(k).CoordAI)
                        Dim Point As PointF = .DataCalque(k).CoordAI(p)
                        Cle = Math.Round(Point.X, 3).ToString(Globalization.CultureInfo.InvariantCulture) & ";" & Math.Round(Point.Y, 3).ToString(Globalization.CultureInfo.InvariantCulture)
                        If Not Sommets.ContainsKey(Cle) Then Sommets.Add(Cle, New List(Of Long))
                        j = Position(.DataCalque(k).Iden)
                        If Not Sommets(Cle).Contains(j) Then Sommets(Cle).Add(j)
                    Next p
                End If
                If k Mod 50 = 0 Then BarreMAJ_Form5(k)
            Next k
        End With

        ReDim Voisins1(CInt(n))
        For i = 1 To n
            Voisins1(i) = New List(Of Long)
        Next i
        For Each Liste As List(Of Long) In Sommets.Values
            For Each a As Long In Liste
                For Each b As Long In Liste
                    If a <> b AndAlso Not Voisins1(a).Contains(b) Then Voisins1(a).Add(b)
                Next b
            Next a
        Next Liste

        ReDim ListeVoisins(CInt(n))
        ReDim Rang(CInt(n))
        For i = 1 To n
            ' Breadth-first search from unit i: Rang(j) is the order of j, 0 when not reached.
            For j = 1 To n : Rang(j) = 0 : Next j
            Rang(i) = -1
            Dim Front As New List(Of Long) From {i}
            Dim ParOrdre(CInt(RangVoisinMaximum)) As List(Of Long)
            For Ordre = 1 To RangVoisinMaximum
                ParOrdre(Ordre) = New List(Of Long)
                For Each a As Long In Front
                    For Each b As Long In Voisins1(a)
                        If Rang(b) = 0 Then Rang(b) = Ordre : ParOrdre(Ordre).Add(b)
                    Next b
                Next a
                Front = ParOrdre(Ordre)
            Next Ordre
            k = 0
            For Ordre = 1 To RangVoisinMaximum
                k = Math.Max(k, ParOrdre(Ordre).Count)
            Next Ordre
            With ListeVoisins(i)
                .VoisinageCentrePosition = i
                .VoisinageCentreIden = CentreIden(i)
                ReDim .VoisinageVoisinPosition(CInt(RangVoisinMaximum), CInt(k))
                ReDim .VoisinageVoisinIden(CInt(RangVoisinMaximum), CInt(k))
                For Ordre = 1 To RangVoisinMaximum
                    .VoisinageVoisinPosition(Ordre, 0) = ParOrdre(Ordre).Count
                    For j = 1 To ParOrdre(Ordre).Count
                        .VoisinageVoisinPosition(Ordre, j) = ParOrdre(Ordre)(CInt(j - 1))
                        .VoisinageVoisinIden(Ordre, j) = CentreIden(ParOrdre(Ordre)(CInt(j - 1)))
                    Next j
                Next Ordre
            End With
        Next i
        NettoyerListeVoisins()
        OrdreVoisinageEnCours = RangVoisinMaximum

        ' Mean of the order-1 neighbours of each unit, for each ratio variable checked.
        Dim Valeur As New Dictionary(Of String, Double)
        Dim Iden(), Valeurs() As String
        Dim Somme, x As Double
        Dim NumVar, Compte As Long
        For Each Index As Integer In Fform2.CheckedListBox1.CheckedIndices
            NumVar = RangVariablesDansCalculateur(Index)
            Valeur.Clear()
            For i = 1 To UBound(TabloStat)
                x = Val(TabloStat(i).ValeurStat(NumVar))
                If x > -1.0E+99 And Not Valeur.ContainsKey(TabloStat(i).Iden) Then Valeur.Add(TabloStat(i).Iden, x)
            Next i
            ReDim Iden(CInt(n)), Valeurs(CInt(n))
            For i = 1 To n
                Iden(i) = CentreIden(i)
                Somme = 0 : Compte = 0
                For j = 1 To ListeVoisins(i).VoisinageVoisinPosition(1, 0)
                    If Valeur.TryGetValue(ListeVoisins(i).VoisinageVoisinIden(1, j), x) Then Somme += x : Compte += 1
                Next j
                If Compte > 0 Then Valeurs(i) = Str(Math.Round(Somme / Compte, 4)) Else Valeurs(i) = StringManquant
            Next i
            AjouterVariableCalculee(NomVarStatSansType(NumVar) & "_VOIS", "TypeRapport", Iden, Valeurs, n)
            nNouvellesVariablesCalculateur += 1
        Next Index
        BarreFermer_Form5()
    End Sub

    ''' <summary>
    ''' Moran's I and Geary's c of the colour variable for each neighbourhood order from 1 to
    ''' OrdreVoisinageEnCours, with binary weights between each unit and its neighbours of that order.
    ''' Units without a value are left out; an order with no pair or a constant variable gets the
    ''' missing value -1.0E+99.
    ''' </summary>
    Public Sub AutocorrelationCalculCoefficients()
        Dim Valeur As New Dictionary(Of String, Double)
        Dim i, j, Ordre As Long
        Dim x, y, Moyenne, Variance, SommeW, SommeMoran, SommeGeary As Double
        Dim n As Long

        For Ordre = 1 To UBound(AutoCorrMoran)
            AutoCorrMoran(Ordre) = -1.0E+99
            AutoCorrGeary(Ordre) = -1.0E+99
        Next Ordre
        If NumVarSelectCouleur <= 0 Or ListeVoisins Is Nothing Then Exit Sub
        For i = 1 To UBound(TabloStat)
            x = Val(TabloStat(i).ValeurStat(NumVarSelectCouleur))
            If x > -1.0E+99 And Not Valeur.ContainsKey(TabloStat(i).Iden) Then Valeur.Add(TabloStat(i).Iden, x)
        Next i
        n = 0 : Moyenne = 0
        For i = 1 To UBound(ListeVoisins)
            If Valeur.TryGetValue(ListeVoisins(i).VoisinageCentreIden & "", x) Then n += 1 : Moyenne += x
        Next i
        If n < 2 Then Exit Sub
        Moyenne /= n
        Variance = 0
        For i = 1 To UBound(ListeVoisins)
            If Valeur.TryGetValue(ListeVoisins(i).VoisinageCentreIden & "", x) Then Variance += (x - Moyenne) ^ 2
        Next i
        If Variance = 0 Then Exit Sub

        For Ordre = 1 To Math.Min(OrdreVoisinageEnCours, UBound(AutoCorrMoran))
            SommeW = 0 : SommeMoran = 0 : SommeGeary = 0
            For i = 1 To UBound(ListeVoisins)
                If Ordre > UBound(ListeVoisins(i).VoisinageVoisinPosition, 1) Then Continue For
                If Not Valeur.TryGetValue(ListeVoisins(i).VoisinageCentreIden & "", x) Then Continue For
                For j = 1 To ListeVoisins(i).VoisinageVoisinPosition(Ordre, 0)
                    If Valeur.TryGetValue(ListeVoisins(i).VoisinageVoisinIden(Ordre, j), y) Then
                        SommeW += 1
                        SommeMoran += (x - Moyenne) * (y - Moyenne)
                        SommeGeary += (x - y) ^ 2
                    End If
                Next j
            Next i
            If SommeW > 0 Then
                AutoCorrMoran(Ordre) = (n / SommeW) * SommeMoran / Variance
                AutoCorrGeary(Ordre) = ((n - 1) / (2 * SommeW)) * SommeGeary / Variance
            End If
        Next Ordre
    End Sub

End Module
