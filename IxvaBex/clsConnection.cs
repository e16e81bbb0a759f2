namespace IxvaBex
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Pairs the default interface _clsConnection with its creatable class, so "new clsConnection()" creates
    /// clsConnectionClass.
    /// </summary>
    [ComImport]
    [CoClass(typeof(clsConnectionClass))]
    [Guid("950E47F5-7680-48B3-AB9D-71405022093A")]
    public interface clsConnection : _clsConnection
    {
    }
}
