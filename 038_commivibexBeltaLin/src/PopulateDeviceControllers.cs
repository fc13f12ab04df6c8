/*
 * Builds a DeviceController for one discovered UPnP device and announces it through
 * OnDevicesAddedToController. addDeviceToCollection chooses a service wrapper from the device's
 * ModelNumber, "200" or "400". For model 200 it first patches the published service with a local
 * SCPD file when actions are missing. It then fills the controller's door reader list by querying
 * the device, retrying once on failure. Model 200 returns all eight reader strings in one call.
 * Model 400 first lists door units, then queries the two readers of each running unit, using the
 * credentials in Login, which must be set before the call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Intel.UPNP;
using System.Threading;
using System.IO;
using PelneMex;

using LorlaTra.CamData;

namespace com.mivibex.BeltaLin
{
    public class PopulateDeviceControllers
    {
        private UPnPDevice device;
        /// <summary>
        /// Used both as each reader's deviceIP and as the IP reported in the event.
        /// </summary>
        private string mDeviceIP;
        private loginInfo _loginInfo;

        /// <summary>
        /// Raised once per addDeviceToCollection call after reader lookup, even when the lookup
        /// failed and doorReaders is empty.
        /// </summary>
        public event EventHandler<DevicesAddedToControllerEventArgs> OnDevicesAddedToController;

        public PopulateDeviceControllers(UPnPDevice dev, string devIP)
        {
            device = dev;
            mDeviceIP = devIP;
        }

        public void addDeviceToCollection(Object _State)
        {
            DeviceController devCtrl = new DeviceController();
            devCtrl.device = device;
            devCtrl.serviceList = new List<CpAccessControl>();
            devCtrl.doorReaders = new List<DoorReaderInfo>();
            CpAccessControl accessCtrlSrvce = null;
            UPnPService publishedService = null;
            UPnPService fullService = null;
            try
            {
                // An unknown model, or an empty GetServices result that throws on [0], leaves
                // accessCtrlSrvce null. Any exception here is logged rather than rethrown, so the
                // event is still raised.
                if (device.ModelNumber.Equals("200"))
                {
                    publishedService = device.GetServices(CpAccessControl_200.SERVICE_NAME)[0];
                    fullService = getSCPDFromFile();
                    if (fullService != null)
                    {
                        if (publishedService.Actions.Count < fullService.Actions.Count) // sometimes SCPD url is returned without response, making it fail to parse xml
                        {
                            enhancePublishedService(publishedService, fullService);
                        }
                    }

                    accessCtrlSrvce = new CpAccessControl_200(publishedService);
                    
                }
                else if (device.ModelNumber.Equals("400"))
                {
                    publishedService = device.GetServices(CpAccessControl_400.SERVICE_NAME)[0];
                    accessCtrlSrvce = new CpAccessControl_400(publishedService); 
                }
            }
            catch (Exception ex)
            {
                MiviBexAccessCtrlManager.logError("addDeviceToCollection()", ex);
            }
            // The service is added even when null, so serviceList[0] always exists for
            // getDoorReaderInfo. A null entry makes that lookup fail instead of crashing.
            devCtrl.serviceList.Add(accessCtrlSrvce);
            int retryCount = 0;
            // Allows at most two attempts. If the first call fails, retryCount is 0, so the loop
            // waits 200 ms and tries again. After a second failure retryCount is 1 and the loop
            // ends.
            while (getDoorReaderInfo(devCtrl, mDeviceIP) == Enum_UPnP_INVOKE_STATUS.FAILURE && retryCount < 1)
            {
                retryCount++;
                Thread.Sleep(200);
            }
            string strMsg = DateTime.Now.ToLongTimeString() + " +" + DateTime.Now.Millisecond + " Rxed door info from " + mDeviceIP ;
            CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "addDeviceToCollection()", strMsg);
            DevicesAddedToControllerEventArgs e = new DevicesAddedToControllerEventArgs(mDeviceIP, devCtrl);
            Object sender = new Object();
            OnDevicesAddedToController(sender, e);
        }

        /// <summary>
        /// Any other model returns FAILURE without querying. NullReferenceException and
        /// UPnPInvokeException are logged and also give FAILURE, which makes the caller retry.
        /// Other exception types propagate.
        /// </summary>
        private Enum_UPnP_INVOKE_STATUS getDoorReaderInfo(DeviceController devCtrl, string mDeviceIP)
        {
            int maxReaders;
            string[] doorReaderInfo = null;
            Enum_UPnP_INVOKE_STATUS ret = Enum_UPnP_INVOKE_STATUS.FAILURE;

            UPnPDevice ctrlDev = devCtrl.device;
            CpAccessControl ctrlSrvce = devCtrl.serviceList[0];
            List<DoorReaderInfo> doorReaders = devCtrl.doorReaders;
            try
            {
                if (ctrlDev.ModelNumber.Equals("200"))
                {
                    // Also records the limit on the controller, so consumers know model 200 has
                    // eight reader slots.
                    maxReaders = devCtrl.maxDoorReadersSupported = 8;
                    doorReaderInfo = new string[maxReaders];
                    CpAccessControl_200 ac200Service = ctrlSrvce as CpAccessControl_200;
                    CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "getDoorReaderInfo()", "Getting door reader info from " + mDeviceIP);
                    ac200Service.Sync_getAllReaderInfo(out doorReaderInfo[0], 
                                                                out doorReaderInfo[1], 
                                                                out doorReaderInfo[2],
                                                                out doorReaderInfo[3],
                                                                out doorReaderInfo[4],
                                                                out doorReaderInfo[5],
                                                                out doorReaderInfo[6],
                                                                out doorReaderInfo[7]);
                    // SUCCESS is set before parsing. addDoorReaderInfo swallows its own errors, so
                    // a badly formatted reply does not trigger a retry.
                    ret = Enum_UPnP_INVOKE_STATUS.SUCCESS;
                    addDoorReaderInfo(doorReaders, doorReaderInfo);
                    CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "getDoorReaderInfo()", "Successfully obtained door reader info from " + mDeviceIP); 

                }
                else if (ctrlDev.ModelNumber.Equals("400"))
                {
                    if(getDoorReaderInfo_400(devCtrl, ctrlSrvce).Equals(true))
                    {
                        ret = Enum_UPnP_INVOKE_STATUS.SUCCESS;
                        CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "getDoorReaderInfo()", "Successfully obtained door reader info from " + mDeviceIP);
                    }


                }
            }
            catch (NullReferenceException nEx)
            {
                CommonLib.logError(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.mAppDataPath, "getDoorReaderInfo()", nEx);
            }
            catch (UPnPInvokeException uEx)
            {
                CommonLib.logError(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.mAppDataPath, "getDoorReaderInfo()", uEx);
            }
            return ret;
            
        }

        /// <summary>
        /// Each entry is expected to be "name,mode,status". Splitting into at most three parts
        /// keeps any extra commas inside the status. For example, "Front,Card,online" is added with
        /// index i and Card mode. Offline readers are skipped, but later readers keep their slot
        /// number.
        /// </summary>
        private void addDoorReaderInfo(List<DoorReaderInfo> lDoorReaders, string[] readerInfo)
        {
            try
            {


                for (int i = 0; i < readerInfo.Length; i++)
                {
                    DoorReaderInfo info = new DoorReaderInfo();
                    info.deviceIP = mDeviceIP;
                    info.index = i;
                    char[] chars = { ',' };
                    // An entry with fewer than two commas throws on [2]. The catch then stops the
                    // loop, so readers after it are not added.
                    string[] strReaderInfo = readerInfo[i].Split(chars, 3);

                    //extract reader fields
                    info.name = strReaderInfo[0];
                    info.status = strReaderInfo[2];
                    setDoorReaderMode(info, strReaderInfo[1]);

                    //build readers only if it is online
                    if (info.status.Equals("online", StringComparison.InvariantCultureIgnoreCase))
                    {
                        lDoorReaders.Add(info);
                    }
                    
                } 
            }
            catch (Exception ex)
            {
                MiviBexAccessCtrlManager.logError("getDoorReaderInfo()", ex);
            }
        }

        /// <summary>
        /// Matches the trimmed, upper-cased text against both models' mode words. Unknown text
        /// leaves the reader's mode unchanged.
        /// </summary>
        private void setDoorReaderMode(DoorReaderInfo info, string mode)
        {
            mode = mode.Trim().ToUpper();
            switch (mode)
            {
                case "OPEN":
                    info.mode = DoorReaderMode.Open;
                    break;
                case "CARD":
                case "EFFECTIVE_MODE_NORMAL":
                case "SET_NORMAL":
                    info.mode = DoorReaderMode.Card;
                    break;
                case "EXTERNAL OPEN":
                case "EFFECTIVE_MODE_OPEN":
                case "CAUSED_OPEN":
                    info.mode = DoorReaderMode.Extern_Open;
                    break;
                case "EXTERNAL CLOSE":
                case "EFFECTIVE_MODE_CLOSED":
                case "CAUSED_CLOSED":
                    info.mode = DoorReaderMode.Extern_Close;
                    break;
                default:
                    break;
            }
        }


        /// <summary>
        /// Reads the state of all eight door unit slots in one call. Reader details are fetched
        /// only when the returned code matches RETVAL_OK, compared case-insensitively. A null Login
        /// throws NullReferenceException, which getDoorReaderInfo catches and reports as FAILURE.
        /// </summary>
        private bool getDoorReaderInfo_400(DeviceController devCtrl, CpAccessControl service)
        {
            bool ret = false;
            int maxReader_unitSupported = 8; //MiviBex 400 supports max 8 door reader units (controller units)
            string[] doorUnitInfo = new string[maxReader_unitSupported];
            string retVal;
            CpAccessControl_400 ac400Service = service as CpAccessControl_400;
            ac400Service.Sync_getAllDoorUnitInfo(Login.username, Login.password, MiviBexAccessCtrlManager.DEFAULT_CHANNEL,  out retVal,
                                                                    out doorUnitInfo[0],
                                                                    out doorUnitInfo[1],
                                                                    out doorUnitInfo[2],
                                                                    out doorUnitInfo[3],
                                                                    out doorUnitInfo[4],
                                                                    out doorUnitInfo[5],
                                                                    out doorUnitInfo[6],
                                                                    out doorUnitInfo[7]);
            if (string.Compare(retVal, MiviBexAccessCtrlManager.RETVAL_OK, true) == 0)
            {
                ret = getReaderInfoFromDoorUnitInfo(devCtrl, ac400Service, doorUnitInfo);
            }
            else
            {
                CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "Sync_getAllDoorUnitInfo failed") ;
            }

            return ret;
        }
        /// <summary>
        /// Collects the slot numbers of units whose upper-cased info contains UNIT_RUNNING. For
        /// example, if slots 0 and 3 are running, the list is [0, 3], and Sync_getReaderInfo is
        /// called with "0" and then "3". Returns true if any unit added at least one reader.
        /// </summary>
        private bool getReaderInfoFromDoorUnitInfo(DeviceController devCtrl, CpAccessControl_400 service, string[] DUInfo)
        {
            bool ret = false;

            List<int> doorUnitIndices = new List<int>(); // to grow dynamically to fit actual no. of door units

            int doorUnitIdx = 0;
            foreach (string strDUInfo in DUInfo)
            {
                if(strDUInfo.ToUpper().Contains(MiviBexAccessCtrlManager.UNIT_RUNNING).Equals(true))
                {
                    doorUnitIndices.Add(doorUnitIdx);
                }
                doorUnitIdx++;
            }
            string retVal = "";
            // Reused for every unit, because both out arguments are overwritten on each call.
            string[] doorReaderInfo = new string[2];
            foreach (int idx in doorUnitIndices)
            {
                service.Sync_getReaderInfo(Login.username, Login.password, MiviBexAccessCtrlManager.DEFAULT_CHANNEL, idx.ToString(),
                                            out retVal, out doorReaderInfo[0], out doorReaderInfo[1]);
                if (string.Compare(retVal, MiviBexAccessCtrlManager.RETVAL_OK, true) == 0)
                {
                    ret |= addDoorReaderInfo_400(devCtrl, idx, doorReaderInfo);
                }
                else
                {
                    CommonLib.logDebugInfo(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.LOG_DIR_NAME, "Sync_getReaderInfo failed for door unit " + idx.ToString());
                }
            }

            return ret;
        }

        /// <summary>
        /// Each door unit contributes up to two readers. The second reader takes the absolute index
        /// right after the first, rather than a separate index lookup.
        /// </summary>
        private bool addDoorReaderInfo_400(DeviceController devCtrl, int doorUnitIdx, string[] info)
        {
            bool ret = false;

            DoorReaderInfo rdr0 = new DoorReaderInfo();
            DoorReaderInfo rdr1 = new DoorReaderInfo();

            rdr0.deviceIP = rdr1.deviceIP = mDeviceIP;
            int absDoorReaderIdx = MiviBexAccessCtrlManager.getAbsDoorReaderIndex(doorUnitIdx, 0);
            rdr0.index = absDoorReaderIdx;
            rdr1.index = absDoorReaderIdx + 1;

            //parse info and add to list if its ok
            if (parseReaderInfo_400(rdr0, info[0]).Equals(true))
            {
                devCtrl.doorReaders.Add(rdr0);
                ret = true;
            }
            if (parseReaderInfo_400(rdr1, info[1]).Equals(true))
            {
                devCtrl.doorReaders.Add(rdr1);
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// Requires at least three non-empty comma fields, and the second field must report the
        /// running state. Because empty entries are removed, "Door,,Card" splits into two fields
        /// and is rejected. Name and mode are set, but status is left unset.
        /// </summary>
        private bool parseReaderInfo_400(DoorReaderInfo objReaderInfo, string info)
        {
            bool ret = false;
            string str = info.Trim();

            string[] strInfo = str.Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);
            if (strInfo.Length > 2) //sanity check
            {
                if (strInfo[1].ToUpper().Contains(MiviBexAccessCtrlManager.UNIT_RUNNING))
                {
                    objReaderInfo.name = strInfo[0];
                    setDoorReaderMode(objReaderInfo, strInfo[2].Trim());
                    ret = true;
                }
            }
            return ret;
        }

        /// <summary>
        /// Reads scpd_full.xml from the app data folder and parses it as a full service
        /// description. Any read or parse error is logged and returns null, so the published
        /// service is used as-is.
        /// </summary>
        private UPnPService getSCPDFromFile()
        {
            try
            {
                TextReader tr = new StreamReader(Path.Combine(MiviBexAccessCtrlManager.mAppDataPath, "scpd_full.xml"));
                string scpdString = tr.ReadToEnd();

                return UPnPService.FromSCPD(scpdString);
            }
            catch (Exception ex)
            {
                CommonLib.logError(MiviBexAccessCtrlManager.APPNAME, MiviBexAccessCtrlManager.mAppDataPath, "getSCPDFromFile", ex);
                return null;
            }
        }

        /// <summary>
        /// Copies every state variable and action from the file-based description into the
        /// published service. This is called only when the published service lists fewer actions.
        /// </summary>
        private void enhancePublishedService(UPnPService publishedService, UPnPService fullService)
        {
            foreach (UPnPStateVariable var in fullService.GetStateVariables())
            {
                publishedService.AddStateVariable(var);

            }
            foreach (UPnPAction act in fullService.GetActions())
            {
                publishedService.AddMethod(act);
            }
        }

        /// <summary>
        /// Must be assigned before addDeviceToCollection runs for a model 400 device. Its username
        /// and password are sent with each request.
        /// </summary>
        public loginInfo Login
        {
            get { return _loginInfo; }
            set { _loginInfo = value; }
        }
    }
}
