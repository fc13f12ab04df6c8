using System.Runtime.InteropServices;

namespace cylaZa
{
	/// <summary>
	/// The coclass interface: it carries the IID of the default interface _Discovery_Ctrl, and
	/// `new Discovery_Ctrl()` creates a Discovery_CtrlClass.
	/// </summary>
	[ComImport]
	[Guid("E1B73219-09A6-4EC1-8EE6-2A3CEEE6729F")]
	[CoClass(typeof(Discovery_CtrlClass))]
	public interface Discovery_Ctrl : _Discovery_Ctrl, __Discovery_Ctrl_Event
	{
	}
	/// <summary>
	/// The events of __Discovery_Ctrl as .NET events; the runtime hands each add and remove on
	/// the coclass to a __Discovery_Ctrl_EventProvider.
	/// </summary>
	[ComEventInterface(typeof(__Discovery_Ctrl), typeof(__Discovery_Ctrl_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface __Discovery_Ctrl_Event
	{
		event __Discovery_Ctrl_RemoteDiscoveryDoneEventHandler RemoteDiscoveryDone;

		event __Discovery_Ctrl_LocalDiscoveryDoneEventHandler LocalDiscoveryDone;

		event __Discovery_Ctrl_NewZerverDiscoveredEventHandler NewZerverDiscovered;
	}
	/// <summary>
	/// The provider's add_ and remove_ methods are the accessors of the events above.
	/// </summary>
	internal sealed partial class __Discovery_Ctrl_EventProvider
	{
		event __Discovery_Ctrl_RemoteDiscoveryDoneEventHandler __Discovery_Ctrl_Event.RemoteDiscoveryDone { add { add_RemoteDiscoveryDone(value); } remove { remove_RemoteDiscoveryDone(value); } }

		event __Discovery_Ctrl_LocalDiscoveryDoneEventHandler __Discovery_Ctrl_Event.LocalDiscoveryDone { add { add_LocalDiscoveryDone(value); } remove { remove_LocalDiscoveryDone(value); } }

		event __Discovery_Ctrl_NewZerverDiscoveredEventHandler __Discovery_Ctrl_Event.NewZerverDiscovered { add { add_NewZerverDiscovered(value); } remove { remove_NewZerverDiscovered(value); } }
	}
}
