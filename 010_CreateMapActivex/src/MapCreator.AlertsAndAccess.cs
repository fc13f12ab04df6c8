/*
 * Backs the map control's camera and door icons and the actions run from them. Camera icon images
 * are read and replaced by index, and replacements are saved to an XML file. The selected camera
 * label drives live video, and alert state toggles icon images. Door reader modes are set from
 * access-control actions, and the matching label icon is redrawn. Shared state is
 * slAssignedDevices and slLabelList (keyed by device id), htServerList (keyed by server key) and
 * the static htMapList of every loaded map. A map stream is also converted from Mivibex.Lib map
 * types into the LorlaTra types.
 */
namespace CreateMapActivex
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Drawing;
    using System.IO;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Text;
    using System.Windows.Forms;
    using System.Xml;
    using MiviBexAccessCtrlManager = com.mivibex.BeltaLin.MiviBexAccessCtrlManager;
    using Mivibex.Lib;
    using LorlaTra;
    using LorlaTra.CamData;
    using LorlaTra.Map;

    public partial class MapCreator : UserControl
    {
        /// <summary>
        /// Maps an icon index to its stored image. Indices 0–8 give the normal camera icons, 9–17
        /// give the alert counterparts in the same order (alert index = normal index + 9, e.g. 2
        /// gives imgE_CAMERA and 11 gives imgE_ALERTCAMERA), and 18 gives imgNO_CAMERA. Any other
        /// value, including negatives, returns null.
        /// </summary>
        public Image getCameraImage(int piCamIndex)
        {
            switch (piCamIndex)
            {
                case 0:
                    return this.imgN_CAMERA;

                case 1:
                    return this.imgNE_CAMERA;

                case 2:
                    return this.imgE_CAMERA;

                case 3:
                    return this.imgSE_CAMERA;

                case 4:
                    return this.imgS_CAMERA;

                case 5:
                    return this.imgSW_CAMERA;

                case 6:
                    return this.imgW_CAMERA;

                case 7:
                    return this.imgNW_CAMERA;

                case 8:
                    return this.imgPTZCAMERA;

                case 9:
                    return this.imgN_ALERTCAMERA;

                case 10:
                    return this.imgNE_ALERTCAMERA;

                case 11:
                    return this.imgE_ALERTCAMERA;

                case 12:
                    return this.imgSE_ALERTCAMERA;

                case 13:
                    return this.imgS_ALERTCAMERA;

                case 14:
                    return this.imgSW_ALERTCAMERA;

                case 15:
                    return this.imgW_ALERTCAMERA;

                case 0x10:
                    return this.imgNW_ALERTCAMERA;

                case 0x11:
                    return this.imgALERTPTZCAMERA;

                case 0x12:
                    return this.imgNO_CAMERA;
            }
            return null;
        }

        /// <summary>
        /// Replaces the in-memory icon and records its path in the XML file at CustomImageXmlPath,
        /// using the same 0–18 index scheme as getCameraImage. A load or save failure is reported
        /// through showError and not rethrown.
        /// </summary>
        public bool setCameraImage(int piCamIndex, Image piImage, string pstrPath)
        {
            XmlDocument document = new XmlDocument();
            XmlNodeList elementsByTagName = null;
            try
            {
                // The file is loaded before any field changes, so a missing or malformed file
                // leaves the in-memory image untouched.
                document.Load(CustomImageXmlPath);
                XmlElement documentElement = document.DocumentElement;
                if (documentElement != null)
                {
                    // An index outside 0–18 matches no case, so neither the image field nor any
                    // XML element changes, but the document is still saved back.
                    switch (piCamIndex)
                    {
                        case 0:
                            this.imgN_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlN_Cam);
                            break;

                        case 1:
                            this.imgNE_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlNE_Cam);
                            break;

                        case 2:
                            this.imgE_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlE_Cam);
                            break;

                        case 3:
                            this.imgSE_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlSE_Cam);
                            break;

                        case 4:
                            this.imgS_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlS_Cam);
                            break;

                        case 5:
                            this.imgSW_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlSW_Cam);
                            break;

                        case 6:
                            this.imgW_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlW_Cam);
                            break;

                        case 7:
                            this.imgNW_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlNW_Cam);
                            break;

                        case 8:
                            this.imgPTZCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(Xml_PTZCam);
                            break;

                        case 9:
                            this.imgN_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlN_AlertCam);
                            break;

                        case 10:
                            this.imgNE_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlNE_AlertCam);
                            break;

                        case 11:
                            this.imgE_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlE_AlertCam);
                            break;

                        case 12:
                            this.imgSE_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlSE_AlertCam);
                            break;

                        case 13:
                            this.imgS_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlS_AlertCam);
                            break;

                        case 14:
                            this.imgSW_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlSW_AlertCam);
                            break;

                        case 15:
                            this.imgW_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlW_AlertCam);
                            break;

                        case 0x10:
                            this.imgNW_ALERTCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlNW_AlertCam);
                            break;

                        case 0x11:
                            this.imgALERTPTZCAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(Xml_AlertPTZCam);
                            break;

                        case 0x12:
                            this.imgNO_CAMERA = piImage;
                            elementsByTagName = documentElement.GetElementsByTagName(XmlNo_Cam);
                            break;
                    }
                    // The path is written only when the tag occurs exactly once; with zero or
                    // duplicate elements the file text stays as it was, although the in-memory
                    // image has already been replaced.
                    if ((elementsByTagName != null) && elementsByTagName.Count.Equals(1))
                    {
                        elementsByTagName[0].InnerText = pstrPath;
                    }
                }
                // Saving runs even when the document has no root element, which rewrites the file
                // unchanged.
                document.Save(CustomImageXmlPath);
                return true;
            }
            catch (Exception exception)
            {
                this.showError("setCameraImage", exception);
            }
            return true;
        }
        
        /// <summary>
        /// Shows a freshly built library chooser modally. Only an OK result that names a different
        /// library triggers a reload; otherwise the current library is returned unchanged.
        /// </summary>
        public EImageLib chooseImageLibrary()
        {
            this.createfrmSelImage();
            if (this.SelectImageLib.ShowDialog().Equals(DialogResult.OK)
                && this.SelectImageLib.ImgLib != this.CurrImageLib)
            {
                this.CurrImageLib = this.SelectImageLib.ImgLib;
                // Device images are reloaded before the current map file is loaded again, so the
                // map is rebuilt after the new image set is in place.
                this.LoadDeviceImages();
                this.loadMap(this.sMapFileName);
            }

            return this.CurrImageLib;
        }

        /// <summary>
        /// Always leaves SelectImageLib holding a new dialog. A live previous instance is disposed
        /// first, and a disposed one is simply replaced, so nothing chosen in an earlier dialog
        /// instance carries over.
        /// </summary>
        private void createfrmSelImage()
        {
            if (this.SelectImageLib == null)
            {
                this.SelectImageLib = new frmSelImageLib(this);
            }
            else if (this.SelectImageLib.IsDisposed)
            {
                this.SelectImageLib = null;
                this.SelectImageLib = new frmSelImageLib(this);
            }
            else
            {
                this.SelectImageLib.Dispose();
                this.SelectImageLib = null;
                this.SelectImageLib = new frmSelImageLib(this);
            }
        }

        /// <summary>
        /// Recreates the spot window the same way as createfrmSelImage, then resets its recorded
        /// original size to 288 by 216 and copies the current viewer type into it.
        /// </summary>
        private void createNewSpotWindow()
        {
            if (this.SpotWindow == null)
            {
                this.SpotWindow = new frmSpotWindow(this);
            }
            else if (this.SpotWindow.IsDisposed)
            {
                this.SpotWindow = null;
                this.SpotWindow = new frmSpotWindow(this);
            }
            else
            {
                this.SpotWindow.Dispose();
                this.SpotWindow = null;
                this.SpotWindow = new frmSpotWindow(this);
            }
            this.mOrigSpotWindowsWidth = 288;
            this.mOrigSpotWindowsHeight = 216;
            this.SpotWindow.CurrVideoViewer = this.ViewerType;
        }

        /// <summary>
        /// Hides the window and stops its video without disposing it. createNewSpotWindow disposes
        /// such a hidden instance the next time it runs.
        /// </summary>
        public void closeSpotWindow()
        {
            if (this.SpotWindow != null)
            {
                this.SpotWindow.Visible = false;
                this.SpotWindow.stopLiveVideo();
            }
        }

        /// <summary>
        /// Checking only sets the flag. Unchecking also hides the spot window and stops its video.
        /// </summary>
        private void chkShowSpot_CheckedChanged(object sender, EventArgs e)
        {
            if (this.chkShowSpot.Checked.Equals(true))
            {
                this.ShowSpot = true;
            }
            else
            {
                this.ShowSpot = false;
                this.closeSpotWindow();
            }
        }

        /// <summary>
        /// The flag is passed to vcLiveVideo.init the next time showCameraVideo runs; it does not
        /// change a viewer that is already initialised.
        /// </summary>
        public void UseIpp(bool pbUseIpp)
        {
            bUseIpp = pbUseIpp;
        }

        public LocalManager LocalMgr
        {
            get
            {
                return this.mLocalManager;
            }
            set
            {
                this.mLocalManager = value;
            }
        }

        /// <summary>
        /// Passing true makes showCameraVideo mark video as playing and show it on the map.
        /// </summary>
        private void mnuPlayLiveVideo_Click(object sender, EventArgs e)
        {
            this.playVideoLabelClick(true);
        }

        /// <summary>
        /// Passing false initialises the viewer without showing it on the map; the large-video
        /// event is raised afterwards so its handler sees the viewer already set up.
        /// </summary>
        private void mnuPlayLargeLiveVideo_Click(object sender, EventArgs e)
        {
            this.playVideoLabelClick(false);
            OnLargeVideo_Clicked();
        }

        private void mnuListCameraMaps_Click(object sender, EventArgs e)
        {
            this.OnListCameraMaps_Clicked(this.CurrLabel);
        }

        private void mnuAckAllAlert_Click(object sender, EventArgs e)
        {
            this.OnAckAlert_Clicked(this.CurrLabel);
        }

        /// <summary>
        /// CurrLabel must be set before any menu item or button calls this, because its
        /// AccessibleDescription carries the camera id and its Tag is read.
        /// </summary>
        private void playVideoLabelClick(bool pbshowVideo)
        {
            string psCamId = this.CurrLabel.AccessibleDescription;
            this.showCameraVideo(psCamId, pbshowVideo);
            this.OnPlayLiveVideo_Clicked(this.CurrLabel);
            this.btnLarge.Enabled = true;
            string[] strArray = null;
            strArray = this.splitString(this.CurrLabel.Tag.ToString(), ":");
        }

        private void btnLarge_Click(object sender, EventArgs e)
        {
            this.OnLargeVideo_Clicked();
        }

        /// <summary>
        /// Sets up the live viewer for one camera. The camera's server comes from getServerObj, and
        /// only servers of type VidZerver are used. The camera's device entry on that server
        /// supplies the index, name, brand, PTZ, megapixel, fisheye and codec settings.
        /// </summary>
        public void showCameraVideo(string psCamId, bool bShow)
        {
            try
            {
                // Stays -1 when no device on the server matches the id. The viewer is then
                // initialised with camera "-1", while the name, brand and flag fields keep
                // whatever the previous call left in them.
                int siCam = -1;
                ServerInfo serverObj = this.getServerObj(psCamId);
                if ((serverObj != null) && serverObj.getServerType().Equals(ServerType.VidZerver))
                {
                    this.strCurrZerverIP = serverObj.getServerIP();
                    this.strCurrServerName = serverObj.getServerName();
                    Hashtable devices = serverObj.getDevices();
                    // Device keys are cast to short in the loop, so a table with other key types
                    // throws here, and the outer catch reports it.
                    foreach (short key in devices.Keys)
                    {
                        CameraInfo info = (CameraInfo)devices[key];
                        if (info.getCameraId().Equals(psCamId))
                        {
                            this.CURRCAMERANAME = info.getCameraName();
                            siCam = this.siCamIndex = info.getCameraIndex();
                            this.currCameraBrand = info.CAMERA_COMPANY;
                            bPTZ = info.getPTZ();
                            bMegaPixelCamera = info.MEGAPIXEL_CAMERA;
							iFishEyeCam = info.FISHEYE_CAMERA;
							setCurrentCodec(info);
							break;
                        }
                    }
                    // Credentials are taken from the server object on every call, so a later call
                    // for another server replaces the stored user name and password.
                    this.strUserName = serverObj.getUsername();
                    this.strPassword = serverObj.getPassword();
                    this.vcLiveVideo.init(0, PelneMex.CommonLib.ProtocolPrefix, this.strUserName, this.strPassword,
                        this.strCurrZerverIP, siCam.ToString(), this.CURRCAMERANAME, this.currCameraBrand, "",
                        "", this.siFrameRate, "", bPTZ, bUseIpp, bMegaPixelCamera, iFishEyeCam, null, CurrCodec, PelneMex.CommonLib.PlayerMode.Live);
                    this.vcLiveVideo.setViewerType((short)this.ViewerType);
                    // With bShow false, the viewer is initialised but IsPlayingVideo is left
                    // unchanged, so playMapVideo will not show it.
                    if (bShow.Equals(true))
                    {
                        this.IsPlayingVideo = true;
                        this.showMapVideo(true);
                    }
                }
            }
            catch (Exception exception)
            {
                this.showError("showCameraVideo()", exception);
            }
        }

        /// <summary>
        /// Swaps one camera's icon between its normal and alert image. It returns true only when
        /// the id is assigned to the current map as a CameraInfo and has a label. Non-camera
        /// devices, unknown ids and a null label list return false. Exceptions are shown and also
        /// yield false.
        /// </summary>
        public bool displayAlert(string sDeviceId, bool pbAlert)
        {
            try
            {
                if ((this.slLabelList != null) && (sDeviceId != null))
                {
                    int direction = -1;
                    string isPTZCamera = "";
                    if (this.slAssignedDevices.ContainsKey(sDeviceId))
                    {
                        CameraInfo info = this.slAssignedDevices[sDeviceId] as CameraInfo;
                        if (info != null)
                        {
                            direction = info.getDirection();
                            // The PTZ flag is passed to setDeviceImage as the PTZYES or PTZNO
                            // string rather than as a bool.
                            isPTZCamera = info.getPTZ() ? PTZYES : PTZNO;
                            if (this.slLabelList.ContainsKey(sDeviceId))
                            {
                                Label label = (Label)this.slLabelList[sDeviceId];
                                this.setDeviceImage(DeviceType.Camera, direction, isPTZCamera, label, pbAlert, sDeviceId);
                                return true;
                            }
                        }
                    }
                }
                return false;
            }
            catch (Exception exception)
            {
                this.showError("displayAlert", exception);
                return false;
            }
        }

        /// <summary>
        /// Resets every device assigned to the current map to its non-alert image. Non-camera
        /// entries pass through displayAlert and simply return false.
        /// </summary>
        public void displayNoAlert()
        {
            if ((this.slAssignedDevices != null) && (this.slAssignedDevices.Count > 0))
            {
                foreach (string str in this.slAssignedDevices.Keys)
                {
                    this.displayAlert(str, false);
                }
            }
        }

        /// <summary>
        /// For every map other than the current one that contains the camera, runs a tree search on
        /// that map's caption. It returns true whether or not any map matched, and false only when
        /// an exception occurs, for example when objMapInfo or the shared map list is null.
        /// </summary>
        public bool indicateLowerMapAlert(string sCameraId)
        {
            try
            {
                if (sCameraId != null)
                {
                    Hashtable hashtable = new Hashtable();
                    hashtable = getMapList();
                    foreach (object obj2 in hashtable.Keys)
                    {
                        MapInfo info = (MapInfo)hashtable[obj2];
                        if ((info.getMapIdentifier() != this.objMapInfo.getMapIdentifier())
                            && info.isCameraPresent(sCameraId) && (this.treeViewMapList != null))
                        {
                            this.treeViewMapList.doSearch(info.getMapCaption(), false, false, true);
                        }
                    }
                }
                return true;
            }
            catch (Exception exception)
            {
                this.showError("indicateLowerMapAlert", exception);
                return false;
            }
        }

        /// <summary>
        /// Applies an access-control action to door readers. deviceId has the form "&lt;server
        /// key&gt;-&lt;reader index&gt;", for example "srvA-3" splits into server "srvA" and reader
        /// 3. Empty pieces are dropped, so "srvA--3" gives the same result. A non-numeric or
        /// out-of-range index makes Convert.ToInt16 throw, and this method does not catch it.
        /// </summary>
        public void updateAccessDeviceImage(string deviceId,
            MiviBexAccessCtrlManager.Enum_AccessActions action)
        {
            var deviceInfo = deviceId.Split(new[] {"-"}, StringSplitOptions.RemoveEmptyEntries);
            if (this.htServerList != null && deviceInfo.Length > 0 &&
                this.htServerList.ContainsKey(deviceInfo[0]))
            {
                var serverInfo = (ServerInfo) this.htServerList[deviceInfo[0]];
                var htDevices = serverInfo.getDevices();
                // Without an index part this stays -1, which sends the call to the all-readers
                // branch below.
                short doorReaderIndex = -1;
                if (deviceInfo.Length > 1)
                {
                    doorReaderIndex = Convert.ToInt16(deviceInfo[1]);
                }
                // Placeholder only: it is overwritten when isAccessActionForAllDevices returns
                // true, and is not used otherwise.
                MiviBexAccessCtrlManager.Enum_AccessActions devAction =
                    MiviBexAccessCtrlManager.Enum_AccessActions.CONNECTION_RESET;
                
                if (htDevices != null)
                {
                    // The key is a boxed short, so it matches only if the server's device table
                    // was keyed with short values. A table keyed with int 3 would not match short
                    // 3.
                    if (htDevices.ContainsKey(doorReaderIndex))
                    {
                        try
                        {
                            this.setAccessDeviceModeAndLabel(htDevices
                                ,deviceInfo[0], doorReaderIndex, action);
                        }
                        catch (NullReferenceException)
                        {
                            Debug.WriteLine("Door Reader is null, did you assign server devices properly?");
                        }
                    }
                    else if (this.isAccessActionForAllDevices(action, ref devAction))
                    {
                        string serverIp = deviceInfo[0];
                        // Keys are copied out before the updates start and must be shorts for the
                        // cast to succeed.
                        List<short> devIdList = new List<short>();
                        foreach (DictionaryEntry de in htDevices)
                        {
                            devIdList.Add((short) de.Key);
                        }
                        foreach (var devId in devIdList)
                        {
                            this.setAccessDeviceModeAndLabel(htDevices
                                , serverIp, devId, devAction);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Translates an ALL-doors action into the per-door action that is applied to each reader.
        /// Returns false for any other action and leaves devAction as it was.
        /// </summary>
        private bool isAccessActionForAllDevices(
            MiviBexAccessCtrlManager.Enum_AccessActions action, ref MiviBexAccessCtrlManager.Enum_AccessActions devAction)
        {
            bool isAccessActionForAllDevices = true;
            switch (action)
            {
                case MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_ALL_DOORS:
                    devAction = MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_ALL_DOORS_STEADY:
                    devAction = MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR_STEADY;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_ALL_DOORS_STEADY:
                    devAction = MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_DOOR_STEADY;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.RESET_ALL_DOORS_STEADY:
                    devAction = MiviBexAccessCtrlManager.Enum_AccessActions.RESET_DOOR_STEADY;
                    break;
                default:
                    isAccessActionForAllDevices = false;
                    break;
            }
            return isAccessActionForAllDevices;
        }

        /// <summary>
        /// Decides whether a command would leave a reader's mode unchanged and sets outMsg to say
        /// why. A reader with a negative index is never redundant, and outMsg is untouched when the
        /// result is false.
        /// </summary>
        private bool isAccessActionRedundant(
            Enum_Access_Control_Cmds access_cmd, DoorReaderInfo info, ref string outMsg)
        {
            bool isRedundant = false;
            if (info.doorReaderIndex >= 0)
            {
                DoorReaderMode currMode = (DoorReaderMode)info.doorReaderMode;
                // Open and Extern_Open both count as open for any of the four open commands.
                if ((currMode == DoorReaderMode.Open
                    || currMode == DoorReaderMode.Extern_Open) // already open, so don't need processing
                    && (access_cmd == Enum_Access_Control_Cmds.OPEN_DOOR
                        || access_cmd == Enum_Access_Control_Cmds.OPEN_DOOR_STEADY
                        || access_cmd == Enum_Access_Control_Cmds.OPEN_ALL_DOORS
                        || access_cmd == Enum_Access_Control_Cmds.OPEN_ALL_DOORS_STEADY))
                {
                    isRedundant = true;
                    outMsg = "Door is already open";
                }
                else if ((currMode == DoorReaderMode.Card || currMode == DoorReaderMode.Extern_Close) &&
                    (access_cmd == Enum_Access_Control_Cmds.CLOSE_DOOR ||
                     access_cmd == Enum_Access_Control_Cmds.CLOSE_ALL_DOORS))
                {
                    isRedundant = true;
                    outMsg = "Door is already locked down";
                }
                else if (currMode == DoorReaderMode.Close
                         && (access_cmd == Enum_Access_Control_Cmds.RESET_DOOR ||
                             access_cmd == Enum_Access_Control_Cmds.RESET_ALL_DOORS))
                {
                    isRedundant = true;
                    outMsg = "Door is already closed";
                }
            }
            return isRedundant;
        }

        /// <summary>
        /// Reports redundancy only if every reader on the controller named by info.ControllerIP is
        /// redundant for the command. An unknown controller or an empty device table gives false.
        /// </summary>
        private bool isAccessActionRedundantForAllDevices(Enum_Access_Control_Cmds access_cmd,
            DoorReaderInfo info, ref string outMsg)
        {
            bool isRedundant = false;
            
            if (this.htServerList != null 
                && this.htServerList.ContainsKey(info.ControllerIP))
            {
                var serverInfo = (ServerInfo) this.htServerList[info.ControllerIP];
                var htDevices = serverInfo.getDevices();
                if (htDevices != null && htDevices.Count > 0)
                {
                    int readerCount = 0;
                    // Counting stops at the first non-redundant reader. With three readers, two
                    // open and one closed, OPEN_ALL_DOORS counts 2, which is not 3, so the result
                    // is false. outMsg may still hold "Door is already open" from the readers
                    // checked earlier.
                    foreach (DictionaryEntry de in htDevices)
                    {
                        // Every value in the device table must be a DoorReaderInfo or the cast
                        // throws, and this method does not catch it.
                        var doorReader = (DoorReaderInfo)de.Value;
                        if (this.isAccessActionRedundant(access_cmd,
                                doorReader, ref outMsg).Equals(true))
                        {
                            readerCount ++;
                        }
                        else
                        {
                            break;
                        }
                    }
                    if (readerCount == htDevices.Count)
                    {
                        isRedundant = true;
                        // Only the ALL-doors commands replace the message; for any other command
                        // outMsg keeps the text of the last per-reader check.
                        switch (access_cmd)
                        {
                            case Enum_Access_Control_Cmds.OPEN_ALL_DOORS:
                            case Enum_Access_Control_Cmds.OPEN_ALL_DOORS_STEADY:
                                outMsg = "All doors are already open";
                                break;
                            case Enum_Access_Control_Cmds.CLOSE_ALL_DOORS:
                                outMsg = "All doors are already locked down";
                                break;
                            case Enum_Access_Control_Cmds.RESET_ALL_DOORS:
                                outMsg = "All doors are already closed";
                                break;
                        }
                    }
                    else
                    {
                        isRedundant = false;
                    }
                }
            }
            return isRedundant;
        }

        /// <summary>
        /// Rebuilds the label key in the same "&lt;server&gt;-&lt;index&gt;" form that
        /// updateAccessDeviceImage parses, so "srvA" and 3 give "srvA-3". An input of "srvA-03"
        /// also resolves to the label "srvA-3". A missing reader makes the indexer return null, and
        /// nothing is changed.
        /// </summary>
        private void setAccessDeviceModeAndLabel(System.Collections.Hashtable htDevices,
            string deviceIP, short doorReaderIndex, MiviBexAccessCtrlManager.Enum_AccessActions action)
        {
            var deviceId = deviceIP + "-" + doorReaderIndex;
            DoorReaderInfo info = (DoorReaderInfo) htDevices[doorReaderIndex];
            if (info != null)
            {
                // The mode must be updated first, because the label image is chosen from the
                // reader's stored mode.
                this.setAccessDeviceMode(info, action);
                this.setAccessDeviceLabel(deviceId, info);
            }
        }

        /// <summary>
        /// Records the mode that the icon will show. Actions not listed, including the ALL-doors
        /// ones, leave the mode unchanged. CONNECTION_RESET lands on Close, the same as
        /// RESET_DOOR_STEADY, and no action here sets Card.
        /// </summary>
        private void setAccessDeviceMode(DoorReaderInfo reader,
            MiviBexAccessCtrlManager.Enum_AccessActions action)
        {
            switch (action)
            {
                case MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR:
                    reader.doorReaderMode = (short)DoorReaderMode.Open;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR_STEADY:
                    reader.doorReaderMode = (short)DoorReaderMode.Extern_Open;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_DOOR_STEADY:
                    reader.doorReaderMode = (short)DoorReaderMode.Extern_Close;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.RESET_DOOR_STEADY:
                    reader.doorReaderMode = (short)DoorReaderMode.Close;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED:
                case MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED_WITH_THREAT:
                    reader.doorReaderMode = (short)DoorReaderMode.Access_Granted;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED:
                case MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED_UNKNOWN_BADGE:
                    reader.doorReaderMode = (short)DoorReaderMode.Access_Denied;
                    break;
                case MiviBexAccessCtrlManager.Enum_AccessActions.CONNECTION_RESET:
                    reader.doorReaderMode = (short)DoorReaderMode.Close;
                    break;
            }
        }

        /// <summary>
        /// Readers without a label on the loaded map are skipped silently. A null label list is
        /// caught and only logged.
        /// </summary>
        private void setAccessDeviceLabel(string deviceId, DoorReaderInfo reader)
        {
            try
            {
                if (this.slLabelList.ContainsKey(deviceId))
                {
                    Label pLabel = (Label)this.slLabelList[deviceId];
                    this.setAccessDeviceImage(pLabel, reader);
                }
            }
            catch (NullReferenceException)
            {
                Debug.WriteLine("Hmmm..the label list is null");
            }
        }

        /// <summary>
        /// Chooses the icon from the reader mode and resizes the label to that image. Unknown modes
        /// fall back to the reset icon. If the chosen image field is null, the label is left with
        /// no image, and the size step throws and is only logged.
        /// </summary>
        private void setAccessDeviceImage(Label pLabel, DoorReaderInfo reader)
        {
            try
            {
                switch ((DoorReaderMode)reader.doorReaderMode)
                {
                    case DoorReaderMode.Open:
                    case DoorReaderMode.Extern_Open:
                        pLabel.Image = this.img_DOORUNLOCKED;
                        pLabel.Size = this.img_DOORUNLOCKED.Size;
                        break;
                    case DoorReaderMode.Extern_Close:
                    case DoorReaderMode.Card:
                        pLabel.Image = this.img_DOORLOCKED;
                        pLabel.Size = this.img_DOORLOCKED.Size;
                        break;
                    case DoorReaderMode.Close:
                        pLabel.Image = this.img_DOORRESET;
                        pLabel.Size = this.img_DOORRESET.Size;
                        break;
                    case DoorReaderMode.Access_Granted:
                        pLabel.Image = this.img_DOORUNLOCKEDALERT;
                        pLabel.Size = this.img_DOORUNLOCKEDALERT.Size;
                        break;
                    case DoorReaderMode.Access_Denied:
                        pLabel.Image = this.img_DOORLOCKEDALERT;
                        pLabel.Size = this.img_DOORLOCKEDALERT.Size;
                        break;
                    default:
                        pLabel.Image = this.img_DOORRESET;
                        pLabel.Size = this.img_DOORRESET.Size;
                        break;
                }
            }
            catch (NullReferenceException e)
            {
                Debug.WriteLine(e.Message);
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.Message);
            }
        }

        public bool isMapLoaded()
        {
            return this.bMapLoaded;
        }

        /// <summary>
        /// Returns the first map containing the camera, in Hashtable enumeration order, which is
        /// not defined. A camera placed on several maps may therefore resolve to any of them. A
        /// null map list throws here.
        /// </summary>
        public string findMapId(string psCameraId)
        {
            foreach (object obj2 in htMapList.Keys)
            {
                MapInfo info = (MapInfo) htMapList[obj2];
                if (info.isCameraPresent(psCameraId))
                {
                    return info.getMapIdentifier();
                }
            }
            return null;
        }

        /// <summary>
        /// The camera id comes from the selected label's AccessibleDescription, the same place that
        /// playVideoLabelClick reads it from.
        /// </summary>
        public string getCurrentCameraId()
        {
            if (this.CurrLabel != null)
            {
                return this.CurrLabel.AccessibleDescription;
            }
            return null;
        }

        /// <summary>
        /// Throws if no map is loaded, since objMapInfo is dereferenced without a check.
        /// </summary>
        public string getCurrentMapId()
        {
            return this.objMapInfo.getMapIdentifier();
        }

        /// <summary>
        /// Checks only the devices assigned to the current map; isCameraPresent searches every map
        /// instead.
        /// </summary>
        public bool isCameraInCurrMap(string psCamId)
        {
            if ((this.slAssignedDevices != null) && this.slAssignedDevices.ContainsKey(psCamId))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// A null id returns false without searching; otherwise the first map containing the camera
        /// ends the search.
        /// </summary>
        public bool isCameraPresent(string psCamId)
        {
            if (psCamId != null)
            {
                Hashtable hashtable = getMapList();
                foreach (object obj2 in hashtable.Keys)
                {
                    MapInfo info = (MapInfo)hashtable[obj2];
                    if (info.isCameraPresent(psCamId))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the shared static table itself, so changes made by a caller affect every
        /// MapCreator instance.
        /// </summary>
        public static Hashtable getMapList()
        {
            return htMapList;
        }

        /// <summary>
        /// Gives callers outside the control a way to run the private load-camera handler.
        /// </summary>
        public void invokeLoadCamera_Click(object sender, EventArgs e)
        {
            this.btnLoadCamera_Click(sender, e);
        }
        
        private void btnLoadMap_Click(object sender, EventArgs e)
        {
           
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Title = "Select the Map for Loading";
            dialog.Filter = "Renvenor Map File (*." + FILEXTN + ")|*."+ FILEXTN;
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                this.sMapFileName = dialog.FileName;               
                // The file is opened read-only with ReadWrite sharing, so a missing or
                // inaccessible file throws here, uncaught, before setMapInfo runs. The handle is
                // closed again straight away.
                System.IO.Stream FileStream = System.IO.File.Open(this.sMapFileName, 
                    System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite);
                if (FileStream != null)
                {                   
                    FileStream.Close();
                    this.setMapInfo();
                }
            }
            // Raised whether or not the user picked a file.
            OnLoadMapClicked();
        }

        /// <summary>
        /// Replaces the static map collections rather than clearing them, so other holders of the
        /// old table keep their reference. Labels, pictures, the tree and the loaded flag are reset
        /// along with them.
        /// </summary>
        private void btnClearMap_Click(object sender, EventArgs e)
        {           
            objMapColInfo = new MapCollectionInfo();
            htMapList = new Hashtable();            
            this.objMapInfo = null;
            this.picMap.Controls.Clear();
            this.picMap.Image = null;
            this.slLabelList = new SortedList();
            this.alPicList = new ArrayList();
            this.sMapFileName = "";
            this.treeViewMapList.ZTreeView1.Nodes.Clear();
            this.bMapLoaded = false;
        }

        /// <summary>
        /// Re-shows video only after a showCameraVideo call with bShow true has set IsPlayingVideo.
        /// </summary>
        public void playMapVideo()
        {
            if (this.IsPlayingVideo.Equals(true))
            {
                this.showMapVideo(true);
            }
        }

        /// <summary>
        /// An unknown map id yields null from the indexer, and the getDevices call then throws.
        /// </summary>
        public SortedList getCameras(string psMapId)
        {
            return ((MapInfo) htMapList[psMapId]).getDevices();
        }

        /// <summary>
        /// Removes every control from the picture box before delegating. An unknown id passes null
        /// to the overload, and true is still returned whenever the map list exists.
        /// </summary>
        public bool setMapObject(string psMapId)
        {
            if (htMapList != null)
            {
                this.picMap.Controls.Clear();
                this.setMapObject((MapInfo)htMapList[psMapId]);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Rewrites a map stream in place. It skips a 100-byte header, deserializes a Mivibex.Lib
        /// MapCollectionInfo through MapFileBinder, and copies every camera and map link into
        /// LorlaTra types. It then serializes the result and writes a new padded header plus the
        /// new payload from position 0. The stream must be readable, writable and seekable.
        /// </summary>
        private void convertMapInfo(System.IO.Stream FileStream)
        {
            try
            {
                Mivibex.Lib.Map.MapCollectionInfo colInfo = new Mivibex.Lib.Map.MapCollectionInfo();
                MapCollectionInfo info2 = new MapCollectionInfo();
                Hashtable mapList = new Hashtable();
                Hashtable hashtable2 = new Hashtable();
                IFormatter formatter = new BinaryFormatter() { Binder = new MapFileBinder() };
                try
                {
                    byte[] buffer = new byte[100];
                    // Read's return count is not checked, so a stream shorter than 100 bytes
                    // leaves the deserializer starting at the wrong offset.
                    FileStream.Read(buffer, 0, buffer.Length);
                    colInfo = (Mivibex.Lib.Map.MapCollectionInfo)formatter.Deserialize(FileStream);
                    mapList = colInfo.getMapList();
                }
                catch (Exception exception)
                {
                    // A failed read returns before anything is written, leaving the stream's
                    // contents as they were.
                    this.showError("converMapInfo", exception);
                    return;
                }
                foreach (string str in mapList.Keys)
                {
                    Mivibex.Lib.Map.MapInfo info3 = (Mivibex.Lib.Map.MapInfo)mapList[str];
                    SortedList list2 = new SortedList();
                    System.Collections.SortedList cameras = ((Mivibex.Lib.Map.MapInfo)mapList[str]).getCameras();
                    for (int i = 0; i < cameras.Count; i++)
                    {
                        Mivibex.Lib.CamData.CameraInfo info4 = (Mivibex.Lib.CamData.CameraInfo)cameras.GetByIndex(i);
                        LorlaTra.CamData.CameraInfo info5 = new LorlaTra.CamData.CameraInfo();
                        info5.setCameraId(info4.getCameraId());
                        info5.setCameraIndex(info4.getCameraIndex());
                        info5.setCameraName(info4.getCameraName());
                        info5.setDirection(info4.getDirection());
                        info5.setLockPos(info4.getLockPos());
                        info5.setPTZ(info4.getPTZ());
                        info5.setServerName(info4.getServerName());
                        info5.setX(info4.getX());
                        info5.setY(info4.getY());
                        info5.ZerverIP = info4.getCameraId();
                        DeviceInfo info6 = info5;
                        // SortedList.Add throws on a duplicate camera id. The outer catch reports
                        // it, and because writing happens only after every map is copied, the
                        // stream is left unmodified.
                        list2.Add(info5.getCameraId(), info6);
                    }
                    MapInfo info7 = new MapInfo();
                    info7.setMap(info3.getMap());
                    info7.setMapCaption(info3.getMapCaption());
                    info7.setMapIdentifier(info3.getMapIdentifier());
                    SortedList list3 = new SortedList();
                    SortedList mapLinks = info3.getMapLinks();
                    for (int j = 0; j < mapLinks.Count; j++)
                    {
                        Mivibex.Lib.Map.MapLinkInfo info8 = (Mivibex.Lib.Map.MapLinkInfo)mapLinks.GetByIndex(j);
                        MapLinkInfo info9 = new MapLinkInfo();
                        info9.setLinkId(info8.getLinkId());
                        info9.setLinkName(info8.getLinkName());
                        info9.setMapId(info8.getMapId());
                        info9.setX(info8.getX());
                        info9.setY(info8.getY());
                        // Duplicate link ids abort the conversion the same way as duplicate camera
                        // ids.
                        list3.Add(info9.getLinkId(), info9);
                    }
                    info7.setMapLinks(list3);
                    info7.setDevices(list2);
                    hashtable2.Add(str, info7);
                }
                Stream serializationStream = new MemoryStream();
                IFormatter formatter2 = new BinaryFormatter();
                MapCollectionInfo info10 = new MapCollectionInfo();
                info10.setMainMapId(colInfo.getMainMapId());
                info10.setMapList(hashtable2);
                formatter2.Serialize(serializationStream, info10);
                // The memory stream is rewound so that the whole serialized payload is read back.
                serializationStream.Seek(0L, SeekOrigin.Begin);
                byte[] bytes = new byte[100];
                string s = "MivibexClassLibrary:Version:2.1.0:";
                // The header text is 34 single-byte characters, so the loop below pads it with 66
                // spaces to fill the 100-byte header. Text longer than 100 bytes would get no
                // padding and would push the payload past byte 100.
                bytes = System.Text.Encoding.Default.GetBytes(s);
                FileStream.Seek(0L, SeekOrigin.Begin);
                FileStream.Write(bytes, 0, bytes.Length);
                for (int k = bytes.Length; k < 100; k++)
                {
                    FileStream.WriteByte(0x20);
                }
                byte[] buffer3 = ReadFully(serializationStream, 0);
                FileStream.Write(buffer3, 0, buffer3.Length);
                serializationStream.Close();
            }
            catch (Exception exception2)
            {
                this.showError("convertMapInfo", exception2);
            }
        }

        /// <summary>
        /// Reports the picture splitter's new position to listeners as a map event.
        /// </summary>
        private void splitterTreeVwPic_SplitterMoved(object sender, SplitterEventArgs e)
        {
            this.OnMapEvent_Invoked(EnumMapEvent.SplitterTreeVwPicMoved, (object)(SplitterTreeVxPicX));
        }

        private void splitterTreeView_SplitterMoved(object sender, SplitterEventArgs e)
        {

            // Both tree-view splitter positions are sent together in one array, in this order.
            int[] arrParam = { SplitterTreeVwY, SplitterTreeVwToolboxY };
            OnMapEvent_Invoked(EnumMapEvent.SplitterTreeVwMoved, arrParam );
        }
        
    }
}
