' Interpolates scattered x, y, z points onto a regular grid by simple or ordinary kriging and
' returns the result as a mesh of quadrilaterals. K_GetKriging loads the points into the shared
' 1-based arrays xd, yd and zd. Do_KTB2D then sizes the grid from the data extents through
' GrigliaDiInterpolazione. KTB2D estimates each node by solving one kriging system with KSOL,
' using covariances from COVA2, and the node heights in ZI become quads in RetQuad. All settings
' live in the module-level Par: K_ChangeParameter writes it, K_GetParameter reads it, and
' kVariogram mirrors it after each change. The data, grid and result are module fields, so each
' run overwrites those of the previous one.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Module ModKriging

    ''' <summary>
    ''' Result of the last run. It stays Nothing when KTB2D reports an error or when every node has
    ''' the same height.
    ''' </summary>
    Private RetQuad As QuadMesh

    ''' <summary>
    ''' Public copy of Par, refreshed at the end of K_ChangeParameter. Its DialogStatus reports the
    ''' outcome of KG_DialogShow.
    ''' </summary>
    Public kVariogram As ParType
    ''' <summary>
    ''' Number of data points. xd, yd and zd hold them at indices 1 to ND, and slot 0 repeats point
    ''' 1.
    ''' </summary>
    Private ND As Integer
    Private xd() As Double
    Private yd() As Double
    Private zd() As Double
    Private xs() As Double
    Private ys() As Double
    ''' <summary>
    ''' Grid node counts along x and y, taken from Par.xCells and Par.yCells. The spacing divides by
    ''' NXI - 1 and NYI - 1, so each count must be at least 2.
    ''' </summary>
    Private NXI As Integer
    Private NYI As Integer
    ''' <summary>
    ''' Node coordinates, filled by GrigliaDiInterpolazione from index 1.
    ''' </summary>
    Private XI() As Double
    Private YI() As Double
    ''' <summary>
    ''' Kriged height at node (ix, iy). A value of -999 marks a node that KTB2D could not estimate.
    ''' </summary>
    Private ZI(,) As Double
    Private ZC(,) As Double
    ''' <summary>
    ''' Gradient of the gridded surface at one node, as filled by Gradiente_2D: the rate of change
    ''' of z along x and along y.
    ''' </summary>
    Public Structure Grad_Type
        Public Dx As Double
        Public Dy As Double
    End Structure
    Private Grad(,) As Grad_Type
    ''' <summary>
    ''' Holds every kriging setting in one structure, so a single FileGet can load them all from a
    ''' binary file. Indices 1 to 4 of the five arrays each describe one nested variogram structure;
    ''' this module never uses index 0.
    ''' </summary>
    Public Structure ParType
        Public DialogStatus As Integer
        Public xCells As Integer
        Public yCells As Integer
        Public tmin As Double
        Public tmax As Double
        Public nxdis As Integer
        Public nydis As Integer
        Public ndmin As Integer
        Public ndmax As Integer
        Public Radius As Double
        Public ktype As Integer
        Public skmean As Double
        Public c0 As Double
        Public Nst As Integer
        ''' <summary>
        ''' VBFixedArray(4) gives each array the bounds 0 to 4 in the record layout that FileGet
        ''' reads.
        ''' </summary>
        <VBFixedArray(4)> Public It() As Integer
        <VBFixedArray(4)> Public cc() As Double
        <VBFixedArray(4)> Public ang() As Double
        <VBFixedArray(4)> Public aa() As Double
        <VBFixedArray(4)> Public a2() As Double

        ''' <summary>
        ''' Allocates the five arrays, which are Nothing in a fresh ParType. ReDim Preserve keeps
        ''' existing values, so calling it on a filled Par leaves its settings in place.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve It(4)
            ReDim Preserve cc(4)
            ReDim Preserve ang(4)
            ReDim Preserve aa(4)
            ReDim Preserve a2(4)
        End Sub

    End Structure

    ''' <summary>
    ''' Settings used by KTB2D. KTB2D receives Par ByRef and may raise ndmin to 0 or install a
    ''' default structure, and those changes remain here afterwards.
    ''' </summary>
    Private Par As ParType
    Private IER As Integer
    Private CustomPar As ParType

    Private TP As Double

    Private NW As Integer
    Private NQ As Integer
    Private NR As Integer
    Private ZCol() As Integer
    Private Const NTCol As Integer = 1280
    Private NLiv As Integer
    Private FolderN As String
    Private lZxy As Integer
    Private bScriviVal As Boolean
    Private bDisegnaGD As Boolean
    Private bDisegnaZC As Boolean
    Private Titolo As String

    Private Const Me_W As Integer = 9600, Me_H As Integer = 6945

    ''' <summary>
    ''' Applies one setting to Par, chosen by key, then copies Par to kVariogram. Value arrives as a
    ''' late-bound Object and is converted on assignment. A key with no case changes nothing in Par
    ''' but still refreshes kVariogram.
    ''' </summary>
    Public Sub K_ChangeParameter(ByRef key As Triangulator.cKrigingConstants, Optional ByRef Value As Object = 0)

        Dim hFile As Integer
        With Par
            ' Makes sure the arrays exist before a field such as It(1) is written.
            .Initialize()
            Select Case key
                Case Triangulator.cKrigingConstants.KG_DEFAULT
                    ' The defaults cover only the scalar settings. A Value of 1 to 4 then chooses
                    ' the variogram type of structure 1; any other Value leaves It(1) unchanged.
                    K_ParametriDiDefault()
                    Select Case Value
                        Case 1 To 4
                            .It(1) = Value
                        Case Else
                    End Select
                Case Triangulator.cKrigingConstants.KG_LoadFile
                    ' Names of two characters or fewer are ignored, and Par keeps its values.
                    If Len(Value) > 2 Then
                        hFile = FreeFile()
                        FileOpen(hFile, Value, OpenMode.Binary, OpenAccess.Default)
                        Try
                            ' Reads the whole ParType in its binary layout, replacing every field
                            ' at once. Finally closes the handle even when the read throws.
                            FileGet(hFile, Par)
                        Finally
                            FileClose(hFile)
                        End Try
                    Else
                    End If

                Case Triangulator.cKrigingConstants.KG_DialogShow
                    ' The status starts as cancelled, and a cancelled status leaves through Exit
                    ' Sub. In that case Par and the rest of kVariogram stay as they were. Any
                    ' other status makes kVariogram the new Par.
                    kVariogram.DialogStatus = Triangulator.cKrigingConstants.KG_DialogWasCancelled
                    If Value = Triangulator.cKrigingConstants.KG_DialogLangItalian Then
                    End If

                    Select Case kVariogram.DialogStatus
                        Case Triangulator.cKrigingConstants.KG_DialogWasCancelled
                            Exit Sub

                        Case Else
                            Par = kVariogram
                    End Select
                Case Triangulator.cKrigingConstants.KG_xCells
                    .xCells = Value
                Case Triangulator.cKrigingConstants.KG_yCells
                    .yCells = Value
                Case Triangulator.cKrigingConstants.KG_MinTrimLim
                    .tmin = Value
                Case Triangulator.cKrigingConstants.KG_MaxTrimLim
                    .tmax = Value
                Case Triangulator.cKrigingConstants.KG_NdiscX
                    .nxdis = Value
                Case Triangulator.cKrigingConstants.KG_NdiscY
                    .nydis = Value
                Case Triangulator.cKrigingConstants.KG_MinDataNum
                    .ndmin = Value
                Case Triangulator.cKrigingConstants.KG_MaxDataNum
                    .ndmax = Value
                Case Triangulator.cKrigingConstants.KG_MaxPntRadius
                    .Radius = Value
                Case Triangulator.cKrigingConstants.KG_KrigeType
                    .ktype = Value
                Case Triangulator.cKrigingConstants.KG_zMean
                    .skmean = Value
                Case Triangulator.cKrigingConstants.KG_Nugget
                    .c0 = Value
                Case Triangulator.cKrigingConstants.KG_TotalVariograms
                    .Nst = Value
                Case Triangulator.cKrigingConstants.KG_VariogramType1
                    .It(1) = Value
                Case Triangulator.cKrigingConstants.KG_VariogramType2
                    .It(2) = Value
                Case Triangulator.cKrigingConstants.KG_VariogramType3
                    .It(3) = Value
                Case Triangulator.cKrigingConstants.KG_VariogramType4
                    .It(4) = Value
                Case Triangulator.cKrigingConstants.KG_Scale1
                    .cc(1) = Value
                Case Triangulator.cKrigingConstants.KG_Scale2
                    .cc(2) = Value
                Case Triangulator.cKrigingConstants.KG_Scale3
                    .cc(3) = Value
                Case Triangulator.cKrigingConstants.KG_Scale4
                    .cc(4) = Value
                Case Triangulator.cKrigingConstants.KG_Azimuth1
                    .ang(1) = Value
                Case Triangulator.cKrigingConstants.KG_Azimuth2
                    .ang(2) = Value
                Case Triangulator.cKrigingConstants.KG_Azimuth3
                    .ang(3) = Value
                Case Triangulator.cKrigingConstants.KG_Azimuth4
                    .ang(4) = Value
                Case Triangulator.cKrigingConstants.KG_Coeff1
                    .aa(1) = Value
                Case Triangulator.cKrigingConstants.KG_Coeff2
                    .aa(2) = Value
                Case Triangulator.cKrigingConstants.KG_Coeff3
                    .aa(3) = Value
                Case Triangulator.cKrigingConstants.KG_Coeff4
                    .aa(4) = Value
                Case Triangulator.cKrigingConstants.KG_Aniso1
                    .a2(1) = Value
                Case Triangulator.cKrigingConstants.KG_Aniso2
                    .a2(2) = Value
                Case Triangulator.cKrigingConstants.KG_Aniso3
                    .a2(3) = Value
                Case Triangulator.cKrigingConstants.KG_Aniso4
                    .a2(4) = Value

            End Select
            ' Structure assignment copies the array references, so afterwards kVariogram and Par
            ' share the same It, cc, ang, aa and a2 arrays.
            kVariogram = Par
        End With
    End Sub

    ''' <summary>
    ''' Returns the setting for key as a Double. KG_DialogStatus reads Par's field, not
    ''' kVariogram's. Keys with no case, such as KG_DEFAULT, fall through and return 0.
    ''' </summary>
    Public Function K_GetParameter(ByRef key As Triangulator.cKrigingConstants) As Double
        With Par
            Select Case key
                Case Triangulator.cKrigingConstants.KG_DialogStatus
                    Return .DialogStatus
                Case Triangulator.cKrigingConstants.KG_MinTrimLim
                    Return .tmin
                Case Triangulator.cKrigingConstants.KG_MaxTrimLim
                    Return .tmax
                Case Triangulator.cKrigingConstants.KG_NdiscX
                    Return .nxdis
                Case Triangulator.cKrigingConstants.KG_NdiscY
                    Return .nydis
                Case Triangulator.cKrigingConstants.KG_MinDataNum
                    Return .ndmin
                Case Triangulator.cKrigingConstants.KG_MaxDataNum
                    Return .ndmax
                Case Triangulator.cKrigingConstants.KG_MaxPntRadius
                    Return .Radius
                Case Triangulator.cKrigingConstants.KG_KrigeType
                    Return .ktype
                Case Triangulator.cKrigingConstants.KG_zMean
                    Return .skmean
                Case Triangulator.cKrigingConstants.KG_Nugget
                    Return .c0
                Case Triangulator.cKrigingConstants.KG_TotalVariograms
                    Return .Nst
                Case Triangulator.cKrigingConstants.KG_VariogramType1
                    Return .It(1)
                Case Triangulator.cKrigingConstants.KG_VariogramType2
                    Return .It(2)
                Case Triangulator.cKrigingConstants.KG_VariogramType3
                    Return .It(3)
                Case Triangulator.cKrigingConstants.KG_VariogramType4
                    Return .It(4)
                Case Triangulator.cKrigingConstants.KG_Scale1
                    Return .cc(1)
                Case Triangulator.cKrigingConstants.KG_Scale2
                    Return .cc(2)
                Case Triangulator.cKrigingConstants.KG_Scale3
                    Return .cc(3)
                Case Triangulator.cKrigingConstants.KG_Scale4
                    Return .cc(4)
                Case Triangulator.cKrigingConstants.KG_Azimuth1
                    Return .ang(1)
                Case Triangulator.cKrigingConstants.KG_Azimuth2
                    Return .ang(2)
                Case Triangulator.cKrigingConstants.KG_Azimuth3
                    Return .ang(3)
                Case Triangulator.cKrigingConstants.KG_Azimuth4
                    Return .ang(4)
                Case Triangulator.cKrigingConstants.KG_Coeff1
                    Return .aa(1)
                Case Triangulator.cKrigingConstants.KG_Coeff2
                    Return .aa(2)
                Case Triangulator.cKrigingConstants.KG_Coeff3
                    Return .aa(3)
                Case Triangulator.cKrigingConstants.KG_Coeff4
                    Return .aa(4)
                Case Triangulator.cKrigingConstants.KG_Aniso1
                    Return .a2(1)
                Case Triangulator.cKrigingConstants.KG_Aniso2
                    Return .a2(2)
                Case Triangulator.cKrigingConstants.KG_Aniso3
                    Return .a2(3)
                Case Triangulator.cKrigingConstants.KG_Aniso4
                    Return .a2(4)
                Case Triangulator.cKrigingConstants.KG_xCells
                    Return .xCells
                Case Triangulator.cKrigingConstants.KG_yCells
                    Return .yCells

            End Select

        End With
    End Function
    ''' <summary>
    ''' Estimates dz/dx and dz/dy at every node of a uniform grid, using central differences inside
    ''' and one-sided differences on edges and corners. The parameters hide the module fields of the
    ''' same names, so the method works only on the arrays passed in. Spacing is read from the first
    ''' three coordinates, so XI and YI must be evenly spaced, and NXI and NYI at least 3. Example:
    ''' ZI values 10, 14, 20 at x 0, 5, 10 give Dx 1.0 at node 2 and 0.8 at node 1.
    ''' </summary>
    Public Sub Gradiente_2D(ByRef XI() As Double, ByRef YI() As Double, ByRef ZI(,) As Double, _
    ByVal NXI As Integer, NYI As Integer, ByRef Grad(,) As Grad_Type)
        Dim Dx As Double
        Dim DX1 As Double
        Dim DY As Double
        Dim DY1 As Double
        Dim ix As Integer, iy As Integer

        ' Dx and DY are one grid spacing; DX1 and DY1 are two spacings, the span of a central
        ' difference.
        Dx = XI(2) - XI(1)
        DX1 = XI(3) - XI(1)
        DY = YI(2) - YI(1)
        DY1 = YI(3) - YI(1)

        For iy = 2 To NYI - 1

            For ix = 2 To NXI - 1
                Grad(ix, iy).Dx = (ZI(ix + 1, iy) - ZI(ix - 1, iy)) / DX1
                Grad(ix, iy).Dy = (ZI(ix, iy + 1) - ZI(ix, iy - 1)) / DY1
            Next
        Next
        ' Bottom and top rows: central in x, one-sided in y, reaching into the grid.
        For ix = 2 To NXI - 1
            Grad(ix, 1).Dx = (ZI(ix + 1, 1) - ZI(ix - 1, 1)) / DX1
            Grad(ix, 1).Dy = (ZI(ix, 2) - ZI(ix, 1)) / DY
            Grad(ix, NYI).Dx = (ZI(ix + 1, NYI) - ZI(ix - 1, NYI)) / DX1
            Grad(ix, NYI).Dy = (ZI(ix, NYI) - ZI(ix, NYI - 1)) / DY

        Next
        ' Left and right columns: one-sided in x, central in y.
        For iy = 2 To NYI - 1
            Grad(1, iy).Dx = (ZI(2, iy) - ZI(1, iy)) / Dx
            Grad(1, iy).Dy = (ZI(1, iy + 1) - ZI(1, iy - 1)) / DY1
            Grad(NXI, iy).Dx = (ZI(NXI, iy) - ZI(NXI - 1, iy)) / Dx
            Grad(NXI, iy).Dy = (ZI(NXI, iy + 1) - ZI(NXI, iy - 1)) / DY1
        Next
        ' Each corner uses one-sided differences in both directions.
        Grad(1, 1).Dx = (ZI(2, 1) - ZI(1, 1)) / Dx
        Grad(1, 1).Dy = (ZI(1, 2) - ZI(1, 1)) / DY
        Grad(NXI, 1).Dx = (ZI(NXI, 1) - ZI(NXI - 1, 1)) / Dx
        Grad(NXI, 1).Dy = (ZI(NXI, 2) - ZI(NXI, 1)) / DY
        Grad(NXI, NYI).Dx = (ZI(NXI, NYI) - ZI(NXI - 1, NYI)) / Dx
        Grad(NXI, NYI).Dy = (ZI(NXI, NYI) - ZI(NXI, NYI - 1)) / DY
        Grad(1, NYI).Dx = (ZI(2, NYI) - ZI(1, NYI)) / Dx
        Grad(1, NYI).Dy = (ZI(1, NYI) - ZI(1, NYI - 1)) / DY

    End Sub
    ''' <summary>
    ''' Runs one kriging pass over the loaded data and turns the node heights into RetQuad. It
    ''' relies on K_GetKriging having set ND, xd, yd, zd, NXI and NYI. On an error or a flat result
    ''' it returns without touching RetQuad.
    ''' </summary>
    Private Sub Do_KTB2D()
        Dim XMin As Double, XMax As Double, YMin As Double, YMax As Double
        GrigliaDiInterpolazione(XMin, XMax, YMin, YMax)
        ' This spacing puts node 1 on the minimum and node NXI on the maximum. Example: x from 0
        ' to 120 with 25 nodes gives Dx 5.
        Dim Dx As Double = (XMax - XMin) / (NXI - 1)
        Dim Dy As Double = (YMax - YMin) / (NYI - 1)
        ' Passing 0 as IER keeps KTB2D's debug file closed. On return, lIER carries the error
        ' code.
        Dim lIER As Integer = 0
        KTB2D(ND, xd, yd, zd, Par, NXI, XMin, Dx, NYI, YMin, Dy, ZI, lIER)
        If lIER <> 0 Then
            MsgBox("Error " & lIER & " in KTB2D", vbCritical)
            Exit Sub
        End If

        Dim ZMin As Double, ZMax As Double
        Dim ix As Integer, iy As Integer
        Dim xi1 As Double, XI2 As Double, yi1 As Double, yi2 As Double
        Dim z11 As Double, z21 As Double
        Dim z22 As Double, z12 As Double

        ' The range covers all nodes, including -999 markers. A zero range means there is no
        ' relief, so no mesh is built.
        ZMin = ZI(1, 1)
        ZMax = ZI(1, 1)
        For ix = 1 To NXI
            For iy = 1 To NYI
                ZMin = Min(ZMin, ZI(ix, iy))
                ZMax = Max(ZMax, ZI(ix, iy))
            Next
        Next

        If ZMin = ZMax Then
            MsgBox("Non ci sono dislivelli")
            Exit Sub
        End If

        RetQuad = New QuadMesh

        ' Builds one quad per cell, so 25 by 25 nodes give 24 * 24 = 576 quads. Corners run
        ' (x1,y1), (x2,y1), (x2,y2), (x1,y2), which is counterclockwise with y pointing up.
        ' Coordinates are rebuilt from XMin and Dx the same way GrigliaDiInterpolazione fills XI.
        For iy = 1 To NYI - 1
            yi1 = YMin + Dy * (iy - 1)
            yi2 = yi1 + Dy

            For ix = 1 To NXI - 1
                xi1 = XMin + Dx * (ix - 1)
                XI2 = xi1 + Dx
                z11 = ZI(ix, iy)
                z21 = ZI(ix + 1, iy)
                z22 = ZI(ix + 1, iy + 1)
                z12 = ZI(ix, iy + 1)
                RetQuad.AddQuad(xi1, yi1, z11, XI2, yi1, z21, XI2, yi2, z22, xi1, yi2, z12)
            Next ix
        Next iy

    End Sub

    ''' <summary>
    ''' Finds the data extents and widens them by est times the span on each side. It returns the x
    ''' range through A and b, and the y range through C and d. It then allocates XI, YI, ZI, ZC and
    ''' Grad for NXI by NYI nodes. Example: x from 0 to 100 with est 0.1 gives A = -10 and b = 110.
    ''' </summary>
    Private Sub GrigliaDiInterpolazione(ByRef A As Double, ByRef b As Double, ByRef C As Double, _
    ByRef d As Double,
Optional ByVal est As Double = 0)

        ReDim Preserve xd(ND)
        ReDim Preserve yd(ND)
        ' The scan starts at index 0, which is why K_GetKriging copies point 1 into that slot.
        A = DMINVAL(xd)
        b = DMAXVAL(xd)
        C = DMINVAL(yd)
        d = DMAXVAL(yd)
        Dim ix As Integer, iy As Integer
        Dim X0 As Double = b - A
        A = A - est * X0
        b = b + est * X0
        Dim Y0 As Double = d - C
        C = C - est * Y0
        d = d + est * Y0
        ' These arrays are used from index 1 and start cleared to zero.
        ReDim XI(NXI)
        ReDim YI(NYI)
        ReDim ZI(NXI, NYI)
        ReDim ZC(NXI, NYI)

        ReDim Grad(NXI, NYI)

        X0 = (b - A) / (NXI - 1)
        For ix = 1 To NXI
            XI(ix) = A + (ix - 1) * X0
        Next
        Y0 = (d - C) / (NYI - 1)
        For iy = 1 To NYI
            YI(iy) = C + (iy - 1) * Y0
        Next
    End Sub

    ''' <summary>
    ''' Sets the scalar defaults: a 25 by 25 grid, trimming limits wide enough to keep any ordinary
    ''' value, and one discretization point per direction (kriging at the node itself). It also sets
    ''' 4 to 8 neighbours, ordinary kriging (ktype 1), the simple-kriging mean and the nugget.
    ''' Radius and the structure settings Nst, It, cc, ang, aa and a2 keep whatever they held.
    ''' </summary>
    Public Sub K_ParametriDiDefault()
        With Par
            .xCells = 25
            .yCells = 25
            .tmin = -1.0E+21
            .tmax = 1.0E+21
            .nxdis = 1
            .nydis = 1
            .ndmin = 4
            .ndmax = 8
            .ktype = 1
            .skmean = 2.302
            .c0 = 2

        End With
    End Sub

    ''' <summary>
    ''' Returns the largest argument, compared late-bound as Object and converted to Integer on
    ''' return. At least one argument is required.
    ''' </summary>
    Private Function MAX0(ParamArray vD()) As Integer
        Dim ik As Integer
        Dim i0 As Integer
        i0 = LBound(vD)
        Dim ia As Object
        ia = vD(i0)
        For ik = i0 + 1 To UBound(vD)
            If ia < vD(ik) Then
                ia = vD(ik)
            End If
        Next
        MAX0 = ia

    End Function
    ''' <summary>
    ''' Returns the smallest element from LBound to UBound. The array needs at least one element.
    ''' </summary>
    Private Function DMINVAL(ByRef dVet() As Double) As Double
        Dim II As Integer
        Dim i0 As Integer
        Dim LVV As Double
        i0 = LBound(dVet)
        LVV = dVet(i0)
        For II = i0 + 1 To UBound(dVet)
            If LVV > dVet(II) Then LVV = dVet(II)
        Next

        DMINVAL = LVV
    End Function
    ''' <summary>
    ''' Returns the largest element from LBound to UBound. The array needs at least one element.
    ''' </summary>
    Private Function DMAXVAL(ByRef dVet() As Double) As Double
        Dim II As Integer
        Dim i0 As Integer
        Dim LVV As Double
        i0 = LBound(dVet)
        LVV = dVet(i0)
        For II = i0 + 1 To UBound(dVet)
            If LVV < dVet(II) Then LVV = dVet(II)
        Next

        DMAXVAL = LVV

    End Function

    ''' <summary>
    ''' Solves symmetric linear systems by Gaussian elimination without pivoting. A holds each
    ''' matrix as its upper triangle packed column by column: element (i, j) with i &lt;= j sits at
    ''' j(j-1)/2 + i, with NNEQ values per matrix and Nright matrices in a row. R holds Nsb
    ''' right-hand sides per matrix, and s receives the solutions; A and R are both overwritten.
    ''' Ising is 0 on success, -1 when NEQ &lt;= 1, or else the index of the first diagonal whose
    ''' magnitude falls below EPSLON.
    ''' </summary>
    Private Sub KSOL(ByVal Nright As Integer, ByVal NEQ As Integer, ByVal Nsb As Integer, _
    ByRef A() As Double, ByRef R() As Double, ByRef s() As Double, ByRef Ising As Integer)

        Dim L1Mult As Integer
        Dim LRHS As Integer
        Dim LMain As Integer
        Dim Lpiv As Integer
        Dim Lhold As Integer
        Dim ir As Integer
        Dim jj As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m1 As Integer
        Dim im As Integer
        Dim ik As Integer
        Dim Pivot As Double
        Dim kd As Integer
        Dim Temp As Double
        Dim INDX As Integer
        Dim NNEQ As Integer
        Dim NNS As Integer
        Dim ip As Integer
        Const EPSLON As Double = 0.0000001

        If (NEQ <= 1) Then
            Ising = -1
            Exit Sub
        End If
        Ising = 0
        ' Packed size of one matrix. The product of two consecutive integers is even, so the
        ' division is exact; NEQ 3 gives 6.
        NNEQ = NEQ * (NEQ + 1) / 2
        NNS = Nsb * NEQ
        m1 = NEQ - 1
        LMain = 0
        ' Forward elimination. LMain walks the diagonal at k(k+1)/2, which is 1, 3, 6 for NEQ 3.
        For k = 1 To m1 Step 1
            LMain = LMain + k
            ' A near-zero pivot stops the solve and reports its column.
            If (Math.Abs(A(LMain)) < EPSLON) Then
                Ising = k
                Exit Sub
            End If
            Lpiv = k - 1
            For ir = 1 To Nright Step 1
                LRHS = NNS * (ir - 1)
                Lhold = LMain + NNEQ * (ir - 1)
                Temp = 1.0# / A(Lhold)
                INDX = 0
                ' Subtracts Pivot times row k from each later row, both in the packed triangle and
                ' in every right-hand side.
                For i = k To m1 Step 1
                    ik = Lhold
                    Lhold = Lhold + i
                    Pivot = A(Lhold) * Temp
                    INDX = INDX + 1
                    kd = Lhold - Lpiv
                    For j = i To m1 Step 1
                        kd = kd + j
                        ik = ik + j
                        A(kd) = A(kd) - Pivot * A(ik)
                    Next
                    For ip = k To NNS Step NEQ
                        L1Mult = ip + INDX + LRHS
                        im = ip + LRHS

                        R(L1Mult) = R(L1Mult) - Pivot * R(im)

                    Next
                Next
            Next
        Next

        ' kd was left on the last diagonal of the last matrix; ik steps back to the same diagonal
        ' of the first matrix, which is position 6 for NEQ 3.
        ik = kd - NNEQ * (Nright - 1)
        If (Math.Abs(A(ik)) < EPSLON) Then
            Ising = NEQ
            Exit Sub
        End If

        ' Back substitution, last unknown first; each s value subtracts the already-solved later
        ' unknowns before dividing by its diagonal.
        For ir = 1 To Nright Step 1
            LRHS = NNS * (ir - 1)
            kd = ik + NNEQ * (ir - 1)
            Temp = 1.0# / A(kd)
            For jj = NEQ To NNS Step NEQ

                im = jj + LRHS

                s(im) = R(im) * Temp
            Next
            i = NEQ
            Lhold = kd
            For INDX = 1 To m1 Step 1
                Lhold = Lhold - i
                Temp = 1.0# / A(Lhold)
                i = i - 1

                For jj = i To NNS Step NEQ

                    im = jj + LRHS

                    ip = im
                    Pivot = R(ip)
                    kd = Lhold
                    For j = i To m1 Step 1
                        kd = kd + j
                        ip = ip + 1
                        Pivot = Pivot - A(kd) * s(ip)
                    Next
                    s(im) = Pivot * Temp

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Kriges every node of an nx by ny grid with origin (XMN, YMN) and spacing xsiz, ysiz, using
    ''' ND data points at indices 1 to ND. Each estimate goes to z(ix, iy), or -999 when the node
    ''' cannot be estimated. IER is first read as a debug switch: a value above 0 writes Debug.txt
    ''' in the application folder. It is then set to the result: 0 success, 1 more than 10000
    ''' points, 2 ndmax above 120, 3 Nst above 4, 4 a power structure with aa outside 0 to 2, 5 more
    ''' than 64 discretization points.
    ''' </summary>
    Public Sub KTB2D(ByVal ND As Integer, ByRef xd() As Double, _
    ByRef yd() As Double, ByRef zd() As Double, ByRef Par As ParType, _
    ByVal nx As Integer, ByVal XMN As Double, _
    ByVal xsiz As Double, ByVal ny As Integer, ByVal YMN As Double, ByVal ysiz As Double, _
    ByRef z(,) As Double, ByRef IER As Integer)

        '  MAXDIS:  Maximum number of discretization points for a block
        Const MAXDIS As Integer = 64
        Const EPSLON As Double = 0.0000001
        ' Marker for unestimated nodes; only values above it are counted as estimates.
        Const UNEST As Double = -999.0

        Dim nums(120) As Integer
        Dim i As Integer, j As Integer, ix As Integer, iy As Integer, id As Integer
        Dim ndb As Integer, NDr As Integer, na As Integer, neq As Integer, nk As Integer
        Dim na1 As Integer, n1 As Integer, k1 As Integer, jk As Integer, jj As Integer, j1 As Integer
        Dim iin As Integer, p As Integer, ind As Integer
        Dim NUMK As Integer
        Dim DBGFL_LUN As Short
        Dim IDBG As Integer
        Dim ising As Integer
        Dim xdat(10000) As Double
        Dim ydat(10000) As Double
        Dim vr(10000) As Double
        Dim xdb(MAXDIS) As Double
        Dim ydb(MAXDIS) As Double
        Dim xa(120) As Double
        Dim ya(120) As Double
        Dim vra(120) As Double
        Dim dist(120) As Double
        Dim PMX As Double
        Dim anis(4) As Double
        Dim r(121) As Double
        Dim rr(121) As Double
        Dim s(121) As Double
        ' Packed storage for up to 121 equations, which is ndmax 120 plus the unbiasedness row.
        ' That needs 121 * 122 / 2 = 7381 values.
        Dim A(14641) As Double
        Dim cov As Double, cb1 As Double, ydis As Double, yloc As Double, ss As Double
        Dim xloc As Double, xdis As Double, cbb As Double, rad2 As Double, unbias As Double
        Dim sumw As Double, yy As Double, estv As Double, h2 As Double, av As Double
        Dim ak As Double, vk As Double, dx As Double, dy As Double, est As Double
        Dim xx As Double, cb As Double, vrr As Double
        ' True only for the first COVA2 call, which builds COVA2's static rotation matrices and
        ' Cmax for this Par.
        Dim First As Boolean = True

        PMX = 9999.0
        IDBG = IER
        If IDBG > 0 Then
            DBGFL_LUN = FreeFile()
            FileOpen(DBGFL_LUN, My.Application.Info.DirectoryPath & "\Debug.txt", OpenMode.Output)
        End If

        If ND > 10000 Then
            If IDBG > 0 Then PrintLine(DBGFL_LUN, " ERROR: Exceeded available memory for data")
            IER = 1
            Exit Sub
        End If
        '  Set the IER flag to 0 (no errors):
        '  ----------------------------------
        IER = 0

        '  Perform various checks on the input parameters:
        '  -----------------------------------------------
        If Par.ndmin < 0 Then Par.ndmin = 0

        If Par.ndmax > 120 Then
            If IDBG > 0 Then PrintLine(DBGFL_LUN, "ndmax is too big - modify PARAMETERS")
            IER = 2
            Exit Sub
        End If

        ' With Nst 0 only the nugget remains. A negative Nst installs one spherical structure with
        ' zero scale.
        If Par.Nst > 4 Then
            If IDBG > 0 Then PrintLine(DBGFL_LUN, "nst is too big - modify PARAMETERS")
            IER = 3
            Exit Sub
        Else
            If Par.Nst < 0 Then
                Par.Nst = 1
                Par.It(1) = 1
                Par.cc(1) = 0.0
                Par.ang(1) = 0.0
                Par.aa(1) = 0.0
                anis(1) = 0.0
            Else
                For i = 1 To Par.Nst
                    ' anis is the ratio of the minor range a2 to the major range aa, and COVA2
                    ' uses it to stretch the minor axis. Example: aa 100 and a2 50 give 0.5.
                    anis(i) = Par.a2(i) / Par.aa(i)

                    If Par.It(i) = 4 AndAlso (Par.aa(i) < 0.0 Or Par.aa(i) > 2.0) Then
                        If IDBG > 0 Then PrintLine(DBGFL_LUN, "INVALID power variogram")
                        IER = 4
                        Exit Sub
                    End If
                Next
            End If
        End If

        '  Keep the data within the trimming limits:
        av = 0.0
        ss = 0.0
        NDr = 0
        ' Keeps values within tmin to tmax inclusive, compacting them into xdat, ydat and vr at
        ' indices 1 to NDr. av and ss collect the sum and the sum of squares, which become a mean
        ' and variance only for the debug file.
        For i = 1 To ND
            vrr = zd(i)
            If Not (vrr < Par.tmin Or vrr > Par.tmax) Then
                NDr = NDr + 1
                xdat(NDr) = xd(i)
                ydat(NDr) = yd(i)
                vr(NDr) = vrr

                av = av + vrr
                ss = ss + vrr * vrr
            End If
        Next

        If IDBG > 0 Then
            PrintLine(DBGFL_LUN, "tmin,tmax", Par.tmin, Par.tmax)
            PrintLine(DBGFL_LUN, "xmn,ymn", XMN, YMN)
            PrintLine(DBGFL_LUN, "xsiz,ysiz", xsiz, ysiz)
            PrintLine(DBGFL_LUN, "nxdis,nydis", Par.nxdis, Par.nydis)
            PrintLine(DBGFL_LUN, "ndmin", Par.ndmin)
            PrintLine(DBGFL_LUN, "ndmax", Par.ndmax)
            PrintLine(DBGFL_LUN, "radius", Par.Radius)
            PrintLine(DBGFL_LUN, "ktype", Par.ktype)
            PrintLine(DBGFL_LUN, "skmean", Par.skmean)
            PrintLine(DBGFL_LUN, "nst", Par.Nst)
            PrintLine(DBGFL_LUN, "c0", Par.c0)
            For i = 1 To Par.Nst
                PrintLine(DBGFL_LUN, "it ", i, Par.It(i))
                PrintLine(DBGFL_LUN, "cc ", i, Par.cc(i))
                PrintLine(DBGFL_LUN, "ang", i, Par.ang(i))
                PrintLine(DBGFL_LUN, "aa ", i, Par.aa(i))
                PrintLine(DBGFL_LUN, "a2 ", i, Par.a2(i))
            Next

            PrintLine(DBGFL_LUN, "NDr,nx,ny", NDr, nx, ny)
            For id = 1 To NDr
                PrintLine(DBGFL_LUN, id, xdat(id), ydat(id), vr(id))
            Next
            ' Taking the larger of NDr and 1 avoids dividing by zero when no value survived
            ' trimming.
            av = av / DMAX1(CDbl(NDr), 1.0)
            ss = ss / DMAX1(CDbl(NDr), 1.0) - av * av
            PrintLine(DBGFL_LUN, "av,ss", av, ss)
        End If

        ndb = Par.nxdis * Par.nydis
        If ndb > MAXDIS Then
            If IDBG > 0 Then
                PrintLine(DBGFL_LUN, "ERROR KB2D: Too many discretization points.")
                PrintLine(DBGFL_LUN, "            Increase MAXDIS")
                PrintLine(DBGFL_LUN, "            or lower n[xy]dis.")
            End If
            IER = 5
            Exit Sub
        End If

        '  Create and load the discretization point offset arrays:
        '  -------------------------------------------------------
        xdis = xsiz / DMAX1(CDbl(Par.nxdis), 1.0)
        ' Splits the xsiz by ysiz cell into nxdis by nydis points centred on the node. Example:
        ' xsiz 10 and nxdis 2 give xdis 5, a start of -7.5 and offsets -2.5 and 2.5. With nxdis 1
        ' the single offset is 0, so the node itself is kriged.
        ydis = ysiz / DMAX1(CDbl(Par.nydis), 1.0)
        xloc = -0.5 * (xsiz + xdis)
        i = 0
        For ix = 1 To Par.nxdis
            xloc = xloc + xdis
            yloc = -0.5 * (ysiz + ydis)
            For iy = 1 To Par.nydis
                yloc = yloc + ydis
                i = i + 1
                xdb(i) = xloc
                ydb(i) = yloc
            Next
        Next

        '  Initialize the block covariance and the unbias constant:
        cbb = 0.0
        rad2 = Par.Radius * Par.Radius
        ' This first call passes First = True to set up COVA2. A zero separation returns Cmax, the
        ' nugget plus all scales, which also serves as the unbias constant.
        cov = COVA2(xdb(1), ydb(1), xdb(1), ydb(1), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
        unbias = cov
        First = False
        If ndb <= 1 Then
            cbb = cov
        Else
            ' Averages the covariance over every pair of discretization points, subtracting the
            ' nugget on the i = j pairs.
            For i = 1 To ndb
                For j = 1 To ndb
                    cov = COVA2(xdb(i), ydb(i), xdb(j), ydb(j), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                    If i = j Then cov = cov - Par.c0
                    cbb = cbb + cov
                Next
            Next
            cbb = cbb / (ndb * ndb)
        End If

        '  MAIN LOOP OVER ALL THE BLOCKS IN THE GRID:
        '  ------------------------------------------
        nk = 0
        ak = 0.0
        vk = 0.0
        ' Node (ix, iy) sits at XMN + (ix - 1) * xsiz, YMN + (iy - 1) * ysiz.
        For iy = 1 To ny
            yloc = YMN + (iy - 1) * ysiz
            For ix = 1 To nx
                xloc = XMN + (ix - 1) * xsiz

                '  Find the nearest samples within the search radius:
                na = 0
                ' Resets the neighbour list: up to ndmax indices in nums, with their squared
                ' distances in dist, kept in increasing order.
                For i = 1 To Par.ndmax
                    dist(i) = 1.0E+20
                    nums(i) = 0
                Next
                For id = 1 To NDr
                    dx = xdat(id) - xloc
                    dy = ydat(id) - yloc
                    h2 = dx * dx + dy * dy
                    ' Squared distances are compared with Radius squared, so a point exactly on
                    ' the radius is kept. When the list is full, a point farther than the current
                    ' last entry is skipped. Otherwise it replaces the last entry, or is appended
                    ' while there is room, and is then moved into place.
                    If Not (h2 > rad2) Then
                        If na <> Par.ndmax OrElse Not (h2 > dist(na)) Then
                            If na < Par.ndmax Then na = na + 1
                            nums(na) = id
                            dist(na) = h2
                            If na <> 1 Then
                                '  Sort samples found thus far in increasing order of distance:
                                na1 = na - 1
                                ' At the first entry farther than the new point, entries k1 to na
                                ' - 1 shift one place down and the new point takes slot k1.
                                ' Example: dist 1, 4, 9 with ndmax 3 and h2 2 first becomes 1, 4,
                                ' 2, then 1, 2, 4.
                                For n1 = 1 To na1
                                    k1 = n1
                                    If h2 < dist(n1) Then
                                        jk = 0
                                        For jj = k1 To na1
                                            j = na1 - jk
                                            jk = jk + 1
                                            j1 = j + 1
                                            dist(j1) = dist(j)
                                            nums(j1) = nums(j)
                                        Next
                                        dist(k1) = h2
                                        nums(k1) = id
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                ' Too few neighbours, so the node gets -999.
                If na < Par.ndmin Then
                    If IDBG > 0 Then
                        PrintLine(DBGFL_LUN, "Block ", ix, iy, " not estimated")
                    End If
                    est = UNEST
                    estv = UNEST
                Else
                    '  Put the nearest samples into xa, ya, vra:
                    For p = 1 To na
                        ind = nums(p)
                        xa(p) = xdat(ind)
                        ya(p) = ydat(ind)
                        vra(p) = vr(ind)
                    Next

                    ' With one neighbour no system is solved. cb is the sample-to-block covariance
                    ' averaged over the discretization points, minus the nugget wherever a point
                    ' coincides with the sample. Simple kriging (ktype 0) weights the sample by cb
                    ' / cbb and gives the remaining weight to skmean. Otherwise the estimate is
                    ' the sample value itself.
                    If na = 1 Then
                        '  Handle the situation of only one sample:
                        cb1 = COVA2(xa(1), ya(1), xa(1), ya(1), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                        xx = xa(1) - xloc
                        yy = ya(1) - yloc
                        If ndb <= 1 Then
                            cb = COVA2(xx, yy, xdb(1), ydb(1), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                        Else
                            cb = 0.0
                            For i = 1 To ndb
                                cb = cb + COVA2(xx, yy, xdb(i), ydb(i), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                                dx = xx - xdb(i)
                                dy = yy - ydb(i)
                                If dx * dx + dy * dy < EPSLON Then cb = cb - Par.c0
                            Next
                            cb = cb / ndb
                        End If
                        If Par.ktype = 0 Then
                            s(1) = cb / cbb
                            est = s(1) * vra(1) + (1.0 - s(1)) * Par.skmean
                            estv = cbb - s(1) * cb
                        Else
                            est = vra(1)
                            estv = cbb - 2.0 * cb + cb1
                        End If
                    Else
                        '  Handle the situation of more than one sample:
                        neq = na + Par.ktype
                        NUMK = (neq + 1) * neq / 2
                        iin = 0
                        For j = 1 To na
                            For i = 1 To j
                                iin = iin + 1
                                A(iin) = COVA2(xa(i), ya(i), xa(j), ya(j), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                            Next
                            xx = xa(j) - xloc
                            yy = ya(j) - yloc
                            If ndb <= 1 Then
                                cb = COVA2(xx, yy, xdb(1), ydb(1), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                            Else
                                cb = 0.0
                                For j1 = 1 To ndb
                                    cb = cb + COVA2(xx, yy, xdb(j1), ydb(j1), Par.Nst, Par.c0, PMX, Par.cc, Par.aa, Par.It, Par.ang, anis, First)
                                    dx = xx - xdb(j1)
                                    dy = yy - ydb(j1)
                                    If dx * dx + dy * dy < EPSLON Then cb = cb - Par.c0
                                Next
                                cb = cb / ndb
                            End If
                            ' rr keeps a copy of the right-hand side, because KSOL overwrites r
                            ' during elimination and the variance needs the original values.
                            r(j) = cb
                            rr(j) = r(j)
                        Next

                        '  Set the unbiasedness constraint:
                        If Par.ktype = 1 Then
                            For i = 1 To na
                                iin = iin + 1
                                A(iin) = unbias
                            Next
                            iin = iin + 1
                            A(iin) = 0.0
                            r(neq) = unbias
                            rr(neq) = r(neq)
                        End If

                        '  Solve the Kriging System:
                        KSOL(1, neq, 1, A, r, s, ising)
                        ' A singular system leaves the node unestimated.
                        If ising <> 0 Then
                            If IDBG > 0 Then
                                PrintLine(DBGFL_LUN, "WARNING KB2D: singular matrix")
                                PrintLine(DBGFL_LUN, "              for block", ix, iy)
                            End If
                            est = UNEST
                            estv = UNEST
                        Else
                            ' The estimate is the weighted sum of the neighbours. The variance
                            ' starts from cbb and loses each weight times its original covariance,
                            ' plus the Lagrange term for ordinary kriging. In simple kriging the
                            ' unused weight 1 - sumw goes to skmean.
                            est = 0.0
                            estv = cbb
                            sumw = 0.0
                            If Par.ktype = 1 Then estv = estv - s(na + 1)
                            For i = 1 To na
                                sumw = sumw + s(i)
                                est = est + s(i) * vra(i)
                                estv = estv - s(i) * rr(i)
                            Next
                            If Par.ktype = 0 Then est = est + (1.0 - sumw) * Par.skmean
                        End If
                    End If
                End If

                ' nk, ak and vk count the estimated nodes and sum their values and squared values.
                z(ix, iy) = est
                If est > UNEST Then
                    nk = nk + 1
                    ak = ak + est
                    vk = vk + est * est
                End If
            Next
        Next

        If IDBG > 0 Then FileClose(DBGFL_LUN)

    End Sub
    ''' <summary>
    ''' Returns the covariance between points (x1, y1) and (x2, y2), built from a nugget c0 plus Nst
    ''' nested structures. The rotation matrices and the zero-distance value Cmax are Static and
    ''' rebuilt only when First is True, so the first call for a new Par must pass True. Below a
    ''' separation of about 0.0003 it returns Cmax. Beyond that the nugget drops out and each
    ''' structure adds its own term.
    ''' </summary>
    Private Function COVA2(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, _
                            ByVal Nst As Integer, ByVal c0 As Double, ByVal PMX As Double,
                            ByRef cc() As Double, ByRef aa() As Double, ByRef It() As Integer, ByRef ang() As Double, _
                            ByRef anis() As Double, ByVal First As Boolean) As Double
        Const DEG2RAD As Double = 0.017453292519943278
        Const EPSLON As Double = 0.0000001
        Static rotmat(,) As Double = New Double(4, 4) {}
        Static Cmax As Double
        Dim Dx As Double
        Dim DY As Double
        Dim dx1 As Double
        Dim dy1 As Double
        Dim h As Double
        Dim hr As Double
        Dim cov1 As Double
        Dim [IS] As Integer

        If First Then
            Cmax = c0

            For [IS] = 1 To Nst
                ' Structure IS is rotated by 90 - ang degrees. Example: ang 0 gives cos 0 and sin
                ' 1, so dx1 = DY and dy1 = -Dx / anis, which puts the major axis along y.
                Dx = (90.0 - ang([IS])) * DEG2RAD
                rotmat(1, [IS]) = Math.Cos(Dx)
                rotmat(2, [IS]) = Math.Sin(Dx)
                rotmat(3, [IS]) = -Math.Sin(Dx)
                rotmat(4, [IS]) = Math.Cos(Dx)
                If It([IS]) = 4 Then
                    ' A power structure adds PMX to Cmax instead of its scale cc.
                    Cmax = Cmax + PMX
                Else
                    Cmax = Cmax + cc([IS])
                End If

            Next [IS]

        End If
        Dx = x2 - x1
        DY = y2 - y1
        If Dx * Dx + DY * DY < EPSLON Then
            COVA2 = Cmax
        Else
            COVA2 = 0.0
            For [IS] = 1 To Nst
                dx1 = Dx * rotmat(1, [IS]) + DY * rotmat(2, [IS])
                ' Dividing the minor-axis component by anis turns the anisotropic distance into an
                ' isotropic one, so aa acts as the range in both directions.
                dy1 = (Dx * rotmat(3, [IS]) + DY * rotmat(4, [IS])) / anis([IS])

                h = Math.Sqrt(DMAX1(dx1 * dx1 + dy1 * dy1, 0.0))
                ' Type 1 is spherical and gives zero at and beyond the range aa. Example: cc 1, aa
                ' 10 and h 5 give hr 0.5 and 1 - 0.5 * 1.375 = 0.3125.
                If It([IS]) = 1 Then
                    hr = h / aa([IS])
                    If hr < 1.0 Then
                        COVA2 = COVA2 + cc([IS]) * (1.0 - hr * (1.5 - 0.5 * hr * hr))
                    End If

                ElseIf It([IS]) = 2 Then
                    ' Type 2 is exponential, decaying by a factor of e for each aa of distance.
                    COVA2 = COVA2 + cc([IS]) * Math.Exp(-h / aa([IS]))
                ElseIf It([IS]) = 3 Then
                    ' Type 3 is Gaussian, using the square of h / aa.
                    cov1 = -(h * h) / (aa([IS]) * aa([IS]))
                    COVA2 = COVA2 + cc([IS]) * Math.Exp(cov1)
                Else
                    ' Any other type is treated as power: PMX minus cc times h to the power aa.
                    cov1 = PMX - (cc([IS]) * h ^ aa([IS]))
                    COVA2 = COVA2 + cov1
                End If
            Next [IS]
        End If
        Return COVA2

    End Function

    ''' <summary>
    ''' Returns the smallest argument, compared late-bound and converted to Double.
    ''' </summary>
    Private Function DMIN1(ByVal ParamArray vD()) As Double
        Dim ik As Integer
        Dim imin As Object
        Dim i0 As Integer
        i0 = LBound(vD)
        imin = vD(i0)
        For ik = i0 + 1 To UBound(vD)
            If imin > vD(ik) Then imin = vD(ik)
        Next
        DMIN1 = imin
    End Function
    ''' <summary>
    ''' Returns the largest argument, compared late-bound and converted to Double. KTB2D uses it to
    ''' keep a divisor at least 1, and COVA2 uses it to keep a square-root argument non-negative.
    ''' </summary>
    Public Function DMAX1(ByVal ParamArray vD()) As Double

        Dim ik As Integer
        Dim i0 As Integer
        i0 = LBound(vD)
        Dim ia As Object
        ia = vD(i0)
        For ik = i0 + 1 To UBound(vD)
            If ia < vD(ik) Then
                ia = vD(ik)
            End If
        Next
        DMAX1 = ia
    End Function

    ''' <summary>
    ''' Returns the distinct values of dV in order of first occurrence and sets lNV to their count.
    ''' It works on a copy from VB6.CopyArray, so dV keeps its content. Each value is compared for
    ''' exact equality with every later one, and a match is removed by shifting the tail left and
    ''' shortening ImV. Example: 3, 1, 3, 2, 1 gives 3, 1, 2 with lNV 3.
    ''' </summary>
    Private Function Decima(ByRef dV() As Double, Optional ByRef lNV As Integer = 0) As Double()
        Dim ImV1 As Integer = LBound(dV)
        Dim ImV As Integer = UBound(dV)
        Dim I As Integer, J As Integer, K As Integer
        Dim lV() As Double = VB6.CopyArray(dV)
        I = ImV1 - 1
        Do
            I = I + 1
            J = I + 1
            Do While J <= ImV
                If lV(I) = lV(J) Then
                    For K = J To ImV - 1
                        lV(K) = lV(K + 1)
                    Next K
                    ImV = ImV - 1
                Else
                    J = J + 1
                End If
            Loop
        Loop While I < ImV
        lNV = ImV - ImV1 + 1
        ReDim Preserve lV(ImV)
        Return VB6.CopyArray(lV)
    End Function

    ''' <summary>
    ''' Kriges the points of Source (a PointList, or a TriangleMesh through its vertices) onto a grid
    ''' of xCells by yCells nodes with the current parameters, and returns the quad mesh, or Nothing
    ''' when the kriging fails or gives a flat result.
    ''' </summary>
    Public Function K_GetKriging(ByVal Source As TriangleMesh) As QuadMesh
        Return K_GetKriging(Source.GetPointList())
    End Function

    ''' <summary>
    ''' Reads points 1 to Count from Source into xd, yd and zd, takes the grid size from Par, and
    ''' runs Do_KTB2D. RetQuad is cleared first, so a failed or flat run returns Nothing rather than
    ''' the previous mesh.
    ''' </summary>
    Public Function K_GetKriging(ByVal Source As PointList) As QuadMesh
        Dim i As Integer
        ND = Source.Count
        ReDim xd(ND)
        ReDim yd(ND)
        ReDim zd(ND)
        For i = 1 To ND
            Source.GetPoint(i, xd(i), yd(i), zd(i))
        Next
        ' KTB2D reads 1 to ND; slot 0 repeats the first point so the extents scan of
        ' GrigliaDiInterpolazione, which starts at 0, sees only data.
        If ND > 0 Then
            xd(0) = xd(1)
            yd(0) = yd(1)
            zd(0) = zd(1)
        End If
        ' Makes sure Par's arrays exist, even if no setting was ever made, before KTB2D reads
        ' them.
        Par.Initialize()
        NXI = Par.xCells
        NYI = Par.yCells
        RetQuad = Nothing
        Do_KTB2D()
        Return RetQuad
    End Function

End Module
