' Builds Voronoi cells from the triangles of the mesh, and fits a B-spline surface over a regular
' grid from a grid of control knots. VoronoiDiagram finds the circumcentre of each triangle and
' pairs edges that two triangles share. It joins the centres of neighbouring triangles around each
' interior point into a closed ring. cCubicSurface needs its calls in this order: SetGridSize,
' then CellSize and nSPLKnots, then Init, then SetKnot for the heights, then SPlineSurface, and
' last GetNode to read the result. Init sizes both the node table and the knot grid that
' SPlineSurface later reads.
Option Strict Off
Option Explicit On
Imports DirectCadDataProvider.DataProvider

Partial Public Class TriangleMesh
    Implements IDisposable

    ''' <summary>
    ''' The array fields below are sized from these counts. Instance initializers run in declaration
    ''' order, so the counts must stay declared above the arrays.
    ''' </summary>
    Private MaxPoints As Integer = 150 'max punti in ingresso
    Private MaxTri As Integer = 150 'max punti in uscita
    Dim Vert(MaxPoints) As Coord3
    Private Tr(MaxTri) As Triangolo

    Private MaxRR As Integer = 150
    Private MaxLL As Integer = 150
    Private MaxCC As Integer = 150

    Private LL(MaxLL) As linee
    Private RR(MaxRR) As Rami
    Private cc(MaxCC) As Catena

    Private tri As Coord3() = New Coord3(2) {}
    Private Bez As XY() = New XY(2) {}

    Public Overloads Function VoronoiDiagram(Optional ByRef ReturnAs As Triangulator.cEnumModel = Triangulator.cEnumModel.tdPolygon) As Collection
        Dim i, x, j, k, m, PointFrom, PointTo As Integer
        Dim c1 As Coord3
        Dim pFrom, pTo As Coord3
        Dim p(2) As Coord3
        Dim Centr() As Coord3
        Dim mLine() As rkMLine
        Dim mLineCount As Integer
        Dim Vo() As rVor
        Dim VCount As Integer
        Dim pT() As RPointTree

        Dim cbvp As Collection
        cbvp = New Collection

        Dim PL As New PointList
        ' Each triangle gives three directed edges, so indices 1 to 3 * TriangleCount fit in Vo.
        ' pT is indexed by a vertex's T value, which must lie between 0 and PointCount.
        ReDim Vo(Me.TriangleCount * 3)
        ReDim pT(Me.PointCount)
        Dim CenNCount As Integer

        Dim ax, ay, bx1, by, cx, cy, ox, oy, TwiceArea As Double

        'calcolo centro circoscritto
        For i = 1 To Me.TriangleCount
            p(0) = Tr(i).A
            p(1) = Tr(i).b
            p(2) = Tr(i).C
            ' These are differences of coordinates and of squared coordinates between consecutive
            ' corners. The centre solves the two perpendicular-bisector equations by Cramer's
            ' rule.
            ax = p(0).X - p(1).X
            ay = p(0).Y - p(1).Y
            bx1 = p(1).X - p(2).X
            by = p(1).Y - p(2).Y
            cx = p(0).X * p(0).X - p(1).X * p(1).X
            cy = p(0).Y * p(0).Y - p(1).Y * p(1).Y
            ox = p(1).X * p(1).X - p(2).X * p(2).X
            oy = p(1).Y * p(1).Y - p(2).Y * p(2).Y
            ' For example, (0,0), (2,0), (0,2) gives TwiceArea = 8 and centre (1,1).
            TwiceArea = 2 * (ax * by - ay * bx1)
            ' A zero TwiceArea means the points are collinear, so the division is skipped.
            If TwiceArea Then
                c1.X = (by * (cx + cy) - ay * (ox + oy)) / TwiceArea
                c1.Y = (ax * (ox + oy) - bx1 * (cx + cy)) / TwiceArea
            End If

            ' CenNCount rises once per triangle, so Centr(n) is the centre of triangle n and its T
            ' holds n. Later lookups through Centr(Vo(k).TriIdx) rely on this.
            CenNCount += 1
            ReDim Preserve Centr(CenNCount)
            Centr(CenNCount) = c1
            Centr(CenNCount).T = i

            ' The edges A to b, b to C and C to A go into Vo with their triangle. Each edge's Vo
            ' index is appended to pT for its start point, so pT(p) lists one outgoing edge for
            ' every triangle that has p as a corner.
            PointFrom = Tr(i).A.T
            PointTo = Tr(i).b.T
            VCount += 1
            Vo(VCount).A = PointFrom
            Vo(VCount).b = PointTo
            Vo(VCount).TriIdx = i
            pT(PointFrom).n = pT(PointFrom).n + 1
            ReDim Preserve pT(PointFrom).idx(pT(PointFrom).n)
            pT(PointFrom).idx(pT(PointFrom).n).X = VCount

            PointFrom = Tr(i).b.T
            PointTo = Tr(i).C.T
            VCount += 1
            Vo(VCount).A = PointFrom
            Vo(VCount).b = PointTo
            Vo(VCount).TriIdx = i
            pT(PointFrom).n = pT(PointFrom).n + 1
            ReDim Preserve pT(PointFrom).idx(pT(PointFrom).n)
            pT(PointFrom).idx(pT(PointFrom).n).X = VCount

            PointFrom = Tr(i).C.T
            PointTo = Tr(i).A.T
            VCount += 1
            Vo(VCount).A = PointFrom
            Vo(VCount).b = PointTo
            Vo(VCount).TriIdx = i
            pT(PointFrom).n = pT(PointFrom).n + 1
            ReDim Preserve pT(PointFrom).idx(pT(PointFrom).n)
            pT(PointFrom).idx(pT(PointFrom).n).X = VCount

        Next
        ' In point mode one PointList is returned, holding the centres in triangle order, each
        ' tagged with its triangle index.
        If ReturnAs = Triangulator.cEnumModel.tdPoint Then
            PL = New PointList
            PL.Model = ReturnAs
            'Keep same order
            For i = 1 To CenNCount
                c1 = Centr(i)
                PL.AddVertex(c1.X, c1.Y, c1.Z, c1.T)
            Next
            cbvp.Add(PL)
            'qui il collection NON va distrutto
            VoronoiDiagram = cbvp
            cbvp = Nothing
            PL = Nothing
            Erase Centr, pT, Vo
        Else

            'Find Adjacent triangles
            For i = 1 To VCount
                ' Two edges match in either direction when they join the same pair of point
                ' indices in different triangles. Both then store the other's triangle in eShared
                ' and are marked Done, so an edge pairs at most once. The scan is quadratic in the
                ' edge count.
                If Not (Vo(i).Done) Then
                    For x = 1 To VCount
                        If Not Vo(x).Done Then
                            If Vo(x).TriIdx <> Vo(i).TriIdx Then
                                If (Vo(x).A = Vo(i).A And Vo(x).b = Vo(i).b) Or (Vo(x).A = Vo(i).b And Vo(x).b = Vo(i).A) Then
                                    Vo(i).eShared = Vo(x).TriIdx
                                    Vo(x).eShared = Vo(i).TriIdx
                                    Vo(i).Done = True
                                    Vo(x).Done = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

            Next
            ' Each point gets one candidate cell. Its segments run from the centre of the triangle
            ' holding an outgoing edge to the centre of the triangle across that edge.
            For i = 1 To Me.PointCount

                'Find all the triangles vertices
                mLine = Nothing
                mLineCount = 0
                For j = 1 To pT(i).n
                    k = pT(i).idx(j).X
                    ' eShared stays 0 for boundary edges. Triangles are numbered from 1, so 0
                    ' never names a neighbour and these edges give no Voronoi segment. A point
                    ' with such an edge lies on the boundary, and its open cell gives no polygon.
                    If Vo(k).eShared > 0 Then
                        mLineCount = mLineCount + 1
                        ReDim Preserve mLine(mLineCount)
                        mLine(mLineCount).v1 = Centr(Vo(k).TriIdx)
                        mLine(mLineCount).v2 = Centr(Vo(k).eShared)
                    End If
                Next

                'ordina ed isola i poligoni
                If mLineCount > 1 And mLineCount = pT(i).n Then
                    ' A ring is built only when there is more than one segment and every edge
                    ' leaving the point has a neighbour. PL.Tag keeps the point index.
                    PL = New PointList
                    PL.Model = ReturnAs
                    PL.Tag = i
                    j = 1
                    ' Segments are chained starting from segment 1, each time following the unused
                    ' segment whose start matches the current end. For example, with segments A-B,
                    ' C-A and B-C, the vertices added are A, B, C. The loop stops when no unused
                    ' segment starts at the current end.
                    Do
                        m = 0
                        pFrom = mLine(j).v1
                        pTo = mLine(j).v2
                        'Remove items one by one
                        mLine(j).v2.X = BIG
                        PL.AddVertex(pFrom.X, pFrom.Y, pFrom.Z, 0)
                        For k = 1 To mLineCount
                            'tollerance applied
                            If mLine(k).v2.X <> BIG Then
                                If ComparePoint(pTo, mLine(k).v1) Then
                                    j = k
                                    m = 1
                                    Exit For
                                End If
                            End If
                        Next
                    Loop Until m = 0
                    ' The final end is added to close the ring. In the example above it is A
                    ' again, so the first vertex repeats at the end.
                    PL.AddVertex(pTo.X, pTo.Y, pTo.Z, 0)
                    cbvp.Add(PL)
                End If

            Next

            ' The collection holds one PointList per finished ring. It is empty when no point
            ' passes the test above.
            VoronoiDiagram = cbvp
            'qui il collection non va distrutto
            cbvp = Nothing
            PL = Nothing
            Erase Centr, pT, Vo

        End If

    End Function

    ''' <summary>
    ''' The constructor calls this to reset defaults: an empty Levels collection, triangle-mesh
    ''' model, plain curve mode, a new GUID and an initial bounding box.
    ''' </summary>
    Private Sub Init()
        Levels = New Collection()
        Model = Triangulator.cEnumModel.tdTriangleMesh
        CurveMode = clCurveMode.CL_PLAIN
        GUID = System.Guid.NewGuid().ToString()
        Bx = InitBox3D()
    End Sub

    Public Sub New()
        MyBase.New()
        Init()
    End Sub

    Public Sub GetTriangleExtents(ByRef Index As Integer, ByRef xmin As Double, ByRef ymin As Double,
                                  ByRef zmin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef zmax As Double)
        ' An index of 0 or one above TriangleCount returns at once and leaves the six outputs as
        ' the caller passed them.
        If (Index = 0) Or (Index > TriangleCount) Then Exit Sub
        Dim TriBox As Box3
        ' The box starts from InitBox3D, and each of the three corners is applied to it. Min and
        ' Max then give the extents of the triangle.
        TriBox = InitBox3D()
        AssignBox3D(TriBox, Tr(Index).A)
        AssignBox3D(TriBox, Tr(Index).b)
        AssignBox3D(TriBox, Tr(Index).C)
        xmin = TriBox.Min.X
        ymin = TriBox.Min.Y
        zmin = TriBox.Min.Z
        xmax = TriBox.Max.X
        ymax = TriBox.Max.Y
        zmax = TriBox.Max.Z
    End Sub

    Public Enum clCurveMode
        CL_PLAIN = 1
        CL_BSPLINE = 2
        swConvex = 3
    End Enum

