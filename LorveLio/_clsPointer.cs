/*
 * Declares a hidden dual COM interface with two members, Show and Restore, and with Show as its
 * default member.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace LorveLio
{
    [ComImport]
    [Guid("DE37F86D-E4C2-45C4-BF7B-F1A416CB58FE")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Show")]
    public interface _clsPointer
    {
        /// <summary>
        /// DispId 0 is the COM value member, matching DefaultMember, so a late-bound call on the
        /// object without a member name reaches Show.
        /// </summary>
        [DispId(0)]
        void Show([In][Out] ref int MousePointer);
        [DispId(1610809352)]
        void Restore();
    }
}
