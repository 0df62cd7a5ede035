/*
 * Declares a creatable COM class whose members have no managed bodies: the runtime creates the
 * underlying COM object and forwards every `extern` call to it, converting arguments and results
 * through the `MarshalAs` settings on each parameter. The members group into host start-up and
 * shutdown callbacks, ribbon callbacks keyed by a control id, worksheet and money-format helpers,
 * case and template handling, remote file transfer, and login. Out-values come back either as
 * `bool` results or through `ref` parameters that the COM side may overwrite. Handlers for the
 * `__Connect` source interface attach through the implemented `__Connect_Event` interface.
 */
namespace ESClientOpt11
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// `ComImport` ties this class to the COM class whose identifier is in `Guid`, so constructing
    /// it activates that COM object. `ClassInterface(None)` means no class interface is generated,
    /// so late-bound clients reach members through the implemented interfaces.
    /// </summary>
    [ComImport()]
    [Guid("BC89C417-07FD-44C5-8ED1-7084E0DE0648")]
    [ComSourceInterfaces("ESClientOpt11.__Connect\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class ConnectClass : _Connect, Connect, __Connect_Event
    {
        /// <summary>
        /// `InternalCall` together with `ComImport` routes the call to the COM object. Each
        /// `DispId` must equal the member id the COM server publishes, because late-bound callers
        /// find members by that number. `Application` is sent as an `IDispatch` pointer, so any
        /// dispatch-capable object is accepted.
        /// </summary>
        [DispId(1610809360), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnConnection([In, MarshalAs(UnmanagedType.IDispatch)] object Application);
        [DispId(1610809361), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnDisconnection();
        [DispId(1610809362), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnBeginShutdown();
        /// <summary>
        /// Carries no arguments; whether the logout succeeded comes back only as the `bool` result.
        /// </summary>
        [DispId(1610809363), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool logout();
        [DispId(1610809364), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OnStartupComplete();
        /// <summary>
        /// The id goes over as a `BSTR` and the answer comes back as a `BSTR` converted to a
        /// managed string.
        /// </summary>
        [DispId(1610809365), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCustomUI([In, MarshalAs(UnmanagedType.BStr)] string RibbonID);
        /// <summary>
        /// `ribbon` is passed late-bound as `IDispatch`, so this signature carries no specific
        /// ribbon interface type.
        /// </summary>
        [DispId(1610809366), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void rxIRibbonUI_OnLoad(
            [In, MarshalAs(UnmanagedType.IDispatch)] object ribbon);
        /// <summary>
        /// This member and the getters below take a control id as a `BSTR` and answer with one
        /// value for that control: text here, `bool` in the visibility and enabled checks.
        /// </summary>
        [DispId(1610809367), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string menu_getContent(
            [In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809368), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string getLabel([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        /// <summary>
        /// Only call that acts on a control rather than querying it; it returns nothing.
        /// </summary>
        [DispId(1610809369), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Button_Click([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809370), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getVisible([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809371), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getCustomTabVisible([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809372), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getSecurity([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809373), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getNotCaseBook([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809374), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getPasteVisible([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        [DispId(1610809375), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool getEnabled([In, MarshalAs(UnmanagedType.BStr)] string menuId);
        /// <summary>
        /// Defaults apply when arguments are omitted: `cursor` 1 and `fetchSize` 0. `toTheEnd` is
        /// in/out, so its value after the call reflects what the COM side set. The result is a
        /// `VARIANT` converted to whatever managed type it holds, so callers must check its runtime
        /// type.
        /// </summary>
        [DispId(1610809376), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object readXlsData(
            [In, MarshalAs(UnmanagedType.BStr)] string fileName,
            [In, Optional, DefaultParameterValue((short)1)] short cursor,
            [In, Optional, DefaultParameterValue((short)0)] short fetchSize,
            [In, Optional, DefaultParameterValue(false), Out] ref bool toTheEnd);
        /// <summary>
        /// `rng` is passed by reference as an interface pointer, so the COM side may replace the
        /// range the caller holds. `split` defaults to a comma when omitted.
        /// </summary>
        [DispId(1610809377), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ESF_combine(
            [In, Out, MarshalAs(UnmanagedType.Interface)]ref Microsoft.Office.Interop.Excel.Range rng,
            [In, MarshalAs(UnmanagedType.BStr)] string split = ",");
        /// <summary>
        /// Takes a plain `double`, while the next method takes `Currency`, so the two money
        /// converters accept different numeric ranges and precision.
        /// </summary>
        [DispId(1610809378), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ESF_mnyToCap([In] double mny);
        /// <summary>
        /// `UnmanagedType.Currency` sends the decimal as a 64-bit integer scaled by 10,000. That
        /// allows four fractional digits and roughly ±922 trillion, and values outside that range
        /// cannot be converted.
        /// </summary>
        [DispId(1610809379), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ESF_mnyToUSCap(
            [In, MarshalAs(UnmanagedType.Currency)] decimal mny);
        /// <summary>
        /// `num` is a 16-bit value defaulting to 0 when omitted.
        /// </summary>
        [DispId(1610809380), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ESF_pinyin(
            [In, MarshalAs(UnmanagedType.BStr)] string s,
            [In] short num = 0);
        /// <summary>
        /// All three flags are optional. Calling with no arguments is the same as passing `false`,
        /// `false`, `true`.
        /// </summary>
        [DispId(1610809381), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveCase(
            [In] bool beforeClose = false,
            [In] bool noForm = false,
            [In] bool askfillNext = true);
        [DispId(1610809382), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExecQuery([In, MarshalAs(UnmanagedType.BStr)] string qryList);
        /// <summary>
        /// Omitting `treeName` sends an empty `BSTR` rather than null.
        /// </summary>
        [DispId(1610809383), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PopTree([In, MarshalAs(UnmanagedType.BStr)] string treeName = "");
        [DispId(1610809384), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NewReport(
            [In, MarshalAs(UnmanagedType.BStr)] string Name,
            [In] bool closePre = false);
        /// <summary>
        /// `SrcField` is marshaled as a `VARIANT`, so numbers, strings, dates or COM objects can
        /// all be passed as the source value.
        /// </summary>
        [DispId(1610809385), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddInitData(
            [In, MarshalAs(UnmanagedType.BStr)] string DestFieldName,
            [In, MarshalAs(UnmanagedType.Struct)] object SrcField);
        [DispId(1610809386), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool ExecUpdate([In, MarshalAs(UnmanagedType.BStr)] string URuleNames);
        [DispId(1610809387), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void InsertRow(
            [In] short shIdx,
            [In] int @base,
            [In] int num);
        [DispId(1610809388), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void InsertColumn(
            [In] short shIdx,
            [In] int @base,
            [In] int num);
        /// <summary>
        /// Unlike the insert methods, `num` here is a `short`, so one call removes at most 32,767
        /// rows and an `int` count needs an explicit cast; deleting 40,000 rows takes two calls.
        /// </summary>
        [DispId(1610809389), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DeleteRow(
            [In] short shIdx,
            [In] int @base,
            [In] short num);
        /// <summary>
        /// Same 16-bit limit on `num` as `DeleteRow`.
        /// </summary>
        [DispId(1610809390), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DeleteColumn(
            [In] short shIdx,
            [In] int @base,
            [In] short num);
        [DispId(1610809391), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetLockState();
        /// <summary>
        /// Only `fieldname` is required. `address` and the four coordinates are in/out and default
        /// to -1 when omitted, so a -1 left after the call means the COM side did not overwrite
        /// that value.
        /// </summary>
        [DispId(1610809392), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetFieldAddress(
            [In, MarshalAs(UnmanagedType.BStr)]string fieldname,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string address,
            [In, Out, Optional, DefaultParameterValue(-1)] ref int r1,
            [In, Out, Optional, DefaultParameterValue(-1)] ref int c1,
            [In, Out, Optional, DefaultParameterValue(-1)] ref int r2,
            [In, Out, Optional, DefaultParameterValue(-1)] ref int c2);
        [DispId(1610809393), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetInstallPath();
        /// <summary>
        /// All three strings are optional and passed by reference. The callee can both read them
        /// and write results back, with `errMsg` as the channel for error text.
        /// </summary>
        [DispId(1610809394), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void NFS_OpenDisk(
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string op,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errMsg,
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string remotePath);
        /// <summary>
        /// The upload and download methods share one pattern: the `bool` result gives success, and
        /// the optional `errInfo` reference receives error text from the COM side.
        /// </summary>
        [DispId(1610809395), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NFS_uploadFolder(
            [In, MarshalAs(UnmanagedType.BStr)] string localFolder,
            [In, MarshalAs(UnmanagedType.BStr)] string remoteFolder,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errInfo);
        [DispId(1610809396), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NFS_uploadFile(
            [In, MarshalAs(UnmanagedType.BStr)] string localFile,
            [In, MarshalAs(UnmanagedType.BStr)] string remoteFolder,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errInfo);
        [DispId(1610809397), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NFS_downloadFolder(
            [In, MarshalAs(UnmanagedType.BStr)] string remoteFolder,
            [In, MarshalAs(UnmanagedType.BStr)] string localFolder,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errInfo);
        /// <summary>
        /// `newFileName` is an optional input-only string placed before `errInfo`. When a call
        /// passes `errInfo` without it, the argument must be named.
        /// </summary>
        [DispId(1610809398), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NFS_downloadFile(
            [In, MarshalAs(UnmanagedType.BStr)] string remoteFileSpec,
            [In, MarshalAs(UnmanagedType.BStr)] string localFolder,
            [In, Optional, MarshalAs(UnmanagedType.BStr)] string newFileName,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errInfo);
        [DispId(1610809399), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NFS_createRemoteFolder(
            [In, MarshalAs(UnmanagedType.BStr)] string remoteFolder,
            [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string errInfo);
        /// <summary>
        /// `Done` defaults to `false`.
        /// </summary>
        [DispId(1610809400), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void CellSelected(
            [In, MarshalAs(UnmanagedType.BStr)] string CellAddr,
            [In] bool Done = false);
        /// <summary>
        /// `Data` is a Scripting runtime `Dictionary` passed as an interface pointer, so the COM
        /// side works on the caller's own dictionary object.
        /// </summary>
        [DispId(1610809401), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExportExl(
            [In, MarshalAs(UnmanagedType.BStr)] string fileName,
            [In, MarshalAs(UnmanagedType.Interface)] Scripting.Dictionary Data);
        /// <summary>
        /// `Data` is passed by reference, so after the call the caller's variable may point to a
        /// different dictionary returned by the COM side.
        /// </summary>
        [DispId(1610809402), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ImportData(
            [In, MarshalAs(UnmanagedType.BStr)] string fileName,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref Scripting.Dictionary Data);
        /// <summary>
        /// This and the next two methods take an optional file name that defaults to an empty
        /// string.
        /// </summary>
        [DispId(1610809403), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool ProtectBook([In, MarshalAs(UnmanagedType.BStr)] string fileName = "");
        [DispId(1610809404), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool UnProtectBook([In, MarshalAs(UnmanagedType.BStr)] string fileName = "");
        [DispId(1610809405), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsNotCaseBook([In, MarshalAs(UnmanagedType.BStr)] string fileName = "");
        /// <summary>
        /// All three strings are in/out and default to empty. Values written by the COM side
        /// replace the caller's variables after the call.
        /// </summary>
        [DispId(1610809406), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void newTmp(
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] 
            ref string rtId,
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] 
            ref string sSrtName,
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] 
            ref string fileName);
        [DispId(1610809407), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void openTmp(
            [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")]
            string rtId,
            [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")]
            string RtName);
        /// <summary>
        /// Only `rtId` is required. An omitted `caller` is sent as a dispatch wrapper around null
        /// because of `IDispatchConstant`, and an omitted `bannerId` is -1.
        /// </summary>
        [DispId(1610809408), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void newCase(
            [In, MarshalAs(UnmanagedType.BStr)] string rtId,
            [In, Optional, DefaultParameterValue(false)] bool isCaxForm,
            [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] 
            string rcId,
            [In, MarshalAs(UnmanagedType.IDispatch), Optional, IDispatchConstant] 
            object caller,
            [In, Optional, DefaultParameterValue(-1)] int bannerId);
        [DispId(1610809409), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void openCase(
            [In, MarshalAs(UnmanagedType.BStr)] string rcId,
            [In] bool @readonly,
            [In, Optional, DefaultParameterValue(false)] bool isCaxForm,
            [In, MarshalAs(UnmanagedType.IDispatch), Optional, IDispatchConstant]
            object caller,
            [In, Optional, DefaultParameterValue(-1)] int bannerId);
        /// <summary>
        /// `bannerId` defaults to -1 here as in `newCase` and `openCase`.
        /// </summary>
        [DispId(1610809410), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void dealWi(
            [In, MarshalAs(UnmanagedType.BStr)] string rcId,
            [In, MarshalAs(UnmanagedType.BStr)] string wiId,
            [In, Optional, DefaultParameterValue(-1)] int bannerId);
        [DispId(1610809411), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void openWi(
            [In, MarshalAs(UnmanagedType.BStr)] string rcId,
            [In, MarshalAs(UnmanagedType.BStr)] string wiId);
        /// <summary>
        /// Success is reported only through the `bool` result; `sesId` is sent as a `BSTR`.
        /// </summary>
        [DispId(1610809412), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool outerLogin(
            [In, MarshalAs(UnmanagedType.BStr)] string server,
            [In] int port,
            [In, MarshalAs(UnmanagedType.BStr)] string sesId);
        [DispId(1610809413), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DumpDB();
        [DispId(1610809414), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool CanDoVba([In] bool mustOnCase = true);
        /// <summary>
        /// Returns an interface pointer wrapped as the `ESCore11.ESM` type.
        /// </summary>
        [DispId(1610809415), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ESCore11.ESM getESM();
        /// <summary>
        /// `errDesc` and `errSource` default to empty strings, so an error can be reported with
        /// only its number.
        /// </summary>
        [DispId(1610809416), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool EchoError(
            [In] int errNumber,
            [In, MarshalAs(UnmanagedType.BStr)] string errDesc = "",
            [In, MarshalAs(UnmanagedType.BStr)] string errSource = "");
        /// <summary>
        /// `Rs` and `colLen` are both in/out references. Besides returning an ADODB recordset, the
        /// call may replace the caller's recordset and column-length string.
        /// </summary>
        [DispId(1610809417), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ADODB.Recordset transRs(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCommon._IRecordset Rs,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string colLen,
            [In] bool pure = false);
        /// <summary>
        /// `oCM` is passed by reference, so the COM side can swap the caller's object.
        /// </summary>
        [DispId(1610809418), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void afterLogin(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCBase11.CM oCM);
        /// <summary>
        /// Returns an interface pointer typed as `CMyEvent`.
        /// </summary>
        [DispId(1610809419), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMyEvent getMyEvent();
        /// <summary>
        /// Reports its outcome through the `saveSucceed` reference rather than a return value; read
        /// it after the call returns.
        /// </summary>
        [DispId(1610809420), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void resaveCase(
            [In, MarshalAs(UnmanagedType.BStr)] string rcId,
            [In, Out] ref bool saveSucceed);
        /// <summary>
        /// Both strings are in/out, so the caller's `rcId` and `sheetName` may differ after
        /// printing.
        /// </summary>
        [DispId(1610809421), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrintRep(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string rcId,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sheetName);
        /// <summary>
        /// All three arguments are in/out, including the integer `num`.
        /// </summary>
        [DispId(1610809422), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveAsRep(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string rcId,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string nameType,
            [In, Out] ref int num);
        /// <summary>
        /// `entry` is an `IDispatch` reference the callee may replace, and `supportsIds` defaults
        /// to empty.
        /// </summary>
        [DispId(1610809423), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void setCaxCaller(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object entry,
            [In, MarshalAs(UnmanagedType.BStr)] string supportsIds = "");

        /// <summary>
        /// Member ids resume at 1610809438 after 1610809423, so they are not consecutive. Every id
        /// must stay exactly as declared or dispatch calls will reach the wrong member.
        /// </summary>
        [DispId(1610809438), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool checkBookOpen();
        /// <summary>
        /// Takes the same server, port, database and user as `login` but no password.
        /// </summary>
        [DispId(1610809439), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool checkUserLogin(
            [In, MarshalAs(UnmanagedType.BStr)] string server,
            [In] int port,
            [In, MarshalAs(UnmanagedType.BStr)] string appDb,
            [In, MarshalAs(UnmanagedType.BStr)] string uid);
        /// <summary>
        /// Sheet index, row and column all default to 0 when omitted.
        /// </summary>
        [DispId(1610809440), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddLink(
            [In, MarshalAs(UnmanagedType.BStr)] string path,
            [In, Optional, DefaultParameterValue((short)0)] short sh,
            [In, Optional, DefaultParameterValue(0)] int r,
            [In, Optional, DefaultParameterValue(0)] int c);
        /// <summary>
        /// Same parameter layout and zero defaults as `AddLink`.
        /// </summary>
        [DispId(1610809441), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddPicture(
            [In, MarshalAs(UnmanagedType.BStr)] string path,
            [In, Optional, DefaultParameterValue((short)0)] short sh,
            [In, Optional, DefaultParameterValue(0)] int r,
            [In, Optional, DefaultParameterValue(0)] int c);

        /// <summary>
        /// Unlike `outerLogin`, which takes a session id, this overload takes a database name, user
        /// id and password and reports success as a `bool`.
        /// </summary>
        [DispId(1610809442), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool login(
            [In, MarshalAs(UnmanagedType.BStr)] string server,
            [In] int port,
            [In, MarshalAs(UnmanagedType.BStr)] string appDb,
            [In, MarshalAs(UnmanagedType.BStr)] string uid,
            [In, MarshalAs(UnmanagedType.BStr)] string pwd);
    }
}
