/*
 * Declares a hidden, dual COM interface whose Listen takes a host string and a port and returns an
 * int. The other members take an int hSocket, to count connections, report the peer, send, read or
 * disconnect. Its DispIds differ from the client interface's, so the two are not interchangeable
 * under late binding.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("CC8D39B2-489F-48C2-B140-6A8924D0AAA2"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cTCPServer
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        int ConnectionCount();
        /// <summary>
        /// BufSize is optional and is passed as 0 when left out.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        int Listen([In, MarshalAs(UnmanagedType.BStr)] string Host, [In] int Port, [In, Optional] int BufSize);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPeerHostIPAndPort([In] int hSocket);
        /// <summary>
        /// The data location travels as a 32-bit int, so the marshaler pins and copies nothing. The
        /// caller must supply the value the COM object expects.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        bool SendData([In] int hSocket, [In] int pData, [In] int BytesToSend);
        /// <summary>
        /// If PeekData or SrcByteOffs is left out, C# passes false and 0.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        int GetData([In] int hSocket, [In] int pDst, [In] int DstBytes, [Optional, In] bool PeekData, [In, Optional] int SrcByteOffs);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void Disconnect([In] int hSocket);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6003000A), MethodImpl(MethodImplOptions.InternalCall)]
        string GetIP([In, MarshalAs(UnmanagedType.BStr)] string sHostName);
    }
}
