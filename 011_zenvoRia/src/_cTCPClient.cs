/*
 * Declares a hidden, dual COM interface whose Connect takes a host string and a port and returns
 * an int. Most of the other members take that int as hSocket, to send, read, cancel, report an
 * error or disconnect. GetIP takes a host name string. Calls are forwarded by DispId, and the
 * managed side holds no socket state.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("E1209951-FEAD-46B5-9302-118BB3DE4D59"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cTCPClient
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        int SocketCount();
        /// <summary>
        /// If TimeOutSeconds or BufSize is left out, C# passes 0 for each.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        int Connect([In, MarshalAs(UnmanagedType.BStr)] string Host, [In] int Port, [In, Optional] double TimeOutSeconds, [In, Optional] int BufSize);
        /// <summary>
        /// pData is a plain 32-bit int, not an array or pointer type. The marshaler therefore
        /// copies, pins or checks no buffer, and the caller must supply the value the COM side
        /// expects.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        bool SendData([In] int hSocket, [In] int pData, [In] int BytesToSend);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        void CancelSend([In] int hSocket);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        int GetLastError([In] int hSocket);
        /// <summary>
        /// pDst is also a plain int, like pData. PeekData defaults to false and SrcByteOffs to 0
        /// when left out.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        int GetData([In] int hSocket, [In] int pDst, [In] int DstBytes, [In, Optional] bool PeekData, [In, Optional] int SrcByteOffs);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void Disconnect([In] int hSocket);
        [DispId(0x6003000A), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetIP([In, MarshalAs(UnmanagedType.BStr)] string sHostName);
    }
}
