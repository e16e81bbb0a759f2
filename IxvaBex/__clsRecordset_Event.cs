namespace IxvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// .NET face of the __clsRecordset source interface: handlers added to Reposition are wired to
    /// the component's connection point by __clsRecordset_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(__clsRecordset), typeof(__clsRecordset_EventProvider))]
    [TypeLibType((short)16)]
    public interface __clsRecordset_Event
    {
        event __clsRecordset_RepositionEventHandler Reposition;
    }
}