End Class

''' <summary>
''' Init must run after SetGridSize and after CellSize and nSPLKnots are set. It builds Table and
''' kCT, which SPlineSurface reads and overwrites.
''' </summary>
Friend Class cCubicSurface
    'this class implements a global regularisation of input coords
    Inherits Triangulator
    Private cMax As Coord3
    Private cMin As Coord3
    Public mx As Integer
    Public my_Renamed As Integer
    Private Structure Mesh
        Dim Col() As Coord3
    End Structure
    Private Table() As Mesh
    Public CellSize As Double
    Private vertices(16) As Coord3
    Private SPS_NI As Integer
    Private SPS_NJ As Integer
    Private SPS_RESOLUTIONI As Integer
    Private SPS_RESOLUTIONJ As Integer
    ''' <summary>
    ''' nSPLKnots is the requested knot count. KnotsCount is the count Init actually creates, which
    ''' can be higher.
    ''' </summary>
    Public nSPLKnots, KnotsCount As Integer
    Private kCT() As Coord3
    Public LastErrorCode As Integer

    ''' <summary>
    ''' The index is 1-based and valid from 1 to KnotsCount once Init has run.
    ''' </summary>
    Public Sub GetKnot(ByRef i As Integer, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        X = kCT(i).X
        y = kCT(i).y
        z = kCT(i).z
    End Sub

    Public Sub SetKnot(ByRef i As Integer, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        kCT(i).X = X
        kCT(i).y = y
        kCT(i).z = z
    End Sub

    ''' <summary>
    ''' Cox-de Boor recursion, where t is the order rather than the degree, so t = 3 gives a
    ''' quadratic basis. A term whose knot span has zero width is dropped instead of divided.
    ''' </summary>
    Private Function SPLineBlend(ByRef k As Integer, ByRef t As Integer, ByRef u() As Integer, ByRef v As Double) As Double
        'k=knot value
        'T=degree of basis function
        'u=knot vector, v=parameter, N(v)=blending function
        Dim blend As Double
        If t = 1 Then
            ' The interval is half-open, so at v equal to the last knot every order-1 basis is 0.
            ' Because of this, SPlineSurface evaluates the far edges separately.
            If (u(k) <= v) And (v < u(k + 1)) Then blend = 1 Else blend = 0
        Else
            If (u(k + t - 1) = u(k)) And (u(k + t) = u(k + 1)) Then
                blend = 0
            ElseIf u(k + t - 1) = u(k) Then
                blend = ((u(k + t) - v) / (u(k + t) - u(k + 1))) * SPLineBlend(k + 1, t - 1, u, v)
            ElseIf u(k + t) = u(k + 1) Then
                blend = ((v - u(k)) / (u(k + t - 1) - u(k))) * SPLineBlend(k, t - 1, u, v)
            Else
                blend = ((v - u(k)) / (u(k + t - 1) - u(k))) * SPLineBlend(k, t - 1, u, v) + ((u(k + t) - v) / (u(k + t) - u(k + 1))) * SPLineBlend(k + 1, t - 1, u, v)
            End If

        End If
        SPLineBlend = blend
    End Function

    ''' <summary>
    ''' The vector is clamped, with t zeros at the start and the end value repeated. For example, n
    ''' = 4 and t = 3 give 0,0,0,1,2,3,3,3.
    ''' </summary>
    Private Sub SpLineKnots(ByRef u() As Integer, ByRef n As Integer, ByRef t As Integer)

        Dim j As Integer
        'List the n+t+1 elements of knot vector u
        For j = 0 To n + t
            If j < t Then
                u(j) = 0
            ElseIf j <= n Then
                u(j) = j - t + 1
            ElseIf j > n Then
                u(j) = n - t + 2
            End If
        Next j

    End Sub

    Public Sub SPlineSurface(ByRef Base As Double)
        'Compute a Bspline surface from a polyhedral mesh
        Dim i, j, indx, ni, nj, Resolutionx, Resolutiony As Integer
        Dim ks, kt As Integer
        Dim xv, yv As Double
        Dim P(,) As Coord3
        Dim S(,) As Coord3
        Dim xI, yI, bI, bJ As Double
        Dim ti, tj As Integer

        ni = SPS_NI
        nj = SPS_NJ
        Resolutionx = SPS_RESOLUTIONI
        Resolutiony = SPS_RESOLUTIONJ

        ' P holds the knots as an (ni+1) by (nj+1) grid. Each knot vector needs n + t + 1 entries,
        ' at most n + 4, which qq and vv provide.
        ReDim P(ni + 1, nj + 1)
        Dim qq(ni + 3 + 1), vv(nj + 3 + 1) As Integer
        ReDim S(Resolutionx, Resolutiony)
        LastErrorCode = cExitCodes.ecNoErrors

        indx = 0
        ' P(i, j) takes the knot in row i and column j. This matches the order in which Init fills
        ' kCT, rows outer and columns inner.
        For i = 0 To ni 'increasing I (X)
            For j = 0 To nj
                indx = indx + 1
                P(i, j) = kCT(indx)
            Next j
        Next i
        ' The basis is quadratic (order 3) where there are three knots or more a way; a way with
        ' two knots takes order 2, a straight blend, as order 3 would give it an all-zero basis.
        ti = Math.Min(3, ni + 1)
        tj = Math.Min(3, nj + 1)
        ' The parameter runs from 0 to the last knot, ni - ti + 2, in Resolution - 1 steps. For
        ' example, ni = 4 and Resolutionx = 7 give a step of 0.5. A resolution below 2 divides
        ' by zero.
        xI = (ni - ti + 2) / (Resolutionx - 1)
        yI = (nj - tj + 2) / (Resolutiony - 1)

        'knot vectors for quadratic basis functions
        SpLineKnots(qq, ni, ti)
        SpLineKnots(vv, nj, tj)

        ' After each progress report, a pending abort is cleared, recorded in LastErrorCode, and
        ' the method returns. Table is written only at the end, so it stays unchanged.
        Teller.SendEvents(1, True)
        If AbortProc Then
            AbortProc = False : LastErrorCode = cExitCodes.ecInterruptByUser
            Exit Sub
        End If

        xv = 0

        'Calculate polynomial coefficients
        For ks = 0 To Resolutionx - 2
            yv = 0
            For kt = 0 To Resolutiony - 2
                S(ks, kt).X = 0
                S(ks, kt).y = 0
                S(ks, kt).z = 0
                For i = 0 To ni
                    For j = 0 To nj
                        bI = SPLineBlend(i, ti, qq, xv)
                        bJ = SPLineBlend(j, tj, vv, yv)
                        S(ks, kt).X = S(ks, kt).X + (P(i, j).X * bI * bJ)
                        S(ks, kt).y = S(ks, kt).y + (P(i, j).y * bI * bJ)
                        S(ks, kt).z = S(ks, kt).z + (P(i, j).z * bI * bJ)
                    Next j
                Next i
                yv = yv + yI
            Next kt
            xv = xv + xI
        Next ks
        Teller.SendEvents(25, True)
        If AbortProc Then
            AbortProc = False : LastErrorCode = cExitCodes.ecInterruptByUser
            Exit Sub
        End If

        xv = 0
        ' On the last column the j parameter is at its end. A clamped B-spline there reduces to a
        ' curve over the last knot column, so only the i basis is applied, to P(i, nj).
        For ks = 0 To Resolutionx - 2

            S(ks, Resolutiony - 1).X = 0
            S(ks, Resolutiony - 1).y = 0
            S(ks, Resolutiony - 1).z = 0
            For i = 0 To ni
                bI = SPLineBlend(i, ti, qq, xv)
                S(ks, Resolutiony - 1).X = S(ks, Resolutiony - 1).X + P(i, nj).X * bI
                S(ks, Resolutiony - 1).y = S(ks, Resolutiony - 1).y + P(i, nj).y * bI
                S(ks, Resolutiony - 1).z = S(ks, Resolutiony - 1).z + P(i, nj).z * bI
            Next i
            xv = xv + xI
        Next ks
        ' After the loop ks equals Resolutionx - 1, so this sets the far corner to the last knot.
        S(ks, Resolutiony - 1) = P(ni, nj)

        'surface bottom
        yv = 0
        Teller.SendEvents(50, True)
        If AbortProc Then
            AbortProc = False : LastErrorCode = cExitCodes.ecInterruptByUser
            Exit Sub
        End If
        ' The last row mirrors the last column: only the j basis is applied, to the last knot row
        ' P(ni, j). Afterwards kt again indexes the same corner.
        For kt = 0 To Resolutiony - 2
            S(Resolutionx - 1, kt).X = 0
            S(Resolutionx - 1, kt).y = 0
            S(Resolutionx - 1, kt).z = 0
            For j = 0 To nj
                bJ = SPLineBlend(j, tj, vv, yv)
                S(Resolutionx - 1, kt).X = S(Resolutionx - 1, kt).X + P(ni, j).X * bJ
                S(Resolutionx - 1, kt).y = S(Resolutionx - 1, kt).y + P(ni, j).y * bJ
                S(Resolutionx - 1, kt).z = S(Resolutionx - 1, kt).z + P(ni, j).z * bJ
            Next j
            yv = yv + yI
        Next kt
        S(Resolutionx - 1, kt) = P(ni, nj)
        '75=check
        Teller.SendEvents(75, True)
        If AbortProc Then
            AbortProc = False : LastErrorCode = cExitCodes.ecInterruptByUser
            Exit Sub
        End If
        ' Surface points replace the X, Y and Z of every node. S is 0-based and Table is 1-based,
        ' with rows running along i.
        For ks = 0 To Resolutionx - 1
            For kt = 0 To Resolutiony - 1
                Table(ks + 1).Col(kt + 1) = S(ks, kt)
            Next kt
        Next ks

        '100
        Teller.SendEvents(100, False)

    End Sub

    ''' <summary>
    ''' The node is read from row y and column X, both 1-based, after SPlineSurface has filled the
    ''' table.
    ''' </summary>
    Public Sub GetNode(ByRef X As Integer, ByRef y As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z As Double)
        x1 = Table(y).Col(X).X
        y1 = Table(y).Col(X).y
        z = Table(y).Col(X).z
    End Sub

    ''' <summary>
    ''' Only X and Y are returned, measured from the grid minimum and converted to Single.
    ''' </summary>
    Public Sub GetOriginalNode(ByRef X As Integer, ByRef y As Integer, ByRef x1 As Single, ByRef y1 As Single)
        x1 = CSng(Table(y).Col(X).X - cMin.X)
        y1 = CSng(Table(y).Col(X).y - cMin.y)
    End Sub

    ''' <summary>
    ''' Node counts use the floor of extent over CellSize plus one. For example, a width of 10 with
    ''' CellSize 3 gives 4 columns at offsets 0, 3, 6 and 9, so the last node falls short of the
    ''' maximum. Each node starts with Z at 0.
    ''' </summary>
    Public Sub Init()

        Dim fXCellCount, fYCellCount As Single
        Dim dimX, dimy As Single
        Dim i, j As Integer
        Dim nColsCount, nRowsCount As Integer
        Dim colDim, RowDim As Single
        Dim fx, fy As Double

        dimX = CSng(cMax.X - cMin.X) 'scan is in x direction
        dimy = CSng(cMax.y - cMin.y)
        'calculate table dimensions
        fXCellCount = CSng(Int(dimX / CellSize))
        fYCellCount = CSng(Int(dimy / CellSize))

        my_Renamed = CInt(fYCellCount + 1)
        mx = CInt(fXCellCount + 1)

        ReDim Table(my_Renamed)
        For j = 1 To my_Renamed
            ReDim Table(j).Col(mx)
        Next j

        For j = 1 To my_Renamed
            For i = 1 To mx
                Table(j).Col(i).X = cMin.X + CellSize * (i - 1)
                Table(j).Col(i).y = cMin.y + CellSize * (j - 1)
                Table(j).Col(i).z = 0
            Next
        Next
        fx = cMin.X + dimX * 0.5 'average point for kT
        fy = cMin.y + dimy * 0.5
        'recalcolate KT
        nColsCount = CInt(Int(Math.Sqrt(nSPLKnots)))
        nRowsCount = CInt(Int(Math.Sqrt(nSPLKnots)))
        If (nColsCount * nRowsCount) < nSPLKnots Then
            nRowsCount = nRowsCount + (nSPLKnots - (nColsCount * nRowsCount))
        End If
        colDim = CSng(dimX / (nColsCount - 1))
        RowDim = CSng(dimy / (nRowsCount - 1))
        KnotsCount = 0
        For j = 1 To nRowsCount
            For i = 1 To nColsCount
                KnotsCount = KnotsCount + 1
                ' ReDim Preserve keeps Z values already stored in kCT. A newly added knot starts
                ' at Z 0 until SetKnot gives it one.
                ReDim Preserve kCT(KnotsCount)
                kCT(KnotsCount).X = cMin.X + colDim * (i - 1)
                kCT(KnotsCount).y = cMin.y + RowDim * (j - 1)
            Next
        Next
        ' Knot rows run along i and columns along j. The surface resolution equals the table's row
        ' and column counts, so every node receives one surface point.
        SPS_NI = nRowsCount - 1
        SPS_NJ = nColsCount - 1
        SPS_RESOLUTIONI = my_Renamed
        SPS_RESOLUTIONJ = mx
    End Sub

    ''' <summary>
    ''' The bounds set here are used by Init for grid extents and by GetOriginalNode for offsets. Z
    ''' is stored but not used by this class.
    ''' </summary>
    Public Sub SetGridSize(ByRef xmin As Double, ByRef ymin As Double, ByRef zmin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef zmax As Double)
        cMin.X = xmin
        cMin.y = ymin
        cMin.z = zmin
        cMax.X = xmax
        cMax.y = ymax
        cMax.z = zmax
    End Sub

End Class
