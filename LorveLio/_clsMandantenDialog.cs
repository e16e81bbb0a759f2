/*
 * Declares the managed view of a hidden, dual, non-extensible COM interface for a Mandant and
 * database dialog component. Callers use it to configure the component through SetParameter, show
 * its dialogs, and obtain connections, Mandant data and SQL server objects. It also covers backup,
 * restore, update, rename, create and delete operations. Late-bound calls reach each member
 * through its DispId, and early-bound calls reach it through its position in the vtable, so
 * members must keep both their declared order and their DispIds.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// ComImport means the runtime never implements this interface itself; it only casts COM
    /// objects to it, and the Guid must equal the interface ID in the component's type library.
    /// </summary>
    [ComImport]
    [Guid("FFA56C04-94FA-4fa2-B303-85F41DBB80E0")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _clsMandantenDialog
    {
        /// <summary>
        /// TypeLibFunc(1) marks the function as restricted. The VARIANT result arrives as object,
        /// so callers must check its runtime type.
        /// </summary>
        [DispId(1610809411)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        [TypeLibFunc(1)]
        object ShowMandantenDialog();
        /// <summary>
        /// Every argument is ref with In/Out, so the component may write values back and callers
        /// must pass variables. bNoBackup and strCaption are Optional without
        /// DefaultParameterValue, so an omitted argument arrives as false and null.
        /// </summary>
        [DispId(1610809412)]
        bool SetParameter([MarshalAsAttribute(UnmanagedType.Struct)][In][Out] ref object MyApp, [MarshalAsAttribute(UnmanagedType.BStr)][In][Out] ref string sApplication, [In][Out, Optional, DefaultParameterValue(DBType.eSQLServer)] ref DBType SQLServer, [In][Out, Optional, DefaultParameterValue(enmMandantenAuswahl.eAuto)] ref enmMandantenAuswahl eMandantenAuswahl, [In][Out, Optional] ref bool bNoBackup, [MarshalAsAttribute(UnmanagedType.BStr)][In][Out, Optional] ref string strCaption, [In][Out, Optional, DefaultParameterValue(false)] ref bool bDisableDatabaseUpdate, [In][Out, Optional, DefaultParameterValue(false)] ref bool bKomplettesUpdateErzwingen, [In][Out, Optional, DefaultParameterValue(false)] ref bool bSaveVersionNumber, [In][Out, Optional, DefaultParameterValue(true)] ref bool bRuntime, [In][Out, Optional, DefaultParameterValue(false)] ref bool bAskWhenBackup);
        [DispId(1610809413)]
        void SetAsExternal([In][Out] ref bool HideOption);
        [DispId(1610809415)]
        bool RenameDB([MarshalAsAttribute(UnmanagedType.BStr)][In][Out] ref string OldName, [MarshalAsAttribute(UnmanagedType.BStr)][In][Out] ref string NewName);
        /// <summary>
        /// AskWhenBackup is a COM property split into hidden set/get methods (TypeLibFunc 64 is the
        /// hidden flag) that share one DispId. Here the setter comes first, while AllDatabases
        /// lists its getter first; each order mirrors the vtable, so neither may be swapped.
        /// </summary>
        [DispId(1745027135)]
        [TypeLibFunc(64)]
        void set_AskWhenBackup([In][Out] ref bool p0);
        [DispId(1745027135)]
        [TypeLibFunc(64)]
        bool get_AskWhenBackup();
        [DispId(1745027134)]
        [TypeLibFunc(64)]
        void set_Backup([In][Out] ref bool p0);
        [DispId(1745027134)]
        [TypeLibFunc(64)]
        bool get_Backup();
        [DispId(1610809416)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object EnableMandantenabfrage([In][Out] ref bool bOn);
        /// <summary>
        /// Omitting strCaption passes null. The result comes back as an interface pointer typed as
        /// IxvaBex.clsConnection.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809417)]
        IxvaBex.clsConnection ShowMandantenAuswahl([MarshalAs(UnmanagedType.BStr)][In][Out][Optional] ref string strCaption);
        [DispId(1610809418)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowDBDialog();
        [DispId(1610809419)]
        bool RestoreDatabase([In][Out] ref bool bActualDatabase);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809420)]
        IxvaBex.clsConnection GetConnection();
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809421)]
        [TypeLibFunc(1)]
        IxvaBex.clsConnection GetConnectionClone();
        /// <summary>
        /// The clsMandantenDaten returned here is the type that GetSQLServer, CreateMandant and
        /// RestoreDatabaseFromFile take by reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809422)]
        clsMandantenDaten GetMandantenDaten();
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809423)]
        string GetApplication();
        [DispId(1745027133)]
        [TypeLibFunc(64)]
        bool get_AllDatabases();
        [DispId(1745027133)]
        [TypeLibFunc(64)]
        void set_AllDatabases([In][Out] ref bool p0);
        [DispId(1610809425)]
        [TypeLibFunc(1)]
        void BackupDatabase();
        [DispId(1745027132)]
        [TypeLibFunc(64)]
        void set_GUILessBackup([In][Out] ref bool p0);
        [DispId(1745027132)]
        [TypeLibFunc(64)]
        bool get_GUILessBackup();
        [DispId(1610809427)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();
        [DispId(1610809428)]
        int LastErrorNumber();
        [DispId(1610809429)]
        bool BankenImport([MarshalAs(UnmanagedType.BStr)] [In] string strImportfile, [In][Out] ref bool blMitMeldung);
        /// <summary>
        /// These defaults differ from SetParameter's, where bSaveVersionNumber defaults to false.
        /// Calling UpdateDatabase with no arguments sends false and true.
        /// </summary>
        [DispId(1610809430)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object UpdateDatabase([Optional, DefaultParameterValue(false)][In][Out] ref bool blKomplettesUpdateErzwingen, [Optional, DefaultParameterValue(true)][In][Out] ref bool blSaveVersionNumber);
        /// <summary>
        /// Index is a 16-bit short, the same width GetMandantenCount returns, so the count can be
        /// passed back as an index without a cast.
        /// </summary>
        [DispId(1610809431)]
        bool SetMandantByIndex([MarshalAs(UnmanagedType.BStr)][In][Out] ref string sApplication, [In][Out] ref short Index, [Optional, DefaultParameterValue(true)][In][Out] ref bool bNoBackup, [Optional, DefaultParameterValue(false)][In][Out] ref bool bAskWhenBackup);
        [DispId(1610809432)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        clsSQLServer GetSQLServer([MarshalAsAttribute(UnmanagedType.Interface)][IDispatchConstantAttribute][In][Out][Optional] ref clsMandantenDaten oMandantenDaten);
        /// <summary>
        /// With no argument, sApplication is "PP32", the same default CreateMandant uses for sApp.
        /// </summary>
        [DispId(1610809439)]
        short GetMandantenCount([MarshalAs(UnmanagedType.BStr)][DefaultParameterValue("PP32")][In][Out][Optional] ref string sApplication);
        [DispId(1610809440)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBackupPath();
        [DispId(1610809441)]
        bool CreateMandant([MarshalAs(UnmanagedType.Interface)][In][Out] ref clsMandantenDaten oMandantenDaten, [MarshalAs(UnmanagedType.BStr)][Optional, DefaultParameterValue("PP32")][In][Out] ref string sApp);
        [DispId(1610809442)]
        bool RestoreDatabaseFromFile([MarshalAs(UnmanagedType.BStr)][In][Out] ref string Filename, [MarshalAs(UnmanagedType.Interface)][In][Out] ref clsMandantenDaten oMandantenDaten, [MarshalAs(UnmanagedType.BStr)][Optional, DefaultParameterValue("")][In][Out] ref string NewDBName);
        /// <summary>
        /// Index is a short, like the index SetMandantByIndex takes, and App is passed by
        /// reference, so both may be rewritten by the component.
        /// </summary>
        [DispId(1610809449)]
        bool DeleteMandantByIndex([MarshalAs(UnmanagedType.BStr)][In][Out] ref string App, [In][Out] ref short Index);
    }
}
