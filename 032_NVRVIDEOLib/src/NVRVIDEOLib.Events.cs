/*
 * Gives managed code typed .NET events for two COM event sources, _INvrVideoCtrlEvents and
 * _IRemCamControlEvents. Each source method has a delegate type with the same parameters. An event
 * interface bound by ComEventInterface lists one event per method, and a provider class forwards
 * each event's add and remove to its add_ or remove_ method of the same name. A sink helper class
 * implements the source interface itself and holds one public delegate field per method plus an
 * int cookie. Each incoming call checks its own field and, if the field is set, invokes it with
 * the arguments unchanged. The three VelnerioCC list interfaces declare no members, so the code
 * here only passes them along.
 */
namespace NVRVIDEOLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler([In()] [MarshalAs(UnmanagedType.BStr)] string bstrURL);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrSite, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCFeatureList pCamCtrlFeatureList);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCQuickViewList pCamCtrlQuickViewList);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnQueryPatternListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnQueryPatternListEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCPatternList pCamCtrlPatternList);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnIncidentDropEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnIncidentDropEventHandler([In()] [MarshalAs(UnmanagedType.BStr)] string bstrDrop, [In()] System.Int16 sPane, [In()] System.Int16 sCamera);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnCameraInfoEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCameraInfoEventHandler([In()] [MarshalAs(UnmanagedType.BStr)] string bstrXml, [In()] System.Int16 sPane, [In()] System.Int16 sCamera);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnCameraRetryEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCameraRetryEventHandler([In()] [MarshalAs(UnmanagedType.BStr)] string bstrURL, [In()] int lPort, [In()] System.Int16 sCamera, [In()] System.Int16 sPane);

    /// <summary>
    /// _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrSite, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrCamera, [In()] System.Int16 sPane, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);

    /// <summary>
    /// The events of _INvrVideoCtrlEvents as .NET events; the runtime hands each add and remove on a coclass
    /// that offers them to an _INvrVideoCtrlEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_INvrVideoCtrlEvents), typeof(_INvrVideoCtrlEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _INvrVideoCtrlEvents_Event
    {
        /// <summary>
        /// The event names match the sink helper's method names one for one, and each delegate type
        /// matches that method's parameters, so a handler added here has the exact signature the
        /// sink will later call it with.
        /// </summary>
        event _INvrVideoCtrlEvents_OnPaneSelectEventHandler OnPaneSelect;
        event _INvrVideoCtrlEvents_OnCameraDropEventHandler OnCameraDrop;
        event _INvrVideoCtrlEvents_OnRBClickEventHandler OnRBClick;
        event _INvrVideoCtrlEvents_OnCreatedEventHandler OnCreated;
        event _INvrVideoCtrlEvents_OnDestroyedEventHandler OnDestroyed;
        event _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler OnUnexpectedDroppedConnection;
        /// <summary>
        /// This event carries no pane number; a handler that needs the pane must use
        /// OnCameraControlSession2, which adds sPane between the camera name and the reason text.
        /// </summary>
        event _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler OnCameraControlSession;
        /// <summary>
        /// The three query events share the order pane, camera, list object and differ only in the
        /// list interface type.
        /// </summary>
        event _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler OnQueryFeatureList;
        event _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler OnQueryQuickViewList;
        event _INvrVideoCtrlEvents_OnQueryPatternListEventHandler OnQueryPatternList;
        event _INvrVideoCtrlEvents_OnFullScreenEventHandler OnFullScreen;
        event _INvrVideoCtrlEvents_OnIncidentDropEventHandler OnIncidentDrop;
        event _INvrVideoCtrlEvents_OnZoomEventHandler OnZoom;
        event _INvrVideoCtrlEvents_OnCameraInfoEventHandler OnCameraInfo;
        /// <summary>
        /// The argument order here is URL, port, camera, pane: camera comes before pane, the
        /// reverse of OnCameraInfo and OnIncidentDrop.
        /// </summary>
        event _INvrVideoCtrlEvents_OnCameraRetryEventHandler OnCameraRetry;
        event _INvrVideoCtrlEvents_OnModeChangeEventHandler OnModeChange;
        event _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler OnCameraControlSession2;
    }

    /// <summary>
    /// The provider's add_ and remove_ methods are the accessors of the events above.
    /// </summary>
    internal sealed partial class _INvrVideoCtrlEvents_EventProvider
    {
        /// <summary>
        /// These events are implemented explicitly, so they can be reached only through an
        /// _INvrVideoCtrlEvents_Event reference, not through the provider's own type. Each accessor
        /// does nothing but pass value to the add_ or remove_ method named after the event.
        /// </summary>
        event _INvrVideoCtrlEvents_OnPaneSelectEventHandler _INvrVideoCtrlEvents_Event.OnPaneSelect { add { add_OnPaneSelect(value); } remove { remove_OnPaneSelect(value); } }
        event _INvrVideoCtrlEvents_OnCameraDropEventHandler _INvrVideoCtrlEvents_Event.OnCameraDrop { add { add_OnCameraDrop(value); } remove { remove_OnCameraDrop(value); } }
        event _INvrVideoCtrlEvents_OnRBClickEventHandler _INvrVideoCtrlEvents_Event.OnRBClick { add { add_OnRBClick(value); } remove { remove_OnRBClick(value); } }
        event _INvrVideoCtrlEvents_OnCreatedEventHandler _INvrVideoCtrlEvents_Event.OnCreated { add { add_OnCreated(value); } remove { remove_OnCreated(value); } }
        event _INvrVideoCtrlEvents_OnDestroyedEventHandler _INvrVideoCtrlEvents_Event.OnDestroyed { add { add_OnDestroyed(value); } remove { remove_OnDestroyed(value); } }
        event _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler _INvrVideoCtrlEvents_Event.OnUnexpectedDroppedConnection { add { add_OnUnexpectedDroppedConnection(value); } remove { remove_OnUnexpectedDroppedConnection(value); } }
        event _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler _INvrVideoCtrlEvents_Event.OnCameraControlSession { add { add_OnCameraControlSession(value); } remove { remove_OnCameraControlSession(value); } }
        event _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler _INvrVideoCtrlEvents_Event.OnQueryFeatureList { add { add_OnQueryFeatureList(value); } remove { remove_OnQueryFeatureList(value); } }
        event _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler _INvrVideoCtrlEvents_Event.OnQueryQuickViewList { add { add_OnQueryQuickViewList(value); } remove { remove_OnQueryQuickViewList(value); } }
        event _INvrVideoCtrlEvents_OnQueryPatternListEventHandler _INvrVideoCtrlEvents_Event.OnQueryPatternList { add { add_OnQueryPatternList(value); } remove { remove_OnQueryPatternList(value); } }
        event _INvrVideoCtrlEvents_OnFullScreenEventHandler _INvrVideoCtrlEvents_Event.OnFullScreen { add { add_OnFullScreen(value); } remove { remove_OnFullScreen(value); } }
        event _INvrVideoCtrlEvents_OnIncidentDropEventHandler _INvrVideoCtrlEvents_Event.OnIncidentDrop { add { add_OnIncidentDrop(value); } remove { remove_OnIncidentDrop(value); } }
        event _INvrVideoCtrlEvents_OnZoomEventHandler _INvrVideoCtrlEvents_Event.OnZoom { add { add_OnZoom(value); } remove { remove_OnZoom(value); } }
        event _INvrVideoCtrlEvents_OnCameraInfoEventHandler _INvrVideoCtrlEvents_Event.OnCameraInfo { add { add_OnCameraInfo(value); } remove { remove_OnCameraInfo(value); } }
        event _INvrVideoCtrlEvents_OnCameraRetryEventHandler _INvrVideoCtrlEvents_Event.OnCameraRetry { add { add_OnCameraRetry(value); } remove { remove_OnCameraRetry(value); } }
        event _INvrVideoCtrlEvents_OnModeChangeEventHandler _INvrVideoCtrlEvents_Event.OnModeChange { add { add_OnModeChange(value); } remove { remove_OnModeChange(value); } }
        /// <summary>
        /// An event added to _INvrVideoCtrlEvents_Event needs its own line here, with a matching
        /// add_ and remove_ pair, or the class no longer implements the interface.
        /// </summary>
        event _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler _INvrVideoCtrlEvents_Event.OnCameraControlSession2 { add { add_OnCameraControlSession2(value); } remove { remove_OnCameraControlSession2(value); } }
    }

    /// <summary>
    /// The sink that an _INvrVideoCtrlEvents_EventProvider advises for one subscription: it carries the one
    /// handler of that subscription and the cookie of its Advise, and passes each call of the source
    /// on to that handler when it is set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _INvrVideoCtrlEvents_SinkHelper : _INvrVideoCtrlEvents
    {
        /// <summary>
        /// Only the constructor writes this field, setting it to zero; no code in this class reads
        /// it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// There is one field per source method. Every method below reads its own field, tests it
        /// for null and calls it, so a field left null turns that source call into a no-op that
        /// returns normally.
        /// </summary>
        public _INvrVideoCtrlEvents_OnPaneSelectEventHandler m_OnPaneSelectDelegate;
        public _INvrVideoCtrlEvents_OnCameraDropEventHandler m_OnCameraDropDelegate;
        public _INvrVideoCtrlEvents_OnRBClickEventHandler m_OnRBClickDelegate;
        public _INvrVideoCtrlEvents_OnCreatedEventHandler m_OnCreatedDelegate;
        public _INvrVideoCtrlEvents_OnDestroyedEventHandler m_OnDestroyedDelegate;
        public _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler m_OnUnexpectedDroppedConnectionDelegate;
        public _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler m_OnCameraControlSessionDelegate;
        public _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler m_OnQueryFeatureListDelegate;
        public _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler m_OnQueryQuickViewListDelegate;
        public _INvrVideoCtrlEvents_OnQueryPatternListEventHandler m_OnQueryPatternListDelegate;
        public _INvrVideoCtrlEvents_OnFullScreenEventHandler m_OnFullScreenDelegate;
        public _INvrVideoCtrlEvents_OnIncidentDropEventHandler m_OnIncidentDropDelegate;
        public _INvrVideoCtrlEvents_OnZoomEventHandler m_OnZoomDelegate;
        public _INvrVideoCtrlEvents_OnCameraInfoEventHandler m_OnCameraInfoDelegate;
        public _INvrVideoCtrlEvents_OnCameraRetryEventHandler m_OnCameraRetryDelegate;
        public _INvrVideoCtrlEvents_OnModeChangeEventHandler m_OnModeChangeDelegate;
        public _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler m_OnCameraControlSession2Delegate;

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create a sink. It leaves
        /// every delegate field null, so until one is assigned from outside, each call from the
        /// source returns without doing anything.
        /// </summary>
        internal _INvrVideoCtrlEvents_SinkHelper()
        {
            m_dwCookie = 0;
        }

        /// <summary>
        /// The pane and camera arrive as Int16 and reach the handler unchanged. The handler runs
        /// synchronously on the thread that made the call, and any exception it throws propagates
        /// out of this method to the caller.
        /// </summary>
        public void OnPaneSelect(System.Int16 sPane, System.Int16 sCamera)
        {
            if (m_OnPaneSelectDelegate != null)
            {
                m_OnPaneSelectDelegate(sPane, sCamera);
            }
        }

        /// <summary>
        /// Same pane-then-camera order as OnPaneSelect, with no conversion of either value.
        /// </summary>
        public void OnCameraDrop(System.Int16 sPane, System.Int16 sCamera)
        {
            if (m_OnCameraDropDelegate != null)
            {
                m_OnCameraDropDelegate(sPane, sCamera);
            }
        }

        /// <summary>
        /// Pane comes first, then the point as two Int16 values. A call with pane 2, x 120 and y 45
        /// reaches the handler as (2, 120, 45).
        /// </summary>
        public void OnRBClick(System.Int16 sPane, System.Int16 sPointX, System.Int16 sPointY)
        {
            if (m_OnRBClickDelegate != null)
            {
                m_OnRBClickDelegate(sPane, sPointX, sPointY);
            }
        }

        /// <summary>
        /// There are no arguments, so the handler learns only that the source made the call.
        /// </summary>
        public void OnCreated()
        {
            if (m_OnCreatedDelegate != null)
            {
                m_OnCreatedDelegate();
            }
        }

        /// <summary>
        /// Like OnCreated, this passes nothing to the handler. It clears no delegate field and does
        /// not touch m_dwCookie.
        /// </summary>
        public void OnDestroyed()
        {
            if (m_OnDestroyedDelegate != null)
            {
                m_OnDestroyedDelegate();
            }
        }

        /// <summary>
        /// The URL string is handed on as received, and the sink keeps no copy of it.
        /// </summary>
        public void OnUnexpectedDroppedConnection(string bstrURL)
        {
            if (m_OnUnexpectedDroppedConnectionDelegate != null)
            {
                m_OnUnexpectedDroppedConnectionDelegate(bstrURL);
            }
        }

        /// <summary>
        /// The five arguments keep the source's order: reason code, site, camera number, camera
        /// name, reason text.
        /// </summary>
        public void OnCameraControlSession(System.Int16 sReason, string bstrSite, System.Int16 sCamera, string bstrCamera, string bstrReason)
        {
            if (m_OnCameraControlSessionDelegate != null)
            {
                m_OnCameraControlSessionDelegate(sReason, bstrSite, sCamera, bstrCamera, bstrReason);
            }
        }

        /// <summary>
        /// The list object goes to the handler untouched. Because VelnerioCCFeatureList declares no
        /// members, this method cannot read or change it.
        /// </summary>
        public void OnQueryFeatureList(System.Int16 sPane, System.Int16 sCamera, VelnerioCCFeatureList pCamCtrlFeatureList)
        {
            if (m_OnQueryFeatureListDelegate != null)
            {
                m_OnQueryFeatureListDelegate(sPane, sCamera, pCamCtrlFeatureList);
            }
        }

        /// <summary>
        /// Same pass-through as OnQueryFeatureList, with a quick-view list object in place of the
        /// feature list.
        /// </summary>
        public void OnQueryQuickViewList(System.Int16 sPane, System.Int16 sCamera, VelnerioCCQuickViewList pCamCtrlQuickViewList)
        {
            if (m_OnQueryQuickViewListDelegate != null)
            {
                m_OnQueryQuickViewListDelegate(sPane, sCamera, pCamCtrlQuickViewList);
            }
        }

        /// <summary>
        /// Same pass-through again, this time with the pattern list object.
        /// </summary>
        public void OnQueryPatternList(System.Int16 sPane, System.Int16 sCamera, VelnerioCCPatternList pCamCtrlPatternList)
        {
            if (m_OnQueryPatternListDelegate != null)
            {
                m_OnQueryPatternListDelegate(sPane, sCamera, pCamCtrlPatternList);
            }
        }

        /// <summary>
        /// The single Int16 is passed on as it is; this method does not interpret its value.
        /// </summary>
        public void OnFullScreen(System.Int16 nValue)
        {
            if (m_OnFullScreenDelegate != null)
            {
                m_OnFullScreenDelegate(nValue);
            }
        }

        /// <summary>
        /// The string comes first, then pane and camera, in the same order as OnCameraInfo.
        /// </summary>
        public void OnIncidentDrop(string bstrDrop, System.Int16 sPane, System.Int16 sCamera)
        {
            if (m_OnIncidentDropDelegate != null)
            {
                m_OnIncidentDropDelegate(bstrDrop, sPane, sCamera);
            }
        }

        /// <summary>
        /// Same shape as OnFullScreen: one Int16, forwarded unchanged.
        /// </summary>
        public void OnZoom(System.Int16 nValue)
        {
            if (m_OnZoomDelegate != null)
            {
                m_OnZoomDelegate(nValue);
            }
        }

        /// <summary>
        /// The string named bstrXml is forwarded without being parsed or checked here.
        /// </summary>
        public void OnCameraInfo(string bstrXml, System.Int16 sPane, System.Int16 sCamera)
        {
            if (m_OnCameraInfoDelegate != null)
            {
                m_OnCameraInfoDelegate(bstrXml, sPane, sCamera);
            }
        }

        /// <summary>
        /// The port is a 32-bit int while camera and pane are Int16, so a port such as 8080 passes
        /// intact. Note that the camera is the third argument and the pane the fourth.
        /// </summary>
        public void OnCameraRetry(string bstrURL, int lPort, System.Int16 sCamera, System.Int16 sPane)
        {
            if (m_OnCameraRetryDelegate != null)
            {
                m_OnCameraRetryDelegate(bstrURL, lPort, sCamera, sPane);
            }
        }

        /// <summary>
        /// The old mode is passed first and the new mode second, exactly as received.
        /// </summary>
        public void OnModeChange(System.Int16 sOldMode, System.Int16 sNewMode)
        {
            if (m_OnModeChangeDelegate != null)
            {
                m_OnModeChangeDelegate(sOldMode, sNewMode);
            }
        }

        /// <summary>
        /// This matches OnCameraControlSession with sPane inserted after the camera name. A call
        /// (reason, site, 3, name, 1, text) reaches the handler with camera 3 and pane 1.
        /// </summary>
        public void OnCameraControlSession2(System.Int16 sReason, string bstrSite, System.Int16 sCamera, string bstrCamera, System.Int16 sPane, string bstrReason)
        {
            if (m_OnCameraControlSession2Delegate != null)
            {
                m_OnCameraControlSession2Delegate(sReason, bstrSite, sCamera, bstrCamera, sPane, bstrReason);
            }
        }
    }

    /// <summary>
    /// _IRemCamControlEvents interface: the source interface of RemCamControl. Its id is the one that
    /// _IRemCamControlEvents_EventProvider asks the control's connection point container for.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("F4F4887D-8C29-4F20-A61C-3FB350EFB420")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    public interface _IRemCamControlEvents
    {
        /// <summary>
        /// InterfaceTypeAttribute value 2 is ComInterfaceType.InterfaceIsIDispatch, so the source
        /// reaches these methods through IDispatch. The DispId, not the declaration order, decides
        /// which method a call lands on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void OnCameraControlSession([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string server, [In()] int port, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);

        /// <summary>
        /// Unlike the video control's query events, this one identifies the camera by an int
        /// session id and a string camera id rather than by Int16 pane and camera numbers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void OnQueryFeatureList([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCFeatureList pCamCtrlFeatureList);

        /// <summary>
        /// This method has DispId 3 and the same session id, camera id, list order as
        /// OnQueryFeatureList.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void OnQueryQuickViewList([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCQuickViewList pCamCtrlQuickViewList);

        /// <summary>
        /// This method has DispId 4 and takes the pattern list object as its last argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void OnQueryPatternList([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCPatternList pCamCtrlPatternList);
    }

    /// <summary>
    /// _IRemCamControlEvents_OnCameraControlSessionEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IRemCamControlEvents_OnCameraControlSessionEventHandler([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string server, [In()] int port, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);

    /// <summary>
    /// _IRemCamControlEvents_OnQueryFeatureListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IRemCamControlEvents_OnQueryFeatureListEventHandler([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCFeatureList pCamCtrlFeatureList);

    /// <summary>
    /// _IRemCamControlEvents_OnQueryQuickViewListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IRemCamControlEvents_OnQueryQuickViewListEventHandler([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCQuickViewList pCamCtrlQuickViewList);

    /// <summary>
    /// _IRemCamControlEvents_OnQueryPatternListEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _IRemCamControlEvents_OnQueryPatternListEventHandler([In()] int sessionID, [In()] [MarshalAs(UnmanagedType.BStr)] string cameraID, [In()] [MarshalAs(UnmanagedType.Interface)] VelnerioCCPatternList pCamCtrlPatternList);

    /// <summary>
    /// The events of _IRemCamControlEvents as .NET events; the runtime hands each add and remove on a coclass
    /// that offers them to an _IRemCamControlEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_IRemCamControlEvents), typeof(_IRemCamControlEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IRemCamControlEvents_Event
    {
        /// <summary>
        /// There is one event per source method, listed in the same order as DispIds 1 to 4.
        /// </summary>
        event _IRemCamControlEvents_OnCameraControlSessionEventHandler OnCameraControlSession;
        event _IRemCamControlEvents_OnQueryFeatureListEventHandler OnQueryFeatureList;
        event _IRemCamControlEvents_OnQueryQuickViewListEventHandler OnQueryQuickViewList;
        event _IRemCamControlEvents_OnQueryPatternListEventHandler OnQueryPatternList;
    }

    /// <summary>
    /// The provider's add_ and remove_ methods are the accessors of the events above.
    /// </summary>
    internal sealed partial class _IRemCamControlEvents_EventProvider
    {
        /// <summary>
        /// Explicit implementation again: each accessor forwards value to the provider's add_ or
        /// remove_ method of the same event name.
        /// </summary>
        event _IRemCamControlEvents_OnCameraControlSessionEventHandler _IRemCamControlEvents_Event.OnCameraControlSession { add { add_OnCameraControlSession(value); } remove { remove_OnCameraControlSession(value); } }
        event _IRemCamControlEvents_OnQueryFeatureListEventHandler _IRemCamControlEvents_Event.OnQueryFeatureList { add { add_OnQueryFeatureList(value); } remove { remove_OnQueryFeatureList(value); } }
        event _IRemCamControlEvents_OnQueryQuickViewListEventHandler _IRemCamControlEvents_Event.OnQueryQuickViewList { add { add_OnQueryQuickViewList(value); } remove { remove_OnQueryQuickViewList(value); } }
        event _IRemCamControlEvents_OnQueryPatternListEventHandler _IRemCamControlEvents_Event.OnQueryPatternList { add { add_OnQueryPatternList(value); } remove { remove_OnQueryPatternList(value); } }
    }

    /// <summary>
    /// The sink that an _IRemCamControlEvents_EventProvider advises for one subscription: it carries the one
    /// handler of that subscription and the cookie of its Advise, and passes each call of the source
    /// on to that handler when it is set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IRemCamControlEvents_SinkHelper : _IRemCamControlEvents
    {
        /// <summary>
        /// The constructor sets this to zero, and no code in this class reads it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// There are four delegate fields, one per method of _IRemCamControlEvents, and each is
        /// tested for null before it is called.
        /// </summary>
        public _IRemCamControlEvents_OnCameraControlSessionEventHandler m_OnCameraControlSessionDelegate;
        public _IRemCamControlEvents_OnQueryFeatureListEventHandler m_OnQueryFeatureListDelegate;
        public _IRemCamControlEvents_OnQueryQuickViewListEventHandler m_OnQueryQuickViewListDelegate;
        public _IRemCamControlEvents_OnQueryPatternListEventHandler m_OnQueryPatternListDelegate;

        /// <summary>
        /// The constructor leaves all four delegates null, so calls from the source do nothing
        /// until a field is assigned.
        /// </summary>
        internal _IRemCamControlEvents_SinkHelper()
        {
            m_dwCookie = 0;
        }

        /// <summary>
        /// The six arguments are passed unchanged: reason, server, port, camera id, session id,
        /// reason text. Port and session id are 32-bit ints.
        /// </summary>
        public void OnCameraControlSession(System.Int16 sReason, string server, int port, string cameraID, int sessionID, string bstrReason)
        {
            if (m_OnCameraControlSessionDelegate != null)
            {
                m_OnCameraControlSessionDelegate(sReason, server, port, cameraID, sessionID, bstrReason);
            }
        }

        /// <summary>
        /// The session id and camera id come before the list object, which this method passes on
        /// without touching.
        /// </summary>
        public void OnQueryFeatureList(int sessionID, string cameraID, VelnerioCCFeatureList pCamCtrlFeatureList)
        {
            if (m_OnQueryFeatureListDelegate != null)
            {
                m_OnQueryFeatureListDelegate(sessionID, cameraID, pCamCtrlFeatureList);
            }
        }

        /// <summary>
        /// Same pass-through, carrying a quick-view list object.
        /// </summary>
        public void OnQueryQuickViewList(int sessionID, string cameraID, VelnerioCCQuickViewList pCamCtrlQuickViewList)
        {
            if (m_OnQueryQuickViewListDelegate != null)
            {
                m_OnQueryQuickViewListDelegate(sessionID, cameraID, pCamCtrlQuickViewList);
            }
        }

        /// <summary>
        /// Same pass-through, carrying a pattern list object.
        /// </summary>
        public void OnQueryPatternList(int sessionID, string cameraID, VelnerioCCPatternList pCamCtrlPatternList)
        {
            if (m_OnQueryPatternListDelegate != null)
            {
                m_OnQueryPatternListDelegate(sessionID, cameraID, pCamCtrlPatternList);
            }
        }
    }

    /// <summary>
    /// The list objects that the query events hand to their handlers, to be filled with the camera's
    /// features, quick views and patterns. No caller uses a member of them, so none is declared here.
    /// </summary>
    public interface VelnerioCCFeatureList
    {
    }

    /// <summary>
    /// These list interfaces carry no ComImport or Guid attribute here, unlike
    /// _IRemCamControlEvents.
    /// </summary>
    public interface VelnerioCCQuickViewList
    {
    }

    /// <summary>
    /// Both sink helpers' OnQueryPatternList methods pass an object of this type to their handlers.
    /// </summary>
    public interface VelnerioCCPatternList
    {
    }
}
