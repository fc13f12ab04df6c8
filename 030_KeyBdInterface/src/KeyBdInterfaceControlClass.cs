/*
 * Exposes a COM control to managed code, so that creating an instance creates the COM object
 * registered under the class GUID. Every method is an extern call that the runtime forwards to
 * that object through the members of _KeyBdInterfaceControl. Serial-port settings, command
 * strings, server details and zoom or stop requests go in as arguments. Keyboard activity comes
 * back as thirteen events, and their delegate types mirror the methods of the
 * __KeyBdInterfaceControl source interface. The class has no fields, so nothing is kept on the
 * managed side between calls.
 */
namespace KeyBdInterface {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport with this GUID means constructing the class asks COM for the object registered
    /// under it, and creation throws if the control is not registered on the machine.
    /// ClassInterfaceType.None adds no generated class interface, and FControl marks the type as a
    /// control. ComSourceInterfaces names the outgoing event interface, with the name ended by two
    /// null characters as that attribute's list format requires.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("F18AA033-5F24-484C-BE9B-5B2864870B80")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FControl)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("KeyBdInterface.__KeyBdInterfaceControl\0\0")]
    public class KeyBdInterfaceControlClass : _KeyBdInterfaceControl, KeyBdInterfaceControl, __KeyBdInterfaceControl_Event {
        
        /// <summary>
        /// Explicitly implements the interface's first member so that the class satisfies
        /// _KeyBdInterfaceControl. It fills the vtable slot ahead of interpretADTTCommands and is
        /// not reachable as a public method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap7_1();
        
        /// <summary>
        /// The input is marshaled as a BSTR in one direction only. The caller's string is therefore
        /// not updated afterwards, unlike the ref methods that follow.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern void interpretADTTCommands([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string psInput);
        
        /// <summary>
        /// With ref and [In, Out], the string goes to the control as a BSTR. Whatever the control
        /// leaves in the argument is copied back into the caller's variable after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        public virtual extern void interpretTXVZCommands([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psInput);
        
        /// <summary>
        /// Uses the same in/out string passing as interpretTXVZCommands, under the next DispId in
        /// the sequence.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        public virtual extern void interpretPELCOCommands([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psInput);
        
        /// <summary>
        /// Both strings travel in and out. A caller passing its own variables must expect them to
        /// hold the control's values after the call returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern void showError([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string strFun, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string strErr);
        
        /// <summary>
        /// Every argument is passed by reference in both directions, so the caller's variables may
        /// change. Each numeric setting is a 16-bit short that holds at most 32767, so a
        /// baudRateBPS of 38400 or above cannot be expressed here. The parity and flowControl
        /// settings go as BSTRs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern void initialize_KeyBdController([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short portNo, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short piInterfaceTo, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short baudRateBPS, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string parity, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short dataBits, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short stopBit, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string flowControl);
        
        /// <summary>
        /// Another explicit slot member, lying between initialize_KeyBdController and
        /// zoomIn_Selected. It keeps DispId 1610809351 and the members after it on the right vtable
        /// entries.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap9_1();
        
        /// <summary>
        /// Takes and returns nothing. No PreserveSig is set, so a failing HRESULT from the control
        /// surfaces as an exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        public virtual extern void zoomIn_Selected();
        
        /// <summary>
        /// Behaves like zoomIn_Selected, under the next DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        public virtual extern void zoomOut_Selected();
        
        /// <summary>
        /// The result is a VARIANT converted to object, so callers must check its runtime type. An
        /// empty VARIANT arrives as null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object stopAxisMove();
        
        /// <summary>
        /// The URL goes in and out as a BSTR, and the VARIANT result is unwrapped into an object
        /// the same way as for stopAxisMove.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object makeHttpRequest([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psUrl);
        
        /// <summary>
        /// This member and the four gaps after it fill five consecutive slots, DispIds 1610809355
        /// through 1610809359. This keeps setZerverInfo at DispId 1610809360 and at its vtable
        /// position.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap10_1();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap11_1();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap12_1();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap13_1();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        extern void _KeyBdInterfaceControl._VtblGap14_1();
        
        /// <summary>
        /// Takes the server address, camera index and credentials by reference. The pbPTZ and
        /// pbIsAxis parameters carry Optional with a default of false, so callers using
        /// optional-argument syntax may omit them and false is sent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809360)]
        public virtual extern void setZerverInfo([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psZerverIP, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short piCamIndex, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psUsername, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string psPassword, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(false)] ref bool pbPTZ, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(false)] ref bool pbIsAxis);
        
        /// <summary>
        /// Takes no arguments and returns no result, so nothing reports whether there was anything
        /// to clear.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809361)]
        public virtual extern void clearZerverInfo();
        
        /// <summary>
        /// Takes no arguments. A failing HRESULT from the control is raised as an exception rather
        /// than returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809362)]
        public virtual extern void disconnectKeyBoard();
        
        /// <summary>
        /// By default a bool on a COM interface method is marshaled as a VARIANT_BOOL, so any
        /// nonzero value from the control becomes true and zero becomes false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809363)]
        public virtual extern bool isCOMPortPresent();
        
        /// <summary>
        /// Uses the same VARIANT_BOOL marshaling as isCOMPortPresent and is a separate query from
        /// it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809364)]
        public virtual extern bool isCOMPortUsed();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809365)]
        public virtual extern void stopAllPTZTimers();
        
        /// <summary>
        /// Corresponds to DispId 1 of __KeyBdInterfaceControl. The handler receives the data string
        /// by reference, so a value it assigns is written back to the argument.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_dataReceivedEventHandler dataReceived;
        
        /// <summary>
        /// Corresponds to DispId 2, where the monitor number and an InterfaceTo value arrive as
        /// shorts by reference.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_monitorSelectedEventHandler monitorSelected;
        
        /// <summary>
        /// Corresponds to DispId 3, which has the same two-short shape as monitorSelected but
        /// carries a camera slot.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_slotSelectedEventHandler slotSelected;
        
        /// <summary>
        /// Corresponds to DispId 4, which carries the most arguments: monitor, slot, a camera ID
        /// string and InterfaceTo, all by reference.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_cameraSelectedEventHandler cameraSelected;
        
        /// <summary>
        /// The events for DispIds 5 through 10, from ZOOMIN to panLeft, carry no arguments. A
        /// handler learns only that the event fired.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_ZOOMINEventHandler ZOOMIN;
        
        public virtual extern event __KeyBdInterfaceControl_ZOOMOUTEventHandler ZOOMOUT;
        
        public virtual extern event __KeyBdInterfaceControl_panRightEventHandler panRight;
        
        public virtual extern event __KeyBdInterfaceControl_tiltUpEventHandler tiltUp;
        
        public virtual extern event __KeyBdInterfaceControl_tiltDownEventHandler tiltDown;
        
        public virtual extern event __KeyBdInterfaceControl_panLeftEventHandler panLeft;
        
        /// <summary>
        /// Corresponds to DispId 11, which passes a single salvo ID short by reference.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_salvoSelectedEventHandler salvoSelected;
        
        /// <summary>
        /// DispIds 12 and 13 share one shape, an alarm ID followed by InterfaceTo. Handlers for the
        /// two events therefore have matching signatures.
        /// </summary>
        public virtual extern event __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler pelcoAlarmTriggered;
        
        public virtual extern event __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler pelcoAlarmAcknowledged;
    }
}
