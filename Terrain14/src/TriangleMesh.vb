' Holds a triangulated terrain mesh together with its points, extents, edges, labels, groups and
' client properties, and derives geometry and drawings from it. GetDrawingBuffer turns each
' triangle into a shaded closed polyline. ButterflySubdivision and SmoothGauss both copy the
' triangles into the shared MarchingCubeGeneration.Triangles store, run an external pass over
' them, and then rebuild Tr and Vert from the results. The concave hull, vector map and flow lines
' are built from the border edges or from a grid of interpolated heights. Several methods depend
' on the corner field t matching a point's position in Vert, which Reindex sets up.
Imports Terrain14.Triangulator
Imports DirectCadDataProvider
Imports DirectCadDataProvider.DataProvider
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<ProgId("TriangleMesh_NET.TriangleMesh")>
Partial Public Class TriangleMesh
    Implements IDisposable

    Public Model As cEnumModel
    Public GroupCount As Integer

    '  i valori dei punti tri
    Public PointCount As Integer
    ''' <summary>
    ''' Extents of the points; Reindex rebuilds it from Vert. Its Min is the offset origin in
    ''' ButterflySubdivision and the grid origin in GetVectorMap and GetFlowLines, and its size sets
    ''' the light direction in GetDrawingBuffer.
    ''' </summary>
    Private Bx As Box3

    ''' <summary>
    ''' The loops here read Tr from 1 to TriangleCount, and the ReDims start at 0, so slot 0 is
    ''' never filled.
    ''' </summary>
    Public TriangleCount As Integer
    Public Tag As String
    Public EdgeColor As Integer
    Public FillColor As Integer
    'Rami profondita
    'entita vere e proprie
    'contatore dei rami di LL dei RR
    Private RRCount As Integer
    'contatore delle cc

    Private CCCount As Integer
    'contatore delle Ll
    Private LLCount As Integer
    'qui ci sono solo i bordi
    Private Taglio As Double
    'livelli generati
    Private Levels As Collection

#Region " Initialize methods "
    Private iSez() As Coord3
#End Region

    Private nSez As Integer
    Public LastErrorCode As cExitCodes
    Private CurveMode As clCurveMode
    ''' <summary>
    ''' Entries 1 to EdgeCount; an edge with eShared = 0 lies on the border, and its A and b are
    ''' indices into Vert.
    ''' </summary>
    Private Edges() As rVor
    Public EdgeCount As Integer
    Private grp() As attr_grp_type
    Private ngrp As Integer
    ''' <summary>
    ''' Key/value pairs handed out by ClassProperties for indices up to ncpr.
    ''' </summary>
    Private cProp() As attr_type
    Private ncpr As Integer
    ''' <summary>
    ''' Read by GetLabel for indices up to LabelCount.
    ''' </summary>
    Private Labels() As label_type
    Public LabelCount As Integer
    Public GUID As String


    ''' <summary>
    ''' Set by Dispose so the arrays are released only on the first call.
    ''' </summary>
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ''' <summary>
    ''' Only the array references are dropped so they can be collected; the count fields keep their
    ''' values.
    ''' </summary>
    Private Sub DisposeObjects()
        Edges = Nothing
        grp = Nothing
        Labels = Nothing
        tri = Nothing
        iSez = Nothing
        RR = Nothing
        cc = Nothing
        LL = Nothing
        Tr = Nothing
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposing flag is not checked, so explicit disposal and any other path do the same
        ' work.
        If Not Me.disposedValue Then
            DisposeObjects()
        End If
        Me.disposedValue = True

    End Sub

