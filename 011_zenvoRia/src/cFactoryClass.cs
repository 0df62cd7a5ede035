/*
 * Wraps a creatable COM object (TypeLibType 2 is FCanCreate) with two extern methods. Each returns
 * an interface pointer that interop wraps as a managed COM reference.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("35720B7D-5B5E-4053-A8CB-43382FB3408D")]
    [TypeLibType((short)2)]
    [ComImport]
    public class cFactoryClass : _cFactory, cFactory
    {
        // Methods
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cConstructor C();
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cRegFree regfree();
    }
}
