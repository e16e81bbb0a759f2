/*
 * Binds a creatable COM class that manages clsMandantenDaten records. It is first given a
 * clsConnectionData through SetParameter; it then adds, deletes and saves individual records. Each
 * of these calls returns a bool, and LastErrorMsg returns a message string.
 */
namespace LorveLio
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("18E9B2DA-EC8A-4E32-914D-6EA377A0E44F"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class clsHMandantenDatenClass : _clsHMandantenDaten, clsHMandantenDaten
    {
        /// <summary>
        /// The same clsConnectionData type is what clsMandantenDatenClass.SetParameter receives.
        /// </summary>
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SetParameter([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsConnectionData oConnectionData);
        /// <summary>
        /// sApplication is optional, so Add can be called with only the record.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Add([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string sApplication);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Delete([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool DialogEnabled();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern bool Save([In, Out, MarshalAs(UnmanagedType.Interface)] ref clsMandantenDaten oMandantenDaten);
        /// <summary>
        /// GetLastMandant and ActualObject both return a clsMandantenDaten interface pointer
        /// obtained from the COM object rather than built in managed code.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern clsMandantenDaten GetLastMandant();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LastErrorMsg();
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern clsMandantenDaten ActualObject();
    }
}
