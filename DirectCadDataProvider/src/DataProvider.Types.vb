' Defines the value types the drawing library stores and serializes: 2D and 3D coordinates,
' bounding boxes, a font description with a text round trip, and the shape record with growable
' vertex arrays. Points move down in dimension through the ToCoord, ToCoord2 and ToBox
' conversions, which copy only x and y. Boxes are filled by calling Init first and then feeding
' every point to FromCoord2 or FromCoord. Record keeps its vertex and screen-point arrays 1-based
' behind counters and grows them on demand. Option Compare Text makes every string comparison in
' this file case-insensitive.
Option Compare Text

Partial Public Class DataProvider

    <Serializable()>
    Public Structure Coord2
        Dim x As Double
        Dim y As Double
        Dim t As Integer
        ''' <summary>
        ''' Copies only x and y; t is dropped and the other members of the returned Coord keep their
        ''' defaults.
        ''' </summary>
        Function ToCoord() As Coord
            ToCoord.x = x
            ToCoord.y = y
        End Function

        ''' <summary>
        ''' Overwrites this structure's x and y in place and returns a copy of Me; with no declared
        ''' return type the copy comes back as Object.
        ''' </summary>
        Function FromPoint(_x As Double, _y As Double)
            x = _x
            y = _y
            Return Me
        End Function

        ''' <summary>
        ''' t is left at 0.
        ''' </summary>
        Sub New(_x As Double, _y As Double)
            x = _x
            y = _y
        End Sub
    End Structure

    <Serializable()> _
    Public Structure Coord3
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim t As Double
        Dim m As String
        Dim cs As Coord
        ''' <summary>
        ''' z, t, m and cs are dropped, and the returned Coord2 gets t = 0.
        ''' </summary>
        Function ToCoord2() As Coord2
            ToCoord2.x = x
            ToCoord2.y = y
        End Function
        Function ToCoord() As Coord
            ToCoord.x = x
            ToCoord.y = y
        End Function
    End Structure


    <Serializable()>
    Public Structure Box3
        Dim Min As Coord3
        Dim Max As Coord3
        ''' <summary>
        ''' Projects onto the xy plane, so the z extent is lost.
        ''' </summary>
        Function ToBox2() As Box2
            ToBox2.Min = Min.ToCoord2
            ToBox2.Max = Max.ToCoord2
        End Function
        Function Width() As Double
            Return Max.x - Min.x
        End Function
        Function Height() As Double
            Return Max.y - Min.y
        End Function
        Function Depth() As Double
            Return Max.z - Min.z
        End Function
    End Structure

    <Serializable>
    Public Structure Box2
        Dim Min As Coord2
        Dim Max As Coord2
        Function ToBox() As Box
            ToBox.Min = Min.ToCoord
            ToBox.Max = Max.ToCoord
        End Function
        ''' <summary>
        ''' Only an extent of exactly zero counts as empty. A box fresh from Init, with no point
        ''' added, has a negative extent and is not reported empty.
        ''' </summary>
        Function IsEmpty() As Boolean
            IsEmpty = (Max.x - Min.x = 0 Or Max.y - Min.y = 0)
        End Function
        Function Width() As Double
            Return Max.x - Min.x
        End Function
        Function Height() As Double
            Return Max.y - Min.y
        End Function

        ''' <summary>
        ''' Starts from inverted extremes so the first FromCoord2 sets both corners. Example: Init,
        ''' then (2,5) and (-1,3), gives Min (-1,3) and Max (2,5).
        ''' </summary>
        Sub Init()
            Min.x = Double.MaxValue
            Min.y = Double.MaxValue
            Max.x = Double.MinValue
            Max.y = Double.MinValue
        End Sub
        ''' <summary>
        ''' Each axis is widened independently, so the box is the smallest one holding every point
        ''' fed so far.
        ''' </summary>
        Sub FromCoord2(p As Coord2)
            If p.x < Min.x Then Min.x = p.x
            If p.y < Min.y Then Min.y = p.y
            If p.x > Max.x Then Max.x = p.x
            If p.y > Max.y Then Max.y = p.y
        End Sub

    End Structure

    <Serializable()> _
    Structure Box
        Dim Min As Coord
        Dim Max As Coord
        Function ToBox2() As Box2
            ToBox2.Min = Min.ToCoord2
            ToBox2.Max = Max.ToCoord2
        End Function
        Function IsEmpty() As Boolean
            IsEmpty = (Max.x - Min.x = 0 Or Max.y - Min.y = 0)
        End Function
        ''' <summary>
        ''' Width and Height come back as Integer, not Double as in Box2.
        ''' </summary>
        Function Width() As Integer
            Return Max.x - Min.x
        End Function
        Function Height() As Integer
            Return Max.y - Min.y
        End Function

        ''' <summary>
        ''' Max starts at -Integer.MaxValue rather than Integer.MinValue. This still works as a
        ''' sentinel for any point within the Integer range.
        ''' </summary>
        Sub Init()
            Min.x = Integer.MaxValue
            Min.y = Integer.MaxValue
            Max.x = -Integer.MaxValue
            Max.y = -Integer.MaxValue
        End Sub
        Sub FromCoord(p As Coord)
            If p.x < Min.x Then Min.x = p.x
            If p.y < Min.y Then Min.y = p.y
            If p.x > Max.x Then Max.x = p.x
            If p.y > Max.y Then Max.y = p.y
        End Sub
        ''' <summary>
        ''' Returns 0 when Box is disjoint from this box on either axis, 1 when it lies strictly
        ''' inside, and 2 otherwise. Both branches run the same tests, so invert does not change the
        ''' result. Example with this box at (0,0)-(10,10): (2,2)-(5,5) gives 1, (11,0)-(12,5) gives
        ''' 0, and (0,2)-(5,5) gives 2 because an edge that touches fails the strict test.
        ''' </summary>
        Function Compare(Box As Box, Optional ByRef invert As Boolean = False) As Int16
            'usato in a.PointOnObj per vedere se un oggetto ? dentro o fuori dal box di confine
            If invert Then

                'se l'oggetto ? fuori chiamo direttamente punto in poligono
                If Box.Max.x < Min.x Or Box.Max.y < Min.y Or
                Box.Min.x > Max.x Or Box.Min.y > Max.y Then Return 0

                'se l'oggetto ? dentro chiamo direttamente punto in poligono
                If Box.Max.x < Max.x And Box.Max.y < Max.y And
                Box.Min.x > Min.x And Box.Min.y > Min.y Then Return 1

            Else

                'se l'oggetto Box ? fuori rispetto a questo Box non serve fare altri controlli
                If Box.Max.x < Min.x Or Box.Max.y < Min.y Or
               Box.Min.x > Max.x Or Box.Min.y > Max.y Then Return 0

                'se il Box intero ? dentro all'oggetto Box non serve fare altri controlli
                If Box.Max.x < Max.x And Box.Max.y < Max.y And
                   Box.Min.x > Min.x And Box.Min.y > Min.y Then Return 1

            End If

            ' Reached on partial overlap or a shared edge, where the caller still has to test the
            ' object itself.
            Return 2


        End Function
    End Structure


    'Classi For Save data on Disk
    <Serializable()> _
    Public Structure FontDef
        ''' <summary>
        ''' Every field except Color and FixedText is written by ToString and read back by
        ''' FromString, in a fixed token order.
        ''' </summary>
        Dim Name As String 'string INI
        Dim Size As Double 'double INI
        Dim [Fixed] As Integer 'longint INI
        Dim Bold As Integer 'longint INI
        Dim Italic As Integer 'longint INI
        Dim Color As Integer     'equivalente a text fontcolor
        Dim Position As dcTextPosition
        Dim DeltaV As Coord
        Dim DeltaW As Coord2
        Dim Angle As Single 'in Degree
        Dim RectArea As Box2
        Dim FixedText As Integer
        Dim Trasparency As Integer
        ''' <summary>
        ''' Sets only the name, size, bold, italic, colour and position on this instance and returns
        ''' a copy. Every other field keeps its current value.
        ''' </summary>
        Function GetDefault() As FontDef
            Me.Name = "Segoe UI"
            Me.Size = 10
            Me.Bold = 0
            Me.Italic = 0
            Me.Color = &HFF000000
            Me.Position = dcTextPosition.dcFromGivenPoint
            GetDefault = Me
        End Function
        ''' <summary>
        ''' Expects the layout ToString writes: a leading Font token then 16 values, 17 tokens in
        ''' all between braces. Any text without a brace falls back to GetDefault. A value that
        ''' fails TryParse is left at zero rather than raising an error. A name containing a pipe or
        ''' a brace changes the token count and triggers the exception.
        ''' </summary>
        Sub FromString(s As String)
            Dim tok() As String
            Dim separators As String = "|"
            Try
                If Not s.Contains("{") Then
                    GetDefault()
                    Exit Sub
                End If
                ' All braces are removed, not only the outer pair, before splitting on the pipe.
                s = s.Replace("{", "").Replace("}", "")
                tok = Split(s, separators)
                If tok.Length <> 17 Then Throw New System.Exception("Font.FromString Error. Try to delete configuration file and let rebuild by framework")
                Me.Name = tok(1)
                ' The numbers are parsed with the current culture, which matches the culture
                ' ToString used to write them only when it is the same.
                Double.TryParse(tok(2), Me.Size)
                Integer.TryParse(tok(3), Me.Fixed)
                Integer.TryParse(tok(4), Me.Bold)
                Integer.TryParse(tok(5), Me.Italic)
                Integer.TryParse(tok(6), Me.Position)
                Double.TryParse(tok(7), Me.DeltaV.x)
                Double.TryParse(tok(8), Me.DeltaV.y)
                Double.TryParse(tok(9), Me.DeltaW.x)
                Double.TryParse(tok(10), Me.DeltaW.y)
                Single.TryParse(tok(11), Me.Angle)
                With Me.RectArea
                    Double.TryParse(tok(12), .Min.x)
                    Double.TryParse(tok(13), .Min.y)
                    Double.TryParse(tok(14), .Max.x)
                    Double.TryParse(tok(15), .Max.y)
                End With
                Integer.TryParse(tok(16), Me.Trasparency)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Position is written as its number, which FromString reads back with Integer.TryParse.
        ''' Color and FixedText are not included in the string.
        ''' </summary>
        Overrides Function ToString() As String
            Dim separators As String = "|"
            Dim s As String
            s = "{Font" + separators + Name + separators + Size.ToString() + separators + Fixed.ToString() + separators + Bold.ToString() + separators + Italic.ToString()
            s = s & separators & Position & separators & DeltaV.x.ToString() & separators & DeltaV.y.ToString() & separators & DeltaW.x.ToString() & separators & DeltaW.y.ToString() & separators & Angle.ToString()
            With RectArea
                s = s & separators & .Min.x.ToString() & separators & .Min.y.ToString() & separators & .Max.x.ToString() & separators & .Max.y.ToString()
            End With
            s = s & separators & Trasparency.ToString() & "}"
            ToString = s
        End Function

    End Structure

    ''' <summary>
    ''' Saved font strings hold these values as numbers (0 to 3), so reordering the members changes
    ''' the meaning of existing strings.
    ''' </summary>
    <Serializable()> _
    Public Enum dcTextPosition
        dcCentralLine
        dcFromGivenPoint
        dcOnPath
        dcTextArea
    End Enum

    ''' <summary>
    ''' Vert and UV are used from index 1; index 0 stays unused. nv and nUV count the filled
    ''' entries, and the private MaxVert is the shared capacity of both arrays.
    ''' </summary>
    <Serializable()> _
    Public Structure Record
        Dim Model As csShapes
        Dim Style As String
        Dim Vert() As Coord3
        Dim nv As Integer
        Dim Text As String
        Dim Font As FontDef
        Dim Source As String
        Dim Radius As Double
        Dim Angle As Single
        Dim ArcS As Single
        Dim ArcE As Single
        Dim Selected As Boolean
        Dim h As Integer
        Dim wp As Double
        Dim hp As Double
        Dim Ext As Box2
        Dim oType As csShapes
        Dim pts() As Coord2
        Dim Count As Integer
        Dim Color As Integer
        Dim FillColor As Integer
        Dim DrawWidth As Integer
        Dim DrawStyle As Integer
        Dim FontAngle As Single
        Dim ArcStart As Double
        Dim ArcEnd As Double
        Dim MaskColor As Integer
        Dim Width As Double
        Dim Height As Double
        Dim UserDouble As Double
        Dim UserString As String
        Dim UserSingle As Single
        Dim UserInt As Integer
        Dim Tag As Object
        Dim Filled As Integer 'poligoni
        Dim Closed As Integer 'poligoni
        Dim Border As Integer 'poligoni
        Dim UV() As Coord
        Dim nUV As Integer
        Private MaxVert As Integer
        Dim UnTransform As Boolean 'indica se sono oggetti posizionati nel world Coord o nel monitor Coord
        Dim Visibility As Integer

        ''' <summary>
        ''' Rebuilds the vertex lists through AddVertex and AddPoint. Only x and y of each vertex
        ''' survive, and the UV points go through AddPoint's Integer parameters. Fields not assigned
        ''' below, such as Style, Angle, Selected, Ext, the user fields, Tag and Visibility, are
        ''' left at their defaults in the clone.
        ''' </summary>
        Function Clone() As Record
            'Ok per poligono guscio o poligoni de mar
            Clone.Initialize()
            For i = 1 To nv
                Clone.AddVertex(Vert(i).x, Vert(i).y)
            Next
            For i = 1 To nUV
                Clone.AddPoint(UV(i).x, UV(i).y)
            Next
            Clone.Model = Model
            Clone.oType = oType
            Clone.Text = Text
            Clone.Font = Font
            Clone.Radius = Radius
            Clone.oType = oType
            Clone.Filled = Filled
            Clone.Closed = Closed
            Clone.Border = Border
            Clone.Color = Color
            Clone.DrawStyle = DrawStyle
            Clone.FillColor = FillColor
            Clone.DrawWidth = DrawWidth
            Clone.Source = Source
        End Function
        ''' <summary>
        ''' Discards any existing vertices and points. The capacity restarts at 10, so each array
        ''' spans 0 to 10.
        ''' </summary>
        Sub Initialize()
            nv = 0
            nUV = 0
            MaxVert = 10
            ReDim Vert(0 To MaxVert)   'coordinate World in DWG
            ReDim UV(0 To MaxVert)      'coordinate Windows
        End Sub
        ''' <summary>
        ''' Does not change nv. The arrays are doubled only once per call, so idx must stay within
        ''' the doubled capacity.
        ''' </summary>
        Sub SetVertex(idx As Integer, x As Double, y As Double)

            ' A default Record has MaxVert 0, so the first write allocates the arrays lazily.
            If MaxVert = 0 Then Call Initialize()
            If idx >= MaxVert Then Call ReallocateObjectArray()

            Vert(idx).x = x
            Vert(idx).y = y

        End Sub
        ''' <summary>
        ''' Increments before writing, so the first vertex lands at index 1 and the returned value
        ''' is its index. Example: with capacity 10, the tenth vertex triggers doubling to 20 before
        ''' it is stored.
        ''' </summary>
        Function AddVertex(x As Double, y As Double) As Integer

            If MaxVert = 0 Then Call Initialize()
            nv += 1
            If nv >= MaxVert Then Call ReallocateObjectArray()

            Vert(nv).x = x
            Vert(nv).y = y

            Return nv

        End Function

        ''' <summary>
        ''' Shares MaxVert with the vertex list, so growth triggered by either counter resizes both
        ''' arrays.
        ''' </summary>
        Function AddPoint(x As Integer, y As Integer) As Integer


            If MaxVert = 0 Then Call Initialize()
            nUV += 1
            If nUV >= MaxVert Then Call ReallocateObjectArray()

            UV(nUV).x = x
            UV(nUV).y = y

            Return nUV

        End Function

        ''' <summary>
        ''' Doubles the capacity and resizes both arrays together, keeping their contents, so they
        ''' always have the same length.
        ''' </summary>
        Private Sub ReallocateObjectArray()
            'Finito l'array di  oggetti ?necessario raddoppiare la capacit? prima di aggiungere nuovi oggetti
            'e trasferire i vecchi
            MaxVert *= 2

            ReDim Preserve Vert(0 To MaxVert)
            ReDim Preserve UV(0 To MaxVert)

        End Sub

    End Structure

    Enum dcTools
        None
        Selection
        Point
        ZoomPan
        Rectangle
        Line
        ZoomWindow
        Picture
        Text
    End Enum

    Structure rText
        Dim Text As String
        Dim FontName As String
        Dim FontSize As Double
        Dim Color As Integer
    End Structure

    <Serializable()> _
    Structure rkMLine
        Dim Flag As Byte
        Dim v1 As Coord3
        Dim v2 As Coord3
    End Structure

    <Serializable()> _
    Structure XY
        Dim X As Double
        Dim Y As Double
    End Structure

    Structure rScanLine
        Dim y As Double
        Dim x1 As Double
        Dim x2 As Double
    End Structure

    Structure Vertex
        Dim L As Coord3
        Dim w As Coord3
        Dim v As Coord2
        Dim Hide As Boolean
        Dim iText As Integer
        Dim ispt As Boolean
        Dim C As Integer
    End Structure

    Structure Box2D
        Dim xmin As Single
        Dim ymin As Single
        Dim xmax As Single
        Dim ymax As Single
    End Structure

    Structure Box3D
        Dim xmin As Double
        Dim ymin As Double
        Dim zmin As Double
        Dim xmax As Double
        Dim ymax As Double
        Dim zmax As Double
    End Structure

    Structure rPolygon
        Dim nVert As Integer                    ' Vertices count
        Dim vidx() As Integer                 ' Vertex array
        Dim t() As Coord2
        Dim Box3 As Box3D                 ' associated bounding box
        Dim normal_w As Coord3
        Dim normal_L As Coord3
        Dim Color As Integer
        Dim Texture As String
        Dim TexturePool As Integer
    End Structure

    Structure rzBuffer
        Dim iObj As Integer
        Dim iPoly As Integer
    End Structure

    ''' <summary>
    ''' The explicit values fix each shape's number. TextDPI is 14 even though it is listed among
    ''' the text kinds.
    ''' </summary>
    Public Enum csShapes
        None = 0
        Point = 1
        Line = 2
        TextVector = 3
        TextTrueType = 4
        TextDPI = 14
        Circle = 5
        Arc = 6
        Polygon = 7
        Bezier = 8
        Polyline = 9
        Picture = 10
        Arc3Point = 11
        Dxf = 12
        Rectangle = 13
    End Enum

    ''' <summary>
    ''' nl counts the entries of L that are in use.
    ''' </summary>
    <Serializable()> _
    Public Structure Rami
        Dim Quota As Double
        Dim L() As linee
        Dim nl As Integer
    End Structure

    ''' <summary>
    ''' nCor counts the points of cor that are in use.
    ''' </summary>
    <Serializable()> _
    Public Structure Catena
        Dim Quota As Double
        Dim cor() As XY
        Dim nCor As Integer
        Dim chiusa As Byte
    End Structure

    <Serializable()> _
    Public Structure TabSect
        Dim v1 As Coord3
        Dim v2 As Coord3
        Dim DistP As Double
        Dim DistTot As Double
        Dim Slope1 As Single
        Dim Slope2 As Single
        Dim Description As String
    End Structure

    Structure TRIVERTEX
        Dim x As Integer
        Dim y As Integer
        Dim Red As Short
        Dim Green As Short
        Dim Blue As Short
        Dim Alpha As Short
    End Structure

    Structure GRADIENT_RECT
        Dim UpperLeft As Integer
        Dim LowerRight As Integer
    End Structure

    Structure GRADIENT_TRIANGLE
        Dim Vertex1 As Integer
        Dim Vertex2 As Integer
        Dim Vertex3 As Integer
    End Structure

    <Serializable()> _
    Structure edge
        Dim p1 As Integer
        Dim p2 As Integer
    End Structure

    <Serializable()> _
    Structure label_type
        Dim Quota As Double 'quota
        Dim Pt As Coord3
        Dim Angle As Single
    End Structure

    <Serializable()> _
    Structure linee
        Dim x1 As Double
        Dim y1 As Double
        Dim z1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim z2 As Double
    End Structure

    <Serializable()> _
    Structure TLine
        Dim A As Coord
        Dim B As Coord
        Dim idx As Integer
    End Structure

    <Serializable()> _
    Structure sTLine
        Dim P1 As Coord
        Dim P2 As Coord
        Dim Color As Integer
    End Structure


        <Serializable()> _
        Structure triangleint
            Dim p1 As Integer
            Dim p2 As Integer
            Dim P3 As Integer
        End Structure

        <Serializable()> _
    Structure rPointTree
            Dim idx() As XY
            Dim n As Integer
        End Structure


        <Serializable()> _
        Structure Triangolo
            Dim A As Coord3
            Dim b As Coord3
            Dim C As Coord3
            Dim Color As Integer
            Dim Selected As Boolean
            Dim Group As Integer
        End Structure


        <Serializable()> _
        Structure TriMin
            Dim idx As triangleint
            Dim Color As Integer
            Dim Group As Integer
        End Structure

        Structure DEMimg
            Dim Col() As Integer
        End Structure

        <Serializable()> _
    Structure rVor
            Dim A As Integer
            Dim b As Integer
            Dim TriIdx As Integer
            Dim Done As Boolean
            Dim eShared As Integer
        End Structure

        Structure RGB_Wrapper
            Dim R As Byte
            Dim G As Byte
            Dim b As Byte
            Dim A As Byte
        End Structure

    <Serializable()> _
    Structure rQuad
        Dim v1 As Coord3
        Dim v2 As Coord3
        Dim v3 As Coord3
        Dim v4 As Coord3
    End Structure

    ''' <summary>
    ''' np counts the entries of prop that are in use.
    ''' </summary>
    <Serializable()> _
    Structure attr_grp_type
        Dim prop() As attr_type
        Dim np As Integer 'numero proprieta'
        Dim deleted As Boolean 'identificatore
    End Structure


    <Serializable()> _
    Structure attr_type
        Dim key As String
        Dim value As String
    End Structure


End Class
