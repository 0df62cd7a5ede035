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

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("19E2E3EF-B9FF-4E8F-9BD6-17EE07995E86")]
    public class cViewsClass : cViews, _cViews, IEnumerable
    {
        /// <summary>
        /// Dispatch ID -4 marks the COM new-enum member. The custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator, and FHidden hides the method from type-library browsers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(-4)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
