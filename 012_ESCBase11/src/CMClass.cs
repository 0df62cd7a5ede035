/*
 * Wraps a COM coclass so managed code can create it and call its members. Every method is an
 * extern stub with no managed body: the runtime creates the COM object from the CLSID in the Guid
 * attribute and forwards each call to the COM member with the matching DispId. Strings cross as
 * BSTRs, interface-typed parameters as COM interface pointers, and object values marked Struct as
 * VARIANTs. Parameters passed by ref are in/out, so results often come back through them rather
 * than through the return value. The class declares no fields, so any state shared between calls
 * lives in the COM object.
 */
namespace ESCBase11
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport makes `new CMClass()` create the COM object through the CLSID below.
    /// ClassInterfaceType.None means no class interface is generated, so members are reached
    /// through the implemented interfaces or this class. FCanCreate marks the coclass as creatable.
    /// The ComSourceInterfaces string is a null-separated list of source interface names ending in
    /// an extra null. It names one event source, which the implemented event interface lets managed
    /// handlers attach to.
    /// </summary>
    [ComImport]
    [Guid("075E272E-B30F-4962-A800-269452254727")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("ESCBase11.__CM\x0000\x0000")]
    public class CMClass : _CM, CM, __CM_Event
    {
        /// <summary>
        /// InternalCall with extern means the runtime supplies the body and dispatches to the COM
        /// implementation. Virtual lets the same member satisfy the implemented interface slots.
        /// The handle crosses as a 32-bit int by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void SetHwndMain([In] int handle);

        /// <summary>
        /// The interface pointer is passed by reference, so the COM side can replace it. After the
        /// call the caller's variable may refer to a different object than the one passed in.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void SetEm([In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCore11.ESM em);

        /// <summary>
        /// The four leading structs and flags are in/out: callers pass initialized variables and
        /// read the updated values after the call. Parameters with DefaultParameterValue can be
        /// omitted and then send false or 0. The trailing noAuth defaults to false through an
        /// ordinary C# default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void login([In, Out] ref bool endProc, [In, Out] ref ESCommon.CESType_LoginState loginSt, [In, Out] ref ESCommon.CESType_ConnState connSt, [In, Out] ref ESSa11.CESType_UserOption uo, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref ESSa11.ESUser u, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref ESSa11.ESHome homeObj, [In, Optional, MarshalAs(UnmanagedType.BStr)] string workDir, [In, Optional, DefaultParameterValue(false)] bool logined, [In, Optional, DefaultParameterValue(false)] bool bModal, [In, Optional, DefaultParameterValue(false)] bool withPara, [In, Optional, MarshalAs(UnmanagedType.BStr)] string server, [In, Optional, DefaultParameterValue(0)] int port, [In, Optional, MarshalAs(UnmanagedType.BStr)] string appDb, [In, Optional, MarshalAs(UnmanagedType.BStr)] string uid, [In, Optional, MarshalAs(UnmanagedType.BStr)] string pwd, [In] bool noAuth = false);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void logout();

        /// <summary>
        /// The Struct return is marshaled from a VARIANT. The managed result is whatever type the
        /// variant holds, and an empty variant becomes null, so callers must test the runtime type
        /// before using it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ChgPwd([In] int userId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void WorkLog();

        /// <summary>
        /// The user option struct is marshaled in and copied back out. Changes made by the COM side
        /// appear in the caller's variable only after the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void ChgOption([In] int userId, [In, Out] ref ESSa11.CESType_UserOption options);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void SetAgent([In] int userId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern void ShowAbout();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        public virtual extern void HideWindow();

        /// <summary>
        /// Returns a BSTR as a managed string. RtName and tmpfile are also written back, so one
        /// call yields three strings. fileFormat is sent as true unless the caller passes false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string TmpNew([In, MarshalAs(UnmanagedType.BStr)] string sheetNames, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string RtName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string tmpfile, [In] bool fileFormat = true);

        /// <summary>
        /// rtId is input only while RtName is in/out. byWorkBench defaults to false, a pattern
        /// repeated by several later members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        public virtual extern void TmpProp([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string RtName, [In] bool byWorkBench = false);

        /// <summary>
        /// Both identifiers are input only here, unlike the previous member, where RtName is
        /// written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        public virtual extern void TmpAuth([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName, [In] bool byWorkBench = false);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        public virtual extern void TmpLockExp([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName, [In] bool byWorkBench = false);

        /// <summary>
        /// isNew is a flag the COM side may rewrite. An omitted sSupportsIds sends an empty BSTR
        /// rather than a null one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string TmpOpen([In, Out] ref bool isNew, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string RtName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string tmpfile, [In, MarshalAs(UnmanagedType.BStr)] string sSupportsIds = "");

        /// <summary>
        /// The result is an enum, which crosses as a 32-bit integer. Four locals come back through
        /// ref: shXml, SaveLocal, LocalFileName and makeWeb. xlVersion is a 16-bit value by value,
        /// while compatibleDownward is a 16-bit value that is also written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern CESEnum_SaveChoice TmpSaveChoice([In, MarshalAs(UnmanagedType.BStr)] string tmpName, [In] bool mustSave, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string shXml, [In, Out] ref bool SaveLocal, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string LocalFileName, [In, Out] ref bool makeWeb, [In] short xlVersion, [In, Out] ref short compatibleDownward);

        /// <summary>
        /// Returns a 16-bit integer, not a bool, so callers compare against the values the COM side
        /// defines.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        public virtual extern short ShowPromptAfterLogin();

        /// <summary>
        /// The VARIANT result is surfaced as object, so callers must inspect its runtime type.
        /// byWorkBench is sent as false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030012)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object workflow([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string srtName, [In] bool byWorkBench = false);

        /// <summary>
        /// Takes a single bool by value and returns nothing, so any effect is observable only
        /// through the COM object's state.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030013)]
        public virtual extern void workBench([In] bool bNFS);

        /// <summary>
        /// readOnly is read and rewritten, so after the call the caller's flag reflects the COM
        /// side's value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        public virtual extern void NextPage([In, Out] ref bool readOnly);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        public virtual extern void PrevPage([In, Out] ref bool readOnly);

        /// <summary>
        /// Both flags are in/out and are returned through the caller's variables; there is no
        /// return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        public virtual extern void CasePurview([In, Out] ref bool bPrev, [In, Out] ref bool bNext);

        /// <summary>
        /// bookType is a 16-bit in/out value, and the result is a VARIANT surfaced as object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001b)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object RefreshWorkBench([In, Out] ref short bookType);

        /// <summary>
        /// Three trailing parameters have defaults: false, false and an empty string. A caller
        /// passing only rtId and RtName sends exactly those values.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001e)]
        public virtual extern void ShowForm_Dgn_Rules([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName, [In] bool hasWf = false, [In] bool byWorkBench = false, [In, MarshalAs(UnmanagedType.BStr)] string supportsIds = "");

        /// <summary>
        /// The rules interface pointer is passed by reference and may be replaced. The string
        /// result is a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ShowForm_Run_SelectRule([In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCore11.ESRules Rules);

        /// <summary>
        /// All four parameters are required by value, and the result is a 32-bit integer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030021)]
        public virtual extern int DefineFlds([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName, [In, MarshalAs(UnmanagedType.BStr)] string cells, [In] bool simple);

        /// <summary>
        /// deleteTabIds is written back alongside the bool result, so callers should read both.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030022)]
        public virtual extern bool showForm_Tables([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string deleteTabIds, [In] bool byWorkBench = false);

        /// <summary>
        /// Takes no arguments; the VARIANT result arrives as object whose type callers must check.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030023)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object showForm_Std();

        /// <summary>
        /// One of several members that pair a VARIANT return with an optional byWorkBench flag
        /// defaulting to false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030024)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object showForm_smFill([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In] bool byWorkBench = false);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030025)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object showForm_TmpNotice([In] bool byWorkBench = false);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030026)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object showForm_Notice();

        /// <summary>
        /// RtName goes in and may come back changed, while the return value is a separate BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030027)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ShowForm_SelectTmpToFill([In, Out, MarshalAs(UnmanagedType.BStr)] ref string RtName);

        /// <summary>
        /// Returns the same enum as TmpSaveChoice. nextwfts, SaveLocal and LocalFileName are
        /// written back. Here fileFormat is a 16-bit value, and isReadonly is input only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002b)]
        public virtual extern CESEnum_SaveChoice CaseSaveChoice([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName, [In] int wftId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string nextwfts, [In, Out] ref bool SaveLocal, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string LocalFileName, [In] short fileFormat, [In] bool isReadonly);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002c)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object showForm_Qrys();

        /// <summary>
        /// Has no parameters or result, so callers observe effects only through other members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002f)]
        public virtual extern void showForm_autoTask();

        /// <summary>
        /// v is packed into a VARIANT, so any value the marshaler can convert may be passed. Left
        /// and Top are single-precision floats.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030030)]
        public virtual extern void PopDate([In, MarshalAs(UnmanagedType.Struct)] object v, [In] float Left, [In] float Top);

        /// <summary>
        /// All three interface pointers are passed by reference and may be swapped by the COM side.
        /// v defaults to an empty string and treeRtnType to 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030031)]
        public virtual extern void PopTree([In, Out, MarshalAs(UnmanagedType.Interface)] ref zenvoRia.cConnection cConn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCore11.ESStdTree tree, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCommon._IRecordset Rs, [In, MarshalAs(UnmanagedType.BStr)] string v = "", [In] short treeRtnType = 0);

        /// <summary>
        /// spec and listFill are Optional without a DefaultParameterValue, while every parameter
        /// after them has an explicit default. Omitting the first two therefore does not send empty
        /// strings the way the later string defaults do.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030032)]
        public virtual extern void PopList([In, Out, MarshalAs(UnmanagedType.Interface)] ref zenvoRia.cConnection cConn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESCore11.ESStdList list, [In, Optional, MarshalAs(UnmanagedType.BStr)] string spec, [In, Optional, MarshalAs(UnmanagedType.BStr)] string listFill, [In, MarshalAs(UnmanagedType.BStr)] string v = "", [In, MarshalAs(UnmanagedType.BStr)] string rtId = "", [In, MarshalAs(UnmanagedType.BStr)] string kk = "", [In] bool multiSelect = false, [In, MarshalAs(UnmanagedType.BStr)] string grpSpec = "");

        /// <summary>
        /// The enum goes by value as an integer. Omitted subject and body become empty strings
        /// through their DefaultParameterValue, whereas the four trailing ids are Optional with no
        /// declared default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003b)]
        public virtual extern void sendESMsg([In] ESCommon.CESEnum_IMesop esop, [In, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] string subject, [In, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] string body, [In, Optional, MarshalAs(UnmanagedType.BStr)] string rcId, [In, Optional, MarshalAs(UnmanagedType.BStr)] string wiId, [In, Optional, MarshalAs(UnmanagedType.BStr)] string backWi, [In, Optional, MarshalAs(UnmanagedType.BStr)] string stopSesIds);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003c)]
        public virtual extern void showForm_smQry();

        /// <summary>
        /// Takes no input; the result is a BSTR returned as a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string showForm_PrePrint();

        /// <summary>
        /// Five strings are sent as BSTRs by value, and nothing is returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003e)]
        public virtual extern void CasePrint([In, MarshalAs(UnmanagedType.BStr)] string options, [In, MarshalAs(UnmanagedType.BStr)] string TpXml, [In, MarshalAs(UnmanagedType.BStr)] string RcXml, [In, MarshalAs(UnmanagedType.BStr)] string PropXml, [In, MarshalAs(UnmanagedType.BStr)] string ShapeXml);

        /// <summary>
        /// One string goes in and one string comes back; inputVar itself is not written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string showForm_RuleInput([In, MarshalAs(UnmanagedType.BStr)] string inputVar);

        /// <summary>
        /// All three strings are optional in/out, so the COM side fills whichever variables the
        /// caller supplies.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030040)]
        public virtual extern void getRecentTmps([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string recentDgnTmps, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string recentFillTmps, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string shortCuts);

        /// <summary>
        /// Each omitted argument sends the one-character string "@", not an empty string. For
        /// example, calling with only the first argument sends "@" for recentFillTmps and
        /// shortCuts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030041)]
        public virtual extern void setRecentTmps([In, MarshalAs(UnmanagedType.BStr)] string recentDgnTmps = "@", [In, MarshalAs(UnmanagedType.BStr)] string recentFillTmps = "@", [In, MarshalAs(UnmanagedType.BStr)] string shortCuts = "@");

        /// <summary>
        /// Every parameter except workDir is in/out. workDir is a by-value BSTR, so any value the
        /// COM side computes for it is not returned to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030043)]
        public virtual extern void GetInfo([In, Out] ref ESCommon.CESType_LoginState loginSt, [In, Out] ref ESCommon.CESType_ConnState connSt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESSa11.ESUser u, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ESSa11.ESHome homeObj, [In, MarshalAs(UnmanagedType.BStr)] string workDir, [In, Out] ref ESSa11.CESType_UserOption uo);

        /// <summary>
        /// The enum defaults are written as numeric casts, so they are raw enum values rather than
        /// named members. Four ref parameters carry DefaultParameterValue, letting callers omit
        /// them while the COM side may still write to the temporaries. The result is a bool, and
        /// exp is written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030044)]
        public virtual extern bool showForm_InputExp([In, Out, MarshalAs(UnmanagedType.BStr)] ref string exp, [In, Out, Optional] ref bool expIsFld, [In, Out, Optional] ref ESCommon.Enum_ExpDataType expType, [In, Optional, DefaultParameterValue((ESCore11.Enum_esExpUseFor)7)] ESCore11.Enum_esExpUseFor useFor, [In, Out, Optional, DefaultParameterValue((ESCommon.Enum_ExpDataType)5)] ref ESCommon.Enum_ExpDataType typeRequried, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sourceTables, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string hostRtId, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string formTitle, [In] bool createOnly = false, [In] short CaxDocType = 0, [In, MarshalAs(UnmanagedType.BStr)] string CaxXmlStr = "", [In, MarshalAs(UnmanagedType.BStr)] string EnumXml = "");

        /// <summary>
        /// ErrNumber is a 32-bit integer. Both strings default to empty, and the bool result is
        /// returned directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030045)]
        public virtual extern bool showError([In] int ErrNumber, [In, MarshalAs(UnmanagedType.BStr)] string errDesc = "", [In, MarshalAs(UnmanagedType.BStr)] string errSource = "");

        /// <summary>
        /// The recordset is passed by value, so the caller's reference cannot be replaced. transPar
        /// is packed into a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030046)]
        public virtual extern bool showForm_InitPicLinks([In, MarshalAs(UnmanagedType.Interface)] ESCommon._IRecordset oRs, [In, MarshalAs(UnmanagedType.Struct)] object transPar);

        /// <summary>
        /// msg is required; isExclamation defaults to false and source to an empty string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030047)]
        public virtual extern void msgError([In, MarshalAs(UnmanagedType.BStr)] string msg, [In] bool isExclamation = false, [In, MarshalAs(UnmanagedType.BStr)] string source = "");

        /// <summary>
        /// Datas is in/out and comes back alongside the bool result. The tables interface goes by
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030048)]
        public virtual extern bool BatchWiInfo([In, MarshalAs(UnmanagedType.Interface)] ESCore11.ESxlTables xlTabs, [In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Datas);

        /// <summary>
        /// The @ prefix lets the parameter use the C# keyword "default" as its name. When omitted,
        /// an empty string is sent as that value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030049)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LoadResString([In] int id, [In, MarshalAs(UnmanagedType.BStr)] string @default = "");

        /// <summary>
        /// tabs is marshaled as an IDispatch pointer rather than a VARIANT and may be replaced on
        /// return. filter is also written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004a)]
        public virtual extern bool DataFilter([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string filter, [In] short tp, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object tabs);

        /// <summary>
        /// Both the identifier string and the 16-bit flag are in/out; nothing is returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004b)]
        public virtual extern void ShowwfSchedule([In, Out, MarshalAs(UnmanagedType.BStr)] ref string piId, [In, Out] ref short flag);

        /// <summary>
        /// With no arguments it sends bOpen true, bSave false, four empty strings and an owner
        /// handle of 0. The chosen string comes back as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string SelectFileDlg([In] bool bOpen = true, [In] bool bSave = false, [In, MarshalAs(UnmanagedType.BStr)] string filters = "", [In, MarshalAs(UnmanagedType.BStr)] string title = "", [In, MarshalAs(UnmanagedType.BStr)] string initDir = "", [In, MarshalAs(UnmanagedType.BStr)] string dftFileName = "", [In] int hwndOwner = 0);

        /// <summary>
        /// Data is a by-value BSTR and opType is a 16-bit selector.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004d)]
        public virtual extern void DataPrint([In, MarshalAs(UnmanagedType.BStr)] string Data, [In] short opType);

        /// <summary>
        /// path is in/out, so the caller's string may be replaced after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004e)]
        public virtual extern void ExportTmps([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string path);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004f)]
        public virtual extern bool ImportTmps();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030050)]
        public virtual extern void InitData([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030051)]
        public virtual extern void popStd([In, MarshalAs(UnmanagedType.BStr)] string stdName, [In] short stdType);

        /// <summary>
        /// All three values are in/out; the bool result is returned separately from the updated
        /// identifiers and name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030052)]
        public virtual extern bool EditClass([In, Out] ref int classId, [In, Out] ref int superId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string className);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030053)]
        public virtual extern void orderClass([In] int superId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030054)]
        public virtual extern bool editAutoId([In, MarshalAs(UnmanagedType.BStr)] string name = "");

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030055)]
        public virtual extern bool editDropDown([In, MarshalAs(UnmanagedType.BStr)] string name = "");

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030056)]
        public virtual extern bool editTree([In, MarshalAs(UnmanagedType.BStr)] string name = "");

        /// <summary>
        /// Unlike the neighbouring edit members, whose name defaults to an empty string, this one
        /// marks name Optional with no DefaultParameterValue.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030057)]
        public virtual extern bool editList([In, Optional, MarshalAs(UnmanagedType.BStr)] string name);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030058)]
        public virtual extern bool editDataType([In, MarshalAs(UnmanagedType.BStr)] string name = "");

        /// <summary>
        /// id is a 32-bit integer that defaults to 0 when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030059)]
        public virtual extern bool editView([In] int id = 0);

        /// <summary>
        /// Both id and name are written back along with the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005a)]
        public virtual extern bool editFDataBase([In, Out] ref int id, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string name);

        /// <summary>
        /// Six inputs go by value, and the last two, dispName and tabId, are in/out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005b)]
        public virtual extern bool regTable([In, MarshalAs(UnmanagedType.BStr)] string db, [In] short dbmsType, [In, MarshalAs(UnmanagedType.BStr)] string dsName, [In, MarshalAs(UnmanagedType.BStr)] string tabName, [In, MarshalAs(UnmanagedType.BStr)] string schem, [In, MarshalAs(UnmanagedType.BStr)] string tabType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string dispName, [In, Out] ref int tabId);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005c)]
        public virtual extern void ManageIndex([In] int dtId, [In, MarshalAs(UnmanagedType.BStr)] string dtName);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005d)]
        public virtual extern void BackupDB();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005e)]
        public virtual extern void RestoreDB();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003005f)]
        public virtual extern bool editNotice([In, MarshalAs(UnmanagedType.BStr)] string id = "");

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030060)]
        public virtual extern bool editTmpNotice([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, MarshalAs(UnmanagedType.BStr)] string RtName);

        /// <summary>
        /// name is in/out, so the string may be replaced on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030061)]
        public virtual extern bool setHomeInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string name);

        /// <summary>
        /// no, superNo, name and isOrg are in/out, while isOuter is input only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030062)]
        public virtual extern bool editDept([In, Out, MarshalAs(UnmanagedType.BStr)] ref string no, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string superNo, [In] bool isOuter, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string name, [In, Out] ref bool isOrg);

        /// <summary>
        /// Both parameters can be omitted, which sends an empty string and 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030063)]
        public virtual extern bool editRole([In, MarshalAs(UnmanagedType.BStr)] string name = "", [In] int id = 0);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030064)]
        public virtual extern bool editRoleGroup([In, MarshalAs(UnmanagedType.BStr)] string name = "");

        /// <summary>
        /// All three parameters have defaults, so a bare call sends 0, an empty string and false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030065)]
        public virtual extern bool editUser([In] int id = 0, [In, MarshalAs(UnmanagedType.BStr)] string deptNo = "", [In] bool isOuter = false);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030066)]
        public virtual extern bool importDept();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030067)]
        public virtual extern void importRole();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030068)]
        public virtual extern void importUser();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030069)]
        public virtual extern bool ImportDomainUser();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006a)]
        public virtual extern bool ImportLDAPUser();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006b)]
        public virtual extern void manageDept([In] int id, [In, MarshalAs(UnmanagedType.BStr)] string name);

        /// <summary>
        /// The folder interface is passed by value, so the caller's reference is not replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006c)]
        public virtual extern void setFolderAuth([In, MarshalAs(UnmanagedType.Interface)] ESSystem.NFSFolder oFolder);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006d)]
        public virtual extern void handOverJob([In] int id, [In, MarshalAs(UnmanagedType.BStr)] string name);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006e)]
        public virtual extern void handoverDesign([In] int id, [In, MarshalAs(UnmanagedType.BStr)] string name);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003006f)]
        public virtual extern void safeSetting([In] short safeType);

        /// <summary>
        /// name is an optional ref string defaulting to empty, and the COM side may write a new
        /// value into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030070)]
        public virtual extern bool editQry([In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string name);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030071)]
        public virtual extern bool editSMQry([In] int id = 0);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030072)]
        public virtual extern bool editDelTaskData([In, MarshalAs(UnmanagedType.BStr)] string sName = "");

        /// <summary>
        /// entry crosses as an IDispatch pointer by reference and may be replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030073)]
        public virtual extern void setCaxCaller([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object entry);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030074)]
        public virtual extern void setHwnd([In] int hwnd);

        /// <summary>
        /// The result comes back through the in/out bRet flag rather than a return value. The
        /// filter struct is marshaled in and copied back out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030075)]
        public virtual extern void SearchLog([In, Out] ref ESSa11.CESType_FilterLog filter, [In, Out] ref bool bRet);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030076)]
        public virtual extern bool setSysOption();

        /// <summary>
        /// DataType is a 16-bit value, and Fields is in/out beside the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030077)]
        public virtual extern bool SelectColumn([In] short DataType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Fields);

        /// <summary>
        /// rtIdNew is in/out and is written back along with the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030078)]
        public virtual extern bool TmpSaveAs([In, MarshalAs(UnmanagedType.BStr)] string rtId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string rtIdNew);

        /// <summary>
        /// Sends three by-value arguments and returns nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030079)]
        public virtual extern void RoleAuth([In] int roleId, [In, MarshalAs(UnmanagedType.BStr)] string roleName, [In] bool builtIn);

        /// <summary>
        /// The four selection strings are all in/out, so callers pass initialized strings and read
        /// all four back after the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003007a)]
        public virtual extern bool selectRuleTable([In] short CaxDocType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string selectedDs, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string selectedCAXDs, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string joinConds, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string selectedCAXDtNames);
    }
}
