using System.Runtime.InteropServices;

namespace CoESFpAppLib
{
	// The server's event source interface; its members are not known, so it declares none.
	[ComImport]
	[Guid("26CE781A-221C-491E-AD15-1B59DF078032")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface _IESFpAppEvents
	{
	}

	// Events are subscribed through the provider's add_ and remove_ methods, so this declares none.
	[ComEventInterface(typeof(_IESFpAppEvents), typeof(_IESFpAppEvents_EventProvider))]
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _IESFpAppEvents_Event
	{
	}

	[ComImport]
	[Guid("D218B558-0973-4198-9209-B76E278D2561")]
	[CoClass(typeof(ESFpAppClass))]
	public interface ESFpApp : IESFpApp, _IESFpAppEvents_Event
	{
	}
}
