namespace ESClientOpt11
{
    using System.Runtime.InteropServices;

    // Coclass interfaces: the names callers use for ConnectClass, CMyEventClass and ShapeXMLClass.
    [ComImport]
    [Guid("C15FBB14-26DE-476B-AF2F-593599AC5026")]
    [CoClass(typeof(ConnectClass))]
    public interface Connect : _Connect, __Connect_Event
    {
    }

    [ComImport]
    [Guid("99D0C941-9336-4676-8059-226E7305A3A4")]
    [CoClass(typeof(CMyEventClass))]
    public interface CMyEvent : _CMyEvent, __CMyEvent_Event
    {
    }

    // ShapeXMLClass's default interface; its id is not in the part, and its member is the class's.
    public interface _ShapeXML
    {
    }

    public interface ShapeXML : _ShapeXML
    {
    }

    // Event interfaces. Events are subscribed through the providers' add_ and remove_ methods, so
    // these declare none.
    [ComEventInterface(typeof(__Connect), typeof(__Connect_EventProvider))]
    [ComVisible(false)]
    [TypeLibType(16)]
    public interface __Connect_Event
    {
    }

    [ComEventInterface(typeof(__CMyEvent), typeof(__CMyEvent_EventProvider))]
    [ComVisible(false)]
    [TypeLibType(16)]
    public interface __CMyEvent_Event
    {
    }

    // The event source interfaces, in the shapes of their sink helpers' methods.
    [ComImport]
    [Guid("4EC3FC3C-B56E-44C1-B7BC-1C356C97E82A")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(4112)]
    public interface __Connect
    {
        void closeMe();
        void PopTmpProp(string a, ref string b, short c);
        void popTmpNew(string a, ref string b, ref string c, ref string d, bool e);
        void PopDefineFlds(ref int a, string b, string c, string d, bool e);
        void PopTables(string a, ref bool b, ref string c);
        void PopWorkflow(string a, string b);
        void PopRules(string a, string b);
        void ChgOption(ref string a);
        void WorkBench();
        void RelaDocs(string a, string b, ref object c);
        void logout();
        void CasePurview(int a, ref bool b, ref bool c);
        void PrevPage(int a, bool b);
        void NextPage(int a, bool b);
        void PopTmpOpen(ref bool a, ref string b, ref string c, ref string d);
        void PopTmpSaveChoice(string a, bool b, short c, ref string d, ref bool e, ref string f, ref bool g, ref short h, ref short i);
        void RefreshWorkBench(short a, int b);
    }

    [ComImport]
    [Guid("EAD7F945-25FA-4117-B850-D84AC37342AA")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(4112)]
    public interface __CMyEvent
    {
        void Say(string a);
        void WorksheetSelectionChange(string a);
        void General(object a, object b, object c);
        void OpenCellSelector(string a);
        void AfterCaseSave(string a, ref bool b, object c);
        void BookClosed(object a);
        void BookOpenFailed(object a);
    }

    public delegate void __Connect_closeMeEventHandler();
    public delegate void __Connect_PopTmpPropEventHandler(string a, ref string b, short c);
    public delegate void __Connect_popTmpNewEventHandler(string a, ref string b, ref string c, ref string d, bool e);
    public delegate void __Connect_PopDefineFldsEventHandler(ref int a, string b, string c, string d, bool e);
    public delegate void __Connect_PopTablesEventHandler(string a, ref bool b, ref string c);
    public delegate void __Connect_PopWorkflowEventHandler(string a, string b);
    public delegate void __Connect_PopRulesEventHandler(string a, string b);
    public delegate void __Connect_ChgOptionEventHandler(ref string a);
    public delegate void __Connect_WorkBenchEventHandler();
    public delegate void __Connect_RelaDocsEventHandler(string a, string b, ref object c);
    public delegate void __Connect_logoutEventHandler();
    public delegate void __Connect_CasePurviewEventHandler(int a, ref bool b, ref bool c);
    public delegate void __Connect_PrevPageEventHandler(int a, bool b);
    public delegate void __Connect_NextPageEventHandler(int a, bool b);
    public delegate void __Connect_PopTmpOpenEventHandler(ref bool a, ref string b, ref string c, ref string d);
    public delegate void __Connect_PopTmpSaveChoiceEventHandler(string a, bool b, short c, ref string d, ref bool e, ref string f, ref bool g, ref short h, ref short i);
    public delegate void __Connect_RefreshWorkBenchEventHandler(short a, int b);

    public delegate void __CMyEvent_SayEventHandler(string a);
    public delegate void __CMyEvent_WorksheetSelectionChangeEventHandler(string a);
    public delegate void __CMyEvent_GeneralEventHandler(object a, object b, object c);
    public delegate void __CMyEvent_OpenCellSelectorEventHandler(string a);
    public delegate void __CMyEvent_AfterCaseSaveEventHandler(string a, ref bool b, object c);
    public delegate void __CMyEvent_BookClosedEventHandler(object a);
    public delegate void __CMyEvent_BookOpenFailedEventHandler(object a);
}
