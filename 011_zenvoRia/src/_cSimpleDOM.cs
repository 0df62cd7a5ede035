/*
 * Declares the COM dual interface of a small XML document object. The XML is exposed as an
 * array-valued property, which can also be loaded from a file, cleared or measured. Helpers
 * suggest an MSCodePages value and encode XML tokens in a string.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("9CF67EDD-6FE7-464B-9B04-CF7647DA48B5")]
    public interface _cSimpleDOM
    {
        [SpecialName, DispId(0x6803000C)]
        Array get_XML();
        [SpecialName, DispId(0x6803000C)]
        void set_XML([In, Out] ref Array p0);
        [DispId(0x6003000D)]
        void OpenFromFile([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FName);

        [DispId(0x6003000F)]
        void Clear();

        [DispId(0x60030010)]
        int XMLLength();

        [DispId(0x60030011)]
        MSCodePages SuggestedCodePage();
        /// <summary>
        /// S goes in as a by-ref BSTR, while the encoded text comes back as the return value.
        /// </summary>
        [DispId(0x60030012)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string EncodeXMLTokens([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);
    }
}
