/*
 * Connects COM connection-point events to .NET delegates for five events: CommitTransComplete,
 * RollbackTransComplete, CommitForSavePointComplete, SavePointReleased and
 * RollbackToSavePointComplete. The constructor only stores the container. The first add_ call runs
 * Init, which finds one connection point and creates one helper list that all five events share.
 * Each add_ call advises a new __cConnection_SinkHelper that carries one delegate, and each
 * remove_ call unadvises the first helper holding an equal delegate. Removing the last helper of
 * any kind releases the connection point, so a later add_ runs Init again. Every add_ and remove_
 * body runs under Monitor on this instance.
 */
namespace zenvoRia
{
    internal sealed partial class __cConnection_EventProvider : zenvoRia.__cConnection_Event, System.IDisposable
    {
        public __cConnection_EventProvider(object connectionPointContainer)
        {
            // The cast fails with InvalidCastException if the object does not implement
            // IConnectionPointContainer, so a wrong argument fails here and not at the first
            // subscription.
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
        }

        /// <summary>
        /// Each call makes a separate COM subscription. Adding the same handler twice gives two
        /// helpers with two cookies, so it runs twice per event and needs two remove calls.
        /// </summary>
        public void add_CommitTransComplete(zenvoRia.__cConnection_CommitTransCompleteEventHandler handler)
        {
            // The lock keeps concurrent add_ and remove_ calls from interleaving between the null
            // check, Init, Advise and the list update. The finally releases it even when Init or
            // Advise throws.
            System.Threading.Monitor.Enter(this);
            try
            {
                // The connection point is null both before the first subscription and after the
                // last removal. In either case Init rebuilds the connection point and the list.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConnection_SinkHelper sinkHelper = new zenvoRia.__cConnection_SinkHelper();

                int cookie = default(int);
                // Advise hands the helper to the COM source and returns the cookie that Unadvise
                // needs later. If Advise throws, the helper is never listed and there is nothing
                // to undo.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The delegate is set only after Advise. An event raised in between reaches a
                // helper whose field is still null, and the helper's null check skips it.
                sinkHelper.m_CommitTransCompleteDelegate = handler;
                // On the .NET side, the list is the only place the cookie is kept. Without this
                // entry, remove_CommitTransComplete could not find the helper to unadvise it.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches helpers in the order they were added and unsubscribes only the first whose
        /// CommitTransComplete delegate equals handler. Delegate equality compares target and
        /// method, so a new delegate built from the same method and target still matches. An
        /// unknown handler, or a call made before any add_, changes nothing.
        /// </summary>
        public void remove_CommitTransComplete(zenvoRia.__cConnection_CommitTransCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The list is null before the first add_ and after the last helper has been
                // removed.
                if (this.m_aEventSinkHelpers != null)
                {
                    // count is read before any removal, so count <= 1 below means the list held
                    // one helper and is now empty. Example: with helpers [A with a commit handler,
                    // B with a rollback handler], removing the commit handler matches A at i 0
                    // with count 2. The connection point is kept because B is still advised.
                    int count = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            zenvoRia.__cConnection_SinkHelper sinkHelper = (zenvoRia.__cConnection_SinkHelper)this.m_aEventSinkHelpers[i];
                            // The list holds helpers for all five events. Helpers whose field for
                            // this event is null are stepped over, not compared.
                            if (sinkHelper.m_CommitTransCompleteDelegate != null && sinkHelper.m_CommitTransCompleteDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise takes the cookie stored at subscription time so the
                                // source stops calling this helper.
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // The count spans helpers of all five events, so the connection
                                // point stays while any subscription of any kind remains. Once the
                                // last is gone, the RCW reference is released and both fields
                                // return to null, as right after construction.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Only the first match is removed. Duplicates of the same handler
                                // stay subscribed until further calls remove them.
                                break;
                            }
                            i++;
                            // Ends the search once every helper has been checked without a match.
                            if (i >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Follows the same steps as add_CommitTransComplete, but stores the handler in the
        /// helper's RollbackTransComplete field.
        /// </summary>
        public void add_RollbackTransComplete(zenvoRia.__cConnection_RollbackTransCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConnection_SinkHelper sinkHelper = new zenvoRia.__cConnection_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RollbackTransCompleteDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search as remove_CommitTransComplete, matching on the
        /// RollbackTransComplete field. The release below still depends on the total count across
        /// all five events.
        /// </summary>
        public void remove_RollbackTransComplete(zenvoRia.__cConnection_RollbackTransCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            zenvoRia.__cConnection_SinkHelper sinkHelper = (zenvoRia.__cConnection_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_RollbackTransCompleteDelegate != null && sinkHelper.m_RollbackTransCompleteDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            i++;
                            if (i >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a CommitForSavePointComplete handler with its own helper and cookie. Through
        /// the helper, the handler receives the save-point name by reference.
        /// </summary>
        public void add_CommitForSavePointComplete(zenvoRia.__cConnection_CommitForSavePointCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConnection_SinkHelper sinkHelper = new zenvoRia.__cConnection_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_CommitForSavePointCompleteDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose CommitForSavePointComplete delegate equals handler, and
        /// releases the connection point if that was the last helper of any kind.
        /// </summary>
        public void remove_CommitForSavePointComplete(zenvoRia.__cConnection_CommitForSavePointCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            zenvoRia.__cConnection_SinkHelper sinkHelper = (zenvoRia.__cConnection_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_CommitForSavePointCompleteDelegate != null && sinkHelper.m_CommitForSavePointCompleteDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            i++;
                            if (i >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Follows the same subscription steps, storing the handler in the SavePointReleased field.
        /// </summary>
        public void add_SavePointReleased(zenvoRia.__cConnection_SavePointReleasedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConnection_SinkHelper sinkHelper = new zenvoRia.__cConnection_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_SavePointReleasedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search and release rule, matching on the SavePointReleased field.
        /// </summary>
        public void remove_SavePointReleased(zenvoRia.__cConnection_SavePointReleasedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            zenvoRia.__cConnection_SinkHelper sinkHelper = (zenvoRia.__cConnection_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_SavePointReleasedDelegate != null && sinkHelper.m_SavePointReleasedDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            i++;
                            if (i >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Follows the same subscription steps, storing the handler in the
        /// RollbackToSavePointComplete field.
        /// </summary>
        public void add_RollbackToSavePointComplete(zenvoRia.__cConnection_RollbackToSavePointCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConnection_SinkHelper sinkHelper = new zenvoRia.__cConnection_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RollbackToSavePointCompleteDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search and release rule, matching on the RollbackToSavePointComplete
        /// field.
        /// </summary>
        public void remove_RollbackToSavePointComplete(zenvoRia.__cConnection_RollbackToSavePointCompleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            zenvoRia.__cConnection_SinkHelper sinkHelper = (zenvoRia.__cConnection_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_RollbackToSavePointCompleteDelegate != null && sinkHelper.m_RollbackToSavePointCompleteDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            i++;
                            if (i >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Suppresses finalization so it does not run later.
        /// </summary>
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only the add_ methods call this, while holding the lock and only when the connection
        /// point is null. If FindConnectionPoint throws, both fields stay null and the add_ call
        /// fails before Advise.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;

            byte[] iidBytes = new byte[16]
            {
                149,
                158,
                55,
                120,
                5,
                73,
                46,
                69,
                156,
                146,
                129,
                34,
                87,
                108,
                199,
                227
            };

            // Guid(byte[]) reads the 16 bytes in the Guid's own field layout and throws if the
            // array is not exactly 16 bytes long.
            System.Guid objectGUID = new System.Guid(iidBytes);
            this.m_ConnectionPointContainer.FindConnectionPoint(ref objectGUID, out connectionPoint);
            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)connectionPoint;
            // Each Init creates a new empty list, so no helper from before a full release is
            // carried over.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// The constructor sets this once and it is kept for the provider's lifetime, so Init can
        /// look up the connection point again after each release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Holds one helper per add_ call, in subscription order. Init and the last removal set and
        /// clear it together with m_ConnectionPoint.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Shared by all five events. A null value here makes the next add_ call run Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
    }
}
