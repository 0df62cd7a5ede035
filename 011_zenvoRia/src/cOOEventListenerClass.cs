/*
 * Exposes a registered COM class to managed code: the class is ComImport and both methods are
 * InternalCall externs, so the runtime forwards every call to the COM object, and its events come
 * through the source interface named in ComSourceInterfaces.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia {
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("zenvoRia.__cOOEventListener\0\0")]
    [Guid("2B5990E4-7119-4F76-B67B-262443E5B5F0")]
    [ComImport]
    public class cOOEventListenerClass : _cOOEventListener, cOOEventListener, __cOOEventListener_Event {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010001)]
        public virtual extern void notifyEvent([In][MarshalAs(UnmanagedType.IDispatch)] object Source);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010002)]
        public virtual extern void disposing();
    }
}
