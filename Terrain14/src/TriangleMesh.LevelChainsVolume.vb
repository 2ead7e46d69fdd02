' Slices a triangle mesh with horizontal planes, chains the resulting segments into contour
' polylines, and provides geometric queries on the mesh: translation, point location, per-triangle
' area and volume, and intersections with a triangle or a whole mesh. IntersezioneTriangolo_Piano
' fills the segment list RR(RRCount).L for one plane elevation, growing it through CheckRRL.
' Cercacatene later walks every RR level and moves its segments into polylines in cc, using
' Aggiunge to extend a chain and EliminaRR to drop each consumed segment. The segment lists are
' therefore emptied as chains are built. Volume and Mesh_Intersects_Mesh build on TriangleInfo and
' Int_Triangle_Triangle over the shared Tr and Vert arrays.
Partial Public Class TriangleMesh
    ''' <summary>
    ''' Chains the segments of each level into polylines by matching endpoints exactly: each chain
    ''' starts from a level's first segment and keeps absorbing any remaining segment that touches
    ''' its first or last vertex. For example, with segments A-B, C-D and B-C, the chain starts A,B;
    ''' B-C matches the last vertex and appends C; then C-D appends D and the level is empty.
    ''' </summary>
    Private Sub Cercacatene()
        Dim i, k, l As Integer
        Dim nc As Integer
        Dim zQ As Double
        Dim n As Integer
        Dim Perc As Integer
        Dim u As Integer
        Dim j As Byte
        Dim iCC As Integer
        ' nc counts chains across all levels, so cc holds every chain of every level, numbered
        ' from 1.
        nc = 0

        If RR.Length = 0 Then Exit Sub
        n = RRCount
        Teller.SendEvents(1, False)
        For k = 1 To n
            ' Progress runs from 1 to 100 over the levels and is clamped so rounding never reports
            ' more than 100.
            Perc = CInt(k / n * 100)
            If Perc > 100 Then Perc = 100
            Teller.SendEvents(Perc, False)
            ' A pending abort request is consumed here, so the flag is cleared before leaving with
            ' the user-interrupt code.
            If AbortProc = True Then
                AbortProc = False
                LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                Exit Sub
            End If
            zQ = RR(k).Quota
            u = RR(k).nl
            ' u is the level's starting segment count; each chain consumes at least one segment,
            ' so there can never be more chains than that.
            For i = 1 To u

                nc = nc + 1
                If nc = 1 Then
                    CCCount = 1
                Else
                    CCCount = nc
                    ' The cc array doubles when the chain count reaches its capacity, keeping
                    ' index nc valid.
                    If CCCount >= MaxCC Then
                        MaxCC *= 2
                        ReDim Preserve cc(MaxCC)
                    End If

                End If

                cc(nc).Quota = zQ
                cc(nc).nCor = 2
                ' A fresh chain holds exactly two vertices, the endpoints of the level's current
                ' first segment.
                ReDim cc(nc).cor(2)
                j = 0


                With cc(nc)
                    .cor(1).X = RR(k).L(1).x1
                    .cor(1).Y = RR(k).L(1).y1
                    .cor(2).X = RR(k).L(1).x2
                    .cor(2).Y = RR(k).L(1).y2
                    ' The seed segment is removed at once, so it cannot later match its own
                    ' endpoints.
                    l = EliminaRR(k, 1)

                    ' This leaves the loop over i and moves on to the next level.
                    If l = 0 Then Exit For
                    Do
                        ' j records whether the current pass found a matching segment. After a
                        ' match the scan restarts from the first segment, because EliminaRR has
                        ' shifted the remaining ones down.
                        j = 0
                        For iCC = 1 To l
                            'Test 2
                            Dim num As Integer = .nCor

                            ' Coordinates are compared with exact equality. Segments join only
                            ' when their endpoints are bit-identical, which holds for points
                            ' shared by adjacent triangles because each is interpolated from the
                            ' same edge.
                            If RR(k).L(iCC).y1 = .cor(1).Y And RR(k).L(iCC).x1 = .cor(1).X Then
                                'Test 2A
                                Aggiunge(1, nc, RR(k).L(iCC).x2, RR(k).L(iCC).y2)
                                l = EliminaRR(k, iCC)
                                j = 1

                            ElseIf RR(k).L(iCC).x2 = .cor(1).X And RR(k).L(iCC).y2 = .cor(1).Y Then
                                'Test 2B
                                Aggiunge(1, nc, RR(k).L(iCC).x1, RR(k).L(iCC).y1)
                                l = EliminaRR(k, iCC)
                                j = 1

                            ElseIf RR(k).L(iCC).x1 = .cor(num).X And RR(k).L(iCC).y1 = .cor(num).Y Then
                                'Test 2C
                                Aggiunge(2, nc, RR(k).L(iCC).x2, RR(k).L(iCC).y2)
                                l = EliminaRR(k, iCC)
                                j = 1

                            ElseIf RR(k).L(iCC).x2 = .cor(num).X And RR(k).L(iCC).y2 = .cor(num).Y Then
                                'Test 2D
                                Aggiunge(2, nc, RR(k).L(iCC).x1, RR(k).L(iCC).y1)
                                l = EliminaRR(k, iCC)
                                j = 1

                            End If

                            If j = 1 Then Exit For

                        Next iCC
                    Loop Until l = 0 Or j = 0

                    If l = 0 Then
                        Teller.SendEvents(100, False)

                        Exit For
                    End If

                    If RR(k).nl > 0 Then
                        l = RR(k).nl
                    Else
                        l = 0
                    End If
                End With
            Next i
        Next k
        Teller.SendEvents(100, False)


    End Sub

    ''' <summary>
    ''' Adds a vertex to chain indiceCC: indice 1 prepends it, any other value appends it. The cor
    ''' array grows to twice the new count when full. For example, cor(2) with nCor 2 gives nc 3,
    ''' which is at least Length-1 (2), so cor is resized to cor(6).
    ''' </summary>
    Private Sub Aggiunge(indice As Integer, indiceCC As Integer, X As Double, Y As Double)
        Dim i As Integer
        Dim nc As Integer
        nc = cc(indiceCC).nCor + 1

        If nc = 1 Then ReDim cc(indiceCC).cor(10)
        If nc >= cc(indiceCC).cor.Length - 1 Then
            ReDim Preserve cc(indiceCC).cor(nc * 2)
        End If


        cc(indiceCC).nCor = nc
        Select Case indice
            Case 1
                ' Shifts vertices 1 to nc-1 up one slot so the new point can take position 1.
                For i = nc To 2 Step -1
                    cc(indiceCC).cor(i) = cc(indiceCC).cor(i - 1)
                Next i
                cc(indiceCC).cor(1).X = X
                cc(indiceCC).cor(1).Y = Y
            Case Else
                cc(indiceCC).cor(nc).X = X
                cc(indiceCC).cor(nc).Y = Y
        End Select

    End Sub
    ''' <summary>
    ''' Removes vertex indice from a chain by shifting later vertices down. A chain of one vertex or
    ''' none is left unchanged.
    ''' </summary>
    Private Sub EliminaCOR(indiceCC As Integer, indice As Integer)
        Dim nc As Integer
        Dim i As Integer
        nc = cc(indiceCC).nCor
        If nc > 1 Then
            If nc <> indice Then
                For i = indice To nc - 1
                    cc(indiceCC).cor(i) = cc(indiceCC).cor(i + 1)
                Next
            End If
            cc(indiceCC).nCor -= 1
        End If

    End Sub
    ''' <summary>
    ''' Removes segment indice from level indiceRR by shifting the later segments down, and returns
    ''' the new count. For example, nl 4 with indice 2 copies L(3) to L(2) and L(4) to L(3), then
    ''' returns 3. With nl 1 the level is emptied whatever indice is.
    ''' </summary>
    Private Function EliminaRR(indiceRR As Integer, indice As Integer) As Integer
        Dim i As Integer
        Dim nl1 As Integer
        nl1 = RR(indiceRR).nl - 1
        If RR(indiceRR).nl = 1 Then
            RR(indiceRR).nl = 0
            EliminaRR = 0
        Else
            If Not RR(indiceRR).nl = indice Then
                For i = indice To RR(indiceRR).nl - 1
                    RR(indiceRR).L(i) = RR(indiceRR).L(i + 1)
                Next i
            End If
            RR(indiceRR).nl = nl1
            EliminaRR = nl1
        End If

    End Function
    ''' <summary>
    ''' Appends to RR(RRCount) one segment for each triangle that meets the plane z = zPiano, and
    ''' sets that level's elevation. Each vertex is classed as below (0), on (1) or above (2) the
    ''' plane, and the table Indic maps the classes of the other two vertices and the highest vertex
    ''' to a case code that picks the segment endpoints.
    ''' </summary>
    Private Sub IntersezioneTriangolo_Piano(ByRef zPiano As Double)
        Dim Indic(2, 2, 2) As Integer
        Dim zMax, zMin As Double
        Dim iTMax As Integer
        Dim i, j As Integer
        Dim iV, iA, iB, NumPNT As Integer
        Dim n As Short
        Dim dz(2) As Double
        Dim Lato(2) As Double
        Dim p(2) As Double


        Dim Q(2) As Double
        Dim x1, y1, x2, y2 As Double
        Dim Aretes As New HashSet(Of Tuple(Of Double, Double, Double, Double))
        Try

            'Imposto la tabella delle intersezioni del triangolo con un piano

            Indic(0, 0, 0) = 0
            Indic(0, 0, 1) = 0
            Indic(0, 0, 2) = 8
            Indic(0, 1, 0) = 0
            Indic(0, 1, 1) = 2
            Indic(0, 1, 2) = 5
            Indic(0, 2, 0) = 7
            Indic(0, 2, 1) = 6
            Indic(0, 2, 2) = 9
            Indic(1, 0, 0) = 0
            Indic(1, 0, 1) = 3
            Indic(1, 0, 2) = 4
            Indic(1, 1, 0) = 1
            Indic(1, 1, 1) = 3
            Indic(1, 1, 2) = 1
            Indic(1, 2, 0) = 4
            Indic(1, 2, 1) = 3
            Indic(1, 2, 2) = 0
            Indic(2, 0, 0) = 9
            Indic(2, 0, 1) = 6
            Indic(2, 0, 2) = 7
            Indic(2, 1, 0) = 5
            Indic(2, 1, 1) = 2
            Indic(2, 1, 2) = 0
            Indic(2, 2, 0) = 8
            Indic(2, 2, 1) = 0
            Indic(2, 2, 2) = 0


            ' NumPNT restarts at 0, so the segment list of RR(RRCount) is rebuilt from slot 1 on
            ' each call.
            RR(RRCount).Quota = zPiano
            NumPNT = 0

            For j = 1 To TriangleCount
                ' tri is a shared three-slot buffer that is overwritten for every triangle.
                With tri(0)
                    .x = Tr(j).A.x
                    .y = Tr(j).A.y
                    .z = Tr(j).A.z
                End With
                With tri(1)
                    .x = Tr(j).b.x
                    .y = Tr(j).b.y
                    .z = Tr(j).b.z
                End With
                With tri(2)
                    .x = Tr(j).C.x
                    .y = Tr(j).C.y
                    .z = Tr(j).C.z
                End With

                zMax = -BIG
                zMin = BIG

                For i = 0 To 2
                    With tri(i)
                        ' The strict comparison makes the first of several equally high vertices
                        ' become iV.
                        If .z > zMax Then
                            iTMax = i : zMax = .z
                        End If
                        If .z < zMin Then zMin = .z
                    End With
                Next i

                ' Triangles lying wholly above the plane are skipped; a triangle wholly below
                ' yields class 0 for every vertex.
                If zMin <= zPiano Then
                    For i = 0 To 2
                        dz(i) = tri(i).z - zPiano
                        p(i) = tri(i).x
                        Q(i) = tri(i).y

                        If dz(i) > 0 Then
                            Lato(i) = 2
                        ElseIf dz(i) < 0 Then
                            Lato(i) = 0
                        Else
                            Lato(i) = 1
                        End If
                    Next i

                    iV = iTMax

                    ' iA and iB are the two other vertices in index order, which fixes how the
                    ' table is read.
                    If iV = 0 Then
                        iA = 1 : iB = 2
                    ElseIf iV = 1 Then
                        iA = 0 : iB = 2
                    ElseIf iV = 2 Then
                        iA = 0 : iB = 1
                    End If
                    ' The table is indexed as (class of iA, class of iV, class of iB).
                    n = Indic(Lato(iA), Lato(iV), Lato(iB))

                    Select Case n

                        Case 1
                            x1 = p(iA)
                            y1 = Q(iA)
                            x2 = p(iV)
                            y2 = Q(iV)

                        Case 2
                            x1 = p(iV)
                            y1 = Q(iV)
                            x2 = p(iB)
                            y2 = Q(iB)

                        Case 3
                            x1 = p(iB)
                            y1 = Q(iB)
                            x2 = p(iA)
                            y2 = Q(iA)

                        Case 4
                            ' Cases 4 to 6 pair a vertex lying on the plane with the zero crossing
                            ' of the opposite edge. The crossing comes from linear interpolation:
                            ' with dz(iV) = 2 at p 0 and dz(iB) = -1 at p 3, x = (-1·0 -
                            ' 2·3)/(-1-2) = 2, two thirds of the way along.
                            x1 = p(iA)
                            y1 = Q(iA)
                            x2 = (dz(iB) * p(iV) - dz(iV) * p(iB)) / (dz(iB) - dz(iV))
                            y2 = (dz(iB) * Q(iV) - dz(iV) * Q(iB)) / (dz(iB) - dz(iV))

                        Case 5
                            x1 = p(iV)
                            y1 = Q(iV)
                            x2 = (dz(iA) * p(iB) - dz(iB) * p(iA)) / (dz(iA) - dz(iB))
                            y2 = (dz(iA) * Q(iB) - dz(iB) * Q(iA)) / (dz(iA) - dz(iB))

                        Case 6
                            x1 = p(iB)
                            y1 = Q(iB)
                            x2 = (dz(iV) * p(iA) - dz(iA) * p(iV)) / (dz(iV) - dz(iA))
                            y2 = (dz(iV) * Q(iA) - dz(iA) * Q(iV)) / (dz(iV) - dz(iA))

                        Case 7
                            ' Cases 7 to 9 interpolate crossings on two edges. Each one divides by
                            ' a dz difference, which is nonzero because the table only reaches
                            ' these cases for edges whose ends lie on opposite sides.
                            x1 = (dz(iV) * p(iA) - dz(iA) * p(iV)) / (dz(iV) - dz(iA))
                            y1 = (dz(iV) * Q(iA) - dz(iA) * Q(iV)) / (dz(iV) - dz(iA))
                            x2 = (dz(iB) * p(iV) - dz(iV) * p(iB)) / (dz(iB) - dz(iV))
                            y2 = (dz(iB) * Q(iV) - dz(iV) * Q(iB)) / (dz(iB) - dz(iV))

                        Case 8
                            x1 = (dz(iB) * p(iV) - dz(iV) * p(iB)) / (dz(iB) - dz(iV))
                            y1 = (dz(iB) * Q(iV) - dz(iV) * Q(iB)) / (dz(iB) - dz(iV))
                            x2 = (dz(iA) * p(iB) - dz(iB) * p(iA)) / (dz(iA) - dz(iB))
                            y2 = (dz(iA) * Q(iB) - dz(iB) * Q(iA)) / (dz(iA) - dz(iB))

                        Case 9
                            x1 = (dz(iA) * p(iB) - dz(iB) * p(iA)) / (dz(iA) - dz(iB))
                            y1 = (dz(iA) * Q(iB) - dz(iB) * Q(iA)) / (dz(iA) - dz(iB))
                            x2 = (dz(iV) * p(iA) - dz(iA) * p(iV)) / (dz(iV) - dz(iA))
                            y2 = (dz(iV) * Q(iA) - dz(iA) * Q(iV)) / (dz(iV) - dz(iA))

                    End Select

                    ' An edge lying in the plane (codes 1 to 3) is met by the triangles on both
                    ' sides of it, and is stored once.
                    If n > 0 And n < 4 Then
                        ' The key orders the endpoints by x and then y, so both triangles sharing
                        ' the edge produce the same tuple. When the edge is already present,
                        ' HashSet.Add returns False and n is set to 0 to suppress the duplicate.
                        If Not Aretes.Add(If(x1 < x2 Or (x1 = x2 And y1 < y2), Tuple.Create(x1, y1, x2, y2), Tuple.Create(x2, y2, x1, y1))) Then n = 0
                    End If

                    ' Only codes 1 to 9 are stored.
                    If n > 0 And n < 10 Then
                        NumPNT += 1
                        ' Grows the segment list before the slot is written and sets nl to NumPNT,
                        ' so nl always equals the number of stored segments.
                        CheckRRL(NumPNT)
                        With RR(RRCount).L(NumPNT)
                            .x1 = x1
                            .y1 = y1
                            .x2 = x2
                            .y2 = y2

                        End With
                    End If

                End If

            Next j

        Catch ex As Exception
            Throw ex

        End Try

    End Sub
    ''' <summary>
    ''' Makes sure RR(RRCount).L has room for slot idx, reallocating with double size when idx
    ''' reaches the current count, and records idx as the segment count.
    ''' </summary>
    Private Sub CheckRRL(idx As Integer)
        If RR(RRCount).L Is Nothing Then
            ReDim RR(RRCount).L(idx)
            RR(RRCount).nl = idx
        Else
            If idx >= RR(RRCount).nl Then ReDim Preserve RR(RRCount).L(idx * 2)
            RR(RRCount).nl = idx
        End If
    End Sub
    ''' <summary>
    ''' Shifts every vertex by (X, Y, z), then reloads each triangle corner from Vert through its
    ''' vertex index t. Assigning the Vert element replaces the whole corner, t included, so the
    ''' index is saved in v and written back.
    ''' </summary>
    Sub Translate(ByRef X As Double, ByRef Y As Double, ByRef z As Double)
        Dim i As Integer
        Dim v As Integer
        For i = 1 To PointCount
            Vert(i).x += X
            Vert(i).y += Y
            Vert(i).z += z
        Next i
        For i = 1 To TriangleCount
            v = Tr(i).A.t
            Tr(i).A = Vert(v)
            Tr(i).A.t = v
            v = Tr(i).b.t
            Tr(i).b = Vert(v)
            Tr(i).b.t = v
            v = Tr(i).C.t
            Tr(i).C = Vert(v)
            Tr(i).C.t = v
        Next i
    End Sub
    ''' <summary>
    ''' Linear scan that returns the first triangle whose footprint contains (X, Y) according to
    ''' PointInsideTriangle, or 0 when none does.
    ''' </summary>
    Function TriangleAt(ByRef X As Double, ByRef Y As Double) As Integer
        Dim i As Integer

        For i = 1 To TriangleCount
            If PointInsideTriangle(i, X, Y) Then
                TriangleAt = i
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Adds one triangle's plan area to Surface and its prism volume above BaseVolumeLevel to
    ''' Volume. Coordinates are rounded to one decimal and the mean z and each volume term to two.
    ''' Perimeter and the barycenter outputs are left untouched. For example, (0,0,3), (2,0,3),
    ''' (0,2,3) with base 1 adds area 2 and volume 4.
    ''' </summary>
    Private Sub TriangleInfo_No_Perimetro(ByRef idx As Integer,
                                       Optional ByRef Surface As Double = 0,
                                       Optional ByRef Perimeter As Double = 0,
                                       Optional ByRef Volume As Double = 0,
                                       Optional ByRef BaseVolumeLevel As Double = 0,
                                       Optional ByRef xBaricenter As Double = 0,
                                       Optional ByRef yBaricenter As Double = 0)
        Dim p(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim j As Integer
        Dim zBar, SurfTri As Double
        ' An index of 0 or beyond TriangleCount leaves the accumulators unchanged.
        If idx = 0 Or idx > TriangleCount Then Exit Sub
        With p(0)
            .x = Tr(idx).A.x
            .y = Tr(idx).A.y
            .z = Tr(idx).A.z
        End With
        With p(1)
            .x = Tr(idx).b.x
            .y = Tr(idx).b.y
            .z = Tr(idx).b.z
        End With
        With p(2)
            .x = Tr(idx).C.x
            .y = Tr(idx).C.y
            .z = Tr(idx).C.z

        End With
        j = 1

        With p(0)
            .x = Math.Round(.x, j)
            .y = Math.Round(.y, j)
            .z = Math.Round(.z, j)
        End With
        With p(1)
            .x = Math.Round(.x, j)
            .y = Math.Round(.y, j)
            .z = Math.Round(.z, j)
        End With
        With p(2)
            .x = Math.Round(.x, j)
            .y = Math.Round(.y, j)
            .z = Math.Round(.z, j)
        End With

        ' Shoelace terms; their sum is the signed area, positive or negative depending on vertex
        ' order, hence Abs below.
        SurfTri += ((p(0).y + p(1).y) * (p(0).x - p(1).x)) / 2
        SurfTri += ((p(1).y + p(2).y) * (p(1).x - p(2).x)) / 2
        SurfTri += ((p(2).y + p(0).y) * (p(2).x - p(0).x)) / 2
        zBar = ((p(0).z + p(1).z + p(2).z) / 3)
        zBar = Math.Round(zBar, 2)
        Volume += Math.Round(Math.Abs(SurfTri) * (zBar - BaseVolumeLevel), 2)
        Surface += Math.Abs(SurfTri)
    End Sub

    ''' <summary>
    ''' Accumulates into the ByRef outputs the plan area, the perimeter (the sum of TerrModule.dist
    ''' over the three edges) and one tenth of the prism volume between the mean z and
    ''' BaseVolumeLevel. For the triangle (0,0,3), (2,0,3), (0,2,3) with base 1, Surface gains 2 and
    ''' Volume gains 4/10 = 0.4.
    ''' </summary>
    Sub TriangleInfo(ByRef idx As Integer,
                                       Optional ByRef Surface As Double = 0,
                                       Optional ByRef Perimeter As Double = 0,
                                       Optional ByRef Volume As Double = 0,
                                       Optional ByRef BaseVolumeLevel As Double = 0,
                                       Optional ByRef xBaricenter As Double = 0,
                                       Optional ByRef yBaricenter As Double = 0)
        Dim dx, dy, k1, zBar As Double
        Dim xBar, yBar As Double
        Dim j, s As Integer
        Dim p(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim SurfTri As Double
        Dim SurfPer As Double
        Dim VolTri As Double
        Dim isStrange As Boolean
        If idx = 0 Or idx > TriangleCount Then Exit Sub

        p(0) = Tr(idx).A
        p(1) = Tr(idx).b
        p(2) = Tr(idx).C

        ' When any vertex is below zero, all three z values and the base are raised by the same
        ' amount. This leaves zBar - BaseVolumeLevel unchanged, and the base is lowered again at
        ' the end because the caller's variable is ByRef.
        If p(0).z < 0 Or p(1).z < 0 Or p(2).z < 0 Then
            p(0).z = p(0).z + 100000
            p(1).z = p(1).z + 100000
            p(2).z = p(2).z + 100000
            BaseVolumeLevel += 100000
            isStrange = True
        End If


        SurfTri = 0
        SurfPer = 0
        VolTri = 0
        ' Edges 0-1 and 1-2 are handled in the loop; the closing edge 2-0 is repeated below with
        ' the same formulas.
        For s = 0 To 1
            j = s + 1
            SurfTri += (p(s).y + p(j).y) * (p(s).x - p(j).x) / 2
            dx = p(s).x - p(j).x
            dy = p(s).y - p(j).y
            xBar += dx / 6 * (Math.Pow(p(s).y, 2) + p(s).y * p(j).y + Math.Pow(p(j).y, 2))
            yBar += dy / 6 * (Math.Pow(p(s).x, 2) + p(s).x * p(j).x + Math.Pow(p(j).x, 2))

            SurfPer += TerrModule.dist(p(s).x, p(s).y, p(j).x, p(j).y)
        Next s
        s = 2 : j = 0
        SurfTri += (p(s).y + p(j).y) * (p(s).x - p(j).x) / 2
        dx = p(s).x - p(j).x
        dy = p(s).y - p(j).y
        xBar += dx / 6 * (Math.Pow(p(s).y, 2) + p(s).y * p(j).y + Math.Pow(p(j).y, 2))
        yBar += dy / 6 * (Math.Pow(p(s).x, 2) + p(s).x * p(j).x + Math.Pow(p(j).x, 2))

        SurfPer += TerrModule.dist(p(s).x, p(s).y, p(j).x, p(j).y)

        k1 = 0
        For s = 0 To 2
            k1 += p(s).z
        Next
        zBar = (k1) / 3

        ' The volume is signed: a mean elevation below the base gives a negative contribution.
        VolTri = Math.Abs(SurfTri) * (zBar - BaseVolumeLevel)
        Perimeter += SurfPer
        If VolTri <> 0 Then Volume += VolTri / 10
        Surface += Math.Abs(SurfTri)
        If isStrange Then BaseVolumeLevel -= 100000

    End Sub

    ''' <summary>
    ''' Tests triangle srcTriangleIndex of this mesh against the triangle given by three points and
    ''' returns True when Int_Triangle_Triangle reports a nonzero result, with the segment ends in
    ''' the xInt/yInt/zInt outputs.
    ''' </summary>
    Function TriangleIntersectTriangle(ByRef srcTriangleIndex As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef xInt1 As Double, ByRef yInt1 As Double, ByRef zInt1 As Double, ByRef xInt2 As Double, ByRef yInt2 As Double, ByRef zInt2 As Double) As Boolean
        Static IsChecked As Boolean
        Static OK As Boolean
        Dim Pt1(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim Pt2(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim i As Integer
        ' The Static locals keep the IsDemo result for this instance, so it is queried only on the
        ' first call. When it is True, the function returns False without testing.
        If IsChecked = False Then
            IsChecked = True
            OK = IsDemo()
        End If
        If OK Then Exit Function

        i = srcTriangleIndex
        If i > Me.TriangleCount Then Exit Function

        Pt1(0) = Me.Tr(i).A
        Pt1(1) = Me.Tr(i).b
        Pt1(2) = Me.Tr(i).C
        Pt2(0).x = x1
        Pt2(0).y = y1
        Pt2(0).z = z1
        Pt2(1).x = x2
        Pt2(1).y = y2
        Pt2(1).z = z2
        Pt2(2).x = x3
        Pt2(2).y = y3
        Pt2(2).z = z3

        TriangleIntersectTriangle = Int_Triangle_Triangle(Pt1(0).x, Pt1(0).y, Pt1(0).z, Pt1(1).x, Pt1(1).y, Pt1(1).z, Pt1(2).x, Pt1(2).y, Pt1(2).z, Pt2(0).x, Pt2(0).y, Pt2(0).z, Pt2(1).x, Pt2(1).y, Pt2(1).z, Pt2(2).x, Pt2(2).y, Pt2(2).z, xInt1, yInt1, zInt1, xInt2, yInt2, zInt2, 0) <> 0


    End Function
    ''' <summary>
    ''' Intersects every triangle of this mesh with every triangle of CuttingMesh, which costs
    ''' TriangleCount times CuttingMesh.TriangleCount tests. Each pair whose Int_Triangle_Triangle
    ''' result is 1 becomes a two-point path PointList in the collection returned through
    ''' RetConstraints.
    ''' </summary>
    Public Sub Mesh_Intersects_Mesh(ByRef CuttingMesh As TriangleMesh, ByRef RetConstraints As Collection)
        Dim i, D As Integer, OldState As Boolean
        Dim T1(2), T2(2) As DirectCadDataProvider.DataProvider.Coord3
        Dim P As DirectCadDataProvider.DataProvider.Coord3, Q As DirectCadDataProvider.DataProvider.Coord3
        Const MESHMESH_MERGE As Integer = 0
        Const MESHMESH_TRIANGULATE_ALL_POINTS As Integer = 1
        Const MESHMESH_TRIANGULATE_CUTTED As Integer = 2
        Const MESHMESH_NONE = 3
        Dim MeshMeshAlgorithm As Integer = MESHMESH_NONE
        Dim PL1 As New PointList
        Dim PL2 As New PointList
        Dim Trg As New Triangulator
        Dim ee As New Collection
        Dim TrM1 As New TriangleMesh
        Dim TrM2 As New TriangleMesh
        Dim OneMesh As New TriangleMesh
        Dim PL10 As New PointList

        For i = 1 To Me.TriangleCount
            T1(0) = Tr(i).A
            T1(1) = Tr(i).b
            T1(2) = Tr(i).C
            For D = 1 To CuttingMesh.TriangleCount
                CuttingMesh.GetTriangle(D, T2(0).x, T2(0).y, T2(0).z, T2(1).x, T2(1).y, T2(1).z, T2(2).x, T2(2).y, T2(2).z)

                ' Only result 1 is kept; other nonzero results add no segment.
                If Int_Triangle_Triangle(T1(0).x, T1(0).y, T1(0).z, T1(1).x, T1(1).y, T1(1).z, T1(2).x, T1(2).y, T1(2).z, T2(0).x, T2(0).y, T2(0).z, T2(1).x, T2(1).y, T2(1).z, T2(2).x, T2(2).y, T2(2).z, P.x, P.y, P.z, Q.x, Q.y, Q.z, 0) = 1 Then
                    PL1 = New PointList
                    PL1.Model = Triangulator.cEnumModel.csPath
                    PL1.AddVertex(P.x, P.y, P.z, 0)
                    PL1.AddVertex(Q.x, Q.y, Q.z, 0)

                    ee.Add(PL1)
                End If
            Next D
        Next i

        ' With no intersections, RetConstraints is left as the caller passed it.
        If ee.Count = 0 Then Exit Sub

        ' MeshMeshAlgorithm is initialised to MESHMESH_NONE, so the raw segments are returned
        ' here.
        If MeshMeshAlgorithm = MESHMESH_NONE Then
            RetConstraints = ee
            Exit Sub
        End If

        OldState = Teller.Enabled
        ' Progress events are suspended while the retriangulations run and restored to their
        ' previous state at the end.
        Teller.Enabled = False

        PL2 = GetPointList()
        Select Case MeshMeshAlgorithm
            Case MESHMESH_MERGE

                ' MERGE triangulates each mesh's own points with the intersection segments as
                ' constraints, then merges the two results.
                Trg.Initialise(PL2, ee)
                OneMesh = Trg.GetTriangleMesh()

                Trg = New Triangulator

                PL2 = New PointList
                PL2 = CuttingMesh.GetPointList

                Trg.Initialise(PL2, ee)
                TrM1 = Trg.GetTriangleMesh()

                OneMesh.MergeTriangleMesh(TrM1, True)

                TrM1 = Nothing
                PL2 = Nothing
                Trg = Nothing
                RetConstraints = ee
            Case MESHMESH_TRIANGULATE_ALL_POINTS
                Trg.Initialise(PL2, ee)
                TrM1 = Trg.GetTriangleMesh()
                Trg = New Triangulator

                PL10 = CuttingMesh.GetPointList()
                Trg.Initialise(PL10, ee)
                TrM2 = Trg.GetTriangleMesh()

                PL2 = New PointList
                PL10 = New PointList
                PL2 = TrM1.GetPointList()
                PL10 = TrM2.GetPointList()

                ' Points of the second triangulation are added only when FindPoint finds no
                ' existing point within 0.0001, so shared points are not duplicated before the
                ' combined retriangulation.
                For D = 1 To PL10.Count
                    PL10.GetPoint(D, P.x, P.y, P.z, 0)
                    If PL2.FindPoint(P.x, P.y, 0.0001, P.z) = 0 Then
                        PL2.AddVertex(P.x, P.y, P.z, 0)
                    End If
                Next

                Trg = New Triangulator
                Trg.Initialise(PL2, ee)
                TrM1 = New TriangleMesh
                TrM1 = Trg.GetTriangleMesh()

                PL2 = Nothing
                Trg = Nothing
                RetConstraints = ee
            Case MESHMESH_TRIANGULATE_CUTTED

                Trg.Initialise(PL2, ee)
                TrM1 = Trg.GetTriangleMesh()

                Trg = New Triangulator

                PL10 = CuttingMesh.GetPointList
                Trg.Initialise(PL10, ee)
                TrM2 = Trg.GetTriangleMesh()

                OneMesh = New TriangleMesh

                ' For each triangle of the first remesh, its centroid locates a triangle of the
                ' second. The one with the lower mean elevation is kept, so OneMesh follows the
                ' lower of the two surfaces. Triangles whose centroid falls outside the second
                ' mesh are dropped.
                For D = 1 To TrM1.TriangleCount
                    TrM1.GetTriangle(D, T1(0).x, T1(0).y, T1(0).z, T1(1).x, T1(1).y, T1(1).z, T1(2).x, T1(2).y, T1(2).z)

                    P.x = (T1(0).x + T1(1).x + T1(2).x) / 3
                    P.y = (T1(0).y + T1(1).y + T1(2).y) / 3
                    P.z = (T1(0).z + T1(1).z + T1(2).z) / 3

                    i = TrM2.TriangleAt(P.x, P.y)
                    If i > 0 Then

                        TrM2.GetTriangle(i, T2(0).x, T2(0).y, T2(0).z, T2(1).x, T2(1).y, T2(1).z, T2(2).x, T2(2).y, T2(2).z)
                        Q.z = (T2(0).z + T2(1).z + T2(2).z) / 3
                        If Q.z < P.z Then

                            OneMesh.AddTriangle(T2(0).x, T2(0).y, T2(0).z, 0, T2(1).x, T2(1).y, T2(1).z, 0, T2(2).x, T2(2).y, T2(2).z, 0)

                        Else

                            OneMesh.AddTriangle(T1(0).x, T1(0).y, T1(0).z, 0, T1(1).x, T1(1).y, T1(1).z, 0, T1(2).x, T1(2).y, T1(2).z, 0)

                        End If

                    End If
                Next D

                OneMesh.Reindex()

                PL2 = Nothing
                Trg = Nothing
                OneMesh = Nothing
                PL2 = Nothing
                Trg = Nothing
                RetConstraints = ee
        End Select

        Teller.Enabled = OldState

    End Sub
    ''' <summary>
    ''' Sums over all triangles the volume accumulated by TriangleInfo, so the result carries its
    ''' one-tenth scaling. BaseElevation is raised and restored inside TriangleInfo, so it is
    ''' returned unchanged.
    ''' </summary>
    Public Function Volume(ByRef BaseElevation As Double) As Double
        Dim l, Bary, p, v, ar As Double, i As Integer
        For i = 1 To Me.TriangleCount
            TriangleInfo(i, ar, p, v, BaseElevation, l, Bary)
        Next
        Volume = v

    End Function
End Class
