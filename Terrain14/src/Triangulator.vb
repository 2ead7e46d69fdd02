' Builds a constrained 2D Delaunay triangulation of a point set and returns it as a TriangleMesh,
' with helpers for plane heights, VRML import, matching the outlines of two meshes and triangle
' intersection. Initialise must run first. It copies the points into pxyz, turns hull, path and
' hole constraints into the flat endpoint list vincoli, and keeps in punti_tr only the points
' inside the hull. GetTriangleMesh then inserts those points one by one into a large enclosing
' triangle and drops the triangles that touch it. It forces each constraint segment into the mesh
' through sistema_vincolo and triangola_vincolo, and removes triangles outside the hull or inside
' holes. Ruppert and Encroach work on the segment list Vinc and add points to the same punti_tr
' buffer and Num2 counter.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports DirectCadDataProvider.DataProvider

''' <summary>
''' Exposed to COM under this ProgId. One instance holds the state of one triangulation, so
''' Initialise and GetTriangleMesh must be called on the same instance, in that order.
''' </summary>
<ProgId("Triangulator_NET.Triangulator")>
Public Class Triangulator
    Implements IDisposable

    ''' <summary>
    ''' Created with every instance. Its constructor reads the license data and swallows any
    ''' failure, so building a Triangulator does not throw from here.
    ''' </summary>
    Private SecObj As SecurityManager = New SecurityManager
    Public Model As cEnumModel
    ''' <summary>
    ''' Set to ecNoErrors at the start of GetTriangleMesh, and to a failure code before most of its
    ''' exceptions and before its Nothing result. Initialise sets it only when the demo point limit
    ''' is exceeded.
    ''' </summary>
    Public LastErrorCode As cExitCodes
    ''' <summary>
    ''' Fixed numeric codes in three ranges: zero and negatives, 1 to 4, and 101 to 133. Each value
    ''' is written out, so inserting a member does not shift the others.
    ''' </summary>
    Public Enum cKrigingConstants
        KG_DEFAULT = 0
        KG_DialogShow = -1
        KG_DialogStatus = -3
        KG_DialogWasCancelled = -4
        KG_DialogWasConfirmed = -5
        KG_DialogLangItalian = -151
        KG_DialogLangEnglish = -150
        KG_LoadFile = -2
        KG_Spherical = 1
        KG_Exponential = 2
        KG_Gaussian = 3
        KG_PowerAndLinear = 4
        KG_MinTrimLim = 101
        KG_MaxTrimLim = 102
        KG_NdiscX = 103
        KG_NdiscY = 104
        KG_MinDataNum = 105
        KG_MaxDataNum = 106
        KG_MaxPntRadius = 107
        KG_KrigeType = 108
        KG_zMean = 109
        KG_Nugget = 110
        KG_TotalVariograms = 111
        KG_VariogramType1 = 112
        KG_VariogramType2 = 113
        KG_VariogramType3 = 114
        KG_VariogramType4 = 115
        KG_Scale1 = 116
        KG_Scale2 = 117
        KG_Scale3 = 118
        KG_Scale4 = 119
        KG_Azimuth1 = 120
        KG_Azimuth2 = 121
        KG_Azimuth3 = 122
        KG_Azimuth4 = 123
        KG_Coeff1 = 124
        KG_Coeff2 = 125
        KG_Coeff3 = 126
        KG_Coeff4 = 127
        KG_Aniso1 = 128
        KG_Aniso2 = 129
        KG_Aniso3 = 130
        KG_Aniso4 = 131
        KG_xCells = 132
        KG_yCells = 133
    End Enum

    Private RuppertMinAngle As Single
    Private RefineMesh As Boolean
    ''' <summary>
    ''' Plan extent that sizes the enclosing triangle in GetTriangleMesh. It is taken from all
    ''' points in convex-hull mode, and grown from the kept points only when a hull is supplied.
    ''' </summary>
    Private Bx As Box3
    Private AutoHull As Boolean
    Private HasConstrains As Boolean

    ''' <summary>
    ''' 1-based copy of every input point, filled after the constraint vertices have been added.
    ''' verti, verti_L and verti_A hold indices into it.
    ''' </summary>
    Private pxyz() As Coord3
    Private Pxyz_BufferMax As Integer = 150
    Private Num As Integer
    ''' <summary>
    ''' Indices of the hull vertices in hull order, filled by SetupHull. numver counts them and is
    ''' zero until a hull has been set up.
    ''' </summary>
    Private verti() As Integer
    Private Verti_BufferMax As Integer = 150
    Private numver As Integer

    ''' <summary>
    ''' Path vertices stored as consecutive pairs, so entries 2k-1 and 2k are the ends of one
    ''' segment. For example, the path A, B, C is stored as A, B, B, C.
    ''' </summary>
    Private verti_L() As Integer
    Private verti_L_BufferMax As Integer = 150
    Private numver_L As Integer

    ''' <summary>
    ''' Hole vertex indices by (hole, position), both counted from 1. It is sized once for the
    ''' longest hole.
    ''' </summary>
    Private verti_A(,) As Integer
    ''' <summary>
    ''' One row per hole. Column 0 is its vertex count; columns 1 and 2 are the first and last slots
    ''' of its entries in vincoli.
    ''' </summary>
    Private indici(,) As Integer
    Private nHoles As Integer
    ''' <summary>
    ''' 1 when the outer boundary is the convex hull of the points, 2 when a csHull constraint
    ''' supplied it. It decides whether hull edges become constraint segments and whether points
    ''' outside the hull are filtered out.
    ''' </summary>
    Private HullMode As Short

    ''' <summary>
    ''' Flat list of constraint endpoints in which entries 2k-1 and 2k form one segment. The hull
    ''' comes first, then paths, then holes. It grows through CheckArray.
    ''' </summary>
    Private vincoli() As XY
    Private vincoli_BufferMax As Integer = 150

    ''' <summary>
    ''' Number of leading vincoli entries that belong to a supplied hull; zero in convex-hull mode.
    ''' </summary>
    Private numver2 As Integer
    ''' <summary>
    ''' Last used slot in vincoli. Half of it, rounded down, is the number of constraint segments.
    ''' </summary>
    Private TotVinc As Integer

    Private punti_tr_BufferMax As Integer = 150
    ''' <summary>
    ''' Points that take part in the triangulation, in slots 1 to Num2. During GetTriangleMesh the
    ''' three corners of the enclosing triangle follow them. It grows through CheckArray.
    ''' </summary>
    Private punti_tr(punti_tr_BufferMax) As Coord3
    Private Num2 As Integer
    ''' <summary>
    ''' Segments used by Ruppert and Encroach, in slots 1 to nl. Each split shortens one segment to
    ''' end at the midpoint and appends the other half.
    ''' </summary>
    Private Vinc() As linee
    Private Vinc_BufferMax As Integer = 150
    Private nl As Integer

    ''' <summary>
    ''' Hull vertices in plan as SetupHull received them, in slots 1 to LHCount. Ruppert adds the
    ''' closing edge or closing point itself.
    ''' </summary>
    Private LocHull() As XY
    Private LHCount As Integer

    ''' <summary>
    ''' Releases the references to the work arrays and the security object so the garbage collector
    ''' can reclaim them. Nothing else is freed.
    ''' </summary>
    Private Sub DisposeObjects()
        punti_tr = Nothing
        Vinc = Nothing
        vincoli = Nothing
        LocHull = Nothing
        pxyz = Nothing
        verti = Nothing
        verti_L = Nothing

        verti_A = Nothing
        indici = Nothing
        SecObj = Nothing
    End Sub

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The cleanup runs only on the first call. The disposing flag is not consulted, so every
        ' path does the same work.
        If Not Me.disposedValue Then
            DisposeObjects()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime that no finalizer work is left for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Solves A(x - x1) + b(y - y1) + c(z - z1) = 0 for z at (xp, yp). The ByRef arguments are only
    ''' read.
    ''' </summary>
    Public Function GetZFromPlane(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double,
                                    ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef xp As Double, ByRef yp As Double) As Double

        'Piano per 3 punti:
        Dim A, b, c As Double
        ' (A, b, c) is a normal of the plane. If c is 0 (a vertical or degenerate triangle in
        ' plan), Double division gives Infinity or NaN instead of throwing.
        A = (y2 - y3) * (z1 - z3) - (z2 - z3) * (y1 - y3)
        b = (z2 - z3) * (x1 - x3) - (x2 - x3) * (z1 - z3)
        c = (x2 - x3) * (y1 - y3) - (y2 - y3) * (x1 - x3)
        ' Example: (0,0,0), (1,0,1), (0,1,2) give A = 1, b = 2, c = -1, and z = 1.5 at (0.5, 0.5).
        GetZFromPlane = z1 - (A * (xp - x1) + b * (yp - y1)) / c
    End Function
    ''' <summary>
    ''' Gives two meshes a common outline when some outline vertex of m1 has no match on m2's
    ''' outline within 0.001 in plan. Each mesh is then rebuilt from its own points, constrained by
    ''' the XOR of the two outlines with heights interpolated from that mesh. Both arguments are
    ''' replaced by the new meshes; when every vertex matches, they are left as they were.
    ''' </summary>
    Public Sub OptimizeMeshes(ByRef m1 As TriangleMesh, ByRef m2 As TriangleMesh)
        Dim D1, D2, DR, P1 As PointList
        Dim np As Integer
        Dim z As Double
        Dim pCol As Collection = New Collection
        Dim MM As Triangulator
        Dim i As Integer
        Dim p As Coord3

        D1 = New PointList
        D2 = New PointList
        DR = New PointList

        ' The PointList objects created above are replaced here by the concave outlines.
        D1 = m1.GetConcaveHull(False)
        D2 = m2.GetConcaveHull(False)
        np = 0
        ' Only the direction m1 to m2 is checked, so extra vertices on m2's outline alone do not
        ' trigger a rebuild.
        For i = 1 To D1.Count
            D1.GetPoint(i, p.x, p.y, p.z, 0)
            If D2.FindPoint(p.x, p.y, 0.001, 0) > 0 Then
                np = np + 1
            End If
        Next
        If np <> D1.Count Then
            ' The XOR outline is marked as a hull so that Initialise treats it as a csHull
            ' constraint. P1 is a copy, so each mesh can get its own heights on the same plan
            ' shape.
            DR = D1.BooleanXOR(D2)
            DR.Model = cEnumModel.csHull
            P1 = DR.Clone()
            For i = 1 To DR.Count
                DR.GetPoint(i, p.x, p.y, p.z, 0)
                ' Heights on DR come from m1 and, in the next loop, heights on P1 come from m2.
                ' Each rebuilt mesh therefore keeps its own surface along the shared boundary.
                z = m1.InterpolateZ(p.x, p.y, p.z)
                If z <> p.z Then
                    DR.ChangePoint(i, Nothing, Nothing, z, Nothing)
                End If
            Next
            For i = 1 To P1.Count
                P1.GetPoint(i, p.x, p.y, p.z, 0)
                z = m2.InterpolateZ(p.x, p.y, p.z)
                If z <> p.z Then
                    P1.ChangePoint(i, Nothing, Nothing, z, Nothing)
                End If
            Next
            ' The point lists are read before m1 and m2 are replaced, because the new meshes start
            ' empty.
            D1 = m1.GetPointList
            D2 = m2.GetPointList
            m1 = New TriangleMesh()
            m2 = New TriangleMesh()
            pCol.Add(DR)

            ' A fresh Triangulator is used for each mesh because Initialise and GetTriangleMesh
            ' keep their state on the instance. The collection holds exactly one hull at each
            ' call.
            MM = New Triangulator()
            MM.Initialise(D1, pCol)
            m1 = MM.GetTriangleMesh
            pCol.Remove(1)
            pCol.Add(P1)
            MM = New Triangulator()
            MM.Initialise(D2, pCol)
            m2 = MM.GetTriangleMesh
            MM = Nothing

            D1 = Nothing
            D2 = Nothing
            DR = Nothing
            P1 = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Hands both triangles to Int_Triangle_Triangle and returns its result. The ends of the
    ''' intersection are written to the six ByRef outputs.
    ''' </summary>
    Public Function TriangleIntersectTriangle(ByVal t1x1 As Double, ByVal t1y1 As Double, ByVal t1z1 As Double, ByVal t1x2 As Double,
                                   ByVal t1y2 As Double, ByVal t1z2 As Double, ByVal t1x3 As Double, ByVal t1y3 As Double, ByVal t1z3 As Double,
                                   ByVal t2x1 As Double, ByVal t2y1 As Double, ByVal t2z1 As Double, ByVal t2x2 As Double, ByVal t2y2 As Double,
                                   ByVal t2z2 As Double, ByVal t2x3 As Double, ByRef t2y3 As Double, ByVal t2z3 As Double, ByRef xInt1 As Double,
                                   ByRef yInt1 As Double, ByRef zInt1 As Double, ByRef xInt2 As Double, ByRef yInt2 As Double, ByRef zInt2 As Double) As Integer
        ' Below license level 2, nothing is computed, 0 is returned and the outputs stay as they
        ' were passed in.
        If LicenseType < 2 Then Return 0

        Dim smallnum As Integer = 0.000001
        Return Int_Triangle_Triangle(t1x1, t1y1, t1z1, t1x2, t1y2, t1z2, t1x3, t1y3, t1z3, t2x1, t2y1, t2z1, t2x2, t2y2, t2z2, t2x3, t2y3, t2z3, xInt1, yInt1, zInt1, xInt2, yInt2, zInt2, smallnum)

    End Function
