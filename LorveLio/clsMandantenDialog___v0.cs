/*
 * Declares the COM interface through which the program drives an external component, calling it by
 * dispatch ID instead of managed code. Every member is an InternalCall stub, so the runtime
 * forwards each call to the COM object behind the interface and converts strings to BSTR and
 * object results to VARIANT. Read-write settings appear as get_ and set_ method pairs that share
 * one DispId and together form one COM property. Most arguments are passed by reference in both
 * directions, so callers must pass variables and may find them changed after the call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace LorveLio
{
    /// <summary>
    /// ComImport with this Guid makes the runtime match the interface by identifier on the COM
    /// object. A wrong Guid or DispId fails only when the call is made, not at compile time.
    /// FHidden hides the interface in type-library browsers.
    /// </summary>
    [Guid("90769BE2-EF81-4805-8DFA-A74883BB35C8"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface clsMandantenDialog___v0
    {
        /// <summary>
        /// The VARIANT result comes back as a boxed managed object, and its runtime type depends on
        /// what the COM side returns, so callers must check it before casting.
        /// </summary>
        [DispId(0x60030043)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowMandantenDialog();
        /// <summary>
        /// Callers may omit the arguments that carry DefaultParameterValue, and the compiler then
        /// passes the listed defaults. For example, it passes eSQLServer and eAuto for the two enum
        /// parameters, true for bRuntime and false for the other flags that declare a default.
        /// bNoBackup and strCaption are optional but have no declared default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030044)]
        bool SetParameter([In, Out, MarshalAs(UnmanagedType.Struct)] ref object MyApp, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sApplication, [Optional, DefaultParameterValue(DBType.eSQLServer), In, Out] ref DBType SQLServer, [Optional, DefaultParameterValue(enmMandantenAuswahl.eAuto), In, Out] ref enmMandantenAuswahl eMandantenAuswahl, [Optional, In, Out] ref bool bNoBackup, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string strCaption, [Optional, In, Out, DefaultParameterValue(false)] ref bool bDisableDatabaseUpdate, [Optional, In, Out, DefaultParameterValue(false)] ref bool bKomplettesUpdateErzwingen, [Optional, In, Out, DefaultParameterValue(false)] ref bool bSaveVersionNumber, [Optional, In, Out, DefaultParameterValue(true)] ref bool bRuntime, [Optional, In, Out, DefaultParameterValue(false)] ref bool bAskWhenBackup);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030045)]
        void SetAsExternal([In, Out] ref bool HideOption);
        [DispId(0x60030047)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool RenameDB([In, Out, MarshalAs(UnmanagedType.BStr)] ref string OldName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewName);
        /// <summary>
        /// This setter and the getter below share DispId 0x6803003F and form one property. The
        /// setter takes its value by reference, so a literal cannot be passed directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003F)]
        [SpecialName]
        void set_AskWhenBackup([In, Out] ref bool p0);
        [DispId(0x6803003F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        bool get_AskWhenBackup();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003E)]
        [SpecialName]
        void set_Backup([In, Out] ref bool p0);
        [DispId(0x6803003E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        bool get_Backup();
        [DispId(0x60030048)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object EnableMandantenabfrage([In, Out] ref bool bOn);
        /// <summary>
        /// Returns a connection object typed by the IxvaBex library, marshalled as a COM interface
        /// pointer. strCaption may be left out.
        /// </summary>
        [DispId(0x60030049)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection ShowMandantenAuswahl([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string strCaption);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004A)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowDBDialog();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004B)]
        bool RestoreDatabase([In, Out] ref bool bActualDatabase);
        [DispId(0x6003004C)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection GetConnection();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004D)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection GetConnectionClone();
        [DispId(0x6003004E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten GetMandantenDaten();
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6003004F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetApplication();
        /// <summary>
        /// These two methods and the AskWhenBackup, Backup and GUILessBackup pairs follow the same
        /// pattern: each DispId appears once for the getter and once for the setter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003D)]
        [SpecialName]
        bool get_AllDatabases();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003D)]
        [SpecialName]
        void set_AllDatabases([In, Out] ref bool p0);
        [DispId(0x60030051)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BackupDatabase();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003C)]
        [SpecialName]
        void set_GUILessBackup([In, Out] ref bool p0);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803003C)]
        [SpecialName]
        bool get_GUILessBackup();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030053)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030054)]
        int LastErrorNumber();
        [DispId(0x60030055)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool BankenImport([In, MarshalAs(UnmanagedType.BStr)] string strImportfile, [In, Out] ref bool blMitMeldung);
        /// <summary>
        /// The defaults here differ from SetParameter's flags of the same kind. If both arguments
        /// are omitted, this method passes false and true, while SetParameter defaults
        /// bSaveVersionNumber to false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030056)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object UpdateDatabase([In, Out, Optional, DefaultParameterValue(false)] ref bool blKomplettesUpdateErzwingen, [In, Out, Optional, DefaultParameterValue(true)] ref bool blSaveVersionNumber);
        /// <summary>
        /// Index is a 16-bit short, so it cannot carry values above 32767. GetMandantenCount and
        /// DeleteMandantByIndex use the same type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030057)]
        bool SetMandantByIndex([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sApplication, [In, Out] ref short Index, [Optional, In, Out, DefaultParameterValue(true)] ref bool bNoBackup, [Optional, In, Out, DefaultParameterValue(false)] ref bool bAskWhenBackup);
        /// <summary>
        /// IDispatchConstant declares the default of this optional interface argument as an
        /// IDispatch constant for the COM call.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030058)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        clsSQLServer GetSQLServer([In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref clsMandantenDaten oMandantenDaten);
        /// <summary>
        /// If sApplication is omitted, "PP32" is passed, and CreateMandant uses the same default
        /// for sApp.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005F)]
        short GetMandantenCount([In, Out, Optional, DefaultParameterValue("PP32"), MarshalAs(UnmanagedType.BStr)] ref string sApplication);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030060)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBackupPath();
        [DispId(0x60030061)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool CreateMandant([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("PP32")] ref string sApp);
        /// <summary>
        /// Filename and oMandantenDaten are required. NewDBName may be omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030062)]
        bool RestoreDatabaseFromFile([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Filename, [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr), In, Out] ref string NewDBName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030069)]
        bool DeleteMandantByIndex([In, Out, MarshalAs(UnmanagedType.BStr)] ref string App, [In, Out] ref short Index);
    }
}
