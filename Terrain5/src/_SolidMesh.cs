/*
 * Declares the COM dual interface of a native solid mesh. It builds geometry from a box, single
 * vertices or a PointList extruded by a height, and returns the result as a TriangleMesh.
 */
namespace Terrain5
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, Guid("43C44067-9E61-46F1-BE16-478B9632F1FE")]
    public interface _SolidMesh
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Add3DBox([In, Out] ref double Width, [In, Out] ref double Height, [In, Out] ref double Depth);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void AddVertex([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);
        /// <summary>
        /// ExtrudePointList takes the outline PointList by reference and returns a TriangleMesh.
        /// Omitting ExtendModel passes 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh ExtrudePointList([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList Pt, [In, Out] ref double Height, [In, Out, Optional, DefaultParameterValue(0)] ref int ExtendModel);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh GetTriangleMesh();
    }
}
