/*
 * Declares a hidden, dual COM interface whose ThreadMain has the same int-to-int shape as the one
 * in the thread-methods interface. It adds ProcessCall, which takes and returns strings.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("9366DA0A-4849-4DF7-A294-74EA57CA9D73"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cThreadProxy
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        int ThreadMain([In] int P);
        /// <summary>
        /// S is an in/out BSTR and InstanceIdx an in/out int, so both can be changed for the
        /// caller. The result is a separate BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ProcessCall([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out] ref int InstanceIdx);
    }
}
