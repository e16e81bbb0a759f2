/*
 * Turns two COM connection points into .NET event subscriptions. Each provider wraps an object
 * cast to IConnectionPointContainer, and on the first add it looks up one connection point by
 * interface ID. Every add call creates a new sink helper, advises it on that connection point,
 * stores the returned cookie and the caller's delegate on it, and appends it to a shared list.
 * Every remove call finds the first helper whose matching delegate field equals the handler and
 * unadvises it by cookie. Once the list is empty, it releases the connection point and clears both
 * fields, so the next add starts over through Init.
 */
namespace LorveLio 
{

    /// <summary>
    /// Handles the five event kinds of its event interface. Every kind shares one connection point
    /// and one helper list, and each helper carries exactly one delegate, set by the add method
    /// that created it.
    /// </summary>
    internal sealed class __clsSQLServer_EventProvider : __clsSQLServer_Event, System.IDisposable {
        /// <summary>
        /// Set once by the constructor and only read by Init. The connection point lookup is
        /// deferred until the first handler is added.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One entry per advised handler, in the order they were added. It is null before the first
        /// add and again after the last matching remove, and the remove methods use that null to
        /// skip searching.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no handler is advised. The add methods use this null test to decide whether
        /// Init must run first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Called only from the add methods, inside the lock, when m_ConnectionPoint is null. It
        /// sets both the connection point and a fresh, empty helper list, so the two fields come
        /// back into use together.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // Interface ID of the outgoing event interface whose connection point this provider
            // subscribes to. It is passed by ref because FindConnectionPoint takes a reference to
            // a GUID.
            System.Guid riid = new System.Guid(new byte[] {12, 157, 172, 188, 149, 161, 178, 69, 136, 103, 217, 232, 82, 95, 64, 190});
            // Asks the container for the connection point matching riid. The result lands in pCP
            // and is stored unchanged on the next line.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out pCP);
            this.m_ConnectionPoint = pCP;
            // A new list replaces whatever was there. This is safe only because Init runs when the
            // connection point is null, and the code nulls the list at the same moment.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Each call gets its own COM subscription. Adding the same delegate twice yields two
        /// helpers with two cookies, and it takes two remove_Process calls to drop both.
        /// </summary>
        public void add_Process(__clsSQLServer_ProcessEventHandler handler) {
            // Locking on the provider makes the Init check, the Advise and the list update one
            // step with respect to other add and remove calls on the same instance.
            lock(this) {
                // True on the first add, and again after the last handler was removed and the
                // connection point released.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The helper is the sink object handed to the connection point. Only the field for
                // this event kind is set on it, so the other remove methods never match it.
                __clsSQLServer_SinkHelper helper = new __clsSQLServer_SinkHelper();
                int cookie = 0;
                // Registers the helper with the COM source and returns the cookie that identifies
                // this subscription. If Advise throws, the helper is never added to the list.
                m_ConnectionPoint.Advise(helper, out cookie);
                // Kept on the helper because Unadvise needs exactly this cookie to end this one
                // subscription.
                helper.m_dwCookie = cookie;
                helper.m_ProcessDelegate = handler;
                // The helper is appended only after a successful Advise, so every list entry has a
                // live cookie.
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes at most one subscription per call: the first helper, in list order, whose
        /// Process delegate equals the handler. Delegate equality compares target and method, so a
        /// handler made from the same instance method matches. An unknown handler, or a call before
        /// any add, changes nothing.
        /// </summary>
        public void remove_Process(__clsSQLServer_ProcessEventHandler handler) {
            lock(this) {
                // Null when nothing was ever added or everything was removed, and then there is
                // nothing to unadvise.
                if ((m_aEventSinkHelpers != null)) {
                    // Read once before the loop. This is what makes the break below necessary.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsSQLServer_SinkHelper helper = ((__clsSQLServer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // Helpers created by the other add methods leave this field null. The null
                        // check skips them before Equals is called.
                        if (((helper.m_ProcessDelegate != null) 
                                    && (helper.m_ProcessDelegate.Equals(handler) == true))) {
                            // The helper is taken out of the list before Unadvise runs. The cookie
                            // is read from the local variable, not from the list.
                            m_aEventSinkHelpers.RemoveAt(index);
                            // Ends the COM subscription for this helper alone. Other helpers on
                            // the same connection point stay advised.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: with helpers [A, B], removing B leaves a count of 1 and
                            // keeps the connection point. A later removal of A brings the count to
                            // 0 and takes this branch.
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                // Drops the runtime wrapper's reference to the connection point
                                // once no subscription uses it. The field is nulled right after,
                                // so no later call touches the released wrapper.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Required: count was read before RemoveAt, so continuing the loop would
                            // index past the shortened list.
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same subscription steps as add_Process, but the delegate goes into the helper's ErrorMsg
        /// field. Init runs here too if no handler of any kind is currently advised.
        /// </summary>
        public void add_ErrorMsg(__clsSQLServer_ErrorMsgEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsSQLServer_SinkHelper helper = new __clsSQLServer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ErrorMsgDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Matches only on the ErrorMsg field, so a Process or StateMsg handler that happens to be
        /// the same delegate is not touched. The last removal of any kind releases the shared
        /// connection point.
        /// </summary>
        public void remove_ErrorMsg(__clsSQLServer_ErrorMsgEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsSQLServer_SinkHelper helper = ((__clsSQLServer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ErrorMsgDelegate != null) 
                                    && (helper.m_ErrorMsgDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Creates one helper and one cookie per call, storing the handler in the OnStateChanged
        /// field. Duplicate delegates get separate subscriptions.
        /// </summary>
        public void add_OnStateChanged(__clsSQLServer_OnStateChangedEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsSQLServer_SinkHelper helper = new __clsSQLServer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnStateChangedDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Searches the shared list in add order and ends the first OnStateChanged subscription
        /// whose delegate equals the handler. It does nothing when the list is null or no helper
        /// matches.
        /// </summary>
        public void remove_OnStateChanged(__clsSQLServer_OnStateChangedEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsSQLServer_SinkHelper helper = ((__clsSQLServer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_OnStateChangedDelegate != null) 
                                    && (helper.m_OnStateChangedDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a StateMsg subscription through the same shared connection point. It calls Init
        /// first when no handler of any kind is advised.
        /// </summary>
        public void add_StateMsg(__clsSQLServer_StateMsgEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsSQLServer_SinkHelper helper = new __clsSQLServer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_StateMsgDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes the first helper whose StateMsg delegate equals the handler. If that was the
        /// last helper of any kind, the connection point is released and both fields are cleared.
        /// </summary>
        public void remove_StateMsg(__clsSQLServer_StateMsgEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsSQLServer_SinkHelper helper = ((__clsSQLServer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_StateMsgDelegate != null) 
                                    && (helper.m_StateMsgDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Last of the five add methods, built on the same pattern. The RestartServerMsg handler is
        /// stored on a new helper after Advise returns its cookie.
        /// </summary>
        public void add_RestartServerMsg(__clsSQLServer_RestartServerMsgEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsSQLServer_SinkHelper helper = new __clsSQLServer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_RestartServerMsgDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Matches only on the RestartServerMsg field. The break after RemoveAt keeps the loop from
        /// reading past the shortened list.
        /// </summary>
        public void remove_RestartServerMsg(__clsSQLServer_RestartServerMsgEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsSQLServer_SinkHelper helper = ((__clsSQLServer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_RestartServerMsgDelegate != null) 
                                    && (helper.m_RestartServerMsgDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        // The event interface's events, routed to the add_/remove_ methods above.
        event __clsSQLServer_ProcessEventHandler __clsSQLServer_Event.Process { add { this.add_Process(value); } remove { this.remove_Process(value); } }
        /// <summary>
        /// Like every event below, this forwards to its add_ or remove_ method, so subscribing with
        /// += or -= through the interface follows the same locking and cookie handling.
        /// </summary>
        event __clsSQLServer_ErrorMsgEventHandler __clsSQLServer_Event.ErrorMsg { add { this.add_ErrorMsg(value); } remove { this.remove_ErrorMsg(value); } }
        event __clsSQLServer_OnStateChangedEventHandler __clsSQLServer_Event.OnStateChanged { add { this.add_OnStateChanged(value); } remove { this.remove_OnStateChanged(value); } }
        event __clsSQLServer_StateMsgEventHandler __clsSQLServer_Event.StateMsg { add { this.add_StateMsg(value); } remove { this.remove_StateMsg(value); } }
        event __clsSQLServer_RestartServerMsgEventHandler __clsSQLServer_Event.RestartServerMsg { add { this.add_RestartServerMsg(value); } remove { this.remove_RestartServerMsg(value); } }

        /// <summary>
        /// Performs only a cast here; no COM call for the connection point happens until the first
        /// add. An object that does not support IConnectionPointContainer fails at this cast, with
        /// an InvalidCastException.
        /// </summary>
        public __clsSQLServer_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Only suppresses finalization. It neither unadvises helpers nor releases the connection
        /// point, which happens only through the remove methods.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Same subscription pattern as the provider above, applied to its own event interface with
    /// seven event kinds. This class has its own lock, list and connection point, independent of
    /// the other provider.
    /// </summary>
    internal sealed class __clsMandantenDialog_EventProvider : __clsMandantenDialog_Event, System.IDisposable {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Runs inside an add method's lock when no connection point is held. It looks up the
        /// connection point for this provider's event interface and starts an empty helper list.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // Interface ID identifying which of the container's connection points this provider
            // uses.
            System.Guid riid = new System.Guid(new byte[] {22, 5, 201, 225, 35, 76, 43, 75, 167, 112, 13, 17, 134, 243, 63, 204});
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out pCP);
            this.m_ConnectionPoint = pCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Advises a new helper carrying the BeforeShowing handler. Every call adds a separate
        /// subscription, even for a delegate that is already registered.
        /// </summary>
        public void add_BeforeShowing(__clsMandantenDialog_BeforeShowingEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BeforeShowingDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Ends the first BeforeShowing subscription whose delegate equals the handler. Helpers of
        /// other kinds have this field null and are skipped.
        /// </summary>
        public void remove_BeforeShowing(__clsMandantenDialog_BeforeShowingEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_BeforeShowingDelegate != null) 
                                    && (helper.m_BeforeShowingDelegate.Equals(handler) == true))) {
                            // RemoveAt happens before Unadvise, and the helper stays reachable
                            // through the local variable for its cookie.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // An empty list here means no handler of any of the seven kinds
                            // remains, so the shared connection point is released.
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Required because count was read before RemoveAt.
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Subscribes a BeforeProcessing handler, calling Init first if the connection point was
        /// released or never found.
        /// </summary>
        public void add_BeforeProcessing(__clsMandantenDialog_BeforeProcessingEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BeforeProcessingDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes only the first BeforeProcessing match, so a handler added twice needs two calls
        /// to be fully detached.
        /// </summary>
        public void remove_BeforeProcessing(__clsMandantenDialog_BeforeProcessingEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_BeforeProcessingDelegate != null) 
                                    && (helper.m_BeforeProcessingDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same add sequence: create the helper, Advise, store the cookie and the AfterProcessing
        /// delegate, then append to the list.
        /// </summary>
        public void add_AfterProcessing(__clsMandantenDialog_AfterProcessingEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_AfterProcessingDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Searches by the AfterProcessing field. Nothing happens when the list is null or no entry
        /// matches.
        /// </summary>
        public void remove_AfterProcessing(__clsMandantenDialog_AfterProcessingEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_AfterProcessingDelegate != null) 
                                    && (helper.m_AfterProcessingDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Registers the BackupProgress handler on its own helper and cookie through the shared
        /// connection point.
        /// </summary>
        public void add_BackupProgress(__clsMandantenDialog_BackupProgressEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BackupProgressDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Unadvises the first helper whose BackupProgress delegate equals the handler. The last
        /// removal of any kind releases the connection point.
        /// </summary>
        public void remove_BackupProgress(__clsMandantenDialog_BackupProgressEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_BackupProgressDelegate != null) 
                                    && (helper.m_BackupProgressDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a BeforeSQL subscription. The lock keeps it from interleaving with another add or
        /// remove on this provider.
        /// </summary>
        public void add_BeforeSQL(__clsMandantenDialog_BeforeSQLEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BeforeSQLDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Matches only on the BeforeSQL field and removes at most one helper per call.
        /// </summary>
        public void remove_BeforeSQL(__clsMandantenDialog_BeforeSQLEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_BeforeSQLDelegate != null) 
                                    && (helper.m_BeforeSQLDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Stores the AfterSQL handler on a new helper after Advise returns its cookie. A failed
        /// Advise leaves the list unchanged.
        /// </summary>
        public void add_AfterSQL(__clsMandantenDialog_AfterSQLEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_AfterSQLDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Detaches the first matching AfterSQL handler. A null list or no match leaves everything
        /// as it was.
        /// </summary>
        public void remove_AfterSQL(__clsMandantenDialog_AfterSQLEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_AfterSQLDelegate != null) 
                                    && (helper.m_AfterSQLDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Last add method of this provider, following the same steps with the OnErrorSQL field.
        /// </summary>
        public void add_OnErrorSQL(__clsMandantenDialog_OnErrorSQLEventHandler handler) {
            lock(this) {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __clsMandantenDialog_SinkHelper helper = new __clsMandantenDialog_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnErrorSQLDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Finds the first OnErrorSQL match and unadvises it. When the list empties, both fields
        /// are cleared, so the next add of any kind goes through Init again.
        /// </summary>
        public void remove_OnErrorSQL(__clsMandantenDialog_OnErrorSQLEventHandler handler) {
            lock(this) {
                if ((m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1)) {
                        __clsMandantenDialog_SinkHelper helper = ((__clsMandantenDialog_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_OnErrorSQLDelegate != null) 
                                    && (helper.m_OnErrorSQLDelegate.Equals(handler) == true))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((this.m_aEventSinkHelpers.Count == 0)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Stores the container cast to IConnectionPointContainer. The connection point lookup is
        /// deferred to the first add.
        /// </summary>
        public __clsMandantenDialog_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// As with the other provider, this only suppresses finalization. Subscriptions end only
        /// through the remove methods.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
}
