namespace IxvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Pairs the default interface _clsRecordset with its creatable class, so "new clsRecordset()" creates
    /// clsRecordsetClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsRecordsetClass))]
    [Guid("C7303575-13C9-4015-8520-2AE6D2A440DD")]
    public interface clsRecordset : _clsRecordset, __clsRecordset_Event
    {
    }
}
