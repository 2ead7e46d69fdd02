Imports Rec = DirectCadDataProvider.DataProvider.Record

''' <summary>
''' One test a job of Terrain14 and DirectCadDataProvider, on points made here, then the rules and
''' error paths those jobs rest on. The licence check stays as it is (no licence file here).
''' </summary>
Public Class LibrariesTests

    ' n x n points, spacing 10, on the plane z = x + 2y.
    Private Shared Function PlanPoints(Optional n As Integer = 3) As PointList
        Dim pl As New PointList
        For j = 0 To n - 1
            For i = 0 To n - 1
                pl.AddVertex(i * 10, j * 10, i * 10 + 2 * j * 10)
            Next
        Next
        Return pl
    End Function

    ' 5 x 5 points, spacing 10, flat at 0 but for a spike of 100 at (20, 20).
    Private Shared Function SpikePoints() As PointList
        Dim pl As New PointList
        For j = 0 To 4
            For i = 0 To 4
                pl.AddVertex(i * 10, j * 10, If(i = 2 And j = 2, 100, 0))
            Next
        Next
        Return pl
    End Function

    ' As the program does it: Initialise without constraints, then GetTriangleMesh.
    Private Shared Function Triangulate(pl As PointList) As TriangleMesh
        Dim t As New Triangulator
        t.Initialise(pl)
        Return t.GetTriangleMesh()
    End Function

    Private Shared Function Record(source As String, x As Double, y As Double) As Rec
        Dim r As New Rec
        r.Initialize()
        r.AddVertex(x, y)
        r.Source = source
        Return r
    End Function

    ' The summed plan area of the mesh's triangles.
    Private Function PlanArea(m As TriangleMesh) As Double
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3 As Double
        For i = 1 To m.TriangleCount
            m.GetTriangle(i, x1, y1, z1, x2, y2, z2, x3, y3, z3)
            PlanArea += Math.Abs((x2 - x1) * (y3 - y1) - (x3 - x1) * (y2 - y1)) / 2
        Next
    End Function

    <Fact>
    Public Sub Triangulates_a_point_grid()
        Dim m = Triangulate(PlanPoints())
        Assert.Equal(9, m.PointCount)
        Assert.Equal(8, m.TriangleCount)
    End Sub

    <Fact>
    Public Sub Constraint_across_a_grid_leaves_no_hole()
        ' The path (0,0)-(40,30) crosses nine triangles of the 5 x 5 grid; their refill must still
        ' cover the 40 x 40 square.
        Dim c As New PointList
        c.Model = Triangulator.cEnumModel.csPath
        c.AddVertex(0, 0, 0)
        c.AddVertex(40, 30, 0)
        Dim t As New Triangulator
        t.Initialise(PlanPoints(5), New Collection From {c})
        Dim m = t.GetTriangleMesh()
        Assert.Equal(1600.0, PlanArea(m), 6)
    End Sub

    <Fact>
    Public Sub Wrl_file_is_closed_when_loading_stops()
        Dim f = IO.Path.GetTempFileName()
        Try
            ' No IndexedFaceSet: Nothing comes back. A bad #tx number: the load throws.
            IO.File.WriteAllText(f, "#tx 0" & vbLf & "#ty 0" & vbLf & "Shape {}" & vbLf)
            Assert.Null(New Triangulator().LoadFromWRL(f))
            IO.File.Open(f, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
            IO.File.WriteAllText(f, "#tx abc" & vbLf)
            Assert.ThrowsAny(Of Exception)(Function() New Triangulator().LoadFromWRL(f))
            IO.File.Open(f, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub Second_extrusion_builds_its_own_faces()
        Dim sm As New SolidMesh
        For Each x0 In {0.0, 100.0}
            Dim sq As New PointList
            For Each c In {New Double() {0, 0}, New Double() {10, 0}, New Double() {10, 10}, New Double() {0, 10}, New Double() {0, 0}}
                sq.AddVertex(x0 + c(0), c(1), 0)
            Next
            sm.ExtrudePointList(sq, 5)
        Next
        Dim m = sm.GetTriangleMesh()
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3 As Double, farOnes As Integer
        For i = 1 To m.TriangleCount
            m.GetTriangle(i, x1, y1, z1, x2, y2, z2, x3, y3, z3)
            If Math.Min(x1, Math.Min(x2, x3)) >= 100 Then farOnes += 1
        Next
        ' Two caps and four walls of two triangles each.
        Assert.Equal(12, farOnes)
    End Sub

    <Fact>
    Public Sub Interpolates_height_inside_and_default_outside()
        Dim m = Triangulate(PlanPoints())
        Assert.Equal(15.0, m.InterpolateZ(5, 5), 6)
        Assert.Equal(-5.0, m.InterpolateZ(100, 100, -5), 6)
    End Sub

    <Fact>
    Public Sub Grids_a_mesh_into_square_quads()
        ' Three arguments, as the program calls it.
        Dim q = Triangulate(PlanPoints()).GetSquareQuadMesh(4, -1, "")
        Assert.Equal(16, q.QuadCount)
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3, x4, y4, z4 As Double
        For i = 1 To q.QuadCount
            q.GetQuad(i, x1, y1, z1, x2, y2, z2, x3, y3, z3, x4, y4, z4)
            For Each c In {(x1, y1, z1), (x2, y2, z2), (x3, y3, z3), (x4, y4, z4)}
                If c.Item1 >= 0 And c.Item1 <= 20 And c.Item2 >= 0 And c.Item2 <= 20 Then
                    Assert.Equal(c.Item1 + 2 * c.Item2, c.Item3, 6)
                Else
                    Assert.Equal(-1.0, c.Item3)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub Traces_contour_levels_on_the_plane()
        Dim lv = Triangulate(PlanPoints()).InterpolateCurveLevel(10, 0, 1, TriangleMesh.clCurveMode.CL_PLAIN)
        Assert.Equal(5, lv.Count)
        Dim x, y, z As Double
        Dim k = 0
        For Each p As PointList In lv
            k += 1
            Assert.Equal(k * 10.0, p.Elevation)
            For i = 1 To p.Count
                p.GetPoint(i, x, y, z)
                Assert.Equal(p.Elevation, x + 2 * y, 6)
            Next
        Next
    End Sub

    <Fact>
    Public Sub Contour_mode_of_the_program_gives_smoothed_levels()
        Dim m = Triangulate(PlanPoints())
        Dim Points = Function(p As PointList) Enumerable.Range(1, p.Count).Select(Function(i)
                                                                                       Dim x, y, z As Double
                                                                                       p.GetPoint(i, x, y, z)
                                                                                       Return (x, y)
                                                                                   End Function).ToList()
        ' The mesh hands back its own collection of levels, so the plain ones are read first.
        Dim Plain = m.InterpolateCurveLevel(10, 0, 1, TriangleMesh.clCurveMode.CL_PLAIN).Cast(Of PointList).Select(Points).ToList()
        Dim lv = m.InterpolateCurveLevel(10, 0, 1, TriangleMesh.clCurveMode.swConvex)
        Assert.Equal(5, lv.Count)
        ' The B-spline draws other points than the plain polyline, still on the level line.
        For k = 1 To 5
            Dim p As PointList = lv(k)
            Assert.Equal(k * 10.0, p.Elevation)
            Assert.NotEqual(Plain(k - 1), Points(p))
            Assert.All(Points(p), Sub(c) Assert.Equal(p.Elevation, c.Item1 + 2 * c.Item2, 6))
        Next
    End Sub

    <Fact>
    Public Sub No_contour_above_the_highest_point()
        Assert.Null(Triangulate(PlanPoints()).InterpolateCurveLevel(10, 100))
    End Sub

    <Fact>
    Public Sub Contour_along_mesh_edges_is_traced_whatever_the_corner_order()
        ' On z = 20 - x, level 20 runs along the edge x = 0, met only by triangles whose third
        ' corner is below and whose tied corners come first. Level 10 runs along inner edges, met
        ' from both sides, and is traced once like the other two.
        Dim pl As New PointList
        For j = 0 To 2
            For i = 0 To 2
                pl.AddVertex(i * 10, j * 10, 20 - i * 10)
            Next
        Next
        Dim lv = Triangulate(pl).InterpolateCurveLevel(10, 0, 1, TriangleMesh.clCurveMode.CL_PLAIN)
        Assert.Equal({0.0, 10.0, 20.0}, lv.Cast(Of PointList).Select(Function(p) p.Elevation))
        Dim x, y, z As Double
        For Each p As PointList In lv
            Assert.Equal(lv(1).Count, p.Count)
            For i = 1 To p.Count
                p.GetPoint(i, x, y, z)
                Assert.Equal(20 - p.Elevation, x, 6)
            Next
        Next
    End Sub

    <Fact>
    Public Sub No_contour_of_one_point_from_a_pit_a_hair_below_the_level()
        ' Every segment of level 0 shrinks to the point (10, 10), so no line is left to draw.
        Dim pl As New PointList
        For Each c In {({0, 0}), ({20, 0}), ({0, 20}), ({20, 20})}
            pl.AddVertex(c(0), c(1), 1)
        Next
        pl.AddVertex(10, 10, -1.0E-20)
        Assert.Empty(Triangulate(pl).InterpolateCurveLevel(1.5, 0))
    End Sub

    <Fact>
    Public Sub Kriging_returns_the_data_at_data_points()
        Dim pl = PlanPoints()
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_DEFAULT, Triangulator.cKrigingConstants.KG_Spherical)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_Nugget, 0)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_TotalVariograms, 1)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_Scale1, 10)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_Coeff1, 30)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_Aniso1, 30)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_xCells, 3)
        pl.KrigeSet(Triangulator.cKrigingConstants.KG_yCells, 3)
        Dim q = pl.GetKriging()
        Assert.Equal(4, q.QuadCount)
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3, x4, y4, z4 As Double
        For i = 1 To q.QuadCount
            q.GetQuad(i, x1, y1, z1, x2, y2, z2, x3, y3, z3, x4, y4, z4)
            Assert.Equal(x1 + 2 * y1, z1, 6)
            Assert.Equal(x3 + 2 * y3, z3, 6)
        Next
    End Sub

    <Fact>
    Public Sub Smoothing_lowers_a_spike_in_the_triangles()
        Dim m = Triangulate(SpikePoints())
        Assert.Equal(100.0, m.InterpolateZ(20, 20))
        m.SmoothGauss(1)
        Dim z = m.InterpolateZ(20, 20)
        Assert.InRange(z, 1.0, 99.0)
        Assert.Equal(32, m.TriangleCount)
    End Sub

    <Fact>
    Public Sub Smoothing_and_subdivision_keep_the_point_tags()
        ' t of a mesh point is the number of the input point it came from.
        Dim Tags = Function(m As TriangleMesh) Enumerable.Range(1, 25).Select(Function(i)
                                                                                 Dim x, y, z, t As Double
                                                                                 m.GetPoint(i, x, y, z, t)
                                                                                 Return t
                                                                             End Function).ToList()
        Dim m1 = Triangulate(SpikePoints())
        Dim before = Tags(m1)
        m1.SmoothGauss(1)
        Assert.Equal(before, Tags(m1))
        Dim m2 = Triangulate(SpikePoints())
        m2.ButterflySubdivision(1)
        Assert.Equal(before, Tags(m2))
    End Sub

    <Fact>
    Public Sub Excavation_bottom_follows_the_path_down_and_up()
        ' Mode 2: the bottom takes the path's heights, 20 at x = 5 and 8 at x = 35, along y = 5
        ' (going down) and along y = 35 (going up). The ground there is flat at 0.
        Dim path As New PointList
        path.Model = Triangulator.cEnumModel.tdPolygon
        For Each c In {({5, 5, 20}), ({35, 5, 8}), ({35, 35, 8}), ({5, 35, 20}), ({5, 5, 20})}
            path.AddVertex(c(0), c(1), c(2))
        Next
        ' Each bottom point on the two sides checked, and counted.
        Dim Bottom = Function(ex As TriangleMesh)
                         Dim x, y, z As Double, n As Integer
                         For i = 1 To ex.PointCount
                             ex.GetPoint(i, x, y, z)
                             If z <> 0 And (Math.Abs(y - 5) < 0.000001 Or Math.Abs(y - 35) < 0.000001) Then
                                 Assert.Equal(20 - 0.4 * (x - 5), z, 6)
                                 n += 1
                             End If
                         Next
                         Return n
                     End Function
        Assert.Equal(14, Bottom(Triangulate(SpikePoints()).Excavation(path, 0, Nothing, 2)))
        ' The second excavation routine takes the same path to the same bottom.
        Assert.True(Bottom(GetType(TriangleMesh).GetMethod("Excavation2", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Triangulate(SpikePoints()), {path, 0.0, Nothing, 2, 0.0})) > 4)
    End Sub

    <Fact>
    Public Sub MultiPass_adds_a_centre_per_triangle()
        Dim m = Triangulate(SpikePoints())
        ' As the program calls it, with no constraints.
        Dim m2 = m.MultiPass(Nothing)
        Assert.Equal(25 + 32, m2.PointCount)
        Assert.Equal(3 * m.TriangleCount, m2.TriangleCount)
    End Sub

    <Fact>
    Public Sub Mesh_saved_to_binary_loads_back_the_same_triangles()
        Dim m = Triangulate(SpikePoints())
        ' With contour levels traced: the saved mesh holds them as PointLists.
        Assert.NotNull(m.InterpolateCurveLevel(10, 0))
        ' And with its edge list.
        m.GenerateEdgeList()
        Dim f = Path.GetTempFileName()
        Try
            m.SaveToBinary(f)
            Dim m2 As New TriangleMesh
            Assert.True(m2.LoadFromBinary(f))
            Assert.Equal(m.TriangleCount, m2.TriangleCount)
            Dim a(8), b(8) As Double
            For i = 1 To m.TriangleCount
                m.GetTriangle(i, a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8))
                m2.GetTriangle(i, b(0), b(1), b(2), b(3), b(4), b(5), b(6), b(7), b(8))
                Assert.Equal(a, b)
            Next
            Dim e1(3), e2(3) As Integer
            For i = 1 To m.EdgeCount
                m.GetEdge(i, e1(0), e1(1), e1(2), e1(3))
                m2.GetEdge(i, e2(0), e2(1), e2(2), e2(3))
                Assert.Equal(e1, e2)
            Next
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub Drawing_buffer_holds_one_record_a_triangle()
        Dim m = Triangulate(SpikePoints())
        Dim b = m.GetDrawingBuffer(New Rec)
        Assert.Equal(m.TriangleCount, b.nObj)
        For i = 1 To b.nObj
            Assert.Equal(3, b.Obj(i).nv)
        Next
    End Sub

    <Fact>
    Public Sub Colour_ramp_paints_the_top_band()
        ' Three colours over 0..100 make two bands; the spike reaches into the top one.
        Dim m = Triangulate(SpikePoints())
        Dim r = m.GetImageMapRampColor(50, 50, 0, 100, {&HFF, &HFF00, &HFF0000}, 0)
        Assert.True(r.Length > 1)
        For i = 1 To r.Length - 1
            Assert.NotEqual(0, r(i).Color)
        Next
    End Sub

    <Fact>
    Public Sub Vrml_export_centres_the_model_on_its_box()
        ' Plan 100..120 by 200..240, heights 10..30: the centre is (110, 220, 20).
        Dim pl As New PointList
        For Each p In {({100, 200, 10}), ({120, 200, 10}), ({120, 240, 30}), ({100, 240, 30})}
            pl.AddVertex(p(0), p(1), p(2))
        Next
        Dim m = Triangulate(pl)
        ' A ramp image build that fails part way (its progress listener throws) keeps the box.
        Dim st As New Status
        AddHandler st.Progress, Sub(pc) Throw New InvalidOperationException()
        st.Listen()
        Try
            Assert.Throws(Of InvalidOperationException)(Function() m.GetImageMapRampColor(50, 50, 0, 1000, {&HFF, &HFF00}, 0))
        Finally
            Call New Status().Listen()
        End Try
        Dim f = Path.GetTempFileName()
        Try
            m.SaveToWRL(f, True)
            ' VRML x, height, minus plan y.
            Dim got = File.ReadAllLines(f).Where(Function(l) l.EndsWith(",")).
                Select(Function(l) String.Join(" ", l.TrimEnd(","c).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).
                OrderBy(Function(l) l, StringComparer.Ordinal)
            Assert.Equal({"-10 -10 20", "-10 10 -20", "10 -10 20", "10 10 -20"}, got)
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub Convex_hull_of_points_that_share_a_y()
        Dim pl As New PointList
        For Each p In {({0, 0}), ({10, 0}), ({10, 10}), ({0, 10}), ({5, 5})}
            pl.AddVertex(p(0), p(1), 0)
        Next
        Dim h = pl.GetConvexHull()
        ' Clockwise, up the left side first, ending with the vertex of least x.
        Assert.Equal(4, h.Count)
        Dim x, y, z As Double
        Dim got As New List(Of String)
        For i = 1 To h.Count
            h.GetPoint(i, x, y, z)
            got.Add(x & "," & y)
        Next
        Assert.Equal({"0,10", "10,10", "10,0", "0,0"}, got.ToArray())
    End Sub

    <Fact>
    Public Sub DirectCad_buffer_saves_and_loads()
        Dim b As New ObjectsBuffer
        b.Add(Record("Courbes", 1, 2))
        b.Add(Record("Points", 3, 4))
        Dim f = Path.GetTempFileName()
        Try
            Dim dp As New DataProvider
            dp.SaveToFile(f, b)
            Dim b2 = dp.LoadFromFile(f)
            Assert.Equal(2, b2.nObj)
            Assert.Equal(4.0, b2.Obj(2).Vert(1).y)
            Assert.Equal("Courbes", b2.Obj(1).Source)
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub DirectCad_load_refuses_a_type_a_save_does_not_hold()
        ' A record whose Tag holds a framework object other than a primitive or a string.
        Dim b As New ObjectsBuffer
        Dim r = Record("Courbes", 1, 2)
        r.Tag = New System.Text.StringBuilder("x")
        b.Add(r)
        Dim f = Path.GetTempFileName()
        Try
            Dim dp As New DataProvider
            dp.SaveToFile(f, b)
            Dim ex = Assert.Throws(Of ApplicationException)(Sub() dp.LoadFromFile(f))
            Assert.IsType(Of Runtime.Serialization.SerializationException)(ex.InnerException)
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub DirectCad_load_and_save_error_paths()
        Dim dp As New DataProvider
        Assert.Null(dp.LoadFromFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())))
        Assert.Throws(Of ApplicationException)(Sub() dp.SaveToFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "x.bin"), New ObjectsBuffer))
    End Sub

    <Fact>
    Public Sub Inverted_box_compare_tells_a_box_inside_from_one_that_sticks_out()
        Dim Cadre, Dedans, Debord As DirectCadDataProvider.DataProvider.Box
        Cadre.Max.x = 10 : Cadre.Max.y = 10
        Dedans.Min.x = 2 : Dedans.Min.y = 2 : Dedans.Max.x = 8 : Dedans.Max.y = 8
        Debord = Dedans : Debord.Max.y = 20
        ' 1 inside, 2 overlapping, as without invert.
        Assert.Equal(1S, Cadre.Compare(Dedans, True))
        Assert.Equal(2S, Cadre.Compare(Debord, True))
    End Sub

    <Fact>
    Public Sub Clear_by_source_then_add_again()
        Dim b As New ObjectsBuffer
        b.Add(Record("A", 1, 1))
        b.Add(Record("B", 2, 2))
        b.Add(Record("a", 3, 3))
        ' Source codes compare without case.
        b.Clear("A")
        Assert.Equal(1, b.nObj)
        Assert.Equal("B", b.Obj(1).Source)
        ' No match leaves the buffer as it is.
        b.Clear("Z")
        Assert.Equal(1, b.nObj)
        ' Removing everything leaves no room; the next Add must grow the array.
        b.Clear("B")
        Assert.Equal(0, b.nObj)
        Assert.Equal(1, b.Add(Record("C", 4, 4)))
        Assert.Equal(2, b.Add(Record("D", 5, 5)))
        Assert.Equal("D", b.Obj(2).Source)
    End Sub

    <Fact>
    Public Sub AddRange_keeps_positions_and_grows_on_next_add()
        Dim a As New ObjectsBuffer
        a.Add(Record("A", 1, 1))
        Dim b As New ObjectsBuffer
        b.Add(Record("B", 2, 2))
        b.Add(Record("C", 3, 3))
        a.AddRange(b)
        Assert.Equal(3, a.nObj)
        Assert.Equal({"A", "B", "C"}, {a.Obj(1).Source, a.Obj(2).Source, a.Obj(3).Source})
        Assert.Equal(4, a.Add(Record("D", 4, 4)))
        Assert.Equal("D", a.Obj(4).Source)
    End Sub

    <Fact>
    Public Sub Swapping_an_edge_turns_the_diagonal_of_its_two_triangles()
        Dim m As TriangleMesh = Triangulate(PlanPoints())
        m.GenerateEdgeList()
        Dim ta, tb, v1, v2, n As Integer, a(2), b(2), t(8) As Double
        Dim Signed = Function(k As Integer)
                         m.GetTriangle(k, t(0), t(1), t(2), t(3), t(4), t(5), t(6), t(7), t(8))
                         Return ((t(3) - t(0)) * (t(7) - t(1)) - (t(6) - t(0)) * (t(4) - t(1))) / 2
                     End Function
        ' Each cell diagonal in turn, on a fresh mesh: its ends differ in x and in y, so its two
        ' triangles make a square.
        For e = 1 To m.EdgeCount
            m = Triangulate(PlanPoints())
            m.GenerateEdgeList()
            m.GetEdge(e, ta, tb, v1, v2)
            m.GetPoint(v1, a(0), a(1), a(2))
            m.GetPoint(v2, b(0), b(1), b(2))
            If tb = 0 Or a(0) = b(0) Or a(1) = b(1) Then Continue For
            n += 1
            Dim turn = Math.Sign(Signed(ta))
            GetType(TriangleMesh).GetMethod("SwapEdge", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m, {e})
            For Each k In {ta, tb}
                ' Each new triangle is half the square, keeps the mesh's winding, and has one end
                ' of the old diagonal.
                Assert.Equal(turn * 50.0, Signed(k), 6)
                Dim ends = 0
                For c = 0 To 6 Step 3
                    If (t(c) = a(0) And t(c + 1) = a(1)) Or (t(c) = b(0) And t(c + 1) = b(1)) Then ends += 1
                Next
                Assert.Equal(1, ends)
            Next
        Next
        ' Four diagonals, each listed once from either triangle.
        Assert.Equal(8, n)
    End Sub

    <Fact>
    Public Sub Plan_overlap_with_a_triangle_that_shares_corners()
        Dim m = Triangulate(PlanPoints())
        Dim p(8) As Double
        m.GetTriangle(1, p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8))
        ' The same triangle: its three sides.
        Dim r As New Collection
        m.TriangleIntersectTriangle2D(1, p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), r)
        Assert.Equal(3, r.Count)
        ' Two shared corners and the centre: no side of the overlap reaches the third corner.
        Dim cx = (p(0) + p(3) + p(6)) / 3, cy = (p(1) + p(4) + p(7)) / 3
        r = New Collection
        m.TriangleIntersectTriangle2D(1, p(0), p(1), p(2), p(3), p(4), p(5), cx, cy, 0, r)
        Assert.True(r.Count > 0)
        Dim x, y, z As Double
        For Each s As PointList In r
            For i = 1 To s.Count
                s.GetPoint(i, x, y, z)
                Assert.False(Math.Abs(x - p(6)) < 0.001 And Math.Abs(y - p(7)) < 0.001)
            Next
        Next
    End Sub

    <Fact>
    Public Sub Triangle_intersection_stays_behind_the_licence()
        Dim t As New Triangulator
        Dim x1, y1, z1, x2, y2, z2 As Double
        ' Two triangles that cross; without a registered licence the answer is 0.
        Dim r = t.TriangleIntersectTriangle(0, 0, 0, 10, 0, 0, 0, 10, 0,
                                            2, 2, -5, 2, 2, 5, 8, 2, 0, x1, y1, z1, x2, y2, z2)
        Assert.Equal(0, r)
    End Sub

    <Fact>
    Public Sub Two_butterfly_passes_split_each_triangle_into_sixteen()
        Dim m = Triangulate(SpikePoints())
        m.ButterflySubdivision(2)
        Assert.Equal(16 * 32, m.TriangleCount)
        ' Two triangles that share an edge share its midpoint: 5 x 5 points become 17 x 17.
        Assert.Equal(17 * 17, m.PointCount)
        ' Border edges split at their midpoints, so the outline stays the 40 x 40 square.
        Assert.Equal(1600.0, PlanArea(m), 6)
    End Sub

    <Fact>
    Public Sub Extrusion_onto_a_lower_mesh_walls_the_whole_hull()
        Dim top = Triangulate(PlanPoints()), down = Triangulate(PlanPoints())
        down.Translate(0, 0, -10)
        ' With no perimeter given, the hull is the perimeter: two wall triangles a side.
        Assert.Equal(2 * top.GetPointList().GetConvexHull().Count, top.ExtrudeOnMesh(5, down, Nothing).TriangleCount)
    End Sub

    <Fact>
    Public Sub Triangle_angles_leave_the_mesh_as_it_was()
        Dim m = Triangulate(PlanPoints())
        Dim a(8), b(8) As Double, a1, a2, a3 As Single
        For i = 1 To m.TriangleCount
            m.GetTriangle(i, a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8))
            m.GetTriDegrees(i, a1, a2, a3)
            m.GetTriangle(i, b(0), b(1), b(2), b(3), b(4), b(5), b(6), b(7), b(8))
            Assert.Equal(a, b)
        Next
    End Sub

    <Fact>
    Public Sub Anisotropic_triangulation_of_a_grid_in_a_hull()
        ' The 5 x 5 points and their square hull, on the plane z = x + 2y + 5.
        Dim pl As New PointList, hull As New PointList
        For j = 0 To 4
            For i = 0 To 4
                pl.AddVertex(i * 10, j * 10, i * 10 + 2 * j * 10 + 5)
            Next
        Next
        hull.Model = Triangulator.cEnumModel.csHull
        For Each c In {({0, 0}), ({40, 0}), ({40, 40}), ({0, 40}), ({0, 0})}
            hull.AddVertex(c(0), c(1), c(0) + 2 * c(1) + 5)
        Next
        Dim cons As New Collection
        cons.Add(hull)
        Dim m = New AnisotropicTriangulator().GetTriangleMesh(pl, cons)
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3, area As Double
        For i = 1 To m.TriangleCount
            m.GetTriangle(i, x1, y1, z1, x2, y2, z2, x3, y3, z3)
            area += Math.Abs((x2 - x1) * (y3 - y1) - (x3 - x1) * (y2 - y1)) / 2
        Next
        Assert.Equal(1600, area, 6)
        Assert.True(m.PointCount > 25)
    End Sub

    <Fact>
    Public Sub Point_by_name_with_fewer_property_groups_than_points()
        Dim pl = PlanPoints()
        Assert.Equal(0, pl.GetPointByPropertyName("a"))
        pl(2, "name") = "a"
        Assert.Equal(2, pl.GetPointByPropertyName("a"))
        Assert.Equal(0, pl.GetPointByPropertyName("b"))
    End Sub

    <Fact>
    Public Sub Rotation_about_an_origin_keeps_the_other_coordinates()
        Dim pl As New PointList
        pl.AddVertex(20, 0, 5)
        Dim x, y, z, t As Double
        ' A quarter turn about the vertical through (10, 0), then about the y axis through it.
        pl.Rotate(10, 0, 0, 0, 0, 90)
        pl.GetPoint(1, x, y, z, t)
        Assert.Equal({10.0, 10, 5, 1}, {Math.Round(x, 4), Math.Round(y, 4), z, t})
        pl.Rotate(10, 0, 0, 0, 90, 0)
        pl.GetPoint(1, x, y, z)
        Assert.Equal({5.0, 10, 0}, {Math.Round(x, 4), Math.Round(y, 4), Math.Round(z, 4)})
    End Sub

    <Fact>
    Public Sub Polyline_resized_within_its_first_segment()
        Dim pl As New PointList
        pl.Model = Triangulator.cEnumModel.tdPolyLine
        For Each c In {({0, 0}), ({10, 0}), ({10, 4})}
            pl.AddVertex(c(0), c(1), 0)
        Next
        pl.ResizePolyLine(3)
        Assert.Equal(2, pl.Count)
        Assert.Equal(3, pl.Length(), 6)
    End Sub

    <Fact>
    Public Sub Decimate_reduce_clone_and_insert_with_a_named_point()
        ' One named point: the other points have no property group.
        Dim pl = PlanPoints()
        pl(2, "name") = "a"
        Assert.Equal("a", pl.Clone()(2, "name"))
        Assert.Equal(5, pl.Decimate(15))
        pl = PlanPoints()
        pl(1, "name") = "a"
        pl.Reduce(1, 15, 15, 0)
        Assert.Equal(4, pl.Count)
        pl.InsertVertex(30, 5)
        Assert.Equal(30, pl.GetExtents().Max.x)
        ' Reduce keeps a property with its point and shrinks the extents to the points kept.
        pl = PlanPoints()
        pl(7, "k") = "a"
        pl.Reduce(1, 25, 15, 0)
        Assert.Equal({0.0, "a"}, {pl.GetExtents().Max.x, pl(2, "k")})
        pl = New PointList
        For Each c In {({0, 0}), ({10, 0}), ({11, 0}), ({0, 10})}
            pl.AddVertex(c(0), c(1), 0)
        Next
        pl(4, "k") = "a"
        Assert.Equal(1, pl.Reduce(2, 0, 0, 5))
        Assert.Equal({10.0, "a"}, {pl.GetExtents().Max.x, pl(3, "k")})
    End Sub

    <Fact>
    Public Sub Vector_map_and_flow_lines_follow_the_slope()
        ' On z = x every arrow runs along x; on z = x + 2y the sample lines pass through corners.
        Dim pl As New PointList
        For j = 0 To 4
            For i = 0 To 4
                pl.AddVertex(i * 10, j * 10, i * 10)
            Next
        Next
        Assert.Equal(16, Triangulate(pl).GetVectorMap(4, 4, 5).Count)
        Dim flows = Triangulate(PlanPoints(5)).GetFlowLines(4, 4)
        Assert.Equal(16, flows.Count)
        ' Each line runs along (1, 2); eight cross their triangle, the others only touch a corner.
        Dim x1, y1, x2, y2, z As Double, n = 0
        For Each f As PointList In flows
            f.GetPoint(1, x1, y1, z)
            f.GetPoint(2, x2, y2, z)
            Assert.Equal(0, (x2 - x1) * 2 - (y2 - y1), 6)
            If x1 <> x2 Or y1 <> y2 Then n += 1
        Next
        Assert.Equal(8, n)
    End Sub

    <Fact>
    Public Sub Spline_surface_with_two_knot_columns_keeps_its_nodes()
        ' Accuracy 6 lays the knots in 2 columns and 4 rows over the 40 x 40 plane z = x + 2y.
        Dim b = Triangulate(PlanPoints(5)).BSPSurface(10, 6)
        Assert.Equal(25, b.PointCount)
        Dim x, y, z, xMax As Double
        For i = 1 To b.PointCount
            b.GetPoint(i, x, y, z)
            Assert.Equal(x + 2 * y, z, 6)
            xMax = Math.Max(xMax, x)
        Next
        Assert.Equal(40, xMax, 6)
    End Sub

    <Fact>
    Public Sub Line_across_an_open_polygon_ring()
        ' The ring has no closing edge, so the line meets only its edge at x = 10: no part is kept.
        Dim ring As New PointList, line As New PointList
        For Each c In {({0, 0}), ({10, 0}), ({10, 10}), ({0, 10})}
            ring.AddVertex(c(0), c(1), 0)
        Next
        line.AddVertex(-5, 5, 0)
        line.AddVertex(15, 5, 0)
        Assert.Null(line.BooleanXOR(ring))
        Assert.Null(ring.BooleanXOR(line))
    End Sub

    <Fact>
    Public Sub Voronoi_polygons_only_for_interior_points()
        ' On the 3 x 3 grid only the centre point is interior; its cell is the square of side 10.
        Dim cells = Triangulate(PlanPoints()).VoronoiDiagram()
        Assert.Equal(1, cells.Count)
        Dim cell As PointList = cells(1)
        Assert.Equal(10, cell.GetExtents().Max.x - cell.GetExtents().Min.x, 6)
    End Sub

End Class
