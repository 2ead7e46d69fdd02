namespace Terrain5 {
    /// <summary>
    /// Empty wrapper for the registered triangle mesh COM class; all its members come from the
    /// implemented interfaces, and the GUID must match the registration.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("4FB512F5-F6E0-4A35-A2E1-BFB928A70DAA")]
    public class TriangleMeshClass : _TriangleMesh, TriangleMesh {
    }
}
