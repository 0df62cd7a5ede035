/*
 * Declares the COM dual interface for managing server singletons. It covers one global
 * initialisation call, starting or destroying a singleton identified by a thread-key string, and a
 * status report returned as a BSTR. Start and destroy report success as bool.
 */
using System;
using System.Runtime.InteropServices;

namespace zenvoRia
{
    [ComImport]
    [Guid("E51CD2BF-E407-4BB2-A4EE-70299FCD7151")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cServerCommands
    {
        [DispId(0x60030000)]
        void InitGlobalSingleton();

        /// <summary>
        /// DllName and ClassName are by-ref BSTRs, so callers pass string variables.
        /// SingletonThreadKey goes by value and is the same key DestroyServerSingleton takes.
        /// </summary>
        [DispId(0x60030001)]
        bool EnsureServerSingletonIsRunning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DllName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ClassName, [In, MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);
        [DispId(0x60030002)]
        bool DestroyServerSingleton([In, MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);

        /// <summary>
        /// pStatusInfo is a plain int, and the status query also carries a new thread-pool size.
        /// </summary>
        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetServerStatus([In] bool IncludeClientList, [In] int NewThreadPoolSize, [In] int pStatusInfo);
    }
}
