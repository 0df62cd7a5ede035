/*
 * Wraps a COM collection whose only declared member is its enumerator. DispId -4 marks it as the
 * new-enumerator, the custom marshaler converts the IEnumVARIANT from COM into an IEnumerator, and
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
    [Guid("42AA601F-2EAC-4B20-8210-5F634E1229E5")]
    [ComImport]
    public class cFieldsClass : _cFields, cFields, IEnumerable
    {
        // Methods
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
        [TypeLibFunc((short)64)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
