/*
 * Declares a hidden, dual, dispatchable COM interface that .NET code calls through the DispIds
 * shown. Its ParseXML method takes an Array and a callback object typed as this same interface.
 * The other six methods take an int Level, plus a flag or an Array with a position and a length,
 * and return nothing. The managed side keeps no state of its own, and each call passes straight to
 * the COM object.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("94497745-5C1C-4183-BD10-FE402A90779E"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cSimpleSax
    {
        /// <summary>
        /// The callback is marshaled as a COM interface pointer of this same type, so any object
        /// passed in must implement every member, ParseXML included. If Level, TagStartPos or
        /// TagLength is left out, C# passes 0, the default of an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        bool ParseXML([In, Out] ref Array RawXML, [In, MarshalAs(UnmanagedType.Interface), Out] ref zenvoRia._cSimpleSax CallBackObj, [Optional, In] int Level, [In, Optional] int TagStartPos, [In, Optional] int TagLength);
        /// <summary>
        /// XMLEncodingAttribute is an in/out BSTR, so a string the callee writes to it is copied
        /// back to the caller's variable.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void ParsingStarts([In] bool XMLIs16BitUnicode, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string XMLEncodingAttribute, [In] int SuggestedCodePage);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void ElementOpened([In] int Level, [In, Out] ref Array Name, [In] int NamePos, [In] int NameLength, [In] int TagPos);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void AttributeOpened([In] int Level, [In, Out] ref Array Name, [In] int NamePos, [In] int NameLength);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void AttributeContent([In] int Level, [In, Out] ref Array Content, [In] int ContentPos, [In] int ContentLength);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void ElementContent([In] int Level, [In, Out] ref Array Content, [In] int ContentPos, [In] int ContentLength, [In] bool IsDataSection);
        /// <summary>
        /// Unlike ElementOpened, which ends with TagPos, this ends with TagLength after the name's
        /// position and length.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        void ElementClosed([In] int Level, [In, Out] ref Array Name, [In] int NamePos, [In] int NameLength, [In] int TagLength);
    }
}
