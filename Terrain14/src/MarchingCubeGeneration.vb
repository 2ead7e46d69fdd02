' Extracts a triangle surface from a 3D grid of scalar samples at the level Limit, using
' marching-cubes lookup tables. GenerateTriangles walks every cell of the grid and builds an 8-bit
' case index from which of its corners lie above Limit. Cells that are not wholly above or below
' go to GenerateCubeTriangle, which gets the edge crossing points from GeneratePruseciky and
' appends triangles through SetTriangle. The lookup tables are read from cell_table.dat into
' static arrays on the first call. Output goes into the caller's triangle array from index 1, and
' the count is reset on each run.
Option Explicit On
Module MarchingCubeGeneration
    ''' <summary>
    ''' Indices 0 to 400000; SetTriangle fills from 1 upward, so index 0 stays unused. Inside
    ''' GenerateTriangles these module fields are shadowed by parameters of the same names.
    ''' </summary>
    Public Triangles(400000) As MC_Triangle
    Public NumberOfTriangles As Integer

#Disable Warning BC42105 ' Function vrací hodnotu ne vždy
#Disable Warning BC42106 ' Hodnota vrácená funkcí nemusí být definována
    ''' <summary>
    ''' A value exactly equal to Limit counts as below (0), because the comparison is strict.
    ''' </summary>
    Private Function CheckLimit(ByRef Limit As Double, ByRef value As Double) As Short
        If value > Limit Then
            CheckLimit = 1
        Else
            CheckLimit = 0
        End If
    End Function

    ''' <summary>
    ''' Fraction along the edge from A toward b where the linear interpolation reaches Limit, e.g.
    ''' A=2, b=6, Limit=3 gives (2-3)/(2-6)=0.25. The edge table lists only edges whose ends fall on
    ''' opposite sides of the strict test, so A never equals b there.
    ''' </summary>
    Private Function Interpolace(ByRef A As Double, ByRef b As Double, ByRef Limit As Double) As Double
        Interpolace = (A - Limit) / (A - b)
    End Function

    Private Sub GeneratePruseciky(ByRef Pruseciky As DirectCadDataProvider.DataProvider.Coord3(), ByRef StartPoint As DirectCadDataProvider.DataProvider.Coord3,
                                  ByRef EdgeTopology As Object, ByRef grid As GRIDCEL, ByRef Limit As Double, ByRef VoxelDescription As Object, ByRef Index As Short)

        Dim i As Short
        Dim PocetVrcholu As Short
        Dim Param As Object

        ' EdgeTopology(Index, 0) holds the number of cut edges, followed by their edge numbers 1
        ' to 12. Only those slots of Pruseciky are written.
        PocetVrcholu = CShort(EdgeTopology(Index, 0))

        For i = 1 To PocetVrcholu
            Param = EdgeTopology(Index, i)
            If Param = 1 Then
                ' Edges 1-4 lie on the bottom face and 5-8 on the top face (offset by cell size
                ' VoxelDescription(9)); 9-12 are vertical. Corner 0 is StartPoint, 1 is +x, 2 is
                ' +x+y and 3 is +y, and corners 4-7 repeat them at +z. For example, a cell width
                ' of 2 with t=0.25 puts point 1 at StartPoint.x+0.5.
                Pruseciky(1).x = StartPoint.x + VoxelDescription(7) * Interpolace(grid.value(0), grid.value(1), Limit)
                Pruseciky(1).y = StartPoint.y
                Pruseciky(1).z = StartPoint.z
            ElseIf Param = 2 Then
                Pruseciky(2).x = StartPoint.x + VoxelDescription(7)
                Pruseciky(2).y = StartPoint.y + VoxelDescription(8) * Interpolace(grid.value(1), grid.value(2), Limit)
                Pruseciky(2).z = StartPoint.z
            ElseIf Param = 3 Then
                Pruseciky(3).x = StartPoint.x + VoxelDescription(7) * Interpolace(grid.value(3), grid.value(2), Limit)
                Pruseciky(3).y = StartPoint.y + VoxelDescription(8)
                Pruseciky(3).z = StartPoint.z
            ElseIf Param = 4 Then
                Pruseciky(4).x = StartPoint.x
                Pruseciky(4).y = StartPoint.y + VoxelDescription(8) * Interpolace(grid.value(0), grid.value(3), Limit)
                Pruseciky(4).z = StartPoint.z
            ElseIf Param = 5 Then
                Pruseciky(5).x = StartPoint.x + VoxelDescription(7) * Interpolace(grid.value(4), grid.value(5), Limit)
                Pruseciky(5).y = StartPoint.y
                Pruseciky(5).z = StartPoint.z + VoxelDescription(9)
            ElseIf Param = 6 Then
                Pruseciky(6).x = StartPoint.x + VoxelDescription(7)
                Pruseciky(6).y = StartPoint.y + VoxelDescription(8) * Interpolace(grid.value(5), grid.value(6), Limit)
                Pruseciky(6).z = StartPoint.z + VoxelDescription(9)
            ElseIf Param = 7 Then
                Pruseciky(7).x = StartPoint.x + VoxelDescription(7) * Interpolace(grid.value(7), grid.value(6), Limit)
                Pruseciky(7).y = StartPoint.y + VoxelDescription(8)
                Pruseciky(7).z = StartPoint.z + VoxelDescription(9)
            ElseIf Param = 8 Then
                Pruseciky(8).x = StartPoint.x
                Pruseciky(8).y = StartPoint.y + VoxelDescription(8) * Interpolace(grid.value(4), grid.value(7), Limit)
                Pruseciky(8).z = StartPoint.z + VoxelDescription(9)
            ElseIf Param = 9 Then
                Pruseciky(9).x = StartPoint.x
                Pruseciky(9).y = StartPoint.y
                Pruseciky(9).z = StartPoint.z + VoxelDescription(9) * Interpolace(grid.value(0), grid.value(4), Limit)
            ElseIf Param = 10 Then
                Pruseciky(10).x = StartPoint.x + VoxelDescription(7)
                Pruseciky(10).y = StartPoint.y
                Pruseciky(10).z = StartPoint.z + VoxelDescription(9) * Interpolace(grid.value(1), grid.value(5), Limit)
            ElseIf Param = 11 Then
                Pruseciky(11).x = StartPoint.x
                Pruseciky(11).y = StartPoint.y + VoxelDescription(8)
                Pruseciky(11).z = StartPoint.z + VoxelDescription(9) * Interpolace(grid.value(3), grid.value(7), Limit)
            ElseIf Param = 12 Then
                Pruseciky(12).x = StartPoint.x + VoxelDescription(7)
                Pruseciky(12).y = StartPoint.y + VoxelDescription(8)
                Pruseciky(12).z = StartPoint.z + VoxelDescription(9) * Interpolace(grid.value(2), grid.value(6), Limit)
            End If
        Next i
    End Sub

    Public Sub GenerateTriangles(ByRef VoxelDescription As Object, ByRef Voxel As Object, ByRef Limit As Double,
                                 ByRef Triangles As MC_Triangle(), ByRef NumberOfTriangles As Integer)


        Dim grid As GRIDCEL
        Dim StartPoint As DirectCadDataProvider.DataProvider.Coord3
        ' Static tables keep their contents across calls; Zinit makes the file read happen only on
        ' the first call.
        Static TriangleTopology(255, 30) As Short
        Static EdgeTopology(255, 12) As Short
        Static Zinit As Boolean
        Dim i, k, m, ID, j As Short
        Dim p(8) As Short

        'read lookup table
        If Zinit = False Then
            ReadMarchingTopology(TriangleTopology, EdgeTopology)
            Zinit = True
        End If

        NumberOfTriangles = 0
        ' The value array is allocated once and reused, since all eight corners are overwritten
        ' for each cell.
        grid.Initialize()

        ' Samples are indexed from 1 and VoxelDescription(1..3) give the sample counts per axis;
        ' stopping at count-1 keeps i+1, k+1 and m+1 inside the grid.
        For i = 1 To CShort(VoxelDescription(1) - 1)
            For k = 1 To CShort(VoxelDescription(2) - 1)
                For m = 1 To CShort(VoxelDescription(3) - 1)

                    ' VoxelDescription(4..6) are the grid origin and (7..9) the spacing, so cell
                    ' i=1 starts exactly at the origin.
                    StartPoint.x = (i - 1) * VoxelDescription(7) + VoxelDescription(4)
                    StartPoint.y = (k - 1) * VoxelDescription(8) + VoxelDescription(5)
                    StartPoint.z = (m - 1) * VoxelDescription(9) + VoxelDescription(6)

                    grid.value(0) = CDbl(Voxel(i, k, m))
                    grid.value(1) = CDbl(Voxel(i + 1, k, m))
                    grid.value(2) = CDbl(Voxel(i + 1, k + 1, m))
                    grid.value(3) = CDbl(Voxel(i, k + 1, m))
                    grid.value(4) = CDbl(Voxel(i, k, m + 1))
                    grid.value(5) = CDbl(Voxel(i + 1, k, m + 1))
                    grid.value(6) = CDbl(Voxel(i + 1, k + 1, m + 1))
                    grid.value(7) = CDbl(Voxel(i, k + 1, m + 1))

                    'compute all cross points
                    For j = 1 To 8
                        ' p(j) describes corner j-1, and p(0) is never used.
                        p(j) = CheckLimit(Limit, grid.value(j - 1))
                    Next j

                    ' Each corner sets one bit, e.g. corners 0 and 2 above Limit give 1+4=5. Case
                    ' 0 (all below) and case 255 (all above) produce no surface and are skipped.
                    ID = CShort(p(1) + p(2) * 2 + p(3) * 4 + p(4) * 8 + p(5) * 16 + p(6) * 32 + p(7) * 64 + p(8) * 128)

                    'check if exist some triangles
                    If ID = 0 Or ID = 255 Then GoTo Pokracuj
                    GenerateCubeTriangle(ID, StartPoint, grid, Triangles, NumberOfTriangles, TriangleTopology, EdgeTopology, Limit, VoxelDescription)
