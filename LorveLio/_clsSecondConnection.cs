/*
 * Declares the dual COM interface through which managed code drives a database connection object
 * implemented outside .NET. Every member is an extern binding that COM interop dispatches by
 * DispId, so no managed code runs behind these calls. The members cover opening and closing an
 * ADODB connection, transaction control, running SQL and fetching error text. Any state they share
 * lives in the COM object, not in managed fields.
 */
namespace LorveLio
{
    using ADODB;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// FHidden hides the interface from type browsers. FDual with FDispatchable lets it be called
    /// both through its vtable and through IDispatch using the DispIds below. FNonExtensible means
    /// members not listed here cannot be added at run time.
    /// </summary>
    [ComImport, ComConversionLoss, Guid("8E46DA0C-74BF-4182-AA18-C95B05CFEC1D"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _clsSecondConnection
    {
        [DispId(0x6003002c), MethodImpl(MethodImplOptions.InternalCall)]
        short GetDatenbankTyp();
        /// <summary>
        /// blMitSystemtabellen is optional, so a C# caller that omits it passes false. The names
        /// come back as a VBA Collection marshaled as an interface pointer.
        /// </summary>
        [DispId(0x6003002d), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetTableNames([In, Optional] bool blMitSystemtabellen);
        [DispId(0x60030030), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Connection GetConnection();
        /// <summary>
        /// Con is a by-reference VARIANT (UnmanagedType.Struct), so the COM side may replace what
        /// the caller's variable holds. The result is also a VARIANT.
        /// </summary>
        [DispId(0x60030031), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetConnection([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Con);
        /// <summary>
        /// This setter and the getter below share DispId 0x68030028, so COM sees them as one
        /// ConnectionString property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030028)]
        void set_ConnectionString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x68030028), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_ConnectionString();
        /// <summary>
        /// Takes one whole connection string, where OpenDatabase takes separate source, provider
        /// and credential parts.
        /// </summary>
        [DispId(0x60030032), MethodImpl(MethodImplOptions.InternalCall)]
        bool OpenDBByConnectionString([In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string sConnectionString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030033)]
        bool ReOpenDB();
        /// <summary>
        /// When omitted, Provider defaults to Microsoft.Jet.OLEDB.4.0 and UserID to Admin, so only
        /// DataSource must be supplied. All four strings are marshaled In/Out by reference.
        /// </summary>
        [DispId(0x60030034), MethodImpl(MethodImplOptions.InternalCall)]
        bool OpenDatabase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataSource, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("Microsoft.Jet.OLEDB.4.0")] ref string Provider, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("Admin")] ref string UserID, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] ref string Password);
        [DispId(0x60030035), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object CloseConnection();
        /// <summary>
        /// The three transaction methods return VARIANTs rather than bools, while IsTransaction
        /// reports its answer as a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030036)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object BeginTrans();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030037)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object CommitTrans();
        [DispId(0x60030038), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object RollbackTrans();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030039)]
        bool IsTransaction();
        /// <summary>
        /// The statement is passed by reference as a BSTR. The bool result and LastErrorMsg are the
        /// only outcome this interface exposes.
        /// </summary>
        [DispId(0x6003003a), MethodImpl(MethodImplOptions.InternalCall)]
        bool ExecuteSQL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL);
        [DispId(0x6003003b), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();
    }
}
