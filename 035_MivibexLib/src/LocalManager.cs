using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Channels.Tcp;

using System.Runtime.Serialization.Formatters;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Net.Sockets;

namespace Mivibex.Lib
{
    /// <summary>
    /// Implements both manager interfaces so callers can use it where a local manager is expected,
    /// while every real operation runs in the remote processes named by the IP and port settings.
    /// </summary>
    public class LocalManager : IDatabaseManager, IServerManager
    {
        /// <summary>
        /// Passed as the application name to the error logger by the catch blocks of
        /// checkInterfaceCompatibility and dettachHandler.
        /// </summary>
        static private String APPNAME = "LocalManager";
        #region Class data
       
        /// <summary>
        /// Transparent remoting proxy to the database manager; it stays null when the constructor
        /// gets a null IP, and forwarding calls then throw NullReferenceException.
        /// </summary>
        private IDatabaseManager objDbMgr;
        private string mstrRemoteDbMgrIp;
        private int miRemoteDbMgrPort;

        /// <summary>
        /// Proxy to the server manager, built the same way as objDbMgr; it is null when no server
        /// IP was given.
        /// </summary>
        private IServerManager objServerMgr;
        private string mstrRemoteSvrMgrIp;
        private int miRemoteSvrMgrPort;

        /// <summary>
        /// The one wrapper instance subscribed to the remote events; dettachHandler must
        /// unsubscribe this same instance for the removal to match.
        /// </summary>
        private BroadcastEventWrapper eventWrapper;
        /// <summary>
        /// Backing delegate for MessageArrived; it is null while nobody is subscribed, so every
        /// place that raises it checks for null first.
        /// </summary>
        private MessageArrivedHandler msgArrived;

        /// <summary>
        /// Filled by getInterfaceInfo: keyed by interface full name, each value is an ArrayList of
        /// [status string, Hashtable of method names].
        /// </summary>
        private Hashtable mhtIDbMgrInfo;
        private Hashtable mhtISrvMgrInfo;
        #endregion

        public String RemoteDbMgrIp
        {
            get { return mstrRemoteDbMgrIp; }
            set { mstrRemoteDbMgrIp = value; }
        }
        public int RemoteDbMgrPort
        {
            get { return miRemoteDbMgrPort; }
            set { miRemoteDbMgrPort = value; }
        }

        public String RemoteSvrMgrIp
        {
            get { return mstrRemoteSvrMgrIp; }
            set { mstrRemoteSvrMgrIp = value; }
        }
        public int RemoteSvrMgrPort
        {
            get { return miRemoteSvrMgrPort; }
            set { miRemoteSvrMgrPort = value; }
        }
        
        #region Broad cast events
        /// <summary>
        /// The Synchronized accessors lock the instance while adding or removing, so subscribers on
        /// different threads do not lose each other's updates to msgArrived.
        /// </summary>
        public event MessageArrivedHandler MessageArrived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { msgArrived += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { msgArrived -= value; }
        }
        #endregion

        #region Handlers
        /// <summary>
        /// Sends through the database manager proxy, unlike BroadCastMsg further down, which uses
        /// the server manager proxy.
        /// </summary>
        public void BroadCastMessage(string msg)
        {
            objDbMgr.BroadCastMessage(msg);
        }
        #endregion

