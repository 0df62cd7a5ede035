/*
 * Wraps a COM collection whose only declared member is its enumerator. DispId -4 marks it as the
 * new-enumerator, the custom marshaler converts the IEnumVARIANT into an IEnumerator, and
 * IEnumerable lets foreach walk it.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("00B11DA2-75ED-4364-ABA5-9A95B1F5E946")]
    [ComImport]
    public class cIndexesClass : _cIndexes, cIndexes, IEnumerable
    {
        // Methods
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [TypeLibFunc((short)64)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
