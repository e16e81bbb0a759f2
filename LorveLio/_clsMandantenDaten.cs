/*
 * Declares a COM dual interface for one client's database record. It covers the name, ID, server,
 * database, user, password, path, last backup date and a dialog flag, each as a get_/set_ pair
 * that shares a DispId. SetParameter takes a connection-data object and an ID, and LastErrorMsg
 * returns a string.
 */
namespace LorveLio {
    using System;
    using System.Runtime.InteropServices;
    
    [Guid("18762CE2-8DEF-4025-AE6E-5D9113BFE68A")]
    [ComImport()]
    [TypeLibType(((short)(4304)))]
    public interface _clsMandantenDaten {
        
        /// <summary>
        /// MandantID is a 16-bit short, while the MandantenID property is a 32-bit int, so an ID
        /// read from the property must be narrowed first. For example, 40000 exceeds the short
        /// maximum of 32767. Both arguments are in/out.
        /// </summary>
        [DispId(1610809353)]
        bool SetParameter([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref clsConnectionData oConnectionData, [In()] [Out()] ref short MandantID);
        
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();

        /// <summary>
        /// The DispIds of the nine properties run down from 1745027080 to 1745027072, one per
        /// get/set pair.
        /// </summary>
        [DispId(1745027080)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DBName();

        [DispId(1745027080)]
        void set_DBName([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027079)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DBServerName();

        [DispId(1745027079)]
        void set_DBServerName([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027078)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DBUser();

        [DispId(1745027078)]
        void set_DBUser([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027077)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DBPassword();

        [DispId(1745027077)]
        void set_DBPassword([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027076)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DBPath();

        [DispId(1745027076)]
        void set_DBPath([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027075)]
        int get_MandantenID();

        [DispId(1745027075)]
        void set_MandantenID([In()] [Out()] ref int p0);

        /// <summary>
        /// The last backup date is exchanged as a BSTR rather than a date type, so any parsing or
        /// formatting is left to the caller.
        /// </summary>
        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_LastBackupDate();

        [DispId(1745027074)]
        void set_LastBackupDate([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_MandantenName();

        [DispId(1745027073)]
        void set_MandantenName([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// A bool on a COM interface method is marshaled as VARIANT_BOOL by default, where true is
        /// -1.
        /// </summary>
        [DispId(1745027072)]
        bool get_MandantenDialog();

        [DispId(1745027072)]
        void set_MandantenDialog([In()] [Out()] ref bool p0);
    }
}
