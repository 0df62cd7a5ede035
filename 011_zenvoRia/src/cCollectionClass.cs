/*
 * Declares the COM-created class behind a keyed collection, so new creates the native object from
 * this Guid. Items and keys travel as VARIANTs passed by ref. Entries can be reached by key
 * through the default Item member, or by zero-based position through ItemByIndex. A second
 * positional view uses ItemBySortKeyIndex, KeyBySortKeyIndex and SortKeyIndexByKey, and its size
 * comes from SortKeysCount. Content exchanges an Array with the native object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("7E7F5EB2-1086-473D-82DC-3A3E793130AD")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class cCollectionClass : _cCollection, cCollection
	{
		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Count();

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int SortKeysCount();

		/// <summary>
		/// DispId 0 makes Item the default member. Its get, let and set accessors share that ID:
		/// let assigns a value, and set assigns an object reference.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_Item([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key);

		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void let_Item([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_Item([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		/// <summary>
		/// ItemByIndex takes IdxZeroBased. Its three accessors share one dispatch ID, as Item's do.
		/// </summary>
		[DispId(1745027078)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_ItemByIndex([In] int IdxZeroBased);

		[DispId(1745027078)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void let_ItemByIndex([In] int IdxZeroBased, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		[DispId(1745027078)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_ItemByIndex([In] int IdxZeroBased, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		/// <summary>
		/// Only Item is required. Key, Before and After are optional VARIANTs. Every argument is
		/// passed by ref, so pass variables.
		/// </summary>
		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Item, [In][Out][Optional][MarshalAs(UnmanagedType.Struct)] ref object Key, [In][Out][Optional][MarshalAs(UnmanagedType.Struct)] ref object Before, [In][Out][Optional][MarshalAs(UnmanagedType.Struct)] ref object After);

		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RemoveAll();

		[DispId(1610809359)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Remove([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key);

		/// <summary>
		/// IndexByKey returns an int position for the key passed by ref.
		/// </summary>
		[DispId(1745027076)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int get_IndexByKey([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key);

		[DispId(1610809361)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RemoveByIndex([In] int IdxZeroBased);

		/// <summary>
		/// This uses the standard COM enumerator dispatch ID. A caller who omits EnumIndex passes
		/// -1 because of DefaultParameterValue.
		/// </summary>
		[TypeLibFunc(64)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object Enumerator([In][Out][Optional][DefaultParameterValue(-1)] ref int EnumIndex);

		/// <summary>
		/// Exists takes the key by ref and returns a bool.
		/// </summary>
		[DispId(1610809365)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool Exists([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key);

		[DispId(1745027075)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_ItemBySortKeyIndex([In] int IdxZeroBased);

		/// <summary>
		/// ItemBySortKeyIndex works like ItemByIndex, with let and set sharing one dispatch ID with
		/// get.
		/// </summary>
		[DispId(1745027075)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void let_ItemBySortKeyIndex([In] int IdxZeroBased, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		[DispId(1745027075)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_ItemBySortKeyIndex([In] int IdxZeroBased, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p1);

		[DispId(1745027074)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_KeyBySortKeyIndex([In] int IdxZeroBased);

		/// <summary>
		/// A caller who omits Force_EvenIfNonExistent passes false.
		/// </summary>
		[DispId(1745027073)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int get_SortKeyIndexByKey([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Key, [In][Optional] bool Force_EvenIfNonExistent);

		/// <summary>
		/// Content's getter and setter share one dispatch ID. The setter takes the Array by ref.
		/// </summary>
		[DispId(1745027072)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern Array get_Content();

		[DispId(1745027072)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_Content([In][Out] ref Array p0);
	}
}