#Region " IDisposable Support "
    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        ' Dispose has already released the arrays, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    ''' <summary>
    ''' A color of 0 makes GetDrawingBuffer fall back to FillColor for this triangle; idx is
    ''' expected in 1..TriangleCount.
    ''' </summary>
    Public Sub SetTriangleColor(idx As Integer, mColor As Integer)
        Tr(idx).Color = mColor
    End Sub


    ''' <summary>
    ''' Builds one closed polyline per triangle, grouped by ascending triangle color. Each triangle
    ''' is tinted from a black-to-color gradient according to how its normal lines up with a fixed
    ''' light direction. A mesh with no vertical range yields an empty buffer.
    ''' </summary>
    Function GetDrawingBuffer(ByVal TemplateProperties As Record) As ObjectsBuffer
        Dim mBuffer As New ObjectsBuffer
        Dim LightDir As Coord3
        Dim Nx As Double
        Dim Ny As Double
        Dim Nz As Double
        Dim LightZ As Double
        Dim rcolormin As Double
        Dim colorsid As Short
        Dim icolor As Integer
        Dim SwapColor As Integer
        Dim OutColors() As Integer
        Dim bCol As Integer
        Dim oldColor As Integer
        Dim SwapIndex As Integer
        Dim dDivisor As Double
        Dim Polyg() As Coord3
        Dim px() As Double
        Dim py() As Double
        Dim TriOrder(,) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iOrd As Integer

        ' The light vector is half the box size with z negated; for a box of 100 by 50 by 20 it is
        ' (50, 25, -10).
        LightDir.x = Bx.Max.x - Bx.Min.x
        LightDir.y = Bx.Max.y - Bx.Min.y
        LightDir.z = Bx.Max.z - Bx.Min.z

        LightDir.x *= 0.5
        LightDir.y *= 0.5
        LightDir.z = -LightDir.z * 0.5                'invert the z axis
        ReDim Polyg(0 To 3)
        ReDim px(0 To 4)
        ReDim py(0 To 4)
        ' 257 slots, matching the 0..256 range that GetColorIndex clamps to.
        ReDim OutColors(0 To 256)
        With Bx
            dDivisor = .Max.z - .Min.z
            ' A flat mesh (zero z range) returns the empty buffer straight away.
            If dDivisor = 0# Then
                GetDrawingBuffer = mBuffer
                Exit Function
            End If
        End With
        rcolormin = 0.0#
        ' The value from FindRange is passed to GetColorIndex as its scale factor Delta.
        LightZ = FindRange(LightDir.x, LightDir.y, LightDir.z)
        ReDim TriOrder(0 To TriangleCount, 0 To 1)
        Dim tC As Integer
        For tC = 1 To TriangleCount
            TriOrder(tC, 0) = tC
            TriOrder(tC, 1) = Tr(tC).Color
        Next
        ' Exchange sort on color, O(n²). It puts triangles of one color next to each other, so the
        ' gradient table is rebuilt only when the color changes.
        For tC = 1 To TriangleCount - 1
            For i = tC + 1 To TriangleCount
                If TriOrder(tC, 1) > TriOrder(i, 1) Then
                    SwapColor = TriOrder(tC, 1)
                    SwapIndex = TriOrder(tC, 0)
                    TriOrder(tC, 0) = TriOrder(i, 0)
                    TriOrder(tC, 1) = TriOrder(i, 1)
                    TriOrder(i, 0) = SwapIndex
                    TriOrder(i, 1) = SwapColor
                End If
            Next
        Next
        For iOrd = 1 To TriangleCount
            With TemplateProperties
                ' The same TemplateProperties record is reset and refilled for every triangle
                ' before being added to the buffer.
                .Initialize()
                .oType = csShapes.Polyline
                .Closed = 1
                .DrawWidth = 1
            End With
            i = TriOrder(iOrd, 0)
            With Tr(i)          'taglia una tavoletta
                Polyg(1) = .A
                Polyg(2) = .b
                Polyg(3) = .C
                ' A triangle color of 0 means no own color, so FillColor is used.
                icolor = .Color             'You can swap this command and set your special color here
                If icolor = 0 Then
                    icolor = FillColor
                End If
                For j = 1 To 3
                    px(j) = Polyg(j).x
                    py(j) = Polyg(j).y
                Next
                px(4) = px(1)
                py(4) = py(1)
                If oldColor <> icolor Then
                    ' The gradient runs from black to the adjusted base color and fills OutColors.
                    bCol = ColorBrightNess(icolor, -10)
                    Call CreateGradateColors(System.Drawing.Color.Black.ToArgb, bCol, OutColors)
                    oldColor = bCol
                End If
                GetTriangleNormal(i, Nx, Ny, Nz)
                ' Inverting the index makes a higher dot product pick a lower slot; the clamp in
                ' GetColorIndex keeps colorsid within 0..256.
                colorsid = 256 - GetColorIndex(Nx, Ny, Nz, LightDir.x, LightDir.y, LightDir.z, LightZ, rcolormin)
                icolor = OutColors(colorsid)
                TemplateProperties.Color = icolor
                For j = 1 To 3
                    TemplateProperties.AddVertex(Polyg(j).x, Polyg(j).y)
                Next
                Call mBuffer.Add(TemplateProperties)
            End With
        Next
        GetDrawingBuffer = mBuffer
    End Function

    ''' <summary>
    ''' Shifts every triangle corner and point by Bx.Min, subdivides nTimes through the Butterfly
    ''' module, then shifts the results back. For example, Min (1000, 2000, 50) maps a corner at
    ''' (1010, 2005, 60) to (10, 5, 10). Bx must be current, because the same Min is added back on
    ''' return.
    ''' </summary>
    public sub ButterflySubdivision(byref nTimes as integer)
     Try
       ' The shared triangle count is set before the store is filled, because the external pass
       ' reads it.
       MarchingCubeGeneration.NumberOfTriangles = triangleCount        
        Dim i As Integer 
        For i = 1 To TriangleCount
            MarchingCubeGeneration.Triangles(i).Initialize()
            MarchingCubeGeneration.Triangles(i).P(0) = Tr(i).A
            MarchingCubeGeneration.Triangles(i).P(1) = Tr(i).b
            MarchingCubeGeneration.Triangles(i).P(2) = Tr(i).C
            'shift value of triangle coordinates by MinX,MinY and MInZ
            MarchingCubeGeneration.Triangles(i).P(0).x = Tr(i).A.x - bx.Min.x
            MarchingCubeGeneration.Triangles(i).P(0).y = Tr(i).A.y - bx.Min.y
            MarchingCubeGeneration.Triangles(i).P(0).z = Tr(i).A.z - bx.Min.z

            MarchingCubeGeneration.Triangles(i).P(1).x = Tr(i).b.x - bx.Min.x
            MarchingCubeGeneration.Triangles(i).P(1).y = Tr(i).b.y - bx.Min.y
            MarchingCubeGeneration.Triangles(i).P(1).z = Tr(i).b.z - bx.Min.z

            MarchingCubeGeneration.Triangles(i).P(2).x = Tr(i).C.x - bx.Min.x
            MarchingCubeGeneration.Triangles(i).P(2).y = Tr(i).C.y - bx.Min.y
            MarchingCubeGeneration.Triangles(i).P(2).z = Tr(i).C.z - bx.Min.z
        Next

        ' Vert is shifted in place, so the point list passed to Butterfly below is in shifted
        ' coordinates; Vert is rebuilt from the output later.
        For i = 1 To PointCount
            Vert(i).x = Vert(i).x - bx.Min.x
            vert(i).y = vert(i).y - bx.Min.y
            vert(i).z = vert(i).z - bx.Min.z            
        Next


        Dim mPoints As Terrain14.PointList
        mPoints = GetPointList()

        ' SetVerticies has to run before DoButterfly, which subdivides the shared triangle store.
        Terrain14.Butterfly.SetVerticies(mPoints)
        'subdivide the mesh nTimes
        Terrain14.Butterfly.DoButterfly(nTimes, "Global")

        'reassign values to the original TRiangleMesh arrays
        TriangleCount = MarchingCubeGeneration.NumberOfTriangles

        ' The old triangles are discarded; Tr now takes the subdivided count.
        redim Tr(0 to TriangleCount)
        For i = 1 To TriangleCount
            Tr(i).A = MarchingCubeGeneration.Triangles(i).P(0)
            Tr(i).b = MarchingCubeGeneration.Triangles(i).P(1)
            Tr(i).C = MarchingCubeGeneration.Triangles(i).P(2)

            Tr(i).A.x = MarchingCubeGeneration.Triangles(i).P(0).x + bx.Min.x
            Tr(i).A.y = MarchingCubeGeneration.Triangles(i).P(0).y + bx.Min.y
            Tr(i).A.z = MarchingCubeGeneration.Triangles(i).P(0).z + bx.Min.z

            Tr(i).b.x = MarchingCubeGeneration.Triangles(i).P(1).x + bx.Min.x
            Tr(i).b.y = MarchingCubeGeneration.Triangles(i).P(1).y + bx.Min.y
            Tr(i).b.z = MarchingCubeGeneration.Triangles(i).P(1).z + bx.Min.z

            Tr(i).C.x = MarchingCubeGeneration.Triangles(i).P(2).x + bx.Min.x
            Tr(i).C.y = MarchingCubeGeneration.Triangles(i).P(2).y + bx.Min.y
            Tr(i).C.z = MarchingCubeGeneration.Triangles(i).P(2).z + bx.Min.z
        Next

        Dim tPointMove As Terrain14.PointList
        'generate new point collection
        tPointMove = Terrain14.Butterfly.GetPointList()
        'reassign to classes data fields
        PointCount = tPointMove.Count
        ' Vert is rebuilt from the subdivided point list, and each point's t comes from that list.
        redim Vert(0 to PointCount)
        For i = 1 To PointCount

            tPointMove.GetPoint(i, Vert(i).x, Vert(i).y, Vert(i).z, Vert(i).t)
            Vert(i).x = Vert(i).x + bx.Min.x
            vert(i).y = vert(i).y + bx.Min.y
            vert(i).z = vert(i).z + bx.Min.z
        Next


    catch ex as Exception
        Throw(ex)
    End Try
    End sub

    
