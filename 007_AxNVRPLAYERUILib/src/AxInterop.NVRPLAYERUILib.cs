/*
 * Receives the player control's COM event callbacks and passes each one on to the owning
 * AxVelnerioPlayerUI wrapper. Every callback packs its arguments into an event-args object and
 * hands it to the matching RaiseOn method on the parent, with the parent as sender. The parent
 * reference set in the constructor is the only state the callbacks share. Two mouse callbacks also
 * read result fields back from their args after the raise, so handlers can answer the native
 * caller.
 */
namespace AxNVRPLAYERUILib
{
    /// <summary>
    /// With no automatic class interface, COM clients reach this object only through the event
    /// interface it implements.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxVelnerioPlayerUIEventMulticaster : NVRPLAYERUILib._IVelnerioPlayerUIEvents
    {
        /// <summary>
        /// Every callback forwards to this wrapper and also passes it as sender, so handlers see
        /// the control rather than this sink; a null parent would make every callback throw.
        /// </summary>
        private AxVelnerioPlayerUI parent;

        public AxVelnerioPlayerUIEventMulticaster(AxVelnerioPlayerUI parent) {
            this.parent = parent;
        }

        public virtual void OnHelpContext(int lHelpContext) {
            _IVelnerioPlayerUIEvents_OnHelpContextEvent e = new _IVelnerioPlayerUIEvents_OnHelpContextEvent(lHelpContext);
            parent.RaiseOnOnHelpContext(parent, e);
        }

        /// <summary>
        /// The date and the hundredths count arrive as separate arguments and are forwarded
        /// unchanged, without being combined into one time value.
        /// </summary>
        public virtual void OnPlayPosition(System.DateTime dateTime, short sHundredths) {
            _IVelnerioPlayerUIEvents_OnPlayPositionEvent e = new _IVelnerioPlayerUIEvents_OnPlayPositionEvent(dateTime, sHundredths);
            parent.RaiseOnOnPlayPosition(parent, e);
        }

        /// <summary>
        /// The position arrives as an untyped object and is passed through as is, so its shape is
        /// left to whoever handles the event.
        /// </summary>
        public virtual void OnVDBPlayPostion(object pPos) {
            _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent e = new _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent(pPos);
            parent.RaiseOnOnVDBPlayPostion(parent, e);
        }

        /// <summary>
        /// Callbacks with no arguments send a plain EventArgs instead of a dedicated args type.
        /// </summary>
        public virtual void OnRButtonUp() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnRButtonUp(parent, e);
        }

