namespace zenvoRia
{
    using System.Runtime.InteropServices;

    // Coclass interfaces: the names callers use for the classes; each stands for the class's
    // default interface (and its events) and creates the class named in CoClass.
    [ComImport, Guid("8ECA3E50-F402-4381-A5B2-8FC5FB352537"), CoClass(typeof(cAttributeClass))]
    public interface cAttribute : _cAttribute { }

    [ComImport, Guid("F7691D96-3AB0-4E55-A0E3-48A84880DF32"), CoClass(typeof(cAttributesClass))]
    public interface cAttributes : _cAttributes { }

    [ComImport, Guid("8B21E57A-A718-4A4F-9619-72BCF8E36A7D"), CoClass(typeof(cCodePageMappingClass))]
    public interface cCodePageMapping : _cCodePageMapping { }

    [ComImport, Guid("DA1D7766-F710-44C7-9E7E-3DFB452F68D8"), CoClass(typeof(cCollectionClass))]
    public interface cCollection : _cCollection { }

    [ComImport, Guid("A1E35DD9-8CC8-4B68-BF3A-D034E23008E2"), CoClass(typeof(cColumnsClass))]
    public interface cColumns : _cColumns { }

    [ComImport, Guid("99A97B38-942F-41F8-9EE2-95A25F901B80"), CoClass(typeof(cCommandClass))]
    public interface cCommand : _cCommand { }

    [ComImport, Guid("C3874270-D457-429C-B72B-241A1BED9658"), CoClass(typeof(cConnectionClass))]
    public interface cConnection : _cConnection, __cConnection_Event { }

    [ComImport, Guid("7960DFA4-69ED-47B1-9CF4-BE5D8B6A2398"), CoClass(typeof(cConstructorClass))]
    public interface cConstructor : _cConstructor { }

    [ComImport, Guid("9555D75B-9A5E-425D-A93B-FD0750B9B5B1"), CoClass(typeof(cConverterClass))]
    public interface cConverter : _cConverter, __cConverter_Event { }

    [ComImport, Guid("013236A5-44D3-40C2-851A-10F6D75DEF62"), CoClass(typeof(cCryptClass))]
    public interface cCrypt : _cCrypt { }

    [ComImport, Guid("1B9F9018-DD6C-4A2B-819B-3CE2B0823BF8"), CoClass(typeof(cDataBaseClass))]
    public interface cDataBase : _cDataBase { }

    [ComImport, Guid("681FF5EA-BD1C-450A-B759-B6F8C3B6A145"), CoClass(typeof(cDataBasesClass))]
    public interface cDataBases : _cDataBases { }

    [ComImport, Guid("93581924-655D-4537-BC4C-11BA2F4C80A5"), CoClass(typeof(cDCClass))]
    public interface cDC : _cDC { }

    [ComImport, Guid("5123EB0C-BBAF-4388-B2C9-0F05FE0F629E"), CoClass(typeof(cDDBClass))]
    public interface cDDB : _cDDB { }

    [ComImport, Guid("69F71BE9-5D63-461E-9977-F76FEA1D75C3"), CoClass(typeof(cDIBClass))]
    public interface cDIB : _cDIB { }

    [ComImport, Guid("A4C0C164-E42F-402C-9246-D24821014E13"), CoClass(typeof(cElementClass))]
    public interface cElement : _cElement { }

    [ComImport, Guid("7585DE4D-E968-4E73-B422-7B15B8B53DA9"), CoClass(typeof(cElementsClass))]
    public interface cElements : _cElements { }

    [ComImport, Guid("C58CA281-19B5-4819-9082-EEBD2875D463"), CoClass(typeof(cEventCollectionClass))]
    public interface cEventCollection : _cEventCollection, __cEventCollection_Event { }

    [ComImport, Guid("21A60825-5B9F-45EE-8FDE-4AC0FFFCA6BA"), CoClass(typeof(cFactoryClass))]
    public interface cFactory : _cFactory { }

