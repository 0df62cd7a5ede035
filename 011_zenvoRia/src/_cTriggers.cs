/*
 * Declares a hidden, dual COM interface limited to enumeration, extending IEnumerable so that it
 * can be walked with foreach.
 */
namespace zenvoRia
{
    using System;
    using System.Collections;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("8921814C-0D87-422F-9958-110C86945890"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cTriggers : IEnumerable
    {
        /// <summary>
        /// The custom marshaler turns the IEnumVARIANT behind DISPID_NEWENUM (-4) into a .NET
        /// IEnumerator. TypeLibFunc 0x40 hides the member in the type library.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [TypeLibFunc((short) 0x40), DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
        new IEnumerator GetEnumerator();
    }
}
