/*
 * Connects COM connection-point events to .NET delegates for four event sources. Each provider
 * class wraps an IConnectionPointContainer passed to its constructor, and its add_ and remove_
 * methods subscribe and unsubscribe handlers. On the first add, Init asks the container for the
 * connection point named by a fixed interface ID and creates the sink list. Every add then creates
 * a fresh sink helper, advises it, and stores the returned cookie, the handler and the helper.
 * Removal finds the first helper whose stored handler equals the one given and unadvises it by
 * cookie; when no helpers remain, it releases the connection point so the next add goes through
 * Init again.
 */
namespace zenvoRia {
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.CompilerServices;
  
  
  [ComVisibleAttribute(false)]
  internal sealed partial class __cRecordset_EventProvider : zenvoRia.__cRecordset_Event, System.IDisposable
  {
    
    /// <summary>
    /// Set once by the constructor and kept for the provider's lifetime. Init queries it again each
    /// time the connection point has been released, so it must still be usable after all handlers
    /// are gone.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    
    /// <summary>
    /// Holds one sink helper per completed add call, across all Recordset events of this provider.
    /// It is null until the first add and null again after the last helper is removed; the remove
    /// methods treat null as nothing to do.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    
    /// <summary>
    /// Null means no live subscription. Every add method checks this field to decide whether Init
    /// must run first.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
      // Guid(byte[]) reads the first three groups of the sixteen bytes little-endian, so this byte
      // order is not the textual order of the interface ID.
      System.Guid tmpguid = new System.Guid(new byte[] {
              0x8A,
              0x73,
              0xB0,
              0x2E,
              0x54,
              0x8E,
              0x06,
              0x45,
              0xB8,
              0x74,
              0x93,
              0xED,
              0xE6,
              0x68,
              0x05,
              0xBF});
      m_ConnectionPointContainer.FindConnectionPoint(ref  tmpguid, out  pConnectionPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pConnectionPoint;
      // Each Init creates a new list. By the time Init runs again, the last removal has already
      // set the old list to null, so helpers from different subscription cycles never share a
      // list.
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }
    