'SMOOTH GAUSS
Public Sub SmoothGauss(ByVal Iterations As Integer)

' Copies the triangles into the shared store without any offset, runs two Gauss passes, then
' rebuilds Tr and Vert. Each corner is moved to the smoothed point whose index equals its t, so t
' has to be set correctly beforehand.
Dim i As Integer, tmpPointsList As Terrain14.PointList

Dim smGauss As New mSmoothGauss

    'Pass the values of the triangle mesh vertices to be smoothed
    MarchingCubeGeneration.NumberOfTriangles = TriangleCount
    For i = 1 To TriangleCount
        MarchingCubeGeneration.Triangles(i).Initialize()
        MarchingCubeGeneration.Triangles(i).P(0) = Tr(i).A
        MarchingCubeGeneration.Triangles(i).P(1) = Tr(i).b
        MarchingCubeGeneration.Triangles(i).P(2) = Tr(i).C
    Next


    ' The calls must come in this order: SetVerticies once, then adjacency by shared vertex, then
    ' a pass with factor 0.7 followed by one with -0.7527.
    With smGauss

        'SET VERTICIES IS A FUNCTION REQUIRED TO INIATE THE
        'SHARED OBJECT AND STORE THE CURVATURES.
        'IT SHOULD ONLY BE CALLED ONCE
        .SetVerticies(GetPointList())
        'Adjacency 0 means that adjacency is considered a 
        'triangle which has a common vertex with the current one.
        'Pass 1 if the adjacency is considered a triangle sharing an edge
        .GenerateAdjacency(0)

        ' ************************************
        ' GAUSS LOW-PASS FILTER STAGE 1
        ' ************************************
        .DoGauss(0.7)

        ' ************************************
        ' GAUSS LOW-PASS FILTER STAGE 2
        ' ************************************
        .DoGauss(-0.7527)

        'copy the returning vertex data to the original object
        TriangleCount = MarchingCubeGeneration.NumberOfTriangles
        redim Tr(0 to TriangleCount)
        For i = 1 To TriangleCount
            Tr(i).A = MarchingCubeGeneration.Triangles(i).P(0)
            Tr(i).b = MarchingCubeGeneration.Triangles(i).P(1)
            Tr(i).C = MarchingCubeGeneration.Triangles(i).P(2)
        Next

        ' Vert is refilled in list order, with t taken from the list.
        TmpPointsList = smGauss.GetPointList
        PointCount = tmpPointsList.Count
        redim Vert(0 to PointCount)
        For i = 1 To PointCount
            tmpPointsList.GetPoint(i, Vert(i).x, Vert(i).y, Vert(i).z, Vert(i).t)
        Next
        ' Each triangle corner takes its smoothed point, found by its point index t.
        For i = 1 To TriangleCount
            ' The corner's t picks the point. A corner whose t is 0 or beyond the list does not
            ' get a matching smoothed point.
            tmpPointsList.GetPoint(CInt(Tr(i).A.t), Tr(i).A.x, Tr(i).A.y, Tr(i).A.z)
            tmpPointsList.GetPoint(CInt(Tr(i).b.t), Tr(i).b.x, Tr(i).b.y, Tr(i).b.z)
            tmpPointsList.GetPoint(CInt(Tr(i).C.t), Tr(i).C.x, Tr(i).C.y, Tr(i).C.z)
        Next
    End With
    smGauss = Nothing
