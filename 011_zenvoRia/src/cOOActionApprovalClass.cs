/*
 * Wraps a COM object with one extern method, approveAction. It passes ActionID as a VARIANT by
 * reference and returns the COM side's bool answer unchanged.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("7BF815CC-2A97-4E80-97B5-7502FA91D297")]
    [ComImport]
    public class cOOActionApprovalClass : _cOOActionApproval, cOOActionApproval
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809345)]
        public virtual extern bool approveAction([In, Out, MarshalAs(UnmanagedType.Struct)] ref object ActionID);
    }
}
