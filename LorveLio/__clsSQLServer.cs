/*
 * Declares the dispatch event-source interface of an SQL server object. A managed sink
 * implementing it receives the events under DispIds 1 to 5, and each method matches the signature
 * of the __clsSQLServer_ delegate of the same name.
 */
namespace LorveLio {
    using System;
    using System.Runtime.InteropServices;

    [Guid("BCAC9D0C-A195-45B2-8867-D9E8525F40BE")]
    [ComImport()]
    [TypeLibType((short)(4240))]
    [InterfaceType((short)(2))]
    public interface __clsSQLServer
    {
        
        /// <summary>
        /// PreserveSig keeps each signature exactly as declared, so no HRESULT is turned into an
        /// exception on return. Process is the only member that has no by-reference argument.
        /// </summary>
        [PreserveSig()]
        [DispId(1)]
        void Process([In()] int Percent, [In()] int MaxNumber);
        
        [PreserveSig()]
        [DispId(2)]
        void ErrorMsg([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sError, [In()] [Out()] ref bool bAbort);
        
        [PreserveSig()]
        [DispId(3)]
        void OnStateChanged([In()] [Out()] ref eConnectionState eState);
        
        [PreserveSig()]
        [DispId(4)]
        void StateMsg([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sStatus, [In()] [Out()] ref bool bAbort);
        
        [PreserveSig()]
        [DispId(5)]
        void RestartServerMsg([In()] [Out()] [MarshalAs(UnmanagedType.Struct)] ref object sMessage, [In()] [Out()] ref bool bAbort);
    }
}
