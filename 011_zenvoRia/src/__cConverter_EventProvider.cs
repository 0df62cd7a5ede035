/*
 * Connects COM connection-point events to .NET delegates for three events: SchemaProgress,
 * InsertProgress and IndexProgress. The constructor only stores the container. The first add_ call
 * runs Init, which finds one connection point and creates the helper list all three events share.
 * Each add_ call advises its own __cConverter_SinkHelper with one delegate and keeps it with its
 * cookie, and each remove_ call unadvises the first helper whose delegate for that event equals
 * the handler. Removing the last helper of any kind releases the connection point, and every add_
 * and remove_ body runs under Monitor on this instance.
 */
namespace zenvoRia
{
    internal sealed partial class __cConverter_EventProvider : zenvoRia.__cConverter_Event, System.IDisposable
    {
        public __cConverter_EventProvider(object connectionPointContainer)
        {
            // The cast fails with InvalidCastException for an object that does not implement
            // IConnectionPointContainer. The connection point itself is not looked up until the
            // first add_ call.
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
        }

        /// <summary>
        /// Each call makes a separate subscription, so a handler added twice runs twice per event
        /// and needs two removals.
        /// </summary>
        public void add_SchemaProgress(zenvoRia.__cConverter_SchemaProgressEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The connection point is null before the first subscription and after the last
                // removal. Init restores both it and the list.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConverter_SinkHelper sinkHelper = new zenvoRia.__cConverter_SinkHelper();

                int cookie = default(int);
                // If Advise throws, the finally still releases the lock and the helper never
                // enters the list.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The delegate is set after Advise, so an event arriving in between finds a null
                // field and the helper ignores it.
                sinkHelper.m_SchemaProgressDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches in subscription order and removes only the first helper whose SchemaProgress
        /// delegate equals handler. An unknown handler or a null list leaves everything unchanged.
        /// </summary>
        public void remove_SchemaProgress(zenvoRia.__cConverter_SchemaProgressEventHandler handler)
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
                            zenvoRia.__cConverter_SinkHelper sinkHelper = (zenvoRia.__cConverter_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_SchemaProgressDelegate != null && sinkHelper.m_SchemaProgressDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise with the stored cookie stops the source from calling
                                // this helper.
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // The count covers helpers of all three events, so the connection
                                // point stays while any subscription of any kind remains.
                                if (count <= 1)
                                {
                                    // Releases this wrapper's reference to the connection point.
                                    // Nulling both fields makes the next add_ call look it up
                                    // again.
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
        /// Follows the same steps as add_SchemaProgress, storing the handler in the InsertProgress
        /// field.
        /// </summary>
        public void add_InsertProgress(zenvoRia.__cConverter_InsertProgressEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConverter_SinkHelper sinkHelper = new zenvoRia.__cConverter_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_InsertProgressDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search and release rule as remove_SchemaProgress, matching on the
        /// InsertProgress field.
        /// </summary>
        public void remove_InsertProgress(zenvoRia.__cConverter_InsertProgressEventHandler handler)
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
                            zenvoRia.__cConverter_SinkHelper sinkHelper = (zenvoRia.__cConverter_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_InsertProgressDelegate != null && sinkHelper.m_InsertProgressDelegate.Equals(handler))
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
        /// Follows the same steps as add_SchemaProgress, storing the handler in the IndexProgress
        /// field.
        /// </summary>
        public void add_IndexProgress(zenvoRia.__cConverter_IndexProgressEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                zenvoRia.__cConverter_SinkHelper sinkHelper = new zenvoRia.__cConverter_SinkHelper();

                int cookie = default(int);
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_IndexProgressDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search and release rule as remove_SchemaProgress, matching on the
        /// IndexProgress field.
        /// </summary>
        public void remove_IndexProgress(zenvoRia.__cConverter_IndexProgressEventHandler handler)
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
                            zenvoRia.__cConverter_SinkHelper sinkHelper = (zenvoRia.__cConverter_SinkHelper)this.m_aEventSinkHelpers[i];
                            if (sinkHelper.m_IndexProgressDelegate != null && sinkHelper.m_IndexProgressDelegate.Equals(handler))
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
        /// Suppresses finalization so the garbage collector does not run it.
        /// </summary>
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only the add_ methods call this, while holding the lock and only when the connection
        /// point is null. It sets the connection point, then a new empty list. If
        /// FindConnectionPoint throws, both fields stay null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;

            byte[] iidBytes = new byte[16]
            {
                144,
                36,
                137,
                35,
                124,
                25,
                116,
                69,
                164,
                223,
                160,
                21,
                155,
                210,
                226,
                0
            };

            // Guid(byte[]) reads the bytes in the Guid's own field layout and requires exactly 16
            // of them.
            System.Guid objectGUID = new System.Guid(iidBytes);
            this.m_ConnectionPointContainer.FindConnectionPoint(ref objectGUID, out connectionPoint);
            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)connectionPoint;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// The constructor sets this once and it is kept, so Init can repeat the lookup after every
        /// full release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Holds one helper per add_ call in subscription order. It is set and cleared together
        /// with m_ConnectionPoint.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Shared by all three events. A null value here makes the next add_ call run Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
    }
}
