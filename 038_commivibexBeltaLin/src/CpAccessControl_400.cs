/*
 * Wraps a UPnP access-control service object (_S) for a control point, turning each device action
 * into typed C# calls and each state variable into a string property. Every action can run
 * synchronously, where a positional UPnPArgument array is filled, sent through InvokeSync and read
 * back into out parameters, or asynchronously, where InvokeAsync later calls a per-action success
 * or error sink. Those sinks unpack a two-element tag array and either call the caller's own
 * delegate or fire that action's WeakEvent-backed result event. The constructor hooks OnModified
 * on two evented variables when the service declares them and relays each change to subscribers;
 * Dispose removes those hooks again. HasStateVariable_ and HasAction_ checks let callers test what
 * the service description offers before they use it.
 */
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    //
    // Desired Consumer API: The following events are raised by the device, and the client can register to be notified of these events
    //
    //   if (HasStateVariable_allDoorUnitAndReaderStates) CP.OnStateVariable_allDoorUnitAndReaderStates += new StateVariableModifiedHandler_allDoorUnitAndReaderStates(StateVariableModifiedSink_allDoorUnitAndReaderStates);
    //   if (HasStateVariable_alertevent) CP.OnStateVariable_alertevent += new StateVariableModifiedHandler_alertevent(StateVariableModifiedSink_alertevent);
    //
    // Desired Consumer API: The following actions may be invoked by the client.  For each Action, there are 4 different ways to invoke it: 
    // 1) Synchronously, which blocks the calling thread.  If the device fails to respond, the thread may hang forever.
    // Sync
    // 2) Asynchronously, via a function callback that raises an event upon completion
    // Async
    // 3) Asynchronously, via a caller specified delegate that is invoked upon completion
    // AsyncCustomCallback
    // 4) Asynchronously, via an event sink that raises an event upon completion
    // Event
    //
    //
    // Desired Consumer API: Sync
    // NOTE: if any parameter is declared 'out', pass in a value type of the appropriate type for that parameter
    //   public void Sync_closeAllDoorsSteady(string user,string password,string channelNumber,out string returnVal);
    //   public void Sync_closeDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,out string returnVal);
    //   public void Sync_getAllChannelInfo(string user,string password,out string returnVal,out string channels);
    //   public void Sync_getAllDoorUnitInfo(string user,string password,string channelNumber,out string returnVal,out string info0,out string info1,out string info2,out string info3,out string info4,out string info5,out string info6,out string info7);
    //   public void Sync_getAllReaderLastAccessInfo(string user,string password,string channelNumber,out string returnVal,out string info0,out string info1,out string info2,out string info3,out string info4,out string info5,out string info6,out string info7,out string info8,out string info9,out string info10,out string info11,out string info12,out string info13,out string info14,out string info15);
    //   public void Sync_getDeviceInfo(out string modelType,out string modelNumber,out string applicationVersion,out string applicationVersionNumber,out string serialNumber);
    //   public void Sync_getDoorUnitInfo(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string info);
    //   public void Sync_getDoorUnitState(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string state);
    //   public void Sync_getReaderInfo(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string info0,out string info1);
    //   public void Sync_getReaderLastAccessInfo(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string info0,out string info1);
    //   public void Sync_getReaderMode(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string mode0,out string mode1);
    //   public void Sync_getReaderState(string user,string password,string channelNumber,string doorUnitNumber,out string returnVal,out string state0,out string state1);
    //   public void Sync_openAllDoors(string user,string password,string channelNumber,out string returnVal);
    //   public void Sync_openAllDoorsSteady(string user,string password,string channelNumber,out string returnVal);
    //   public void Sync_openDoor(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,out string returnVal);
    //   public void Sync_openDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,out string returnVal);
    //   public void Sync_resetAllDoorsSteady(string user,string password,string channelNumber,out string returnVal);
    //   public void Sync_resetDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,out string returnVal);
    //
    // Desired Consumer API: Async, with function callback
    //   public void closeAllDoorsSteady(string user,string password,string channelNumber,object callbackData);
    //   public delegate void Delegate_OnResult_closeAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_closeAllDoorsSteady OnResult_closeAllDoorsSteady;
    //   public void closeDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData);
    //   public delegate void Delegate_OnResult_closeDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_closeDoorSteady OnResult_closeDoorSteady;
    //   public void getAllChannelInfo(string user,string password);
    //   public delegate void Delegate_OnResult_getAllChannelInfo(CpAccessControl sender, string user, string password, string returnVal, string channels, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getAllChannelInfo OnResult_getAllChannelInfo;
    //   public void getAllDoorUnitInfo(string user,string password,string channelNumber);
    //   public delegate void Delegate_OnResult_getAllDoorUnitInfo(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getAllDoorUnitInfo OnResult_getAllDoorUnitInfo;
    //   public void getAllReaderLastAccessInfo(string user,string password,string channelNumber);
    //   public delegate void Delegate_OnResult_getAllReaderLastAccessInfo(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, string info8, string info9, string info10, string info11, string info12, string info13, string info14, string info15, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getAllReaderLastAccessInfo OnResult_getAllReaderLastAccessInfo;
    //   public void getAllStates(string user,string password,string channelNumber);
    //   public delegate void Delegate_OnResult_getAllStates(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getAllStates OnResult_getAllStates;
    //   public void getDeviceInfo();
    //   public delegate void Delegate_OnResult_getDeviceInfo(CpAccessControl sender, string modelType, string modelNumber, string applicationVersion, string applicationVersionNumber, string serialNumber, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getDeviceInfo OnResult_getDeviceInfo;
    //   public void getDoorUnitInfo(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getDoorUnitInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getDoorUnitInfo OnResult_getDoorUnitInfo;
    //   public void getDoorUnitState(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getDoorUnitState(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string state, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getDoorUnitState OnResult_getDoorUnitState;
    //   public void getReaderInfo(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getReaderInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info0, string info1, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getReaderInfo OnResult_getReaderInfo;
    //   public void getReaderLastAccessInfo(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getReaderLastAccessInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info0, string info1, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getReaderLastAccessInfo OnResult_getReaderLastAccessInfo;
    //   public void getReaderMode(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getReaderMode(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string mode0, string mode1, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getReaderMode OnResult_getReaderMode;
    //   public void getReaderState(string user,string password,string channelNumber,string doorUnitNumber);
    //   public delegate void Delegate_OnResult_getReaderState(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string state0, string state1, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_getReaderState OnResult_getReaderState;
    //   public void openAllDoors(string user,string password,string channelNumber,object callbackData);
    //   public delegate void Delegate_OnResult_openAllDoors(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_openAllDoors OnResult_openAllDoors;
    //   public void openAllDoorsSteady(string user,string password,string channelNumber,object callbackData);
    //   public delegate void Delegate_OnResult_openAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_openAllDoorsSteady OnResult_openAllDoorsSteady;
    //   public void openDoor(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData);
    //   public delegate void Delegate_OnResult_openDoor(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_openDoor OnResult_openDoor;
    //   public void openDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData);
    //   public delegate void Delegate_OnResult_openDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_openDoorSteady OnResult_openDoorSteady;
    //   public void resetAllDoorsSteady(string user,string password,string channelNumber,object callbackData);
    //   public delegate void Delegate_OnResult_resetAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_resetAllDoorsSteady OnResult_resetAllDoorsSteady;
    //   public void resetDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData);
    //   public delegate void Delegate_OnResult_resetDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, UPnPInvokeException e, object _Tag);
    //   public event Delegate_OnResult_resetDoorSteady OnResult_resetDoorSteady;
    //
    public class CpAccessControl_400 : CpAccessControl
    {
        /// <summary>
        /// Service type string that ends in a colon, with no version number after it. It is public,
        /// static and not readonly, so its value is whatever was last assigned.
        /// </summary>
        public static string SERVICE_NAME = "urn:schemas-upnp-org:service:AccessControl:";
        /// <summary>
        /// One WeakEvent per evented state variable and per action result. The public event
        /// accessors below only Register and UnRegister handlers on these objects, and the sinks
        /// only call Fire on them. The field, the accessor and the sink that share a name therefore
        /// have to stay paired; wiring an accessor to the wrong field would deliver handlers an
        /// argument list of another shape.
        /// </summary>
        readonly Intel.Utilities.WeakEvent OnStateVariable_allDoorUnitAndReaderStates_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnStateVariable_alertevent_Event = new Intel.Utilities.WeakEvent();
        /// <summary>
        /// From here on there is one result WeakEvent per action. Each one is fired from that
        /// action's Sink_ or Error_Sink_ method, and only when the caller passed no per-call
        /// delegate.
        /// </summary>
        readonly Intel.Utilities.WeakEvent OnResult_closeAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_closeDoorSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getAllChannelInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getAllDoorUnitInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getAllReaderLastAccessInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getAllStates_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getDeviceInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getDoorUnitInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getDoorUnitState_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getReaderInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getReaderLastAccessInfo_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getReaderMode_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_getReaderState_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openAllDoors_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openDoor_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openDoorSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_resetAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_resetDoorSteady_Event = new Intel.Utilities.WeakEvent();

        /// <summary>
        /// _S is not declared in this class, so it comes from CpAccessControl by inheritance. Every
        /// accessor, presence check and invoke method below goes through it, so it has to be usable
        /// by the time this body runs.
        /// </summary>
        public CpAccessControl_400(Intel.UPNP.UPnPService s) : base(s)
        {
            // The subscription is guarded by the presence check because GetStateVariableObject
            // yields null for a variable the service does not declare, and applying += to a member
            // of a null reference throws NullReferenceException. Dispose repeats the same guard
            // when it unsubscribes.
            if (HasStateVariable_allDoorUnitAndReaderStates) _S.GetStateVariableObject("allDoorUnitAndReaderStates").OnModified += allDoorUnitAndReaderStates_ModifiedSink;
            // The C# side calls this variable alertevent, but the device name is "event", which is
            // a C# keyword. This string, the one in Dispose, the one in
            // HasStateVariable_alertevent and the one in the alertevent accessor all have to stay
            // identical, or the hook and the value read would refer to different variables.
            if (HasStateVariable_alertevent) _S.GetStateVariableObject("event").OnModified += alertevent_ModifiedSink;
        }

        // Desired Consumer API: State Variable Events
        /* this event is fired every time the device's state variable indicated in the event name changes. */
        // event for StateVariable 'allDoorUnitAndReaderStates'
        public delegate void StateVariableModifiedHandler_allDoorUnitAndReaderStates(CpAccessControl sender, string NewValue);
        /// <summary>
        /// Custom add and remove accessors forward handlers to the WeakEvent field instead of
        /// keeping a delegate field. That is why subscribing with += and unsubscribing with -= work
        /// as usual, while raising happens only through Fire in the change sink.
        /// </summary>
        public event StateVariableModifiedHandler_allDoorUnitAndReaderStates OnStateVariable_allDoorUnitAndReaderStates
        {
            add{ OnStateVariable_allDoorUnitAndReaderStates_Event.Register(value); }
            remove{ OnStateVariable_allDoorUnitAndReaderStates_Event.UnRegister(value); }
        }
        /// <summary>
        /// Ignores both the Var and NewValue arguments it receives. It reads the value again
        /// through the allDoorUnitAndReaderStates property, so subscribers get the string cast of
        /// whatever GetStateVariable holds at fire time. A value that is not a string would make
        /// that cast throw inside the sink.
        /// </summary>
        protected void allDoorUnitAndReaderStates_ModifiedSink(Intel.UPNP.UPnPStateVariable Var, object NewValue)
        {
            // Fire gets this instance as sender followed by the string, which matches the
            // StateVariableModifiedHandler_allDoorUnitAndReaderStates signature (sender,
            // NewValue). Adding a parameter to the delegate would need a matching argument here.
            OnStateVariable_allDoorUnitAndReaderStates_Event.Fire(this, allDoorUnitAndReaderStates);
        }
        // event for StateVariable 'alertevent'
        public delegate void StateVariableModifiedHandler_alertevent(CpAccessControl sender, string NewValue);
        /// <summary>
        /// Works like the allDoorUnitAndReaderStates event, but relays changes of the device
        /// variable "event". Handlers receive the value as a string through the alertevent
        /// property.
        /// </summary>
        public event StateVariableModifiedHandler_alertevent OnStateVariable_alertevent
        {
            add{ OnStateVariable_alertevent_Event.Register(value); }
            remove{ OnStateVariable_alertevent_Event.UnRegister(value); }
        }
        /// <summary>
        /// As in the other change sink, the argument values it receives are dropped and the current
        /// value is fetched again by name. Subscribers therefore see the value as it stands when
        /// Fire runs, read through the alertevent property.
        /// </summary>
        protected void alertevent_ModifiedSink(Intel.UPNP.UPnPStateVariable Var, object NewValue)
        {
            OnStateVariable_alertevent_Event.Fire(this, alertevent);
        }
        // Desired Consumer API: Async Action Invoke Method Result Events
        /* The following events are fired upon completion of the action; you must register a function callback to respond to the event
        if an exception occurred, the exception argument will not be null, so check it inside your event handler to see if the request failed */
        // event for MethodResponse to 'closeAllDoorsSteady'
        public delegate void Delegate_OnResult_closeAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Raised from both Sink_closeAllDoorsSteady and Error_Sink_closeAllDoorsSteady, and only
        /// for calls made without a per-call delegate. On success e is null and returnVal holds the
        /// reply's "return" argument. On failure e is set and returnVal is made by
        /// CreateObjectInstance instead of coming from the device.
        /// </summary>
        public event Delegate_OnResult_closeAllDoorsSteady OnResult_closeAllDoorsSteady
        {
            add{ OnResult_closeAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_closeAllDoorsSteady_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'closeDoorSteady'
        public delegate void Delegate_OnResult_closeDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Same pattern as closeAllDoorsSteady with two more echoed inputs, doorUnitNumber and
        /// doorNumber. The handler's string order follows the Args array order used by
        /// closeDoorSteady: user, password, channelNumber, doorUnitNumber, doorNumber, returnVal.
        /// </summary>
        public event Delegate_OnResult_closeDoorSteady OnResult_closeDoorSteady
        {
            add{ OnResult_closeDoorSteady_Event.Register(value); }
            remove{ OnResult_closeDoorSteady_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getAllChannelInfo'
        public delegate void Delegate_OnResult_getAllChannelInfo(CpAccessControl sender, string user, string password, string returnVal, string channels, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Carries no channelNumber, because getAllChannelInfo takes only user and password as
        /// inputs. Both returnVal and channels are outputs, so on an error both of them are made by
        /// CreateObjectInstance.
        /// </summary>
        public event Delegate_OnResult_getAllChannelInfo OnResult_getAllChannelInfo
        {
            add{ OnResult_getAllChannelInfo_Event.Register(value); }
            remove{ OnResult_getAllChannelInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getAllDoorUnitInfo'
        public delegate void Delegate_OnResult_getAllDoorUnitInfo(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Carries eight info strings, info0 to info7, which match Args indexes 4 to 11 of
        /// getAllDoorUnitInfo. With the three echoed inputs and returnVal, a handler receives
        /// twelve strings ahead of e and _Tag.
        /// </summary>
        public event Delegate_OnResult_getAllDoorUnitInfo OnResult_getAllDoorUnitInfo
        {
            add{ OnResult_getAllDoorUnitInfo_Event.Register(value); }
            remove{ OnResult_getAllDoorUnitInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getAllReaderLastAccessInfo'
        public delegate void Delegate_OnResult_getAllReaderLastAccessInfo(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, string info8, string info9, string info10, string info11, string info12, string info13, string info14, string info15, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// The widest result in this class: three echoed inputs, returnVal and sixteen info
        /// strings, twenty strings in all. The Sink_ and Error_Sink_ methods pass exactly twenty,
        /// so any change to the output count has to be made in the delegate, the Args array and
        /// both sinks together.
        /// </summary>
        public event Delegate_OnResult_getAllReaderLastAccessInfo OnResult_getAllReaderLastAccessInfo
        {
            add{ OnResult_getAllReaderLastAccessInfo_Event.Register(value); }
            remove{ OnResult_getAllReaderLastAccessInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getAllStates'
        public delegate void Delegate_OnResult_getAllStates(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, string info0, string info1, string info2, string info3, string info4, string info5, string info6, string info7, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_getAllStates OnResult_getAllStates
        {
            add{ OnResult_getAllStates_Event.Register(value); }
            remove{ OnResult_getAllStates_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getDeviceInfo'
        public delegate void Delegate_OnResult_getDeviceInfo(CpAccessControl sender, string modelType, string modelNumber, string applicationVersion, string applicationVersionNumber, string serialNumber, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Has no echoed inputs, because getDeviceInfo sends none. All five strings are outputs in
        /// the order modelType, modelNumber, applicationVersion, applicationVersionNumber,
        /// serialNumber, which is also Args index order 0 to 4.
        /// </summary>
        public event Delegate_OnResult_getDeviceInfo OnResult_getDeviceInfo
        {
            add{ OnResult_getDeviceInfo_Event.Register(value); }
            remove{ OnResult_getDeviceInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getDoorUnitInfo'
        public delegate void Delegate_OnResult_getDoorUnitInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Delivers a single info output after returnVal. getReaderInfo, by contrast, uses the same
        /// four inputs but returns info0 and info1.
        /// </summary>
        public event Delegate_OnResult_getDoorUnitInfo OnResult_getDoorUnitInfo
        {
            add{ OnResult_getDoorUnitInfo_Event.Register(value); }
            remove{ OnResult_getDoorUnitInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getDoorUnitState'
        public delegate void Delegate_OnResult_getDoorUnitState(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string state, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// The state parameter here is the reply argument "state" returned by getDoorUnitState. It
        /// is a separate value from the state property further down, which reads the service's
        /// stored variable of that name.
        /// </summary>
        public event Delegate_OnResult_getDoorUnitState OnResult_getDoorUnitState
        {
            add{ OnResult_getDoorUnitState_Event.Register(value); }
            remove{ OnResult_getDoorUnitState_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getReaderInfo'
        public delegate void Delegate_OnResult_getReaderInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info0, string info1, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_getReaderInfo OnResult_getReaderInfo
        {
            add{ OnResult_getReaderInfo_Event.Register(value); }
            remove{ OnResult_getReaderInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getReaderLastAccessInfo'
        public delegate void Delegate_OnResult_getReaderLastAccessInfo(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string info0, string info1, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_getReaderLastAccessInfo OnResult_getReaderLastAccessInfo
        {
            add{ OnResult_getReaderLastAccessInfo_Event.Register(value); }
            remove{ OnResult_getReaderLastAccessInfo_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getReaderMode'
        public delegate void Delegate_OnResult_getReaderMode(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string mode0, string mode1, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_getReaderMode OnResult_getReaderMode
        {
            add{ OnResult_getReaderMode_Event.Register(value); }
            remove{ OnResult_getReaderMode_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'getReaderState'
        public delegate void Delegate_OnResult_getReaderState(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string returnVal, string state0, string state1, Intel.UPNP.UPnPInvokeException e, object _Tag);
        /// <summary>
        /// Passes two strings, state0 and state1, at the positions where getReaderMode passes mode0
        /// and mode1. The two delegate types share that shape but are distinct types, so a handler
        /// for one cannot be registered on the other.
        /// </summary>
        public event Delegate_OnResult_getReaderState OnResult_getReaderState
        {
            add{ OnResult_getReaderState_Event.Register(value); }
            remove{ OnResult_getReaderState_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'openAllDoors'
        public delegate void Delegate_OnResult_openAllDoors(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openAllDoors OnResult_openAllDoors
        {
            add{ OnResult_openAllDoors_Event.Register(value); }
            remove{ OnResult_openAllDoors_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'openAllDoorsSteady'
        public delegate void Delegate_OnResult_openAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openAllDoorsSteady OnResult_openAllDoorsSteady
        {
            add{ OnResult_openAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_openAllDoorsSteady_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'openDoor'
        public delegate void Delegate_OnResult_openDoor(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openDoor OnResult_openDoor
        {
            add{ OnResult_openDoor_Event.Register(value); }
            remove{ OnResult_openDoor_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'openDoorSteady'
        public delegate void Delegate_OnResult_openDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openDoorSteady OnResult_openDoorSteady
        {
            add{ OnResult_openDoorSteady_Event.Register(value); }
            remove{ OnResult_openDoorSteady_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'resetAllDoorsSteady'
        public delegate void Delegate_OnResult_resetAllDoorsSteady(CpAccessControl sender, string user, string password, string channelNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_resetAllDoorsSteady OnResult_resetAllDoorsSteady
        {
            add{ OnResult_resetAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_resetAllDoorsSteady_Event.UnRegister(value); }
        }
        // event for MethodResponse to 'resetDoorSteady'
        public delegate void Delegate_OnResult_resetDoorSteady(CpAccessControl sender, string user, string password, string channelNumber, string doorUnitNumber, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_resetDoorSteady OnResult_resetDoorSteady
        {
            add{ OnResult_resetDoorSteady_Event.Register(value); }
            remove{ OnResult_resetDoorSteady_Event.UnRegister(value); }
        }

        public override void Dispose()
        {
            base.Dispose();
            // Uses the same presence check as the constructor, so a variable the service never
            // declared is skipped here too instead of throwing on a null object. The handler
            // removed is the same method group that was added, which is what lets -= find it.
            if (HasStateVariable_allDoorUnitAndReaderStates) _S.GetStateVariableObject("allDoorUnitAndReaderStates").OnModified -= allDoorUnitAndReaderStates_ModifiedSink;
            // Looks up "event" again rather than "alertevent", mirroring the constructor. If
            // either string changed alone, this removal would look at a different variable than
            // the one the constructor subscribed to.
            if (HasStateVariable_alertevent) _S.GetStateVariableObject("event").OnModified -= alertevent_ModifiedSink;
        }

        // Desired Consumer API: State Variable Accessors
        /* returns the current value of the indicated state variable held by the service */
        public string state
        {
                    get
                    {
                         // The cast to string passes a null value through unchanged but throws
                         // InvalidCastException if the stored value has another type. All the
                         // accessors in this block share that behaviour.
                         return (string)_S.GetStateVariable("state");
                    }
        }
        public string channels
        {
                    get
                    {
                         // Returns the stored "channels" variable. It is separate from the
                         // channels out value that Sync_getAllChannelInfo reads from its reply
                         // Args, and the two need not agree.
                         return (string)_S.GetStateVariable("channels");
                    }
        }
        public string modelNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("modelNumber");
                    }
        }
        public string time
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time");
                    }
        }
        public string returnVal
        {
                    get
                    {
                         // The property is named returnVal because "return" is a C# keyword and
                         // cannot be used as it stands for a member name. The lookup string still
                         // has to be "return", the name used in every Args array here.
                         return (string)_S.GetStateVariable("return");
                    }
        }
        public string password
        {
                    get
                    {
                         return (string)_S.GetStateVariable("password");
                    }
        }
        public string allDoorUnitAndReaderStates
        {
                    get
                    {
                         // This is the property that allDoorUnitAndReaderStates_ModifiedSink reads
                         // when it fires. Changing what it returns changes what every change
                         // subscriber receives.
                         return (string)_S.GetStateVariable("allDoorUnitAndReaderStates");
                    }
        }
        public string doorUnitNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("doorUnitNumber");
                    }
        }
        public string serialNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("serialNumber");
                    }
        }
        public string time14
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time14");
                    }
        }
        public string time15
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time15");
                    }
        }
        public string time12
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time12");
                    }
        }
        public string time13
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time13");
                    }
        }
        public string time10
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time10");
                    }
        }
        public string time11
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time11");
                    }
        }
        public string state1
        {
                    get
                    {
                         return (string)_S.GetStateVariable("state1");
                    }
        }
        public string info15
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info15");
                    }
        }
        public string info14
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info14");
                    }
        }
        public string info3
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info3");
                    }
        }
        public string info11
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info11");
                    }
        }
        public string info10
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info10");
                    }
        }
        public string info13
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info13");
                    }
        }
        public string info12
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info12");
                    }
        }
        public string modelType
        {
                    get
                    {
                         return (string)_S.GetStateVariable("modelType");
                    }
        }
        public string state0
        {
                    get
                    {
                         return (string)_S.GetStateVariable("state0");
                    }
        }
        public string info7
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info7");
                    }
        }
        public string info
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info");
                    }
        }
        public string doorNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("doorNumber");
                    }
        }
        public string applicationVersionNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("applicationVersionNumber");
                    }
        }
        public string time9
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time9");
                    }
        }
        public string time8
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time8");
                    }
        }
        public string time7
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time7");
                    }
        }
        public string user
        {
                    get
                    {
                         return (string)_S.GetStateVariable("user");
                    }
        }
        public string time5
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time5");
                    }
        }
        public string time4
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time4");
                    }
        }
        public string time3
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time3");
                    }
        }
        public string time2
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time2");
                    }
        }
        public string time1
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time1");
                    }
        }
        public string time0
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time0");
                    }
        }
        public string applicationVersion
        {
                    get
                    {
                         return (string)_S.GetStateVariable("applicationVersion");
                    }
        }
        public string info4
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info4");
                    }
        }
        public string info5
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info5");
                    }
        }
        public string info6
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info6");
                    }
        }
        public string channelNumber
        {
                    get
                    {
                         return (string)_S.GetStateVariable("channelNumber");
                    }
        }
        public string info0
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info0");
                    }
        }
        public string info1
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info1");
                    }
        }
        public string info2
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info2");
                    }
        }
        public string mode1
        {
                    get
                    {
                         return (string)_S.GetStateVariable("mode1");
                    }
        }
        public string mode0
        {
                    get
                    {
                         return (string)_S.GetStateVariable("mode0");
                    }
        }
        public string time6
        {
                    get
                    {
                         return (string)_S.GetStateVariable("time6");
                    }
        }
        public string alertevent
        {
                    get
                    {
                         // Reads the device variable "event" under the C# name alertevent, since
                         // event is a keyword. alertevent_ModifiedSink reads it through here.
                         return (string)_S.GetStateVariable("event");
                    }
        }
        public string info8
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info8");
                    }
        }
        public string info9
        {
                    get
                    {
                         return (string)_S.GetStateVariable("info9");
                    }
        }
        // Desired Consumer API: Multiple Action Invoke Method Supporting Actions That Are Present
        public bool HasStateVariable_state
        {
            get
            {
                 // Tests only that the variable is declared. A declared variable whose current
                 // value is null still yields true, so a true result does not promise a non-null
                 // value from the matching accessor.
                 if (_S.GetStateVariableObject("state") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_channels
        {
            get
            {
                 if (_S.GetStateVariableObject("channels") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_modelNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("modelNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time
        {
            get
            {
                 if (_S.GetStateVariableObject("time") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_returnVal
        {
            get
            {
                 // Checks the "return" variable, which is the one the returnVal accessor reads.
                 if (_S.GetStateVariableObject("return") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_password
        {
            get
            {
                 if (_S.GetStateVariableObject("password") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_allDoorUnitAndReaderStates
        {
            get
            {
                 // The constructor and Dispose both rely on this check before touching the
                 // variable's OnModified. If it gave true for a missing variable, both would throw
                 // on the null object.
                 if (_S.GetStateVariableObject("allDoorUnitAndReaderStates") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_doorUnitNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("doorUnitNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_serialNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("serialNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time14
        {
            get
            {
                 if (_S.GetStateVariableObject("time14") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time15
        {
            get
            {
                 if (_S.GetStateVariableObject("time15") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time12
        {
            get
            {
                 if (_S.GetStateVariableObject("time12") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time13
        {
            get
            {
                 if (_S.GetStateVariableObject("time13") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time10
        {
            get
            {
                 if (_S.GetStateVariableObject("time10") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time11
        {
            get
            {
                 if (_S.GetStateVariableObject("time11") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_state1
        {
            get
            {
                 if (_S.GetStateVariableObject("state1") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info15
        {
            get
            {
                 if (_S.GetStateVariableObject("info15") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info14
        {
            get
            {
                 if (_S.GetStateVariableObject("info14") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info3
        {
            get
            {
                 if (_S.GetStateVariableObject("info3") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info11
        {
            get
            {
                 if (_S.GetStateVariableObject("info11") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info10
        {
            get
            {
                 if (_S.GetStateVariableObject("info10") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info13
        {
            get
            {
                 if (_S.GetStateVariableObject("info13") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info12
        {
            get
            {
                 if (_S.GetStateVariableObject("info12") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_modelType
        {
            get
            {
                 if (_S.GetStateVariableObject("modelType") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_state0
        {
            get
            {
                 if (_S.GetStateVariableObject("state0") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info7
        {
            get
            {
                 if (_S.GetStateVariableObject("info7") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info
        {
            get
            {
                 if (_S.GetStateVariableObject("info") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_doorNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("doorNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_applicationVersionNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("applicationVersionNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time9
        {
            get
            {
                 if (_S.GetStateVariableObject("time9") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time8
        {
            get
            {
                 if (_S.GetStateVariableObject("time8") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time7
        {
            get
            {
                 if (_S.GetStateVariableObject("time7") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_user
        {
            get
            {
                 if (_S.GetStateVariableObject("user") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time5
        {
            get
            {
                 if (_S.GetStateVariableObject("time5") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time4
        {
            get
            {
                 if (_S.GetStateVariableObject("time4") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time3
        {
            get
            {
                 if (_S.GetStateVariableObject("time3") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time2
        {
            get
            {
                 if (_S.GetStateVariableObject("time2") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time1
        {
            get
            {
                 if (_S.GetStateVariableObject("time1") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time0
        {
            get
            {
                 if (_S.GetStateVariableObject("time0") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_applicationVersion
        {
            get
            {
                 if (_S.GetStateVariableObject("applicationVersion") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info4
        {
            get
            {
                 if (_S.GetStateVariableObject("info4") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info5
        {
            get
            {
                 if (_S.GetStateVariableObject("info5") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info6
        {
            get
            {
                 if (_S.GetStateVariableObject("info6") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_channelNumber
        {
            get
            {
                 if (_S.GetStateVariableObject("channelNumber") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info0
        {
            get
            {
                 if (_S.GetStateVariableObject("info0") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info1
        {
            get
            {
                 if (_S.GetStateVariableObject("info1") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info2
        {
            get
            {
                 if (_S.GetStateVariableObject("info2") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_mode1
        {
            get
            {
                 if (_S.GetStateVariableObject("mode1") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_mode0
        {
            get
            {
                 if (_S.GetStateVariableObject("mode0") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_time6
        {
            get
            {
                 if (_S.GetStateVariableObject("time6") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_alertevent
        {
            get
            {
                 // Checks "event", not "alertevent", so the guard used by the constructor and
                 // Dispose looks up the same name they subscribe to.
                 if (_S.GetStateVariableObject("event") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info8
        {
            get
            {
                 if (_S.GetStateVariableObject("info8") == null) return false;
                 return true;
            }
        }
        public bool HasStateVariable_info9
        {
            get
            {
                 if (_S.GetStateVariableObject("info9") == null) return false;
                 return true;
            }
        }
        public bool HasAction_closeAllDoorsSteady
        {
            get
            {
                 // Tests the service description for the action by name. None of the Sync_ or
                 // asynchronous methods below checks this themselves, so callers that want to
                 // avoid asking for an action the device lacks test it first.
                 if (_S.GetAction("closeAllDoorsSteady") == null) return false;
                 return true;
            }
        }
        public bool HasAction_closeDoorSteady
        {
            get
            {
                 if (_S.GetAction("closeDoorSteady") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getAllChannelInfo
        {
            get
            {
                 if (_S.GetAction("getAllChannelInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getAllDoorUnitInfo
        {
            get
            {
                 if (_S.GetAction("getAllDoorUnitInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getAllReaderLastAccessInfo
        {
            get
            {
                 if (_S.GetAction("getAllReaderLastAccessInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getAllStates
        {
            get
            {
                 if (_S.GetAction("getAllStates") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getDeviceInfo
        {
            get
            {
                 // getDeviceInfo is the only action here that needs no user or password. A true
                 // result says only that the action is declared, not that a call will succeed.
                 if (_S.GetAction("getDeviceInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getDoorUnitInfo
        {
            get
            {
                 if (_S.GetAction("getDoorUnitInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getDoorUnitState
        {
            get
            {
                 if (_S.GetAction("getDoorUnitState") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getReaderInfo
        {
            get
            {
                 if (_S.GetAction("getReaderInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getReaderLastAccessInfo
        {
            get
            {
                 if (_S.GetAction("getReaderLastAccessInfo") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getReaderMode
        {
            get
            {
                 if (_S.GetAction("getReaderMode") == null) return false;
                 return true;
            }
        }
        public bool HasAction_getReaderState
        {
            get
            {
                 if (_S.GetAction("getReaderState") == null) return false;
                 return true;
            }
        }
        public bool HasAction_openAllDoors
        {
            get
            {
                 if (_S.GetAction("openAllDoors") == null) return false;
                 return true;
            }
        }
        public bool HasAction_openAllDoorsSteady
        {
            get
            {
                 if (_S.GetAction("openAllDoorsSteady") == null) return false;
                 return true;
            }
        }
        public bool HasAction_openDoor
        {
            get
            {
                 if (_S.GetAction("openDoor") == null) return false;
                 return true;
            }
        }
        public bool HasAction_openDoorSteady
        {
            get
            {
                 if (_S.GetAction("openDoorSteady") == null) return false;
                 return true;
            }
        }
        public bool HasAction_resetAllDoorsSteady
        {
            get
            {
                 if (_S.GetAction("resetAllDoorsSteady") == null) return false;
                 return true;
            }
        }
        public bool HasAction_resetDoorSteady
        {
            get
            {
                 if (_S.GetAction("resetDoorSteady") == null) return false;
                 return true;
            }
        }
        // Desired Consumer API: Sync Method
        public void Sync_closeAllDoorsSteady(string user,string password,string channelNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        // The inputs take positions 0 to 2 and the single output takes position 3. The
	        // readback after InvokeSync uses the same indexes, so adding or reordering an argument
	        // means changing both places.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        // The output slot starts as an empty string. InvokeSync is expected to replace
	        // DataValue with the device's reply, and that value is then read back by position.
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Nothing here catches what InvokeSync throws, so a failure leaves the method by
	        // exception and no out value is assigned. Success is judged only by what the device
	        // puts into returnVal.
	        _S.InvokeSync("closeAllDoorsSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        // Index 3 is the argument named "return". Its value becomes returnVal after a cast to
	        // string, which would throw InvalidCastException if the reply held another type.
	        returnVal = (string)Args[3].DataValue;
        }
        public void Sync_closeDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // Five inputs sit at indexes 0 to 4 and the output at index 5, giving a six-slot
	        // array. The door-level actions openDoor, openDoorSteady and resetDoorSteady use this
	        // same layout.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        // Only the last slot is an output. It holds an empty string until the reply overwrites
	        // it.
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // The action name has to match the service description exactly. It is sent with the
	        // positional Args that were just built.
	        _S.InvokeSync("closeDoorSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        doorNumber = (string)Args[4].DataValue;
	        // returnVal is read from index 5, the slot named "return"; indexes 0 to 4 hold inputs.
	        returnVal = (string)Args[5].DataValue;
        }
        public void Sync_getAllChannelInfo(string user,string password, out string returnVal,out string channels)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        // With only two inputs, "return" moves to index 2 and "channels" to index 3, unlike
	        // the channel-scoped actions, where "return" sits at 3.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        // Both remaining slots are outputs and start as empty strings.
	        Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[3] = new Intel.UPNP.UPnPArgument("channels", (object)"");

	        // Blocks the calling thread while it waits for the device's reply.
	        _S.InvokeSync("getAllChannelInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        returnVal = (string)Args[2].DataValue;
	        // channels comes from reply index 3. It is not read from the channels state-variable
	        // accessor.
	        channels = (string)Args[3].DataValue;
        }
        public void Sync_getAllDoorUnitInfo(string user,string password,string channelNumber, out string returnVal,out string info0,out string info1,out string info2,out string info3,out string info4,out string info5,out string info6,out string info7)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[12];
	        // Worked layout: 3 inputs + 1 return + 8 info outputs = 12 slots. infoN sits at index
	        // N+4, so info0 is at 4 and info7 at 11.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info1", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info2", (object)"");
	        Args[7] = new Intel.UPNP.UPnPArgument("info3", (object)"");
	        Args[8] = new Intel.UPNP.UPnPArgument("info4", (object)"");
	        Args[9] = new Intel.UPNP.UPnPArgument("info5", (object)"");
	        Args[10] = new Intel.UPNP.UPnPArgument("info6", (object)"");
	        // The last of the eight info outputs. Each starts as an empty string and is
	        // overwritten by the reply.
	        Args[11] = new Intel.UPNP.UPnPArgument("info7", (object)"");

	        // When the call returns without throwing, each Args slot holds the value sent back for
	        // its name.
	        _S.InvokeSync("getAllDoorUnitInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        returnVal = (string)Args[3].DataValue;
	        info0 = (string)Args[4].DataValue;
	        info1 = (string)Args[5].DataValue;
	        info2 = (string)Args[6].DataValue;
	        info3 = (string)Args[7].DataValue;
	        info4 = (string)Args[8].DataValue;
	        info5 = (string)Args[9].DataValue;
	        info6 = (string)Args[10].DataValue;
	        // The readback ends at index 11, matching the twelve-slot array. A thirteenth slot
	        // would never be read unless a line is added here.
	        info7 = (string)Args[11].DataValue;
        }
        public void Sync_getAllReaderLastAccessInfo(string user,string password,string channelNumber, out string returnVal,out string info0,out string info1,out string info2,out string info3,out string info4,out string info5,out string info6,out string info7,out string info8,out string info9,out string info10,out string info11,out string info12,out string info13,out string info14,out string info15)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[20];
	        // Worked layout: 3 inputs + 1 return + 16 info outputs = 20 slots. infoN sits at index
	        // N+4, so info15 ends up at 19.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info1", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info2", (object)"");
	        Args[7] = new Intel.UPNP.UPnPArgument("info3", (object)"");
	        Args[8] = new Intel.UPNP.UPnPArgument("info4", (object)"");
	        Args[9] = new Intel.UPNP.UPnPArgument("info5", (object)"");
	        Args[10] = new Intel.UPNP.UPnPArgument("info6", (object)"");
	        Args[11] = new Intel.UPNP.UPnPArgument("info7", (object)"");
	        Args[12] = new Intel.UPNP.UPnPArgument("info8", (object)"");
	        Args[13] = new Intel.UPNP.UPnPArgument("info9", (object)"");
	        Args[14] = new Intel.UPNP.UPnPArgument("info10", (object)"");
	        Args[15] = new Intel.UPNP.UPnPArgument("info11", (object)"");
	        Args[16] = new Intel.UPNP.UPnPArgument("info12", (object)"");
	        Args[17] = new Intel.UPNP.UPnPArgument("info13", (object)"");
	        Args[18] = new Intel.UPNP.UPnPArgument("info14", (object)"");
	        // The final output slot, index 19. The array was sized 20 so that it exists.
	        Args[19] = new Intel.UPNP.UPnPArgument("info15", (object)"");

	        // Same blocking call as the others, with the largest argument list in this class.
	        _S.InvokeSync("getAllReaderLastAccessInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        returnVal = (string)Args[3].DataValue;
	        info0 = (string)Args[4].DataValue;
	        info1 = (string)Args[5].DataValue;
	        info2 = (string)Args[6].DataValue;
	        info3 = (string)Args[7].DataValue;
	        info4 = (string)Args[8].DataValue;
	        info5 = (string)Args[9].DataValue;
	        info6 = (string)Args[10].DataValue;
	        info7 = (string)Args[11].DataValue;
	        info8 = (string)Args[12].DataValue;
	        info9 = (string)Args[13].DataValue;
	        info10 = (string)Args[14].DataValue;
	        info11 = (string)Args[15].DataValue;
	        info12 = (string)Args[16].DataValue;
	        info13 = (string)Args[17].DataValue;
	        info14 = (string)Args[18].DataValue;
	        // The twentieth value. The sixteen info outputs map one to one onto indexes 4 to 19.
	        info15 = (string)Args[19].DataValue;
        }
        public void Sync_getDeviceInfo(out string modelType,out string modelNumber,out string applicationVersion,out string applicationVersionNumber,out string serialNumber)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[5];
	        // There are no inputs at all: all five slots are outputs that start as empty strings
	        // and are filled in order from the reply.
	        Args[0] = new Intel.UPNP.UPnPArgument("modelType", (object)"");
	        Args[1] = new Intel.UPNP.UPnPArgument("modelNumber", (object)"");
	        Args[2] = new Intel.UPNP.UPnPArgument("applicationVersion", (object)"");
	        Args[3] = new Intel.UPNP.UPnPArgument("applicationVersionNumber", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("serialNumber", (object)"");

	        // Needs no user or password, unlike every other action in this class.
	        _S.InvokeSync("getDeviceInfo", Args);
	        modelType = (string)Args[0].DataValue;
	        modelNumber = (string)Args[1].DataValue;
	        applicationVersion = (string)Args[2].DataValue;
	        applicationVersionNumber = (string)Args[3].DataValue;
	        // serialNumber comes from index 4, the last slot. The out parameters follow Args order
	        // 0 to 4.
	        serialNumber = (string)Args[4].DataValue;
        }
        public void Sync_getDoorUnitInfo(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string info)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // Four inputs at indexes 0 to 3, then "return" at 4 and "info" at 5. getDoorUnitState
	        // uses the same shape with "state" in place of "info".
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info", (object)"");

	        // The doorUnitNumber input at index 3 selects the unit within the given channel on the
	        // device side. The value is passed on as given.
	        _S.InvokeSync("getDoorUnitInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        // The single info output is read from index 5.
	        info = (string)Args[5].DataValue;
        }
        public void Sync_getDoorUnitState(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string state)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // The layout matches getDoorUnitInfo; only the final output name differs ("state"
	        // instead of "info").
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("state", (object)"");

	        _S.InvokeSync("getDoorUnitState", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        // state is read from the reply at index 5. It shares its name with the state property
	        // but does not read through it.
	        state = (string)Args[5].DataValue;
        }
        public void Sync_getReaderInfo(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string info0,out string info1)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        // Four inputs and three outputs: "return" at 4, "info0" at 5 and "info1" at 6, seven
	        // slots in total.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info1", (object)"");

	        // The reply fills two info values for one door unit, where getDoorUnitInfo fills a
	        // single "info".
	        _S.InvokeSync("getReaderInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        info0 = (string)Args[5].DataValue;
	        // info1 comes from index 6, the last slot of the seven.
	        info1 = (string)Args[6].DataValue;
        }
        public void Sync_getReaderLastAccessInfo(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string info0,out string info1)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        // Same seven-slot shape as getReaderInfo: inputs 0 to 3, "return" at 4, and info0 and
	        // info1 at 5 and 6.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info1", (object)"");

	        // Only the action name differs from Sync_getReaderInfo. Both methods read their two
	        // info outputs from the same positions.
	        _S.InvokeSync("getReaderLastAccessInfo", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        info0 = (string)Args[5].DataValue;
	        info1 = (string)Args[6].DataValue;
        }
        public void Sync_getReaderMode(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string mode0,out string mode1)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        // Seven slots again, with mode0 and mode1 at indexes 5 and 6 after "return" at 4.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("mode0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("mode1", (object)"");

	        _S.InvokeSync("getReaderMode", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        mode0 = (string)Args[5].DataValue;
	        // mode1 is read from index 6. It is separate from the mode1 state-variable accessor.
	        mode1 = (string)Args[6].DataValue;
        }
        public void Sync_getReaderState(string user,string password,string channelNumber,string doorUnitNumber, out string returnVal,out string state0,out string state1)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        // Seven slots, with state0 and state1 at indexes 5 and 6 after "return" at 4.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("state0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("state1", (object)"");

	        _S.InvokeSync("getReaderState", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        returnVal = (string)Args[4].DataValue;
	        state0 = (string)Args[5].DataValue;
	        // state1 is read from index 6, the last output.
	        state1 = (string)Args[6].DataValue;
        }
        public void Sync_openAllDoors(string user,string password,string channelNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        // Channel-wide action: three inputs and one output, four slots in all, the same layout
	        // as closeAllDoorsSteady.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // No door unit or door number is sent. Which doors the device acts on is decided from
	        // the channel alone.
	        _S.InvokeSync("openAllDoors", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        returnVal = (string)Args[3].DataValue;
        }
        public void Sync_openAllDoorsSteady(string user,string password,string channelNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        // Same four-slot layout as openAllDoors. The two differ only in the action name sent.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // The action name is the only thing that sets this call apart from Sync_openAllDoors.
	        _S.InvokeSync("openAllDoorsSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        returnVal = (string)Args[3].DataValue;
        }
        public void Sync_openDoor(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // Door-level action: five inputs at indexes 0 to 4 and "return" at 5.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Sends one door's identifiers to the device. The result code comes back in the
	        // "return" slot.
	        _S.InvokeSync("openDoor", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        doorNumber = (string)Args[4].DataValue;
	        returnVal = (string)Args[5].DataValue;
        }
        public void Sync_openDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // Same six-slot layout as Sync_openDoor, with a different action name.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // The only difference from Sync_openDoor is the action name.
	        _S.InvokeSync("openDoorSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        doorNumber = (string)Args[4].DataValue;
	        returnVal = (string)Args[5].DataValue;
        }
        public void Sync_resetAllDoorsSteady(string user,string password,string channelNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        // Channel-wide, four slots, with the same shape as Sync_closeAllDoorsSteady and
	        // Sync_openAllDoorsSteady.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Blocks like the other Sync_ calls and reports the device's code through returnVal.
	        _S.InvokeSync("resetAllDoorsSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        returnVal = (string)Args[3].DataValue;
        }
        public void Sync_resetDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, out string returnVal)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        // Door-level, six slots, with the same shape as Sync_closeDoorSteady and
	        // Sync_openDoorSteady.
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // The final synchronous action. Its outcome reaches the caller through the out
	        // parameter read from index 5.
	        _S.InvokeSync("resetDoorSteady", Args);
	        user = (string)Args[0].DataValue;
	        password = (string)Args[1].DataValue;
	        channelNumber = (string)Args[2].DataValue;
	        doorUnitNumber = (string)Args[3].DataValue;
	        doorNumber = (string)Args[4].DataValue;
	        returnVal = (string)Args[5].DataValue;
        }
        // Desired Consumer API: Async Function Callback Supporting UPnPInvokeEvents
        public void closeAllDoorsSteady(string user,string password,string channelNumber,object callbackData)
        {
	        // Passes callbackData on as the tag and null as the delegate. The outcome is therefore
	        // reported only through OnResult_closeAllDoorsSteady, with callbackData arriving as
	        // that event's _Tag.
	        closeAllDoorsSteady(user,password,channelNumber,callbackData, null);
        }
        /// <summary>
        /// Builds the same four-slot argument layout as the synchronous version. It returns without
        /// waiting for the reply itself; the outcome arrives later in Sink_closeAllDoorsSteady or
        /// Error_Sink_closeAllDoorsSteady.
        /// </summary>
        public void closeAllDoorsSteady(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_closeAllDoorsSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        // This output slot is handed to the service, which supplies the Args the sinks read,
	        // so the success sink finds the reply in the same position, Args[3].
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Packs the caller's tag and delegate into a two-element array that InvokeAsync hands
	        // back to whichever sink runs. Index 0 is the tag and index 1 the delegate, and both
	        // sinks depend on that order.
	        _S.InvokeAsync("closeAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_closeAllDoorsSteady, Error_Sink_closeAllDoorsSteady);
        }
        /// <summary>
        /// Success path. RetVal is not passed on; the device's result code reaches handlers through
        /// the argument named "return", Args[3].
        /// </summary>
        private void Sink_closeAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        // Casts the tag back to object[]. A tag of any other shape would throw here, so only
	        // calls started by the method above can be routed to this sink.
	        object[] ___TAG = (object[]) _Tag;
	        // A per-call delegate takes priority. When one was given, only that delegate runs and
	        // the OnResult_closeAllDoorsSteady event is not fired for this call, so event
	        // subscribers never hear of it.
	        if (___TAG[1] != null)
                ((Delegate_OnResult_closeAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
	        else
	        OnResult_closeAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Failure path. The three inputs are still echoed from Args, but returnVal is made by
        /// UPnPService.CreateObjectInstance for the string type rather than read from a reply, and
        /// e carries the failure.
        /// </summary>
        private void Error_Sink_closeAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        // Uses the same branch as the success sink, so a call with its own delegate reports
	        // failures only to that delegate and never to the event.
	        if (___TAG[1] != null)
                ((Delegate_OnResult_closeAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_closeAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void closeDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData)
        {
	        // As with closeAllDoorsSteady, the caller's object becomes _Tag and no delegate is
	        // set, so the result arrives through the OnResult_closeDoorSteady event.
	        closeDoorSteady(user,password,channelNumber,doorUnitNumber,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Six slots: five inputs and "return" at 5. The sinks read the reply from this same array
        /// layout, so its order is shared with both of them.
        /// </summary>
        public void closeDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, object _Tag, Delegate_OnResult_closeDoorSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // The tag array is built fresh for every call, so two calls made at the same time each
	        // get their own tag and delegate back.
	        _S.InvokeAsync("closeDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_closeDoorSteady, Error_Sink_closeDoorSteady);
        }
        /// <summary>
        /// Passes all six Args values in order, with e set to null because the call succeeded.
        /// </summary>
        private void Sink_closeDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        // Worked case: closeDoorSteady(u, pw, "1", "2", "3", t, cb) packs {t, cb}; here
	        // ___TAG[1] is cb, so cb receives (this, u, pw, "1", "2", "3", reply, null, t).
	        if (___TAG[1] != null)
                ((Delegate_OnResult_closeDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_closeDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The five inputs are echoed from Args; only returnVal is made by CreateObjectInstance, so
        /// handlers can still tell which door the failure concerned.
        /// </summary>
        private void Error_Sink_closeDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_closeDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_closeDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getAllChannelInfo(string user,string password)
        {
	        // Unlike the door actions, this short overload takes no tag: both tag and delegate are
	        // null, so OnResult_getAllChannelInfo handlers receive null as _Tag for these calls.
	        getAllChannelInfo(user,password,null,null);
        }
        /// <summary>
        /// Only two inputs are sent, so "return" is at index 2 and "channels" at 3. The sinks read
        /// those same positions.
        /// </summary>
        public void getAllChannelInfo(string user,string password, object _Tag, Delegate_OnResult_getAllChannelInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[3] = new Intel.UPNP.UPnPArgument("channels", (object)"");

	        // Starts the request and hands InvokeAsync the two sinks that will receive the
	        // outcome.
	        _S.InvokeAsync("getAllChannelInfo", Args, new object[2]{_Tag,_Callback}, Sink_getAllChannelInfo, Error_Sink_getAllChannelInfo);
        }
        /// <summary>
        /// Delivers the echoed user and password, then returnVal from Args[2] and channels from
        /// Args[3].
        /// </summary>
        private void Sink_getAllChannelInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllChannelInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getAllChannelInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Only user and password are echoed. Both outputs, returnVal and channels, are made by
        /// CreateObjectInstance, so neither carries device data after a failure.
        /// </summary>
        private void Error_Sink_getAllChannelInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllChannelInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getAllChannelInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getAllDoorUnitInfo(string user,string password,string channelNumber)
        {
	        // Like the other get actions, the short form passes a null tag and a null delegate, so
	        // the only way to see this outcome is the OnResult_getAllDoorUnitInfo event.
	        getAllDoorUnitInfo(user,password,channelNumber,null,null);
        }
        /// <summary>
        /// Twelve slots, as in the synchronous form. Both sinks read indexes 0 to 11, so the layout
        /// is shared three ways.
        /// </summary>
        public void getAllDoorUnitInfo(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_getAllDoorUnitInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[12];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info1", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info2", (object)"");
	        Args[7] = new Intel.UPNP.UPnPArgument("info3", (object)"");
	        Args[8] = new Intel.UPNP.UPnPArgument("info4", (object)"");
	        Args[9] = new Intel.UPNP.UPnPArgument("info5", (object)"");
	        Args[10] = new Intel.UPNP.UPnPArgument("info6", (object)"");
	        Args[11] = new Intel.UPNP.UPnPArgument("info7", (object)"");

	        // The sink and error sink passed here are specific to this action; the two delegate
	        // parameters of InvokeAsync keep success and failure apart.
	        _S.InvokeAsync("getAllDoorUnitInfo", Args, new object[2]{_Tag,_Callback}, Sink_getAllDoorUnitInfo, Error_Sink_getAllDoorUnitInfo);
        }
        /// <summary>
        /// Passes all twelve Args values in index order, which lines up with the
        /// Delegate_OnResult_getAllDoorUnitInfo parameters from user through info7.
        /// </summary>
        private void Sink_getAllDoorUnitInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllDoorUnitInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue,(string)Args[7].DataValue,(string)Args[8].DataValue,(string)Args[9].DataValue,(string)Args[10].DataValue,(string)Args[11].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getAllDoorUnitInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue,(string)Args[7].DataValue,(string)Args[8].DataValue,(string)Args[9].DataValue,(string)Args[10].DataValue,(string)Args[11].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes the three inputs and makes nine values with CreateObjectInstance, one for return
        /// and eight for info0 to info7, so handlers still receive twelve strings before e.
        /// </summary>
        private void Error_Sink_getAllDoorUnitInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllDoorUnitInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getAllDoorUnitInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getAllReaderLastAccessInfo(string user,string password,string channelNumber)
        {
	        // The short form with no tag and no delegate, so only event subscribers receive this
	        // result.
	        getAllReaderLastAccessInfo(user,password,channelNumber,null,null);
        }
        /// <summary>
        /// Twenty slots: three inputs, "return" and sixteen info outputs at indexes 4 to 19.
        /// </summary>
        public void getAllReaderLastAccessInfo(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_getAllReaderLastAccessInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[20];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info1", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info2", (object)"");
	        Args[7] = new Intel.UPNP.UPnPArgument("info3", (object)"");
	        Args[8] = new Intel.UPNP.UPnPArgument("info4", (object)"");
	        Args[9] = new Intel.UPNP.UPnPArgument("info5", (object)"");
	        Args[10] = new Intel.UPNP.UPnPArgument("info6", (object)"");
	        Args[11] = new Intel.UPNP.UPnPArgument("info7", (object)"");
	        Args[12] = new Intel.UPNP.UPnPArgument("info8", (object)"");
	        Args[13] = new Intel.UPNP.UPnPArgument("info9", (object)"");
	        Args[14] = new Intel.UPNP.UPnPArgument("info10", (object)"");
	        Args[15] = new Intel.UPNP.UPnPArgument("info11", (object)"");
	        Args[16] = new Intel.UPNP.UPnPArgument("info12", (object)"");
	        Args[17] = new Intel.UPNP.UPnPArgument("info13", (object)"");
	        Args[18] = new Intel.UPNP.UPnPArgument("info14", (object)"");
	        Args[19] = new Intel.UPNP.UPnPArgument("info15", (object)"");

	        // All twenty slots are handed over, and the sinks read every one of them back.
	        _S.InvokeAsync("getAllReaderLastAccessInfo", Args, new object[2]{_Tag,_Callback}, Sink_getAllReaderLastAccessInfo, Error_Sink_getAllReaderLastAccessInfo);
        }
        /// <summary>
        /// Forwards Args[0] to Args[19] in order, twenty strings, followed by a null exception and
        /// the caller's tag.
        /// </summary>
        private void Sink_getAllReaderLastAccessInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllReaderLastAccessInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue,(string)Args[7].DataValue,(string)Args[8].DataValue,(string)Args[9].DataValue,(string)Args[10].DataValue,(string)Args[11].DataValue,(string)Args[12].DataValue,(string)Args[13].DataValue,(string)Args[14].DataValue,(string)Args[15].DataValue,(string)Args[16].DataValue,(string)Args[17].DataValue,(string)Args[18].DataValue,(string)Args[19].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getAllReaderLastAccessInfo_Event.Fire(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue,(string)Args[7].DataValue,(string)Args[8].DataValue,(string)Args[9].DataValue,(string)Args[10].DataValue,(string)Args[11].DataValue,(string)Args[12].DataValue,(string)Args[13].DataValue,(string)Args[14].DataValue,(string)Args[15].DataValue,(string)Args[16].DataValue,(string)Args[17].DataValue,(string)Args[18].DataValue,(string)Args[19].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Worked count: 3 echoed inputs + 17 values made by CreateObjectInstance (return plus
        /// info0 to info15) = 20 strings, matching Delegate_OnResult_getAllReaderLastAccessInfo.
        /// </summary>
        private void Error_Sink_getAllReaderLastAccessInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getAllReaderLastAccessInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getAllReaderLastAccessInfo_Event.Fire(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getDeviceInfo()
        {
	        // The short form takes no arguments at all: no credentials, no tag and no delegate.
	        getDeviceInfo(null,null);
        }
        /// <summary>
        /// All five slots are outputs that start empty, so the request carries no input values.
        /// </summary>
        public void getDeviceInfo(object _Tag, Delegate_OnResult_getDeviceInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[5];
	        Args[0] = new Intel.UPNP.UPnPArgument("modelType", (object)"");
	        Args[1] = new Intel.UPNP.UPnPArgument("modelNumber", (object)"");
	        Args[2] = new Intel.UPNP.UPnPArgument("applicationVersion", (object)"");
	        Args[3] = new Intel.UPNP.UPnPArgument("applicationVersionNumber", (object)"");
	        Args[4] = new Intel.UPNP.UPnPArgument("serialNumber", (object)"");

	        // The tag array is built as for every other action even though no inputs are sent.
	        _S.InvokeAsync("getDeviceInfo", Args, new object[2]{_Tag,_Callback}, Sink_getDeviceInfo, Error_Sink_getDeviceInfo);
        }
        /// <summary>
        /// Positions 0 to 4 map to modelType, modelNumber, applicationVersion,
        /// applicationVersionNumber and serialNumber, the same order as the delegate's parameters.
        /// </summary>
        private void Sink_getDeviceInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDeviceInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getDeviceInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// There are no inputs to echo, so all five strings come from CreateObjectInstance and a
        /// handler can rely only on e to tell what happened.
        /// </summary>
        private void Error_Sink_getDeviceInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDeviceInfo)___TAG[1]).Invoke(this,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getDeviceInfo_Event.Fire(this, (string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getDoorUnitInfo(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // Delegates to the long form with a null tag and a null delegate, so the outcome goes
	        // to OnResult_getDoorUnitInfo.
	        getDoorUnitInfo(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// Four inputs, then "return" at 4 and "info" at 5, the same layout as the synchronous
        /// form.
        /// </summary>
        public void getDoorUnitInfo(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getDoorUnitInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info", (object)"");

	        // Hands over the six-slot array. The sinks later receive the array they index by these
	        // positions.
	        _S.InvokeAsync("getDoorUnitInfo", Args, new object[2]{_Tag,_Callback}, Sink_getDoorUnitInfo, Error_Sink_getDoorUnitInfo);
        }
        /// <summary>
        /// Worked case: getDoorUnitInfo(u, pw, "1", "2") packs {null, null}; ___TAG[1] is null, so
        /// the event fires with (this, u, pw, "1", "2", reply return, reply info, null, null).
        /// </summary>
        private void Sink_getDoorUnitInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDoorUnitInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getDoorUnitInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The four inputs are echoed, so a handler can still match the failure to its channel and
        /// door unit; return and info come from CreateObjectInstance.
        /// </summary>
        private void Error_Sink_getDoorUnitInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDoorUnitInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getDoorUnitInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getDoorUnitState(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // The tagless short form; the result is delivered only as an event.
	        getDoorUnitState(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// The same shape as getDoorUnitInfo, with "state" in place of "info" at index 5.
        /// </summary>
        public void getDoorUnitState(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getDoorUnitState _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("state", (object)"");

	        // Starts the request and passes this action's own pair of sinks.
	        _S.InvokeAsync("getDoorUnitState", Args, new object[2]{_Tag,_Callback}, Sink_getDoorUnitState, Error_Sink_getDoorUnitState);
        }
        /// <summary>
        /// Forwards the reply's "state" from Args[5] as the handler's state parameter.
        /// </summary>
        private void Sink_getDoorUnitState(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDoorUnitState)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getDoorUnitState_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The four inputs are echoed, while return and state come from CreateObjectInstance.
        /// </summary>
        private void Error_Sink_getDoorUnitState(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getDoorUnitState)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getDoorUnitState_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getReaderInfo(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // The short form passes no tag and no delegate, so handlers of OnResult_getReaderInfo
	        // see null as _Tag.
	        getReaderInfo(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// Seven slots: inputs 0 to 3, "return" at 4, and info0 and info1 at 5 and 6.
        /// </summary>
        public void getReaderInfo(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getReaderInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info1", (object)"");

	        // Uses this action's own pair of sinks, which read all seven positions back.
	        _S.InvokeAsync("getReaderInfo", Args, new object[2]{_Tag,_Callback}, Sink_getReaderInfo, Error_Sink_getReaderInfo);
        }
        /// <summary>
        /// Passes seven strings in Args order, then null for e and the caller's tag.
        /// </summary>
        private void Sink_getReaderInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getReaderInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The four inputs are echoed and three values are made by CreateObjectInstance (return,
        /// info0, info1), giving seven strings as on success.
        /// </summary>
        private void Error_Sink_getReaderInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getReaderInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getReaderLastAccessInfo(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // The tagless short form; the result is delivered only through
	        // OnResult_getReaderLastAccessInfo.
	        getReaderLastAccessInfo(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// Uses the same seven-slot layout as getReaderInfo; only the action name differs.
        /// </summary>
        public void getReaderLastAccessInfo(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getReaderLastAccessInfo _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("info0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("info1", (object)"");

	        // Starts the request; the reply arrives later in one of the two sinks named here.
	        _S.InvokeAsync("getReaderLastAccessInfo", Args, new object[2]{_Tag,_Callback}, Sink_getReaderLastAccessInfo, Error_Sink_getReaderLastAccessInfo);
        }
        /// <summary>
        /// Forwards info0 and info1 from Args[5] and Args[6].
        /// </summary>
        private void Sink_getReaderLastAccessInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderLastAccessInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getReaderLastAccessInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes four inputs and makes three values with CreateObjectInstance, matching the
        /// success sink's count of seven strings.
        /// </summary>
        private void Error_Sink_getReaderLastAccessInfo(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderLastAccessInfo)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getReaderLastAccessInfo_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getReaderMode(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // The tagless short form, like the other get actions.
	        getReaderMode(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// Seven slots, with mode0 and mode1 at indexes 5 and 6.
        /// </summary>
        public void getReaderMode(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getReaderMode _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("mode0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("mode1", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("getReaderMode", Args, new object[2]{_Tag,_Callback}, Sink_getReaderMode, Error_Sink_getReaderMode);
        }
        /// <summary>
        /// Passes mode0 and mode1 from the reply, taken from Args[5] and Args[6].
        /// </summary>
        private void Sink_getReaderMode(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderMode)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getReaderMode_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes the four inputs; return, mode0 and mode1 are made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_getReaderMode(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderMode)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getReaderMode_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void getReaderState(string user,string password,string channelNumber,string doorUnitNumber)
        {
	        // The tagless short form; only event subscribers see the result.
	        getReaderState(user,password,channelNumber,doorUnitNumber,null,null);
        }
        /// <summary>
        /// Seven slots, with state0 and state1 at indexes 5 and 6.
        /// </summary>
        public void getReaderState(string user,string password,string channelNumber,string doorUnitNumber, object _Tag, Delegate_OnResult_getReaderState _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[7];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("return", (object)"");
	        Args[5] = new Intel.UPNP.UPnPArgument("state0", (object)"");
	        Args[6] = new Intel.UPNP.UPnPArgument("state1", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("getReaderState", Args, new object[2]{_Tag,_Callback}, Sink_getReaderState, Error_Sink_getReaderState);
        }
        /// <summary>
        /// Forwards state0 and state1 from Args[5] and Args[6] to the handler.
        /// </summary>
        private void Sink_getReaderState(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderState)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
	        else
	        OnResult_getReaderState_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue,(string)Args[6].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes the four inputs; return, state0 and state1 are made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_getReaderState(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_getReaderState)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_getReaderState_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null),(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void openAllDoors(string user,string password,string channelNumber,object callbackData)
        {
	        // Like the other door-control actions, the short form keeps the caller's object as the
	        // tag and sets no delegate, so the result goes to OnResult_openAllDoors.
	        openAllDoors(user,password,channelNumber,callbackData, null);
        }
        /// <summary>
        /// Four slots: three inputs and "return" at 3, as in Sync_openAllDoors.
        /// </summary>
        public void openAllDoors(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_openAllDoors _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request; success goes to Sink_openAllDoors and failure to
	        // Error_Sink_openAllDoors.
	        _S.InvokeAsync("openAllDoors", Args, new object[2]{_Tag,_Callback}, Sink_openAllDoors, Error_Sink_openAllDoors);
        }
        /// <summary>
        /// Forwards the three echoed inputs and the reply's "return" from Args[3].
        /// </summary>
        private void Sink_openAllDoors(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoors)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
	        else
	        OnResult_openAllDoors_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The three inputs are echoed and returnVal is made by CreateObjectInstance, with e set.
        /// </summary>
        private void Error_Sink_openAllDoors(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoors)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_openAllDoors_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void openAllDoorsSteady(string user,string password,string channelNumber,object callbackData)
        {
	        // The short form keeps the caller's object as the tag and sets no delegate.
	        openAllDoorsSteady(user,password,channelNumber,callbackData, null);
        }
        /// <summary>
        /// Same four-slot layout as openAllDoors; only the action name differs.
        /// </summary>
        public void openAllDoorsSteady(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_openAllDoorsSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("openAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_openAllDoorsSteady, Error_Sink_openAllDoorsSteady);
        }
        /// <summary>
        /// Forwards four strings; the last, from Args[3], is the device's result code.
        /// </summary>
        private void Sink_openAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
	        else
	        OnResult_openAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes three inputs; returnVal is made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_openAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_openAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void openDoor(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData)
        {
	        // The short form keeps the caller's object as the tag and leaves the delegate null, so
	        // OnResult_openDoor receives the result.
	        openDoor(user,password,channelNumber,doorUnitNumber,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Six slots: five inputs that identify channel, door unit and door, and "return" at 5.
        /// </summary>
        public void openDoor(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, object _Tag, Delegate_OnResult_openDoor _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("openDoor", Args, new object[2]{_Tag,_Callback}, Sink_openDoor, Error_Sink_openDoor);
        }
        /// <summary>
        /// Passes all six Args values in order, then null for e and the caller's tag.
        /// </summary>
        private void Sink_openDoor(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openDoor)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_openDoor_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes the five inputs; only returnVal is made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_openDoor(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openDoor)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_openDoor_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void openDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData)
        {
	        // Keeps the caller's object as the tag and sets no delegate, as the other door-control
	        // short forms do.
	        openDoorSteady(user,password,channelNumber,doorUnitNumber,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Same six-slot layout as openDoor, sent under a different action name.
        /// </summary>
        public void openDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, object _Tag, Delegate_OnResult_openDoorSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("openDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_openDoorSteady, Error_Sink_openDoorSteady);
        }
        /// <summary>
        /// Forwards six strings, the last being the reply's "return" from Args[5].
        /// </summary>
        private void Sink_openDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_openDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes the five inputs; returnVal is made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_openDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_openDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_openDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void resetAllDoorsSteady(string user,string password,string channelNumber,object callbackData)
        {
	        // The short form keeps the caller's object as the tag and leaves the delegate null.
	        resetAllDoorsSteady(user,password,channelNumber,callbackData, null);
        }
        /// <summary>
        /// Four slots, the same channel-wide layout as closeAllDoorsSteady and openAllDoorsSteady.
        /// </summary>
        public void resetAllDoorsSteady(string user,string password,string channelNumber, object _Tag, Delegate_OnResult_resetAllDoorsSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("resetAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_resetAllDoorsSteady, Error_Sink_resetAllDoorsSteady);
        }
        /// <summary>
        /// Forwards the three inputs and the device's code from Args[3].
        /// </summary>
        private void Sink_resetAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_resetAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
	        else
	        OnResult_resetAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Echoes three inputs; returnVal is made by CreateObjectInstance.
        /// </summary>
        private void Error_Sink_resetAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_resetAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_resetAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        public void resetDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber,object callbackData)
        {
	        // The short form keeps the caller's object as the tag and sets no delegate, so
	        // OnResult_resetDoorSteady receives the result.
	        resetDoorSteady(user,password,channelNumber,doorUnitNumber,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Six slots, the same door-level layout as closeDoorSteady and openDoorSteady.
        /// </summary>
        public void resetDoorSteady(string user,string password,string channelNumber,string doorUnitNumber,string doorNumber, object _Tag, Delegate_OnResult_resetDoorSteady _Callback)
        {
	        //Create Argument list, and verify arguments.
	        Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[6];
	        Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
	        Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
	        Args[2] = new Intel.UPNP.UPnPArgument("channelNumber", (object)channelNumber);
	        Args[3] = new Intel.UPNP.UPnPArgument("doorUnitNumber", (object)doorUnitNumber);
	        Args[4] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
	        Args[5] = new Intel.UPNP.UPnPArgument("return", (object)"");

	        // Starts the request with this action's own pair of sinks.
	        _S.InvokeAsync("resetDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_resetDoorSteady, Error_Sink_resetDoorSteady);
        }
        /// <summary>
        /// Passes the six Args values in order, with a null exception.
        /// </summary>
        private void Sink_resetDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        if (___TAG[1] != null)
                ((Delegate_OnResult_resetDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
	        else
	        OnResult_resetDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)Args[5].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Failure path for the last action. The five inputs are echoed and returnVal is made by
        /// CreateObjectInstance.
        /// </summary>
        private void Error_Sink_resetDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
	        object[] ___TAG = (object[]) _Tag;
	        // As in every sink in this class, a given per-call delegate replaces the event:
	        // exactly one of the two is notified for each call.
	        if (___TAG[1] != null)
                ((Delegate_OnResult_resetDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
	        else
	        OnResult_resetDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue,(string)Args[4].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
    }
}
