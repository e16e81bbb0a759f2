using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsSQLServer with its creatable class, so "new clsSQLServer()" creates
    /// clsSQLServerClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsSQLServerClass))]
    [Guid("84AF093D-CC71-42F9-96B2-FC7BA07B1522")]
    public interface clsSQLServer : _clsSQLServer, __clsSQLServer_Event
    {
    }
}
