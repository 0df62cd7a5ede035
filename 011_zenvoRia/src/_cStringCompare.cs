/*
 * Declares a hidden, dual COM interface with two int-returning methods. One compares two strings
 * under a CmpFlags value and an LCIDs value. The other builds an int from a LangIDs value and a
 * SortIDs value.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("667E43E0-0591-45CE-867E-5F617B4DF6D6"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cStringCompare
    {
        /// <summary>
        /// Both strings go in and out as BSTRs, so a change made by the callee reaches the caller.
        /// The defaults are cmpStringSort and LOCALE_SYSTEM_DEFAULT.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        int CompareString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S1, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S2, [In] CmpFlags Flags = CmpFlags.cmpStringSort, [In] LCIDs lcid = LCIDs.LOCALE_SYSTEM_DEFAULT);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        int MakeLCID([In] LangIDs LangID, [In] SortIDs SortID = SortIDs.SORT_DEFAULT);
    }
}
