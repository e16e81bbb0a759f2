using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using IxvaBex;

namespace LorveLio
{
    /// <summary>
    /// InterfaceType(2) makes this a pure dispatch interface: calls go through IDispatch by DispId,
    /// so each DispId must match the component's type library while member order here does not
    /// matter.
    /// </summary>
    [Guid("7A96ADDD-35FD-4372-8FEF-1C58025CA4E6")]
    [InterfaceType(2)]
    [TypeLibType(256)]
    [ComImport]
    public interface _clsMandantenDialog
    {
        /// <summary>
        /// The returned Struct is a VARIANT, so the caller gets whatever type the component chose
        /// and has to check it before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809411)]
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowMandantenDialog();

        /// <summary>
        /// Every argument is passed by reference, so the component may overwrite any of them; pass
        /// variables you can afford to see changed. The DefaultParameterValue entries only apply
        /// when a caller leaves the argument out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809412)]
        bool SetParameter([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object MyApp, [In] [MarshalAs(UnmanagedType.BStr)] [Out] ref string sApplication, [In] [Optional] [DefaultParameterValue(DBType.eSQLServer)] [Out] ref DBType SQLServer, [In] [Optional] [DefaultParameterValue(enmMandantenAuswahl.eAuto)] [Out] ref enmMandantenAuswahl eMandantenAuswahl, [In] [Optional] [Out] ref bool bNoBackup, [In] [MarshalAs(UnmanagedType.BStr)] [Optional] [Out] ref string strCaption, [In] [DefaultParameterValue(false)] [Optional] [Out] ref bool bDisableDatabaseUpdate, [In] [Optional] [DefaultParameterValue(false)] [Out] ref bool bKomplettesUpdateErzwingen, [In] [Optional] [DefaultParameterValue(false)] [Out] ref bool bSaveVersionNumber, [In] [Optional] [DefaultParameterValue(true)] [Out] ref bool bRuntime, [In] [Optional] [DefaultParameterValue(false)] [Out] ref bool bAskWhenBackup);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809413)]
        void SetAsExternal([In] [Out] ref bool HideOption);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809415)]
        bool RenameDB([In] [MarshalAs(UnmanagedType.BStr)] [Out] ref string OldName, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string NewName);

        /// <summary>
        /// The get_ and set_ pairs share one DispId because they are the two halves of a single COM
        /// property; keep both ids equal when editing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027135)]
        [TypeLibFunc(64)]
        void set_AskWhenBackup([In] [Out] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027135)]
        [TypeLibFunc(64)]
        bool get_AskWhenBackup();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027134)]
        [TypeLibFunc(64)]
        void set_Backup([In] [Out] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027134)]
        [TypeLibFunc(64)]
        bool get_Backup();

        /// <summary>
        /// Returns a VARIANT, not a bool; test its runtime type before reading a result from it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809416)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object EnableMandantenabfrage([In] [Out] ref bool bOn);

        /// <summary>
        /// Leaving strCaption out passes a missing optional argument, and the component decides
        /// what caption to show.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809417)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsConnection ShowMandantenAuswahl([In] [Optional] [MarshalAs(UnmanagedType.BStr)] [Out] ref string strCaption);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809418)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowDBDialog();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809419)]
        bool RestoreDatabase([In] [Out] ref bool bActualDatabase);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809420)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsConnection GetConnection();

        /// <summary>
        /// TypeLibFunc(1) marks this member as restricted in the type library, so some COM clients
        /// do not list it even though it can be called.
        /// </summary>
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809421)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsConnection GetConnectionClone();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809422)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten GetMandantenDaten();

        [DispId(1610809423)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetApplication();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027133)]
        [TypeLibFunc(64)]
        void set_AllDatabases([In] [Out] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027133)]
        [TypeLibFunc(64)]
        bool get_AllDatabases();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809425)]
        [TypeLibFunc(1)]
        void BackupDatabase();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027132)]
        [TypeLibFunc(64)]
        void set_GUILessBackup([In] [Out] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027132)]
        [TypeLibFunc(64)]
        bool get_GUILessBackup();

        /// <summary>
        /// Read LastErrorMsg and LastErrorNumber straight after a call returns false, because the
        /// next call may replace them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809427)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809428)]
        int LastErrorNumber();

        /// <summary>
        /// strImportfile is the only by-value argument here; blMitMeldung is still by reference and
        /// may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809429)]
        bool BankenImport([MarshalAs(UnmanagedType.BStr)] [In] string strImportfile, [In] [Out] ref bool blMitMeldung);

        /// <summary>
        /// Defaults are false for a forced full update and true for saving the version number.
        /// SetParameter defaults its own version-number flag to false, so the two entry points
        /// differ when arguments are left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809430)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object UpdateDatabase([In] [Optional] [DefaultParameterValue(false)] [Out] ref bool blKomplettesUpdateErzwingen, [In] [DefaultParameterValue(true)] [Optional] [Out] ref bool blSaveVersionNumber);

        /// <summary>
        /// Index is a 16-bit short; values outside its range cannot be passed. bNoBackup defaults
        /// to true here but has no default in SetParameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809431)]
        bool SetMandantByIndex([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sApplication, [In] [Out] ref short Index, [In] [DefaultParameterValue(true)] [Out] [Optional] ref bool bNoBackup, [Optional] [In] [Out] [DefaultParameterValue(false)] ref bool bAskWhenBackup);

        /// <summary>
        /// IDispatchConstant makes an omitted oMandantenDaten arrive as a missing IDispatch
        /// argument, not as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809432)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsSQLServer GetSQLServer([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref clsMandantenDaten oMandantenDaten);

        /// <summary>
        /// Returns a short, so the count is capped at 32767; leaving sApplication out counts
        /// tenants of "PP32".
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809439)]
        short GetMandantenCount([In] [Out] [Optional] [DefaultParameterValue("PP32")] [MarshalAs(UnmanagedType.BStr)] ref string sApplication);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809440)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBackupPath();

        /// <summary>
        /// Leaving sApp out creates the tenant under "PP32", the same default used by
        /// GetMandantenCount.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809441)]
        bool CreateMandant([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [In] [Out] [Optional] [DefaultParameterValue("PP32")] [MarshalAs(UnmanagedType.BStr)] ref string sApp);

        /// <summary>
        /// Leaving NewDBName out passes an empty string, and the component decides the target name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809442)]
        bool RestoreDatabaseFromFile([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string Filename, [Out] [In] [MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [In] [Optional] [DefaultParameterValue("")] [Out] [MarshalAs(UnmanagedType.BStr)] ref string NewDBName);

        [DispId(1610809449)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool DeleteMandantByIndex([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string App, [Out] [In] ref short Index);
    }
}
