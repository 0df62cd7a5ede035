/*
 * Declares a COM-imported class whose members are all factory methods. Each extern call is
 * forwarded by the runtime to the COM object, and each returns an interface to another object: an
 * RPC endpoint, database connection, recordset, collection, XML parser, bitmap, device context,
 * report, socket or timer. The class has no fields, so no state is kept on the managed side
 * between calls. Many parameters are optional. Those without a DefaultParameterValue get their
 * type's zero value (0, false or the enum's zero member) when omitted.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using stdole;

    /// <summary>
    /// TypeLibType 2 is the creatable flag. ClassInterface 0 means no class interface is generated,
    /// so members are reached through _cConstructor or cConstructor. ComImport makes new create the
    /// COM object registered under this Guid instead of a managed instance.
    /// </summary>
    [TypeLibType((short) 2), ClassInterface((short) 0), Guid("5B3A5844-504D-4CAF-8A49-E3BBB31409D9"), ComImport]
    public class cConstructorClass : _cConstructor, cConstructor
    {
        /// <summary>
        /// Host, Port, ThreadPoolSize, ForceAuthentication and the three strings are passed by
        /// reference in and out, so the COM side can write values back into the caller's variables.
        /// Port defaults to 0x56ce (22222) and ThreadPoolSize to 8. ReadIniValues and StartServer
        /// are input only and default to false.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cRPCListener RPCListener([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Host, [In, Out, Optional, DefaultParameterValue(0x56ce)] ref int Port, [In, Out, Optional, DefaultParameterValue(8)] ref int ThreadPoolSize, [In, Out, Optional] ref bool ForceAuthentication, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string AdminPassWord, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string AllowedGroup, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string RPCDllsFolder, [In, Optional] bool ReadIniValues, [In, Optional] bool StartServer);
        /// <summary>
        /// Unlike RPCListener, Port is passed by value here, still defaulting to 22222, and
        /// KeepAlive defaults to true. Host, UserName and PassWord go by reference, so changes made
        /// on the COM side reach the caller's strings.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cRPCConnection RPCConnection([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Host, [In, Optional, DefaultParameterValue(0x56ce)] int Port, [In, Optional, DefaultParameterValue(true)] bool KeepAlive, [In, Optional] bool ServerAuthentication, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string UserName, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string PassWord);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cCrypt Crypt();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cFormula Formula();
        /// <summary>
        /// EnableNestedTransactions carries a real default of true, not the false an omitted
        /// optional bool would get. An omitted OpenMode arrives as the enum's zero value.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cConnection Connection([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string DBFileName, [In, Optional] DBConnectionOpenMode OpenMode, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string EncrKey, [In] bool EnableNestedTransactions = true);
        /// <summary>
        /// Both ActiveConnection and Content travel by reference. Content is marshalled as a
        /// VARIANT, so any value held in an object can be supplied.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cRecordset Recordset([In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref cConnection ActiveConnection, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Content);
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cConverter Converter([In, Optional] bool CaseInSensitiveTextColumns_ConformToJet);
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cStringCompare StringCompare();
        /// <summary>
        /// StringCompareMode defaults to BinaryCompare and UniqueKeys to true. Contrast Collection,
        /// whose default mode is TextCompare.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cSortedDictionary SortedDictionary([In, Out, Optional, DefaultParameterValue(StringCompareModeEnum.BinaryCompare)] ref StringCompareModeEnum StringCompareMode, [In] bool UniqueKeys = true);
        /// <summary>
        /// CompatibleToVBCollection and UniqueKeys default to true and the compare mode to
        /// TextCompare. Content is a by-reference VARIANT, as in Recordset.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cCollection Collection([In, Optional, DefaultParameterValue(true)] bool CompatibleToVBCollection, [In, Out, Optional, DefaultParameterValue(StringCompareModeEnum.TextCompare)] ref StringCompareModeEnum StringCompareMode, [In, Optional, DefaultParameterValue(true)] bool UniqueKeys, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Content);
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cSimpleDOM SimpleDOM([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string XMLSource, [In, Optional] bool FirstParamIsFileName);
        /// <summary>
        /// Unlike the other factories, this returns the underscore-prefixed interface _cSimpleSax.
        /// </summary>
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern _cSimpleSax SimpleSax();
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cCodePageMapping CodePageMapping();
        /// <summary>
        /// Both bitmap arguments are optional and passed by reference, so the COM side may replace
        /// the caller's references.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cDC DC([In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref cDIB DIB, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref cDDB DDB);
        /// <summary>
        /// When omitted, dx, dy and DesiredIconSize arrive as 0 and UseIconDefaultSize as false.
        /// Picture is a by-reference StdPicture, and PictureBytes and IconBytes are by-reference
        /// VARIANTs.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cDIB DIB([In, Optional] int dx, [In, Optional] int dy, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref StdPicture Picture, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object PictureBytes, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object IconBytes, [In, Optional] bool UseIconDefaultSize, [In, Optional] int DesiredIconSize);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cDDB DDB([In, Optional] int dx, [In, Optional] int dy, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref StdPicture Picture, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object PictureBytes);
        /// <summary>
        /// The defaults of 1.0, 210.0 and 297.0 are real defaults, so they are what the COM side
        /// receives when the caller leaves them out.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cReportDocument ReportDocument([In] double MMScaleFactor = 1.0, [In] double PageWidthInUserUnits = 210.0, [In] double PageHeightInUserUnits = 297.0);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cReportPage ReportPage([In, Optional] bool InitDrawMode, [In, Optional] bool Landscape);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cTCPClient TCPClient();
        /// <summary>
        /// BufferSize defaults to 0x10000 (65536) and MaxConnections to 0x400 (1024). Omitted
        /// StartListening and Port arrive as false and 0.
        /// </summary>
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cTCPServer TCPServer([In, Optional] bool StartListening, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string Host, [In, Optional] int Port, [In] int BufferSize = 0x10000, [In] int MaxConnections = 0x400);
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cUDP UDP();
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cEventCollection EventCollection();
        /// <summary>
        /// HostingContainerhWnd is declared as a 32-bit int, so a window handle passed here must
        /// fit that width. NewDocumentType defaults to DocType.sWriter.
        /// </summary>
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cOOEmbed OOEmbed([In, Optional] int HostingContainerhWnd, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string DocFileName, [In] DocType NewDocumentType = DocType.sWriter);
        /// <summary>
        /// Interval defaults to 0 and Enabled to false when omitted. Tag is passed as a
        /// by-reference VARIANT.
        /// </summary>
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern cTimer Timer([In, Optional] int Interval, [In, Optional] bool Enabled, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Tag);
    }
}
