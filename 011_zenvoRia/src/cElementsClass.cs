/*
 * Wraps a COM collection whose only declared member is its enumerator. The enumerator comes back
 * as a raw VARIANT instead of going through the enumerator marshaler used by the sibling
 * collection classes.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [Guid("C0C8E960-56AA-4813-8023-D3270DA98EBD")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class cElementsClass : _cElements, cElements
    {
        // Methods
        [TypeLibFunc((short)576)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(-4)]
        public virtual extern object Enumerator([In, Out, Optional] ref int EnumIndex);
    }
}
