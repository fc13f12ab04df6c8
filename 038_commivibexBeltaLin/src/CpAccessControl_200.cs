/*
 * Acts as a control-point proxy for a UPnP AccessControl service. It reads two evented state
 * variables by name and raises their changes again as .NET events, and it starts eight door
 * actions asynchronously. The constructor attaches OnModified sinks for the variables that exist,
 * and Dispose detaches them behind the same existence checks. Each asynchronous call packs the
 * caller's tag and an optional callback into a two-element array that travels through
 * _S.InvokeAsync to a success sink or an error sink. Each of those sinks reads the argument array
 * back and delivers the result either to that callback or to the action's WeakEvent. The
 * getAllReaderInfo action alone is synchronous and returns eight strings through out parameters.
 */
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    //
    // The proxy for the AccessControl service of a model 200 controller, in the pattern of
    // CpAccessControl_400: the 200 addresses a reader by its slot number alone (no channel and no door
    // unit), reports its eight reader slots through getAllReaderInfo as "name,mode,status", and answers
    // door commands with "true" or "false".
    //
    public class CpAccessControl_200 : CpAccessControl
    {
        /// <summary>
        /// The URN prefix for the service type, without its version number.
        /// </summary>
        public static string SERVICE_NAME = "urn:schemas-upnp-org:service:AccessControl:";
        /// <summary>
        /// Each WeakEvent holds the handlers of one public event below. The event's add and remove
        /// accessors call Register and UnRegister on it, and the sinks call Fire, so the class has
        /// no plain delegate field to null-check.
        /// </summary>
        readonly Intel.Utilities.WeakEvent OnStateVariable_allDoorUnitAndReaderStates_Event = new Intel.Utilities.WeakEvent();
        /// <summary>
        /// Holds the handlers of OnStateVariable_alertevent; alertevent_ModifiedSink is the code
        /// here that fires it.
        /// </summary>
        readonly Intel.Utilities.WeakEvent OnStateVariable_alertevent_Event = new Intel.Utilities.WeakEvent();
        /// <summary>
        /// This field and the seven after it back the OnResult_ events. A result goes to one of
        /// them only when the call that started the action passed no callback.
        /// </summary>
        readonly Intel.Utilities.WeakEvent OnResult_openDoor_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openDoorSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_closeDoorSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_resetDoorSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openAllDoors_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_openAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_closeAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();
        readonly Intel.Utilities.WeakEvent OnResult_resetAllDoorsSteady_Event = new Intel.Utilities.WeakEvent();

        /// <summary>
        /// The base constructor runs before these lines. A variable the service lacks gets no sink,
        /// and then no code here fires its OnStateVariable_ event.
        /// </summary>
        public CpAccessControl_200(Intel.UPNP.UPnPService s) : base(s)
        {
            // The alert variable is named "event" on the device and alertevent here.
            if (HasStateVariable_allDoorUnitAndReaderStates) _S.GetStateVariableObject("allDoorUnitAndReaderStates").OnModified += allDoorUnitAndReaderStates_ModifiedSink;
            if (HasStateVariable_alertevent) _S.GetStateVariableObject("event").OnModified += alertevent_ModifiedSink;
        }

        /// <summary>
        /// Handlers receive the sender typed as CpAccessControl and the value as a string read
        /// again from the variable, not the raw object the library passed to the sink.
        /// </summary>
        public delegate void StateVariableModifiedHandler_allDoorUnitAndReaderStates(CpAccessControl sender, string NewValue);
        public event StateVariableModifiedHandler_allDoorUnitAndReaderStates OnStateVariable_allDoorUnitAndReaderStates
        {
            add{ OnStateVariable_allDoorUnitAndReaderStates_Event.Register(value); }
            remove{ OnStateVariable_allDoorUnitAndReaderStates_Event.UnRegister(value); }
        }
        /// <summary>
        /// Ignores both Var and NewValue and fires with the current value of the
        /// allDoorUnitAndReaderStates property, which reads the variable again and casts it to
        /// string. A non-string value would throw InvalidCastException at that cast, inside this
        /// sink.
        /// </summary>
        protected void allDoorUnitAndReaderStates_ModifiedSink(Intel.UPNP.UPnPStateVariable Var, object NewValue)
        {
            OnStateVariable_allDoorUnitAndReaderStates_Event.Fire(this, allDoorUnitAndReaderStates);
        }
        public delegate void StateVariableModifiedHandler_alertevent(CpAccessControl sender, string NewValue);
        public event StateVariableModifiedHandler_alertevent OnStateVariable_alertevent
        {
            add{ OnStateVariable_alertevent_Event.Register(value); }
            remove{ OnStateVariable_alertevent_Event.UnRegister(value); }
        }
        /// <summary>
        /// Follows the same pattern as the sink above, reading the value through the alertevent
        /// property, which looks the variable up under the name "event".
        /// </summary>
        protected void alertevent_ModifiedSink(Intel.UPNP.UPnPStateVariable Var, object NewValue)
        {
            OnStateVariable_alertevent_Event.Fire(this, alertevent);
        }
        /// <summary>
        /// Result handlers get the three inputs read back from the argument array, the returned
        /// string, the exception (null on success) and the caller's tag. On failure, returnVal is
        /// whatever UPnPService.CreateObjectInstance gives for string and null.
        /// </summary>
        public delegate void Delegate_OnResult_openDoor(CpAccessControl sender, string user, string password, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openDoor OnResult_openDoor
        {
            add{ OnResult_openDoor_Event.Register(value); }
            remove{ OnResult_openDoor_Event.UnRegister(value); }
        }
        /// <summary>
        /// The openDoorSteady, closeDoorSteady and resetDoorSteady results share this signature,
        /// but they are distinct delegate types, so each handler must be created as the type its
        /// event declares.
        /// </summary>
        public delegate void Delegate_OnResult_openDoorSteady(CpAccessControl sender, string user, string password, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openDoorSteady OnResult_openDoorSteady
        {
            add{ OnResult_openDoorSteady_Event.Register(value); }
            remove{ OnResult_openDoorSteady_Event.UnRegister(value); }
        }
        public delegate void Delegate_OnResult_closeDoorSteady(CpAccessControl sender, string user, string password, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_closeDoorSteady OnResult_closeDoorSteady
        {
            add{ OnResult_closeDoorSteady_Event.Register(value); }
            remove{ OnResult_closeDoorSteady_Event.UnRegister(value); }
        }
        public delegate void Delegate_OnResult_resetDoorSteady(CpAccessControl sender, string user, string password, string doorNumber, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_resetDoorSteady OnResult_resetDoorSteady
        {
            add{ OnResult_resetDoorSteady_Event.Register(value); }
            remove{ OnResult_resetDoorSteady_Event.UnRegister(value); }
        }
        /// <summary>
        /// The all-doors results carry no door number, so returnVal is the third string argument
        /// rather than the fourth.
        /// </summary>
        public delegate void Delegate_OnResult_openAllDoors(CpAccessControl sender, string user, string password, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openAllDoors OnResult_openAllDoors
        {
            add{ OnResult_openAllDoors_Event.Register(value); }
            remove{ OnResult_openAllDoors_Event.UnRegister(value); }
        }
        public delegate void Delegate_OnResult_openAllDoorsSteady(CpAccessControl sender, string user, string password, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_openAllDoorsSteady OnResult_openAllDoorsSteady
        {
            add{ OnResult_openAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_openAllDoorsSteady_Event.UnRegister(value); }
        }
        public delegate void Delegate_OnResult_closeAllDoorsSteady(CpAccessControl sender, string user, string password, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_closeAllDoorsSteady OnResult_closeAllDoorsSteady
        {
            add{ OnResult_closeAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_closeAllDoorsSteady_Event.UnRegister(value); }
        }
        public delegate void Delegate_OnResult_resetAllDoorsSteady(CpAccessControl sender, string user, string password, string returnVal, Intel.UPNP.UPnPInvokeException e, object _Tag);
        public event Delegate_OnResult_resetAllDoorsSteady OnResult_resetAllDoorsSteady
        {
            add{ OnResult_resetAllDoorsSteady_Event.Register(value); }
            remove{ OnResult_resetAllDoorsSteady_Event.UnRegister(value); }
        }

        /// <summary>
        /// Removes the same sinks the constructor added, behind the same existence checks, so a
        /// variable that was never subscribed is not touched. base.Dispose runs before these
        /// removals.
        /// </summary>
        public override void Dispose()
        {
            base.Dispose();
            if (HasStateVariable_allDoorUnitAndReaderStates) _S.GetStateVariableObject("allDoorUnitAndReaderStates").OnModified -= allDoorUnitAndReaderStates_ModifiedSink;
            if (HasStateVariable_alertevent) _S.GetStateVariableObject("event").OnModified -= alertevent_ModifiedSink;
        }

        /// <summary>
        /// Reads the value by name on each access with no caching here. The (string) cast throws
        /// InvalidCastException for a value of another type and yields null for a null value.
        /// </summary>
        public string allDoorUnitAndReaderStates
        {
            get { return (string)_S.GetStateVariable("allDoorUnitAndReaderStates"); }
        }
        /// <summary>
        /// This is the value alertevent_ModifiedSink fires with, looked up under the device name
        /// "event".
        /// </summary>
        public string alertevent
        {
            get { return (string)_S.GetStateVariable("event"); }
        }
        /// <summary>
        /// True when a state variable object of this name exists. The constructor and Dispose use
        /// this to decide whether to touch OnModified at all.
        /// </summary>
        public bool HasStateVariable_allDoorUnitAndReaderStates
        {
            get { return _S.GetStateVariableObject("allDoorUnitAndReaderStates") != null; }
        }
        public bool HasStateVariable_alertevent
        {
            get { return _S.GetStateVariableObject("event") != null; }
        }

        /// <summary>
        /// Blocks inside _S.InvokeSync. The eight arguments are built before the call and read back
        /// by index afterwards, so their names and array order must match the action's argument
        /// list. If InvokeSync throws, the exception leaves this method and no out value reaches
        /// the caller.
        /// </summary>
        public void Sync_getAllReaderInfo(out string info0,out string info1,out string info2,out string info3,out string info4,out string info5,out string info6,out string info7)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[8];
            // "info" + i gives the name info0 for i = 0 up to info7 for i = 7, and each argument
            // starts as an empty string.
            for (int i = 0; i < Args.Length; i++) Args[i] = new Intel.UPNP.UPnPArgument("info" + i, (object)"");

            _S.InvokeSync("getAllReaderInfo", Args);
            // Each DataValue is cast to string; any argument the call did not replace still holds
            // the empty string set above.
            info0 = (string)Args[0].DataValue;
            info1 = (string)Args[1].DataValue;
            info2 = (string)Args[2].DataValue;
            info3 = (string)Args[3].DataValue;
            info4 = (string)Args[4].DataValue;
            info5 = (string)Args[5].DataValue;
            info6 = (string)Args[6].DataValue;
            info7 = (string)Args[7].DataValue;
        }
        /// <summary>
        /// This overload passes a null callback, so the result goes to OnResult_openDoor handlers,
        /// with callbackData handed to them as _Tag.
        /// </summary>
        public void openDoor(string user,string password,string doorNumber,object callbackData)
        {
            openDoor(user,password,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Builds the four arguments; the last one, "return", is seeded with an empty string for
        /// the reply to replace. The method then starts the call and returns at once. The array
        /// {_Tag, _Callback} is the tag the sinks unpack: index 0 goes back to handlers as _Tag,
        /// and index 1 selects the callback.
        /// </summary>
        public void openDoor(string user,string password,string doorNumber, object _Tag, Delegate_OnResult_openDoor _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
            Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

            // Both sinks are registered here. Sink_openDoor handles a completed call and
            // Error_Sink_openDoor a failed one, and each gets the packed tag array back.
            _S.InvokeAsync("openDoor", Args, new object[2]{_Tag,_Callback}, Sink_openDoor, Error_Sink_openDoor);
        }
        /// <summary>
        /// On success, a callback in slot 1 runs alone and OnResult_openDoor does not fire; without
        /// a callback, the event fires instead. For example, openDoor("u","p","2",tag) with reply
        /// "x" reaches handlers as (this,"u","p","2","x",null,tag).
        /// </summary>
        private void Sink_openDoor(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            // The cast assumes the tag is the two-element array built in openDoor. Any other tag
            // would throw InvalidCastException or IndexOutOfRangeException here.
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openDoor)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
            else
            OnResult_openDoor_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// On failure, the same callback-or-event choice applies, but the fourth string is replaced
        /// by the CreateObjectInstance value and e carries the failure, so handlers should test e
        /// before using returnVal.
        /// </summary>
        private void Error_Sink_openDoor(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openDoor)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_openDoor_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Same shape as openDoor, differing only in the action name and in its own sinks, delegate
        /// type and event.
        /// </summary>
        public void openDoorSteady(string user,string password,string doorNumber,object callbackData)
        {
            openDoorSteady(user,password,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Same four-argument layout as openDoor, with "return" at index 3 waiting for the reply.
        /// </summary>
        public void openDoorSteady(string user,string password,string doorNumber, object _Tag, Delegate_OnResult_openDoorSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
            Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("openDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_openDoorSteady, Error_Sink_openDoorSteady);
        }
        /// <summary>
        /// If slot 1 holds a callback, that callback alone receives the result; otherwise
        /// OnResult_openDoorSteady fires.
        /// </summary>
        private void Sink_openDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
            else
            OnResult_openDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The inputs come from Args[0] to Args[2], and the returned string is the
        /// CreateObjectInstance value rather than Args[3].
        /// </summary>
        private void Error_Sink_openDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_openDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_closeDoorSteady handlers.
        /// </summary>
        public void closeDoorSteady(string user,string password,string doorNumber,object callbackData)
        {
            closeDoorSteady(user,password,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Same argument layout and tag array as the other single-door actions; only the action
        /// name differs.
        /// </summary>
        public void closeDoorSteady(string user,string password,string doorNumber, object _Tag, Delegate_OnResult_closeDoorSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
            Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("closeDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_closeDoorSteady, Error_Sink_closeDoorSteady);
        }
        /// <summary>
        /// The returned string is read from Args[3], and the exception argument is null on this
        /// path.
        /// </summary>
        private void Sink_closeDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_closeDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
            else
            OnResult_closeDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// On the error path, e is passed through and the reply argument is not read.
        /// </summary>
        private void Error_Sink_closeDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_closeDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_closeDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_resetDoorSteady handlers.
        /// </summary>
        public void resetDoorSteady(string user,string password,string doorNumber,object callbackData)
        {
            resetDoorSteady(user,password,doorNumber,callbackData, null);
        }
        /// <summary>
        /// Same four arguments and two-element tag as the other single-door actions.
        /// </summary>
        public void resetDoorSteady(string user,string password,string doorNumber, object _Tag, Delegate_OnResult_resetDoorSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[4];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("doorNumber", (object)doorNumber);
            Args[3] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("resetDoorSteady", Args, new object[2]{_Tag,_Callback}, Sink_resetDoorSteady, Error_Sink_resetDoorSteady);
        }
        /// <summary>
        /// The callback, when present, replaces the event for this result, so registered
        /// OnResult_resetDoorSteady handlers are not called.
        /// </summary>
        private void Sink_resetDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_resetDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
            else
            OnResult_resetDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)Args[3].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The inputs come back from Args[0] to Args[2] together with the failure in e.
        /// </summary>
        private void Error_Sink_resetDoorSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_resetDoorSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_resetDoorSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_openAllDoors handlers.
        /// </summary>
        public void openAllDoors(string user,string password,object callbackData)
        {
            openAllDoors(user,password,callbackData, null);
        }
        /// <summary>
        /// There are only three arguments and no door number, so "return" sits at index 2 and the
        /// sinks read the reply from Args[2].
        /// </summary>
        public void openAllDoors(string user,string password, object _Tag, Delegate_OnResult_openAllDoors _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[3];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("openAllDoors", Args, new object[2]{_Tag,_Callback}, Sink_openAllDoors, Error_Sink_openAllDoors);
        }
        /// <summary>
        /// The returned string is read from Args[2], not Args[3], because the argument array is one
        /// shorter here.
        /// </summary>
        private void Sink_openAllDoors(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoors)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
            else
            OnResult_openAllDoors_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// User and password come from Args[0] and Args[1], and the CreateObjectInstance value
        /// takes the place of Args[2].
        /// </summary>
        private void Error_Sink_openAllDoors(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoors)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_openAllDoors_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_openAllDoorsSteady handlers.
        /// </summary>
        public void openAllDoorsSteady(string user,string password,object callbackData)
        {
            openAllDoorsSteady(user,password,callbackData, null);
        }
        /// <summary>
        /// Same three-argument layout as openAllDoors.
        /// </summary>
        public void openAllDoorsSteady(string user,string password, object _Tag, Delegate_OnResult_openAllDoorsSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[3];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("openAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_openAllDoorsSteady, Error_Sink_openAllDoorsSteady);
        }
        /// <summary>
        /// The callback-or-event choice is the same as in the other sinks, with the reply taken
        /// from Args[2].
        /// </summary>
        private void Sink_openAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
            else
            OnResult_openAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// On failure, e is passed through and the reply argument is not read.
        /// </summary>
        private void Error_Sink_openAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_openAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_openAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_closeAllDoorsSteady handlers.
        /// </summary>
        public void closeAllDoorsSteady(string user,string password,object callbackData)
        {
            closeAllDoorsSteady(user,password,callbackData, null);
        }
        /// <summary>
        /// Same three arguments; only the action name and the sinks differ from openAllDoors.
        /// </summary>
        public void closeAllDoorsSteady(string user,string password, object _Tag, Delegate_OnResult_closeAllDoorsSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[3];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("closeAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_closeAllDoorsSteady, Error_Sink_closeAllDoorsSteady);
        }
        /// <summary>
        /// Reads the reply from Args[2] and passes null as the exception.
        /// </summary>
        private void Sink_closeAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_closeAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
            else
            OnResult_closeAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// Passes the failure in e and substitutes the CreateObjectInstance value for the reply.
        /// </summary>
        private void Error_Sink_closeAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_closeAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_closeAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
        /// <summary>
        /// Passes a null callback, so the result reaches OnResult_resetAllDoorsSteady handlers.
        /// </summary>
        public void resetAllDoorsSteady(string user,string password,object callbackData)
        {
            resetAllDoorsSteady(user,password,callbackData, null);
        }
        /// <summary>
        /// Same three-argument layout; the action started here is "resetAllDoorsSteady".
        /// </summary>
        public void resetAllDoorsSteady(string user,string password, object _Tag, Delegate_OnResult_resetAllDoorsSteady _Callback)
        {
            Intel.UPNP.UPnPArgument[] Args = new Intel.UPNP.UPnPArgument[3];
            Args[0] = new Intel.UPNP.UPnPArgument("user", (object)user);
            Args[1] = new Intel.UPNP.UPnPArgument("password", (object)password);
            Args[2] = new Intel.UPNP.UPnPArgument("return", (object)"");

            _S.InvokeAsync("resetAllDoorsSteady", Args, new object[2]{_Tag,_Callback}, Sink_resetAllDoorsSteady, Error_Sink_resetAllDoorsSteady);
        }
        /// <summary>
        /// With a callback in slot 1 only the callback runs; otherwise OnResult_resetAllDoorsSteady
        /// fires.
        /// </summary>
        private void Sink_resetAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, object RetVal, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_resetAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
            else
            OnResult_resetAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)Args[2].DataValue, null, ___TAG[0]);
        }
        /// <summary>
        /// The error path gives the handler user, password, the CreateObjectInstance value, e and
        /// the caller's tag.
        /// </summary>
        private void Error_Sink_resetAllDoorsSteady(Intel.UPNP.UPnPService sender, string MethodName, Intel.UPNP.UPnPArgument[] Args, Intel.UPNP.UPnPInvokeException e, object _Tag)
        {
            object[] ___TAG = (object[]) _Tag;
            if (___TAG[1] != null)
                ((Delegate_OnResult_resetAllDoorsSteady)___TAG[1]).Invoke(this,(string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
            else
            OnResult_resetAllDoorsSteady_Event.Fire(this, (string)Args[0].DataValue,(string)Args[1].DataValue,(string)UPnPService.CreateObjectInstance(typeof(string),null), e, ___TAG[0]);
        }
    }
}
