/*
 * Lets .NET handlers attach to the component's events through COM connection points. The provider
 * keeps the object's connection point container, and Init finds the events connection point and
 * starts the list of sink helpers. Each sink helper carries a cookie field that starts at zero.
 */
using System;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Security.Permissions;
using CoESFpAppLib;
namespace CoESFpAppLib {
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _IESFpAppEvents_SinkHelper : _IESFpAppEvents
	{
		public int m_dwCookie;

		internal _IESFpAppEvents_SinkHelper()
		{
			m_dwCookie = 0;
		}
	}

    internal sealed partial class _IESFpAppEvents_EventProvider : _IESFpAppEvents_Event, IDisposable 
	{
	    private IConnectionPointContainer m_ConnectionPointContainer;
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;
		private void Init() 
		{
			IConnectionPoint iConnectionPoint = null;
			// Interface id of the events interface, given as raw bytes, used to select its
			// connection point.
			Guid connectionPointGuid = new Guid(new byte[] { 26, 120, 206, 38, 28, 34, 30, 73, 173, 21, 27, 89, 223, 7, 128, 50 });
			m_ConnectionPointContainer.FindConnectionPoint(ref connectionPointGuid, out iConnectionPoint);
			m_ConnectionPoint = (IConnectionPoint)iConnectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}
		public _IESFpAppEvents_EventProvider(Object container)
		{
			// The cast throws InvalidCastException if the object is not a connection point
			// container; Init must run before the connection point or sink list is used.
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}
		public void Dispose()
		{
			// Only tells the garbage collector not to finalize this object.
			GC.SuppressFinalize(this);
		}
    }
}
