/*
 * Declares managed views of four COM interfaces: an RPC client connection, an RPC listener that
 * starts a server and reads or writes its settings, a listener thread entry point, and a recordset
 * with navigation, search, editing and row export. None of the methods has a body. At run time,
 * COM interop forwards each call to the external object behind the interface and marshals strings
 * as BSTR and `object` values as VARIANT. No managed state is kept here; any state lives in the
 * COM objects that implement these interfaces.
 */
namespace zenvoRia {
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// No InterfaceType attribute is set, so the runtime treats each of these interfaces as dual.
    /// Early-bound calls then go through vtable slots in declaration order, so moving, inserting or
    /// removing members misroutes every call after the change. The DispId values serve late-bound
    /// callers instead.
    /// </summary>
    [TypeLibType(4304)]
    [Guid("7FC14BFA-2AC9-4C44-B765-EA9CD998D4B5")]
    [ComImport()]
    public interface _cRPCConnection {
        /// <summary>
        /// DllName, ClassName, ProcName and P are all passed by reference in both directions, so
        /// the callee can overwrite the caller's strings and even replace the argument array
        /// itself. The result comes back as a VARIANT in `object`, whose runtime type depends on
        /// the called procedure.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object RPC([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DllName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ClassName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ProcName, [In] double TimeOutSeconds, [In, Out] ref object[] P);
        
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUserName();
        
        /// <summary>
        /// Its parameters are in-only, unlike RPC, so the caller's strings cannot be changed.
        /// SingletonThreadKey is the same kind of key that DestroyServerSingleton takes.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool EnsureServerSingletonIsRunning([In, MarshalAs(UnmanagedType.BStr)] string DllName, [In, MarshalAs(UnmanagedType.BStr)] string ClassName, [In, MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);
        
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DestroyServerSingleton([In, MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);
        
        /// <summary>
        /// Both parameters are Optional without a DefaultParameterValue. A C# caller that omits
        /// them therefore passes false and 0.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cRPCStatusInfo GetServerStatus([Optional, In] bool IncludeClientList, [Optional, In] int NewThreadPoolSize);
        
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Cancel();
        
        /// <summary>
        /// This is declared as a method rather than a property, so callers must write hSocket()
        /// with parentheses.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int hSocket();
        
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool WaitingForRPCResult();
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool WaitingForConnect();
        
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsConnected();
        
        /// <summary>
        /// If the argument is omitted, the timeout is 3 seconds. Because the type is double,
        /// fractional timeouts such as 0.5 can be passed.
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Connect([In] double ConnectTimeoutSeconds = 3);
        
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Disconnect();
        
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool CreateNewKeyPair();
    }

    /// <summary>
    /// This has the same dual-interface layout as _cRPCConnection. Here member order fixes the
    /// vtable slots starting at DispId 1610809344.
    /// </summary>
    [TypeLibType(4304)]
    [Guid("E9C49798-EEBC-4352-B32B-D4D57DC08DB0")]
    [ComImport()]
    public interface _cRPCListener {
        /// <summary>
        /// Every parameter is Optional, and the ref strings can also be omitted because C# creates
        /// temporaries for omitted ref arguments in COM calls. Omitting Port and ThreadPoolSize
        /// sends 22222 and 8. ForceAuthentication then defaults to false, and the ref strings
        /// without a DefaultParameterValue start as null.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool StartServer([In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string IP, [Optional, In, DefaultParameterValue(22222)] int Port, [Optional, In, DefaultParameterValue(8)] int ThreadPoolSize, [Optional, In] bool ForceAuthentication, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("default")] ref string AdminPassWord, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string AllowedGroup, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string RPCDllsFolder);
        
        /// <summary>
        /// Every parameter is ref, and the settings come back through them, so the caller must pass
        /// variables rather than literals. Only RPCDllsFolder may be left out.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ReadIniValues([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Host, [In, Out] ref int Port, [In, Out] ref int ThreadPoolSize, [In, Out] ref bool ForceAuthentication, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AllowedGroup, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AdminPassWord, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string RPCDllsFolder);
        
        /// <summary>
        /// IniKey is passed by reference, so the callee may change the caller's variable. NewValue
        /// is in-only.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void WriteIniValue([In, Out] ref IniKeys IniKey, [In, MarshalAs(UnmanagedType.BStr)] string NewValue);
        
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string HostingExeName();
    }

    /// <summary>
    /// Its only member takes an int and returns an int. Its DispId matches the first listener
    /// method's DispId because each interface numbers its own members.
    /// </summary>
    [TypeLibType(4304)]
    [Guid("F14F352D-D84F-434F-AB34-219D38D4517E")]
    [ComImport()]
    public interface _cRPCListenerThread {
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ThreadMain([In] int P);
    }

