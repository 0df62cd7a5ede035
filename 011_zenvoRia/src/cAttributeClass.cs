/*
 * A COM-created class for cAttribute; Clone returns a new object typed as the cAttribute
 * interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("5F9F3181-528A-40F7-80AF-E955ADE3F7A8")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class cAttributeClass : _cAttribute, cAttribute
	{
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern cAttribute Clone();
	}
}
