/*
 * Receives callbacks from two COM event interfaces and turns each one into a .NET event on the
 * matching wrapper control. Each sink holds one reference to its owning wrapper, set once in the
 * constructor. Every callback packs its arguments into an event-argument object and calls the
 * wrapper's matching RaiseOnOn method, passing the wrapper itself as the sender. The sinks keep no
 * other state and do no filtering, so every callback reaches the wrapper in the order it is
 * delivered. The wrapper must be passed in before any callback can arrive.
 */
namespace AxNVRVIDEOLib {


    /// <summary>
    /// ClassInterfaceType.None keeps COM from seeing a generated class interface, so COM callers
    /// reach this object only through the implemented event interface.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxVelnerioVideoCtrlEventMulticaster : NVRVIDEOLib._INvrVideoCtrlEvents {
        /// <summary>
        /// This is the sink's only state, and every callback dereferences it. A null here would
        /// therefore throw NullReferenceException on the first event rather than at construction.
        /// </summary>
        private AxVelnerioVideoCtrl parent;
        
        /// <summary>
        /// No null check is made here; the caller supplies the wrapper that will re-raise the
        /// events.
        /// </summary>
        public AxVelnerioVideoCtrlEventMulticaster(AxVelnerioVideoCtrl parent) {
            this.parent = parent;
        }
        
        /// <summary>
        /// Arguments go into the event object in the order they arrive, so handlers see pane and
        /// camera exactly as the control reported them.
        /// </summary>
        public virtual void OnPaneSelect(short sPane, short sCamera) {
            _INvrVideoCtrlEvents_OnPaneSelectEvent e = new _INvrVideoCtrlEvents_OnPaneSelectEvent(sPane, sCamera);
            parent.RaiseOnOnPaneSelect(parent, e);
        }
        
        public virtual void OnCameraDrop(short sPane, short sCamera) {
            _INvrVideoCtrlEvents_OnCameraDropEvent e = new _INvrVideoCtrlEvents_OnCameraDropEvent(sPane, sCamera);
            parent.RaiseOnOnCameraDrop(parent, e);
        }
        
        public virtual void OnRBClick(short sPane, short sPointX, short sPointY) {
            _INvrVideoCtrlEvents_OnRBClickEvent e = new _INvrVideoCtrlEvents_OnRBClickEvent(sPane, sPointX, sPointY);
            parent.RaiseOnOnRBClick(parent, e);
        }
        