End Sub
    
''' <summary>
''' Has no body, so calling it does nothing.
''' </summary>
Public Sub DebugTriangle(ByRef i As Integer)
End Sub


    ''' <summary>
    ''' Returns 1 plus (dot(normal, light) minus rcolormin) times Delta, converted to Integer with
    ''' banker's rounding and clamped to 0..256. For example, normal (0, 0, 1), light (50, 25, -10),
    ''' Delta 2 and rcolormin 0 give 1 - 20 = -19, which clamps to 0.
    ''' </summary>
    Private Function GetColorIndex(ByRef nx As Double, ByRef ny As Double, ByRef nz As Double, ByRef lx As Double, ByRef ly As Double, ByRef lz As Double, ByRef Delta As Double, ByRef rcolormin As Double) As Integer
        Dim rcolor As Double
        Dim mIndex As Integer
        rcolor = nx * lx + ny * ly + nz * lz
        mIndex = (1 + (rcolor - rcolormin) * Delta)
        If mIndex < 0 Then mIndex = 0
        If mIndex >= 256 Then mIndex = 256
        GetColorIndex = mIndex
    End Function

    ''' <summary>
    ''' Collects the border edges (eShared = 0) and chains them from the first one, each time
    ''' following an unused edge whose start matches the current end. The result is a polyline. If
    ''' there are fewer than two border edges the function returns Nothing. Only the loop reachable
    ''' from the first border edge is traced.
    ''' </summary>
    Function GetConcaveHull(Optional ByRef ForceRebuildEdgeList As Boolean = False) As PointList
        ' criteri per determinare il perimetro
        Dim nP As Integer
        Dim idx As Integer
        Dim j As Integer
        Dim p1 As Coord3
        Dim p2 As Coord3
        Dim Tl() As rkMLine
        Dim n As Integer

        ' The edge list is built only when asked or when it is still empty, so a stale list
        ' survives mesh changes unless ForceRebuildEdgeList is set.
        If ForceRebuildEdgeList Or EdgeCount = 0 Then
            Call GenerateEdgeList()
        End If

        For idx = 1 To EdgeCount
            If Edges(idx).eShared = 0 Then
                n += 1                                              'bordo
                ReDim Preserve Tl(0 To n)
                Tl(n).v1 = Vert(Edges(idx).A)
                Tl(n).v2 = Vert(Edges(idx).b)
            End If
        Next
        ' With n of 0 or 1 the function returns its default value, Nothing.
        If n > 1 Then
            GetConcaveHull = New PointList
            With GetConcaveHull
                .Model = cEnumModel.tdPolyLine
                idx = 1
                ' Each pass adds the current edge's start point and looks for the next edge. The
                ' loop ends when no unused edge starts at p2.
                Do
                    nP = 0
                    p1 = Tl(idx).v1                               'il punto iniziale
                    p2 = Tl(idx).v2                               'il punto estremo da connettere
                    ' Setting v2.x to BIG marks the edge as used. An edge whose real end x
                    ' equals that value would also be skipped.
                    Tl(idx).v2.x = BIG
                    .AddVertex(p1.x, p1.y, p1.z, 0)
                    For j = 1 To n
                        If Tl(j).v2.x <> BIG Then
                            If ComparePoint(p2, Tl(j).v1) Then
                                idx = j
                                nP = 1
                                Exit For
                            End If
                        End If
                    Next
                Loop Until nP = 0
                ' The last end point is appended; when the chain closes, this repeats the first
                ' vertex.
                .AddVertex(p2.x, p2.y, p2.z, 0)
            End With
        End If
        Erase Tl
    End Function

    'GET HATCH LABELS
    Sub GetLabel(ByRef Index As Integer, ByRef X As Double, ByRef Y As Double, ByRef Elevation As Double, ByRef Angle As Single)
        ' An Index above LabelCount returns without touching the output arguments.
        If Index > labelCount Then Exit Sub
        Elevation = Labels(Index).Quota
        X = Labels(Index).Pt.x
        Y = Labels(Index).Pt.y
        Angle = Labels(Index).Angle

    End Sub
