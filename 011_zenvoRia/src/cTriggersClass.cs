/*
 * Managed wrapper for a COM collection class that managed code can walk with foreach.
 */
namespace zenvoRia
{
    using System;
    using System.Collections;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("F559F6B4-F5C2-4069-A2C7-FC08333B4C62"), ClassInterface(ClassInterfaceType.None)]
    public class cTriggersClass : cTriggers, _cTriggers, IEnumerable
    {
        /// <summary>
        /// Dispatch ID -4 is the standard COM new-enum ID. The custom marshaler turns the returned
        /// IEnumVARIANT into a .NET IEnumerator, and FHidden keeps the method out of type-library
        /// browsers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
