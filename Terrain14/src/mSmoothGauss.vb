' Smooths a mesh's vertex positions by Laplacian averaging. SetVerticies must run first: it copies
' the points into the 1-based Vert array and sets nv. GenerateAdjacency then builds each vertex's
' neighbour list from the triangle corners, whose t values it reads as vertex numbers from 1 to
' nv. DoGauss can then run any number of times, and GetPointList reads back the moved points in
' their original order, with their t values.
Imports DirectCadDataProvider.DataProvider

Class mSmoothGauss
    ''' <summary>
    ''' Holds the numbers of the triangles that use one vertex, in tri(1..nt).
    ''' </summary>
    Private Structure Smt
        Dim tri() As Integer
        Dim nt As Integer
    End Structure
    Private Structure VertEdge
        Dim Edges() As Integer
        Dim ne As Integer
        Dim adj() As Integer
        Dim na As Integer
    End Structure
    ''' <summary>
    ''' Holds the distinct neighbour vertex numbers of one vertex, in idx(1..ni); slot 0 is never
    ''' filled.
    ''' </summary>
    Private Structure rAdj
        Dim idx() As Integer
        Dim ni As Integer
    End Structure
    Private TriShared() As Smt
    Private vEdges() As VertEdge
    Private adj() As rAdj
    Private Vert() As Coord3
    ''' <summary>
    ''' Vert and adj are sized nv, so their valid indexes run from 1 to nv and slot 0 stays unused.
    ''' </summary>
    Private nv As Integer
    '
    Public Function GetPointList() As PointList
        Dim pTmp As New PointList
        Dim i As Integer
        For i = 1 To nv
            pTmp.AddVertex(Vert(i).x, Vert(i).y, Vert(i).z, Vert(i).t)
        Next i
        GetPointList = pTmp
        pTmp = Nothing
    End Function
    Public Sub SetVerticies(ByRef Pt As PointList)
        Dim i As Integer
        nv = Pt.Count
        ReDim Vert(nv)
        For i = 1 To nv
            Pt.GetPoint(i, Vert(i).x, Vert(i).y, Vert(i).z, Vert(i).t)
        Next i
    End Sub

    ''' <summary>
    ''' Each corner of each triangle gets the other two corners as neighbours. A neighbour already
    ''' in the list is set to 0 and skipped, which works because vertex numbers start at 1. For
    ''' example, triangles (1,2,3) and (1,3,4) give vertex 1 the neighbours 2, 3 and 4.
    ''' </summary>
    Public Sub GenerateAdjacency(Optional ByRef mode As Integer = 0)
        Dim i, k1, k2, k3, j, n As Integer
        ' A ReDim without Preserve empties every list, so calling this again rebuilds the
        ' adjacency instead of adding to it.
        ReDim adj(nv)
        For i = 1 To NumberOfTriangles
            k1 = Triangles(i).P(0).t
            k2 = Triangles(i).P(1).t
            k3 = Triangles(i).P(2).t
            n = adj(k1).ni
            For j = 1 To n
                If adj(k1).idx(j) = k2 Then
                    k2 = 0
                End If
                If adj(k1).idx(j) = k3 Then
                    k3 = 0
                End If
            Next j
            If k2 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k2
            End If
            If k3 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k3
            End If
            '
            k1 = Triangles(i).P(1).t
            k2 = Triangles(i).P(2).t
            k3 = Triangles(i).P(0).t
            n = adj(k1).ni
            For j = 1 To n
                If adj(k1).idx(j) = k2 Then
                    k2 = 0
                End If
                If adj(k1).idx(j) = k3 Then
                    k3 = 0
                End If
            Next j
            If k2 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k2
            End If
            If k3 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k3
            End If
            '
            k1 = Triangles(i).P(2).t
            k2 = Triangles(i).P(0).t
            k3 = Triangles(i).P(1).t
            n = adj(k1).ni
            For j = 1 To n
                If adj(k1).idx(j) = k2 Then
                    k2 = 0
                End If
                If adj(k1).idx(j) = k3 Then
                    k3 = 0
                End If
            Next j
            If k2 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k2
            End If
            If k3 > 0 Then
                adj(k1).ni = adj(k1).ni + 1
                ReDim Preserve adj(k1).idx(adj(k1).ni)
                adj(k1).idx(adj(k1).ni) = k3
            End If
        Next i
        ' Mode 1 also lists, for each vertex, every triangle number that touches it. TriShared is
        ' only resized in this mode.
        If mode = 1 Then
            ReDim TriShared(nv)
            For i = 1 To NumberOfTriangles
                For j = 0 To 2
                    k1 = Triangles(i).P(j).t
                    TriShared(k1).nt = TriShared(k1).nt + 1
                    ReDim Preserve TriShared(k1).tri(TriShared(k1).nt)
                    TriShared(k1).tri(TriShared(k1).nt) = i
                Next j
            Next i
        End If
        '
    End Sub
    ''' <summary>
    ''' Two passes. All offsets are worked out from the old positions before any vertex moves, so
    ''' the result does not depend on the order of the vertices. Each offset is the mean of
    ''' (neighbour minus vertex). For a vertex at z 100 with four neighbours at 0, the offset is
    ''' -100, so lambda 1 moves it to 0 and lambda 0.5 moves it to 50.
    ''' </summary>
    Public Sub DoGauss(ByRef lambda As Double)
        Dim NewVert() As Coord3
        Dim i, k, j As Integer
        ReDim NewVert(nv)
        Dim NewV As Coord3
        Dim OldV As Coord3
        For i = 1 To nv
            OldV = Vert(i)
            NewV = New Coord3
            k = 0
            For j = 1 To adj(i).ni
                NewV.x = NewV.x + (Vert(adj(i).idx(j)).x - OldV.x)
                NewV.y = NewV.y + (Vert(adj(i).idx(j)).y - OldV.y)
                NewV.z = NewV.z + (Vert(adj(i).idx(j)).z - OldV.z)
                k = k + 1
            Next j
            ' A vertex with no neighbours has k = 0, so it skips the division and its offset stays
            ' at its starting value.
            If k > 0 Then
                NewV.x = NewV.x / k
                NewV.y = NewV.y / k
                NewV.z = NewV.z / k
            End If
            NewVert(i) = NewV
        Next i
        ' Only x, y and z change, so each point keeps its t tag.
        For i = 1 To nv
            Vert(i).x = Vert(i).x + NewVert(i).x * lambda
            Vert(i).y = Vert(i).y + NewVert(i).y * lambda
            Vert(i).z = Vert(i).z + NewVert(i).z * lambda
        Next i
    End Sub
End Class
