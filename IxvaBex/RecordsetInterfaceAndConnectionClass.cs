/*
 * Declares COM interop bindings for a recordset interface and a creatable connection class, so
 * managed code can call a COM component that works with ADODB objects. Each member has no managed
 * body: the runtime forwards the call to the COM object, marshaling strings as BSTRs, object
 * values as VARIANTs and interface types as COM interface pointers. Most parameters are declared
 * by reference with in/out direction, so the COM side may write new values back into the caller's
 * variables. The recordset interface returns connection objects, and the connection class can take
 * an existing connection through SetConnection, which ties the two types together.
 */
namespace IxvaBex
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using ADODB;
    using VBA;

    /// <summary>
    /// The Guid gives the interface identity used in QueryInterface. No InterfaceType attribute is
    /// set, so the interface is treated as dual and calls go through vtable slots in declaration
    /// order: inserting, removing or reordering members shifts every later slot and makes calls
    /// land on the wrong COM method. DefaultMember("Fields") matches the DispId 0 on Fields, so
    /// default-member access resolves to Fields.
    /// </summary>
    [ComImport, TypeLibType((short) 4304), Guid("C7303575-13C9-4015-8520-2AE6D2A440DD"), ComConversionLoss, DefaultMember("Fields")]
    public interface _clsRecordset
    {
        /// <summary>
        /// InternalCall with MethodCodeType.Runtime means the runtime supplies the call stub. The
        /// DispId is the dispatch ID that late-bound IDispatch callers use for this member. The
        /// returned BSTR is converted into a managed string.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime callable wrapper typed as
        /// clsConnection, so the caller works with the same COM object the recordset holds rather
        /// than a managed copy.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsConnection GetConnection();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetUserID();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Recordsource();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTablename();
        [DispId(0x6003000D), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetDefaultValues();
        /// <summary>
        /// Unlike most members here, both arguments are passed by value and marked In only, so
        /// nothing is written back to the caller.
        /// </summary>
        [DispId(0x6003000E), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string tdCheckDataType([In] short intDatentyp, [In, MarshalAs(UnmanagedType.BStr)] string strWert);
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetDataSource();
        /// <summary>
        /// Members returning object with MarshalAs Struct receive a COM VARIANT. The value arrives
        /// as a boxed managed value, or as null when the VARIANT is empty.
        /// </summary>
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Edit();
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsRecordset Clone();
        /// <summary>
        /// The VARIANT is passed in and out by reference, so after the call the caller's variable
        /// may hold a different object than the one passed.
        /// </summary>
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetRecordset([In, Out, MarshalAs(UnmanagedType.Struct)] ref object oRec);
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int State();
        /// <summary>
        /// The flag is optional and defaults to true. Because it is a ref parameter, C# COM interop
        /// lets a caller omit it and pass a temporary that holds the default. A variable passed
        /// explicitly can be overwritten by the callee.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool AddNew([In, Out, Optional, DefaultParameterValue(true)] ref bool bGetAutoNewID);
        [DispId(0x6003001A), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Delete();
        [DispId(0x6003001B), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Update([In, Out, Optional, DefaultParameterValue(true)] ref bool AutoGeaendertAmUserId);
        [DispId(0x6003001C), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Refresh([In, Out, Optional, DefaultParameterValue(true)] ref bool KeepActualPosition);
        [DispId(0x6003001D), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Resync();
        [DispId(0x6003001E), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetConnection([In, Out, MarshalAs(UnmanagedType.Struct)] ref object ADODBconnection);
        [DispId(0x6003001F), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int AbsolutePosition();
        [DispId(0x60030020), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int RecordCount();
        /// <summary>
        /// Only sFields has a declared default, "*". The remaining optional strings carry no
        /// DefaultParameterValue, so their value when omitted depends on how the caller or runtime
        /// fills a missing argument.
        /// </summary>
        [DispId(0x60030021), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool OpenRecordsetExt([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable, [In, Out, Optional, DefaultParameterValue("*"), MarshalAs(UnmanagedType.BStr)] ref string sFields, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sCriteria, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sGroupBy, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sOrderBy);
        [DispId(0x60030022), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ADODB.Recordset GetAdoRecordset();
        /// <summary>
        /// When omitted, the ADODB enum defaults are a static cursor, optimistic locking and
        /// client-side cursor location. All of them are in/out, so an explicitly passed variable
        /// may come back changed.
        /// </summary>
        [DispId(0x60030023), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool OpenRecordset([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL, [In, Out, Optional, DefaultParameterValue(CursorTypeEnum.adOpenStatic)] ref CursorTypeEnum Cursortype, [In, Out, Optional, DefaultParameterValue(LockTypeEnum.adLockOptimistic)] ref LockTypeEnum Locktype, [In, Out, Optional, DefaultParameterValue(CursorLocationEnum.adUseClient)] ref CursorLocationEnum CursorLocation, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref clsConnection AternativeConnection);
        /// <summary>
        /// get_SQLParsingON and set_SQLParsingON share one DispId, which marks them as the getter
        /// and setter of one COM property. The setter takes its value by reference.
        /// </summary>
        [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool get_SQLParsingON();
        [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_SQLParsingON([In, Out] ref bool p0);
        [DispId(0x60030025), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object CloseRecordset();
        [DispId(0x60030026), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsConnection ActiveConnection();
        [DispId(0x60030027), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Find([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criteria);
        /// <summary>
        /// DispId 0 makes this the default member. Index is a VARIANT, so the COM side receives
        /// whatever type the caller boxes, such as a number or a string.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsField Fields([In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Index);
        /// <summary>
        /// A bool return on this dual interface is marshaled as a two-byte VARIANT_BOOL. A nonzero
        /// value becomes true.
        /// </summary>
        [DispId(0x60030029), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool EOF();
        [DispId(0x6003002A), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool BOF();
        [DispId(0x6003002B), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object MoveNext();
        [DispId(0x6003002C), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object MoveFirst();
        [DispId(0x6003002D), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object MoveLast();
        [DispId(0x6003002E), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object MovePrevious();
        [DispId(0x6003002F), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Bookmark();
        /// <summary>
        /// MoveDataGridCursor is optional and defaults to false when omitted.
        /// </summary>
        [DispId(0x60030030), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FindFirst([In, Out, MarshalAs(UnmanagedType.BStr)] ref string s, [In, Out, Optional, DefaultParameterValue(false)] ref bool MoveDataGridCursor);
        [DispId(0x60030031), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object CancelEdit();
        [DispId(0x60030034), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Name();
        /// <summary>
        /// The Filter accessors share DispId 0x68030000 like the SQLParsingON pair. Here the setter
        /// is declared before the getter, and that order fixes their vtable slots.
        /// </summary>
        [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_Filter([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_Filter();
        /// <summary>
        /// The result arrives as a VBA.Collection COM object, not a managed collection, so it is
        /// read through the VBA Collection interface.
        /// </summary>
        [DispId(0x60030035), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection GetMandatoryFields([In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName);
        [DispId(0x60030036), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPrimaryKey([In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName);
        [DispId(0x60030037), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetPrimaryKey([In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string PKeyName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FieldName);
        [DispId(0x60030038), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetDefaultValue([In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FieldName);
        /// <summary>
        /// DefaultNr, GruppierungID and AternativeConnection are all in/out references. The
        /// optional GruppierungID is a VARIANT and AternativeConnection is an interface pointer, so
        /// either can arrive empty on the COM side when omitted.
        /// </summary>
        [DispId(0x60030039), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double GetNeueStammdatenNr([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strTabelle, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strFeldName, [In, Out] ref double DefaultNr, [In, Out, MarshalAs(UnmanagedType.Struct), Optional] ref object GruppierungID, [In, Out, MarshalAs(UnmanagedType.Interface), Optional] ref clsConnection AternativeConnection);
        /// <summary>
        /// ParameterWertSet and ParameterWertGet take the same strSchluessel argument, so a value
        /// stored under a key is read back by passing that key.
        /// </summary>
        [DispId(0x6003003A), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ParameterWertSet([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strSchluessel, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strWert);
        [DispId(0x6003003B), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParameterWertGet([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strSchluessel);
    }

    /// <summary>
    /// The Guid here is the class identifier. Together with TypeLibTypeFlags.FCanCreate and
    /// ComImport, `new clsConnectionClass()` creates the COM object through that CLSID.
    /// ClassInterfaceType.None means no generated class interface is exposed, only _clsConnection
    /// and clsConnection.
    /// </summary>
    [ComImport, Guid("3DAB5E37-E309-4341-897E-B4D3EC9285ED"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComConversionLoss]
    public class clsConnectionClass : _clsConnection, clsConnection
    {
        /// <summary>
        /// Each member is virtual extern with a runtime-supplied body, so calls are forwarded to
        /// the underlying COM object. The DispIds belong to the connection interfaces and are
        /// separate from the recordset interface's numbering: LastErrorMsg is 0x60030010 here but
        /// 0x60030004 on _clsRecordset.
        /// </summary>
        [DispId(0x6003000B), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object BeginTrans();
        [DispId(0x6003000A), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object CloseConnection();
        /// <summary>
        /// CommitTrans and RollbackTrans pair with BeginTrans, and IsTransaction reports a bool
        /// through the same COM object. The order of these calls is enforced by the COM component,
        /// not by these declarations.
        /// </summary>
        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object CommitTrans();
        [DispId(0x6003000F), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool ExecuteSQL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL);
        /// <summary>
        /// The result is an ADODB.Connection wrapper, not a clsConnection, so callers get the ADODB
        /// object directly.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ADODB.Connection GetConnection();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern short GetDatenbankTyp();
        /// <summary>
        /// Unlike the other parameters in this class, blMitSystemtabellen is passed by value and
        /// marked In only, so the callee cannot change the caller's variable.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern VBA.Collection GetTableNames([In, Optional] bool blMitSystemtabellen);
        [DispId(0x6003000E), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsTransaction();
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LastErrorMsg();
        /// <summary>
        /// set_ConnectionString and get_ConnectionString share DispId 0x68030011 and form one COM
        /// property. The setter takes its BSTR by reference.
        /// </summary>
        [DispId(0x68030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_ConnectionString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x68030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_ConnectionString();
        /// <summary>
        /// When omitted, Provider defaults to "Microsoft.Jet.OLEDB.4.0" and UserID to "Admin", and
        /// Password has its own declared default. All four strings are in/out, so explicitly passed
        /// variables may come back changed.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool OpenDatabase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataSource, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("Microsoft.Jet.OLEDB.4.0")] ref string Provider, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("Admin")] ref string UserID, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] ref string Password);
        /// <summary>
        /// The connection string is optional and carries no declared default, so an omitted value
        /// reaches the COM side as whatever the interop layer supplies for a missing BSTR.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool OpenDBByConnectionString([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sConnectionString);
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool ReOpenDB();
        [DispId(0x6003000D), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object RollbackTrans();
        /// <summary>
        /// Con is an in/out VARIANT, so the caller's variable may be replaced during the call.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SetConnection([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Con);
    }
}
