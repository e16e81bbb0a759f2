/*
 * Binds a creatable COM class that carries three values: an Application string, a clsConnection
 * reference and an SQLServer flag. Each is a getter/setter pair sharing one DispId. Instances are
 * handed to the SetParameter methods of clsHMandantenDatenClass and clsMandantenDatenClass.
 */
namespace LorveLio
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using IxvaBex;

    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so callers go through
    /// _clsConnectionData or clsConnectionData. FCanCreate allows new to create an instance through
    /// this Guid.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("00FF83FC-8364-4D55-920B-E5A3F1EA7643")]
    public class clsConnectionDataClass : _clsConnectionData, clsConnectionData
    {
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030002)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Application();
        [DispId(0x68030002), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Application([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x68030001), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern clsConnection get_Connection();
        /// <summary>
        /// The connection travels as a COM interface pointer passed by reference.
        /// </summary>
        [DispId(0x68030001), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Connection([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsConnection p0);
        [DispId(0x68030000), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool get_SQLServer();
        /// <summary>
        /// Setters take even a bool by reference, so callers must pass a variable rather than a
        /// literal.
        /// </summary>
        [DispId(0x68030000), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_SQLServer([In, Out] ref bool p0);
    }
}
