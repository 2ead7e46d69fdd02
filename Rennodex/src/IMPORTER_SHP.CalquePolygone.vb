' Declares two structures: a layer holding a polygon count, an array of polygons and an associated
' layer name, and a polygon holding an identifier, point count, PointF coordinates and flags.
Partial Module IMPORTER_SHP


    Public Structure Calque
        Dim NomCalque As String
        Dim nPolygones As Long
        Dim FondPolygone() As Polygone
        Dim NomCalqueAssocie As String
    End Structure

    Public Structure Polygone
        Dim Iden As String
        Dim nPointsPoly As Long
        Dim Coord() As PointF
        Dim Inactif As Boolean
        Dim NumSegment As Long
        Dim CentreHorsPolygone As Boolean
    End Structure

End Module
