/*
 * Connects .NET delegates to the Reposition events of a COM object that acts as a connection-point
 * container, such as an ADO recordset. The constructor keeps the container, and the first
 * subscription looks up the connection point. Each added delegate gets its own sink helper, which
 * is advised on that point, and its cookie is stored for a later Unadvise. Removing the last
 * helper releases the connection point, so a later add looks it up again. All subscription changes
 * run under a lock on this instance.
 */
namespace IxvaBex
{
    using ADODB;
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed class __clsRecordset_EventProvider : __clsRecordset_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Lazy setup, called only while the lock is held and only when no connection point is
        /// cached.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            // The GUID built from these bytes is the interface ID that FindConnectionPoint looks
            // up on the container.
            Guid riid = new Guid(new byte[] { 0xcc, 0x63, 0xb2, 0x4f, 3, 0xa4, 0x20, 0x4f, 0x9f, 0xa1, 110, 0xbc, 0x6a, 200, 0x21, 0x35 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_Reposition(__clsRecordset_RepositionEventHandler EventDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __clsRecordset_SinkHelper item = new __clsRecordset_SinkHelper();
                int pdwCookie = 0;
                
                // Advise hands back the cookie that remove_Reposition later passes to Unadvise.
                this.m_ConnectionPoint.Advise(item, out pdwCookie);
                item.m_dwCookie = pdwCookie;
                item.m_RepositionDelegate = EventDelegate;
                this.m_aEventSinkHelpers.Add(item);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes only the first helper whose delegate equals the one given, and does nothing if
        /// there are no helpers.
        /// </summary>
        public void remove_Reposition(__clsRecordset_RepositionEventHandler EventDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is taken before RemoveAt, so a count of 1 means the helper just
                    // removed was the last one.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __clsRecordset_SinkHelper helper = (__clsRecordset_SinkHelper) this.m_aEventSinkHelpers[index];
                            if ((helper.m_RepositionDelegate != null) && helper.m_RepositionDelegate.Equals(EventDelegate))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    // Drops the wrapper's reference, and the nulls that follow
                                    // make the next add call Init again.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        // The event interface's events, routed to the add_/remove_ methods above.
        event __clsRecordset_RepositionEventHandler __clsRecordset_Event.Reposition { add { this.add_Reposition(value); } remove { this.remove_Reposition(value); } }

        public __clsRecordset_EventProvider(object RCWObject)
        {
            // The cast throws InvalidCastException if the object does not implement
            // IConnectionPointContainer.
            this.m_ConnectionPointContainer = (IConnectionPointContainer) RCWObject;
        }

        public void Dispose()
        {
            // Only suppresses finalization, while sinks and the connection point are released
            // through remove_Reposition.
            GC.SuppressFinalize(this);
        }
    }
}
