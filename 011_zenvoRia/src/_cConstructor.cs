/*
 * Declares the COM-imported interface through which managed code asks a single COM object to build
 * and return configured helper objects. These cover RPC listeners and connections, crypto and
 * formula helpers, database connections, recordsets and converters, keyed collections, XML DOM and
 * SAX parsing, device contexts and bitmaps, reports, TCP and UDP endpoints, event collections,
 * document embedding and timers. Each method is an InternalCall stub, and the runtime forwards it
 * to the COM object as a BSTR, VARIANT_BOOL, 32-bit int or VARIANT call that returns an interface
 * pointer. Because the interface is ComImport, C# callers may leave out ref and Optional
 * arguments, and any omitted argument takes its DefaultParameterValue where one is given.
 */
using System;
using System.Threading;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
#pragma warning disable CS0108, CS1591 // Suppress: member hides inherited member; xml comment is missing

namespace zenvoRia
{
	/// <summary>
	/// Calls reach the COM object through its vtable, in declaration order, and through IDispatch
	/// by DispId. Reordering, inserting or removing members, or changing a DispId or the Guid,
	/// breaks those calls.
	/// </summary>
	[TypeLibType((System.Int16)4304)]
	[Guid("7960DFA4-69ED-47B1-9CF4-BE5D8B6A2398")]
	[ComImport]
	public interface _cConstructor
	{
		#region Methoden, die per Metadaten diesem COM Objekt hinzugefügt wurden.

		
		/// <summary>
		/// Host, Port, ThreadPoolSize, ForceAuthentication, AdminPassWord, AllowedGroup and
		/// RPCDllsFolder are In, Out by ref, so the COM side may write values back into the
		/// caller's variables. If omitted, Port becomes 22222 and ThreadPoolSize becomes 8, and
		/// ReadIniValues and StartServer pass false.
		/// </summary>
		[DispId(1610809344)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cRPCListener RPCListener([In, Out, Optional, MarshalAs(UnmanagedType.BStr)]ref string Host, [Optional, In, Out, MarshalAs(UnmanagedType.I4), DefaultParameterValue(22222)]ref int Port, [Optional, In, Out, MarshalAs(UnmanagedType.I4), DefaultParameterValue(8)]ref int ThreadPoolSize, [MarshalAs(UnmanagedType.VariantBool), Optional, In, Out]ref bool ForceAuthentication, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string AdminPassWord, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string AllowedGroup, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string RPCDllsFolder, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool ReadIniValues, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool StartServer);

		
		/// <summary>
		/// Unlike in RPCListener, Port is passed in only, by value, but it has the same default of
		/// 22222. KeepAlive defaults to true and ServerAuthentication to false, and UserName and
		/// PassWord may be written back.
		/// </summary>
		[DispId(1610809345)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cRPCConnection RPCConnection([In, Out, Optional, MarshalAs(UnmanagedType.BStr)]ref string Host, [Optional, MarshalAs(UnmanagedType.I4), In, DefaultParameterValue(22222)]int Port, [Optional, MarshalAs(UnmanagedType.VariantBool), In, DefaultParameterValue(true)]bool KeepAlive, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool ServerAuthentication, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string UserName, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string PassWord);

		
		[DispId(1610809346)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cCrypt Crypt();

		
		[DispId(1610809347)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cFormula Formula();

		
		/// <summary>
		/// An omitted OpenMode passes the enum's zero value. EnableNestedTransactions uses a C#
		/// default of true, which callers see the same way as a DefaultParameterValue.
		/// </summary>
		[DispId(1610809348)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cConnection Connection([In, Out, Optional, MarshalAs(UnmanagedType.BStr)]ref string DBFileName, [Optional, In]DBConnectionOpenMode OpenMode, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string EncrKey, [MarshalAs(UnmanagedType.VariantBool), In]bool EnableNestedTransactions = true);

		
		/// <summary>
		/// ActiveConnection is a by-ref cConnection, such as one returned by Connection. Content is
		/// marshalled as a VARIANT and arrives as Missing when omitted.
		/// </summary>
		[DispId(1610809349)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cRecordset Recordset([In, Out, Optional, MarshalAs(UnmanagedType.Interface)]ref cConnection ActiveConnection, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object Content);

		
		[DispId(1610809350)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cConverter Converter([Optional, In]bool CaseInSensitiveTextColumns_ConformToJet);

		
		[DispId(1610809351)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cStringCompare StringCompare();

		
		/// <summary>
		/// StringCompareMode defaults to BinaryCompare here but to TextCompare in Collection, so
		/// the two containers compare keys differently when built with defaults. UniqueKeys
		/// defaults to true in both.
		/// </summary>
		[DispId(1610809352)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cSortedDictionary SortedDictionary([Optional, In, Out, DefaultParameterValue(StringCompareModeEnum.BinaryCompare)]ref StringCompareModeEnum StringCompareMode, [MarshalAs(UnmanagedType.VariantBool), In]bool UniqueKeys = true);

		
		[DispId(1610809353)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cCollection Collection([Optional, MarshalAs(UnmanagedType.VariantBool), In, DefaultParameterValue(true)]bool CompatibleToVBCollection, [Optional, In, Out, DefaultParameterValue(StringCompareModeEnum.TextCompare)]ref StringCompareModeEnum StringCompareMode, [Optional, MarshalAs(UnmanagedType.VariantBool), In, DefaultParameterValue(true)]bool UniqueKeys, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object Content);

		
		[DispId(1610809354)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cSimpleDOM SimpleDOM([Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string XMLSource, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool FirstParamIsFileName);

		
		[DispId(1610809355)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		_cSimpleSax SimpleSax();

		
		[DispId(1610809356)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cCodePageMapping CodePageMapping();

		
		/// <summary>
		/// DIB and DDB are optional by-ref pointers of the types that the DIB and DDB methods
		/// return, so either, both or neither may be given.
		/// </summary>
		[DispId(1610809357)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cDC DC([Optional, In, Out, MarshalAs(UnmanagedType.Interface)]ref cDIB DIB, [Optional, In, Out, MarshalAs(UnmanagedType.Interface)]ref cDDB DDB);

		
		/// <summary>
		/// The parameters offer a size of dx by dy, a StdPicture, or picture or icon bytes as
		/// VARIANTs. The int and bool parameters have no defaults, so omitted ones pass 0 or false.
		/// </summary>
		[DispId(1610809358)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cDIB DIB([Optional, MarshalAs(UnmanagedType.I4), In]int dx, [Optional, MarshalAs(UnmanagedType.I4), In]int dy, [Optional, In, Out, MarshalAs(UnmanagedType.Interface)]ref stdole.StdPicture Picture, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object PictureBytes, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object IconBytes, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool UseIconDefaultSize, [Optional, MarshalAs(UnmanagedType.I4), In]int DesiredIconSize);

		
		[DispId(1610809359)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cDDB DDB([Optional, MarshalAs(UnmanagedType.I4), In]int dx, [Optional, MarshalAs(UnmanagedType.I4), In]int dy, [Optional, In, Out, MarshalAs(UnmanagedType.Interface)]ref stdole.StdPicture Picture, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object PictureBytes);

		
		/// <summary>
		/// Defaults are a scale factor of 1.0 and a page of 210 by 297 user units, given as plain
		/// C# default values rather than Optional attributes.
		/// </summary>
		[DispId(1610809360)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cReportDocument ReportDocument([In]double MMScaleFactor = 1.0, [In]double PageWidthInUserUnits = 210.0, [In]double PageHeightInUserUnits = 297.0);

		
		[DispId(1610809361)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cReportPage ReportPage([Optional, MarshalAs(UnmanagedType.VariantBool), In]bool InitDrawMode, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool Landscape);

		
		[DispId(1610809362)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cTCPClient TCPClient();

		
		/// <summary>
		/// BufferSize defaults to 65536 and MaxConnections to 1024. Port has no default, so
		/// omitting it passes 0.
		/// </summary>
		[DispId(1610809363)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cTCPServer TCPServer([Optional, MarshalAs(UnmanagedType.VariantBool), In]bool StartListening, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string Host, [Optional, MarshalAs(UnmanagedType.I4), In]int Port, [MarshalAs(UnmanagedType.I4), In]int BufferSize = 65536, [MarshalAs(UnmanagedType.I4), In]int MaxConnections = 1024);

		
		[DispId(1610809364)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cUDP UDP();

		
		[DispId(1610809365)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cEventCollection EventCollection();

		
		[DispId(1610809366)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cOOEmbed OOEmbed([Optional, MarshalAs(UnmanagedType.I4), In]int HostingContainerhWnd, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)]ref string DocFileName, [In]DocType NewDocumentType = DocType.sWriter);

		
		/// <summary>
		/// Interval and Enabled have no defaults, so omitting them passes 0 and false, while Tag
		/// travels as an In, Out VARIANT.
		/// </summary>
		[DispId(1610809367)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		cTimer Timer([Optional, MarshalAs(UnmanagedType.I4), In]int Interval, [Optional, MarshalAs(UnmanagedType.VariantBool), In]bool Enabled, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)]ref object Tag);
		#endregion
	}
}
