/*
 * Hosts a COM ActiveX discovery control in Windows Forms through AxHost, exposing its two status
 * flags and five methods as forwarding members and re-raising its three events as .NET events.
 * AxHost calls AttachInterfaces to put the control's _Discovery_Ctrl interface into ocx.
 * CreateSink then connects an event multicaster to the control's __Discovery_Ctrl event interface,
 * and DetachSink disconnects it. Every forwarding member checks ocx first and throws
 * InvalidActiveXStateException while it is null. The args class and delegate at the end define the
 * payload and signature of NewZerverDiscovered.
 */
namespace AxzvDisc
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// This CLSID matches the string passed to the base constructor, and DefaultEvent makes
    /// RemoteDiscoveryDone the event the designer wires by default.
    /// </summary>
    [ClsidAttribute("{d129033d-708a-4287-b6a7-6c89755ea962}")]
    [DesignTimeVisible(true)]
    [DefaultEvent("RemoteDiscoveryDone")]
    public class AxDiscovery_Ctrl : AxHost
    {
        
        /// <summary>
        /// The interface pointer to the live control, set only by AttachInterfaces; it stays null
        /// until then, or if that cast fails, and every member below then throws.
        /// </summary>
        private cylaZa._Discovery_Ctrl ocx;

        /// <summary>
        /// The sink handed to the control's connection point, held for as long as the connection is
        /// live.
        /// </summary>
        private AxDiscovery_CtrlEventMulticaster eventMulticaster;

        /// <summary>
        /// Links the control's event source to eventMulticaster; DetachSink calls Disconnect on it.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// AxHost uses this CLSID string to create the ActiveX object, so it has to stay equal to
        /// the ClsidAttribute above.
        /// </summary>
        public AxDiscovery_Ctrl() : 
                base("d129033d-708a-4287-b6a7-6c89755ea962")
        {
        }
        
        /// <summary>
        /// Hidden keeps the designer from writing this value into form code, since reading it needs
        /// a live control and throws otherwise.
        /// </summary>
        [DispId(1073938433)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool LOCAL_DISCOVERY_DONE
        {
            get
            {
                // Reading before AttachInterfaces has set ocx throws instead of returning false.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LOCAL_DISCOVERY_DONE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LOCAL_DISCOVERY_DONE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("LOCAL_DISCOVERY_DONE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.LOCAL_DISCOVERY_DONE = value;
            }
        }
        
        [DispId(1073938434)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool REMOTE_DISCOVERY_DONE
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("REMOTE_DISCOVERY_DONE", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.REMOTE_DISCOVERY_DONE;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("REMOTE_DISCOVERY_DONE", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.REMOTE_DISCOVERY_DONE = value;
            }
        }

        /// <summary>
        /// The backing delegate for the event below; it is null while no handler is attached.
        /// </summary>
        private EventHandler RemoteDiscoveryDoneEvent;
        public event EventHandler RemoteDiscoveryDone
        {
            // Synchronized locks on this instance, so concurrent add and remove calls cannot lose
            // a handler between reading and writing the field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                RemoteDiscoveryDoneEvent = ((EventHandler)(System.Delegate.Combine(RemoteDiscoveryDoneEvent, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Removing a handler that is not in the list leaves it unchanged, and removing the
                // last one sets the field back to null.
                RemoteDiscoveryDoneEvent = ((EventHandler)(System.Delegate.Remove(RemoteDiscoveryDoneEvent, value)));
            }
        }

        private EventHandler LocalDiscoveryDoneEvent;
        public event EventHandler LocalDiscoveryDone
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                LocalDiscoveryDoneEvent = ((EventHandler)(System.Delegate.Combine(LocalDiscoveryDoneEvent, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                LocalDiscoveryDoneEvent = ((EventHandler)(System.Delegate.Remove(LocalDiscoveryDoneEvent, value)));
            }
        }

        private __Discovery_Ctrl_NewZerverDiscoveredEventHandler NewZerverDiscoveredEvent;
        public event __Discovery_Ctrl_NewZerverDiscoveredEventHandler NewZerverDiscovered
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                NewZerverDiscoveredEvent = ((__Discovery_Ctrl_NewZerverDiscoveredEventHandler)(System.Delegate.Combine(NewZerverDiscoveredEvent, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                NewZerverDiscoveredEvent = ((__Discovery_Ctrl_NewZerverDiscoveredEventHandler)(System.Delegate.Remove(NewZerverDiscoveredEvent, value)));
            }
        }
        
        /// <summary>
        /// Returns the control's string for the current Zerver unchanged.
        /// </summary>
        public virtual string getCurrentZerverDetails()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("getCurrentZerverDetails", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue;
            returnValue = this.ocx.getCurrentZerverDetails();
            return returnValue;
        }
        
        /// <summary>
        /// The returned object is whatever the control hands back, and nothing here interprets it.
        /// </summary>
        public virtual object stopLocalDiscovery()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("stopLocalDiscovery", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object returnValue;
            returnValue = this.ocx.stopLocalDiscovery();
            return returnValue;
        }
        
        public virtual object stopRemoteDiscovery()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("stopRemoteDiscovery", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object returnValue;
            returnValue = this.ocx.stopRemoteDiscovery();
            return returnValue;
        }
        
        /// <summary>
        /// Both arguments pass straight through; timeOut is a 16-bit short, so values above 32767
        /// cannot be expressed.
        /// </summary>
        public virtual object discoverLocalZervers(string fileName, short timeOut)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("discoverLocalZervers", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object returnValue;
            returnValue = this.ocx.discoverLocalZervers(fileName, timeOut);
            return returnValue;
        }
        
        /// <summary>
        /// discoveryMode is passed unchecked, and its meaning is up to the control.
        /// </summary>
        public virtual object discoverRemoteZervers(string fileName, string iPAddr, short discoveryMode)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("discoverRemoteZervers", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object returnValue;
            returnValue = this.ocx.discoverRemoteZervers(fileName, iPAddr, discoveryMode);
            return returnValue;
        }
        
        protected override void CreateSink()
        {
            // Create a new instance of our event multicaster class:
            // It ensures all source events are wired to the correct delegate.
            try
            {
                this.eventMulticaster = new AxDiscovery_CtrlEventMulticaster(this);
                // Connecting needs ocx, so this relies on AttachInterfaces having run first; if
                // either step throws, the exception is dropped and no control events reach the
                // .NET handlers.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(cylaZa.__Discovery_Ctrl));
            }
            catch (System.Exception)
            {
            }
        }
        
        protected override void DetachSink()
        {
            try
            {
                // If CreateSink never made a cookie, this call throws and the catch ends the
                // method with nothing disconnected.
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }
        
        protected override void AttachInterfaces()
        {
            try
            {
                // If the object GetOcx returns lacks the _Discovery_Ctrl interface, the cast
                // throws and ocx stays null.
                this.ocx = ((cylaZa._Discovery_Ctrl)(this.GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Invokes each attached handler in order with the given sender and args, and does nothing
        /// when none are attached.
        /// </summary>
        internal void RaiseOnRemoteDiscoveryDone(object sender, System.EventArgs e)
        {
            if (RemoteDiscoveryDoneEvent != null) 
            {
                RemoteDiscoveryDoneEvent(sender, e);
            }
        }

        internal void RaiseOnLocalDiscoveryDone(object sender, System.EventArgs e)
        {
            if (LocalDiscoveryDoneEvent != null) 
            {
                LocalDiscoveryDoneEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes the args object on unchanged, so every handler receives the same instance.
        /// </summary>
        internal void RaiseOnNewZerverDiscovered(object sender, __Discovery_Ctrl_NewZerverDiscoveredEvent e)
        {
            if (NewZerverDiscoveredEvent != null) 
            {
                NewZerverDiscoveredEvent(sender, e);
            }
        }
    }
    
    /// <summary>
    /// The args for NewZerverDiscovered, carrying one string from the control; it does not derive
    /// from EventArgs.
    /// </summary>
    public class __Discovery_Ctrl_NewZerverDiscoveredEvent
    {
        
        /// <summary>
        /// This field is public and writable, so a handler that changes it alters what later
        /// handlers in the same invocation see.
        /// </summary>
        public string zerverDetails;

        public __Discovery_Ctrl_NewZerverDiscoveredEvent(string zerverDetails)
        {
            this.zerverDetails = zerverDetails;
        }
    }
    
    /// <summary>
    /// The handler signature for NewZerverDiscovered, which takes the details class above instead
    /// of an EventArgs.
    /// </summary>
    public delegate void __Discovery_Ctrl_NewZerverDiscoveredEventHandler(object sender, __Discovery_Ctrl_NewZerverDiscoveredEvent e);
}
