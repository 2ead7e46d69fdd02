namespace Terrain5;

/// <summary>
/// The events of __Status_Event, each one handed to its add_/remove_ method.
/// </summary>
internal sealed partial class __Status_EventProvider
{
    event __Status_ProgressEventHandler __Status_Event.Progress
    {
        add { add_Progress(value); }
        remove { remove_Progress(value); }
    }

    event __Status_EscKeyPressedEventHandler __Status_Event.EscKeyPressed
    {
        add { add_EscKeyPressed(value); }
        remove { remove_EscKeyPressed(value); }
    }

    /// <summary>
    /// Called by Dispose: unadvises every sink still attached and releases the connection point,
    /// as the last remove does.
    /// </summary>
#pragma warning disable CS0465
    private void Finalize()
#pragma warning restore CS0465
    {
        lock (this)
        {
            if (this.m_ConnectionPoint != null)
            {
                foreach (__Status_SinkHelper helper in this.m_aEventSinkHelpers)
                {
                    this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                }
                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
            }
        }
    }
}
