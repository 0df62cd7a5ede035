/*
 * Wraps a COM keyed collection that also raises COM events. ComSourceInterfaces names
 * __cEventCollection as the outgoing interface, and implementing __cEventCollection_Event lets
 * managed code subscribe to those events as .NET events. Add marshals Item as an IDispatch
 * pointer, so it must be a COM-visible object, and passes Key and the optional SourceIID as BSTRs.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ComSourceInterfaces("zenvoRia.__cEventCollection\0\0")]
    [TypeLibType((short)2)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9656BD9B-1EB6-4A41-B5D1-AF386C241566")]
    [ComImport]
    public class cEventCollectionClass : _cEventCollection, cEventCollection, __cEventCollection_Event
    {
        // Methods
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool Add([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string SourceIID);
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Clear();
        /// <summary>
        /// Unlike Add, which takes a BSTR key, Remove takes its key as a VARIANT, so it can be
        /// given a value that is not a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809350)]
        public virtual extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
    }
}
