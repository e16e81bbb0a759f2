using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsHMandantenDaten with its creatable class, so "new clsHMandantenDaten()" creates
    /// clsHMandantenDatenClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsHMandantenDatenClass))]
    [Guid("5CFA67B4-BF28-4CC2-A0AC-5DD7B35766AF")]
    public interface clsHMandantenDaten : _clsHMandantenDaten
    {
    }
}
