' Draws a triangle mesh on a drawing device, writes it to a VRML file, answers per-triangle
' geometry queries and cuts an excavation into the terrain. The two drawing routines follow one
' pattern. Triangles are sorted by color so the gradient table is rebuilt only when the color
' changes, and vertices are projected onto the plane chosen by Axe. Each triangle then takes its
' shade from that table: DrawShaded2 picks it from the triangle's normal against a light
' direction, and DrawImageMap from elevations along scan rows. FindRange gives DrawShaded2 a scale
' from the spread of normal-to-light dot products. Excavation triangulates the terrain with the
' cut outline as a hole, builds floor and walls as a SolidMesh and merges the two meshes.
Option Strict Off
Option Explicit On
Imports DirectCadDataProvider.DataProvider
Imports System.Math

Partial Public Class TriangleMesh
    Implements IDisposable

#Region "Member Variables"

    'Triangles (AKA TriangleIndexes)

    '---

#End Region

    ''' <summary>
    ''' Fills every triangle as a closed polygon on CAD, with its shade taken from the gradient of
    ''' its own color and indexed by how its normal faces the direction (xl, yl, zl).
    ''' </summary>
    Private Sub DrawShaded2(ByRef CAD As Object, ByRef Axe As Integer, ByRef xl As Double, ByRef yl As Double, ByRef zl As Double)
        Dim i As Integer
        Dim n As Integer
        Dim a As Integer
        Dim RGBCol As Integer
        Dim dummy As Integer
        Dim q As Short
        Dim pin As Coord3
        Dim Tria(3) As Coord3
        Dim xAreaTria(4) As Double
        Dim yAreaTria(4) As Double
        Dim TypClrBuf(0 To 256) As Integer
        Dim aClrDepth As Double
        ' Row i pairs a triangle index (column 0) with its color (column 1), so the pairs can be
        ' reordered without touching Tr; row 0 is unused.
        Dim colvett(TriangleCount, 1) As Integer
        Dim hClr As Integer
        Dim N1 As Double
        Dim minZ2 As Double
        Dim maxZ2 As Double

        With Bx
            N1 = .max.z - .min.z

            ' A mesh with no height range draws nothing.
            If N1 = 0 Then Exit Sub

            aClrDepth = N1 / 256

            minZ2 = 255
            ' minZ2 and maxZ2 are passed unchanged to GetColorIndex for every triangle; maxZ2 is
            ' the scale FindRange derives from all the normals against the same light direction.
            maxZ2 = FindRange(xl, yl, zl)

            For i = 1 To TriangleCount
                colvett(i, 0) = i
                colvett(i, 1) = Tr(i).color
            Next

            ' Exchange sort on column 1 gives ascending color order, so triangles of equal color
            ' are drawn one after another and the gradient is rebuilt at most once per run of a
            ' color.
            For n = 1 To TriangleCount - 1
                For i = n + 1 To TriangleCount
                    If colvett(n, 1) > colvett(i, 1) Then
                        dummy = colvett(n, 1)
                        a = colvett(n, 0)
                        colvett(n, 0) = colvett(i, 0)
                        colvett(n, 1) = colvett(i, 1)
                        colvett(i, 0) = a
                        colvett(i, 1) = dummy
                    End If
                Next
            Next
            ' Triangles are visited in sorted order; i is the real index into Tr.
            For n = 1 To TriangleCount
                i = colvett(n, 0)

                Tria(1) = Tr(i).A
                Tria(2) = Tr(i).B
                Tria(3) = Tr(i).C
                ' The x-to-y copy must come before the y-to-z copy, or Axe = 2 would lose y. Axe 0
                ' keeps (x, y), any nonzero Axe puts z into y, and Axe 2 also puts y into x: the
                ' vertex (1, 2, 3) becomes (1, 2), (1, 3) or (2, 3).
                If Axe = 2 Then
                    Tria(1).x = Tria(1).y
                    Tria(2).x = Tria(2).y
                    Tria(3).x = Tria(3).y
                End If
                ' Option Strict Off turns a nonzero Axe into True here, so both 1 and 2 take this
                ' branch.
                If Axe Then
                    Tria(1).y = Tria(1).z
                    Tria(2).y = Tria(2).z
                    Tria(3).y = Tria(3).z
                End If

                RGBCol = Tr(i).color
                For a = 1 To 3
                    xAreaTria(a) = Tria(a).x
                    yAreaTria(a) = Tria(a).y
                Next a

                ' Repeating the first vertex as point 4 closes the outline passed to dwPolygon;
                ' index 0 of both arrays is never used.
                xAreaTria(4) = xAreaTria(1)
                yAreaTria(4) = yAreaTria(1)

                ' hClr remembers which color TypClrBuf currently holds, and the sort keeps these
                ' rebuilds to one per run of equal colors.
                If hClr <> RGBCol Then
                    CreateGradateColors(0, RGBCol, TypClrBuf)
                    hClr = RGBCol
                End If

                'THIS is where the shading occurs.  This sub computes the
                'triangle normal and returns it to pin!
                GetTriangleNormal(i, pin.x, pin.y, pin.z)
                ' Subtracting from 255 flips the index GetColorIndex returns, so the shade runs
                ' the other way through the gradient table.
                q = 255 - GetColorIndex(pin.x, pin.y, pin.z, xl, yl, zl, maxZ2, minZ2)

                dummy = TypClrBuf(q)

                ' Draws 4 points, which is the three corners plus the repeated first one.
                CAD.dwPolygon(xAreaTria, yAreaTria, 4, dummy)
            Next n
        End With
    End Sub

