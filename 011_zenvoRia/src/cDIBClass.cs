/*
 * Declares a managed wrapper for a COM class, created by the COM runtime from the Guid below.
 * Every member is an extern stub with no managed body, so each call goes through interop to the
 * COM object and all behavior lives there. Values cross that boundary as the marshaling attributes
 * say: ints, SAFEARRAYs, VARIANTs and interface pointers. Late-bound callers reach each member by
 * the dispatch ID shown. Several methods take a ref Array, so the COM side can read, fill or
 * replace the SAFEARRAY held in the caller's variable.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using stdole;
using VBRUN;

namespace zenvoRia
{
    /// <summary>
    /// TypeLibType 2 is the FCanCreate flag, which lets managed code create an instance with new.
    /// ClassInterfaceType.None means no extra class interface is generated, so callers go through
    /// _cDIB or cDIB.
    /// </summary>
    [TypeLibType((short)2)]
    [Guid("7222A459-CE04-4A09-A086-0994AFD957C1")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class cDIBClass : _cDIB, cDIB
    {
        // Methods
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int hDIB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809347)]
        public virtual extern int pDIB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809348)]
        public virtual extern int dx();
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int dy();
        /// <summary>
        /// B is a SAFEARRAY passed by reference in both directions, so the COM side can put a
        /// different array into the caller's variable. ReleaseArray takes the same kind of
        /// reference.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool BindToArray([In, Out] ref Array B);
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ReleaseArray([In, Out] ref Array B);
        /// <summary>
        /// The parameter is optional with no default value, so a C# caller that omits it passes 0.
        /// Any special meaning of 0 belongs to the COM implementation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809352)]
        public virtual extern int RowBytes([In, Optional] int dx);
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Resize([In] int dx, [In] int dy);
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Fill([In] int Color);
        /// <summary>
        /// The method returns void, so its only channel back to the caller is the three ref
        /// VARIANTs R, G and B. Pass object variables and read them after the call.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ColorSplit([In] int Color, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object R, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object G, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object B);
        /// <summary>
        /// Color goes by reference in both directions, so the COM side can overwrite the caller's
        /// int in place.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CheckColor([In, Out] ref int Color);
        /// <summary>
        /// Only hDC is required. From C#, omitted ints arrive as 0 and omitted bools as false,
        /// while an omitted ROp arrives as vbSrcCopy through its DefaultParameterValue. For
        /// example, DrawTo(h) and DrawTo(h, 0, 0) send identical arguments.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void DrawTo([In] int hDC, [In, Optional] int x, [In, Optional] int y, [In, Optional] int dx, [In, Optional] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional] int dxSrc, [In, Optional] int dySrc, [In, Optional, DefaultParameterValue(RasterOpConstants.vbSrcCopy)] RasterOpConstants ROp, [In, Optional] bool HalfTone, [In, Optional] bool KeepAspectRatio);
        /// <summary>
        /// DstDIB is an interface pointer passed by reference, so the caller's variable may be
        /// replaced by whatever object the COM side writes back. AlphaPercent is required, and the
        /// placement arguments arrive as 0 when omitted.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AlphaBltTo([In, MarshalAs(UnmanagedType.Interface), Out] ref cDIB DstDIB, [In] int AlphaPercent, [In, Optional] int x, [In, Optional] int y, [In, Optional] int dx, [In, Optional] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc);
        /// <summary>
        /// Takes a source SAFEARRAY by reference instead of an object, with the same AlphaPercent
        /// and placement arguments as AlphaBltTo.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public virtual extern void AlphaBltFrom([In, Out] ref Array ArrSrc, [In] int AlphaPercent, [In, Optional] int x, [In, Optional] int y, [In, Optional] int dx, [In, Optional] int dy, [In, Optional] int xSrc, [In, Optional] int ySrc);
        /// <summary>
        /// The array goes in and out by reference, so the COM side can size or replace it in the
        /// caller's variable. Omitted region arguments arrive as 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809360)]
        public virtual extern void CopyToByteArray([In, Out] ref Array B, [In, Optional] int xSrc, [In, Optional] int ySrc, [In, Optional] int dx, [In, Optional] int dy);
        /// <summary>
        /// Uses the same by-reference array convention as CopyToByteArray. Omitted size arguments
        /// arrive as 0.
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CopyFromByteArray([In, Out] ref Array B, [In, Optional] int dx, [In, Optional] int dy);
        /// <summary>
        /// The result is marshaled as an interface pointer and wrapped as a COM reference, not as a
        /// managed copy.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809362)]
        public virtual extern cDIB GetQuarterDIB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809363)]
        public virtual extern void Sharpen();

        // Properties
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void set_Picture([In, MarshalAs(UnmanagedType.Interface), Out] ref StdPicture p0);
        /// <summary>
        /// Shares its dispatch ID with set_Picture, so late-bound callers see a single Picture
        /// property. SpecialName marks both methods as accessors, and the setter takes its
        /// StdPicture by reference.
        /// </summary>
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern StdPicture get_Picture();

        // Various
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void LoadFromByteStream([In, Out] ref Array B);
        /// <summary>
        /// Takes the same by-reference byte array as LoadFromByteStream plus three optional
        /// arguments. When omitted, these arrive as false, 0 and 0.
        /// </summary>
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void LoadIconFromByteStream([In, Out] ref Array B, [In, Optional] bool DefaultSize, [In, Optional] int DesiredWidth, [In, Optional] int DesiredHeight);
    }
}
