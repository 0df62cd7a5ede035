/*
 * Receives calls from a COM connection point and passes each one to the .NET delegate stored for
 * that event. An event provider creates one instance per subscription, advises it, stores the
 * cookie in m_dwCookie and fills one delegate field. Every advised sink is called, so the null
 * checks make each instance react only to its own event.
 */
namespace zenvoRia
{
    /// <summary>
    /// ClassInterface None stops COM from generating a class interface, so COM callers reach this
    /// object only through the interfaces it implements. FHidden hides the type in type-library
    /// browsers.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __cConnection_SinkHelper : zenvoRia.__cConnection
    {
        internal __cConnection_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_CommitTransCompleteDelegate = null;
            this.m_RollbackTransCompleteDelegate = null;
            this.m_CommitForSavePointCompleteDelegate = null;
            this.m_SavePointReleasedDelegate = null;
            this.m_RollbackToSavePointCompleteDelegate = null;
        }

        public void CommitTransComplete()
        {
            if (this.m_CommitTransCompleteDelegate != null)
            {
                this.m_CommitTransCompleteDelegate();
            }
        }

        public void RollbackTransComplete()
        {
            if (this.m_RollbackTransCompleteDelegate != null)
            {
                this.m_RollbackTransCompleteDelegate();
            }
        }

        /// <summary>
        /// Name is passed on by reference, so any value a handler assigns to it flows back to the
        /// caller of this method.
        /// </summary>
        public void CommitForSavePointComplete(ref string Name)
        {
            if (this.m_CommitForSavePointCompleteDelegate != null)
            {
                this.m_CommitForSavePointCompleteDelegate(ref Name);
            }
        }

        public void SavePointReleased(ref string Name)
        {
            if (this.m_SavePointReleasedDelegate != null)
            {
                this.m_SavePointReleasedDelegate(ref Name);
            }
        }

        public void RollbackToSavePointComplete(ref string Name)
        {
            if (this.m_RollbackToSavePointCompleteDelegate != null)
            {
                this.m_RollbackToSavePointCompleteDelegate(ref Name);
            }
        }

        public zenvoRia.__cConnection_CommitTransCompleteEventHandler m_CommitTransCompleteDelegate;

        public zenvoRia.__cConnection_RollbackTransCompleteEventHandler m_RollbackTransCompleteDelegate;

        public zenvoRia.__cConnection_CommitForSavePointCompleteEventHandler m_CommitForSavePointCompleteDelegate;

        public zenvoRia.__cConnection_SavePointReleasedEventHandler m_SavePointReleasedDelegate;

        public zenvoRia.__cConnection_RollbackToSavePointCompleteEventHandler m_RollbackToSavePointCompleteDelegate;

        /// <summary>
        /// Holds the cookie returned by Advise, which the provider later passes to Unadvise. It is
        /// 0 until the provider sets it.
        /// </summary>
        public int m_dwCookie;
    }
}
