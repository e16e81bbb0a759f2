using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsPointer with its creatable class, so "new clsPointer()" creates
    /// clsPointerClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsPointerClass))]
    [Guid("DE37F86D-E4C2-45C4-BF7B-F1A416CB58FE")]
    public interface clsPointer : _clsPointer
    {
    }
}
