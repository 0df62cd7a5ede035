/*
 * Managed wrapper for a creatable COM class that raises events through the __cUDP source
 * interface; the runtime forwards each method to the COM object. Bind takes an IP string and a
 * port. Data moves through raw memory addresses, passed as 32-bit ints together with byte counts.
 */
namespace zenvoRia
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("zenvoRia.__cUDP\0\0"), Guid("5ED5DFF5-5D2A-42F1-A17A-4B179DDA8EBD"), ClassInterface(ClassInterfaceType.None)]
    public class cUDPClass : cUDP, _cUDP, __cUDP_Event
    {
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Bind([MarshalAs(UnmanagedType.BStr), In] string IP, [In] int Port);
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SendNullDataGram();
        /// <summary>
        /// pData is a raw address held in an int, so the caller must keep the buffer fixed in
        /// memory for the whole call.
        /// </summary>
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool SendData([In] int pData, [In] int BytesToSend);
        /// <summary>
        /// pDst and DstBytes give the destination buffer by address and size. PeekData and
        /// SrcByteOffs are optional, and the int result comes straight from the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010007)]
        public virtual extern int GetData([In] int pDst, [In] int DstBytes, [Optional, In] bool PeekData, [Optional, In] int SrcByteOffs);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010008)]
        public virtual extern string GetIP([MarshalAs(UnmanagedType.BStr), In] string sHostName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010009)]
        public virtual extern void Cleanup();
        [DispId(0x6001000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CancelSend();
    }
}
