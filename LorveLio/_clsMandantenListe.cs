/*
 * Declares the hidden dual COM interface of a Mandant list component whose single member,
 * ShowDialog, is reached by DispId and returns a bool.
 */
using System;
using System.Runtime.InteropServices;

namespace LorveLio
{
    [ComImport()]
    [Guid("DE2D9AC4-CA3D-4B70-99FD-CC6A4FA6AFE4")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _clsMandantenListe
    {
        /// <summary>
        /// Exclusive is the only by-value, In-only argument, so nothing written to it returns. Both
        /// it and SQLServer default to true.
        /// </summary>
        [DispId(1610809352)]
        bool ShowDialog([In][Out] ref int BasisMandantenID, [MarshalAs(UnmanagedType.Struct)][In][Out] ref object MyApp, [MarshalAs(UnmanagedType.BStr)][In][Out] ref string ApplicationName, [Optional, DefaultParameterValue(true)][In][Out] ref bool SQLServer, [MarshalAs(UnmanagedType.BStr)][In][Out, Optional] ref string Caption, [In][Out, Optional] ref bool IsRuntime, [Optional, DefaultParameterValue(true)][In] bool Exclusive);
    }
}
