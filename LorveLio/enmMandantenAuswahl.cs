/*
 * COM-visible three-way option: eAuto is 0, eOn 1, eOff 2.
 */
using System.Runtime.InteropServices;

namespace LorveLio
{
    [Guid("5F0F7B3F-85CA-4A16-AF13-CB7717CA3D72")]
    public enum enmMandantenAuswahl
    {
        eAuto,
        eOn,
        eOff,
    }
}
