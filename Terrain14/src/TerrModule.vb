' Holds the shared numeric, geometric and export helpers of a terrain and mesh program: point and
' box tests within a tolerance, 2D angle, rotation, perpendicular and intersection routines,
' polyline offsetting and shrinking, slicing triangles with horizontal planes, B-spline sampling,
' a 3×3 eigen solver, colour conversions and DXF header output. Most routines work in the x–y
' plane on Coord3 values passed ByRef, and several write their results back into those arguments.
' Polygons and polylines use 1-based arrays, and the point-in-polygon test needs the ring closed
' by repeating the first vertex. The angle helpers chain together: half-angle formulas produce
' grads, An360 turns them into degrees, and Ruota and Rotate take degrees. Public fields such as
' MeshMemory hold state that the whole program shares.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports DirectCadDataProvider.DataProvider
Module TerrModule

    ''' <summary>
    ''' EscKey reads this; the high bit of the returned Short shows whether the key is down at the
    ''' moment of the call.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
    Public Declare Function GetKeyboardState Lib "user32" (ByRef pbKeyState As Byte) As Integer
    Public Declare Function SetKeyboardState Lib "user32" (ByRef lppbKeyState As Byte) As Integer
    'MoveToEx e LineTo mi servono per disegnare l'assonometria del cono visuale
    Public Declare Function MoveToEx Lib "gdi32" (ByVal hDC As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef lpPoint As POINTAPI) As Integer
    Public Declare Function LineTo Lib "gdi32" (ByVal hDC As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    'restituisce il percorso della directory temp'
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Declare Function CreatePenIndirect Lib "gdi32" (ByRef lpLogPen As LOGPEN) As Integer
    Declare Function DeleteObject Lib "gdi32" Alias "DeleteObject" (ByVal hObject As Integer) As Integer
    Declare Function SelectObject Lib "gdi32" (ByVal hDC As Integer, ByVal hObject As Integer) As Integer
    Public AbortProc As Boolean
    ''' <summary>
    ''' MemorySave is a Structure, so assigning MeshMemory to another variable copies its counts and
    ''' colours, while its arrays and Collection stay shared references.
    ''' </summary>
    Public MeshMemory As MemorySave

    Public Const KEY_REG As String = "TERRAIN"
    Public Teller As Status = New Status
    ''' <summary>
    ''' Sentinel for "infinitely far": InitBox3D starts boxes at ±BIG, RotatePlane uses it for the
    ''' ends of its scan lines, and LinesToPointList writes it into v2.x to mark a segment as used.
    ''' </summary>
    Public Const BIG As Double = 10 ^ 30
    ''' <summary>
    ''' Field order and Integer sizes match the Win32 POINT layout, because MoveToEx fills it
    ''' through ByRef.
    ''' </summary>
    Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    ''' <summary>
    ''' Matches the Win32 LOGPEN layout that CreatePenIndirect reads; the pen width is the X of
    ''' lopnwidth, and lopncolor is a COLORREF with red in the low byte.
    ''' </summary>
    Structure LOGPEN
        Dim lopnstyle As Integer
        Dim lopnwidth As POINTAPI
        Dim lopncolor As Integer
    End Structure
    Public Const Pi As Double = 3.14159265358979
    Public Const PI_2 As Double = Pi / 2
    ''' <summary>
    ''' The value is a full turn in radians, built from a rounded π, so it differs from 2 * Pi by
    ''' about 1e-7.
    ''' </summary>
    Public Const PG As Double = 3.141593 * 2  'GRADI PER CIRCONFERENZA
    ''' <summary>
    ''' An absolute tolerance in drawing units. Most tests compare with a strict &lt;, so two
    ''' coordinates exactly 0.001 apart count as distinct there, while ComparePoint2D uses &gt; and
    ''' treats them as equal.
    ''' </summary>
    Public Const mZero As Double = 1 / 1000 ' differenza tra due punti per mi considerarli coincidenti
    ''' <summary>
    ''' Field order matches the Win32 LOGBRUSH layout: style, COLORREF colour, hatch.
    ''' </summary>
    Public Structure LOGBRUSH
        Dim lbstyle As Integer
        Dim lbcolor As Integer
        Dim lbhatch As Integer
    End Structure

    ''' <summary>
    ''' Finds the eigenvalues and eigenvectors of a symmetric 3×3 matrix by repeated Jacobi
    ''' rotations. All arrays use indexes 1 to 3, and only the upper triangle (row &lt; column) is
    ''' read, then zeroed in place, so TensorMatrix is destroyed. On return EignenValues is unsorted
    ''' and column k of VectorMatrix is the eigenvector of EignenValues(k). NumIter counts the
    ''' rotations applied. IterError is 0 on convergence and 1 when 50 sweeps did not clear the
    ''' off-diagonal.
    ''' </summary>
    Public Sub Jacobi(ByRef TensorMatrix(,) As Double, ByRef EignenValues() As Double, ByRef VectorMatrix(,) As Double, ByRef NumIter As Integer, ByRef IterError As Integer)
        Dim b(3) As Double
        Dim z(3) As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iter As Integer
        Dim sm As Double
        Dim tresh As Double
        Dim theta As Double
        Dim tau As Double
        Dim t As Double
        Dim h As Double
        Dim g As Double
        Dim c As Double
        Dim s As Double

        IterError = 0

        ' VectorMatrix starts as the identity so that multiplying in each rotation leaves the
        ' product of all rotations, whose columns are the eigenvectors.
        For i = 1 To 3
            For j = 1 To 3
                VectorMatrix(i, j) = 0
            Next j
            VectorMatrix(i, i) = 1
        Next i

        ' b keeps each diagonal value as it stood at the start of the sweep, and z gathers that
        ' sweep's changes; the two are added at the end of the sweep so that many small
        ' corrections are not rounded into a large value one at a time.
        For i = 1 To 3
            b(i) = TensorMatrix(i, i)
            EignenValues(i) = b(i)
            z(i) = 0
        Next i

        NumIter = 0

        For iter = 1 To 50

            ' sm is the sum of the magnitudes of the three upper off-diagonal terms. The method
            ' converges only when it reaches exactly zero, which happens because small terms are
            ' set to 0 outright further down.
            sm = 0
            For i = 1 To 2
                For j = (i + 1) To 3
                    sm = sm + System.Math.Abs(TensorMatrix(i, j))
                Next j
            Next i

            If sm = 0 Then Exit Sub

            ' During the first three sweeps only terms larger than 0.2·sm/9 are rotated away, so
            ' the large terms go first; for example sm = 0.9 gives a threshold of 0.02. Later
            ' sweeps rotate any term that is not zero.
            If iter < 4 Then
                tresh = 0.2 * sm / (3 ^ 2)
            Else
                tresh = 0

            End If
            For i = 1 To 2

                For j = (i + 1) To 3

                    ' g is 100 times the term. The tests below check whether g is lost in rounding
                    ' when added to a diagonal value or to h.
                    g = 100 * System.Math.Abs(TensorMatrix(i, j))

                    ' After four sweeps, a term too small to change either diagonal magnitude even
                    ' when scaled by 100 is cleared without a rotation.
                    If iter > 4 And System.Math.Abs(EignenValues(i)) + g = System.Math.Abs(EignenValues(i)) And System.Math.Abs(EignenValues(j)) + g = System.Math.Abs(EignenValues(j)) Then
                        TensorMatrix(i, j) = 0
                    ElseIf System.Math.Abs(TensorMatrix(i, j)) > tresh Then
                        ' h is the gap between the two diagonal values that this rotation will
                        ' separate.
                        h = EignenValues(j) - EignenValues(i)
                        ' When h dwarfs the term, t ≈ a(i,j)/h is used directly, which avoids
                        ' squaring a huge theta below.
                        If System.Math.Abs(h) + g = System.Math.Abs(h) Then
                            t = TensorMatrix(i, j) / h
                        Else
                            ' theta = (a(j,j) − a(i,i)) / (2·a(i,j)), and t is the smaller root of
                            ' t² + 2θt − 1 = 0, so the rotation angle never exceeds 45°. Worked
                            ' case: theta = 0 gives t = 1, c = s = 1/√2.
                            theta = 0.5 * h / TensorMatrix(i, j)
                            t = 1 / (System.Math.Abs(theta) + System.Math.Sqrt(1 + theta ^ 2))
                            If theta < 0 Then t = -t
                        End If
                        ' c and s are the cosine and sine of the rotation that zeroes a(i,j), and
                        ' tau = s/(1 + c) lets each update be written as the old value plus a
                        ' small correction.
                        c = 1 / System.Math.Sqrt(1 + t ^ 2)
                        s = t * c
                        ' The diagonal changes by ±t·a(i,j): z keeps the running total for the
                        ' end-of-sweep update, while EignenValues is updated at once so later
                        ' pivots in the same sweep use current values.
                        tau = s / (1 + c)
                        h = t * TensorMatrix(i, j)
                        z(i) = z(i) - h
                        z(j) = z(j) + h
                        EignenValues(i) = EignenValues(i) - h
                        EignenValues(j) = EignenValues(j) + h
                        TensorMatrix(i, j) = 0

                        ' The rotation touches rows and columns i and j. The k range is split into
                        ' three loops so that every element read or written keeps row < column,
                        ' staying inside the upper triangle that this routine maintains.
                        For k = 1 To i - 1
                            g = TensorMatrix(k, i)
                            h = TensorMatrix(k, j)
                            TensorMatrix(k, i) = g - s * (h + g * tau)
                            TensorMatrix(k, j) = h + s * (g - h * tau)

                        Next k

                        For k = i + 1 To j - 1

                            g = TensorMatrix(i, k)
                            h = TensorMatrix(k, j)
                            TensorMatrix(i, k) = g - s * (h + g * tau)
                            TensorMatrix(k, j) = h + s * (g - h * tau)

                        Next k

                        For k = j + 1 To 3

                            g = TensorMatrix(i, k)
                            h = TensorMatrix(j, k)
                            TensorMatrix(i, k) = g - s * (h + g * tau)
                            TensorMatrix(j, k) = h + s * (g - h * tau)

                        Next k

                        ' Multiplying the same rotation into columns i and j of VectorMatrix
                        ' accumulates the eigenvectors.
                        For k = 1 To 3

                            g = VectorMatrix(k, i)
                            h = VectorMatrix(k, j)
                            VectorMatrix(k, i) = g - s * (h + g * tau)
                            VectorMatrix(k, j) = h + s * (g - h * tau)
                        Next k

                        NumIter = NumIter + 1

                    End If
                Next j

            Next i

            ' Folds the sweep's accumulated changes into b and resets z for the next sweep.
            For i = 1 To 3
                b(i) = b(i) + z(i)
                EignenValues(i) = b(i)
                z(i) = 0
            Next i

        Next iter

        ' Reached only after 50 full sweeps that left sm non-zero; the values already in
        ' EignenValues and VectorMatrix are the last estimates.
        IterError = 1

    End Sub
    ''' <summary>
    ''' Returns 0 for an empty string. Otherwise dots become commas and the String is converted to
    ''' Double implicitly under Option Strict Off, a conversion that follows the current culture's
    ''' decimal separator.
    ''' </summary>
    Function ConvDBL(ByRef v As String) As Double

        If VB.Len(v) = 0 Then
            ConvDBL = 0
            Exit Function
        End If
        ConvDBL = VB.Replace(v, ".", ",")
    End Function
    ''' <summary>
    ''' Value type marked Serializable that holds a mesh together with its triangulation, edge
    ''' graph, section and DXF data. Copying it copies the counts and colours but only the
    ''' references to its arrays and its Collection.
    ''' </summary>
    <Serializable()>
    Structure MemorySave
        Dim Model As Triangulator.cEnumModel ' Modello geometrico
        Dim GroupCount As Integer
        Dim Vert() As Coord3 'virtice punti
        Dim PointCount As Integer
        Dim Bx As Box3 ' BOX
        Dim Tr() As Triangolo ' triangoli
        Dim TriangleCount As Integer ' n tr
        Dim Tag As Object
        Dim EdgeColor As Integer
        Dim FillColor As Integer
        Dim LL() As linee
        Dim RR() As Rami
        Dim cc() As Catena
        Dim tri() As Coord3
        Dim Bez() As XY
        Dim Taglio As Double
        Dim Levels As Collection
        Dim iSez() As Coord3
        Dim nSez As Integer
        Dim LastErrorCode As Triangulator.cExitCodes
        Dim CurveMode As TriangleMesh.clCurveMode
        ' edgegraph
        Dim Edges() As rVor
        Dim EdgeCount As Integer
        'ELEMENTI DEL DXFFILE
        Dim grp() As attr_grp_type
        Dim ngrp As Integer

        Dim cProp() As attr_type
        Dim ncpr As Integer

        Dim Labels() As label_type
        Dim LabelCount As Integer

    End Structure
    ''' <summary>
    ''' Joins segments into one polyline, starting with m2(1) and repeatedly following the first
    ''' unused segment whose v1 matches the current segment's v2 within mZero. Segments are followed
    ''' only from v1 to v2, a reversed segment is never joined, and segments not reached from m2(1)
    ''' are left out. The caller's array is changed, because used segments get v2.x = BIG. Example:
    ''' (0,0)→(1,0) then (1,0)→(1,1) gives vertices (0,0), (1,0), (1,1).
    ''' </summary>
    Function LinesToPointList(ByRef m2() As rkMLine, ByRef n2 As Integer) As PointList
        Dim n As Integer
        Dim p1 As Coord3
        Dim p2 As Coord3
        Dim i As Integer
        Dim j As Integer
        Dim PL As PointList

        'prima linea del mline
        If n2 < 2 Then
            ' With fewer than two segments no chain is built, and Nothing is returned.
            LinesToPointList = Nothing
            Exit Function
        End If
        PL = New PointList
        PL.Model = Triangulator.cEnumModel.tdPolyLine

        j = 1
        Do
            n = 0
            p1 = m2(j).v1
            p2 = m2(j).v2
            ' Marking the current segment as used before the search keeps it, and every segment
            ' used earlier, from being chosen again, which is what ends the loop.
            m2(j).v2.x = BIG ' annullo la linea
            PL.AddVertex(p1.x, p1.y, p1.z, 0)

            ' Only the first matching segment in index order is taken, so at a branch point the
            ' lower index wins.
            For i = 1 To n2

                'TROVO IL PRIMO MLINE CHE HA IL VERTICE V1 IDENTICO A P2 E N non ancora visitato
                If m2(i).v2.x <> BIG Then
                    If ComparePoint(p2, m2(i).v1) Then
                        j = i
                        n = 1
                        Exit For
                    End If
                End If

            Next i
        Loop Until n = 0
        ' After the loop p2 is the end of the last segment in the chain, so the polyline ends
        ' there.
        PL.AddVertex(p2.x, p2.y, p2.z, 0)
        LinesToPointList = PL
    End Function

    ''' <summary>
    ''' Right-handed cross product, for example (1,0,0)×(0,1,0) = (0,0,1).
    ''' </summary>
    Function CrossProduct(ByVal A As Coord3, ByVal b As Coord3) As Coord3
        CrossProduct.x = A.y * b.z - A.z * b.y
        CrossProduct.y = A.z * b.x - A.x * b.z
        CrossProduct.z = A.x * b.y - A.y * b.x
    End Function

    Function DotProduct(ByRef A As Coord3, ByRef b As Coord3) As Double
        DotProduct = A.x * b.x + A.y * b.y + A.z * b.z
    End Function
    ''' <summary>
    ''' Compares each axis separately within mZero (a box test, not a distance). With CheckZ False
    ''' the z values are ignored.
    ''' </summary>
    Public Function Equal(ByRef p1 As Coord3, ByRef p2 As Coord3, Optional ByRef CheckZ As Boolean = True) As Boolean
        If CheckZ Then
            Equal = Math.Abs(p1.x - p2.x) < mZero And Math.Abs(p1.y - p2.y) < mZero And Math.Abs(p1.z - p2.z) < mZero
        Else
            Equal = Math.Abs(p1.x - p2.x) < mZero And Math.Abs(p1.y - p2.y) < mZero
        End If
    End Function


    ''' <summary>
    ''' Uses the .NET call, whose result ends with a directory separator.
    ''' </summary>
    Public Function GetTempDir() As String
        'restituisce il percorso della cartella di sistema temp
        GetTempDir = System.IO.Path.GetTempPath
    End Function

    ''' <summary>
    ''' A zero-length vector divides 0 by 0, which gives NaN components for Double rather than
    ''' raising an error.
    ''' </summary>
    Public Function Normalise(ByRef A As Coord3) As Coord3
        Dim TotDist As Double

        TotDist = Math.Sqrt(Math.Abs(A.x * A.x + A.y * A.y + A.z * A.z))
        Normalise.x = A.x / TotDist
        Normalise.y = A.y / TotDist
        Normalise.z = A.z / TotDist

    End Function

    Public Function GetFirstWord(ByRef strIn As String, ByRef strRest As String, ByRef chrDelimit As String) As String
        ' strIn is the string to operate on
        ' strRest (must be passed byref) is strIn minus the first word
        ' chrDelimit is what to stop a word at
        ' Returns the first word in strIn, and sets strRest equal to everything
        ' in strIn except for the first word. Words are delimited by chrDelimit.
        On Error GoTo E1
        ' chrDelimit should be one character: the rest starts one character past the delimiter's
        ' position. Example: "  abc, def " with "," returns "abc" and sets strRest to "def". If an
        ' error occurs, a message box is shown and an empty word is returned.
        Dim strTemp As String, lngPos As Integer

        strTemp = Trim(strIn)
        lngPos = InStr(strTemp, chrDelimit)
        If lngPos = 0 Then
            GetFirstWord = strTemp
            strRest = ""
        Else
            GetFirstWord = Left(strTemp, lngPos - 1)
            strRest = Trim(Mid(strTemp, lngPos + 1))
        End If