Pokracuj:
                Next m
            Next k
        Next i
    End Sub

    Private Sub GenerateCubeTriangle(ByRef Index As Short, ByRef StartPoint As DirectCadDataProvider.DataProvider.Coord3, ByRef grid As GRIDCEL,
                                     ByRef Triangles() As MC_Triangle, ByRef NumberOfTriangles As Integer, ByRef TriangleTopology As Object,
                                     ByRef EdgeTopology As Object, ByRef Limit As Double, ByRef VoxelDescription As Object)
        Dim Pruseciky(12) As DirectCadDataProvider.DataProvider.Coord3
        Dim i, PocetTriangleUVInVoxel, Zbiti As Short
        If Index <> 0 And Index <> 255 Then
            GeneratePruseciky(Pruseciky, StartPoint, EdgeTopology, grid, Limit, VoxelDescription, Index)
            ' TriangleTopology(Index, 0) is the triangle count, followed by edge-number triples in
            ' columns 1 to 30, which allows at most 10 triangles per cell.
            PocetTriangleUVInVoxel = CShort(TriangleTopology(Index, 0))

            For i = 1 To PocetTriangleUVInVoxel
                ' Triangle i reads columns 3i-2 to 3i; for example, i=2 uses columns 4, 5 and 6.
                Zbiti = CShort((i - 1) * 3)
                'Nový trojúhelník
                SetTriangle(NumberOfTriangles, Triangles, TriangleTopology(Index, Zbiti + 1), TriangleTopology(Index, Zbiti + 2), TriangleTopology(Index, Zbiti + 3), Pruseciky)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' The count is incremented before writing, so the first triangle lands at index 1 and the
    ''' count always equals the last filled index.
    ''' </summary>
    Public Sub SetTriangle(ByRef NumberOfTriangles As Object, ByRef Triangles() As MC_Triangle, ByRef b1 As Object, ByRef b2 As Object, ByRef b3 As Object, ByRef Pruseciky As DirectCadDataProvider.DataProvider.Coord3())
        NumberOfTriangles += 1
        ' On overflow this shows a message and breaks into the debugger with Stop. If execution
        ' continues, the count is held at 400000 and this triangle is dropped.
        If NumberOfTriangles > 400000 Then
            MsgBox("Sorry, to complicated scene, Number of reguired triangles > 1 200 000")
            Stop
            NumberOfTriangles = 400000
            Exit Sub
        End If

        ' Initialize allocates a fresh vertex array for this slot before the three crossing points
        ' are stored.
        Triangles(CType(NumberOfTriangles, Integer)).Initialize()
        Triangles(CType(NumberOfTriangles, Integer)).P(0) = Pruseciky(CType(b1, Integer))
        Triangles(CType(NumberOfTriangles, Integer)).P(1) = Pruseciky(CType(b2, Integer))
        Triangles(CType(NumberOfTriangles, Integer)).P(2) = Pruseciky(CType(b3, Integer))

    End Sub

