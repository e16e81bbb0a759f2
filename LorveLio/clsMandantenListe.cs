using System.Runtime.InteropServices;

namespace LorveLio
{
    /// <summary>
    /// Pairs the default interface _clsMandantenListe with its creatable class, so "new clsMandantenListe()" creates
    /// clsMandantenListeClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsMandantenListeClass))]
    [Guid("DE2D9AC4-CA3D-4B70-99FD-CC6A4FA6AFE4")]
    public interface clsMandantenListe : _clsMandantenListe
    {
    }
}
