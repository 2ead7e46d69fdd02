using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Terrain5
{
    /// <summary>
    /// Declares a COM-imported coclass. Its extern methods have no managed bodies, so calls go to
    /// the registered COM object, and the TypeLib flag marks it as creatable.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [GuidAttribute("FC409B2D-0639-4D83-AD1E-2B342DA4A78E")]
    [ComImportAttribute]
    public class SolidMeshClass : _SolidMesh, SolidMesh
    {
        /// <summary>
        /// All three sizes are passed by reference in both directions, so callers must supply
        /// variables, and the COM side may overwrite them.
        /// </summary>
        [DispIdAttribute(1610809344)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Add3DBox([In][Out] ref double Width, [In][Out] ref double Height, [In][Out] ref double Depth);

        [DispIdAttribute(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void AddVertex([In][Out] ref double x, [In][Out] ref double y, [In][Out] ref double z);

        /// <summary>
        /// Returns a TriangleMesh interface. ExtendModel is optional and defaults to 0, but it is
        /// still passed by reference.
        /// </summary>
        [DispIdAttribute(1610809346)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        public virtual extern TriangleMesh ExtrudePointList([In][Out][MarshalAsAttribute(UnmanagedType.Interface)] ref PointList Pt, [In][Out] ref double Height, [In][Out] [Optional] [DefaultParameterValueAttribute(0)] ref int ExtendModel);

        /// <summary>
        /// The returned mesh arrives as a COM interface, not a managed copy.
        /// </summary>
        [DispIdAttribute(1610809347)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        public virtual extern TriangleMesh GetTriangleMesh();
    }
}
