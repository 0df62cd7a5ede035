/*
 * Wraps a COM collection that is attached to and detached from by name and can be walked with
 * foreach. AttachDataBase and DetachDataBase pass every string as a BSTR by reference, so the COM
 * side can write back into those variables. DetachDataBase takes only a name, the same kind of
 * value given as DataBaseName when attaching.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("8A5CEF04-7392-4A39-8124-7C073C90FB2C")]
    [ComImport]
    public class cDataBasesClass : _cDataBases, cDataBases, IEnumerable
    {
        // Methods
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AttachDataBase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataBaseName, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string EncrKey);
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void DetachDataBase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataBaseName);
        /// <summary>
        /// DispId -4 is the standard new-enumerator ID. The custom marshaler turns the returned
        /// IEnumVARIANT into an IEnumerator, which lets foreach work through IEnumerable, and
        /// TypeLibFunc 64 (FHidden) hides the member from browsers.
        /// </summary>
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
        [TypeLibFunc((short)64)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
