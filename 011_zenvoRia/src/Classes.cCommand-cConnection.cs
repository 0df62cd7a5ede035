/*
 * Declares .NET wrappers for two COM classes, one for a parameterised command and one for a
 * connection, with no managed logic of their own. Every member is an extern method marked
 * InternalCall/Runtime, so the runtime forwards each call through COM to the registered class,
 * matching it by the CLSID in the Guid attribute and by each method's DispId. The connection side
 * is the entry point: CreateCommand and CreateSelectCommand return command objects through their
 * interfaces, and OpenRecordset, OpenSchema and CopyDatabase hand back further COM objects. Most
 * string arguments are passed as by-reference BSTRs, so the caller's variable can come back
 * changed.
 */
namespace zenvoRia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Wrapper for the command coclass; ClassInterfaceType.None means callers reach its members
    /// only through the _cCommand and cCommand interfaces it implements.
    /// </summary>
    [ComImport()]
    [Guid("CDFBD6E8-A5DC-4266-95EF-25013FC02045")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cCommandClass : _cCommand, cCommand
    {
        /// <summary>
        /// The getter and the setter below share DispId 1745027072, which is how COM pairs a
        /// property's get and put accessors into one SQL property.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_SQL();
        
        /// <summary>
        /// The value is passed by reference as an in/out BSTR, so whatever the COM side writes back
        /// replaces the caller's string after the call.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_SQL([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string p0);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809348)]
        public virtual extern void Save([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string CommandKey);
        
        /// <summary>
        /// The index is one-based as its name says, so the first placeholder is 1; the text is
        /// passed by reference like the other string arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809349)]
        public virtual extern void SetText(int ParamIdxOneBased, [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string S);
        
        /// <summary>
        /// Only a raw address and a byte length cross the boundary here and nothing is marshalled,
        /// so the caller must keep that memory valid and unmoved for the whole call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809350)]
        public virtual extern void SetTextPtr(int ParamIdxOneBased, int pS, int LenB_S);
        
        /// <summary>
        /// Same pointer-and-length contract as SetTextPtr, with the length counted in bytes of the
        /// UTF-8 data rather than in characters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809351)]
        public virtual extern void SetTextUTF8Ptr(int ParamIdxOneBased, int pU, int UByteLen);
        
        /// <summary>
        /// The array is passed by reference, so the COM side may replace it and the caller's
        /// variable can refer to a different array afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809352)]
        public virtual extern void SetBlob(int ParamIdxOneBased, ref System.Array B);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809353)]
        public virtual extern void SetBlobPtr(int ParamIdxOneBased, int pB, int BByteLen);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809354)]
        public virtual extern void SetInt32(int ParamIdxOneBased, int Int32);
        
        /// <summary>
        /// Declared as a by-reference object marshalled as a VARIANT rather than as a long, so a
        /// boxed 64-bit value goes across inside that VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809355)]
        public virtual extern void SetInt64(int ParamIdxOneBased, [MarshalAs(UnmanagedType.Struct)] [In] [Out] ref object Int64);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809356)]
        public virtual extern void SetDouble(int ParamIdxOneBased, double D);
        
        /// <summary>
        /// The DateTime is marshalled by the runtime's default COM conversion to an OLE Automation
        /// DATE; SetShortDate and SetTime below take the same type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809357)]
        public virtual extern void SetDate(int ParamIdxOneBased, System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809358)]
        public virtual extern void SetShortDate(int ParamIdxOneBased, System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public virtual extern void SetTime(int ParamIdxOneBased, System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809360)]
        public virtual extern void SetBoolean(int ParamIdxOneBased, bool B);
        
        /// <summary>
        /// Clears one parameter by its one-based index, while SetAllParamsNull below does the same
        /// for every parameter in one call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809361)]
        public virtual extern void SetNull(int ParamIdxOneBased);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809362)]
        public virtual extern void SetAllParamsNull();
        
        /// <summary>
        /// The result comes back as a bool; this overload takes no SQL because the command text is
        /// the one held in the SQL property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809363)]
        public virtual extern bool Execute();
        
        /// <summary>
        /// Takes an index counted from 1, in line with the setters' ParamIdxOneBased arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809364)]
        public virtual extern string IdxToName(int OneBasedIdx);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809365)]
        public virtual extern int ParameterCount();
    }
    
    /// <summary>
    /// Wrapper for the connection coclass; FCanCreate marks it as creatable, and
    /// ComSourceInterfaces names __cConnection as its event source, the list ending in two NUL
    /// characters, so .NET can attach handlers through __cConnection_Event.
    /// </summary>
    [ComImport()]
    [Guid("6B16C696-FB30-42CE-827C-090956209CEC")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("zenvoRia.__cConnection\0\0")]
    public class cConnectionClass : _cConnection, cConnection, __cConnection_Event
    {
        /// <summary>
        /// Getter and setter share DispId 1745027083 and so form one FileName property, the setter
        /// taking its value as an in/out BSTR.
        /// </summary>
        [DispId(1745027083)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FileName();
        
        [DispId(1745027083)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_FileName([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string p0);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809358)]
        public virtual extern string Version();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public virtual extern string CheckIntegrity();
        
        /// <summary>
        /// When callers omit the optional arguments, FileName defaults to ":memory:" and
        /// EnableVBFunctions to true; EncrKey is optional but declares no default value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809360)]
        public virtual extern bool CreateNewDB([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] [DefaultParameterValue(":memory:")] ref string FileName, [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string EncrKey, [In] [Optional()] [DefaultParameterValue(true)] bool EnableVBFunctions);
        
        /// <summary>
        /// Unlike CreateNewDB, FileName here has no declared default, though EnableVBFunctions
        /// still defaults to true.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809361)]
        public virtual extern bool OpenDB([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string FileName, [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string EncrKey, [In] [Optional()] [DefaultParameterValue(true)] bool EnableVBFunctions);
        
        /// <summary>
        /// The result is marshalled as a COM interface pointer and surfaces as a cRecordset.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809362)]
        public virtual extern cRecordset OpenSchema();
        
        /// <summary>
        /// NewEncrKey is optional and passed by reference, like the keys in CreateNewDB and OpenDB.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809364)]
        public virtual extern void ReKey([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string NewEncrKey);
        
        /// <summary>
        /// FileName and DataBaseName are required; only the key is optional.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809365)]
        public virtual extern void AttachDataBase([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string FileName, [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string DataBaseName, [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string EncrKey);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809366)]
        public virtual extern void DetachDataBase([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string DataBaseName);
        
        /// <summary>
        /// ReadOnly is optional with no declared default, so a C# caller that leaves it out passes
        /// false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809367)]
        public virtual extern cRecordset OpenRecordset([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string SQL, [In] [Optional()] bool ReadOnly);
        
        /// <summary>
        /// BeginTrans, CommitTrans and RollbackTrans each take an optional savepoint name by
        /// reference, so an omitted name and a named savepoint go through the same methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809368)]
        public virtual extern void BeginTrans([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string SavePointName);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809369)]
        public virtual extern void CommitTrans([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string SavePointName);
        
        /// <summary>
        /// Besides the optional savepoint name, ReUseSavePointForNewAttempts is an optional bool
        /// that falls to false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809370)]
        public virtual extern void RollbackTrans([MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string ToSavePointName, [In] [Optional()] bool ReUseSavePointForNewAttempts);
        
        /// <summary>
        /// Unlike most methods here, both strings are passed by value, so the caller's variables
        /// are never rewritten; DstDBFileName defaults to ":memory:" and the result comes back as a
        /// new cConnection interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809371)]
        public virtual extern cConnection CopyDatabase([MarshalAs(UnmanagedType.BStr)] [In] [Optional()] [DefaultParameterValue(":memory:")] string DstDBFileName, [MarshalAs(UnmanagedType.BStr)] [In] [Optional()] string EncrKey, [In] [Optional()] bool CompactDstDB);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809372)]
        public virtual extern void CompactDataBase();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809373)]
        public virtual extern void Cancel();
        
        /// <summary>
        /// Returns the command object through its cCommand interface; the SQL string is passed by
        /// reference, so the caller's variable may change after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809374)]
        public virtual extern cCommand CreateCommand([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string SQL);
        
        /// <summary>
        /// Same calling pattern as CreateCommand, but the object comes back as a cSelectCommand
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809375)]
        public virtual extern cSelectCommand CreateSelectCommand([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string SQL);
        
        /// <summary>
        /// Runs a statement given directly as text, by reference, and returns a bool instead of
        /// handing back a command or recordset object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809376)]
        public virtual extern bool Execute([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string SQL);
        
        /// <summary>
        /// Each of these formatting helpers takes a value and returns a string built on the COM
        /// side; the DateTime overloads receive an OLE Automation DATE.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809377)]
        public virtual extern string GetDateString(System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809378)]
        public virtual extern string GetShortDateString(System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809379)]
        public virtual extern string GetTimeString(System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809380)]
        public virtual extern string GetBooleanString(bool B);
        
        /// <summary>
        /// Returns the last error as a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809381)]
        public virtual extern string LastDBError();
        
        /// <summary>
        /// Each Add method has a matching Remove method taking the same interface type, and every
        /// one passes the object by reference and returns a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809382)]
        public virtual extern bool AddUserDefinedFunction([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref IFunction New_ObjectIFunc);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809383)]
        public virtual extern bool RemoveUserDefinedFunction([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref IFunction New_ObjectIFunc);
        
        /// <summary>
        /// Same add/remove pairing as the plain functions, but for objects implementing
        /// IAggregateFunction.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809384)]
        public virtual extern bool AddUserDefinedAggregateFunction([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref IAggregateFunction New_ObjectIAggFunc);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809385)]
        public virtual extern bool RemoveUserDefinedAggregateFunction([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref IAggregateFunction New_ObjectIAggFunc);
        
        /// <summary>
        /// Same add/remove pairing again, for objects implementing ICollation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809386)]
        public virtual extern bool AddUserDefinedCollation([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref ICollation New_ObjectIColl);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809387)]
        public virtual extern bool RemoveUserDefinedCollation([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref ICollation New_ObjectIColl);
        
        /// <summary>
        /// Content is passed by reference as an array; the table name is optional and both flags
        /// fall to false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809388)]
        public virtual extern void CreateTableFromRsContent([In] [Out] ref System.Array Content, [MarshalAs(UnmanagedType.BStr)] [In] [Out] [Optional()] ref string NewTableName, [In] [Optional()] bool AsTempTable, [In] [Optional()] bool WithPrimaryKeys);
    }
}
