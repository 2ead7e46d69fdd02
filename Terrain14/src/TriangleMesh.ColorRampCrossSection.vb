' Extends the triangle mesh with elevation-driven outputs: coloured tick segments for an image
' map, a densified mesh rebuilt by a fresh Triangulator, a profile along a polyline, plane
' interpolation of z at a point or in a given triangle, and a VRML text export. All of them read
' the shared triangle array Tr (corners A, b, C) and the vertex list Vert. GetCrossSection fills
' the class field iSez and calls InterpolateZ, and MultiPass also calls InterpolateZ.
' GetImageMapRampColor briefly replaces the z range of Bx and restores it on both the normal and
' the exception path.
Imports DirectCadDataProvider.DataProvider

Partial Public Class TriangleMesh
    Implements IDisposable


    ''' <summary>
    ''' For each triangle it scans the rows of its bounding box, padded by one unit, and reads an
    ''' elevation for each step along the row from GetTriaScanLineZ. Each elevation is mapped to a
    ''' band and shade in ColorMatrix and emitted as a two-unit vertical segment. A short horizontal
    ''' tick follows the last crossing of the row. Rows and columns are kept only when strictly
    ''' between 0 and Height or Width. The result uses slots 1 to resArrCount, and slot 0 is never
    ''' written.
    ''' </summary>
    Public Function GetImageMapRampColor(ByVal Width As Integer, ByVal Height As Integer, ByVal mzMin As Double, ByVal mzMax As Double, ByVal cl() As Integer, ByVal mode As Integer) As sTLine()
        Dim sBx As Box3 = Me.Bx
        Try

            Const MaxColorLengths% = 256

            ' Max splits
            '
            ' We use a temporary 2 dimensional array to store the colors
            ' the first dimension stores the x colors. The second
            ' stores the y colors. This allows us to quickly search for
            ' which color correponds with a given x,y,z value
            Dim ColorMatrix(MaxColorLengths, MaxColorLengths) As Integer

            Dim clr(MaxColorLengths) As Integer

            Dim V(3) As Coord3
            Dim W As Single, H As Single

            Dim i As Integer, k As Integer, Xi As Integer, Yi As Integer
            Dim dZvar As Double, dZ As Double, numColor As Long
            Dim LineColor As Integer
            ' The buffer starts with 501 slots and doubles whenever resArrCount passes resArrSize,
            ' so appends stay cheap.
            Dim resArr() As sTLine, resArrSize As Integer, resArrCount As Integer
            Dim Res As sTLine

            resArrSize = 500
            ReDim resArr(resArrSize)
            resArrCount = 0

            Dim p As Double, L As Double

            Dim PP As Integer

            ' Ubi is the number of colours passed in, so there are Ubi-1 bands.
            Dim Ubi As Long = UBound(cl) + 1

            LastErrorCode = Triangulator.cExitCodes.ecNoErrors

            W = Width
            H = Height

            ' The mesh's own z range is replaced by the caller's mzMin..mzMax so the colours
            ' spread over that range. The saved box is put back before returning or rethrowing.
            Bx.Min.z = mzMin
            Bx.Max.z = mzMax

            dZvar = Bx.Max.z - Bx.Min.z

            'What color accuracy will we have?
            numColor = Ubi - 1
            ' One band per pair of neighbouring entries in cl(). Example: mzMin 0, mzMax 100 and
            ' five colours give dZ = 25.
            dZ = dZvar / numColor

            ' L is the band count, and the top of the range sits at band L, so subtracting Zt/dZ
            ' counts bands down from the top.
            L = numColor

            For i = 0 To Ubi - 2
                ' Determine what colors will be used ..
                ' the calculated colors fall naturally between the
                ' two given colors at the index of i and i+1
                ' i..e.  RGB(255,0,0), RGB(255,125,0)
                ' CreateGradateColors will calculate all the colors
                ' between those two given colors
                CreateGradateColors(cl(i), cl(i + 1), clr)

                ' Now that clr() is filled with colors. transfer
                ' these colors to the color matrix on the x,y,z plains.
                ' What goes for x also goes for y.
                For k = 0 To MaxColorLengths

                    ' Set the X color
                    ColorMatrix(i, k) = clr(k)

                Next

            Next

            Dim Percent As Long
            For PP = 1 To TriangleCount
                ' The ratio is a Double rounded into a Long, so triangle 3 of 8 reports 38.
                Percent = (PP / TriangleCount) * 100
                If Percent > 100 Then Percent = 100
                Teller.SendEvents(Percent, True)

                ' The abort flag is checked once per triangle and cleared before throwing, so the
                ' next call starts unaborted; the outer Catch restores Bx.
                If AbortProc Then
                    AbortProc = False
                    LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                    ReDim resArr(resArrCount)
                    Throw New Exception("The process has been aborted: " & LastErrorCode.ToString)
                End If

                V(0) = Tr(PP).A
                V(1) = Tr(PP).b
                V(2) = Tr(PP).C
                ' V(3) repeats the first corner to close the ring; only V(0) to V(2) go to the box
                ' and the scan.
                V(3) = V(0)


                Dim BT As Box3 = InitBox3D()
                For i = 0 To 2
                    AssignBox3D(BT, V(i))
                Next i
                Dim SpazioY As Double = 1
                Dim SpazioX As Double = 1
                ' Padding by one step on each side makes the scan cover rows and columns that
                ' touch the triangle's edge.
                BT.Min.x = BT.Min.x - SpazioX
                BT.Max.x = BT.Max.x + SpazioX
                BT.Min.y = BT.Min.y - SpazioY
                BT.Max.y = BT.Max.y + SpazioY
                Dim Lc As Single, l1 As Single       'rows
                ' p advances by SpazioY from the padded minimum, so rows follow the box's own
                ' offset rather than whole numbers.
                For p = BT.Min.y To BT.Max.y Step SpazioY
                    Lc = p
                    If Lc > 0 And Lc < H Then

                        Dim t As Double, X1 As Double
                        Dim Zt As Double
                        Dim n As Integer
                        Dim Px As Double
                        Dim LL() As Double
                        Dim Nt As Integer                      'Number of traveled crossings

                        LL = Nothing
                        Nt = 0
                        ' t and X1 keep the padded x span so it can be put back after the row, and
                        ' every row of this triangle starts from the same limits.
                        t = BT.Min.x
                        X1 = BT.Max.x
                        ' The loop below reads LL(1) to LL(Nt) as elevations, one per SpazioX step
                        ' along the row.
                        GetTriaScanLineZ(V(0), V(1), V(2), p, BT.Min.x, BT.Max.x, LL, Nt, SpazioX)

                        Dim spat As Double = BT.Min.x
                        ' LineColor 0 marks a row with no colour yet, which suppresses the
                        ' trailing tick below.
                        LineColor = 0
                        For n = 1 To Nt
                            Px = LL(n)

                            Try
                                Zt = Bx.Max.z - Px
                                ' Zt is the distance below the top of the range. Example: dZ 25,
                                ' five colours (four bands), z 70 gives Zt 30, Zt/dZ 1.2, and
                                ' Xi = Int(4 - 1.2) = 2.
                                Xi = CInt(Int((L - Div(Zt, dZ))))

                                ' Mode 0 always takes column 125 of the band's gradient, giving
                                ' one flat colour per band; other modes pick the column from how
                                ' far z sits inside its band.
                                If mode = 0 Then
                                    'Calcola colore senza sfumatura
                                    Yi = 125
                                Else
                                    'Calcola colore con sfumatura
                                    Yi = CInt(MaxColorLengths - (MaxColorLengths * ((Zt / dZ) - Int(Zt / dZ))))
                                End If
                                ' The clamps keep Yi within 0..256 and Xi within the filled rows
                                ' 0..Ubi-2, so values outside mzMin..mzMax take the end bands.
                                If Yi >= MaxColorLengths Then Yi = MaxColorLengths
                                If Yi <= 0 Then Yi = 0
                                If Xi > Ubi - 2 Then Xi = Ubi - 2
                                If Xi < 0 Then Xi = 0

                                LineColor = ColorMatrix(Xi, Yi)

                            Catch ex As Exception

                            End Try

                            spat = spat + SpazioX

                            ' Entry n lands at x = BT.Min.x + n - 2, so the first sample sits one
                            ' unit left of the padded box edge.
                            l1 = spat - 2
                            If l1 > 0 And l1 < W Then

                                ' Each sample becomes a vertical segment from Lc-1 to Lc+1 at
                                ' column l1.
                                Res.P1.x = l1
                                Res.P1.y = Lc - 1
                                Res.P2.x = l1
                                Res.P2.y = Lc + 1
                                Res.Color = LineColor

                                resArrCount = resArrCount + 1
                                If resArrCount > resArrSize Then
                                    resArrSize = resArrSize * 2
                                    ReDim Preserve resArr(resArrSize)
                                End If
                                resArr(resArrCount) = Res
                            End If
                        Next

                        ' The tick runs from l1+1 to l1+2 on the row in the last colour found; its
                        ' x is not checked against Width.
                        If LineColor <> 0 Then
                            Res.P1.x = l1 + 1
                            Res.P1.y = Lc
                            Res.P2.x = l1 + 2
                            Res.P2.y = Lc
                            Res.Color = LineColor

                            resArrCount = resArrCount + 1
                            If resArrCount > resArrSize Then
                                resArrSize = resArrSize * 2
                                ReDim Preserve resArr(resArrSize)
                            End If
                            resArr(resArrCount) = Res
                        End If

                        BT.Min.x = t
                        BT.Max.x = X1
                    End If
                Next

            Next

            ' The final event reports 100 with False, unlike the per-triangle events.
            Teller.SendEvents(100, False)

            ' The caller's z range only affected this run, so the mesh's box is put back before
            ' returning.
            Me.Bx = sBx

            ' Trimming to resArrCount makes UBound equal to the number of segments.
            ReDim Preserve resArr(resArrCount)
            Return resArr
        Catch exc As Exception
            Me.Bx = sBx
            Throw exc
        End Try
    End Function

    ''' <summary>
    ''' Copies every vertex into a new point list, adds extra points for each triangle according to
    ''' mode, and triangulates that list with the constraints in Constr, returning a new mesh. Mode
    ''' 0 adds the inscribed circle's centre, mode 1 the midpoints of the sides, and mode 3 the
    ''' midpoint of the longest side. Mode 2 and any other value add nothing. Tolerance is a minimum
    ''' radius in mode 0, a minimum side length in mode 1 and an angle threshold in mode 3.
    ''' </summary>
    Public Function MultiPass(ByRef Constr As Collection, Optional ByRef Tolerance As Double = 0, Optional ByRef mode As Integer = 0) As TriangleMesh
        Dim k As Integer
        Dim Triangolator As New Triangulator
        Dim NWL As New PointList
        Dim V As Coord3, V1 As Coord3, V2 As Coord3, V3 As Coord3, Ln As Double, L1 As Double, L2 As Double, Angolo As Double

        For k = 1 To PointCount
            ' The t value of each vertex is carried over unchanged.
            NWL.AddVertex(Vert(k).x, Vert(k).y, Vert(k).z, Vert(k).t)
        Next

        For k = 1 To TriangleCount
            Select Case mode
                Case 0 'Trace Triangles adding the circle center
                    Dim Reverse As Boolean = False
                    ' The code uses V as the circle centre and Ln as its radius; the other outputs
                    ' are not read.
                    CircleInTriangle(Tr(k).A, Tr(k).b, Tr(k).C, V, Ln, V1, V2, V3, Reverse)

                    'Skip triangles whose circle radius is below the tolerance
                    If Tolerance > 0 And Ln < Tolerance Then Continue For

                    Dim MaxZ As Double, MinZ As Double
                    MinZ = Min(Min(Tr(k).A.z, Tr(k).b.z), Tr(k).C.z)
                    MaxZ = Max(Max(Tr(k).A.z, Tr(k).b.z), Tr(k).C.z)

                    ' The new z averages the mesh's interpolated z with the midpoint of the
                    ' triangle's z range. Example: corner z 10, 20 and 40 give L1 25, and an
                    ' interpolated 22 gives 23.5. If no triangle contains the centre, InterpolateZ
                    ' yields 0, which halves L1.
                    L1 = MinZ + (MaxZ - MinZ) * 0.5
                    'CircleInterpolate at midpoint
                    V.z = (InterpolateZ(V.x, V.y) + L1) / 2
                    NWL.AddVertex(V.x, V.y, V.z, 0)

                Case 1 'Trace Triangles adding the middle of each side
                    ' Side lengths are only measured when a positive tolerance needs them.
                    If Tolerance > 0 Then
                        Ln = dist(Tr(k).A.x, Tr(k).A.y, Tr(k).b.x, Tr(k).b.y)
                        L1 = dist(Tr(k).b.x, Tr(k).b.y, Tr(k).C.x, Tr(k).C.y)
                        L2 = dist(Tr(k).C.x, Tr(k).C.y, Tr(k).A.x, Tr(k).A.y)
                    End If
                    ' With Tolerance 0 every midpoint is a candidate, while a negative tolerance
                    ' makes all three tests false, so no midpoints are added.
                    If (Tolerance > 0 And Ln >= Tolerance) Or (Tolerance = 0) Then
                        V = MidLine(Tr(k).A, Tr(k).b)
                        ' FindPoint returning 0 means no point lies within 0.001, so a side shared
                        ' by two triangles adds its midpoint only once.
                        If NWL.FindPoint(V.x, V.y, 0.001, 0) = 0 Then
                            V.z = (Tr(k).A.z + Tr(k).b.z) / 2
                            NWL.AddVertex(V.x, V.y, V.z, 0)
                        End If
                    End If

                    If (Tolerance > 0 And L1 >= Tolerance) Or (Tolerance = 0) Then
                        V = MidLine(Tr(k).b, Tr(k).C)
                        If NWL.FindPoint(V.x, V.y, 0.001, 0) = 0 Then
                            V.z = (Tr(k).b.z + Tr(k).C.z) / 2
                            NWL.AddVertex(V.x, V.y, V.z, 0)
                        End If
                    End If

                    If (Tolerance > 0 And L2 >= Tolerance) Or (Tolerance = 0) Then
                        V = MidLine(Tr(k).C, Tr(k).A)
                        If NWL.FindPoint(V.x, V.y, 0.001, 0) = 0 Then
                            V.z = (Tr(k).C.z + Tr(k).A.z) / 2
                            NWL.AddVertex(V.x, V.y, V.z, 0)
                        End If
                    End If
                Case 2


                Case 3 'Eliminates narrow triangles and adds the bisector
                    ' The angle is tried at each corner in turn until one exceeds Tolerance; if
                    ' none does, the triangle adds nothing.
                    Angolo = CalcolaAngolo(Tr(k).A, Tr(k).b, Tr(k).C)
                    If Angolo <= Tolerance Then Angolo = CalcolaAngolo(Tr(k).b, Tr(k).A, Tr(k).C)
                    If Angolo <= Tolerance Then Angolo = CalcolaAngolo(Tr(k).C, Tr(k).A, Tr(k).b)
                    If Angolo > Tolerance Then
                        Ln = dist(Tr(k).A.x, Tr(k).A.y, Tr(k).b.x, Tr(k).b.y)
                        L1 = dist(Tr(k).b.x, Tr(k).b.y, Tr(k).C.x, Tr(k).C.y)
                        L2 = dist(Tr(k).C.x, Tr(k).C.y, Tr(k).A.x, Tr(k).A.y)
                        ' -999 marks that no side was strictly the longest; with a tie between the
                        ' longest sides, no point is added.
                        V.z = -999
                        If Ln > L1 And Ln > L2 Then V = MidLine(Tr(k).A, Tr(k).b) : V.z = (Tr(k).A.z + Tr(k).b.z) / 2
                        If L1 > Ln And L1 > L2 Then V = MidLine(Tr(k).b, Tr(k).C) : V.z = (Tr(k).b.z + Tr(k).C.z) / 2
                        If L2 > Ln And L2 > L1 Then V = MidLine(Tr(k).A, Tr(k).C) : V.z = (Tr(k).C.z + Tr(k).A.z) / 2
                        If V.z > -999 Then
                            If NWL.FindPoint(V.x, V.y, 0.001, 0) = 0 Then
                                NWL.AddVertex(V.x, V.y, V.z, 0)
                            End If
                        End If
                    End If
                Case Else
            End Select
        Next

        ' The new mesh comes from a separate Triangulator, so this mesh is left as it was.
        Triangolator.Initialise(NWL, Constr)
        MultiPass = Triangolator.GetTriangleMesh
        NWL = Nothing
        Triangolator = Nothing
    End Function

    ''' <summary>
    ''' Builds a profile along the polyline. It adds each polyline vertex with its interpolated z,
    ''' then for every triangle and every polyline segment adds the segment ends inside the triangle
    ''' and the crossings with the triangle's three edges, each with z from the triangle's plane.
    ''' Each point's chainage along the polyline is stored in t, and the points are sorted by it.
    ''' Points closer than 0.001 in both x and y are merged, and the first one added is kept.
    ''' </summary>
    Public Function GetCrossSection(ByRef PolyLine As PointList, Optional ByRef OutsideSectionVertexAsElevation0 As Boolean = True) As PointList
        Dim np As Integer, pRes As New PointList, ss() As Coord3
        Dim v() As XY, MaxV As Short, Vtx As Coord3

        ' Slots 1 to 4 hold the triangle as a closed ring, the first corner repeated, as the
        ' Inside routine is called with.
        ReDim v(4)

        Dim Px1 As Coord3, Px2 As Coord3
        Dim PX As Coord3
        Dim i As Integer, k, j As Short
        Dim S0 As Coord3, S1 As Coord3
        Dim d As Double, nX As Double, nY As Double, nZ As Double

        MaxV = PolyLine.Count

        ' iSez is a class field, so it keeps the last section's polyline after the call; index 0
        ' is unused.
        ReDim iSez(MaxV)

        For i = 1 To MaxV
            PolyLine.GetPoint(i, iSez(i).x, iSez(i).y, iSez(i).z, 0)
        Next i

        Dim XI As Double, YI As Double, ZI As Double
        For i = 1 To MaxV
            XI = iSez(i).x
            YI = iSez(i).y
            ZI = InterpolateZ(XI, YI)
            ' A z of exactly 0 is taken as "not on the mesh", and the polyline's own z is used
            ' instead.
            If ZI = 0 Then ZI = iSez(i).z
            ' With the flag True every vertex is added; with it False, only vertices whose
            ' resulting z is above 0 are added. These entries come first, so later plane points at
            ' the same spot are dropped.
            If OutsideSectionVertexAsElevation0 Or (Not OutsideSectionVertexAsElevation0 And ZI > 0) Then myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))
        Next i

        Dim ii As Integer
        For i = 1 To TriangleCount
            Px1 = Tr(i).A
            Px2 = Tr(i).b
            PX = Tr(i).C
            v(1).X = Px1.x : v(1).Y = Px1.y
            v(2).X = Px2.x : v(2).Y = Px2.y
            v(3).X = PX.x : v(3).Y = PX.y
            v(4).X = Px1.x : v(4).Y = Px1.y
            ' n is the cross product of (C - A) and (B - A) using the corners Px2 and PX, the
            ' triangle's plane normal. Then z = Px1.z - (nX*dx + nY*dy)/nZ. Example: corners
            ' (0,0,0), (10,0,10) and (0,10,0) give nX 100, nY 0 and nZ -100, and at (4,3) z = 0 -
            ' 400/-100 = 4.
            nX = (Px2.Y - PX.Y) * (Px1.z - PX.z) - (Px2.z - PX.z) * (Px1.Y - PX.Y)
            nY = (Px2.z - PX.z) * (Px1.X - PX.X) - (Px2.X - PX.X) * (Px1.z - PX.z)
            nZ = (Px2.X - PX.X) * (Px1.Y - PX.Y) - (Px2.Y - PX.Y) * (Px1.X - PX.X)
            For k = 1 To MaxV - 1
                S0 = iSez(k)
                S1 = iSez(k + 1)
                ii = 4
                ' The code treats j > 1 as the point lying inside the triangle.
                Inside(v, ii, S0.x, S0.y, j)

                If j > 1 Then
                    XI = S0.x : YI = S0.y
                    d = nX * (XI - Px1.x) + nY * (YI - Px1.y)
                    ZI = Px1.z - Div(d, nZ)
                    myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))

                End If

                ii = 4
                Inside(v, ii, S1.x, S1.y, j)
                If j > 1 Then
                    XI = S1.x : YI = S1.y
                    d = nX * (XI - Px1.x) + nY * (YI - Px1.y)
                    ZI = Px1.z - Div(d, nZ)
                    myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))
                End If

                ' LINE_INTERSECTION writes the crossing into XI and YI, and its return value in j
                ' is not read.
                If SEGMENT_INTERSECT(Px1.x, Px1.y, Px2.x, Px2.y, S0.x, S0.y, S1.x, S1.y) Then
                    j = LINE_INTERSECTION(Px1.x, Px1.y, Px2.x, Px2.y, S0.x, S0.y, S1.x, S1.y, XI, YI)
                    d = nX * (XI - Px1.x) + nY * (YI - Px1.y)
                    ZI = Px1.z - Div(d, nZ)
                    myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))
                End If


                If SEGMENT_INTERSECT(Px2.x, Px2.y, PX.x, PX.y, S0.x, S0.y, S1.x, S1.y) Then
                    j = LINE_INTERSECTION(Px2.x, Px2.y, PX.x, PX.y, S0.x, S0.y, S1.x, S1.y, XI, YI)
                    d = nX * (XI - Px1.x) + nY * (YI - Px1.y)
                    ZI = Px1.z - Div(d, nZ)
                    myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))
                End If

                If SEGMENT_INTERSECT(Px1.x, Px1.y, PX.x, PX.y, S0.x, S0.y, S1.x, S1.y) Then
                    j = LINE_INTERSECTION(Px1.x, Px1.y, PX.x, PX.y, S0.x, S0.y, S1.x, S1.y, XI, YI)
                    d = nX * (XI - Px1.x) + nY * (YI - Px1.y)
                    ZI = Px1.z - Div(d, nZ)
                    myAddSezPt(ss, np, DoubleToCoord(XI, YI, ZI))
                End If


            Next k
        Next i

        Dim Fine As Box3 = InitBox3D
        For i = 1 To np
            AssignBox3D(Fine, ss(i))
        Next i

        ' The chainage adds full segment lengths until PntOnLine returns 2 for the point. Example:
        ' polyline (0,0)-(10,0)-(10,5) and point (10,3) give t = 10 + 3 = 13. A point that no
        ' segment reports keeps its t unassigned here.
        For i = 1 To np
            d = 0
            For k = 1 To MaxV - 1
                S0 = iSez(k)
                S1 = iSez(k + 1)
                If PntOnLine(S0.x, S0.y, S1.x, S1.y, ss(i).x, ss(i).y) = 2 Then
                    ss(i).t = d + dist(S0.x, S0.y, ss(i).x, ss(i).y)
                    Exit For
                Else
                    d = d + dist(S0.x, S0.y, S1.x, S1.y)
                End If
            Next k
        Next i

        ' The exchange sort compares every pair, so it is quadratic and does not keep the original
        ' order of equal chainages.
        For i = 1 To np - 1
            For k = i + 1 To np
                If ss(i).t > ss(k).t Then
                    Vtx = ss(i)
                    ss(i) = ss(k)
                    ss(k) = Vtx
                End If
            Next k
        Next i

        For i = 1 To np
            pRes.AddVertex(ss(i).x, ss(i).y, ss(i).z, ss(i).t)
        Next i

        ' The result is tagged as a section model for consumers of PointList.
        pRes.Model = Triangulator.cEnumModel.tdSection

        Return pRes
    End Function
    ''' <summary>
    ''' Scans every stored point and returns without adding when one lies within 0.001 in both x and
    ''' y. Otherwise it grows the array by one and stores x, y and z at index np, starting from 1.
    ''' The t field is not written here.
    ''' </summary>
    Private Sub myAddSezPt(ByRef sz() As Coord3, ByRef np As Integer, ByVal p As Coord3)
        Dim i As Integer

        For i = 1 To np
            If Math.Abs(sz(i).x - p.x) < 1.0E-03 And Math.Abs(sz(i).y - p.y) < 1.0E-03 Then
                Exit Sub
            End If
        Next i

        np = np + 1

        ReDim Preserve sz(np)

        sz(np).x = p.x
        sz(np).y = p.y
        sz(np).z = p.z
    End Sub
    ''' <summary>
    ''' Walks the triangles in order and uses the first one that passes both the MinMax test and the
    ''' Inside test, so a point on a shared edge takes the earlier triangle. The z comes from that
    ''' triangle's plane: D is the same determinant as nZ in GetCrossSection, giving 4 at (4,3) for
    ''' the example triangle there. DefaultValue is returned when no triangle matches or D is 0, and
    ''' On Error Resume Next skips any statement that fails.
    ''' </summary>
    Public Function InterpolateZ(ByRef X As Double, ByRef Y As Double, Optional ByRef DefaultValue As Double = 0) As Double
        On Error Resume Next
        Dim R As Double, p(3) As XY, v(4) As XY, i As Integer
        Dim nX As Double, nY As Double, D As Double, Z(2) As Double
        Dim InsideZ As Short

        R = DefaultValue

        For i = 1 To Me.TriangleCount
            If MinMax(X, Y, Tr(i).A, Tr(i).b, Tr(i).C) Then
                p(1).X = Tr(i).A.x
                p(1).Y = Tr(i).A.y
                Z(0) = Tr(i).A.z


                p(2).X = Tr(i).b.x
                p(2).Y = Tr(i).b.y
                Z(1) = Tr(i).b.z

                p(3).X = Tr(i).C.x
                p(3).Y = Tr(i).C.y
                Z(2) = Tr(i).C.z


                v(1) = p(1)
                v(2) = p(2)
                v(3) = p(3)
                v(4) = p(1)

                Inside(v, 4, X, Y, InsideZ)

                If InsideZ > 1 Then
                    nX = (p(2).Y - p(3).Y) * (Z(0) - Z(2)) - (Z(1) - Z(2)) * (p(1).Y - p(3).Y)
                    nY = (Z(1) - Z(2)) * (p(1).X - p(3).X) - (p(2).X - p(3).X) * (Z(0) - Z(2))
                    D = (p(2).X - p(3).X) * (p(1).Y - p(3).Y) - (p(2).Y - p(3).Y) * (p(1).X - p(3).X)
                    If D <> 0 Then
                        R = Z(0) - (((nX * (X - p(1).X)) + (nY * (Y - p(1).Y))) / D)
                    End If
                    Return R
                End If

            End If
        Next i
        Return R
    End Function
    ''' <summary>
    ''' Applies the same plane formula to one given triangle without an inside test, so points
    ''' outside it are extrapolated. Index 0 or above TriangleCount exits early with the Double
    ''' default 0. A degenerate triangle (D = 0) returns corner A's z.
    ''' </summary>
    Public Function GetZ(ByRef TriIndex As Integer, ByRef X As Double, ByRef Y As Double) As Double
        On Error Resume Next
        Dim t As Integer, p(3) As XY
        Dim nX As Double, nY As Double, D As Double, zRes As Double, Z(2) As Double
        t = TriIndex
        If t = 0 Or t > Me.TriangleCount Then
            Exit Function
        End If

        p(1).X = Tr(t).A.x
        p(1).Y = Tr(t).A.y
        Z(0) = Tr(t).A.z

        p(2).X = Tr(t).b.x
        p(2).Y = Tr(t).b.y
        Z(1) = Tr(t).b.z

        p(3).X = Tr(t).C.x
        p(3).Y = Tr(t).C.y
        Z(2) = Tr(t).C.z

        nX = (p(2).Y - p(3).Y) * (Z(0) - Z(2)) - (Z(1) - Z(2)) * (p(1).Y - p(3).Y)
        nY = (Z(1) - Z(2)) * (p(1).X - p(3).X) - (p(2).X - p(3).X) * (Z(0) - Z(2))
        D = (p(2).X - p(3).X) * (p(1).Y - p(3).Y) - (p(2).Y - p(3).Y) * (p(1).X - p(3).X)

        If D <> 0 Then
            zRes = Z(0) - (((nX * (X - p(1).X)) + (nY * (Y - p(1).Y))) / D)
        Else
            zRes = Z(0)
        End If
        Return zRes
    End Function

    ''' <summary>
    ''' Writes a VRML 2.0 text file with a header that includes a timestamp, then one
    ''' IndexedFaceSet. Coordinates are shifted by the box centre when autocenter is set (otherwise
    ''' C stays at zero) and multiplied by scala. The mesh z becomes VRML y, and the negated mesh y
    ''' becomes VRML z.
    ''' </summary>
    Public Sub SaveToWRL(ByRef File As String, Optional ByRef autocenter As Boolean = False, Optional ByRef scala As Double = 1)
        Dim C As Coord3, ii As Integer, v As Double, x As Double, Y As Double, s As String, f As Short
        Dim vIdx(3) As Integer

        If autocenter Then
            C.x = (Bx.Max.x + Bx.Min.x) * 0.5
            C.y = (Bx.Max.y + Bx.Min.y) * 0.5
            C.z = (Bx.Max.z + Bx.Min.z) * 0.5
        End If

        f = FreeFile()
        FileOpen(f, File, OpenMode.Output, OpenAccess.Write)

        s = ("#VRML V2.0 utf8" & vbCrLf)
        s = s & ("#Produced by Terrain5.dll © 2014" & vbCrLf)
        s = s & ("#" & Now() & vbCrLf & vbCrLf)
        s = s & ("#tx 0" & vbCrLf)
        s = s & ("#ty 0" & vbCrLf)

        s = s & ("NavigationInfo {headlight TRUE speed 300}" & vbCrLf)
        s = s & ("Transform { children" & vbCrLf)
        s = s & ("    Shape {" & vbCrLf)
        s = s & ("        appearance" & vbCrLf)
        s = s & ("        Appearance {" & vbCrLf)
        s = s & ("            material" & vbCrLf)
        s = s & ("            Material { ambientIntensity 0.5  diffuseColor   0 .8 .5}}" & vbCrLf)

        PrintLine(f, s)
        PrintLine(f)

        s = ("geometry  ")
        s = s & ("DEF Default_DEF_Name")
        s = s & vbCrLf & (" IndexedFaceSet { ")
        s = s & vbCrLf & ("  coord Coordinate { ")
        s = s & vbCrLf & ("point [")
        s = s & vbCrLf


        PrintLine(f, s)
        For ii = 1 To Me.PointCount
            x = (Vert(ii).x - C.x) * scala
            Y = (Vert(ii).z - C.z) * scala
            v = (Vert(ii).y - C.y) * scala

            ' Values are rounded to two decimals, and Str puts a leading space before non-negative
            ' numbers.
            s = Str(Math.Round(x, 2)) & " " & Str(Math.Round(Y, 2)) & " " & Str(Math.Round(-v, 2)) & ","
            PrintLine(f, s)
        Next ii


        s = vbCrLf & "]"
        s = s & vbCrLf & "}"
        s = s & vbCrLf & "coordIndex  [ " & vbCrLf

        PrintLine(f, s)

        For ii = 1 To Me.TriangleCount
            ' The code uses each corner's t as its 1-based vertex number, and the minus 1 below
            ' turns it into VRML's zero-based index.
            vIdx(1) = Tr(ii).A.t
            vIdx(2) = Tr(ii).b.t
            vIdx(3) = Tr(ii).C.t

            ' Corners are written as b, A, C, which reverses the A-B-C winding order, and -1 ends
            ' each face.
            s = vIdx(2) - 1 & ", " & vIdx(1) - 1 & ", " & vIdx(3) - 1 & ", -1, "

            PrintLine(f, s)
        Next ii

        s = vbCrLf & "]"
        s = s & vbCrLf & "}"
        s = s & vbCrLf & "}"
        s = s & vbCrLf & "}"

        PrintLine(f, s)

        FileClose(f)
    End Sub

End Class
