/*
 * Exposes a COM-created object to managed code. The runtime forwards each extern method below to
 * the COM object by its dispatch ID, and the object can raise events through the __cThreadHandler
 * source interface. A caller names a method by string and passes its arguments as an object array.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport]
    [ComSourceInterfaces("zenvoRia.__cThreadHandler\0\0"), Guid("86E64DFA-FD34-477B-935E-6D2B82FC64C7")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cThreadHandlerClass : cThreadHandler, _cThreadHandler, __cThreadHandler_Event
    {
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CancelExecution();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ReConnect();
        /// <summary>
        /// MethodName and PArr are both in-out, so the COM side may rewrite either one, and the
        /// caller sees those changes once the call returns.
        /// </summary>
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool CallAsync([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MethodName, [In, Out] ref object[] PArr);
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern object CallSynchronous([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MethodName, [In, Out] ref object[] PArr);
    }
}
