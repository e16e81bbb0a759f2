#pragma warning disable 1591

namespace IxvaBex
{
    /// <summary>
    /// ComVisible(false) keeps this delegate out of what the assembly exposes to COM. It takes no
    /// arguments, matching Reposition, and is the type of the sink's m_RepositionDelegate field.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __clsRecordset_RepositionEventHandler();

    
    /// <summary>
    ///Interface __clsRecordset
    ///</summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.GuidAttribute("4FB263CC-A403-4F20-9FA1-6EBC6AC82135")]
    public interface __clsRecordset {
        
        /// <summary>
        /// DispId 1 is the dispatch number under which Reposition is called on the sink, so the
        /// sink's Reposition must keep implementing this member. PreserveSig keeps the signature
        /// exactly as declared rather than mapping an HRESULT to an exception.
        /// </summary>
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        void Reposition();
    }

    /// <summary>
    /// ClassInterfaceType.None gives the sink no generated class interface, so COM reaches it only
    /// through __clsRecordset. Because the class is sealed and its constructor is internal,
    /// instances can only be created inside this assembly.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
    public sealed class __clsRecordset_SinkHelper : global::IxvaBex.__clsRecordset {
        
        /// <summary>
        /// This handler runs on each Reposition call, and a null value means the call is ignored.
        /// Because it is a plain field, assigning it replaces any earlier handler unless the caller
        /// combines delegates itself.
        /// </summary>
        public __clsRecordset_RepositionEventHandler m_RepositionDelegate;

        /// <summary>
        /// The constructor sets this to 0. Nothing in this class reads or changes it afterwards, so
        /// its value is whatever outside code stores there.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Runs the stored handler synchronously on the calling thread, or returns without effect
        /// if no handler is set. An exception thrown by the handler is not caught here and leaves
        /// this method.
        /// </summary>
        public void Reposition() {
            if ((this.m_RepositionDelegate != null)) {
                this.m_RepositionDelegate();
                return;
            }
        }

        /// <summary>
        /// Starts with no handler and a zero in m_dwCookie, so a Reposition call that arrives
        /// before setup does nothing.
        /// </summary>
        internal __clsRecordset_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_RepositionDelegate = null;
        }
    }

    /// <summary>
    ///_clsConnection
    ///</summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    [global::System.Runtime.InteropServices.GuidAttribute("950E47F5-7680-48B3-AB9D-71405022093A")]
    [global::System.Runtime.InteropServices.ComConversionLossAttribute()]
    public interface _clsConnection {

        /// <summary>
        /// This interface declares no InterfaceType, so by default it is dual: besides the DispIds,
        /// the order of its members must match the COM vtable. This member returns a 16-bit short.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        short GetDatenbankTyp();

        /// <summary>
        ///GetTableNames
        ///</summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::VBA.Collection GetTableNames([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] bool blMitSystemtabellen);

        /// <summary>
        /// Returns the underlying ADODB.Connection as a COM interface pointer, so callers can use
        /// ADO directly alongside this interface's own methods.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::ADODB.Connection GetConnection();

        /// <summary>
        /// Con is passed by reference as a VARIANT, so the COM side may replace the caller's
        /// object. The return value is also a VARIANT and arrives as object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object SetConnection([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Con);

        /// <summary>
        ///OpenDatabase
        ///</summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        bool OpenDatabase(
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DataSource, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("Microsoft.Jet.OLEDB.4.0")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Provider, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("Admin")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string UserID, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Password);

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object CloseConnection();

        /// <summary>
        /// BeginTrans, CommitTrans and RollbackTrans each return a VARIANT as object rather than a
        /// typed result, while IsTransaction returns a bool.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object BeginTrans();

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object CommitTrans();

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object RollbackTrans();

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        bool IsTransaction();

        /// <summary>
        ///ExecuteSQL
        ///</summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        bool ExecuteSQL([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string SQL);

        /// <summary>
        /// The BSTR result is marshalled to a managed string.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809360)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string LastErrorMsg();

        /// <summary>
        /// set_ConnectionString and get_ConnectionString share DispId 1745027089 because they are
        /// the put and get halves of one COM property, told apart by the dispatch call kind rather
        /// than by the id. The value is passed by reference, so the callee may change the caller's
        /// string.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1745027089)]
        void set_ConnectionString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        [global::System.Runtime.InteropServices.DispIdAttribute(1745027089)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_ConnectionString();

        /// <summary>
        /// sConnectionString is optional and passed by reference as a BSTR, so the callee may
        /// change the caller's variable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809364)]
        bool OpenDBByConnectionString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sConnectionString);

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809365)]
        bool ReOpenDB();
    }

    /// <summary>
    ///_clsField
    ///</summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Reflection.DefaultMemberAttribute("Value")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    [global::System.Runtime.InteropServices.GuidAttribute("E27E4593-A145-4DD2-B2A1-4033CA888A1C")]
    public interface _clsField {

        /// <summary>
        ///pvtSetFieldIndex
        ///</summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object pvtSetFieldIndex([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::ADODB.Recordset adoRec, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object FieldIndex);

        /// <summary>
        /// DispId 0 is the standard dispatch id for an object's default value, which matches the
        /// interface's DefaultMember("Value"). get_Value and set_Value together form that default
        /// property, and both carry VARIANTs.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_Value();

        /// <summary>
        /// p0 is passed in/out by reference, so the callee may modify the object the caller passes
        /// in.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(0)]
        void set_Value([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p0);

        /// <summary>
        /// Count and Name are declared as methods rather than properties, so C# calls them with
        /// parentheses.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        int Count();

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Name();
    }
}
#pragma warning restore 1591