'CHANGE POINT
Public Sub ChangePoint(ByRef Index As Integer, ByRef X As Double, ByRef Y As Double, ByRef z As Double)
' Moves point Index and every triangle corner that refers to it by t, so triangles that share the
' point move together.
Try
Dim i As Integer
If TriangleCount=0 Then Exit Sub
' A first corner with t of 0 is taken to mean indices were never assigned, so Reindex runs first.
If Tr(1).A.t = 0.0# Then
    Reindex()
End If

' Indices above PointCount raise ecMissingData, which is also stored in LastErrorCode.
If Index > PointCount Then
' because indicies are changed after removal, old indicies are not to be used anymore
    LastErrorCode = cExitCodes.ecMissingData
    Throw( new Exception( LastErrorCode.ToString ) )
End If
Vert(Index).x = x
Vert(Index).y = y
Vert(Index).z = z
Vert(Index).t = Index
' Matching is by t, not by coordinates, so corners that merely coincide but carry another t are
' left alone.
For i = 1 To TriangleCount
    If Tr(i).A.t = Index Then Tr(i).A = Vert(Index)
    If Tr(i).b.t = Index Then Tr(i).b = Vert(Index)
    If Tr(i).C.t = Index Then Tr(i).C = Vert(Index)
Next
Catch ex as Exception
    throw( ex )
