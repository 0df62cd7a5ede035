/*
 * Declares a COM interface for a user-defined function call. Managed code reads the call's
 * arguments through the Get methods, each taking the position ParamIdxOneBased. GetType returns
 * that argument's FieldType, so a caller can pick the matching getter. The SetResult methods pass
 * a value, an error text, a null or a parameter position back to the same native object. The
 * managed side keeps no state; every member forwards to COM.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	/// <summary>
	/// ComImport binds this interface to the native one by this Guid, so the method order and
	/// DispIds must keep matching the native type library.
	/// </summary>
	[Guid("05A59717-BC53-4137-91CE-13E6BCF87B4E")]
	[TypeLibType(4304)]
	[ComImport]
	public interface _cUDFMethods
	{
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		FieldType GetType([In] int ParamIdxOneBased);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetInt32([In] int ParamIdxOneBased);

		/// <summary>
		/// The 64-bit value comes back as a VARIANT boxed in an object rather than a long, so
		/// callers must convert it.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetInt64([In] int ParamIdxOneBased);

		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		double GetDouble([In] int ParamIdxOneBased);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Array GetBlob([In] int ParamIdxOneBased);

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetText([In] int ParamIdxOneBased);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetTextUTF8Ptr([In] int ParamIdxOneBased);

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetUTF8Bytes([In] int ParamIdxOneBased);

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		DateTime GetDateTime([In] int ParamIdxOneBased);

		/// <summary>
		/// The error text is a BSTR passed by ref, so a caller must pass a string variable rather
		/// than a literal.
		/// </summary>
		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultError([In][Out][MarshalAs(UnmanagedType.BStr)] ref string ErrorString);

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultToParam([In] int ParamIdxOneBased);

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultNull();

		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultInt32([In] int Value);

		/// <summary>
		/// The value goes in as a VARIANT by ref, so wrap the 64-bit number in an object variable
		/// first.
		/// </summary>
		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultInt64([In][Out][MarshalAs(UnmanagedType.Struct)] ref object Value);

		[DispId(1610809359)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultDouble([In] double Value);

		[DispId(1610809360)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultText([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Value);

		/// <summary>
		/// The address of the UTF-8 bytes and their length travel as two 32-bit ints.
		/// </summary>
		[DispId(1610809361)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultUTF8Ptr([In] int pUTF8, [In] int nBytes);

		[DispId(1610809362)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultBlob([In][Out] ref Array B);

		[DispId(1610809363)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultBlobPtr([In] int pBlob, [In] int nBytes);

		[DispId(1610809364)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultDate([In] DateTime D);

		[DispId(1610809365)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultShortDate([In] DateTime D);

		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetResultTime([In] DateTime D);
	}
}