        /// <summary>
        /// This callback carries no data, so a plain EventArgs is used instead of a dedicated event
        /// class; OnDestroyed does the same.
        /// </summary>
        public virtual void OnCreated() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnCreated(parent, e);
        }
        
        public virtual void OnDestroyed() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnDestroyed(parent, e);
        }
        
        public virtual void OnUnexpectedDroppedConnection(string bstrURL) {
            _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent e = new _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent(bstrURL);
            parent.RaiseOnOnUnexpectedDroppedConnection(parent, e);
        }
        
        public virtual void OnCameraControlSession(short sReason, string bstrSite, short sCamera, string bstrCamera, string bstrReason) {
            _INvrVideoCtrlEvents_OnCameraControlSessionEvent e = new _INvrVideoCtrlEvents_OnCameraControlSessionEvent(sReason, bstrSite, sCamera, bstrCamera, bstrReason);
            parent.RaiseOnOnCameraControlSession(parent, e);
        }
        
        /// <summary>
        /// The feature list object received from COM is handed to the event object as is, together
        /// with the pane and camera numbers. The quick view and pattern list callbacks below follow
        /// the same pattern.
        /// </summary>
        public virtual void OnQueryFeatureList(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList) {
            _INvrVideoCtrlEvents_OnQueryFeatureListEvent e = new _INvrVideoCtrlEvents_OnQueryFeatureListEvent(sPane, sCamera, pCamCtrlFeatureList);
            parent.RaiseOnOnQueryFeatureList(parent, e);
        }
        
        public virtual void OnQueryQuickViewList(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList) {
            _INvrVideoCtrlEvents_OnQueryQuickViewListEvent e = new _INvrVideoCtrlEvents_OnQueryQuickViewListEvent(sPane, sCamera, pCamCtrlQuickViewList);
            parent.RaiseOnOnQueryQuickViewList(parent, e);
        }
        
        public virtual void OnQueryPatternList(short sPane, short sCamera, NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList) {
            _INvrVideoCtrlEvents_OnQueryPatternListEvent e = new _INvrVideoCtrlEvents_OnQueryPatternListEvent(sPane, sCamera, pCamCtrlPatternList);
            parent.RaiseOnOnQueryPatternList(parent, e);
        }
        
        public virtual void OnFullScreen(short nValue) {
            _INvrVideoCtrlEvents_OnFullScreenEvent e = new _INvrVideoCtrlEvents_OnFullScreenEvent(nValue);
            parent.RaiseOnOnFullScreen(parent, e);
        }
        
        public virtual void OnIncidentDrop(string bstrDrop, short sPane, short sCamera) {
            _INvrVideoCtrlEvents_OnIncidentDropEvent e = new _INvrVideoCtrlEvents_OnIncidentDropEvent(bstrDrop, sPane, sCamera);
            parent.RaiseOnOnIncidentDrop(parent, e);
        }
        
        public virtual void OnZoom(short nValue) {
            _INvrVideoCtrlEvents_OnZoomEvent e = new _INvrVideoCtrlEvents_OnZoomEvent(nValue);
            parent.RaiseOnOnZoom(parent, e);
        }
        
        public virtual void OnCameraInfo(string bstrXml, short sPane, short sCamera) {
            _INvrVideoCtrlEvents_OnCameraInfoEvent e = new _INvrVideoCtrlEvents_OnCameraInfoEvent(bstrXml, sPane, sCamera);
            parent.RaiseOnOnCameraInfo(parent, e);
        }
        
        /// <summary>
        /// Unlike most callbacks here, camera comes before pane in this signature, and that order
        /// is kept in the event constructor. Reordering either one would swap the two values for
        /// handlers.
        /// </summary>
        public virtual void OnCameraRetry(string bstrURL, int lPort, short sCamera, short sPane) {
            _INvrVideoCtrlEvents_OnCameraRetryEvent e = new _INvrVideoCtrlEvents_OnCameraRetryEvent(bstrURL, lPort, sCamera, sPane);
            parent.RaiseOnOnCameraRetry(parent, e);
        }
        
        public virtual void OnModeChange(short sOldMode, short sNewMode) {
            _INvrVideoCtrlEvents_OnModeChangeEvent e = new _INvrVideoCtrlEvents_OnModeChangeEvent(sOldMode, sNewMode);
            parent.RaiseOnOnModeChange(parent, e);
        }
        
        /// <summary>
        /// Carries the same data as OnCameraControlSession plus the pane number, which sits between
        /// the camera name and the reason text.
        /// </summary>
        public virtual void OnCameraControlSession2(short sReason, string bstrSite, short sCamera, string bstrCamera, short sPane, string bstrReason) {
            _INvrVideoCtrlEvents_OnCameraControlSession2Event e = new _INvrVideoCtrlEvents_OnCameraControlSession2Event(sReason, bstrSite, sCamera, bstrCamera, sPane, bstrReason);
            parent.RaiseOnOnCameraControlSession2(parent, e);
        }
    }
    
    /// <summary>
    /// As with the video control sink, COM reaches this object only through the implemented event
    /// interface.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxRemCamControlEventMulticaster : NVRVIDEOLib._IRemCamControlEvents {
        /// <summary>
        /// Set once by the constructor and used by all four callbacks.
        /// </summary>
        private AxRemCamControl parent;
        
        public AxRemCamControlEventMulticaster(AxRemCamControl parent) {
            this.parent = parent;
        }
        
        /// <summary>
        /// The remote session is identified by server, port, camera ID and session ID rather than
        /// by pane, since this interface has no pane argument.
        /// </summary>
        public virtual void OnCameraControlSession(short sReason, string server, int port, string cameraID, int sessionID, string bstrReason) {
            _IRemCamControlEvents_OnCameraControlSessionEvent e = new _IRemCamControlEvents_OnCameraControlSessionEvent(sReason, server, port, cameraID, sessionID, bstrReason);
            parent.RaiseOnOnCameraControlSession(parent, e);
        }
        
        /// <summary>
        /// Lists here are keyed by session ID and camera ID string, unlike the pane and camera
        /// numbers used by the video control sink.
        /// </summary>
        public virtual void OnQueryFeatureList(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCFeatureList pCamCtrlFeatureList) {
            _IRemCamControlEvents_OnQueryFeatureListEvent e = new _IRemCamControlEvents_OnQueryFeatureListEvent(sessionID, cameraID, pCamCtrlFeatureList);
            parent.RaiseOnOnQueryFeatureList(parent, e);
        }
        
        public virtual void OnQueryQuickViewList(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCQuickViewList pCamCtrlQuickViewList) {
            _IRemCamControlEvents_OnQueryQuickViewListEvent e = new _IRemCamControlEvents_OnQueryQuickViewListEvent(sessionID, cameraID, pCamCtrlQuickViewList);
            parent.RaiseOnOnQueryQuickViewList(parent, e);
        }
        
        public virtual void OnQueryPatternList(int sessionID, string cameraID, NVRVIDEOLib.VelnerioCCPatternList pCamCtrlPatternList) {
            _IRemCamControlEvents_OnQueryPatternListEvent e = new _IRemCamControlEvents_OnQueryPatternListEvent(sessionID, cameraID, pCamCtrlPatternList);
            parent.RaiseOnOnQueryPatternList(parent, e);
        }
    }
}
