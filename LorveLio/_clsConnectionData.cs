/*
 * Declares a COM dual interface that holds connection settings: an application name, a connection
 * object from IxvaBex and an SQL server flag. Each of the three is exposed as a get_/set_ method
 * pair.
 */
namespace LorveLio {
    using System;
    using System.Runtime.InteropServices;
    
    [Guid("0B4DB39B-985E-4F0A-A9D5-59B33602A748")]
    [ComImport()]
    [TypeLibType(((short)(4304)))]
    public interface _clsConnectionData {
    
        /// <summary>
        /// The getter and setter share one DispId, here 1745027074, so late-bound clients see them
        /// as a single Application property.
        /// </summary>
        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_Application();
    
        [DispId(1745027074)]
        void set_Application([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
    
        /// <summary>
        /// The connection type comes from the IxvaBex type library, which must be referenced
        /// alongside this one.
        /// </summary>
        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection get_Connection();
    
        [DispId(1745027073)]
        void set_Connection([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection p0);
    
        [DispId(1745027072)]
        bool get_SQLServer();

        /// <summary>
        /// The setter takes the new value by reference, so the callee may also change the caller's
        /// variable.
        /// </summary>
        [DispId(1745027072)]
        void set_SQLServer([In()] [Out()] ref bool p0);
    }
}
