/*
 * Wraps a keyboard ActiveX control so Windows Forms can host it: AxHost creates the COM object,
 * AttachInterfaces stores its _KeyBdInterfaceControl interface in ocx, and every public method
 * checks that ocx is set before forwarding the call to that interface. Events travel the other
 * way. CreateSink registers an AxKeyBdInterfaceControlEventMulticaster on the control's
 * __KeyBdInterfaceControl connection point, and the internal RaiseOn methods invoke whatever .NET
 * handlers were added through the public events. Handlers live in private delegate fields, and
 * only the synchronized add and remove accessors change those fields. DetachSink ends the
 * registration through the cookie kept by CreateSink. The small classes and delegates at the end
 * give each event that has data its argument type and signature.
 */
namespace AxKeyBdInterface {
    
    
    /// <summary>
    ///Key Board User Control</summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{f18aa033-5f24-484c-be9b-5b2864870b80}")]
    [System.ComponentModel.DefaultEventAttribute("dataReceived")]
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    public class AxKeyBdInterfaceControl : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Early-bound interface to the hosted COM object. It is null until AttachInterfaces casts
        /// GetOcx's result successfully, and every wrapper method throws
        /// InvalidActiveXStateException while it is still null.
        /// </summary>
        private KeyBdInterface._KeyBdInterfaceControl ocx;
        
        /// <summary>
        /// Event sink built in CreateSink with a back reference to this control, then handed to the
        /// connection point as the object that receives the control's notifications.
        /// </summary>
        private AxKeyBdInterfaceControlEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Registration handle from CreateSink that DetachSink uses to disconnect. It stays null if
        /// CreateSink threw before assigning it.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// AxHost uses this CLSID string to create the COM object. It matches the ClsidAttribute on
        /// the class.
        /// </summary>
        public AxKeyBdInterfaceControl() : 
                base("f18aa033-5f24-484c-be9b-5b2864870b80") {
        }

        /// <summary>
        /// Backing delegate fields, one per public event below. Each is null until a handler is
        /// added, and it becomes null again when the last handler is removed, which is why every
        /// RaiseOn method tests for null first.
        /// </summary>
        private __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent;

        private __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent;

        private __KeyBdInterfaceControl_salvoSelectedEventHandler __KeyBdInterfaceControl_salvoSelectedEvent;

        /// <summary>
        /// The pan, tilt and zoom fields use plain System.EventHandler because these events carry
        /// no data of their own; their RaiseOn methods pass on whatever System.EventArgs they are
        /// given.
        /// </summary>
        private System.EventHandler __KeyBdInterfaceControl_panLeftEvent;

        private System.EventHandler __KeyBdInterfaceControl_tiltDownEvent;

        private System.EventHandler __KeyBdInterfaceControl_tiltUpEvent;

        private System.EventHandler __KeyBdInterfaceControl_panRightEvent;

        private System.EventHandler __KeyBdInterfaceControl_zOOMOUTEvent;

        private System.EventHandler __KeyBdInterfaceControl_zOOMINEvent;

        private __KeyBdInterfaceControl_cameraSelectedEventHandler __KeyBdInterfaceControl_cameraSelectedEvent;

        private __KeyBdInterfaceControl_slotSelectedEventHandler __KeyBdInterfaceControl_slotSelectedEvent;

        private __KeyBdInterfaceControl_monitorSelectedEventHandler __KeyBdInterfaceControl_monitorSelectedEvent;

        private __KeyBdInterfaceControl_dataReceivedEventHandler __KeyBdInterfaceControl_dataReceivedEvent;

        /// <summary>
        /// Custom accessors keep the handlers in the private field. The Synchronized option locks
        /// on this instance, so two threads adding or removing at the same time cannot overwrite
        /// each other's change.
        /// </summary>
        public event __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler pelcoAlarmAcknowledged {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                // Delegate.Combine appends value to the invocation list and turns a null field
                // into just value. Adding the same handler twice makes it run twice per raise.
                this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent = ((__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                // Delegate.Remove drops the last occurrence of value. Removing a handler that was
                // never added leaves the list unchanged, and removing the only handler sets the
                // field back to null.
                this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent = ((__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent, value)));
            }
        }
        
