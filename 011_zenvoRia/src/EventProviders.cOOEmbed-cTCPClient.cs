/*
 * Connects COM connection-point events to .NET delegates for two COM objects. Each provider casts
 * the object given to its constructor to IConnectionPointContainer, and the first add_ call runs
 * Init to find one connection point by a fixed interface identifier. Each add_ call advises a new
 * sink helper and keeps it, with its cookie and one delegate, in a list. Each remove_ call finds
 * the matching sink and unadvises it, and after the last sink it releases the connection point so
 * a later add_ runs Init again. All add_ and remove_ calls lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace zenvoRia
{
	internal sealed partial class __cOOEmbed_EventProvider : __cOOEmbed_Event, IDisposable
	{
		// Fields
		private IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Sink helpers currently advised on the connection point; null before the first add_ and
		/// again after the last sink is removed.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null means not yet looked up or already released; add_ methods test it to decide whether
		/// Init must run.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			IConnectionPoint point = null;

			// Identifier of the event interface whose connection point the container is asked for.
			var guid = new Guid(new byte[] { 134, 164, 102, 2, 97, 166, 140, 70, 177, 113, 249, 175, 112, 16, 140, 90 });
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
			m_ConnectionPoint = (IConnectionPoint)point;
			// Init only runs while the connection point is null, which is also when the list is
			// null, so no advised sinks are dropped here.
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_DocEvents(__cOOEmbed_DocEventsEventHandler handler)
		{
			// Locking on the instance makes the connection point and the list change together
			// across concurrent add and remove calls.
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				var sink = new __cOOEmbed_SinkHelper();
				int cookie = 0;
				// Advise hooks the sink to the COM source and returns a cookie, which is stored on
				// the sink because Unadvise needs that same cookie to detach it.
				m_ConnectionPoint.Advise(sink, out cookie);
				sink.m_dwCookie = cookie;
				sink.m_DocEventsDelegate = handler;
				// Adding the same handler twice creates two sinks, so two removes are needed to
				// detach both.
				m_aEventSinkHelpers.Add(sink);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_DocEvents(__cOOEmbed_DocEventsEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				// A null list means nothing was added or the last sink was already removed, so
				// there is nothing to detach.
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				// count is read before any removal; it bounds the search and later shows whether
				// this was the last sink.
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}

				while (true)
				{
					var helper = (__cOOEmbed_SinkHelper)(m_aEventSinkHelpers[index]);
					// Only the first sink whose delegate equals the handler is removed; an unknown
					// handler leaves everything unchanged once index reaches count.
					if (helper.m_DocEventsDelegate != null && helper.m_DocEventsDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(helper.m_dwCookie);
						// count predates RemoveAt, so 1 means the list is now empty: with two
						// sinks the first remove keeps the connection point, and the second sees
						// count 1, releases it and nulls both fields so the next add_ runs Init.
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					index++;
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		// Constructor
		public __cOOEmbed_EventProvider(object InputObject)
		{
			// The cast throws InvalidCastException for an object that is not a connection point
			// container; the connection point itself is found lazily.
			m_ConnectionPointContainer = (IConnectionPointContainer)InputObject;
		}

		public void Dispose()
		{
			// Dispose only suppresses finalization; sinks stay advised until their handlers are
			// removed.
			GC.SuppressFinalize(this);
		}
	}

	internal sealed partial class __cTCPClient_EventProvider : __cTCPClient_Event, IDisposable
	{
		// Fields
		private IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// One list holds sinks for all four events; each sink carries only the delegate it was
		/// added for, and its other delegate fields stay null.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			IConnectionPoint point = null;
			// One connection point, found by this identifier, serves all four events.
			var guid = new Guid(new byte[] { 184, 23, 112, 237, 207, 117, 3, 65, 129, 128, 221, 142, 133, 139, 216, 112 });
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
			m_ConnectionPoint = (IConnectionPoint)point;
			m_aEventSinkHelpers = new ArrayList();
		}

		public void add_TCPConnect(__cTCPClient_TCPConnectEventHandler handler)
		{
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				var sink = new __cTCPClient_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(sink, out cookie);
				sink.m_dwCookie = cookie;
				sink.m_TCPConnectDelegate = handler;
				m_aEventSinkHelpers.Add(sink);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_TCPConnect(__cTCPClient_TCPConnectEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}

				while (true)
				{
					var helper = (__cTCPClient_SinkHelper)(m_aEventSinkHelpers[index]);
					// Sinks added for other events have a null TCPConnect delegate and are passed
					// over.
					if (helper.m_TCPConnectDelegate != null && helper.m_TCPConnectDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(helper.m_dwCookie);
						if (count <= 1)
						{
							// count covers the whole shared list, so the connection point is
							// released only when this was the last sink of any event.
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					index++;
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void add_TCPDisConnect(__cTCPClient_TCPDisConnectEventHandler handler)
		{
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				var sink = new __cTCPClient_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(sink, out cookie);
				sink.m_dwCookie = cookie;
				sink.m_TCPDisConnectDelegate = handler;
				m_aEventSinkHelpers.Add(sink);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_TCPDisConnect(__cTCPClient_TCPDisConnectEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}

				while (true)
				{
					var helper = (__cTCPClient_SinkHelper)(m_aEventSinkHelpers[index]);
					// Sinks added for other events have a null TCPDisConnect delegate and are
					// passed over.
					if (helper.m_TCPDisConnectDelegate != null && helper.m_TCPDisConnectDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(helper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					index++;
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void add_DataArrival(__cTCPClient_DataArrivalEventHandler handler)
		{
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				var sink = new __cTCPClient_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(sink, out cookie);
				sink.m_dwCookie = cookie;
				sink.m_DataArrivalDelegate = handler;
				m_aEventSinkHelpers.Add(sink);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_DataArrival(__cTCPClient_DataArrivalEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}

				while (true)
				{
					var helper = (__cTCPClient_SinkHelper)(m_aEventSinkHelpers[index]);
					// Sinks added for other events have a null DataArrival delegate and are passed
					// over.
					if (helper.m_DataArrivalDelegate != null && helper.m_DataArrivalDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(helper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					index++;
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void add_SockError(__cTCPClient_SockErrorEventHandler handler)
		{
			Monitor.Enter(this);

			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				var sink = new __cTCPClient_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(sink, out cookie);
				sink.m_dwCookie = cookie;
				sink.m_SockErrorDelegate = handler;
				m_aEventSinkHelpers.Add(sink);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_SockError(__cTCPClient_SockErrorEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}

				while (true)
				{
					var helper = (__cTCPClient_SinkHelper)(m_aEventSinkHelpers[index]);
					// Sinks added for other events have a null SockError delegate and are passed
					// over.
					if (helper.m_SockErrorDelegate != null && helper.m_SockErrorDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(helper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					index++;
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		// Constructor
		public __cTCPClient_EventProvider(object InputObject)
		{
			// The cast throws InvalidCastException for an object that is not a connection point
			// container.
			m_ConnectionPointContainer = (IConnectionPointContainer)InputObject;
		}

		public void Dispose()
		{
			// Handlers stay advised after Dispose until they are removed.
			GC.SuppressFinalize(this);
		}
	}
}