    [ComImport, Guid("E72C21A5-F0E3-4B8E-B1F1-86515C700214"), CoClass(typeof(cFieldClass))]
    public interface cField : _cField { }

    [ComImport, Guid("C29C6E50-9E44-4F85-B9EB-561533CBA16A"), CoClass(typeof(cFieldsClass))]
    public interface cFields : _cFields { }

    [ComImport, Guid("A265C0B7-F0B3-4156-B1B4-5E86773BC1ED"), CoClass(typeof(cFormulaClass))]
    public interface cFormula : _cFormula { }

    [ComImport, Guid("00E11F32-F191-4300-B0CD-C9F89CDA76B9"), CoClass(typeof(cIndexesClass))]
    public interface cIndexes : _cIndexes { }

    [ComImport, Guid("E6D9F225-5203-49F2-AD92-ED2F1A62C3FE"), CoClass(typeof(cOOActionApprovalClass))]
    public interface cOOActionApproval : _cOOActionApproval { }

    [ComImport, Guid("914A8F0E-4253-44D0-89F9-2AEA8651DA9E"), CoClass(typeof(cOOEmbedClass))]
    public interface cOOEmbed : _cOOEmbed, __cOOEmbed_Event { }

    [ComImport, Guid("DE82D18A-BADE-4666-8080-36C8B805E3A5"), CoClass(typeof(cOOEventListenerClass))]
    public interface cOOEventListener : _cOOEventListener, __cOOEventListener_Event { }

    [ComImport, Guid("1B00AB48-F1EB-4BED-B09E-E434EC40F691"), CoClass(typeof(cRecordsetClass))]
    public interface cRecordset : _cRecordset, __cRecordset_Event { }

    [ComImport, Guid("76789067-DEEF-409E-8068-D1451EF42BFF"), CoClass(typeof(cReportDocumentClass))]
    public interface cReportDocument : _cReportDocument { }

    [ComImport, Guid("CAFC43DD-458E-41C2-AC6A-588B11AA317F"), CoClass(typeof(cReportPageClass))]
    public interface cReportPage : _cReportPage { }

    [ComImport, Guid("7FC14BFA-2AC9-4C44-B765-EA9CD998D4B5"), CoClass(typeof(cRPCConnectionClass))]
    public interface cRPCConnection : _cRPCConnection, __cRPCConnection_Event { }

    [ComImport, Guid("E9C49798-EEBC-4352-B32B-D4D57DC08DB0"), CoClass(typeof(cRPCListenerClass))]
    public interface cRPCListener : _cRPCListener { }

    [ComImport, Guid("F14F352D-D84F-434F-AB34-219D38D4517E"), CoClass(typeof(cRPCListenerThreadClass))]
    public interface cRPCListenerThread : _cRPCListenerThread { }

    [ComImport, Guid("A34FA19F-F556-49B1-9B8B-B2E7641BA4A2"), CoClass(typeof(cSelectCommandClass))]
    public interface cSelectCommand : _cSelectCommand { }

    [ComImport, Guid("E51CD2BF-E407-4BB2-A4EE-70299FCD7151"), CoClass(typeof(cServerCommandsClass))]
    public interface cServerCommands : _cServerCommands { }

    [ComImport, Guid("9CF67EDD-6FE7-464B-9B04-CF7647DA48B5"), CoClass(typeof(cSimpleDOMClass))]
    public interface cSimpleDOM : _cSimpleDOM { }

    [ComImport, Guid("94497745-5C1C-4183-BD10-FE402A90779E"), CoClass(typeof(cSimpleSaxClass))]
    public interface cSimpleSax : _cSimpleSax { }

    [ComImport, Guid("0916DACD-42D5-49DA-A27F-1D538068A7C7"), CoClass(typeof(cSortedDictionaryClass))]
    public interface cSortedDictionary : _cSortedDictionary { }

