/*
 * Receives callbacks through the __KeyBdInterfaceControl interface and relays each one to the
 * delegate stored in a matching public field. Every interface method checks its own field and, if
 * a handler is assigned, invokes it with the same arguments; if none is assigned, the call returns
 * without doing anything. All fields start null, so nothing is relayed until outside code assigns
 * them. Arguments stay by reference the whole way, so values a handler changes become visible to
 * the caller of the interface method.
 */
namespace KeyBdInterface
{
    /// <summary>
    /// With ClassInterfaceType.None no class interface is exposed to COM, so COM sees this object
    /// only through the interfaces it implements, here __KeyBdInterfaceControl.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __KeyBdInterfaceControl_SinkHelper : KeyBdInterface.__KeyBdInterfaceControl
    {
        /// <summary>
        /// There is one public handler slot per interface method, and a null slot means that
        /// callback is ignored. Outside code sets these fields directly, because the class has no
        /// add or remove methods.
        /// </summary>
        public KeyBdInterface.__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler m_pelcoAlarmAcknowledgedDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler m_pelcoAlarmTriggeredDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_salvoSelectedEventHandler m_salvoSelectedDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_panLeftEventHandler m_panLeftDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_tiltDownEventHandler m_tiltDownDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_tiltUpEventHandler m_tiltUpDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_panRightEventHandler m_panRightDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_ZOOMOUTEventHandler m_ZOOMOUTDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_ZOOMINEventHandler m_ZOOMINDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_cameraSelectedEventHandler m_cameraSelectedDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_slotSelectedEventHandler m_slotSelectedDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_monitorSelectedEventHandler m_monitorSelectedDelegate = null;
        public KeyBdInterface.__KeyBdInterfaceControl_dataReceivedEventHandler m_dataReceivedDelegate = null;
        /// <summary>
        /// The constructor sets this integer to zero, and nothing in this class reads or changes it
        /// afterwards.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Both shorts are passed by reference, so changes a handler makes flow back to whoever
        /// raised the callback.
        /// </summary>
        public void pelcoAlarmAcknowledged(ref short a, ref short b)
        {
            // When no handler is assigned, the callback is dropped and the method returns normally
            // rather than failing.
            if ((this.m_pelcoAlarmAcknowledgedDelegate != null))
            {
                this.m_pelcoAlarmAcknowledgedDelegate(ref a, ref b);
            }
        }
        public void pelcoAlarmTriggered(ref short a, ref short b)
        {
            if ((this.m_pelcoAlarmTriggeredDelegate != null))
            {
                this.m_pelcoAlarmTriggeredDelegate(ref a, ref b);
            }
        }
        public void salvoSelected(ref short a)
        {
            if ((this.m_salvoSelectedDelegate != null))
            {
                this.m_salvoSelectedDelegate(ref a);
            }
        }
        /// <summary>
        /// The pan, tilt and zoom callbacks carry no data, so the only thing that decides the
        /// outcome is whether a handler is assigned.
        /// </summary>
        public void panLeft()
        {
            if ((this.m_panLeftDelegate != null))
            {
                this.m_panLeftDelegate();
            }
        }
        public void tiltDown()
        {
            if ((this.m_tiltDownDelegate != null))
            {
                this.m_tiltDownDelegate();
            }
        }
        public void tiltUp()
        {
            if ((this.m_tiltUpDelegate != null))
            {
                this.m_tiltUpDelegate();
            }
        }
        public void panRight()
        {
            if ((this.m_panRightDelegate != null))
            {
                this.m_panRightDelegate();
            }
        }
        public void ZOOMOUT()
        {
            if ((this.m_ZOOMOUTDelegate != null))
            {
                this.m_ZOOMOUTDelegate();
            }
        }
        public void ZOOMIN()
        {
            if ((this.m_ZOOMINDelegate != null))
            {
                this.m_ZOOMINDelegate();
            }
        }
        /// <summary>
        /// The string argument is also by reference, so a handler may replace it and the caller
        /// then sees the new string.
        /// </summary>
        public void cameraSelected(ref short a, ref short b, ref string c, ref short d)
        {
            if ((this.m_cameraSelectedDelegate != null))
            {
                this.m_cameraSelectedDelegate(ref a, ref b, ref c, ref d);
            }
        }
        public void slotSelected(ref short a, ref short b)
        {
            if ((this.m_slotSelectedDelegate != null))
            {
                this.m_slotSelectedDelegate(ref a, ref b);
            }
        }
        public void monitorSelected(ref short a, ref short b)
        {
            if ((this.m_monitorSelectedDelegate != null))
            {
                this.m_monitorSelectedDelegate(ref a, ref b);
            }
        }
        /// <summary>
        /// This is the only callback whose sole argument is a string, and it is passed through by
        /// reference like the others.
        /// </summary>
        public void dataReceived(ref string a)
        {
            if ((this.m_dataReceivedDelegate != null))
            {
                this.m_dataReceivedDelegate(ref a);
            }
        }
        /// <summary>
        /// Being internal, the constructor can only be called inside this assembly. It resets every
        /// handler slot to null and the integer to zero, repeating the field initialisers.
        /// </summary>
        internal __KeyBdInterfaceControl_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_pelcoAlarmAcknowledgedDelegate = null;
            this.m_pelcoAlarmTriggeredDelegate = null;
            this.m_salvoSelectedDelegate = null;
            this.m_panLeftDelegate = null;
            this.m_tiltDownDelegate = null;
            this.m_tiltUpDelegate = null;
            this.m_panRightDelegate = null;
            this.m_ZOOMOUTDelegate = null;
            this.m_ZOOMINDelegate = null;
            this.m_cameraSelectedDelegate = null;
            this.m_slotSelectedDelegate = null;
            this.m_monitorSelectedDelegate = null;
            this.m_dataReceivedDelegate = null;
        }
    }
}