E0:
        Exit Function


E1:     MsgBox("Error: " & Err.Number & ". " & Err.Description, , "GetFirstWord")
        Resume E0
    End Function

    Function GetDBL(ByRef v As String) As Double

        ' Val reads only a leading number, always with '.' as the decimal point, and returns 0
        ' when the text doesn't start with a number.
        GetDBL = Val(VB.Compatibility.VB6.Format(v, "####################################.000000000000000000000000000000000000000000000000000000000"))
    End Function

    Function Encript(ByRef k As String) As String
        Dim kk As String
        Dim i As Integer
        For i = 1 To Len(k)
            kk = kk & VB.Chr(VB.Asc(Mid(k, i, 1)) - 20 ^ 20)
        Next
        Encript = kk
    End Function


    ''' <summary>
    ''' Splits a COLORREF (0x00BBGGRR). Example: Rg = 1056816 (0x102030) gives Blue 16, Green 32,
    ''' Red 48.
    ''' </summary>
    Sub GetRGB(ByRef Rg As Integer, ByRef Red As Integer, ByRef Green As Integer, ByRef Blue As Integer)

        Blue = Fix(Rg / 65536)
        Green = Fix((Rg - 65536 * Blue) / 256)
        Red = Fix(Rg - (Blue * 65536 + Green * 256))
    End Sub
    'se i due punti sono dentro tolleranza restituisce True
    Function ComparePoint(ByRef p1 As Coord3, ByRef p2 As Coord3) As Boolean

        ' Same per-axis box test as Equal with CheckZ True.
        ComparePoint = Math.Abs(p1.x - p2.x) < mZero And Math.Abs(p1.y - p2.y) < mZero And Math.Abs(p1.z - p2.z) < mZero
    End Function

    ''' <summary>
    ''' Ignores z. Because it tests with &gt;, a difference of exactly mZero still counts as equal
    ''' here.
    ''' </summary>
    Function ComparePoint2D(ByRef p1 As Coord3, ByRef p2 As Coord3) As Boolean

        If Math.Abs(p1.x - p2.x) > mZero Then
            ComparePoint2D = False
            Exit Function
        End If
        If Math.Abs(p1.y - p2.y) > mZero Then
            ComparePoint2D = False
            Exit Function
        End If
        ComparePoint2D = True
    End Function


    Function IsDemo() As Boolean

        IsDemo = False
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the sign of the 2D cross product u×v with u1 and u2 rounded to integers by CInt
    ''' first. Only values beyond ±250 are clamped to ±1; smaller products come back unchanged.
    ''' Example: u = (2,0), v = (0,3) gives 6, while u = (100,0), v = (0,5) gives 500, clamped to 1.
    ''' </summary>
    Function Orientation(ByRef u1 As Double, ByRef u2 As Double, ByRef v1 As Double, ByRef v2 As Double) As Integer

        Dim Ori As Integer
        Ori = CInt(u1) * v2 - CInt(u2) * v1

        If Ori < -250 Then
            Orientation = -1
        ElseIf Ori > 250 Then
            Orientation = 1
        Else
            Orientation = Ori
        End If

    End Function


    ''' <summary>
    ''' Tells which side of line v1–v2 the point p1 is on. Perpend2 builds the points 1 unit from v1
    ''' on each side, and the result is 1 when p1 is nearer the +1 point, −1 when nearer the −1
    ''' point, and 0 on a tie. Example: for (0,0)–(10,0) the points are (0,−1) and (0,1); p1 = (5,3)
    ''' is nearer (0,1), so the result is −1.
    ''' </summary>
    Public Function PointSide(ByRef v1 As Coord3, ByRef v2 As Coord3, ByRef p1 As Coord3) As Integer
        Dim p2, p3 As Coord3
        Dim d1, d2 As Double

        p2 = Perpend2(v1, v2, v1, 1)
        p3 = Perpend2(v1, v2, v1, -1)

        d1 = dist(p1.x, p1.y, p2.x, p2.y)
        d2 = dist(p1.x, p1.y, p3.x, p3.y)

        If d1 > d2 Then
            PointSide = -1
        ElseIf d1 < d2 Then
            PointSide = 1
        End If

    End Function
    ''' <summary>
    ''' Returns the angle at p1 between p1→p2 and p1→P3 in degrees, from 0 to 360. The interior
    ''' angle comes from the side lengths, and the reflex value is used when P3 lies clockwise of
    ''' p1→p2. The result is 0 for a degenerate triangle. p2 is passed ByRef, so the 0.01 nudge
    ''' below also changes the caller's point.
    ''' </summary>
    Function CAngolo(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3) As Single

        Dim calc As Single
        Dim ang As Single
        Dim pA, pB, pTmp As Coord3

        If p1.y = p2.y Then p2.y = p2.y + 0.01
        'tutti i lati
        Dim abSize, bcSize, caSize As Double
        abSize = dist(p1.x, p1.y, p2.x, p2.y)
        caSize = dist(p1.x, p1.y, P3.x, P3.y)
        bcSize = dist(P3.x, P3.y, p2.x, p2.y)
        ' calcolo Formula Di Erone'
        'Set to variables'
        Dim a, b, c As Double
        a = bcSize
        b = abSize
        c = caSize
        ' Coincident vertices would make the half-angle formula divide by zero, so the function
        ' returns 0 for them.
        If a = 0 Or b = 0 Or c = 0 Then
            Exit Function
        End If
        ' calcola semiperimetro

        Dim sPerim As Double
        sPerim = (a + b + c) * 0.5

        'Checks for invalid combinations'
        If sPerim < c Then Exit Function
        ' A half-perimeter smaller than a side means the lengths break the triangle inequality
        ' (possible through rounding), so 0 is returned.
        If sPerim < a Or sPerim < b Then Exit Function
        On Error Resume Next
        ' Half-angle form of Heron's formula: tan(A/2) = √((s−b)(s−c)/(s(s−a))), where a is the
        ' side opposite p1. The result is scaled to grads and turned into degrees by An360.
        ' Example: equal sides of 1 give s = 1.5, tan(A/2) = √(1/3), A = 60°.
        calc = 2 * Math.Atan((((sPerim - b) * (sPerim - c)) / sPerim / (sPerim - a)) ^ 0.5) * (200 / Pi)
        calc = An360(calc)
        If calc = 0 Then Exit Function

        ' pTmp becomes P3 relative to p1, rotated back by p1→p2's direction so that this direction
        ' lies along +x. P3 ending up below p1 then means the angle opens clockwise, so 360 − calc
        ' is returned.
        pA = p1
        pB = p2
        pTmp.x = p2.x
        pTmp.y = p1.y
        ang = CalcolaAngolo(pA, pB, pTmp)
        If ang <> 0 Then
            pTmp.x = P3.x - p1.x
            pTmp.y = P3.y - p1.y
            pTmp = Ruota(pTmp, -ang)
            pTmp.x = pTmp.x + p1.x
            pTmp.y = pTmp.y + p1.y
        End If
        If pTmp.y < pA.y Then calc = 360 - calc

        CAngolo = calc
        Exit Function
    End Function

    Function Min(ByVal v1 As Double, ByVal v2 As Double) As Double
        If v1 < v2 Then
            Return v1
        Else
            Return v2
        End If
    End Function

    Function Max(ByVal v1 As Double, ByVal v2 As Double) As Double
        If v1 > v2 Then
            Return v1
        Else
            Return v2
        End If
    End Function

    Function DoubleToCoord(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Coord3
        DoubleToCoord.x = x
        DoubleToCoord.y = y
        DoubleToCoord.z = z
    End Function


    ''' <summary>
    ''' Both tests use strict inequalities, so a Box2 that touches Box1's face from outside, or
    ''' shares a face while inside, is reported as 2 rather than 0 or 1.
    ''' </summary>
    Function Compare3DBoxes(ByRef Box1 As Box3, ByRef Box2 As Box3) As Short
        ' Compare3DBoxes = 0        Boxes are outside one another
        ' Compare3DBoxes = 1        Box2 is completely inside Box 1
        ' Compare3DBoxes = 2        Otherwise (Overlapping)

        If Box2.Max.x < Box1.Min.x Or Box2.Max.y < Box1.Min.y Or Box2.Max.z < Box1.Min.z Or _
            Box2.Min.x > Box1.Max.x Or Box2.Min.y > Box1.Max.y Or Box2.Min.z > Box1.Max.z Then
            '   the two boxes don't intersect
            Compare3DBoxes = 0

        ElseIf Box2.Max.x < Box1.Max.x And Box2.Max.y < Box1.Max.y And Box2.Max.z < Box1.Max.z And _
                Box2.Min.x > Box1.Min.x And Box2.Min.y > Box1.Min.y And Box2.Min.z > Box1.Min.z Then
            '   Box2 is compleletely inside Box1
            Compare3DBoxes = 1

        Else
            '   Boxes are not completely inside one another but do overlap
            Compare3DBoxes = 2
        End If

    End Function

    ''' <summary>
    ''' Same classification as Compare3DBoxes, with z ignored.
    ''' </summary>
    Function Compare2DBoxes(ByRef Box1 As Box3, ByRef Box2 As Box3) As Short
        ' Compare2DBoxes = 0        Boxes are outside one another
        ' Compare2DBoxes = 1        Box2 is completely inside Box 1
        ' Compare2DBoxes = 2        Otherwise (Overlapping)

        If Box2.Max.x < Box1.Min.x Or Box2.Max.y < Box1.Min.y Or _
            Box2.Min.x > Box1.Max.x Or Box2.Min.y > Box1.Max.y Then
            '   the two boxes don't intersect
            Compare2DBoxes = 0

        ElseIf Box2.Max.x < Box1.Max.x And Box2.Max.y < Box1.Max.y And _
                Box2.Min.x > Box1.Min.x And Box2.Min.y > Box1.Min.y Then
            '   Box2 is compleletely inside Box1
            Compare2DBoxes = 1

        Else
            '   Boxes are not completely inside one another but do overlap
            Compare2DBoxes = 2
        End If

    End Function

    ''' <summary>
    ''' True when the start points or the end points agree in x and y within mZero; one matching end
    ''' is enough, and reversed order is not checked. The Object result holds a boxed Boolean.
    ''' </summary>
    Function EqualSegment(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef S1 As Coord3, ByRef S2 As Coord3) As Object
        Dim dS1P1 As Double
        Dim dS1P2 As Double
        Dim dS2P1 As Double
        Dim dS2P2 As Double
        dS1P1 = Math.Abs(p1.x - S1.x)
        dS2P1 = Math.Abs(p1.y - S1.y)
        dS1P2 = Math.Abs(p2.x - S2.x)
        dS2P2 = Math.Abs(p2.y - S2.y)
        EqualSegment = (dS1P1 < mZero And dS2P1 < mZero) Or _
                       (dS1P2 < mZero And dS2P2 < mZero)

    End Function

    ''' <summary>
    ''' Offsets the polyline Vert(1..nv) sideways by OffDim·OffDir and writes nv vertices into v2,
    ''' which is re-dimensioned here. Each segment is shifted with Perpend2, and every inner vertex
    ''' becomes the intersection of the two shifted neighbouring segments. A closed polyline also
    ''' joins its first and last shifted segments. The z values are copied from Vert. The result is
    ''' False, with nothing written, when nv &lt; 2. OffDim is ByRef and is multiplied by OffDir in
    ''' place, so the caller's value changes sign when OffDir is −1.
    ''' </summary>
    Function OffsetLine(ByRef Vert() As Coord3, ByRef nv As Short, ByRef v2() As Coord3, ByRef OffDim As Double, ByRef OffDir As Short) As Boolean
        ' offset mlines

        Dim i1 As Short
        Dim i2 As Short
        Dim v1() As rkMLine


        If nv < 2 Then Exit Function

        Dim NewOffset() As Coord3
        Dim lineA1, lineA2, lineB1, lineB2 As Coord3
        Dim pInt As Coord3

        'Orient the offset dimension
        OffDim = OffDim * OffDir


        'Redim the MLine arrays
        ReDim v1(nv)
        ' v1 holds the shifted segment i in v1(i) (indexes 1..nv−1), and NewOffset(1..nv−2) holds
        ' the corners between shifted segments.
        ReDim v2(nv)
        ReDim NewOffset(nv - 2)


        'Calculate the perpendicular coord of each Mline segment
        For i1 = 1 To nv - 1
            ' Both ends of segment i move by the same perpendicular distance, so v1(i) stays
            ' parallel to the original segment.
            i2 = i1 + 1

            v1(i1).v1 = Perpend2(Vert(i1), Vert(i2), Vert(i1), OffDim)
            v1(i1).v2 = Perpend2(Vert(i1), Vert(i2), Vert(i2), OffDim)
        Next

        'Special case for MLines
        '   (where number of segments = 1)
        If nv = 2 Then
            ' A single segment has no corners to intersect, so its shifted copy is the result.
            v2(1) = v1(1).v1
            v2(2) = v1(1).v2
            v2(1).z = Vert(1).z
            v2(2).z = Vert(2).z
            OffsetLine = True
            Exit Function
        End If


        'Offset the remaining segments
        For i1 = 1 To nv - 2
            i2 = i1 + 1

            lineA1 = v1(i1).v1
            lineA2 = v1(i1).v2
            lineB1 = v1(i2).v1
            lineB2 = v1(i2).v2
            ' LINE_INTERSECTION returns True for parallel lines. In that case the end of the first
            ' offset segment is used as the corner point.
            If Not LINE_INTERSECTION(lineA1.x, lineA1.y, lineA2.x, lineA2.y, lineB1.x, lineB1.y, lineB2.x, lineB2.y, pInt.x, pInt.y) Then
                ' Corner i1 lies where shifted segment i1 meets shifted segment i1+1 and becomes
                ' output vertex i1+1.
                NewOffset(i1) = pInt
            Else
                NewOffset(i1) = lineA2
            End If

        Next

        'Add first and last vertices
        If Vert(1).x = Vert(nv).x And Vert(1).y = Vert(nv).y Then
            ' The polyline counts as closed only when its first and last vertices match exactly in
            ' x and y; the closing corner is then where the last shifted segment meets the first.
            lineA1 = v1(1).v1
            lineA2 = v1(1).v2
            lineB1 = v1(nv - 1).v1
            lineB2 = v1(nv - 1).v2
            LINE_INTERSECTION(lineA1.x, lineA1.y, lineA2.x, lineA2.y, _
                    lineB1.x, lineB1.y, lineB2.x, lineB2.y, pInt.x, pInt.y)
            v2(1) = pInt

            For i1 = 1 To nv - 2
                v2(i1 + 1) = NewOffset(i1)
            Next

            ' Repeating the first vertex keeps the output ring closed, as the input was.
            v2(nv) = v2(1)

        Else
            v2(1) = v1(1).v1
            For i1 = 1 To nv - 2
                v2(i1 + 1) = NewOffset(i1)
            Next
            v2(nv) = v1(nv - 1).v2
        End If

        ' Perpend2 and LINE_INTERSECTION produce only x and y, so each output vertex takes the z
        ' of the input vertex at the same index.
        For i1 = 1 To nv
            v2(i1).z = Vert(i1).z
        Next

        OffsetLine = True


    End Function

    ''' <summary>
    ''' Moves each vertex of the polygon va(1..nCount) a distance size along the bisector of its
    ''' corner, toward the inside, and writes the result back into va. Both directions along the
    ''' bisector are tried, and the one that Inside places inside or on the polygon is kept. A
    ''' vertex stays where it is when both or neither candidate qualifies. Because the inside
    ''' candidate is chosen, the sign of size does not set the direction. Example: for the square
    ''' (0,0),(10,0),(10,10),(0,10) with size 1, corner (10,0) moves to about (9.293,0.707).
    ''' </summary>
    Public Function ShrinkPoly(ByRef va() As Coord3, ByRef nCount As Integer, ByRef size As Double) As Boolean
        Dim j As Integer
        Dim elabEl As Integer
        Dim i1, i2, i3 As Integer
        Dim k As Integer
        Dim a, b As Double
        Dim P As Coord3
        Dim p3, p4 As Coord3
        Dim cp0, cp1, cp2 As Coord3
        Dim codeMin, codeMax As Short
        Dim pcount As Integer = nCount
        Dim vWork(pcount) As Coord3
        vWork = VB6.CopyArray(va)
        Dim ELAB(nCount) As Coord3
        Dim nIn As Integer = nCount
        Dim s1(pcount) As XY

        ' All work uses copies shifted by +100000 in x and y, and the shift is removed before the
        ' vertices are written back, so the caller sees no change of coordinates.
        For i1 = 1 To pcount
            vWork(i1).x = vWork(i1).x + 100000
            vWork(i1).y = vWork(i1).y + 100000
        Next

        For i1 = 1 To pcount
            s1(i1).X = vWork(i1).x
            s1(i1).Y = vWork(i1).y
        Next

        ' Inside needs a closed ring. A ring that is already closed drops its repeated last vertex
        ' from the vertex loop, and an open one gets s1(1) appended as the closing point.
        If Equal(vWork(1), vWork(pcount)) Then
            pcount = pcount - 1
        Else
            nIn = pcount + 1
            ReDim Preserve s1(nIn)
            s1(nIn) = s1(1)
        End If

        ' For step k the corner is vertex k+1 (p4), with p3 before it and P after it; the indexes
        ' wrap so the last corners use the first vertices.
        For k = 1 To pcount

            elabEl = k
            i1 = k
            i2 = k + 1
            i3 = k + 2
            If i2 > pcount Then i2 = i2 - pcount
            If i3 > pcount Then i3 = i3 - pcount
            p3 = vWork(i1)
            p4 = vWork(i2)
            P = vWork(i3)
            a = cdist(p3, p4)
            b = cdist(P, p4)
            ' A point on the longer arm at the shorter arm's length is taken, and its midpoint
            ' with the end of the shorter arm lies on the corner's bisector, because the two arms
            ' from p4 then have equal length.
            If a < b Then

                cp0 = ResizeLine(p4, P, a, 0)
                cp0 = MidLine(p3, cp0)

                ' When the midpoint falls on p4 the corner is straight, so there is no bisector,
                ' and the candidates are taken perpendicular to p3–p4 instead.
                If cdist(p4, cp0) > mZero Then

                    cp2 = ResizeLine(p4, cp0, size, 0)
                    cp1 = ResizeLine(p4, cp0, -size, 0)

                Else
                    cp2 = Perpend2(p3, p4, p4, size)
                    cp1 = Perpend2(p3, p4, p4, -size)
                End If

            Else

                cp0 = ResizeLine(p4, p3, b, 0)
                cp0 = MidLine(P, cp0)
                If cdist(p4, cp0) > mZero Then

                    cp2 = ResizeLine(p4, cp0, size, 0)
                    cp1 = ResizeLine(p4, cp0, -size, 0)
                Else
                    cp2 = Perpend2(p3, p4, p4, size)
                    cp1 = Perpend2(p3, p4, p4, -size)

                End If

            End If
            ' Inside codes greater than 1 mean on a vertex, on a side or inside; codes 0 and 1
            ' mean unusable or outside.
            Inside(s1, nIn, cp2.x, cp2.y, codeMin)
            Inside(s1, nIn, cp1.x, cp1.y, codeMax)

            ' Both candidates inside happens when the polygon is narrower than 2·size across the
            ' corner; neither inside happens when size overshoots. Either way the vertex is kept.
            If codeMin > 1 And codeMax > 1 Then
                ELAB(elabEl) = p4
                Continue For
            End If

            If codeMin < 2 And codeMax < 2 Then
                ELAB(elabEl) = p4
                Continue For
            End If

            ' Only the inside candidate is taken, and z stays that of the original vertex because
            ' ResizeLine and Perpend2 produce only x and y.
            If codeMin > 1 Then
                ELAB(elabEl) = cp2
                ELAB(elabEl).z = p4.z
            ElseIf codeMax > 1 Then
                ELAB(elabEl) = cp1
                ELAB(elabEl).z = p4.z
            End If

        Next

        For k = 1 To pcount
            ELAB(k).x = ELAB(k).x - 100000
            ELAB(k).y = ELAB(k).y - 100000
        Next


        ' ELAB(k) belongs to vertex k+1, so the results are rotated back by one: va(1) takes
        ' ELAB(pcount), va(2) takes ELAB(1), and so on.
        j = pcount
        For k = 1 To pcount
            va(k) = ELAB(j)
            j = j + 1
            If j > pcount Then j = 1
        Next

        ' For a ring whose input was closed, the repeated last vertex is set again to the new
        ' first vertex.
        If pcount < nCount Then va(nCount) = va(1)
        ShrinkPoly = True

    End Function

    ''' <summary>
    ''' Returns the point at distance Dis from P3, measured perpendicular to line p1–p2 (z is left
    ''' 0). A near-vertical line moves x by +Dis, and a near-horizontal line moves y by −Dis. Any
    ''' other line is rotated to horizontal, y is moved by −Dis, and the point is rotated back.
    ''' Example: line (0,0)–(10,0), P3 = (5,0), Dis = 2 gives (5,−2).
    ''' </summary>
    Public Function Perpend2(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3, ByRef Dis As Double) As Coord3
        'ritornano 2 v1 punto creato esternamente alla linea
        ' in modo accurato gestendo il caso delle linee parallele agli assi X e y
        'mZero= misura minima per considerare linea verticale orizzontale
        'coordinate dovuti alla rotazione:   x1 = (cos ß * x - sin ß * y)
        '                                    y1 = (cos ß * y - sin ß * x)    ß = angolo antiorario
        '                                    x2 = (cos -ß* x1 - sin -ß* y2)  -ß= angolo orario
        '                                    y2 = (cos -ß* y1 - sin -ß* x2)
        ' ruota la linea di un angolo che diventa orizzontale a p1=p2, gioca sulle y-
        Dim p0, p1t, p2t As Coord3
        Dim a As Single
        Dim v1, v2 As Double
        ' mZero decides when a line counts as axis-parallel, which keeps the angle code below away
        ' from nearly degenerate triangles.
        If Math.Abs(p1.x - p2.x) < mZero Then
            p0.x = P3.x + Dis
            p0.y = P3.y
            Perpend2 = p0
        ElseIf Math.Abs(p1.y - p2.y) < mZero Then
            p0.x = P3.x
            p0.y = P3.y - Dis
            Perpend2 = p0
        Else

            ' Ruota turns about the origin, so points move into a frame whose origin is the
            ' lower-left corner of the segment's box, and back again afterwards.
            v1 = Min(p1.x, p2.x)
            v2 = Min(p1.y, p2.y)
            p1t.x = p1.x - v1
            p1t.y = p1.y - v2
            p2t.x = p2.x - v1
            p2t.y = p2.y - v2
            p0.x = p2t.x
            p0.y = p1t.y
            ' a is the direction of p1→p2 in degrees: CalcolaAngolo is given the third point
            ' (p2.x, p1.y), which makes a right triangle with a horizontal leg.
            a = CalcolaAngolo(p1t, p2t, p0)
            p0.x = P3.x - v1
            p0.y = P3.y - v2
            p0 = Ruota(p0, -a)
            p0.x = p0.x
            ' After rotating by −a the line is horizontal, so the sideways shift is purely in y.
            p0.y = p0.y - Dis
            p0 = Ruota(p0, a)
            p0.x = p0.x + v1
            p0.y = p0.y + v2
            Perpend2 = p0
        End If
    End Function
    ''' <summary>
    ''' Rotates x and y counterclockwise about the origin by Angolo degrees. The returned z is 0
    ''' unless Angolo is 0, when P comes back unchanged with its z. Example: (1,0) rotated by 90
    ''' gives about (0,1).
    ''' </summary>
    Public Function Ruota(ByRef P As Coord3, ByRef Angolo As Single) As Coord3
        Dim x1 As Double
        Dim y1 As Double
        Dim cosA, seno As Double

        If Angolo = 0 Then
            Ruota = P
            Exit Function
        End If
        seno = Math.Sin(Rad(Angolo))
        cosA = Math.Cos(Rad(Angolo))
        x1 = cosA * P.x - seno * P.y
        y1 = seno * P.x + cosA * P.y

        Ruota.x = x1
        Ruota.y = y1

    End Function


    Public Function PntOnLine(ByRef Px As Double, ByRef Py As Double, ByRef QX As Double, ByRef QY As Double, ByRef tx As Double, ByRef ty As Double) As Short
        ' Returns 0 when point outside of the line
        ' Returns 1 when point is "on the line" - EXCLUDING end points
        ' Returns 2 when point is one of the end points
        ' Returns 3 when point is "on the line" - INCLUDING end points

        If Math.Abs((QY - Py) * (tx - Px) - (ty - Py) * (QX - Px)) < Max(Math.Abs(QX - Px), Math.Abs(QY - Py)) Then

            ' The point counts as on the line when its distance from line P–Q is below the larger
            ' coordinate span divided by the length, that is between about 0.71 and 1 unit, not
            ' mZero. The result is 0 when none of the branches below applies.
            If (QX < Px And Px < tx) Or (QY < Py And Py < ty) Then
                'P is "on line" but excluding end-points
                PntOnLine = 1

            ElseIf (tx < Px And Px < QX) Or (ty < Py And Py < QY) Then
                'P is "on line" but excluding end-points
                PntOnLine = 1

            ElseIf (Px < QX And QX < tx) Or (Py < QY And QY < ty) Then
                'P coincides with one of the end-points
                PntOnLine = 3

            ElseIf (tx < QX And QX < Px) Or (ty < QY And QY < Py) Then
                'P coincides with one of the end-points
                PntOnLine = 3

            ElseIf LINE_DISTANCE(tx, ty, Px, Py, QX, QY) < mZero Then
                'P coincides with one of the end-points
                PntOnLine = 2

            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from P3 onto the infinite line p1–p2, with z left 0.
    ''' Only exact equality selects the vertical and horizontal branches. Any other line is handled
    ''' in a frame where p1 is the origin and the line is horizontal, so dropping y to 0 gives the
    ''' foot. Example: line (0,0)–(10,10) with P3 = (10,0) gives (5,5).
    ''' </summary>
    Public Function Perpend3(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3) As Coord3
        'ritornano 2 v1 punto creato esternamente alla linea
        ' se p3 = p1 oppure = p2 allora la funzione restituisce p1
        Dim a As Single
        Dim v1, v2 As Double
        Dim p0, p1t, p2t As Coord3
        If p1.x = p2.x Then
            p0.x = p1.x
            p0.y = P3.y
            Perpend3 = p0
        ElseIf p1.y = p2.y Then
            p0.x = P3.x
            p0.y = p1.y
            Perpend3 = p0
        Else
            v1 = p1.x
            v2 = p1.y
            p1t.x = p1.x - v1
            p1t.y = p1.y - v2
            p2t.x = p2.x - v1
            p2t.y = p2.y - v2
            p0.x = p2t.x
            p0.y = p1t.y
            a = CalcolaAngolo(p1t, p2t, p0)
            ' se P3 = p1 oppure =p2 allora la funzione restituisce p1'
            p0.x = P3.x - v1
            p0.y = P3.y - v2
            p0 = Ruota(p0, -a)
            p0.x = p0.x
            p0.y = 0
            p0 = Ruota(p0, a)
            p0.x = p0.x + v1
            p0.y = p0.y + v2
            Perpend3 = p0
        End If
    End Function

    ''' <summary>
    ''' Distance to the infinite line, not the segment. When x1 = x2 it is the horizontal distance,
    ''' and that includes the case of a single point. Example: line (0,0)–(4,3) and point (0,5) give
    ''' |−20|/5 = 4.
    ''' </summary>
    Public Function LINE_DISTANCE(ByRef Px As Double, ByRef Py As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double
        ' Returns the distance of point p(px,py) to line l(x1, y1, x2, y2)
        Dim L As Double
        Dim m As Double

        If x1 = x2 Then
            LINE_DISTANCE = Math.Abs(x1 - Px)
        ElseIf y1 = y2 Then
            LINE_DISTANCE = Math.Abs(y1 - Py)
        Else
            ' Slope: m = k / L
            L = (x2 - x1)
            m = (y2 - y1)
            LINE_DISTANCE = Math.Abs(m * Px - L * Py + x2 * y1 - x1 * y2) / Math.Sqrt(L * L + m * m)
        End If

    End Function

    'CeX centroide del piano
    Public Function RotatePlane(ByRef v() As Coord3, ByRef nv As Integer, ByRef CeX As Coord3, ByRef CeY As Coord3, ByRef RetAX As Single, ByRef RetAY As Single) As Double
        'Questa funzione raddrizza un piano ruotandolo attorno agli assi
        ' Restituisce 0 quando il piano non ha profondita
        Dim p As Coord3
        ' Rotates the polygon v in place, about its box centre, so that its plane becomes
        ' horizontal, and returns the z span that is left. The first stage scans a horizontal line
        ' through the centre to find the tilt in the x–z plane, and the second scans a vertical
        ' line to find the tilt in the y–z plane. The angles come back in RetAY and RetAX, and the
        ' box centres after each stage in CeY and CeX. The result is 0 when the polygon is already
        ' flat, and −1 for fewer than 3 vertices, a zero x span, or a scan line that crosses fewer
        ' than two edges.
        Dim pOrig As Coord3
        Dim azx As Single, azy As Single
        Dim B As Box3
        Dim pQ1 As Coord3, pQ2 As Coord3
        Dim piano As Coord3
        Dim xmin As Coord3, xmax As Coord3
        Dim Lef() As Coord3
        Dim nLef As Short
        Dim iv1 As Short
        Dim iv2 As Integer
        Dim x5 As Double, y5 As Double, z5 As Double
        CeX.x = 0
        CeX.y = 0
        CeX.z = 0
        CeY.x = 0
        CeY.y = 0
        CeY.z = 0
        RetAX = 0
        RetAY = 0
        If nv < 3 Then
            RotatePlane = -1
            Exit Function
        End If
        piano = m_GetPlane(v, nv)
        B = m_GetBox(v, nv, p)
        If Math.Abs(B.Max.z - B.Min.z) < mZero Then
            RotatePlane = 0
            Exit Function
        End If

        If Math.Abs(B.Max.y - B.Min.y) > mZero Then

            If Math.Abs(B.Max.x - B.Min.x) > mZero Then

                pQ1.y = p.y               'y= valore CENTROIDE del poligono
                pQ1.x = -BIG               'x= -BIG   pQ1 -BIG,case.y verso sinistra
                pQ2.y = p.y               'y= valore CENTROIDE del poligono
                pQ2.x = BIG                'x= BIG    pQ2 BIG,case.y verso destra
                Erase Lef
                nLef = 0
                ' Each polygon edge, including the closing edge from the last vertex to the first,
                ' that crosses the scan line adds one point, whose z comes from the plane equation
                ' with normal piano through Div, so a normal with no z part gives 0.
                For iv1 = 1 To nv
                    iv2 = iv1 + 1
                    If iv2 > nv Then iv2 = 1

                    'Is there a line crossing?

                    If SEGMENT_INTERSECT(v(iv1).x, v(iv1).y, v(iv2).x, v(iv2).y, pQ1.x, pQ1.y, pQ2.x, pQ2.y) Then

                        'Find the intersection
                        LINE_INTERSECTION(v(iv1).x, v(iv1).y, v(iv2).x, v(iv2).y, pQ1.x, pQ1.y, pQ2.x, pQ2.y, x5, y5)

                        'Perpendicular criteria
                        z5 = Div(pOrig.z - (piano.x * (x5 - pOrig.x) + piano.y * (y5 - pOrig.y)), piano.z)

                        'Store list of intersection points
                        nLef = nLef + 1
                        ReDim Preserve Lef(nLef)
                        Lef(nLef).x = x5
                        Lef(nLef).y = y5
                        Lef(nLef).z = z5

                    End If
                Next

                ' The leftmost and rightmost crossings become Lef(1) and Lef(2). Their slope in
                ' the x–z plane gives the tilt, measured by cAngle2 clockwise from +x and negated
                ' by 360 − angle.
                If nLef >= 2 Then
                    xmin.x = BIG
                    xmax.x = -BIG

                    For iv1 = 1 To nLef
                        If Lef(iv1).x < xmin.x Then xmin = Lef(iv1)
                        If Lef(iv1).x > xmax.x Then xmax = Lef(iv1)
                    Next

                    ' Two crossings that coincide mean the scan line only touched the polygon, so
                    ' a 90° tilt is assumed.
                    Lef(1) = xmin
                    Lef(2) = xmax
                    If Math.Abs(Lef(1).x - Lef(2).x) < mZero And Math.Abs(Lef(1).y - Lef(2).y) < mZero Then
                        azx = 90 : GoTo Gel
                    End If
                    If Math.Abs(Lef(1).z - Lef(2).z) > 0 Then
                        azx = 360 - cAngle2(Lef(1).x, Lef(1).z, Lef(2).x, Lef(2).z)
                    End If

                Else
                    MsgBox("Error rotating plane (Function RotatePlane)")
                    RotatePlane = -1
                    Exit Function
                End If
            Else
                'line vertical no azz x
                azx = 90
            End If
' azx is passed in Rotate's second slot, which turns about the Y axis; azy, still 0 in this stage,
' goes in the first slot, for the X axis.
Gel:
            RetAY = azx
            ' With no tilt found, the vertices are left alone.
            If azx = 0 And azy = 0 Then GoTo Gel1
            For idx As Integer = 1 To nv
                'centro al 0 poligono e lo ruoto
                v(idx).x = v(idx).x - p.x
                v(idx).y = v(idx).y - p.y
                v(idx).z = v(idx).z - p.z
                v(idx) = Rotate(v(idx), azy, azx, 0)
                v(idx).x = v(idx).x + p.x
                v(idx).y = v(idx).y + p.y
                v(idx).z = v(idx).z + p.z
            Next
        End If


        'Rotate the polygon in the Y plane so that it is
        'parallel to the x-axis (Rotation in the Y axis)

Gel1:
        ' The second stage works on the polygon as the first stage left it, so the normal and box
        ' are computed again.
        azx = 0
        azy = 0
        piano = m_GetPlane(v, nv)
        B = m_GetBox(v, nv, p)
        CeY = p
        ' A zero x span leaves no way to place the vertical scan line, so the function gives up
        ' with −1.
        If Math.Abs(B.Max.x - B.Min.x) < mZero Then
            RotatePlane = -1
            Exit Function
        End If
        If Math.Abs(B.Max.z - B.Min.z) < mZero Then
            RotatePlane = 0
            Exit Function
        End If

        ' A zero y span means an edge-on polygon, so a 90° tilt is assumed.
        If Math.Abs(B.Max.y - B.Min.y) < mZero Then
            azy = 90
        Else
            pQ1.x = p.x
            pQ1.y = -BIG
            pQ2.x = p.x
            pQ2.y = BIG
            Erase Lef
            nLef = 0
            For iv1 = 1 To nv
                iv2 = iv1 + 1
                If iv2 > nv Then iv2 = 1

                'Is there a line crossing?

                If SEGMENT_INTERSECT(v(iv1).x, v(iv1).y, v(iv2).x, v(iv2).y, pQ1.x, pQ1.y, pQ2.x, pQ2.y) Then

                    'Find the intersection
                    LINE_INTERSECTION(v(iv1).x, v(iv1).y, v(iv2).x, v(iv2).y, pQ1.x, pQ1.y, pQ2.x, pQ2.y, x5, y5)


                    'perpendicular criteria
                    z5 = Div(pOrig.z - (piano.x * (x5 - pOrig.x) + piano.y * (y5 - pOrig.y)), piano.z)

                    'Store list of intersection points
                    nLef = nLef + 1
                    ReDim Preserve Lef(nLef)
                    Lef(nLef).x = x5
                    Lef(nLef).y = y5
                    Lef(nLef).z = z5
                End If
            Next


            If nLef >= 2 Then
                xmin.y = BIG
                xmax.y = -BIG
                For iv1 = 1 To nLef
                    If Lef(iv1).y < xmin.y Then xmin = Lef(iv1)
                    If Lef(iv1).y > xmax.y Then xmax = Lef(iv1)
                Next

                Lef(1) = xmin
                Lef(2) = xmax

                If Math.Abs(Lef(1).x - Lef(2).x) < mZero And Math.Abs(Lef(1).y - Lef(2).y) < mZero Then
                    azy = 90
                ElseIf Math.Abs(Lef(1).z - Lef(2).z) > 0 Then
                    ' The lowest and highest crossings in y give the tilt in the y–z plane. It is
                    ' not negated here, unlike the first stage.
                    azy = cAngle2(Lef(1).y, Lef(1).z, Lef(2).y, Lef(2).z)
                End If
            Else
                MsgBox("Error rotating plane (Function RotatePlane)")
                RotatePlane = -1
                Exit Function
            End If
        End If
        ' Only azy can be non-zero in this stage, so the rotation below turns about the X axis
        ' alone.
        RetAX = azy
        If azx = 0 And azy = 0 Then GoTo Gel3
        For idx As Integer = 1 To nv
            'centro al 0 poligono e lo ruoto
            v(idx).x = v(idx).x - p.x
            v(idx).y = v(idx).y - p.y
            v(idx).z = v(idx).z - p.z
            v(idx) = Rotate(v(idx), azy, azx, 0)
            v(idx).x = v(idx).x + p.x
            v(idx).y = v(idx).y + p.y
            v(idx).z = v(idx).z + p.z
        Next
Gel3:
        ' What the z span has become after both rotations shows how far the polygon is from flat;
        ' the box centre is returned in CeX.
        piano = m_GetPlane(v, nv)
        B = m_GetBox(v, nv, p)
        CeX = p
        RotatePlane = Math.Abs(B.Max.z - B.Min.z)
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the normal (p2−p3)×(p1−p3) of the plane through the first three vertices, not
    ''' normalised. It is the zero vector when those three are collinear.
    ''' </summary>
    Private Function m_GetPlane(ByVal v() As Coord3, ByVal nv As Integer) As Coord3
        Dim p1 As Coord3
        Dim p2 As Coord3
        Dim p3 As Coord3
        Dim b As Coord3

        p1 = v(1)
        p2 = v(2)
        p3 = v(3)
        b.x = (p2.y - p3.y) * (p1.z - p3.z) - (p2.z - p3.z) * (p1.y - p3.y)
        b.y = (p2.z - p3.z) * (p1.x - p3.x) - (p2.x - p3.x) * (p1.z - p3.z)
        b.z = (p2.x - p3.x) * (p1.y - p3.y) - (p2.y - p3.y) * (p1.x - p3.x)

        m_GetPlane = b
    End Function

    ''' <summary>
    ''' Returns the bounding box of v(1..nv), and its centre in C3, which is the middle of the box,
    ''' not the average of the vertices.
    ''' </summary>
    Private Function m_GetBox(ByVal v() As Coord3, ByVal nv As Integer, ByRef C3 As Coord3) As Box3
        Dim i As Integer
        m_GetBox = InitBox3D()
        For i = 1 To nv
            AssignBox3D(m_GetBox, v(i))
        Next
        C3.x = m_GetBox.Min.x + (m_GetBox.Max.x - m_GetBox.Min.x) * 0.5
        C3.y = m_GetBox.Min.y + (m_GetBox.Max.y - m_GetBox.Min.y) * 0.5
        C3.z = m_GetBox.Min.z + (m_GetBox.Max.z - m_GetBox.Min.z) * 0.5
    End Function


    ''' <summary>
    ''' Returns 0 when b is 0, so Div(5, 0) = 0, without an exception.
    ''' </summary>
    Function Div(ByRef A As Double, ByRef b As Double) As Double
        If b <> 0 Then
            Div = A / b
        End If

    End Function

    '@
    '   Returns the angle between the X axis and the line described by
    ' (xOne, yOne, X, Y).
    '%
    Function cAngle2(ByVal xOne As Double, ByVal yOne As Double, ByVal X As Double, ByVal Y As Double) As Double
        ' Returns the direction of the line in degrees, measured clockwise from +x and kept in
        ' [0,360). Examples, as (dx,dy): (1,0) gives 0, (0,−1) gives 90, (−1,0) gives 180, (0,1)
        ' gives 270. Coincident points return 0.
        If xOne = X And Y = yOne Then
            Exit Function
        End If
        X = X - xOne
        Y = Y - yOne

        Dim dem As Double
        Dim At As Double
        ' dem is dx divided by the length, and atan(d/√(1−d²)) is its arcsine; dem = ±1 is handled
        ' apart because it would divide by zero.
        dem = X / Math.Sqrt(Y ^ 2 + X ^ 2)
        If Math.Abs(dem) = 1 Then
            At = 90 * dem
        Else
            At = Math.Atan(dem / Math.Sqrt(-dem * dem + 1)) * (180 / Pi)
        End If

        If Y < 0 Then
            At = 90 - At + 90
        ElseIf X < 0 Then
            At += 360
        End If

        At -= 90

        If At < 0 Then At += 360
        cAngle2 = At

    End Function

    '@
    '   Rotates point P by the angles x1, y1, z1 around the X, Y and Z axes.
    '%
    Function Rotate(ByRef P As Coord3, ByRef x1 As Single, ByRef y1 As Single, ByRef z1 As Single) As Coord3
        ' Turns about X, then Y, then Z, by angles in degrees, each applied to the result of the
        ' one before; an angle of 0 skips its step. The temporaries a and tmp are Single, so each
        ' step rounds to single precision.
        Dim sa, ca As Double

        Dim out As Coord3
        Dim a, tmp As Single

        out = P
        If x1 <> 0 Then
            sa = Math.Sin(Rad(x1))
            ca = Math.Cos(Rad(x1))
            a = ca * out.y - sa * out.z
            tmp = sa * out.y + ca * out.z
            out.y = a
            out.z = tmp
        End If
        If y1 <> 0 Then
            sa = Math.Sin(Rad(y1))
            ca = Math.Cos(Rad(y1))
            a = ca * out.z - sa * out.x
            tmp = sa * out.z + ca * out.x
            out.z = a
            out.x = tmp
        End If
        If z1 <> 0 Then
            sa = Math.Sin(Rad(z1))
            ca = Math.Cos(Rad(z1))
            a = ca * out.x - sa * out.y
            tmp = sa * out.x + ca * out.y
            out.x = a
            out.y = tmp
        End If
        Rotate = out
    End Function


    ''' <summary>
    ''' The result is Single, so radian values keep only about seven significant digits.
    ''' </summary>
    Function Rad(ByRef Angle As Single) As Single
        Rad = (Angle * Pi) / 180
    End Function


    ''' <summary>
    ''' Returns the direction of p1→p2 in degrees, counterclockwise from +x, from 0 to 360. Callers
    ''' pass P3 = (p2.x, p1.y), so the angle at p1 found from the side lengths is the slope angle;
    ''' the quadrant checks below then turn it into a full-circle direction. Examples from p1 =
    ''' (0,0): p2 = (1,1) gives 45, (−1,1) gives 135, (1,−1) gives 315.
    ''' </summary>
    Function CalcolaAngolo(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3) As Single
        '    p2
        '    / \ ------
        '  02/ 01\    |
        'p1-/    \-p3 |
        '  /      \----
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim x3 As Double
        Dim d1021, d1023, d3021, semi_peri As Double
        Dim An As Single


        x1 = p1.x
        y1 = p1.y
        x2 = p2.x
        y2 = p2.y
        d1021 = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
        x2 = P3.x
        y2 = P3.y

        d1023 = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)

        x1 = p2.x
        y1 = p2.y
        d3021 = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
        x2 = d1023
        y2 = d1021
        x3 = d3021
        ' The side lengths name the angle at p1 (opposite the side p2–P3); a zero side skips the
        ' formula and leaves An at 0 for the axis cases below.
        If Not (x2 = 0 Or y2 = 0 Or x3 = 0) Then
            semi_peri = (x2 + y2 + x3) * 0.5
            If semi_peri < x3 Then GoTo EG
            If semi_peri < x2 Or semi_peri < y2 Then GoTo EG

            On Error Resume Next
            'Angolo opposto a X3
            An = 2 * Math.Atan(((semi_peri - y2) * (semi_peri - x2) / semi_peri / (semi_peri - x3)) ^ 0.5) * (200 / Pi)
            An = An360(An)
        End If

        'angolo orario
        x1 = p1.x
        ' Exact axis alignment replaces the formula's value with 0, 90, 180 or 270. Otherwise the
        ' first-quadrant angle is reflected according to where p2 lies relative to p1.
        y1 = p1.y
        x2 = p2.x
        y2 = p2.y
        If x1 = x2 Then
            If y1 > y2 Then
                An = 270
            ElseIf y1 < y2 Then
                An = 90
            End If
        ElseIf y1 = y2 Then
            If x1 > x2 Then
                An = 180
            ElseIf x1 < x2 Then
                An = 0
            End If
        Else
            If x1 > x2 And y1 < y2 Then
                An = 90 - An + 90
            ElseIf x1 > x2 And y1 > y2 Then
                An = An + 180
            ElseIf x1 < x2 And y1 > y2 Then
                An = 90 - An + 270
            End If
        End If
        CalcolaAngolo = An

        Exit Function
EG:
        CalcolaAngolo = 0
    End Function
    ''' <summary>
    ''' Returns the unit normal of (p2−p1)×(p3−p1), so a triangle that runs counterclockwise seen
    ''' from +z gets nz &gt; 0. Example: (0,0,0),(1,0,0),(0,1,0) gives (0,0,1). A degenerate
    ''' triangle gives (0,0,0), because Div returns 0 for zero length.
    ''' </summary>
    Sub TriangleNormal(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef nx As Double, ByRef ny As Double, ByRef nz As Double)

        Dim a, b, c As Double
        Dim d, e, f As Double
        Dim nx2, ny2, nz2, s As Double

        a = x2 - x1
        d = x3 - x1
        b = y2 - y1
        e = y3 - y1
        c = z2 - z1
        f = z3 - z1

        'A third vector, the cross product of the previous two, is normal to the perhaps slanted plane containing the first two
        'The formula for the cross product is
        'a x b = (a2b3 - a3b2, a3b1 - a1b3, a1b2 - a2b1)

        nx2 = b * f - c * e
        ny2 = c * d - a * f
        nz2 = a * e - b * d

        'Then finally the result is normalised
        s = Div(1, Math.Sqrt(nx2 * nx2 + ny2 * ny2 + nz2 * nz2))

        nx = nx2 * s
        ny = ny2 * s
        nz = nz2 * s

    End Sub

    Function ColorBrightNessColor(ByVal C As Color, ByRef value As Integer) As Color
        ' ColorBrightNess returns an RGB() COLORREF, the same byte order that FromWin32 expects,
        ' so this round trip keeps red and blue in place; the alpha is lost.
        Return ColorTranslator.FromWin32(ColorBrightNess(ColorTranslator.ToWin32(C), value))
    End Function
    Function ColorBrightNess(ByVal C As Color, ByRef value As Integer) As Integer
        Return ColorBrightNess(ColorTranslator.ToWin32(C), value)
    End Function
    ''' <summary>
    ''' value is clamped to −100..100 in place, and the caller's variable changes because it is
    ''' ByRef. Each channel moves by 255·value/100, rounded, and is then clamped to 0..255. Example:
    ''' value 20 adds 51, so (100,200,230) becomes (151,251,255).
    ''' </summary>
    Function ColorBrightNess(ByVal C As Integer, ByRef value As Integer) As Integer
        'specifica un valore di illuminazione da -100 a 100
        If value < -100 Then value = -100
        If value > 100 Then value = 100
        Dim rr As Color = ColorTranslator.FromWin32(C)
        Dim r, g, b As Integer
        Dim j As Integer = 255 * value / 100
        r = rr.R + j
        g = rr.G + j
        b = rr.B + j
        If r < 0 Then r = 0
        If r > 255 Then r = 255
        If g < 0 Then g = 0
        If g > 255 Then g = 255
        If b < 0 Then b = 0
        If b > 255 Then b = 255
        Return RGB(r, g, b)
    End Function

    ''' <summary>
    ''' Waits while pumping messages, so event handlers, including re-entrant calls into this
    ''' code, can run during the wait.
    ''' </summary>
    Sub Wait(ByRef secs As Double)

        Dim sw As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()

        ' Polls every millisecond or so until the stopwatch passes secs; zero or negative secs
        ' returns at once.
        Do While sw.Elapsed.TotalSeconds < secs

            Application.DoEvents()
            System.Threading.Thread.Sleep(1)
        Loop
    End Sub
    ''' <summary>
    ''' Closes the ENTITIES section that WriteDXFHeader leaves open, then writes the EOF marker, so
    ''' it has to come after all entities. hF is the file number used by PrintLine.
    ''' </summary>
    Public Sub AddEOFToDXF(ByRef hF As Integer)
        PrintLine(hF, "  0")
        PrintLine(hF, "ENDSEC")
        PrintLine(hF, "  0")
        PrintLine(hF, "EOF")
    End Sub

    'Premuta al tasto <esc> restituisce vero
    Function EscKey() As Boolean
        ' The high bit (&H8000) is set while the key is down at the moment of the call.
        ' No user32 outside Windows (Mono): the key reads as up.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return False
        EscKey = (GetAsyncKeyState(Keys.Escape) And &H8000) <> 0
    End Function


    ''' <summary>
    ''' Fills bn(0..npi_1) with the B-spline basis functions of order k at parameter ut, for npi_1+1
    ''' control points. The knot vector is clamped and uniform: k zeros, then 1, 2, and so on, then
    ''' npi_1−k+2 repeated. Example: npi_1 = 4, k = 3 gives knots 0,0,0,1,2,3,3,3,3, so ut runs from
    ''' 0 to 3.
    ''' </summary>
    Private Sub B_Basis(ByVal npi_1 As Integer, ByVal ut As Double, ByVal k As Integer, ByRef bn() As Double)

        ReDim bn(npi_1 + 1)
        Dim i As Integer
        Dim h As Integer
        Dim ou As Double
        Dim OD As Double
        Dim g As Double
        Dim g1 As Double
        Dim ou1 As Double
        Dim d1 As Double
        Dim N(npi_1 + 1) As Object
        Dim u(npi_1 + k + 1) As Object
        For i = 0 To npi_1 + k + 1
            If i < k Then
                u(i) = 0.0#
            End If

            If (i >= k And i <= npi_1) Then
                u(i) = CDbl((i - k) + 1)
            End If

            If i > npi_1 Then
                u(i) = CDbl(npi_1 - k + 2)
            End If

        Next i

        ' Order 1 is an indicator on the half-open span [u(i), u(i+1)), so only one span holds ut;
        ' zero-length spans made of repeated zero knots are forced to 0.
        For i = 0 To npi_1
            N(i) = 0#
            If (ut >= u(i) And ut < u(i + 1)) Then N(i) = 1.0#
            If (u(i) = 0# And u(i + 1) = 0#) Then N(i) = 0#
        Next i

        ' Each pass raises the order by one with the Cox–de Boor recursion; a zero knot difference
        ' makes its term 0 instead of dividing by zero.
        For h = 2 To k
            For i = 0 To npi_1
                ou = (ut - u(i)) * N(i)
                OD = (u(i + h - 1) - u(i))
                If OD = 0 Then
                    g = 0
                Else
                    g = ou / OD
                End If
                ou1 = (u(i + h) - ut) * N(i + 1)
                d1 = (u(i + h) - u(i + 1))
                If d1 = 0 Then
                    g1 = 0
                Else
                    g1 = ou1 / d1
                End If
                ' bn is overwritten in every pass and copied back into N, so after the last pass
                ' it holds the order-k values.
                bn(i) = g + g1
            Next i

            For i = 0 To npi_1
                N(i) = bn(i)
            Next i

        Next h

    End Sub
    '"SPLINE INTERPOLATION"

    Public Sub B_Spline(ByRef Pi() As XY, ByVal nk As Integer, ByRef Pc() As XY)

        ' Samples the clamped B-spline with control points Pi(0..Np) and order nk into Pc(0..Nn),
        ' which the caller sizes beforehand, since UBound gives the sample count. Inside this
        ' routine Pi is the parameter, not the module's π constant. The first and last samples are
        ' set to the first and last control points.
        Dim bn() As Double
        Dim Np As Integer
        Dim Nn As Integer
        Dim k As Integer
        Dim i As Integer
        Dim ut As Double
        Dim nppc As Double
        Dim tppc As Double
        Np = UBound(Pi)
        Nn = UBound(Pc)
        tppc = 0.0000001 'Tollerance
        ' nppc is the end of the parameter range, which matches B_Basis's last knot. Sample k uses
        ' ut = k/Nn·nppc; for example Nn = 10, Np = 4, nk = 3 gives steps of 0.3.
        nppc = (Np - nk + 2)
        Pc(0).X = Pi(0).X
        Pc(0).Y = Pi(0).Y
        For k = 1 To Nn - 1
            ut = k / Nn * nppc
            If Math.Abs(ut - (Np + nk - 2)) <= tppc Then
                Pc(k).X = Pi(Np).X
                Pc(k).Y = Pi(Np).Y
            Else
                B_Basis(Np, ut, nk, bn)
                Pc(k).X = 0
                Pc(k).Y = 0
                For i = 0 To Np
                    Pc(k).X = Pc(k).X + bn(i) * (Pi(i).X)
                    Pc(k).Y = Pc(k).Y + bn(i) * (Pi(i).Y)

                Next i

            End If
        Next k

        ' The basis indicator uses half-open spans and would give nothing at the last knot, so the
        ' end sample is set to the last control point directly.
        Pc(Nn).X = Pi(Np).X
        Pc(Nn).Y = Pi(Np).Y
    End Sub

    ''' <summary>
    ''' Writes texture coordinates for Vert(1..nv) into vTx (which the caller sizes), leaving vTx z
    ''' unset. The arithmetic reduces to xf = (x − Bx.Min.x)/(Bx width) and yf = (y − Bx.Min.y)/(Bx
    ''' height), so the values are positions scaled to the whole box Bx. Example: Bx spanning 0..100
    ''' and x = 25 give 0.25. Vertices at or below Bx's minimum get 0, and the polygon's own box
    ''' only matters for the zero-size guards.
    ''' </summary>
    Public Sub ComputeTextureCoordinate(ByRef Vert() As Coord3, ByRef nv As Integer, ByRef Bx As Box3, ByRef vTx() As Coord3)
        'coordinate texture
        On Error Resume Next
        If nv < 3 Then Exit Sub

        Dim v As Integer
        Dim x1, y1, x3, y3, w, H, yr, yf, xf, m, xm As Double
        Dim B As Box3

        B = InitBox3D()
        For v = 1 To nv
            AssignBox3D(B, Vert(v))
        Next

        ' m and xm turn lengths into fractions of Bx's width and height.
        m = 1 / (Bx.Max.x - Bx.Min.x)
        xm = 1 / (Bx.Max.y - Bx.Min.y)

        w = B.Max.x - B.Min.x
        H = B.Max.y - B.Min.y
        If w <> 0 And H <> 0 Then yr = (w / H)

        x3 = B.Max.x - B.Min.x
        If yr <> 0 Then y3 = x3 / yr Else y3 = 1
        'moltiplico x e y per m e xm
        x3 = x3 * m
        y3 = y3 * xm

        ' per tutti i vertici
        For v = 1 To nv
            x1 = Vert(v).x - Bx.Min.x
            ' x3/(w/x1) equals (w·m)·x1/w, that is x1·m, so the polygon width cancels out.
            If x1 > 0 And w <> 0 Then xf = x3 / (w / x1) Else xf = 0
            y1 = Vert(v).y - Bx.Min.y
            If y1 > 0 And H <> 0 Then yf = y3 / (H / y1) Else yf = 0
            vTx(v).x = xf
            vTx(v).y = yf

        Next

        Exit Sub

    End Sub

    ''' <summary>
    ''' Fills ColorRange(0..U) with a gradient from BackColor toward ForeColor, both read as
    ''' COLORREF (red in the low byte). The output is opaque ARGB from Color.ToArgb (blue in the low
    ''' byte). Each entry is one step further than the one before, starting one step past BackColor.
    ''' Example: U = 4, red going from 0 to 100, gives 25, 50, 75, 100, 125, with each channel
    ''' clamped to 0..255.
    ''' </summary>
    Public Sub CreateGradateColors(ByRef BackColor As Integer, ByRef ForeColor As Integer, ByRef ColorRange() As Integer)
        Dim i As Integer
        Dim r1 As Double = BackColor And &HFF
        Dim g1 As Double = (BackColor And &HFF00) / 256
        Dim b1 As Double = (BackColor And &HFF0000) / 65536
        Dim rStep, gStep, bStep As Double
        Dim r2 As Double = ForeColor And &HFF
        Dim g2 As Double = (ForeColor And &HFF00) / 256
        Dim b2 As Double = (ForeColor And &HFF0000) / 65536
        rStep = (r2 - r1) / UBound(ColorRange)
        gStep = (g2 - g1) / UBound(ColorRange)
        bStep = (b2 - b1) / UBound(ColorRange)

        For i = 0 To UBound(ColorRange)
            r1 = r1 + rStep
            g1 = g1 + gStep
            b1 = b1 + bStep
            If r1 > 255 Then r1 = 255
            If g1 > 255 Then g1 = 255
            If b1 > 255 Then b1 = 255
            If r1 < 0 Then r1 = 0
            If g1 < 0 Then g1 = 0
            If b1 < 0 Then b1 = 0
            ColorRange(i) = Color.FromArgb(255, CInt(r1), CInt(g1), CInt(b1)).ToArgb()
        Next
    End Sub

    Function GetV(ByRef st As String, ByRef iStart As Integer, ByRef iEnd As Integer) As String
        ' Takes the 1-based characters iStart through iEnd inclusive, so GetV("abcdef", 2, 4) =
        ' "bcd".
        GetV = Mid(st, iStart, iEnd - iStart + 1)
    End Function
    Function GetV2(ByRef st As String, ByRef n As Integer) As String   'Esempio  "parola1 parola2 parola3"  GetV2(st,2) ritorna "parola2"
        Dim p As String
        Dim t As String
        Dim i As Integer
        Dim nCount As Integer

        ' Only the space character separates words, and runs of spaces create no empty words. A
        ' position beyond the word count leaves the result Nothing.
        For i = 1 To Len(st)
            p = Mid(st, i, 1)
            If p <> " " Then
                t = t + p
            Else
                If Len(t) > 0 Then
                    nCount = nCount + 1
                    If nCount = n Then
                        GetV2 = t
                        Exit Function

                    End If
                    t = ""
                End If
            End If
        Next
        ' The last word has no space after it, so it is counted after the loop.
        nCount = nCount + 1
        If nCount = n Then
            GetV2 = t
        End If
    End Function

    '@
    '   Calculates the X/Y/Z boundaries for the triangle p1, p2, p3
    ' then calculates the Z coordinates of the triangle between the
    ' supplied X and Y boundaries returning the SINGLE Z value intersecting
    ' (x, y).  The calculation begins with the X direction.
    '%
    Public Sub GetTriaScanLineZ(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3, ByRef Y As Double, ByRef xmin As Double, ByRef xmax As Double, ByRef zete() As Double, ByRef zn As Integer, ByRef StepX As Double)

        ' StepX must be positive: a For with Step 0 never ends. On return zete(1..zn) holds the
        ' plane z of each sample inside or on the triangle, and xmin and xmax are narrowed to the
        ' first and last such x. With no sample inside, zn is 0 and xmin and xmax are unchanged.
        Dim uu As Short
        Dim CC As Double
        Dim AA As Double
        Dim BB As Double
        Dim minX As Double
        Dim maxX As Double
        Dim X As Double
        Dim Z As Double
        Dim ppp(4) As XY
        'Code up point p in the triangle
        minX = BIG
        maxX = -BIG
        zn = 0
        Erase zete
        ppp(1).X = p1.x
        ppp(1).Y = p1.y
        ppp(2).X = p2.x
        ppp(2).Y = p2.y
        ppp(3).X = P3.x
        ppp(3).Y = P3.y
        ' Inside needs a closed ring, so the first vertex is repeated as the fourth.
        ppp(4) = ppp(1)

        'Compute the intersection points in the x-Direction
        For X = xmin To xmax Step StepX
            Inside(ppp, 4, X, Y, uu)

            If uu > 1 Then
                If minX = BIG Then minX = X
                If X > maxX Then maxX = X
                'Calculate z coordinate
                AA = (p2.y - P3.y) * (p1.z - P3.z) - (p2.z - P3.z) * (p1.y - P3.y)
                BB = (p2.z - P3.z) * (p1.x - P3.x) - (p2.x - P3.x) * (p1.z - P3.z)
                CC = (p2.x - P3.x) * (p1.y - P3.y) - (p2.y - P3.y) * (p1.x - P3.x)
                ' CC is the z part of the triangle normal; 0 means the triangle is vertical in
                ' projection and gives no single z, so 0 is stored.
                If CC <> 0 Then
                    Z = p1.z - (AA * (X - p1.x) + BB * (Y - p1.y)) / CC
                Else
                    Z = 0
                End If
                zn = zn + 1
                ReDim Preserve zete(zn)
                zete(zn) = Z
            Else  ' ESCI UNA VOLTA ARRIVATO QUI'
                ' A triangle crosses a row in one run of samples, so the first outside sample
                ' after that run ends the scan.
                If minX <> BIG Then Exit For
            End If

        Next X

        'Return the maximum and minimum X boundaries for this scanline

        If minX <> BIG Then
            xmin = minX
            xmax = maxX
        End If

    End Sub
    Function GetZFromPlane(ByRef X As Double, ByRef Y As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double) As Double
        Dim aa As Double 'A of plane
        Dim bb As Double 'B of plane
        Dim cc As Double 'C of plane


        aa = (y2 - y3) * (z1 - z3) - (z2 - z3) * (y1 - y3)
        bb = (z2 - z3) * (x1 - x3) - (x2 - x3) * (z1 - z3)
        cc = (x2 - x3) * (y1 - y3) - (y2 - y3) * (x1 - x3)

        ' Solves the plane through the three points for z at (X,Y); when cc = 0 (vertical in
        ' projection) the result is 0. Example: (0,0,0),(1,0,1),(0,1,0) is the plane z = x, so
        ' (0.5,0.3) gives 0.5.
        If cc <> 0 Then
            GetZFromPlane = z1 - (aa * (X - x1) + bb * (Y - y1)) / cc
        End If

    End Function
    'Ordina per le x
    Sub QuickSortPoints(ByRef Top As Integer, ByRef Bottom As Integer, ByRef ar() As Coord3)
        ' Sorts ar(Top..Bottom) in place by x, using a partition around the middle element. The
        ' order is not stable, so points with equal x can change places.
        Dim i As Integer
        Dim j As Integer
        Dim index As Integer
        Dim temp As Coord3
        Dim Zv As Double
        If Bottom > Top Then
            index = Int((Top + Bottom) / 2)
            Zv = ar(index).x

            i = Top
            j = Bottom

            Do
                Do While ar(i).x < Zv : i = i + 1 : Loop
                Do While Zv < ar(j).x : j = j - 1 : Loop

                If i < j Then
                    temp = ar(i)
                    ar(i) = ar(j)
                    ar(j) = temp
                End If

                If i <= j Then
                    i = i + 1
                    j = j - 1
                End If

            Loop While i <= j

            If Top < j Then QuickSortPoints(Top, j, ar)
            If i < Bottom Then QuickSortPoints(i, Bottom, ar)

        End If
    End Sub

    '@
    '   Sort the rows of a matrix in increasing order (Quick Sort
    ' Algorithm).  Uses column "vComp" for the comparison.
    '%
    Sub QSortEx(ByRef Top As Integer, ByRef Bottom As Integer, ByRef ar(,) As Double, ByRef vComp As Integer)
        ' A swap moves only columns 0 to 3 of a row, so any further columns stay behind and the
        ' rows break apart.
        Dim i As Integer
        Dim j As Integer
        Dim index As Integer
        Dim k As Integer
        Dim temp As Double
        Dim Zv As Double
        If Bottom > Top Then
            index = Int((Top + Bottom) / 2)
            Zv = ar(index, vComp)

            i = Top
            j = Bottom

            Do

                Do While ar(i, vComp) < Zv
                    i = i + 1
                Loop
                Do While Zv < ar(j, vComp)
                    j = j - 1
                Loop

                If i < j Then
                    For k = 0 To 3
                        temp = ar(i, k)
                        ar(i, k) = ar(j, k)
                        ar(j, k) = temp
                    Next k
                End If

                If i <= j Then
                    i = i + 1
                    j = j - 1
                End If

            Loop Until i > j

            If Top < j Then QSortEx(Top, j, ar, vComp)
            If i < Bottom Then QSortEx(i, Bottom, ar, vComp)

        End If

    End Sub

    '@
    '   Calculates the CENTRE AND RADIUS of the CIRCUMSPHERE
    ' of the triangle formed by p1, p2, p3.
    '
    '   The radius of the circumsphere is simply the distance of the
    ' centre calculated to any one of the triangle points.
    '
    '   The centre is calculated such that it is equal distance from
    ' each of the triangle points.
    '%
    Public Sub CircleOutTriangle(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3, ByRef Pc As Coord3, ByRef R As Double, ByRef v1 As Coord3, ByRef v2 As Coord3, ByRef v3 As Coord3)

        ' Only x and y are used; Pc.z is not touched. Collinear points make dd zero and leave Pc
        ' and R as they were. Example: (0,0),(2,0),(0,2) give Pc = (1,1) and R = √2.
        Dim x21, Y21, x32, Y32, x1sq21, Ysq21, x2sq32, Ysq32, dd As Double


        'Calculate half/centres
        v1 = MidLine(p1, p2)
        v2 = MidLine(p2, P3)
        v3 = MidLine(p1, P3)

        'Calculate x, y differentials
        x21 = p1.x - p2.x
        Y21 = p1.y - p2.y
        x32 = p2.x - P3.x
        Y32 = p2.y - P3.y

        'Calculate squared co-ordinates
        x1sq21 = (p1.x * p1.x) - (p2.x * p2.x)
        Ysq21 = (p1.y * p1.y) - (p2.y * p2.y)
        x2sq32 = (p2.x * p2.x) - (P3.x * P3.x)
        Ysq32 = (p2.y * p2.y) - (P3.y * P3.y)

        dd = 2 * ((x21 * Y32) - (Y21 * x32))


        'zero determinant?
        If dd <> 0 Then

            'calculate centres
            Pc.x = ((Y32 * (x1sq21 + Ysq21)) - (Y21 * (x2sq32 + Ysq32))) / dd
            Pc.y = ((x21 * (x2sq32 + Ysq32)) - (x32 * (x1sq21 + Ysq21))) / dd

            'Calculate circumsphere
            R = Math.Sqrt((p1.x - Pc.x) ^ 2 + (p1.y - Pc.y) ^ 2)
        End If

    End Sub
    '@
    '   Returns the mid-point of the line p1- p2.
    '%
    Public Function MidLine(ByRef p1 As Coord3, ByRef p2 As Coord3) As Coord3
        ' Each branch equals ((p1.x+p2.x)/2, (p1.y+p2.y)/2), worked out as the larger value minus
        ' half the span; z is left 0. Example: (2,8) and (6,4) give (4,6).
        Dim yn As Double
        Dim xm As Double
        Dim xv As Double
        Dim yv As Double
        Dim yk As Double
        Dim h As Double
        Dim v As Double
        Dim V1 As Double
        Dim H1 As Double
        Dim m As Double
        Dim Xx As Double
        Dim yi As Double
        Dim C1 As Double
        If p1.x = p2.x Then
            yk = Max(p1.y, p2.y)
            yi = Math.Abs(p1.y - p2.y)
            C1 = yi * 0.5
            yn = yk - C1
            m = p2.x

            MidLine.x = m
            MidLine.y = yn
        ElseIf p1.y = p2.y Then
            H1 = Max(p1.x, p2.x)
            V1 = Math.Abs(p1.x - p2.x)
            C1 = V1 * 0.5
            xm = H1 - C1
            yi = p2.y
            MidLine.x = xm
            MidLine.y = yi

        Else
            xv = Min(p1.x, p2.x)
            yv = Min(p1.y, p2.y)
            v = Max(p1.x, p2.x)
            h = Max(p1.y, p2.y)
            Xx = v - (v - xv) * 0.5
            yk = h - (h - yv) * 0.5
            MidLine.x = Xx
            MidLine.y = yk

        End If

    End Function

    '@
    '   Calculates the centre and radius of the circle-in-triangle
    ' described by P1-P2-P3.
    '%
    Public Sub CircleInTriangle(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef P3 As Coord3, ByRef Pc As Coord3, ByRef R As Double, ByRef q1 As Coord3, ByRef q2 As Coord3, ByRef q3 As Coord3, Optional ByRef GetOnlyCentroid As Boolean = False)

        ' Finds the incentre as the meeting point of two angle bisectors. At p1, RedimLine
        ' lengthens p1→P3 to the length of p1→p2, and the midpoint of p2 and that new end lies on
        ' the bisector. At P3 the same is done with P3→p1 and P3→p2. Example: (0,0),(4,0),(0,3)
        ' gives Pc = (1,1) and R = 1. With GetOnlyCentroid True only Pc is set.
        Dim v1, v2, v3 As Coord3
        Dim vl As Coord3, vm As Coord3
        Dim Xlk As Double, x1 As Double, v4 As Double
        v1 = p1
        v2 = p2
        v3 = P3
        Xlk = dist(v1.x, v1.y, v2.x, v2.y)
        x1 = dist(v1.x, v1.y, v3.x, v3.y)
        v4 = Xlk - x1
        RedimLine(v1, v3, v4, 1)
        vl = MidLine(v2, v3)

        'Repeat using the other line
        v1 = p1
        v2 = p2
        v3 = P3
        Xlk = dist(v2.x, v2.y, v3.x, v3.y)
        ' x1 is still the length p1–P3, which is the current length of P3→p1, so extending it by
        ' v4 makes it as long as p2–P3.
        v4 = Xlk - x1
        RedimLine(v3, v1, v4, 1)
        vm = MidLine(v2, v1)

        LINE_INTERSECTION(p1.x, p1.y, vl.x, vl.y, v3.x, v3.y, vm.x, vm.y, Pc.x, Pc.y)
        If GetOnlyCentroid = False Then
            ' The feet of the perpendiculars from Pc on each side are the touching points of the
            ' inscribed circle, so R is the distance to any one of them.
            q1 = CalcPerpend(p1.x, p1.y, p2.x, p2.y, Pc.x, Pc.y)
            q2 = CalcPerpend(p2.x, p2.y, P3.x, P3.y, Pc.x, Pc.y)
            q3 = CalcPerpend(P3.x, P3.y, p1.x, p1.y, Pc.x, Pc.y)

            R = dist(Pc.x, Pc.y, q1.x, q1.y)
        End If

    End Sub

    '@
    '   Returns true if the segments (x1,y1) -> (x2,y2) and (x3,y3)
    ' -> (x4,y4) intersect.
    '%
    Public Function SEGMENT_INTERSECT(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef x4 As Double, ByRef y4 As Double) As Boolean

        ' Each flag checks, by signs of cross products, that the other segment's ends lie on
        ' opposite sides of this segment's line, or touch it. Segments that only touch count as
        ' intersecting. And binds tighter than Or, so each long test reads (A And B) Or (C And D).
        Dim c1 As Boolean
        Dim c2 As Boolean

        'Check the min-max criterias
        If x1 = x2 Then
            c1 = (x3 <= x1 And x4 >= x1) Or (x3 >= x1 And x4 <= x1)
        ElseIf y1 = y2 Then
            c1 = (y3 <= y1 And y4 >= y1) Or (y3 >= y1 And y4 <= y1)
        Else

            c1 = ((x3 - x1) * (y2 - y1) >= (y3 - y1) * (x2 - x1)) And _
                ((x4 - x1) * (y2 - y1) <= (y4 - y1) * (x2 - x1)) Or _
                ((x3 - x1) * (y2 - y1) <= (y3 - y1) * (x2 - x1)) And _
                ((x4 - x1) * (y2 - y1) >= (y4 - y1) * (x2 - x1))
        End If

        If x3 = x4 Then
            c2 = (x1 <= x3 And x2 >= x3) Or (x1 >= x3 And x2 <= x3)
        ElseIf y3 = y4 Then
            c2 = (y1 <= y3 And y2 >= y3) Or (y1 >= y3 And y2 <= y3)
        Else
            c2 = ((x1 - x3) * (y4 - y3) >= (y1 - y3) * (x4 - x3)) And _
                ((x2 - x3) * (y4 - y3) <= (y2 - y3) * (x4 - x3)) Or _
                ((x1 - x3) * (y4 - y3) <= (y1 - y3) * (x4 - x3)) And _
                ((x2 - x3) * (y4 - y3) >= (y2 - y3) * (x4 - x3))
        End If

        SEGMENT_INTERSECT = c1 And c2
    End Function
    ''' <summary>
    ''' True when (X,Y) lies in the bounding box of the three points, edges included; a quick test
    ''' to run before the exact point-in-triangle test.
    ''' </summary>
    Public Function MinMax(ByRef X As Double, ByRef Y As Double, ByRef A As Coord3, ByRef b As Coord3, ByRef C As Coord3) As Boolean
        Dim xmin As Double
        Dim xmax As Double
        Dim ymin As Double
        Dim ymax As Double
        xmin = Min(A.x, Min(b.x, C.x))
        ymin = Min(A.y, Min(b.y, C.y))
        xmax = Max(A.x, Max(b.x, C.x))
        ymax = Max(A.y, Max(b.y, C.y))
        MinMax = X >= xmin And X <= xmax And Y >= ymin And Y <= ymax
    End Function

    Public Function dist(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double

        dist = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function
    ''' <summary>
    ''' Plane distance; z is ignored even though Coord3 is passed, and cdist3 includes it.
    ''' </summary>
    Function cdist(ByRef p1 As Coord3, ByRef p2 As Coord3) As Double

        cdist = Math.Sqrt((p1.x - p2.x) ^ 2 + (p1.y - p2.y) ^ 2)
    End Function
    Function cdist3(ByRef p1 As Coord3, ByRef p2 As Coord3) As Double

        cdist3 = Math.Sqrt((p1.x - p2.x) ^ 2 + (p1.y - p2.y) ^ 2 + (p1.z - p2.z) ^ 2)
    End Function
    Public Function dist3(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Double

        dist3 = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2 + (z1 - z2) ^ 2)
    End Function
    '@
    '   Returns the perpendicular foot from (xp, yp) on the line
    '  (Xm1, Ym1) - (xm2, ym2).
    '%
    Public Function CalcPerpend(ByRef Xm1 As Double, ByRef Ym1 As Double, ByRef xm2 As Double, ByRef ym2 As Double, ByRef xp As Double, ByRef yp As Double) As Coord3
        ' Returns the foot of the perpendicular from (xp,yp) onto the infinite line through the
        ' two points, with z left unset. It is built from side lengths: hDist is the height, d1
        ' and d2 are the distances from each end to the foot along the line, and 0.01 is the
        ' snapping tolerance. A zero-length line returns the default Coord3. Example: line
        ' (0,0)–(10,0) and point (3,4) give h = 4, d1 = 3, d2 = 7, so the foot is (3,0).
        Dim xa, ya, xb, yb, xq, yq As Double
        Dim xs, ys, xe, ye As Double
        Dim segLen As Double
        Dim hDist, lenAB, d1, d2 As Double
        Dim xr, yr As Double

        xa = Xm1
        ya = Ym1
        xb = xm2
        yb = ym2
        xq = xp
        yq = yp
        xs = xa
        ys = ya
        xe = xb
        ye = yb

        segLen = ((xs - xe) ^ 2 + (ys - ye) ^ 2) ^ 0.5
        If segLen = 0 Then Exit Function

        'distanza del punto dalla linea
        hDist = Math.Abs((ya * (xb - xq) + yb * (xq - xa) + yq * (xa - xb)) / segLen)
        ' A point within 0.01 of the line is its own foot.
        lenAB = segLen
        If hDist < 0.01 Then
            xr = xq
            yr = yq
        Else
            xe = xq
            ye = yq
            segLen = ((xs - xe) ^ 2 + (ys - ye) ^ 2) ^ 0.5
            If segLen = 0 Then Exit Function

            On Error Resume Next
            ' d1 = √(|AQ|² − h²) has no sign, so which side of A the foot lies on is settled from
            ' d2 below.
            d1 = (segLen ^ 2 - hDist ^ 2) ^ 0.5
            If d1 < 0.01 Then
                xr = xa
                yr = ya
            Else
                xs = xb
                ys = yb
                segLen = ((xs - xe) ^ 2 + (ys - ye) ^ 2) ^ 0.5
                If segLen = 0 Then Exit Function

                d2 = (segLen ^ 2 - hDist ^ 2) ^ 0.5
                If d2 < 0.01 Then
                    xr = xb
                    yr = yb
                ElseIf lenAB > d1 And lenAB > d2 Then
                    ' Both along-line distances shorter than the segment put the foot between the
                    ' ends.
                    xr = xa + d1 / lenAB * (xb - xa)
                    yr = ya + d1 / lenAB * (yb - ya)
                Else
                    ' Otherwise the foot lies outside the segment, and d1 − d2 is ±lenAB, which
                    ' gives the sign. Example: Q = (12,5) on (0,0)–(10,0) gives d1 = 12, d2 = 2,
                    ' so x = 10·12/10 = 12.
                    xr = xa + (xb - xa) * d1 / (d1 - d2)
                    yr = ya + (yb - ya) * d1 / (d1 - d2)
                End If
            End If
        End If
        CalcPerpend.x = xr
        CalcPerpend.y = yr
    End Function

    'converte gradi centesimali in gradi sessagesimali
    Public Function An360(ByRef an As Single) As Single
        ' Dividing by 1.111… multiplies by 0.9, so 100 grads gives 90 degrees.
        If an <> 0 Then
            An360 = an / 1.11111111111111
        Else
            An360 = 0
        End If
    End Function

    ''' <summary>
    ''' Changes an endpoint in place. Operatore 0 moves p2 so the line is rLen long, 1 moves p2 so
    ''' it is lenL + rLen long, and 2 moves p1 back from p2 by the same rule; other values do
    ''' nothing. Example for 0: p1 = (0,0), p2 = (3,4), rLen = 10 gives steps of 0.6 and 0.8 and
    ''' nSteps 10, so p2 becomes (6,8). z is not changed.
    ''' </summary>
    Public Sub RedimLine(ByRef p1 As Coord3, ByRef p2 As Coord3, ByRef rLen As Double, ByRef Operatore As Short)
        Dim stepX As Double, stepY As Double, nSteps As Double
        Dim lenL As Double
        Dim dL As Double

        lenL = dist(p1.x, p1.y, p2.x, p2.y)
        If lenL <= 0 Then Exit Sub
        Coefficente_Angolare(p1.x, p1.y, p2.x, p2.y, stepX, stepY, nSteps)
        Select Case Operatore
            Case 0
                dL = rLen - lenL
                ' nSteps + nSteps·dL/lenL = nSteps·rLen/lenL, which scales the step count to the
                ' new length.
                If dL <> 0 Then nSteps = nSteps + nSteps / (lenL / dL)
                p2.x = p1.x + stepX * nSteps
                p2.y = p1.y + stepY * nSteps
            Case 1
                If rLen <> 0 Then nSteps = nSteps * (lenL + rLen) / lenL
                p2.x = p1.x + stepX * nSteps
                p2.y = p1.y + stepY * nSteps
            Case 2
                If rLen <> 0 Then nSteps = nSteps * (lenL + rLen) / lenL
                p1.x = p2.x - stepX * nSteps
                p1.y = p2.y - stepY * nSteps
        End Select
    End Sub

    ''' <summary>
    ''' Same rules as RedimLine for Operatore 0 and 1, but the new end is returned and q1 and q2
    ''' stay as they are; z is 0. A negative rLen with Operatore 0 gives a point behind q1, which
    ''' ShrinkPoly uses. A zero-length line returns the default Coord3.
    ''' </summary>
    Public Function ResizeLine(ByRef q1 As Coord3, ByRef q2 As Coord3, ByRef rLen As Double, ByRef Operatore As Short) As Coord3
        Dim stepX As Double, stepY As Double, nSteps As Double
        Dim pR As Coord3
        Dim pS As Coord3 = q1
        Dim pE As Coord3 = q2
        Dim lenL As Double
        Dim dL As Double

        lenL = cdist(pS, pE)
        If lenL <= 0 Then Exit Function

        If pS.x = pE.x Then
            pR.x = pS.x
            Select Case Operatore
                Case 0
                    If pE.y > pS.y Then
                        pR.y = pS.y + rLen
                    Else
                        pR.y = pS.y - rLen
                    End If
                Case 1
                    If pE.y > pS.y Then
                        pR.y = pS.y + lenL + rLen
                    Else
                        pR.y = pS.y - lenL - rLen
                    End If
            End Select
        ElseIf pS.y = pE.y Then
            pR.y = pS.y
            Select Case Operatore
                Case 0
                    If pE.x > pS.x Then
                        pR.x = pS.x + rLen
                    Else
                        pR.x = pS.x - rLen
                    End If
                Case 1
                    If pE.x > pS.x Then
                        pR.x = pS.x + lenL + rLen
                    Else
                        pR.x = pS.x - lenL - rLen
                    End If
            End Select
        Else
            Coefficente_Angolare(pS.x, pS.y, pE.x, pE.y, stepX, stepY, nSteps)
            Select Case Operatore
                Case 0
                    dL = rLen - lenL
                    If dL <> 0 Then nSteps = nSteps + nSteps / (lenL / dL)
                    pR.x = pS.x + stepX * nSteps
                    pR.y = pS.y + stepY * nSteps
                Case 1
                    If rLen <> 0 Then nSteps = nSteps * (lenL + rLen) / lenL
                    pR.x = pS.x + stepX * nSteps
                    pR.y = pS.y + stepY * nSteps
            End Select
        End If
        ResizeLine = pR
    End Function

    ''' <summary>
    ''' Step_ = max(|dx|,|dy|) + 1, and the per-axis steps are dx/Step_ and dy/Step_, so (x1,y1)
    ''' plus Step_ steps lands exactly on (x2,y2). Example: (0,0)–(3,4) gives 5 steps of 0.6 and
    ''' 0.8.
    ''' </summary>
    Public Sub Coefficente_Angolare(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef Step_x As Double, ByRef Step_y As Double, ByRef Step_ As Double)
        Dim dx As Double
        Dim dy As Double
        Dim adx As Double
        Dim ady As Double
        Dim maxD As Double
        dx = x2 - x1
        dy = y2 - y1
        adx = Math.Abs(dx)
        ady = Math.Abs(dy)
        If adx > ady Then
            maxD = adx
        Else
            maxD = ady
        End If
        Step_ = maxD + 1
        Step_x = dx / Step_
        Step_y = dy / Step_
    End Sub

    '@
    '   Calculates the intersection (XI, YI) of the lines (x1,y1)-(x2,y2)
    ' and (x3,y3)-(x4,y4). Returns True when the lines are parallel.
    '%
    Public Function LINE_INTERSECTION(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef x4 As Double, ByRef y4 As Double, ByRef XI As Double, ByRef YI As Double) As Boolean
        ' The lines are infinite and are solved in slope–intercept form, with exact equality
        ' deciding vertical and parallel cases. On a parallel result XI and YI keep whatever they
        ' held. Example: (0,0)–(2,2) and (0,2)–(2,0) meet at (1,1).
        Dim m1, q1, m2, q2 As Double
        Dim parallel As Boolean

        If x1 = x2 Then
            If x3 = x4 Then
                parallel = True
            Else
                XI = x1
                YI = (y4 - y3) * (XI - x3) / (x4 - x3) + y3
            End If
        ElseIf x3 = x4 Then
            XI = x3
            YI = (y2 - y1) * (XI - x1) / (x2 - x1) + y1
        Else
            m1 = (y2 - y1) / (x2 - x1)
            q1 = y1 - x1 * m1
            m2 = (y4 - y3) / (x4 - x3)
            q2 = y3 - x3 * m2
            If m1 = m2 Then
                parallel = True
            Else
                XI = (q2 - q1) / (m1 - m2)
                YI = XI * m1 + q1
            End If
        End If
        LINE_INTERSECTION = parallel
    End Function

    '@
    '   Locates the point (xpt, ypt) with respect to the polygon punti:
    ' 0 = not enough vertices, 1 = outside, 2 = on a vertex,
    ' 3 = on a side, 4 = inside.
    '%
    Public Sub Inside(ByRef punti() As XY, ByRef napex As Integer, ByRef xpt As Double, ByRef ypt As Double, ByRef Loc_Renamed As Short)
        ' Adds up the signed angle each edge spans as seen from the point: about ±2π means inside
        ' and about 0 means outside. The ring must be closed, because only pairs i, i+1 up to
        ' napex−1 are used. When the sum is neither near 0 nor beyond π, Loc_Renamed is not
        ' assigned, so callers should set it first.
        Dim i As Integer
        Dim ang, angD, xr, yr, sumAng As Double
        Dim dx, dy As Double

        If napex < 3 Then
            Loc_Renamed = 0
            Exit Sub
        End If

        For i = 1 To napex
            ' Matching a vertex within mZero on both axes is checked first, so it takes precedence
            ' over the side and inside results.
            If Math.Abs(xpt - punti(i).X) < mZero And Math.Abs(ypt - punti(i).Y) < mZero Then
                Loc_Renamed = 2
                Exit Sub
            End If
        Next

        sumAng = 0
        For i = 1 To napex - 1
            dy = punti(i).Y - ypt
            dx = punti(i).X - xpt
            ang = atan2(dy, dx)
            ' The next vertex is turned into a frame where the current vertex lies on +x, so atan2
            ' of the result is the angle the edge spans.
            xr = (punti(i + 1).X - xpt) * Math.Cos(ang) + (punti(i + 1).Y - ypt) * Math.Sin(ang)
            yr = (punti(i + 1).Y - ypt) * Math.Cos(ang) - (punti(i + 1).X - xpt) * Math.Sin(ang)
            angD = atan2(yr, xr)
            ' An edge spanning π passes through the point, so the point is on that side.
            If Math.Abs(angD - Pi) < mZero Then
                Loc_Renamed = 3
                Exit Sub
            End If
            sumAng = sumAng + angD
        Next

        If Math.Abs(sumAng) < mZero Then
            Loc_Renamed = 1
            Exit Sub
        End If
        If Math.Abs(sumAng) > Pi Then
            Loc_Renamed = 4
        End If
    End Sub

    ''' <summary>
    ''' Same argument order and range as Math.Atan2, (−π, π], but returned as Single; (0,0) gives 0.
    ''' </summary>
    Public Function atan2(ByRef Y As Double, ByRef X As Double) As Single
        If X = 0 Then
            If Y > 0 Then
                atan2 = PI_2
            ElseIf Y < 0 Then
                atan2 = -PI_2
            Else
                atan2 = 0
            End If
        ElseIf Y = 0 Then
            If X < 0 Then
                atan2 = Pi
            Else
                atan2 = 0
            End If
        ElseIf X < 0 Then
            If Y > 0 Then
                atan2 = Math.Atan(Y / X) + Pi
            Else
                atan2 = Math.Atan(Y / X) - Pi
            End If
        Else
            atan2 = Math.Atan(Y / X)
        End If
    End Function

    ''' <summary>
    ''' Writes a DXF as group-code and value line pairs: a HEADER section with $EXTMIN and $EXTMAX
    ''' from the bounds given, the LTYPE and LAYER tables, and then opens the ENTITIES section. That
    ''' section is left open for the caller's entities, and AddEOFToDXF closes it. Coordinates go
    ''' through ConvStr so they are written with a dot decimal.
    ''' </summary>
    Public Sub WriteDXFHeader(ByRef hF As Integer, ByRef xmin As Double, ByRef ymin As Double, ByRef zmin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef zmax As Double, ByRef Layers() As String)
        Dim i As Integer

        PrintLine(hF, "0")
        PrintLine(hF, "SECTION")
        PrintLine(hF, "2")
        PrintLine(hF, "HEADER")
        ' Group 9 names a header variable, and groups 10, 20 and 30 carry its x, y and z.
        PrintLine(hF, "9")
        PrintLine(hF, "$EXTMIN")
        PrintLine(hF, "10")
        PrintLine(hF, "       " & ConvStr(xmin))
        PrintLine(hF, "20")
        PrintLine(hF, "       " & ConvStr(ymin))
        PrintLine(hF, "30")
        PrintLine(hF, "       " & ConvStr(zmin))
        PrintLine(hF, "9")
        PrintLine(hF, "$EXTMAX")
        PrintLine(hF, "10")
        PrintLine(hF, "       " & ConvStr(xmax))
        PrintLine(hF, "20")
        PrintLine(hF, "       " & ConvStr(ymax))
        PrintLine(hF, "30")
        PrintLine(hF, "       " & ConvStr(zmax))
        PrintLine(hF, "9")
        PrintLine(hF, "$WORLDVIEW")
        PrintLine(hF, "70")
        PrintLine(hF, "1")
        PrintLine(hF, "0")
        PrintLine(hF, "ENDSEC")
        PrintLine(hF, "0")
        PrintLine(hF, "SECTION")
        PrintLine(hF, "2")
        PrintLine(hF, "TABLES")
        PrintLine(hF, "0")
        PrintLine(hF, "TABLE")
        PrintLine(hF, "2")
        PrintLine(hF, "LTYPE")
        ' The 9 after group 70 matches the nine LTYPE entries written below.
        PrintLine(hF, "70")
        PrintLine(hF, "9")

        ' In each LTYPE entry group 73 gives the number of dash items, 40 the pattern length,
        ' which equals the sum of their magnitudes (0.5 + 0.25 = 0.75 here), and each 49 is a dash
        ' (positive), a gap (negative) or a dot (0).
        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "TRATTEGGIATA")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "__ __ __ __ __ __ __ __ __ __ __ __ __ __ __")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "2")
        PrintLine(hF, "40")
        PrintLine(hF, "0.75")
        PrintLine(hF, "49")
        PrintLine(hF, "0.5")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "NASCOSTA")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "_ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _ _")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "2")
        PrintLine(hF, "40")
        PrintLine(hF, "0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.125")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.125")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "LINEA-LINEETTA")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "____ _ ____ _ ____ _ ____ _ ____ _ ____ _ __")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "4")
        PrintLine(hF, "40")
        PrintLine(hF, "2")
        PrintLine(hF, "49")
        PrintLine(hF, "1.25")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "LINEA-LINNETTE")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "_____ _ _ _____ _ _ _____ _ _ _____ _ _ ____")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "6")
        PrintLine(hF, "40")
        PrintLine(hF, "2.5")
        PrintLine(hF, "49")
        PrintLine(hF, "1.25")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "PUNTEGGIATA")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "............................................")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "2")
        PrintLine(hF, "40")
        PrintLine(hF, "0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "TRATTO-PUNTO")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "__ . __ . __ . __ . __ . __ . __ . __ . __ .")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "4")
        PrintLine(hF, "40")
        PrintLine(hF, "1.0")
        PrintLine(hF, "49")
        PrintLine(hF, "0.5")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "CONFINE")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "__ __ . __ __ . __ __ . __ __ . __ __ . __ _")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "6")
        PrintLine(hF, "40")
        PrintLine(hF, "1.75")
        PrintLine(hF, "49")
        PrintLine(hF, "0.5")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.5")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "TRATTO-PUNTI")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "__ . . __ . . __ . . __ . . __ . . __ . . __")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "6")
        PrintLine(hF, "40")
        PrintLine(hF, "1.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0.5")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")
        PrintLine(hF, "49")
        PrintLine(hF, "0")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.25")

        PrintLine(hF, "0")
        PrintLine(hF, "LTYPE")
        PrintLine(hF, "2")
        PrintLine(hF, "PUNTI2")
        PrintLine(hF, "70")
        PrintLine(hF, "0")
        PrintLine(hF, "3")
        PrintLine(hF, "chiusa")
        PrintLine(hF, "72")
        PrintLine(hF, "65")
        PrintLine(hF, "73")
        PrintLine(hF, "2")
        PrintLine(hF, "40")
        PrintLine(hF, "0.1")
        PrintLine(hF, "49")
        PrintLine(hF, "0.05")
        PrintLine(hF, "49")
        PrintLine(hF, "-0.05")

        PrintLine(hF, "0")
        PrintLine(hF, "ENDTAB")
        PrintLine(hF, "0")
        PrintLine(hF, "TABLE")
        PrintLine(hF, "2")
        PrintLine(hF, "LAYER")
        PrintLine(hF, "70")
        PrintLine(hF, "4")
        On Error Resume Next
        ' Layers(0) is skipped. Each layer gets flags 0, colour 7 and the CONTINUOUS line type.
        For i = 1 To UBound(Layers)
            PrintLine(hF, "0")
            PrintLine(hF, "LAYER")
            PrintLine(hF, "2")
            PrintLine(hF, Layers(i))
            PrintLine(hF, "70")
            PrintLine(hF, "0")
            PrintLine(hF, "62")
            PrintLine(hF, "   7")
            PrintLine(hF, "6")
            PrintLine(hF, "CONTINUOUS")
        Next
        PrintLine(hF, "0")
        PrintLine(hF, "ENDTAB")
        PrintLine(hF, "0")
        PrintLine(hF, "ENDSEC")
        ' From here on, the caller's entity records belong to this section.
        PrintLine(hF, "0")
        PrintLine(hF, "SECTION")
        PrintLine(hF, "2")
        PrintLine(hF, "ENTITIES")
    End Sub

    'converte un numero in stringa con il punto come separatore decimale
    Public Function ConvStr(ByRef d1 As Object, Optional ByRef nl As Object = Nothing) As String
        ' CStr follows the current culture, and the first comma is swapped for a dot, so a
        ' comma-decimal culture still yields dot-decimal text. With nl the decimals are cut, not
        ' rounded, to nl digits and padded with zeros up to 14. Examples in a comma culture:
        ' 3.14159 with nl 3 gives "3.141", and 2 with nl 2 gives "2.00".
        Dim s As String
        Dim nLen As Integer
        Dim pos As Short
        Dim zeros As String
        Dim dec As String
        Dim pad As Integer

        zeros = "00000000000000"
        s = CStr(d1)
        If IsNothing(nl) Then
            nLen = Len(s)
        Else
            nLen = CInt(nl)
        End If
        pos = InStr(s, ",")
        If pos > 0 Then
            dec = Mid(s, pos + 1, nLen)
            If Not IsNothing(nl) Then pad = nl - Len(dec)
            If pad > 0 Then dec = dec & Mid(zeros, 1, pad)
            ConvStr = Mid(s, 1, pos - 1) & "." & dec
        Else
            If Len(s) = 0 Then s = "0"
            If Not IsNothing(nl) Then
                ConvStr = s & "." & Mid(zeros, 1, nl)
            Else
                ConvStr = s
            End If
        End If
    End Function

    ''' <summary>
    ''' Starts inverted (Min = BIG, Max = −BIG) so the first AssignBox3D sets both ends; a box given
    ''' no points still has Min &gt; Max.
    ''' </summary>
    Public Function InitBox3D() As Box3
        Dim bx As Box3
        bx.Min.x = BIG
        bx.Min.y = BIG
        bx.Min.z = BIG
        bx.Max.x = -BIG
        bx.Max.y = -BIG
        bx.Max.z = -BIG
        InitBox3D = bx
    End Function

    ''' <summary>
    ''' Each axis is compared on its own and min and max are checked separately, not as
    ''' alternatives, so a box's first point sets both its minimum and its maximum.
    ''' </summary>
    Public Sub AssignBox3D(ByRef b As Box3, ByRef P As Coord3)
        If P.x < b.Min.x Then b.Min.x = P.x
        If P.y < b.Min.y Then b.Min.y = P.y
        If P.z < b.Min.z Then b.Min.z = P.z
        If P.x > b.Max.x Then b.Max.x = P.x
        If P.y > b.Max.y Then b.Max.y = P.y
        If P.z > b.Max.z Then b.Max.z = P.z
    End Sub

    'divide il triangolo Tr con il piano orizzontale zPiano in due poligoni
    Public Sub TriangleSplit(ByRef Tr() As Coord3, ByRef zPiano As Double, ByRef Pol1() As Coord3, ByRef n1 As Integer, ByRef Pol2() As Coord3, ByRef n2 As Integer)
        ' Adds the split pieces to Pol1 (vertices above zPiano) and Pol2 (on or below it). n1 and
        ' n2 are not reset, so the caller starts them at 0. Nothing is added unless
        ' PlaneIntersectTriangle reports a cut. Tr uses indexes 0 to 2.
        Dim pA, pB As Coord3
        Dim vt(2) As Coord3
        Dim i As Integer

        ' The cut's endpoints come back with x and y only, so their z is set to the plane height.
        If PlaneIntersectTriangle(Tr, zPiano, pA, pB) = 2 Then
            pA.z = zPiano
            pB.z = zPiano
            For i = 0 To 2
                vt(i) = Tr(i)
                If vt(i).z > zPiano Then
                    n1 = n1 + 1
                    ReDim Preserve Pol1(n1)
                    Pol1(n1) = vt(i)
                Else
                    n2 = n2 + 1
                    ReDim Preserve Pol2(n2)
                    Pol2(n2) = vt(i)
                End If
            Next
            i = 1
            If n1 = 0 Then
                ' No vertex lies above the plane, so there is no upper polygon.
            ElseIf SEGMENT_INTERSECT(Pol1(1).x, Pol1(1).y, pA.x, pA.y, Pol1(n1).x, Pol1(n1).y, pB.x, pB.y) Then
                ' If the segment from the first vertex to pA crosses the one from the last vertex
                ' to pB, the order last, pB, pA, first would cross itself, so pA is added before
                ' pB; otherwise pB goes first.
                vt(i) = pA
                n1 = n1 + 1
                ReDim Preserve Pol1(n1)
                Pol1(n1) = vt(i)
                vt(i) = pB
                n1 = n1 + 1
                ReDim Preserve Pol1(n1)
                Pol1(n1) = vt(i)
            Else
                vt(i) = pB
                n1 = n1 + 1
                ReDim Preserve Pol1(n1)
                Pol1(n1) = vt(i)
                vt(i) = pA
                n1 = n1 + 1
                ReDim Preserve Pol1(n1)
                Pol1(n1) = vt(i)
            End If
            ' A cut needs zMin ≤ zPiano, so at least one vertex went to Pol2 and Pol2(1) exists;
            ' the same order rule is applied.
            If SEGMENT_INTERSECT(Pol2(1).x, Pol2(1).y, pA.x, pA.y, Pol2(n2).x, Pol2(n2).y, pB.x, pB.y) Then
                vt(i) = pA
                n2 = n2 + 1
                ReDim Preserve Pol2(n2)
                Pol2(n2) = vt(i)
                vt(i) = pB
                n2 = n2 + 1
                ReDim Preserve Pol2(n2)
                Pol2(n2) = vt(i)
            Else
                vt(i) = pB
                n2 = n2 + 1
                ReDim Preserve Pol2(n2)
                Pol2(n2) = vt(i)
                vt(i) = pA
                n2 = n2 + 1
                ReDim Preserve Pol2(n2)
                Pol2(n2) = vt(i)
            End If
        End If
    End Sub

    '@
    '   Intersects the triangle Tr with the horizontal plane zPiano.
    ' Returns -1 when the triangle is below the plane, 1 when above,
    ' 2 when the segment p1-p2 was found, 0 otherwise.
    '%
    Public Function PlaneIntersectTriangle(ByRef Tr() As Coord3, ByRef zPiano As Double, ByRef p1 As Coord3, ByRef p2 As Coord3) As Short
        ' Each vertex gets code 0 (below), 1 (on) or 2 (above). iMid is the highest vertex (the
        ' first one on ties), and iLo and iHi are the other two in index order, not by height. The
        ' table turns the three codes into a Select case: 1 to 3 use two whole vertices, 4 to 6 a
        ' vertex and one interpolated point, 7 to 9 two interpolated points. Table value 0 means
        ' no cut, as when a single vertex only touches the plane.
        Dim iLo, iHi As Short
        Dim xa, ya, xb, yb As Double
        Dim iTop As Integer
        Dim caseTab(2, 2, 2) As Short
        Dim j As Integer
        Dim iMid As Short
        Dim dz(2) As Double
        Dim code(2) As Double
        Dim px(2) As Double
        Dim py(2) As Double

        caseTab(0, 0, 0) = 0
        caseTab(0, 1, 0) = 0
        caseTab(0, 2, 0) = 7
        caseTab(0, 0, 1) = 0
        caseTab(0, 1, 1) = 2
        caseTab(0, 2, 1) = 6
        caseTab(0, 0, 2) = 8
        caseTab(0, 1, 2) = 5
        caseTab(0, 2, 2) = 9
        caseTab(1, 0, 0) = 0
        caseTab(1, 1, 0) = 1
        caseTab(1, 2, 0) = 4
        caseTab(1, 0, 1) = 3
        caseTab(1, 1, 1) = 3
        caseTab(1, 2, 1) = 3
        caseTab(1, 0, 2) = 4
        caseTab(1, 1, 2) = 1
        caseTab(1, 2, 2) = 0
        caseTab(2, 0, 0) = 9
        caseTab(2, 1, 0) = 5
        caseTab(2, 2, 0) = 8
        caseTab(2, 0, 1) = 6
        caseTab(2, 1, 1) = 2
        caseTab(2, 2, 1) = 0
        caseTab(2, 0, 2) = 7
        caseTab(2, 1, 2) = 0
        caseTab(2, 2, 2) = 0

        Dim caseNo As Short
        Dim zMax As Double = -BIG
        Dim zMin As Double = BIG
        ' Only a strictly higher z replaces iTop, so with equal heights the lowest index is taken.
        For j = 0 To 2
            If Tr(j).z > zMax Then
                iTop = j
                zMax = Tr(j).z
            End If
            If Tr(j).z < zMin Then
                zMin = Tr(j).z
            End If
        Next

        ' Strict comparisons keep a triangle that touches the plane at zMax or zMin out of the −1
        ' and 1 results.
        If zMax < zPiano Then
            PlaneIntersectTriangle = -1
        ElseIf zMin > zPiano Then
            PlaneIntersectTriangle = 1
        Else
            For j = 0 To 2
                dz(j) = Tr(j).z - zPiano
                px(j) = Tr(j).x
                py(j) = Tr(j).y
                If dz(j) > 0 Then
                    code(j) = 2
                ElseIf dz(j) < 0 Then
                    code(j) = 0
                Else
                    code(j) = 1
                End If
            Next

            ' Starts with the highest vertex and names the other two in index order, so the table
            ' lookup covers every ordering.
            iMid = iTop
            If iMid = 0 Then
                iLo = 1
                iHi = 2
            ElseIf iMid = 1 Then
                iLo = 0
                iHi = 2
            ElseIf iMid = 2 Then
                iLo = 0
                iHi = 1
            End If

            caseNo = caseTab(CInt(code(iLo)), CInt(code(iMid)), CInt(code(iHi)))
            Select Case caseNo
                Case 1
                    xa = px(iLo)
                    ya = py(iLo)
                    xb = px(iMid)
                    yb = py(iMid)
                Case 2
                    xa = px(iMid)
                    ya = py(iMid)
                    xb = px(iHi)
                    yb = py(iHi)
                Case 3
                    xa = px(iHi)
                    ya = py(iHi)
                    xb = px(iLo)
                    yb = py(iLo)
                Case 4
                    xa = px(iLo)
                    ya = py(iLo)
                    ' The point where dz is 0 on edge a–b is (dz_b·p_a − dz_a·p_b)/(dz_b − dz_a).
                    ' Example: dz −1 at x = 0 and dz 3 at x = 4 give x = 1.
                    xb = (dz(iHi) * px(iMid) - dz(iMid) * px(iHi)) / (dz(iHi) - dz(iMid))
                    yb = (dz(iHi) * py(iMid) - dz(iMid) * py(iHi)) / (dz(iHi) - dz(iMid))
                Case 5
                    xa = px(iMid)
                    ya = py(iMid)
                    xb = (dz(iLo) * px(iHi) - dz(iHi) * px(iLo)) / (dz(iLo) - dz(iHi))
                    yb = (dz(iLo) * py(iHi) - dz(iHi) * py(iLo)) / (dz(iLo) - dz(iHi))
                Case 6
                    xa = px(iHi)
                    ya = py(iHi)
                    xb = (dz(iMid) * px(iLo) - dz(iLo) * px(iMid)) / (dz(iMid) - dz(iLo))
                    yb = (dz(iMid) * py(iLo) - dz(iLo) * py(iMid)) / (dz(iMid) - dz(iLo))
                Case 7
                    xa = (dz(iMid) * px(iLo) - dz(iLo) * px(iMid)) / (dz(iMid) - dz(iLo))
                    ya = (dz(iMid) * py(iLo) - dz(iLo) * py(iMid)) / (dz(iMid) - dz(iLo))
                    xb = (dz(iHi) * px(iMid) - dz(iMid) * px(iHi)) / (dz(iHi) - dz(iMid))
                    yb = (dz(iHi) * py(iMid) - dz(iMid) * py(iHi)) / (dz(iHi) - dz(iMid))
                Case 8
                    xa = (dz(iHi) * px(iMid) - dz(iMid) * px(iHi)) / (dz(iHi) - dz(iMid))
                    ya = (dz(iHi) * py(iMid) - dz(iMid) * py(iHi)) / (dz(iHi) - dz(iMid))
                    xb = (dz(iLo) * px(iHi) - dz(iHi) * px(iLo)) / (dz(iLo) - dz(iHi))
                    yb = (dz(iLo) * py(iHi) - dz(iHi) * py(iLo)) / (dz(iLo) - dz(iHi))
                Case 9
                    xa = (dz(iLo) * px(iHi) - dz(iHi) * px(iLo)) / (dz(iLo) - dz(iHi))
                    ya = (dz(iLo) * py(iHi) - dz(iHi) * py(iLo)) / (dz(iLo) - dz(iHi))
                    xb = (dz(iMid) * px(iLo) - dz(iLo) * px(iMid)) / (dz(iMid) - dz(iLo))
                    yb = (dz(iMid) * py(iLo) - dz(iLo) * py(iMid)) / (dz(iMid) - dz(iLo))
            End Select

            ' Only x and y of p1 and p2 are set; callers such as TriangleSplit set z to the plane
            ' height.
            If caseNo > 0 And caseNo < 10 Then
                p1.x = xa
                p1.y = ya
                p2.x = xb
                p2.y = yb
                PlaneIntersectTriangle = 2
            Else
                PlaneIntersectTriangle = 0
            End If
        End If
    End Function

End Module