        //Constructor
        public LocalManager(String remDbMgrIp, int remDbMgrPort, String remSvrMgrIp, int remSvrMgrPort)
        {
            // Stored first because the remoting URLs further down are built from these properties,
            // not from the parameters.
            RemoteDbMgrIp = remDbMgrIp;
            RemoteDbMgrPort = remDbMgrPort;

            RemoteSvrMgrIp = remSvrMgrIp;
            RemoteSvrMgrPort = remSvrMgrPort;


            // A server formatter provider is supplied as well as a client one because the channel
            // also listens, so the remote managers can call back into the event handlers
            // subscribed from this process.
            BinaryClientFormatterSinkProvider clientProv = new BinaryClientFormatterSinkProvider();
            BinaryServerFormatterSinkProvider serverProv = new BinaryServerFormatterSinkProvider();
            serverProv.TypeFilterLevel = TypeFilterLevel.Low;

            System.Collections.IDictionary props = new System.Collections.Hashtable();
            // Port 0 lets the operating system choose a free local port for the callback listener.
            props["port"] = 0;
            // A fresh GUID name lets several LocalManager instances each register a channel in one
            // process; registering two channels with the same name fails.
            String channelName = System.Guid.NewGuid().ToString();
            props["name"] = channelName;
            props["typeFilterLevel"] = TypeFilterLevel.Low;
           
           
            System.Runtime.Remoting.Channels.Tcp.TcpChannel channel = new System.Runtime.Remoting.Channels.Tcp.TcpChannel(
                                                                                                 props, 
                                                                                                 clientProv, 
                                                                                                 serverProv);

            // Registered before any proxy is created so that the proxies and the event callbacks
            // use this channel and its formatter settings.
            System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(channel, false);


            if (RemoteDbMgrIp != null)
            {
                objDbMgr = (IDatabaseManager)Activator.GetObject(typeof(IDatabaseManager),
                                        "tcp://" + RemoteDbMgrIp + ":" + RemoteDbMgrPort + "/RemoteDbManager");
            }


            if (RemoteSvrMgrIp != null)
            {
                objServerMgr = (IServerManager)Activator.GetObject(typeof(IServerManager),
                                        "tcp://" + RemoteSvrMgrIp + ":" + RemoteSvrMgrPort + "/RemoteServerManager");
            }

            // The wrapper is wired to HandleMessage before it is subscribed remotely, so a message
            // that arrives right after subscription already has somewhere to go.
            eventWrapper = new BroadcastEventWrapper();
            eventWrapper.MessageArrivedLocally += new MessageArrivedHandler(HandleMessage);
            // May throw a SocketException on timeout or the exception raised while subscribing;
            // either one leaves the constructor, and no LocalManager is returned.
            attachMessageHandler(objDbMgr, objServerMgr, eventWrapper);
        }


        #region Class Methods
        //check the interface compatibility between server side interfaces & client side interfaces     
        public bool checkInterfaceCompatibility()
        {

            // Stays false unless the remote version is read and compared successfully; every
            // exception is logged and swallowed, so callers only ever see true or false.
            bool bflag = false;
            string strMethodName = "checkInterfaceCompatibility";

           
            try
            {
                // A remote call: a null proxy ends in the NullReferenceException catch, and a host
                // that cannot be reached ends in the Remoting or Socket catch.
                Version versionServerAssembly = this.getAssemblyVersion();
                
                Assembly objLocalAssembly = Assembly.GetAssembly(typeof(IDatabaseManager));
                Version versionLocalAssembly = objLocalAssembly.GetName().Version;


                bflag = versionServerAssembly >= versionLocalAssembly;
            }
            catch (System.Runtime.Remoting.RemotingException r)
            {
                PelneMex.CommonLib.logError(APPNAME, strMethodName, r);
            }
            catch (System.Net.Sockets.SocketException r)
            {
                PelneMex.CommonLib.logError(APPNAME, strMethodName, r);
            }
            catch (System.NullReferenceException r)
            {
                PelneMex.CommonLib.logError(APPNAME, strMethodName, r);
            }

            catch (Exception r)
            {
                PelneMex.CommonLib.logError(APPNAME, strMethodName, r);
            }
            return bflag;
        }

        /// <summary>
        /// Relays a message from the wrapper to this object's MessageArrived subscribers, passing
        /// the type and payload unchanged; with no subscribers it does nothing.
        /// </summary>
        public void HandleMessage(enumMsgType Type, object msg)
        {
            if (msgArrived != null)
            {
                msgArrived(Type,msg);
            }
        }

        /// <summary>
        /// Removes the wrapper's handler from each proxy that exists; a remoting failure is logged
        /// and not rethrown, so this can be called while shutting down even if the host is gone.
        /// </summary>
        public void dettachHandler()
        {
            try
            {
                if (objDbMgr != null)
                {
                    objDbMgr.MessageArrived -= eventWrapper.LocallyHandleMessageArrived;
                }
                if (objServerMgr != null)
                {
                    objServerMgr.MessageArrived -= eventWrapper.LocallyHandleMessageArrived;
                }
            }
            catch (Exception ex)
            {
                PelneMex.CommonLib.logError(APPNAME, "dettachHandler", ex);
            }
        }

