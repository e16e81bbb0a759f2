using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsConnectionData with its creatable class, so "new clsConnectionData()" creates
    /// clsConnectionDataClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsConnectionDataClass))]
    [Guid("0B4DB39B-985E-4F0A-A9D5-59B33602A748")]
    public interface clsConnectionData : _clsConnectionData
    {
    }
}
