/*
 * Managed wrapper for a creatable COM class; the runtime forwards both methods to the COM object
 * by dispatch ID.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("3A709C65-54C3-43FB-B94D-81261ABD21ED")]
    public class cThreadProxyClass : cThreadProxy, _cThreadProxy
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        public virtual extern int ThreadMain([In] int P);
        /// <summary>
        /// S and InstanceIdx are in-out, so the COM side may change either before returning; the
        /// string result comes back as a BSTR.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern string ProcessCall([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out] ref int InstanceIdx);
    }
}
