Module pMesh

    Public Const TWOPI As Double = 6.28318530717959
    Public Const VERYLARGE As Double = 1.0E+20

    Public Function Floor(ByRef d As Double) As Double
        If (d >= 0.0) Then
            Floor = Int(d)
        ElseIf (Math.Round(d) = d) Then
            Floor = d
        Else
            Floor = -Int(1.0 - d)
        End If
    End Function

    ' Triangle Record Type: a triangle must contain either 3 
    ' vertices in a specific "counterclockwise order (ABC) or
    ' the three edges encircling it (ab, bc, ca). Neighbor
    ' traingle must share a common edge and be listed in complement
    ' order  (aA,bB,cC). For instance, neighboring triangles
    ' ABc and ACd must share the edge ac and be listed in the
    ' order [ACd,dca,aCA]


    Public Structure pTriangle
        <VBFixedArray(3)> Public vertex_Renamed() As Integer 'triangle's 3 vertices (ABC)
        <VBFixedArray(3)> Public edge_Renamed() As Integer   ' triangle's 3 edges (ab, bc, cd (must turn counterclockwise)
        Public Sub Initialize()
            ReDim vertex_Renamed(3)
            ReDim edge_Renamed(3)
        End Sub
        Public MinAngle As Double 'mathematical triangle's minimum angle
        Public Quality As Double ' triangle's quality (used to determine the element's quality
        Public Inside As Boolean 'true if all triangle's edges are segments
    End Structure

    ' Edge Record Type

    Public Structure pEdge
        <VBFixedArray(2)> Public vertex_Renamed() As Integer  'edge's 2 vertices (ab)
        <VBFixedArray(2)> Public Triangle() As Integer 'adjacent triangles bordering that edge (must be in complement order AaBbCc)
        Public frozen As Boolean ' Boudary Triangles are ignored and can not be swapped
        Public Sub Initialize()
            ReDim vertex_Renamed(2)
            ReDim Triangle(2)
        End Sub
    End Structure

    ' Segment Record Type (For DT Purposes)

    Public Structure Segment
        <VBFixedArray(2)> Public endpoint() As Integer  ' edge's 2 vertices (Vertex A to Vertex B)
        Public Sub Initialize()
            ReDim endpoint(2)
        End Sub
    End Structure

    ' Elliptic Distance Metric Record Type

    Public Structure EllipticityTensor
        Public ix, iy As Double
        Public jx, jy As Double
    End Structure


    'Vertex defined as VBStyle
    Public Structure vertex
        Public X As Double
        Public Y As Double
        Public z As Double
    End Structure

End Module