    /// <summary>
    /// The DefaultMember attribute names Fields as the member that late-bound callers reach when
    /// they index the object without naming a member.
    /// </summary>
    [TypeLibType(4304)]
    [Guid("1B00AB48-F1EB-4BED-B09E-E434EC40F691")]
    [DefaultMember("Fields")]
    [ComImport()]
    public interface _cRecordset {
        /// <summary>
        /// The identifier goes in as a VARIANT by reference. The optional ReturnFracSeconds is a
        /// second output that the callee may write alongside the returned DateTime.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime UniqueID64ToVBDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object UniqueID64, [In, Out, Optional] ref double ReturnFracSeconds);
        
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddNew();
        
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Delete();
        
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateBatch();
        
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MoveFirst();
        
        [DispId(1610809371)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MoveLast();
        
        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MoveNext();
        
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MovePrevious();
        
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SortRefresh();
        
        /// <summary>
        /// All four Find methods share this signature. Criterion is passed by reference, so it can
        /// be rewritten by the callee, and DistinctNullValues is true unless the caller passes
        /// false.
        /// </summary>
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FindFirst([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In] bool DistinctNullValues = true);
        
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FindNext([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In] bool DistinctNullValues = true);
        
        [DispId(1610809380)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FindPrevious([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In] bool DistinctNullValues = true);
        
        [DispId(1610809381)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FindLast([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In] bool DistinctNullValues = true);
        
        /// <summary>
        /// SpecialName together with the DispId shared with set_SQL marks this get/set pair as the
        /// accessors of one SQL property. C# callers must still call them as methods.
        /// </summary>
        [SpecialName]
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_SQL();
        
        /// <summary>
        /// The new value is taken by reference, so a caller needs a string variable, not a literal.
        /// </summary>
        [SpecialName]
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_SQL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        /// <summary>
        /// Both indexes are zero-based. Reading row 0, column 2 therefore gets the first row's
        /// third column.
        /// </summary>
        [SpecialName]
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ValueMatrix([In] int RowIdxZeroBased, [In] int ColIdxZeroBased);
        
        [SpecialName]
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ValueMatrix([In] int RowIdxZeroBased, [In] int ColIdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p2);
        
        [SpecialName]
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cConnection get_ActiveConnection();
        
        /// <summary>
        /// The connection is passed by reference and marshaled as an interface pointer.
        /// </summary>
        [SpecialName]
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ActiveConnection([In, Out, MarshalAs(UnmanagedType.Interface)] ref cConnection p0);
        
        /// <summary>
        /// All three arguments are optional. Cnn is a VARIANT rather than a typed connection, so
        /// any value the callee accepts can be passed, and ReadOnly defaults to false.
        /// </summary>
        [DispId(1610809384)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OpenRecordset([In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string SQL, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Cnn, [In, Optional] bool ReadOnly);
        
        /// <summary>
        /// When the optional arguments are omitted, RowCount is -1, StartIdxZeroBased is 0,
        /// TransPosed is false and the field list is null. The result is an untyped Array whose
        /// shape the callee determines.
        /// </summary>
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        Array GetRows([In, Optional, DefaultParameterValue(-1)] int RowCount, [In, Optional] int StartIdxZeroBased, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string FieldListCommaSeparated, [In, Optional] bool TransPosed);
        
        /// <summary>
        /// This adds HeaderAtIdxMinus1 to the GetRows parameters. That flag is false unless the
        /// caller passes it.
        /// </summary>
        [DispId(1610809386)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        Array GetRowsWithHeaders([In, Optional, DefaultParameterValue(-1)] int RowCount, [In, Optional] int StartIdxZeroBased, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string FieldListCommaSeparated, [In, Optional] bool TransPosed, [In, Optional] bool HeaderAtIdxMinus1);
        
        [DispId(1610809387)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ReQuery();
        
        /// <summary>
        /// If the argument is omitted, ResetEnum.ResetAll is passed.
        /// </summary>
        [DispId(1610809394)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ResetChanges([In] ResetEnum WhichChanges = ResetEnum.ResetAll);
        
        /// <summary>
        /// The result is marshaled as IDispatch, so the caller gets a late-bound object with no
        /// managed interface type. GetADORsFromContent below returns the same way.
        /// </summary>
        [DispId(1610809395)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object DataSource();
        
        [DispId(1610809396)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetADORsFromContent();
        
        /// <summary>
        /// This and set_Content are the accessors of the Content property and share DispId
        /// 1745027072. The setter takes the Array by reference.
        /// </summary>
        [SpecialName]
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        Array get_Content();
        
        [SpecialName]
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_Content([In, Out] ref Array p0);
    }
}
