/*
 * COM interface adding nothing to _clsMandantenDialog; through CoClass, `new clsMandantenDialog()`
 * creates a clsMandantenDialogClass.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace LorveLio
{
    [ComImport]
    [CoClass(typeof(clsMandantenDialogClass))]
    [Guid("0F7BA92E-379A-463E-B53A-0DD857F3B244")]
    [TypeLibType(256)]
    public interface clsMandantenDialog : _clsMandantenDialog
    {
    }
}