    [ComImport, Guid("667E43E0-0591-45CE-867E-5F617B4DF6D6"), CoClass(typeof(cStringCompareClass))]
    public interface cStringCompare : _cStringCompare { }

    [ComImport, Guid("7EB3B042-B101-441E-B656-7AA6476DBAF1"), CoClass(typeof(cTablesClass))]
    public interface cTables : _cTables { }

    [ComImport, Guid("E1209951-FEAD-46B5-9302-118BB3DE4D59"), CoClass(typeof(cTCPClientClass))]
    public interface cTCPClient : _cTCPClient, __cTCPClient_Event { }

    [ComImport, Guid("CC8D39B2-489F-48C2-B140-6A8924D0AAA2"), CoClass(typeof(cTCPServerClass))]
    public interface cTCPServer : _cTCPServer, __cTCPServer_Event { }

    [ComImport, Guid("BF6D6675-9DF4-4A75-A308-8494B09DAB34"), CoClass(typeof(cThreadHandlerClass))]
    public interface cThreadHandler : _cThreadHandler, __cThreadHandler_Event { }

    [ComImport, Guid("F57263F8-AD0E-4389-A49F-ECD178BA3F30"), CoClass(typeof(cThreadMethodsClass))]
    public interface cThreadMethods : _cThreadMethods { }

    [ComImport, Guid("9366DA0A-4849-4DF7-A294-74EA57CA9D73"), CoClass(typeof(cThreadProxyClass))]
    public interface cThreadProxy : _cThreadProxy { }

    [ComImport, Guid("FAE44CDF-9BFB-4D86-87F6-9F840AB1A244"), CoClass(typeof(cTimerClass))]
    public interface cTimer : _cTimer, __cTimer_Event { }

    [ComImport, Guid("8921814C-0D87-422F-9958-110C86945890"), CoClass(typeof(cTriggersClass))]
    public interface cTriggers : _cTriggers { }

    [ComImport, Guid("05A59717-BC53-4137-91CE-13E6BCF87B4E"), CoClass(typeof(cUDFMethodsClass))]
    public interface cUDFMethods : _cUDFMethods { }

    [ComImport, Guid("C0D7B912-EDF8-40B3-B26C-7FB8677553B0"), CoClass(typeof(cUDPClass))]
    public interface cUDP : _cUDP, __cUDP_Event { }

    [ComImport, Guid("B479EC1E-CD99-45C0-A6D1-ACFA6F555856"), CoClass(typeof(cViewsClass))]
    public interface cViews : _cViews { }

    [ComImport, Guid("4EA83C5C-C86D-45D6-A320-E24A84C7F38C"), CoClass(typeof(IAggregateFunctionClass))]
    public interface IAggregateFunction : _IAggregateFunction { }

    // _ICollation's interface id is not in the part, so this one is no ComImport coclass interface.
    public interface ICollation : _ICollation { }

    [ComImport, Guid("A219A818-DE7F-4378-A5BA-9452B9BD1EB0"), CoClass(typeof(IFunctionClass))]
    public interface IFunction : _IFunction { }

