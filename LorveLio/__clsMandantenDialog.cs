/*
 * Declares the dispatch interface on which the tenant dialog COM object calls back a .NET sink, by
 * DispId, around showing, processing, backups and SQL execution. Each signature matches the
 * __clsMandantenDialog delegate of the same event name, so a parameter change here must be made
 * there too.
 */
namespace LorveLio {
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Event source of the tenant dialog (the interface __clsMandantenDialog_EventProvider looks
    /// up). Dispatch-only like __clsSQLServer; the DispIds follow the order the events are declared
    /// in, as in __clsSQLServer.
    /// </summary>
    [Guid("E1C90516-4C23-4B2B-A770-0D1186F33FCC")]
    [ComImport()]
    [TypeLibType((short)(4240))]
    [InterfaceType((short)(2))]
    public interface __clsMandantenDialog
    {
        /// <summary>
        /// hwnd is passed by reference, so a handler's write goes back to the component.
        /// </summary>
        [PreserveSig()]
        [DispId(1)]
        void BeforeShowing([In()] [Out()] ref int hwnd);

        [PreserveSig()]
        [DispId(2)]
        void BeforeProcessing();

        [PreserveSig()]
        [DispId(3)]
        void AfterProcessing();

        /// <summary>
        /// Percent arrives by reference, unlike the plain int of the server's Process event.
        /// </summary>
        [PreserveSig()]
        [DispId(4)]
        void BackupProgress([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sMessage, [In()] [Out()] ref int Percent);

        /// <summary>
        /// BeforeSQL, AfterSQL and OnErrorSQL share one signature; both the SQL text and the
        /// connection go by reference.
        /// </summary>
        [PreserveSig()]
        [DispId(5)]
        void BeforeSQL([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL, [In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);

        [PreserveSig()]
        [DispId(6)]
        void AfterSQL([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL, [In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);

        [PreserveSig()]
        [DispId(7)]
        void OnErrorSQL([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL, [In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon);
    }
}
