using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// .NET face of the __clsSQLServer source interface: handlers added to these events are wired
    /// to the component's connection point by __clsSQLServer_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(__clsSQLServer), typeof(__clsSQLServer_EventProvider))]
    [TypeLibType((short)16)]
    public interface __clsSQLServer_Event
    {
        event __clsSQLServer_ProcessEventHandler Process;
        event __clsSQLServer_ErrorMsgEventHandler ErrorMsg;
        event __clsSQLServer_OnStateChangedEventHandler OnStateChanged;
        event __clsSQLServer_StateMsgEventHandler StateMsg;
        event __clsSQLServer_RestartServerMsgEventHandler RestartServerMsg;
    }
}
