/*
 * Exposes several COM coclasses to managed code so they can be created and called like ordinary
 * classes. Every class is marked ComImport with no class interface, and every method is an extern
 * InternalCall. No method has a managed body or field, so the runtime forwards each call to the
 * underlying COM object and all state lives on that side. Strings cross as BSTRs, System.Array as
 * SAFEARRAYs and object parameters as VARIANTs, and ref parameters let the native side write back
 * into the caller's variables. Warning 1591 for missing XML doc comments is turned off for the
 * file and restored at its end.
 */
#pragma warning disable 1591

namespace zenvoRia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    #region CoClass cServerCommands

    /// <summary>
    /// cServerCommandsClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("EF209533-C32F-48E0-9D52-359D457CF249")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cServerCommandsClass : _cServerCommands, cServerCommands
    {
        /// <summary>
        /// Takes and returns nothing, so any effect lives wholly in the COM object; the caller
        /// learns of a failure only as an exception raised from a failing HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern void InitGlobalSingleton();

        /// <summary>
        /// DllName and ClassName go by ref as BSTRs, so the COM side may replace the strings held
        /// in the caller's variables; SingletonThreadKey is in-only. The bool result comes back
        /// from a VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern bool EnsureServerSingletonIsRunning(
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string DllName,
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string ClassName,
                    [In] [MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);

        /// <summary>
        /// The key is the only argument and is passed in-only, so unlike
        /// EnsureServerSingletonIsRunning the caller's string variable is left as it was.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern bool DestroyServerSingleton([In] [MarshalAs(UnmanagedType.BStr)] string SingletonThreadKey);

        /// <summary>
        /// A bool and two 32-bit ints go by value; the BSTR result is converted into a new managed
        /// string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetServerStatus(
                    [In] bool IncludeClientList,
                    [In] int NewThreadPoolSize,
                    [In] int pStatusInfo);
    }
    #endregion

    #region CoClass cSimpleDOM

    /// <summary>
    /// cSimpleDOMClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("AC7FBDBF-8E37-40AB-B55D-83F484822CB4")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cSimpleDOMClass : _cSimpleDOM, cSimpleDOM, _cSimpleSax
    {
        /// <summary>
        /// get_XML and set_XML share one DispId, so together they form a single XML property whose
        /// value is marshaled as a SAFEARRAY.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027084)]
        public virtual extern System.Array get_XML();

        /// <summary>
        /// The setter takes its array by ref, so after the call the caller's variable may refer to
        /// an array the COM side supplied.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027084)]
        public virtual extern void set_XML([In] [Out] ref System.Array p0);

        /// <summary>
        /// FName is a ref BSTR and may be changed in the caller's variable on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern void OpenFromFile([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string FName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern int XMLLength();

        /// <summary>
        /// The result is an MSCodePages enum, marshaled as its underlying integer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern MSCodePages SuggestedCodePage();

        /// <summary>
        /// S goes by ref and a separate string is returned, so the caller can end up with a changed
        /// S as well as the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string EncodeXMLTokens([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string S);

        /// <summary>
        /// ParseXML and the callbacks below carry no DispId here, unlike the members of the same
        /// names in cSimpleSaxClass. CallBackObj is a ref _cSimpleSax interface pointer, and
        /// because this class implements _cSimpleSax an instance fits that parameter's type. From
        /// C#, the three optional ints may be omitted, in which case 0 is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool ParseXML(
                    [In] [Out] ref System.Array RawXML,
                    [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref _cSimpleSax CallBackObj,
                    [In] [Optional] int Level,
                    [In] [Optional] int TagStartPos,
                    [In] [Optional] int TagLength);

        /// <summary>
        /// SuggestedCodePage here is a plain int, whereas the SuggestedCodePage method above
        /// returns MSCodePages; a cast is needed to move between them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ParsingStarts(
                    [In] bool XMLIs16BitUnicode,
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string XMLEncodingAttribute,
                    [In] int SuggestedCodePage);

        /// <summary>
        /// The array goes by ref as a SAFEARRAY next to plain int arguments. Nothing in managed
        /// code checks that NamePos and NameLength fall inside it, so any range rule belongs to the
        /// COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ElementOpened(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength,
                    [In] int TagPos);

        /// <summary>
        /// Same shape as ElementOpened but without a tag position argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AttributeOpened(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AttributeContent(
                    [In] int Level,
                    [In] [Out] ref System.Array Content,
                    [In] int ContentPos,
                    [In] int ContentLength);

        /// <summary>
        /// IsDataSection is the only extra argument compared with AttributeContent.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ElementContent(
                    [In] int Level,
                    [In] [Out] ref System.Array Content,
                    [In] int ContentPos,
                    [In] int ContentLength,
                    [In] bool IsDataSection);

        /// <summary>
        /// ElementClosed takes TagLength where ElementOpened takes TagPos; the other arguments
        /// match.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ElementClosed(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength,
                    [In] int TagLength);
    }
    #endregion

    #region CoClass cSimpleSax

    /// <summary>
    /// cSimpleSaxClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("5F221363-E76A-420D-857C-CB9F4E0889D6")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cSimpleSaxClass : _cSimpleSax, cSimpleSax
    {
        /// <summary>
        /// This class implements _cSimpleSax itself, so an instance can also be handed in as
        /// CallBackObj. Omitted optional ints are passed as 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern bool ParseXML(
                    [In] [Out] ref System.Array RawXML,
                    [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref _cSimpleSax CallBackObj,
                    [In] [Optional] int Level,
                    [In] [Optional] int TagStartPos,
                    [In] [Optional] int TagLength);

        /// <summary>
        /// The callback DispIds run in steps of one from here to ElementClosed. Late-bound calls
        /// are matched by these numbers, so each must stay equal to the one in the type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern void ParsingStarts(
                    [In] bool XMLIs16BitUnicode,
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string XMLEncodingAttribute,
                    [In] int SuggestedCodePage);

        /// <summary>
        /// Name is passed by ref, so the COM side may replace the caller's array variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern void ElementOpened(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength,
                    [In] int TagPos);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern void AttributeOpened(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength);

        /// <summary>
        /// Content is passed by ref like Name in the callbacks above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void AttributeContent(
                    [In] int Level,
                    [In] [Out] ref System.Array Content,
                    [In] int ContentPos,
                    [In] int ContentLength);

        /// <summary>
        /// Differs from AttributeContent only by the trailing IsDataSection flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void ElementContent(
                    [In] int Level,
                    [In] [Out] ref System.Array Content,
                    [In] int ContentPos,
                    [In] int ContentLength,
                    [In] bool IsDataSection);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void ElementClosed(
                    [In] int Level,
                    [In] [Out] ref System.Array Name,
                    [In] int NamePos,
                    [In] int NameLength,
                    [In] int TagLength);
    }
    #endregion

    #region CoClass cSortedDictionary

    /// <summary>
    /// cSortedDictionaryClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("AA34932E-0AE3-4B7B-8F69-D097CC8CAECB")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cSortedDictionaryClass : _cSortedDictionary, cSortedDictionary
    {
        /// <summary>
        /// Count comes back as a 32-bit int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern int Count();

        /// <summary>
        /// UnmanagedType.Struct on an object marshals it as a VARIANT, and ref lets the COM side
        /// replace the caller's key object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern bool Exists([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// DispId 0 makes Item the default member, so late-bound callers can index the object
        /// without naming the property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_Item([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// let_Item and set_Item both use DispId 0 with get_Item: they are COM's by-value put and
        /// by-reference put for the same property, and the key and value both travel by ref as
        /// VARIANTs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0)]
        public virtual extern void let_Item(
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key,
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object p1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0)]
        public virtual extern void set_Item(
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key,
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object p1);

        /// <summary>
        /// ItemByIndex follows the same get/let/set pattern under its own DispId, keyed by a
        /// zero-based int instead of a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_ItemByIndex([In] int IdxZeroBased);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        public virtual extern void let_ItemByIndex(
                    [In] int IdxZeroBased,
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object p1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        public virtual extern void set_ItemByIndex(
                    [In] int IdxZeroBased,
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object p1);

        /// <summary>
        /// A getter with an extra optional bool; when a C# caller omits it, false is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027072)]
        public virtual extern int get_IndexByKey(
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key,
                    [In] [Optional] bool Force_EvenIfNonExistent);

        /// <summary>
        /// Item is optional; when omitted from C#, a missing-argument VARIANT is passed rather than
        /// an empty value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void Add(
                    [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key,
                    [In] [Out] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Item);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void Remove([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// Takes a zero-based int position, where Remove takes a VARIANT key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void RemoveByIndex([In] int IdxZeroBased);

        /// <summary>
        /// DispId -4 is the standard new-enum ID and the member is hidden. EnumIndex defaults to -1
        /// when omitted. The result is a VARIANT, not an IEnumerator, so the class does not offer
        /// IEnumerable to foreach.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Enumerator([In] [Out] [Optional] [DefaultParameterValue(-1)] ref int EnumIndex);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void RemoveAll();
    }
    #endregion

    #region CoClass cStringCompare

    /// <summary>
    /// cStringCompareClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("C492B3C7-E256-4649-B65A-68F83063DA1B")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cStringCompareClass : _cStringCompare, cStringCompare
    {
        /// <summary>
        /// Flags defaults to cmpStringSort and lcid to LOCALE_SYSTEM_DEFAULT when omitted. S1 and
        /// S2 go by ref, so either caller variable may be changed by the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern int CompareString(
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string S1,
                    [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string S2,
                    [In] CmpFlags Flags = CmpFlags.cmpStringSort,
                    [In] LCIDs lcid = LCIDs.LOCALE_SYSTEM_DEFAULT);

        /// <summary>
        /// SortID defaults to SORT_DEFAULT; the result is a plain int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern int MakeLCID(
                    [In] LangIDs LangID,
                    [In] SortIDs SortID = SortIDs.SORT_DEFAULT);
    }
    #endregion

    #region CoClass cTCPClient

    /// <summary>
    /// cTCPClientClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("C097C393-1D69-4E9A-8F74-FAAAED27C415")]
    [ComSourceInterfaces("zenvoRia.__cTCPClient\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cTCPClientClass : _cTCPClient, cTCPClient, __cTCPClient_Event
    {
        /// <summary>
        /// The ComSourceInterfaces attribute names the COM event interface, and implementing
        /// __cTCPClient_Event lets managed handlers subscribe to the object's events.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern int SocketCount();

        /// <summary>
        /// TimeOutSeconds and BufSize are optional; from C#, omitting them passes 0.0 and 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern int Connect(
                    [In] [MarshalAs(UnmanagedType.BStr)] string Host,
                    [In] int Port,
                    [In] [Optional] double TimeOutSeconds,
                    [In] [Optional] int BufSize);

        /// <summary>
        /// No buffer is marshaled here; pData crosses as a bare 32-bit int by value, next to the
        /// socket handle and the byte count.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern bool SendData(
                    [In] int hSocket,
                    [In] int pData,
                    [In] int BytesToSend);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern void CancelSend([In] int hSocket);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern int GetLastError([In] int hSocket);

        /// <summary>
        /// pDst crosses as a plain int like pData in SendData; PeekData defaults to false and
        /// SrcByteOffs to 0 when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern int GetData(
                    [In] int hSocket,
                    [In] int pDst,
                    [In] int DstBytes,
                    [In] [Optional] bool PeekData,
                    [In] [Optional] int SrcByteOffs);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void Disconnect([In] int hSocket);

        /// <summary>
        /// A BSTR goes in and a new managed string comes back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetIP([In] [MarshalAs(UnmanagedType.BStr)] string sHostName);
    }
    #endregion

    #region CoClass cTCPServer

    /// <summary>
    /// cTCPServerClass  CoClass help topic
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("15EBB049-7861-4A59-81BB-806B30B2FEF9")]
    [ComSourceInterfaces("zenvoRia.__cTCPServer\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cTCPServerClass : _cTCPServer, cTCPServer, __cTCPServer_Event
    {
        /// <summary>
        /// Events from __cTCPServer reach managed handlers through __cTCPServer_Event, as for
        /// cTCPClientClass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern int ConnectionCount();

        /// <summary>
        /// BufSize is optional and passes 0 when omitted; unlike Connect there is no timeout
        /// argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern int Listen(
                    [In] [MarshalAs(UnmanagedType.BStr)] string Host,
                    [In] int Port,
                    [In] [Optional] int BufSize);

        /// <summary>
        /// The BSTR result is converted into a new managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPeerHostIPAndPort([In] int hSocket);

        /// <summary>
        /// Same signature as the client's SendData: handle, data value and byte count all go by
        /// value as 32-bit ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern bool SendData(
                    [In] int hSocket,
                    [In] int pData,
                    [In] int BytesToSend);

        /// <summary>
        /// Matches the client's GetData, including the optional PeekData and SrcByteOffs defaults.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern int GetData(
                    [In] int hSocket,
                    [In] int pDst,
                    [In] int DstBytes,
                    [In] [Optional] bool PeekData,
                    [In] [Optional] int SrcByteOffs);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void Disconnect([In] int hSocket);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetIP([In] [MarshalAs(UnmanagedType.BStr)] string sHostName);
    }
    #endregion

    #region CoClass cTables

    /// <summary>
    /// cTablesClass  CoClass help topic
    /// </summary>
    [ComImport]
    [Guid("3D412EBE-2002-4B3E-8853-FD1B6B2B09B1")]
    [ClassInterface(ClassInterfaceType.None)]
    public class cTablesClass : _cTables, cTables, System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 marks the new-enum member. The custom marshaler wraps the COM enumerator as an
        /// IEnumerator, which is what lets foreach work on this IEnumerable class. The marshaler's
        /// assembly identity must resolve when the call runs. Unlike the other classes here,
        /// cTablesClass carries no TypeLibType creatable flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler" +
            ", CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11" +
            "d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    #endregion
}
#pragma warning restore 1591
