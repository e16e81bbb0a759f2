/*
 * Binds a creatable COM class describing one record. Its properties are database name, server,
 * user, password and path strings, an int MandantenID, a LastBackupDate held as a string, a
 * MandantenName and a MandantenDialog flag. Each property is a getter/setter pair sharing one
 * DispId in the 0x68030000 range, while the two methods use DispIds in the 0x6003 range.
 * SetParameter supplies a clsConnectionData and an identifier, and LastErrorMsg returns a message
 * string.
 */
namespace LorveLio
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("EE9D4AEC-176F-47D3-AE11-95AD171226FD")]
    public class clsMandantenDatenClass : _clsMandantenDaten, clsMandantenDaten
    {
        /// <summary>
        /// MandantID is a short here while the MandantenID property is an int. A value such as
        /// 40000 read from get_MandantenID therefore cannot be passed back through SetParameter
        /// without narrowing past 32767.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SetParameter([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsConnectionData oConnectionData, [In, Out] ref short MandantID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LastErrorMsg();
        /// <summary>
        /// String properties cross as BSTRs. Setters take the value by reference with In/Out
        /// marshaling, so the caller's variable is handed to COM and may be written back.
        /// </summary>
        [DispId(0x68030008), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_DBName();
        [DispId(0x68030008), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_DBName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x68030007), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_DBServerName();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030007)]
        public virtual extern void set_DBServerName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030006)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_DBUser();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030006)]
        public virtual extern void set_DBUser([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// DBPassword is read and written as a plain BSTR, exactly like DBUser.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_DBPassword();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030005)]
        public virtual extern void set_DBPassword([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030004)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_DBPath();
        [DispId(0x68030004), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_DBPath([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030003)]
        public virtual extern int get_MandantenID();
        /// <summary>
        /// Because the value is passed by reference, callers need a variable, for example int id =
        /// 5; set_MandantenID(ref id).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030003)]
        public virtual extern void set_MandantenID([In, Out] ref int p0);
        /// <summary>
        /// LastBackupDate is a string rather than a DateTime, so its format is whatever the COM
        /// side produces and consumers have to parse it themselves.
        /// </summary>
        [DispId(0x68030002), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_LastBackupDate();
        [DispId(0x68030002), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_LastBackupDate([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_MandantenName();
        [DispId(0x68030001), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_MandantenName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// MandantenDialog has the lowest property DispId, 0x68030000. Bools cross COM as
        /// VARIANT_BOOL, where true is -1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030000)]
        public virtual extern bool get_MandantenDialog();
        [DispId(0x68030000), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_MandantenDialog([In, Out] ref bool p0);
    }
}
