/*
 * Receives callbacks for the seventeen methods of the __Connect source interface and forwards each
 * one to the .NET delegate stored for it. An instance stays silent for every event whose delegate
 * field is null. Many of the callbacks take by-reference arguments, so values written by a handler
 * flow back to the COM caller.
 */
namespace ESClientOpt11
{
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Diagnostics.CodeAnalysis;
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Hidden from the type library and without a class interface, the sink is visible to COM only
    /// as __Connect. Any of its seventeen public delegate fields can be set, and each one is called
    /// only by the method of the same event.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __Connect_SinkHelper : ESClientOpt11.__Connect
    {
        
        /// <summary>
        /// Called by closeMe with no arguments. When it is null, the event is dropped.
        /// </summary>
        public ESClientOpt11.__Connect_closeMeEventHandler m_closeMeDelegate;
        
        public ESClientOpt11.__Connect_PopTmpPropEventHandler m_PopTmpPropDelegate;
        
        public ESClientOpt11.__Connect_popTmpNewEventHandler m_popTmpNewDelegate;
        
        public ESClientOpt11.__Connect_PopDefineFldsEventHandler m_PopDefineFldsDelegate;
        
        public ESClientOpt11.__Connect_PopTablesEventHandler m_PopTablesDelegate;
        
        public ESClientOpt11.__Connect_PopWorkflowEventHandler m_PopWorkflowDelegate;
        
        public ESClientOpt11.__Connect_PopRulesEventHandler m_PopRulesDelegate;
        
        public ESClientOpt11.__Connect_ChgOptionEventHandler m_ChgOptionDelegate;
        
        public ESClientOpt11.__Connect_WorkBenchEventHandler m_WorkBenchDelegate;
        
        public ESClientOpt11.__Connect_RelaDocsEventHandler m_RelaDocsDelegate;
        
        public ESClientOpt11.__Connect_logoutEventHandler m_logoutDelegate;
        
        public ESClientOpt11.__Connect_CasePurviewEventHandler m_CasePurviewDelegate;
        
        public ESClientOpt11.__Connect_PrevPageEventHandler m_PrevPageDelegate;
        
        public ESClientOpt11.__Connect_NextPageEventHandler m_NextPageDelegate;
        
        public ESClientOpt11.__Connect_PopTmpOpenEventHandler m_PopTmpOpenDelegate;
        
        public ESClientOpt11.__Connect_PopTmpSaveChoiceEventHandler m_PopTmpSaveChoiceDelegate;
        
        public ESClientOpt11.__Connect_RefreshWorkBenchEventHandler m_RefreshWorkBenchDelegate;
        
        /// <summary>
        /// Cookie field, public and 0 after construction. It is stored with the sink so that the
        /// connection made for it can later be unadvised with this value.
        /// </summary>
        public int m_dwCookie;
        
        public void closeMe()
        {
            if ((this.m_closeMeDelegate != null))
            {
                this.m_closeMeDelegate();
            }
        }
        
        /// <summary>
        /// b is passed by reference, so the handler can replace the string the COM caller sees
        /// after the call. a and c are input only.
        /// </summary>
        public void PopTmpProp(string a, ref string b, short c)
        {
            if ((this.m_PopTmpPropDelegate != null))
            {
                this.m_PopTmpPropDelegate(a, ref b, c);
            }
        }
        
        /// <summary>
        /// Three of the five arguments are by reference. With no handler set, b, c and d return to
        /// the caller unchanged.
        /// </summary>
        public void popTmpNew(string a, ref string b, ref string c, ref string d, bool e)
        {
            if ((this.m_popTmpNewDelegate != null))
            {
                this.m_popTmpNewDelegate(a, ref b, ref c, ref d, e);
            }
        }
        
        public void PopDefineFlds(ref int a, string b, string c, string d, bool e)
        {
            if ((this.m_PopDefineFldsDelegate != null))
            {
                this.m_PopDefineFldsDelegate(ref a, b, c, d, e);
            }
        }
        
        /// <summary>
        /// Both b and c are by reference, so a handler can return a flag and a string together.
        /// </summary>
        public void PopTables(string a, ref bool b, ref string c)
        {
            if ((this.m_PopTablesDelegate != null))
            {
                this.m_PopTablesDelegate(a, ref b, ref c);
            }
        }
        
        public void PopWorkflow(string a, string b)
        {
            if ((this.m_PopWorkflowDelegate != null))
            {
                this.m_PopWorkflowDelegate(a, b);
            }
        }
        
        public void PopRules(string a, string b)
        {
            if ((this.m_PopRulesDelegate != null))
            {
                this.m_PopRulesDelegate(a, b);
            }
        }
        
        /// <summary>
        /// The single argument is by reference, so ChgOption's handler can hand a changed string
        /// back to the COM caller.
        /// </summary>
        public void ChgOption(ref string a)
        {
            if ((this.m_ChgOptionDelegate != null))
            {
                this.m_ChgOptionDelegate(ref a);
            }
        }
        
        public void WorkBench()
        {
            if ((this.m_WorkBenchDelegate != null))
            {
                this.m_WorkBenchDelegate();
            }
        }
        
        public void RelaDocs(string a, string b, ref object c)
        {
            if ((this.m_RelaDocsDelegate != null))
            {
                this.m_RelaDocsDelegate(a, b, ref c);
            }
        }
        
        public void logout()
        {
            if ((this.m_logoutDelegate != null))
            {
                this.m_logoutDelegate();
            }
        }
        
        /// <summary>
        /// a is input only. Both flags are by reference, so whatever the handler leaves in b and c
        /// is what the caller reads.
        /// </summary>
        public void CasePurview(int a, ref bool b, ref bool c)
        {
            if ((this.m_CasePurviewDelegate != null))
            {
                this.m_CasePurviewDelegate(a, ref b, ref c);
            }
        }
        
        public void PrevPage(int a, bool b)
        {
            if ((this.m_PrevPageDelegate != null))
            {
                this.m_PrevPageDelegate(a, b);
            }
        }
        
        public void NextPage(int a, bool b)
        {
            if ((this.m_NextPageDelegate != null))
            {
                this.m_NextPageDelegate(a, b);
            }
        }
        
        /// <summary>
        /// Every argument is by reference. The handler supplies all four values, and without a
        /// handler the caller gets back exactly what it sent.
        /// </summary>
        public void PopTmpOpen(ref bool a, ref string b, ref string c, ref string d)
        {
            if ((this.m_PopTmpOpenDelegate != null))
            {
                this.m_PopTmpOpenDelegate(ref a, ref b, ref c, ref d);
            }
        }
        
        /// <summary>
        /// The first three arguments are input only. The last six are by reference and carry the
        /// handler's answers back, in the same order, to the COM caller.
        /// </summary>
        public void PopTmpSaveChoice(string a, bool b, short c, ref string d, ref bool e, ref string f, ref bool g, ref short h, ref short i)
        {
            if ((this.m_PopTmpSaveChoiceDelegate != null))
            {
                this.m_PopTmpSaveChoiceDelegate(a, b, c, ref d, ref e, ref f, ref g, ref h, ref i);
            }
        }
        
        public void RefreshWorkBench(short a, int b)
        {
            if ((this.m_RefreshWorkBenchDelegate != null))
            {
                this.m_RefreshWorkBenchDelegate(a, b);
            }
        }
        
        /// <summary>
        /// Internal constructor. Every delegate starts null, so the sink ignores all events until a
        /// field is assigned.
        /// </summary>
        internal __Connect_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_closeMeDelegate = null;
            this.m_PopTmpPropDelegate = null;
            this.m_popTmpNewDelegate = null;
            this.m_PopDefineFldsDelegate = null;
            this.m_PopTablesDelegate = null;
            this.m_PopWorkflowDelegate = null;
            this.m_PopRulesDelegate = null;
            this.m_ChgOptionDelegate = null;
            this.m_WorkBenchDelegate = null;
            this.m_RelaDocsDelegate = null;
            this.m_logoutDelegate = null;
            this.m_CasePurviewDelegate = null;
            this.m_PrevPageDelegate = null;
            this.m_NextPageDelegate = null;
            this.m_PopTmpOpenDelegate = null;
            this.m_PopTmpSaveChoiceDelegate = null;
            this.m_RefreshWorkBenchDelegate = null;
        }
    }
}
