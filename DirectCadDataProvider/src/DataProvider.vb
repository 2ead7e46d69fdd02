' Nested value types for DataProvider: an integer 2D point that converts to Coord2, and a 3D
' object record with vertices, polygons, transform matrix, bounding boxes and shade table; Obj3D
' arrays exist only after Initialize runs.
Partial Public Class DataProvider

    <Serializable()>
    Structure Coord
        Dim x As Integer
        Dim y As Integer
        Function ToCoord2() As Coord2
            ToCoord2.x = x
            ToCoord2.y = y
        End Function
        ''' <summary>
        ''' Having no As clause, this returns Object, a boxed copy of the updated structure.
        ''' </summary>
        Function FromPoint(_x As Integer, _y As Integer)
            x = _x
            y = _y
            Return Me
        End Function
    End Structure

    Structure Obj3D
        Dim tVert As Integer
        Dim tPoly As Integer
        Dim Name As String
        Dim Selected As Boolean
        Dim Vert() As Vertex
        Dim poly() As rPolygon
        <VBFixedArray(4, 4)> Dim Matrix(,) As Double
        Dim ColorSCH As Integer
        Dim Box_Renamed As Box3D
        Dim Box2_Renamed As Box2D
        Dim BoxW As Box3D
        <VBFixedArray(256)> Dim shade() As Integer
        Public Sub Initialize()
            ' VB upper bounds are inclusive, so Matrix spans 0..4 per dimension (25 cells) and
            ' shade holds 257 entries.
            ReDim Matrix(4, 4)
            ReDim shade(256)
        End Sub
    End Structure


End Class
