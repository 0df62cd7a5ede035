/*
 * Declares COM interop types: a sequential struct whose strings marshal as BSTRs, a creatable COM
 * class exposing one string-returning method, and a dual interface whose members are bound by
 * fixed DispIds. The COM runtime supplies every method body, so no C# logic runs here.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESClientOpt11
{
	/// <summary>
	/// Sequential layout with Pack = 4 fixes the field order and offsets that native code reads:
	/// two BSTR pointers, then two 16-bit values.
	/// </summary>
	[Guid("1938A973-4982-4ED3-B655-4CD5A956A045")]
	[StructLayout(LayoutKind.Sequential, Pack = 4)]
	public struct ControlProp
	{
		[MarshalAs(UnmanagedType.BStr)]
		public string iD;

		[MarshalAs(UnmanagedType.BStr)]
		public string Name;

		public short visible;

		public short enabled;
	}

	[ComImport]
	[Guid("0BF4C3DC-7044-4060-8F9B-924121F3CE88")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class ShapeXMLClass : _ShapeXML, ShapeXML
	{
		/// <summary>
		/// The COM object supplies this body; IsAllSheet is false when omitted, and the returned
		/// BSTR arrives as a managed string.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetShapeAttribute([In] bool IsAllSheet = false);
	}

	[ComImport]
	[Guid("99D0C941-9336-4676-8059-226E7305A3A4")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CMyEvent
	{
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SaySomething([In][MarshalAs(UnmanagedType.BStr)] string SomethingToSay);

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SheetSelectionChanged([In][MarshalAs(UnmanagedType.BStr)] string SelectionAddress);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RaiseGeneral([In][MarshalAs(UnmanagedType.Struct)] object EvtSrc, [In][MarshalAs(UnmanagedType.Struct)] object EvtType, [Optional][In][MarshalAs(UnmanagedType.Struct)] object EvtArg);

		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RaiseOpenCellSelector([In][MarshalAs(UnmanagedType.BStr)] string addr);

		/// <summary>
		/// result is passed in and out by reference, so the receiver can change the value the
		/// caller sees.
		/// </summary>
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void AfterCaseSave_([In][MarshalAs(UnmanagedType.BStr)] string rcId, [In][Out] ref bool result, [In][MarshalAs(UnmanagedType.IDispatch)] object caller);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void BookClosed([In][MarshalAs(UnmanagedType.IDispatch)] object caller);

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void BookOpenFailed([In][MarshalAs(UnmanagedType.IDispatch)] object caller);
	}
}
