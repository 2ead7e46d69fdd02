/*
 * Declares the COM dual interface of a native status object with two calls. Listen takes no
 * arguments, and SendEvents takes a percentage by reference plus a CheckTimer flag that defaults
 * to true when omitted.
 */
namespace Terrain5
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("03B85575-41B3-41F8-B376-E6AF656847D5")]
    public interface _Status
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        void Listen();
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        void SendEvents([In, Out] ref int PercentComplete, [In, Out, Optional, DefaultParameterValue(true)] ref bool CheckTimer);
    }
}
