/*
 * Declares the COM interop types for a registered component. It has numeric enums passed as plain
 * integers, two dual callback interfaces that client code implements, and five dispatch-only
 * source interfaces whose members the component raises as events. It also has managed delegate
 * types whose parameter lists match some of those event members. The runtime binds each type by
 * its Guid and each dispatch member by its DispId, so these values and the parameter lists must
 * match the component's type library. Nothing here holds state or logic of its own.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// Enum values cross the COM boundary as 32-bit integers, so the numbers are what the component
    /// reads, not the names. Renumbering a member changes the meaning of every stored or passed
    /// setting.
    /// </summary>
    [Guid("93E1EF06-5BBC-4355-9856-6D6F1B9B7901")]
    public enum RPCCompressionMode
    {
        RPCCompressNone = 0,
        RPCCompressFastLZ = 1,
        RPCCompressZLib = 2,
    }

    /// <summary>
    /// ResetAll is 0, so a field of this type left at its default selects it.
    /// </summary>
    [Guid("0D479B2D-5F0D-4CFD-BA5A-2E48F8A104E7")]
    public enum ResetEnum
    {
        ResetAll = 0,
        ResetDeletesOnly = 1,
        ResetInsertsOnly = 2,
        ResetUpdatesOnly = 3,
    }

    /// <summary>
    /// Several names share a value, and 0, 1, 2 and 3 recur, which C# allows. Because of this,
    /// Enum.GetName or ToString on a number returns only one of the matching names: 0 cannot tell
    /// SORT_DEFAULT from SORT_KOREAN_KSC, so compare numbers, not names.
    /// </summary>
    [Guid("3F07E0CA-9474-4E90-BFF2-0CEC19EF9554")]
    public enum SortIDs
    {
        SORT_DEFAULT = 0,
        SORT_GERMAN_PHONE_BOOK = 1,
        SORT_GEORGIAN_TRADITIONAL = 0,
        SORT_GEORGIAN_MODERN = 1,
        SORT_HUNGARIAN_DEFAULT = 0,
        SORT_HUNGARIAN_TECHNICAL = 1,
        SORT_JAPANESE_XJIS = 0,
        SORT_JAPANESE_UNICODE = 1,
        SORT_KOREAN_KSC = 0,
        SORT_KOREAN_UNICODE = 1,
        SORT_CHINESE_BIG5 = 0,
        SORT_CHINESE_PRCP = 0,
        SORT_CHINESE_UNICODE = 1,
        SORT_CHINESE_PRC = 2,
        SORT_CHINESE_BOPOMOFO = 3,
    }

    /// <summary>
    /// BinaryCompare is 0, so an uninitialised value of this type means binary comparison.
    /// </summary>
    [Guid("8767DF74-EC63-4181-B3FA-485E43597AB1")]
    public enum StringCompareModeEnum
    {
        BinaryCompare = 0,
        TextCompare = 1,
    }

    /// <summary>
    /// A dual interface that client code implements so the component can call back into it.
    /// cUDFMethods is marshalled In and Out by reference, so a callee that assigns UDF hands the
    /// new reference back to the caller.
    /// </summary>
    [ComImport]
    [Guid("4EA83C5C-C86D-45D6-A320-E24A84C7F38C")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _IAggregateFunction
    {
        /// <summary>
        /// Late-bound callers look members up by these large DispIds, so they must equal the type
        /// library's values. CallbackStep carries a ParamCount argument that CallbackFinal lacks.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CallbackStep([In()] int ZeroBasedNameIndex, [In()] int ParamCount, [In(), Out(), MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CallbackFinal([In()] int ZeroBasedNameIndex, [In(), Out(), MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);
    }

    /// <summary>
    /// Same argument shape as CallbackStep on _IAggregateFunction, but with a single method.
    /// Reusing the same DispId is fine because DispIds are scoped to one interface.
    /// </summary>
    [ComImport]
    [Guid("A219A818-DE7F-4378-A5BA-9452B9BD1EB0")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _IFunction
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Callback([In()] int ZeroBasedNameIndex, [In()] int ParamCount, [In(), Out(), MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);
    }

    /// <summary>
    /// A dispatch-only source interface, so the component reaches these members through
    /// IDispatch.Invoke by DispId. The numbers 1 to 5, not the declaration order, decide which
    /// member runs.
    /// </summary>
    [ComImport]
    [Guid("78379E95-4905-452E-9C92-8122576CC7E3")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cConnection
    {
        /// <summary>
        /// With PreserveSig on a void method, no HRESULT is turned into an exception, so a failure
        /// of this call is not reported to managed code.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CommitTransComplete();

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void RollbackTransComplete();

        /// <summary>
        /// The savepoint name travels as a BSTR by reference, so a handler that assigns
        /// SavePointName changes the string the component holds after the call returns.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CommitForSavePointComplete([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string SavePointName);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SavePointReleased([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string SavePointName);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void RollbackToSavePointComplete([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string SavePointName);
    }

    /// <summary>
    /// Marked not visible to COM, so these delegates serve managed code only. Their empty parameter
    /// lists match CommitTransComplete and RollbackTransComplete.
    /// </summary>
    [ComVisible(false)]
    public delegate void __cConnection_CommitTransCompleteEventHandler();

    [ComVisible(false)]
    public delegate void __cConnection_RollbackTransCompleteEventHandler();

    [ComImport]
    [Guid("23892490-197C-4574-A4DF-A0159BD2E200")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cConverter
    {
        /// <summary>
        /// The count pairs let a handler compute progress: TablesCreated 3 with TablesCount 12
        /// gives 25 percent. The strings are passed by value, so assigning TableName does not reach
        /// the caller.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SchemaProgress([In(), MarshalAs(UnmanagedType.BStr)] string TableName, [In()] int TablesCount, [In()] int TablesCreated);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void InsertProgress([In(), MarshalAs(UnmanagedType.BStr)] string TableName, [In()] int RecordCount, [In()] int RecordsInserted);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void IndexProgress([In(), MarshalAs(UnmanagedType.BStr)] string TableName, [In(), MarshalAs(UnmanagedType.BStr)] string IndexName, [In()] int IndexesCount, [In()] int IndexesCreated);
    }

    [ComImport]
    [Guid("C99E884B-D6B8-434B-98DC-CA61A568D7BC")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cOOEventListener
    {
        /// <summary>
        /// Source is the only argument and is marshalled as IDispatch by reference, so a handler
        /// gets a late-bound object and may replace it.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void DocEvent([In(), Out(), MarshalAs(UnmanagedType.IDispatch)] ref object Source);
    }

    [ComImport]
    [Guid("19A01E06-1C52-49D3-9A4E-427E45148408")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cRPCConnection
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Connected();

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void DisConnected();

        /// <summary>
        /// Bytes and BytesTotal are 32-bit ints, so totals above Int32.MaxValue cannot be carried.
        /// A completion fraction is Bytes divided by BytesTotal, which needs a guard for a zero
        /// total.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendProgress([In()] int Bytes, [In()] int BytesTotal);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ReceiveProgress([In()] int Bytes, [In()] int BytesTotal);
    }

    /// <summary>
    /// Not exposed to COM; these four delegates have the same parameter lists as Connected,
    /// DisConnected, ReceiveProgress and SendProgress.
    /// </summary>
    [ComVisible(false)]
    public delegate void __cRPCConnection_ConnectedEventHandler();

    [ComVisible(false)]
    public delegate void __cRPCConnection_DisConnectedEventHandler();

    [ComVisible(false)]
    public delegate void __cRPCConnection_ReceiveProgressEventHandler([In()] int Bytes, [In()] int BytesTotal);

    [ComVisible(false)]
    public delegate void __cRPCConnection_SendProgressEventHandler([In()] int Bytes, [In()] int BytesTotal);

    /// <summary>
    /// Every index argument in these events is an int counted from zero, so the first row arrives
    /// as 0. A handler feeding a one-based display must add 1.
    /// </summary>
    [ComImport]
    [Guid("2EB0738A-8E54-4506-B874-93EDE66805BF")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cRecordset
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void FieldChange([In()] int RowIdxZeroBased, [In()] int ColIdxZeroBased);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Move([In()] int NewRowIdxZeroBased);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AddNew([In()] int NewRowIdxZeroBased);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete([In()] int NewRowIdxZeroBased);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void QueryFinished();

        /// <summary>
        /// Reset takes no ResetEnum argument, so a handler of this event is not told by the call
        /// which kind of reset happened.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Reset();
    }

    /// <summary>
    /// Each of these six delegates has the same parameter list as the __cRecordset member named
    /// inside it, so a method matching one signature fits the other.
    /// </summary>
    [ComVisible(false)]
    public delegate void __cRecordset_AddNewEventHandler([In()] int NewRowIdxZeroBased);

    [ComVisible(false)]
    public delegate void __cRecordset_DeleteEventHandler([In()] int NewRowIdxZeroBased);

    [ComVisible(false)]
    public delegate void __cRecordset_FieldChangeEventHandler([In()] int RowIdxZeroBased, [In()] int ColIdxZeroBased);

    [ComVisible(false)]
    public delegate void __cRecordset_MoveEventHandler([In()] int NewRowIdxZeroBased);

    [ComVisible(false)]
    public delegate void __cRecordset_QueryFinishedEventHandler();

    [ComVisible(false)]
    public delegate void __cRecordset_ResetEventHandler();
}
