/*
 * Declares a runtime-callable wrapper for a COM coclass: every member is extern and is carried out
 * by the native object, reached through its DispId, so no method body runs in .NET. The members,
 * as named, cover opening and reopening a database, closing it, transactions, running SQL, listing
 * tables and reading the last error message, with ADODB and VBA types crossing the boundary.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// With ComImport, constructing this class creates the native object registered under this
    /// Guid. ClassInterfaceType.None means its members are reached only through
    /// _clsSecondConnection and clsSecondConnection.
    /// </summary>
    [ComImport]
    [Guid("8D9BA5B9-38B7-444F-9BD1-7DD5795A3571")]
    [ComConversionLoss]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class clsSecondConnectionClass : _clsSecondConnection, clsSecondConnection
    {
        [DispId(1610809388)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern short GetDatenbankTyp();
        /// <summary>
        /// When the optional flag is omitted, a C# caller passes false, the bool default.
        /// </summary>
        [DispId(1610809389)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern VBA.Collection GetTableNames([In, Optional] bool blMitSystemtabellen);
        [DispId(1610809392)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern ADODB.Connection GetConnection();
        /// <summary>
        /// Con is marshalled as a VARIANT by reference, so the native side can replace the caller's
        /// object; the returned VARIANT's meaning is not defined here.
        /// </summary>
        [DispId(1610809393)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object SetConnection([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Con);
        /// <summary>
        /// The setter and the getter below share one DispId, so together they form the single COM
        /// property ConnectionString.
        /// </summary>
        [DispId(1745027112)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void set_ConnectionString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(1745027112)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern string get_ConnectionString();
        [DispId(1610809394)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool OpenDBByConnectionString([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sConnectionString);
        [DispId(1610809395)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ReOpenDB();
        /// <summary>
        /// Omitted arguments arrive as the declared defaults, for example Provider
        /// "Microsoft.Jet.OLEDB.4.0" and UserID "Admin". All four strings are in/out BSTRs, so the
        /// native side may rewrite the caller's variables.
        /// </summary>
        [DispId(1610809396)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool OpenDatabase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataSource, [In, Out, Optional, DefaultParameterValue("Microsoft.Jet.OLEDB.4.0"), MarshalAs(UnmanagedType.BStr)] ref string Provider, [In, Out, Optional, DefaultParameterValue("Admin"), MarshalAs(UnmanagedType.BStr)] ref string UserID, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Password);
        [DispId(1610809397)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object CloseConnection();
        [DispId(1610809398)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object BeginTrans();
        [DispId(1610809399)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object CommitTrans();
        [DispId(1610809400)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object RollbackTrans();
        [DispId(1610809401)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsTransaction();
        /// <summary>
        /// SQL is passed by reference as a BSTR, so the caller's string can come back changed.
        /// </summary>
        [DispId(1610809402)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ExecuteSQL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL);
        [DispId(1610809403)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern string LastErrorMsg();
    }
}
