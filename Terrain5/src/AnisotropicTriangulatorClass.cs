/*
 * A creatable COM class with no managed body: calls to its one mesh-building method go to the
 * native object registered under this GUID, which receives a point list and a collection and
 * returns a triangle mesh.
 */
namespace Terrain5;

using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System;

[ComImport, Guid("F9F97D74-F130-4B51-9895-EB1A7B1124CE")]
[TypeLibType(TypeLibTypeFlags.FCanCreate)]
[ClassInterface(ClassInterfaceType.None)]
public class AnisotropicTriangulatorClass : 
    _AnisotropicTriangulator,
    AnisotropicTriangulator {
    /// <summary>
    /// Every parameter is [In, Out] ref, so the native side may change the caller's variables;
    /// optional arguments left out take the listed defaults.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809391)]    
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern TriangleMesh GetTriangleMesh(
        [In, Out, MarshalAs(UnmanagedType.Interface)] 
        ref PointList Plist,
        [In, Out, MarshalAs(UnmanagedType.Interface)] 
        ref VBA.Collection cCon,
        [In, Out, Optional, DefaultParameterValue(false)] 
        ref bool Grading,
        [In, Out, Optional, DefaultParameterValue(300)] 
        ref int MaxVert,
        [In, Out, Optional, DefaultParameterValue(30.0)] 
        ref double AngleBound,
        [In, Out, Optional, DefaultParameterValue(true)] 
        ref bool Is3DTriangulation);
}
