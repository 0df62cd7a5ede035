/*
 * Declares two COM interfaces that managed code uses to call a drawing object and a bitmap object.
 * _cDC covers text, lines, shapes, fills, gradients, blits, saved states, paths and clipping on a
 * device context. _cDDB sizes a bitmap, blits it with or without alpha, and fills it from a
 * picture or a byte array. Being ComImport, neither interface has a managed body, so the runtime
 * routes each call to the COM object through the interface named by the Guid.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the interface ID the runtime asks the COM object for, so it must match the type
    /// library exactly. Members must stay in declaration order because that order fixes each
    /// method's slot, and the DispIds must keep their type library numbers for late-bound calls.
    /// </summary>
    [ComImport, TypeLibType((short) 0x10d0), Guid("93581924-655D-4537-BC4C-11BA2F4C80A5")]
    public interface _cDC
    {
        [DispId(0x60020000)]
        int hDC();
        [DispId(0x60020001)]
        void SelectDIB([In] int hDIB);
        [DispId(0x60020002)]
        void DeSelectDIB();
        [DispId(0x60020003)]
        void SetPen([In, Optional, DefaultParameterValue(-1)] int Color, [In, Optional, DefaultParameterValue(1)] int Width);
        [DispId(0x60020004)]
        void SetBrush([In, Optional, DefaultParameterValue(-1)] int Color);
        [DispId(0x60020005)]
        int SetFont([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name, [In] float Size, [In, Optional] bool Bold, [In, Optional] bool Italic, [In, Optional, DefaultParameterValue(-1)] int Color, [In, Optional] bool Underline);
        [DispId(0x60020006)]
        void BltTo([In] int DstDC, [In] int dx, [In] int dy, [In, Optional] int xDst, [In, Optional] int yDst, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp);
        [DispId(0x60020007)]
        void BltFrom([In] int SrcDC, [In] int dx, [In] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional] int xDst, [In, Optional] int yDst, [In, Optional, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp);
        [DispId(0x60020008)]
        void DrawLine([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In, Optional] int Color);
        [DispId(0x60020009)]
        void TextExtent([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object dx, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object dy);
        [DispId(0x6002000a)]
        void TextOut([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Txt, [In] int x, [In] int y);
        [DispId(0x6002000b)]
        void DrawText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Txt, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Left, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Top, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Right, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Bottom, [In, Optional] VBRUN.AlignmentConstants Alignment, [In, Optional] bool VCenter, [In, Optional] bool WordWrap, [In, Optional] bool HasAccelerators, [In, Optional] bool CalcOnly, [In, Optional] bool Ellipsis);
        [DispId(0x6002000c)]
        void DrawGradient([In] int Color, [In] int ToColor, [In] int x, [In] int y, [In] int dx, [In] int dy, [In, Optional] bool Vertically, [In, Optional] int CornerWidth, [In, Optional] int CornerHeight);
        [DispId(0x6002000d)]
        void RoundRect([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In] int X3, [In] int Y3);
        [DispId(0x6002000e)]
        void Rectangle([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        [DispId(0x6002000f)]
        void FillRect([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        [DispId(0x60020010)]
        void SetPixel([In] int x, [In] int y, [In] int Color);
        [DispId(0x60020011)]
        void ColorSplit([In] int Color, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object R, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object G, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object B);
        [DispId(0x60020012)]
        void CheckColor([In, Out] ref int Color);
        [DispId(0x60020013)]
        int PercentColor([In] int Color, [In] float Factor);
        [DispId(0x60020014)]
        int DrawTextFast([In] int x, [In] int y, [In] int dx, [In] int dy, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, Optional] ref bool SingleLine, [In, Out, Optional] ref VBRUN.AlignmentConstants Alignment, [In, Optional] int InnerSpace, [In, Optional] bool VCenter);
        [DispId(0x6002001b)]
        void Ellipse([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        [DispId(0x6002001c)]
        int SaveDC();
        [DispId(0x6002001d)]
        void RestoreDC([In] int SavedDCIndex);
        [DispId(0x6002001e)]
        void SetTextColor([In] int Color);
        [DispId(0x6002001f)]
        void BeginPath();
        [DispId(0x60020020)]
        void EndPath();
        [DispId(0x60020021)]
        void StrokeAndFillPath();
        /// <summary>
        /// Mode is a by-reference ClipPath value, so the argument must be a variable rather than a
        /// literal.
        /// </summary>
        [DispId(0x60020022)]
        void SelectClipPath([In, Out] ref ClipPath Mode);
        [DispId(0x60020023)]
        void ResetClipPath();
    }

    /// <summary>
    /// The same rules hold as for _cDC: keep this Guid, the member order and the DispIds unchanged.
    /// </summary>
    [ComImport, Guid("5123EB0C-BBAF-4388-B2C9-0F05FE0F629E"), TypeLibType((short) 0x10d0)]
    public interface _cDDB
    {
        [DispId(0x60020002)]
        int hDDB();
        [DispId(0x60020003)]
        int dx();
        [DispId(0x60020004)]
        int dy();
        [DispId(0x60020005)]
        void Resize([In] int dx, [In] int dy);
        [DispId(0x60020006)]
        void ColorSplit([In] int Color, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object R, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object G, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object B);
        [DispId(0x60020007)]
        void CheckColor([In, Out] ref int Color);
        [DispId(0x60020008)]
        void NonAlphaBltToTmp([In] int SrcDC, [In] int x, [In] int y, [In] int dx, [In] int dy, [In, Optional, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp);
        [DispId(0x60020009)]
        void AlphaBltFromTmp([In] int DstDC, [In] int x, [In] int y, [In] int dx, [In] int dy, [In] int AlphaPercent, [In, Optional] int xSrc, [In, Optional] int ySrc);
        /// <summary>
        /// Only hDC is required. Every omitted int passes 0, ROp passes vbSrcCopy and both flags
        /// pass false.
        /// </summary>
        [DispId(0x6002000a)]
        void DrawTo([In] int hDC, [Optional, In] int x, [Optional, In] int y, [Optional, In] int dx, [Optional, In] int dy, [Optional, In] int xSrc, [Optional, In] int ySrc, [Optional, In] int dxSrc, [Optional, In] int dySrc, [Optional, In, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp, [Optional, In] bool HalfTone, [Optional, In] bool KeepAspectRatio);
        /// <summary>
        /// set_Picture and get_Picture share one DispId because they are the put and get halves of
        /// one COM property. p0 travels by reference as an interface pointer.
        /// </summary>
        [DispId(0x68030001)]
        void set_Picture([In, Out, MarshalAs(UnmanagedType.Interface)] ref stdole.StdPicture p0);
        [DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        stdole.StdPicture get_Picture();
        /// <summary>
        /// B is a by-reference System.Array, which default interop marshals as a SAFEARRAY, so the
        /// callee may also replace the caller's array.
        /// </summary>
        [DispId(0x6002000c)]
        void LoadFromByteStream([In, Out] ref Array B);
    }
}
