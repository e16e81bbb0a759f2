/*
 * Binds managed code to COM types from a type library: one imported interface for a Mandanten
 * dialog component and three imported coclasses whose members are all extern and run by the COM
 * runtime through a runtime callable wrapper. Callers reach the COM objects only through these
 * declarations, so each DispId, parameter attribute and member order must match the type library.
 * Most parameters are ref with In and Out, so the COM side can write back into the caller's
 * variables. The interface and clsSQLServerClass each expose LastErrorMsg and LastErrorNumber next
 * to methods that return bool.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace LorveLio {
    /// <summary>
    /// With no InterfaceType attribute the interface is treated as dual, so besides using DispIds
    /// the runtime calls through the vtable in declaration order; inserting, removing or reordering
    /// members here shifts every later slot.
    /// </summary>
    [Guid("29F17D08-8A0E-4FD6-975E-305C19145A7E")]
    [ComImport]
    [TypeLibType((short) 16)]
    public interface clsMandantenDialog___v1 {
        /// <summary>
        /// UnmanagedType.Struct on an object return means the result arrives as a VARIANT and is
        /// unwrapped to whatever managed type it holds, so callers must check or cast it.
        /// </summary>
        [DispId(1610809411)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowMandantenDialog();
        /// <summary>
        /// Every argument is ref with In and Out, so values the component changes are copied back
        /// to the caller after the call. C# lets callers of a ComImport interface omit the
        /// parameters marked Optional, and DefaultParameterValue then supplies the value, for
        /// example eSQLServer for SQLServer and true for bRuntime.
        /// </summary>
        [DispId(1610809412)]
        bool SetParameter(
            [In, Out, MarshalAs(UnmanagedType.Struct)] ref object MyApp,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sApplication,
            [In, Out, Optional, DefaultParameterValue(DBType.eSQLServer)] ref DBType SQLServer,
            [In, Out, Optional, DefaultParameterValue(enmMandantenAuswahl.eAuto)] ref enmMandantenAuswahl eMandantenAuswahl,
            [In, Out, Optional] ref bool bNoBackup,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string strCaption,
            [In, Out, Optional, DefaultParameterValue(false)] ref bool bDisableDatabaseUpdate,
            [In, Out, Optional, DefaultParameterValue(false)] ref bool bKomplettesUpdateErzwingen,
            [In, Out, Optional, DefaultParameterValue(false)] ref bool bSaveVersionNumber,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool bRuntime,
            [In, Out, Optional, DefaultParameterValue(false)] ref bool bAskWhenBackup);

        [DispId(1610809413)]
        void SetAsExternal([In, Out] ref bool HideOption);

        [DispId(1610809415)]
        bool RenameDB(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string OldName,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewName);

        /// <summary>
        /// set_AskWhenBackup and get_AskWhenBackup share one DispId, which makes them the setter
        /// and getter of a single COM property; the same pairing holds for Backup, AllDatabases and
        /// GUILessBackup below.
        /// </summary>
        [DispId(1745027135)]
        void set_AskWhenBackup([In, Out] ref bool p0);

        [DispId(1745027135)]
        bool get_AskWhenBackup();

        [DispId(1745027134)]
        void set_Backup([In, Out] ref bool p0);

        [DispId(1745027134)]
        bool get_Backup();

        [DispId(1610809416)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object EnableMandantenabfrage([In, Out] ref bool bOn);

        /// <summary>
        /// Returns a COM interface pointer typed as IxvaBex.clsConnection; strCaption is optional
        /// but has no declared default.
        /// </summary>
        [DispId(1610809417)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection ShowMandantenAuswahl([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string strCaption);
        [DispId(1610809418)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ShowDBDialog();

        [DispId(1610809419)]
        bool RestoreDatabase([In, Out] ref bool bActualDatabase);
        [DispId(1610809420)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection GetConnection();

        [DispId(1610809421)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IxvaBex.clsConnection GetConnectionClone();

        [DispId(1610809422)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten GetMandantenDaten();

        [DispId(1610809423)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetApplication();
        [DispId(1745027133)]
        bool get_AllDatabases();
        [DispId(1745027133)]
        void set_AllDatabases([In, Out] ref bool p0);
        [DispId(1610809425)]
        void BackupDatabase();
        [DispId(1745027132)]
        void set_GUILessBackup([In, Out] ref bool p0);
        [DispId(1745027132)]
        bool get_GUILessBackup();

        [DispId(1610809427)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastErrorMsg();

        [DispId(1610809428)]
        int LastErrorNumber();

        /// <summary>
        /// strImportfile is In only, unlike the other string parameters, so any change the
        /// component makes to it is not copied back; blMitMeldung is still passed both ways.
        /// </summary>
        [DispId(1610809429)]
        bool BankenImport(
            [In, MarshalAs(UnmanagedType.BStr)] string strImportfile,
            [In, Out] ref bool blMitMeldung);

        /// <summary>
        /// These defaults differ from SetParameter: here blSaveVersionNumber defaults to true,
        /// while SetParameter's bSaveVersionNumber defaults to false, so omitting it sends
        /// different values through the two calls.
        /// </summary>
        [DispId(1610809430)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object UpdateDatabase([In, Out, Optional, DefaultParameterValue(false)] ref bool blKomplettesUpdateErzwingen,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool blSaveVersionNumber);

        /// <summary>
        /// Index is a 16-bit short, so only values from -32768 to 32767 can be passed; bNoBackup
        /// defaults to true here, whereas in SetParameter it has no declared default.
        /// </summary>
        [DispId(1610809431)]
        bool SetMandantByIndex(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sApplication,
            [In, Out] ref short Index,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool bNoBackup,
            [In, Out, Optional, DefaultParameterValue(false)] ref bool bAskWhenBackup);

        /// <summary>
        /// IDispatchConstant makes the default of an omitted oMandantenDaten a DispatchWrapper
        /// around null, so the component receives a null dispatch pointer rather than a missing
        /// argument.
        /// </summary>
        [DispId(1610809432)]
        [return: MarshalAs(UnmanagedType.Interface)]
        clsSQLServer GetSQLServer(
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref clsMandantenDaten oMandantenDaten);

        /// <summary>
        /// GetMandantenCount and CreateMandant both default their application name to "PP32" when
        /// it is omitted, and the count comes back as a 16-bit short.
        /// </summary>
        [DispId(1610809439)]
        short GetMandantenCount(
            [In, Out, Optional, DefaultParameterValue("PP32"), MarshalAs(UnmanagedType.BStr)] ref string sApplication);

        [DispId(1610809440)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBackupPath();

        [DispId(1610809441)]
        bool CreateMandant(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten,
            [In, Out, Optional, DefaultParameterValue("PP32"), MarshalAs(UnmanagedType.BStr)] ref string sApp);

        [DispId(1610809442)]
        bool RestoreDatabaseFromFile(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Filename,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten,
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string NewDBName);

        /// <summary>
        /// DeleteMandantByIndex has no optional parameters, so App and Index must both be given;
        /// Index is a 16-bit short as in SetMandantByIndex.
        /// </summary>
        [DispId(1610809449)]
        bool DeleteMandantByIndex(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string App,
            [In, Out] ref short Index);
    }

    /// <summary>
    /// A ComImport class with ClassInterfaceType.None: new clsMandantenListeClass() creates the COM
    /// object registered under this Guid, and the runtime forwards each extern InternalCall method
    /// to it.
    /// </summary>
    [Guid("C8071E69-524C-4D88-9A49-822D14F6C018")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [TypeLibType((short) 2)]
    public class clsMandantenListeClass : _clsMandantenListe, clsMandantenListe {
        /// <summary>
        /// Exclusive is the only parameter passed In by value, with a C# default of true; the
        /// others are ref and may be rewritten by the dialog, BasisMandantenID included.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern bool ShowDialog(
            [In, Out] ref int BasisMandantenID,
            [In, Out, MarshalAs(UnmanagedType.Struct)] ref object MyApp,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ApplicationName,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool SQLServer,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Caption,
            [In, Out, Optional] ref bool IsRuntime,
            [In]
            bool Exclusive = true);
    }

    /// <summary>
    /// DefaultMember("Show") together with DispId(0) on Show makes it the object's default member,
    /// so late-bound callers that invoke the object itself reach Show.
    /// </summary>
    [TypeLibType((short) 2)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Show")]
    [ComImport]
    [Guid("7D41DEA5-EF9A-430B-83CC-19DA69037862")]
    public class clsPointerClass : _clsPointer, clsPointer {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        public virtual extern void Show([In, Out] ref int MousePointer);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void Restore();
    }

    /// <summary>
    /// ComSourceInterfaces names the event interface as a null-separated string ending in a double
    /// null; the five events below are raised through that interface.
    /// </summary>
    [Guid("6528C308-3CBC-4B33-9BC4-FA44E5750448")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    [ComSourceInterfaces("LorveLio.__clsSQLServer\0\0")]
    [TypeLibType((short) 2)]
    public class clsSQLServerClass : _clsSQLServer, clsSQLServer, __clsSQLServer_Event {
        /// <summary>
        /// Adding a handler makes the runtime connect an event sink to the COM object through its
        /// connection point, so Process and the other events only arrive once a handler is
        /// attached.
        /// </summary>
        public virtual extern event __clsSQLServer_ProcessEventHandler Process;
        public virtual extern event __clsSQLServer_ErrorMsgEventHandler ErrorMsg;
        public virtual extern event __clsSQLServer_OnStateChangedEventHandler OnStateChanged;
        public virtual extern event __clsSQLServer_StateMsgEventHandler StateMsg;
        public virtual extern event __clsSQLServer_RestartServerMsgEventHandler RestartServerMsg;

        /// <summary>
        /// prgFortschritt is marked IDispatchConstant, so an omitted argument reaches the component
        /// as a null dispatch pointer; sDBName is the only required parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809388)]
        public virtual extern bool CreateDatabase(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDBName,
            [In, Out, Optional, MarshalAs(UnmanagedType.IDispatch), IDispatchConstant] ref object prgFortschritt,
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string VorlageBak);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809390)]
        public virtual extern bool DeleteDB(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDBName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809391)]
        public virtual extern bool IsConnected();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809392)]
        public virtual extern bool Disconnect();

        /// <summary>
        /// Index travels as a VARIANT, so the signature does not fix its type; GetSQLServerByIndex
        /// takes its Index the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809393)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Databases([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809394)]
        public virtual extern bool SetPassword([In, Out, MarshalAs(UnmanagedType.Struct)] ref object strNewPW);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809395)]
        public virtual extern int GetDBCount();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809396)]
        public virtual extern int GetServerCount();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809397)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSQLServerByIndex([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        /// <summary>
        /// get_MandantenDaten and set_MandantenDaten share one DispId and form a single COM
        /// property holding a clsMandantenDaten reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027115)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern clsMandantenDaten get_MandantenDaten();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027115)]
        public virtual extern void set_MandantenDaten(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809399)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LastErrorMsg();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809400)]
        public virtual extern int LastErrorNumber();

        /// <summary>
        /// Returns an interface from the SQLDMO library; the clsMandantenDaten argument is ref, so
        /// the component may replace the caller's reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809401)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern SQLDMO._SQLServer Connect(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);

        /// <summary>
        /// Both oCon and oMandantenDaten are ref interface pointers, so after the call the caller's
        /// variables may refer to different objects than before.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809403)]
        public virtual extern bool ConnectToDB(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref IxvaBex.clsConnection oCon,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809405)]
        public virtual extern bool RestartServer();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809406)]
        public virtual extern bool DropAllConnections(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string DBName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809407)]
        public virtual extern bool RenameDB(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string OldName,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewName);

        /// <summary>
        /// Only BackupFileName is required; NewDatabasename is optional with a declared default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809408)]
        public virtual extern bool RestoreDatabase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string BackupFileName,
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string
                NewDatabasename);
    }
}
