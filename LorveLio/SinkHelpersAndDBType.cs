/*
 * Forwards COM-style callbacks from two event sources to .NET delegates, and defines the DBType
 * enum. Each sink helper implements an event interface, and each of its methods checks one
 * delegate field and invokes it if one is set; otherwise the call returns without effect. Ref
 * arguments let subscribers change values that flow back to the caller. The internal constructors
 * start every delegate field and the cookie cleared, so only code in this assembly can create a
 * helper and fill in its fields.
 */
namespace LorveLio {
    using System.Runtime.InteropServices;
    using System.Diagnostics;
    using Microsoft.Win32;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// With ClassInterfaceType.None, COM sees only the __clsSQLServer interface this class
    /// implements and no generated class interface; FHidden hides the type in type library
    /// browsers.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __clsSQLServer_SinkHelper : __clsSQLServer {
    	/// <summary>
    	/// There is one public delegate field per event method, and a null field means that event
    	/// has no subscriber.
    	/// </summary>
    	public __clsSQLServer_ProcessEventHandler m_ProcessDelegate;
        public __clsSQLServer_ErrorMsgEventHandler m_ErrorMsgDelegate;
        public __clsSQLServer_OnStateChangedEventHandler m_OnStateChangedDelegate;
        public __clsSQLServer_StateMsgEventHandler m_StateMsgDelegate;
        public __clsSQLServer_RestartServerMsgEventHandler m_RestartServerMsgDelegate;
        /// <summary>
        /// The cookie starts at 0, and no code in this file changes it.
        /// </summary>
        public int m_dwCookie;

        public void Process(int current, int total) {
            if ((m_ProcessDelegate != null)){
                m_ProcessDelegate(current, total);
                return;
            }
        }
        
        /// <summary>
        /// If several handlers are combined in the delegate, each runs in order and sees the
        /// message and handled values left by the one before it; the last values are what the
        /// caller gets back.
        /// </summary>
        public void ErrorMsg(ref string message, ref bool handled) {
            if ((m_ErrorMsgDelegate != null)) {
                m_ErrorMsgDelegate(ref message, ref handled);
                return;
            }
        }
        
        public void OnStateChanged(ref eConnectionState state) {
            if ((m_OnStateChangedDelegate != null)) {
                m_OnStateChangedDelegate(ref state);
                return;
            }
        }
        
        public void StateMsg(ref string message, ref bool handled) {
            if ((m_StateMsgDelegate != null)) {
                m_StateMsgDelegate(ref message, ref handled);
                return;
            }
        }
        
        /// <summary>
        /// Because data is an object passed by reference, a handler can replace it with a value of
        /// any type.
        /// </summary>
        public void RestartServerMsg(ref object data, ref bool handled) {
            if ((m_RestartServerMsgDelegate != null)) {
                m_RestartServerMsgDelegate(ref data, ref handled);
                return;
            }
        }
        
        internal __clsSQLServer_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_ProcessDelegate = null;
            this.m_ErrorMsgDelegate = null;
            this.m_OnStateChangedDelegate = null;
            this.m_StateMsgDelegate = null;
            this.m_RestartServerMsgDelegate = null;
        }
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __clsMandantenDialog_SinkHelper : __clsMandantenDialog {
        /// <summary>
        /// The same forwarding pattern as the SQL server helper applies here, with seven events for
        /// the dialog interface.
        /// </summary>
        public __clsMandantenDialog_BeforeShowingEventHandler m_BeforeShowingDelegate;
        public __clsMandantenDialog_BeforeProcessingEventHandler m_BeforeProcessingDelegate;
        public __clsMandantenDialog_AfterProcessingEventHandler m_AfterProcessingDelegate;
        public __clsMandantenDialog_BackupProgressEventHandler m_BackupProgressDelegate;
        public __clsMandantenDialog_BeforeSQLEventHandler m_BeforeSQLDelegate;
        public __clsMandantenDialog_AfterSQLEventHandler m_AfterSQLDelegate;
        public __clsMandantenDialog_OnErrorSQLEventHandler m_OnErrorSQLDelegate;
        public int m_dwCookie;

        /// <summary>
        /// Because value is passed by reference, a change made by a handler is visible to the
        /// caller once the call returns.
        /// </summary>
        public void BeforeShowing(ref int value) {
            if ((m_BeforeShowingDelegate != null)) {
                m_BeforeShowingDelegate(ref value);
                return;
            }
        }
        
        /// <summary>
        /// This event carries no arguments, so a handler can only react to it and cannot pass
        /// anything back.
        /// </summary>
        public void BeforeProcessing() {
            if ((m_BeforeProcessingDelegate != null)) {
                m_BeforeProcessingDelegate();
                return;
            }
        }
        
        public void AfterProcessing() {
            if ((m_AfterProcessingDelegate != null)) {
                m_AfterProcessingDelegate();
                return;
            }
        }
        
        public void BackupProgress(ref string message, ref int progress) {
            if ((m_BackupProgressDelegate != null)) {
                m_BackupProgressDelegate(ref message, ref progress);
                return;
            }
        }
        
        /// <summary>
        /// connection is also passed by reference, so a handler can give the caller a different
        /// clsConnection object, not just change the SQL text.
        /// </summary>
        public void BeforeSQL(ref string sql, ref IxvaBex.clsConnection connection) {
            if ((m_BeforeSQLDelegate != null)) {
                m_BeforeSQLDelegate(ref sql, ref connection);
                return;
            }
        }
        
        public void AfterSQL(ref string sql, ref IxvaBex.clsConnection connection) {
            if ((m_AfterSQLDelegate != null)) {
                m_AfterSQLDelegate(ref sql, ref connection);
                return;
            }
        }
        
        public void OnErrorSQL(ref string sql, ref IxvaBex.clsConnection connection) {
            if ((m_OnErrorSQLDelegate != null)) {
                m_OnErrorSQLDelegate(ref sql, ref connection);
                return;
            }
        }
        
        internal __clsMandantenDialog_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_BeforeShowingDelegate = null;
            this.m_BeforeProcessingDelegate = null;
            this.m_AfterProcessingDelegate = null;
            this.m_BackupProgressDelegate = null;
            this.m_BeforeSQLDelegate = null;
            this.m_AfterSQLDelegate = null;
            this.m_OnErrorSQLDelegate = null;
        }
    }

    /// <summary>
    /// The fixed GUID keeps the enum's identity the same in an exported type library.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("50863832-5DCA-4D2A-9341-0B6C571543CF")]
    public enum DBType {
        
        /// <summary>
        /// The values are not in declaration order, and eSQLServer is the only negative one.
        /// </summary>
        eSQLServer = -1,
        
        eSQL2005 = 1,
        
        /// <summary>
        /// eOther is 0, so a DBType field that was never assigned reads as eOther, not as either
        /// SQL Server value.
        /// </summary>
        eOther = 0,
    }
}
