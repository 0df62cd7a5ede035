/*
 * Declares managed wrappers for three COM classes, a report document, a report page and a select
 * command, so .NET code can create and call them. Each class is a ComImport declaration whose Guid
 * supplies the class id. Each method is a virtual extern marked InternalCall, so it has no managed
 * body and the runtime forwards every call to the COM object through the interfaces the class
 * lists. The document hands out cReportPage objects from GetPage, AddPage and InsertPage, and the
 * select command hands out a cRecordset from Execute. Strings cross as BSTRs and arrays as
 * SAFEARRAYs, and In/Out ref parameters let the COM side write values back into the caller's
 * variables.
 */
namespace zenvoRia
{
    /// <summary>
    /// With ComImport and this Guid, new cReportDocumentClass() asks COM to create the object with
    /// that class id, so the component must be available to COM or construction throws.
    /// ClassInterface value 0 is ClassInterfaceType.None, so no extra class interface is generated
    /// and members are reached through _cReportDocument or cReportDocument. TypeLibType 2 is the
    /// FCanCreate flag.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("C9CCD638-E2D4-492C-AFDA-EED34974D16C")]
    [System.Runtime.InteropServices.TypeLibType((System.Int16)2)]
    [System.Runtime.InteropServices.ClassInterface((System.Int16)0)]
    public class cReportDocumentClass : zenvoRia._cReportDocument, zenvoRia.cReportDocument
    {
        /// <summary>
        /// The three doubles go to the COM object unchanged, and no unit conversion happens on the
        /// managed side. A call with 1.0, 210 and 297 sends exactly those three values.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetScaleAndPageDimensions([System.Runtime.InteropServices.In] double MMScaleFactor, [System.Runtime.InteropServices.In] double PageWidthInUserUnits, [System.Runtime.InteropServices.In] double PageHeightInUserUnits);

        /// <summary>
        /// DocName and AlternativePrinter are In/Out refs, so after the call the caller's variables
        /// hold whatever the COM side left in them. AlternativePrinter is marshaled as an IDispatch
        /// pointer, and a null reference travels as a null pointer. If a C# caller omits
        /// ScaleToPrintableArea, the compiler passes false. The page list is a single BSTR rather
        /// than an array.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void PrintPages([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DocName, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string CommaSeparatedPageNumbers, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object AlternativePrinter, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool ScaleToPrintableArea);

        /// <summary>
        /// Returns the page as a cReportPage interface wrapper. The index is passed as is, with no
        /// managed range check. If the COM side rejects it with a failing HRESULT, the runtime
        /// raises that as a .NET exception such as COMException.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern zenvoRia.cReportPage GetPage([System.Runtime.InteropServices.In] int OneBasedIndex);

        /// <summary>
        /// Returns a cReportPage wrapper, so drawing calls can go straight to it. If a C# caller
        /// omits Landscape, the compiler passes false, the bool default.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809353)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern zenvoRia.cReportPage AddPage([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool Landscape);

        /// <summary>
        /// Returns a page wrapper the same way AddPage does. It takes an index and has no Landscape
        /// parameter, so this signature gives no way to pick an orientation.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern zenvoRia.cReportPage InsertPage([System.Runtime.InteropServices.In] int BeforeOneBasedIndex);

        /// <summary>
        /// Returns nothing, so a rejected index reaches the caller only as an exception from a
        /// failing HRESULT. Page wrappers the caller already holds are not touched by the managed
        /// side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemovePage([System.Runtime.InteropServices.In] int OneBasedIndex);

        /// <summary>
        /// This method and set_Content form a property get/put pair that shares one DispId. No C#
        /// property is declared, so callers use get_Content() and set_Content(ref ...) as plain
        /// methods. The result is a SAFEARRAY converted to System.Array, and its element type and
        /// bounds come from the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern System.Array get_Content();

        /// <summary>
        /// The array goes by ref with In and Out, so the runtime passes it as a SAFEARRAY and may
        /// leave a different array in the caller's variable. Because it is ref, the argument must
        /// be a variable of type System.Array.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Content([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref System.Array p0);