        /// <summary>
        /// Subscribing to a remote event makes a network call that can block for a long time, so it
        /// runs on a separate thread and the caller waits a bounded time.
        /// </summary>
        private void attachMessageHandler(IDatabaseManager objDbMgr, IServerManager objServerMgr, BroadcastEventWrapper  eventWrapper)
        {
            ThreadContainer ct = new ThreadContainer( objDbMgr,objServerMgr,eventWrapper);
            if (ct != null)
            {
                Thread thr = new Thread(ct.attachHandler);
                thr.Start();
                // Join returns false when the worker is still running after 10000 ms; the caller
                // then gets a SocketException with code 10051 instead of hanging.
                if (thr.Join(10000).Equals(false))
                {
                    thr.Abort();
                    SocketException se = new SocketException(10051);
                    throw se;
                }
                // Reached only when the worker has finished, so the captured exception is
                // complete; it is rethrown on the constructor's thread.
                if (ct.exAttachMsgHandler != null)
                {
                    throw ct.exAttachMsgHandler;
                }
            }
        }

        /// <summary>
        /// Applies the same rule as checkInterfaceCompatibility, server version at least the local
        /// version, but to two Assembly objects.
        /// </summary>
        private bool isAssemblyVersionCompatible(Assembly objServerAssembly, Assembly objLocalAssembly)
        {

            string strserverAssemblyVersion = objServerAssembly.GetName().Version.ToString();
            string strlocalAssemblyVersion = objLocalAssembly.GetName().Version.ToString();

            return objServerAssembly.GetName().Version >= objLocalAssembly.GetName().Version;

        }

        /// <summary>
        /// Builds both info tables again on every call, so the keys added by
        /// getMethodNamesFromAssembly are never already present.
        /// </summary>
        private void getInterfaceInfo(Assembly objLocalAssembly)
        {
            mhtIDbMgrInfo = new Hashtable();
            mhtISrvMgrInfo = new Hashtable();

            this.getMethodNamesFromAssembly(objLocalAssembly, typeof(IDatabaseManager), mhtIDbMgrInfo);
            this.getMethodNamesFromAssembly(objLocalAssembly, typeof(IServerManager), mhtISrvMgrInfo);

            ArrayList arrInterfaceInfo=null;

            // The entry is a two-item ArrayList holding the status string at index 0 and the
            // method name table at index 1, which is null when the type was not an interface or
            // reading it failed.
            if((arrInterfaceInfo=mhtIDbMgrInfo[typeof(IDatabaseManager).FullName] as ArrayList)!=null)
            {
                string strAssemblyVersion = (string)arrInterfaceInfo[0];
                Hashtable htMethodNames;
                if ((htMethodNames = arrInterfaceInfo[1] as Hashtable) != null)
                {
                    string s = "something";
                }
            }
        }
        /// <summary>
        /// Records one entry for the given type under its full name and returns true only when the
        /// type is an interface and all its method names were collected.
        /// </summary>
        private bool getMethodNamesFromAssembly(Assembly objAssembly, Type type, Hashtable htInterfaceInfo)
        {
            bool bflag = false;
            // Ends up holding the assembly version on success, a "not an interface" text, or the
            // message of a caught exception.
            string status = "";


            ArrayList arrInterfaceInfo = new ArrayList();
            Hashtable htMethodNames =null;


            
            try
            {

                if (type.IsInterface == true)
                {
                    // GetMethods on an interface lists only the methods that interface declares
                    // itself, not those of interfaces it extends.
                    MethodInfo[] methodInfoArray = type.GetMethods();


                    status = objAssembly.GetName().Version.ToString();

                    htMethodNames = new Hashtable();
                    foreach (MethodInfo methodInfo in methodInfoArray)
                    {
                        // Hashtable.Add throws ArgumentException on a repeated key, so overloaded
                        // methods sharing a name land in the ArgumentException catch, with the
                        // status set to its message and the result false.
                        htMethodNames.Add(methodInfo.Name, "");
                    }
                    bflag = true;
                }
                else
                {
                    status = type.FullName + " is not an interface";
                }




            }

            catch (System.NullReferenceException ne)
            {
                status = ne.Message;
            }
            catch (System.ArgumentOutOfRangeException oe)
            {
                status = oe.Message;
            }
            catch (System.ArgumentNullException ne)
            {
                status = ne.Message;
            }
            catch (System.ArgumentException ae)
            {
                status = ae.Message;
            }
            finally
            {
                // Runs even after a caught exception, so every call leaves exactly one entry for
                // the type; a second call with the same table and type would throw on the
                // duplicate key.
                arrInterfaceInfo.Add(status);
                arrInterfaceInfo.Add(htMethodNames);
                htInterfaceInfo.Add(type.FullName,arrInterfaceInfo);
            }

            return bflag;
        }

