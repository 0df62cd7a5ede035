/*
 * Connects the COM object passed to the constructor to .NET delegates for four events: ClickMenu,
 * FileNew, FileOpen and AppQuit. The first add_ call looks up the connection point. Each add_ call
 * then advises a new sink helper that holds the delegate and its cookie, and keeps it in one list
 * that all four events share. Each remove_ call unadvises the first matching helper. When that
 * helper was the only one left, it also releases the connection point, so the next add_ call
 * connects again. All add_ and remove_ calls lock on the same instance.
 */
namespace CoCesCaxInterfaceLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    
    
    // Class _ICesCaxEntryEvents_EventProvider
    // Class _ICesCaxEntryEvents_EventProvider sources events from COM object interface: ICesCaxEntry, source interface: _ICesCaxEntryEvents
    internal sealed partial class _ICesCaxEntryEvents_EventProvider : _ICesCaxEntryEvents_Event, System.IDisposable {
        
        /// <summary>
        /// Set once by the constructor. Init asks it for the connection point on the first
        /// subscription and again after every full teardown.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one helper per add_ call across all four events, in subscription order. It is null
        /// before the first add and again after the last matching remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means not connected: add_ methods test it to decide whether to call Init, and the
        /// last remove_ resets it to null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Runs only under the lock, from an add_ method, when no connection point is held. It
        /// replaces the helper list with a new empty one.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pOurConnectionPoint = null;
            // These 16 bytes form the interface ID handed to FindConnectionPoint.
            System.Guid pIIDSrc = new System.Guid(new byte[] {
                        243,
                        33,
                        111,
                        133,
                        85,
                        135,
                        63,
                        73,
                        137,
                        144,
                        125,
                        119,
                        74,
                        143,
                        115,
                        127});
            // A failure HRESULT is thrown as an exception before the list is created, so
            // m_ConnectionPoint stays null and the next add_ tries again.
            m_ConnectionPointContainer.FindConnectionPoint(ref pIIDSrc, out pOurConnectionPoint);
            m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pOurConnectionPoint));
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        // Event: ClickMenu
        public void add_ClickMenu(CoCesCaxInterfaceLib._ICesCaxEntryEvents_ClickMenuEventHandler D) {
            // Every add_ and remove_ method locks this same instance, so changes to the list and
            // the connection from different events never interleave.
            System.Threading.Monitor.Enter(this);
            try {
                // Connects lazily: the first subscription, or the first one after a full teardown,
                // finds the connection point and creates the list.
                if ((m_ConnectionPoint == null)) {
                    Init();
                }
                // Each subscription gets its own sink and Advise cookie, even when the same
                // delegate is added twice. Two adds of one delegate therefore need two removes.
                CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSinkHelper = new CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper();
                int dwCookie = 0;
                // If Advise throws, the helper is never listed and the finally block still
                // releases the lock.
                m_ConnectionPoint.Advise(((object)(oSinkHelper)), out dwCookie);
                oSinkHelper.m_dwCookie = dwCookie;
                oSinkHelper.m_ClickMenuDelegate = D;
                // The helper can only be found by a remove_ method once it is in the list with its
                // cookie and delegate set.
                m_aEventSinkHelpers.Add(((object)(oSinkHelper)));
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Finds the first helper whose ClickMenu delegate equals D by delegate equality. Helpers
        /// made for other events have a null ClickMenu field and are skipped. An unmatched D, or a
        /// call before any add, changes nothing.
        /// </summary>
        public void remove_ClickMenu(CoCesCaxInterfaceLib._ICesCaxEntryEvents_ClickMenuEventHandler D) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = m_aEventSinkHelpers.Count;
                    int index = 0;
                    for (
                    ; (index < cnt); 
                    index = (index + 1)) {
                        CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSink = ((CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((oSink.m_ClickMenuDelegate != null) 
                                    && oSink.m_ClickMenuDelegate.Equals(D))) {
                            // RemoveAt shifts the later items down, which does no harm because
                            // every path after it leaves the loop.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // cnt is the count before removal. For example, with helpers for
                            // ClickMenu and FileOpen, cnt is 2, so removing ClickMenu keeps the
                            // connection open for FileOpen.
                            if ((cnt > 1)) {
                                break;
                            }
                            // Reached only when cnt was 1, so the list is now empty. The runtime
                            // wrapper of the connection point is released and both fields become
                            // null, which makes the next add_ call run Init again.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        // Event: FileNew
        public void add_FileNew(CoCesCaxInterfaceLib._ICesCaxEntryEvents_FileNewEventHandler D) {
            // Follows the same steps as add_ClickMenu, except that D goes into the FileNew field
            // of the helper.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    Init();
                }
                CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSinkHelper = new CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(((object)(oSinkHelper)), out dwCookie);
                oSinkHelper.m_dwCookie = dwCookie;
                oSinkHelper.m_FileNewDelegate = D;
                m_aEventSinkHelpers.Add(((object)(oSinkHelper)));
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matches on the FileNew field only, so a handler subscribed to FileNew cannot be removed
        /// through another event's remove_ method.
        /// </summary>
        public void remove_FileNew(CoCesCaxInterfaceLib._ICesCaxEntryEvents_FileNewEventHandler D) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = m_aEventSinkHelpers.Count;
                    int index = 0;
                    for (
                    ; (index < cnt); 
                    index = (index + 1)) {
                        CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSink = ((CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((oSink.m_FileNewDelegate != null) 
                                    && oSink.m_FileNewDelegate.Equals(D))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // Other helpers, for any of the four events, still use the connection
                            // point, so it stays advised.
                            if ((cnt > 1)) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        // Event: FileOpen
        public void add_FileOpen(CoCesCaxInterfaceLib._ICesCaxEntryEvents_FileOpenEventHandler D) {
            // FileOpen subscriptions share the list and the connection point with the other three
            // events.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    Init();
                }
                CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSinkHelper = new CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(((object)(oSinkHelper)), out dwCookie);
                oSinkHelper.m_dwCookie = dwCookie;
                oSinkHelper.m_FileOpenDelegate = D;
                m_aEventSinkHelpers.Add(((object)(oSinkHelper)));
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// If D was added to FileOpen more than once, each call removes only the earliest matching
        /// helper.
        /// </summary>
        public void remove_FileOpen(CoCesCaxInterfaceLib._ICesCaxEntryEvents_FileOpenEventHandler D) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = m_aEventSinkHelpers.Count;
                    int index = 0;
                    for (
                    ; (index < cnt); 
                    index = (index + 1)) {
                        CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSink = ((CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((oSink.m_FileOpenDelegate != null) 
                                    && oSink.m_FileOpenDelegate.Equals(D))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // The connection is kept while any other helper remains.
                            if ((cnt > 1)) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        // Event: AppQuit
        public void add_AppQuit(CoCesCaxInterfaceLib._ICesCaxEntryEvents_AppQuitEventHandler D) {
            // An AppQuit subscription creates its own sink helper and cookie, just like the other
            // three events.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    Init();
                }
                CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSinkHelper = new CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(((object)(oSinkHelper)), out dwCookie);
                oSinkHelper.m_dwCookie = dwCookie;
                oSinkHelper.m_AppQuitDelegate = D;
                m_aEventSinkHelpers.Add(((object)(oSinkHelper)));
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Scans the list by index under the lock and unadvises the cookie of the first helper
        /// whose AppQuit delegate equals D.
        /// </summary>
        public void remove_AppQuit(CoCesCaxInterfaceLib._ICesCaxEntryEvents_AppQuitEventHandler D) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers != null)) {
                    int cnt = m_aEventSinkHelpers.Count;
                    int index = 0;
                    for (
                    ; (index < cnt); 
                    index = (index + 1)) {
                        CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper oSink = ((CoCesCaxInterfaceLib._ICesCaxEntryEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((oSink.m_AppQuitDelegate != null) 
                                    && oSink.m_AppQuitDelegate.Equals(D))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            // This releases the wrapper on the last removal of any event, not only
                            // AppQuit.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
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
        /// The cast queries the object for the container interface. An object without that
        /// interface throws InvalidCastException here, before any add_ call.
        /// </summary>
        public _ICesCaxEntryEvents_EventProvider(object ConnectionPointContainerObject) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(ConnectionPointContainerObject));
        }
        
        /// <summary>
        /// Leaves both fields as they are. Advised sinks are disconnected only through the remove_
        /// methods.
        /// </summary>
        public void Dispose() {
            // Keeps the finalizer from running.
            System.GC.SuppressFinalize(this);
        }
    }
}
