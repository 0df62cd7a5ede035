/*
 * Declares a hidden, dual COM interface exposing a single Tag property of any type, read and
 * written as a VARIANT.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("FAE44CDF-9BFB-4D86-87F6-9F840AB1A244"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cTimer
    {
        /// <summary>
        /// The get, let and set accessors share DispId 0x40030000, so late-bound callers see them
        /// as one property.
        /// </summary>
        [DispId(0x40030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Tag();
        /// <summary>
        /// Tag is passed by reference but marked only [In], so the marshaler copies no changed
        /// value back to the caller.
        /// </summary>
        [DispId(0x40030000), MethodImpl(MethodImplOptions.InternalCall)]
        void let_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);
        [DispId(0x40030000), MethodImpl(MethodImplOptions.InternalCall)]
        void set_Tag([In, MarshalAs(UnmanagedType.Struct)] ref object Tag);
    }
}
