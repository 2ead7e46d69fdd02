/*
 * Wraps a creatable COM point-list object for .NET. Constructing the class activates the
 * registered COM class by its GUID. Every method is an extern call that the runtime forwards to
 * that object, and a failing HRESULT is raised as a COMException. Every parameter is passed by
 * reference, and all but the Tag setters' are marked [In, Out], so the COM side can write back
 * into the caller's variables. Strings travel as BSTRs and object arguments as VARIANTs. MC
 * returns a TriangleMesh, GetKriging returns a QuadMesh, and BooleanXOR, Clone and GetConvexHull
 * return PointList interfaces.
 */
namespace Terrain5 {
    /// <summary>
    /// ComImport with this GUID makes new PointListClass() activate the registered CLSID, so the
    /// GUID must match the registration. ClassInterfaceType.None means no class interface is
    /// generated, so callers reach the members through _PointList and PointList. FCanCreate marks
    /// the class as creatable.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("3785B915-401F-4AA8-8ECB-3B2BACCC1DEA")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class PointListClass : _PointList, PointList {
        /// <summary>
        /// This is the getter of the Tag property. It shares its dispatch id with let_Tag and
        /// set_Tag, which is how COM groups the get, put and put-by-reference forms of one
        /// property. The VARIANT result arrives as object, so a caller must test or cast its type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1073938438)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_Tag();

