/*
 * Declares two COM-imported classes made entirely of extern InternalCall stubs, so each call is
 * forwarded by the runtime to a native COM object rather than run in managed code. Creating either
 * class with new activates the COM class named by its Guid attribute. Each method is tied to a
 * dispatch ID for callers that go through IDispatch. cDCClass exposes drawing, text, color and
 * path calls, and cDDBClass exposes sizing, blitting, picture and byte-stream loading calls;
 * handles and colors travel between them as plain int values.
 */
namespace zenvoRia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid makes new cDCClass() create the native object for that class ID,
    /// and ClassInterfaceType.None means no class interface is generated, so callers reach the
    /// members only through _cDC and cDC.
    /// </summary>
    [Guid("89B089B7-98F9-4E39-B921-49F424BD5453")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class cDCClass : _cDC, cDC
    {
        /// <summary>
        /// Each member is an extern InternalCall declaration with no managed body, and the runtime
        /// routes the call through the implemented COM interface. A change to a DispId or a
        /// parameter list must match the native type library, or calls reach the wrong member or
        /// fail.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        public virtual extern int hDC();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void SelectDIB([In] int hDIB);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void DeSelectDIB();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern void SetPen([In] int Color = -1, [In] int Width = 1);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern void SetBrush([In] int Color = -1);
        /// <summary>
        /// Name is marshaled as a BSTR in both directions, so the callee can replace the caller's
        /// string variable. Omitted Bold, Italic and Underline arrive as false, and an omitted
        /// Color arrives as -1 through DefaultParameterValue.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        public virtual extern int SetFont([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name, [In] float Size, [In, Optional] bool Bold, [In, Optional] bool Italic, [In, DefaultParameterValue(-1), Optional] int Color, [In, Optional] bool Underline);
        /// <summary>
        /// Omitted offsets are passed as 0 and ROp defaults to vbSrcCopy; for example BltTo(dst,
        /// 100, 50) sends xDst, yDst, xSrc and ySrc as 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        public virtual extern void BltTo([In] int DstDC, [In] int dx, [In] int dy, [In, Optional] int xDst, [In, Optional] int yDst, [In, Optional] int xSrc, [In, Optional] int ySrc, [In] VBRUN.RasterOpConstants ROp = VBRUN.RasterOpConstants.vbSrcCopy);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern void BltFrom([In] int SrcDC, [In] int dx, [In] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional] int xDst, [In, Optional] int yDst, [In] VBRUN.RasterOpConstants ROp = VBRUN.RasterOpConstants.vbSrcCopy);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        public virtual extern void DrawLine([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In, Optional] int Color);
        /// <summary>
        /// dx and dy are ref object marshaled as VARIANTs, so the measured values come back boxed
        /// and must be converted before use.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        public virtual extern void TextExtent([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object dx, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object dy);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000a)]
        public virtual extern void TextOut([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Txt, [In] int x, [In] int y);
        /// <summary>
        /// Left, Top, Right and Bottom are VARIANTs passed by reference, so the callee can write
        /// values back into them; the trailing flags, CalcOnly among them, arrive as false when
        /// omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000b)]
        public virtual extern void DrawText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Txt, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Left, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Top, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Right, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Bottom, [In, Optional] VBRUN.AlignmentConstants Alignment, [In, Optional] bool VCenter, [In, Optional] bool WordWrap, [In, Optional] bool HasAccelerators, [In, Optional] bool CalcOnly, [In, Optional] bool Ellipsis);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000c)]
        public virtual extern void DrawGradient([In] int Color, [In] int ToColor, [In] int x, [In] int y, [In] int dx, [In] int dy, [In, Optional] bool Vertically, [In, Optional] int CornerWidth, [In, Optional] int CornerHeight);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000d)]
        public virtual extern void RoundRect([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In] int X3, [In] int Y3);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000e)]
        public virtual extern void Rectangle([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000f)]
        public virtual extern void FillRect([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030010)]
        public virtual extern void SetPixel([In] int x, [In] int y, [In] int Color);
        /// <summary>
        /// Color goes in by value while R, G and B are received as boxed VARIANTs, so a caller
        /// reads them as object and converts them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030011)]
        public virtual extern void ColorSplit([In] int Color, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object R, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object G, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object B);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030012)]
        public virtual extern void CheckColor([In, Out] ref int Color);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030013)]
        public virtual extern int PercentColor([In] int Color, [In] float Factor);
        /// <summary>
        /// Unlike DrawText it takes the box as four ints and returns an int; SingleLine and
        /// Alignment are optional yet passed by reference, so the callee may change the caller's
        /// values.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030014)]
        public virtual extern int DrawTextFast([In] int x, [In] int y, [In] int dx, [In] int dy, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In, Out, Optional] ref bool SingleLine, [In, Out, Optional] ref VBRUN.AlignmentConstants Alignment, [In, Optional] int InnerSpace, [In, Optional] bool VCenter);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001b)]
        public virtual extern void Ellipse([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        /// <summary>
        /// SaveDC returns an int and RestoreDC takes an int index; both are forwarded unchanged, so
        /// any meaning of the value is defined by the native object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001c)]
        public virtual extern int SaveDC();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001d)]
        public virtual extern void RestoreDC([In] int SavedDCIndex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001e)]
        public virtual extern void SetTextColor([In] int Color);
        /// <summary>
        /// The path calls are separate stubs and the class holds no fields, so any required call
        /// order between them is enforced only inside the native object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001f)]
        public virtual extern void BeginPath();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030020)]
        public virtual extern void EndPath();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030021)]
        public virtual extern void StrokeAndFillPath();
        /// <summary>
        /// Mode is a zenvoRia.ClipPath enum passed by reference, so it crosses as a pointer to its
        /// integer value and can be changed by the callee.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030022)]
        public virtual extern void SelectClipPath([In, Out] ref zenvoRia.ClipPath Mode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030023)]
        public virtual extern void ResetClipPath();
    }

    /// <summary>
    /// Activated the same way as cDCClass but with its own class ID; its dispatch IDs reuse numbers
    /// also used in cDC, which is allowed because dispatch IDs are scoped to each interface.
    /// </summary>
    [Guid("88CE024C-3EFC-4F02-B39E-A9D2F730EC58")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class cDDBClass : _cDDB, cDDB 
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern int hDDB();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern int dx();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern int dy();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        public virtual extern void Resize([In] int dx, [In] int dy);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        public virtual extern void ColorSplit([In] int Color, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object R, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object G, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object B);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern void CheckColor([In, Out] ref int Color);
        /// <summary>
        /// ROp defaults to vbSrcCopy when omitted, and every coordinate is required here, unlike
        /// BltTo.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        public virtual extern void NonAlphaBltToTmp([In] int SrcDC, [In] int x, [In] int y, [In] int dx, [In] int dy, [In] VBRUN.RasterOpConstants ROp = VBRUN.RasterOpConstants.vbSrcCopy);
        /// <summary>
        /// AlphaPercent is a plain int forwarded as given, and omitted xSrc and ySrc arrive as 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        public virtual extern void AlphaBltFromTmp([In] int DstDC, [In] int x, [In] int y, [In] int dx, [In] int dy, [In] int AlphaPercent, [In, Optional] int xSrc, [In, Optional] int ySrc);
        /// <summary>
        /// Only hDC is required: every omitted int arrives as 0, HalfTone and KeepAspectRatio as
        /// false, and ROp as vbSrcCopy, so DrawTo(h) sends zeros for all positions and sizes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000a)]
        public virtual extern void DrawTo([In] int hDC, [In, Optional] int x, [In, Optional] int y, [In, Optional] int dx, [In, Optional] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional] int dxSrc, [In, Optional] int dySrc, [In, Optional, DefaultParameterValue(VBRUN.RasterOpConstants.vbSrcCopy)] VBRUN.RasterOpConstants ROp, [In, Optional] bool HalfTone, [In, Optional] bool KeepAspectRatio);
        
        /// <summary>
        /// get_Picture and set_Picture share DispId 0x68030001 and carry SpecialName, so they are
        /// the get and put accessors of one Picture member; the getter marshals its result as a COM
        /// interface pointer typed as stdole.StdPicture.
        /// </summary>
        [DispId(0x68030001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern stdole.StdPicture get_Picture();

        /// <summary>
        /// The picture is passed by reference as an interface pointer, so the callee may replace
        /// the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0x68030001)]
        public virtual extern void set_Picture([In, Out, MarshalAs(UnmanagedType.Interface)] ref stdole.StdPicture p0);

        /// <summary>
        /// B is passed by reference as a System.Array, so the callee receives the array and may
        /// hand back a different one in the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000c)]
        public virtual extern void LoadFromByteStream([In, Out] ref System.Array B);
    }
}
