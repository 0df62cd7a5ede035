/*
 * Wraps a creatable COM object that raises events through __cOOEmbed, which managed code
 * subscribes to via __cOOEmbed_Event. Init receives hWnd as a 32-bit int, and the document,
 * toolbar, sizing and graphic calls all go to the same COM instance. Most string parameters here
 * are input-only BSTRs rather than the by-reference strings used elsewhere, so the COM side cannot
 * change the caller's string.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("zenvoRia.__cOOEmbed\0\0")]
    [Guid("35F88462-0426-4D4E-A6DD-F5081C8A3F6D")]
    [TypeLibType((short)2)]
    [ComImport]
    public class cOOEmbedClass : _cOOEmbed, cOOEmbed, __cOOEmbed_Event
    {
        // Methods
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Init([In] int hWnd);
        /// <summary>
        /// When DocumentType is omitted, DefaultParameterValue supplies DocType.sWriter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809357)]
        public virtual extern void LoadNewDocument([In, Optional, DefaultParameterValue(DocType.sWriter)] DocType DocumentType);
        /// <summary>
        /// An omitted ReadOnly arrives as false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809358)]
        public virtual extern void LoadDocument([In, MarshalAs(UnmanagedType.BStr)] string Path, [In, Optional] bool ReadOnly);
        /// <summary>
        /// Returns a SAFEARRAY typed only as Array, so its element type and bounds must be checked
        /// at run time.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern Array GetToolbarDefs();
        /// <summary>
        /// ShowBar and IsBarVisible take the same ElementString parameter, so the string used to
        /// show or hide a bar is the one to query with.
        /// </summary>
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ShowBar([In, MarshalAs(UnmanagedType.BStr)] string ElementString, [In] bool Visible);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809361)]
        public virtual extern bool IsBarVisible([In, MarshalAs(UnmanagedType.BStr)] string ElementString);
        /// <summary>
        /// Both arguments are VARIANTs by reference, and the result is an IDispatch pointer, so it
        /// can only be used late-bound or cast to a known interface.
        /// </summary>
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object MakePropertyValue([In, Out, MarshalAs(UnmanagedType.Struct)] ref object sName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value);
        /// <summary>
        /// Takes and returns a BSTR by value, so the input string is left as it was.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string OOPath([In, MarshalAs(UnmanagedType.BStr)] string Path);
        /// <summary>
        /// By the parameter names, sizes here are in pixels while InsertGraphicObject takes
        /// Himetric values, so passing one kind of value where the other is expected sends the
        /// wrong magnitude.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809367)]
        public virtual extern void AdjustDimensions([In] int WidthPixels, [In] int HeightPixels);
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void InsertGraphicObject([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Path, [In] int WidthHimetric, [In] int HeightHimetric);
        /// <summary>
        /// Path goes by reference here, unlike the input-only Path of LoadDocument.
        /// </summary>
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ChangeSelectedGraphicObject([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Path);
        /// <summary>
        /// Returns the same DocType enum that LoadNewDocument accepts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809370)]
        public virtual extern DocType GetDocumentType();
    }
}
