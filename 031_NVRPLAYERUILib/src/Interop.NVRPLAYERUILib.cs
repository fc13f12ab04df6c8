/*
 * Declares the types a managed host needs to receive events from a COM player UI control: a
 * stream-type enumeration, an IDispatch event interface, a second enumeration with the same
 * members, and a sink class that implements that interface. When the control raises an event, COM
 * invokes the matching sink method by its dispatch id. The sink then calls the delegate stored for
 * that event, or does nothing if none is stored. The constructor leaves the cookie at 0 and every
 * delegate field null, so events are dropped until a handler is assigned.
 */
namespace NVRPLAYERUILib
{
	/// <summary>
	/// Stream types
	/// </summary>
	public enum VDBStreamTypes
	{
		/// <summary>
		/// Members take the default C# numbering, so video is 0, audio is 1 and text is 2; code
		/// that passes these across COM as integers depends on that order.
		/// </summary>
		eVDBVideoStream,
		eVDBAudioStream,
		eVDBTextStream
	}
}
namespace NVRPLAYERUILib
{
	/// <summary>
	/// Event interface
	/// </summary>
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("9D35F85F-9ECA-487E-B2D1-D94B8B657C1C")]
	[global::System.Runtime.InteropServices.ComImport()]
	[global::System.Runtime.InteropServices.InterfaceType(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface _IVelnerioPlayerUIEvents
	{
		/// <summary>
		/// COM dispatches each event by this number, not by method name or declaration order, so
		/// every DispId here must keep matching the control's event ids or events reach the wrong
		/// handler or none.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnHelpContext(int lHelpContext);
		/// <summary>
		/// The position arrives as a DateTime with whole-second precision implied by the separate
		/// hundredths value, which carries the sub-second part (0 to 99 if it follows the name).
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(2)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnPlayPosition(System.DateTime dateTime, short sHundredths);
		/// <summary>
		/// TypeLibFunc flag 64 is FHidden, which hides the method from type-library browsers
		/// without changing how it is called; pPos is marshalled as a raw IUnknown, so the handler
		/// must cast it to whatever COM interface it expects.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(3)]
		[global::System.Runtime.InteropServices.TypeLibFunc((short)(64))]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnVDBPlayPostion([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)] [global::System.Runtime.InteropServices.In()] object pPos);
		/// <summary>
		/// Carries no arguments, so a handler cannot tell where the release happened; the
		/// click-with-coordinates event below supplies pane, camera and point.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(4)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnRButtonUp();
		[global::System.Runtime.InteropServices.DispId(5)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnPlayerInitialized();
		[global::System.Runtime.InteropServices.DispId(6)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnTextButton(short sCurrentState);
		[global::System.Runtime.InteropServices.DispId(7)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnFullScreen(short sFullScreenState);
		/// <summary>
		/// Coordinates are 16-bit shorts, so values outside -32768 to 32767 cannot be represented
		/// by this signature.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(8)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnRButtonClick(short nPane, short nCamera, short pointX, short pointY);
		[global::System.Runtime.InteropServices.DispId(9)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnPaneSelect(short sPane, short sCamera);
		/// <summary>
		/// The BStr string is converted to a managed string on entry; the handler gets the camera
		/// details as text, and parsing it is left to the handler.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(10)]
		[global::System.Runtime.InteropServices.TypeLibFunc((short)(64))]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnDropCamera(short nPane, short nCamera, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.In()] string bsRetXml);
		[global::System.Runtime.InteropServices.DispId(11)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnAudioButton(short sCurrentState);
		[global::System.Runtime.InteropServices.DispId(12)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnTextIcon(short sCamera);
		/// <summary>
		/// Like the earlier position event, but it also passes a camera count alongside the
		/// IUnknown position object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(13)]
		[global::System.Runtime.InteropServices.TypeLibFunc((short)(64))]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnVDBPlayPosition2([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)] [global::System.Runtime.InteropServices.In()] object pPos, int lCameras);
		[global::System.Runtime.InteropServices.DispId(14)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnZoom(short sZoomMode);
		[global::System.Runtime.InteropServices.DispId(15)]
		[global::System.Runtime.InteropServices.TypeLibFunc((short)(64))]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnDropLiveCamera([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.In()] string bstrURL, int lPort, short sCamera, short sPane);
		/// <summary>
		/// Both out values are written back to the COM caller after the handler returns, which lets
		/// the host report a result and whether it consumed the mouse message.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(16)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnMouseAction(int nMessage, int nFlags, int xyPoint, int zDelta, out int lLResult, out int pBHandled);
		/// <summary>
		/// Same out-parameter contract as the mouse action event; the window handle arrives as a
		/// 32-bit int, so it only holds handles that fit in 32 bits.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(17)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnMouseActivate(int hwndDeskTop, int nHitTest, int message, out int lLResult, out int pBHandled);
		/// <summary>
		/// The hundredths value is a byte here, not a short as in the play-position event, so
		/// handlers that share logic between the two must convert it.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(18)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnFrameDetails(short nPane, short nStream, int nFrame, int nNumFrames, System.DateTime dtFrameTime, byte byHundredths, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.In()] string bstrTimeStamp, short nSpeedCode, short nSpeedFactor, short sFlags);
		/// <summary>
		/// Start and end times arrive as strings, not DateTime values, so the handler must parse
		/// them itself.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(19)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
		void OnPlayList(int nClip, int nClipCount, short nSpeedCode, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.In()] string bstrStartTime, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.In()] string bstrEndTime);
	}
	/// <summary>
	/// Has the same three members and numbering (0, 1, 2) as the stream-type enumeration above, but
	/// the two are distinct types, so a cast is needed to move a value between them.
	/// </summary>
	public enum __MIDL___MIDL_itf_NvrPlayerUI_0262_0001
	{
		eVDBVideoStream,
		eVDBAudioStream,
		eVDBTextStream
	}
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public sealed partial class _IVelnerioPlayerUIEvents_SinkHelper : global::NVRPLAYERUILib._IVelnerioPlayerUIEvents
	{
		/// <summary>
		/// Each event method follows one pattern: it checks the stored delegate for null and, if
		/// one is set, passes the arguments through unchanged; with no delegate the event is
		/// silently ignored.
		/// </summary>
		public void OnHelpContext(int lHelpContext)
		{
			if (null != m_OnHelpContextDelegate) m_OnHelpContextDelegate(lHelpContext);
		}
		public void OnPlayPosition(System.DateTime dateTime, short sHundredths)
		{
			if (null != m_OnPlayPositionDelegate) m_OnPlayPositionDelegate(dateTime, sHundredths);
		}
		/// <summary>
		/// The object is handed on as received, with no cast or check, so any interface query
		/// happens in the handler.
		/// </summary>
		public void OnVDBPlayPostion(object pPos)
		{
			if (null != m_OnVDBPlayPostionDelegate) m_OnVDBPlayPostionDelegate(pPos);
		}
		public void OnRButtonUp()
		{
			if (null != m_OnRButtonUpDelegate) m_OnRButtonUpDelegate();
		}
		public void OnPlayerInitialized()
		{
			if (null != m_OnPlayerInitializedDelegate) m_OnPlayerInitializedDelegate();
		}
		public void OnTextButton(short sCurrentState)
		{
			if (null != m_OnTextButtonDelegate) m_OnTextButtonDelegate(sCurrentState);
		}
		public void OnFullScreen(short sFullScreenState)
		{
			if (null != m_OnFullScreenDelegate) m_OnFullScreenDelegate(sFullScreenState);
		}
		public void OnRButtonClick(short nPane, short nCamera, short pointX, short pointY)
		{
			if (null != m_OnRButtonClickDelegate) m_OnRButtonClickDelegate(nPane, nCamera, pointX, pointY);
		}
		public void OnPaneSelect(short sPane, short sCamera)
		{
			if (null != m_OnPaneSelectDelegate) m_OnPaneSelectDelegate(sPane, sCamera);
		}
		public void OnDropCamera(short nPane, short nCamera, string bsRetXml)
		{
			if (null != m_OnDropCameraDelegate) m_OnDropCameraDelegate(nPane, nCamera, bsRetXml);
		}
		public void OnAudioButton(short sCurrentState)
		{
			if (null != m_OnAudioButtonDelegate) m_OnAudioButtonDelegate(sCurrentState);
		}
		public void OnTextIcon(short sCamera)
		{
			if (null != m_OnTextIconDelegate) m_OnTextIconDelegate(sCamera);
		}
		public void OnVDBPlayPosition2(object pPos, int lCameras)
		{
			if (null != m_OnVDBPlayPosition2Delegate) m_OnVDBPlayPosition2Delegate(pPos, lCameras);
		}
		public void OnZoom(short sZoomMode)
		{
			if (null != m_OnZoomDelegate) m_OnZoomDelegate(sZoomMode);
		}
		public void OnDropLiveCamera(string bstrURL, int lPort, short sCamera, short sPane)
		{
			if (null != m_OnDropLiveCameraDelegate) m_OnDropLiveCameraDelegate(bstrURL, lPort, sCamera, sPane);
		}
		/// <summary>
		/// Dispatches the mouse event and returns the handler's result and handled flag through the
		/// out parameters.
		/// </summary>
		public void OnMouseAction(int nMessage, int nFlags, int xyPoint, int zDelta, out int lLResult, out int pBHandled)
		{
			// C# requires out parameters to be assigned on every path; setting both to 0 first
			// means that with no delegate the COM caller sees a zero result and a not-handled
			// flag.
			lLResult = default(int);
			pBHandled = default(int);
			// The delegate receives the same out variables, so whatever it assigns replaces the
			// zeros set above.
			if (null != m_OnMouseActionDelegate) m_OnMouseActionDelegate(nMessage, nFlags, xyPoint, zDelta, out lLResult, out pBHandled);
		}
		/// <summary>
		/// Uses the same zero-then-delegate pattern as the mouse action handler.
		/// </summary>
		public void OnMouseActivate(int hwndDeskTop, int nHitTest, int message, out int lLResult, out int pBHandled)
		{
			lLResult = default(int);
			pBHandled = default(int);
			if (null != m_OnMouseActivateDelegate) m_OnMouseActivateDelegate(hwndDeskTop, nHitTest, message, out lLResult, out pBHandled);
		}
		public void OnFrameDetails(short nPane, short nStream, int nFrame, int nNumFrames, System.DateTime dtFrameTime, byte byHundredths, string bstrTimeStamp, short nSpeedCode, short nSpeedFactor, short sFlags)
		{
			if (null != m_OnFrameDetailsDelegate) m_OnFrameDetailsDelegate(nPane, nStream, nFrame, nNumFrames, dtFrameTime, byHundredths, bstrTimeStamp, nSpeedCode, nSpeedFactor, sFlags);
		}
		public void OnPlayList(int nClip, int nClipCount, short nSpeedCode, string bstrStartTime, string bstrEndTime)
		{
			if (null != m_OnPlayListDelegate) m_OnPlayListDelegate(nClip, nClipCount, nSpeedCode, bstrStartTime, bstrEndTime);
		}
		/// <summary>
		/// Being internal, the sink can only be created by code in this assembly; the nulls below
		/// give a state in which every event method returns without doing anything.
		/// </summary>
		internal _IVelnerioPlayerUIEvents_SinkHelper()
		{
			// A zero cookie marks the sink as not yet holding a connection-point registration; a
			// real cookie is a nonzero value stored here once the sink is registered.
			m_dwCookie = 0;
			// Clearing each delegate field ensures that the null checks in the event methods skip
			// every event until a handler is assigned.
			m_OnHelpContextDelegate = null;
			m_OnPlayPositionDelegate = null;
			m_OnVDBPlayPostionDelegate = null;
			m_OnRButtonUpDelegate = null;
			m_OnPlayerInitializedDelegate = null;
			m_OnTextButtonDelegate = null;
			m_OnFullScreenDelegate = null;
			m_OnRButtonClickDelegate = null;
			m_OnPaneSelectDelegate = null;
			m_OnDropCameraDelegate = null;
			m_OnAudioButtonDelegate = null;
			m_OnTextIconDelegate = null;
			m_OnVDBPlayPosition2Delegate = null;
			m_OnZoomDelegate = null;
			m_OnDropLiveCameraDelegate = null;
			m_OnMouseActionDelegate = null;
			m_OnMouseActivateDelegate = null;
			m_OnFrameDetailsDelegate = null;
			m_OnPlayListDelegate = null;
		}
	}
}
