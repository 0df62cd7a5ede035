using System.Reflection;
using System.Runtime.InteropServices;
using System.Security;

[assembly: AssemblyVersion("1.2.0.0")]

namespace zenvoRia
{
	/// <summary>
	/// ClassInterfaceType.None exposes only the implemented event interface to COM, with no
	/// generated class interface.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __cTCPServer_SinkHelper : __cTCPServer
	{
		public __cTCPServer_TCPAcceptedEventHandler m_TCPAcceptedDelegate;

		public __cTCPServer_TCPDisConnectEventHandler m_TCPDisConnectDelegate;

		public __cTCPServer_DataArrivalEventHandler m_DataArrivalDelegate;

		public __cTCPServer_SockErrorEventHandler m_SockErrorDelegate;

		public int m_dwCookie;

		/// <summary>
		/// DispId must match the event's dispatch id in the source interface, because COM calls
		/// this method by that number, not by name.
		/// </summary>
		[DispId(3)]
		public void TCPAccepted([In] int hSocket)
		{
			// With no handler attached, the event is silently dropped.
			if (this.m_TCPAcceptedDelegate != null)
			{
				this.m_TCPAcceptedDelegate(hSocket);
			}
		}

		[DispId(4)]
		public void TCPDisConnect([In] int hSocket)
		{
			if (this.m_TCPDisConnectDelegate != null)
			{
				this.m_TCPDisConnectDelegate(hSocket);
			}
		}

		[DispId(5)]
		public void DataArrival([In] int hSocket, [In] int totalbytesrcvd, bool CancelData)
		{
			if (this.m_DataArrivalDelegate != null)
			{
				this.m_DataArrivalDelegate(hSocket, totalbytesrcvd, CancelData);
			}
		}

		[DispId(6)]
		public void SockError([In] int hSocket, [MarshalAs(UnmanagedType.BStr)] ref string wsaError)
		{
			if (this.m_SockErrorDelegate != null)
			{
				// wsaError is passed by ref, so a handler's change to the string goes back to the
				// COM caller.
				this.m_SockErrorDelegate(hSocket, ref wsaError);
			}
		}
		internal __cTCPServer_SinkHelper()
		{
			// The cookie starts at 0 until a connection id is stored here.
			this.m_dwCookie = 0;
			this.m_TCPAcceptedDelegate = null;
			this.m_TCPDisConnectDelegate = null;
			this.m_DataArrivalDelegate = null;
			this.m_SockErrorDelegate = null;
		}
	}
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __cOOEventListener_SinkHelper : __cOOEventListener
	{
		public __cOOEventListener_DocEventEventHandler m_DocEventDelegate;

		public int m_dwCookie;

		[DispId(3)]
		public void DocEvent([In] [MarshalAs(UnmanagedType.Struct)] ref object objParam)
		{
			if (this.m_DocEventDelegate != null)
			{
				// A handler may replace objParam, and the new value goes back to the caller.
				this.m_DocEventDelegate(ref objParam);
			}
		}
		internal __cOOEventListener_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_DocEventDelegate = null;
		}
	}
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __cTimer_SinkHelper : __cTimer
	{
		public __cTimer_TimerEventHandler m_TimerDelegate;

		public int m_dwCookie;

		[DispId(3)]
		public void Timer()
		{
			if (this.m_TimerDelegate != null)
			{
				this.m_TimerDelegate();
			}
		}
		internal __cTimer_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_TimerDelegate = null;
		}
	}
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __cOOEmbed_SinkHelper : __cOOEmbed
	{
		public __cOOEmbed_DocEventsEventHandler m_DocEventsDelegate;

		public int m_dwCookie;

		[DispId(3)]
		public void DocEvents([In] [MarshalAs(UnmanagedType.BStr)] ref string EventName, [In] [MarshalAs(UnmanagedType.Struct)] ref object objParam)
		{
			if (this.m_DocEventsDelegate != null)
			{
				this.m_DocEventsDelegate(ref EventName, ref objParam);
			}
		}
		internal __cOOEmbed_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_DocEventsDelegate = null;
		}
	}
}