        /// <summary>
        /// Omitting Color passes -1, as declared here, and any other int goes through unchanged.
        /// Key is a ref BSTR, so a string literal cannot be passed directly, and the caller's Key
        /// variable may change after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AddPen([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Key, [System.Runtime.InteropServices.In] double Size, [System.Runtime.InteropServices.In] int Color = -1);

        /// <summary>
        /// Handles Key and Color the same way as AddPen but has no size. Two calls with the same
        /// Key are both forwarded, and the COM object decides how a repeated key is treated.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809359)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AddBrush([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Key, [System.Runtime.InteropServices.In] int Color = -1);

        /// <summary>
        /// FontName is also an In/Out ref BSTR, so both strings must be held in variables. Omitted
        /// optional parameters arrive as their C# defaults. For example, AddFont(ref k, ref f, 10)
        /// sends DotSize 10, Bold, Italic and Underline false, and DegToRotate 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809360)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AddFont([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Key, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FontName, [System.Runtime.InteropServices.In] double DotSize, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool Bold, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool Italic, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double DegToRotate, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool Underline);

        /// <summary>
        /// This is an ordinary COM call with no arguments. It is separate from releasing the
        /// runtime callable wrapper, which happens through Marshal.ReleaseComObject or when the
        /// wrapper is collected.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809362)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Cleanup();
    }

    /// <summary>
    /// Declared like cReportDocumentClass, with ClassInterfaceType.None and the FCanCreate flag.
    /// Its own Guid is the class id used when code writes new cReportPageClass(). Page objects also
    /// reach callers as cReportPage wrappers returned by the document's GetPage, AddPage and
    /// InsertPage.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("7134DA52-C7CA-4643-A8E7-96BA9A61D462")]
    [System.Runtime.InteropServices.ClassInterface((System.Int16)0)]
    [System.Runtime.InteropServices.TypeLibType((System.Int16)2)]
    public class cReportPageClass : zenvoRia._cReportPage, zenvoRia.cReportPage
    {
        /// <summary>
        /// Landscape is an optional In/Out ref bool, so the COM side can write a value back into
        /// the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitDrawMode([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref bool Landscape);

        /// <summary>
        /// Key goes by ref as a BSTR. Omitting TextColor sends -1, the same default that AddPen and
        /// AddBrush declare for Color.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SelectHandle([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Key, [System.Runtime.InteropServices.In] int TextColor = -1);

        /// <summary>
        /// This method and set_EMFContent form a get/put pair on one DispId, matching the
        /// document's Content pair. The data comes back as a System.Array converted from a
        /// SAFEARRAY.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern System.Array get_EMFContent();

        /// <summary>
        /// The array is an In/Out ref, so after the call the caller's variable may point to a
        /// different array.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_EMFContent([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref System.Array p0);

        /// <summary>
        /// All five arguments are 32-bit ints, unlike the double coordinates of the drawing
        /// methods. A caller holding the handle as an IntPtr must convert it with ToInt32, which
        /// throws OverflowException on a 64-bit process when the value is outside the int range.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RenderTo([System.Runtime.InteropServices.In] int DstDC, [System.Runtime.InteropServices.In] int x, [System.Runtime.InteropServices.In] int y, [System.Runtime.InteropServices.In] int dx, [System.Runtime.InteropServices.In] int dy);

        /// <summary>
        /// Coordinates are doubles passed unchanged. Omitted corner sizes are sent as 0, so
        /// DrawRectangle(10, 20, 50, 30) sends x 10, y 20, dx 50 and dy 30 with CornerWidth and
        /// CornerHeight both 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809359)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawRectangle([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double CornerWidth, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double CornerHeight);

        /// <summary>
        /// Uses the same x, y, dx, dy shape as DrawRectangle but has no corner parameters.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809360)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawEllipse([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy);

        /// <summary>
        /// Color is a required plain int here. SelectHandle, by contrast, declares its TextColor
        /// with a -1 default.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809361)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetTextColor([System.Runtime.InteropServices.In] int Color);

