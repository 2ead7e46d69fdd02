' Splits a triangle mesh at a horizontal plane, merges meshes, removes triangles and their
' orphaned vertices, and rebuilds links from corners to vertices. The shared state is the 1-based
' triangle array Tr, vertex array Vert and group records grp with their counts. Each triangle
' corner carries a .t tag holding a Vert index. Removal and merging shift those arrays and can
' leave the tags stale, so they end in a reindex. Long loops report progress through Teller, stop
' when AbortProc is set and record the outcome in LastErrorCode.
Imports DirectCadDataProvider.DataProvider

Partial Public Class TriangleMesh
    Implements IDisposable


    ''' <summary>
    ''' Builds two new meshes from this one. Triangles wholly above Elevation go to
    ''' UpperTriangleMesh, wholly below go to LowerTriangleMesh, and any triangle reaching the plane
    ''' is cut by TriangleSplit and its pieces are shared out. This mesh itself is not changed.
    ''' </summary>
    Public Sub HorizontalSplitSimple(ByRef Elevation As Double, ByRef LowerTriangleMesh As TriangleMesh, ByRef UpperTriangleMesh As TriangleMesh)
        Dim I As Integer, J As Integer
        Dim Cs(3) As Coord3
        Dim c As Coord3
        Dim b As Box3
        Dim S As Short
        Dim NUpper As Integer, NLower As Integer
        Dim TmpUpper() As Coord3, TmpLower() As Coord3
        Dim TmpPointList As New PointList
        Dim PointListUpper As New PointList
        Dim PointListLower As New PointList
        Dim TmpTriMesh As New TriangleMesh
        Dim PLU As New TriangleMesh
        Dim PLL As New TriangleMesh
        Dim T As New Triangulator
        For I = 1 To TriangleCount
            ' Pressing Esc exits before the output arguments are assigned, so the caller keeps
            ' whatever meshes it passed in.
            If EscKey() Then
                LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                Exit Sub
            End If
            S = 0
            b = InitBox3D()
            AssignBox3D(b, Tr(I).A)
            AssignBox3D(b, Tr(I).B)
            AssignBox3D(b, Tr(I).C)
            ' The strict comparisons decide the case from the bounding box. With corners at z 2,
            ' 5, 7 and Elevation 4, S stays 0 and the triangle is split; with corners at z 5, 6,
            ' 7, Min.z 5 > 4 gives S = 1. A triangle whose highest corner is exactly at Elevation
            ' also stays at 0 and is split.
            If b.Max.z < Elevation Then S = -1
            If b.Min.z > Elevation Then S = 1
            Cs(0) = Tr(I).A
            Cs(1) = Tr(I).B
            Cs(2) = Tr(I).C
            ' Repeats the first corner at index 3 so the corner ring is closed in the array handed
            ' to TriangleSplit.
            Cs(3) = Cs(0)
            If S = 0 Then
                NUpper = 0 : NLower = 0
                TmpUpper = Nothing : TmpLower = Nothing
                TriangleSplit(Cs, Elevation, TmpUpper, NUpper, TmpLower, NLower)
                ' More than three points from the upper side form a polygon, which a fresh
                ' Triangulator turns into triangles that are merged without reindexing. Exactly
                ' three points are added as one triangle, and fewer than three add nothing.
                If NUpper > 3 Then
                    TmpPointList = New PointList
                    For J = 1 To NUpper
                        c = TmpUpper(J)
                        TmpPointList.AddVertex(c.x, c.y, c.z, 0)
                    Next J
                    TmpTriMesh = New TriangleMesh
                    Dim T1 As New Triangulator
                    T1.Initialise(TmpPointList, Nothing)
                    TmpTriMesh = T1.GetTriangleMesh
                    ' The points of the merged piece are not added here because MergeTriangleMesh
                    ' adds them itself.
                    PLU.MergeTriangleMesh(TmpTriMesh, False)
                    For J = 1 To NUpper
                        c = TmpUpper(J)
                        ' This point list deduplicates on x and y only, within 0.001. Two points
                        ' at the same plan position but different heights are therefore recorded
                        ' once.
                        If PointListUpper.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListUpper.AddVertex(c.x, c.y, c.z, 0)
                        End If
                    Next J
                ElseIf NUpper = 3 Then
                    PLU.AddTriangle(TmpUpper(1).x, TmpUpper(1).y, TmpUpper(1).z, 0, TmpUpper(2).x, TmpUpper(2).y, TmpUpper(2).z, 0, TmpUpper(3).x, TmpUpper(3).y, TmpUpper(3).z, 0)
                    For J = 1 To NUpper
                        c = TmpUpper(J)
                        If PointListUpper.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListUpper.AddVertex(c.x, c.y, c.z, 0)
                            PLU.AddPoint(c.x, c.y, c.z, 0)
                        End If
                    Next J
                End If
                If NLower > 3 Then
                    TmpPointList = New PointList
                    For J = 1 To NLower
                        c = TmpLower(J)
                        TmpPointList.AddVertex(c.x, c.y, c.z, 0)
                    Next J
                    TmpTriMesh = New TriangleMesh
                    Dim T2 As New Triangulator
                    T2.Initialise(TmpPointList, Nothing)
                    TmpTriMesh = T2.GetTriangleMesh
                    PLL.MergeTriangleMesh(TmpTriMesh, False)
                    For J = 1 To NLower
                        c = TmpLower(J)
                        If PointListLower.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListLower.AddVertex(c.x, c.y, c.z, 0)
                        End If
                    Next J
                ElseIf NLower = 3 Then
                    PLL.AddTriangle(TmpLower(1).x, TmpLower(1).y, TmpLower(1).z, 0, TmpLower(2).x, TmpLower(2).y, TmpLower(2).z, 0, TmpLower(3).x, TmpLower(3).y, TmpLower(3).z, 0)
                    For J = 1 To NLower
                        c = TmpLower(J)
                        If PointListLower.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListLower.AddVertex(c.x, c.y, c.z, 0)
                            PLL.AddPoint(c.x, c.y, c.z, 0)
                        End If
                    Next J
                End If
            Else
                ' An unsplit triangle is copied whole, and its corners are added as points unless
                ' a point at the same x, y is already listed.
                If S = 1 Then
                    PLU.AddTriangle(Tr(I).A.x, Tr(I).A.y, Tr(I).A.z, 0, Tr(I).B.x, Tr(I).B.y, Tr(I).B.z, 0, Tr(I).C.x, Tr(I).C.y, Tr(I).C.z, 0)
                    For J = 0 To 2
                        c = Cs(J)
                        If PointListUpper.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListUpper.AddVertex(c.x, c.y, c.z, 0)
                            PLU.AddPoint(c.x, c.y, c.z, 0)
                        End If
                    Next J
                Else
                    PLL.AddTriangle(Tr(I).A.x, Tr(I).A.y, Tr(I).A.z, 0, Tr(I).B.x, Tr(I).B.y, Tr(I).B.z, 0, Tr(I).C.x, Tr(I).C.y, Tr(I).C.z, 0)
                    For J = 0 To 2
                        c = Cs(J)
                        If PointListLower.FindPoint(c.x, c.y, 0.001, 0) = 0 Then
                            PointListLower.AddVertex(c.x, c.y, c.z, 0)
                            PLL.AddPoint(c.x, c.y, c.z, 0)
                        End If
                    Next J
                End If
            End If
        Next I
        ' The outputs are assigned only after every triangle has been processed.
        LowerTriangleMesh = PLL
        UpperTriangleMesh = PLU
        PLU = Nothing
        PLL = Nothing
        PointListUpper = Nothing
        PointListLower = Nothing
    End Sub

    ''' <summary>
    ''' Swapping corners A and C reverses the winding order while B stays in place; each corner's .t
    ''' tag moves with its coordinates.
    ''' </summary>
    Public Sub InvertTriangleOrientation(ByRef Index As Integer)
        Dim C As Coord3
        C = Tr(Index).A
        Tr(Index).A = Tr(Index).C
        Tr(Index).C = C
    End Sub

    ''' <summary>
    ''' Drops deleted group records, then gives every triangle corner the index of the first vertex
    ''' matching it within 0.001 on each axis. A corner with no match gets a new vertex appended.
    ''' The search is triangles times points, which is why progress is reported.
    ''' </summary>
    Private Sub Reindex2()
        Dim I As Integer, J As Integer, K As Integer, L As Integer, Npf As Integer, pf As Integer
        LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        I = 0
        Do While I < ngrp
            I = I + 1
            If grp(I).deleted Then RemoveProperty(I) : I = I - 1
        Loop : ReDim Preserve grp(ngrp)
        Bx = InitBox3D()
        For J = 1 To PointCount
            ' Every vertex is tagged with its own position and the mesh bounding box Bx is rebuilt
            ' from scratch.
            Vert(J).t = J
            AssignBox3D(Bx, Vert(J))
        Next J
        For I = 1 To TriangleCount
            ' The / operator divides in floating point and the result is rounded into the integer;
            ' for example I = 1 of 3 triangles gives 33.
            Npf = I / TriangleCount * 100 : If Npf > 100 Then Npf = 100
            Teller.SendEvents(Npf, True)
            ' AbortProc is cleared before exiting so the next long operation does not stop at
            ' once.
            If AbortProc Then AbortProc = False : LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser : Exit Sub
            K = 0 : L = 0 : pf = 0
            For J = 1 To PointCount
                ' The guards keep the first matching vertex for each corner; the loop ends early
                ' once all three corners are matched.
                If K = 0 Then If Math.Abs(Tr(I).A.x - Vert(J).x) < 0.001 Then If Math.Abs(Tr(I).A.y - Vert(J).y) < 0.001 Then If Math.Abs(Tr(I).A.z - Vert(J).z) < 0.001 Then K = J
                If pf = 0 Then If Math.Abs(Tr(I).B.x - Vert(J).x) < 0.001 Then If Math.Abs(Tr(I).B.y - Vert(J).y) < 0.001 Then If Math.Abs(Tr(I).B.z - Vert(J).z) < 0.001 Then pf = J
                If L = 0 Then If Math.Abs(Tr(I).C.x - Vert(J).x) < 0.001 Then If Math.Abs(Tr(I).C.y - Vert(J).y) < 0.001 Then If Math.Abs(Tr(I).C.z - Vert(J).z) < 0.001 Then L = J
                If K > 0 And pf > 0 And L > 0 Then Exit For
            Next J
            ' Corners without a match are appended through AddPoint and tagged with PointCount as
            ' read right after that call.
            If K = 0 Or pf = 0 Or L = 0 Then
                If K = 0 Then AddPoint(Tr(I).A.x, Tr(I).A.y, Tr(I).A.z, 0) : Tr(I).A.t = PointCount Else Tr(I).A.t = K
                If pf = 0 Then AddPoint(Tr(I).B.x, Tr(I).B.y, Tr(I).B.z, 0) : Tr(I).B.t = PointCount Else Tr(I).B.t = pf
                If L = 0 Then AddPoint(Tr(I).C.x, Tr(I).C.y, Tr(I).C.z, 0) : Tr(I).C.t = PointCount Else Tr(I).C.t = L
            Else : Tr(I).A.t = K : Tr(I).B.t = pf : Tr(I).C.t = L
            End If
        Next I
        Teller.SendEvents(100, False)

    End Sub


    ''' <summary>
    ''' Appends the points of TriMesh that are not already present within 0.001 on x, y and z, then
    ''' appends every triangle with its color and group. A Nothing mesh returns with no error set.
    ''' </summary>
    Public Sub MergeTriangleMesh(ByRef TriMesh As TriangleMesh, Optional ByRef DoReindex As Boolean = True)
        Dim I As Integer, J As Integer, OK As Boolean, Npf As Integer, aTriangle(2) As Coord3
        LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        If TriMesh Is Nothing Then Exit Sub
        For I = 1 To TriMesh.PointCount
            Npf = I / TriMesh.PointCount * 100 : If Npf > 100 Then Npf = 100
            Teller.SendEvents(Npf, True)
            ' An abort here exits after some points were added and before any triangle is copied.
            If AbortProc Then AbortProc = False : LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser : Exit Sub
            ' aTriangle(0) serves only as a scratch point during this first pass.
            TriMesh.GetPoint(I, aTriangle(0).x, aTriangle(0).y, aTriangle(0).z, 0)
            OK = True
            For J = 1 To PointCount
                If Math.Abs(aTriangle(0).x - Vert(J).x) < 0.001 Then
                    If Math.Abs(aTriangle(0).y - Vert(J).y) < 0.001 Then
                        If Math.Abs(aTriangle(0).z - Vert(J).z) < 0.001 Then
                            OK = False
                            Exit For
                        End If
                    End If
                End If
            Next J
            If OK Then AddPoint(aTriangle(0).x, aTriangle(0).y, aTriangle(0).z, 0)
        Next I
        For I = 1 To TriMesh.TriangleCount
            TriMesh.GetTriangle(I, aTriangle(0).x, aTriangle(0).y, aTriangle(0).z, aTriangle(1).x, aTriangle(1).y, aTriangle(1).z, aTriangle(2).x, aTriangle(2).y, aTriangle(2).z)
            AddTriangle(aTriangle(0).x, aTriangle(0).y, aTriangle(0).z, 0, aTriangle(1).x, aTriangle(1).y, aTriangle(1).z, 0, aTriangle(2).x, aTriangle(2).y, aTriangle(2).z, 0)
            ' The triangle just appended is at index TriangleCount, so its color and group are
            ' copied there.
            Color(TriangleCount) = TriMesh.Color(I)
            Group(TriangleCount) = TriMesh.Group(I)
        Next I
        ' Callers that merge many pieces pass False and leave the corner tags to be rebuilt later.
        If DoReindex Then Reindex()
    End Sub
    ''' <summary>
    ''' Returns True only when Inside reports a Pin value above 1 for the point (X, Y) against the
    ''' triangle's plan outline. An idx beyond TriangleCount returns the default False.
    ''' </summary>
    Public Function PointInsideTriangle(ByRef idx As Integer, ByRef X As Double, ByRef Y As Double) As Boolean
        Dim Pin As Short
        If idx <= TriangleCount Then
            ' Inside receives a 1-based three-point outline; element 0 stays unused.
            Dim Pnt(3) As DirectCadDataProvider.DataProvider.XY
            Pnt(1).X = Tr(idx).A.x : Pnt(1).Y = Tr(idx).A.y
            Pnt(2).X = Tr(idx).B.x : Pnt(2).Y = Tr(idx).B.y
            Pnt(3).X = Tr(idx).C.x : Pnt(3).Y = Tr(idx).C.y
            Inside(Pnt, 3, X, Y, Pin)
            PointInsideTriangle = Pin > 1
        End If
    End Function

    ''' <summary>
    ''' Removes a triangle by shifting later triangles down one slot. A group record at the same
    ''' index is also marked deleted, and any vertices of the removed triangle that no remaining
    ''' triangle references are then removed.
    ''' </summary>
    Public Sub RemoveTriangle(ByRef Index As Integer)

        Dim A, B, C As DirectCadDataProvider.DataProvider.Coord3
        Dim I As Integer
        If Index <= TriangleCount Then
            If Index <= ngrp Then grp(Index).deleted = True
            A = Tr(Index).A : B = Tr(Index).B : C = Tr(Index).C
            For I = Index To TriangleCount - 1
                Tr(I) = Tr(I + 1)
            Next I
            TriangleCount = TriangleCount - 1
            ' A saved corner whose vertex index is still used by a remaining triangle is set to
            ' -999. Only tags that stay positive count as orphaned vertices.
            For I = 1 To TriangleCount
                If A.t > 0 Then
                    If Tr(I).A.t = A.t Then A.t = -999
                    If Tr(I).B.t = A.t Then A.t = -999
                    If Tr(I).C.t = A.t Then A.t = -999
                End If
                If B.t > 0 Then
                    If Tr(I).A.t = B.t Then B.t = -999
                    If Tr(I).B.t = B.t Then B.t = -999
                    If Tr(I).C.t = B.t Then B.t = -999
                End If
                If C.t > 0 Then
                    If Tr(I).A.t = C.t Then C.t = -999
                    If Tr(I).B.t = C.t Then C.t = -999
                    If Tr(I).C.t = C.t Then C.t = -999
                End If
            Next I
            ' Each still-positive index is passed to myRemovePoint, and a reindex follows whenever
            ' at least one removal happened.
            If A.t > 0 Then myRemovePoint(A.t)
            If B.t > 0 Then myRemovePoint(B.t)
            If C.t > 0 Then myRemovePoint(C.t)
            If A.t > 0 Or B.t > 0 Or C.t > 0 Then Reindex()

        End If
    End Sub

    ''' <summary>
    ''' Shifts vertices above n down one slot. Every vertex index above n drops by one, so corner
    ''' tags pointing past n are stale until a reindex runs. An empty list returns unchanged.
    ''' </summary>
    Private Sub myRemovePoint(ByVal n As Integer)
        Dim I As Integer

        If PointCount = 0 Then Exit Sub
        For I = n To PointCount - 1
            Vert(I) = Vert(I + 1)
        Next I
        PointCount = PointCount - 1
    End Sub


    ''' <summary>
    ''' Compacts grp by shifting later records down and decrementing ngrp. The array keeps its size,
    ''' and an index beyond ngrp does nothing.
    ''' </summary>
    Private Sub RemoveProperty(ByRef Index As Integer)
        Dim I As Integer
        If Index <= ngrp Then
            For I = Index To ngrp - 1
                grp(I) = grp(I + 1)
            Next I
            ngrp = ngrp - 1
        End If
    End Sub

End Class
