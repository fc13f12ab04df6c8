/*
 * Tracks networked door access controllers found by UPnP discovery, sends door commands to them,
 * and forwards their results and pushed events to client code through its public events. Call init
 * first: it builds the discovery point and the synchronized tables that every other method reads.
 * Discovery feeds AddDeviceController, which hands the device to a thread-pool worker; that worker
 * calls back AddDevicesToController, which stores the controller, attaches result and event
 * handlers to its services and subscribes. Client messages reach getMsgFromClient and become
 * service calls whose replies return through the OnResult sinks into accessActionCallback. Failed
 * subscriptions end in reset, which drops the controller and restarts discovery so it can be found
 * again.
 */
using System;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Intel.UPNP;
using System.IO;
using System.Timers;
using Mivibex.Lib;
using PelneMex;
namespace com.mivibex.BeltaLin
{
    /// <summary>
    /// Raises its events from discovery callbacks, thread-pool work items, timer callbacks and
    /// dedicated background threads, so a subscriber may be called on any thread and should not
    /// assume the calling thread of init or getMsgFromClient.
    /// </summary>
    public class MiviBexAccessCtrlManager
    {
        /// <summary>
        /// Name of the event log source for this component; not read by the code below.
        /// </summary>
        public static string EVT_LOG = "TxAccessMgrLog";
        /// <summary>
        /// Application name passed as the first argument to every CommonLib.logDebugInfo and
        /// CommonLib.logError call here.
        /// </summary>
        public static string APPNAME = "TxAccessMgr";
        /// <summary>
        /// Folder name passed with APPNAME to CommonLib.logDebugInfo.
        /// </summary>
        public static string LOG_DIR_NAME = "BeltaLin";

        // Make queue of events greater than expected
        // max number of events at any given time.
        public static readonly int EVENT_QUEUE_MAX_SIZE = 500;

        // To update once in a while out of the
        // oldest # of events. This value represents that
        // # of oldest elements in the _mAccessEvents queue.
        public static readonly int NUM_OLDEST_EVENTS_CLEAR = 30;

        /// <summary>
        /// Values run from NONE = 0 upward in declaration order, and getMsgFromClient casts the
        /// incoming MsgType straight to this enum, so inserting or reordering members changes what
        /// each received number means.
        /// </summary>
        [Serializable]
        public enum Enum_AccessActions
        {
            /// <summary>
            /// The first eight actions after NONE are commands sent to a controller; the ACCESS_*
            /// members describe card and button events and are only turned into text by
            /// getAlertDescription; DISCOVER and CONNECTION_RESET are handled locally by
            /// getMsgFromClient.
            /// </summary>
            NONE = 0,
            OPEN_DOOR,
            OPEN_DOOR_STEADY,
            CLOSE_DOOR_STEADY,
            OPEN_ALL_DOORS,
            OPEN_ALL_DOORS_STEADY,
            CLOSE_ALL_DOORS_STEADY,
            RESET_DOOR_STEADY,
            RESET_ALL_DOORS_STEADY,
            ACCESS_GRANTED,
            ACCESS_GRANTED_WITH_THREAT,
            ACCESS_DENIED,
            ACCESS_DENIED_UNKNOWN_BADGE,
            ACCESS_BUTTON,
            ACCESS_USER,
            ACCESS_BUTTON_DENIED,
            ACCESS_RESET,
            DISCOVER,
            CONNECTION_RESET
        };

        /// <summary>
        /// Channel sent with every command built from a client message, because getMsgFromClient
        /// does not take a channel from the message.
        /// </summary>
        public static string DEFAULT_CHANNEL = "0";
        /// <summary>
        /// Reply and status texts; none of them is compared inside this class.
        /// </summary>
        public static string RETVAL_OK = "OK";
        public static string ACCESS_CMD_OK = "SET EFFECTIVE MODE";
        public static string DOOR_OPEN_OK = "OPENTIME";
        public static string UNIT_RUNNING = "RUNNING";
        public static string WRONG_CHANNEL = "WRONG CHANNEL";
        public static string NO_DU_DEFINED = "NO DOORUNITS DEFINED";
        public static string DU_NOT_AVAILABLE = "DU IS NOT AVAILABLE";
        public static string DOORNUM_NOT_DEFINED = "CONTROL POINT IS NOT DEFINED";
        public static string OP_NOT_ALLOWED = "NO ACCESS";
        public static string AUTHENTICATION_ERROR = "AUTHENTICATION ERROR";
        public static string CMD_EXCEPTION = "ERROR";

        /// <summary>
        /// Root folder for the error and debug logs that logError and logDebugMsg write under a
        /// logs subfolder; it lives in the machine-wide common application data folder, so all
        /// users of the machine share it.
        /// </summary>
        public static string mAppDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                            "MiviBex", "BeltaLin");

        //class members
        private AccessControllerDiscovery mControlPt;
        /// <summary>
        /// Backing field of htSerialNumDeviceIP: serial number with hyphens removed, mapped to the
        /// host authority string under which the controller was discovered.
        /// </summary>
        private Hashtable _mHTSerialNumDeviceIP;
        /// <summary>
        /// Known controllers keyed by the host authority of their base URL (host, plus port when it
        /// is not the default); every method that takes a deviceIP uses this same key. Values are
        /// DeviceController objects.
        /// </summary>
        private Hashtable mHTDeviceCtrl;

        /// <summary>
        /// Only one timer is held, so a second renewal failure replaces the timer of the first even
        /// when the two come from different controllers.
        /// </summary>
        private System.Threading.Timer mEventSubscriptionTimer;

        /// <summary>
        /// Argument passed to every _subscribe call on a service.
        /// </summary>
        private readonly int SUBSCRIPTION_TIMEOUT = 200;
        /// <summary>
        /// Delay in milliseconds before the one-shot resubscribe timer fires after a periodic
        /// renewal failure.
        /// </summary>
        private readonly int SUBSCRIPTION_TIMER_INITIAL_START_TIME = 20000; //20 seconds
        private readonly int SUBSCRIPTION_TIMER_INTERVAL = 60000; // 1 min
        /// <summary>
        /// Limit on the counter in EventSubscriptionTimerElapsed; the subscribe that pushes the
        /// counter above this value resets the controller.
        /// </summary>
        private readonly int MAX_CONSECUTIVE_SUBSCRIBES = 5;

        /// <summary>
        /// Single counter shared by all controllers, not one per device.
        /// </summary>
        private int mEventSubscriptionCtr = 0;

        /// <summary>
        /// Credentials set by setLogin; handed to each population worker and used for every command
        /// to a CpAccessControl_400 service.
        /// </summary>
        private loginInfo mLogin;
        /// <summary>
        /// Static, so every instance shares it, and each call to init replaces it with a new empty
        /// synchronized table.
        /// </summary>
        public static Hashtable htRecentEvents;
        /// <summary>
        /// Created by init with EVENT_QUEUE_MAX_SIZE as its starting capacity; a Queue&lt;T&gt;
        /// grows past its starting capacity on its own.
        /// </summary>
        public static Queue<string> eventQueue;

        #region External Notifications
        /// <summary>
        /// Raised when a new controller serial number is seen and again for each stored controller
        /// on a DISCOVER request.
        /// </summary>
        public event EventHandler<EventArgs> OnDeviceControllerDiscovered;
        /// <summary>
        /// Raised when a controller is removed after discovery loses it or after a subscription
        /// failure.
        /// </summary>
        public event EventHandler<EventArgs> OnDeviceControllerRemoved;
        /// <summary>
        /// Carries the controller key and its door reader list once the controller has been stored,
        /// and again on each DISCOVER request.
        /// </summary>
        public event EventHandler<EventArgs> OnDeviceListAvailable;
        /// <summary>
        /// Carries command results from accessActionCallback and parsed card events from
        /// AccessCardEventParsedHandler.
        /// </summary>
        public event EventHandler<EventArgs> OnAccessEvent;
        /// <summary>
        /// Carries VZAlert objects built by sendDeviceAlert; callers check that it has a subscriber
        /// before calling sendDeviceAlert.
        /// </summary>
        public event EventHandler<EventArgs> OnAccessEventAlert;

        #endregion
        #region Constructor
        /// <summary>
        /// Does nothing; init must run before any other member, since they rely on the objects it
        /// creates.
        /// </summary>
        public MiviBexAccessCtrlManager()
        {

        }
        #endregion

