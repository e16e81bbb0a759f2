namespace IxvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Pairs the default interface _clsField with its creatable class, so "new clsField()" creates
    /// clsFieldClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsFieldClass))]
    [Guid("E27E4593-A145-4DD2-B2A1-4033CA888A1C")]
    public interface clsField : _clsField
    {
    }
}
