/*
 * Declares the COM dual interface through which managed code drives a native point-list object.
 * The attributes bind each member to a dispatch ID and a vtable slot, and the runtime forwards
 * every call to the native object instead of running C#. Other interop types of the library appear
 * only as arguments and results, so a PointList can be combined with another PointList or turned
 * into a TriangleMesh or QuadMesh. Almost every parameter is passed by reference with In and Out
 * marshaling, so the native side can write back into the caller's variables.
 */
namespace Terrain5
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// The GUID must equal the interface ID the native library registers, or casting a COM object
    /// to this interface fails. The interface is dual and names no InterfaceType, so members bind
    /// to vtable slots in declaration order, and inserting, removing or reordering members shifts
    /// every later call to the wrong slot.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("A908738D-416A-486D-B923-742F5FF17300")]
    public interface _PointList
    {
        /// <summary>
        /// The three Tag accessors share dispatch ID 0x40030006 and form one Automation property:
        /// get reads it, let assigns a value and set assigns an object reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030006), SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Tag();
        [DispId(0x40030006), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        void let_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);
        [DispId(0x40030006), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void set_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PointList BooleanXOR([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList PLPolygon);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsPointInside([In, Out] ref double x, [In, Out] ref double y);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TriangleMesh MC([In, Out] ref double Res);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        bool InsertVertex([In, Out] ref double x, [In, Out] ref double y, [In, Out, Optional, DefaultParameterValue(1e+30)] ref double MinRadius, [In, Out, Optional, DefaultParameterValue(0.0)] ref double zMean);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        bool MergePointList([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList Plist);
        /// <summary>
        /// get_PointProperty and set_PointProperty share dispatch ID 0x68030001 and form one
        /// parameterized property addressed by a point index and a string key. The ClassProperty
        /// pair on 0x68030000 takes only the key. Values travel as VARIANTs, so any
        /// Automation-compatible type can be stored.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_PointProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);
        [SpecialName, DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);
        /// <summary>
        /// The value comes after the index and key because Automation puts the assigned value last
        /// in a property put.
        /// </summary>
        [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void set_PointProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p2);
        [SpecialName, DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall)]
        void set_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        /// <summary>
        /// DupIndexes is a BSTR passed In and Out, so it can carry text back alongside the integer
        /// result. VerifyZ defaults to false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        int CheckForDuplicates([In, Out] ref double Radius, [In, Out, Optional, DefaultParameterValue(false)] ref bool VerifyZ, [In, Out, Optional] ref bool CheckAll, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string DupIndexes);
        /// <summary>
        /// dCad is marshaled as IDispatch, so any Automation object can be passed and is reached by
        /// late binding.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void Draw([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object dCad, [In, Out, Optional] ref int Flag, [In, Out, Optional] ref int FillColor, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string bmp);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        QuadMesh GetKriging();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        void InitQ3D([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Quick3DClass);
        /// <summary>
        /// KrigeGet returns nothing, so its only output channel is the optional VARIANT value,
        /// which is marshaled In and Out. KrigeSet uses the same key-and-value shape for input.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        void KrigeGet([In, Out] ref cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        void KrigeSet([In, Out] ref cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        int Decimate([In, Out] ref double Radius, [In, Out, Optional, DefaultParameterValue(false)] ref bool VerifyZ, [In, Out, Optional] ref bool KeepsAverage);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall)]
        void Translate([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        void InvertArray();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        bool IsCCWPoly();
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PointList Clone();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030013)]
        void SaveToBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
        void LoadFromBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PointList GetConvexHull();
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall)]
        void OffSet([In, Out] ref double Thickness, [In, Out, Optional, DefaultParameterValue(0)] ref int Mode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030017)]
        void UpdateBounds();
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall)]
        int Reduce([In, Out] ref int Mode, [In, Out] ref double xTol, [In, Out] ref double yTol, [In, Out] ref double Radius);
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        void RemovePoint([In, Out] ref int Index);
        /// <summary>
        /// XI and YI are by-reference slots for the intersection. When the optional arguments are
        /// omitted, CheckOnly is false and NumberOfIntersection is 1.
        /// </summary>
        [DispId(0x6003001a), MethodImpl(MethodImplOptions.InternalCall)]
        bool GetIntersectingPoint([In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double XI, [In, Out] ref double YI, [In, Out, Optional, DefaultParameterValue(false)] ref bool CheckOnly, [In, Out, Optional] ref int Idx1, [In, Out, Optional] ref int Idx2, [In, Out, Optional, DefaultParameterValue(1)] ref int NumberOfIntersection);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001b)]
        void SaveToDXF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out] ref int OpenMode, [In, Out] ref int SaveMode, [In, Out] ref bool AddHeader, [In, Out] ref bool AddEOF, [In, Out, Optional] ref int Color);
        /// <summary>
        /// A call such as FindPoint(x, y) passes a Tolerance of 0.001 and a z of 0.0 from the
        /// attributes.
        /// </summary>
        [DispId(0x6003001c), MethodImpl(MethodImplOptions.InternalCall)]
        int FindPoint([In, Out] ref double x, [In, Out] ref double y, [In, Out, Optional, DefaultParameterValue(0.001)] ref double Tolerance, [In, Out, Optional, DefaultParameterValue(0.0)] ref double z);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001d)]
        void AddVertex([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0.0)] ref double t);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001e)]
        void ChangePoint([In, Out] ref int idx, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object x, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object y, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object z, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object t);
        /// <summary>
        /// GetExtents returns nothing, so the six bounds reach the caller only through the ref
        /// parameters, which must be variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001f)]
        void GetExtents([In, Out] ref double xmin, [In, Out] ref double ymin, [In, Out] ref double zmin, [In, Out] ref double xmax, [In, Out] ref double ymax, [In, Out] ref double zmax);
        /// <summary>
        /// idx selects the point and the coordinates come back through the ref parameters. Omitting
        /// t passes 0.0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030020)]
        void GetPoint([In, Out] ref int idx, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0.0)] ref double t);
        [DispId(0x60030021), MethodImpl(MethodImplOptions.InternalCall)]
        double Length();
        [DispId(0x60030022), MethodImpl(MethodImplOptions.InternalCall)]
        double Length3D();
        /// <summary>
        /// PointWithError defaults to 0 and is marshaled In and Out, so the native side can report
        /// a value through it next to the integer result.
        /// </summary>
        [DispId(0x60030023), MethodImpl(MethodImplOptions.InternalCall)]
        int PointListRelations([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList pCon, [In, Out, Optional, DefaultParameterValue(0)] ref int PointWithError);
        /// <summary>
        /// WriteProperties and ReadProperties each take a file path as a BSTR.
        /// </summary>
        [DispId(0x60030024), MethodImpl(MethodImplOptions.InternalCall)]
        void WriteProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030025)]
        void ReadProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);
    }
}
