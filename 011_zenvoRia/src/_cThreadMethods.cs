/*
 * Declares a hidden, dual COM interface with one method, ThreadMain, which takes an int and
 * returns an int.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("F57263F8-AD0E-4389-A49F-ECD178BA3F30")]
    public interface _cThreadMethods
    {
        /// <summary>
        /// P is a plain int, so the marshaler passes its value unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        int ThreadMain([In] int P);
    }
}
