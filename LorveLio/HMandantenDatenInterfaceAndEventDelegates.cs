/*
 * Declares the COM-imported dual interface of a client-data manager, together with .NET delegate
 * types for events raised by a dialog object and an SQL server object. Calls go through the
 * interface by DispId. Object references travel as COM interface pointers and strings travel as
 * BSTRs, both by reference, so the COM side can replace what the caller holds. The delegates are
 * hidden from COM and serve only as handler types on the managed side.
 */
namespace LorveLio {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The Guid must match the interface IID in the registered type library, otherwise casting a
    /// COM object to this type fails with an InvalidCastException.
    /// </summary>
    [Guid("5CFA67B4-BF28-4CC2-A0AC-5DD7B35766AF")]
    [ComImport()]
    [TypeLibType(((short)(4304)))]
    public interface _clsHMandantenDaten {

        [DispId(1610809347)]
        bool SetParameter([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref clsConnectionData oConnectionData);

        /// <summary>
        /// Both arguments are in/out references, so after the call oMandantenDaten and sApplication
        /// may hold values set by the COM object. The boolean result carries no further detail of
        /// its own.
        /// </summary>
        [DispId(1610809348)]
        bool Add([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string sApplication);

        [DispId(1610809349)]
        bool Delete([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);

        [DispId(1610809350)]
        bool DialogEnabled();

        [DispId(1610809351)]
        bool Save([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);

        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten GetLastMandant();

        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();

        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten ActualObject();
    }
    
    
    /// <summary>
    /// Not exposed to COM. The ref int lets a handler write a window handle value back to the code
    /// that raised the event.
    /// </summary>
    [ComVisible(false)]
    public delegate void __clsMandantenDialog_BeforeShowingEventHandler([In, Out] ref int hwnd);

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_BeforeProcessingEventHandler();

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_AfterProcessingEventHandler();

    [ComVisible(false)]
    public delegate void __clsSQLServer_OnStateChangedEventHandler([In, Out] ref eConnectionState eState);

    /// <summary>
    /// This is the only delegate whose arguments are passed by value, so a handler cannot report
    /// anything back through it.
    /// </summary>
    [ComVisible(false)]
    public delegate void __clsSQLServer_ProcessEventHandler([In] int Percent, [In] int MaxNumber);

    /// <summary>
    /// bAbort is passed by reference, so a value a handler assigns to it is seen by the code that
    /// raised the event after the handler returns.
    /// </summary>
    [ComVisible(false)]
    public delegate void __clsSQLServer_ErrorMsgEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sError, [In, Out] ref bool bAbort);

    [ComVisible(false)]
    public delegate void __clsSQLServer_StateMsgEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sStatus, [In, Out] ref bool bAbort);

    [ComVisible(false)]
    public delegate void __clsSQLServer_RestartServerMsgEventHandler([In, Out, MarshalAs(UnmanagedType.Struct)] ref object sMessage, [In, Out] ref bool bAbort);

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_BackupProgressEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sMessage, [In, Out] ref int Percent);

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_BeforeSQLEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_AfterSQLEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);

    [ComVisible(false)]
    public delegate void __clsMandantenDialog_OnErrorSQLEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);
}
