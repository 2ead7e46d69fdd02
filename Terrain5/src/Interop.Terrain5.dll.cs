/*
 * Declares managed bindings to a COM triangulation library, so that .NET code can create its
 * triangulator object and call it through COM. None of the methods has a managed body: each one is
 * an extern internal call that the runtime forwards to the COM object, which is matched by the
 * GUIDs and dispatch IDs in the attributes. Every parameter is passed by reference with In and Out
 * marshalling, so callers must supply variables and will see any values that the COM side writes
 * back. Meshes, point lists and collections cross the boundary as COM interface pointers, strings
 * as BSTRs and arrays as SAFEARRAYs.
 */
namespace Terrain5
{
    using VBA;

    /// <summary>
    /// Because of ComImport, constructing this class asks COM to create the object registered under
    /// the GUID below, and the runtime wraps that object. With ClassInterfaceType.None no class
    /// interface is generated, so the members are reached through _Triangulator and Triangulator.
    /// Each dispatch ID below must stay identical to the one in the COM type library, because
    /// late-bound callers look methods up by ID. The IDs are not consecutive, so leave the gaps in
    /// place.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FAppObject | System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | System.Runtime.InteropServices.TypeLibTypeFlags.FPreDeclId)]
    [System.Runtime.InteropServices.GuidAttribute("DAF50C81-90F6-4788-80A9-99BCC61A03FE")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class TriangulatorClass : _Triangulator, Triangulator
    {

        /// <summary>
        /// Returns a double that the COM object computes from three coordinate triples and the xp,
        /// yp pair. Since all eleven arguments are ref, literals cannot be passed, and the caller's
        /// variables may hold different values after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern double GetZFromPlane([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double x1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double y1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double z1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double x2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double y2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double z2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double x3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double y3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double z3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double xp, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double yp);

        /// <summary>
        /// Takes both meshes by reference as interface pointers and returns nothing. Any result can
        /// only show up through the objects passed in or through the references the COM side writes
        /// back into m1 and m2.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern void OptimizeMeshes([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TriangleMesh m1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TriangleMesh m2);

        /// <summary>
        /// The first eighteen arguments hold two coordinate triples per vertex for two triangles.
        /// The last six, xInt1 through zInt2, are marshalled back after the call, which is how two
        /// result points can reach the caller. How the int return value should be read is decided
        /// by the COM implementation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        public virtual extern int TriangleIntersectTriangle([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1x1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1y1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1z1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1x2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1y2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1z2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1x3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1y3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t1z3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2x1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2y1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2z1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2x2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2y2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2z2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2x3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2y3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double t2z3, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double xInt1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double yInt1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double zInt1, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double xInt2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double yInt2, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref double zInt2);

        /// <summary>
        /// The file name goes across as a BSTR by reference, so the string variable itself can be
        /// replaced on return. The mesh comes back as a COM interface pointer, and the caller owns
        /// that reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TriangleMesh LoadFromWRL([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string WRLFile);

        /// <summary>
        /// Passes a PointList and a VBA.Collection as interface pointers. The collection is the VBA
        /// library's own type, imported through the using directive, not a .NET collection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern void Initialise([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref PointList Points, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref VBA.Collection cCon);

        /// <summary>
        /// Takes no arguments and returns the mesh as a COM interface pointer. Whatever it returns
        /// depends on state that is held inside the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TriangleMesh GetTriangleMesh();

        /// <summary>
        /// The return value is marshalled as a VARIANT and arrives as an object, so callers must
        /// cast it. Colors travels as a SAFEARRAY and nColors as an int, and the COM side may
        /// rewrite both.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetColorTable([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref System.Array Colors, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int nColors);

        /// <summary>
        /// Sends the key as a BSTR by reference; the call returns nothing to check, so failures
        /// would surface only as COM exceptions.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        public virtual extern void RegisterDLL([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string key);

        /// <summary>
        /// Takes no arguments and returns nothing, so it has no outcome that callers can check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809360)]
        public virtual extern void UnRegisterDLL();

        /// <summary>
        /// Returns a BSTR, which the runtime converts to a managed string and frees.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809361)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string Version();
    }

    /// <summary>
    /// A dual interface, hidden from type browsers, callable both by vtable and through IDispatch.
    /// Vtable slots follow declaration order, so inserting or reordering members here would send
    /// calls to the wrong native method.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.GuidAttribute("211ED6D8-9114-47E8-B4F6-59EB02D60F94")]
    public interface _AnisotropicTriangulator
    {

        /// <summary>
        /// The last four parameters are optional, with defaults taken from their attributes. A call
        /// that supplies only Plist and cCon therefore runs with Grading false, MaxVert 300,
        /// AngleBound 30.0 and Is3DTriangulation true. Even though they are optional, they are
        /// still ref parameters, so explicit arguments must be variables, and the COM side can
        /// change them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809391)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        TriangleMesh GetTriangleMesh([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref PointList Plist, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref VBA.Collection cCon, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool Grading, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.DefaultParameterValue(300)] ref int MaxVert, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.DefaultParameterValue(30d)] ref double AngleBound, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool Is3DTriangulation);
    }
}
