namespace AxKeyBdInterface {
    using System;
    
    
    /// <summary>
    ///Support class for events raised by the 'KeyBdInterface.KeyBdInterfaceControl.1' ActiveX control.
    ///</summary>
    public class AxKeyBdInterfaceControlEventMulticaster : KeyBdInterface.__KeyBdInterfaceControl {
        
        /// <summary>
        /// Every event is forwarded through this host, which is also passed as the sender.
        /// </summary>
        private AxKeyBdInterfaceControl parent;
        
        /// <summary>
        ///Constructor.
        ///</summary>
        /// <param name="parent">
        ///The class that hosted the events is triggering the delegates.
        ///</param>
        public AxKeyBdInterfaceControlEventMulticaster(AxKeyBdInterfaceControl parent) {
            // A null parent is not rejected here. It fails with a NullReferenceException only when
            // the first event is forwarded.
            this.parent = parent;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'pelcoAlarmAcknowledged' event being fired by the ActiveX control.
        ///</summary>
        public virtual void pelcoAlarmAcknowledged(ref short alarmId, ref short interfaceTo) {
            // Handlers read and edit this one arguments object, not the ref parameters themselves.
            __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent e = new __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEvent(alarmId, interfaceTo);
            parent.RaiseOnpelcoAlarmAcknowledged(parent, e);
            // The fields are copied back only after the handlers run. This is how their edits
            // reach the control through the ref parameters. Copying before the raise would send
            // back the original values.
            alarmId = e.alarmId;
            interfaceTo = e.interfaceTo;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'pelcoAlarmTriggered' event being fired by the ActiveX control.
        ///</summary>
        public virtual void pelcoAlarmTriggered(ref short alarmId, ref short interfaceTo) {
            __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent e = new __KeyBdInterfaceControl_pelcoAlarmTriggeredEvent(alarmId, interfaceTo);
            parent.RaiseOnpelcoAlarmTriggered(parent, e);
            alarmId = e.alarmId;
            interfaceTo = e.interfaceTo;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'salvoSelected' event being fired by the ActiveX control.
        ///</summary>
        public virtual void salvoSelected(ref short salvoId) {
            __KeyBdInterfaceControl_salvoSelectedEvent e = new __KeyBdInterfaceControl_salvoSelectedEvent(salvoId);
            parent.RaiseOnsalvoSelected(parent, e);
            // salvoId follows the same rule: the value the handlers leave is the one the control
            // gets.
            salvoId = e.salvoId;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'panLeft' event being fired by the ActiveX control.
        ///</summary>
        public virtual void panLeft() {
            // Pan, tilt and zoom events carry no values, so nothing is written back to the
            // control.
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnpanLeft(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'tiltDown' event being fired by the ActiveX control.
        ///</summary>
        public virtual void tiltDown() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOntiltDown(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'tiltUp' event being fired by the ActiveX control.
        ///</summary>
        public virtual void tiltUp() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOntiltUp(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'panRight' event being fired by the ActiveX control.
        ///</summary>
        public virtual void panRight() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnpanRight(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'ZOOMOUT' event being fired by the ActiveX control.
        ///</summary>
        public virtual void ZOOMOUT() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnZOOMOUT(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'ZOOMIN' event being fired by the ActiveX control.
        ///</summary>
        public virtual void ZOOMIN() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnZOOMIN(parent, e);
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'cameraSelected' event being fired by the ActiveX control.
        ///</summary>
        public virtual void cameraSelected(ref short monitorNo, ref short camSlot, ref string cameraId, ref short interfaceTo) {
            __KeyBdInterfaceControl_cameraSelectedEvent e = new __KeyBdInterfaceControl_cameraSelectedEvent(monitorNo, camSlot, cameraId, interfaceTo);
            parent.RaiseOncameraSelected(parent, e);
            // All four values are written back, so a handler can change the monitor, slot, camera
            // id or interface the control goes on with. A cameraId a handler sets to null is
            // passed back as null.
            monitorNo = e.monitorNo;
            camSlot = e.camSlot;
            cameraId = e.cameraId;
            interfaceTo = e.interfaceTo;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'slotSelected' event being fired by the ActiveX control.
        ///</summary>
        public virtual void slotSelected(ref short camSlot, ref short interfaceTo) {
            __KeyBdInterfaceControl_slotSelectedEvent e = new __KeyBdInterfaceControl_slotSelectedEvent(camSlot, interfaceTo);
            parent.RaiseOnslotSelected(parent, e);
            camSlot = e.camSlot;
            interfaceTo = e.interfaceTo;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'monitorSelected' event being fired by the ActiveX control.
        ///</summary>
        public virtual void monitorSelected(ref short monitorNo, ref short interfaceTo) {
            __KeyBdInterfaceControl_monitorSelectedEvent e = new __KeyBdInterfaceControl_monitorSelectedEvent(monitorNo, interfaceTo);
            parent.RaiseOnmonitorSelected(parent, e);
            monitorNo = e.monitorNo;
            interfaceTo = e.interfaceTo;
        }
        
        /// <summary>
        ///The .NET event raised as a result of the 'dataReceived' event being fired by the ActiveX control.
        ///</summary>
        public virtual void dataReceived(ref string dataStr) {
            __KeyBdInterfaceControl_dataReceivedEvent e = new __KeyBdInterfaceControl_dataReceivedEvent(dataStr);
            parent.RaiseOndataReceived(parent, e);
            // The control gets whatever string the handlers leave in dataStr, so a handler can
            // replace the raw data before the control sees it again.
            dataStr = e.dataStr;
        }
    }
}
