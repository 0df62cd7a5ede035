/*
 * Declares a COM interface for a UDP endpoint. Bind takes an IP string and a port and returns a
 * bool. SendData and GetData move bytes through caller-supplied memory addresses passed as ints.
 * GetIP maps a host-name string to another string. Cleanup and CancelSend act only on the native
 * object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
	[Guid("C0D7B912-EDF8-40B3-B26C-7FB8677553B0")]
	[TypeLibType(4304)]
	[ComImport]
	public interface _cUDP
	{
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool Bind([In][MarshalAs(UnmanagedType.BStr)] string IP, [In] int Port);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SendNullDataGram();

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool SendData([In] int pData, [In] int BytesToSend);

		/// <summary>
		/// Callers who omit PeekData and SrcByteOffs pass false and 0.
		/// </summary>
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetData([In] int pDst, [In] int DstBytes, [In][Optional] bool PeekData, [In][Optional] int SrcByteOffs);

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetIP([In][MarshalAs(UnmanagedType.BStr)] string sHostName);

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Cleanup();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void CancelSend();
	}
}
