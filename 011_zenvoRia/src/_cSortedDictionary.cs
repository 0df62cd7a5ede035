/*
 * Declares a hidden, dual, dispatchable COM interface whose keys and items are object parameters
 * marshaled as VARIANTs. Values can be reached by key or by a zero-based int index, and a key can
 * be turned into an index. It also has members to add, remove, count and enumerate entries. Every
 * call is forwarded to the COM object by DispId, and nothing is stored on the managed side.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using stdole;

    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("0916DACD-42D5-49DA-A27F-1D538068A7C7")]
    public interface _cSortedDictionary
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        int Count();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        bool Exists([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
        /// <summary>
        /// get_Item, let_Item and set_Item all share DispId 0, the COM default member. A late-bound
        /// caller that indexes the object directly reaches these three.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        void let_Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        void set_Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        /// <summary>
        /// The by-index accessors share DispId 0x68030002 among all three, so they act as one
        /// property in the type library. The index is a plain zero-based int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x68030002)]
        object get_ItemByIndex([In] int IdxZeroBased);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030002)]
        void let_ItemByIndex([In] int IdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030002)]
        void set_ItemByIndex([In] int IdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        /// <summary>
        /// If Force_EvenIfNonExistent is left out, C# passes false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030000)]
        int get_IndexByKey([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key, [In, Optional] bool Force_EvenIfNonExistent);
        /// <summary>
        /// If Item is left out, C# passes Type.Missing. This marshals as a VARIANT of type VT_ERROR
        /// with DISP_E_PARAMNOTFOUND.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        void Add([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key, [In, Out, MarshalAs(UnmanagedType.Struct), Optional] ref object Item);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
        [DispId(0x60030009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RemoveByIndex([In] int IdxZeroBased);
        /// <summary>
        /// DispId -4 is DISPID_NEWENUM and TypeLibFunc 0x40 hides the member. EnumIndex defaults to
        /// -1 through DefaultParameterValue when the caller leaves it out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [TypeLibFunc((short) 0x40)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Enumerator([In, Out, Optional, DefaultParameterValue(-1)] ref int EnumIndex);
        [DispId(0x6003000E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RemoveAll();
    }
}
