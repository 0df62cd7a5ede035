/*
 * Declares the COM-imported interface with two methods, ConvertDatabase and ConvertIndexes. Each
 * takes an ADODB connection and a cConnection as by-ref interface pointers, and the runtime
 * forwards both calls to the COM object by vtable slot and DispId.
 */
using System;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
#pragma warning disable CS0108, CS1591 // Suppress: member hides inherited member; xml comment is missing

namespace zenvoRia
{
    [TypeLibType(4304)]
    [Guid("9555D75B-9A5E-425D-A93B-FD0750B9B5B1")]
    [ComImport]
    public interface _cConverter
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ConvertDatabase([In][Out][MarshalAs(UnmanagedType.Interface)] ref global::ADODB.Connection Cnn, [In][Out][MarshalAs(UnmanagedType.Interface)] ref cConnection sCnn);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ConvertIndexes([In][Out][MarshalAs(UnmanagedType.Interface)] ref global::ADODB.Connection Cnn, [In][Out][MarshalAs(UnmanagedType.Interface)] ref cConnection sCnn);
    }
}
