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
}
