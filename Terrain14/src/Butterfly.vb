''' <summary>
''' Subdivides a triangle mesh with the butterfly scheme, either splitting every edge or only edges
''' whose butterfly point bends away from the straight midpoint. LinkTri or RemoveDup fill the
''' shared vertex array Vert and merge close points through a grid of cells; SetVerticies loads Vert
''' as it is. DoButterfly reads each triangle's vertex indices from the t field of its points, so
''' those indices must refer to Vert. It builds the corner table vCorners, runs SubDivide nSub times
''' and writes the result back to MarchingCubeGeneration.Triangles. Each pass runs mFindO, then a
''' midpoint finder, then a triangle builder, because the stencil reads opposite links and the
''' builder reads midpoints. Slot 0 of vCorners and Vert holds no vertex, so a link of 0 means none.
''' </summary>
Module Butterfly
    ''' <summary>
    ''' One corner of a triangle in the corner table. The edge opposite a corner runs between its n
    ''' and P vertices; m is the vertex placed on that edge and divide marks it for adaptive
    ''' splitting. L is the corner across the edge from this vertex to the next one, and R is the
    ''' corner across the edge from the previous vertex to this one.
    ''' </summary>
    Public Structure wLink
        Dim v As Integer            'Vertex index
        Dim P As Integer            'previous index
        Dim n As Integer            'next index
        Dim o As Integer            'opposite index
        Dim m As Integer            'midpoint index
        Dim L As Integer            'index of left vertex
        Dim R As Integer            'index of right vertex
        Dim f As Boolean            'temp flag
        Dim oriented As Boolean     'orientate flag
        Dim divide As Boolean       'subdivide flag
    End Structure
    Private Structure rl
        Dim i As Integer            'vertex index
        Dim ci As Integer           'triangle index
    End Structure
    Private Structure crAdj
        Dim n() As rl               'list of neighbour corner
        Dim P() As rl               'list of previous corner
        Dim nn As Integer           'num next
        Dim np As Integer           'num previous
    End Structure
    ''' <summary>
    ''' The corner table, 1-based. Slot 0 is never given a vertex, so reading through a missing link
    ''' (o, L or R of 0) yields vertex 0.
    ''' </summary>
    Private vCorners() As wLink
    Private vCornersCount As Integer
    ''' <summary>
    ''' Shared vertex coordinates, 1-based with nv entries. Midpoints are appended, so the indices
    ''' corners already hold stay valid from pass to pass.
    ''' </summary>
    Private Vert() As DirectCadDataProvider.DataProvider.Coord3
    Private nv As Integer

    ''' <summary>
    ''' One cell of a uniform QT_CELLS by QT_CELLS grid over the bounding box of the points;
    ''' idx(1..ni) lists the Vert indices stored in the cell.
    ''' </summary>
    Public Structure QuadTree
        Dim Bx As DirectCadDataProvider.DataProvider.Box3
        Dim idx() As Integer
        Dim ni As Integer
    End Structure
    Public QT(,) As QuadTree
    ''' <summary>
    ''' Cell size per axis, set by InitQuadTree and used by AddQuadVertex to find the cell of a
    ''' point.
    ''' </summary>
    Private qWidth As Double
    Private qHeight As Double

    Public Const QT_CELLS As Short = 100

    ''' <summary>
    ''' Splits the box into QT_CELLS equal strips on each axis and stores the box of each cell at
    ''' QT(i+1, j+1). ReDim gives bounds 0..QT_CELLS and drops every earlier cell list, so it must
    ''' run before AddQuadVertex for each new point set. Example: X from 0 to 50 gives qWidth 0.5,
    ''' and i = 3 spans 1.5 to 2.0.
    ''' </summary>
    Public Sub InitQuadTree(ByRef Bx As DirectCadDataProvider.DataProvider.Box3)

        qWidth = (Bx.Max.X - Bx.Min.X) / QT_CELLS
        qHeight = (Bx.Max.Y - Bx.Min.Y) / QT_CELLS
        ReDim QT(QT_CELLS, QT_CELLS)

        Dim dBx As DirectCadDataProvider.DataProvider.Box3
        For i As Integer = 0 To QT_CELLS - 1
            dBx.Min.X = Bx.Min.X + i * qWidth
            dBx.Max.X = Bx.Min.X + (i + 1) * qWidth
            For j As Integer = 0 To QT_CELLS - 1

                dBx.Min.Y = Bx.Min.Y + j * qHeight
                dBx.Max.Y = Bx.Min.Y + (j + 1) * qHeight
                QT(i + 1, j + 1).Bx = dBx

            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds the corner table from the current triangles, runs nSub passes, then rewrites the
    ''' triangles from the table. With nSub 0, or a Mode other than GLOBAL or ADAPTIVE, the same
    ''' triangles come back, with their point coordinates re-read from Vert.
    ''' </summary>
    Public Sub DoButterfly(ByRef nSub As Integer, ByRef Mode As String)

        'Creation temporary mesh
        Erase vCorners
        vCornersCount = 0

        ' Three corners per triangle; ReDim adds slot 0, which stays empty.
        vCornersCount = MarchingCubeGeneration.NumberOfTriangles * 3
        ReDim vCorners(vCornersCount)
        Dim n As Integer
        Dim p As Integer
        Dim c As Integer
        Dim cc As Integer
        Dim ncc As Integer
        Dim pcc As Integer
        Dim i As Integer

        For i = 1 To MarchingCubeGeneration.NumberOfTriangles

            c = CInt(MarchingCubeGeneration.Triangles(i).P(0).t)
            n = CInt(MarchingCubeGeneration.Triangles(i).P(1).t)
            p = CInt(MarchingCubeGeneration.Triangles(i).P(2).t)
            ' Triangle i owns corners 3i-2 to 3i: for i = 2 that is 4, 5 and 6, linked in a cycle
            ' by n and P in the order P(0), P(1), P(2).
            cc = (i - 1) * 3 + 1
            ncc = cc + 1
            pcc = cc + 2
            vCorners(cc).v = c
            vCorners(ncc).v = n
            vCorners(pcc).v = p
            vCorners(cc).n = ncc
            vCorners(ncc).n = pcc
            vCorners(pcc).n = cc
            vCorners(cc).P = pcc
            vCorners(ncc).P = cc
            vCorners(pcc).P = ncc
            ' f marks the triangle as not yet rebuilt; the builders clear it on all three corners
            ' when they visit the first.
            vCorners(cc).f = True
            vCorners(ncc).f = True
            vCorners(pcc).f = True

        Next

        'apply subdivision
        For i = 1 To nSub
            SubDivide(Mode)
        Next

        ' Each global pass quadruples the triangle count, so 10 triangles give 160 after two
        ' passes. An adaptive pass turns each triangle into one to four.
        MarchingCubeGeneration.NumberOfTriangles = vCornersCount / 3

        For i = 1 To MarchingCubeGeneration.NumberOfTriangles

            cc = (i - 1) * 3 + 1
            ncc = cc + 1
            pcc = cc + 2

            ' The output keeps the table's triangle order and winding, and the t of each point
            ' holds its Vert index.
            MarchingCubeGeneration.Triangles(i).Initialize()
            MarchingCubeGeneration.Triangles(i).P(0) = Vert(vCorners(cc).v)
            MarchingCubeGeneration.Triangles(i).P(0).t = vCorners(cc).v

            MarchingCubeGeneration.Triangles(i).P(1) = Vert(vCorners(ncc).v)
            MarchingCubeGeneration.Triangles(i).P(1).t = vCorners(ncc).v

            MarchingCubeGeneration.Triangles(i).P(2) = Vert(vCorners(pcc).v)
            MarchingCubeGeneration.Triangles(i).P(2).t = vCorners(pcc).v

        Next

    End Sub

    ''' <summary>
    ''' Copies Vert 1..nv, t included, so midpoints added by subdivision are returned too.
    ''' </summary>
    Public Function GetPointList() As PointList
        GetPointList = New PointList()
        For i As Integer = 1 To nv
            GetPointList.AddVertex(Vert(i).X, Vert(i).Y, Vert(i).Z, Vert(i).t)
        Next i

    End Function

    ''' <summary>
    ''' Makes two passes over triangles 1..nt. The first grows a box over all their points, and the
    ''' second merges each point into Vert through the grid. Points that fall in the same cell and
    ''' lie within 0.001 of each other on every axis share one index.
    ''' </summary>
    Public Sub LinkTri(ByRef Tr() As DirectCadDataProvider.DataProvider.Triangolo, ByVal nt As Integer)
        'Crea una lista di tutti i vertici differenti e assegna
        'l'indice del vertice nel parametro t(del coord 3)
        'ai triangoli
        'Crea dei punti ed li organizza in alberi quateranari
        Erase Vert
        nv = 0
        Dim Bx As DirectCadDataProvider.DataProvider.Box3
        Bx = TerrModule.InitBox3D
        For i As Integer = 1 To nt
            TerrModule.AssignBox3D(Bx, Tr(i).A)
            TerrModule.AssignBox3D(Bx, Tr(i).B)
            TerrModule.AssignBox3D(Bx, Tr(i).C)
        Next i

        InitQuadTree(Bx)

        For i As Integer = 1 To nt
            Tr(i).A.t = AddQuadVertex(Bx, Tr(i).A)
            Tr(i).B.t = AddQuadVertex(Bx, Tr(i).B)
            Tr(i).C.t = AddQuadVertex(Bx, Tr(i).C)
        Next i


    End Sub
    ''' <summary>
    ''' Computes the same butterfly point for each edge as mFindM does. The point is added as a
    ''' vertex only when it lies farther than a sixteenth of the edge length from the straight
    ''' midpoint. The choice is recorded in divide on both corners of the edge.
    ''' </summary>
    Public Sub mFindMAdaptive()
        Dim lPoint As Integer
        Dim rPoint As Integer
        Dim loPoint As Integer
        Dim roPoint As Integer
        Dim n As Integer
        Dim p As Integer
        Dim c As Integer
        Dim cc As Integer
        Dim mV As DirectCadDataProvider.DataProvider.Coord3
        Dim v1 As DirectCadDataProvider.DataProvider.Coord3
        Dim v2 As DirectCadDataProvider.DataProvider.Coord3
        Dim v3 As DirectCadDataProvider.DataProvider.Coord3
        Dim i As Integer
        Dim useProgress
        Dim sProgress

        For i = 1 To vCornersCount
            If useProgress Then sProgress.value = 100 * (i / vCornersCount)
            ' A vertex is written to m on both corners of the edge, so the second corner skips it.
            ' An edge left whole keeps m at 0 and is tested again from its other corner.
            If vCorners(i).m <> 0 Then GoTo prosNext
            n = vCorners(vCorners(i).n).v
            p = vCorners(vCorners(i).P).v
            c = vCorners(i).v
            cc = vCorners(vCorners(i).o).v
            lPoint = vCorners(vCorners(i).L).v
            rPoint = vCorners(vCorners(i).R).v
            loPoint = vCorners(vCorners(vCorners(i).o).L).v
            roPoint = vCorners(vCorners(vCorners(i).o).R).v
            ' Butterfly stencil: half of each edge end n and p, an eighth of each apex c and cc,
            ' less a sixteenth of each of the four wing vertices. Example on Z: ends 0, apexes 1
            ' and wings 0 give 0 + (1 - 0) / 4 = 0.25.
            mV.X = ((Vert(n).X + Vert(p).X) / 2) + (((Vert(c).X + Vert(cc).X) / 2) - ((Vert(lPoint).X + Vert(rPoint).X + Vert(loPoint).X + Vert(roPoint).X) / 4)) / 4
            mV.Y = ((Vert(n).Y + Vert(p).Y) / 2) + (((Vert(c).Y + Vert(cc).Y) / 2) - ((Vert(lPoint).Y + Vert(rPoint).Y + Vert(loPoint).Y + Vert(roPoint).Y) / 4)) / 4
            mV.Z = ((Vert(n).Z + Vert(p).Z) / 2) + (((Vert(c).Z + Vert(cc).Z) / 2) - ((Vert(lPoint).Z + Vert(rPoint).Z + Vert(loPoint).Z + Vert(roPoint).Z) / 4)) / 4
            ' As in mFindM, an edge on or next to the border takes its straight midpoint, so it is
            ' not split.
            If cc = 0 Or lPoint = 0 Or rPoint = 0 Or loPoint = 0 Or roPoint = 0 Then
                mV.X = (Vert(n).X + Vert(p).X) / 2
                mV.Y = (Vert(n).Y + Vert(p).Y) / 2
                mV.Z = (Vert(n).Z + Vert(p).Z) / 2
            End If

            v1.X = ((Vert(n).X + Vert(p).X) / 2)
            v1.Y = ((Vert(n).Y + Vert(p).Y) / 2)
            v1.Z = ((Vert(n).Z + Vert(p).Z) / 2)

            ' v2 is the bend the stencil adds to the straight midpoint v1, and v3 is the edge
            ' itself.
            v2.X = (mV.X - v1.X)
            v2.Y = (mV.Y - v1.Y)
            v2.Z = (mV.Z - v1.Z)

            v3.X = (Vert(p).X - Vert(n).X)
            v3.Y = (Vert(p).Y - Vert(n).Y)
            v3.Z = (Vert(p).Z - Vert(n).Z)

            ' An edge of length 16 splits only if its point lies more than 1 from the midpoint, so
            ' a bend of 0.25 leaves it whole.
            If (Length(v2) > (Length(v3) / 16)) Then
                ' Writing divide on both corners makes the two triangles that share the edge pick
                ' matching cases in mFindWAdaptive.
                vCorners(i).divide = True
                vCorners(vCorners(i).o).divide = True
                vCorners(i).m = AddNewVertex(mV)
                vCorners(vCorners(i).o).m = vCorners(i).m
            Else
                vCorners(i).divide = False
                vCorners(vCorners(i).o).divide = False
            End If
