/*
 * A COM-created class whose one member maps an XML encoding name, passed as a BSTR, to an
 * MSCodePages value.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("F23E9577-0168-41EE-9971-18A7CBA5B232")]
	[TypeLibType(2)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class cCodePageMappingClass : _cCodePageMapping, cCodePageMapping
	{
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern MSCodePages MapXMLEncodingString([In][MarshalAs(UnmanagedType.BStr)] string Encoding);
	}
}
