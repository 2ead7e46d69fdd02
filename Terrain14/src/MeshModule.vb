' QuadMesh keeps a list of four-corner quads, and SolidMesh keeps a vertex array plus a collection
' of polygon faces that refer to those vertices by number. Both turn their contents into a
' TriangleMesh. QuadMesh splits each quad along one diagonal, while SolidMesh triangulates each
' face, either directly or through Triangulator or AnisotropicTriangulator. QuadMesh also tracks a
' bounding box in Bx as quads are added, and SaveToTXT uses it to recentre, scale and texture
' every quad it writes. In SolidMesh, Add3DBox and ExtrudePointList must add their vertices before
' their faces, because face indexes are counted from VertexCount as it stood when the builder
' started.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("QuadMesh_NET.QuadMesh")> Public Class QuadMesh
	
	
	Public Model As Triangulator.cEnumModel
	''' <summary>
	''' Grown by ReDim Preserve Quads(QuadCount), so entries are used from 1 to QuadCount and slot 0
	''' is never filled.
	''' </summary>
	Dim Quads() As DirectCadDataProvider.DataProvider.rQuad
	Public QuadCount As Integer 'number of quads
	
	'internal
	Dim Bx As DirectCadDataProvider.DataProvider.Box3
	
	''' <summary>
	''' Each quad is split along the v1-v3 diagonal into (v1,v2,v3) and (v3,v4,v1), keeping the
	''' corner order for both triangles. A separate list collects each corner whose plan position is
	''' not already present, and those points are appended to the mesh after all the triangles.
	''' </summary>
	Public Function GetTriangleMesh() As TriangleMesh
        Dim n As Integer
        Dim c1, c2, c3 As DirectCadDataProvider.DataProvider.Coord3
        Dim i As Integer
        Dim TriMesh As TriangleMesh
		
		TriMesh = New TriangleMesh
		
		Dim Verts As PointList
		Verts = New PointList
		
		For i = 1 To QuadCount
			
			With Quads(i)
				
				'first triangle
                c1 = .v1
                c2 = .v2
                c3 = .v3
				
				'normalmente viene eliminato se è point
				If Verts.FindPoint(c1.x, c1.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c1.x, c1.y, c1.z, 0)
				End If
				
				If Verts.FindPoint(c2.x, c2.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c2.x, c2.y, c2.z, 0)
				End If
				
				If Verts.FindPoint(c3.x, c3.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c3.x, c3.y, c3.z, 0)
				End If
				
				TriMesh.AddTriangle(c1.x, c1.y, c1.z, 0, c2.x, c2.y, c2.z, 0, c3.x, c3.y, c3.z, 0)
				
				'second triangle
                c1 = .v3
                c2 = .v4
                c3 = .v1
				
				'normalmente viene eliminato se è point
				If Verts.FindPoint(c1.x, c1.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c1.x, c1.y, c1.z, 0)
				End If
				
				If Verts.FindPoint(c2.x, c2.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c2.x, c2.y, c2.z, 0)
				End If
				
				If Verts.FindPoint(c3.x, c3.y, 0.001, 0) = 0 Then
					Verts.AddVertex(c3.x, c3.y, c3.z, 0)
				End If
				
				TriMesh.AddTriangle(c1.x, c1.y, c1.z, 0, c2.x, c2.y, c2.z, 0, c3.x, c3.y, c3.z, 0)
			End With
		Next i
        n = Verts.Count
        For i = 1 To n
            Verts.GetPoint(i, c1.x, c1.y, c1.z, 0)
            TriMesh.AddPoint(c1.x, c1.y, c1.z, 0)
        Next i
		
		' Reindex runs only after every triangle and point has been added.
		TriMesh.Reindex()
		
		Verts =  Nothing 
		
		GetTriangleMesh = TriMesh
		
		
	End Function
	
	''' <summary>
	''' For a Double, ScaleTo = Nothing is true when ScaleTo is 0. Because ScaleTo is ByRef, the
	''' caller's variable is also set to 1.
	''' </summary>
	Public Sub SaveToTXT(ByRef File As String, ByRef ScaleTo As Double, ByRef TextureName As String)
        Dim i, ff, j As Integer
        Dim PivotAtPlane As New DirectCadDataProvider.DataProvider.Coord3
		' Only slots 1 to 5 of q and 1 to 4 of t are used; q(5) repeats v1 so the outline given to
		' ComputeTextureCoordinate is closed.
		Dim q(5) As DirectCadDataProvider.DataProvider.Coord3
		Dim t(4) As DirectCadDataProvider.DataProvider.Coord3
		
		If ScaleTo = Nothing Then
			ScaleTo = 1
		End If
		
		ff = FreeFile
		
		FileOpen(ff, File, OpenMode.Output)
		
		With Me
			
			WriteLine(ff, "QUAD_MESH", .QuadCount, TextureName)
			
            ' x and y are centred on the middle of Bx, but z is measured from Bx.Min.z (see the
            ' loop below). For example, with Bx from (0,0,10) to (20,40,15) and ScaleTo 2, the
            ' corner (20,40,12) is written as (20,40,4).
            PivotAtPlane.x = .Bx.Min.x + (.Bx.Max.x - .Bx.Min.x) * 0.5
            PivotAtPlane.y = .Bx.Min.y + (.Bx.Max.y - .Bx.Min.y) * 0.5
            PivotAtPlane.z = .Bx.Min.z + (.Bx.Max.z - .Bx.Min.z) * 0.5
			
			For i = 1 To .QuadCount
				
				q(1) = .Quads(i).v1
				q(2) = .Quads(i).v2
				q(3) = .Quads(i).v3
				q(4) = .Quads(i).v4
				q(5) = .Quads(i).v1
				
				' Texture coordinates are taken from the raw coordinates and Bx before the corners
				' are shifted and scaled, so this call must stay ahead of the loop below.
				ComputeTextureCoordinate(q, 4, .Bx, t)
				
                ' Only the four real corners are transformed; q(5) is left unchanged and is not
                ' written.
                For j = 1 To 4
                    q(j).x = (q(j).x - PivotAtPlane.x) * ScaleTo
                    q(j).y = (q(j).y - PivotAtPlane.y) * ScaleTo
                    q(j).z = (q(j).z - .Bx.Min.z) * ScaleTo
                Next j

                ' Each quad becomes one line: twelve corner coordinates followed by the x and y of
                ' the four texture coordinates.
                WriteLine(ff, q(1).x, q(1).y, q(1).z, q(2).x, q(2).y, q(2).z, q(3).x, q(3).y, q(3).z, q(4).x, q(4).y, q(4).z, t(1).x, t(1).y, t(2).x, t(2).y, t(3).x, t(3).y, t(4).x, t(4).y)
            Next i
		End With
		
		FileClose(ff)
	End Sub
	
	''' <summary>
	''' The parameters are only read. The corners should go around the outline in order, because
	''' GetTriangleMesh splits each quad along the v1-v3 diagonal.
	''' </summary>
	Public Sub AddQuad(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef x4 As Double, ByRef y4 As Double, ByRef z4 As Double)
		QuadCount = QuadCount + 1
		ReDim Preserve Quads(QuadCount)
		
		With Quads(QuadCount)
            .v1.x = x1
            .v1.y = y1
            .v1.z = z1
            .v2.x = x2
            .v2.y = y2
            .v2.z = z2

            .v3.x = x3
            .v3.y = y3
            .v3.z = z3
            .v4.x = x4
            .v4.y = y4
            .v4.z = z4
			
			AssignBox3D(Bx, .v1)
			AssignBox3D(Bx, .v2)
			AssignBox3D(Bx, .v3)
			AssignBox3D(Bx, .v4)
		End With
	End Sub
	
	Public Sub GetQuad(ByRef idx As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef x4 As Double, ByRef y4 As Double, ByRef z4 As Double)
		' An index of 0 or above QuadCount leaves every output argument unchanged.
		If idx = 0 Or idx > QuadCount Then Exit Sub
		
		With Quads(idx)
            x1 = .v1.x
            y1 = .v1.y
            z1 = .v1.z

            x2 = .v2.x
            y2 = .v2.y
            z2 = .v2.z

            x3 = .v3.x
            y3 = .v3.y
            z3 = .v3.z

            x4 = .v4.x
            y4 = .v4.y
            z4 = .v4.z
		End With
	End Sub
	
	''' <summary>
	''' Bx must be reset before the first AddQuad, because AssignBox3D widens whatever it already
	''' holds.
	''' </summary>
	Private Sub Init()
		Bx = InitBox3D
	End Sub
	Public Sub New()
		MyBase.New()
		Init()
	End Sub
End Class

''' <summary>
''' Faces holds cFace objects whose Indexes are 1-based positions in Vert. The builders append both
''' vertices and faces, and GetTriangleMesh turns all of them into triangles on every call.
''' </summary>
<System.Runtime.InteropServices.ProgId("SolidMesh_NET.SolidMesh")> Public Class SolidMesh

    ''' <summary>
    ''' Filled from slot 1 up to VertexCount; AddVertex also stores each vertex's own index in .t.
    ''' </summary>
    Dim Vert() As DirectCadDataProvider.DataProvider.Coord3
    Public VertexCount As Integer 'number of points
    Public Faces As Collection
    ''' <summary>
    ''' Set to ecMissingData by the builders and to triangulation errors by GetTriangleMesh, which
    ''' resets it to ecNoErrors only when it starts.
    ''' </summary>
    Public LastErrorCode As Triangulator.cExitCodes
    Public Color As Integer
    ''' <summary>
    ''' Add3DBox uses these offsets as the box's minimum corner; ExtrudePointList ignores them.
    ''' </summary>
    Public OffsetX As Double
    Public OffsetY As Double
    Public OffsetZ As Double
    ''' <summary>
    ''' Any nonzero value sends every face to AnisotropicTriangulator and turns off the direct
    ''' two-triangle split for quads.
    ''' </summary>
    Public AnisotropicVertex As Integer
    Dim FaceToSkip As Collection

    ''' <summary>
    ''' Face indexes count from the first vertex added here, so a box can follow other solids.
    ''' Its vertices 1-4 form the bottom at Offset and 5-8 the top at Offset plus Depth.
    ''' </summary>
    Public Sub Add3DBox(Width As Double, Height As Double, Depth As Double)
        Dim Pt1, Pt2 As DirectCadDataProvider.DataProvider.Coord3
        Dim iCount As Integer
        Dim Start_Top As Integer
        Dim nCorners As Integer
        Dim Idx, BaseIdx As Integer
        Dim Face1 As cFace
        Face1 = New cFace


        If Width = vbNullString Or Height = vbNullString Or Depth = vbNullString Then
            LastErrorCode = Triangulator.cExitCodes.ecMissingData
            Exit Sub
        End If
        Pt2.x = OffsetX
        Pt2.y = OffsetY
        Pt2.z = OffsetZ

        Pt1.x = Pt2.x + Width
        Pt1.y = Pt2.y + Height
        Pt1.z = Pt2.z + Depth

        'bottom face
        BaseIdx = VertexCount
        AddVertex(Pt2.x, Pt2.y, Pt2.z)
        AddVertex(Pt2.x, Pt1.y, Pt2.z)
        AddVertex(Pt1.x, Pt1.y, Pt2.z)
        AddVertex(Pt1.x, Pt2.y, Pt2.z)

        'upper face
        AddVertex(Pt2.x, Pt2.y, Pt1.z)
        AddVertex(Pt2.x, Pt1.y, Pt1.z)
        AddVertex(Pt1.x, Pt1.y, Pt1.z)
        AddVertex(Pt1.x, Pt2.y, Pt1.z)

        nCorners = 4
        Face1 = New cFace
        For iCount = 1 To nCorners
            Face1.Indexes.Add(BaseIdx + iCount)
        Next
        Faces.Add(Face1)

        Face1 = New cFace
        Start_Top = BaseIdx + nCorners + 1
        Idx = 0
        Face1 = New cFace
        ' This loop builds the side faces 1,5,6,2 then 2,6,7,3 then 3,7,8,4 relative to BaseIdx. A
        ' new cFace is made after each Add so that every collection entry is a separate object.
        For iCount = 1 To nCorners - 1
            Face1.Indexes.Add(BaseIdx + iCount)
            Face1.Indexes.Add(Start_Top + Idx)
            Face1.Indexes.Add(Start_Top + (Idx + 1))
            Face1.Indexes.Add(BaseIdx + iCount + 1)
            Idx = Idx + 1
            Faces.Add(Face1)
            Face1 = New cFace
        Next
        Face1 = New cFace
        ' After the loop iCount is nCorners (4) and Idx is 3, so this closing side face is 4, 8,
        ' 5, 1.
        Face1.Indexes.Add(BaseIdx + iCount)
        Face1.Indexes.Add(Start_Top + Idx)
        Face1.Indexes.Add(Start_Top)
        Face1.Indexes.Add(BaseIdx + 1)
        Faces.Add(Face1)

        Face1 = New cFace
        ' The top face 5,6,7,8 keeps the same corner order as the bottom face.
        For iCount = 1 To nCorners
            Face1.Indexes.Add(BaseIdx + nCorners + iCount)
        Next
        Faces.Add(Face1)
    End Sub

    ''' <summary>
    ''' Each call grows Vert by one slot, so the new vertex's number equals the updated VertexCount,
    ''' which is the value faces must use to refer to it.
    ''' </summary>
    Public Sub AddVertex(X As Double, Y As Double, z As Double)
        VertexCount = VertexCount + 1
        ReDim Preserve Vert(VertexCount)
        Vert(VertexCount).x = X
        Vert(VertexCount).y = Y
        Vert(VertexCount).z = z
        Vert(VertexCount).t = VertexCount
    End Sub

    ''' <summary>
    ''' Missing input returns Nothing and sets ecMissingData; that covers a Nothing list, a zero
    ''' Height and an empty list. ExtendModel defaults to False, which here means 0.
    ''' </summary>
    Public Function ExtrudePointList(ByRef Pt As PointList, ByRef Height As Double, Optional ByRef ExtendModel As Integer = False) As TriangleMesh
        Dim n, Start_Top, Idx, BaseIdx As Integer
        Dim cPt, pPt As DirectCadDataProvider.DataProvider.Coord3
        Dim Points() As DirectCadDataProvider.DataProvider.Coord3, NewPoints As Integer
        Dim isClosed As Boolean
        Dim Face1 As cFace
        Face1 = New cFace
        If Pt Is Nothing Or Height = 0 Then
            LastErrorCode = Triangulator.cExitCodes.ecMissingData
            Exit Function
        Else
            If Pt.Count = 0 Then
                LastErrorCode = Triangulator.cExitCodes.ecMissingData
                Exit Function
            End If
        End If
        With Pt
            .GetPoint(1, cPt.x, cPt.y, cPt.z, 0)
            .GetPoint(Pt.Count, pPt.x, pPt.y, pPt.z, 0)
            ' The outline counts as closed when its last point matches its first within 0.001 on
            ' every axis; the duplicate is then dropped. For example, five points whose fifth
            ' repeats the first give NewPoints = 4.
            isClosed = (Math.Abs(cPt.x - pPt.x) < 0.001) And (Math.Abs(cPt.y - pPt.y) < 0.001) And (Math.Abs(cPt.z - pPt.z) < 0.001) 'closed polygon
            If isClosed Then
                NewPoints = Pt.Count - 1
            Else
                NewPoints = Pt.Count
            End If
            ReDim Points(NewPoints)
            BaseIdx = VertexCount
            For n = 1 To NewPoints
                Pt.GetPoint(n, Points(n).x, Points(n).y, Points(n).z, 0)
            Next n
            'bottom face
            For n = 1 To NewPoints
                cPt.x = Points(n).x
                cPt.y = Points(n).y
                cPt.z = Points(n).z
                AddVertex(cPt.x, cPt.y, cPt.z)
            Next
            Dim ExtendVal As Double
            ' With ExtendModel 0 every top vertex rises by Height. With ExtendModel 1, points
            ' above half the count rise by Height and the rest by Height/2: for 4 points, n=1,2
            ' get Height/2 and n=3,4 get Height. Any other value adds no top vertices, so the side
            ' faces point past VertexCount and the final GetTriangleMesh returns Nothing with
            ' ecWrongPolygon.
            Select Case ExtendModel
                Case 0
                    For n = 1 To NewPoints
                        cPt.x = Points(n).x
                        cPt.y = Points(n).y
                        cPt.z = Points(n).z + Height
                        AddVertex(cPt.x, cPt.y, cPt.z)
                    Next
                Case 1
                    ExtendVal = (Height / 2)
                    For n = 1 To NewPoints
                        cPt.x = Points(n).x
                        cPt.y = Points(n).y
                        If n > (NewPoints / 2) Then
                            cPt.z = Points(n).z + Height
                        Else
                            cPt.z = Points(n).z + ExtendVal
                        End If
                        AddVertex(cPt.x, cPt.y, cPt.z)
                    Next
            End Select


            ' Only closed outlines get caps: the bottom is group 1 and the top is group 2. The top
            ' is flagged UnPlanarFace when ExtendModel is above 0, because its corners then sit at
            ' two heights.
            If isClosed = True Then
                Face1 = New cFace
                For n = 1 To NewPoints
                    Face1.Indexes.Add(BaseIdx + n)
                Next
                Face1.GroupID = 1
                Faces.Add(Face1)
                Face1 = New cFace
                For n = 1 To NewPoints
                    Face1.Indexes.Add(BaseIdx + NewPoints + n)
                Next
                If ExtendModel > 0 Then Face1.UnPlanarFace = True
                Face1.GroupID = 2
                Faces.Add(Face1)
            End If

            Face1 = New cFace
            Start_Top = BaseIdx + NewPoints + 1
            Idx = 0
            Face1 = New cFace
            ' The side walls are group 3. An open outline of N points gives N-1 walls and no
            ' closing wall.
            For n = 1 To NewPoints - 1
                Face1.Indexes.Add(BaseIdx + n)
                Face1.Indexes.Add(Start_Top + Idx)
                Face1.Indexes.Add(Start_Top + (Idx + 1))
                Face1.Indexes.Add(BaseIdx + n + 1)
                Idx = Idx + 1
                Face1.GroupID = 3
                Faces.Add(Face1)
                Face1 = New cFace
            Next
            If isClosed = True Then
                Face1 = New cFace
                ' After the loop above, n equals NewPoints, so this closing side face joins the
                ' last outline point back to the first: N, 2N, N+1, 1, counted from the first new vertex.
                Face1.Indexes.Add(BaseIdx + n)
                Face1.Indexes.Add(Start_Top + Idx)
                Face1.Indexes.Add(Start_Top)
                Face1.Indexes.Add(BaseIdx + 1)
                Face1.GroupID = 3
                Faces.Add(Face1)
            End If
        End With
        Face1 = Nothing
        ' The returned mesh covers every face in the solid, including faces from earlier builder
        ' calls.
        ExtrudePointList = Me.GetTriangleMesh
    End Function

    Public Function GetTriangleMesh() As TriangleMesh
        Dim CeX, CeY As DirectCadDataProvider.DataProvider.Coord3
        Dim rRotX, rRotZ As Single
        Dim i, n, nIdx, cVertex, tRes As Integer
        Dim OCT As Triangulator
        Dim ChildT As TriangleMesh
        Dim OutMesh As New TriangleMesh
        Dim CVertex_Array() As DirectCadDataProvider.DataProvider.Coord3, p(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim PolygonList As New PointList
        Dim ColList As New Collection
        Dim GroupID As Integer
        Dim TAngle As AnisotropicTriangulator
        TAngle = New AnisotropicTriangulator
        Me.LastErrorCode = Triangulator.cExitCodes.ecNoErrors
        ' All vertices are added as mesh points before any face is processed.
        For i = 1 To Me.VertexCount
            OutMesh.AddPoint(Vert(i).x, Vert(i).y, Vert(i).z, 0)
        Next i
        For nIdx = 1 To Faces.Count
            ' ColList holds only the current face's outline; the previous face's outline is
            ' removed first, and on the first pass the list is empty.
            If ColList.Count > 0 Then ColList.Remove(1)
            ChildT = New TriangleMesh
            PolygonList = New PointList
            cVertex = Faces(nIdx).Indexes.Count
            GroupID = Faces(nIdx).GroupID
            ReDim CVertex_Array(cVertex)
            For i = 1 To Faces(nIdx).Indexes.Count
                Dim PtIdx As Integer
                PtIdx = Faces(nIdx).Indexes(i)
                ' One bad index ends the whole conversion: triangles from earlier faces are
                ' discarded, Nothing is returned and ecWrongPolygon is set.
                If PtIdx <= 0 Or PtIdx > Me.VertexCount Then
                    LastErrorCode = Triangulator.cExitCodes.ecWrongPolygon
                    GetTriangleMesh = Nothing
                    Exit Function
                End If
                CVertex_Array(i) = Me.Vert(PtIdx)
            Next i
            ' A planar four-corner face is split directly into (1,2,3) and (3,4,1), with both
            ' angles left at 0 so no rotation is applied.
            If Faces(nIdx).UnPlanarFace = False And cVertex = 4 And Me.AnisotropicVertex = 0 Then
                rRotX = 0
                rRotZ = 0
                p(0) = CVertex_Array(1)
                p(1) = CVertex_Array(2)
                p(2) = CVertex_Array(3)
                OutMesh = Mesh_AddNewTri(OutMesh, rRotZ, rRotX, CeX, CeY, p, GroupID, Color)
                p(0) = CVertex_Array(3)
                p(1) = CVertex_Array(4)
                p(2) = CVertex_Array(1)
                OutMesh = Mesh_AddNewTri(OutMesh, rRotZ, rRotX, CeX, CeY, p, GroupID, Color)
            Else

                rRotX = 0
                rRotZ = 0
                ' When RotatePlane's result has a magnitude of 5 or more, the flag is written on
                ' the stored cFace. Later calls therefore skip this check for that face.
                If Faces(nIdx).UnPlanarFace = False Then
                    If Math.Abs(RotatePlane(CVertex_Array, cVertex, CeX, CeY, rRotZ, rRotX)) >= 5 Then
                        Faces(nIdx).UnPlanarFace = True
                    End If
                End If
                Dim tV As New PointList
                OCT = New Triangulator
                tV.Model = Triangulator.cEnumModel.csHull
                For n = 1 To cVertex
                    tV.AddVertex(CVertex_Array(n).x, CVertex_Array(n).y, CVertex_Array(n).z, 0)
                Next n
                ' The first corner is appended again so the outline handed to the triangulator is
                ' closed.
                tV.AddVertex(CVertex_Array(1).x, CVertex_Array(1).y, CVertex_Array(1).z, 0)
                ColList.Add(tV)
                ' A face with fewer than three corners adds no triangles and sets no error.
                If cVertex >= 3 Then
                    If Me.AnisotropicVertex = 0 Then
                        OCT.Initialise(PolygonList, ColList)
                        ChildT = OCT.GetTriangleMesh()
                        ' A failing face records its error and is skipped, but the remaining faces
                        ' are still triangulated, so the result can be returned with LastErrorCode
                        ' not equal to ecNoErrors.
                        If OCT.LastErrorCode <> Triangulator.cExitCodes.ecNoErrors Then
                            LastErrorCode = OCT.LastErrorCode
                            GoTo nextIdx
                        End If
                    Else
                        TAngle = New AnisotropicTriangulator
                        ChildT = TAngle.GetTriangleMesh(PolygonList, ColList, False, (Faces(nIdx).Indexes.Count * 5), 30, True)
                        If TAngle.LastErrorCode <> Triangulator.cExitCodes.ecNoErrors Then
                            LastErrorCode = TAngle.LastErrorCode
                            GoTo nextIdx
                        End If
                    End If

                    ' Each child triangle passes through Mesh_AddNewTri with the same angles and
                    ' centres as its face, then goes into OutMesh.
                    For tRes = 1 To ChildT.TriangleCount
                        ChildT.GetTriangle(tRes, p(0).x, p(0).y, p(0).z, p(1).x, p(1).y, p(1).z, p(2).x, p(2).y, p(2).z)
                        OutMesh = Mesh_AddNewTri(OutMesh, rRotZ, rRotX, CeX, CeY, p, GroupID, Color)
                    Next tRes
                End If
            End If
nextIdx:
        Next nIdx
        OutMesh.Reindex()
        GetTriangleMesh = OutMesh
    End Function
    ''' <summary>
    ''' For each nonzero angle, the three corners are shifted so the matching centre is at the
    ''' origin, rotated with the negated angle, and shifted back. Tr is changed in place, so the
    ''' caller's p array holds the rotated corners afterwards. The triangle's group becomes 1000
    ''' plus fg, so wall faces with GroupID 3 are stored as group 1003.
    ''' </summary>
    Private Function Mesh_AddNewTri(OutMesh As TriangleMesh, AngX As Single, AngY As Single, CeX As DirectCadDataProvider.DataProvider.Coord3, CeY As DirectCadDataProvider.DataProvider.Coord3, Tr() As DirectCadDataProvider.DataProvider.Coord3, fg As Integer, mColor As Integer) As TriangleMesh
        Dim CeRot As DirectCadDataProvider.DataProvider.Coord3
        Dim idx As Integer
        Dim ax, ay, az As Single
        If AngX <> 0 Then
            CeRot = CeX
            ax = -AngX
            ay = 0
            idx = 0
            Do
                Tr(idx).x = Tr(idx).x - CeRot.x
                Tr(idx).y = Tr(idx).y - CeRot.y
                Tr(idx).z = Tr(idx).z - CeRot.z
                az = 0
                Tr(idx) = Rotate(Tr(idx), ax, ay, az)
                Tr(idx).x = Tr(idx).x + CeRot.x
                Tr(idx).y = Tr(idx).y + CeRot.y
                Tr(idx).z = Tr(idx).z + CeRot.z
                idx = idx + 1
            Loop While idx <= 2
        End If
        If AngY <> 0 Then
            CeRot = CeY
            ax = 0
            ay = -AngY
            idx = 0
            Do
                Tr(idx).x = Tr(idx).x - CeRot.x
                Tr(idx).y = Tr(idx).y - CeRot.y
                Tr(idx).z = Tr(idx).z - CeRot.z
                az = 0
                Tr(idx) = Rotate(Tr(idx), ax, ay, az)
                Tr(idx).x = Tr(idx).x + CeRot.x
                Tr(idx).y = Tr(idx).y + CeRot.y
                Tr(idx).z = Tr(idx).z + CeRot.z
                idx = idx + 1
            Loop While idx <= 2
        End If
        OutMesh.AddTriangle(Tr(0).x, Tr(0).y, Tr(0).z, 0, Tr(1).x, Tr(1).y, Tr(1).z, 0, Tr(2).x, Tr(2).y, Tr(2).z, 0)
        OutMesh.Color(OutMesh.TriangleCount) = mColor
        OutMesh.Group(OutMesh.TriangleCount) = 1000 + fg
        Mesh_AddNewTri = OutMesh
    End Function
    ''' <summary>
    ''' Faces must exist before any builder runs, because Add3DBox and ExtrudePointList add to it
    ''' without checking.
    ''' </summary>
    Private Sub Init()
        Faces = New Collection
        FaceToSkip = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Init()
    End Sub


End Class
