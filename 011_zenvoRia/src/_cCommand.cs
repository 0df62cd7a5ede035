/*
 * Declares the managed view of a COM dual interface for a command object that holds SQL text,
 * accepts values for numbered parameters and runs. Calls are forwarded by the runtime to an
 * existing COM implementation, because no managed class implements this type. The Set methods each
 * pair a parameter position with one value type, and SetAllParamsNull clears every binding at
 * once. Execute takes no arguments, so it works only from the SQL and parameter values the object
 * already holds. IdxToName and ParameterCount report on those parameters.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport with this Guid means instances come from COM, and casting a COM object to this
    /// type queries for this interface ID. With no InterfaceType attribute the interface is treated
    /// as dual, so member order fixes the vtable slots: moving, adding or removing a member shifts
    /// every later slot and breaks early-bound calls.
    /// </summary>
    [ComImport()]
    [Guid("99A97B38-942F-41F8-9EE2-95A25F901B80")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cCommand
    {
        
        /// <summary>
        /// SpecialName and the shared DispId make this getter and the setter below one SQL
        /// property, and late-bound callers tell them apart by invocation kind rather than by ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027072)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_SQL();
        
        /// <summary>
        /// In and Out on a ref string send the text as a BSTR and let the COM side write a changed
        /// value back into the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027072)]
        void set_SQL([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Save([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string CommandKey);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void SetText([In()] int ParamIdxOneBased, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string S);
        
        /// <summary>
        /// Address and length travel as 32-bit ints, so text already in unmanaged memory can be
        /// bound without building a managed string; SetTextUTF8Ptr and SetBlobPtr follow the same
        /// pattern.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        void SetTextPtr([In()] int ParamIdxOneBased, [In()] int pS, [In()] int LenB_S);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void SetTextUTF8Ptr([In()] int ParamIdxOneBased, [In()] int pU, [In()] int UByteLen);
        
        /// <summary>
        /// The array crosses as a SAFEARRAY passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        void SetBlob([In()] int ParamIdxOneBased, [In()] [Out()] ref Array B);
        
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetBlobPtr([In()] int ParamIdxOneBased, [In()] int pB, [In()] int BByteLen);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        void SetInt32([In()] int ParamIdxOneBased, [In()] int Int32);
        
        /// <summary>
        /// The value is declared as a ref object marshaled as a VARIANT rather than as a long, so
        /// the caller wraps the 64-bit number in an object.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetInt64([In()] int ParamIdxOneBased, [In()] [Out()] [MarshalAs(UnmanagedType.Struct)] ref object Int64);
        
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetDouble([In()] int ParamIdxOneBased, [In()] double D);
        
        /// <summary>
        /// DateTime arguments marshal as OLE Automation DATE values; SetShortDate and SetTime share
        /// this signature, so the three differ only in the COM implementation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void SetDate([In()] int ParamIdxOneBased, [In()] System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        void SetShortDate([In()] int ParamIdxOneBased, [In()] System.DateTime D);
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetTime([In()] int ParamIdxOneBased, [In()] System.DateTime D);
        
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetBoolean([In()] int ParamIdxOneBased, [In()] bool B);
        
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNull([In()] int ParamIdxOneBased);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        void SetAllParamsNull();
        
        /// <summary>
        /// A bool return crosses from COM as a VARIANT_BOOL by default.
        /// </summary>
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Execute();
        
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string IdxToName([In()] int OneBasedIdx);
        
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int ParameterCount();
    }
}
