/*
 * Declares managed views of COM interfaces so .NET code can call objects from an external COM
 * library: image buffers, database handles, collections, a formula evaluator, an embedded document
 * host and an event listener. Each interface is marked ComImport with a fixed GUID, so the runtime
 * matches it to the COM interface with that identifier and forwards every call to the COM object
 * instead of running a managed body. The declarations hold no state or logic of their own. Their
 * parameter attributes decide how values cross the boundary: strings as BSTRs, objects as VARIANTs
 * or IDispatch pointers, and arrays as SAFEARRAYs passed by reference.
 */
namespace zenvoRia
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using stdole;

    /// <summary>
    /// Early-bound calls through a ComImport interface use the COM vtable, so members must stay in
    /// this order; the DispIds only serve late-bound IDispatch callers.
    /// </summary>
    [ComImport, Guid("69F71BE9-5D63-461E-9977-F76FEA1D75C3"), TypeLibType((short) 0x10d0)]
    public interface _cDIB
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        int hDIB();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        int pDIB();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        int dx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        int dy();
        /// <summary>
        /// B is passed by reference as a SAFEARRAY, so any array the COM side places in or changes
        /// through B is visible to the caller afterwards; ReleaseArray takes B in the same ref
        /// form.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        bool BindToArray([In, Out] ref Array B);
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        void ReleaseArray([In, Out] ref Array B);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        int RowBytes([Optional, In] int dx);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        void Resize([In] int dx, [In] int dy);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000A)]
        void Fill([In] int Color);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000B)]
        void ColorSplit([In] int Color, [Out, In, MarshalAs(UnmanagedType.Struct)] ref object R, [Out, In, MarshalAs(UnmanagedType.Struct)] ref object G, [Out, In, MarshalAs(UnmanagedType.Struct)] ref object B);
        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall)]
        void CheckColor([In, Out] ref int Color);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000D)]
        void DrawTo([In] int hDC, [In, Optional] int x, [Optional, In] int y, [Optional, In] int dx, [Optional, In] int dy, [In, Optional] int xSrc, [Optional, In] int ySrc, [Optional, In] int dxSrc, [Optional, In] int dySrc, [Optional, In, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp, [Optional, In] bool HalfTone, [In, Optional] bool KeepAspectRatio);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000E)]
        void AlphaBltTo([In, Out, MarshalAs(UnmanagedType.Interface)] ref cDIB DstDIB, [In] int AlphaPercent, [Optional, In] int x, [Optional, In] int y, [Optional, In] int dx, [In, Optional] int dy, [Optional, In] int xSrc, [Optional, In] int ySrc);
        [DispId(0x6003000F), MethodImpl(MethodImplOptions.InternalCall)]
        void AlphaBltFrom([In, Out] ref Array ArrSrc, [In] int AlphaPercent, [Optional, In] int x, [In, Optional] int y, [In, Optional] int dx, [In, Optional] int dy, [Optional, In] int xSrc, [Optional, In] int ySrc);
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        void CopyToByteArray([In, Out] ref Array B, [In, Optional] int xSrc, [In, Optional] int ySrc, [Optional, In] int dx, [Optional, In] int dy);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        void CopyFromByteArray([In, Out] ref Array B, [Optional, In] int dx, [In, Optional] int dy);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cDIB GetQuarterDIB();
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        void Sharpen();
        /// <summary>
        /// set_Picture and get_Picture share one DispId and carry SpecialName, so COM sees them as
        /// the two accessors of one Picture property; the setter takes the picture by reference.
        /// </summary>
        [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void set_Picture([In, Out, MarshalAs(UnmanagedType.Interface)] ref StdPicture p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StdPicture get_Picture();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        void LoadFromByteStream([In, Out] ref Array B);
        /// <summary>
        /// Omitted flags and sizes arrive as false and zero, which the COM side receives just as if
        /// the caller had passed them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        void LoadIconFromByteStream([In, Out] ref Array B, [In, Optional] bool DefaultSize, [In, Optional] int DesiredWidth, [In, Optional] int DesiredHeight);
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("1B9F9018-DD6C-4A2B-819B-3CE2B0823BF8")]
    public interface _cDataBase
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void ReScanSchemaInfo();
    }

    [ComImport, Guid("681FF5EA-BD1C-450A-B759-B6F8C3B6A145"), TypeLibType((short) 0x10d0)]
    public interface _cDataBases : IEnumerable
    {
        /// <summary>
        /// Each name is a BSTR passed by reference, so the COM side can write back into the
        /// caller's strings; EncrKey may be left out.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        void AttachDataBase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataBaseName, [In, Optional, Out, MarshalAs(UnmanagedType.BStr)] ref string EncrKey);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        void DetachDataBase([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DataBaseName);
        /// <summary>
        /// DispId -4 is the standard COM new-enumerator slot; EnumeratorToEnumVariantMarshaler
        /// wraps the returned IEnumVARIANT as an IEnumerator so foreach works, and new hides the
        /// inherited IEnumerable.GetEnumerator with this COM-backed one.
        /// </summary>
        [DispId(-4), TypeLibFunc((short) 0x40), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("A4C0C164-E42F-402C-9246-D24821014E13")]
    public interface _cElement
    {
        /// <summary>
        /// The callback object is handed over as an interface pointer by reference.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
        void TriggerXMLParsing([In, Out, MarshalAs(UnmanagedType.Interface)] ref _cSimpleSax CallBackObj);
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cElement Clone();
    }

    [ComImport, Guid("7585DE4D-E968-4E73-B422-7B15B8B53DA9"), TypeLibType((short) 0x10d0)]
    public interface _cElements
    {
        /// <summary>
        /// This member uses the enumerator slot but returns a plain VARIANT, and _cElements does
        /// not derive from IEnumerable, so C# foreach cannot use it; the caller must handle the
        /// returned object itself.
        /// </summary>
        [TypeLibFunc((short) 0x240), DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Enumerator([In, Out, Optional] ref int EnumIndex);
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("C58CA281-19B5-4819-9082-EEBD2875D463")]
    public interface _cEventCollection
    {
        /// <summary>
        /// Item must be an IDispatch object and both strings travel as BSTRs by reference;
        /// SourceIID may be omitted, and the bool result comes from the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        bool Add([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Optional, Out, MarshalAs(UnmanagedType.BStr)] ref string SourceIID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void Clear();
        /// <summary>
        /// Key is a VARIANT, so a value of any variant-compatible type can be passed as the key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("21A60825-5B9F-45EE-8FDE-4AC0FFFCA6BA")]
    public interface _cFactory
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cConstructor C();
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cRegFree regfree();
    }

    /// <summary>
    /// DefaultMember together with DispId 0, the standard COM value slot, makes Value the default
    /// property, so late-bound callers that read or assign the field object itself reach get_Value
    /// or set_Value.
    /// </summary>
    [ComImport, DefaultMember("Value"), TypeLibType((short) 0x10d0), Guid("E72C21A5-F0E3-4B8E-B1F1-86515C700214")]
    public interface _cField
    {
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Value();
        [DispId(0), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        void set_Value([In, Out, MarshalAs(UnmanagedType.Struct)] ref object p0);
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("C29C6E50-9E44-4F85-B9EB-561533CBA16A")]
    public interface _cFields : IEnumerable
    {
        /// <summary>
        /// This uses the same enumerator slot and marshaler as _cDataBases, so foreach over
        /// _cFields yields the items the COM enumerator supplies.
        /// </summary>
        [TypeLibFunc((short) 0x40), DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }

    [ComImport, TypeLibType((short) 0x10d0), Guid("A265C0B7-F0B3-4156-B1B4-5E86773BC1ED")]
    public interface _cFormula
    {
        /// <summary>
        /// The result comes back as a VARIANT, so its runtime type is set by the COM side;
        /// FirstError is an optional string by reference into which the COM side can write.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Evaluate([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Expr, [In, Optional, Out, MarshalAs(UnmanagedType.BStr)] ref string FirstError);
        /// <summary>
        /// VValue is a VARIANT by reference, so any variant-compatible value can be stored under
        /// the name VName.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void SetVar([In, Out, MarshalAs(UnmanagedType.BStr)] ref string VName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object VValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void ClearVars();
    }

    [Guid("00E11F32-F191-4300-B0CD-C9F89CDA76B9"), TypeLibType((short) 0x10d0), ComImport]
    public interface _cIndexes : IEnumerable
    {
        [DispId(-4), TypeLibFunc((short) 0x40), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }

    [Guid("E6D9F225-5203-49F2-AD92-ED2F1A62C3FE"), TypeLibType((short) 0x10d0), ComImport]
    public interface _cOOActionApproval
    {
        /// <summary>
        /// ActionID is a VARIANT, so the identifier can be of any variant-compatible type; the bool
        /// answer comes from the COM object.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        bool approveAction([In, Out, MarshalAs(UnmanagedType.Struct)] ref object ActionID);
    }

    [ComImport, Guid("914A8F0E-4253-44D0-89F9-2AEA8651DA9E"), TypeLibType((short) 0x10d0)]
    public interface _cOOEmbed
    {
        [DispId(0x6003000B), MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In] int hWnd);
        /// <summary>
        /// Callers that omit the argument get DocType.sWriter through the declared default value.
        /// </summary>
        [DispId(0x6003000D), MethodImpl(MethodImplOptions.InternalCall)]
        void LoadNewDocument([In] DocType DocumentType = DocType.sWriter);
        /// <summary>
        /// Path is passed by value as a BSTR, unlike the ref strings elsewhere, and an omitted
        /// ReadOnly arrives as false.
        /// </summary>
        [DispId(0x6003000E), MethodImpl(MethodImplOptions.InternalCall)]
        void LoadDocument([In, MarshalAs(UnmanagedType.BStr)] string Path, [In, Optional] bool ReadOnly);
        /// <summary>
        /// With no MarshalAs on the return, the default SAFEARRAY-to-Array mapping applies.
        /// </summary>
        [DispId(0x6003000F), MethodImpl(MethodImplOptions.InternalCall)]
        Array GetToolbarDefs();
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowBar([In, MarshalAs(UnmanagedType.BStr)] string ElementString, [In] bool Visible);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsBarVisible([In, MarshalAs(UnmanagedType.BStr)] string ElementString);
        /// <summary>
        /// Both inputs are VARIANTs by reference, and the result is an IDispatch pointer returned
        /// as a plain object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object MakePropertyValue([In, Out, MarshalAs(UnmanagedType.Struct)] ref object sName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string OOPath([In, MarshalAs(UnmanagedType.BStr)] string Path);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030017)]
        void AdjustDimensions([In] int WidthPixels, [In] int HeightPixels);
        /// <summary>
        /// Path is a BSTR by reference, and the two sizes are plain integers passed by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030018)]
        void InsertGraphicObject([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Path, [In] int WidthHimetric, [In] int HeightHimetric);
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        void ChangeSelectedGraphicObject([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Path);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001A)]
        DocType GetDocumentType();
    }

    [ComImport, Guid("DE82D18A-BADE-4666-8080-36C8B805E3A5"), TypeLibType((short) 0x10d0)]
    public interface _cOOEventListener
    {
        /// <summary>
        /// Source arrives by value as an IDispatch pointer, so the listener sees the object that
        /// raised the event only through late binding.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void notifyEvent([In, MarshalAs(UnmanagedType.IDispatch)] object Source);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        void disposing();
    }
}
