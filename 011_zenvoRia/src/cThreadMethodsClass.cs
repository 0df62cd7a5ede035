/*
 * Managed wrapper for a creatable COM class whose one method, ThreadMain, takes an int and returns
 * an int; the runtime forwards the call to the COM object.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("91D4480F-E920-4051-936A-A609DB96B992"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class cThreadMethodsClass : cThreadMethods, _cThreadMethods
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ThreadMain([In] int P);
    }
}
