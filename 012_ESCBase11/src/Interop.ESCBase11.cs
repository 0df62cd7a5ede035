#pragma warning disable 1591

namespace ESCBase11
{
    /// <summary>
    /// Declares no members; the provider implements it, and subscription happens through the
    /// provider's add_ and remove_ methods.
    /// </summary>
    public interface __CM_Event
    {
    }
    
    /// <summary>
    /// Each delegate below matches one callback. A subscriber passes one to the provider's add_
    /// method of the same name and must pass an equal delegate to remove_ to end that subscription.
    /// </summary>
    public delegate void __CM_NewCaseEventHandler(string a);
    
    public delegate void __CM_OpenCaseEventHandler(string a, bool b);
    
    public delegate void __CM_dealWiEventHandler(string a, string b);
    
    public delegate void __CM_openWiEventHandler(string a, string b);
    
    public delegate void __CM_OpenTmpEventHandler();
    
    public delegate void __CM_NewTmpEventHandler();
    
    public delegate void __CM_ResaveCaseEventHandler(string a, ref bool b);
    
    public delegate void __CM_PopNFSUIEventHandler();
    
    public delegate void __CM_OpenDefaultTmpEventHandler();
    
    public delegate void __CM_ExportExlEventHandler(string a, Scripting.Dictionary b);
    
    public delegate void __CM_PrintRepEventHandler(ref string a, ref string b);
    
    public delegate void __CM_SaveAsRepEventHandler(ref string a, ref string b, ref int c);
    
    public delegate void __CM_ReturnFromPopDateEventHandler(object a);
    
    public delegate void __CM_ReturnFromTreeEventHandler(object a);
    
    public delegate void __CM_ReturnFromListEventHandler(ref object a);
    
    public delegate void __CM_ImportDataEventHandler(string a, ref Scripting.Dictionary b);
    
    public delegate void __CM_connClosedEventHandler();
    
    public delegate void __CM_ReadXlsDataEventHandler(string a, ref object b);
    
    public delegate void __CM_popTmpPropEventHandler(string a, string b, short c);
    
    /// <summary>
    /// One instance exists per subscription. Each holds the cookie from its own Advise call and has
    /// exactly one delegate field set, the one for the event it was created for. All other fields
    /// stay null, which lets each remove_ method tell its own helpers apart from those of other
    /// events.
    /// </summary>
#if false // a second copy of __CM_SinkHelper.cs's class, without its sink methods: that one is built
    internal sealed class __CM_SinkHelper
    {
        /// <summary>
        /// Cookie returned by Advise. Unadvise needs it to end this one connection, so it must not
        /// change after it is set.
        /// </summary>
        internal int m_dwCookie;
        
        internal __CM_NewCaseEventHandler m_NewCaseDelegate;
        
        internal __CM_OpenCaseEventHandler m_OpenCaseDelegate;
        
        internal __CM_dealWiEventHandler m_dealWiDelegate;
        
        internal __CM_openWiEventHandler m_openWiDelegate;
        
        internal __CM_OpenTmpEventHandler m_OpenTmpDelegate;
        
        internal __CM_NewTmpEventHandler m_NewTmpDelegate;
        
        internal __CM_ResaveCaseEventHandler m_ResaveCaseDelegate;
        
        internal __CM_PopNFSUIEventHandler m_PopNFSUIDelegate;
        
        internal __CM_OpenDefaultTmpEventHandler m_OpenDefaultTmpDelegate;
        
        internal __CM_ExportExlEventHandler m_ExportExlDelegate;
        
        internal __CM_PrintRepEventHandler m_PrintRepDelegate;
        
        internal __CM_SaveAsRepEventHandler m_SaveAsRepDelegate;
        
        internal __CM_ReturnFromPopDateEventHandler m_ReturnFromPopDateDelegate;
        
        internal __CM_ReturnFromTreeEventHandler m_ReturnFromTreeDelegate;
        
        internal __CM_ReturnFromListEventHandler m_ReturnFromListDelegate;
        
        internal __CM_ImportDataEventHandler m_ImportDataDelegate;
        
        internal __CM_connClosedEventHandler m_connClosedDelegate;
        
        internal __CM_ReadXlsDataEventHandler m_ReadXlsDataDelegate;
        
        internal __CM_popTmpPropEventHandler m_popTmpPropDelegate;
    }
    
#endif
    