prosNext:

        Next i


    End Sub
    ''' <summary>
    ''' Euclidean length of a vector.
    ''' </summary>
    Public Function Length(ByRef p1 As DirectCadDataProvider.DataProvider.Coord3) As Double
        Return Math.Sqrt(p1.X * p1.X + p1.Y * p1.Y + p1.Z * p1.Z)
    End Function


    ''' <summary>
    ''' Rebuilds every triangle from the divide flags of its three corners. With no split edge the
    ''' triangle is kept. One split edge gives two triangles, two give three, and three give the
    ''' four of mFindW. Every new triangle keeps the winding of its parent.
    ''' </summary>
    Public Sub mFindWAdaptive()
        Dim nCorner As Integer
        Dim pCorner As Integer
        Dim p As Integer
        Dim myCount As Integer
        Dim vNewCorners() As wLink
        Dim i As Integer
        Dim useProgress
        Dim sProgress

        For i = 1 To vCornersCount
            If useProgress Then
                sProgress.value = 100 * (i / vCornersCount)
            End If
            ' The first corner of a triangle clears f on all three, so each triangle is rebuilt
            ' once.
            If Not vCorners(i).f Then GoTo prosNext
            nCorner = vCorners(i).n
            pCorner = vCorners(i).P
            vCorners(i).f = False
            vCorners(vCorners(i).n).f = False
            vCorners(vCorners(i).P).f = False

            ' The divide and m of a corner refer to the edge facing it: the edge of i is n–p, the
            ' edge of nCorner is p–c and the edge of pCorner is c–n.
            If Not vCorners(i).divide And Not vCorners(nCorner).divide And Not vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf vCorners(i).divide And Not vCorners(nCorner).divide And Not vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)

                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf Not vCorners(i).divide And vCorners(nCorner).divide And Not vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)

                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf Not vCorners(i).divide And Not vCorners(nCorner).divide And vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)

                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf vCorners(i).divide And vCorners(nCorner).divide And Not vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf vCorners(i).divide And Not vCorners(nCorner).divide And vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(i).m
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf Not vCorners(i).divide And vCorners(nCorner).divide And vCorners(pCorner).divide Then
                p = vCorners(i).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).m
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(nCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
                p = vCorners(pCorner).v
                myCount = myAddC(vNewCorners, myCount, p)
            ElseIf vCorners(i).divide And vCorners(nCorner).divide And vCorners(pCorner).divide Then
                myCount = myAddC(vNewCorners, myCount, vCorners(i).v)
                myCount = myAddC(vNewCorners, myCount, vCorners(pCorner).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(nCorner).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(pCorner).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(nCorner).v)
                myCount = myAddC(vNewCorners, myCount, vCorners(i).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(nCorner).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(i).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(pCorner).v)
                myCount = myAddC(vNewCorners, myCount, vCorners(i).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(nCorner).m)
                myCount = myAddC(vNewCorners, myCount, vCorners(pCorner).m)
            Else
                Stop
            End If

prosNext:

        Next i

        ' The new corners carry v, n, P and f; o, m and divide are left at their defaults.
        vCornersCount = myCount
        ' ReDim without Preserve gives a fresh array, so slot 0 is empty again before the next
        ' mFindO.
        ReDim vCorners(myCount)
        For i = 1 To myCount
            vCorners(i) = vNewCorners(i)
        Next i

        Erase vNewCorners

    End Sub
    ''' <summary>
    ''' Each call copies the array, so building k corners costs about k²/2 element copies. A c of 0
    ''' means a midpoint was never assigned, and Stop breaks into the debugger. Corners come in
    ''' threes, so n and P cycle within the new corner's triangle as DoButterfly sets them, and f
    ''' marks it for the next pass.
    ''' </summary>
    Private Function myAddC(ByRef vNewCorners As wLink(), ByVal n As Integer, ByVal c As Integer) As Integer
        If c = 0 Then Stop
        n = n + 1
        ReDim Preserve vNewCorners(n)
        vNewCorners(n).v = c
        ' Example: the sixth corner gets n = 4 and P = 5, and the fourth gets n = 5 and P = 6.
        ' These links may name corners that later calls add.
        vNewCorners(n).n = If(n Mod 3 = 0, n - 2, n + 1)
        vNewCorners(n).P = If(n Mod 3 = 1, n + 2, n - 1)
        vNewCorners(n).f = True
        Return n
    End Function

    ''' <summary>
    ''' Rebuilds Vert from points 1..np with the same grid merge as LinkTri, leaving v unchanged,
    ''' then sets the t of each kept point to its own index. The index AddQuadVertex returns is
    ''' dropped here, so the merged set is read back from Vert, nv or GetPointList.
    ''' </summary>
    Public Sub RemoveDup(ByRef v() As DirectCadDataProvider.DataProvider.Coord3, ByRef np As Integer)
        Erase Vert
        nv = 0
        Dim Bx As DirectCadDataProvider.DataProvider.Box3 = TerrModule.InitBox3D()
        Dim i As Integer
        For i = 1 To np
            TerrModule.AssignBox3D(Bx, v(i))
        Next i
        InitQuadTree(Bx)
        For i = 1 To np
            AddQuadVertex(Bx, v(i))
        Next i
        For i = 1 To nv
            Vert(i).t = i
        Next i

    End Sub

    ''' <summary>
    ''' Loads Vert straight from the list with no merging, so duplicate points remain separate
    ''' vertices.
    ''' </summary>
    Public Sub SetVerticies(ByRef Pt As PointList)
        Dim i As Integer
        nv = Pt.Count
        ReDim Vert(nv)
        For i = 1 To nv
            Pt.GetPoint(i, Vert(i).X, Vert(i).Y, Vert(i).Z, Vert(i).t)
        Next i

    End Sub

    ''' <summary>
    ''' Mode is matched without regard to case, and any other value leaves the table as it is.
    ''' mFindO must run on each pass, because rebuilding the table resets every o link to 0.
    ''' </summary>
    Public Sub SubDivide(ByRef Mode As String)
        Select Case UCase$(Mode)
            Case "GLOBAL"
                mFindO() 'find opposite
                mFindM() 'find midpoints
                mFindW() 'build new triangles

            Case "ADAPTIVE"
                mFindO() 'find opposite
                mFindMAdaptive() 'find midpoints
                mFindWAdaptive() 'build new triangles

        End Select

    End Sub


    ''' <summary>
    ''' Pairs each corner with the corner across the same edge by testing every pair, about K²/2
    ''' tests for K corners. The edge of a corner is given by its n and P vertices. A match holds
    ''' whether the neighbour runs that edge in reverse or in the same order, so neighbours of
    ''' either winding are linked. A border edge finds no match and keeps o at 0.
    ''' </summary>
    Public Sub mFindO()
        Dim i As Integer
        Dim j As Integer
        Dim ii As Integer

        For i = 1 To vCornersCount - 1
            For j = i + 1 To vCornersCount
                ' Example: if the n vertex of i is 7 and its P vertex is 9, a corner j with P
                ' vertex 7 and n vertex 9 faces the same edge from the other side.
                If vCorners(vCorners(i).n).v = vCorners(vCorners(j).P).v Then
                    If vCorners(vCorners(i).P).v = vCorners(vCorners(j).n).v Then
                        vCorners(i).o = j
                        vCorners(j).o = i
                        ' Exit For leaves only the j loop. A match with an earlier corner was
                        ' already set when that corner was i.
                        Exit For
                    End If
                End If
                If vCorners(vCorners(i).n).v = vCorners(vCorners(j).n).v Then
                    If vCorners(vCorners(i).P).v = vCorners(vCorners(j).P).v Then
                        vCorners(i).o = j
                        vCorners(j).o = i
                        Exit For
                    End If
                End If

            Next j
        Next i

        ' Where the edge across which L or R would lie is on the border, the link is 0.
        For ii = 1 To vCornersCount
            vCorners(ii).L = vCorners(vCorners(ii).P).o
            vCorners(ii).R = vCorners(vCorners(ii).n).o
        Next ii

    End Sub
    ''' <summary>
    ''' Adds one butterfly vertex per edge, found from a corner facing it, and stores its index as m
    ''' on both corners of that edge.
    ''' </summary>
    Public Sub mFindM()
        Dim c As Integer

        Dim lPoint As Integer
        Dim rPoint As Integer
        Dim loPoint As Integer
        Dim roPoint As Integer
        Dim i As Integer
        Dim n As Integer
        Dim p As Integer
        Dim cc As Integer
        Dim mV As DirectCadDataProvider.DataProvider.Coord3

        For c = 1 To vCornersCount
            If vCorners(c).m <> 0 Then GoTo prosNext
            ' n and p are the ends of the edge, i is its apex in this triangle and cc is the apex
            ' across it. The four wing vertices lie across the other edges of both triangles.
            n = vCorners(vCorners(c).n).v
            p = vCorners(vCorners(c).P).v
            i = vCorners(c).v
            cc = vCorners(vCorners(c).o).v


            lPoint = vCorners(vCorners(c).L).v
            rPoint = vCorners(vCorners(c).R).v
            loPoint = vCorners(vCorners(vCorners(c).o).L).v
            roPoint = vCorners(vCorners(vCorners(c).o).R).v
            ' Same stencil as mFindMAdaptive. The weights sum to 1, so if all eight vertices share
            ' one X, mV.X equals that X.
            mV.X = ((Vert(n).X + Vert(p).X) / 2) + (((Vert(i).X + Vert(cc).X) / 2) - ((Vert(lPoint).X + Vert(rPoint).X + Vert(loPoint).X + Vert(roPoint).X) / 4)) / 4
            mV.Y = ((Vert(n).Y + Vert(p).Y) / 2) + (((Vert(i).Y + Vert(cc).Y) / 2) - ((Vert(lPoint).Y + Vert(rPoint).Y + Vert(loPoint).Y + Vert(roPoint).Y) / 4)) / 4
            mV.Z = ((Vert(n).Z + Vert(p).Z) / 2) + (((Vert(i).Z + Vert(cc).Z) / 2) - ((Vert(lPoint).Z + Vert(rPoint).Z + Vert(loPoint).Z + Vert(roPoint).Z) / 4)) / 4

            ' A border edge has no opposite corner, and an edge next to the border lacks a wing:
            ' the missing link is 0, which holds no vertex, so such an edge takes its straight
            ' midpoint.
            If cc = 0 Or lPoint = 0 Or rPoint = 0 Or loPoint = 0 Or roPoint = 0 Then
                mV.X = (Vert(n).X + Vert(p).X) / 2
                mV.Y = (Vert(n).Y + Vert(p).Y) / 2
                mV.Z = (Vert(n).Z + Vert(p).Z) / 2
            End If
            ' The opposite corner gets the same midpoint, so the two triangles sharing the edge
            ' split it at one vertex and the next pass still finds them joined.
            vCorners(c).m = AddNewVertex(mV)
            vCorners(vCorners(c).o).m = vCorners(c).m


prosNext:


        Next c

    End Sub

    ''' <summary>
    ''' Appends with no duplicate check and returns the new index; each call copies Vert through
    ''' ReDim Preserve.
    ''' </summary>
    Public Function AddNewVertex(ByRef v As DirectCadDataProvider.DataProvider.Coord3) As Integer

        nv = nv + 1
        ReDim Preserve Vert(nv)
        Vert(nv) = v
        Return nv

    End Function
    ''' <summary>
    ''' If the cell of v already holds a point within 0.001 of v on every axis, returns that point's
    ''' Vert index; otherwise appends v to Vert and to the cell. Only the own cell of v is searched.
    ''' Assigning the quotient to Integer rounds to nearest: with qWidth 0.5, an X 12.3 above Min
    ''' gives 24.6, so cell 25, and a point at Max gives QT_CELLS.
    ''' </summary>
    Public Function AddQuadVertex(ByRef Bx As DirectCadDataProvider.DataProvider.Box3, ByRef v As DirectCadDataProvider.DataProvider.Coord3) As Integer
        Dim i As Integer
        Dim j As Integer

        Dim k As Integer
        i = (v.X - Bx.Min.X) / qWidth
        j = (v.Y - Bx.Min.Y) / qHeight
        ' On this path a message is shown and the function returns 0, which LinkTri then stores in
        ' t.
        If i > QT_CELLS Or j > QT_CELLS Then
            MsgBox("Errore AddQuadVertex. Impossibile aggiungere il vertice fuori dai limiti specificati")
            Exit Function
        End If
        With QT(i, j)
            For k = 1 To .ni
                If CompareVert(Vert(.idx(k)), v) Then
                    Return .idx(k)
                End If
            Next k
            'Not Found--
            nv = nv + 1
            ReDim Preserve Vert(nv)
            Vert(nv) = v
            ' ReDim Preserve keeps idx 1-based, with slot 0 unused.
            .ni = .ni + 1
            ReDim Preserve .idx(.ni)
            .idx(.ni) = nv
            Return nv


        End With

    End Function
    ''' <summary>
    ''' Uses a tolerance per axis, not a distance: points 0.001 apart on each of the three axes
    ''' still match, although they are about 0.0017 apart.
    ''' </summary>
    Private Function CompareVert(ByRef v1 As DirectCadDataProvider.DataProvider.Coord3, ByRef v2 As DirectCadDataProvider.DataProvider.Coord3) As Boolean
        If Math.Abs(v1.X - v2.X) > 0.001 Then Return False
        If Math.Abs(v1.Y - v2.Y) > 0.001 Then Return False
        If Math.Abs(v1.Z - v2.Z) > 0.001 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Replaces every triangle with four: one at each original vertex and one joining the three
    ''' edge midpoints, all keeping the parent's winding. mFindM must have set m on every corner
    ''' first.
    ''' </summary>
    Public Sub mFindW()


        Dim myCount As Integer
        Dim vNewCorners() As wLink

        Dim i As Integer
        Dim useProgress
        Dim sProgress
        Dim vv As Integer

        For i = 1 To vCornersCount
            If useProgress Then sProgress.value = 100 * (i / vCornersCount)
            If vCorners(i).f = False Then GoTo prosNext
            vCorners(i).f = False
            vCorners(vCorners(i).n).f = False
            vCorners(vCorners(i).P).f = False
            vv = vCorners(i).v
            myCount = myAddC(vNewCorners, myCount, vv)
            ' The m of the P corner lies on edge c–n and the m of the n corner on edge p–c, so the
            ' first triangle is c, mid(c, n), mid(p, c).
            vv = vCorners(vCorners(i).P).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(vCorners(i).n).m
            myCount = myAddC(vNewCorners, myCount, vv)

            vv = vCorners(vCorners(i).P).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(vCorners(i).n).v
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(i).m
            myCount = myAddC(vNewCorners, myCount, vv)


            vv = vCorners(vCorners(i).n).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(i).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(vCorners(i).P).v
            myCount = myAddC(vNewCorners, myCount, vv)

            ' The centre triangle runs mid(n, p), mid(p, c), mid(c, n).
            vv = vCorners(i).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(vCorners(i).n).m
            myCount = myAddC(vNewCorners, myCount, vv)
            vv = vCorners(vCorners(i).P).m
            myCount = myAddC(vNewCorners, myCount, vv)
prosNext:

        Next i

        vCornersCount = myCount

        ' As in mFindWAdaptive, the fresh array leaves slot 0 and all o and m links at 0.
        ReDim vCorners(myCount)
        For i = 1 To myCount
            vCorners(i) = vNewCorners(i)
        Next i

        Erase vNewCorners

    End Sub

    ''' <summary>
    ''' Compares the positions of the two corners' vertices, so corners on distinct but coinciding
    ''' vertices also match.
    ''' </summary>
    Public Function ComparePoints(n1 As Integer, n2 As Integer) As Boolean
        Return CompareVert(Vert(vCorners(n1).v), Vert(vCorners(n2).v))
    End Function
End Module
