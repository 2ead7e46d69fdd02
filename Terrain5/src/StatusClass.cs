/*
 * Declares the creatable COM class behind Status, forwarding each call to the registered component
 * and raising its events through the __Status source interface named in ComSourceInterfaces.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Terrain5
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [GuidAttribute("5389AA8B-6032-4E39-9BED-EFB688B94094")]
    [ComSourceInterfaces("Terrain5.__Status\0\0")]
    [ComImportAttribute]
    public class StatusClass : _Status, Status, __Status_Event
    {
        [DispIdAttribute(1610809344)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Listen();

        /// <summary>
        /// Both arguments are ByRef, so pass variables. CheckTimer defaults to true when omitted.
        /// </summary>
        [DispIdAttribute(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void SendEvents([In][Out] ref int PercentComplete, [In][Out] [Optional] [DefaultParameterValueAttribute(true)] ref bool CheckTimer);

        /// <summary>
        /// Handlers attach through __Status_EventProvider, as __Status_Event declares.
        /// </summary>
        public virtual extern event __Status_ProgressEventHandler Progress;

        public virtual extern event __Status_EscKeyPressedEventHandler EscKeyPressed;
    }
}