    internal sealed partial class __CM_EventProvider : __CM_Event, System.IDisposable
    {
        /// <summary>
        /// Set once by the constructor and kept for the life of the provider. Init queries it again
        /// each time the connection point is rebuilt.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// One entry per live subscription, in the order they were added. It is null before the
        /// first subscription and again after the last one is removed, always together with
        /// m_ConnectionPoint.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add_ call and again after the last subscription is removed. A null
        /// value is what tells add_ to run Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the event interface and starts an empty helper list.
        /// If FindConnectionPoint throws, neither field is assigned, so the next add_ call tries
        /// again.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // Interface identifier handed to FindConnectionPoint. The byte-array Guid constructor
            // requires exactly 16 bytes.
            System.Guid tmp = new System.Guid(new byte[] {
                        148,
                        48,
                        54,
                        111,
                        99,
                        148,
                        136,
                        66,
                        186,
                        132,
                        126,
                        86,
                        5,
                        138,
                        47,
                        233});
            // The container picks the connection point by this identifier, so the bytes above must
            // not change.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = pCP;
            // Created only after the connection point is found. This keeps the list and the
            // connection point either both set or both null.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes to NewCase. Every call opens a separate connection, so adding the same
        /// handler twice gives two connections, and it takes two removals to end both.
        /// </summary>
        public void add_NewCase(__CM_NewCaseEventHandler handler)
        {
            // Locks on this instance, so all add_ and remove_ calls on one provider run one at a
            // time.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    // First subscription, or first one after the last was removed: the connection
                    // point is looked up again.
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                // If Advise throws, the helper is never added to the list, and the finally block
                // still releases the lock.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_NewCaseDelegate = handler;
                // The list holds the helper, which keeps it reachable for as long as the
                // subscription lasts.
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Ends one NewCase subscription, the earliest one added whose delegate equals the handler.
        /// Passing null, or a handler that is not subscribed, changes nothing. After the last
        /// subscription is gone this method does nothing until add_ runs again, because the list is
        /// then null.
        /// </summary>
        public void remove_NewCase(__CM_NewCaseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    // Count is read before removal. Breaking straight after RemoveAt keeps the
                    // loop from reading past the shortened list.
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Helpers created for other events have this field null and are skipped.
                        if ((((helper.m_NewCaseDelegate != null) 
                                    && helper.m_NewCaseDelegate.Equals(handler)) 
                                    == true))
                        {
                            // The helper is dropped from the list before Unadvise. If Unadvise
                            // throws, the helper is already gone from the list.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Count is the size before removal. A value of 1 means the list is now
                            // empty. For example, with 3 helpers, removing one leaves 2 and the
                            // connection point is kept. With 1 helper, it is released.
                            if ((count <= 1))
                            {
                                // After the runtime wrapper is released it must not be used again,
                                // so the field is cleared next.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Clearing the list together with the connection point keeps the
                                // two in step. The next add_ call rebuilds both through Init.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to OpenCase. Locking, lazy Init and one connection per call work as in
        /// add_NewCase.
        /// </summary>
        public void add_OpenCase(__CM_OpenCaseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OpenCaseDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Ends the earliest OpenCase subscription equal to the handler. Teardown happens when the
        /// last helper of any event is removed.
        /// </summary>
        public void remove_OpenCase(__CM_OpenCaseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_OpenCaseDelegate != null) 
                                    && helper.m_OpenCaseDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to dealWi with its own connection per call.
        /// </summary>
        public void add_dealWi(__CM_dealWiEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_dealWiDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one dealWi subscription. Helpers for other events do not match, because their
        /// m_dealWiDelegate is null.
        /// </summary>
        public void remove_dealWi(__CM_dealWiEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_dealWiDelegate != null) 
                                    && helper.m_dealWiDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to openWi with its own connection per call.
        /// </summary>
        public void add_openWi(__CM_openWiEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_openWiDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first matching openWi subscription. Later equal ones stay connected.
        /// </summary>
        public void remove_openWi(__CM_openWiEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_openWiDelegate != null) 
                                    && helper.m_openWiDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to OpenTmp. The handler receives two strings per callback.
        /// </summary>
        public void add_OpenTmp(__CM_OpenTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OpenTmpDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one OpenTmp subscription. Delegate equality decides the match, so a delegate
        /// built from the same method and target counts as equal.
        /// </summary>
        public void remove_OpenTmp(__CM_OpenTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_OpenTmpDelegate != null) 
                                    && helper.m_OpenTmpDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to NewTmp with its own connection per call.
        /// </summary>
        public void add_NewTmp(__CM_NewTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_NewTmpDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one NewTmp subscription. It releases the connection point only if this was the
        /// last helper in the list.
        /// </summary>
        public void remove_NewTmp(__CM_NewTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_NewTmpDelegate != null) 
                                    && helper.m_NewTmpDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ResaveCase. Its handler receives an object rather than a string.
        /// </summary>
        public void add_ResaveCase(__CM_ResaveCaseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ResaveCaseDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ResaveCase subscription, matched by delegate equality.
        /// </summary>
        public void remove_ResaveCase(__CM_ResaveCaseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ResaveCaseDelegate != null) 
                                    && helper.m_ResaveCaseDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to PopNFSUI with its own connection per call.
        /// </summary>
        public void add_PopNFSUI(__CM_PopNFSUIEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopNFSUIDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one PopNFSUI subscription. Null or unknown handlers leave the list unchanged.
        /// </summary>
        public void remove_PopNFSUI(__CM_PopNFSUIEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_PopNFSUIDelegate != null) 
                                    && helper.m_PopNFSUIDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to OpenDefaultTmp with its own connection per call.
        /// </summary>
        public void add_OpenDefaultTmp(__CM_OpenDefaultTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OpenDefaultTmpDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one OpenDefaultTmp subscription, earliest match first.
        /// </summary>
        public void remove_OpenDefaultTmp(__CM_OpenDefaultTmpEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_OpenDefaultTmpDelegate != null) 
                                    && helper.m_OpenDefaultTmpDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ExportExl with its own connection per call.
        /// </summary>
        public void add_ExportExl(__CM_ExportExlEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExportExlDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ExportExl subscription. It does nothing once the list has been cleared.
        /// </summary>
        public void remove_ExportExl(__CM_ExportExlEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ExportExlDelegate != null) 
                                    && helper.m_ExportExlDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to PrintRep with its own connection per call.
        /// </summary>
        public void add_PrintRep(__CM_PrintRepEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PrintRepDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one PrintRep subscription, matched by delegate equality.
        /// </summary>
        public void remove_PrintRep(__CM_PrintRepEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_PrintRepDelegate != null) 
                                    && helper.m_PrintRepDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to SaveAsRep with its own connection per call.
        /// </summary>
        public void add_SaveAsRep(__CM_SaveAsRepEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_SaveAsRepDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one SaveAsRep subscription. The connection point is released only when the list
        /// empties.
        /// </summary>
        public void remove_SaveAsRep(__CM_SaveAsRepEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_SaveAsRepDelegate != null) 
                                    && helper.m_SaveAsRepDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ReturnFromPopDate. The handler receives three strings per callback.
        /// </summary>
        public void add_ReturnFromPopDate(__CM_ReturnFromPopDateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ReturnFromPopDateDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ReturnFromPopDate subscription, earliest match first.
        /// </summary>
        public void remove_ReturnFromPopDate(__CM_ReturnFromPopDateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ReturnFromPopDateDelegate != null) 
                                    && helper.m_ReturnFromPopDateDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ReturnFromTree with its own connection per call.
        /// </summary>
        public void add_ReturnFromTree(__CM_ReturnFromTreeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ReturnFromTreeDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ReturnFromTree subscription, matched by delegate equality.
        /// </summary>
        public void remove_ReturnFromTree(__CM_ReturnFromTreeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ReturnFromTreeDelegate != null) 
                                    && helper.m_ReturnFromTreeDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ReturnFromList with its own connection per call.
        /// </summary>
        public void add_ReturnFromList(__CM_ReturnFromListEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ReturnFromListDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ReturnFromList subscription. Null or unknown handlers are ignored.
        /// </summary>
        public void remove_ReturnFromList(__CM_ReturnFromListEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ReturnFromListDelegate != null) 
                                    && helper.m_ReturnFromListDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ImportData. The handler receives two strings per callback.
        /// </summary>
        public void add_ImportData(__CM_ImportDataEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ImportDataDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ImportData subscription, earliest match first.
        /// </summary>
        public void remove_ImportData(__CM_ImportDataEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ImportDataDelegate != null) 
                                    && helper.m_ImportDataDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to connClosed with its own connection per call.
        /// </summary>
        public void add_connClosed(__CM_connClosedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_connClosedDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one connClosed subscription. It releases the connection point only if this was
        /// the last helper.
        /// </summary>
        public void remove_connClosed(__CM_connClosedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_connClosedDelegate != null) 
                                    && helper.m_connClosedDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to ReadXlsData with its own connection per call.
        /// </summary>
        public void add_ReadXlsData(__CM_ReadXlsDataEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ReadXlsDataDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ReadXlsData subscription, matched by delegate equality.
        /// </summary>
        public void remove_ReadXlsData(__CM_ReadXlsDataEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_ReadXlsDataDelegate != null) 
                                    && helper.m_ReadXlsDataDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes to popTmpProp. Its handler takes no arguments.
        /// </summary>
        public void add_popTmpProp(__CM_popTmpPropEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __CM_SinkHelper helper = new __CM_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_popTmpPropDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one popTmpProp subscription, earliest match first.
        /// </summary>
        public void remove_popTmpProp(__CM_popTmpPropEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __CM_SinkHelper helper = ((__CM_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((helper.m_popTmpPropDelegate != null) 
                                    && helper.m_popTmpPropDelegate.Equals(handler)) 
                                    == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count <= 1))
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only stores the container. No connection point is looked up until the first add_ call. A
        /// COM object that does not support IConnectionPointContainer makes the cast throw
        /// InvalidCastException here.
        /// </summary>
        public __CM_EventProvider(object obj)
        {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(obj));
        }
        
        /// <summary>
        /// Stops the garbage collector from finalizing this instance.
        /// </summary>
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