        public virtual void OnPlayerInitialized() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnPlayerInitialized(parent, e);
        }

        public virtual void OnTextButton(short sCurrentState) {
            _IVelnerioPlayerUIEvents_OnTextButtonEvent e = new _IVelnerioPlayerUIEvents_OnTextButtonEvent(sCurrentState);
            parent.RaiseOnOnTextButton(parent, e);
        }

        public virtual void OnFullScreen(short sFullScreenState) {
            _IVelnerioPlayerUIEvents_OnFullScreenEvent e = new _IVelnerioPlayerUIEvents_OnFullScreenEvent(sFullScreenState);
            parent.RaiseOnOnFullScreen(parent, e);
        }

        public virtual void OnRButtonClick(short nPane, short nCamera, short pointX, short pointY) {
            _IVelnerioPlayerUIEvents_OnRButtonClickEvent e = new _IVelnerioPlayerUIEvents_OnRButtonClickEvent(nPane, nCamera, pointX, pointY);
            parent.RaiseOnOnRButtonClick(parent, e);
        }

        public virtual void OnPaneSelect(short sPane, short sCamera) {
            _IVelnerioPlayerUIEvents_OnPaneSelectEvent e = new _IVelnerioPlayerUIEvents_OnPaneSelectEvent(sPane, sCamera);
            parent.RaiseOnOnPaneSelect(parent, e);
        }

        public virtual void OnDropCamera(short nPane, short nCamera, string bsRetXml) {
            _IVelnerioPlayerUIEvents_OnDropCameraEvent e = new _IVelnerioPlayerUIEvents_OnDropCameraEvent(nPane, nCamera, bsRetXml);
            parent.RaiseOnOnDropCamera(parent, e);
        }

        public virtual void OnAudioButton(short sCurrentState) {
            _IVelnerioPlayerUIEvents_OnAudioButtonEvent e = new _IVelnerioPlayerUIEvents_OnAudioButtonEvent(sCurrentState);
            parent.RaiseOnOnAudioButton(parent, e);
        }

        public virtual void OnTextIcon(short sCamera) {
            _IVelnerioPlayerUIEvents_OnTextIconEvent e = new _IVelnerioPlayerUIEvents_OnTextIconEvent(sCamera);
            parent.RaiseOnOnTextIcon(parent, e);
        }

        /// <summary>
        /// Like the single-position callback, but it also carries a camera count alongside the
        /// untyped position.
        /// </summary>
        public virtual void OnVDBPlayPosition2(object pPos, int lCameras) {
            _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event e = new _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event(pPos, lCameras);
            parent.RaiseOnOnVDBPlayPosition2(parent, e);
        }

        public virtual void OnZoom(short sZoomMode) {
            _IVelnerioPlayerUIEvents_OnZoomEvent e = new _IVelnerioPlayerUIEvents_OnZoomEvent(sZoomMode);
            parent.RaiseOnOnZoom(parent, e);
        }

        public virtual void OnDropLiveCamera(string bstrURL, int lPort, short sCamera, short sPane) {
            _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent e = new _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent(bstrURL, lPort, sCamera, sPane);
            parent.RaiseOnOnDropLiveCamera(parent, e);
        }

        /// <summary>
        /// The out parameters have to be assigned before returning, so they are filled from the
        /// args object after the parent has raised the event; whatever handlers write into lLResult
        /// and pBHandled is what the native caller receives.
        /// </summary>
        public virtual void OnMouseAction(int nMessage, int nFlags, int xyPoint, int zDelta, out int lLResult, out int pBHandled) {
            _IVelnerioPlayerUIEvents_OnMouseActionEvent e = new _IVelnerioPlayerUIEvents_OnMouseActionEvent(nMessage, nFlags, xyPoint, zDelta);
            parent.RaiseOnOnMouseAction(parent, e);
            // Reading these before the raise would hand back the values from before any handler
            // ran, so the copy has to follow the call above.
            lLResult = e.lLResult;
            pBHandled = e.pBHandled;
        }

        /// <summary>
        /// Follows the same raise-then-copy order as the mouse action callback, returning the
        /// handlers' result and handled flag.
        /// </summary>
        public virtual void OnMouseActivate(int hwndDeskTop, int nHitTest, int message, out int lLResult, out int pBHandled) {
            _IVelnerioPlayerUIEvents_OnMouseActivateEvent e = new _IVelnerioPlayerUIEvents_OnMouseActivateEvent(hwndDeskTop, nHitTest, message);
            parent.RaiseOnOnMouseActivate(parent, e);
            lLResult = e.lLResult;
            pBHandled = e.pBHandled;
        }

        /// <summary>
        /// All ten frame values are forwarded in their original order; the time comes both as a
        /// DateTime with hundredths and as a separate timestamp string.
        /// </summary>
        public virtual void OnFrameDetails(short nPane, short nStream, int nFrame, int nNumFrames, System.DateTime dtFrameTime, byte byHundredths, string bstrTimeStamp, short nSpeedCode, short nSpeedFactor, short sFlags) {
            _IVelnerioPlayerUIEvents_OnFrameDetailsEvent e = new _IVelnerioPlayerUIEvents_OnFrameDetailsEvent(nPane, nStream, nFrame, nNumFrames, dtFrameTime, byHundredths, bstrTimeStamp, nSpeedCode, nSpeedFactor, sFlags);
            parent.RaiseOnOnFrameDetails(parent, e);
        }

        /// <summary>
        /// The clip start and end times arrive as strings and are forwarded without parsing.
        /// </summary>
        public virtual void OnPlayList(int nClip, int nClipCount, short nSpeedCode, string bstrStartTime, string bstrEndTime) {
            _IVelnerioPlayerUIEvents_OnPlayListEvent e = new _IVelnerioPlayerUIEvents_OnPlayListEvent(nClip, nClipCount, nSpeedCode, bstrStartTime, bstrEndTime);
            parent.RaiseOnOnPlayList(parent, e);
        }
    }
}
