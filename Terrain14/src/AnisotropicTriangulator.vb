' Builds a constrained, refined triangle mesh from a point list and optional hull, hole and line
' constraints, and returns the triangles that lie inside the region as a TriangleMesh.
' GetTriangleMesh drives everything in a fixed order. It seeds three far-away bounding vertices,
' adds constraint vertices with segments and then the loose points, and computes the bounds that
' Transform needs. It then inserts every vertex with edge flips, recovers segments, classifies
' inside triangles, freezes segment edges, refines by circumcenter insertion, clears holes and
' optionally interpolates z. Lengths and angles are measured in a position-dependent metric built
' from TransformationList. The mesh lives in shared 1-based arrays of vertices, edges (two
' vertices, two triangles, frozen flag), triangles (three vertices, three edges, quality, inside
' flag) and segments, each with its own count.
Option Strict Off
Option Explicit On
Imports DirectCadDataProvider
''' <summary>
''' The ProgId attribute registers the class for COM clients under the given name.
''' </summary>
<System.Runtime.InteropServices.ProgId("AnisotropicTriangulator_NET.AnisotropicTriangulator")> Public Class AnisotropicTriangulator
    '------------------------------------------------------------------
    ' Algorithm used to do triangulation is based on the
    ' Delaunay refinement algorithm of Ruppert.
    '
    ' Anisotropic triangulations are generated, i.e., the Delaunay
    ' circumradius bound is used in a position-dependent metric.
    '
    '' private constructs needed for triangulation
    Private TriShared() As Smt
    Private Structure Smt
        Dim tri() As Integer
        Dim nt As Integer
    End Structure
    ''' <summary>
    ''' Set to ecNoErrors when segment recovery starts and overwritten with the output mesh's code
    ''' at the end of GetTriangleMesh.
    ''' </summary>
    Public LastErrorCode As Triangulator.cExitCodes
    Public Model As Triangulator.cEnumModel
    ''' <summary>
    ''' Names of metric transformations, matched case-insensitively by Transform and composed in
    ''' list order; an empty list gives the identity metric everywhere.
    ''' </summary>
    Public TransformationList As New Collection
    ''' <summary>
    ''' When True, constraint points take their z from Plist and CompleteZ fills in z for vertices
    ''' created during refinement.
    ''' </summary>
    Private GenerateAs3D As Boolean
    ''' <summary>
    ''' Triangle where the previous LocateVertex walk ended, used as the next walk's start;
    ''' ConstructInitialTriangulation resets it to 0, which LocateVertex treats as triangle 1.
    ''' </summary>
    Private lastTriangle As Integer
    ''' <summary>
    ''' Snapshot of vertices and triangles taken right after the initial triangulation, before any
    ''' segment split or refinement; CompleteZ interpolates heights from it.
    ''' </summary>
    Private SvVertexArray() As vertex
    Private SvTriangleArray() As pTriangle
    Private SvVertexNum As Integer
    Private SvTriangleNum As Integer
    ''' <summary>
    ''' Index 0 of each array is never used; vertices 1 to 3 are the bounding triangle, and input
    ''' and refinement vertices start at 4.
    ''' </summary>
    Private vertexArray() As vertex
    Private edgeArray() As pEdge
    Private triangleArray() As pTriangle
    Private segmentArray() As Segment
    Private holeArray() As vertex
    ''' <summary>
    ''' Set to vertexNum + 1 after the initial triangulation, so any vertex index below it is an
    ''' input or bounding vertex; split placement and the 60-degree angle rule depend on this.
    ''' </summary>
    Private inputVertexNum As Integer
    Private vertexNum As Integer
    Private edgeNum As Integer
    Private triangleNum As Integer
    Private segmentNum As Integer
    Private holeNum As Integer
    Private numberingDelta As Integer
    ''' <summary>
    ''' Chooses the quality measure: True makes Quality the minimum angle in degrees and lets
    ''' refinement stop at angleLowerbound; False makes Quality angle over squared perimeter and
    ''' refinement runs until MaxVertex.
    ''' </summary>
    Private gradingFlag As Boolean
    Private angleLowerbound As Double
    ''' <summary>
    ''' Upper limit on vertexNum; once reached, NewVertex returns 0 and segment recovery and
    ''' refinement stop.
    ''' </summary>
    Private MaxVertex As Integer
    Private maxEdge As Integer
    Private maxTriangle As Integer
    Private maxSegment As Integer
    Private convexHullFlag As Boolean
    ''' <summary>
    ''' True only when InsertMissingSegments finished without hitting the vertex cap, which lets
    ''' hole flood-filling rely on segments as barriers.
    ''' </summary>
    Private watertight As Boolean
    ''' <summary>
    ''' Center and scale come from ComputePSLGBounds and map input coordinates into roughly [-1, 1]
    ''' before Transform evaluates its position-dependent tensors.
    ''' </summary>
    Private center_y As Double
    Private center_x As Double
    Private scaleFactor As Double
    ''' <summary>
    ''' Wraps the difference into (-Pi, Pi] before taking its magnitude, so directions on either
    ''' side of the atan2 seam compare correctly; for a1 = 3 and a0 = -3, d = 6 becomes 6 - 2Pi =
    ''' -0.283, giving 0.283.
    ''' </summary>
    Private Function AngleDifference(ByRef a1 As Double, ByRef a0 As Double) As Double
        '' return absolute angle difference, normalized to interval (-Pi, Pi] first.
        Dim d As Double
        d = a1 - a0
        Do While d > Pi
            d = d - TWOPI
        Loop
        Do While d <= -Pi
            d = d + TWOPI
        Loop
        AngleDifference = System.Math.Abs(d)
    End Function
    ''' <summary>
    ''' Gives heights to vertices whose z is exactly 0, which this code treats as unknown. The first
    ''' pass finds a saved initial triangle that contains the vertex, avoids the bounding vertices
    ''' and has at least one nonzero z, then takes z from that triangle's plane. The second pass
    ''' handles any z still 0, or outside the z range of the saved input vertices. It copies z from
    ''' the nearest vertex in plan view whose own z is acceptable.
    ''' </summary>
    Private Sub CompleteZ()
        Dim j As Integer, i As Integer
        Dim pt1 As Coord3, pt As Coord3, ptr As Coord3, ApexPt As Coord3
        Dim tri(3) As XY
        Dim XYarray(4) As XY
        Dim cIn As Short
        Dim z1 As Double, z0 As Double, z2 As Double
        Dim azb As Double
        Dim ax As Double
        Dim a2 As Double, b2 As Double, c2 As Double
        Dim c1 As Double, dst As Double, zNear As Double
        Dim MX As Box3 = InitBox3D()
        Dim a As Integer, b As Integer, c As Integer
        ' Accumulates the z range over saved real vertices only, starting at index 4, so the
        ' bounding vertices do not widen it.
        For i = 4 To SvVertexNum
            ptr.x = SvVertexArray(i).x
            ptr.y = SvVertexArray(i).y
            ptr.z = SvVertexArray(i).z
            AssignBox3D(MX, ptr)
        Next i
        For j = 4 To vertexNum
            If vertexArray(j).z = 0.0# Then
                ApexPt.x = vertexArray(j).x
                ApexPt.y = vertexArray(j).y
                For i = 1 To SvTriangleNum
                    b = SvTriangleArray(i).vertex_Renamed(0)
                    c = SvTriangleArray(i).vertex_Renamed(1)
                    a = SvTriangleArray(i).vertex_Renamed(2)
                    If Not ContainsBoundingVertices(b, c, a) Then
                        pt.x = SvVertexArray(b).x : pt.y = SvVertexArray(b).y : pt.z = SvVertexArray(b).z
                        pt1.x = SvVertexArray(c).x : pt1.y = SvVertexArray(c).y : pt1.z = SvVertexArray(c).z
                        ptr.x = SvVertexArray(a).x : ptr.y = SvVertexArray(a).y : ptr.z = SvVertexArray(a).z
                        If (pt.z <> 0#) Or (pt1.z <> 0#) Or (ptr.z <> 0#) Then
                            ' MinMax serves as a cheap prefilter before the polygon test; XYarray
                            ' repeats the first corner so Inside sees a closed triangle, and a cIn
                            ' value above 1 is taken as containment.
                            If MinMax(ApexPt.x, ApexPt.y, pt, pt1, ptr) = True Then
                                tri(1).x = pt.x : tri(1).y = pt.y
                                z0 = pt.z
                                tri(2).x = pt1.x : tri(2).y = pt1.y
                                z1 = pt1.z
                                tri(3).x = ptr.x : tri(3).y = ptr.y
                                z2 = ptr.z
                                XYarray(1) = tri(1)
                                XYarray(2) = tri(2)
                                XYarray(3) = tri(3)
                                XYarray(4) = tri(1)
                                Inside(XYarray, 4, ApexPt.x, ApexPt.y, cIn)
                                If cIn > 1 Then
                                    ' plane eq:  A(x-pt.x)+B(y-pt.y)+C(z-pt.z)=0
                                    ' compute a,b,c coefficients of the plane through points tri1,tri2,tri3
                                    a2 = (tri(2).y - tri(3).y) * (z0 - z2) - (z1 - z2) * (tri(1).y - tri(3).y)
                                    ' a2, b2 and c2 are the components of the cross product of
                                    ' (tri2 - tri3) and (tri1 - tri3) in xyz, i.e. the plane
                                    ' normal, and z follows from A(x-x1)+B(y-y1)+C(z-z0)=0; for
                                    ' corners (0,0,0), (1,0,1), (0,1,0), a2 = 1, b2 = 0, c2 = -1,
                                    ' so point (0.5, 0.25) gets z = 0 - 0.5/(-1) = 0.5.
                                    b2 = (z1 - z2) * (tri(1).x - tri(3).x) - (tri(2).x - tri(3).x) * (z0 - z2)
                                    c2 = (tri(2).x - tri(3).x) * (tri(1).y - tri(3).y) - (tri(2).y - tri(3).y) * (tri(1).x - tri(3).x)
                                    ax = (a2 * (ApexPt.x - tri(1).x)) + (b2 * (ApexPt.y - tri(1).y))
                                    azb = z0 - Div(ax, c2)
                                    vertexArray(j).z = azb
                                    ' The first containing triangle wins, so a vertex on a shared
                                    ' edge takes its height from the lower-numbered saved
                                    ' triangle.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next i
            End If
        Next j
        For i = 4 To vertexNum
            ' Fallback for vertices the plane pass could not place, and for interpolated heights
            ' that overshoot the input range: c1 tracks the smallest plan distance seen among
            ' vertices with acceptable z, and zNear keeps that neighbour's height.
            If vertexArray(i).z > MX.Max.z Or vertexArray(i).z < MX.Min.z Or vertexArray(i).z = 0# Then
                c1 = BIG
                For j = 1 To vertexNum
                    If i <> j Then
                        dst = dist(vertexArray(j).x, vertexArray(j).y, vertexArray(i).x, vertexArray(i).y)
                        If dst < c1 AndAlso Not (vertexArray(j).z > MX.Max.z Or vertexArray(j).z < MX.Min.z Or vertexArray(j).z = 0.0#) Then
                            c1 = dst
                            zNear = vertexArray(j).z
                        End If
                    End If
                Next j
                vertexArray(i).z = zNear
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Maps the three edge vectors through the metric tensor at the centroid, or the identity when
    ''' a bounding vertex is involved because that centroid lies far outside the scaled region. It
    ''' then measures each interior angle as the gap between one edge reversed and the next.
    ''' MinAngle receives the true smallest angle in degrees. Quality first has every angle enclosed
    ''' by two input segments raised to 60 degrees, so those angles never drive refinement.
    ''' </summary>
    Private Sub ComputeTriangleStats(ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer, ByRef MinAngle As Double, ByRef Quality As Double)
        Dim xp0 As Double, yp0 As Double, deltaX As Double, deltaY As Double 'centroid and first edge vector
        Dim x12 As Double, x20 As Double, y20 As Double, y12 As Double 'edge vectors
        Dim xn As Double, xm As Double, xq As Double, yn As Double, ym As Double, yq As Double 'transformed edge vectors
        Dim theta0 As Double, theta1 As Double, theta2 As Double 'direction of edge vectors
        Dim angle0 As Double, angle1 As Double, angle2 As Double, ANGLE As Double 'internal angles
        Dim perimeter As Double
        Dim ET As EllipticityTensor

        If ContainsBoundingVertices(v0, v1, v2) Then
            ET.ix = 1.0# : ET.jx = 0.0# : ET.iy = 0.0# : ET.jy = 1.0#
        Else
            xp0 = 0.3333333333333333 * (vertexArray(v0).x + vertexArray(v1).x + vertexArray(v2).x)
            yp0 = 0.3333333333333333 * (vertexArray(v0).y + vertexArray(v1).y + vertexArray(v2).y)
            Transform(ET, xp0, yp0)
        End If
        deltaX = vertexArray(v1).x - vertexArray(v0).x
        deltaY = vertexArray(v1).y - vertexArray(v0).y
        x12 = vertexArray(v2).x - vertexArray(v1).x
        y12 = vertexArray(v2).y - vertexArray(v1).y
        x20 = vertexArray(v0).x - vertexArray(v2).x
        y20 = vertexArray(v0).y - vertexArray(v2).y

        xn = deltaX * ET.ix + deltaY * ET.jx
        yn = deltaX * ET.iy + deltaY * ET.jy
        xm = x12 * ET.ix + y12 * ET.jx
        ym = x12 * ET.iy + y12 * ET.jy
        xq = x20 * ET.ix + y20 * ET.jx
        yq = x20 * ET.iy + y20 * ET.jy

        theta0 = atan2(yn, xn)
        theta1 = atan2(ym, xm)
        theta2 = atan2(yq, xq)

        ' theta2 + Pi is the direction from v0 towards v2 and theta0 the direction from v0 to v1,
        ' so angle0 is the interior angle at v0; angle1 and angle2 follow the same pattern at v1
        ' and v2.
        angle0 = AngleDifference(theta2 + Pi, theta0)
        angle1 = AngleDifference(theta0 + Pi, theta1)
        angle2 = AngleDifference(theta1 + Pi, theta2)

        If angle0 < angle1 Then ANGLE = angle0 Else ANGLE = angle1
        If angle2 < ANGLE Then ANGLE = angle2

        ' 57.29577951308229 is 180/Pi, converting radians to degrees.
        MinAngle = ANGLE * 57.29577951308229

        ' angles enclosed by two segments count as 60 degrees

        If SegmentBoundedAngle(v2, v0, v1) Then angle0 = 1.0471975511965967
        If SegmentBoundedAngle(v0, v1, v2) Then angle1 = 1.0471975511965967
        If SegmentBoundedAngle(v1, v2, v0) Then angle2 = 1.0471975511965967

        If angle0 < angle1 Then ANGLE = angle0 Else ANGLE = angle1
        If angle2 < ANGLE Then ANGLE = angle2

        If gradingFlag = True Then Quality = ANGLE * 57.29577951308229 : Return

        perimeter = System.Math.Sqrt(xn * xn + yn * yn) + System.Math.Sqrt(xm * xm + ym * ym) + System.Math.Sqrt(xq * xq + yq * yq)

        ' Without grading, small or stretched triangles score lowest and are refined first; an
        ' equilateral triangle of metric side 1 scores (Pi/3)/9 = 0.116, while side 2 scores
        ' (Pi/3)/36 = 0.029.
        Quality = Div(ANGLE, perimeter * perimeter)
        Return
    End Sub
    ''' <summary>
    ''' Indices 1 to 3 are the bounding triangle's vertices, so any index below 4 marks a triangle
    ''' touching them.
    ''' </summary>
    Private Function ContainsBoundingVertices(ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer) As Boolean
        ContainsBoundingVertices = v0 < 4 Or v1 < 4 Or v2 < 4
    End Function
    ''' <summary>
    ''' Scans the real vertices (index 4 on) for their box, centers on its midpoint and scales by
    ''' the reciprocal of the larger half-extent; x in 0..200 and y in 0..100 give center (100, 50)
    ''' and scaleFactor 1/100. If all vertices share one position, both half-extents are 0 and
    ''' Double division makes scaleFactor infinite.
    ''' </summary>
    Private Sub ComputePSLGBounds()
        Dim x As Double, y As Double, minX As Double, minY As Double, maxX As Double, maxY As Double
        Dim i As Integer
        minX = vertexArray(4).x : maxX = minX
        minY = vertexArray(4).y : maxY = minY
        For i = 5 To vertexNum
            '' point x
            x = vertexArray(i).x
            '' point y
            y = vertexArray(i).y
            If x < minX Then minX = x
            If x > maxX Then maxX = x
            If y < minY Then minY = y
            If y > maxY Then maxY = y
        Next i
        center_x = 0.5 * (minX + maxX)
        center_y = 0.5 * (minY + maxY)

        x = maxX - center_x
        y = maxY - center_y


        If x > y Then scaleFactor = 1.0# / x Else scaleFactor = 1.0# / y

        Return
    End Sub
    ''' <summary>
    ''' Starts from two triangles on the bounding vertices with opposite winding that share all
    ''' three edges, so each edge has a triangle on both sides as the insertion and flip code
    ''' expects. Every other vertex is then inserted in index order, and each insertion restores
    ''' quality through ValidateEdge flips.
    ''' </summary>
    Private Sub ConstructInitialTriangulation()
        Dim A As Integer, b As Integer, C As Integer, D As Integer, x1 As Integer, x2 As Integer, E As Integer, f As Integer, g As Integer

        triangleNum = 0
        edgeNum = 0
        lastTriangle = 0
        A = 1
        b = 2
        C = 3
        ' x1 runs 1,2,3, which is counter-clockwise because the bounding vertices are placed at
        ' increasing angles; x2 is its reverse twin.
        x1 = NewTriangle()
        x2 = NewTriangle()
        E = NewEdge()
        f = NewEdge()
        g = NewEdge()
        SetTriangle(x1, A, b, C, E, f, g)
        SetTriangle(x2, A, C, b, g, f, E)
        SetEdge(E, A, b, x1, x2)
        SetEdge(f, b, C, x1, x2)
        SetEdge(g, C, A, x1, x2)
        For D = 4 To vertexNum
            InsertVertex(D)
        Next
        Return
    End Sub
    ''' <summary>
    ''' An edge whose endpoints are both real vertices and whose opposite vertex is a bounding
    ''' vertex lies on the convex hull of the input, so it is recorded as a segment; each triangle
    ''' checks all three of its edges.
    ''' </summary>
    Private Sub ConvexHullBecomesSegments()
        Dim a0 As Integer, ai As Integer, ip As Integer
        For ft As Integer = 1 To triangleNum
            a0 = triangleArray(ft).vertex_Renamed(0)
            ai = triangleArray(ft).vertex_Renamed(1)
            ip = triangleArray(ft).vertex_Renamed(2)
            MyAddSegment(a0, ai, ip)
            MyAddSegment(ai, ip, a0)
            MyAddSegment(ip, a0, ai)
        Next ft
        Return
    End Sub
    ''' <summary>
    ''' Builds the symmetric tensor with unit eigenvector (c, s) scaled by L1 and its perpendicular
    ''' scaled by L2; c = 0, s = 1, L1 = 2, L2 = 0.5 gives ix = 0.5, jy = 2, jx = iy = 0. A zero
    ''' direction falls back to (1, 0), and c and s are normalized in place.
    ''' </summary>
    Private Sub Eigen(ByRef t As EllipticityTensor, ByRef c As Double, ByRef s As Double, ByRef L1 As Double, ByRef L2 As Double)
        Dim lensq As Double, invLen As Double
        lensq = c * c + s * s
        If lensq = 0.0# Then
            c = 1.0# : s = 0.0#
        Else
            invLen = 1.0# / System.Math.Sqrt(lensq)
            c = c * invLen
            s = s * invLen
        End If
        t.ix = c * c * L1 + s * s * L2
        t.jy = s * s * L1 + c * c * L2
        t.jx = c * s * (L1 - L2)
        t.iy = t.jx
    End Sub
    ''' <summary>
    ''' True when v lies strictly inside the segment's diametral circle, both distances measured in
    ''' the metric at the segment midpoint; for ends (0,0) and (2,0) with identity metric asq = 1,
    ''' so (1, 0.9) encroaches (0.81 &lt; 1) but (1, 1) does not.
    ''' </summary>
    Private Function Encroach(ByRef v0 As Integer, ByRef v1 As Integer, ByRef v As vertex) As Boolean
        Dim asq As Double, deltaX As Double, deltaY As Double, ET As EllipticityTensor
        Dim dX As Double, dY As Double, xa As Double, ya As Double, xb As Double, yb As Double
        xa = 0.5 * (vertexArray(v0).x + vertexArray(v1).x)
        ya = 0.5 * (vertexArray(v0).y + vertexArray(v1).y)
        Transform(ET, xa, ya)
        deltaX = vertexArray(v1).x - xa
        deltaY = vertexArray(v1).y - ya
        dX = deltaX * ET.ix + deltaY * ET.jx
        dY = deltaX * ET.iy + deltaY * ET.jy
        asq = dX * dX + dY * dY
        deltaX = v.x - xa
        deltaY = v.y - ya
        xb = deltaX * ET.ix + deltaY * ET.jx
        yb = deltaX * ET.iy + deltaY * ET.jy
        Encroach = xb * xb + yb * yb < asq
    End Function
    ''' <summary>
    ''' Tests the apexes of both triangles that share the edge against that edge's diametral circle.
    ''' </summary>
    Private Function EncroachEdge(ByRef e As Integer) As Boolean
        Dim v0 As Integer, v1 As Integer
        v0 = edgeArray(e).vertex_Renamed(0)
        v1 = edgeArray(e).vertex_Renamed(1)
        EncroachEdge = Encroach(v0, v1, vertexArray(FindApex(e, edgeArray(e).Triangle(0)))) Or Encroach(v0, v1, vertexArray(FindApex(e, edgeArray(e).Triangle(1))))
    End Function
    ''' <summary>
    ''' Edge i of a triangle runs from vertex i to vertex i+1, so the opposite vertex is vertex i+2
    ''' modulo 3; when e is not in t, a message box appears and 0 is returned.
    ''' </summary>
    Private Function FindApex(ByRef e As Integer, ByRef t As Integer) As Integer
        If e = triangleArray(t).edge_Renamed(0) Then
            FindApex = triangleArray(t).vertex_Renamed(2)
        ElseIf e = triangleArray(t).edge_Renamed(1) Then
            FindApex = triangleArray(t).vertex_Renamed(0)
        ElseIf e = triangleArray(t).edge_Renamed(2) Then
            FindApex = triangleArray(t).vertex_Renamed(1)
        Else
            MsgBox("edge 'e' is not part of triangle 't'")
        End If
    End Function
    ''' <summary>
    ''' Linear search over all edges that ignores direction, returning 0 when no edge joins the two
    ''' vertices; callers use 0 to detect missing segments.
    ''' </summary>
    Private Function FindEdge(ByRef v0 As Integer, ByRef v1 As Integer) As Integer
        Dim w0 As Integer, w1 As Integer
        For e As Integer = 1 To edgeNum
            w0 = edgeArray(e).vertex_Renamed(0)
            w1 = edgeArray(e).vertex_Renamed(1)
            If ((v0 = w0) And (v1 = w1)) Or ((v0 = w1) And (v1 = w0)) Then FindEdge = e : Exit Function
        Next e
    End Function
    ''' <summary>
    ''' Returns the two other edges of t in cyclic order after e, together with the vertex opposite
    ''' e, which is the layout the split and flip code rebuilds triangles from.
    ''' </summary>
    Private Sub FindNeighbors(ByRef e As Integer, ByRef t As Integer, ByRef e0 As Integer, ByRef e1 As Integer, ByRef v As Integer)
        If e = triangleArray(t).edge_Renamed(0) Then
            e0 = triangleArray(t).edge_Renamed(1)
            e1 = triangleArray(t).edge_Renamed(2)
            v = triangleArray(t).vertex_Renamed(2)
        ElseIf e = triangleArray(t).edge_Renamed(1) Then
            e0 = triangleArray(t).edge_Renamed(2)
            e1 = triangleArray(t).edge_Renamed(0)
            v = triangleArray(t).vertex_Renamed(0)
        ElseIf e = triangleArray(t).edge_Renamed(2) Then
            e0 = triangleArray(t).edge_Renamed(0)
            e1 = triangleArray(t).edge_Renamed(1)
            v = triangleArray(t).vertex_Renamed(1)
        Else
            MsgBox("edge 'e' is not part of triangle 't'")
        End If
    End Sub
    ''' <summary>
    ''' Searches newest segments first and ignores direction; the result stays 0 when none match.
    ''' </summary>
    Private Function FindSegment(ByRef v0 As Integer, ByRef v1 As Integer) As Integer
        Dim s As Integer, w0 As Integer, w1 As Integer
        For s = segmentNum To 1 Step -1
            w0 = segmentArray(s).endpoint(0)
            w1 = segmentArray(s).endpoint(1)
            If ((v0 = w0) And (v1 = w1)) Or ((v0 = w1) And (v1 = w0)) Then FindSegment = s : Exit For
        Next s
    End Function
    ''' <summary>
    ''' Repoints whichever side of the edge referred to t0 so it refers to t1, keeping
    ''' edge-to-triangle links consistent after a split or flip.
    ''' </summary>
    Private Sub FixEdge(ByRef e As Integer, ByRef t0 As Integer, ByRef t1 As Integer)
        With edgeArray(e)
            If (.Triangle(0) = t0) Then
                .Triangle(0) = t1
            ElseIf (.Triangle(1) = t0) Then
                .Triangle(1) = t1
            Else
                MsgBox("neighboring triangle not found")
            End If
        End With

    End Sub
    ''' <summary>
    ''' Marks inside exactly the triangles with no bounding vertex, i.e. the triangulated convex
    ''' hull of the input; used when segments could not all be recovered or when there are no
    ''' constraints.
    ''' </summary>
    Private Sub BasicClassifyInsideOutside()
        For t As Integer = 1 To triangleNum
            triangleArray(t).Inside = (triangleArray(t).vertex_Renamed(0) >= 4) And (triangleArray(t).vertex_Renamed(1) >= 4) And (triangleArray(t).vertex_Renamed(2) >= 4)
        Next t
        Return
    End Sub
    ''' <summary>
    ''' When one end is an input vertex, the new vertex is placed at a power-of-two metric distance
    ''' from it, so repeated splits of segments meeting at that vertex land on matching shells.
    ''' Otherwise it goes at the midpoint. v0 and v1 are ByRef, so the swap also reorders the
    ''' caller's variables; both callers set their segments before this call.
    ''' </summary>
    Private Sub ChooseSplitPosition(ByRef v As Integer, ByRef v0 As Integer, ByRef v1 As Integer)
        Dim temp As Integer
        Dim ET As EllipticityTensor
        Dim dX As Double, dY As Double, lx As Double, ly As Double, dist As Double, scale As Double
        If (v1 < inputVertexNum) Then '' start from the input vertex
            temp = v0
            v0 = v1
            v1 = temp
        End If
        If v0 < inputVertexNum Then
            Transform(ET, vertexArray(v0).x, vertexArray(v0).y)
            dX = vertexArray(v1).x - vertexArray(v0).x
            dY = vertexArray(v1).y - vertexArray(v0).y
            lx = dX * ET.ix + dY * ET.jx
            ly = dX * ET.iy + dY * ET.jy
            dist = System.Math.Sqrt(lx * lx + ly * ly)
            ' 1.44269504088896 is 1/ln 2, turning the natural log into log base 2; for dist = 6,
            ' log2(3) = 1.585, rounding gives 2, scale = 4/6 and the vertex lands 4 units out,
            ' while dist = 3 gives 2 units out. When dist is 0, scale stays 0 and the vertex sits
            ' on v0.
            If dist <> 0.0# Then scale = 2.0# ^ Floor(1.44269504088896 * System.Math.Log(0.5 * dist) + 0.5) / dist
            vertexArray(v).x = vertexArray(v0).x + scale * dX
            vertexArray(v).y = vertexArray(v0).y + scale * dY
        Else
            vertexArray(v).x = 0.5 * (vertexArray(v0).x + vertexArray(v1).x)
            vertexArray(v).y = 0.5 * (vertexArray(v0).y + vertexArray(v1).y)
        End If
    End Sub
    ''' <summary>
    ''' Computes the circumcenter in the metric at the centroid: edge vectors from v0 are
    ''' transformed, the planar circumcenter formula is applied, and the offset is mapped back with
    ''' the inverse tensor. The result is delivered through c.
    ''' </summary>
    Private Function Circumcenter(ByRef c As vertex, ByRef t As Integer) As Object
        Dim xc As Double, yc As Double, xc0 As Double, yc0 As Double
        Dim ET As EllipticityTensor
        Dim dx As Double, dy As Double
        Dim xp1 As Double, yp1 As Double, xp2 As Double, yp2 As Double
        Dim xp As Double, yp As Double, len1 As Double, len2 As Double, k As Double
        Dim v0 As Integer, v1 As Integer, v2 As Integer, i As Integer

        v0 = triangleArray(t).vertex_Renamed(0)
        v1 = triangleArray(t).vertex_Renamed(1)
        v2 = triangleArray(t).vertex_Renamed(2)

        xc0 = 0.3333333333333333 * (vertexArray(v0).x + vertexArray(v1).x + vertexArray(v2).x)
        yc0 = 0.3333333333333333 * (vertexArray(v0).y + vertexArray(v1).y + vertexArray(v2).y)
        Transform(ET, xc0, yc0)

        dx = vertexArray(v1).x - vertexArray(v0).x
        dy = vertexArray(v1).y - vertexArray(v0).y
        xp1 = dx * ET.ix + dy * ET.jx
        yp1 = dx * ET.iy + dy * ET.jy
        dx = vertexArray(v2).x - vertexArray(v0).x
        dy = vertexArray(v2).y - vertexArray(v0).y
        xp2 = dx * ET.ix + dy * ET.jx
        yp2 = dx * ET.iy + dy * ET.jy
        k = Div(0.5, xp2 * yp1 - yp2 * xp1)
        len2 = xp2 * xp2 + yp2 * yp2
        len1 = xp1 * xp1 + yp1 * yp1
        xp = k * (len2 * yp1 - len1 * yp2)
        yp = k * (len1 * xp2 - len2 * xp1)
        k = 1.0# / (ET.ix * ET.jy - ET.jx * ET.iy)
        xc = vertexArray(v0).x + k * (ET.jy * xp - ET.jx * yp)
        yc = vertexArray(v0).y + k * (-ET.iy * xp + ET.ix * yp)

        ' Accepts the point only if it falls in an inside triangle and its nearest vertex is one
        ' of this triangle's own; otherwise each try pulls it 10% closer to the centroid, and
        ' after 21 failed tries the centroid itself is used.
        For i = 0 To 20
            c.x = xc : c.y = yc
            If LocateVertex(c) > 0 Then
                Select Case ClosestVertex(xc, yc)
                    Case v0, v1, v2
                        Exit Function
                End Select
            End If
            xc = xc0 + 0.9 * (xc - xc0)
            yc = yc0 + 0.9 * (yc - yc0)
        Next i
        c.x = xc0 : c.y = yc0

    End Function
    ''' <summary>
    ''' Flood-clears the inside flag from triangle 1 and from the triangle holding each hole point,
    ''' with propagation stopped by segments. A hole point that cannot be located in an inside
    ''' triangle breaks into an attached debugger instead.
    ''' </summary>
    Private Sub ClassifyInsideOutside()
        Dim t As Integer
        Dim s As Integer
        RemoveHole(1)
        For s = 1 To holeNum
            t = LocateVertex(holeArray(s))
            If t = 0 Then
                System.Diagnostics.Debugger.Break()
            Else
                RemoveHole(t)
            End If
        Next
        Return
    End Sub
    ''' <summary>
    ''' Nearest real vertex (index 4 on) measured in the metric at (X, Y); the first vertex checked
    ''' seeds the running minimum, so the result is 0 only when there are no real vertices.
    ''' </summary>
    Private Function ClosestVertex(ByRef X As Double, ByRef Y As Double) As Integer
        Dim e As EllipticityTensor
        Dim dx1 As Double, dy1 As Double, dx2 As Double, dy2 As Double, distsq As Double, closestSoFar As Double
        Dim closestVertexSoFar As Integer

        Transform(e, X, Y)
        For V0 As Integer = 4 To vertexNum
            dx1 = vertexArray(V0).x - X
            dy1 = vertexArray(V0).y - Y
            dx2 = dx1 * e.ix + dy1 * e.jx
            dy2 = dx1 * e.iy + dy1 * e.jy
            distsq = dx2 * dx2 + dy2 * dy2
            If (V0 = 4) Or (distsq < closestSoFar) Then
                closestSoFar = distsq
                closestVertexSoFar = V0
            End If
        Next V0
        ClosestVertex = closestVertexSoFar
    End Function
    ''' <summary>
    ''' For every hole constraint, gathers its points into a polygon and marks outside each triangle
    ''' whose incircle center falls within it. This works after refinement, when new vertices have
    ''' changed the triangles. ArYendx is reset per hole, so each hole is tested on its own.
    ''' </summary>
    Private Sub FreeHoles(ByRef cCon As Collection)
        Dim I As Integer, n As Integer, f As Integer
        Dim x2 As Double, y2 As Double, Z As Double
        Dim hole() As XY
        Dim cIn As Short, ArYendx As Integer
        Dim pt(3) As Coord3, centerpt As Coord3, Ret1 As Coord3, ret2 As Coord3, ret3 As Coord3
        Dim r As Double

        If Not cCon Is Nothing Then                                             ' Add holes to hole array
            For f = 1 To cCon.Count
                If cCon.Item(f).Model = Triangulator.cEnumModel.csHole Then
                    For I = 1 To cCon.Item(f).Count
                        cCon.Item(f).GetPoint(I, x2, y2, Z)

                        ArYendx = ArYendx + 1
                        ReDim Preserve hole(ArYendx)
                        hole(ArYendx).x = x2 : hole(ArYendx).y = y2
                    Next I
                    For n = 1 To triangleNum                                    ' test each triangle's incircle center against the hole
                        pt(1).x = vertexArray(triangleArray(n).vertex_Renamed(0)).x
                        pt(1).y = vertexArray(triangleArray(n).vertex_Renamed(0)).y
                        pt(2).x = vertexArray(triangleArray(n).vertex_Renamed(1)).x
                        pt(2).y = vertexArray(triangleArray(n).vertex_Renamed(1)).y
                        pt(3).x = vertexArray(triangleArray(n).vertex_Renamed(2)).x
                        pt(3).y = vertexArray(triangleArray(n).vertex_Renamed(2)).y

                        CircleInTriangle(pt(1), pt(2), pt(3), centerpt, r, Ret1, ret2, ret3, True)

                        Inside(hole, ArYendx, centerpt.x, centerpt.y, cIn)
                        If cIn > 1 Then triangleArray(n).Inside = False            ' outside
                    Next n
                    ArYendx = 0
                End If
            Next f
        End If
        Return
    End Sub
    ''' <summary>
    ''' Freezes every edge that matches a segment so ValidateEdge never flips it during refinement;
    ''' segments with no matching edge are skipped.
    ''' </summary>
    Private Sub FreezeEdgesThatAreSegments()
        Dim s As Integer, v0 As Integer, v1 As Integer, e As Integer
        For s = 1 To segmentNum
            e = s
            v0 = segmentArray(e).endpoint(0)
            v1 = segmentArray(e).endpoint(1)
            e = FindEdge(v0, v1)
            If e <> 0 Then edgeArray(e).frozen = True
        Next s
        Return
    End Sub
    ''' <summary>
    ''' Repeats passes until nothing changes. In each pass, a segment with no matching edge is split
    ''' at a new vertex: the segment keeps the first half and a new segment takes the second. A
    ''' present but encroached segment is split on its edge. The while test reads segmentNum afresh,
    ''' so halves appended during a pass are checked in the same pass. Running out of vertex space
    ''' ends with watertight False.
    ''' </summary>
    Private Sub InsertMissingSegments()
        Dim s As Integer, d As Integer, v As Integer, ns As Integer, x As Integer, y As Integer, e As Integer, changed As Boolean

        LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        Do
            changed = False
            s = 0
            Do While s < segmentNum
                s = s + 1
                d = s
                x = segmentArray(d).endpoint(0)
                y = segmentArray(d).endpoint(1)
                e = FindEdge(x, y)
                If (e = 0) Then
                    v = NewVertex()
                    If (v = 0) Then
                        watertight = False
                        Return
                    End If
                    ns = NewSegment()
                    SetSegment(d, x, v)
                    SetSegment(ns, v, y)
                    ChooseSplitPosition(v, x, y)
                    InsertVertex(v)
                    changed = True
                Else

                    If (EncroachEdge(e)) Then
                        SplitSegment(d)
                        changed = True
                    End If
                End If
            Loop
            If (vertexNum >= MaxVertex) Then
                ''See if we've used up all our space and bail out if we have.
                watertight = False
                Return
            End If
        Loop While changed
        watertight = True
    End Sub
    ''' <summary>
    ''' Finds the containing inside triangle and returns without change when there is none. A vertex
    ''' exactly on an edge is handed to InsertVertexOnEdge. Otherwise triangle ot is reused and two
    ''' new ones are added, fanning around v. Flips on the three original edges then restore
    ''' quality.
    ''' </summary>
    Private Sub InsertVertex(ByRef v As Integer)
        Dim ot As Integer, ov As Integer, nv As Integer, i As Integer, t As Integer, t0 As Integer
        Dim v0 As Integer, v1 As Integer, v2 As Integer
        Dim e0 As Integer, e1 As Integer, e2 As Integer, ea As Integer, eb As Integer, ec As Integer
        ot = LocateVertex(vertexArray(v))
        If (ot = 0) Then
            Return
        End If
        For i = 0 To 2
            ov = triangleArray(ot).vertex_Renamed(i)
            If (i = 2) Then
                nv = triangleArray(ot).vertex_Renamed(0)
            Else
                nv = triangleArray(ot).vertex_Renamed(i + 1)
            End If
            ' An exact zero orientation means v is collinear with that edge, and a three-way split
            ' there would create a flat triangle.
            If Orient2D(ov, nv, vertexArray(v)) = 0.0# Then
                t = triangleArray(ot).edge_Renamed(i)
                InsertVertexOnEdge(v, t)
                Return
            End If
        Next i
        v0 = triangleArray(ot).vertex_Renamed(0)
        v1 = triangleArray(ot).vertex_Renamed(1)
        v2 = triangleArray(ot).vertex_Renamed(2)
        e0 = triangleArray(ot).edge_Renamed(0)
        e1 = triangleArray(ot).edge_Renamed(1)
        e2 = triangleArray(ot).edge_Renamed(2)
        t = NewTriangle()
        t0 = NewTriangle()
        ea = NewEdge()
        eb = NewEdge()
        ec = NewEdge()
        ' The three triangles keep ot's winding: each pairs an original edge with the two spokes
        ' to v, which is why only e1 and e2 need their triangle links moved.
        SetTriangle(ot, v0, v1, v, e0, eb, ea)
        SetTriangle(t, v1, v2, v, e1, ec, eb)
        SetTriangle(t0, v2, v0, v, e2, ea, ec)
        SetEdge(ea, v0, v, t0, ot)
        SetEdge(eb, v1, v, ot, t)
        SetEdge(ec, v2, v, t, t0)
        FixEdge(e1, ot, t)
        FixEdge(e2, ot, t0)
        ValidateEdge(e0)
        ValidateEdge(e1)
        ValidateEdge(e2)
    End Sub
    ''' <summary>
    ''' Splits edge e and both triangles beside it into four around v: e keeps the a-v half and E5
    ''' becomes the v-b half. SetTriangle and SetEdge reset the inside and frozen flags, so they are
    ''' saved first and restored afterwards. Both halves of a frozen segment edge stay frozen, and
    ''' only the outer edges on inside sides are offered for flipping.
    ''' </summary>
    Private Sub InsertVertexOnEdge(ByRef v As Integer, ByRef e As Integer)
        Dim baseTriangle As Integer, rightTriangle As Integer, newTriangle0 As Integer, newTriangle1 As Integer
        Dim a As Integer, b As Integer, c As Integer
        Dim d As Integer, E0 As Integer, E1 As Integer, E2 As Integer, E3 As Integer, E4 As Integer, E5 As Integer, E6 As Integer
        Dim baseTriIsInside As Boolean, rightTriIsInside As Boolean
        Dim edgeIsFrozen As Boolean
        baseTriangle = edgeArray(e).Triangle(0)
        rightTriangle = edgeArray(e).Triangle(1)
        a = edgeArray(e).vertex_Renamed(0)
        b = edgeArray(e).vertex_Renamed(1)
        FindNeighbors(e, baseTriangle, E0, E1, c)
        FindNeighbors(e, rightTriangle, E2, E3, d)
        'Make new edges and new triangles.
        newTriangle0 = NewTriangle()
        newTriangle1 = NewTriangle()
        E4 = NewEdge()
        E5 = NewEdge()
        E6 = NewEdge()
        'Remember whether or not triangles and edge were inside the region.
        baseTriIsInside = triangleArray(baseTriangle).Inside
        rightTriIsInside = triangleArray(rightTriangle).Inside
        edgeIsFrozen = edgeArray(e).frozen
        'Set all elements of structures.
        SetTriangle(baseTriangle, c, a, v, E1, e, E6)
        SetTriangle(rightTriangle, a, d, v, E2, E4, e)
        SetTriangle(newTriangle0, d, b, v, E3, E5, E4)
        SetTriangle(newTriangle1, b, c, v, E0, E6, E5)
        SetEdge(e, a, v, baseTriangle, rightTriangle)    '' Fix up the split edge e
        SetEdge(E4, d, v, rightTriangle, newTriangle0)  '' Fix up the new spokes
        SetEdge(E5, b, v, newTriangle0, newTriangle1)
        SetEdge(E6, c, v, newTriangle1, baseTriangle)
        FixEdge(E3, rightTriangle, newTriangle0) '' Fix outer edge
        FixEdge(E0, baseTriangle, newTriangle1) '' ditto
        'Restore the regional status of the triangles and edge.
        triangleArray(baseTriangle).Inside = baseTriIsInside
        triangleArray(rightTriangle).Inside = rightTriIsInside
        triangleArray(newTriangle0).Inside = rightTriIsInside
        triangleArray(newTriangle1).Inside = baseTriIsInside
        edgeArray(e).frozen = edgeIsFrozen
        edgeArray(E5).frozen = edgeIsFrozen

        'Validate the outer edges of the base triangle side.
        If (baseTriIsInside = True) Then
            ValidateEdge(E0)
            ValidateEdge(E1)
        End If
        'Same deal for the right triangle.
        If (rightTriIsInside = True) Then
            ValidateEdge(E2)
            ValidateEdge(E3)
        End If
    End Sub
    ''' <summary>
    ''' Walks from the last located triangle, crossing any edge that has v strictly to its right,
    ''' for at most triangleNum steps. It returns the final triangle if it is inside and 0 if it is
    ''' outside. When the step limit runs out, the result stays 0 and lastTriangle is not updated.
    ''' </summary>
    Private Function LocateVertex(ByRef v As vertex) As Integer
        Dim ot As Integer, n1 As Integer, n2 As Integer, v1 As Integer, e As Integer, i As Integer
        'Start from the most recently located triangle.
        ot = lastTriangle
        If ot = 0 Then ot = 1
        ' Search to a maximum depth (number of triangles).
        Do While i < triangleNum

            ' Check each side of the triangle.
            For n1 = 0 To 2
                ' current vertex in triangle
                v1 = triangleArray(ot).vertex_Renamed(n1)
                'find the next vertex in the triangle
                If n1 = 2 Then
                    n2 = triangleArray(ot).vertex_Renamed(0)
                Else
                    n2 = triangleArray(ot).vertex_Renamed(n1 + 1)
                End If
                ' If v is right of the edge, move to the adjacent triangle.
                If Orient2D(v1, n2, v) < 0.0# Then
                    e = triangleArray(ot).edge_Renamed(n1)
                    If (edgeArray(e).Triangle(0) = ot) Then
                        ot = edgeArray(e).Triangle(1)
                    ElseIf (edgeArray(e).Triangle(1) = ot) Then
                        ot = edgeArray(e).Triangle(0)
                    Else
                        MsgBox("edge does not point to neighboring triangle")
                    End If
                    i = i + 1
                    ' Restarts the edge checks on the neighbouring triangle instead of finishing
                    ' the current one.
                    Continue Do
                End If
            Next n1
            'The point v lies inside triangle ot, or on one of its edges or vertices.
            lastTriangle = ot
            If triangleArray(ot).Inside Then
                LocateVertex = ot
            Else
                LocateVertex = 0
            End If
            Exit Do
        Loop

    End Function
    ''' <summary>
    ''' Brute-force alternative to the walk: returns the first triangle, inside or not, whose MinMax
    ''' and polygon tests contain the point, or 0.
    ''' </summary>
    Private Function LocateVertex2(ByRef v As vertex) As Integer
        Dim sci As Integer
        Dim cIn As Short
        Dim h As Coord3, a As Coord3, b As Coord3
        Dim tri(4) As XY
        For sci = 1 To triangleNum
            a.x = vertexArray(triangleArray(sci).vertex_Renamed(0)).x
            a.y = vertexArray(triangleArray(sci).vertex_Renamed(0)).y

            h.x = vertexArray(triangleArray(sci).vertex_Renamed(1)).x
            h.y = vertexArray(triangleArray(sci).vertex_Renamed(1)).y

            b.x = vertexArray(triangleArray(sci).vertex_Renamed(2)).x
            b.y = vertexArray(triangleArray(sci).vertex_Renamed(2)).y

            If MinMax(v.x, v.y, a, h, b) = True Then

                tri(1).x = a.x
                tri(1).y = a.y
                tri(2).x = h.x
                tri(2).y = h.y
                tri(3).x = b.x
                tri(3).y = b.y
                tri(4) = tri(1)

                Inside(tri, 4, v.x, v.y, cIn)
                If cIn > 1 Then
                    LocateVertex2 = sci
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Treats two points as the same vertex when both x and y differ by less than 0.001; this
    ''' merges duplicate input points. The scan starts at 1, so a match can only be a bounding
    ''' vertex if the point lies at that far position.
    ''' </summary>
    Private Function LocateVertexInVertex(ByRef X As Double, ByRef Y As Double) As Integer
        For V0 As Integer = 1 To vertexNum
            If (Math.Abs(vertexArray(V0).x - X) < 0.001) And (Math.Abs(vertexArray(V0).y - Y) < 0.001) Then LocateVertexInVertex = V0 : Exit For
        Next V0
    End Function
    Private Sub MyAddSegment(ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer)
        Dim s As Integer
        If ((v0 >= 4) And (v1 >= 4) And (v2 < 4)) Then
            If (FindSegment(v0, v1) = 0) Then
                s = NewSegment()
                SetSegment(s, v0, v1)
            End If
        End If
        Return
    End Sub
    ''' <summary>
    ''' Each New* routine grows its array by exactly one with ReDim Preserve and returns the new
    ''' 1-based index; Initialize is called on the fresh element before any field is set.
    ''' </summary>
    Private Function NewEdge() As Integer
        edgeNum = edgeNum + 1
        ReDim Preserve edgeArray(edgeNum)
        edgeArray(edgeNum).Initialize()
        NewEdge = edgeNum
    End Function
    Private Function NewSegment() As Integer
        segmentNum = segmentNum + 1
        ReDim Preserve segmentArray(segmentNum)
        segmentArray(segmentNum).Initialize()
        NewSegment = segmentNum
    End Function
    Private Function NewTriangle() As Integer
        triangleNum = triangleNum + 1
        ReDim Preserve triangleArray(triangleNum)
        triangleArray(triangleNum).Initialize()
        NewTriangle = triangleNum
    End Function
    ''' <summary>
    ''' Returns 0 once MaxVertex vertices exist; every caller must check for 0 before using the
    ''' index.
    ''' </summary>
    Private Function NewVertex() As Integer
        If vertexNum >= MaxVertex Then Exit Function
        vertexNum = vertexNum + 1
        ReDim Preserve vertexArray(vertexNum)
        NewVertex = vertexNum
    End Function
    Private Function NewHoleVertex() As Integer
        holeNum = holeNum + 1
        ReDim Preserve holeArray(holeNum)
        NewHoleVertex = holeNum
    End Function
    ''' <summary>
    ''' Returns twice the signed area of a, b, cv: positive when cv is left of a to b, i.e.
    ''' counter-clockwise; for a = (0,0), b = (1,0), cv = (0,1) it gives 1. Both branches compute
    ''' the same determinant, only with differences taken about a different point.
    ''' </summary>
    Private Function Orient2D(ByRef a As Integer, ByRef b As Integer, ByRef cv As vertex) As Double
        Dim acx As Double, acy As Double, bcx As Double, bcy As Double
        Dim pa As vertex = vertexArray(a)
        Dim pb As vertex = vertexArray(b)
        If cv.x < -10000000.0# Or cv.x > 100000000.0# Then
            'Far away test point: take the deltas relative to vertex a.
            acx = pb.x - pa.x : bcx = cv.x - pa.x : acy = pb.y - pa.y : bcy = cv.y - pa.y
        Else
            'Take the deltas relative to the test point.
            acx = pa.x - cv.x : bcx = pb.x - cv.x : acy = pa.y - cv.y : bcy = pb.y - cv.y
        End If
        Return (acx * bcy - acy * bcx)
    End Function
    ''' <summary>
    ''' Each round picks the inside triangle with the lowest Quality and computes its metric
    ''' circumcenter. If that point encroaches any segment, every such segment is split instead and
    ''' the round repeats. Otherwise the point is inserted. Rounds continue until the vertex cap is
    ''' reached or, with grading, until the worst angle reaches angleLowerbound.
    ''' </summary>
    Private Sub RemoveBadTriangles()
        Dim t As Integer, ti As Integer, v As Integer, MinQuality As Double
        Dim vt As Integer
        Dim newVertex As vertex
        While vertexNum < MaxVertex
            MinQuality = BIG 'infinity
            For t = 1 To triangleNum
                ti = t
                If triangleArray(ti).Inside And triangleArray(ti).Quality < MinQuality Then
                    MinQuality = triangleArray(ti).Quality
                    vt = ti
                End If
            Next t
            ' With grading, Quality is the minimum angle in degrees, so this compares it directly
            ' with the bound; without grading the loop only ends on the vertex cap.
            If (gradingFlag = True) And (MinQuality >= angleLowerbound) Then Return
            '' Triangle circumcenter
            Circumcenter(newVertex, vt)

            '' Split every segment that the new vertex encroaches.
            Dim encroachedSegment As Boolean = False

            For t = 1 To segmentNum
                If Encroach(segmentArray(t).endpoint(0), segmentArray(t).endpoint(1), newVertex) Then
                    SplitSegment(t)
                    encroachedSegment = True
                End If
            Next t
            If (encroachedSegment = False) Then
                v = Me.NewVertex()
                If v = 0 Then Exit Sub
                vertexArray(v) = newVertex
                InsertVertex(v)
            End If
        End While
    End Sub
    ''' <summary>
    ''' Deep enough to survive later edits: the vertex records and triangle records are copied at
    ''' the current counts.
    ''' </summary>
    Private Sub SaveInitialTriangulation()
        Dim i As Integer
        SvVertexNum = vertexNum : SvTriangleNum = triangleNum
        ReDim SvVertexArray(SvVertexNum)
        ReDim SvTriangleArray(SvTriangleNum)
        For i = 1 To vertexNum
            SvVertexArray(i) = vertexArray(i)
        Next i
        ' The index arrays are copied too, so later splits and flips leave the saved triangles as
        ' they were.
        For i = 1 To triangleNum
            SvTriangleArray(i) = triangleArray(i)
            SvTriangleArray(i).vertex_Renamed = triangleArray(i).vertex_Renamed.Clone()
        Next i
    End Sub
    Private Sub SetHole(ByRef s As Integer, ByRef X As Double, ByRef Y As Double)
        holeArray(s).x = X
        holeArray(s).y = Y
    End Sub
    ''' <summary>
    ''' Evaluates each named transformation at the scaled position and multiplies it onto the
    ''' running tensor (ET = ET * t), starting from the identity. Larger tensor entries make edges
    ''' measure longer, which lowers Quality and draws refinement there. CENTER at the origin scales
    ''' lengths by 1/0.4 = 2.5, while LEFT gives exp(1) + 0.6 = 3.32 at x0 = -1 but 0.97 at x0 = 1.
    ''' </summary>
    Private Sub Transform(ByRef ET As EllipticityTensor, ByRef X As Double, ByRef Y As Double)

        Dim x0 As Double
        Dim y0 As Double
        Dim t As EllipticityTensor, u As EllipticityTensor
        Dim hyp As Double, R As Integer

        x0 = scaleFactor * (X - center_x)
        y0 = scaleFactor * (Y - center_y)
        ET.ix = 1.0# : ET.jx = 0.0# : ET.iy = 0.0# : ET.jy = 1.0#
        For R = 1 To TransformationList.Count
            Select Case UCase(TransformationList.Item(R))
                Case "HSTRETCH"
                    t.ix = 0.5 : t.jx = 0.0# : t.iy = 0.0# : t.jy = 2.0#
                Case "VSTRETCH"
                    t.ix = 2.0# : t.jx = 0.0# : t.iy = 0.0# : t.jy = 0.5
                Case "DSTRETCH"
                    t.ix = 1.25 : t.jx = -0.75 : t.iy = -0.75 : t.jy = 1.25
                Case "SINK"
                    hyp = System.Math.Sqrt(System.Math.Sqrt(x0 * x0 + y0 * y0)) + 1.0#
                    ' x0 and y0 are wrapped in parentheses so they pass as copies and Eigen's
                    ' in-place normalization does not alter them for later list entries.
                    Eigen(t, (x0), (y0), 1.0# / hyp, hyp)
                Case "SWIRL"
                    hyp = System.Math.Sqrt(System.Math.Sqrt(x0 * x0 + y0 * y0)) + 1.0#
                    Eigen(t, (x0), (y0), hyp, 1.0# / hyp)
                Case "HLINE"
                    hyp = 1.0# / (System.Math.Abs(y0) + 0.4)
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "VLINE"
                    hyp = 1.0# / (System.Math.Abs(x0) + 0.4)
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "DLINE"
                    hyp = 1.0# / (0.707 * (System.Math.Abs(x0 - y0)) + 0.4)
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "CENTER"
                    hyp = 1.0# / (System.Math.Sqrt(x0 * x0 + y0 * y0) + 0.4)
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "PERIMETER"
                    hyp = System.Math.Sqrt(x0 * x0 + y0 * y0) + 0.4
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "LEFT"
                    hyp = System.Math.Exp(-x0) + 0.6
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "RIGHT"
                    hyp = System.Math.Exp(x0) + 0.6
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "TOP"
                    hyp = System.Math.Exp(y0) + 0.6
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
                Case "BOTTOM"
                    hyp = System.Math.Exp(-y0) + 0.6
                    t.ix = hyp : t.jx = 0.0# : t.iy = 0.0# : t.jy = hyp
            End Select
            u.ix = ET.ix * t.ix + ET.jx * t.iy : u.jx = ET.ix * t.jx + ET.jx * t.jy
            u.iy = ET.iy * t.ix + ET.jy * t.iy : u.jy = ET.iy * t.jx + ET.jy * t.jy
            ET = u
        Next R
    End Sub
    ''' <summary>
    ''' Recursive flood fill: a triangle already outside stops the recursion, which keeps it finite,
    ''' and edges that match a segment are never crossed.
    ''' </summary>
    Private Sub RemoveHole(ByRef t As Integer)
        Dim i As Integer, e As Integer
        '' if triangle is still inside...
        If triangleArray(t).Inside Then
            '' remove triangle
            triangleArray(t).Inside = False
            '' and propagate to all neighbours
            For i = 0 To 2
                e = triangleArray(t).edge_Renamed(i)
                '' but not through a segment
                If FindSegment(edgeArray(e).vertex_Renamed(0), edgeArray(e).vertex_Renamed(1)) = 0 Then
                    If (edgeArray(e).Triangle(0) = t) Then
                        RemoveHole(edgeArray(e).Triangle(1))
                    ElseIf (edgeArray(e).Triangle(1) = t) Then
                        RemoveHole(edgeArray(e).Triangle(0))
                    Else
                        MsgBox("edge does not point to neighboring triangle")
                    End If
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' True when the middle vertex is an input vertex and both edges meeting there are segments,
    ''' i.e. the angle is fixed by the input and refinement cannot enlarge it.
    ''' </summary>
    Private Function SegmentBoundedAngle(ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer) As Boolean
        SegmentBoundedAngle = (v1 < inputVertexNum) And (FindSegment(v0, v1) <> 0) And (FindSegment(v1, v2) <> 0)
    End Function
    ''' <summary>
    ''' Always clears frozen, so callers that split a frozen edge must restore the flag afterwards.
    ''' </summary>
    Private Sub SetEdge(ByRef e As Integer, ByRef v0 As Integer, ByRef v1 As Integer, ByRef t0 As Integer, ByRef t1 As Integer)
        With edgeArray(e)
            .vertex_Renamed(0) = v0
            .vertex_Renamed(1) = v1
            .Triangle(0) = t0
            .Triangle(1) = t1
            .frozen = False
        End With
        Return
    End Sub
    Private Sub SetSegment(ByRef s As Integer, ByRef v0 As Integer, ByRef v1 As Integer)
        segmentArray(s).endpoint(0) = v0
        segmentArray(s).endpoint(1) = v1
        Return
    End Sub
    ''' <summary>
    ''' Recomputes MinAngle and Quality from the new vertices and marks the triangle inside; callers
    ''' that need another inside state set it after this call.
    ''' </summary>
    Private Sub SetTriangle(ByRef t As Integer, ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer, ByRef e0 As Integer, ByRef e1 As Integer, ByRef e2 As Integer)
        With triangleArray(t)
            .vertex_Renamed(0) = v0
            .vertex_Renamed(1) = v1
            .vertex_Renamed(2) = v2
            .edge_Renamed(0) = e0
            .edge_Renamed(1) = e1
            .edge_Renamed(2) = e2
            ComputeTriangleStats(v0, v1, v2, .MinAngle, .Quality)
            .Inside = True
        End With
        Return
    End Sub
    Private Sub SetVertex(ByRef v As Integer, ByRef X As Double, ByRef Y As Double, ByRef z1 As Double)
        vertexArray(v).x = X
        vertexArray(v).y = Y
        vertexArray(v).z = z1
    End Sub
    ''' <summary>
    ''' Replaces segment s by its first half and appends the second half, places the new vertex with
    ''' ChooseSplitPosition and inserts it on the existing edge. A segment whose edge is missing is
    ''' reported in a message box and left unsplit.
    ''' </summary>
    Private Sub SplitSegment(ByRef s As Integer)
        Dim e As Integer, v0 As Integer, v1 As Integer, v As Integer, ns As Integer

        e = FindEdge(segmentArray(s).endpoint(0), segmentArray(s).endpoint(1))
        If (e = 0) Then
            MsgBox("some segment was kicked out of the triangulation")
            Exit Sub
        End If
        v0 = segmentArray(s).endpoint(0)
        v1 = segmentArray(s).endpoint(1)
        v = NewVertex()
        If (v = 0) Then Exit Sub
        ns = NewSegment()
        SetSegment(s, v0, v)
        SetSegment(ns, v, v1)
        ChooseSplitPosition(v, v0, v1)
        InsertVertexOnEdge(v, e)
        Return
    End Sub
    ''' <summary>
    ''' Tests whether replacing edge d-f with diagonal v2-v0 is better. It flips when that cuts the
    ''' number of triangles touching bounding vertices, or when it raises the smaller MinAngle of
    ''' the pair. Frozen edges and non-convex quadrilaterals are never flipped. After a flip the
    ''' four outer edges are checked recursively, and the result is True only when this edge
    ''' flipped.
    ''' </summary>
    Private Function ValidateEdge(ByRef e As Integer) As Boolean
        Dim t0 As Integer, t1 As Integer, d As Integer, f As Integer, e0 As Integer, e1 As Integer, e2 As Integer, e3 As Integer
        Dim v0 As Integer, v2 As Integer, boundedBefore As Integer, boundedAfter As Integer
        Dim newQuality0 As Double, newQuality1 As Double, ANGLE As Double, newAngle As Double
        Dim currentQuality0 As Double, currentQuality1 As Double
        If (edgeArray(e).frozen = True) Then Return False
        ' Load the two neighboring triangles.
        t0 = edgeArray(e).Triangle(0)
        t1 = edgeArray(e).Triangle(1)
        If (triangleArray(t0).Inside <> triangleArray(t1).Inside) Then
            MsgBox("inconsistency between inside and outside")
            Return False
        End If
        ' Find the vertices d and f which define the edge.
        d = edgeArray(e).vertex_Renamed(0)
        f = edgeArray(e).vertex_Renamed(1)
        'Find the opposite neighbouring edges and vertices.
        FindNeighbors(e, t0, e0, e1, v0)
        FindNeighbors(e, t1, e2, e3, v2)
        ' Only a convex quadrilateral can be flipped.
        If (Orient2D(v2, v0, vertexArray(f)) >= 0.0#) Or (Orient2D(v2, v0, vertexArray(d)) <= 0.0#) Then Return False

        ' Count triangles touching the bounding vertices before the flip
        boundedBefore = 0
        If ContainsBoundingVertices(d, f, v0) Then boundedBefore = boundedBefore + 1
        If ContainsBoundingVertices(f, d, v2) Then boundedBefore = boundedBefore + 1

        currentQuality0 = triangleArray(t0).MinAngle : currentQuality1 = triangleArray(t1).MinAngle

        If currentQuality0 < currentQuality1 Then ANGLE = currentQuality0 Else ANGLE = currentQuality1

        ' and after the flip
        boundedAfter = 0
        If ContainsBoundingVertices(v2, v0, d) Then boundedAfter = boundedAfter + 1
        If ContainsBoundingVertices(v0, v2, f) Then boundedAfter = boundedAfter + 1

        ' currentQuality0 and currentQuality1 are reused here to receive the MinAngle of the two
        ' triangles that would exist after the flip.
        ComputeTriangleStats(v2, v0, d, currentQuality0, newQuality0)
        ComputeTriangleStats(v0, v2, f, currentQuality1, newQuality1)

        If currentQuality0 < currentQuality1 Then newAngle = currentQuality0 Else newAngle = currentQuality1

        If (boundedAfter < boundedBefore) Or (newAngle > ANGLE) Then
            ' flip
            SetTriangle(t0, v2, v0, d, e, e1, e2)
            SetTriangle(t1, v0, v2, f, e, e3, e0)
            SetEdge(e, v2, v0, t0, t1)
            FixEdge(e2, t1, t0)
            FixEdge(e0, t0, t1)
            ValidateEdge(e2)
            ValidateEdge(e3)
            ValidateEdge(e0)
            ValidateEdge(e1)
            ValidateEdge = True
        End If
    End Function
    ''' <summary>
    ''' Entry point; the steps below must run in this order. The flow depends on it: bounds before
    ''' triangulation, the snapshot before segment splits, and freezing before refinement. Without
    ''' any constraint, reflex stays False and only the unrefined convex hull triangulation is
    ''' returned.
    ''' </summary>
    Public Function GetTriangleMesh(ByRef Plist As PointList, ByRef cCon As Collection, Optional ByRef Grading As Boolean = False, Optional ByRef MaxVert As Integer = 300, Optional ByRef AngleBound As Double = 30, Optional ByRef Is3DTriangulation As Boolean = True) As TriangleMesh
        Dim MeshOut As New TriangleMesh
        Dim i As Integer, e As Integer, A As Integer, b As Integer 'point indexes
        Dim z As Double, xx As Double, yy As Double, ang As Double 'coordinates
        Dim reflex As Boolean
        Dim x1 As Integer, s As Integer, prevVertex As Integer, i1 As Integer
        Dim First_Vertex As Object
        Dim Ttri As pTriangle
        Dim PtsHull As New PointList
        ' Returns Nothing at once when IsDemo is True, without building a mesh.
        If IsDemo() Then
            Return Nothing
        End If
        ' Vertex and segment state is cleared here; edges and triangles are reset inside
        ' ConstructInitialTriangulation.
        Erase vertexArray : vertexNum = 0 : MaxVertex = MaxVert : gradingFlag = Grading : GenerateAs3D = Is3DTriangulation
        Erase segmentArray : segmentNum = 0
        If cCon Is Nothing Then cCon = New Collection
        If AngleBound > 30.0# Then AngleBound = 30.0# ' angle bound is limited to 30 degrees
        angleLowerbound = AngleBound
        '' allocate points for input polygon: bounding triangle
        For i = 0 To 2
            ang = 0.123 + (i) * 2.0943951023931966
            e = NewVertex()
            vertexArray(e).x = VERYLARGE * System.Math.Cos(ang)
            vertexArray(e).y = VERYLARGE * System.Math.Sin(ang)
        Next i
        ' A temporary convex hull of Plist is added only when there are constraints but none is a
        ' hull, and it is removed again once its segments exist.
        Dim Add_Temp_Hull As Boolean = (cCon.Count > 0)
        For i = 1 To cCon.Count                   ' add a temporary hull only if there is no outside boundary
            If cCon.Item(i).Model = Triangulator.cEnumModel.csHull Then Add_Temp_Hull = False : Exit For
        Next
        If Add_Temp_Hull = True Then
            PtsHull = Plist.GetConvexHull
            cCon.Add(PtsHull)
            PtsHull = Nothing
        End If
        For i = 1 To cCon.Count '' Make sure that the hulls are CCW
            If cCon.Item(i).Model = Triangulator.cEnumModel.csHull Then
                ' Hull orientation and the z values copied from Plist are changed on the caller's
                ' own constraint objects and stay changed after return.
                If Not cCon.Item(i).IsCCWPoly Then cCon.Item(i).InvertArray()
            End If
            If GenerateAs3D = True Then
                For b = 1 To cCon.Item(i).Count                                             ' take the coordinates of the point
                    cCon.Item(i).GetPoint(b, xx, yy, z)                                     ' as they are in Plist
                    ' Points are matched within 0.001 in plan view, so constraint vertices carry
                    ' the surveyed heights of the matching Plist points.
                    i1 = Plist.FindPoint(xx, yy, 0.001, 0.0#)
                    If i1 > 0 Then
                        Plist.GetPoint(i1, xx, yy, z, 0.0#)
                        cCon.Item(i).ChangePoint(b, xx, yy, z)
                    End If
                Next b
            End If
        Next i
        For i = 1 To cCon.Count
            ' Set for every constraint, so it is True whenever at least one constraint exists.
            reflex = True
            First_Vertex = cCon.Item(i)
            For A = 1 To First_Vertex.Count
                First_Vertex.GetPoint(A, xx, yy, z, 0)
                ' Vertices shared between constraints are reused through the 0.001 match, so their
                ' segments join at one index.
                b = LocateVertexInVertex(xx, yy)
                If (b = 0) Then                    ' new vertex, needs segment
                    b = NewVertex()
                    SetVertex(b, xx, yy, z)
                End If
                If (A = 1) Then
                    prevVertex = b : x1 = b
                Else
                    s = NewSegment() : SetSegment(s, prevVertex, b) : prevVertex = b
                End If
            Next
            ' Hulls and holes are closed back to the first vertex unless the last point already
            ' coincides with it; other constraint models stay open chains.
            If ((First_Vertex.Model = Triangulator.cEnumModel.csHull) Or (First_Vertex.Model = Triangulator.cEnumModel.csHole)) And (b <> x1) Then
                s = NewSegment()
                SetSegment(s, b, x1)
            End If
            First_Vertex = Nothing
        Next i                                     '' end of polygon or hole
        ''*** allocate points for Plist
        For i = 1 To Plist.Count
            Plist.GetPoint(i, xx, yy, z, 0.0#)
            b = LocateVertexInVertex(xx, yy)
            If (b = 0) Then                       ' new vertex
                b = NewVertex()
                SetVertex(b, xx, yy, z)
            End If
        Next i
        ''*** remove the temporary hull from the list of objects
        If Add_Temp_Hull = True Then cCon.Remove(cCon.Count)
        ComputePSLGBounds()
        ConstructInitialTriangulation()
        If (reflex = True) Then
            SaveInitialTriangulation()
            ' Every vertex present now counts as input; vertices created later by splits and
            ' refinement get indices at or above this value.
            inputVertexNum = vertexNum + 1
            InsertMissingSegments()
            If (watertight = True) Then
                ClassifyInsideOutside()
                For i = 1 To triangleNum
                    ' Any inside triangle skips the warning, which appears only when hole clearing
                    ' marked every triangle outside.
                    If (triangleArray(i).Inside = True) Then GoTo TriangleIsInsidePolygon
                Next i
                MsgBox("every triangle was eaten")
TriangleIsInsidePolygon:
            Else
                BasicClassifyInsideOutside()
            End If
            FreezeEdgesThatAreSegments()
            RemoveBadTriangles()
            FreeHoles(cCon)
            If GenerateAs3D = True Then
                CompleteZ()
            End If
        Else
            BasicClassifyInsideOutside()
        End If
        ' The bounding vertices are left out; every other vertex is written, including ones in no
        ' inside triangle.
        For i = 4 To vertexNum
            MeshOut.AddPoint(vertexArray(i).x, vertexArray(i).y, vertexArray(i).z, 0.0#)
        Next i
        For i = 1 To triangleNum
            Ttri = triangleArray(i)
            ' Each inside triangle is passed with its vertices in reverse of their stored order.
            If Ttri.Inside = True Then MeshOut.AddTriangle(vertexArray(Ttri.vertex_Renamed(2)).x, vertexArray(Ttri.vertex_Renamed(2)).y, vertexArray(Ttri.vertex_Renamed(2)).z, 0, vertexArray(Ttri.vertex_Renamed(1)).x, vertexArray(Ttri.vertex_Renamed(1)).y, vertexArray(Ttri.vertex_Renamed(1)).z, 0, vertexArray(Ttri.vertex_Renamed(0)).x, vertexArray(Ttri.vertex_Renamed(0)).y, vertexArray(Ttri.vertex_Renamed(0)).z, 0)
        Next i
        If (reflex = True) Then MeshOut.Reindex() ' sorts the vertices and triangles
        LastErrorCode = MeshOut.LastErrorCode
        GetTriangleMesh = MeshOut            '< This will return the refined triangle mesh.
        MeshOut = Nothing
    End Function



End Class
