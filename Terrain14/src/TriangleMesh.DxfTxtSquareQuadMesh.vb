' Writes the triangulated surface held in Tr (entries 1 to TriangleCount) to disk and resamples it
' onto a square grid, using the bounding box Bx for extents. SaveToDXF writes each triangle either
' as a 3DFACE or as three 2D LINE entities, with an optional header and end-of-file marker.
' SaveToTXT writes a header and then one comma-delimited record per triangle, with optional
' scaling and texture coordinates. GetSquareQuadMesh finds a height for every grid point by
' searching the same triangles, then joins neighbouring grid points into the quads of a new
' QuadMesh.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DirectCadDataProvider.DataProvider
Imports Triangulator

Partial Public Class TriangleMesh
	Implements IDisposable
	
	
	'Boundig Box delle superfici triangolate
	
	
	
#Region "SAOE"
	''' <summary>
	''' mOpenMode 0 appends to FileName and 1 overwrites it. Together with AddHeader and AddEOF,
	''' append mode lets several calls build up one DXF: the first call writes the header and the
	''' last writes EOF.
	''' </summary>
	Public Sub SaveToDXF(ByRef FileName As String, ByRef mOpenMode As Integer, ByRef SaveMode As Integer, ByRef AddHeader As Boolean, ByRef AddEOF As Boolean, Optional ByRef Color As Integer = 0)

		Dim FileNum As Integer
		
		'PER ORDINE LA GENERAZIONE TRIDIMENSIONALE DEL FILE.
		Dim Indice As Integer
		Dim NewColor As Integer
		
		FileNum = FreeFile()
		
		' A file is opened only for the values 0 and 1.
		Select Case mOpenMode
			Case 0
				FileOpen(FileNum, FileName, OpenMode.Append)
			Case 1
				FileOpen(FileNum, FileName, OpenMode.Output, OpenAccess.Default)
		End Select
		
		If AddHeader Then
			' Index 0 is left unset. Layers 1 to 3 go to WriteDXFHeader together with the extents
			' of Bx.
			Dim Table(3) As String
			'TABELLA LAYER
			Table(1) = "POINTS"
			Table(2) = "TRIANGLES"
			Table(3) = "LINES"
			WriteDXFHeader(FileNum, Bx.Min.x, Bx.Min.y, Bx.Min.z, Bx.Max.x, Bx.Max.y, Bx.Max.z, Table)
		End If
		
		If Color <> 0 Then
			NewColor = Color
		Else
			' -1 means no colour. Group code 62 is then left out, so each entity takes its colour
			' from its layer.
			NewColor = -1
		End If
		
		' SaveMode 3 writes filled faces. Any other value writes a wireframe.
		If SaveMode = 3 Then
			For Indice = 1 To TriangleCount
				' Scrive la faccia triangolare
				PrintLine(FileNum, "0")
				PrintLine(FileNum, "3DFACE")
				PrintLine(FileNum, "8")
				PrintLine(FileNum, "TRIANGLES")
				PrintLine(FileNum, "70")
				PrintLine(FileNum, "8")
				If NewColor <> -1 Then
					PrintLine(FileNum, "62")
					PrintLine(FileNum, CStr(NewColor))
				End If
				PrintLine(FileNum, "10")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.x))
				PrintLine(FileNum, "20")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.y))
				PrintLine(FileNum, "30")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.z))
				
				PrintLine(FileNum, "11")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.x))
				PrintLine(FileNum, "21")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.y))
				PrintLine(FileNum, "31")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.z))
				
				PrintLine(FileNum, "12")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.x))
				PrintLine(FileNum, "22")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.y))
				PrintLine(FileNum, "32")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.z))
				
				' A 3DFACE has four corners. Repeating corner A as the fourth one makes it a
				' triangle.
				PrintLine(FileNum, "13")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.x))
				PrintLine(FileNum, "23")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.y))
				PrintLine(FileNum, "33")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.z))
			Next
		Else
			' Each triangle gives three LINEs, A→B, B→C and C→A, carrying only x and y codes.
			' Heights are lost, and an edge shared by two triangles is written once for each of
			' them.
			For Indice = 1 To TriangleCount
				PrintLine(FileNum, "0")
				PrintLine(FileNum, "LINE")
				PrintLine(FileNum, "8")
				PrintLine(FileNum, "TRIANGLES")
				If NewColor <> -1 Then
					PrintLine(FileNum, "62")
					PrintLine(FileNum, CStr(NewColor))
				End If
				PrintLine(FileNum, "10")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.x))
				PrintLine(FileNum, "20")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.y))
				PrintLine(FileNum, "11")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.x))
				PrintLine(FileNum, "21")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.y))
				
				PrintLine(FileNum, "0")
				PrintLine(FileNum, "LINE")
				PrintLine(FileNum, "8")
				PrintLine(FileNum, "TRIANGLES")
				If NewColor <> -1 Then
					PrintLine(FileNum, "62")
					PrintLine(FileNum, CStr(NewColor))
				End If
				PrintLine(FileNum, "10")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.x))
				PrintLine(FileNum, "20")
				PrintLine(FileNum, ConvStr(Tr(Indice).b.y))
				PrintLine(FileNum, "11")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.x))
				PrintLine(FileNum, "21")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.y))
				
				PrintLine(FileNum, "0")
				PrintLine(FileNum, "LINE")
				PrintLine(FileNum, "8")
				PrintLine(FileNum, "TRIANGLES")
				If NewColor <> -1 Then
					PrintLine(FileNum, "62")
					PrintLine(FileNum, CStr(NewColor))
				End If
				PrintLine(FileNum, "10")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.x))
				PrintLine(FileNum, "20")
				PrintLine(FileNum, ConvStr(Tr(Indice).C.y))
				PrintLine(FileNum, "11")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.x))
				PrintLine(FileNum, "21")
				PrintLine(FileNum, ConvStr(Tr(Indice).A.y))
			Next
		End If
		
		If AddEOF Then
			AddEOFToDXF(FileNum)
		End If
		
		
		FileClose(FileNum)
		
		
	End Sub

	Public Sub SaveToTXT(ByRef File As String, ByRef scala As Double, Optional ByRef OpenForAppend As Boolean = False)
		Dim FileNum As Integer
		
		Dim Indice As Integer
		Dim Origin As Coord3
		Dim Tris(3) As Coord3
		Dim TV(4) As Coord3
		Dim OVTC(4) As Coord3
		
		Dim i As Integer
		
		' scala is ByRef, so a caller passing 0 also gets its variable set to 1.
		If scala = 0 Then
			scala = 1
		End If
		
		FileNum = FreeFile()
		
		If OpenForAppend = True Then
			FileOpen(FileNum, File, OpenMode.Append, OpenAccess.Default)
		Else
			FileOpen(FileNum, File, OpenMode.Output, OpenAccess.Default)
		End If
		
		' WriteLine writes comma-separated fields with strings in quotes. The header gives the
		' record count that follows.
		WriteLine(FileNum, "TRIANGLE_MESH", TriangleCount)
		' Origin is the centre of Bx. It is the fixed point for scaling in x and y.
		Origin.x = Bx.Min.x + (Bx.Max.x - Bx.Min.x) * 0.5
		Origin.y = Bx.Min.y + (Bx.Max.y - Bx.Min.y) * 0.5
		Origin.z = Bx.Min.z + (Bx.Max.z - Bx.Min.z) * 0.5
		
		For Indice = 1 To TriangleCount
			
			Tris(1) = Tr(Indice).A
			Tris(2) = Tr(Indice).b
			Tris(3) = Tr(Indice).C
			
			
			For i = 1 To 3
				OVTC(i) = Tris(i)
			Next
			' The first vertex is repeated to close the polygon passed with count 3.
			OVTC(4) = Tris(1)
			' Texture coordinates are computed before scaling. They therefore follow the original
			' vertex positions within Bx.
			ComputeTextureCoordinate(OVTC, 3, Bx, TV)
			
			If (scala <> 1) Then
				
				For i = 1 To 3
					' x and y are scaled about the box centre, and z about Bx.Min.z so the base
					' stays put. With scala 2, Origin.x 50 and Bx.Min.z 10: x 60 becomes 70 and z
					' 15 becomes 20.
					Tris(i).x = (Tris(i).x - Origin.x) * scala + Origin.x
					Tris(i).y = (Tris(i).y - Origin.y) * scala + Origin.y
					Tris(i).z = ((Tris(i).z - Bx.Min.z)) * scala + Bx.Min.z
				Next
			End If
			
			' Each record is the group, the nine vertex coordinates rounded to 2 decimals, three
			' texture pairs rounded to 4 decimals, and the colour.
			WriteLine(FileNum, Tr(Indice).Group, System.Math.Round(Tris(1).x, 2), System.Math.Round(Tris(1).y, 2), System.Math.Round(Tris(1).z, 2), System.Math.Round(Tris(2).x, 2), System.Math.Round(Tris(2).y, 2), System.Math.Round(Tris(2).z, 2), System.Math.Round(Tris(3).x, 2), System.Math.Round(Tris(3).y, 2), System.Math.Round(Tris(3).z, 2), System.Math.Round(TV(1).x, 4), System.Math.Round(TV(1).y, 4), System.Math.Round(TV(2).x, 4), System.Math.Round(TV(2).y, 4), System.Math.Round(TV(3).x, 4), System.Math.Round(TV(3).y, 4), Tr(Indice).Color)
			
		Next Indice
		
		
		FileClose(FileNum)
		
	End Sub
	
	' Description: the label the program passes with its call (the text of its method choice); the grid does not use it.
	Public Function GetSquareQuadMesh(ByRef NumCells As Integer, ByRef BaseQuote As Double, Optional ByVal Description As String = "") As QuadMesh
		
		Dim QuickIndex As Integer
		Dim NextPointIdx As Integer
		Dim Indice As Integer
		Dim NumQuadY As Integer
		
		
		
		Dim X As Double
		Dim Y As Double
		
		Dim NewQuote As Double
		
		'Coefficienti del piano del triangolo
		Dim denominato, parA, ParB As Double
		
		
		'Prova se il punto è interno al triangolo di superficie
		Dim CanBeInside As Boolean
		
		
		'Punti piano
		
		Dim ok5 As Short
		
		Dim QuotaC As Double
		Dim QuotaB As Double
		Dim QuotaA As Double
		
		
		Dim GridBox As Box3
		
		Dim XYDens As Double
		
		Dim OriginalVertexes(3) As XY
		
		Dim VTS(4) As XY
		
		Dim ConnectionCode(3) As Integer
		
		Dim IndexOfConnection(3) As Integer
		
		Dim i As Integer
		
		'26-01-2004 redim the verteshandler as a preformed point grid
		Dim GridPointCount As Double
		Dim QuoteGridArray() As Coord3
		
		Dim Qm As QuadMesh
		
		Dim TmpX, TmpY As Double
		
		Dim C1T, C2T, C3T As Integer
		
		Dim ConnectionsDONEindex As Integer
		
		GridBox = Me.Bx
		
		Qm = New QuadMesh
		Qm.Model = Triangulator.cEnumModel.tdSquareQuadMesh
		
		'New code 19-07-2010 to manage a square or rectangular mesh
		Dim LX, Ly As Double
		
		' Margin of one twentieth of the box size on each side. For x 0..100 and y 0..60, the grid
		' spans x -5..105 and y -3..63.
		LX = (GridBox.Max.x - GridBox.Min.x) / 20
		Ly = (GridBox.Max.y - GridBox.Min.y) / 20
		
		GridBox.Min.x = GridBox.Min.x - LX
		GridBox.Max.x = GridBox.Max.x + LX
		
		GridBox.Min.y = GridBox.Min.y - Ly
		GridBox.Max.y = GridBox.Max.y + Ly
		
		LX = GridBox.Max.x - GridBox.Min.x
		Ly = GridBox.Max.y - GridBox.Min.y
		
		' The shorter side is lengthened at its max end so the grid is square. In the example y
		' grows by 44 to -3..107, making both sides 110.
		TmpY = System.Math.Abs(LX - Ly)
		If Ly > LX Then
			GridBox.Max.x = GridBox.Max.x + TmpY
		Else
			GridBox.Max.y = GridBox.Max.y + TmpY
		End If
		
		' The width is truncated before division. With NumCells 10, the spacing is 110/10 = 11.
		XYDens = Int(GridBox.Max.x - GridBox.Min.x) / NumCells
		
		' Points per row and per column: Int(110/11)+1 = 11 each, so GridPointCount is 121. The
		' array is filled from index 1.
		TmpX = Int((GridBox.Max.x - GridBox.Min.x) / (XYDens)) + 1
		TmpY = Int((GridBox.Max.y - GridBox.Min.y) / (XYDens)) + 1
		
		GridPointCount = TmpX * TmpY
		ReDim QuoteGridArray(GridPointCount)
		
		'26-01-2004 end insert
		
		QuickIndex = 0
		' Points are stored one column at a time, with X fixed and Y falling from top to bottom.
		' Floating-point stepping can produce one extra point, which the count check stops.
		For X = GridBox.Min.x To GridBox.Max.x Step XYDens
			For Y = GridBox.Max.y To GridBox.Min.y Step -XYDens
				
				'GET ALWAYS A NEW ARRAY INDEX
				QuickIndex = QuickIndex + 1
				' Exit For leaves only the Y loop. The check after Next Y ends the X loop as well.
				If QuickIndex > GridPointCount Then Exit For
				
				
				CanBeInside = False
				
				' The first triangle that passes both MinMax and Inside supplies the height.
				For Indice = 1 To Me.TriangleCount
					
					If MinMax(X, Y, Tr(Indice).A, Tr(Indice).b, Tr(Indice).C) Then
						OriginalVertexes(1).X = Tr(Indice).A.x
						OriginalVertexes(1).Y = Tr(Indice).A.y
						QuotaA = Tr(Indice).A.z
						OriginalVertexes(2).X = Tr(Indice).b.x
						OriginalVertexes(2).Y = Tr(Indice).b.y
						QuotaB = Tr(Indice).b.z
						OriginalVertexes(3).X = Tr(Indice).C.x
						OriginalVertexes(3).Y = Tr(Indice).C.y
						QuotaC = Tr(Indice).C.z
						
						VTS(1) = OriginalVertexes(1)
						VTS(2) = OriginalVertexes(2)
						VTS(3) = OriginalVertexes(3)
						VTS(4) = OriginalVertexes(1)
						
						Inside(VTS, 4, X, Y, ok5)
						
						' Only results of Inside greater than 1 count as a hit.
						If ok5 > 1 Then
							'per le coordinate Parametriche
							parA = (OriginalVertexes(2).Y - OriginalVertexes(3).Y) * (QuotaA - QuotaC) - (QuotaB - QuotaC) * (OriginalVertexes(1).Y - OriginalVertexes(3).Y)
							ParB = (QuotaB - QuotaC) * (OriginalVertexes(1).X - OriginalVertexes(3).X) - (OriginalVertexes(2).X - OriginalVertexes(3).X) * (QuotaA - QuotaC)
							denominato = (OriginalVertexes(2).X - OriginalVertexes(3).X) * (OriginalVertexes(1).Y - OriginalVertexes(3).Y) - (OriginalVertexes(2).Y - OriginalVertexes(3).Y) * (OriginalVertexes(1).X - OriginalVertexes(3).X)
							
							'computa la quota del punto tramite le coordinate parametriche del punto 3D
							NewQuote = QuotaA - ((parA * (X - OriginalVertexes(1).X) + ParB * (Y - OriginalVertexes(1).Y)) / denominato)
							QuoteGridArray(QuickIndex).x = X
							QuoteGridArray(QuickIndex).y = Y
							QuoteGridArray(QuickIndex).z = NewQuote
							
							'Si è trovato il triangolo che lo contiene
							CanBeInside = True
							
							Exit For
						End If
					End If
					
				Next Indice
				
				' Grid points outside every triangle get BaseQuote, which gives a flat rim around
				' the surface.
				If Not CanBeInside Then
					QuoteGridArray(QuickIndex).x = X
					QuoteGridArray(QuickIndex).y = Y
					QuoteGridArray(QuickIndex).z = BaseQuote
				End If
				
			Next Y
			
			If QuickIndex > GridPointCount Then Exit For
			
		Next X
		
		' DoEvents lets pending window messages run between the long sampling pass and the quad
		' pass.
		Application.DoEvents()
		
		C1T = 0
		C2T = 0
		C3T = 0
		
		NextPointIdx = 0
		NumQuadY = 0
		ConnectionsDONEindex = 0
		
		' Each pass takes C1T, the point below it (C1T+1), the same two rows in the next column
		' (C1T+TmpX+1 and C1T+TmpX), and forms a quad. The stride TmpX works because the squared
		' grid has TmpX = TmpY. With 11 points per column, the first quad is 1, 2, 13, 12.
		Do
			
			'A) CONNETTI TRIANGOLI DI SUP INFERIORE
			
			NumQuadY = NumQuadY + 1
			C1T = C1T + 1
			C2T = C1T + 1
			C3T = CInt(C1T + TmpX + 1)
			NextPointIdx = CInt(C1T + TmpX)
			' Every TmpX-th point is the bottom of its column, so C1T+1 would wrap into the next
			' column. Negating two of the codes marks this pass to be skipped.
			If NumQuadY = TmpX Then
				NextPointIdx = NextPointIdx * -1
				C2T = C2T * -1
				NumQuadY = 0
			End If
			ConnectionCode(0) = C1T
			ConnectionCode(1) = C2T
			ConnectionCode(2) = C3T
			ConnectionCode(3) = NextPointIdx
			
			' Only passes with no negative code add a quad. In the example, C1T 11, 22, … are
			' skipped, and the last quad is 109, 110, 121, 120, after which C3T reaches 121 and
			' the loop stops.
			If Not (ConnectionCode(0) < 0 Or ConnectionCode(1) < 0 Or ConnectionCode(2) < 0 Or ConnectionCode(3) < 0) Then
				
				For i = 0 To 3
					IndexOfConnection(i) = Math.Abs(ConnectionCode(i))
				Next i
				
				Qm.AddQuad(QuoteGridArray(IndexOfConnection(0)).x, QuoteGridArray(IndexOfConnection(0)).y, QuoteGridArray(IndexOfConnection(0)).z, QuoteGridArray(IndexOfConnection(1)).x, QuoteGridArray(IndexOfConnection(1)).y, QuoteGridArray(IndexOfConnection(1)).z, QuoteGridArray(IndexOfConnection(2)).x, QuoteGridArray(IndexOfConnection(2)).y, QuoteGridArray(IndexOfConnection(2)).z, QuoteGridArray(IndexOfConnection(3)).x, QuoteGridArray(IndexOfConnection(3)).y, QuoteGridArray(IndexOfConnection(3)).z)
				
			End If
			
			Application.DoEvents()
			
		Loop While C3T < GridPointCount
		
		Return Qm
		
	End Function
	
#End Region
	
End Class
