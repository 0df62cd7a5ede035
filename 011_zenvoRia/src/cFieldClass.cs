/*
 * Wraps a COM field whose Value property is its default member: both DispId 0 and DefaultMember
 * mark it. Late-bound code that uses the object itself as a value therefore reaches get_Value or
 * set_Value, with the value travelling as a VARIANT.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Value")]
    [Guid("8D5F7D17-C8B4-4CA8-89A5-D349D5859E06")]
    [ComImport]
    public class cFieldClass : _cField, cField
    {
        // Methods
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [SpecialName]
        public virtual extern object get_Value();
        /// <summary>
        /// The setter takes its VARIANT by reference in both directions, so the call can also
        /// update the caller's variable.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void set_Value([In, Out, MarshalAs(UnmanagedType.Struct)] ref object p0);
    }
}
