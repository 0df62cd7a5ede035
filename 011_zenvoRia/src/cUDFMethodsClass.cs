/*
 * Managed wrapper for a COM class with two families of methods. Get* calls read a parameter,
 * chosen by index, as a requested type. SetResult* calls store a result value or an error. GetType
 * reports a parameter's FieldType, so a caller can check it before choosing a getter. The runtime
 * forwards each call to the COM object by dispatch ID.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("6BD8ABC2-01CC-48D4-9CAF-4D21377F027E"), ClassInterface(ClassInterfaceType.None)]
    public class cUDFMethodsClass : cUDFMethods, _cUDFMethods
    {
        /// <summary>
        /// The index is handed to the COM object unchanged; nothing on the managed side checks its
        /// range.
        /// </summary>
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern FieldType GetType([In] int ParamIdxOneBased);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetInt32([In] int ParamIdxOneBased);
        /// <summary>
        /// A 64-bit integer travels as a VARIANT and arrives boxed in object, so the caller must
        /// unbox or convert it. SetResultInt64 takes its value the same way.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010003)]
        public virtual extern object GetInt64([In] int ParamIdxOneBased);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        public virtual extern double GetDouble([In] int ParamIdxOneBased);
        /// <summary>
        /// Blob data arrives as a System.Array, whose element type this declaration leaves open.
        /// </summary>
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern Array GetBlob([In] int ParamIdxOneBased);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern string GetText([In] int ParamIdxOneBased);
        /// <summary>
        /// The pointer comes back as a 32-bit int, so it can only address memory within a 32-bit
        /// address space. GetUTF8Bytes returns an int alongside it, and SetResultUTF8Ptr and
        /// SetResultBlobPtr take a pointer and a byte count in the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010007)]
        public virtual extern int GetTextUTF8Ptr([In] int ParamIdxOneBased);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010008)]
        public virtual extern int GetUTF8Bytes([In] int ParamIdxOneBased);
        [DispId(0x60010009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern DateTime GetDateTime([In] int ParamIdxOneBased);
        /// <summary>
        /// ErrorString is in-out, so the COM side may replace the string the caller passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6001000a)]
        public virtual extern void SetResultError([In, Out, MarshalAs(UnmanagedType.BStr)] ref string ErrorString);
        /// <summary>
        /// Takes a parameter index instead of a value, in the same index form the getters use.
        /// </summary>
        [DispId(0x6001000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultToParam([In] int ParamIdxOneBased);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6001000c)]
        public virtual extern void SetResultNull();
        [DispId(0x6001000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultInt32([In] int Value);
        [DispId(0x6001000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultInt64([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value);
        [DispId(0x6001000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultDouble([In] double Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010010)]
        public virtual extern void SetResultText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010011)]
        public virtual extern void SetResultUTF8Ptr([In] int pUTF8, [In] int nBytes);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010012)]
        public virtual extern void SetResultBlob([In, Out] ref Array B);
        [DispId(0x60010013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultBlobPtr([In] int pBlob, [In] int nBytes);
        /// <summary>
        /// SetResultDate, SetResultShortDate and SetResultTime all take a DateTime, but each has
        /// its own dispatch ID, so the COM object sees them as three distinct calls.
        /// </summary>
        [DispId(0x60010014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultDate([In] DateTime D);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010015)]
        public virtual extern void SetResultShortDate([In] DateTime D);
        [DispId(0x60010016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetResultTime([In] DateTime D);
    }
}
