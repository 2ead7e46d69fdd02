using System;
using System.Runtime.InteropServices;

namespace Terrain5
{
    /// <summary>
    /// Interop interface that binds the TriangleMesh contract to its creatable coclass. The CoClass
    /// attribute lets C# code write "new _TriangleMesh()" and get a TriangleMeshClass instance.
    /// </summary>
    // ComImport and Guid in _TriangleMesh.ComMembers.cs (this copy named the GUID 55C4690B-6EFB-4CC7-A82C-D1EF18D082E2
    // and TriangleMesh as base, which now inherits _TriangleMesh).
    [CoClass(typeof(TriangleMeshClass))]
    public partial interface _TriangleMesh
    {
    }
}
