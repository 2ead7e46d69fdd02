/*
 * Implements the __Status callbacks by forwarding each one to its delegate field; when that
 * delegate is null the callback does nothing, and the ref argument returns to the caller
 * unchanged.
 */
namespace Terrain5;

using System;
using System.Runtime.InteropServices;

[ClassInterface(ClassInterfaceType.None)]
[TypeLibType(TypeLibTypeFlags.FHidden)]
public sealed class __Status_SinkHelper : __Status {
    public __Status_ProgressEventHandler m_ProgressDelegate;

    public void Progress(ref int a) {
        if (m_ProgressDelegate != null) {
            m_ProgressDelegate(ref a);
            return;
        }
    }

    public __Status_EscKeyPressedEventHandler m_EscKeyPressedDelegate;

    public void EscKeyPressed(ref bool a) {
        if (m_EscKeyPressedDelegate != null) {
            m_EscKeyPressedDelegate(ref a);
            return;
        }
    }

    public int m_dwCookie;
    /// <summary>
    /// The constructor is internal, so only this assembly can create instances, and each one starts
    /// with the cookie at zero and both delegates unset.
    /// </summary>
    internal __Status_SinkHelper() {
        this.m_dwCookie = 0;
        this.m_ProgressDelegate = null;
        this.m_EscKeyPressedDelegate = null;
    }

}
