using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsSecondConnection with its creatable class, so "new clsSecondConnection()" creates
    /// clsSecondConnectionClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsSecondConnectionClass))]
    [Guid("8E46DA0C-74BF-4182-AA18-C95B05CFEC1D")]
    public interface clsSecondConnection : _clsSecondConnection
    {
    }
}
