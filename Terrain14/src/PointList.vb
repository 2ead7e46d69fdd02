' Stores a 1-based, growable array of 3D vertices with a cached bounding box, per-vertex property
' groups and list-level key and value properties, and runs geometric work over them: clipping
' against another list, area and plane fitting, hull, offset, thinning, rotation, and DXF and
' binary output. Vertices enter through AddVertex, which doubles capacity as needed and widens the
' box. Methods that rewrite or remove vertices call UpdateBounds, which drops property groups
' flagged deleted and rebuilds the box. Model decides whether vertices are read as loose points,
' an open line or a closed ring. Option Compare Text makes the = string tests in the property
' lookups ignore case.
Option Compare Text
Imports DirectCadDataProvider
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Marked serializable, and the ProgId below registers the class for COM clients under that name.
''' </summary>
<Serializable()>
<System.Runtime.InteropServices.ProgId("PointList_NET.PointList")> Public Class PointList
    Implements IDisposable
    ''' <summary>
    ''' Set after the first Dispose so the arrays are released only once; later calls change
    ''' nothing.
    ''' </summary>
    Dim disposedValue As Boolean ' To detect redundant calls


    Public Model As Triangulator.cEnumModel
    Public Elevation As Double
    ''' <summary>
    ''' Number of live vertices. Vert is used from index 1 to Count; slot 0 is never filled and
    ''' slots above Count are spare capacity.
    ''' </summary>
    Public Count As Integer
    ''' <summary>
    ''' Capacity that AddVertex doubles when Count would pass it. It starts at 10, matching the
    ''' initial bounds of Vert, and is not lowered when other methods shrink Vert.
    ''' </summary>
    Dim MaxCount As Integer = 10
    ''' <summary>
    ''' InsertVertex, MergePointList and Reduce record their reason here and return, and AddVertex
    ''' sets it before throwing. Only Reduce clears it on entry, so a value can be left over from an
    ''' earlier call.
    ''' </summary>
    Public LastErrorCode As Triangulator.cExitCodes
    Public Selected As Boolean
    Public Color As Integer
    Public Tag As Object

    ''' <summary>
    ''' Vertex store. Besides x, y and z each entry carries t, which AddVertex sets to the vertex
    ''' index unless given, and which Decimate and Reduce overwrite with -1 or BIG to mark vertices
    ''' for removal; m holds the value of the "name" point property.
    ''' </summary>
    Dim Vert(10) As DataProvider.Coord3
    ''' <summary>
    ''' Cached 3D extents. AddVertex grows them point by point and UpdateBounds rebuilds them from
    ''' all vertices; methods that move or remove vertices without calling UpdateBounds leave them
    ''' as they were.
    ''' </summary>
    Dim Bx As DataProvider.Box3

    ''' <summary>
    ''' Per-vertex property groups, indexed like Vert. ngrp is the highest index written, not the
    ''' number of vertices with properties; groups flagged deleted stay until UpdateBounds removes
    ''' them and shifts the rest down.
    ''' </summary>
    Dim grp() As DataProvider.attr_grp_type
    Dim ngrp As Integer

    ''' <summary>
    ''' Properties of the list as a whole, held as key and value pairs from index 1 to ncpr.
    ''' </summary>
    Dim cProp() As DataProvider.attr_type
    Dim ncpr As Integer

    ''' <summary>
    ''' Set to a fresh value in New, so a copy made by Clone carries a different one.
    ''' </summary>
    Public GUID As String
    ''' <summary>
    ''' Releases the three arrays only; Count, ngrp and ncpr keep their values.
    ''' </summary>
    Private Sub DisposeObjects()
        cProp = Nothing
        Vert = Nothing
        grp = Nothing
    End Sub
    ''' <summary>
    ''' The disposing flag is not consulted: both paths release the same arrays, and disposedValue
    ''' is set even on a repeat call.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            DisposeObjects()
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Returns a new array of Count + 1 slots whose slots 1 to Count hold this list's vertices, so
    ''' indices match Vert; slot 0 is a default Coord3. For an empty list the result has just slot
    ''' 0.
    ''' </summary>
    Public Function CopyToArray() As DataProvider.Coord3()
        Dim mVert(Count) As DataProvider.Coord3

        For ik As Integer = 1 To Count
            mVert(ik) = Vert(ik)
        Next

        CopyToArray = mVert

    End Function
    ''' <summary>
    ''' Collects the parts of this list's edges that lie inside PLPolygon and the parts of
    ''' PLPolygon's edges that lie inside this list, then joins them through
    ''' TerrModule.LinesToPointList. Edges are consecutive vertex pairs from 1 to Count - 1 on each
    ''' side, so a closing edge counts only when the last vertex repeats the first. Crossings come
    ''' from GetIntersectingPoint, which reports them in the other list's edge order.
    ''' </summary>
    Public Function BooleanXOR(PLPolygon As PointList) As PointList
        Dim I As Integer
        Dim V() As DataProvider.Coord3
        ' PLPolygon's vertices are copied once into V, 1-based, for the second pass.
        Dim numberV As Integer = PLPolygon.Count
        ReDim V(numberV)
        For I = 1 To numberV
            PLPolygon.GetPoint(I, V(I).x, V(I).y, V(I).z)
        Next

        Dim P1 As DataProvider.Coord3
        Dim P2 As DataProvider.Coord3
        Dim ML() As DataProvider.rkMLine
        ' Number of segments gathered so far; ML grows by one slot per segment with ReDim Preserve
        ' and is used from index 1.
        Dim TML As Integer
        For I = 1 To Count - 1
            Dim Point1Inside = False
            Dim Point2Inside = False
            P1 = Vert(I)
            P2 = Vert(I + 1)
            ' A vertex within 0.001 in x and y of a PLPolygon vertex counts as inside, so points
            ' on the polygon's corners are kept even if IsPointInside would reject them. FindPoint
            ' is given z = 0, which makes it ignore height.
            If PLPolygon.FindPoint(P1.x, P1.y, 0.001, 0) > 0 Then
                Point1Inside = True
            Else
                Point1Inside = PLPolygon.IsPointInside(P1.x, P1.y)
            End If
            If PLPolygon.FindPoint(P2.x, P2.y, 0.001, 0) > 0 Then
                Point2Inside = True
            Else
                Point2Inside = PLPolygon.IsPointInside(P2.x, P2.y)
            End If

            ' Four cases follow: both ends inside keeps the whole edge, one end inside keeps the
            ' part from that end to a crossing, and both ends outside keeps only a chord between
            ' two crossings.
            If Point1Inside And Point2Inside Then
                TML += 1
                ReDim Preserve ML(TML)
                ML(TML).v1 = P1
                ML(TML).v2 = P2
            ElseIf Point1Inside And Not Point2Inside Then
                Dim P3 As DataProvider.Coord3
                ' The first crossing found along PLPolygon's edges ends the kept piece at P3. If
                ' none is reported the edge adds nothing, even though one end is inside.
                If PLPolygon.GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P1
                    ML(TML).v2 = P3
                End If
            ElseIf Not Point1Inside And Point2Inside Then
                Dim P3 As DataProvider.Coord3
                If PLPolygon.GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P3
                    ML(TML).v2 = P2
                End If
            Else
                ' With both ends outside, a segment is kept only if it meets the polygon twice, and
                ' then it runs from the first to the second crossing in polygon edge order.
                Dim P3 As DataProvider.Coord3
                If PLPolygon.GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P3
                    ' Asks for the second crossing into the same P3; when there is none, TML steps
                    ' back so the half-filled slot is overwritten by the next segment.
                    If PLPolygon.GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y, , 0, 0, 2) Then
                        ML(TML).v2 = P3
                    Else
                        TML -= 1
                    End If
                End If
            End If
        Next
        ' Second pass, the other way round: each PLPolygon edge is tested against this list.
        ' Containment here uses IsPointInside alone, without the 0.001 vertex snap of the first
        ' pass, and crossings are found along this list's edges.
        For I = 1 To numberV - 1
            P1 = V(I)
            P2 = V(I + 1)
            Dim Point1Inside = IsPointInside(P1.x, P1.y)
            Dim Point2Inside = IsPointInside(P2.x, P2.y)
            If Point1Inside And Point2Inside Then
                TML += 1
                ReDim Preserve ML(TML)
                ML(TML).v1 = P1
                ML(TML).v2 = P2

            ElseIf Point1Inside And Not Point2Inside Then
                Dim P3 As DataProvider.Coord3
                If GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y, , 0, 0, 1) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P1
                    ML(TML).v2 = P3
                End If
            ElseIf Not Point1Inside And Point2Inside Then
                Dim P3 As DataProvider.Coord3
                If GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y, , 0, 0, 1) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P3
                    ML(TML).v2 = P2
                End If
            Else
                Dim P3 As DataProvider.Coord3
                If GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y, , 0, 0, 1) Then
                    TML += 1
                    ReDim Preserve ML(TML)
                    ML(TML).v1 = P3
                    If GetIntersectingPoint(P1.x, P1.y, P2.x, P2.y, P3.x, P3.y, , 0, 0, 2) Then
                        ML(TML).v2 = P3
                    Else
                        TML -= 1
                    End If
                End If
            End If
        Next
        ' TML may be 0 with ML never allocated when no edge qualified; what LinesToPointList
        ' builds from that is the result.
        BooleanXOR = TerrModule.LinesToPointList(ML, TML)
    End Function
    ''' <summary>
    ''' Returns a point-model list of per-vertex differences, this list minus Pt, matched by index;
    ''' for example (10, 5, 2) against (9, 5, 1) gives (1, 0, 1). When the counts differ the
    ''' function returns Nothing. Result vertices get t equal to their index from AddVertex.
    ''' </summary>
    Public Function ComparePointLists(ByRef Pt As PointList) As PointList

        Dim PP As PointList
        PP = New PointList

        If Count = Pt.Count Then
            PP.Model = Triangulator.cEnumModel.tdPoint
            Dim V(Count) As DataProvider.Coord3

            For I As Integer = 1 To Count
                Pt.GetPoint(I, V(I).x, V(I).y, V(I).z)
                V(I).x = Vert(I).x - V(I).x
                V(I).y = Vert(I).y - V(I).y
                V(I).z = Vert(I).z - V(I).z
                PP.AddVertex(V(I).x, V(I).y, V(I).z)
            Next
            ComparePointLists = PP
        End If

    End Function
    ''' <summary>
    ''' Fits a plane to the vertices. Cx, Cy and cz receive the centroid, vx, vy and vz the unit
    ''' normal from LeastSquarePlane, and vD is resized to Count + 1 and filled from index 1 with
    ''' each vertex's signed distance from the plane through the centroid along that normal.
    ''' </summary>
    Public Sub GetBestFitPlane(ByRef vD() As Double, ByRef Cx As Double, ByRef Cy As Double, ByRef cz As Double, ByRef vx As Double, ByRef vy As Double, ByRef vz As Double)
        Dim i As Integer, xMin As Integer, yMin As Integer, xMax As Integer, yMax As Integer
        Dim vDistMax As Double
        Dim vDistMiN As Double, VectorMin As Double, Norm As Double, VectorMax As Double
        Dim a1 As DataProvider.Coord3
        Dim a As DataProvider.Coord3
        a.x = 0
        a.y = 0
        a.z = 0
        Dim vN As DataProvider.Coord3
        For I = 1 To Count
            a.x = Vert(I).x + a.x
            a.y = Vert(I).y + a.y
            a.z = Vert(I).z + a.z
        Next
        ' With Count = 0 these are 0 / 0 in Double arithmetic and give NaN rather than an error.
        a.x = a.x / Count
        a.y = a.y / Count
        a.z = a.z / Count
        Cx = a.x
        Cy = a.y
        cz = a.z
        a1.x = ((Vert(1).y - Vert(3).y) * (Vert(2).z - Vert(3).z)) - ((Vert(2).y - Vert(3).y) * (Vert(1).z - Vert(3).z))
        a1.y = ((Vert(2).z - Vert(3).z) * (Vert(1).x - Vert(3).x)) - ((Vert(1).z - Vert(3).z) * (Vert(2).x - Vert(3).x))
        a1.z = ((Vert(1).x - Vert(3).x) * (Vert(2).y - Vert(3).y)) - ((Vert(2).x - Vert(3).x) * (Vert(1).y - Vert(3).y))
        Norm = Math.Sqrt(a1.x ^ 2 + a1.y ^ 2 + a1.z ^ 2)
        vN.x = a1.x / Norm
        vN.y = -a1.y / Norm
        vN.z = a1.z / Norm
        vx = a1.x
        vy = a1.y
        vz = a1.z
        ' LeastSquarePlane computes the centroid again on its own and returns a vector scaled to
        ' unit length.
        vN = LeastSquarePlane()
        vx = vN.x
        vy = vN.y
        vz = vN.z
        ReDim vD(Count)
        ' Signed distance as the dot product of the normal with the offset from the centroid.
        ' Example: normal (0, 0, 1), centroid z = 5 and a vertex at z = 7 give vD = 2; a vertex at
        ' z = 3 gives -2.
        For I = 1 To Count
            a1.x = vN.x * (Vert(I).x - a.x)
            a1.y = vN.y * (Vert(I).y - a.y)
            a1.z = vN.z * (Vert(I).z - a.z)
            vD(I) = a1.x + a1.y + a1.z
        Next
        VectorMin = vD(1)
        vDistMax = vD(1)
        xMin = Vert(1).x
        yMin = Vert(1).y
        xMax = Vert(1).x
        yMax = Vert(1).y
        vDistMiN = vD(1)
        VectorMax = vD(1)
        For I = 1 To Count
            If vD(I) < VectorMin Then
                VectorMin = vD(I)
            End If
            If vD(I) > vDistMax Then
                vDistMax = vD(I)
            End If
            If vD(I) > VectorMax Then
                VectorMax = vD(I)
            End If
            If vD(I) < vDistMiN Then
                vDistMiN = vD(I)
            End If
            If Vert(I).x < xMin Then
                xMin = Vert(I).x
            End If
            If Vert(I).y < yMin Then
                yMin = Vert(I).y
            End If
            If Vert(I).x > xMax Then
                xMax = Vert(I).x
            End If
            If Vert(I).y > yMax Then
                yMax = Vert(I).y
            End If

        Next

    End Sub

    ''' <summary>
    ''' Scans property groups 1 to the smaller of Count and ngrp and returns the first index holding
    ''' a key "name" whose value equals name, ignoring case under Option Compare Text. Returns 0
    ''' when no group matches. The PointProperty setter stores "name" in the group as well as in
    ''' Vert.m, so names set that way are found here.
    ''' </summary>
    Public Function GetPointByPropertyName(ByRef name As String) As Integer
        Dim I As Integer, j As Integer
        If ngrp >= I Then
            For I = 1 To Math.Min(Count, ngrp)
                For j = 1 To grp(I).np
                    If LCase(grp(I).prop(j).key) = "name" And grp(I).prop(j).value = name Then
                        GetPointByPropertyName = I
                        Exit Function
                    End If
                Next
            Next
        End If

    End Function
    ''' <summary>
    ''' Area comes from the trapezoid (shoelace) sum over every edge, including the closing edge
    ''' from vertex Count back to 1, and is returned as an absolute value so winding does not
    ''' matter. Example: (0,0), (1,0), (1,1), (0,1) gives terms 0, 0, 1 and 0, so area = 1.
    ''' MidElevation is the plain mean of all vertex z values.
    ''' </summary>
    Public Sub GetSurfaceArea(ByRef area As Double, ByRef MidElevation As Double)

        Dim V(2) As DataProvider.Coord

        Dim VertArea As Double = 0
        Dim MidX As Double, MidY As Double
        Dim ElevationVertex As Double = 0
        Dim SumElevation As Double = 0
        Dim p1 As Integer, p2 As Integer
        Dim dx As Double, dy As Double
        Dim TotalLength As Double
        For p1 = 1 To Count - 1
            p2 = p1 + 1
            ' Each term is (y1 + y2) * (x1 - x2) / 2, the signed area of the trapezoid under the
            ' edge.
            VertArea += ((Vert(p1).y + Vert(p2).y) * (Vert(p1).x - Vert(p2).x)) / 2
            dx = Vert(p1).x - Vert(p2).x
            dy = Vert(p1).y - Vert(p2).y
            MidX += dx / 6 * (Vert(p1).y ^ 2 + Vert(p1).y * Vert(p2).y + Vert(p2).y ^ 2)
            MidY += dy / 6 * (Vert(p1).x ^ 2 + Vert(p1).x * Vert(p2).x + Vert(p2).x ^ 2)
            TotalLength += dist(Vert(p1).x, Vert(p1).y, Vert(p2).x, Vert(p2).y)
        Next
        ' Closing edge from the last vertex back to the first; a list that already repeats its
        ' first vertex adds a zero term here, so open and closed vertex lists give the same area.
        p1 = Count : p2 = 1

        VertArea += ((Vert(p1).y + Vert(p2).y) * (Vert(p1).x - Vert(p2).x)) / 2
        dx = Vert(p1).x - Vert(p2).x
        dy = Vert(p1).y - Vert(p2).y
        MidX += dx / 6 * (Vert(p1).y ^ 2 + Vert(p1).y * Vert(p2).y + Vert(p2).y ^ 2)
        MidY += dy / 6 * (Vert(p1).x ^ 2 + Vert(p1).x * Vert(p2).x + Vert(p2).x ^ 2)
        TotalLength += dist(Vert(p1).x, Vert(p1).y, Vert(p2).x, Vert(p2).y)




        For I = 1 To Count
            ElevationVertex += Vert(I).z
        Next
        ' An empty list gives 0 / 0, which is NaN in Double arithmetic.
        MidElevation = ElevationVertex / Count
        area = Math.Abs(VertArea)

    End Sub

    ''' <summary>
    ''' Builds the 3x3 scatter matrix of the vertices about their centroid, hands it to Jacobi, and
    ''' returns the third column of the matrix Jacobi fills into Matrix70, scaled to unit length.
    ''' The matrix is symmetric, which the paired entries below keep.
    ''' </summary>
    Private Function LeastSquarePlane() As DataProvider.Coord3
        Dim Matrix(3, 3) As Double
        Dim Matrix70(3, 3) As Double
        Dim Eigen(3) As Double

        Dim yM As Double
        Dim zM As Double
        Dim xM As Double
        Dim Lz As Double
        Dim Ly As Double
        Dim Lx As Double
        Dim i As Integer, j As Integer
        Dim jRot As Integer, jSweep As Integer
        For j = 1 To Count
            xM += Vert(j).x
            yM += Vert(j).y
            zM += Vert(j).z
        Next
        xM /= Count
        yM /= Count
        zM /= Count
        For i = 1 To 3
            For j = 1 To 3
                Matrix70(i, j) = 0
                Matrix(i, j) = 0
            Next
        Next
        For j = 1 To Count
            Lx = Vert(j).x - xM
            Ly = Vert(j).y - yM
            Lz = Vert(j).z - zM
            ' Example: vertices (0,0,0) and (2,0,0) have centroid (1,0,0) and offsets Lx = -1 and
            ' 1, so Matrix(1,1) = 2 and every other entry stays 0.
            Matrix(1, 1) += Lx * Lx
            Matrix(2, 1) += Lx * Ly
            Matrix(3, 1) += Lx * Lz
            Matrix(1, 2) += Lx * Ly
            Matrix(2, 2) += Ly * Ly
            Matrix(3, 2) += Ly * Lz
            Matrix(1, 3) += Lx * Lz
            Matrix(2, 3) += Ly * Lz
            Matrix(3, 3) += Lz * Lz
        Next
        Eigen(1) = 0
        Eigen(2) = 0
        Eigen(3) = 0

        ' Jacobi receives the matrix, the Eigen array and Matrix70; only Matrix70's third column
        ' is read afterwards.
        Call Jacobi(Matrix, Eigen, Matrix70, jRot, jSweep)

        Dim A As DataProvider.Coord3
        A.x = Matrix70(1, 1)
        A.y = Matrix70(2, 1)
        A.z = Matrix70(3, 1)

        Dim B As DataProvider.Coord3
        B.x = Matrix70(1, 2)
        B.y = Matrix70(2, 2)
        B.z = Matrix70(3, 2)

        Dim C As DataProvider.Coord3
        C.x = Matrix70(1, 3)
        C.y = Matrix70(2, 3)
        C.z = Matrix70(3, 3)
        Dim d1 As Double = Math.Sqrt(A.x ^ 2 + A.y ^ 2 + A.z ^ 2)
        Dim d2 As Double = Math.Sqrt(B.x ^ 2 + B.y ^ 2 + B.z ^ 2)
        Dim d3 As Double = Math.Sqrt(C.x ^ 2 + C.y ^ 2 + C.z ^ 2)
        Dim xn As New DataProvider.Coord3
        ' If that column is all zero, d3 = 0 and the divisions give NaN components.
        xn.x = C.x / d3
        xn.y = C.y / d3
        xn.z = C.z / d3


        LeastSquarePlane = xn

    End Function

    ''' <summary>
    ''' Copies the vertices' x and y into pp from 1 to Count and repeats the first one at Count + 1,
    ''' so the ring Inside scans is closed even when the list does not repeat it. The point counts
    ''' as inside only when Inside reports a value above 1 in Inter.
    ''' </summary>
    Public Function IsPointInside(ByRef X As Double, ByRef Y As Double) As Boolean

        Dim k As Integer

        Dim pp(Count + 1) As DataProvider.XY
        For k = 1 To Count
            pp(k).X = Vert(k).x
            pp(k).Y = Vert(k).y
        Next k
        pp(Count + 1) = pp(1)

        Dim Inter As Short
        Inside(pp, Count + 1, X, Y, Inter)
        Return Inter > 1


    End Function
    ''' <summary>
    ''' Builds a surface around the vertices: a grid of spacing Res covers the extents, each grid
    ''' node holds the distance to a vertex within a radius of 20, an iso level is chosen from the
    ''' range of those distances, and MarchingCubeGeneration.GenerateTriangles turns the grid into
    ''' triangles that are copied into a TriangleMesh. Returns Nothing when no triangle is produced.
    ''' </summary>
    Public Function MC(ByRef Res As Double) As TriangleMesh

        Dim tempBox As DataProvider.Box3
        tempBox = Bx

        Dim VertElevation(,,) As Double
        Dim IsoValue As Double
        Dim Radius As Double
        Dim ii As Short, jj As Short, kk As Short
        Dim MaxisoValue As Double
        Dim MiniSoValue As Double
        Dim Az As Double
        Dim VertBox As DataProvider.Coord3
        Dim cVert As DataProvider.Coord3
        Radius = 20
        Dim NX As Integer
        Dim NY As Integer
        Dim NZ As Integer
        Dim DV(11) As Double
        ' Fixed output capacity of 400000 triangles past slot 0 for GenerateTriangles to fill.
        Dim ret(400000) As MarchingCubeGeneration.MC_Triangle
        Dim r As Integer

        ' Node counts per axis are floor(extent / Res) + 1. Example: an x extent of 10 with Res =
        ' 2 gives NX = 6 nodes.
        NX = Int((Bx.Max.x - Bx.Min.x) / Res) + 1
        NY = Int((Bx.Max.y - Bx.Min.y) / Res) + 1
        NZ = Int((Bx.Max.z - Bx.Min.z) / Res) + 1
        ' DV carries the grid description to GenerateTriangles: slots 1 to 3 the node counts, 4 to
        ' 6 the corner taken from Bx.Min, 7 to 9 the spacing on each axis, and 10 and 11 the
        ' smallest and largest stored distance, filled after the scan.
        DV(1) = NX
        DV(2) = NY
        DV(3) = NZ
        DV(4) = Bx.Min.x
        DV(5) = Bx.Min.y
        DV(6) = Bx.Min.z
        DV(7) = Res
        DV(8) = Res
        DV(9) = Res

        ' The sampled corner moves outward by |Res - Radius| / 2 on every axis; with Res = 2 and
        ' Radius = 20 that is 9 units. Node positions below are measured from this shifted corner.
        tempBox.Min.x -= Math.Abs(Res - Radius) * 0.5
        tempBox.Min.y -= Math.Abs(Res - Radius) * 0.5
        tempBox.Min.z -= Math.Abs(Res - Radius) * 0.5
        tempBox.Max.x += Math.Abs(Res - Radius) * 0.5
        tempBox.Max.y += Math.Abs(Res - Radius) * 0.5
        tempBox.Max.z += Math.Abs(Res - Radius) * 0.5

        ' Nodes start at 0, and a node with no vertex within Radius keeps that value.
        ReDim VertElevation(NX, NY, NZ)

        ' The two bounds start at opposite extremes so the first stored distance sets both.
        MiniSoValue = BIG
        MaxisoValue = -BIG

        Randomize()
        For kk = 1 To NZ
            cVert.z = tempBox.Min.z + (Res * (kk - 1))

            For ii = 1 To NX
                cVert.x = tempBox.Min.x + (Res * (ii - 1))

                For jj = 1 To NY
                    cVert.y = tempBox.Min.y + (Res * (jj - 1))

                    ' Every vertex within Radius overwrites the node, so the node keeps the
                    ' distance to the last such vertex in list order, not to the nearest one.
                    For i = 1 To Count
                        VertBox = Vert(i)
                        Az = dist3(VertBox.x, VertBox.y, VertBox.z, cVert.x, cVert.y, cVert.z)
                        If Az < Radius Then
                            iSoValue = Az
                            If iSoValue > MaxisoValue Then
                                MaxisoValue = iSoValue
                            End If
                            If iSoValue < MiniSoValue Then
                                MiniSoValue = iSoValue
                            End If
                            VertElevation(ii, jj, kk) = iSoValue
                        End If

                    Next

                Next
            Next
        Next
        DV(10) = MiniSoValue
        DV(11) = MaxisoValue
        Dim isoStep As Double = MaxisoValue - MiniSoValue
        ' The iso level is 10 percent of the way from the smallest to the largest stored distance.
        ' Example: distances from 0.5 to 19.5 give 0.5 + 0.1 * 19 = 2.4.
        IsoValue = MiniSoValue + (0.1 * isoStep)

        ' GenerateTriangles fills ret from index 1 and returns the count in r.
        MarchingCubeGeneration.GenerateTriangles(DV, VertElevation, IsoValue, ret, r)


        If r <> 0 Then

            Dim TrianglesMesh As New TriangleMesh
            For i = 1 To r

                TrianglesMesh.AddTriangle(ret(i).P(0).x, ret(i).P(0).y, ret(i).P(0).z, 0, ret(i).P(1).x, ret(i).P(1).y, ret(i).P(1).z, 0, ret(i).P(2).x, ret(i).P(2).y, ret(i).P(2).z, 0)
            Next
            ' Reindex runs once after all triangles are added, before the mesh is returned.
            TrianglesMesh.Reindex()


            MC = TrianglesMesh
        End If

    End Function

    ''' <summary>
    ''' Adds (X, Y, zMean) to a line. A point left of every vertex in x goes first, and one right of
    ''' every vertex goes last; Y plays no part in those two cases. Otherwise the point goes after
    ''' the segment whose perpendicular foot is nearest, within MinRadius. If no segment qualifies,
    ''' returns False and sets ecGeneralFailure. Extents are rebuilt after an insertion.
    ''' </summary>
    Public Function InsertVertex(ByRef X As Double, ByRef Y As Double, Optional ByRef MinRadius As Double = 1.0E+30, Optional ByRef zMean As Double = 0) As Boolean
        Dim Vmin As DataProvider.Coord3
        Dim Vmax As DataProvider.Coord3

        Dim CP As DataProvider.Coord3
        CP.x = X
        CP.y = Y
        Dim MinDist As Double = MinRadius
        Dim Pt As DataProvider.Coord3
        Dim V1 As DataProvider.Coord3
        Dim V2 As DataProvider.Coord3
        Dim Pt3 As DataProvider.Coord3

        Dim NI As Integer

        ' Only the x range is needed, since the before and after cases look at x alone.
        Vmin.x = BIG
        Vmin.y = BIG
        Vmax.x = -BIG
        Vmax.y = -BIG
        NI = Count
        For I = 1 To NI
            If Vert(I).x < Vmin.x Then Vmin.x = Vert(I).x
            If Vert(I).x > Vmax.x Then Vmax.x = Vert(I).x
        Next
        ' Insert before: the vertices are saved in Vv and written back one slot higher, leaving
        ' slot 1 for the new point.
        If X < Vmin.x Then
            '   Insert Before
            Dim Vv() As DataProvider.Coord3
            ReDim Vv(NI)
            For I = 1 To NI
                Vv(I) = Vert(I)
            Next
            NI += 1
            ' ReDim without Preserve clears Vert, which is why every vertex is restored from Vv.
            ' Vert is sized exactly to the new count while MaxCount is unchanged; AddVertex's
            ' UBound check grows it back when needed.
            ReDim Vert(NI)
            For I = 1 To NI - 1
                Vert(I + 1) = Vv(I)
            Next
            Vert(1).x = X
            Vert(1).y = Y
            Vert(1).z = zMean
            Count = NI
            InsertVertex = True
        ElseIf X > Vmax.x Then
            '   Insert Last
            NI += 1
            ReDim Preserve Vert(NI)
            Vert(NI).x = X
            Vert(NI).y = Y
            Vert(NI).z = zMean
            Count = NI
            InsertVertex = True
        Else
            Dim nP As Integer
            For I = 1 To NI - 1
                V2 = Vert(I)
                V1 = Vert(I + 1)
                Pt = Perpend3(V2, V1, CP)
                If PntOnLine(V2.x, V2.y, V1.x, V1.y, Pt.x, Pt.y) = 2 Then
                    Dim d As Double = dist(CP.x, CP.y, Pt.x, Pt.y)
                    If d < MinDist Then
                        Pt3 = Pt
                        MinDist = d
                        nP = I
                    End If
                End If
            Next I
            ' nP stays 0 when no segment passed, which leads to the failure branch.
            If nP > 0 Then
                Dim Vv() As DataProvider.Coord3
                ReDim Vv(NI)
                For I = 1 To NI
                    Vv(I) = Vert(I)
                Next
                NI += 1
                ReDim Preserve Vert(NI)
                ' Vertices up to nP stay put and the rest move up one slot. Example: with four
                ' vertices and nP = 2 the order becomes v1, v2, new, v3, v4.
                For I = 1 To NI - 1
                    If I <= nP Then
                        Vert(I) = Vv(I)
                    Else
                        Vert(I + 1) = Vv(I)
                    End If
                Next
                Vert(nP + 1).x = X
                Vert(nP + 1).y = Y
                Vert(nP + 1).z = zMean
                Count = NI
                InsertVertex = True
            Else
                LastErrorCode = Triangulator.cExitCodes.ecGeneralFailure

            End If
        End If
        ' Property groups in grp are not moved by an insertion, so they stay at their old vertex
        ' indices.
        If InsertVertex Then UpdateBounds()

    End Function
    ''' <summary>
    ''' Appends every vertex of Plist, with its t, to this list. Both lists must share the same
    ''' Model; otherwise ecWrongFormat is set and the function returns False without adding
    ''' anything. Property groups of Plist are not copied.
    ''' </summary>
    Public Function MergePointList(ByRef Plist As PointList) As Boolean
        Dim P As DataProvider.Coord3
        If Model <> Plist.Model Then
            LastErrorCode = Triangulator.cExitCodes.ecWrongFormat
            Exit Function
        End If
        For I = 1 To Plist.Count
            ' A t of 0 read from Plist is replaced by AddVertex with the new index, so only
            ' nonzero t values survive the merge.
            Plist.GetPoint(I, P.x, P.y, P.z, P.t)
            Me.AddVertex(P.x, P.y, P.z, P.t)
        Next
        UpdateBounds()

        MergePointList = True
    End Function

    ''' <summary>
    ''' Default property, read as list(index, key). The key "name", in any case, maps to
    ''' Vert(Index).m; other keys are looked up in that vertex's group, matching case-insensitively
    ''' under Option Compare Text. A missing key or a group index above ngrp returns Nothing.
    ''' </summary>
    Default Property PointProperty(ByVal Index As Integer, ByVal key As String) As String
        Get
            If key.ToLower = "name" Then
                PointProperty = Vert(Index).m
                Exit Property
            End If

            If ngrp >= Index Then
                For i = 1 To grp(Index).np
                    If grp(Index).prop(i).key = key Then
                        PointProperty = grp(Index).prop(i).value
                        Exit For
                    End If
                Next
            End If
        End Get
        Set(ByVal Value As String)

            ' A name is written to Vert.m and then also stored in the group below, which is what
            ' GetPointByPropertyName searches.
            If key.ToLower = "name" Then
                Vert(Index).m = Value
            End If
            Dim i As Integer
            ' Writing to a vertex beyond ngrp grows grp to that index, so ngrp becomes the highest
            ' vertex index with a group, with empty groups in between.
            If ngrp < Index Then
                ngrp = Index
                ReDim Preserve grp(Index)
            End If
            For i = 1 To grp(Index).np
                If grp(Index).prop(i).key = key Then
                    grp(Index).prop(i).value = Value
                    Exit Property
                End If
            Next
            ' A new key is appended at np + 1, growing that group's prop array by one.
            i = grp(Index).np + 1
            grp(Index).np = i
            ReDim Preserve grp(Index).prop(i)
            grp(Index).prop(i).key = key
            grp(Index).prop(i).value = Value

        End Set
    End Property
    ''' <summary>
    ''' List-level key and value store. Get returns the value of the matching key, ignoring case
    ''' under Option Compare Text, or Nothing when none matches; Set replaces an existing value or
    ''' appends a new pair, so keys stay unique.
    ''' </summary>
    Public Property ClassProperty(ByVal key As String) As Object


        Get
            ' ncpr compared with Nothing is a test against 0.
            If Not ncpr = Nothing Then
                For i = 1 To ncpr
                    If cProp(i).key = key Then
                        ClassProperty = cProp(i).value
                        Exit Property
                    End If
                Next
            End If
        End Get
        Set(ByVal Value As Object)
            For i = 1 To ncpr
                If cProp(i).key = key Then
                    cProp(i).value = Value
                    Exit Property
                End If
            Next
            ncpr += 1
            ReDim Preserve cProp(ncpr)
            cProp(ncpr).key = key
            cProp(ncpr).value = Value
        End Set
    End Property
    ''' <summary>
    ''' Finds vertices within Radius of each other using a box test: both |dx| and |dy| must be
    ''' below Radius, and |dz| too when VerifyZ is set. Example: with Radius 1, (0, 0) and (0.9,
    ''' 0.9) match though they are about 1.27 apart. Without CheckAll it returns 1 at the first pair
    ''' and 0 if none; with CheckAll it counts duplicates and lists their indices.
    ''' </summary>
    Public Function CheckForDuplicates(ByRef Radius As Double, Optional ByRef VerifyZ As Boolean = False, Optional ByRef CheckAll As Boolean = False, Optional ByRef DupIndexes As String = "") As Integer
        If Not CheckAll Then
            For I = 1 To Count
                For j = I + 1 To Count
                    If Math.Abs(Vert(I).x - Vert(j).x) < Radius And Math.Abs(Vert(I).y - Vert(j).y) < Radius Then
                        If VerifyZ Then
                            If Math.Abs(Vert(I).z - Vert(j).z) < Radius Then
                                CheckForDuplicates = 1
                                Exit Function
                            End If
                        Else
                            CheckForDuplicates = 1
                            Exit Function
                        End If
                    End If
                Next j
            Next I
        Else
            Dim tVert() As DataProvider.Coord3
            ReDim tVert(Count)
            tVert = CType(CopyArray(Vert), DataProvider.Coord3())


            Dim Res As Integer
            Dim idx As String
            For I = 1 To Count
                If tVert(I).t = -1 Then Continue For
                ' The later vertex of each matching pair gets t = -1 in tVert and takes no further
                ' part, so each duplicate is counted once, against the first vertex that claims
                ' it.
                For j = I + 1 To Count
                    If tVert(j).t = -1 Then Continue For
                    If Math.Abs(tVert(I).x - tVert(j).x) < Radius And Math.Abs(tVert(I).y - tVert(j).y) < Radius Then
                        If VerifyZ Then
                            If Math.Abs(tVert(I).z - tVert(j).z) < Radius Then
                                Res += 1
                                tVert(j).t = -1
                            End If
                        Else
                            Res += 1
                            tVert(j).t = -1
                        End If
                    End If
                Next j
            Next I
            ' Every slot of tVert marked -1 is listed, each index followed by "|", for example
            ' "3|7|".
            For I = 1 To Count
                If tVert(I).t = -1 Then
                    idx &= I & "|"
                End If
            Next I
            DupIndexes = idx
            CheckForDuplicates = Res

        End If
    End Function
    ''' <summary>
    ''' Adds one point shape per vertex to buf, reusing TemplateProperties: each pass calls
    ''' Initialize on it, sets the point shape type, a draw width of 4 and the vertex's x and y,
    ''' then hands it to buf.Add. z is not passed on.
    ''' </summary>
    Public Sub FillDrawing(ByVal buf As ObjectsBuffer, ByVal TemplateProperties As DataProvider.Record)

        For i = 1 To Count
            With TemplateProperties
                .Initialize()
                .oType = DataProvider.csShapes.Point
                .DrawWidth = 4
                .AddVertex(Vert(i).x, Vert(i).y)
            End With
            buf.Add(TemplateProperties)
        Next i
    End Sub

    ''' <summary>
    ''' Kriging is delegated to K_GetKriging with this list as its input.
    ''' </summary>
    Public Function GetKriging() As QuadMesh
        GetKriging = K_GetKriging(Me)
    End Function
    Public Sub KrigeGet(ByRef key As Triangulator.cKrigingConstants, Optional ByRef value As Object = Nothing)
        value = K_GetParameter(key)
    End Sub
    ''' <summary>
    ''' Passes key and value on to K_ChangeParameter. After KG_DEFAULT the maximum point radius is
    ''' then set to the diagonal of the x and y extents; for a box 30 wide and 40 deep that is 50.
    ''' </summary>
    Public Sub KrigeSet(ByRef key As Triangulator.cKrigingConstants, Optional ByRef value As Object = Nothing)

        K_ChangeParameter(key, value)
        If key = Triangulator.cKrigingConstants.KG_DEFAULT Then
            K_ChangeParameter(Triangulator.cKrigingConstants.KG_MaxPntRadius, Math.Sqrt((Bx.Max.x - Bx.Min.x) ^ 2 + (Bx.Max.y - Bx.Min.y) ^ 2))
        End If
    End Sub
    Public Function Decimate(ByRef Radius As Double, Optional ByRef VerifyZ As Boolean = False, Optional ByRef KeepsAverage As Boolean = False) As Integer
        Dim lm As Integer = 0
        Dim i As Integer
        Dim Delete As Integer
        Dim TempVertex() As DataProvider.Coord3
        Dim AverageVertex As DataProvider.Coord3

        ' A vertex that already has t = -1 on entry is skipped here and removed in the compaction,
        ' just like a claimed one.
        For I = 1 To Count
            If Vert(I).t = -1 Then
                Continue For
            End If
            If KeepsAverage Then
                Delete = 1
                AverageVertex = Vert(I)
            End If

            For j = I + 1 To Count
                If Vert(j).t = -1 Then
                    Continue For
                End If
                ' Comparisons use Vert(I) as it was, since the average is written only after this
                ' loop.
                If Math.Abs(Vert(I).x - Vert(j).x) < Radius And Math.Abs(Vert(I).y - Vert(j).y) < Radius Then
                    If Not VerifyZ Then
                        Vert(j).t = -1
                        If KeepsAverage Then
                            Delete += 1
                            AverageVertex.x += Vert(j).x
                            AverageVertex.y += Vert(j).y
                            AverageVertex.z += Vert(j).z

                        End If
                        If ngrp >= j Then
                            grp(j).deleted = True
                        End If
                    Else
                        If Math.Abs(Vert(I).z - Vert(j).z) < Radius Then
                            Vert(j).t = -1
                            If KeepsAverage Then
                                Delete += 1
                                AverageVertex.x += Vert(j).x
                                AverageVertex.y += Vert(j).y
                                AverageVertex.z += Vert(j).z
                            End If
                            If ngrp >= j Then
                                grp(j).deleted = True
                            End If

                        End If
                    End If
                End If
            Next
            If KeepsAverage And Delete > 1 Then
                Vert(I).x = AverageVertex.x / Delete
                Vert(I).y = AverageVertex.y / Delete
                Vert(I).z = AverageVertex.z / Delete
            End If

        Next
        ' Survivors are copied in order into TempVertex, so the kept vertices keep their relative
        ' order.
        For I = 1 To Count
            If Vert(I).t = -1 Then
                Continue For
            End If
            lm += 1
            ReDim Preserve TempVertex(lm)
            TempVertex(lm) = Vert(I)
        Next
        ' The difference is taken before Count is overwritten. If every vertex carried t = -1, lm
        ' is 0 and Vert shrinks to slot 0.
        Decimate = Count - lm
        Count = lm
        ReDim Preserve Vert(Count)

        For i = 1 To lm
            Vert(i) = TempVertex(i)
        Next
        ' UpdateBounds removes the groups flagged above, shifting later groups down, and rebuilds
        ' the box from the kept vertices.
        UpdateBounds()

    End Function

    ''' <summary>
    ''' Closes the gap at Index by moving later groups down one and lowering ngrp. The array keeps
    ''' its size until UpdateBounds trims it to ngrp; an Index above ngrp is ignored.
    ''' </summary>
    Private Sub RemoveProperty(ByRef Index As Integer)
        If Index > ngrp Then Exit Sub
        For j = Index To ngrp - 1
            grp(j) = grp(j + 1)
        Next
        ngrp -= 1
    End Sub
    ''' <summary>
    ''' Only for polylines: adds segment lengths from cdist until the running total passes |size|,
    ''' then passes ResizeLine the length that this segment may still have and cuts the list after
    ''' it. Neither branch rebuilds Bx.
    ''' </summary>
    Public Sub ResizePolyLine(ByRef size As Double)
        If Model = Triangulator.cEnumModel.tdPolyLine Then
            Dim Xl As Double, Xly As Double
            Dim I As Integer
            For I = 1 To Count - 1
                Xl = cdist(Vert(I), Vert(I + 1))
                Xly = Xly + Xl
                ' Example: segments 3, 4, 5 with size 6. At I = 2 the running total is 7, so the
                ' third vertex is placed 4 - (7 - 6) = 3 from the second and the list ends there.
                If Xly > Math.Abs(size) Then
                    Vert(I + 1) = ResizeLine(Vert(I), Vert(I + 1), Xl - (Xly - Math.Abs(size)), 0)
                    Count = I + 1
                    ReDim Preserve Vert(Count)
                    Exit Sub
                End If
            Next
            ' Reached when the total never passed |size|: Xl and Xly still hold the last segment
            ' and the full length, so ResizeLine is given the last segment plus the shortfall.
            ' Example: segments 3 and 4 with size 10 give 4 - (7 - 10) = 7.
            Vert(Count) = ResizeLine(Vert(Count - 1), Vert(Count), Xl - (Xly - Math.Abs(size)), 0)
        End If
    End Sub
    ''' <summary>
    ''' Rotations about the origin given are applied in the order Z, Y, X, and a zero angle skips its
    ''' step. Extents are rebuilt afterwards.
    ''' </summary>
    Public Function Rotate(ByRef OriginX As Double, ByRef OriginY As Double, ByRef OriginZ As Double, ByRef RotAngleX As Single, ByRef RotAngleY As Single, ByRef RotAngleZ As Single) As Boolean
        Dim CoordRotate As DataProvider.Coord3
        Dim Temp As Double

        For I = 1 To Count
            CoordRotate = Vert(I)
            ' Ruota turns x and y about 0 and returns no z: each step lays its two axes in x and
            ' y about the origin and puts them back.
            If RotAngleZ <> 0 Then
                Temp = CoordRotate.z
                CoordRotate.x -= OriginX
                CoordRotate.y -= OriginY
                CoordRotate = Ruota(CoordRotate, RotAngleZ)
                CoordRotate.x += OriginX
                CoordRotate.y += OriginY
                CoordRotate.z = Temp
            End If
            ' For the Y turn, x stays in x and z is laid in the y slot, so Ruota turns the x and z
            ' pair; the real y waits in Temp.
            If RotAngleY <> 0 Then
                CoordRotate.x -= OriginX
                Temp = CoordRotate.y
                CoordRotate.y = CoordRotate.z - OriginZ
                CoordRotate = Ruota(CoordRotate, RotAngleY)
                CoordRotate.x += OriginX
                CoordRotate.z = CoordRotate.y + OriginZ
                CoordRotate.y = Temp
            End If
            ' For the X turn, y goes to the x slot and z to the y slot, so Ruota turns the y and z
            ' pair; the real x waits in Temp.
            If RotAngleX <> 0 Then
                Temp = CoordRotate.x
                CoordRotate.x = CoordRotate.y - OriginY
                CoordRotate.y = CoordRotate.z - OriginZ
                CoordRotate = Ruota(CoordRotate, RotAngleX)
                CoordRotate.z = CoordRotate.y + OriginZ
                CoordRotate.y = CoordRotate.x + OriginY
                CoordRotate.x = Temp
            End If
            ' Only the coordinates change; each vertex keeps its t and name.
            Vert(I).x = CoordRotate.x
            Vert(I).y = CoordRotate.y
            Vert(I).z = CoordRotate.z
        Next

        UpdateBounds()
        ' The result is True in every case.
        Rotate = True
    End Function
    Public Sub Shrink(ByRef size As Double)

        'This subroutine shrink a polygon
        '(a polygon with dimension greater than the data used for
        '    the scaling!)
        Dim i As Integer
        Dim VShrink() As DataProvider.Coord3
        ReDim VShrink(Count)

        For i = 1 To Count
            VShrink(i) = Vert(i)
        Next
        ' Vertices are copied back only when ShrinkPoly returns True, so a failed shrink leaves
        ' the list unchanged; Bx is not rebuilt here.
        If ShrinkPoly(VShrink, Count, size) Then
            For i = 1 To Count
                Vert(i) = VShrink(i)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Adds the same offset to every vertex and then rebuilds the box with UpdateBounds.
    ''' </summary>
    Public Sub Translate(ByRef X As Double, ByRef Y As Double, ByRef z As Double)
        For I = 1 To Count
            Vert(I).x = Vert(I).x + X
            Vert(I).y = Vert(I).y + Y
            Vert(I).z = Vert(I).z + z
        Next
        UpdateBounds()
    End Sub

    ''' <summary>
    ''' Reverses vertex order through a scratch array; each vertex keeps its t and name, while
    ''' property groups in grp stay at their old indices. The box is left alone, since the set of
    ''' points is the same.
    ''' </summary>
    Public Sub InvertArray()

        Dim Vout() As DataProvider.Coord3
        ReDim Vout(Count)
        Dim k As Integer
        For I = Count To 1 Step -1

            k += 1
            Vout(k) = Vert(I)
        Next
        For I = 1 To Count
            Vert(I) = Vout(I)
        Next
        Vout = Nothing
    End Sub
    ''' <summary>
    ''' Walks each triple of consecutive vertices i, i + 1, i + 2, wrapping the third to vertex 1 at
    ''' the end, and passes Orientation the two edge vectors from vertex i. Returns True when
    ''' positive results are at least as many as zero or negative ones, so a tie gives True.
    ''' Example: with 4 vertices the triples are (1, 2, 3), (2, 3, 4) and (3, 4, 1).
    ''' </summary>
    Public Function IsCCWPoly() As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim I1 As Integer
        Dim i2 As Integer
        Dim Dx1 As Double
        Dim Dy1 As Double
        Dim Dx2 As Double
        Dim Dy2 As Double
        Dim Cw As Integer
        Dim CCW As Integer

        For i = 1 To Count - 1
            I1 = i
            k = i + 1
            i2 = i + 2
            If i + 1 = Count Then i2 = 1
            Dx1 = Vert(k).x - Vert(I1).x
            Dy1 = Vert(k).y - Vert(I1).y
            Dx2 = Vert(i2).x - Vert(I1).x
            Dy2 = Vert(i2).y - Vert(I1).y

            If Orientation(Dx1, Dy1, Dx2, Dy2) > 0 Then
                Cw += 1
            Else
                CCW += 1
            End If
        Next i
        Return Cw >= CCW
    End Function
    ''' <summary>
    ''' Copies vertices with their t and name, Model, and both property stores. The properties pass
    ''' through a temporary file that is deleted afterwards. Tag, Color, Elevation and Selected are not
    ''' copied, and the clone gets its own GUID. Errors are ignored and the clone is returned
    ''' regardless.
    ''' </summary>
    Public Function Clone() As PointList
        On Error Resume Next
        Dim Pl As PointList
        Dim I As Integer, File As String
        Pl = New PointList
        For I = 1 To Count
            Pl.AddVertex(Vert(I).x, Vert(I).y, Vert(I).z, Vert(I).t)
            Pl.Vert(I).m = Vert(I).m
        Next
        File = GetTempDir() & "ptSwap.ttt"
        Pl.Model = Model
        WriteProperties(File)
        Pl.ReadProperties(File)
        Kill(File)
        Clone = Pl
        Pl = Nothing
    End Function
    ''' <summary>
    ''' Writes a binary snapshot in this order: Model, Bx, Tag, Color, Elevation, Count, ngrp, ncpr,
    ''' the whole Vert array, then grp and cProp when non-empty. Any reader must follow the same
    ''' order.
    ''' </summary>
    Public Sub SaveToBinary(ByRef File As String)
        ' Deleting an existing file first gives a fresh write; the error raised when the file is
        ' missing is ignored, and error handling is restored right after.
        On Error Resume Next
        Kill(File)
        On Error GoTo 0
        Dim Nf As Integer
        Nf = FreeFile()
        FileOpen(Nf, File, OpenMode.Binary)
        FilePut(Nf, Model)
        FilePut(Nf, Bx)
        FilePutObject(Nf, Tag)
        FilePut(Nf, Color)
        FilePut(Nf, Elevation)
        FilePut(Nf, Count)
        FilePut(Nf, ngrp)
        FilePut(Nf, ncpr)

        ' The whole Vert array goes out, including slot 0 and spare slots above Count.
        FilePut(Nf, Vert)
        ' grp and cProp are written with ArrayIsDynamic False, so no bounds precede them and a
        ' reader must size them from ngrp and ncpr first.
        If ngrp > 0 Then FilePut(Nf, grp, , False, False)
        If ncpr > 0 Then FilePut(Nf, cProp, , False, False)

        FileClose(Nf)
    End Sub
    Public Sub LoadFromBinary(ByRef File As String)
        MsgBox("LoadFromBinary:Function  Unavailable")
    End Sub

    ''' <summary>
    ''' Gift-wrapping hull starting at the vertex with the smallest x. Each hull vertex is listed
    ''' once, clockwise, ending with that start vertex, and keeps its original t. Returns
    ''' Nothing for an empty list.
    ''' </summary>
    Public Function GetConvexHull() As PointList

        Dim I As Integer
        Dim Pmin As Integer
        Dim pmax As Integer
        Dim i0 As Integer
        Dim j1 As Integer
        Dim Pp() As Integer

        Dim Dx As Double
        Dim Dy As Double
        Dim Theta As Double
        Dim Tmin As Double
        Dim cpTheta As Boolean
        Dim curhul As Integer
        Dim hulfin As PointList
        ' Count compared with Nothing is a test against 0.
        If Count <> Nothing Then

            hulfin = New PointList
            ' Find the vertex of least abscissa and greatest abscissa
            cpTheta = False
            Pmin = 1
            pmax = 1
            For I = 2 To Count
                If Vert(I).x > Vert(pmax).x Then pmax = I
                If Vert(I).x < Vert(Pmin).x Then Pmin = I
            Next I

            ' Find the exposed vertex
            i0 = Pmin
            ReDim Pp(1)
            Pp(1) = Pmin
            Do
                ' Every angle computed below lies between 0 and 2π except the coincident-point
                ' marker, which stays far above 100, so the first real candidate always replaces
                ' this start value.
                Tmin = 100
                For I = 1 To Count
                    'Do not select the vertex already selected
                    If I <> i0 Then   'compute if this angle is smaller then the previuos one calculated
                        Dx = Vert(I).x - Vert(i0).x
                        Dy = Vert(I).y - Vert(i0).y
                        ' The angle is measured clockwise from the +y axis and brought into the
                        ' range 0 to 2π. Dx=1,Dy=1 gives π/4; Dx=1,Dy=-1 gives 3π/4; Dx=-1,Dy=-1
                        ' gives 5π/4; Dx=-1,Dy=1 gives 7π/4; Dx=1,Dy=0 gives π/2, Dx=-1,Dy=0 3π/2.
                        If Dy = 0 Then
                            ' a point at the same y: horizontal case (a coincident point is never picked)
                            If Dx > 0 Then Theta = PI_2
                            If Dx < 0 Then Theta = Pi * 3 / 2
                            If Dx = 0 Then Theta = 999
                        Else
                            Theta = Math.Atan(Dx / Dy)
                        End If
                        If Dy < 0 Then
                            Theta += Pi
                        End If
                        If Theta < 0 Then
                            Theta += 6.28318530717958
                        End If
                        ' Once the walk has reached the rightmost vertex, every angle is turned by
                        ' π and wrapped back into 0 to 2π, so the search runs from the opposite
                        ' direction on the way back. Example: π/4 becomes 5π/4 and 3π/2 becomes
                        ' π/2.
                        If cpTheta Then
                            Theta += Pi
                            If Theta >= 6.28318530717958 Then
                                Theta -= 6.28318530717958
                            End If
                        End If
                        ' Strict comparison: among candidates at the same angle the one with the
                        ' lower index wins.
                        If Theta < Tmin Then
                            Tmin = Theta
                            j1 = I
                        End If
                    End If

                Next I

                curhul += 1
                ' More hull steps than vertices means the walk did not return to the start; the
                ' result then falls back to the four corners of Bx at its minimum z.
                If curhul > Count Then
                    GoTo HullFailed
                End If
                ' Pp(1) was set to Pmin, but curhul starts at 0, so the first step overwrites it
                ' and the stored hull ends with Pmin.
                ReDim Preserve Pp(curhul)
                Pp(curhul) = j1
                If j1 = Pmin Then
                    Exit Do
                Else
                    'Check the points at pmax
                    If j1 = pmax Then cpTheta = True
                    'remains the start point
                    i0 = j1
                End If
            Loop
            'Here we join the convex hull to the original image
            hulfin.Model = Triangulator.cEnumModel.csHull
            For I = 1 To curhul
                Dim K As Integer = Pp(I)
                hulfin.AddVertex(Vert(K).x, Vert(K).y, Vert(K).z, Vert(K).t)
            Next I

            GetConvexHull = hulfin
            hulfin = Nothing
            Exit Function
HullFailed:
            hulfin.Model = Triangulator.cEnumModel.csHull
            hulfin.AddVertex(Bx.Min.x, Bx.Min.y, Bx.Min.z)
            hulfin.AddVertex(Bx.Min.x, Bx.Max.y, Bx.Min.z)
            hulfin.AddVertex(Bx.Max.x, Bx.Max.y, Bx.Min.z)
            hulfin.AddVertex(Bx.Max.x, Bx.Min.y, Bx.Min.z)
            GetConvexHull = hulfin
            hulfin = Nothing
            Exit Function
        End If

    End Function
    Public Sub OffSet(ByRef Thickness As Double, Optional ByRef mode As Integer = 0)
        'This routine offset a polyline (Open or Close)
        'in order to obtain a buffer polygon
        If Count = Nothing Then Exit Sub
        ' Models listed here return unchanged; only other models, such as open polylines, are
        ' offset.
        Select Case Model
            Case Triangulator.cEnumModel.tdPoint, Triangulator.cEnumModel.csHole, Triangulator.cEnumModel.csHull, Triangulator.cEnumModel.tdPolygon
                Exit Sub
        End Select

        ' A zero thickness does nothing.
        Select Case Thickness
            Case 0
            Case Else
                Dim I As Integer
                Dim Count2 As Integer
                Dim VertR() As DataProvider.Coord3
                Dim VR As DataProvider.Coord3
                Dim VA() As DataProvider.Coord3
                Dim VR1() As DataProvider.Coord3
                Dim Vm As Double
                Dim VLast As DataProvider.Coord3
                Dim Vprec As DataProvider.Coord3
                Count2 = 1
                ReDim VertR(1)
                Vprec = Vert(1)
                VertR(1) = Vprec
                ' Vertices closer than 0.05 in 2D to the last kept one are dropped before
                ' offsetting; Vert is then rebuilt from the kept vertices and Count updated.
                For I = 2 To Count
                    VR = Vert(I)
                    If dist(Vprec.x, Vprec.y, VR.x, VR.y) > 0.05 Then
                        Count2 += 1
                        ReDim Preserve VertR(Count2)
                        VertR(Count2) = VR
                        Vprec = VR
                    End If
                Next
                ReDim Vert(Count2)
                For I = 1 To Count2
                    Vert(I) = VertR(I)
                Next

                VertR = Nothing
                Count = Count2
                'Eliminate double vertex
                ReDim VR1(Count)
                For I = 1 To Count
                    VR1(I) = Vert(I)
                Next I
                VertR = Nothing
                Vm = Thickness

                ' OffsetLine fills VertR from the cleaned vertices at distance Vm; it is read
                ' below at indices 1 to Count.
                OffsetLine(Vert, CShort(Count), VertR, Vm, 1)

                ReDim VA(Count)
                For I = 1 To Count
                    ' An offset point with x or y exactly 0 is taken as missing and replaced by
                    ' the last accepted one; if the first is missing it becomes a default Coord3.
                    If VertR(I).x <> 0 And VertR(I).y <> 0 Then
                        VA(I) = VertR(I)
                        VLast = VertR(I)
                    Else
                        VA(I) = VLast
                    End If
                Next I

                ' The list is rebuilt as a closed outline: original vertices forward, offset
                ' vertices backward, then the first original vertex again. Example: 3 cleaned
                ' vertices give 3 + 3 + 1 = 7. Count is reset and Vert released so AddVertex
                ' starts a fresh array, renumbering t and growing Bx from the box InitBox3D
                ' returns.
                Dim Fc As Integer
                Fc = Count
                Vert = Nothing
                Count = Nothing
                Bx = InitBox3D()
                For I = 1 To Fc
                    AddVertex(VR1(I).x, VR1(I).y, VR1(I).z)
                Next I
                For I = Fc To 1 Step -1
                    AddVertex(VA(I).x, VA(I).y, VA(I).z)
                Next I
                ' Model becomes tdPolyLine, so a later OffSet call offsets the outline again
                ' instead of returning.
                Model = Triangulator.cEnumModel.tdPolyLine
                AddVertex(VR1(1).x, VR1(1).y, VR1(1).z)

        End Select
    End Sub
    ''' <summary>
    ''' Drops every property group flagged deleted, trims grp to ngrp and rebuilds Bx from vertices
    ''' 1 to Count. Call it after any direct change to Vert or Count so extents and groups follow
    ''' the vertices.
    ''' </summary>
    Public Sub UpdateBounds()
        Dim i As Integer

        While i < ngrp
            i += 1
            If grp(i).deleted Then
                RemoveProperty(i)
                ' RemoveProperty shifts the next group into slot i, so i steps back and that group
                ' is checked too. Example: groups 2 and 3 both deleted are removed in two passes
                ' at i = 2.
                i -= 1
            End If
        End While

        ReDim Preserve grp(ngrp)

        Bx = InitBox3D()
        For i = 1 To Count
            AssignBox3D(Bx, Vert(i))
        Next
    End Sub
    ''' <summary>
    ''' Thins the list in one of three modes. Mode 1 drops each later vertex within xTol and yTol of
    ''' an earlier kept one; mode 2 drops later vertices within Radius of a kept one, by 2D
    ''' distance; mode 3 drops each vertex whose nearest later vertex lies farther than Radius.
    ''' Invalid input sets ecMissingData; the return value is set only in modes 2 and 3 when
    ''' something was dropped.
    ''' </summary>
    Public Function Reduce(ByRef mode As Integer, ByRef xTol As Double, ByRef yTol As Double, ByRef Radius As Double) As Integer

        Dim Delete As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Temp() As DataProvider.Coord3
        Dim TempVertex(4) As DataProvider.Coord3
        LastErrorCode = Triangulator.cExitCodes.ecNoErrors

        ' A mode outside 1 to 3 is rejected before anything changes.
        If mode < 1 Or mode > 3 Then
            LastErrorCode = Triangulator.cExitCodes.ecMissingData
            Exit Function
        End If

        Select Case mode
            Case 1
                If xTol <= 0 Or yTol <= 0 Then
                    LastErrorCode = Triangulator.cExitCodes.ecMissingData
                    Exit Function
                Else
                    Dim lm As Integer
                    For I = 1 To Count
                        If Vert(I).t = -1 Then
                            Continue For
                        End If
                        For j = I + 1 To Count
                            If Vert(j).t = -1 Then
                                Continue For
                            End If
                            If Math.Abs(Vert(I).x - Vert(j).x) < xTol And Math.Abs(Vert(I).y - Vert(j).y) < yTol Then
                                Vert(j).t = -1
                                If ngrp >= j Then
                                    grp(j).deleted = True
                                End If
                            End If
                        Next
                    Next
                    ' Survivors are copied in order to Temp and written back to the front of Vert;
                    ' Vert keeps its size, with old entries left above Count.
                    For I = 1 To Count
                        If Vert(I).t = -1 Then
                            Continue For
                        End If
                        lm += 1
                        ReDim Preserve Temp(lm)
                        Temp(lm) = Vert(I)
                    Next

                    Count = lm


                    For I = 1 To lm
                        Vert(I) = Temp(I)
                    Next
                    ' UpdateBounds removes the property groups flagged above and rebuilds Bx.
                    UpdateBounds()
                End If


            Case Else
                Dim RadII As Integer
                ' Radius is converted to Integer, rounding half to even: 2.5 becomes 2 and 2.6
                ' becomes 3, and a Radius of 0.5 or less becomes 0 and is rejected.
                RadII = Radius
                Dim tv As Double
                Dim mX As Double
                Dim tVert As DataProvider.Coord3
                Dim jTemp As Double
                mX = Bx.Max.x - Bx.Min.x
                Dim MY As Double = Bx.Max.y - Bx.Min.y
                Dim mz As Double = Bx.Max.z - Bx.Min.z
                ' The radius must be positive and no larger than the x or y extent of Bx.
                If RadII <= 0 Or RadII > mX Or RadII > MY Then

                    LastErrorCode = Triangulator.cExitCodes.ecMissingData

                    Exit Function
                End If

                For I = 1 To Count
                    Dim Tell As Integer
                    ' Progress is I / Count as a percent, rounded to Integer; with Count = 3 the
                    ' first step reports 33.
                    Tell = (I / (Count)) * 100
                    If Tell > 100 Then Tell = 100
                    Teller.SendEvents(Tell, True)
                    ' AbortProc is cleared so a later run is not stopped at once. Vertices already
                    ' marked keep t = BIG, and the list may be left partly compacted.
                    If AbortProc Then
                        AbortProc = False
                        LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                        Exit Function
                    End If

                    ' Modes 2 and 3 mark dropped vertices with t = BIG, while mode 1 uses t =
                    ' -1. A vertex that already carries the marker for the chosen mode on entry is
                    ' skipped and dropped.
                    If Vert(I).t = BIG Then
                        Continue For
                    End If
                    tVert = Vert(I)
                    jTemp = BIG
                    For j = I + 1 To Count
                        If Vert(j).t = BIG Then
                            Continue For
                        End If
                        ' Plain 2D distance from the current vertex; mode 2 marks by it, mode 3
                        ' only tracks its minimum.
                        tv = dist(tVert.x, tVert.y, Vert(j).x, Vert(j).y)

                        If mode = 2 Then

                            If tv < RadII Then
                                Vert(j).t = BIG
                                Delete += 1
                            End If
                        Else
                            If tv < jTemp Then
                                jTemp = tv
                            End If

                        End If

                    Next j
                    ' Mode 3 drops a vertex whose nearest later vertex lies farther than RadII.
                    ' The last vertex has no later vertex, so jTemp stays BIG and it is always
                    ' dropped.
                    If mode = 3 And jTemp > RadII Then
                        Vert(I).t = BIG
                        Delete += 1
                    End If
                Next I
                I = Nothing
                While I < Count
                    Dim Tell As Integer
                    Tell = (I / (Count)) * 100
                    If Tell > 100 Then Tell = 100

                    Teller.SendEvents(Tell, True)
                    If AbortProc Then
                        AbortProc = False
                        LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                        Exit Function
                    End If

                    I += 1
                    If Vert(I).t = BIG Then
                        For j = I To Count - 1
                            Vert(j) = Vert(j + 1)
                        Next
                        RemoveProperty(I)
                        Count -= 1
                        I -= 1
                    End If

                End While
                ' Vert is trimmed to Count only when something was dropped.
                If Delete > 0 Then
                    ReDim Preserve Vert(Count)

                    Reduce = Delete
                End If
                UpdateBounds()
                Teller.SendEvents(100, False)

        End Select

    End Function

    ''' <summary>
    ''' Removes the vertex at Index by shifting later vertices down, trims Vert to the new Count and
    ''' removes the matching property group. An Index above Count is ignored. Bx is not rebuilt, so
    ''' the extents still include the removed vertex until UpdateBounds runs.
    ''' </summary>
    Public Sub RemovePoint(ByRef Index As Integer)
        If Index > Count Then Exit Sub
        For i = Index To Count - 1
            Vert(i) = Vert(i + 1)
        Next
        Count -= 1
        ReDim Preserve Vert(Count)
        RemoveProperty(Index)

    End Sub
    ''' <summary>
    ''' Tests the segment (x1, y1)-(x2, y2) against this list's edges from 1 to Count - 1 in order
    ''' and stops at the NumberOfIntersection-th edge SEGMENT_INTERSECT reports. Unless CheckOnly is
    ''' set, LINE_INTERSECTION writes each crossing met into XI and YI, so they hold the last one
    ''' computed. Idx1 and Idx2 receive the edge where the loop stopped.
    ''' </summary>
    Public Function GetIntersectingPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef XI As Double, ByRef YI As Double, Optional ByRef CheckOnly As Boolean = False, Optional ByRef Idx1 As Integer = 0, Optional ByRef Idx2 As Integer = 0, Optional ByRef NumberOfIntersection As Integer = 1) As Boolean

        Dim I As Integer
        Dim x3 As Double
        Dim y3 As Double
        Dim x4 As Double
        Dim y4 As Double
        Dim pI As Boolean
        Dim SintNr As Integer

        For I = 1 To Count - 1
            x3 = Vert(I).x
            y3 = Vert(I).y
            x4 = Vert(I + 1).x
            y4 = Vert(I + 1).y
            pI = SEGMENT_INTERSECT(x1, y1, x2, y2, x3, y3, x4, y4)

            If CheckOnly Then

                If pI Then
                    SintNr += 1
                    If NumberOfIntersection = SintNr Then
                        Exit For
                    End If
                End If

            Else
                If pI Then

                    LINE_INTERSECTION(x1, y1, x2, y2, x3, y3, x4, y4, XI, YI)
                    SintNr += 1
                    If NumberOfIntersection = SintNr Then
                        Exit For
                    End If
                End If
            End If
        Next I
        ' Without an early exit the For counter ends one past its limit, so Idx1 = Count and Idx2
        ' = Count + 1; with Count = 5 and no crossing they are 5 and 6. The result is
        ' SEGMENT_INTERSECT's answer for the last edge tested.
        Idx1 = I
        Idx2 = I + 1
        GetIntersectingPoint = pI
    End Function
    ''' <summary>
    ''' Writes the vertices as DXF entities: with SaveMode 2 one LINE per consecutive pair on layer
    ''' LINES, otherwise one POINT per vertex on layer POINTS. mOpenMode 0 appends to the file and 1
    ''' replaces it. AddHeader writes a header from Bx with the three layer names, and AddEOF ends
    ''' the DXF before the file is closed.
    ''' </summary>
    Public Sub SaveToDXF(ByRef FileName As String, ByRef mOpenMode As Integer, ByRef SaveMode As Integer, ByRef AddHeader As Boolean, ByRef AddEOF As Boolean, Optional ByRef Color As Integer = 0)


        Dim FileNum As Integer
        FileNum = FreeFile()
        Select Case mOpenMode
            Case 0
                FileOpen(FileNum, FileName, OpenMode.Append)
            Case 1
                FileOpen(FileNum, FileName, OpenMode.Output)
        End Select
        If AddHeader Then
            Dim ln(3) As String

            ln(1) = "POINTS" : ln(2) = "TRIANGLES" : ln(3) = "LINES"
            WriteDXFHeader(FileNum, Bx.Min.x, Bx.Min.y, Bx.Min.z, Bx.Max.x, Bx.Max.y, Bx.Max.z, ln)
        End If
        Dim lColor As Integer
        ' Color is an Integer, so IsNothing is always False and lColor always takes Color; passing
        ' -1 writes entities without group 62.
        If Not IsNothing(Color) Then
            lColor = Color
        Else
            lColor = -1
        End If

        If SaveMode = 2 Then
            For I = 1 To Count - 1 Step 1

                ' Group 0 starts an entity and group 8 names its layer.
                PrintLine(FileNum, "0")
                PrintLine(FileNum, "LINE")          'Start line declaration
                PrintLine(FileNum, "8")
                PrintLine(FileNum, "LINES")
                If lColor <> -1 Then
                    'Set color
                    PrintLine(FileNum, "62")         ' WriteDXF: Set color, index 62:
                    PrintLine(FileNum, CStr(lColor)) ' Actual color index
                End If
                PrintLine(FileNum, "10")         ' Start point X coordinates (code 10)
                PrintLine(FileNum, ConvStr(Vert(I).x, Nothing)) ' as a string
                PrintLine(FileNum, "20")         ' Start point Y coordinates (code 20)
                PrintLine(FileNum, ConvStr(Vert(I).y, Nothing)) ' as a string
                PrintLine(FileNum, "30")         ' Start point Z coordinates (code 30)
                PrintLine(FileNum, ConvStr(Vert(I).z, Nothing)) ' as a string
                PrintLine(FileNum, "11")         ' End point X coordinates (code 11)
                PrintLine(FileNum, ConvStr(Vert(I + 1).x, Nothing)) ' as a string
                PrintLine(FileNum, "21")         ' End point Y coordinates (code 21)
                PrintLine(FileNum, ConvStr(Vert(I + 1).y, Nothing)) ' as a string
                PrintLine(FileNum, "31")         ' End point Z coordinates (code 31)
                PrintLine(FileNum, ConvStr(Vert(I + 1).z, Nothing)) ' as a string

            Next I
        Else
            For I = 1 To Count Step 1

                PrintLine(FileNum, "0")
                PrintLine(FileNum, "POINT")
                PrintLine(FileNum, "8")
                PrintLine(FileNum, "POINTS")
                If lColor <> -1 Then
                    'Set color
                    PrintLine(FileNum, "62")         ' WriteDXF: Set color, index 62:
                    PrintLine(FileNum, CStr(lColor)) ' Actual color index
                End If
                PrintLine(FileNum, "10")         ' Point X coordinates (code 10)
                PrintLine(FileNum, ConvStr(Vert(I).x, Nothing)) ' as a string
                PrintLine(FileNum, "20")         ' Point Y coordinates (code 20)
                PrintLine(FileNum, ConvStr(Vert(I).y, Nothing)) ' as a string
                PrintLine(FileNum, "30")         ' Point Z coordinates (code 30)
                PrintLine(FileNum, ConvStr(Vert(I).z, Nothing)) ' as a string

            Next I

        End If
        If AddEOF Then AddEOFToDXF(FileNum)
        FileClose(FileNum)

    End Sub
    ''' <summary>
    ''' Returns the index of the first vertex whose x and y lie within Tolerance of (X, Y), bounds
    ''' inclusive, or 0 if none. z is checked only when it is positive; zero or negative z matches
    ''' any height. Example: with Tolerance 0.001 and z = 5, a vertex at z = 5.0005 matches and one
    ''' at z = 5.01 does not.
    ''' </summary>
    Function FindPoint(ByRef X As Double, ByRef Y As Double, Optional ByRef Tolerance As Double = 0.001, Optional ByRef z As Double = 0) As Integer
        Dim SearchBox As DataProvider.Box3

        SearchBox.Min.x = X - Tolerance
        SearchBox.Min.y = Y - Tolerance

        SearchBox.Max.x = X + Tolerance
        SearchBox.Max.y = Y + Tolerance
        Dim TvX As Double, TvY As Double, TvZ As Double
        If z > 0 Then
            SearchBox.Min.z = z - Tolerance
            SearchBox.Max.z = z + Tolerance
        Else
            SearchBox.Min.z = -BIG
            SearchBox.Max.z = BIG
        End If
        For i = 1 To Count
            TvX = Vert(i).x
            TvY = Vert(i).y
            TvZ = Vert(i).z
            If TvX >= SearchBox.Min.x And TvX <= SearchBox.Max.x And TvY >= SearchBox.Min.y And TvY <= SearchBox.Max.y Then
                ' z compared with Nothing is a test against 0.
                If z = Nothing Then
                    FindPoint = i
                    Exit For
                Else
                    If TvZ >= SearchBox.Min.z And TvZ <= SearchBox.Max.z Then
                        FindPoint = i
                        Exit For
                    End If
                End If
            End If
        Next

    End Function


    ''' <summary>
    ''' Appends a vertex and widens Bx to include it. t is stored as given unless it is 0, in which
    ''' case the vertex gets its own index, so a t of 0 cannot be stored this way.
    ''' </summary>
    Public Sub AddVertex(ByRef X As Double, ByRef Y As Double, ByRef z As Double, Optional ByRef t As Double = 0)
        Try
            ' When IsDemo returns True, a list already holding 30 vertices refuses more:
            ' ecProtectionError is set and an exception is thrown before Count changes.
            If Count >= 30 Then
                If IsDemo() Then
                    LastErrorCode = Triangulator.cExitCodes.ecProtectionError
                    Throw New Exception("An exception has occurred, exit code: " + Me.LastErrorCode.ToString())
                End If
            End If


            Count += 1
            ' Capacity doubles when exceeded: the 11th vertex grows MaxCount from 10 to 20 and
            ' Vert to 21 slots. The second test covers a Vert released or sized exactly to Count
            ' by other methods, growing it back to MaxCount.
            If Count > MaxCount Then
                MaxCount *= 2
                ReDim Preserve Vert(MaxCount)
            ElseIf Vert Is Nothing OrElse Count > UBound(Vert) Then
                ReDim Preserve Vert(MaxCount)
            End If
            Vert(Count).x = X
            Vert(Count).y = Y
            Vert(Count).z = z
            If t <> 0 Then
                Vert(Count).t = t
            Else
                Vert(Count).t = Count
            End If
            Call AssignBox3D(Bx, Vert(Count))
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, with its stack trace restarting here.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Overwrites only the values passed; an index outside 1 to Count is ignored. For csHull,
    ''' csHole and tdPolygon, changing the first or last vertex copies it onto the other end, with t
    ''' set to that slot's index, so the ring stays closed. Bx is not rebuilt.
    ''' </summary>
    Public Sub ChangePoint(ByRef idx As Integer, Optional ByRef X As Object = Nothing, Optional ByRef Y As Object = Nothing, Optional ByRef z As Object = Nothing, Optional ByRef t As Object = Nothing)


        If idx > Count Or idx <= 0 Then Exit Sub
        If Not IsNothing(X) Then Vert(idx).x = CDbl(X)
        If Not IsNothing(Y) Then Vert(idx).y = CDbl(Y)
        If Not IsNothing(z) Then Vert(idx).z = CDbl(z)
        If Not IsNothing(t) Then Vert(idx).t = CDbl(t)
        If (Model = Triangulator.cEnumModel.csHull Or Model = Triangulator.cEnumModel.csHole Or Model = Triangulator.cEnumModel.tdPolygon) And (idx = 1 Or idx = Count) Then
            If idx = 1 Then
                Vert(Count) = Vert(1)
                Vert(Count).t = Count
            ElseIf idx = Count Then
                Vert(1) = Vert(Count)
                Vert(1).t = 1
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns the cached Bx as last kept by AddVertex or UpdateBounds.
    ''' </summary>
    Public Function GetExtents() As DataProvider.Box3
        Dim Ext As DataProvider.Box3
        Me.GetExtents(Ext.Min.x, Ext.Min.y, Ext.Min.z, Ext.Max.x, Ext.Max.y, Ext.Max.z)
        GetExtents = Ext

    End Function
    Public Sub GetExtents(ByRef xmin As Double, ByRef ymin As Double, ByRef zmin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef zmax As Double)
        xmin = Bx.Min.x
        ymin = Bx.Min.y
        zmin = Bx.Min.z
        xmax = Bx.Max.x
        ymax = Bx.Max.y
        zmax = Bx.Max.z

    End Sub

    ''' <summary>
    ''' Copies a vertex into the arguments; an index above Count or equal to 0 leaves them
    ''' untouched. t is a Double, so IsNothing is always False and t is always written.
    ''' </summary>
    Public Sub GetPoint(ByRef idx As Integer, ByRef X As Double, ByRef Y As Double, ByRef z As Double, Optional ByRef t As Double = 0)
        If idx > Count Or idx = Nothing Then Exit Sub
        X = Vert(idx).x
        Y = Vert(idx).y
        z = Vert(idx).z
        If Not IsNothing(t) Then
            t = Vert(idx).t
        End If

    End Sub

    ''' <summary>
    ''' Sum of 2D edge lengths between consecutive vertices. For csHull and csHole the edge from the
    ''' last vertex back to the first is added; tdPolygon and open models get no closing edge.
    ''' Example: a unit square of four vertices as csHull gives 3 + 1 = 4.
    ''' </summary>
    Public Function Length() As Double
        Dim vs As Integer
        Dim Ve As Integer
        Dim Le As Double
        For vs = 1 To Count - 1
            Ve = vs + 1
            Le += dist(Vert(vs).x, Vert(vs).y, Vert(Ve).x, Vert(Ve).y)
        Next vs
        If Model = Triangulator.cEnumModel.csHull Or Model = Triangulator.cEnumModel.csHole Then
            Le += dist(Vert(1).x, Vert(1).y, Vert(Count).x, Vert(Count).y)
        End If
        Length = Le

    End Function
    ''' <summary>
    ''' Same walk as Length, with distances measured in 3D including z.
    ''' </summary>
    Public Function Length3D() As Double
        Dim vs As Integer
        Dim Ve As Integer
        Dim Le As Double
        For vs = 1 To Count - 1
            Ve = vs + 1
            Le += dist3(Vert(vs).x, Vert(vs).y, Vert(vs).z, Vert(Ve).x, Vert(Ve).y, Vert(Ve).z)
        Next vs
        If Model = Triangulator.cEnumModel.csHull Or Model = Triangulator.cEnumModel.csHole Then
            Le += dist3(Vert(1).x, Vert(1).y, Vert(1).z, Vert(Count).x, Vert(Count).y, Vert(Count).z)
        End If
        Length3D = Le

    End Function

    ''' <summary>
    ''' Tests this list against pCon and returns the first problem found, or 0: 1 when vertices
    ''' coincide within 0.001 in x and y, 2 when segments cross, 3 when a vertex of this list lies
    ''' on a pCon segment away from its ends, 4 when a pCon vertex lies on a segment of this list
    ''' away from its ends, 5 when this list is points and some pCon vertices match none of them.
    ''' PointWithError gets the index in this list, or for 5 the count of unmatched vertices.
    ''' </summary>
    Public Function PointListRelations(ByRef pCon As PointList, Optional ByRef PointWithError As Integer = 0) As Integer

        Dim VT1 As DataProvider.Coord3
        Dim VT2 As DataProvider.Coord3
        Dim VI1 As DataProvider.Coord3
        Dim VI2 As DataProvider.Coord3

        Dim i1 As Integer
        Dim j1 As Integer

        Dim i As Integer
        Dim k As Integer
        Dim Nr As Integer
        Dim PatternToIgnore As Integer
        ' Each list's Model picks how its vertices pair up: 1 is a closed ring whose last vertex
        ' joins back to the first, 2 is loose points with no segments, 3 is an open line whose
        ' last vertex starts no segment.
        Select Case pCon.Model
            Case Triangulator.cEnumModel.tdPolygon, Triangulator.cEnumModel.csHull, Triangulator.cEnumModel.csHole
                PatternToIgnore = 1
            Case Triangulator.cEnumModel.tdPoint
                PatternToIgnore = 2
            Case Else
                PatternToIgnore = 3
        End Select
        Dim PatternOfVert As Integer
        Select Case Model
            Case Triangulator.cEnumModel.tdPolygon, Triangulator.cEnumModel.csHull, Triangulator.cEnumModel.csHole
                PatternOfVert = 1
            Case Triangulator.cEnumModel.tdPoint
                PatternOfVert = 2
            Case Else
                PatternOfVert = 3

        End Select
        k = pCon.Count
        For i = 1 To k
            j1 = i + 1
            ' At pCon's last vertex a ring pairs with vertex 1 and an open line stops; loose
            ' points go on, since they need no second vertex.
            If i = k And PatternToIgnore <> 2 Then
                If PatternToIgnore = 1 Then
                    j1 = 1
                Else
                    Exit For
                End If
            End If


            pCon.GetPoint(i, VT1.x, VT1.y, VT1.z)
            If PatternToIgnore <> 2 Then
                pCon.GetPoint(j1, VT2.x, VT2.y, VT2.z)
            End If
            Dim SharedPoint As Boolean = False

            ' j1 is reused for this list's second vertex; pCon's pair was already read into VT1
            ' and VT2.
            For i1 = 1 To Count
                j1 = i1 + 1
                If i1 = Count And PatternOfVert <> 2 Then
                    If PatternOfVert = 1 Then
                        j1 = 1
                    Else
                        Exit For
                    End If
                End If

                VI1 = Vert(i1)
                If PatternOfVert <> 2 Then
                    VI2 = Vert(j1)
                End If
                'look for endpoint relations
                If PatternOfVert <> 2 AndAlso Math.Abs(VT1.x - VI1.x) < 0.001 And Math.Abs(VT1.y - VI1.y) < 0.001 Then
                    'points are too close
                    PointWithError = i1
                    PointListRelations = 1
                    Exit Function
                End If
                If PatternToIgnore <> 2 AndAlso Math.Abs(VT2.x - VI1.x) < 0.001 And Math.Abs(VT2.y - VI1.y) < 0.001 Then
                    'points are too close
                    PointWithError = i1
                    PointListRelations = 1
                    Exit Function
                End If
                'compare lines
                If PatternOfVert <> 2 AndAlso Math.Abs(VT1.x - VI2.x) < 0.001 And Math.Abs(VT1.y - VI2.y) < 0.001 Then
                    'points are too close
                    PointWithError = i1
                    PointListRelations = 1
                    Exit Function
                End If
                If PatternToIgnore <> 2 AndAlso PatternOfVert <> 2 AndAlso Math.Abs(VT2.x - VI2.x) < 0.001 And Math.Abs(VT2.y - VI2.y) < 0.001 Then
                    'points are too close
                    PointWithError = i1
                    PointListRelations = 1
                    Exit Function
                End If
                'Check for intersection

                If PatternToIgnore <> 2 AndAlso PatternOfVert <> 2 AndAlso SEGMENT_INTERSECT(VT1.x, VT1.y, VT2.x, VT2.y, VI1.x, VI1.y, VI2.x, VI2.y) Then
                    PointWithError = i1
                    PointListRelations = 2
                    Exit Function
                End If
                'check if point is on line
                If PatternToIgnore <> 2 AndAlso PntOnLine(VT1.x, VT1.y, VT2.x, VT2.y, VI1.x, VI1.y) = 2 Then

                    If Not Equal(VT1, VI1, False) And Not Equal(VT2, VI1, False) Then
                        PointWithError = i1
                        PointListRelations = 3
                        Exit Function

                    End If
                End If
                If PatternToIgnore <> 2 AndAlso PatternOfVert <> 2 AndAlso PntOnLine(VT1.x, VT1.y, VT2.x, VT2.y, VI2.x, VI2.y) = 2 Then
                    If Not Equal(VT1, VI2, False) And Not Equal(VT2, VI2, False) Then
                        PointWithError = i1
                        PointListRelations = 3
                        Exit Function

                    End If
                End If

                If PatternOfVert <> 2 AndAlso PntOnLine(VI1.x, VI1.y, VI2.x, VI2.y, VT1.x, VT1.y) = 2 Then
                    If Not Equal(VT1, VI1, False) And Not Equal(VT1, VI2, False) Then
                        PointWithError = i1
                        PointListRelations = 4
                        Exit Function

                    End If
                End If
                If PatternToIgnore <> 2 AndAlso PatternOfVert <> 2 AndAlso PntOnLine(VI1.x, VI1.y, VI2.x, VI2.y, VT2.x, VT2.y) = 2 Then
                    If Not Equal(VT2, VI1, False) And Not Equal(VT2, VI1, False) Then
                        PointWithError = i1
                        PointListRelations = 4
                        Exit Function

                    End If
                End If
                ' For loose points, records whether any of this list's points equals the current
                ' pCon vertex; each pCon vertex with no such match adds one to Nr.
                If PatternOfVert = 2 AndAlso PatternToIgnore <> 2 AndAlso Not SharedPoint Then
                    SharedPoint = Equal(VT1, VI1, False)
                End If
            Next


            If PatternOfVert = 2 AndAlso PatternToIgnore <> 2 AndAlso Not SharedPoint Then
                Nr += 1
            End If
        Next i

        If PatternOfVert = 2 AndAlso PatternToIgnore <> 2 AndAlso Nr > 0 Then

            PointWithError = Nr
            PointListRelations = 5
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Writes ngrp, ncpr, grp and cProp in that order to a binary file; ReadProperties reads them
    ''' back in the same order, so the two must change together.
    ''' </summary>
    Public Sub WriteProperties(ByRef File As String)
        Dim Nf As Integer
        Nf = FreeFile()
        FileOpen(Nf, File, OpenMode.Binary)
        FilePut(Nf, ngrp)
        FilePut(Nf, ncpr)
        FilePut(Nf, grp)
        FilePut(Nf, cProp)

        FileClose(Nf)
    End Sub

    Public Sub ReadProperties(ByRef File As String)
        Dim Nf As Integer
        Nf = FreeFile()
        FileOpen(Nf, File, OpenMode.Binary)
        FileGet(Nf, ngrp)
        FileGet(Nf, ncpr)
        ' FileGet fills an array to its current size, so each array is sized from the count just
        ' read before it is filled.
        ReDim grp(ngrp)
        ReDim cProp(ncpr)

        FileGet(Nf, grp)
        FileGet(Nf, cProp)

        FileClose(Nf)
    End Sub

    ''' <summary>
    ''' Defaults a new list to the point model and sets Bx from InitBox3D.
    ''' </summary>
    Private Sub Init()
        Model = Triangulator.cEnumModel.tdPoint
        Bx = InitBox3D()

    End Sub

    Public Sub New()
        MyBase.New()
        Init()
        ' Each instance gets its own GUID string.
        GUID = System.Guid.NewGuid.ToString

    End Sub
End Class