#Region "SaveandLoad"
    ' Only supports text VRML2 (.wrl) files
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)> Public Function LoadFromWRL(ByRef WRLFile As String) As TriangleMesh
        ' Reads a mesh from a VRML text file in three passes, reopening the file each time. The
        ' first pass reads the #tx and #ty values, the second the coordinate list, the third the
        ' coordIndex faces. It returns Nothing when no IndexedFaceSet is found.
        Dim dummy As String
        Dim v2tmp As String
        Dim tx As Double, ty As Double
        Dim i As Integer, k As Integer
        Dim a() As Double = New Double(3) {}
        Dim q() As Double = New Double(3) {}
        Dim t() As Double = New Double(3) {}
        Dim v() As Integer = New Integer(4) {}
        Dim p() As Double = New Double(3) {}
        Dim aa, bb, cc As Double
        Dim finded As Boolean
        Dim F1 As Short
        Dim Path As String
        Dim PL As PointList = New PointList
        Dim FINALMESH As TriangleMesh = New TriangleMesh

        Try
            Path = WRLFile
            F1 = FreeFile()
            FileOpen(F1, Path, OpenMode.Input)
            ' The loop stops on the line whose first word is #tx. As the code uses GetFirstWord,
            ' dummy then holds the rest of that line, which becomes tx.
            Do While Not EOF(F1) And GetFirstWord(dummy, dummy, " ") <> "#tx"
                dummy = LineInput(F1)
            Loop
            ' An empty remainder leaves tx at 0. A non-numeric one makes CDbl throw, and the
            ' Finally block still closes the file.
            If Len(dummy) Then
                tx = CDbl(dummy)
            End If
            Do While Not EOF(F1) And GetFirstWord(dummy, dummy, " ") <> "#ty"
                dummy = LineInput(F1)
            Loop
            If Len(dummy) Then
                ty = CDbl(dummy)
            End If

            FileClose(F1)

            'HERE I GET ALL POINTS FROM wrlFile
            'in this case the order is important
            F1 = FreeFile()
            FileOpen(F1, Path, OpenMode.Input)
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "IndexedFaceSet") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            ' Reaching the end of the file before the keyword jumps to Termine, and the function
            ' returns Nothing.
            If EOF(F1) Then GoTo Termine
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "Coordinate") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            If EOF(F1) Then GoTo Termine
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "point") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "[") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            ' The text up to the opening bracket is dropped, so parsing starts at the first
            ' coordinate.
            GetFirstWord(dummy, dummy, "[")
            k = 1
            ' Each line is read as triples "x y z,", and a lone ] ends the list. Every triple is
            ' stored as (x, -z, y), so the file's second coordinate becomes the height; for
            ' example, 1 2 3 becomes (1, -3, 2).
            Do While Not EOF(F1) And Not v2tmp = "]"
                v2tmp = GetFirstWord(dummy, dummy, " ")
                If Not v2tmp = "]" Then
                    Do While v2tmp <> "," And Len(dummy) <> 0
                        p(1) = Val(v2tmp)
                        p(2) = Val(GetFirstWord(dummy, dummy, " "))
                        p(3) = Val(GetFirstWord(dummy, dummy, ","))
                        v2tmp = GetFirstWord(dummy, dummy, " ")
                        PL.AddVertex(p(1), -p(3), p(2), 0)
                        k = k + 1
                    Loop
                End If
                dummy = LineInput(F1)
            Loop
            FileClose(F1)

            'HERE I GET INDEX POINT FOR TRIANGLES
            F1 = FreeFile()
            FileOpen(F1, Path, OpenMode.Input)
            Do While Not EOF(F1) And Not finded
                If InStr(1, dummy, "IndexedFaceSet") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "coordIndex") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            Do While Not EOF(F1) And finded = False
                If InStr(1, dummy, "[") > 0 Then
                    finded = True
                Else
                    dummy = LineInput(F1)
                End If
            Loop
            finded = False
            v2tmp = GetFirstWord(dummy, dummy, "[")
            ' Faces are read as comma-separated tokens. Each face takes three indices, shifts them
            ' from the file's 0-based numbering to PL's 1-based numbering, and reads and drops a
            ' fourth token. Only triangular faces written as i, j, k, -1 therefore stay in step.
            Do While Not EOF(F1) And Not v2tmp = "]"
                v2tmp = GetFirstWord(dummy, dummy, ",")
                If Not v2tmp = "]" Then
                    Do While Len(dummy)
                        v(1) = Val(v2tmp) + 1
                        v(2) = Val(GetFirstWord(dummy, dummy, ",")) + 1
                        v(3) = Val(GetFirstWord(dummy, dummy, ",")) + 1
                        v(4) = v(1)
                        ' The coordinates come from PL by the shifted index and go to AddTriangle
                        ' together with that index.
                        PL.GetPoint(v(1), a(1), q(1), t(1), 0)
                        PL.GetPoint(v(2), a(2), q(2), t(2), 0)
                        PL.GetPoint(v(3), a(3), q(3), t(3), 0)
                        FINALMESH.AddTriangle(a(1), q(1), t(1), v(1), a(2), q(2), t(2), v(2), a(3), q(3), t(3), v(3))
                        GetFirstWord(dummy, dummy, ",")
                        v2tmp = GetFirstWord(dummy, dummy, ",")
                    Loop
                End If
                dummy = LineInput(F1)
            Loop
            ' The points are added to the mesh after its triangles, in file order, so mesh point i
            ' is file point i - 1.
            For i = 1 To PL.Count
                PL.GetPoint(i, aa, bb, cc, 0)
                FINALMESH.AddPoint(aa, bb, cc, 0)
            Next

            FileClose(F1)
            FINALMESH.Reindex()
            LoadFromWRL = FINALMESH

            ' Clearing the locals does not affect the return value, which already holds the mesh
            ' reference.
            PL = Nothing
            FINALMESH = Nothing
