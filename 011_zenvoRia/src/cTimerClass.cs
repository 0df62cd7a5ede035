/*
 * Managed wrapper for a creatable COM class that raises events through the __cTimer source
 * interface and exposes a Tag property that holds any VARIANT-compatible value.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ComSourceInterfaces("zenvoRia.__cTimer\0\0"), Guid("6E4DF9D3-9512-4BE6-9707-20EF972270C5"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class cTimerClass : cTimer, _cTimer, __cTimer_Event
    {
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x40030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern object get_Tag();
        /// <summary>
        /// let_Tag and set_Tag share get_Tag's dispatch ID, so all three are accessors of one
        /// property. Following the COM propput and propputref convention, let assigns a value and
        /// set assigns an object reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030000), SpecialName]
        public virtual extern void let_Tag([MarshalAs(UnmanagedType.Struct), In] ref object Tag);
        [DispId(0x40030000), SpecialName, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_Tag([MarshalAs(UnmanagedType.Struct), In] ref object Tag);
    }
}
