/*
 * Declares the managed view of an existing dual COM interface, so .NET code can call an object
 * that exposes it, either early-bound through the vtable or late-bound through IDispatch by
 * DispId. The interface holds no state or logic; its contract lies entirely in method order,
 * DispIds, parameter types and the marshaling attributes. Strings cross as BSTR, objects as
 * IDispatch, interface pointers or VARIANTs, and bool in a COM interface defaults to VARIANT_BOOL.
 * The Excel interop, ADODB and Scripting imports supply the Range, Recordset and Dictionary types
 * used in the signatures, and System.Runtime.CompilerServices supplies IDispatchConstant.
 */
using ADODB;
using ESCBase11;
using ESCore11;
using Microsoft.Office.Interop.Excel;
using Scripting;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESClientOpt11
{
	/// <summary>
	/// ComImport with this Guid binds to an interface that is already defined elsewhere, so the
	/// runtime does not generate one. Because the type is FDual, the declaration order here must
	/// match the native vtable slot order exactly; inserting, removing or reordering members would
	/// send early-bound calls to the wrong slot.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("C15FBB14-26DE-476B-AF2F-593599AC5026")]
	public interface _Connect
	{
		/// <summary>
		/// The DispIds are the late-bound contract, so each value must stay paired with its method.
		/// They run consecutively from this one up to the DispId on setCaxCaller, then continue
		/// from a higher value at checkBookOpen.
		/// </summary>
		[DispId(1610809360)]
		void OnConnection([In][MarshalAs(UnmanagedType.IDispatch)] object Application);

		[DispId(1610809361)]
		void OnDisconnection();

		[DispId(1610809362)]
		void OnBeginShutdown();

		/// <summary>
		/// With no MarshalAs, this bool return marshals as a two-byte VARIANT_BOOL, where true is
		/// -1, as do the other bool results and parameters in this interface.
		/// </summary>
		[DispId(1610809363)]
		bool logout();

		[DispId(1610809364)]
		void OnStartupComplete();

		[DispId(1610809365)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCustomUI([In][MarshalAs(UnmanagedType.BStr)] string RibbonID);

		[DispId(1610809366)]
		void rxIRibbonUI_OnLoad([In][MarshalAs(UnmanagedType.IDispatch)] object ribbon);

		[DispId(1610809367)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string menu_getContent([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809368)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string getLabel([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809369)]
		void Button_Click([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809370)]
		bool getVisible([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809371)]
		bool getCustomTabVisible([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809372)]
		bool getSecurity([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809373)]
		bool getNotCaseBook([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809374)]
		bool getPasteVisible([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		[DispId(1610809375)]
		bool getEnabled([In][MarshalAs(UnmanagedType.BStr)] string menuId);

		/// <summary>
		/// The Struct return marshals as a VARIANT, so the result can carry any variant type. A
		/// late-bound caller may omit the last three arguments, which then default to cursor 1,
		/// fetchSize 0 and toTheEnd false. toTheEnd is passed by reference, so the callee can write
		/// a value back to the caller.
		/// </summary>
		[DispId(1610809376)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object readXlsData([In][MarshalAs(UnmanagedType.BStr)] string fileName, [Optional][DefaultParameterValue((short)1)][In] short cursor, [Optional][DefaultParameterValue((short)0)][In] short fetchSize, [Optional][DefaultParameterValue(false)][In][Out] ref bool toTheEnd);

		/// <summary>
		/// The Range is passed by reference as an interface pointer, so the callee can replace the
		/// caller's Range. split defaults to a comma.
		/// </summary>
		[DispId(1610809377)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_combine([In][MarshalAs(UnmanagedType.Interface)][Out] ref Range rng, [In][MarshalAs(UnmanagedType.BStr)] string split = ",");

		/// <summary>
		/// Takes a plain double, unlike ESF_mnyToUSCap, which takes a COM Currency.
		/// </summary>
		[DispId(1610809378)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_mnyToCap([In] double mny);

		/// <summary>
		/// Currency is the COM CY type, a 64-bit integer scaled by 10000. The decimal therefore
		/// keeps at most four fractional digits, and values beyond roughly ±922 trillion cannot be
		/// converted.
		/// </summary>
		[DispId(1610809379)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_mnyToUSCap([In][MarshalAs(UnmanagedType.Currency)] decimal mny);

		[DispId(1610809380)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_pinyin([In][MarshalAs(UnmanagedType.BStr)] string s, [In] short num = 0);

		/// <summary>
		/// Defaults let a caller pass none of the three flags, which then read as beforeClose
		/// false, noForm false and askfillNext true.
		/// </summary>
		[DispId(1610809381)]
		bool SaveCase([In] bool beforeClose = false, [In] bool noForm = false, [In] bool askfillNext = true);

		[DispId(1610809382)]
		void ExecQuery([In][MarshalAs(UnmanagedType.BStr)] string qryList);

		[DispId(1610809383)]
		void PopTree([In][MarshalAs(UnmanagedType.BStr)] string treeName = "");

		[DispId(1610809384)]
		bool NewReport([In][MarshalAs(UnmanagedType.BStr)] string Name, [In] bool closePre = false);

		[DispId(1610809385)]
		void AddInitData([In][MarshalAs(UnmanagedType.BStr)] string DestFieldName, [In][MarshalAs(UnmanagedType.Struct)] object SrcField);

		[DispId(1610809386)]
		bool ExecUpdate([In][MarshalAs(UnmanagedType.BStr)] string URuleNames);

		/// <summary>
		/// Rows and columns to insert are counted with an int, while DeleteRow and DeleteColumn
		/// take a short count. A single delete call can therefore cover at most 32767 rows or
		/// columns.
		/// </summary>
		[DispId(1610809387)]
		void InsertRow([In] short shIdx, [In] int @base, [In] int num);

		[DispId(1610809388)]
		void InsertColumn([In] short shIdx, [In] int @base, [In] int num);

		[DispId(1610809389)]
		void DeleteRow([In] short shIdx, [In] int @base, [In] short num);

		[DispId(1610809390)]
		void DeleteColumn([In] short shIdx, [In] int @base, [In] short num);

		[DispId(1610809391)]
		bool GetLockState();

		/// <summary>
		/// All four coordinates default to -1 and are in/out, so the callee can overwrite them for
		/// the caller. The same holds for the optional address string.
		/// </summary>
		[DispId(1610809392)]
		bool GetFieldAddress([In][MarshalAs(UnmanagedType.BStr)] string fieldname, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string address, [Optional][DefaultParameterValue(-1)][In][Out] ref int r1, [Optional][DefaultParameterValue(-1)][In][Out] ref int c1, [Optional][DefaultParameterValue(-1)][In][Out] ref int r2, [Optional][DefaultParameterValue(-1)][In][Out] ref int c2);

		[DispId(1610809393)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetInstallPath();

		/// <summary>
		/// All three strings are in/out BSTRs, so the callee can overwrite any of them for the
		/// caller. Only remotePath declares a default, an empty string.
		/// </summary>
		[DispId(1610809394)]
		void NFS_OpenDisk([In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string op, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errMsg, [In][MarshalAs(UnmanagedType.BStr)][Optional][DefaultParameterValue("")][Out] ref string remotePath);

		[DispId(1610809395)]
		bool NFS_uploadFolder([In][MarshalAs(UnmanagedType.BStr)] string localFolder, [In][MarshalAs(UnmanagedType.BStr)] string remoteFolder, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errInfo);

		[DispId(1610809396)]
		bool NFS_uploadFile([In][MarshalAs(UnmanagedType.BStr)] string localFile, [In][MarshalAs(UnmanagedType.BStr)] string remoteFolder, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errInfo);

		[DispId(1610809397)]
		bool NFS_downloadFolder([In][MarshalAs(UnmanagedType.BStr)] string remoteFolder, [In][MarshalAs(UnmanagedType.BStr)] string localFolder, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errInfo);

		/// <summary>
		/// newFileName is optional but declares no default value, unlike most optional parameters
		/// in this interface.
		/// </summary>
		[DispId(1610809398)]
		bool NFS_downloadFile([In][MarshalAs(UnmanagedType.BStr)] string remoteFileSpec, [In][MarshalAs(UnmanagedType.BStr)] string localFolder, [In][MarshalAs(UnmanagedType.BStr)][Optional] string newFileName, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errInfo);

		[DispId(1610809399)]
		bool NFS_createRemoteFolder([In][MarshalAs(UnmanagedType.BStr)] string remoteFolder, [In][MarshalAs(UnmanagedType.BStr)][Optional][Out] ref string errInfo);

		[DispId(1610809400)]
		void CellSelected([In][MarshalAs(UnmanagedType.BStr)] string CellAddr, [In] bool Done = false);

		/// <summary>
		/// The Scripting Dictionary is passed by value here, while ImportData passes it by
		/// reference so the callee can replace it.
		/// </summary>
		[DispId(1610809401)]
		void ExportExl([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In][MarshalAs(UnmanagedType.Interface)] Dictionary Data);

		[DispId(1610809402)]
		void ImportData([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In][Out][MarshalAs(UnmanagedType.Interface)] ref Dictionary Data);

		[DispId(1610809403)]
		bool ProtectBook([In][MarshalAs(UnmanagedType.BStr)] string fileName = "");

		[DispId(1610809404)]
		bool UnProtectBook([In][MarshalAs(UnmanagedType.BStr)] string fileName = "");

		[DispId(1610809405)]
		bool IsNotCaseBook([In][MarshalAs(UnmanagedType.BStr)] string fileName = "");

		/// <summary>
		/// Each of the three strings defaults to empty and is in/out, so the callee can overwrite
		/// any of them for the caller.
		/// </summary>
		[DispId(1610809406)]
		void newTmp([Optional][DefaultParameterValue("")][In][Out][MarshalAs(UnmanagedType.BStr)] ref string rtId, [Optional][DefaultParameterValue("")][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSrtName, [Optional][DefaultParameterValue("")][In][Out][MarshalAs(UnmanagedType.BStr)] ref string fileName);

		[DispId(1610809407)]
		void openTmp([In][MarshalAs(UnmanagedType.BStr)] string rtId = "", [In][MarshalAs(UnmanagedType.BStr)] string RtName = "");

		/// <summary>
		/// caller is an optional IDispatch whose default is marked by IDispatchConstant. bannerId
		/// defaults to -1, as it does in openCase and dealWi.
		/// </summary>
		[DispId(1610809408)]
		void newCase([In][MarshalAs(UnmanagedType.BStr)] string rtId, [Optional][DefaultParameterValue(false)][In] bool isCaxForm, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string rcId, [Optional][In][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant] object caller, [In] int bannerId = -1);

		[DispId(1610809409)]
		void openCase([In][MarshalAs(UnmanagedType.BStr)] string rcId, [In] bool @readonly, [Optional][DefaultParameterValue(false)][In] bool isCaxForm, [Optional][In][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant] object caller, [In] int bannerId = -1);

		[DispId(1610809410)]
		void dealWi([In][MarshalAs(UnmanagedType.BStr)] string rcId, [In][MarshalAs(UnmanagedType.BStr)] string wiId, [In] int bannerId = -1);

		[DispId(1610809411)]
		void openWi([In][MarshalAs(UnmanagedType.BStr)] string rcId, [In][MarshalAs(UnmanagedType.BStr)] string wiId);

		[DispId(1610809412)]
		bool outerLogin([In][MarshalAs(UnmanagedType.BStr)] string server, [In] int port, [In][MarshalAs(UnmanagedType.BStr)] string sesId);

		[DispId(1610809413)]
		void DumpDB();

		[DispId(1610809414)]
		bool CanDoVba([In] bool mustOnCase = true);

		/// <summary>
		/// The result is marshaled as an interface pointer rather than a VARIANT, so early-bound
		/// callers receive it typed as ESM.
		/// </summary>
		[DispId(1610809415)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ESM getESM();

		[DispId(1610809416)]
		bool EchoError([In] int errNumber, [In][MarshalAs(UnmanagedType.BStr)] string errDesc = "", [In][MarshalAs(UnmanagedType.BStr)] string errSource = "");

		/// <summary>
		/// Takes a recordset of type ESCommon._IRecordset and returns an ADODB Recordset. The
		/// source recordset and colLen are both in/out references; pure defaults to false.
		/// </summary>
		[DispId(1610809417)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Recordset transRs([In][Out][MarshalAs(UnmanagedType.Interface)] ref ESCommon._IRecordset Rs, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string colLen, [In] bool pure = false);

		/// <summary>
		/// The CM object is passed by reference, so the callee can replace the caller's instance.
		/// </summary>
		[DispId(1610809418)]
		void afterLogin([In][Out][MarshalAs(UnmanagedType.Interface)] ref CM oCM);

		[DispId(1610809419)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CMyEvent getMyEvent();

		[DispId(1610809420)]
		void resaveCase([In][MarshalAs(UnmanagedType.BStr)] string rcId, [In][Out] ref bool saveSucceed);

		[DispId(1610809421)]
		void PrintRep([In][Out][MarshalAs(UnmanagedType.BStr)] ref string rcId, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sheetName);

		[DispId(1610809422)]
		void SaveAsRep([In][Out][MarshalAs(UnmanagedType.BStr)] ref string rcId, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string nameType, [In][Out] ref int num);

		/// <summary>
		/// entry is an in/out IDispatch reference, and supportsIds defaults to an empty string.
		/// </summary>
		[DispId(1610809423)]
		void setCaxCaller([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object entry, [In][MarshalAs(UnmanagedType.BStr)] string supportsIds = "");

		[DispId(1610809438)]
		bool checkBookOpen();

		[DispId(1610809439)]
		bool checkUserLogin([In][MarshalAs(UnmanagedType.BStr)] string server, [In] int port, [In][MarshalAs(UnmanagedType.BStr)] string appDb, [In][MarshalAs(UnmanagedType.BStr)] string uid);

		/// <summary>
		/// sh, r and c all default to 0, as they do in AddPicture. The sheet index is a short,
		/// while row and column are ints.
		/// </summary>
		[DispId(1610809440)]
		void AddLink(
			[In][MarshalAs(UnmanagedType.BStr)] string path,
			[Optional][DefaultParameterValue((short)0)][In] short sh,
			[Optional][DefaultParameterValue(0)][In] int r,
			[Optional][DefaultParameterValue(0)][In] int c);

		[DispId(1610809441)]
		void AddPicture([In][MarshalAs(UnmanagedType.BStr)] string path,
			[Optional][DefaultParameterValue((short)0)][In] short sh,
			[Optional][DefaultParameterValue(0)][In] int r,
			[Optional][DefaultParameterValue(0)][In] int c);

		/// <summary>
		/// This is the only login member that takes pwd. checkUserLogin takes the same first four
		/// values without it, and outerLogin takes a session id in place of appDb, uid and pwd.
		/// </summary>
		[DispId(1610809442)]
		bool login(
			[In][MarshalAs(UnmanagedType.BStr)] string server,
			[In] int port,
			[In][MarshalAs(UnmanagedType.BStr)] string appDb,
			[In][MarshalAs(UnmanagedType.BStr)] string uid,
			[In][MarshalAs(UnmanagedType.BStr)] string pwd);
	}
}
