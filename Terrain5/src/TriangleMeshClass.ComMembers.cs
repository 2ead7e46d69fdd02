/*
 * Declares the managed wrapper for a creatable COM class, and none of its work happens in managed
 * code. Each member is an extern InternalCall method, so a call goes through the runtime's COM
 * interop layer to the object named by the Guid. The mesh state lives in that COM object, not in
 * any managed field. Nearly every parameter is marshaled [In, Out] by ref: the caller's variable
 * goes in, and whatever the COM side writes comes back into it. Strings travel as BSTRs, object
 * values as VARIANTs, and meshes, point lists and collections as interface pointers. Property
 * accessors that share a DispId form one COM property.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Terrain5
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("1D5FBBF0-2E1D-4807-B846-2C8F3D88DB2C")]
	public partial class TriangleMeshClass : _TriangleMesh, TriangleMesh
	{
		/// <summary>
		/// Read accessor of Tag. The VARIANT returned by the COM object arrives as a managed
		/// object. It shares its DispId with let_Tag and set_Tag, and that shared id is what binds
		/// the three into one COM property.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1073938439)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_Tag();

		/// <summary>
		/// Property Let form of Tag, the COM value-assignment put. The argument is marked [In]
		/// only, so the interop layer does not copy changes back into the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1073938439)]
		public virtual extern void let_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);

		/// <summary>
		/// Property Set form of Tag, the COM reference-assignment put, under the same DispId as
		/// get_Tag and let_Tag. Like let_Tag, its argument is marshaled in only.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1073938439)]
		public virtual extern void set_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);

		/// <summary>
		/// Levels crosses as a VBA.Collection interface pointer. If the optional arguments are
		/// omitted, MaxLabels goes across as 300 and Clear as false. Every parameter is [In, Out],
		/// so the COM side may also rewrite the caller's spacing variables.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		public virtual extern void GenerateLabels([In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection Levels, [In, Out] ref double xSpacing, [In, Out] ref double ySpacing, [In, Out, Optional, DefaultParameterValue(300)] ref int MaxLabels, [In, Out, Optional, DefaultParameterValue(false)] ref bool Clear);

		/// <summary>
		/// Takes no arguments and hands back its result as a PointList interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PointList GetConcaveHull();

		/// <summary>
		/// Index selects the entry. x, y, Elevation and Angle are by ref, so results land in the
		/// caller's variables rather than in a return value. Angle is a float while the other three
		/// are doubles.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		public virtual extern void GetLabel([In, Out] ref int Index, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double Elevation, [In, Out] ref float Angle);

		/// <summary>
		/// All four arguments are in/out by ref and the method returns void. Any outcome shows up
		/// only through those variables or later reads of the mesh.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		public virtual extern void ChangePoint([In, Out] ref int Index, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);

		/// <summary>
		/// Index, key and value all travel both ways, key as a BSTR and value as a VARIANT. This
		/// lets the COM side return a key/value pair for the given index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		public virtual extern void ClassProperties([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object value);

		/// <summary>
		/// Returns a VBA.Collection. xCells, yCells and ArrowSize are sent by ref and may be
		/// rewritten by the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern VBA.Collection GetVectorMap([In, Out] ref int xCells, [In, Out] ref int yCells, [In, Out] ref double ArrowSize);

		/// <summary>
		/// Seven by-ref arguments. InputMesh, Retm1 and Retm2 are TriangleMesh interface pointers
		/// and Constraints is a late-bound IDispatch pointer. The method returns void, so vCut and
		/// vFill come back only through the caller's variables.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809357)]
		public virtual extern void CutAndFillVolumes([In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh InputMesh, [In, Out] ref double BaseElevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh Retm1, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh Retm2, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Constraints, [In, Out] ref double vCut, [In, Out] ref double vFill);

		/// <summary>
		/// Results come back through RetLines, a VBA.Collection passed by ref. The method itself
		/// returns nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809359)]
		public virtual extern void Mesh_Intersects_Mesh_2D([In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh CuttingMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetLines);

		/// <summary>
		/// key is a cKrigingConstants enum value. value is an optional VARIANT with no declared
		/// default. The signature is identical to KrigeGet.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		public virtual extern void KrigeSet([In, Out] ref cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);

		/// <summary>
		/// Same shape as KrigeSet. Because value is [In, Out], the COM side can write into it,
		/// which is how this void method can hand a VARIANT back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809361)]
		public virtual extern void KrigeGet([In, Out] ref cKrigingConstants key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object value);

		/// <summary>
		/// The path is sent as a BSTR. The bool return is the only status this wrapper exposes, so
		/// callers need to check it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		public virtual extern bool LoadFromBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

		/// <summary>
		/// Void counterpart of LoadFromBinary, taking the same BSTR path. A failure HRESULT from
		/// the COM side is raised by the interop layer as a managed exception rather than returned.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		public virtual extern void SaveToBinary([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

		/// <summary>
		/// Takes a single BSTR file path, the same signature as WriteProperties.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809364)]
		public virtual extern void ReadProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

		/// <summary>
		/// Index plus six in/out floats arranged as three u/v pairs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809366)]
		public virtual extern void TextureCoord([In, Out] ref int Index, [In, Out] ref float u1, [In, Out] ref float v1, [In, Out] ref float u2, [In, Out] ref float v2, [In, Out] ref float u3, [In, Out] ref float v3);

		/// <summary>
		/// TriIdx selects a triangle of this mesh. The nine doubles describe a second triangle as
		/// three x/y/z vertices, and output points are collected into RetPlist.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809367)]
		public virtual extern void TriangleIntersectTriangle2D([In, Out] ref int TriIdx, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetPlist);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809369)]
		public virtual extern void WriteProperties([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

		/// <summary>
		/// Indexed read of ClassProperty, where key is the index argument and the VARIANT result is
		/// returned as object. It shares its DispId with set_ClassProperty.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027076)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);

		/// <summary>
		/// Write side of ClassProperty. p1 is the assigned value, placed after the index argument
		/// as a COM property put requires.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027076)]
		public virtual extern void set_ClassProperty([In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);

		/// <summary>
		/// TriProperty is indexed by both a triangle index and a key. p2 is the value being stored,
		/// again placed last as the put value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027075)]
		public virtual extern void set_TriProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p2);

		/// <summary>
		/// Read side of TriProperty. It takes the same two index arguments as set_TriProperty and
		/// returns a VARIANT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027075)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_TriProperty([In, Out] ref int Index, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string key);

		/// <summary>
		/// dCad is late-bound through IDispatch. ViewAs goes across as 0 when omitted. Axe and the
		/// three light coordinates are optional with no declared default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809370)]
		public virtual extern void Draw([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object dCad, [In, Out, Optional, DefaultParameterValue(0)] ref int ViewAs, [In, Out, Optional] ref int Axe, [In, Out, Optional] ref double xLight, [In, Out, Optional] ref double yLight, [In, Out, Optional] ref double zLight);

		/// <summary>
		/// Takes a single late-bound IDispatch argument by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809372)]
		public virtual extern void InitQ3D([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Q3D);

		/// <summary>
		/// Device is passed as IDispatch. Axe is optional with no declared default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809375)]
		public virtual extern void DrawImageMap([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Device, [In, Out, Optional] ref int Axe);

		/// <summary>
		/// All six bounds come back through the caller's variables, since there is no return value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809377)]
		public virtual extern void GetExtents([In, Out] ref double xmin, [In, Out] ref double ymin, [In, Out] ref double zmin, [In, Out] ref double xmax, [In, Out] ref double ymax, [In, Out] ref double zmax);

		/// <summary>
		/// Returns an int for the triangle at Index. InvertTriangleOrientation takes the same
		/// by-ref Index form.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809378)]
		public virtual extern int GetTriangleOrientation([In, Out] ref int Index);

		/// <summary>
		/// Only the first four arguments are required. The six tangent coordinates are optional, so
		/// callers that want only centre and radius can leave them out.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809380)]
		public virtual extern void GetBestFitInscribedCircle([In, Out] ref int IndexOfTriangle, [In, Out] ref double xCenter, [In, Out] ref double yCenter, [In, Out] ref double Radius, [In, Out, Optional] ref double xTangentAB, [In, Out, Optional] ref double yTangentAB, [In, Out, Optional] ref double xTangentBC, [In, Out, Optional] ref double yTangentBC, [In, Out, Optional] ref double xTangentCA, [In, Out, Optional] ref double yTangentCA);

		/// <summary>
		/// Same index-in, centre-and-radius-out pattern as GetBestFitInscribedCircle, without the
		/// tangent outputs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809381)]
		public virtual extern void GetCircumCenter([In, Out] ref int IndexOfTriangle, [In, Out] ref double xCenter, [In, Out] ref double yCenter, [In, Out] ref double Radius);

		/// <summary>
		/// Group is an indexed int property keyed by triangle index, and get_Group and set_Group
		/// share one DispId.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027074)]
		public virtual extern int get_Group([In, Out] ref int TriangleIndex);

		/// <summary>
		/// p1 is the new group value, placed after the index as a COM property put requires.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027074)]
		public virtual extern void set_Group([In, Out] ref int TriangleIndex, [In, Out] ref int p1);

		/// <summary>
		/// Color is another indexed int property, read here by index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027073)]
		public virtual extern int get_Color([In, Out] ref int Index);

		/// <summary>
		/// Write accessor for Color, with p1 as the new value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027073)]
		public virtual extern void set_Color([In, Out] ref int Index, [In, Out] ref int p1);

		/// <summary>
		/// Returns a new TriangleMesh interface. pCon is optional and marked IDispatchConstant, so
		/// an omitted collection is sent as a null dispatch pointer rather than a numeric default.
		/// Mode goes across as 0 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809382)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh Excavation([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList path, [In, Out] ref double Height, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VBA.Collection pCon, [In, Out, Optional, DefaultParameterValue(0)] ref int Mode);

		/// <summary>
		/// Takes no arguments and returns a TriangleMesh interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809383)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh Clone();

		/// <summary>
		/// Copies goes across as 1 when omitted. Mode, Height and ConstrainPerimeter are required.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809384)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh Extrude([In, Out] ref int Mode, [In, Out] ref double Height, [In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList ConstrainPerimeter, [In, Out, Optional, DefaultParameterValue(1)] ref int Copies);

		/// <summary>
		/// Takes a second mesh (DownMesh) and a PointList, and returns its result as a TriangleMesh
		/// interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809385)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh ExtrudeOnMesh([In, Out] ref double zMean, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh DownMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList ConstrainPerimeter);

		/// <summary>
		/// Index goes in; two triangle indices and two vertex indices come back, all by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809387)]
		public virtual extern void GetEdge([In, Out] ref int Index, [In, Out] ref int TriA, [In, Out] ref int TriB, [In, Out] ref int Vertex1, [In, Out] ref int Vertex2);

		/// <summary>
		/// Takes no arguments and returns a QuadMesh interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809388)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern QuadMesh GetKriging();

		/// <summary>
		/// Takes no arguments and returns a PointList interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809389)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PointList GetPointList();

		/// <summary>
		/// Gives three vertex indexes for triangle Index. GetTriangle uses the same index form but
		/// returns coordinates instead.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809390)]
		public virtual extern void GetTriangleIndexes([In, Out] ref int Index, [In, Out] ref int IndexA, [In, Out] ref int IndexB, [In, Out] ref int IndexC);

		/// <summary>
		/// The three normal components are doubles written back through the caller's variables.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809391)]
		public virtual extern void GetTriangleNormal([In, Out] ref int Index, [In, Out] ref double nx, [In, Out] ref double ny, [In, Out] ref double nz);

		/// <summary>
		/// The three angles come back as floats, not doubles.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809392)]
		public virtual extern void GetTriDegrees([In, Out] ref int i, [In, Out] ref float Angle1, [In, Out] ref float Angle2, [In, Out] ref float Angle3);

		/// <summary>
		/// LowerTriangleMesh and UpperTriangleMesh are interface pointers passed by ref, so the COM
		/// side can replace them in the caller's variables. Constrains is optional and
		/// IDispatchConstant, like pCon in Excavation.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809393)]
		public virtual extern void HorizontalSplit([In, Out] ref double Elevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh LowerTriangleMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh UpperTriangleMesh, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VBA.Collection Constrains);

		/// <summary>
		/// Same as HorizontalSplit without the optional Constrains argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809394)]
		public virtual extern void HorizontalSplitSimple([In, Out] ref double Elevation, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh LowerTriangleMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh UpperTriangleMesh);

		/// <summary>
		/// Index is by ref, like every other index argument in this class.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809395)]
		public virtual extern void InvertTriangleOrientation([In, Out] ref int Index);

		/// <summary>
		/// Takes no arguments. MergeTriangleMesh can also request it through DoReindex.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809396)]
		public virtual extern void Reindex();

		/// <summary>
		/// DoReindex goes across as true when omitted, so a merge asks for reindexing unless the
		/// caller passes false.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809397)]
		public virtual extern void MergeTriangleMesh([In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh TriMesh, [In, Out, Optional, DefaultParameterValue(true)] ref bool DoReindex);

		/// <summary>
		/// Returns a bool for the point x, y tested against triangle idx.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809398)]
		public virtual extern bool PointInsideTriangle([In, Out] ref int idx, [In, Out] ref double x, [In, Out] ref double y);

		/// <summary>
		/// Index is sent by ref and the call returns nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809399)]
		public virtual extern void RemoveTriangle([In, Out] ref int Index);

		/// <summary>
		/// Five arguments are required. Color is optional with no declared default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809401)]
		public virtual extern void SaveToDXF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out] ref int OpenMode, [In, Out] ref int SaveMode, [In, Out] ref bool AddHeader, [In, Out] ref bool AddEOF, [In, Out, Optional] ref int Color);

		/// <summary>
		/// OpenForAppend goes across as false when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809402)]
		public virtual extern void SaveToTXT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File, [In, Out] ref double Scala, [In, Out, Optional, DefaultParameterValue(false)] ref bool OpenForAppend);

		/// <summary>
		/// Returns a QuadMesh interface built from NumCells and BaseQuote.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809403)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern QuadMesh GetSquareQuadMesh([In, Out] ref int NumCells, [In, Out] ref double BaseQuote);

		/// <summary>
		/// pDest is late-bound. The four int arguments CUp1, CUp2, cDwn1 and cDwn2 travel in both
		/// directions.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809404)]
		public virtual extern void LevellingSystem([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object pDest, [In, Out] ref double zPlane, [In, Out] ref double zlivell, [In, Out] ref int CUp1, [In, Out] ref int CUp2, [In, Out] ref int cDwn1, [In, Out] ref int cDwn2);

		/// <summary>
		/// Tolerance goes across as 0.0 and Mode as 0 when omitted. The result is a TriangleMesh
		/// interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809405)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh MultiPass([In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection Constr, [In, Out, Optional, DefaultParameterValue(0d)] ref double Tolerance, [In, Out, Optional, DefaultParameterValue(0)] ref int Mode);

		/// <summary>
		/// OutsideSectionVertexAsElevation0 goes across as true when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809406)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PointList GetCrossSection([In, Out, MarshalAs(UnmanagedType.Interface)] ref PointList PolyLine, [In, Out, Optional, DefaultParameterValue(true)] ref bool OutsideSectionVertexAsElevation0);

		/// <summary>
		/// Returns a double. DefaultValue is optional with no declared default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809407)]
		public virtual extern double InterpolateZ([In, Out] ref double x, [In, Out] ref double y, [In, Out, Optional] ref double DefaultValue);

		/// <summary>
		/// Unlike InterpolateZ, this takes an explicit triangle index along with x and y.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809408)]
		public virtual extern double GetZ([In, Out] ref int TriIndex, [In, Out] ref double x, [In, Out] ref double y);

		/// <summary>
		/// Takes a single BSTR path and returns nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809409)]
		public virtual extern void SaveToWRL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string File);

		/// <summary>
		/// Selected is an indexed bool property. set_Selected and get_Selected share a DispId, and
		/// p1 is the value being assigned.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027072)]
		public virtual extern void set_Selected([In, Out] ref int Index, [In, Out] ref bool p1);

		/// <summary>
		/// Read side of Selected, indexed by Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027072)]
		public virtual extern bool get_Selected([In, Out] ref int Index);

		/// <summary>
		/// Only CellSize is required. Accuracy goes across as 100 and both flags as false when
		/// omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809411)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TriangleMesh BSPSurface([In, Out] ref double CellSize, [In, Out, Optional, DefaultParameterValue(100)] ref int Accuracy, [In, Out, Optional, DefaultParameterValue(false)] ref bool SmoothCurrentTriangleSet, [In, Out, Optional, DefaultParameterValue(false)] ref bool CutToBoundary);

		/// <summary>
		/// t is optional and goes across as 0.0 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809413)]
		public virtual extern void AddPoint([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0d)] ref double t);

		/// <summary>
		/// Same shape as AddPoint with an index in front. t goes across as 0.0 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809414)]
		public virtual extern void GetPoint([In, Out] ref int idx, [In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z, [In, Out, Optional, DefaultParameterValue(0d)] ref double t);

		/// <summary>
		/// Each vertex is given as three doubles plus an int (i1, i2, i3), making twelve arguments
		/// in all.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809415)]
		public virtual extern void AddTriangle([In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref int i1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref int i2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref int i3);

		/// <summary>
		/// idx plus nine doubles laid out as three x/y/z vertices, written back by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809416)]
		public virtual extern void GetTriangle([In, Out] ref int idx, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3);

		/// <summary>
		/// Smooth goes across as 2 and ResultFormat as clCurveMode.CL_PLAIN when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809417)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern VBA.Collection InterpolateCurveLevel([In, Out] ref double OffSet, [In, Out] ref double zStart, [In, Out, Optional, DefaultParameterValue(2)] ref int Smooth, [In, Out, Optional, DefaultParameterValue(clCurveMode.CL_PLAIN)] ref clCurveMode ResultFormat);

		/// <summary>
		/// Takes no arguments and returns nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809418)]
		public virtual extern void GenerateEdgeList();

		/// <summary>
		/// The three offsets are doubles passed by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809427)]
		public virtual extern void Translate([In, Out] ref double x, [In, Out] ref double y, [In, Out] ref double z);

		/// <summary>
		/// Returns an int for the point x, y.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809428)]
		public virtual extern int TriangleAt([In, Out] ref double x, [In, Out] ref double y);

		/// <summary>
		/// Only idx is required. The six outputs go across as 0.0 when omitted, so callers can pass
		/// just the variables they need.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809430)]
		public virtual extern void TriangleInfo([In, Out] ref int idx, [In, Out, Optional, DefaultParameterValue(0d)] ref double Surface, [In, Out, Optional, DefaultParameterValue(0d)] ref double Perimeter, [In, Out, Optional, DefaultParameterValue(0d)] ref double Volume, [In, Out, Optional, DefaultParameterValue(0d)] ref double BaseVolumeLevel, [In, Out, Optional, DefaultParameterValue(0d)] ref double xBaricenter, [In, Out, Optional, DefaultParameterValue(0d)] ref double yBaricenter);

		/// <summary>
		/// Returns a bool. The two intersection points come back through xInt1 to zInt2.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809431)]
		public virtual extern bool TriangleIntersectTriangle([In, Out] ref int srcTriangleIndex, [In, Out] ref double x1, [In, Out] ref double y1, [In, Out] ref double z1, [In, Out] ref double x2, [In, Out] ref double y2, [In, Out] ref double z2, [In, Out] ref double x3, [In, Out] ref double y3, [In, Out] ref double z3, [In, Out] ref double xInt1, [In, Out] ref double yInt1, [In, Out] ref double zInt1, [In, Out] ref double xInt2, [In, Out] ref double yInt2, [In, Out] ref double zInt2);

		/// <summary>
		/// Same argument shape as Mesh_Intersects_Mesh_2D, but results go into RetConstraints.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809432)]
		public virtual extern void Mesh_Intersects_Mesh([In, Out, MarshalAs(UnmanagedType.Interface)] ref TriangleMesh CuttingMesh, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection RetConstraints);

		/// <summary>
		/// Returns a double for the given BaseElevation.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809433)]
		public virtual extern double Volume([In, Out] ref double BaseElevation);

		/// <summary>
		/// ReturnAs goes across as cEnumModel.tdPolygon when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809434)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern VBA.Collection VoronoiDiagram([In, Out, Optional, DefaultParameterValue(cEnumModel.tdPolygon)] ref cEnumModel ReturnAs);

		/// <summary>
		/// Per-triangle form of GetExtents, with Index as the first argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809436)]
		public virtual extern void GetTriangleExtents([In, Out] ref int Index, [In, Out] ref double xmin, [In, Out] ref double ymin, [In, Out] ref double zmin, [In, Out] ref double xmax, [In, Out] ref double ymax, [In, Out] ref double zmax);
	}
}
