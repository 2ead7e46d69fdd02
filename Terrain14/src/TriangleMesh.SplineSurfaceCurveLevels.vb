' Builds and edits a triangle mesh held in the class arrays Vert and Tr. It adds and reads points
' and triangles, derives an edge list with neighbour links, smooths vertex heights with local
' cubic spline surfaces, fits one spline grid over the whole mesh, and extracts contour lines.
' Each corner's T value holds its point index, so Smooth and BSPSurface can map triangle corners
' back to Vert and recopy them after heights change. Contour extraction cuts the mesh at each
' level, then turns the cc chains into PointLists in the shared Levels collection.
Imports Terrain14.Triangulator
Imports System.Collections.Generic
Imports DirectCadDataProvider.DataProvider

Partial Public Class TriangleMesh
    Implements IDisposable

    ''' <summary>
    ''' For each vertex, fits a small spline surface to the corners of the triangles that touch it,
    ''' then moves every such corner to the height of the nearest grid node. Changes are written
    ''' into Vert and Tr as it goes, so later vertices see the heights already changed by earlier
    ''' ones.
    ''' </summary>
    Private Sub Smooth()
        Dim a, b, c, n, m As Integer
        Dim p0, p1 As Coord3
        Dim z0 As Double

        ' Edges and their eShared links are rebuilt here, so Smooth always works on the current
        ' triangles.
        GenerateEdgeList()
        ' PTree(p) lists the edges that touch point p, using 1-based Idx entries. Slot 0 of both
        ' arrays is unused.
        Dim PTree(PointCount) As rPointTree
        For b = 1 To EdgeCount
            m = Edges(b).A
            n = Edges(b).B
            ' A zero point index means no point, so such an edge end is skipped.
            If m Then
                Dim found As Boolean = False
                ' The edge index is only added if it is not already in the point's list. This
                ' keeps each edge once per point.
                For a = 1 To PTree(m).n
                    If PTree(m).Idx(a).X = b Then
                        found = True
                        Exit For
                    End If
                Next a
                If Not found Then
                    PTree(m).n += 1
                    ReDim Preserve PTree(m).Idx(PTree(m).n)
                    PTree(m).Idx(PTree(m).n).X = b
                End If
            End If
            If n Then
                Dim found As Boolean = False
                For a = 1 To PTree(n).n
                    If PTree(n).Idx(a).X = b Then
                        found = True
                        Exit For
                    End If
                Next a
                If Not found Then
                    PTree(n).n += 1
                    ReDim Preserve PTree(n).Idx(PTree(n).n)
                    PTree(n).Idx(PTree(n).n).X = b
                End If
            End If
        Next b
        For b = 1 To PointCount
            Dim Bx1 As Box3
            Bx1 = InitBox3D()
            Dim kntCOunt As Integer = 0
            Dim kntot() As Coord3
            ' The vertex itself is the first knot, so the knot list is never empty and the
            ' nearest-knot search below always finds one.
            p1 = Vert(b)
            Call myAddKnot(kntot, kntCOunt, p1)


            For a = 1 To PTree(b).n
                ' TriIdx is the triangle that owns the edge and eShared is the neighbour across
                ' it. Zero means there is no triangle on that side.
                c = Edges(CInt(PTree(b).Idx(a).X)).TriIdx

                n = Edges(CInt(PTree(b).Idx(a).X)).eShared
                If c > 0 Then
                    ' Only corners other than the vertex itself are added. A corner shared by
                    ' several triangles is added once per triangle, so kntot can hold the same
                    ' point more than once.
                    If ComparePoint(Tr(c).A, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(c).A)
                    If ComparePoint(Tr(c).B, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(c).B)
                    If ComparePoint(Tr(c).C, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(c).C)
                    AssignBox3D(Bx1, Tr(c).A)
                    AssignBox3D(Bx1, Tr(c).B)
                    AssignBox3D(Bx1, Tr(c).C)
                End If
                If n > 0 Then
                    If ComparePoint(Tr(n).A, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(n).A)
                    If ComparePoint(Tr(n).B, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(n).B)
                    If ComparePoint(Tr(n).C, Vert(b)) = False Then Call myAddKnot(kntot, kntCOunt, Tr(n).C)

                    AssignBox3D(Bx1, Tr(n).A)
                    AssignBox3D(Bx1, Tr(n).B)
                    AssignBox3D(Bx1, Tr(n).C)
                End If
            Next a

            Dim dx1, dy1, dz1, sd As Double
            dx1 = Bx1.Max.X - Bx1.Min.X
            dy1 = Bx1.Max.Y - Bx1.Min.Y
            dz1 = Bx1.Max.Z - Bx1.Min.Z
            ' The largest side of the neighbourhood box sets the grid spacing. For a box of 10 by
            ' 8 by 2, sd is 10 and CellSize is 2.
            sd = Max(Max(dx1, dy1), dz1)

            Dim BspSur As New cCubicSurface
            BspSur.CellSize = sd / 5.0#
            BspSur.nSPLKnots = 6
            BspSur.SetGridSize(Bx1.Min.X, Bx1.Min.Y, Bx1.Min.Z, Bx1.Max.X, Bx1.Max.Y, Bx1.Max.Z)
            BspSur.Init()

            Dim kc As Integer = BspSur.KnotsCount
            For a = 1 To kc
                ' Each grid knot takes the position of the nearest collected corner. The surface
                ' is then fitted only through real mesh points of this neighbourhood.
                BspSur.GetKnot(a, p1.X, p1.Y, p1.Z)
                Dim dst As Double = BIG
                Dim kl As Integer = 0
                For n = 1 To kntCOunt
                    sd = dist3(p1.X, p1.Y, p1.Z, kntot(n).X, kntot(n).Y, kntot(n).Z)
                    If sd < dst Then
                        dst = sd
                        kl = n
                    End If
                Next n
                If kl > 0 Then
                    p1 = kntot(kl)
                End If
                BspSur.SetKnot(a, p1.X, p1.Y, p1.Z)
            Next a
            ' sd is reused here as a distance, which overwrites the box size computed above.
            Call BspSur.SPlineSurface(Bx1.Min.Z)

            For a = 1 To kntCOunt
                p1 = kntot(a)
                Dim dst As Double = BIG
                z0 = p1.Z

                ' This is a brute-force search over all grid nodes. Each knot takes the Z of the
                ' closest node while keeping its X and Y.
                For m = 1 To BspSur.my_Renamed
                    For n = 1 To BspSur.mx
                        BspSur.GetNode(n, m, p0.X, p0.Y, p0.Z)
                        sd = dist3(p1.X, p1.Y, p1.Z, p0.X, p0.Y, p0.Z)
                        If sd < dst Then
                            dst = sd
                            z0 = p0.Z
                        End If
                    Next n
                Next m
                kntot(a).Z = z0
            Next a
            For c = 1 To kntCOunt
                ' The T of each knot is its point index, so the new height is written back to the
                ' matching vertex.
                Vert(CInt(kntot(c).T)) = kntot(c)
            Next c
            ' The triangles around the vertex copy their corners again from Vert. This keeps Tr in
            ' step with the heights just changed.
            For a = 1 To PTree(b).n
                c = Edges(CInt(PTree(b).Idx(a).X)).TriIdx
                n = Edges(CInt(PTree(b).Idx(a).X)).eShared
                If c > 0 Then
                    Tr(c).A = Vert(CInt(Tr(c).A.T))
                    Tr(c).B = Vert(CInt(Tr(c).B.T))
                    Tr(c).C = Vert(CInt(Tr(c).C.T))
                End If
                If n > 0 Then
                    Tr(n).A = Vert(CInt(Tr(n).A.T))
                    Tr(n).B = Vert(CInt(Tr(n).B.T))
                    Tr(n).C = Vert(CInt(Tr(n).C.T))
                End If
            Next a
        Next b
    End Sub
    ''' <summary>
    ''' Appends a point to a 1-based array that grows by one slot per call, and increments the count
    ''' passed by reference.
    ''' </summary>
    Private Sub myAddKnot(ByRef cpt() As Coord3, ByRef ncpt As Integer, p1 As Coord3)
        ncpt += 1
        ReDim Preserve cpt(ncpt)
        cpt(ncpt) = p1
    End Sub
    ''' <summary>
    ''' Fits a spline grid of CellSize spacing over the mesh bounding box Bx and turns each grid
    ''' cell into two triangles. When SmoothCurrentTriangleSet is set, it instead sets this mesh's
    ''' vertex heights from the new surface; the function result is only assigned in the other
    ''' branch, so that call returns Nothing. An empty mesh, or a non-positive Accuracy or CellSize,
    ''' sets ecMissingData and returns Nothing.
    ''' </summary>
    Public Function BSPSurface(ByRef CellSize As Double, Optional ByRef Accuracy As Integer = 100, Optional ByRef SmoothCurrentTriangleSet As Boolean = False, Optional ByRef CutToBoundary As Boolean = False) As TriangleMesh
        Dim p1 As Coord3
        Dim BSPGrid As cCubicSurface
        Dim nt As TriangleMesh
        Dim i, j, k As Integer
        Dim Triangolo(3) As Coord3

        Dim i1, i2, j1, j2 As Integer

        Dim nVert As New PointList
        BSPGrid = New cCubicSurface
        nt = New TriangleMesh
        LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        If TriangleCount = 0 Or Accuracy <= 0 Or CellSize <= 0 Then
            LastErrorCode = Triangulator.cExitCodes.ecMissingData
            Return Nothing
        Else
            BSPGrid.CellSize = CellSize
            BSPGrid.nSPLKnots = Accuracy
            BSPGrid.SetGridSize(Bx.Min.X, Bx.Min.Y, Bx.Min.Z, Bx.Max.X, Bx.Max.Y, Bx.Max.Z)
            BSPGrid.Init()
            Dim KnotsCount As Integer = BSPGrid.KnotsCount
            For k = 1 To KnotsCount
                BSPGrid.GetKnot(k, p1.X, p1.Y, p1.Z)
                ' InterpolateZ returning 0 is taken as a knot lying off the mesh. Such a knot is
                ' pinned to the lowest Z of the box.
                p1.Z = InterpolateZ(p1.X, p1.Y, 0)
                If p1.Z = 0 Then p1.Z = Bx.Min.Z
                BSPGrid.SetKnot(k, p1.X, p1.Y, p1.Z)
            Next k
            BSPGrid.SPlineSurface(Bx.Min.Z)
            ' Any nonzero error code from the spline fit stops the build with Nothing.
            If BSPGrid.LastErrorCode Then
                Return Nothing
            End If
            ' Cell (i, j) spans nodes i..i+1 and j..j+1. It is split along the diagonal from
            ' (i1,j1) to (i2,j2) into two triangles.
            For j = 1 To BSPGrid.my_Renamed - 1
                j1 = j
                j2 = j + 1
                For i = 1 To BSPGrid.mx - 1
                    i1 = i
                    i2 = i + 1

                    k = 1
                    BSPGrid.GetNode(i1, j1, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)

                    k = 2
                    BSPGrid.GetNode(i2, j1, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)

                    k = 3
                    BSPGrid.GetNode(i2, j2, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)
                    ' With CutToBoundary, a triangle is dropped when the mesh has no height at the
                    ' middle of its XY box. Skipping the first triangle still lets the second one
                    ' in the same cell be tested.
                    If CutToBoundary Then
                        Dim bx1 As Box3
                        Dim xm, ym, zm As Double

                        bx1 = InitBox3D()
                        For k = 1 To 3
                            AssignBox3D(bx1, Triangolo(k))
                        Next k
                        xm = bx1.Min.X + (bx1.Max.X - bx1.Min.X) * 0.5
                        ym = bx1.Min.Y + (bx1.Max.Y - bx1.Min.Y) * 0.5
                        zm = 0
                        Dim zt As Double
                        zt = InterpolateZ(xm, ym, zm)
                        If zt = 0 Then GoTo SecondTriangle
                    End If

                    ' Corners are passed in reverse order 3, 2, 1, which reverses the winding of
                    ' the node order read above.
                    nt.AddTriangle(Triangolo(3).X, Triangolo(3).Y, Triangolo(3).Z, 0, Triangolo(2).X, Triangolo(2).Y, Triangolo(2).Z, 0, Triangolo(1).X, Triangolo(1).Y, Triangolo(1).Z, 0)
                    For k = 1 To 3
                        ' A node becomes a new point only when no point is already found within
                        ' 0.001 of it in X and Y. This keeps nodes shared by neighbouring cells
                        ' from being added twice.
                        If nVert.FindPoint(Triangolo(k).X, Triangolo(k).Y, 0.001, Triangolo(k).Z) = 0 Then
                            nVert.AddVertex(Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z, 0)
                            nt.AddPoint(Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z, 0)
                        End If
                    Next
SecondTriangle:
                    k = 1
                    BSPGrid.GetNode(i1, j1, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)

                    k = 2
                    BSPGrid.GetNode(i2, j2, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)

                    k = 3
                    BSPGrid.GetNode(i1, j2, Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z)
                    If CutToBoundary Then
                        Dim bx1 As Box3
                        Dim xm, ym, zm As Double

                        bx1 = InitBox3D()
                        For k = 1 To 3
                            AssignBox3D(bx1, Triangolo(k))
                        Next k
                        xm = bx1.Min.X + (bx1.Max.X - bx1.Min.X) * 0.5
                        ym = bx1.Min.Y + (bx1.Max.Y - bx1.Min.Y) * 0.5
                        zm = 0
                        Dim zt As Double
                        zt = InterpolateZ(xm, ym, zm)
                        If zt = 0 Then GoTo NextCell
                    End If

                    nt.AddTriangle(Triangolo(3).X, Triangolo(3).Y, Triangolo(3).Z, 0, Triangolo(2).X, Triangolo(2).Y, Triangolo(2).Z, 0, Triangolo(1).X, Triangolo(1).Y, Triangolo(1).Z, 0)

                    For k = 1 To 3
                        If nVert.FindPoint(Triangolo(k).X, Triangolo(k).Y, 0.001, Triangolo(k).Z) = 0 Then
                            nVert.AddVertex(Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z, 0)
                            nt.AddPoint(Triangolo(k).X, Triangolo(k).Y, Triangolo(k).Z, 0)
                        End If
                    Next
NextCell:
                Next i
            Next j

            ' nt is reindexed after all triangles and points are added, before it is used for
            ' interpolation.
            nt.Reindex()
            If SmoothCurrentTriangleSet Then

                For i = 1 To PointCount
                    ' Each vertex keeps its X and Y and takes the height of the fitted surface at
                    ' that spot.
                    Vert(i).Z = nt.InterpolateZ(Vert(i).X, Vert(i).Y, 0)
                Next
                For i = 1 To TriangleCount
                    ' Triangle corners copy their vertex again through T so that Tr matches the
                    ' new heights.
                    Tr(i).A = Vert(CInt(Tr(i).A.T))
                    Tr(i).B = Vert(CInt(Tr(i).B.T))
                    Tr(i).C = Vert(CInt(Tr(i).C.T))
                Next
                nt = Nothing
                BSPGrid = Nothing
                nVert = Nothing
            Else
                BSPSurface = nt
                BSPGrid = Nothing
                nt = Nothing
                nVert = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Finds two inner points Bez(1) and Bez(2) on the segment from cor(indiceCor) to
    ''' cor(indiceCor+1) of chain indiceCC. They sit 1/Taglio of the span in from each end. For
    ''' example, from (0,0) to (10,4) with Taglio 4: dx is 2.5 and dy is 1, giving Bez(1) = (2.5,1)
    ''' and Bez(2) = (7.5,3).
    ''' </summary>
    Private Sub Spezza(ByRef indiceCC As Integer, ByRef indiceCor As Integer)
        Dim dx, dy As Double

        dx = Math.Abs(cc(indiceCC).cor(indiceCor).X - cc(indiceCC).cor(indiceCor + 1).X) / Taglio
        dy = Math.Abs(cc(indiceCC).cor(indiceCor).Y - cc(indiceCC).cor(indiceCor + 1).Y) / Taglio
        If cc(indiceCC).cor(indiceCor).X < cc(indiceCC).cor(indiceCor + 1).X Then
            Bez(1).X = cc(indiceCC).cor(indiceCor).X + dx
            Bez(2).X = cc(indiceCC).cor(indiceCor + 1).X - dx
        Else
            Bez(2).X = cc(indiceCC).cor(indiceCor + 1).X + dx
            Bez(1).X = cc(indiceCC).cor(indiceCor).X - dx
        End If
        If cc(indiceCC).cor(indiceCor).Y > cc(indiceCC).cor(indiceCor + 1).Y Then
            Bez(1).Y = cc(indiceCC).cor(indiceCor).Y - dy
            Bez(2).Y = cc(indiceCC).cor(indiceCor + 1).Y + dy
        Else
            Bez(1).Y = cc(indiceCC).cor(indiceCor).Y + dy
            Bez(2).Y = cc(indiceCC).cor(indiceCor + 1).Y - dy
        End If
    End Sub

    ''' <summary>
    ''' Appends a vertex and grows Vert by doubling once the count reaches the capacity. A zero t
    ''' gives the vertex its own index as T, which later maps corners back to Vert. The bounding box
    ''' Bx is widened to include the point.
    ''' </summary>
    Public Sub AddPoint(ByRef X As Double, ByRef Y As Double, ByRef z As Double, Optional ByRef t As Double = 0)
        PointCount += 1
        If PointCount >= MaxPoints Then
            MaxPoints *= 2
            ReDim Preserve Vert(MaxPoints)
        End If
        Vert(PointCount).X = X
        Vert(PointCount).Y = Y
        Vert(PointCount).Z = z
        If t Then
            Vert(PointCount).T = t
        Else
            Vert(PointCount).T = PointCount
        End If
        AssignBox3D(Bx, Vert(PointCount))
    End Sub
    ''' <summary>
    ''' Outside 1..PointCount, the by-reference outputs are left as they were.
    ''' </summary>
    Public Sub GetPoint(ByRef idx As Integer, ByRef X As Double, ByRef Y As Double, ByRef z As Double, Optional ByRef t As Double = 0)
        If idx > PointCount Or idx <= 0 Then
            Exit Sub
        End If
        X = Vert(idx).X
        Y = Vert(idx).Y
        z = Vert(idx).Z
        t = Vert(idx).T
    End Sub
    ''' <summary>
    ''' Stores one triangle with its corner coordinates and point indices i1..i3 in the T fields.
    ''' The bounding box is not updated here. Tr grows by doubling once TriangleCount reaches
    ''' MaxTri.
    ''' </summary>
    Public Sub AddTriangle(x1 As Double, y1 As Double, z1 As Double, i1 As Integer, x2 As Double, y2 As Double, z2 As Double, i2 As Integer, x3 As Double, y3 As Double, z3 As Double, i3 As Integer)
        Try

            ' In demo mode, adding a triangle once more than 31 points exist sets
            ' ecProtectionError and throws.
            If IsDemo() AndAlso PointCount > 31 Then
                LastErrorCode = Triangulator.cExitCodes.ecProtectionError
                Throw New Exception(1001)
            End If
            TriangleCount += 1
            If TriangleCount >= MaxTri Then
                MaxTri *= 2
                ReDim Preserve Tr(MaxTri)
            End If
            Tr(TriangleCount).A.X = x1
            Tr(TriangleCount).A.Y = y1
            Tr(TriangleCount).A.Z = z1
            Tr(TriangleCount).A.T = i1

            Tr(TriangleCount).B.X = x2
            Tr(TriangleCount).B.Y = y2
            Tr(TriangleCount).B.Z = z2
            Tr(TriangleCount).B.T = i2
            Tr(TriangleCount).C.X = x3
            Tr(TriangleCount).C.Y = y3
            Tr(TriangleCount).C.Z = z3
            Tr(TriangleCount).C.T = i3
        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' An index above TriangleCount leaves the outputs unchanged.
    ''' </summary>
    Public Sub GetTriangle(ByRef idx As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double)
        If idx > TriangleCount Then Exit Sub
        x1 = Tr(idx).A.X
        y1 = Tr(idx).A.Y
        z1 = Tr(idx).A.Z
        x2 = Tr(idx).B.X
        y2 = Tr(idx).B.Y
        z2 = Tr(idx).B.Z
        x3 = Tr(idx).C.X
        y3 = Tr(idx).C.Y
        z3 = Tr(idx).C.Z
    End Sub


    ''' <summary>
    ''' Cuts the mesh with horizontal planes OffSet apart, from zStart up to the top of Bx, and
    ''' returns the contour PointLists in Levels. Smooth sets Taglio, which controls where Spezza
    ''' places the curve control points. ResultFormat chooses plain polylines or spline output.
    ''' </summary>
    Public Function InterpolateCurveLevel(ByVal OffSet As Double, ByVal zStart As Double, Optional ByVal Smooth As Integer = 2, Optional ByVal ResultFormat As clCurveMode = clCurveMode.Cl_Plain) As Collection
        Dim i, j, n As Integer
        Dim z, t As Double
        Try

            LastErrorCode = Triangulator.cExitCodes.ecNoErrors
            CurveMode = ResultFormat
            ' Levels is emptied by removing its first item Count times. This works because a
            ' Collection is 1-based and shifts its items down on each removal.
            For j = 1 To Levels.Count
                Levels.Remove(1)
            Next
            Taglio = Smooth
            ' A zStart of -999 means start at the lowest Z of the mesh.
            If zStart = -999 Then
                t = Bx.Min.Z
            Else
                t = zStart
            End If
            ' n is the expected number of levels, used for the progress percentage and to stop
            ' early. For Min 100, Max 112 and OffSet 2.5, 4.8 rounds to 5, and the loop runs z =
            ' 100 to 110 five times.
            n = Math.Round((Bx.Max.Z - t) / OffSet)
            If n = 0 Then Return Nothing
            RRCount = 1
            For z = t To Bx.Max.Z Step OffSet
                i += 1
                ' Progress is i/(n+1) scaled to 100 and capped there. In the example above, the
                ' first level reports 17.
                j = CInt((i) / (n + 1) * 100)
                If j > 100 Then j = 100
                Teller.SendEvents(j, True)

                ' An abort request is cleared before returning, so the next run starts fresh.
                If AbortProc Then
                    AbortProc = False
                    LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                    Return Nothing
                End If
                IntersezioneTriangolo_Piano(z)
                RRCount += 1
            Next
            Teller.SendEvents(100, False)
            If i = 0 Then Return Nothing
            Toglievuote()
            ' These steps must run in this order: link the segments from each level into chains in
            ' cc, then turn those chains into PointLists.
            Cercacatene()
            Organizzacatene()
            Teller.SendEvents(100, False)

            Return Levels
        Catch ex As Exception
            Throw ex

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds three directed edges per triangle (A to B, B to C, C to A) from the corners' T point
    ''' indices. It then links each edge to the triangle on its other side. ReDim without Preserve
    ''' resets Done and eShared for every edge.
    ''' </summary>
    Public Sub GenerateEdgeList()
        Dim i, j, p1, p2 As Integer

        EdgeCount = 0
        ReDim Edges(TriangleCount * 3)
        For i = 1 To TriangleCount
            p1 = Tr(i).A.T
            p2 = Tr(i).B.T
            EdgeCount += 1
            Edges(EdgeCount).A = p1
            Edges(EdgeCount).B = p2
            Edges(EdgeCount).TriIdx = i
            p1 = Tr(i).B.T
            p2 = Tr(i).C.T
            EdgeCount += 1
            Edges(EdgeCount).A = p1
            Edges(EdgeCount).B = p2

            Edges(EdgeCount).TriIdx = i
            p1 = Tr(i).C.T
            p2 = Tr(i).A.T
            EdgeCount += 1
            Edges(EdgeCount).A = p1
            Edges(EdgeCount).B = p2
            Edges(EdgeCount).TriIdx = i
        Next i
        For i = 1 To EdgeCount
            If Edges(i).Done = False Then
                For j = 1 To EdgeCount
                    If Edges(j).Done = False Then
                        ' Two edges match when they belong to different triangles and join the
                        ' same two points in either direction. Both are then marked Done, so each
                        ' edge is linked at most once. An unmatched edge keeps eShared at 0.
                        If (Edges(j).TriIdx <> Edges(i).TriIdx) AndAlso ((Edges(j).A = Edges(i).A And Edges(j).B = Edges(i).B) Or (Edges(j).A = Edges(i).B And Edges(j).B = Edges(i).A)) Then
                            Edges(i).eShared = Edges(j).TriIdx
                            Edges(j).eShared = Edges(i).TriIdx
                            Edges(i).Done = True
                            Edges(j).Done = True
                            Exit For

                        End If
                    End If
                Next j


            End If
        Next i
    End Sub

    Private Sub Toglievuote()
    End Sub
    ''' <summary>
    ''' Turns each chain in cc into a PointList at the chain's height and adds it to Levels.
    ''' </summary>
    Private Sub Organizzacatene()
        Try
            Dim i, mj, n, j, il, NC As Integer
            Dim Col As XY()
            Dim aa As Integer
            Dim pl As PointList
            pl = New PointList


            NC = CCCount
            For i = 1 To NC
                n = cc(i).nCor
                ' A chain counts as closed when its first and last points share X and Y. This is
                ' checked before duplicate points are removed.
                If (cc(i).cor(1).X = cc(i).cor(n).X) And (cc(i).cor(1).Y = cc(i).cor(n).Y) Then
                    cc(i).chiusa = 1
                Else
                    cc(i).chiusa = 0
                End If
            Next i
            For i = 1 To NC
                n = cc(i).nCor

                ' Repeated consecutive points are removed from the end backwards. Removing a point
                ' then never shifts one that has not been checked yet.
                For j = n To 2 Step -1
                    il = j - 1
                    If cc(i).cor(j).X = cc(i).cor(il).X Then
                        If cc(i).cor(j).Y = cc(i).cor(il).Y Then
                            EliminaCOR(i, j)
                        End If
                    End If
                Next j
            Next i
            ' Chains left with fewer than two points are removed in descending order, so the
            ' indices still to visit stay valid.
            For i = NC To 1 Step -1
                n = cc(i).nCor
                If n < 2 Then EliminaCC(i)
            Next
            NC = CCCount
            For i = 1 To NC
                n = cc(i).nCor
                Dim q As Double = cc(i).Quota
                ' After the removal above, n is 2 here, so the chain is written as a straight
                ' two-point segment whatever CurveMode is.
                If n < 3 Then
                    ReDim Col(1)
                    Col(0) = cc(i).cor(1)
                    Col(1) = cc(i).cor(2)
                    pl = New PointList
                    pl.Model = cEnumModel.tdCurveLevel
                    pl.Elevation = q
                    mj = UBound(Col)
                    For aa = 0 To mj
                        pl.AddVertex(Col(aa).X, Col(aa).Y, q, 0)
                    Next aa
                    Levels.Add(pl)
                    pl = New PointList
                Else
                    ' Col holds 3*(n-1)+2 entries. Segment j puts its start point at mj =
                    ' 3*(j-2)+2, followed by its two Spezza points. The first segment fills Col(0)
                    ' and Col(1), and the last fills six entries up to the upper bound. For n = 4:
                    ' segment 1 fills 0 and 1, segment 2 fills 2 to 4, and segment 3 fills 5 to
                    ' 10.
                    ReDim Col(3 * (n - 1) + 1)
                    For j = 1 To n - 1
                        mj = (j - 2) * 3 + 2
                        Spezza(i, j)
                        ' Because n is at least 3 here, j = 1 and j = n-1 never match together, so
                        ' each segment takes exactly one branch.
                        If (cc(i).chiusa = 1) And (j = 1) Then
                            Col(0) = Bez(1)
                            Col(1) = Bez(2)
                        ElseIf (cc(i).chiusa = 0) And (j = 1) Then
                            Col(0) = cc(i).cor(j)
                            Col(1) = Bez(2)


                        ElseIf (cc(i).chiusa = 1) And (j = n - 1) Then
                            Col(mj) = cc(i).cor(j)
                            Col(mj + 1) = Bez(1)
                            Col(mj + 2) = Bez(2)
                            Col(mj + 3) = cc(i).cor(n)
                            ' A closed chain ends by repeating Col(0) twice, which brings the
                            ' curve back to its start.
                            Col(mj + 4) = Col(0)
                            Col(mj + 5) = Col(0)


                        ElseIf (cc(i).chiusa = 0) And (j = n - 1) Then
                            Col(mj) = cc(i).cor(j)
                            Col(mj + 1) = Bez(1)
                            Col(mj + 2) = Bez(2)
                            Col(mj + 3) = cc(i).cor(j + 1)
                            Col(mj + 4) = cc(i).cor(j + 1)
                            Col(mj + 5) = cc(i).cor(j + 1)
                        ElseIf j > 1 And j < n - 1 Then
                            Col(mj) = cc(i).cor(j)
                            Col(mj + 1) = Bez(1)
                            Col(mj + 2) = Bez(2)

                        End If
                    Next j
                    pl = New PointList
                    pl.Model = cEnumModel.tdCurveLevel
                    pl.Elevation = q
                    If CurveMode = clCurveMode.Cl_Plain Then
                        mj = UBound(Col)
                        For aa = 0 To mj
                            pl.AddVertex(Col(aa).X, Col(aa).Y, q, 0)
                        Next aa

                    Else
                        mj = UBound(Col)
                        ' In any mode other than plain, the control points are handed to BSPLine,
                        ' and its PointList replaces the one set up above.
                        pl = BSPLine(Col, mj, q)
                    End If

                    Levels.Add(pl)
                    pl = New PointList
                End If
            Next i

        Catch ex As Exception
            Throw ex

        End Try
    End Sub
    ''' <summary>
    ''' Removes chain indice by moving each later chain down one slot. Removing the last chain only
    ''' lowers the count.
    ''' </summary>
    Private Sub EliminaCC(ByVal indice As Integer)
        ' With no chains left there is nothing to remove.
        If CCCount < 1 Then Exit Sub
        If CCCount = indice Then
            CCCount -= 1
            Exit Sub
        End If
        Dim j As Integer
        For j = indice To CCCount - 1
            cc(j) = cc(j + 1)
        Next j
        CCCount -= 1
    End Sub

End Class