#Enable Warning BC42106 ' Hodnota vrácená funkcí nemusí být definována
#Enable Warning BC42105 ' Function vrací hodnotu ne vždy

    Private Sub ReadMarchingTopology(ByRef TriangleTopology As Object, ByRef EdgeTopology As Object)

        Dim i, j As Short
        Dim Tempx As Short
        Dim Check As Short
        Dim TempTopologyTri(255, 8) As Short

        ' Uses fixed file number 1, opened from the application directory, and closes it after all
        ' 256 cases are read.
        FileOpen(1, My.Application.Info.DirectoryPath & "\cell_table.dat", OpenMode.Input)

        ' Each case record has 9 values read into a temporary table that is not used afterward,
        ' then 13 edge-table values, then 31 triangle-table values, then a -99 check marker.
        For i = 0 To 255
            For j = 0 To 8
                Input(1, Tempx)
                TempTopologyTri(i, j) = Tempx
            Next j

            For j = 0 To 12
                Input(1, Tempx)
                EdgeTopology(i, j) = Tempx
            Next j

            For j = 0 To 30
                Input(1, Tempx)
                TriangleTopology(i, j) = Tempx
            Next j

            ' A missing -99 marker means the record length is out of step with the file, and Stop
            ' breaks into the debugger.
            Input(1, Check)
            If Check <> -99 Then Stop
        Next i

        FileClose(1)
    End Sub

    ''' <summary>
    ''' P starts as Nothing, so Initialize must run before any vertex is assigned.
    ''' </summary>
    Public Structure MC_Triangle
        <VBFixedArray(2)> Public P() As DirectCadDataProvider.DataProvider.Coord3

        Public Sub Initialize()
            ReDim P(2)
        End Sub
    End Structure

    ''' <summary>
    ''' value holds the eight corner samples in the corner order used by GeneratePruseciky.
    ''' </summary>
    Public Structure GRIDCEL
        <VBFixedArray(7)> Public P() As DirectCadDataProvider.DataProvider.Coord3
        <VBFixedArray(7)> Public value() As Double

        Public Sub Initialize()
            ReDim P(7)
            ReDim value(7)
        End Sub
    End Structure

End Module
