/*
 * Declares a creatable COM class with one InternalCall method, which passes an int to the
 * registered COM object and returns its int result through DispId 0x60010000.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia {
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9C48326B-392B-48A4-8795-F19D8971E04C")]
    [ComImport]
    public class cRPCListenerThreadClass : _cRPCListenerThread, cRPCListenerThread {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010000)]
        public virtual extern int ThreadMain([In] int P);
    }
}
