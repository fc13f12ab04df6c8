/*
 * Defines one data-carrying class and one matching handler delegate per event, in two families:
 * one keyed by pane and camera numbers, one keyed by a session number and a camera string. Each
 * class holds only public fields, and its constructor copies each argument into the field of the
 * same name. An instance therefore carries exactly the values it was built with until a handler
 * overwrites them. Each delegate takes the sender as object plus its own class, so a handler is
 * tied to one event's field set. The classes add no logic, no validation and no base class.
 */
namespace AxNVRVIDEOLib
{
    // Wrapper class for Event _INvrVideoCtrlEvents_OnPaneSelectEvent
    public class _INvrVideoCtrlEvents_OnPaneSelectEvent
    {
        /// <summary>
        /// sPane and sCamera are 16-bit shorts, so values taken from wider integer sources must be
        /// cast and must stay within -32768 to 32767.
        /// </summary>
        public short sPane;
        public short sCamera;
        /// <summary>
        /// Takes sPane before sCamera. Both are short, so swapping the arguments compiles silently
        /// and mislabels the event.
        /// </summary>
        public _INvrVideoCtrlEvents_OnPaneSelectEvent(short sPane, short sCamera)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
        }
    }

    /// <summary>
    /// A handler gets the sender untyped as object and must cast it before using it. The second
    /// argument is the class above, not an EventArgs subclass.
    /// </summary>
    public delegate void _INvrVideoCtrlEvents_OnPaneSelectEventHandler(object sender, _INvrVideoCtrlEvents_OnPaneSelectEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnCameraDropEvent
    public class _INvrVideoCtrlEvents_OnCameraDropEvent
    {
        public short sPane;
        public short sCamera;
        /// <summary>
        /// Same field set and argument order as the pane select class, but a separate type, so a
        /// handler for one cannot be attached to the other's delegate.
        /// </summary>
        public _INvrVideoCtrlEvents_OnCameraDropEvent(short sPane, short sCamera)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnCameraDropEventHandler(object sender, _INvrVideoCtrlEvents_OnCameraDropEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnRBClickEvent
    public class _INvrVideoCtrlEvents_OnRBClickEvent
    {
        public short sPane;
        /// <summary>
        /// Click coordinates are stored as shorts, so a position beyond 32767 on either axis cannot
        /// be represented, and the constructor does no range check.
        /// </summary>
        public short sPointX;
        public short sPointY;
        /// <summary>
        /// Argument order is pane, then X, then Y; a call passing (1, 200, 50) stores sPane 1,
        /// sPointX 200 and sPointY 50.
        /// </summary>
        public _INvrVideoCtrlEvents_OnRBClickEvent(short sPane, short sPointX, short sPointY)
        {
            this.sPane = sPane;
            this.sPointX = sPointX;
            this.sPointY = sPointY;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnRBClickEventHandler(object sender, _INvrVideoCtrlEvents_OnRBClickEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent
    public class _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent
    {
        /// <summary>
        /// Only field; it is stored as passed, including null or empty, since the constructor
        /// checks nothing.
        /// </summary>
        public string bstrURL;
        public _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent(string bstrURL)
        {
            this.bstrURL = bstrURL;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler(object sender, _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnCameraControlSessionEvent
    public class _INvrVideoCtrlEvents_OnCameraControlSessionEvent
    {
        /// <summary>
        /// sReason and bstrReason are kept side by side as separate fields; nothing here ties one
        /// to the other.
        /// </summary>
        public short sReason;
        public string bstrSite;
        public short sCamera;
        public string bstrCamera;
        public string bstrReason;
        /// <summary>
        /// The five positional arguments alternate short and string. The compiler catches a swap
        /// between a number and a string, but not a swap among bstrSite, bstrCamera and bstrReason.
        /// </summary>
        public _INvrVideoCtrlEvents_OnCameraControlSessionEvent(short sReason, string bstrSite, short sCamera, string bstrCamera, string bstrReason)
        {
            this.sReason = sReason;
            this.bstrSite = bstrSite;
            this.sCamera = sCamera;
            this.bstrCamera = bstrCamera;
            this.bstrReason = bstrReason;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler(object sender, _INvrVideoCtrlEvents_OnCameraControlSessionEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnQueryFeatureListEvent
    public class _INvrVideoCtrlEvents_OnQueryFeatureListEvent
    {
        public short sPane;
        public short sCamera;
        /// <summary>
        /// Stored without any null check; a handler must be ready for a null list.
        /// </summary>
        public NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList;
        /// <summary>
        /// Pane and camera come first and the list object last; the quick view and pattern list
        /// classes below use the same order.
        /// </summary>
        public _INvrVideoCtrlEvents_OnQueryFeatureListEvent(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
            this.pCamCtrlFeatureList = pCamCtrlFeatureList;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler(object sender, _INvrVideoCtrlEvents_OnQueryFeatureListEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnQueryQuickViewListEvent
    public class _INvrVideoCtrlEvents_OnQueryQuickViewListEvent
    {
        public short sPane;
        public short sCamera;
        public NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList;
        public _INvrVideoCtrlEvents_OnQueryQuickViewListEvent(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
            this.pCamCtrlQuickViewList = pCamCtrlQuickViewList;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler(object sender, _INvrVideoCtrlEvents_OnQueryQuickViewListEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnQueryPatternListEvent
    public class _INvrVideoCtrlEvents_OnQueryPatternListEvent
    {
        public short sPane;
        public short sCamera;
        public NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList;
        public _INvrVideoCtrlEvents_OnQueryPatternListEvent(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
            this.pCamCtrlPatternList = pCamCtrlPatternList;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnQueryPatternListEventHandler(object sender, _INvrVideoCtrlEvents_OnQueryPatternListEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnFullScreenEvent
    public class _INvrVideoCtrlEvents_OnFullScreenEvent
    {
        public short nValue;
        public _INvrVideoCtrlEvents_OnFullScreenEvent(short nValue)
        {
            this.nValue = nValue;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnFullScreenEventHandler(object sender, _INvrVideoCtrlEvents_OnFullScreenEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnIncidentDropEvent
    public class _INvrVideoCtrlEvents_OnIncidentDropEvent
    {
        public string bstrDrop;
        public short sPane;
        public short sCamera;
        /// <summary>
        /// Unlike the pane select and camera drop classes, the string comes first here, then pane
        /// and camera; OnCameraInfoEvent below uses the same order.
        /// </summary>
        public _INvrVideoCtrlEvents_OnIncidentDropEvent(string bstrDrop, short sPane, short sCamera)
        {
            this.bstrDrop = bstrDrop;
            this.sPane = sPane;
            this.sCamera = sCamera;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnIncidentDropEventHandler(object sender, _INvrVideoCtrlEvents_OnIncidentDropEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnZoomEvent
    public class _INvrVideoCtrlEvents_OnZoomEvent
    {
        public short nValue;
        /// <summary>
        /// Single-argument constructor with the same shape as OnFullScreenEvent, so the two differ
        /// only by type.
        /// </summary>
        public _INvrVideoCtrlEvents_OnZoomEvent(short nValue)
        {
            this.nValue = nValue;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnZoomEventHandler(object sender, _INvrVideoCtrlEvents_OnZoomEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnCameraInfoEvent
    public class _INvrVideoCtrlEvents_OnCameraInfoEvent
    {
        /// <summary>
        /// Held as a plain string; no parsing or validation of the XML happens here.
        /// </summary>
        public string bstrXml;
        public short sPane;
        public short sCamera;
        public _INvrVideoCtrlEvents_OnCameraInfoEvent(string bstrXml, short sPane, short sCamera)
        {
            this.bstrXml = bstrXml;
            this.sPane = sPane;
            this.sCamera = sCamera;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnCameraInfoEventHandler(object sender, _INvrVideoCtrlEvents_OnCameraInfoEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnCameraRetryEvent
    public class _INvrVideoCtrlEvents_OnCameraRetryEvent
    {
        public string bstrURL;
        /// <summary>
        /// lPort is an int, unlike the short pane and camera fields, so it covers the full port
        /// range 0 to 65535 without overflow.
        /// </summary>
        public int lPort;
        public short sCamera;
        public short sPane;
        /// <summary>
        /// Order here is URL, port, camera, then pane, the reverse of the pane-then-camera order
        /// used elsewhere in this file; for example ("x", 8000, 3, 1) stores sCamera 3 and sPane 1.
        /// </summary>
        public _INvrVideoCtrlEvents_OnCameraRetryEvent(string bstrURL, int lPort, short sCamera, short sPane)
        {
            this.bstrURL = bstrURL;
            this.lPort = lPort;
            this.sCamera = sCamera;
            this.sPane = sPane;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnCameraRetryEventHandler(object sender, _INvrVideoCtrlEvents_OnCameraRetryEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnModeChangeEvent
    public class _INvrVideoCtrlEvents_OnModeChangeEvent
    {
        public short sOldMode;
        public short sNewMode;
        /// <summary>
        /// Old mode first, new mode second. Both are short, so reversing them compiles and inverts
        /// the reported change.
        /// </summary>
        public _INvrVideoCtrlEvents_OnModeChangeEvent(short sOldMode, short sNewMode)
        {
            this.sOldMode = sOldMode;
            this.sNewMode = sNewMode;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnModeChangeEventHandler(object sender, _INvrVideoCtrlEvents_OnModeChangeEvent e);

    // Wrapper class for Event _INvrVideoCtrlEvents_OnCameraControlSession2Event
    public class _INvrVideoCtrlEvents_OnCameraControlSession2Event
    {
        public short sReason;
        public string bstrSite;
        public short sCamera;
        public string bstrCamera;
        public short sPane;
        public string bstrReason;
        /// <summary>
        /// Same as OnCameraControlSessionEvent, except that sPane is inserted between bstrCamera
        /// and bstrReason. Calls written for the older class must add the pane argument in fifth
        /// position.
        /// </summary>
        public _INvrVideoCtrlEvents_OnCameraControlSession2Event(short sReason, string bstrSite, short sCamera, string bstrCamera, short sPane, string bstrReason)
        {
            this.sReason = sReason;
            this.bstrSite = bstrSite;
            this.sCamera = sCamera;
            this.bstrCamera = bstrCamera;
            this.sPane = sPane;
            this.bstrReason = bstrReason;
        }
    }

    public delegate void _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler(object sender, _INvrVideoCtrlEvents_OnCameraControlSession2Event e);

    // Wrapper class for Event _IRemCamControlEvents_OnCameraControlSessionEvent
    public class _IRemCamControlEvents_OnCameraControlSessionEvent
    {
        /// <summary>
        /// This family identifies the camera by server, port, cameraID string and an int sessionID
        /// instead of pane and camera numbers.
        /// </summary>
        public short sReason;
        public string server;
        public int port;
        public string cameraID;
        public int sessionID;
        public string bstrReason;
        /// <summary>
        /// sessionID is the fifth argument here but the first in the three query classes below, so
        /// argument lists cannot be copied between them unchanged.
        /// </summary>
        public _IRemCamControlEvents_OnCameraControlSessionEvent(short sReason, string server, int port, string cameraID, int sessionID, string bstrReason)
        {
            this.sReason = sReason;
            this.server = server;
            this.port = port;
            this.cameraID = cameraID;
            this.sessionID = sessionID;
            this.bstrReason = bstrReason;
        }
    }

    public delegate void _IRemCamControlEvents_OnCameraControlSessionEventHandler(object sender, _IRemCamControlEvents_OnCameraControlSessionEvent e);

    // Wrapper class for Event _IRemCamControlEvents_OnQueryFeatureListEvent
    public class _IRemCamControlEvents_OnQueryFeatureListEvent
    {
        public int sessionID;
        public string cameraID;
        public NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList;
        /// <summary>
        /// Session first, then cameraID, then the list. This mirrors the pane-based
        /// OnQueryFeatureListEvent, with sessionID and cameraID in place of sPane and sCamera.
        /// </summary>
        public _IRemCamControlEvents_OnQueryFeatureListEvent(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList)
        {
            this.sessionID = sessionID;
            this.cameraID = cameraID;
            this.pCamCtrlFeatureList = pCamCtrlFeatureList;
        }
    }

    public delegate void _IRemCamControlEvents_OnQueryFeatureListEventHandler(object sender, _IRemCamControlEvents_OnQueryFeatureListEvent e);

    // Wrapper class for Event _IRemCamControlEvents_OnQueryQuickViewListEvent
    public class _IRemCamControlEvents_OnQueryQuickViewListEvent
    {
        public int sessionID;
        public string cameraID;
        public NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList;
        public _IRemCamControlEvents_OnQueryQuickViewListEvent(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList)
        {
            this.sessionID = sessionID;
            this.cameraID = cameraID;
            this.pCamCtrlQuickViewList = pCamCtrlQuickViewList;
        }
    }

    public delegate void _IRemCamControlEvents_OnQueryQuickViewListEventHandler(object sender, _IRemCamControlEvents_OnQueryQuickViewListEvent e);

    // Wrapper class for Event _IRemCamControlEvents_OnQueryPatternListEvent
    public class _IRemCamControlEvents_OnQueryPatternListEvent
    {
        public int sessionID;
        public string cameraID;
        public NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList;
        /// <summary>
        /// Last class of the session family; like its two siblings it stores the list object
        /// without any null check.
        /// </summary>
        public _IRemCamControlEvents_OnQueryPatternListEvent(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList)
        {
            this.sessionID = sessionID;
            this.cameraID = cameraID;
            this.pCamCtrlPatternList = pCamCtrlPatternList;
        }
    }

    /// <summary>
    /// Like every delegate in this file it returns void, so a handler can pass results back only
    /// through the event object's fields or the objects they refer to.
    /// </summary>
    public delegate void _IRemCamControlEvents_OnQueryPatternListEventHandler(object sender, _IRemCamControlEvents_OnQueryPatternListEvent e);
}
