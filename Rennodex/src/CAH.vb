Module CAH

    ' Result of the last classification: the n - 1 merges in increasing order of level (Ward's
    ' increase of within-class inertia), the units they join and the names of the variables.
    Private FusionA(), FusionB() As Long
    Private FusionNiveau() As Double
    Private nUnitesCAH As Long
    Private IdenCAH() As String
    Private NomsVariablesCAH() As String
    Private CoordCAH(,) As Double
    Private PoidsCAH() As Double
    Private ActiveCAH() As Boolean
    Private InertieTotaleCAH As Double

    ''' <summary>Returns Chaine repeated n times; nothing when n is 0 or less.</summary>
    Public Function RepeterChaine(ByVal n As Long, ByVal Chaine As String) As String
        Dim Resultat As New System.Text.StringBuilder
        For i As Long = 1 To n
            Resultat.Append(Chaine)
        Next i
        Return Resultat.ToString
    End Function

    ''' <summary>
    ''' Hierarchical ascending classification of the units by Ward's criterion: on the standardised
    ''' variables for "CAHmesures", on the row profiles with the chi-square metric and the row
    ''' masses as weights for "CAHcorrespondances". Units whose UniteSupSelection is 1 are put in
    ''' the nearest class afterwards. The partition in NClasCah classes (Fform1.NumericUpDown16)
    ''' becomes the nominal variable CAH_n, and the tree or the class profiles are drawn.
    ''' </summary>
    Public Sub ANCAH(ByVal NomsVariablesSelectionnees() As String, ByVal IdenFIJ() As String, ByVal FIJ(,) As Double, ByVal FI() As Double, ByVal FJ() As Double,
                     ByVal CARDI As Long, ByVal CARDJ As Long, ByVal NomFI() As String, ByVal UniteSupSelection() As Integer, ByRef ErreurTraitement As Boolean)
        Dim I, J, nActives As Long
        Dim Moyenne(CInt(CARDJ)), EcartType(CInt(CARDJ)), SommeLigne(CInt(CARDI)) As Double
        Dim Total As Double = 0

        ErreurTraitement = False
        Try
            ReDim CoordCAH(CInt(CARDI), CInt(CARDJ))
            ReDim PoidsCAH(CInt(CARDI))
            ReDim ActiveCAH(CInt(CARDI))
        Catch ex As OutOfMemoryException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Rennodex")
            ErreurMemoireCAH = True
            ErreurTraitement = True
            Exit Sub
        End Try
        nActives = 0
        For I = 1 To CARDI
            ActiveCAH(I) = (UniteSupSelection(I) <> 1)
            If ActiveCAH(I) Then nActives += 1
            For J = 1 To CARDJ
                SommeLigne(I) += FIJ(I, J)
            Next J
        Next I
        If nActives < 2 Then ErreurTraitement = True : Exit Sub

        If TypeAnalyseDesDonnees = "CAHcorrespondances" Then
            For I = 1 To CARDI
                If ActiveCAH(I) Then
                    Total += SommeLigne(I)
                    For J = 1 To CARDJ : Moyenne(J) += FIJ(I, J) : Next J
                End If
            Next I
            If Total <= 0 Then ErreurTraitement = True : Exit Sub
            For J = 1 To CARDJ
                Moyenne(J) /= Total
                If Moyenne(J) <= 0 Then ErreurTraitement = True : Exit Sub
            Next J
            For I = 1 To CARDI
                If SommeLigne(I) <= 0 Then ActiveCAH(I) = False : Continue For
                PoidsCAH(I) = SommeLigne(I) / Total
                For J = 1 To CARDJ
                    CoordCAH(I, J) = FIJ(I, J) / SommeLigne(I) / Math.Sqrt(Moyenne(J))
                Next J
            Next I
        Else
            For J = 1 To CARDJ
                For I = 1 To CARDI
                    If ActiveCAH(I) Then Moyenne(J) += FIJ(I, J)
                Next I
                Moyenne(J) /= nActives
                For I = 1 To CARDI
                    If ActiveCAH(I) Then EcartType(J) += (FIJ(I, J) - Moyenne(J)) ^ 2
                Next I
                EcartType(J) = Math.Sqrt(EcartType(J) / nActives)
                If EcartType(J) <= 0.0000000001 Then EcartType(J) = 1
            Next J
            For I = 1 To CARDI
                PoidsCAH(I) = 1
                For J = 1 To CARDJ
                    CoordCAH(I, J) = (FIJ(I, J) - Moyenne(J)) / EcartType(J)
                Next J
            Next I
        End If

        nUnitesCAH = CARDI
        IdenCAH = IdenFIJ
        NomsVariablesCAH = NomsVariablesSelectionnees
        ClasserWard(CARDI, CARDJ)

        NClasCah = CInt(Fform1.NumericUpDown16.Value)
        If NClasCah < 2 Then NClasCah = Math.Min(4, nActives)
        If NClasCah > nActives Then NClasCah = CInt(nActives)

        Dim Classes() As Long = PartitionCAH(NClasCah)
        Dim Valeurs(CInt(CARDI)) As String
        For I = 1 To CARDI
            If Classes(I) > 0 Then Valeurs(I) = Format(Classes(I), "00") Else Valeurs(I) = StringManquant
        Next I
        CalculerProfilsClasses(FIJ, CARDI, CARDJ, Classes, NClasCah)
        AjouterVariableCalculee("CAH_" & NClasCah.ToString, "TypeNominal", IdenFIJ, Valeurs, CARDI)
        StatListerVariables()

        EcrireNiveauxCAH()
        Fform1.GroupBox24.Top = 0 : Fform1.GroupBox24.Left = 0
        Fform1.GroupBox24.Width = Fform1.Width
        Fform1.GroupBox24.Height = Fform1.Height - 60
        Fform1.RichTextBox1.Width = Fform1.GroupBox24.Width - 18
        Fform1.RichTextBox1.Height = CInt(Fform1.GroupBox24.Height * 0.3)
        Fform1.RichTextBox1.Left = 2
        Fform1.PictureBox17.Top = Fform1.RichTextBox1.Bottom + 5
        Fform1.PictureBox17.Left = 2
        Fform1.PictureBox17.Width = Fform1.RichTextBox1.Width
        Fform1.PictureBox17.Height = Math.Max(200, Fform1.GroupBox24.Height - Fform1.PictureBox17.Top - 60)
        Fform1.RichTextBox1.Show()
        Fform1.GroupBox24.Show()
        If Fform1.RadioButton37.Checked Then
            TracerProfilsCAH("Ecran", "")
        Else
            TracerArbreCAH("Ecran", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Ward's agglomeration by chains of nearest neighbours, with the distance between two classes
    ''' wa.wb / (wa + wb) x |ga - gb|^2 computed from their centroids. The merges are then sorted by
    ''' level, which Ward's criterion allows.
    ''' </summary>
    Private Sub ClasserWard(ByVal n As Long, ByVal p As Long)
        Dim Centre(CInt(n), CInt(p)) As Double
        Dim Poids(CInt(n)) As Double
        Dim Vivante(CInt(n)) As Boolean
        Dim Chaine As New List(Of Long)
        Dim nVivantes, nFusions, a, b, c, j As Long
        Dim Meilleure, d As Double
        Dim Moyenne(CInt(p)) As Double
        Dim PoidsTotal As Double = 0

        ReDim FusionA(CInt(n)), FusionB(CInt(n)), FusionNiveau(CInt(n))
        nVivantes = 0
        For a = 1 To n
            Vivante(a) = ActiveCAH(a)
            If Vivante(a) Then
                nVivantes += 1
                Poids(a) = PoidsCAH(a)
                PoidsTotal += Poids(a)
                For j = 1 To p
                    Centre(a, j) = CoordCAH(a, j)
                    Moyenne(j) += Poids(a) * CoordCAH(a, j)
                Next j
            End If
        Next a
        InertieTotaleCAH = 0
        For a = 1 To n
            If Vivante(a) Then
                For j = 1 To p
                    InertieTotaleCAH += Poids(a) * (CoordCAH(a, j) - Moyenne(j) / PoidsTotal) ^ 2
                Next j
            End If
        Next a

        nFusions = 0
        Do While nVivantes > 1
            If Chaine.Count = 0 Then
                For a = 1 To n
                    If Vivante(a) Then Chaine.Add(a) : Exit For
                Next a
            End If
            a = Chaine(Chaine.Count - 1)
            ' Nearest neighbour of the end of the chain; the previous element wins a tie, which
            ' guarantees that the chain stops.
            b = 0 : Meilleure = Double.MaxValue
            If Chaine.Count > 1 Then b = Chaine(Chaine.Count - 2) : Meilleure = DistanceWard(Centre, Poids, a, b, p)
            For c = 1 To n
                If Vivante(c) And c <> a Then
                    d = DistanceWard(Centre, Poids, a, c, p)
                    If d < Meilleure Then Meilleure = d : b = c
                End If
            Next c
            If Chaine.Count > 1 AndAlso b = Chaine(Chaine.Count - 2) Then
                ' Reciprocal nearest neighbours: a and b merge into b's slot.
                Chaine.RemoveAt(Chaine.Count - 1)
                Chaine.RemoveAt(Chaine.Count - 1)
                nFusions += 1
                FusionA(nFusions) = a : FusionB(nFusions) = b : FusionNiveau(nFusions) = Meilleure
                For j = 1 To p
                    Centre(b, j) = (Poids(a) * Centre(a, j) + Poids(b) * Centre(b, j)) / (Poids(a) + Poids(b))
                Next j
                Poids(b) += Poids(a)
                Vivante(a) = False
                nVivantes -= 1
            Else
                Chaine.Add(b)
            End If
        Loop
        ReDim Preserve FusionA(CInt(nFusions)), FusionB(CInt(nFusions)), FusionNiveau(CInt(nFusions))
        If nFusions > 1 Then
            Dim Ordre(CInt(nFusions - 1)) As Integer
            Dim Cles(CInt(nFusions - 1)) As Double
            For c = 0 To nFusions - 1 : Ordre(c) = CInt(c + 1) : Cles(c) = FusionNiveau(c + 1) : Next c
            Array.Sort(Cles, Ordre)
            Dim A2(CInt(nFusions)), B2(CInt(nFusions)) As Long
            Dim N2(CInt(nFusions)) As Double
            For c = 1 To nFusions
                A2(c) = FusionA(Ordre(c - 1)) : B2(c) = FusionB(Ordre(c - 1)) : N2(c) = FusionNiveau(Ordre(c - 1))
            Next c
            FusionA = A2 : FusionB = B2 : FusionNiveau = N2
        End If
    End Sub

    Private Function DistanceWard(ByVal Centre(,) As Double, ByVal Poids() As Double, ByVal a As Long, ByVal b As Long, ByVal p As Long) As Double
        Dim d As Double = 0
        For j As Long = 1 To p
            d += (Centre(a, j) - Centre(b, j)) ^ 2
        Next j
        Return Poids(a) * Poids(b) / (Poids(a) + Poids(b)) * d
    End Function

    Private Function Racine(ByVal Parent() As Long, ByVal a As Long) As Long
        Do While Parent(a) <> a
            a = Parent(a)
        Loop
        Return a
    End Function

    ''' <summary>
    ''' Class (1 to k) of each unit when the tree is cut into k classes; classes are numbered in
    ''' the order of their first unit. A supplementary unit goes to the class of nearest centroid;
    ''' a unit left out gets 0.
    ''' </summary>
    Public Function PartitionCAH(ByVal k As Long) As Long()
        Dim Parent(CInt(nUnitesCAH)) As Long
        Dim Classe(CInt(nUnitesCAH)) As Long
        Dim Numero As New Dictionary(Of Long, Long)
        Dim a, m, r As Long
        Dim nActives As Long = 0

        For a = 1 To nUnitesCAH
            Parent(a) = a
            If ActiveCAH(a) Then nActives += 1
        Next a
        For m = 1 To Math.Min(UBound(FusionA), nActives - k)
            Parent(Racine(Parent, FusionA(m))) = Racine(Parent, FusionB(m))
        Next m
        For a = 1 To nUnitesCAH
            If ActiveCAH(a) Then
                r = Racine(Parent, a)
                If Not Numero.ContainsKey(r) Then Numero.Add(r, Numero.Count + 1)
                Classe(a) = Numero(r)
            End If
        Next a

        ' Supplementary units: nearest class centroid.
        Dim p As Long = UBound(CoordCAH, 2)
        Dim Centre(CInt(Numero.Count), CInt(p)) As Double
        Dim Poids(CInt(Numero.Count)) As Double
        For a = 1 To nUnitesCAH
            If Classe(a) > 0 Then
                Poids(Classe(a)) += PoidsCAH(a)
                For j As Long = 1 To p : Centre(Classe(a), j) += PoidsCAH(a) * CoordCAH(a, j) : Next j
            End If
        Next a
        For c As Long = 1 To Numero.Count
            For j As Long = 1 To p : Centre(c, j) /= Poids(c) : Next j
        Next c
        For a = 1 To nUnitesCAH
            If Not ActiveCAH(a) And PoidsCAH(a) > 0 Then
                Dim Meilleure As Double = Double.MaxValue
                For c As Long = 1 To Numero.Count
                    Dim d As Double = 0
                    For j As Long = 1 To p : d += (CoordCAH(a, j) - Centre(c, j)) ^ 2 : Next j
                    If d < Meilleure Then Meilleure = d : Classe(a) = c
                Next c
            End If
        Next a
        Return Classe
    End Function

    ''' <summary>
    ''' ProfilsClasses(0, j, k): mean of variable j in class k as a deviation from its overall mean,
    ''' in standard deviations.
    ''' </summary>
    Private Sub CalculerProfilsClasses(ByVal FIJ(,) As Double, ByVal CARDI As Long, ByVal CARDJ As Long, ByVal Classes() As Long, ByVal k As Long)
        ReDim ProfilsClasses(0, CInt(CARDJ), CInt(k))
        For j As Long = 1 To CARDJ
            Dim Moyenne, EcartType As Double
            Dim n As Long = 0
            Dim SommeClasse(CInt(k)) As Double
            Dim nClasse(CInt(k)) As Long
            For i As Long = 1 To CARDI
                If Classes(i) > 0 Then
                    Moyenne += FIJ(i, j) : n += 1
                    SommeClasse(Classes(i)) += FIJ(i, j) : nClasse(Classes(i)) += 1
                End If
            Next i
            If n = 0 Then Continue For
            Moyenne /= n
            For i As Long = 1 To CARDI
                If Classes(i) > 0 Then EcartType += (FIJ(i, j) - Moyenne) ^ 2
            Next i
            EcartType = Math.Sqrt(EcartType / n)
            If EcartType <= 0 Then EcartType = 1
            For c As Long = 1 To k
                If nClasse(c) > 0 Then ProfilsClasses(0, CInt(j), CInt(c)) = (SommeClasse(c) / nClasse(c) - Moyenne) / EcartType
            Next c
        Next j
    End Sub

    ''' <summary>Writes the levels of the last merges and the share of inertia kept by each partition.</summary>
    Private Sub EcrireNiveauxCAH()
        Dim Texte As String = TypeAnalyseDesDonnees & " : " & nUnitesCAH.ToString & " x " & (UBound(NomsVariablesCAH)).ToString & vbCrLf & vbCrLf
        Dim n As Long = UBound(FusionNiveau)
        ' Stopping before merge m leaves n - m + 2 classes; their between-class inertia is the sum of
        ' the levels of the merges not made.
        For m As Long = n To Math.Max(1, n - 10) Step -1
            Dim nClasses As Long = n - m + 2
            Dim Inter As Double = 0
            For q As Long = m To n : Inter += FusionNiveau(q) : Next q
            Texte &= RepeterChaine(4 - Len(nClasses.ToString), " ") & nClasses.ToString & "  " & Format(FusionNiveau(m), "0.000000")
            If InertieTotaleCAH > 0 Then Texte &= "  " & Format(Inter / InertieTotaleCAH * 100, "0.00") & "%"
            Texte &= vbCrLf
        Next m
        Fform1.RichTextBox1.Text = Texte
    End Sub

    ''' <summary>
    ''' Draws the tree of the last classification in Fform1.PictureBox17, or in the metafile Fichier:
    ''' units (or, beyond 60 units, the 60 classes of the upper tree) along the bottom, merges at a
    ''' height proportional to their level, and the cut into NClasCah classes as a dashed line.
    ''' </summary>
    Public Sub TracerArbreCAH(ByVal TypeAffichage As String, ByVal Fichier As String, ByVal AfficherIdentifiants As Boolean)
        Dim Bmp As Bitmap = Nothing
        Dim G As Graphics = Nothing
        Dim MF As Imaging.Metafile = Nothing
        Dim n As Long = UBound(FusionNiveau)
        If n < 1 Then Exit Sub
        If TypeAffichage <> "MetaFile" Then Fichier = ""
        DefinirEspaceGraphiqueMultiv(Bmp, G, MF, Fichier)
        G.Clear(Color.White)

        ' Leaves: the classes of the cut at nFeuilles, ordered along the tree.
        Dim nActives As Long = n + 1
        Dim nFeuilles As Long = Math.Min(nActives, 60)
        Dim Premiere As Long = nActives - nFeuilles + 1
        Dim Parent(CInt(nUnitesCAH)) As Long
        For a As Long = 1 To nUnitesCAH : Parent(a) = a : Next a
        For m As Long = 1 To Premiere - 1
            Parent(Racine(Parent, FusionA(m))) = Racine(Parent, FusionB(m))
        Next m
        ' Each node of the upper tree: its x, its height; leaves are the roots left above.
        Dim Noeud As New Dictionary(Of Long, PointF)
        Dim Largeur As Single = Fform1.PictureBox17.Width - 40
        Dim Hauteur As Single = Fform1.PictureBox17.Height - 40
        Dim Max As Double = Math.Max(FusionNiveau(n), 0.000000001)
        Dim Ordre As New List(Of Long)
        OrdonnerFeuilles(n, Premiere, Parent, Ordre)
        For f As Integer = 0 To Ordre.Count - 1
            Noeud(Ordre(f)) = New PointF(20 + (f + 0.5F) * Largeur / Ordre.Count, 20 + Hauteur)
            If AfficherIdentifiants AndAlso Premiere = 1 Then G.DrawString(IdenCAH(Ordre(f)), New Font("Arial", 7), Brushes.Black, Noeud(Ordre(f)).X - 3, 22 + Hauteur)
        Next f
        Dim Stylo As New Pen(Color.Black)
        For m As Long = Premiere To n
            Dim ra As Long = Racine(Parent, FusionA(m))
            Dim rb As Long = Racine(Parent, FusionB(m))
            Dim pa As PointF = Noeud(ra), pb As PointF = Noeud(rb)
            Dim y As Single = CSng(20 + Hauteur - FusionNiveau(m) / Max * Hauteur)
            G.DrawLine(Stylo, pa.X, pa.Y, pa.X, y)
            G.DrawLine(Stylo, pb.X, pb.Y, pb.X, y)
            G.DrawLine(Stylo, pa.X, y, pb.X, y)
            Parent(ra) = rb
            Noeud(rb) = New PointF((pa.X + pb.X) / 2, y)
        Next m
        If NClasCah >= 2 And NClasCah <= n Then
            Dim yCoupe As Single = CSng(20 + Hauteur - (FusionNiveau(n - NClasCah + 2) + FusionNiveau(n - NClasCah + 1)) / 2 / Max * Hauteur)
            Dim Pointille As New Pen(Color.Red) With {.DashStyle = Drawing2D.DashStyle.Dash}
            G.DrawLine(Pointille, 10, yCoupe, Largeur + 30, yCoupe)
        End If
        TerminerTraceCAH(Bmp, G, MF, Fichier)
    End Sub

    ' Leaves of the upper tree in drawing order: a depth-first walk from the last merge that puts
    ' the two sides of each merge next to each other. Node -m is merge m; a leaf is a unit number.
    Private Sub OrdonnerFeuilles(ByVal n As Long, ByVal Premiere As Long, ByVal ParentBas() As Long, ByRef Ordre As List(Of Long))
        Dim Enfants As New Dictionary(Of Long, Long())
        Dim NoeudCourant As New Dictionary(Of Long, Long)
        Dim Parent() As Long = CType(ParentBas.Clone, Long())
        For m As Long = Premiere To n
            Dim ra As Long = Racine(Parent, FusionA(m)), rb As Long = Racine(Parent, FusionB(m))
            Dim na As Long = If(NoeudCourant.ContainsKey(ra), NoeudCourant(ra), ra)
            Dim nb As Long = If(NoeudCourant.ContainsKey(rb), NoeudCourant(rb), rb)
            Enfants(-m) = New Long() {na, nb}
            Parent(ra) = rb
            NoeudCourant(rb) = -m
        Next m
        If Premiere > n Then Exit Sub
        Dim Pile As New Stack(Of Long)
        Pile.Push(-n)
        Do While Pile.Count > 0
            Dim x As Long = Pile.Pop()
            If x < 0 Then
                Pile.Push(Enfants(x)(1))
                Pile.Push(Enfants(x)(0))
            Else
                Ordre.Add(x)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Draws one column per class of the NClasCah-class partition: for each variable a bar of its
    ''' class mean in standard deviations from the overall mean (blue above, red below).
    ''' </summary>
    Public Sub TracerProfilsCAH(ByVal TypeAffichage As String, ByVal Fichier As String)
        Dim Bmp As Bitmap = Nothing
        Dim G As Graphics = Nothing
        Dim MF As Imaging.Metafile = Nothing
        If ProfilsClasses Is Nothing OrElse nUnitesCAH = 0 Then Exit Sub
        If TypeAffichage <> "MetaFile" Then Fichier = ""
        ' The profiles follow the partition currently chosen.
        Dim Classes() As Long = PartitionCAH(NClasCah)
        Dim p As Long = UBound(NomsVariablesCAH)
        Dim Donnees(CInt(nUnitesCAH), CInt(p)) As Double
        For i As Long = 1 To nUnitesCAH
            For j As Long = 1 To p : Donnees(i, j) = CoordCAH(i, j) : Next j
        Next i
        CalculerProfilsClasses(Donnees, nUnitesCAH, p, Classes, NClasCah)

        DefinirEspaceGraphiqueMultiv(Bmp, G, MF, Fichier)
        G.Clear(Color.White)
        Dim LargeurClasse As Single = (Fform1.PictureBox17.Width - 20) / NClasCah
        Dim Milieu As Single = Fform1.PictureBox17.Height / 2
        Dim Echelle As Single = (Milieu - 30) / 3
        Dim Police As New Font("Arial", 8)
        For c As Integer = 1 To NClasCah
            Dim x0 As Single = 10 + (c - 1) * LargeurClasse
            G.DrawString(Format(c, "00"), Police, Brushes.Black, x0 + LargeurClasse / 2 - 6, 5)
            G.DrawLine(Pens.Gray, x0, Milieu, x0 + LargeurClasse - 5, Milieu)
            For j As Integer = 1 To CInt(p)
                Dim v As Single = CSng(Math.Max(-3, Math.Min(3, ProfilsClasses(0, j, c)))) * Echelle
                Dim xb As Single = x0 + (j - 1) * (LargeurClasse - 5) / p
                Dim lb As Single = Math.Max(1, (LargeurClasse - 5) / p - 1)
                If v >= 0 Then
                    G.FillRectangle(Brushes.SteelBlue, xb, Milieu - v, lb, v)
                Else
                    G.FillRectangle(Brushes.IndianRed, xb, Milieu, lb, -v)
                End If
            Next j
        Next c
        TerminerTraceCAH(Bmp, G, MF, Fichier)
    End Sub

    Private Sub TerminerTraceCAH(ByVal Bmp As Bitmap, ByVal G As Graphics, ByVal MF As Imaging.Metafile, ByVal Fichier As String)
        Fform1.PictureBox17.Image = Bmp
        Fform1.PictureBox17.Show()
        G.Dispose()
        If Fichier <> "" And MF IsNot Nothing Then MF.Dispose()
        Application.DoEvents()
    End Sub

End Module
