/*
 * Wraps a registered COM class whose members have no managed body: each is an InternalCall extern,
 * so the runtime forwards the call to the COM object identified by the Guid. The DispId on each
 * member is the dispatch identifier that late-bound callers use, so changing one breaks binding to
 * that member. Events arrive through the source interface named in ComSourceInterfaces, whose
 * string is a null-separated list that ends in a double null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia {
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("zenvoRia.__cRPCConnection\0\0")]
    [Guid("EC581CDE-3B67-400D-857C-12E640DD48DD")]
    [ComImport]
    public class cRPCConnectionClass : _cRPCConnection, cRPCConnection, __cRPCConnection_Event {
        /// <summary>
        /// DllName, ClassName, ProcName and the argument array P are marshaled in both directions,
        /// so the COM side may overwrite the caller's variables as well as return a result, which
        /// comes back as a VARIANT unpacked into object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x60010006)]
        public virtual extern object RPC([In][Out][MarshalAs(UnmanagedType.BStr)] ref string DllName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string ClassName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string ProcName, [In] double TimeOutSeconds, [In][Out] ref object[] P);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUserName();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010009)]
        public virtual extern bool EnsureServerSingletonIsRunning([In][MarshalAs(UnmanagedType.BStr)] string DllName, [In][MarshalAs(UnmanagedType.BStr)] string ClassName, [In][MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000A)]
        public virtual extern bool DestroyServerSingleton([In][MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);

        /// <summary>
        /// Both parameters are optional; when they are omitted from C#, they arrive as false and 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6001000B)]
        public virtual extern cRPCStatusInfo GetServerStatus([In][Optional] bool IncludeClientList, [In][Optional] int NewThreadPoolSize);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000C)]
        public virtual extern void Cancel();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000D)]
        public virtual extern int hSocket();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000E)]
        public virtual extern bool WaitingForRPCResult();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000F)]
        public virtual extern bool WaitingForConnect();

        [DispId(0x60010010)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsConnected();

        /// <summary>
        /// Omitting the timeout passes 3.0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010011)]
        public virtual extern bool Connect([In] [Optional] [DefaultParameterValue(3.0)] double ConnectTimeoutSeconds);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010018)]
        public virtual extern void Disconnect();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010022)]
        public virtual extern bool CreateNewKeyPair();
    }
}