Termine:

        Finally
            ' Closes the current file number on every exit, including when an exception is thrown
            ' during parsing.
            If F1 > 0 Then FileClose(F1)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Splits segment i of Vinc while any triangulation point lies strictly inside its diametral
    ''' circle. The centre is the midpoint U and the radius is half the segment length.
    ''' </summary>
    Private Sub Encroach(ByRef i As Integer)
        Dim p1 As Coord3
        Dim p2 As Coord3
        Dim U As Coord3
        Dim d As Double

        p1.x = Vinc(i).x1
        p1.y = Vinc(i).y1
        p2.x = Vinc(i).x2
        p2.y = Vinc(i).y2

        U = MidLine(p1, p2)
        d = dist(U.x, U.y, p1.x, p1.y)

        Dim k As Integer

        ' The bound is taken once, so points added during the recursion are not rechecked in this
        ' loop. Exit Sub ends the loop after the first split anyway.
        For k = 1 To CShort(Num2)

            ' For the segment (0,0)-(4,0), the centre is (2,0) and the radius is 2. The point
            ' (2,1), at distance 1, therefore triggers a split.
            If dist(U.x, U.y, punti_tr(k).x, punti_tr(k).y) < d Then
                ' The midpoint joins the triangulation points and segment i becomes p1-U. A new
                ' segment U-p2 is appended, and both halves are checked again recursively.
                Num2 = Num2 + 1
                ReDim Preserve punti_tr(Num2)
                punti_tr(Num2).x = U.x
                punti_tr(Num2).y = U.y
                Vinc(i).x2 = U.x
                Vinc(i).y2 = U.y
                nl = nl + 1
                ReDim Preserve Vinc(nl)
                Vinc(nl).x1 = U.x
                Vinc(nl).y1 = U.y
                Vinc(nl).x2 = p2.x
                Vinc(nl).y2 = p2.y

                k = nl
                Encroach(k)
                Encroach(i)

                Exit Sub
            End If

        Next
    End Sub
    ''' <summary>
    ''' Prepares the instance for GetTriangleMesh. Each constraint vertex in cCon is matched to an
    ''' existing point within 0.001 in plan, or appended to Points. Appended vertices stay in the
    ''' caller's PointList object, since only the reference is passed by value.
    ''' </summary>
    Public Sub Initialise(ByVal Points As PointList, Optional cCon As Collection = Nothing)
        Dim j As Integer
        Dim V As Integer
        Dim i As Integer
        Dim F As Integer
        Dim MaxColLine As Integer

        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim Con As PointList
        Dim k As Integer
        Dim HullPts() As XY
        Dim nHullPts As Integer
        Dim w As Integer
        Dim np As Short

        Try
            ' Only a point list is accepted. Any other model returns at once, before any field is
            ' reset, so state from an earlier call stays in place.
            If Points.Model <> cEnumModel.tdPoint Then
                Exit Sub
            End If

            ' Demo mode allows at most 30 points. Beyond that, the error code is set and an
            ' exception is thrown.
            If IsDemo() And Points.Count > 30 Then
                LastErrorCode = cExitCodes.ecProtectionError
                Throw New Exception("An exception has occurred, exit code: " & cExitCodes.ecProtectionError.ToString)
            End If

            Dim C1 As PointList = New PointList

            ' Per-call state is reset here. vincoli and punti_tr are reallocated at their current
            ' capacity, which CheckArray may have doubled during an earlier run.
            numver_L = 0
            numver = 0
            verti = Nothing
            verti_L = Nothing
            verti_A = Nothing
            nHoles = 0
            indici = Nothing

            ReDim vincoli(vincoli_BufferMax)
            ReDim punti_tr(punti_tr_BufferMax)

            If cCon IsNot Nothing Then
                ' The first pass counts the holes and finds the longest one, so verti_A can be
                ' sized once. With no hole, MaxColLine stays negative and neither verti_A nor
                ' indici is allocated.
                MaxColLine = -32000

                For i = 1 To cCon.Count
                    Con = cCon.Item(i)
                    If Con.Model = cEnumModel.csHole Then
                        nHoles = nHoles + 1
                        'verti_a è un array che considera numero di buche e numero massimo di vertici per buca.Il numero massimo di vertici lo verifico in questo loop
                        If Con.Count > MaxColLine Then MaxColLine = Con.Count
                    End If
                Next
                If MaxColLine > 0 Then
                    ReDim verti_A(nHoles, MaxColLine)
                    ReDim indici(nHoles, 2)
                End If

                j = 0
                k = 0
                ' The second pass runs in collection order. Holes are numbered by j as they
                ' appear, which ties each indici row to the same hole.
                For i = 1 To cCon.Count
                    Con = cCon.Item(i)
                    Select Case Con.Model
                        Case cEnumModel.csHull
                            ' Each hull replaces any earlier one, because SetupHull clears verti
                            ' and LocHull first.
                            SetupHull(Points, Con)

                            HullMode = 2

                        Case cEnumModel.csPath
                            ' Inner path vertices are stored twice so verti_L holds segment pairs.
                            ' For example, the path A, B, C, D gives A, B, B, C, C, D, which is
                            ' three segments.
                            For F = 1 To Con.Count
                                Con.GetPoint(F, x, y, z, 0)
                                V = Points.FindPoint(x, y, 0.001, 0)
                                If V = 0 Then
                                    Points.AddVertex(x, y, z, 0)
                                    ' A failed AddVertex on a path vertex ends Initialise before
                                    ' the remaining state is built.
                                    If Points.LastErrorCode <> cExitCodes.ecNoErrors Then
                                        Exit Sub
                                    End If
                                    V = Points.Count
                                End If
                                numver_L = numver_L + 1
                                ReDim Preserve verti_L(numver_L)
                                verti_L(numver_L) = V
                                If F > 1 And F < Con.Count Then
                                    numver_L = numver_L + 1
                                    ReDim Preserve verti_L(numver_L)
                                    verti_L(numver_L) = V
                                End If
                            Next

                        ' The vertices go into row j of verti_A in order, whether they were found
                        ' or appended. indici(j, 0) keeps the count that is used when the hole is
                        ' written to vincoli.
                        Case cEnumModel.csHole
                            j = j + 1
                            k = 0
                            indici(j, 0) = Con.Count


                            For F = 1 To Con.Count
                                Con.GetPoint(F, x, y, z, 0)
                                V = Points.FindPoint(x, y, 0.001, 0)
                                If V = 0 Then
                                    Points.AddVertex(x, y, z, 0)
                                    V = Points.Count
                                    k = k + 1
                                    verti_A(j, k) = V
                                Else
                                    k = k + 1
                                    verti_A(j, k) = V
                                End If

                            Next


                    End Select
                Next
            End If

            ' numver is still 0 when no hull constraint was given. The convex hull of all points,
            ' including the constraint vertices just added, then becomes LocHull and verti. In
            ' HullMode 1 no hull edge enters vincoli and no point is filtered out.
            If numver = 0 Then
                HullMode = 1

                C1 = Points.GetConvexHull()
                SetupHull(Points, C1)
                C1 = Nothing
            End If


            Num = Points.Count
            ' With fewer than three points, Initialise ends here and pxyz and punti_tr are not
            ' filled.
            If Num < 3 Then
                GoTo Termine
            End If
            ReDim pxyz(Num)
            For V = 1 To Num
                Points.GetPoint(V, pxyz(V).x, pxyz(V).y, pxyz(V).z, pxyz(V).t)
            Next V

            nHullPts = 0
            w = 1

            ' The first hull vertex takes one slot and every later vertex takes two. For hull P1,
            ' P2, P3, vincoli reads P1, P2, P2, P3, P3 with w = 5, and pairs (1,2) and (3,4) are
            ' the edges P1-P2 and P2-P3. HullPts collects the ring for the inside test below.
            For V = 1 To numver
                nHullPts = nHullPts + 1
                ReDim Preserve HullPts(nHullPts)
                HullPts(nHullPts).X = pxyz(verti(V)).x
                HullPts(nHullPts).Y = pxyz(verti(V)).y
                If HullMode = 2 Then
                    If V = 1 Then
                        CheckArray(2, w)
                        vincoli(w).x = pxyz(verti(V)).x
                        vincoli(w).y = pxyz(verti(V)).y
                    Else
                        w = w + 2
                        CheckArray(2, w)
                        vincoli(w - 1).x = pxyz(verti(V)).x
                        vincoli(w - 1).y = pxyz(verti(V)).y
                        vincoli(w).x = pxyz(verti(V)).x
                        vincoli(w).y = pxyz(verti(V)).y
                    End If
                End If

            Next

            ' numver2 is the hull's share of vincoli, which is 4 in the example above. It is 0 in
            ' HullMode 1, where w never moves from 1.
            numver2 = 0
            numver2 = w - 1

            ' Dropping the trailing single slot makes the next segment start at an odd index,
            ' which keeps the pairs aligned. In HullMode 1, writing restarts at slot 1.
            If HullMode = 1 Then
                w = 0
            Else
                w = w - 1

            End If

            If numver_L > 0 Then
                ' Each verti_L pair becomes two consecutive vincoli slots, which keeps the pairs
                ' aligned.
                For V = 1 To numver_L - 1 Step 2
                    w = w + 2
                    CheckArray(2, w)
                    vincoli(w - 1).x = pxyz(verti_L(V)).x
                    vincoli(w - 1).y = pxyz(verti_L(V)).y
                    vincoli(w).x = pxyz(verti_L(V + 1)).x
                    vincoli(w).y = pxyz(verti_L(V + 1)).y
                Next
            End If
            V = 0

            ' Holes use the same layout as the hull. For a hole Q1, Q2, Q3 starting at slot s,
            ' slots s to s + 3 hold Q1, Q2, Q2, Q3, and indici(i, 2) is s + 3 once the trailing
            ' slot is dropped.
            For i = 1 To nHoles
                indici(i, 1) = w + 1
                For F = 1 To indici(i, 0)
                    If F = 1 Then
                        w = w + 1
                        CheckArray(2, w)
                        vincoli(w).x = pxyz(verti_A(i, F)).x
                        vincoli(w).y = pxyz(verti_A(i, F)).y
                    Else
                        w = w + 2
                        CheckArray(2, w)
                        vincoli(w - 1).x = pxyz(verti_A(i, F)).x
                        vincoli(w - 1).y = pxyz(verti_A(i, F)).y
                        vincoli(w).x = pxyz(verti_A(i, F)).x
                        vincoli(w).y = pxyz(verti_A(i, F)).y
                    End If
                Next F

                w = w - 1
                indici(i, 2) = w
            Next

            ' GetTriangleMesh reads the segments (1,2), (3,4) and so on, up to this slot.
            TotVinc = w

            ' Convex-hull mode takes the extents of all points. A supplied hull grows the box from
            ' InitBox3D with the kept points only.
            If HullMode = 1 Then
                Points.GetExtents(Bx.Min.x, Bx.Min.y, Bx.Min.z, Bx.Max.x, Bx.Max.y, Bx.Max.z)
            Else
                Bx = InitBox3D()
            End If

            Num2 = 0
            ' With a supplied hull, only points for which Inside reports more than 1 against the
            ' hull ring are kept. In HullMode 1, np is forced to 2, so every point is kept.
            For V = 1 To Num
                If HullMode = 2 Then
                    Inside(HullPts, nHullPts, pxyz(V).x, pxyz(V).y, np)
                Else
                    np = 2
                End If
                If np > 1 Then
                    Num2 = Num2 + 1
                    CheckArray(1, Num2)
                    punti_tr(Num2) = pxyz(V)
                    If HullMode = 2 Then
                        AssignBox3D(Bx, punti_tr(Num2))
                    End If
                End If
            Next

Termine:

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Refinement on Vinc, selected by RuppertStep. Step 0 builds Vinc from the hull (in HullMode 1
    ''' only) and from the constraint pairs; step 1 splits encroached segments; step 2 adds points
    ''' for poor triangles along each segment. Returns the number of points added to punti_tr; for
    ''' step 0, SaveNum2 stays 0, so the result is Num2 itself.
    ''' </summary>
    Private Function Ruppert(ByRef RuppertStep As Integer, ByRef MinAngle As Single, ByRef Edg() As triangleint, ByRef ntri As Integer) As Integer
        Dim i As Integer
        Dim nc As Integer
        Dim p1 As Coord3
        Dim p2 As Coord3
        Dim C As Coord3
        Dim Dist_min_2 As Double
        Dim VertexAngle As Single
        Dim SaveNum2 As Integer
        Dim ti As Integer
        Dim np As Short

        Dim LinCir As Boolean
        ' raggio del cerchio
        Dim R As Double
        ' array temporaneo raccoglie veri i dati relativi al triangolo in esame
        Dim TempArray(4, 2) As Double
        Dim C1 As Coord3
        Dim C2 As Coord3
        Dim C3 As Coord3
        Dim NNumCoord As Integer
        Dim CoordXY() As XY
        Dim i2 As Integer
        ' stato 0: crea i vincoli iniziali
        Select Case RuppertStep
            Case 0
                ' In convex-hull mode the hull has no entries in vincoli, so its edges are added
                ' here, including the closing edge from the last vertex back to the first.
                If HullMode = 1 Then
                    For i = 1 To LHCount - 1
                        nl = nl + 1
                        ReDim Preserve Vinc(nl)
                        Vinc(nl).x1 = LocHull(i).X
                        Vinc(nl).y1 = LocHull(i).Y
                        Vinc(nl).x2 = LocHull(i + 1).X
                        Vinc(nl).y2 = LocHull(i + 1).Y
                    Next
                    ' ultimo lato
                    nl = nl + 1
                    ReDim Preserve Vinc(nl)
                    Vinc(nl).x1 = LocHull(LHCount).X
                    Vinc(nl).y1 = LocHull(LHCount).Y
                    Vinc(nl).x2 = LocHull(1).X
                    Vinc(nl).y2 = LocHull(1).Y
                End If
                For i = 1 To TotVinc - 1 Step 2
                    nl = nl + 1
                    ReDim Preserve Vinc(nl)
                    Vinc(nl).x1 = vincoli(i).x
                    Vinc(nl).y1 = vincoli(i).y
                    Vinc(nl).x2 = vincoli(i + 1).x
                    Vinc(nl).y2 = vincoli(i + 1).y
                Next
            Case 1
                SaveNum2 = Num2
                i = 0
                ' The While test rereads nl on every pass, so segments appended by Encroach are
                ' examined too.
                While i < nl
                    i = i + 1
                    Encroach(i)
                End While
            Case 2
                ' CoordXY is LocHull closed by repeating its first point. New points are accepted
                ' only inside it.
                For i = 1 To LHCount
                    NNumCoord = NNumCoord + 1
                    ReDim Preserve CoordXY(NNumCoord)
                    CoordXY(NNumCoord) = LocHull(i)
                Next
                NNumCoord = NNumCoord + 1
                ReDim Preserve CoordXY(NNumCoord)
                CoordXY(NNumCoord) = CoordXY(1)
                SaveNum2 = Num2

                i = 0
                While i < nl
                    i = i + 1
                    p2.x = Vinc(i).x1
                    p2.y = Vinc(i).y1
                    p1.x = Vinc(i).x2
                    p1.y = Vinc(i).y2
                    nc = 0

                    ' Looks for the first triangle of Edg that EqualSegment matches with segment
                    ' i. If all three values 360 - CAngolo(...) reach MinAngle, the search stops
                    ' with nc = 0. Otherwise nc is set and C and R take that triangle's
                    ' circumcircle.
                    For ti = 1 To ntri
                        C1 = punti_tr(Edg(ti).p1)
                        C2 = punti_tr(Edg(ti).p2)
                        C3 = punti_tr(Edg(ti).P3)
                        If EqualSegment(p2, p1, C1, C2) Or EqualSegment(p2, p1, C1, C3) Or EqualSegment(p2, p1, C2, C3) Then
                            VertexAngle = 360 - CAngolo(C1, C2, C3)
                            If VertexAngle >= MinAngle Then VertexAngle = 360 - CAngolo(C2, C3, C1)
                            If VertexAngle >= MinAngle Then VertexAngle = 360 - CAngolo(C3, C1, C2)
                            If VertexAngle >= MinAngle Then Exit For

                            nc = ti

                            TempArray(1, 1) = C1.x
                            TempArray(1, 2) = C1.y
                            TempArray(2, 1) = C2.x
                            TempArray(2, 2) = C2.y
                            TempArray(3, 1) = C3.x
                            TempArray(3, 2) = C3.y
                            calc_elem_cerch(TempArray, C.x, C.y, R)
                            Exit For
                        End If

                    Next

                    ' When the circumcentre C lies inside the diametral circle of any segment,
                    ' that segment is split at its midpoint instead of C being added. The loop
                    ' bound is taken once, so segments appended during the loop are not revisited
                    ' here.
                    If nc > 0 Then
                        LinCir = False
                        For i2 = 1 To CShort(nl)
                            C1.x = Vinc(i2).x1
                            C1.y = Vinc(i2).y1
                            C2.x = Vinc(i2).x2
                            C2.y = Vinc(i2).y2
                            C3 = MidLine(C1, C2)
                            Dist_min_2 = dist(C3.x, C3.y, C1.x, C1.y)
                            If dist(C.x, C.y, C3.x, C3.y) < Dist_min_2 Then
                                'punto di mezzo del segmetno su cui aggiungere vertice
                                Num2 = Num2 + 1
                                CheckArray(1, Num2)
                                punti_tr(Num2).x = C3.x
                                punti_tr(Num2).y = C3.y
                                Vinc(i2).x2 = C3.x
                                Vinc(i2).y2 = C3.y
                                nl = nl + 1
                                ReDim Preserve Vinc(nl)
                                Vinc(nl).x1 = C3.x
                                Vinc(nl).y1 = C3.y
                                Vinc(nl).x2 = C2.x
                                Vinc(nl).y2 = C2.y
                                LinCir = True
                            End If
                        Next

                        ' Otherwise C is added only when Inside reports more than 1 against the
                        ' closed hull ring.
                        If Not LinCir Then
                            Inside(CoordXY, NNumCoord, C.x, C.y, np) 'verifico che il nuovo punto sia in interno 0=sul vertixe,1=sull lato,4=interno
                            If np > 1 Then

                                Num2 = Num2 + 1
                                CheckArray(1, Num2)
                                punti_tr(Num2).x = C.x
                                punti_tr(Num2).y = C.y
                            End If
                        End If
                    End If

                End While
        End Select
        ' The number of points added during this call.
        Ruppert = Num2 - SaveNum2
    End Function


    ''' <summary>
    ''' Makes C the hull. Its points are stored in plan in LocHull and as indices into Pt in verti;
    ''' any point not found within 0.001 is appended to Pt. A Nothing C leaves the previous hull in
    ''' place.
    ''' </summary>
    Private Sub SetupHull(ByRef Pt As PointList, ByRef C As PointList)
        Dim V As Integer
        Dim i As Integer
        Dim y As Double
        Dim x As Double
        Dim z As Double

        If Not (C Is Nothing) Then

            numver = 0
            verti = Nothing
            LHCount = 0
            LocHull = Nothing

            For i = 1 To C.Count
                C.GetPoint(i, x, y, z, 0)


                LHCount = LHCount + 1
                ReDim Preserve LocHull(LHCount)
                LocHull(LHCount).X = x
                LocHull(LHCount).Y = y

                V = Pt.FindPoint(x, y, 0.001, 0)

                If V = 0 Then
                    Pt.AddVertex(x, y, z, 0)
                    V = Pt.Count
                End If

                numver = numver + 1
                ReDim Preserve verti(numver)
                verti(numver) = V
            Next

        End If
    End Sub


    ''' <summary>
    ''' Grows punti_tr (flag 1) or vincoli (flag 2) by doubling once index i reaches the current
    ''' upper bound, which keeps one spare slot. With bound 150, i = 150 makes it 300. A call
    ''' doubles only once, so it must come before i passes twice the bound.
    ''' </summary>
    Private Sub CheckArray(ByVal flag As Integer, i As Integer)
        Select Case flag
            Case 1
                If i >= punti_tr_BufferMax Then
                    punti_tr_BufferMax *= 2
                    ReDim Preserve punti_tr(punti_tr_BufferMax)
                End If
            Case 2
                If i >= vincoli_BufferMax Then
                    vincoli_BufferMax *= 2
                    ReDim Preserve vincoli(vincoli_BufferMax)
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Triangulates the points prepared by Initialise by incremental Delaunay insertion, enforces
    ''' the constraints, and cuts away triangles outside the hull and inside holes. The returned
    ''' mesh's points are punti_tr in order. Returns Nothing when there is nothing to triangulate,
    ''' and throws when the user aborts or a constraint cannot be placed.
    ''' </summary>
    Public Function GetTriangleMesh() As TriangleMesh
        Try
            Dim ii As Double
            Dim j As Double
            Dim r As Double
            Dim np1, np2, np3 As Integer
            LastErrorCode = cExitCodes.ecNoErrors
            ' Num or Num2 is 0 when Initialise did not run or kept no point. In demo mode the code
            ' reported is a protection error instead.
            If Num = 0 Or Num2 = 0 Then
                If IsDemo() = True Then
                    LastErrorCode = cExitCodes.ecProtectionError
                Else
                    LastErrorCode = cExitCodes.ecMissingData
                End If
                Return Nothing
            End If

            ' triangle mesh da restituire
            Dim gb As TriangleMesh
            ' CNumPt = Num numero dei punti terreno
            Dim CNumPt As Integer
            Dim cou As Integer
            ' triangoli
            Dim f() As triangleint
            Dim ELEM_ELIM() As Boolean
            ' spigoli
            Dim Edg() As edge
            ' conta spigoli
            Dim i As Integer
            Dim ii1 As Integer
            ' indice dei triangoli
            Dim j1 As Integer
            Dim k As Integer
            Dim m As Integer
            Dim tt As Integer
            Dim Triangles As Integer
            ' coordinate vertici delle aree
            Dim Vas() As XY
            ' contatore ausiliare
            Dim contatore2 As Integer
            Dim cou1 As Integer
            Dim cou2 As Integer
            Dim ElementMatrix(4, 2) As Double
            Dim xc1 As Double
            Dim yc1 As Double
            Dim r1 As Double
            Dim xMin, yMin, xMax, yMax As Double
            Dim dx, dy As Double
            '_______________________________________________________________________


            Teller.SendPhase("INITTRI")
            gb = New TriangleMesh()

            ' Only the kept points are triangulated. Slots CNumPt + 1 to CNumPt + 3 then hold the
            ' enclosing triangle.
            CNumPt = Num2

            Dim Max5 As Integer = 50
            Dim Max3 As Integer = 150


            ReDim ELEM_ELIM(Max3)
            ReDim Edg(Max5)


            ReDim f(Max3)

            ' certamente va ordinato l'array punti_tr
            Dim p As Integer = 1

            ' The completion test in the insertion loop is only sound when points arrive in
            ' increasing x. Mesh point numbers follow punti_tr as it stands after this call.
            QuickSortPoints(p, CNumPt, punti_tr)

            xMin = Bx.Min.x
            yMin = Bx.Min.y
            xMax = Bx.Max.x
            yMax = Bx.Max.y

            ' The enclosing triangle is centred on the box and scaled by j = max(dx, dy). For a
            ' box 0..10 by 0..4, j = 10 and the corners are (-195, -198), (5, 202) and (205,
            ' -198). ii and j are reused below as the x and y of the inserted point.
            dx = xMax - xMin
            dy = yMax - yMin
            If dx > dy Then
                j = dx
            Else
                j = dy
            End If
            ii = (xMax + xMin) / 2
            r = (yMax + yMin) / 2
            ' punti del triangolo
            Dim np As Integer
            np = CNumPt + 3
            CheckArray(1, np)

            punti_tr(CNumPt + 1).x = ii - 20 * j
            punti_tr(CNumPt + 1).y = r - j * 20
            punti_tr(CNumPt + 1).z = 0


            punti_tr(CNumPt + 2).x = ii
            punti_tr(CNumPt + 2).y = r + j * 20
            punti_tr(CNumPt + 2).z = 0

            punti_tr(CNumPt + 3).x = ii + 20 * j
            punti_tr(CNumPt + 3).y = r - j * 20
            punti_tr(CNumPt + 3).z = 0


            ' The triangulation starts as the single enclosing triangle. ELEM_ELIM marks triangles
            ' that are no longer tested against new points.
            f(1).p1 = CNumPt + 1

            f(1).p2 = CNumPt + 2
            f(1).P3 = CNumPt + 3

            ELEM_ELIM(1) = False

            Triangles = 1
            Teller.SendPhase("START_TRIANGULATION")
            ' ciclo di triangolazione, inserzione punti
            For m = 1 To CNumPt
                ' Progress is the whole percentage of points inserted so far.
                tt = CInt(m / CNumPt * 100)
                If tt > 100 Then tt = 100
                Teller.SendEvents(tt, True)
                ' AbortProc is set outside this method. It is cleared before the throw, so the
                ' next run starts without it.
                If AbortProc Then
                    AbortProc = False
                    LastErrorCode = cExitCodes.ecInterruptByUser
                    Throw New Exception("The process has been aborted: " & LastErrorCode.ToString)
                End If

                ' Nuovo punto inserito: (x,y)
                ii = punti_tr(m).x
                j = punti_tr(m).y


                i = 0
                j1 = 0
                ' Bowyer-Watson step: each live triangle whose circumcircle strictly contains the
                ' point is removed and its three edges are collected in Edg. A triangle whose
                ' circle lies wholly left of the point (xc1 + r1 < x) is marked finished, since
                ' the points arrive in increasing x.
                Do
                    j1 = j1 + 1
                    If ELEM_ELIM(j1) = False Then

                        ElementMatrix(1, 1) = punti_tr(f(j1).p1).x
                        ElementMatrix(1, 2) = punti_tr(f(j1).p1).y
                        ElementMatrix(2, 1) = punti_tr(f(j1).p2).x
                        ElementMatrix(2, 2) = punti_tr(f(j1).p2).y
                        ElementMatrix(3, 1) = punti_tr(f(j1).P3).x
                        ElementMatrix(3, 2) = punti_tr(f(j1).P3).y


                        ' A collinear triangle gets radius 0 and so never contains the point. xc1
                        ' and yc1 then keep the values from the previous triangle.
                        calc_elem_cerch(ElementMatrix, xc1, yc1, r1)
                        If xc1 + r1 < ii Then ELEM_ELIM(j1) = True

                        dx = xc1 - ii
                        dy = yc1 - j

                        If Math.Sqrt(dx * dx + dy * dy) < r1 Then

                            ' Edg is doubled before three more edges could pass its upper bound.
                            If i + 3 >= Max5 Then
                                Max5 = Max5 * 2
                                ReDim Preserve Edg(Max5)

                            End If

                            Edg(i + 1).p1 = f(j1).p1
                            Edg(i + 1).p2 = f(j1).p2
                            Edg(i + 2).p1 = f(j1).p2
                            Edg(i + 2).p2 = f(j1).P3
                            Edg(i + 3).p1 = f(j1).P3
                            Edg(i + 3).p2 = f(j1).p1
                            i = i + 3
                            ' Removal moves the last triangle into slot j1 and steps j1 back, so
                            ' the moved triangle is tested too.
                            f(j1) = f(Triangles)
                            ELEM_ELIM(j1) = ELEM_ELIM(Triangles)

                            j1 = j1 - 1
                            Triangles = Triangles - 1
                        End If
                    End If
                Loop While j1 < Triangles

                ' Edges listed twice, in either direction, are interior to the removed cavity and
                ' are cleared to 0; the rest form its boundary. For two removed triangles sharing
                ' edge 3-5, entries 3-5 and 5-3 both become 0.
                For k = 1 To i - 1
                    For ii1 = k + 1 To i
                        If Edg(k).p1 = Edg(ii1).p2 And Edg(k).p2 = Edg(ii1).p1 Then
                            Edg(k).p1 = 0
                            Edg(k).p2 = 0
                            Edg(ii1).p1 = 0
                            Edg(ii1).p2 = 0

                        End If
                        If Edg(k).p1 = Edg(ii1).p1 And Edg(k).p2 = Edg(ii1).p2 Then
                            Edg(k).p1 = 0
                            Edg(k).p2 = 0
                            Edg(ii1).p1 = 0
                            Edg(ii1).p2 = 0
                        End If
                    Next ii1
                Next k

                ' Each remaining boundary edge is joined to the new point m, refilling the cavity
                ' as a fan of triangles.
                For k = 1 To i
                    If Edg(k).p1 <> 0 And Edg(k).p2 <> 0 Then

                        Triangles = Triangles + 1

                        ' f and ELEM_ELIM grow together, so their indices stay paired.
                        If Triangles >= Max3 Then
                            Max3 = Max3 * 2
                            ReDim Preserve ELEM_ELIM(Max3)
                            ReDim Preserve f(Max3)

                        End If
                        f(Triangles).p1 = Edg(k).p1
                        f(Triangles).p2 = Edg(k).p2
                        f(Triangles).P3 = m
                        ELEM_ELIM(Triangles) = False

                    End If

                Next k

            Next m
            If Triangles = 0 Then
                LastErrorCode = cExitCodes.ecWrongConstraints
                Throw New Exception("An exception has occurred, exit code: " & LastErrorCode.ToString)
            End If

            Dim MyIndex As Integer

            ' Triangles that touch any corner of the enclosing triangle (index above CNumPt) are
            ' removed by swap-with-last. Only triangles among real points remain.
            MyIndex = 0
            Do
                MyIndex = MyIndex + 1
                If f(MyIndex).p1 > CNumPt Or f(MyIndex).p2 > CNumPt _
                    Or f(MyIndex).P3 > CNumPt Then
                    f(MyIndex) = f(Triangles)
                    MyIndex = MyIndex - 1
                    Triangles = Triangles - 1
                End If
            Loop While MyIndex < Triangles

            ' Associazione vincoli
            If TotVinc > 0 Then
                Teller.SendPhase("SET_CONSTRAINTS")
                ' An odd TotVinc drops its last slot. For example, TotVinc = 5 gives the segments
                ' (1,2) and (3,4).
                For MyIndex = 1 To CInt(Int(TotVinc / 2))
                    If sistema_vincolo(vincoli(MyIndex * 2 - 1), vincoli(MyIndex * 2), f, Triangles, punti_tr) = -1 Then
                        LastErrorCode = cExitCodes.ecWrongConstraints
                        Throw New Exception("An exception has occurred, exit code: " & LastErrorCode.ToString)
                    End If
                Next MyIndex

                If numver2 > 0 Then
                    Teller.SendPhase("REMOVING_EXTERNAL_HULL")
                    ' The outer ring is the hull's vincoli entries, with the last one overwritten
                    ' by the first to close it. Triangles whose centroid Inside does not report as
                    ' 4 are cleared.
                    ReDim Vas(numver2)
                    For MyIndex = 1 To numver2
                        Vas(MyIndex) = vincoli(MyIndex)
                    Next


                    Vas(numver2) = Vas(1)
                    escludi_triangoli2(f, Triangles, Vas, numver2, punti_tr)

                End If

                If nHoles > 0 Then
                    Teller.SendPhase("MAKING_AREAS")
                    ' Each hole's slots from indici(k, 1) to indici(k, 2) form its ring, closed
                    ' the same way. Triangles whose centroid is reported as 4 are cleared.
                    For k = 1 To nHoles
                        If indici(k, 1) > 0 Then
                            cou2 = indici(k, 1)
                            cou1 = indici(k, 2)
                            cou = cou1 - cou2 + 1
                            ReDim Vas(cou)
                            contatore2 = 0
                            For MyIndex = cou2 To cou1
                                contatore2 = contatore2 + 1
                                Vas(contatore2) = vincoli(MyIndex)
                            Next
                            Vas(cou) = Vas(1)
                            escludi_triangoli(f, Triangles, Vas, cou, punti_tr)
                        End If
                    Next
                End If

            End If


            If Triangles = 0 Then
                LastErrorCode = cExitCodes.ecWrongConstraints
                Throw New Exception("An exception has occurred, exit code: " & LastErrorCode.ToString)

            End If

            MyIndex = 0

            ' Cleared triangles (any vertex 0) are compacted out by swap-with-last.
            Do
                MyIndex = MyIndex + 1
                If f(MyIndex).p1 = 0 Or f(MyIndex).p2 = 0 Or f(MyIndex).P3 = 0 Then
                    f(MyIndex) = f(Triangles)



                    MyIndex = MyIndex - 1
                    Triangles = Triangles - 1
                End If
            Loop While MyIndex < Triangles

            Teller.SendPhase("SAVING_TRIANGLES")

            ' The points go in first, in punti_tr order, so the index passed with each triangle
            ' matches the mesh point numbers.
            For MyIndex = 1 To CNumPt
                gb.AddPoint(punti_tr(MyIndex).x, punti_tr(MyIndex).y, punti_tr(MyIndex).z, punti_tr(MyIndex).t)
            Next

            If Triangles = 0 Then
                Throw New Exception("An exception has occurred, exit code: " & cExitCodes.ecWrongConstraints.ToString)

            End If

            MyIndex = 0
            Do
                MyIndex = MyIndex + 1
                ElementMatrix(1, 1) = punti_tr(f(MyIndex).p1).x
                ElementMatrix(1, 2) = punti_tr(f(MyIndex).p1).y
                ElementMatrix(2, 1) = punti_tr(f(MyIndex).p2).x
                ElementMatrix(2, 2) = punti_tr(f(MyIndex).p2).y
                ElementMatrix(3, 1) = punti_tr(f(MyIndex).P3).x
                ElementMatrix(3, 2) = punti_tr(f(MyIndex).P3).y
                ElementMatrix(4, 1) = punti_tr(f(MyIndex).p1).x
                ElementMatrix(4, 2) = punti_tr(f(MyIndex).p1).y
                Dim a1 As Double = 0


                ' Trapezoid sum over the closed triangle; a1 is negative for counter-clockwise
                ' order. For (0,0), (1,0), (0,1) it is -0.5, so the second and third vertices are
                ' swapped and the triangle is stored clockwise in plan.
                For k = 1 To 3
                    a1 = a1 + (ElementMatrix(k + 1, 1) - ElementMatrix(k, 1)) * (ElementMatrix(k, 2) + ElementMatrix(k + 1, 2)) / 2
                Next
                If a1 >= 0 Then
                    np1 = f(MyIndex).p1
                    np2 = f(MyIndex).p2
                    np3 = f(MyIndex).P3
                End If
                If a1 < 0 Then
                    np1 = f(MyIndex).p1
                    np2 = f(MyIndex).P3
                    np3 = f(MyIndex).p2
                End If

                ' Triangles with two coincident vertices, as Equal judges them, are left out.
                If Not Equal(punti_tr(np1), punti_tr(np2), True) And Not Equal(punti_tr(np2), punti_tr(np3), True) And Not Equal(punti_tr(np1), punti_tr(np3), True) Then
                    gb.AddTriangle(punti_tr(np1).x, punti_tr(np1).y, punti_tr(np1).z, np1, punti_tr(np2).x, punti_tr(np2).y, punti_tr(np2).z, np2, punti_tr(np3).x, punti_tr(np3).y, punti_tr(np3).z, np3)
                End If
            Loop While MyIndex < Triangles

            Teller.SendEvents(100, False)
            Teller.SendPhase("IDLE")
            GetTriangleMesh = gb

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function GetColorTable(ByRef Colors() As Integer, ByRef nColors As Integer) As Integer()
        GetColorTable = TabellaColori(nColors)
    End Function

    ''' <summary>
    ''' Forces the segment v1-v2 into the triangle list v (slots 1 to ntri_i). The triangles it
    ''' crosses are gathered and their vertices split by side. The outline of their union is traced
    ''' as a closed ring, and each side is refilled inside that ring. Returns 0 when nothing is
    ''' crossed or the refill uses every freed slot, and -1 otherwise.
    ''' </summary>
    Private Function sistema_vincolo(ByRef v1 As XY, ByRef v2 As XY, ByRef v() As triangleint, ByRef ntri_i As Integer, ByRef punti() As Coord3) As Integer
        Dim ic As Integer
        Dim kk As Integer
        Dim jjj As Integer

        Dim SlopeV As Double
        Dim SlopeE As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim cxMin As Double
        Dim cxMax As Double
        Dim cyMin As Double
        Dim cyMax As Double
        Dim p11 As Double
        Dim p12 As Double
        Dim p21 As Double
        Dim p22 As Double
        Dim exMin As Double
        Dim exMax As Double
        Dim eyMin As Double
        Dim eyMax As Double
        Dim xi As Double
        Dim yi As Double
        Dim tmp As Double
        Dim xLine As Double
        Dim yLine As Double
        Dim inc As Integer
        Dim e1 As Integer
        Dim TriangleInter() As Integer
        Dim npunti_VR() As Integer
        Dim ldist() As edge
        Dim AreaDaTriangolare() As Integer
        Dim VertDaTriangolare() As Integer
        Dim AreaNumVertici As Integer
        Dim totv As Integer
        Dim totV2 As Integer
        Dim vn1 As Integer
        Dim vn2 As Integer
        Dim newPt() As Integer
        Dim Vas() As XY

        ' A vertical segment gets slope 9e9 so the line formulas still apply. A vertical edge gets
        ' the same value and is then treated as parallel.
        If v2.X - v1.X <> 0 Then
            SlopeV = (v2.Y - v1.Y) / (v2.X - v1.X)
        Else
            SlopeV = 9000000000.0#
        End If

        ' Initialization of the first and last point of line segment.
        x1 = v1.X
        y1 = v1.Y
        cxMax = v1.X
        cxMin = v2.X
        cyMax = v1.Y
        cyMin = v2.Y

        If cxMin > cxMax Then
            tmp = cxMin
            cxMin = cxMax
            cxMax = tmp
        End If
        If cyMin > cyMax Then
            tmp = cyMin
            cyMin = cyMax
            cyMax = tmp
        End If

        ' Check for each triangle if it intersects the line segment.
        ' If yes, save the number of the triangle and the number
        ' of its edge which is intersected and prepare for the triangulation
        ' of the intersection.

        Dim jj As Integer = 0
        ' Each of a triangle's three edges is tested separately, so a triangle crossed on two
        ' edges is recorded twice here; duplicates are removed after the scan.
        For ic = 1 To ntri_i

            ' Check intersection of the Constraint with TRIANGLE
            ' SIDE 1-2.
            p11 = punti(v(ic).p1).x
            p21 = punti(v(ic).p1).y
            p12 = punti(v(ic).p2).x
            p22 = punti(v(ic).p2).y

            If p12 - p11 <> 0 Then
                SlopeE = (p22 - p21) / (p12 - p11)
            Else
                SlopeE = 9000000000.0#
            End If

            exMax = p11
            exMin = p12
            eyMax = p21
            eyMin = p22

            If exMin > exMax Then
                tmp = exMin
                exMin = exMax
                exMax = tmp
            End If
            If eyMin > eyMax Then
                tmp = eyMin
                eyMin = eyMax
                eyMax = tmp
            End If
            ' Parallel lines, including an edge lying on the constraint, are skipped. Otherwise
            ' (xi, yi) solves both line equations. For example, constraint (0,0)-(4,4) and edge
            ' (0,4)-(4,0) meet at (2,2), which must lie in both boxes widened by 0.001 and away
            ' from v1 and v2.
            If SlopeV <> SlopeE Then

                xi = (x1 * SlopeV - y1 - p11 * SlopeE + p21) / (SlopeV - SlopeE)
                yi = xi * SlopeV - x1 * SlopeV + y1

                If (xi >= cxMin - 0.001 And xi <= cxMax + 0.001 And yi >= cyMin - 0.001 And yi <= cyMax + 0.001) _
                        AndAlso (xi >= exMin - 0.001 And xi <= exMax + 0.001 And yi >= eyMin - 0.001 And yi <= eyMax + 0.001) _
                        AndAlso Not ((Math.Abs(xi - v1.X) < 0.001 And Math.Abs(yi - v1.Y) < 0.001) Or (Math.Abs(xi - v2.X) < 0.001 And Math.Abs(yi - v2.Y) < 0.001)) Then
                    '------------------------If sfiora un vertice-----------------------
                    If (Math.Abs(xi - p11) < 0.001 And Math.Abs(yi - p21) < 0.001) Or (Math.Abs(xi - p12) < 0.001 And Math.Abs(yi - p22) < 0.001) Then

                        Return (-1)

                    End If
                    ' For the jj-th crossing, npunti_VR gets the triangle's three vertices and
                    ' ldist its three edges, in slots 3jj-2 to 3jj.
                    jj = jj + 1
                    inc = jj * 3
                    e1 = jj * 3
                    ReDim Preserve TriangleInter(jj)
                    ReDim Preserve npunti_VR(inc)
                    ReDim Preserve ldist(e1)
                    TriangleInter(jj) = ic
                    npunti_VR(inc - 2) = v(ic).p1
                    npunti_VR(inc - 1) = v(ic).p2
                    npunti_VR(inc) = v(ic).P3
                    ldist(e1 - 2).p1 = v(ic).p1
                    ldist(e1 - 2).p2 = v(ic).p2
                    ldist(e1 - 1).p1 = v(ic).p2
                    ldist(e1 - 1).p2 = v(ic).P3
                    ldist(e1).p1 = v(ic).P3
                    ldist(e1).p2 = v(ic).p1
                End If


            End If



            ' Check intersection of the Constraint with TRIANGLE
            ' SIDE 2-3.
            p11 = punti(v(ic).p2).x
            p21 = punti(v(ic).p2).y
            p12 = punti(v(ic).P3).x
            p22 = punti(v(ic).P3).y
            If p12 - p11 <> 0 Then
                SlopeE = (p22 - p21) / (p12 - p11)
            Else
                SlopeE = 9000000000.0#
            End If
            exMax = p11
            exMin = p12
            eyMax = p21
            eyMin = p22

            If exMin > exMax Then
                tmp = exMin
                exMin = exMax
                exMax = tmp
            End If
            If eyMin > eyMax Then
                tmp = eyMin
                eyMin = eyMax
                eyMax = tmp
            End If

            If SlopeV <> SlopeE Then

                xi = (x1 * SlopeV - y1 - p11 * SlopeE + p21) / (SlopeV - SlopeE)
                yi = xi * SlopeV - x1 * SlopeV + y1

                If (xi >= cxMin - 0.001 And xi <= cxMax + 0.001 And yi >= cyMin - 0.001 And yi <= cyMax + 0.001) _
                        AndAlso (xi >= exMin - 0.001 And xi <= exMax + 0.001 And yi >= eyMin - 0.001 And yi <= eyMax + 0.001) _
                        AndAlso Not ((Math.Abs(xi - v1.X) < 0.001 And Math.Abs(yi - v1.Y) < 0.001) Or (Math.Abs(xi - v2.X) < 0.001 And Math.Abs(yi - v2.Y) < 0.001)) Then
                    '------------------------If sfiora un vertice-----------------------
                    If (Math.Abs(xi - p11) < 0.001 And Math.Abs(yi - p21) < 0.001) Or (Math.Abs(xi - p12) < 0.001 And Math.Abs(yi - p22) < 0.001) Then
                        Return (-1)

                    End If
                    jj = jj + 1
                    inc = jj * 3
                    e1 = jj * 3
                    ReDim Preserve TriangleInter(jj)
                    ReDim Preserve npunti_VR(inc)
                    ReDim Preserve ldist(e1)
                    TriangleInter(jj) = ic
                    npunti_VR(inc - 2) = v(ic).p1
                    npunti_VR(inc - 1) = v(ic).p2
                    npunti_VR(inc) = v(ic).P3
                    ldist(e1 - 2).p1 = v(ic).p1
                    ldist(e1 - 2).p2 = v(ic).p2
                    ldist(e1 - 1).p1 = v(ic).p2
                    ldist(e1 - 1).p2 = v(ic).P3
                    ldist(e1).p1 = v(ic).P3
                    ldist(e1).p2 = v(ic).p1
                End If
            End If

            ' Check intersection of the Constraint with TRIANGLE
            ' SIDE 3-1.
            p11 = punti(v(ic).P3).x
            p21 = punti(v(ic).P3).y
            p12 = punti(v(ic).p1).x
            p22 = punti(v(ic).p1).y
            If p12 - p11 <> 0 Then
                SlopeE = (p22 - p21) / (p12 - p11)
            Else
                SlopeE = 9000000000.0#
            End If
            exMax = p11
            exMin = p12
            eyMax = p21
            eyMin = p22

            If exMin > exMax Then
                tmp = exMin
                exMin = exMax
                exMax = tmp
            End If
            If eyMin > eyMax Then
                tmp = eyMin
                eyMin = eyMax
                eyMax = tmp
            End If

            If SlopeV <> SlopeE Then


                xi = (x1 * SlopeV - y1 - p11 * SlopeE + p21) / (SlopeV - SlopeE)
                yi = xi * SlopeV - x1 * SlopeV + y1

                If (xi >= cxMin - 0.001 And xi <= cxMax + 0.001 And yi >= cyMin - 0.001 And yi <= cyMax + 0.001) _
                        AndAlso (xi >= exMin - 0.001 And xi <= exMax + 0.001 And yi >= eyMin - 0.001 And yi <= eyMax + 0.001) _
                        AndAlso Not ((Math.Abs(xi - v1.X) < 0.001 And Math.Abs(yi - v1.Y) < 0.001) Or (Math.Abs(xi - v2.X) < 0.001 And Math.Abs(yi - v2.Y) < 0.001)) Then
                    '------------------------If sfiora un vertice-----------------------
                    If (Math.Abs(xi - p11) < 0.001 And Math.Abs(yi - p21) < 0.001) Or (Math.Abs(xi - p12) < 0.001 And Math.Abs(yi - p22) < 0.001) Then

                        Return (-1)

                    End If

                    jj = jj + 1
                    inc = jj * 3
                    e1 = jj * 3
                    ReDim Preserve TriangleInter(jj)
                    ReDim Preserve npunti_VR(inc)
                    ReDim Preserve ldist(e1)
                    TriangleInter(jj) = ic
                    npunti_VR(inc - 2) = v(ic).p1
                    npunti_VR(inc - 1) = v(ic).p2
                    npunti_VR(inc) = v(ic).P3
                    ldist(e1 - 2).p1 = v(ic).p1
                    ldist(e1 - 2).p2 = v(ic).p2
                    ldist(e1 - 1).p1 = v(ic).p2
                    ldist(e1 - 1).p2 = v(ic).P3
                    ldist(e1).p1 = v(ic).P3
                    ldist(e1).p2 = v(ic).p1
                End If
            End If


        Next ic
        ' No edge is crossed, so nothing changes and the result is 0.
        If jj = 0 Then
            sistema_vincolo = 0

        Else
Ciclinfinito:
            ' A duplicate vertex is replaced by the last entry, and the scan restarts; inc ends as
            ' the count of distinct vertices. TriangleInter is deduplicated the same way below.
            For kk = 1 To inc - 1
                For jjj = (kk + 1) To inc
                    If npunti_VR(jjj) = npunti_VR(kk) Then
                        npunti_VR(kk) = npunti_VR(inc)
                        inc = inc - 1
                        GoTo Ciclinfinito
                    End If
                Next jjj
            Next kk
Ciclinfinito1:

            For kk = 1 To jj - 1
                For jjj = (kk + 1) To jj
                    If TriangleInter(jjj) = TriangleInter(kk) Then
                        TriangleInter(kk) = TriangleInter(jj)
                        jj = jj - 1
                        GoTo Ciclinfinito1
                    End If
                Next jjj
            Next kk
            ' The vertices that equal the segment ends exactly, with no tolerance, become vn1 and
            ' vn2. They are marked 0 and removed in the next loop.
            For kk = 1 To inc
                'verifica se tra i punti dei triangoli c'è il punto iniziale del vincolo
                If punti(npunti_VR(kk)).x = v1.X And punti(npunti_VR(kk)).y = v1.Y Then
                    vn1 = npunti_VR(kk)
                    npunti_VR(kk) = 0
                End If
                'si ripete la verifica per punto finale
                If punti(npunti_VR(kk)).x = v2.X And punti(npunti_VR(kk)).y = v2.Y Then
                    vn2 = npunti_VR(kk)
                    npunti_VR(kk) = 0
                End If
            Next

Ciclinfinito2:


            For kk = 1 To inc
                If npunti_VR(kk) = 0 Then
                    npunti_VR(kk) = npunti_VR(inc)
                    inc = inc - 1
                    GoTo Ciclinfinito2
                End If
            Next
            ' Both sides start with vn1 and vn2, so each side's new triangles can use the edge
            ' vn1-vn2.
            ReDim AreaDaTriangolare(2)
            ReDim VertDaTriangolare(2)
            totv = 2
            AreaNumVertici = 2

            AreaDaTriangolare(1) = vn1
            AreaDaTriangolare(2) = vn2
            VertDaTriangolare(1) = vn1
            VertDaTriangolare(2) = vn2
            ' divide i punti sopra e sotto il vincolo
            If Math.Abs(SlopeV) <= 1 Then

                For kk = 1 To inc
                    yLine = SlopeV * punti(npunti_VR(kk)).x - SlopeV * x1 + y1
                    If punti(npunti_VR(kk)).y > yLine Then
                        AreaNumVertici = AreaNumVertici + 1
                        ReDim Preserve VertDaTriangolare(AreaNumVertici)
                        VertDaTriangolare(AreaNumVertici) = npunti_VR(kk)
                    End If
                    If punti(npunti_VR(kk)).y < yLine Then
                        totv = totv + 1
                        ReDim Preserve AreaDaTriangolare(totv)
                        AreaDaTriangolare(totv) = npunti_VR(kk)
                    End If
                Next
            End If
            If Math.Abs(SlopeV) > 1 Then

                ' divide punti sopra e sotto il vincolo opportunamente lungo asse x
                For kk = 1 To inc

                    xLine = punti(npunti_VR(kk)).y / SlopeV + x1 - y1 / SlopeV
                    If punti(npunti_VR(kk)).x > xLine Then
                        AreaNumVertici = AreaNumVertici + 1
                        ReDim Preserve VertDaTriangolare(AreaNumVertici)
                        VertDaTriangolare(AreaNumVertici) = npunti_VR(kk)
                    End If
                    If punti(npunti_VR(kk)).x < xLine Then
                        totv = totv + 1
                        ReDim Preserve AreaDaTriangolare(totv)
                        AreaDaTriangolare(totv) = npunti_VR(kk)
                    End If
                Next
            End If

            ' cancella i lati dei triangoli intersecati dal vincolo
            For kk = 1 To e1
                p11 = punti(ldist(kk).p1).x
                p21 = punti(ldist(kk).p1).y
                p12 = punti(ldist(kk).p2).x
                p22 = punti(ldist(kk).p2).y
                If p12 - p11 <> 0 Then
                    SlopeE = (p22 - p21) / (p12 - p11)
                Else
                    SlopeE = 9000000000.0#
                End If
                exMax = p11
                exMin = p12
                eyMax = p21
                eyMin = p22

                If exMin > exMax Then
                    tmp = exMin
                    exMin = exMax
                    exMax = tmp
                End If
                If eyMin > eyMax Then
                    tmp = eyMin
                    eyMin = eyMax
                    eyMax = tmp
                End If

                If SlopeV <> SlopeE Then
                    xi = (x1 * SlopeV - y1 - p11 * SlopeE + p21) / (SlopeV - SlopeE)
                    yi = xi * SlopeV - x1 * SlopeV + y1

                    If (xi >= cxMin - 0.001 And xi <= cxMax + 0.001 And yi >= cyMin - 0.001 And yi <= cyMax + 0.001) _
                            AndAlso (xi >= exMin - 0.001 And xi <= exMax + 0.001 And yi >= eyMin - 0.001 And yi <= eyMax + 0.001) _
                            AndAlso Not ((Math.Abs(xi - v1.X) < 0.001 And Math.Abs(yi - v1.Y) < 0.001) Or (Math.Abs(xi - v2.X) < 0.001 And Math.Abs(yi - v2.Y) < 0.001)) Then
                        ldist(kk).p1 = 0
                        ldist(kk).p2 = 0
                    End If
                End If
            Next

            ' elimina i lati doppi
            For kk = 1 To e1 - 1


                For jjj = (kk + 1) To e1
                    If (ldist(kk).p1 = ldist(jjj).p1 And ldist(kk).p2 = ldist(jjj).p2) Or (ldist(kk).p1 = ldist(jjj).p2 And ldist(kk).p2 = ldist(jjj).p1) Then
                        ldist(jjj).p1 = 0
                        ldist(jjj).p2 = 0

                    End If
                Next

            Next

            totV2 = 2
            ReDim newPt(totV2)


            ' The ring is traced from the first remaining edge.
            For kk = 1 To e1
                If ldist(kk).p1 <> 0 And ldist(kk).p2 <> 0 Then
                    newPt(1) = ldist(kk).p1
                    newPt(2) = ldist(kk).p2
                    ldist(kk).p1 = 0
                    ldist(kk).p2 = 0
                    Exit For
                End If
            Next

Ciclinfinito3:

            'ricerca vertici  intersecanti  consecutivi
            Do
                For kk = 1 To e1

                    If newPt(totV2) = ldist(kk).p1 Then

                        totV2 = totV2 + 1
                        ReDim Preserve newPt(totV2)
                        newPt(totV2) = ldist(kk).p2
                        ldist(kk).p1 = 0
                        ldist(kk).p2 = 0

                        GoTo Ciclinfinito3
                    End If
                    If newPt(totV2) = ldist(kk).p2 Then

                        totV2 = totV2 + 1
                        ReDim Preserve newPt(totV2)
                        newPt(totV2) = ldist(kk).p1
                        ldist(kk).p1 = 0
                        ldist(kk).p2 = 0

                        GoTo Ciclinfinito3
                    End If
                Next
                If newPt(1) <> newPt(totV2) Then
                    totV2 = totV2 - 1
                Else
                    GoTo Ciclinfinito4
                End If

            Loop While totV2 <> 0

            Return -1

Ciclinfinito4:

            ' Vas is the closed ring, with equal first and last entries, that each side's
            ' triangles must stay inside.
            ReDim Vas(totV2)

            For kk = 1 To totV2
                Vas(kk).X = punti(newPt(kk)).x
                Vas(kk).Y = punti(newPt(kk)).y

            Next


            ' New triangles first reuse the slots of the removed ones, then go after the mesh's
            ' last one. Any slot left unused afterwards makes the result -1.
            triangola_vincolo(VertDaTriangolare, AreaNumVertici, v, TriangleInter, jj, punti, Vas, totV2, ntri_i)
            triangola_vincolo(AreaDaTriangolare, totv, v, TriangleInter, jj, punti, Vas, totV2, ntri_i)
            For kk = 1 To jj
                If TriangleInter(kk) <> 0 Then sistema_vincolo = -1 : Exit For
            Next
        End If

    End Function


    ''' <summary>
    ''' Fills one side by brute force. Each triple i &lt; j &lt; k of pti is kept when it is not
    ''' collinear, no other point of pti lies strictly inside its circumcircle, and Inside reports 4
    ''' or more for its centroid against vertici. Kept triangles first fill the freed slots in
    ''' tri_elim, clearing each one, and then extend v after ntri_i.
    ''' </summary>
    Private Sub triangola_vincolo(ByRef pti() As Integer, ByRef Num As Integer, ByRef v() As triangleint, ByRef tri_elim() As Integer, ByRef num_tri As Object, ByRef punti() As Coord3, ByRef vertici() As XY, ByRef nv As Integer, ByRef ntri_i As Integer)
        Dim MN As Short
        Dim Dist2 As Double
        Dim PtA As XY
        Dim PtB As XY
        Dim PtC As XY
        Dim DistAB1() As Double = New Double(3) {}
        Dim Punto As XY
        Dim c1 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim ll As Integer
        Dim j1 As Integer
        Dim dx As Double
        Dim dy As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim r1 As Double
        Dim ElementMatrix(3, 2) As Double


        ' For each triangle made of three points of the area, check that it is
        ' not degenerate, compute the center of the circumscribed circle
        ' and the radius, then check that no other point of the area lies
        ' in the circle and that the triangle is inside the area.


        For i = 1 To Num - 2
            PtA.X = punti(pti(i)).x
            PtA.Y = punti(pti(i)).y
            For j = (i + 1) To Num - 1
                PtB.X = punti(pti(j)).x
                PtB.Y = punti(pti(j)).y
                c1 = 0

                dx = PtB.X - PtA.X
                dy = PtB.Y - PtA.Y
                DistAB1(1) = Math.Sqrt(dx * dx + dy * dy)


                For k = (j + 1) To Num
                    PtC.X = punti(pti(k)).x
                    PtC.Y = punti(pti(k)).y

                    dx = PtC.X - PtB.X
                    dy = PtC.Y - PtB.Y
                    DistAB1(2) = Math.Sqrt(dx * dx + dy * dy)

                    dx = PtC.X - PtA.X
                    dy = PtC.Y - PtA.Y
                    DistAB1(3) = Math.Sqrt(dx * dx + dy * dy)

                    ' bubblesort of the sides to find the largest
                    For l = 1 To 2
                        For ll = l + 1 To 3
                            If DistAB1(ll) < DistAB1(l) Then
                                Dist2 = DistAB1(ll)
                                DistAB1(ll) = DistAB1(l)
                                DistAB1(l) = Dist2
                            End If

                        Next
                    Next

                    ' is the triangle valid? If yes find the center and 
                    ' the radius of the circumscribed circle
                    If Math.Abs(DistAB1(3) - (DistAB1(1) + DistAB1(2))) < 0.001 Then GoTo Salto
                    ' After the sort DistAB1(3) is the longest side, and the triple was skipped
                    ' above when it is within 0.001 of the other two summed. For example, (0,0),
                    ' (1,0), (2,0) gives 2 = 1 + 1. Punto is the centroid used for the inside
                    ' test.
                    Punto.X = (PtA.X + PtB.X + PtC.X) / 3
                    Punto.Y = (PtA.Y + PtB.Y + PtC.Y) / 3
                    ElementMatrix(1, 1) = PtA.X
                    ElementMatrix(1, 2) = PtA.Y
                    ElementMatrix(2, 1) = PtB.X
                    ElementMatrix(2, 2) = PtB.Y
                    ElementMatrix(3, 1) = PtC.X
                    ElementMatrix(3, 2) = PtC.Y
                    calc_elem_cerch(ElementMatrix, x1, y1, r1)

                    ' If there's a point in the circumscribed circle,
                    ' the triangle is not valid and the next triangle is taken.
                    For l = 1 To Num
                        If l <> i And l <> j And l <> k Then


                            dx = x1 - punti(pti(l)).x
                            dy = y1 - punti(pti(l)).y
                            DistAB1(1) = Math.Sqrt(dx * dx + dy * dy)

                            If (DistAB1(1) < r1) Then GoTo Salto
                        End If
                    Next

                    ' the new triangle is inside the area?
                    ' if yes add the triangle to the triangular mesh
                    Inside(vertici, nv, Punto.X, Punto.Y, MN)
                    If (MN >= 4) Then
                        ' Reuses the first freed slot that is still unused.
                        For l = 1 To CInt(num_tri)
                            If tri_elim(l) <> 0 Then
                                v(tri_elim(l)).p1 = pti(i)
                                v(tri_elim(l)).p2 = pti(j)
                                v(tri_elim(l)).P3 = pti(k)
                                tri_elim(l) = 0
                                GoTo Salto1
                            End If
                        Next l
                        ' With no freed slot left, the triangle is appended after ntri_i, and v is
                        ' doubled when the new index reaches its upper bound. Because v is ByRef
                        ' through every caller, the larger array becomes GetTriangleMesh's f.
                        j1 = ntri_i + 1
                        If j1 >= v.Length - 1 Then
                            ReDim Preserve v(2 * j1)
                        End If
                        v(j1).p1 = pti(i)
                        v(j1).p2 = pti(j)
                        v(j1).P3 = pti(k)
                        ntri_i = j1
Salto1:
                        ' An edge i-j borders at most two triangles, so after two accepted
                        ' triangles the search moves on to the next j.
                        c1 = c1 + 1
                        If c1 = 2 Then Exit For


                    End If
Salto:
                Next k


            Next j

        Next i

    End Sub

    ''' <summary>
    ''' Clears to 0 every triangle whose centroid Inside reports as 4 against the ring of k entries;
    ''' this cuts the holes. Triangles that are already cleared are skipped.
    ''' </summary>
    Private Sub escludi_triangoli(ByRef v() As triangleint, ByRef ntri_i As Integer, ByRef vincoli() As XY, ByRef k As Integer, ByRef punti() As Coord3)
        Dim cte As XY
        Dim i As Integer
        Dim np As Short
        For i = 1 To ntri_i
            If v(i).p1 = 0 Or v(i).p2 = 0 Or v(i).P3 = 0 Then GoTo Salto
            cte.X = (punti(v(i).p1).x + punti(v(i).p2).x + punti(v(i).P3).x) / 3
            cte.Y = (punti(v(i).p1).y + punti(v(i).p2).y + punti(v(i).P3).y) / 3

            Inside(vincoli, k, cte.X, cte.Y, np)
            If np = 4 Then
                v(i).p1 = 0
                v(i).p2 = 0
                v(i).P3 = 0
            End If
Salto:
        Next
    End Sub

    ''' <summary>
    ''' The reverse test: clears every triangle whose centroid is not reported as 4, so only
    ''' triangles inside the outer ring remain.
    ''' </summary>
    Private Sub escludi_triangoli2(ByRef v() As triangleint, ByRef ntri_i As Integer, ByRef vincoli() As XY, ByRef k As Integer,
                                   ByRef punti() As Coord3)
        Dim cte As XY
        Dim i As Integer
        Dim np As Short
        For i = 1 To ntri_i
            If v(i).p1 = 0 Or v(i).p2 = 0 Or v(i).P3 = 0 Then GoTo Salto
            cte.X = (punti(v(i).p1).x + punti(v(i).p2).x + punti(v(i).P3).x) / 3
            cte.Y = (punti(v(i).p1).y + punti(v(i).p2).y + punti(v(i).P3).y) / 3

            Inside(vincoli, k, cte.X, cte.Y, np)

            If np <> 4 Then
                v(i).p1 = 0
                v(i).p2 = 0
                v(i).P3 = 0
            End If
Salto:
        Next
    End Sub
    ''' <summary>
    ''' Finds the circumcircle of rows 1 to 3 of iv by Cramer's rule on the two
    ''' perpendicular-bisector equations 2a1·x + 2b1·y = A + b and 2a2·x + 2b2·y = c1 + c2. For
    ''' (0,0), (2,0), (0,2), c = 8 and the centre is (1,1) with R = √2.
    ''' </summary>
    Private Sub calc_elem_cerch(ByRef iv(,) As Double, ByRef x As Double, ByRef y As Double, ByRef R As Double)
        Dim a1, a2, A As Double
        Dim b1, b2, b As Double
        Dim c1, c2, c As Double

        a1 = iv(1, 1) - iv(2, 1)
        b1 = iv(1, 2) - iv(2, 2)

        a2 = iv(2, 1) - iv(3, 1)
        b2 = iv(2, 2) - iv(3, 2)

        A = iv(1, 1) * iv(1, 1) - iv(2, 1) * iv(2, 1)
        b = iv(1, 2) * iv(1, 2) - iv(2, 2) * iv(2, 2)

        c1 = iv(2, 1) * iv(2, 1) - iv(3, 1) * iv(3, 1)
        c2 = iv(2, 2) * iv(2, 2) - iv(3, 2) * iv(3, 2)
        c = 2 * (a1 * b2 - b1 * a2)
        If c <> 0 Then
            x = (b2 * (A + b) - b1 * (c1 + c2)) / c
            y = (a1 * (c1 + c2) - a2 * (A + b)) / c
            R = Math.Sqrt((iv(1, 1) - x) ^ 2 + (iv(1, 2) - y) ^ 2)
            Return

        End If
        ' Collinear points give c = 0. R becomes 0, and x and y are left as they were.
        R = 0

    End Sub

    ''' <summary>
    ''' Builds the text from the assembly's major, minor and revision numbers, leaving out the build
    ''' number, followed by fixed text.
    ''' </summary>
    Public Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & ". Designed for NET by John Sample"
    End Function

    ''' <summary>
    ''' Reads two serial values and passes them to ReadLicenseFile. Any exception is swallowed, so
    ''' constructing it does not fail.
    ''' </summary>
    Private Class SecurityManager
        Public Sub New()
            Dim sn16 As Long
            Dim sn32 As Long

            Try
                sn16 = SEC_GetSerial1()
                sn32 = SEC_GetSerial2()
                ReadLicenseFile(sn16, sn32)
            Catch ex As Exception

            End Try

        End Sub
    End Class

    ''' <summary>
    ''' Implicit members follow the one before: tdPoint is 1, tdCurveLevel 4, tdMesher 5, tdPolyLine
    ''' 6 and tdPolygon 7. Initialise accepts only tdPoint for the points, and reads csHull, csHole
    ''' and csPath from the constraints, ignoring any other model there.
    ''' </summary>
    Public Enum cEnumModel
        tdTerrain = 0
        tdPoint
        tdSection = 3
        tdCurveLevel
        tdMesher
        tdPolyLine
        tdPolygon
        tdTriangleMesh = 30
        tdSquareQuadMesh = 40
        csHull = 1100
        csHole = 1200
        csPath = 1300
    End Enum

    ''' <summary>
    ''' Reported through LastErrorCode. Exception messages embed the member name through ToString,
    ''' as in "exit code: ecWrongConstraints".
    ''' </summary>
    Public Enum cExitCodes
        ecNoErrors = 0
        ecInterruptByUser = 1
        ecWrongConstraints = 2
        ecMissingData = 3
        ecWrongPolygon = 4

        ecGeneralFailure = 1000
        ecProtectionError = 1001
        ecWrongFormat = 1002
    End Enum

End Class
