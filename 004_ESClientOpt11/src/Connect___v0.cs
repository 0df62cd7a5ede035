/*
 * Declares a hidden COM interface whose members have no managed bodies: each call is routed by the
 * runtime to an external COM object. The members cover the Office add-in lifecycle callbacks
 * (connection, disconnection, begin shutdown, startup complete), Office ribbon callbacks keyed by
 * a control id, worksheet helpers over Excel ranges and sheet indexes, file transfer calls that
 * report failure through a by-reference string, and case, report and session calls. Callers cast a
 * COM object to this interface and invoke members directly. The marshalling attributes fix how
 * each argument crosses the boundary, and optional parameters carry their defaults into the call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using ADODB;
using Microsoft.Office.Interop.Excel;
using ESCore11;
using ESCommon;
using ESCBase11;
using Scripting;

namespace ESClientOpt11
{
	/// <summary>
	/// ComImport with this Guid makes a cast to the interface query the COM object for that
	/// identifier, and a mismatch surfaces as InvalidCastException. For early-bound calls, the
	/// order of members fixes the vtable slots, so reordering, inserting or removing members breaks
	/// calls even when names and dispatch IDs stay the same. FHidden only keeps the type out of
	/// object browsers.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("38BF1BAE-8BEA-4C29-8AD8-48C75F773EF2")]
	public interface Connect___v0
	{
		/// <summary>
		/// The host application arrives marshalled as IDispatch, so managed code sees it as a plain
		/// object and needs a cast or late binding to use it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		void OnConnection([MarshalAs(UnmanagedType.IDispatch), In] object Application);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809361)]
		void OnDisconnection();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		void OnBeginShutdown();

		/// <summary>
		/// On a COM interface, bool results and parameters marshal as VARIANT_BOOL by default,
		/// where true is -1 rather than 1. This holds for every bool member below.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		bool logout();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809364)]
		void OnStartupComplete();

		/// <summary>
		/// This follows the Office ribbon extensibility shape: the ribbon identifier goes in as a
		/// BSTR and the ribbon markup comes back as a BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809365)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCustomUI([MarshalAs(UnmanagedType.BStr), In] string RibbonID);

		/// <summary>
		/// The ribbon object is received as IDispatch and reaches managed code untyped.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809366)]
		void rxIRibbonUI_OnLoad([MarshalAs(UnmanagedType.IDispatch), In] object ribbon);

		/// <summary>
		/// This callback and each one through getEnabled take the control identifier as a BSTR, so
		/// a single method can serve many controls by branching on that id.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809367)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string menu_getContent([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809368)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string getLabel([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809369)]
		void Button_Click([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809370)]
		bool getVisible([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809371)]
		bool getCustomTabVisible([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809372)]
		bool getSecurity([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809373)]
		bool getNotCaseBook([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809374)]
		bool getPasteVisible([MarshalAs(UnmanagedType.BStr), In] string menuId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809375)]
		bool getEnabled([MarshalAs(UnmanagedType.BStr), In] string menuId);

		/// <summary>
		/// The result is marshalled as a VARIANT, so it can carry an array or any other Variant
		/// subtype. An omitted cursor becomes 1 and an omitted fetchSize becomes 0. toTheEnd goes
		/// in and out by reference, so the callee can set it and the caller reads the new value
		/// after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809376)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object readXlsData([MarshalAs(UnmanagedType.BStr), In] string fileName, [DefaultParameterValue((short)1), Optional, In] short cursor, [DefaultParameterValue((short)0), Optional, In] short fetchSize, [DefaultParameterValue(false), Optional, In, Out] ref bool toTheEnd);

		/// <summary>
		/// The Range travels by reference as an interface pointer, so the callee may hand back a
		/// different Range in rng. The separator is a comma unless the caller passes another.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809377)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_combine([MarshalAs(UnmanagedType.Interface), In, Out] ref Range rng, [MarshalAs(UnmanagedType.BStr), In] string split = ",");

		/// <summary>
		/// The amount goes as a plain double here, unlike the Currency marshalling in
		/// ESF_mnyToUSCap.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809378)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_mnyToCap([In] double mny);

		/// <summary>
		/// decimal is marshalled as COM CURRENCY, a 64-bit integer scaled by 10,000. Only four
		/// decimal places cross, so 12.34567 cannot reach the callee exactly, and values beyond
		/// about ±922 trillion do not fit.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809379)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_mnyToUSCap([MarshalAs(UnmanagedType.Currency), In] decimal mny);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809380)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string ESF_pinyin([MarshalAs(UnmanagedType.BStr), In] string s, [In] short num = 0);

		/// <summary>
		/// When omitted, beforeClose and noForm default to false and askfillNext defaults to true.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809381)]
		bool SaveCase([In] bool beforeClose = false, [In] bool noForm = false, [In] bool askfillNext = true);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809382)]
		void ExecQuery([MarshalAs(UnmanagedType.BStr), In] string qryList);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809383)]
		void PopTree([MarshalAs(UnmanagedType.BStr), In] string treeName = "");

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809384)]
		bool NewReport([MarshalAs(UnmanagedType.BStr), In] string Name, [In] bool closePre = false);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809385)]
		void AddInitData([MarshalAs(UnmanagedType.BStr), In] string DestFieldName, [MarshalAs(UnmanagedType.Struct), In] object SrcField);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809386)]
		bool ExecUpdate([MarshalAs(UnmanagedType.BStr), In] string URuleNames);

		/// <summary>
		/// A row count is an int here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809387)]
		void InsertRow([In] short shIdx, [In] int @base, [In] int num);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809388)]
		void InsertColumn([In] short shIdx, [In] int @base, [In] int num);

		/// <summary>
		/// The count is a short, unlike InsertRow's int, so one call can name at most 32,767 rows.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809389)]
		void DeleteRow([In] short shIdx, [In] int @base, [In] short num);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809390)]
		void DeleteColumn([In] short shIdx, [In] int @base, [In] short num);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809391)]
		bool GetLockState();

		/// <summary>
		/// The address and the four coordinates are optional in/out references. Omitted coordinates
		/// go in as -1, and whatever the callee writes comes back through the same references.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809392)]
		bool GetFieldAddress([MarshalAs(UnmanagedType.BStr), In] string fieldname, [MarshalAs(UnmanagedType.BStr), In, Optional, Out] ref string address, [DefaultParameterValue(-1), Optional, In, Out] ref int r1, [DefaultParameterValue(-1), Optional, In, Out] ref int c1, [DefaultParameterValue(-1), Optional, In, Out] ref int r2, [DefaultParameterValue(-1), Optional, In, Out] ref int c2);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809393)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetInstallPath();

		/// <summary>
		/// All three strings are in/out. An omitted remotePath goes in as an empty string, and op
		/// and errMsg can carry text back to the caller.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809394)]
		void NFS_OpenDisk([MarshalAs(UnmanagedType.BStr), In, Optional, Out] ref string op, [MarshalAs(UnmanagedType.BStr), In, Optional, Out] ref string errMsg, [DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr), Optional, In, Out] ref string remotePath);

		/// <summary>
		/// The bool result comes with errInfo, an optional in/out string the callee can fill so the
		/// caller can read it after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809395)]
		bool NFS_uploadFolder([MarshalAs(UnmanagedType.BStr), In] string localFolder, [MarshalAs(UnmanagedType.BStr), In] string remoteFolder, [MarshalAs(UnmanagedType.BStr), In, Out, Optional] ref string errInfo);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809396)]
		bool NFS_uploadFile([MarshalAs(UnmanagedType.BStr), In] string localFile, [MarshalAs(UnmanagedType.BStr), In] string remoteFolder, [MarshalAs(UnmanagedType.BStr), In, Out, Optional] ref string errInfo);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809397)]
		bool NFS_downloadFolder([MarshalAs(UnmanagedType.BStr), In] string remoteFolder, [MarshalAs(UnmanagedType.BStr), In] string localFolder, [MarshalAs(UnmanagedType.BStr), In, Out, Optional] ref string errInfo);

		/// <summary>
		/// newFileName is in-only and optional, while errInfo returns text the same way as in the
		/// other transfer calls.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809398)]
		bool NFS_downloadFile([MarshalAs(UnmanagedType.BStr), In] string remoteFileSpec, [MarshalAs(UnmanagedType.BStr), In] string localFolder, [MarshalAs(UnmanagedType.BStr), In, Optional] string newFileName, [MarshalAs(UnmanagedType.BStr), In, Optional, Out] ref string errInfo);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809399)]
		bool NFS_createRemoteFolder([MarshalAs(UnmanagedType.BStr), In] string remoteFolder, [MarshalAs(UnmanagedType.BStr), In, Out, Optional] ref string errInfo);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809400)]
		void CellSelected([MarshalAs(UnmanagedType.BStr), In] string CellAddr, [In] bool Done = false);

		/// <summary>
		/// The Scripting Dictionary is passed as an interface pointer in one direction.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809401)]
		void ExportExl([MarshalAs(UnmanagedType.BStr), In] string fileName, [MarshalAs(UnmanagedType.Interface), In] Dictionary Data);

		/// <summary>
		/// The Dictionary goes by reference, so the callee can replace the caller's instance and
		/// not just fill it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809402)]
		void ImportData([MarshalAs(UnmanagedType.BStr), In] string fileName, [MarshalAs(UnmanagedType.Interface), In, Out] ref Dictionary Data);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809403)]
		bool ProtectBook([MarshalAs(UnmanagedType.BStr), In] string fileName = "");

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809404)]
		bool UnProtectBook([MarshalAs(UnmanagedType.BStr), In] string fileName = "");

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809405)]
		bool IsNotCaseBook([MarshalAs(UnmanagedType.BStr), In] string fileName = "");

		/// <summary>
		/// All three strings are optional in/out references that default to empty, so values the
		/// callee sets come back to the caller.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809406)]
		void newTmp([MarshalAs(UnmanagedType.BStr), In, Out, Optional, DefaultParameterValue("")] ref string rtId, [MarshalAs(UnmanagedType.BStr), In, Out, Optional, DefaultParameterValue("")] ref string sSrtName, [MarshalAs(UnmanagedType.BStr), In, Out, Optional, DefaultParameterValue("")] ref string fileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809407)]
		void openTmp([MarshalAs(UnmanagedType.BStr), In] string rtId = "", [MarshalAs(UnmanagedType.BStr), In] string RtName = "");

		/// <summary>
		/// When caller is omitted, IDispatchConstant makes the compiler pass a null dispatch
		/// wrapper. bannerId defaults to -1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809408)]
		void newCase([MarshalAs(UnmanagedType.BStr), In] string rtId, [DefaultParameterValue(false), Optional, In] bool isCaxForm, [DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr), Optional, In] string rcId, [MarshalAs(UnmanagedType.IDispatch), Optional, IDispatchConstant, In] object caller, [In] int bannerId = -1);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809409)]
		void openCase([MarshalAs(UnmanagedType.BStr), In] string rcId, [In] bool @readonly, [DefaultParameterValue(false), Optional, In] bool isCaxForm, [MarshalAs(UnmanagedType.IDispatch), Optional, IDispatchConstant, In] object caller, [In] int bannerId = -1);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809410)]
		void dealWi([MarshalAs(UnmanagedType.BStr), In] string rcId, [MarshalAs(UnmanagedType.BStr), In] string wiId, [In] int bannerId = -1);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809411)]
		void openWi([MarshalAs(UnmanagedType.BStr), In] string rcId, [MarshalAs(UnmanagedType.BStr), In] string wiId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809412)]
		bool outerLogin([MarshalAs(UnmanagedType.BStr), In] string server, [In] int port, [MarshalAs(UnmanagedType.BStr), In] string sesId);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809413)]
		void DumpDB();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809414)]
		bool CanDoVba([In] bool mustOnCase = true);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809415)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ESM getESM();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809416)]
		bool EchoError([In] int errNumber, [MarshalAs(UnmanagedType.BStr), In] string errDesc = "", [MarshalAs(UnmanagedType.BStr), In] string errSource = "");

		/// <summary>
		/// The recordset and colLen both go by reference, so the callee may replace them. A
		/// separate Recordset is also returned. pure defaults to false.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809417)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Recordset transRs([MarshalAs(UnmanagedType.Interface), In, Out] ref _IRecordset Rs, [MarshalAs(UnmanagedType.BStr), In, Out] ref string colLen, [In] bool pure = false);

		/// <summary>
		/// oCM is passed by reference as an interface pointer, so the callee may swap the caller's
		/// object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809418)]
		void afterLogin([MarshalAs(UnmanagedType.Interface), In, Out] ref CM oCM);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809419)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CMyEvent getMyEvent();

		/// <summary>
		/// The outcome comes back through the saveSucceed reference rather than a return value, so
		/// callers must read it after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809420)]
		void resaveCase([MarshalAs(UnmanagedType.BStr), In] string rcId, [In, Out] ref bool saveSucceed);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809421)]
		void PrintRep([MarshalAs(UnmanagedType.BStr), In, Out] ref string rcId, [MarshalAs(UnmanagedType.BStr), In, Out] ref string sheetName);

		/// <summary>
		/// num goes in and out by reference, as do both strings.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809422)]
		void SaveAsRep([MarshalAs(UnmanagedType.BStr), In, Out] ref string rcId, [MarshalAs(UnmanagedType.BStr), In, Out] ref string nameType, [In, Out] ref int num);

		/// <summary>
		/// entry is an in/out IDispatch reference. supportsIds defaults to an empty string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809423)]
		void setCaxCaller([MarshalAs(UnmanagedType.IDispatch), In, Out] ref object entry, [MarshalAs(UnmanagedType.BStr), In] string supportsIds = "");

		/// <summary>
		/// Late-bound IDispatch callers find members by these dispatch IDs, so each value must
		/// equal the id in the COM object's type library.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809438)]
		bool checkBookOpen();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809439)]
		bool checkUserLogin([MarshalAs(UnmanagedType.BStr), In] string server, [In] int port, [MarshalAs(UnmanagedType.BStr), In] string appDb, [MarshalAs(UnmanagedType.BStr), In] string uid);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809440)]
		void AddLink([MarshalAs(UnmanagedType.BStr), In] string path, [In] short sh = 0, [In] int r = 0, [In] int c = 0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809441)]
		void AddPicture([MarshalAs(UnmanagedType.BStr), In] string path, [In] short sh = 0, [In] int r = 0, [In] int c = 0);

		/// <summary>
		/// This takes five positional arguments. The port is an int, and the other four values are
		/// BSTRs passed in one direction.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809442)]
		bool login([MarshalAs(UnmanagedType.BStr), In] string server, [In] int port, [MarshalAs(UnmanagedType.BStr), In] string appDb, [MarshalAs(UnmanagedType.BStr), In] string uid, [MarshalAs(UnmanagedType.BStr), In] string pwd);
	}
}
