/*
 * Declares the COM dual interface of a native quad mesh. AddQuad takes each quad as four corner
 * points, and GetQuad reads a quad back by index. SaveToTXT writes the mesh to a file, and
 * GetTriangleMesh returns a TriangleMesh interface.
 */
namespace Terrain5
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// Members bind to vtable slots in declaration order, so they must keep this order and this
    /// GUID to match the native interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, Guid("C0F5B712-D364-4338-B0C5-4C33E14DEDEB")]
    public interface _QuadMesh
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh GetTriangleMesh();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void SaveToTXT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File, [In, Out] ref double ScaleTo, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string TextureName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void AddQuad([In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref double x4, [In, Out] ref double y4, [In, Out] ref double z4);
        /// <summary>
        /// idx selects the quad, and its twelve corner coordinates are written into the caller's
        /// ref variables in the same x, y, z order that AddQuad takes.
        /// </summary>
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        void GetQuad([In, Out] ref int idx, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref double x4, [In, Out] ref double y4, [In, Out] ref double z4);
    }
}
