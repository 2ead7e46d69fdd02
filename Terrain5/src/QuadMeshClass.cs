/*
 * Wraps a creatable COM quad-mesh object whose four methods are extern calls forwarded by the
 * runtime to that object. AddQuad and GetQuad move a quad as twelve doubles, four corners of x, y
 * and z. GetTriangleMesh returns a TriangleMesh interface, and SaveToTXT writes to a file named by
 * a BSTR. Every parameter is by reference and marked [In, Out], so the caller's variables are
 * copied back after each call, and a failing HRESULT surfaces as a COMException.
 */
namespace Terrain5 {
    /// <summary>
    /// ComImport with this GUID makes new QuadMeshClass() activate the registered CLSID, so the
    /// GUID must match the registration. With ClassInterfaceType.None, callers reach the members
    /// through _QuadMesh and QuadMesh.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("BE45D495-C802-4A1C-9042-B0186D082177")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class QuadMeshClass : _QuadMesh, QuadMesh {
        /// <summary>
        /// Takes no arguments and returns a TriangleMesh interface, the same type that
        /// PointListClass.MC returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809344)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TriangleMesh GetTriangleMesh();

        /// <summary>
        /// File and TextureName are BSTRs, ScaleTo is a double, and all three are required. All are
        /// copied back into the caller's variables after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        public virtual extern void SaveToTXT([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string File, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double ScaleTo, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string TextureName);

        /// <summary>
        /// Corners go in the order x1, y1, z1 through x4, y4, z4. Swapping coordinates within a
        /// corner yields a different quad and raises no error here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern void AddQuad([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x4, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y4, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z4);

        /// <summary>
        /// Takes the same twelve coordinates as AddQuad, preceded by idx. Because they are by
        /// reference, the COM side can fill the caller's variables with the corners of the quad at
        /// that index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        public virtual extern void GetQuad([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int idx, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z3, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x4, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y4, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z4);
    }
}
