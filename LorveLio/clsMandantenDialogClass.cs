/*
 * Declares a COM-imported class whose methods are all extern with InternalCall, so none has a
 * managed body and the runtime forwards each call to the registered COM component. Each member
 * carries the DispId of its COM counterpart. Most parameters are ref with both In and Out, so
 * values are marshaled to the component and back, and the caller's variables may change on return.
 * Results come back as bool, short, int, BSTR strings, VARIANT objects or COM interface pointers
 * such as clsConnection, clsMandantenDaten and clsSQLServer.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using IxvaBex;

namespace LorveLio
{
    /// <summary>
    /// ClassInterfaceType.None generates no class interface, so callers reach members through the
    /// implemented interfaces; ComSourceInterfaces names the event source as a null-terminated
    /// list.
    /// </summary>
    [ComImport]
    [ComSourceInterfaces("LorveLio.__clsMandantenDialog\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(2)]
    [Guid("D6501563-79FD-4816-AE84-FC54D142DD2E")]
    public class clsMandantenDialogClass : _clsMandantenDialog, clsMandantenDialog, __clsMandantenDialog_Event
    {
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT, so the caller receives
        /// whatever boxed value or COM object the component stores in it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809411)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object ShowMandantenDialog();

        /// <summary>
        /// Every argument is ref, so callers must pass variables, not literals, and may see them
        /// rewritten. Omitted optionals take the shown defaults: SQLServer DBType.eSQLServer,
        /// eMandantenAuswahl eAuto, bRuntime true, and the other flags false except bNoBackup and
        /// strCaption, which declare none.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809412)]
        public extern virtual bool SetParameter([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object MyApp, [Out] [MarshalAs(UnmanagedType.BStr)] [In] ref string sApplication, [DefaultParameterValue(DBType.eSQLServer)] [Out] [Optional] [In] ref DBType SQLServer, [Out] [Optional] [DefaultParameterValue(enmMandantenAuswahl.eAuto)] [In] ref enmMandantenAuswahl eMandantenAuswahl, [In] [Optional] [Out] ref bool bNoBackup, [Out] [Optional] [In] [MarshalAs(UnmanagedType.BStr)] ref string strCaption, [DefaultParameterValue(false)] [Out] [Optional] [In] ref bool bDisableDatabaseUpdate, [Out] [Optional] [DefaultParameterValue(false)] [In] ref bool bKomplettesUpdateErzwingen, [DefaultParameterValue(false)] [Out] [Optional] [In] ref bool bSaveVersionNumber, [Optional] [DefaultParameterValue(true)] [Out] [In] ref bool bRuntime, [Out] [DefaultParameterValue(false)] [Optional] [In] ref bool bAskWhenBackup);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809413)]
        public extern virtual void SetAsExternal([Out] [In] ref bool HideOption);

        /// <summary>
        /// Both names travel as BSTRs by ref, so the component can write back into OldName and
        /// NewName.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809415)]
        public extern virtual bool RenameDB([Out] [MarshalAs(UnmanagedType.BStr)] [In] ref string OldName, [Out] [MarshalAs(UnmanagedType.BStr)] [In] ref string NewName);

        /// <summary>
        /// A set_/get_ pair sharing one DispId forms a single COM property, here AskWhenBackup; the
        /// setter takes its value by ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027135)]
        public extern virtual void set_AskWhenBackup([Out] [In] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027135)]
        public extern virtual bool get_AskWhenBackup();

        /// <summary>
        /// Backup property, shared DispId 1745027134 between getter and setter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027134)]
        public extern virtual void set_Backup([Out] [In] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027134)]
        public extern virtual bool get_Backup();

        /// <summary>
        /// Passes the switch by ref and returns a VARIANT, as ShowMandantenDialog does.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809416)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object EnableMandantenabfrage([Out] [In] ref bool bOn);

        /// <summary>
        /// Returns a clsConnection interface pointer, wrapped by the runtime; strCaption is
        /// optional with no declared default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809417)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual clsConnection ShowMandantenAuswahl([MarshalAs(UnmanagedType.BStr)] [Out] [In] [Optional] ref string strCaption);

        [DispId(1610809418)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object ShowDBDialog();

        [DispId(1610809419)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual bool RestoreDatabase([Out] [In] ref bool bActualDatabase);

        /// <summary>
        /// GetConnection and GetConnectionClone share the signature; what object each hands back is
        /// decided by the component.
        /// </summary>
        [DispId(1610809420)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual clsConnection GetConnection();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809421)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual clsConnection GetConnectionClone();

        [DispId(1610809422)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual clsMandantenDaten GetMandantenDaten();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809423)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string GetApplication();

        /// <summary>
        /// AllDatabases property, getter and setter both on DispId 1745027133.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027133)]
        public extern virtual bool get_AllDatabases();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027133)]
        public extern virtual void set_AllDatabases([Out] [In] ref bool p0);

        [DispId(1610809425)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual void BackupDatabase();

        /// <summary>
        /// GUILessBackup property, DispId 1745027132 for both accessors.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027132)]
        public extern virtual void set_GUILessBackup([Out] [In] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027132)]
        public extern virtual bool get_GUILessBackup();

        [DispId(1610809427)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string LastErrorMsg();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809428)]
        public extern virtual int LastErrorNumber();

        /// <summary>
        /// strImportfile is In only and by value, so unlike most parameters here a literal can be
        /// passed; blMitMeldung is still ref.
        /// </summary>
        [DispId(1610809429)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual bool BankenImport([MarshalAs(UnmanagedType.BStr)] [In] string strImportfile, [Out] [In] ref bool blMitMeldung);

        /// <summary>
        /// Defaults differ from SetParameter's: here blSaveVersionNumber is true when omitted,
        /// whereas bSaveVersionNumber there defaults to false.
        /// </summary>
        [DispId(1610809430)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object UpdateDatabase([Out] [Optional] [DefaultParameterValue(false)] [In] ref bool blKomplettesUpdateErzwingen, [Out] [Optional] [In] [DefaultParameterValue(true)] ref bool blSaveVersionNumber);

        /// <summary>
        /// Index is a 16-bit short, so only values from -32768 to 32767 fit; bNoBackup defaults to
        /// true here, unlike in SetParameter.
        /// </summary>
        [DispId(1610809431)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual bool SetMandantByIndex([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sApplication, [Out] [In] ref short Index, [DefaultParameterValue(true)] [Out] [In] [Optional] ref bool bNoBackup, [Optional] [DefaultParameterValue(false)] [Out] [In] ref bool bAskWhenBackup);

        /// <summary>
        /// oMandantenDaten is optional and by ref, marked IDispatchConstant, so the component may
        /// replace the caller's reference.
        /// </summary>
        [DispId(1610809432)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual clsSQLServer GetSQLServer([MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] [In] [Out] [Optional] ref clsMandantenDaten oMandantenDaten);

        /// <summary>
        /// sApplication defaults to "PP32" when omitted; the count comes back as a short.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809439)]
        public extern virtual short GetMandantenCount([DefaultParameterValue("PP32")] [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional] ref string sApplication);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809440)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string GetBackupPath();

        /// <summary>
        /// Same "PP32" default as GetMandantenCount; oMandantenDaten is ref, so the component may
        /// update it.
        /// </summary>
        [DispId(1610809441)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual bool CreateMandant([MarshalAs(UnmanagedType.Interface)] [Out] [In] ref clsMandantenDaten oMandantenDaten, [Optional] [DefaultParameterValue("PP32")] [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string sApp);

        /// <summary>
        /// Filename and oMandantenDaten are required; NewDBName defaults to an empty string when
        /// omitted.
        /// </summary>
        [DispId(1610809442)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public extern virtual bool RestoreDatabaseFromFile([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string Filename, [In] [MarshalAs(UnmanagedType.Interface)] [Out] ref clsMandantenDaten oMandantenDaten, [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional] [DefaultParameterValue("")] ref string NewDBName);

        /// <summary>
        /// App and Index are both ref, matching SetMandantByIndex; Index is again a short.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809449)]
        public extern virtual bool DeleteMandantByIndex([MarshalAs(UnmanagedType.BStr)] [Out] [In] ref string App, [Out] [In] ref short Index);
    }
}
