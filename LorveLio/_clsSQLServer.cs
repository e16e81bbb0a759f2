/*
 * Declares the hidden dual COM interface of an SQL server component that creates, deletes, renames
 * and restores databases, lists databases and servers by index, and manages connections. Connect
 * returns an SQL-DMO _SQLServer object, and ConnectToDB receives an IxvaBex.clsConnection by
 * reference. Both calls take a clsMandantenDaten, the same type the MandantenDaten property holds.
 * Member order and DispIds must stay in step with the type library.
 */
using SQLDMO;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using LorveLio;

namespace LorveLio
{
    [ComImport()]
    [Guid("84AF093D-CC71-42F9-96B2-FC7BA07B1522")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _clsSQLServer
    {
        /// <summary>
        /// IDispatchConstant makes an omitted prgFortschritt go out as a dispatch wrapper around
        /// null.
        /// </summary>
        [DispId(1610809388)]
        bool CreateDatabase([MarshalAs(UnmanagedType.BStr)][In][Out] ref string sDBName, [MarshalAs(UnmanagedType.IDispatch)][IDispatchConstantAttribute][In][Out, Optional] ref object prgFortschritt, [MarshalAs(UnmanagedType.BStr)][In][Out, DefaultParameterValue("")][Optional] ref string VorlageBak);
        [DispId(1610809390)]
        bool DeleteDB([MarshalAs(UnmanagedType.BStr)][In][Out] ref string sDBName);
        [DispId(1610809391)]
        bool IsConnected();
        [DispId(1610809392)]
        bool Disconnect();
        /// <summary>
        /// Index is a VARIANT passed by reference, so callers box the value in an object variable,
        /// and the component may replace it.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809393)]
        string Databases([MarshalAs(UnmanagedType.Struct)][In][Out] ref object Index);
        /// <summary>
        /// The new password also travels as a by-reference VARIANT rather than as a BSTR.
        /// </summary>
        [DispId(1610809394)]
        bool SetPassword([MarshalAs(UnmanagedType.Struct)][In][Out] ref object strNewPW);
        [DispId(1610809395)]
        int GetDBCount();
        [DispId(1610809396)]
        int GetServerCount();
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809397)]
        string GetSQLServerByIndex([MarshalAs(UnmanagedType.Struct)][In][Out] ref object Index);
        /// <summary>
        /// The MandantenDaten getter and setter share one DispId, and the getter precedes the
        /// setter to match the vtable.
        /// </summary>
        [DispId(1745027115)][return: MarshalAs(UnmanagedType.Interface)]
        clsMandantenDaten get_MandantenDaten();
        [DispId(1745027115)]
        void set_MandantenDaten([MarshalAs(UnmanagedType.Interface)][In][Out] ref clsMandantenDaten p0);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809399)]
        string LastErrorMsg();
        [DispId(1610809400)]
        int LastErrorNumber();
        /// <summary>
        /// The _SQLServer interface comes from the SQL-DMO library imported at the top, so that
        /// interop assembly must be referenced.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809401)]
        _SQLServer Connect([MarshalAs(UnmanagedType.Interface)][In][Out] ref clsMandantenDaten oMandantenDaten);
        [DispId(1610809403)]
        bool ConnectToDB([MarshalAs(UnmanagedType.Interface)][In][Out] ref IxvaBex.clsConnection oCon, [MarshalAs(UnmanagedType.Interface)][In][Out] ref clsMandantenDaten oMandantenDaten);
        [DispId(1610809405)]
        bool RestartServer();
        [DispId(1610809406)]
        bool DropAllConnections([MarshalAs(UnmanagedType.BStr)][In][Out] ref string DBName);
        [DispId(1610809407)]
        bool RenameDB([MarshalAs(UnmanagedType.BStr)][In][Out] ref string OldName, [MarshalAs(UnmanagedType.BStr)][In][Out] ref string NewName);
        /// <summary>
        /// This RestoreDatabase has its own signature and DispId, separate from the method of that
        /// name on _clsMandantenDialog.
        /// </summary>
        [DispId(1610809408)]
        bool RestoreDatabase([MarshalAs(UnmanagedType.BStr)][In][Out] ref string BackupFileName, [Optional, DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In][Out] ref string NewDatabasename);
    }
}
