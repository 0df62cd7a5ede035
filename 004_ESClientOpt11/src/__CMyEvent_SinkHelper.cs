/*
 * Routes callbacks from a COM connection point to .NET delegates for the seven events of the
 * __CMyEvent source interface. __CMyEvent_EventProvider holds the source object's
 * IConnectionPointContainer. On the first handler added, it looks up one connection point. For
 * every add_X call it creates a fresh __CMyEvent_SinkHelper, advises it on that connection point,
 * and keeps it in a list together with its cookie. When the COM source raises an event, it calls
 * the matching method on each advised sink, and a sink forwards the call only if its own delegate
 * for that event is set. remove_X unadvises the matching sink, and releases the connection point
 * once the last sink is gone, so a later add starts over.
 */
namespace ESClientOpt11
{
    using System;
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Diagnostics.CodeAnalysis;
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Sink object handed to IConnectionPoint.Advise. It is marked hidden in the type library and
    /// exposes no class interface, so COM clients see it only through __CMyEvent. Each instance
    /// serves exactly one subscription: the provider sets one delegate field and leaves the other
    /// six null.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CMyEvent_SinkHelper : ESClientOpt11.__CMyEvent
    {
        
        /// <summary>
        /// Handler for Say. It is non-null only on a sink created by add_Say, which is also the
        /// field remove_Say compares against.
        /// </summary>
        public ESClientOpt11.__CMyEvent_SayEventHandler m_SayDelegate;
        
        public ESClientOpt11.__CMyEvent_WorksheetSelectionChangeEventHandler m_WorksheetSelectionChangeDelegate;
        
        public ESClientOpt11.__CMyEvent_GeneralEventHandler m_GeneralDelegate;
        
        public ESClientOpt11.__CMyEvent_OpenCellSelectorEventHandler m_OpenCellSelectorDelegate;
        
        public ESClientOpt11.__CMyEvent_AfterCaseSaveEventHandler m_AfterCaseSaveDelegate;
        
        public ESClientOpt11.__CMyEvent_BookClosedEventHandler m_BookClosedDelegate;
        
        public ESClientOpt11.__CMyEvent_BookOpenFailedEventHandler m_BookOpenFailedDelegate;
        
        /// <summary>
        /// Cookie returned by Advise for this sink. Unadvise needs it to detach exactly this sink
        /// and no other sink on the same connection point.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Every advised sink receives every event. Skipping the call when the delegate is null
        /// makes, for example, a sink created for BookClosed ignore Say.
        /// </summary>
        public void Say(string a)
        {
            if ((this.m_SayDelegate != null))
            {
                this.m_SayDelegate(a);
            }
        }
        
        public void WorksheetSelectionChange(string a)
        {
            if ((this.m_WorksheetSelectionChangeDelegate != null))
            {
                this.m_WorksheetSelectionChangeDelegate(a);
            }
        }
        
        /// <summary>
        /// The three arguments arrive as untyped objects from COM and are handed to the delegate
        /// unchanged.
        /// </summary>
        public void General(object a, object b, object c)
        {
            if ((this.m_GeneralDelegate != null))
            {
                this.m_GeneralDelegate(a, b, c);
            }
        }
        
        public void OpenCellSelector(string a)
        {
            if ((this.m_OpenCellSelectorDelegate != null))
            {
                this.m_OpenCellSelectorDelegate(a);
            }
        }
        
        /// <summary>
        /// b is passed by reference, so a value the handler assigns to it is written back to the
        /// COM caller. If no handler is set, b keeps whatever the caller passed in.
        /// </summary>
        public void AfterCaseSave(string a, ref bool b, object c)
        {
            if ((this.m_AfterCaseSaveDelegate != null))
            {
                this.m_AfterCaseSaveDelegate(a, ref b, c);
            }
        }
        
        public void BookClosed(object a)
        {
            if ((this.m_BookClosedDelegate != null))
            {
                this.m_BookClosedDelegate(a);
            }
        }
        
        public void BookOpenFailed(object a)
        {
            if ((this.m_BookOpenFailedDelegate != null))
            {
                this.m_BookOpenFailedDelegate(a);
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly creates sinks. Every delegate starts null and
        /// the cookie starts at 0 until add_X fills them in.
        /// </summary>
        internal __CMyEvent_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_SayDelegate = null;
            this.m_WorksheetSelectionChangeDelegate = null;
            this.m_GeneralDelegate = null;
            this.m_OpenCellSelectorDelegate = null;
            this.m_AfterCaseSaveDelegate = null;
            this.m_BookClosedDelegate = null;
            this.m_BookOpenFailedDelegate = null;
        }
    }
    internal sealed partial class __CMyEvent_EventProvider : ESClientOpt11.__CMyEvent_Event, System.IDisposable
    {
        /// <summary>
        /// Event source given to the constructor. Subscriptions for all seven events share it, and
        /// lock(this) serializes every add and remove. The container is only queried for its
        /// connection point in Init and is never released here.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sinks currently advised, in the order they were added. It is null before the first add
        /// and again after the last sink is removed, and remove_X treats null as "nothing to
        /// remove".
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not yet initialised or already released. add_X checks this field to decide
        /// whether Init must run again.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Runs under the caller's lock. It looks up the connection point for the event interface
        /// and starts an empty sink list, so that add_X can advise and record its sink right
        /// afterwards.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp;
            // Interface ID of the outgoing event interface, built from its 16 raw bytes and passed
            // by reference to FindConnectionPoint.
            System.Guid g = new System.Guid(new byte[] { 69, 249, 215, 234, 250, 37, 23, 65, 184, 80, 216, 74, 195, 115, 66, 170 });
            // If the container does not support this interface ID, the call fails. Neither field
            // is assigned in that case, and the exception propagates out of add_X.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tmp));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes h to Say. Adding the same delegate twice creates two sinks and two COM
        /// connections, so h then runs twice per event until it is removed twice.
        /// </summary>
        public void add_Say(ESClientOpt11.__CMyEvent_SayEventHandler h)
        {
            lock (this)
            {
                // Lazy setup: the first add after construction, or after the last remove,
                // re-creates both the connection point and the list.
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                // Advise runs before the sink is added to the list. If Advise throws, nothing is
                // recorded, and a later remove cannot find a sink that was never connected.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // The delegate is stored only after Advise has returned. An event raised in
                // between would reach a sink whose Say delegate is still null and would be
                // ignored.
                helper.m_SayDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Unsubscribes one earlier add_Say of h. Only the first sink, in list order, whose Say
        /// delegate equals h is removed. A handler that was never added, or a call made while the
        /// list is null, does nothing.
        /// </summary>
        public void remove_Say(ESClientOpt11.__CMyEvent_SayEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    // This is the count before removal. The loop returns right after RemoveAt, so
                    // the shrinking list is never indexed past its end.
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Delegate.Equals compares target and method. A new delegate built from
                        // the same instance method therefore matches the one that was added. Sinks
                        // for other events have a null Say field and are skipped.
                        if (((helper.m_SayDelegate != null) 
                                    && helper.m_SayDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            // The sink is unadvised with its own cookie, so the other sinks on
                            // this connection point keep receiving events.
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // helperCount > 1 means other sinks remain. For example, with two
                            // sinks, removing one leaves one, so the connection point is kept.
                            // With one sink, the count is 1, and the code falls through to release
                            // the connection point.
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            // The last sink is gone. The runtime callable wrapper's reference to
                            // the connection point is released, and both fields are cleared so
                            // that the next add re-runs Init.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same steps as add_Say, but the handler goes into m_WorksheetSelectionChangeDelegate.
        /// Such a sink ignores every other event.
        /// </summary>
        public void add_WorksheetSelectionChange(ESClientOpt11.__CMyEvent_WorksheetSelectionChangeEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WorksheetSelectionChangeDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Same matching rule as remove_Say, applied to the WorksheetSelectionChange field.
        /// Removing the only remaining sink of any kind releases the shared connection point.
        /// </summary>
        public void remove_WorksheetSelectionChange(ESClientOpt11.__CMyEvent_WorksheetSelectionChangeEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_WorksheetSelectionChangeDelegate != null) 
                                    && helper.m_WorksheetSelectionChangeDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a sink whose General delegate receives the three untyped COM arguments unchanged.
        /// </summary>
        public void add_General(ESClientOpt11.__CMyEvent_GeneralEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_GeneralDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// The connection point and list are shared by all seven events. Removing a General handler
        /// while sinks for other events remain only unadvises this one sink.
        /// </summary>
        public void remove_General(ESClientOpt11.__CMyEvent_GeneralEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_GeneralDelegate != null) 
                                    && helper.m_GeneralDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a sink for OpenCellSelector using the same lazy Init, Advise and then record order.
        /// </summary>
        public void add_OpenCellSelector(ESClientOpt11.__CMyEvent_OpenCellSelectorEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OpenCellSelectorDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes the first sink whose OpenCellSelector delegate equals h. A handler that was
        /// never added leaves both the list and the connection point untouched.
        /// </summary>
        public void remove_OpenCellSelector(ESClientOpt11.__CMyEvent_OpenCellSelectorEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_OpenCellSelectorDelegate != null) 
                                    && helper.m_OpenCellSelectorDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a sink for AfterCaseSave. Its handler can write back to the by-reference flag
        /// argument.
        /// </summary>
        public void add_AfterCaseSave(ESClientOpt11.__CMyEvent_AfterCaseSaveEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_AfterCaseSaveDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes one AfterCaseSave subscription. If h was added twice, two calls are needed
        /// before it stops firing.
        /// </summary>
        public void remove_AfterCaseSave(ESClientOpt11.__CMyEvent_AfterCaseSaveEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_AfterCaseSaveDelegate != null) 
                                    && helper.m_AfterCaseSaveDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a sink for BookClosed following the same steps as the other add methods.
        /// </summary>
        public void add_BookClosed(ESClientOpt11.__CMyEvent_BookClosedEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BookClosedDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes the first matching BookClosed sink and releases the connection point only when
        /// it was the last sink in the list.
        /// </summary>
        public void remove_BookClosed(ESClientOpt11.__CMyEvent_BookClosedEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_BookClosedDelegate != null) 
                                    && helper.m_BookClosedDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a sink for BookOpenFailed. As with every add, a failing Advise leaves the list
        /// unchanged.
        /// </summary>
        public void add_BookOpenFailed(ESClientOpt11.__CMyEvent_BookOpenFailedEventHandler h)
        {
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ESClientOpt11.__CMyEvent_SinkHelper helper = new ESClientOpt11.__CMyEvent_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_BookOpenFailedDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes one BookOpenFailed subscription under the same lock and with the same last-sink
        /// cleanup as the other remove methods.
        /// </summary>
        public void remove_BookOpenFailed(ESClientOpt11.__CMyEvent_BookOpenFailedEventHandler h)
        {
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < helperCount); i = (i + 1))
                    {
                        ESClientOpt11.__CMyEvent_SinkHelper helper = ((ESClientOpt11.__CMyEvent_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((helper.m_BookOpenFailedDelegate != null) 
                                    && helper.m_BookOpenFailedDelegate.Equals(h)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount > 1))
                            {
                                return;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// The argument must support IConnectionPointContainer, otherwise the cast throws here.
        /// Nothing is looked up until the first add.
        /// </summary>
        public __CMyEvent_EventProvider(object connectionPointContainer)
        {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(connectionPointContainer));
        }
        
        /// <summary>
        /// Only suppresses finalization. Sinks stay advised and the connection point stays held
        /// until their handlers are removed.
        /// </summary>
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }
    }
}
