/*
 * Empty COM-imported interface; it declares no members, so exposes no events.
 */
using System;
using System.Runtime.InteropServices;

namespace LorveLio
{
    [TypeLibType(2)]
    [Guid("63EAAC59-C71A-4365-91B4-59878BC33125")]
    [ComImport]
    public interface __clsMandantenDialog_Event
    {
    }
}
