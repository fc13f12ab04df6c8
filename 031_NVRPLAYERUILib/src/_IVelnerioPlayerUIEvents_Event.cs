/*
 * Declares the .NET side of a COM event source. The _IVelnerioPlayerUIEvents_Event interface lists
 * nineteen events, and each event is typed by one of the nineteen delegates at the end of the
 * file. Through its ComEventInterface attribute, the runtime routes subscriptions to
 * _IVelnerioPlayerUIEvents_EventProvider. The provider's explicit event accessors pass each
 * handler to an add_ or remove_ method named after the event. The provider holds a connection
 * point container, a connection point and a list. Each _IVelnerioPlayerUIEvents_SinkHelper keeps
 * one public delegate field per event, next to its cookie.
 */
namespace NVRPLAYERUILib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// The events of _IVelnerioPlayerUIEvents as .NET events; the runtime hands each add and remove
    /// on a coclass that offers them to an _IVelnerioPlayerUIEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_IVelnerioPlayerUIEvents), typeof(_IVelnerioPlayerUIEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IVelnerioPlayerUIEvents_Event
    {
        event _IVelnerioPlayerUIEvents_OnHelpContextEventHandler OnHelpContext;
        event _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler OnPlayPosition;
        event _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler OnVDBPlayPostion;
        event _IVelnerioPlayerUIEvents_OnRButtonUpEventHandler OnRButtonUp;
        event _IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler OnPlayerInitialized;
        event _IVelnerioPlayerUIEvents_OnTextButtonEventHandler OnTextButton;
        event _IVelnerioPlayerUIEvents_OnFullScreenEventHandler OnFullScreen;
        event _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler OnRButtonClick;
        event _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler OnPaneSelect;
        event _IVelnerioPlayerUIEvents_OnDropCameraEventHandler OnDropCamera;
        event _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler OnAudioButton;
        event _IVelnerioPlayerUIEvents_OnTextIconEventHandler OnTextIcon;
        event _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler OnVDBPlayPosition2;
        event _IVelnerioPlayerUIEvents_OnZoomEventHandler OnZoom;
        event _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler OnDropLiveCamera;
        /// <summary>
        /// OnMouseAction and OnMouseActivate are the only events here whose handlers send data
        /// back, through out parameters; every other event only delivers values.
        /// </summary>
        event _IVelnerioPlayerUIEvents_OnMouseActionEventHandler OnMouseAction;
        event _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler OnMouseActivate;
        event _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler OnFrameDetails;
        event _IVelnerioPlayerUIEvents_OnPlayListEventHandler OnPlayList;
    }

    /// <summary>
    /// The handler fields that the sink's forwarding methods call; each sink carries one of them,
    /// and the cookie of its Advise.
    /// </summary>
    public sealed partial class _IVelnerioPlayerUIEvents_SinkHelper
    {
        /// <summary>
        /// Under the COM connection-point protocol, the cookie returned by Advise is the value
        /// Unadvise needs later to detach this sink. If it is overwritten or lost, the sink cannot
        /// be unregistered through it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// The nineteen delegate fields are public reference fields, so each starts null until
        /// assigned. Each one's type matches exactly one event of the interface above.
        /// </summary>
        public _IVelnerioPlayerUIEvents_OnHelpContextEventHandler m_OnHelpContextDelegate;
        public _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler m_OnPlayPositionDelegate;
        public _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler m_OnVDBPlayPostionDelegate;
        public _IVelnerioPlayerUIEvents_OnRButtonUpEventHandler m_OnRButtonUpDelegate;
        public _IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler m_OnPlayerInitializedDelegate;
        public _IVelnerioPlayerUIEvents_OnTextButtonEventHandler m_OnTextButtonDelegate;
        public _IVelnerioPlayerUIEvents_OnFullScreenEventHandler m_OnFullScreenDelegate;
        public _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler m_OnRButtonClickDelegate;
        public _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler m_OnPaneSelectDelegate;
        public _IVelnerioPlayerUIEvents_OnDropCameraEventHandler m_OnDropCameraDelegate;
        public _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler m_OnAudioButtonDelegate;
        public _IVelnerioPlayerUIEvents_OnTextIconEventHandler m_OnTextIconDelegate;
        public _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler m_OnVDBPlayPosition2Delegate;
        public _IVelnerioPlayerUIEvents_OnZoomEventHandler m_OnZoomDelegate;
        public _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler m_OnDropLiveCameraDelegate;
        public _IVelnerioPlayerUIEvents_OnMouseActionEventHandler m_OnMouseActionDelegate;
        public _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler m_OnMouseActivateDelegate;
        public _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler m_OnFrameDetailsDelegate;
        public _IVelnerioPlayerUIEvents_OnPlayListEventHandler m_OnPlayListDelegate;
    }

    /// <summary>
    /// The provider's fields, and its add_ and remove_ methods as the accessors of the events above.
    /// </summary>
    internal sealed partial class _IVelnerioPlayerUIEvents_EventProvider : _IVelnerioPlayerUIEvents_Event
    {
        /// <summary>
        /// Under the connection-point protocol, FindConnectionPoint on this container, given an
        /// outgoing interface's IID, returns the IConnectionPoint for that interface.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// A non-generic ArrayList, so every element comes back typed as object and must be cast
        /// before its fields can be read. It is not synchronized.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// In COM, Advise on this point registers a sink and returns a cookie; Unadvise with that
        /// cookie removes the sink.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// The events are implemented explicitly, so they can be reached only through an
        /// _IVelnerioPlayerUIEvents_Event reference, never through the internal class directly.
        /// Every add and remove accessor does nothing but pass the handler to the matching add_ or
        /// remove_ method. Any state change on subscribe or unsubscribe therefore happens in those
        /// methods.
        /// </summary>
        event _IVelnerioPlayerUIEvents_OnHelpContextEventHandler _IVelnerioPlayerUIEvents_Event.OnHelpContext { add { add_OnHelpContext(value); } remove { remove_OnHelpContext(value); } }
        event _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler _IVelnerioPlayerUIEvents_Event.OnPlayPosition { add { add_OnPlayPosition(value); } remove { remove_OnPlayPosition(value); } }
        event _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler _IVelnerioPlayerUIEvents_Event.OnVDBPlayPostion { add { add_OnVDBPlayPostion(value); } remove { remove_OnVDBPlayPostion(value); } }
        event _IVelnerioPlayerUIEvents_OnRButtonUpEventHandler _IVelnerioPlayerUIEvents_Event.OnRButtonUp { add { add_OnRButtonUp(value); } remove { remove_OnRButtonUp(value); } }
        event _IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler _IVelnerioPlayerUIEvents_Event.OnPlayerInitialized { add { add_OnPlayerInitialized(value); } remove { remove_OnPlayerInitialized(value); } }
        event _IVelnerioPlayerUIEvents_OnTextButtonEventHandler _IVelnerioPlayerUIEvents_Event.OnTextButton { add { add_OnTextButton(value); } remove { remove_OnTextButton(value); } }
        event _IVelnerioPlayerUIEvents_OnFullScreenEventHandler _IVelnerioPlayerUIEvents_Event.OnFullScreen { add { add_OnFullScreen(value); } remove { remove_OnFullScreen(value); } }
        event _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler _IVelnerioPlayerUIEvents_Event.OnRButtonClick { add { add_OnRButtonClick(value); } remove { remove_OnRButtonClick(value); } }
        event _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler _IVelnerioPlayerUIEvents_Event.OnPaneSelect { add { add_OnPaneSelect(value); } remove { remove_OnPaneSelect(value); } }
        event _IVelnerioPlayerUIEvents_OnDropCameraEventHandler _IVelnerioPlayerUIEvents_Event.OnDropCamera { add { add_OnDropCamera(value); } remove { remove_OnDropCamera(value); } }
        event _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler _IVelnerioPlayerUIEvents_Event.OnAudioButton { add { add_OnAudioButton(value); } remove { remove_OnAudioButton(value); } }
        event _IVelnerioPlayerUIEvents_OnTextIconEventHandler _IVelnerioPlayerUIEvents_Event.OnTextIcon { add { add_OnTextIcon(value); } remove { remove_OnTextIcon(value); } }
        event _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler _IVelnerioPlayerUIEvents_Event.OnVDBPlayPosition2 { add { add_OnVDBPlayPosition2(value); } remove { remove_OnVDBPlayPosition2(value); } }
        event _IVelnerioPlayerUIEvents_OnZoomEventHandler _IVelnerioPlayerUIEvents_Event.OnZoom { add { add_OnZoom(value); } remove { remove_OnZoom(value); } }
        event _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler _IVelnerioPlayerUIEvents_Event.OnDropLiveCamera { add { add_OnDropLiveCamera(value); } remove { remove_OnDropLiveCamera(value); } }
        event _IVelnerioPlayerUIEvents_OnMouseActionEventHandler _IVelnerioPlayerUIEvents_Event.OnMouseAction { add { add_OnMouseAction(value); } remove { remove_OnMouseAction(value); } }
        event _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler _IVelnerioPlayerUIEvents_Event.OnMouseActivate { add { add_OnMouseActivate(value); } remove { remove_OnMouseActivate(value); } }
        event _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler _IVelnerioPlayerUIEvents_Event.OnFrameDetails { add { add_OnFrameDetails(value); } remove { remove_OnFrameDetails(value); } }
        event _IVelnerioPlayerUIEvents_OnPlayListEventHandler _IVelnerioPlayerUIEvents_Event.OnPlayList { add { add_OnPlayList(value); } remove { remove_OnPlayList(value); } }
    }

    /// <summary>
    /// ComVisible(false) appears on every delegate, which keeps these handler types out of what is
    /// exposed to COM; only .NET code uses them.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnHelpContextEventHandler(int lHelpContext);

    /// <summary>
    /// The moment arrives in two parts: a DateTime, plus a separate short named sHundredths, which
    /// a handler must combine itself if it needs both.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler(System.DateTime dateTime, short sHundredths);

    /// <summary>
    /// The position is typed only as object, and nothing here fixes its runtime type, so a handler
    /// has to inspect or cast it.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler(object pPos);

    /// <summary>
    /// OnRButtonUp and OnPlayerInitialized take no arguments, so a handler learns only that the
    /// event fired.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnRButtonUpEventHandler();

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler();

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnTextButtonEventHandler(short sCurrentState);

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnFullScreenEventHandler(short sFullScreenState);

    /// <summary>
    /// Pane, camera and both point coordinates all arrive as 16-bit shorts, so each value lies
    /// between -32768 and 32767.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler(short nPane, short nCamera, short pointX, short pointY);

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler(short sPane, short sCamera);

    /// <summary>
    /// Pane and camera arrive as shorts, alongside a string named bsRetXml. The string is passed as
    /// given, and any parsing is left to the handler.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnDropCameraEventHandler(short nPane, short nCamera, string bsRetXml);

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler(short sCurrentState);

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnTextIconEventHandler(short sCamera);

    /// <summary>
    /// Like OnVDBPlayPostion, this passes an untyped object. It adds an int named lCameras, which
    /// the handler receives unchanged.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler(object pPos, int lCameras);

    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnZoomEventHandler(short sZoomMode);

    /// <summary>
    /// The port is an int, while camera and pane are shorts. The parameter order here is camera
    /// before pane, the reverse of OnRButtonClick and OnDropCamera, where pane comes first.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler(string bstrURL, int lPort, short sCamera, short sPane);

    /// <summary>
    /// Both lLResult and pBHandled are out parameters, so C# requires every handler to assign them
    /// before returning. With several subscribers, all handlers write to the same locations in
    /// turn, so the caller sees the values set by the last handler invoked.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnMouseActionEventHandler(int nMessage, int nFlags, int xyPoint, int zDelta, out int lLResult, out int pBHandled);

    /// <summary>
    /// This follows the same out-parameter contract as OnMouseAction: every handler must assign
    /// lLResult and pBHandled, and with several subscribers the last handler's values are the ones
    /// returned.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler(int hwndDeskTop, int nHitTest, int message, out int lLResult, out int pBHandled);

    /// <summary>
    /// This delegate takes ten parameters. byHundredths is a byte, so it ranges from 0 to 255. As
    /// in OnPlayPosition, the time comes as a DateTime with that value kept in a separate
    /// parameter, while bstrTimeStamp delivers a further string form.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler(short nPane, short nStream, int nFrame, int nNumFrames, System.DateTime dtFrameTime, byte byHundredths, string bstrTimeStamp, short nSpeedCode, short nSpeedFactor, short sFlags);

    /// <summary>
    /// Unlike OnPlayPosition and OnFrameDetails, the start and end times arrive as strings rather
    /// than DateTime, so any conversion is up to the handler. The clip index and clip count are
    /// ints, and the speed code is a short.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioPlayerUIEvents_OnPlayListEventHandler(int nClip, int nClipCount, short nSpeedCode, string bstrStartTime, string bstrEndTime);

}
