/*
 * Declares managed views of a COM type library so .NET code can call a native triangulation and
 * surface component. _Triangulator and _cDEM list methods by DispId, and cDEMClass is the
 * creatable class that forwards each extern method to the COM object. __Status and its two
 * delegates describe a progress-and-cancel callback, and the enums carry the library's numeric
 * constants. Every parameter is an [In, Out] ref, so values travel to the component and any change
 * it makes is copied back into the caller's variable. Strings cross as BSTRs, and mesh, point and
 * collection arguments cross as COM interface pointers.
 */
namespace Terrain5
{
    using System;
    using System.Runtime;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security;
    using VBA;

    /// <summary>
    /// Dual interface, callable through its vtable or by DispId through IDispatch. Each method is
    /// marked InternalCall with the Runtime code type, so the runtime routes the call to the COM
    /// object and there is no managed body.
    /// </summary>
    [ComImport, Guid("03F3A259-0073-4CDF-BF68-730517D254CE"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _Triangulator
    {
        /// <summary>
        /// Takes three 3D vertices and a planar point (xp, yp). Because every coordinate is by ref,
        /// the caller must hold them in variables, and those variables may contain whatever the
        /// component writes back after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020000)]
        double GetZFromPlane([In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref double xp, [In, Out] ref double yp);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020001)]
        void OptimizeMeshes([In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh m1, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh m2);
        /// <summary>
        /// Both triangles go in as 18 coordinates, and xInt1..zInt2 come back through the same ref
        /// slots. The caller reads two output points from its own variables after the call, while
        /// the int result is returned separately and its meaning is not defined by these
        /// declarations.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)]
        int TriangleIntersectTriangle([In, Out] ref double t1x1, [In, Out] ref double t1y1, [In, Out] ref double t1z1, [In, Out] ref double t1x2, [In, Out] ref double t1y2, [In, Out] ref double t1z2, [In, Out] ref double t1x3, [In, Out] ref double t1y3, [In, Out] ref double t1z3, [In, Out] ref double t2x1, [In, Out] ref double t2y1, [In, Out] ref double t2z1, [In, Out] ref double t2x2, [In, Out] ref double t2y2, [In, Out] ref double t2z2, [In, Out] ref double t2x3, [In, Out] ref double t2y3, [In, Out] ref double t2z3, [In, Out] ref double xInt1, [In, Out] ref double yInt1, [In, Out] ref double zInt1, [In, Out] ref double xInt2, [In, Out] ref double yInt2, [In, Out] ref double zInt2);
        /// <summary>
        /// The path crosses as a BSTR, and the result returns as a COM interface pointer wrapped by
        /// the runtime as a TriangleMesh.
        /// </summary>
        [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh LoadFromWRL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string WRLFile);
        /// <summary>
        /// This is the one member here that accepts a PointList. cCon is a Collection from the
        /// referenced VBA library, passed as an interface pointer.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Initialise([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList Points, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Collection cCon);
        [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh GetTriangleMesh();
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT. Colors travels as a SAFEARRAY,
        /// so the component can replace both the array and nColors in the caller's variables.
        /// </summary>
        [DispId(0x60020009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetColorTable([In, Out] ref Array Colors, [In, Out] ref int nColors);
        /// <summary>
        /// key crosses by ref as a BSTR, while UnRegisterDLL, declared next, takes no arguments.
        /// </summary>
        [DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RegisterDLL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);
        [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UnRegisterDLL();
        /// <summary>
        /// The BSTR result is converted to a managed string by the marshaler.
        /// </summary>
        [DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Version();
    }

    /// <summary>
    /// Pure dispinterface, so calls go through IDispatch::Invoke using DispIds 1 and 2 rather than
    /// a vtable.
    /// </summary>
    [ComImport, Guid("B413A395-3358-4B4F-8FB1-1EA27AEC6E59"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __Status
    {
        /// <summary>
        /// PercentComplete is by ref, so an implementation can read and overwrite the caller's
        /// integer.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Progress([In, Out] ref int PercentComplete);
        /// <summary>
        /// Cancel is by ref, so the receiver can write a value back to whoever made the call.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void EscKeyPressed([In, Out] ref bool Cancel);
    }

    /// <summary>
    /// Matches __Status.EscKeyPressed parameter for parameter, so a handler of this type can take
    /// that call's argument and set Cancel in place. ComVisible(false) keeps the delegate out of
    /// any exported type library.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Status_EscKeyPressedEventHandler([In, Out] ref bool Cancel);

    /// <summary>
    /// Counterpart for __Status.Progress, with the same by-ref int.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Status_ProgressEventHandler([In, Out] ref int PercentComplete);

    /// <summary>
    /// Dual interface implemented by cDEMClass. Each DispId from 0x60020000 to 0x60020009 is
    /// repeated on the same-named method of that class.
    /// </summary>
    [ComImport, Guid("2B045271-F40C-4D66-9A7E-854FFD6CB6CE"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cDEM
    {
        [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CreateShade([In, Out] ref int FromColor, [In, Out] ref int ToColor);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020001)]
        int GetZD([In, Out] ref int x, [In, Out] ref int y);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)]
        Rect GetSelectedRegion();
        /// <summary>
        /// GetZ and GetX each take two ints, while GetY takes only one, so callers pass a single
        /// coordinate to GetY.
        /// </summary>
        [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetZ([In, Out] ref int x1, [In, Out] ref int y1);
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetX([In, Out] ref int x1, [In, Out] ref int y);
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetY([In, Out] ref int y1);
        [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Save2ASCII([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File, [In, Out] ref int MinX, [In, Out] ref int MinY, [In, Out] ref int MaxX, [In, Out] ref int MaxY);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020007)]
        void Load([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)]
        void ShowDialog();
        /// <summary>
        /// P is marshaled as IDispatch, so the object passed must support late binding. Accuracy
        /// and Lighting are optional with defaults 2 and true, which the compiler supplies when a
        /// COM call omits them.
        /// </summary>
        [DispId(0x60020009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowMap([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object P, [In, Out, DefaultParameterValue(2), Optional] ref int Accuracy, [DefaultParameterValue(true), In, Out, Optional] ref bool Lighting);
    }

    /// <summary>
    /// ComImport plus this Guid means that new cDEMClass() asks COM to create the object by that
    /// class id. ClassInterfaceType.None stops the runtime from generating a class interface, so
    /// members are reached through _cDEM and cDEM, and each method is virtual extern with no
    /// managed body.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("1AAB2C27-14A0-4E9D-9782-5BBFD3E944F1")]
    public class cDEMClass : _cDEM, cDEM
    {
        [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CreateShade([In, Out] ref int FromColor, [In, Out] ref int ToColor);
        [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetZD([In, Out] ref int x, [In, Out] ref int y);
        [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern Rect GetSelectedRegion();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020003)]
        public virtual extern int GetZ([In, Out] ref int x1, [In, Out] ref int y1);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        public virtual extern int GetX([In, Out] ref int x1, [In, Out] ref int y);
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetY([In, Out] ref int y1);
        [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Save2ASCII([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File, [In, Out] ref int MinX, [In, Out] ref int MinY, [In, Out] ref int MaxX, [In, Out] ref int MaxY);
        [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Load([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowDialog();
        /// <summary>
        /// Repeats the interface's optional defaults, so calls made on the class directly also get
        /// Accuracy 2 and Lighting true.
        /// </summary>
        [DispId(0x60020009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowMap([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object P, [In, Out, Optional, DefaultParameterValue(2)] ref int Accuracy, [In, Out, DefaultParameterValue(true), Optional] ref bool Lighting);
    }

    /// <summary>
    /// Values are not declared in numeric order. The td members range from 0 (tdTerrain) to 40, and
    /// the cs members sit in a separate block at 1100 (csHull), 1200 (csHole) and 1300 (csPath).
    /// Because tdTerrain is 0, a default cEnumModel equals tdTerrain.
    /// </summary>
    [Guid("6EC5E1EE-95AD-4DDD-A117-5AB538F40DFF")]
    public enum cEnumModel
    {
        tdPoint = 1,
        tdCurveLevel = 4,
        tdMesher = 5,
        tdPolyLine = 6,
        tdPolygon = 7,
        tdSection = 3,
        tdSquareQuadMesh = 40,
        tdTerrain = 0,
        tdTriangleMesh = 30,
        csHole = 0x4b0,
        csHull = 0x44c,
        csPath = 0x514
    }

    /// <summary>
    /// Zero is ecNoErrors, so an uninitialised cExitCodes reads as success. The other codes form
    /// two separate bands, 1 to 4 and 1000 to 1002.
    /// </summary>
    [Guid("FBECF6F7-39B3-4409-A6D7-ED621F97C862")]
    public enum cExitCodes
    {
        ecGeneralFailure = 0x3e8,
        ecInterruptByUser = 1,
        ecMissingData = 3,
        ecNoErrors = 0,
        ecProtectionError = 0x3e9,
        ecWrongConstraints = 2,
        ecWrongFormat = 0x3ea,
        ecWrongPolygon = 4
    }

    /// <summary>
    /// Three bands share one enum. Negative values (-1 to -5, plus -150 and -151) cover the dialog
    /// members, 0 to 4 cover KG_DEFAULT and the four model names, and the rest form an unbroken run
    /// from 0x65 (101) to 0x85 (133).
    /// </summary>
    [Guid("9B58967E-5CA5-47C5-B1CF-4B68A7156245")]
    public enum cKrigingConstants
    {
        /// <summary>
        /// Numbered members come in blocks of four consecutive values, such as VariogramType1..4 at
        /// 112..115 and Azimuth1..4 at 120..123. Member n of a block therefore equals the block's
        /// first value plus n minus 1, so Azimuth3 is 120 + 2 = 122.
        /// </summary>
        KG_Azimuth1 = 120,
        KG_Azimuth2 = 0x79,
        KG_Azimuth3 = 0x7a,
        KG_Azimuth4 = 0x7b,
        KG_Coeff1 = 0x7c,
        KG_Coeff2 = 0x7d,
        KG_Coeff3 = 0x7e,
        KG_Coeff4 = 0x7f,
        KG_DEFAULT = 0,
        KG_DialogLangEnglish = -150,
        KG_DialogLangItalian = -151,
        KG_DialogShow = -1,
        KG_DialogStatus = -3,
        KG_DialogWasCancelled = -4,
        KG_DialogWasConfirmed = -5,
        KG_Exponential = 2,
        KG_Gaussian = 3,
        KG_KrigeType = 0x6c,
        KG_LoadFile = -2,
        KG_MaxDataNum = 0x6a,
        KG_MaxPntRadius = 0x6b,
        KG_MaxTrimLim = 0x66,
        KG_MinDataNum = 0x69,
        KG_MinTrimLim = 0x65,
        KG_NdiscX = 0x67,
        KG_NdiscY = 0x68,
        KG_Nugget = 110,
        KG_PowerAndLinear = 4,
        KG_Scale1 = 0x74,
        KG_Scale2 = 0x75,
        KG_Scale3 = 0x76,
        KG_Scale4 = 0x77,
        KG_Spherical = 1,
        KG_TotalVariograms = 0x6f,
        KG_VariogramType1 = 0x70,
        KG_VariogramType2 = 0x71,
        KG_VariogramType3 = 0x72,
        KG_VariogramType4 = 0x73,
        KG_Aniso1 = 0x80,
        KG_Aniso2 = 0x81,
        KG_Aniso3 = 130,
        KG_Aniso4 = 0x83,
        KG_xCells = 0x84,
        KG_yCells = 0x85,
        KG_zMean = 0x6d
    }

    /// <summary>
    /// No member is 0, so default(clCurveMode) matches neither CL_PLAIN nor CL_BSPLINE.
    /// </summary>
    [Guid("54FC5160-BA20-4C08-A3C8-EE7077FDDB07")]
    public enum clCurveMode
    {
        CL_BSPLINE = 2,
        CL_PLAIN = 1
    }
}
