''' <summary>
''' Traces iso-lines of a 3D grid of values at one height slice, using marching squares.
''' GenerateContour walks every cell of the slice and classifies its four corners against Limit into
''' a 4-bit case number. Cells that straddle the limit go to GenerateSquareLines, which looks up the
''' edges the line crosses. For each crossed edge it asks MakePrusecik for the interpolated crossing
''' point, then stores the segment in LayerLines under the given Layer. NumberOfLines is shared
''' ByRef and serves both as the running segment count and as the slot for the next write.
''' </summary>
Module MarchingSquare
#Region "Private functions"
    ''' <summary>
    ''' Returns the fraction along the edge from A toward b at which the value reaches Limit; e.g.
    ''' A=10, b=0, Limit=4 gives 0.6. It is called only for edges whose ends lie on opposite sides
    ''' of Limit, so A and b differ.
    ''' </summary>
    Private Function Interpolace2(ByRef A As Double, ByRef b As Double, ByRef Limit As Double) As Double
        Interpolace2 = (A - Limit) / (A - b)
    End Function
    Private Function CheckLimit2(ByRef Limit As Double, ByRef value As Double) As Short
        ' The test is strictly greater, so a corner exactly at Limit counts as below.
        If value > Limit Then
            CheckLimit2 = 1
        Else
            CheckLimit2 = 0
        End If
    End Function
#End Region
    Public Sub GenerateContour(ByRef VoxelDescription As Object, ByRef Voxel As Object, ByRef Limit As Double, ByRef ZHight As Short, ByRef Layer As Short, ByRef LayerLines As Object, ByRef NumberOfLines As Integer)
        Dim SquareValues(4) As Double
        Dim LimitValue(4) As Short
        Dim index As Short, i As Short, j As Short

        ' The count is reset on each call, so each call refills the layer from slot 1.
        NumberOfLines = 0

        ' Each cell spans node i to i+1, so the loops stop one short of the node counts held in
        ' VoxelDescription(1) and (2).
        For i = 1 To VoxelDescription(1) - 1
            For j = 1 To VoxelDescription(2) - 1

                'Natcení hodnot na krajich tverc
                SquareValues(1) = Voxel(i, j, ZHight) 'levy horni
                SquareValues(2) = Voxel(i + 1, j, ZHight) 'pravy horni
                SquareValues(3) = Voxel(i + 1, j + 1, ZHight) 'pravy dolni
                SquareValues(4) = Voxel(i, j + 1, ZHight) 'levy dolni

                For index = 1 To 4
                    LimitValue(index) = CheckLimit2(Limit, SquareValues(index))
                Next

                ' Bits 1, 2, 4 and 8 stand for the top-left, top-right, bottom-right and
                ' bottom-left corners; e.g. only the top two above gives 1+2=3.
                index = LimitValue(1) + LimitValue(2) * 2 + LimitValue(3) * 4 + LimitValue(4) * 8
                ' 0 and 15 mean all four corners are on one side, so the cell has no crossing.
                If index = 0 Or index = 15 Then
                Else

                    ' The cell origin in world units is (node-1) times the spacing (elements 7-9)
                    ' plus the grid origin (elements 4-6); e.g. i=3, spacing 2, origin 10 gives
                    ' x0=14.
                    GenerateSquareLines(index, (i - 1) * VoxelDescription(7) + VoxelDescription(4), (j - 1) * VoxelDescription(8) + VoxelDescription(5), (ZHight - 1) * VoxelDescription(9) + VoxelDescription(6), SquareValues, Layer, LayerLines, NumberOfLines, Limit, VoxelDescription)

                End If

            Next
        Next
    End Sub
    Private Sub GenerateSquareLines(ByRef index As Short, ByRef x0 As Double, ByRef y0 As Double, ByRef z0 As Double, ByRef SquareValues As Object, ByRef Layer As Short, ByRef LayerLines As Object, ByRef NumberOfLines As Integer, ByRef Limit As Double, ByRef VoxelDescription As Object)
        Dim j As Short, NumberOfSegment As Short
        Dim EdgeSegment(2, 2) As Short
        Dim i As Short
        Dim StartPoint(3) As Double
        Dim EndPoint(3) As Double

        ' Edges are numbered 1 top, 2 right, 3 bottom, 4 left, and each case lists the crossed
        ' edge pairs. Complement cases such as 1 and 14 cross the same edges.
        Select Case index
            Case 1
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 4
            Case 2
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 2
            Case 3
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 4
                EdgeSegment(1, 2) = 2
            Case 4
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 2
                EdgeSegment(1, 2) = 3
            Case 5
                ' Opposite corners lie above the limit here, so the cell is drawn as two separate
                ' segments.
                NumberOfSegment = 2
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 4
                EdgeSegment(2, 1) = 2
                EdgeSegment(2, 2) = 3
            Case 6
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 3
            Case 7
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 4
                EdgeSegment(1, 2) = 3
            Case 8
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 4
                EdgeSegment(1, 2) = 3
            Case 9
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 3
            Case 10
                NumberOfSegment = 2
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 2
                EdgeSegment(2, 1) = 3
                EdgeSegment(2, 2) = 4
            Case 11
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 2
                EdgeSegment(1, 2) = 3
            Case 12
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 2
                EdgeSegment(1, 2) = 4
            Case 13
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 2
            Case 14
                NumberOfSegment = 1
                EdgeSegment(1, 1) = 1
                EdgeSegment(1, 2) = 4
            Case Else
                ' Reached only for 0 or 15, which the caller filters out.
                Debugger.Break()
        End Select

        For i = 1 To NumberOfSegment
            MakePrusecik(x0, y0, z0, SquareValues, VoxelDescription, Limit, StartPoint, EdgeSegment(i, 1))
            MakePrusecik(x0, y0, z0, SquareValues, VoxelDescription, Limit, EndPoint, EdgeSegment(i, 2))
            ' The count is incremented before writing, so slots are 1-based; index 2 of the third
            ' dimension holds the end point.
            NumberOfLines += 1
            For j = 1 To 3
                LayerLines(Layer, NumberOfLines, 1, j) = StartPoint(j)
                LayerLines(Layer, NumberOfLines, 2, j) = EndPoint(j)
            Next
        Next
    End Sub
    Private Sub MakePrusecik(ByRef x0 As Double, ByRef y0 As Double, ByRef z0 As Double, ByRef SquareValues As Object, ByRef VoxelDescription As Object, ByRef Limit As Double, ByRef Position As Object, ByRef edge As Short)
        Dim _LeftUp As Double = SquareValues(1)
        Dim _RightUp As Double = SquareValues(2)
        Dim _RightDown As Double = SquareValues(3)
        Dim _LeftDown As Double = SquareValues(4)
        Dim SizeX As Double = VoxelDescription(7)
        Dim SizeY As Double = VoxelDescription(8)
        ' All points of a slice share its height.
        Position(3) = z0
        Select Case edge
            Case 1
                ' Each edge is interpolated from its left or top corner toward the other end; the
                ' top edge runs from left-up to right-up at y0.
                Position(1) = x0 + SizeX * Interpolace2(_LeftUp, _RightUp, Limit)
                Position(2) = y0
            Case 2
                Position(1) = x0 + SizeX
                Position(2) = y0 + SizeY * Interpolace2(_RightUp, _RightDown, Limit)
            Case 3
                Position(1) = x0 + SizeX * Interpolace2(_LeftDown, _RightDown, Limit)
                Position(2) = y0 + SizeY
            Case 4
                Position(1) = x0
                Position(2) = y0 + SizeY * Interpolace2(_LeftUp, _LeftDown, Limit)
            Case Else
                Debugger.Break()
        End Select
    End Sub
End Module
