/*
 * Defines one data holder per control event, plus a matching delegate type for each event. Each
 * holder is a plain container whose constructor copies every argument into the public field of the
 * same name and does nothing else: there are no checks, conversions or defaults beyond what C#
 * gives fields that are never assigned. A caller builds a holder from the raw event values and
 * passes it, with the sender, to a handler typed by the matching delegate. The holders do not
 * derive from EventArgs, so handlers reach the data only through these public fields, which stay
 * writable after construction.
 */
namespace AxNVRPLAYERUILib
{
    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnHelpContextEvent
    public class _IVelnerioPlayerUIEvents_OnHelpContextEvent
    {
        /// <summary>
        /// Holds the value exactly as passed in. No range is checked, so zero or negative values
        /// reach handlers unchanged.
        /// </summary>
        public int lHelpContext;
        public _IVelnerioPlayerUIEvents_OnHelpContextEvent(int lHelpContext)
        {
            this.lHelpContext = lHelpContext;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnPlayPositionEvent
    public class _IVelnerioPlayerUIEvents_OnPlayPositionEvent
    {
        public System.DateTime dateTime;
        public short sHundredths;
        /// <summary>
        /// The date-time and the hundredths count are stored as two separate fields and nothing
        /// here combines them, so any code that needs both must read the two fields together.
        /// </summary>
        public _IVelnerioPlayerUIEvents_OnPlayPositionEvent(System.DateTime dateTime, short sHundredths)
        {
            this.dateTime = dateTime;
            this.sHundredths = sHundredths;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent
    public class _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent
    {
        /// <summary>
        /// Typed as object, so the field holds whatever reference the caller passed, including
        /// null. The same instance is shared rather than copied, and any cast to a concrete type
        /// has to happen in the handler.
        /// </summary>
        public object pPos;
        public _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent(object pPos)
        {
            this.pPos = pPos;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnTextButtonEvent
    public class _IVelnerioPlayerUIEvents_OnTextButtonEvent
    {
        public short sCurrentState;
        /// <summary>
        /// The state is kept as a raw short; nothing here maps its values to meanings or limits
        /// them.
        /// </summary>
        public _IVelnerioPlayerUIEvents_OnTextButtonEvent(short sCurrentState)
        {
            this.sCurrentState = sCurrentState;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnFullScreenEvent
    public class _IVelnerioPlayerUIEvents_OnFullScreenEvent
    {
        public short sFullScreenState;
        public _IVelnerioPlayerUIEvents_OnFullScreenEvent(short sFullScreenState)
        {
            this.sFullScreenState = sFullScreenState;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnRButtonClickEvent
    public class _IVelnerioPlayerUIEvents_OnRButtonClickEvent
    {
        /// <summary>
        /// The pane and camera numbers are kept apart from the click coordinates. All four are
        /// short, so each can only carry values from -32768 to 32767.
        /// </summary>
        public short nPane;
        public short nCamera;
        public short pointX;
        public short pointY;
        public _IVelnerioPlayerUIEvents_OnRButtonClickEvent(short nPane, short nCamera, short pointX, short pointY)
        {
            this.nPane = nPane;
            this.nCamera = nCamera;
            this.pointX = pointX;
            this.pointY = pointY;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnPaneSelectEvent
    public class _IVelnerioPlayerUIEvents_OnPaneSelectEvent
    {
        public short sPane;
        public short sCamera;
        public _IVelnerioPlayerUIEvents_OnPaneSelectEvent(short sPane, short sCamera)
        {
            this.sPane = sPane;
            this.sCamera = sCamera;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnDropCameraEvent
    public class _IVelnerioPlayerUIEvents_OnDropCameraEvent
    {
        public short nPane;
        public short nCamera;
        /// <summary>
        /// The string is stored as given, whether null, empty or long; nothing here parses or
        /// checks its contents.
        /// </summary>
        public string bsRetXml;
        public _IVelnerioPlayerUIEvents_OnDropCameraEvent(short nPane, short nCamera, string bsRetXml)
        {
            this.nPane = nPane;
            this.nCamera = nCamera;
            this.bsRetXml = bsRetXml;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnAudioButtonEvent
    public class _IVelnerioPlayerUIEvents_OnAudioButtonEvent
    {
        public short sCurrentState;
        public _IVelnerioPlayerUIEvents_OnAudioButtonEvent(short sCurrentState)
        {
            this.sCurrentState = sCurrentState;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnTextIconEvent
    public class _IVelnerioPlayerUIEvents_OnTextIconEvent
    {
        public short sCamera;
        public _IVelnerioPlayerUIEvents_OnTextIconEvent(short sCamera)
        {
            this.sCamera = sCamera;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event
    public class _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event
    {
        /// <summary>
        /// The position object and the camera count are stored independently; no check ties
        /// lCameras to anything inside pPos, and pPos may be null.
        /// </summary>
        public object pPos;
        public int lCameras;
        public _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event(object pPos, int lCameras)
        {
            this.pPos = pPos;
            this.lCameras = lCameras;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnZoomEvent
    public class _IVelnerioPlayerUIEvents_OnZoomEvent
    {
        /// <summary>
        /// The zoom mode is a raw short passed straight through; no set of allowed values is
        /// enforced here.
        /// </summary>
        public short sZoomMode;
        public _IVelnerioPlayerUIEvents_OnZoomEvent(short sZoomMode)
        {
            this.sZoomMode = sZoomMode;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent
    public class _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent
    {
        /// <summary>
        /// The URL and the port are stored separately and neither is validated. Because lPort is an
        /// int, a negative value or one above 65535 is stored as is.
        /// </summary>
        public string bstrURL;
        public int lPort;
        public short sCamera;
        public short sPane;
        public _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent(string bstrURL, int lPort, short sCamera, short sPane)
        {
            this.bstrURL = bstrURL;
            this.lPort = lPort;
            this.sCamera = sCamera;
            this.sPane = sPane;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnMouseActionEvent
    public class _IVelnerioPlayerUIEvents_OnMouseActionEvent
    {
        public int nMessage;
        public int nFlags;
        public int xyPoint;
        public int zDelta;
        public int lLResult;
        /// <summary>
        /// lLResult and pBHandled are not constructor parameters, so a new instance starts with
        /// both at zero. As public fields, they can be written after construction by any code that
        /// holds the instance.
        /// </summary>
        public int pBHandled;
        public _IVelnerioPlayerUIEvents_OnMouseActionEvent(int nMessage, int nFlags, int xyPoint, int zDelta)
        {
            this.nMessage = nMessage;
            this.nFlags = nFlags;
            this.xyPoint = xyPoint;
            this.zDelta = zDelta;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnMouseActivateEvent
    public class _IVelnerioPlayerUIEvents_OnMouseActivateEvent
    {
        public int hwndDeskTop;
        public int nHitTest;
        public int message;
        public int lLResult;
        /// <summary>
        /// As in the mouse-action holder, these two fields start at zero, because the constructor
        /// sets only the first three fields.
        /// </summary>
        public int pBHandled;
        public _IVelnerioPlayerUIEvents_OnMouseActivateEvent(int hwndDeskTop, int nHitTest, int message)
        {
            this.hwndDeskTop = hwndDeskTop;
            this.nHitTest = nHitTest;
            this.message = message;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnFrameDetailsEvent
    public class _IVelnerioPlayerUIEvents_OnFrameDetailsEvent
    {
        public short nPane;
        public short nStream;
        public int nFrame;
        public int nNumFrames;
        public System.DateTime dtFrameTime;
        /// <summary>
        /// Being a byte, this field can hold only 0 to 255; nothing limits it further to a smaller
        /// range.
        /// </summary>
        public byte byHundredths;
        public string bstrTimeStamp;
        public short nSpeedCode;
        public short nSpeedFactor;
        public short sFlags;
        /// <summary>
        /// The ten values are taken positionally in declaration order. Swapping two arguments of
        /// the same type, such as nSpeedCode and nSpeedFactor or nPane and nStream, still compiles
        /// and silently stores them in the wrong fields.
        /// </summary>
        public _IVelnerioPlayerUIEvents_OnFrameDetailsEvent(short nPane, short nStream, int nFrame, int nNumFrames, System.DateTime dtFrameTime, byte byHundredths, string bstrTimeStamp, short nSpeedCode, short nSpeedFactor, short sFlags)
        {
            this.nPane = nPane;
            this.nStream = nStream;
            this.nFrame = nFrame;
            this.nNumFrames = nNumFrames;
            this.dtFrameTime = dtFrameTime;
            this.byHundredths = byHundredths;
            this.bstrTimeStamp = bstrTimeStamp;
            this.nSpeedCode = nSpeedCode;
            this.nSpeedFactor = nSpeedFactor;
            this.sFlags = sFlags;
        }
    }

    // Wrapper class for Event _IVelnerioPlayerUIEvents_OnPlayListEvent
    public class _IVelnerioPlayerUIEvents_OnPlayListEvent
    {
        /// <summary>
        /// The clip index and the clip count are stored without checking that the first is below
        /// the second; for example, 5 and 3 are accepted as they are.
        /// </summary>
        public int nClip;
        public int nClipCount;
        public short nSpeedCode;
        public string bstrStartTime;
        public string bstrEndTime;
        /// <summary>
        /// Start and end times arrive as strings rather than DateTime, so no parsing happens and no
        /// check that the start precedes the end.
        /// </summary>
        public _IVelnerioPlayerUIEvents_OnPlayListEvent(int nClip, int nClipCount, short nSpeedCode, string bstrStartTime, string bstrEndTime)
        {
            this.nClip = nClip;
            this.nClipCount = nClipCount;
            this.nSpeedCode = nSpeedCode;
            this.bstrStartTime = bstrStartTime;
            this.bstrEndTime = bstrEndTime;
        }
    }

    // Delegate declarations for VelnerioPlayerUIControl events
    public delegate void _IVelnerioPlayerUIEvents_OnHelpContextEventHandler(object sender, _IVelnerioPlayerUIEvents_OnHelpContextEvent e);
    /// <summary>
    /// Each delegate takes the sender as object and one holder instance. A handler method must
    /// match this exact signature to be attached to an event of the delegate's type.
    /// </summary>
    public delegate void _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler(object sender, _IVelnerioPlayerUIEvents_OnPlayPositionEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler(object sender, _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnTextButtonEventHandler(object sender, _IVelnerioPlayerUIEvents_OnTextButtonEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnFullScreenEventHandler(object sender, _IVelnerioPlayerUIEvents_OnFullScreenEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler(object sender, _IVelnerioPlayerUIEvents_OnRButtonClickEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler(object sender, _IVelnerioPlayerUIEvents_OnPaneSelectEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnDropCameraEventHandler(object sender, _IVelnerioPlayerUIEvents_OnDropCameraEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler(object sender, _IVelnerioPlayerUIEvents_OnAudioButtonEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnTextIconEventHandler(object sender, _IVelnerioPlayerUIEvents_OnTextIconEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler(object sender, _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event e);
    public delegate void _IVelnerioPlayerUIEvents_OnZoomEventHandler(object sender, _IVelnerioPlayerUIEvents_OnZoomEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler(object sender, _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnMouseActionEventHandler(object sender, _IVelnerioPlayerUIEvents_OnMouseActionEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler(object sender, _IVelnerioPlayerUIEvents_OnMouseActivateEvent e);
    public delegate void _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler(object sender, _IVelnerioPlayerUIEvents_OnFrameDetailsEvent e);
    /// <summary>
    /// The last delegate pairs with the playlist holder. As with the others, its second parameter
    /// is the holder type itself rather than an EventArgs subclass.
    /// </summary>
    public delegate void _IVelnerioPlayerUIEvents_OnPlayListEventHandler(object sender, _IVelnerioPlayerUIEvents_OnPlayListEvent e);
}
