/*
 * Declares the managed face of a COM recordset coclass and of an integer enumeration, with
 * missing-XML-doc warnings (CS1591) turned off until the restore at the end. No member of
 * clsRecordsetClass has a managed body: each extern runtime stub is forwarded by the CLR to the
 * COM object whose CLSID is the class Guid. The COM member is chosen by DispId, with strings
 * passed as BSTRs, object values as VARIANTs and interface values as runtime callable wrappers.
 * GetConnection, Clone, ActiveConnection and GetAdoRecordset hand out further COM objects. Fields
 * is the default member, and Reposition carries callbacks from the COM object's connection point.
 */
#pragma warning disable 1591

namespace IxvaBex
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    ///The CoClass clsRecordsetClass.
    ///</summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("1935BA9C-514B-4C24-86B4-BAF668853F34")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("IxvaBex.__clsRecordset\0\0")]
    [DefaultMember("Fields")]
    public class clsRecordsetClass : IxvaBex.clsRecordset, IxvaBex.__clsRecordset_Event, IxvaBex._clsRecordset
    {
        /// <summary>
        /// Because of ComSourceInterfaces, adding a handler makes the runtime build an event sink
        /// for the __clsRecordset source interface and advise the COM object. Removing the handler
        /// unadvises it, so the handler runs only while subscribed.
        /// </summary>
        public virtual extern event IxvaBex.__clsRecordset_RepositionEventHandler Reposition;

        
        /// <summary>
        /// These numbers are the COM dispatch identifiers that late-bound callers resolve by.
        /// Changing one would send calls to a different COM member or to none.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LastErrorMsg() ;
        
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IxvaBex.clsConnection GetConnection() ;
        
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetUserID() ;
        
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Recordsource() ;
        
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetTablename() ;
        
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT comes back. An empty VARIANT
        /// reaches managed code as null, so callers should not assume a value.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SetDefaultValues() ;
        
        /// <summary>
        /// Unlike most parameters in this class, both arguments here are plain [In] values. The
        /// callee cannot write anything back into the caller's variables.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string tdCheckDataType(
            [In] short intDatentyp, 
            [In, MarshalAs(UnmanagedType.BStr)] string strWert) ;
        
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDataSource() ;
        
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Edit() ;
        
        /// <summary>
        /// The result is a new interface reference with its own wrapper, separate from this
        /// instance.
        /// </summary>
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IxvaBex.clsRecordset Clone() ;
        
        /// <summary>
        /// oRec travels as an in/out VARIANT by reference, so after the call the caller's variable
        /// may hold whatever the COM side wrote into it.
        /// </summary>
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SetRecordset(
            [In, Out, MarshalAs(UnmanagedType.Struct)] ref object oRec) ;
        
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int State() ;
        
        /// <summary>
        /// When the argument is omitted, true is passed. Being [In, Out] by reference, the flag the
        /// caller supplied may be changed on return.
        /// </summary>
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool AddNew(
            [Optional, DefaultParameterValue(true), In, Out] ref bool bGetAutoNewID) ;
        
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Delete() ;
        
        /// <summary>
        /// Same pattern as AddNew: the flag defaults to true when omitted and may be written back.
        /// </summary>
        [DispId(1610809371)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Update(
            [Optional, DefaultParameterValue(true), In, Out] ref bool AutoGeaendertAmUserId) ;
        
        /// <summary>
        /// KeepActualPosition defaults to true. The result is a VARIANT, not a success flag, unlike
        /// AddNew, Delete and Update, which return bool.
        /// </summary>
        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Refresh(
            [Optional, DefaultParameterValue(true), In, Out] ref bool KeepActualPosition) ;
        
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Resync() ;
        
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool SetConnection(
            [In, Out, MarshalAs(UnmanagedType.Struct)] ref object ADODBconnection) ;
        
        /// <summary>
        /// Both counts come back as 32-bit ints, the COM long type.
        /// </summary>
        [DispId(1610809375)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int AbsolutePosition() ;
        
        [DispId(1610809376)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RecordCount() ;
        
        /// <summary>
        /// Only sFields has a declared default, "*". The other optional strings carry no
        /// DefaultParameterValue. All five strings are passed by reference as in/out BSTRs, so even
        /// sTable may be rewritten in the caller's variable.
        /// </summary>
        [DispId(1610809377)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool OpenRecordsetExt(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable, 
            [Optional, DefaultParameterValue("*"), In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFields, 
            [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sCriteria, 
            [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGroupBy, 
            [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sOrderBy) ;
        
        /// <summary>
        /// Exposes an ADODB.Recordset wrapper, which lets callers work with the ADO object directly
        /// beside this class's own methods.
        /// </summary>
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ADODB.Recordset GetAdoRecordset() ;
        
        /// <summary>
        /// The defaults are ADO's static cursor, optimistic locking and client-side cursor
        /// location. They apply only to omitted arguments, and each of them is in/out, so passed
        /// variables may change. AternativeConnection is an optional interface reference, spelled
        /// as declared.
        /// </summary>
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool OpenRecordset(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string SQL, 
            [Optional, DefaultParameterValue(ADODB.CursorTypeEnum.adOpenStatic), In, Out] ref ADODB.CursorTypeEnum Cursortype, 
            [Optional, DefaultParameterValue(ADODB.LockTypeEnum.adLockOptimistic), In, Out] ref ADODB.LockTypeEnum Locktype, 
            [Optional, DefaultParameterValue(ADODB.CursorLocationEnum.adUseClient), In, Out] ref ADODB.CursorLocationEnum CursorLocation, 
            [Optional, In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection AternativeConnection) ;
        
        /// <summary>
        /// Getter and setter share DispId 1745027073. COM tells them apart by invoke kind (property
        /// get versus put), so together they form one SQLParsingON property.
        /// </summary>
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool get_SQLParsingON() ;
        
        /// <summary>
        /// The new value is passed by reference as in/out rather than by value, so a caller must
        /// hand in a variable, not a literal.
        /// </summary>
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_SQLParsingON(
            [In, Out] ref bool p0) ;
        
        [DispId(1610809381)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object CloseRecordset() ;
        
        [DispId(1610809382)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IxvaBex.clsConnection ActiveConnection() ;
        
        [DispId(1610809383)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Find(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criteria) ;
        
        /// <summary>
        /// DispId 0 is the COM default value member and matches DefaultMember("Fields"). A
        /// late-bound indexed access on the recordset object resolves to this call. Index is an
        /// optional VARIANT by reference, so the key may be a number or a string.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IxvaBex.clsField Fields(
            [Optional, In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index) ;
        
        /// <summary>
        /// EOF and BOF are methods here, not properties, so a loop condition must call them each
        /// time through.
        /// </summary>
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool EOF() ;
        
        [DispId(1610809386)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool BOF() ;
        
        /// <summary>
        /// Each Move method returns a VARIANT rather than a bool, so success has to be judged by
        /// calling EOF or BOF afterwards.
        /// </summary>
        [DispId(1610809387)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object MoveNext() ;
        
        [DispId(1610809388)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object MoveFirst() ;
        
        [DispId(1610809389)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object MoveLast() ;
        
        [DispId(1610809390)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object MovePrevious() ;
        
        [DispId(1610809391)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Bookmark() ;
        
        /// <summary>
        /// MoveDataGridCursor defaults to false. The criterion string s is in/out by reference like
        /// Find's Criteria.
        /// </summary>
        [DispId(1610809392)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FindFirst(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string s, 
            [Optional, DefaultParameterValue(false), In, Out] ref bool MoveDataGridCursor) ;
        
        [DispId(1610809393)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object CancelEdit() ;
        
        [DispId(1610809396)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Name() ;
        
        /// <summary>
        /// Setter and getter of Filter share DispId 1745027072. As with SQLParsingON, the invoke
        /// kind selects which one runs, and the setter takes its BSTR by reference.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_Filter(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0) ;
        
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Filter() ;
        
        /// <summary>
        /// The result is a VBA.Collection interface, so items are reached through that COM
        /// collection's own members.
        /// </summary>
        [DispId(1610809397)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern VBA.Collection GetMandatoryFields(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName) ;
        
        /// <summary>
        /// TableName is in/out by reference here and in the next two methods, so a variable passed
        /// in may come back altered.
        /// </summary>
        [DispId(1610809398)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPrimaryKey(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName) ;
        
        [DispId(1610809399)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool SetPrimaryKey(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string PKeyName, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FieldName) ;
        
        [DispId(1610809400)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDefaultValue(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string TableName, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FieldName) ;
        
        /// <summary>
        /// Returns a double, not an int. DefaultNr is mandatory and passed by reference.
        /// GruppierungID is an optional VARIANT, and AternativeConnection an optional interface, as
        /// in OpenRecordset.
        /// </summary>
        [DispId(1610809401)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double GetNeueStammdatenNr(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strTabelle, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strFeldName, 
            [In, Out] ref double DefaultNr, 
            [Optional, In, Out, MarshalAs(UnmanagedType.Struct)] ref object GruppierungID, 
            [Optional, In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection AternativeConnection) ;
        
        /// <summary>
        /// Returns bool. Both strings are in/out by reference, so the caller's key and value
        /// variables may be changed.
        /// </summary>
        [DispId(1610809402)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool ParameterWertSet(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strSchluessel, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strWert) ;
        
        /// <summary>
        /// Takes the same single key parameter that ParameterWertSet takes first, and returns the
        /// value as a BSTR.
        /// </summary>
        [DispId(1610809403)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParameterWertGet(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string strSchluessel) ;
    }

    /// <summary>
    ///The Enum enmAdresstypen.
    ///</summary>
    [Guid("AD51538C-10B5-4669-9F3E-4945149C808A")]
    public enum enmAdresstypen
    {
        
        /// <summary>
        /// 0 is default(enmAdresstypen), so an unassigned field or array slot of this type reads as
        /// kein.
        /// </summary>
        kein = 0,
        
        /// <summary>
        /// Values are explicit and cross the COM boundary as integers. Renumbering a member would
        /// change what the other side receives. Each name's trailing digit equals its value.
        /// </summary>
        Privat1 = 1,
        
        Kunde2 = 2,
        
        Lieferant3 = 3,
        
        KundeUndLieferant4 = 4,
    }
}
#pragma warning restore 1591