        /// <summary>
        /// Each database call below is forwarded unchanged to the remote proxy; remote and network
        /// exceptions reach the caller.
        /// </summary>
        public  Boolean TestDbConnection()
        {
            return objDbMgr.TestDbConnection();
        }

        public List<VZAlert> getEventsResultSortedList(VZEventQuery ipQuery)
        {
            return objDbMgr.getEventsResultSortedList(ipQuery);
        }

        public List<DeviceAlert> getEventDetailsStoredProc(DateTime ldtStartTime, DateTime ldtEndTime, bool pbSortAsc, int camIndex, string strZerverIp)
        {
            return objDbMgr.getEventDetailsStoredProc(ldtStartTime, ldtEndTime, pbSortAsc,camIndex,strZerverIp);
        }


        public List<string> getZerverList()
        {
            return objDbMgr.getZerverList();
        }

        /// <summary>
        /// Performs the zerver operation - Gets/Adds/Edits the zervers based on enumDbOperation
        /// </summary>
        /// <param name="Operation">enumDbOperation that has the operation to perform</param>
        /// <param name="lstZervers">lstZervers to perform the operation on the current list of zervers in the DB</param>
        /// <returns>Boolean</returns>
        public bool EditZerverList(enumDbOperation Operation, List<string> lstZervers)
        {
            return objDbMgr.EditZerverList(Operation, lstZervers);
        }


        ///<summary>
        /// <para>
        /// Gets the device event details from the database based on Device ID
        /// </para>
        /// 
        /// </summary>
        public List<DeviceAlert> getVZMDDetails(VZEventQuery ipQuery, ref int piGetCount)
        {
            // The ref count is sent to the remote manager, and any new value it returns is written
            // back to the caller's variable.
            return objDbMgr.getVZMDDetails(ipQuery, ref piGetCount);
        }

        public LorlaTra.CamData.DeviceAssocInfo getDeviceAssocInfo(string targetDeviceId)
        {
            return objDbMgr.getDeviceAssocInfo(targetDeviceId);
        }


        public void executeStoredProcGetDeviceAssoc(string targetDeviceId)
        {
            objDbMgr.executeStoredProcGetDeviceAssoc(targetDeviceId);
        }

        /// <summary>
        /// Run the maintenance routines on tables/indexes in database
        /// </summary>
        /// <param name="dtDelBefore">delete entries before this date</param>
        /// <returns>returns true if operation is successful</returns>
        public bool runDBMaintOperation(DateTime dtDelBefore)
        {
            return objDbMgr.runDBMaintOperation(dtDelBefore);
        }

        /// <summary>
        /// Returns null and never calls the remote manager.
        /// </summary>
        public List<string> getUserApplicationActions()
        {
            return null;
        }


        #region Get User Actios which will be used in HGS

        public DataTable getAllUserApplicationActions()
        {
            return objDbMgr.getAllUserApplicationActions();
        }

        public DataTable getUserApplicationActionsForTime(DateTime dtStartDateTime, DateTime dtEndDateTime)
        {
            return objDbMgr.getUserApplicationActionsForTime(dtStartDateTime, dtEndDateTime);
        }

        public DataTable getUserApplicationActionsForQueryParams(DateTime ipDtStartDateTime, DateTime ipDtEndDateTime, String ipAppName, String ipUserName, String ipUserAction, String ipWorkstationIP)
        {
            return objDbMgr.getUserApplicationActionsForQueryParams(ipDtStartDateTime, ipDtEndDateTime, ipAppName, ipUserName, ipUserAction, ipWorkstationIP);
        }
        #endregion
        /// <summary>
        ///  Fetch Access Authentication DB Details based on CardId
        /// </summary>
        public System.Data.DataTable getAccessCardDetails(string cardId)
        {
            return objDbMgr.getAccessCardDetails(cardId);
        }

        /// <summary>
        ///  Inserts user actions for further analysis.
        /// </summary>
        /// <returns>returns true if operation is successful</returns>
        public bool insertUserActions(String appName, String userName, String userAction, int actionType, DateTime actionTime, String workstation_ip)
        {
            return objDbMgr.insertUserActions(appName, userName, userAction, actionType, actionTime, workstation_ip);

        }

