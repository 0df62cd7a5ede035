/*
 * Declares a hidden, dual COM interface with four members. Two calls take no arguments:
 * CancelExecution and ReConnect. CallAsync and CallSynchronous each take a method name and an
 * array of arguments, and are forwarded by DispId.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("BF6D6675-9DF4-4A75-A308-8494B09DAB34")]
    public interface _cThreadHandler
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void CancelExecution();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void ReConnect();
        /// <summary>
        /// The name goes in and out as a BSTR, and the object array travels by reference. CallAsync
        /// returns only a bool, while CallSynchronous returns a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000B)]
        bool CallAsync([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MethodName, [In, Out] ref object[] PArr);
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000C)]
        object CallSynchronous([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MethodName, [In, Out] ref object[] PArr);
    }
}
