/*
 * Declares the managed bindings for a COM discovery control, so .NET code can create the control,
 * call its methods to start or stop local and remote discovery, and read its two done flags. Those
 * calls go out through the dual interface that the coclass exposes. Calls coming back from the
 * control arrive through a dispatch-only source interface. The sink helper implements that
 * interface and passes each callback on to whichever delegate is stored in it. Subscribing to the
 * coclass events hooks handlers into that callback path.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace cylaZa
{
	/// <summary>
	/// Receives callbacks from the control on the source interface and forwards each one to the
	/// matching delegate field, so one helper instance serves all three events.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __Discovery_Ctrl_SinkHelper : __Discovery_Ctrl
	{
		/// <summary>
		/// Null means no handler is attached, and the callback then returns without doing anything;
		/// the null checks in each method depend on this.
		/// </summary>
		public __Discovery_Ctrl_RemoteDiscoveryDoneEventHandler m_RemoteDiscoveryDoneDelegate;

		public __Discovery_Ctrl_LocalDiscoveryDoneEventHandler m_LocalDiscoveryDoneDelegate;

		public __Discovery_Ctrl_NewZerverDiscoveredEventHandler m_NewZerverDiscoveredDelegate;

		/// <summary>
		/// Starts at zero; nothing in this class reads or changes it after construction.
		/// </summary>
		public int m_dwCookie;

		public void RemoteDiscoveryDone()
		{
			if (m_RemoteDiscoveryDoneDelegate != null)
			{
				m_RemoteDiscoveryDoneDelegate();
			}
		}

		public void LocalDiscoveryDone()
		{
			if (m_LocalDiscoveryDoneDelegate != null)
			{
				m_LocalDiscoveryDoneDelegate();
			}
		}

		/// <summary>
		/// The string is passed by reference as an in/out BSTR, so a handler that assigns to it
		/// changes the value marshaled back to the control.
		/// </summary>
		public void NewZerverDiscovered(ref string a)
		{
			if (m_NewZerverDiscoveredDelegate != null)
			{
				m_NewZerverDiscoveredDelegate(ref a);
			}
		}

		/// <summary>
		/// Internal, so only code in this assembly can create a sink; every delegate starts unset,
		/// so callbacks are ignored until one is assigned.
		/// </summary>
		internal __Discovery_Ctrl_SinkHelper()
		{
			m_dwCookie = 0;
			m_RemoteDiscoveryDoneDelegate = null;
			m_LocalDiscoveryDoneDelegate = null;
			m_NewZerverDiscoveredDelegate = null;
		}
	}
	/// <summary>
	/// The control calls this source interface through IDispatch by DispId, so the DispIds, not the
	/// method names, have to match what the control fires.
	/// </summary>
	[ComImport]
	[Guid("8A9529A3-9669-4BF3-96B2-E7C0C85659B1")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface __Discovery_Ctrl
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void RemoteDiscoveryDone();

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void LocalDiscoveryDone();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void NewZerverDiscovered([In][Out][MarshalAs(UnmanagedType.BStr)] ref string zerverDetails);
	}
	/// <summary>
	/// Dual interface, reachable both by vtable and by IDispatch, so both the member order and the
	/// DispIds have to match the control's type library.
	/// </summary>
	[ComImport]
	[Guid("E1B73219-09A6-4EC1-8EE6-2A3CEEE6729F")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _Discovery_Ctrl
	{
		/// <summary>
		/// Readable and writable from managed code, so a caller can also reset the flag, not only
		/// poll it.
		/// </summary>
		[DispId(1073938433)]
		bool LOCAL_DISCOVERY_DONE
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938433)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938433)]
			[param: In]
			set;
		}

		[DispId(1073938434)]
		bool REMOTE_DISCOVERY_DONE
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938434)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938434)]
			[param: In]
			set;
		}

		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string getCurrentZerverDetails();

		/// <summary>
		/// The object return is marshaled from a VARIANT, so callers get a boxed value or null and
		/// must cast the result themselves.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object stopLocalDiscovery();

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object stopRemoteDiscovery();

		/// <summary>
		/// TimeOut is a 16-bit short, so callers must narrow larger values to the range -32768 to
		/// 32767 before calling.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object discoverLocalZervers([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In] short TimeOut);

		/// <summary>
		/// Both strings go over as BSTRs, and discoveryMode is a 16-bit short passed through to the
		/// control unchanged.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object discoverRemoteZervers([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In][MarshalAs(UnmanagedType.BStr)] string IPAddr, [In] short discoveryMode);
	}
	/// <summary>
	/// Keeping these delegates out of COM view leaves them usable only as managed event handler
	/// types.
	/// </summary>
	[ComVisible(false)]
	public delegate void __Discovery_Ctrl_RemoteDiscoveryDoneEventHandler();
	[ComVisible(false)]
	public delegate void __Discovery_Ctrl_LocalDiscoveryDoneEventHandler();
	[ComVisible(false)]
	public delegate void __Discovery_Ctrl_NewZerverDiscoveredEventHandler([In][Out][MarshalAs(UnmanagedType.BStr)] ref string zerverDetails);
	/// <summary>
	/// ComImport coclass, so creating it with new makes the runtime create the COM object from this
	/// CLSID; every extern member forwards to that object.
	/// </summary>
	[ComImport]
	[Guid("D129033D-708A-4287-B6A7-6C89755EA962")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("cylaZa.__Discovery_Ctrl\0\0")]
	[TypeLibType(TypeLibTypeFlags.FControl)]
	public class Discovery_CtrlClass : _Discovery_Ctrl, Discovery_Ctrl, __Discovery_Ctrl_Event
	{
		[DispId(1073938433)]
		public virtual extern bool LOCAL_DISCOVERY_DONE
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938433)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938433)]
			[param: In]
			set;
		}

		[DispId(1073938434)]
		public virtual extern bool REMOTE_DISCOVERY_DONE
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938434)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
			[DispId(1073938434)]
			[param: In]
			set;
		}

		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string getCurrentZerverDetails();

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object stopLocalDiscovery();

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object stopRemoteDiscovery();

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object discoverLocalZervers([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In] short TimeOut);

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object discoverRemoteZervers([In][MarshalAs(UnmanagedType.BStr)] string fileName, [In][MarshalAs(UnmanagedType.BStr)] string IPAddr, [In] short discoveryMode);

		/// <summary>
		/// The runtime binds these events to the __Discovery_Ctrl source interface named in
		/// ComSourceInterfaces, which is the interface the sink helper implements.
		/// </summary>
		public virtual extern event __Discovery_Ctrl_RemoteDiscoveryDoneEventHandler RemoteDiscoveryDone;

		public virtual extern event __Discovery_Ctrl_LocalDiscoveryDoneEventHandler LocalDiscoveryDone;

		public virtual extern event __Discovery_Ctrl_NewZerverDiscoveredEventHandler NewZerverDiscovered;
	}
}