#Region "DrawImageMap"
    ''' <summary>
    ''' Walks each triangle row by row in device pixels and maps the elevation along each row into
    ''' the gradient of the triangle's color, refreshing Device after every triangle.
    ''' </summary>
    Public Sub DrawImageMap(ByRef Device As Object, Optional ByRef Axe As Integer = 0)
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim a As Integer
        Dim RGBCol As Integer
        Dim dummy As Integer
        Dim pBx As Box3
        Dim xAreaTria(3) As Coord3
        Dim TypClrBuf(0 To 256) As Integer
        Dim aClrDepth As Double
        Dim hClr As Integer
        Dim N1 As Double

        Dim y As Double
        Dim awH As Single
        Dim awV As Single

        With Bx
            N1 = .max.z - .min.z

            ' Flat meshes give no elevation range to spread over the gradient, so nothing is
            ' drawn.
            If N1 = 0 Then Exit Sub

            aClrDepth = N1 / 256
            ' Width and Height bound the pixel rows and columns that are processed; anything
            ' outside them is skipped.
            awV = Device.Width
            awH = Device.Height

            'Ordino i colori
            Dim MinX, MaxX, dx As Double
            Dim Z As Single
            Dim xScan As Double
            Dim jl As Double
            Dim Nc As Integer
            Dim ArrScan() As Double
            Dim ArrCount As Integer
            ' Same color sort as DrawShaded2: ascending colors keep the CreateGradateColors calls
            ' to one per run of equal colors.
            Dim colvett(TriangleCount, 1) As Integer

            For n = 1 To TriangleCount
                colvett(n, 0) = n
                colvett(n, 1) = Tr(n).color
            Next

            For n = 1 To TriangleCount - 1
                For i = n + 1 To TriangleCount
                    If colvett(n, 1) > colvett(i, 1) Then
                        a = colvett(n, 1)
                        dummy = colvett(n, 0)
                        colvett(n, 0) = colvett(i, 0)
                        colvett(n, 1) = colvett(i, 1)
                        colvett(i, 0) = dummy
                        colvett(i, 1) = a
                    End If
                Next
            Next

            ' Projection follows the same Axe rules as DrawShaded2, with the x copy made before
            ' the y copy.
            For n = 1 To TriangleCount
                i = colvett(n, 0)
                xAreaTria(0) = Tr(i).A
                xAreaTria(1) = Tr(i).B
                xAreaTria(2) = Tr(i).C

                If Axe = 2 Then
                    xAreaTria(0).x = xAreaTria(0).y : xAreaTria(1).x = xAreaTria(1).y : xAreaTria(2).x = xAreaTria(2).y
                End If
                If Axe Then
                    xAreaTria(0).y = xAreaTria(0).z : xAreaTria(1).y = xAreaTria(1).z : xAreaTria(2).y = xAreaTria(2).z
                End If

                RGBCol = Tr(i).color
                ' A triangle colored like the background would be invisible, so it takes the
                ' mesh's FillColor instead.
                If RGBCol = Device.backcolor Then
                    RGBCol = Me.FillColor
                End If

                ' pBx starts empty and grows to the pixel bounding box of the three projected
                ' vertices through AssignBox3D.
                pBx = InitBox3D

                For j = 0 To 2
                    'tranzione da cordinate 3D ad immagine b/w
                    With xAreaTria(j)
                        ' Only devices that are not a PictureBox convert world coordinates with
                        ' xToPix and yToPix; a PictureBox keeps the projected values as they are.
                        If Not (TypeOf Device Is System.Windows.Forms.PictureBox) Then
                            .x = Device.xToPix(xAreaTria(j).x)
                            .y = Device.yToPix(xAreaTria(j).y)
                        End If

                    End With
                    AssignBox3D(pBx, xAreaTria(j))
                Next j

                ' Gradient tables are rebuilt only when the color differs from the last one built.
                If hClr <> RGBCol Then
                    CreateGradateColors(0, RGBCol, TypClrBuf)
                    hClr = RGBCol
                End If

                dx = 1
                jl = 1

                ' Widening the box by one pixel on each side means the rows and columns at the
                ' triangle's edges are not lost to rounding.
                pBx.min.x = pBx.min.x - jl
                pBx.max.x = pBx.max.x + jl
                pBx.min.y = pBx.min.y - dx
                pBx.max.y = pBx.max.y + dx
                ' Scans one pixel row at a time from the padded bottom to the padded top; y stays
                ' a Double while Z is the Single used for the range test.
                For y = pBx.min.y To pBx.max.y Step dx
                    Z = y

                    ' Rows at or below 0, or at or above the device height, are skipped.
                    If Z > 0 And Z < awH Then ' ciclo avanti x dy subito
                        ArrCount = Nothing
                        ArrScan = Nothing
                        MinX = pBx.min.x : MaxX = pBx.max.x
                        ' For row y, ArrScan receives ArrCount elevation samples across the
                        ' triangle, starting at pBx.min.x with a step of jl.
                        GetTriaScanLineZ(xAreaTria(0), xAreaTria(1), xAreaTria(2), y, pBx.min.x, pBx.max.x, ArrScan, ArrCount, jl)
                        xScan = pBx.min.x
                        a = Device.backColor

                        xScan = pBx.min.x

                        For Nc = 1 To ArrCount Step 1
                            ' The sample's height above the mesh minimum is put into gradient
                            ' steps of aClrDepth. When Div returns the plain quotient, a mesh from
                            ' z 0 to 512 has aClrDepth 2, so z 100 gives j 50.
                            j = Int(Div(ArrScan(Nc) - Bx.min.z, aClrDepth))
                            ' Clamping to 0..256 keeps j inside TypClrBuf, which has 257 entries;
                            ' the top elevation itself gives exactly 256.
                            If j >= 256 Then j = 256
                            If j <= 0 Then j = 0
                            a = TypClrBuf(j)

                            xScan = xScan + jl
                            Z = xScan - 2
                            If Z > 0 And Z < awV Then
                                MsgBox("06/02/2014 - Qui doveva eseguire xLine: Sub DrawImageMap.TerrainNet14")
                                Exit Sub
                            End If
                        Next Nc

                        If a <> Device.BackColor Then
                            MsgBox("06/02/2014 - Qui doveva eseguire xLine: Sub DrawImageMap.TerrainNet14")
                            Exit Sub
                        End If

                        ' Restores the padded horizontal bounds so every row starts from the same
                        ' limits.
                        pBx.min.x = MinX : pBx.max.x = MaxX
                    End If
                Next
                ' Refreshing after each triangle makes the image show up triangle by triangle.
                Device.Refresh()
            Next n
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Returns a scale that spreads the range of normal-to-direction dot products over 254 gradient
    ''' steps. Each triangle normal is dotted with (X, Y, Z) while the smallest and largest results
    ''' are tracked.
    ''' </summary>
    Private Function FindRange(ByVal X As Double, ByVal Y As Double, ByVal z As Double) As Double
        Dim dtp As Double
        Dim ptoNormale As Coord3
        Dim a As Integer
        Dim vMXCOL As Integer
        Dim minV As Double
        Dim maxV As Double


        'Find the bounds of color, between -1 and 1.
        minV = 255
        ' The starting bounds of 255 and -255 are replaced by the first triangle's dot product.
        maxV = -255
        For a = 1 To TriangleCount
            GetTriangleNormal(a, ptoNormale.x, ptoNormale.y, ptoNormale.z)
            dtp = ptoNormale.x * X + ptoNormale.y * Y + ptoNormale.z * z

            If dtp < minV Then minV = dtp
            If dtp > maxV Then maxV = dtp
        Next

        vMXCOL = 255
        ' The 0.001 keeps the division finite when every triangle faces the same way. A spread
        ' from -1 to 1 gives 0.999 * 254 / 2.001, about 126.8.
        FindRange = 0.999 * (vMXCOL - 1) / (maxV - minV + 0.001)
    End Function

    ''' <summary>
    ''' Copies the mesh bounding box Bx into the six output arguments.
    ''' </summary>
    Public Sub GetExtents(ByRef xmin As Double, ByRef ymin As Double, ByRef zmin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef zmax As Double)
        xmin = Bx.min.x
        ymin = Bx.min.y
        zmin = Bx.min.z
        xmax = Bx.max.x
        ymax = Bx.max.y
        zmax = Bx.max.z
    End Sub

    ''' <summary>
    ''' Returns -1 for a triangle whose corners A, B, C turn clockwise in plan and 1 otherwise, so
    ''' degenerate triangles also give 1. An index outside 1..TriangleCount gives 0.
    ''' </summary>
    Public Function GetTriangleOrientation(ByRef Index As Integer) As Integer
        Dim T As Triangolo
        Dim P1 As Coord3, P2 As Coord3, P0 As Coord3
        Dim x01 As Double, y01 As Double
        Dim x02 As Double, y02 As Double

        If Index > TriangleCount Or Index <= 0 Then
            GetTriangleOrientation = 0
            Exit Function
        End If

        T = Tr(Index)
        P0 = T.A : P1 = T.B : P2 = T.C
        x01 = P1.x - P0.x
        y01 = P1.y - P0.y
        x02 = P2.x - P0.x
        y02 = P2.y - P0.y

        ' This is the z component of (B - A) x (C - A), and z is ignored. A(0,0), B(1,0), C(0,1)
        ' gives 1 * 1 - 0 * 0 = 1, which is counter-clockwise and returns 1.
        If (x01 * y02 - y01 * x02) < 0 Then
            GetTriangleOrientation = -1
        Else
            GetTriangleOrientation = 1
        End If
    End Function
    ''' <summary>
    ''' Writes the mesh as a VRML 2.0 IndexedFaceSet: a header, a light and material, the point
    ''' list, then one face per triangle.
    ''' </summary>
    Private Sub SaveToFileWRL(ByRef aFileName As String)
        Dim VFreeFile As Short
        Dim i As Integer
        Dim sText As String
        Dim xx As Double, yy As Double, zz As Double
        Dim vettor(3) As Integer

        ' FreeFile supplies an unused file number, which identifies the file to the PrintLine and
        ' FileClose calls.
        VFreeFile = FreeFile()
        FileOpen(VFreeFile, aFileName, OpenMode.Output, OpenAccess.Write)

        sText = "#VRML V2.0 utf8" & vbCrLf
        sText = sText & "#Example Software 2001" & vbCrLf
        sText = sText & "#" & Now & vbCrLf & vbCrLf

        'Inserisco la scala
        sText = sText & "#tx " & 0 & vbCrLf
        sText = sText & "#ty " & 0 & vbCrLf
        'FINE Inserisco la scala

        sText = sText & "DirectionalLight {"
        sText = sText & "  intensity 1"
        sText = sText & "  ambientIntensity 0.6"
        sText = sText & "  direction -0.51834 -0.855175 -0.0000000521541"
        sText = sText & "}"
        sText = sText & "NavigationInfo {headlight FALSE speed 300}"
        sText = sText & "Transform { "
        sText = sText & "children "
        sText = sText & "Shape {appearance " & _
         " Appearance { material  " & _
         " Material { ambientIntensity 0.5 " & _
         " diffuseColor   0.7 0.7 0.7}}"

        PrintLine(VFreeFile, sText)
        PrintLine(VFreeFile)
        sText = "geometry  "
        sText = sText & "DEF Default_DEF_Name"
        sText = sText & vbCrLf & " IndexedFaceSet { "
        sText = sText & vbCrLf & "  coord Coordinate { "
        'Inserisce indici dei vertici : NORMALI
        sText = sText & vbCrLf & "point ["

        sText = sText & vbCrLf
        PrintLine(VFreeFile, sText)

        ' Points are written in vertex order, so a 1-based vertex k becomes VRML index k - 1.
        For i = 1 To PointCount
            Call GetPoint(i, xx, yy, zz, 0)
            ' The terrain's z-up axes become VRML's y-up axes as (x, z, -y), each rounded to 2
            ' decimals. Point (10, 20, 5) is written as 10 5 -20.
            sText = Str(Math.Round(xx, 2)) & " " & _
               Str(Math.Round(zz, 2)) & " " & _
               Str(Math.Round(-yy, 2)) & ","
            PrintLine(VFreeFile, sText)
        Next
        sText = vbCrLf & "]"
        sText = sText & vbCrLf & "}"
        sText = sText & vbCrLf & "coordIndex  [ " & vbCrLf
        PrintLine(VFreeFile, sText)
        For i = 1 To TriangleCount
            Call GetTriangleIndexes(i, vettor(1), vettor(2), vettor(3))

            ' Each face lists B, A, C, which reverses the triangle's winding, and converts to
            ' 0-based indexes, with -1 ending the face. A triangle on vertices 1, 2, 3 becomes 1,
            ' 0, 2, -1.
            sText = "" & vettor(2) - 1 & ", " & _
               vettor(1) - 1 & ", " & _
               vettor(3) - 1 & ", -1, "

            PrintLine(VFreeFile, sText)
        Next

        sText = vbCrLf & "]"
        sText = sText & vbCrLf & "}"
        sText = sText & vbCrLf & "}"
        sText = sText & vbCrLf & "}"
        PrintLine(VFreeFile, sText)

        ' Closing the file releases its number from FreeFile.
        FileClose(VFreeFile)

    End Sub
    ''' <summary>
    ''' Finds the circle inscribed in a triangle through CircleInTriangle and returns its center,
    ''' its radius and its tangent points on sides AB, BC and CA.
    ''' </summary>
    Public Sub GetBestFitInscribedCircle(ByRef IndexOfTriangle As Integer, ByRef xCenter As Double, ByRef yCenter As Double, ByRef Radius As Double, Optional ByRef xTangentAB As Double = 0, Optional ByRef yTangentAB As Double = 0, Optional ByRef xTangentBC As Double = 0, Optional ByRef yTangentBC As Double = 0, Optional ByRef xTangentCA As Double = 0, Optional ByRef yTangentCA As Double = 0)
        '   <Title>
        '   MaxInCircle
        '   </Title>
        '   <Purpose>
        '   Fits the largest circle in the triangle.  Tangents to
        '   sides are returned if desired.
        '   </Purpose>
        '   <Result>
        '   X, Y center of circle, radius and X, Y tangents.
        '   </Result>

        Dim C As Coord3, p1 As Coord3
        Dim p2 As Coord3, p3 As Coord3
        Dim r As Double
        Dim H As Boolean

        ' An out-of-range index returns at once, leaving every output argument as the caller
        ' passed it.
        If IndexOfTriangle <= 0 Or IndexOfTriangle > TriangleCount Then Exit Sub
        If IsNothing(xTangentAB) And IsNothing(yTangentAB) And _
             IsNothing(xTangentBC) And IsNothing(yTangentBC) And _
             IsNothing(xTangentCA) And IsNothing(yTangentCA) Then
            H = True
        End If
        ' CircleInTriangle receives the three stored vertices and returns the center in C, the
        ' radius in r and the tangent points in p1, p2 and p3.
        Call CircleInTriangle(Tr(IndexOfTriangle).A, Tr(IndexOfTriangle).B, Tr(IndexOfTriangle).C, C, r, p1, p2, p3, H)
        xCenter = C.x
        yCenter = C.y
        Radius = r
        ' p1, p2 and p3 map to the AB, BC and CA tangent pairs in that order.
        If Not IsNothing(xTangentAB) Then xTangentAB = p1.x
        If Not IsNothing(yTangentAB) Then yTangentAB = p1.y
        If Not IsNothing(xTangentBC) Then xTangentBC = p2.x
        If Not IsNothing(yTangentBC) Then yTangentBC = p2.y
        If Not IsNothing(xTangentCA) Then xTangentCA = p3.x
        If Not IsNothing(yTangentCA) Then yTangentCA = p3.y
    End Sub
    ''' <summary>
    ''' Computes the plan circumcenter of a triangle by solving the two perpendicular-bisector
    ''' equations of sides p1p2 and p2p3 with Cramer's rule; z is ignored.
    ''' </summary>
    Public Sub GetCircumCenter(ByRef IndexOfTriangle As Integer, ByRef xCenter As Double, ByRef yCenter As Double, ByRef Radius As Double)
        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim e As Double
        Dim f As Double
        Dim g As Double
        Dim i As Double
        Dim m As Double
        Dim Center As Coord3, p3 As Coord3
        Dim p1 As Coord3, p2 As Coord3

        If IndexOfTriangle <= 0 Or IndexOfTriangle > TriangleCount Then Exit Sub

        p1 = Tr(IndexOfTriangle).A
        p2 = Tr(IndexOfTriangle).B
        p3 = Tr(IndexOfTriangle).C
        ' a, b and c, d are the edge vectors p1 - p2 and p2 - p3, while e, f and g, i are the
        ' matching differences of squared coordinates that form the right-hand sides.
        a = p1.x - p2.x
        b = p1.y - p2.y
        c = p2.x - p3.x
        d = p2.y - p3.y
        e = p1.x * p1.x - p2.x * p2.x
        f = p1.y * p1.y - p2.y * p2.y
        g = p2.x * p2.x - p3.x * p3.x
        i = p2.y * p2.y - p3.y * p3.y
        ' m is twice the cross product of the two edges, so it is zero exactly when the three
        ' points are collinear.
        m = 2 * (a * d - b * c)

        ' For collinear points no output is written. Example: p1(0,0), p2(2,0), p3(0,2) give m 8
        ' and center (8 / 8, 8 / 8) = (1, 1), which is the hypotenuse midpoint, with radius
        ' Sqrt(2), about 1.414.
        If m Then
            Center.x = (d * (e + f) - b * (g + i)) / m
            Center.y = (a * (g + i) - c * (e + f)) / m
            Radius = Sqrt((p1.x - Center.x) ^ 2 + (p1.y - Center.y) ^ 2)

            xCenter = Center.x
            yCenter = Center.y
        End If
    End Sub
    ''' <summary>
    ''' Returns this terrain retriangulated with the path outline as a hole, merged with a solid
    ''' made of an excavation floor and its walls. LastErrorCode reports the outcome.
    ''' </summary>
    Public Function Excavation(ByRef path As PointList, _
                                    ByRef Height As Double, _
                        Optional ByRef pCon As Collection = Nothing, _
                        Optional ByRef mode As Integer = 0, _
                        Optional ByRef Shrink As Double = 0) As TriangleMesh

        '********************************************************************************************************************************************************
        '  VARIABILI
        ' Path parametro in ingresso, rappresenta i punti del vertice del terreno 3D
        ' Height parametro in ingresso, rappresenta la profondita dello scavo
        ' pCon, rappresenta le curve a sfioraggio
        ' mode, indica la tipologia di scavo - 0 : abbassamento di Height rispetto alla quota originale
        '                                    - 1 : fisso alla quota Height
        '                                    - 2 : quote del fondo vincolate alle quote del path
        ' Shrink, rappresenta il restringimento del contorno del fondo scavo

        ' per ogni vertice del terreno individua le cordinate con il PUNTO sul MODELLO
        Dim Tri As New Triangulator
        Dim i As Integer
        Dim nodo1 As Coord3
        Dim nodo4 As Coord3
        Dim Splines As New PointList
        Dim Profile As New PointList
        Dim Vlist As New PointList
        Dim ArrCally As Collection = New Collection
        Dim work As TriangleMesh = New TriangleMesh
        Dim profMesh As TriangleMesh = New TriangleMesh
        Dim SM As SolidMesh = New SolidMesh
        Dim VXface As cFace
        Dim Path1(), Path2() As Coord3
        Dim nCrossVert As Integer
        Dim q As Integer
        Dim Ya As Double, XL As Double

        ' The error code is reset first, so the caller can tell whether this call set it.
        LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        ' solo polilinee e poligoni
        If Not path.Model = Triangulator.cEnumModel.tdPolyLine Then
            If Not path.Model = Triangulator.cEnumModel.tdPolygon Then
                LastErrorCode = Triangulator.cExitCodes.ecWrongPolygon
                Return Nothing
            End If
        End If

        ' path chiuso
        path.GetPoint(1, nodo1.x, nodo1.y, nodo1.z, 0)
        path.GetPoint(path.Count, nodo4.x, nodo4.y, nodo4.z, 0)
        ' When the ends differ by more than 0.001 in x or y, the first point is appended to close
        ' the path. This changes the caller's path object.
        If Abs(nodo1.x - nodo4.x) > 0.001 Or Abs(nodo1.y - nodo4.y) > 0.001 Then
            path.AddVertex(nodo1.x, nodo1.y, nodo1.z, 0)
        End If

        ' trova la sezione trasversale
        Splines = GetCrossSection(path, True)

        ' trova il vertice sulla sezione trasversale
        Profile.Model = Triangulator.cEnumModel.csHole
        ' per tutti i punti
        For i = 1 To Splines.Count
            ' Profile is a copy of the cross section, flagged as a hole, so the triangulator
            ' leaves no triangles inside the cut.
            Splines.GetPoint(i, nodo1.x, nodo1.y, nodo1.z, 0)
            Profile.AddVertex(nodo1.x, nodo1.y, nodo1.z, 0)
        Next i

        ' chiude l'hole
        Splines.GetPoint(1, nodo1.x, nodo1.y, nodo1.z, 0)
        Profile.GetPoint(Profile.Count, nodo4.x, nodo4.y, nodo4.z, 0)
        ' The hole is closed the same way as the path, within 0.001 in plan.
        If Abs(nodo1.x - nodo4.x) > 0.001 Or Abs(nodo1.y - nodo4.y) > 0.001 Then
            Profile.AddVertex(nodo1.x, nodo1.y, nodo1.z, 0)
        End If

        ' costruisce la destinazione per la triangolazione
        ArrCally.Add(Profile)
        Profile = Nothing

        ' per tutti i punti del terreno
        For q = 1 To PointCount
            ' Every current terrain vertex feeds the new triangulation, so the surface outside the
            ' hole keeps its points.
            Vlist.AddVertex(Vert(q).x, Vert(q).y, Vert(q).z, 0)
        Next

        ' per tutte le curve a sfioraggio
        If Not pCon Is Nothing Then
            For q = 1 To pCon.Count()
                ArrCally.Add(pCon.Item(q))
            Next
        End If

        ' visita tutte le relazioni
        For q = 1 To ArrCally.Count()
            ' Each hole or constraint list is related to the vertex list with PointListRelations
            ' before triangulation.
            Vlist.PointListRelations(ArrCally.Item(q), 0)
        Next q

        ' Tri.LastErrorCode is checked after Initialise and again after GetTriangleMesh; on any
        ' error the rest is skipped.
        Tri.Initialise(Vlist, ArrCally)
        LastErrorCode = Tri.LastErrorCode
        If LastErrorCode = Triangulator.cExitCodes.ecNoErrors Then

            ' triangola
            work = Tri.GetTriangleMesh
            LastErrorCode = Tri.LastErrorCode
            If LastErrorCode = Triangulator.cExitCodes.ecNoErrors Then

                ' cicla tutte le intersezioni e forza in quota
                ReDim Path1(0 To Splines.Count)
                ' Path1 holds the cross-section points from index 1 up; index 0 is unused.
                For q = 1 To Splines.Count
                    Splines.GetPoint(q, nodo1.x, nodo1.y, nodo1.z, 0)
                    Path1(q) = nodo1
                Next q

                ' caso vincolo ad una altezza specifica
                If mode = 2 Then
                    ' In mode 2, floor heights come from the path's own z values instead of the
                    ' cross section.
                    nCrossVert = path.Count
                    ReDim Path2(0 To nCrossVert)
                    For q = 1 To nCrossVert
                        path.GetPoint(q, Path2(q).x, Path2(q).y, Path2(q).z, 0)
                    Next q

                    ' cicla per punti
                    For q = 1 To Splines.Count
                        nodo1 = Path1(q)

                        ' cicla per tratti
                        For i = 1 To nCrossVert - 1
                            ' vertice nella sezione più vicino ( 0.1 mm )
                            If Abs(Path2(i).x - nodo1.x) < 0.001 And Abs(Path2(i).y - nodo1.y) < 0.001 Then
                                ' A section point that matches a path vertex within 0.001 in x and
                                ' y takes that vertex's z exactly.
                                Path1(q).z = Path2(i).z
                                Exit For
                            End If

                            ' punto sul segmento - forza a quota proporzionale alla distanza tra sezione e punto
                            If PntOnLine(Path2(i).x, Path2(i).y, Path2(i + 1).x, Path2(i + 1).y, nodo1.x, nodo1.y) = 2 Then
                                ' A3Dist is the 3D length of the segment and D2Dist its plan
                                ' length; their ratio turns a plan distance into a distance along
                                ' the slope.
                                Dim A3Dist As Double = cdist3(Path2(i), Path2(i + 1))
                                Dim D2Dist As Double = cdist(Path2(i), Path2(i + 1))
                                Dim DAB2Dist As Double = cdist(Path2(i), nodo1)
                                ' Ya is the rise, on the segment's slope, over the plan distance
                                ' from Path2(i). It is applied to Path2(i).z toward Path2(i + 1).z. Example:
                                ' segment (0,0,0) to (3,0,4) gives A3Dist 5 and D2Dist 3; a point
                                ' 1.5 along gives XL 2.5, Ya = Sqrt(|2.25 - 6.25|) = 2 and z 2.
                                XL = DAB2Dist * A3Dist / D2Dist
                                Ya = Math.Sqrt(Math.Abs(DAB2Dist * DAB2Dist - XL * XL))

                                ' Sign sets whether the rise goes up or down, following the
                                ' segment from Path2(i) to Path2(i + 1). A point that matches no
                                ' vertex or segment keeps its cross-section z.
                                Path1(q).z = Path2(i).z + Sign(Path2(i + 1).z - Path2(i).z) * Ya
                                Exit For
                            End If
                        Next i
                    Next q
                End If

                ' diminuzione vertici esterni
                If Not Shrink = 0 Then
                    ' ShrinkPoly works on Path1 only, so the floor outline is adjusted while the
                    ' top ring from Splines is unchanged.
                    Call ShrinkPoly(Path1, Splines.Count, Shrink)
                End If

                ' costruzione fondo scavo
                For q = 1 To Splines.Count
                    nodo1 = Path1(q)

                    'selezione tipo abbassamento
                    If mode = 0 Then
                        ' Mode 0 lowers each point by Height and mode 1 puts it at the fixed level
                        ' Height, so z 100 with Height 3 gives 97 or 3. Mode 2 keeps the z found
                        ' above.
                        nodo1.z = nodo1.z - Height
                    ElseIf mode = 1 Then
                        nodo1.z = Height
                    End If

                    ' Solid vertices 1..n are the floor ring in section order.
                    SM.AddVertex(nodo1.x, nodo1.y, nodo1.z)
                Next q

                ' costruzione testa scavo
                For q = 1 To Splines.Count
                    ' Vertices n + 1..2n are the top ring at the cross-section heights, in the
                    ' same order, so vertex q on the floor lies under vertex n + q on top.
                    Splines.GetPoint(q, nodo1.x, nodo1.y, nodo1.z, 0)
                    SM.AddVertex(nodo1.x, nodo1.y, nodo1.z)
                Next q

                ' costruzione testa
                VXface = New cFace
                ' The first face spans indexes 1..nCrossVert, which is the floor ring; it is
                ' flagged as non-planar because those points can have different z.
                nCrossVert = Splines.Count
                For q = 1 To nCrossVert
                    VXface.Indexes.Add(q)
                Next

                'Caso di Face non planare
                VXface.UnPlanarFace = True
                SM.Faces.Add(VXface)

                ' costruzione sponde (facce rettangolari)
                For q = 1 To nCrossVert - 1
                    ' Each wall quad joins floor edge q, q + 1 to the top vertices above it. With
                    ' n 4 this gives (1,2,6,5), (2,3,7,6) and (3,4,8,7).
                    VXface = New cFace

                    VXface.Indexes.Add(q)
                    VXface.Indexes.Add(q + 1)
                    VXface.Indexes.Add(nCrossVert + q + 1)
                    VXface.Indexes.Add(nCrossVert + q)

                    SM.Faces.Add(VXface)
                Next q

                ' una al primo q = nCrossVert
                VXface = New cFace
                ' The last wall wraps from vertex n back to 1; with n 4 it is (4,1,5,8).
                VXface.Indexes.Add(nCrossVert)
                VXface.Indexes.Add(1)
                VXface.Indexes.Add(nCrossVert + 1)
                VXface.Indexes.Add(nCrossVert * 2)
                SM.Faces.Add(VXface)

                ' LastErrorCode now holds the SolidMesh result, but the merge below runs whatever
                ' its value.
                profMesh = SM.GetTriangleMesh
                LastErrorCode = SM.LastErrorCode

                ' merge
                work.MergeTriangleMesh(profMesh, True)

                ' pulisce
                For q = 1 To ArrCally.Count()
                    ' Removing item 1 again and again empties the collection, because the loop
                    ' bound is read once and the remaining items shift down after each removal.
                    ArrCally.Remove(1)
                Next
            End If
        End If

        'legenda: 
        'work = triangolazione dello scavo
        'profMesh = solidMesh, mesh da unire alla triangolazione precedente
        'VXface = Face, faccia che occorreva per la costruzione dela solidMesh
        'ArrCally = curve a sfioraggio
        'SM = solidMesh
        'Profile = Hole
        'Path1() = vertici del path, variabile temporanea
        'Splines = curve interne o path
        profMesh = Nothing
        ' Only local references are released; the returned mesh stays referenced through the
        ' function result.
        VXface = Nothing
        SM = Nothing
        ArrCally = Nothing
        Profile = Nothing
        Splines = Nothing

        ' ritorno il volume Scavo
        Excavation = work
        ' When initialisation fails the result is the empty mesh created at the start, and when
        ' triangulation fails it is whatever Tri returned. LastErrorCode says which case applied.
        work = Nothing

    End Function

End Class
