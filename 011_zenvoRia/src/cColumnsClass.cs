/*
 * Declares the COM-created class for a column collection. It also implements IEnumerable, so
 * foreach works on an instance directly.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("475C2F77-FF27-4C15-93DA-29379453B3DD")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class cColumnsClass : _cColumns, cColumns, IEnumerable
	{
		/// <summary>
		/// Like _cViews, this uses dispatch ID -4 and the enumerator custom marshaler to expose the
		/// native IEnumVARIANT as an IEnumerator.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(64)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();
	}
}