        /// <summary>
        /// Insert incidents in to incident History Table
        /// </summary>
        /// <param name="event_id">incident Id</param>
        /// <param name="device_idx">Device ID</param>
        /// <param name="controller_ip">Controller IP</param>
        /// <param name="event_time">Incident Time</param>
        /// <param name="event_category">Incident Category</param>
        /// <param name="event_message">Incident Message</param>        
        public bool insertEventDetails(String event_id, short device_idx, String controller_ip, DateTime event_time, String event_category, String event_message)
        {
            return objDbMgr.insertEventDetails(event_id,device_idx, controller_ip, event_time, event_category, event_message);
        }

        /// <summary>
        /// Adds device association info to ACDB
        /// </summary>
        public bool insertDeviceAssoc(LorlaTra.CamData.DeviceAssocInfo assocInfo)
        {
            // Returns false when the proxy is null (logged) or when the database throws
            // SqlException (not logged); other exceptions reach the caller.
            bool flag = false;
            try
            {
                flag=objDbMgr.insertDeviceAssoc(assocInfo);
            }
            
            catch (NullReferenceException nre)
            {
                PelneMex.CommonLib.logError("AC", System.Windows.Forms.Application.StartupPath, "insertDeviceAssoc", nre);
            }
            catch (System.Data.SqlClient.SqlException)
            {
            }
            return flag;
        }

        /// <summary>
        /// Deletes the device association info from ACDB
        /// </summary>
        public void deleteDeviceAssoc(LorlaTra.CamData.DeviceAssocInfo assocInfo)
        {
            // Only SqlException is swallowed; a null proxy or a remoting failure still throws to
            // the caller.
            try
            {
                objDbMgr.deleteDeviceAssoc(assocInfo);
            }
            catch (System.Data.SqlClient.SqlException)
            {
            }
        }

        /// <summary>
        /// Function returns a list of distinct (unique) application names from the external accessory
        /// device events table
        /// </summary>
        /// <returns>Returns a list of string values for application names</returns>
        public List<string> getDistinctApplicatioNamesFromUserAppActions()
        {
            return objDbMgr.getDistinctApplicatioNamesFromUserAppActions();
        }

        /// <summary>
        /// Function returns a list of distinct (unique) user names from the external accessory
        /// device events table
        /// </summary>
        /// <returns>Returns a list of string values for user names</returns>
        public List<string> getDistinctUserNamesFromUserAppActions()
        {
            return objDbMgr.getDistinctUserNamesFromUserAppActions();
        }

        /// <summary>
        /// Function returns a list of distinct (unique) user actions from the external accessory
        /// device events table
        /// </summary>
        /// <returns>Returns a list of string values for user actions</returns>
        public List<string> getDistinctUserActionsFromUserAppActions()
        {
            return objDbMgr.getDistinctUserActionsFromUserAppActions();
        }

        /// <summary>
        /// Function returns a list of distinct (unique) user action IP addresses from the external accessory
        /// device events table
        /// </summary>
        /// <returns>Returns a list of string values for application IP addresses</returns>
        public List<string> getDistinctWorkstationIPsFromUserAppActions()
        {
            return objDbMgr.getDistinctWorkstationIPsFromUserAppActions();
        }

        /// <summary>
        /// Updates the acknowledge information & Modifies flag for the selected Alert
        /// </summary>
        /// <param name="CurrentAlert">Alert for which the acknowledge info, CGA Id, Notes, modifies flag need to be updated</param>
        public void updateAlertAckInfo(object CurrentAlert)
        {
            objDbMgr.updateAlertAckInfo(CurrentAlert);
        }

        /// <summary>
        /// Inserts/ Updates/ Deletes VZMD events in DB
        /// </summary>
        /// <param name="pDbOperation">1-Insert a new Entry;2- Update(CGA Id, Note, Modify Flag);3-Delete an Entry</param>
        /// <param name="mStrAlertId">Alert Id</param>
        /// <param name="Region">Region</param>
        /// <returns>True on Success</returns>
        public bool editVZMDEvents(enumDbOperation pDbOperation, string mStrAlertId, string Region)
        {
            return objDbMgr.editVZMDEvents(pDbOperation, mStrAlertId, Region);
        }

        /// <summary>
        /// Asks the remote database manager for its assembly version; checkInterfaceCompatibility
        /// compares this against the local one.
        /// </summary>
        public Version getAssemblyVersion()
        {
            Version Out = objDbMgr.getAssemblyVersion();
            
            return Out;
        }

