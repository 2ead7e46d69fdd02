namespace Terrain5;

using System.Runtime.InteropServices;

// Coclass interfaces: each one names the default interface of its class and the class that
// "new" makes, as interop assemblies declare them. They share the GUID of that default interface.

[ComImport, Guid("03F3A259-0073-4CDF-BF68-730517D254CE"), CoClass(typeof(TriangulatorClass))]
public interface Triangulator : _Triangulator
{
}

[ComImport, Guid("211ED6D8-9114-47E8-B4F6-59EB02D60F94"), CoClass(typeof(AnisotropicTriangulatorClass))]
public interface AnisotropicTriangulator : _AnisotropicTriangulator
{
}

[ComImport, Guid("CD1A006C-6DB9-4A9C-AEEC-3D715B4680EB"), CoClass(typeof(TriangleMeshClass))]
public interface TriangleMesh : _TriangleMesh
{
}

[ComImport, Guid("A908738D-416A-486D-B923-742F5FF17300"), CoClass(typeof(PointListClass))]
public interface PointList : _PointList
{
}

[ComImport, Guid("C0F5B712-D364-4338-B0C5-4C33E14DEDEB"), CoClass(typeof(QuadMeshClass))]
public interface QuadMesh : _QuadMesh
{
}

[ComImport, Guid("43C44067-9E61-46F1-BE16-478B9632F1FE"), CoClass(typeof(SolidMeshClass))]
public interface SolidMesh : _SolidMesh
{
}

[ComImport, Guid("2B045271-F40C-4D66-9A7E-854FFD6CB6CE"), CoClass(typeof(cDEMClass))]
public interface cDEM : _cDEM
{
}

[ComImport, Guid("03B85575-41B3-41F8-B376-E6AF656847D5"), CoClass(typeof(StatusClass))]
public interface Status : _Status, __Status_Event
{
}

/// <summary>
/// The events of the source interface __Status, wired through __Status_EventProvider.
/// </summary>
[ComEventInterface(typeof(__Status), typeof(__Status_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
public interface __Status_Event
{
    event __Status_ProgressEventHandler Progress;
    event __Status_EscKeyPressedEventHandler EscKeyPressed;
}
