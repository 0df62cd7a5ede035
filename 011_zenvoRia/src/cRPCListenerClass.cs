/*
 * Declares a creatable COM class whose four members are InternalCall externs, forwarded by the
 * runtime to the registered object identified by the Guid; unlike the connection and recordset
 * classes, it declares no event source interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia {
    [Guid("B2803AAE-1655-4A9F-8D93-28BEE71313DE")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class cRPCListenerClass : _cRPCListener, cRPCListener {
        /// <summary>
        /// Omitted arguments fall back to the declared defaults: port 0x56ce, which is 22222, a
        /// thread pool size of 8 and authentication off. The string parameters are by reference
        /// with In and Out marshaling, so the callee may rewrite the caller's strings.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010000)]
        public virtual extern bool StartServer([In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string IP, [In][Optional][DefaultParameterValue(0x56ce)] int Port, [In][Optional][DefaultParameterValue(8)] int ThreadPoolSize, [In][Optional] bool ForceAuthentication, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)][DefaultParameterValue("default")] ref string AdminPassWord, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string AllowedGroup, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string RPCDllsFolder);

        /// <summary>
        /// Every parameter is passed by reference in both directions, so the values come back
        /// through the caller's variables rather than through a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010001)]
        public virtual extern void ReadIniValues([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Host, [In][Out] ref int Port, [In][Out] ref int ThreadPoolSize, [In][Out] ref bool ForceAuthentication, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string AllowedGroup, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string AdminPassWord, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string RPCDllsFolder);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010002)]
        public virtual extern void WriteIniValue([In][Out] ref IniKeys IniKey, [In][MarshalAs(UnmanagedType.BStr)] string NewValue);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60010003)]
        public virtual extern string HostingExeName();
    }
}