    // Event interfaces. Events are subscribed through the providers' add_ and remove_ methods,
    // so these declare none.
    [ComEventInterface(typeof(__cConnection), typeof(__cConnection_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cConnection_Event { }

    [ComEventInterface(typeof(__cConverter), typeof(__cConverter_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cConverter_Event { }

    [ComVisible(false), TypeLibType(16)]
    public interface __cEventCollection_Event { }

    [ComEventInterface(typeof(__cOOEmbed), typeof(__cOOEmbed_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cOOEmbed_Event { }

    [ComEventInterface(typeof(__cOOEventListener), typeof(__cOOEventListener_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cOOEventListener_Event { }

    [ComEventInterface(typeof(__cRecordset), typeof(__cRecordset_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cRecordset_Event { }

    [ComVisible(false), TypeLibType(16)]
    public interface __cRPCConnection_Event { }

    [ComEventInterface(typeof(__cTCPClient), typeof(__cTCPClient_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cTCPClient_Event { }

    [ComEventInterface(typeof(__cTCPServer), typeof(__cTCPServer_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cTCPServer_Event { }

    [ComVisible(false), TypeLibType(16)]
    public interface __cThreadHandler_Event { }

    [ComEventInterface(typeof(__cTimer), typeof(__cTimer_EventProvider)), ComVisible(false), TypeLibType(16)]
    public interface __cTimer_Event { }

    [ComVisible(false), TypeLibType(16)]
    public interface __cUDP_Event { }

    // The collation callback's default interface; its interface id is not in the part.
    public interface _ICollation
    {
        [DispId(0x60030001)]
        int CallbackCollate([In] int ZeroBasedNameIndex, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S1, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S2);
    }

    // Returned by _cRPCConnection.GetServerStatus, _cFactory.regfree and MapXMLEncodingString;
    // their members and ids are not in the part.
    public interface cRPCStatusInfo { }

    public interface cRegFree { }

    public enum MSCodePages { }

    [ComImport, Guid("0266A486-A661-468C-B171-F9AF70108C5A"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __cOOEmbed
    {
        [DispId(1)]
        void DocEvents([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object objParam);
    }

    [ComVisible(false)]
    public delegate void __cOOEmbed_DocEventsEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object objParam);

    [ComVisible(false)]
    public delegate void __cOOEventListener_DocEventEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Source);

    [ComVisible(false)]
    public delegate void __cTCPClient_SockErrorEventHandler([In] int hSocket, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ErrString);

    [ComVisible(false)]
    public delegate void __cTCPServer_SockErrorEventHandler([In] int hSocket, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ErrString);

    [ComVisible(false)]
    public delegate void __cConnection_CommitForSavePointCompleteEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SavePointName);

    [ComVisible(false)]
    public delegate void __cConnection_SavePointReleasedEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SavePointName);

    [ComVisible(false)]
    public delegate void __cConnection_RollbackToSavePointCompleteEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SavePointName);

    [ComVisible(false)]
    public delegate void __cConverter_SchemaProgressEventHandler([In, MarshalAs(UnmanagedType.BStr)] string TableName, [In] int TablesCount, [In] int TablesCreated);

    [ComVisible(false)]
    public delegate void __cConverter_InsertProgressEventHandler([In, MarshalAs(UnmanagedType.BStr)] string TableName, [In] int RecordCount, [In] int RecordsInserted);

    [ComVisible(false)]
    public delegate void __cConverter_IndexProgressEventHandler([In, MarshalAs(UnmanagedType.BStr)] string TableName, [In, MarshalAs(UnmanagedType.BStr)] string IndexName, [In] int IndexesCount, [In] int IndexesCreated);

    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __cConverter_SinkHelper : __cConverter
    {
        public __cConverter_SchemaProgressEventHandler m_SchemaProgressDelegate;

        public __cConverter_InsertProgressEventHandler m_InsertProgressDelegate;

        public __cConverter_IndexProgressEventHandler m_IndexProgressDelegate;

        public int m_dwCookie;

        public void SchemaProgress(string TableName, int TablesCount, int TablesCreated)
        {
            if (this.m_SchemaProgressDelegate != null)
            {
                this.m_SchemaProgressDelegate(TableName, TablesCount, TablesCreated);
            }
        }

        public void InsertProgress(string TableName, int RecordCount, int RecordsInserted)
        {
            if (this.m_InsertProgressDelegate != null)
            {
                this.m_InsertProgressDelegate(TableName, RecordCount, RecordsInserted);
            }
        }

        public void IndexProgress(string TableName, string IndexName, int IndexesCount, int IndexesCreated)
        {
            if (this.m_IndexProgressDelegate != null)
            {
                this.m_IndexProgressDelegate(TableName, IndexName, IndexesCount, IndexesCreated);
            }
        }

        internal __cConverter_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
}
