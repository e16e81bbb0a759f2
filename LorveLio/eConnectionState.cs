/*
 * COM-visible enum of two states: eStateConnected is 0, eStateDisConnected is 1.
 */
using System.Runtime.InteropServices;

namespace LorveLio
{
    [Guid("C50EF5D0-397D-4155-9125-CF636FC8B81D")]
    public enum eConnectionState
    {
        eStateConnected,
        eStateDisConnected,
    }
}