End Try
End Sub

    ''' <summary>
    ''' The outputs are cleared first, so an Index above ncpr returns "" and Nothing.
    ''' </summary>
    Public Sub ClassProperties(ByRef Index As Integer, ByRef key As String, ByRef value As Object)
        'legge le proprieta fornite dal client y dalla versione 14
        key = ""
        value = Nothing
        If ncpr < Index Then Exit Sub
        key = cProp(Index).key
        value = cProp(Index).value
    End Sub

    ''' <summary>
    ''' Returns the percent slope between the highest and lowest corners: height difference over
    ''' cdist, times 100. For example, a rise of 5 over a cdist of 50 gives 10. Differences under
    ''' 0.001 return 0. When A.z equals b.z, both start at corner b.
    ''' </summary>
    Function GetTriangleSlope(ByRef Index As Integer) As Double
        Dim PTop As Integer
        Dim PBottom As Integer
        Dim Tp(0 To 2) As Coord3
        Dim dTopBottom As Coord3

        Try
            Tp(0) = Tr(Index).A
            Tp(1) = Tr(Index).b
            Tp(2) = Tr(Index).C
            If Tr(Index).A.z > Tr(Index).b.z Then
                PTop = 0
            Else
                PTop = 1
            End If
            If Tr(Index).C.z > Tp(PTop).z Then PTop = 2

            If Tr(Index).A.z < Tr(Index).b.z Then
                PBottom = 0
            Else
                PBottom = 1
            End If

            If Tr(Index).C.z < Tp(PBottom).z Then PBottom = 2

            If Tp(PTop).z - Tp(PBottom).z < 0.001 Then
                GetTriangleSlope = 0.0#
                Exit Function
            Else
                dTopBottom.x = cdist(Tp(PTop), Tp(PBottom))
                dTopBottom.y = Tp(PTop).z - Tp(PBottom).z
                GetTriangleSlope = dTopBottom.y / dTopBottom.x * 100.0#
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Samples InterpolateZ on an xCells by yCells grid and takes its 2D gradient. It returns one
    ''' two-vertex polyline per cell with a non-zero gradient.
    ''' </summary>
    Function GetVectorMap(ByRef xCells As Integer, ByRef yCells As Integer, ByRef ArrowSize As Double) As Collection