        /// <summary>
        /// BeginPath, EndPath, StrokeAndFillPath, SelectClipPath and ResetClipPath share no managed
        /// state. Each is a separate COM call, and nothing on the managed side checks that they are
        /// called in a matching order.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809362)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void BeginPath();

        [System.Runtime.InteropServices.DispId(1610809363)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void EndPath();

        [System.Runtime.InteropServices.DispId(1610809364)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void StrokeAndFillPath();

        /// <summary>
        /// Mode is a ClipPath enum passed by ref, so it must be a variable, and the COM side may
        /// write a different value back into it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809365)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SelectClipPath([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref zenvoRia.ClipPath Mode);

        [System.Runtime.InteropServices.DispId(1610809366)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ResetClipPath();

        /// <summary>
        /// S is an In/Out ref BSTR, so the text must be held in a variable. Omitting Alignment
        /// passes the enum's zero value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809367)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void TextOut([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] VBRUN.AlignmentConstants Alignment);

        /// <summary>
        /// Has the same parameters and marshaling as TextOut under a separate DispId, so the COM
        /// side receives the two calls as different members.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809368)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void TextOutBaseLine([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] VBRUN.AlignmentConstants Alignment);

        /// <summary>
        /// S, SingleLine and Alignment are all In/Out refs, so the COM side may write back to any
        /// of them. Omitting InnerSpace sends 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809369)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawCell([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref bool SingleLine, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref VBRUN.AlignmentConstants Alignment, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double InnerSpace);

        /// <summary>
        /// Its parameter list is identical to DrawCell's. The two differ only in name and DispId,
        /// so any difference in behaviour lives entirely on the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809370)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawText([System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref bool SingleLine, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.Optional] ref VBRUN.AlignmentConstants Alignment, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double InnerSpace);

        /// <summary>
        /// Returns an int computed by the COM side from dx and S. It uses the same dx and S
        /// parameters as DrawText, so the same values can be passed to both.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809372)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int CalcDrawTextRows([System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S);

        /// <summary>
        /// Takes no string, unlike TextWidth, so the value it returns does not depend on any text
        /// passed in this call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809373)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double TextHeight();

        /// <summary>
        /// S goes by ref even though only a double comes back, so a literal has to be copied into a
        /// variable first.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809375)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double TextWidth([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S);

        /// <summary>
        /// Takes two points, x1,y1 and x2,y2, rather than the origin-and-size form that
        /// DrawRectangle and DrawEllipse use.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809378)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawLine([System.Runtime.InteropServices.In] double x1, [System.Runtime.InteropServices.In] double y1, [System.Runtime.InteropServices.In] double x2, [System.Runtime.InteropServices.In] double y2);

        /// <summary>
        /// Adds two required doubles to DrawLine's endpoints, so both ArrowLen1 and ArrowLen2 must
        /// always be supplied.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809379)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawArrowLine([System.Runtime.InteropServices.In] double x1, [System.Runtime.InteropServices.In] double y1, [System.Runtime.InteropServices.In] double x2, [System.Runtime.InteropServices.In] double y2, [System.Runtime.InteropServices.In] double ArrowLen1, [System.Runtime.InteropServices.In] double ArrowLen2);

        /// <summary>
        /// Hdl is a 32-bit int like RenderTo's DstDC, while the placement rectangle uses doubles.
        /// Omitting KeepAspectRatio sends false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809381)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawImage([System.Runtime.InteropServices.In] int Hdl, [System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool KeepAspectRatio);

        /// <summary>
        /// The two colors come first and are required. For example, DrawGradient(c1, c2, 0, 0, 100,
        /// 20) sends CornerWidth 0, CornerHeight 0 and Vertically false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809384)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DrawGradient([System.Runtime.InteropServices.In] int Color, [System.Runtime.InteropServices.In] int ToColor, [System.Runtime.InteropServices.In] double x, [System.Runtime.InteropServices.In] double y, [System.Runtime.InteropServices.In] double dx, [System.Runtime.InteropServices.In] double dy, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double CornerWidth, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] double CornerHeight, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool Vertically);

        /// <summary>
        /// Has the same form as the document's Cleanup but is declared separately, because each
        /// class forwards to its own COM interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809389)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Cleanup();
    }

    /// <summary>
    /// Carries ComImport, ClassInterfaceType.None and its own Guid, but no TypeLibType attribute.
    /// Its members hold no managed fields, so any SQL text and parameter values that are set live
    /// only in the COM object.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface((System.Int16)0)]
    [System.Runtime.InteropServices.Guid("D3C5267F-4569-45C0-8A0E-71261717C8E0")]
    public class cSelectCommandClass : zenvoRia._cSelectCommand, zenvoRia.cSelectCommand
    {
        /// <summary>
        /// Returns the SQL text as a BSTR converted to a .NET string. This method and set_SQL form
        /// one property on a shared DispId, reached only through the explicit get_ and set_ method
        /// names.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_SQL();

        /// <summary>
        /// p0 is an In/Out ref, so the COM side may replace the caller's string variable during the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_SQL([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// CommandKey goes by ref as a BSTR and nothing is returned, so a failure reaches the
        /// caller only as an exception raised from a failing HRESULT.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Save([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string CommandKey);

        /// <summary>
        /// ReplColumnOrTableName, ReplTextBlock and SetText share one signature, an index and a ref
        /// string. They differ only in DispId, so calling the wrong one still compiles and the
        /// difference rests with the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ReplColumnOrTableName([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S);

        [System.Runtime.InteropServices.DispId(1610809352)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ReplTextBlock([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S);

        [System.Runtime.InteropServices.DispId(1610809353)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetText([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string S);

        /// <summary>
        /// B is a ref System.Array passed as a SAFEARRAY. A byte[] must first be stored in a
        /// variable declared as System.Array, because a ref argument must match the parameter type
        /// exactly.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetBlob([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] ref System.Array B);

        /// <summary>
        /// Takes the value directly as an int, whereas SetInt64 routes its value through a VARIANT.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetInt32([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] int Int32);

        /// <summary>
        /// The value travels as a VARIANT because the parameter is an object marshaled as Struct. A
        /// boxed long becomes a 64-bit integer VARIANT, and the ref lets the COM side write back
        /// into the caller's object variable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetInt64([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Out] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Int64);

        [System.Runtime.InteropServices.DispId(1610809357)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetDouble([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] double D);

        /// <summary>
        /// The DateTime is marshaled as an OLE Automation DATE, the COM interop default for
        /// DateTime.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetDate([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] System.DateTime D);

        /// <summary>
        /// SetDate, SetShortDate and SetTime take the same DateTime argument. Which part of it is
        /// used is decided by the COM side, which tells the three apart by DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809359)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetShortDate([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] System.DateTime D);

        [System.Runtime.InteropServices.DispId(1610809360)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetTime([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] System.DateTime D);

        /// <summary>
        /// The bool crosses as a VARIANT_BOOL, the interop default for bool parameters on COM
        /// methods.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809361)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetBoolean([System.Runtime.InteropServices.In] int ParamIdxOneBased, [System.Runtime.InteropServices.In] bool B);

        /// <summary>
        /// Takes only the index and no value argument, so setting a null needs no placeholder value
        /// of any type.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809362)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetNull([System.Runtime.InteropServices.In] int ParamIdxOneBased);

        /// <summary>
        /// Returns the result as a cRecordset interface wrapper. If a C# caller omits ReadOnly, the
        /// compiler passes false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809363)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern zenvoRia.cRecordset Execute([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.Optional] bool ReadOnly);

        /// <summary>
        /// Maps an index to a BSTR name. Going by the OneBasedIdx name, a caller can walk indexes 1
        /// through ParameterCount, for example 1, 2 and 3 when ParameterCount returns 3.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809364)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string IdxToName([System.Runtime.InteropServices.In] int OneBasedIdx);

        /// <summary>
        /// This is a method rather than a property, so each read is a fresh COM call. A loop over
        /// parameters can read it once and reuse the value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809365)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int ParameterCount();
    }
}
