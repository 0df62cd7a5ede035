/*
 * Connects .NET delegates to events raised by a COM object through its connection point, and
 * declares two COM-visible enums with fixed integer values. __Connect_EventProvider wraps an
 * object that implements IConnectionPointContainer. The first add_ call looks up one connection
 * point by a fixed interface ID. Every add_ call then advises a new __Connect_SinkHelper that
 * carries one handler, and keeps that helper and its cookie in a list shared by all events. A
 * remove_ call finds the first helper whose delegate for that event equals the handler and
 * unadvises its cookie; when that was the last helper, it releases the connection point and clears
 * the state, so the next add starts over. All add and remove methods lock the provider instance,
 * so they take turns on the same list and connection point.
 */
namespace ESClientOpt11
{
    
    
    internal sealed partial class __Connect_EventProvider : ESClientOpt11.__Connect_Event, System.IDisposable {
        
        /// <summary>
        /// Set once by the constructor and kept for the provider's lifetime. Init queries it each
        /// time the provider starts again from having no subscriptions.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds the live sink helpers of all events together, in the order they were added. It is
        /// null before the first add and again after the last helper is removed, so the remove
        /// methods test it before use.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Doubles as the initialized flag: add methods call Init while it is null, and a remove
        /// that takes out the last helper releases it and sets it back to null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Called from the add methods under the provider lock, and only when m_ConnectionPoint is
        /// null. A failed FindConnectionPoint surfaces as an exception before either field is
        /// assigned, which leaves the provider uninitialized so the next add tries again.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            System.Guid tmpEventSourceIID = new System.Guid("4EC3FC3C-B56E-44C1-B7BC-1C356C97E82A");
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpEventSourceIID, out pConnectionPoint);
            m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            // A new empty list is made here; Init runs only when the list was never created or was
            // cleared together with the connection point, so no listed helper is dropped at this
            // point.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes one closeMe handler. Every call advises a separate helper object, so adding
        /// the same handler twice creates two helpers with two cookies and takes two remove_closeMe
        /// calls to undo.
        /// </summary>
        public void add_closeMe(__Connect_closeMeEventHandler handler)
        {
            // Locking the provider itself makes this method take turns with every other add and
            // remove method, since all of them read and write the same list and connection point.
            System.Threading.Monitor.Enter(this);
            try
            {
                // True on the first subscription of any event and after the last one was removed;
                // in both cases Init must rebuild the connection point and the list before Advise.
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                // Advise runs before the helper is stored. If it throws, the finally block
                // releases the lock, the helper never enters the list, and the connection point
                // found by Init stays in place.
                m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is the only key Unadvise accepts later, so it is kept on the helper
                // that remove_closeMe will look up.
                helper.m_dwCookie = cookie;
                // Only this event's delegate field is set here; the remove methods for other
                // events compare their own fields instead.
                helper.m_closeMeDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Undoes one add_closeMe. It scans the helpers in insertion order and stops at the first
        /// whose closeMe delegate equals the handler; a handler that was never added, or a call
        /// made with no helpers, changes nothing.
        /// </summary>
        public void remove_closeMe(__Connect_closeMeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // Null means nothing has been subscribed since construction or since the last
                // helper was removed, so there is nothing to unadvise.
                if ((m_aEventSinkHelpers != null))
                {
                    // The count is read once before the loop. The loop breaks right after
                    // RemoveAt, so the entries that shift down after the removed one are never
                    // read with stale indices.
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            // Delegate Equals compares target and method, so a newly built
                            // delegate for the same method on the same object still matches the
                            // helper added earlier.
                            if (((helper.m_closeMeDelegate != null) 
                                        && helper.m_closeMeDelegate.Equals(handler)))
                            {
                                // The helper leaves the list before Unadvise. If Unadvise throws,
                                // the helper is already out of the list, and the finally block
                                // still releases the lock.
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // count is the size before RemoveAt, and the loop runs only when
                                // it is above zero, so this holds only when the removed helper was
                                // the last one. With 3 helpers and a match at index 1, count is 3
                                // and the connection point stays; with 1 helper, count is 1 and
                                // all is torn down.
                                if ((count <= 1))
                                {
                                    // Unadvise has already run above, while the connection point
                                    // was still live. Clearing both fields afterwards returns the
                                    // provider to its state before Init, so no later call uses the
                                    // released wrapper.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // Only the first match is removed, even if the same handler was
                                // added more than once.
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopTmpProp handler the same way add_closeMe does. The helper joins the one
        /// list shared with every other event, so its index depends on all earlier adds of any
        /// kind.
        /// </summary>
        public void add_PopTmpProp(__Connect_PopTmpPropEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // If no handler of any event is subscribed yet, this call runs Init, and later
                // adds for other events reuse the connection point it found.
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                // Advise is called while the lock is held, so a slow call into the COM source
                // blocks every other add and remove on this provider until it returns.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopTmpPropDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matching looks only at each helper's PopTmpProp delegate, but the teardown test counts
        /// helpers of every event. Removing this handler while any other handler remains keeps the
        /// connection point open.
        /// </summary>
        public void remove_PopTmpProp(__Connect_PopTmpPropEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopTmpPropDelegate != null) 
                                        && helper.m_PopTmpPropDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // One closeMe helper and one PopTmpProp helper give count 2;
                                // removing the PopTmpProp one leaves a single helper, so the
                                // release is skipped.
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a popTmpNew handler. After each successful add the list grows by one, so its
        /// length equals the successful adds minus the removes that found a match.
        /// </summary>
        public void add_popTmpNew(__Connect_popTmpNewEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                // The initial zero is replaced through the out parameter by Advise before it is
                // stored on the helper.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_popTmpNewDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Scans the helpers of every event, because the list is not grouped by event; the cost
        /// grows with the total number of subscriptions.
        /// </summary>
        public void remove_popTmpNew(__Connect_popTmpNewEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            // The other add methods set a different delegate field on their
                            // helpers, so the null test here passes over them before Equals is
                            // reached.
                            if (((helper.m_popTmpNewDelegate != null) 
                                        && helper.m_popTmpNewDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopDefineFlds handler. Monitor.Enter sits before the try, so the Exit in
        /// the finally block runs only after the lock was actually taken.
        /// </summary>
        public void add_PopDefineFlds(__Connect_PopDefineFldsEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                // If Advise throws for this handler, helpers already in the list for any event
                // stay listed and advised; only this one subscription is not made.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopDefineFldsDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// With equal PopDefineFlds delegates at indices 0 and 2, one call removes only index 0,
        /// and the helper at index 2 stays advised until a second call.
        /// </summary>
        public void remove_PopDefineFlds(__Connect_PopDefineFldsEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopDefineFldsDelegate != null) 
                                        && helper.m_PopDefineFldsDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                // Unadvise comes before the possible release below, because the
                                // cookie means something only to the live connection point.
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopTables handler. Init is reached only through the add methods, so
        /// constructing the provider or calling only remove methods never queries the container.
        /// </summary>
        public void add_PopTables(__Connect_PopTablesEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopTablesDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The count check guards the do-while so its body never runs on an empty list. An empty
        /// but non-null list occurs only when Init succeeded and the Advise that followed it
        /// failed.
        /// </summary>
        public void remove_PopTables(__Connect_PopTablesEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopTablesDelegate != null) 
                                        && helper.m_PopTablesDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    // After these assignments, the next remove sees a null list
                                    // and returns at once, and the next add finds a null
                                    // connection point and calls Init.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopWorkflow handler with its own Advise call. Helpers are not shared
        /// between handlers or events, so n subscriptions mean n cookies held by the COM source.
        /// </summary>
        public void add_PopWorkflow(__Connect_PopWorkflowEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopWorkflowDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// A null handler matches nothing: helpers with a null field fail the null test, and Equals
        /// on a non-null delegate returns false for null, so the call changes nothing.
        /// </summary>
        public void remove_PopWorkflow(__Connect_PopWorkflowEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            // Every list entry was added by an add method as a
                            // __Connect_SinkHelper, which is what this cast relies on.
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopWorkflowDelegate != null) 
                                        && helper.m_PopWorkflowDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopRules handler. Monitor is re-entrant, so an add or remove called again
        /// on the same thread while the lock is held proceeds instead of blocking.
        /// </summary>
        public void add_PopRules(__Connect_PopRulesEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopRulesDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unadvise gets the cookie kept on the matched helper, so exactly that helper is detached
        /// from the connection point while the others remain advised.
        /// </summary>
        public void remove_PopRules(__Connect_PopRulesEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopRulesDelegate != null) 
                                        && helper.m_PopRulesDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Because count was taken before removal and the loop needs count
                                // above zero, count <= 1 here is the same test as count == 1.
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a ChgOption handler. If Init throws on a first add, the finally block still
        /// releases the lock and both fields stay null, so the next add retries the lookup.
        /// </summary>
        public void add_ChgOption(__Connect_ChgOptionEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ChgOptionDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// After this removes the only helper, the provider holds no connection point, but it keeps
        /// m_ConnectionPointContainer, so a later add can look the connection point up again.
        /// </summary>
        public void remove_ChgOption(__Connect_ChgOptionEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_ChgOptionDelegate != null) 
                                        && helper.m_ChgOptionDelegate.Equals(handler)))
                            {
                                // Helpers [closeMe, ChgOption, PopRules] with a ChgOption match at
                                // index 1 become [closeMe, PopRules]; count was 3, so nothing is
                                // released.
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a WorkBench handler. The parameter type is specific to this event, so the
        /// compiler rejects delegates declared for the other events.
        /// </summary>
        public void add_WorkBench(__Connect_WorkBenchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WorkBenchDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matching uses only the WorkBench field, while each of the other add methods sets a
        /// different field, so a WorkBench handler is found by its own field alone.
        /// </summary>
        public void remove_WorkBench(__Connect_WorkBenchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_WorkBenchDelegate != null) 
                                        && helper.m_WorkBenchDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    // Runs when the last helper leaves, after Unadvise has already
                                    // detached that helper from the same connection point.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a RelaDocs handler. The helper is listed only after Advise returns and its
        /// cookie is set, so each listed helper carries a cookie from a successful Advise.
        /// </summary>
        public void add_RelaDocs(__Connect_RelaDocsEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_RelaDocsDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removing a RelaDocs handler that was never added scans the whole list, finds no match,
        /// and leaves the list, the cookies and the connection point untouched.
        /// </summary>
        public void remove_RelaDocs(__Connect_RelaDocsEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_RelaDocsDelegate != null) 
                                        && helper.m_RelaDocsDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a logout handler on the same connection point as every other event. Init
        /// looks up one interface ID for all of them, so a single Init serves every event.
        /// </summary>
        public void add_logout(__Connect_logoutEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_logoutDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// After add_logout(h) and add_closeMe(g), remove_logout(h) sees count 2 and keeps the
        /// connection point; a following remove_closeMe(g) sees count 1 and releases it.
        /// </summary>
        public void remove_logout(__Connect_logoutEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_logoutDelegate != null) 
                                        && helper.m_logoutDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a CasePurview handler. The lock object is the provider instance, so other
        /// code that locks the same instance waits on, or holds up, these calls.
        /// </summary>
        public void add_CasePurview(__Connect_CasePurviewEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CasePurviewDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one CasePurview subscription. Equality of multicast delegates compares the whole
        /// invocation list, so passing only one part of a combined delegate finds no helper.
        /// </summary>
        public void remove_CasePurview(__Connect_CasePurviewEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_CasePurviewDelegate != null) 
                                        && helper.m_CasePurviewDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PrevPage handler. Three adds for PrevPage give three helpers and three
        /// cookies, each registered with the COM source separately.
        /// </summary>
        public void add_PrevPage(__Connect_PrevPageEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PrevPageDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one PrevPage subscription, using the same lookup and last-helper teardown as
        /// remove_closeMe.
        /// </summary>
        public void remove_PrevPage(__Connect_PrevPageEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PrevPageDelegate != null) 
                                        && helper.m_PrevPageDelegate.Equals(handler)))
                            {
                                // A match at the last index, for example index 4 of count 5,
                                // leaves 4 entries, and the loop ends through the break rather
                                // than the while test.
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a NextPage handler. PrevPage and NextPage helpers are separate entries, so
        /// subscribing one object to both takes two helpers and two cookies.
        /// </summary>
        public void add_NextPage(__Connect_NextPageEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_NextPageDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one NextPage subscription; helpers of other events that precede the match are
        /// skipped and keep their positions.
        /// </summary>
        public void remove_NextPage(__Connect_NextPageEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_NextPageDelegate != null) 
                                        && helper.m_NextPageDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopTmpOpen handler, creating the connection point through Init first if no
        /// helper of any event exists.
        /// </summary>
        public void add_PopTmpOpen(__Connect_PopTmpOpenEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopTmpOpenDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one PopTmpOpen subscription; when its helper is the only entry, the list and the
        /// connection point are cleared together.
        /// </summary>
        public void remove_PopTmpOpen(__Connect_PopTmpOpenEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopTmpOpenDelegate != null) 
                                        && helper.m_PopTmpOpenDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a PopTmpSaveChoice handler; its helper is listed after any helpers added
        /// before it, whatever their events.
        /// </summary>
        public void add_PopTmpSaveChoice(__Connect_PopTmpSaveChoiceEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PopTmpSaveChoiceDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one PopTmpSaveChoice subscription; a call made after full teardown finds a null
        /// list and returns without touching COM.
        /// </summary>
        public void remove_PopTmpSaveChoice(__Connect_PopTmpSaveChoiceEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_PopTmpSaveChoiceDelegate != null) 
                                        && helper.m_PopTmpSaveChoiceDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a RefreshWorkBench handler. This is a separate event from WorkBench, with its
        /// own delegate field, so each needs its own add call.
        /// </summary>
        public void add_RefreshWorkBench(__Connect_RefreshWorkBenchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Connect_SinkHelper helper = new __Connect_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_RefreshWorkBenchDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one RefreshWorkBench subscription; a WorkBench helper holding the same target is
        /// not matched, because the comparison uses m_RefreshWorkBenchDelegate.
        /// </summary>
        public void remove_RefreshWorkBench(__Connect_RefreshWorkBenchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index1 = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            __Connect_SinkHelper helper = ((__Connect_SinkHelper)(m_aEventSinkHelpers[index1]));
                            if (((helper.m_RefreshWorkBenchDelegate != null) 
                                        && helper.m_RefreshWorkBenchDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(index1);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((count <= 1))
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index1 = (index1 + 1);
                        }
                        while ((index1 < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only stores the container and looks up no connection point. The cast throws
        /// InvalidCastException if the object lacks IConnectionPointContainer, while a null
        /// container passes here and fails later in Init.
        /// </summary>
        public __Connect_EventProvider(object container)
        {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Keeps the runtime from finalizing this provider.
        /// </summary>
        public void Dispose()
        {
            // Tells the runtime not to call the finalizer later.
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// The GuidAttribute fixes the GUID under which this enum is exposed to COM. Member values are
    /// explicit and not contiguous, so callers should pass them by value rather than rely on their
    /// order.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("516B82EE-FEB0-4B3A-B5DD-337A0DC5D90B")]
    public enum CESEnum_ExlMenu
    {
        
        Cut = 21,
        
        Paste = 22,
        
        /// <summary>
        /// Paste_t is a separate member with its own value, not an alias of Paste, so a comparison
        /// with Paste does not match it.
        /// </summary>
        Paste_t = 6002,
        
        bPrint = 4,
        
        bPrintT = 2521,
        
        PrintPreview = 109,
        
        PasteSpecial = 755,
        
        moveSheet = 848,
        
        insertSheet = 945,
        
        DeleteSheet = 847,
        
        renameSheet = 889,
        
        Top_InsertSheet = 852,
        
        InsertRow = 296,
        
        DeleteRow = 293,
        
        InsertColumn = 297,
        
        DeleteColumn = 294,
        
        /// <summary>
        /// InsertRowOrCol and InsertRowOrCol1 are distinct values, 3183 and 3181, so a switch must
        /// list both to handle both.
        /// </summary>
        InsertRowOrCol = 3183,
        
        InsertRowOrCol1 = 3181,
        
        /// <summary>
        /// protectMenu and ExlVba hold the largest values here, well inside int, which is the
        /// underlying type because none is declared.
        /// </summary>
        protectMenu = 30029,
        
        ExlVba = 30017,
        
        canEdit = 6997,
        
        protectSheet = 893,
        
        protectWorkBook = 894,
        
        ShareWorkBook = 3059,
        
        VBAEditor = 1695,
        
        Macro = 186,
        
        REC = 184,
        
        Safety = 3627,
        
        viewCode = 1561,
        
        hideRow = 883,
        
        unHideRow = 884,
        
        hideColumn = 886,
        
        unHideColumn = 887,
        
        hideSheet = 890,
        
        unHideSheet = 891,
        
        /// <summary>
        /// Declared last but not the largest value, so declaration order does not give numeric
        /// order.
        /// </summary>
        ConditionalFormatting = 3058,
    }
    
    /// <summary>
    /// CA1027 is suppressed because these values are single states rather than bits: bkTmp | bkCase
    /// gives 3, which is not a member.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1027:MarkEnumsWithFlags")]
    [System.Runtime.InteropServices.GuidAttribute("B0DA4E04-CA0B-4D1E-B35B-BF0A675009A6")]
    public enum CESEnum_BookType
    {
        
        /// <summary>
        /// bkNone is -1, so a default or zeroed value of this enum is bkGeneral, not bkNone.
        /// </summary>
        bkNone = -1,
        
        bkGeneral = 0,
        
        bkTmp = 1,
        
        /// <summary>
        /// bkCase is the largest value; values above 2 or below -1 can still be cast into this type
        /// but match no member.
        /// </summary>
        bkCase = 2,
    }
}
