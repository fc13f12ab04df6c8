namespace AxzvDisc
{
    using ClassInterfaceAttribute = global::System.Runtime.InteropServices.ClassInterfaceAttribute;
    using ClassInterfaceType = global::System.Runtime.InteropServices.ClassInterfaceType;

    /// <summary>
    /// Multicaster für das<see cref="AxDiscovery_Ctrl"/>-ActiveX-Steuerelement.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxDiscovery_CtrlEventMulticaster:global::cylaZa.__Discovery_Ctrl
    {
        /// <summary>
        ///Übergeordnetes Element.
        /// </summary>
        private AxDiscovery_Ctrl parent;

        /// <summary>
        ///Initialisiert eine neue Instanz der <see cref="AxDiscovery_CtrlEventMulticaster"/>-Klasse.
        /// </summary>
        /// <param name="parent">Übergeordnetes<see cref="AxDiscovery_Ctrl"/>-Steuerelement, für das der Multicaster erstellt wird.</param>
        public AxDiscovery_CtrlEventMulticaster(AxDiscovery_Ctrl parent)
        {
            // Every event dereferences this, so a null parent makes each notification throw.
            this.parent = parent;
        }

        /// <summary>
        ///Activex-Ereignis<see cref="cylaZa.__Discovery_Ctrl.RemoteDiscoveryDone"/>.
        /// </summary>
        public virtual void RemoteDiscoveryDone()
        {
            global::System.EventArgs e = new global::System.EventArgs();
            // The wrapper control is passed as sender, so handlers see it rather than this
            // multicaster.
            parent.RaiseOnRemoteDiscoveryDone(parent, e);
        }

        /// <summary>
        ///Activex-Ereignis<see cref="cylaZa.__Discovery_Ctrl.LocalDiscoveryDone"/>.
        /// </summary>
        public virtual void LocalDiscoveryDone()
        {
            global::System.EventArgs e = new global::System.EventArgs();
            parent.RaiseOnLocalDiscoveryDone(parent, e);
        }

        /// <summary>
        ///Activex-Ereignis<see cref="cylaZa.__Discovery_Ctrl.NewZerverDiscovered"/>.
        /// </summary>
        public virtual void NewZerverDiscovered(ref string zerverDetails)
        {
            __Discovery_Ctrl_NewZerverDiscoveredEvent e = new __Discovery_Ctrl_NewZerverDiscoveredEvent(zerverDetails);
            parent.RaiseOnNewZerverDiscovered(parent, e);
            // Copying the field back through the ref parameter passes any change a handler made to
            // the server details back to the ActiveX control; without it, edits would stay in the
            // event object.
            zerverDetails = e.zerverDetails;
        }
    }
}
