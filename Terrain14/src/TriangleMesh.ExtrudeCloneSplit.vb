' Builds derived meshes from this triangle mesh: extruded solids stacked in copies, a wall between
' this surface and a second mesh, an excavation retriangulated against a closed path, upper and
' lower meshes split at a horizontal elevation, and a B-spline level curve. Clone copies the mesh
' by round-tripping it through a temporary binary file. MeshMemory is a shared snapshot:
' CopyMeshToMemory fills and serializes it, and MemoryToMesh reads it back. The extrusions build a
' SolidMesh of two vertex rings joined by quad faces, triangulate it and merge the result into a
' clone of this mesh, with each merged part in its own group. Excavation2, ExtrudeOnMesh and
' HorizontalSplit report failure through LastErrorCode rather than by raising.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports DirectCadDataProvider.DataProvider

Partial Public Class TriangleMesh
    Implements IDisposable



    'Voronoi Diagram

    'strutture per informazione di raggruppamento


    Private Function Excavation2(ByRef path As PointList,
                                 ByRef Height As Double,
                                 Optional ByRef pCon As Collection = Nothing,
                                 Optional ByRef mode As Integer = 0,
                                 Optional ByRef Shrink As Double = 0.0) As TriangleMesh

        ' Retriangulates the mesh vertices that lie outside path together with two constraint
        ' rings: the cross section of path and a copy of it at a target elevation. mode 0 lowers
        ' the copy by Height and mode 1 sets it to Height. Any other mode keeps the z in V, which
        ' mode 2 first takes from the path. On success pCon receives both rings. If the
        ' triangulator fails, the empty mesh created here is returned and LastErrorCode holds the
        ' code.
        Dim PTRI As New Triangulator
        Dim j, i As Integer
        Dim P1, P2 As Coord3
        Dim CSval As PointList = New PointList
        Dim V() As Coord3
        Dim nV As Integer
        Dim ConsPer As PointList = New PointList
        Dim Cp As Collection = New Collection
        Dim mR As New TriangleMesh
        Dim Pg As PointList = New PointList

        LastErrorCode = Triangulator.cExitCodes.ecNoErrors

        If (path.Model <> Triangulator.cEnumModel.tdPolyLine) And (path.Model <> Triangulator.cEnumModel.tdPolygon) Then
            LastErrorCode = Triangulator.cExitCodes.ecWrongPolygon
            Return Nothing
        End If

        path.GetPoint(1, P1.x, P1.y, P1.z, 0)
        path.GetPoint(path.Count, P2.x, P2.y, P2.z, 0)
        ' The path is closed in place when its ends differ by more than 0.001 in x or y, so the
        ' caller's list gains the extra vertex.
        If Math.Abs(P1.x - P2.x) > 0.001 Or Math.Abs(P1.y - P2.y) > 0.001 Then path.AddVertex(P1.x, P1.y, P1.z, 0)


        For j = 1 To PointCount
            ConsPer.AddVertex(Vert(j).x, Vert(j).y, Vert(j).z, 0)
        Next
        ' A manual counter is used instead of For. After RemovePoint shifts the later points down,
        ' j is stepped back so the same index is read again, and ConsPer.Count is re-read on each
        ' pass.
        j = 0
        While j < ConsPer.Count
            j += 1
            ConsPer.GetPoint(j, P1.x, P1.y, P1.z, 0)
            If path.IsPointInside(P1.x, P1.y) Then
                ConsPer.RemovePoint(j)
                j -= 1
            End If
        End While

        'sezione rettangolare di chiusura
        CSval = GetCrossSection(path, True)
        ' The first cross-section point is repeated at the end to close the ring. V is used
        ' 1-based, and V(0) stays unused.
        CSval.GetPoint(1, P1.x, P1.y, P1.z, 0)
        CSval.AddVertex(P1.x, P1.y, P1.z, 0)

        ReDim V(CSval.Count)
        For j = 1 To CSval.Count
            CSval.GetPoint(j, P1.x, P1.y, P1.z, 0)
            V(j) = P1
        Next
        If mode = 2 Then

            Dim nl As Integer = path.Count
            Dim tmp(nl) As Coord3

            For j = 1 To nl
                path.GetPoint(j, tmp(j).x, tmp(j).y, tmp(j).z, 0)
            Next

            ' Each cross-section point takes the z of a path vertex within 0.001 in plan.
            ' Otherwise, where PntOnLine returns 2 for segment j to j+1, z is interpolated along
            ' that segment. Points matching neither test keep the z of the cross section.
            For i = 1 To CSval.Count
                P1 = V(i)
                For j = 1 To nl
                    If Math.Abs(tmp(j).x - P1.x) < 0.001 And Math.Abs(tmp(j).y - P1.y) < 0.001 Then
                        V(i).z = tmp(j).z
                        Exit For
                    ElseIf j < nl Then
                        If Math.Abs(tmp(j + 1).x - P1.x) < 0.001 And Math.Abs(tmp(j + 1).y - P1.y) < 0.001 Then
                            V(i).z = tmp(j + 1).z
                            Exit For
                        Else
                            If PntOnLine(tmp(j).x, tmp(j).y, tmp(j + 1).x, tmp(j + 1).y, P1.x, P1.y) = 2 Then
                                Dim Dt As Double = cdist3(tmp(j), tmp(j + 1))
                                Dim Db As Double = cdist(tmp(j), tmp(j + 1))
                                Dim d As Double = cdist(tmp(j), P1)
                                ' Rt is the rise over the plan distance from tmp(j), applied to
                                ' tmp(j).z toward tmp(j+1).z. Example: tmp(j)=(0,0,0),
                                ' tmp(j+1)=(4,0,3), P1=(2,0). Then Dt=5, Db=4, d=2, x=2.5 and
                                ' Rt=sqrt(|4-6.25|)=1.5, so z=0+1.5=1.5.
                                Dim x As Double = d * Dt / Db
                                Dim Rt As Double = Math.Sqrt(Math.Abs((d * d) - (x * x)))
                                Dim mz As Double = tmp(j).z + Math.Sign(tmp(j + 1).z - tmp(j).z) * Rt
                                V(i).z = mz
                                Exit For

                            End If
                        End If

                    End If
                Next

            Next
        End If 'curve mode

        ' Shrink is a Double tested as a Boolean, so any nonzero value, negative ones included,
        ' sends V through ShrinkPoly before the copy ring is built.
        If Shrink Then
            nV = CSval.Count
            ShrinkPoly(V, nV, Shrink)
        End If


        nV = CSval.Count
        For j = 1 To nV
            CSval.GetPoint(j, P1.x, P1.y, P1.z, 0)
            P1 = V(j)
            If mode = 0 Then P1.z = P1.z - Height
            If mode = 1 Then P1.z = Height

            Pg.AddVertex(P1.x, P1.y, P1.z, 0)

        Next

        Pg.Model = Triangulator.cEnumModel.csPath
        CSval.Model = Triangulator.cEnumModel.csPath


        ' Pg is added before CSval, so in pCon item 1 is the target-elevation ring and item 2 is
        ' the cross section. Both are marked as paths for the triangulator.
        Cp.Add(Pg)
        Cp.Add(CSval)
        PTRI.Initialise(ConsPer, Cp)
        LastErrorCode = PTRI.LastErrorCode
        If LastErrorCode = Triangulator.cExitCodes.ecNoErrors Then
            mR = PTRI.GetTriangleMesh()
            LastErrorCode = PTRI.LastErrorCode
            If LastErrorCode = Triangulator.cExitCodes.ecNoErrors Then pCon = Cp
        End If

        Pg = Nothing
        Cp = Nothing
        CSval = Nothing
        Excavation2 = mR

        mR = Nothing

    End Function


    Public Function Clone() As TriangleMesh
        ' Writes this mesh to a fixed file name in the temp directory, loads it into a new mesh
        ' and reindexes it. Teller is switched off during the round trip and then restored to its
        ' former state. Under On Error Resume Next a failing step is skipped silently, so the
        ' returned mesh can be left empty, and Kill is still attempted.
        On Error Resume Next
        Dim FName As String
        FName = GetTempDir() & "Trclone.bin"
        Dim TellerWasEnabled As Boolean
        TellerWasEnabled = Teller.Enabled
        Teller.Enabled = False
        Me.SaveToBinary(FName)
        Dim mM As New TriangleMesh
        mM.LoadFromBinary(FName)
        mM.Reindex()
        Clone = mM

        mM = Nothing
        Teller.Enabled = TellerWasEnabled
        Kill(FName)
    End Function
    Private Sub MemoryToMesh()
        ' Counterpart of CopyMeshToMemory: copies the snapshot's fields into this mesh. Each array
        ' field is taken only when the snapshot's array is non-null, so a null one leaves this
        ' mesh's current array in place. Counts such as TriangleCount and PointCount are copied
        ' unconditionally.
        With MeshMemory

            TriangleCount = .TriangleCount
            If Not .Tr Is Nothing Then
                ' Array assignment copies the reference, so this mesh and MeshMemory then share
                ' the same arrays.
                Tr = .Tr
            End If
            Me.Model = .Model
            Tag = .Tag
            EdgeColor = .EdgeColor
            FillColor = .FillColor

            GroupCount = .GroupCount
            ngrp = .ngrp
            ncpr = .ncpr
            PointCount = .PointCount

            LabelCount = .LabelCount
            Bx = .Bx

            If Not .Vert Is Nothing Then
                Vert = .Vert
            End If
            If Not .LL Is Nothing Then
                LL = .LL
            End If

            If Not .RR Is Nothing Then
                RR = .RR
            End If
            If Not .cc Is Nothing Then
                cc = .cc
            End If
            If Not .Bez Is Nothing Then
                Bez = .Bez
            End If
            Taglio = .Taglio
            If Not .Levels Is Nothing Then
                Dim nLev As Integer
                nLev = .Levels.Count
                ' Levels gets a new Collection holding the same items, so later adds or removes on
                ' either collection stay separate, unlike the shared arrays.
                Levels = New Collection
                For i As Integer = 1 To nLev
                    Levels.Add(.Levels.Item(i))
                Next
            End If

            ' nSez is taken only together with iSez, and EdgeCount only together with Edges.
            If Not .iSez Is Nothing Then
                iSez = .iSez
                nSez = .nSez
            End If
            LastErrorCode = .LastErrorCode
            CurveMode = .CurveMode

            If Not .Edges Is Nothing Then
                Edges = .Edges
                EdgeCount = .EdgeCount
            End If
            If Not .cProp Is Nothing Then
                cProp = .cProp
            End If
            If Not .Labels Is Nothing Then
                Labels = .Labels
            End If
            If Not .grp Is Nothing Then
                grp = .grp
            End If

        End With
    End Sub

    Private Function CopyMeshToMemory() As Byte()
        ' Fills the shared MeshMemory snapshot from this mesh, skipping null arrays, so for those
        ' the snapshot keeps whatever it held from an earlier call.
        With MeshMemory
            .TriangleCount = TriangleCount
            If Not Tr Is Nothing Then
                .Tr = Tr
            End If
            .Model = Me.Model
            .Tag = Tag
            .EdgeColor = EdgeColor
            .FillColor = FillColor

            .GroupCount = GroupCount
            .ngrp = ngrp
            .ncpr = ncpr

            .PointCount = PointCount

            .LabelCount = LabelCount
            .Bx = Bx

            If Not Vert Is Nothing Then
                .Vert = Vert
            End If
            If Not LL Is Nothing Then
                .LL = LL
            End If

            If Not RR Is Nothing Then
                .RR = RR
            End If
            If Not cc Is Nothing Then
                .cc = cc
            End If
            If Not Bez Is Nothing Then
                .Bez = Bez
            End If
            .Taglio = Taglio
            If Not Levels Is Nothing Then

                Dim nLev As Integer
                nLev = Levels.Count
                ' A fresh Collection keeps the snapshot's level list separate from this mesh's
                ' list, though the items themselves are the same objects.
                .Levels = New Collection
                For i As Integer = 1 To nLev
                    .Levels.Add(Levels.Item(i))
                Next

            End If

            If Not iSez Is Nothing Then
                .iSez = iSez
                .nSez = nSez
            End If
            .LastErrorCode = LastErrorCode
            .CurveMode = CurveMode

            If Not Edges Is Nothing Then
                .Edges = Edges
                .EdgeCount = EdgeCount
            End If
            If Not cProp Is Nothing Then
                .cProp = cProp
            End If
            If Not Labels Is Nothing Then
                .Labels = Labels
            End If
            If Not grp Is Nothing Then
                .grp = grp
            End If
            ' The byte array is MeshMemory serialized, the form LoadFromBinary reads back.
            Dim ms As New System.IO.MemoryStream
            Call New BinaryFormatter().Serialize(ms, MeshMemory)
            Return ms.ToArray()
        End With
    End Function

    Public Function Extrude(ByRef mode As Integer, ByRef Height As Double, ByRef ConstrainPerimeter As PointList, Optional ByRef Copies As Integer = 1) As TriangleMesh
        ' Extrudes along ExtPerimeter, which is either ConstrainPerimeter cloned or the convex
        ' hull of the vertices. The side walls are merged Copies times into a clone of this mesh.
        ' Each copy sits Height lower than the one before and gets its own group. mode 0 adds a
        ' flat face at z=Height. mode 1 adds a bottom made of this mesh dropped by Height*Copies.
        ' Only modes 0 and 1 add the first vertex ring.
        Dim ind1, ind2, dd As Integer
        Dim i As Integer
        Dim j As Integer
        Dim P1 As Coord3
        Dim ExtPerimeter As PointList

        Dim Fc As New cFace
        Dim smI As New SolidMesh

        If ConstrainPerimeter Is Nothing Then
            ExtPerimeter = GetPointList.GetConvexHull()
        Else
            ExtPerimeter = ConstrainPerimeter.Clone
        End If

        Dim triMesh2, triMesh1, ResultMesh, triM As TriangleMesh
        If mode = 1 Then 'triangolazione alla quota inferiore
            ' The bottom lies under all the copies. Inverting every triangle reverses its winding
            ' relative to this mesh.
            triMesh1 = Clone()
            triMesh1.Translate(0, 0, -Height * Copies)
            j = triMesh1.TriangleCount
            For i = 1 To j
                triMesh1.InvertTriangleOrientation(i)
            Next
        End If


        If mode = 0 Then
            'Strutture di estrusione superficie (lato piano quota mezzeria)
            Dim nr1 = ExtPerimeter.Count
            ' First ring, indices 1 to ind1, all at z=Height.
            For i = 1 To nr1
                ExtPerimeter.GetPoint(i, P1.x, P1.y, P1.z, 0)
                smI.AddVertex(P1.x, P1.y, Height)
            Next
        End If

        If mode = 1 Then
            'Strutture di estrusione superficie (lato piano quota inferiore)
            Dim nr1 = ExtPerimeter.Count
            ' First ring, indices 1 to ind1, each point Height below its own z.
            For i = 1 To nr1
                ExtPerimeter.GetPoint(i, P1.x, P1.y, P1.z, 0)
                smI.AddVertex(P1.x, P1.y, P1.z - Height)
            Next
        End If

        'strutture di estrusione superficie (lato perimetrale)
        Dim nr = ExtPerimeter.Count
        ' The second ring keeps the outline's own z and takes indices ind1+1 to 2*ind1.
        For i = 1 To nr
            ExtPerimeter.GetPoint(i, P1.x, P1.y, P1.z, 0)
            smI.AddVertex(P1.x, P1.y, P1.z)
        Next

        ind1 = ExtPerimeter.Count
        If mode = 0 Then '  Costituzione del Faccione a quota mezzeria

            Fc = New cFace
            For i = 1 To ind1
                Fc.Indexes.Add(i)
            Next

            smI.Faces.Add(Fc)

        End If

        ind2 = ind1 + 1
        dd = 0
        ' aggiunge lato perimetrale alla corretta quota di estrazione
        Fc = New cFace
        ' Quad i joins first-ring points i and i+1 to second-ring points ind1+i and ind1+i+1,
        ' because dd equals i-1. With 4 outline points the quads are (1,5,6,2), (2,6,7,3) and
        ' (3,7,8,4).
        For i = 1 To ind1 - 1
            Fc.Indexes.Add(i)
            Fc.Indexes.Add(ind2 + dd)
            Fc.Indexes.Add(ind2 + (dd + 1))
            Fc.Indexes.Add(i + 1)
            dd += 1
            smI.Faces.Add(Fc)
            Fc = New cFace
        Next

        ' costiuisce l'ultimo lato perimetrale verticale
        Fc = New cFace
        ' After the loop i equals ind1, so the closing quad is (ind1, 2*ind1, ind1+1, 1), which is
        ' (4,8,5,1) for 4 points. Unlike in ExtrudeOnMesh, it is added even when the outline
        ' already ends on its start point.
        Fc.Indexes.Add(i)
        Fc.Indexes.Add(ind2 + dd)
        Fc.Indexes.Add(ind2)
        Fc.Indexes.Add(1)
        smI.Faces.Add(Fc)


        ResultMesh = Me.Clone()
        Dim ntri As Integer = Me.TriangleCount
        triM = smI.GetTriangleMesh()

        ' Copy i is lowered by Height*(i-1), so copy 1 stays in place. Triangles from n1+1 onward
        ' get the newly incremented GroupCount, one group per copy. A Copies of 0 or less merges
        ' no walls.
        For i = 1 To Copies
            triMesh2 = triM.Clone
            triMesh2.Translate(0, 0, -Height * (i - 1))
            Dim n1 As Integer = ResultMesh.TriangleCount
            ResultMesh.MergeTriangleMesh(triMesh2, False)
            ResultMesh.GroupCount += 1

            For j = n1 + 1 To ResultMesh.TriangleCount
                ResultMesh.Group(j) = ResultMesh.GroupCount
            Next j
            triMesh2 = New TriangleMesh
        Next i

        ' The inverted bottom is merged last and gets its own group number.
        If mode = 1 Then
            Dim n1 As Integer = ResultMesh.TriangleCount
            ResultMesh.MergeTriangleMesh(triMesh1, False)
            ResultMesh.GroupCount += 1

            For i = n1 + 1 To ResultMesh.TriangleCount
                ResultMesh.Group(i) = ResultMesh.GroupCount
            Next i

        End If
        ResultMesh.Reindex()
        Extrude = ResultMesh
        ResultMesh = Nothing
        smI = Nothing
        triMesh1 = Nothing
    End Function


    Public Function ExtrudeOnMesh(ByRef zMean As Double, ByRef DownMesh As TriangleMesh, ByRef ConstrainPerimeter As PointList) As TriangleMesh
        ' Builds a wall along the outline between this surface and DownMesh. The first ring takes
        ' its z from this mesh and the second ring from DownMesh, and the SolidMesh is then
        ' triangulated and reindexed. A failed triangulation sets LastErrorCode and returns
        ' Nothing.
        Dim ind1, ind2, dd As Integer
        Dim i As Integer
        Dim P1 As Coord3
        Dim ExtPerimeter As PointList

        Dim Fc As New cFace
        Dim smI As New SolidMesh

        If ConstrainPerimeter Is Nothing Then
            ExtPerimeter = GetPointList.GetConvexHull()
        Else
            ExtPerimeter = ConstrainPerimeter.Clone
        End If


        'Strutture di estrusione superficie (lato piano quota mezzeria)
        Dim nr1 = ExtPerimeter.Count
        For i = 1 To nr1
            ExtPerimeter.GetPoint(i, P1.x, P1.y, P1.z, 0)
            P1.z = Me.InterpolateZ(P1.x, P1.y, 0)
            ' An interpolated z of exactly 0 is treated as no value and replaced by zMean, which
            ' also happens at a true elevation of 0.
            If P1.z = 0 Then P1.z = zMean

            smI.AddVertex(P1.x, P1.y, P1.z)
        Next


        'Strutture di estrusione superficie (lato piano quota inferiore)
        Dim nr = ExtPerimeter.Count
        For i = 1 To nr
            ExtPerimeter.GetPoint(i, P1.x, P1.y, P1.z, 0)

            P1.z = DownMesh.InterpolateZ(P1.x, P1.y, 0)
            ' The same zero rule applies to DownMesh, so both rings fall back to the one zMean.
            If P1.z = 0 Then P1.z = zMean

            smI.AddVertex(P1.x, P1.y, P1.z)
        Next

        ind1 = ExtPerimeter.Count

        ' aggiunge lato perimetrale alla corretta quota di estrazione
        ind2 = ind1 + 1
        dd = 0
        Fc = New cFace
        ' Consecutive perimeter points get a side quad, and unless the perimeter ends where it
        ' starts, a last quad joins the last points of both rings back to the first ones, as in
        ' Extrude. No top or bottom cap is built.
        For i = 1 To ind1 - 1
            Fc.Indexes.Add(i)
            Fc.Indexes.Add(ind2 + dd)
            Fc.Indexes.Add(ind2 + (dd + 1))
            Fc.Indexes.Add(i + 1)
            dd += 1
            smI.Faces.Add(Fc)
            Fc = New cFace
        Next
        Dim P2 As Coord3
        ExtPerimeter.GetPoint(1, P1.x, P1.y, P1.z, 0)
        ExtPerimeter.GetPoint(ind1, P2.x, P2.y, P2.z, 0)
        If Math.Abs(P1.x - P2.x) > 0.001 Or Math.Abs(P1.y - P2.y) > 0.001 Then
            Fc.Indexes.Add(i)
            Fc.Indexes.Add(ind2 + dd)
            Fc.Indexes.Add(ind2)
            Fc.Indexes.Add(1)
            smI.Faces.Add(Fc)
        End If

        Dim tm As TriangleMesh = New TriangleMesh
        tm = smI.GetTriangleMesh()

        If smI.LastErrorCode <> Triangulator.cExitCodes.ecNoErrors Then
            LastErrorCode = smI.LastErrorCode
            Return Nothing
        End If
        tm.Reindex()
        ExtrudeOnMesh = tm
        Fc = Nothing
        tm = Nothing
        smI = Nothing

    End Function


    Private Function BSPLine(ByRef Pt() As XY, ByRef nj As Integer, ByRef Quota As Double) As PointList
        ' Samples a B-spline with order parameter k=3 over Pt(1..nj) into a level curve at
        ' elevation Quota. The sample count follows the ratio of the polyline length L to the
        ' larger box extent: nt = 100*L/maxn. For example, L=50 on a 200-wide box gives 25 points.
        ' The count is capped at 1000, and 0 becomes 5. nj must be at least 1 for the ReDim of tt.
        Dim i As Integer
        Dim tt() As XY
        Dim nt As Integer
        Dim Bez() As XY
        Dim maxn As Double
        Dim L As Double
        Dim k As Integer

        Dim CurveVal As PointList = New PointList With {.Model = Triangulator.cEnumModel.tdCurveLevel, .Elevation = Quota}

        k = 3
        ReDim tt(0 To nj - 1)
        For i = 1 To nj
            tt(i - 1).X = Pt(i).X
            tt(i - 1).Y = Pt(i).Y

            'esplora densita' di vertici
            If i < nj Then
                L += dist(Pt(i).X, Pt(i).Y, Pt(i + 1).X, Pt(i + 1).Y)
            End If
        Next

        maxn = Max((Bx.Max.x - Bx.Min.x), (Bx.Max.y - Bx.Min.y))
        ' Assigning to Integer rounds the Double under Option Strict Off. An L of 0 with a nonzero
        ' maxn gives 100/Infinity, which is 0, and the next lines turn that into 5.
        nt = 100 / Math.Abs(maxn / L)
        If nt > 1000 Then nt = 1000
        If nt = 0 Then nt = 5

        ReDim Bez(0 To nt - 1)
        ' Bez is sized to nt before B_Spline, and every one of its nt entries becomes a vertex at
        ' Quota. B_Spline reads the 1-based Pt, not the 0-based tt.
        B_Spline(Pt, k, Bez)

        With CurveVal
            For i = 0 To nt - 1
                .AddVertex(Bez(i).X, Bez(i).Y, Quota, 0)
            Next
        End With

        Bez = Nothing
        tt = Nothing
        BSPLine = CurveVal
        CurveVal = Nothing
    End Function


    Public Sub GetEdge(ByRef Index As Integer, ByRef TriA As Integer, ByRef TriB As Integer, ByRef Vertex1 As Integer, ByRef Vertex2 As Integer)

        ' An out-of-range Index returns without touching the ByRef outputs, so callers keep the
        ' values they passed in.
        If Index <= 0 Or Index > EdgeCount Then Exit Sub

        TriA = Edges(Index).TriIdx
        TriB = Edges(Index).eShared
        Vertex1 = Edges(Index).A
        Vertex2 = Edges(Index).B
    End Sub

    Public Function GetKriging() As QuadMesh
        GetKriging = K_GetKriging(Me)
    End Function


    Public Function GetPointList() As PointList
        ' The list holds copies of the vertex coordinates, t values included, in vertex order, so
        ' list index i is vertex i.
        Dim Pt As PointList = New PointList
        Dim i As Integer
        With Pt
            For i = 1 To PointCount
                .AddVertex(Vert(i).x, Vert(i).y, Vert(i).z, Vert(i).t)
            Next i
        End With
        GetPointList = Pt
        Pt = Nothing
    End Function

    Public Sub GetTriangleIndexes(ByRef Index As Integer, ByRef IndexA As Integer, ByRef IndexB As Integer, ByRef IndexC As Integer)
        ' The corners' t fields hold the vertex indices. An out-of-range Index leaves the outputs
        ' unchanged.
        If Index < 1 Or Index > TriangleCount Then Exit Sub
        IndexA = Tr(Index).A.t
        IndexB = Tr(Index).B.t
        IndexC = Tr(Index).C.t
    End Sub

    Public Sub GetTriangleNormal(ByRef Index As Integer, ByRef nx As Double, ByRef ny As Double, ByRef nz As Double)
        Dim x2, y2 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim z1, z2 As Double
        Dim Xc, Yc, Zc As Double
        Dim nrm As Double
        Dim RrMax As Double

        ' An out-of-range Index leaves the outputs unchanged.
        If Index > TriangleCount Or Index <= 0 Then Exit Sub

        x1 = Tr(Index).B.x - Tr(Index).A.x
        y1 = Tr(Index).B.y - Tr(Index).A.y
        z1 = Tr(Index).B.z - Tr(Index).A.z
        x2 = (Tr(Index).C.x - Tr(Index).A.x)
        y2 = (Tr(Index).C.y - Tr(Index).A.y)
        z2 = Tr(Index).C.z - Tr(Index).A.z

        ' The normal is (B-A)x(C-A) scaled by Div(1, length). For example, A=(0,0,0), B=(1,0,0)
        ' and C=(0,1,0) give Xc=0, Yc=0, Zc=1, length 1 and normal (0,0,1). Corners
        ' counterclockwise in plan give a positive nz.
        Xc = y1 * z2 - z1 * y2
        Yc = z1 * x2 - x1 * z2
        Zc = x1 * y2 - y1 * x2
        RrMax = Math.Sqrt((Xc * Xc) + (Yc * Yc) + (Zc * Zc))
        nrm = Div(1, RrMax)
        nx = Xc * nrm
        ny = Yc * nrm
        nz = Zc * nrm

    End Sub

    Public Sub GetTriDegrees(ByRef i As Integer, ByRef Angle1 As Single, ByRef Angle2 As Single, ByRef Angle3 As Single)
        ' i is not range-checked and must lie between 1 and TriangleCount. CAngolo may nudge its
        ' second point, so it gets a copy and the mesh's own corner stays where it is.
        Angle1 = (360 - CAngolo(Tr(i).A, (Tr(i).B), Tr(i).C))
        Angle2 = (360 - CAngolo(Tr(i).B, (Tr(i).C), Tr(i).A))
        Angle3 = (360 - CAngolo(Tr(i).C, (Tr(i).A), Tr(i).B))
    End Sub

    Public Sub HorizontalSplit(ByRef Elevation As Double, ByRef LowerTriangleMesh As TriangleMesh, ByRef UpperTriangleMesh As TriangleMesh, Optional ByRef Constrains As Collection = Nothing)
        ' Sorts the mesh points to either side of Elevation into two point sets, triangulates each
        ' with the same Constrains, and returns the results through the ByRef meshes. Pressing Esc
        ' stops at the next triangle, sets ecInterruptByUser and leaves both outputs unchanged.
        Dim i, j As Integer
        Dim sign As Int16
        Dim cp As Coord3
        Dim triBox As Box3
        Dim ptr(3) As Coord3
        Dim Pnew(), Pneg() As Coord3
        Dim Nnew, Nneg As Integer
        Dim PAbove As New PointList
        Dim PBelow As New PointList
        Dim tmu As New TriangleMesh
        Dim tml As New TriangleMesh
        Dim Tri As New Triangulator

        With Me
            For i = 1 To TriangleCount
                If EscKey() Then
                    LastErrorCode = Triangulator.cExitCodes.ecInterruptByUser
                    Exit Sub
                End If
                sign = 0
                triBox = InitBox3D()
                AssignBox3D(triBox, Tr(i).A)
                AssignBox3D(triBox, Tr(i).B)
                AssignBox3D(triBox, Tr(i).C)
                ' The comparisons are strict, so a triangle whose lowest or highest z equals
                ' Elevation keeps sign 0 and is split rather than copied whole. For example, z
                ' values 2, 5 and 7 with Elevation 2 go to TriangleSplit.
                If triBox.Max.z < Elevation Then sign = -1
                If triBox.Min.z > Elevation Then sign = 1
                ptr(0) = Tr(i).A
                ptr(1) = Tr(i).B
                ptr(2) = Tr(i).C
                ' ptr(3) repeats the first corner, so the corner list passed to TriangleSplit is
                ' closed.
                ptr(3) = ptr(0)

                If sign Then
                    For j = 0 To 2
                        cp = ptr(j)
                        If sign = 1 Then
                            ' Points are deduplicated in plan only, with a 0.001 tolerance. A
                            ' later point at the same x,y but a different z is dropped, and the
                            ' first z is kept.
                            If PAbove.FindPoint(cp.x, cp.y, 0.001, 0) = 0 Then PAbove.AddVertex(cp.x, cp.y, cp.z, 0)
                        Else
                            If PBelow.FindPoint(cp.x, cp.y, 0.001, 0) = 0 Then PBelow.AddVertex(cp.x, cp.y, cp.z, 0)
                        End If
                    Next j
                Else
                    Nnew = 0
                    Nneg = 0
                    Pnew = Nothing
                    Pneg = Nothing
                    ' Pnew and Pneg come back 1-based with their counts in Nnew and Nneg. Pnew
                    ' feeds the upper set and Pneg the lower set.
                    TriangleSplit(ptr, Elevation, Pnew, Nnew, Pneg, Nneg)
                    For j = 1 To Nnew
                        cp = Pnew(j)
                        If PAbove.FindPoint(cp.x, cp.y, 0.001, 0) = 0 Then PAbove.AddVertex(cp.x, cp.y, cp.z, 0)
                    Next j
                    For j = 1 To Nneg
                        cp = Pneg(j)
                        If PBelow.FindPoint(cp.x, cp.y, 0.001, 0) = 0 Then PBelow.AddVertex(cp.x, cp.y, cp.z, 0)
                    Next j
                End If
            Next i
        End With

        Tri.Initialise(PAbove, Constrains)
        tmu = Tri.GetTriangleMesh()
        Tri = New Triangulator
        Tri.Initialise(PBelow, Constrains)
        tml = Tri.GetTriangleMesh()
        ' PAbove was triangulated into tmu, the upper mesh, and PBelow into tml, the lower one.
        LowerTriangleMesh = tml
        UpperTriangleMesh = tmu
        Tri = Nothing
        tmu = Nothing
        tml = Nothing
        PAbove = Nothing
        PBelow = Nothing
    End Sub


End Class