    /// <summary>
    /// Each call advises a brand-new sink, even for a handler that is already subscribed. Adding
    /// the same handler twice therefore yields two helpers with two cookies, and the handler must
    /// be removed twice.
    /// </summary>
    public void add_FieldChange(__cRecordset_FieldChangeEventHandler a)
    {
      // Locking on this serialises every add and remove of this provider, including the lazy Init
      // and the list updates. The finally block releases the monitor even if Init or Advise
      // throws.
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        // Advise registers the sink with the COM source and returns the cookie that Unadvise needs
        // later. If Advise throws, the helper never reaches the list, so nothing has to be undone.
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        // Only the FieldChange slot of this helper is set. The other remove_ methods skip helpers
        // whose own slot is null, so they never match this helper.
        oSink.m_FieldChangeDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Removes at most one subscription: the first helper, in add order, whose FieldChange delegate
    /// equals a. Delegate equality compares target and method, so a fresh delegate built from the
    /// same instance method also matches. If nothing matches, or nothing was ever added, the call
    /// changes nothing.
    /// </summary>
    public void remove_FieldChange(__cRecordset_FieldChangeEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        // A null list means either Init has not run yet or the last helper was already removed. In
        // both cases there is no connection point to unadvise.
        if (!(m_aEventSinkHelpers == null))
        {
          // Count is read once before the loop. It stays valid because the loop breaks right after
          // RemoveAt and never indexes the shortened list.
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_FieldChangeDelegate != null)
              {
                if (oSink.m_FieldChangeDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  // The cookie is taken from the helper itself, so the helper's position in the
                  // list does not affect which sink is unadvised.
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // Count is the list size before this removal, so 1 means the list is now empty
                  // across all events of this provider, not just FieldChange. Example: with one
                  // FieldChange helper and one Move helper, Count is 2, so removing FieldChange
                  // keeps the connection point alive for Move.
                  if (Count == 1)
                  {
                    // Releases the interop reference. With the field set to null, the next add of
                    // any event calls Init and gets a fresh connection point from the container.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Follows the same path as add_FieldChange but stores the handler in the Move slot. This
    /// helper shares the list and the connection point with the other Recordset events.
    /// </summary>
    public void add_Move(__cRecordset_MoveEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_MoveDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// The scan skips every helper whose Move slot is null, which includes every helper created by
    /// a different add method.
    /// </summary>
    public void remove_Move(__cRecordset_MoveEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_MoveDelegate != null)
              {
                if (oSink.m_MoveDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // Here too, Count is the size before removal, so the connection point is
                  // released only when this Move helper was the provider's only helper.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Each call creates and advises one new helper whose only filled slot is AddNew, then appends
    /// it to the shared list under the monitor.
    /// </summary>
    public void add_AddNew(__cRecordset_AddNewEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_AddNewDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Only helpers created by add_AddNew have a non-null AddNew slot, so only they can match a
    /// here.
    /// </summary>
    public void remove_AddNew(__cRecordset_AddNewEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_AddNewDelegate != null)
              {
                // Delegate.Equals compares a multicast handler by its whole invocation list in
                // order, so a combined delegate matches only an equal combination.
                if (oSink.m_AddNewDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Follows the shared subscription path, with the handler kept in the Delete slot of a new
    /// helper.
    /// </summary>
    public void add_Delete(__cRecordset_DeleteEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_DeleteDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Removes the earliest-added helper whose Delete delegate equals a and unadvises its cookie.
    /// Any later duplicates stay subscribed.
    /// </summary>
    public void remove_Delete(__cRecordset_DeleteEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_DeleteDelegate != null)
              {
                if (oSink.m_DeleteDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // The release happens only when this was the provider's last helper, because
                  // Count includes helpers of every Recordset event.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Advises one new helper per call for QueryFinished. If Init or Advise throws, the list is
    /// left unchanged and the monitor is still released.
    /// </summary>
    public void add_QueryFinished(__cRecordset_QueryFinishedEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_QueryFinishedDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Does nothing when the list is null or no QueryFinished helper equals a.
    /// </summary>
    public void remove_QueryFinished(__cRecordset_QueryFinishedEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_QueryFinishedDelegate != null)
              {
                if (oSink.m_QueryFinishedDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Stores the handler in the Reset slot of a new helper after advising it on the shared
    /// connection point.
    /// </summary>
    public void add_Reset(__cRecordset_ResetEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cRecordset_SinkHelper oSink = new zenvoRia.__cRecordset_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_ResetDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// After a match, it removes the helper from the list, unadvises it, and stops the scan, so at
    /// most one Reset subscription is removed per call.
    /// </summary>
    public void remove_Reset(__cRecordset_ResetEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cRecordset_SinkHelper oSink = (zenvoRia.__cRecordset_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_ResetDelegate != null)
              {
                if (oSink.m_ResetDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Takes the COM object whose events are wanted. The explicit cast queries it for
    /// IConnectionPointContainer and throws InvalidCastException if that interface is missing. A
    /// null argument is stored as null and fails later, when the first add calls Init.
    /// </summary>
    public __cRecordset_EventProvider(object a) : 
            base()
    {
      m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) (a));
    }
    
    /// <summary>
    /// Keeps the GC from running the class's finalizer.
    /// </summary>
    public void Dispose()
    {
      // Advised sinks and the connection point are left as they are here. Only the remove_ methods
      // unadvise helpers and release the connection point.
      System.GC.SuppressFinalize(this);
    }
  }
  
  [ComVisibleAttribute(false)]
  internal sealed partial class __cTimer_EventProvider : zenvoRia.__cTimer_Event, System.IDisposable
  {
    
    /// <summary>
    /// Stored by the constructor and queried by Init whenever no connection point is held.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    
    /// <summary>
    /// Holds one helper per add_Timer call; it is null before the first add and after the last
    /// removal.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    
    /// <summary>
    /// Null means Init has not run or the last Timer handler was removed.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Looks up this provider's outgoing interface on the container. It is reached only from
    /// add_Timer while the monitor is held.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
      // The Guid(byte[]) constructor treats the first four, then two, then two bytes as
      // little-endian fields.
      System.Guid tmpguid = new System.Guid(new byte[] {
              0xBD,
              0xCA,
              0x1A,
              0xD3,
              0x5F,
              0x2E,
              0xB8,
              0x49,
              0xBE,
              0x9C,
              0xBD,
              0xFF,
              0xB4,
              0x72,
              0x97,
              0xF7});
      m_ConnectionPointContainer.FindConnectionPoint(ref  tmpguid, out  pConnectionPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pConnectionPoint;
      // Creates a fresh list for the new subscription cycle.
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }
    
    /// <summary>
    /// Each call creates and advises a new helper, so the same handler can be subscribed more than
    /// once and needs a matching removal for each add.
    /// </summary>
    public void add_Timer(__cTimer_TimerEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cTimer_SinkHelper oSink = new zenvoRia.__cTimer_SinkHelper();
        int SinkID;
        // The cookie returned here is the only handle Unadvise accepts later, so it is stored on
        // the helper before the helper enters the list.
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_TimerDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Removes only the first helper whose Timer delegate equals a. Because this provider has a
    /// single event, every helper in the list has a Timer slot set.
    /// </summary>
    public void remove_Timer(__cTimer_TimerEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cTimer_SinkHelper oSink = (zenvoRia.__cTimer_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_TimerDelegate != null)
              {
                if (oSink.m_TimerDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // With a single event type, Count 1 means the Timer handler being removed was
                  // the last one, so the connection point is released and Init will run again on
                  // the next add.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// The cast throws InvalidCastException if the object does not implement
    /// IConnectionPointContainer. A null argument is only detected when Init first runs.
    /// </summary>
    public __cTimer_EventProvider(object a) : 
            base()
    {
      m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) (a));
    }
    
    /// <summary>
    /// Keeps the GC from running the finalizer.
    /// </summary>
    public void Dispose()
    {
      // No sinks are unadvised here; handlers stay advised until remove_Timer is called for each
      // one.
      System.GC.SuppressFinalize(this);
    }
  }
  
  [ComVisibleAttribute(false)]
  internal sealed partial class __cOOEventListener_EventProvider : zenvoRia.__cOOEventListener_Event, System.IDisposable
  {
    
    /// <summary>
    /// Set by the constructor; Init queries it for the DocEvent connection point.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    
    /// <summary>
    /// One entry per add_DocEvent call; it is null when no handler is subscribed.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    
    /// <summary>
    /// Checked by add_DocEvent to decide whether Init must run first.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Obtains the connection point and starts an empty helper list. An exception from
    /// FindConnectionPoint leaves both fields unchanged.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
      // The sixteen bytes are read by Guid(byte[]), with the first three groups little-endian.
      System.Guid tmpguid = new System.Guid(new byte[] {
              0x4B,
              0x88,
              0x9E,
              0xC9,
              0xB8,
              0xD6,
              0x4B,
              0x43,
              0x98,
              0xDC,
              0xCA,
              0x61,
              0xA5,
              0x68,
              0xD7,
              0xBC});
      m_ConnectionPointContainer.FindConnectionPoint(ref  tmpguid, out  pConnectionPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pConnectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }
    
    /// <summary>
    /// Takes the monitor, runs Init when needed, advises a new helper, and then records its cookie
    /// and the DocEvent handler.
    /// </summary>
    public void add_DocEvent(__cOOEventListener_DocEventEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cOOEventListener_SinkHelper oSink = new zenvoRia.__cOOEventListener_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        // The handler is assigned after Advise has returned, so the helper already holds its
        // cookie when it is added to the list.
        oSink.m_DocEventDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Scans helpers in add order and removes the first one whose DocEvent delegate equals a. A
    /// handler that was never added leaves everything unchanged.
    /// </summary>
    public void remove_DocEvent(__cOOEventListener_DocEventEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cOOEventListener_SinkHelper oSink = (zenvoRia.__cOOEventListener_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_DocEventDelegate != null)
              {
                if (oSink.m_DocEventDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // This provider has only DocEvent helpers, so Count 1 means no subscriber
                  // remains and the connection point can be released.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Casts the given COM object to IConnectionPointContainer. Nothing else happens until the
    /// first add.
    /// </summary>
    public __cOOEventListener_EventProvider(object a) : 
            base()
    {
      m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) (a));
    }
    
    /// <summary>
    /// Keeps the GC from running the finalizer.
    /// </summary>
    public void Dispose()
    {
      // Subscriptions are not touched here; each one stays until remove_DocEvent is called for it.
      System.GC.SuppressFinalize(this);
    }
  }
  
  [ComVisibleAttribute(false)]
  internal sealed partial class __cTCPServer_EventProvider : zenvoRia.__cTCPServer_Event, System.IDisposable
  {
    
    /// <summary>
    /// Stored by the constructor; it is the source of the connection point for all four TCP server
    /// events.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    
    /// <summary>
    /// One shared list of helpers for TCPAccepted, TCPDisConnect, DataArrival and SockError. Each
    /// helper carries only the delegate of the add method that created it.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    
    /// <summary>
    /// Shared by all four events. It stays held while any helper of any of them is in the list.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Runs on the first add of any of the four events, and again after the last helper has been
    /// removed.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
      // These bytes are written in decimal rather than hex but go through the same Guid(byte[])
      // constructor.
      System.Guid tmpguid = new System.Guid(new byte[] {
              14,
              142,
              118,
              69,
              3,
              194,
              31,
              73,
              146,
              109,
              21,
              210,
              46,
              188,
              81,
              85});
      m_ConnectionPointContainer.FindConnectionPoint(ref  tmpguid, out  pConnectionPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pConnectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }
    
    /// <summary>
    /// Advises a new helper per call and stores the handler in its TCPAccepted slot. Handlers for
    /// the other three events use separate helpers in the same list.
    /// </summary>
    public void add_TCPAccepted(__cTCPServer_TCPAcceptedEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cTCPServer_SinkHelper oSink = new zenvoRia.__cTCPServer_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_TCPAcceptedDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Only helpers with a TCPAccepted delegate are compared. The first equal one is removed from
    /// the list and unadvised.
    /// </summary>
    public void remove_TCPAccepted(__cTCPServer_TCPAcceptedEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cTCPServer_SinkHelper oSink = (zenvoRia.__cTCPServer_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_TCPAcceptedDelegate != null)
              {
                if (oSink.m_TCPAcceptedDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // Count covers helpers of all four events. Example: one TCPAccepted and two
                  // DataArrival helpers give Count 3, so removing TCPAccepted leaves the
                  // connection point in place.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Follows the shared path: lazy Init, Advise, then the cookie and the TCPDisConnect handler
    /// are stored on a new helper in the list.
    /// </summary>
    public void add_TCPDisConnect(__cTCPServer_TCPDisConnectEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cTCPServer_SinkHelper oSink = new zenvoRia.__cTCPServer_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_TCPDisConnectDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Removes one TCPDisConnect subscription per call, the earliest one added that equals a.
    /// </summary>
    public void remove_TCPDisConnect(__cTCPServer_TCPDisConnectEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cTCPServer_SinkHelper oSink = (zenvoRia.__cTCPServer_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_TCPDisConnectDelegate != null)
              {
                if (oSink.m_TCPDisConnectDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  // The connection point is released only if this TCPDisConnect helper was the
                  // last helper of any TCP server event.
                  if (Count == 1)
                  {
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Each call adds one DataArrival helper with its own cookie, so adding a handler twice means
    /// it must be removed twice.
    /// </summary>
    public void add_DataArrival(__cTCPServer_DataArrivalEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cTCPServer_SinkHelper oSink = new zenvoRia.__cTCPServer_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_DataArrivalDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Helpers whose DataArrival slot is null belong to the other events and are skipped.
    /// </summary>
    public void remove_DataArrival(__cTCPServer_DataArrivalEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cTCPServer_SinkHelper oSink = (zenvoRia.__cTCPServer_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_DataArrivalDelegate != null)
              {
                if (oSink.m_DataArrivalDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  if (Count == 1)
                  {
                    // Releasing and nulling the connection point makes the next add of any TCP
                    // server event call Init again.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// Subscribes a SockError handler through a new helper, under the same monitor as the other
    /// three events.
    /// </summary>
    public void add_SockError(__cTCPServer_SockErrorEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
          Init();
        zenvoRia.__cTCPServer_SinkHelper oSink = new zenvoRia.__cTCPServer_SinkHelper();
        int SinkID;
        m_ConnectionPoint.Advise(oSink, out SinkID);
        oSink.m_dwCookie = SinkID;
        oSink.m_SockErrorDelegate = a;
        m_aEventSinkHelpers.Add(oSink);
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// A null list or a handler that was never added leaves the provider unchanged.
    /// </summary>
    public void remove_SockError(__cTCPServer_SockErrorEventHandler a)
    {
      System.Threading.Monitor.Enter(this);
      try
      {
        if (!(m_aEventSinkHelpers == null))
        {
          int Count = m_aEventSinkHelpers.Count;
          int index = 0;
          if (0 < Count)
          {
            do
            {
              zenvoRia.__cTCPServer_SinkHelper oSink = (zenvoRia.__cTCPServer_SinkHelper) m_aEventSinkHelpers[index];
              if (oSink.m_SockErrorDelegate != null)
              {
                if (oSink.m_SockErrorDelegate.Equals(a) == true)
                {
                  m_aEventSinkHelpers.RemoveAt(index);
                  m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                  if (Count == 1)
                  {
                    // Reached only when the list held just this SockError helper, so no other TCP
                    // server event is left subscribed.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                  }
                  break;
                }
              }
              ++index;
            } while (index < Count);
          }
        }
      }
      finally
      {
        System.Threading.Monitor.Exit(this);
      }
    }
    
    /// <summary>
    /// The explicit cast throws InvalidCastException when the object lacks
    /// IConnectionPointContainer. A null argument is stored and fails at the first Init.
    /// </summary>
    public __cTCPServer_EventProvider(object a) : 
            base()
    {
      m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) (a));
    }
    
    /// <summary>
    /// Keeps the GC from running the finalizer.
    /// </summary>
    public void Dispose()
    {
      // The four events' sinks stay advised after this call; only the remove_ methods unadvise
      // them.
      System.GC.SuppressFinalize(this);
    }
  }
}
