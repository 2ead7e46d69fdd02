/*
 * Declares the COM dual interface through which .NET code drives a triangle-mesh automation
 * object. ComImport with the GUID means the runtime supplies no bodies and forwards each call to
 * an existing COM object. FDual means a call can go through vtable slots, taken in declaration
 * order, or late-bound through IDispatch using each DispId. Every parameter is an [In, Out] ref,
 * VB-style by-reference argument, so values are copied in and copied back and the callee can
 * change any caller variable. Strings travel as BSTR, object values as VARIANT, and meshes, point
 * lists and collections as interface pointers.
 */
namespace Terrain5 {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.GuidAttribute("CD1A006C-6DB9-4A9C-AEEC-3D715B4680EB")]
    [ComImport()]
    public partial interface _TriangleMesh {
        
        /// <summary>
        /// get_Tag, let_Tag and set_Tag share one DispId, so together they form a single COM
        /// property: getter, by-value put and by-reference put. The VARIANT (Struct) marshaling
        /// lets the tag hold a number, string or object.
        /// </summary>
        [DispId(1073938439)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Tag();

        /// <summary>
        /// In COM the let accessor assigns a value and the set accessor assigns an object
        /// reference. Callers storing an object in the tag should therefore use set_Tag rather than
        /// let_Tag.
        /// </summary>
        [DispId(1073938439)]
        void let_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);

        [DispId(1073938439)]
        void set_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);

        /// <summary>
        /// MaxLabels and Clear have declared defaults. A C# call that passes only Levels, xSpacing
        /// and ySpacing sends MaxLabels = 300 and Clear = false. Levels crosses as an interface
        /// pointer to a VBA Collection.
        /// </summary>
        [DispId(1610809349)]
        void GenerateLabels([In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection Levels, [In, Out] ref double xSpacing, [In, Out] ref double ySpacing, [In, Out, Optional, DefaultParameterValue(300)] ref int MaxLabels, [In, Out, Optional, DefaultParameterValue(false)] ref bool Clear);

        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.PointList GetConcaveHull();

        /// <summary>
        /// All five arguments are by-reference, so any of them, including Index, can come back
        /// changed after the call. Callers must pass variables, not constants, when they need the
        /// written values.
        /// </summary>
        [DispId(1610809352)]
        void GetLabel([In, Out] ref int Index, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double Elevation, [In, Out] ref float Angle);

        [DispId(1610809353)]
        void ChangePoint([In, Out] ref int Index, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);

        /// <summary>
        /// key crosses as a BSTR and value as a VARIANT. Because both are [In, Out], the callee can
        /// overwrite them, which makes this call able to return a key and value pair for the given
        /// Index.
        /// </summary>
        [DispId(1610809354)]
        void ClassProperties([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object value);

        [DispId(1610809355)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection GetVectorMap([In, Out] ref int xCells, [In, Out] ref int yCells, [In, Out] ref double ArrowSize);

        /// <summary>
        /// The four mesh arguments cross as interface pointers passed by reference, so the callee
        /// may replace the caller's Retm1 or Retm2 references. Constraints is a raw IDispatch, so
        /// any automation object is accepted by the marshaler. vCut and vFill are plain doubles
        /// copied back after the call.
        /// </summary>
        [DispId(1610809357)]
        void CutAndFillVolumes([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh InputMesh, [In, Out] ref double BaseElevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh Retm1, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh Retm2, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Constraints, [In, Out] ref double vCut, [In, Out] ref double vFill);

        [DispId(1610809359)]
        void Mesh_Intersects_Mesh_2D([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh CuttingMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetLines);

        /// <summary>
        /// KrigeSet and KrigeGet share the same key enum and optional VARIANT slot. With KrigeGet,
        /// the by-reference value is the channel a setting can come back through. If value is
        /// omitted from C#, the object-typed optional argument is sent as missing.
        /// </summary>
        [DispId(1610809360)]
        void KrigeSet([In, Out] ref Terrain5.cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);

        [DispId(1610809361)]
        void KrigeGet([In, Out] ref Terrain5.cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);

        /// <summary>
        /// The bool return and by-reference bools in this interface use the default COM marshaling
        /// for bool, VARIANT_BOOL, not a 4-byte Win32 BOOL. The file name crosses as a BSTR.
        /// </summary>
        [DispId(1610809362)]
        bool LoadFromBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

        [DispId(1610809363)]
        void SaveToBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

        [DispId(1610809364)]
        void ReadProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// The six texture coordinates are 4-byte floats (Single), not doubles. Passing variables
        /// of another type requires explicit locals of type float.
        /// </summary>
        [DispId(1610809366)]
        void TextureCoord([In, Out] ref int Index, [In, Out] ref float u1, [In, Out] ref float v1, [In, Out] ref float u2, [In, Out] ref float v2, [In, Out] ref float u3, [In, Out] ref float v3);

        [DispId(1610809367)]
        void TriangleIntersectTriangle2D([In, Out] ref int TriIdx, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetPlist);

        [DispId(1610809369)]
        void WriteProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// ClassProperty is an indexed COM property keyed by a string: get_ClassProperty and
        /// set_ClassProperty share one DispId. In the setter the key comes first and the new value
        /// p1 comes last, the order COM requires for a put accessor.
        /// </summary>
        [DispId(1745027076)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);

        [DispId(1745027076)]
        void set_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);

        /// <summary>
        /// In this interface the setter is declared before the getter. Slot order in a dual
        /// interface follows declaration order, so swapping these two would send early-bound calls
        /// to the wrong method.
        /// </summary>
        [DispId(1745027075)]
        void set_TriProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p2);

        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_TriProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);

        /// <summary>
        /// dCad is marshaled as a raw IDispatch pointer, so its static type is object. The optional
        /// int and double arguments that have no declared default are sent as zero when omitted
        /// from C#, and ViewAs defaults explicitly to 0.
        /// </summary>
        [DispId(1610809370)]
        void Draw([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object dCad, [In, Out, Optional, DefaultParameterValue(0)] ref int ViewAs, [In, Out, Optional] ref int Axe, [In, Out, Optional] ref double xLight, [In, Out, Optional] ref double yLight, [In, Out, Optional] ref double zLight);

        [DispId(1610809372)]
        void InitQ3D([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Q3D);

        [DispId(1610809375)]
        void DrawImageMap([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Device, [In, Out, Optional] ref int Axe);

        /// <summary>
        /// Six separate by-reference doubles carry the minimum and maximum for each axis. Callers
        /// supply six local variables and read them after the call.
        /// </summary>
        [DispId(1610809377)]
        void GetExtents([In, Out] ref double xmin, [In, Out] ref double ymin, [In, Out] ref double zmin, [In, Out] ref double xmax, [In, Out] ref double ymax, [In, Out] ref double zmax);

        [DispId(1610809378)]
        int GetTriangleOrientation([In, Out] ref int Index);

        /// <summary>
        /// Only the first four arguments are required. The six tangent coordinates are optional
        /// by-reference doubles, so a caller can skip them and pass just the triangle index and the
        /// centre and radius variables.
        /// </summary>
        [DispId(1610809380)]
        void GetBestFitInscribedCircle([In, Out] ref int IndexOfTriangle, [In, Out] ref double xCenter, [In, Out] ref double yCenter, [In, Out] ref double Radius, [In, Out, Optional] ref double xTangentAB, [In, Out, Optional] ref double yTangentAB, [In, Out, Optional] ref double xTangentBC, [In, Out, Optional] ref double yTangentBC, [In, Out, Optional] ref double xTangentCA, [In, Out, Optional] ref double yTangentCA);

        [DispId(1610809381)]
        void GetCircumCenter([In, Out] ref int IndexOfTriangle, [In, Out] ref double xCenter, [In, Out] ref double yCenter, [In, Out] ref double Radius);

        /// <summary>
        /// Group, and Color below, are integer properties indexed by triangle or item index, with
        /// the getter and setter sharing one DispId. In each setter the index comes first and the
        /// new value p1 last.
        /// </summary>
        [DispId(1745027074)]
        int get_Group([In, Out] ref int TriangleIndex);

        [DispId(1745027074)]
        void set_Group([In, Out] ref int TriangleIndex, [In, Out] ref int p1);

        [DispId(1745027073)]
        int get_Color([In, Out] ref int Index);

        [DispId(1745027073)]
        void set_Color([In, Out] ref int Index, [In, Out] ref int p1);

        /// <summary>
        /// pCon is optional and marked IDispatchConstant, so its default is an IDispatch constant
        /// rather than a value-type default. Mode defaults to 0.
        /// </summary>
        [DispId(1610809382)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh Excavation([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.PointList path, [In, Out] ref double Height, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VBA.Collection pCon, [In, Out, Optional, DefaultParameterValue(0)] ref int Mode);

        [DispId(1610809383)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh Clone();

        /// <summary>
        /// Copies defaults to 1 when omitted. The result is a new TriangleMesh interface pointer,
        /// returned rather than written into an argument.
        /// </summary>
        [DispId(1610809384)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh Extrude([In, Out] ref int Mode, [In, Out] ref double Height, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.PointList ConstrainPerimeter, [In, Out, Optional, DefaultParameterValue(1)] ref int Copies);

        [DispId(1610809385)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh ExtrudeOnMesh([In, Out] ref double zMean, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh DownMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.PointList ConstrainPerimeter);

        [DispId(1610809387)]
        void GetEdge([In, Out] ref int Index, [In, Out] ref int TriA, [In, Out] ref int TriB, [In, Out] ref int Vertex1, [In, Out] ref int Vertex2);

        [DispId(1610809388)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.QuadMesh GetKriging();

        [DispId(1610809389)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.PointList GetPointList();

        [DispId(1610809390)]
        void GetTriangleIndexes([In, Out] ref int Index, [In, Out] ref int IndexA, [In, Out] ref int IndexB, [In, Out] ref int IndexC);

        [DispId(1610809391)]
        void GetTriangleNormal([In, Out] ref int Index, [In, Out] ref double nx, [In, Out] ref double ny, [In, Out] ref double nz);

        [DispId(1610809392)]
        void GetTriDegrees([In, Out] ref int i, [In, Out] ref float Angle1, [In, Out] ref float Angle2, [In, Out] ref float Angle3);

        /// <summary>
        /// Constrains is an optional collection with an IDispatch-constant default, the only
        /// difference in signature from HorizontalSplitSimple below. The two output meshes are
        /// by-reference interface pointers that the callee can replace.
        /// </summary>
        [DispId(1610809393)]
        void HorizontalSplit([In, Out] ref double Elevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh LowerTriangleMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh UpperTriangleMesh, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VBA.Collection Constrains);

        [DispId(1610809394)]
        void HorizontalSplitSimple([In, Out] ref double Elevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh LowerTriangleMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh UpperTriangleMesh);

        [DispId(1610809395)]
        void InvertTriangleOrientation([In, Out] ref int Index);

        [DispId(1610809396)]
        void Reindex();

        /// <summary>
        /// DoReindex defaults to true. A C# call that passes only the mesh therefore sends true for
        /// it.
        /// </summary>
        [DispId(1610809397)]
        void MergeTriangleMesh([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh TriMesh, [In, Out, Optional, DefaultParameterValue(true)] ref bool DoReindex);

        [DispId(1610809398)]
        bool PointInsideTriangle([In, Out] ref int idx, [In, Out] ref double x, [In, Out] ref double y);

        [DispId(1610809399)]
        void RemoveTriangle([In, Out] ref int Index);

        /// <summary>
        /// Color is the only optional argument. OpenMode, SaveMode, AddHeader and AddEOF must all
        /// be supplied, and the two flags cross as VARIANT_BOOL.
        /// </summary>
        [DispId(1610809401)]
        void SaveToDXF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out] ref int OpenMode, [In, Out] ref int SaveMode, [In, Out] ref bool AddHeader, [In, Out] ref bool AddEOF, [In, Out, Optional] ref int Color);

        [DispId(1610809402)]
        void SaveToTXT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File, [In, Out] ref double Scala, [In, Out, Optional, DefaultParameterValue(false)] ref bool OpenForAppend);

        [DispId(1610809403)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.QuadMesh GetSquareQuadMesh([In, Out] ref int NumCells, [In, Out] ref double BaseQuote);

        [DispId(1610809404)]
        void LevellingSystem([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object pDest, [In, Out] ref double zPlane, [In, Out] ref double zlivell, [In, Out] ref int CUp1, [In, Out] ref int CUp2, [In, Out] ref int cDwn1, [In, Out] ref int cDwn2);

        /// <summary>
        /// Tolerance carries an explicit R8 marshaling, an 8-byte real, matching the default for
        /// double. Its declared default is 0.0, and Mode defaults to 0.
        /// </summary>
        [DispId(1610809405)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh MultiPass([In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection Constr, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double Tolerance, [In, Out, Optional, DefaultParameterValue(0)] ref int Mode);

        [DispId(1610809406)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.PointList GetCrossSection([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.PointList PolyLine, [In, Out, Optional, DefaultParameterValue(true)] ref bool OutsideSectionVertexAsElevation0);

        /// <summary>
        /// DefaultValue is optional with no declared default, so a C# call that omits it sends 0.0.
        /// </summary>
        [DispId(1610809407)]
        double InterpolateZ([In, Out] ref double x, [In, Out] ref double y, [In, Out, Optional] ref double DefaultValue);

        [DispId(1610809408)]
        double GetZ([In, Out] ref int TriIndex, [In, Out] ref double x, [In, Out] ref double y);

        [DispId(1610809409)]
        void SaveToWRL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

        /// <summary>
        /// Selected is a boolean property indexed by Index. Here too the setter comes before the
        /// getter in declaration order, and that order fixes their vtable slots.
        /// </summary>
        [DispId(1745027072)]
        void set_Selected([In, Out] ref int Index, [In, Out] ref bool p1);

        [DispId(1745027072)]
        bool get_Selected([In, Out] ref int Index);

        /// <summary>
        /// Accuracy defaults to 100 and is marshaled explicitly as a 4-byte integer (I4). The two
        /// flags default to false.
        /// </summary>
        [DispId(1610809411)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Terrain5.TriangleMesh BSPSurface([In, Out] ref double CellSize, [In, Out, Optional, DefaultParameterValue(100), MarshalAs(UnmanagedType.I4)] ref int Accuracy, [In, Out, Optional, DefaultParameterValue(false)] ref bool SmoothCurrentTriangleSet, [In, Out, Optional, DefaultParameterValue(false)] ref bool CutToBoundary);

        /// <summary>
        /// The optional t argument defaults to 0.0, so AddPoint can be called with just x, y and z.
        /// GetPoint below mirrors this signature, with the index first.
        /// </summary>
        [DispId(1610809413)]
        void AddPoint([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double t);

        [DispId(1610809414)]
        void GetPoint([In, Out] ref int idx, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double t);

        /// <summary>
        /// Each corner is passed as three coordinates followed by an int. All twelve arguments are
        /// required and by-reference, so literal constants need local variables in languages that
        /// lack COM ref omission.
        /// </summary>
        [DispId(1610809415)]
        void AddTriangle([In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref int i1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref int i2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref int i3);

        [DispId(1610809416)]
        void GetTriangle([In, Out] ref int idx, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3);

        /// <summary>
        /// Smooth defaults to 2 and ResultFormat to CL_PLAIN. Both cross as 4-byte integers (I4),
        /// and the enum is sent as its underlying int.
        /// </summary>
        [DispId(1610809417)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection InterpolateCurveLevel([In, Out] ref double OffSet, [In, Out] ref double zStart, [In, Out, Optional, DefaultParameterValue(2), MarshalAs(UnmanagedType.I4)] ref int Smooth, [In, Out, Optional, DefaultParameterValue(Terrain5.clCurveMode.CL_PLAIN), MarshalAs(UnmanagedType.I4)] ref Terrain5.clCurveMode ResultFormat);

        [DispId(1610809418)]
        void GenerateEdgeList();

        [DispId(1610809427)]
        void Translate([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);

        [DispId(1610809428)]
        int TriangleAt([In, Out] ref double x, [In, Out] ref double y);

        /// <summary>
        /// Apart from idx, every argument is an optional double defaulting to 0.0. A caller can
        /// request only the leading quantities it needs, such as Surface and Perimeter, and omit
        /// the rest.
        /// </summary>
        [DispId(1610809430)]
        void TriangleInfo([In, Out] ref int idx, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double Surface, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double Perimeter, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double Volume, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double BaseVolumeLevel, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double xBaricenter, [In, Out, Optional, DefaultParameterValue(0d), MarshalAs(UnmanagedType.R8)] ref double yBaricenter);

        /// <summary>
        /// Sixteen by-reference arguments. The last six doubles are separate variables, apart from
        /// the nine input coordinates, and the callee can overwrite them alongside the bool result.
        /// </summary>
        [DispId(1610809431)]
        bool TriangleIntersectTriangle([In, Out] ref int srcTriangleIndex, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref double xInt1, [In, Out] ref double yInt1, [In, Out] ref double zInt1, [In, Out] ref double xInt2, [In, Out] ref double yInt2, [In, Out] ref double zInt2);

        [DispId(1610809432)]
        void Mesh_Intersects_Mesh([In, Out, MarshalAs(UnmanagedType.Interface)] ref Terrain5.TriangleMesh CuttingMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetConstraints);

        [DispId(1610809433)]
        double Volume([In, Out] ref double BaseElevation);

        /// <summary>
        /// ReturnAs defaults to tdPolygon and is marshaled as a 4-byte integer. The result is a VBA
        /// Collection interface pointer.
        /// </summary>
        [DispId(1610809434)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection VoronoiDiagram([In, Out, Optional, DefaultParameterValue(Terrain5.cEnumModel.tdPolygon), MarshalAs(UnmanagedType.I4)] ref Terrain5.cEnumModel ReturnAs);

        /// <summary>
        /// Same seven-argument layout as GetExtents, preceded by the triangle index. The six bounds
        /// are by-reference doubles the caller must supply as variables.
        /// </summary>
        [DispId(1610809436)]
        void GetTriangleExtents([In, Out] ref int Index, [In, Out] ref double xmin, [In, Out] ref double ymin, [In, Out] ref double zmin, [In, Out] ref double xmax, [In, Out] ref double ymax, [In, Out] ref double zmax);
    }
}