        //event handlers
        #region events
        public void BroadCastMsg(object sender, object msg)
        {
            // Goes through the server manager proxy; it throws NullReferenceException when no
            // server IP was given.
            objServerMgr.BroadCastMsg(sender, msg);
        }

        public void sendMsgToServer(object msg)
        {
            // Any exception from the remote send reaches the caller unchanged.
            try
            {
                objServerMgr.sendMsgToServer(msg);
            }
            catch
            {
                throw;
            }
        }
        #endregion

        /// <summary>
        /// Failures are reported only through MessageArrived and never thrown: NET_ERROR for socket
        /// or remoting faults, APP_ERROR for anything else, with the exception as the payload.
        /// </summary>
        public void init(object data)
        {
            try
            {
                if (objServerMgr != null)
                {
                    objServerMgr.init(data);
                }
                // APP_DATA with a null payload signals that initialisation finished; it is raised
                // even when there is no server manager.
                if (msgArrived != null)
                {
                    msgArrived(enumMsgType.APP_DATA, null);
                }
            }
            catch (SocketException se)
            {
                if (msgArrived != null)
                {
                    msgArrived(enumMsgType.NET_ERROR, se);
                }
            }
            catch (System.Runtime.Remoting.RemotingException re)
            {
                if (msgArrived != null)
                {
                    msgArrived(enumMsgType.NET_ERROR, re);
                }
            }
            catch (Exception ex)
            {
                if (msgArrived != null)
                {
                    msgArrived(enumMsgType.APP_ERROR, ex);
                }
            }
        }

        public void initAccessMgr(object data)
        {
            try
            {
                // A RemotingException is swallowed, but a null server proxy still throws
                // NullReferenceException to the caller.
                objServerMgr.initAccessMgr(data);
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
        }

        public void close()
        {
            try
            {
                // Exceptions from closing the remote server manager reach the caller unchanged.
                objServerMgr.close();
            }
            catch
            {
                throw;
            }
        }
        #endregion
    }

    /// <summary>
    /// Marked Serializable, so instances are copied by value when they cross a remoting boundary.
    /// </summary>
    [Serializable]
    public class RemoteDbConnParam
    {
        private string _remoteDbIP;
        private int _remoteDbPort;

        public string RemoteDbIP
        {
            get { return _remoteDbIP; }
            set { _remoteDbIP = value; }
        }

        public int RemoteDbPort
        {
            get { return _remoteDbPort; }
            set { _remoteDbPort = value; }
        }
    }

    //this class is used to attach msg handler for an new Thread & propagate the exception (if occured) in MessageHandler
    internal class ThreadContainer
    {
        #region class data

        private IDatabaseManager mobjDbMgr;
        private IServerManager mobjServerMgr;
        private BroadcastEventWrapper mBroadcastEventWrapper;
        private Exception _exAttachMsgHandler;

        #endregion

        #region construtors

        /// <summary>
        /// Stores the proxies and wrapper for attachHandler and starts with no captured exception.
        /// </summary>
        public ThreadContainer(IDatabaseManager objDbMgr, IServerManager objServerMgr, BroadcastEventWrapper wrapper)
        {
            this.mobjDbMgr = objDbMgr;
            this.mobjServerMgr = objServerMgr;
            this.mBroadcastEventWrapper = wrapper;
            this.exAttachMsgHandler = null;
        }
        #endregion

        #region handlers

        /// <summary>
        /// Runs on the worker thread started by attachMessageHandler; exceptions are stored instead
        /// of thrown, because an unhandled exception on a worker thread would end the process. If
        /// the database subscription fails, the server subscription is not attempted.
        /// </summary>
        public void attachHandler()
        {
            try
            {
                if (mobjDbMgr != null)
                {
                    mobjDbMgr.MessageArrived += mBroadcastEventWrapper.LocallyHandleMessageArrived;
                }
                if (mobjServerMgr != null)
                {
                    mobjServerMgr.MessageArrived += mBroadcastEventWrapper.LocallyHandleMessageArrived;
                }
            }
            catch (Exception ex)
            {
                exAttachMsgHandler = ex;
            }
        }
        #endregion

        #region properties
        /// <summary>
        /// Read by attachMessageHandler only after Join has confirmed that the worker finished.
        /// </summary>
        public Exception exAttachMsgHandler
        {
            get { return _exAttachMsgHandler; }
            set { _exAttachMsgHandler = value; }
        }
        #endregion
    }
}
