using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsMandantenDaten with its creatable class, so "new clsMandantenDaten()" creates
    /// clsMandantenDatenClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsMandantenDatenClass))]
    [Guid("18762CE2-8DEF-4025-AE6E-5D9113BFE68A")]
    public interface clsMandantenDaten : _clsMandantenDaten
    {
    }
}
