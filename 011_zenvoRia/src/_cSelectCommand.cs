/*
 * Declares the COM dual interface of a parameterised SQL command. The SQL text is a get/set
 * property pair sharing one DispId. Each Set method binds a value to a parameter by one-based
 * index, and Execute returns a cRecordset. ParameterCount and IdxToName let a caller walk the
 * parameters. Being ComImport, the declared member order fixes the vtable layout.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("A34FA19F-F556-49B1-9B8B-B2E7641BA4A2")]
    public interface _cSelectCommand
    {
        [SpecialName, DispId(0x68030000)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_SQL();
        [SpecialName, DispId(0x68030000)]
        void set_SQL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(0x60030006)]
        void Save([In, Out, MarshalAs(UnmanagedType.BStr)] ref string CommandKey);

        /// <summary>
        /// ReplColumnOrTableName and ReplTextBlock take the same one-based index and by-ref BSTR as
        /// SetText, but are separate dispatch members.
        /// </summary>
        [DispId(0x60030007)]
        void ReplColumnOrTableName([In] int ParamIdxOneBased, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);
        [DispId(0x60030008)]
        void ReplTextBlock([In] int ParamIdxOneBased, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);

        [DispId(0x60030009)]
        void SetText([In] int ParamIdxOneBased, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);
        [DispId(0x6003000A)]
        void SetBlob([In] int ParamIdxOneBased, [In, Out] ref Array B);

        [DispId(0x6003000B)]
        void SetInt32([In] int ParamIdxOneBased, [In] int Int32);
        /// <summary>
        /// The 64-bit value is passed as a by-ref VARIANT (MarshalAs Struct), not as a long, so the
        /// caller supplies an object variable holding it.
        /// </summary>
        [DispId(0x6003000C)]
        void SetInt64([In] int ParamIdxOneBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Int64);

        [DispId(0x6003000D)]
        void SetDouble([In] int ParamIdxOneBased, [In] double D);
        /// <summary>
        /// SetDate, SetShortDate and SetTime all take a DateTime, which interop passes to COM as a
        /// DATE. They differ only in the member called.
        /// </summary>
        [DispId(0x6003000E)]
        void SetDate([In] int ParamIdxOneBased, [In] DateTime D);
        [DispId(0x6003000F)]
        void SetShortDate([In] int ParamIdxOneBased, [In] DateTime D);
        [DispId(0x60030010)]
        void SetTime([In] int ParamIdxOneBased, [In] DateTime D);

        [DispId(0x60030011)]
        void SetBoolean([In] int ParamIdxOneBased, [In] bool B);
        [DispId(0x60030012)]
        void SetNull([In] int ParamIdxOneBased);

        /// <summary>
        /// ReadOnly is false when omitted.
        /// </summary>
        [DispId(0x60030013)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cRecordset Execute([In, Optional] bool ReadOnly);
        [DispId(0x60030014)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string IdxToName([In] int OneBasedIdx);
        [DispId(0x60030015)]
        int ParameterCount();
    }
}
