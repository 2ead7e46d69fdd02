' Stores and reads per-mesh and per-group key/value properties, edits and queries the triangle
' array Tr, and draws the mesh shaded by height. The mesh-wide pairs live in cProp (count ncpr)
' and the per-group pairs in grp (count ngrp). Both are kept 1-based with slot 0 unused, and
' ReadProperties and WriteProperties move them to a binary file in the same fixed order. SwapEdge,
' TextureCoord, FindTriangle, TriangleIntersectTriangle2D and DrawShaded all work on the corners
' stored in Tr. TextureCoord and DrawShaded also use the mesh box Bx.
Option Strict Off
Option Explicit On
Imports System.Math
Imports DirectCadDataProvider
Imports DirectCadDataProvider.DataProvider
Imports Terrain14.TerrModule
Partial Public Class TriangleMesh
    Implements IDisposable

    ''' <summary>
    ''' Reads ngrp, then ncpr, then the two arrays, which is the order WriteProperties writes them.
    ''' The arrays are sized from the counts before FileGet so that each array read fills exactly
    ''' that many slots.
    ''' </summary>
    Public Sub ReadProperties(ByRef File As String)
        Dim Fnum As Integer
        Fnum = FreeFile()
        FileOpen(Fnum, File, OpenMode.Binary)
        FileGet(Fnum, ngrp)
        FileGet(Fnum, ncpr)
        ReDim grp(ngrp)
        ReDim cProp(ncpr)
        FileGet(Fnum, grp)
        FileGet(Fnum, cProp)
        FileClose(Fnum)
    End Sub
    Private Sub SwapEdge(ByRef edge As Integer)
        Dim T1 As Integer
        Dim T2 As Integer
        Dim a As Coord3
        Dim b As Coord3
        Dim I1 As Integer
        Dim I2 As Integer
        Dim P1(6) As Coord3
        Dim P2(6) As Coord3
        ' Edges outside 1..EdgeCount are ignored. T1 and T2 are the triangles on either side of
        ' the edge, and both must hold both edge ends in plan for the corner matching below to
        ' find an off-edge corner in each.
        If edge <= 0 Or edge > EdgeCount Then Exit Sub
        T1 = Edges(edge).TriIdx
        T2 = Edges(edge).eShared
        a = Vert(Edges(edge).A)
        b = Vert(Edges(edge).b)
        P1(1) = Tr(T1).A
        P1(2) = Tr(T1).b
        P1(3) = Tr(T1).C
        P1(4) = Tr(T2).A
        P1(5) = Tr(T2).b
        P1(6) = Tr(T2).C
        With Tr(T1)
            ' Corners are matched in plan with a 0.001 tolerance; I1 and I2 are the corners that
            ' match neither edge end.
            If Not (Abs(.A.x - a.x) < 0.001 And Abs(.A.y - a.y) < 0.001) And Not (Abs(.A.x - b.x) < 0.001 And Abs(.A.y - b.y) < 0.001) Then I1 = 1
            If Not (Abs(.b.x - a.x) < 0.001 And Abs(.b.y - a.y) < 0.001) And Not (Abs(.b.x - b.x) < 0.001 And Abs(.b.y - b.y) < 0.001) Then I1 = 2
            If Not (Abs(.C.x - a.x) < 0.001 And Abs(.C.y - a.y) < 0.001) And Not (Abs(.C.x - b.x) < 0.001 And Abs(.C.y - b.y) < 0.001) Then I1 = 3
        End With
        With Tr(T2)
            If Not (Abs(.A.x - a.x) < 0.001 And Abs(.A.y - a.y) < 0.001) And Not (Abs(.A.x - b.x) < 0.001 And Abs(.A.y - b.y) < 0.001) Then I2 = 4
            If Not (Abs(.b.x - a.x) < 0.001 And Abs(.b.y - a.y) < 0.001) And Not (Abs(.b.x - b.x) < 0.001 And Abs(.b.y - b.y) < 0.001) Then I2 = 5
            If Not (Abs(.C.x - a.x) < 0.001 And Abs(.C.y - a.y) < 0.001) And Not (Abs(.C.x - b.x) < 0.001 And Abs(.C.y - b.y) < 0.001) Then I2 = 6
        End With
        ' Example: if T1 = (a, b, X), then I1 = 3 and P2(1..3) = (X, a, b). If T2 = (b, a, Y),
        ' then I2 = 6 and P2(4) = Y. After the swap, T1 = (X, a, Y) and T2 = (Y, b, X), so the
        ' shared side a–b is replaced by X–Y.
        P2(1) = P1(I1)
        Select Case I1
            Case 1
                P2(2) = P1(2)
                P2(3) = P1(3)
            Case 2
                P2(2) = P1(3)
                P2(3) = P1(1)
            Case 3
                P2(2) = P1(1)
                P2(3) = P1(2)
        End Select
        P2(4) = P1(I2)
        Select Case I2
            Case 4
                P2(5) = P1(5)
                P2(6) = P1(6)
            Case 5
                P2(5) = P1(4)
                P2(6) = P1(6)
            Case 6
                P2(5) = P1(4)
                P2(6) = P1(5)
        End Select
        ' The edge ends follow each off-edge corner in the triangle's own turn, so the new
        ' diagonal joins P2(1) and P2(4) and both triangles keep their winding.
        Tr(T1).A = P2(1)
        Tr(T1).b = P2(2)
        Tr(T1).C = P2(4)
        Tr(T2).A = P2(4)
        Tr(T2).b = P2(3)
        Tr(T2).C = P2(1)
    End Sub
    ''' <summary>
    ''' Returns u,v for the three corners of triangle Index, taken from the x and y of the first
    ''' three points produced by ComputeTextureCoordinate against the mesh box Bx. Index is not
    ''' range-checked.
    ''' </summary>
    Public Sub TextureCoord(ByRef Index As Integer, ByRef u1 As Single, ByRef v1 As Single, ByRef u2 As Single, ByRef v2 As Single, ByRef u3 As Single, ByRef v3 As Single)
        Dim I1 As Integer
        Dim V(4) As Coord3
        Dim T(4) As Coord3
        I1 = Index
        T(1) = Tr(I1).A
        T(2) = Tr(I1).b
        T(3) = Tr(I1).C
        T(4) = Tr(I1).A
        ' T(4) repeats the first corner so the triangle is passed as a closed ring of three sides.
        Call TerrModule.ComputeTextureCoordinate(T, 3, Bx, V)
        u1 = V(1).x
        v1 = V(1).y
        u2 = V(2).x
        v2 = V(2).y
        u3 = V(3).x
        v3 = V(3).y
    End Sub
    ''' <summary>
    ''' Builds the outline of the plan overlap between mesh triangle TriIdx (P) and the given
    ''' triangle Q as two-point path segments in RetPlist. Pieces of Q's sides take their height
    ''' from the mesh triangle through GetZ. Pieces of P's sides take their height from the plane
    ''' through Q's three points.
    ''' </summary>
    Public Sub TriangleIntersectTriangle2D(ByRef TriIdx As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef RetPlist As Collection)
        Dim k, J As Integer
        Dim i As Integer
        Dim In1 As Short
        Dim In2 As Short
        Dim P(3) As Coord3
        Dim Q(3) As Coord3
        Dim Bo As Box3
        Dim Bq As Box3
        Dim P1 As Coord3
        Dim P2 As Coord3
        Dim R1 As Coord3
        Dim R2 As Coord3
        Dim Plist As PointList
        Dim c As Collection
        Dim PolyP(4) As XY
        Dim PolyQ(4) As XY
        Dim I1 As Integer
        Dim I2 As Integer

        Plist = New PointList
        c = New Collection
        ' On a bad index, and on the box rejection below, RetPlist is left as the caller passed
        ' it, not replaced with an empty collection.
        If TriIdx = 0 Or TriIdx > TriangleCount Then Exit Sub
        I1 = TriIdx
        P(0) = Tr(I1).A
        P(1) = Tr(I1).b
        P(2) = Tr(I1).C
        P(3) = P(0)
        For J = 0 To 3
            PolyP(J + 1).X = P(J).x
            PolyP(J + 1).Y = P(J).y
        Next
        Q(0).x = x1
        Q(0).y = y1
        Q(0).z = z1
        Q(1).x = x2
        Q(1).y = y2
        Q(1).z = z2
        Q(2).x = x3
        Q(2).y = y3
        Q(2).z = z3
        Q(3) = Q(0)
        For J = 0 To 3
            PolyQ(J + 1).X = Q(J).x
            PolyQ(J + 1).Y = Q(J).y
        Next
        J = 0
        ' Plan bounding boxes of both triangles. If they are disjoint in x or y, no overlap is
        ' possible and the method leaves early.
        Bo = TerrModule.InitBox3D
        Bq = TerrModule.InitBox3D
        J = 0
        Do While J <= 2
            TerrModule.AssignBox3D(Bo, P(J))
            TerrModule.AssignBox3D(Bq, Q(J))
            J = J + 1
        Loop
        If Bq.Min.x > Bo.Max.x Or Bq.Max.x < Bo.Min.x Then Exit Sub
        If Bq.Min.y > Bo.Max.y Or Bq.Max.y < Bo.Min.y Then Exit Sub
        ' Counts the corners of P that equal some corner of Q, with z ignored. Q(3) is a copy of
        ' Q(0), so scanning J up to 3 adds no extra matches.
        k = 0
        Do While k <= 2
            J = 0
            Do While J <= 3
                If TerrModule.Equal(P(k), Q(J), False) Then
                    i = i + 1
                    Exit Do
                End If
                J = J + 1
            Loop
            k = k + 1
        Loop
        ' When the triangles share all three corners in plan, the outline is simply P's three
        ' sides at P's own heights.
        If i = 3 Then
            k = 0
            Do While k <= 1
                R1 = P(k)
                R2 = P(k + 1)
                c.Add(SegmentPath(R1, R2))
                k = k + 1
            Loop
            R1 = P(2)
            R2 = P(0)
            c.Add(SegmentPath(R1, R2))
            RetPlist = c
            Exit Sub
        End If
        ' First pass over Q's three sides. Each end is tested against the closed ring PolyP, and a
        ' result above 1 is treated as inside P.
        k = 0
        Do While k <= 2
            P1 = Q(k)
            P2 = Q(k + 1)
            I2 = 4
            Call TerrModule.Inside(PolyP, I2, P1.x, P1.y, In1)
            I2 = 4
            Call TerrModule.Inside(PolyP, I2, P2.x, P2.y, In2)
            ' Both ends inside: the whole side is kept. One end inside: the side is cut at the
            ' first side of P it crosses. Both ends outside: the side is kept only between two
            ' crossings.
            If In1 > 1 And In2 > 1 Then
                R1 = P1
                R2 = P2
                R1.z = Me.GetZ(I1, R1.x, R1.y)
                R2.z = Me.GetZ(I1, R2.x, R2.y)
                c.Add(SegmentPath(R1, R2))
            ElseIf In1 > 1 And In2 < 2 Then
                R1 = P1
                R1.z = Me.GetZ(I1, R1.x, R1.y)
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y) Then
                        Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y, R2.x, R2.y)
                        R2.z = Me.GetZ(I1, R2.x, R2.y)
                        c.Add(SegmentPath(R1, R2))
                        Exit Do
                    End If
                    J = J + 1
                Loop
            ElseIf In1 < 2 And In2 > 1 Then
                R2 = P2
                R2.z = Me.GetZ(I1, R2.x, R2.y)
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y) Then
                        Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y, R1.x, R1.y)
                        R1.z = Me.GetZ(I1, R1.x, R1.y)
                        c.Add(SegmentPath(R1, R2))
                        Exit Do
                    End If
                    J = J + 1
                Loop
            ElseIf In1 < 2 And In2 < 2 Then
                ' The crossings are found in the order of P's sides (J = 0, 1, 2), not along Q's
                ' side, so R1 and R2 can come out in either direction.
                i = 0
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y) Then
                        i = i + 1
                        Select Case i
                            Case 1
                                Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y, R1.x, R1.y)
                                R1.z = Me.GetZ(I1, R1.x, R1.y)
                            Case 2
                                Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, P(J).x, P(J).y, P(J + 1).x, P(J + 1).y, R2.x, R2.y)
                                R2.z = Me.GetZ(I1, R2.x, R2.y)
                                Exit Do
                        End Select
                    End If
                    J = J + 1
                Loop
                If i = 2 Then
                    c.Add(SegmentPath(R1, R2))
                ElseIf i = 1 Then
                    Stop
                End If
            End If
            k = k + 1
        Loop
        ' Second pass, the mirror of the first: P's sides are clipped against PolyQ, and heights
        ' come from Q's plane instead of the mesh.
        k = 0
        Do While k <= 2
            P1 = P(k)
            P2 = P(k + 1)
            I2 = 4
            Call TerrModule.Inside(PolyQ, I2, P1.x, P1.y, In1)
            I2 = 4
            Call TerrModule.Inside(PolyQ, I2, P2.x, P2.y, In2)

            If In1 > 1 And In2 > 1 Then
                R1 = P1
                R2 = P2
                R1.z = TerrModule.GetZFromPlane(R1.x, R1.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                R2.z = TerrModule.GetZFromPlane(R2.x, R2.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                c.Add(SegmentPath(R1, R2))
            ElseIf In1 > 1 And In2 < 2 Then
                R1 = P1
                R1.z = TerrModule.GetZFromPlane(R1.x, R1.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y) Then
                        Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y, R2.x, R2.y)
                        R2.z = TerrModule.GetZFromPlane(R2.x, R2.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                        c.Add(SegmentPath(R1, R2))
                        Exit Do
                    End If
                    J = J + 1
                Loop
            ElseIf In1 < 2 And In2 > 1 Then
                R2 = P2
                R2.z = TerrModule.GetZFromPlane(R2.x, R2.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y) Then
                        Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y, R1.x, R1.y)
                        R1.z = TerrModule.GetZFromPlane(R1.x, R1.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                        c.Add(SegmentPath(R1, R2))
                        Exit Do
                    End If
                    J = J + 1
                Loop
            ElseIf In1 < 2 And In2 < 2 Then
                i = 0
                J = 0
                Do While J <= 2
                    If TerrModule.SEGMENT_INTERSECT(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y) Then
                        i = i + 1
                        Select Case i
                            Case 1
                                Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y, R1.x, R1.y)
                                R1.z = TerrModule.GetZFromPlane(R1.x, R1.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                            Case 2
                                Call TerrModule.LINE_INTERSECTION(P1.x, P1.y, P2.x, P2.y, Q(J).x, Q(J).y, Q(J + 1).x, Q(J + 1).y, R2.x, R2.y)
                                R2.z = TerrModule.GetZFromPlane(R2.x, R2.y, x1, y1, z1, x2, y2, z2, x3, y3, z3)
                                Exit Do
                        End Select
                    End If
                    J = J + 1
                Loop
                If i = 2 Then
                    c.Add(SegmentPath(R1, R2))
                ElseIf i = 1 Then
                    Stop
                End If
            End If
            k = k + 1
        Loop
        RetPlist = c
    End Sub
    ''' <summary>
    ''' Wraps two points as a PointList in path mode. This is the element type returned in RetPlist
    ''' by the intersection routine.
    ''' </summary>
    Private Function SegmentPath(ByVal q1 As DirectCadDataProvider.DataProvider.Coord3, ByVal q2 As DirectCadDataProvider.DataProvider.Coord3) As PointList
        Dim PL As PointList
        PL = New PointList
        PL.Model = Triangulator.cEnumModel.csPath
        With PL
            .AddVertex(q1.x, q1.y, q1.z, 0)
            .AddVertex(q2.x, q2.y, q2.z, 0)
        End With
        Return PL
    End Function
    ''' <summary>
    ''' Writes the counts and arrays in the order ReadProperties expects, after showing a modal
    ''' message box on each call.
    ''' </summary>
    Public Sub WriteProperties(ByRef File As String)
        Dim Fnum As Integer
        MsgBox("Controllare WriteProperty: FilePut si comporta diversamente da Put")
        Fnum = FreeFile()
        FileOpen(Fnum, File, OpenMode.Binary)
        FilePut(Fnum, ngrp)
        FilePut(Fnum, ncpr)
        FilePut(Fnum, grp)
        FilePut(Fnum, cProp)
        FileClose(Fnum)
    End Sub
    ''' <summary>
    ''' Default property: a mesh-wide key/value lookup by linear search over cProp(1..ncpr), where
    ''' the first matching key wins. Get returns Nothing when the key is absent.
    ''' </summary>
    Public Default Property ClassProperty(ByVal key As String) As Object
        Get
            Dim i As Integer
            For i = 1 To ncpr
                If cProp(i).key = key Then
                    ClassProperty = cProp(i).value
                    Exit Property
                End If
            Next
        End Get
        Set(ByVal Value)
            Dim i As Integer
            For i = 1 To ncpr
                If cProp(i).key = key Then cProp(i).value = Value : Exit Property
            Next
            ' A new key is appended: the array grows by one slot and ncpr is raised to match, so a
            ' later ReadProperties/WriteProperties round trip keeps it.
            ncpr = ncpr + 1
            ReDim Preserve cProp(ncpr)
            cProp(ncpr).key = key
            cProp(ncpr).value = Value
        End Set
    End Property
    ''' <summary>
    ''' A per-group key/value store: Index selects grp(Index), and the lookup runs over that group's
    ''' prop(1..np). Get returns Nothing when Index is above ngrp or the key is absent.
    ''' </summary>
    Public Property TriProperty(ByVal Index As Integer, ByVal key As String) As Object
        Get
            Dim i As Integer
            If ngrp < Index Then Exit Property
            For i = 1 To grp(Index).np
                If grp(Index).prop(i).key = key Then
                    TriProperty = grp(Index).prop(i).value
                    Exit Property
                End If
            Next
        End Get
        Set(ByVal Value)
            Dim i As Integer
            ' Setting a property on a group past ngrp grows grp up to Index. The new groups start
            ' with np = 0, so the search loop below does nothing and the key is appended as
            ' prop(1).
            If ngrp < Index Then
                ngrp = Index
                ReDim Preserve grp(Index)
            End If
            For i = 1 To grp(Index).np
                If grp(Index).prop(i).key = key Then grp(Index).prop(i).value = Value : Exit Property
            Next
            ' np and the prop array grow together, so prop stays 1-based with np as its last used
            ' slot.
            i = grp(Index).np + 1
            grp(Index).np = i
            ReDim Preserve grp(Index).prop(i)
            grp(Index).prop(i).key = key
            grp(Index).prop(i).value = Value
        End Set
    End Property
    ''' <summary>
    ''' Group, Color and Selected read and write the matching field of Tr directly, with no index
    ''' check.
    ''' </summary>
    Public Property Group(ByVal TriangleIndex As Integer) As Integer
        Get
            Group = Tr(TriangleIndex).Group
        End Get
        Set(ByVal Value As Integer)
            Tr(TriangleIndex).Group = Value
        End Set
    End Property
    Public Property Color(ByVal Index As Integer) As Integer
        Get
            Color = Tr(Index).Color
        End Get
        Set(ByVal Value As Integer)
            Tr(Index).Color = Value
        End Set
    End Property
    Public Property Selected(ByVal Index As Integer) As Boolean
        Get
            Selected = Tr(Index).Selected
        End Get
        Set(ByVal Value As Boolean)
            Tr(Index).Selected = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first triangle, scanning 1..TriangleCount, where each given point equals one of
    ''' its corners. Whether z takes part in the match is set by CheckZ. The result is 0 when
    ''' nothing matches.
    ''' </summary>
    Public Function FindTriangle(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, Optional ByVal CheckZ As Boolean = True) As Integer
        Dim iTri As Integer
        Dim i As Integer
        Dim j As Integer
        Dim cont As Integer
        Dim P(2) As Coord3
        Dim Q(2) As Coord3

        P(0).x = x1 : P(0).y = y1 : P(0).z = z1
        P(1).x = x2 : P(1).y = y2 : P(1).z = z2
        P(2).x = x3 : P(2).y = y3 : P(2).z = z3

        For iTri = 1 To TriangleCount

            cont = 0

            Q(0) = Tr(iTri).A
            Q(1) = Tr(iTri).b
            Q(2) = Tr(iTri).C

            For i = 0 To 2
                For j = 0 To 2
                    If TerrModule.Equal(P(i), Q(j), CheckZ) Then cont = cont + 1 : Exit For
                Next
            Next
            If cont = 3 Then FindTriangle = iTri : Exit For
        Next
    End Function

    ''' <summary>
    ''' Fills every triangle with a shade from a 257-entry gradient of its own colour. The shade is
    ''' picked by the triangle's mid height within the mesh's z range Bx.
    ''' </summary>
    Private Sub DrawShaded(ByRef CAD As Object, ByRef Axe As Integer)

        Dim I1 As Integer
        Dim Inc As Double
        Dim Lng As Double
        Dim MinCol As Integer
        Dim i As Short
        Dim C As Integer
        Dim C1 As Integer
        Dim G As Coord3
        Dim Bt As Box3
        Dim P(3) As Coord3
        Dim x(4) As Double
        Dim y(4) As Double
        Dim BaseColor As Integer
        Dim Tabella(256) As Integer

        ' A flat mesh (zero z range) draws nothing, which also avoids dividing by zero for Inc.
        Lng = Bx.Max.z - Bx.Min.z
        If Lng = 0 Then Exit Sub
        Inc = Lng / 256

        For I1 = 1 To TriangleCount
            Bt = TerrModule.InitBox3D()
            P(1) = Tr(I1).A
            P(2) = Tr(I1).b
            P(3) = Tr(I1).C
            ' Axe 0 draws in plan (x, y). Axe 2 draws (y, z). Any other non-zero Axe draws (x, z).
            ' The z values themselves are never overwritten, so shading always follows true
            ' height.
            If Axe = 2 Then P(1).x = P(1).y : P(2).x = P(2).y : P(3).x = P(3).y
            If Axe Then P(1).y = P(1).z : P(2).y = P(2).z : P(3).y = P(3).z
            C = Tr(I1).Color

            ' Triangles coloured like the drawing background are drawn with FillColor instead, so
            ' they stay visible.
            If C = CAD.BackColor Then C = FillColor

            For i = 1 To 3
                Bt.Min.z = TerrModule.Min(Bt.Min.z, P(i).z)
                Bt.Max.z = TerrModule.Max(Bt.Max.z, P(i).z)
                x(i) = P(i).x
                y(i) = P(i).y
            Next
            ' The first corner is repeated so dwPolygon receives a closed four-point ring.
            x(4) = x(1)
            y(4) = y(1)
            ' The gradient, from a darkened to a brightened version of the base colour, is rebuilt
            ' only when the colour changes from the previous triangle.
            If BaseColor <> C Then
                MinCol = TerrModule.ColorBrightNess(C, -90)
                C1 = TerrModule.ColorBrightNess(C, 20)
                TerrModule.CreateGradateColors(MinCol, C1, Tabella)
                BaseColor = C
            End If


            G.z = Bt.Min.z + (Bt.Max.z - Bt.Min.z) * 0.5
            ' Example: mesh z from 100 to 356 gives Inc = 1. A triangle spanning 150–170 has mid z
            ' 160, so it takes Tabella(60). The highest mid z gives index 256, the last slot of
            ' the table.
            i = CShort(Int((G.z - Bx.Min.z) / Inc))
            C = Tabella(i)
            CAD.dwPolygon(x, y, 4, C)

        Next
    End Sub
End Class
