/*
 * Wraps a COM element object. TriggerXMLParsing hands a _cSimpleSax callback interface to the COM
 * side by reference, and Clone returns a cElement interface pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("A7955562-9AB6-4E72-8FE3-C6FA023F241E")]
    [ComImport]
    public class cElementClass : _cElement, cElement
    {
        // Methods
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void TriggerXMLParsing([In, Out, MarshalAs(UnmanagedType.Interface)] ref _cSimpleSax CallBackObj);
        /// <summary>
        /// The result comes back as an interface pointer wrapped as a COM reference, not as a
        /// managed copy of this object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809365)]
        public virtual extern cElement Clone();
    }
}
