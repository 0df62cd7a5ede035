/*
 * Declares a COM collection interface whose only member is an enumerator, so foreach can walk it.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("B479EC1E-CD99-45C0-A6D1-ACFA6F555856")]
	[TypeLibType(4304)]
	[ComImport]
	public interface _cViews : IEnumerable
	{
		/// <summary>
		/// Dispatch ID -4 is the standard COM enumerator. The custom marshaler wraps the native
		/// IEnumVARIANT as a .NET IEnumerator.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(64)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();
	}
}
