/*
 * Declares a COM-imported converter class whose two methods each take an ADODB connection and a
 * cConnection by reference and forward the call to the COM object.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using stdole;

    /// <summary>
    /// ComSourceInterfaces names __cConverter as the event source, and managed handlers subscribe
    /// through __cConverter_Event.
    /// </summary>
    [Guid("CAD0C24E-5BAD-4207-8849-04A32CE41927"), ComSourceInterfaces("zenvoRia.__cConverter\0\0"), TypeLibType((short) 2), ClassInterface((short) 0), ComImport]
    public class cConverterClass : _cConverter, cConverter, __cConverter_Event
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ConvertDatabase([In, Out, MarshalAs(UnmanagedType.Interface)] ref ADODB.Connection Cnn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref cConnection sCnn);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ConvertIndexes([In, Out, MarshalAs(UnmanagedType.Interface)] ref ADODB.Connection Cnn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref cConnection sCnn);
    }
}
