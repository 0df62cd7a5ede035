/*
 * Declares the COM dual interfaces for building a paged report. _cReportDocument sets the scale
 * and page size, adds, inserts, fetches and removes pages, registers pens, brushes and fonts under
 * string keys, and prints. Each page it returns is a cReportPage, drawn on through _cReportPage
 * with shapes, text, images and gradients. Both interfaces are ComImport, so they bind by GUID to
 * an existing COM class, and member order fixes the vtable slots. Reordering, inserting or
 * removing members would misroute early-bound calls.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBRUN;

namespace zenvoRia
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("76789067-DEEF-409E-8068-D1451EF42BFF")]
    public interface _cReportDocument
    {
        /// <summary>
        /// The page width and height are given in the caller's user units, next to a separate
        /// millimetre scale factor. Page drawing calls likewise take double coordinates.
        /// </summary>
        [DispId(0x60030006)]
        void SetScaleAndPageDimensions([In] double MMScaleFactor, [In] double PageWidthInUserUnits, [In] double PageHeightInUserUnits);

        /// <summary>
        /// DocName is a by-ref BSTR, so callers must pass a string variable and the callee may
        /// write to it. Page selection is one comma-separated string, not an array.
        /// AlternativePrinter is marshalled as an IDispatch reference.
        /// </summary>
        [DispId(0x60030007)]
        void PrintPages([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DocName, [In, Optional, MarshalAs(UnmanagedType.BStr)] string CommaSeparatedPageNumbers, [In, Out, Optional, MarshalAs(UnmanagedType.IDispatch)] ref object AlternativePrinter, [In, Optional] bool ScaleToPrintableArea);

        /// <summary>
        /// Page indices here and in InsertPage and RemovePage are one-based, so the first page is
        /// GetPage(1).
        /// </summary>
        [DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cReportPage GetPage([In] int OneBasedIndex);
        [DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cReportPage AddPage([In, Optional] bool Landscape);
        [DispId(0x6003000A)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cReportPage InsertPage([In] int BeforeOneBasedIndex);
        [DispId(0x6003000B)]
        void RemovePage([In] int OneBasedIndex);

        /// <summary>
        /// get_Content and set_Content share DispId 0x68030000 and form one Content property
        /// holding a SAFEARRAY. The setter takes the array by reference.
        /// </summary>
        [SpecialName, DispId(0x68030000)]
        Array get_Content();
        [SpecialName, DispId(0x68030000)]
        void set_Content([In, Out] ref Array p0);
        /// <summary>
        /// Color is -1 when omitted. Key is a by-ref BSTR, and _cReportPage.SelectHandle takes the
        /// same kind of string key.
        /// </summary>
        [DispId(0x6003000E)]
        void AddPen([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In] double Size, [In] int Color = -1);
        [DispId(0x6003000F)]
        void AddBrush([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In] int Color = -1);
        [DispId(0x60030010)]
        void AddFont([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FontName, [In] double DotSize, [In, Optional] bool Bold, [In, Optional] bool Italic, [In, Optional] double DegToRotate, [In, Optional] bool Underline);
        [DispId(0x60030012)]
        void Cleanup();
    }

    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("CAFC43DD-458E-41C2-AC6A-588B11AA317F")]
    public interface _cReportPage
    {
        /// <summary>
        /// Landscape is an optional by-ref bool, unlike AddPage, which takes it by value.
        /// </summary>
        [DispId(0x6003000B)]
        void InitDrawMode([In, Out, Optional] ref bool Landscape);
        [DispId(0x6003000C)]
        void SelectHandle([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key, [In] int TextColor = -1);

        /// <summary>
        /// get_EMFContent and set_EMFContent share DispId 0x68030000 and form one array-valued
        /// property.
        /// </summary>
        [SpecialName, DispId(0x68030000)]
        Array get_EMFContent();
        [SpecialName, DispId(0x68030000)]
        void set_EMFContent([In, Out] ref Array p0);
        /// <summary>
        /// Unlike the double-valued drawing calls below, RenderTo takes a 32-bit DstDC handle and
        /// integer position and size.
        /// </summary>
        [DispId(0x6003000E)]
        void RenderTo([In] int DstDC, [In] int x, [In] int y, [In] int dx, [In] int dy);
        [DispId(0x6003000F)]
        void DrawRectangle([In] double x, [In] double y, [In] double dx, [In] double dy, [In, Optional] double CornerWidth, [In, Optional] double CornerHeight);
        [DispId(0x60030010)]
        void DrawEllipse([In] double x, [In] double y, [In] double dx, [In] double dy);
        [DispId(0x60030011)]
        void SetTextColor([In] int Color);

        [DispId(0x60030012)]
        void BeginPath();
        [DispId(0x60030013)]
        void EndPath();
        [DispId(0x60030014)]
        void StrokeAndFillPath();
        [DispId(0x60030015)]
        void SelectClipPath([In, Out] ref ClipPath Mode);
        [DispId(0x60030016)]
        void ResetClipPath();

        [DispId(0x60030017)]
        void TextOut([In] double x, [In] double y, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Optional] AlignmentConstants Alignment);
        [DispId(0x60030018)]
        void TextOutBaseLine([In] double x, [In] double y, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Optional] AlignmentConstants Alignment);
        /// <summary>
        /// DrawCell and DrawText have identical parameter lists. SingleLine and Alignment are
        /// optional by-ref arguments, so the callee may write to them.
        /// </summary>
        [DispId(0x60030019)]
        void DrawCell([In] double x, [In] double y, [In] double dx, [In] double dy, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, Optional] ref bool SingleLine, [In, Out, Optional] ref AlignmentConstants Alignment, [In, Optional] double InnerSpace);
        [DispId(0x6003001A)]
        void DrawText([In] double x, [In] double y, [In] double dx, [In] double dy, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, Optional] ref bool SingleLine, [In, Out, Optional] ref AlignmentConstants Alignment, [In, Optional] double InnerSpace);
        /// <summary>
        /// CalcDrawTextRows, TextHeight and TextWidth only return measurements. Only
        /// CalcDrawTextRows takes a width dx.
        /// </summary>
        [DispId(0x6003001C)]
        int CalcDrawTextRows([In] double dx, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);
        [DispId(0x6003001D)]
        double TextHeight();
        [DispId(0x6003001F)]
        double TextWidth([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S);

        [DispId(0x60030022)]
        void DrawLine([In] double x1, [In] double y1, [In] double x2, [In] double y2);
        [DispId(0x60030023)]
        void DrawArrowLine([In] double x1, [In] double y1, [In] double x2, [In] double y2, [In] double ArrowLen1, [In] double ArrowLen2);

        [DispId(0x60030025)]
        void DrawImage([In] int Hdl, [In] double x, [In] double y, [In] double dx, [In] double dy, [In, Optional] bool KeepAspectRatio);

        [DispId(0x60030028)]
        void DrawGradient([In] int Color, [In] int ToColor, [In] double x, [In] double y, [In] double dx, [In] double dy, [In, Optional] double CornerWidth, [In, Optional] double CornerHeight, [In, Optional] bool Vertically);
        [DispId(0x6003002D)]
        void Cleanup();
    }
}