        /// <summary>
        /// Same add/remove pattern as pelcoAlarmAcknowledged. Its argument class has the same
        /// fields but is a separate type, so a handler written for one alarm event cannot be
        /// attached to the other.
        /// </summary>
        public event __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler pelcoAlarmTriggered {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent = ((__KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent = ((__KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent, value)));
            }
        }
        
        /// <summary>
        ///Salvo Selected</summary>
        public event __KeyBdInterfaceControl_salvoSelectedEventHandler salvoSelected {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_salvoSelectedEvent = ((__KeyBdInterfaceControl_salvoSelectedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_salvoSelectedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_salvoSelectedEvent = ((__KeyBdInterfaceControl_salvoSelectedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_salvoSelectedEvent, value)));
            }
        }
        
        /// <summary>
        ///Pan Left</summary>
        public event System.EventHandler panLeft {
            // The pan, tilt and zoom events repeat the same locked Combine/Remove pattern, and
            // differ only in their backing field.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_panLeftEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_panLeftEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_panLeftEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_panLeftEvent, value)));
            }
        }
        
        /// <summary>
        ///Tilt Down</summary>
        public event System.EventHandler tiltDown {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_tiltDownEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_tiltDownEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_tiltDownEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_tiltDownEvent, value)));
            }
        }
        
        /// <summary>
        ///Tilt Up</summary>
        public event System.EventHandler tiltUp {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_tiltUpEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_tiltUpEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_tiltUpEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_tiltUpEvent, value)));
            }
        }
        
        /// <summary>
        ///Pan Right</summary>
        public event System.EventHandler panRight {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_panRightEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_panRightEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_panRightEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_panRightEvent, value)));
            }
        }
        
        /// <summary>
        ///Zoom Out</summary>
        public event System.EventHandler ZOOMOUT {
            // The public name is ZOOMOUT, while the backing field spells it zOOMOUT. Code that
            // attaches handlers must use ZOOMOUT, and ZOOMIN follows the same pattern.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_zOOMOUTEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_zOOMOUTEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_zOOMOUTEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_zOOMOUTEvent, value)));
            }
        }
        
        /// <summary>
        ///Zoom In</summary>
        public event System.EventHandler ZOOMIN {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_zOOMINEvent = ((System.EventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_zOOMINEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_zOOMINEvent = ((System.EventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_zOOMINEvent, value)));
            }
        }
        
        /// <summary>
        ///Camera Selected</summary>
        public event __KeyBdInterfaceControl_cameraSelectedEventHandler cameraSelected {
            // Handlers receive a __KeyBdInterfaceControl_cameraSelectedEvent carrying monitorNo,
            // camSlot, cameraId and interfaceTo, the widest argument set of any event here.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_cameraSelectedEvent = ((__KeyBdInterfaceControl_cameraSelectedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_cameraSelectedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_cameraSelectedEvent = ((__KeyBdInterfaceControl_cameraSelectedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_cameraSelectedEvent, value)));
            }
        }
        
        /// <summary>
        ///Slot Selected</summary>
        public event __KeyBdInterfaceControl_slotSelectedEventHandler slotSelected {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_slotSelectedEvent = ((__KeyBdInterfaceControl_slotSelectedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_slotSelectedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_slotSelectedEvent = ((__KeyBdInterfaceControl_slotSelectedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_slotSelectedEvent, value)));
            }
        }
        
        /// <summary>
        ///Monitor Selected</summary>
        public event __KeyBdInterfaceControl_monitorSelectedEventHandler monitorSelected {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_monitorSelectedEvent = ((__KeyBdInterfaceControl_monitorSelectedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_monitorSelectedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_monitorSelectedEvent = ((__KeyBdInterfaceControl_monitorSelectedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_monitorSelectedEvent, value)));
            }
        }
        
        /// <summary>
        ///Data Received</summary>
        public event __KeyBdInterfaceControl_dataReceivedEventHandler dataReceived {
            // The class's DefaultEventAttribute names this event, so the Windows Forms designer
            // wires a handler to dataReceived when the control is double-clicked.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.__KeyBdInterfaceControl_dataReceivedEvent = ((__KeyBdInterfaceControl_dataReceivedEventHandler)(System.Delegate.Combine(this.__KeyBdInterfaceControl_dataReceivedEvent, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.__KeyBdInterfaceControl_dataReceivedEvent = ((__KeyBdInterfaceControl_dataReceivedEventHandler)(System.Delegate.Remove(this.__KeyBdInterfaceControl_dataReceivedEvent, value)));
            }
        }
        
        /// <summary>
        /// Every wrapper method below has the same shape. If ocx is null, because the control has
        /// not been created yet or the cast in AttachInterfaces failed, it throws
        /// InvalidActiveXStateException naming the method. Otherwise it forwards the call to the
        /// COM interface and returns any result unchanged.
        /// </summary>
        public virtual void stopAllPTZTimers() {
            if ((this.ocx == null)) {
                // ActiveXInvokeKind.MethodInvoke marks the failed access as a method call, as
                // opposed to a property get or set.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("stopAllPTZTimers", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.stopAllPTZTimers();
        }
        
        /// <summary>
        /// The result comes straight from the control on each call. Nothing is cached here, so two
        /// calls can return different values.
        /// </summary>
        public virtual bool isCOMPortUsed() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("isCOMPortUsed", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.isCOMPortUsed();
        }
        
        public virtual bool isCOMPortPresent() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("isCOMPortPresent", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.isCOMPortPresent();
        }
        
        public virtual void disconnectKeyBoard() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("disconnectKeyBoard", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.disconnectKeyBoard();
        }
        
        public virtual void clearZerverInfo() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("clearZerverInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.clearZerverInfo();
        }
        
        /// <summary>
        /// Four-argument overload. The interface's setZerverInfo takes six by-ref parameters, as
        /// the overload below shows, so this version calls it through reflection and leaves the
        /// last two unsupplied.
        /// </summary>
        public virtual void setZerverInfo(ref string psZerverIP, ref short piCamIndex, ref string psUsername, ref string psPassword) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setZerverInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Arguments in the interface's parameter order. The two trailing slots hold
            // System.Type.Missing in place of the pbPTZ and pbIsAxis values.
            object[] paramsArray = new object[] {
                    psZerverIP,
                    piCamIndex,
                    psUsername,
                    psPassword,
                    System.Type.Missing,
                    System.Type.Missing};
            // GetMethod looks the method up by name alone. It would throw AmbiguousMatchException
            // if the interface declared a second method with that name.
            System.Type targ = typeof(KeyBdInterface._KeyBdInterfaceControl);
            System.Reflection.MethodInfo targMethod = targ.GetMethod("setZerverInfo");
            // MethodInfo.Invoke writes by-ref results back into paramsArray, not into the caller's
            // variables. Exceptions from the control arrive wrapped in TargetInvocationException
            // rather than as thrown by the control.
            targMethod.Invoke(ocx, paramsArray);
            // Copying the array back is what makes the ref parameters behave as refs. Without
            // these four lines, changes made by the control would be lost.
            psZerverIP = ((string)(paramsArray[0]));
            // Unboxes slot 1 as a short. For example, piCamIndex = 3 reads back as 3 unless the
            // control replaced it. Slots 4 and 5 are not copied back.
            piCamIndex = ((short)(paramsArray[1]));
            psUsername = ((string)(paramsArray[2]));
            psPassword = ((string)(paramsArray[3]));
        }
        
        /// <summary>
        /// Calls the interface directly, so all six values, including pbPTZ and pbIsAxis, go out as
        /// by-ref arguments, and any change the control makes reaches the caller without an array
        /// copy.
        /// </summary>
        public virtual void setZerverInfo(ref string psZerverIP, ref short piCamIndex, ref string psUsername, ref string psPassword, ref bool pbPTZ, ref bool pbIsAxis) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("setZerverInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.setZerverInfo(ref psZerverIP, ref piCamIndex, ref psUsername, ref psPassword, ref pbPTZ, ref pbIsAxis);
        }
        
        /// <summary>
        /// Returns whatever object the control gives back. This signature does not fix its runtime
        /// type, so callers must test or cast it. psUrl is by ref and may come back changed.
        /// </summary>
        public virtual object makeHttpRequest(ref string psUrl) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("makeHttpRequest", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.makeHttpRequest(ref psUrl);
        }
        
        /// <summary>
        /// Also returns an untyped object from the control, with the same casting duty on the
        /// caller as makeHttpRequest.
        /// </summary>
        public virtual object stopAxisMove() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("stopAxisMove", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.stopAxisMove();
        }
        
        public virtual void zoomOut_Selected() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("zoomOut_Selected", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.zoomOut_Selected();
        }
        
        public virtual void zoomIn_Selected() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("zoomIn_Selected", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.zoomIn_Selected();
        }
        
        /// <summary>
        /// All seven settings are passed by reference, in the order the COM method declares them.
        /// Swapping two short arguments, such as baudRateBPS and dataBits, still compiles, so keep
        /// call sites matched by parameter name.
        /// </summary>
        public virtual void initialize_KeyBdController(ref short portNo, ref short piInterfaceTo, ref short baudRateBPS, ref string parity, ref short dataBits, ref short stopBit, ref string flowControl) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("initialize_KeyBdController", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.initialize_KeyBdController(ref portNo, ref piInterfaceTo, ref baudRateBPS, ref parity, ref dataBits, ref stopBit, ref flowControl);
        }
        
        /// <summary>
        /// strFun and strErr are passed by ref, so the control may replace the caller's strings.
        /// </summary>
        public virtual void showError(ref string strFun, ref string strErr) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("showError", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.showError(ref strFun, ref strErr);
        }
        
        /// <summary>
        /// interpretPELCOCommands and interpretTXVZCommands pass psInput by ref and can hand a
        /// changed string back. interpretADTTCommands below takes it by value.
        /// </summary>
        public virtual void interpretPELCOCommands(ref string psInput) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("interpretPELCOCommands", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.interpretPELCOCommands(ref psInput);
        }
        
        public virtual void interpretTXVZCommands(ref string psInput) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("interpretTXVZCommands", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.interpretTXVZCommands(ref psInput);
        }
        
        /// <summary>
        /// By-value string, so this call never changes the caller's variable, unlike the two
        /// interpret methods above.
        /// </summary>
        public virtual void interpretADTTCommands(string psInput) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("interpretADTTCommands", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.interpretADTTCommands(psInput);
        }
        
        /// <summary>
        /// AxHost calls this to hook up events. It builds the sink, then registers it on the
        /// control's __KeyBdInterfaceControl source interface through a ConnectionPointCookie. It
        /// uses ocx, so it depends on AttachInterfaces having set that field. Any exception is
        /// discarded, which can leave cookie null.
        /// </summary>
        protected override void CreateSink() {
            try {
                // The sink is created before the cookie, so it exists by the time the connection
                // point is registered and any notification can reach it.
                this.eventMulticaster = new AxKeyBdInterfaceControlEventMulticaster(this);
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(KeyBdInterface.__KeyBdInterfaceControl));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// AxHost calls this to tear down event delivery. Disconnect ends the registration made in
        /// CreateSink, and any exception, including the one raised when cookie was never set, is
        /// discarded.
        /// </summary>
        protected override void DetachSink() {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// AxHost calls this once the COM object exists. GetOcx returns the raw object, and the
        /// cast yields the interface that every wrapper method uses. If the cast throws, the
        /// exception is swallowed and ocx keeps its previous value.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                this.ocx = ((KeyBdInterface._KeyBdInterfaceControl)(this.GetOcx()));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// These are internal, so code in this assembly can raise the public events. A null field
        /// means nobody subscribed, and the call is skipped. Otherwise handlers run synchronously
        /// on the calling thread, in the order they were added.
        /// </summary>
        internal void RaiseOnpelcoAlarmAcknowledged(object sender, __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent e) {
            if ((this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent != null)) {
                this.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent(sender, e);
            }
        }
        
        internal void RaiseOnpelcoAlarmTriggered(object sender, __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent e) {
            if ((this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent != null)) {
                this.__KeyBdInterfaceControl_pelcoAlarmTriggeredEvent(sender, e);
            }
        }
        
        internal void RaiseOnsalvoSelected(object sender, __KeyBdInterfaceControl_salvoSelectedEvent e) {
            if ((this.__KeyBdInterfaceControl_salvoSelectedEvent != null)) {
                this.__KeyBdInterfaceControl_salvoSelectedEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Events without data pass along whatever EventArgs instance the caller supplies,
        /// unchanged.
        /// </summary>
        internal void RaiseOnpanLeft(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_panLeftEvent != null)) {
                this.__KeyBdInterfaceControl_panLeftEvent(sender, e);
            }
        }
        
        internal void RaiseOntiltDown(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_tiltDownEvent != null)) {
                this.__KeyBdInterfaceControl_tiltDownEvent(sender, e);
            }
        }
        
        internal void RaiseOntiltUp(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_tiltUpEvent != null)) {
                this.__KeyBdInterfaceControl_tiltUpEvent(sender, e);
            }
        }
        
        internal void RaiseOnpanRight(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_panRightEvent != null)) {
                this.__KeyBdInterfaceControl_panRightEvent(sender, e);
            }
        }
        
        internal void RaiseOnZOOMOUT(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_zOOMOUTEvent != null)) {
                this.__KeyBdInterfaceControl_zOOMOUTEvent(sender, e);
            }
        }
        
        internal void RaiseOnZOOMIN(object sender, System.EventArgs e) {
            if ((this.__KeyBdInterfaceControl_zOOMINEvent != null)) {
                this.__KeyBdInterfaceControl_zOOMINEvent(sender, e);
            }
        }
        
        internal void RaiseOncameraSelected(object sender, __KeyBdInterfaceControl_cameraSelectedEvent e) {
            if ((this.__KeyBdInterfaceControl_cameraSelectedEvent != null)) {
                this.__KeyBdInterfaceControl_cameraSelectedEvent(sender, e);
            }
        }
        
        internal void RaiseOnslotSelected(object sender, __KeyBdInterfaceControl_slotSelectedEvent e) {
            if ((this.__KeyBdInterfaceControl_slotSelectedEvent != null)) {
                this.__KeyBdInterfaceControl_slotSelectedEvent(sender, e);
            }
        }
        
        internal void RaiseOnmonitorSelected(object sender, __KeyBdInterfaceControl_monitorSelectedEvent e) {
            if ((this.__KeyBdInterfaceControl_monitorSelectedEvent != null)) {
                this.__KeyBdInterfaceControl_monitorSelectedEvent(sender, e);
            }
        }
        
        /// <summary>
        /// An exception thrown by one dataReceived handler stops the handlers after it and
        /// propagates to whoever called this method.
        /// </summary>
        internal void RaiseOndataReceived(object sender, __KeyBdInterfaceControl_dataReceivedEvent e) {
            if ((this.__KeyBdInterfaceControl_dataReceivedEvent != null)) {
                this.__KeyBdInterfaceControl_dataReceivedEvent(sender, e);
            }
        }
    }

    /// <summary>
    /// Argument holder for pelcoAlarmAcknowledged. Its fields are public and mutable, and one
    /// instance is shared by all handlers of a raise, so a change made by one handler is seen by
    /// the handlers that follow it.
    /// </summary>
    public class __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent {
        
        public short alarmId;
        
        public short interfaceTo;
        
        public __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent(short alarmId, short interfaceTo) {
            this.alarmId = alarmId;
            this.interfaceTo = interfaceTo;
        }
    }
    
    /// <summary>
    /// Same two fields as the acknowledged class but a distinct type, bound to
    /// pelcoAlarmTriggeredEventHandler.
    /// </summary>
    public class __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent {
        
        public short alarmId;
        
        public short interfaceTo;
        
        public __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent(short alarmId, short interfaceTo) {
            this.alarmId = alarmId;
            this.interfaceTo = interfaceTo;
        }
    }
    
    /// <summary>
    /// Carries only salvoId for salvoSelected.
    /// </summary>
    public class __KeyBdInterfaceControl_salvoSelectedEvent {
        
        public short salvoId;
        
        public __KeyBdInterfaceControl_salvoSelectedEvent(short salvoId) {
            this.salvoId = salvoId;
        }
    }
    
    /// <summary>
    /// Arguments for cameraSelected. cameraId is the only string field, and the constructor does no
    /// checks, so it holds null if the raiser passes null.
    /// </summary>
    public class __KeyBdInterfaceControl_cameraSelectedEvent {
        
        public short monitorNo;
        
        public short camSlot;
        
        public string cameraId;
        
        public short interfaceTo;
        
        public __KeyBdInterfaceControl_cameraSelectedEvent(short monitorNo, short camSlot, string cameraId, short interfaceTo) {
            this.monitorNo = monitorNo;
            this.camSlot = camSlot;
            this.cameraId = cameraId;
            this.interfaceTo = interfaceTo;
        }
    }
    
    /// <summary>
    /// Arguments for slotSelected: camSlot plus interfaceTo, stored as given.
    /// </summary>
    public class __KeyBdInterfaceControl_slotSelectedEvent {
        
        public short camSlot;
        
        public short interfaceTo;
        
        public __KeyBdInterfaceControl_slotSelectedEvent(short camSlot, short interfaceTo) {
            this.camSlot = camSlot;
            this.interfaceTo = interfaceTo;
        }
    }
    
    /// <summary>
    /// Arguments for monitorSelected: monitorNo plus interfaceTo, stored as given.
    /// </summary>
    public class __KeyBdInterfaceControl_monitorSelectedEvent {
        
        public short monitorNo;
        
        public short interfaceTo;
        
        public __KeyBdInterfaceControl_monitorSelectedEvent(short monitorNo, short interfaceTo) {
            this.monitorNo = monitorNo;
            this.interfaceTo = interfaceTo;
        }
    }
    
    /// <summary>
    /// Carries the single dataStr string for dataReceived, stored as given, null included.
    /// </summary>
    public class __KeyBdInterfaceControl_dataReceivedEvent {
        
        public string dataStr;
        
        public __KeyBdInterfaceControl_dataReceivedEvent(string dataStr) {
            this.dataStr = dataStr;
        }
    }
    
    /// <summary>
    /// Signatures for the events that carry data. Each pairs the sender with its own argument
    /// class, and those classes do not derive from EventArgs.
    /// </summary>
    public delegate void __KeyBdInterfaceControl_cameraSelectedEventHandler(object sender, __KeyBdInterfaceControl_cameraSelectedEvent e);
    
    public delegate void __KeyBdInterfaceControl_dataReceivedEventHandler(object sender, __KeyBdInterfaceControl_dataReceivedEvent e);
    
    public delegate void __KeyBdInterfaceControl_monitorSelectedEventHandler(object sender, __KeyBdInterfaceControl_monitorSelectedEvent e);
    
    public delegate void __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler(object sender, __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent e);
    
    public delegate void __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler(object sender, __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent e);
    
    public delegate void __KeyBdInterfaceControl_slotSelectedEventHandler(object sender, __KeyBdInterfaceControl_slotSelectedEvent e);
    
    public delegate void __KeyBdInterfaceControl_salvoSelectedEventHandler(object sender, __KeyBdInterfaceControl_salvoSelectedEvent e);
}
