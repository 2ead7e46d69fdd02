Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Math
Module Autocorrelation
    Public ListeVoisins() As Rennodex._initialisations.LigneVoisins
    ' 260424
    Private Sub ImprimerVoisins(ByVal ListeVoisins() As Rennodex._initialisations.LigneVoisins, _
        ByVal nPolygones As Long, ByVal RangVoisinMaximum As Long)
        Dim NomFichierVoisins As String
        Dim i As Long
        Dim Ligne As String
        Dim k1 As Long
        Dim j As Long

        NomFichierVoisins = NommerFichierIllustrationSortie("Voisins.ai")
        If NomFichierVoisins = "" Then Exit Sub
        i = InStr(1, NomFichierVoisins, ".ai")
        If i = 0 Then i = Len(NomFichierVoisins) + 1
        ' Everything from the first ".ai" onward is replaced, so "carte.ai" gives "carte.txt".
        NomFichierVoisins = Mid(NomFichierVoisins, 1, i - 1) & ".txt"

        FileStreamAI = New IO.StreamWriter(NomFichierVoisins)
        For i = 1 To nPolygones
            ' Removed entries and units without any rank-1 neighbour are not written.
            If ListeVoisins(i).VoisinageVoisinPosition(1, 0) > 0 And ListeVoisins(i).VoisinageCentreIden <> "" Then
                FileStreamAI.WriteLine("")
                Ligne = "*****" & ListeVoisins(i).VoisinageCentreIden
                FileStreamAI.WriteLine(Ligne)
                Ligne = "Iden" & vbTab & "Rang de voisinage"
                FileStreamAI.WriteLine(Ligne)
                For k1 = 1 To RangVoisinMaximum
                    For j = 1 To ListeVoisins(i).VoisinageVoisinPosition(k1, 0)
                        ' Str puts a leading space before a positive number, so the rank column
                        ' reads " 2", not "2".
                        Ligne = ListeVoisins(i).VoisinageVoisinIden(k1, j) & vbTab & Str(k1)
                        FileStreamAI.WriteLine(Ligne)
                    Next j
                Next k1
            End If
        Next i
        FileStreamAI.Close()
    End Sub
    ' 260424
    Private Sub NettoyerListeVoisins()
        ' Supprime les doublons dans la liste des voisins:
        ' Quand A est voisin de B, alors B est aussi voisin de A
        ' Ces doublons s'introduisent parce qu'il y a dissymétrie entre le cas ou le centre de la grille est dans B et le cas ou 
        ' le centre de la grille argrandie est dans B: dans les deux cas A est dans la grille mais,
        ' dans le premier cas B n'est pas dans la grille et donc il n'y aura pas de vérification que A et la grille B contiennent
        ' des unités en commun.
        ' Il ne faut garder qu'une seule occurrence de cette contiguïté.
        Dim UBoundListeVoisins As Long
        Dim ii As Long
        Dim i, j, k, j1, k1, j2 As Long
        Dim ICI, ICJ As String
        Dim l As Long
        Dim IdenJVoisin, IdenLVoisin As String
        Dim JL As Long

        ' Entries are read from index 1; index 0 is never visited.
        UBoundListeVoisins = UBound(ListeVoisins)
        For i = 1 To UBoundListeVoisins
            ICI = ListeVoisins(i).VoisinageCentreIden
            ' Total neighbour count over all ranks, used to choose which duplicate entry survives.
            j1 = 0
            For k1 = 1 To RangVoisinMaximum
                j1 = j1 + ListeVoisins(i).VoisinageVoisinPosition(k1, 0)
            Next k1
            For j = i + 1 To UBoundListeVoisins
                If ICI = ListeVoisins(j).VoisinageCentreIden Then
                    j2 = 0
                    For k1 = 1 To RangVoisinMaximum
                        j2 = j2 + ListeVoisins(j).VoisinageVoisinPosition(k1, 0)
                    Next k1
                    ' Of two entries for the same centre, keep the one with more neighbours over
                    ' all ranks; on a tie the later entry j survives and i is cleared.
                    If j2 >= j1 Then
                        ' An empty centre iden marks the entry as removed; the second pass and
                        ' ImprimerVoisins skip it.
                        ListeVoisins(i).VoisinageCentreIden = ""
                        For k1 = 1 To RangVoisinMaximum
                            ListeVoisins(i).VoisinageVoisinPosition(k1, 0) = 0
                            ListeVoisins(i).VoisinageVoisinIden(k1, 0) = ""
                        Next k1
                    Else
                        ListeVoisins(j).VoisinageCentreIden = ""
                        For k1 = 1 To RangVoisinMaximum
                            ListeVoisins(j).VoisinageVoisinPosition(k1, 0) = 0
                            ListeVoisins(j).VoisinageVoisinIden(k1, 0) = ""
                        Next k1
                    End If
                End If
            Next j
        Next i
        ' Supprimer les cases vides de la liste VoisinageVoisinIden
        For i = 1 To UBoundListeVoisins
            If ListeVoisins(i).VoisinageCentreIden <> "" Then
                For k1 = 1 To RangVoisinMaximum
                    j1 = ListeVoisins(i).VoisinageVoisinPosition(k1, 0)
                    JL = 0
                    ' Keeps only the last occurrence of each iden within a rank and compacts in
                    ' place; JL never exceeds j, so no unread slot is overwritten. Example: A, B,
                    ' A becomes B, A with a count of 2.
                    For j = 1 To j1
                        ICJ = ListeVoisins(i).VoisinageVoisinIden(k1, j)
                        For l = j + 1 To j1
                            If ListeVoisins(i).VoisinageVoisinIden(k1, l) = ICJ Then
                                GoTo IdenSuivant
                            End If
                        Next l
                        JL = JL + 1
                        ListeVoisins(i).VoisinageVoisinIden(k1, JL) = ICJ
IdenSuivant:
                    Next j
                    ' Column 0 of VoisinageVoisinPosition holds the number of neighbours at rank
                    ' k1.
                    ListeVoisins(i).VoisinageVoisinPosition(k1, 0) = JL
                Next k1
            End If
        Next i
    End Sub

    ' *******************************************************************************************
    '     0.1. Décrire un objet géographique
    ' *******************************************************************************************
    Public Structure GeometrieAutoCorrChoro
        Dim IdenChoro As String
        Dim NomChoro As String
        Dim NumCoordAI As Long
        Dim CoordChoroEcran() As PointF
    End Structure

    ' 110123
    Public Function NommerFichierIllustrationSortie(ByVal NomFichierStandard As String) As String
        Dim RepertoireImages As String
        Dim Filtre As String
        Dim Titre As String
        Dim RD As SaveFileDialog

        RD = New SaveFileDialog
        RD.InitialDirectory = RepertoireImages
        RD.FileName = NomFichierStandard
        Filtre = RechercheResource("Rdigit124")
        Titre = RechercheResource("Rdigit125")
        RD.Filter = Filtre
        RD.Title = Titre
        If RD.ShowDialog = Windows.Forms.DialogResult.OK Then
            NommerFichierIllustrationSortie = RD.FileName
        Else
            ' An empty string signals that the dialog was cancelled and no file was chosen.
            NommerFichierIllustrationSortie = ""
        End If
    End Function
End Module
