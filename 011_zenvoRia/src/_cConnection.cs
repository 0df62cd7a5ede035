/*
 * Declares the managed view of a COM dual connection interface that creates or opens a database
 * file, runs SQL directly or through recordset and command objects it returns, handles
 * transactions and attached databases, and registers caller-supplied function and collation
 * objects. Each member is forwarded to the COM implementation, and returned objects arrive as COM
 * interface pointers. Execute, OpenRecordset, CreateCommand and CreateSelectCommand take only SQL,
 * so they rely on the database state the connection already holds from CreateNewDB or OpenDB.
 */
namespace zenvoRia
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// As with the command interface, member order defines the dual vtable layout, so members must
    /// not be reordered, inserted or removed; the Guid is the interface ID used when a COM object
    /// is cast to this type.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("C3874270-D457-429C-B72B-241A1BED9658")]
    public interface _cConnection
    {
        
        /// <summary>
        /// Getter and setter share one DispId and SpecialName, forming a single FileName property
        /// for late-bound callers.
        /// </summary>
        [DispId(1745027083)]
        [SpecialName()]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileName();
        
        [DispId(1745027083)]
        [SpecialName()]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_FileName([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Version();
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CheckIntegrity();
        
        /// <summary>
        /// When FileName is omitted, DefaultParameterValue supplies ":memory:", and
        /// EnableVBFunctions defaults to true. Both strings are ref with In and Out, so the COM
        /// side may write values back into the caller's variables.
        /// </summary>
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool CreateNewDB([In()] [Out()] [Optional()] [DefaultParameterValue(":memory:")] [MarshalAs(UnmanagedType.BStr)] ref string FileName, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string EncrKey, [In()] bool EnableVBFunctions = true);
        
        /// <summary>
        /// Unlike CreateNewDB, OpenDB declares no default FileName, so an omitted argument does not
        /// become ":memory:".
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool OpenDB([In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string FileName, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string EncrKey, [In()] bool EnableVBFunctions = true);
        
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cRecordset OpenSchema();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        void ReKey([In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string NewEncrKey);
        
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AttachDataBase([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string FileName, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string DataBaseName, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string EncrKey);
        
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DetachDataBase([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string DataBaseName);
        
        /// <summary>
        /// ReadOnly is Optional with no declared default, so a caller that omits it passes false.
        /// </summary>
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cRecordset OpenRecordset([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL, [In()] [Optional()] bool ReadOnly);
        
        /// <summary>
        /// BeginTrans, CommitTrans and RollbackTrans each take an optional savepoint name by ref;
        /// RollbackTrans adds an optional flag that is false when omitted.
        /// </summary>
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BeginTrans([In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string SavePointName);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        void CommitTrans([In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string SavePointName);
        
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RollbackTrans([In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string ToSavePointName, [In()] [Optional()] bool ReUseSavePointForNewAttempts);
        
        /// <summary>
        /// Unlike most members here, the strings are passed by value, so nothing is written back to
        /// the caller. An omitted destination becomes ":memory:", and the result is a separate
        /// connection interface rather than this one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cConnection CopyDatabase([In()] [Optional()] [DefaultParameterValue(":memory:")] [MarshalAs(UnmanagedType.BStr)] string DstDBFileName, [In()] [Optional()] [MarshalAs(UnmanagedType.BStr)] string EncrKey, [In()] [Optional()] bool CompactDstDB);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809372)]
        void CompactDataBase();
        
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Cancel();
        
        /// <summary>
        /// CreateCommand and CreateSelectCommand hand back new COM objects for the given SQL; the
        /// ref SQL argument may be rewritten by the callee.
        /// </summary>
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cCommand CreateCommand([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL);
        
        [DispId(1610809375)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cSelectCommand CreateSelectCommand([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL);
        
        [DispId(1610809376)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Execute([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string SQL);
        
        /// <summary>
        /// These formatting helpers take a DateTime marshaled as an OLE Automation DATE, or a bool
        /// marshaled as VARIANT_BOOL, and return the connection's text form as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809377)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetDateString([In()] System.DateTime D);
        
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetShortDateString([In()] System.DateTime D);
        
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTimeString([In()] System.DateTime D);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809380)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBooleanString([In()] bool B);
        
        /// <summary>
        /// The error text is read from the COM object, so it reflects whatever call last recorded
        /// an error on this connection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809381)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LastDBError();
        
        /// <summary>
        /// Each Add and Remove pair passes a caller object as a COM interface pointer by ref and
        /// reports success as a bool; the object the caller passed to the Add call is the natural
        /// argument for the matching Remove call.
        /// </summary>
        [DispId(1610809382)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AddUserDefinedFunction([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.IFunction New_ObjectIFunc);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809383)]
        bool RemoveUserDefinedFunction([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.IFunction New_ObjectIFunc);
        
        [DispId(1610809384)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AddUserDefinedAggregateFunction([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.IAggregateFunction New_ObjectIAggFunc);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809385)]
        bool RemoveUserDefinedAggregateFunction([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.IAggregateFunction New_ObjectIAggFunc);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809386)]
        bool AddUserDefinedCollation([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.ICollation New_ObjectIColl);
        
        [DispId(1610809387)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool RemoveUserDefinedCollation([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref zenvoRia.ICollation New_ObjectIColl);
        
        /// <summary>
        /// Content crosses as a SAFEARRAY by ref. The table name is an optional ref string, and
        /// both flags are false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809388)]
        void CreateTableFromRsContent([In()] [Out()] ref Array Content, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string NewTableName, [In()] [Optional()] bool AsTempTable, [In()] [Optional()] bool WithPrimaryKeys);
    }
}