        #region Public Methods
        /*************************************************
         * Allows initialization of components outside
         * of the class constructor
         *************************************************/
        public void init()
        {
            //initialize controller discovery
            mControlPt = new AccessControllerDiscovery();

            //register for discovery notifications
            mControlPt.OnAddedDevice += new AccessControllerDiscovery.DiscoveryHandler(AddDeviceController);
            // Both handlers are attached before discovery starts, so no device found by a later
            // Start or ReScan call is missed.
            mControlPt.OnRemovedDevice += new AccessControllerDiscovery.DiscoveryHandler(RemoveDeviceController);

            //initalize device controller hashtable
            Hashtable ht = new Hashtable();
            // Synchronized wrappers because the tables are written from discovery callbacks and
            // worker threads and read from client calls.
            mHTDeviceCtrl = Hashtable.Synchronized(ht);

            Hashtable htSerialNum = new Hashtable();
            // Assigned through the htSerialNumDeviceIP property, which stores it in
            // _mHTSerialNumDeviceIP.
            htSerialNumDeviceIP = Hashtable.Synchronized(htSerialNum);

            //init hash of recent events keyed by device ip
            Hashtable htEvents = new Hashtable();
            htRecentEvents = Hashtable.Synchronized(htEvents);

            // Sized at EVENT_QUEUE_MAX_SIZE up front.
            eventQueue = new Queue<string>(EVENT_QUEUE_MAX_SIZE);

            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "init()", "Initializing");
        }


        /// <summary>
        /// Drops each given controller from both tables and restarts discovery once if at least one
        /// non-empty key was processed. Example: for ["", "x"] the empty entry is skipped, "x" is
        /// removed from both tables, numResets is 1 and mControlPt.Start runs; for [""] nothing
        /// happens. Does nothing before init has created mControlPt.
        /// </summary>
        public void reset(string[] ldeviceIP)
        {
            if ((mControlPt != null) && (ldeviceIP.Length > 0))
            {
                int numResets = 0;
                foreach (string deviceIP in ldeviceIP)
                {
                    if (string.IsNullOrEmpty(deviceIP).Equals(false))
                    {
                        // The controller's handlers are detached and its device disposed before
                        // the serial entry goes, and removing the serial entry is what lets
                        // AddDeviceController accept the same controller again when discovery
                        // reports it.
                        removeDeviceFromHT(deviceIP);
                        removeSerialNumFromHT(deviceIP);
                        numResets++;
                    }
                }
                if (numResets > 0)
                {
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "reset()", "SCP Start");
                    mControlPt.Start();
                }
            }
        }

        /// <summary>
        /// Shutdown path: detaches handlers from every stored controller and disposes their
        /// devices; an InvalidOperationException is logged rather than thrown to the caller.
        /// </summary>
        public void finish()
        {
            try
            {
                RemoveDevices();
            }
            catch (InvalidOperationException e)
            {
                logError("finish()", e);
            }
        }

        /// <summary>
        /// Detaches the first service of every stored controller and force-disposes its device, but
        /// leaves the entries themselves in mHTDeviceCtrl and htSerialNumDeviceIP.
        /// </summary>
        public void RemoveDevices()
        {
            DictionaryEntry[] dictArray = new DictionaryEntry[mHTDeviceCtrl.Count];

            // Entries are copied into an array first so the loop walks a snapshot rather than the
            // live table.
            mHTDeviceCtrl.CopyTo(dictArray, 0);
            foreach (DictionaryEntry dictEntry in dictArray)
            {
                DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[dictEntry.Key];
                if (devCtrl != null)
                {
                    // Only the first service in serviceList is detached here.
                    CpAccessControl srvc = (CpAccessControl)devCtrl.serviceList[0];
                    if (srvc != null)
                    {
                        RemoveDelegatesFromService(srvc);
                    }
                    try
                    {
                        // A NullReferenceException from disposal is logged and the loop goes on
                        // with the next controller.
                        mControlPt.ForceDisposeDevice(devCtrl.device);
                    }
                    catch (NullReferenceException nulex)
                    {
                        logError("RemoveDevices()", nulex);
                    }
                }
            }
        }
        /// <summary>
        /// Ignores any argument that is not a loginInfo, so a null or wrong type keeps the previous
        /// credentials.
        /// </summary>
        public void setLogin(object info)
        {
            loginInfo loginInfo = info as loginInfo;
            if (loginInfo != null)
            {
                mLogin = loginInfo;
            }
        }

        /// <summary>
        /// Starts the discovery point; devices it finds arrive through AddDeviceController.
        /// </summary>
        public void discover()
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "Discover()", "Starting discovery");
            mControlPt.Start();
        }

        /// <summary>
        /// Replays the current state for a client: for each stored controller it raises the
        /// discovered event and then the device list event, and finally queues a network rescan so
        /// controllers not yet stored can be found.
        /// </summary>
        public void discoveryRequest()
        {
            // Both events are raised with a null sender.
            foreach (DictionaryEntry kvp in mHTDeviceCtrl)
            {
                DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[kvp.Key];
                DeviceControllerEventArgs devArgs = new DeviceControllerEventArgs(devCtrl.device);
                if (OnDeviceControllerDiscovered != null)
                {
                    OnDeviceControllerDiscovered(null, devArgs);
                }
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "dicoveryRequest()", devArgs.deviceIP + ": Sent device controller discovered");

                // The table key, that is the host authority, is sent as the device identifier.
                DeviceListAvailableEventArgs dlArgs = new DeviceListAvailableEventArgs(kvp.Key.ToString(), devCtrl.doorReaders);
                if (OnDeviceListAvailable != null)
                {
                    OnDeviceListAvailable(null, dlArgs);
                }
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "discoveryRequest()", string.Join(" ", dlArgs.doorReaders.ConvertAll(r => "Door " + r.index + ": " + r.mode).ToArray()));

            }

            //Request list of controllers
            ThreadPool.QueueUserWorkItem(new WaitCallback(rescan));
        }
        //Rescan for controllers
        public void rescan(Object stateInfo)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "rescan()", "Doing network rescan");
            // Runs on a thread-pool thread when queued by discoveryRequest; the stateInfo argument
            // is not used.
            mControlPt.ReScan();
        }

        /// <summary>
        /// Entry point for messages from the client application; anything that is not an
        /// AccessMgrMsg is ignored after the log line.
        /// </summary>
        public void getMsgFromClient(object msg)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "getMsgFromClient", "Rxed msg from client app");
            AccessMgrMsg accessMsg = msg as AccessMgrMsg;
            if (accessMsg != null)
            {
                // MsgType is cast straight to Enum_AccessActions, so its numeric value must match
                // the enum's order.
                switch ((Enum_AccessActions)accessMsg.MsgType)
                {
                    case Enum_AccessActions.DISCOVER:
                        discoveryRequest();
                        break;
                    // A connection reset is handled as a one-element reset, which drops the
                    // controller and restarts discovery.
                    case Enum_AccessActions.CONNECTION_RESET:
                        CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "getMsgFromClient()", "Rcvd Refresh Command for " + accessMsg.DeviceIP);
                        string[] aDeviceIP = new string[1];
                        aDeviceIP[0] = accessMsg.DeviceIP;
                        reset(aDeviceIP);
                        break;
                    default:
                        // Every other value, including card event types and NONE, goes to
                        // doAccessAction, where unsupported actions are only logged.
                        doAccessAction((Enum_AccessActions)accessMsg.MsgType, accessMsg.DeviceIP, DEFAULT_CHANNEL,
                                        accessMsg.DoorUnitNum, accessMsg.DoorReaderIndex,
                                        accessMsg.UserName, accessMsg.Password);
                        break;
                }
            }
        }
        #endregion

        /// <summary>
        /// Sends one command to the controller stored under deviceIP and returns at once; the reply
        /// arrives later through the OnResult sinks. Unknown keys do nothing. The kind of the first
        /// service decides the call form: CpAccessControl_200 takes the door index and the given
        /// credentials as they are, CpAccessControl_400 takes a channel, door unit and reader and
        /// uses the credentials from setLogin.
        /// </summary>
        public void doAccessAction(Enum_AccessActions action, string deviceIP, string channelNum, string doorUnitNum, string doorIndex, string username, string password)
        {
            if (mHTDeviceCtrl.ContainsKey(deviceIP))
            {
                DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[deviceIP];
                // Created before the service kind is checked; the service passes it back with the
                // reply.
                AsyncCallbackData asyncData = new AsyncCallbackData(deviceIP);
                if (devCtrl.serviceList[0] is CpAccessControl_200)
                {
                    CpAccessControl_200 srvc = devCtrl.serviceList[0] as CpAccessControl_200;

                    doAccessAction_200(srvc, asyncData, action, deviceIP, doorIndex, username, password);
                }
                else if (devCtrl.serviceList[0] is CpAccessControl_400)
                {
                    CpAccessControl_400 srvc = devCtrl.serviceList[0] as CpAccessControl_400;
                    int absDoorUnitIndex, absReaderIndex;
                    // The absolute reader index is split into door unit and reader within that
                    // unit. Example: doorIndex "5" gives door unit 2 and reader 1. Convert.ToInt32
                    // turns a null string into 0 and throws FormatException on text that is not a
                    // number.
                    setDoorUnitIndexAndRelativeReaderIndex(Convert.ToInt32(doorIndex), out absDoorUnitIndex, out absReaderIndex);
                    // The username and password arguments are not used on this branch; mLogin must
                    // have been set by setLogin before any command reaches a CpAccessControl_400
                    // service, or reading its fields throws.
                    doAccessAction_400(srvc, asyncData, action, deviceIP, channelNum, absDoorUnitIndex.ToString(), absReaderIndex.ToString(), mLogin.username, mLogin.password);

                }
            }
        }

        /// <summary>
        /// Maps each command action to the matching CpAccessControl_200 call; single-door actions
        /// pass doorIndex, all-door actions pass only credentials and the callback data.
        /// </summary>
        private void doAccessAction_200(CpAccessControl_200 srvc, AsyncCallbackData asyncData, Enum_AccessActions action, string deviceIP, string doorIndex, string username, string password)
        {
            switch (action)
            {
                case Enum_AccessActions.OPEN_DOOR:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open door cmd");
                    srvc.openDoor(username, password, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.OPEN_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open door steady cmd");
                    srvc.openDoorSteady(username, password, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.CLOSE_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending close door steady");
                    srvc.closeDoorSteady(username, password, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.OPEN_ALL_DOORS:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open all doors");
                    srvc.openAllDoors(username, password, asyncData);
                    break;
                case Enum_AccessActions.OPEN_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open all doors steady");
                    srvc.openAllDoorsSteady(username, password, asyncData);
                    break;
                case Enum_AccessActions.CLOSE_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending close all doors steady");
                    srvc.closeAllDoorsSteady(username, password, asyncData);
                    break;
                case Enum_AccessActions.RESET_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending reset door");
                    srvc.resetDoorSteady(username, password, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.RESET_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending reset all doors");
                    srvc.resetAllDoorsSteady(username, password, asyncData);
                    break;
                // Card and button event types, NONE and any other value fall through to this log
                // line, and no command is sent.
                default:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Action not supported at this time");
                    break;
            }
        }

        /// <summary>
        /// Same mapping as doAccessAction_200, with the channel added to every call and the door
        /// unit added to every single-door call.
        /// </summary>
        private void doAccessAction_400(CpAccessControl_400 srvc, AsyncCallbackData asyncData, Enum_AccessActions action, string deviceIP, string channelNum, string doorUnitNum, string doorIndex, string username, string password)
        {
            // Logs the resolved channel, door unit and reader before the call so a failed command
            // can be matched to its target.
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction_400",
                                   "Channel: " + channelNum + " DU: " + doorUnitNum + " Reader: " + doorIndex);
            switch (action)
            {
                case Enum_AccessActions.OPEN_DOOR:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open door cmd");
                    srvc.openDoor(username, password, channelNum, doorUnitNum, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.OPEN_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open door steady cmd");
                    srvc.openDoorSteady(username, password, channelNum, doorUnitNum, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.CLOSE_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending close door steady");
                    srvc.closeDoorSteady(username, password, channelNum, doorUnitNum, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.OPEN_ALL_DOORS:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open all doors");
                    srvc.openAllDoors(username, password, channelNum, asyncData);
                    break;
                case Enum_AccessActions.OPEN_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending open all doors steady");
                    srvc.openAllDoorsSteady(username, password, channelNum, asyncData);
                    break;
                case Enum_AccessActions.CLOSE_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending close all doors steady");
                    srvc.closeAllDoorsSteady(username, password, channelNum, asyncData);
                    break;
                case Enum_AccessActions.RESET_DOOR_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending reset door");
                    srvc.resetDoorSteady(username, password, channelNum, doorUnitNum, doorIndex, asyncData);
                    break;
                case Enum_AccessActions.RESET_ALL_DOORS_STEADY:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Sending reset all doors");
                    srvc.resetAllDoorsSteady(username, password, channelNum, asyncData);
                    break;
                default:
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "doAccessAction()", "Action not supported at this time");
                    break;
            }
        }
        /// <summary>
        /// Inverse of setDoorUnitIndexAndRelativeReaderIndex with two reader slots per door unit.
        /// Example: door unit 2, reader 1 gives 2 * 2 + 1 = 5.
        /// </summary>
        public static int getAbsDoorReaderIndex(int doorUnitIndex, int relativeReaderIndex)
        {
            return ((2 * doorUnitIndex) + relativeReaderIndex);
        }
        public static void setDoorUnitIndexAndRelativeReaderIndex(int absReaderIndex, out int doorUnitIndex, out int relativeReaderIndex)
        {
            // Math.DivRem returns the quotient as the door unit and sets the remainder as the
            // reader. Example: 5 gives unit 2 and reader 1, and 4 gives unit 2 and reader 0.
            doorUnitIndex = Math.DivRem(absReaderIndex, 2, out relativeReaderIndex);
        }
        
        /// <summary>
        /// Records a successful command in the stored reader list of its controller so that later
        /// device list events show the current mode. An in-range DoorIndex updates that one reader,
        /// -1 updates every reader, and any other index or unknown controller changes nothing.
        /// </summary>
        private void updateDoorReaderInfo(object info)
        {
            AccessCommandEventArgs cmdObj = info as AccessCommandEventArgs;
            if ((cmdObj != null) && mHTDeviceCtrl.ContainsKey(cmdObj.DeviceIP))
            {
                DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[cmdObj.DeviceIP];
                if (devCtrl != null)
                {
                    DoorReaderInfo readerInfo;
                    // The range check comes before the index is used, so a reader list shorter
                    // than the reported index is left untouched.
                    if ((cmdObj.DoorIndex >= 0) && (devCtrl.doorReaders.Count > cmdObj.DoorIndex))
                    {
                        readerInfo = devCtrl.doorReaders[(int)cmdObj.DoorIndex];
                        setReaderMode(readerInfo, cmdObj.Access_cmd_type);
                    }
                    else if (cmdObj.DoorIndex == -1)
                    {
                        //update state of both readers because action was on both doors at once
                        foreach (var item in devCtrl.doorReaders)
                        {
                            // Called only from accessActionCallback, and only for results whose
                            // ReturnVal is true.
                            readerInfo = item;
                            setReaderMode(readerInfo, cmdObj.Access_cmd_type);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Returns true when the key was present and has been removed from mHTDeviceCtrl, false
        /// when it was absent or a NullReferenceException occurred during cleanup. Handlers are
        /// detached before the device is disposed, so the disposed device's replies and pushed
        /// events no longer reach this manager.
        /// </summary>
        private bool removeDeviceFromHT(string deviceIP)
        {
            try
            {
                if (mHTDeviceCtrl.ContainsKey(deviceIP))
                {
                    DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[deviceIP];
                    if (devCtrl != null)
                    {
                        // Only the first service is detached, matching the other cleanup paths.
                        CpAccessControl service = devCtrl.serviceList[0];
                        if (service != null)
                        {
                            RemoveDelegatesFromService(service);
                        }
                        if (mControlPt != null)
                        {
                            mControlPt.ForceDisposeDevice(devCtrl.device);
                        }
                    }
                    // Runs even when the stored value is null, so a null entry is still cleared.
                    mHTDeviceCtrl.Remove(deviceIP);
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "removeDeviceFromHT()", "Removed " + deviceIP);
                    return true;
                }
            }
            catch (NullReferenceException nulex)
            {
                logError("removeDeviceFromHT", nulex);
                return false;
            }
            return false;
        }

        /// <summary>
        /// Finds the serial number whose stored host equals deviceIP by scanning every entry, and
        /// removes only the first match; null or empty input and hosts with no entry do nothing.
        /// </summary>
        private void removeSerialNumFromHT(string deviceIP)
        {
            if (string.IsNullOrEmpty(deviceIP).Equals(false))
            {
                string serialNum = null;
                // The key is removed after the loop ends, because changing a Hashtable while
                // enumerating it throws.
                foreach (DictionaryEntry de in htSerialNumDeviceIP)
                {
                    if (de.Value.ToString().Equals(deviceIP))
                    {
                        serialNum = de.Key.ToString();
                        break;
                    }
                }
                if (serialNum != null)
                {
                    htSerialNumDeviceIP.Remove(serialNum);
                }
            }
        }
        /// <summary>
        /// Sets a reader's displayed mode from the command that succeeded on it; a null reader or
        /// an action with no case here leaves the mode as it was.
        /// </summary>
        private void setReaderMode(DoorReaderInfo readerInfo, Enum_AccessActions access_cmd_type)
        {
            if (readerInfo != null)
            {
                switch (access_cmd_type)
                {
                    // Steady close actions lock the reader, steady open actions hold it open.
                    case Enum_AccessActions.CLOSE_DOOR_STEADY:
                    case Enum_AccessActions.CLOSE_ALL_DOORS_STEADY:
                        readerInfo.mode = LorlaTra.CamData.DoorReaderMode.Close;
                        break;
                    case Enum_AccessActions.OPEN_DOOR_STEADY:
                    case Enum_AccessActions.OPEN_ALL_DOORS_STEADY:
                        readerInfo.mode = LorlaTra.CamData.DoorReaderMode.Open;
                        break;
                    // A momentary open and both resets all leave the reader in Card mode, meaning
                    // normal badge control.
                    case Enum_AccessActions.OPEN_DOOR:
                    case Enum_AccessActions.OPEN_ALL_DOORS:
                    case Enum_AccessActions.RESET_DOOR_STEADY:
                    case Enum_AccessActions.RESET_ALL_DOORS_STEADY:
                        readerInfo.mode = LorlaTra.CamData.DoorReaderMode.Card;
                        break;
                }
            }
        }

        /// <summary>
        /// Common path for every command reply. The steps run in a fixed order: the client gets the
        /// result first, then an alert if the command failed, and only a successful result updates
        /// the stored reader mode. An exception in the reply is logged but does not stop the result
        /// being built and sent.
        /// </summary>
        private void accessActionCallback(AccessActionCallbackArgs args)
        {
            // A transport exception only gets logged here; whether the command counts as failed is
            // decided later from ReturnVal.
            if (args.ex != null)
            {
                logError("accessActionCallback()", args.ex);
            }
            AccessCommandEventArgs AccessArgs = null;
            try
            {
                // AccessArgs is assigned before setReaderNum and interpretCmdStatus run, so if
                // either of those throws, the client still receives the partly filled object.
                AccessArgs = new AccessCommandEventArgs(args.deviceIP, args.doorNumber, args.returnVal, args.actionType);
                AccessArgs.setReaderNum(args.doorUnitNumber, args.doorNumber);
                // Derives the status from the reply text; the ReturnVal tests below depend on this
                // call.
                AccessArgs.interpretCmdStatus(args.returnVal);
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "accessActionCallback()", "Rxed access cmd response from: " + args.deviceIP + " DU: " + args.doorUnitNumber + " Reader: " + args.doorNumber + " - " + args.returnVal);
            }
            catch (Exception e)
            {
                // Any failure while building the arguments is logged here and not thrown back into
                // the service that delivered the reply.
                logError("accessActionCallback()", e);
            }

            ///send action result to external client
            if ((OnAccessEvent != null) && (AccessArgs != null))
            {
                // Sent with a null sender, like the other events from this class.
                OnAccessEvent(null, AccessArgs);
            }

            //send result alert to external client
            if ((OnAccessEventAlert != null) && (AccessArgs != null) && (AccessArgs.ReturnVal.Equals(false)))
            {
                // sendDeviceAlert invokes OnAccessEventAlert without a null check of its own,
                // which is why the subscriber check sits in this condition.
                sendDeviceAlert(AccessArgs);
            }
            //update door state
            if ((AccessArgs != null) && (AccessArgs.ReturnVal.Equals(true)))
            {
                // Failed commands leave the stored reader mode unchanged.
                updateDoorReaderInfo(AccessArgs);
            }
        }

        #region UPnP Discovery Events
        //Adds/Removes a device from the internal list
        private void AddDeviceController(AccessControllerDiscovery sender, UPnPDevice d)
        {
            // Accepts only devices whose model description contains "access controller" in any
            // letter case. A controller is stored once per serial number, and further reports of
            // that serial are ignored until reset removes it. A NullReferenceException, such as
            // from a device without a description or serial, is logged and the device is skipped.
            try
            {
                if (d.ModelDescription.ToLower().Contains("access controller"))
                {
                    // The authority of the base URL becomes the key in mHTDeviceCtrl and the
                    // deviceIP passed everywhere else.
                    String host = d.BaseURL.Authority;
                    String serialnum = d.SerialNumber;
                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "AddDeviceController()", "Discovered " + host);

                    //remove hyphens in serial num
                    StringBuilder sb = new StringBuilder();
                    // Hyphens are dropped so that formats differing only in dashes map to the same
                    // key. Example: "AB-12-CD" becomes "AB12CD".
                    string[] firstSplit = serialnum.Split(new string[] { "-" }, StringSplitOptions.RemoveEmptyEntries);
                    foreach (var item in firstSplit)
                    {
                        sb.Append(item);
                    }
                    serialnum = sb.ToString();

                    //Check if the controller exists in the hash table
                    if (htSerialNumDeviceIP.ContainsKey(serialnum).Equals(false))
                    {
                        // Recorded before the controller is populated, so a repeat discovery
                        // arriving while the worker is still running is ignored instead of
                        // starting a second worker.
                        htSerialNumDeviceIP.Add(serialnum, host);

                        // The discovered event goes out now, before the controller has been
                        // stored, so a client can see a controller that doActionAction calls still
                        // ignore for a short time.
                        DeviceControllerEventArgs args = new DeviceControllerEventArgs(d);
                        args.EventType = DeviceControllerEventArgs.EnumEventType.CONTROLLER_ADDED;
                        //send new device controller discovered event
                        if (OnDeviceControllerDiscovered != null)
                        {
                            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "AddDeviceController", "Sending dev ctrl discovered event");
                            OnDeviceControllerDiscovered(new object(), args);
                        }

                        string outString = DateTime.Now.ToLongTimeString() + " +" + DateTime.Now.Millisecond + " Discovered " + host;
                        // The worker starts only when this host has no stored controller yet.
                        if (mHTDeviceCtrl.ContainsKey(host).Equals(false))
                        {
                            // The worker gets the device, its host key and the current
                            // credentials, and reports the finished controller through
                            // OnDevicesAddedToController.
                            var worker = new PopulateDeviceControllers(d, host);
                            worker.Login = mLogin;
                            // AddDevicesToController stores the controller and subscribes to its
                            // services once the worker raises this event.
                            worker.OnDevicesAddedToController += AddDevicesToController;
                            //Do worker thread instead
                            ThreadPool.QueueUserWorkItem(new WaitCallback(worker.addDeviceToCollection));
                        }
                    }
                }
            }
            catch (NullReferenceException nex)
            {
                // Logs through CommonLib into mAppDataPath rather than through this class's
                // logError.
                CommonLib.logError(APPNAME, mAppDataPath, "AddDeviceController", nex);
            }
        }

        /******************************************************
         * Special case for behaviour when device disconnects
         * unexpectedly - in most cases we do not get a byebye
         * notification
         *******************************************************/
        private void RemoveDeviceController(AccessControllerDiscovery sender, UPnPDevice d)
        {
            // Removal is keyed by the same base URL authority as discovery; a device not in the
            // table raises no event.
            String deviceIP = d.BaseURL.Authority;
            if (mHTDeviceCtrl.ContainsKey(deviceIP))
            {
                // Only mHTDeviceCtrl is changed here; the serial number entry stays in
                // htSerialNumDeviceIP.
                mHTDeviceCtrl.Remove(deviceIP);
                sendDeviceControllerRemovedMsg(d);
            }
        }

        //Raise a event to notify that a device has been removed
        private void sendDeviceControllerRemovedMsg(UPnPDevice d)
        {
            // Builds a CONTROLLER_REMOVED event for the device and raises it; a null device does
            // nothing, and a NullReferenceException is logged.
            try
            {
                if (d != null)
                {
                    DeviceControllerEventArgs args = new DeviceControllerEventArgs(d);
                    args.EventType = DeviceControllerEventArgs.EnumEventType.CONTROLLER_REMOVED;
                    //send event to registered client
                    if (OnDeviceControllerRemoved != null)
                    {
                        // The debug line is written only when a subscriber exists.
                        OnDeviceControllerRemoved(new object(), args);
                        CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "RemoveDeviceController", "Removed device " + d.BaseURL.Authority);
                    }
                }
            }
            catch (NullReferenceException nex)
            {
                logError("sendDeviceControllerRemovedMsg", nex);
            }
        }

        //Helper function for service delegates
        private DeviceController getDeviceControllerFromDeviceIP(string deviceIP)
        {
            // Returns null for a null or empty key, for a key not in the table, and when any
            // exception occurs; each exception is logged rather than thrown.
            DeviceController deviceCtrl = null;
            try
            {
                // The empty check runs first so a null key never reaches ContainsKey.
                if ((string.IsNullOrEmpty(deviceIP).Equals(false)) && mHTDeviceCtrl.ContainsKey(deviceIP))
                {
                    deviceCtrl = (DeviceController)mHTDeviceCtrl[deviceIP];
                }
            }
            catch (ArgumentOutOfRangeException argOor)
            {
                logError("getDeviceControllerFromDeviceIP()", argOor);
            }
            catch (NullReferenceException nulleEx)
            {
                logError("getDeviceControllerFromDeviceIP()", nulleEx);
            }
            catch (Exception ex)
            {
                logError("getDeviceControllerFromDeviceIP()", ex);
            }
            return deviceCtrl;
        }

        /// <summary>
        /// Returns the first service of the controller, or null when the controller is unknown or
        /// its service list cannot be read.
        /// </summary>
        private CpAccessControl getServiceFromDeviceIP(string deviceIP)
        {
            CpAccessControl service = null;
            try
            {
                DeviceController devCtrl = getDeviceControllerFromDeviceIP(deviceIP);
                if (devCtrl != null)
                {
                    // An empty service list raises ArgumentOutOfRangeException, which is logged
                    // below, and null is returned.
                    service = devCtrl.serviceList[0];
                }
            }
            catch (ArgumentOutOfRangeException argOor)
            {
                logError("getServiceFromDeviceIP()", argOor);
            }
            catch (Exception ex)
            {
                logError("getServiceFromDeviceIP()", ex);
            }
            return service;
        }
        /// <summary>
        /// Attaches the result and state-change handlers for the concrete service kind and then
        /// subscribes. Subscribing after the handlers are in place means events the device sends
        /// once subscribed already have a receiver. Services that are neither kind get no handlers
        /// and no subscription.
        /// </summary>
        private void AddDelegatesToService(CpAccessControl srvc)
        {
            try
            {
                if (srvc is CpAccessControl_400)
                {
                    var service = srvc as CpAccessControl_400;
                    AddDelegatesToService_400(service);
                    // Both branches subscribe with the same SUBSCRIPTION_TIMEOUT.
                    service._subscribe(SUBSCRIPTION_TIMEOUT);
                }
                else if (srvc is CpAccessControl_200)
                {
                    var service = srvc as CpAccessControl_200;
                    AddDelegatesToService_200(service);
                    service._subscribe(SUBSCRIPTION_TIMEOUT);
                }
            }
            catch (NullReferenceException nex)
            {
                CommonLib.logError(APPNAME, mAppDataPath, "AddDelegatesToService", nex);
            }
        }

        /// <summary>
        /// The sink overloads without channel and door unit parameters match these
        /// CpAccessControl_200 delegate types.
        /// </summary>
        private void AddDelegatesToService_200(CpAccessControl_200 service)
        {
            service.OnResult_openDoor += new CpAccessControl_200.Delegate_OnResult_openDoor(OnResult_openDoor_Sink);
            service.OnResult_openDoorSteady += new CpAccessControl_200.Delegate_OnResult_openDoorSteady(OnResult_openDoorSteady_Sink);
            service.OnResult_closeDoorSteady += new CpAccessControl_200.Delegate_OnResult_closeDoorSteady(OnResult_closeDoorSteady_Sink);
            service.OnResult_resetDoorSteady += new CpAccessControl_200.Delegate_OnResult_resetDoorSteady(OnResult_resetDoorSteady_Sink);
            service.OnResult_openAllDoors += new CpAccessControl_200.Delegate_OnResult_openAllDoors(OnResult_openAllDoors_Sink);
            service.OnResult_openAllDoorsSteady += new CpAccessControl_200.Delegate_OnResult_openAllDoorsSteady(OnResult_openAllDoorsSteady_Sink);
            service.OnResult_closeAllDoorsSteady += new CpAccessControl_200.Delegate_OnResult_closeAllDoorsSteady(OnResult_closeAllDoorsSteady_Sink);
            service.OnResult_resetAllDoorsSteady += new CpAccessControl_200.Delegate_OnResult_resetAllDoorsSteady(OnResult_resetAllDoorsSteady_Sink);
            service.OnStateVariable_allDoorUnitAndReaderStates += new CpAccessControl_200.StateVariableModifiedHandler_allDoorUnitAndReaderStates(OnStateVariable_allDoorUnitAndReaderStates);
            service.OnStateVariable_alertevent += new CpAccessControl_200.StateVariableModifiedHandler_alertevent(OnStateVariable_alertevent);

        }

        /// <summary>
        /// The sink overloads with channel and door unit parameters match these CpAccessControl_400
        /// delegate types.
        /// </summary>
        private void AddDelegatesToService_400(CpAccessControl_400 service)
        {
            service.OnResult_openDoor += new CpAccessControl_400.Delegate_OnResult_openDoor(OnResult_openDoor_Sink);
            service.OnResult_openDoorSteady += new CpAccessControl_400.Delegate_OnResult_openDoorSteady(OnResult_openDoorSteady_Sink);
            service.OnResult_closeDoorSteady += new CpAccessControl_400.Delegate_OnResult_closeDoorSteady(OnResult_closeDoorSteady_Sink);
            service.OnResult_resetDoorSteady += new CpAccessControl_400.Delegate_OnResult_resetDoorSteady(OnResult_resetDoorSteady_Sink);
            service.OnResult_openAllDoors += new CpAccessControl_400.Delegate_OnResult_openAllDoors(OnResult_openAllDoors_Sink);
            service.OnResult_openAllDoorsSteady += new CpAccessControl_400.Delegate_OnResult_openAllDoorsSteady(OnResult_openAllDoorsSteady_Sink);
            service.OnResult_closeAllDoorsSteady += new CpAccessControl_400.Delegate_OnResult_closeAllDoorsSteady(OnResult_closeAllDoorsSteady_Sink);
            service.OnResult_resetAllDoorsSteady += new CpAccessControl_400.Delegate_OnResult_resetAllDoorsSteady(OnResult_resetAllDoorsSteady_Sink);
            service.OnStateVariable_allDoorUnitAndReaderStates += new CpAccessControl_400.StateVariableModifiedHandler_allDoorUnitAndReaderStates(OnStateVariable_allDoorUnitAndReaderStates);
            service.OnStateVariable_alertevent += new CpAccessControl_400.StateVariableModifiedHandler_alertevent(OnStateVariable_alertevent);
        }

        /// <summary>
        /// Detaches every handler that AddDelegatesToService attached, choosing by the concrete
        /// service kind; other kinds are left alone.
        /// </summary>
        private void RemoveDelegatesFromService(CpAccessControl srvc)
        {
            if (srvc is CpAccessControl_200)
            {
                var service = srvc as CpAccessControl_200;
                RemoveDelegatesFromService_200(service);
            }
            else if (srvc is CpAccessControl_400)
            {
                var service = srvc as CpAccessControl_400;
                RemoveDelegatesFromService_400(service);
            }
        }
        /// <summary>
        /// Each removal builds a new delegate for the same method and target, and a delegate
        /// compares equal to the one attached earlier, so the earlier handler is removed.
        /// </summary>
        private void RemoveDelegatesFromService_200(CpAccessControl_200 service)
        {
            //Remove callbacks
            service.OnResult_openDoor -= new CpAccessControl_200.Delegate_OnResult_openDoor(OnResult_openDoor_Sink);
            service.OnResult_openDoorSteady -= new CpAccessControl_200.Delegate_OnResult_openDoorSteady(OnResult_openDoorSteady_Sink);
            service.OnResult_closeDoorSteady -= new CpAccessControl_200.Delegate_OnResult_closeDoorSteady(OnResult_closeDoorSteady_Sink);
            service.OnResult_resetDoorSteady -= new CpAccessControl_200.Delegate_OnResult_resetDoorSteady(OnResult_resetDoorSteady_Sink);
            service.OnResult_openAllDoors -= new CpAccessControl_200.Delegate_OnResult_openAllDoors(OnResult_openAllDoors_Sink);
            service.OnResult_openAllDoorsSteady -= new CpAccessControl_200.Delegate_OnResult_openAllDoorsSteady(OnResult_openAllDoorsSteady_Sink);
            service.OnResult_closeAllDoorsSteady -= new CpAccessControl_200.Delegate_OnResult_closeAllDoorsSteady(OnResult_closeAllDoorsSteady_Sink);
            service.OnResult_resetAllDoorsSteady -= new CpAccessControl_200.Delegate_OnResult_resetAllDoorsSteady(OnResult_resetAllDoorsSteady_Sink);
            service.OnStateVariable_allDoorUnitAndReaderStates -= new CpAccessControl_200.StateVariableModifiedHandler_allDoorUnitAndReaderStates(OnStateVariable_allDoorUnitAndReaderStates);
            service.OnStateVariable_alertevent -= new CpAccessControl_200.StateVariableModifiedHandler_alertevent(OnStateVariable_alertevent);
        }
        /// <summary>
        /// Mirrors AddDelegatesToService_400 one for one, so any handler added there must also be
        /// removed here.
        /// </summary>
        private void RemoveDelegatesFromService_400(CpAccessControl_400 service)
        {
            //Remove callbacks
            service.OnResult_openDoor -= new CpAccessControl_400.Delegate_OnResult_openDoor(OnResult_openDoor_Sink);
            service.OnResult_openDoorSteady -= new CpAccessControl_400.Delegate_OnResult_openDoorSteady(OnResult_openDoorSteady_Sink);
            service.OnResult_closeDoorSteady -= new CpAccessControl_400.Delegate_OnResult_closeDoorSteady(OnResult_closeDoorSteady_Sink);
            service.OnResult_resetDoorSteady -= new CpAccessControl_400.Delegate_OnResult_resetDoorSteady(OnResult_resetDoorSteady_Sink);
            service.OnResult_openAllDoors -= new CpAccessControl_400.Delegate_OnResult_openAllDoors(OnResult_openAllDoors_Sink);
            service.OnResult_openAllDoorsSteady -= new CpAccessControl_400.Delegate_OnResult_openAllDoorsSteady(OnResult_openAllDoorsSteady_Sink);
            service.OnResult_closeAllDoorsSteady -= new CpAccessControl_400.Delegate_OnResult_closeAllDoorsSteady(OnResult_closeAllDoorsSteady_Sink);
            service.OnResult_resetAllDoorsSteady -= new CpAccessControl_400.Delegate_OnResult_resetAllDoorsSteady(OnResult_resetAllDoorsSteady_Sink);
            service.OnStateVariable_allDoorUnitAndReaderStates -= new CpAccessControl_400.StateVariableModifiedHandler_allDoorUnitAndReaderStates(OnStateVariable_allDoorUnitAndReaderStates);
            service.OnStateVariable_alertevent -= new CpAccessControl_400.StateVariableModifiedHandler_alertevent(OnStateVariable_alertevent);
        }


        /// <summary>
        /// Sends Alert message to client
        /// </summary>
        /// <param name="e"></param>
        private void sendDeviceAlert(EventArgs e)
        {
            // Push events from parsed device notifications produce one alert for each access event
            // they carry.
            if (e as PushEventArgs != null)
            {
                PushEventArgs eventInfo = e as PushEventArgs;

                // Alerts are raised inside the loop, one event call per access event.
                foreach (AccessEvent item in eventInfo.AccessEventData)
                {
                    VZAlert oAlert = new VZAlert();
                    oAlert.dtAlertTime = item.Timestamp;
                    oAlert.sControllerIP = item.DeviceIP;
                    // Device id format is controller key, hyphen and reader number.
                    oAlert.sDeviceId = item.DeviceIP + "-" + item.DoorReaderNumber;
                    oAlert.iDeviceIndex = item.DoorReaderNumber;
                    oAlert.sDeviceName = item.DoorReaderName;
                    oAlert.sAlertDescription = getAlertDescription(item.Type, item);
                    oAlert.sAlertCategory = "ACCESS_CARD";
                    oAlert.AlertType = DeviceAlert.Enum_AlertType.Ax;

                    CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "sendDeviceAlert()", "Sending alert to client");
                    AccessAlertEventArgs args = new AccessAlertEventArgs(oAlert);

                    //send event to registered client
                    OnAccessEventAlert(null, args);
                }
            }
            else if (e as AccessCommandEventArgs != null)
            {
                // Command results produce one alert.
                AccessCommandEventArgs eventInfo = e as AccessCommandEventArgs;

                VZAlert oAlert = new VZAlert();
                //Use client generated timestamp in case of error
                if (eventInfo.ReturnVal.Equals(false))
                {
                    // A failed command gets the local time of the report, since its reply gives no
                    // usable time of action.
                    oAlert.dtAlertTime = DateTime.Now;
                }
                else
                {
                    oAlert.dtAlertTime = eventInfo.dtAccessAction;
                }
                oAlert.sControllerIP = eventInfo.DeviceIP;
                // All-door results, whose DoorIndex is negative, get no device id.
                oAlert.sDeviceId = eventInfo.DoorIndex >= 0 ? eventInfo.DeviceIP + "-" + eventInfo.DoorIndex.ToString() : null;
                // Controllers not in the table leave the device name unset.
                if (mHTDeviceCtrl.ContainsKey(eventInfo.DeviceIP))
                {
                    if ((eventInfo.DoorIndex >= 0) && (eventInfo.DoorIndex < ((DeviceController)mHTDeviceCtrl[eventInfo.DeviceIP]).doorReaders.Count))
                    {
                        DoorReaderInfo readerInfo = ((DeviceController)mHTDeviceCtrl[eventInfo.DeviceIP]).doorReaders[(int)eventInfo.DoorIndex];
                        oAlert.sDeviceName = readerInfo.name;
                    }
                    else if (eventInfo.DoorIndex == -1)
                    {
                        // -1 marks a command that applied to every door on the controller.
                        oAlert.sDeviceName = "ALL";
                    }
                }
                // DoorIndex is copied even when negative, so all-door results carry -1.
                oAlert.iDeviceIndex = (int)eventInfo.DoorIndex;
                oAlert.sAlertDescription = getAlertDescription(eventInfo.Access_cmd_type, null);
                if (eventInfo.ReturnVal.Equals(false))
                {
                    // Example: a failed OPEN_DOOR gives "SORRY! ACTION FAILED [ DOOR OPENED
                    // MOMENTARILY ]".
                    oAlert.sAlertDescription = "SORRY! ACTION FAILED [ " + oAlert.sAlertDescription + " ]";
                }
                oAlert.sAlertCategory = "ACCESS_COMMAND";
                oAlert.AlertType = DeviceAlert.Enum_AlertType.Ax;

                AccessAlertEventArgs args = new AccessAlertEventArgs(oAlert);
                //send event to registered client
                OnAccessEventAlert(null, args);
            }
        }

        /// <summary>
        /// Command actions map to fixed texts; card and button event types are described from the
        /// data object; anything else gets a generic text.
        /// </summary>
        private string getAlertDescription(Enum_AccessActions access_type, Object data)
        {
            string actionAlert = "";

            // sendDeviceAlert passes null data for command results, so only the card event path
            // can reach the ACCESS_* cases with an AccessEvent to describe.
            switch (access_type)
            {
                case Enum_AccessActions.OPEN_DOOR:
                    actionAlert = "DOOR OPENED MOMENTARILY";
                    break;

                case Enum_AccessActions.OPEN_DOOR_STEADY:
                    actionAlert = "DOOR UNLOCKED (STEADY OPEN)";
                    break;

                case Enum_AccessActions.CLOSE_DOOR_STEADY:
                    actionAlert = "DOOR LOCKED DOWN";
                    break;

                case Enum_AccessActions.RESET_DOOR_STEADY:
                    actionAlert = "DOOR CLOSED";
                    break;

                case Enum_AccessActions.OPEN_ALL_DOORS:
                    actionAlert = "ALL DOORS OPENED MOMENTARILY";
                    break;

                case Enum_AccessActions.OPEN_ALL_DOORS_STEADY:
                    actionAlert = "ALL DOORS UNLOCKED (STEADY OPEN)";
                    break;

                case Enum_AccessActions.CLOSE_ALL_DOORS_STEADY:
                    actionAlert = "ALL DOORS LOCKED DOWN";
                    break;

                case Enum_AccessActions.RESET_ALL_DOORS_STEADY:
                    actionAlert = "ALL DOORS CLOSED";
                    break;
                // All card and button outcomes share one text builder; the description itself
                // carries the outcome.
                case Enum_AccessActions.ACCESS_GRANTED:
                case Enum_AccessActions.ACCESS_GRANTED_WITH_THREAT:
                case Enum_AccessActions.ACCESS_DENIED:
                case Enum_AccessActions.ACCESS_DENIED_UNKNOWN_BADGE:
                case Enum_AccessActions.ACCESS_BUTTON:
                case Enum_AccessActions.ACCESS_USER:
                case Enum_AccessActions.ACCESS_BUTTON_DENIED:
                    actionAlert = getAccessCardAlertDescription(data);
                    break;
                default:
                    // Covers NONE, DISCOVER, CONNECTION_RESET and ACCESS_RESET.
                    actionAlert = "Alert description not available at this time";
                    break;
            }
            return actionAlert;
        }

        /// <summary>
        /// Builds the text from the event's own description, then the person and card number when
        /// present. Example: description "Access granted", person "P1", card "123" gives "Access
        /// granted to person P1 with card number 123"; with no person it gives "Access granted -
        /// card number 123". Data that is not an AccessEvent gives "Unknown alert type".
        /// </summary>
        private string getAccessCardAlertDescription(Object data)
        {
            string alert = "";
            AccessEvent item = data as AccessEvent;
            if (item != null)
            {
                alert = item.Description;
                string cardReadingSeparator = null;
                // The separator depends on whether a person was named, so the card number reads
                // naturally either way.
                if ((item.PersonId != null) && item.PersonId.Equals("").Equals(false))
                {
                    alert += @" to person " + item.PersonId;
                    cardReadingSeparator = @" with card number ";
                }
                else
                {
                    cardReadingSeparator = @" - card number ";
                }
                // An empty card number adds nothing to the text.
                if (item.CardNumber.Equals("").Equals(false))
                {
                    alert += cardReadingSeparator + item.CardNumber;
                }
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "getAccessCardAlertDescription()", alert);
            }
            else
            {
                // Returned for null data, which is what every command result passes in.
                alert = "Unknown alert type";
            }
            return alert;
        }
        #endregion UPnP Discovery Events

        #region Event subscription methods

        /// <summary>
        /// Schedules one resubscribe attempt for the controller after the initial delay; a period
        /// of -1 means the timer fires only once.
        /// </summary>
        private void initEventSubscriptionTimer(string deviceIP)
        {
            // The deviceIP is passed as the timer state so the callback knows which controller to
            // resubscribe.
            mEventSubscriptionTimer = new System.Threading.Timer(ReSubscribeTimerElapsed, deviceIP, SUBSCRIPTION_TIMER_INITIAL_START_TIME, -1);
        }

        private void ReSubscribeTimerElapsed(object state)
        {
            // Runs on a thread-pool thread and subscribes again through service_subscribe.
            service_subscribe((string)state);
        }

        /******************************************************
        * Event subscription states
        * state ==> argument: 
        * Expires ==> parentDevice.IPAddress: unsubscribe
        * Fail ==> parentDevice.IPAddress: subscribe
        * Success ==> parentDevice.IPAddress: report success
        *******************************************************/
        private void EventSubscriptionTimerElapsed(object state)
        {
            // Expects state text of the form "key|argument", for example "host|subscribe"; empty
            // pieces are dropped.
            string[] splitState = new String[] { "|" };
            string[] splitState_data = state.ToString().Split(splitState, StringSplitOptions.RemoveEmptyEntries);
            // State with no separator, or with one piece only, is ignored.
            if (splitState_data.Length > 1)
            {
                string ip = splitState_data[0].Trim();
                string argument = splitState_data[1].Trim();

                if (mHTDeviceCtrl.ContainsKey(ip))
                {
                    DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[ip];
                    if (devCtrl != null)
                    {
                        // Locks the controller so two timer callbacks for the same controller
                        // cannot subscribe at the same moment.
                        lock (devCtrl)
                        {
                            try
                            {
                                CpAccessControl service = devCtrl.serviceList[0];
                                if (service != null)
                                {
                                    if (argument.Equals("unsubscribe", StringComparison.CurrentCultureIgnoreCase))
                                    {
                                        CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "EventSubscriptionTimerElapsed()", "Unsubscribing");
                                    }
                                    else if (argument.Equals("subscribe", StringComparison.CurrentCultureIgnoreCase))
                                    {
                                        CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "EventSubscriptionTimerElapsed()", "Subscribing");
                                        // Every subscribe here raises the shared counter before
                                        // the limit is checked.
                                        service._subscribe(SUBSCRIPTION_TIMEOUT);
                                        mEventSubscriptionCtr++;
                                        // With MAX_CONSECUTIVE_SUBSCRIBES at 5, the sixth
                                        // subscribe triggers the reset.
                                        if (mEventSubscriptionCtr > this.MAX_CONSECUTIVE_SUBSCRIBES)
                                        {
                                            // Resetting drops the controller from the tables and
                                            // restarts discovery, so the controller returns
                                            // through the normal discovery path.
                                            resetDeviceOnSubscriptionFailure(ip);
                                        }
                                    }
                                }
                            }
                            catch (ArgumentOutOfRangeException argOor)
                            {
                                logError("EventSubscriptionTimerElapsed", argOor);
                            }
                            catch (Exception ex)
                            {
                                logError("EventSubscriptionTimerElapsed", ex);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Tells clients the controller is gone, then runs reset for its key alone, which clears
        /// both tables and restarts discovery. An unknown key does nothing, so no event is sent for
        /// a controller that has already been removed.
        /// </summary>
        private void resetDeviceOnSubscriptionFailure(string deviceIP)
        {
            DeviceController devCtrl = getDeviceControllerFromDeviceIP(deviceIP);
            if (devCtrl != null)
            {
                sendDeviceControllerRemovedMsg(devCtrl.device);
                string[] aDev = new string[1];
                aDev[0] = deviceIP;
                reset(aDev);
            }

        }
        /// <summary>
        /// Only looks up the service and logs when it exists.
        /// </summary>
        private void service_unsubscribe(string deviceIP)
        {
            CpAccessControl service = getServiceFromDeviceIP(deviceIP);
            if (service != null)
            {
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "service_unsubscribe()", "Unsubscribing");
            }
        }
        /// <summary>
        /// Subscribes the first service of the controller again; unknown keys do nothing.
        /// </summary>
        private void service_subscribe(string deviceIP)
        {
            CpAccessControl service = getServiceFromDeviceIP(deviceIP);
            if (service != null)
            {
                CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "service_subscribe()", "subscribing");
                // Called by the one-shot timer set after a periodic renewal failure.
                service._subscribe(SUBSCRIPTION_TIMEOUT);
            }
        }

        #endregion
        #region Access control event handlers

        /// <summary>
        /// The sinks from here down to the all-doors overloads serve CpAccessControl_200 services:
        /// each ignores the user and password it receives, passes null for channel and door unit,
        /// and tags the result with the action it answers. The all-doors sinks also pass a null
        /// door number.
        /// </summary>
        public void OnResult_openDoor_Sink(CpAccessControl sender, String user, String password, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, doorNumber, returnVal, e, Enum_AccessActions.OPEN_DOOR, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_openDoorSteady_Sink(CpAccessControl sender, String user, String password, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, doorNumber, returnVal, e, Enum_AccessActions.OPEN_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_closeDoorSteady_Sink(CpAccessControl sender, String user, String password, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, doorNumber, returnVal, e, Enum_AccessActions.CLOSE_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_resetDoorSteady_Sink(CpAccessControl sender, String user, String password, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, doorNumber, returnVal, e, Enum_AccessActions.RESET_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        /// <summary>
        /// All-door replies have no door number parameter at all.
        /// </summary>
        public void OnResult_openAllDoors_Sink(CpAccessControl sender, String user, String password, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, null, returnVal, e, Enum_AccessActions.OPEN_ALL_DOORS, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_openAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, null, returnVal, e, Enum_AccessActions.OPEN_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_closeAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, null, returnVal, e, Enum_AccessActions.CLOSE_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_resetAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, null, null, null, returnVal, e, Enum_AccessActions.RESET_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }

        /// <summary>
        /// These overloads serve CpAccessControl_400 services and pass the channel and door unit
        /// through, so accessActionCallback can record which door unit and reader replied.
        /// </summary>
        public void OnResult_openDoor_Sink(CpAccessControl sender, String user, String password, String channelNum, String doorUnitNum, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, doorUnitNum, doorNumber, returnVal, e, Enum_AccessActions.OPEN_DOOR, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_openDoorSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String doorUnitNum, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, doorUnitNum, doorNumber, returnVal, e, Enum_AccessActions.OPEN_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_closeDoorSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String doorUnitNum, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, doorUnitNum, doorNumber, returnVal, e, Enum_AccessActions.CLOSE_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_resetDoorSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String doorUnitNum, String doorNumber, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, doorUnitNum, doorNumber, returnVal, e, Enum_AccessActions.RESET_DOOR_STEADY, _Tag);
            accessActionCallback(args);
        }

        /// <summary>
        /// All-door replies carry only the channel.
        /// </summary>
        public void OnResult_openAllDoors_Sink(CpAccessControl sender, String user, String password, String channelNum, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, null, null, returnVal, e, Enum_AccessActions.OPEN_ALL_DOORS, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_openAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, null, null, returnVal, e, Enum_AccessActions.OPEN_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_closeAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, null, null, returnVal, e, Enum_AccessActions.CLOSE_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }

        public void OnResult_resetAllDoorsSteady_Sink(CpAccessControl sender, String user, String password, String channelNum, String returnVal, UPnPInvokeException e, Object _Tag)
        {
            AccessActionCallbackArgs args = new AccessActionCallbackArgs(sender, channelNum, null, null, returnVal, e, Enum_AccessActions.RESET_ALL_DOORS_STEADY, _Tag);
            accessActionCallback(args);
        }
        #endregion

        #region Access control event change handler

        /// <summary>
        /// Handles a pushed change of the door unit and reader state variable, which carries card
        /// swipes. Parsing runs on a new background thread so the service's event delivery is not
        /// held up; when parsing finishes, AccessCardEventParsedHandler passes the result to
        /// OnAccessEvent.
        /// </summary>
        public void OnStateVariable_allDoorUnitAndReaderStates(CpAccessControl sender, String eventStr)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "OnStateVariable_allDoorUnitandReaderStates()", "Rxed push event (access card swipe)" + eventStr);
            EventInfo eventInfo = new EventInfo();
            // The parser gets references to the live serial number and controller tables, which is
            // how it can match the event to a stored controller.
            eventInfo.init(eventStr, htSerialNumDeviceIP, mHTDeviceCtrl);
            eventInfo.OnAccessCardEventParsed += AccessCardEventParsedHandler;
            
            //use thread so as not to block the event queue
            Thread t = new Thread(eventInfo.parseEvent);
            // Background threads do not keep the process alive on shutdown.
            t.IsBackground = true;
            t.Start();
        }

        /// <summary>
        /// Handles a pushed alert event the same way, one parser and one background thread per
        /// event; its result goes through EventParsingCompletedHandler to sendDeviceAlert.
        /// </summary>
        public void OnStateVariable_alertevent(CpAccessControl sender, String eventStr)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "OnStateVariable_alertevent()", "Rxed alert event" + eventStr);

            EventInfo eventInfo = new EventInfo();
            eventInfo.init(eventStr, htSerialNumDeviceIP, mHTDeviceCtrl);

            // Only the parsing-completed event is used here, unlike the card swipe handler.
            eventInfo.OnEventParsingCompleted += EventParsingCompletedHandler;

            //use thread so as not to block the event queue
            Thread t = new Thread(eventInfo.getEventDetailsFromEventStateVariable);
            // As above, so a parse still running does not block process exit.
            t.IsBackground = true;
            t.Start();
        }
        #endregion

        #region CpAccessControl service subscription events

        /// <summary>
        /// Called with the outcome of a subscribe attempt. A failed subscription resets the
        /// controller so it can be found again; in every case the resubscribe timer is stopped.
        /// </summary>
        public void Subscription_Handler(CpAccessControl sender, UPnPService s, bool subsciption_status)
        {
            // The controller key is taken from the service's parent device, in the same form as
            // discovery uses.
            String ip = s.ParentDevice.BaseURL.Authority;
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "Susbscription_Handler", "Subscribe " + ip + " status: " + subsciption_status);
            if (subsciption_status.Equals(false))
            {
                resetDeviceOnSubscriptionFailure(ip);
            }
            //Stop timer
            if (mEventSubscriptionTimer != null)
            {
                // Change with Infinite for both times disables the timer without disposing it, so
                // a later renewal failure can create a new one.
                mEventSubscriptionTimer.Change(Timeout.Infinite, Timeout.Infinite);
            }
        }

        /// <summary>
        /// After a periodic renewal failure, schedules a fresh subscribe through the one-shot timer
        /// instead of subscribing at once.
        /// </summary>
        public void PeriodicRenewFailed_Handler(CpAccessControl sender, UPnPService s)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "PeriodicRenewFailed_Handler()", "Periodic renewal failed " + s.ParentDevice.BaseURL.Authority);
            //Try to fix the subscription
            String ip = s.ParentDevice.BaseURL.Authority;
            service_unsubscribe(ip);
            // This replaces any timer already in mEventSubscriptionTimer.
            initEventSubscriptionTimer(ip);
        }

        /// <summary>
        /// Only logs the reset.
        /// </summary>
        public void ServiceReset_Handler(CpAccessControl sender, UPnPService s)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "ServiceReset_Handler", "Service reset: " + s.ParentDevice.BaseURL.Authority);
        }

        /// <summary>
        /// Only logs the added subscription.
        /// </summary>
        public void SubscriptionAdded_Handler(CpAccessControl sender, UPnPService s)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "SubscriptionRemoved_Handler", "Subscription Added: " + s.ParentDevice.BaseURL.Authority);
        }

        /// <summary>
        /// Only logs the removed subscription.
        /// </summary>
        public void SubscriptionRemoved_Handler(CpAccessControl sender, UPnPService s)
        {
            CommonLib.logDebugInfo(APPNAME, LOG_DIR_NAME, "SubscriptionRemoved_Handler", "Subscription Removed: " + s.ParentDevice.BaseURL.Authority);
        }

        #endregion
        #region Access data update event handlers

        /// <summary>
        /// Called by the population worker on its own thread once a controller's door readers and
        /// services are ready. Hashtable.Add throws ArgumentException if the key is already
        /// present, so AddDeviceController's host check must keep a second worker from reaching
        /// this for the same host.
        /// </summary>
        public void AddDevicesToController(object sender, DevicesAddedToControllerEventArgs ea)
        {
            // The controller is stored before handlers are attached, so replies that arrive after
            // subscribing can find it by key.
            mHTDeviceCtrl.Add(ea.deviceIP, ea.deviceCtrl);
            DeviceListAvailableEventArgs dlArgs = new DeviceListAvailableEventArgs(ea.deviceIP, ea.deviceCtrl.doorReaders);
            //send device list available event
            if (OnDeviceListAvailable != null)
            {
                OnDeviceListAvailable(null, dlArgs);
            }
            // Unlike the cleanup paths, which touch only the first service, every service in the
            // list gets handlers and a subscription.
            foreach (CpAccessControl service in ea.deviceCtrl.serviceList)
                AddDelegatesToService(service);
        }
        #endregion
        #region Access card event handlers
        public void EventParsingCompletedHandler(object sender, EventArgs e)
        {
            // The subscriber check sits here because sendDeviceAlert raises the event without one.
            if (OnAccessEventAlert != null)
            {
                sendDeviceAlert(e);
            }
        }

        /// <summary>
        /// handles even when access card event is successfully parsed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void AccessCardEventParsedHandler(object sender, EventArgs e)
        {
            // Parsed card events go to the same event as command results, with a null sender.
            if (OnAccessEvent != null)
            {
                OnAccessEvent(null, e);
            }
        }
        #endregion

        #region Log utilities
        //Top level exception logger
        public static void logError(string pstrFun, Exception pEx)
        {
            // Writes the exception to its own error log, keeping the previous file once as a
            // single backup. Every failure, including in directory or file access, is swallowed so
            // logging can never throw into the caller.
            try
            {
                // Path pieces are joined with "/" onto mAppDataPath rather than through
                // Path.Combine.
                string strLogFile = "/logs/TxAccessMgrErr.log";
                if (Directory.Exists(mAppDataPath + "/logs").Equals(false))
                {
                    Directory.CreateDirectory(mAppDataPath + "/logs");
                }
                FileInfo lFileInfo = new FileInfo(mAppDataPath + strLogFile);
                // Once the file passes 3,000,000 bytes it is copied over the _old file and
                // deleted, so at most one older file is kept and the new entry starts a fresh log.
                if ((lFileInfo.Exists.Equals(true)) && (lFileInfo.Length > 3000000))
                {
                    File.Copy(lFileInfo.FullName, mAppDataPath + "/logs/TxAccessMgrErr_old.log", true);
                    File.Delete(lFileInfo.FullName);
                }

                // The second argument true opens the file for appending and creates it when it is
                // missing.
                StreamWriter wS = new StreamWriter(lFileInfo.FullName, true);
                wS.WriteLine(System.DateTime.Now + "-" + pstrFun + "-" + pEx.Message + "-" + pEx.Source + "-" + pEx.StackTrace);
                wS.WriteLine("*****");
                wS.Close();
            }
            catch
            {
                //nothing much we can do 
            }
        }

        //Top level logger
        public static void logDebugMsg(string pstrFun, string msg)
        {
            // Same write and rotation steps as logError, on a separate debug file; the millisecond
            // is added because the default DateTime text shows only whole seconds.
            try
            {
                string strLogFile = "/logs/TxAccessMgrDebugInfo.log";
                if (Directory.Exists(mAppDataPath + "/logs").Equals(false))
                {
                    Directory.CreateDirectory(mAppDataPath + "/logs");
                }
                FileInfo lFileInfo = new FileInfo(mAppDataPath + strLogFile);
                // Same 3,000,000 byte limit and single backup file as the error log.
                if ((lFileInfo.Exists.Equals(true)) && (lFileInfo.Length > 3000000))
                {
                    File.Copy(lFileInfo.FullName, mAppDataPath + "/logs/TxAccessMgrDebugInfo_old.log", true);
                    File.Delete(lFileInfo.FullName);
                }

                StreamWriter wS = new StreamWriter(lFileInfo.FullName, true);
                // Each entry is one line followed by a "*****" line that separates entries.
                wS.WriteLine(System.DateTime.Now + ": " + System.DateTime.Now.Millisecond + "-" + pstrFun + "-" + msg);
                wS.WriteLine("*****");
                wS.Close();
            }
            catch
            {
                //nothing much we can do 
            }
        }

        /// <summary>
        /// Exposes the serial number to host table; init sets it, AddDeviceController and
        /// removeSerialNumFromHT change it, and each EventInfo parser receives it.
        /// </summary>
        public Hashtable htSerialNumDeviceIP
        {
            get { return _mHTSerialNumDeviceIP; }
            set { _mHTSerialNumDeviceIP = value; }
        }
        #endregion
    }
}