Try
Dim Col As Collection
Dim Gx(,) as Grad_Type
Dim x() as double
Dim y() as double
Dim z(,) as double
Dim i as integer
Dim j as integer
Dim tX as double
Dim tY as double
Dim tZ as double
Dim CellX as double
Dim CellY as double
Dim p1 as Coord3
Dim p2 as coord3
Dim pL as PointList
Dim dDist as double
Dim dBase as double
    Col = New Collection
    pL = New PointList
    ReDim X(0 To xCells)
    ReDim Y(0 To yCells)
    ReDim Z(0 To xCells, 0 To yCells)
    ReDim Gx(0 To xCells, 0 To yCells)
    ' Grid points start at Min and step by one cell, so the Max side is not sampled. For example,
    ' x from 0 to 100 with 4 cells gives 0, 25, 50, 75. Slot 0 of each array stays 0.
    CellX = (Bx.Max.x - Bx.Min.x) / xCells
    CellY = (bx.Max.y - Bx.Min.y) / yCells
    'Genera la matrice con i valori centrali
    '########################################
    For j = 1 To yCells
        tY = bx.Min.y + CellY * (j - 1)
        Y(j) = tY
        For i = 1 To xCells
                tX = Bx.Min.x + CellX * (i - 1)
                tZ = InterpolateZ(tX, tY, 0.0#)
                X(i) = tX
                Z(i, j) = tZ
        Next
    Next
    'infittisce la matrice
    Gradiente_2D(X, Y, Z, xCells, yCells, Gx)
    For i = 1 To xCells
        For j = 1 To yCells
            ' Only cells where both gradient components are exactly 0 (flat) get no arrow.
            If Gx(i, j).Dx <> 0.0# Or Gx(i, j).Dy <> 0.0# Then
                pL = New PointList
                With pL
                    .Model = cEnumModel.tdPolyLine
                    p1.x = X(i) + Gx(i, j).Dx
                    p1.y = Y(j) + Gx(i, j).Dy
                    p2.x = X(i)
                    p2.y = Y(j)
                    ' The arrow runs from the grid point to the point offset by the gradient.
                    ' dBase is ArrowSize minus that raw length, and it is handed to RedimLine with
                    ' both ends.
                    dDist = dist(p1.x, p1.y, p2.x, p2.y)
                    dBase = ArrowSize - dDist
                    RedimLine(p1, p2, dBase, 1)
                    Call .AddVertex(p1.x, p1.y, 0, 0)
                    Call .AddVertex(p2.x, p2.y, 0, 0)
                End With
                Call Col.Add(pL)
            End If
        Next
    Next
    GetVectorMap = Col
Catch ex As Exception
    Throw ex
End Try
    
End Function

    ''' <summary>
    ''' Uses the same grid and gradient as GetVectorMap. For each non-flat sample inside a triangle,
    ''' the gradient line is intersected with that triangle's three edges, and the segment between
    ''' two crossings is kept.
    ''' </summary>
    Function GetFlowLines(ByRef xCells As Integer, ByRef yCells As Integer) As Collection

Dim Col As Collection
Dim Gx(,) as Grad_Type
Dim x() as double
Dim y() as double
Dim z(,) as double
Dim i as integer
Dim j as integer
Dim tX as double
Dim tY as double
Dim tZ as double
Dim CellX as double
Dim CellY as double
dim q as integer
dim triIdx as integer
Dim p1 as coord3
Dim p2 as coord3
Dim pTag as Coord3
Dim pRef as Coord3
Dim pL as PointList
Dim dBase as double
Dim ptG(0 To 3) as Coord3
    Col = New Collection
    pL = New PointList
    ReDim X(0 To xCells)
    ReDim Y(0 To yCells)
    ReDim Z(0 To xCells, 0 To yCells)
    ReDim Gx(0 To xCells, 0 To yCells)
    CellX = (Bx.Max.x - Bx.Min.x) / xCells
    CellY = (bx.Max.y - Bx.Min.y) / yCells
    'Genera la matrice con i valori centrali
    '########################################
    For j = 1 To yCells
        tY = bx.Min.y + CellY * (j - 1)
        Y(j) = tY
        For i = 1 To xCells
                tX = Bx.Min.x + CellX * (i - 1)
                tZ = InterpolateZ(tX, tY, 0.0#)
                X(i) = tX
                Z(i, j) = tZ
        Next
    Next
    'infittisce la matrice
    Gradiente_2D(X, Y, Z, xCells, yCells, Gx)
    For i = 1 To xCells
        For j = 1 To yCells
            If Gx(i, j).Dx <> 0.0# Or Gx(i, j).Dy <> 0.0# Then
                p1.x = X(i) + Gx(i, j).Dx
                p1.y = Y(j) + Gx(i, j).Dy
                p2.x = X(i)
                p2.y = Y(j)
                ' Samples for which TriangleAt gives 0 or less, that is outside the mesh, are
                ' skipped.
                triIdx = TriangleAt(p2.x, p2.y)
                If triIdx > 0 Then
                    ' The edge tests use pTag and pRef as the line ends. They are copies taken
                    ' before the RedimLine calls, which use 10000 as their length argument.
                    pTag = p1
                    pRef = p2
                    dBase = 10000.0#
                    RedimLine(p1, pRef, dBase, 1)
                    dBase = 10000.0#
                    RedimLine(p2, pTag, dBase, 1)
                    q = 0
                    If SEGMENT_INTERSECT(Tr(triIdx).A.x, Tr(triIdx).A.y, Tr(triIdx).b.x, Tr(triIdx).b.y, pTag.x, pTag.y, pRef.x, pRef.y) Then
                        q = q + 1
                        LINE_INTERSECTION(Tr(triIdx).A.x, Tr(triIdx).A.y, Tr(triIdx).b.x, Tr(triIdx).b.y, pTag.x, pTag.y, pRef.x, pRef.y, ptG(q).x, ptG(q).y)
                    End If
                    If SEGMENT_INTERSECT(Tr(triIdx).b.x, Tr(triIdx).b.y, Tr(triIdx).C.x, Tr(triIdx).C.y, pTag.x, pTag.y, pRef.x, pRef.y) Then
                        q = q + 1
                        LINE_INTERSECTION(Tr(triIdx).b.x, Tr(triIdx).b.y, Tr(triIdx).C.x, Tr(triIdx).C.y, pTag.x, pTag.y, pRef.x, pRef.y, ptG(q).x, ptG(q).y)
                    End If
                    If SEGMENT_INTERSECT(Tr(triIdx).A.x, Tr(triIdx).A.y, Tr(triIdx).C.x, Tr(triIdx).C.y, pTag.x, pTag.y, pRef.x, pRef.y) Then
                        q = q + 1
                        LINE_INTERSECTION(Tr(triIdx).A.x, Tr(triIdx).A.y, Tr(triIdx).C.x, Tr(triIdx).C.y, pTag.x, pTag.y, pRef.x, pRef.y, ptG(q).x, ptG(q).y)
                    End If
                    ' A segment is kept when the line crosses two edges of the containing
                    ' triangle, and it runs between the two crossings. A line through a corner
                    ' crosses the two edges that meet there at one point, and the third edge too.
                    If q >= 2 Then
                        p1 = ptG(1)
                        p2 = ptG(2)
                        ' ptG(0) is never used; crossings fill slots 1 to 3. When the first two
                        ' coincide, the third gives the other end.
                        If q = 3 And ComparePoint2D(p1, p2) Then p2 = ptG(3)
                        pL = New PointList
                        With pL
                            .Model = cEnumModel.tdPolyLine
                            Call .AddVertex(p1.x, p1.y, 0, 0)
                            Call .AddVertex(p2.x, p2.y, 0, 0)
                            Call Col.Add(pL)
                        End With
                    End If
                End If
            End If
        Next
    Next
    GetFlowLines = Col
End Function

    ''' <summary>
    ''' The parameter is always forwarded. KG_DEFAULT also sets the maximum point radius to the XY
    ''' diagonal of Bx; for example, 300 by 400 gives 500.
    ''' </summary>
    Sub KrigeSet(ByRef key As cKrigingConstants, Optional ByRef value As Object = Nothing)
        Call K_ChangeParameter(key, value)
        If key = cKrigingConstants.KG_DEFAULT Then
            Call K_ChangeParameter(cKrigingConstants.KG_MaxPntRadius, Math.Sqrt((Bx.Max.x - Bx.Min.x) ^ 2.0# + (Bx.Max.y - Bx.Min.y) ^ 2.0#))
        End If
    End Sub

    ''' <summary>
    ''' Returns the current kriging parameter for key through value.
    ''' </summary>
    Sub KrigeGet(ByRef key As cKrigingConstants, Optional ByRef value As Double = 0.0#)
        value = K_GetParameter(key)
    End Sub

    ''' <summary>
    ''' Reads the whole file, deserializes a MemorySave into MeshMemory and rebuilds the mesh from
    ''' it. The result is always True; read or format errors surface as exceptions.
    ''' </summary>
    Function LoadFromBinary(ByVal File As String) As Boolean
        Dim buffer() As Byte
        buffer = System.IO.File.ReadAllBytes(File)
        MeshMemory = CType(New BinaryFormatter().Deserialize(New System.IO.MemoryStream(buffer)), MemorySave)
        MemoryToMesh()
        Return True
    End Function

    'rebuilds the point array and the extents from the triangles
    Sub Reindex()
        ' Removes groups marked deleted, links the triangles through Butterfly, and rebuilds Vert
        ' and Bx from the linked point list. Each point gets t equal to its position.
        Dim i As Integer
        LastErrorCode = cExitCodes.ecNoErrors
        i = 0
        ' i steps back after each removal so the same slot is checked again; ngrp is reread on
        ' every pass.
        Do While i < ngrp
            i = i + 1
            If grp(i).deleted Then
                Call RemoveProperty(i)
                i = i - 1
            End If
        Loop
        ReDim Preserve grp(0 To ngrp)
        Erase Vert
        PointCount = 0
        ' LinkTri must run before GetPointList, which returns the points it produced.
        Butterfly.LinkTri(Tr, TriangleCount)
        Dim tP As PointList
        tP = Butterfly.GetPointList()
        ' The box is reset and then grown point by point, so the extents follow the current points
        ' only.
        Bx = InitBox3D()
        PointCount = tP.Count
        ReDim Vert(0 To PointCount)
        For i = 1 To tP.Count
            tP.GetPoint(i, Vert(i).x, vert(i).y, vert(i).z, 0)
            Vert(i).t = i
            AssignBox3D(Bx, vert(i))
        Next
        'Remove Point List
        tP = Nothing
    End Sub

    ''' <summary>
    ''' Keeps, in their original order, only the points equal to some triangle corner; the cost is
    ''' O(PointCount × TriangleCount). Kept points keep their previous t values.
    ''' </summary>
    Sub RemoveUnusedPoints()
        Dim i As Integer
        Dim f As Integer
        Dim nP As Integer
        Dim P2() As Coord3
        For i = 1 To PointCount
            For f = 1 To TriangleCount
                If Equal(Vert(i), Tr(f).A, True) Or Equal(Vert(i), Tr(f).b, True) Or Equal(Vert(i), Tr(f).C, True) Then
                   nP=nP+1
                   redim Preserve P2(0 to nP)
                   P2(nP) = Vert(i)
                   Exit For
                End If
            Next
        Next
        PointCount = nP
        ReDim Vert(0 To nP)
        Vert = VB6.CopyArray(P2)
    End Sub

    ''' <summary>
    ''' Writes the serialized mesh in one call. A failure is shown in a message box and is not
    ''' rethrown, so the caller cannot tell that it failed.
    ''' </summary>
    Sub SaveToBinary(ByRef File As String)
        Try
            System.IO.File.WriteAllBytes(File, CopyMeshToMemory())
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
