/*
 * A COM-created class for cAttributes that adds only an enumerator member.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("88AF137C-15AB-418E-9A3C-380E5390CFA0")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class cAttributesClass : _cAttributes, cAttributes
	{
		/// <summary>
		/// This uses the standard COM enumerator dispatch ID. EnumIndex is optional and passed by
		/// ref.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(576)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object Enumerator([In][Out][Optional] ref int EnumIndex);
	}
}