        /// <summary>
        /// This is the put form of Tag, which by COM convention assigns a value, whereas set_Tag
        /// assigns by reference. The difference matters when the value is itself a COM object. The
        /// argument is marked [In] only, so nothing is copied back into the caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1073938438)]
        public virtual extern void let_Tag([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Tag);

        /// <summary>
        /// This is the put-by-reference form of Tag, the one to use when storing an object
        /// reference. Like let_Tag, it takes the VARIANT as ref but marks it [In], so the caller's
        /// variable is left as it was.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1073938438)]
        public virtual extern void set_Tag([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Tag);

        /// <summary>
        /// Takes another list as an interface pointer and returns a PointList interface. PLPolygon
        /// is [In, Out], so the COM side can replace the reference held in the caller's variable.
        /// Keep a separate variable if the original reference must stay reachable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern PointList BooleanXOR([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref PointList PLPolygon);

        /// <summary>
        /// Returns a COM boolean marshaled to bool. Because this is a COM import, C# lets a caller
        /// drop the ref on x and y. The compiler then passes temporaries, and any value the COM
        /// side writes back is lost.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        public virtual extern bool IsPointInside([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y);

        /// <summary>
        /// Turns this list into a TriangleMesh interface, with Res as its only input. Res is a
        /// double passed by reference, so the caller's variable may hold a different value after
        /// the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809348)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TriangleMesh MC([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double Res);

        /// <summary>
        /// Returns a bool. MinRadius and zMean are optional: when a caller leaves them out, the
        /// compiler supplies 1e+30 and 0 from DefaultParameterValue.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        public virtual extern bool InsertVertex([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(1e+30)] ref double MinRadius, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0d)] ref double zMean);

        /// <summary>
        /// Receives another list as an interface pointer and reports its outcome as a bool. Plist
        /// is [In, Out], so the COM side can swap the reference held by the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809350)]
        public virtual extern bool MergePointList([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref PointList Plist);

        /// <summary>
        /// This is the getter of an indexed property selected by both Index and a BSTR key. It
        /// shares its dispatch id with set_PointProperty, and the value comes back as a VARIANT
        /// boxed in object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027073)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_PointProperty([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int Index, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string key);

        /// <summary>
        /// This is the getter of a property selected by key alone, with no point index. It shares
        /// its dispatch id with set_ClassProperty, and the VARIANT result can hold any automation
        /// type, so cast with care.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027072)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_ClassProperty([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string key);

        /// <summary>
        /// Setter for the Index-and-key property. Index and key select the entry, and p2 carries
        /// the VARIANT value as the last argument, where the COM property-put convention places it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027073)]
        public virtual extern void set_PointProperty([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int Index, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string key, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p2);

        /// <summary>
        /// Setter paired with get_ClassProperty. key selects the entry, and p1 is the value, again
        /// placed last as the COM put convention requires.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027072)]
        public virtual extern void set_ClassProperty([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string key, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p1);

        /// <summary>
        /// Returns an int, and only Radius is required. VerifyZ defaults to false. CheckAll and
        /// DupIndexes are optional with no declared default. DupIndexes is a BSTR passed by
        /// reference, so the COM side can hand text back through it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        public virtual extern int CheckForDuplicates([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double Radius, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool VerifyZ, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref bool CheckAll, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DupIndexes);

        /// <summary>
        /// dCad is marshaled as an IDispatch pointer, so the object passed must support late-bound
        /// automation. Flag, FillColor and bmp are optional with no declared default, and bmp
        /// travels as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        public virtual extern void Draw([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object dCad, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref int Flag, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref int FillColor, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string bmp);

        /// <summary>
        /// Takes no arguments and returns a QuadMesh interface, so any inputs it needs must come
        /// from state held by the COM object rather than from parameters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern QuadMesh GetKriging();

        /// <summary>
        /// Hands the COM object an IDispatch reference named Quick3DClass and returns nothing. Its
        /// effects are therefore limited to the object's own state and to what it writes back into
        /// the ref argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        public virtual extern void InitQ3D([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object Quick3DClass);

        /// <summary>
        /// With a void return, the ref arguments key and value are the only channel for a result.
        /// value is an optional VARIANT, so it can carry any automation type back to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809355)]
        public virtual extern void KrigeGet([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref cKrigingConstants key, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object value);

        /// <summary>
        /// Has the same signature as KrigeGet under its own dispatch id. The cKrigingConstants key
        /// and the VARIANT value are both marshaled to the COM side and copied back after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809356)]
        public virtual extern void KrigeSet([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref cKrigingConstants key, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object value);

        /// <summary>
        /// Returns an int, and Radius is required. VerifyZ defaults to false, and KeepsAverage is
        /// optional with no declared default, so the first two parameters match those of
        /// CheckForDuplicates.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809357)]
        public virtual extern int Decimate([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double Radius, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool VerifyZ, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref bool KeepsAverage);

        /// <summary>
        /// Takes three doubles by reference and returns nothing. The x, y and z variables are
        /// copied back after the call, so a caller reusing them cannot assume they still hold what
        /// was passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809359)]
        public virtual extern void Translate([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z);

        /// <summary>
        /// Neither takes nor returns data, so whatever it does shows only in the COM object's
        /// state, as seen by later calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809360)]
        public virtual extern void InvertArray();

        /// <summary>
        /// Returns a COM boolean with no arguments, so its answer depends only on the current state
        /// of the object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809361)]
        public virtual extern bool IsCCWPoly();

        /// <summary>
        /// Returns a PointList interface pointer, so the caller receives the interface rather than
        /// a PointListClass instance.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809362)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern PointList Clone();

        /// <summary>
        /// File is passed as a BSTR by reference, so the caller's string variable is copied back
        /// after the call. An I/O failure reported through the HRESULT reaches the caller as a
        /// COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809363)]
        public virtual extern void SaveToBinary([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// Counterpart of SaveToBinary, with the same BSTR-by-reference signature under the next
        /// dispatch id.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809364)]
        public virtual extern void LoadFromBinary([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// Takes no input and returns a PointList interface, so its result depends only on this
        /// object's state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809365)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern PointList GetConvexHull();

        /// <summary>
        /// Thickness is required, and Mode defaults to 0 when left out. Both are copied back into
        /// the caller's variables after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809366)]
        public virtual extern void OffSet([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double Thickness, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0)] ref int Mode);

        /// <summary>
        /// Since it neither takes nor returns data, its whole effect is on the COM object's state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809367)]
        public virtual extern void UpdateBounds();

        /// <summary>
        /// All four parameters are required here, unlike the optional tails of Decimate and
        /// CheckForDuplicates, and the method returns an int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809368)]
        public virtual extern int Reduce([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int Mode, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double xTol, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double yTol, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double Radius);

        /// <summary>
        /// Takes Index by reference. If the COM method signals failure through its HRESULT, the
        /// caller sees a COMException rather than a return code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809369)]
        public virtual extern void RemovePoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int Index);

        /// <summary>
        /// Takes two coordinate pairs plus XI and YI by reference, so the COM side can write into
        /// the caller's XI and YI variables. CheckOnly defaults to false and NumberOfIntersection
        /// to 1. Idx1 and Idx2 are optional with no declared default, yet are also by reference and
        /// can carry values back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809370)]
        public virtual extern bool GetIntersectingPoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double XI, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double YI, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool CheckOnly, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref int Idx1, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref int Idx2, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(1)] ref int NumberOfIntersection);

        /// <summary>
        /// FileName travels as a BSTR. OpenMode, SaveMode, AddHeader and AddEOF are required, and
        /// only Color is optional, with no declared default.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809371)]
        public virtual extern void SaveToDXF([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FileName, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int OpenMode, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int SaveMode, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref bool AddHeader, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref bool AddEOF, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref int Color);

        /// <summary>
        /// Returns an int. Tolerance defaults to 0.001 and z to 0, so a call that supplies only x
        /// and y is sent with Tolerance 0.001 and z 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809372)]
        public virtual extern int FindPoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0.001)] ref double Tolerance, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0d)] ref double z);

        /// <summary>
        /// x, y and z are required, and t is optional with a default of 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809373)]
        public virtual extern void AddVertex([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0d)] ref double t);

        /// <summary>
        /// Only idx is required. x, y, z and t are VARIANTs rather than doubles, so a caller can
        /// leave out any of them; for an omitted optional object argument, C# passes Type.Missing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809374)]
        public virtual extern void ChangePoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int idx, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object z, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object t);

        /// <summary>
        /// Takes six doubles by reference, named as a minimum and a maximum for x, y and z. Passing
        /// them by reference lets the COM side write a value into each of the caller's variables.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809375)]
        public virtual extern void GetExtents([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double xmin, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double ymin, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double zmin, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double xmax, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double ymax, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double zmax);

        /// <summary>
        /// idx, x, y and z are required, and t defaults to 0. All five are by reference, so the COM
        /// side can fill the caller's coordinate variables for the given idx.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809376)]
        public virtual extern void GetPoint([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref int idx, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double x, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref double z, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0d)] ref double t);

        /// <summary>
        /// Returns a double with no arguments, so the value depends only on the object's state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809377)]
        public virtual extern double Length();

        /// <summary>
        /// Like Length, it returns a double with no arguments, under the next dispatch id.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809378)]
        public virtual extern double Length3D();

        /// <summary>
        /// Takes another PointList as an interface pointer and returns an int. PointWithError
        /// defaults to 0, and because it is passed by reference it can carry a value back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809379)]
        public virtual extern int PointListRelations([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref PointList pCon, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.DefaultParameterValue(0)] ref int PointWithError);

        /// <summary>
        /// Takes a file name as a BSTR by reference, the same shape as SaveToBinary.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809380)]
        public virtual extern void WriteProperties([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// Counterpart of WriteProperties, with the same signature under the next dispatch id.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809381)]
        public virtual extern void ReadProperties([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string File);
    }
}
