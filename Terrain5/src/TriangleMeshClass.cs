namespace Terrain5 {
    /// <summary>
    /// Empty wrapper for the registered triangle mesh COM class; all its members come from the
    /// implemented interfaces, and the GUID must match the registration.
    /// </summary>
    // Attributes in TriangleMeshClass.ComMembers.cs (this copy named the GUID 4FB512F5-F6E0-4A35-A2E1-BFB928A70DAA).
    public partial class TriangleMeshClass : _TriangleMesh, TriangleMesh {
    }
}
